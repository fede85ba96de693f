Imports System.IO
Imports System.Windows.Forms
Imports LORVALIA.NET
Imports velrara.datacapture
Imports Xunit

' The capture screens of the main menu, driven in-process under Xvfb from the keyboard and the
' scanner stand-in, on a new device whose master database 007 made; each reads the Cap_ rows
' it writes.
Public Class CaptureTests
    Inherits InProcessTests

    <Fact>
    Public Sub Entradas_ANoteOfASupplierThenItsLinesOnTheLineScreen()
        Dim f As frmEntradas_1 = Shown(New frmEntradas_1)
        ' The answers are used in order: first the line screen is driven with article 1001, expiry
        ' day 31, month 12, year 2027 and 6 units, then Escape; then the closing question gets
        ' Yes.
        Dialogs.Answer(Sub(lines) Keys(lines, "1001", "{Return}", "31", "{Return}", "12", "{Return}", "2027", "{Return}", "6", "{Return}", "{Escape}"),
                       Dialogs.Result(DialogResult.Yes))
        ' Header entry: delivery note 9001, then supplier 401.
        Keys(f, "9001", "{Return}", "401", "{Return}", "5")

        Assert.Equal({"LorvaLia.NET - ENTRADAS", "¿Fin de la Entrada?"}, Dialogs.Seen)
        ' Rows joins columns with spaces. The expiry date is assembled from the day, month and
        ' year typed on the line screen.
        Assert.Equal("PDA-0042 401 9001 1001 0 6 . 31/12/2027 0 False", Rows(capture, "SELECT Terminal, Cod_Proveedor, DocumentoSTR, Cod_Articulo, Bultos, Unidades, Lote, Caducidad, SinCargo, EsRef FROM Cap_Entradas"))

        ' REVISAR lists the entry under its delivery note.
        Dim listed As String = Nothing
        ' The review screen is answered by reading its grid and closing it; "2" on the options
        ' menu opens it.
        Dialogs.Answer(Sub(r)
                           listed = Grid(DirectCast(r, frmRevisar).DataGrid1.DataSource)
                           r.Close()
                       End Sub)
        Keys(Shown(New frmMenu_Opciones With {.ModoOperacion = clsLorvaLia.TipoOpcion.Entrada}), "2")
        Assert.Equal("401 9001 1001 6", listed)
    End Sub

    <Fact>
    Public Sub SupplierOrderCheck_AddsTheUnitsOfEachReadToTheOrdersLine()
        Dim f As frmPedidosProv_Chk = Shown(New frmPedidosProv_Chk)
        ' Order 77 with article 1001 gets 3 units. A second read of 1001 with 2 more units must
        ' add to the same line, giving 5.
        Keys(f, "77", "{Return}", "1001", "{Return}", "3", "{Return}")
        Assert.Equal(1, Laser.Scan("1001"))
        Keys(f, "2", "{Return}")

        Assert.Equal("PDA-0042 77 1001 5", Rows(capture, "SELECT Terminal, Cod_Pedido, Cod_Articulo, Unidades FROM Cap_PedProveedores_Chk"))
    End Sub
    <Fact>
    Public Sub Inventario_SavesTheSignedUnitsOfTheReadArticle_AndAOneCharacterCodeIsUnknown()
        Dim f As frmInventario = Shown(New frmInventario)
        Assert.Equal(1, Laser.Scan("8410000000011"))
        ' The stored units are -4 from the typed 4. The one-character code "a" shows the
        ' unknown-article text and writes no row.
        Keys(f, "4", "{Tab}", "{Return}", "a", "{Return}")

        Assert.Equal("EL ARTÍCULO NO EXISTE", f.lblArtNombre.Text)
        ' The barcode is stored together with its internal code 1001.
        Assert.Equal("PDA-0042 8410000000011 0 -4 1001", Rows(capture, "SELECT Terminal, Cod_Articulo, Bultos, Unidades, Cod_Interno FROM Cap_Inventarios"))
    End Sub

    ' The company's inventory warehouse keeps locations: a location read must give all its
    ' parts (a short one is refused) before the article is counted there.
    <Fact>
    Public Sub InventarioUbic_CountsAtAScannedLocation_AfterRefusingAShortOne()
        ' Turns on location counting for the company.
        Exec(master, "UPDATE Empresas SET Almacen_Inventario = 1")
        Dim f As frmInventarioUbic = Shown(New frmInventarioUbic)
        Assert.Equal(1, Laser.Scan("01.02"))
        ' "01.02" has only two parts, so it is refused and focus does not reach the article field.
        Assert.False(f.txtArtCodigo.Focused)
        Assert.Equal(1, Laser.Scan("01.02.1"))
        Assert.Equal(1, Laser.Scan("8410000000011"))
        Keys(f, "3", "{Return}")

        ' "01.02.1" is split into Ubic1 to Ubic3.
        Assert.Equal("8410000000011 3 01 02 1", Rows(capture, "SELECT Cod_Articulo, Unidades, Ubic1, Ubic2, Ubic3 FROM Cap_Inventarios"))
    End Sub

    <Fact>
    Public Sub PedidoProveedor_AddsUpTheUnitsOfAnArticleForTheSupplier()
        Dim f As frmPedidosProv = Shown(New frmPedidosProv)
        Keys(f, "400", "{Return}")
        Assert.Equal(1, Laser.Scan("8410000000011"))
        Keys(f, "5", "{Return}")
        Assert.Equal(1, Laser.Scan("8410000000011"))
        Keys(f, "2", "{Return}")

        ' Two reads of the same article for supplier 400 give one row of 5 + 2 = 7.
        Assert.Equal("PDA-0042 400 8410000000011 0 7", Rows(capture, "SELECT Terminal, Cod_Proveedor, Cod_Articulo, Bultos, Unidades FROM Cap_PedProveedores"))
    End Sub

    <Fact>
    Public Sub PedidoAlmacen_OrdersUnitsForTheWarehouse()
        Dim f As frmPedidosAlm = Shown(New frmPedidosAlm)
        Keys(f, "1", "{Return}", "1001", "{Return}", "12", "{Return}")

        Assert.Equal("PDA-0042 1 1001 0 12", Rows(capture, "SELECT Terminal, Cod_Almacen, Cod_Articulo, Bultos, Unidades FROM Cap_PedAlmacen"))
    End Sub

    <Fact>
    Public Sub Etiquetas_AskForOneLabelByDefaultAndTheUnitsTyped()
        Dim f As frmEtiquetas = Shown(New frmEtiquetas)
        ' The first label, confirmed with Return alone, gets 1 unit. Rows separates rows with "|".
        Keys(f, "1001", "{Return}", "{Return}", "1001", "{Return}", "3", "{Return}")

        Assert.Equal("1001 1|1001 3", Rows(capture, "SELECT Cod_Articulo, Unidades FROM Cap_Etiquetas ORDER BY Orden"))
    End Sub

    <Fact>
    Public Sub Traspasos_WithoutLocations_SendUnitsToTheWarehouse()
        Dim f As frmTraspasos = Shown(New frmTraspasos)
        Keys(f, "2", "{Return}", "1001", "{Return}", "7", "{Return}")

        ' Without locations, Cod_Pedido stays 0.
        Assert.Equal("PDA-0042 2 1001 0 7 0", Rows(capture, "SELECT Terminal, Cod_Almacen, Cod_Articulo, Bultos, Unidades, Cod_Pedido FROM Cap_Traspasos"))
    End Sub

    <Fact>
    Public Sub TraspasosUbic_SendUnitsFromALocationToTheWarehouse()
        Exec(master, "UPDATE Empresas SET Almacen_Inventario = 1")
        Dim f As frmTraspasosUbic = Shown(New frmTraspasosUbic)
        Keys(f, "2", "{Return}")
        Assert.Equal(1, Laser.Scan("01.02.1"))
        Keys(f, "1001", "{Return}", "4", "{Return}")

        ' The scanned location is split into its three parts, as in the inventory case.
        Assert.Equal("2 1001 4 01 02 1", Rows(capture, "SELECT Cod_Almacen, Cod_Articulo, Unidades, Ubic1, Ubic2, Ubic3 FROM Cap_Traspasos"))
    End Sub

    <Fact>
    Public Sub Articulos_ShowsTheArticle_F1AddsItToGestionAndF2AsksForALabel()
        Dim f As frmArticulos = Shown(New frmArticulos)
        Keys(f, "8410000000011", "{Return}")
        Assert.Equal("Leche entera 1L", f.lblArtNombre.Text)
        ' Two F1 presses give 2 units in Cap_Gestiones; one F2 gives one label.
        Keys(f, "{F1}", "{F1}", "{F2}")

        Assert.Equal("8410000000011 2", Rows(capture, "SELECT Cod_Articulo, Unidades FROM Cap_Gestiones"))
        Assert.Equal("8410000000011 1", Rows(capture, "SELECT Cod_Articulo, Unidades FROM Cap_Etiquetas"))
    End Sub

    <Fact>
    Public Sub Sondeos_PriceAndPromotionOfACompetitorsBarcodeGoUnderOurArticle()
        Dim f As frmSondeos = Shown(New frmSondeos)
        Keys(f, "1", "{Return}")
        Assert.Equal(1, Laser.Scan("8499999000011"))
        Keys(f, "1.25", "{Tab}", "{Return}")

        ' The row is stored under article 1001, not under the scanned competitor barcode.
        Assert.Equal("PDA-0042 1001 1 1.25 1 0", Rows(capture, "SELECT Terminal, Cod_Articulo, Empresa, Pvp, Prom, Cod_Plantilla FROM Cap_Sondeos"))
    End Sub

    ' REVISAR and BORRAR of the mode's menu: every row is listed; BORRAR, after its two
    ' questions, deletes this terminal's rows only.
    <Fact>
    Public Sub MenuOpciones_RevisarListsTheRowsAndBorrarDeletesThisTerminals()
        ' One row for this terminal and one for another, so the delete can be checked for scope.
        Exec(capture, "INSERT INTO Cap_Traspasos (Terminal, Cod_Almacen, Cod_Articulo, Unidades) VALUES ('PDA-0042', 2, '1001', 7), ('OTRA', 1, '1002', 3)")
        Dim listed As String = Nothing
        ' The answers are used in order: the review grid is read and closed, then both BORRAR
        ' questions get Yes.
        Dialogs.Answer(Sub(r)
                           listed = Grid(DirectCast(r, frmRevisar).DataGrid1.DataSource)
                           r.Close()
                       End Sub, Dialogs.Result(DialogResult.Yes), Dialogs.Result(DialogResult.Yes))
        Keys(Shown(New frmMenu_Opciones With {.ModoOperacion = clsLorvaLia.TipoOpcion.Traspaso}), "2")
        Keys(Shown(New frmMenu_Opciones With {.ModoOperacion = clsLorvaLia.TipoOpcion.Traspaso}), "3")

        ' The listing holds both terminals' rows, ordered by warehouse.
        Assert.Equal("1 1002 3|2 1001 7", listed)
        Assert.Equal({"", "¿Desea borrar los traspasos almacenados?", "¿Esta seguro?", "Los datos han sido borrados"}, Dialogs.Seen)
        ' Only the other terminal's row remains after BORRAR.
        Assert.Equal("OTRA", Rows(capture, "SELECT Terminal FROM Cap_Traspasos"))
    End Sub
End Class
