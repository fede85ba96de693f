' Captures liquidation entries on a scanner form. An article code is scanned or typed, looked up,
' given an expiry date and a quantity, and written to the Cap_Liquidaciones table in SQLite. A
' scan enters through Lectura, which parses long codes as EAN128 and fills the code box;
' CompArticulo then loads the article, decides whether it is a scale article and, when the EAN128
' carried an expiry date, fills year, month and day. Typed entry moves by Enter from the code box
' through year, month and day to units, and each box normalizes its own value; Enter in units
' fills defaults, refuses expired dates and saves. The code box's GotFocus must run before
' CompArticulo because it creates the clsEAN128 object CompArticulo reads, and Load opens the
' database and reads the terminal serial every save uses.
Imports System.Data.SQLite

Public Class frmLiquidaciones
    ''' <summary>
    ''' Terminal serial read in Load and written to the Terminal column of every saved row, with an
    ''' empty string used when it is Nothing.
    ''' </summary>
    Private strNSerial As String
    Private reqID As Integer
    Dim clsArt As New clsArticulo
    Dim clsMed As New clsUMedida
    ''' <summary>
    ''' Last code accepted by CompArticulo, compared with the next code when consecutive repeated
    ''' reads are blocked.
    ''' </summary>
    Private mstrCodBarraAnterior As String
    Private mblnEvitarCodBarrasContinuos As Boolean
    ''' <summary>
    ''' Recreated each time the code box gains focus, so an expiry date parsed from one scan does
    ''' not carry over to the next article.
    ''' </summary>
    Dim clsEAN128 As clsEAN128 'clase para tratar los codigos EAN128
    ''' <summary>
    ''' Scale data copied from the article in CompArticulo and written only by the INSERT for scale
    ''' articles; zero and False when the article is not a scale article.
    ''' </summary>
    Private decImporteBal As Decimal
    Private decPesoBal As Decimal
    Private bolBalanza As Boolean
    ''' <summary>
    ''' The code as scanned for a scale article, kept because the code box is overwritten with the
    ''' article's own code.
    ''' </summary>
    Private strEanBalanza As String
    ''' <summary>
    ''' 1 when the article has an ImporteBal, 2 when it only has a PesoBal, 0 otherwise; saved as
    ''' EsBal.
    ''' </summary>
    Private byteTipoBal As Byte

    ''' <summary>
    ''' Looks up the article in the code box, shows price, measure and name with a sound, sets the
    ''' scale state the save reads, and fills or clears the date boxes depending on whether the last
    ''' scan was an EAN128 with an expiry date. Focus ends on units when the date came from the scan
    ''' and on the year box otherwise.
    ''' </summary>
    Private Sub CompArticulo()
        Dim sMsg As String = Nothing

        '-- Evitar lecturas continuos del código de barra
        Try
            ' Example with the flag on: reading the same code twice in a row rejects the second
            ' read; because the stored code is then blanked, a third read of that code is
            ' accepted.
            If mblnEvitarCodBarrasContinuos And mstrCodBarraAnterior = txtArtCodigo.Text.Trim Then
                SonidoLecturaError()
                '-- Poner el código de barra como inválido para no permitir su captura
                mstrCodBarraAnterior = ""
                MsgBox("Error de lectura. Por favor, repita la captura.", MsgBoxStyle.Critical, "LorvaLia.NET")
                txtArtCodigo.Text = ""
                txtArtCodigo.Focus()
                Exit Sub
            Else
                mstrCodBarraAnterior = txtArtCodigo.Text.Trim
            End If

            ' Cargar reports whether the article was found; labels are filled only then.
            If clsArt.Cargar(txtArtCodigo.Text.Trim) Then
                lblPvp.Text = Format(clsArt.Pvp, "###,##0.00")
                lblMedida.Text = Format(clsArt.Medida, "###0.000")

                If clsArt.UMedida > 0 Then
                    If clsMed.Cargar(clsArt.UMedida) Then
                        lblMedida.Text = lblMedida.Text & Space(1) & clsMed.Nombre
                    End If
                End If

                ' For scale articles the scanned code can differ from the article code, so the
                ' scanned text goes to strEanBalanza and the box is replaced with clsArt.Codigo,
                ' which is what the save writes as Cod_Articulo.
                If clsArt.TipoBalanza > 0 Then
                    strEanBalanza = Me.txtArtCodigo.Text.Trim
                    Me.txtArtCodigo.Text = clsArt.Codigo.ToString
                Else
                    strEanBalanza = String.Empty
                End If

                ' An article with Baja set is still shown and the save path does not check it; the
                ' red label and error sound are the only marks.
                If clsArt.Baja Then
                    lblArtNombre.Text = clsArt.Nombre & vbLf & "(NO AUTORIZADO)"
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
        End Try

        ' Runs after the Try, so scale state is recomputed on every lookup. A scale article with
        ' an amount is type 1 even when it also has a weight, and its units are fixed at 1.
        If clsArt.TipoBalanza > 0 And (clsArt.ImporteBal > 0 Or clsArt.PesoBal > 0) Then
            Me.txtUnidades.Text = "1"
            Me.decImporteBal = clsArt.ImporteBal
            Me.decPesoBal = clsArt.PesoBal
            Me.bolBalanza = True

            If clsArt.ImporteBal > 0 Then
                Me.byteTipoBal = 1
            Else
                Me.byteTipoBal = 2
            End If
        Else
            ' CStr(Nothing) leaves the box empty and CDec(Nothing) gives zero, so a later save of
            ' this article takes the UPDATE/INSERT path.
            Me.txtUnidades.Text = CStr(Nothing)
            Me.decImporteBal = CDec(Nothing)
            Me.decPesoBal = CDec(Nothing)
            Me.bolBalanza = False
            Me.byteTipoBal = 0
        End If

        ' EANArticulo is non-empty only when Lectura parsed an EAN128 since the code box last
        ' gained focus.
        If Me.clsEAN128.EANArticulo <> "" Then
            ' Keeps the last two digits of the year, so 2027 gives "27", matching the two-digit
            ' year box.
            Me.txtAnio.Text = Me.clsEAN128.FechaCaducidad.Year.ToString.Substring(2, 2)
            ' Month and day are zero-padded, e.g. 7 becomes "07", the same form the typed path
            ' produces and the save writes as Mes and Dia.
            If Me.clsEAN128.FechaCaducidad.Month <= 9 Then
                Me.txtMes.Text = "0" & Me.clsEAN128.FechaCaducidad.Month.ToString
            Else
                Me.txtMes.Text = Me.clsEAN128.FechaCaducidad.Month.ToString
            End If
            If Me.clsEAN128.FechaCaducidad.Day <= 9 Then
                Me.txtDia.Text = "0" & Me.clsEAN128.FechaCaducidad.Day.ToString
            Else
                Me.txtDia.Text = Me.clsEAN128.FechaCaducidad.Day.ToString
            End If
            ' Shows the days to expiry and moves focus to units, skipping the manual date boxes.
            Me.ValidarFechaCadEAN128()
            Me.txtUnidades.Focus()
        Else
            Me.txtAnio.Text = CStr(Nothing)
            Me.txtMes.Text = CStr(Nothing)
            Me.txtDia.Text = CStr(Nothing)
            Me.txtAnio.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Enter looks up the article; Tab is swallowed and appends a hyphen instead.
    ''' </summary>
    Private Sub txtArtCodigo_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtArtCodigo.KeyPress
        Select Case e.KeyChar
            Case ControlChars.Cr
                e.Handled = True

                ' An empty box is ignored so no lookup runs on a bare Enter.
                If Me.txtArtCodigo.Text <> CStr(Nothing) Then CompArticulo()

            Case ControlChars.Tab
                '--- anularlo, para que no actue como botón default
                e.Handled = True
                Me.txtArtCodigo.Text = Me.txtArtCodigo.Text & "-"
                ' The caret moves to the end so typing continues after the hyphen.
                Me.txtArtCodigo.SelectionStart = Me.txtArtCodigo.Text.Length

        End Select
    End Sub

    ''' <summary>
    ''' Enter fills blank fields with defaults, refuses dates before today, then saves and clears
    ''' the screen for the next article. Other keys are filtered so only characters IsNumeric
    ''' accepts, plus backspace, reach the box.
    ''' </summary>
    Private Sub txtUnidades_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtUnidades.KeyPress
        Dim cmd As SQLiteCommand = Nothing
        Dim bolCaducado As Boolean = False 'controla si la fecha se ha informado mal

        Select Case e.KeyChar
            Case ControlChars.Back

            Case ControlChars.Tab
                '--- lo anulo para que no actue como botón default
                e.Handled = True

            Case ControlChars.Cr
                '--- no quiero el sonido windows, normalmente al pulsa INTRO
                e.Handled = True
                '-- SI la unidades son vacías, poner 1 por defecto
                If Me.txtUnidades.Text = String.Empty Then Me.txtUnidades.Text = 1

                ' Blank month and year default to the current ones as two-digit text, the same
                ' form the month and year boxes produce.
                If Me.txtMes.Text = String.Empty Then Me.txtMes.Text = Now.ToString("MM")

                If Me.txtAnio.Text = String.Empty Then Me.txtAnio.Text = Now.ToString("yy")


                '-- si no ha informado el día, poner el último día del mes
                If Me.txtDia.Text = String.Empty Then
                    ' DateSerial with day 0 of the following month returns the last day of the
                    ' given month: month "04" gives 30, month "02" of a leap year gives 29.
                    Dim dtmF As Date = DateSerial(Integer.Parse(txtAnio.Text.Trim), Integer.Parse(txtMes.Text.Trim), 1)
                    Dim dttmpF As Date = DateSerial(Year(dtmF), Month(dtmF) + 1, 0)
                    Me.txtDia.Text = dttmpF.ToString("dd")
                End If

                '-- Si la fecha es menor que hoy, avisar y no guardar
                Dim dtm As Date = DateSerial(Integer.Parse(Me.txtAnio.Text.Trim), Integer.Parse(Me.txtMes.Text.Trim), Integer.Parse(Me.txtDia.Text.Trim))

                ' A date equal to today is accepted; only earlier dates block the save, and the
                ' screen is then left as is so the date can be corrected.
                If dtm < Now.Date Then
                    bolCaducado = True
                    MsgBox("Fecha no Admitida. Artículo Caducado.", MsgBoxStyle.Critical, "LorvaLia.NET")
                Else
                    '-- Salvaguarda, para evitar que salten errores de SQL en caso de datos incorrectos
                    If Me.txtArtCodigo.Text <> CStr(Nothing) And Convert.ToDecimal(Me.txtUnidades.Text) <> 0 And Not bolCaducado Then
                        Try
                            ' Scale articles always INSERT a new row with Unidades 1 and the scale
                            ' data, so each weighed label stays a separate row; other articles add
                            ' to an existing row for the same terminal, article and date.
                            If bolBalanza Then
                                cmd = New SQLiteCommand
                                cmd.Connection = conAlrivan
                                cmd.CommandText = "INSERT INTO Cap_Liquidaciones (Terminal, Cod_Articulo, Anio, Mes, Dia, Unidades, ImporteBal, PesoBal, EsBal, EANBalanza) VALUES (@Terminal, @CodArticulo, @Anio, @Mes, @Dia, 1, @ImporteBal, @PesoBal, @EsBal, @EANBalanza)"
                                cmd.Parameters.AddWithValue("@Terminal", If(Me.strNSerial, String.Empty))
                                cmd.Parameters.AddWithValue("@CodArticulo", Me.txtArtCodigo.Text.Trim)
                                cmd.Parameters.AddWithValue("@Anio", Me.txtAnio.Text.Trim)
                                cmd.Parameters.AddWithValue("@Mes", Me.txtMes.Text.Trim)
                                cmd.Parameters.AddWithValue("@Dia", Me.txtDia.Text.Trim)
                                cmd.Parameters.AddWithValue("@ImporteBal", Me.decImporteBal)
                                cmd.Parameters.AddWithValue("@PesoBal", Me.decPesoBal)
                                cmd.Parameters.AddWithValue("@EsBal", Me.byteTipoBal)
                                cmd.Parameters.AddWithValue("@EANBalanza", If(Me.strEanBalanza, String.Empty))
                                cmd.ExecuteNonQuery()
                            Else
                                cmd = New SQLiteCommand
                                cmd.Connection = conAlrivan
                                ' Units accumulate: capturing the same article with the same date
                                ' twice, 3 and then 2 units, leaves one row holding 5.
                                cmd.CommandText = "UPDATE Cap_Liquidaciones SET Unidades = Unidades + @Unidades WHERE Terminal = @Terminal AND Cod_Articulo = @CodArticulo AND Anio = @Anio AND Mes = @Mes AND Dia = @Dia"
                                cmd.Parameters.AddWithValue("@Unidades", Convert.ToDecimal(Me.txtUnidades.Text))
                                cmd.Parameters.AddWithValue("@Terminal", If(Me.strNSerial, String.Empty))
                                cmd.Parameters.AddWithValue("@CodArticulo", Me.txtArtCodigo.Text.Trim)
                                cmd.Parameters.AddWithValue("@Anio", Me.txtAnio.Text.Trim)
                                cmd.Parameters.AddWithValue("@Mes", Me.txtMes.Text.Trim)
                                cmd.Parameters.AddWithValue("@Dia", txtDia.Text.Trim)
                                ' No row matched, so this is the first capture of that key and a
                                ' row is inserted with the entered units. The first command is
                                ' disposed before being replaced because the Finally only disposes
                                ' the last one.
                                If cmd.ExecuteNonQuery() = 0 Then
                                    cmd.Dispose()
                                    cmd = New SQLiteCommand
                                    cmd.Connection = conAlrivan
                                    cmd.CommandText = "INSERT INTO Cap_Liquidaciones (Terminal, Cod_Articulo, Anio, Mes, Dia, Unidades) VALUES (@Terminal, @CodArticulo, @Anio, @Mes, @Dia, @Unidades)"
                                    cmd.Parameters.AddWithValue("@Terminal", If(Me.strNSerial, String.Empty))
                                    cmd.Parameters.AddWithValue("@CodArticulo", Me.txtArtCodigo.Text.Trim)
                                    cmd.Parameters.AddWithValue("@Anio", Me.txtAnio.Text.Trim)
                                    cmd.Parameters.AddWithValue("@Mes", Me.txtMes.Text.Trim)
                                    cmd.Parameters.AddWithValue("@Dia", Me.txtDia.Text.Trim)
                                    cmd.Parameters.AddWithValue("@Unidades", Convert.ToDecimal(Me.txtUnidades.Text))
                                    cmd.ExecuteNonQuery()
                                End If
                            End If
                        Catch ex As SQLiteException
                            ' The error is shown, but the screen is still cleared below, so the
                            ' entry must be typed again.
                            MsgBox(ex.Message, MsgBoxStyle.Critical, "LorvaLia.NET::txtUnidades.Keypress")
                        Finally
                            If Not cmd Is Nothing Then
                                cmd.Dispose()
                            End If
                        End Try
                    End If

                    ' Reached after a save attempt or when the guard skipped it, e.g. zero units;
                    ' either way the form returns to the code box.
                    BorrarPantalla()
                    Me.txtArtCodigo.Focus()
                End If

            Case Else
                ' Keys IsNumeric rejects are discarded, keeping letters out of the quantity.
                If Not IsNumeric(e.KeyChar) Then
                    e.Handled = True
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Releases the helper objects and closes the database opened in Load.
    ''' </summary>
    Private Sub frmLiquidaciones_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        clsArt = Nothing
        clsMed = Nothing
        Me.clsEAN128 = Nothing
        CloseDatabase()
    End Sub

    Private Sub frmLiquidaciones_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' Closing runs before Closed, so the scanner is disposed while the form still exists.
        Laser.Dispose()
    End Sub

    Private Sub frmLiquidaciones_1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        OpenDatabase()
        ' Focusing the code box fires its GotFocus, which creates clsEAN128 and enables the
        ' scanner before any read can arrive.
        Me.txtArtCodigo.Focus()

        '-- Evitar codigos de barra continuos
        mblnEvitarCodBarrasContinuos = Config.Instance.EvitarCodBarrasContinuos

        '-- obtener el número de serie
        Dim clsDL As New clsVelrara
        ' DevNSerie supplies the serial that keys every row this form saves.
        strNSerial = clsDL.DevNSerie
        clsDL = Nothing
    End Sub

    Private Sub cmdSalir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSalir.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Escape in units abandons the current entry without saving.
    ''' </summary>
    Private Sub txtUnidades_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtUnidades.KeyDown
        Select Case e.KeyCode
            Case Keys.Escape
                BorrarPantalla()
                Me.txtArtCodigo.Focus()
        End Select
    End Sub

    ''' <summary>
    ''' Clears entry fields and labels only; scale state, strEanBalanza and the last accepted code
    ''' stay until the next CompArticulo, so with repeated reads blocked, scanning the same code
    ''' right after saving is rejected once.
    ''' </summary>
    Private Sub BorrarPantalla()
        Me.txtArtCodigo.Text = CStr(Nothing)
        Me.lblArtNombre.Text = CStr(Nothing)
        Me.txtUnidades.Text = CStr(Nothing)
        Me.txtAnio.Text = CStr(Nothing)
        Me.txtMes.Text = CStr(Nothing)
        Me.txtDia.Text = CStr(Nothing)
        Me.lblMedida.Text = CStr(Nothing)
        Me.lblPvp.Text = CStr(Nothing)
        Me.lblCaduca.Text = CStr(Nothing)
    End Sub

    Private Sub txtArtCodigo_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtArtCodigo.KeyDown
        Select Case e.KeyCode
            Case Keys.Escape 'Cerrar el formulario
                Me.Close()
        End Select

    End Sub

    ''' <summary>
    ''' Each time the code box gains focus a fresh clsEAN128 is created with an empty EANArticulo
    ''' and the scanner is turned on; LostFocus turns it off, so reads arrive only while this box is
    ''' active.
    ''' </summary>
    Private Sub txtArtCodigo_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtArtCodigo.GotFocus
        Me.txtArtCodigo.BackColor = System.Drawing.Color.Yellow

        Me.clsEAN128 = New clsEAN128
        Me.clsEAN128.EANArticulo = ""
        Me.Laser.ScannerEnabled = True
    End Sub

    Private Sub txtArtCodigo_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtArtCodigo.LostFocus
        Me.txtArtCodigo.BackColor = System.Drawing.Color.White

        Me.Laser.ScannerEnabled = False
    End Sub

    ''' <summary>
    ''' Yellow marks the active box and white restores it; the same pair repeats for each date box.
    ''' </summary>
    Private Sub txtUnidades_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtUnidades.GotFocus
        Me.txtUnidades.BackColor = System.Drawing.Color.Yellow
    End Sub

    Private Sub txtUnidades_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtUnidades.LostFocus
        Me.txtUnidades.BackColor = System.Drawing.Color.White
    End Sub

    Private Sub txtDia_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtDia.GotFocus
        Me.txtDia.BackColor = System.Drawing.Color.Yellow
    End Sub

    Private Sub txtDia_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtDia.LostFocus
        Me.txtDia.BackColor = System.Drawing.Color.White
    End Sub

    Private Sub txtMes_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtMes.GotFocus
        Me.txtMes.BackColor = System.Drawing.Color.Yellow
    End Sub

    Private Sub txtMes_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtMes.LostFocus
        Me.txtMes.BackColor = System.Drawing.Color.White
    End Sub

    Private Sub txtAnio_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtAnio.GotFocus
        Me.txtAnio.BackColor = System.Drawing.Color.Yellow
    End Sub

    Private Sub txtAnio_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtAnio.LostFocus
        Me.txtAnio.BackColor = System.Drawing.Color.White
    End Sub

    ''' <summary>
    ''' Redirects focus so the caption box never keeps it and the scanner stays enabled.
    ''' </summary>
    Private Sub txtCaption_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCaption.GotFocus
        Me.txtArtCodigo.Focus()
    End Sub

    Private Sub txtAcum_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.txtArtCodigo.Focus()
    End Sub

    ''' <summary>
    ''' Handles a good read from the scanner. Codes longer than 14 characters are parsed as EAN128
    ''' and the box gets the article part; shorter codes go in as read. CompArticulo then runs as if
    ''' Enter had been pressed.
    ''' </summary>
    Private Sub Lectura(ByVal sender As velrara.datacapture.ScannerEngine) Handles Laser.GoodReadEvent
        Dim strDatos As String = String.Empty

        Try
            ' A failure reading the text drops the read without changing the screen.
            strDatos = sender.BarcodeDataAsText
        Catch ex As Exception
            Exit Sub
        End Try

        If strDatos <> CStr(Nothing) Then
            '--- a veces devuelve null!!!
            If Len(strDatos) > 14 Then
                '--- es código EAN128
                Me.clsEAN128.EAN128 = strDatos
                Me.clsEAN128.devDatosEAN128()
                ' When parsing yields no article part, the box keeps its previous text.
                If Me.clsEAN128.EANArticulo.Length > 0 Then Me.txtArtCodigo.Text = Me.clsEAN128.EANArticulo
            Else
                '--- es código normal
                Me.txtArtCodigo.Text = strDatos
            End If
            ' Empty box means nothing usable arrived, so no lookup runs.
            If Me.txtArtCodigo.Text.Length > 0 Then CompArticulo()
        End If
    End Sub

    ''' <summary>
    ''' Enter keeps the two-digit year between the current year and 29: with the current year "25",
    ''' typing "20" becomes "25" and "45" becomes "29"; a blank box becomes the current year.
    ''' </summary>
    Private Sub txtAnio_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtAnio.KeyPress
        Select Case e.KeyChar
            Case ControlChars.Back

            Case ControlChars.Tab
                '--- lo anulo para que no actue como botón default
                e.Handled = True

            Case ControlChars.Cr
                '--- no quiero el sonido windows, normalmente al pulsa INTRO
                e.Handled = True

                '-- Comprobar el año
                If Me.txtAnio.Text = String.Empty Then
                    '-- El año en blanco, poner el año corriente
                    Me.txtAnio.Text = Now.ToString("yy")
                ElseIf Integer.Parse(Me.txtAnio.Text) < Integer.Parse(Now.ToString("yy")) Then
                    '-- Si el dato informado es inferior al año corriente, poner el año actual
                    Me.txtAnio.Text = Now.ToString("yy")
                ElseIf Integer.Parse(Me.txtAnio.Text) > 29 Then
                    '-- Si el año es superior a 2029, poner el 2029
                    Me.txtAnio.Text = CStr(29)
                End If

                '-- Ir al campo del mes
                Me.txtMes.Focus()

            Case Else
                If Not IsNumeric(e.KeyChar) Then
                    e.Handled = True
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Enter defaults a blank month to the current one or normalizes typed text: "0" or "00"
    ''' becomes "01", "7" becomes "07", "15" becomes "12".
    ''' </summary>
    Private Sub txtMes_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtMes.KeyPress
        Select Case e.KeyChar
            Case ControlChars.Back

            Case Chr(9)
                '--- lo anulo para que no actue como botón default
                e.Handled = True
            Case ControlChars.Cr
                e.Handled = True

                If Me.txtMes.Text = String.Empty Then
                    Me.txtMes.Text = Now.ToString("MM")
                Else
                    '-- normalizarlo
                    If Integer.Parse(Me.txtMes.Text) = 0 Then
                        Me.txtMes.Text = "01"
                    ElseIf Len(Me.txtMes.Text) < 2 Then
                        Me.txtMes.Text = "0" & Me.txtMes.Text
                    ElseIf Integer.Parse(Me.txtMes.Text) > 12 Then
                        Me.txtMes.Text = "12"
                    End If

                    Me.txtDia.Focus()
                End If

            Case Else
                If Not IsNumeric(e.KeyChar) Then
                    e.Handled = True
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Enter finds the month's last day, fills or clamps the day, and shows days to expiry before
    ''' moving to units; the year and month boxes must already hold numbers or Integer.Parse throws.
    ''' </summary>
    Private Sub txtDia_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtDia.KeyPress
        Select Case e.KeyChar
            Case ControlChars.Back

            Case Chr(9)
                '--- lo anulo para que no actue como botón default
                e.Handled = True
            Case ControlChars.Cr
                e.Handled = True
                'determinar el último día del mes
                Dim dtm As DateTime = DateSerial(Integer.Parse(Me.txtAnio.Text.Trim), Integer.Parse(Me.txtMes.Text.Trim), 1)

                Dim dttmp As Date
                Dim lngDias As Long
                Dim strDias As String
                Dim strUltDia As String

                ' Day 0 of the next month is the last day of this one, e.g. month "04" gives "30".
                dttmp = DateSerial(Year(dtm), Month(dtm) + 1, 0)
                strUltDia = dttmp.ToString("dd")

                If Me.txtDia.Text = String.Empty Then
                    '-- devolver el último día del mes
                    Me.txtDia.Text = strUltDia
                Else
                    'normalizarlo
                    If Integer.Parse(Me.txtDia.Text) = 0 Then
                        Me.txtDia.Text = "01"
                    ElseIf Len(Me.txtDia.Text) < 2 Then
                        Me.txtDia.Text = "0" & Me.txtDia.Text
                    ElseIf Integer.Parse(Me.txtDia.Text) > CInt(strUltDia) Then
                        Me.txtDia.Text = strUltDia
                    End If
                End If

                dtm = DateSerial(Integer.Parse(Me.txtAnio.Text.Trim), Integer.Parse(Me.txtMes.Text.Trim), Integer.Parse(Me.txtDia.Text.Trim))

                '-- analizar si el artículo está caducado
                If dtm < Now.Date Then
                    Me.lblCaduca.Text = "El artículo está caducado"
                Else
                    ' DateDiff from expiry to today is zero or negative here; negating and adding
                    ' one counts today: expiring today gives "1 Día", two days ahead gives "3
                    ' Días".
                    lngDias = DateDiff(DateInterval.Day, dtm, Now.Date) * -1 + 1

                    If lngDias = 1 Then
                        strDias = " Día"
                    Else
                        strDias = " Días"
                    End If

                    Me.lblCaduca.Text = "Caduca en " & lngDias.ToString & strDias
                End If

                Me.txtUnidades.Focus()

            Case Else
                If Not IsNumeric(e.KeyChar) Then
                    e.Handled = True
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Escape in any date box abandons the entry and returns to the code box, as in the units box.
    ''' </summary>
    Private Sub txtAnio_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtAnio.KeyDown
        Select Case e.KeyCode
            Case Keys.Escape
                BorrarPantalla()
                Me.txtArtCodigo.Focus()
        End Select
    End Sub

    Private Sub txtMes_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtMes.TextChanged

    End Sub

    Private Sub txtMes_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtMes.KeyDown
        Select Case e.KeyCode
            Case Keys.Escape
                BorrarPantalla()
                Me.txtArtCodigo.Focus()
        End Select
    End Sub

    Private Sub txtDia_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtDia.KeyDown
        Select Case e.KeyCode
            Case Keys.Escape
                BorrarPantalla()
                Me.txtArtCodigo.Focus()
        End Select
    End Sub

    ''' <summary>
    ''' Applies the same expiry check and label text as the day box's Enter path to a date filled
    ''' from an EAN128, then sends focus to units.
    ''' </summary>
    Private Sub ValidarFechaCadEAN128()
        Dim dtm As DateTime = DateSerial(Integer.Parse(Me.txtAnio.Text.Trim), Integer.Parse(Me.txtMes.Text.Trim), Integer.Parse(Me.txtDia.Text.Trim))

        Dim lngDias As Long
        Dim strDias As String

        '-- analizar si el artículo está caducado
        If dtm < Now.Date Then
            Me.lblCaduca.Text = "El artículo está caducado"
        Else
            lngDias = DateDiff(DateInterval.Day, dtm, Now.Date) * -1 + 1

            If lngDias = 1 Then
                strDias = " Día"
            Else
                strDias = " Días"
            End If

            Me.lblCaduca.Text = "Caduca en " & lngDias.ToString & strDias
        End If
        Me.txtUnidades.Focus()
    End Sub
End Class
