Imports velrara.datacapture
Imports System.Data.SQLite

''' <summary>
''' Transfer capture for a warehouse without location control: destination warehouse (typed,
''' chosen with F3, or read from an order barcode), then article, boxes and units into
''' Cap_Traspasos, as frmTraspasosUbic does without the origin location.
''' </summary>
Public Class frmTraspasos

    ''' <summary>
    ''' The designer's controls must exist before the Load handler and the other handlers touch
    ''' them.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'El Diseñador de Windows Forms requiere esta llamada.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Read once on load and written only into the Terminal column of inserted rows.
    ''' </summary>
    Private strNSerial As String

    ''' <summary>
    ''' Last code passed to the lookup, used by the repeated-read check in CompArticulo.
    ''' </summary>
    Private mstrCodBarraAnterior As String
    ''' <summary>
    ''' Copied from Config on load; it turns the repeated-read check on.
    ''' </summary>
    Private mblnEvitarCodBarrasContinuos As Boolean

    Private clsArt As New clsArticulo
    ''' <summary>
    ''' Loader for unit-of-measure names, used only when an article has a UMedida above 0.
    ''' </summary>
    Private clsMed As New clsUMedida
    ''' <summary>
    ''' Set from the Cap_HabilitarCajasTraspasos parameter; when True, BorrarPantalla re-enables the
    ''' boxes field after an article with no units per box disabled it.
    ''' </summary>
    Private blnPermitirCajas As Boolean
    ''' <summary>
    ''' True only after CargarAlmacen finds the warehouse; warehouse focus and text changes clear
    ''' it, and it gates the article, boxes and units fields.
    ''' </summary>
    Private bolAlmExiste As Boolean = False
    ''' <summary>
    ''' Tells Lectura which field a scan belongs to; it is set when the warehouse or article field
    ''' gets focus.
    ''' </summary>
    Private strControlActivo As String
    ''' <summary>
    ''' Full order barcode read in the warehouse field, or empty; from it the order number saved
    ''' with new rows is derived.
    ''' </summary>
    Private strCodPedidoAlmacen As String

    ''' <summary>
    ''' Units proposed when an article has no boxes and no fixed scale units; 0 means no default.
    ''' </summary>
    Private dblUnidadesDefault As Double
    ''' <summary>
    ''' True when the Cap_TraspLecturaEANPedidoAlm parameter is non-zero; only then are scans in the
    ''' warehouse field used as order barcodes.
    ''' </summary>
    Private bolPermitirPedidos As Boolean

    ''' <summary>
    ''' Looks up the scanned or typed article and shows its name, measure, units per box and the
    ''' totals already captured for the destination, then moves focus to boxes or units.
    ''' </summary>
    Private Sub CompArticulo()
        Dim sqlCmd As SQLiteCommand = Nothing
        Dim dr As SQLiteDataReader = Nothing

        Try
            ' Reading the same code twice in a row is taken as a misread when the option is on.
            If mblnEvitarCodBarrasContinuos And mstrCodBarraAnterior = txtArtCodigo.Text.Trim Then
                SonidoLecturaError()
                ' Clearing the stored code means a third identical read is accepted: read A, then
                ' A is rejected, then A passes.
                mstrCodBarraAnterior = ""
                MsgBox("Error de lectura. Por favor, repita la captura.", MsgBoxStyle.Critical, "LorvaLia.NET")
                txtArtCodigo.Text = ""
                txtArtCodigo.Focus()
                Exit Sub
            End If
            ' Stored before the lookup, so an unknown code also counts for the repeat check.
            mstrCodBarraAnterior = txtArtCodigo.Text.Trim

            If clsArt.Cargar(txtArtCodigo.Text.Trim) Then
                lblArtNombre.Text = clsArt.Nombre
                txtAcum.Text = Nothing
                txtBultosAcum.Text = Nothing
                ' "###0.000" always shows three decimals: a measure of 1.5 appears as "1.500".
                lblMedida.Text = Format(clsArt.Medida, "###0.000")
                ' AndAlso keeps clsMed.Cargar from being called when the article has no unit of
                ' measure.
                If clsArt.UMedida > 0 AndAlso clsMed.Cargar(clsArt.UMedida) Then
                    lblMedida.Text = lblMedida.Text & Space(1) & clsMed.Nombre
                End If
                ' A scale article is saved under its article code, not the scanned label.
                If clsArt.TipoBalanza > 0 Then txtArtCodigo.Text = clsArt.Codigo.ToString

                lblUxC.Text = Format(clsArt.UxCaja, "")
                ' With no units per box, boxes cannot be entered, and the focus step below goes
                ' straight to units.
                If clsArt.UxCaja = 0 Then txtBultos.Enabled = False

                ' Loads the totals already captured for this destination and article; with no row,
                ' both fields stay blank after the clearing above.
                sqlCmd = New SQLiteCommand("SELECT Bultos, Unidades FROM Cap_Traspasos WHERE Cod_Almacen = @Cod_Almacen AND Cod_Articulo = @Cod_Articulo", conAlrivan)
                ' The warehouse and article keys are converted as in the UPDATE of
                ' txtUnidades_KeyPress, so the same row is read.
                sqlCmd.Parameters.AddWithValue("@Cod_Almacen", CInt(Val(txtAlmacen.Text)))
                sqlCmd.Parameters.AddWithValue("@Cod_Articulo", txtArtCodigo.Text.Trim)
                dr = sqlCmd.ExecuteReader
                If dr.Read() Then
                    txtAcum.Text = dr.Item("Unidades").ToString
                    txtBultosAcum.Text = dr.Item("Bultos").ToString
                End If
                dr.Close()
                dr.Dispose()
                sqlCmd.Dispose()

                ' Discontinued or blocked articles are still loaded and captured; only the label
                ' and sound warn.
                If clsArt.Baja Or clsArt.Bloqueo Then
                    lblArtNombre.Text = clsArt.Nombre & vbLf & "(NO AUTORIZADO)"
                    lblArtNombre.ForeColor = Color.Red
                    SonidoLecturaError()
                Else
                    lblArtNombre.ForeColor = Color.Navy
                    SonidoLecturaOK()
                End If
            Else
                lblArtNombre.Text = "EL ARTÍCULO NO EXISTE"
                lblArtNombre.ForeColor = Color.Red
                SonidoLecturaError()
            End If

        Catch ex As SQLite.SQLiteException
            MsgBox(ex.Message, MsgBoxStyle.Critical, "LorvaLia.NET")
        End Try

        ' This runs after every lookup, found or not: boxes are cleared and focus goes to the
        ' first amount field.
        txtBultos.Text = Nothing
        ' A scale article with UnidadesBalanza 6 gets "6" in units; otherwise focus goes to boxes,
        ' or to units prefilled with the default when boxes are disabled.
        If clsArt.TipoBalanza > 0 And clsArt.UnidadesBalanza > 0 Then
            txtUnidades.Text = clsArt.UnidadesBalanza.ToString
            txtUnidades.Focus()
        Else
            txtUnidades.Text = Nothing
            If txtBultos.Enabled Then
                txtBultos.Focus()
            Else
                If dblUnidadesDefault > 0 Then txtUnidades.Text = dblUnidadesDefault.ToString
                txtUnidades.Focus()
            End If
        End If

    End Sub

    Private Sub frmTraspasos_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        ' Errors while disposing the scanner or closing the database are ignored so the form can
        ' still close.
        Try
            Laser.Dispose()
            CloseDatabase()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub frmTraspasos_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim Disp As clsVelrara

        OpenDatabase()
        txtAlmacen.Focus()

        mblnEvitarCodBarrasContinuos = Config.Instance.EvitarCodBarrasContinuos

        Disp = New clsVelrara
        strNSerial = Disp.DevNSerie()
        Disp = Nothing

        ' Val of a missing or empty parameter is 0, which leaves no default units.
        dblUnidadesDefault = Val(DevParametros("Cap_TraspUnidadesDF"))
        bolPermitirPedidos = Val(DevParametros("Cap_TraspLecturaEANPedidoAlm")) <> 0

        Dim strHabilitarCajas As String = DevParametros("Cap_HabilitarCajasTraspasos")
        ' An empty parameter leaves the boxes field as the designer set it; "0" disables nothing
        ' here, while any non-zero value enables it.
        If strHabilitarCajas <> "" Then
            blnPermitirCajas = Not (Val(strHabilitarCajas) = 0)
            If blnPermitirCajas Then txtBultos.Enabled = True
        End If
    End Sub

    Private Sub cmdSalir_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdSalir.Click
        Me.Close()
    End Sub

    Private Sub txtAlmacen_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtAlmacen.GotFocus
        ' Each return to this field clears the warehouse confirmation, so it must be loaded again
        ' before articles can be read.
        strControlActivo = "txtAlmacen"
        bolAlmExiste = False
        txtAlmacen.BackColor = Color.Yellow
        Laser.ScannerEnabled = True
    End Sub

    Private Sub txtAlmacen_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtAlmacen.KeyDown
        If e.KeyCode = Keys.Escape Then
            cmdSalir_Click(sender, e)
        End If

        ' F3 opens the warehouse lookup; a result of 0 or less means nothing was chosen and the
        ' field is cleared.
        If e.KeyCode = Keys.F3 Then
            Dim frmAlmConsulta As New frmAlmConsulta
            frmAlmConsulta.ShowDialog()
            If frmAlmConsulta.Almacen > 0 Then
                txtAlmacen.Text = frmAlmConsulta.Almacen.ToString
                CargarAlmacen(frmAlmConsulta.Almacen)
            Else
                txtAlmacen.Text = Nothing
                txtAlmacen.Focus()
            End If
            frmAlmConsulta.Dispose()
        End If
    End Sub

    Private Sub txtAlmacen_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtAlmacen.KeyPress
        Select Case e.KeyChar
            Case Chr(Keys.Back)
                Return
            ' Tab is swallowed, so it cannot leave the field with an unconfirmed warehouse.
            Case Chr(Keys.Tab)
                e.Handled = True
            Case Chr(Keys.Enter)
                e.Handled = True
                ' The keypress filter lets only digits in, but Convert.ToInt16 accepts codes only
                ' up to 32767; a larger value throws.
                If txtAlmacen.Text <> String.Empty Then CargarAlmacen(Convert.ToInt16(txtAlmacen.Text))
            Case Else
                If Not IsNumeric(e.KeyChar) Then e.Handled = True
        End Select
    End Sub

    Private Sub txtAlmacen_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtAlmacen.LostFocus
        Laser.ScannerEnabled = False
        txtAlmacen.BackColor = Color.White
    End Sub

    Private Sub txtAlmacen_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtAlmacen.TextChanged
        ' Any edit, including one made by code, invalidates the warehouse and forgets any order
        ' barcode.
        bolAlmExiste = False
        strCodPedidoAlmacen = String.Empty
    End Sub

    Private Sub txtArtCodigo_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtArtCodigo.GotFocus
        ' The article field refuses focus until the destination warehouse is confirmed.
        If Not bolAlmExiste Then
            txtAlmacen.Focus()
            Exit Sub
        End If
        Laser.ScannerEnabled = True
        txtArtCodigo.BackColor = Color.Yellow
        strControlActivo = "txtArtCodigo"
    End Sub

    Private Sub txtArtCodigo_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtArtCodigo.KeyDown
        If e.KeyCode = Keys.Escape Then
            ' Escape unlocks the warehouse.
            BorrarPantalla()
            ' Unlocks the warehouse field that saving locked.
            txtAlmacen.Enabled = True
            txtAlmacen.Focus()
        End If
    End Sub

    Private Sub txtArtCodigo_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtArtCodigo.KeyPress
        Select Case e.KeyChar
            Case Chr(Keys.Enter)
                e.Handled = True
                If txtArtCodigo.Text <> Nothing Then CompArticulo()
            Case Chr(Keys.Tab)
                ' Tab is stored as a "-" separator inside the article code.
                e.Handled = True
                txtArtCodigo.Text = txtArtCodigo.Text + "-"
                txtArtCodigo.SelectionStart = txtArtCodigo.Text.Length
        End Select
    End Sub

    Private Sub txtArtCodigo_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtArtCodigo.LostFocus
        txtArtCodigo.BackColor = Color.White
        Laser.ScannerEnabled = False
    End Sub

    Private Sub txtUnidades_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtUnidades.GotFocus
        ' The same gates as for the article field: first a confirmed warehouse, then an article
        ' code.
        If Not bolAlmExiste Then
            txtAlmacen.Focus()
            Exit Sub
        End If
        If txtArtCodigo.Text = String.Empty Then
            txtArtCodigo.Focus()
            Exit Sub
        End If
        txtUnidades.BackColor = Color.Yellow
    End Sub

    Private Sub txtUnidades_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtUnidades.KeyDown
        If e.KeyCode = Keys.Escape Then
            ' Escape discards the amounts without saving, and the warehouse stays locked.
            BorrarPantalla()
            txtArtCodigo.Focus()
        End If
    End Sub

    Private Sub txtUnidades_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtUnidades.KeyPress
        Dim sqlCmd As SQLiteCommand = Nothing
        Dim decTotalUnidades As Decimal
        Dim intPedido As Integer

        Select Case e.KeyChar
            Case "."
                If InStr(txtUnidades.Text, ".") Then e.Handled = True
            Case Chr(Keys.Back)
                Return
            Case Chr(Keys.Enter)
                e.Handled = True
                ' Blanks become "0" so that the CDec conversions below always get a number.
                If txtBultos.Text.Trim = "" Then txtBultos.Text = "0"
                If lblUxC.Text.Trim = "" Then lblUxC.Text = "0"
                If txtUnidades.Text.Trim = "" Then txtUnidades.Text = "0"

                intPedido = 0
                ' The order number is 0 unless an order barcode was read for this warehouse.
                If strCodPedidoAlmacen <> "" Then intPedido = DevCodigoPedido(strCodPedidoAlmacen)

                ' Boxes times units per box plus loose units.
                decTotalUnidades = CDec(txtBultos.Text) * CDec(lblUxC.Text) + CDec(Val(txtUnidades.Text))
                ' A zero total saves nothing, clears the line and keeps the warehouse locked.
                If decTotalUnidades = 0 Then
                    BorrarPantalla()
                    txtAlmacen.Enabled = False
                    txtArtCodigo.Focus()
                    Exit Sub
                End If

                If txtArtCodigo.Text <> Nothing Then
                    Try
                        ' Adds to the row of the same destination and article, or inserts one.
                        sqlCmd = New SQLiteCommand("UPDATE Cap_Traspasos SET Bultos = Bultos + @Bultos, Unidades = Unidades + @Unidades WHERE Cod_Almacen = @Cod_Almacen AND Cod_Articulo = @Cod_Articulo", conAlrivan)
                        sqlCmd.Parameters.AddWithValue("@Bultos", CDec(txtBultos.Text))
                        ' Bultos counts boxes on its own, while Unidades receives the full total
                        ' including boxed units; both are added to any existing row.
                        sqlCmd.Parameters.AddWithValue("@Unidades", decTotalUnidades)
                        sqlCmd.Parameters.AddWithValue("@Cod_Almacen", CInt(Val(txtAlmacen.Text)))
                        sqlCmd.Parameters.AddWithValue("@Cod_Articulo", txtArtCodigo.Text.Trim)
                        ' No row was updated, so one is inserted; Cod_Pedido is set only here, so
                        ' later additions to the same row keep the first order number.
                        If sqlCmd.ExecuteNonQuery = 0 Then
                            sqlCmd.CommandText = "INSERT INTO Cap_Traspasos (Terminal, Cod_Almacen, Cod_Articulo, Bultos, Unidades, Cod_Pedido) VALUES (@Terminal, @Cod_Almacen, @Cod_Articulo, @Bultos, @Unidades, @Cod_Pedido)"
                            sqlCmd.Parameters.AddWithValue("@Terminal", If(strNSerial, String.Empty))
                            sqlCmd.Parameters.AddWithValue("@Cod_Pedido", intPedido)
                            sqlCmd.ExecuteNonQuery()
                        End If
                    Catch ex As SQLite.SQLiteException
                        MsgBox(ex.Message, MsgBoxStyle.Critical, "LorvaLia.NET")
                    Finally
                        sqlCmd.Dispose()
                    End Try
                End If

                ' After saving, the warehouse stays locked until Escape in the article field.
                BorrarPantalla()
                txtAlmacen.Enabled = False
                txtArtCodigo.Focus()
            Case Else
                If Not IsNumeric(e.KeyChar) Then e.Handled = True
        End Select
    End Sub

    Private Function DevCodigoAlmacen(ByRef cData As String) As String
        ' Characters 2 to 4 without leading zeros, e.g. "2012000045678" gives "12".
        Return cData.Substring(1, 3).TrimStart(CChar("0")).Trim
    End Function

    Private Function DevCodigoPedido(ByRef cData As String) As Integer
        ' After the fourth character, without leading zeros and the check digit: "2012000045678"
        ' gives 4567.
        Dim cNumero As String = cData.Substring(4, cData.Length - 4).TrimStart(New Char() {"0"c}).Trim
        ' Left drops the last character, which is the check digit, before conversion.
        Return CInt(Microsoft.VisualBasic.Left(cNumero, Len(cNumero) - 1))
    End Function

    Private Sub txtUnidades_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtUnidades.LostFocus
        txtUnidades.BackColor = Color.White
    End Sub

    Private Sub txtCaption_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCaption.GotFocus
        ' The caption never keeps focus; it passes focus on to whichever input is next.
        If txtAlmacen.Enabled Then
            txtAlmacen.Focus()
        Else
            txtArtCodigo.Focus()
        End If
    End Sub

    Private Sub txtAcum_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtAcum.GotFocus
        ' The total is read-only in use; focus always returns to the article field.
        txtArtCodigo.Focus()
    End Sub

    Private Sub txtBultos_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtBultos.GotFocus
        txtBultos.BackColor = Color.Yellow
        ' The colour is set before the gate, so the field can turn yellow briefly before focus
        ' moves back to the warehouse.
        If Not bolAlmExiste Then txtAlmacen.Focus()
    End Sub

    Private Sub txtBultos_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtBultos.KeyPress
        Select Case e.KeyChar
            Case "."
                ' Boxes are whole numbers, so a decimal point is refused.
                e.Handled = True
            Case Chr(Keys.Back)
                Return
            Case Chr(Keys.Enter)
                e.Handled = True
                ' Enter only moves on; saving happens from the units field.
                txtUnidades.Focus()
            Case Else
                If Not IsNumeric(e.KeyChar) Then e.Handled = True
        End Select
    End Sub

    Private Sub txtBultos_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtBultos.LostFocus
        txtBultos.BackColor = Color.White
    End Sub

    ''' <summary>
    ''' Dispatches each read by strControlActivo: article codes are looked up at once, and warehouse
    ''' scans are treated as order barcodes.
    ''' </summary>
    Private Sub Lectura(ByVal sender As velrara.datacapture.ScannerEngine) Handles Laser.GoodReadEvent
        Dim label_data As String = String.Empty

        Try
            label_data = sender.BarcodeDataAsText
        Catch ex As Exception
            Exit Sub
        End Try

        If label_data <> Nothing Then
            Select Case strControlActivo
                Case "txtArtCodigo"
                    txtArtCodigo.Text = label_data
                    CompArticulo()
                Case "txtAlmacen"
                    ' An order barcode gives the destination warehouse and the order.
                    If bolPermitirPedidos Then
                        ' Stored before validation, because ValidarCodigoPedido reads the field.
                        strCodPedidoAlmacen = label_data.Trim
                        If ValidarCodigoPedido() Then
                            ' Setting the text fires TextChanged, which clears the order code and
                            ' the warehouse flag, so the code is stored again on the next line.
                            txtAlmacen.Text = DevCodigoAlmacen(label_data.Trim)
                            strCodPedidoAlmacen = label_data.Trim
                            ' A simulated Enter runs CargarAlmacen with the warehouse part:
                            ' "2012000045678" loads warehouse 12.
                            txtAlmacen_KeyPress(sender, New KeyPressEventArgs(ChrW(Keys.Enter)))
                        End If
                    Else
                        ' With order barcodes off, a scan in the warehouse field only clears the
                        ' order code.
                        strCodPedidoAlmacen = String.Empty
                    End If
            End Select
        End If
    End Sub

    ''' <summary>
    ''' An empty order code is accepted; a 13-digit one must pass the check digit.
    ''' </summary>
    Private Function ValidarCodigoPedido() As Boolean
        If Len(strCodPedidoAlmacen) = 0 Then Return True
        ' AndAlso keeps Substring from running on codes that are not 13 characters long; any other
        ' length is rejected.
        If Len(strCodPedidoAlmacen) = 13 AndAlso clsEAN.Dev_Check(strCodPedidoAlmacen.Substring(0, 12), CInt(strCodPedidoAlmacen.Substring(12, 1))) Then Return True
        MessageBox.Show("Código de barras de pedido incorrecto", "¡ Atención !")
        ' A rejected code is forgotten, and focus stays on the warehouse field.
        strCodPedidoAlmacen = String.Empty
        txtAlmacen.Focus()
        Return False
    End Function

    Private Sub BorrarPantalla()
        txtArtCodigo.Text = Nothing
        lblArtNombre.Text = Nothing
        txtBultos.Text = Nothing
        txtUnidades.Text = Nothing
        txtAcum.Text = Nothing
        txtBultosAcum.Text = Nothing
        lblMedida.Text = Nothing
        lblUxC.Text = Nothing
        ' Undoes the boxes lock that an article with no units per box set, but only when the
        ' parameter allows boxes.
        If blnPermitirCajas Then txtBultos.Enabled = True
    End Sub

    ''' <summary>
    ''' Confirms the warehouse code against Almacenes, shows its name, and either opens article
    ''' entry or reports the missing warehouse.
    ''' </summary>
    Private Sub CargarAlmacen(ByVal Cod_Almacen As Integer)
        Dim sqlCmd As SQLiteCommand = Nothing
        Dim dr As SQLiteDataReader = Nothing

        Try
            sqlCmd = New SQLiteCommand("SELECT Nombre FROM Almacenes WHERE Codigo = @Codigo", conAlrivanM)
            sqlCmd.Parameters.AddWithValue("@Codigo", Cod_Almacen)
            dr = sqlCmd.ExecuteReader()
            If dr.Read() Then
                lblAlmacen.Text = dr.Item("Nombre").ToString
                ' The flag is set before moving focus, so the article field's gate lets it in.
                bolAlmExiste = True
                txtArtCodigo.Focus()
            Else
                lblAlmacen.Text = "EL ALMACÉN " & Cod_Almacen.ToString & " NO EXISTE"
                txtAlmacen.SelectAll()
                bolAlmExiste = False
            End If
        Catch ex As SQLiteException
            MsgBox(ex.Message, MsgBoxStyle.Critical, "LorvaLia.NET")
            txtAlmacen.Focus()
        Finally
            ' The reader is Nothing when the query threw before it was created.
            If dr IsNot Nothing Then dr.Close()
            If dr IsNot Nothing Then dr.Dispose()
            sqlCmd.Dispose()
        End Try
    End Sub

End Class
