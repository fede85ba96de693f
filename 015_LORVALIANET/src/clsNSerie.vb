' Returns the terminal's serial number through UnitAPI.UnitGetSerialNumber, or Nothing if that
' call throws.
Imports Terminal.API

Public Class clsNSerie

    Public Function DevNSerie() As String
        Dim strNSerie As String

        Try
            Dim TerminalDataApi As New UnitAPI
            strNSerie = UnitAPI.UnitGetSerialNumber()
            TerminalDataApi = Nothing

        Catch ex As Exception
            strNSerie = Nothing
        End Try

        Return strNSerie
    End Function

End Class
