''' <summary>
''' Presents a menu where each option opens a modal child form and disposes it after it closes.
''' Three options reuse frmMenu_Opciones with a TipoOpcion mode. The two placing options share
''' MovUbicar and differ only in the EsUbicarCompra flag. The query option opens
''' frmConsultaUbicacion directly. Digit keys and Escape go through one KeyDown handler to the same
''' click handlers.
''' </summary>
Public Class frmMovUbicaciones_1
    Private intAlmacenInv As Integer

    Private Sub frmMovUbicaciones_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.BringToFront()
    End Sub

    ''' <summary>
    ''' Key 1 opens MovUbicar with EsUbicarCompra True, 2 opens it with False, 3 opens MovReubicar,
    ''' 4 opens frmConsultaUbicacion, and Escape or 0 closes the form.
    ''' </summary>
    Private Sub ProcesaTeclado(ByVal sender As Object, _
                               ByVal e As System.Windows.Forms.KeyEventArgs) _
                               Handles MyBase.KeyDown, cmdSalir.KeyDown, cmdReubicar.KeyDown, cmdUbicarCompra.KeyDown, cmdUbicarTraspaso.KeyDown, cmdConsultar.KeyDown

        Select Case e.KeyCode
            Case Keys.D1
                cmdUbicarCompra_Click(sender, e)
            Case Keys.D2
                cmdUbicarTraspaso_Click(sender, e)
            Case Keys.D3
                cmdReubicar_Click(sender, e)
            Case Keys.D4
                cmdConsultar_Click(sender, e)
            Case Keys.Escape, Keys.D0
                cmdSalir_Click(sender, e)
        End Select

        ' Marks every key as handled, whether it is mapped or not, so the focused button does not
        ' also act on it.
        e.Handled = True

    End Sub

    Private Sub cmdReubicar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdReubicar.Click
        Dim frm As New frmMenu_Opciones

        frm.ModoOperacion = LorvaLia.NET.clsLorvaLia.TipoOpcion.MovReubicar
        frm.ShowDialog()

        frm.Dispose()
        frm = Nothing
    End Sub
    Private Sub cmdSalir_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdSalir.Click
        Me.Close()
    End Sub

    Private Sub cmdConsultar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdConsultar.Click
        Dim frm As New frmConsultaUbicacion

        frm.ShowDialog()

        frm.Dispose()
        frm = Nothing
    End Sub

    Private Sub cmdUbicarTraspaso_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdUbicarTraspaso.Click
        Dim frm As New frmMenu_Opciones

        frm.ModoOperacion = LorvaLia.NET.clsLorvaLia.TipoOpcion.MovUbicar
        ' False picks the other branch of the same MovUbicar mode that cmdUbicarCompra_Click opens
        ' with True.
        frm.EsUbicarCompra = False
        frm.ShowDialog()

        frm.Dispose()
        frm = Nothing
    End Sub

    Private Sub cmdUbicarCompra_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdUbicarCompra.Click
        Dim frm As New frmMenu_Opciones

        frm.ModoOperacion = LorvaLia.NET.clsLorvaLia.TipoOpcion.MovUbicar
        frm.EsUbicarCompra = True
        frm.ShowDialog()

        ' The dialog is only hidden when it closes, so it is disposed explicitly here.
        frm.Dispose()
        frm = Nothing
    End Sub

End Class
