Imports System.IO
Imports System.Windows.Forms
Imports LORVALIA.NET
Imports velrara.datacapture
Imports Xunit

' The capture screens of the main menu, part 2 (invoicing to settings), driven as in CaptureTests.
Public Class CaptureTests2
    Inherits InProcessTests

    ' The customer, then an order barcode (EAN-13 whose number is digits 2 to 12 without leading
    ' zeros, the check digit dropped), then lines of boxes (of UxC units) and units.
    <Fact>
    Public Sub Facturacion_LinesOfACustomersOrder()
        Dim f As frmFacturacion = Shown(New frmFacturacion)
        Keys(f, "7", "{Return}", "2000001234563", "{Return}", "1001", "{Return}", "1", "{Return}", "2", "{Return}")

        Assert.Equal("PDA-0042 7 1001 1 8 123456", Rows(capture, "SELECT Terminal, Cod_Cliente, Cod_Articulo, Bultos, Unidades, Cod_Pedido FROM Cap_Facturacion"))
    End Sub

    ' A code that is no article saves no line, and the same article read twice running is taken
    ' when EvitarCodBarrasContinuos is off.
    <Fact>
    Public Sub Facturacion_NoLineForAnUnknownCode_AndARepeatedReadTaken()
        Dim f As frmFacturacion = Shown(New frmFacturacion)
        Keys(f, "7", "{Return}", "2000001234563", "{Return}", "999999", "{Return}", "3", "{Return}")
        Assert.Equal("", Rows(capture, "SELECT * FROM Cap_Facturacion"))

        f.txtArtCodigo.Focus()
        Keys(f, "1001", "{Return}")
        f.txtArtCodigo.Focus()
        Keys(f, "1001", "{Return}")
        Assert.DoesNotContain("Error de lectura. Por favor, repita la captura.", Dialogs.Seen)
    End Sub

    ' With locations, as in frmFacturacion, an order number longer than 10 digits is refused
    ' and nothing is saved.
    <Fact>
    Public Sub FacturacionUbic_RefusesAnOrderNumberOfElevenDigits()
        Exec(master, "UPDATE Empresas SET Almacen_Inventario = 1")
        Dim f As frmFacturacionUbic = Shown(New frmFacturacionUbic)
        Keys(f, "7", "{Return}", "2123456789010", "{Return}")
        Assert.Equal(1, Laser.Scan("01.02.1"))
        Keys(f, "1001", "{Return}", "{Return}", "2", "{Return}")

        Assert.Contains("Código de barras de Pedido incorrecto", Dialogs.Seen)
        Assert.Equal("", Rows(capture, "SELECT * FROM Cap_Facturacion"))
    End Sub

    ' A total above Reg_LimiteMaxUnd (999 in the example ERP) is saved only when confirmed.
    <Fact>
    Public Sub Regularizaciones_AddUnitsUnderAReason_AndAskOverTheLimit()
        Dialogs.Answer(Dialogs.Result(DialogResult.No))
        Dim f As frmRegularizaciones = Shown(New frmRegularizaciones)
        Keys(f, "2", "{Return}", "1001", "{Return}", "1000", "{Return}", "{Escape}", "1001", "{Return}", "5", "{Return}")

        Assert.Equal({"Las unidades a regularizar supera el límite establecido. ¿Es correcto?"}, Dialogs.Seen)
        Assert.Equal("PDA-0042 2 1001 5", Rows(capture, "SELECT Terminal, Cod_Clave, Cod_Articulo, Unidades FROM Cap_Regularizaciones"))
    End Sub

    <Fact>
    Public Sub Devoluciones_AddTheSignedUnitsOfAnArticle()
        Dim f As frmDevoluciones = Shown(New frmDevoluciones)
        Keys(f, "1001", "{Return}", "3", "{Return}", "1001", "{Return}", "1", "{Tab}", "{Return}")

        Assert.Equal("PDA-0042 1001 2", Rows(capture, "SELECT Terminal, Cod_Articulo, Unidades FROM Cap_Devoluciones"))
    End Sub

    <Fact>
    Public Sub Gestiones_AnEmptyAmountCountsOne()
        Dim f As frmGestiones = Shown(New frmGestiones)
        Keys(f, "1001", "{Return}", "{Return}", "1001", "{Return}", "4", "{Return}")

        Assert.Equal("PDA-0042 1001 5", Rows(capture, "SELECT Terminal, Cod_Articulo, Unidades FROM Cap_Gestiones"))
    End Sub

    ' Units to settle by expiry date; a date already past is refused.
    <Fact>
    Public Sub Liquidaciones_UnitsByExpiryDate_AndAPastDateRefused()
        Dim f As frmLiquidaciones = Shown(New frmLiquidaciones)
        Keys(f, "1001", "{Return}", "29", "{Return}", "03", "{Return}", "15", "{Return}", "2", "{Return}")

        Assert.Equal("PDA-0042 1001 29 3 15 2", Rows(capture, "SELECT Terminal, Cod_Articulo, Anio, Mes, Dia, Unidades FROM Cap_Liquidaciones"))
    End Sub

    ' With EvitarCodBarrasContinuos (LorvaLia.net.cfg) the same code read twice in a row is
    ' refused once; other reads go through. SALIR closes the screen.
    <Fact>
    Public Sub Prefacturas_RefuseOnlyARepeatedReadWhenAskedTo_AndSalirCloses()
        Config.Instance.EvitarCodBarrasContinuos = True
        Try
            Dim f As frmPrefacturas = Shown(New frmPrefacturas)
            Assert.Equal(1, Laser.Scan("8410000000011"))
            Keys(f, "2", "{Return}")
            Assert.Equal(1, Laser.Scan("8410000000011"))
            Assert.Equal(1, Laser.Scan("8410000000011"))
            Keys(f, "1", "{Return}")
            f.cmdSalir.PerformClick()

            Assert.Equal({"Error de lectura. Por favor, repita la captura."}, Dialogs.Seen)
            Assert.Equal("8410000000011 2|8410000000011 1", Rows(capture, "SELECT Cod_Articulo, Unidades FROM Cap_Prefacturas ORDER BY Orden"))
            Assert.True(f.IsDisposed)
        Finally
            Config.Instance.EvitarCodBarrasContinuos = False
        End Try
    End Sub

    ' The stock of the article in every warehouse; with locations, its locations first.
    <Fact>
    Public Sub ComprobacionStock_ShowsTheLocationsAndTheStockOfEachWarehouse()
        Exec(master, "UPDATE Empresas SET Almacen_Inventario = 1")
        Dim f As frmComprobacionStock = Shown(New frmComprobacionStock)
        Keys(f, "8410000000011", "{Return}")

        Assert.Equal({"Ubicaciones del Artículo: " & vbCrLf & "01-02-1" & vbCrLf}, Dialogs.Seen.Select(Function(s) s.Replace(vbCrLf, vbLf).Replace(vbLf, vbCrLf)))
        Assert.Equal("1 Central 120|2 Tienda Sur 15", Grid(f.grdUbicaciones.DataSource))
    End Sub
    ' The template marked for the device (Lacteos: 1001, 1003) is surveyed in order for a
    ' company; a barcode nobody knows is accepted as the competitor's (frmAviso), and a price
    ' too far from ours (parameter 458, %) is dropped unless confirmed (frmAvisoPVP).
    <Fact>
    Public Sub SondeosPlantillas_SurveyTheTemplatesArticlesInOrder()
        Exec(master, "INSERT INTO Empresas_Parametros_Valores (IdPrm, Valor) VALUES (458, '50')")
        Dialogs.Answer(Sub(pvp) DirectCast(pvp, frmAvisoPVP).cmdCancelar.PerformClick(), Sub(aviso) DirectCast(aviso, frmAviso).cmdAceptar.PerformClick())
        Dim f As frmSondeosPlantillas = Shown(New frmSondeosPlantillas)
        Keys(f, "1", "{Return}")
        Assert.Equal(1, Laser.Scan("8410000000011"))
        Keys(f, "2.00", "{Return}", "0.95", "{Tab}", "{Return}")
        Assert.Equal(1, Laser.Scan("8499999999994"))
        Keys(f, "2.50", "{Return}")

        Assert.Equal("1001 1 0.95 1 1 |1003 1 2.5 0 1 8499999999994", Rows(capture, "SELECT Cod_Articulo, Empresa, Pvp, Prom, Cod_Plantilla, NuevoEAN FROM Cap_Sondeos ORDER BY Orden"))
        Assert.Equal("1001 8499999000011|1003 8499999999994", Rows(master, "SELECT Cod_Articulo, Cod_Barras FROM Articulos_CBarras_Competencia ORDER BY Cod_Articulo"))
        Assert.Equal(2, Dialogs.Seen.Count)
    End Sub

    ' MOV.UBICACIONES, placing a purchase (linked to the ERP's entries, Cap_UbicarEnlazarCompra):
    ' the entry chosen in the list, then from its entry location to a scanned one.
    <Fact>
    Public Sub MovUbicaciones_PlaceAPurchaseFromTheEntryLocation()
        Exec(master, "UPDATE Empresas SET Almacen_Inventario = 1")
        Dialogs.Answer(Sub(place)
                           Keys(place)
                           Laser.Scan("01.02.1..")
                           Laser.Scan("8410000000011")
                           Keys(place, "{Return}", "6", "{Return}")
                           place.Close()
                       End Sub)
        Dim f As frmMovUbicEntrada = Shown(New frmMovUbicEntrada)
        f.cmdAceptar.PerformClick()

        Assert.Equal("1 P E A 01 02 1 8410000000011 6 True 1001 2026 1 77", Rows(capture, "SELECT Cod_Almacen, OrUbic1, OrUbic2, OrUbic3, DstUbic1, DstUbic2, DstUbic3, Cod_Articulo, Unidades, Ubicar, Codigo_Interno, Compra_Cod_Ejercicio, Compra_Cod_Almacen, Compra_Codigo FROM Cap_MovUbicaciones"))
    End Sub

    ' Relocating: from one scanned location to another (labels read "01.02.1..", all five parts),
    ' and the article's locations looked up.
    <Fact>
    Public Sub MovUbicaciones_RelocateAndLookUpTheArticlesLocations()
        Exec(master, "UPDATE Empresas SET Almacen_Inventario = 1; INSERT INTO Almacenes_Ubicaciones_Valores VALUES (1, '01', '03', '2', '', '', 0)")
        Dim f As frmMovUbicaciones_2 = Shown(New frmMovUbicaciones_2 With {.Tag = clsLorvaLia.TipoOpcion.MovReubicar})
        Laser.Scan("01.02.1..")
        Laser.Scan("01.03.2..")
        Laser.Scan("1001")
        Keys(f, "{Return}", "2", "{Return}")
        f.Close()
        Dim c As frmConsultaUbicacion = Shown(New frmConsultaUbicacion)
        Keys(c, "1001", "{Return}")

        Assert.Equal("01.02.1 01.03.2 1001 2 False", Rows(capture, "SELECT OrUbic1 || '.' || OrUbic2 || '.' || OrUbic3, DstUbic1 || '.' || DstUbic2 || '.' || DstUbic3, Cod_Articulo, Unidades, Ubicar FROM Cap_MovUbicaciones"))
        Assert.Equal("01-02-1--", Grid(c.grdUbicaciones.DataSource))
    End Sub

    <Fact>
    Public Sub PrepararPedidos_AddUpTheUnitsOfAnArticleInTheOrder()
        Dim f As frmPrepararPedidoOnline = Shown(New frmPrepararPedidoOnline)
        Keys(f, "900", "{Return}", "1001", "{Return}", "4", "{Return}", "1001", "{Return}", "2", "{Return}")

        Assert.Equal("PDA-0042 900 1001 6", Rows(capture, "SELECT Terminal, Cod_Pedido, Cod_Articulo, Unidades FROM Cap_PrepararPedido_Online"))
    End Sub

    ' The company's inventory warehouse has no row in Almacenes: the menu still loads.
    <Fact>
    Public Sub Menu_LoadsWhenTheInventoryWarehouseIsMissing()
        Exec(master, "UPDATE Empresas SET Almacen_Inventario = 99")
        Dim f As frmMenu = Shown(New frmMenu)
        Assert.True(f.Visible)
    End Sub

    ' CONFIGURACION: the battery and the version shown; 1 sets the company's current warehouse.
    <Fact>
    Public Sub Configuracion_ShowsBatteryAndVersion_AndSetsTheCurrentWarehouse()
        Environment.SetEnvironmentVariable("VELRARA_BATTERY", "15")
        File.WriteAllText(Path.Combine(root, "Alrivan", "LorvaLia.NET", "version.txt"), "2.4.1")
        Dialogs.Answer(Sub(alm) Keys(alm, "{BackSpace}", "2", "{Return}", "5"))
        Dim f As frmMenu_Otros = Shown(New frmMenu_Otros)
        Assert.Equal("Nivel de Batería: 15 %", f.lblBateria.Text)
        Assert.Equal("2.4.1", f.lblVersion.Text)
        Keys(f, "1")

        Assert.Equal("2", Rows(master, "SELECT Almacen_Inventario FROM Empresas"))
    End Sub
End Class
