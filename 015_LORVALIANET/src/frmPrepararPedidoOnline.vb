' Records order-picking quantities on a handheld scanner and stores them in the local SQLite table
' Cap_PrepararPedido_Online. The operator enters or scans an order number, then scans or types an
' article code. CompArticulo validates the article, shows its name, its measure and any quantity
' already recorded for that order, and prepares the scale-item state. Enter in the units box then
' writes the row, clears the screen and disables the order box, so later items go to the same
' order. The scanner is switched on only while the order or article box has focus; the database
' opens on Load and closes on Closed.
Imports System.Data.SQLite
Imports System.Windows.Forms.DataGrid
Imports velrara.datacapture
Imports velrara.device
Imports System.Environment
Imports Microsoft.WindowsCE.Forms
Imports System.ComponentModel

Public Class frmPrepararPedidoOnline

    ''' <summary>
    ''' Terminal serial read on Load and written to the Terminal column, or an empty string when it
    ''' is Nothing.
    ''' </summary>
    Private strNSerial As String
    Private reqID As Integer
    Private clsArt As New clsArticulo
    Private clsMed As New clsUMedida
    ''' <summary>
    ''' Trimmed code from the previous lookup; when the config flag is on, it is used to reject the
    ''' same code read twice in a row.
    ''' </summary>
    Private mstrCodBarraAnterior As String
    Private mblnEvitarCodBarrasContinuos As Boolean
    Private clsEAN128 As clsEAN128
    ''' <summary>
    ''' Scale state set at the end of CompArticulo and used by the units Enter handler; byteTipoBal
    ''' is 1 when the article has ImporteBal &gt; 0, 2 when only PesoBal &gt; 0, and 0 otherwise.
    ''' </summary>
    Private decImporteBal As Decimal
    Private decPesoBal As Decimal
    Private bolBalanza As Boolean
    ''' <summary>
    ''' Raw scanned code of a scale article, kept because txtArtCodigo is overwritten with the
    ''' article's internal code.
    ''' </summary>
    Private strEanBalanza As String
    Private byteTipoBal As Byte

    Public Sub New()
        MyBase.New()

        'El Diseñador de Windows Forms requiere esta llamada.
        InitializeComponent()

        'Agregar cualquier inicialización después de la llamada a InitializeComponent()

    End Sub

    ''' <summary>
    ''' Looks up the code in txtArtCodigo, fills the labels, loads the units already stored for this
    ''' order and article, then sets the scale state and moves focus to the units box.
    ''' </summary>
    Private Sub CompArticulo()

        Dim com As SQLiteCommand = Nothing
        Dim reader As SQLiteDataReader = Nothing
        Dim strSQL As String = Nothing

        Try

            'Comprobamos si no se ha producido error de lectura.
            'En ese caso, hemos deshabilitado la posibilidad de lectura por código de tarea.
            If mblnEvitarCodBarrasContinuos And mstrCodBarraAnterior = txtArtCodigo.Text.Trim Then
                SonidoLecturaError()
                mstrCodBarraAnterior = ""
                MsgBox("Error de lectura. Por favor, repita la captura.", MsgBoxStyle.Critical, "LorvaLia.NET")
                txtArtCodigo.Text = ""
                txtArtCodigo.Focus()

                Exit Sub
            End If
            ' Stored before Cargar, so a code for a missing article also counts as the previous
            ' read.
            mstrCodBarraAnterior = txtArtCodigo.Text.Trim

            If clsArt.Cargar(txtArtCodigo.Text.Trim) Then

                lblArtNombre.Text = clsArt.Nombre
                txtAcum.Text = Nothing
                lblMedida.Text = Format(clsArt.Medida, "###0.000")
                If clsArt.UMedida > 0 Then
                    If clsMed.Cargar(clsArt.UMedida) Then
                        lblMedida.Text = lblMedida.Text + Space(1) + clsMed.Nombre
                    End If
                End If

                ' For scale articles the scan is swapped for clsArt.Codigo, so the SELECT below
                ' and the later INSERT use the internal code.
                If clsArt.TipoBalanza > 0 Then
                    strEanBalanza = txtArtCodigo.Text.Trim
                    txtArtCodigo.Text = clsArt.Codigo.ToString
                Else
                    strEanBalanza = ""
                End If

                ' Exit Sub inside Try still runs Finally but skips the scale setup below, so focus
                ' stays on the article box and the scale state from the previous article remains.
                If clsArt.Baja Or clsArt.Bloqueo Then
                    lblArtNombre.Text = clsArt.Nombre & Chr(10) & "(NO AUTORIZADO)"
                    lblArtNombre.ForeColor = Color.Red
                    SonidoLecturaError()
                    txtArtCodigo.SelectAll()
                    txtArtCodigo.Focus()
                    Exit Sub
                Else
                    lblArtNombre.Text = clsArt.Nombre
                    lblArtNombre.ForeColor = Color.Navy
                    SonidoLecturaOK()

                    'Buscamos si ya está capturada la cantidad
                    strSQL = "SELECT Unidades FROM Cap_PrepararPedido_Online" & _
                        " WHERE Cod_Pedido = @Pedido" & _
                        " AND Cod_Articulo = @Articulo"

                    com = New SQLiteCommand(strSQL, conAlrivan)
                    com.Parameters.AddWithValue("@Pedido", txtPedido.Text)
                    com.Parameters.AddWithValue("@Articulo", txtArtCodigo.Text.Trim)
                    reader = com.ExecuteReader
                    ' Only the first matching row's Unidades is shown.
                    If reader.Read() Then
                        txtAcum.Text = reader("Unidades").ToString()
                    End If

                    reader.Close()
                    reader.Dispose()
                    com.Dispose()

                End If

            Else
                lblArtNombre.Text = "EL ARTÍCULO NO EXISTE"
                lblArtNombre.ForeColor = Color.Red
                SonidoLecturaError()
                txtArtCodigo.SelectAll()
                txtArtCodigo.Focus()
                Exit Sub
            End If
        Catch ex As SQLiteException
            MsgBox(ex.Message, MsgBoxStyle.Critical, "LorvaLia.NET")
        Finally
            If reader IsNot Nothing Then reader.Dispose()
            If com IsNot Nothing Then com.Dispose()
        End Try

        ' Example: ImporteBal 2.50 and PesoBal 0 give units "1" and byteTipoBal 1; ImporteBal 0
        ' and PesoBal 0.750 give byteTipoBal 2. A scale article with both values at 0 is handled
        ' as a normal article.
        If clsArt.TipoBalanza > 0 And (clsArt.ImporteBal > 0 Or clsArt.PesoBal > 0) Then
            txtUnidades.Text = "1"
            decImporteBal = clsArt.ImporteBal
            decPesoBal = clsArt.PesoBal
            bolBalanza = True
            If clsArt.ImporteBal > 0 Then
                byteTipoBal = 1
            Else
                byteTipoBal = 2
            End If
        Else
            txtUnidades.Text = Nothing
            decImporteBal = 0
            decPesoBal = 0
            bolBalanza = False
            byteTipoBal = 0
        End If
        txtUnidades.Focus()

    End Sub

    Private Sub txtArtCodigo_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtArtCodigo.KeyPress

        Select Case e.KeyChar
            Case Chr(13)
                e.Handled = True
                If txtArtCodigo.Text <> Nothing Then
                    CompArticulo()
                End If
            ' Tab is swallowed and becomes a hyphen; the caret is moved to the end so typing
            ' continues after it.
            Case Chr(9)
                e.Handled = True
                txtArtCodigo.Text = txtArtCodigo.Text & "-"
                txtArtCodigo.SelectionStart = txtArtCodigo.Text.Length
        End Select

    End Sub

    ''' <summary>
    ''' Accepts digits, backspace and only one decimal point; on Enter it saves the quantity for the
    ''' current order and article.
    ''' </summary>
    Private Sub txtUnidades_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtUnidades.KeyPress

        Dim cmd As SQLiteCommand = Nothing
        Dim strSQL As String = Nothing

        Select Case e.KeyChar
            Case "."
                If InStr(txtUnidades.Text, ".") Then
                    e.Handled = True
                End If
            Case Chr(8)
            Case Chr(9)
                e.Handled = True
            Case Chr(13)
                e.Handled = True

                ' If units are not numeric or no article is set, nothing is saved but the screen
                ' is still cleared below.
                If IsNumeric(txtUnidades.Text) And txtArtCodigo.Text <> Nothing Then
                    Try

                        ' Scale reads always insert a new row with Unidades 1, whatever was typed,
                        ' so each weighed label stays a separate row with its own amount, weight
                        ' and EAN.
                        If bolBalanza Then
                            cmd = New SQLiteCommand
                            cmd.Connection = conAlrivan
                            cmd.CommandText = "INSERT INTO Cap_PrepararPedido_Online" & _
                                " (Terminal, Cod_Pedido, Cod_Articulo, Unidades, ImporteBal, PesoBal, EsBal, EANBalanza)" & _
                                " VALUES (@Terminal, @Pedido, @Articulo, 1, " & Replace(decImporteBal, ",", ".") & ", " & Replace(decPesoBal, ",", ".") & ", " & byteTipoBal & ", @EanBalanza)"
                            cmd.Parameters.AddWithValue("@Terminal", If(strNSerial, ""))
                            cmd.Parameters.AddWithValue("@Pedido", txtPedido.Text)
                            cmd.Parameters.AddWithValue("@Articulo", txtArtCodigo.Text.Trim)
                            cmd.Parameters.AddWithValue("@EanBalanza", If(strEanBalanza, ""))
                            cmd.ExecuteNonQuery()
                        Else
                            ' Normal articles add to the existing row: a stored 3 plus a typed 2
                            ' gives 5.
                            strSQL = "UPDATE Cap_PrepararPedido_Online" & _
                                " SET Unidades = Unidades + " & Replace(txtUnidades.Text, ",", ".") & _
                                " WHERE Cod_Pedido = @Pedido" & _
                                " AND Cod_Articulo = @Articulo"
                            cmd = New SQLiteCommand(strSQL, conAlrivan)
                            cmd.Parameters.AddWithValue("@Pedido", txtPedido.Text)
                            cmd.Parameters.AddWithValue("@Articulo", txtArtCodigo.Text.Trim)

                            ' When no row matched, the same command is reused for the insert;
                            ' @Pedido and @Articulo stay bound and only @Terminal is added.
                            If cmd.ExecuteNonQuery = 0 Then
                                strSQL = "INSERT INTO Cap_PrepararPedido_Online" & _
                                    " (Terminal, Cod_Pedido, Cod_Articulo, Unidades)" & _
                                    " VALUES (@Terminal, @Pedido, @Articulo, " & Replace(txtUnidades.Text, ",", ".") & ")"
                                cmd.CommandText = strSQL
                                cmd.Parameters.AddWithValue("@Terminal", If(strNSerial, ""))
                                cmd.ExecuteNonQuery()
                            End If

                        End If

                    Catch ex As SQLiteException
                        MsgBox(ex.Message, MsgBoxStyle.Critical, "LorvaLia.NET")
                    Finally
                        cmd.Dispose()
                    End Try

                End If

                ' Runs even when nothing was saved; disabling the order box ties all following
                ' reads to this order.
                BorrarPantalla()
                txtPedido.Enabled = False
                txtArtCodigo.Focus()

            Case Else
                If Not IsNumeric(e.KeyChar) Then
                    e.Handled = True
                End If
        End Select

    End Sub

    ''' <summary>
    ''' CloseDatabase balances the OpenDatabase call made in Load.
    ''' </summary>
    Private Sub frmPrepararPedidoOnline_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed

        clsArt = Nothing
        clsMed = Nothing
        clsEAN128 = Nothing

        CloseDatabase()

    End Sub

    Private Sub frmPrepararPedidoOnline_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' Closing fires before Closed, so the scanner is released before the database closes.
        Laser.Dispose()
    End Sub

    Private Sub frmPrepararPedidoOnline_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim objVelrara As clsVelrara

        OpenDatabase()

        ' Read once per form load; changing the setting needs the form to be reopened.
        mblnEvitarCodBarrasContinuos = Config.Instance.EvitarCodBarrasContinuos

        'Recuperamos el número de serie
        objVelrara = New clsVelrara
        strNSerial = objVelrara.DevNSerie
        objVelrara = Nothing

        txtPedido.Focus()

    End Sub

    Private Sub cmdSalir_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdSalir.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Order numbers take only digits and backspace; Enter moves on to the article box.
    ''' </summary>
    Private Sub txtPedido_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtPedido.KeyPress

        Select Case e.KeyChar
            Case Chr(8)
            Case Chr(9)
                e.Handled = True
            Case Chr(13)
                e.Handled = True
                txtArtCodigo.Focus()
            Case Else
                If Not IsNumeric(e.KeyChar) Then
                    e.Handled = True
                End If
        End Select

    End Sub

    Private Sub txtPedido_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtPedido.GotFocus
        txtPedido.BackColor = Color.Yellow
        ' The scanner is active only while the order or article box has focus; the matching
        ' LostFocus handlers switch it off.
        Laser.ScannerEnabled = True
    End Sub

    Private Sub txtArtCodigo_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtArtCodigo.GotFocus
        txtArtCodigo.BackColor = Color.Yellow
        Laser.ScannerEnabled = True
    End Sub

    Private Sub BorrarPantalla()
        txtArtCodigo.Text = Nothing
        lblArtNombre.Text = Nothing
        txtUnidades.Text = Nothing
        txtAcum.Text = Nothing
        lblMedida.Text = Nothing
    End Sub

    Private Sub txtUnidades_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtUnidades.KeyDown
        ' Escape discards the current article and typed units without saving.
        If e.KeyCode = Keys.Escape Then
            BorrarPantalla()
            txtArtCodigo.Focus()
        End If
    End Sub

    Private Sub txtUnidades_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtUnidades.GotFocus
        txtUnidades.BackColor = Color.Yellow
    End Sub

    Private Sub txtUnidades_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtUnidades.LostFocus
        txtUnidades.BackColor = Color.White
    End Sub

    Private Sub txtArtCodigo_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtArtCodigo.LostFocus
        txtArtCodigo.BackColor = Color.White
        Laser.ScannerEnabled = False
    End Sub

    Private Sub txtPedido_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtPedido.LostFocus
        txtPedido.BackColor = Color.White
        Laser.ScannerEnabled = False
    End Sub

    Private Sub txtCaption_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCaption.GotFocus
        ' Redirects focus to the order box until the first save disables it, and to the article
        ' box after that.
        If txtPedido.Enabled Then
            txtPedido.Focus()
        Else
            txtArtCodigo.Focus()
        End If
    End Sub

    Private Sub txtAcum_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtAcum.GotFocus
        ' The accumulated-units box cannot keep focus; it only displays the stored total.
        txtArtCodigo.Focus()
    End Sub

    ''' <summary>
    ''' Routes each good scan to the order box or to the article lookup, depending on which box has
    ''' focus.
    ''' </summary>
    Private Sub Lectura(ByVal sender As ScannerEngine) Handles Laser.GoodReadEvent

        Dim str As String = String.Empty

        Try
            ' A failure reading the barcode text silently ignores the scan.
            str = sender.BarcodeDataAsText
        Catch ex As Exception
            Exit Sub
        End Try

        If str <> Nothing Then
            If txtPedido.Focused Then
                txtPedido.Text = str.Trim
                txtArtCodigo.Focus()
            Else
                'Comprobamos si estamos leyendo el CB del pedido o de un artículo
                'Excluimos que sea un EAN128. Tiene que tener más de 16 caracteres. Es un EAN 13 más el (91)
                If Len(str) > 16 Then
                    clsEAN128 = New clsEAN128
                    clsEAN128.EAN128 = str
                    clsEAN128.devDatosEAN128()
                    If clsEAN128.EANArticulo.Length > 0 Then
                        txtArtCodigo.Text = clsEAN128.EANArticulo
                    End If
                Else
                    txtArtCodigo.Text = str
                End If
                If txtArtCodigo.Text.Length > 0 Then
                    CompArticulo()
                End If
            End If
        End If

    End Sub

End Class
