''' <summary>
''' Checks a supplier order as it arrives: the order number is typed once, then each article is
''' read and its units are added onto the Cap_PedProveedores_Chk row for that order and article.
''' </summary>
Public Class frmPedidosProv_Chk

    ''' <summary>
    ''' Filled once on load from DevNSerie and written only into the Terminal column of newly
    ''' inserted rows, where a Nothing value becomes an empty string.
    ''' </summary>
    Private strNSerial As String
    ''' <summary>
    ''' One article loader is reused for every read; after a successful Cargar its Nombre, Codigo,
    ''' TipoBalanza and UnidadesBalanza describe the last article found.
    ''' </summary>
    Private clsArt As New clsArticulo
    ''' <summary>
    ''' Lectura creates a new parser for each barcode longer than 14 characters.
    ''' </summary>
    Private clsEAN128 As clsEAN128

    ''' <summary>
    ''' Load opens the database that Closed later closes; every query in between runs on conAlrivan,
    ''' and the serial is read once here for later inserts.
    ''' </summary>
    Private Sub frmPedidosProv_Chk_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim clsDL As New clsVelrara

        OpenDatabase()
        strNSerial = clsDL.DevNSerie
        clsDL = Nothing
        lblArtNombre.Text = Nothing
        txtPedido.Focus()
    End Sub

    Private Sub frmPedidosProv_Chk_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' The scanner is disposed here, before the Closed handler clears the fields and closes the
        ' database.
        Me.Laser.Dispose()
    End Sub

    Private Sub frmPedidosProv_Chk_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        clsArt = Nothing
        clsEAN128 = Nothing
        CloseDatabase()
    End Sub

    Private Sub cmdSalir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSalir.Click
        Close()
    End Sub

    Private Sub txtPedido_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtPedido.KeyPress
        Select Case e.KeyChar
            ' Backspace is let through unhandled so the number can be edited, while the Case Else
            ' branch swallows any other key that IsNumeric rejects.
            Case Chr(Keys.Back)
            Case Chr(Keys.Enter)
                e.Handled = True
                ' The order stays locked while its articles are read. Escape in the article field
                ' unlocks it.
                If Val(txtPedido.Text) > 0 Then
                    txtPedido.Enabled = False
                    txtArtCodigo.Focus()
                End If
            Case Else
                If Not IsNumeric(e.KeyChar) Then e.Handled = True
        End Select
    End Sub

    Private Sub txtPedido_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtPedido.KeyDown
        ' Escape in the order field leaves the form; once the order is locked, Escape in the
        ' article field only unlocks it.
        If e.KeyCode = Keys.Escape Then Me.Close()
    End Sub

    ''' <summary>
    ''' Looks up the article in the field, shows its name and the units already counted for this
    ''' order, and moves on to the units field; on failure it flags the error and stays on the code.
    ''' </summary>
    Private Sub CompArticulo()
        Dim cmd As SQLite.SQLiteCommand

        If clsArt.Cargar(Trim(txtArtCodigo.Text)) Then
            lblArtNombre.Text = clsArt.Nombre
            lblArtNombre.ForeColor = Color.Navy
            ' Weighing articles are stored under the article's own code.
            If clsArt.TipoBalanza > 0 Then txtArtCodigo.Text = clsArt.Codigo.ToString
            SonidoLecturaOK()

            ' ExecuteScalar gives Nothing when the order has no row for this article yet, and
            ' Convert.ToString turns that into an empty string, so the total stays blank on the
            ' first read.
            cmd = New SQLite.SQLiteCommand("SELECT Unidades FROM Cap_PedProveedores_Chk WHERE Cod_Pedido = @CodPedido AND Cod_Articulo = @CodArticulo", conAlrivan)
            ' The order and article keys are converted exactly as in the UPDATE and INSERT of
            ' txtUnidades_KeyPress, so the same row is found.
            cmd.Parameters.AddWithValue("@CodPedido", CInt(Val(txtPedido.Text)))
            cmd.Parameters.AddWithValue("@CodArticulo", Trim(txtArtCodigo.Text))
            txtAcum.Text = Convert.ToString(cmd.ExecuteScalar())
            cmd.Dispose()

            ' Fixed-unit scale articles prefill the amount: with UnidadesBalanza 6 the field shows
            ' "6", and Enter then adds 6.
            If clsArt.TipoBalanza > 0 And clsArt.UnidadesBalanza > 0 Then
                txtUnidades.Text = clsArt.UnidadesBalanza.ToString
            Else
                txtUnidades.Text = Nothing
            End If
            txtUnidades.Focus()
        Else
            lblArtNombre.Text = "EL ARTÍCULO NO EXISTE"
            lblArtNombre.ForeColor = Color.Red
            SonidoLecturaError()
            ' The bad code is selected, so the next scan or keystroke replaces it.
            txtArtCodigo.SelectAll()
        End If
    End Sub

    Private Sub txtArtCodigo_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtArtCodigo.KeyPress
        Select Case e.KeyChar
            Case Chr(Keys.Enter)
                e.Handled = True
                ' Enter on an empty field does nothing.
                If txtArtCodigo.Text <> Nothing Then CompArticulo()
            Case Chr(Keys.Tab)
                e.Handled = True
                ' The caret is moved past the added "-" so typing continues after it.
                txtArtCodigo.Text = txtArtCodigo.Text + "-"
                txtArtCodigo.SelectionStart = txtArtCodigo.Text.Length()
        End Select
    End Sub

    Private Sub txtArtCodigo_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtArtCodigo.KeyDown
        If e.KeyCode = Keys.Escape Then
            ' Clears the current line and makes the order number editable again.
            BorrarPantalla()
            txtPedido.Enabled = True
            txtPedido.Focus()
        End If
    End Sub

    Private Sub txtArtCodigo_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtArtCodigo.GotFocus
        ' While the order field is still enabled, focus is bounced back to it, so no article can
        ' be read without a locked order.
        If txtPedido.Enabled Then
            txtPedido.Focus()
        Else
            txtArtCodigo.BackColor = Color.Yellow
            ' The scanner is on only while this field has focus, so Lectura's reads always go to
            ' the article code.
            Laser.ScannerEnabled = True
        End If
    End Sub

    Private Sub txtArtCodigo_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtArtCodigo.LostFocus
        txtArtCodigo.BackColor = Color.White
        Laser.ScannerEnabled = False
    End Sub

    Private Sub txtUnidades_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtUnidades.KeyPress
        Dim cmd As SQLite.SQLiteCommand = Nothing

        Select Case e.KeyChar
            Case "."
                ' InStr returns the position of an existing point, which counts as True, so a
                ' second decimal point is refused.
                If InStr(txtUnidades.Text, ".") Then e.Handled = True
            Case Chr(8)
            Case Chr(Keys.Enter)
                e.Handled = True
                ' A zero amount saves nothing and just clears the line.
                If Val(txtUnidades.Text) <> 0 And txtArtCodigo.Text <> Nothing Then
                    Try
                        ' The UPDATE adds to the running total: a row holding 10 plus a typed 5
                        ' becomes 15. ExecuteNonQuery returning 0 means there is no row yet, so
                        ' the same command is reused as an INSERT with 5.
                        cmd = New SQLite.SQLiteCommand("UPDATE Cap_PedProveedores_Chk SET Unidades = Unidades + @Unidades WHERE Cod_Pedido = @CodPedido AND Cod_Articulo = @CodArticulo", conAlrivan)
                        ' Val reads the leading number of the text, so "2.5" is saved as 2.5.
                        cmd.Parameters.AddWithValue("@Unidades", CDec(Val(txtUnidades.Text)))
                        cmd.Parameters.AddWithValue("@CodPedido", CInt(Val(txtPedido.Text)))
                        cmd.Parameters.AddWithValue("@CodArticulo", Trim(txtArtCodigo.Text))
                        If cmd.ExecuteNonQuery = 0 Then
                            cmd.CommandText = "INSERT INTO Cap_PedProveedores_Chk (Terminal, Cod_Pedido, Cod_Articulo, Unidades) VALUES (@Terminal, @CodPedido, @CodArticulo, @Unidades)"
                            ' Terminal is only needed by the INSERT; the parameters already added
                            ' for the UPDATE are kept and reused.
                            cmd.Parameters.AddWithValue("@Terminal", If(strNSerial, String.Empty))
                            cmd.ExecuteNonQuery()
                        End If
                    Catch ex As SQLite.SQLiteException
                        MsgBox(ex.Message, MsgBoxStyle.Critical, "LorvaLia.NET")
                    Finally
                        cmd.Dispose()
                    End Try
                End If
                ' The line is cleared whether or not a row was written, and focus returns to the
                ' article while the order stays locked.
                BorrarPantalla()
                txtArtCodigo.Focus()
            Case Else
                If Not IsNumeric(e.KeyChar) Then e.Handled = True
        End Select
    End Sub

    Private Sub txtUnidades_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtUnidades.KeyDown
        If e.KeyCode = Keys.Escape Then
            ' Escape discards the typed amount without writing anything.
            BorrarPantalla()
            txtArtCodigo.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Clears only the article line; the order number and its lock are left as they are.
    ''' </summary>
    Private Sub BorrarPantalla()
        txtArtCodigo.Text = Nothing
        lblArtNombre.Text = Nothing
        txtUnidades.Text = Nothing
        txtAcum.Text = Nothing
    End Sub

    ''' <summary>
    ''' Handles each good read from the scanner; when reading the barcode text throws, the read is
    ''' dropped silently.
    ''' </summary>
    Private Sub Lectura(ByVal sender As velrara.datacapture.ScannerEngine) Handles Laser.GoodReadEvent
        Dim Data As String = String.Empty

        Try
            Data = sender.BarcodeDataAsText
        Catch ex As Exception
            Exit Sub
        End Try

        If Data <> Nothing Then
            ' Codes longer than 14 characters are parsed as EAN-128, as in the other captures.
            If Len(Data) > 14 Then
                clsEAN128 = New clsEAN128
                clsEAN128.EAN128 = Data
                clsEAN128.devDatosEAN128()
                ' When the parser extracts no article part, the field keeps the text it already
                ' held.
                If clsEAN128.EANArticulo.Length > 0 Then Me.txtArtCodigo.Text = clsEAN128.EANArticulo
            Else
                Me.txtArtCodigo.Text = Data
            End If
            If Me.txtArtCodigo.Text.Length > 0 Then CompArticulo()
        End If
    End Sub

End Class
