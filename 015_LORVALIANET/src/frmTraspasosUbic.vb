' Captures stock transfers on a handheld scanner terminal. The operator confirms a warehouse
' (typed, chosen with F3, or taken from a scanned 13-digit order barcode), then a five-part
' location checked against the company's inventory warehouse, then an article, then boxes and
' units. The GotFocus handlers enforce that order by sending focus back to the first step not yet
' met, using the shared flags bolAlmExiste and bolUbicNoValida. Scanner reads arrive in Lectura
' and are routed by strControlActivo. Pressing Enter on units adds the quantity to the matching
' Cap_Traspasos row, inserting one when none exists.
Imports velrara.datacapture
Imports velrara.device
Imports System.Data.SQLite

Public Class frmTraspasosUbic

    Public Sub New()
        MyBase.New()

        'El Diseñador de Windows Forms requiere esta llamada.
        InitializeComponent()

        'Agregar cualquier inicialización después de la llamada a InitializeComponent()

    End Sub

    ''' <summary>
    ''' Device serial number read at load, stored in the Terminal column of every inserted transfer
    ''' row.
    ''' </summary>
    Private strNSerial As String
    Private reqID As Integer
    Private strNombre_Tabla As String

    ''' <summary>
    ''' Last code processed by CompArticulo; used to reject an identical code read twice in a row
    ''' when mblnEvitarCodBarrasContinuos is on.
    ''' </summary>
    Private mstrCodBarraAnterior As String
    Private mblnEvitarCodBarrasContinuos As Boolean

    Private clsArt As New clsArticulo
    Private clsEAN128 As clsEAN128
    Private clsMed As New clsUMedida
    ''' <summary>
    ''' Set from the Cap_HabilitarCajasTraspasos parameter; BorrarPantalla re-enables the boxes
    ''' field only when this is True.
    ''' </summary>
    Private blnPermitirCajas As Boolean
    ''' <summary>
    ''' True only after CargarAlmacen finds the typed warehouse; cleared whenever the warehouse
    ''' field gets focus or its text changes.
    ''' </summary>
    Private bolAlmExiste As Boolean = False
    ''' <summary>
    ''' Code of the inventory warehouse joined to Empresas at load; ValidarUbic checks locations
    ''' against this code, not against the typed warehouse.
    ''' </summary>
    Private intAlmacenInv As Integer
    ''' <summary>
    ''' Name of the last input that recorded itself on GotFocus; Lectura uses it to decide where a
    ''' scan goes.
    ''' </summary>
    Private strControlActivo As String
    Private intUltimo_Componente As Integer
    Private mblnFlag As Boolean 'Bandera evento
    ''' <summary>
    ''' Full order barcode scanned in the warehouse field; empty when no order applies, in which
    ''' case the saved Cod_Pedido is 0.
    ''' </summary>
    Private strCodPedidoAlmacen As String

    Private dblUnidadesDefault As Double
    ''' <summary>
    ''' Set by ValidarUbic; while True, the article, boxes and units fields push focus back to the
    ''' first location component.
    ''' </summary>
    Private bolUbicNoValida As Boolean
    ''' <summary>
    ''' When True, each save clears the location and returns to it instead of to the article field.
    ''' </summary>
    Private bolFocoUbic As Boolean
    Private bolPermitirPedidos As Boolean

    ''' <summary>
    ''' Validates the code in txtArtCodigo, shows the article's data and the quantities already
    ''' captured for this warehouse, article and location, then picks the next field to focus.
    ''' </summary>
    Private Sub CompArticulo()
        Dim sqlCmd As SQLiteCommand = Nothing
        Dim dr As SQLiteDataReader = Nothing
        Dim cComando As String = Nothing

        Try

            ' Repeat-read guard: reading "A" twice rejects the second read and resets
            ' mstrCodBarraAnterior to "", so a third read of "A" is accepted.
            If mblnEvitarCodBarrasContinuos And mstrCodBarraAnterior = txtArtCodigo.Text.Trim Then
                SonidoLecturaError()
                mstrCodBarraAnterior = ""
                MsgBox("Error de lectura. Por favor, repita la captura.", MsgBoxStyle.Critical, "LorvaLia.NET")
                txtArtCodigo.Text = ""
                txtArtCodigo.Focus()
                Exit Sub
            End If

            mstrCodBarraAnterior = txtArtCodigo.Text.Trim

            'Cargamos los datos correspondientes al código de barras facilitado
            If clsArt.Cargar(txtArtCodigo.Text.Trim) Then
                'El artículo existe
                lblArtNombre.Text = clsArt.Nombre
                ' Cleared first so an article with no earlier row shows blank totals instead of
                ' the previous article's.
                txtAcum.Text = Nothing
                txtBultosAcum.Text = Nothing


                'Formatear la medida con 3 decimales (003 - dic - 2005)
                lblMedida.Text = Format(clsArt.Medida, "###0.000")

                If clsArt.UMedida > 0 AndAlso clsMed.Cargar(clsArt.UMedida) Then
                    lblMedida.Text = lblMedida.Text & Space(1) & clsMed.Nombre
                End If
                ' For weighed articles the scanned code is replaced by the article's own code, so
                ' the totals lookup below and the later save use that code.
                If clsArt.TipoBalanza > 0 Then txtArtCodigo.Text = clsArt.Codigo.ToString

                lblUxC.Text = Format(clsArt.UxCaja, "")
                ' A disabled boxes field stays disabled until BorrarPantalla, which re-enables it
                ' only when blnPermitirCajas is set.
                If clsArt.UxCaja = 0 Then
                    'Un artículo que no lleva UxC, no tiene sentido que se pueda cajear
                    txtBultos.Enabled = False
                End If

                ' Reads the running totals for the exact warehouse, article and five location
                ' parts that the save in txtUnidades_KeyPress updates.
                cComando = "SELECT Bultos, Unidades FROM Cap_Traspasos WHERE Cod_Almacen =" & Val(txtAlmacen.Text) & " AND Cod_Articulo = @Cod_Articulo AND Ubic1 = @Ubic1 AND Ubic2 = @Ubic2 AND Ubic3 = @Ubic3 AND Ubic4 = @Ubic4 AND Ubic5 = @Ubic5"
                sqlCmd = New SQLiteCommand(cComando, conAlrivan)
                sqlCmd.Parameters.AddWithValue("@Cod_Articulo", txtArtCodigo.Text.Trim)
                sqlCmd.Parameters.AddWithValue("@Ubic1", txtUbicacion.Componente(0).Trim)
                sqlCmd.Parameters.AddWithValue("@Ubic2", txtUbicacion.Componente(1).Trim)
                sqlCmd.Parameters.AddWithValue("@Ubic3", txtUbicacion.Componente(2).Trim)
                sqlCmd.Parameters.AddWithValue("@Ubic4", txtUbicacion.Componente(3).Trim)
                sqlCmd.Parameters.AddWithValue("@Ubic5", txtUbicacion.Componente(4).Trim)
                dr = sqlCmd.ExecuteReader

                If dr.Read() Then
                    txtAcum.Text = dr.Item("Unidades").ToString
                    txtBultosAcum.Text = dr.Item("Bultos").ToString
                End If

                dr.Close()
                dr.Dispose()
                sqlCmd.Dispose()

                'Comprobar si se puede capturar el artículo
                If clsArt.Baja Or clsArt.Bloqueo Then
                    'Aquí podemos decir que el artículo no se puede capturar
                    lblArtNombre.Text = clsArt.Nombre & vbLf & "(NO AUTORIZADO)"
                    lblArtNombre.ForeColor = Color.Red
                    SonidoLecturaError()
                Else
                    lblArtNombre.Text = clsArt.Nombre
                    lblArtNombre.ForeColor = Color.Navy
                    SonidoLecturaOK()
                End If

            Else
                'El artículo no existe
                lblArtNombre.Text = "EL ARTÍCULO NO EXISTE"
                lblArtNombre.ForeColor = Color.Red
                SonidoLecturaError()
            End If


        Catch ex As SQLite.SQLiteException
            ' A database error shows its message, and the focus choice below still runs.
            MsgBox(ex.Message, MsgBoxStyle.Critical, "LorvaLia.NET")
        End Try

        txtBultos.Text = Nothing
        'Comprobamos si vamos a capturar unidades (Balanza=2) o bultos (Balanza=0)
        If clsArt.TipoBalanza > 0 And clsArt.UnidadesBalanza > 0 Then
            txtUnidades.Text = clsArt.UnidadesBalanza.ToString
            txtUnidades.Focus()
        Else
            txtUnidades.Text = Nothing
            If txtBultos.Enabled Then
                txtBultos.Focus()
            Else
                If dblUnidadesDefault > 0 Then
                    txtUnidades.Text = dblUnidadesDefault.ToString
                End If
                txtUnidades.Focus()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Drops the helper objects and closes the database again after the form has closed.
    ''' </summary>
    Private Sub frmTraspasosUbic_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Closed
        clsArt = Nothing
        clsMed = Nothing
        clsEAN128 = Nothing
        CloseDatabase()
    End Sub

    ''' <summary>
    ''' Releases the scanner and closes the database; errors are ignored so closing always goes on.
    ''' </summary>
    Private Sub frmTraspasosUbic_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        Try
            Laser.Dispose()
            CloseDatabase()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub frmTraspasosUbic_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp

        If e.KeyCode = Keys.F8 Then
            txtArtCodigo.Focus()
            MsgBox("Scan init")
        End If

    End Sub

    ''' <summary>
    ''' Opens the database, reads device serial and configuration parameters, and sets up the
    ''' location titles from the inventory warehouse.
    ''' </summary>
    Private Sub frmTraspasos_1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim Disp As clsVelrara
        Dim sqlCmd As SQLiteCommand = Nothing
        Dim dr As SQLiteDataReader = Nothing

        OpenDatabase()
        txtAlmacen.Focus()

        mblnEvitarCodBarrasContinuos = Config.Instance.EvitarCodBarrasContinuos

        Disp = New clsVelrara
        strNSerial = Disp.DevNSerie()
        Disp = Nothing

        'Obtenemos las unidades por defecto
        dblUnidadesDefault = Val(DevParametros("Cap_TraspUnidadesDF"))
        ' Only the value 1 switches to returning to the location after each save.
        If Val(DevParametros("Cap_ModoFocusTraspaso")) = 1 Then
            bolFocoUbic = True
        Else
            bolFocoUbic = False
        End If

        bolPermitirPedidos = CBool(DevParametros("Cap_TraspLecturaEANPedidoAlm"))

        Dim strHabilitarCajas As String = DevParametros("Cap_HabilitarCajasTraspasos")
        ' An empty parameter leaves the boxes field as the designer set it; "0" gives
        ' blnPermitirCajas False, any other value True and enables the field.
        If strHabilitarCajas <> "" Then
            'Se puede poner 0 o 1, y si está en 0 hay que dejar el sitio de las cajas sin habilitar
            blnPermitirCajas = Not (Val(strHabilitarCajas) = 0)
            If blnPermitirCajas Then txtBultos.Enabled = True
        End If

        'Cargamos ubicaciones
        Dim strCmd As String = "SELECT Almacenes.* FROM Almacenes INNER JOIN Empresas ON Empresas.Almacen_Inventario=Almacenes.Codigo "
        sqlCmd = New SQLiteCommand(strCmd, conAlrivanM)
        dr = sqlCmd.ExecuteReader()

        If dr.Read Then
            intAlmacenInv = CInt(dr.Item("Codigo"))
            ' An empty first part title hides the location control entirely, and ValidarUbic then
            ' performs no lookup.
            If dr.Item("Ubic_Compo_1").ToString.Length = 0 Then
                txtUbicacion.Visible = False
            Else
                txtUbicacion.Titulo(0, dr.Item("Ubic_Compo_1").ToString)
                txtUbicacion.Titulo(1, dr.Item("Ubic_Compo_2").ToString)
                txtUbicacion.Titulo(2, dr.Item("Ubic_Compo_3").ToString)
                txtUbicacion.Titulo(3, dr.Item("Ubic_Compo_4").ToString)
                txtUbicacion.Titulo(4, dr.Item("Ubic_Compo_5").ToString)
                dr.Close()
                txtUbicacion.Visible = True
            End If
        End If

        dr.Close()
        dr.Dispose()
        sqlCmd.Dispose()

    End Sub

    Private Sub cmdSalir_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdSalir.Click
        Me.Close()
    End Sub

    Private Sub txtAlmacen_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtAlmacen.GotFocus
        ' Entering the field forces the warehouse to be confirmed again before units can be
        ' entered, and turns on the scanner for order barcodes.
        strControlActivo = "txtAlmacen"
        bolAlmExiste = False
        txtAlmacen.BackColor = Color.Yellow
        Laser.ScannerEnabled = True
    End Sub

    Private Sub txtAlmacen_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtAlmacen.KeyDown

        ' Escape closes the whole form; F3 opens the warehouse lookup and loads the chosen
        ' warehouse, or clears the field when none was chosen.
        If e.KeyCode = Keys.Escape Then
            cmdSalir_Click(sender, e)
        End If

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
            frmAlmConsulta = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Accepts only digits and backspace; Enter loads the typed warehouse and Tab is swallowed.
    ''' </summary>
    Private Sub txtAlmacen_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtAlmacen.KeyPress

        Select Case e.KeyChar

            Case Chr(Keys.Back)
                Return

            Case Chr(Keys.Tab)
                e.Handled = True

            Case Chr(Keys.Enter)
                e.Handled = True  'impedimos el beep del enter

                If txtAlmacen.Text = String.Empty Then
                    'Nothing
                Else
                    Call CargarAlmacen(Convert.ToInt16(txtAlmacen.Text))
                End If

            Case Else
                'Nos aseguramos que el carácter introducido es un número
                If Not IsNumeric(e.KeyChar) Then
                    e.Handled = True
                End If
        End Select

    End Sub

    Private Sub txtAlmacen_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtAlmacen.LostFocus
        Laser.ScannerEnabled = False
        txtAlmacen.BackColor = Color.White
        ' Leaving the warehouse always moves focus to the first location component.
        txtUbicacion.txtCompo_0.Focus()
    End Sub

    Private Sub txtAlmacen_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtAlmacen.TextChanged
        ' Any edit invalidates both the confirmed warehouse and any scanned order code.
        bolAlmExiste = False
        strCodPedidoAlmacen = String.Empty
    End Sub

    Private Sub txtArtCodigo_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtArtCodigo.GotFocus
        Laser.ScannerEnabled = True

        ' Article entry needs a valid, non-empty location first; otherwise focus goes back to the
        ' first location component.
        If bolUbicNoValida Then
            txtUbicacion.txtCompo_0.Focus()
            Exit Sub
        End If

        If txtUbicacion.Text = String.Empty Then
            txtUbicacion.txtCompo_0.Focus()
            Exit Sub
        End If

        txtArtCodigo.BackColor = Color.Yellow
        strControlActivo = "txtArtCodigo"
    End Sub

    Private Sub txtArtCodigo_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtArtCodigo.KeyDown
        ' Escape clears article and quantities but keeps the warehouse and location.
        If e.KeyCode = Keys.Escape Then
            BorrarPantalla()
            txtUbicacion.txtCompo_0.Focus()
        End If
    End Sub

    Private Sub txtArtCodigo_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtArtCodigo.KeyPress

        Select Case e.KeyChar
            Case Chr(Keys.Enter)
                e.Handled = True
                If txtArtCodigo.Text <> Nothing Then
                    CompArticulo()
                End If

            ' Tab appends a hyphen, letting hyphenated codes be typed on the keypad.
            Case Chr(Keys.Tab)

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

        ' Checks run in capture order: warehouse, then location, then article; the first one unmet
        ' takes focus.
        If Not bolAlmExiste Then
            txtAlmacen.Focus()
            Exit Sub
        End If

        If bolUbicNoValida Then
            txtUbicacion.txtCompo_0.Focus()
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
            BorrarPantalla()
            txtArtCodigo.Focus()
        End If

    End Sub

    ''' <summary>
    ''' Accepts digits, backspace and at most one '.'; Enter computes the total units and saves
    ''' them.
    ''' </summary>
    Private Sub txtUnidades_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtUnidades.KeyPress

        Dim cComando As String = Nothing
        Dim sqlCmd As SQLiteCommand = Nothing
        Dim decTotalUnidades As Decimal
        Dim intPedido As Integer

        Select Case e.KeyChar
            Case "."
                'Desactivamos la posibilidad de introducir más de un punto (001 - dic - 2005)
                If InStr(txtUnidades.Text, ".") Then
                    e.Handled = True
                End If
            Case Chr(Keys.Back)
                Return

            Case Chr(Keys.Enter)

                e.Handled = True
                ' Blank fields become "0" so the CDec conversions below cannot fail on empty text.
                If txtBultos.Text.Trim = "" Then txtBultos.Text = "0"
                If lblUxC.Text.Trim = "" Then lblUxC.Text = "0"
                If txtUnidades.Text.Trim = "" Then txtUnidades.Text = "0"

                intPedido = 0
                ' The order number is taken from the scanned order barcode, if any, by
                ' DevCodigoPedido.
                If strCodPedidoAlmacen <> "" Then intPedido = DevCodigoPedido(strCodPedidoAlmacen)

                ' Total = boxes × units per box + loose units, with '.' mapped to the culture's
                ' decimal separator; 3 boxes of 12 plus "2.5" gives 38.5.
                decTotalUnidades = CDec(txtBultos.Text) * CDec(lblUxC.Text) + CDec(Replace(txtUnidades.Text, ".", System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator))

                ' A zero total saves nothing; the screen is cleared and capture restarts at the
                ' article.
                If decTotalUnidades = 0 Then
                    BorrarPantalla()
                    txtAlmacen.Enabled = False
                    txtArtCodigo.Focus()
                    Exit Sub
                End If

                If txtArtCodigo.Text <> Nothing Then
                    Try

                        ' Adds to the existing row; Replace turns the decimal total back into text
                        ' with a '.' separator for the SQL literal.
                        cComando = "UPDATE Cap_Traspasos SET Bultos = Bultos + " & txtBultos.Text & " ,Unidades = Unidades + " & Replace(decTotalUnidades, ",", ".") & " WHERE Cod_Almacen =" & Val(txtAlmacen.Text) & " AND Cod_Articulo = @Cod_Articulo AND Ubic1 = @Ubic1 AND Ubic2 = @Ubic2 AND Ubic3 = @Ubic3 AND Ubic4 = @Ubic4 AND Ubic5 = @Ubic5"

                        sqlCmd = New SQLiteCommand(cComando, conAlrivan)
                        sqlCmd.Parameters.AddWithValue("@Cod_Articulo", txtArtCodigo.Text.Trim)
                        sqlCmd.Parameters.AddWithValue("@Ubic1", txtUbicacion.Componente(0).Trim)
                        sqlCmd.Parameters.AddWithValue("@Ubic2", txtUbicacion.Componente(1).Trim)
                        sqlCmd.Parameters.AddWithValue("@Ubic3", txtUbicacion.Componente(2).Trim)
                        sqlCmd.Parameters.AddWithValue("@Ubic4", txtUbicacion.Componente(3).Trim)
                        sqlCmd.Parameters.AddWithValue("@Ubic5", txtUbicacion.Componente(4).Trim)

                        ' No row updated means this warehouse, article and location has no row
                        ' yet, so one is inserted.
                        If sqlCmd.ExecuteNonQuery = 0 Then

                            ' The insert reuses the same command, keeping the article and location
                            ' parameters already added and adding only @Terminal.
                            cComando = "INSERT INTO Cap_Traspasos (Terminal, Cod_Almacen, Cod_Articulo, Bultos, Unidades, Ubic1, Ubic2, Ubic3, Ubic4, Ubic5, Cod_Pedido) VALUES (@Terminal, " & Val(txtAlmacen.Text) & ", @Cod_Articulo, " & txtBultos.Text & ", " & Replace(decTotalUnidades, ",", ".") & ", @Ubic1, @Ubic2, @Ubic3, @Ubic4, @Ubic5, " & intPedido & ")"
                            sqlCmd.CommandText = cComando
                            sqlCmd.Parameters.AddWithValue("@Terminal", If(strNSerial, String.Empty))
                            sqlCmd.ExecuteNonQuery()

                        End If

                    Catch ex As SQLite.SQLiteException
                        MsgBox(ex.Message, MsgBoxStyle.Critical, "LorvaLia.NET")
                    Finally
                        sqlCmd.Dispose()
                    End Try
                End If

                BorrarPantalla()
                ' After a save the warehouse is locked; Escape in the location control unlocks it.
                txtAlmacen.Enabled = False
                If bolFocoUbic Then
                    LimpiarUbic()
                    txtUbicacion.txtCompo_0.Focus()
                Else
                    txtArtCodigo.Focus()
                End If

            Case Else
                'Nos aseguramos que el carácter introducido es un número
                If Not IsNumeric(e.KeyChar) Then
                    e.Handled = True
                End If

        End Select

    End Sub

    ''' <summary>
    ''' Takes characters 2 to 4 of an order barcode and drops leading zeros: "2005000001238" gives
    ''' "5".
    ''' </summary>
    Private Function DevCodigoAlmacen(ByRef cData As String) As String
        Dim cNumero As String
        cNumero = cData.Substring(1, 3)
        cNumero = cNumero.TrimStart(CChar("0"))
        cNumero = cNumero.Trim
        Return cNumero
    End Function

    ''' <summary>
    ''' Takes everything after the fourth character, drops leading zeros and the last digit:
    ''' "2005000001238" gives "000001238", then "1238", then 123.
    ''' </summary>
    Private Function DevCodigoPedido(ByRef cData As String) As Integer
        Dim cNumero As String
        cNumero = cData.Substring(4, cData.Length - 4)
        cNumero = cNumero.TrimStart(New Char() {"0"c})
        cNumero = cNumero.Trim
        cNumero = Microsoft.VisualBasic.Left(cNumero, Len(cNumero) - 1)
        Return CInt(cNumero)
    End Function

    Private Sub txtUnidades_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtUnidades.LostFocus
        txtUnidades.BackColor = Color.White
    End Sub

    ''' <summary>
    ''' The caption and accumulated-total boxes are not for input; focus is moved on to the
    ''' warehouse, or to the article once the warehouse is locked.
    ''' </summary>
    Private Sub txtCaption_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCaption.GotFocus
        If txtAlmacen.Enabled Then
            txtAlmacen.Focus()
        Else
            txtArtCodigo.Focus()
        End If
    End Sub

    Private Sub txtAcum_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtAcum.GotFocus
        txtArtCodigo.Focus()
    End Sub

    Private Sub txtBultos_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtBultos.GotFocus

        If bolUbicNoValida Then
            txtUbicacion.txtCompo_0.Focus()
            Exit Sub
        End If

        txtBultos.BackColor = Color.Yellow
        If Not bolAlmExiste Then txtAlmacen.Focus()
    End Sub

    ''' <summary>
    ''' Boxes accept whole numbers only; Enter moves on to units.
    ''' </summary>
    Private Sub txtBultos_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtBultos.KeyPress

        Dim sqlCmd As SQLiteCommand = Nothing
        Dim dr As SQLiteDataReader = Nothing
        Dim cComando As String = Nothing

        Select Case e.KeyChar
            Case "."
                e.Handled = True

            Case Chr(Keys.Back)
                Return

            Case Chr(Keys.Enter)

                e.Handled = True
                txtUnidades.Focus()

            Case Else
                'Nos aseguramos que el carácter introducido es un número
                If Not IsNumeric(e.KeyChar) Then
                    e.Handled = True
                End If
        End Select
    End Sub

    Private Sub txtBultos_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtBultos.LostFocus
        txtBultos.BackColor = Color.White
    End Sub

    ''' <summary>
    ''' Scanner read handler; a read whose text cannot be obtained is ignored, and the data goes to
    ''' the input named in strControlActivo.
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
                    setArtBarras(label_data)
                Case "txtUbicacion"
                    setUbicBarras(label_data)
                Case "txtAlmacen"
                    ' With orders allowed, a valid order barcode fills the warehouse code and
                    ' simulates Enter so the warehouse loads as if typed.
                    If bolPermitirPedidos Then
                        strCodPedidoAlmacen = label_data.Trim
                        If ValidarCodigoPedido() Then
                            txtAlmacen.Text = DevCodigoAlmacen(label_data.Trim)
                            ' Set again because assigning txtAlmacen.Text just above fires
                            ' TextChanged, which clears the order code.
                            strCodPedidoAlmacen = label_data.Trim
                            Dim k As New KeyPressEventArgs(ChrW(Keys.Enter))
                            txtAlmacen_KeyPress(sender, k)
                        End If
                    Else
                        ' With orders not allowed, a scan in the warehouse field only clears any
                        ' order code.
                        strCodPedidoAlmacen = String.Empty
                    End If
            End Select
        End If
    End Sub

    ''' <summary>
    ''' An empty code counts as valid (no order); a 13-character code is valid when clsEAN.Dev_Check
    ''' accepts its first 12 characters with the 13th as the digit; anything else shows a message,
    ''' clears the code and refocuses the warehouse.
    ''' </summary>
    Private Function ValidarCodigoPedido() As Boolean
        Dim bValido As Boolean

        If Len(strCodPedidoAlmacen) = 0 Then
            bValido = True

        ElseIf Len(strCodPedidoAlmacen) = 13 Then
            If clsEAN.Dev_Check(strCodPedidoAlmacen.Substring(0, 12), CInt(strCodPedidoAlmacen.Substring(12, 1))) Then
                bValido = True
            Else
                MessageBox.Show("Código de barras de pedido incorrecto", "¡ Atención !")
                strCodPedidoAlmacen = String.Empty
                txtAlmacen.Focus()
                bValido = False
            End If

        Else
            MessageBox.Show("Código de barra de pedido incorrecto", "¡ Atención !")
            strCodPedidoAlmacen = String.Empty
            txtAlmacen.Focus()
            bValido = False
        End If

        Return bValido
    End Function

    ''' <summary>
    ''' Treats a scanned article exactly like one typed and confirmed with Enter.
    ''' </summary>
    Private Sub setArtBarras(ByVal strData As String)
        txtArtCodigo.Text = strData
        CompArticulo()
    End Sub

    ''' <summary>
    ''' Clears the article and quantity fields but keeps warehouse and location, so the next article
    ''' goes to the same place.
    ''' </summary>
    Private Sub BorrarPantalla()
        txtArtCodigo.Text = Nothing
        lblArtNombre.Text = Nothing
        txtBultos.Text = Nothing
        txtUnidades.Text = Nothing
        txtAcum.Text = Nothing
        txtBultosAcum.Text = Nothing
        lblMedida.Text = Nothing
        lblUxC.Text = Nothing
        If blnPermitirCajas Then txtBultos.Enabled = True
    End Sub

    ''' <summary>
    ''' Builds a multi-line text summary of the current warehouse, article, measure and quantities.
    ''' </summary>
    Private Function ObtenerDatosTras() As String
        Return "Almacén: " & txtAlmacen.Text & "-" & lblAlm.Text & vbNewLine & "Cod Artículo: " & txtArtCodigo.Text & vbNewLine & "Artículo: " & lblArtNombre.Text & vbNewLine & "Medidas: " & lblMedida.Text & vbNewLine & "Cajas: " & txtBultos.Text & vbNewLine & "Unidades: " & txtUnidades.Text
    End Function

#Region "Ubicaciones"

    ''' <summary>
    ''' The location only takes scans after the warehouse has been confirmed.
    ''' </summary>
    Private Sub txtUbicacion_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtUbicacion.GotFocus
        strControlActivo = "txtUbicacion"
        If Not bolAlmExiste Then
            txtAlmacen.Focus()
            Exit Sub
        End If
        Laser.ScannerEnabled = True
    End Sub

    Private Sub txtUbicacion_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtUbicacion.KeyDown
        ' Escape unlocks the warehouse field, which a valid location or a save had disabled.
        If e.KeyCode = Keys.Escape Then
            txtAlmacen.Enabled = True
            txtAlmacen.Focus()
        End If
    End Sub

    Private Sub txtUbicacion_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtUbicacion.LostFocus
        Laser.ScannerEnabled = False

        ' Validation runs only when UltimoControl is set; on a valid location focus moves to the
        ' article and the warehouse is locked.
        If txtUbicacion.UltimoControl Then
            If ValidarUbic() Then
                txtArtCodigo.Focus()
                txtAlmacen.Enabled = False
            Else
                txtUbicacion.txtCompo_0.Focus()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Joins the five parts with dots into the control text and looks them up for intAlmacenInv,
    ''' updating the status label and bolUbicNoValida; with the control hidden no lookup runs and it
    ''' returns False.
    ''' </summary>
    Private Function ValidarUbic() As Boolean
        Dim sqlCmd As SQLiteCommand = Nothing
        Dim dr As SQLiteDataReader = Nothing
        Dim decUd As Decimal = 0

        txtUbicacion.Text = txtUbicacion.Componente(0).Trim & "." & txtUbicacion.Componente(1).Trim & "." & txtUbicacion.Componente(2).Trim & "." & txtUbicacion.Componente(3).Trim & "." & txtUbicacion.Componente(4).Trim

        If txtUbicacion.Visible And txtUbicacion.Text <> "" Then
            Dim strCmd As String = "SELECT * FROM Almacenes_Ubicaciones_Valores  WHERE Cod_Almacen = " & intAlmacenInv & " AND Compo1=@Compo1 AND Compo2=@Compo2 AND Compo3=@Compo3 AND Compo4=@Compo4 AND Compo5=@Compo5"
            sqlCmd = New SQLiteCommand(strCmd, conAlrivanM)
            sqlCmd.Parameters.AddWithValue("@Compo1", txtUbicacion.Componente(0).Trim)
            sqlCmd.Parameters.AddWithValue("@Compo2", txtUbicacion.Componente(1).Trim)
            sqlCmd.Parameters.AddWithValue("@Compo3", txtUbicacion.Componente(2).Trim)
            sqlCmd.Parameters.AddWithValue("@Compo4", txtUbicacion.Componente(3).Trim)
            sqlCmd.Parameters.AddWithValue("@Compo5", txtUbicacion.Componente(4).Trim)

            dr = sqlCmd.ExecuteReader()
            If dr.Read Then
                lblEstadoUbic.Text = "UBICACIÓN VÁLIDA"
                lblEstadoUbic.ForeColor = Color.Navy
                ValidarUbic = True
                bolUbicNoValida = False
            Else
                lblEstadoUbic.Text = "UBICACIÓN NO VÁLIDA"
                lblEstadoUbic.ForeColor = Color.Red
                ValidarUbic = False
                bolUbicNoValida = True
            End If
            dr.Close()
            dr.Dispose()
            sqlCmd.Dispose()
            sqlCmd = Nothing
        End If
    End Function

    ''' <summary>
    ''' Splits a scanned location on dots into the enabled parts, blanking any missing ones:
    ''' "A.03.2" fills A, 03 and 2 and leaves the last two empty.
    ''' </summary>
    Private Sub setUbicBarras(ByVal strData As String)
        Dim arDatos() As String
        arDatos = Split(strData, ".")
        If txtUbicacion.txtCompo_0.Enabled Then txtUbicacion.txtCompo_0.Text = arDatos(0)
        If txtUbicacion.txtCompo_1.Enabled Then txtUbicacion.txtCompo_1.Text = If(arDatos.Length > 1, arDatos(1), String.Empty)
        If txtUbicacion.txtCompo_2.Enabled Then txtUbicacion.txtCompo_2.Text = If(arDatos.Length > 2, arDatos(2), String.Empty)
        If txtUbicacion.txtCompo_3.Enabled Then txtUbicacion.txtCompo_3.Text = If(arDatos.Length > 3, arDatos(3), String.Empty)
        If txtUbicacion.txtCompo_4.Enabled Then txtUbicacion.txtCompo_4.Text = If(arDatos.Length > 4, arDatos(4), String.Empty)

        If ValidarUbic() Then
            txtArtCodigo.Focus()
        Else
            txtUbicacion.txtCompo_0.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Empties all five location parts; used after a save when bolFocoUbic is set.
    ''' </summary>
    Private Sub LimpiarUbic()
        txtUbicacion.txtCompo_0.Text = String.Empty
        txtUbicacion.txtCompo_1.Text = String.Empty
        txtUbicacion.txtCompo_2.Text = String.Empty
        txtUbicacion.txtCompo_3.Text = String.Empty
        txtUbicacion.txtCompo_4.Text = String.Empty
    End Sub

