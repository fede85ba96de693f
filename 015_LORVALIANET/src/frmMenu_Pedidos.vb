''' <summary>
''' Offers a menu whose three buttons each open a new modal frmMenu_Opciones set to a different
''' clsLorvaLia.TipoOpcion mode. The menu blocks until that form closes and then disposes it. One
''' KeyDown handler maps digit keys onto the same click handlers. Focus that lands on txtCaption is
''' passed on to the first button.
''' </summary>
Public Class frmMenu_Pedidos
    Public AlmacenActual As Short

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Private Sub txtCaption_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCaption.GotFocus
        ' Moves focus to a button whose KeyDown is also routed to ProcesaTeclado, so the digit
        ' shortcuts keep working.
        cmdProveedor.Focus()
    End Sub

    ''' <summary>
    ''' Key 1 opens PedProvedor mode, 2 opens PedAlmacen, 3 opens CheckPedProvedor, and Escape or 0
    ''' closes the menu. The KeyEventArgs is passed on as the click handlers' EventArgs. e.Handled
    ''' is left unset here.
    ''' </summary>
    Private Sub ProcesaTeclado(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown, cmdSalir.KeyDown, cmdProveedor.KeyDown, cmdAlmacen.KeyDown, cmdCheckPProv.KeyDown, txtCaption.KeyDown
        Select Case e.KeyCode
            Case Keys.D1
                cmdProveedor_Click(sender, e)
            Case Keys.D2
                cmdAlmacen_Click(sender, e)
            Case Keys.D3
                cmdCheckPProv_Click(sender, e)
            Case Keys.Escape, Keys.D0
                cmdSalir_Click(sender, e)
        End Select
    End Sub
    Private Sub cmdSalir_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdSalir.Click
        Me.Close()
    End Sub

    Private Sub cmdProveedor_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdProveedor.Click
        Dim frm As New frmMenu_Opciones

        frm.ModoOperacion = LorvaLia.NET.clsLorvaLia.TipoOpcion.PedProvedor
        frm.ShowDialog()

        ' A form shown with ShowDialog is only hidden when it closes, not disposed, so it is
        ' released here once the dialog returns.
        frm.Dispose()
        frm = Nothing
    End Sub

    Private Sub cmdAlmacen_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAlmacen.Click
        Dim frm As New frmMenu_Opciones

        frm.ModoOperacion = LorvaLia.NET.clsLorvaLia.TipoOpcion.PedAlmacen
        frm.ShowDialog()

        frm.Dispose()
        frm = Nothing
    End Sub

    Private Sub cmdCheckPProv_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCheckPProv.Click
        Dim frm As New frmMenu_Opciones

        frm.ModoOperacion = LorvaLia.NET.clsLorvaLia.TipoOpcion.CheckPedProvedor
        frm.ShowDialog()

        frm.Dispose()
        frm = Nothing

    End Sub

    Private Sub frmMenu_Pedidos_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

    Private Sub txtCaption_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtCaption.TextChanged

    End Sub
End Class
