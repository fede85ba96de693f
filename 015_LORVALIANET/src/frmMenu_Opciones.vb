''' <summary>
''' Acts as the per-operation menu of the capture terminal. The caller sets ModoOperacion, and
''' EsUbicarCompra for placement moves, and the form then offers capture, review, delete and
''' download of that operation's records through buttons or the digit keys 1 to 4 and 0. On load it
''' reads from the master connection whether the inventory warehouse uses location control, which
''' later picks location-aware capture screens. Download exports this terminal's rows of the mode's
''' Cap_ table to a tab-separated text file, deletes those rows, lists the pending files, uploads
''' them by FTP when wifi.txt exists, and starts tmrBlink to watch the folder until the exports are
''' gone. The strTabla and strNSerieDescarga fields carry the download's table and serial from
''' cmdDescargar_Click to the timer.
''' </summary>
Public Class frmMenu_Opciones
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        InitializeComponent()

    End Sub

#End Region

#Region "variables"
    ''' <summary>
    ''' Set by the caller before the form is shown. Every Select Case in this form branches on it,
    ''' so a new operation must be added to Load, cmdGrabar_Click, cmdDescargar_Click and
    ''' cmdBorrar_Click together, or it gets no caption, screen, table or delete query.
    ''' </summary>
    Public ModoOperacion As clsLorvaLia.TipoOpcion
    ''' <summary>
    ''' Read only in MovUbicar mode. True selects the purchase placement flow (caption, screen,
    ''' export file suffix, parameter Cap_UbicarEnlazarCompra) and False selects the transfer flow
    ''' (Cap_UbicarEnlazarTraspaso).
    ''' </summary>
    Public EsUbicarCompra As Boolean
    ''' <summary>
    ''' Not used by this form itself; it is forwarded unchanged to frmEntradas_1 when the Entrada
    ''' capture is opened.
    ''' </summary>
    Public ControlArticuloProv As Boolean
    ''' <summary>
    ''' Table of the last download, set in cmdDescargar_Click. tmrBlink_Tick and UploadFile build
    ''' their file mask from it, and the timer is enabled at the end of a download, after this has
    ''' been set.
    ''' </summary>
    Private strTabla As String
    ''' <summary>The terminal's serial, set by cmdDescargar with strTabla and read by tmrBlink_Tick.</summary>
    Private strNSerieDescarga As String
    ''' <summary>
    ''' True only when the company's inventory warehouse code is above zero and that warehouse's
    ''' ControlUbicacion flag is set. It is computed once in Load, picks the location-aware
    ''' Inventario, Traspaso and Facturacion screens, and is passed to frmEntradas_1.
    ''' </summary>
    Private ControlUbicaciones As Boolean
#End Region

#Region "Form Terminal"

    Private Sub frmMenu_Opciones_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' Stopping the timer here keeps tmrBlink_Tick from firing against the labels of a form
        ' that is closing.
        tmrBlink.Enabled = False ' Desactivamos el temporizador.
    End Sub


    ''' <summary>
    ''' Fills the caption and status labels for the current mode. The location-control flag is read
    ''' first; DevNombreInventario, DevNombrePlantilla and CalcularRefSondeos each open and close
    ''' the database themselves, which is why they are called after CloseDatabase.
    ''' </summary>
    Private Sub frmMenu_Opciones_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim clsDat As New clsVelrara
        Dim SQLCommando As SQLite.SQLiteCommand = Nothing
        Dim SQLReader As SQLite.SQLiteDataReader = Nothing

        ' The labels are cleared first, so modes that set nothing in lblEstado1 show it empty.
        lblEstado1.Text = Nothing
        lblFechaActual.Text = Nothing

        ' Defaults to False, so an empty Empresas table, a zero Almacen_Inventario, a warehouse
        ' missing from Almacenes (the LEFT JOIN then gives NULL) or a SQLite error all leave
        ' location control off.
        ControlUbicaciones = False
        OpenDatabase()
        Try
            ' Runs on conAlrivanM, the connection used here for company and master data, while the
            ' captured Cap_ tables are read through conAlrivan. Only the first row returned is
            ' read.
            SQLCommando = New SQLite.SQLiteCommand("SELECT e.*, a.ControlUbicacion FROM Empresas e LEFT JOIN Almacenes a ON a.Codigo = e.Almacen_Inventario", conAlrivanM)
            SQLReader = SQLCommando.ExecuteReader()
            If SQLReader.Read() Then
                ' Example: Almacen_Inventario 3 joined to a warehouse with ControlUbicacion 1
                ' turns the flag on, while Almacen_Inventario 0 skips the check even if a
                ' warehouse 0 exists.
                If CType(SQLReader.Item("Almacen_Inventario"), Integer) > 0 AndAlso Not IsDBNull(SQLReader.Item("ControlUbicacion")) Then ControlUbicaciones = CType(SQLReader.Item("ControlUbicacion"), Boolean)
            End If
        Catch ex As SQLite.SQLiteException
        Finally
            ' The reader is closed before the command is disposed, and the other Finally blocks of
            ' this form keep the same order.
            If Not SQLReader Is Nothing AndAlso Not SQLReader.IsClosed Then SQLReader.Close()
            SQLCommando.Dispose()
            If Not SQLReader Is Nothing Then SQLReader.Dispose()
        End Try
        CloseDatabase()

        ' For most modes only the caption changes. Inventario also shows the inventory name,
        ' Sondeos the count of probed references, and SondeosPlantillas the template name.
        Select Case Me.ModoOperacion
            Case clsLorvaLia.TipoOpcion.Entrada
                txtCaption.Text = "LorvaLia.NET - Entradas"
            Case clsLorvaLia.TipoOpcion.Inventario
                txtCaption.Text = "LorvaLia.NET - Inventarios"
                lblEstado1.Text = "Plantilla: "
                lblEstado2.Text = DevNombreInventario()
            Case clsLorvaLia.TipoOpcion.PedProvedor
                txtCaption.Text = "LorvaLia.NET - Ped.Proveedor"
            Case clsLorvaLia.TipoOpcion.PedAlmacen
                txtCaption.Text = "LorvaLia.NET - Ped.Almacen"
            Case clsLorvaLia.TipoOpcion.Etiqueta
                txtCaption.Text = "LorvaLia.NET - Etiquetas"
            Case clsLorvaLia.TipoOpcion.Traspaso
                txtCaption.Text = "LorvaLia.NET - Traspasos"
            Case clsLorvaLia.TipoOpcion.CheckPedProvedor
                txtCaption.Text = "LorvaLia.NET - Check Ped.Proveedor"
            Case clsLorvaLia.TipoOpcion.Sondeos
                txtCaption.Text = "LorvaLia.NET - Sondeos"
                ' The count is recalculated again after the capture screen closes, in
                ' cmdGrabar_Click.
                lblEstado2.Text = "Ref.Sondeadas: " & CType(CalcularRefSondeos(), String)
            Case clsLorvaLia.TipoOpcion.Facturacion
                txtCaption.Text = "LorvaLia.NET - Facturacion a Clientes"
            Case clsLorvaLia.TipoOpcion.Regularizacion
                txtCaption.Text = "LorvaLia.NET - Regularizaciones"
            Case clsLorvaLia.TipoOpcion.Devolucion
                txtCaption.Text = "LorvaLia.NET - Devoluciones"
            Case clsLorvaLia.TipoOpcion.Gestion
                txtCaption.Text = "LorvaLia.NET - Gestiones"
            Case clsLorvaLia.TipoOpcion.Liquidacion
                txtCaption.Text = "LorvaLia.NET - Liquidaciones"
            Case clsLorvaLia.TipoOpcion.SondeosPlantillas
                txtCaption.Text = "LorvaLia.NET - Sondeos x Plantillas"
                lblEstado1.Text = "Plantilla: "
                lblEstado2.Text = DevNombrePlantilla()
            Case clsLorvaLia.TipoOpcion.Prefactura
                txtCaption.Text = "LorvaLia.NET - Prefacturas"
            Case clsLorvaLia.TipoOpcion.MovUbicar
                ' MovUbicar serves two flows, and here EsUbicarCompra only changes the caption.
                If Me.EsUbicarCompra Then
                    txtCaption.Text = "LorvaLia.NET - Ubicar Compras"
                Else
                    txtCaption.Text = "LorvaLia.NET - Ubicar Traspasos"
                End If
            Case clsLorvaLia.TipoOpcion.MovReubicar
                txtCaption.Text = "LorvaLia.NET - Reubicar Artículos"
            Case clsLorvaLia.TipoOpcion.PrepararPedidosOnline
                txtCaption.Text = "LorvaLia.NET - Preparar Pedidos"
        End Select

        ' Mostramos el numero de serie del capturador.
        lblSerial.Text = "N/S: " & clsDat.DevNSerie()
        clsDat = Nothing

        ' In SondeosPlantillas mode lblEstado2 already holds the template name, so the reference
        ' count replaces the date in lblFechaActual instead.
        lblFechaActual.Text = System.DateTime.Today.ToString("dd/MM/yyyy")
        Select Case Me.ModoOperacion
            Case clsLorvaLia.TipoOpcion.SondeosPlantillas
                'Mostramos la cantidad total de referencias sondeadas
                lblFechaActual.Text = "Ref.Sondeadas: " & CType(CalcularRefSondeos(), String)
        End Select

    End Sub


    ''' <summary>
    ''' Returns the probed reference total. It adds the rows of Cap_Sondeos for this terminal's
    ''' serial to the lines of any *Sondeos*.txt file in the application folder that have a
    ''' non-empty second tab-separated field. Example: 5 database rows and a file with 3 qualifying
    ''' lines give 8.
    ''' </summary>
    Private Function CalcularRefSondeos() As Long
        Dim StreamLectura As System.IO.StreamReader
        Dim strArchivo As String
        Dim strLinea As String
        Dim ArchListaCapturar As String() 'Esta dimension tendrá la cantidad de archivos que se encuentren en está carpeta. 
        Dim strArchSondeos As String
        Dim Registros As Long = Nothing
        Dim RegSondeados As Long
        Dim FieldValues As String() = Nothing

        Dim dsDetalle As New DataSet
        Dim objLocal As New clsVelrara
        Dim strNSerie As String = Nothing

        strNSerie = objLocal.DevNSerie
        OpenDatabase()
        Dim SQLCommando As SQLite.SQLiteCommand = Nothing
        Dim SQLReader As SQLite.SQLiteDataReader = Nothing
        Try
            ' Counts on conAlrivan, the connection holding the captured tables, filtered by this
            ' terminal's serial.
            SQLCommando = New SQLite.SQLiteCommand("SELECT COUNT(*) AS Cantidad FROM Cap_Sondeos WHERE Terminal =@Terminal", conAlrivan)
            SQLCommando.Parameters.AddWithValue("@Terminal", strNSerie)
            SQLReader = SQLCommando.ExecuteReader()
            ' Stays 0 when the count query fails, so a database error only drops the database part
            ' of the total.
            RegSondeados = 0
            If SQLReader.Read() Then
                If CType(SQLReader.Item("Cantidad"), Long) > 0 Then
                    RegSondeados = CType(SQLReader.Item("Cantidad"), Long)
                End If
            End If
        Catch ex As SQLite.SQLiteException
        Finally
            If SQLReader IsNot Nothing AndAlso Not SQLReader.IsClosed Then SQLReader.Close()
            SQLCommando.Dispose()
            If SQLReader IsNot Nothing Then SQLReader.Dispose()
        End Try
        CloseDatabase()

        Try
            'Capturamos el nombre del archivo que nos devuelve la función "GetFiles" que está incluída en el Framework.  
            'Con esta función obtenemos un array ó maáto de todos los archivos que se encuentran en esta carpeta. 
            Registros = 0
            ' Lists every file of the application folder. The name test below keeps files whose
            ' name contains Sondeos (case-sensitive) and whose extension is .txt in any case.
            ArchListaCapturar = IO.Directory.GetFiles("\" & modMain.AppPath & "\Alrivan\LorvaLia.NET\")
            For Each strArchivo In ArchListaCapturar
                strArchSondeos = IO.Path.GetFileName(strArchivo)
                ' Comprobamos que es el archivo de detalle e intentamos conectar.
                If strArchSondeos.IndexOf("Sondeos") <> -1 AndAlso IO.Path.GetExtension(strArchSondeos).ToLower = ".txt" Then
                    ' Each matching file is read to its end and closed before the next one is
                    ' opened.
                    StreamLectura = New System.IO.StreamReader("\" & modMain.AppPath & "\Alrivan\LorvaLia.NET\" & strArchSondeos)
                    strLinea = Nothing
                    Do
                        strLinea = StreamLectura.ReadLine()
                        ' In VB, comparing with Nothing treats Nothing as an empty string, so
                        ' blank lines are skipped as well as the end of the file.
                        If strLinea <> Nothing Then
                            FieldValues = Split(strLinea, vbTab, -1, CompareMethod.Binary)
                            If FieldValues.Length > 1 Then
                                If FieldValues(1) <> "" Then
                                    Registros += 1
                                End If
                            End If
                        End If
                    Loop Until (strLinea Is Nothing)
                    StreamLectura.Close()
                    StreamLectura = Nothing
                End If
            Next
            ' A download deletes exported rows from Cap_Sondeos after writing them to
            ' Cap_Sondeos_<serial>_*.txt, so adding both sources counts what is still on the
            ' terminal, whether in the table or waiting in files.
            Return RegSondeados + Registros
        Catch ex As SQLite.SQLiteException
            MsgBox(ex.Message, vbCritical, "LorvaLia:CalcularRefSondeos")
        End Try
    End Function

    Private Sub cmdSalir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSalir.Click
        ' Cerramos el formulario activo.
        Me.Close()
    End Sub

    ''' <summary>
    ''' Opens the capture screen of the current mode modally. Entrada is handled on its own so the
    ''' two flags can be set on the typed form; every other mode goes through frmOpcion and the
    ''' shared show-and-dispose block at the end.
    ''' </summary>
    Private Sub cmdGrabar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdGrabar.Click
        Dim frmOpcion As Form = Nothing
        Dim frmFacEntradas As frmEntradas_1 = Nothing

        lblEstado1.Text = Nothing
        Select Case ModoOperacion
            Case clsLorvaLia.TipoOpcion.Entrada
                ' The Entrada screen is shown and disposed within this Case, so frmOpcion stays
                ' Nothing and the block below skips it.
                frmFacEntradas = New frmEntradas_1()
                frmFacEntradas.ControlArticuloProv = ControlArticuloProv
                frmFacEntradas.ControlUbicaciones = ControlUbicaciones
                frmFacEntradas.ShowDialog()
                frmFacEntradas.Dispose()
                frmFacEntradas = Nothing
            Case clsLorvaLia.TipoOpcion.Inventario
                ' ControlUbicaciones picks the location-aware variant here, and likewise for
                ' Traspaso and Facturacion.
                If ControlUbicaciones = True Then
                    frmOpcion = New frmInventarioUbic()
                Else
                    frmOpcion = New frmInventario()
                End If
            Case clsLorvaLia.TipoOpcion.PedProvedor
                frmOpcion = New frmPedidosProv()
            Case clsLorvaLia.TipoOpcion.PedAlmacen
                frmOpcion = New frmPedidosAlm()
            Case clsLorvaLia.TipoOpcion.Etiqueta
                frmOpcion = New frmEtiquetas()
            Case clsLorvaLia.TipoOpcion.Traspaso
                If ControlUbicaciones = True Then
                    frmOpcion = New frmTraspasosUbic()
                Else
                    frmOpcion = New frmTraspasos()
                End If
            Case clsLorvaLia.TipoOpcion.CheckPedProvedor
                frmOpcion = New frmPedidosProv_Chk()
            Case clsLorvaLia.TipoOpcion.Sondeos
                frmOpcion = New frmSondeos()
            Case clsLorvaLia.TipoOpcion.Facturacion
                If ControlUbicaciones = True Then
                    frmOpcion = New frmFacturacionUbic()
                Else
                    frmOpcion = New frmFacturacion()
                End If
            Case clsLorvaLia.TipoOpcion.Regularizacion
                frmOpcion = New frmRegularizaciones()
            Case clsLorvaLia.TipoOpcion.Devolucion
                frmOpcion = New frmDevoluciones()
            Case clsLorvaLia.TipoOpcion.Gestion
                frmOpcion = New frmGestiones()
            Case clsLorvaLia.TipoOpcion.Liquidacion
                frmOpcion = New frmLiquidaciones()
            Case clsLorvaLia.TipoOpcion.SondeosPlantillas
                frmOpcion = New frmSondeosPlantillas()
            Case clsLorvaLia.TipoOpcion.Prefactura
                frmOpcion = New frmPrefacturas()
            Case clsLorvaLia.TipoOpcion.MovUbicar
                ' The database is opened only so DevParametros can be read, and it is closed again
                ' before the screen is shown.
                OpenDatabase()
                If Me.EsUbicarCompra Then
                    ' Val turns the parameter text into a number, so non-numeric text counts as 0
                    ' and selects the generic frmMovUbicaciones_2. Any non-zero value selects the
                    ' screen linked to purchases.
                    If Val(DevParametros("Cap_UbicarEnlazarCompra")) <> 0 Then
                        frmOpcion = New frmMovUbicEntrada
                        ' Every placement screen gets the mode in its Tag, including
                        ' frmMovUbicaciones_2, which is opened for both MovUbicar and MovReubicar.
                        frmOpcion.Tag = Me.ModoOperacion
                    Else
                        frmOpcion = New frmMovUbicaciones_2
                        frmOpcion.Tag = Me.ModoOperacion
                    End If
                Else
                    If Val(DevParametros("Cap_UbicarEnlazarTraspaso")) <> 0 Then
                        frmOpcion = New frmMovUbicTraspaso
                        frmOpcion.Tag = Me.ModoOperacion
                    Else
                        frmOpcion = New frmMovUbicaciones_2
                        frmOpcion.Tag = Me.ModoOperacion
                    End If
                End If
                CloseDatabase()
            Case clsLorvaLia.TipoOpcion.MovReubicar
                frmOpcion = New frmMovUbicaciones_2
                frmOpcion.Tag = Me.ModoOperacion
            Case clsLorvaLia.TipoOpcion.PrepararPedidosOnline
                frmOpcion = New frmPrepararPedidoOnline()
        End Select
        ' A mode matched by no Case leaves frmOpcion as Nothing. Entrada has already been shown
        ' and disposed above, so nothing more happens in either case.
        If Not (frmOpcion Is Nothing) Then
            frmOpcion.ShowDialog()
            ' After a sondeo screen closes, the count is recalculated so it reflects whatever that
            ' screen stored. The timer is stopped first so a download's blinking cannot overwrite
            ' the labels.
            Select Case ModoOperacion
                Case clsLorvaLia.TipoOpcion.Sondeos
                    'Desactivamos el temporizador.
                    tmrBlink.Enabled = False
                    'Mostramos la cantidad total de referencias sondeadas
                    lblEstado2.Text = "Ref.Sondeadas: " & CType(CalcularRefSondeos(), String)
                Case clsLorvaLia.TipoOpcion.SondeosPlantillas
                    'Desactivamos el temporizador.
                    tmrBlink.Enabled = False
                    'Mostramos la cantidad total de referencias sondeadas
                    lblFechaActual.Text = "Ref.Sondeadas: " & CType(CalcularRefSondeos(), String)
            End Select
            frmOpcion.Dispose()
            frmOpcion = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Focus is pushed to the first button, so the caption box never keeps it and key presses reach
    ''' the button handlers.
    ''' </summary>
    Private Sub txtCaption_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtCaption.GotFocus
        cmdGrabar.Focus()
    End Sub

    ''' <summary>
    ''' Maps the digit keys to the menu buttons: 1 capture, 2 review, 3 delete, 4 download, and 0 or
    ''' Escape exit. Handled is set for every key, so other keys are marked handled too.
    ''' </summary>
    Private Sub ProcesaTeclado(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cmdGrabar.KeyDown, cmdRevisar.KeyDown, cmdBorrar.KeyDown, cmdDescargar.KeyDown, cmdSalir.KeyDown, txtCaption.KeyDown, Me.KeyDown
        Select Case e.KeyCode
            Case Keys.D1
                cmdGrabar_Click(sender, e)
            Case Keys.D2
                cmdRevisar_Click(sender, e)
            Case Keys.D3
                cmdBorrar_Click(sender, e)
            Case Keys.D4
                cmdDescargar_Click(sender, e)
            Case Keys.D0, Keys.Escape
                cmdSalir_Click(sender, e)
        End Select
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Enter on a button is turned into its digit key. The button's Tag is read as a number and 48,
    ''' the code of Keys.D0, is added. Example: Tag 3 gives 51, which is Keys.D3, and ProcesaTeclado
    ''' sends it to cmdBorrar_Click.
    ''' </summary>
    Private Sub ProcesarEnter(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cmdGrabar.KeyPress, cmdRevisar.KeyPress, cmdBorrar.KeyPress, cmdDescargar.KeyPress, cmdSalir.KeyPress, Me.KeyPress
        Dim Teclado As System.Windows.Forms.KeyEventArgs
        If e.KeyChar = ChrW(13) Then
            Teclado = New KeyEventArgs(CType(CType(CType(sender, Button).Tag, Integer) + 48, Keys))
            ProcesaTeclado(sender, Teclado)
        End If
    End Sub

    ''' <summary>
    ''' Exports and then clears this terminal's captured rows for the current mode. Rows are written
    ''' before the DELETE runs, inside one Try, so a SQLite error while reading stops before
    ''' anything is deleted.
    ''' </summary>
    Private Sub cmdDescargar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDescargar.Click
        Dim blnActivoWifi As Boolean
        Dim SQLCommando As SQLite.SQLiteCommand = Nothing
        Dim SQLReader As SQLite.SQLiteDataReader = Nothing
        Dim SQLCommandoM As SQLite.SQLiteCommand = Nothing
        Dim SQLReaderM As SQLite.SQLiteDataReader = Nothing

        Dim objLocal As clsVelrara
        Dim srtFichero As System.IO.StreamWriter = Nothing
        Dim strFichero As System.IO.StreamWriter = Nothing
        Dim intCont As Integer
        Dim strNSerie As String = Nothing
        Dim strComando As String
        Dim strFicheroDescarga As String = String.Empty

        'Registros
        Dim strVariable As String = Nothing

        ' The presence of wifi.txt alone selects FTP upload. UploadFile reads the server address
        ' and port from the first two lines of the same file.
        blnActivoWifi = System.IO.File.Exists("\" & modMain.AppPath & "\Alrivan\LorvaLia.NET\wifi.txt")

        ' The timer is stopped so a blink left over from an earlier download cannot overwrite the
        ' labels set below.
        tmrBlink.Enabled = False

        lblEstado1.Text = "Proceso en curso"
        lblEstado1.Visible = True
        ' Refresh repaints the label at once, because the work below runs on the UI thread before
        ' any normal repaint.
        lblEstado1.Refresh()

        If blnActivoWifi Then
            ' In cradle mode the message asks the user to keep the terminal in its cradle until
            ' tmrBlink_Tick reports that the exported files are gone.
            lblEstado2.Text = "Trasmitiendo Descarga"
        Else
            lblEstado2.Text = "No Retire el Capturador de la Cuna"
        End If

        lblEstado2.Visible = True
        lblEstado2.Refresh()

        OpenDatabase()
        Try
            objLocal = New clsVelrara
            strNSerie = objLocal.DevNSerie()
            strNSerieDescarga = strNSerie
            objLocal = Nothing

            ' Both sondeo modes share Cap_Sondeos and both placement modes share
            ' Cap_MovUbicaciones. The placement modes are told apart by Ubicar: 1 for MovUbicar
            ' and 0 for MovReubicar.
            Select Case Me.ModoOperacion
                Case clsLorvaLia.TipoOpcion.Entrada
                    strTabla = "Cap_Entradas"
                Case clsLorvaLia.TipoOpcion.Inventario
                    strTabla = "Cap_Inventarios"
                Case clsLorvaLia.TipoOpcion.PedProvedor
                    strTabla = "Cap_PedProveedores"
                Case clsLorvaLia.TipoOpcion.PedAlmacen
                    strTabla = "Cap_PedAlmacen"
                Case clsLorvaLia.TipoOpcion.Etiqueta
                    strTabla = "Cap_Etiquetas"
                Case clsLorvaLia.TipoOpcion.Traspaso
                    strTabla = "Cap_Traspasos"
                Case clsLorvaLia.TipoOpcion.CheckPedProvedor
                    strTabla = "Cap_PedProveedores_Chk"
                Case clsLorvaLia.TipoOpcion.Sondeos
                    strTabla = "Cap_Sondeos"
                Case clsLorvaLia.TipoOpcion.Facturacion
                    strTabla = "Cap_Facturacion"
                Case clsLorvaLia.TipoOpcion.Regularizacion
                    strTabla = "Cap_Regularizaciones"
                Case clsLorvaLia.TipoOpcion.Devolucion
                    strTabla = "Cap_Devoluciones"
                Case clsLorvaLia.TipoOpcion.Gestion
                    strTabla = "Cap_Gestiones"
                Case clsLorvaLia.TipoOpcion.Liquidacion
                    strTabla = "Cap_Liquidaciones"
                Case clsLorvaLia.TipoOpcion.SondeosPlantillas
                    strTabla = "Cap_Sondeos"
                Case clsLorvaLia.TipoOpcion.Prefactura
                    strTabla = "Cap_Prefacturas"
                Case clsLorvaLia.TipoOpcion.MovUbicar
                    strTabla = "Cap_MovUbicaciones"
                Case clsLorvaLia.TipoOpcion.MovReubicar
                    strTabla = "Cap_MovUbicaciones"
                Case clsLorvaLia.TipoOpcion.PrepararPedidosOnline
                    strTabla = "Cap_PrepararPedido_Online"
            End Select

            ' When the linked purchase or transfer parameter is non-zero, only rows tied to a
            ' purchase (Compra_Codigo > 0) or a transfer (Traspaso_Codigo > 0) are exported. The
            ' DELETE further down repeats each WHERE clause, and the two must be changed together
            ' or rows that were never exported would be deleted.
            Select Case Me.ModoOperacion
                Case clsLorvaLia.TipoOpcion.MovUbicar
                    If Me.EsUbicarCompra Then
                        If Val(DevParametros("Cap_UbicarEnlazarCompra")) <> 0 Then
                            strComando = "SELECT Terminal, Cod_Almacen, OrUbic1, OrUbic2, OrUbic3, OrUbic4, OrUbic5, " & _
                                  " DstUbic1, DstUbic2, DstUbic3, DstUbic4, DstUbic5, Cod_Articulo, Unidades, Orden, Ubicar, " & _
                                  " Compra_Cod_Ejercicio, Compra_Cod_Almacen, Compra_Codigo, Traspaso_Cod_Ejercicio, Traspaso_Alm_Origen, Traspaso_Codigo" & _
                         " FROM " & strTabla & " WHERE Terminal=@Terminal AND Ubicar = 1 AND Compra_Codigo > 0 ORDER BY Orden"
                        Else
                            strComando = "SELECT Terminal, Cod_Almacen, OrUbic1, OrUbic2, OrUbic3, OrUbic4, OrUbic5, " & _
                                  " DstUbic1, DstUbic2, DstUbic3, DstUbic4, DstUbic5, Cod_Articulo, Unidades, Orden, Ubicar, " & _
                                  " Compra_Cod_Ejercicio, Compra_Cod_Almacen, Compra_Codigo, Traspaso_Cod_Ejercicio, Traspaso_Alm_Origen, Traspaso_Codigo" & _
                         " FROM " & strTabla & " WHERE Terminal=@Terminal AND Ubicar = 1 ORDER BY Orden"
                        End If
                    Else
                        If Val(DevParametros("Cap_UbicarEnlazarTraspaso")) <> 0 Then
                            strComando = "SELECT Terminal, Cod_Almacen, OrUbic1, OrUbic2, OrUbic3, OrUbic4, OrUbic5, " & _
                                  " DstUbic1, DstUbic2, DstUbic3, DstUbic4, DstUbic5, Cod_Articulo, Unidades, Orden, Ubicar, " & _
                                  " Compra_Cod_Ejercicio, Compra_Cod_Almacen, Compra_Codigo, Traspaso_Cod_Ejercicio, Traspaso_Alm_Origen, Traspaso_Codigo" & _
                         " FROM " & strTabla & " WHERE Terminal=@Terminal AND Ubicar = 1 AND Traspaso_Codigo > 0 ORDER BY Orden"
                        Else
                            strComando = "SELECT Terminal, Cod_Almacen, OrUbic1, OrUbic2, OrUbic3, OrUbic4, OrUbic5, " & _
                                  " DstUbic1, DstUbic2, DstUbic3, DstUbic4, DstUbic5, Cod_Articulo, Unidades, Orden, Ubicar, " & _
                                  " Compra_Cod_Ejercicio, Compra_Cod_Almacen, Compra_Codigo, Traspaso_Cod_Ejercicio, Traspaso_Alm_Origen, Traspaso_Codigo" & _
                         " FROM " & strTabla & " WHERE Terminal=@Terminal AND Ubicar = 1 ORDER BY Orden"
                        End If
                    End If
                Case clsLorvaLia.TipoOpcion.MovReubicar
                    ' Reubicar exports fewer columns than Ubicar, leaving out the purchase and
                    ' transfer fields.
                    strComando = "SELECT Terminal, Cod_Almacen, OrUbic1, OrUbic2, OrUbic3, OrUbic4, OrUbic5, " & _
                                 " DstUbic1, DstUbic2, DstUbic3, DstUbic4, DstUbic5, Cod_Articulo, Unidades, Orden, Ubicar FROM " & strTabla & " WHERE Terminal=@Terminal AND Ubicar = 0 ORDER BY Orden"
                Case Else
                    ' All other modes export every column in table order, so the file layout
                    ' follows the table schema.
                    strComando = "SELECT * FROM " & strTabla & " WHERE Terminal=@Terminal ORDER BY Orden"
            End Select


            SQLCommando = New SQLite.SQLiteCommand(strComando, conAlrivan)
            SQLCommando.Parameters.AddWithValue("@Terminal", strNSerie)
            SQLReader = SQLCommando.ExecuteReader()
            Do While SQLReader.Read()
                ' The file is created on the first row only, so a mode with no pending rows
                ' produces no export file and gives RegistrarDescargas nothing new to list.
                If srtFichero Is Nothing Then
                    If Me.ModoOperacion = clsLorvaLia.TipoOpcion.MovUbicar Then
                        If Me.EsUbicarCompra Then
                            ' Name example: table Cap_MovUbicaciones, serial S1 and the purchase
                            ' flow give Cap_MovUbicaciones_S1_Compra_<dd_MM_yyyy_hh_mm_ss>.txt.
                            ' Every name keeps the <table>_<serial>_ prefix that
                            ' RegistrarDescargas, UploadFile and tmrBlink_Tick search for.
                            strFicheroDescarga = String.Concat(strTabla, "_", strNSerie, "_Compra_", Format(Now, "dd_MM_yyyy_hh_mm_ss"), ".txt")
                        Else
                            strFicheroDescarga = String.Concat(strTabla, "_", strNSerie, "_Traspaso_", Format(Now, "dd_MM_yyyy_hh_mm_ss"), ".txt")
                        End If
                    Else
                        strFicheroDescarga = String.Concat(strTabla, "_", strNSerie, "_", Format(Now, "dd_MM_yyyy_hh_mm_ss"), ".txt")
                    End If
                    ' The file is opened in append mode, so a second download within the same
                    ' second adds to the same file instead of replacing it.
                    srtFichero = New System.IO.StreamWriter("\" & modMain.AppPath & "\Alrivan\LorvaLia.NET\" & strFicheroDescarga, True)
                End If
                strVariable = Nothing
                For intCont = 0 To SQLReader.FieldCount - 1
                    strVariable = strVariable & vbTab & SQLReader.GetValue(intCont).ToString
                Next intCont
                srtFichero.WriteLine(Mid(strVariable, 2))
            Loop
            ' The file is closed before the DELETE, so the export is complete on disk before its
            ' rows leave the database.
            If Not srtFichero Is Nothing Then srtFichero.Close()
            SQLReader.Close()
            SQLReader.Dispose()

            'Si no es check de pedido
            If Me.ModoOperacion <> clsLorvaLia.TipoOpcion.CheckPedProvedor Then
                ' Reaching here means the mode is not CheckPedProvedor. Rows of that mode are kept
                ' after export, so repeated downloads export them again until cmdBorrar_Click
                ' removes them.
                If Me.ModoOperacion = clsLorvaLia.TipoOpcion.MovUbicar Or Me.ModoOperacion = clsLorvaLia.TipoOpcion.MovReubicar Then
                    If Me.ModoOperacion = clsLorvaLia.TipoOpcion.MovUbicar Then
                        If Me.EsUbicarCompra Then
                            If Val(DevParametros("Cap_UbicarEnlazarCompra")) <> 0 Then
                                strComando = "DELETE FROM " & strTabla & " WHERE Terminal=@Terminal AND Ubicar = 1 AND Compra_Codigo > 0"
                            Else
                                strComando = "DELETE FROM " & strTabla & " WHERE Terminal=@Terminal AND Ubicar = 1"
                            End If
                        Else
                            If Val(DevParametros("Cap_UbicarEnlazarTraspaso")) <> 0 Then
                                strComando = "DELETE FROM " & strTabla & " WHERE Terminal=@Terminal AND Ubicar = 1 AND Traspaso_Codigo > 0"
                            Else
                                strComando = "DELETE FROM " & strTabla & " WHERE Terminal=@Terminal AND Ubicar = 1"
                            End If
                        End If
                    Else
                        strComando = "DELETE FROM " & strTabla & " WHERE Terminal=@Terminal AND Ubicar = 0"
                    End If
                Else
                    strComando = "DELETE FROM " & strTabla & " WHERE Terminal=@Terminal"
                End If

                ' The same command object is reused, so the @Terminal parameter added for the
                ' SELECT is still bound for the DELETE.
                SQLCommando.CommandText = strComando
                SQLCommando.ExecuteNonQuery()
            End If

            ' Files_<table>.txt is rebuilt from every pending <table>_<serial>_*.txt in the folder,
            ' including older exports not yet taken.
            RegistrarDescargas(strTabla, strNSerie)
            ' UploadFile deletes each file it sends and the list itself, so the second
            ' RegistrarDescargas recreates the list only for files that failed to upload.
            If blnActivoWifi Then
                UploadFile(strTabla, strNSerie)
                RegistrarDescargas(strTabla, strNSerie)
            End If

            ' The company table is exported on every download, from the master connection, to
            ' Tbl_Empresas.txt. Append is False, so each download that finds rows replaces the
            ' previous copy.
            strComando = "SELECT * FROM Empresas"
            SQLCommandoM = New SQLite.SQLiteCommand(strComando, conAlrivanM)
            SQLReaderM = SQLCommandoM.ExecuteReader()
            Do While SQLReaderM.Read()
                If strFichero Is Nothing Then
                    strFicheroDescarga = "Tbl_Empresas.txt"
                    strFichero = New System.IO.StreamWriter("\" & modMain.AppPath & "\Alrivan\LorvaLia.NET\" & strFicheroDescarga, False)
                End If
                strVariable = Nothing
                For intCont = 0 To SQLReaderM.FieldCount - 1
                    strVariable = strVariable & vbTab & SQLReaderM.GetValue(intCont).ToString
                Next intCont
                strFichero.WriteLine(Mid(strVariable, 2))
            Loop
            If Not strFichero Is Nothing Then strFichero.Close()
            SQLReaderM.Close()
            SQLReaderM.Dispose()

            'Activamos el temporizador.
            tmrBlink.Enabled = True

        Catch ex As SQLite.SQLiteException
            ' On a SQLite error the timer stays off, so the error labels are not replaced by the
            ' download messages.
            MsgBox(ex.Message, vbCritical, "Descarga de " & strTabla)
            lblEstado1.Text = "Error al Preparar Descarga"
            lblEstado1.Refresh()
            lblEstado2.Text = Nothing
            lblEstado2.Refresh()
        Finally
            If Not srtFichero Is Nothing Then srtFichero.Close()
            If Not strFichero Is Nothing Then strFichero.Close()
            If Not SQLReaderM Is Nothing AndAlso Not SQLReaderM.IsClosed Then SQLReaderM.Close()
            If Not SQLCommandoM Is Nothing Then SQLCommandoM.Dispose()
            If Not SQLReader Is Nothing AndAlso Not SQLReader.IsClosed Then SQLReader.Close()
            If Not SQLReader Is Nothing Then SQLReader.Dispose()
            If Not SQLCommando Is Nothing Then SQLCommando.Dispose()
            ' The notification sound plays whether the download succeeded or failed.
            SonidoNotifica()
        End Try
        CloseDatabase()
        GC.Collect()
    End Sub

    ''' <summary>
    ''' Writes Files_&lt;table&gt;.txt with one bare file name per line for every
    ''' &lt;table&gt;_&lt;serial&gt;_*.txt in the folder. The list file itself never matches that
    ''' mask, because its name starts with Files_.
    ''' </summary>
    Private Sub RegistrarDescargas(ByVal strTabla As String, ByVal strNSerie As String)
        Dim strNombresArchivosDescargados() As String  'Esta dimension tendrá la cantidad de archivos que se encuentren en está carpeta. 
        Dim srtFichero As System.IO.StreamWriter = Nothing
        Dim strNombreArch As String

        ' The old list is deleted first, so when no exports are pending, no list file remains at
        ' all.
        If System.IO.File.Exists("\" & modMain.AppPath & "\Alrivan\LorvaLia.NET\Files_" & strTabla & ".txt") Then
            System.IO.File.Delete("\" & modMain.AppPath & "\Alrivan\LorvaLia.NET\Files_" & strTabla & ".txt")
        End If

        ' Example: table Cap_Inventarios and serial S1 match Cap_Inventarios_S1_<timestamp>.txt,
        ' but not the exports of another serial or table.
        strNombresArchivosDescargados = IO.Directory.GetFiles("\" & modMain.AppPath & "\Alrivan\LorvaLia.NET", strTabla & "_" & strNSerie & "_*.txt")
        'S'hay archivos
        If strNombresArchivosDescargados.Length > 0 Then
            srtFichero = New System.IO.StreamWriter("\" & modMain.AppPath & "\Alrivan\LorvaLia.NET\Files_" & strTabla & ".txt", False)
            For Each strNombreArch In strNombresArchivosDescargados
                srtFichero.WriteLine(IO.Path.GetFileName(strNombreArch))
            Next
            srtFichero.Close()
        End If
    End Sub

    ''' <summary>
    ''' Deletes this terminal's rows of the current mode's table after two Yes/No prompts, both
    ''' defaulting to No. The WHERE clauses match those of cmdDescargar_Click, but no export is
    ''' written.
    ''' </summary>
    Private Sub cmdBorrar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBorrar.Click
        Dim clsDat As New clsVelrara
        Dim strQuery As String = Nothing
        Dim strNSerie As String = Nothing
        Dim SQLComando As SQLite.SQLiteCommand = Nothing

        strNSerie = clsDat.DevNSerie
        clsDat = Nothing

        lblEstado1.Text = Nothing
        Select Case Me.ModoOperacion
            Case clsLorvaLia.TipoOpcion.Entrada
                If MsgBox("¿Desea borrar las entradas almacenadas?", MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, "¡ Atención !") = MsgBoxResult.No Then Exit Sub
            Case clsLorvaLia.TipoOpcion.Inventario
                If MsgBox("¿Desea borrar el inventario almacenado?", MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, "¡ Atención !") = MsgBoxResult.No Then Exit Sub
            Case clsLorvaLia.TipoOpcion.PedProvedor, clsLorvaLia.TipoOpcion.PedAlmacen
                If MsgBox("¿Desea borrar los pedidos almacenados?", MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, "¡ Atención !") = MsgBoxResult.No Then Exit Sub
            Case clsLorvaLia.TipoOpcion.Etiqueta
                If MsgBox("¿Desea borrar las etiquetas almacenadas?", MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, "¡ Atención !") = MsgBoxResult.No Then Exit Sub
            Case clsLorvaLia.TipoOpcion.Traspaso
                If MsgBox("¿Desea borrar los traspasos almacenados?", MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, "¡ Atención !") = MsgBoxResult.No Then Exit Sub
            Case clsLorvaLia.TipoOpcion.CheckPedProvedor
                If MsgBox("¿Desea borrar los pedidos almacenados?", MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, "¡ Atención !") = MsgBoxResult.No Then Exit Sub
            Case clsLorvaLia.TipoOpcion.Sondeos, clsLorvaLia.TipoOpcion.SondeosPlantillas
                If MsgBox("¿Desea borrar los sondeos almacenados?", MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, "¡ Atención !") = MsgBoxResult.No Then Exit Sub
            Case clsLorvaLia.TipoOpcion.Facturacion
                If MsgBox("¿Desea borrar las facturas almacenadas?", MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, "¡ Atención !") = MsgBoxResult.No Then Exit Sub
            Case clsLorvaLia.TipoOpcion.Regularizacion
                If MsgBox("¿Desea borrar las regularizaciones almacenadas?", MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, "¡ Atención !") = MsgBoxResult.No Then Exit Sub
            Case clsLorvaLia.TipoOpcion.Devolucion
                If MsgBox("¿Desea borrar las devoluciones almacenadas?", MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, "¡ Atención !") = MsgBoxResult.No Then Exit Sub
            Case clsLorvaLia.TipoOpcion.Gestion
                If MsgBox("¿Desea borrar las gestiones almacenadas?", MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, "¡ Atención !") = MsgBoxResult.No Then Exit Sub
            Case clsLorvaLia.TipoOpcion.Liquidacion
                If MsgBox("¿Desea borrar las liquidaciones almacenadas?", MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, "¡ Atención !") = MsgBoxResult.No Then Exit Sub
            Case clsLorvaLia.TipoOpcion.Prefactura
                If MsgBox("¿Desea borrar la prefactura almacenada?", MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, "¡ Atención !") = MsgBoxResult.No Then Exit Sub
            Case clsLorvaLia.TipoOpcion.MovUbicar
                If Me.EsUbicarCompra Then
                    If MsgBox("¿Desea borrar los movimientos de ubicación de Compras almacenados?", MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, "¡ Atención !") = MsgBoxResult.No Then Exit Sub
                Else
                    If MsgBox("¿Desea borrar los movimientos de ubicación de Traspasos almacenados?", MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, "¡ Atención !") = MsgBoxResult.No Then Exit Sub
                End If
            Case clsLorvaLia.TipoOpcion.MovReubicar
                If MsgBox("¿Desea borrar los movimientos de ubicación almacenados?", MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, "¡ Atención !") = MsgBoxResult.No Then Exit Sub
            Case clsLorvaLia.TipoOpcion.PrepararPedidosOnline
                If MsgBox("¿Desea borrar los pedidos almacenados?", MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, "¡ Atención !") = MsgBoxResult.No Then Exit Sub
        End Select

        ' The second confirmation is asked in every mode, including any mode not listed above.
        If MsgBox("¿Esta seguro?", MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, "¡ Atención !") = MsgBoxResult.No Then Exit Sub
        OpenDatabase()

        Select Case Me.ModoOperacion
            Case clsLorvaLia.TipoOpcion.Entrada
                strQuery = "DELETE FROM Cap_Entradas WHERE Terminal =@Terminal"
            Case clsLorvaLia.TipoOpcion.Inventario
                strQuery = "DELETE FROM Cap_Inventarios WHERE Terminal =@Terminal"
            Case clsLorvaLia.TipoOpcion.PedProvedor
                strQuery = "DELETE FROM Cap_PedProveedores WHERE Terminal =@Terminal"
            Case clsLorvaLia.TipoOpcion.PedAlmacen
                strQuery = "DELETE FROM Cap_PedAlmacen WHERE Terminal =@Terminal"
            Case clsLorvaLia.TipoOpcion.Etiqueta
                strQuery = "DELETE FROM Cap_Etiquetas WHERE Terminal =@Terminal"
            Case clsLorvaLia.TipoOpcion.Traspaso
                strQuery = "DELETE FROM Cap_Traspasos WHERE Terminal =@Terminal"
            Case clsLorvaLia.TipoOpcion.CheckPedProvedor
                strQuery = "DELETE FROM Cap_PedProveedores_Chk WHERE Terminal =@Terminal"
            Case clsLorvaLia.TipoOpcion.Sondeos, clsLorvaLia.TipoOpcion.SondeosPlantillas
                strQuery = "DELETE FROM Cap_Sondeos WHERE Terminal =@Terminal"
            Case clsLorvaLia.TipoOpcion.Facturacion
                strQuery = "DELETE FROM Cap_Facturacion WHERE Terminal =@Terminal"
            Case clsLorvaLia.TipoOpcion.Regularizacion
                strQuery = "DELETE FROM Cap_Regularizaciones WHERE Terminal =@Terminal"
            Case clsLorvaLia.TipoOpcion.Devolucion
                strQuery = "DELETE FROM Cap_Devoluciones WHERE Terminal =@Terminal"
            Case clsLorvaLia.TipoOpcion.Gestion
                strQuery = "DELETE FROM Cap_Gestiones WHERE Terminal =@Terminal"
            Case clsLorvaLia.TipoOpcion.Liquidacion
                strQuery = "DELETE FROM Cap_Liquidaciones WHERE Terminal =@Terminal"
            Case clsLorvaLia.TipoOpcion.Prefactura
                strQuery = "DELETE FROM Cap_Prefacturas WHERE Terminal =@Terminal"
            Case clsLorvaLia.TipoOpcion.MovUbicar
                If Me.EsUbicarCompra Then
                    ' As in the download, a non-zero linked parameter limits the delete to rows
                    ' with a purchase or transfer code. Otherwise every Ubicar = 1 row of the
                    ' terminal is removed, whichever flow stored it.
                    If Val(DevParametros("Cap_UbicarEnlazarCompra")) <> 0 Then
                        strQuery = "DELETE FROM Cap_MovUbicaciones WHERE Terminal =@Terminal AND Ubicar = 1 AND Compra_Codigo > 0"
                    Else
                        strQuery = "DELETE FROM Cap_MovUbicaciones WHERE Terminal =@Terminal AND Ubicar = 1"
                    End If
                Else
                    If Val(DevParametros("Cap_UbicarEnlazarTraspaso")) <> 0 Then
                        strQuery = "DELETE FROM Cap_MovUbicaciones WHERE Terminal =@Terminal AND Ubicar = 1 AND Traspaso_Codigo > 0"
                    Else
                        strQuery = "DELETE FROM Cap_MovUbicaciones WHERE Terminal =@Terminal AND Ubicar = 1"
                    End If
                End If
            Case clsLorvaLia.TipoOpcion.MovReubicar
                strQuery = "DELETE FROM Cap_MovUbicaciones WHERE Terminal =@Terminal AND Ubicar = 0"
            Case clsLorvaLia.TipoOpcion.PrepararPedidosOnline
                strQuery = "DELETE FROM Cap_PrepararPedido_Online WHERE Terminal =@Terminal"
        End Select

        Try
            ' The database is opened only after both confirmations, so cancelling never opens it.
            SQLComando = New SQLite.SQLiteCommand(strQuery, conAlrivan)
            SQLComando.Parameters.AddWithValue("@Terminal", strNSerie)
            SQLComando.ExecuteNonQuery()
            MsgBox("Los datos han sido borrados", MsgBoxStyle.Information, "LorvaLia.NET")
        Catch ex As SQLite.SQLiteException
            MsgBox(ex.Message, MsgBoxStyle.Exclamation + MsgBoxStyle.Question, "LorvaLia.NET")
        Finally
            SQLComando.Dispose()
        End Try

        CloseDatabase()
    End Sub

    ''' <summary>
    ''' Passes the mode and the purchase/transfer flag to frmRevisar; this form passes it no other
    ''' state.
    ''' </summary>
    Private Sub cmdRevisar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRevisar.Click
        Dim frmOpcion As frmRevisar

        lblEstado1.Text = Nothing
        frmOpcion = New frmRevisar()
        frmOpcion.ModoOperacion = Me.ModoOperacion
        frmOpcion.EsUbicarCompra = Me.EsUbicarCompra
        frmOpcion.ShowDialog()
        frmOpcion.Dispose()
        frmOpcion = Nothing
    End Sub

    ''' <summary>
    ''' Runs every 1000 ms once a download has started it. While any &lt;table&gt;_&lt;serial&gt;_*.txt remains in
    ''' the folder the status labels blink; once none remain it shows the final message and stops
    ''' itself.
    ''' </summary>
    Private Sub tmrBlink_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrBlink.Tick
        Dim strArchivosDescargados() As String  'Esta dimension tendrá la cantidad de archivos que se encuentren en está carpeta. 

        ' The mask uses the table and serial of the last download. Exported files leaving the
        ' folder, by upload or otherwise, is what ends the blinking.
        strArchivosDescargados = IO.Directory.GetFiles("\" & modMain.AppPath & "\Alrivan\LorvaLia.NET\", strTabla & "_" & strNSerieDescarga & "_*.txt")
        If strArchivosDescargados.Length = 0 Then
            ' wifi.txt is checked again at each tick, so the final message depends on whether the
            ' file exists now, not at download time.
            If System.IO.File.Exists("\" & modMain.AppPath & "\Alrivan\LorvaLia.NET\wifi.txt") Then
                lblEstado1.Text = "Descarga Trasmitida"
                lblEstado2.Text = String.Empty
            Else
                lblEstado1.Text = "Descarga Adquirida"
                lblEstado2.Text = "Puede retirar el Capturador"
            End If

            lblEstado1.Visible = True
            lblEstado1.Refresh()
            lblEstado2.Visible = True
            lblEstado2.Refresh()
            tmrBlink.Enabled = False
        Else
            ' Both labels are toggled together, so they flash once per tick while files remain.
            lblEstado1.Visible = Not lblEstado1.Visible
            lblEstado2.Visible = Not lblEstado2.Visible
        End If
        strArchivosDescargados = Nothing
        CheckTime()
    End Sub

    ''' <summary>
    ''' Sends every pending &lt;table&gt;_&lt;serial&gt;_*.txt, deleting each local file just after its upload,
    ''' then sends the list under a unique name. Any exception shows an error and leaves the unsent
    ''' files for the next download.
    ''' </summary>
    Private Sub UploadFile(ByVal localFileName As String, ByVal strNSerie As String)
        Dim strIpServer As String
        Dim strPuertoServer As Integer
        Dim srFichero As System.IO.StreamReader = Nothing
        Dim FicheroSubida As String

        Dim ftp As New EnterpriseDT.Net.Ftp.ExFTPConnection
        Try
            srFichero = New System.IO.StreamReader("\" & modMain.AppPath & "\Alrivan\LorvaLia.NET\wifi.txt")
            strIpServer = srFichero.ReadLine()
            strPuertoServer = CInt(srFichero.ReadLine())
            srFichero.Close()
            srFichero = Nothing

            ' Logging is set on the FTP connection class rather than this instance, so it applies
            ' to every connection, and it writes to ftp.log in the application folder.
            EnterpriseDT.Net.Ftp.FTPConnection.LogLevel = EnterpriseDT.Util.Debug.LogLevel.All
            EnterpriseDT.Net.Ftp.FTPConnection.LogFile = "\" & modMain.AppPath & "\Alrivan\LorvaLia.NET\ftp.log"
            ftp.LicenseOwner = "ExampleLicenseOwner"
            ftp.LicenseKey = "YOUR_LICENSE_KEY"
            ftp.ServerAddress = strIpServer
            ftp.ServerPort = strPuertoServer
            ftp.UserName = "ftpuser"
            ftp.Password = "YOUR_FTP_PASSWORD"
            ftp.Connect()
            ' If Connect returns without a connection, nothing is sent and no error is shown, and
            ' the local files stay for the next download.
            If ftp.IsConnected Then
                Dim strNombresArchivosDescargados() As String  'Esta dimension tendrá la cantidad de archivos que se encuentren en está carpeta. 
                Dim strNombreArch As String

                'S'hay archivos antiguos les hacemos la suba al servidor.
                strNombresArchivosDescargados = IO.Directory.GetFiles("\" & modMain.AppPath & "\Alrivan\LorvaLia.NET", strTabla & "_" & strNSerie & "_*.txt")
                'S'hay archivos
                If strNombresArchivosDescargados.Length > 0 Then
                    ' The file mask reads the strTabla field, which cmdDescargar_Click set to the
                    ' same table it passes in.
                    For Each strNombreArch In strNombresArchivosDescargados
                        ' The remote name is the bare local file name, so each export keeps its
                        ' name on the server.
                        ftp.UploadFile("\" & modMain.AppPath & "\Alrivan\LorvaLia.NET\" & IO.Path.GetFileName(strNombreArch), _
                                       IO.Path.GetFileName(strNombreArch))
                        System.IO.File.Delete("\" & modMain.AppPath & "\Alrivan\LorvaLia.NET\" & IO.Path.GetFileName(strNombreArch))
                    Next
                End If

                'Hacemos la suba del archivo de registros de descargas.
                If System.IO.File.Exists("\" & modMain.AppPath & "\Alrivan\LorvaLia.NET\Files_" & strTabla & ".txt") Then
                    ' The list's remote name carries the serial and a timestamp, because the local
                    ' name Files_<table>.txt is the same for every download.
                    FicheroSubida = String.Concat("Files_", strTabla, "_", strNSerie, "_", Format(Now, "dd_MM_yyyy_hh_mm_ss"), ".txt")
                    ' Upload a file to the server
                    ftp.UploadFile("\" & modMain.AppPath & "\Alrivan\LorvaLia.NET\Files_" & strTabla & ".txt", FicheroSubida)
                    System.IO.File.Delete("\" & modMain.AppPath & "\Alrivan\LorvaLia.NET\Files_" & strTabla & ".txt")
                End If
            End If
        Catch ex As Exception
            lblEstado1.Text = "!!! ERROR !!!"
            lblEstado1.Visible = True
            lblEstado1.Refresh()
            lblEstado2.Text = "Trasmisión Abortada"
            lblEstado2.Visible = True
            lblEstado2.Refresh()
        Finally
            If Not srFichero Is Nothing Then srFichero.Close()
            ' Close runs only while still connected, and Dispose follows in every case, outside
            ' the Try.
            If ftp.IsConnected Then ftp.Close()
        End Try
        ftp.Dispose()
    End Sub

    ''' <summary>
    ''' Returns the Nombre of the first Sondeos2_Plantillas row with PD=1, read from the master
    ''' connection. With no such row, or after the message shown on a SQLite error, it returns
    ''' String.Empty.
    ''' </summary>
    Private Function DevNombrePlantilla() As String
        Dim SQLCommando As SQLite.SQLiteCommand = Nothing
        Dim SQLReader As SQLite.SQLiteDataReader = Nothing

        OpenDatabase()
        DevNombrePlantilla = String.Empty
        Try
            Dim strQuery As String = "SELECT Cod_PtllaSondeo, Nombre FROM Sondeos2_Plantillas WHERE PD=1"
            SQLCommando = New SQLite.SQLiteCommand(strQuery, conAlrivanM)
            SQLReader = SQLCommando.ExecuteReader()
            If SQLReader.Read() Then
                DevNombrePlantilla = CType(SQLReader.Item("Nombre"), String)
            End If
            SQLReader.Close()
        Catch ex As SQLite.SQLiteException
            MsgBox(ex.Message, vbCritical, "DevNombrePlantilla")
        Finally
            If SQLReader IsNot Nothing AndAlso Not SQLReader.IsClosed Then SQLReader.Close()
            If SQLReader IsNot Nothing Then SQLReader.Dispose()
            SQLCommando.Dispose()
        End Try
        CloseDatabase()
    End Function

    ''' <summary>
    ''' Returns NombInvAsis from the first Empresas row, or String.Empty when the table has no rows
    ''' or the query fails.
    ''' </summary>
    Private Function DevNombreInventario() As String
        Dim SQLCommando As SQLite.SQLiteCommand = Nothing
        Dim SQLReader As SQLite.SQLiteDataReader = Nothing

        OpenDatabase()
        DevNombreInventario = String.Empty
        Try
            Dim strQuery As String = "SELECT NombInvAsis FROM Empresas  "
            SQLCommando = New SQLite.SQLiteCommand(strQuery, conAlrivanM)
            SQLReader = SQLCommando.ExecuteReader()
            If SQLReader.Read() Then
                DevNombreInventario = CType(SQLReader.Item("NombInvAsis"), String)
            End If
            SQLReader.Close()
        Catch ex As SQLite.SQLiteException
            MsgBox(ex.Message, vbCritical, "DevNombreInventario")
        Finally
            If SQLReader IsNot Nothing AndAlso Not SQLReader.IsClosed Then SQLReader.Close()
            If SQLReader IsNot Nothing Then SQLReader.Dispose()
            SQLCommando.Dispose()
        End Try
        CloseDatabase()
    End Function
#End Region

End Class
