''' <summary>
''' Second-level menu form that opens the operation screens and moves between menu levels. On load
''' it reads flags from the first company row over the shared connection conAlrivanM. The digit keys
''' 1 to 7, and Enter on some buttons, are routed to the button click handlers. Each operation
''' button opens a modal frmMenu_Opciones set to one TipoOpcion mode. The previous menu is passed in
''' and shown by Atras, while the next menu is created with this form and reused by Más.
''' </summary>
Public Class frmMenu_2

    ''' <summary>
    ''' Previous menu, set by the constructor and shown again by cmdAtras_Click.
    ''' </summary>
    Private frmM1 As frmMenu_1
    ''' <summary>
    ''' Created once along with this form and given a reference to it, so each Más press shows the
    ''' same instance; it is disposed in the Closing handler.
    ''' </summary>
    Private frmM3 As New frmMenu_3(Me)
    ''' <summary>
    ''' Filled in Load and passed only to the Sondeos and Facturacion option forms.
    ''' </summary>
    Public ControlArticuloProv As Boolean
    Private ControlUbicaciones As Boolean

    Public Sub New(ByVal frmParen As frmMenu_1)
        MyBase.New()

        'El Diseñador de Windows Forms requiere esta llamada.
        InitializeComponent()

        frmM1 = frmParen

    End Sub

    ''' <summary>
    ''' Releases the next-level menu that this form created.
    ''' </summary>
    Private Sub frmMenu_2_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing

        frmM3.Dispose()
        frmM3 = Nothing

    End Sub
    ''' <summary>
    ''' The query runs only when conAlrivanM is already open; otherwise both flags keep whatever
    ''' values they already had.
    ''' </summary>
    Private Sub frmPrincipal_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim cmd As System.Data.SQLite.SQLiteCommand = Nothing
        Dim rs As System.Data.SQLite.SQLiteDataReader = Nothing

        Me.BringToFront()

        If conAlrivanM.State = ConnectionState.Open Then

            Try

                cmd = New System.Data.SQLite.SQLiteCommand("SELECT e.*, a.ControlUbicacion FROM Empresas e LEFT JOIN Almacenes a ON a.Codigo = e.Almacen_Inventario", conAlrivanM)
                rs = cmd.ExecuteReader()

                'Valor por defecto
                ControlUbicaciones = False

                ' Only the first Empresas row is used; with no rows, ControlArticuloProv is left
                ' unchanged.
                If rs.Read() Then
                    ControlArticuloProv = CBool(rs("TER_ControlArticulosProv"))
                    ' The LEFT JOIN gives a null ControlUbicacion when no warehouse matches, so it
                    ' is read only when Almacen_Inventario is above zero and the value is not null;
                    ' otherwise the False default stays.
                    If CInt(rs("Almacen_Inventario")) > 0 AndAlso Not IsDBNull(rs("ControlUbicacion")) Then ControlUbicaciones = CBool(rs("ControlUbicacion"))
                End If

            Catch ex As System.Data.SQLite.SQLiteException

                ' Only SQLite errors are caught here, and they switch the provider-article flag
                ' off.
                ControlArticuloProv = False

            Finally

                ' The reader is closed before the command that produced it is disposed.
                If rs IsNot Nothing Then
                    rs.Close()
                    rs.Dispose()
                End If

                If cmd IsNot Nothing Then
                    cmd.Dispose()
                End If

            End Try

        End If
    End Sub
    ''' <summary>
    ''' Focus is passed on to the Atras button, so the caption box never keeps focus.
    ''' </summary>
    Private Sub txtCaption_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCaption.GotFocus
        Me.cmdAtras.Focus()
    End Sub
    ''' <summary>
    ''' Maps each digit key to the button with that number. For example, pressing 3 runs
    ''' cmdFacturacion_Click, as if that button had been clicked.
    ''' </summary>
    Private Sub ProcesaTeclado(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown, _
        cmdSondeos.KeyDown, _
        cmdRegularizacion.KeyDown, _
        cmdFacturacion.KeyDown, _
        cmdDevoluciones.KeyDown, _
        cmdGestiones.KeyDown, _
        txtCaption.KeyDown, _
        cmdMas.KeyDown, _
        cmdAtras.KeyDown

        Select Case e.KeyCode
            Case Keys.D1
                Call cmdAtras_Click(sender, e)
            Case Keys.D2
                Call cmdSondeos_Click(sender, e)
            Case Keys.D3
                Call cmdFacturacion_Click(sender, e)
            Case Keys.D4
                Call cmdRegularizacion_Click(sender, e)
            Case Keys.D5
                Call cmdDevoluciones_Click(sender, e)
            Case Keys.D6
                Call cmdGestiones_Click(sender, e)
            Case Keys.D7
                Call cmdMas_Click(sender, e)
        End Select

    End Sub

    Private Sub ProcesarEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MyBase.KeyPress, _
        cmdSondeos.KeyPress, _
        cmdRegularizacion.KeyPress, _
        cmdFacturacion.KeyPress, _
        cmdAtras.KeyPress

        ' The button's Tag is expected to hold its digit. Adding 48 turns it into the matching
        ' Keys.D code, so Tag "3" gives 51, which is Keys.D3, which opens Facturacion.
        If e.KeyChar = ChrW(Keys.Return) Then ProcesaTeclado(sender, New System.Windows.Forms.KeyEventArgs(CType(CInt(DirectCast(sender, Button).Tag) + 48, Keys)))

    End Sub

    Private Sub cmdSondeos_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSondeos.Click

        Dim frmGes As New frmMenu_Opciones

        frmGes.ModoOperacion = clsLorvaLia.TipoOpcion.Sondeos
        frmGes.ControlArticuloProv = ControlArticuloProv

        ' ShowDialog blocks until the options form closes. A form shown modally is not disposed on
        ' close, so it is disposed explicitly.
        frmGes.ShowDialog()
        frmGes.Dispose()
        frmGes = Nothing

    End Sub

    Private Sub cmdMas_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdMas.Click

        ' Shown modelessly, so this menu stays open behind it.
        frmM3.Show()

    End Sub

    Private Sub cmdAtras_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAtras.Click

        ' The previous menu is shown without hiding or closing this form.
        frmM1.Show()

    End Sub

    Private Sub cmdFacturacion_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdFacturacion.Click

        Dim frmGes As New frmMenu_Opciones

        frmGes.ModoOperacion = clsLorvaLia.TipoOpcion.Facturacion
        frmGes.ControlArticuloProv = ControlArticuloProv

        frmGes.ShowDialog()
        frmGes.Dispose()
        frmGes = Nothing

    End Sub

    Private Sub cmdRegularizacion_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRegularizacion.Click

        Dim frmGes As New frmMenu_Opciones

        ' Unlike Sondeos and Facturacion, this mode does not receive ControlArticuloProv.
        frmGes.ModoOperacion = clsLorvaLia.TipoOpcion.Regularizacion

        frmGes.ShowDialog()
        frmGes.Dispose()
        frmGes = Nothing

    End Sub

    Private Sub cmdDevoluciones_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDevoluciones.Click

        Dim frmGes As New frmMenu_Opciones

        ' Same modal pattern as the other options, with no provider flag passed.
        frmGes.ModoOperacion = clsLorvaLia.TipoOpcion.Devolucion
        frmGes.ShowDialog()
        frmGes.Dispose()
        frmGes = Nothing

    End Sub

    Private Sub cmdGestiones_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdGestiones.Click

        Dim frmGes As New frmMenu_Opciones

        frmGes.ModoOperacion = clsLorvaLia.TipoOpcion.Gestion
        frmGes.ShowDialog()
        frmGes.Dispose()
        frmGes = Nothing

    End Sub
End Class
