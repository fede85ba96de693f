' Captures billing lines on a handheld scanner form. The operator confirms a client, optionally
' scans a 13-digit order barcode, scans or types a storage location and an article, then enters
' packs and units. Each Enter on the units field inserts one row into Cap_Facturacion. Load opens
' the database and reads the inventory warehouse with its location component titles, and Closed
' closes the database again. Focus drives the flow: GotFocus handlers send the operator back to
' the client field until bolClienteExiste is True, and back to the location until bolUbicNoValida
' is False, while scanner reads arrive in Lectura and are routed by the focused field.
Imports System.Data.SQLite
Imports velrara.datacapture
Imports velrara.device2005
Imports System.Windows.Forms
Imports System.Object

Public Class frmFacturacionUbic
    ''' <summary>
    ''' Gate for every later field: it is cleared whenever the client text changes or gains focus,
    ''' and set True only after clsCliente.Cargar succeeds on Enter.
    ''' </summary>
    Dim bolClienteExiste As Boolean
    ''' <summary>
    ''' Device serial read at load and stored in the Terminal column of each inserted row; Nothing
    ''' is written as an empty string.
    ''' </summary>
    Dim strNSerial As String
    Dim reqID As Integer

    Dim clsArt As New clsArticulo
    Dim clsMed As New clsUMedida


    ''' <summary>
    ''' Last code accepted by CompArticulo, compared against the next one to catch an accidental
    ''' double read.
    ''' </summary>
    Dim mstrCodBarraAnterior As String
    Dim mblnEvitarCodBarrasContinuos As Boolean
    ''' <summary>
    ''' When True, the packs field stays disabled even for articles that have units per box.
    ''' </summary>
    Dim mblnEvitarUnidadesxCaja As Boolean
    ''' <summary>
    ''' Parser for long scans, recreated on each read longer than 16 characters.
    ''' </summary>
    Dim clsEAN128 As clsEAN128


    ''' <summary>
    ''' Warehouse code from the load query; it scopes the location lookup in ValidarUbic and is 0
    ''' when no warehouse is defined.
    ''' </summary>
    Dim intAlmacenInv As Integer
    ''' <summary>
    ''' Set by ValidarUbic; while True, the article, packs and units fields push focus back to the
    ''' first location component.
    ''' </summary>
    Dim bolUbicNoValida As Boolean


    ''' <summary>
    ''' Loads the article in txtArtCodigo, shows its name, measure and units per box, and plays the
    ''' OK or error sound. It then sums what this client already has for the article, and finally
    ''' prepares the packs and units fields and decides which of them gets focus.
    ''' </summary>
    Private Sub CompArticulo()

        Dim bolArtUxC As Boolean
        Dim cmdAcumulado As SQLiteCommand
        Dim rdrAcumulado As SQLiteDataReader
        Dim strSQL As String = Nothing
        Dim decAcumulado As Decimal = 0
        Dim decAcumBultos As Decimal = 0

        Try

            ' With the option on, the same code twice in a row is treated as a misread. Clearing
            ' mstrCodBarraAnterior means a third read of that code is accepted, e.g. A, A
            ' (rejected), A (accepted).
            If mblnEvitarCodBarrasContinuos = True And mstrCodBarraAnterior = txtArtCodigo.Text.Trim Then
                Call SonidoLecturaError()
                mstrCodBarraAnterior = ""
                MsgBox("Error de lectura. Por favor, repita la captura.", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "LorvaLia.NET")
                txtArtCodigo.Text = ""
                txtArtCodigo.Focus()
                Exit Sub
            Else
                mstrCodBarraAnterior = txtArtCodigo.Text.Trim
            End If


            If clsArt.Cargar(txtArtCodigo.Text.Trim) Then
                Me.lblArtNombre.Text = clsArt.Nombre
                txtAcum.Text = Nothing
                txtBultosAcum.Text = Nothing

                bolArtUxC = True

                ' Shows the measure as e.g. 1.500, followed by the unit name when the unit code
                ' loads.
                lblMedida.Text = Format(clsArt.Medida, "###0.000")
                If clsArt.UMedida > 0 Then
                    If clsMed.Cargar(clsArt.UMedida) Then
                        lblMedida.Text = lblMedida.Text & Space(1) & clsMed.Nombre
                    End If
                End If

                ' For scale articles the scanned text is replaced by the article's own code, so
                ' the totals query and the later insert use that code rather than the raw barcode.
                If clsArt.TipoBalanza > 0 Then
                    txtArtCodigo.Text = clsArt.Codigo.ToString
                End If

                ' Exit Sub leaves the whole method, so for a blocked article no totals are shown
                ' and the quantity fields are not prepared; focus stays on the selected code.
                If clsArt.Baja Then
                    Me.lblArtNombre.Text = clsArt.Nombre & vbLf & "(NO AUTORIZADO)"
                    Me.lblArtNombre.ForeColor = Drawing.Color.Red
                    Call SonidoLecturaError()
                    Me.txtArtCodigo.SelectAll()
                    Me.txtArtCodigo.Focus()
                    Exit Sub
                Else
                    Me.lblArtNombre.Text = clsArt.Nombre
                    Me.lblArtNombre.ForeColor = Drawing.Color.Navy

                    Call SonidoLecturaOK()

                    Me.lblUxC.Text = Format(clsArt.UxCaja, "")
                End If
            Else
                ' An unknown article still falls through to the totals query, which finds nothing
                ' and shows 0, and bolArtUxC being False keeps the packs field disabled.
                Me.lblArtNombre.Text = "EL ARTÍCULO NO EXISTE"
                Me.lblArtNombre.ForeColor = Drawing.Color.Red
                bolArtUxC = False

                Call SonidoLecturaError()
            End If

            ' Totals over every row already captured for this client and article, which may come
            ' from several scans; the client number goes in via Val and the code as a parameter.
            strSQL = "SELECT Bultos, Unidades FROM Cap_Facturacion" _
                    & " WHERE Cod_Cliente =" _
                    & Val(txtCliente.Text) _
                    & " AND Cod_Articulo = @CodArticulo"


            cmdAcumulado = New SQLiteCommand(strSQL, conAlrivan)
            cmdAcumulado.Parameters.AddWithValue("@CodArticulo", txtArtCodigo.Text.Trim)
            rdrAcumulado = cmdAcumulado.ExecuteReader()

            While rdrAcumulado.Read
                decAcumBultos = decAcumBultos + CDec(rdrAcumulado.Item("Bultos"))
                decAcumulado = decAcumulado + CDec(rdrAcumulado.Item("Unidades"))
            End While

            rdrAcumulado.Close()
            rdrAcumulado.Dispose()
            cmdAcumulado.Dispose()

            txtAcum.Text = decAcumulado.ToString
            txtBultosAcum.Text = decAcumBultos.ToString



        Catch excError As Exception
            MsgBox(excError.Message, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "LorvaLia.NET")
        End Try

        ' Scale articles with a fixed unit count get that count prefilled, so focus goes straight
        ' to units.
        txtBultos.Text = Nothing
        If clsArt.TipoBalanza > 0 And clsArt.UnidadesBalanza > 0 Then
            txtUnidades.Text = clsArt.UnidadesBalanza.ToString
        Else
            txtUnidades.Text = Nothing
        End If

        ' Packs can only be entered when the article has units per box; otherwise only loose units
        ' can be typed.
        If clsArt.UxCaja > 0 And bolArtUxC = True And mblnEvitarUnidadesxCaja = False Then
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
    ''' Packs accept digits only, with no decimal point. Tab toggles a leading minus so a negative
    ''' line can be entered (3 becomes -3, and -3 becomes 3), and Enter moves to units.
    ''' </summary>
    Private Sub txtBultos_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtBultos.KeyPress

        Dim Comando As SQLiteCommand = Nothing
        Dim rdrDatos As SQLiteDataReader = Nothing
        Dim strComando As String = Nothing

        Select Case e.KeyChar
            Case "."
                e.Handled = True
            Case vbBack
            Case vbTab

                e.Handled = True

                If txtBultos.Text.Trim.Length > 0 Then
                    If txtBultos.Text.Trim.Substring(0, 1) = "-" Then
                        txtBultos.Text = txtBultos.Text.Substring(1)
                    Else
                        txtBultos.Text = "-" & txtBultos.Text
                    End If
                    ' Puts the caret at the end so further digits are appended after the toggled
                    ' sign.
                    txtBultos.SelectionStart = txtBultos.Text.Length
                End If
            Case vbCr

                e.Handled = True
                Me.txtUnidades.Focus()

            Case Else
                If Not IsNumeric(e.KeyChar) Then
                    e.Handled = True
                End If

        End Select

    End Sub

    ''' <summary>
    ''' Releases the helper objects and closes the database opened in Load.
    ''' </summary>
    Private Sub frmFacturacion_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Closed
        clsArt = Nothing
        clsMed = Nothing
        clsEAN128 = Nothing

        CloseDatabase()
    End Sub

    ''' <summary>
    ''' Opens the database and reads the double-read option and the device serial. It then finds the
    ''' inventory warehouse of company 1 and sets up the location control from it.
    ''' </summary>
    Private Sub frmFacturacion_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        Dim clsVelrara As clsVelrara
        Dim cmdAlmacen As SQLiteCommand = Nothing
        Dim rdrAlmacen As SQLiteDataReader = Nothing

        OpenDatabase()

        txtCliente.Focus()

        mblnEvitarCodBarrasContinuos = Config.Instance.EvitarCodBarrasContinuos

        clsVelrara = New clsVelrara
        strNSerial = clsVelrara.DevNSerie
        clsVelrara = Nothing

        Try

            Dim strSQL As String
            ' Queries conAlrivanM, while captured lines are read from and written to conAlrivan.
            strSQL = "SELECT Almacenes.* FROM Almacenes INNER JOIN Empresas ON Empresas.Almacen_Inventario=Almacenes.Codigo " _
                    & " WHERE Empresas.Codigo = 1"

            cmdAlmacen = New SQLiteCommand(strSQL, conAlrivanM)
            rdrAlmacen = cmdAlmacen.ExecuteReader

            If rdrAlmacen.Read Then
                intAlmacenInv = rdrAlmacen.Item("Codigo")

                ' An empty first component title means the warehouse has no locations, so the
                ' location control is hidden and the focus flow skips it.
                If rdrAlmacen.Item("Ubic_Compo_1").ToString.Length = 0 Then
                    txtUbicacion.Visible = False
                Else
                    txtUbicacion.Titulo(0, rdrAlmacen.Item("Ubic_Compo_1").ToString)
                    txtUbicacion.Titulo(1, rdrAlmacen.Item("Ubic_Compo_2").ToString)
                    txtUbicacion.Titulo(2, rdrAlmacen.Item("Ubic_Compo_3").ToString)
                    txtUbicacion.Titulo(3, rdrAlmacen.Item("Ubic_Compo_4").ToString)
                    txtUbicacion.Titulo(4, rdrAlmacen.Item("Ubic_Compo_5").ToString)

                    rdrAlmacen.Close()

                    txtUbicacion.Visible = True
                End If
            Else
                ' Without a warehouse no location can be validated, so the form warns and closes.
                intAlmacenInv = 0
                MsgBox("No se ha definido el almacén para la entrada.", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, "LorvaLia.NET")
                rdrAlmacen.Close()
                rdrAlmacen.Dispose()
                cmdAlmacen.Dispose()
                txtUbicacion = Nothing
                Me.Close()
            End If

            rdrAlmacen.Close()
            rdrAlmacen.Dispose()
            cmdAlmacen.Dispose()


        Catch ex As Exception
            ' Any failure here only shows a generic message, and the form stays open.
            MessageBox.Show("Ha ocurrido un error al inicializar el formulario", "Escaner Error")
        End Try

    End Sub

    Private Sub cmdSalir_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdSalir.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Any edit invalidates the confirmed client until Enter loads it again.
    ''' </summary>
    Private Sub txtCliente_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCliente.TextChanged
        bolClienteExiste = False
    End Sub

    ''' <summary>
    ''' Accepts digits only. Enter loads the client by number (empty text gives 0) and, on success,
    ''' moves to the order field; on failure the text is selected for retyping.
    ''' </summary>
    Private Sub txtCliente_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtCliente.KeyPress
        Select Case e.KeyChar

            Case vbBack

            Case vbTab

                e.Handled = True

            Case vbCr

                Dim clsCliente As clsCliente

                e.Handled = True

                Try
                    clsCliente = New clsCliente

                    If clsCliente.Cargar(CInt(Val(Me.txtCliente.Text))) Then
                        lblCliente.Text = clsCliente.Nombre
                        bolClienteExiste = True
                        Me.txtCodPedido.Focus()
                    Else
                        Me.lblCliente.Text = "EL CLIENTE " & Me.txtCliente.Text & " NO EXISTE"
                        Me.txtCliente.SelectAll()
                        bolClienteExiste = False
                    End If

                Catch sqlError As SQLiteException
                    ' Only SQLite errors are caught here.
                    MsgBox(sqlError.Message, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "LorvaLia.NET")
                    txtCliente.Focus()
                Finally
                    clsCliente = Nothing
                End Try

            Case Else
                If Not IsNumeric(e.KeyChar) Then
                    e.Handled = True
                End If

        End Select
    End Sub

    Private Sub txtCliente_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCliente.GotFocus
        bolClienteExiste = False
        txtCliente.BackColor = Drawing.Color.Yellow
    End Sub

    Private Sub txtCliente_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCliente.LostFocus
        txtCliente.BackColor = Drawing.Color.White
    End Sub

    ''' <summary>
    ''' Escape in the client field closes the form.
    ''' </summary>
    Private Sub txtCliente_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtCliente.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Turns the scanner on for article reads, but first sends focus back to the location while it
    ''' is invalid, and to the client while none is confirmed.
    ''' </summary>
    Private Sub txtArtCodigo_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtArtCodigo.GotFocus

        If bolUbicNoValida Then
            txtUbicacion.txtCompo_0.Focus()
        Else

            txtArtCodigo.BackColor = Drawing.Color.Yellow

            Laser.ScannerEnabled = True

            If bolClienteExiste = False Then
                Me.txtCliente.Focus()
            End If

        End If
    End Sub

    Private Sub txtArtCodigo_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtArtCodigo.LostFocus
        txtArtCodigo.BackColor = Drawing.Color.White

        Laser.ScannerEnabled = False
    End Sub

    Private Sub txtArtCodigo_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtArtCodigo.KeyDown
        ' Escape returns to the location when it is in use. Otherwise it unlocks the client and
        ' order fields, clears the order and starts over at the client.
        If e.KeyCode = Keys.Escape Then
            If txtUbicacion.Visible Then
                txtUbicacion.txtCompo_0.Focus()
            Else
                Me.txtCliente.Enabled = True
                Me.txtCodPedido.Enabled = True
                txtCodPedido.Text = ""
                Me.txtCliente.Focus()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Enter looks up the article when text is present; Tab appends a hyphen for codes typed by
    ''' hand with a dash.
    ''' </summary>
    Private Sub txtArtCodigo_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtArtCodigo.KeyPress

        Select Case e.KeyChar
            Case vbCr

                e.Handled = True

                If Me.txtArtCodigo.Text <> Nothing Then
                    Call CompArticulo()
                End If

            Case vbTab
                e.Handled = True

                Me.txtArtCodigo.Text = Me.txtArtCodigo.Text & "-"
                Me.txtArtCodigo.SelectionStart = txtArtCodigo.Text.Length
        End Select
    End Sub

    ''' <summary>
    ''' Shared by packs and units: highlights the field unless the location or the client is not yet
    ''' valid, in which case focus is sent back there.
    ''' </summary>
    Private Sub txtUnidades_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles txtBultos.GotFocus, txtUnidades.GotFocus

        Dim ctrW As TextBox

        ctrW = sender

        If bolUbicNoValida Then
            txtUbicacion.txtCompo_0.Focus()
        Else

            ctrW.BackColor = Drawing.Color.Yellow

            If bolClienteExiste = False Then
                Me.txtCliente.Focus()
            End If

        End If
    End Sub

    Private Sub txtUnidades_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles txtBultos.LostFocus, txtUnidades.LostFocus
        Dim ctrW As TextBox
        ctrW = sender
        ctrW.BackColor = Drawing.Color.White
    End Sub

    ''' <summary>
    ''' Escape abandons the current line, clearing the screen before returning to the location or
    ''' the article.
    ''' </summary>
    Private Sub txtUnidades_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) _
    Handles txtBultos.KeyDown, txtUnidades.KeyDown
        If e.KeyCode = Keys.Escape Then
            BorrarPantalla()
            If txtUbicacion.Visible Then
                txtUbicacion.txtCompo_0.Focus()
            Else
                Me.txtArtCodigo.Focus()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Units allow one decimal point and the same Tab sign toggle as packs; Enter checks the line
    ''' and inserts it.
    ''' </summary>
    Private Sub txtUnidades_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) _
    Handles txtUnidades.KeyPress

        Dim Comando As SQLiteCommand = Nothing
        Dim decTotal As Decimal
        Dim rdrDatos As SQLiteDataReader = Nothing
        Dim strComando As String = Nothing
        Dim intCodPedido As Integer

        Select Case e.KeyChar
            Case "."
                ' InStr returns the position of the point, which is non-zero when one is already
                ' present, so a second point is dropped.
                If InStr(txtUnidades.Text, ".") Then
                    e.Handled = True
                End If
            Case vbBack
            Case vbTab

                e.Handled = True

                If txtUnidades.Text.Trim.Length > 0 Then
                    If txtUnidades.Text.Trim.Substring(0, 1) = "-" Then
                        txtUnidades.Text = txtUnidades.Text.Substring(1)
                    Else
                        txtUnidades.Text = "-" & txtUnidades.Text
                    End If
                    txtUnidades.SelectionStart = txtUnidades.Text.Length
                End If
            Case vbCr

                e.Handled = True

                ' Needs an article code and at least one quantity; otherwise Enter does nothing.
                If Me.txtArtCodigo.Text <> Nothing And (Me.txtBultos.Text <> Nothing Or Me.txtUnidades.Text <> Nothing) Then

                    ' As in frmFacturacion, an order number of more than 10 digits is refused.
                    If Len(txtCodPedido.Text) = 13 AndAlso Len(DevCodigoPedido(txtCodPedido.Text)) > 10 Then
                        MsgBox("Código de barras de Pedido incorrecto", MsgBoxStyle.Information, "LorvaLia.NET")
                        txtCodPedido.Text = ""
                        BorrarPantalla()
                        txtCodPedido.Focus()
                        Exit Sub
                    End If

                    Try

                        ' Empty fields become 0 so the CDec calls below do not fail on blank text.
                        If txtBultos.Text = Nothing Then
                            txtBultos.Text = "0"
                        End If

                        If txtUnidades.Text = Nothing Then
                            txtUnidades.Text = "0"
                        End If

                        If lblUxC.Text.Trim() = Nothing Then
                            lblUxC.Text = "0"
                        End If

                        ' No order is stored as 0. The '--' placeholder stays in the field, which
                        ' is disabled after the insert, so later lines in the session also store
                        ' 0.
                        If txtCodPedido.Text = Nothing Then
                            txtCodPedido.Text = "--"
                        End If

                        intCodPedido = 0
                        If Me.txtCodPedido.Text <> "--" Then
                            ' The digit string returned by DevCodigoPedido is converted implicitly
                            ' to Integer.
                            intCodPedido = DevCodigoPedido(txtCodPedido.Text)
                        End If


                        ' The units stored are the total: packs times units per box plus loose
                        ' units, e.g. 2 packs of 12 and 5 units give 29.
                        decTotal = CDec(Me.txtBultos.Text) * CDec(Me.lblUxC.Text) + CDec(Val(Me.txtUnidades.Text))

                        ' Bultos holds the packs as typed and Unidades holds the total. The total
                        ' is written as a literal, with any comma from the current culture's
                        ' decimal separator replaced by a dot, e.g. 29,5 becomes 29.5. Packs
                        ' cannot contain a point, so their literal needs no such change.
                        strComando = "INSERT INTO Cap_Facturacion" _
                        & " (Terminal, Cod_Cliente, Cod_Articulo, Bultos, Unidades, Cod_Pedido," _
                        & " Ubic1, Ubic2, Ubic3, Ubic4, Ubic5)" _
                        & " VALUES (@Terminal, " _
                        & Val(Me.txtCliente.Text) _
                        & ", @CodArticulo, " _
                        & CDec(Me.txtBultos.Text.Trim) _
                        & ", " _
                        & Replace(decTotal, ",", ".") _
                        & ", " _
                        & intCodPedido _
                        & ",@Ubic1,@Ubic2,@Ubic3,@Ubic4,@Ubic5)"

                        Comando = New SQLiteCommand(strComando, conAlrivan)
                        Comando.Parameters.AddWithValue("@Terminal", If(strNSerial, String.Empty))
                        Comando.Parameters.AddWithValue("@CodArticulo", Me.txtArtCodigo.Text.Trim)
                        ' The five location components are stored trimmed, even when the location
                        ' control is hidden.
                        Comando.Parameters.AddWithValue("@Ubic1", txtUbicacion.Componente(0).Trim)
                        Comando.Parameters.AddWithValue("@Ubic2", txtUbicacion.Componente(1).Trim)
                        Comando.Parameters.AddWithValue("@Ubic3", txtUbicacion.Componente(2).Trim)
                        Comando.Parameters.AddWithValue("@Ubic4", txtUbicacion.Componente(3).Trim)
                        Comando.Parameters.AddWithValue("@Ubic5", txtUbicacion.Componente(4).Trim)
                        Comando.ExecuteNonQuery()


                    Catch SqlError As SQLiteException
                        MsgBox(SqlError.Message, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "LorvaLia.NET")
                    Catch excError As Exception
                        MsgBox(excError.Message, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "LorvaLia.NET")
                    Finally
                        If Comando IsNot Nothing Then
                            Comando.Dispose()
                        End If
                    End Try

                    ' Runs whether or not the insert succeeded, so a failed line has to be typed
                    ' again.
                    BorrarPantalla()

                    ' Locking client and order keeps the following lines on the same client and
                    ' order until Escape in the article field unlocks them.
                    Me.txtCliente.Enabled = False
                    Me.txtCodPedido.Enabled = False

                    If txtUbicacion.Visible Then
                        txtUbicacion.txtCompo_0.Focus()
                    Else
                        Me.txtArtCodigo.Focus()
                    End If
                End If
            Case Else
                If Not IsNumeric(e.KeyChar) Then
                    e.Handled = True
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Clears the article line. Only enabled location components are emptied, so disabled ones keep
    ''' their values across lines.
    ''' </summary>
    Private Sub BorrarPantalla()
        Me.txtArtCodigo.Text = Nothing
        Me.lblArtNombre.Text = Nothing
        Me.txtBultos.Text = Nothing
        Me.txtUnidades.Text = Nothing
        Me.txtAcum.Text = Nothing
        Me.txtBultosAcum.Text = Nothing
        Me.lblMedida.Text = Nothing
        Me.lblUxC.Text = Nothing

        If txtUbicacion.txtCompo_0.Enabled Then
            txtUbicacion.txtCompo_0.Text = ""
        End If
        If txtUbicacion.txtCompo_1.Enabled Then
            txtUbicacion.txtCompo_1.Text = ""
        End If
        If txtUbicacion.txtCompo_2.Enabled Then
            txtUbicacion.txtCompo_2.Text = ""
        End If
        If txtUbicacion.txtCompo_3.Enabled Then
            txtUbicacion.txtCompo_3.Text = ""
        End If
        If txtUbicacion.txtCompo_4.Enabled Then
            txtUbicacion.txtCompo_4.Text = ""
        End If

    End Sub

    ''' <summary>
    ''' Focus entering the caption box is forwarded to the first field still in use.
    ''' </summary>
    Private Sub txtCaption_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCaption.GotFocus
        If Me.txtCliente.Enabled Then
            Me.txtCliente.Focus()
        ElseIf txtUbicacion.Visible Then
            txtUbicacion.txtCompo_0.Focus()
        Else
            Me.txtArtCodigo.Focus()
        End If
    End Sub

    ''' <summary>
    ''' The totals are for display only, so focus is passed back to the article field.
    ''' </summary>
    Private Sub txtAcum_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtBultosAcum.GotFocus, txtAcum.GotFocus
        Me.txtArtCodigo.Focus()
    End Sub

    ''' <summary>
    ''' Handles each good scanner read and routes it by the focused field: order code, article code,
    ''' or otherwise a location. The scanner is only switched on by the order, article and location
    ''' GotFocus handlers.
    ''' </summary>
    Private Sub Lectura(ByVal sender As ScannerEngine) Handles Laser.GoodReadEvent

        Dim strCBarras As String = String.Empty

        ' A read that cannot be turned into text is ignored.
        Try

            strCBarras = sender.BarcodeDataAsText

        Catch ex As Exception
            Exit Sub
        End Try


        If Not strCBarras = Nothing Then
            If txtCodPedido.Focused Then
                txtCodPedido.Text = strCBarras.Trim
                If txtUbicacion.Visible Then
                    txtUbicacion.txtCompo_0.Focus()
                Else
                    Me.txtArtCodigo.Focus()
                End If
            ElseIf txtArtCodigo.Focused Then
                ' Reads longer than 16 characters are parsed as EAN-128 and only the article part
                ' is used; if no article part is found, the field keeps its previous text.
                If Len(strCBarras) > 16 Then
                    clsEAN128 = New clsEAN128
                    clsEAN128.EAN128 = strCBarras
                    clsEAN128.devDatosEAN128()

                    If clsEAN128.EANArticulo.Length > 0 Then
                        txtArtCodigo.Text = clsEAN128.EANArticulo
                    End If
                Else
                    txtArtCodigo.Text = strCBarras
                End If


                If txtArtCodigo.Text.Length > 0 Then Call CompArticulo()
            Else
                setUbicBarras(strCBarras)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Enter on the exit button closes the form, the same as a click.
    ''' </summary>
    Private Sub cmdSalir_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cmdSalir.KeyPress
        If e.KeyChar = vbCr Then
            Call cmdSalir_Click(sender, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' The scanner is on while the order field has focus; without a confirmed client, focus returns
    ''' to the client.
    ''' </summary>
    Private Sub txtCodPedido_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCodPedido.GotFocus
        Me.txtCodPedido.BackColor = Drawing.Color.Yellow
        Laser.ScannerEnabled = True

        If bolClienteExiste = False Then
            Me.txtCliente.Focus()
        End If

    End Sub

    ''' <summary>
    ''' Accepts digits only; Enter skips ahead to the location or, if it is hidden, to the article.
    ''' </summary>
    Private Sub txtCodPedido_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtCodPedido.KeyPress
        Select Case e.KeyChar

            Case vbBack

            Case vbTab

                e.Handled = True

            Case vbCr

                e.Handled = True

                If txtUbicacion.Visible Then
                    txtUbicacion.txtCompo_0.Focus()
                Else
                    Me.txtArtCodigo.Focus()
                End If

            Case Else
                If Not IsNumeric(e.KeyChar) Then
                    e.Handled = True
                End If

        End Select

    End Sub

    Private Sub txtCodPedido_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCodPedido.LostFocus
        Me.txtCodPedido.BackColor = Drawing.Color.White
        Laser.ScannerEnabled = False
    End Sub

    ''' <summary>
    ''' Cancelling keeps focus in the order field until ValidarCodigoPedido passes.
    ''' </summary>
    Private Sub txtCodPedido_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtCodPedido.Validating
        e.Cancel = Not ValidarCodigoPedido()
    End Sub

    ''' <summary>
    ''' Accepts an empty order, or a 13-character code whose last digit passes clsEAN.Dev_Check
    ''' against the first 12; anything else is cleared with a warning.
    ''' </summary>
    Private Function ValidarCodigoPedido() As Boolean

        If Len(txtCodPedido.Text) = 0 Then
            Return True
        ElseIf Len(txtCodPedido.Text) = 13 Then
            If clsEAN.Dev_Check(txtCodPedido.Text.Substring(0, 12), CInt(txtCodPedido.Text.Substring(12, 1))) Then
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

    Private Function ObtenerDatosFact() As String
        Dim strDatosFact As String

        strDatosFact = "Cliente: " & txtCliente.Text & "-" & lblCliente.Text & vbCrLf & "Pedido: "
        If txtCodPedido.Text = "0" Then
            strDatosFact = strDatosFact & "--"
        Else
            strDatosFact = strDatosFact & txtCodPedido.Text
        End If
        strDatosFact = strDatosFact & vbCrLf & "Cod Artículo: " & txtArtCodigo.Text & vbCrLf & _
            "Artículo: " & lblArtNombre.Text & vbCrLf & _
            "Bultos: " & txtBultos.Text & vbCrLf & _
            "Unidades: " & txtUnidades.Text

        Return strDatosFact

    End Function

    ''' <summary>
    ''' Strips the first character, the leading zeros and the final check digit. For example,
    ''' 2000000123457 gives 000000123457, then 123457, then 12345. The parameter is ByRef, but cData
    ''' itself is not changed.
    ''' </summary>
    Private Function DevCodigoPedido(ByRef cData As String) As String

        Dim strCodigoPedido As String

        strCodigoPedido = cData.Substring(1, cData.Length - 1)

        strCodigoPedido = strCodigoPedido.TrimStart("0")
        strCodigoPedido = strCodigoPedido.Trim

        strCodigoPedido = Strings.Left(strCodigoPedido, Len(strCodigoPedido) - 1)

        Return strCodigoPedido

    End Function

    ''' <summary>
    ''' The location control turns the scanner on when it has focus.
    ''' </summary>
    Private Sub txtUbicacion_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtUbicacion.GotFocus
        Laser.ScannerEnabled = True
    End Sub

    ''' <summary>
    ''' Escape in the location clears the line and restarts at the client.
    ''' </summary>
    Private Sub txtUbicacion_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtUbicacion.KeyDown
        If e.KeyCode = Keys.Escape Then
            BorrarPantalla()
            txtCliente.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Validation only runs when UltimoControl is True; a valid location moves on to the article,
    ''' and an invalid one goes back to the first component.
    ''' </summary>
    Private Sub txtUbicacion_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtUbicacion.LostFocus
        Laser.ScannerEnabled = False

        If txtUbicacion.UltimoControl Then
            If ValidarUbic() Then
                Me.txtArtCodigo.Focus()
            Else
                txtUbicacion.txtCompo_0.Focus()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Fills the location from a dotted barcode. For example, A.03.2 sets components 0 to 2 to A,
    ''' 03 and 2 and leaves 3 and 4 as they were. Disabled components and missing parts are skipped,
    ''' then the result is validated.
    ''' </summary>
    Private Sub setUbicBarras(ByVal strData As String)

        Dim strDatos() As String = Split(strData, ".")

        If txtUbicacion.txtCompo_0.Enabled And strDatos.Length >= 1 Then
            txtUbicacion.txtCompo_0.Text = strDatos(0)
        End If
        If txtUbicacion.txtCompo_1.Enabled And strDatos.Length >= 2 Then
            txtUbicacion.txtCompo_1.Text = strDatos(1)
        End If
        If txtUbicacion.txtCompo_2.Enabled And strDatos.Length >= 3 Then
            txtUbicacion.txtCompo_2.Text = strDatos(2)
        End If
        If txtUbicacion.txtCompo_3.Enabled And strDatos.Length >= 4 Then
            txtUbicacion.txtCompo_3.Text = strDatos(3)
        End If
        If txtUbicacion.txtCompo_4.Enabled And strDatos.Length >= 5 Then
            txtUbicacion.txtCompo_4.Text = strDatos(4)
        End If

        If ValidarUbic() Then
            Me.txtArtCodigo.Focus()
        Else
            txtUbicacion.txtCompo_0.Focus()
        End If

    End Sub

    ''' <summary>
    ''' Joins the five trimmed components with dots into the control's text and looks them up for
    ''' the inventory warehouse. A match clears bolUbicNoValida, while no match shows an error and
    ''' sets it. With the control hidden no query runs, the flag is left unchanged and the result is
    ''' False.
    ''' </summary>
    Private Function ValidarUbic() As Boolean

        Dim cmdUbic As SQLiteCommand = Nothing
        Dim rdrUbic As SQLiteDataReader = Nothing
        Dim strSQL As String

        Dim decCBarras As Decimal = 0
        Dim blnOK As Boolean

        txtUbicacion.Text = txtUbicacion.Componente(0).Trim _
                            & "." & txtUbicacion.Componente(1).Trim _
                            & "." & txtUbicacion.Componente(2).Trim _
                            & "." & txtUbicacion.Componente(3).Trim _
                            & "." & txtUbicacion.Componente(4).Trim

        If txtUbicacion.Visible And txtUbicacion.Text <> "" Then

            strSQL = "SELECT * FROM Almacenes_Ubicaciones_Valores " _
                     & " WHERE Cod_Almacen = " & intAlmacenInv _
                     & " AND Compo1=@Compo1" _
                     & " AND Compo2=@Compo2" _
                     & " AND Compo3=@Compo3" _
                     & " AND Compo4=@Compo4" _
                     & " AND Compo5=@Compo5"

            cmdUbic = New SQLiteCommand(strSQL, conAlrivanM)
            cmdUbic.Parameters.AddWithValue("@Compo1", txtUbicacion.Componente(0).Trim)
            cmdUbic.Parameters.AddWithValue("@Compo2", txtUbicacion.Componente(1).Trim)
            cmdUbic.Parameters.AddWithValue("@Compo3", txtUbicacion.Componente(2).Trim)
            cmdUbic.Parameters.AddWithValue("@Compo4", txtUbicacion.Componente(3).Trim)
            cmdUbic.Parameters.AddWithValue("@Compo5", txtUbicacion.Componente(4).Trim)
            rdrUbic = cmdUbic.ExecuteReader()

            If rdrUbic.Read() Then
                blnOK = True
                bolUbicNoValida = False
            Else
                MsgBox("UBICACIÓN NO VÁLIDA", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "LorvaLia.NET")
                blnOK = False
                bolUbicNoValida = True
            End If

            rdrUbic.Close()
            rdrUbic.Dispose()
            cmdUbic.Dispose()
            cmdUbic = Nothing
        End If

        Return blnOK

    End Function

End Class
