' Asks the user to confirm recording an EAN as a competitor barcode for an article and, on
' acceptance, inserts it into Articulos_CBarras_Competencia. The caller sets cod_articulo and ean
' before showing the form, then reads resultado after it closes: True only when the insert ran,
' False after cancel, Escape or a database error.
Imports System.Data.SQLite

Public Class frmAviso
    Public cod_articulo As Integer
    Public cod_empresa As Integer
    Public ean As String
    Public resultado As Boolean

    Private Sub frmAviso_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        If e.KeyChar = Chr(27) Then
            Me.Close()
        End If
    End Sub

    Private Sub frmAviso_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        resultado = False
        Me.lblEan.Text = ean
    End Sub

    Private Sub cmdAceptar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAceptar.Click
        Dim comInsert As SQLiteCommand = Nothing
        Dim sentencia As String = Nothing

        Try
            ' The article code is an Integer, so it is concatenated directly, while the EAN text
            ' goes through the @ean parameter.
            sentencia = "INSERT INTO Articulos_CBarras_Competencia (Cod_Articulo, Cod_Barras) VALUES (" & cod_articulo & ", @ean)"
            comInsert = New SQLiteCommand(sentencia, conAlrivanM)
            comInsert.Parameters.AddWithValue("@ean", ean)
            comInsert.ExecuteNonQuery()
            resultado = True
        Catch ex As SQLiteException
            ' On a SQLite error the statement and message are shown, resultado stays False, and
            ' the form still closes below.
            MsgBox(sentencia)
            MsgBox(ex.Message, MsgBoxStyle.Critical, "LorvaLia.NET")
        Finally
            comInsert.Dispose()
        End Try
        Me.Close()
    End Sub

    Private Sub cmdCancelar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancelar.Click
        Me.Close()
    End Sub

    Private Sub cmdCancelar_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cmdCancelar.KeyPress
        ' Enter on the focused button runs the same handler as a click.
        If e.KeyChar = Chr(13) Then
            cmdCancelar_Click(sender, e)
        End If
    End Sub

    Private Sub cmdAceptar_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cmdAceptar.KeyPress
        If e.KeyChar = Chr(13) Then
            cmdAceptar_Click(sender, e)
        End If
    End Sub
End Class
