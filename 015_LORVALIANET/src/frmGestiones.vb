' Data-capture form for counting articles on a handheld terminal: a scan or typed code is looked
' up, its price, measure and running total are shown, and then a quantity is added to that
' article's row in Cap_Gestiones. A good read from Laser, or Return in the code box, runs
' CompArticulo, which fills the labels and moves focus to the units box. Return there adds the
' units to the row keyed by terminal serial and article code, or inserts the row if none exists,
' then clears the screen for the next scan. The database is opened in Load and closed in Closed,
' and the serial is read once at load.
Partial Public Class frmGestiones

    ''' <summary>
    ''' Terminal serial read at load; it fills the Terminal column of every row this form writes,
    ''' with an empty string used when it is Nothing.
    ''' </summary>
    Dim strNSerial As String
    Dim reqID As Integer
    Dim clsArt As New clsArticulo
    Dim clsMed As New clsUMedida
    ''' <summary>
    ''' Last code accepted by CompArticulo, compared against the next read when the repeat-read
    ''' guard is on.
    ''' </summary>
    Dim mstrCodBarraAnterior As String
    Dim mblnEvitarCodBarrasContinuos As Boolean
    ''' <summary>
    ''' Only assigned for reads longer than 14 characters, and released when the form closes.
    ''' </summary>
    Dim clsEAN128 As clsEAN128

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Private Sub CompArticulo()
        Dim objCommand As SQLite.SQLiteCommand
        Dim objReader As SQLite.SQLiteDataReader
        Dim strSql As String = Nothing
        Dim cont As Decimal = 0

        Try
            ' Repeat-read guard: if the same code arrives twice in a row, the second read is
            ' rejected and the stored code is cleared, so a third identical read is accepted. For
            ' example, scanning 8410 three times gives load, error, load. BorrarPantalla does not
            ' clear the stored code, so scanning the same article right after saving is also
            ' rejected.
            If mblnEvitarCodBarrasContinuos And mstrCodBarraAnterior = txtArtCodigo.Text.Trim Then
                SonidoLecturaError()
                mstrCodBarraAnterior = ""
                MsgBox("Error de lectura. Por favor, repita la captura.", MsgBoxStyle.Critical, "LorvaLia.NET")
                txtArtCodigo.Text = ""
                txtArtCodigo.Focus()
                Exit Sub
            Else
                mstrCodBarraAnterior = txtArtCodigo.Text.Trim
            End If

            '--buscamos el articulo
            If clsArt.Cargar(txtArtCodigo.Text.Trim) Then
                txtAcum.Text = Nothing
                lblPvp.Text = Format(clsArt.Pvp, "###,##0.00")
                'si existe la medida la mostramos
                lblMedida.Text = Format(clsArt.Medida, "###0.000")
                If clsArt.UMedida > 0 Then
                    If clsMed.Cargar(clsArt.UMedida) Then lblMedida.Text = lblMedida.Text & Space(1) & clsMed.Nombre
                End If
                ' For weighed articles the box is overwritten with the loaded article's Codigo, so
                ' both the sum query below and the later UPDATE or INSERT use that code rather
                ' than the scanned text.
                If clsArt.TipoBalanza > 0 Then
                    txtArtCodigo.Text = clsArt.Codigo.ToString
                End If
                '---Para un articulo, obtenemos la suma de las unidades que se han introducido.
                strSql = "SELECT Unidades FROM Cap_Gestiones WHERE Cod_Articulo = @CodArticulo"
                objCommand = New SQLite.SQLiteCommand(strSql, conAlrivan)
                objCommand.Parameters.AddWithValue("@CodArticulo", txtArtCodigo.Text.Trim)
                objReader = objCommand.ExecuteReader()
                While objReader.Read()
                    cont += CDec(objReader.Item("Unidades"))
                End While
                objReader.Close()
                objReader.Dispose()
                objCommand.Dispose()

                txtAcum.Text = cont.ToString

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
                '--para lectores que dan varias lecturas
                strSql = "SELECT Unidades FROM Cap_Gestiones WHERE Cod_Articulo = @CodArticulo"
                objCommand = New SQLite.SQLiteCommand(strSql, conAlrivan)
                objCommand.Parameters.AddWithValue("@CodArticulo", txtArtCodigo.Text.Trim)
                objReader = objCommand.ExecuteReader()
                While objReader.Read()
                    cont += CDec(objReader.Item("Unidades"))
                End While
                objReader.Close()
                objReader.Dispose()
                objCommand.Dispose()

                txtAcum.Text = cont.ToString

            End If

        Catch ex As SQLite.SQLiteException
            MsgBox(ex.Message, MsgBoxStyle.Critical, "LorvaLia.NET")
        End Try

        ' This runs after the Try block, so it is reached even after a database error. Weighed
        ' articles with a preset unit count get that count ready to confirm; otherwise the box is
        ' left empty.
        If clsArt.TipoBalanza > 0 And clsArt.UnidadesBalanza > 0 Then
            txtUnidades.Text = clsArt.UnidadesBalanza.ToString
        Else
            txtUnidades.Text = Nothing
        End If
        txtUnidades.Focus()

    End Sub

    Private Sub txtArtCodigo_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtArtCodigo.KeyPress
        Select Case e.KeyChar
            Case ChrW(Keys.Return)
                e.Handled = True
                If txtArtCodigo.Text <> Nothing Then
                    CompArticulo()
                End If
            Case ChrW(Keys.Tab)
                e.Handled = True
                ' Tab appends a dash to the code, and the caret is moved to the end so typing
                ' continues after it.
                txtArtCodigo.Text = txtArtCodigo.Text & "-"
                txtArtCodigo.SelectionStart = txtArtCodigo.Text.Length
        End Select
    End Sub
    Private Sub txtUnidades_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtUnidades.KeyPress
        Select Case e.KeyChar
            Case ChrW(Keys.Back)
                'Nothing
            Case ChrW(Keys.Tab)
                e.Handled = True
                If txtUnidades.Text.Trim.Length > 0 Then
                    ' Tab toggles the sign of the quantity: "5" becomes "-5" and "-5" becomes "5",
                    ' so negative units subtract from the stored total.
                    If txtUnidades.Text.Trim.Substring(0, 1) = "-" Then
                        txtUnidades.Text = txtUnidades.Text.Substring(1)
                    Else
                        txtUnidades.Text = "-" & txtUnidades.Text
                    End If
                    txtUnidades.SelectionStart = txtUnidades.Text.Length
                End If
            Case ChrW(Keys.Return)
                e.Handled = True
                'hacemos que si no tiene algo lo pongamos a uno
                If txtUnidades.Text = String.Empty Then txtUnidades.Text = 1
                ' Zero or non-numeric quantities write nothing, but the screen is still cleared
                ' below.
                If txtArtCodigo.Text <> Nothing AndAlso IsNumeric(txtUnidades.Text) AndAlso Convert.ToDecimal(txtUnidades.Text) <> 0 Then
                    Dim objCommand As SQLite.SQLiteCommand = Nothing
                    Try
                        objCommand = New SQLite.SQLiteCommand
                        objCommand.Connection = conAlrivan
                        ' The quantity is added to the existing row. Commas become dots so a typed
                        ' decimal such as "2,5" reaches SQLite as 2.5.
                        objCommand.CommandText = "UPDATE Cap_Gestiones SET Unidades = Unidades + " & Replace(txtUnidades.Text, ",", ".") & " WHERE Terminal = @Terminal AND Cod_Articulo = @CodArticulo"
                        objCommand.Parameters.AddWithValue("@Terminal", If(strNSerial Is Nothing, String.Empty, strNSerial))
                        objCommand.Parameters.AddWithValue("@CodArticulo", txtArtCodigo.Text.Trim)
                        ' No row matched this terminal and article, so a new row is created
                        ' holding just this quantity.
                        If objCommand.ExecuteNonQuery() = 0 Then
                            objCommand.Dispose()
                            objCommand = New SQLite.SQLiteCommand
                            objCommand.Connection = conAlrivan
                            objCommand.CommandText = "INSERT INTO Cap_Gestiones (Terminal, Cod_Articulo, Unidades) " & _
                                "VALUES (@Terminal, @CodArticulo, " & _
                                    Replace(txtUnidades.Text, ",", ".") & ")"
                            objCommand.Parameters.AddWithValue("@Terminal", If(strNSerial Is Nothing, String.Empty, strNSerial))
                            objCommand.Parameters.AddWithValue("@CodArticulo", txtArtCodigo.Text.Trim)
                            objCommand.ExecuteNonQuery()
                        End If
                    Catch ex As SQLite.SQLiteException
                        MsgBox(ex.Message, MsgBoxStyle.Critical, "LorvaLia.NET::txtUnidades.Keypress")
                    Finally
                        ' Disposes whichever command is current, which is the INSERT command when
                        ' the second statement was built.
                        objCommand.Dispose()
                    End Try
                End If
                BorrarPantalla()
                txtArtCodigo.Focus()
            Case Else
                ' Keys that IsNumeric rejects are swallowed; the cases above handle Backspace, Tab
                ' and Return first.
                If Not IsNumeric(e.KeyChar) Then
                    e.Handled = True
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Closed fires after Closing, so Laser is already disposed here; the article helpers are
    ''' released and the database is closed.
    ''' </summary>
    Private Sub frmGestiones_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        clsArt = Nothing
        clsMed = Nothing
        Me.clsEAN128 = Nothing
        CloseDatabase()
    End Sub

    Private Sub frmGestiones_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Laser.Dispose()
    End Sub

    ''' <summary>
    ''' The database must be open before any lookup, and the repeat-read setting is read once, so
    ''' changing it takes effect only when the form is reopened.
    ''' </summary>
    Private Sub frmGestiones_1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        OpenDatabase()
        txtArtCodigo.Focus()
        mblnEvitarCodBarrasContinuos = Config.Instance().EvitarCodBarrasContinuos
        Dim objDtLogic As clsVelrara = New clsVelrara
        '--cogemos el nº de serie
        strNSerial = objDtLogic.DevNSerie()
        objDtLogic = Nothing
    End Sub

    Private Sub cmdSalir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSalir.Click
        Me.Close()
    End Sub

    Private Sub txtUnidades_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtUnidades.KeyDown
        If Keys.Escape = e.KeyCode Then
            BorrarPantalla()
            txtArtCodigo.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Clears every input and label. mstrCodBarraAnterior is left unchanged, so the repeat-read
    ''' guard still remembers the last code.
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
        ' Escape in the code box closes the form, while Escape in the units box only cancels the
        ' current entry.
        If Keys.Escape = e.KeyCode Then Me.Close()
    End Sub

    ''' <summary>
    ''' The scanner is enabled only while the code box has focus, so reads cannot land while a
    ''' quantity is being typed.
    ''' </summary>
    Private Sub txtArtCodigo_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtArtCodigo.GotFocus
        txtArtCodigo.BackColor = Color.Yellow
        Laser.ScannerEnabled = True
    End Sub

    Private Sub txtArtCodigo_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtArtCodigo.LostFocus
        txtArtCodigo.BackColor = Color.White
        Laser.ScannerEnabled = False
    End Sub

    Private Sub txtUnidades_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtUnidades.GotFocus
        txtUnidades.BackColor = Color.Yellow
    End Sub

    Private Sub txtUnidades_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtUnidades.LostFocus
        txtUnidades.BackColor = Color.White
    End Sub

    ''' <summary>
    ''' The caption and total boxes pass focus straight back to the code box, so they cannot be
    ''' edited.
    ''' </summary>
    Private Sub txtCaption_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCaption.GotFocus
        txtArtCodigo.Focus()
    End Sub

    Private Sub txtAcum_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtAcum.GotFocus
        txtArtCodigo.Focus()
    End Sub

    ''' <summary>
    ''' Handles a good read from Laser. If reading the barcode text throws, the read is ignored.
    ''' Reads longer than 14 characters are parsed as EAN-128 and only the article part is used. If
    ''' that part is empty, the box keeps its previous text, and CompArticulo still runs when that
    ''' text is not empty. Shorter reads, such as a 13-digit EAN-13, go into the box as they are.
    ''' </summary>
    Private Sub Lectura(ByVal sender As velrara.datacapture.ScannerEngine) Handles Laser.GoodReadEvent
        Dim str As String = String.Empty
        Try
            str = sender.BarcodeDataAsText
        Catch ex As Exception
            'Nothing
            Exit Sub
        End Try
        If str <> Nothing Then
            '--Si es EAN128 ->  habilitar la llamada a la cls clsEAN128
            If Len(str) > 14 Then
                Me.clsEAN128 = New clsEAN128
                Me.clsEAN128.EAN128 = str
                Me.clsEAN128.devDatosEAN128()
                If Me.clsEAN128.EANArticulo.Length > 0 Then
                    txtArtCodigo.Text = Me.clsEAN128.EANArticulo
                End If
            Else
                txtArtCodigo.Text = str
            End If
            If txtArtCodigo.Text.Length > 0 Then CompArticulo()
        End If
    End Sub

End Class