#End Region

    ''' <summary>
    ''' Looks up the warehouse name; a hit sets bolAlmExiste and moves on to the article, a miss
    ''' shows a message and selects the text for retyping.
    ''' </summary>
    Private Sub CargarAlmacen(ByVal Cod_Almacen As Integer)
        Dim sqlCmd As SQLiteCommand = Nothing
        Dim dr As SQLiteDataReader = Nothing

        Try
            Dim cComando As String = "SELECT Nombre FROM Almacenes WHERE Codigo = " & Cod_Almacen
            sqlCmd = New SQLiteCommand(cComando, conAlrivanM)
            dr = sqlCmd.ExecuteReader()

            If dr.Read() Then
                ' Se encontró el código, se carga el nombre
                lblAlmacen.Text = dr.Item("Nombre").ToString
                bolAlmExiste = True
                txtArtCodigo.Focus()
            Else
                ' Sino, se informa
                lblAlmacen.Text = "EL ALMACÉN " & Cod_Almacen.ToString & " NO EXISTE"
                txtAlmacen.SelectAll()
                bolAlmExiste = False
            End If
        Catch ex As SQLiteException
            MsgBox(ex.Message, MsgBoxStyle.Critical, "LorvaLia.NET")
            txtAlmacen.Focus()
        Finally
            ' The reader and command are released in every case, including after a database error.
            If dr IsNot Nothing Then
                dr.Close()
                dr.Dispose()
            End If
            If sqlCmd IsNot Nothing Then sqlCmd.Dispose()
        End Try

    End Sub

End Class
