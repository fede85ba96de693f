' Builds a SQLite database file from a SQL Server company database, zips it, and exits; all of
' this runs once, when the form is first shown. frmMain_Shown reads the exchange folder from an
' ini file, the server connection settings and the emp:, alm: and inv: command-line arguments. It
' then calls CrearDatabase to recreate an empty file with a fixed schema and reads company
' parameters through DevParametroEmpresa into private fields. Next it calls Cargar once per stage;
' each call empties one SQLite table, counts and reads the matching server rows (or local text
' files), and inserts them inside one SQLite transaction. Later stages read fields set by earlier
' ones: Cargar(Empresa) sets intAlmacenPD, and Cargar(Almacen) may set the tariff codes that the
' article query uses, so the call order matters. Finally both connections are closed, and the
' per-machine file is copied to a fixed shared name and packed into a zip archive.
Imports System.IO
Imports Ionic.Zip
Imports System.Data.SqlClient

''' <summary>
''' All working state lives in private fields of the form, and frmMain_Shown keeps both conServer
''' and conLorvaLia open across every Cargar call after CrearDatabase returns. Cargar and
''' DevParametroEmpresa depend on that: neither opens a connection itself.
''' </summary>
Public Class frmMain
    ''' <summary>
    ''' Each member selects one table transfer in Cargar. For most members there is a matching case
    ''' in each of Cargar's Select Case blocks (delete, count, select, insert), so a new member
    ''' needs a case in every block; EANChkProv instead reads files and has no count or select case.
    ''' </summary>
    Public Enum Opciones
        UnidadMedida = 0
        Almacen = 1
        Empresa = 2
        Articulo = 3
        Proveedor = 4
        ArticulosCBarras = 5
        Clientes = 6
        SondeosTipoPromocion = 7
        SondeosEmpresas = 8
        ArticulosRef = 9
        ClavesRegularizacion = 10
        EANChkProv = 11
        EANCompetencia = 12
        SondeoPlantillas = 13
        SondeoPlantillasLineas = 14
        EmpresasParametros = 15
        EmpresasParametrosValores = 16
        TPVParametros = 17
        BalanzasArticulos = 18
        AlmacenUbicaciones = 19
        AlmacenArticulosUbic = 20
        AlmacenArticulos = 21
        UbicarEnlazarCompra = 22
        UbicarEnlazarTraspaso = 23
        Prefacturas_Clientes = 24
    End Enum
    ''' <summary>
    ''' Declared as Object, so every call on it (CreateFile, Open, Close, State, BeginTransaction)
    ''' is resolved at run time; Cargar casts the transaction it returns back to SQLiteTransaction.
    ''' CrearDatabase opens and closes it once, and frmMain_Shown then reopens it with the same Data
    ''' Source for all the loads.
    ''' </summary>
    Private conLorvaLia As Object = New SQLite.SQLiteConnection
    ''' <summary>
    ''' Its connection string is built in frmMain_Shown and it is opened only after CrearDatabase
    ''' succeeds; every server query in DevParametroEmpresa and Cargar runs on this one connection.
    ''' </summary>
    Private conServer As New SqlConnection
    ''' <summary>
    ''' Price-list codes for the Pvp and PvpP columns of the article query. frmMain_Shown fills them
    ''' from company parameters, and Cargar(Almacen) replaces a 0 with the default warehouse's
    ''' Tarifa and TarifaProm, so a nonzero parameter always wins.
    ''' </summary>
    Private intTarifa As Integer
    Private intTarifaP As Integer
    ''' <summary>
    ''' Default warehouse code, set only when Cargar(Empresa) reads the company's Almacen_PD. It is
    ''' 0 until then, so the Almacen, Articulo, TPVParametros and BalanzasArticulos loads must run
    ''' after Empresa.
    ''' </summary>
    Private intAlmacenPD As Integer
    ''' <summary>
    ''' When true, the article query joins the principal supplier reference to fill Cod_Prov; when
    ''' false, every article is written with Cod_Prov 0.
    ''' </summary>
    Private bolControlArticuloProv As Boolean
    ''' <summary>
    ''' Each of these two switches decides both whether frmMain_Shown runs the Entradas or Traspasos
    ''' stage and whether Cargar builds that stage's delete, count, select and insert statements.
    ''' </summary>
    Private bolUbicarEnlazarCompra As Boolean
    Private bolUbicarEnlazarTraspaso As Boolean
    ''' <summary>
    ''' Holds the exchange Data folder for a few lines of frmMain_Shown. After that it holds the
    ''' full path of the per-machine SQLite file that CrearDatabase recreates and Cargar fills.
    ''' </summary>
    Private strPathDB As String
    ''' <summary>
    ''' Warehouse given by the alm: argument. Only the Entradas and Traspasos loads filter on it,
    ''' and it stays 0 when the argument is absent.
    ''' </summary>
    Private intAlmacen As Integer = 0
    ''' <summary>
    ''' Company given by emp:, used by most filters. intEmpArt, intEmpCli and intEmpProv are the
    ''' company codes whose articles, clients and suppliers are read; they come from parameters and
    ''' are 0 when DevParametroEmpresa finds no value.
    ''' </summary>
    Private intEmpresa As Integer = 0
    Private intEmpArt As Integer = 0
    Private intEmpCli As Integer = 0
    Private intEmpProv As Integer = 0
    ''' <summary>
    ''' When true, every supplier is written with Padre 0 instead of its server value.
    ''' </summary>
    Private bolProvPadreHijoCap As Boolean = False
    Private intInvOrden As Integer
    ''' <summary>
    ''' Raw value of Cap_CargarStockAlmacenes, pasted unchanged into an IN (...) list. For example,
    ''' "1,3" gives Cod_Almacen IN (1,3); an empty value skips the Almacen_Articulos stage entirely.
    ''' </summary>
    Private strAlmacenesStock As String

    'Private Devuelve el valor de un parámetro de la empresa seleccionada
    Private Function DevParametroEmpresa(ByVal intEmpresa As Integer, ByVal strParam As String) As String
        ' Reads one value by name for the given company through the join of values to parameter
        ' definitions; only the first row is read, and with no match the function keeps
        ' String.Empty. The name is trimmed and sent as a SQL parameter, while the company code is
        ' concatenated as a number. Callers wrap the result in Val, so a missing or non-numeric
        ' value becomes 0; conServer must already be open.
        Dim comComand As SqlCommand = Nothing
        Dim dreReader As SqlDataReader = Nothing
        Dim strSql As String
        DevParametroEmpresa = String.Empty
        strSql = "SELECT a.Valor " & _
        "FROM Empresas_Parametros_Valores a " & _
        "INNER JOIN Empresas_Parametros b " & _
        "ON a.IdPrm = b.Id " & _
        "WHERE a.Cod_Empresa =" & intEmpresa & " AND b.Prm_Nombre = @Prm_Nombre"
        comComand = New SqlCommand(strSql, conServer)
        comComand.Parameters.AddWithValue("@Prm_Nombre", strParam.Trim)
        dreReader = comComand.ExecuteReader
        If dreReader.Read Then DevParametroEmpresa = CType(dreReader.Item("Valor"), String)
        ' The reader is closed before returning because frmMain_Shown calls this several times in
        ' a row on the same SqlConnection, which by default allows only one open reader at a time.
        dreReader.Close()
        dreReader = Nothing
        comComand = Nothing
    End Function

    'Private Crea la base de datos para TER_L2
    Private Function CrearDatabase() As Boolean
        Dim comComand As SQLite.SQLiteCommand = Nothing
        ' Returns True only after every table and index below has been created. The file is
        ' rebuilt from nothing on every run, so no data carries over from a previous run.
        CrearDatabase = False
        Try
            Dim strSql As String

            'Elimino la base de datos para que no dé problemas y la creo de nuevo
            If File.Exists(strPathDB) Then
                'Borro solo el fichero utilizado para transferir los datos
                File.Delete(strPathDB)
            End If

            'Creo la base de datos
            conLorvaLia.CreateFile(strPathDB)

            ' CreateFile leaves an empty database file; the connection is then pointed at that
            ' file and opened, so the DDL below runs against it.
            conLorvaLia.ConnectionString = "Data Source=" & strPathDB
            conLorvaLia.Open()

            ' lblI names the table being created. Refresh repaints the label at once, because this
            ' work runs on the UI thread without returning to the message loop.
            lblI.Text = "Creando Tabla Articulos"
            lblI.Refresh()

            ' The column types use SQL Server spellings; SQLite accepts any type name and stores
            ' values by type affinity, so the [money] and [bit] columns hold plain numbers. Each
            ' Cargar INSERT lists its columns by name, and the primary key on Codigo makes a
            ' repeated article code fail its insert.
            strSql = "CREATE TABLE [Articulos] ( " & _
                       "[Codigo] [int] NOT NULL CONSTRAINT [DF_Cap_Articulos_Codigo] DEFAULT (0), " & _
                       "[Nombre] [nvarchar] (60) NOT NULL CONSTRAINT [DF_Cap_Articulos_Nombre] DEFAULT (''), " & _
                       "[UMedida] [smallint] NOT NULL CONSTRAINT [DF_Cap_Articulos_UMedida] DEFAULT (0), " & _
                       "[Volumen] [money] NOT NULL CONSTRAINT [DF_Cap_Articulos_Volumen] DEFAULT (0), " & _
                       "[Peso] [money] NOT NULL CONSTRAINT [DF_Cap_Articulos_Peso] DEFAULT (0), " & _
                       "[Control_Caducidad] [bit] NOT NULL CONSTRAINT [DF_Cap_Articulos_Control_Caducidad] DEFAULT (0), " & _
                       "[MotivoBaja] [smallint] NOT NULL CONSTRAINT [DF_Cap_Articulos_MotivoBaja] DEFAULT (0), " & _
                       "[Pvp] [money] NOT NULL CONSTRAINT [DF_Cap_Articulos_Pvp] DEFAULT (0), " & _
                       "[PvpP] [money] NOT NULL CONSTRAINT [DF_Cap_Articulos_PvpP] DEFAULT (0), " & _
                       "[Bloqueo] [bit] NOT NULL CONSTRAINT [DF_Cap_Articulos_Bloqueo] DEFAULT (0), " & _
                       "[Cod_Prov] [int] NOT NULL CONSTRAINT [DF_Cap_Articulos_Cod_Prov] DEFAULT (0), " & _
                       "[UxCaja] [int] NOT NULL CONSTRAINT [DF_Cap_Articulos_UxCaja] DEFAULT (0), " & _
                       "[Stock] [money] NOT NULL CONSTRAINT [DF_Cap_Articulos_Stock] DEFAULT (0), " & _
                       "[Marca] [smallint] NOT NULL CONSTRAINT [DF_Cap_Articulos_Marca] DEFAULT (0), " & _
                       "[Familia_1] [smallint] NOT NULL CONSTRAINT [DF_Cap_Articulos_Familia_1] DEFAULT (0), " & _
                       "[Familia_2] [smallint] NOT NULL CONSTRAINT [DF_Cap_Articulos_Familia_2] DEFAULT (0), " & _
                       "[DiasCadCompras] [smallint] NOT NULL CONSTRAINT [DF_Cap_Articulos_DiasCadCompras] DEFAULT (0), " & _
                       "[InvAsignado] [bit] NOT NULL CONSTRAINT [DF_Cap_Articulos_InvAsignado] DEFAULT (0), " & _
                       "[TipoRep] [tinyint] NOT NULL CONSTRAINT [DF_Cap_Articulos_TipoRep] DEFAULT (0), " & _
                       "[Control_Lotes] [bit] NOT NULL CONSTRAINT [DF_Cap_Articulos_Control_Lotes] DEFAULT (0), " & _
                       "CONSTRAINT [PK_Cap_Articulos] PRIMARY KEY (Codigo))"

            ' One command object is created here and reused for every later statement by changing
            ' only CommandText; the Finally block disposes it whether creation succeeds or fails.
            comComand = New SQLite.SQLiteCommand(strSql, conLorvaLia)


            'Creo la tabla Articulos
            comComand.ExecuteNonQuery()

            lblI.Text = "Creando Tabla Articulos_CBarras"
            lblI.Refresh()

            ' The UNIQUE constraint allows each barcode only once. Cargar trims codes before
            ' inserting, so two server codes that differ only by surrounding spaces collide here.
            strSql = "CREATE TABLE [Articulos_CBarras] ( " & _
                       "[Cod_Articulo] [int] NOT NULL CONSTRAINT [DF_Cap_Articulos_CBarras_Cod_Articulo] DEFAULT (0), " & _
                       "[Cod_Barras] [nvarchar] (20) NOT NULL CONSTRAINT [DF_Cap_Articulos_CBarras_Cod_Barras] DEFAULT (''), " & _
                       "[Unidades] [int] NOT NULL CONSTRAINT [DF_Cap_Articulos_CBarras_Unidades] DEFAULT (0), " & _
                       "[Principal] [bit] NOT NULL CONSTRAINT [DF_Cap_Articulos_CBarras_Principal] DEFAULT (0), " & _
                       "CONSTRAINT [IX_Cap_Articulos_CBarras] UNIQUE (Cod_Barras))"

            comComand.CommandText = strSql
            comComand.ExecuteNonQuery()

            ' A separate index serves lookups of all barcodes of one article, since the unique
            ' constraint indexes only Cod_Barras.
            strSql = "CREATE INDEX IX_Articulos_CBarras_Cod_Articulo ON Articulos_CBarras (Cod_Articulo);"
            comComand.CommandText = strSql
            comComand.ExecuteNonQuery()

            ' Same shape as Articulos_CBarras without Unidades and Principal, and with its own
            ' unique barcode rule; the EANCompetencia load fills it.
            strSql = "CREATE TABLE [Articulos_CBarras_Competencia] ( " & _
                       "[Cod_Articulo] [int] NOT NULL CONSTRAINT [DF_Cap_Articulos_CBarras_Cod_Articulo] DEFAULT (0), " & _
                       "[Cod_Barras] [nvarchar] (20) NOT NULL CONSTRAINT [DF_Cap_Articulos_CBarras_Cod_Barras] DEFAULT (''), " & _
                       "CONSTRAINT [IX_Cap_Articulos_CBarras_Competencia] UNIQUE (Cod_Barras))"

            comComand.CommandText = strSql
            comComand.ExecuteNonQuery()


            lblI.Text = "Creando Tabla Unidades_Medida"
            lblI.Refresh()

            ' Units of measure have no company column; the Unidades_Medida load copies the whole
            ' server table.
            strSql = "CREATE TABLE [Unidades_Medida] ( " & _
                       "[Codigo] [smallint] NOT NULL CONSTRAINT [DF_Unidades_Medida_Codigo] DEFAULT (0), " & _
                       "[Nombre] [nvarchar] (20) NOT NULL CONSTRAINT [DF_Unidades_Medida_Nombre] DEFAULT (''), " & _
                       "CONSTRAINT [PK_Unidades_Medida] PRIMARY KEY (Codigo))"

            comComand.CommandText = strSql
            comComand.ExecuteNonQuery()

            lblI.Text = "Creando Tabla Proveedores"
            lblI.Refresh()

            ' Padre holds a parent supplier code, written as 0 for every supplier when
            ' ProvPadreHijoCap is on.
            strSql = "CREATE TABLE [Proveedores] ( " & _
                       "[Codigo] [int] NOT NULL CONSTRAINT [DF_Cap_Proveedores_Codigo] DEFAULT (0), " & _
                       "[Nombre] [nvarchar] (100) NOT NULL CONSTRAINT [DF_Cap_Proveedores_Nombre] DEFAULT (''), " & _
                       "[Nombre_Comercial] [nvarchar] (100) NOT NULL CONSTRAINT [DF_Cap_Proveedores_Nombre_Comercial] DEFAULT (''), " & _
                       "[Padre] [int] NOT NULL CONSTRAINT [DF_Cap_Proveedores_Padre] DEFAULT (0), " & _
                       "CONSTRAINT [PK_Cap_Proveedores] PRIMARY KEY (Codigo))"


            comComand.CommandText = strSql
            comComand.ExecuteNonQuery()

            lblI.Text = "Creando Tabla Clientes"
            lblI.Refresh()

            ' Only code and name are kept for clients, read from the company in intEmpCli.
            strSql = "CREATE TABLE [Clientes] ( " & _
                       "[Codigo] [int] NOT NULL CONSTRAINT [DF_Clientes_Codigo] DEFAULT (0), " & _
                       "[Nombre] [nvarchar] (100) NOT NULL CONSTRAINT [DF_Clientes_Nombre] DEFAULT (''), " & _
                       "CONSTRAINT [PK_Clientes] PRIMARY KEY (Codigo))"


            comComand.CommandText = strSql
            comComand.ExecuteNonQuery()


            lblI.Text = "Creando Tabla Almacenes"
            lblI.Refresh()

            ' The Ubic_Compo_n columns name up to five location components, and Ubic_Ini and
            ' Ubic_Tras each hold one five-character value per component. The Almacen query maps
            ' NULL server values to '' with ISNULL before they reach SqlTexto.
            strSql = "CREATE TABLE [Almacenes] ( " & _
                        "[Codigo] [smallint] NOT NULL CONSTRAINT [DF_Almacenes_Codigo] DEFAULT (0), " & _
                        "[Nombre] [nvarchar] (50) NOT NULL CONSTRAINT [DF_Almacenes_Nombre] DEFAULT (''), " & _
                        "[TipoReposicion] [tinyint] NOT NULL CONSTRAINT [DF_Almacenes_TipoReposicion] DEFAULT (0), " & _
                        "[ControlUbicacion] [bit] NOT NULL CONSTRAINT [DF_Almacenes_ControlUbicacion] DEFAULT (0), " & _
                         "[Ubic_Compo_1] [nvarchar] (50) NOT NULL CONSTRAINT [DF_Almacenes_Ubic_Compo_1] DEFAULT (''), " & _
                        "[Ubic_Compo_2] [nvarchar] (50) NOT NULL CONSTRAINT [DF_Almacenes_Ubic_Compo_2] DEFAULT (''), " & _
                        "[Ubic_Compo_3] [nvarchar] (50) NOT NULL CONSTRAINT [DF_Almacenes_Ubic_Compo_3] DEFAULT (''), " & _
                        "[Ubic_Compo_4] [nvarchar] (50) NOT NULL CONSTRAINT [DF_Almacenes_Ubic_Compo_4] DEFAULT (''), " & _
                        "[Ubic_Compo_5] [nvarchar] (50) NOT NULL CONSTRAINT [DF_Almacenes_Ubic_Compo_5] DEFAULT (''), " & _
                        "[Ubic_Ini_Ubic1] [nvarchar] (5) NOT NULL CONSTRAINT [DF_Almacenes_Ubic_Ini_Ubic1] DEFAULT (''), " & _
                        "[Ubic_Ini_Ubic2] [nvarchar] (5) NOT NULL CONSTRAINT [DF_Almacenes_Ubic_Ini_Ubic2] DEFAULT (''), " & _
                        "[Ubic_Ini_Ubic3] [nvarchar] (5) NOT NULL CONSTRAINT [DF_Almacenes_Ubic_Ini_Ubic3] DEFAULT (''), " & _
                        "[Ubic_Ini_Ubic4] [nvarchar] (5) NOT NULL CONSTRAINT [DF_Almacenes_Ubic_Ini_Ubic4] DEFAULT (''), " & _
                        "[Ubic_Ini_Ubic5] [nvarchar] (5) NOT NULL CONSTRAINT [DF_Almacenes_Ubic_Ini_Ubic5] DEFAULT (''), " & _
                        "[Ubic_Tras_Ubic1] [nvarchar] (5) NOT NULL CONSTRAINT [DF_Almacenes_Ubic_Tras_Ubic1] DEFAULT (''), " & _
                        "[Ubic_Tras_Ubic2] [nvarchar] (5) NOT NULL CONSTRAINT [DF_Almacenes_Ubic_Tras_Ubic2] DEFAULT (''), " & _
                        "[Ubic_Tras_Ubic3] [nvarchar] (5) NOT NULL CONSTRAINT [DF_Almacenes_Ubic_Tras_Ubic3] DEFAULT (''), " & _
                        "[Ubic_Tras_Ubic4] [nvarchar] (5) NOT NULL CONSTRAINT [DF_Almacenes_Ubic_Tras_Ubic4] DEFAULT (''), " & _
                        "[Ubic_Tras_Ubic5] [nvarchar] (5) NOT NULL CONSTRAINT [DF_Almacenes_Ubic_Tras_Ubic5] DEFAULT (''), " & _
                        "[ProhibirPedidosComprasArtCen] [bit] NOT NULL CONSTRAINT [DF_Almacenes_ProhibirPedidosComprasArtCen] DEFAULT (0), " & _
                        "CONSTRAINT [PK_Almacenes] PRIMARY KEY (Codigo))"

            comComand.CommandText = strSql
            comComand.ExecuteNonQuery()


            lblI.Text = "Creando Tabla Empresas"
            lblI.Refresh()

            ' There is no primary key here; Cargar inserts one row for the selected company.
            ' Almacen_Inventario is not in Cargar's INSERT, so it keeps its default 0.
            strSql = "CREATE TABLE [Empresas] ( " & _
                       "[Codigo] [smallint] NOT NULL CONSTRAINT [DF_Empresas_Codigo] DEFAULT (0), " & _
                       "[Almacen_PD] [int] NOT NULL CONSTRAINT [DF_Empresas_Almacen_PD] DEFAULT (0), " & _
                       "[TER_ControlArticulosProv] [bit] NOT NULL CONSTRAINT [DF_Empresas_TER_ControlArticulosProv] DEFAULT (0), " & _
                       "[NombInvAsis] [nvarchar] (100) NOT NULL CONSTRAINT [DF_Empresas_NombInvAsis] DEFAULT (''), " & _
                       "[Cod_InvOrden] [int] NOT NULL CONSTRAINT [DF_Empresas_Cod_InvOrden] DEFAULT (0), " & _
                       "[Almacen_Inventario] [int] NOT NULL CONSTRAINT [DF_Empresas_Almacen_Inventario] DEFAULT (0))"


            comComand.CommandText = strSql
            comComand.ExecuteNonQuery()


            lblI.Text = "Creando Tabla Sondeos2_TiposPromociones"
            lblI.Refresh()

            ' The four Sondeos2 tables below keep only the columns the loads copy. They have no
            ' keys, and each is filled for the selected company.
            strSql = "CREATE TABLE [Sondeos2_TiposPromociones] ( " & _
                       "[Codigo] [tinyint] NOT NULL CONSTRAINT [DF_Sondeos2_TiposPromociones_Codigo] DEFAULT (0), " & _
                       "[Nombre] [varchar] (30) NOT NULL CONSTRAINT [DF_Sondeos2_TiposPromociones_Nombre] DEFAULT (''))"


            comComand.CommandText = strSql
            comComand.ExecuteNonQuery()

            lblI.Text = "Creando Tabla Sondeos2_Empresas"
            lblI.Refresh()

            strSql = "CREATE TABLE [Sondeos2_Empresas] ( " & _
                       "[Codigo] [tinyint] NOT NULL CONSTRAINT [DF_Sondeos2_Empresas_Codigo] DEFAULT (0), " & _
                       "[Nombre] [varchar] (50) NOT NULL CONSTRAINT [DF_Sondeos2_Empresas_Nombre] DEFAULT (''))"


            comComand.CommandText = strSql
            comComand.ExecuteNonQuery()


            lblI.Text = "Creando Tabla Sondeos2_Plantillas"
            lblI.Refresh()

            ' PD is written as 1 or 0 by an explicit branch in Cargar rather than by converting
            ' the server value.
            strSql = "CREATE TABLE [Sondeos2_Plantillas] ( " & _
                       "[Cod_PtllaSondeo] [int] NOT NULL CONSTRAINT [DF_Sondeos2_Plantillas_Cod_PtllaSondeo] DEFAULT (0), " & _
                       "[Nombre] [varchar] (100) NOT NULL CONSTRAINT [DF_Sondeos2_Plantillas_Nombre] DEFAULT (''), " & _
                       "[PD] [bit] NOT NULL CONSTRAINT [DF_Sondeos2_Plantillas_PD] DEFAULT (0))"


            comComand.CommandText = strSql
            comComand.ExecuteNonQuery()


            lblI.Text = "Creando Tabla Sondeos2_Plantillas_Lineas"
            lblI.Refresh()

            strSql = "CREATE TABLE [Sondeos2_Plantillas_Lineas] ( " & _
                       "[Cod_PtllaSondeo] [int] NOT NULL CONSTRAINT [DF_Sondeos2_Plantillas_Lineas_Cod_PtllaSondeo] DEFAULT (0), " & _
                       "[Cod_Articulo] [int] NOT NULL CONSTRAINT [DF_Sondeos2_Plantillas_Lineas_Cod_Articulo] DEFAULT (0))"


            comComand.CommandText = strSql
            comComand.ExecuteNonQuery()


            lblI.Text = "Creando Tabla Articulos_Ref"
            lblI.Refresh()

            ' Several references per article and supplier are allowed. The index on Cod_Articulo
            ' below serves per-article lookups; Principal marks the reference the article query
            ' takes its supplier from.
            strSql = "CREATE TABLE [Articulos_Ref] ( " & _
                       "[Cod_Articulo] [int] NOT NULL CONSTRAINT [DF_Articulos_Ref_Cod_Articulo] DEFAULT (0), " & _
                       "[Cod_Prov] [int] NOT NULL CONSTRAINT [DF_Cap_Articulos_Ref_Cod_Prov] DEFAULT (0), " & _
                       "[Ref] [nvarchar](20) NOT NULL CONSTRAINT [DF_Articulos_Ref_Ref] DEFAULT ('')," & _
                       " [Principal] [bit] NOT NULL CONSTRAINT [DF_Articulos_Ref_Principal] DEFAULT(0))"


            comComand.CommandText = strSql
            comComand.ExecuteNonQuery()

            strSql = "CREATE INDEX [IX_Cap_Articulos_Ref] ON Articulos_Ref (Cod_Articulo)"

            comComand.CommandText = strSql
            comComand.ExecuteNonQuery()

            lblI.Text = "Creando Tabla Claves Regularizaciones"
            lblI.Refresh()

            ' Codigo receives Cod_RegClave from the server's Regularizaciones_Claves.
            ' Tipo_Operacion is a single bit per key.
            strSql = "CREATE TABLE [Claves] ( " & _
                       "[Codigo] [int] NOT NULL CONSTRAINT [DF_Claves_Codigo] DEFAULT (0), " & _
                       "[Descripcion] [nvarchar] (30) NOT NULL CONSTRAINT [DF_Claves_Descripcion] DEFAULT (''), " & _
                       "[Tipo_Operacion] [bit] NOT NULL CONSTRAINT [DF_Claves_Tipo_Operacion] DEFAULT (0), " & _
                       "CONSTRAINT [PK_Claves] PRIMARY KEY (Codigo))"


            comComand.CommandText = strSql
            comComand.ExecuteNonQuery()

            lblI.Text = "Creando Tabla EANChkProv"
            lblI.Refresh()

            ' Rows come from text files in the eanchkprov folder, not from the server. The index
            ' below is on EANProv, the second field of each file line.
            strSql = "CREATE TABLE [EANChkProv] ( " & _
                       "[Cod_Barras] [nvarchar] (20) NOT NULL CONSTRAINT [DF_Cap_EANChkProv_Cod_Barras] DEFAULT (''), " & _
                       "[EANProv] [nvarchar] (20) NOT NULL CONSTRAINT [DF_Cap_EANChkProv_EANProv] DEFAULT (''))"


            comComand.CommandText = strSql
            comComand.ExecuteNonQuery()

            strSql = "CREATE INDEX [IX_EANChkProv] ON EANChkProv (EANProv)"

            comComand.CommandText = strSql
            comComand.ExecuteNonQuery()

            lblI.Text = "Creando Tabla Empresas_Parametros"
            lblI.Refresh()

            ' Mirrors the server parameter definitions. Cargar reads them with SELECT * and picks
            ' columns by name, so the server table must have at least these columns.
            strSql = "CREATE TABLE [Empresas_Parametros]( " & _
                            "[Id] [int] NOT NULL CONSTRAINT [DF_Empresas_Parametros_Id] DEFAULT (0), " & _
                            "[Prm_Nombre] [varchar](50) NOT NULL CONSTRAINT [DF_Empresas_Parametros_Prm_Nombre] DEFAULT (''), " & _
                            "[IdGrupo] [smallint] NOT NULL CONSTRAINT [DF_Empresas_Parametros_IdGrupo] DEFAULT (0), " & _
                            "[Tipo] [tinyint] NOT NULL CONSTRAINT [DF_Empresas_Parametros_Tipo] DEFAULT (0), " & _
                            "[Visible] [bit] NOT NULL CONSTRAINT [DF_Empresas_Parametros_Visible] DEFAULT (0), " & _
                            "[SoloLectura] [bit] NOT NULL CONSTRAINT [DF_Empresas_Parametros_SoloLectura] DEFAULT (0), " & _
                            "[ValorDefecto] [varchar](255) NOT NULL CONSTRAINT [DF_Empresas_Parametros_ValorDefecto] DEFAULT (''), " & _
                            "[ValorExclusivo] [bit] NOT NULL CONSTRAINT [DF_Empresas_Parametros_ValorExclusivo] DEFAULT (0), " & _
                            "[ForzarCarga] [bit] NOT NULL CONSTRAINT [DF_Empresas_Parametros_ForzarCarga] DEFAULT (0), " & _
                            "[Pwd] [bit] NOT NULL CONSTRAINT [DF_Empresas_Parametros_Pwd] DEFAULT (0), " & _
                            "[Runtime] [bit] NOT NULL CONSTRAINT [DF_Empresas_Parametros_Runtime] DEFAULT (0))"

            comComand.CommandText = strSql
            comComand.ExecuteNonQuery()

            lblI.Text = "Creando Tabla Empresas_Parametros_Valores"
            lblI.Refresh()

            ' Only the selected company's values are copied, keyed by IdPrm; no company column is
            ' kept.
            strSql = "CREATE TABLE [Empresas_Parametros_Valores]( " & _
                        "[IdPrm] [int] NOT NULL CONSTRAINT [DF_Empresas_Parametros_IdPrm] DEFAULT (0), " & _
                        "[Valor] [varchar](2000) NOT NULL CONSTRAINT [DF_Empresas_Parametros_Valor] DEFAULT (''))"

            comComand.CommandText = strSql
            comComand.ExecuteNonQuery()

            lblI.Text = "Creando Tabla TPV_Parametros"
            lblI.Refresh()

            ' Holds only codes 300 to 320 of the default warehouse, as filtered in Cargar.
            strSql = "CREATE TABLE [TPV_Parametros]( " & _
                        "[Codigo] [int] NOT NULL CONSTRAINT [DF_TPV_Parametros_Codigo] DEFAULT (0), " & _
                        "[Valor] [varchar](100) NOT NULL CONSTRAINT [DF_TPV_Parametros_Valor] DEFAULT (''), " & _
                        "[Valor2] [varchar](100) NOT NULL CONSTRAINT [DF_TPV_Parametros_Valor2] DEFAULT (''))"

            comComand.CommandText = strSql
            comComand.ExecuteNonQuery()

            lblI.Text = "Creando Tabla Balanzas_Articulos"
            lblI.Refresh()

            ' Holds the PLU rows of the default warehouse's PLU group.
            strSql = "CREATE TABLE [Balanzas_Articulos]( " & _
                        "[Dpto] [int] NOT NULL CONSTRAINT [DF_Balanzas_Articulos_Dpto] DEFAULT (0), " & _
                        "[Cod_Articulo] [int] NOT NULL CONSTRAINT [DF_Balanzas_Articulos_Cod_Articulo] DEFAULT (0), " & _
                        "[PLU] [int] NOT NULL CONSTRAINT [DF_Balanzas_Articulos_PLU] DEFAULT (0))"

            comComand.CommandText = strSql
            comComand.ExecuteNonQuery()

            lblI.Text = "Creando Tabla Ubicaciones"
            lblI.Refresh()

            ' Each row is one combination of up to five component values for a warehouse.
            ' ControlStock is not written by Cargar and keeps its default 0.
            strSql = "CREATE TABLE [Almacenes_Ubicaciones_Valores] ( " & _
                      "[Cod_Almacen] [smallint] NOT NULL CONSTRAINT [DF_Almacenes_Ubicaciones_Valores_Cod_Almacen] DEFAULT (0), " & _
                      "[Compo1] [nvarchar] (5) NOT NULL CONSTRAINT [DF_Almacenes_Ubicaciones_Valores_Compo1] DEFAULT (''), " & _
                      "[Compo2] [nvarchar] (5) NOT NULL CONSTRAINT [DF_Almacenes_Ubicaciones_Valores_Compo2] DEFAULT (''), " & _
                      "[Compo3] [nvarchar] (5) NOT NULL CONSTRAINT [DF_Almacenes_Ubicaciones_Valores_Compo3] DEFAULT (''), " & _
                      "[Compo4] [nvarchar] (5) NOT NULL CONSTRAINT [DF_Almacenes_Ubicaciones_Valores_Compo4] DEFAULT (''), " & _
                      "[Compo5] [nvarchar] (5) NOT NULL CONSTRAINT [DF_Almacenes_Ubicaciones_Valores_Compo5] DEFAULT (''), " & _
                      "[ControlStock] [bit] NOT NULL CONSTRAINT [DF_Almacenes_Ubicaciones_Valores_ControlStock] DEFAULT (0))"


            comComand.CommandText = strSql
            comComand.ExecuteNonQuery()

            lblI.Text = "Creando Tabla Ubic. Artic."
            lblI.Refresh()


            ' Stock per warehouse, article and five-part location. The composite index below
            ' matches the (Cod_Almacen, Cod_Articulo) order in which Cargar reads the rows.
            strSql = "CREATE TABLE [Almacen_Articulos_Ubic] ( " & _
                      "[Cod_Almacen] [smallint] NOT NULL CONSTRAINT [Almacen_Articulos_Ubic_Cod_Almacen] DEFAULT (0), " & _
                      "[Cod_Articulo] [int] NOT NULL CONSTRAINT [Almacen_Articulos_Ubic_Cod_Articulo] DEFAULT (0), " & _
                      "[Ubic1] [nvarchar] (5) NOT NULL CONSTRAINT [Almacen_Articulos_Ubic_Valores_Ubic1] DEFAULT (''), " & _
                      "[Ubic2] [nvarchar] (5) NOT NULL CONSTRAINT [Almacen_Articulos_Ubic_Valores_Ubic2] DEFAULT (''), " & _
                      "[Ubic3] [nvarchar] (5) NOT NULL CONSTRAINT [Almacen_Articulos_Ubic_Valores_Ubic3] DEFAULT (''), " & _
                      "[Ubic4] [nvarchar] (5) NOT NULL CONSTRAINT [Almacen_Articulos_Ubic_Valores_Ubic4] DEFAULT (''), " & _
                      "[Ubic5] [nvarchar] (5) NOT NULL CONSTRAINT [Almacen_Articulos_Ubic_Valores_Ubic5] DEFAULT (''), " & _
                      "[Stock_Actual] [money] NOT NULL CONSTRAINT [Almacen_Articulos_Ubic_Stock_Actual] DEFAULT (0))"


            comComand.CommandText = strSql
            comComand.ExecuteNonQuery()

            strSql = "CREATE INDEX [IX_Almacen_Articulos_Ubic] ON Almacen_Articulos_Ubic (Cod_Almacen, Cod_Articulo)"

            comComand.CommandText = strSql
            comComand.ExecuteNonQuery()


            lblI.Text = "Creando Tabla Almacen_Articulos"
            lblI.Refresh()

            ' Filled only when Cap_CargarStockAlmacenes lists warehouses. Stock_Actual receives
            ' the server's Stock_Actual plus Stock_MiniCompra.
            strSql = "CREATE TABLE [Almacen_Articulos] ( " & _
                      "[Cod_Almacen] [smallint] NOT NULL CONSTRAINT [Almacen_Articulos_Cod_Almacen] DEFAULT (0), " & _
                      "[Cod_Articulo] [int] NOT NULL CONSTRAINT [Almacen_Articulos_Cod_Articulo] DEFAULT (0), " & _
                      "[Stock_Actual] [money] NOT NULL CONSTRAINT [Almacen_Articulos_Stock_Actual] DEFAULT (0))"

            comComand.CommandText = strSql
            comComand.ExecuteNonQuery()

            strSql = "CREATE INDEX [IX_Almacen_Articulos1] ON Almacen_Articulos (Cod_Articulo)"

            comComand.CommandText = strSql
            comComand.ExecuteNonQuery()

            lblI.Text = "Creando Tabla Entradas"
            lblI.Refresh()

            ' Receipts still open for location assignment; at most 100 per run are loaded when
            ' Cap_UbicarEnlazarCompra is on.
            strSql = "CREATE TABLE [Entradas]( " & _
                      "[Cod_Ejercicio] [smallint] NOT NULL CONSTRAINT [DF_Entradas_Cod_Ejercicio] DEFAULT (0), " & _
                      "[Cod_Almacen] [smallint] NOT NULL CONSTRAINT [DF_Entradas_Cod_Almacen] DEFAULT (0), " & _
                      "[Codigo] [int] NOT NULL CONSTRAINT [DF_Entradas_Codigo] DEFAULT (0), " & _
                      "[Proveedor] [int] NOT NULL CONSTRAINT [DF_Entradas_Proveedor] DEFAULT (0), " & _
                      "[Documento] [varchar](20) NOT NULL CONSTRAINT [DF_Entradas_Documento] DEFAULT (''), " & _
                      "[Fecha] [smalldatetime] NOT NULL CONSTRAINT [DF_Entradas_Fecha] DEFAULT (''))"

            comComand.CommandText = strSql
            comComand.ExecuteNonQuery()

            strSql = "CREATE INDEX [IX_Entradas1] ON Entradas (Cod_Ejercicio, Cod_Almacen)"

            comComand.CommandText = strSql
            comComand.ExecuteNonQuery()

            lblI.Text = "Creando Tabla Traspasos"
            lblI.Refresh()

            ' Transfers into the alm: warehouse still open for location assignment; at most 100
            ' are loaded when Cap_UbicarEnlazarTraspaso is on.
            strSql = "CREATE TABLE [Traspasos]( " & _
                      "[Cod_Ejercicio] [smallint] NOT NULL CONSTRAINT [DF_Traspasos_Cod_Ejercicio] DEFAULT (0), " & _
                      "[Alm_Origen] [smallint] NOT NULL CONSTRAINT [DF_Traspasos_Alm_Origen] DEFAULT (0), " & _
                      "[Codigo] [int] NOT NULL CONSTRAINT [DF_Traspasos_Codigo] DEFAULT (0), " & _
                      "[Fecha] [smalldatetime] NOT NULL CONSTRAINT [DF_Traspasos_Fecha] DEFAULT (''))"

            comComand.CommandText = strSql
            comComand.ExecuteNonQuery()

            strSql = "CREATE INDEX [IX_Traspasos1] ON Traspasos (Cod_Ejercicio, Codigo, Alm_Origen)"

            comComand.CommandText = strSql
            comComand.ExecuteNonQuery()

            lblI.Text = "Creando Tabla Prefacturas_Clientes"
            lblI.Refresh()

            ' One row per line of a pending, non-cancelled pre-invoice. Unidades receives the
            ' server's Pedido value, and Preparado is not written, so it stays 0.
            strSql = "CREATE TABLE [Prefacturas_Clientes] ( " & _
                       "[Codigo] [int] NOT NULL CONSTRAINT [DF_Prefacturas_Clientes_Codigo] DEFAULT (0), " & _
                       "[Num_Linea] [int] NOT NULL CONSTRAINT [DF_Prefacturas_Clientes_Num_Linea] DEFAULT (0), " & _
                       "[Cod_Articulo] [int] NOT NULL CONSTRAINT [DF_Prefacturas_Clientes_Cod_Articulo] DEFAULT (0), " & _
                       "[CualidadX] [smallint] NOT NULL CONSTRAINT [DF_Prefacturas_Clientes_CualidadX] DEFAULT (0), " & _
                       "[CualidadY] [smallint] NOT NULL CONSTRAINT [DF_Prefacturas_Clientes_CualidadY] DEFAULT (0), " & _
                       "[Unidades] [money] NOT NULL CONSTRAINT [DF_Prefacturas_Clientes_Unidades] DEFAULT (0), " & _
                       "[Ubic1] [varchar](5) NOT NULL CONSTRAINT [DF_Prefacturas_Clientes_Ubic1] DEFAULT (''), " & _
                       "[Ubic2] [varchar](5) NOT NULL CONSTRAINT [DF_Prefacturas_Clientes_Ubic2] DEFAULT (''), " & _
                       "[Ubic3] [varchar](5) NOT NULL CONSTRAINT [DF_Prefacturas_Clientes_Ubic3] DEFAULT (''), " & _
                       "[Ubic4] [varchar](5) NOT NULL CONSTRAINT [DF_Prefacturas_Clientes_Ubic4] DEFAULT (''), " & _
                       "[Ubic5] [varchar](5) NOT NULL CONSTRAINT [DF_Prefacturas_Clientes_Ubic5] DEFAULT (''), " & _
                       "[Cliente] [INT] NOT NULL CONSTRAINT [DF_Prefacturas_Clientes_Cliente] DEFAULT (0), " & _
                       "[Preparado] [bit] NOT NULL CONSTRAINT [DF_Prefacturas_Clientes_Preparado] DEFAULT (0))"


            comComand.CommandText = strSql
            comComand.ExecuteNonQuery()

            ' Two statements share one command text. The first index covers the full (Codigo,
            ' Num_Linea, Cod_Articulo) key and the second covers lookups by Codigo alone.
            strSql = "CREATE INDEX [IX_Prefacturas_Clientes] ON Prefacturas_Clientes (Codigo, Num_Linea, Cod_Articulo); CREATE INDEX [IX_Prefacturas_Clientes_Codigo] ON Prefacturas_Clientes (Codigo);"

            comComand.CommandText = strSql
            comComand.ExecuteNonQuery()

            CrearDatabase = True
            lblI.Text = "Base Datos creada"
            lblI.Refresh()

            ' The connection is closed here because frmMain_Shown reopens it itself before
            ' loading.
            conLorvaLia.Close()
        Catch ex As SQLite.SQLiteException
            ' On any SQLite error, the message is shown, the connection is closed, the partly
            ' built file is deleted and the function returns False, so frmMain_Shown stops before
            ' loading. Other exception types, such as file errors from Delete or CreateFile, are
            ' not caught here.
            MsgBox(ex.Message, MsgBoxStyle.Critical, "Error")
            If conLorvaLia.State = ConnectionState.Open Then conLorvaLia.Close()
            If File.Exists(strPathDB) Then
                File.Delete(strPathDB)
            End If
        Finally
            ' Disposed on both paths; the connection is not disposed, because frmMain_Shown reuses
            ' it.
            If Not comComand Is Nothing Then
                comComand.Dispose()
            End If
        End Try
    End Function

    'Duplica las comillas simples para incluir el texto dentro de una sentencia SQL
    Private Function SqlTexto(ByVal valor As Object) As String
        ' Convert.ToString turns DBNull and Nothing into an empty string, so NULL server text is
        ' stored as ''. Example: D'OR becomes D''OR, which SQLite reads back as D'OR inside
        ' quotes. Text columns in Cargar's INSERT statements pass through here; dates and numbers
        ' do not.
        Return Convert.ToString(valor).Replace("'", "''")
    End Function

    Private Sub Cargar(ByVal opcion As Opciones)
        ' Starts as a command with no connection. The first Select Case replaces it with one bound
        ' to conLorvaLia, and that same object then runs every INSERT of the call.
        Dim comCommand As New SQLite.SQLiteCommand
        Dim comServer As SqlCommand = Nothing
        Dim dreData As SqlDataReader = Nothing

        Dim strSql As String = Nothing
        Dim conta As Integer = 0
        Dim sr As StreamReader
        Dim line As String = String.Empty
        ' A missing "eanchkprov" folder under the startup path holds no files, so EANChkProv loads
        ' empty. Subfolders are returned too, and opening one with StreamReader fails, so the
        ' folder must hold only text files.
        Dim rutaEANChkprov As String = Path.Combine(Application.StartupPath, "eanchkprov")
        ' The list is taken once per call, so the counting pass and the import pass walk the same
        ' files in the same order.
        Dim carpetaEANChkprov As String() = If(Directory.Exists(rutaEANChkprov), Directory.GetFileSystemEntries(rutaEANChkprov), New String() {})

        ' Phase 1 empties the target table, so each load replaces the table's contents instead of
        ' appending. For AlmacenArticulos, UbicarEnlazarCompra and UbicarEnlazarTraspaso the
        ' DELETE is built only when their setting is on, which matches frmMain_Shown calling those
        ' stages only in that case.
        Select Case opcion
            Case Opciones.Almacen
                comCommand = New SQLite.SQLiteCommand("DELETE FROM Almacenes", conLorvaLia)
            Case Opciones.ArticulosCBarras
                comCommand = New SQLite.SQLiteCommand("DELETE FROM Articulos_CBarras", conLorvaLia)
            Case Opciones.Articulo
                comCommand = New SQLite.SQLiteCommand("DELETE FROM Articulos", conLorvaLia)
            Case Opciones.Empresa
                comCommand = New SQLite.SQLiteCommand("DELETE FROM Empresas", conLorvaLia)
            Case Opciones.Proveedor
                comCommand = New SQLite.SQLiteCommand("DELETE FROM Proveedores", conLorvaLia)
            Case Opciones.UnidadMedida
                comCommand = New SQLite.SQLiteCommand("DELETE FROM Unidades_Medida", conLorvaLia)
            Case Opciones.Clientes
                comCommand = New SQLite.SQLiteCommand("DELETE FROM Clientes", conLorvaLia)
            Case Opciones.SondeosTipoPromocion
                comCommand = New SQLite.SQLiteCommand("DELETE FROM Sondeos2_TiposPromociones", conLorvaLia)
            Case Opciones.SondeosEmpresas
                comCommand = New SQLite.SQLiteCommand("DELETE FROM Sondeos2_Empresas", conLorvaLia)
            Case Opciones.SondeoPlantillas
                comCommand = New SQLite.SQLiteCommand("DELETE FROM Sondeos2_Plantillas", conLorvaLia)
            Case Opciones.SondeoPlantillasLineas
                comCommand = New SQLite.SQLiteCommand("DELETE FROM Sondeos2_Plantillas_Lineas", conLorvaLia)
            Case Opciones.ArticulosRef
                comCommand = New SQLite.SQLiteCommand("DELETE FROM Articulos_Ref", conLorvaLia)
            Case Opciones.ClavesRegularizacion
                comCommand = New SQLite.SQLiteCommand("DELETE FROM Claves", conLorvaLia)
            Case Opciones.EANChkProv
                comCommand = New SQLite.SQLiteCommand("DELETE FROM EANChkProv", conLorvaLia)
            Case Opciones.EANCompetencia
                comCommand = New SQLite.SQLiteCommand("DELETE FROM Articulos_CBarras_Competencia", conLorvaLia)
            Case Opciones.EmpresasParametros
                comCommand = New SQLite.SQLiteCommand("DELETE FROM Empresas_Parametros", conLorvaLia)
            Case Opciones.EmpresasParametrosValores
                comCommand = New SQLite.SQLiteCommand("DELETE FROM Empresas_Parametros_Valores", conLorvaLia)
            Case Opciones.TPVParametros
                comCommand = New SQLite.SQLiteCommand("DELETE FROM TPV_Parametros", conLorvaLia)
            Case Opciones.BalanzasArticulos
                comCommand = New SQLite.SQLiteCommand("DELETE FROM Balanzas_Articulos", conLorvaLia)
            Case Opciones.AlmacenUbicaciones
                comCommand = New SQLite.SQLiteCommand("DELETE FROM Almacenes_Ubicaciones_Valores", conLorvaLia)
            Case Opciones.AlmacenArticulosUbic
                comCommand = New SQLite.SQLiteCommand("DELETE FROM Almacen_Articulos_Ubic", conLorvaLia)
            Case Opciones.AlmacenArticulos
                If strAlmacenesStock <> "" Then comCommand = New SQLite.SQLiteCommand("DELETE FROM Almacen_Articulos", conLorvaLia)
            Case Opciones.UbicarEnlazarCompra
                If bolUbicarEnlazarCompra Then comCommand = New SQLite.SQLiteCommand("DELETE FROM Entradas", conLorvaLia)
            Case Opciones.UbicarEnlazarTraspaso
                If bolUbicarEnlazarTraspaso Then comCommand = New SQLite.SQLiteCommand("DELETE FROM Traspasos", conLorvaLia)
            Case Opciones.Prefacturas_Clientes
                comCommand = New SQLite.SQLiteCommand("DELETE FROM Prefacturas_Clientes", conLorvaLia)
        End Select

        comCommand.ExecuteNonQuery()

        ' Phase 2 runs a COUNT with the same company filters to size pgb2. EANChkProv has no case
        ' here and strSql stays Nothing, because its count comes from the files further down.
        Select Case opcion
            Case Opciones.Almacen
                ' 1. Obtener el número total de registros a procesar
                strSql = "SELECT COUNT(*) AS Cant FROM Almacenes WHERE Cod_Empresa = " & intEmpresa

            Case Opciones.ArticulosCBarras
                ' 1. Obtener el número total de registros a procesar
                strSql = "SELECT COUNT(*) AS Cant " & _
                          "FROM Articulos_CBarras " & _
                          "WHERE Cod_Empresa =" & intEmpArt.ToString

            Case Opciones.Articulo
                strSql = "SELECT COUNT(*) AS Cant " & _
                         "FROM Articulos " & _
                         "WHERE Cod_Empresa = " & intEmpArt.ToString

            Case Opciones.Empresa
                strSql = "SELECT COUNT(*) AS Cant FROM Empresas WHERE Codigo =" & intEmpresa.ToString

            Case Opciones.Proveedor
                strSql = "SELECT COUNT(*) AS Cant " & _
                         "FROM Proveedores WHERE Cod_Empresa =" & intEmpProv.ToString & " AND Bloqueado=0"

            Case Opciones.UnidadMedida
                strSql = "SELECT COUNT(*) AS Cant " & _
                         "FROM Unidades_Medida"

            Case Opciones.Clientes
                strSql = "SELECT COUNT(*) AS Cant " & _
                         "FROM Clientes WHERE Cod_Empresa =" & intEmpCli.ToString

            Case Opciones.SondeosTipoPromocion
                strSql = "SELECT COUNT(*) AS Cant " & _
                         "FROM Sondeos2_TiposPromociones " & _
                         "WHERE Cod_Empresa =" & intEmpresa.ToString

            Case Opciones.SondeosEmpresas
                strSql = "SELECT COUNT(*) AS Cant " & _
                         "FROM Sondeos2_Empresas " & _
                         "WHERE Cod_Empresa =" & intEmpresa.ToString

            Case Opciones.SondeoPlantillas
                strSql = "SELECT COUNT(*) AS Cant " & _
                         "FROM Sondeos2_Plantillas " & _
                         "WHERE Cod_Empresa =" & intEmpresa.ToString

            Case Opciones.SondeoPlantillasLineas
                strSql = "SELECT COUNT(*) AS Cant " & _
                         "FROM Sondeos2_Plantillas_Lineas " & _
                         "WHERE Cod_Empresa =" & intEmpresa.ToString

            Case Opciones.ArticulosRef
                strSql = "SELECT COUNT(*) AS Cant FROM Articulos_Ref WHERE Cod_Empresa =" & intEmpArt.ToString
            Case Opciones.ClavesRegularizacion
                ' Regularization keys have no company filter; only unblocked keys are counted and
                ' copied.
                strSql = "SELECT COUNT(*) AS Cant FROM Regularizaciones_Claves WHERE Bloqueado=0"
            Case Opciones.EANCompetencia
                strSql = "SELECT COUNT(*) AS Cant FROM Articulos_CBarras_Competencia WHERE Cod_Empresa =" & intEmpArt.ToString
            Case Opciones.EmpresasParametros
                strSql = "SELECT COUNT(*) AS Cant FROM Empresas_Parametros"
            Case Opciones.EmpresasParametrosValores
                strSql = "SELECT COUNT(*) AS Cant FROM Empresas_Parametros_Valores WHERE Cod_Empresa =" & intEmpArt.ToString
            Case Opciones.TPVParametros
                ' BETWEEN is inclusive, so up to 21 codes (300 through 320) of the default
                ' warehouse qualify.
                strSql = "SELECT COUNT(*) AS Cant FROM TPV_Parametros " & _
                        "WHERE Cod_Empresa = " & intEmpArt.ToString & " AND Cod_Almacen = " & intAlmacenPD & " AND ( Codigo BETWEEN 300 AND 320 ) "
            Case Opciones.BalanzasArticulos
                ' The join keeps the PLU rows whose Cod_GrupoPLU equals that of warehouse
                ' intAlmacenPD in the same company.
                strSql = "SELECT COUNT(*) AS Cant FROM Balanzas_Articulos a INNER JOIN Almacenes b	ON a.Cod_Empresa = b.Cod_Empresa AND a.Cod_GrupoPLU = b.Cod_GrupoPLU " & _
                                                                                            " WHERE a.Cod_Empresa = " & intEmpArt.ToString & " And b.Codigo = " & intAlmacenPD
            Case Opciones.AlmacenUbicaciones
                strSql = "SELECT COUNT(*) AS Cant FROM Almacenes_Ubicaciones_Valores WHERE Cod_Empresa =" & intEmpresa.ToString
            Case Opciones.AlmacenArticulosUbic
                strSql = "SELECT COUNT(*) AS Cant FROM Almacen_Articulos_Ubic WHERE Cod_Empresa =" & intEmpresa.ToString
            Case Opciones.AlmacenArticulos
                ' The list is inserted verbatim. For example, a value of 2,5 counts only
                ' warehouses 2 and 5.
                If strAlmacenesStock <> "" Then strSql = "SELECT COUNT(*) AS Cant FROM Almacen_Articulos WHERE Cod_Almacen IN (" & strAlmacenesStock & ") AND Cod_Empresa =" & intEmpresa.ToString
            Case Opciones.UbicarEnlazarCompra
                ' Counting over a TOP 100 subquery caps the maximum at 100, matching the TOP 100
                ' fetch below. With 250 open receipts, Maximum becomes 100.
                If bolUbicarEnlazarCompra Then strSql = "SELECT COUNT(*) AS CANT FROM (SELECT TOP 100 * FROM Entradas WHERE Cod_Almacen =" & intAlmacen & " AND Cod_Empresa =" & intEmpresa.ToString & " AND UbicarCerrado = 0) T1"
            Case Opciones.UbicarEnlazarTraspaso
                If bolUbicarEnlazarTraspaso Then strSql = "SELECT COUNT(*) AS CANT FROM (SELECT TOP 100 * FROM Traspasos WHERE Alm_Destino =" & intAlmacen & " AND Cod_Empresa =" & intEmpresa.ToString & " AND UbicarCerrado = 0) T1"
            Case Opciones.Prefacturas_Clientes
                strSql = "SELECT COUNT(*) AS Cant FROM Prefacturas_Clientes WHERE Pendiente = 1 AND Anulado = 0 AND Cod_Empresa =" & intEmpresa.ToString

        End Select

        If opcion <> Opciones.EANChkProv Then
            comServer = New SqlCommand(strSql, conServer)
            dreData = comServer.ExecuteReader

            ' COUNT always returns one row, so Maximum is set on every server load. The reader is
            ' closed before the fetch because the connection allows one open reader at a time.
            If dreData.Read Then pgb2.Maximum = CType(dreData.Item("Cant"), Integer)
            dreData.Close()
        Else
            ' Counts lines across all files. The loop also counts the final ReadLine that returns
            ' Nothing, so a 3-line file adds 4; the import pass below counts the same way, so pgb2
            ' ends exactly at Maximum.
            conta = 0
            For Each carpeta As String In carpetaEANChkprov
                sr = New StreamReader(carpeta)
                Do
                    line = sr.ReadLine()
                    conta = conta + 1
                Loop Until line Is Nothing
                sr.Close()
            Next
            pgb2.Maximum = conta
        End If
        pgb2.Value = 0

        ' Phase 3 builds the SELECT whose columns the INSERT cases below read by name, so a
        ' renamed or dropped column here breaks the matching insert.
        Select Case opcion
            ' Tarifa and TarifaProm are read only to seed intTarifa and intTarifaP and are not
            ' stored in SQLite. ISNULL turns missing location values into ''.
            Case Opciones.Almacen
                '2. Leer y transferir los almacenes
                strSql = "SELECT Codigo, Nombre, Tarifa, TarifaProm, TipoReposicion, ControlUbicacion, Ubic_Compo_1,Ubic_Compo_2, Ubic_Compo_3, Ubic_Compo_4, Ubic_Compo_5,  ISNULL(Ubic_Ini_Ubic1, '') AS Ubic_Ini_Ubic1,  ISNULL(Ubic_Ini_Ubic2, '') AS Ubic_Ini_Ubic2, ISNULL(Ubic_Ini_Ubic3, '') AS Ubic_Ini_Ubic3,  ISNULL(Ubic_Ini_Ubic4,'') AS Ubic_Ini_Ubic4, ISNULL(Ubic_Ini_Ubic5,'') AS Ubic_Ini_Ubic5,  ISNULL(Ubic_Tras_Ubic1, '') AS Ubic_Tras_Ubic1,  ISNULL(Ubic_Tras_Ubic2, '') AS Ubic_Tras_Ubic2, ISNULL(Ubic_Tras_Ubic3, '') AS Ubic_Tras_Ubic3,  ISNULL(Ubic_Tras_Ubic4,'') AS Ubic_Tras_Ubic4, ISNULL(Ubic_Tras_Ubic5,'') AS Ubic_Tras_Ubic5,  ProhibirPedidosComprasArtCen" & _
                         " FROM Almacenes " & _
                         " WHERE Cod_Empresa = " & intEmpresa.ToString

            ' Only barcodes of articles with MotivoBaja = 0 in the article company are read,
            ' sorted by Cod_Barras.
            Case Opciones.ArticulosCBarras
                ' 2. Leer y transferir los códigos de barras
                strSql = "SELECT Cod_Articulo, Cod_Barras, Unidades, Principal " & _
                         "FROM Articulos_CBarras " & _
                         "WHERE Cod_Empresa =" & intEmpArt.ToString & _
                         " AND Cod_Articulo IN (SELECT Codigo FROM Articulos" & _
                                              " WHERE Cod_Empresa =" & intEmpArt.ToString & " AND MotivoBaja =0) ORDER BY Cod_Barras"
            ' Competitor barcodes are copied without any article filter, unlike the own barcodes
            ' above.
            Case Opciones.EANCompetencia
                ' 2. Leer y transferir los códigos de barras
                strSql = "SELECT Cod_Articulo, Cod_Barras " & _
                         "FROM Articulos_CBarras_Competencia " & _
                         "WHERE Cod_Empresa =" & intEmpArt.ToString & _
                         " ORDER BY Cod_Barras"
            ' Every LEFT JOIN keeps articles that have no price, stock row, reference or inventory
            ' line: Pvp and PvpP fall back to 0 and Stock to 0. Bloqueo is forced to 1 whenever
            ' MotivoBaja is above 0, otherwise it is taken from the default warehouse row.
            ' InvAsignado is 1 when the article appears in order intInvOrden. Example:
            ' Stock_Actual 10 and Stock_MiniCompra 2 in warehouse intAlmacenPD give Stock 12.
            Case Opciones.Articulo
                ' Both branches return the same columns and differ only in Cod_Prov. Here it comes
                ' from the article's reference marked Principal = 1, while the Else branch writes
                ' a constant 0.
                If bolControlArticuloProv Then
                    ' 2. Leer y transferir los artículos
                    strSql = "SELECT a.Codigo," & _
                               " a.Descripcion AS Nombre," & _
                               " a.UMedida," & _
                               " a.Marca," & _
                               " a.Volumen," & _
                               " a.Peso," & _
                               " a.Control_Caducidad," & _
                               " a.MotivoBaja," & _
                               " ISNULL(b.Pvp, 0) AS Pvp," & _
                               " ISNULL(d.Pvp, 0) AS PvpP," & _
                               " Bloqueo = CASE WHEN a.MotivoBaja > 0 THEN 1 ELSE ISNULL(e.Bloqueo, 0) END," & _
                               " ISNULL(f.Cod_Prov, 0) AS Cod_Prov," & _
                               " a.UxCaja," & _
                               " ISNULL(e.Stock_Actual + e.Stock_MiniCompra, 0) AS Stock," & _
                               " a.Familia_1," & _
                               " a.Familia_2," & _
                               " a.DiasCadCompras," & _
                               " InvAsignado = CASE WHEN ioap.Cod_Articulo > 0 THEN 1 ELSE 0 END, " & _
                               " a.TipoRep," & _
                               " a.Control_Lotes " & _
                               " FROM Articulos a" & _
                               " LEFT JOIN Articulos_Tarifas b" & _
                               " ON a.Cod_Empresa = b.Cod_Empresa AND b.Cod_Articulo = a.Codigo AND b.Cod_Tarifa = " & intTarifa.ToString & _
                               " LEFT JOIN Articulos_Tarifas d" & _
                               " ON a.Cod_Empresa = d.Cod_Empresa AND d.Cod_Articulo = a.Codigo AND d.Cod_Tarifa = " & intTarifaP.ToString & _
                               " LEFT JOIN Articulos_Ref f" & _
                               " ON a.Cod_Empresa = f.Cod_Empresa AND f.Cod_Articulo = a.Codigo AND f.Principal = 1" & _
                               " LEFT JOIN Almacen_Articulos e" & _
                               " ON e.Cod_Empresa =" & intEmpresa.ToString & " AND e.Cod_Almacen =" & intAlmacenPD & " AND e.Cod_Articulo = a.Codigo" & _
                               " LEFT JOIN InvAsistido_Ordenes_Articulos_Procesar ioap" & _
                               " ON ioap.Cod_Empresa = " & intEmpresa.ToString & _
                                  " AND ioap.Cod_InvOrden = " & intInvOrden.ToString & _
                                  " AND ioap.Cod_Articulo = a.Codigo" & _
                               " WHERE a.Cod_Empresa =" & intEmpArt.ToString & _
                               " ORDER BY a.Codigo"
                Else
                    ' 2. Leer y transferir los artículos
                    strSql = "SELECT a.Codigo," & _
                                " a.Descripcion AS Nombre," & _
                                " a.UMedida," & _
                                " a.Marca," & _
                                " a.Volumen," & _
                                " a.Peso," & _
                                " a.Control_Caducidad," & _
                                " a.MotivoBaja," & _
                                " ISNULL(b.Pvp, 0) AS Pvp," & _
                                " ISNULL(d.Pvp, 0) AS PvpP," & _
                                " Bloqueo = CASE WHEN a.MotivoBaja > 0 THEN 1 ELSE ISNULL(e.Bloqueo, 0) END," & _
                                " 0 AS Cod_Prov," & _
                                " a.UxCaja," & _
                                " ISNULL(e.Stock_Actual + e.Stock_MiniCompra, 0) AS Stock," & _
                                " a.Familia_1," & _
                                " a.Familia_2," & _
                                " a.DiasCadCompras," & _
                                " InvAsignado = CASE WHEN ioap.Cod_Articulo > 0 THEN 1 ELSE 0 END, " & _
                                " a.TipoRep," & _
                                " a.Control_Lotes " & _
                            " FROM Articulos a" & _
                            " LEFT JOIN Articulos_Tarifas b" & _
                            " ON a.Cod_Empresa = b.Cod_Empresa AND b.Cod_Articulo = a.Codigo AND b.Cod_Tarifa = " & intTarifa & _
                            " LEFT JOIN Articulos_Tarifas d" & _
                            " ON a.Cod_Empresa = d.Cod_Empresa AND d.Cod_Articulo = a.Codigo AND d.Cod_Tarifa = " & intTarifaP & _
                            " LEFT JOIN Almacen_Articulos e" & _
                            " ON e.Cod_Empresa =" & intEmpresa.ToString & " AND e.Cod_Almacen =" & intAlmacenPD & " AND e.Cod_Articulo = a.Codigo" & _
                            " LEFT JOIN InvAsistido_Ordenes_Articulos_Procesar ioap" & _
                               " ON ioap.Cod_Empresa = " & intEmpresa.ToString & _
                                  " AND ioap.Cod_InvOrden = " & intInvOrden.ToString & _
                                  " AND ioap.Cod_Articulo = a.Codigo" & _
                             " WHERE a.Cod_Empresa =" & intEmpArt.ToString & _
                             " ORDER BY a.Codigo"
                End If

            Case Opciones.Empresa
                ' 2. Leer y transferir la empresa
                strSql = "SELECT e.Codigo, e.Almacen_PD, e.TER_ControlArticulosProv," & _
                                " ISNULL(io.Cod_InvOrden, 0) AS Cod_InvOrden," & _
                                " ISNULL(io.Descripcion, " & IIf(intInvOrden = 0, "'TODOS LOS ARTICULOS'", "'PLANTILLA NO CARGADA'") & ") AS NombInvAsis " & _
                          " FROM Empresas e " & _
                          " LEFT JOIN InvAsistido_Ordenes io" & _
                          " ON io.Cod_Empresa = e.Codigo AND io.Cod_InvOrden = " & intInvOrden.ToString & _
                          " WHERE e.Codigo = " & intEmpresa.ToString
            ' Same filter as the count: suppliers of intEmpProv that are not blocked, in code
            ' order.
            Case Opciones.Proveedor
                ' 2. Leer y transferir los proveedores
                strSql = "SELECT Codigo, Nombre, Nombre_Comercial, Padre" & _
                         " FROM Proveedores WHERE Cod_Empresa =" & intEmpProv.ToString & " AND Bloqueado=0 ORDER BY Codigo"
            Case Opciones.UnidadMedida
                ' 2. Leer y transferir las unidades de medida
                strSql = "SELECT Codigo, Nombre" & _
                         " FROM Unidades_Medida ORDER BY Codigo"
            Case Opciones.Clientes
                ' 2. Leer y transferir los clientes
                strSql = "SELECT Codigo, Nombre" & _
                         " FROM Clientes WHERE Cod_Empresa =" & intEmpCli.ToString & " ORDER BY Codigo"
            Case Opciones.SondeosTipoPromocion
                strSql = "SELECT Codigo, Nombre" & _
                         " FROM Sondeos2_TiposPromociones WHERE Cod_Empresa =" & intEmpresa.ToString & " ORDER BY Codigo"
            Case Opciones.SondeosEmpresas
                strSql = "SELECT Codigo, Nombre" & _
                         " FROM Sondeos2_Empresas WHERE Cod_Empresa =" & intEmpresa.ToString & " ORDER BY Codigo"
            Case Opciones.SondeoPlantillas
                strSql = "SELECT Cod_PtllaSondeo, Nombre, PD" & _
                        " FROM Sondeos2_Plantillas" & _
                        " WHERE Cod_Empresa =" & intEmpresa.ToString & " ORDER BY Cod_PtllaSondeo"
            Case Opciones.SondeoPlantillasLineas
                strSql = "SELECT Cod_PtllaSondeo, Cod_Articulo" & _
                       " FROM Sondeos2_Plantillas_Lineas" & _
                       " WHERE Cod_Empresa =" & intEmpresa.ToString & " ORDER BY Cod_PtllaSondeo"
            Case Opciones.ArticulosRef
                ' DISTINCT drops server rows repeated in all four columns; rows that differ only
                ' in Principal are both kept.
                strSql = "SELECT DISTINCT Cod_Articulo, Cod_Prov, Ref, Principal FROM Articulos_Ref WHERE Cod_Empresa =" & intEmpArt.ToString & " ORDER BY Cod_Articulo"
            Case Opciones.ClavesRegularizacion
                strSql = "SELECT Cod_RegClave, Descripcion, Tipo_Operacion FROM Regularizaciones_Claves WHERE Bloqueado=0"
            Case Opciones.EmpresasParametros
                ' All columns are fetched, and the insert below picks the eleven it needs by name.
                strSql = "SELECT * FROM Empresas_Parametros"
            Case Opciones.EmpresasParametrosValores
                strSql = "SELECT IdPrm, Valor FROM Empresas_Parametros_Valores WHERE Cod_Empresa =" & intEmpresa.ToString
            Case Opciones.TPVParametros
                strSql = "SELECT Codigo, Valor, Valor2 FROM TPV_Parametros " & _
                             "WHERE Cod_Empresa = " & intEmpresa.ToString & " AND Cod_Almacen = " & intAlmacenPD & " AND ( Codigo BETWEEN 300 AND 320 ) "
            Case Opciones.BalanzasArticulos
                strSql = "SELECT Dpto, Cod_Articulo, PLU FROM Balanzas_Articulos a INNER JOIN Almacenes b	ON a.Cod_Empresa = b.Cod_Empresa AND a.Cod_GrupoPLU = b.Cod_GrupoPLU " & _
                                                                                    " WHERE a.Cod_Empresa = " & intEmpresa.ToString & " And b.Codigo = " & intAlmacenPD
            Case Opciones.AlmacenUbicaciones
                strSql = "SELECT Cod_Almacen,Compo1,Compo2,Compo3,Compo4,Compo5 " & _
                            "FROM Almacenes_Ubicaciones_Valores " & _
                            "WHERE Cod_Empresa =" & intEmpresa.ToString & " " & _
                            "ORDER BY Cod_Almacen"
            Case Opciones.AlmacenArticulosUbic
                strSql = "SELECT Cod_Almacen,Cod_Articulo,Ubic1,Ubic2,Ubic3,Ubic4,Ubic5,Stock_Actual " & _
                         "FROM Almacen_Articulos_Ubic " & _
                         "WHERE Cod_Empresa =" & intEmpresa.ToString & " " & _
                         "ORDER BY Cod_Almacen,Cod_Articulo"
            Case Opciones.AlmacenArticulos
                ' Each stored value is the sum of the two stock columns, and rows whose sum is 0
                ' are left out. Example: 5 and -5 give 0 and are skipped; 5 and 1 give 6.
                If strAlmacenesStock <> "" Then strSql = "SELECT Cod_Almacen,Cod_Articulo, (Stock_Actual+Stock_MiniCompra) AS Stock_Actual " & _
                         "FROM Almacen_Articulos " & _
                         "WHERE Cod_Empresa =" & intEmpresa.ToString & " AND Cod_Almacen IN (" & strAlmacenesStock & ")" & _
                         " AND (Stock_Actual+Stock_MiniCompra) <> 0 ORDER BY Cod_Almacen,Cod_Articulo"
            Case Opciones.UbicarEnlazarCompra
                ' TOP 100 with ORDER BY Hora keeps the 100 open receipts with the lowest Hora
                ' values.
                If bolUbicarEnlazarCompra Then strSql = "SELECT TOP 100 Cod_Ejercicio, Cod_Almacen, Codigo, Proveedor, Documento, Fecha FROM Entradas " & _
                             "WHERE Cod_Empresa =" & intEmpresa.ToString & " AND Cod_Almacen = " & intAlmacen & _
                             " AND UbicarCerrado = 0 ORDER BY Hora"
            Case Opciones.UbicarEnlazarTraspaso
                If bolUbicarEnlazarTraspaso Then strSql = "SELECT TOP 100 Cod_Ejercicio, Alm_Origen, Codigo, Fecha FROM Traspasos WHERE Cod_Empresa =" & intEmpresa.ToString & _
                             " AND Alm_Destino =" & intAlmacen & _
                             " AND UbicarCerrado = 0 ORDER BY Hora"
            Case Opciones.Prefacturas_Clientes
                ' The header supplies Cod_Cliente and the pending and cancelled filters, while
                ' each line supplies the article, quantity and locations; rows come in document
                ' and line order.
                strSql = "SELECT pcl.Codigo, pcl.Num_Linea, pcl.Cod_Articulo, pcl.CualidadX, pcl.CualidadY, pcl.Pedido, pcl.Ubic1, pcl.Ubic2, pcl.Ubic3, pcl.Ubic4, pcl.Ubic5, pc.Cod_Cliente FROM Prefacturas_Clientes pc " & _
                         "INNER JOIN Prefacturas_Clientes_Lineas pcl " & _
                         "ON pc.Codigo = pcl.Codigo AND pc.Cod_Empresa = pcl.Cod_Empresa WHERE pc.Pendiente = 1 AND pc.Anulado = 0 AND pcl.Cod_Empresa =" & intEmpresa.ToString & " ORDER BY pcl.Codigo, pcl.Num_Linea"

        End Select

        'Enviamos las consultas en un bloque de transacciones
        Dim sqlTrans As SQLite.SQLiteTransaction = CType(conLorvaLia.BeginTransaction, SQLite.SQLiteTransaction)

        ' Every insert of this call runs between BeginTransaction and the Commit at the end, so
        ' SQLite writes the table in one batch instead of one transaction per statement. If an
        ' exception escapes before Commit, none of this table's rows are committed.
        If opcion <> Opciones.EANChkProv Then

            'Mandar la consulta creada para la transferencia
            comServer = New SqlCommand(strSql, conServer)
            ' The server reader stays open for the whole loop while inserts go to SQLite, which
            ' works because the two use different connections.
            dreData = comServer.ExecuteReader

            Do While dreData.Read
                ' Every 250th row (counts 0, 250, 500 and so on) updates the label and repaints
                ' the form. Example: with Maximum 1200, the label reads "Registro: 1000 de 1200"
                ' just before the 1001st row is inserted.
                If conta Mod 250 = 0 Then
                    lblI.Text = "Registro: " & conta.ToString & " de " & pgb2.Maximum
                    lblI.Refresh()

                    Me.Refresh()
                End If

                conta = conta + 1
                pgb2.Increment(1)

                Select Case opcion
                    Case Opciones.Almacen
                        ' The tariff is seeded only while still 0. A parameter of 0 and a
                        ' warehouse Tarifa of 3 give intTarifa 3, while a parameter of 2 stays 2;
                        ' because Almacen loads before Articulo, the article prices use the
                        ' resulting codes.
                        If dreData.Item("Codigo") = intAlmacenPD Then
                            If intTarifa = 0 Then intTarifa = CType(dreData.Item("Tarifa"), Integer)
                            If intTarifaP = 0 Then intTarifaP = CType(dreData.Item("TarifaProm"), Integer)
                        End If

                        comCommand.CommandText = "INSERT INTO Almacenes (Codigo, Nombre, TipoReposicion, ControlUbicacion, Ubic_Compo_1, " & _
                                                 " Ubic_Compo_2, Ubic_Compo_3, Ubic_Compo_4, Ubic_Compo_5," & _
                                                 " Ubic_Ini_Ubic1, Ubic_Ini_Ubic2, Ubic_Ini_Ubic3, Ubic_Ini_Ubic4, Ubic_Ini_Ubic5," & _
                                                 " Ubic_Tras_Ubic1, Ubic_Tras_Ubic2, Ubic_Tras_Ubic3, Ubic_Tras_Ubic4, Ubic_Tras_Ubic5, ProhibirPedidosComprasArtCen )" & _
                                                 " VALUES (" & dreData.Item("Codigo") & ", '" & SqlTexto(dreData.Item("Nombre")) & "', " & dreData.Item("TipoReposicion") & ", " & CInt(dreData.Item("ControlUbicacion")) & "," & "'" & SqlTexto(dreData.Item("Ubic_Compo_1")) & "','" & SqlTexto(dreData.Item("Ubic_Compo_2")) & "','" & SqlTexto(dreData.Item("Ubic_Compo_3")) & "','" & SqlTexto(dreData.Item("Ubic_Compo_4")) & "','" & SqlTexto(dreData.Item("Ubic_Compo_5")) & "'," & _
                                                 " '" & SqlTexto(dreData.Item("Ubic_Ini_Ubic1")) & "','" & SqlTexto(dreData.Item("Ubic_Ini_Ubic2")) & "','" & SqlTexto(dreData.Item("Ubic_Ini_Ubic3")) & "','" & SqlTexto(dreData.Item("Ubic_Ini_Ubic4")) & "','" & SqlTexto(dreData.Item("Ubic_Ini_Ubic5")) & "'," & _
                                                 "'" & SqlTexto(dreData.Item("Ubic_Tras_Ubic1")) & "','" & SqlTexto(dreData.Item("Ubic_Tras_Ubic2")) & "','" & SqlTexto(dreData.Item("Ubic_Tras_Ubic3")) & "','" & SqlTexto(dreData.Item("Ubic_Tras_Ubic4")) & "','" & SqlTexto(dreData.Item("Ubic_Tras_Ubic5")) & "'" & _
                                                 "," & CInt(dreData.Item("ProhibirPedidosComprasArtCen")) & ")"

                    ' Decimal values are written through ToString with commas replaced by dots, so
                    ' under a comma-decimal culture 1,5 becomes 1.5 and SQLite parses it as a
                    ' number; under a dot culture the Replace changes nothing.
                    Case Opciones.Articulo

                        ' When intInvOrden is 0, IIf writes 1 for every article, whatever the join
                        ' found; otherwise the server's InvAsignado is kept.
                        comCommand.CommandText = "INSERT INTO Articulos (Codigo, Nombre, UMedida, Marca, Volumen, Peso," & _
                                                 " Control_Caducidad, MotivoBaja, Pvp, PvpP, Bloqueo, UxCaja," & _
                                                 " Cod_Prov, Stock, Familia_1, Familia_2, DiasCadCompras, InvAsignado, TipoRep, Control_Lotes)" & _
                                                 " VALUES (" & dreData.Item("Codigo") & ", '" & SqlTexto(dreData.Item("Nombre")) & "'" & _
                                                 ", " & dreData.Item("UMedida") & _
                                                 ", " & dreData.Item("Marca") & _
                                                 ", " & dreData.Item("Volumen").ToString.Replace(",", ".") & _
                                                 ", " & dreData.Item("Peso").ToString.Replace(",", ".") & _
                                                 ", " & CInt(dreData.Item("Control_Caducidad")) & _
                                                 ", " & dreData.Item("MotivoBaja") & _
                                                 ", " & dreData.Item("Pvp").ToString.Replace(",", ".") & _
                                                 ", " & dreData.Item("PvpP").ToString.Replace(",", ".") & _
                                                 ", " & CInt(dreData.Item("Bloqueo")) & _
                                                 ", " & CInt(dreData.Item("UxCaja")) & _
                                                 ", " & dreData.Item("Cod_Prov") & _
                                                 ", " & dreData.Item("Stock").ToString.Replace(",", ".") & _
                                                 ", " & dreData.Item("Familia_1") & _
                                                 ", " & dreData.Item("Familia_2") & _
                                                 ", " & dreData.Item("DiasCadCompras") & _
                                                 ", " & IIf(intInvOrden = 0, 1, dreData.Item("InvAsignado")) & _
                                                 ", " & dreData.Item("TipoRep") & _
                                                 ", " & CInt(dreData.Item("Control_Lotes")) & _
                                                 ")"
                    ' The barcode is trimmed before quoting, and Unidades is trimmed text inserted
                    ' as a number. Principal goes through IIf and is written as 1 or 0.
                    Case Opciones.ArticulosCBarras
                        ' 3. Transferir los códigos de barras
                        comCommand.CommandText = "INSERT INTO Articulos_CBarras (Cod_Articulo, Cod_Barras, Unidades, Principal)" & _
                                                 " VALUES (" & dreData.Item("Cod_Articulo") & _
                                                 ", '" & SqlTexto(Trim(CType(dreData.Item("Cod_Barras"), String))) & _
                                                 "', " & Trim(CType(dreData.Item("Unidades"), String)) & _
                                                 ", " & IIf(CType(dreData.Item("Principal"), Boolean), 1, 0) & _
                                                 ")"
                    Case Opciones.EANCompetencia
                        ' 3. Transferir los códigos de barras
                        comCommand.CommandText = "INSERT INTO Articulos_CBarras_Competencia (Cod_Articulo, Cod_Barras)" & _
                                                 " VALUES (" & dreData.Item("Cod_Articulo") & _
                                                 ", '" & SqlTexto(Trim(CType(dreData.Item("Cod_Barras"), String))) & _
                                                 "')"
                    ' The query selects a single company code that frmMain_Shown has already
                    ' checked, so this sets intAlmacenPD once per run, before the stages that
                    ' filter on it.
                    Case Opciones.Empresa
                        intAlmacenPD = CType(dreData.Item("Almacen_PD"), Integer)
                        comCommand.CommandText = "INSERT INTO Empresas (Codigo, Almacen_PD, TER_ControlArticulosProv, NombInvAsis, Cod_InvOrden)" & _
                                                 " VALUES (" & dreData.Item("Codigo") & _
                                                 ", " & dreData.Item("Almacen_PD") & _
                                                 ", " & CInt(dreData.Item("TER_ControlArticulosProv")) & _
                                                 ", '" & SqlTexto(dreData.Item("NombInvAsis")) & _
                                                 "'" & ", " & dreData.Item("Cod_InvOrden") & _
                                                 ")"
                    ' With ProvPadreHijoCap on, the first branch writes Padre 0 for every
                    ' supplier; otherwise the server's Padre is copied.
                    Case Opciones.Proveedor

                        ' 3. Transferir los proveedores
                        If bolProvPadreHijoCap Then
                            comCommand.CommandText = "INSERT INTO Proveedores (Codigo, Nombre, Nombre_Comercial, Padre)" & _
                                         " VALUES (" & dreData.Item("Codigo") & _
                                         ", '" & SqlTexto(dreData.Item("Nombre")) & _
                                         "', '" & SqlTexto(dreData.Item("Nombre_Comercial")) & _
                                         "', 0)"
                        Else
                            comCommand.CommandText = "INSERT INTO Proveedores (Codigo, Nombre, Nombre_Comercial, Padre)" & _
                                         " VALUES (" & dreData.Item("Codigo") & _
                                         ", '" & SqlTexto(dreData.Item("Nombre")) & _
                                         "', '" & SqlTexto(dreData.Item("Nombre_Comercial")) & _
                                         "', " & dreData.Item("Padre") & _
                                         ")"
                        End If

                    Case Opciones.UnidadMedida
                        comCommand.CommandText = "INSERT INTO Unidades_Medida (Codigo, Nombre)" & _
                                                 " VALUES (" & dreData.Item("Codigo") & _
                                                 ", '" & SqlTexto(dreData.Item("Nombre")) & _
                                                 "')"
                    Case Opciones.Clientes
                        comCommand.CommandText = "INSERT INTO Clientes (Codigo, Nombre)" & _
                                                 " VALUES (" & dreData.Item("Codigo") & _
                                                 ", '" & SqlTexto(dreData.Item("Nombre")) & _
                                                 "')"
                    Case Opciones.SondeosTipoPromocion
                        comCommand.CommandText = "INSERT INTO Sondeos2_TiposPromociones (Codigo, Nombre)" & _
                                                 " VALUES (" & dreData.Item("Codigo") & _
                                                 ", '" & SqlTexto(dreData.Item("Nombre")) & _
                                                 "')"
                    Case Opciones.SondeosEmpresas
                        comCommand.CommandText = "INSERT INTO Sondeos2_Empresas (Codigo, Nombre)" & _
                                                 " VALUES (" & dreData.Item("Codigo") & _
                                                 ", '" & SqlTexto(dreData.Item("Nombre")) & _
                                                 "')"
                    ' PD is used directly as the If condition, and each branch writes a literal 1
                    ' or 0.
                    Case Opciones.SondeoPlantillas
                        If dreData.Item("PD") Then
                            comCommand.CommandText = "INSERT INTO Sondeos2_Plantillas (Cod_PtllaSondeo, Nombre, PD)" & _
                                                        " VALUES (" & dreData.Item("Cod_PtllaSondeo") & _
                                                        ", '" & SqlTexto(dreData.Item("Nombre")) & _
                                                        "', 1)"
                        Else
                            comCommand.CommandText = "INSERT INTO Sondeos2_Plantillas (Cod_PtllaSondeo, Nombre, PD)" & _
                                                        " VALUES (" & dreData.Item("Cod_PtllaSondeo") & _
                                                        ", '" & SqlTexto(dreData.Item("Nombre")) & _
                                                        "', 0)"
                        End If
                    ' Lines keep only the template and article codes; the template table loads
                    ' just before this.
                    Case Opciones.SondeoPlantillasLineas
                        comCommand.CommandText = "INSERT INTO Sondeos2_Plantillas_Lineas (Cod_PtllaSondeo, Cod_Articulo)" & _
                                                " VALUES (" & dreData.Item("Cod_PtllaSondeo") & _
                                                ", " & dreData.Item("Cod_Articulo") & _
                                                ")"

                    ' Principal chooses between two literal values, so the stored flag is always 1
                    ' or 0.
                    Case Opciones.ArticulosRef
                        If CType(dreData.Item("Principal"), Boolean) Then
                            comCommand.CommandText = "INSERT INTO Articulos_Ref (Cod_Articulo, Cod_Prov, Ref, Principal)" & _
                                                     " VALUES (" & dreData.Item("Cod_Articulo") & _
                                                     ", " & dreData.Item("Cod_Prov") & _
                                                     ", '" & SqlTexto(dreData.Item("Ref")) & _
                                                     "', 1)"
                        Else
                            comCommand.CommandText = "INSERT INTO Articulos_Ref (Cod_Articulo, Cod_Prov, Ref, Principal)" & _
                                                     " VALUES (" & dreData.Item("Cod_Articulo") & _
                                                     ", " & dreData.Item("Cod_Prov") & _
                                                     ", '" & SqlTexto(dreData.Item("Ref")) & _
                                                     "', 0)"
                        End If
                    ' Cod_RegClave from the server becomes Codigo in SQLite.
                    Case Opciones.ClavesRegularizacion
                        comCommand.CommandText = "INSERT INTO Claves (Codigo, Descripcion, Tipo_Operacion)" & _
                                                 " VALUES (" & dreData.Item("Cod_RegClave") & _
                                                 ", '" & SqlTexto(dreData.Item("Descripcion")) & _
                                                 "', " & CInt(dreData.Item("Tipo_Operacion")) & _
                                                 ")"
                    Case Opciones.EmpresasParametros
                        comCommand.CommandText = "INSERT INTO Empresas_Parametros (Id, Prm_Nombre, IdGrupo, Tipo, Visible, SoloLectura, ValorDefecto, ValorExclusivo, ForzarCarga, Pwd, Runtime) " & _
                                                 " VALUES (" & dreData.Item("Id") & _
                                                 ", '" & SqlTexto(dreData.Item("Prm_Nombre")) & _
                                                 "'" & _
                                                 ", " & dreData.Item("IdGrupo") & _
                                                 ", " & dreData.Item("Tipo") & _
                                                 ", " & CInt(dreData.Item("Visible")) & _
                                                 ", " & CInt(dreData.Item("SoloLectura")) & _
                                                 ", '" & SqlTexto(dreData.Item("ValorDefecto")) & _
                                                 "'" & _
                                                 ", " & CInt(dreData.Item("ValorExclusivo")) & _
                                                 ", " & CInt(dreData.Item("ForzarCarga")) & _
                                                 ", " & CInt(dreData.Item("Pwd")) & _
                                                 ", " & CInt(dreData.Item("Runtime")) & _
                                                 ")"

                    ' Values are stored with their IdPrm only; the selected company is implied by
                    ' the file.
                    Case Opciones.EmpresasParametrosValores
                        comCommand.CommandText = "INSERT INTO Empresas_Parametros_Valores (IdPrm, Valor)" & _
                                                 " VALUES (" & dreData.Item("IdPrm") & _
                                                 ", '" & SqlTexto(dreData.Item("Valor")) & _
                                                 "')"
                    ' Both values are quoted text, even when they hold numbers.
                    Case Opciones.TPVParametros
                        comCommand.CommandText = "INSERT INTO TPV_Parametros (Codigo, Valor, Valor2)" & _
                                                 " VALUES (" & dreData.Item("Codigo") & _
                                                 ", '" & SqlTexto(dreData.Item("Valor")) & _
                                                 "', '" & SqlTexto(dreData.Item("Valor2")) & _
                                                 "')"
                    Case Opciones.BalanzasArticulos
                        comCommand.CommandText = "INSERT INTO Balanzas_Articulos (Dpto, Cod_Articulo, PLU)" & _
                                                 " VALUES (" & dreData.Item("Dpto") & _
                                                 ", " & dreData.Item("Cod_Articulo") & _
                                                 ", " & dreData.Item("PLU") & _
                                                 ")"
                    ' The five component values are copied as quoted text in order; ControlStock
                    ' keeps its default.
                    Case Opciones.AlmacenUbicaciones
                        comCommand.CommandText = "INSERT INTO Almacenes_Ubicaciones_Valores (Cod_Almacen, Compo1, Compo2, Compo3," & _
                                                  "Compo4, Compo5)VALUES (" & dreData.Item("Cod_Almacen") & ",'" & SqlTexto(dreData.Item("Compo1")) & "', '" & SqlTexto(dreData.Item("Compo2")) & "', '" & SqlTexto(dreData.Item("Compo3")) & "'," & "'" & SqlTexto(dreData.Item("Compo4")) & "', '" & SqlTexto(dreData.Item("Compo5")) & "'" & ")"

                    Case Opciones.AlmacenArticulosUbic
                        ' Stock_Actual gets the same comma-to-dot treatment as the article
                        ' decimals.
                        comCommand.CommandText = "INSERT INTO Almacen_Articulos_Ubic (Cod_Almacen, Cod_Articulo, Ubic1, Ubic2, Ubic3, Ubic4, Ubic5, Stock_Actual)" & _
                                                 " VALUES (" & dreData.Item("Cod_Almacen") & _
                                                 "," & dreData.Item("Cod_Articulo") & _
                                                 ",'" & SqlTexto(dreData.Item("Ubic1")) & _
                                                 "','" & SqlTexto(dreData.Item("Ubic2")) & _
                                                 "','" & SqlTexto(dreData.Item("Ubic3")) & _
                                                 "','" & SqlTexto(dreData.Item("Ubic4")) & _
                                                 "','" & SqlTexto(dreData.Item("Ubic5")) & _
                                                 "'," & dreData.Item("Stock_Actual").ToString.Replace(",", ".") & _
                                                 ")"

                    ' The same IN list guard as in the delete and select phases keeps all three
                    ' phases in step.
                    Case Opciones.AlmacenArticulos
                        If strAlmacenesStock <> "" Then comCommand.CommandText = "INSERT INTO Almacen_Articulos (Cod_Almacen, Cod_Articulo, Stock_Actual)" & _
                                                 " VALUES (" & dreData.Item("Cod_Almacen") & _
                                                 "," & dreData.Item("Cod_Articulo") & _
                                                 "," & dreData.Item("Stock_Actual").ToString.Replace(",", ".") & _
                                                 ")"
                    ' Fecha is concatenated through the default date-to-text conversion, so the
                    ' stored text follows the machine's current date format rather than a fixed
                    ' one.
                    Case Opciones.UbicarEnlazarCompra
                        If bolUbicarEnlazarCompra Then comCommand.CommandText = "INSERT INTO Entradas (Cod_Ejercicio, Cod_Almacen, Codigo, Proveedor, Documento, Fecha)" & _
                        " VALUES (" & dreData.Item("Cod_Ejercicio") & _
                                                 ", " & dreData.Item("Cod_Almacen") & _
                                                 ", " & dreData.Item("Codigo") & _
                                                 ", " & dreData.Item("Proveedor") & _
                                                 ", '" & SqlTexto(dreData.Item("Documento")) & _
                                                 "'" & _
                                                 ", '" & dreData.Item("Fecha") & _
                                                 "'" & _
                                                 ")"

                    Case Opciones.UbicarEnlazarTraspaso

                        If bolUbicarEnlazarTraspaso Then comCommand.CommandText = "INSERT INTO Traspasos (Cod_Ejercicio, Alm_Origen, Codigo, Fecha)" & _
                                                 " VALUES (" & dreData.Item("Cod_Ejercicio") & _
                                                 ", " & dreData.Item("Alm_Origen") & _
                                                 ", " & dreData.Item("Codigo") & _
                                                 ", '" & dreData.Item("Fecha") & _
                                                 "'" & _
                                                 ")"
                    ' The server's Pedido goes into Unidades with the comma-to-dot fix, and
                    ' Cod_Cliente from the header goes into Cliente.
                    Case Opciones.Prefacturas_Clientes

                        comCommand.CommandText = "INSERT INTO Prefacturas_Clientes (Codigo, Num_Linea, Cod_Articulo, CualidadX, CualidadY, Unidades, Ubic1, Ubic2, Ubic3, Ubic4, Ubic5, Cliente )" & _
                                                  " VALUES (" & dreData.Item("Codigo") & _
                                                 ", " & dreData.Item("Num_Linea") & _
                                                 ", " & dreData.Item("Cod_Articulo") & _
                                                 ", " & dreData.Item("CualidadX") & _
                                                 ", " & dreData.Item("CualidadY") & _
                                                 ", " & dreData.Item("Pedido").ToString.Replace(",", ".") & _
                                                 ", '" & SqlTexto(dreData.Item("Ubic1")) & _
                                                 "', '" & SqlTexto(dreData.Item("Ubic2")) & _
                                                 "', '" & SqlTexto(dreData.Item("Ubic3")) & _
                                                 "', '" & SqlTexto(dreData.Item("Ubic4")) & _
                                                 "', '" & SqlTexto(dreData.Item("Ubic5")) & _
                                                 "'," & dreData.Item("Cod_Cliente") & _
                                                 ")"
                End Select

                ' Runs the INSERT built for this row. A repeated key against a PRIMARY KEY or
                ' UNIQUE constraint raises an exception here that Cargar does not catch.
                comCommand.ExecuteNonQuery()
            Loop
            ' Closed before returning, so the next Cargar call can open its own reader on
            ' conServer.
            dreData.Close()
        Else
            ' Resets the counter, so the progress text and count restart from 0 for the import
            ' pass.
            conta = 0
            For Each carpeta As String In carpetaEANChkprov
                sr = New StreamReader(carpeta)
                Do
                    If conta Mod 250 = 0 Then
                        lblI.Text = "Registro: " & conta.ToString & " de " & pgb2.Maximum
                        lblI.Refresh()

                        Me.Refresh()
                    End If
                    conta = conta + 1
                    pgb2.Increment(1)
                    line = sr.ReadLine()

                    ' Comparing with Nothing through <> treats Nothing as an empty string, so both
                    ' the end-of-file Nothing and blank lines are skipped without an insert.
                    If line <> Nothing Then
                        Dim Titular() As String = line.Split(","c)
                        ' A line needs at least two comma fields, both non-empty, and any fields
                        ' after the second are ignored. Example: "A1, B2" stores Cod_Barras A1 and
                        ' EANProv B2, while "A1" or "A1," stores nothing. The emptiness check runs
                        ' before trimming, so a field of only spaces passes and is stored as ''.
                        If Titular.Length > 1 AndAlso (Titular(0) <> String.Empty And Titular(1) <> String.Empty) Then

                            comCommand.CommandText = "INSERT INTO EANChkProv (Cod_Barras, EANProv)" & _
                                                     " VALUES ('" & SqlTexto(Titular(0).Trim()) & "', '" & SqlTexto(Titular(1).Trim()) & "')"

                            comCommand.ExecuteNonQuery()
                        End If
                    End If
                Loop Until line Is Nothing
                sr.Close()
            Next
        End If

        ' Commit writes the whole table at once; disposing the transaction afterwards leaves
        ' conLorvaLia open for the next stage.
        sqlTrans.Commit()
        sqlTrans.Dispose()
    End Sub

    ''' <summary>
    ''' Drives the whole export when the form first appears: paths and connection, arguments, a
    ''' fresh database, parameters, each load in a fixed order, and finally the zip and exit.
    ''' Nothing waits for user input; the form only shows progress.
    ''' </summary>
    Private Sub frmMain_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        Dim conGalviRixnect As TSUTConnect.clsConnect
        Dim conAlrivanCrypto As BelbeVex.clsCrypto

        Dim strDateTimeODT As String
        Dim comComand As SqlCommand = Nothing
        Dim dreData As SqlDataReader = Nothing
        Dim strSql As String = Nothing

        Dim args() As String = Environment.GetCommandLineArgs()

        ' The working database is named after this machine, for example "PC01_AlrivanMST.db3", so
        ' several machines sharing the exchange folder each build their own file.
        strDateTimeODT = My.Computer.Name & "_AlrivanMST.db3"

        ' RutaIntercambioDatos gives the exchange root. When the ini or key is missing, GetIni
        ' returns "" and the program folder is used instead; either way the files go into its Data
        ' subfolder, so a root X gives X\Data.
        strPathDB = GetIni("RutaIntercambioDatos")
        If strPathDB = "" Then
            strPathDB = Path.Combine(Application.StartupPath, "Data")
        Else
            strPathDB = Path.Combine(strPathDB, "Data")
        End If

        ' Leftover shared files from an earlier run are removed first, so a run that fails before
        ' the copy below leaves no stale AlrivanMST.db3 to be taken for fresh data.
        If File.Exists(Path.Combine(strPathDB, "AlrivanMST.db3")) Then File.Delete(Path.Combine(strPathDB, "AlrivanMST.db3"))
        If File.Exists(Path.Combine(strPathDB, "AlrivanMST.sdf")) Then File.Delete(Path.Combine(strPathDB, "AlrivanMST.sdf"))

        ' strDB is the fixed-name copy used only for the zip. From the next line on, strPathDB is
        ' the per-machine working file that CrearDatabase and Cargar use.
        Dim strDB As String = Path.Combine(strPathDB, "AlrivanMST.db3")
        strPathDB = Path.Combine(strPathDB, strDateTimeODT)

        conGalviRixnect = New TSUTConnect.clsConnect
        conAlrivanCrypto = New BelbeVex.clsCrypto

        ' Aplicacion is set before Cargar is called on this object, and Servidor, BaseDatos,
        ' Usuario and Password are read only afterwards.
        conGalviRixnect.Aplicacion = "AlrivanGEST"
        conGalviRixnect.Cargar()

        ' Usuario and Password pass through UnEncryptStr before being placed in the SQL Server
        ' connection string. Both helper objects are released right after.
        conServer.ConnectionString = "Server=" & conGalviRixnect.Servidor & ";Database=" & _
                                        conGalviRixnect.BaseDatos & ";Uid=" & _
                                        conAlrivanCrypto.UnEncryptStr(conGalviRixnect.Usuario) & ";Pwd=" & _
                                        conAlrivanCrypto.UnEncryptStr(conGalviRixnect.Password)

        conAlrivanCrypto = Nothing
        conGalviRixnect = Nothing

        ' Lets the newly shown form paint once before the long synchronous work starts on the UI
        ' thread.
        Application.DoEvents()

        ' Both start at 0, so leaving out emp: or inv: means company 0 or no inventory order.
        intEmpresa = 0
        intInvOrden = 0

        Try
            ' GetCommandLineArgs also returns the program path first; split on ':', a path like
            ' C:\dir\app.exe yields "c", which matches no case. Keys are lowercased, so EMP:12
            ' also works, and unknown keys are ignored. A missing colon or a non-numeric value
            ' throws, and the Catch shows the expected format and ends the program.
            For Each str As String In args
                Dim strParam() As String = Split(Trim(str), ":")
                Select Case LCase(strParam(0))
                    Case "emp"
                        intEmpresa = Convert.ToInt32(strParam(1))
                    Case "alm"
                        intAlmacen = Convert.ToInt32(strParam(1))
                    Case "inv"
                        intInvOrden = Convert.ToInt32(strParam(1))
                End Select
            Next
        Catch ex As Exception
            MsgBox("Parámetros de línea de comandos incorrectos." & vbLf & _
                   "Formato: emp:[Empresa] alm:[Almacén] inv:[Inventario]", MsgBoxStyle.Exclamation, "¡ Atención !")
            End
        End Try

        'Mostrar el estado de progreso de la operación
        Me.pgb1.Maximum = 17
        ' pgb1 advances one step per stage. Each stage sets lblI2 and repaints before its Cargar
        ' call, because the loads block the UI thread.
        Me.lblI2.Text = "Creando Base de Datos"
        Me.lblI2.Refresh()
        Me.pgb1.Increment(1)

        ' Recreates the file and leaves conLorvaLia closed. On failure the sub returns before any
        ' load, and the form stays open.
        If Not CrearDatabase() Then Exit Sub
        '--- CREACION DE LA BASE DE DATOS ---

        conServer.Open()

        ' Reopens the freshly created file; this connection now stays open through every Cargar
        ' call below.
        conLorvaLia.ConnectionString = "Data Source=" & strPathDB
        conLorvaLia.Open()

        ' Checks that the company exists before any parameter lookup. If it does not, End
        ' terminates the program at once, leaving only the empty file from CrearDatabase.
        strSql = "SELECT Codigo FROM Empresas WHERE Codigo =" & intEmpresa
        comComand = New SqlCommand(strSql, conServer)
        dreData = comComand.ExecuteReader

        If Not dreData.Read Then
            MsgBox("La empresa especificada no existe", MsgBoxStyle.Exclamation, "¡ Atención !")
            dreData.Close()
            dreData = Nothing
            End
        End If

        dreData.Close()

        ' Every parameter is read once, before any load. Val turns a missing value into 0, and
        ' each Boolean setting is true for any nonzero number, so "2" gives True.
        intEmpArt = Val(DevParametroEmpresa(intEmpresa, "Emp_Articulos"))
        intEmpCli = Val(DevParametroEmpresa(intEmpresa, "Emp_Clientes"))
        intEmpProv = Val(DevParametroEmpresa(intEmpresa, "Emp_Proveedores"))
        bolProvPadreHijoCap = (Val(DevParametroEmpresa(intEmpresa, "ProvPadreHijoCap")) <> 0)
        bolControlArticuloProv = (Val(DevParametroEmpresa(intEmpresa, "TER_ControlArticulosProv")) <> 0)

        intTarifa = Val(DevParametroEmpresa(intEmpresa, "Cap_TarifaPvpCapturador"))
        intTarifaP = Val(DevParametroEmpresa(intEmpresa, "Cap_TarifaPromCapturador"))
        ' Kept as raw text because it is pasted into IN lists; it is not checked for format.
        strAlmacenesStock = DevParametroEmpresa(intEmpresa, "Cap_CargarStockAlmacenes")
        bolUbicarEnlazarCompra = (Val(DevParametroEmpresa(intEmpresa, "Cap_UbicarEnlazarCompra")) <> 0)
        bolUbicarEnlazarTraspaso = (Val(DevParametroEmpresa(intEmpresa, "Cap_UbicarEnlazarTraspaso")) <> 0)

        Me.lblI2.Text = "Fichero: Empresas"
        Me.lblI2.Refresh()
        Me.pgb1.Increment(1)
        Me.Refresh()

        ' Empresa loads first because it sets intAlmacenPD, which the warehouse, article, TPV and
        ' scale stages filter on.
        Cargar(Opciones.Empresa)

        Me.lblI2.Text = "Fichero: Empresas Parámetros"
        Me.lblI2.Refresh()
        Me.pgb1.Increment(1)
        Me.Refresh()

        Cargar(Opciones.EmpresasParametros)

        Me.lblI2.Text = "Fichero: Empresas Parámetros Valores"
        Me.lblI2.Refresh()
        Me.pgb1.Increment(1)
        Me.Refresh()

        Cargar(Opciones.EmpresasParametrosValores)

        Me.lblI2.Text = "Fichero: Almacenes"
        Me.lblI2.Refresh()
        Me.pgb1.Increment(1)
        Me.Refresh()

        ' Almacen must run before Articulo, because it may fill intTarifa and intTarifaP from the
        ' default warehouse.
        Cargar(Opciones.Almacen)

        Me.lblI2.Text = "Fichero: Proveedores"
        Me.lblI2.Refresh()
        Me.pgb1.Increment(1)
        Me.Refresh()

        Cargar(Opciones.Proveedor)

        Me.lblI2.Text = "Fichero: Clientes"
        Me.lblI2.Refresh()
        Me.pgb1.Increment(1)
        Me.Refresh()

        Cargar(Opciones.Clientes)

        Me.lblI2.Text = "Fichero: Artículos"
        Me.lblI2.Refresh()
        Me.pgb1.Increment(1)
        Me.Refresh()

        ' Uses intTarifa, intTarifaP, intAlmacenPD and intInvOrden as they stand after the earlier
        ' stages.
        Cargar(Opciones.Articulo)

        Me.lblI2.Text = "Fichero: Códigos de Barra"
        Me.lblI2.Refresh()
        Me.pgb1.Increment(1)
        Me.Refresh()

        Cargar(Opciones.ArticulosCBarras)

        Me.lblI2.Text = "Fichero: Códigos de Barra - Competencia"
        Me.lblI2.Refresh()
        Me.pgb1.Increment(1)
        Me.Refresh()

        Cargar(Opciones.EANCompetencia)

        Me.lblI2.Text = "Fichero: Unidades de Medida"
        Me.lblI2.Refresh()
        Me.pgb1.Increment(1)
        Me.Refresh()

        Cargar(Opciones.UnidadMedida)

        Me.lblI2.Text = "Fichero: Sondeos - Tipos_Promoción"
        Me.lblI2.Refresh()
        Me.pgb1.Increment(1)
        Me.Refresh()

        Cargar(Opciones.SondeosTipoPromocion)

        Me.lblI2.Text = "Fichero: Sondeos - Empresas"
        Me.lblI2.Refresh()
        Me.pgb1.Increment(1)
        Me.Refresh()

        Cargar(Opciones.SondeosEmpresas)

        Me.lblI2.Text = "Fichero: Sondeos - Plantillas"
        Me.lblI2.Refresh()
        Me.pgb1.Increment(1)
        Me.Refresh()

        ' Template lines share this step with the templates, so the label keeps showing Plantillas
        ' while the lines load.
        Cargar(Opciones.SondeoPlantillas)
        Me.pgb1.Increment(1)
        Me.Refresh()

        Cargar(Opciones.SondeoPlantillasLineas)

        Me.lblI2.Text = "Fichero: Referencias de Artículos"
        Me.lblI2.Refresh()
        Me.pgb1.Increment(1)
        Me.Refresh()

        Cargar(Opciones.ArticulosRef)

        Me.lblI2.Text = "Fichero: Claves de Regularización"
        Me.lblI2.Refresh()
        Me.pgb1.Increment(1)
        Me.Refresh()

        Cargar(Opciones.ClavesRegularizacion)

        Me.lblI2.Text = "Fichero: EAN Check Proveedor"
        Me.lblI2.Refresh()
        Me.pgb1.Increment(1)
        Me.Refresh()

        ' This stage reads the eanchkprov text files next to the program instead of the server.
        Cargar(Opciones.EANChkProv)

        Me.lblI2.Text = "Fichero: TPV Parametros"
        Me.lblI2.Refresh()
        Me.pgb1.Increment(1)
        Me.Refresh()

        ' Both this stage and the next filter on intAlmacenPD, set by the Empresa stage.
        Cargar(Opciones.TPVParametros)

        Me.lblI2.Text = "Fichero: Balanzas Articulos"
        Me.lblI2.Refresh()
        Me.pgb1.Increment(1)
        Me.Refresh()

        Cargar(Opciones.BalanzasArticulos)

        Me.lblI2.Text = "Fichero: Almacén Ubicaciones Valores"
        Me.lblI2.Refresh()
        Me.pgb1.Increment(1)
        Me.Refresh()

        Cargar(Opciones.AlmacenUbicaciones)

        Me.lblI2.Text = "Fichero: Almacén Articulos Ubicaciones"
        Me.lblI2.Refresh()
        Me.pgb1.Increment(1)
        Me.Refresh()

        Cargar(Opciones.AlmacenArticulosUbic)

        ' The three optional stages run only when their setting is on, matching the guards inside
        ' Cargar.
        If strAlmacenesStock <> "" Then
            Me.lblI2.Text = "Fichero: Almacén Articulos"
            Me.lblI2.Refresh()
            Me.pgb1.Increment(1)
            Me.Refresh()

            Cargar(Opciones.AlmacenArticulos)
        End If

        If bolUbicarEnlazarCompra Then
            Me.lblI2.Text = "Fichero: Entradas"
            Me.lblI2.Refresh()
            Me.pgb1.Increment(1)
            Me.Refresh()

            Cargar(Opciones.UbicarEnlazarCompra)
        End If

        If bolUbicarEnlazarTraspaso Then
            Me.lblI2.Text = "Fichero: Traspasos"
            Me.lblI2.Refresh()
            Me.pgb1.Increment(1)
            Me.Refresh()

            Cargar(Opciones.UbicarEnlazarTraspaso)
        End If

        Me.lblI2.Text = "Fichero: Prefacturas Clientes"
        Me.lblI2.Refresh()
        Me.pgb1.Increment(1)
        Me.Refresh()

        Cargar(Opciones.Prefacturas_Clientes)

        ' Both connections are closed once all loads finish, before the file is copied and zipped
        ' below.
        conLorvaLia.Close()
        conServer.Close()

        Me.lblI2.Text = "Comprimiendo base de datos"
        Me.lblI2.Refresh()
        Me.pgb1.Increment(1)
        Me.Refresh()

        Try
            ' Replace changes every occurrence of "db3" in the whole path, not only the extension.
            ' Example: "...\Data\PC01_AlrivanMST.db3" becomes "...\Data\PC01_AlrivanMST.zip". A
            ' folder name containing "db3" would change as well.
            If File.Exists(Replace(strPathDB, "db3", "zip")) Then File.Delete(Replace(strPathDB, "db3", "zip"))
            ' The per-machine file is copied to the fixed name AlrivanMST.db3, so the archive
            ' entry always has the same name whatever machine built it.
            File.Copy(strPathDB, strDB, True)
            ' AddFile with an empty directory path puts the entry at the archive root under its
            ' file name. Save writes the archive beside the per-machine file, under the zip name
            ' deleted just above.
            Using zip As ZipFile = New ZipFile        'DotNetZip
                zip.AddFile(strDB, "")
                zip.Save(Replace(strPathDB, "db3", "zip"))
            End Using
        Catch err As Exception
            ' Any failure while copying or zipping is shown with its full exception text, and
            ' execution still reaches Application.Exit.
            MessageBox.Show(err.ToString(), "PrepSDF", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try

        ' Ends the program after a full run, whether the zip step succeeded or showed an error.
        Application.Exit()

    End Sub
    ''' <summary>
    ''' Compresses one file into a gzip file by reading the whole source into memory and writing it
    ''' through a GZipStream in one call. Despite the stream variable's name, the stream is created
    ''' in Compress mode.
    ''' </summary>
    Private Sub GZipCompresion(ByVal archivoOrigen As String, ByVal archivoDestino As String)
        Dim archivoOrigenStream As FileStream
        Dim archivoDestinoStream As FileStream
        Dim descomprimeStream As System.IO.Compression.GZipStream
        Dim bufferSize As Long
        Dim count As Integer

        Try
            archivoOrigenStream = New FileStream(archivoOrigen, FileMode.Open, FileAccess.Read, FileShare.Read)
            bufferSize = archivoOrigenStream.Length() - 1

            ' The array bound is Length - 1, so a 10-byte file gives bound 9 and 10 elements (0 to
            ' 9); an empty file gives bound -1 and a zero-length array.
            Dim data(bufferSize) As Byte
            count = archivoOrigenStream.Read(data, 0, data.Length)

            archivoOrigenStream.Close()

            archivoDestinoStream = New FileStream(archivoDestino, FileMode.Create, FileAccess.Write)

            ' leaveOpen True leaves the file stream open when the GZipStream closes. Closing the
            ' GZipStream first writes the remaining compressed data and gzip trailer, and only
            ' then is the file stream flushed and closed.
            descomprimeStream = New System.IO.Compression.GZipStream(archivoDestinoStream, System.IO.Compression.CompressionMode.Compress, True)
            descomprimeStream.Write(data, 0, data.Length)

            descomprimeStream.Close()
            archivoDestinoStream.Flush()
            archivoDestinoStream.Close()

        Catch ex As Exception
            ' Errors are shown in a message box and not rethrown, so a caller gets no signal that
            ' compression failed.
            MsgBox(ex.Message, MsgBoxStyle.Critical, "GZipCompresion")
        End Try
    End Sub


    Private Sub frmMain_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

    ''' <summary>
    ''' Reads AlrivanGESTTER_&lt;machine name&gt;.ini from the Data folder under the program
    ''' folder. Lines are name=value, the name match is exact and case-sensitive, and only the text
    ''' up to any second "=" is returned. Any exception, including a missing file, gives "".
    ''' </summary>
    Private Function GetIni(ByVal prmName As String) As String
        Dim numLin As Integer
        Dim ruta As String
        Dim dbContent As String() 'contenido de mi database
        Dim dataDb As String()

        ' With machine name PC01, the file name ends in _PC01.ini.
        ruta = "AlrivanGESTTER_" & My.Computer.Name & ".ini"

        Try

            ruta = Path.Combine(Application.StartupPath, "Data\" & ruta)
            dbContent = File.ReadAllLines(ruta)
            For numLin = 0 To dbContent.Length - 1
                ' The first matching line wins. A line exactly equal to the name but with no "="
                ' makes dataDb(1) throw, and the Catch then returns "" without checking later
                ' lines.
                dataDb = dbContent(numLin).Split("="c)

                If dataDb(0) = prmName Then
                    Return dataDb(1)
                End If
            Next
        Catch ex As Exception

        End Try

        Return ""
    End Function
End Class
