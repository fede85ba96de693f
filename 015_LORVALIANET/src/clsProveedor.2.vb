' Loads a supplier's name and Padre value from the Proveedores table through modMain.conTisaM.
Imports Tisa.SQLite

Public Class clsProveedor
    Public Codigo As Integer
    Public Nombre As String
    Public Padre As Integer

    Public Sub New()
    End Sub
    Public Function Cargar() As Boolean
        Return Cargar(Me.Codigo)
    End Function
    ''' <summary>
    ''' Nombre is cleared before the query, so False leaves it Nothing, while Codigo and Padre
    ''' change only when a row matches. SQLite errors and other errors are shown in a message box
    ''' and return False.
    ''' </summary>
    Public Function Cargar(ByVal intCodigo As Integer) As Boolean
        Dim boolOk As Boolean
        Dim dt As DataTable
        Dim sSQL As String

        boolOk = False
        Me.Nombre = Nothing

        Try
            sSQL = "SELECT Nombre, Padre FROM Proveedores WHERE Codigo =" & intCodigo


            dt = modMain.conTisaM.ExecuteQuery(sSQL)
            If dt.Rows.Count > 0 Then
                Me.Codigo = intCodigo
                Me.Nombre = dt.Rows(0).Item("Nombre")
                Me.Padre = dt.Rows(0).Item("Padre")
                boolOk = True
            End If
        Catch se As Tisa.SQLite.SQLiteException
            MsgBox(se.Message, MsgBoxStyle.Critical, "clsProv::Cargar")
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "clsProv::Cargar")
        Finally
            dt = Nothing
        End Try

        Return boolOk
    End Function
End Class
