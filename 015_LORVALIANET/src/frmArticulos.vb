' Looks up an article by a typed or scanned code and shows its name, prices, stock and measure,
' with a sound for a good or bad result. Pressing Enter in the code box and a good scanner read
' both end in CompArticulo, and long scans first go through clsEAN128 to pull out an article code.
' While the code box holds text, F1 adds one unit to the Cap_Gestiones row for this terminal and
' article, and F2 inserts a Cap_Etiquetas row. Both start tmrBlink, which flashes a message until
' the code text changes. Load opens the database and stores the terminal serial used as the
' Terminal value, and Closed stops the timer and closes the database.
Imports velrara.datacapture
Imports System.Data.SQLite

Public Class frmArticulos
    ''' <summary>
    ''' The same two instances are reused for every lookup and are released when the form closes.
    ''' </summary>
    Dim clsArt As New clsArticulo
    Dim clsMed As New clsUMedida

    ''' <summary>
    ''' Loads the article by its trimmed code and fills the labels. An empty code returns early,
    ''' without touching the labels or the selection.
    ''' </summary>
    Private Sub CompArticulo()
        Dim lNoVenta As Boolean

        If txtArtCodigo.Text.Trim = String.Empty Then
            Exit Sub
        End If

        Try
            If clsArt.Cargar(txtArtCodigo.Text.Trim) = True Then
                lblCodigo.Text = clsArt.Codigo.ToString
                lblArtNombre.Text = clsArt.Nombre
                lblPvp.Text = Format(clsArt.PvpFicha, "###,##0.00")
                ' A promo price of zero means there is no promotion, so the label is blanked and
                ' its caption goes back to black.
                If clsArt.PvpFichaPromo = 0 Then
                    lblPvpPromo.Text = ""
                    labelPromo.ForeColor = Color.Black
                Else
                    lblPvpPromo.Text = Format(clsArt.PvpFichaPromo, "###,##0.00")
                    labelPromo.ForeColor = Color.Red
                End If
                lblStock.Text = Format(clsArt.Stock, "###,##0.00")
                ' For example, a Medida of 1.5 shows as "1.500", and the unit name is appended
                ' below only when UMedida is positive and that unit loads.
                lblMedida.Text = Format(clsArt.Medida, "###0.000")
                If clsArt.UMedida > 0 Then
                    If clsMed.Cargar(clsArt.UMedida) = True Then
                        lblMedida.Text = lblMedida.Text & Space(1) & clsMed.Nombre
                    End If

                End If
                ' For scale-type articles the box is rewritten with the stored code, so F1 and F2
                ' later use the article's own code rather than the scanned text. Setting Text also
                ' fires TextChanged.
                If clsArt.TipoBalanza > 0 Then
                    txtArtCodigo.Text = clsArt.Codigo.ToString
                End If

                ' With this parameter off, Bloqueo alone does not refuse the article; Baja refuses
                ' it either way.
                lNoVenta = DevParametros("Cap_OpcArticulosBloqCompra")
                If clsArt.Baja Or (lNoVenta And clsArt.Bloqueo) Then
                    lblCodigo.Text = clsArt.Codigo.ToString
                    lblArtNombre.Text = clsArt.Nombre & vbLf _
                                    & "(NO AUTORIZADO)"
                    lblArtNombre.ForeColor = Color.Red
                    SonidoLecturaError()
                Else
                    lblArtNombre.Text = clsArt.Nombre
                    lblArtNombre.ForeColor = Color.Navy
                    SonidoLecturaOK()
                End If
            Else
                ' Only the name label changes here, so the other labels keep what the previous
                ' lookup showed.
                lblArtNombre.Text = "EL ARTÍCULO NO EXISTE"
                lblArtNombre.ForeColor = Color.Red
                SonidoLecturaError()
            End If

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "LorvaLia.NET")
        End Try

        ' Runs after success, failure or an exception, so the next scan or typed code replaces the
        ' current one.
        txtArtCodigo.SelectAll()
    End Sub

    Private Sub txtArtCodigo_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtArtCodigo.KeyPress
        ' Chr(13) is the Enter key.
        If e.KeyChar = Chr(13) Then
            Call CompArticulo()
        End If
    End Sub

    Private Sub frmArticulos_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        clsArt = Nothing
        clsMed = Nothing
        tmrBlink.Enabled = False
        tmrBlink = Nothing
        clsEAN128 = Nothing

        ' Pairs with the OpenDatabase call made in Load.
        CloseDatabase()
    End Sub

    Private Sub frmArticulos_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        OpenDatabase()
        txtArtCodigo.Focus()
        ' Lets scanner reads arrive through GoodReadEvent in Lectura.
        Laser.ScannerEnabled = True
        Dim cDL As New clsVelrara
        ' Kept for the Terminal parameter of the F1 and F2 inserts and updates.
        strNSerial = cDL.DevNSerie
        cDL = Nothing
    End Sub

    Private Sub cmdSalir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSalir.Click
        Me.Close()
    End Sub

    Private Sub txtArtCodigo_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtArtCodigo.KeyDown
        If e.KeyCode = Keys.Escape Then Me.Close()
    End Sub

    Private Sub txtArtCodigo_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtArtCodigo.TextChanged
        ' Any edit hides the message and stops the blinking, so the message only refers to the
        ' code that was just processed.
        lblMsgEtiqueta.Visible = False
        tmrBlink.Enabled = False
    End Sub

    Private Sub txtArtCodigo_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtArtCodigo.GotFocus
        txtArtCodigo.BackColor = Color.Yellow
    End Sub

    Private Sub txtArtCodigo_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtArtCodigo.LostFocus
        txtArtCodigo.BackColor = Color.White
    End Sub

    Private Sub txtCaption_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtCaption.TextChanged
        'No eliminar. Necesario para que el "GetFocus" funcione
    End Sub

    Private Sub txtCaption_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtCaption.GotFocus
        ' Sends focus straight back to the code box.
        txtArtCodigo.Focus()
    End Sub

    Private Sub Lectura(ByVal sender As velrara.datacapture.ScannerEngine) Handles Laser.GoodReadEvent
        Dim sBarcode As String = String.Empty

        ' If the scan text cannot be read, a message is shown and the read is dropped.
        Try
            sBarcode = sender.BarcodeDataAsText
        Catch
            MessageBox.Show("Error reading string!")
            Exit Sub
        End Try

        If sBarcode <> Nothing Then
            ' Reads longer than 14 characters are parsed as EAN128 data. A 13-digit code goes
            ' straight into the box, while a 30-character read uses EANArticulo if it is non-empty
            ' and otherwise the raw text.
            If Len(sBarcode) > 14 Then
                clsEAN128 = New clsEAN128
                clsEAN128.EAN128 = sBarcode
                clsEAN128.devDatosEAN128()
                If clsEAN128.EANArticulo.Length > 0 Then
                    txtArtCodigo.Text = clsEAN128.EANArticulo
                Else
                    clsEAN128.EANArticulo = ""
                    txtArtCodigo.Text = sBarcode
                End If
            Else
                txtArtCodigo.Text = sBarcode
            End If

            If txtArtCodigo.Text.Length > 0 Then
                Call CompArticulo()
            End If
        End If

    End Sub

    Dim clsEAN128 As clsEAN128

    Private Sub frmArticulos_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress

    End Sub

    Private Sub frmArticulos_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp

        ' The function keys do nothing while the code box is empty.
        If txtArtCodigo.Text <> String.Empty Then

            If e.KeyCode = Keys.F1 Then
                Dim oCmd As New SQLiteCommand
                Try
                    oCmd.Connection = conAlrivan
                    oCmd.CommandText = "UPDATE Cap_Gestiones SET Unidades = Unidades + 1 " & _
                                        " WHERE Terminal = @Terminal AND Cod_Articulo = @CodArticulo"
                    ' A null serial becomes an empty string, so the parameter always has a value.
                    oCmd.Parameters.AddWithValue("@Terminal", If(strNSerial, String.Empty))
                    oCmd.Parameters.AddWithValue("@CodArticulo", txtArtCodigo.Text.Trim)
                    ' Update first, then insert when no row matched. Three F1 presses on a new
                    ' article insert Unidades 1, then raise it to 2 and then to 3.
                    If oCmd.ExecuteNonQuery() = 0 Then
                        oCmd.Dispose()
                        oCmd = New SQLiteCommand
                        oCmd.Connection = conAlrivan
                        oCmd.CommandText = "INSERT INTO Cap_Gestiones (Terminal, Cod_Articulo, Unidades) " & _
                                            "VALUES (@Terminal, @CodArticulo, 1)"
                        oCmd.Parameters.AddWithValue("@Terminal", If(strNSerial, String.Empty))
                        oCmd.Parameters.AddWithValue("@CodArticulo", txtArtCodigo.Text.Trim)
                        oCmd.ExecuteNonQuery()
                    End If

                    lblMsgEtiqueta.Text = " - Añadido a Gestión - "
                    lblMsgEtiqueta.Visible = True
                    tmrBlink.Enabled = True
                Catch ex As SQLiteException
                    MsgBox(ex.Message, MsgBoxStyle.Critical, "LorvaLia.NET::frmArticulos_KeyUp")
                Finally
                    oCmd.Dispose()
                End Try
            End If

            If e.KeyCode = Keys.F2 Then
                Dim oCmd As New SQLiteCommand

                Try
                    oCmd.Connection = conAlrivan
                    ' Unlike F1, this always inserts, so each F2 press adds its own row with
                    ' Unidades 1.
                    oCmd.CommandText = "INSERT INTO Cap_Etiquetas (Terminal, Cod_Articulo, Unidades) " & _
                                       "VALUES (@Terminal, @CodArticulo, 1)"
                    oCmd.Parameters.AddWithValue("@Terminal", If(strNSerial, String.Empty))
                    oCmd.Parameters.AddWithValue("@CodArticulo", txtArtCodigo.Text.Trim)
                    lblMsgEtiqueta.Text = " - Etiqueta Generada - "
                    oCmd.ExecuteNonQuery()
                    lblMsgEtiqueta.Visible = True
                    tmrBlink.Enabled = True
                Catch ex As SQLiteException
                    MsgBox(ex.Message, MsgBoxStyle.Critical, "LorvaLia.NET::frmArticulos_KeyPress")
                Finally
                    oCmd.Dispose()
                End Try
            End If

        End If

    End Sub

    Private strNSerial As String

    Private Sub tmrBlink_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrBlink.Tick
        ' Each tick toggles visibility, which keeps the message blinking until TextChanged turns
        ' the timer off.
        lblMsgEtiqueta.Visible = Not lblMsgEtiqueta.Visible
    End Sub

End Class
