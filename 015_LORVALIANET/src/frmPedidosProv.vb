''' <summary>
''' Captures supplier purchase-order lines into the Cap_PedProveedores table, one accumulated row
''' per supplier and article. The operator first confirms a supplier code with Enter, which sets
''' bolProvExiste. The article, box and unit fields send focus back to the supplier field until that
''' flag is set, which forces supplier-first entry. An article code is then typed or scanned;
''' Lectura and the Enter key both call CompArticulo, which validates the article and shows its data
''' and the quantities already captured. Enter in the units field adds boxes × units per box plus
''' typed units to the stored row, or inserts a new row. Load opens the database and reads the flags
''' that steer these checks, and Closed closes it again.
''' </summary>
Public Class frmPedidosProv

    ''' <summary>
    ''' Set in Load from the parameter Cap_HabilitarCajasPedProv. When True, BorrarPantalla
    ''' re-enables the boxes field after every line, undoing CompArticulo disabling it for articles
    ''' with zero units per box.
    ''' </summary>
    Private blnPermitirCajas As Boolean
    ''' <summary>
    ''' True only after Enter loaded an existing supplier. Any text change in the supplier field, or
    ''' focus entering it, resets it to False.
    ''' </summary>
    Private bolProvExiste As Boolean
    ''' <summary>
    ''' Terminal serial taken in Load; it is written to the Terminal column only when a new row is
    ''' inserted, never on update.
    ''' </summary>
    Private strNSerial As String
    Private reqID As Integer

    Private clsArt As New clsArticulo
    Private clsMed As New clsUMedida
    ''' <summary>
    ''' Last code handled by CompArticulo. With the duplicate check on, a second identical read in a
    ''' row is rejected and this is cleared, so a third read of the same code is accepted.
    ''' </summary>
    Private mstrCodBarraAnterior As String
    Private mblnEvitarCodBarrasContinuos As Boolean
    Private clsEAN128 As clsEAN128
    ''' <summary>
    ''' Read in Load from the company's inventory warehouse; when True, articles whose replenishment
    ''' type is Central cannot be ordered here.
    ''' </summary>
    Private bolProhibirPedidosComprasArtCen As Boolean


    Public Enum enmTipoReposicion
        Proveedor = 0
        Central = 1
        Todos = 2
    End Enum

#Region "Rutinas propias"


    ''' <summary>
    ''' Looks up the code in txtArtCodigo, rejects repeated reads and unauthorised articles, shows
    ''' name, measure, stock, units per box and the quantities already stored for this supplier,
    ''' then moves focus. The early Exit Sub paths inside the Try skip the final block, so txtBultos
    ''' is not cleared and focus stays on the code field.
    ''' </summary>
    Private Sub CompArticulo()


        Dim sql As String = Nothing
        Dim cmdPedCompras As SQLite.SQLiteCommand
        Dim dr As SQLite.SQLiteDataReader
        Dim ex As Exception

        Try

            ' Example: reading "123" twice in a row gives the error on the second read, and
            ' because the stored code is cleared, a third read of "123" loads normally.
            If mblnEvitarCodBarrasContinuos And mstrCodBarraAnterior = Trim(txtArtCodigo.Text) Then
                SonidoLecturaError()
                mstrCodBarraAnterior = ""
                MsgBox("Error de lectura. Por favor, repita la captura.", MsgBoxStyle.Critical, "LorvaLia.NET")
                txtArtCodigo.Text = ""
                txtArtCodigo.Focus()
                Exit Sub
            Else
                mstrCodBarraAnterior = Trim(txtArtCodigo.Text)
            End If

            If clsArt.Cargar(Trim(txtArtCodigo.Text)) Then

                lblArtNombre.Text = clsArt.Nombre
                txtAcum.Text = Nothing
                txtBultosAcum.Text = Nothing
                ' The measure is shown with three decimals, for example 1.5 becomes "1.500",
                ' followed by the unit name when a unit is set and found.
                lblMedida.Text = Format(clsArt.Medida, "###0.000")
                If clsArt.UMedida > 0 Then
                    If clsMed.Cargar(clsArt.UMedida) Then
                        lblMedida.Text = lblMedida.Text + Space(1) + clsMed.Nombre
                    End If
                End If

                If clsArt.TipoBalanza > 0 Then
                    ' For scale articles the field is overwritten with the article's own code, so
                    ' the accumulated-quantity query and the saved line use that code instead of
                    ' the scanned text.
                    txtArtCodigo.Text = clsArt.Codigo.ToString
                End If

                ' Hay que sacar un error, si el artículo actual sugiere ser pedido por el central y el almacén
                ' de comprasa es el mismo que el de inventario.

                If bolProhibirPedidosComprasArtCen And clsArt.TipoReposicion = enmTipoReposicion.Central Then
                    ' The type name is shown in red and the units field is disabled, so no
                    ' quantity can be entered. Exiting here leaves stock, units per box and
                    ' accumulated quantities unshown.
                    lblArtNombre.Text = clsArt.Nombre + vbLf + "(TIPO REP.: " + Den_TipoReposicion(clsArt.TipoReposicion) + ")"
                    lblArtNombre.ForeColor = Color.Red
                    txtUnidades.Enabled = False
                    SonidoLecturaError()
                    Me.txtArtCodigo.SelectAll()
                    Me.txtArtCodigo.Focus()
                    Exit Sub
                End If

                lblStock.Text = Format(clsArt.Stock, "###,##0.00")
                lblUxC.Text = Format(clsArt.UxCaja, "")

                ' A zero units-per-box value would make boxes meaningless in the total, so box
                ' entry is switched off; only BorrarPantalla turns it back on.
                If clsArt.UxCaja = 0 Then txtBultos.Enabled = False

                If clsArt.Baja Or clsArt.Bloqueo Then
                    lblArtNombre.Text = clsArt.Nombre + vbLf + "(NO AUTORIZADO)"
                    lblArtNombre.ForeColor = Color.Red
                    txtUnidades.Enabled = False
                    SonidoLecturaError()
                    Me.txtArtCodigo.SelectAll()
                    Me.txtArtCodigo.Focus()
                    Exit Sub
                Else
                    txtUnidades.Enabled = True
                    lblArtNombre.Text = clsArt.Nombre
                    lblArtNombre.ForeColor = Color.Navy
                    SonidoLecturaOK()

                    ' Reads what is already captured for this supplier and article. With no row,
                    ' the accumulated fields stay empty because they were cleared above.
                    sql = "SELECT Bultos, Unidades FROM Cap_PedProveedores WHERE Cod_Proveedor =" & Val(txtProv.Text) & " AND Cod_Articulo = @CodArticulo"
                    cmdPedCompras = New SQLite.SQLiteCommand(sql, conAlrivan)
                    cmdPedCompras.Parameters.Add(New SQLite.SQLiteParameter("@CodArticulo", Trim(txtArtCodigo.Text)))
                    dr = cmdPedCompras.ExecuteReader
                    If dr.Read Then
                        txtAcum.Text = dr("Unidades").ToString
                        txtBultosAcum.Text = dr("Bultos").ToString
                    End If
                    dr.Close()
                    dr.Dispose()
                    cmdPedCompras.Dispose()

                End If

            Else
                txtUnidades.Enabled = True
                lblUxC.Text = Nothing
                lblArtNombre.Text = "EL ARTÍCULO NO EXISTE"
                lblArtNombre.ForeColor = Color.Red
                SonidoLecturaError()
            End If

        Catch ex
            ' Only a message is shown; the focus block after the Try still runs.
            MsgBox(ex.Message, MsgBoxStyle.Critical, "LorvaLia.NET")
        End Try

        txtBultos.Text = Nothing

        ' Scale articles with preset units get them prefilled, for example UnidadesBalanza 3 puts
        ' "3" in the units field and focuses it; otherwise focus goes to boxes when enabled, else
        ' to units.
        If clsArt.TipoBalanza > 0 And clsArt.UnidadesBalanza > 0 Then
            txtUnidades.Text = clsArt.UnidadesBalanza.ToString
            txtUnidades.Focus()
        Else
            txtUnidades.Text = Nothing
            If txtBultos.Enabled Then
                txtBultos.Focus()
            Else
                txtUnidades.Focus()
            End If
        End If


    End Sub


    ''' <summary>
    ''' Enter runs the lookup only for a non-empty code; Tab is swallowed and appends "-" to the
    ''' code, leaving the caret at the end.
    ''' </summary>
    Private Sub txtArtCodigo_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtArtCodigo.KeyPress

        Select Case e.KeyChar
            Case Chr(Keys.Enter)
                e.Handled = True
                If txtArtCodigo.Text <> Nothing Then
                    CompArticulo()
                End If
            Case Chr(Keys.Tab)
                e.Handled = True
                txtArtCodigo.Text = txtArtCodigo.Text + "-"
                txtArtCodigo.SelectionStart = txtArtCodigo.Text.Length()
        End Select

    End Sub


    ''' <summary>
    ''' Accepts digits, one decimal point and backspace. Tab toggles the sign, and Enter saves the
    ''' line.
    ''' </summary>
    Private Sub txtUnidades_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtUnidades.KeyPress

        Dim cmd As SQLite.SQLiteCommand = Nothing
        Dim dr As SQLite.SQLiteDataReader = Nothing
        Dim sql As String = Nothing
        Dim decUnidActuales As Decimal
        Dim sqlError As SQLite.SQLiteException

        Select Case e.KeyChar

            Case "."
                ' InStr returns the position of an existing point, which is non-zero and therefore
                ' True, so a second point is dropped.
                If InStr(txtUnidades.Text, ".") Then
                    e.Handled = True
                End If

            Case Chr(8)

            Case Chr(9)
                ' Lector de pistola 9999999...
                e.Handled = True
                If txtUnidades.Text.Trim.Length > 0 Then
                    ' Toggles a leading minus, "5" ↔ "-5", so negative quantities can be entered
                    ' and subtracted from the stored totals.
                    If txtUnidades.Text.Trim.Substring(0, 1) = "-" Then
                        txtUnidades.Text = txtUnidades.Text.Substring(1)
                    Else
                        txtUnidades.Text = "-" + txtUnidades.Text
                    End If
                    txtUnidades.SelectionStart = txtUnidades.Text.Length()
                End If


            Case Chr(Keys.Enter)
                e.Handled = True
                ' Blank fields are set to "0" so the conversions below do not fail on empty text.
                If txtBultos.Text.Trim = "" Then txtBultos.Text = "0"
                If lblUxC.Text.Trim = "" Then lblUxC.Text = "0"
                If txtUnidades.Text.Trim = "" Then txtUnidades.Text = "0"

                Dim decUnidTecleadas As Decimal
                Try
                    ' The invariant culture makes "." the decimal separator, for example "2.5" →
                    ' 2.5. Text such as a lone "-" fails to parse and leaves the field selected
                    ' without saving.
                    decUnidTecleadas = Decimal.Parse(txtUnidades.Text, Globalization.CultureInfo.InvariantCulture)
                Catch exNum As Exception
                    txtUnidades.SelectAll()
                    txtUnidades.Focus()
                    Exit Sub
                End Try
                ' Example: 2 boxes, 12 units per box and 3 typed units give 27 total units.
                decUnidActuales = CDec(txtBultos.Text) * CDec(lblUxC.Text)
                decUnidActuales = decUnidActuales + decUnidTecleadas
                ' A zero total, for example 1 box of 12 with -12 units, writes nothing and only
                ' clears the screen.
                If decUnidActuales = 0 Then
                    BorrarPantalla()
                    txtProv.Enabled = False
                    txtArtCodigo.Focus()
                    Exit Sub
                End If

                If txtArtCodigo.Text <> Nothing Then
                    Try

                        ' The boxes are added to Bultos, and the full unit total, including units
                        ' from boxes, is added to Unidades. Replace turns a comma decimal produced
                        ' by the current culture into a point, so 27,5 is written as 27.5.
                        sql = "UPDATE Cap_PedProveedores SET Bultos = Bultos + " & txtBultos.Text & " ,Unidades = Unidades + " & Replace(decUnidActuales, ",", ".") & _
                              " WHERE Cod_Proveedor =" & Val(txtProv.Text) & _
                            " AND Cod_Articulo = @CodArticulo"
                        cmd = New SQLite.SQLiteCommand(sql, conAlrivan)
                        cmd.Parameters.Add(New SQLite.SQLiteParameter("@CodArticulo", Trim(txtArtCodigo.Text)))


                        ' No row updated means nothing is stored yet for this supplier and
                        ' article, so the same command is reused for the insert. It keeps the
                        ' @CodArticulo parameter and only @Terminal is added.
                        If cmd.ExecuteNonQuery = 0 Then

                            sql = "INSERT INTO Cap_PedProveedores (Terminal, Cod_Proveedor, Cod_Articulo, Bultos, Unidades) VALUES (" & _
                                  "@Terminal, " & _
                                  Val(txtProv.Text) & ", " & _
                                  "@CodArticulo, " & _
                                  txtBultos.Text & ", " & _
                                  Replace(decUnidActuales, ",", ".") & _
                                  ")"
                            cmd.CommandText = sql
                            cmd.Parameters.Add(New SQLite.SQLiteParameter("@Terminal", strNSerial))
                            cmd.ExecuteNonQuery()
                        End If

                    Catch sqlError
                        MsgBox(sqlError.Message, MsgBoxStyle.Critical, "LorvaLia.NET")
                    Finally
                        cmd.Dispose()
                    End Try

                End If

                ' The supplier field is disabled so following lines stay on this supplier until
                ' Escape in the article field re-enables it.
                BorrarPantalla()
                txtProv.Enabled = False
                txtArtCodigo.Focus()


            Case Else
                ' Every other character is kept only if it is a digit.
                If Not IsNumeric(e.KeyChar) Then
                    e.Handled = True
                End If
        End Select


    End Sub


#End Region


    ''' <summary>
    ''' Releases the helper objects and closes the database that Load opened.
    ''' </summary>
    Private Sub frmPedidosProv_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        clsArt = Nothing
        clsMed = Nothing
        clsEAN128 = Nothing
        CloseDatabase()
    End Sub

    Private Sub frmPedidosProv_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' The scanner is disposed on Closing, before Closed closes the database.
        Me.Laser.Dispose()
    End Sub

    Private Sub frmPedidosProv_1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim clsDL As clsVelrara
        Dim sql As String = Nothing
        Dim cmd As SQLite.SQLiteCommand = Nothing
        Dim dr As SQLite.SQLiteDataReader = Nothing
        Dim valor As String

        ' The database is opened before the queries below use the connections.
        OpenDatabase()
        Me.txtProv.Focus()

        mblnEvitarCodBarrasContinuos = LorvaLia.NET.Config.Instance.EvitarCodBarrasContinuos
        clsDL = New clsVelrara
        strNSerial = clsDL.DevNSerie
        clsDL = Nothing

        ' The flag comes from the warehouse set as the company's inventory warehouse, read on the
        ' conAlrivanM connection. Only the first row is used, and no row means the flag is off.
        sql = "SELECT a.ProhibirPedidosComprasArtCen, a.Codigo FROM Almacenes a INNER JOIN Empresas e ON e.Almacen_Inventario=a.Codigo"
        cmd = New SQLite.SQLiteCommand(sql, conAlrivanM)
        dr = cmd.ExecuteReader()

        If dr.Read Then
            bolProhibirPedidosComprasArtCen = CBool(dr("ProhibirPedidosComprasArtCen"))
        Else
            bolProhibirPedidosComprasArtCen = False
        End If

        dr.Close()
        dr.Dispose()
        cmd.Dispose()

        ' Función de necesidad de capturar cajas por linea de pedido y no solo unidades

        valor = DevParametros("Cap_HabilitarCajasPedProv")
        ' An empty parameter leaves box capture at its default; otherwise Val maps "1" to True and
        ' "0" to False.
        If valor <> "" Then
            blnPermitirCajas = CBool(Val(valor))
            If blnPermitirCajas Then txtBultos.Enabled = True
        End If


    End Sub

    Private Sub cmdSalir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSalir.Click
        Close()
    End Sub

    'FUNCIONES PROVEEDOR
