''' <summary>
''' Shows two prices and records whether the user accepts. Callers set precioArticulo and
''' precioNuevo before showing the form, then read resultado afterwards; only the accept button sets
''' it True.
''' </summary>
Public Class frmAvisoPVP

    Public precioArticulo As Decimal
    Public precioNuevo As Decimal
    Public resultado As Boolean

    Private Sub cmdAceptar_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cmdAceptar.KeyPress
        ' Enter pressed on a focused button runs that button's click handler.
        If e.KeyChar = Chr(Keys.Enter) Then
            cmdAceptar_Click(sender, e)
        End If
    End Sub

    Private Sub cmdAceptar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAceptar.Click

        resultado = True
        Me.Close()

    End Sub

    Private Sub cmdCancelar_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cmdCancelar.KeyPress
        If e.KeyChar = Chr(Keys.Enter) Then
            cmdCancelar_Click(sender, e)
        End If
    End Sub

    Private Sub cmdCancelar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancelar.Click

        Me.Close()

    End Sub

    Private Sub AvisoPVP_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Reset on every load, so cancelling or closing the window yields False.
        resultado = False

        lblPrec1.Text = precioArticulo.ToString
        lblPrec2.Text = precioNuevo.ToString

    End Sub
End Class
