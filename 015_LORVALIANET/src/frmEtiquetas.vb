' Captures label requests on a handheld scanner. An article code arrives either typed or from the
' scanner's read event, and CompArticulo looks it up, shows its price, measure and the units
' already recorded for it in Cap_Etiquetas, then moves focus to the units box. Pressing Enter in
' the units box inserts a row with the terminal serial, code and units, clears the screen and
' returns to the code box. Load opens the database and reads the device serial and the
' repeated-code setting, Closing disposes the scanner and Closed closes the database.
Imports System.Data.SQLite
Imports velrara.datacapture
Imports velrara.device

Public Class frmEtiquetas

    ''' <summary>
    ''' Device serial obtained in Load and written as Terminal on every insert, with an empty string
    ''' used when it is Nothing.
    ''' </summary>
    Private strNSerial As String
    Private reqID As Integer

    Private clsArt As New clsArticulo
    Private clsMed As New clsUMedida

    ''' <summary>
    ''' Last code looked up. Together with the flag below, the same code twice in a row is rejected,
    ''' and the memory is reset, so reads A, A, A give accept, error, accept.
    ''' </summary>
    Private mstrCodBarraAnterior As String
    Private mblnEvitarCodBarrasContinuos As Boolean

    ' ** Módulo EAN128
    Private clsEAN128 As clsEAN128

    ''' <summary>
    ''' Validates the current code, fills the labels and running total from the article and
    ''' Cap_Etiquetas, then always ends by preparing and focusing the units box unless the
    ''' repeated-code check exits first.
    ''' </summary>
    Private Sub CompArticulo()
        Dim com As SQLiteCommand
        Dim dL As SQLiteDataReader
        Dim dblUds As Decimal
        Dim strSql As String

        strSql = Nothing
        dblUds = 0
        com = Nothing
        dL = Nothing

        Try
            ' ** Comprobamos que no sea un código repetido
            If mblnEvitarCodBarrasContinuos And mstrCodBarraAnterior = txtArtCodigo.Text.Trim Then
                SonidoLecturaError()
                mstrCodBarraAnterior = ""
                MsgBox("Error de lectura. Por favor, repita la captura.", MsgBoxStyle.Critical, "LorvaLia.NET")
                txtArtCodigo.Text = ""
                txtArtCodigo.Focus()
                Exit Sub
            Else
                ' Stored even when the repeat check is disabled, so enabling it has an immediate
                ' reference value.
                mstrCodBarraAnterior = txtArtCodigo.Text.Trim
            End If

            If clsArt.Cargar(txtArtCodigo.Text.Trim) Then

                ' ** Obtenemos las uds. acumuladas
                txtAcum.Text = Nothing

                ' For example, Pvp 1234.5 shows as 1,234.50 and Medida 2.5 as 2.500, with
                ' separators following the device culture.
                lblPvp.Text = Format(clsArt.Pvp, "###,##0.00")
                lblMedida.Text = Format(clsArt.Medida, "###0.000")
                If clsArt.UMedida > 0 Then
                    ' ** Obtenemos la medida
                    If clsMed.Cargar(clsArt.UMedida) Then
                        lblMedida.Text = lblMedida.Text & Space(1) & clsMed.Nombre
                    End If
                End If

                If clsArt.TipoBalanza > 0 Then
                    ' ** Si el artículo se mide por peso,
                    ' ** cargamos en el campo de artículo
                    ' ** el código correspondiente
                    txtArtCodigo.Text = clsArt.Codigo.ToString
                End If

                ' ** Actualizamos las uds. acumuladas antes de insertar
                strSql = "SELECT Unidades FROM Cap_Etiquetas WHERE Cod_Articulo = @CodArticulo"
                com = New SQLiteCommand(strSql, conAlrivan)
                com.Parameters.AddWithValue("@CodArticulo", txtArtCodigo.Text.Trim)
                dL = com.ExecuteReader
                While dL.Read()
                    dblUds = dblUds + CType(dL.Item("Unidades"), Decimal)
                End While
                dL.Close()
                dL.Dispose()
                com.Dispose()
                txtAcum.Text = dblUds.ToString
                ' **

                If clsArt.Baja Then
                    lblArtNombre.Text = clsArt.Nombre & (ControlChars.Lf) & "(NO AUTORIZADO)"
                    lblArtNombre.ForeColor = Color.Red
                    SonidoLecturaError()
                Else
                    lblArtNombre.Text = clsArt.Nombre
                    lblArtNombre.ForeColor = Color.Navy
                    SonidoLecturaOK()
                End If
            Else
                lblArtNombre.Text = "EL ARTÍCULO NO EXISTE"
                lblArtNombre.ForeColor = Color.Red
                SonidoLecturaError()
            End If
        Catch ex As SQLiteException
            MsgBox(ex.Message, MsgBoxStyle.Critical, "LorvaLia.NET")
        Finally
            ' Cleans up when an exception skipped the disposal inside the Try.
            If dL IsNot Nothing Then
                dL.Close()
                dL.Dispose()
            End If
            If com IsNot Nothing Then
                com.Dispose()
            End If
        End Try

        ' For weighed articles with a configured quantity that quantity is proposed, otherwise the
        ' box is left empty so Enter falls back to 1.
        If clsArt.TipoBalanza > 0 And clsArt.UnidadesBalanza > 0 Then
            ' ** Si el artículo está marcado para
            ' ** medirse por peso
            txtUnidades.Text = clsArt.UnidadesBalanza.ToString
        Else
            txtUnidades.Text = Nothing
        End If
        txtUnidades.Focus()
    End Sub

    Private Sub txtArtCodigo_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtArtCodigo.KeyPress

        Select Case e.KeyChar
            ' Enter with a non-empty box triggers the lookup, and Handled stops the key from
            ' reaching the control.
            Case Chr(Keys.Enter)
                e.Handled = True
                If txtArtCodigo.Text <> Nothing Then
                    CompArticulo()
                End If
            ' Tab appends a hyphen and puts the caret at the end so typing continues after it.
            Case Chr(Keys.Tab)
                e.Handled = True
                ' ** Añadimos un guión
                txtArtCodigo.Text = txtArtCodigo.Text & "-"
                txtArtCodigo.SelectionStart = txtArtCodigo.Text.Length
        End Select

    End Sub

    Private Sub txtUnidades_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtUnidades.KeyPress
        Dim com As SQLiteCommand

        com = Nothing

        Select Case e.KeyChar
            Case Chr(Keys.Enter)
                ' ** Aunque esté vacío, pulsamos ENTER para
                ' ** registrar el valor por defecto, 1.
                e.Handled = True
                If txtUnidades.Text = String.Empty Then
                    ' An empty box counts as 1, so a bare Enter records one unit.
                    txtUnidades.Text = 1
                End If
                ' A zero quantity skips the insert, but the screen is still cleared below.
                If txtArtCodigo.Text <> Nothing And System.Convert.ToDecimal(txtUnidades.Text) <> 0 Then
                    Try
                        com = New SQLiteCommand
                        com.Connection = conAlrivan

                        com.CommandText = "INSERT INTO Cap_Etiquetas " & _
                                        "(Terminal, Cod_Articulo, Unidades) " & _
                                        "VALUES (@Terminal, @CodArticulo, @Unidades)"
                        com.Parameters.AddWithValue("@Terminal", If(strNSerial, String.Empty))
                        com.Parameters.AddWithValue("@CodArticulo", txtArtCodigo.Text.Trim)
                        ' Val only accepts a dot as decimal separator, so "2,5" becomes "2.5" and
                        ' yields 2.5 instead of 2.
                        com.Parameters.AddWithValue("@Unidades", Val(Replace(txtUnidades.Text, ",", ".")))
                        com.ExecuteNonQuery()
                    Catch ex As SQLiteException
                        MsgBox(ex.Message, MsgBoxStyle.Critical, "LorvaLia.NET::txtUnidades.Keypress")
                    Finally
                        com.Dispose()
                    End Try


                End If
                BorrarPantalla()
                txtArtCodigo.Focus()
            ' Listing Backspace here keeps it out of Case Else, where the IsNumeric test would
            ' swallow it.
            Case Chr(Keys.Back)
                ' ** Tiene que estar la primera, para salir
            Case Chr(Keys.Tab)
                e.Handled = True
            Case Else
                ' Any other non-numeric character is discarded.
                If Not IsNumeric(e.KeyChar) Then
                    e.Handled = True
                End If
        End Select

    End Sub

    ''' <summary>
    ''' Releases the helper objects and closes the connection opened in Load.
    ''' </summary>
    Private Sub frmEtiquetas_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Closed
        clsArt = Nothing
        clsMed = Nothing
        clsEAN128 = Nothing
        CloseDatabase()
    End Sub

    Private Sub frmEtiquetas_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        ' The scanner is released before the form finishes closing.
        Laser.Dispose()
    End Sub

    Private Sub frmEtiquetas_1_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        OpenDatabase()
        txtArtCodigo.Focus()
        ' Read once, so a configuration change takes effect the next time the form is opened.
        mblnEvitarCodBarrasContinuos = Config.Instance.EvitarCodBarrasContinuos

        With New clsVelrara
            strNSerial = .DevNSerie()
        End With

    End Sub

    Private Sub cmdSalir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSalir.Click
        Me.Close()
    End Sub

    Private Sub txtUnidades_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtUnidades.KeyDown
        ' Escape in the units box abandons the entry without inserting anything.
        If e.KeyCode = Keys.Escape Then
            BorrarPantalla()
            txtArtCodigo.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Clears every input and display field, ready for the next code.
    ''' </summary>
    Private Sub BorrarPantalla()
        txtArtCodigo.Text = Nothing
        lblArtNombre.Text = Nothing
        txtUnidades.Text = Nothing
        txtAcum.Text = Nothing
        lblMedida.Text = Nothing
        lblPvp.Text = Nothing
    End Sub

    Private Sub txtArtCodigo_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtArtCodigo.KeyDown
        ' ** Si presionamos ESC salimos de la dll.
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        End If
    End Sub

    Private Sub txtArtCodigo_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtArtCodigo.GotFocus
        txtArtCodigo.BackColor = System.Drawing.Color.Yellow
        ' The scanner is active only while the code box has focus, so reads always land in this
        ' field.
        Laser.ScannerEnabled = True
    End Sub

    Private Sub txtArtCodigo_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtArtCodigo.LostFocus
        txtArtCodigo.BackColor = System.Drawing.Color.White
        ' Moving to another field turns the scanner off again.
        Laser.ScannerEnabled = False
    End Sub

    Private Sub txtUnidades_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtUnidades.GotFocus
        txtUnidades.BackColor = System.Drawing.Color.Yellow
    End Sub

    Private Sub txtUnidades_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtUnidades.LostFocus
        txtUnidades.BackColor = System.Drawing.Color.White
    End Sub

    Private Sub txtCaption_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCaption.GotFocus
        ' Display-only field, so focus is sent back to the code box.
        txtArtCodigo.Focus()
    End Sub

    Private Sub txtAcum_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtAcum.GotFocus
        ' Display-only field, so focus is sent back to the code box.
        txtArtCodigo.Focus()
    End Sub

    ''' <summary>
    ''' Handles a good scanner read. Any failure reading the barcode text silently drops the read.
    ''' </summary>
    Private Sub Lectura(ByVal sender As velrara.datacapture.ScannerEngine) Handles Laser.GoodReadEvent

        Dim strLectura As String = String.Empty

        Try
            strLectura = sender.BarcodeDataAsText
        Catch exc As System.Exception
            Exit Sub
        End Try

        If strLectura <> Nothing Then
            ' Reads longer than 14 characters are parsed as EAN-128 to extract the article code,
            ' while shorter ones such as a 13-digit EAN are used as they are.
            If Len(strLectura) > 14 Then
                ' ** Si es un código EAN 128,
                ' ** obtenemos el código de artículo
                clsEAN128 = New clsEAN128
                clsEAN128.EAN128 = strLectura
                clsEAN128.devDatosEAN128()
                ' If parsing yields no article code, the box keeps its previous content.
                If clsEAN128.EANArticulo.Length > 0 Then
                    txtArtCodigo.Text = clsEAN128.EANArticulo
                End If
            Else
                txtArtCodigo.Text = strLectura
            End If
            ' The lookup runs on whatever the box now holds if it is non-empty.
            If txtArtCodigo.Text.Length > 0 Then
                CompArticulo()
            End If
        End If

    End Sub

End Class
