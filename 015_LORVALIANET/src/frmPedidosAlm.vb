''' <summary>
''' Records warehouse replenishment orders on a handheld form. The user first enters a warehouse
''' code, whose name and replenishment type are looked up; then scans or types article codes and
''' enters boxes and units. Each article lookup shows the article's data. It rejects articles that
''' are withdrawn or blocked, or whose replenishment type differs from the warehouse's unless the
''' warehouse accepts all types, and it shows the quantities already ordered. Enter in the units box
''' adds the quantity to the Cap_PedAlmacen row for that warehouse and article, inserting the row
''' the first time. Focus handlers send the user back to the warehouse box until a lookup succeeds,
''' the scanner is on only while the article box has focus, and the database is opened on Load and
''' closed on Closed.
''' </summary>
Public Class frmPedidosAlm

    ''' <summary>
    ''' Set only from the Cap_HabilitarCajasPedAlmacen parameter at load; BorrarPantalla re-enables
    ''' box entry only when this is True.
    ''' </summary>
    Dim blnPermitirCajas As Boolean
    ''' <summary>
    ''' True only after a successful warehouse lookup; any edit or focus of the warehouse box clears
    ''' it, and the article, box and unit boxes send focus back to the warehouse box while it is
    ''' False.
    ''' </summary>
    Dim bolAlmExiste As Boolean = False
    ''' <summary>
    ''' Serial read at load and written as the Terminal column of each new order row.
    ''' </summary>
    Private strNSerial As String
    Dim reqID As Integer
    Dim clsArt As New clsArticulo
    Dim clsMed As New clsUMedida
	''' <summary>
	''' Code of the last accepted read; with mblnEvitarCodBarrasContinuos on, the same code arriving
	''' again is treated as a misread.
	''' </summary>
	Private mstrCodBarraAnterior As String
    Private mblnEvitarCodBarrasContinuos As Boolean
    ''' <summary>
    ''' Holds the most recent parse of a barcode longer than 14 characters.
    ''' </summary>
    Private clsEAN128 As clsEAN128
	Enum enmTipoReposicion
		Proveedor
		Central
		Todos
	End Enum
	''' <summary>
	''' Filled by the warehouse lookup; before any lookup it is 0, which equals Proveedor.
	''' </summary>
	Dim TipoReposicion_Almacen As Integer

    Public Sub New()

        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Loads the article typed or scanned, validates it against the warehouse, shows
    ''' already-ordered totals, and chooses the next box to focus.
    ''' </summary>
    Private Sub CompArticulo()
        Dim bolTeclaBorrado As Boolean
        Dim strSQL As String = Nothing
		Try

			' Clearing the stored code means a second retry of the same code is accepted; the
			' first repeat is always rejected.
			If mblnEvitarCodBarrasContinuos And mstrCodBarraAnterior = txtArtCodigo.Text.Trim Then
				SonidoLecturaError()
				mstrCodBarraAnterior = ""
				MsgBox("Error de lectura. Por favor, repita la captura.", MsgBoxStyle.Critical, "LorvaLia.NET")
				txtArtCodigo.Text = ""
				txtArtCodigo.Focus()
				Exit Sub
			End If
			mstrCodBarraAnterior = txtArtCodigo.Text.Trim

            If clsArt.Cargar(txtArtCodigo.Text.Trim) Then
				lblArtNombre.Text = clsArt.Nombre
				txtAcum.Text = Nothing
                txtBultosAcum.Text = Nothing
                bolTeclaBorrado = True
                ' For example a measure of 1.5 shows as "1.500", followed by the unit name when a
                ' unit of measure is set.
                lblMedida.Text = Format(clsArt.Medida, "###0.000")
                If clsArt.UMedida > 0 AndAlso clsMed.Cargar(clsArt.UMedida) Then lblMedida.Text &= Space(1) & clsMed.Nombre
                ' For scale articles the box text becomes the article's own code, so the
                ' already-ordered query and the later save use that code.
                If clsArt.TipoBalanza > 0 Then txtArtCodigo.Text = clsArt.Codigo.ToString
                lblStock.Text = Format(clsArt.Stock, "###,##0.00")
                lblUxC.Text = Format(clsArt.UxCaja, "")
                ' With zero units per box, boxes cannot be entered; only BorrarPantalla re-enables
                ' the box, and only when blnPermitirCajas is set.
                If clsArt.UxCaja = 0 Then txtBultos.Enabled = False
                If clsArt.TipoReposicion <> TipoReposicion_Almacen And TipoReposicion_Almacen <> enmTipoReposicion.Todos Then
                    lblArtNombre.Text = clsArt.Nombre & vbLf & "(TIPO REP.: " & Den_TipoReposicion(clsArt.TipoReposicion) & ")"
                    lblArtNombre.ForeColor = Color.Red
                    txtUnidades.Enabled = False
                    SonidoLecturaError()
                    txtArtCodigo.SelectAll()
                    txtArtCodigo.Focus()
                    Exit Sub
                ElseIf clsArt.Baja Or clsArt.Bloqueo Then
                    lblArtNombre.Text = clsArt.Nombre & vbLf & "(NO AUTORIZADO)"
                    lblArtNombre.ForeColor = Color.Red
                    txtUnidades.Enabled = False
                    SonidoLecturaError()
                    txtArtCodigo.SelectAll()
                    txtArtCodigo.Focus()
                    Exit Sub
                Else
                    txtUnidades.Enabled = True
                End If
                lblArtNombre.Text = clsArt.Nombre
				lblArtNombre.ForeColor = Color.Navy
                SonidoLecturaOK()
			Else
                txtUnidades.Enabled = True
                lblArtNombre.Text = "EL ARTÍCULO NO EXISTE"
				lblArtNombre.ForeColor = Color.Red
				SonidoLecturaError()
				bolTeclaBorrado = False
			End If

			'Mirar si el artículo ya ha sido pedido (no se editan las cantidades en esta aplicación)
            strSQL = "SELECT Bultos, Unidades FROM Cap_PedAlmacen WHERE Cod_Almacen =" & Val(txtAlmacen.Text) & " AND Cod_Articulo =@CodArticulo"
            Dim sqlCmmd1 As New SQLite.SQLiteCommand(strSQL, conAlrivan)
            sqlCmmd1.Parameters.AddWithValue("@CodArticulo", txtArtCodigo.Text.Trim)
            Dim sqlDR As SQLite.SQLiteDataReader = sqlCmmd1.ExecuteReader
            If sqlDR.Read Then
                txtBultosAcum.Text = sqlDR("Bultos").ToString
                txtAcum.Text = sqlDR("Unidades").ToString
            End If
            sqlDR.Close()
            sqlDR.Dispose()
            sqlCmmd1.Dispose()

        Catch ex As SQLite.SQLiteException
            MsgBox((ex.Message), MsgBoxStyle.Critical, "LorvaLia.NET")
        End Try

        ' Runs even after an SQLite error; a scale article with preset units goes straight to
        ' units, otherwise boxes are entered first when enabled.
        txtBultos.Text = Nothing
        If (clsArt.TipoBalanza > 0 And clsArt.UnidadesBalanza > 0) Then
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

    Private Sub txtArtCodigo_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtArtCodigo.KeyPress

        Select Case e.KeyChar
            ' Enter looks up the article only when the box is not empty.
            Case Chr(13)
                e.Handled = True
                If txtArtCodigo.Text <> Nothing Then CompArticulo()

            ' Tab appends a hyphen, so "123" becomes "123-" with the cursor at the end.
            Case Chr(9)
                e.Handled = True
                txtArtCodigo.Text = txtArtCodigo.Text & "-"
                txtArtCodigo.SelectionStart = txtArtCodigo.Text.Length


        End Select

    End Sub

	''' <summary>
	''' Accepts digits and one decimal point, toggles the sign with Tab, and on Enter saves the
	''' combined quantity.
	''' </summary>
	Private Sub txtUnidades_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtUnidades.KeyPress
        Dim cmd As SQLite.SQLiteCommand = Nothing
        Dim decCantidad As Decimal
        Dim strSQL As String = Nothing

        Select Case e.KeyChar
            Case "."
                If InStr(txtUnidades.Text, ".") Then e.Handled = True

            Case Chr(Keys.Back)

            ' Tab toggles a leading minus, e.g. "5" becomes "-5" and back; this is the only way to
            ' enter a negative amount.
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

            Case Chr(Keys.Enter)
                e.Handled = True

                'Cálculo del acumulado introducido
                If txtBultos.Text.Trim = "" Then txtBultos.Text = "0"
                If lblUxC.Text.Trim = "" Then lblUxC.Text = "0"
                If txtUnidades.Text.Trim = "" Then txtUnidades.Text = "0"
                ' Total units are boxes times units per box plus loose units, e.g. 2 boxes × 12 +
                ' 5 = 29; the loose units go through Val, which reads a dot as the decimal point.
                decCantidad = CDec(CDec(txtBultos.Text) * CDec(lblUxC.Text)) + CDec(Val(txtUnidades.Text))

                ' A zero total saves nothing and just clears the entry for the next article.
                If decCantidad = 0 Then
                    BorrarPantalla()
                    txtAlmacen.Enabled = False
                    txtArtCodigo.Focus()
                    Exit Sub
                End If

                If txtArtCodigo.Text <> Nothing Then
                    Try
                        'Actualizamos las cantidades del artículo en cuestión.
                        strSQL = "UPDATE Cap_PedAlmacen SET Bultos = Bultos + " & txtBultos.Text & " ,Unidades = Unidades + " & Replace(CStr(decCantidad), ",", ".") & " WHERE Cod_Almacen =" & Val(txtAlmacen.Text) & " AND Cod_Articulo = @CodArticulo"
                        cmd = New SQLite.SQLiteCommand(strSQL, conAlrivan)
                        cmd.Parameters.AddWithValue("@CodArticulo", txtArtCodigo.Text.Trim)
                        ' No updated row means this warehouse and article have no order yet; the
                        ' insert reuses the command, whose @CodArticulo value is still bound.
                        If cmd.ExecuteNonQuery = 0 Then
                            'No existe el artículo anteriormente.
                            strSQL = "INSERT INTO Cap_PedAlmacen (Terminal, Cod_Almacen, Cod_Articulo,Bultos, Unidades) VALUES (@Terminal, " & Val(txtAlmacen.Text) & ", @CodArticulo, " & txtBultos.Text & ", " & Replace(CStr(decCantidad), ",", ".") & ")"
                            cmd.CommandText = strSQL
                            cmd.Parameters.AddWithValue("@Terminal", strNSerial)
                            cmd.ExecuteNonQuery()
                        End If
                    Catch ex As SQLite.SQLiteException
                        MsgBox((ex.Message), MsgBoxStyle.Critical, "LorvaLia.NET")
                    Finally
                        cmd.Dispose()
                    End Try
                End If
                ' After the first save the warehouse box is locked; Escape in the article box
                ' unlocks it.
                BorrarPantalla()
                txtAlmacen.Enabled = False
                txtArtCodigo.Focus()

            Case Else
                ' Every other non-digit key is blocked.
                If Not IsNumeric(e.KeyChar) Then e.Handled = True

        End Select
	End Sub

    ''' <summary>
    ''' Releases the helper objects and closes the database opened in Load.
    ''' </summary>
    Private Sub frmPedidosAlm_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed

        clsArt = Nothing
        clsMed = Nothing
        clsEAN128 = Nothing
        CloseDatabase()

    End Sub

	Private Sub frmPedidosAlm_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
		' Releases the scanner before the form closes.
		Laser.Dispose()
	End Sub

    Private Sub frmPedidosAlm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim strValor As String

		OpenDatabase()
        txtArtCodigo.Focus()
        mblnEvitarCodBarrasContinuos = Config.Instance.EvitarCodBarrasContinuos

        Dim clsDL As clsVelrara = New clsVelrara
        strNSerial = clsDL.DevNSerie
        clsDL = Nothing

        ' An empty parameter leaves box entry as the designer set it; a non-zero value turns it
        ' on.
        strValor = DevParametros("Cap_HabilitarCajasPedAlmacen")
        If strValor <> "" Then
            blnPermitirCajas = (Val(strValor) <> 0)
            If blnPermitirCajas Then txtBultos.Enabled = True
        End If

    End Sub

    Private Sub cmdSalir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSalir.Click

        Me.Close()

    End Sub

    ''' <summary>
    ''' Enter looks up the warehouse through conAlrivanM, a different connection from the one used
    ''' for order rows.
    ''' </summary>
    Private Sub txtAlmacen_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtAlmacen.KeyPress
        Dim sqlCmd As SQLite.SQLiteCommand = Nothing
        Dim sqlDR As SQLite.SQLiteDataReader = Nothing

        Select Case e.KeyChar
            Case Chr(Keys.Back)
            Case Chr(Keys.Tab)
                e.Handled = True
            Case Chr(Keys.Enter)
                e.Handled = True
                Try
                    Dim strSQL As String = "SELECT Nombre, TipoReposicion FROM Almacenes WHERE Codigo = " & Val(txtAlmacen.Text)
                    sqlCmd = New SQLite.SQLiteCommand(strSQL, conAlrivanM)
                    sqlDR = sqlCmd.ExecuteReader
                    If sqlDR.Read Then
						' The type and flag are set before focus moves, because the article box
						' sends focus back while bolAlmExiste is False.
						TipoReposicion_Almacen = CInt(sqlDR("TipoReposicion"))
                        lblAlmacen.Text = sqlDR("Nombre").ToString
                        bolAlmExiste = True
                        txtArtCodigo.Focus()
                    Else
                        lblAlmacen.Text = "EL ALMACÉN " & txtAlmacen.Text & " NO EXISTE"
                        txtAlmacen.SelectAll()
                        bolAlmExiste = False
                    End If
                Catch ex As SQLite.SQLiteException
                    MsgBox((ex.Message), MsgBoxStyle.Critical, "LorvaLia.NET")
                    txtAlmacen.Focus()
                Finally
                    If sqlDR IsNot Nothing Then
                        sqlDR.Close()
                        sqlDR.Dispose()
                    End If
                    sqlCmd.Dispose()
                End Try
            Case Else
                If Not IsNumeric(e.KeyChar) Then e.Handled = True

        End Select

    End Sub

	''' <summary>
	''' Any change to the code invalidates the earlier lookup.
	''' </summary>
	Private Sub txtAlmacen_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtAlmacen.TextChanged

        bolAlmExiste = False

	End Sub

    Private Sub txtAlmacen_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtAlmacen.GotFocus

        bolAlmExiste = False
        txtAlmacen.BackColor = Color.Yellow

    End Sub

    ''' <summary>
    ''' The scanner is on only while this box has focus, so reads always land in the article code.
    ''' </summary>
    Private Sub txtArtCodigo_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtArtCodigo.GotFocus

        txtArtCodigo.BackColor = Color.Yellow
        Laser.ScannerEnabled = True
        If Not bolAlmExiste Then txtAlmacen.Focus()

	End Sub

    ''' <summary>
    ''' Clears everything about the current article but keeps the warehouse code and name.
    ''' </summary>
    Private Sub BorrarPantalla()

        txtArtCodigo.Text = Nothing
        lblArtNombre.Text = Nothing
        txtBultos.Text = Nothing
        txtUnidades.Text = Nothing
        txtBultosAcum.Text = Nothing
        txtAcum.Text = Nothing
        lblMedida.Text = Nothing
        lblStock.Text = Nothing
        lblUxC.Text = Nothing
        If blnPermitirCajas Then txtBultos.Enabled = True

    End Sub

    ''' <summary>
    ''' Escape in the warehouse box closes the form.
    ''' </summary>
    Private Sub txtAlmacen_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtAlmacen.KeyDown
        If e.KeyCode = Keys.Escape Then cmdSalir_Click(sender, e)

    End Sub

    Private Sub txtArtCodigo_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtArtCodigo.TextChanged

    End Sub

    ''' <summary>
    ''' Escape backs out of the article to the warehouse, unlocking it for a new code.
    ''' </summary>
    Private Sub txtArtCodigo_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtArtCodigo.KeyDown
        If e.KeyCode = Keys.Escape Then

            BorrarPantalla()
            txtAlmacen.Enabled = True
            txtAlmacen.Focus()

        End If

    End Sub

    Private Sub txtUnidades_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtUnidades.TextChanged

    End Sub

    ''' <summary>
    ''' Shared by the boxes and units fields: Escape drops the current article and returns to the
    ''' article code.
    ''' </summary>
    Private Sub txtUnidades_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtUnidades.KeyDown, txtBultos.KeyDown
        If e.KeyCode = Keys.Escape Then

            BorrarPantalla()
            txtArtCodigo.Focus()

        End If

    End Sub

    Private Sub txtUnidades_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtUnidades.GotFocus

        txtUnidades.BackColor = Color.Yellow
        If Not bolAlmExiste Then txtAlmacen.Focus()

    End Sub

    Private Sub txtUnidades_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtUnidades.LostFocus

        txtUnidades.BackColor = Color.White

    End Sub

    Private Sub txtArtCodigo_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtArtCodigo.LostFocus

        txtArtCodigo.BackColor = Color.White
        Laser.ScannerEnabled = False

    End Sub

	Private Sub txtAlmacen_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtAlmacen.LostFocus
		txtAlmacen.BackColor = Color.White
	End Sub

	''' <summary>
	''' The caption box never keeps focus; it passes focus to whichever entry box is active.
	''' </summary>
	Private Sub txtCaption_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCaption.GotFocus
		If txtAlmacen.Enabled Then
			txtAlmacen.Focus()
		Else
			txtArtCodigo.Focus()
		End If

	End Sub

    ''' <summary>
    ''' The accumulated totals are display only, so focus goes back to the article code.
    ''' </summary>
    Private Sub txtAcum_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtAcum.GotFocus, txtBultosAcum.GotFocus
        txtArtCodigo.Focus()

    End Sub

	''' <summary>
	''' Handles a good scanner read; if reading the text fails the read is ignored.
	''' </summary>
	Private Sub Lectura(ByVal sender As velrara.datacapture.ScannerEngine) Handles Laser.GoodReadEvent
		Dim strEAN As String = String.Empty

        Try
			strEAN = sender.BarcodeDataAsText
        Catch ex As Exception
			Exit Sub
        End Try

        If strEAN <> Nothing Then
			' Codes longer than 14 characters are parsed as EAN-128 and only the article part is
			' used; if none is found the box keeps its current text, and the lookup runs on
			' whatever it holds.
			If Len(strEAN) > 14 Then
				Me.clsEAN128 = New clsEAN128
				Me.clsEAN128.EAN128 = strEAN
				Me.clsEAN128.devDatosEAN128()
				If Me.clsEAN128.EANArticulo.Length > 0 Then txtArtCodigo.Text = Me.clsEAN128.EANArticulo
			Else
				txtArtCodigo.Text = strEAN
			End If
			If txtArtCodigo.Text.Length > 0 Then CompArticulo()
		End If
	End Sub

    ''' <summary>
    ''' Whole boxes only; Tab toggles the sign and Enter moves to units, which is where the save
    ''' happens.
    ''' </summary>
    Private Sub txtBultos_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtBultos.KeyPress
        Dim cmd As SQLite.SQLiteCommand = Nothing
        Dim sqlDr As SQLite.SQLiteDataReader = Nothing
        Dim strSQL As String = Nothing

        Select Case e.KeyChar
            Case "."
                e.Handled = True
            Case Chr(Keys.Back)
            Case Chr(Keys.Tab)
                e.Handled = True

                'Para tecla tabulador, cambio de signo.
                If txtBultos.Text.Trim.Length > 0 Then
                    If txtBultos.Text.Trim.Substring(0, 1) = "-" Then
                        txtBultos.Text = txtBultos.Text.Substring(1)
                    Else
                        txtBultos.Text = "-" & txtBultos.Text
                    End If
                    txtBultos.SelectionStart = txtBultos.Text.Length
                End If


            Case Chr(Keys.Enter)
                e.Handled = True
                txtUnidades.Focus()

            Case Else
                If Not IsNumeric(e.KeyChar) Then e.Handled = True

        End Select

    End Sub

    Private Sub txtBultos_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtBultos.GotFocus

        txtBultos.BackColor = Color.Yellow
        If Not bolAlmExiste Then txtAlmacen.Focus()

    End Sub

    Private Sub txtBultos_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtBultos.LostFocus

        txtBultos.BackColor = Color.White

    End Sub

	Private Function Den_TipoReposicion(ByVal tipo As Integer) As String
		Dim DenTipo As String = ""

		Select Case tipo
			Case enmTipoReposicion.Central
				DenTipo = "CENTRAL"
			Case enmTipoReposicion.Proveedor
				DenTipo = "PROVEEDOR"
		End Select

		Return DenTipo

	End Function

End Class
