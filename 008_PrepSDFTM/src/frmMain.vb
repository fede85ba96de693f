' Builds a fresh SQLite database file for one company and one warehouse by copying selected tables
' from a SQL Server database, driven by two command-line arguments. When the form is shown it
' reads an optional exchange-folder setting through GetIni, removes older fixed-name files, builds
' the server connection string, then calls CrearDatabase to create the empty schema and Cargar
' once per table in a fixed order. Cargar uses the two connections held by the form and the tariff
' fields: the warehouse pass sets intTarifa and intTarifaP and the later article pass reads them,
' so Almacen must load before Articulo. Progress is shown on two bars and two labels, and the
' application exits once the last table is copied.
Imports System.Data.SqlClient
Imports System.IO
Imports TSUTConnect
Imports BelbeVex

Public Class frmMain

    ''' <summary>
    ''' Selects which table Cargar handles; each value is matched by name in Cargar's DELETE, COUNT,
    ''' SELECT and INSERT Select Case blocks.
    ''' </summary>
    Public Enum Opciones
        UnidadMedida
        Almacen
        Empresa
        Articulo
        Proveedor
        ArticulosCBarras
        Clientes
        SondeosTipoPromocion
        SondeosEmpresas
        ArticulosRef
        Cualidades
        Cualidades_Des
        AlmacenUbicaciones
        AlmacenArticulos
        MovUbicaciones 'No se ha implementado
        EmpresasParametros
        EmpresasParametrosValores
    End Enum

    ''' <summary>
    ''' Local SQLite connection, typed Object so calls such as CreateFile, Open and State are bound
    ''' at run time. CrearDatabase opens and closes it for the schema, and frmMain_Shown reopens it
    ''' for every Cargar call.
    ''' </summary>
    Dim conLorvaLia As Object = New Data.SQLite.SQLiteConnection
    ''' <summary>
    ''' SQL Server source connection; its connection string is built in frmMain_Shown and it is
    ''' opened only after CrearDatabase has succeeded.
    ''' </summary>
    Dim conServer As New SqlClient.SqlConnection
    ''' <summary>
    ''' Tariff code of the requested warehouse, set during the Almacen pass and used as Cod_Tarifa
    ''' for Pvp in the Articulo query; it keeps 0 if no warehouse row matches.
    ''' </summary>
    Dim intTarifa As Integer
    ''' <summary>
    ''' Tariff code used for PvpP in the Articulo query, set together with intTarifa from the
    ''' TarifaProm column of the requested warehouse.
    ''' </summary>
    Dim intTarifaP As Integer
    ''' <summary>
    ''' Refreshed from the company row at the start of every Cargar call; in the Articulo pass it
    ''' decides whether Cod_Prov is read from Articulos_Ref or written as 0.
    ''' </summary>
    Dim bolControlArticuloProv As Boolean
    ''' <summary>
    ''' Full path of the SQLite file, built in frmMain_Shown from the folder setting plus the
    ''' machine name; CrearDatabase deletes and recreates this file.
    ''' </summary>
    Dim strPathDB As String

    ''' <summary>
    ''' Returns True only after every CREATE statement has run. On an SQLiteException it shows the
    ''' message, closes the connection and deletes the partly built file, then returns False, which
    ''' makes frmMain_Shown stop before any data is copied. Exceptions of other types are not caught
    ''' here.
    ''' </summary>
    Private Function CrearDatabase() As Boolean
        Dim cmd As Data.SQLite.SQLiteCommand = Nothing
        Dim strCmdExe As String

        ' The result starts as False so that leaving through the Catch reports failure.
        CrearDatabase = False
        Try
            ' Deleting the old file means each run starts from an empty database; without it the
            ' CREATE TABLE statements would fail on tables that already exist.
            If File.Exists(strPathDB) Then
                File.Delete(strPathDB)
            End If

            ' Creates the empty database file, which the connection string then points at.
            conLorvaLia.CreateFile(strPathDB)
            conLorvaLia.ConnectionString = "Data Source=" & strPathDB
            conLorvaLia.Open()

            'Creando las tablas
            lblI.Text = "Creando Tabla Articulos"
            ' Refresh repaints the label at once, because this work runs on the UI thread inside
            ' the Shown handler and no messages are processed between statements.
            lblI.Refresh()
            ' SQLite accepts the SQL Server style type names and named constraints and stores
            ' values by type affinity. Codigo is the primary key, so an article code that arrives
            ' twice from the server makes its second insert in Cargar raise an SQLiteException.
            strCmdExe = "CREATE TABLE [Articulos] ( [Codigo] [int] NOT NULL CONSTRAINT [DF_Cap_Articulos_Codigo] DEFAULT (0), [Nombre] [nvarchar] (60) NOT NULL CONSTRAINT [DF_Cap_Articulos_Nombre] DEFAULT (''), [UMedida] [smallint] NOT NULL CONSTRAINT [DF_Cap_Articulos_UMedida] DEFAULT (0), [Volumen] [money] NOT NULL CONSTRAINT [DF_Cap_Articulos_Volumen] DEFAULT (0), [Peso] [money] NOT NULL CONSTRAINT [DF_Cap_Articulos_Peso] DEFAULT (0), [Control_Caducidad] [bit] NOT NULL CONSTRAINT [DF_Cap_Articulos_Control_Caducidad] DEFAULT (0), [MotivoBaja] [smallint] NOT NULL CONSTRAINT [DF_Cap_Articulos_MotivoBaja] DEFAULT (0), [Pvp] [money] NOT NULL CONSTRAINT [DF_Cap_Articulos_Pvp] DEFAULT (0), [PvpP] [money] NOT NULL CONSTRAINT [DF_Cap_Articulos_PvpP] DEFAULT (0), [Bloqueo] [bit] NOT NULL CONSTRAINT [DF_Cap_Articulos_Bloqueo] DEFAULT (0), [Cod_Prov] [int] NOT NULL CONSTRAINT [DF_Cap_Articulos_Cod_Prov] DEFAULT (0), [UxCaja] [int] NOT NULL CONSTRAINT [DF_Cap_Articulos_UxCaja] DEFAULT (0), [Stock] [money] NOT NULL CONSTRAINT [DF_Cap_Articulos_Stock] DEFAULT (0), [CualidadX] [int] NOT NULL CONSTRAINT [DF_Cap_Articulos_CualidadX] DEFAULT (0), [CualidadY] [int] NOT NULL CONSTRAINT [DF_Cap_Articulos_CualidadY] DEFAULT (0), CONSTRAINT [PK_Cap_Articulos] PRIMARY KEY (Codigo))"
            ' One command object is reused for every statement below by changing CommandText; the
            ' Finally block disposes it.
            cmd = New Data.SQLite.SQLiteCommand(strCmdExe, conLorvaLia)
            cmd.ExecuteNonQuery()

            lblI.Text = "Creando Tabla Articulos_CBarras"
            lblI.Refresh()
            ' Cod_Barras is unique, so two server rows with the same barcode make the barcode load
            ' fail; because Cargar trims the value first, codes that differ only in leading or
            ' trailing spaces also collide.
            strCmdExe = "CREATE TABLE [Articulos_CBarras] ( [Cod_Articulo] [int] NOT NULL CONSTRAINT [DF_Cap_Articulos_CBarras_Cod_Articulo] DEFAULT (0), [Cod_Barras] [nvarchar] (20) NOT NULL CONSTRAINT [DF_Cap_Articulos_CBarras_Cod_Barras] DEFAULT (''),[CualidadX] [int] NOT NULL CONSTRAINT [DF_Articulos_CBarras_CualidadX] DEFAULT (0), [CualidadY] [int] NOT NULL CONSTRAINT [DF_Articulos_CBarras_CualidadY] DEFAULT (0), CONSTRAINT [IX_Cap_Articulos_CBarras] UNIQUE (Cod_Barras))"
            cmd.CommandText = strCmdExe
            cmd.ExecuteNonQuery()
            ' Non-unique index so the barcodes of one article can be found by Cod_Articulo.
            strCmdExe = "CREATE INDEX IX_Cap_Articulos_CBarras_2 ON Articulos_CBarras (Cod_Articulo)"
            cmd.CommandText = strCmdExe
            cmd.ExecuteNonQuery()

            lblI.Text = "Creando Tabla Unidades_Medida"
            lblI.Refresh()
            ' Code-to-name table for units of measure, keyed by Codigo.
            strCmdExe = "CREATE TABLE [Unidades_Medida] ( [Codigo] [smallint] NOT NULL CONSTRAINT [DF_Unidades_Medida_Codigo] DEFAULT (0), [Nombre] [nvarchar] (20) NOT NULL CONSTRAINT [DF_Unidades_Medida_Nombre] DEFAULT (''), CONSTRAINT [PK_Unidades_Medida] PRIMARY KEY (Codigo))"
            cmd.CommandText = strCmdExe
            cmd.ExecuteNonQuery()

            lblI.Text = "Creando Tabla Proveedores"
            lblI.Refresh()
            ' Padre is filled by Cargar either with the server value or with 0, depending on the
            ' company's ProvPadreHijoCap flag.
            strCmdExe = "CREATE TABLE [Proveedores] ( [Codigo] [int] NOT NULL CONSTRAINT [DF_Cap_Proveedores_Codigo] DEFAULT (0), [Nombre] [nvarchar] (100) NOT NULL CONSTRAINT [DF_Cap_Proveedores_Nombre] DEFAULT (''), [Nombre_Comercial] [nvarchar] (100) NOT NULL CONSTRAINT [DF_Cap_Proveedores_Nombre_Comercial] DEFAULT (''), [Padre] [int] NOT NULL CONSTRAINT [DF_Cap_Proveedores_Padre] DEFAULT (0), CONSTRAINT [PK_Cap_Proveedores] PRIMARY KEY (Codigo))"
            cmd.CommandText = strCmdExe
            cmd.ExecuteNonQuery()

            lblI.Text = "Creando Tabla Clientes"
            lblI.Refresh()
            strCmdExe = "CREATE TABLE [Clientes] ( [Codigo] [int] NOT NULL CONSTRAINT [DF_Clientes_Codigo] DEFAULT (0), [Nombre] [nvarchar] (100) NOT NULL CONSTRAINT [DF_Clientes_Nombre] DEFAULT (''), CONSTRAINT [PK_Clientes] PRIMARY KEY (Codigo))"
            cmd.CommandText = strCmdExe
            cmd.ExecuteNonQuery()

            lblI.Text = "Creando Tabla Almacenes"
            lblI.Refresh()
            ' Holds up to five location component names and five initial values per warehouse. The
            ' server's Tarifa and TarifaProm columns are not stored here; Cargar reads them only
            ' to set the tariff fields.
            strCmdExe = "CREATE TABLE [Almacenes] ( [Codigo] [smallint] NOT NULL CONSTRAINT [DF_Almacenes_Codigo] DEFAULT (0), [Nombre] [nvarchar] (50) NOT NULL CONSTRAINT [DF_Almacenes_Nombre] DEFAULT (''), [ControlUbicacion] [bit] NOT NULL CONSTRAINT [DF_Almacenes_ControlUbicacion] DEFAULT (0), " &
                               " [Ubic_Compo_1] [nvarchar] (50) NOT NULL CONSTRAINT [DF_Almacenes_Ubic_Compo_1] DEFAULT (''), [Ubic_Compo_2] [nvarchar] (50) NOT NULL CONSTRAINT [DF_Almacenes_Ubic_Compo_2] DEFAULT (''), [Ubic_Compo_3] [nvarchar] (50) NOT NULL CONSTRAINT [DF_Almacenes_Ubic_Compo_3] DEFAULT (''), [Ubic_Compo_4] [nvarchar] (50) NOT NULL CONSTRAINT [DF_Almacenes_Ubic_Compo_4] DEFAULT (''), [Ubic_Compo_5] [nvarchar] (50) NOT NULL CONSTRAINT [DF_Almacenes_Ubic_Compo_5] DEFAULT ('')," &
                               " [Ubic_Ini_Ubic1] [nvarchar] (5) NOT NULL CONSTRAINT [DF_Almacenes_Ubic_Ini_Ubic1] DEFAULT (''), [Ubic_Ini_Ubic2] [nvarchar] (5) NOT NULL CONSTRAINT [DF_Almacenes_Ubic_Ini_Ubic2] DEFAULT (''), [Ubic_Ini_Ubic3] [nvarchar] (5) NOT NULL CONSTRAINT [DF_Almacenes_Ubic_Ini_Ubic3] DEFAULT (''), [Ubic_Ini_Ubic4] [nvarchar] (5) NOT NULL CONSTRAINT [DF_Almacenes_Ubic_Ini_Ubic4] DEFAULT (''), [Ubic_Ini_Ubic5] [nvarchar] (5) NOT NULL CONSTRAINT [DF_Almacenes_Ubic_Ini_Ubic5] DEFAULT (''), CONSTRAINT [PK_Almacenes] PRIMARY KEY (Codigo))"
            cmd.CommandText = strCmdExe
            cmd.ExecuteNonQuery()

            lblI.Text = "Creando Tabla Empresas"
            lblI.Refresh()
            ' Has no key; Cargar copies only the row whose Codigo is the requested company.
            ' Almacen_Actual is not in Cargar's insert, so it keeps its default of 0.
            strCmdExe = "CREATE TABLE [Empresas] ( [Codigo] [smallint] NOT NULL CONSTRAINT [DF_Empresas_Codigo] DEFAULT (0), [Almacen_PD] [int] NOT NULL CONSTRAINT [DF_Empresas_Almacen_PD] DEFAULT (0), [Almacen_Actual] [int] NOT NULL CONSTRAINT [DF_Empresas_Almacen_Actual] DEFAULT (0), [TER_ControlArticulosProv] [bit] NOT NULL CONSTRAINT [DF_Empresas_TER_ControlArticulosProv] DEFAULT (0))"

            cmd.CommandText = strCmdExe
            cmd.ExecuteNonQuery()

            lblI.Text = "Creando Tabla Ubicaciones"
            lblI.Refresh()
            ' ControlStock is not in Cargar's insert, so every copied row keeps the default 0.
            strCmdExe = "CREATE TABLE [Almacenes_Ubicaciones_Valores] ( [Cod_Almacen] [smallint] NOT NULL CONSTRAINT [DF_Almacenes_Ubicaciones_Valores_Cod_Almacen] DEFAULT (0), [Compo1] [nvarchar] (5) NOT NULL CONSTRAINT [DF_Almacenes_Ubicaciones_Valores_Compo1] DEFAULT (''), [Compo2] [nvarchar] (5) NOT NULL CONSTRAINT [DF_Almacenes_Ubicaciones_Valores_Compo2] DEFAULT (''), [Compo3] [nvarchar] (5) NOT NULL CONSTRAINT [DF_Almacenes_Ubicaciones_Valores_Compo3] DEFAULT (''), [Compo4] [nvarchar] (5) NOT NULL CONSTRAINT [DF_Almacenes_Ubicaciones_Valores_Compo4] DEFAULT (''), [Compo5] [nvarchar] (5) NOT NULL CONSTRAINT [DF_Almacenes_Ubicaciones_Valores_Compo5] DEFAULT (''), [ControlStock] [bit] NOT NULL CONSTRAINT [DF_Almacenes_Ubicaciones_Valores_ControlStock] DEFAULT (0))"
            cmd.CommandText = strCmdExe
            cmd.ExecuteNonQuery()

            lblI.Text = "Creando Tabla Ubic. Artic."
            lblI.Refresh()
            ' Has no primary key or unique constraint, so it accepts whatever rows the server
            ' returns, one per warehouse, article and location set.
            strCmdExe = "CREATE TABLE [Almacen_Articulos_Ubic] ( [Cod_Almacen] [smallint] NOT NULL CONSTRAINT [Almacen_Articulos_Ubic_Cod_Almacen] DEFAULT (0), [Cod_Articulo] [int] NOT NULL CONSTRAINT [Almacen_Articulos_Ubic_Cod_Articulo] DEFAULT (0), [Ubic1] [nvarchar] (5) NOT NULL CONSTRAINT [Almacen_Articulos_Ubic_Valores_Ubic1] DEFAULT (''), [Ubic2] [nvarchar] (5) NOT NULL CONSTRAINT [Almacen_Articulos_Ubic_Valores_Ubic2] DEFAULT (''), [Ubic3] [nvarchar] (5) NOT NULL CONSTRAINT [Almacen_Articulos_Ubic_Valores_Ubic3] DEFAULT (''), [Ubic4] [nvarchar] (5) NOT NULL CONSTRAINT [Almacen_Articulos_Ubic_Valores_Ubic4] DEFAULT (''), [Ubic5] [nvarchar] (5) NOT NULL CONSTRAINT [Almacen_Articulos_Ubic_Valores_Ubic5] DEFAULT (''), [CualidadX] [smallint] NOT NULL CONSTRAINT [Almacen_Articulos_Ubic_Valores_CualidadX] DEFAULT (0), [CualidadY] [smallint] NOT NULL CONSTRAINT [Almacen_Articulos_Ubic_Valores_CualidadX] DEFAULT (0))"
            cmd.CommandText = strCmdExe
            cmd.ExecuteNonQuery()


            lblI.Text = "Creando Tabla Sondeos2_TiposPromociones"
            lblI.Refresh()
            ' Code and name pairs with no key; Cargar fills them ordered by Codigo.
            strCmdExe = "CREATE TABLE [Sondeos2_TiposPromociones] ( [Codigo] [tinyint] NOT NULL CONSTRAINT [DF_Sondeos2_TiposPromociones_Codigo] DEFAULT (0), [Nombre] [varchar] (30) NOT NULL CONSTRAINT [DF_Sondeos2_TiposPromociones_Nombre] DEFAULT (''))"
            cmd.CommandText = strCmdExe
            cmd.ExecuteNonQuery()

            lblI.Text = "Creando Tabla Sondeos2_Empresas"
            lblI.Refresh()
            strCmdExe = "CREATE TABLE [Sondeos2_Empresas] ( [Codigo] [tinyint] NOT NULL CONSTRAINT [DF_Sondeos2_Empresas_Codigo] DEFAULT (0), [Nombre] [varchar] (50) NOT NULL CONSTRAINT [DF_Sondeos2_Empresas_Nombre] DEFAULT (''))"
            cmd.CommandText = strCmdExe
            cmd.ExecuteNonQuery()

            lblI.Text = "Creando Tabla Articulos_Ref"
            lblI.Refresh()
            ' The constraint names contain a space inside the brackets, which is allowed because
            ' brackets quote the whole identifier.
            strCmdExe = "CREATE TABLE [Articulos_Ref] ( [Cod_Articulo] [int] NOT NULL CONSTRAINT [DF_ Articulos_Ref_Cod_Articulo] DEFAULT (0), [Cod_Prov] [int] NOT NULL CONSTRAINT [DF_ Articulos_Ref_Cod_Prov] DEFAULT (0))"
            cmd.CommandText = strCmdExe
            cmd.ExecuteNonQuery()

            ' Non-unique index for finding supplier references by article.
            strCmdExe = "CREATE INDEX [IX_Cap_Articulos_Ref] ON Articulos_Ref (Cod_Articulo)"
            cmd.CommandText = strCmdExe
            cmd.ExecuteNonQuery()

            lblI.Text = "Creando Tablas de Cualidades"
            lblI.Refresh()
            ' Nombre gets an unnamed default, unlike the other columns in this schema.
            strCmdExe = "CREATE TABLE [Cualidades]" &
                        "(" &
                        "[Codigo] [smallint] NOT NULL CONSTRAINT [DF_Cualidades_Codigo] DEFAULT(0)," &
                        "[Nombre] [varchar](15) NOT NULL DEFAULT('')" &
                        ")"
            cmd.CommandText = strCmdExe
            cmd.ExecuteNonQuery()

            ' Cod_Cualidad and Codigo are not declared NOT NULL here, unlike the code columns of
            ' the other tables.
            strCmdExe = "CREATE TABLE [Cualidades_Des]" &
                        "(" &
                        "[Cod_Cualidad] [smallint] CONSTRAINT [DF_Cualidades_Des_Cod_Cualidad] DEFAULT(0)," &
                        "[Codigo] [smallint] CONSTRAINT [DF_Cualidades_Des_Codigo] DEFAULT(0)," &
                        "[Nombre] [varchar](15) NOT NULL DEFAULT('')" &
                        ")"
            cmd.CommandText = strCmdExe
            cmd.ExecuteNonQuery()

            ' The composite index matches a lookup by quality code followed by value code.
            strCmdExe = "CREATE INDEX [IX_Cualidades_Des_Codigo] ON Cualidades_Des (Cod_Cualidad,Codigo)"
            cmd.CommandText = strCmdExe
            cmd.ExecuteNonQuery()

            'Nuevas tablas de parámetros
            lblI.Text = "Creando Tabla Empresas_Parametros"
            lblI.Refresh()
            ' The bit columns receive integer values built with CInt in Cargar, and the two text
            ' columns receive parameters.
            strCmdExe = "CREATE TABLE [Empresas_Parametros]" &
                       "( " &
                       "[Id] [int] NOT NULL CONSTRAINT [DF_Empresas_Parametros_Id] DEFAULT (0), " &
                       "[Prm_Nombre] [varchar](50) NOT NULL CONSTRAINT [DF_Empresas_Parametros_Prm_Nombre] DEFAULT (''), [IdGrupo] [smallint] NOT NULL CONSTRAINT [DF_Empresas_Parametros_IdGrupo] DEFAULT (0), [Tipo] [tinyint] NOT NULL CONSTRAINT [DF_Empresas_Parametros_Tipo] DEFAULT (0), [Visible] [bit] NOT NULL CONSTRAINT [DF_Empresas_Parametros_Visible] DEFAULT (0), [SoloLectura] [bit] NOT NULL CONSTRAINT [DF_Empresas_Parametros_SoloLectura] DEFAULT (0), [ValorDefecto] [varchar](255) NOT NULL CONSTRAINT [DF_Empresas_Parametros_ValorDefecto] DEFAULT (''), [ValorExclusivo] [bit] NOT NULL CONSTRAINT [DF_Empresas_Parametros_ValorExclusivo] DEFAULT (0), [ForzarCarga] [bit] NOT NULL CONSTRAINT [DF_Empresas_Parametros_ForzarCarga] DEFAULT (0), [Pwd] [bit] NOT NULL CONSTRAINT [DF_Empresas_Parametros_Pwd] DEFAULT (0), [Runtime] [bit] NOT NULL CONSTRAINT [DF_Empresas_Parametros_Runtime] DEFAULT (0)" &
                       ")"
            cmd.CommandText = strCmdExe
            cmd.ExecuteNonQuery()

            lblI.Text = "Creando Tabla Empresas_Parametros_Valores"
            lblI.Refresh()
            ' SQLite does not enforce the declared varchar length, so values longer than 2000
            ' characters are still stored.
            strCmdExe = "CREATE TABLE [Empresas_Parametros_Valores]( " &
                        "[IdPrm] [int] NOT NULL CONSTRAINT [DF_Empresas_Parametros_IdPrm] DEFAULT (0), " &
                        "[Valor] [varchar](2000) NOT NULL CONSTRAINT [DF_Empresas_Parametros_Valor] DEFAULT ('')" &
                        ")"
            cmd.CommandText = strCmdExe
            cmd.ExecuteNonQuery()

            ' Success is recorded as soon as the last table exists.
            CrearDatabase = True

            lblI.Text = "Base Datos creada"
            lblI.Refresh()

            ' Closed here; frmMain_Shown reopens it on the same path before loading data.
            conLorvaLia.Close()

        Catch ex As Data.SQLite.SQLiteException
            ' The partial file is deleted so that a failed schema never stays on disk looking like
            ' a usable database.
            MsgBox(ex.Message, MsgBoxStyle.Critical, "Error")
            If conLorvaLia.State = ConnectionState.Open Then conLorvaLia.Close()
            If File.Exists(strPathDB) Then File.Delete(strPathDB)

        Finally
            ' Runs on both paths; the connection is already closed by then.
            If Not cmd Is Nothing Then cmd.Dispose()
        End Try
    End Function

    Private Sub AgregarParametros(ByVal cmd As Data.SQLite.SQLiteCommand, ByVal rdr As SqlDataReader, ByVal ParamArray campos() As String)
        For Each campo As String In campos
            cmd.Parameters.AddWithValue("@" & campo, rdr.Item(campo).ToString)
        Next
    End Sub

    ''' <summary>
    ''' Copies one table from the server into the open SQLite file. It looks up the company, empties
    ''' the local table, counts the server rows for pgb2, then reads the server rows and inserts
    ''' them one by one inside a single SQLite transaction. It needs conServer and conLorvaLia
    ''' open and two command line arguments: company code, then warehouse code.
    ''' </summary>
    Private Sub Cargar(ByVal opcion As Opciones)
        Dim cmd As SqlCommand
        ' Starts unbound; it is replaced by the DELETE command bound to conLorvaLia and then
        ' reused for every insert by changing CommandText.
        Dim cmdSQlite As Data.SQLite.SQLiteCommand = New Data.SQLite.SQLiteCommand
        Dim tran As Data.SQLite.SQLiteTransaction
        Dim rdr As SqlDataReader = Nothing
        Dim intI As Integer
        Dim intT As Integer
        Dim strSql As String = Nothing
        ' The company codes used to filter each kind of data: articles, warehouses and clients may
        ' come from different companies, as read from the Empresas row below.
        Dim EmpArt As Integer = 0
        Dim EmpAlm As Integer = 0
        Dim EmpClientes As Integer = 0
        Dim intEmpProvee As Integer = 0
        intI = 0
        intT = 0
        Dim bolProvPadreHijoCap As Boolean = False

        cmd = Nothing
        ' Index 0 of the command-line arguments is the program path, so index 1 is the company
        ' code. Val reads leading digits only: "12x" gives 12 and "x" gives 0.
        EmpAlm = Val(Environment.GetCommandLineArgs(1))
        ' Warehouse code from the second argument; it filters Cod_Almacen in the server queries
        ' and picks the warehouse whose tariffs are kept.
        intT = Val(Environment.GetCommandLineArgs(2))

        ' The company row is read again on every call; this also refreshes bolControlArticuloProv
        ' before the Articulo pass reads it.
        strSql = "SELECT Emp_Articulos, Emp_Clientes, Emp_Proveedores, ProvPadreHijoCap, TER_ControlArticulosProv FROM Empresas WHERE Codigo =" & EmpAlm
        cmd = New SqlCommand(strSql, conServer)
        rdr = cmd.ExecuteReader
        ' All five columns must hold values on the server, because a NULL cannot be converted to
        ' Integer or Boolean in these assignments.
        If rdr.Read = True Then
            EmpArt = rdr.Item("Emp_Articulos")
            EmpClientes = rdr.Item("Emp_Clientes")
            intEmpProvee = rdr.Item("Emp_Proveedores")
            bolProvPadreHijoCap = rdr.Item("ProvPadreHijoCap")
            bolControlArticuloProv = rdr.Item("TER_ControlArticulosProv")
        Else
            ' End stops the whole process at once, with no further loads; the SQLite file keeps
            ' its schema and any tables committed by earlier calls.
            MsgBox("La empresa especificada no existe", MsgBoxStyle.Exclamation, "¡ Atención !")
            rdr.Close()
            rdr = Nothing
            End
        End If

        ' The reader must be closed before the next command runs on conServer, which allows one
        ' open reader at a time unless multiple active result sets are enabled.
        rdr.Close()

        ' Each pass empties its local table first. Since the file is new this only has an effect
        ' when an option runs twice; AlmacenArticulos does run twice in frmMain_Shown, and the
        ' second run replaces the rows of the first.
        Select Case opcion
            Case Opciones.Almacen
                cmdSQlite = New Data.SQLite.SQLiteCommand("DELETE FROM Almacenes", conLorvaLia)
            Case Opciones.ArticulosCBarras
                cmdSQlite = New Data.SQLite.SQLiteCommand("DELETE FROM Articulos_CBarras", conLorvaLia)
            Case Opciones.Articulo
                cmdSQlite = New Data.SQLite.SQLiteCommand("DELETE FROM Articulos", conLorvaLia)
            Case Opciones.Empresa
                cmdSQlite = New Data.SQLite.SQLiteCommand("DELETE FROM Empresas", conLorvaLia)
            Case Opciones.Proveedor
                cmdSQlite = New Data.SQLite.SQLiteCommand("DELETE FROM Proveedores", conLorvaLia)
            Case Opciones.UnidadMedida
                cmdSQlite = New Data.SQLite.SQLiteCommand("DELETE FROM Unidades_Medida", conLorvaLia)
            Case Opciones.Clientes
                cmdSQlite = New Data.SQLite.SQLiteCommand("DELETE FROM Clientes", conLorvaLia)
            Case Opciones.SondeosTipoPromocion
                cmdSQlite = New Data.SQLite.SQLiteCommand("DELETE FROM Sondeos2_TiposPromociones", conLorvaLia)
            Case Opciones.SondeosEmpresas
                cmdSQlite = New Data.SQLite.SQLiteCommand("DELETE FROM Sondeos2_Empresas", conLorvaLia)
            Case Opciones.ArticulosRef
                cmdSQlite = New Data.SQLite.SQLiteCommand("DELETE FROM Articulos_Ref", conLorvaLia)
            Case Opciones.Cualidades
                cmdSQlite = New Data.SQLite.SQLiteCommand("DELETE FROM Cualidades", conLorvaLia)
            Case Opciones.Cualidades_Des
                cmdSQlite = New Data.SQLite.SQLiteCommand("DELETE FROM Cualidades_Des", conLorvaLia)
            Case Opciones.AlmacenUbicaciones
                cmdSQlite = New Data.SQLite.SQLiteCommand("DELETE FROM Almacenes_Ubicaciones_Valores", conLorvaLia)
            Case Opciones.AlmacenArticulos
                cmdSQlite = New Data.SQLite.SQLiteCommand("DELETE FROM Almacen_Articulos_Ubic", conLorvaLia)
            Case Opciones.EmpresasParametros
                cmdSQlite = New Data.SQLite.SQLiteCommand("DELETE FROM Empresas_Parametros", conLorvaLia)
            Case Opciones.EmpresasParametrosValores
                cmdSQlite = New Data.SQLite.SQLiteCommand("DELETE FROM Empresas_Parametros_Valores", conLorvaLia)
        End Select
        ' The DELETE runs before the transaction below begins, so it is committed on its own
        ' straight away.
        cmdSQlite.ExecuteNonQuery()

        ' Counts the server rows used to size pgb2 for the data pass.
        Select Case opcion
            Case Opciones.Almacen
                strSql = "SELECT COUNT(*) AS Cant FROM Almacenes WHERE Cod_Empresa = " & EmpAlm
            Case Opciones.ArticulosCBarras
                strSql = "SELECT COUNT(*) AS Cant FROM Articulos_CBarras WHERE Cod_Empresa =" & EmpArt.ToString
            Case Opciones.Articulo
                strSql = "SELECT COUNT(*) AS Cant FROM Articulos WHERE Cod_Empresa = " & EmpArt.ToString
            Case Opciones.Empresa
                strSql = "SELECT COUNT(*) AS Cant FROM Empresas WHERE Codigo =" & EmpAlm.ToString
            Case Opciones.Proveedor
                strSql = "SELECT COUNT(*) AS Cant FROM Proveedores WHERE Cod_Empresa =" & intEmpProvee.ToString & " AND Bloqueado=0"
            Case Opciones.UnidadMedida
                strSql = "SELECT COUNT(*) AS Cant FROM Unidades_Medida"
            Case Opciones.Clientes
                strSql = "SELECT COUNT(*) AS Cant FROM Clientes WHERE Cod_Empresa =" & EmpClientes.ToString
            Case Opciones.SondeosTipoPromocion
                strSql = "SELECT COUNT(*) AS Cant FROM Sondeos2_TiposPromociones WHERE Cod_Empresa =" & EmpAlm.ToString
            Case Opciones.SondeosEmpresas
                strSql = "SELECT COUNT(*) AS Cant FROM Sondeos2_Empresas WHERE Cod_Empresa =" & EmpAlm.ToString
            Case Opciones.ArticulosRef
                strSql = "SELECT COUNT(*) AS Cant FROM Articulos_Ref WHERE Cod_Empresa =" & EmpArt.ToString
            Case Opciones.Cualidades
                strSql = "SELECT COUNT(*) AS Cant FROM Cualidades WHERE Cod_Empresa =" & EmpAlm.ToString
            Case Opciones.Cualidades_Des
                strSql = "SELECT COUNT(*) AS Cant FROM Cualidades_Des WHERE Cod_Empresa =" & EmpAlm.ToString
            Case Opciones.AlmacenUbicaciones
                strSql = "SELECT COUNT(*) AS Cant FROM Almacenes_Ubicaciones_Valores WHERE Cod_Empresa =" & EmpAlm.ToString
            Case Opciones.AlmacenArticulos
                strSql = "SELECT COUNT(*) AS Cant FROM Almacen_Articulos_Ubic WHERE Cod_Empresa =" & EmpAlm.ToString
            Case Opciones.EmpresasParametros
                strSql = "SELECT COUNT(*) AS Cant FROM Empresas_Parametros"
            Case Opciones.EmpresasParametrosValores
                strSql = "SELECT COUNT(*) AS Cant FROM Empresas_Parametros_Valores WHERE Cod_Empresa =" & EmpArt.ToString
        End Select

        cmd = New SqlCommand(strSql, conServer)
        rdr = cmd.ExecuteReader
        ' Sets the bar's total only when the count returns a row; ProgressBar.Increment never
        ' takes Value past Maximum.
        If rdr.Read Then
            pgb2.Maximum = rdr.Item("Cant")
        End If
        rdr.Close()

        ' Each table's pass starts the inner bar from zero.
        pgb2.Value = 0
        'Código para la sentencia
        Select Case opcion
            ' ISNULL turns missing location text into '' so the NOT NULL local columns accept it;
            ' Tarifa and TarifaProm are selected only to set the tariff fields.
            Case Opciones.Almacen
                strSql = "SELECT Codigo, Nombre, Tarifa, TarifaProm, ControlUbicacion, ISNULL(Ubic_Ini_Ubic1, '') AS Ubic_Ini_Ubic1, " &
                         " ISNULL(Ubic_Ini_Ubic2, '') AS Ubic_Ini_Ubic2, ISNULL(Ubic_Ini_Ubic3, '') AS Ubic_Ini_Ubic3, " &
                         " ISNULL(Ubic_Ini_Ubic4,'') AS Ubic_Ini_Ubic4, ISNULL(Ubic_Ini_Ubic5,'') AS Ubic_Ini_Ubic5, " &
                         " ISNULL(Ubic_Compo_1, '') AS Ubic_Compo_1, " &
                         " ISNULL(Ubic_Compo_2, '') AS Ubic_Compo_2, ISNULL(Ubic_Compo_3, '') AS Ubic_Compo_3, " &
                         " ISNULL(Ubic_Compo_4,'') AS Ubic_Compo_4, ISNULL(Ubic_Compo_5,'') AS Ubic_Compo_5 " &
                         " FROM Almacenes WHERE Cod_Empresa = " & EmpAlm.ToString
            ' Copies barcodes only for articles of the article company that have MotivoBaja 0 and
            ' are not marked Bloqueo = 1 for the requested warehouse in Almacen_Articulos.
            Case Opciones.ArticulosCBarras
                strSql = "SELECT Cod_Articulo, Cod_Barras, CualidadX, CualidadY FROM Articulos_CBarras WHERE Cod_Empresa =" & EmpArt.ToString &
                         " AND Cod_Articulo IN (SELECT Codigo FROM Articulos WHERE Cod_Empresa =" & EmpArt.ToString & " AND MotivoBaja =0)" &
                         " AND Cod_Articulo NOT IN (SELECT Cod_Articulo FROM Almacen_Articulos WHERE Cod_Empresa =" & EmpAlm.ToString & " AND Cod_Almacen =" & intT.ToString & " AND Bloqueo = 1)" &
                         " ORDER BY Cod_Barras"
            ' Reads intTarifa and intTarifaP, so the Almacen pass must run earlier; with no tariff
            ' row the LEFT JOIN and ISNULL give a price of 0. Bloqueo is derived, so MotivoBaja 3
            ' gives 1 and MotivoBaja 0 gives 0. Stock is Stock_Actual plus Stock_MiniCompra in
            ' warehouse intT; if either is NULL or the article has no row there, Stock is 0.
            Case Opciones.Articulo
                ' With the flag set, Cod_Prov comes from the Articulos_Ref row marked Principal =
                ' 1, or is 0 when the article has none.
                If bolControlArticuloProv Then
                    strSql = "SELECT a.Codigo, a.Descripcion AS Nombre, a.UMedida, a.Volumen, " &
                             "a.Peso, a.Control_Caducidad, a.MotivoBaja, " &
                             "ISNULL(b.Pvp, 0) AS Pvp, ISNULL(d.Pvp, 0) AS PvpP, " &
                             "Bloqueo = CASE WHEN (a.MotivoBaja > 0) THEN 1 ELSE 0 END, " &
                             "ISNULL(f.Cod_Prov, 0) AS Cod_Prov, " &
                             "a.UxCaja, ISNULL(e.Stock_Actual + Stock_MiniCompra, 0) AS Stock, " &
                             "CualidadX, CualidadY " &
                             "FROM Articulos a " &
                             "LEFT JOIN Articulos_Tarifas b ON a.Cod_Empresa = b.Cod_Empresa AND b.Cod_Articulo = a.Codigo AND b.Cod_Tarifa = " & intTarifa.ToString &
                             " LEFT JOIN Articulos_Tarifas d ON a.Cod_Empresa = d.Cod_Empresa AND d.Cod_Articulo = a.Codigo AND d.Cod_Tarifa = " & intTarifaP.ToString &
                             " LEFT JOIN Articulos_Ref f ON a.Cod_Empresa = f.Cod_Empresa AND f.Cod_Articulo = a.Codigo AND f.Principal = 1 " &
                             "LEFT JOIN Almacen_Articulos e " &
                             "ON e.Cod_Empresa =" & EmpAlm.ToString & " AND e.Cod_Almacen =" & CStr(intT) & " AND e.Cod_Articulo = a.Codigo " &
                             "WHERE a.Cod_Empresa =" & EmpArt.ToString & " " &
                             "ORDER BY a.Codigo"
                Else
                    ' Without the flag there is no join to Articulos_Ref and every article gets
                    ' Cod_Prov 0.
                    strSql = "SELECT a.Codigo, a.Descripcion AS Nombre, a.UMedida, a.Volumen, " &
                             "a.Peso, a.Control_Caducidad, a.MotivoBaja, " &
                             "ISNULL(b.Pvp, 0) AS Pvp, ISNULL(d.Pvp, 0) AS PvpP, " &
                             "Bloqueo = CASE WHEN (a.MotivoBaja > 0) THEN 1 ELSE 0 END, " &
                             "0 AS Cod_Prov, " &
                             "a.UxCaja, ISNULL(e.Stock_Actual + Stock_MiniCompra, 0) AS Stock, " &
                             "CualidadX, CualidadY " &
                             "FROM Articulos a " &
                             "LEFT JOIN Articulos_Tarifas b ON a.Cod_Empresa = b.Cod_Empresa AND b.Cod_Articulo = a.Codigo AND b.Cod_Tarifa = " & intTarifa &
                             " LEFT JOIN Articulos_Tarifas d ON a.Cod_Empresa = d.Cod_Empresa AND d.Cod_Articulo = a.Codigo AND d.Cod_Tarifa = " & intTarifaP &
                             " LEFT JOIN Almacen_Articulos e " &
                             "ON e.Cod_Empresa =" & EmpAlm.ToString & " AND e.Cod_Almacen =" & CStr(intT) & " AND e.Cod_Articulo = a.Codigo " &
                             "WHERE a.Cod_Empresa =" & EmpArt.ToString & " " &
                             "ORDER BY a.Codigo"
                End If
            ' At most one row: the requested company.
            Case Opciones.Empresa
                strSql = "SELECT Codigo, Almacen_PD, TER_ControlArticulosProv FROM Empresas WHERE Codigo =" & EmpAlm.ToString
            ' Only unblocked suppliers of the supplier company are copied, matching the count
            ' query.
            Case Opciones.Proveedor
                strSql = "SELECT Codigo, Nombre, Nombre_Comercial, Padre FROM Proveedores WHERE Cod_Empresa =" & intEmpProvee.ToString & " AND Bloqueado=0 ORDER BY Codigo"
            Case Opciones.UnidadMedida
                strSql = "SELECT Codigo, Nombre FROM Unidades_Medida ORDER BY Codigo"
            Case Opciones.Clientes
                strSql = "SELECT Codigo, Nombre FROM Clientes WHERE Cod_Empresa =" & EmpClientes.ToString & " ORDER BY Codigo"
            Case Opciones.SondeosTipoPromocion
                strSql = "SELECT Codigo, Nombre FROM Sondeos2_TiposPromociones WHERE Cod_Empresa =" & EmpAlm.ToString & " ORDER BY Codigo"
            Case Opciones.SondeosEmpresas
                strSql = "SELECT Codigo, Nombre FROM Sondeos2_Empresas WHERE Cod_Empresa =" & EmpAlm.ToString & " ORDER BY Codigo"
            Case Opciones.ArticulosRef
                ' DISTINCT keeps one row per article and supplier pair.
                strSql = "SELECT DISTINCT Cod_Articulo, Cod_Prov FROM Articulos_Ref WHERE Cod_Empresa =" & EmpArt.ToString & " ORDER BY Cod_Articulo"
            Case Opciones.Cualidades
                strSql = "SELECT Codigo, Nombre FROM Cualidades WHERE Cod_Empresa =" & EmpArt.ToString
            Case Opciones.Cualidades_Des
                strSql = "SELECT Cod_Cualidad, Codigo, Nombre FROM Cualidades_Des WHERE Cod_Empresa =" & EmpArt.ToString
            Case Opciones.AlmacenUbicaciones
                strSql = "SELECT Cod_Almacen,Compo1,Compo2,Compo3,Compo4,Compo5 " &
                         "FROM Almacenes_Ubicaciones_Valores " &
                         "WHERE Cod_Empresa =" & EmpAlm.ToString & " ORDER BY Cod_Almacen"
            Case Opciones.AlmacenArticulos
                strSql = "SELECT Cod_Almacen,Cod_Articulo,Ubic1,Ubic2,Ubic3,Ubic4,Ubic5, " &
                               "CualidadX, CualidadY " &
                               " FROM Almacen_Articulos_Ubic " &
                               "WHERE Cod_Empresa =" & EmpAlm.ToString & " ORDER BY Cod_Almacen,Cod_Articulo"
            ' Not filtered by company; SELECT * returns every column the insert below reads by
            ' name.
            Case Opciones.EmpresasParametros
                strSql = "SELECT * FROM Empresas_Parametros"
            ' Parameter values are filtered by the requested company code.
            Case Opciones.EmpresasParametrosValores
                strSql = "SELECT IdPrm, Valor FROM Empresas_Parametros_Valores WHERE Cod_Empresa =" & EmpAlm.ToString
        End Select

        'Se empieza una transacción para optimizar el proceso...
        tran = conLorvaLia.BeginTransaction


        ' The server reader stays open for the whole loop; the inserts go to SQLite, so they do
        ' not need a second reader on conServer.
        cmd = New SqlCommand(strSql, conServer)
        rdr = cmd.ExecuteReader
        While rdr.Read

            ' The label is repainted every 250 rows and shows the rows done so far, so the 251st
            ' row displays "Registro: 250 de" followed by the total. Me.Refresh also repaints the
            ' progress bar.
            If intI Mod 250 = 0 Then
                lblI.Text = "Registro: " & intI.ToString & " de " & pgb2.Maximum
                lblI.Refresh()
                Me.Refresh()
            End If

            intI = intI + 1
            pgb2.Increment(1)

            ' Clears the previous row's parameters so the list matches the placeholders of the
            ' statement built for this row.
            cmdSQlite.Parameters.Clear()

            Select Case opcion
                Case Opciones.Almacen
                    ' Only the requested warehouse sets the tariffs: with arguments "3 7" the row
                    ' with Codigo 7 supplies Tarifa and TarifaProm. The fields belong to the form,
                    ' so they keep their values for the later Articulo pass.
                    If rdr.Item("Codigo") = intT Then
                        intTarifa = rdr.Item("Tarifa")
                        intTarifaP = rdr.Item("TarifaProm")
                    End If

                    ' Numbers are concatenated into the SQL while text goes through parameters, so
                    ' quotes in names cannot break the statement. CInt of a Boolean True gives -1
                    ' in Visual Basic, so set bits are stored as -1 and clear bits as 0.
                    cmdSQlite.CommandText = "INSERT INTO Almacenes (Codigo, Nombre, ControlUbicacion, " &
                                            " Ubic_Ini_Ubic1, Ubic_Ini_Ubic2, Ubic_Ini_Ubic3, Ubic_Ini_Ubic4, Ubic_Ini_Ubic5, " &
                                            " Ubic_Compo_1, Ubic_Compo_2, Ubic_Compo_3, Ubic_Compo_4, Ubic_Compo_5 ) " &
                                            "VALUES (" & rdr.Item("Codigo") & ", @Nombre, " & CInt(rdr.Item("ControlUbicacion")) &
                                            ", @Ubic_Ini_Ubic1, @Ubic_Ini_Ubic2, @Ubic_Ini_Ubic3, @Ubic_Ini_Ubic4, @Ubic_Ini_Ubic5" &
                                            ", @Ubic_Compo_1, @Ubic_Compo_2, @Ubic_Compo_3, @Ubic_Compo_4, @Ubic_Compo_5" &
                                            ")"
                    AgregarParametros(cmdSQlite, rdr, "Nombre", "Ubic_Ini_Ubic1", "Ubic_Ini_Ubic2", "Ubic_Ini_Ubic3", "Ubic_Ini_Ubic4", "Ubic_Ini_Ubic5",
                                      "Ubic_Compo_1", "Ubic_Compo_2", "Ubic_Compo_3", "Ubic_Compo_4", "Ubic_Compo_5")
                ' Decimal values are turned into text with the current culture and any comma is
                ' then replaced by a period, so 12,5 is written as 12.5, which SQLite reads as a
                ' number; under a culture that already uses a period the text is unchanged.
                Case Opciones.Articulo
                    cmdSQlite.CommandText = "INSERT INTO Articulos (Codigo, Nombre, UMedida, " &
                                            "Volumen, Peso, Control_Caducidad, MotivoBaja, Pvp, " &
                                            "PvpP, Bloqueo, UxCaja, " &
                                            "Cod_Prov, Stock, CualidadX, CualidadY) " &
                                            "VALUES (" & rdr.Item("Codigo") & ", @Nombre" & ", " &
                                            rdr.Item("UMedida") & ", " & rdr.Item("Volumen").ToString.Replace(",", ".") & ", " & rdr.Item("Peso").ToString.Replace(",", ".") & ", " & CInt(rdr.Item("Control_Caducidad")) & ", " &
                                            rdr.Item("MotivoBaja") & ", " & rdr.Item("Pvp").ToString.Replace(",", ".") & ", " & rdr.Item("PvpP").ToString.Replace(",", ".") & ", " & CInt(rdr.Item("Bloqueo")) & ", " &
                                            CInt(rdr.Item("UxCaja")) & ", " & rdr.Item("Cod_Prov") & ", " & rdr.Item("Stock").ToString.Replace(",", ".") & ", " & CInt(rdr.Item("CualidadX")) & ", " & CInt(rdr.Item("CualidadY")) &
                                            ")"
                    AgregarParametros(cmdSQlite, rdr, "Nombre")
                Case Opciones.ArticulosCBarras
                    cmdSQlite.CommandText = "INSERT INTO Articulos_CBarras (Cod_Articulo, Cod_Barras, CualidadX, CualidadY) " &
                                            "VALUES (" & rdr.Item("Cod_Articulo") & ", @Cod_Barras," & rdr.Item("CualidadX") & "," & rdr.Item("CualidadY") & ")"
                    ' Trim removes leading and trailing spaces, such as padding from fixed-width
                    ' server columns, before the unique check on Cod_Barras.
                    cmdSQlite.Parameters.AddWithValue("@Cod_Barras", Trim(rdr.Item("Cod_Barras")))
                Case Opciones.Empresa
                    ' Copies the company's default warehouse and its article-supplier control
                    ' flag.
                    cmdSQlite.CommandText = "INSERT INTO Empresas (Codigo, Almacen_PD, TER_ControlArticulosProv) " &
                                            "VALUES (" & rdr.Item("Codigo") & ", " & rdr.Item("Almacen_PD") & ", " & CInt(rdr.Item("TER_ControlArticulosProv")) & ")"
                Case Opciones.Proveedor
                    ' When the company has ProvPadreHijoCap set, every supplier is written with
                    ' Padre 0; otherwise the server's Padre value is copied.
                    If bolProvPadreHijoCap Then
                        cmdSQlite.CommandText = "INSERT INTO Proveedores (Codigo, Nombre, Nombre_Comercial, Padre) " &
                                                "VALUES (" & rdr.Item("Codigo") & ", @Nombre, @Nombre_Comercial, 0)"
                    Else
                        cmdSQlite.CommandText = "INSERT INTO Proveedores (Codigo, Nombre, Nombre_Comercial, Padre) " &
                                                "VALUES (" & rdr.Item("Codigo") & ", @Nombre, @Nombre_Comercial, " & rdr.Item("Padre") & ")"
                    End If
                    AgregarParametros(cmdSQlite, rdr, "Nombre", "Nombre_Comercial")

                Case Opciones.UnidadMedida
                    cmdSQlite.CommandText = "INSERT INTO Unidades_Medida (Codigo, Nombre) " &
                                            "VALUES (" & rdr.Item("Codigo") & ", @Nombre)"
                    AgregarParametros(cmdSQlite, rdr, "Nombre")
                Case Opciones.Clientes
                    cmdSQlite.CommandText = "INSERT INTO Clientes (Codigo, Nombre) " &
                                            "VALUES (" & rdr.Item("Codigo") & ", @Nombre)"
                    AgregarParametros(cmdSQlite, rdr, "Nombre")
                Case Opciones.SondeosTipoPromocion
                    cmdSQlite.CommandText = "INSERT INTO Sondeos2_TiposPromociones (Codigo, Nombre) " &
                                            "VALUES (" & rdr.Item("Codigo") & ", @Nombre)"
                    AgregarParametros(cmdSQlite, rdr, "Nombre")
                Case Opciones.SondeosEmpresas
                    cmdSQlite.CommandText = "INSERT INTO Sondeos2_Empresas (Codigo, Nombre) " &
                                            "VALUES (" & rdr.Item("Codigo") & ", @Nombre)"
                    AgregarParametros(cmdSQlite, rdr, "Nombre")
                Case Opciones.ArticulosRef
                    ' Both values are numeric, so no parameters are needed.
                    cmdSQlite.CommandText = "INSERT INTO Articulos_Ref (Cod_Articulo, Cod_Prov) " &
                                            "VALUES (" & rdr.Item("Cod_Articulo") & ", " & rdr.Item("Cod_Prov") & ")"
                Case Opciones.Cualidades
                    cmdSQlite.CommandText = "INSERT INTO Cualidades (Codigo, Nombre) " &
                                            "VALUES (" & rdr.Item("Codigo") & ", @Nombre)"
                    AgregarParametros(cmdSQlite, rdr, "Nombre")
                Case Opciones.Cualidades_Des
                    cmdSQlite.CommandText = "INSERT INTO Cualidades_Des (Cod_Cualidad, Codigo, Nombre) " &
                                            "VALUES (" & rdr.Item("Cod_Cualidad") & "," & rdr.Item("Codigo") & ", @Nombre)"
                    AgregarParametros(cmdSQlite, rdr, "Nombre")
                Case Opciones.AlmacenUbicaciones
                    cmdSQlite.CommandText = "INSERT INTO Almacenes_Ubicaciones_Valores (Cod_Almacen, Compo1, Compo2, Compo3,Compo4, Compo5)" &
                                            "VALUES (" & rdr.Item("Cod_Almacen") & ",@Compo1, @Compo2, @Compo3,@Compo4, @Compo5)"
                    AgregarParametros(cmdSQlite, rdr, "Compo1", "Compo2", "Compo3", "Compo4", "Compo5")
                Case Opciones.AlmacenArticulos
                    cmdSQlite.CommandText = "INSERT INTO Almacen_Articulos_Ubic (Cod_Almacen, Cod_Articulo, Ubic1, Ubic2, Ubic3, Ubic4, Ubic5, CualidadX, CualidadY) " &
                                           "VALUES (" & rdr.Item("Cod_Almacen") & "," & rdr.Item("Cod_Articulo") & ",@Ubic1,@Ubic2,@Ubic3,@Ubic4,@Ubic5," & rdr.Item("CualidadX") & "," & rdr.Item("CualidadY") & ")"
                    AgregarParametros(cmdSQlite, rdr, "Ubic1", "Ubic2", "Ubic3", "Ubic4", "Ubic5")
                Case Opciones.EmpresasParametros
                    ' IdGrupo and Tipo are copied as numbers, the bit flags through CInt, and the
                    ' two text columns through parameters.
                    cmdSQlite.CommandText = "INSERT INTO Empresas_Parametros (Id, Prm_Nombre, IdGrupo, Tipo, Visible, SoloLectura, ValorDefecto, ValorExclusivo, ForzarCarga, Pwd, Runtime) " &
                                            "VALUES (" & rdr.Item("Id") & ", @Prm_Nombre, " & rdr.Item("IdGrupo") & ", " & rdr.Item("Tipo") & ", " & CInt(rdr.Item("Visible")) & ", " & CInt(rdr.Item("SoloLectura")) & ", @ValorDefecto, " & CInt(rdr.Item("ValorExclusivo")) & ", " & CInt(rdr.Item("ForzarCarga")) & ", " & CInt(rdr.Item("Pwd")) & ", " & CInt(rdr.Item("Runtime")) & ")"
                    AgregarParametros(cmdSQlite, rdr, "Prm_Nombre", "ValorDefecto")
                Case Opciones.EmpresasParametrosValores
                    cmdSQlite.CommandText = "INSERT INTO Empresas_Parametros_Valores (IdPrm, Valor) " &
                                            "VALUES (" & rdr.Item("IdPrm") & ", @Valor)"
                    AgregarParametros(cmdSQlite, rdr, "Valor")
            End Select

            ' Each insert runs inside the open transaction, so SQLite writes its journal once at
            ' commit instead of once per row.
            cmdSQlite.ExecuteNonQuery()


        End While

        ' Closing the reader frees conServer for the next Cargar call.
        rdr.Close()

        ' All rows of this table become durable together at the commit.
        tran.Commit()
        tran.Dispose()

    End Sub

    ''' <summary>
    ''' Runs the whole export once the form is visible, so the labels and bars can be painted while
    ''' it works. The order matters: schema first, then the company, then warehouses before articles
    ''' so the tariffs are known. The program ends itself when done.
    ''' </summary>
    Private Sub frmMain_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Dim cat As clsConnect
        Dim crypt As clsCrypto
        ' The file name carries the machine name, so each computer writes its own file into a
        ' shared folder.
        Dim strPcName As String = My.Computer.Name & "_AlrivanMST.db3"

        ' The argument array includes the program path, so fewer than 3 entries means fewer than
        ' two user arguments; running with only "1" gives a length of 2 and the program ends.
        If Environment.GetCommandLineArgs.Length < 3 Then
            MsgBox("Parámetros de línea de comandos incorrectos." & vbLf &
                   "Formato: [Empresa] [Almacén]", MsgBoxStyle.Exclamation, "¡ Atención !")
            End
        End If

        ' An empty result, from a missing file or a missing key, selects the Data folder under the
        ' program's folder; otherwise the Data folder under the configured path is used.
        strPathDB = GetIni("RutaIntercambioDatos")
        If strPathDB = "" Then
            strPathDB = Path.Combine(System.Windows.Forms.Application.StartupPath, "Data")
        Else
            strPathDB = Path.Combine(strPathDB, "Data")
        End If

        ' Files named AlrivanMST are removed; the new file carries the machine name instead, for
        ' example PC1_AlrivanMST.db3 on a computer named PC1.
        If File.Exists(Path.Combine(strPathDB, "AlrivanMST.db3")) Then File.Delete(Path.Combine(strPathDB, "AlrivanMST.db3"))
        ' Removes the older fixed-name file in the other format as well.
        If File.Exists(Path.Combine(strPathDB, "AlrivanMST.sdf")) Then File.Delete(Path.Combine(strPathDB, "AlrivanMST.sdf"))
        ' The final path is the chosen Data folder plus the machine-specific file name.
        strPathDB = Path.Combine(strPathDB, strPcName)

        'Obtenemos los atributos de conexión del servidor SQL
        cat = New TSUTConnect.clsConnect
        ' Aplicacion is set before Cargar is called, and Servidor, BaseDatos, Usuario and Password
        ' are read only after it.
        crypt = New BelbeVex.clsCrypto
        cat.Aplicacion = "AlrivanGEST"
        cat.Cargar()
        ' The user and password values go through crypt.UnEncryptStr before they are put into the
        ' connection string; the server and database names are used as read.
        conServer.ConnectionString = "Server=" & cat.Servidor & ";Database=" & cat.BaseDatos & ";Uid=" & crypt.UnEncryptStr(cat.Usuario) & ";Pwd=" & crypt.UnEncryptStr(cat.Password)
        crypt = Nothing
        cat = Nothing

        ' The outer bar advances one step per stage; ProgressBar.Increment stops at Maximum.
        pgb1.Maximum = 11


        lblI2.Text = "Creando Base de Datos"
        lblI2.Refresh()

        pgb1.Increment(1)
        ' If the schema could not be built the handler returns with the form still open and
        ' neither connection open.
        If CrearDatabase() = False Then Exit Sub

        ' The server is contacted only after the local file exists.
        conServer.Open()
        ' Reopens the file CrearDatabase created; every Cargar call below uses this open
        ' connection.
        conLorvaLia.ConnectionString = "Data Source=" & strPathDB
        conLorvaLia.Open()

        lblI2.Text = "Fichero: Empresas"
        lblI2.Refresh()

        pgb1.Increment(1)
        Me.Refresh()
        ' The company pass comes first, ahead of the tables that depend on it.
        Cargar(Opciones.Empresa)


        lblI2.Text = "Fichero: Almacenes"
        lblI2.Refresh()

        pgb1.Increment(1)
        Me.Refresh()
        ' Must run before the Articulo pass, because it sets intTarifa and intTarifaP from the
        ' requested warehouse.
        Cargar(Opciones.Almacen)

        lblI2.Text = "Fichero: Proveedores"
        lblI2.Refresh()

        pgb1.Increment(1)
        Me.Refresh()
        Cargar(Opciones.Proveedor)

        lblI2.Text = "Fichero: Clientes"
        lblI2.Refresh()

        pgb1.Increment(1)
        Me.Refresh()
        Cargar(Opciones.Clientes)

        lblI2.Text = "Fichero: Artículos"
        lblI2.Refresh()

        pgb1.Increment(1)
        Me.Refresh()
        ' Uses the tariffs and bolControlArticuloProv left by the earlier passes.
        Cargar(Opciones.Articulo)

        lblI2.Text = "Fichero: Códigos de Barra"
        lblI2.Refresh()

        pgb1.Increment(1)
        Me.Refresh()
        ' Filtered on article status and warehouse blocking, as built in Cargar.
        Cargar(Opciones.ArticulosCBarras)

        lblI2.Text = "Fichero: Unidades de Medida"
        lblI2.Refresh()

        pgb1.Increment(1)
        Me.Refresh()
        Cargar(Opciones.UnidadMedida)

        lblI2.Text = "Fichero: Sondeos Tipos_Promoción"
        lblI2.Refresh()

        pgb1.Increment(1)
        Me.Refresh()
        Cargar(Opciones.SondeosTipoPromocion)

        lblI2.Text = "Fichero: Sondeos Empresas"
        lblI2.Refresh()

        pgb1.Increment(1)
        Me.Refresh()
        Cargar(Opciones.SondeosEmpresas)

        lblI2.Text = "Fichero: Referencias de Artículos"
        lblI2.Refresh()

        pgb1.Increment(1)
        Me.Refresh()
        Cargar(Opciones.ArticulosRef)

        lblI2.Text = "Fichero: Cualidades"
        lblI2.Refresh()

        pgb1.Increment(1)
        Me.Refresh()
        Cargar(Opciones.Cualidades)
        ' Both quality tables share one outer progress step.
        Cargar(Opciones.Cualidades_Des)

        lblI2.Text = "Fichero: Almacén Ubicaciones Valores"
        lblI2.Refresh()

        pgb1.Increment(1)
        Me.Refresh()
        Cargar(Opciones.AlmacenUbicaciones)

        lblI2.Text = "Fichero: Almacén Articulos Ubicaciones"
        lblI2.Refresh()

        pgb1.Increment(1)
        Me.Refresh()
        ' Copies article locations for the requested company.
        Cargar(Opciones.AlmacenArticulos)

        lblI2.Text = "Fichero: Almacén Articulos Ubicaciones"
        lblI2.Refresh()

        pgb1.Increment(1)
        Me.Refresh()
        ' Runs the same pass again; Cargar empties the table first, so the table ends with one
        ' copy of the server rows.
        Cargar(Opciones.AlmacenArticulos)

        lblI2.Text = "Fichero: Empresas Parámetros"
        lblI2.Refresh()

        pgb1.Increment(1)
        Me.Refresh()
        Cargar(Opciones.EmpresasParametros)

        lblI2.Text = "Fichero: Empresas Parámetros Valores"
        lblI2.Refresh()

        pgb1.Increment(1)
        Me.Refresh()
        Cargar(Opciones.EmpresasParametrosValores)

        ' Both connections are closed before exit; all loads were committed table by table.
        conLorvaLia.Close()
        conServer.Close()

        ' Ends the message loop, so the program closes without user action once the copy finishes.
        Application.Exit()

    End Sub

    ''' <summary>
    ''' Reads the whole source file into one buffer sized from its length, then writes that buffer
    ''' through a GZipStream into the destination, which is created or overwritten. Visual Basic
    ''' arrays are declared by upper bound, so Length - 1 gives exactly Length bytes: a 100-byte
    ''' file uses indices 0 to 99, and an empty file gives a zero-length buffer. Any exception is
    ''' shown in a message box.
    ''' </summary>
    Private Sub GZipCompresion(archivoOrigen As String, archivoDestino As String)
        Try
            Dim fileStreamEntrada As New FileStream(archivoOrigen, FileMode.Open, FileAccess.Read, FileShare.Read)
            Dim bufferArchivoOrigen(fileStreamEntrada.Length - 1) As Byte
            Dim fileStreamSalida As FileStream
            Dim compressor As System.IO.Compression.GZipStream
            'Leemos el contenido del archivo y lo guardamos en el array "bufferArchivoOrigen"
            'El valor bufferArchivoOrigen.Length indica la longitud del array.
            'El valor de salida de la funcion Read será un valor Integer y se guarda en la variable leidos.
            Dim leidos As Integer = fileStreamEntrada.Read(bufferArchivoOrigen, 0, bufferArchivoOrigen.Length)
            fileStreamEntrada.Close()
            fileStreamSalida = New FileStream(archivoDestino, FileMode.Create, FileAccess.Write)
            ' leaveOpen is True, so closing the compressor writes the gzip trailer but leaves
            ' fileStreamSalida open for the Flush and Close that follow.
            compressor = New System.IO.Compression.GZipStream(fileStreamSalida, System.IO.Compression.CompressionMode.Compress, True)
            'Escribimos el archivo GZIP con un stream que recibe un array de bytes.
            'El valor bufferArchivoOrigen.Length indica la longitud del array.
            compressor.Write(bufferArchivoOrigen, 0, bufferArchivoOrigen.Length)
            compressor.Close()
            fileStreamSalida.Flush()
            fileStreamSalida.Close()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "GZipCompresion")
        End Try
    End Sub

    Public Sub New()
        ' Llamada necesaria para el diseñador.
        InitializeComponent()
        ' Agregue cualquier inicialización después de la llamada a InitializeComponent().
    End Sub

    Private Sub frmMain_Load(sender As Object, e As EventArgs) Handles Me.Load

    End Sub

    ''' <summary>
    ''' Returns the value of prmName from AlrivanGESTTER_&lt;machine&gt;.ini in the program's Data
    ''' folder, read as lines of the form name=value. The text between the first '=' and any second
    ''' '=' is returned, so "a=b=c" gives "b". Any error, including a missing file, gives an empty
    ''' string, which the caller treats as no setting.
    ''' </summary>
    Private Function GetIni(prmName As String) As String
        Dim intI As Integer
        Dim strMat() As String
        Dim strMat2() As String
        Dim strPcName As String = "AlrivanGESTTER_" & My.Computer.Name & ".ini"

        Try
            ' The ini file is always read from the program's own Data folder, not from the
            ' exchange folder it may name.
            strPcName = Path.Combine(System.Windows.Forms.Application.StartupPath, "Data\" & strPcName)

            strMat = File.ReadAllLines(strPcName)

            For intI = 0 To strMat.Length - 1
                ' Splits on every '=', so "Ruta=C:\x" gives the name "Ruta" and the value "C:\x".
                ' The name must match exactly and with the same case, so "Ruta " with a trailing
                ' space does not match.
                strMat2 = strMat(intI).Split(CChar("="))
                If strMat2(0) = prmName Then
                    ' The first matching line wins; a matching line with no '=' throws on the
                    ' missing element, which the Catch turns into an empty result.
                    Return strMat2(1)
                End If
            Next intI

        Catch ex As Exception
        End Try

        Return ""
    End Function

End Class
