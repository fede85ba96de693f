''' <summary>
''' Records stock movements of an article between warehouse locations, either placing goods from a
''' fixed entry location (Ubicar mode, chosen by the form's Tag) or moving them between two
''' locations the user enters. Load reads the inventory warehouse, its location component titles and
''' the parameters first. The user then fills origin, destination, article and quantities by
''' keyboard or scanner. Focus-loss and scan events validate locations through CompUbicacion and the
''' article through CompArticulo, and Enter in the units field inserts one row into
''' Cap_MovUbicaciones. strActiveControl routes scans, the two validity flags gate focus and saving,
''' strUbicar filters every capture query by mode, and the dblModoFocus values decide the field
''' order.
''' </summary>
Public Class frmMovUbicaciones_2
    ''' <summary>
    ''' True in Ubicar mode, where the origin is preset and locked. Load recomputes it from the
    ''' form's Tag and overwrites any value a caller set. Each inserted row stores it as 1 or 0 in
    ''' the Ubicar column.
    ''' </summary>
    Public EsUbicar As Boolean
    ''' <summary>
    ''' The purchase identifiers are written as given into every inserted row. Compra_Codigo &gt; 0
    ''' also chooses the caption in Load, and Compra_Proveedor chooses which supplier reference
    ''' CompArticulo shows.
    ''' </summary>
    Public Compra_Cod_Ejercicio As Short
    Public Compra_Cod_Almacen As Short
    Public Compra_Codigo As Integer
    Public Compra_Proveedor As Integer

    ''' <summary>
    ''' Transfer identifiers, written into every inserted row. Traspaso_Codigo &gt; 0 also makes
    ''' DevUbicacionEntrada use the transfer entry location instead of the initial one.
    ''' </summary>
    Public Traspaso_Cod_Ejercicio As Short
    Public Traspaso_Alm_Origen As Short
    Public Traspaso_Codigo As Integer

    ''' <summary>
    ''' Obtained once in Load and written into the Terminal column of each inserted movement.
    ''' </summary>
    Dim strNSerial As String

    ''' <summary>
    ''' Name of the field currently accepting input ("txtUbiOrigen", "txtUbiDestino" or
    ''' "txtArtCodigo"). It decides where a scanned code goes and which branch CompUbicacion runs.
    ''' </summary>
    Dim strActiveControl As String
    ''' <summary>
    ''' Zero means no usable warehouse: Load closes the form, and Closing then skips disposing the
    ''' scanner.
    ''' </summary>
    Dim intAlmacenInv As Integer  'almacen de inventarios
    ''' <summary>
    ''' Set by CompUbicacion when the last checked origin or destination was rejected. GotFocus
    ''' handlers send focus back while a flag is set, and an invalid destination also blocks the
    ''' insert.
    ''' </summary>
    Dim bolUbiOrNoValida, bolUbiDstNoValida As Boolean
    ''' <summary>
    ''' SQL fragment appended to every Cap_MovUbicaciones query, so lookups only see rows of the
    ''' current mode (Ubicar = 1 or Ubicar = 0).
    ''' </summary>
    Dim strUbicar As String
    Dim clsArt As New clsArticulo
    ''' <summary>
    ''' Number of the highest location component that has a title in the warehouse setup (1 to 5).
    ''' The insert binds that many components from each location and writes empty strings for the
    ''' rest.
    ''' </summary>
    Dim intUltimo_Componente As Integer
    Dim mblnEvitarUnidadesxCaja As Boolean
    ''' <summary>
    ''' Taken from the Cap_HabilitarCajasMovUbicaciones parameter. It lets BorrarPantalla re-enable
    ''' the box field after CompArticulo disabled it for an article with no units per box.
    ''' </summary>
    Dim blnPermitirCajas As Boolean
    Dim clsMed As New clsUMedida

    ''' <summary>
    ''' Reentrancy guard for Lectura: a read that arrives while a previous one is still being
    ''' handled is dropped.
    ''' </summary>
    Private mblnFlag As Boolean

    ''' <summary>
    ''' Per-mode parameters that decide whether CompArticulo pops up the article's known locations
    ''' and replaces its code with the supplier reference.
    ''' </summary>
    Dim bolMostrarUbicaciones As Boolean
    Dim bolMostrarRefProv As Boolean

    ''' <summary>
    ''' Field-order modes read from parameters. Ubicar uses 1 (destination, then article) or 2
    ''' (article first, destination kept). Reubicar uses 0 or 1 (locations before article; 0 also
    ''' clears the origin after each save) or 2 (article first). Any other value matches no Select
    ''' Case, so focus is left where it is.
    ''' </summary>
    Dim dblModoFocusReubicar As Double
    Dim dblModoFocusUbicar As Double

    ''' <summary>
    ''' Loads the article named in txtArtCodigo and fills the name, measure and units-per-box
    ''' labels. It can also list where the article is or was placed, then moves focus according to
    ''' the mode. An unknown code shows a red "does not exist" name, which txtUnidades_GotFocus
    ''' later uses to refuse quantity entry.
    ''' </summary>
    Private Sub CompArticulo()
        Dim sqlCommand As Data.SQLite.SQLiteCommand
        Dim rs As Data.SQLite.SQLiteDataReader
        Dim i, j As Integer
        Dim decBultos, decUnidades As Decimal
        Dim MT() As String
        Dim MU() As String
        Dim strQuery As String
        Dim UR As Boolean
        Dim list As Boolean
        Dim sUbi As String
        Dim strRef As String
        Dim k As Integer

        strQuery = Nothing
        decUnidades = 0
        decBultos = 0
        list = False

        Try
            ' Cargar returning False means an unknown code. An exception is shown in a message box
            ' and leaves list False, so the location listing below then only reads captured moves.
            If clsArt.Cargar(txtArtCodigo.Text.Trim) Then
                list = True
                txtAcum.Text = Nothing
                txtBultosAcum.Text = Nothing

                ' The measure shows three decimals, followed by the unit name when the article has
                ' a unit whose record loads. For example, 1.5 shows as 1.500 plus the name, with
                ' the culture's decimal mark.
                lblMedida.Text = Format(clsArt.Medida, "###0.000")
                If (clsArt.UMedida > 0) Then
                    If (clsMed.Cargar(clsArt.UMedida) = True) Then
                        lblMedida.Text = lblMedida.Text & Space(1) & clsMed.Nombre
                    End If
                End If
                ' For articles with TipoBalanza set, the typed code is replaced by the loaded
                ' article's Codigo. The location queries and the insert bind txtArtCodigo.Text, so
                ' they use whatever this block and the supplier-reference block leave in the box.
                If (clsArt.TipoBalanza > 0) Then
                    txtArtCodigo.Text = clsArt.Codigo.ToString
                End If
                lblUxC.Text = Format(clsArt.UxCaja, "")
                ' With no units per box, boxes cannot be entered. The field stays disabled until
                ' BorrarPantalla re-enables it, and it does so only when boxes are allowed.
                If (clsArt.UxCaja = 0) Then
                    txtBultos.Enabled = False
                End If

                lblArtNombre.Text = clsArt.Nombre
                lblArtNombre.ForeColor = Color.Navy
                ' When enabled, a non-empty supplier reference for Compra_Proveedor replaces the
                ' code, prefixed with a dot.
                If bolMostrarRefProv Then
                    strRef = clsArt.CargarRef(Me.Compra_Proveedor)
                    If (strRef <> String.Empty) Then
                        txtArtCodigo.Text = "." & strRef
                    End If
                End If

                SonidoLecturaOK()
            Else
                lblArtNombre.Text = "EL ARTÍCULO NO EXISTE"
                lblArtNombre.ForeColor = Color.Red
                list = False
                SonidoLecturaError()
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "LorvaLia.NET")
        End Try
        ' Runs even after a failed lookup, so a box count from the previous article never carries
        ' over.
        txtBultos.Text = Nothing

        ' Balance-type articles with a preset unit count get that count prefilled. The focus logic
        ' below then goes straight to units.
        If (clsArt.TipoBalanza > 0) And (clsArt.UnidadesBalanza > 0) Then
            txtUnidades.Text = clsArt.UnidadesBalanza.ToString
        End If

        ' Builds one text line per row, joining components with "-" and skipping empty ones after
        ' the first, e.g. A, 03, empty, 2, empty gives "A-03-2". It reads the master locations of
        ' the inventory warehouse first (only for a found article), then the destinations already
        ' captured in this mode.
        If bolMostrarUbicaciones Then

            sUbi = ""
            If list Then
                strQuery = "SELECT Ubic1, Ubic2, Ubic3, Ubic4, Ubic5 FROM Almacen_Articulos_Ubic WHERE Cod_Almacen =" & intAlmacenInv & " AND Cod_Articulo =" & clsArt.Codigo
                sqlCommand = New Data.SQLite.SQLiteCommand(strQuery, conAlrivanM)
                rs = sqlCommand.ExecuteReader()
                While rs.Read()
                    sUbi = sUbi & CType(rs("Ubic1"), Object).ToString()
                    If CType(rs("Ubic2"), Object).ToString() <> "" Then sUbi = sUbi & "-" & CType(rs("Ubic2"), Object).ToString()
                    If CType(rs("Ubic3"), Object).ToString() <> "" Then sUbi = sUbi & "-" & CType(rs("Ubic3"), Object).ToString()
                    If CType(rs("Ubic4"), Object).ToString() <> "" Then sUbi = sUbi & "-" & CType(rs("Ubic4"), Object).ToString()
                    If CType(rs("Ubic5"), Object).ToString() <> "" Then sUbi = sUbi & "-" & CType(rs("Ubic5"), Object).ToString()
                    sUbi = sUbi & vbCrLf
                End While
                rs.Close()
                rs.Dispose()
                sqlCommand.Dispose()
            End If

            strQuery = "SELECT DstUbic1, DstUbic2, DstUbic3, DstUbic4, DstUbic5 FROM Cap_MovUbicaciones " & _
                        "WHERE Cod_Articulo = @Articulo" & _
                        " AND Cod_Almacen = " & intAlmacenInv & _
                        strUbicar
            sqlCommand = New Data.SQLite.SQLiteCommand(strQuery, conAlrivan)
            sqlCommand.Parameters.AddWithValue("@Articulo", txtArtCodigo.Text.Trim)
            rs = sqlCommand.ExecuteReader()
            While rs.Read()
                sUbi = sUbi & CType(rs("DstUbic1"), Object).ToString()
                If CType(rs("DstUbic2"), Object).ToString() <> "" Then sUbi = sUbi & "-" & CType(rs("DstUbic2"), Object).ToString()
                If CType(rs("DstUbic3"), Object).ToString() <> "" Then sUbi = sUbi & "-" & CType(rs("DstUbic3"), Object).ToString()
                If CType(rs("DstUbic4"), Object).ToString() <> "" Then sUbi = sUbi & "-" & CType(rs("DstUbic4"), Object).ToString()
                If CType(rs("DstUbic5"), Object).ToString() <> "" Then sUbi = sUbi & "-" & CType(rs("DstUbic5"), Object).ToString()
                sUbi = sUbi & vbCrLf
            End While
            rs.Close()
            rs.Dispose()
            sqlCommand.Dispose()

            ' Splitting on vbCrLf leaves a final empty entry from the last line break. MU keeps an
            ' unmodified copy for the duplicate pass.
            MT = Split(sUbi, vbCrLf)
            ReDim Preserve MU(0)
            For i = LBound(MT) To UBound(MT)
                ReDim Preserve MU(i)
                MU(i) = MT(i)
            Next
            ' k always equals j, so each entry is compared with the original value at every other
            ' position; later copies are blanked and the first occurrence stays. For example,
            ' {"A","B","A",""} becomes {"A","B","",""}. An entry blanked earlier only matches
            ' positions that were empty from the start.
            For i = 0 To UBound(MT)
                k = 0
                For j = 0 To UBound(MT)
                    If (MT(i) = MU(k)) And (i <> j) Then MT(j) = ""
                    k = k + 1
                Next
            Next
            ' The message is shown only if at least one non-empty location remains after removing
            ' duplicates.
            UR = False
            For i = 0 To UBound(MT)
                If (MT(i) <> "") Then
                    UR = True
                    Exit For
                End If
            Next
            If (UR = True) Then
                sUbi = "Ubicaciones del Artículo: " & vbCrLf
                For i = 0 To UBound(MT)
                    If (MT(i) <> "") Then sUbi = sUbi & MT(i) & vbCrLf
                Next
                MsgBox(sUbi, MsgBoxStyle.Information, "LorvaLia.NET")
            End If
        End If

        ' After a lookup, focus goes to units or boxes when the locations come first (Ubicar 1,
        ' Reubicar 0 or 1). It goes to the destination when the article comes first (mode 2).
        If Me.EsUbicar Then
            Select Case dblModoFocusUbicar
                Case 1
                    ' Balance articles with a prefilled count go straight to units. Otherwise
                    ' units are cleared, and boxes get focus when enabled, falling back to units.
                    If (clsArt.TipoBalanza > 0) And (clsArt.UnidadesBalanza > 0) Then
                        txtUnidades.Focus()
                    Else
                        txtUnidades.Text = Nothing
                        If txtBultos.Enabled = True Then
                            txtBultos.Focus()
                        Else
                            txtUnidades.Focus()
                        End If
                    End If
                Case 2
                    txtUbiDestino.txtCompo_0.Focus()
            End Select
        Else
            Select Case dblModoFocusReubicar
                Case 0, 1
                    If (clsArt.TipoBalanza > 0) And (clsArt.UnidadesBalanza > 0) Then
                        txtUnidades.Focus()
                    Else
                        txtUnidades.Text = Nothing
                        If txtBultos.Enabled = True Then
                            txtBultos.Focus()
                        Else
                            txtUnidades.Focus()
                        End If
                    End If
                Case 2
                    txtUbiDestino.txtCompo_0.Focus()
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Checks that a dot-joined location "C1.C2.C3.C4.C5" exists for the inventory warehouse, then
    ''' applies the result to whichever location field strActiveControl names. The text must match
    ''' the stored concatenation exactly, including empty components, e.g. "A.03..." for A, 03 and
    ''' three empty parts.
    ''' </summary>
    Private Sub CompUbicacion(ByVal strUbicacion As String)
        Dim sqlCommand, sqlComm As Data.SQLite.SQLiteCommand
        Dim rs, rt As Data.SQLite.SQLiteDataReader
        Dim decBultos, decUnidades As Decimal
        Dim exists As Boolean
        Dim strQuery As String = Nothing
        decUnidades = 0
        decBultos = 0

        Dim existe As Boolean

        exists = False

        ' Without the master connection open, nothing is checked and neither validity flag
        ' changes.
        If conAlrivanM.State <> ConnectionState.Open Then Exit Sub

        strQuery = "SELECT * FROM Almacenes_Ubicaciones_Valores WHERE Cod_Almacen = " & intAlmacenInv & " AND Compo1 || '.' || Compo2 || '.' || Compo3 || '.' || Compo4 || '.' || compo5 = @Ubicacion"
        sqlCommand = New Data.SQLite.SQLiteCommand(strQuery, conAlrivanM)
        sqlCommand.Parameters.AddWithValue("@Ubicacion", strUbicacion.Trim)
        rs = sqlCommand.ExecuteReader()

        ' Only whether a matching row exists is used; its columns are never read.
        existe = rs.Read()

        Select Case strActiveControl
            ' A valid origin clears the flag and moves on to the destination, or to the article in
            ' Reubicar mode 2. An invalid origin is selected for retyping, and the flag makes
            ' txtUbiDestino_GotFocus send focus back here.
            Case "txtUbiOrigen"
                txtUbiOrigen.Text = strUbicacion
                If existe Then
                    lblErrorOrigen.Visible = False
                    bolUbiOrNoValida = False
                    Select Case dblModoFocusReubicar
                        Case 0, 1
                            txtUbiDestino.txtCompo_0.Focus()
                        Case 2
                            txtArtCodigo.Focus()
                    End Select
                    SonidoLecturaOK()
                Else
                    lblErrorOrigen.Visible = True
                    txtUbiOrigen.txtCompo_0.SelectAll()
                    bolUbiOrNoValida = True
                    SonidoLecturaError()
                End If

            Case "txtUbiDestino"
                txtUbiDestino.Text = strUbicacion
                lblDestinoE.Visible = False
                lblErrorDestino.Visible = False
                ' The equality test compares the Text of both controls before the existence check,
                ' so the origin location is rejected as a destination even though it exists.
                If txtUbiDestino.Text = txtUbiOrigen.Text Then
                    lblErrorDestino.Visible = True
                    lblErrorDestino.ForeColor = Color.Red
                    lblErrorDestino.Text = "Origen y destino coinciden"
                    bolUbiDstNoValida = True
                    SonidoLecturaError()
                Else
                    If existe Then
                        lblErrorDestino.Visible = False
                        bolUbiDstNoValida = False
                        ' Looks for any captured row of this article, warehouse and mode that has
                        ' a different destination. The first one found is shown in black as a
                        ' notice rather than an error, and exists turns the final sound into a
                        ' notification.
                        strQuery = "SELECT * FROM Cap_MovUbicaciones WHERE Cod_Articulo = @Articulo AND DstUbic1 || '.' || DstUbic2 || '.' || DstUbic3 || '.' || DstUbic4 || '.' ||  DstUbic5  <> @Ubicacion AND Cod_Almacen = " & intAlmacenInv & strUbicar
                        sqlComm = New Data.SQLite.SQLiteCommand(strQuery, conAlrivan)
                        sqlComm.Parameters.AddWithValue("@Articulo", txtArtCodigo.Text.Trim)
                        sqlComm.Parameters.AddWithValue("@Ubicacion", txtUbiDestino.Text.Trim)
                        rt = sqlComm.ExecuteReader()
                        If rt.Read() Then
                            lblErrorDestino.ForeColor = Color.Black
                            lblErrorDestino.Text = "El artículo ya está en " & CType(rt("DstUbic1"), Object).ToString() & "." & CType(rt("DstUbic2"), Object).ToString() & "." & _
                                                    CType(rt("DstUbic3"), Object).ToString() & "." & CType(rt("DstUbic4"), Object).ToString() & "." & CType(rt("DstUbic5"), Object).ToString()
                            lblErrorDestino.Visible = True
                            exists = True
                        Else
                            lblErrorDestino.Visible = False
                        End If
                        rt.Close()
                        'si en la ubicacion existen ya bultos del articulo imprimimos los datos
                        strQuery = "SELECT Bultos, Unidades FROM Cap_MovUbicaciones WHERE Cod_Articulo = @Articulo AND DstUbic1 || '.' || DstUbic2 || '.' || DstUbic3 || '.' || DstUbic4 || '.' ||  DstUbic5  = @Ubicacion AND Cod_Almacen = " & intAlmacenInv & strUbicar
                        sqlComm = New Data.SQLite.SQLiteCommand(strQuery, conAlrivan)
                        sqlComm.Parameters.AddWithValue("@Articulo", txtArtCodigo.Text.Trim)
                        sqlComm.Parameters.AddWithValue("@Ubicacion", txtUbiDestino.Text.Trim)
                        rt = sqlComm.ExecuteReader()
                        While rt.Read()
                            decBultos += CDec(rt("Bultos"))
                            decUnidades += CDec(rt("Unidades"))
                        End While
                        rt.Close()
                        rt.Dispose()
                        sqlComm.Dispose()

                        txtAcum.Text = decUnidades.ToString
                        txtBultosAcum.Text = decBultos.ToString

                        ' For a valid destination, focus goes to the article when it comes after
                        ' the locations, or to units/boxes when the article was entered first
                        ' (mode 2).
                        If Me.EsUbicar Then
                            Select Case Me.dblModoFocusUbicar
                                Case 1
                                    txtArtCodigo.Focus()
                                Case 2
                                    If (clsArt.TipoBalanza > 0) And (clsArt.UnidadesBalanza > 0) Then
                                        txtUnidades.Focus()
                                    Else
                                        txtUnidades.Text = Nothing
                                        If txtBultos.Enabled = True Then
                                            txtBultos.Focus()
                                        Else
                                            txtUnidades.Focus()
                                        End If
                                    End If
                            End Select
                        Else
                            Select Case Me.dblModoFocusReubicar
                                Case 0, 1
                                    txtArtCodigo.Focus()
                                Case 2
                                    If (clsArt.TipoBalanza > 0) And (clsArt.UnidadesBalanza > 0) Then
                                        txtUnidades.Focus()
                                    Else
                                        txtUnidades.Text = Nothing
                                        If txtBultos.Enabled = True Then
                                            txtBultos.Focus()
                                        Else
                                            txtUnidades.Focus()
                                        End If
                                    End If
                            End Select
                        End If

                        If exists Then
                            SonidoNotifica()
                        Else
                            SonidoLecturaOK()
                        End If
                    Else
                        ' Unknown destination: the flag stays set, so the insert is refused. In
                        ' Ubicar mode 1 and Reubicar modes 0 and 1, txtArtCodigo_GotFocus also
                        ' returns focus here.
                        lblDestinoE.Visible = True
                        lblDestinoE.ForeColor = Color.Red
                        txtUbiDestino.txtCompo_0.SelectAll()
                        bolUbiDstNoValida = True
                        SonidoLecturaError()
                    End If
                End If

        End Select
        ' rs stays open across the nested queries on the other connection and is closed only here,
        ' after both branches.
        rs.Close()
        rs.Dispose()
        sqlCommand.Dispose()

    End Sub

    ''' <summary>
    ''' The scanner is disposed only when intAlmacenInv &gt; 0; the database is closed in both
    ''' cases.
    ''' </summary>
    Private Sub frmMovUbicaciones_2_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        Try
            If intAlmacenInv > 0 Then
                Laser.Dispose()
            End If
            clsMed = Nothing
            CloseDatabase()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "LorvaLia.NET")
        End Try
    End Sub

    ''' <summary>
    ''' The database is opened before any query. intAlmacenInv, the component titles and
    ''' intUltimo_Componente must be set here before any location is validated or any movement
    ''' saved.
    ''' </summary>
    Private Sub frmMovUbicaciones_2_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim Dim2005 As clsVelrara = New clsVelrara()

        Dim sqlCommand1 As Data.SQLite.SQLiteCommand
        Dim rsEmp As Data.SQLite.SQLiteDataReader
        Dim strSQL As String

        sqlCommand1 = Nothing
        rsEmp = Nothing
        OpenDatabase()

        strNSerial = Dim2005.DevNSerie()
        Dim2005 = Nothing

        Me.BringToFront()

        bolUbiDstNoValida = False
        bolUbiOrNoValida = False

        ' The mode comes from the Tag the caller gives the form, so Tag must be set before the
        ' form loads.
        Me.EsUbicar = Me.Tag.ToString.Equals(clsLorvaLia.TipoOpcion.MovUbicar.ToString)

        ' Val returns 0 for a missing or non-numeric parameter. In Ubicar mode 0 matches no focus
        ' case; in Reubicar mode it behaves like 1.
        dblModoFocusUbicar = Val(DevParametros("Cap_ModoFocusUbicar"))
        dblModoFocusReubicar = Val(DevParametros("Cap_ModoFocusReubicar"))

        Dim strHabCajas As String = DevParametros("Cap_HabilitarCajasMovUbicaciones")
        ' Boxes are enabled only when the parameter is present and non-zero. An empty parameter
        ' leaves txtBultos in its designer state.
        If Not strHabCajas = "" Then
            blnPermitirCajas = Not Val(strHabCajas) = 0
            If blnPermitirCajas Then
                Me.txtBultos.Enabled = True
            End If
        End If

        ' Takes the first warehouse linked as the inventory warehouse of an Empresas row. Its
        ' ControlUbicacion flag decides whether locations can be used at all.
        strSQL = "SELECT Almacenes.* FROM Almacenes INNER JOIN Empresas ON Empresas.Almacen_Inventario=Almacenes.Codigo "


        sqlCommand1 = New Data.SQLite.SQLiteCommand(strSQL, conAlrivanM)
        rsEmp = sqlCommand1.ExecuteReader()

        If rsEmp.Read() Then
            If Not CBool(rsEmp("ControlUbicacion")) Then
                intAlmacenInv = 0
                MsgBox("El almacén actual no tiene control de ubicación.", MsgBoxStyle.Exclamation, "LorvaLia.NET")
            Else
                intAlmacenInv = CInt(rsEmp("Codigo"))

                ' Both location controls get the same five component titles from the warehouse
                ' setup.
                txtUbiOrigen.Titulo(0, CType(rsEmp("Ubic_Compo_1"), Object).ToString())
                txtUbiOrigen.Titulo(1, CType(rsEmp("Ubic_Compo_2"), Object).ToString())
                txtUbiOrigen.Titulo(2, CType(rsEmp("Ubic_Compo_3"), Object).ToString())
                txtUbiOrigen.Titulo(3, CType(rsEmp("Ubic_Compo_4"), Object).ToString())
                txtUbiOrigen.Titulo(4, CType(rsEmp("Ubic_Compo_5"), Object).ToString())

                txtUbiDestino.Titulo(0, CType(rsEmp("Ubic_Compo_1"), Object).ToString())
                txtUbiDestino.Titulo(1, CType(rsEmp("Ubic_Compo_2"), Object).ToString())
                txtUbiDestino.Titulo(2, CType(rsEmp("Ubic_Compo_3"), Object).ToString())
                txtUbiDestino.Titulo(3, CType(rsEmp("Ubic_Compo_4"), Object).ToString())
                txtUbiDestino.Titulo(4, CType(rsEmp("Ubic_Compo_5"), Object).ToString())
            End If
        Else
            intAlmacenInv = 0
            MsgBox("No se ha definido el almacén actual.", MsgBoxStyle.Exclamation, "LorvaLia.NET")
        End If

        ' With no usable warehouse, the reader is released and the form closes before any mode
        ' setup.
        If (intAlmacenInv = 0) Then
            rsEmp.Close()
            rsEmp.Dispose()
            sqlCommand1.Dispose()
            Me.Close()
            Exit Sub
        End If

        Dim blnSeguir As Boolean = True

        '* Obtener el último componente del código de ubicación.
        intUltimo_Componente = -1
        ' Checks from component 5 downwards, e.g. titles set only for components 1 to 3 give 3.
        If CType(rsEmp("Ubic_Compo_5"), Object).ToString <> String.Empty Then
            intUltimo_Componente = 5
        ElseIf CType(rsEmp("Ubic_Compo_4"), Object).ToString <> String.Empty Then
            intUltimo_Componente = 4
        ElseIf CType(rsEmp("Ubic_Compo_3"), Object).ToString <> String.Empty Then
            intUltimo_Componente = 3
        ElseIf CType(rsEmp("Ubic_Compo_2"), Object).ToString <> String.Empty Then
            intUltimo_Componente = 2
        ElseIf CType(rsEmp("Ubic_Compo_1"), Object).ToString <> String.Empty Then
            intUltimo_Componente = 1
        Else
            blnSeguir = False
        End If

        rsEmp.Close()
        rsEmp.Dispose()
        sqlCommand1.Dispose()

        ' Ubicar: the origin is filled from the warehouse's entry location and locked, so only the
        ' destination and the article are entered.
        If Me.EsUbicar = True Then

            bolMostrarUbicaciones = Not Val(DevParametros("Cap_UbicarMostrarUbicArt")) = 0
            bolMostrarRefProv = Not Val(DevParametros("Cap_UbicarMostrarRefProv")) = 0

            strUbicar = " AND Ubicar = 1"
            DevUbicacionEntrada()
            txtUbiOrigen.Enabled = False
            txtUbiDestino.Enabled = True

            ' The caption depends on which source document was passed, checking the purchase
            ' before the transfer.
            If Compra_Codigo > 0 Then
                txtCaption.Text = "LorvaLia.NET - Ubicar Compras"
            ElseIf Traspaso_Codigo > 0 Then
                txtCaption.Text = "LorvaLia.NET - Ubicar Traspasos"
            Else
                txtCaption.Text = "LorvaLia.NET - Ubicar Artículos"
            End If

            Select Case dblModoFocusUbicar
                Case 1
                    txtUbiDestino.txtCompo_0.Focus()
                Case 2
                    txtArtCodigo.Focus()
            End Select


        Else

            ' Reubicar: both locations are typed or scanned, starting at the origin, and queries
            ' only see rows with Ubicar = 0.
            bolMostrarUbicaciones = Not Val(DevParametros("Cap_ReubicarMostrarUbicArt")) = 0
            bolMostrarRefProv = Not Val(DevParametros("Cap_ReubicarMostrarRefProv")) = 0

            strUbicar = " AND Ubicar = 0"
            txtCaption.Text = "LorvaLia.NET - Reubicar Artículos"
            txtUbiOrigen.txtCompo_0.Focus()

        End If
    End Sub

    ''' <summary>
    ''' Fills the locked origin with the warehouse's entry location, or with its transfer entry
    ''' location when a transfer code is set. Aliasing the transfer columns to the Ubic_Ini names
    ''' lets one read block serve both queries.
    ''' </summary>
    Private Sub DevUbicacionEntrada()
        Dim strSQL As String
        Dim sqlComm As Data.SQLite.SQLiteCommand
        Dim dArt As Data.SQLite.SQLiteDataReader

        strSQL = Nothing

        If Me.Traspaso_Codigo > 0 Then
            strSQL = "SELECT Ubic_Tras_Ubic1 AS Ubic_Ini_Ubic1, Ubic_Tras_Ubic2 AS Ubic_Ini_Ubic2, Ubic_Tras_Ubic3 AS Ubic_Ini_Ubic3, Ubic_Tras_Ubic4 AS Ubic_Ini_Ubic4, Ubic_Tras_Ubic5 AS Ubic_Ini_Ubic5 FROM Almacenes WHERE Codigo =" & intAlmacenInv
        Else
            strSQL = "SELECT Ubic_Ini_Ubic1, Ubic_Ini_Ubic2, Ubic_Ini_Ubic3, Ubic_Ini_Ubic4, Ubic_Ini_Ubic5 FROM Almacenes WHERE Codigo =" & intAlmacenInv
        End If

        sqlComm = New Data.SQLite.SQLiteCommand(strSQL, conAlrivanM)
        dArt = sqlComm.ExecuteReader()

        If dArt.Read() Then
            txtUbiOrigen.txtCompo_0.Text = CType(dArt("Ubic_Ini_Ubic1"), Object).ToString()
            txtUbiOrigen.txtCompo_1.Text = CType(dArt("Ubic_Ini_Ubic2"), Object).ToString()
            txtUbiOrigen.txtCompo_2.Text = CType(dArt("Ubic_Ini_Ubic3"), Object).ToString()
            txtUbiOrigen.txtCompo_3.Text = CType(dArt("Ubic_Ini_Ubic4"), Object).ToString()
            txtUbiOrigen.txtCompo_4.Text = CType(dArt("Ubic_Ini_Ubic5"), Object).ToString()
        End If
        ' Built even when no row was read, from whatever the components already hold. It uses the
        ' same dot format as the destination, so the origin/destination equality test in
        ' CompUbicacion works.
        txtUbiOrigen.Text = txtUbiOrigen.txtCompo_0.Text & "." & txtUbiOrigen.txtCompo_1.Text & "." & txtUbiOrigen.txtCompo_2.Text & "." & txtUbiOrigen.txtCompo_3.Text & "." & txtUbiOrigen.txtCompo_4.Text

        dArt.Close()
        dArt.Dispose()
        sqlComm.Dispose()

    End Sub

    ''' <summary>
    ''' Makes the origin the scan target, preselects the first component for overwriting and turns
    ''' the scanner on.
    ''' </summary>
    Private Sub txtUbiOrigen_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtUbiOrigen.GotFocus

        strActiveControl = "txtUbiOrigen"
        If Me.txtUbiOrigen.Text <> String.Empty Then Me.txtUbiOrigen.txtCompo_0.SelectAll()
        Laser.ScannerEnabled = True
    End Sub

    Private Sub txtUbiOrigen_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtUbiOrigen.KeyDown
        If e.KeyCode = Keys.Escape Then
            cmdSalir_Click(sender, e)
        End If
    End Sub

    ''' <summary>
    ''' Validation on leaving runs only when the control reports UltimoControl as True. Scanned
    ''' codes are validated in Lectura instead.
    ''' </summary>
    Private Sub txtUbiOrigen_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtUbiOrigen.LostFocus
        Laser.ScannerEnabled = False
        If txtUbiOrigen.UltimoControl = True Then
            CompUbicacion(txtUbiOrigen.txtCompo_0.Text & "." & txtUbiOrigen.txtCompo_1.Text & "." & txtUbiOrigen.txtCompo_2.Text & "." & txtUbiOrigen.txtCompo_3.Text & "." & txtUbiOrigen.txtCompo_4.Text)
        End If
    End Sub

    ''' <summary>
    ''' The destination becomes the scan target only after a non-empty, valid origin; otherwise
    ''' focus is pushed back to the origin. The scanner is turned on either way.
    ''' </summary>
    Private Sub txtUbiDestino_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtUbiDestino.GotFocus
        If Me.txtUbiOrigen.Text = String.Empty Then
            txtUbiOrigen.txtCompo_0.Focus()
        ElseIf bolUbiOrNoValida Then
            txtUbiOrigen.txtCompo_0.Focus()
        Else
            strActiveControl = "txtUbiDestino"
            If Me.txtUbiDestino.Text <> String.Empty Then
                txtUbiDestino.txtCompo_0.SelectAll()
            End If
        End If
        Laser.ScannerEnabled = True
    End Sub

    ''' <summary>
    ''' Escape leaves the form when the origin is locked (Ubicar); otherwise it steps back to the
    ''' origin.
    ''' </summary>
    Private Sub txtUbiDestino_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtUbiDestino.KeyDown
        If e.KeyCode = Keys.Escape Then
            If txtUbiOrigen.Enabled = False Then
                cmdSalir_Click(sender, e)
            Else
                txtUbiOrigen.txtCompo_0.Focus()
            End If
        End If
    End Sub

    Private Sub txtUbiDestino_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtUbiDestino.LostFocus
        Laser.ScannerEnabled = False
        If txtUbiDestino.UltimoControl = True Then
            CompUbicacion(txtUbiDestino.txtCompo_0.Text & "." & txtUbiDestino.txtCompo_1.Text & "." & txtUbiDestino.txtCompo_2.Text & "." & txtUbiDestino.txtCompo_3.Text & "." & txtUbiDestino.txtCompo_4.Text)
        End If
    End Sub

    ''' <summary>
    ''' Scanner read handler. It takes the barcode text and feeds it to the field named by
    ''' strActiveControl, using the same checks as keyboard entry. Exceptions in that work give an
    ''' error sound and a message instead of propagating, and the guard is released on every path.
    ''' </summary>
    Private Sub Lectura(ByVal sender As velrara.datacapture.ScannerEngine) Handles Laser.GoodReadEvent
        Dim msg As String = String.Empty

        If mblnFlag Then Exit Sub

        mblnFlag = True

        Try
            msg = sender.BarcodeDataAsText
        Catch ex As Exception
            mblnFlag = False
            Exit Sub
        End Try

        Try

            ' Comparing a String with Nothing treats Nothing as empty, so an empty read is
            ' ignored.
            If msg <> Nothing Then
                Select Case strActiveControl
                    Case "txtUbiOrigen"
                        ' The setter splits the code on dots into the components before
                        ' validation. A code with fewer than five parts throws for any enabled
                        ' component beyond them, which lands in the Catch below.
                        setUbicOrigen(msg)
                        CompUbicacion(msg)

                    Case "txtUbiDestino"
                        setUbicDestino(msg)
                        CompUbicacion(msg)

                    Case "txtArtCodigo"
                        txtArtCodigo.Text = msg
                        CompArticulo()

                End Select
            End If
        Catch ex As Exception
            SonidoLecturaError()
            MsgBox(ex.Message, MsgBoxStyle.Critical, "LorvaLia.NET")
        End Try

        mblnFlag = False

    End Sub

    ''' <summary>
    ''' Escape returns to the article code.
    ''' </summary>
    Private Sub txtUnidades_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtUnidades.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.txtArtCodigo.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Tab flips the sign of the units; Enter saves the movement and resets the screen for the next
    ''' entry.
    ''' </summary>
    Private Sub txtUnidades_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtUnidades.KeyPress
        Dim strMovim As String = String.Empty
        Dim sqlComm As Data.SQLite.SQLiteCommand = Nothing
        Dim decCantidad As Decimal

        Dim i As Integer
        Dim UbicOr As String
        Dim UbicOrigen() As String
        Dim UbicDst As String
        Dim UbicDestino() As String

        Dim intUbicar As Integer

        If Me.EsUbicar Then
            intUbicar = 1
        Else
            intUbicar = 0
        End If

        Select Case e.KeyChar
            Case Chr(9)
                e.Handled = True
                ' For example, "5" becomes "-5" and "-5" becomes "5"; the caret is then moved to
                ' the end.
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

                ' The Text of both location controls is split back into components to feed the
                ' insert parameters.
                UbicOrigen = Split(txtUbiOrigen.Text.Trim, ".")
                UbicDestino = Split(txtUbiDestino.Text.Trim, ".")

                UbicOr = String.Empty
                UbicDst = String.Empty
                ' Builds placeholders for the used components and empty strings for the rest. With
                ' intUltimo_Componente = 3: UbicOr = "@Or0, @Or1, @Or2, '', '', " and UbicDst =
                ' "@Dst0, @Dst1, @Dst2, '', '', ".
                For i = 0 To intUltimo_Componente - 1
                    UbicOr = UbicOr & "@Or" & i & ", "
                    UbicDst = UbicDst & "@Dst" & i & ", "
                Next
                For i = intUltimo_Componente To 4
                    UbicOr = UbicOr & "'', "
                    UbicDst = UbicDst & "'', "
                Next

                ' Only the destination list loses its trailing ", ". The origin's trailing comma
                ' separates it from the destination list, and the SQL continues with ",
                ' @Articulo".
                If UbicDestino.Length > 0 Then UbicDst = UbicDst.Substring(0, Len(UbicDst) - 2)

                'Si no se ha indicado Bultos, o el Detalle no lo permite, se indica 0.
                If txtBultos.Text.Trim = "" Then txtBultos.Text = "0"
                ' Empty fields are set to 0 so that an empty entry still computes. If any field is
                ' not numeric, decCantidad stays 0 and nothing is saved.
                If Me.lblUxC.Text.Trim = "" Then Me.lblUxC.Text = "0"
                If txtUnidades.Text.Trim = "" Then txtUnidades.Text = "0"
                If IsNumeric(txtBultos.Text) And IsNumeric(lblUxC.Text) And IsNumeric(txtUnidades.Text) Then
                    ' Total units = boxes × units per box + loose units, e.g. 2 boxes of 12 plus 5
                    ' gives 29. This total goes into Unidades, and the raw box text goes into
                    ' Bultos.
                    decCantidad = CDec(txtBultos.Text) * CDec(lblUxC.Text) + CDec(Val(txtUnidades.Text))
                End If

                ' Only a positive total with an accepted destination is saved. A zero or negative
                ' total, e.g. -3 after Tab, just clears the screen.
                If decCantidad > 0 And Not bolUbiDstNoValida Then
                    If IsNumeric(txtUnidades.Text) And txtArtCodigo.Text <> Nothing And txtUbiOrigen.Text <> Nothing And txtUbiDestino.Text <> Nothing Then

                        Try
                            ' Replace turns a culture comma into the dot SQL expects, e.g. 2,5
                            ' becomes 2.5. The article code is bound as a parameter, and
                            ' Codigo_Interno comes from the loaded article.
                            strMovim = "INSERT INTO Cap_MovUbicaciones " & _
                            "(Terminal, Cod_Almacen, OrUbic1, OrUbic2, OrUbic3, OrUbic4, OrUbic5, " & _
                            "DstUbic1, DstUbic2, DstUbic3, DstUbic4 , DstUbic5, Cod_Articulo, Unidades, " & _
                            "Ubicar, Codigo_Interno, Bultos , " & _
                            "Compra_Cod_Ejercicio, Compra_Cod_Almacen, Compra_Codigo, " & _
                            "Traspaso_Cod_Ejercicio, Traspaso_Alm_Origen, Traspaso_Codigo " & _
                            ") VALUES ('" & _
                            strNSerial & "'," & _
                            intAlmacenInv & ", " & _
                            UbicOr & UbicDst & _
                            ", @Articulo, " & _
                            Replace(decCantidad, ",", ".") & ", " & _
                            intUbicar & ", " & _
                            clsArt.Codigo & ", " & _
                            Me.txtBultos.Text & ", " & _
                            Me.Compra_Cod_Ejercicio & ", " & _
                            Me.Compra_Cod_Almacen & ", " & _
                            Me.Compra_Codigo & ", " & _
                            Me.Traspaso_Cod_Ejercicio & ", " & _
                            Me.Traspaso_Alm_Origen & ", " & _
                            Me.Traspaso_Codigo & ")"

                            sqlComm = New Data.SQLite.SQLiteCommand(strMovim, conAlrivan)
                            ' Binds one parameter per used component. A location Text with fewer
                            ' parts than intUltimo_Componente throws here, and the message box
                            ' shows the error.
                            For i = 0 To intUltimo_Componente - 1
                                sqlComm.Parameters.AddWithValue("@Or" & i, UbicOrigen(i))
                                sqlComm.Parameters.AddWithValue("@Dst" & i, UbicDestino(i))
                            Next
                            sqlComm.Parameters.AddWithValue("@Articulo", txtArtCodigo.Text.Trim)
                            sqlComm.ExecuteNonQuery()
                        Catch ex As Exception
                            MsgBox(ex.Message, MsgBoxStyle.Critical, "LorvaLia.NET")
                        Finally
                            sqlComm.Dispose()
                        End Try
                    End If
                End If
                ' The screen is cleared whether or not a row was inserted.
                BorrarPantalla()

                ' Which location fields are cleared and where focus goes depends on the mode.
                ' Ubicar 1 clears the destination, Reubicar 0 clears both and Reubicar 1 clears
                ' the destination. Mode 2 keeps both locations and returns to the article for the
                ' next item.
                If Me.EsUbicar = True Then
                    Select Case Me.dblModoFocusUbicar
                        Case 1
                            Me.txtUbiDestino.txtCompo_0.Text = ""
                            Me.txtUbiDestino.txtCompo_1.Text = ""
                            Me.txtUbiDestino.txtCompo_2.Text = ""
                            Me.txtUbiDestino.txtCompo_3.Text = ""
                            Me.txtUbiDestino.txtCompo_4.Text = ""
                            txtUbiDestino.txtCompo_0.Focus()
                        Case 2
                            txtArtCodigo.Focus()
                    End Select

                Else
                    Select Case Me.dblModoFocusReubicar
                        Case 0
                            Me.txtUbiDestino.txtCompo_0.Text = ""
                            Me.txtUbiDestino.txtCompo_1.Text = ""
                            Me.txtUbiDestino.txtCompo_2.Text = ""
                            Me.txtUbiDestino.txtCompo_3.Text = ""
                            Me.txtUbiDestino.txtCompo_4.Text = ""
                            Me.txtUbiOrigen.txtCompo_0.Text = ""
                            Me.txtUbiOrigen.txtCompo_1.Text = ""
                            Me.txtUbiOrigen.txtCompo_2.Text = ""
                            Me.txtUbiOrigen.txtCompo_3.Text = ""
                            Me.txtUbiOrigen.txtCompo_4.Text = ""
                            txtUbiOrigen.txtCompo_0.Focus()
                        Case 1
                            Me.txtUbiDestino.txtCompo_0.Text = ""
                            Me.txtUbiDestino.txtCompo_1.Text = ""
                            Me.txtUbiDestino.txtCompo_2.Text = ""
                            Me.txtUbiDestino.txtCompo_3.Text = ""
                            Me.txtUbiDestino.txtCompo_4.Text = ""
                            txtUbiDestino.txtCompo_0.Focus()
                        Case 2
                            txtArtCodigo.Focus()
                    End Select

                End If
        End Select
    End Sub

    ''' <summary>
    ''' Units can be entered only for a found article: an empty code, or the red not-found name,
    ''' sends focus back to the code.
    ''' </summary>
    Private Sub txtUnidades_GotFocus1(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtUnidades.GotFocus
        If Me.txtArtCodigo.Text = String.Empty Or Me.lblArtNombre.ForeColor = Color.Red Then
            Me.txtArtCodigo.Focus()
        Else
            txtUnidades.BackColor = Color.Yellow
        End If
    End Sub

    ''' <summary>
    ''' Escape returns to the destination.
    ''' </summary>
    Private Sub txtArtCodigo_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtArtCodigo.KeyDown
        If e.KeyCode = Keys.Escape Then
            txtUbiDestino.txtCompo_0.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Enter looks up the article; Tab is swallowed so it does not move focus.
    ''' </summary>
    Private Sub txtArtCodigo_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtArtCodigo.KeyPress
        Select Case e.KeyChar
            Case Chr(13)
                e.Handled = True
                If txtArtCodigo.Text <> Nothing Then
                    CompArticulo()
                End If
            Case Chr(9)
                e.Handled = True
        End Select
    End Sub

    ''' <summary>
    ''' In modes where the destination precedes the article, the article field is accepted only
    ''' after a non-empty, valid destination. In mode 2 it is accepted immediately. Only an accepted
    ''' field becomes the scan target and is highlighted.
    ''' </summary>
    Private Sub txtArtCodigo_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtArtCodigo.GotFocus

        If Me.EsUbicar = True Then
            Select Case Me.dblModoFocusUbicar
                Case 1
                    If Me.txtUbiDestino.Text = String.Empty Then
                        Me.txtUbiDestino.txtCompo_0.Focus()
                    ElseIf bolUbiDstNoValida Then
                        txtUbiDestino.txtCompo_0.Focus()
                    Else
                        txtArtCodigo.BackColor = Color.Yellow
                        strActiveControl = "txtArtCodigo"
                        If txtArtCodigo.Text <> String.Empty Then Me.txtArtCodigo.SelectAll()
                    End If
                Case 2
                    txtArtCodigo.BackColor = Color.Yellow
                    strActiveControl = "txtArtCodigo"
                    If txtArtCodigo.Text <> String.Empty Then Me.txtArtCodigo.SelectAll()
            End Select
        Else
            Select Case Me.dblModoFocusReubicar
                Case 0, 1
                    If Me.txtUbiDestino.Text = String.Empty Then
                        Me.txtUbiDestino.txtCompo_0.Focus()
                    ElseIf bolUbiDstNoValida Then
                        txtUbiDestino.txtCompo_0.Focus()
                    Else
                        txtArtCodigo.BackColor = Color.Yellow
                        strActiveControl = "txtArtCodigo"
                        If txtArtCodigo.Text <> String.Empty Then Me.txtArtCodigo.SelectAll()
                    End If
                Case 2
                    txtArtCodigo.BackColor = Color.Yellow
                    strActiveControl = "txtArtCodigo"
                    If txtArtCodigo.Text <> String.Empty Then Me.txtArtCodigo.SelectAll()
            End Select
        End If

        Laser.ScannerEnabled = True

    End Sub

    ''' <summary>
    ''' Clears the article, quantity and message fields; the location fields are left for the caller
    ''' to reset by mode.
    ''' </summary>
    Private Sub BorrarPantalla()
        'inicializar las variables
        Me.txtArtCodigo.Text = Nothing
        Me.lblArtNombre.Text = Nothing
        Me.txtUnidades.Text = Nothing
        Me.txtAcum.Text = Nothing
        Me.lblErrorDestino.Visible = False
        Me.lblErrorOrigen.Visible = False
        Me.lblDestinoE.Visible = False
        txtBultos.Text = Nothing
        txtBultosAcum.Text = Nothing
        lblMedida.Text = Nothing
        lblUxC.Text = Nothing

        ' Undoes the disable that CompArticulo applies for articles without units per box, but
        ' only when boxes are allowed.
        If Me.blnPermitirCajas Then txtBultos.Enabled = True

    End Sub

    Private Sub cmdSalir_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdSalir.Click
        Me.Close()
    End Sub

    Private Sub txtArtCodigo_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtArtCodigo.LostFocus
        Laser.ScannerEnabled = False
        txtArtCodigo.BackColor = Color.White
    End Sub

    Private Sub txtUnidades_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtUnidades.LostFocus
        txtUnidades.BackColor = Color.White
    End Sub

    ''' <summary>
    ''' Splits a dot-separated code and writes the parts in order into the destination components,
    ''' skipping disabled ones. Parts beyond the fifth are ignored.
    ''' </summary>
    Private Sub setUbicDestino(ByVal strData As String)
        Dim strValores() As String
        strValores = Split(strData, ".")

        If txtUbiDestino.txtCompo_0.Enabled Then txtUbiDestino.txtCompo_0.Text = strValores(0)
        If txtUbiDestino.txtCompo_1.Enabled Then txtUbiDestino.txtCompo_1.Text = strValores(1)
        If txtUbiDestino.txtCompo_2.Enabled Then txtUbiDestino.txtCompo_2.Text = strValores(2)
        If txtUbiDestino.txtCompo_3.Enabled Then txtUbiDestino.txtCompo_3.Text = strValores(3)
        If txtUbiDestino.txtCompo_4.Enabled Then txtUbiDestino.txtCompo_4.Text = strValores(4)

    End Sub

    ''' <summary>
    ''' Same mapping as setUbicDestino, applied to the origin components.
    ''' </summary>
    Private Sub setUbicOrigen(ByVal strData As String)
        Dim strValores() As String
        strValores = Split(strData, ".")

        If txtUbiOrigen.txtCompo_0.Enabled Then txtUbiOrigen.txtCompo_0.Text = strValores(0)
        If txtUbiOrigen.txtCompo_1.Enabled Then txtUbiOrigen.txtCompo_1.Text = strValores(1)
        If txtUbiOrigen.txtCompo_2.Enabled Then txtUbiOrigen.txtCompo_2.Text = strValores(2)
        If txtUbiOrigen.txtCompo_3.Enabled Then txtUbiOrigen.txtCompo_3.Text = strValores(3)
        If txtUbiOrigen.txtCompo_4.Enabled Then txtUbiOrigen.txtCompo_4.Text = strValores(4)

    End Sub

    ''' <summary>
    ''' The accumulated field is display-only; focusing it redirects to the article code.
    ''' </summary>
    Private Sub txtAcum_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtAcum.GotFocus
        txtArtCodigo.Focus()
    End Sub

    Private Sub txtBultos_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtBultos.GotFocus
        txtBultos.BackColor = Color.Yellow
    End Sub

    ''' <summary>
    ''' The decimal point is rejected and Backspace passes through. Tab flips the sign, and Enter
    ''' moves to units. Any other key is kept only when IsNumeric accepts the character.
    ''' </summary>
    Private Sub txtBultos_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtBultos.KeyPress
        Dim sqlCommand1 As Data.SQLite.SQLiteCommand = Nothing
        Dim rs1 As Data.SQLite.SQLiteDataReader = Nothing
        Dim strQuery As String = Nothing

        Select Case e.KeyChar
            Case "."c
                e.Handled = True
            Case Chr(Keys.Back)
            Case Chr(9)
                e.Handled = True
                If txtBultos.Text.Trim.Length > 0 Then
                    If txtBultos.Text.Trim.Substring(0, 1) = "-" Then
                        txtBultos.Text = txtBultos.Text.Substring(1)
                    Else
                        txtBultos.Text = "-" & txtBultos.Text
                    End If

                    txtBultos.SelectionStart = txtBultos.Text.Length
                End If
            Case Chr(13)
                e.Handled = True
                txtUnidades.Focus()
            Case Else
                If Not IsNumeric(e.KeyChar) Then e.Handled = True
        End Select

    End Sub

    Private Sub txtBultos_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtBultos.LostFocus
        txtBultos.BackColor = Color.White
    End Sub

End Class
