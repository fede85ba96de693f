' Loads one customer's name from Clientes by numeric code. The parameterless Cargar reuses the
' Codigo already held.
Imports System.Data.SQLite

Public Class clsCliente

    Public Codigo As Integer
    Public Nombre As String

    Public Function Cargar() As Boolean
        Return Cargar(Me.Codigo)
    End Function

    ''' <summary>
    ''' Returns True only when the row exists. Nombre is cleared first, so a miss or an error leaves
    ''' it Nothing, and Codigo changes only on success. Any exception is shown in a message box and
    ''' yields False.
    ''' </summary>
    Public Function Cargar(ByVal codigo As Integer) As Boolean
        Dim cmd As SQLiteCommand = Nothing
        Dim lector As SQLiteDataReader = Nothing
        ' Valores por defecto
        Cargar = False
        Me.Nombre = Nothing

        Try
            Dim SQL As String = "SELECT Nombre FROM Clientes WHERE Codigo =" & codigo
            cmd = New SQLiteCommand(SQL, conAlrivanM)
            lector = cmd.ExecuteReader

            If lector.Read Then
                Me.Codigo = codigo
                Me.Nombre = lector("Nombre").ToString
                Cargar = True
            End If

        Catch exSQL As System.Data.SQLite.SQLiteException
            MsgBox(exSQL.Message, MsgBoxStyle.Critical, "clsCliente::Cargar")

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "clsCliente::Cargar")

        Finally

            If lector IsNot Nothing Then
                lector.Close()
                lector.Dispose()
            End If
            If cmd IsNot Nothing Then cmd.Dispose()

        End Try

    End Function

End Class
