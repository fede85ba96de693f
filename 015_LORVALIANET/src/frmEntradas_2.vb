' Captures goods-received lines for one supplier delivery note on a scanner form and writes each
' line to the Cap_Entradas table in SQLite. A scanned or typed code goes to CompArticulo, which
' loads the article into clsArt, refuses unauthorised ones, shows stock and the totals already
' captured, and decides which lot, expiry, box and unit fields are enabled and focused. Enter in
' the units field then checks the date, computes the total quantity and inserts the row, after
' which BorrarPantalla resets the screen for the next code. Lines are keyed by the public fields
' Albaran and Proveedor, and the later handlers rely on clsArt still holding the article
' CompArticulo loaded.
Imports System.Data.SQLite

Public Class frmEntradas_2

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Public Albaran As String
    ''' <summary>
    ''' Supplier code, concatenated straight into both SQL statements and copied into clsArt before
    ''' each article load.
    ''' </summary>
    Public Proveedor As Integer

    ''' <summary>
    ''' When True, CompArticulo refuses an article that does not belong to Proveedor, but only if
    ''' that article has a supplier code above zero.
    ''' </summary>
    Public ControlArticuloProv As Boolean

    ''' <summary>
    ''' Read at load from Cap_HabilitarCajasCompras; when True, every BorrarPantalla re-enables the
    ''' boxes field, undoing the disable CompArticulo applies to articles with zero units per box.
    ''' </summary>
    Private blnPermitirCajas As Boolean
    ''' <summary>
    ''' Device serial number read once at load and saved in the Terminal column of each inserted
    ''' line.
    ''' </summary>
    Private strNSerial As String
    Private reqID As Integer

#Region "CLASES"
    ''' <summary>
    ''' Holds the article most recently loaded by CompArticulo; the units, lot and date handlers
    ''' read its flags and DiasCadCompras, so they depend on that load having run first.
    ''' </summary>
    Private clsArt As New clsArticulo
    Private clsMed As New clsUMedida
