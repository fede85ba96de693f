' Runs a price survey over the articles of the active survey template, one article at a time, for
' a company code typed by the operator. Load opens the database, reads the configuration, loads
' the promotion types, the template and its article list, and positions on the first article.
' Enter in the company box loads that company, any saved price and the saved count. A scanned or
' typed barcode goes through CompArticulo, which checks it against the current article and sets
' blnArtValido. Enter in the price box then requires that flag, writes the row to Cap_Sondeos by
' update-then-insert and advances indiceActual. The handlers share articuloActual, indiceActual,
' strNuevaEan, blnArtValido and intContArticulos.
Option Explicit On

Public Class frmSondeosPlantillas

    ''' <summary>
    ''' Holds the last accepted code so that, when mblnEvitarCodBarrasContinuos is on, an identical
    ''' consecutive code is rejected by CompArticulo.
    ''' </summary>
    Private mstrCodBarraAnterior As String  'EVITAR LECTURAS DE CODIGOS DE BARRAS SUPERPRODUCIDAS

    ''' <summary>
    ''' Read from Config on Load; when False the repeated-code check in CompArticulo is skipped.
    ''' </summary>
    Private mblnEvitarCodBarrasContinuos As Boolean
    ''' <summary>
    ''' Filled at Load from clsVelrara.DevNSerie and written to the Terminal column on insert;
    ''' Nothing is stored as an empty string.
    ''' </summary>
    Private strNSerial As String
    Private reqID As Integer
    ''' <summary>
    ''' True only after CompArticulo succeeded and the code text has not changed since; TextChanged
    ''' clears it, and Enter in the price box refuses to save while it is False.
    ''' </summary>
    Private blnArtValido As Boolean

    ''' <summary>
    ''' clsArt receives whatever article the entered code resolves to, while clsArtActual is
    ''' reloaded from articuloActual; CompArticulo compares the two codes.
    ''' </summary>
    Private clsArt As New clsArticulo       'Articulo a Sondear
    Private clsArtActual As New clsArticulo 'Artículo catalogado a sondear
    Private clsMed As New clsUMedida

    ''' <summary>
    ''' Entry 0 of udtProm is always the placeholder with code 0 and name "---"; rows from
    ''' Sondeos2_TiposPromociones follow in Codigo order, and intUltProm indexes the one shown in
    ''' lblProm.
    ''' </summary>
    Private Structure Promocion
        Dim Codigo As Integer
        Dim Nombre As String
    End Structure
    Private udtProm() As Promocion
    Private intUltProm As Integer
    Private codPlantilla As Integer

    'OBJETO DE CONJUNTO DE ARTICULOS DE SONDEO =========================================================
    Private artSondeo As ArticulosSondeo.Articulos
    ''' <summary>
    ''' Set only by actualizarIndice from artSondeo.Item; when the index moves past the end it keeps
    ''' the last valid article, and it stays Nothing if the list is empty.
    ''' </summary>
    Private articuloActual As ArticulosSondeo.Articulo
    Private indiceActual As Integer
    '=================================================================================

    Private intContArticulos As Integer 'Indica el contador de articulos actualizados

    Private frmAE As New frmAvisoError
    Private frmA As New frmAviso

    Private frmAPVP As New frmAvisoPVP
    '  Variable que almacena el ean nuevo
    Private strNuevaEan As String


    'Porcentaje permitido a partir del cual se muestra el formulario de Cambio de PVP. El valor lo obtenemos de ConfigSondeo
    Private decPorcentPermitido As Decimal
    ''' <summary>
    ''' Catalogue price of the current article, set in CompArticulo; the price-difference check in
    ''' txtPvp_KeyPress runs only when it is above zero.
    ''' </summary>
    Private decPVPArt As Decimal

    Private clsComunS As clsComunSondeo
    ''' <summary>
    ''' Recreated on every scanner read longer than 14 characters.
    ''' </summary>
    Private clsEAN128 As clsEAN128

    ''' <summary>
    ''' Validates the entered code against the current survey article and prepares the price entry;
    ''' the result is also stored in blnArtValido, so the price box depends on this having run. An
    ''' empty code returns False with no dialog.
    ''' </summary>
    Private Function CompArticulo() As Boolean
        ' Variables
        Dim strSQL As String = Nothing
        Dim blnEsArtPropio As Boolean = False
        Dim blnResultado As Boolean = False

        Try
            If txtArtCodigo.Text.Trim <> String.Empty Then
                ' Evitar códigos de barras superproducidos
                If mblnEvitarCodBarrasContinuos And (mstrCodBarraAnterior = txtArtCodigo.Text.Trim) Then
                    ' Clearing the stored code means only the second of two identical reads is
                    ' rejected: read A is accepted and stored, a second A is rejected and clears
                    ' the store, and a third A is accepted again.
                    modMain.SonidoLecturaError()
                    mstrCodBarraAnterior = ""
                    MsgBox("Error de lectura. Por favor, repita la captura.", MsgBoxStyle.Critical, "LorvaLia.NET")
                    txtArtCodigo.Text = ""
                    txtArtCodigo.Focus()
                    Return False
                Else
                    mstrCodBarraAnterior = txtArtCodigo.Text.Trim
                End If

                'Comprobamos si se trata del artículo a Sondear
                clsArtActual.Cargar(articuloActual.CodArticulo)
                ' Resolves the trimmed code to an article; its flag for whether the article is the
                ' company's own is passed on to the mismatch dialog.
                If clsArt.CargarArtSondeo(txtArtCodigo.Text.Trim, blnEsArtPropio) Then
                    'Comprobamos que el ean leído pertente al artículo catalogado a sondear
                    If clsArt.Codigo <> articuloActual.CodArticulo Then
                        ' The code belongs to a different article than the one being surveyed. The
                        ' dialog receives both article codes, the company, the template and the
                        ' EAN. If it is accepted, the scanned text is kept in strNuevaEan and
                        ' later saved as NuevoEan; otherwise the box is cleared and the read
                        ' fails.
                        frmAE.codArticulo = articuloActual.CodArticulo
                        frmAE.codArticuloAnt = clsArt.Codigo
                        frmAE.codEmpSond = txtEmpresa.Text
                        frmAE.codPlantilla = codPlantilla
                        frmAE.EAN = txtArtCodigo.Text.Trim
                        frmAE.lblEan.Text = txtArtCodigo.Text.Trim
                        frmAE.lblDescripcion.Text = clsArt.Nombre
                        frmAE.bolArticuloPropio = blnEsArtPropio
                        frmAE.ShowDialog()
                        If frmAE.resultado = True Then
                            strNuevaEan = txtArtCodigo.Text
                            txtPvp.Focus()
                        Else
                            txtArtCodigo.Text = Nothing
                            Return False
                        End If
                    Else
                        lblArtNombre.ForeColor = Color.Navy
                        modMain.SonidoLecturaOK()
                    End If
                Else
                    ' The code matched no article; the operator confirms it for the current
                    ' article, and on acceptance the code is kept in strNuevaEan.
                    frmA.ean = txtArtCodigo.Text.Trim
                    frmA.cod_articulo = articuloActual.CodArticulo
                    frmA.lblDescripcion.Text = articuloActual.NombreArticulo
                    frmA.ShowDialog()
                    blnResultado = frmA.resultado

                    If Not blnResultado Then
                        txtArtCodigo.Text = Nothing
                        Return False
                    Else
                        strNuevaEan = txtArtCodigo.Text
                    End If
                End If

                ' Datos adicionales del artículo
                txtPvp.Text = Nothing
                ' The price and measure come from the catalogued article, not from the scanned
                ' one, so a mismatched but accepted code still compares against the surveyed
                ' article's price.
                decPVPArt = clsArtActual.Pvp
                ' Shows the measure with three decimals using the current culture's separator,
                ' followed by the unit name when a unit code above zero loads.
                lblMedida.Text = Format(clsArtActual.Medida, "###0.000")
                If clsArtActual.UMedida > 0 AndAlso clsMed.Cargar(clsArtActual.UMedida) Then
                    lblMedida.Text += Space(1) & clsMed.Nombre
                End If

                ' For articles with a scale type, the box is replaced by the article code. This
                ' raises TextChanged and clears blnArtValido, so the final assignment below must
                ' run after this line; strNuevaEan already holds the scanned text.
                If clsArtActual.TipoBalanza > 0 Then txtArtCodigo.Text = clsArtActual.Codigo.ToString()

                blnResultado = True

            End If

        Catch ex As SQLite.SQLiteException
            ' Only SQLite errors are caught here; any other exception reaches the caller.
            MsgBox(ex.Message, MsgBoxStyle.Critical, "LorvaLia.NET")
        Finally
        End Try

        ' Setting the flag last overrides the reset made by TextChanged during this call.
        blnArtValido = blnResultado : CompArticulo = blnResultado

    End Function
    ''' <summary>
    ''' Enter with text validates the code and moves to the price only on success; Enter on an empty
    ''' box is left unhandled. Tab is swallowed and instead appends "-" with the caret at the end.
    ''' </summary>
    Private Sub txtArtCodigo_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtArtCodigo.KeyPress
        Select Case e.KeyChar
            Case Chr(Keys.Enter)
                If txtArtCodigo.Text <> Nothing Then
                    If CompArticulo() Then
                        e.Handled = True
                        txtPvp.Focus()
                    Else
                        e.Handled = True
                    End If
                End If
            Case Chr(Keys.Tab)
                e.Handled = True
                txtArtCodigo.Text = txtArtCodigo.Text & "-"
                txtArtCodigo.SelectionStart = txtArtCodigo.Text.Length
            Case Else
                'nada
        End Select
    End Sub

    ''' <summary>
    ''' Runs after Closing; releases the object references and closes the database opened in Load.
    ''' </summary>
    Private Sub frmSondeosPlantillas_Closed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        clsArt = Nothing : clsArtActual = Nothing : clsMed = Nothing
        'Destruimos objetos
        artSondeo = Nothing
        clsEAN128 = Nothing

        modMain.CloseDatabase()
    End Sub

    ''' <summary>
    ''' Disposes the dialogs and the scanner before the form closes; Closed then handles the
    ''' database.
    ''' </summary>
    Private Sub frmSondeosPlantillas_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        frmAE.Dispose() : frmAE = Nothing
        frmA.Dispose() : frmA = Nothing
        frmAPVP.Dispose() : frmAPVP = Nothing
        Laser.Dispose() : Laser = Nothing
    End Sub

    ''' <summary>
    ''' The database must be open before the promotion and template queries run. If no template
    ''' loads, the inputs are disabled and the article list stays empty. Otherwise the list is
    ''' fetched and actualizarIndice(0) selects the first article, if there is one. The serial
    ''' number is read in both cases.
    ''' </summary>
    Private Sub frmSondeosPlantillas_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        artSondeo = New ArticulosSondeo.Articulos

        lblEmpresa.Text = String.Empty
        lblArtNombre.Text = String.Empty
        lblMedida.Text = String.Empty
        lblProg.Text = "0/0"
        lblProm.Text = "---"
        lblOk.Text = "OK: 0"
        lblNo.Text = "NO: 0"
        clsComunS = New clsComunSondeo

        'Abrimos las bases de datos
        modMain.OpenDatabase()
        'Cargamos de la configuracion si se permite introducir codigos de barras continuos
        mblnEvitarCodBarrasContinuos = Config.Instance.EvitarCodBarrasContinuos
        decPorcentPermitido = clsComunS.Cargar_PorcentDifPVP
        'Cargamos los tipos de promocionales
        Cargar_TiposProm()

        txtEmpresa.Focus()

        strNuevaEan = String.Empty

        If Not DevNombrePlantilla() Then
            MsgBox("No se ha cargado la plantilla de sondeo", MsgBoxStyle.Exclamation, "¡ Atención !")
            txtEmpresa.Enabled = False : txtArtCodigo.Enabled = False : txtPvp.Enabled = False
        Else
            ' Obtenemos los articulos relacionados con la plantilla en curso
            artSondeo.obtenerArticulos(codPlantilla)
            indiceActual = 0
            actualizarIndice(indiceActual)

            cmdAnterior.Enabled = False
        End If

        Dim dlog As New clsVelrara
        strNSerial = dlog.DevNSerie
        dlog = Nothing
    End Sub
    
    Private Sub cmdSalir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSalir.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Only digits and backspace reach the box, and Tab is swallowed. Enter with a known company
    ''' resets to the first article, loads its saved price, takes the number of saved rows as the OK
    ''' counter and moves to the code box. An unknown or empty company keeps the focus here.
    ''' </summary>
    Private Sub txtEmpresa_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtEmpresa.KeyPress
        Select Case e.KeyChar
            Case Chr(Keys.Back)
                'nada
            Case Chr(Keys.Tab)
                e.Handled = True
            Case Chr(Keys.Enter)
                If Cargar_Empresa() = False Then
                    e.Handled = True
                    txtEmpresa.Focus()
                    Exit Sub
                End If
                e.Handled = True
                indiceActual = 0
                actualizarIndice(indiceActual)
                obtenerSondeo()
                intContArticulos = obtenerTotalNO()
                actContadores()
                txtArtCodigo.Focus()
            Case Else
                If Not IsNumeric(e.KeyChar) Then
                    e.Handled = True
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Redirects to the company box until one is typed; otherwise highlights the box and enables
    ''' the scanner, which LostFocus disables again, so reads arrive only while this box has focus.
    ''' </summary>
    Private Sub txtArtCodigo_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtArtCodigo.GotFocus
        If txtEmpresa.Text.Length = 0 Then
            txtEmpresa.Focus()
        Else
            txtArtCodigo.BackColor = Color.Yellow
            Laser.ScannerEnabled = True
        End If
    End Sub

    ''' <summary>
    ''' Resets the per-article input state and sets the promotion back to the "---" placeholder;
    ''' indiceActual and articuloActual are left as they are.
    ''' </summary>
    Private Sub BorrarPantalla()
        txtArtCodigo.Text = Nothing
        strNuevaEan = String.Empty
        lblArtNombre.Text = Nothing
        txtPvp.Text = Nothing
        lblMedida.Text = Nothing
        blnArtValido = False
        intUltProm = 0
        lblProm.Text = "---"
    End Sub
    ''' <summary>
    ''' Rebuilds udtProm by growing it one slot per row. For example, three rows give a length of 4,
    ''' with indices 0 to 3 and 0 as the placeholder. The selected promotion also returns to the
    ''' placeholder.
    ''' </summary>
    Private Sub Cargar_TiposProm()
        Dim SQLStr As String
        Dim cmdTmp As SQLite.SQLiteCommand = Nothing
        Dim rdr As SQLite.SQLiteDataReader = Nothing
        Try
            SQLStr = "SELECT * FROM Sondeos2_TiposPromociones ORDER BY Codigo"
            cmdTmp = New SQLite.SQLiteCommand(SQLStr, modMain.conAlrivanM)
            rdr = cmdTmp.ExecuteReader

            'Vaciamos el array
            ReDim udtProm(0)
            udtProm(0).Codigo = 0 : udtProm(0).Nombre = "---"
            intUltProm = 0
            lblProm.Text = "---"

            Dim i As Integer = 0
            Do While rdr.Read
                i = i + 1
                ReDim Preserve udtProm(i)
                udtProm(i).Codigo = CInt(rdr("Codigo"))
                udtProm(i).Nombre = CStr(rdr("Nombre"))
            Loop
            rdr.Close()
        Catch ex As SQLite.SQLiteException
            MsgBox(ex.Message, MsgBoxStyle.Critical, "Cargar_TiposProm")
        Finally
            If rdr IsNot Nothing AndAlso Not rdr.IsClosed Then rdr.Close()
            If rdr IsNot Nothing Then rdr.Dispose()
            cmdTmp.Dispose()
        End Try
    End Sub
    Private Sub txtEmpresa_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtEmpresa.KeyDown
        ' Escape in the company box closes the form.
        If e.KeyCode = Keys.Escape Then cmdSalir_Click(sender, e)
    End Sub

    Private Sub txtArtCodigo_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtArtCodigo.TextChanged
        ' Any change, including one made in code, invalidates the previous validation.
        blnArtValido = False
    End Sub

    Private Sub txtArtCodigo_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtArtCodigo.KeyDown
        If e.KeyCode = Keys.Escape Then
            BorrarPantalla()
            ' Escape abandons the current entry and returns to the company box, enabling it again.
            txtEmpresa.Enabled = True
            txtEmpresa.Focus()
        End If
    End Sub

    Private Sub txtArtCodigo_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtArtCodigo.LostFocus
        txtArtCodigo.BackColor = Color.White
        Laser.ScannerEnabled = False
    End Sub

    Private Sub txtEmpresa_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtEmpresa.LostFocus
        txtEmpresa.BackColor = Color.White
    End Sub

    ''' <summary>
    ''' The caption box never keeps focus; it passes focus to the company box while that is enabled,
    ''' and to the code box otherwise.
    ''' </summary>
    Private Sub txtCaption_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCaption.GotFocus
        If txtEmpresa.Enabled Then
            txtEmpresa.Focus()
        Else : txtArtCodigo.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Enforces the entry order company, then code, then price, by bouncing focus to the first
    ''' empty box.
    ''' </summary>
    Private Sub txtPvp_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtPvp.GotFocus
        If txtEmpresa.Text.Length = 0 Then
            txtEmpresa.Focus()
        ElseIf txtArtCodigo.Text.Length = 0 Then
            txtArtCodigo.Focus()
        Else
            txtPvp.BackColor = Color.Yellow
        End If
    End Sub

    ''' <summary>
    ''' Scanner callback. A failure reading the data is ignored. Codes longer than 14 characters are
    ''' parsed as EAN-128, and the box changes only if that parsing yields an article EAN, so a
    ''' 20-character code without one leaves the previous text in place. Shorter codes go straight
    ''' in, then CompArticulo validates them.
    ''' </summary>
    Private Sub Lectura(ByVal sender As velrara.datacapture.ScannerEngine) Handles Laser.GoodReadEvent
        Dim strCodigo As String = String.Empty

        Try : strCodigo = sender.BarcodeDataAsText
        Catch ex As Exception
            Exit Sub
        End Try

        If strCodigo <> Nothing Then
            ' validar si es EAN128 cuando sea mayor que 14

            If Len(strCodigo) > 14 Then
                'Creamos el objeto que nos identificará si se trata de un código de barra camuflado EAN128
                ' y devolverá el EAN original
                clsEAN128 = New clsEAN128
                clsEAN128.EAN128 = strCodigo
                clsEAN128.devDatosEAN128()
                If clsEAN128.EANArticulo.Length > 0 Then txtArtCodigo.Text = clsEAN128.EANArticulo
            Else
                txtArtCodigo.Text = strCodigo
            End If
            '************************************************************************************
            '   PARA IDENTIFICAR EL Nº DE LA BALANZA EAN Y OBTENER EL Nº DE EAN REAL DEL PRODUCTO
            '************************************************************************************
            If txtArtCodigo.Text.Length > 0 AndAlso CompArticulo() Then
                txtPvp.Focus()
            End If

        End If
    End Sub

    ''' <summary>
    ''' Tab cycles the promotion and Enter saves the price. Enter is refused until the code is
    ''' validated. When the article has a catalogue price, the entry is parsed with a comma or a dot
    ''' as the separator, and text that does not parse aborts silently. A difference above
    ''' decPorcentPermitido needs confirmation in frmAPVP, and refusing it clears the price.
    ''' </summary>
    Private Sub txtPvp_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtPvp.KeyPress
        ' Variables
        Dim cmdTmp As SQLite.SQLiteCommand = Nothing
        Dim StrSQL As String = Nothing
        Dim decPVP As Decimal = 0
        Dim blnAceptarPVP As Boolean

        Select Case e.KeyChar
            Case "."
                'nada
            Case Chr(Keys.Back)
            Case Chr(Keys.Tab)
                ' cambiar el array de promocionales
                intUltProm = intUltProm + 1
                ' Wraps around the array. With four entries the sequence is 0, 1, 2, 3 and back to
                ' 0.
                If intUltProm = udtProm.Length Then intUltProm = 0
                lblProm.Text = udtProm(intUltProm).Nombre
                e.Handled = True
            Case Chr(Keys.Enter)
                If Not blnArtValido Then
                    e.Handled = True
                    txtArtCodigo.Focus()
                    Exit Sub
                End If

                ' insertar en base de datos
                e.Handled = True

                If decPVPArt > 0 Then


                    If txtPvp.Text = Nothing Then
                        decPVP = 0
                    Else
                        Try
                            ' The comma is turned into a dot so the invariant culture parses both
                            ' forms; for example, "1,25" and "1.25" both give 1.25.
                            decPVP = Decimal.Parse(txtPvp.Text.Replace(",", "."), Globalization.CultureInfo.InvariantCulture)
                        Catch ex As FormatException
                            Exit Sub
                        End Try
                    End If

                    If decPorcentPermitido > 0 And clsComunS.Calcular_DifPrecio(decPVP, decPVPArt) > decPorcentPermitido Then
                        frmAPVP.precioArticulo = decPVPArt
                        frmAPVP.precioNuevo = decPVP
                        frmAPVP.ShowDialog()
                        blnAceptarPVP = frmAPVP.resultado
                        If Not blnAceptarPVP Then
                            txtPvp.Text = Nothing
                            Exit Sub
                        End If
                    End If
                End If

                ' comprobar que es efectivamente numerico el valor
                ' no se tiene en cuenta que existe posibilidad de error si un pvp no tiene decimales y se 
                ' mete la coma y 0 decimales

                If (IsNumeric(txtPvp.Text.Replace(".", ",")) And txtPvp.Text <> Nothing) Or txtPvp.Text = Nothing Then

                    ' With company "0" or price text "0" nothing is written, but the screen is
                    ' still cleared and the survey advances to the next article.
                    If txtEmpresa.Text <> "0" And txtPvp.Text <> "0" Then
                        Try
                            If txtPvp.Text = Nothing Then txtPvp.Text = "0"
                            ' The update matches on article and company only. The empty price was
                            ' turned into "0" just above, and the price is stored as text with a
                            ' dot separator.
                            StrSQL = ("UPDATE Cap_Sondeos " _
                                        & "SET Pvp = @Pvp" _
                                        & ", Prom = @Prom" _
                                        & ", NuevoEan = @NuevoEan" _
                                        & ", Cod_Plantilla = @Cod_Plantilla" _
                                        & " WHERE Cod_Articulo = @Cod_Articulo" _
                                        & " AND Empresa = @Empresa")
                            cmdTmp = New SQLite.SQLiteCommand(StrSQL, modMain.conAlrivan)
                            cmdTmp.Parameters.AddWithValue("@Pvp", Replace(txtPvp.Text, ",", "."))
                            cmdTmp.Parameters.AddWithValue("@Prom", udtProm(intUltProm).Codigo)
                            cmdTmp.Parameters.AddWithValue("@NuevoEan", If(strNuevaEan, String.Empty))
                            cmdTmp.Parameters.AddWithValue("@Cod_Plantilla", codPlantilla)
                            cmdTmp.Parameters.AddWithValue("@Cod_Articulo", articuloActual.CodArticulo.ToString)
                            cmdTmp.Parameters.AddWithValue("@Empresa", txtEmpresa.Text)
                            ' No row was updated, so the same command is reused with its
                            ' parameters plus @Terminal to insert one. Only inserts raise the OK
                            ' counter, so pricing the same article again does not count it twice.
                            If cmdTmp.ExecuteNonQuery = 0 Then
                                StrSQL = ("INSERT INTO Cap_Sondeos " _
                                    & "(Terminal, Cod_Articulo, Empresa, Pvp, Prom,  NuevoEan, Cod_Plantilla) " _
                                    & "VALUES (@Terminal, @Cod_Articulo, @Empresa, @Pvp, @Prom, @NuevoEan, @Cod_Plantilla)")
                                cmdTmp.CommandText = StrSQL
                                cmdTmp.Parameters.AddWithValue("@Terminal", If(strNSerial, String.Empty))
                                cmdTmp.ExecuteNonQuery()
                                intContArticulos = intContArticulos + 1
                            End If
                            ' This is reset when the write completes. BorrarPantalla below also
                            ' clears it on a database error.
                            strNuevaEan = String.Empty
                        Catch ex As SQLite.SQLiteException
                            MsgBox(StrSQL)
                            MsgBox(ex.Message, MsgBoxStyle.Critical, "LorvaLia.NET") ' error de la base de datos
                        Finally
                            cmdTmp.Dispose()
                        End Try
                    End If
                    ' borramos la pantalla, pasamos al siguiente articulo y no ponemos el foco en el EAN porq solo es valido 1 vez
                    BorrarPantalla()
                    ' Moves to the next article. Past the end, actualizarIndice changes nothing,
                    ' so articuloActual stays on the last article.
                    indiceActual += 1
                    actualizarIndice(indiceActual)
                    actContadores()
                    ' For example, with 5 articles, saving the one at index 4 gives 5, which is
                    ' not below 5, so the company box is enabled again and focused.
                    If indiceActual < artSondeo.Count Then
                        txtEmpresa.Enabled = False
                        txtArtCodigo.Focus()
                        obtenerSondeo()
                    Else
                        txtEmpresa.Enabled = True
                        txtEmpresa.Focus()
                        cmdSiguiente.Enabled = False
                    End If
                End If
                ' no puede ser algo diferente de digitos
            Case Else
                ' Blocks keys that are not digits; "." and backspace are let through by their own
                ' cases above.
                If Not IsNumeric(e.KeyChar) Then
                    e.Handled = True
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Looks up the typed company code and shows its name. Returns False without querying when the
    ''' box is empty, when no row matches, or on a database error.
    ''' </summary>
    Private Function Cargar_Empresa() As Boolean
        ' Variables
        Dim SQLStr As String
        Dim cmdTmp As SQLite.SQLiteCommand = Nothing
        Dim rdr As SQLite.SQLiteDataReader = Nothing

        Cargar_Empresa = False

        If txtEmpresa.Text.Length = 0 Then Exit Function

        ' cargar de la base de datos la empresa
        Try
            SQLStr = "SELECT * FROM Sondeos2_Empresas WHERE Codigo=@Codigo"
            cmdTmp = New SQLite.SQLiteCommand(SQLStr, modMain.conAlrivanM)
            cmdTmp.Parameters.AddWithValue("@Codigo", txtEmpresa.Text)
            rdr = cmdTmp.ExecuteReader
            If rdr.Read Then
                lblEmpresa.Text = CStr(rdr("Nombre"))
                Cargar_Empresa = True
            Else
                Cargar_Empresa = False
            End If
            rdr.Close()
        Catch ex As SQLite.SQLiteException
            MsgBox(ex.Message, MsgBoxStyle.Critical, "Cargar_Empresa")
        Finally
            If rdr IsNot Nothing Then
                If Not rdr.IsClosed Then rdr.Close()
                rdr.Dispose()
            End If
            cmdTmp.Dispose()
        End Try
    End Function

    Private Sub txtEmpresa_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtEmpresa.GotFocus
        txtEmpresa.BackColor = Color.Yellow
    End Sub

    Private Sub txtPvp_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtPvp.KeyDown
        ' Escape clears the current entry and returns to the code box while keeping the same
        ' article.
        If e.KeyCode = Keys.Escape Then
            BorrarPantalla()
            txtArtCodigo.Focus()
        End If
    End Sub

    Private Sub txtPvp_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtPvp.LostFocus
        txtPvp.BackColor = Color.White
    End Sub

    ''' <summary>
    ''' Takes the first template row that matches the PD=1 filter, showing its name in the caption
    ''' and storing its code in codPlantilla. With no row, the default caption stays and the result
    ''' is False.
    ''' </summary>
    Private Function DevNombrePlantilla() As Boolean

        Dim SQLStr As String
        Dim cmdTmp As SQLite.SQLiteCommand = Nothing
        Dim rdr As SQLite.SQLiteDataReader = Nothing

        DevNombrePlantilla = False
        txtCaption.Text = "LorvaLia.NET - Sondeos x Plantillas"

        Try
            SQLStr = "SELECT Cod_PtllaSondeo, Nombre FROM Sondeos2_Plantillas WHERE PD=1"
            cmdTmp = New SQLite.SQLiteCommand(SQLStr, modMain.conAlrivanM)
            rdr = cmdTmp.ExecuteReader

            If rdr.Read Then
                txtCaption.Text = CStr(rdr("Nombre"))
                DevNombrePlantilla = True
                'Almacenamos el código de plantilla en curso
                codPlantilla = Convert.ToInt32(rdr("Cod_PtllaSondeo"))
            End If
            rdr.Close()

        Catch ex As SQLite.SQLiteException
            MsgBox(ex.Message, MsgBoxStyle.Critical, "DevNombrePlantilla")
        Finally
            If rdr IsNot Nothing AndAlso Not rdr.IsClosed Then rdr.Close()
            If rdr IsNot Nothing Then rdr.Dispose()
            cmdTmp.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Clears strNuevaEan even when pos is out of range; otherwise an out-of-range pos changes
    ''' nothing else. The progress label uses indiceActual, which equals pos for every caller. The
    ''' navigation buttons are disabled at the first and last positions.
    ''' </summary>
    Private Sub actualizarIndice(ByVal pos As Integer)
        strNuevaEan = String.Empty

        If pos < artSondeo.Count And pos >= 0 Then
            articuloActual = artSondeo.Item(pos)

            lblArtNombre.Text = articuloActual.NombreArticulo
            lblProg.Text = (indiceActual + 1).ToString & "/" & artSondeo.Count.ToString

            'inhabilitamos cmdSiguiente si es el ultimo registro
            If pos = artSondeo.Count - 1 Then
                cmdSiguiente.Enabled = False
            Else : cmdSiguiente.Enabled = True
            End If

            'inhabilitamos cmdAnterior si es el primer registro
            If pos = 0 Then
                cmdAnterior.Enabled = False
            Else : cmdAnterior.Enabled = True
            End If
        End If

    End Sub
    ''' <summary>
    ''' Has no bound check of its own and relies on actualizarIndice disabling the button at the
    ''' last article. The saved price is reloaded only once a company is entered.
    ''' </summary>
    Private Sub cmdSiguiente_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSiguiente.Click
        indiceActual += 1
        actualizarIndice(indiceActual)
        If txtEmpresa.Text <> String.Empty Then
            obtenerSondeo()
            txtArtCodigo.Text = Nothing
            txtArtCodigo.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Relies on the button being disabled at the first article to keep the index from going below
    ''' zero.
    ''' </summary>
    Private Sub cmdAnterior_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAnterior.Click
        indiceActual -= 1
        actualizarIndice(indiceActual)
        If txtEmpresa.Text <> String.Empty Then
            obtenerSondeo()
            txtArtCodigo.Text = Nothing
            txtArtCodigo.Focus()
        End If
    End Sub
    Private Sub cmdAnterior_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cmdAnterior.KeyPress
        If e.KeyChar = Chr(Keys.Enter) Then cmdAnterior_Click(sender, e)
    End Sub

    Private Sub cmdSiguiente_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cmdSiguiente.KeyPress
        If e.KeyChar = Chr(Keys.Enter) Then cmdSiguiente_Click(sender, e)
    End Sub

    ''' <summary>
    ''' Loads into the price box any price already saved for the current article, company and
    ''' template, and shows an empty box when there is none or when no article is selected.
    ''' </summary>
    Private Sub obtenerSondeo()
        Dim SQLStr As String
        Dim cmdTmp As SQLite.SQLiteCommand = Nothing
        Dim rdr As SQLite.SQLiteDataReader = Nothing
        If articuloActual Is Nothing Then
            txtPvp.Text = String.Empty
            Exit Sub
        End If
        Try
            SQLStr = "SELECT Pvp FROM Cap_Sondeos " _
                & " WHERE Cod_Articulo = @Cod_Articulo" _
                & " AND Empresa = @Empresa" _
                & " AND Cod_Plantilla = @Cod_Plantilla"
            cmdTmp = New SQLite.SQLiteCommand(SQLStr, modMain.conAlrivan)
            cmdTmp.Parameters.AddWithValue("@Cod_Articulo", articuloActual.CodArticulo.ToString)
            cmdTmp.Parameters.AddWithValue("@Empresa", txtEmpresa.Text)
            cmdTmp.Parameters.AddWithValue("@Cod_Plantilla", codPlantilla)
            rdr = cmdTmp.ExecuteReader

            If rdr.Read Then
                txtPvp.Text = rdr("Pvp").ToString
            Else : txtPvp.Text = String.Empty
            End If
        Catch ex As SQLite.SQLiteException
            MsgBox(ex.Message, MsgBoxStyle.Critical, "Plantilla Sondeo_Obtener Articulos")
        Finally
            If rdr IsNot Nothing AndAlso Not rdr.IsClosed Then rdr.Close()
            If rdr IsNot Nothing Then rdr.Dispose()
            cmdTmp.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' COUNT(Pvp) counts the rows for this company and template whose Pvp is not null; the caller
    ''' uses the result as the OK count.
    ''' </summary>
    Private Function obtenerTotalNO() As Integer
        Dim total As Integer = Nothing
        Dim SQLStr As String
        Dim cmdTmp As SQLite.SQLiteCommand = Nothing
        Dim rdr As SQLite.SQLiteDataReader = Nothing
        Try
            total = 0
            SQLStr = "SELECT COUNT(Pvp) AS Contador FROM Cap_Sondeos " _
                & " WHERE Empresa = @Empresa" _
                & " AND Cod_Plantilla = @Cod_Plantilla"
            cmdTmp = New SQLite.SQLiteCommand(SQLStr, modMain.conAlrivan)
            cmdTmp.Parameters.AddWithValue("@Empresa", txtEmpresa.Text)
            cmdTmp.Parameters.AddWithValue("@Cod_Plantilla", codPlantilla)
            rdr = cmdTmp.ExecuteReader

            If rdr.Read Then
                total = Convert.ToInt32(rdr("Contador").ToString)
            End If
        Catch ex As SQLite.SQLiteException
            MsgBox(ex.Message, MsgBoxStyle.Critical, "Plantilla Sondeo_Obtener Articulos")
        Finally
            If rdr IsNot Nothing AndAlso Not rdr.IsClosed Then rdr.Close()
            If rdr IsNot Nothing Then rdr.Dispose()
            cmdTmp.Dispose()
        End Try
        obtenerTotalNO = total
    End Function

    Private Sub cmdSalir_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cmdSalir.KeyPress
        If e.KeyChar = Chr(Keys.Enter) Then cmdSalir_Click(sender, e)
    End Sub
    ''' <summary>
    ''' OK shows the number of saved articles and NO the rest of the list; for example, 10 articles
    ''' with 3 saved show "OK: 3" and "NO: 7".
    ''' </summary>
    Private Sub actContadores()
        lblOk.Text = "OK: " & intContArticulos.ToString
        lblNo.Text = "NO: " & (artSondeo.Count - intContArticulos).ToString
    End Sub
End Class
