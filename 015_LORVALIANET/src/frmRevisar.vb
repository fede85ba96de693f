''' <summary>
''' Shows, read-only, the rows captured for one kind of operation, chosen by ModoOperacion before
''' the form loads. Load opens the database, reads the terminal serial, then a Select Case sets the
''' caption, the grid columns and the SQL for that operation. The query fills a DataTable that is
''' bound to the grid, the last column is stretched to the grid's width, and the database is closed.
''' Escape or the exit button closes the form, and F3 and F4 step the display backlight value.
''' </summary>
Public Class frmRevisar
    Inherits System.Windows.Forms.Form

#Region " Código generado por el Diseñador de Windows Forms "

    Public Sub New()
        MyBase.New()

        'El Diseñador de Windows Forms requiere esta llamada.
        InitializeComponent()

        'Agregar cualquier inicialización después de la llamada a InitializeComponent()

    End Sub

#End Region

    ''' <summary>
    ''' Read only in Load, so it must be set before the form is shown; it picks the table, the
    ''' columns and the filter.
    ''' </summary>
    Public ModoOperacion As clsLorvaLia.TipoOpcion
    ''' <summary>
    ''' For MovUbicar: True reviews the placed purchases, False the placed transfers.
    ''' </summary>
    Public EsUbicarCompra As Boolean

