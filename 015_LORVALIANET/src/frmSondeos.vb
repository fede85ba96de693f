''' <summary>
''' Free price survey: for a survey company, any article read gets a price and a promotion, kept
''' in Cap_Sondeos with Cod_Plantilla 0 (frmSondeosPlantillas keeps the template rows there).
''' </summary>
Public Class frmSondeos

    ''' <summary>
    ''' Read once on load and written only into the Terminal column of inserted rows.
    ''' </summary>
    Private strNSerial As String
    ''' <summary>
    ''' True only between a successful CompArticulo and the next change or clearing of the article
    ''' text; Enter in the price field requires it.
    ''' </summary>
    Private blnArtValido As Boolean
    Private clsArt As New clsArticulo
    Private clsEAN128 As clsEAN128

    ''' <summary>
    ''' One promotion type: Codigo is saved into the Prom column and Nombre is shown in lblProm.
    ''' </summary>
    Private Structure Promocion
        Dim Codigo As Integer
        Dim Nombre As String
    End Structure
    ''' <summary>
    ''' Entry 0 is always the no-promotion entry with code 0; the types loaded at start follow in
    ''' Codigo order.
    ''' </summary>
    Private udtProm() As Promocion
    ''' <summary>
    ''' Index into udtProm of the promotion shown; BorrarPantalla resets it to 0.
    ''' </summary>
    Private intUltProm As Integer

    Private Sub frmSondeos_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim dlog As New clsVelrara
        Dim cmdTmp As SQLite.SQLiteCommand
        Dim rdr As SQLite.SQLiteDataReader

        ' Lookups of promotions and companies use conAlrivanM, while the survey rows are written
        ' through conAlrivan.
        modMain.OpenDatabase()
        strNSerial = dlog.DevNSerie
        dlog = Nothing
        lblArtNombre.Text = String.Empty

        ' The promotion types cycled with Tab in the price field; entry 0 is no promotion.
        ReDim udtProm(0)
        udtProm(0).Codigo = 0 : udtProm(0).Nombre = "---"
        cmdTmp = New SQLite.SQLiteCommand("SELECT Codigo, Nombre FROM Sondeos2_TiposPromociones ORDER BY Codigo", modMain.conAlrivanM)
        rdr = cmdTmp.ExecuteReader
        Do While rdr.Read
            ' The array grows by one for each row read, so three promotion types give a length of
            ' 4.
            ReDim Preserve udtProm(udtProm.Length)
            udtProm(udtProm.Length - 1).Codigo = CInt(rdr("Codigo"))
            udtProm(udtProm.Length - 1).Nombre = CStr(rdr("Nombre"))
        Loop
        rdr.Close()
        cmdTmp.Dispose()
        ' Also sets the promotion back to "---" with index 0 before the first article.
        BorrarPantalla()
        txtEmpresa.Focus()
    End Sub

    Private Sub frmSondeos_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Laser.Dispose()
    End Sub

    Private Sub frmSondeos_Closed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        clsArt = Nothing
        clsEAN128 = Nothing
        modMain.CloseDatabase()
    End Sub

    Private Sub cmdSalir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSalir.Click
        Me.Close()
    End Sub

    Private Sub BorrarPantalla()
        txtArtCodigo.Text = Nothing
        lblArtNombre.Text = Nothing
        txtPvp.Text = Nothing
        blnArtValido = False
        intUltProm = 0
        lblProm.Text = "---"
    End Sub

    Private Sub txtEmpresa_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtEmpresa.KeyPress
        Dim cmdTmp As SQLite.SQLiteCommand

        Select Case e.KeyChar
            Case Chr(Keys.Back)
            Case Chr(Keys.Enter)
                e.Handled = True
                If txtEmpresa.Text.Length = 0 Then Exit Sub
                cmdTmp = New SQLite.SQLiteCommand("SELECT Nombre FROM Sondeos2_Empresas WHERE Codigo=@Codigo", modMain.conAlrivanM)
                cmdTmp.Parameters.AddWithValue("@Codigo", txtEmpresa.Text)
                ' An unknown code makes ExecuteScalar return Nothing, which Convert.ToString turns
                ' into an empty label.
                lblEmpresa.Text = Convert.ToString(cmdTmp.ExecuteScalar())
                cmdTmp.Dispose()
                ' An unknown company keeps focus here.
                If lblEmpresa.Text <> String.Empty Then
                    txtEmpresa.Enabled = False
                    txtArtCodigo.Focus()
                End If
            Case Else
                If Not IsNumeric(e.KeyChar) Then e.Handled = True
        End Select
    End Sub

    Private Sub txtEmpresa_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtEmpresa.KeyDown
        If e.KeyCode = Keys.Escape Then Me.Close()
    End Sub

    ''' <summary>
    ''' Own barcodes are tried first, then the competitors' ones, as in the template survey.
    ''' </summary>
    Private Sub CompArticulo()
        ' Returns True when an article is found; clsArt then holds it and its Codigo is the key
        ' saved with the price.
        If clsArt.CargarArtSondeo(txtArtCodigo.Text.Trim, False) Then
            lblArtNombre.Text = clsArt.Nombre
            lblArtNombre.ForeColor = Color.Navy
            modMain.SonidoLecturaOK()
            ' The article text is left as read here, because changing it would fire TextChanged
            ' and clear this flag again.
            blnArtValido = True
            txtPvp.Focus()
        Else
            lblArtNombre.Text = "EL ARTÍCULO NO EXISTE"
            lblArtNombre.ForeColor = Color.Red
            modMain.SonidoLecturaError()
            txtArtCodigo.SelectAll()
        End If
    End Sub

    Private Sub txtArtCodigo_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtArtCodigo.KeyPress
        Select Case e.KeyChar
            Case Chr(Keys.Enter)
                e.Handled = True
                If txtArtCodigo.Text <> Nothing Then CompArticulo()
            Case Chr(Keys.Tab)
                e.Handled = True
                ' Appending "-" fires TextChanged, so an article already confirmed has to be
                ' looked up again.
                txtArtCodigo.Text = txtArtCodigo.Text & "-"
                txtArtCodigo.SelectionStart = txtArtCodigo.Text.Length
        End Select
    End Sub

    Private Sub txtArtCodigo_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtArtCodigo.TextChanged
        ' Any edit after a successful lookup invalidates it, so Enter in the price field sends
        ' focus back to the article.
        blnArtValido = False
    End Sub

    Private Sub txtArtCodigo_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtArtCodigo.KeyDown
        If e.KeyCode = Keys.Escape Then
            BorrarPantalla()
            ' Clears the line and unlocks the company for a new one.
            txtEmpresa.Enabled = True
            txtEmpresa.Focus()
        End If
    End Sub

    Private Sub txtArtCodigo_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtArtCodigo.GotFocus
        ' Focus goes back to the company field until a known company has locked it; the scanner is
        ' on only while this field has focus.
        If txtEmpresa.Enabled Then
            txtEmpresa.Focus()
        Else
            txtArtCodigo.BackColor = Color.Yellow
            Laser.ScannerEnabled = True
        End If
    End Sub

    Private Sub txtArtCodigo_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtArtCodigo.LostFocus
        txtArtCodigo.BackColor = Color.White
        Laser.ScannerEnabled = False
    End Sub

    Private Sub txtPvp_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtPvp.KeyPress
        Dim cmdTmp As SQLite.SQLiteCommand = Nothing

        Select Case e.KeyChar
            ' A point is not limited to one here; Val stops at the second point, so "1.2.3" is
            ' saved as 1.2.
            Case ".", Chr(Keys.Back)
            Case Chr(Keys.Tab)
                e.Handled = True
                ' Tab cycles through the promotions and wraps to "---": with three loaded types
                ' the index runs 0, 1, 2, 3, 0.
                intUltProm = (intUltProm + 1) Mod udtProm.Length
                lblProm.Text = udtProm(intUltProm).Nombre
            Case Chr(Keys.Enter)
                e.Handled = True
                If Not blnArtValido Then
                    txtArtCodigo.Focus()
                    Exit Sub
                End If
                ' One row per article and company: the price is updated, or inserted the first time.
                Try
                    ' The row is keyed by article code, company and Cod_Plantilla 0; price and
                    ' promotion are overwritten, not summed, so the last reading wins.
                    cmdTmp = New SQLite.SQLiteCommand("UPDATE Cap_Sondeos SET Pvp = @Pvp, Prom = @Prom" & _
                        " WHERE Cod_Articulo = @Cod_Articulo AND Empresa = @Empresa AND Cod_Plantilla = 0", modMain.conAlrivan)
                    ' An empty price field gives Val 0, so 0 is saved.
                    cmdTmp.Parameters.AddWithValue("@Pvp", CDec(Val(txtPvp.Text)))
                    cmdTmp.Parameters.AddWithValue("@Prom", udtProm(intUltProm).Codigo)
                    cmdTmp.Parameters.AddWithValue("@Cod_Articulo", clsArt.Codigo.ToString)
                    cmdTmp.Parameters.AddWithValue("@Empresa", txtEmpresa.Text)
                    If cmdTmp.ExecuteNonQuery = 0 Then
                        cmdTmp.CommandText = "INSERT INTO Cap_Sondeos (Terminal, Cod_Articulo, Empresa, Pvp, Prom, Cod_Plantilla)" & _
                            " VALUES (@Terminal, @Cod_Articulo, @Empresa, @Pvp, @Prom, 0)"
                        ' Terminal is added only for the INSERT; the parameters of the UPDATE are
                        ' reused.
                        cmdTmp.Parameters.AddWithValue("@Terminal", If(strNSerial, String.Empty))
                        cmdTmp.ExecuteNonQuery()
                    End If
                Catch ex As SQLite.SQLiteException
                    MsgBox(ex.Message, MsgBoxStyle.Critical, "LorvaLia.NET")
                Finally
                    cmdTmp.Dispose()
                End Try
                ' The line and promotion are reset, and the company stays locked for the next
                ' article.
                BorrarPantalla()
                txtArtCodigo.Focus()
            Case Else
                If Not IsNumeric(e.KeyChar) Then e.Handled = True
        End Select
    End Sub

    Private Sub txtPvp_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtPvp.KeyDown
        If e.KeyCode = Keys.Escape Then
            ' Escape discards the price and promotion without saving.
            BorrarPantalla()
            txtArtCodigo.Focus()
        End If
    End Sub

    Private Sub Lectura(ByVal sender As velrara.datacapture.ScannerEngine) Handles Laser.GoodReadEvent
        Dim strCodigo As String = String.Empty

        Try : strCodigo = sender.BarcodeDataAsText
        Catch ex As Exception
            Exit Sub
        End Try

        If strCodigo <> Nothing Then
            ' Codes longer than 14 characters go through the EAN-128 parser; when it yields no
            ' article part, the field keeps its earlier text.
            If Len(strCodigo) > 14 Then
                clsEAN128 = New clsEAN128
                clsEAN128.EAN128 = strCodigo
                clsEAN128.devDatosEAN128()
                If clsEAN128.EANArticulo.Length > 0 Then txtArtCodigo.Text = clsEAN128.EANArticulo
            Else
                txtArtCodigo.Text = strCodigo
            End If
            ' Every non-empty read is looked up at once, because the scanner is enabled only while
            ' the article field has focus.
            If txtArtCodigo.Text.Length > 0 Then CompArticulo()
        End If
    End Sub

End Class
