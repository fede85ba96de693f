Imports System.Data.SQLite

Imports System.Windows.Forms
Imports System.IO
Imports System
Imports velrara.device2005
Imports velrara.datacapture
Imports Microsoft.VisualBasic
''' <summary>
''' Creates and upgrades the local SQLite file Alrivan\LorvaLia.db3 under AppPath through
''' conAlrivan. Both methods open and close that connection themselves.
''' </summary>
Public Class clsDataBase


    ''' <summary>
    ''' The lines of pro-formas prepared on the device (Prefactura.Lineas.GuardarCaptura): Pedido
    ''' holds the units served.
    ''' </summary>
    Private Const CrearCapPrefacturasClientes As String = "CREATE TABLE IF NOT EXISTS [Cap_Prefacturas_Clientes] (" & _
        " [Terminal] TEXT (15) NOT NULL CONSTRAINT [DF_Cap_Prefacturas_Clientes_Terminal] DEFAULT ('')," & _
        " [Codigo] INTEGER NOT NULL CONSTRAINT [DF_Cap_Prefacturas_Clientes_Codigo] DEFAULT (0)," & _
        " [Num_Linea] INTEGER NOT NULL CONSTRAINT [DF_Cap_Prefacturas_Clientes_Num_Linea] DEFAULT (0)," & _
        " [Cod_Articulo] INTEGER NOT NULL CONSTRAINT [DF_Cap_Prefacturas_Clientes_Cod_Articulo] DEFAULT (0)," & _
        " [Pedido] [money] NOT NULL CONSTRAINT [DF_Cap_Prefacturas_Clientes_Pedido] DEFAULT (0)," & _
        " [Ubic1] [nvarchar] (5) NOT NULL CONSTRAINT [DF_Cap_Prefacturas_Clientes_Ubic1] DEFAULT ('')," & _
        " [Ubic2] [nvarchar] (5) NOT NULL CONSTRAINT [DF_Cap_Prefacturas_Clientes_Ubic2] DEFAULT ('')," & _
        " [Ubic3] [nvarchar] (5) NOT NULL CONSTRAINT [DF_Cap_Prefacturas_Clientes_Ubic3] DEFAULT ('')," & _
        " [Ubic4] [nvarchar] (5) NOT NULL CONSTRAINT [DF_Cap_Prefacturas_Clientes_Ubic4] DEFAULT ('')," & _
        " [Ubic5] [nvarchar] (5) NOT NULL CONSTRAINT [DF_Cap_Prefacturas_Clientes_Ubic5] DEFAULT ('')," & _
        " [Orden] INTEGER PRIMARY KEY AUTOINCREMENT)"

    ''' <summary>
    ''' Builds an empty database with every capture table at its current schema. Returns True only
    ''' when all tables were created. Each table carries the Terminal code and an Orden key. This
    ''' must stay in step with UpdateDatabase.
    ''' </summary>
    Public Function CrearDatabase() As Boolean

        ' Starting as Nothing lets the Catch and the Finally tell whether a command was ever
        ' built. If CreateFile or Open throws, cmd is still Nothing and only the connection is
        ' closed.
        Dim cmd As SQLiteCommand = Nothing
        ' This stays False until the last CREATE succeeds, so any SQLite error leaves it False.
        CrearDatabase = False

        ' Everything from the file creation to the last of the seventeen CREATE statements runs
        ' inside this Try. The Finally therefore closes conAlrivan whichever step fails.
        Try
            ' CreateFile replaces any file already at this path with an empty one, so calling
            ' CrearDatabase on a terminal that already has a database throws away every captured
            ' record. Call it only when the file is absent. The Alrivan folder must already
            ' exist, because CreateFile does not create folders. Windows CE has no drive letters,
            ' so the path is rooted with a leading backslash. An AppPath of "Apps\Scan" gives
            ' "\Apps\Scan\Alrivan\LorvaLia.db3", which means AppPath must carry neither a leading
            ' nor a trailing backslash.
            SQLiteConnection.CreateFile("\" + AppPath + "\Alrivan\LorvaLia.db3")

            ' This Data Source must name the same path that CreateFile used above. If the two
            ' strings differed, Open would not reach the empty file just created, and that file
            ' would stay without tables.
            conAlrivan.ConnectionString = ("Data Source=\" + AppPath + "\Alrivan\LorvaLia.db3")
            ' conAlrivan is not declared in this class and is shared by both methods. It has to be
            ' closed when this method starts, and each method closes it on exit, so CrearDatabase
            ' and UpdateDatabase can be called one after the other.
            conAlrivan.Open()

            ' SQL holds only the text of the next statement. The first table hands it to the
            ' command through the constructor, and every later table hands it over through
            ' CommandText.
            Dim SQL As String

            ' SQLite uses these type names only to pick an affinity and enforces no length or
            ' range. TEXT (15) and [nvarchar] (5) take TEXT affinity and still accept longer
            ' strings. [money] and [bit] take NUMERIC affinity, so "2.50" is stored as 2.5, 3.0 as
            ' 3, and a [bit] column accepts values other than 0 and 1. Orden as INTEGER PRIMARY
            ' KEY AUTOINCREMENT is the rowid and is never reused: if rows 1 to 3 are deleted, the
            ' next insert still gets 4.
            SQL = "CREATE TABLE [Cap_Entradas] (" & _
                  " [Terminal] TEXT (15) NOT NULL CONSTRAINT [DF_Cap_Entradas_Terminal] DEFAULT ('')," & _
                  " [Cod_Proveedor] INTEGER NOT NULL CONSTRAINT [DF_Cap_Entradas_Cod_Proveedor] DEFAULT (0)," & _
                  " [Documento] INTEGER NOT NULL CONSTRAINT [DF_Cap_Entradas_Documento] DEFAULT (0)," & _
                  " [Cod_Articulo] TEXT (20) NOT NULL CONSTRAINT [DF_Cap_Entradas_Cod_Articulo] DEFAULT ('')," & _
                  " [Unidades] [money] NOT NULL CONSTRAINT [DF_Cap_Entradas_Unidades] DEFAULT (0)," & _
                  " [Lote] TEXT (15) NOT NULL CONSTRAINT [DF_Cap_Entradas_Lote] DEFAULT ('')," & _
                  " [Caducidad] TEXT (10) NOT NULL CONSTRAINT [DF_Cap_Entradas_Caducidad] DEFAULT ('')," & _
                  " [Orden] INTEGER PRIMARY KEY AUTOINCREMENT," & _
                  " [SinCargo] [TINYINT] NOT NULL CONSTRAINT [DF_Cap_Entradas_SinCargo] DEFAULT (0)," & _
                  " [DocumentoSTR] TEXT(20) NOT NULL CONSTRAINT [DF_Cap_Entradas_DocumentoSTR] DEFAULT ('')," & _
                  " [Bultos] INTEGER NOT NULL CONSTRAINT [DF_Cap_Entradas_Bultos] DEFAULT (0)," & _
                  " [Ubic1] [nvarchar] (5) NOT NULL CONSTRAINT [DF_Cap_Entradas_Ubic1] DEFAULT ('')," & _
                  " [Ubic2] [nvarchar] (5) NOT NULL CONSTRAINT [DF_Cap_Entradas_Ubic2] DEFAULT ('')," & _
                  " [Ubic3] [nvarchar] (5) NOT NULL CONSTRAINT [DF_Cap_Entradas_Ubic3] DEFAULT ('')," & _
                  " [Ubic4] [nvarchar] (5) NOT NULL CONSTRAINT [DF_Cap_Entradas_Ubic4] DEFAULT ('')," & _
                  " [Ubic5] [nvarchar] (5) NOT NULL CONSTRAINT [DF_Cap_Entradas_Ubic5] DEFAULT ('')," & _
                  " [EsRef] [bit] NOT NULL CONSTRAINT [DF_Cap_Entradas_EsRef] DEFAULT (0)," & _
                  " [Cod_Interno] INTEGER NOT NULL CONSTRAINT [DF_Cap_Entradas_Cod_Interno] DEFAULT (0))"
            ' The one command object is reused for every later table, and only CommandText
            ' changes.
            cmd = New SQLiteCommand(SQL, conAlrivan)
            ' On a fresh file this first CREATE is the first write to the database. If it throws,
            ' the Catch removes a file that has no tables yet.
            cmd.ExecuteNonQuery()

            ' Cod_Interno, Bultos and then Ubic1 to Ubic5 follow Orden here in the same order that
            ' UpdateDatabase adds them to a Cap_Inventarios that lacks them. New and upgraded
            ' tables therefore list these columns alike.
            SQL = "CREATE TABLE [Cap_Inventarios] (" & _
                  " [Terminal] TEXT (15) NOT NULL CONSTRAINT [DF_Cap_Inventarios_Terminal] DEFAULT ('')," & _
                  " [Cod_Articulo] TEXT (20) NOT NULL CONSTRAINT [DF_Cap_Inventarios_Cod_Articulo] DEFAULT ('')," & _
                  " [Unidades] [money] NOT NULL CONSTRAINT [DF_Cap_Inventarios_Unidades] DEFAULT (0)," & _
                  " [Orden] INTEGER PRIMARY KEY AUTOINCREMENT," & _
                  " [Cod_Interno] INTEGER NOT NULL CONSTRAINT [DF_Cap_Inventarios_Cod_Interno] DEFAULT (0)," & _
                  " [Bultos] INTEGER NOT NULL CONSTRAINT [DF_Cap_Inventarios_Bultos] DEFAULT (0)," & _
                  " [Ubic1] [nvarchar] (5) NOT NULL CONSTRAINT [DF_Cap_Inventarios_Ubic1] DEFAULT ('')," & _
                  " [Ubic2] [nvarchar] (5) NOT NULL CONSTRAINT [DF_Cap_Inventarios_Ubic2] DEFAULT ('')," & _
                  " [Ubic3] [nvarchar] (5) NOT NULL CONSTRAINT [DF_Cap_Inventarios_Ubic3] DEFAULT ('')," & _
                  " [Ubic4] [nvarchar] (5) NOT NULL CONSTRAINT [DF_Cap_Inventarios_Ubic4] DEFAULT ('')," & _
                  " [Ubic5] [nvarchar] (5) NOT NULL CONSTRAINT [DF_Cap_Inventarios_Ubic5] DEFAULT (''))"
            ' Once a command has finished executing, changing its CommandText is enough to run the
            ' next statement. No parameters are used, so nothing needs clearing between tables.
            cmd.CommandText = SQL
            cmd.ExecuteNonQuery()

            ' Take a Cap_Traspasos that has only the columns up to Orden. UpdateDatabase appends
            ' Bultos, then Ubic1 to Ubic5, then Cod_Pedido, which ends with exactly the column
            ' order written here.
            SQL = "CREATE TABLE [Cap_Traspasos] (" & _
                  " [Terminal] TEXT (15) NOT NULL CONSTRAINT [DF_Cap_Traspasos_Terminal] DEFAULT ('')," & _
                  " [Cod_Almacen] [smallint] NOT NULL CONSTRAINT [DF_Cap_Traspasos_Cod_Almacen] DEFAULT (0)," & _
                  " [Cod_Articulo] TEXT (20) NOT NULL CONSTRAINT [DF_Cap_Traspasos_Cod_Articulo] DEFAULT ('')," & _
                  " [Unidades] [money] NOT NULL CONSTRAINT [DF_Cap_Traspasos_Unidades] DEFAULT (0)," & _
                  " [Orden] INTEGER PRIMARY KEY AUTOINCREMENT," & _
                  " [Bultos] INTEGER NOT NULL CONSTRAINT [DF_Cap_Traspasos_Bultos] DEFAULT (0)," & _
                  " [Ubic1] [nvarchar] (5) NOT NULL CONSTRAINT [DF_Cap_Traspasos_Ubic1] DEFAULT ('')," & _
                  " [Ubic2] [nvarchar] (5) NOT NULL CONSTRAINT [DF_Cap_Traspasos_Ubic2] DEFAULT ('')," & _
                  " [Ubic3] [nvarchar] (5) NOT NULL CONSTRAINT [DF_Cap_Traspasos_Ubic3] DEFAULT ('')," & _
                  " [Ubic4] [nvarchar] (5) NOT NULL CONSTRAINT [DF_Cap_Traspasos_Ubic4] DEFAULT ('')," & _
                  " [Ubic5] [nvarchar] (5) NOT NULL CONSTRAINT [DF_Cap_Traspasos_Ubic5] DEFAULT ('')," & _
                  " [Cod_Pedido] INTEGER NOT NULL CONSTRAINT [DF_Cap_Traspasos_Cod_Pedido] DEFAULT (0))"
            cmd.CommandText = SQL
            cmd.ExecuteNonQuery()

            ' Unidades is [smallint] here and in Cap_Gestiones and Cap_Liquidaciones, against
            ' [money] in the other tables. That gives INTEGER affinity, but a fraction such as 1.5
            ' is still stored as 1.5 and not cut to 1.
            SQL = "CREATE TABLE [Cap_Etiquetas] (" & _
                  " [Terminal] TEXT (15) NOT NULL CONSTRAINT [DF_Cap_Etiquetas_Terminal] DEFAULT ('')," & _
                  " [Cod_Articulo] TEXT (20) NOT NULL CONSTRAINT [DF_Cap_Etiquetas_Cod_Articulo] DEFAULT ('')," & _
                  " [Unidades] [smallint] NOT NULL CONSTRAINT [DF_Cap_Etiquetas_Unidades] DEFAULT (0)," & _
                  " [Orden] INTEGER PRIMARY KEY AUTOINCREMENT)"
            ' Cap_Etiquetas has no Bultos or Ubic columns, and UpdateDatabase has no step for it.
            ' A change to this four-column layout therefore reaches only files built by this
            ' method.
            cmd.CommandText = SQL
            cmd.ExecuteNonQuery()

            ' Bultos is the last column here. It is also the only column UpdateDatabase checks for
            ' in Cap_PedProveedores, and it adds the column with the same INTEGER type and default
            ' of 0.
            SQL = "CREATE TABLE [Cap_PedProveedores] (" & _
                  " [Terminal] TEXT (15) NOT NULL CONSTRAINT [DF_Cap_PedProveedores_Terminal] DEFAULT ('')," & _
                  " [Cod_Proveedor] INTEGER NOT NULL CONSTRAINT [DF_Cap_PedProveedores_Cod_Proveedor] DEFAULT (0)," & _
                  " [Cod_Articulo] TEXT (20) NOT NULL CONSTRAINT [DF_Cap_PedProveedores_Cod_Articulo] DEFAULT ('')," & _
                  " [Unidades] [money] NOT NULL CONSTRAINT [DF_Cap_PedProveedores_Unidades] DEFAULT (0)," & _
                  " [Orden] INTEGER PRIMARY KEY AUTOINCREMENT," & _
                  " [Bultos] INTEGER NOT NULL CONSTRAINT [DF_Cap_PedProveedores_Bultos] DEFAULT (0))"
            cmd.CommandText = SQL
            cmd.ExecuteNonQuery()

            ' The extra spaces inside the first DEFAULT are only whitespace to SQLite and change
            ' nothing. Bultos is the column UpdateDatabase checks first of all, before any other
            ' table, when it upgrades an older Cap_PedAlmacen.
            SQL = "CREATE TABLE [Cap_PedAlmacen] (" & _
                  " [Terminal] TEXT (15) NOT NULL CONSTRAINT [DF_Cap_PedAlmacen_Terminal] DEFAULT          ('')," & _
                  " [Cod_Almacen] [smallint] NOT NULL CONSTRAINT [DF_Cap_PedAlmacen_Cod_Almacen] DEFAULT (0)," & _
                  " [Cod_Articulo] TEXT (20) NOT NULL CONSTRAINT [DF_Cap_PedAlmacen_Cod_Articulo] DEFAULT ('')," & _
                  " [Unidades] [money] NOT NULL CONSTRAINT [DF_Cap_PedAlmacen_Unidades] DEFAULT (0)," & _
                  " [Orden] INTEGER PRIMARY KEY AUTOINCREMENT," & _
                  " [Bultos] INTEGER NOT NULL CONSTRAINT [DF_Cap_PedAlmacen_Bultos] DEFAULT (0))"
            cmd.CommandText = SQL
            cmd.ExecuteNonQuery()

            ' This table has no Bultos or Ubic columns, so a checked line is just Cod_Pedido,
            ' Cod_Articulo and a NUMERIC Unidades, plus the Terminal and Orden that every table
            ' carries.
            SQL = "CREATE TABLE [Cap_PedProveedores_Chk] (" & _
                  " [Terminal] TEXT (15) NOT NULL CONSTRAINT [DF_Cap_PedProveedores_Chk_Terminal] DEFAULT ('')," & _
                  " [Cod_Pedido] INTEGER NOT NULL CONSTRAINT [DF_Cap_PedProveedores_Chk_Cod_Pedido] DEFAULT (0)," & _
                  " [Cod_Articulo] TEXT (20) NOT NULL CONSTRAINT [DF_Cap_PedProveedores_Chk_Cod_Articulo] DEFAULT ('')," & _
                  " [Unidades] [money] NOT NULL CONSTRAINT [DF_Cap_PedProveedores_Chk_Unidades] DEFAULT (0)," & _
                  " [Orden] INTEGER PRIMARY KEY AUTOINCREMENT)"
            cmd.CommandText = SQL
            cmd.ExecuteNonQuery()

            ' The constraint names here drop the DF_ prefix used elsewhere, and the NuevoEAN ALTER
            ' in UpdateDatabase writes that name in a different case. Nothing in this class refers
            ' to a constraint by name, so only the stored schema text differs between new and
            ' upgraded files. Empresa and Prom contain INT in their type names and so take INTEGER
            ' affinity.
            SQL = "CREATE TABLE [Cap_Sondeos] (" & _
                  " [Terminal] TEXT (15) NOT NULL CONSTRAINT [Cap_Sondeos_Terminal] DEFAULT ('')," & _
                  " [Cod_Articulo] TEXT (20) NOT NULL CONSTRAINT [Cap_Sondeos_Cod_Articulo] DEFAULT ('')," & _
                  " [Empresa] [tinyint] NOT NULL CONSTRAINT [Cap_Sondeos_Empresa] DEFAULT (0)," & _
                  " [Pvp] [money] NOT NULL CONSTRAINT [Cap_Sondeos_Pvp] DEFAULT (0)," & _
                  " [Prom] [TINYINT] NOT NULL CONSTRAINT [Cap_Sondeos_Prom] DEFAULT (0)," & _
                  " [Orden] INTEGER PRIMARY KEY AUTOINCREMENT," & _
                  " [NuevoEAN] TEXT (20) NOT NULL CONSTRAINT [Cap_Sondeos_NuevoEan] DEFAULT ('')," & _
                  "  [Cod_Plantilla] INTEGER NOT NULL CONSTRAINT [DF_Cap_Sondeos_CodPlantilla] DEFAULT (0))"
            cmd.CommandText = SQL
            cmd.ExecuteNonQuery()

            ' UpdateDatabase checks Cod_Pedido and the Ubic group of this table but not
            ' Cod_Cliente or Bultos. Any file it upgrades must therefore already hold those two
            ' columns.
            SQL = "CREATE TABLE [Cap_Facturacion] (" & _
                  " [Terminal] TEXT (15) NOT NULL CONSTRAINT [DF_Cap_Facturacion_Terminal] DEFAULT ('')," & _
                  " [Cod_Cliente] INTEGER NOT NULL CONSTRAINT [DF_Cap_Facturacion_Cod_Cliente] DEFAULT (0)," & _
                  " [Cod_Articulo] TEXT (20) NOT NULL CONSTRAINT [DF_Cap_Facturacion_Cod_Articulo] DEFAULT ('')," & _
                  " [Bultos] INTEGER NOT NULL CONSTRAINT [DF_Cap_Facturacion_Bultos] DEFAULT (0)," & _
                  " [Unidades] [money] NOT NULL CONSTRAINT [DF_Cap_Facturacion_Unidades] DEFAULT (0)," & _
                  " [Cod_Pedido] INTEGER NOT NULL CONSTRAINT [DF_Cap_Facturacion_Cod_Pedido] DEFAULT (0)," & _
                  " [Orden] INTEGER PRIMARY KEY AUTOINCREMENT," & _
                  " [Ubic1] [nvarchar] (5) NOT NULL CONSTRAINT [DF_Cap_Facturacion_Ubic1] DEFAULT ('')," & _
                  " [Ubic2] [nvarchar] (5) NOT NULL CONSTRAINT [DF_Cap_Facturacion_Ubic2] DEFAULT ('')," & _
                  " [Ubic3] [nvarchar] (5) NOT NULL CONSTRAINT [DF_Cap_Facturacion_Ubic3] DEFAULT ('')," & _
                  " [Ubic4] [nvarchar] (5) NOT NULL CONSTRAINT [DF_Cap_Facturacion_Ubic4] DEFAULT ('')," & _
                  " [Ubic5] [nvarchar] (5) NOT NULL CONSTRAINT [DF_Cap_Facturacion_Ubic5] DEFAULT (''))"
            cmd.CommandText = SQL
            cmd.ExecuteNonQuery()

            ' This definition is word for word the one UpdateDatabase runs with IF NOT EXISTS, so
            ' a Cap_Regularizaciones made by either method has the same five columns.
            SQL = "CREATE TABLE [Cap_Regularizaciones] (" & _
                  " [Terminal] TEXT (15) NOT NULL CONSTRAINT [DF_Cap_Regularizaciones_Terminal] DEFAULT ('')," & _
                  " [Cod_Clave] INTEGER NOT NULL CONSTRAINT [DF_Cap_Regularizaciones_Cod_Clave] DEFAULT (0)," & _
                  " [Cod_Articulo] TEXT (20) NOT NULL CONSTRAINT [DF_Cap_Regularizaciones_Cod_Articulo] DEFAULT ('')," & _
                  " [Unidades] [money] NOT NULL CONSTRAINT [DF_Cap_Regularizaciones_Unidades] DEFAULT (0)," & _
                  " [Orden] INTEGER PRIMARY KEY AUTOINCREMENT)"
            cmd.CommandText = SQL
            cmd.ExecuteNonQuery()

            ' Cap_Devoluciones has only Terminal, Cod_Articulo, Unidades and Orden, the same four
            ' columns as Cap_Prefacturas. Its text matches the one UpdateDatabase runs when the
            ' table is missing.
            SQL = "CREATE TABLE [Cap_Devoluciones] (" & _
                  " [Terminal] TEXT (15) NOT NULL CONSTRAINT [DF_Cap_Devoluciones_Terminal] DEFAULT ('')," & _
                  " [Cod_Articulo] TEXT (20) NOT NULL CONSTRAINT [DF_Cap_Devoluciones_Cod_Articulo] DEFAULT ('')," & _
                  " [Unidades] [money] NOT NULL CONSTRAINT [DF_Cap_Devoluciones_Unidades] DEFAULT (0)," & _
    " [Orden] INTEGER PRIMARY KEY AUTOINCREMENT)"
            cmd.CommandText = SQL
            cmd.ExecuteNonQuery()

            ' Cap_Gestiones matches its UpdateDatabase definition, including the [smallint]
            ' Unidades noted above for Cap_Etiquetas.
            SQL = "CREATE TABLE [Cap_Gestiones] (" & _
                  " [Terminal] TEXT (15) NOT NULL CONSTRAINT [DF_Cap_Gestiones_Terminal] DEFAULT ('')," & _
                  " [Cod_Articulo] TEXT (20) NOT NULL CONSTRAINT [DF_Cap_Gestiones_Cod_Articulo] DEFAULT ('')," & _
                  " [Unidades] [smallint] NOT NULL CONSTRAINT [DF_Cap_Gestiones_Unidades] DEFAULT (0)," & _
    " [Orden] INTEGER PRIMARY KEY AUTOINCREMENT)"
            cmd.CommandText = SQL
            cmd.ExecuteNonQuery()

            ' Anio, Mes and Dia are three separate [smallint] columns with INTEGER affinity,
            ' unlike Caducidad in Cap_Entradas, which is a single TEXT (10) value. The last four
            ' columns are the ones UpdateDatabase adds to an older Cap_Liquidaciones, in this same
            ' order.
            SQL = "CREATE TABLE [Cap_Liquidaciones] (" & _
                  " [Terminal] TEXT (15) NOT NULL CONSTRAINT [DF_Cap_Liquidaciones_Terminal] DEFAULT ('')," & _
                  " [Cod_Articulo] TEXT (20) NOT NULL CONSTRAINT [DF_Cap_Liquidaciones_Cod_Articulo] DEFAULT ('')," & _
                  " [Anio] [smallint] NOT NULL CONSTRAINT [DF_Cap_Liquidaciones_Anio] DEFAULT (0)," & _
                  " [Mes] [smallint]  NOT NULL CONSTRAINT [DF_Cap_Liquidaciones_Mes] DEFAULT (0)," & _
                  " [Dia] [smallint]  NOT NULL CONSTRAINT [DF_Cap_Liquidaciones_Dia] DEFAULT (0)," & _
                  " [Unidades] [smallint] NOT NULL CONSTRAINT [DF_Cap_Liquidaciones_Unidades] DEFAULT (0)," & _
                  " [Orden] INTEGER PRIMARY KEY AUTOINCREMENT," & _
                  " [ImporteBal] [money] NOT NULL CONSTRAINT [DF_Cap_Liquidaciones_ImporteBal] DEFAULT (0)," & _
                  " [PesoBal] [money] NOT NULL CONSTRAINT [DF_Cap_Liquidaciones_PesoBal] DEFAULT (0)," & _
                  " [EsBal] [tinyint] NOT NULL CONSTRAINT [DF_Cap_Liquidaciones_EsBal] DEFAULT (0)," & _
                  " [EANBalanza] TEXT (40) NOT NULL CONSTRAINT [DF_Cap_Liquidaciones_EANBalanza] DEFAULT (''))"
            cmd.CommandText = SQL
            cmd.ExecuteNonQuery()

            ' Cap_Prefacturas is a separate table from the Cap_Prefacturas_Clientes created at the
            ' end. It has no Num_Linea or Ubic columns, and UpdateDatabase neither creates nor
            ' checks it.
            SQL = "CREATE TABLE [Cap_Prefacturas] (" & _
                  " [Terminal] TEXT (15) NOT NULL CONSTRAINT [DF_Cap_Prefacturas_Terminal] DEFAULT ('')," & _
                  " [Cod_Articulo] TEXT (20) NOT NULL CONSTRAINT [DF_Cap_Prefacturas_Cod_Articulo] DEFAULT ('')," & _
                  " [Unidades] [money] NOT NULL CONSTRAINT [DF_Cap_Prefacturas_Unidades] DEFAULT (0)," & _
                  " [Orden] INTEGER PRIMARY KEY AUTOINCREMENT)"
            cmd.CommandText = SQL
            cmd.ExecuteNonQuery()

            ' This is the full 24-column Cap_MovUbicaciones. UpdateDatabase creates only the first
            ' 18, ending at Bultos, and then appends the six Compra_ and Traspaso_ columns, so
            ' both paths end in this order. Its code column is Codigo_Interno, not the Cod_Interno
            ' used in Cap_Entradas and Cap_Inventarios.
            SQL = "CREATE TABLE [Cap_MovUbicaciones] (" & _
                  " [Terminal] TEXT (15) NOT NULL CONSTRAINT [DF_Cap_MovUbicaciones_Terminal] DEFAULT ('')," & _
                  " [Cod_Almacen] [smallint] NOT NULL CONSTRAINT [DF_Cap_MovUbicaciones_Cod_Almacen] DEFAULT (0)," & _
                  " [OrUbic1] [nvarchar] (5) NOT NULL CONSTRAINT [DF_Cap_MovUbicaciones_OrUbic1] DEFAULT ('')," & _
                  " [OrUbic2] [nvarchar] (5) NOT NULL CONSTRAINT [DF_Cap_MovUbicaciones_OrUbic2] DEFAULT ('')," & _
                  " [OrUbic3] [nvarchar] (5) NOT NULL CONSTRAINT [DF_Cap_MovUbicaciones_OrUbic3] DEFAULT ('')," & _
                  " [OrUbic4] [nvarchar] (5) NOT NULL CONSTRAINT [DF_Cap_MovUbicaciones_OrUbic4] DEFAULT ('')," & _
                  " [OrUbic5] [nvarchar] (5) NOT NULL CONSTRAINT [DF_Cap_MovUbicaciones_OrUbic5] DEFAULT ('')," & _
                  " [DstUbic1] [nvarchar] (5) NOT NULL CONSTRAINT [DF_Cap_MovUbicaciones_DstUbic1] DEFAULT ('')," & _
                  " [DstUbic2] [nvarchar] (5) NOT NULL CONSTRAINT [DF_Cap_MovUbicaciones_DstUbic2] DEFAULT ('')," & _
                  " [DstUbic3] [nvarchar] (5) NOT NULL CONSTRAINT [DF_Cap_MovUbicaciones_DstUbic3] DEFAULT ('')," & _
                  " [DstUbic4] [nvarchar] (5) NOT NULL CONSTRAINT [DF_Cap_MovUbicaciones_DstUbic4] DEFAULT ('')," & _
                  " [DstUbic5] [nvarchar] (5) NOT NULL CONSTRAINT [DF_Cap_MovUbicaciones_DstUbic5] DEFAULT ('')," & _
                  " [Cod_Articulo] [nvarchar] (20) NOT NULL CONSTRAINT [DF_Cap_MovUbicaciones_Cod_Articulo] DEFAULT ('')," & _
                  " [Unidades] [money] NOT NULL CONSTRAINT [DF_Cap_MovUbicaciones_Unidades] DEFAULT (0)," & _
                  " [Ubicar] [bit] NOT NULL CONSTRAINT [DF_Cap_MovUbicaciones_Ubicar] DEFAULT (0)," & _
                  " [Codigo_Interno] [INTEGER] NOT NULL CONSTRAINT [DF_Cap_MovUbicaciones_Codigo_Interno] DEFAULT (0)," & _
                  " [Orden] [INTEGER] PRIMARY KEY AUTOINCREMENT," & _
                  " [Bultos] INTEGER NOT NULL CONSTRAINT [DF_Cap_MovUbicaciones_Bultos] DEFAULT (0)," & _
                  " [Compra_Cod_Ejercicio] [smallint] NOT NULL CONSTRAINT [DF_Cap_MovUbicaciones_Compra_Cod_Ejercicio] DEFAULT (0)," & _
                  " [Compra_Cod_Almacen] [smallint] NOT NULL CONSTRAINT [DF_Cap_MovUbicaciones_Compra_Cod_Almacen] DEFAULT (0)," & _
                  " [Compra_Codigo] [int] NOT NULL CONSTRAINT [DF_Cap_MovUbicaciones_Compra_Codigo] DEFAULT (0)," & _
                  " [Traspaso_Cod_Ejercicio] [smallint] NOT NULL CONSTRAINT [DF_Cap_MovUbicaciones_Traspaso_Cod_Ejercicio] DEFAULT (0)," & _
                  " [Traspaso_Alm_Origen] [smallint] NOT NULL CONSTRAINT [DF_Cap_MovUbicaciones_Traspaso_Alm_Origen] DEFAULT (0)," & _
                  " [Traspaso_Codigo] [int] NOT NULL CONSTRAINT [DF_Cap_MovUbicaciones_Traspaso_Codigo] DEFAULT (0))"
            cmd.CommandText = SQL
            cmd.ExecuteNonQuery()

            ' Unlike the tables above, this CREATE and the one in CrearCapPrefacturasClientes
            ' carry IF NOT EXISTS. The file has just been created empty, so neither table can
            ' exist yet, and the clause makes no difference here.
            SQL = "CREATE TABLE IF NOT EXISTS [Cap_PrepararPedido_Online] ( "
            SQL = SQL & "[Terminal] TEXT (15) NOT NULL CONSTRAINT [DF_Cap_PrepararPedido_Online_Terminal] DEFAULT (''), "
            ' Cod_Pedido is TEXT here but INTEGER in Cap_Traspasos and Cap_Facturacion. An order
            ' code such as "00123" keeps its leading zeros in this table and becomes 123 in those.
            SQL = SQL & "[Cod_Pedido] TEXT (20) NOT NULL CONSTRAINT [DF_Cap_PrepararPedido_Online_Cod_Pedido] DEFAULT (''), "
            ' Cod_Articulo is TEXT (20) here, as in every table except Cap_Prefacturas_Clientes,
            ' so a code keeps its leading zeros.
            SQL = SQL & "[Cod_Articulo] TEXT (20) NOT NULL CONSTRAINT [DF_Cap_PrepararPedido_Online_Cod_Articulo] DEFAULT (''), "
            SQL = SQL & "[Unidades] [money] NOT NULL CONSTRAINT [DF_Cap_PrepararPedido_Online_Unidades] DEFAULT (0), "
            ' Orden sits in the middle of the column list. As an INTEGER PRIMARY KEY it is still
            ' the rowid, wherever in the list it is declared.
            SQL = SQL & "[Orden] INTEGER PRIMARY KEY AUTOINCREMENT, "
            ' ImporteBal, PesoBal, EsBal and EANBalanza repeat the four trailing columns of
            ' Cap_Liquidaciones with the same types and defaults.
            SQL = SQL & "[ImporteBal] [money] NOT NULL CONSTRAINT [DF_Cap_PrepararPedido_Online_ImporteBal] DEFAULT (0), "
            SQL = SQL & "[PesoBal] [money] NOT NULL CONSTRAINT [DF_Cap_PrepararPedido_Online_PesoBal] DEFAULT (0), "
            SQL = SQL & "[EsBal] [tinyint] NOT NULL CONSTRAINT [DF_Cap_PrepararPedido_Online_EsBal] DEFAULT (0), "
            SQL = SQL & "[EANBalanza] TEXT (40) NOT NULL CONSTRAINT [DF_Cap_PrepararPedido_Online_EANBalanza] DEFAULT (''))"
            cmd.CommandText = SQL
            cmd.ExecuteNonQuery()

            ' CrearCapPrefacturasClientes is the same constant UpdateDatabase runs, so this table
            ' has one definition for new and upgraded files. Its Cod_Articulo is INTEGER while
            ' every other table stores Cod_Articulo with TEXT affinity, so a text value such as
            ' "0012345" is kept as 12345 in this table only.
            cmd.CommandText = CrearCapPrefacturasClientes
            cmd.ExecuteNonQuery()

            ' Only after all seventeen CREATE statements have run does the function return True.
            ' Any earlier SQLite error jumps to the Catch and skips this line.
            CrearDatabase = True

        Catch ex As SQLiteException
            ' On a SQLite error the message is shown and the function returns False. The code then
            ' deletes the file it was building rather than leave a partial schema for
            ' UpdateDatabase to work on. Only SQLiteException is caught here, so any other
            ' exception reaches the caller.
            MsgBox(ex.Message, MsgBoxStyle.Critical, "CrearDatabase")
            ' The command and the connection are released before the delete, so no open handle on
            ' the file remains when File.Delete runs.
            If cmd IsNot Nothing Then cmd.Dispose()
            conAlrivan.Close()
            ' The path is rebuilt from AppPath exactly as it was for CreateFile, so the file
            ' removed is the one this call created.
            If System.IO.File.Exists("\" + AppPath + "\Alrivan\LorvaLia.db3") Then
                System.IO.File.Delete("\" + AppPath + "\Alrivan\LorvaLia.db3")
            End If
        Finally
            ' The connection is closed on both the success and the failure path.
            If cmd IsNot Nothing Then cmd.Dispose()
            conAlrivan.Close()
        End Try

    End Function
    ''' <summary>
    ''' Brings an existing file up to the schema that CrearDatabase builds. Cap_PedAlmacen,
    ''' Cap_Sondeos, Cap_Entradas, Cap_Inventarios, Cap_PedProveedores, Cap_Traspasos and
    ''' Cap_Facturacion are read with SELECT, so they must already exist. Cap_Regularizaciones,
    ''' Cap_Devoluciones, Cap_Gestiones, Cap_Liquidaciones, Cap_MovUbicaciones,
    ''' Cap_PrepararPedido_Online and Cap_Prefacturas_Clientes are created if missing. Cap_Etiquetas and Cap_PedProveedores_Chk
    ''' are not touched. Every step checks before changing anything, so the method can run on each
    ''' start. There is no error handling here, so a failing statement propagates to the caller. Any
    ''' column added here must also be in the matching CREATE TABLE in CrearDatabase, and the
    ''' reverse, or new and upgraded terminals end up with different tables.
    ''' </summary>
    Public Sub UpdateDatabase()

        ' Both start as Nothing so the Finally can tell whether a command or a reader was ever
        ' created before an exception.
        Dim objCommand As SQLiteCommand = Nothing
        Dim objReader As SQLiteDataReader = Nothing

        ' The connection must be closed on entry. Its ConnectionString cannot be set while it is
        ' open, and Open throws on an already open connection.
        conAlrivan.ConnectionString = ("Data Source=\" + AppPath + "\Alrivan\LorvaLia.db3")
        ' Open sits before the Try, so if it throws, the Finally does not run and the exception
        ' goes straight to the caller with the connection still closed.
        conAlrivan.Open()
        ' No transaction is opened, so each CREATE and ALTER below takes effect as soon as it
        ' executes, and an exception part way leaves the earlier changes in the file. On the next
        ' run the probes find those columns and skip their ALTERs.
        Try


        Dim SQL As String
        ' iPos receives the ordinal from GetOrdinal for the column under test. Only its sign is
        ' used, and 0 for a first column still counts as present.
        Dim iPos As Integer
        Dim ExistColumn As Boolean

        ' Each check follows the same pattern. SELECT * exposes the table's current column names
        ' even when the table has no rows, so an empty table is checked correctly and the result
        ' of Read is not used. A negative ordinal is taken to mean the column is absent. The
        ' reader is closed before any ALTER, so no read is still pending on the table when its
        ' schema changes.
        SQL = "SELECT * FROM Cap_PedAlmacen"
        ' A new command is built for each probe and disposed after its ALTER, so no statement text
        ' from one check carries over to the next.
        objCommand = New SQLiteCommand(SQL, conAlrivan)
        objReader = objCommand.ExecuteReader()
        objReader.Read()
        ' The lookup is by name in the SELECT * result, so it reflects the table as it is at this
        ' moment, including any column added earlier in this same run.
        iPos = objReader.GetOrdinal("Bultos")
        ExistColumn = (iPos >= 0)
        objReader.Close()

        If Not ExistColumn Then
            ' SQLite refuses ADD COLUMN with NOT NULL unless a non-null DEFAULT is also given.
            ' That DEFAULT also fills the new column in every existing row, so older orders get
            ' Bultos = 0. Keep both clauses on every column added in this method.
            SQL = "ALTER TABLE Cap_PedAlmacen ADD COLUMN  [Bultos] INTEGER NOT NULL CONSTRAINT [DF_Cap_PedAlmacen_Bultos] DEFAULT (0)"
            ' The ALTER runs on the command that ran the probe, with its CommandText swapped once
            ' the reader is closed.
            objCommand.CommandText = SQL
            objCommand.ExecuteNonQuery()
        End If
        objCommand.Dispose()

        ' IF NOT EXISTS leaves an existing Cap_Regularizaciones untouched whatever its columns,
        ' and no probe follows for this table. A column added to this text would therefore reach
        ' only files where the table was missing.
        SQL = "CREATE TABLE IF NOT EXISTS [Cap_Regularizaciones] ( " & _
            "[Terminal] TEXT (15) NOT NULL CONSTRAINT [DF_Cap_Regularizaciones_Terminal] DEFAULT (''), " & _
            "[Cod_Clave] INTEGER NOT NULL CONSTRAINT [DF_Cap_Regularizaciones_Cod_Clave] DEFAULT (0), " & _
            "[Cod_Articulo] TEXT (20) NOT NULL CONSTRAINT [DF_Cap_Regularizaciones_Cod_Articulo] DEFAULT (''), " & _
            "[Unidades] [money] NOT NULL CONSTRAINT [DF_Cap_Regularizaciones_Unidades] DEFAULT (0), " & _
            "[Orden] INTEGER PRIMARY KEY AUTOINCREMENT)"
        objCommand = New SQLiteCommand(SQL, conAlrivan)
        objCommand.ExecuteNonQuery()
        ' Each CREATE's command is disposed before the next one is built on the same connection,
        ' so only one command is alive at a time.
        objCommand.Dispose()

        ' Cap_Devoluciones and Cap_Gestiones below follow the same create-if-missing step with no
        ' later column check.
        SQL = "CREATE TABLE IF NOT EXISTS [Cap_Devoluciones] ( " & _
            "[Terminal] TEXT (15) NOT NULL CONSTRAINT [DF_Cap_Devoluciones_Terminal] DEFAULT (''), " & _
            "[Cod_Articulo] TEXT (20) NOT NULL CONSTRAINT [DF_Cap_Devoluciones_Cod_Articulo] DEFAULT (''), " & _
            "[Unidades] [money] NOT NULL CONSTRAINT [DF_Cap_Devoluciones_Unidades] DEFAULT (0), " & _
            "[Orden] INTEGER PRIMARY KEY AUTOINCREMENT)"
        objCommand = New SQLiteCommand(SQL, conAlrivan)
        objCommand.ExecuteNonQuery()
        objCommand.Dispose()

        SQL = "CREATE TABLE IF NOT EXISTS [Cap_Gestiones] ( " & _
            "[Terminal] TEXT (15) NOT NULL CONSTRAINT [DF_Cap_Gestiones_Terminal] DEFAULT (''), " & _
            "[Cod_Articulo] TEXT (20) NOT NULL CONSTRAINT [DF_Cap_Gestiones_Cod_Articulo] DEFAULT (''), " & _
            "[Unidades] [smallint] NOT NULL CONSTRAINT [DF_Cap_Gestiones_Unidades] DEFAULT (0), " & _
            "[Orden] INTEGER PRIMARY KEY AUTOINCREMENT)"
        objCommand = New SQLiteCommand(SQL, conAlrivan)
        objCommand.ExecuteNonQuery()
        objCommand.Dispose()

        ' This table is created with the four balance columns already present. The ImporteBal,
        ' PesoBal, EsBal and EANBalanza checks below therefore add columns only to a table from an
        ' older schema.
        SQL = "CREATE TABLE IF NOT EXISTS [Cap_Liquidaciones] ( " & _
            "[Terminal] TEXT (15) NOT NULL CONSTRAINT [DF_Cap_Liquidaciones_Terminal] DEFAULT (''), " & _
            "[Cod_Articulo] TEXT (20) NOT NULL CONSTRAINT [DF_Cap_Liquidaciones_Cod_Articulo] DEFAULT (''), " & _
            "[Anio] [smallint] NOT NULL CONSTRAINT [DF_Cap_Liquidaciones_Anio] DEFAULT (0), " & _
            "[Mes] [smallint]  NOT NULL CONSTRAINT [DF_Cap_Liquidaciones_Mes] DEFAULT (0), " & _
            "[Dia] [smallint]  NOT NULL CONSTRAINT [DF_Cap_Liquidaciones_Dia] DEFAULT (0), " & _
            "[Unidades] [smallint] NOT NULL CONSTRAINT [DF_Cap_Liquidaciones_Unidades] DEFAULT (0), " & _
            "[Orden] INTEGER PRIMARY KEY AUTOINCREMENT, " & _
            "[ImporteBal] [money] NOT NULL CONSTRAINT [DF_Cap_Liquidaciones_ImporteBal] DEFAULT (0), " & _
            "[PesoBal] [money] NOT NULL CONSTRAINT [DF_Cap_Liquidaciones_PesoBal] DEFAULT (0), " & _
            "[EsBal] [tinyint] NOT NULL CONSTRAINT [DF_Cap_Liquidaciones_EsBal] DEFAULT (0), " & _
            "[EANBalanza] TEXT (40) NOT NULL CONSTRAINT [DF_Cap_Liquidaciones_EANBalanza] DEFAULT (''))"
        ' For Cap_Liquidaciones the CREATE comes before its four probes, so a table created here
        ' passes all four without any ALTER.
        objCommand = New SQLiteCommand(SQL, conAlrivan)
        objCommand.ExecuteNonQuery()
        objCommand.Dispose()


        ' This definition stops at Bultos. The six Compra_ and Traspaso_ columns are added further
        ' down by the Compra_Cod_Ejercicio check, so that check must run after this CREATE. A
        ' table created here therefore always takes that ALTER path.
        SQL = "CREATE TABLE IF NOT EXISTS [Cap_MovUbicaciones] ( " & _
            "[Terminal] TEXT (15) NOT NULL CONSTRAINT [DF_Cap_MovUbicaciones_Terminal] DEFAULT (''), " & _
            "[Cod_Almacen] [smallint] NOT NULL CONSTRAINT [DF_Cap_MovUbicaciones_Cod_Almacen] DEFAULT (0), " & _
            "[OrUbic1] [nvarchar] (5) NOT NULL CONSTRAINT [DF_Cap_MovUbicaciones_OrUbic1] DEFAULT (''), " & _
            "[OrUbic2] [nvarchar] (5) NOT NULL CONSTRAINT [DF_Cap_MovUbicaciones_OrUbic2] DEFAULT (''), " & _
            "[OrUbic3] [nvarchar] (5) NOT NULL CONSTRAINT [DF_Cap_MovUbicaciones_OrUbic3] DEFAULT (''), " & _
            "[OrUbic4] [nvarchar] (5) NOT NULL CONSTRAINT [DF_Cap_MovUbicaciones_OrUbic4] DEFAULT (''), " & _
            "[OrUbic5] [nvarchar] (5) NOT NULL CONSTRAINT [DF_Cap_MovUbicaciones_OrUbic5] DEFAULT (''), " & _
            "[DstUbic1] [nvarchar] (5) NOT NULL CONSTRAINT [DF_Cap_MovUbicaciones_DstUbic1] DEFAULT (''), " & _
            "[DstUbic2] [nvarchar] (5) NOT NULL CONSTRAINT [DF_Cap_MovUbicaciones_DstUbic2] DEFAULT (''), " & _
            "[DstUbic3] [nvarchar] (5) NOT NULL CONSTRAINT [DF_Cap_MovUbicaciones_DstUbic3] DEFAULT (''), " & _
            "[DstUbic4] [nvarchar] (5) NOT NULL CONSTRAINT [DF_Cap_MovUbicaciones_DstUbic4] DEFAULT (''), " & _
            "[DstUbic5] [nvarchar] (5) NOT NULL CONSTRAINT [DF_Cap_MovUbicaciones_DstUbic5] DEFAULT (''), " & _
            "[Cod_Articulo] [nvarchar] (20) NOT NULL CONSTRAINT [DF_Cap_MovUbicaciones_Cod_Articulo] DEFAULT (''), " & _
            "[Unidades] [money] NOT NULL CONSTRAINT [DF_Cap_MovUbicaciones_Unidades] DEFAULT (0), " & _
            "[Ubicar] [bit] NOT NULL CONSTRAINT [DF_Cap_MovUbicaciones_Ubicar] DEFAULT (0), " & _
            "[Codigo_Interno] [INTEGER] NOT NULL CONSTRAINT [DF_Cap_MovUbicaciones_Codigo_Interno] DEFAULT (0), " & _
            "[Orden] [INTEGER] PRIMARY KEY AUTOINCREMENT, " & _
            "[Bultos] [INTEGER] NOT NULL CONSTRAINT [DF_Cap_MovUbicaciones_Bultos] DEFAULT (0))"
        ' For a file that had no Cap_MovUbicaciones, this creates the 18 columns up to Bultos. The
        ' Bultos probe further down then finds the column and adds nothing.
        objCommand = New SQLiteCommand(SQL, conAlrivan)
        objCommand.ExecuteNonQuery()
        objCommand.Dispose()

        ' This text is the same as in CrearDatabase, balance columns included, so
        ' Cap_PrepararPedido_Online needs no column checks afterwards.
        SQL = "CREATE TABLE IF NOT EXISTS [Cap_PrepararPedido_Online] ( "
        SQL = SQL & "[Terminal] TEXT (15) NOT NULL CONSTRAINT [DF_Cap_PrepararPedido_Online_Terminal] DEFAULT (''), "
        SQL = SQL & "[Cod_Pedido] TEXT (20) NOT NULL CONSTRAINT [DF_Cap_PrepararPedido_Online_Cod_Pedido] DEFAULT (''), "
        SQL = SQL & "[Cod_Articulo] TEXT (20) NOT NULL CONSTRAINT [DF_Cap_PrepararPedido_Online_Cod_Articulo] DEFAULT (''), "
        SQL = SQL & "[Unidades] [money] NOT NULL CONSTRAINT [DF_Cap_PrepararPedido_Online_Unidades] DEFAULT (0), "
        SQL = SQL & "[Orden] INTEGER PRIMARY KEY AUTOINCREMENT, "
        SQL = SQL & "[ImporteBal] [money] NOT NULL CONSTRAINT [DF_Cap_PrepararPedido_Online_ImporteBal] DEFAULT (0), "
        SQL = SQL & "[PesoBal] [money] NOT NULL CONSTRAINT [DF_Cap_PrepararPedido_Online_PesoBal] DEFAULT (0), "
        SQL = SQL & "[EsBal] [tinyint] NOT NULL CONSTRAINT [DF_Cap_PrepararPedido_Online_EsBal] DEFAULT (0), "
        SQL = SQL & "[EANBalanza] TEXT (40) NOT NULL CONSTRAINT [DF_Cap_PrepararPedido_Online_EANBalanza] DEFAULT (''))"
        objCommand = New SQLiteCommand(SQL, conAlrivan)
        objCommand.ExecuteNonQuery()
        ' The command that created Cap_PrepararPedido_Online is reused for the shared
        ' CrearCapPrefacturasClientes statement, and only then disposed.
        objCommand.CommandText = CrearCapPrefacturasClientes
        objCommand.ExecuteNonQuery()

        ' NuevoEAN is checked and added before Cod_Plantilla, matching their order at the end of
        ' Cap_Sondeos in CrearDatabase.
        SQL = "SELECT * FROM Cap_Sondeos"
        ' The previous command is disposed only here, after the next SQL text has been set. The
        ' new command below is built from that text.
        objCommand.Dispose()
        objCommand = New SQLiteCommand(SQL, conAlrivan)
        objReader = objCommand.ExecuteReader()
        objReader.Read()
        ' A Cap_Sondeos missing both columns gets NuevoEAN from this probe and Cod_Plantilla from
        ' the next. It ends with the same column order as a new table.
        iPos = objReader.GetOrdinal("NuevoEAN")
        ExistColumn = (iPos >= 0)
        objReader.Close()

        If Not ExistColumn Then
            SQL = "ALTER TABLE Cap_Sondeos  ADD COLUMN [NuevoEAN] TEXT (20) NOT NULL CONSTRAINT [DF_Cap_Sondeos_NuevoEan] DEFAULT ('')"
            objCommand.CommandText = SQL
            objCommand.ExecuteNonQuery()
        End If
        objCommand.Dispose()

        ' The table is queried again instead of reusing the first result, because the first reader
        ' is already closed. The fresh SELECT also sees NuevoEAN if it was just added.
        SQL = "SELECT * FROM Cap_Sondeos"
        objCommand = New SQLiteCommand(SQL, conAlrivan)
        objReader = objCommand.ExecuteReader()
        objReader.Read()
        iPos = objReader.GetOrdinal("Cod_Plantilla")
        ExistColumn = (iPos >= 0)
        objReader.Close()

        If Not ExistColumn Then
            ' Like every ALTER here, this runs at most once per file. After it succeeds, the probe
            ' above finds Cod_Plantilla on every later start.
            SQL = "ALTER TABLE Cap_Sondeos  ADD COLUMN [Cod_Plantilla] INTEGER NOT NULL CONSTRAINT [DF_Cap_Sondeos_CodPlantilla] DEFAULT (0)"
            objCommand.CommandText = SQL
            objCommand.ExecuteNonQuery()
        End If
        objCommand.Dispose()

        ' The Cap_Entradas checks run in the same order as the columns appear in CrearDatabase:
        ' SinCargo, DocumentoSTR, Bultos, Ubic1 to Ubic5, EsRef, Cod_Interno. Because ADD COLUMN
        ' appends, adding them in this order keeps their relative positions the same as in a new
        ' table. Keep new checks after the existing ones.
        SQL = "SELECT * FROM Cap_Entradas"
        objCommand = New SQLiteCommand(SQL, conAlrivan)
        objReader = objCommand.ExecuteReader()
        objReader.Read()
        iPos = objReader.GetOrdinal("SinCargo")
        ExistColumn = (iPos >= 0)
        objReader.Close()

        If Not ExistColumn Then
            ' SinCargo is added as TINYINT without brackets, while CrearDatabase writes [TINYINT].
            ' Both contain INT and give the column INTEGER affinity.
            SQL = "ALTER TABLE Cap_Entradas ADD COLUMN [SinCargo] TINYINT NOT NULL CONSTRAINT [DF_Cap_Entradas_SinCargo] DEFAULT (0)"
            objCommand.CommandText = SQL
            objCommand.ExecuteNonQuery()

        End If
        objCommand.Dispose()

        SQL = "SELECT * FROM Cap_Entradas"
        objCommand = New SQLiteCommand(SQL, conAlrivan)
        objReader = objCommand.ExecuteReader()
        objReader.Read()
        iPos = objReader.GetOrdinal("DocumentoSTR")
        ExistColumn = (iPos >= 0)
        objReader.Close()

        If Not ExistColumn Then
            ' Documento has INTEGER affinity, so a document number such as "00457" is stored there
            ' as 457. DocumentoSTR has TEXT affinity and keeps the value as written.
            SQL = "ALTER TABLE Cap_Entradas ADD COLUMN [DocumentoSTR] TEXT(20) NOT NULL CONSTRAINT [DF_Cap_Entradas_DocumentoSTR] DEFAULT ('')"
            objCommand.CommandText = SQL
            objCommand.ExecuteNonQuery()

        End If
        objCommand.Dispose()

        SQL = "SELECT * FROM Cap_Entradas"
        objCommand = New SQLiteCommand(SQL, conAlrivan)
        objReader = objCommand.ExecuteReader()
        objReader.Read()
        ' Bultos is probed in each table on its own, so Cap_Entradas, Cap_Inventarios,
        ' Cap_PedProveedores, Cap_Traspasos and Cap_MovUbicaciones can each lack it or have it
        ' independently.
        iPos = objReader.GetOrdinal("Bultos")
        ExistColumn = (iPos >= 0)
        objReader.Close()

        If Not ExistColumn Then
            SQL = "ALTER TABLE Cap_Entradas ADD COLUMN  [Bultos] INTEGER NOT NULL CONSTRAINT [DF_Cap_Entradas_Bultos] DEFAULT (0)"
            objCommand.CommandText = SQL
            objCommand.ExecuteNonQuery()
        End If
        objCommand.Dispose()

        SQL = "SELECT * FROM Cap_Inventarios"
        objCommand = New SQLiteCommand(SQL, conAlrivan)
        objReader = objCommand.ExecuteReader()
        objReader.Read()
        ' Cod_Interno is probed before Bultos for Cap_Inventarios, which is the order in which the
        ' two follow Orden in CrearDatabase.
        iPos = objReader.GetOrdinal("Cod_Interno")
        ExistColumn = (iPos >= 0)
        objReader.Close()

        If Not ExistColumn Then
            SQL = "ALTER TABLE Cap_Inventarios  ADD COLUMN [Cod_Interno] INTEGER NOT NULL CONSTRAINT [DF_Cap_Inventarios_Cod_Interno] DEFAULT (0)"
            objCommand.CommandText = SQL
            objCommand.ExecuteNonQuery()

        End If
        objCommand.Dispose()

        SQL = "SELECT * FROM Cap_Inventarios"
        objCommand = New SQLiteCommand(SQL, conAlrivan)
        objReader = objCommand.ExecuteReader()
        objReader.Read()
        iPos = objReader.GetOrdinal("Bultos")
        ExistColumn = (iPos >= 0)
        objReader.Close()

        If Not ExistColumn Then
            SQL = "ALTER TABLE Cap_Inventarios  ADD COLUMN  [Bultos] INTEGER NOT NULL CONSTRAINT [DF_Cap_Inventarios_Bultos] DEFAULT (0)"
            objCommand.CommandText = SQL
            objCommand.ExecuteNonQuery()
        End If
        objCommand.Dispose()

        ' Cap_PedProveedores has this single check, for Bultos, its only column after Orden in
        ' CrearDatabase.
        SQL = "SELECT * FROM Cap_PedProveedores"
        objCommand = New SQLiteCommand(SQL, conAlrivan)
        objReader = objCommand.ExecuteReader()
        objReader.Read()
        iPos = objReader.GetOrdinal("Bultos")
        ExistColumn = (iPos >= 0)
        objReader.Close()

        If Not ExistColumn Then
            SQL = "ALTER TABLE Cap_PedProveedores ADD COLUMN  [Bultos] INTEGER NOT NULL CONSTRAINT [DF_Cap_PedProveedores_Bultos] DEFAULT (0)"
            objCommand.CommandText = SQL
            objCommand.ExecuteNonQuery()

        End If
        objCommand.Dispose()

        ' Cap_Traspasos takes three checks in turn: Bultos, the Ubic group and, further down,
        ' Cod_Pedido. They are not adjacent in this method, but they still run in that order.
        SQL = "SELECT * FROM Cap_Traspasos"
        objCommand = New SQLiteCommand(SQL, conAlrivan)
        objReader = objCommand.ExecuteReader()
        objReader.Read()
        iPos = objReader.GetOrdinal("Bultos")
        ExistColumn = (iPos >= 0)
        objReader.Close()

        If Not ExistColumn Then
            SQL = "ALTER TABLE Cap_Traspasos ADD COLUMN  [Bultos] INTEGER NOT NULL CONSTRAINT [DF_Cap_Traspasos_Bultos] DEFAULT (0)"
            objCommand.CommandText = SQL
            objCommand.ExecuteNonQuery()
        End If
        objCommand.Dispose()

        SQL = "SELECT * FROM Cap_Traspasos"
        objCommand = New SQLiteCommand(SQL, conAlrivan)
        objReader = objCommand.ExecuteReader()
        objReader.Read()
        ' Only Ubic1 is probed, and Ubic2 to Ubic5 are assumed present whenever Ubic1 is. Keep the
        ' five ALTERs together with Ubic1 first. The same rule holds for the Ubic groups of
        ' Cap_Inventarios, Cap_Entradas and Cap_Facturacion.
        iPos = objReader.GetOrdinal("Ubic1")
        ExistColumn = (iPos >= 0)
        objReader.Close()

        ' If Ubic1 is missing, all five columns are appended in one pass. Each ALTER's DEFAULT
        ' fills the rows already stored, so an older row reads back Ubic1 to Ubic5 as empty
        ' strings.
        If Not ExistColumn Then
            SQL = "ALTER TABLE Cap_Traspasos ADD COLUMN  [Ubic1] NVARCHAR (5) NOT NULL CONSTRAINT [DF_Cap_Traspasos_Ubic1] DEFAULT ('') "
            objCommand.CommandText = SQL
            objCommand.ExecuteNonQuery()

            SQL = "ALTER TABLE Cap_Traspasos ADD COLUMN  [Ubic2] NVARCHAR (5) NOT NULL CONSTRAINT [DF_Cap_Traspasos_Ubic2] DEFAULT ('') "
            objCommand.CommandText = SQL
            objCommand.ExecuteNonQuery()

            SQL = "ALTER TABLE Cap_Traspasos ADD COLUMN  [Ubic3] NVARCHAR (5) NOT NULL CONSTRAINT [DF_Cap_Traspasos_Ubic3] DEFAULT ('') "
            objCommand.CommandText = SQL
            objCommand.ExecuteNonQuery()

            SQL = "ALTER TABLE Cap_Traspasos ADD COLUMN  [Ubic4] NVARCHAR (5) NOT NULL CONSTRAINT [DF_Cap_Traspasos_Ubic4] DEFAULT ('') "
            objCommand.CommandText = SQL
            objCommand.ExecuteNonQuery()

            SQL = "ALTER TABLE Cap_Traspasos ADD COLUMN  [Ubic5] NVARCHAR (5) NOT NULL CONSTRAINT [DF_Cap_Traspasos_Ubic5] DEFAULT ('')"
            objCommand.CommandText = SQL
            objCommand.ExecuteNonQuery()
        End If
        objCommand.Dispose()

        SQL = "SELECT * FROM Cap_Inventarios"
        objCommand = New SQLiteCommand(SQL, conAlrivan)
        objReader = objCommand.ExecuteReader()
        objReader.Read()
        ' Cap_Inventarios gets its Ubic group only after Cod_Interno and Bultos have been checked
        ' above, which keeps Ubic1 to Ubic5 after Bultos as in a new table.
        iPos = objReader.GetOrdinal("Ubic1")
        ExistColumn = (iPos >= 0)
        objReader.Close()

        If Not ExistColumn Then
            SQL = "ALTER TABLE Cap_Inventarios ADD COLUMN  [Ubic1] NVARCHAR (5) NOT NULL CONSTRAINT [DF_Cap_Inventarios_Ubic1] DEFAULT ('') "
            objCommand.CommandText = SQL
            objCommand.ExecuteNonQuery()

            SQL = "ALTER TABLE Cap_Inventarios ADD COLUMN  [Ubic2] NVARCHAR (5) NOT NULL CONSTRAINT [DF_Cap_Inventarios_Ubic2] DEFAULT ('') "
            objCommand.CommandText = SQL
            objCommand.ExecuteNonQuery()

            SQL = "ALTER TABLE Cap_Inventarios ADD COLUMN  [Ubic3] NVARCHAR (5) NOT NULL CONSTRAINT [DF_Cap_Inventarios_Ubic3] DEFAULT ('') "
            objCommand.CommandText = SQL
            objCommand.ExecuteNonQuery()

            SQL = "ALTER TABLE Cap_Inventarios ADD COLUMN  [Ubic4] NVARCHAR (5) NOT NULL CONSTRAINT [DF_Cap_Inventarios_Ubic4] DEFAULT ('') "
            objCommand.CommandText = SQL
            objCommand.ExecuteNonQuery()

            SQL = "ALTER TABLE Cap_Inventarios ADD COLUMN  [Ubic5] NVARCHAR (5) NOT NULL CONSTRAINT [DF_Cap_Inventarios_Ubic5] DEFAULT ('')"
            objCommand.CommandText = SQL
            objCommand.ExecuteNonQuery()
        End If
        objCommand.Dispose()

        SQL = "SELECT * FROM Cap_Entradas"
        objCommand = New SQLiteCommand(SQL, conAlrivan)
        objReader = objCommand.ExecuteReader()
        objReader.Read()
        ' For Cap_Entradas this group is checked after SinCargo, DocumentoSTR and Bultos and
        ' before EsRef and Cod_Interno, matching the column order in CrearDatabase.
        iPos = objReader.GetOrdinal("Ubic1")
        ExistColumn = (iPos >= 0)
        objReader.Close()

        If Not ExistColumn Then
            SQL = "ALTER TABLE Cap_Entradas ADD COLUMN  [Ubic1] NVARCHAR (5) NOT NULL CONSTRAINT [DF_Cap_Entradas_Ubic1] DEFAULT ('') "
            objCommand.CommandText = SQL
            objCommand.ExecuteNonQuery()

            SQL = "ALTER TABLE Cap_Entradas ADD COLUMN  [Ubic2] NVARCHAR (5) NOT NULL CONSTRAINT [DF_Cap_Entradas_Ubic2] DEFAULT ('') "
            objCommand.CommandText = SQL
            objCommand.ExecuteNonQuery()

            SQL = "ALTER TABLE Cap_Entradas ADD COLUMN  [Ubic3] NVARCHAR (5) NOT NULL CONSTRAINT [DF_Cap_Entradas_Ubic3] DEFAULT ('') "
            objCommand.CommandText = SQL
            objCommand.ExecuteNonQuery()

            SQL = "ALTER TABLE Cap_Entradas ADD COLUMN  [Ubic4] NVARCHAR (5) NOT NULL CONSTRAINT [DF_Cap_Entradas_Ubic4] DEFAULT ('') "
            objCommand.CommandText = SQL
            objCommand.ExecuteNonQuery()

            SQL = "ALTER TABLE Cap_Entradas ADD COLUMN  [Ubic5] NVARCHAR (5) NOT NULL CONSTRAINT [DF_Cap_Entradas_Ubic5] DEFAULT ('')"
            objCommand.CommandText = SQL
            objCommand.ExecuteNonQuery()
        End If
        objCommand.Dispose()

        SQL = "SELECT * FROM Cap_Entradas"
        objCommand = New SQLiteCommand(SQL, conAlrivan)
        objReader = objCommand.ExecuteReader()
        objReader.Read()
        iPos = objReader.GetOrdinal("EsRef")
        ExistColumn = (iPos >= 0)
        objReader.Close()

        If Not ExistColumn Then
            ' EsRef is written as Bit here and as [bit] in CrearDatabase. Both give NUMERIC
            ' affinity, with 0 filled into existing rows.
            SQL = "ALTER TABLE Cap_Entradas ADD COLUMN [EsRef] Bit NOT NULL CONSTRAINT [DF_Cap_Entradas_EsRef] DEFAULT (0)"
            objCommand.CommandText = SQL
            objCommand.ExecuteNonQuery()
        End If
        objCommand.Dispose()

        SQL = "SELECT * FROM Cap_Entradas"
        objCommand = New SQLiteCommand(SQL, conAlrivan)
        objReader = objCommand.ExecuteReader()
        objReader.Read()
        iPos = objReader.GetOrdinal("Cod_Interno")
        ExistColumn = (iPos >= 0)
        objReader.Close()

        If Not ExistColumn Then
            ' Cod_Interno is the last Cap_Entradas check, matching its place as the final column
            ' in CrearDatabase.
            SQL = "ALTER TABLE Cap_Entradas ADD COLUMN [Cod_Interno] INTEGER NOT NULL CONSTRAINT [DF_Cap_Entradas_Cod_Interno] DEFAULT (0)"
            objCommand.CommandText = SQL
            objCommand.ExecuteNonQuery()
        End If
        objCommand.Dispose()

        ' ADD COLUMN always appends at the end of the table, while CrearDatabase places Cod_Pedido
        ' before Orden. An upgraded Cap_Facturacion can therefore order its columns differently
        ' from a new one, so read its columns by name rather than by position.
        SQL = "SELECT * FROM Cap_Facturacion"
        objCommand = New SQLiteCommand(SQL, conAlrivan)
        objReader = objCommand.ExecuteReader()
        objReader.Read()
        ' Take a table holding Terminal, Cod_Cliente, Cod_Articulo, Bultos, Unidades and Orden.
        ' Orden stays sixth and Cod_Pedido is appended seventh, while a new table has Cod_Pedido
        ' sixth and Orden seventh.
        iPos = objReader.GetOrdinal("Cod_Pedido")
        ExistColumn = (iPos >= 0)
        objReader.Close()

        If Not ExistColumn Then
            SQL = "ALTER TABLE Cap_Facturacion ADD COLUMN [Cod_Pedido] INTEGER NOT NULL CONSTRAINT [DF_Cap_Facturacion_Cod_Pedido] DEFAULT (0)"
            objCommand.CommandText = SQL
            objCommand.ExecuteNonQuery()
        End If
        objCommand.Dispose()

        SQL = "SELECT * FROM Cap_Facturacion"
        objCommand = New SQLiteCommand(SQL, conAlrivan)
        objReader = objCommand.ExecuteReader()
        objReader.Read()
        ' Because Cod_Pedido is appended just before this group, the Ubic columns of an upgraded
        ' Cap_Facturacion land at the same positions as in a new one. Only Orden and Cod_Pedido
        ' trade places.
        iPos = objReader.GetOrdinal("Ubic1")
        ExistColumn = (iPos >= 0)
        objReader.Close()

        If Not ExistColumn Then
            SQL = "ALTER TABLE Cap_Facturacion ADD COLUMN  [Ubic1] NVARCHAR (5) NOT NULL CONSTRAINT [DF_Cap_Facturacion_Ubic1] DEFAULT ('') "
            objCommand.CommandText = SQL
            objCommand.ExecuteNonQuery()

            SQL = "ALTER TABLE Cap_Facturacion ADD COLUMN  [Ubic2] NVARCHAR (5) NOT NULL CONSTRAINT [DF_Cap_Facturacion_Ubic2] DEFAULT ('') "
            objCommand.CommandText = SQL
            objCommand.ExecuteNonQuery()

            SQL = "ALTER TABLE Cap_Facturacion ADD COLUMN  [Ubic3] NVARCHAR (5) NOT NULL CONSTRAINT [DF_Cap_Facturacion_Ubic3] DEFAULT ('') "
            objCommand.CommandText = SQL
            objCommand.ExecuteNonQuery()

            SQL = "ALTER TABLE Cap_Facturacion ADD COLUMN  [Ubic4] NVARCHAR (5) NOT NULL CONSTRAINT [DF_Cap_Facturacion_Ubic4] DEFAULT ('') "
            objCommand.CommandText = SQL
            objCommand.ExecuteNonQuery()

            SQL = "ALTER TABLE Cap_Facturacion ADD COLUMN  [Ubic5] NVARCHAR (5) NOT NULL CONSTRAINT [DF_Cap_Facturacion_Ubic5] DEFAULT ('') "
            objCommand.CommandText = SQL
            objCommand.ExecuteNonQuery()
        End If
        objCommand.Dispose()

        SQL = "SELECT * FROM Cap_Traspasos"
        objCommand = New SQLiteCommand(SQL, conAlrivan)
        objReader = objCommand.ExecuteReader()
        objReader.Read()
        ' Cod_Pedido is added to Cap_Traspasos only after its Bultos and Ubic checks, which puts
        ' it last, as in CrearDatabase.
        iPos = objReader.GetOrdinal("Cod_Pedido")
        ExistColumn = (iPos >= 0)
        objReader.Close()

        If Not ExistColumn Then
            SQL = "ALTER TABLE Cap_Traspasos ADD COLUMN [Cod_Pedido] INTEGER NOT NULL CONSTRAINT [DF_Cap_Traspasos_Cod_Pedido] DEFAULT (0)"
            objCommand.CommandText = SQL
            objCommand.ExecuteNonQuery()
        End If
        objCommand.Dispose()

        ' This only matters for a table from an older schema, because the CREATE above already
        ' includes Bultos.
        SQL = "SELECT * FROM Cap_MovUbicaciones"
        objCommand = New SQLiteCommand(SQL, conAlrivan)
        objReader = objCommand.ExecuteReader()
        objReader.Read()
        iPos = objReader.GetOrdinal("Bultos")
        ExistColumn = (iPos >= 0)
        objReader.Close()

        If Not ExistColumn Then
            SQL = "ALTER TABLE Cap_MovUbicaciones ADD COLUMN  [Bultos] INTEGER NOT NULL CONSTRAINT [DF_Cap_MovUbicaciones_Bultos] DEFAULT (0)"
            objCommand.CommandText = SQL
            objCommand.ExecuteNonQuery()
        End If
        objCommand.Dispose()

        SQL = "SELECT * FROM Cap_MovUbicaciones"
        objCommand = New SQLiteCommand(SQL, conAlrivan)
        objReader = objCommand.ExecuteReader()
        objReader.Read()
        ' As with the Ubic groups, only Compra_Cod_Ejercicio is probed for the six columns below,
        ' so it must stay the first one added.
        iPos = objReader.GetOrdinal("Compra_Cod_Ejercicio")
        ExistColumn = (iPos >= 0)
        objReader.Close()

        If Not ExistColumn Then
            ' Each of the six ALTERs supplies DEFAULT (0), so every row already in the table reads
            ' back 0 in all six new columns.
            SQL = "ALTER TABLE Cap_MovUbicaciones ADD COLUMN [Compra_Cod_Ejercicio] SMALLINT NOT NULL CONSTRAINT [DF_Cap_MovUbicaciones_Compra_Cod_Ejercicio] DEFAULT (0) "
            objCommand.CommandText = SQL
            objCommand.ExecuteNonQuery()

            SQL = "ALTER TABLE Cap_MovUbicaciones ADD COLUMN [Compra_Cod_Almacen] SMALLINT NOT NULL CONSTRAINT [DF_Cap_MovUbicaciones_Compra_Cod_Almacen] DEFAULT (0) "
            objCommand.CommandText = SQL
            objCommand.ExecuteNonQuery()

            SQL = "ALTER TABLE Cap_MovUbicaciones ADD COLUMN [Compra_Codigo] INT NOT NULL CONSTRAINT [DF_Cap_MovUbicaciones_Compra_Codigo] DEFAULT (0) "
            objCommand.CommandText = SQL
            objCommand.ExecuteNonQuery()

            SQL = "ALTER TABLE Cap_MovUbicaciones ADD COLUMN [Traspaso_Cod_Ejercicio] SMALLINT NOT NULL CONSTRAINT [DF_Cap_MovUbicaciones_Traspaso_Cod_Ejercicio] DEFAULT (0) "
            objCommand.CommandText = SQL
            objCommand.ExecuteNonQuery()

            SQL = "ALTER TABLE Cap_MovUbicaciones ADD COLUMN [Traspaso_Alm_Origen] SMALLINT NOT NULL CONSTRAINT [DF_Cap_MovUbicaciones_Traspaso_Alm_Origen] DEFAULT (0) "
            objCommand.CommandText = SQL
            objCommand.ExecuteNonQuery()

            SQL = "ALTER TABLE Cap_MovUbicaciones ADD COLUMN [Traspaso_Codigo] INT NOT NULL CONSTRAINT [DF_Cap_MovUbicaciones_Traspaso_Codigo] DEFAULT (0) "
            objCommand.CommandText = SQL
            objCommand.ExecuteNonQuery()
        End If
        objCommand.Dispose()

        ' Each balance column gets its own probe, unlike the Ubic groups, so a table that already
        ' has some of them receives only the missing ones.
        SQL = "SELECT * FROM Cap_Liquidaciones"
        objCommand = New SQLiteCommand(SQL, conAlrivan)
        objReader = objCommand.ExecuteReader()
        objReader.Read()
        iPos = objReader.GetOrdinal("ImporteBal")
        ExistColumn = (iPos >= 0)
        objReader.Close()

        If Not ExistColumn Then
            ' MONEY here and [money] in CrearDatabase contain none of the affinity keywords, so
            ' both give the column NUMERIC affinity.
            SQL = "ALTER TABLE Cap_Liquidaciones ADD COLUMN  [ImporteBal] MONEY NOT NULL CONSTRAINT [DF_Cap_Liquidaciones_ImporteBal] DEFAULT (0)"
            objCommand.CommandText = SQL
            objCommand.ExecuteNonQuery()
        End If
        objCommand.Dispose()

        SQL = "SELECT * FROM Cap_Liquidaciones"
        objCommand = New SQLiteCommand(SQL, conAlrivan)
        objReader = objCommand.ExecuteReader()
        objReader.Read()
        iPos = objReader.GetOrdinal("PesoBal")
        ExistColumn = (iPos >= 0)
        objReader.Close()

        If Not ExistColumn Then
            SQL = "ALTER TABLE Cap_Liquidaciones ADD COLUMN  [PesoBal] MONEY NOT NULL CONSTRAINT [DF_Cap_Liquidaciones_PesoBal] DEFAULT (0)"
            objCommand.CommandText = SQL
            objCommand.ExecuteNonQuery()
        End If
        objCommand.Dispose()

        SQL = "SELECT * FROM Cap_Liquidaciones"
        objCommand = New SQLiteCommand(SQL, conAlrivan)
        objReader = objCommand.ExecuteReader()
        objReader.Read()
        iPos = objReader.GetOrdinal("EsBal")
        ExistColumn = (iPos >= 0)
        objReader.Close()

        If Not ExistColumn Then
            ' EsBal is added as TINYINT, which contains INT and so has INTEGER affinity, with 0
            ' for the rows already stored.
            SQL = "ALTER TABLE Cap_Liquidaciones ADD COLUMN  [EsBal] TINYINT NOT NULL CONSTRAINT [DF_Cap_Liquidaciones_EsBal] DEFAULT (0)"
            objCommand.CommandText = SQL
            objCommand.ExecuteNonQuery()
        End If
        objCommand.Dispose()

        SQL = "SELECT * FROM Cap_Liquidaciones"
        objCommand = New SQLiteCommand(SQL, conAlrivan)
        objReader = objCommand.ExecuteReader()
        objReader.Read()
        iPos = objReader.GetOrdinal("EANBalanza")
        ExistColumn = (iPos >= 0)
        objReader.Close()

        If Not ExistColumn Then
            ' EANBalanza is last both here and in CrearDatabase, so after this check an upgraded
            ' Cap_Liquidaciones ends with the same four columns in the same order.
            SQL = "ALTER TABLE Cap_Liquidaciones ADD COLUMN  [EANBalanza] TEXT (40) NOT NULL CONSTRAINT [DF_Cap_Liquidaciones_EANBalanza] DEFAULT ('')"
            objCommand.CommandText = SQL
            objCommand.ExecuteNonQuery()
        End If
        objCommand.Dispose()


        Finally
            ' The connection is left closed, so callers must open conAlrivan again before using it.
            If objReader IsNot Nothing Then objReader.Close()
            If objCommand IsNot Nothing Then objCommand.Dispose()
            ' The connection is closed last, after its reader and command have been released, so
            ' no statement is still attached to it.
            conAlrivan.Close()
        End Try


    End Sub
End Class
