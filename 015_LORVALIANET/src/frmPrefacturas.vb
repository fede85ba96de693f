''' <summary>
''' Captures pre-invoice lines on a handheld terminal by checking an article code and then saving
''' its units to Cap_Prefacturas. A code comes from the scanner event or from Enter in txtArtCodigo,
''' and either way it goes through CompArticulo. That method looks up the article, fills the labels
''' and sets bolArtValido before moving focus to txtUnidades. txtUnidades_GotFocus uses that flag to
''' send focus back when the article is not valid, and Enter in the units box inserts the row and
''' clears the screen. Load opens the database and reads the terminal serial, Closing disposes
''' Laser, and Closed closes the database.
''' </summary>
Public Class frmPrefacturas

    ''' <summary>
    ''' Terminal serial read once in Load and written as the Terminal column of every inserted row.
    ''' </summary>
    Dim strNSerial As String

    ''' <summary>
    ''' When set from Config in Load, the same code read twice in a row is rejected;
    ''' mstrCodBarraAnterior holds the last code read.
    ''' </summary>
    Dim mblnEvitarCodBarrasContinuos As Boolean
    Dim mstrCodBarraAnterior As String

    Dim clsArt As New clsArticulo
    Dim clsMed As New clsUMedida
    ''' <summary>
    ''' True only after a successful Cargar of an article not marked Baja; the units box refuses
    ''' focus while it is False.
    ''' </summary>
    Dim bolArtValido As Boolean

    Dim clsEAN128 As clsEAN128

    ''' <summary>
    ''' Looks up the typed or scanned code and shows measure, price, unit name and name, flagging
    ''' unknown or Baja articles in red.
    ''' </summary>
    Private Sub CompArticulo()
        Dim curPvp As Decimal = Nothing
        Dim strCodArt As String = Nothing

        Try

            bolArtValido = False

            ' Example: with the flag on, reading "123" and then "123" again gives the error and
            ' resets the previous code to "", so a third read of "123" is accepted.
            If mblnEvitarCodBarrasContinuos And mstrCodBarraAnterior = txtArtCodigo.Text.Trim Then
                SonidoLecturaError()
                mstrCodBarraAnterior = ""
                MsgBox("Error de lectura. Por favor, repita la captura.", MsgBoxStyle.Critical, "LorvaLia.NET")
                txtArtCodigo.Text = ""
                txtArtCodigo.Focus()
                Exit Sub
            End If
            ' Stored before the lookup, so an unknown code also counts as the previous read.
            mstrCodBarraAnterior = txtArtCodigo.Text.Trim

            If clsArt.Cargar(txtArtCodigo.Text.Trim) Then

                lblMedida.Text = Format(clsArt.Medida, "###0.000")
                lblPvp.Text = Format(clsArt.Pvp, "###0.00")

                If clsArt.UMedida > 0 Then
                    If clsMed.Cargar(clsArt.UMedida) Then
                        lblMedida.Text = lblMedida.Text & Space(1) & clsMed.Nombre
                    End If
                End If

                If clsArt.TipoBalanza > 0 Then
                    ' For TipoBalanza articles the box is overwritten with the article's own
                    ' Codigo, which is the value the Enter handler later inserts.
                    txtArtCodigo.Text = clsArt.Codigo.ToString
                End If

                If clsArt.Baja Then
                    lblArtNombre.Text = clsArt.Nombre & vbLf & "(NO AUTORIZADO)"
                    lblArtNombre.ForeColor = Color.Red
                    SonidoLecturaError()
                Else
                    lblArtNombre.Text = clsArt.Nombre
                    lblArtNombre.ForeColor = Color.Navy
                    SonidoLecturaOK()
                    bolArtValido = True
                End If

            Else

                lblArtNombre.Text = "EL ARTÍCULO NO EXISTE"
                lblArtNombre.ForeColor = Color.Red
                SonidoLecturaError()
                txtArtCodigo.Focus()

            End If

        Catch exsql As SQLite.SQLiteException
            MsgBox(exsql.Message, MsgBoxStyle.Critical, "LorvaLia.NET")
        Finally

        End Try
        ' Runs after the Try even on an SQL error, pre-filling units only when TipoBalanza and
        ' UnidadesBalanza are both positive.
        If clsArt.TipoBalanza > 0 And clsArt.UnidadesBalanza > 0 Then
            txtUnidades.Text = clsArt.UnidadesBalanza.ToString
        Else
            txtUnidades.Text = Nothing
        End If
        txtUnidades.Focus()

    End Sub

    Private Sub BorrarPantalla()
        txtArtCodigo.Text = Nothing
        lblArtNombre.Text = Nothing
        txtUnidades.Text = Nothing
        lblMedida.Text = Nothing
        lblPvp.Text = Nothing
    End Sub

    Private Sub txtUnidades_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtUnidades.LostFocus
        txtUnidades.BackColor = Color.White
    End Sub


    ''' <summary>
    ''' Allows digits, one dot, Backspace, Tab and Enter; any other key is discarded.
    ''' </summary>
    Private Sub txtUnidades_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtUnidades.KeyPress
        Dim cmd As SQLite.SQLiteCommand = Nothing
        Dim strSQL As String = Nothing

        Select Case e.KeyChar
            Case Chr(46)
                If InStr(txtUnidades.Text, ".") <> 0 Then
                    e.Handled = True
                End If
            ' Backspace has no branch body, so it is not marked handled and still edits the text.
            Case Chr(Keys.Back)
            Case Chr(Keys.Tab)
                ' Tab toggles a leading minus: "3" becomes "-3", and pressing again gives "3".
                e.Handled = True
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
                ' Needs numeric units and a non-empty code; the screen is cleared afterwards even
                ' when nothing was saved.
                If IsNumeric(txtUnidades.Text) And txtArtCodigo.Text <> Nothing Then
                    Try
                        strSQL = "INSERT INTO Cap_Prefacturas (Terminal, Cod_Articulo, Unidades) VALUES (@Terminal, @CodArticulo, @Unidades)"
                        cmd = New SQLite.SQLiteCommand(strSQL, conAlrivan)
                        cmd.Parameters.AddWithValue("@Terminal", strNSerial)
                        cmd.Parameters.AddWithValue("@CodArticulo", txtArtCodigo.Text.Trim)
                        ' Commas are turned into dots because Val only reads a dot as the decimal
                        ' separator, so "2,5" is stored as 2.5.
                        cmd.Parameters.AddWithValue("@Unidades", Val(Replace(txtUnidades.Text, ",", ".")))
                        cmd.ExecuteNonQuery()
                    Catch exsql As SQLite.SQLiteException
                        MsgBox(exsql.Message, MsgBoxStyle.Critical, "LorvaLia.NET")
                    Finally
                        cmd.Dispose()
                    End Try
                End If
                BorrarPantalla()
                txtArtCodigo.Focus()
            Case Else
                If Not IsNumeric(e.KeyChar) Then
                    e.Handled = True
                End If
        End Select

    End Sub

    ''' <summary>
    ''' Escape here discards the line and returns to the code box, while Escape in the code box
    ''' closes the form.
    ''' </summary>
    Private Sub txtUnidades_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtUnidades.KeyDown
        If e.KeyCode = Keys.Escape Then
            BorrarPantalla()
            txtArtCodigo.Focus()
        End If
    End Sub

    Private Sub txtUnidades_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtUnidades.GotFocus

        If bolArtValido Then
            txtUnidades.BackColor = Color.Yellow
        Else
            txtArtCodigo.Focus()
        End If

    End Sub

    Private Sub txtArtCodigo_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtArtCodigo.LostFocus
        txtArtCodigo.BackColor = Color.White
        ' The scanner is enabled only while the code box has focus, so reads cannot land while
        ' units are being typed.
        Laser.ScannerEnabled = False
    End Sub

    Private Sub txtArtCodigo_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtArtCodigo.KeyPress

        Select Case e.KeyChar
            Case Chr(Keys.Enter)
                e.Handled = True
                If txtArtCodigo.Text <> Nothing Then CompArticulo()
            Case Chr(Keys.Tab)
                e.Handled = True
                ' Tab appends a "-" to the code, giving a way to type that separator.
                txtArtCodigo.Text = txtArtCodigo.Text & "-"
                txtArtCodigo.SelectionStart = txtArtCodigo.Text.Length
        End Select
    End Sub

    Private Sub txtArtCodigo_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtArtCodigo.KeyDown
        If e.KeyCode = Keys.Escape Then
            Close()
        End If
    End Sub

    Private Sub txtArtCodigo_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtArtCodigo.GotFocus
        txtArtCodigo.BackColor = Color.Yellow
        Laser.ScannerEnabled = True
    End Sub

    Private Sub txtCaption_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtCaption.GotFocus
        ' Focus landing on txtCaption is pushed back to the code box.
        txtArtCodigo.Focus()
    End Sub

    Private Sub cmdSalir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSalir.Click
        Close()
    End Sub

    ''' <summary>
    ''' Handles a scanner read and ignores the read if getting its text throws.
    ''' </summary>
    Private Sub Lectura(ByVal sender As velrara.datacapture.ScannerEngine) Handles Laser.GoodReadEvent
        Dim str As String = String.Empty
        Try
            str = sender.BarcodeDataAsText
        Catch ex As Exception
            Exit Sub
        End Try
        If str <> Nothing Then

            ' Reads longer than 14 characters are parsed as EAN128 and only the article part is
            ' used; a 13-digit EAN-13 is used as read. If EANArticulo is empty, the box keeps its
            ' earlier text and that text is checked.
            If Len(str) > 14 Then
                clsEAN128 = New clsEAN128
                clsEAN128.EAN128 = str
                clsEAN128.devDatosEAN128()
                If clsEAN128.EANArticulo.Length > 0 Then txtArtCodigo.Text = clsEAN128.EANArticulo
            Else
                txtArtCodigo.Text = str
            End If

            If txtArtCodigo.Text.Length > 0 Then CompArticulo()

        End If

    End Sub

    Private Sub frmPrefacturas_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        clsArt = Nothing
        clsMed = Nothing
        clsEAN128 = Nothing

        ' Runs after Closing has already disposed Laser.
        CloseDatabase()

    End Sub

    Private Sub frmPrefacturas_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Laser.Dispose()
    End Sub

    Private Sub frmPrefacturas_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        OpenDatabase()

        ' Focus is set before the config and serial are read, so they must be loaded before any
        ' code is checked.
        txtArtCodigo.Focus()

        mblnEvitarCodBarrasContinuos = Config.Instance().EvitarCodBarrasContinuos

        Dim clsVelraRa As New clsVelrara
        strNSerial = clsVelraRa.DevNSerie
        clsVelraRa = Nothing
    End Sub

End Class
