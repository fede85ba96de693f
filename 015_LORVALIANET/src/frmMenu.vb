' Builds the main menu as a stack of white panels, each with up to seven numbered buttons, and
' sends both clicks and digit keys to handlers that open modal sub-forms. On load it opens the
' database, reads company settings, builds the menu filtered by a hide mask, closes the database
' and starts a timer. AddOption and NewPage share the page and button counters and record each
' button's digit key in Opciones. ProcesaTeclado searches Opciones using the current page, so
' intPageIndex must always match the visible panel.
Imports System.Data
Imports System.Windows.Forms
Imports System.Data.SQLite
Imports LorvaLia.NET.clsLorvaLia

Public Class frmMenu

    ''' <summary>
    ''' Read from the Empresas table in CargarParametros and passed to the sub-forms for entries,
    ''' probes, invoicing, settlements and template probes.
    ''' </summary>
    Public ControlArticuloProv As Boolean
    ''' <summary>
    ''' Bit mask of options to hide, one bit per positive option Id; a set bit stops AddOption from
    ''' creating that button.
    ''' </summary>
    Private lngOptionsHide As Long
    ''' <summary>
    ''' intBtnIndex is the 1-based slot of the next button on the page being built; intPageIndex is
    ''' the page being built during CrearMenu and the visible page afterwards.
    ''' </summary>
    Private intBtnIndex As Integer, intPageIndex As Integer
    Private Pages() As Panel
    Private btnFont As Font
    ''' <summary>
    ''' True only when the inventory warehouse is set (code above 0) and its ControlUbicacion column
    ''' is non-null and true.
    ''' </summary>
    Private ControlUbicaciones As Boolean

    ''' <summary>
    ''' One entry per AddOption call, navigation buttons included, in call order; hidden options
    ''' leave their slot as Nothing.
    ''' </summary>
    Private Opciones(25) As clsOpcionKey
    Private indexKeyOpcions As Int32

    Public Event EjecutarOpcion(ByVal op As Short, ByRef ehClick As EventHandler)

    Private Sub frmMenu_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        txtCaption.Text = "LorvaLia.NET"

        OpenDatabase()
        CargarParametros()
        CrearMenu()
        CloseDatabase()

        tmrCheck.Enabled = True


    End Sub

    Private Sub CargarParametros()
        Dim cmdParams As SQLiteCommand = Nothing, rdrParams As SQLiteDataReader = Nothing
        BringToFront()
        If conAlrivanM.State = System.Data.ConnectionState.Open Then
            'sacamos los parametros
            Try
                ' Only the first row is read, so the first company and its inventory warehouse
                ' decide both flags; the LEFT JOIN keeps the company row even when no warehouse
                ' matches.
                cmdParams = New SQLiteCommand("SELECT e.*, a.ControlUbicacion FROM Empresas e LEFT JOIN Almacenes a ON a.Codigo = e.Almacen_Inventario", conAlrivanM)
                If Not cmdParams Is Nothing Then
                    rdrParams = cmdParams.ExecuteReader()
                    ' Reset before reading, so a missing row or an unset warehouse leaves location
                    ' control off.
                    ControlUbicaciones = False
                    If rdrParams.Read() Then
                        ControlArticuloProv = CBool(rdrParams("TER_ControlArticulosProv"))
                        ' The IsDBNull test comes first because the LEFT JOIN yields a null
                        ' ControlUbicacion when no warehouse matches, and CBool cannot convert
                        ' that.
                        If CInt(rdrParams("Almacen_Inventario")) > 0 Then ControlUbicaciones = Not IsDBNull(rdrParams("ControlUbicacion")) AndAlso CBool(rdrParams("ControlUbicacion"))
                    End If
                End If
            Catch ex As SQLiteException
                ' On a database error, supplier article control is turned off for every sub-form
                ' that receives it.
                ControlArticuloProv = False
            Finally
                If rdrParams IsNot Nothing Then
                    rdrParams.Close()
                    rdrParams.Dispose()
                End If
            End Try

        End If

    End Sub

    Private Sub CrearMenu()

        Dim verClienteDevoluciones As Short
        Dim verException As Exception

        ' If the first parameter cannot be read or converted, the mask stays 0 and every option is
        ' shown; if only the second fails, verClienteDevoluciones stays 0 and the option is
        ' labelled DEVOLUCIONES.
        lngOptionsHide = 0
        Try
            lngOptionsHide = CLng(DevParametros("Cap_OpcionesOcultar"))
            verClienteDevoluciones = CShort(DevParametros("Cap_MetodoDevoluciones"))
        Catch ex As Exception
            verException = ex
        End Try

        indexKeyOpcions = 0

        ' NewPage increments first, so starting at -1 makes the first panel page 0.
        intPageIndex = -1
        NewPage()

        btnFont = New Font("Tahoma", 9.75, System.Drawing.FontStyle.Bold)

        ' Each Id is a distinct power of two so it can be tested against the hide mask. The order
        ' of these calls sets each button's page and digit.
        AddOption(1, "ENTRADAS", AddressOf cmdEntradas_Click)
        AddOption(2, "INVENTARIO", AddressOf cmdInventario_Click)
        AddOption(4, "PEDIDOS", AddressOf cmdPedidos_Click)
        AddOption(8, "ETIQUETAS", AddressOf cmdEtiquetas_Click)
        AddOption(16, "TRASPASOS", AddressOf cmdTraspasos_Click)
        AddOption(32, "ARTICULOS", AddressOf cmdArticulos_Click)
        AddOption(64, "SONDEOS", AddressOf cmdSondeos_Click)
        AddOption(128, "FACTURACION", AddressOf cmdFacturacion_Click)
        AddOption(256, "REGULARIZACIONES", AddressOf cmdRegularizacion_Click)

        If verClienteDevoluciones = 2 Then
            AddOption(512, "ETIQUETAS CENTRAL", AddressOf cmdDevoluciones_Click)
        Else
            AddOption(512, "DEVOLUCIONES", AddressOf cmdDevoluciones_Click)
        End If

        AddOption(1024, "GESTION", AddressOf cmdGestiones_Click)
        AddOption(2048, "LIQUIDACIONES", AddressOf cmdLiquidacion_Click)
        AddOption(4096, "SONDEOS X PLANTILLAS", AddressOf cmdSondeosPlantillas_Click)
        AddOption(8192, "PREFACTURAS", AddressOf cmdPrefactura_Click)
        AddOption(16384, "MOV.UBICACIONES", AddressOf cmdMovUbicaciones_Click)
        AddOption(32768, "COMPROBACION DE STOCK", AddressOf cmdComprobacionStock_Click)
        AddOption(262144, "PREPARAR PEDIDOS", AddressOf cmdPrepararPedidosOnline_Click)

        ' Added last, so it goes on the final page; a negative Id bypasses the hide mask and never
        ' starts a new page.
        AddOption(-3, "CONFIGURACION", AddressOf cmdOtros_Click)

        'saltamos a la pagina 0
        intPageIndex = 0
        Pages(0).Visible = True

    End Sub

    Private Sub AddOption(ByVal Id As Long, ByVal Nombre As String, ByRef ehClick As EventHandler)
        Dim i As Int32, btn As Button

        ' Negative Ids are navigation and configuration buttons and are always shown. Example:
        ' with mask 6, Ids 2 and 4 give a non-zero AND and are skipped.
        If Id < 0 OrElse (lngOptionsHide And Id) = 0 Then

            If Id > 0 Then
                ' The seventh slot is used for the next-page button. After six options,
                ' intBtnIndex is 7, so the next visible option first adds SIGUIENTE MENU as item
                ' 7, opens a new page and adds MENU ANTERIOR as item 1; the option then becomes
                ' item 2.
                If (intBtnIndex Mod 7) = 0 Then
                    'añadimos la pagina siguiente
                    AddOption(-1, "SIGUIENTE MENU", AddressOf cmdNextPage_Click)
                    NewPage()
                    AddOption(-2, "MENU ANTERIOR", AddressOf cmdBeforePage_Click)
                End If
            End If

            btn = New Button
            btn.Font = btnFont
            btn.Height = 40
            btn.Left = 14
            btn.Width = 211

            'ALEJAMOS EL BOTON DE CONFIGURACION DEL RESTO DE OPCIONES
            If Id = -3 Then
                ' Always in the seventh row, 40*6+2 = 242, the same row a next-page button uses,
                ' whatever its numbered slot.
                btn.Top = (btn.Height * 6) + 2
            Else
                ' Rows are 40 pixels apart from 2: slot 1 at 2, slot 3 at 82.
                btn.Top = ((btn.Height * (intBtnIndex - 1)) + 2)
            End If

            btn.Text = intBtnIndex.ToString & ". " & Nombre

            ' The key is page*10+slot; for example, slot 2 on page 1 gives 12. ProcesaTeclado
            ' rebuilds the same number from the digit pressed.
            Opciones(indexKeyOpcions) = New clsOpcionKey(Id, (intPageIndex * 10) + intBtnIndex)
            Pages(intPageIndex).Controls.Add(btn)

            btn.Visible = True
            AddHandler btn.Click, ehClick

            intBtnIndex += 1

        End If

        ' Incremented even for hidden options, so slot positions follow the order of the calls,
        ' not the number of buttons.
        indexKeyOpcions += 1


    End Sub

    Private Sub ProcesaTeclado(ByVal sender As Object, ByVal e As KeyEventArgs) Handles MyBase.KeyDown
        Dim keyOpcion As Int32, opcId As Int64, idx As Int32
        If e.KeyCode < Keys.D0 OrElse e.KeyCode > Keys.D9 Then Exit Sub
        ' Keys.D0 is 48, so subtracting 48 gives the digit. Pressing 3 on page 1 looks for key 13,
        ' so only buttons on the visible page can be reached.
        keyOpcion = (intPageIndex * 10) + (e.KeyCode - 48)
        For idx = 0 To Opciones.Length - 1
            If Not Opciones(idx) Is Nothing Then
                If (Opciones(idx).Key = keyOpcion) Then
                    opcId = Opciones(idx).Id
                    Exit For
                End If
            End If
        Next
        ' If no key matches, opcId stays 0, which matches no case, so nothing happens.
        Select Case opcId
            ' Handlers are called with Nothing for sender and e, so they must not use either
            ' argument.
            Case -2 : cmdBeforePage_Click(Nothing, Nothing)
            Case -1 : cmdNextPage_Click(Nothing, Nothing)
            Case -3 : cmdOtros_Click(Nothing, Nothing)
            Case 1 : cmdEntradas_Click(Nothing, Nothing)
            Case 2 : cmdInventario_Click(Nothing, Nothing)
            Case 4 : cmdPedidos_Click(Nothing, Nothing)
            Case 8 : cmdEtiquetas_Click(Nothing, Nothing)
            Case 16 : cmdTraspasos_Click(Nothing, Nothing)
            Case 32 : cmdArticulos_Click(Nothing, Nothing)
            Case 64 : cmdSondeos_Click(Nothing, Nothing)
            Case 128 : cmdFacturacion_Click(Nothing, Nothing)
            Case 256 : cmdRegularizacion_Click(Nothing, Nothing)
            Case 512 : cmdDevoluciones_Click(Nothing, Nothing)
            Case 1024 : cmdGestiones_Click(Nothing, Nothing)
            Case 2048 : cmdLiquidacion_Click(Nothing, Nothing)
            Case 4096 : cmdSondeosPlantillas_Click(Nothing, Nothing)
            Case 8192 : cmdPrefactura_Click(Nothing, Nothing)
            Case 16384 : cmdMovUbicaciones_Click(Nothing, Nothing)
            Case 32768 : cmdComprobacionStock_Click(Nothing, Nothing)
            Case 262144 : cmdPrepararPedidosOnline_Click(Nothing, Nothing)
        End Select
    End Sub

    Private Sub NewPage()
        ' The new panel is hidden and becomes the target of later buttons, with its numbering
        ' restarted at 1.
        intPageIndex += 1
        Dim nPanel As Panel
        intBtnIndex = 1
        ' Preserve keeps the panels already built while the array grows by one.
        ReDim Preserve Pages(intPageIndex)
        nPanel = New Panel
        nPanel.Left = 0
        nPanel.Top = 23
        nPanel.Width = 240
        nPanel.Height = 296
        nPanel.Visible = False
        nPanel.BackColor = System.Drawing.Color.White
        Me.Controls.Add(nPanel)
        Pages(intPageIndex) = nPanel
    End Sub

    Private Sub cmdEntradas_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        ' Each menu option opens its sub-form modally and disposes it after it closes, so a new
        ' instance is built each time.
        Dim frmNew As New frmMenu_Opciones
        frmNew.ModoOperacion = clsLorvaLia.TipoOpcion.Entrada
        frmNew.ControlArticuloProv = ControlArticuloProv
        frmNew.ShowDialog()

        frmNew.Dispose()
        frmNew = Nothing

    End Sub

    Private Sub cmdArticulos_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim frmNew As New frmArticulos
        frmNew.ShowDialog()

        frmNew.Dispose()
        frmNew = Nothing
    End Sub

    Private Sub cmdInventario_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim frmNew As New frmMenu_Opciones
        frmNew.ModoOperacion = clsLorvaLia.TipoOpcion.Inventario
        frmNew.ShowDialog()

        frmNew.Dispose()
        frmNew = Nothing

    End Sub

    Private Sub cmdEtiquetas_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim frmNew As New frmMenu_Opciones
        frmNew.ModoOperacion = clsLorvaLia.TipoOpcion.Etiqueta
        frmNew.ShowDialog()

        frmNew.Dispose()
        frmNew = Nothing

    End Sub

    Private Sub cmdTraspasos_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim frmNew As New frmMenu_Opciones
        frmNew.ModoOperacion = clsLorvaLia.TipoOpcion.Traspaso
        frmNew.ShowDialog()

        frmNew.Dispose()
        frmNew = Nothing

    End Sub

    Private Sub cmdPedidos_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim frmNew As New frmMenu_Pedidos
        frmNew.ShowDialog()

        frmNew.Dispose()
        frmNew = Nothing

    End Sub

    Private Sub cmdNextPage_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Only reached from a page that has a next-page button, so the index stays within Pages.
        Pages(intPageIndex).Visible = False
        intPageIndex += 1
        Pages(intPageIndex).Visible = True
    End Sub

    Private Sub cmdBeforePage_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Only reached from MENU ANTERIOR, which NewPage adds only to pages after the first, so
        ' the index never goes below 0.
        Pages(intPageIndex).Visible = False
        intPageIndex -= 1
        Pages(intPageIndex).Visible = True
    End Sub

    Private Sub cmdSondeos_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim frmNew As New frmMenu_Opciones
        frmNew.ModoOperacion = clsLorvaLia.TipoOpcion.Sondeos
        frmNew.ControlArticuloProv = ControlArticuloProv
        frmNew.ShowDialog()

        frmNew.Dispose()
        frmNew = Nothing

    End Sub

    Private Sub cmdFacturacion_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim frmNew As New frmMenu_Opciones
        frmNew.ModoOperacion = clsLorvaLia.TipoOpcion.Facturacion
        frmNew.ControlArticuloProv = ControlArticuloProv  'tarifas de proveedores

        frmNew.ShowDialog()

        frmNew.Dispose()
        frmNew = Nothing

    End Sub

    Private Sub cmdRegularizacion_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim frmNew As New frmMenu_Opciones
        frmNew.ModoOperacion = clsLorvaLia.TipoOpcion.Regularizacion
        frmNew.ShowDialog()

        frmNew.Dispose()
        frmNew = Nothing
    End Sub

    Private Sub cmdDevoluciones_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim frmNew As New frmMenu_Opciones
        frmNew.ModoOperacion = clsLorvaLia.TipoOpcion.Devolucion
        frmNew.ShowDialog()

        frmNew.Dispose()
        frmNew = Nothing
    End Sub

    Private Sub cmdGestiones_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim frmNew As New frmMenu_Opciones
        frmNew.ModoOperacion = clsLorvaLia.TipoOpcion.Gestion
        frmNew.ShowDialog()

        frmNew.Dispose()
        frmNew = Nothing
    End Sub

    Private Sub cmdLiquidacion_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim frmNew As New frmMenu_Opciones
        frmNew.ModoOperacion = clsLorvaLia.TipoOpcion.Liquidacion
        frmNew.ControlArticuloProv = ControlArticuloProv
        frmNew.ShowDialog()

        frmNew.Dispose()
        frmNew = Nothing
    End Sub

    Private Sub cmdComprobacionStock_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim frmNew As New frmComprobacionStock
        frmNew.ShowDialog()

        frmNew.Dispose()
        frmNew = Nothing
    End Sub

    Private Sub cmdOtros_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim frmNew As New frmMenu_Otros
        frmNew.ShowDialog()

        frmNew.Dispose()
        frmNew = Nothing
    End Sub

    Private Sub cmdSondeosPlantillas_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim frmNew As New frmMenu_Opciones
        frmNew.ModoOperacion = clsLorvaLia.TipoOpcion.SondeosPlantillas
        frmNew.ControlArticuloProv = ControlArticuloProv
        frmNew.ShowDialog()

        frmNew.Dispose()
        frmNew = Nothing
    End Sub

    Private Sub cmdMovUbicaciones_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim cmParams As SQLiteCommand = Nothing, rdrParams As SQLiteDataReader = Nothing
        Dim frmUbicaciones As New frmMovUbicaciones_1
        OpenDatabase()
        If conAlrivanM.State = System.Data.ConnectionState.Open Then

            Try
                ' The setting is read again on each click, so a change since load is picked up;
                ' with no row, or a warehouse code of 0 or less, the value from load is kept.
                cmParams = New SQLiteCommand("SELECT a.ControlUbicacion, e.* FROM Empresas e LEFT JOIN Almacenes a ON a.Codigo = e.Almacen_Inventario", conAlrivanM)
                rdrParams = cmParams.ExecuteReader()

                If rdrParams.Read() Then
                    If CInt(rdrParams("Almacen_Inventario")) > 0 Then
                        ControlUbicaciones = Not IsDBNull(rdrParams("ControlUbicacion")) AndAlso CBool(rdrParams("ControlUbicacion"))
                    End If
                End If
            Catch ex As SQLiteException
            Finally
                If rdrParams IsNot Nothing Then
                    rdrParams.Close()
                    rdrParams.Dispose()
                End If
            End Try
        End If

        ' Closed before the dialog opens, so the form holds no connection open from this menu.
        CloseDatabase()

        ' The form was built before the check, so it is disposed here when the warehouse has no
        ' location control.
        If ControlUbicaciones = False Then
            MsgBox("El almacén actual no tiene control de ubicación.", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "LorvaLia.NET")
            frmUbicaciones.Dispose()
            Exit Sub
        End If
        frmUbicaciones.ShowDialog()

        frmUbicaciones.Dispose()
        frmUbicaciones = Nothing

    End Sub

    Private Sub cmdPrefactura_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim frmNew As New frmMenu_Opciones
        frmNew.ModoOperacion = clsLorvaLia.TipoOpcion.Prefactura
        frmNew.ShowDialog()

        frmNew.Dispose()
        frmNew = Nothing

    End Sub
    Private Sub cmdPrepararPedidosOnline_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim frmNew As New frmMenu_Opciones
        frmNew.ModoOperacion = clsLorvaLia.TipoOpcion.PrepararPedidosOnline
        frmNew.ShowDialog()

        frmNew.Dispose()
        frmNew = Nothing
    End Sub

    Private Sub cmdSalir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Closing the menu alone may not end the program, so Application.Exit also stops the
        ' message loop and closes every other open form.
        Me.Close()
        Application.Exit()
    End Sub

    ''' <summary>
    ''' Enabled only after the menu is built in Load, so the first tick always finds a finished
    ''' menu.
    ''' </summary>
    Private Sub tmrCheck_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrCheck.Tick
        CheckRestarDevice()
    End Sub

End Class
