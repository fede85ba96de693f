' Menu form for orders that opens frmMenu_Opciones in one of three operating modes, chosen by
' button or by the number keys 1 to 3. Each choice creates a fresh options form and sets its
' ModoOperacion before showing it modally. It disposes the form once the dialog returns, so no
' options form outlives its handler. Escape or 0 closes the menu, and F3 and F4 step the backlight
' the same way as in frmMenu_Otros.
Partial Public Class frmMenu_Pedidos

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' Listens on the four buttons and txtCaption as well as the form, so the shortcuts work
    ''' whichever of them has focus. The click handlers receive the KeyEventArgs as their EventArgs.
    ''' </summary>
    Private Sub ProcesaTeclado(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown, cmdSalir.KeyDown, _
                                                                                                              cmdProveedor.KeyDown, cmdAlmacen.KeyDown, cmdCheckPProv.KeyDown, txtCaption.KeyDown
        Select Case e.KeyCode

            Case System.Windows.Forms.Keys.D1

                Call cmdProveedor_Click(sender, e)

            Case System.Windows.Forms.Keys.D2

                Call cmdAlmacen_Click(sender, e)

            Case System.Windows.Forms.Keys.D3

                Call cmdCheckPProv_Click(sender, e)

            Case Keys.Escape, Keys.D0

                Call cmdSalir_Click(sender, e)

            Case System.Windows.Forms.Keys.F3

                Dim tBrightness As Integer

                tBrightness = Terminal.API.UnitAPI.DispGetBkltBrightness
                ' Lowered by 5 only when above 5, so the level never drops under 5.
                If tBrightness > 5 Then
                    tBrightness -= 5
                End If
                Terminal.API.UnitAPI.DispSetBkltBrightness(tBrightness)

            Case System.Windows.Forms.Keys.F4

                Dim tBrightness As Integer

                tBrightness = Terminal.API.UnitAPI.DispGetBkltBrightness
                ' Raised by 5 only below 20: 15 becomes 20, and 20 is left as it is.
                If tBrightness < 20 Then
                    tBrightness += 5
                End If
                Terminal.API.UnitAPI.DispSetBkltBrightness(tBrightness)

            Case Else

        End Select

    End Sub

    Private Sub cmdSalir_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdSalir.Click

        Me.Close()

    End Sub

    Private Sub cmdProveedor_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdProveedor.Click

        Dim tForm As LORVALIA.NET.frmMenu_Opciones

        tForm = New LORVALIA.NET.frmMenu_Opciones
        ' The mode must be set before ShowDialog, because the dialog blocks until it is closed and
        ' the form is disposed right after.
        tForm.ModoOperacion = LORVALIA.NET.clsLorvaLia.TipoOpcion.PedProvedor
        tForm.ShowDialog()

        tForm.Dispose()
        tForm = Nothing

    End Sub

    Private Sub cmdAlmacen_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAlmacen.Click


        Dim tForm As LORVALIA.NET.frmMenu_Opciones

        tForm = New LORVALIA.NET.frmMenu_Opciones
        tForm.ModoOperacion = LORVALIA.NET.clsLorvaLia.TipoOpcion.PedAlmacen
        tForm.ShowDialog()

        tForm.Dispose()
        tForm = Nothing

    End Sub

    Private Sub cmdCheckPProv_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCheckPProv.Click

        Dim tForm As LORVALIA.NET.frmMenu_Opciones

        tForm = New LORVALIA.NET.frmMenu_Opciones
        tForm.ModoOperacion = LORVALIA.NET.clsLorvaLia.TipoOpcion.CheckPedProvedor
        tForm.ShowDialog()

        tForm.Dispose()
        tForm = Nothing

    End Sub

    Private Sub frmMenu_Pedidos_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub
End Class
