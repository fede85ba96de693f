' Records returned-item quantities per article for this terminal. An article code arrives either
' typed into txtArtCodigo or from the Laser scanner's good-read event. CompArticulo then looks the
' article up, shows its name, measure, price and the units already accumulated in
' Cap_Devoluciones, and moves focus to txtUnidades. Pressing Enter there adds the typed quantity
' to this terminal's row for the article, inserting the row when no update matched, and then
' clears the screen. Load opens the database and reads the terminal serial used as the row key,
' and Closed closes the database, so every capture depends on Load having run first.
Imports System.Data.SQLite
Imports velrara.datacapture

Public Class frmDevoluciones

    Public Sub New()
        MyBase.New()

        'El Diseñador de Windows Forms requiere esta llamada.
        InitializeComponent()

        'Agregar cualquier inicialización después de la llamada a InitializeComponent()

    End Sub

    ''' <summary>
    ''' Terminal serial taken from clsVelrara.DevNSerie at Load. It is the Terminal key for every
    ''' update and insert.
    ''' </summary>
    Private strNSerial As String
    Private reqID As Integer
    Dim clsArt As New clsArticulo
    Dim clsMed As New clsUMedida
    ''' <summary>
    ''' Last code accepted by CompArticulo. It is used only when mblnEvitarCodBarrasContinuos is
    ''' set, which is read once from Config at Load.
    ''' </summary>
    Private mstrCodBarraAnterior As String
    Private mblnEvitarCodBarrasContinuos As Boolean
    Private clsEAN128 As clsEAN128

    ''' <summary>
    ''' Validates the current code, loads the article into clsArt, fills the display labels, and
    ''' totals Unidades from every Cap_Devoluciones row with that code. The total query has no
    ''' Terminal filter, so it adds up the rows of all terminals. Focus ends on txtUnidades in every
    ''' path except the repeated-read rejection.
    ''' </summary>
    Private Sub CompArticulo()
        Dim dbcQuery As SQLiteCommand
        Dim dbrDataReader As SQLiteDataReader
        Dim strSQL As String = Nothing
        Dim dcmAcum As Decimal = 0

        Try

            ' Rejects the same code read twice in a row, then clears the stored code. With the
            ' flag on, reading 123, 123, 123 gives: first accepted, second rejected, third
            ' accepted again.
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

            If clsArt.Cargar(txtArtCodigo.Text.Trim) Then

                txtAcum.Text = Nothing

                lblMedida.Text = Format(clsArt.Medida, "###0.000")
                lblPvp.Text = Format(clsArt.Pvp, "###0.00")

                If clsArt.UMedida > 0 AndAlso clsMed.Cargar(clsArt.UMedida) Then
                    lblMedida.Text = lblMedida.Text & Space(1) & clsMed.Nombre
                End If

                ' For scale articles the box is overwritten with the article's own code. The
                ' accumulated query and the later save then use that code rather than the text
                ' that was read.
                If (clsArt.TipoBalanza > 0) Then
                    txtArtCodigo.Text = clsArt.Codigo.ToString
                End If

                strSQL = "SELECT Unidades FROM Cap_Devoluciones WHERE Cod_Articulo = @CodArticulo"

                dbcQuery = New SQLiteCommand(strSQL, conAlrivan)
                dbcQuery.Parameters.AddWithValue("@CodArticulo", txtArtCodigo.Text.Trim)
                dbrDataReader = dbcQuery.ExecuteReader()

                ' With no matching rows the loop never runs, and the total shows 0.
                While dbrDataReader.Read

                    dcmAcum = dcmAcum + CDec(dbrDataReader.Item("Unidades"))

                End While

                dbrDataReader.Close()
                dbrDataReader.Dispose()
                dbcQuery.Dispose()

                txtAcum.Text = dcmAcum.ToString

                If clsArt.Baja Then
                    lblArtNombre.Text = clsArt.Nombre & ControlChars.Lf & "(NO AUTORIZADO)"
                    lblArtNombre.ForeColor = Color.Red
                    modMain.SonidoLecturaError()
                Else
                    lblArtNombre.Text = clsArt.Nombre

                    lblArtNombre.ForeColor = Color.Navy
                    modMain.SonidoLecturaOK()
                End If


            Else
                lblArtNombre.Text = "EL ARTÍCULO NO EXISTE"
                lblArtNombre.ForeColor = Color.Red
                modMain.SonidoLecturaError()

                ' Even for an unknown code the accumulated units are shown. Quantities saved
                ' earlier under that exact text stay visible.
                strSQL = "SELECT Unidades FROM Cap_Devoluciones WHERE Cod_Articulo = @CodArticulo"

                dbcQuery = New SQLiteCommand(strSQL, conAlrivan)
                dbcQuery.Parameters.AddWithValue("@CodArticulo", txtArtCodigo.Text.Trim)
                dbrDataReader = dbcQuery.ExecuteReader()

                While dbrDataReader.Read

                    dcmAcum = dcmAcum + CDec(dbrDataReader.Item("Unidades"))

                End While

                dbrDataReader.Close()
                dbrDataReader.Dispose()
                dbcQuery.Dispose()

                txtAcum.Text = dcmAcum.ToString
            End If

        Catch ex As SQLiteException
            MsgBox(ex.Message, MsgBoxStyle.Critical, "LorvaLia.NET")
        Finally

        End Try

        ' Sits outside the Try, so it also runs after a caught database error. When a scale
        ' article has a preset unit count, that count prefills the quantity; otherwise the box is
        ' cleared.
        If clsArt.TipoBalanza > 0 And clsArt.UnidadesBalanza > 0 Then
            txtUnidades.Text = clsArt.UnidadesBalanza.ToString
        Else
            txtUnidades.Text = Nothing
        End If

        txtUnidades.Focus()

    End Sub

    ''' <summary>
    ''' Enter runs the lookup only when the box has text. Tab is swallowed and appends a "-"
    ''' separator, with the cursor moved to the end.
    ''' </summary>
    Private Sub txtArtCodigo_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtArtCodigo.KeyPress
        Select Case e.KeyChar
            Case Chr(Keys.Enter)
                e.Handled = True
                If Me.txtArtCodigo.Text <> Nothing Then
                    CompArticulo()
                End If
            Case Chr(Keys.Tab)
                e.Handled = True
                Me.txtArtCodigo.Text = Me.txtArtCodigo.Text & "-"
                Me.txtArtCodigo.SelectionStart = txtArtCodigo.Text.Length

        End Select
    End Sub

    ''' <summary>
    ''' Filters quantity entry and saves on Enter. Digits and Backspace pass through, a second
    ''' decimal point is blocked, and every other character is discarded.
    ''' </summary>
    Private Sub txtUnidades_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtUnidades.KeyPress
        Dim dbcQuery As SQLiteCommand = Nothing
        Dim strSQL As String = Nothing

        Select Case e.KeyChar
            Case "."c
                ' InStr returns the position of the point, and any nonzero position counts as
                ' True, which blocks the key.
                If InStr(txtUnidades.Text, ".") Then
                    e.Handled = True
                End If
            Case Chr(Keys.Back) 'retroceso
            ' Tab toggles a leading minus sign so negative quantities can be entered. For example,
            ' "5" becomes "-5", and pressing Tab again gives "5".
            Case Chr(Keys.Tab)
                e.Handled = True
                If txtUnidades.Text.Trim.Length > 0 Then
                    If txtUnidades.Text.Trim.Substring(0, 1) = "-" Then
                        txtUnidades.Text = txtUnidades.Text.Substring(1)
                    Else
                        txtUnidades.Text = "-" & txtUnidades.Text
                    End If
                    txtUnidades.SelectionStart = txtUnidades.Text.Length
                End If
            Case Chr(13)
                e.Handled = True
                ' Saves only when the quantity is numeric and a code is present. Otherwise it
                ' falls straight through to clearing the screen.
                If IsNumeric(txtUnidades.Text) And Me.txtArtCodigo.Text <> Nothing Then
                    Try
                        ' The quantity is written into the SQL text with commas turned into dots,
                        ' so "2,5" becomes the literal 2.5. Only this terminal's row for the
                        ' article is incremented.
                        strSQL = "UPDATE Cap_Devoluciones SET Unidades = Unidades + " & Replace(txtUnidades.Text, ",", ".") & _
                                 " WHERE Terminal = @Terminal" & _
                                 " AND Cod_Articulo = @CodArticulo"
                        dbcQuery = New SQLiteCommand(strSQL, conAlrivan)
                        dbcQuery.Parameters.AddWithValue("@Terminal", strNSerial)
                        dbcQuery.Parameters.AddWithValue("@CodArticulo", txtArtCodigo.Text.Trim)

                        ' Zero affected rows means this terminal has no row for the article yet. A
                        ' new row is inserted that starts at the typed quantity.
                        If dbcQuery.ExecuteNonQuery() = 0 Then
                            strSQL = "INSERT INTO Cap_Devoluciones (Terminal, Cod_Articulo, Unidades)" & _
                                     " VALUES (@Terminal, @CodArticulo, " & Replace(txtUnidades.Text, ",", ".") & ")"
                            dbcQuery.Dispose()
                            dbcQuery = New SQLiteCommand(strSQL, conAlrivan)
                            dbcQuery.Parameters.AddWithValue("@Terminal", strNSerial)
                            dbcQuery.Parameters.AddWithValue("@CodArticulo", txtArtCodigo.Text.Trim)
                            dbcQuery.ExecuteNonQuery()
                        End If


                    Catch ex As System.Data.SQLite.SQLiteException
                        MsgBox(ex.Message, MsgBoxStyle.Critical, "LorvaLia.NET")
                    Finally
                        ' Disposes whichever command is current. The first command was already
                        ' disposed before it was replaced by the insert.
                        dbcQuery.Dispose()
                    End Try
                End If

                ' Runs whether or not the save succeeded, so a failed entry must be typed again.
                BorrarPantalla()
                txtArtCodigo.Focus()

            Case Else
                ' A digit key returns without setting Handled, so the character reaches the box.
                If IsNumeric(e.KeyChar) Then Exit Sub
                e.Handled = True
        End Select

    End Sub

    ''' <summary>
    ''' Releases the helper objects and closes the database connection opened in Load.
    ''' </summary>
    Private Sub frmDevoluciones_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        clsArt = Nothing
        clsMed = Nothing
        clsEAN128 = Nothing
        modMain.CloseDatabase()
    End Sub

    ''' <summary>
    ''' Closing fires before Closed, so the scanner is disposed before the database is closed.
    ''' </summary>
    Private Sub frmDevoluciones_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Me.Laser.Dispose()
    End Sub

    Private Sub frmDevoluciones_1_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Call modMain.OpenDatabase()
        Me.txtArtCodigo.Focus()

        mblnEvitarCodBarrasContinuos = Config.Instance().EvitarCodBarrasContinuos

        Dim AlrivanVelrara As New clsVelrara
        ' The helper is only needed to obtain the serial and is dropped straight away.
        strNSerial = AlrivanVelrara.DevNSerie
        AlrivanVelrara = Nothing

    End Sub
    Private Sub cmdSalir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSalir.Click
        Me.Close()
    End Sub

    Private Sub txtArtCodigo_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtArtCodigo.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Escape in the quantity box discards the entry without saving and returns to code entry.
    ''' </summary>
    Private Sub txtUnidades_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtUnidades.KeyDown
        If e.KeyCode = Keys.Escape Then
            BorrarPantalla()
            txtArtCodigo.Focus()
        End If
    End Sub

    Private Sub BorrarPantalla()
        Me.txtArtCodigo.Text = Nothing
        lblArtNombre.Text = Nothing
        txtUnidades.Text = Nothing
        txtAcum.Text = Nothing
        lblMedida.Text = Nothing
        lblPvp.Text = Nothing
    End Sub

    Private Sub txtUnidades_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtUnidades.GotFocus
        txtUnidades.BackColor = Color.Yellow
    End Sub

    Private Sub txtUnidades_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtUnidades.LostFocus
        txtUnidades.BackColor = Color.White
    End Sub

    Private Sub txtArtCodigo_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtArtCodigo.GotFocus
        Me.txtArtCodigo.BackColor = Color.Yellow
        ' The scanner is enabled only while the code box has focus. Scans made during quantity
        ' entry are therefore not delivered.
        Me.Laser.ScannerEnabled = True
    End Sub

    Private Sub txtArtCodigo_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtArtCodigo.LostFocus
        txtArtCodigo.BackColor = Color.White
        Me.Laser.ScannerEnabled = False
    End Sub

    ''' <summary>
    ''' Focus landing on this box is sent back to the code entry.
    ''' </summary>
    Private Sub txtCaption_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCaption.GotFocus
        Me.txtArtCodigo.Focus()
    End Sub


    Private Sub txtAcum_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtAcum.GotFocus
        Me.txtArtCodigo.Focus()
    End Sub

    ''' <summary>
    ''' Handles a scanner read. Reads longer than 14 characters are parsed by clsEAN128 and only the
    ''' article part is used; shorter reads are used as they are. If reading the text throws, the
    ''' scan is ignored.
    ''' </summary>
    Private Sub Lectura(ByVal sender As velrara.datacapture.ScannerEngine) Handles Laser.GoodReadEvent
        Dim barcode As String = String.Empty

        Try
            barcode = sender.BarcodeDataAsText
        Catch ex As Exception

            Exit Sub
        End Try


        If barcode <> Nothing Then
            If Len(barcode) > 14 Then
                Me.clsEAN128 = New clsEAN128
                Me.clsEAN128.EAN128 = barcode
                Me.clsEAN128.devDatosEAN128()
                ' When the parsed article part is empty, the box keeps its previous text. The
                ' lookup below then runs on that text if it is not empty.
                If Me.clsEAN128.EANArticulo.Length > 0 Then
                    txtArtCodigo.Text = Me.clsEAN128.EANArticulo
                End If
            Else
                txtArtCodigo.Text = CStr(barcode)
            End If

            If Me.txtArtCodigo.Text.Length > 0 Then
                CompArticulo()
            End If

        End If
    End Sub

End Class