#Region "Funciones Proveedor"

    Private Sub txtProv_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtProv.TextChanged
        ' Editing the code after a successful load requires pressing Enter again before the
        ' article fields accept focus.
        bolProvExiste = False
    End Sub

    Private Sub txtProv_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtProv.KeyPress

        Dim ex As SQLite.SQLiteException
        Select Case e.KeyChar
            Case Chr(Keys.Back)

            Case Chr(Keys.Tab)
                e.Handled = True

            Case Chr(Keys.Enter)
                e.Handled = True
                Dim clsProv As clsProveedor
                Try
                    clsProv = New clsProveedor
                    ' Val of empty or non-numeric text yields 0, which is then looked up as
                    ' supplier 0.
                    If clsProv.Cargar(CInt(Val(txtProv.Text))) Then
                        lblProv.Text = clsProv.Nombre
                        bolProvExiste = True
                        txtArtCodigo.Focus()
                    Else
                        ' On failure the flag stays False, so the other entry fields keep sending
                        ' focus back here.
                        lblProv.Text = "EL PROVEEDOR " & txtProv.Text & " NO EXISTE"
                        txtProv.SelectAll()
                        bolProvExiste = False
                    End If
                Catch ex
                    MsgBox(ex.Message, MsgBoxStyle.Critical, "LorvaLia.NET")
                    txtProv.Focus()
                Finally
                    clsProv = Nothing
                End Try

            Case Else
                ' Only digits reach the supplier code; Tab is swallowed above and backspace passes
                ' through.
                If Not IsNumeric(e.KeyChar) Then e.Handled = True
        End Select
    End Sub

    Private Sub txtProv_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtProv.GotFocus
        ' Entering the field always resets the flag, so returning here, for example by Escape from
        ' the article field, needs a fresh Enter to continue.
        bolProvExiste = False
        txtProv.BackColor = Color.Yellow
    End Sub

    Private Sub txtArtCodigo_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtArtCodigo.GotFocus
        txtArtCodigo.BackColor = Color.Yellow
        ' The scanner is enabled only while the article field has focus; LostFocus turns it off
        ' again.
        Laser.ScannerEnabled = True
        If bolProvExiste = False Then
            txtProv.Focus()
        End If
    End Sub

    Private Sub txtArtCodigo_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtArtCodigo.LostFocus
        txtArtCodigo.BackColor = Color.White
        Laser.ScannerEnabled = False
    End Sub

    Private Sub txtProv_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtProv.LostFocus
        txtProv.BackColor = Color.White
    End Sub

    Private Sub txtUnidades_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtUnidades.GotFocus
        txtUnidades.BackColor = Color.Yellow
        If bolProvExiste = False Then
            txtProv.Focus()
        End If
    End Sub

    Private Sub txtUnidades_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtUnidades.LostFocus
        txtUnidades.BackColor = Color.White
    End Sub

    Private Sub txtProv_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtProv.KeyDown
        ' Escape in the supplier field closes the form.
        If e.KeyCode = Keys.Escape Then Me.Close()
    End Sub

    Private Sub txtUnidades_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtUnidades.KeyDown
        If e.KeyCode = Keys.Escape Then
            ' Escape abandons the current line without saving anything.
            BorrarPantalla()
            txtArtCodigo.Focus()
        End If

    End Sub

    ''' <summary>
    ''' Clears every article-related field but leaves the supplier untouched, so further lines go to
    ''' the same supplier.
    ''' </summary>
    Private Sub BorrarPantalla()
        txtArtCodigo.Text = Nothing
        lblArtNombre.Text = Nothing
        txtBultos.Text = Nothing
        txtUnidades.Text = Nothing
        txtAcum.Text = Nothing
        txtBultosAcum.Text = Nothing
        lblMedida.Text = Nothing
        lblStock.Text = Nothing
        lblUxC.Text = Nothing
        If blnPermitirCajas Then txtBultos.Enabled = True
    End Sub

    Private Sub txtArtCodigo_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtArtCodigo.KeyDown
        If e.KeyCode = Keys.Escape Then
            ' Re-enables the supplier field disabled after saving; its GotFocus handler then
            ' resets the confirmation flag.
            txtProv.Enabled = True
            txtProv.Focus()
        End If
    End Sub

