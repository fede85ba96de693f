' Captures billing lines for a client into the local SQLite table Cap_Facturacion, with each
' article typed or read by the laser scanner. The operator confirms a client with Enter, may give
' an order barcode, then enters an article code: CompArticulo loads the article and shows what has
' already been captured for that client and article, and Enter in the units box inserts one row.
' The flag bolClienteExiste gates the flow, because every later entry box sends focus back to the
' client box until a client has been confirmed. After a line is saved, the client and order boxes
' stay locked until Escape in the article box unlocks them.
Imports velrara.datacapture
Imports velrara.device2005

Public Class frmFacturacion
    ''' <summary>
    ''' Set only by a successful client lookup, and cleared when the client text changes or the
    ''' client box gets focus, so any later edit to the client requires pressing Enter again.
    ''' </summary>
    Private bolClienteExiste As Boolean
    Private strNSerial As String
    ''' <summary>
    ''' Device serial read in Load and stored as the Terminal value of each inserted row.
    ''' </summary>
    Private reqID As Integer
    ''' <summary>
    ''' Keeps the last loaded article, so its UxCaja, TipoBalanza and UnidadesBalanza are still
    ''' available to CompArticulo after its Try block.
    ''' </summary>
    Private clsArt As New clsArticulo
    Private clsMed As New clsUMedida
    ''' <summary>
    ''' Last code passed to CompArticulo, compared with the next one to refuse an immediate repeat.
    ''' </summary>
    Private mstrCodBarraAnterior As String
    Private mblnEvitarCodBarrasContinuos As Boolean
    ''' <summary>
    ''' Gate for saving in txtUnidades_KeyPress: reset at the start of every lookup and set only
    ''' when the article is found.
    ''' </summary>
    Private mblnArticuloExiste As Boolean
    Private clsEAN128 As clsEAN128