#Region " CLASS METHODS FOR FORM "
    '
    Private Sub frmRevisar_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' A mode not listed below leaves SelectGrid as Nothing, which VB compares as equal to
        ' String.Empty, so no query runs and the grid gets no columns.
        Dim SelectGrid As String = Nothing
        Dim Terminal As String = Nothing
        Dim i As Integer = 0

        '
        ' Asignar columnas grid según opcion 
        '
        ' Abrir BD
        OpenDatabase()

        ' Recuperar numero de serie
        Dim oClsNSerie As New clsNSerie
        ' The serial is used only to filter the Facturacion rows to this terminal.
        Terminal = oClsNSerie.DevNSerie
        oClsNSerie = Nothing

        ' In each case the MappingName given to AgregarColumna must match a column name or alias
        ' in that case's SELECT, or the column isn't filled.
        Select Case ModoOperacion

            Case clsLorvaLia.TipoOpcion.Entrada
                '
                ' Entradas
                txtCaption.Text = "LorvaLia.NET - Revisar (Entradas)"
                '
                AgregarColumna("Prov", "Cod_Proveedor", 40)
                ' Its mapping name is Documento, so the query aliases DocumentoSTR to that name.
                AgregarColumna("Doc", "Documento", 40)
                AgregarColumna("Artículo", "Cod_Articulo", 100)
                AgregarColumna("Unidades", "Unidades", 50)
                '
                ' The entry screens write the delivery note to DocumentoSTR.
                SelectGrid = "SELECT Cod_Proveedor, DocumentoSTR AS Documento, Cod_Articulo, Unidades" & _
                             " FROM Cap_Entradas" & _
                             " ORDER BY Cod_Proveedor, DocumentoSTR"
                '
            Case clsLorvaLia.TipoOpcion.Inventario
                '
                ' Inventario
                txtCaption.Text = "LorvaLia.NET - Revisar (Inventarios)"
                AgregarColumna("Artículo", "Cod_Articulo", 100)
                AgregarColumna("Unidades", "Unidades", 50)
                '
                SelectGrid = "SELECT Cod_Articulo, Unidades" & _
                             " FROM Cap_Inventarios"
                '
            Case clsLorvaLia.TipoOpcion.PedProvedor
                '
                ' Pedidos Proveedor 
                txtCaption.Text = "LorvaLia.NET - Revisar (Ped.Proveedor)"
                AgregarColumna("Prov", "Cod_Proveedor", 40)
                AgregarColumna("Artículo", "Cod_Articulo", 100)
                AgregarColumna("Unidades", "Unidades", 50)
                '
                SelectGrid = "SELECT Cod_Proveedor, Cod_Articulo, Unidades" & _
                             " FROM Cap_PedProveedores" & _
                             " ORDER BY Cod_Proveedor"
                '
            Case clsLorvaLia.TipoOpcion.PedAlmacen
                '
                ' Pedidos Almacen
                txtCaption.Text = "LorvaLia.NET - Revisar (Ped.Almacen)"
                '
                AgregarColumna("Alm", "Cod_Almacen", 40)
                AgregarColumna("Artículo", "Cod_Articulo", 100)
                AgregarColumna("Bultos", "Bultos", 40)
                AgregarColumna("Unidades", "Unidades", 40)
                '
                SelectGrid = "SELECT Cod_Almacen, Cod_Articulo,Bultos, Unidades" & _
                             " FROM Cap_PedAlmacen" & _
                             " ORDER BY Cod_Almacen"
                '
            Case clsLorvaLia.TipoOpcion.Etiqueta
                '
                ' Etiquetas
                txtCaption.Text = "LorvaLia.NET - Revisar (Etiquetas)"
                AgregarColumna("Artículo", "Cod_Articulo", 100)
                AgregarColumna("Unidades", "Unidades", 50)
                '
                SelectGrid = "SELECT Cod_Articulo, Unidades" & _
                             " FROM Cap_Etiquetas"
                '
            Case clsLorvaLia.TipoOpcion.Traspaso
                '
                ' Traspasos
                txtCaption.Text = "LorvaLia.NET - Revisar (Traspasos)"
                AgregarColumna("Alm", "Cod_Almacen", 40)
                AgregarColumna("Artículo", "Cod_Articulo", 100)
                AgregarColumna("Unidades", "Unidades", 50)
                '
                SelectGrid = "SELECT Cod_Almacen, Cod_Articulo, Unidades" & _
                             " FROM Cap_Traspasos" & _
                             " ORDER BY Cod_Almacen"
                '
            Case clsLorvaLia.TipoOpcion.CheckPedProvedor
                '
                ' Pedidos Proveedor 
                txtCaption.Text = "LorvaLia.NET - Revisar (Check Ped.Proveedor)"
                ' Reads the separate check table, grouped by order code rather than by supplier.
                AgregarColumna("Pedido", "Cod_Pedido", 40)
                AgregarColumna("Artículo", "Cod_Articulo", 100)
                AgregarColumna("Unidades", "Unidades", 50)
                '
                SelectGrid = "SELECT Cod_Pedido, Cod_Articulo, Unidades" & _
                             " FROM Cap_PedProveedores_Chk" & _
                             " ORDER BY Cod_Pedido"
                '
            Case clsLorvaLia.TipoOpcion.Sondeos
                '
                ' Sondeos
                txtCaption.Text = "LorvaLia.NET - Revisar (Sondeos)"
                AgregarColumna("Articulo", "Cod_Articulo", 100)
                AgregarColumna("Empresa", "Empresa", 50)
                AgregarColumna("Pvp", "Pvp", 50)
                ' As the last column, Prom has the 10 given here replaced by the remaining grid
                ' width.
                AgregarColumna("P", "Prom", 10)
                '
                SelectGrid = "SELECT Cod_Articulo , Empresa, Pvp, Prom" & _
                             " FROM Cap_Sondeos" & _
                             " ORDER BY Empresa, Cod_Articulo"

            ' Only this terminal's rows are listed: the serial is compared with the Terminal
            ' column, with its single quotes doubled.
            Case clsLorvaLia.TipoOpcion.Facturacion
                '
                ' Facturacion  
                txtCaption.Text = "LorvaLia.NET - Revisar (Facturacion)"
                '
                AgregarColumna("Cliente", "Cod_Cliente", 40)
                AgregarColumna("Artículo", "Cod_Articulo", 100)
                AgregarColumna("Bultos", "Bultos", 40)
                AgregarColumna("Unidades", "Unidades", 40)
                '
                SelectGrid = "SELECT Cod_Cliente, Cod_Articulo, Bultos, Unidades" & _
                             " FROM Cap_Facturacion" & _
                             " WHERE Terminal ='" & Replace(Terminal, "'", "''") & _
                             "' ORDER BY Cod_Cliente"
            Case clsLorvaLia.TipoOpcion.Regularizacion
                txtCaption.Text = "LorvaLia.NET - Revisar (Regularizaciones)"
                AgregarColumna("Clave", "Cod_Clave", 40)
                AgregarColumna("Artículo", "Cod_Articulo", 100)
                AgregarColumna("Unidades", "Unidades", 50)
                ' Like the other single-table modes, it lists every row in the table with no
                ' terminal filter.
                SelectGrid = "SELECT Cod_Clave, Cod_Articulo, Unidades FROM Cap_Regularizaciones ORDER BY Cod_Clave"
            Case clsLorvaLia.TipoOpcion.Devolucion
                txtCaption.Text = "LorvaLia.NET - Revisar (Devoluciones)"
                AgregarColumna("Artículo", "Cod_Articulo", 100)
                AgregarColumna("Unidades", "Unidades", 50)
                SelectGrid = "SELECT Cod_Articulo, Unidades FROM Cap_Devoluciones"
            Case clsLorvaLia.TipoOpcion.Gestion
                txtCaption.Text = "LorvaLia.NET - Revisar (Gestiones)"
                AgregarColumna("Artículo", "Cod_Articulo", 100)
                AgregarColumna("Unidades", "Unidades", 50)
                SelectGrid = "SELECT Cod_Articulo, Unidades FROM Cap_Gestiones"
            Case clsLorvaLia.TipoOpcion.Liquidacion
                txtCaption.Text = "LorvaLia.NET - Revisar (Liquidaciones)"
                AgregarColumna("Artículo", "Cod_Articulo", 80)
                AgregarColumna("Caduca", "Caduca", 80)
                AgregarColumna("Unidades", "Unidades", 50)
                ' SQLite's || joins the three date parts into one text column aliased Caduca, so
                ' the grid shows it exactly as stored, separated by slashes.
                SelectGrid = "SELECT Cod_Articulo, Dia || '/' || Mes || '/' || Anio AS Caduca, Unidades FROM Cap_Liquidaciones ORDER BY Cod_Articulo"
            Case clsLorvaLia.TipoOpcion.SondeosPlantillas
                txtCaption.Text = "LorvaLia.NET - Revisar (Sondeos x Plantillas)"
                AgregarColumna("Articulo", "Cod_Articulo", 100)
                AgregarColumna("Empresa", "Empresa", 50)
                AgregarColumna("Pvp", "Pvp", 50)
                AgregarColumna("P", "Prom", 10)
                ' Reads the same table as Sondeos, keeping only rows with a nonzero Cod_Plantilla.
                SelectGrid = "SELECT Cod_Articulo, Empresa, Pvp, Prom FROM Cap_Sondeos WHERE Cod_Plantilla <> 0 ORDER BY Empresa, Cod_Articulo"
            Case clsLorvaLia.TipoOpcion.Prefactura
                txtCaption.Text = "LorvaLia.NET - Revisar (Prefacturas)"
                AgregarColumna("Artículo", "Cod_Articulo", 100)
                AgregarColumna("Unidades", "Unidades", 50)
                SelectGrid = "SELECT Cod_Articulo, Unidades FROM Cap_Prefacturas"
            ' Placed rows are Ubicar = 1, relocated ones Ubicar = 0. With a linking parameter on,
            ' only the rows of a purchase (or transfer) are taken, as DESCARGAR takes them.
            Case clsLorvaLia.TipoOpcion.MovUbicar, clsLorvaLia.TipoOpcion.MovReubicar
                ' SelectGrid first holds just the WHERE clause for the chosen variant, and the
                ' full query is wrapped around it further down.
                If ModoOperacion = clsLorvaLia.TipoOpcion.MovReubicar Then
                    txtCaption.Text = "LorvaLia.NET - Revisar (Reubicar)"
                    SelectGrid = " WHERE Ubicar = 0"
                ElseIf EsUbicarCompra Then
                    txtCaption.Text = "LorvaLia.NET - Revisar (Ubicar Compras)"
                    ' Val turns the parameter text into a number, so a value of 1 gives " WHERE
                    ' Ubicar = 1 AND Compra_Codigo > 0", while 0 or text that isn't numeric leaves
                    ' only the Ubicar filter.
                    SelectGrid = " WHERE Ubicar = 1" & IIf(Val(DevParametros("Cap_UbicarEnlazarCompra")) <> 0, " AND Compra_Codigo > 0", "")
                Else
                    txtCaption.Text = "LorvaLia.NET - Revisar (Ubicar Traspasos)"
                    SelectGrid = " WHERE Ubicar = 1" & IIf(Val(DevParametros("Cap_UbicarEnlazarTraspaso")) <> 0, " AND Traspaso_Codigo > 0", "")
                End If
                AgregarColumna("Destino", "Destino", 80)
                AgregarColumna("Artículo", "Cod_Articulo", 80)
                AgregarColumna("Unidades", "Unidades", 50)
                ' The five destination parts are joined with dots into one Destino column. The
                ' saved WHERE clause goes between FROM and ORDER BY, e.g. "... FROM
                ' Cap_MovUbicaciones WHERE Ubicar = 0 ORDER BY Orden" for Reubicar.
                SelectGrid = "SELECT DstUbic1 || '.' || DstUbic2 || '.' || DstUbic3 || '.' || DstUbic4 || '.' || DstUbic5 AS Destino, Cod_Articulo, Unidades" & _
                             " FROM Cap_MovUbicaciones" & SelectGrid & " ORDER BY Orden"
            Case clsLorvaLia.TipoOpcion.PrepararPedidosOnline
                txtCaption.Text = "LorvaLia.NET - Revisar (Preparar Pedidos)"
                AgregarColumna("Pedido", "Cod_Pedido", 60)
                AgregarColumna("Artículo", "Cod_Articulo", 100)
                AgregarColumna("Unidades", "Unidades", 50)
                SelectGrid = "SELECT Cod_Pedido, Cod_Articulo, Unidades FROM Cap_PrepararPedido_Online ORDER BY Cod_Pedido"
        End Select

        ' RECUPERAR ARTICULOS DE LA B.D.
        Try
            '
            If SelectGrid <> String.Empty Then
                '
                Dim dt As New DataTable
                ' A new adapter runs the query on modMain.conAlrivan and fills dt. The connection
                ' must still be open here, which is why CloseDatabase comes only after the grid is
                ' loaded.
                Call New System.Data.SQLite.SQLiteDataAdapter(SelectGrid, modMain.conAlrivan).Fill(dt)
                '
                Me.DataGrid1.RowHeadersVisible = False
                ' The table style is then pointed at the bound table's name so the columns added
                ' in the Select Case apply to it.
                Me.DataGrid1.DataSource = dt
                '
                Me.DataGrid1.TableStyles(0).MappingName = dt.TableName
                '
                ExtenderUltColumna()

                dt = Nothing

            End If

        Catch ex As System.Data.SQLite.SQLiteException
            ' A SQLite error is shown in a message box and caught, so CloseDatabase below still
            ' runs and the form stays open with an empty grid.
            MsgBox(ex.Message, MsgBoxStyle.Critical, "LorvaLia:Load")
        End Try

        ' Cerrar BD
        CloseDatabase()

    End Sub

    Private Sub cmdSalir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSalir.Click
        '
        ' SALIR 
        Me.Close()

    End Sub

    Private Sub frmRevisar_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown

        Dim intBrillo As Integer

        Select Case e.KeyCode
            Case Keys.Escape
                cmdSalir_Click(sender, e)
            ' F3 lowers the value by 5 only while it is above 5, so 5 or less is left unchanged.
            Case Keys.F3
                ' aumentar brillo
                intBrillo = Terminal.API.UnitAPI.DispGetBkltBrightness
                If intBrillo > 5 Then intBrillo -= 5
                Terminal.API.UnitAPI.DispSetBkltBrightness(intBrillo)
            Case Keys.F4
                ' disminuir brillo
                intBrillo = Terminal.API.UnitAPI.DispGetBkltBrightness
                ' F4 raises the value by 5 only while it is below 20, e.g. 18 becomes 23 and 20
                ' stays 20.
                If intBrillo < 20 Then intBrillo += 5
                Terminal.API.UnitAPI.DispSetBkltBrightness(intBrillo)
        End Select

    End Sub


    ''' <summary>
    ''' Columns appear in the order of the calls, and each MappingName must equal a column of the
    ''' query result for that column to bind.
    ''' </summary>
    Private Sub AgregarColumna(ByVal Titulo As String, ByVal Campo As String, ByVal Ancho As Integer)
        '
        Dim tColumna As DataGridTextBoxColumn
        tColumna = New DataGridTextBoxColumn
        tColumna.HeaderText = Titulo
        tColumna.MappingName = Campo
        tColumna.Width = Ancho
        Me.DataGrid1.TableStyles(0).GridColumnStyles.Add(tColumna)
        tColumna = Nothing
        '
    End Sub

    ' EXTENDER ULTIMA COLUMNA
    Private Sub ExtenderUltColumna()

        Dim AnchoColumnas As Integer
        Dim NumColumnas As Integer

        ' Adds up every width except the last and gives the last column what remains of the grid
        ' minus 5. E.g. for Entradas, 40 + 40 + 100 = 180, so on a 240-wide grid Unidades gets 240
        ' - 180 - 5 = 55.
        For NumColumnas = 0 To Me.DataGrid1.TableStyles(0).GridColumnStyles.Count - 2
            AnchoColumnas += DataGrid1.TableStyles(0).GridColumnStyles(NumColumnas).Width
        Next

        Me.DataGrid1.TableStyles(0).GridColumnStyles(Me.DataGrid1.TableStyles(0).GridColumnStyles.Count - 1).Width = Me.DataGrid1.Width - AnchoColumnas - 5

    End Sub

#End Region

End Class