#End Region


    Private Sub txtCaption_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCaption.GotFocus
        ' Focus arriving at the caption is forwarded to whichever entry field is active.
        If txtProv.Enabled Then
            txtProv.Focus()
        Else
            txtArtCodigo.Focus()
        End If
    End Sub

    Private Sub txtAcum_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtAcum.GotFocus
        ' The accumulated field only displays data, so focus is forwarded to the article code.
        txtArtCodigo.Focus()
    End Sub

    ''' <summary>
    ''' Scanner good-read handler that fills the article code and runs the same lookup as Enter. A
    ''' failure reading the data is ignored.
    ''' </summary>
    Private Sub Lectura(ByVal sender As velrara.datacapture.ScannerEngine) Handles Laser.GoodReadEvent

        Dim Data As String = String.Empty

        Try
            Data = sender.BarcodeDataAsText
        Catch ex As Exception
            Exit Sub
        End Try

        ' An empty read compares equal to Nothing in VB and is skipped.
        If Data <> Nothing Then


            ' Reads longer than 14 characters are parsed by clsEAN128 and only the extracted
            ' article code is used. When nothing is extracted, the field keeps its earlier text
            ' and the lookup below runs on that.
            If Len(Data) > 14 Then
                clsEAN128 = New clsEAN128
                clsEAN128.EAN128 = Data
                clsEAN128.devDatosEAN128()

                If clsEAN128.EANArticulo.Length > 0 Then
                    Me.txtArtCodigo.Text = clsEAN128.EANArticulo
                End If
            Else
                Me.txtArtCodigo.Text = Data
            End If

            If Me.txtArtCodigo.Text.Length > 0 Then
                CompArticulo()
            End If
        End If
    End Sub

    Private Sub txtBultos_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtBultos.GotFocus
        txtBultos.BackColor = Color.Yellow
        If bolProvExiste = False Then
            txtProv.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Box counts are whole numbers, so "." is always rejected. Tab toggles the sign, and Enter
    ''' only moves on to units, where the line is saved.
    ''' </summary>
    Private Sub txtBultos_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtBultos.KeyPress
        Dim cmd As SQLite.SQLiteCommand = Nothing
        Dim dr As SQLite.SQLiteDataReader = Nothing
        Dim sql As String = Nothing
        Select Case e.KeyChar

            Case "."
                e.Handled = True

            Case Chr(8)

            Case Chr(9)
                ' Lector de pistola 9999999...
                e.Handled = True
                If txtBultos.Text.Trim.Length > 0 Then
                    If txtBultos.Text.Trim.Substring(0, 1) = "-" Then
                        txtBultos.Text = txtBultos.Text.Substring(1)
                    Else
                        txtBultos.Text = "-" + txtBultos.Text
                    End If
                    txtBultos.SelectionStart = txtBultos.Text.Length()
                End If

            Case Chr(Keys.Enter)
                e.Handled = True
                txtUnidades.Focus()

            Case Else
                If Not IsNumeric(e.KeyChar) Then
                    e.Handled = True
                End If
        End Select

    End Sub

    Private Sub txtBultos_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtBultos.LostFocus
        txtBultos.BackColor = Color.White
    End Sub

    Private Sub txtBultos_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtBultos.KeyDown
        If e.KeyCode = Keys.Escape Then
            ' Escape abandons the line exactly as it does in the units field.
            BorrarPantalla()
            txtArtCodigo.Focus()
        End If
    End Sub

    Private Function Den_TipoReposicion(ByVal tipo As Integer) As String
        Dim valor As String = ""

        Select Case tipo
            Case enmTipoReposicion.Central
                valor = "CENTRAL"
            Case enmTipoReposicion.Proveedor
                valor = "PROVEEDOR"
        End Select

        Return valor
    End Function

End Class
