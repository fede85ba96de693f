' Reads the terminal's serial number through the Symbol TerminalInfo class, returns it and saves
' it to a text file, and forces a device reset through the Windows CE power API.
Imports Symbol.ResourceCoordination

Public Class clsMotorola

    Private Declare Function SetSystemPowerState Lib "coredll.dll" (ByVal psState As String, ByVal StateFlags As Int32, ByVal Options As Int32) As Int32

    Const POWER_STATE_RESET As Int32 = &H800000
    Const POWER_FORCE As Int32 = 4096

    ''' <summary>
    ''' Leggo il Nr. Serie del Dispositivo.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>

    Public Function DevNSerie() As String
        Dim strSerial As String = Nothing

        DevNSerie = String.Empty

        Try
            Dim tInfo As New Symbol.ResourceCoordination.TerminalInfo
            strSerial = tInfo.ESN.ToString()

            DevNSerie = strSerial.ToString

            ' False overwrites the file, so it only ever holds the latest serial.
            Using textWriter As New System.IO.StreamWriter("\" & AppPath & "\Alrivan\LorvaLia.NET\serial.txt", False)
                textWriter.WriteLine(strSerial.ToString())
                textWriter.Close()
            End Using
        Catch ex As Exception
            ' Any failure, including a failed file write after a successful read, returns an empty
            ' string.
            DevNSerie = String.Empty
        End Try

    End Function

    Public Sub Shutdown()
        Dim s As String = Nothing

        Try
            ' Passes no state name, only the reset flag with the force option.
            SetSystemPowerState(s, POWER_STATE_RESET, POWER_FORCE)
        Catch ex As Exception

        End Try
    End Sub
End Class
