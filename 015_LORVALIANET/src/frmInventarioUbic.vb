' Runs an inventory-count screen on a handheld scanner. The operator scans or types a five-part
' location, then an article code, and each confirmed quantity is inserted as a new row in
' Cap_Inventarios on conAlrivan. On load the form reads the inventory warehouse of company 1 from
' conAlrivanM and whether it uses locations; if it does, each location is checked against
' Almacenes_Ubicaciones_Valores before article entry can continue. Focus moves from location to
' article code, then to boxes and units, and Enter on units saves and clears the screen. Scanner
' reads arrive through the GoodRead event and are routed by strControlActivo to the field that
' last took focus.
#Region " Imports "

Imports velrara.datacapture
Imports System.Data.SQLite

#End Region


Public Class frmInventarioUbic

    Public Sub New()
        MyBase.New()

        'El Diseñador de Windows Forms requiere esta llamada.
        InitializeComponent()

        'Agregar cualquier inicialización después de la llamada a InitializeComponent()

    End Sub

    ''' <summary>
    ''' Device serial number read on load; it is written to the Terminal column of every inserted
    ''' count row.
    ''' </summary>
    Private strNSerial As String
    ''' <summary>
    ''' Code of the inventory warehouse found on load, or 0 when none is defined; ValidarUbic
    ''' restricts the location lookup to it.
    ''' </summary>
    Private intAlmacenInv As Integer
    Private reqID As Int32
    ''' <summary>
    ''' Last article code CompArticulo processed. When mblnEvitarCodBarrasContinuos is on, an
    ''' identical consecutive code is rejected and this is cleared. Reading A, A, A therefore gives
    ''' accepted, rejected, accepted.
    ''' </summary>
    Private mstrCodBarraAnterior As String
    Private mblnEvitarCodBarrasContinuos As Boolean
    ''' <summary>
    ''' Either "txtArtCodigo" or "txtUbicacion", set when those controls get focus; Lectura uses it
    ''' to decide where a scan goes.
    ''' </summary>
    Private strControlActivo As String
    Private mblnChangeUbic As Boolean
    Private mblnFlag As Boolean
    ''' <summary>
    ''' Text built by AcumuladoTotal that lists the other locations holding the current article and
    ''' their units; btnVerUbi shows it again.
    ''' </summary>
    Private strMensajeUbi As String
    ''' <summary>
    ''' True when the last code read belongs to an article not assigned to the inventory order;
    ''' txtUnidades_GotFocus then sends focus back to the code field.
    ''' </summary>
    Private bolNoInventario As Boolean
    ''' <summary>
    ''' Taken from parameter Cap_HabilitarCajasInventario; BorrarPantalla uses it to re-enable the
    ''' boxes field, which CompArticulo disables for articles with no units per box.
    ''' </summary>
    Private blnPermitirCajas As Boolean
    ''' <summary>
    ''' Taken from parameter Cap_TraspUnidadesDF; prefilled into units only when the boxes field is
    ''' disabled and the article gives no scale units.
    ''' </summary>
    Private dblUnidadesDefault As Double
    ''' <summary>
    ''' Set by ValidarUbic. While True, the code, boxes and units fields all push focus back to the
    ''' first location component, so no count can be entered against a rejected location.
    ''' </summary>
    Private bolUbicNoValida As Boolean

#Region " Procedimientos Generales "

    ''' <summary>
    ''' Loads the article for the code in txtArtCodigo, shows its name, measure and price, and adds
    ''' up what has already been counted for it, then moves focus to the first quantity field.
    ''' </summary>
    Private Sub CompArticulo()
        Dim objArticulo As New clsArticulo
        Dim objUMedida As clsUMedida
        Dim strSQL As String = Nothing
        Dim dtmCommand As SQLiteCommand
        Dim dtmReader As SQLiteDataReader
        Dim ldecCant As Decimal = 0
        Dim ldecCajas As Decimal = 0

        'Comprobamos si es lectura continua.
        Try
            OcultarBtnVer()
            ' Consecutive-read guard: the same code twice in a row is treated as a scanner double
            ' read. The memory is cleared, so the operator can deliberately read it again.
            If mblnEvitarCodBarrasContinuos And mstrCodBarraAnterior = txtArtCodigo.Text.Trim Then
                modMain.SonidoLecturaError()
                mstrCodBarraAnterior = ""
                MsgBox("Error de lectura. Por favor, repita la captura.", MsgBoxStyle.Critical, "LorvaLia.NET")
                txtArtCodigo.Text = ""
                txtArtCodigo.Focus()
                Exit Sub
            Else
                mstrCodBarraAnterior = txtArtCodigo.Text.Trim
            End If

            ' Reset before loading so a rejection of the previous article does not block the units
            ' field for this one.
            bolNoInventario = False
            If objArticulo.Cargar(txtArtCodigo.Text.Trim) Then
                ' Exit Sub here leaves the whole method, so the focus step in the second Try is
                ' skipped and focus stays on the code field.
                If Not objArticulo.InvAsignado Then
                    lblArtNombre.Text = "EL ARTÍCULO NO PERTENECE A LA ORDEN DE INVENTARIO"
                    lblArtNombre.ForeColor = System.Drawing.Color.Red
                    txtArtCodigo.Text = ""
                    bolNoInventario = True
                    Exit Sub
                End If
                txtBultosAcum.Text = Nothing
                txtAcum.Text = Nothing
                txtAcumTotal.Text = Nothing
                lblMedida.Text = Format(objArticulo.Medida, "###0.000")
                lblPvp.Text = Format(objArticulo.Pvp, "###,##0.00")
                If objArticulo.UMedida > 0 Then
                    objUMedida = New clsUMedida
                    If objUMedida.Cargar(objArticulo.UMedida) Then
                        lblMedida.Text &= Space(1) & objUMedida.Nombre
                    End If
                    objUMedida = Nothing
                End If
                ' For scale articles the text read is replaced by the article's Codigo. The
                ' queries below and the later insert then use that code rather than the raw
                ' reading.
                If objArticulo.TipoBalanza > 0 Then
                    txtArtCodigo.Text = objArticulo.Codigo.ToString
                End If
                lblUxC.Text = Format(objArticulo.UxCaja, "")
                ' With zero units per box, boxes would add nothing to the quantity formula in
                ' txtUnidades_KeyPress, so the field is disabled until BorrarPantalla re-enables
                ' it.
                If objArticulo.UxCaja = 0 Then
                    txtBultos.Enabled = False
                End If
                    ' With locations, AcumuladoTotal first puts the other-location total in
                    ' txtAcumTotal, and the query is narrowed to the current location. Without
                    ' them, every row of the article is summed.
                    If txtUbicacion.Visible Then
                        Call AcumuladoTotal()
                        strSQL = "SELECT Bultos,Unidades FROM Cap_Inventarios " & _
                                 "WHERE Cod_Articulo = @CodArticulo" & _
                                 " AND Ubic1=@Ubic1" & _
                                 " AND Ubic2=@Ubic2" & _
                                 " AND Ubic3=@Ubic3" & _
                                 " AND Ubic4=@Ubic4" & _
                                 " AND Ubic5=@Ubic5"
                    Else
                        strSQL = "SELECT Bultos,Unidades FROM Cap_Inventarios WHERE Cod_Articulo = @CodArticulo"
                    End If
                    dtmCommand = New SQLiteCommand(strSQL, conAlrivan)
                    dtmCommand.Parameters.AddWithValue("@CodArticulo", txtArtCodigo.Text.Trim)
                    If txtUbicacion.Visible Then
                        For intCompo As Integer = 0 To 4
                            dtmCommand.Parameters.AddWithValue("@Ubic" & CStr(intCompo + 1), txtUbicacion.Componente(intCompo).Trim)
                        Next
                    End If
                    dtmReader = dtmCommand.ExecuteReader
                    ' Each saved count is a separate row, and corrections may be negative, so the
                    ' running figures are sums over all matching rows.
                    Do While dtmReader.Read
                        'Unidades
                        ldecCant += CDec(dtmReader.Item("Unidades"))
                        'Bultos
                        ldecCajas += CDec(dtmReader.Item("Bultos"))
                    Loop
                    dtmReader.Close()
                    dtmReader.Dispose()
                    dtmCommand.Dispose()

                    'Unidades
                    txtAcum.Text = ldecCant.ToString
                    'Bultos
                    txtBultosAcum.Text = ldecCajas.ToString
                    ' txtAcumTotal becomes other locations plus this one: 12 elsewhere and 5 here
                    ' gives 17. txtUnidades_GotFocus compares it with txtAcum to decide whether to
                    ' show btnVerUbi.
                    If txtAcumTotal.Text <> Nothing Then
                        txtAcumTotal.Text = (CDec(txtAcumTotal.Text) + ldecCant).ToString
                    End If

                    ' A discontinued article is still shown and can still be counted; it is only
                    ' marked and given the error sound.
                    If objArticulo.Baja = True Then
                        lblArtNombre.Text = objArticulo.Nombre & vbLf & "(NO AUTORIZADO)"
                        lblArtNombre.ForeColor = System.Drawing.Color.Red
                        modMain.SonidoLecturaError()
                    Else
                        lblArtNombre.Text = objArticulo.Nombre
                        lblArtNombre.ForeColor = System.Drawing.Color.Navy
                        modMain.SonidoLecturaOK()
                    End If

                Else
                    lblArtNombre.Text = "EL ARTÍCULO NO EXISTE"
                    lblArtNombre.ForeColor = System.Drawing.Color.Red
                    modMain.SonidoLecturaError()
                End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "LorvaLia.NET")
        End Try

        ' Runs even if the lookup above raised an exception, but not after the early Exit Sub
        ' returns. Chooses the first quantity field and any prefill.
        Try
            txtBultos.Text = Nothing
            ' Scale articles with preset units go straight to units with that value; otherwise the
            ' boxes field is used if enabled, else units with the optional default.
            If objArticulo.TipoBalanza > 0 And objArticulo.UnidadesBalanza > 0 Then
                txtUnidades.Text = objArticulo.UnidadesBalanza.ToString
                txtUnidades.Focus()
            Else
                txtUnidades.Text = Nothing
                If txtBultos.Enabled = True Then
                    txtBultos.Focus()
                Else
                    If dblUnidadesDefault > 0 Then
                        txtUnidades.Text = dblUnidadesDefault.ToString
                    End If
                    txtUnidades.Focus()
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "LorvaLia.NET")
        End Try

        objArticulo = Nothing
    End Sub


#End Region

#Region " Procedimientos de control de eventos "

    ''' <summary>
    ''' Enter on a non-empty code starts the lookup. Tab is swallowed and appends a hyphen, leaving
    ''' the caret after it.
    ''' </summary>
    Private Sub txtArtCodigo_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtArtCodigo.KeyPress
        Select Case e.KeyChar
            Case ChrW(13)
                e.Handled = True
                If txtArtCodigo.Text <> Nothing Then CompArticulo()
            Case ChrW(9)
                e.Handled = True
                txtArtCodigo.Text = txtArtCodigo.Text & "-"
                txtArtCodigo.SelectionStart = txtArtCodigo.Text.Length
        End Select
    End Sub

    ''' <summary>
    ''' Validates the quantity and, on Enter, inserts one count row; other keys are filtered so only
    ''' digits, one dot, backspace and the Tab sign toggle reach the box.
    ''' </summary>
    Private Sub txtUnidades_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtUnidades.KeyPress
        Dim strSQL As String = Nothing
        Dim objCommand As SQLiteCommand = Nothing
        Dim dblCantidad As Decimal

        Select Case e.KeyChar
            Case Chr(8)

            Case Chr(13)
                e.Handled = True

                ' Blank fields become "0" so the CDec conversions below cannot fail on empty text.
                If txtBultos.Text.Trim = "" Then
                    txtBultos.Text = "0"
                End If

                If lblUxC.Text.Trim = "" Then
                    lblUxC.Text = "0"
                End If

                If txtUnidades.Text.Trim = "" Then
                    txtUnidades.Text = "0"
                End If

                If Not IsNumeric(txtUnidades.Text) Then
                    modMain.SonidoLecturaError()
                    txtUnidades.Text = ""
                    Exit Sub
                End If
                ' Total units equal boxes times units per box plus loose units. For example, 2
                ' boxes with 12 per box and 3 units give 27. A total of zero is rejected.
                dblCantidad = CDec(txtBultos.Text) * CDec(lblUxC.Text) + CDec(Val(txtUnidades.Text))
                If dblCantidad = 0 Then
                    modMain.SonidoLecturaError()
                    txtUnidades.Text = ""
                    Exit Sub
                End If
                If IsNumeric(txtUnidades.Text) And txtArtCodigo.Text <> Nothing Then
                    Try
                        ' Without locations the five Ubic columns are stored as empty strings,
                        ' matching the article-only query CompArticulo uses in that mode.
                        If txtUbicacion.Visible Then
                            strSQL = "INSERT INTO Cap_Inventarios (Terminal, Cod_Articulo, Bultos, Unidades, Ubic1, " & _
                                     "Ubic2, Ubic3, Ubic4, Ubic5) VALUES (" & _
                                     "@Terminal, @CodArticulo, @Bultos, @Unidades, " & _
                                     "@Ubic1, @Ubic2, @Ubic3, @Ubic4, @Ubic5)"
                        Else
                            strSQL = "INSERT INTO Cap_Inventarios (Terminal, Cod_Articulo, Bultos, Unidades, Ubic1, " & _
                                     "Ubic2, Ubic3, Ubic4, Ubic5) VALUES (" & _
                                     "@Terminal, @CodArticulo, @Bultos, @Unidades,'','','','','')"
                        End If
                        objCommand = New SQLiteCommand(strSQL, conAlrivan)
                        objCommand.Parameters.AddWithValue("@Terminal", strNSerial & "")
                        objCommand.Parameters.AddWithValue("@CodArticulo", txtArtCodigo.Text.Trim)
                        objCommand.Parameters.AddWithValue("@Bultos", CDec(txtBultos.Text))
                        ' Bultos keeps the box count as typed, while Unidades stores the combined
                        ' total, so CompArticulo's sum of Unidades already includes boxes.
                        objCommand.Parameters.AddWithValue("@Unidades", dblCantidad)
                        If txtUbicacion.Visible Then
                            For intCompo As Integer = 0 To 4
                                objCommand.Parameters.AddWithValue("@Ubic" & CStr(intCompo + 1), txtUbicacion.Componente(intCompo).Trim)
                            Next
                        End If
                        objCommand.ExecuteNonQuery()
                    Catch ex As Exception
                        MsgBox(ex.Message, MsgBoxStyle.Critical, "LorvaLia.NET")
                    Finally
                        objCommand.Dispose()
                    End Try
                End If

                ' The screen is cleared and focus returns to the code even when the insert failed
                ' and only showed the error message.
                BorrarPantalla()
                Me.txtArtCodigo.Focus()
            ' Tab toggles a leading minus sign, which is how a negative correction row is entered.
            Case Chr(9)
                e.Handled = True
                If txtUnidades.Text.Trim.Length > 0 Then
                    If txtUnidades.Text.Trim.Substring(0, 1) = "-" Then
                        txtUnidades.Text = txtUnidades.Text.Substring(1)
                    Else
                        txtUnidades.Text = "-" & txtUnidades.Text
                    End If
                    txtUnidades.SelectionStart = txtUnidades.Text.Length
                End If
            Case "."
                ' Allows a single decimal point.
                If InStr(txtUnidades.Text, ".") <> 0 Then e.Handled = True
            Case Else
                If Not IsNumeric(e.KeyChar) Then e.Handled = True
        End Select
    End Sub

    ''' <summary>
    ''' Each time the form is activated, focus starts on the location when locations are in use,
    ''' otherwise on the article code.
    ''' </summary>
    Private Sub frmInventarioUbic_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        If txtUbicacion.Visible Then
            txtUbicacion.Focus()
        Else
            txtArtCodigo.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Releases the scanner on close; any error from it is ignored so closing cannot be blocked.
    ''' </summary>
    Private Sub frmInventarioUbic_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Try
            Laser.Dispose()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' F8 places the text "Scan Init" in the code field and selects it, so the next input replaces
    ''' it.
    ''' </summary>
    Private Sub frmInventarioUbic_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyUp
        If e.KeyCode = Keys.F8 Then
            txtArtCodigo.Text = "Scan Init"
            txtArtCodigo.SelectAll()
        End If
    End Sub

    Private Sub frmInventarioUbic_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim objDevice As clsVelrara
        Dim dtmCommand As SQLiteCommand = Nothing
        Dim dtmReaderM As SQLiteDataReader = Nothing
        Dim strSQL As String

        ' The database connections must be open before the parameter reads and queries below.
        OpenDatabase()

        mblnEvitarCodBarrasContinuos = Config.Instance.EvitarCodBarrasContinuos

        'Devolvemos el numero de serie del dispositivo.
        objDevice = New clsVelrara
        strNSerial = objDevice.DevNSerie
        objDevice = Nothing

        dblUnidadesDefault = Val(DevParametros("Cap_TraspUnidadesDF"))

        ' A non-empty parameter is converted through Val. For example, "1" enables boxes and "0"
        ' leaves the designer setting unchanged. An empty value also leaves that setting as it is.
        strSQL = DevParametros("Cap_HabilitarCajasInventario")
        If strSQL <> "" Then
            blnPermitirCajas = CBool(Val(strSQL))
            If blnPermitirCajas = True Then
                txtBultos.Enabled = True
            End If
        End If


        Try
            'Devolvemos el almacen para los inventarios
            strSQL = "SELECT Almacenes.* FROM Almacenes " & _
                     "INNER JOIN Empresas ON Empresas.Almacen_Inventario=Almacenes.Codigo  " & _
                     "WHERE Empresas.Codigo = 1"
            dtmCommand = New SQLiteCommand(strSQL, conAlrivanM)
            dtmReaderM = dtmCommand.ExecuteReader

            ' An empty first component name means the warehouse has no locations. Hiding
            ' txtUbicacion switches every Visible check in the form to its no-location branch.
            If dtmReaderM.Read Then
                intAlmacenInv = CInt(dtmReaderM.Item("Codigo"))
                If dtmReaderM.Item("Ubic_Compo_1").ToString.Length = 0 Then
                    txtUbicacion.Visible = False
                Else
                    txtUbicacion.Titulo(0, dtmReaderM.Item("Ubic_Compo_1").ToString)
                    txtUbicacion.Titulo(1, dtmReaderM.Item("Ubic_Compo_2").ToString)
                    txtUbicacion.Titulo(2, dtmReaderM.Item("Ubic_Compo_3").ToString)
                    txtUbicacion.Titulo(3, dtmReaderM.Item("Ubic_Compo_4").ToString)
                    txtUbicacion.Titulo(4, dtmReaderM.Item("Ubic_Compo_5").ToString)
                    dtmReaderM.Close()
                    txtUbicacion.Visible = True
                End If
            Else
                intAlmacenInv = 0
                MsgBox("No se ha definido el almacén para el inventario.", MsgBoxStyle.Exclamation, "LorvaLia.NET")
                dtmReaderM.Close()
                dtmReaderM.Dispose()
                dtmCommand.Dispose()
                Call Cerrar()
            End If
            dtmReaderM.Close()
            dtmReaderM.Dispose()
            dtmCommand.Dispose()
        Catch ex As Exception
            ' Any failure during setup only shows a generic message; the form stays open.
            MessageBox.Show("Ha ocurrido un error al inicializar el formulario", "Escaner Error")
        End Try
    End Sub

    Private Sub cmdSalir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSalir.Click
        Call Cerrar()
    End Sub

    ''' <summary>
    ''' Shared exit path for the Salir button and the Escape keys.
    ''' </summary>
    Private Sub Cerrar()
        Try
            txtUbicacion = Nothing
        Catch ex As Exception
        End Try
        Me.Close()
    End Sub

    ''' <summary>
    ''' Escape on the code returns to the location when locations are used; otherwise it closes the
    ''' form.
    ''' </summary>
    Private Sub txtArtCodigo_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtArtCodigo.KeyDown
        If e.KeyCode = Keys.Escape Then
            If txtUbicacion.Visible Then
                txtUbicacion.Focus()
            Else
                Call Cerrar()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Escape on units discards the current article without saving anything.
    ''' </summary>
    Private Sub txtUnidades_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtUnidades.KeyDown
        If e.KeyCode = Keys.Escape Then
            Call BorrarPantalla()
            Me.txtArtCodigo.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Clears the article and quantity fields but not the location, so the next article is counted
    ''' at the same place.
    ''' </summary>
    Private Sub BorrarPantalla()
        txtArtCodigo.Text = Nothing
        lblArtNombre.Text = Nothing
        txtUnidades.Text = Nothing
        txtAcum.Text = Nothing
        lblMedida.Text = Nothing
        lblPvp.Text = Nothing
        txtBultos.Text = Nothing
        txtBultosAcum.Text = Nothing
        lblUxC.Text = Nothing
        If blnPermitirCajas = True Then
            txtBultos.Enabled = True
        End If
        OcultarBtnVer()
    End Sub


    ''' <summary>
    ''' Blocks entry while the location is invalid or the article is outside the order. Otherwise it
    ''' shows btnVerUbi only when the combined total exceeds this location's count, meaning stock
    ''' exists elsewhere.
    ''' </summary>
    Private Sub txtUnidades_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtUnidades.GotFocus
        If bolUbicNoValida = True Then
            txtUbicacion.txtCompo_0.Focus()
            Exit Sub
        End If
        If bolNoInventario Then
            txtArtCodigo.Focus()
            Exit Sub
        End If
        txtUnidades.BackColor = Drawing.Color.Yellow
        If txtAcumTotal.Text <> Nothing And txtAcum.Text <> Nothing Then
            If CDec(txtAcumTotal.Text) > CDec(txtAcum.Text) Then
                Call MostrarBtnVer()
            Else
                Call OcultarBtnVer()
            End If
        End If
    End Sub

    Private Sub txtUnidades_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtUnidades.LostFocus
        txtUnidades.BackColor = Drawing.Color.White
    End Sub

    ''' <summary>
    ''' Taking focus here routes subsequent scans to the article code and resets mblnChangeUbic.
    ''' </summary>
    Private Sub txtArtCodigo_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtArtCodigo.GotFocus
        If bolUbicNoValida = True Then
            txtUbicacion.txtCompo_0.Focus()
            Exit Sub
        End If
        txtArtCodigo.BackColor = Drawing.Color.Yellow
        strControlActivo = "txtArtCodigo"
        mblnChangeUbic = False
        Laser.ScannerEnabled = True
    End Sub

    ''' <summary>
    ''' The scanner is switched off whenever no scan target has focus.
    ''' </summary>
    Private Sub txtArtCodigo_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtArtCodigo.LostFocus
        txtArtCodigo.BackColor = Drawing.Color.White
        Laser.ScannerEnabled = False
    End Sub

    ''' <summary>
    ''' txtCaption never keeps focus; it passes focus to the location when usable, otherwise to the
    ''' code.
    ''' </summary>
    Private Sub txtCaption_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCaption.GotFocus
        Try
            If txtUbicacion.Visible And txtUbicacion.Enabled Then
                txtUbicacion.Focus()
            Else
                txtArtCodigo.Focus()
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' The accumulated-count boxes are display only, so focus is sent back to the code.
    ''' </summary>
    Private Sub txtAcum_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtAcum.GotFocus, txtBultosAcum.GotFocus
        txtArtCodigo.Focus()
    End Sub

    ''' <summary>
    ''' Handles a good read from the scanner engine. A failure to get the text is ignored, and the
    ''' target is chosen from strControlActivo.
    ''' </summary>
    Private Sub Lectura(ByVal sender As velrara.datacapture.ScannerEngine) Handles Laser.GoodReadEvent
        Dim strData As String = String.Empty

        ' get the scanned codes from the device
        Try
            strData = sender.BarcodeDataAsText
        Catch ex As Exception
            Exit Sub
        End Try

        If strData <> Nothing Then
            If strControlActivo = "txtArtCodigo" Then
                Call setArtBarras(strData)
            ElseIf strControlActivo = "txtUbicacion" Then
                Call setUbicBarras(strData)
            End If
        End If
    End Sub

    Private Sub setArtBarras(ByVal strData As String)
        txtArtCodigo.Text = strData
        Call CompArticulo()
    End Sub

    ''' <summary>
    ''' Fills the location from a scanned code whose parts are separated by dots.
    ''' </summary>
    Private Sub setUbicBarras(ByVal strData As String)
        'Mirar si el código ya está almacenado en la base de datos...
        Dim strCod() As String

        ' The array is padded to five entries, so "01.02" gives "01" and "02" with Nothing for the
        ' rest. The Length checks then always pass, and missing parts clear their components.
        ' Parts beyond the fifth are ignored, and disabled components keep their text.
        strCod = Split(strData, ".")
        If UBound(strCod) < 4 Then ReDim Preserve strCod(4)
        If txtUbicacion.txtCompo_0.Enabled Then txtUbicacion.txtCompo_0.Text = strCod(0)
        If txtUbicacion.txtCompo_1.Enabled And strCod.Length > 1 Then txtUbicacion.txtCompo_1.Text = strCod(1)
        If txtUbicacion.txtCompo_2.Enabled And strCod.Length > 2 Then txtUbicacion.txtCompo_2.Text = strCod(2)
        If txtUbicacion.txtCompo_3.Enabled And strCod.Length > 3 Then txtUbicacion.txtCompo_3.Text = strCod(3)
        If txtUbicacion.txtCompo_4.Enabled And strCod.Length > 4 Then txtUbicacion.txtCompo_4.Text = strCod(4)

        If ValidarUbic() Then
            mblnChangeUbic = True
            OcultarBtnVer()
            txtArtCodigo.Focus()
        Else
            txtUbicacion.txtCompo_0.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Routes scans to the location while it has focus.
    ''' </summary>
    Private Sub txtUbicacion_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtUbicacion.GotFocus
        strControlActivo = "txtUbicacion"
        Laser.ScannerEnabled = True
    End Sub

    Private Sub txtUbicacion_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtUbicacion.KeyDown
        If e.KeyCode = Keys.Escape Then
            Call Cerrar()
        End If
    End Sub

    ''' <summary>
    ''' Validation runs only when focus leaves with txtUbicacion.UltimoControl True; a valid
    ''' location moves on to the article code.
    ''' </summary>
    Private Sub txtUbicacion_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtUbicacion.LostFocus
        Laser.ScannerEnabled = False
        If txtUbicacion.UltimoControl Then
            If ValidarUbic() Then
                mblnChangeUbic = True
                OcultarBtnVer()
                txtArtCodigo.Focus()
            Else
                txtUbicacion.txtCompo_0.Focus()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Checks that the five current components form a defined location of the inventory warehouse.
    ''' It updates lblEstadoUbic and bolUbicNoValida and returns whether a matching row exists.
    ''' </summary>
    Private Function ValidarUbic() As Boolean
        Dim dtmCommand As SQLiteCommand = Nothing
        Dim dtmReader As SQLiteDataReader = Nothing
        Dim strSQL As String
        Dim blnExiste As Boolean

        Dim dblCant As Decimal = 0

        ' Stores the components joined by dots, e.g. "A.01.02.." when the last two are empty.
        txtUbicacion.Text = txtUbicacion.Componente(0).Trim & "." & txtUbicacion.Componente(1).Trim & "." & _
                           txtUbicacion.Componente(2).Trim & "." & txtUbicacion.Componente(3).Trim & "." & _
                           txtUbicacion.Componente(4).Trim

        ' When locations are hidden, nothing is queried and False is returned, leaving
        ' bolUbicNoValida unchanged.
        If txtUbicacion.Visible And txtUbicacion.Text <> "" Then
            strSQL = "SELECT * FROM Almacenes_Ubicaciones_Valores " & _
                     " WHERE Cod_Almacen = " & CStr(intAlmacenInv) & _
                     " AND Compo1=@Compo1" & _
                     " AND Compo2=@Compo2" & _
                     " AND Compo3=@Compo3" & _
                     " AND Compo4=@Compo4" & _
                     " AND Compo5=@Compo5"

            dtmCommand = New SQLiteCommand(strSQL, conAlrivanM)
            For intCompo As Integer = 0 To 4
                dtmCommand.Parameters.AddWithValue("@Compo" & CStr(intCompo + 1), txtUbicacion.Componente(intCompo).Trim)
            Next
            dtmReader = dtmCommand.ExecuteReader
            ' Only the existence of a row matters; its columns are not read.
            If dtmReader.Read Then
                lblEstadoUbic.Text = "UBICACIÓN VÁLIDA"
                lblEstadoUbic.ForeColor = System.Drawing.Color.Navy
                blnExiste = True
                bolUbicNoValida = False
            Else
                lblEstadoUbic.Text = "UBICACIÓN NO VÁLIDA"
                lblEstadoUbic.ForeColor = System.Drawing.Color.Red
                blnExiste = False
                bolUbicNoValida = True
            End If
            dtmReader.Close()
            dtmReader.Dispose()
            dtmCommand.Dispose()
            dtmCommand = Nothing
        End If

        Return blnExiste
    End Function

    ''' <summary>
    ''' Sums the current article's units in every location that differs from the current one in at
    ''' least one component. It groups them per location and builds strMensajeUbi with one
    ''' "location: units" line each.
    ''' </summary>
    Private Sub AcumuladoTotal()
        Dim dtmCommand As SQLiteCommand = Nothing
        Dim intCantidad As Decimal
        Dim dtmReader As SQLiteDataReader = Nothing

        strMensajeUbi = "En otras ubicaciones" & vbCr
        intCantidad = 0

        Dim strSQL As String = "SELECT SUM(Unidades) AS Unidades, Ubic1, Ubic2, Ubic3, Ubic4, Ubic5 FROM Cap_Inventarios " & _
                               "WHERE Cod_Articulo = @CodArticulo" & _
                               " AND (Ubic1<>@Ubic1" & _
                               " OR Ubic2<>@Ubic2" & _
                               " OR Ubic3<>@Ubic3" & _
                               " OR Ubic4<>@Ubic4" & _
                               " OR Ubic5<>@Ubic5)" & _
                               " GROUP BY Ubic1, Ubic2, Ubic3, Ubic4, Ubic5"

        Try
            dtmCommand = New SQLiteCommand(strSQL, conAlrivan)
            dtmCommand.Parameters.AddWithValue("@CodArticulo", txtArtCodigo.Text.Trim)
            For intCompo As Integer = 0 To 4
                dtmCommand.Parameters.AddWithValue("@Ubic" & CStr(intCompo + 1), txtUbicacion.Componente(intCompo).Trim)
            Next
            dtmReader = dtmCommand.ExecuteReader

            ' Rows of 5 units at one location and 7 at another give 12, with two lines in the
            ' message.
            Do While dtmReader.Read
                intCantidad += CDec(dtmReader.Item("Unidades"))
                strMensajeUbi &= CStr(dtmReader.Item("Ubic1")) & "." & _
                                     CStr(dtmReader.Item("Ubic2")) & "." & _
                                     CStr(dtmReader.Item("Ubic3")) & "." & _
                                     CStr(dtmReader.Item("Ubic4")) & "." & _
                                     CStr(dtmReader.Item("Ubic5")) & ": " & _
                                     CStr(dtmReader.Item("Unidades")) & _
                                     vbCr

            Loop
            ' The list pops up only when the total is positive; txtAcumTotal receives the total
            ' either way.
            If intCantidad > 0 Then
                MsgBox(strMensajeUbi, MsgBoxStyle.OkOnly, Nothing)
            End If
            txtAcumTotal.Text = intCantidad.ToString

        Catch ex As Exception
            ' On error txtAcumTotal is left unset; the Finally block still releases the reader and
            ' command.
            MsgBox(ex.Message, MsgBoxStyle.Critical, "LorvaLia.NET")
            Exit Sub
        Finally
            If dtmReader IsNot Nothing AndAlso dtmReader.IsClosed = False Then
                dtmReader.Close()
            End If
            If dtmReader IsNot Nothing Then dtmReader.Dispose()
            dtmCommand.Dispose()
            dtmCommand = Nothing
        End Try
    End Sub

    Private Sub OcultarBtnVer()
        txtAcumTotal.Visible = False
        btnVerUbi.Visible = False
    End Sub

    Private Sub MostrarBtnVer()
        txtAcumTotal.Visible = True
        btnVerUbi.Visible = True
    End Sub

    ''' <summary>
    ''' Shows again the other-location list from the last AcumuladoTotal, then returns to units.
    ''' </summary>
    Private Sub btnVerUbi_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnVerUbi.Click
        MsgBox(strMensajeUbi, MsgBoxStyle.OkOnly, Nothing)
        txtUnidades.Focus()
    End Sub

    Private Sub txtAcumTotal_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtAcumTotal.GotFocus
        txtArtCodigo.Focus()
    End Sub

    Private Sub txtBultos_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtBultos.LostFocus
        txtBultos.BackColor = Drawing.Color.White
    End Sub

    ''' <summary>
    ''' Boxes accept only whole numbers: the dot is blocked, Tab toggles a minus sign and Enter
    ''' moves to units, where the row is saved.
    ''' </summary>
    Private Sub txtBultos_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtBultos.KeyPress
        Dim strSQL As String = Nothing
        Dim objCommand As SQLiteCommand = Nothing
        Dim dtmReader As SQLiteDataReader = Nothing

        Select Case e.KeyChar
            Case "."
                e.Handled = True
            Case Chr(8)
            Case Chr(9)
                e.Handled = True
                If txtBultos.Text.Trim.Length > 0 Then
                    If txtBultos.Text.Trim.Substring(0, 1) = "-" Then
                        txtBultos.Text = txtBultos.Text.Substring(1)
                    Else
                        txtBultos.Text = "-" & txtBultos.Text
                    End If
                    txtBultos.SelectionStart = txtBultos.Text.Length
                End If
            Case Chr(13)
                e.Handled = True
                txtUnidades.Focus()
            Case Else
                If Not IsNumeric(e.KeyChar) Then e.Handled = True
        End Select
    End Sub

    ''' <summary>
    ''' While the location is invalid, focus is sent back to its first component.
    ''' </summary>
    Private Sub txtBultos_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtBultos.GotFocus
        If bolUbicNoValida = True Then
            txtUbicacion.txtCompo_0.Focus()
            Exit Sub
        End If
        txtBultos.BackColor = Drawing.Color.Yellow
    End Sub
#End Region


End Class