#Region " Windows Form Designer generated code "


    ''' <summary>
    ''' Looks up the code in txtArtCodigo, shows name, measure and units per box, adds up what is
    ''' already captured for this client and article, then prepares the quantity boxes and focus for
    ''' the next entry.
    ''' </summary>
    Private Sub CompArticulo()
        Dim cmd As Data.SQLite.SQLiteCommand
        Dim dr As Data.SQLite.SQLiteDataReader
        Dim strSQL As String = Nothing
        Dim Preparar As Decimal = 0
        Dim Unidades As Decimal = 0
        Dim bolArticulo As Boolean
        'EVITAR CODIGOS CONTINUOS
        Try
            ' Reset before anything can fail, so a read refused as a repeat or any exception
            ' leaves the line unsaveable.
            mblnArticuloExiste = False
            ' When configured, the same code read twice in a row is refused as a double read. Clearing the memory
            ' lets the next identical entry through, so the operator can repeat it on purpose.
            If mblnEvitarCodBarrasContinuos AndAlso mstrCodBarraAnterior = txtArtCodigo.Text.Trim Then
                SonidoLecturaError()
                mstrCodBarraAnterior = ""
                MsgBox("Error de lectura. Por favor, repita la captura.", MsgBoxStyle.Critical, "LorvaLia.NET")
                txtArtCodigo.Text = ""
                txtArtCodigo.Focus()
                Exit Sub
            End If

            mstrCodBarraAnterior = txtArtCodigo.Text.Trim
            ''FIN CODIGOS CONTINUOS

            If clsArt.Cargar(txtArtCodigo.Text.Trim) Then
                lblArtNombre.Text = clsArt.Nombre
                txtAcum.Text = Nothing
                txtBultosAcum.Text = Nothing
                bolArticulo = True
                mblnArticuloExiste = True
                ' For example, a measure of 2.5 shows as "2.500", followed by the unit name when
                ' one is loaded.
                lblMedida.Text = Format(clsArt.Medida, "###0.000")
                If clsArt.UMedida > 0 Then
                    If clsMed.Cargar(clsArt.UMedida) Then
                        lblMedida.Text = lblMedida.Text & Space(1) & clsMed.Nombre
                    End If
                End If
                If clsArt.TipoBalanza > 0 Then
                    ' For scale articles the scanned code is replaced by the article's own code,
                    ' so the totals query below and the later insert use that code.
                    txtArtCodigo.Text = clsArt.Codigo.ToString
                End If
                ''VERIFICO SI EL ARTICULO ESTA DE BAJA
                If clsArt.Baja Then
                    lblArtNombre.Text = clsArt.Nombre & vbLf & "(NO AUTORIZADO)"
                    lblArtNombre.ForeColor = Color.Red
                    SonidoLecturaError()
                    txtArtCodigo.SelectAll()
                    txtArtCodigo.Focus()
                    Exit Sub
                Else
                    lblArtNombre.Text = clsArt.Nombre
                    lblArtNombre.ForeColor = Color.Navy
                    SonidoLecturaOK()
                End If
                ' lblUxC holds the units per box that txtUnidades_KeyPress reads back as the
                ' multiplier for boxes.
                lblUxC.Text = Format(clsArt.UxCaja, "")

            Else
                lblArtNombre.Text = "EL ARTÍCULO NO EXISTE"
                lblArtNombre.ForeColor = Color.Red
                bolArticulo = False
                SonidoLecturaError()
            End If

            'TOTAL ACUMULADO.
            strSQL = "SELECT Bultos, Unidades FROM Cap_Facturacion WHERE Cod_Cliente =" & Val(txtCliente.Text) & " AND Cod_Articulo = @Cod_Articulo"
            cmd = New Data.SQLite.SQLiteCommand(strSQL, conAlrivan)
            cmd.Parameters.AddWithValue("@Cod_Articulo", txtArtCodigo.Text.Trim)
            dr = cmd.ExecuteReader()

            While dr.Read()
                Preparar = Preparar + CDec(dr.Item("Bultos"))
                Unidades = Unidades + CDec(dr.Item("Unidades"))
            End While

            dr.Close()
            dr.Dispose()
            cmd.Dispose()

            ' The Unidades column already holds boxes times units per box plus loose units, so
            ' this shows the total units captured, not only the loose ones.
            txtAcum.Text = Unidades.ToString
            txtBultosAcum.Text = Preparar.ToString

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "LorvaLia.NET")

        End Try
        ' Runs after the Try block, even for an unknown article or after an exception, so the
        ' quantity boxes are always reset.
        txtBultos.Text = Nothing
        ''control de par de Unidad Balanza | Unidad Balanza o Caja
        If clsArt.TipoBalanza > 0 And clsArt.UnidadesBalanza > 0 Then
            txtUnidades.Text = clsArt.UnidadesBalanza.ToString
        Else
            txtUnidades.Text = Nothing
        End If

        ' Boxes are entered only for a found article that has a units-per-box value. Otherwise the
        ' box field is disabled and only units are taken.
        If clsArt.UxCaja > 0 And bolArticulo = True Then
            txtBultos.Enabled = True
            If clsArt.TipoBalanza > 0 And clsArt.UnidadesBalanza > 0 Then
                txtUnidades.Focus()
            Else
                txtBultos.Focus()
            End If

        Else
            txtBultos.Enabled = False
            txtUnidades.Focus()
        End If

    End Sub

    ''' <summary>
    ''' Enter looks up a non-empty code. Tab is turned into a "-" separator inside the code, with
    ''' the caret moved to the end.
    ''' </summary>
    Private Sub txtArtCodigo_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtArtCodigo.KeyPress
        ' Manage all special keys.
        Select Case e.KeyChar
            Case Chr(Keys.Enter)
                e.Handled = True
                If txtArtCodigo.Text <> Nothing Then
                    CompArticulo()
                End If
            Case Chr(Keys.Tab)
                e.Handled = True
                txtArtCodigo.Text = txtArtCodigo.Text & "-"
                txtArtCodigo.SelectionStart = txtArtCodigo.Text.Length
        End Select
    End Sub

    ''' <summary>
    ''' Units box: allows one decimal point, Tab flips the sign, Enter saves the line and any other
    ''' non-numeric character is dropped.
    ''' </summary>
    Private Sub txtUnidades_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtUnidades.KeyPress
        Dim bolErrorCodPedido As Boolean
        Dim cmd As Data.SQLite.SQLiteCommand = Nothing
        Dim strSQL As String = Nothing
        Dim dblTotalUnidades As Decimal
        Dim dr As Data.SQLite.SQLiteDataReader = Nothing
        Dim strNumPedido As String
        Dim lngCodPedido As Int32
        ' Manage all special keys.
        Select Case e.KeyChar
            Case "."c
                ' InStr returns the position of an existing point, and a nonzero position counts
                ' as True, so a second point is rejected.
                If InStr(txtUnidades.Text, ".") Then
                    e.Handled = True
                End If

            Case Chr(Keys.Back)
                Exit Sub

            ' Tab toggles a leading minus, so "5" becomes "-5" and "-5" becomes "5", allowing
            ' negative corrections.
            Case Chr(Keys.Tab)
                e.Handled = True
                'CONTROL DE PRECIO NEGATIVO
                If txtUnidades.Text.Trim.Length > 0 Then
                    If txtUnidades.Text.Trim.Substring(0, 1) = "-" Then
                        txtUnidades.Text = txtUnidades.Text.Substring(1)
                    Else
                        txtUnidades.Text = "-" & txtUnidades.Text
                    End If
                    txtUnidades.SelectionStart = txtUnidades.Text.Length
                End If

            Case Chr(Keys.Enter)
                e.Handled = True
                ' A line is saved only with a found article code and at least one quantity. A missing
                ' quantity becomes "0".
                If txtArtCodigo.Text <> Nothing And mblnArticuloExiste And _
                    (txtBultos.Text <> Nothing Or txtUnidades.Text <> Nothing) Then
                    Try

                        If txtBultos.Text = Nothing Then
                            txtBultos.Text = "0"
                        End If
                        If txtUnidades.Text = Nothing Then
                            txtUnidades.Text = "0"
                        End If
                        If lblUxC.Text.Trim = Nothing Then
                            lblUxC.Text = "0"
                        End If
                        ' "--" marks "no order", which leaves lngCodPedido at 0 in the inserted
                        ' row.
                        If txtCodPedido.Text = Nothing Then
                            txtCodPedido.Text = "--"
                        End If

                        lngCodPedido = 0
                        If txtCodPedido.Text <> "--" Then
                            strNumPedido = DevCodigoPedido(txtCodPedido.Text)
                            ' The order number must fit the Int32 passed to CInt, so results
                            ' longer than ten digits are refused before conversion.
                            If Len(strNumPedido) > 10 Then
                                MsgBox("Código de barras de Pedido incorrecto", MsgBoxStyle.Information, "LorvaLia.NET")
                                txtCodPedido.Text = ""
                                bolErrorCodPedido = True
                            Else
                                lngCodPedido = CInt(strNumPedido)
                            End If
                        End If
                        If bolErrorCodPedido = False Then
                            ' Total units = boxes × units per box + loose units, for example 3
                            ' boxes × 12 + 5 = 41. Val reads the units with a dot as the decimal
                            ' separator.
                            dblTotalUnidades = (CDec(txtBultos.Text) * CDec(lblUxC.Text)) + CDec(Val(txtUnidades.Text))
                            ' The total is concatenated with commas replaced by dots, so a culture
                            ' that formats 2,5 still produces the SQL number 2.5.
                            strSQL = "INSERT INTO Cap_Facturacion (Terminal, Cod_Cliente, Cod_Articulo, Bultos, Unidades, Cod_Pedido) VALUES (@Terminal, " & _
                                Val(txtCliente.Text) & ", @Cod_Articulo, " & _
                                CDec(txtBultos.Text.Trim) & ", " & Replace(dblTotalUnidades, ",", ".") & ", " & lngCodPedido & ")"
                            cmd = New Data.SQLite.SQLiteCommand(strSQL, conAlrivan)
                            ' Concatenating with "" turns a Nothing serial into a string, so the
                            ' parameter always has a text value.
                            cmd.Parameters.AddWithValue("@Terminal", strNSerial & "")
                            cmd.Parameters.AddWithValue("@Cod_Articulo", txtArtCodigo.Text.Trim)
                            cmd.ExecuteNonQuery()
                        End If

                    Catch exSQLLite As Data.SQLite.SQLiteException
                        MsgBox(exSQLLite.Message, MsgBoxStyle.Critical, "LorvaLia.NET")

                    Catch ex As Exception
                        MsgBox(ex.Message, MsgBoxStyle.Critical, "LorvaLia.NET")

                    Finally
                        ' cmd is created only when the order code was accepted and the quantities converted, hence the guard.
                        If cmd IsNot Nothing Then cmd.Dispose()
                    End Try

                    ' An exception does not set bolErrorCodPedido, so after a failed insert the
                    ' screen is cleared as if the line had been saved.
                    If bolErrorCodPedido = False Then
                        BorrarPantalla()
                        ' Client and order are locked so the following lines go to the same client
                        ' and order. Escape in the article box unlocks them.
                        txtCliente.Enabled = False
                        txtCodPedido.Enabled = False
                        txtArtCodigo.Focus()
                    Else
                        BorrarPantalla()
                        ' After a rejected order code the line is cleared and the operator goes
                        ' back to re-enter the order.
                        txtCodPedido.Focus()

                    End If

                End If

            Case Else
                ' Accepts only numeric values.
                If Not IsNumeric(e.KeyChar) Then
                    e.Handled = True
                End If
        End Select

    End Sub

    ''' <summary>
    ''' Boxes are whole numbers: a point is always rejected, Tab flips the sign as in the units box,
    ''' and Enter moves to units.
    ''' </summary>
    Private Sub txtBultos_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtBultos.KeyPress
        Dim cmd As Data.SQLite.SQLiteCommand = Nothing
        Dim dr As Data.SQLite.SQLiteDataReader = Nothing
        Dim strSQL As String = Nothing

        ' Manage all special keys.
        Select Case e.KeyChar
            Case "."c
                e.Handled = True

            Case Chr(Keys.Back)
                Exit Sub

            Case Chr(Keys.Tab)
                e.Handled = True
                'CONTROL DE PRECIO NEGATIVO
                If txtBultos.Text.Trim.Length > 0 Then
                    If txtBultos.Text.Trim.Substring(0, 1) = "-" Then
                        txtBultos.Text = txtBultos.Text.Substring(1)
                    Else
                        txtBultos.Text = "-" & txtBultos.Text
                    End If
                    txtBultos.SelectionStart = txtBultos.Text.Length
                End If

            Case Chr(Keys.Enter)
                e.Handled = True
                txtUnidades.Focus()

            Case Else
                ' Accepts only numeric values.
                If Not IsNumeric(e.KeyChar) Then
                    e.Handled = True
                End If
        End Select

    End Sub

    ''' <summary>
    ''' Removes the first character, leading zeros, surrounding spaces and the last character. For
    ''' example "2000001234567" becomes "000001234567", then "1234567", then "123456". The ByRef
    ''' argument is not modified.
    ''' </summary>
    Private Function DevCodigoPedido(ByRef cData As String) As String
        Dim strData As String

        strData = cData.Substring(1, cData.Length - 1)
        strData = strData.TrimStart("0"c)
        strData = strData.Trim
        '**THE LEFT FUNCTION IS USED TO SELECT THE DIFFERENT PART OF A STRING FROM LEFT
        strData = Microsoft.VisualBasic.Left(strData, Len(strData) - 1)

        Return strData

    End Function

    Private Sub frmFacturacion_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        ''CERRAR CLASES
        clsArt = Nothing
        clsMed = Nothing
        clsEAN128 = Nothing
        ''CERRAR CONEXIONES
        CloseDatabase()
    End Sub

    Private Sub frmFacturacion_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' The scanner is disposed here, before Closed runs, so no more read events reach the form
        ' while it shuts down.
        Laser.Dispose()
    End Sub

    Private Sub frmFacturacion_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '''CONECTAMOS CON LA BBDD
        OpenDatabase()
        txtCliente.Focus()
        ''evitar cod barras continuos?
        mblnEvitarCodBarrasContinuos = Config.Instance.EvitarCodBarrasContinuos
        ''OBTENER NUMERO DE SERIE DE LA MAQUINA
        Dim clsData As New clsVelrara
        strNSerial = clsData.DevNSerie
        clsData = Nothing
    End Sub

#End Region

    Private Sub cmdSalir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSalir.Click
        Me.Close()
    End Sub

    Private Sub txtCliente_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCliente.TextChanged
        ' Any edit to the client code invalidates the earlier lookup, so the other boxes bounce
        ' focus back until Enter confirms it again.
        bolClienteExiste = False
    End Sub

    Private Sub txtCliente_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtCliente.KeyPress
        Select Case e.KeyChar
            Case Chr(Keys.Back)

            Case Chr(Keys.Tab)
                e.Handled = True

            Case Chr(Keys.Enter)
                e.Handled = True
                Dim clsCli As clsCliente
                Try
                    clsCli = New clsCliente
                    ' Val ignores trailing non-digits and returns 0 for empty text, so CInt always
                    ' gets a number. Only SQLite errors are caught here.
                    If clsCli.Cargar(CInt(Val(txtCliente.Text))) = True Then
                        lblCliente.Text = clsCli.Nombre
                        bolClienteExiste = True
                        txtCodPedido.Focus()
                    Else
                        lblCliente.Text = "EL CLIENTE " & txtCliente.Text & " NO EXISTE"
                        txtCliente.SelectAll()
                        bolClienteExiste = False
                    End If

                Catch sqlexception As Data.SQLite.SQLiteException
                    MsgBox(sqlexception.Message, MsgBoxStyle.Critical, "LorvaLia.NET")
                    txtCliente.Focus()

                Finally
                    clsCli = Nothing

                End Try

            Case Else
                If Not IsNumeric(e.KeyChar) Then
                    e.Handled = True
                End If
        End Select

    End Sub

    Private Sub txtCliente_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCliente.GotFocus
        ' Assigning Nothing to a Boolean sets it to False, so returning to the client box always
        ' requires confirming the client again.
        bolClienteExiste = Nothing
        txtCliente.BackColor = Color.Yellow
    End Sub

    Private Sub txtArtCodigo_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtArtCodigo.GotFocus
        txtArtCodigo.BackColor = Color.Yellow
        ' The scanner is switched on before the client check. When focus is redirected, this box's
        ' LostFocus switches it off again.
        Laser.ScannerEnabled = True
        If bolClienteExiste = False Then
            txtCliente.Focus()
        End If
    End Sub

    Private Sub txtArtCodigo_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtArtCodigo.LostFocus
        txtArtCodigo.BackColor = Color.White
        Laser.ScannerEnabled = False
    End Sub

    Private Sub txtCliente_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCliente.LostFocus
        txtCliente.BackColor = Color.White
    End Sub

    ''' <summary>
    ''' Shared by the units and boxes boxes: highlights whichever one got focus and sends focus back
    ''' while no client is confirmed.
    ''' </summary>
    Private Sub txtUnidades_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtUnidades.GotFocus, txtBultos.GotFocus
        Dim objCaja As TextBox = CType(sender, TextBox)
        objCaja.BackColor = Color.Yellow
        If bolClienteExiste = False Then
            txtCliente.Focus()
        End If
    End Sub

    Private Sub txtUnidades_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtUnidades.LostFocus, txtBultos.LostFocus
        Dim objCaja As TextBox = CType(sender, TextBox)
        objCaja.BackColor = Color.White
    End Sub

    Private Sub txtCliente_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtCliente.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Escape in units or boxes abandons the current line only. Client and order stay locked and
    ''' focus returns to the article code.
    ''' </summary>
    Private Sub txtUnidades_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtUnidades.KeyDown, txtBultos.KeyDown
        If e.KeyCode = Keys.Escape Then
            BorrarPantalla()
            txtArtCodigo.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Clears only the article line. Client, order and the client name label are left as they are.
    ''' </summary>
    Private Sub BorrarPantalla()
        txtArtCodigo.Text = Nothing
        lblArtNombre.Text = Nothing
        txtBultos.Text = Nothing
        txtUnidades.Text = Nothing
        txtAcum.Text = Nothing
        txtBultosAcum.Text = Nothing
        lblMedida.Text = Nothing
        lblUxC.Text = Nothing
    End Sub

    ''' <summary>
    ''' Escape here ends work on the current client: it unlocks client and order, clears the order
    ''' and goes to the client box, whose GotFocus invalidates the client.
    ''' </summary>
    Private Sub txtArtCodigo_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtArtCodigo.KeyDown
        If e.KeyCode = Keys.Escape Then
            txtCliente.Enabled = True
            txtCodPedido.Enabled = True
            txtCodPedido.Text = ""
            txtCliente.Focus()
        End If
    End Sub

    ''' <summary>
    ''' This box is never typed into. Focus goes on to the client box while it is enabled, otherwise
    ''' to the article code.
    ''' </summary>
    Private Sub txtCaption_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCaption.GotFocus
        If txtCliente.Enabled = True Then
            txtCliente.Focus()
        Else
            txtArtCodigo.Focus()
        End If
    End Sub

    ''' <summary>
    ''' The running totals are display-only, so focus goes back to the article code.
    ''' </summary>
    Private Sub txtAcum_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtAcum.GotFocus, txtBultosAcum.GotFocus
        txtArtCodigo.Focus()
    End Sub

    ''' <summary>
    ''' Scanner read handler. A failure reading the barcode text is ignored, and the code goes to
    ''' the order box or the article box depending on focus.
    ''' </summary>
    Private Sub Lectura(ByVal sender As velrara.datacapture.ScannerEngine) Handles Laser.GoodReadEvent
        Dim strLectura As String
        Try
            strLectura = String.Empty

            strLectura = sender.BarcodeDataAsText

        Catch ex As Exception
            Exit Sub

        End Try
        If strLectura <> Nothing Then
            If txtCodPedido.Focused Then
                txtCodPedido.Text = strLectura.Trim
                ' Moving focus away from the order box runs txtCodPedido_Validating, which can
                ' refuse the scanned order and keep focus there.
                txtArtCodigo.Focus()
            Else
                ' Reads longer than 14 characters are handled as EAN-128 and only their article
                ' part is used. If no article part is found, the article box keeps whatever it
                ' held.
                If Len(strLectura) > 14 Then ''CONTROL DE EAN128 
                    clsEAN128 = New clsEAN128
                    clsEAN128.EAN128 = strLectura
                    clsEAN128.devDatosEAN128()
                    If clsEAN128.EANArticulo.Length > 0 Then
                        txtArtCodigo.Text = clsEAN128.EANArticulo
                    End If
                Else
                    txtArtCodigo.Text = strLectura
                End If

                If txtArtCodigo.Text.Length > 0 Then
                    CompArticulo()
                End If
            End If
        End If
    End Sub

    Private Sub cmdSalir_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cmdSalir.KeyPress
        ' Enter on the exit button closes the form just as a click does.
        If e.KeyChar = Chr(Keys.Return) Then
            Call cmdSalir_Click(sender, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Accepts an empty order code, or a 13-character one whose first 12 characters and 13th digit
    ''' pass clsEAN.Dev_Check. Any other length is refused, the box is cleared and focus is kept
    ''' there.
    ''' </summary>
    Private Function ValidarCodigoPedido() As Boolean
        If Len(txtCodPedido.Text) = 0 Then
            Return True
        ElseIf Len(txtCodPedido.Text) = 13 Then
            If clsEAN.Dev_Check(txtCodPedido.Text.Substring(0, 12), CInt(txtCodPedido.Text.Substring(12, 1))) = True Then
                Return True
            Else
                MessageBox.Show("Código de barras de pedido incorrecto", "¡ Atención !")
                txtCodPedido.Text = String.Empty
                txtCodPedido.Focus()
                Return False
            End If
        Else
            MessageBox.Show("Código de barra de pedido incorrecto", "¡ Atención !")
            txtCodPedido.Text = String.Empty
            txtCodPedido.Focus()
            Return False
        End If
    End Function

    ''' <summary>
    ''' The order code takes digits only. Enter moves to the article code, which triggers validation
    ''' of the order.
    ''' </summary>
    Private Sub txtCodPedido_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtCodPedido.KeyPress
        Select Case e.KeyChar
            Case Chr(Keys.Back)

            Case Chr(Keys.Tab)
                e.Handled = True

            Case Chr(Keys.Enter)
                e.Handled = True
                txtArtCodigo.Focus()

            Case Else
                If Not IsNumeric(e.KeyChar) Then
                    e.Handled = True
                End If
        End Select
    End Sub

    Private Sub txtCodPedido_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCodPedido.LostFocus
        txtCodPedido.BackColor = Color.White
        ' The scanner is off outside the order and article boxes, so reads are only accepted where
        ' they have a destination.
        Laser.ScannerEnabled = False
    End Sub

    Private Sub txtCodPedido_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtCodPedido.Validating
        ' Cancelling keeps focus in the order box until it is empty or holds a valid 13-digit
        ' code.
        e.Cancel = Not ValidarCodigoPedido()
    End Sub

    Private Sub txtCodPedido_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCodPedido.GotFocus
        txtCodPedido.BackColor = Color.Yellow
        ' As in the article box, the scanner is enabled first and the client check may then send
        ' focus away.
        Laser.ScannerEnabled = True
        If bolClienteExiste = False Then
            txtCliente.Focus()
        End If
    End Sub
End Class
