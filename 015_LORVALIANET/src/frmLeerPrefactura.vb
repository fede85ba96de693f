' Reads a pre-invoice code typed or scanned into the code box, loads its lines into a
' Prefactura.Lineas collection and, once valid, hands them to frmCargarPrefactura. Load opens the
' database, creates the decode handle hDcd and calls InitScan, which binds a DecodeEvent to the
' code box. Each Scanned event reads the buffered string, may reject an immediate repeat of the
' last code, and calls CargarPrefactura, as pressing Enter in the box also does. CargarPrefactura
' sets aLineas, the labels and whether cmdAceptar is enabled. The scan listener is stopped and
' disposed before the next form opens and before hDcd is disposed on close.
Imports System.Convert

Public Class frmLeerPrefactura

    Private dcdEvent As Velrara.API.DecodeEvent
    Private hDcd As Velrara.API.DecodeHandle
    Private clsEAN128 As clsEAN128
    Private aLineas As Prefactura.Lineas
    ''' <summary>
    ''' Read once from Config at Load; when True, a scan equal to the last accepted code is rejected
    ''' once.
    ''' </summary>
    Private mblnEvitarCodBarrasContinuos As Boolean
    ''' <summary>
    ''' Trimmed text of the last accepted scan; it is cleared after a rejection or a failed load so
    ''' that the same code can be captured again.
    ''' </summary>
    Private mstrCodBarraAnterior As String

    ''' <summary>
    ''' Replaces aLineas with a fresh collection on every call, so an invalid code also discards any
    ''' previously loaded lines.
    ''' </summary>
    Private Sub CargarPrefactura()

        aLineas = New Prefactura.Lineas
        aLineas.Cargar(txtCodigoPrefactura.Text.Trim)
        If aLineas.EsValida Then
    
            'Lectura correcta
            SonidoLecturaOK()

            ' A valid pre-invoice can still have no lines; then accept stays disabled and "0
            ' LÍNEAS POR PROCESAR" is shown.
            If (aLineas Is Nothing) OrElse (aLineas.Count = 0) Then
                cmdAceptar.Enabled = False
                lblMensaje.Text = "0 LÍNEAS POR PROCESAR"
            Else
                cmdAceptar.Enabled = True
                If aLineas.Count = 1 Then
                    lblMensaje.Text = "1 LÍNEA ENCONTRADA"
                Else
                    lblMensaje.Text = aLineas.Count.ToString & " LÍNEAS ENCONTRADAS"
                End If
                'Mostramos los datos del cliente
                Dim oCli As New clsCliente
                ' Only the first line's Cliente is looked up and displayed, and lblCliente's text
                ' is later passed on as ClienteInfo.
                oCli.Cargar(aLineas.Item(0).Cliente)
                lblTituloCliente.Text = "CLIENTE"
                lblCliente.Text = oCli.Codigo.ToString & " - " & oCli.Nombre
                oCli = Nothing
            End If
            lblMensaje.ForeColor = Color.Navy
            
        Else
            'Lectura Incorrecta
            SonidoLecturaError()
            ' Without this reset, rescanning the same code after a failure would be rejected as a
            ' repeat when mblnEvitarCodBarrasContinuos is on.
            mstrCodBarraAnterior = "" 'Para permitir capturar de nuevo el cód.

            'Limpiammos las cajas de artículos y unidades
            txtCodigoPrefactura.Text = ""
            txtCodigoPrefactura.Focus()
            cmdAceptar.Enabled = False
            lblMensaje.Text = "CÓD. PREFACTURA NO VÁLIDO"
            lblMensaje.ForeColor = Color.Red
            lblTituloCliente.Text = ""
            lblCliente.Text = ""

        End If
    End Sub

    Private Sub cmdSalir_Click( _
    ByVal sender As System.Object, _
    ByVal e As System.EventArgs) _
    Handles cmdSalir.Click

        Me.Close()

    End Sub

    Private Sub cmdSalir_KeyPress( _
        ByVal sender As Object, _
        ByVal e As System.Windows.Forms.KeyPressEventArgs) _
        Handles cmdSalir.KeyPress

        'Si pulsa INTRO hay que lanzar el click del botón Salir.
        If e.KeyChar = Chr(Keys.Return) Then
            ' Nothing is passed as the event args because cmdSalir_Click does not use them.
            cmdSalir_Click(sender, Nothing)
        End If

    End Sub

    Private Sub frmLeerPrefactura_Load( _
    ByVal sender As System.Object, _
    ByVal e As System.EventArgs) _
    Handles MyBase.Load

        OpenDatabase()

        txtCodigoPrefactura.Focus()
        mblnEvitarCodBarrasContinuos = Config.Instance.EvitarCodBarrasContinuos

        lblTituloCliente.Text = ""
        lblCliente.Text = ""

        Try
            ' If the handle cannot be created, Exit Sub skips InitScan and hDcd stays Nothing, so
            ' F8 does nothing and only keyboard entry works.
            hDcd = New Velrara.API.DecodeHandle(Velrara.API.DecodeDeviceCap.Exists Or Velrara.API.DecodeDeviceCap.Barcode)
        Catch ex As Velrara.API.DecodeException
            MessageBox.Show("Ha ocurrido un error al inicializar el escaner", "Escaner Error")
            Exit Sub
        End Try

        ' Start scanning immediately
        InitScan()

    End Sub

    Private Sub txtCodigoPrefactura_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCodigoPrefactura.GotFocus
        txtCodigoPrefactura.BackColor = Color.Yellow
    End Sub

    Private Sub frmLeerPrefactura_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed

        clsEAN128 = Nothing
        aLineas = Nothing
        If hDcd IsNot Nothing Then
            hDcd.Dispose()
            hDcd = Nothing
        End If
        CloseDatabase()

    End Sub

    Private Sub frmLeerPrefactura_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing

        Try
            ' When cmdAceptar has already released dcdEvent, the Nothing reference raises here and
            ' the empty Catch absorbs it. Closing runs before Closed, so the event is released
            ' before hDcd is disposed.
            If dcdEvent.IsListening Then
                dcdEvent.StopScanListener()
            End If

            dcdEvent.Dispose()
            dcdEvent = Nothing
        Catch ex As Exception
        End Try

    End Sub

    '----------------------------------------------------
    ' Activar lectura
    '----------------------------------------------------
    Private Sub frmLeerPrefactura_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) _
    Handles Me.KeyUp

        If e.KeyCode = Keys.F8 AndAlso hDcd IsNot Nothing Then
            InitScan()
            MsgBox("Scan init")
        End If

    End Sub

    '----------------------------------------------------
    ' Inicializa el evento de escaner para el control dado
    '----------------------------------------------------
    Private Sub InitScan()
        ' Any earlier DecodeEvent is disposed first, so repeated F8 presses leave a single handler
        ' attached instead of stacking them.
        If Not dcdEvent Is Nothing Then
            dcdEvent.Dispose()
            dcdEvent = Nothing
        End If
        Dim reqID As Velrara.API.DecodeRequest = CType(1, Velrara.API.DecodeRequest) Or Velrara.API.DecodeRequest.PostRecurring
        ' The event is tied to hDcd and to txtCodigoPrefactura, and the same request id comes back
        ' as e.RequestID in dcdEvent_Scanned to read the buffer.
        dcdEvent = New Velrara.API.DecodeEvent(hDcd, reqID, txtCodigoPrefactura)
        AddHandler dcdEvent.Scanned, AddressOf dcdEvent_Scanned
    End Sub


    '----------------------------------------------------
    ' Devuelve el contenido capturado con el escaner
    '----------------------------------------------------
    Private Sub dcdEvent_Scanned(ByVal sender As Object, ByVal e As Velrara.API.DecodeEventArgs)
        ' Get the buffered data using the returned RequestID.
        Dim dummyID As Velrara.API.CodeId = Nothing
        Dim dataStr As String = String.Empty

        Try
            dataStr = hDcd.ReadString(e.RequestID, dummyID)
        Catch ex As Exception
            MessageBox.Show("Error al leer la cadena de texto!")
            Exit Sub
        End Try

        ' Display the data.
        If dataStr <> Nothing Then
            'lblCodigoArticulo no admite lectura de códigos de barra
            'continuos si ya se ha leido uno con anterioridad
            If mblnEvitarCodBarrasContinuos And (mstrCodBarraAnterior = dataStr.Trim) Then
                'Lectura Incorrecta
                SonidoLecturaError()

                mstrCodBarraAnterior = "" 'Para permitir capturar de nuevo el cód.
                MsgBox("Error de lectura. Por favor, repita la captura.", MsgBoxStyle.Critical, "LorvaLia.NET")
                txtCodigoPrefactura.Text = ""
                txtCodigoPrefactura.Focus()
            Else
                txtCodigoPrefactura.Text = dataStr

                mstrCodBarraAnterior = txtCodigoPrefactura.Text.Trim
                lblMensaje.ForeColor = Color.Navy
                lblTituloCliente.Text = ""
                lblCliente.Text = ""
                lblMensaje.Text = "Buscando..."
                ' DoEvents and Refresh let "Buscando..." be painted before CargarPrefactura blocks
                ' the UI thread while it loads.
                Application.DoEvents()
                lblMensaje.Refresh()

                If txtCodigoPrefactura.Text.Length > 0 Then
                    CargarPrefactura()
                End If
            End If
        End If
    End Sub

    Private Sub cmdAceptar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAceptar.Click
        'Mostrar formulario para cargar la prefactura

        Dim oFrm As New frmCargarPrefactura


        ' The form is only filled and shown when lines were loaded; otherwise it is just disposed.
        If Not (aLineas Is Nothing) AndAlso (aLineas.Count > 0) Then

            oFrm.ClienteInfo = lblCliente.Text
            oFrm.CodigoPrefactura = txtCodigoPrefactura.Text
            oFrm.Lineas = aLineas


            If oFrm IsNot Nothing Then

                'Antes de mostrar el formulario, hay que cerrar
                'el objeto que espera los eventos del escaner
                Try
                    ' The listener is released before the modal form opens; afterwards this form
                    ' closes instead of restarting the scan.
                    If dcdEvent.IsListening Then
                        dcdEvent.StopScanListener()
                    End If

                    dcdEvent.Dispose()
                    dcdEvent = Nothing
                Catch ex As Exception
                End Try

                'Mostramos el formulario
                oFrm.ShowDialog()

                'Liberamos recursos
                oFrm.Dispose()
                oFrm = Nothing

                Me.Close()

            End If

        Else
            oFrm.Dispose()
        End If

    End Sub

    Private Sub txtCodigoPrefactura_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtCodigoPrefactura.KeyPress
        Select Case e.KeyChar
            ' This empty case lets Backspace through; without it, Case Else would block it as a
            ' non-digit.
            Case Chr(Keys.Back) 'Se ha pulsado borrar
            Case Chr(Keys.Return)
                'Se ha pulsado INTRO en el campo código de prefactura
                e.Handled = True
                If (txtCodigoPrefactura.Text <> String.Empty) Then
                    lblMensaje.ForeColor = Color.Navy
                    lblMensaje.Text = "Buscando..."
                    lblMensaje.Refresh()
                    CargarPrefactura()
                End If
            Case Else
                ' Any other key that is not a digit is discarded, so the code box only ever
                ' receives digits from the keyboard.
                If Not IsNumeric(e.KeyChar) Then e.Handled = True
        End Select


    End Sub

    Private Sub txtCodigoPrefactura_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtCodigoPrefactura.KeyDown

        ' F1 acts as the accept button and F2 as exit while the focus is in the code box; the
        ' KeyEventArgs are passed on as plain EventArgs.
        If e.KeyCode = Keys.F1 Then
            cmdAceptar_Click(sender, e)
        ElseIf e.KeyCode = Keys.F2 Then
            cmdSalir_Click(sender, e)
        End If

    End Sub
End Class
