' Drives a form for working through the lines of a prefactura one at a time, taking a location, an
' article barcode and a unit count for each line and saving what was captured. Load reads the
' device serial and opens the scanner, then MostrarDatosLinea shows the current line and InitScan
' starts listening for scans. Scans, the Enter key and lost focus feed three checks in a fixed
' order: ValidarUbicacion, then CompararCodigoArticulo, then CompararUnidades, which calls
' Guardar. All steps share the fields index and linea, where linea is the entry of aLineas at
' index that is on screen. Guardar moves on until the number of lines saved in this form reaches
' the line count, and then the form closes.
Imports System.Data.SQLite
Imports Velrara.API

Public Class frmCargarPrefactura
    Inherits System.Windows.Forms.Form

#Region "Declaraciones"
    ''' <summary>
    ''' Recurring scan listener, created in InitScan and stopped and disposed in the Closing
    ''' handler.
    ''' </summary>
    Private dcdEvent As DecodeEvent
    ''' <summary>
    ''' Scanner handle opened in Load and used by each scan to read the decoded text.
    ''' </summary>
    Private hDcd As DecodeHandle
    Private clsEAN128 As clsEAN128
    Private aLineas As Prefactura.Lineas
    ''' <summary>
    ''' Read from the shared Config on Load.
    ''' </summary>
    Private mblnEvitarCodBarrasContinuos As Boolean
    Private mstrCodBarraAnterior As String
    ''' <summary>
    ''' Position in aLineas of the line on screen; Guardar and the navigation buttons move it, and
    ''' PosicionarIndex brings it back into range.
    ''' </summary>
    Private index As Integer
    Private aCodigoPrefactura As String
    ''' <summary>
    ''' The line on screen; MostrarDatosLinea sets it to aLineas(index), and every check compares
    ''' the input with it.
    ''' </summary>
    Private linea As Prefactura.Linea
    ''' <summary>
    ''' Device serial number, read once on Load and sent with every saved capture.
    ''' </summary>
    Private strNSerial As String
    ''' <summary>
    ''' Counts only the lines saved while this form is open, starting at zero; the OK and NO labels
    ''' and the closing test in Guardar are based on it.
    ''' </summary>
    Private intLineasPreparadas As Integer
    Private aClienteInfo As String
#End Region

#Region "Properties"
    ''' <summary>
    ''' Lineas, CodigoPrefactura and ClienteInfo must all be set before the form is shown, because
    ''' Load reads each of them.
    ''' </summary>
    Property Lineas() As Prefactura.Lineas
        Get
            Return Me.aLineas
        End Get
        Set(ByVal Value As Prefactura.Lineas)
            Me.aLineas = Value
        End Set
    End Property

    Property CodigoPrefactura() As String
        Get
            Return Me.aCodigoPrefactura
        End Get
        Set(ByVal Value As String)
            Me.aCodigoPrefactura = Value
        End Set
    End Property

    Property ClienteInfo() As String
        Get
            Return aClienteInfo
        End Get
        Set(value As String)
            aClienteInfo = value
        End Set
    End Property

#End Region

#Region "EVENT HANDLERS FORM"
    Private Sub frmCargarPrefactura_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim oVelrara As New clsVelrara
        strNSerial = oVelrara.DevNSerie
        oVelrara = Nothing

        mblnEvitarCodBarrasContinuos = Config.Instance.EvitarCodBarrasContinuos

        ' The caption uses the text between the first and second hyphen of ClienteInfo:
        ' "C01-NAME-X" splits into C01, NAME and X, so the caption ends in "NAME"; ClienteInfo
        ' must contain at least one hyphen.
        Me.txtCaption.Text = aCodigoPrefactura & " - " & aClienteInfo.Split(Convert.ToChar("-"))(1)
        Me.lblOk.Text = "OK: 0"
        Me.lblNo.Text = "NO: " & aLineas.Count
        ' Next is useful only when there is a second line to move to.
        Me.cmdSiguiente.Enabled = aLineas.Count > 1

        ' If the scanner cannot be opened, Load stops here, so no line is shown and no listener is
        ' started.
        Try
            hDcd = New DecodeHandle(DecodeDeviceCap.Exists Or DecodeDeviceCap.Barcode)
        Catch ex As DecodeException
            MessageBox.Show("Ha ocurrido un error al inicializar el escaner", "Escaner Error")
            Return
        End Try

        Me.MostrarDatosLinea()
        Me.InitScan()
    End Sub

    Private Sub InitScan()
        ' Disposes any earlier listener first, so that two listeners are never attached to the
        ' same handle.
        If Not dcdEvent Is Nothing Then
            dcdEvent.Dispose()
            dcdEvent = Nothing
        End If

        Dim dcdRequest As DecodeRequest = DecodeRequest.StartPendingRead Or DecodeRequest.PostRecurring
        dcdEvent = New DecodeEvent(hDcd, dcdRequest, Me)
        AddHandler dcdEvent.Scanned, AddressOf dcdEvent_Scanned
    End Sub

    ''' <summary>
    ''' Routes a scan by which control has focus: a location box gets the filtered text, the barcode
    ''' box gets the raw text, and any other focus plays the error sound.
    ''' </summary>
    Private Sub dcdEvent_Scanned(ByVal sender As Object, ByVal e As DecodeEventArgs)
        Dim codeId As CodeId = CodeId.None
        Dim ucData As String = String.Empty
        Dim strUbicacion As String

        Try
            ucData = hDcd.ReadString(e.RequestID, codeId)
        Catch ex As Exception
            MessageBox.Show("Error al leer la cadena de texto!")
            Return
        End Try

        If ucData <> Nothing Then
            If Me.cmpUbicacion.txtCompo_0.Focused Or _
                Me.cmpUbicacion.txtCompo_1.Focused Or _
                    Me.cmpUbicacion.txtCompo_2.Focused Or _
                        Me.cmpUbicacion.txtCompo_3.Focused Or _
                            Me.cmpUbicacion.txtCompo_4.Focused Then
                ' Only digits, the dot and uppercase letters are kept: a scan of "a1-02.b" becomes
                ' "A1-02.B" after ToUpper and then "A102.B" once the hyphen is dropped.
                Dim strCadena As String = "0123456789.ABCDEFGHIJKLMNOPQRSTUVWXYZ"
                Dim chrCaracter As String
                Dim intLen As Integer
                Dim intIndice As Integer

                intLen = (ucData.ToString.ToUpper.Length)
                For intIndice = 1 To intLen
                    chrCaracter = Mid(ucData.ToString.ToUpper.Trim, intIndice, 1)
                    If InStr(strCadena, chrCaracter) <> 0 Then
                        ' strUbicacion starts as Nothing, which VB concatenation treats as an
                        ' empty string.
                        strUbicacion = strUbicacion & chrCaracter
                    End If
                Next
                ValidarUbicacion(strUbicacion)
            ElseIf Me.txtCodBarraArticulo.Focused Then
                Me.txtCodBarraArticulo.Text = ucData.ToString.Trim
                CompararCodigoArticulo()
            Else
                Call SonidoLecturaError()
            End If
        End If
    End Sub

    Private Sub frmCargarPrefactura_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        clsEAN128 = Nothing
        aLineas = Nothing
        linea = Nothing
        Call CloseDatabase()
    End Sub

    Private Sub frmCargarPrefactura_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' When the scanner failed on Load, dcdEvent is Nothing and the resulting exception is
        ' swallowed, so the form can still close.
        Try
            If Me.dcdEvent.IsListening Then
                dcdEvent.StopScanListener()
            End If
            dcdEvent.Dispose()
            dcdEvent = Nothing
        Catch ex As Exception
        End Try
    End Sub

    Private Sub frmCargarPrefactura_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
        ' Key code 119 is F8.
        If e.KeyCode = 119 Then
            MsgBox("Scan init")
        End If
    End Sub
#End Region

#Region "PROPIAS DE LA CLASE"
    ''' <summary>
    ''' Fields for a line that is already prepared are filled with the saved values and locked; the
    ''' location boxes stay enabled only for an unprepared line that has a location.
    ''' </summary>
    Private Sub MostrarDatosLinea()
        Me.PosicionarIndex()

        linea = aLineas(Me.index)

        Me.InicializarComponenteUbicacion()

        Me.lblDescArticulo.Text = linea.NombreArticulo
        Me.lblUbicacionLeida.Text = linea.Ubicacion
        Me.lblCantidadLeida.Text = linea.Unidades.ToString
        Me.lblRefLeida.Text = linea.Referencia

        ' The component is enabled first so that setUbicacion can fill its boxes, which it skips
        ' while they are disabled; the line below sets the final state.
        Me.cmpUbicacion.Enabled = True
        If linea.Preparado Then
            Me.setUbicacion(linea.Ubicacion.Trim)
            Me.txtCodBarraArticulo.Text = linea.CodigoBarra
            Me.txtUnidades.Text = linea.UnidadesServidas
        End If

        Me.cmpUbicacion.Enabled = (Not linea.Preparado And Not linea.Ubicacion.Trim.Equals(""))
        Me.txtCodBarraArticulo.Enabled = Not linea.Preparado
        Me.txtUnidades.Enabled = Not linea.Preparado
    End Sub

    Private Sub PosicionarIndex()
        If Me.index = 0 Or Me.index < Me.aLineas.Count Then
            Exit Sub
        End If
        Dim intI As Integer
        For intI = 0 To Me.aLineas.Count - 1
            If Me.aLineas(intI).Preparado = False Then
                Me.index = intI
                Exit For
            End If
        Next
    End Sub

    Private Sub CompararUbicacion()
        ' An exact text match is required, including the dots between parts.
        If Me.linea.Ubicacion = Me.cmpUbicacion.Text Then
            Me.lblError.Text = String.Empty
            Me.cmpUbicacion.Focus()
        Else
            Me.lblError.Text = "LA UBICACIÓN NO COINCIDE"
            Me.lblError.ForeColor = Color.OrangeRed
        End If
    End Sub

    ''' <summary>
    ''' An empty box is ignored. A match with the line's own barcode moves straight on to units; any
    ''' other code is accepted only if Articulos_CBarras pairs it with the line's article.
    ''' </summary>
    Private Sub CompararCodigoArticulo()
        Dim con As SQLiteCommand = Nothing
        Dim dtr As SQLiteDataReader = Nothing

        If Me.txtCodBarraArticulo.Text = String.Empty Then
        Else
            If Me.txtCodBarraArticulo.Text.Trim = linea.CodigoBarra.Trim Then
                Me.lblError.Text = String.Empty
                Me.txtUnidades.Focus()
            Else
                Try
                    ' COUNT always returns a single row, so the loop body runs once, and zero
                    ' means the barcode is not linked to this article.
                    Dim sSQL As String = "SELECT COUNT(Cod_Barras) AS Cantidad FROM Articulos_CBarras acb " & _
                        "WHERE acb.Cod_Barras = @CodBarras" & _
                        " AND acb.Cod_Articulo = @CodArticulo"

                    con = New SQLiteCommand(sSQL, conAlrivanM)
                    con.Parameters.AddWithValue("@CodBarras", Me.txtCodBarraArticulo.Text)
                    con.Parameters.AddWithValue("@CodArticulo", linea.CodigoArticulo)
                    dtr = con.ExecuteReader

                    If dtr.HasRows Then
                        Do While dtr.Read()
                            'Comprobamos el código de barras
                            If Convert.ToInt32(dtr("Cantidad").ToString) = 0 Then
                                Me.lblError.Text = "CÓDIGO DE BARRA INCORRECTO"
                                Me.lblError.ForeColor = Color.Red
                                Me.txtCodBarraArticulo.Text = String.Empty
                                Me.txtCodBarraArticulo.Focus()
                            Else
                                Me.txtUnidades.Focus()
                            End If
                        Loop
                    End If
                Catch ex As SQLiteException
                    MsgBox(ex.Message, MsgBoxStyle.Critical, "CompararCodigoArticulo")
                Finally
                    ' The reader is closed and disposed here, on success and on failure alike.
                    If dtr IsNot Nothing AndAlso Not dtr.IsClosed Then
                        dtr.Close()
                    End If
                    If dtr IsNot Nothing Then dtr.Dispose()
                End Try
            End If
        End If
    End Sub

    ''' <summary>
    ''' Units above the ordered amount are rejected, fewer units need confirmation, and an exact
    ''' match saves at once: with 10 ordered, 12 is cleared, 7 asks first, and 10 is saved.
    ''' </summary>
    Private Sub CompararUnidades()
        If CInt(Me.txtUnidades.Text) > linea.Unidades Then
            Me.txtUnidades.Text = String.Empty
            Me.txtUnidades.Focus()
            Me.lblError.Text = "CANTIDAD LÍMITE EXCEDIDA"
            Me.lblError.ForeColor = Color.OrangeRed
        Else
            ' A new Linea carries only what the save needs: keys, served units and the five
            ' location parts as typed.
            Dim l As New Prefactura.Linea
            l.Codigo = linea.Codigo
            l.NumLinea = linea.NumLinea
            l.CodigoArticulo = linea.CodigoArticulo
            l.UnidadesServidas = CInt(Me.txtUnidades.Text)

            l.Ubic1 = Me.cmpUbicacion.Componente(0).Trim
            l.Ubic2 = Me.cmpUbicacion.Componente(1).Trim
            l.Ubic3 = Me.cmpUbicacion.Componente(2).Trim
            l.Ubic4 = Me.cmpUbicacion.Componente(3).Trim
            l.Ubic5 = Me.cmpUbicacion.Componente(4).Trim

            If CInt(Me.txtUnidades.Text) < linea.Unidades Then
                Dim returnValue As DialogResult
                returnValue = MessageBox.Show("La cantidad unidades es inferior a la cantidad pedida." & _
                                vbCrLf & "¿DESEA GUARDAR?", _
                                "Confirmar", MessageBoxButtons.YesNo, _
                                MessageBoxIcon.Question, MessageBoxDefaultButton.Button1)

                If returnValue = DialogResult.Yes Then
                    Me.Guardar(l)
                ElseIf returnValue = DialogResult.No Then
                    Me.txtUnidades.Focus()
                End If
            Else
                Me.Guardar(l)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Navigation passes True so the success message is not shown; the error colour is set to green
    ''' either way.
    ''' </summary>
    Private Sub LimpiarFormulario(Optional ByVal btnPressed As Boolean = False)
        Me.lblUbicacionLeida.Text = String.Empty
        Me.lblDescArticulo.Text = String.Empty
        Me.lblCantidadLeida.Text = String.Empty
        Me.cmpUbicacion.Limpiar()
        Me.cmpUbicacion.Focus()
        Me.txtCodBarraArticulo.Text = String.Empty
        Me.txtUnidades.Text = String.Empty
        If Not btnPressed Then
            Me.lblError.Text = "LÍNEA GUARDADA CORRECTAMENTE"
        End If
        Me.lblError.ForeColor = Color.DarkGreen
    End Sub

    Private Sub cmdSalir_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cmdSalir.KeyPress
        If e.KeyChar = Chr(Keys.Enter) Then
            Me.cmdSalir_Click(sender, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' On success, the in-memory line is marked prepared and index moves forward. If that takes
    ''' index past the last line, PosicionarIndex, called from MostrarDatosLinea, wraps back to the
    ''' first unprepared line.
    ''' </summary>
    Private Sub Guardar(ByVal l As Prefactura.Linea)
        Dim blnResult As Boolean
        blnResult = Me.aLineas.GuardarCaptura(strNSerial, l)

        If blnResult Then
            Me.aLineas(index).UnidadesServidas = l.UnidadesServidas
            Me.aLineas(index).Preparado = True
            Me.lblError.Text = String.Empty
            Me.index += 1
            Me.intLineasPreparadas += 1
            Me.lblOk.Text = "OK: " & Me.intLineasPreparadas
            Me.lblNo.Text = "NO: " & (Me.aLineas.Count - Me.intLineasPreparadas)

            ' The form closes once the count of lines saved here equals the line count.
            If Me.aLineas.Count > Me.intLineasPreparadas Then
                Me.LimpiarFormulario()
                Me.MostrarDatosLinea()
            Else
                Dim res As DialogResult
                res = MessageBox.Show("No quedan líneas por procesar.", _
                    "Prefacturas", MessageBoxButtons.OK, _
                    MessageBoxIcon.None, MessageBoxDefaultButton.Button1)

                Me.Close()
                Return
            End If

            Me.cmdAnterior.Enabled = index > 0
            Me.cmdSiguiente.Enabled = index < Me.aLineas.Count - 1
        Else
            Me.lblError.Text = "ERROR!!! DATOS NO GUARDADOS"
            Me.lblError.ForeColor = Color.Red
            Me.lblError.Refresh()
        End If
    End Sub

    ''' <summary>
    ''' Lets through Backspace and digits only, and on Enter checks the barcode against the line.
    ''' </summary>
    Private Sub txtCodBarraArticulo_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtCodBarraArticulo.KeyPress
        Select Case e.KeyChar
            Case Chr(Keys.Back)               'BACKSPACE
            Case Chr(Keys.Enter)              'ENTER
                e.Handled = True
                Me.lblError.Text = String.Empty
                Me.lblError.ForeColor = Color.Red
                Me.CompararCodigoArticulo()
            Case Else
                If Not IsNumeric(e.KeyChar) Then
                    e.Handled = True
                End If
        End Select
    End Sub

    Private Sub txtCodBarraArticulo_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtCodBarraArticulo.KeyDown
        ' Key codes 27, 112 and 113 are Escape, F1 and F2.
        If e.KeyCode = 27 Then  'ESC
            Me.cmpUbicacion.Focus()
            Exit Sub
        ElseIf e.KeyCode = 112 Then ' F1
            If Me.index > 0 And Me.cmdAnterior.Enabled Then
                Me.cmdAnterior_Click(sender, e)
            End If
        ElseIf e.KeyCode = 113 Then  'F2
            If Me.index < (Me.aLineas.Count - 1) And Me.cmdSiguiente.Enabled Then
                Me.cmdSiguiente_Click(sender, e)
            End If
        End If
    End Sub

    Private Sub txtCodBarraArticulo_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCodBarraArticulo.LostFocus
        Me.txtCodBarraArticulo.BackColor = Color.White
    End Sub

    Private Sub txtCodBarraArticulo_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCodBarraArticulo.GotFocus
        Me.txtCodBarraArticulo.BackColor = Color.Yellow
    End Sub

    Private Sub cmpUbicacion_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cmpUbicacion.KeyDown
        ' Escape on the location component closes the whole form, whereas in the other fields it
        ' moves focus back one step.
        If e.KeyCode = 27 Then              'ESC
            Me.Close()
        ElseIf e.KeyCode = 112 Then         'F1
            If Me.index > 0 And Me.cmdAnterior.Enabled Then
                Me.cmdAnterior_Click(sender, e)
            End If
        ElseIf e.KeyCode = 113 Then         'F2
            If Me.index < (Me.aLineas.Count - 1) And Me.cmdSiguiente.Enabled Then
                Me.cmdSiguiente_Click(sender, e)
            End If
        End If
    End Sub

    Private Sub txtUnidades_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtUnidades.GotFocus
        Me.txtUnidades.BackColor = Color.Yellow
    End Sub

    Private Sub txtUnidades_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtUnidades.LostFocus
        Me.txtUnidades.BackColor = Color.White
    End Sub

    Private Sub txtUnidades_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtUnidades.KeyDown
        If e.KeyCode = 27 Then              'ESC
            Me.txtCodBarraArticulo.Focus()
            Exit Sub
        ElseIf e.KeyCode = 112 Then         'F1
            If Me.index > 0 And Me.cmdAnterior.Enabled Then
                Me.cmdAnterior_Click(sender, e)
            End If
        ElseIf e.KeyCode = 113 Then         'F2
            If Me.index < (Me.aLineas.Count - 1) And Me.cmdSiguiente.Enabled Then
                Me.cmdSiguiente_Click(sender, e)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Enter enforces the order location, barcode, units: an empty first location box (when the
    ''' line has one) resets the location boxes, an empty barcode sends focus there, and only when
    ''' all three are filled are the units checked.
    ''' </summary>
    Private Sub txtUnidades_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtUnidades.KeyPress
        Select Case e.KeyChar
            Case Chr(Keys.Back)               'BACKSPACE
            Case Chr(Keys.Enter)              'ENTER
                e.Handled = True
                If Me.cmpUbicacion.txtCompo_0.Text = String.Empty And Not linea.Ubicacion.Trim.Equals("") Then
                    Me.InicializarComponenteUbicacion()
                ElseIf Me.txtCodBarraArticulo.Text = String.Empty Then
                    Me.txtCodBarraArticulo.Focus()
                    Exit Sub
                ElseIf Me.txtUnidades.Text = String.Empty Then
                    Me.txtUnidades.Focus()
                    Exit Sub
                Else
                    Me.CompararUnidades()
                End If
            Case Else
                If Not IsNumeric(e.KeyChar) Then
                    e.Handled = True
                End If
        End Select
    End Sub

    ''' <summary>
    ''' The check itself is done by linea.ValidarUbicacion; this method fills the boxes, gives sound
    ''' feedback and sets focus to match the outcome.
    ''' </summary>
    Private Function ValidarUbicacion(ByVal pUbicacion As String) As Boolean
        Dim blnResult As Boolean
        blnResult = linea.ValidarUbicacion(pUbicacion)

        If blnResult Then
            Me.lblError.Text = String.Empty
            Me.setUbicacion(pUbicacion)
            Me.cmpUbicacion.Text = pUbicacion
            Call SonidoLecturaOK()
            Me.txtCodBarraArticulo.Focus()
        Else
            Me.lblError.Text = "UBICACIÓN NO VÁLIDA"
            Me.lblError.ForeColor = Color.Red
            Me.InicializarComponenteUbicacion()
            Call SonidoLecturaError()
        End If
    End Function

    Private Sub cmdSalir_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdSalir.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' The number of dot-separated parts in the expected location sets how many boxes are titled:
    ''' "A.01.03" gives three Titulo calls, for 0 to 2. A line with no location disables the
    ''' component, so its location step is skipped.
    ''' </summary>
    Private Sub InicializarComponenteUbicacion()
        Dim pos() As String
        Dim lng As Integer

        If Me.linea.Ubicacion.Trim = String.Empty Then
            Me.cmpUbicacion.Enabled = False
        Else
            pos = Split(Me.linea.Ubicacion.Trim, ".")
            Me.cmpUbicacion.Limpiar()
            For lng = 0 To pos.Length - 1
                Me.cmpUbicacion.Titulo(lng, lng)
            Next
            If pos.Length > 0 Then
                Me.cmpUbicacion.txtCompo_0.Focus()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Once focus leaves the last box, the typed parts are joined with dots, using as many parts as
    ''' the expected location has: boxes holding A, 01 and 03 for "A.01.03" give "A.01.03", which is
    ''' then validated.
    ''' </summary>
    Private Sub cmpUbicacion_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmpUbicacion.LostFocus
        If Me.cmpUbicacion.Text.Trim.Equals("") Then Exit Sub
        If Me.cmpUbicacion.UltimoControl Then
            Dim pos() As String
            Dim lng As Integer
            pos = Split(Me.linea.Ubicacion.Trim, ".")
            Dim strcadena As String = ""
            For lng = 0 To pos.Length - 1
                strcadena &= Me.cmpUbicacion.Componente(lng) & IIf(lng = pos.Length - 1, "", ".")
            Next
            Me.cmpUbicacion.Text = strcadena.Trim
            Me.ValidarUbicacion(Me.cmpUbicacion.Text.ToString)
        End If
    End Sub

    ''' <summary>
    ''' Fills at most five boxes, one per dot-separated part, and leaves alone any box that is
    ''' disabled; any part after the fifth is ignored.
    ''' </summary>
    Private Sub setUbicacion(ByVal strData As String)
        Dim strPos() As String

        strPos = Split(strData, ".")

        If Me.cmpUbicacion.txtCompo_0.Enabled And strPos.Length >= 1 Then
            Me.cmpUbicacion.txtCompo_0.Text = strPos(0)
        End If

        If Me.cmpUbicacion.txtCompo_1.Enabled And strPos.Length >= 2 Then
            Me.cmpUbicacion.txtCompo_1.Text = strPos(1)
        End If

        If Me.cmpUbicacion.txtCompo_2.Enabled And strPos.Length >= 3 Then
            Me.cmpUbicacion.txtCompo_2.Text = strPos(2)
        End If

        If Me.cmpUbicacion.txtCompo_3.Enabled And strPos.Length >= 4 Then
            Me.cmpUbicacion.txtCompo_3.Text = strPos(3)
        End If

        If Me.cmpUbicacion.txtCompo_4.Enabled And strPos.Length >= 5 Then
            Me.cmpUbicacion.txtCompo_4.Text = strPos(4)
        End If

    End Sub

    Private Sub cmdSalir_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cmdSalir.KeyDown
        If e.KeyCode = 27 Then
            Me.cmdSalir_Click(sender, e)
        End If
    End Sub

    Private Sub cmdSiguiente_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdSiguiente.Click
        ' Returns at once unless the sender is a Button or a Form; the button passes itself and
        ' the form-level shortcut handler passes the form.
        If Not TypeOf sender Is Button And Not TypeOf sender Is Form Then Exit Sub

        Me.lblError.Text = String.Empty
        ' The Next button is disabled on the last line, so in normal use index stays in range;
        ' otherwise PosicionarIndex corrects it.
        Me.index += 1

        Me.LimpiarFormulario(True)
        Me.MostrarDatosLinea()

        Me.cmdAnterior.Enabled = Me.index > 0
        Me.cmdSiguiente.Enabled = Me.index < (Me.aLineas.Count - 1)

        Me.cmpUbicacion.Focus()
    End Sub

    Private Sub cmdAnterior_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAnterior.Click
        If Not TypeOf sender Is Button And Not TypeOf sender Is Form Then Exit Sub

        Me.lblError.Text = String.Empty
        ' When index reaches 0, PosicionarIndex exits early and the first line is shown as is.
        Me.index -= 1

        Me.LimpiarFormulario(True)
        Me.MostrarDatosLinea()

        Me.cmdAnterior.Enabled = Me.index > 0
        Me.cmdSiguiente.Enabled = Me.index < (Me.aLineas.Count - 1)

        Me.cmpUbicacion.Focus()
    End Sub
