' Records received stock one article at a time as rows of Cap_Entradas in conAlrivan, keyed by the
' supplier in Proveedor and the document text in Albaran. A scanned or typed code goes through
' CompArticulo, which loads the article into clsArt, shows what this supplier and document already
' hold for it, lists the locations where it has been stored, and enables lot and expiry entry as
' the article requires. The operator then fills in lot, expiry, a five-part location that
' ValidarUbic checks against conAlrivanM, and then boxes and units. Enter in the units field
' checks the quantity, refuses negative totals larger than the units already captured at that
' location, inserts the row and clears the screen with BorrarPantalla. Form fields carry state
' between these steps: clsArt holds the last loaded article, controlActivo routes scanner reads,
' and bolUbicNoValida sends focus back to the location.
Imports System.Data.SQLite

Public Class frmEntradas_2_Ubic

    ''' <summary>
    ''' Document text matched against DocumentoSTR and written with each captured row; a Nothing
    ''' value is sent as an empty string. Nothing in this class assigns it, Proveedor or
    ''' ControlArticuloProv.
    ''' </summary>
    Public Albaran As String
    ''' <summary>
    ''' Supplier code concatenated into the Cap_Entradas queries and the insert, and passed to
    ''' clsArt before each load.
    ''' </summary>
    Public Proveedor As Integer
    ''' <summary>
    ''' When True, an article that does not belong to Proveedor and has a supplier above 0 is shown
    ''' as not authorised; see the condition in CompArticulo.
    ''' </summary>
    Public ControlArticuloProv As Boolean

    ''' <summary>
    ''' Set at load from the Cap_HabilitarCajasCompras parameter; BorrarPantalla uses it to
    ''' re-enable the boxes field that CompArticulo may have disabled.
    ''' </summary>
    Dim blnPermitirCajas As Boolean

    ''' <summary>
    ''' Value from DevNSerie at load, stored in the Terminal column of each inserted row.
    ''' </summary>
    Dim strNSerial As String
    Dim reqID As Integer
    ''' <summary>
    ''' Holds the article last loaded by CompArticulo; the units handler, the lot and expiry checks
    ''' and the location focus logic all read it, so they reflect that article until the next
    ''' lookup.
    ''' </summary>
    Dim clsArt As New clsArticulo
    Dim clsMed As New clsUMedida
    ''' <summary>
    ''' Previous code handled by CompArticulo, compared with the next one when
    ''' mblnEvitarCodBarrasContinuos is on.
    ''' </summary>
    Dim mstrCodBarraAnterior As String
    Dim mblnEvitarCodBarrasContinuos As Boolean
    ''' <summary>
    ''' Recreated each time the article field gets focus; an empty EANArticulo tells CompArticulo
    ''' that no composite barcode supplied lot or expiry.
    ''' </summary>
    Dim clsEAN128 As clsEAN128

    ''' <summary>
    ''' Inventory warehouse code read at load; it filters the stock-location and valid-location
    ''' queries, and is 0 when none is defined.
    ''' </summary>
    Dim intAlmacenInv As Integer
    ''' <summary>
    ''' Name of the control the scanner feeds, either txtArtCodigo or txtUbicacion; Lectura
    ''' dispatches on it.
    ''' </summary>
    Dim controlActivo As String
    ''' <summary>
    ''' Result of the last ValidarUbic lookup; the boxes and units fields send focus back to the
    ''' location while it is True.
    ''' </summary>
    Dim bolUbicNoValida As Boolean
    ''' <summary>
    ''' Parameter flags read at load; Validar_LoteCaducidad enforces lot or expiry only when both
    ''' the flag and the article's own control are on.
    ''' </summary>
    Dim blnLoteObligatorio As Boolean
    Dim blnCaducidadObligatorio As Boolean

    Public Sub New()
        MyBase.New()

        'El Diseñador de Windows Forms requiere esta llamada.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Looks up the code in txtArtCodigo and prepares the screen for it. It clears the
    ''' accumulations, shows stock, measure and name, sums what this supplier and document already
    ''' hold for the article, lists the known locations and enables lot and expiry entry. It is
    ''' reached from Enter in the article field and from a scanner read. A found article that is
    ''' withdrawn, blocked or not authorised stops early with units disabled, so the location list
    ''' and lot setup are skipped. An unknown code still shows the accumulations and locations for
    ''' the typed text.
    ''' </summary>
    Private Sub CompArticulo()

        Dim sqlSentencia As String = Nothing
        Dim sentencia As SQLiteCommand
        Dim registros As SQLiteDataReader
        Dim matrizTexto() As String
        Dim texto As String
        Dim i, j, k As Integer
        Dim lngDato, lngDato2 As Decimal
        Dim blnControlUbic As Boolean
        Dim blnHayUbic As Boolean
        Dim articulo As String
        Dim matriz() As String

        lngDato2 = 0
        lngDato = 0
        blnControlUbic = False
        articulo = String.Empty

        Try
            'Verificamos si existe un artículo con ese nombre
            articulo = Me.txtArtCodigo.Text.Trim
            ' When the option is on, a code identical to the previous one is rejected, for example
            ' the same label read twice in a row. Clearing mstrCodBarraAnterior means a third read
            ' of that same code is accepted.
            If mblnEvitarCodBarrasContinuos And mstrCodBarraAnterior = articulo Then
                SonidoLecturaError()
                mstrCodBarraAnterior = ""
                MsgBox("Error de lectura. Por favor, repita la captura.", MsgBoxStyle.Critical, "LorvaLia.NET")
                Me.txtArtCodigo.Text = ""
                Me.txtArtCodigo.Focus()
                Exit Sub
            Else
                mstrCodBarraAnterior = articulo
            End If

            clsArt.Proveedor = Proveedor
            If clsArt.Cargar(articulo) Then
                blnControlUbic = True

                Me.txtAcum.Text = vbNullString
                Me.txtBultosAcum.Text = vbNullString

                If articulo <> "" Then
                    ' A code starting with "." is replaced by the article's internal code when the
                    ' load gives one above 0. The accumulation queries then use the same key that
                    ' the insert writes for that article.
                    If Mid(articulo, 1, 1) = "." Then
                        If clsArt.Codigo > 0 Then
                            articulo = clsArt.Codigo.ToString
                        Else
                            articulo = articulo
                        End If
                    End If
                End If

                'Mostramos la descripcion del articulo
                lblStock.Text = Format(clsArt.Stock, "###0.000")
                lblMedida.Text = Format(clsArt.Medida, "###0.000")
                If clsArt.UMedida > 0 Then
                    If clsMed.Cargar(clsArt.UMedida) Then
                        lblMedida.Text = lblMedida.Text & Space(1) & clsMed.Nombre
                    End If
                End If
                'Si el tipo de balanza es referencia reemplazamos artículo por código
                If clsArt.TipoBalanza > 0 Then
                    Me.txtArtCodigo.Text = clsArt.Codigo.ToString
                    articulo = clsArt.Codigo.ToString
                End If

                ' And binds tighter than Or here, so the test is: withdrawn, or blocked, or
                ' (supplier control on, the article not belonging to Proveedor and its supplier
                ' above 0). Any of these marks the article not authorised and leaves the rest of
                ' the method unrun.
                If clsArt.Baja Or clsArt.Bloqueo Or ControlArticuloProv And Not clsArt.PertenceAlProveedor(Proveedor) And clsArt.Proveedor > 0 Then
                    lblArtNombre.Text = clsArt.Nombre & vbLf & "(NO AUTORIZADO)"
                    lblArtNombre.ForeColor = Color.Red
                    Me.txtUnidades.Enabled = False
                    SonidoLecturaError()
                    Me.txtArtCodigo.SelectAll()
                    Me.txtArtCodigo.Focus()
                    Exit Sub
                Else
                    txtUnidades.Enabled = True
                    lblArtNombre.Text = clsArt.Nombre
                    lblArtNombre.ForeColor = Color.Navy
                    SonidoLecturaOK()
                    ' Sums boxes and units over every row already captured for this supplier,
                    ' document and article key. For rows (2 boxes, 24 units) and (1, 12) the
                    ' fields show 3 and 36; with no rows both show 0.
                    sqlSentencia = "SELECT Bultos, Unidades FROM Cap_Entradas WHERE Cod_Proveedor =" & Proveedor & " AND DocumentoSTR = @Albaran AND Cod_Articulo = @Articulo"
                    sentencia = New SQLiteCommand(sqlSentencia, conAlrivan)
                    sentencia.Parameters.AddWithValue("@Albaran", If(Albaran, ""))
                    sentencia.Parameters.AddWithValue("@Articulo", articulo)
                    registros = sentencia.ExecuteReader
                    While registros.Read
                        lngDato2 = lngDato2 + CDec(registros.Item("Bultos"))
                        lngDato = lngDato + CDec(registros.Item("Unidades"))
                    End While
                    registros.Close()
                    registros.Dispose()
                    sentencia.Dispose()
                    Me.txtAcum.Text = lngDato.ToString
                    Me.txtBultosAcum.Text = lngDato2.ToString
                    Me.lblUxC.Text = Format(clsArt.UxCaja, "")
                    ' An article with no units per box cannot take boxes, since the total would be
                    ' boxes times 0.
                    If clsArt.UxCaja = 0 Then
                        Me.txtBultos.Enabled = False
                    End If
                End If
            Else
                ' Unknown code: a leading "." is stripped, so ".ABC" is looked up as "ABC", the
                ' same key the insert stores with EsRef = 1 when no internal code is available.
                If articulo <> "" Then
                    If Mid(articulo, 1, 1) = "." Then
                        articulo = Mid(articulo, 2, Len(articulo) - 1)
                    End If
                End If


                sqlSentencia = "SELECT Bultos, Unidades FROM Cap_Entradas WHERE Cod_Proveedor =" & Proveedor & " AND DocumentoSTR = @Albaran AND Cod_Articulo = @Articulo"
                sentencia = New SQLiteCommand(sqlSentencia, conAlrivan)
                sentencia.Parameters.AddWithValue("@Albaran", If(Albaran, ""))
                sentencia.Parameters.AddWithValue("@Articulo", articulo)
                registros = sentencia.ExecuteReader
                While registros.Read
                    lngDato2 = lngDato2 + CDec(registros.Item("Bultos"))
                    lngDato = lngDato + CDec(registros.Item("Unidades"))
                End While
                registros.Close()
                registros.Dispose()
                sentencia.Dispose()
                Me.txtAcum.Text = lngDato.ToString
                Me.txtBultosAcum.Text = lngDato2.ToString
                ' Boxes are disabled for an unknown article, leaving only loose units to enter.
                Me.txtBultos.Enabled = False
                Me.txtUnidades.Enabled = True

                lblArtNombre.Text = "EL ARTÍCULO NO EXISTE"
                lblArtNombre.ForeColor = Color.Red
                SonidoLecturaError()
            End If
        Catch ex As SQLiteException
            MsgBox(ex.Message, MsgBoxStyle.Critical, "LorvaLia.NET")
        End Try

        'Borramos cajas y lote

        txtLote.Text = vbNullString
        txtBultos.Text = vbNullString

        ' A weighing article with preset units fills the units field in invariant culture, so 1.5
        ' is written as "1.5", matching the invariant parse in the units handler.
        If clsArt.TipoBalanza > 0 And clsArt.UnidadesBalanza > 0 Then
            Me.txtUnidades.Text = clsArt.UnidadesBalanza.ToString(System.Globalization.CultureInfo.InvariantCulture)
        Else
            Me.txtUnidades.Text = vbNullString
        End If


        'Comprobamos si hay información sobre las ubicaciones
        texto = ""
        ' Known locations come from two sources. The stock-location table of the inventory
        ' warehouse (conAlrivanM) is read only for a loaded article. Captured lines in
        ' Cap_Entradas (conAlrivan) are read for any note or supplier. Non-empty components are
        ' joined with "-", so "A", "03", "2", "", "" gives "A-03-2".
        If blnControlUbic Then
            sqlSentencia = "SELECT Ubic1, Ubic2, Ubic3, Ubic4, Ubic5 FROM Almacen_Articulos_Ubic WHERE Cod_Almacen =" & intAlmacenInv & " AND Cod_Articulo =" & clsArt.Codigo
            sentencia = New SQLiteCommand(sqlSentencia, conAlrivanM)
            registros = sentencia.ExecuteReader
            While registros.Read
                texto = texto & registros.Item("Ubic1").ToString
                If registros.Item("Ubic2").ToString <> "" Then
                    texto = texto & "-" & registros.Item("Ubic2").ToString
                End If
                If registros.Item("Ubic3").ToString <> "" Then
                    texto = texto & "-" & registros.Item("Ubic3").ToString
                End If
                If registros.Item("Ubic4").ToString <> "" Then
                    texto = texto & "-" & registros.Item("Ubic4").ToString
                End If
                If registros.Item("Ubic5").ToString <> "" Then
                    texto = texto & "-" & registros.Item("Ubic5").ToString
                End If
                texto = texto & vbNewLine
            End While
            registros.Close()
            registros.Dispose()
            sentencia.Dispose()
        End If
        sqlSentencia = "SELECT Ubic1, Ubic2, Ubic3, Ubic4, Ubic5 FROM Cap_Entradas WHERE Cod_Articulo = @Articulo"
        sentencia = New SQLiteCommand(sqlSentencia, conAlrivan)
        sentencia.Parameters.AddWithValue("@Articulo", articulo)
        registros = sentencia.ExecuteReader
        While registros.Read
            texto = texto & registros.Item("Ubic1").ToString
            If registros.Item("Ubic2").ToString <> "" Then
                texto = texto & "-" & registros.Item("Ubic2").ToString
            End If
            If registros.Item("Ubic3").ToString <> "" Then
                texto = texto & "-" & registros.Item("Ubic3").ToString
            End If
            If registros.Item("Ubic4").ToString <> "" Then
                texto = texto & "-" & registros.Item("Ubic4").ToString
            End If
            If registros.Item("Ubic5").ToString <> "" Then
                texto = texto & "-" & registros.Item("Ubic5").ToString
            End If
            texto = texto & vbNewLine
        End While
        registros.Close()
        registros.Dispose()
        sentencia.Dispose()

        ' Each location ends with a line break, so the split leaves a trailing empty element;
        ' empty entries are skipped when the list is shown.
        matrizTexto = Split(texto, vbNewLine)

        ' matriz is an unchanging copy of the split list, used as the comparison source while
        ' matrizTexto is blanked in place.
        ReDim Preserve matriz(0)
        For i = LBound(matrizTexto) To UBound(matrizTexto)
            ReDim Preserve matriz(i)
            matriz(i) = matrizTexto(i)
        Next
        ' Every entry blanks each other entry equal to it. An entry already blanked no longer
        ' matches, so the first occurrence survives: "A-03-2", "B-01", "A-03-2" becomes "A-03-2",
        ' "B-01", "".
        For i = 0 To UBound(matrizTexto)
            j = 0
            For k = 0 To UBound(matrizTexto)
                If (matrizTexto(i) = matriz(j) And Not i = k) Then
                    matrizTexto(k) = ""
                End If
                j = j + 1
            Next
        Next

        ' The message appears only when at least one location is left after removing repeats.
        For i = 0 To UBound(matrizTexto)
            If matrizTexto(i) <> "" Then
                blnHayUbic = True
                Exit For
            End If
        Next
        If blnHayUbic Then
            texto = "Ubicaciones del Artículo: " & vbNewLine

            For i = 0 To UBound(matrizTexto)
                If matrizTexto(i) <> "" Then
                    texto = texto & matrizTexto(i) & vbNewLine
                End If
            Next
            MsgBox(texto, MsgBoxStyle.Information, "LorvaLia.NET")
        End If

        ' Lot or expiry control enables those fields. When the scan was a composite barcode, its
        ' lot and expiry fill them in and focus jumps to the location; otherwise focus goes to the
        ' lot, or to the day when only expiry is controlled.
        If clsArt.ControlCaducidad Or clsArt.ControlLotes Then
            'Mostramos caducidad y lote.
            HabilitarLoteCaducidad(clsArt.ControlLotes, clsArt.ControlCaducidad)
            If Me.clsEAN128.EANArticulo <> "" Then
                Me.txtLote.Text = Me.clsEAN128.Lote
                Me.txtDia.Text = Me.clsEAN128.FechaCaducidad.Day.ToString
                Me.txtMes.Text = Me.clsEAN128.FechaCaducidad.Month.ToString
                Me.txtAño.Text = Me.clsEAN128.FechaCaducidad.Year.ToString
                Me.txtUbicacion.txtCompo_0.Focus()
            Else
                If clsArt.ControlLotes Then
                    Me.txtLote.Focus()
                Else
                    Me.txtDia.Focus()
                End If
            End If
        ElseIf clsArt.DiasCadCompras > 0 Then
            ' An article with a positive DiasCadCompras but no lot or expiry control still gets
            ' expiry entry, so the near-expiry check can run.
            HabilitarCaducidad2()
            txtDia.Focus()
        Else
            ' Otherwise lot and expiry are both disabled, and entry continues at the location.
            HabilitarLoteCaducidad(False, False)
            Me.txtUbicacion.txtCompo_0.Focus()
        End If

    End Sub

    ''' <summary>
    ''' Enter runs the lookup when the field holds text. Tab is swallowed and appends "-" with the
    ''' caret at the end, so "12" becomes "12-".
    ''' </summary>
    Private Sub txtArtCodigo_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtArtCodigo.KeyPress
        Select Case e.KeyChar
            Case Chr(13)
                e.Handled = True
                If Me.txtArtCodigo.Text <> Nothing Then
                    CompArticulo()
                End If
            Case Chr(9)
                e.Handled = True
                Me.txtArtCodigo.Text = Me.txtArtCodigo.Text & "-"
                Me.txtArtCodigo.SelectionStart = Me.txtArtCodigo.Text.Length
        End Select
    End Sub

    ''' <summary>
    ''' Handles the quantity field: a decimal point is allowed once, Backspace passes, Tab toggles a
    ''' leading minus, digits pass and every other character is suppressed. Enter builds the expiry
    ''' text, computes the total units and blocks negative corrections that exceed what the location
    ''' holds. It then inserts one Cap_Entradas row; a total of 0 only clears the screen.
    ''' </summary>
    Private Sub txtUnidades_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtUnidades.KeyPress
        Dim sqlSentencia As String = Nothing
        Dim sentencia As SQLiteCommand = Nothing
        Dim registros As SQLiteDataReader
        Dim reg As SQLiteDataReader
        Dim lngUnid As Decimal
        Dim decUnidUbic As Decimal
        Dim intEsRef As Integer
        Dim strCaducidad As String = Nothing
        Dim strLote As String
        Dim blnErrorCodigos As Boolean
        Dim articulo, mensaje As String
        blnErrorCodigos = False

        strLote = Me.txtLote.Text.Trim

        Select Case e.KeyChar
            Case Chr(46)
                ' A second "." is suppressed, so "1.5" cannot become "1.5.2".
                If InStr(Me.txtUnidades.Text, ".") <> 0 Then
                    e.Handled = True
                End If
            Case Chr(8)
            Case Chr(9)
                e.Handled = True
                ' Tab toggles the sign, because "-" cannot be typed here: "12" becomes "-12" and
                ' then back to "12".
                If Me.txtUnidades.Text.Trim.Length > 0 Then
                    If Me.txtUnidades.Text.Trim.Substring(0, 1) = "-" Then
                        Me.txtUnidades.Text = Me.txtUnidades.Text.Substring(1)
                    Else
                        Me.txtUnidades.Text = "-" & Me.txtUnidades.Text
                    End If
                    Me.txtUnidades.SelectionStart = Me.txtUnidades.Text.Length
                End If
            Case Chr(13)
                e.Handled = True

                'Controlamos fecha 
                If Me.txtDia.Text <> Nothing And Me.txtMes.Text <> Nothing And Me.txtAño.Text <> Nothing Then
                    Dim d As DateTime
                    ' A complete date is checked by building a DateTime, which throws for values
                    ' such as day 31 in month 4; that failure clears the three fields and aborts
                    ' the save. The stored text is a two-digit day, a two-digit month and a
                    ' four-digit year separated by "/".
                    Try
                        d = New DateTime(CInt(Me.txtAño.Text), CInt(Me.txtMes.Text), CInt(Me.txtDia.Text))
                        strCaducidad = Format(Val(Me.txtDia.Text), "00") & "/" & Format(Val(Me.txtMes.Text), "00") & "/" & Format(Val(Me.txtAño.Text), "0000")
                    Catch ex As Exception
                        Me.txtDia.Text = Nothing
                        Me.txtMes.Text = Nothing
                        Me.txtAño.Text = Nothing
                        Me.txtDia.Focus()
                        Exit Sub
                    End Try
                Else
                    ' Without a complete date, a fixed placeholder string is stored in Caducidad.
                    strCaducidad = "01/01/1900"
                End If

                'enviamos informacion las Unidades'
                If Me.txtBultos.Text.Trim = "" Then Me.txtBultos.Text = "0"
                ' Empty boxes, units per box and units count as 0, and the zeros are written back
                ' into the fields.
                If Me.lblUxC.Text.Trim = "" Then Me.lblUxC.Text = "0"
                If Me.txtUnidades.Text.Trim = "" Then Me.txtUnidades.Text = "0"

                ' Total = boxes × units per box + loose units: 2 boxes of 12 plus 3 gives 27, and
                ' no boxes with "-5" gives -5. Units are parsed in invariant culture, so "." is
                ' the decimal separator.
                lngUnid = (CDec(Me.txtBultos.Text) * CDec(Me.lblUxC.Text)) + Decimal.Parse(Me.txtUnidades.Text, System.Globalization.CultureInfo.InvariantCulture)

                ' No permitir rectificaciones en negativo
                If lngUnid < 0 Then
                    ' Sums the units already captured for this internal code at exactly the five
                    ' entered location components, across all suppliers and documents.
                    sqlSentencia = "SELECT SUM(Unidades) AS Unidades FROM Cap_Entradas WHERE Cod_Interno =" & clsArt.Codigo & " AND Ubic1 = @Ubic1 AND Ubic2 = @Ubic2 AND Ubic3 = @Ubic3 AND Ubic4 = @Ubic4 AND Ubic5 = @Ubic5"

                    sentencia = New SQLiteCommand(sqlSentencia, conAlrivan)
                    sentencia.Parameters.AddWithValue("@Ubic1", Me.txtUbicacion.Componente(0).Trim)
                    sentencia.Parameters.AddWithValue("@Ubic2", Me.txtUbicacion.Componente(1).Trim)
                    sentencia.Parameters.AddWithValue("@Ubic3", Me.txtUbicacion.Componente(2).Trim)
                    sentencia.Parameters.AddWithValue("@Ubic4", Me.txtUbicacion.Componente(3).Trim)
                    sentencia.Parameters.AddWithValue("@Ubic5", Me.txtUbicacion.Componente(4).Trim)
                    reg = sentencia.ExecuteReader
                    decUnidUbic = 0
                    ' SUM over no rows yields NULL, which reads as an empty string, so the
                    ' available quantity stays 0.
                    If reg.Read Then
                        If reg.Item("Unidades").ToString <> "" Then decUnidUbic = reg.Item("Unidades")
                    End If
                    reg.Close()
                    reg.Dispose()
                    sentencia.Dispose()

                    ' A correction larger than the location's captured quantity is refused: with
                    ' 10 units there, -8 passes and -12 fails. The refusal lists the captured
                    ' total per location for the article, so the operator can choose another
                    ' location.
                    If System.Math.Abs(lngUnid) > CDec(decUnidUbic) Then
                        sqlSentencia = "SELECT SUM(Unidades) AS Unidades, Ubic1, Ubic2, Ubic3, Ubic4, Ubic5 FROM Cap_Entradas WHERE Cod_Interno =" & clsArt.Codigo & " GROUP BY Ubic1, Ubic2, Ubic3, Ubic4, Ubic5"
                        sentencia = New SQLiteCommand(sqlSentencia, conAlrivan)
                        registros = sentencia.ExecuteReader
                        mensaje = ""
                        While registros.Read
                            If registros.Item("Unidades").ToString <> "" Then
                                mensaje = mensaje & "Ubicación: " & registros.Item("Ubic1").ToString
                                If registros.Item("Ubic2").ToString <> "" Then
                                    mensaje = mensaje & "-" & registros.Item("Ubic2").ToString
                                End If
                                If registros.Item("Ubic3").ToString <> "" Then
                                    mensaje = mensaje & "-" & registros.Item("Ubic3").ToString
                                End If
                                If registros.Item("Ubic4").ToString <> "" Then
                                    mensaje = mensaje & "-" & registros.Item("Ubic4").ToString
                                End If
                                If registros.Item("Ubic5").ToString <> "" Then
                                    mensaje = mensaje & "-" & registros.Item("Ubic5").ToString
                                End If

                                mensaje = mensaje & " Unidades: " & CStr(registros.Item("Unidades"))
                                mensaje = mensaje & vbNewLine
                            End If
                        End While
                        registros.Close()
                        registros.Dispose()
                        sentencia.Dispose()
                        MsgBox("Rectificación no permitida." & vbNewLine & mensaje, MsgBoxStyle.Information, "LorvaLia.NET")
                        Me.txtUbicacion.txtCompo_0.Focus()
                        Exit Sub
                    End If

                End If

                'Si se han introducido nulos borramos la información de la pantalla
                If lngUnid = 0 Then
                    'Borramos Pantalla
                    BorrarPantalla()
                    ' A zero total saves nothing; the screen has been cleared and entry restarts
                    ' at the article.
                    txtArtCodigo.Focus()
                Else
                    If Me.txtArtCodigo.Text <> Nothing Then
                        Try
                            ' An empty lot is stored as ".".
                            If strLote = Nothing Then strLote = "."
                            articulo = Me.txtArtCodigo.Text.Trim
                            intEsRef = 0
                            If Me.txtArtCodigo.Text.Trim <> "" Then
                                ' Same key rule as CompArticulo: a "." code becomes the internal
                                ' code when one was loaded; otherwise the stripped text is stored
                                ' with EsRef = 1.
                                If Mid(Me.txtArtCodigo.Text.Trim, 1, 1) = "." Then
                                    If clsArt.Codigo > 0 Then
                                        articulo = clsArt.Codigo.ToString
                                    Else
                                        intEsRef = 1
                                        articulo = Mid(Me.txtArtCodigo.Text.Trim, 2, Len(Me.txtArtCodigo.Text.Trim) - 1)
                                    End If
                                End If
                            End If

                            ' Units are concatenated with "," turned into ".", so 2,5 under a
                            ' comma-decimal culture is written as 2.5. SinCargo is always 0, and
                            ' Cod_Interno comes from the last loaded article.
                            sqlSentencia = "INSERT INTO Cap_Entradas (Terminal, Cod_Proveedor, DocumentoSTR, Cod_Articulo, Bultos, Unidades, Lote, Caducidad, SinCargo, Ubic1, Ubic2, Ubic3, Ubic4, Ubic5, EsRef, Cod_Interno) VALUES (@Terminal, " & Proveedor & ", @Albaran, @Articulo, " & CDec(Me.txtBultos.Text.Trim) & ", " & Replace(CStr(lngUnid), ",", ".") & ", @Lote, @Caducidad, 0, @Ubic1, @Ubic2, @Ubic3, @Ubic4, @Ubic5," & intEsRef & "," & clsArt.Codigo & ")"
                            sentencia = New SQLiteCommand(sqlSentencia, conAlrivan)
                            sentencia.Parameters.AddWithValue("@Terminal", If(strNSerial, ""))
                            sentencia.Parameters.AddWithValue("@Albaran", If(Albaran, ""))
                            sentencia.Parameters.AddWithValue("@Articulo", articulo)
                            sentencia.Parameters.AddWithValue("@Lote", strLote)
                            sentencia.Parameters.AddWithValue("@Caducidad", strCaducidad)
                            sentencia.Parameters.AddWithValue("@Ubic1", Me.txtUbicacion.Componente(0).Trim)
                            sentencia.Parameters.AddWithValue("@Ubic2", Me.txtUbicacion.Componente(1).Trim)
                            sentencia.Parameters.AddWithValue("@Ubic3", Me.txtUbicacion.Componente(2).Trim)
                            sentencia.Parameters.AddWithValue("@Ubic4", Me.txtUbicacion.Componente(3).Trim)
                            sentencia.Parameters.AddWithValue("@Ubic5", Me.txtUbicacion.Componente(4).Trim)
                            sentencia.ExecuteNonQuery()

                        Catch ex As SQLiteException
                            MsgBox(ex.Message, MsgBoxStyle.Critical, "LorvaLia.NET")
                        Finally
                            ' The command is disposed whether or not the insert failed. The screen
                            ' is cleared afterwards in both cases, so a failed row has to be
                            ' entered again.
                            sentencia.Dispose()
                        End Try
                    End If
                    'Borramos Pantalla
                    BorrarPantalla()
                    txtArtCodigo.Focus()
                End If
            Case Else
                ' Digits pass; any other key, including "-" and letters, is suppressed.
                If Not IsNumeric(e.KeyChar) Then e.Handled = True
        End Select

    End Sub

    ''' <summary>
    ''' Drops the references to the article, unit-of-measure and barcode objects once the form has
    ''' closed.
    ''' </summary>
    Private Sub frmEntradas_2_Ubic_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        clsArt = Nothing
        clsMed = Nothing
        Me.clsEAN128 = Nothing
    End Sub

    Private Sub frmEntradas_2_Ubic_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' The scanner component is disposed when the form starts closing, before Closed releases
        ' the other objects.
        Laser.Dispose()
    End Sub

    ''' <summary>
    ''' Reads configuration and the inventory warehouse before entry starts: the duplicate-read
    ''' option, the terminal serial, the box, lot and expiry parameters, and the location component
    ''' titles. A missing warehouse closes the form.
    ''' </summary>
    Private Sub frmEntradas_2_Ubic_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim sql As String
        Dim sentencia As SQLiteCommand = Nothing
        Dim registros As SQLiteDataReader = Nothing
        txtArtCodigo.Focus()

        mblnEvitarCodBarrasContinuos = Config.Instance().EvitarCodBarrasContinuos

        Dim dl As New clsVelrara

        strNSerial = dl.DevNSerie

        dl = Nothing

        Dim Ajuste As String
        ' A non-empty parameter decides the boxes field: Val of "0" gives 0 and leaves
        ' blnPermitirCajas False, while any other number enables the field. An empty value leaves
        ' both as they were.
        Ajuste = DevParametros("Cap_HabilitarCajasCompras")
        If Ajuste <> "" Then
            blnPermitirCajas = (Not (Val(Ajuste) = 0))
            If blnPermitirCajas Then
                Me.txtBultos.Enabled = True
            End If
        End If

        ' An empty or non-numeric parameter gives Val = 0, so that check stays off.
        blnLoteObligatorio = (Not (Val(DevParametros("Cap_LoteObligatorio")) = 0))
        blnCaducidadObligatorio = (Not (Val(DevParametros("Cap_CaducidadObligatorio")) = 0))

        Try
            ' Obtenemos el Almacén de la Empresa
            sql = "SELECT Almacenes.* FROM Almacenes " & _
                "INNER JOIN Empresas ON Empresas.Almacen_Inventario=Almacenes.Codigo " & _
                " WHERE Empresas.Codigo = 1"

            ' Company 1's Almacen_Inventario selects the warehouse. Its Codigo feeds every
            ' location query, and its Ubic_Compo_1 to Ubic_Compo_5 columns title the location
            ' components.
            sentencia = New SQLiteCommand(sql, conAlrivanM)
            registros = sentencia.ExecuteReader
            If registros.Read Then
                intAlmacenInv = registros.Item("Codigo")

                ' A warehouse with no first component title hides the location entry entirely.
                If registros.Item("Ubic_Compo_1").ToString.Length = 0 Then
                    txtUbicacion.Visible = False
                Else
                    ' Mostramos las ubicaciones
                    txtUbicacion.Titulo(0, registros.Item("Ubic_Compo_1").ToString)
                    txtUbicacion.Titulo(1, registros.Item("Ubic_Compo_2").ToString)
                    txtUbicacion.Titulo(2, registros.Item("Ubic_Compo_3").ToString)
                    txtUbicacion.Titulo(3, registros.Item("Ubic_Compo_4").ToString)
                    txtUbicacion.Titulo(4, registros.Item("Ubic_Compo_5").ToString)
                    registros.Close()
                    txtUbicacion.Visible = True
                End If

            Else
                ' With no warehouse, the user is told and the form closes.
                intAlmacenInv = 0
                MsgBox("No se ha definido el almacén para la entrada.", MsgBoxStyle.Exclamation, "LorvaLia.NET")
                registros.Close()
                registros.Dispose()
                sentencia.Dispose()
                Me.txtUbicacion = Nothing
                Me.Close()
            End If

            registros.Close()
            registros.Dispose()
            sentencia.Dispose()
        Catch ex As Exception
            ' Any failure during this setup is reported with a generic message, and the form stays
            ' open.
            MessageBox.Show("Ha ocurrido un error al inicializar el formulario", "Escaner Error")
        End Try

    End Sub

    Private Sub cmdSalir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSalir.Click
        ' Asks before closing; No returns focus to the article code.
        If MsgBox("¿Fin de la Entrada?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "LorvaLia.NET") = MsgBoxResult.Yes Then
            Me.Close()
        Else
            Me.txtArtCodigo.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Clears every entry and display field for the next article. Location components are cleared
    ''' only if enabled, so disabled ones keep their value between articles. Boxes are re-enabled
    ''' when the parameter allows, which undoes CompArticulo disabling them.
    ''' </summary>
    Private Sub BorrarPantalla()
        Me.txtArtCodigo.Text = vbNullString
        Me.lblArtNombre.Text = vbNullString
        Me.txtUnidades.Text = vbNullString
        Me.txtAcum.Text = vbNullString
        Me.txtBultos.Text = vbNullString
        Me.txtBultosAcum.Text = vbNullString
        Me.txtLote.Text = vbNullString
        Me.lblStock.Text = vbNullString
        Me.lblMedida.Text = vbNullString
        Me.txtDia.Text = vbNullString
        Me.txtMes.Text = vbNullString
        Me.txtAño.Text = vbNullString
        Me.lblUxC.Text = vbNullString
        If Me.txtUbicacion.txtCompo_0.Enabled Then Me.txtUbicacion.txtCompo_0.Text = ""
        If Me.txtUbicacion.txtCompo_1.Enabled Then Me.txtUbicacion.txtCompo_1.Text = ""
        If Me.txtUbicacion.txtCompo_2.Enabled Then Me.txtUbicacion.txtCompo_2.Text = ""
        If Me.txtUbicacion.txtCompo_3.Enabled Then Me.txtUbicacion.txtCompo_3.Text = ""
        If Me.txtUbicacion.txtCompo_4.Enabled Then Me.txtUbicacion.txtCompo_4.Text = ""

        If blnPermitirCajas Then
            Me.txtBultos.Enabled = True
        End If

    End Sub


    Private Sub txtArtCodigo_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtArtCodigo.KeyDown
        If e.KeyCode = Keys.Escape Then
            ' Escape in the article field goes through the same exit confirmation as the exit
            ' button.
            Me.cmdSalir_Click(sender, e)
        End If

    End Sub

    Private Sub txtArtCodigo_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtArtCodigo.GotFocus
        ' Marks the article field as the scanner target and turns the scanner on. A fresh
        ' clsEAN128 with an empty EANArticulo discards data decoded for the previous article.
        controlActivo = "txtArtCodigo"
        Me.txtArtCodigo.BackColor = Color.Yellow
        Me.Laser.ScannerEnabled = True
        clsEAN128 = New clsEAN128
        Me.clsEAN128.EANArticulo = ""
    End Sub

    Private Sub txtArtCodigo_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtArtCodigo.LostFocus
        Me.txtArtCodigo.BackColor = Color.White
        ' Only the article field and the location entry turn the scanner on, and each turns it off
        ' again when it loses focus.
        Me.Laser.ScannerEnabled = False
    End Sub

    Private Sub txtLote_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtLote.GotFocus
        Me.txtLote.BackColor = Color.Yellow
    End Sub

    Private Sub txtLote_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtLote.LostFocus
        Me.txtLote.BackColor = Color.White
    End Sub

    Private Sub txtBultos_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtBultos.GotFocus
        ' Entering boxes first enforces lot and expiry. If that passes but the last location
        ' lookup failed, focus returns to the location; when validation fails,
        ' Validar_LoteCaducidad has already moved focus.
        If Validar_LoteCaducidad() = True Then
            If bolUbicNoValida Then
                Me.txtUbicacion.txtCompo_0.Focus()
            Else
                Me.txtBultos.BackColor = Color.Yellow
            End If
        End If
    End Sub

    Private Sub txtBultos_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtBultos.LostFocus
        Me.txtBultos.BackColor = Color.White
    End Sub

    Private Sub txtUnidades_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtUnidades.LostFocus
        Me.txtUnidades.BackColor = Color.White
    End Sub

    Private Sub txtUnidades_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtUnidades.GotFocus
        ' Same gate as the boxes field, so units cannot be reached with a missing lot, a bad
        ' expiry or a rejected location.
        If Validar_LoteCaducidad() Then
            If bolUbicNoValida Then
                Me.txtUbicacion.txtCompo_0.Focus()
            Else
                Me.txtUnidades.BackColor = Color.Yellow
            End If
        End If
    End Sub

    Private Sub txtDia_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtDia.GotFocus
        Me.txtDia.BackColor = Color.Yellow
        ' Selecting the content on focus lets a new value overwrite the old one; the month and
        ' year fields do the same.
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

    Private Sub txtDia_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtDia.KeyPress

        Select Case e.KeyChar
            Case Chr(9)
                e.Handled = True
            Case Chr(13)
                e.Handled = True
                ' Enter with an empty or zero day fills in today's day as two digits, then moves
                ' to the month; Tab is swallowed.
                If Val(Me.txtDia.Text) = 0 Then Me.txtDia.Text = Format(Microsoft.VisualBasic.Day(Now), "00")
                Me.txtMes.Focus()
        End Select

    End Sub

    Private Sub txtMes_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtMes.KeyPress

        Select Case e.KeyChar
            Case Chr(9)
                e.Handled = True
            Case Chr(13)
                e.Handled = True
                Dim d As Double
                d = Val(Me.txtMes.Text)
                ' Months 0 to 12 are accepted, with 0 or empty replaced by the current month. The
                ' year is then inferred: if the day and month fall today or later this year the
                ' current year is used, otherwise next year, so a day already past is read as next
                ' year's.
                If d >= 0 And d <= 12 Then
                    If Val(Me.txtMes.Text) = 0 Then Me.txtMes.Text = Format(Month(Now), "00")
                    Dim fecha As DateTime
                    ' If the day and month do not form a valid date, the exception is ignored, the
                    ' year field keeps its value, and focus still moves on.
                    Try
                        fecha = New DateTime(CInt(Year(Now)), CInt(Me.txtMes.Text), CInt(Me.txtDia.Text))
                        If fecha >= DateTime.Today Then
                            Me.txtAño.Text = Format(Year(Now), "0000")
                        Else
                            Me.txtAño.Text = Format(Year(Now) + 1, "0000")
                        End If

                    Catch ex As Exception
                    End Try
                    Me.txtAño.Focus()
                Else
                    ' A month above 12 is cleared and re-entered.
                    If d > 12 Then
                        Me.txtMes.Text = Nothing
                        Me.txtMes.Focus()
                    End If
                End If

        End Select

    End Sub

    Private Sub txtAño_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtAño.KeyPress

        Select Case e.KeyChar
            Case Chr(9)
                e.Handled = True
            Case Chr(13)
                e.Handled = True
                Try
                    ' An expired date is cleared; a date within DiasCadCompras days is refused but
                    ' kept for editing. With 30 days, an expiry 20 days ahead is refused. An
                    ' expiry of today is refused even with 0, since 0 <= 0. Only a date that
                    ' passes both checks moves on to the location.
                    Dim fecha As New DateTime(CInt(Me.txtAño.Text), CInt(Me.txtMes.Text), CInt(Me.txtDia.Text))

                    If fecha < DateTime.Today Then
                        MessageBox.Show("No se debe dar entradas a un artículo caducado.", "¡ATENCION!", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                        Me.txtDia.Text = Nothing
                        Me.txtMes.Text = Nothing
                        Me.txtAño.Text = Nothing
                        Me.txtDia.Focus()
                        Exit Sub
                    Else
                        Dim lngDias As Long
                        lngDias = DateDiff(DateInterval.Day, DateTime.Today, fecha)
                        If lngDias <= clsArt.DiasCadCompras Then
                            MessageBox.Show("No se debe dar entradas a un artículo cercano a caducar.", "¡ATENCION!", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                            Me.txtDia.Focus()
                            Exit Sub
                        End If

                    End If

                    Me.txtUbicacion.txtCompo_0.Focus()

                Catch ex As Exception
                    ' An invalid date clears the three fields and starts again at the day.
                    Me.txtDia.Text = Nothing
                    Me.txtMes.Text = Nothing
                    Me.txtAño.Text = Nothing
                    Me.txtDia.Focus()
                End Try

        End Select

    End Sub

    Private Sub txtCaption_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCaption.GotFocus
        ' Display-only fields hand focus straight back to the article code.
        Me.txtArtCodigo.Focus()
    End Sub

    Private Sub txtMes_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtMes.KeyDown
        If e.KeyCode = Keys.Escape Then
            ' Escape steps back through the date: month to day, and year to month.
            Me.txtDia.Focus()
            Exit Sub
        End If
    End Sub

    Private Sub txtAño_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtAño.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.txtMes.Focus()
            Exit Sub
        End If
    End Sub

    Private Sub txtAcum_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtAcum.GotFocus
        ' Display-only field; focus goes back to the article code.
        Me.txtArtCodigo.Focus()
    End Sub

    ''' <summary>
    ''' Scanner good-read handler. Reading the text can throw, and such a read is ignored. The scan
    ''' goes wherever controlActivo points: the article field or the location components.
    ''' </summary>
    Private Sub Lectura(ByVal sender As velrara.datacapture.ScannerEngine) Handles Laser.GoodReadEvent
        Dim BarcodeText As String = String.Empty

        Try
            BarcodeText = sender.BarcodeDataAsText
        Catch ex As Exception
            Return
        End Try


        If BarcodeText <> Nothing Then
            Select Case controlActivo
                Case "txtArtCodigo"
                    ' A code longer than 14 characters is handed to clsEAN128 for decoding, and
                    ' only a decoded article code replaces the field; otherwise the field keeps
                    ' its previous text. Shorter codes go straight into the field.
                    If Len(BarcodeText) > 14 Then
                        clsEAN128.EAN128 = BarcodeText
                        clsEAN128.devDatosEAN128()
                        If clsEAN128.EANArticulo.Length > 0 Then
                            Me.txtArtCodigo.Text = clsEAN128.EANArticulo
                        End If
                    Else
                        Me.txtArtCodigo.Text = BarcodeText
                    End If
                    ' The lookup runs only when the field has text after the scan.
                    If Me.txtArtCodigo.Text.Length > 0 Then
                        CompArticulo()
                    End If
                Case "txtUbicacion"
                    setUbicBarras(BarcodeText)
            End Select
        End If

    End Sub

    ''' <summary>
    ''' A location label carries its components separated by "."; for example "A.03.2.1.5" fills A,
    ''' 03, 2, 1, 5. An enabled component with no part in the label is left empty.
    ''' Disabled components keep their value.
    ''' </summary>
    Private Sub setUbicBarras(ByVal strData As String)
        Dim partes() As String
        partes = Split(strData, ".")
        If Me.txtUbicacion.txtCompo_0.Enabled Then Me.txtUbicacion.txtCompo_0.Text = partes(0)
        If Me.txtUbicacion.txtCompo_1.Enabled Then Me.txtUbicacion.txtCompo_1.Text = If(UBound(partes) >= 1, partes(1), "")
        If Me.txtUbicacion.txtCompo_2.Enabled Then Me.txtUbicacion.txtCompo_2.Text = If(UBound(partes) >= 2, partes(2), "")
        If Me.txtUbicacion.txtCompo_3.Enabled Then Me.txtUbicacion.txtCompo_3.Text = If(UBound(partes) >= 3, partes(3), "")
        If Me.txtUbicacion.txtCompo_4.Enabled Then Me.txtUbicacion.txtCompo_4.Text = If(UBound(partes) >= 4, partes(4), "")

        ' A valid location moves on to boxes when they are enabled, otherwise to units; an invalid
        ' one returns to the first component.
        If ValidarUbic() Then
            If Me.txtBultos.Enabled Then
                Me.txtBultos.Focus()
            Else
                Me.txtUnidades.Focus()
            End If
        Else
            Me.txtUbicacion.txtCompo_0.Focus()
        End If

    End Sub

    ''' <summary>
    ''' Enables the lot and the expiry controls independently. CompArticulo passes the article's lot
    ''' and expiry flags, or False twice to disable both.
    ''' </summary>
    Private Sub HabilitarLoteCaducidad(ByVal bolHabLote As Boolean, ByVal bolHabCaducidad As Boolean)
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
    ''' Expiry-only layout for an article with a positive DiasCadCompras but neither lot nor expiry
    ''' control.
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

    Private Sub txtBultosAcum_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtBultosAcum.GotFocus
        ' Display-only field; focus goes back to the article code.
        Me.txtArtCodigo.Focus()
    End Sub

    Private Sub txtUbicacion_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtUbicacion.GotFocus
        ' Focus on the location entry makes scans fill the location components.
        controlActivo = "txtUbicacion"
        Me.Laser.ScannerEnabled = True
    End Sub

    Private Sub txtLote_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtLote.KeyPress

        Select Case e.KeyChar

            Case Chr(9)
                e.Handled = True
            Case Chr(13)
                e.Handled = True
                ' Enter with a non-blank lot moves on to the day, or to the location when expiry
                ' is disabled; a blank lot keeps focus.
                If Me.txtLote.Text.Trim <> Nothing Then
                    If Me.txtDia.Enabled Then
                        Me.txtDia.Focus()
                    Else
                        Me.txtUbicacion.txtCompo_0.Focus()
                    End If
                End If
        End Select

    End Sub

    Private Sub txtLote_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtLote.KeyDown
        If e.KeyCode = Keys.Escape Then
            ' Escape in the lot abandons the current article.
            BorrarPantalla()
            Me.txtArtCodigo.Focus()
        End If
    End Sub

    Private Sub txtDia_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtDia.KeyDown
        If e.KeyCode = Keys.Escape Then
            ' Escape from the day returns to the lot, or abandons the article when there is no
            ' lot.
            If Me.txtLote.Enabled Then
                Me.txtLote.Focus()
            Else
                BorrarPantalla()
                Me.txtArtCodigo.Focus()
            End If

        End If
    End Sub

    Private Sub txtUbicacion_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtUbicacion.KeyDown
        If e.KeyCode = Keys.Escape Then
            ' Escape from the location steps back to the day, then to the lot, or abandons the
            ' article when neither is enabled.
            If Me.txtDia.Enabled Then
                Me.txtDia.Focus()
            ElseIf Me.txtLote.Enabled Then
                Me.txtLote.Focus()
            Else
                BorrarPantalla()
                Me.txtArtCodigo.Focus()
            End If

        End If
    End Sub

    Private Sub txtUbicacion_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtUbicacion.LostFocus
        ' Validation runs only when focus leaves the last location component. A weighing article
        ' with preset units skips boxes.
        Me.Laser.ScannerEnabled = False
        If Me.txtUbicacion.UltimoControl Then
            If ValidarUbic() Then
                If clsArt.TipoBalanza > 0 And clsArt.UnidadesBalanza > 0 Then
                    Me.txtUnidades.Focus()
                ElseIf Me.txtBultos.Enabled Then
                    Me.txtBultos.Focus()
                Else
                    Me.txtUnidades.Focus()
                End If
            Else
                Me.txtUbicacion.txtCompo_0.Focus()
            End If

        End If

    End Sub

    Private Sub txtBultos_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtBultos.KeyDown
        If e.KeyCode = Keys.Escape Then
            ' Escape clears boxes and returns to the location.
            Me.txtBultos.Text = vbNullString
            Me.txtUbicacion.txtCompo_0.Focus()
        End If
    End Sub

    Private Sub txtBultos_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtBultos.KeyPress
        Dim blnErrorCodigos As Boolean = False

        Select Case e.KeyChar
            ' Boxes are whole numbers, so "." is suppressed. Tab toggles the sign as in the units
            ' field, and Enter moves to units.
            Case Chr(46)
                e.Handled = True
            Case Chr(8)
            Case Chr(9)
                e.Handled = True
                If Me.txtBultos.Text.Trim.Length > 0 Then
                    If Me.txtBultos.Text.Trim.Substring(0, 1) = "-" Then
                        Me.txtBultos.Text = Me.txtBultos.Text.Substring(1)
                    Else
                        Me.txtBultos.Text = "-" & Me.txtBultos.Text
                    End If
                    Me.txtBultos.SelectionStart = Me.txtBultos.Text.Length
                End If
            Case Chr(13)
                e.Handled = True

                Me.txtUnidades.Focus()

            Case Else
                If Not (IsNumeric(e.KeyChar)) Then e.Handled = True
        End Select


    End Sub

    ''' <summary>
    ''' Checks the five entered components against Almacenes_Ubicaciones_Valores for the inventory
    ''' warehouse and records the outcome in bolUbicNoValida. Components must match exactly, empty
    ''' ones included: "A", "03" and three empties match only a row with empty Compo3 to Compo5.
    ''' With the location entry hidden, no query runs, and the function returns its default False
    ''' without touching bolUbicNoValida.
    ''' </summary>
    Private Function ValidarUbic() As Boolean

        Dim sql As String
        Dim sentencia As SQLiteCommand = Nothing
        Dim registros As SQLiteDataReader = Nothing
        Dim decUnidUbic As Decimal


        decUnidUbic = 0

        ' The joined text always has four dots, so "A", "03" and three empty components give
        ' "A.03...".
        Me.txtUbicacion.Text = Me.txtUbicacion.Componente(0).Trim & "." & Me.txtUbicacion.Componente(1).Trim & "." & Me.txtUbicacion.Componente(2).Trim & "." & Me.txtUbicacion.Componente(3).Trim & "." & Me.txtUbicacion.Componente(4).Trim


        If Me.txtUbicacion.Visible And Me.txtUbicacion.Text <> "" Then


            sql = "SELECT * FROM Almacenes_Ubicaciones_Valores " _
            & " WHERE Cod_Almacen = " & intAlmacenInv _
            & " AND Compo1 = @Compo1 AND Compo2 = @Compo2 AND Compo3 = @Compo3 AND Compo4 = @Compo4 AND Compo5 = @Compo5"

            sentencia = New SQLiteCommand(sql, conAlrivanM)
            sentencia.Parameters.AddWithValue("@Compo1", Me.txtUbicacion.Componente(0).Trim)
            sentencia.Parameters.AddWithValue("@Compo2", Me.txtUbicacion.Componente(1).Trim)
            sentencia.Parameters.AddWithValue("@Compo3", Me.txtUbicacion.Componente(2).Trim)
            sentencia.Parameters.AddWithValue("@Compo4", Me.txtUbicacion.Componente(3).Trim)
            sentencia.Parameters.AddWithValue("@Compo5", Me.txtUbicacion.Componente(4).Trim)
            registros = sentencia.ExecuteReader
            ' Any matching row accepts the location; no match shows an error.
            If registros.Read Then
                ValidarUbic = True
                bolUbicNoValida = False
            Else
                MsgBox("UBICACIÓN NO VÁLIDA", MsgBoxStyle.Critical, "LorvaLia.NET")
                ValidarUbic = False
                bolUbicNoValida = True
            End If
            registros.Close()
            registros.Dispose()
            sentencia.Dispose()
            sentencia = Nothing

        End If
    End Function

    Private Sub txtUnidades_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtUnidades.KeyDown
        If e.KeyCode = Keys.Escape Then
            ' Escape clears units and returns to boxes, or to the location when boxes are
            ' disabled.
            Me.txtUnidades.Text = vbNullString
            If Me.txtBultos.Enabled Then
                Me.txtBultos.Focus()
            Else
                Me.txtUbicacion.txtCompo_0.Focus()
            End If

        End If
    End Sub

    ''' <summary>
    ''' Returns True unless a required lot or expiry fails, and moves focus to the failing field
    ''' before showing the message. A lot is required only when the article controls lots and
    ''' Cap_LoteObligatorio is on; expiry is required likewise with Cap_CaducidadObligatorio. The
    ''' expiry must be a valid date, not past, and more than DiasCadCompras days ahead, as on Enter
    ''' in the year field.
    ''' </summary>
    Private Function Validar_LoteCaducidad() As Boolean

        Dim lngDias As Long

        Validar_LoteCaducidad = True

        If clsArt.ControlLotes And blnLoteObligatorio Then
            If Me.txtLote.Text = "" Then
                Validar_LoteCaducidad = False
                Me.txtLote.Focus()
                MessageBox.Show("El lote es obligatorio.", "¡ATENCION!", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                Exit Function
            End If
        End If


        If clsArt.ControlCaducidad And blnCaducidadObligatorio Then
            If Me.txtDia.Text = "" Or Me.txtMes.Text = "" Or Me.txtAño.Text = "" Then
                Validar_LoteCaducidad = False
                Me.txtDia.Focus()
                MessageBox.Show("La fecha de caducidad es obligatoria.", "¡ATENCION!", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                Exit Function
            Else
                Dim fecha As DateTime
                Try
                    fecha = New DateTime(CInt(Me.txtAño.Text), CInt(Me.txtMes.Text), CInt(Me.txtDia.Text))
                Catch ex As Exception
                    Validar_LoteCaducidad = False
                    Me.txtDia.Text = Nothing
                    Me.txtMes.Text = Nothing
                    Me.txtAño.Text = Nothing
                    Me.txtDia.Focus()
                    MessageBox.Show("La fecha de caducidad no es válida.", "¡ATENCION!", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                    Exit Function
                End Try

                ' Days are counted from today, so with DiasCadCompras 7 an expiry 7 days ahead
                ' fails and one 8 days ahead passes.
                If fecha < DateTime.Today Then
                    Validar_LoteCaducidad = False
                    Me.txtDia.Focus()
                    MessageBox.Show("No se debe dar entradas a un artículo caducado.", "¡ATENCION!", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                    Exit Function
                Else
                    lngDias = DateDiff(DateInterval.Day, DateTime.Today, fecha)
                    If lngDias <= clsArt.DiasCadCompras Then
                        Validar_LoteCaducidad = False
                        Me.txtDia.Focus()
                        MessageBox.Show("No se debe dar entradas a un artículo cercano a caducar.", "¡ATENCION!", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                        Exit Function
                    End If
                End If


            End If
        End If



    End Function

End Class