#End Region

    ''' <summary>
    ''' Last code passed to CompArticulo, compared with the next one when
    ''' mblnEvitarCodBarrasContinuos is on.
    ''' </summary>
    Private mstrCodBarraAnterior As String
    ''' <summary>
    ''' Loads the article for the code in txtArtCodigo, validates it, fills the info labels and the
    ''' accumulated totals, and prepares the lot, expiry, box and unit fields; the row itself is
    ''' written later by txtUnidades_KeyPress.
    ''' </summary>
    Private Sub CompArticulo()
        ' ''''''''''''''''''''''''''''''''''''''''''''''
        ' REALIZA LA GRABACION DE UNA LINEA DE ENTRADA '
        ' ''''''''''''''''''''''''''''''''''''''''''''''
        Dim cmdComand As SQLiteCommand
        Dim rdrReader As SQLiteDataReader

        Dim sSql As String = Nothing
        Dim dblAcumU, dblAcumB As Decimal
        Dim strCod As String
        Dim blnExiste As Boolean

        dblAcumU = 0
        dblAcumB = 0
        blnExiste = False
        Try
            ' With the repeat check on, a code equal to the previous one is refused and the memory
            ' is cleared, so a third identical read is accepted again: reads A, A, A give
            ' accepted, refused, accepted.
            strCod = txtArtCodigo.Text.Trim
            'Controla que no pueda leerse un artículo dos veces seguidas
            If mblnEvitarCodBarrasContinuos And mstrCodBarraAnterior = strCod Then
                SonidoLecturaError()
                Me.mstrCodBarraAnterior = ""
                MsgBox("Error de lectura. Por favor, repita la captura.", MsgBoxStyle.Critical, "LorvaLia.NET")
                Me.txtArtCodigo.Text = ""
                Me.txtArtCodigo.Focus()
                Exit Sub
            Else
                Me.mstrCodBarraAnterior = strCod
            End If

            'Captura los datos del artículo
            clsArt.Proveedor = Proveedor
            ' Cargar uses the supplier set on clsArt just above. On False the article is shown as
            ' not existing, yet the units field is still enabled, so a line for that code can
            ' still be saved.
            If clsArt.Cargar(strCod) Then
                blnExiste = True
                txtAcum.Text = Nothing
                Me.txtBultosAcum.Text = Nothing

                If Not strCod = "" Then
                    ' A code with a leading dot becomes the article's internal code when that code
                    ' is above zero. Otherwise the dot is kept, as the line is saved with it.
                    If Mid(strCod, 1, 1) = "." Then
                        If clsArt.Codigo > 0 Then
                            strCod = clsArt.Codigo.ToString
                        End If
                    End If
                End If

                lblStock.Text = Format(clsArt.Stock, "###0.000")
                lblMedida.Text = Format(clsArt.Medida, "###0.000")
                If clsArt.UMedida > 0 Then
                    If clsMed.Cargar(clsArt.UMedida) Then
                        lblMedida.Text = lblMedida.Text & Space(1) & clsMed.Nombre
                    End If
                End If
                ' Scale articles replace whatever was scanned with the internal code, in both the
                ' field and strCod, so the totals query and the later insert use the same key.
                If clsArt.TipoBalanza > 0 Then
                    txtArtCodigo.Text = clsArt.Codigo.ToString
                    strCod = clsArt.Codigo.ToString
                End If
                'Controla si el artículo es de reposición central si la política de reposición
                    'es prohibir entradas de compras.
                    If bolProhibirPedidosComprasArtCen And clsArt.TipoReposicion = enmTipoReposicion.Central Then
                        ' Reached when the warehouse policy read at load forbids purchase entries
                        ' and the article restocks centrally; units are disabled and the method
                        ' exits before the totals and field setup, so nothing more happens until a
                        ' new code.
                        Me.lblArtNombre.Text = clsArt.Nombre & Chr(10) & "(TIPO REP.: " & Den_TipoReposicion(clsArt.TipoReposicion) & ")"
                        Me.lblArtNombre.ForeColor = Color.Red
                        Me.txtUnidades.Enabled = False
                        SonidoLecturaError()
                        Me.txtArtCodigo.SelectAll()
                        Me.txtArtCodigo.Focus()
                        Exit Sub
                    End If

                ' An article marked Baja or Bloqueo, or, with ControlArticuloProv on, one tied to
                ' another supplier while having a supplier code above zero, is refused the same
                ' way.
                If clsArt.Baja Or clsArt.Bloqueo Or (ControlArticuloProv And Not clsArt.PertenceAlProveedor(Proveedor) And clsArt.Proveedor > 0) Then
                    Me.lblArtNombre.Text = clsArt.Nombre & Chr(10) & "(NO AUTORIZADO)"
                    Me.lblArtNombre.ForeColor = Color.Red
                    Me.txtUnidades.Enabled = False
                    SonidoLecturaError()
                    Me.txtArtCodigo.SelectAll()
                    Me.txtArtCodigo.Focus()
                    Exit Sub
                End If

                Me.txtUnidades.Enabled = True
                Me.lblArtNombre.Text = clsArt.Nombre
                Me.lblArtNombre.ForeColor = Color.Navy
                SonidoLecturaOK()

                'MOSTRAR PEDIDO EN PANTALLA
                sSql = "SELECT Bultos, Unidades FROM Cap_Entradas" & _
                       " WHERE Cod_Proveedor =" & Proveedor & _
                       " AND DocumentoSTR = @Albaran" & _
                       " AND Cod_Articulo = @Articulo"
                'Suma las unidades útiles que se han capturado sobre este artículo y proveedor en este pedido.
                cmdComand = New SQLiteCommand(sSql, conAlrivan)
                ' The code bound here is strCod after the dot and scale replacements, matching
                ' what txtUnidades_KeyPress writes, so the sums cover earlier lines of this
                ' article on this note; no rows leave both totals at 0.
                cmdComand.Parameters.AddWithValue("@Albaran", Me.Albaran & "")
                cmdComand.Parameters.AddWithValue("@Articulo", strCod)
                rdrReader = cmdComand.ExecuteReader
                'Suma las unidades útiles que se han capturado sobre este artículo y proveedor en este pedido.
                Do While rdrReader.Read
                    ' Returns are stored as negative quantities, so they subtract: earlier lines
                    ' of 2 boxes/24 units and -1 box/-12 units show 1 and 12.
                    dblAcumB = dblAcumB + CDec(rdrReader("Bultos"))
                    dblAcumU = dblAcumU + CDec(rdrReader("Unidades"))
                Loop
                rdrReader.Close()
                rdrReader.Dispose()
                cmdComand.Dispose()

                Me.txtAcum.Text = dblAcumU.ToString
                Me.txtBultosAcum.Text = dblAcumB.ToString
                ' Format with an empty pattern gives the plain number; txtUnidades_KeyPress
                ' multiplies boxes by this label's text, and a value of zero also disables the
                ' boxes field.
                Me.lblUxC.Text = Format(clsArt.UxCaja, "")
                If clsArt.UxCaja = 0 Then Me.txtBultos.Enabled = False
            Else    'No existe el artículo
                Me.txtUnidades.Enabled = True
                Me.lblArtNombre.Text = "EL ARTÍCULO NO EXISTE"
                Me.lblArtNombre.ForeColor = Color.Red
                SonidoLecturaError()
            End If

        Catch E As System.Data.SQLite.SQLiteException
            ' Only SQLite errors are caught; after the message the method still falls through to
            ' the field setup below.
            MsgBox(E.Message, MsgBoxStyle.Critical, "LorvaLia.NET")
        End Try

        ' Runs after a normal finish or a caught SQLite error, not after the early exits above,
        ' and uses whatever clsArt holds at this point.
        Me.txtLote.Text = Nothing
        txtBultos.Text = Nothing
        ' A scale article with a default quantity prefills the units field with it.
        If clsArt.TipoBalanza > 0 And clsArt.UnidadesBalanza > 0 Then
            txtUnidades.Text = clsArt.UnidadesBalanza.ToString
        Else
            txtUnidades.Text = Nothing
        End If


        'Activa la caducidad. Si no tiene la ficha configurada activa el día de caducidad de compras.
        chkSinCargo.Checked = False
        ' Three cases: lot or expiry control enables those fields as the article sets them;
        ' otherwise a positive DiasCadCompras enables only the date; otherwise all are disabled.
        ' Focus goes to the first field still to be filled.
        If clsArt.ControlCaducidad Or clsArt.ControlLotes Then

            HabilitarLoteCaducidad(clsArt.ControlLotes, clsArt.ControlCaducidad)

            ' clsEAN128 is recreated empty each time the code field gets focus, so EANArticulo is
            ' non-empty only when Lectura has just parsed a long barcode; its lot and expiry then
            ' fill the fields and focus skips past them.
            If Me.clsEAN128.EANArticulo <> "" Then
                Me.txtLote.Text = Me.clsEAN128.Lote
                Me.txtDia.Text = Me.clsEAN128.FechaCaducidad.Day.ToString
                Me.txtMes.Text = Me.clsEAN128.FechaCaducidad.Month.ToString
                Me.txtAño.Text = Me.clsEAN128.FechaCaducidad.Year.ToString
                If clsArt.TipoBalanza > 0 And clsArt.UnidadesBalanza > 0 Then
                    Me.txtUnidades.Focus()
                ElseIf Me.txtBultos.Enabled = True Then
                    Me.txtBultos.Focus()
                Else
                    Me.txtUnidades.Focus()
                End If
            Else
                If clsArt.ControlLotes Then
                    Me.txtLote.Focus()
                Else
                    Me.txtDia.Focus()
                End If
            End If

            'Habilita la fecha de caducidad si la ficha de artículo lo tiene definido.
        ElseIf clsArt.DiasCadCompras > 0 Then

            HabilitarCaducidad2()
            Me.txtDia.Focus()

        Else

            HabilitarLoteCaducidad()

            If clsArt.TipoBalanza > 0 And clsArt.UnidadesBalanza > 0 Then
                Me.txtUnidades.Focus()
            ElseIf Me.txtBultos.Enabled Then
                Me.txtBultos.Focus()
            Else
                Me.txtUnidades.Focus()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Enter is swallowed and loads the article when the code is not empty.
    ''' </summary>
    Private Sub txtArtCodigo_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtArtCodigo.KeyPress

        Select Case e.KeyChar
            Case Chr(13)
                e.Handled = True
                If txtArtCodigo.Text <> Nothing Then
                    CompArticulo()
                End If

                'Ctrl+I. No comments!
            Case Chr(9)
                ' Tab, which is also Ctrl+I, is swallowed and appends a dash to the code, leaving
                ' the caret at the end.
                e.Handled = True
                Me.txtArtCodigo.Text = Me.txtArtCodigo.Text & "-"
                Me.txtArtCodigo.SelectionStart = Me.txtArtCodigo.Text.Length

        End Select

    End Sub

    ''' <summary>
    ''' Filters the units field to digits, one dot, Backspace and a Tab sign toggle, and on Enter
    ''' builds and inserts the entry line.
    ''' </summary>
    Private Sub txtUnidades_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtUnidades.KeyPress

        Dim cmdComand As SQLiteCommand = Nothing
        Dim dblCant As Decimal
        Dim intEsRef As Integer
        Dim strCod, strLote, strFecha As String
        Dim iSinCargo As Short
        Dim strSql As String = Nothing
        Dim blnExiste As Boolean
        Dim dat As Date

        strFecha = Nothing
        blnExiste = False
        strLote = Me.txtLote.Text.Trim

        Select Case e.KeyChar
            ' A second dot is refused; the quantity is later read with Val, which always takes the
            ' dot as the decimal separator.
            Case "."
                'Comprueba que no se haya introducido ya un punto
                If InStr(txtUnidades.Text, ".") <> 0 Then
                    e.Handled = True
                End If
            Case Chr(8)
            Case Chr(9)    'Cambia el signo de las unidades para realizar devoluciones.
                e.Handled = True
                ' Tab flips a leading minus, so the same field records returns as negative units.
                If txtUnidades.Text.Trim.Length > 0 Then
                    If txtUnidades.Text.Trim.Substring(0, 1) = "-" Then
                        txtUnidades.Text = txtUnidades.Text.Substring(1)
                    Else
                        txtUnidades.Text = "-" & txtUnidades.Text
                    End If
                    Me.txtUnidades.SelectionStart = Me.txtUnidades.Text.Length
                End If

            Case Chr(13)
                e.Handled = True
                ' The date is checked only when all three parts are filled; a partial date counts
                ' as none and the fixed date text in the Else branch is saved. An impossible date
                ' such as day 30 of month 2 clears the parts and returns to the day without
                ' saving; a valid one is saved as two-digit day, two-digit month and four-digit
                ' year with slashes, whatever the culture.
                If txtDia.Text <> Nothing And txtMes.Text <> Nothing And txtAño.Text <> Nothing Then
                    Try
                        'Crea una fecha válida para la base
                        dat = New Date(CInt(Me.txtAño.Text), CInt(Me.txtMes.Text), CInt(Me.txtDia.Text))

                        'Devuelve DD/MM/YYYY
                        strFecha = Format(Val(txtDia.Text), "00") & "/" & Format(Val(txtMes.Text), "00") & "/" & Format(Val(txtAño.Text), "0000")
                    Catch ex As Exception
                        Me.txtDia.Text = Nothing
                        Me.txtMes.Text = Nothing
                        Me.txtAño.Text = Nothing
                        Me.txtDia.Focus()
                        Exit Sub
                    End Try
                Else
                    strFecha = "01/01/1900"
                End If
                ' An empty boxes field or a lone minus, an empty units-per-box label and empty
                ' units all become 0 so the conversions below don't fail.
                If txtBultos.Text.Trim = "" Or txtBultos.Text.Trim = "-" Then txtBultos.Text = "0"
                If lblUxC.Text.Trim = "" Then lblUxC.Text = "0"
                If txtUnidades.Text.Trim = "" Then txtUnidades.Text = "0"
                ' Total units = boxes × units per box + loose units; 3 boxes of 12 plus 4 units
                ' give 40, and -3 boxes of 12 give -36.
                dblCant = CDec(txtBultos.Text) * CDec(lblUxC.Text) + CDec(Val(txtUnidades.Text))

                ' A total of zero saves nothing and just clears the screen for the next code.
                If dblCant = 0 Then
                    Me.BorrarPantalla()
                    Me.txtArtCodigo.Focus()
                    Exit Sub
                End If

                ' With an empty code the insert is skipped, but the screen is still cleared below.
                If txtArtCodigo.Text <> Nothing Then

                    'Altas de unidades normales
                    If chkSinCargo.Checked Then
                        iSinCargo = 1
                    Else
                        iSinCargo = 0
                    End If
                    Try
                        ' An empty lot is saved as a single dot.
                        If strLote = Nothing Then strLote = "."
                        strCod = Me.txtArtCodigo.Text.Trim
                        intEsRef = 0
                        ' Same key rule as CompArticulo: a dot-prefixed code becomes the internal
                        ' code when that is above zero; otherwise the dotted text is kept and
                        ' EsRef is set to 1.
                        If Me.txtArtCodigo.Text.Trim <> "" Then
                            If Mid(Me.txtArtCodigo.Text.Trim, 1, 1) = "." Then
                                If clsArt.Codigo > 0 Then
                                    strCod = clsArt.Codigo.ToString
                                Else
                                    intEsRef = 1
                                    strCod = Me.txtArtCodigo.Text.Trim
                                End If
                            End If
                        End If
                        'INSERT CABECERA
                        strSql = "INSERT INTO Cap_Entradas" & _
                                 " (Terminal, Cod_Proveedor, DocumentoSTR, Cod_Articulo, Bultos, Unidades, Lote, Caducidad, SinCargo, EsRef)" & _
                                 " VALUES" & _
                                 " (@Terminal, " & _
                                 Proveedor & ", @Albaran, @Articulo, " & _
                                 CDec(txtBultos.Text.Trim) & _
                                 ", " & Replace(dblCant, ",", ".") & ", @Lote, @Caducidad, " & _
                                 CInt(iSinCargo) & ", " & _
                                 intEsRef & ")"


                        ' Bultos gets the box count as typed while Unidades gets the full total, 3
                        ' and 40 in the example above. dblCant is concatenated rather than bound,
                        ' so Replace turns a comma decimal separator into a dot for the SQL
                        ' literal.
                        cmdComand = New SQLiteCommand(strSql, conAlrivan)
                        cmdComand.Parameters.AddWithValue("@Terminal", Me.strNSerial & "")
                        cmdComand.Parameters.AddWithValue("@Albaran", Me.Albaran & "")
                        cmdComand.Parameters.AddWithValue("@Articulo", strCod)
                        cmdComand.Parameters.AddWithValue("@Lote", strLote)
                        cmdComand.Parameters.AddWithValue("@Caducidad", strFecha)
                        cmdComand.ExecuteNonQuery()
                    Catch ex As SQLiteException
                        MsgBox(ex.Message, MsgBoxStyle.Critical, "LorvaLia.NET")
                    Finally
                        cmdComand.Dispose()
                    End Try
                End If
                ' Reached after a save or a caught SQLite error alike, so the screen resets either
                ' way.
                BorrarPantalla()
                Me.txtArtCodigo.Focus()
            Case Else
                ' Any other key that is not a digit is swallowed.
                If Not IsNumeric(e.KeyChar) Then e.Handled = True
        End Select

    End Sub

    Private Sub frmEntradas_2_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        clsArt = Nothing
        clsMed = Nothing
        Me.clsEAN128 = Nothing
    End Sub

    Private Sub frmEntradas_2_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' Releases the scanner engine when the form closes.
        Me.Laser.Dispose()
    End Sub

    ''' <summary>
    ''' F4 toggles only while units are typed; the checkbox handler then sends focus back to boxes
    ''' or units, and the state is saved as SinCargo 1 or 0.
    ''' </summary>
    Private Sub frmEntradas_2_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyUp
        'Simula el apartado "Sin cargo" por si no quiere o no tiene acceso al menú.
        If e.KeyCode = Windows.Forms.Keys.F4 And Not txtUnidades.Text = Nothing Then
            If chkSinCargo.Checked Then
                chkSinCargo.Checked = False
            Else
                chkSinCargo.Checked = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Compared with clsArt.TipoReposicion; only Central triggers the refusal in CompArticulo.
    ''' </summary>
    Public Enum enmTipoReposicion
        Proveedor = 0
        Central = 1
        Todos = 2
    End Enum
    ''' <summary>
    ''' Loaded from Config at form load; turns on the repeated-read check in CompArticulo.
    ''' </summary>
    Private mblnEvitarCodBarrasContinuos As Boolean
    ''' <summary>
    ''' Long-barcode parser; a fresh empty instance replaces it whenever the code field gets focus.
    ''' </summary>
    Private clsEAN128 As clsEAN128
    ''' <summary>
    ''' Read at load; with these on, Validar_LoteCaducidad requires a lot or a date for articles
    ''' that control them.
    ''' </summary>
    Private blnLoteObligatorio As Boolean
    Private blnCaducidadObligatorio As Boolean
    ''' <summary>
    ''' Read at load from the inventory warehouse; with it on, CompArticulo refuses centrally
    ''' restocked articles.
    ''' </summary>
    Private bolProhibirPedidosComprasArtCen As Boolean

    Private Sub frmEntradas_2_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim clsVelrara As clsVelrara
        Dim cmdComando As SQLiteCommand = Nothing
        Dim rdrReader As SQLiteDataReader = Nothing
        Dim strSql, strParam As String

        Me.txtArtCodigo.Focus()
        mblnEvitarCodBarrasContinuos = Config.Instance.EvitarCodBarrasContinuos

        clsVelrara = New clsVelrara
        ' The serial is read once and kept for the Terminal column.
        strNSerial = clsVelrara.DevNSerie
        clsVelrara = Nothing

        strSql = "SELECT a.ProhibirPedidosComprasArtCen, a.Codigo FROM Almacenes a INNER JOIN Empresas e ON e.Almacen_Inventario=a.Codigo"
        ' The flag is read from the inventory warehouse of the company through conAlrivanM. Only
        ' the first row is used, and no row means False.
        cmdComando = New SQLiteCommand(strSql, conAlrivanM)
        rdrReader = cmdComando.ExecuteReader
        If rdrReader.Read() Then
            bolProhibirPedidosComprasArtCen = CBool(rdrReader!ProhibirPedidosComprasArtCen)
        Else
            bolProhibirPedidosComprasArtCen = False
        End If
        rdrReader.Close()
        rdrReader.Dispose()
        cmdComando.Dispose()

        ' A missing parameter leaves blnPermitirCajas False; otherwise Val reads the leading
        ' number, so "1" gives True and "0" gives False.
        strParam = DevParametros("Cap_HabilitarCajasCompras")
        If Not strParam = "" Then
            blnPermitirCajas = CBool(Val(strParam))
            If blnPermitirCajas Then Me.txtBultos.Enabled = True
        End If

        ' Missing or non-numeric values give 0 and so False.
        blnLoteObligatorio = CBool(Val(modMain.DevParametros("Cap_LoteObligatorio")))
        blnCaducidadObligatorio = CBool(Val(modMain.DevParametros("Cap_CaducidadObligatorio")))
    End Sub

    ''' <summary>
    ''' Asks for confirmation; answering No returns focus to the code field.
    ''' </summary>
    Private Sub cmdSalir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSalir.Click
        If MsgBox("¿Fin de la Entrada?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "LorvaLia.NET") = MsgBoxResult.Yes Then
            Me.Close()
        Else
            Me.txtArtCodigo.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Clears every input and info field for the next code; the boxes field is re-enabled only when
    ''' boxes are allowed, since CompArticulo may have disabled it.
    ''' </summary>
    Private Sub BorrarPantalla()
        txtArtCodigo.Text = Nothing
        Me.lblArtNombre.Text = Nothing
        txtUnidades.Text = Nothing
        Me.txtAcum.Text = Nothing
        Me.txtBultos.Text = Nothing
        Me.txtBultosAcum.Text = Nothing
        Me.txtLote.Text = Nothing
        Me.lblStock.Text = Nothing
        Me.lblMedida.Text = Nothing
        Me.txtDia.Text = Nothing
        Me.txtMes.Text = Nothing
        Me.txtAño.Text = Nothing
        Me.chkSinCargo.Checked = False
        Me.lblUxC.Text = Nothing
        If Me.blnPermitirCajas Then Me.txtBultos.Enabled = True
    End Sub

    Private Sub txtArtCodigo_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtArtCodigo.KeyDown
        If e.KeyCode = Windows.Forms.Keys.Escape Then
            ' Escape in the code field leads to the same exit prompt as the exit button.
            cmdSalir_Click(sender, e)
        End If
    End Sub

    ''' <summary>
    ''' Each focus arms the scanner and starts a new empty barcode parser, dropping the lot and
    ''' expiry of the previous scan.
    ''' </summary>
    Private Sub txtArtCodigo_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtArtCodigo.GotFocus
        txtArtCodigo.BackColor = Color.Yellow
        Me.Laser.ScannerEnabled = True
        Me.clsEAN128 = New clsEAN128
        Me.clsEAN128.EANArticulo = ""
    End Sub

    Private Sub txtArtCodigo_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtArtCodigo.LostFocus
        Me.txtArtCodigo.BackColor = Color.White
        ' The scanner is off whenever the code field lacks focus, so reads only arrive while it
        ' has it.
        Me.Laser.ScannerEnabled = False
    End Sub

    Private Sub txtLote_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtLote.GotFocus
        Me.txtLote.BackColor = Color.Yellow
    End Sub

    Private Sub txtLote_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtLote.LostFocus
        Me.txtLote.BackColor = Color.White
    End Sub

    Private Sub txtBultos_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtBultos.GotFocus
        ' Entering boxes or units runs the lot and expiry check; on failure it moves focus back to
        ' the lot or day and warns, and the highlight is skipped.
        If Me.Validar_LoteCaducidad Then
            Me.txtBultos.BackColor = Color.Yellow
        End If
    End Sub

    Private Sub txtBultos_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtBultos.LostFocus
        Me.txtBultos.BackColor = Color.White
    End Sub

    Private Sub txtUnidades_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtUnidades.LostFocus
        Me.txtUnidades.BackColor = Color.White
    End Sub

    Private Sub txtUnidades_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtUnidades.GotFocus
        If Me.Validar_LoteCaducidad Then
            Me.txtUnidades.BackColor = Color.Yellow
        End If
    End Sub

    Private Sub txtDia_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtDia.GotFocus
        Me.txtDia.BackColor = Color.Yellow
        ' Selecting all lets a new value replace the old one on typing.
        Me.txtDia.SelectAll()
    End Sub

    Private Sub txtDia_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtDia.LostFocus
        Me.txtDia.BackColor = Color.White
    End Sub

    Private Sub txtMes_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtMes.LostFocus
        Me.txtMes.BackColor = Color.White
    End Sub

    Private Sub txtMes_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtMes.GotFocus
        Me.txtMes.BackColor = Color.Yellow
        Me.txtMes.SelectAll()
    End Sub

    Private Sub txtAño_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtAño.LostFocus
        Me.txtAño.BackColor = Color.White
    End Sub

    Private Sub txtAño_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtAño.GotFocus
        Me.txtAño.BackColor = Color.Yellow
        Me.txtAño.SelectAll()
    End Sub

    ''' <summary>
    ''' Tab is swallowed; Enter with an empty or zero day fills today's day as two digits and moves
    ''' on to the month. No characters are filtered here, so the full date is checked in
    ''' txtAño_KeyPress or on save.
    ''' </summary>
    Private Sub txtDia_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtDia.KeyPress
        Select Case e.KeyChar
            Case Chr(9)
                e.Handled = True
            Case Chr(13)
                e.Handled = True
                If Val(txtDia.Text) = 0 Then
                    txtDia.Text = Format(Microsoft.VisualBasic.Day(Now), "00")
                End If
                Me.txtMes.Focus()
        End Select
    End Sub

    ''' <summary>
    ''' Enter accepts 0 to 12: 0 or empty becomes the current month and the year is then guessed;
    ''' above 12 clears the month and keeps focus there.
    ''' </summary>
    Private Sub txtMes_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtMes.KeyPress
        Dim bolConv As Double
        Dim dat As Date
        Select Case e.KeyChar

            Case Chr(9)
                e.Handled = True
            Case Chr(13)

                e.Handled = True
                bolConv = Val(txtMes.Text)

                If bolConv >= 0 And bolConv <= 12 Then

                    If Val(txtMes.Text) = 0 Then
                        txtMes.Text = Format(Microsoft.VisualBasic.Month(Now), "00")
                    End If

                    Try

                        ' The day and month in the current year decide the year: a date not yet
                        ' past keeps this year, an earlier one gets next year. If the pair is
                        ' invalid, the year is left untouched and focus still moves to it.
                        dat = New Date(Microsoft.VisualBasic.Year(Now), CInt(Me.txtMes.Text), CInt(Me.txtDia.Text))

                        If dat >= Today Then
                            Me.txtAño.Text = Format(Microsoft.VisualBasic.Year(Now), "0000")
                        Else
                            Me.txtAño.Text = Format(Microsoft.VisualBasic.Year(Now) + 1, "0000")
                        End If
                    Catch ex As Exception

                    End Try

                    Me.txtAño.Focus()

                ElseIf bolConv > 12 Then
                    Me.txtMes.Text = Nothing
                    Me.txtMes.Focus()

                End If

        End Select

    End Sub

    ''' <summary>
    ''' Enter validates the full date: an expired one is refused and cleared; one within
    ''' DiasCadCompras days is warned and sent back to the day without clearing; otherwise focus
    ''' moves to boxes or units.
    ''' </summary>
    Private Sub txtAño_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtAño.KeyPress
        Dim dat As Date
        Dim dif As Long
        Select Case e.KeyChar
            Case Chr(9)
                e.Handled = True
            Case Chr(13)
                e.Handled = True

                Try
                    dat = New Date(CInt(Me.txtAño.Text), CInt(Me.txtMes.Text), CInt(Me.txtDia.Text))

                    If dat < Today Then 'CADUCADO
                        MessageBox.Show("No se debe dar entradas a un artículo caducado.", "¡ATENCION!", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                        Me.txtDia.Text = Nothing
                        Me.txtMes.Text = Nothing
                        Me.txtAño.Text = Nothing
                        Me.txtDia.Focus()
                    Else

                        ' Whole days from today to expiry; with DiasCadCompras 7, an expiry 5 days
                        ' ahead gives 5 and is warned while 8 days ahead passes. Today itself
                        ' gives 0, which is warned even when DiasCadCompras is 0.
                        dif = DateDiff(DateInterval.Day, Today, dat)

                        'A PUNTO DE CADUCAR
                        If dif <= Me.clsArt.DiasCadCompras Then
                            MessageBox.Show("No se debe dar entradas a un artículo cercano a caducar.", "¡ATENCION!", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                            Me.txtDia.Focus()
                        Else
                            If Me.txtBultos.Enabled Then
                                Me.txtBultos.Focus()
                            Else
                                Me.txtUnidades.Focus()
                            End If
                        End If
                    End If

                Catch ex As Exception
                    ' A date that can't be built, including non-numeric text, clears all three
                    ' parts.
                    Me.txtDia.Text = Nothing
                    Me.txtMes.Text = Nothing
                    Me.txtAño.Text = Nothing
                    Me.txtDia.Focus()
                End Try

        End Select
    End Sub

    ''' <summary>
    ''' Focus landing on txtCaption, txtAcum or txtBultosAcum is sent straight back to the code
    ''' field, so those fields can't be edited.
    ''' </summary>
    Private Sub txtCaption_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCaption.GotFocus
        Me.txtArtCodigo.Focus()
    End Sub

    Private Sub txtMes_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtMes.KeyDown
        If e.KeyCode = Windows.Forms.Keys.Escape Then
            Me.txtDia.Focus()
        End If
    End Sub

    Private Sub txtAño_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtAño.KeyDown
        If e.KeyCode = Windows.Forms.Keys.Escape Then
            Me.txtMes.Focus()
        End If
    End Sub

    Private Sub txtAcum_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtAcum.GotFocus
        Me.txtArtCodigo.Focus()
    End Sub

    'Captura de datos del láser
    Private Sub Lectura(ByVal sender As velrara.datacapture.ScannerEngine) Handles Laser.GoodReadEvent
        Dim strData As String = String.Empty

        Try
            strData = sender.BarcodeDataAsText '// Read messaged data payload
        Catch ex As Exception
            Return
        End Try

        If Not strData = Nothing Then
            ' Payloads longer than 14 characters are parsed as EAN-128 and only the article part
            ' goes into the code field; if no article part is found, the field keeps its previous
            ' text. Shorter payloads are used as they are.
            If Len(strData) > 14 Then
                Me.clsEAN128.EAN128 = strData
                Me.clsEAN128.devDatosEAN128()
                If Me.clsEAN128.EANArticulo.Length > 0 Then
                    Me.txtArtCodigo.Text = Me.clsEAN128.EANArticulo
                End If
            Else
                Me.txtArtCodigo.Text = strData
            End If
            ' CompArticulo then runs on whatever the field holds, taking lot and expiry from
            ' clsEAN128 when it was filled.
            If Me.txtArtCodigo.Text.Length > 0 Then
                CompArticulo()
            End If
        End If
    End Sub

    ''' <summary>
    ''' With no arguments it disables both the lot and the date; each flag enables its own labels
    ''' and fields.
    ''' </summary>
    Private Sub HabilitarLoteCaducidad(Optional ByVal bolHabLote As Boolean = False, Optional ByVal bolHabCaducidad As Boolean = False)
        Me.lblLote.Enabled = bolHabLote
        Me.txtLote.Enabled = bolHabLote
        Me.lblCaducidad.Enabled = bolHabCaducidad
        Me.lblCad1.Enabled = bolHabCaducidad
        Me.lblCad2.Enabled = bolHabCaducidad
        Me.txtDia.Enabled = bolHabCaducidad
        Me.txtMes.Enabled = bolHabCaducidad
        Me.txtAño.Enabled = bolHabCaducidad
    End Sub

    ''' <summary>
    ''' Enables only the expiry date, for articles whose sole rule is a positive DiasCadCompras.
    ''' </summary>
    Private Sub HabilitarCaducidad2()
        Me.lblLote.Enabled = False
        Me.txtLote.Enabled = False
        Me.lblCaducidad.Enabled = True
        Me.lblCad1.Enabled = True
        Me.lblCad2.Enabled = True
        Me.txtDia.Enabled = True
        Me.txtMes.Enabled = True
        Me.txtAño.Enabled = True
    End Sub

    ''' <summary>
    ''' Any change of the free-of-charge box, including F4 and the resets that uncheck it, moves
    ''' focus to boxes or units.
    ''' </summary>
    Private Sub chkSinCargo_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkSinCargo.CheckStateChanged
        If Me.txtBultos.Enabled Then
            Me.txtBultos.Focus()
        Else
            Me.txtUnidades.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Enter with a non-blank lot moves to the day if dates are enabled, else boxes, else units; a
    ''' blank lot keeps focus here.
    ''' </summary>
    Private Sub txtLote_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtLote.KeyPress
        Select Case e.KeyChar
            Case Chr(9)
                e.Handled = True
            Case Chr(13)
                e.Handled = True
                If Me.txtLote.Text.Trim <> Nothing Then
                    If Me.txtDia.Enabled Then
                        Me.txtDia.Focus()
                    ElseIf Me.txtBultos.Enabled Then
                        Me.txtBultos.Focus()
                    Else
                        Me.txtUnidades.Focus()
                    End If
                End If
        End Select

    End Sub

    ''' <summary>
    ''' Escape in the lot field abandons the article and returns to the code.
    ''' </summary>
    Private Sub txtLote_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtLote.KeyDown
        If e.KeyCode = Windows.Forms.Keys.Escape Then
            BorrarPantalla()
            Me.txtArtCodigo.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Escape in the day goes back to the lot when it is enabled, otherwise abandons the article.
    ''' </summary>
    Private Sub txtDia_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtDia.KeyDown
        If e.KeyCode = Windows.Forms.Keys.Escape Then
            If Me.txtLote.Enabled Then
                Me.txtLote.Focus()
            Else
                BorrarPantalla()
                Me.txtArtCodigo.Focus()
            End If
        End If
    End Sub

    Private Sub txtBultosAcum_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtBultosAcum.GotFocus
        Me.txtArtCodigo.Focus()
    End Sub

    ''' <summary>
    ''' Boxes take whole numbers only: the dot is refused, Tab toggles the sign for returns, Enter
    ''' moves to units and other non-digits are swallowed.
    ''' </summary>
    Private Sub txtBultos_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtBultos.KeyPress
        Dim strSql As String = Nothing
        Select Case e.KeyChar
            Case "."
                e.Handled = True
            Case Chr(8)
                'Borrar
            Case Chr(9)    'Cambia el signo de las cajas para realizar devoluciones.
                e.Handled = True
                If txtBultos.Text.Trim.Length > 0 Then
                    If txtBultos.Text.Trim.Substring(0, 1) = "-" Then
                        txtBultos.Text = txtBultos.Text.Substring(1)
                    Else
                        txtBultos.Text = "-" & txtBultos.Text
                    End If
                    Me.txtBultos.SelectionStart = Me.txtBultos.Text.Length
                End If
            Case Chr(13)
                e.Handled = True
                Me.txtUnidades.Focus()
            Case Else
                If Not IsNumeric(e.KeyChar) Then
                    e.Handled = True
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Escape clears boxes and steps back to the day, then the lot, or abandons the article when
    ''' neither is enabled.
    ''' </summary>
    Private Sub txtBultos_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtBultos.KeyDown
        If e.KeyCode = Windows.Forms.Keys.Escape Then
            Me.txtBultos.Text = Nothing
            If Me.txtDia.Enabled Then
                Me.txtDia.Focus()
            ElseIf Me.txtLote.Enabled Then
                Me.txtLote.Focus()
            Else
                Me.BorrarPantalla()
                Me.txtArtCodigo.Focus()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Escape clears units and the free-of-charge flag and steps back to boxes, day or lot,
    ''' whichever is first enabled.
    ''' </summary>
    Private Sub txtUnidades_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtUnidades.KeyDown
        If e.KeyCode = Windows.Forms.Keys.Escape Then
            Me.txtUnidades.Text = Nothing
            chkSinCargo.Checked = False

            If Me.txtBultos.Enabled Then
                Me.txtBultos.Focus()
            ElseIf Me.txtDia.Enabled Then
                Me.txtDia.Focus()
            ElseIf Me.txtLote.Enabled Then
                Me.txtLote.Focus()
            Else
                Me.BorrarPantalla()
                Me.txtArtCodigo.Focus()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns False, after moving focus and warning, when lots are mandatory, the article controls
    ''' lots and the lot is empty; otherwise, when dates are mandatory and the article controls
    ''' expiry, when the date is missing, invalid, past or within DiasCadCompras days. A lot failure
    ''' skips the date checks.
    ''' </summary>
    Private Function Validar_LoteCaducidad() As Boolean
        Dim dif As Long
        Dim dat As Date

        Validar_LoteCaducidad = True

        If Me.clsArt.ControlLotes And Me.blnLoteObligatorio And Me.txtLote.Text = "" Then
            Validar_LoteCaducidad = False
            Me.txtLote.Focus()
            MessageBox.Show("El lote es obligatorio.", "¡ATENCION!", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
        ElseIf Me.clsArt.ControlCaducidad And Me.blnCaducidadObligatorio Then
            If Me.txtDia.Text = "" Or Me.txtMes.Text = "" Or Me.txtAño.Text = "" Then
                Validar_LoteCaducidad = False
                Me.txtDia.Focus()
                MessageBox.Show("La fecha de caducidad es obligatoria.", "¡ATENCION!", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
            Else
                Try
                    dat = New Date(CInt(Me.txtAño.Text), CInt(Me.txtMes.Text), CInt(Me.txtDia.Text))
                Catch ex As Exception
                    Me.txtDia.Text = Nothing
                    Me.txtMes.Text = Nothing
                    Me.txtAño.Text = Nothing
                    Validar_LoteCaducidad = False
                    Me.txtDia.Focus()
                    MessageBox.Show("La fecha de caducidad es obligatoria.", "¡ATENCION!", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                    Exit Function
                End Try

                If dat < Today Then 'CADUCADO
                    Validar_LoteCaducidad = False
                    Me.txtDia.Focus()
                    MessageBox.Show("No se debe dar entradas a un artículo caducado.", "¡ATENCION!", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                Else

                    dif = DateDiff(DateInterval.Day, Today, dat)

                    'A PUNTO DE CADUCAR
                    If dif <= Me.clsArt.DiasCadCompras Then
                        Validar_LoteCaducidad = False
                        Me.txtDia.Focus()
                        MessageBox.Show("No se debe dar entradas a un artículo cercano a caducar.", "¡ATENCION!", MessageBoxButtons.OK, MessageBoxIcon.Warning, MessageBoxDefaultButton.Button1)
                    End If
                End If
            End If
        End If

    End Function

    ''' <summary>
    ''' Names a restock type for the refusal label; any value other than Central or Proveedor gives
    ''' an empty string.
    ''' </summary>
    Private Function Den_TipoReposicion(ByVal tipo As Integer) As String
        Dim den As String = ""
        Select Case tipo
            Case enmTipoReposicion.Central
                den = "CENTRAL"
            Case enmTipoReposicion.Proveedor
                den = "PROVEEDOR"
        End Select
        Den_TipoReposicion = den
    End Function

    Private Sub txtBultos_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtBultos.KeyUp

    End Sub
End Class