#End Region

#Region "Atajos de teclado"
    'Se implementan manualmente todos los atajos del formulario
    '***********************************************************
    Private Sub frmCargarPrefactura_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        ' F1 and F2 act only while the matching button is enabled, which keeps index within the
        ' list.
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        ElseIf e.KeyCode = Keys.F1 And Me.cmdAnterior.Enabled Then
            Me.cmdAnterior_Click(sender, Nothing)
        ElseIf e.KeyCode = Keys.F2 And Me.cmdSiguiente.Enabled Then
            Me.cmdSiguiente_Click(sender, Nothing)
        ElseIf e.KeyCode = Keys.F7 Then  'Imprimir ubicación
            Me.Imprimir_Ubicacion()
        End If
    End Sub

    ''' <summary>
    ''' Prints the location shown on screen, split on dots into up to five parts, with missing parts
    ''' left blank: "A.01.03" prints A, 01, 03 and two empty parts.
    ''' </summary>
    Private Sub Imprimir_Ubicacion()
        Dim oPrint As clsImpresoraZebra
        Dim intIndice As Integer
        Dim arrUbic() As String = {"", "", "", "", ""}
        Dim arrSplit() As String

        arrSplit = Split(Me.lblUbicacionLeida.Text, ".")
        For intIndice = 0 To UBound(arrSplit)
            arrUbic(intIndice) = arrSplit(intIndice)
        Next
        ' Any printer error is shown to the user and does not close the form.
        Try
            oPrint = New clsImpresoraZebra
            oPrint.ImprimirUbic_CodBarras(arrUbic(0).Trim, arrUbic(1).Trim, arrUbic(2).Trim, arrUbic(3).Trim, arrUbic(4).Trim)
            oPrint = Nothing
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
        End Try
    End Sub
#End Region

End Class
