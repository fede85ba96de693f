-- A small ERP company database, with the tables and columns that 007_PrepSDF and 008_PrepSDFTM
-- read (008's older schema keeps the company settings as columns of Empresas), for the SQL
-- Server stand-in. Company 1, default warehouse 1; article company 1.
CREATE TABLE Empresas (Codigo int NOT NULL, Nombre varchar(50), Almacen_PD int, TER_ControlArticulosProv bit,
  Emp_Articulos int, Emp_Clientes int, Emp_Proveedores int, ProvPadreHijoCap bit)
GO
INSERT INTO Empresas VALUES (1, 'Alrivan Demo', 1, 1, 1, 1, 1, 0)
GO
CREATE TABLE Empresas_Parametros (Id int NOT NULL, Prm_Nombre varchar(50), IdGrupo int, Tipo int, Visible bit, SoloLectura bit,
  ValorDefecto varchar(50), ValorExclusivo bit, ForzarCarga bit, Pwd bit, Runtime bit)
GO
INSERT INTO Empresas_Parametros VALUES (1, 'Emp_Articulos', 1, 0, 1, 0, '', 0, 0, 0, 0);
INSERT INTO Empresas_Parametros VALUES (2, 'Emp_Clientes', 1, 0, 1, 0, '', 0, 0, 0, 0);
INSERT INTO Empresas_Parametros VALUES (3, 'Emp_Proveedores', 1, 0, 1, 0, '', 0, 0, 0, 0);
INSERT INTO Empresas_Parametros VALUES (4, 'ProvPadreHijoCap', 1, 1, 1, 0, '0', 0, 0, 0, 0);
INSERT INTO Empresas_Parametros VALUES (5, 'TER_ControlArticulosProv', 1, 1, 1, 0, '0', 0, 0, 0, 0);
INSERT INTO Empresas_Parametros VALUES (6, 'Cap_TarifaPvpCapturador', 2, 0, 1, 0, '0', 0, 0, 0, 0);
INSERT INTO Empresas_Parametros VALUES (7, 'Cap_TarifaPromCapturador', 2, 0, 1, 0, '0', 0, 0, 0, 0);
INSERT INTO Empresas_Parametros VALUES (8, 'Cap_CargarStockAlmacenes', 2, 0, 1, 0, '', 0, 0, 0, 0);
INSERT INTO Empresas_Parametros VALUES (9, 'Cap_UbicarEnlazarCompra', 2, 1, 1, 0, '0', 0, 0, 0, 0);
INSERT INTO Empresas_Parametros VALUES (10, 'Cap_UbicarEnlazarTraspaso', 2, 1, 1, 0, '0', 0, 0, 0, 0);
INSERT INTO Empresas_Parametros VALUES (11, 'Cap_TraspLecturaEANPedidoAlm', 2, 1, 1, 0, '0', 0, 0, 0, 0);
INSERT INTO Empresas_Parametros VALUES (12, 'Reg_LimiteMaxUnd', 2, 0, 1, 0, '999', 0, 0, 0, 0);
INSERT INTO Empresas_Parametros VALUES (13, 'Cap_OpcionesOcultar', 2, 0, 1, 0, '0', 0, 0, 0, 0);
INSERT INTO Empresas_Parametros VALUES (14, 'Cap_MetodoDevoluciones', 2, 0, 1, 0, '0', 0, 0, 0, 0);
INSERT INTO Empresas_Parametros VALUES (15, 'Cap_OpcArticulosBloqCompra', 2, 1, 1, 0, '0', 0, 0, 0, 0);
INSERT INTO Empresas_Parametros VALUES (16, 'Cap_ModoFocusUbicar', 2, 0, 1, 0, '1', 0, 0, 0, 0)
GO
CREATE TABLE Empresas_Parametros_Valores (Cod_Empresa int NOT NULL, IdPrm int NOT NULL, Valor varchar(50))
GO
INSERT INTO Empresas_Parametros_Valores VALUES (1, 1, '1'); INSERT INTO Empresas_Parametros_Valores VALUES (1, 2, '1');
INSERT INTO Empresas_Parametros_Valores VALUES (1, 3, '1'); INSERT INTO Empresas_Parametros_Valores VALUES (1, 5, '1');
INSERT INTO Empresas_Parametros_Valores VALUES (1, 8, '1,2'); INSERT INTO Empresas_Parametros_Valores VALUES (1, 9, '1');
INSERT INTO Empresas_Parametros_Valores VALUES (1, 10, '1')
GO
CREATE TABLE InvAsistido_Ordenes (Cod_Empresa int, Cod_InvOrden int, Descripcion varchar(50))
GO
INSERT INTO InvAsistido_Ordenes VALUES (1, 5, 'INVENTARIO PASILLO 1')
GO
CREATE TABLE InvAsistido_Ordenes_Articulos_Procesar (Cod_Empresa int, Cod_InvOrden int, Cod_Articulo int)
GO
INSERT INTO InvAsistido_Ordenes_Articulos_Procesar VALUES (1, 5, 1001)
GO
CREATE TABLE Almacenes (Cod_Empresa int, Codigo int, Nombre varchar(50), Tarifa int, TarifaProm int, TipoReposicion int, ControlUbicacion bit,
  Ubic_Compo_1 varchar(20), Ubic_Compo_2 varchar(20), Ubic_Compo_3 varchar(20), Ubic_Compo_4 varchar(20), Ubic_Compo_5 varchar(20),
  Ubic_Ini_Ubic1 varchar(5), Ubic_Ini_Ubic2 varchar(5), Ubic_Ini_Ubic3 varchar(5), Ubic_Ini_Ubic4 varchar(5), Ubic_Ini_Ubic5 varchar(5),
  Ubic_Tras_Ubic1 varchar(5), Ubic_Tras_Ubic2 varchar(5), Ubic_Tras_Ubic3 varchar(5), Ubic_Tras_Ubic4 varchar(5), Ubic_Tras_Ubic5 varchar(5),
  ProhibirPedidosComprasArtCen bit, Cod_GrupoPLU int)
GO
INSERT INTO Almacenes VALUES (1, 1, 'Central', 1, 2, 0, 1, 'Pasillo', 'Estante', 'Altura', '', '', 'P', 'E', 'A', NULL, NULL, 'P', 'E', 'A', NULL, NULL, 0, 1);
INSERT INTO Almacenes VALUES (1, 2, 'Tienda Sur', 1, 2, 1, 0, '', '', '', '', '', NULL, NULL, NULL, NULL, NULL, NULL, NULL, NULL, NULL, NULL, 1, 1)
GO
CREATE TABLE Proveedores (Cod_Empresa int, Codigo int, Nombre varchar(50), Nombre_Comercial varchar(50), Padre int, Bloqueado bit)
GO
INSERT INTO Proveedores VALUES (1, 400, 'Lacteos del Norte SA', 'Lactenor', 0, 0);
INSERT INTO Proveedores VALUES (1, 401, 'Bebidas O''Neill SL', 'ONeill', 400, 0);
INSERT INTO Proveedores VALUES (1, 402, 'Proveedor Bloqueado', '', 0, 1)
GO
CREATE TABLE Clientes (Cod_Empresa int, Codigo int, Nombre varchar(50))
GO
INSERT INTO Clientes VALUES (1, 7, 'Bar Central'); INSERT INTO Clientes VALUES (1, 8, 'Hotel Playa')
GO
CREATE TABLE Articulos (Cod_Empresa int, Codigo int, Descripcion varchar(50), UMedida int, Marca int, Volumen float, Peso float,
  Control_Caducidad bit, MotivoBaja int, UxCaja int, Familia_1 int, Familia_2 int, DiasCadCompras int, TipoRep int, Control_Lotes bit, CualidadX int, CualidadY int)
GO
INSERT INTO Articulos VALUES (1, 1001, 'Leche entera 1L', 1, 3, 1, 1.03, 1, 0, 6, 10, 11, 5, 0, 0, 0, 0);
INSERT INTO Articulos VALUES (1, 1002, 'Agua mineral 1.5L', 1, 4, 1.5, 1.5, 0, 0, 12, 20, 21, 0, 1, 1, 1, 2);
INSERT INTO Articulos VALUES (1, 1003, 'Yogur natural', 2, 3, 0.125, 0.13, 1, 3, 4, 10, 12, 10, 0, 1, 0, 0)
GO
CREATE TABLE Articulos_Tarifas (Cod_Empresa int, Cod_Articulo int, Cod_Tarifa int, Pvp money)
GO
INSERT INTO Articulos_Tarifas VALUES (1, 1001, 1, 0.89); INSERT INTO Articulos_Tarifas VALUES (1, 1001, 2, 0.79);
INSERT INTO Articulos_Tarifas VALUES (1, 1002, 1, 0.55)
GO
CREATE TABLE Articulos_Ref (Cod_Empresa int, Cod_Articulo int, Cod_Prov int, Ref varchar(20), Principal bit)
GO
INSERT INTO Articulos_Ref VALUES (1, 1001, 400, 'LN-1000', 1); INSERT INTO Articulos_Ref VALUES (1, 1002, 401, 'ON-15', 1)
GO
CREATE TABLE Almacen_Articulos (Cod_Empresa int, Cod_Almacen int, Cod_Articulo int, Bloqueo bit, Stock_Actual float, Stock_MiniCompra float)
GO
INSERT INTO Almacen_Articulos VALUES (1, 1, 1001, 0, 120, 0); INSERT INTO Almacen_Articulos VALUES (1, 1, 1002, 1, 30, 6);
INSERT INTO Almacen_Articulos VALUES (1, 2, 1001, 0, 15, 0)
GO
CREATE TABLE Articulos_CBarras (Cod_Empresa int, Cod_Articulo int, Cod_Barras varchar(20), Unidades float, Principal bit, CualidadX int, CualidadY int)
GO
INSERT INTO Articulos_CBarras VALUES (1, 1001, '8410000000011 ', 1, 1, 0, 0); INSERT INTO Articulos_CBarras VALUES (1, 1001, '18410000000018', 6, 0, 0, 0);
INSERT INTO Articulos_CBarras VALUES (1, 1002, '8410000000028', 1, 1, 1, 2); INSERT INTO Articulos_CBarras VALUES (1, 1003, '8410000000035', 1, 1, 0, 0)
GO
CREATE TABLE Articulos_CBarras_Competencia (Cod_Empresa int, Cod_Articulo int, Cod_Barras varchar(20))
GO
INSERT INTO Articulos_CBarras_Competencia VALUES (1, 1001, '8499999000011')
GO
CREATE TABLE Unidades_Medida (Codigo int, Nombre varchar(20))
GO
INSERT INTO Unidades_Medida VALUES (1, 'Unidad'); INSERT INTO Unidades_Medida VALUES (2, 'Pack')
GO
CREATE TABLE Sondeos2_TiposPromociones (Cod_Empresa int, Codigo int, Nombre varchar(50))
GO
INSERT INTO Sondeos2_TiposPromociones VALUES (1, 1, 'Folleto')
GO
CREATE TABLE Sondeos2_Empresas (Cod_Empresa int, Codigo int, Nombre varchar(50))
GO
INSERT INTO Sondeos2_Empresas VALUES (1, 1, 'Competidor Uno')
GO
CREATE TABLE Sondeos2_Plantillas (Cod_Empresa int, Cod_PtllaSondeo int, Nombre varchar(50), PD bit)
GO
INSERT INTO Sondeos2_Plantillas VALUES (1, 1, 'Lacteos', 1)
GO
CREATE TABLE Sondeos2_Plantillas_Lineas (Cod_Empresa int, Cod_PtllaSondeo int, Cod_Articulo int)
GO
INSERT INTO Sondeos2_Plantillas_Lineas VALUES (1, 1, 1001); INSERT INTO Sondeos2_Plantillas_Lineas VALUES (1, 1, 1003)
GO
CREATE TABLE Regularizaciones_Claves (Cod_RegClave int, Descripcion varchar(50), Tipo_Operacion int, Bloqueado bit)
GO
INSERT INTO Regularizaciones_Claves VALUES (1, 'Rotura', 0, 0); INSERT INTO Regularizaciones_Claves VALUES (2, 'Caducado', 0, 0);
INSERT INTO Regularizaciones_Claves VALUES (3, 'Antigua', 1, 1)
GO
CREATE TABLE TPV_Parametros (Cod_Empresa int, Cod_Almacen int, Codigo int, Valor varchar(50), Valor2 varchar(50))
GO
INSERT INTO TPV_Parametros VALUES (1, 1, 300, '21', '5'); INSERT INTO TPV_Parametros VALUES (1, 1, 301, '22', '4');
INSERT INTO TPV_Parametros VALUES (1, 1, 500, 'fuera', '')
GO
CREATE TABLE Balanzas_Articulos (Cod_Empresa int, Cod_GrupoPLU int, Dpto int, Cod_Articulo int, PLU int)
GO
INSERT INTO Balanzas_Articulos VALUES (1, 1, 3, 1003, 45)
GO
CREATE TABLE Almacenes_Ubicaciones_Valores (Cod_Empresa int, Cod_Almacen int, Compo1 varchar(5), Compo2 varchar(5), Compo3 varchar(5), Compo4 varchar(5), Compo5 varchar(5))
GO
INSERT INTO Almacenes_Ubicaciones_Valores VALUES (1, 1, '01', '02', '1', '', '')
GO
CREATE TABLE Almacen_Articulos_Ubic (Cod_Empresa int, Cod_Almacen int, Cod_Articulo int, Ubic1 varchar(5), Ubic2 varchar(5), Ubic3 varchar(5), Ubic4 varchar(5), Ubic5 varchar(5),
  Stock_Actual float, CualidadX int, CualidadY int)
GO
INSERT INTO Almacen_Articulos_Ubic VALUES (1, 1, 1001, '01', '02', '1', '', '', 48, 0, 0)
GO
CREATE TABLE Entradas (Cod_Empresa int, Cod_Ejercicio int, Cod_Almacen int, Codigo int, Proveedor int, Documento varchar(20), Fecha datetime, Hora datetime, UbicarCerrado bit)
GO
INSERT INTO Entradas VALUES (1, 2026, 1, 77, 400, 'ALB-9001', '2026-12-01', '2026-12-01 09:30', 0);
INSERT INTO Entradas VALUES (1, 2026, 1, 78, 401, 'ALB-9002', '2026-12-02', '2026-12-02 09:30', 1)
GO
CREATE TABLE Traspasos (Cod_Empresa int, Cod_Ejercicio int, Alm_Origen int, Alm_Destino int, Codigo int, Fecha datetime, Hora datetime, UbicarCerrado bit)
GO
INSERT INTO Traspasos VALUES (1, 2026, 2, 1, 12, '2026-12-03', '2026-12-03 10:00', 0)
GO
CREATE TABLE Prefacturas_Clientes (Cod_Empresa int, Codigo int, Cod_Cliente int, Pendiente bit, Anulado bit)
GO
INSERT INTO Prefacturas_Clientes VALUES (1, 900, 7, 1, 0); INSERT INTO Prefacturas_Clientes VALUES (1, 901, 8, 0, 0); INSERT INTO Prefacturas_Clientes VALUES (2, 900, 9, 1, 0)
GO
CREATE TABLE Prefacturas_Clientes_Lineas (Cod_Empresa int, Codigo int, Num_Linea int, Cod_Articulo int, CualidadX int, CualidadY int, Pedido float,
  Ubic1 varchar(5), Ubic2 varchar(5), Ubic3 varchar(5), Ubic4 varchar(5), Ubic5 varchar(5))
GO
INSERT INTO Prefacturas_Clientes_Lineas VALUES (1, 900, 1, 1001, 0, 0, 12, '01', '02', '1', '', '');
INSERT INTO Prefacturas_Clientes_Lineas VALUES (1, 900, 2, 1002, 0, 0, 6, '', '', '', '', '');
INSERT INTO Prefacturas_Clientes_Lineas VALUES (1, 901, 1, 1001, 0, 0, 1, '', '', '', '', '')
GO
CREATE TABLE Cualidades (Cod_Empresa int, Codigo int, Nombre varchar(30))
GO
INSERT INTO Cualidades VALUES (1, 1, 'Talla')
GO
CREATE TABLE Cualidades_Des (Cod_Empresa int, Cod_Cualidad int, Codigo int, Nombre varchar(30))
GO
INSERT INTO Cualidades_Des VALUES (1, 1, 2, 'M')
GO
