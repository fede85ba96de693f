' Looks up a customer name by code in the Clientes table through modMain.conTisaM.
Imports Tisa.SQLite

Public Class clsCliente
    Public Codigo As Integer
    Public Nombre As String

    Public Sub New()
    End Sub
    Public Function Cargar() As Boolean
        Return Cargar(Me.Codigo)
    End Function
    ''' <summary>
    ''' Nombre is cleared first, so a missing code or a database error leaves it Nothing and returns
    ''' False. Codigo is overwritten only on a match, and errors are shown in a message box instead
    ''' of being thrown.
    ''' </summary>
    Public Function Cargar(ByVal codigo As Integer) As Boolean
        Dim blnOk As Boolean = False
        Dim dt As DataTable
        Dim sSQL As String

        Me.Nombre = Nothing

        Try
            sSQL = "SELECT Nombre FROM Clientes WHERE Codigo =" & codigo
            dt = modMain.conTisaM.ExecuteQuery(sSQL)
            If dt.Rows.Count > 0 Then
                Me.Codigo = codigo
                Me.Nombre = dt.Rows(0).Item("Nombre")
                blnOk = True
            End If
        Catch se As Tisa.SQLite.SQLiteException
            MsgBox(se.Message, MsgBoxStyle.Critical, "clsCliente::Cargar")
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "clsCliente::Cargar")
        Finally
            dt = Nothing
        End Try

        Return blnOk
    End Function
End Class
