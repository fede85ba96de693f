' Builds and upgrades the local capture database reached through conTisa, with one table per
' capture option. These cover entries, inventories, transfers, labels, supplier and warehouse
' orders, order checks, price surveys and invoicing. CrearDatabase issues its CREATE TABLE
' statements one after another, so any table that already exists makes its statement fail.
' UpdateDatabase works on an existing file and adds a column it may lack. Every table shares a
' Terminal text column, an article code kept as text, and an autoincrementing Orden key that
' records capture order.
Imports Tisa.SQLite

Public Class clsDataBase
    ''' <summary>
    ''' Returns True only after all nine tables are created. The first failing statement stops the
    ''' sequence, so later tables are never attempted.
    ''' </summary>
    Public Function CrearDatabase() As Boolean
        Dim blnOk As Boolean = False

        Try

            Dim sql As String
            ' SQLite accepts declared types such as TEXT (15), [MONEY] and [smallint] as
            ' affinities but does not enforce the lengths, so longer strings are stored as given.
            ' Orden, as INTEGER PRIMARY KEY AUTOINCREMENT, aliases the rowid and never reuses the
            ' values of deleted rows.
            sql = "CREATE TABLE [Cap_Entradas] " & _
                  "( [Terminal] TEXT (15) NOT NULL CONSTRAINT [DF_Cap_Entradas_Terminal] DEFAULT ('')" & _
                    ", [Cod_Proveedor] INTEGER NOT NULL CONSTRAINT [DF_Cap_Entradas_Cod_Proveedor] DEFAULT (0)" & _
                    ", [Documento] INTEGER NOT NULL CONSTRAINT [DF_Cap_Entradas_Documento] DEFAULT (0)" & _
                    ", [Cod_Articulo] TEXT (20) NOT NULL CONSTRAINT [DF_Cap_Entradas_Cod_Articulo] DEFAULT ('')" & _
                    ", [Unidades] [MONEY] NOT NULL CONSTRAINT [DF_Cap_Entradas_Unidades] DEFAULT (0)" & _
                    ", [Lote] TEXT (15) NOT NULL CONSTRAINT [DF_Cap_Entradas_Lote] DEFAULT ('')" & _
                    ", [Caducidad] TEXT (10) NOT NULL CONSTRAINT [DF_Cap_Entradas_Caducidad] DEFAULT ('')" & _
                    ", [Orden] INTEGER PRIMARY KEY AUTOINCREMENT" & _
                  ")"

            conTisa.ExecuteNonQuery(sql)

            sql = "CREATE TABLE [Cap_Inventarios] " & _
                  "( [Terminal] TEXT (15) NOT NULL CONSTRAINT [DF_Cap_Inventarios_Terminal] DEFAULT ('')" & _
                    ", [Cod_Articulo] TEXT (20) NOT NULL CONSTRAINT [DF_Cap_Inventarios_Cod_Articulo] DEFAULT ('')" & _
                    ", [Unidades] [MONEY] NOT NULL CONSTRAINT [DF_Cap_Inventarios_Unidades] DEFAULT (0)" & _
                    ", [Orden] INTEGER PRIMARY KEY AUTOINCREMENT" & _
                  ")"

            conTisa.ExecuteNonQuery(sql)

            sql = "CREATE TABLE [Cap_Traspasos] " & _
                  "( [Terminal] TEXT (15) NOT NULL CONSTRAINT [DF_Cap_Traspasos_Terminal] DEFAULT ('')" & _
                    ", [Cod_Almacen] [smallint] NOT NULL CONSTRAINT [DF_Cap_Traspasos_Cod_Almacen] DEFAULT (0)" & _
                    ", [Cod_Articulo] TEXT (20) NOT NULL CONSTRAINT [DF_Cap_Traspasos_Cod_Articulo] DEFAULT ('')" & _
                    ", [Unidades] [MONEY] NOT NULL CONSTRAINT [DF_Cap_Traspasos_Unidades] DEFAULT (0)" & _
                    ", [Orden] INTEGER PRIMARY KEY AUTOINCREMENT" & _
                  ")"

            conTisa.ExecuteNonQuery(sql)

            ' Label quantities are declared smallint, unlike the MONEY quantities of the other
            ' capture tables.
            sql = "CREATE TABLE [Cap_Etiquetas] " & _
                  "( [Terminal] TEXT (15) NOT NULL CONSTRAINT [DF_Cap_Etiquetas_Terminal] DEFAULT ('')" & _
                    ", [Cod_Articulo] TEXT (20) NOT NULL CONSTRAINT [DF_Cap_Etiquetas_Cod_Articulo] DEFAULT ('')" & _
                    ", [Unidades] [smallint] NOT NULL CONSTRAINT [DF_Cap_Etiquetas_Unidades] DEFAULT (0)" & _
                    ", [Orden] INTEGER PRIMARY KEY AUTOINCREMENT" & _
                  ")"

            conTisa.ExecuteNonQuery(sql)

            sql = "CREATE TABLE [Cap_PedProveedores] " & _
                  "( [Terminal] TEXT (15) NOT NULL CONSTRAINT [DF_Cap_PedProveedores_Terminal] DEFAULT ('')" & _
                    ", [Cod_Proveedor] INTEGER NOT NULL CONSTRAINT [DF_Cap_PedProveedores_Cod_Proveedor] DEFAULT (0)" & _
                    ", [Cod_Articulo] TEXT (20) NOT NULL CONSTRAINT [DF_Cap_PedProveedores_Cod_Articulo] DEFAULT ('')" & _
                    ", [Unidades] [MONEY] NOT NULL CONSTRAINT [DF_Cap_PedProveedores_Unidades] DEFAULT (0)" & _
                    ", [Orden] INTEGER PRIMARY KEY AUTOINCREMENT" & _
                  ")"

            conTisa.ExecuteNonQuery(sql)

            ' This table carries a Bultos count besides Unidades. UpdateDatabase adds the same
            ' column to files whose table lacks it.
            sql = "CREATE TABLE [Cap_PedAlmacen] " & _
                  "( [Terminal] TEXT (15) NOT NULL CONSTRAINT [DF_Cap_PedAlmacen_Terminal] DEFAULT ('')" & _
                    ", [Cod_Almacen] [smallint] NOT NULL CONSTRAINT [DF_Cap_PedAlmacen_Cod_Almacen] DEFAULT (0)" & _
                    ", [Cod_Articulo] TEXT (20) NOT NULL CONSTRAINT [DF_Cap_PedAlmacen_Cod_Articulo] DEFAULT ('')" & _
                    ", [Unidades] [MONEY] NOT NULL CONSTRAINT [DF_Cap_PedAlmacen_Unidades] DEFAULT (0)" & _
                    ", [Orden] INTEGER PRIMARY KEY AUTOINCREMENT" & _
                    ", [Bultos] INTEGER NOT NULL CONSTRAINT [DF_Cap_Facturacion_Bultos] DEFAULT (0)" & _
                  ")"

            conTisa.ExecuteNonQuery(sql)

            sql = "CREATE TABLE [Cap_PedProveedores_Chk] " & _
                  "( [Terminal] TEXT (15) NOT NULL CONSTRAINT [DF_Cap_PedProveedores_Chk_Terminal] DEFAULT ('')" & _
                    ", [Cod_Pedido] INTEGER NOT NULL CONSTRAINT [DF_Cap_PedProveedores_Chk_Cod_Pedido] DEFAULT (0)" & _
                    ", [Cod_Articulo] TEXT (20) NOT NULL CONSTRAINT [DF_Cap_PedProveedores_Chk_Cod_Articulo] DEFAULT ('')" & _
                    ", [Unidades] [MONEY] NOT NULL CONSTRAINT [DF_Cap_PedProveedores_Chk_Unidades] DEFAULT (0)" & _
                    ", [Orden] INTEGER PRIMARY KEY AUTOINCREMENT" & _
                  ")"

            conTisa.ExecuteNonQuery(sql)

            ' Survey rows store a price (Pvp) and small integer Empresa and Prom values instead of
            ' a quantity.
            sql = "CREATE TABLE [Cap_Sondeos] " & _
                  "( [Terminal] TEXT (15) NOT NULL CONSTRAINT [Cap_Sondeos_Terminal] DEFAULT ('')" & _
                    ", [Cod_Articulo] TEXT (20) NOT NULL CONSTRAINT [Cap_Sondeos_Cod_Articulo] DEFAULT ('')" & _
                    ", [Empresa] [TINYINT] NOT NULL CONSTRAINT [Cap_Sondeos_Empresa] DEFAULT (0)" & _
                    ", [Pvp] [MONEY] NOT NULL CONSTRAINT [Cap_Sondeos_Pvp] DEFAULT (0)" & _
                     ", [Prom] [TINYINT] NOT NULL CONSTRAINT [Cap_Sondeos_Prom] DEFAULT (0)" & _
                     ", [Orden] INTEGER PRIMARY KEY AUTOINCREMENT" & _
                  ")"

            conTisa.ExecuteNonQuery(sql)

            sql = "CREATE TABLE [Cap_Facturacion] " & _
                  "( [Terminal] TEXT (15) NOT NULL CONSTRAINT [DF_Cap_Facturacion_Terminal] DEFAULT ('')" & _
                    ", [Cod_Cliente] INTEGER NOT NULL CONSTRAINT [DF_Cap_Facturacion_Cod_Cliente] DEFAULT (0)" & _
                    ", [Cod_Articulo] TEXT (20) NOT NULL CONSTRAINT [DF_Cap_Facturacion_Cod_Articulo] DEFAULT ('')" & _
                    ", [Bultos] INTEGER NOT NULL CONSTRAINT [DF_Cap_Facturacion_Bultos] DEFAULT (0)" & _
                    ", [Unidades] [MONEY] NOT NULL CONSTRAINT [DF_Cap_Facturacion_Unidades] DEFAULT (0)" & _
                    ", [Orden] INTEGER PRIMARY KEY AUTOINCREMENT" & _
                  ")"

            conTisa.ExecuteNonQuery(sql)


            blnOk = True

        Catch se As Tisa.SQLite.SQLiteException
            ' Only SQLite errors are caught here. The database file is then deleted so no partly
            ' built schema stays on disk, and False is returned. Other exceptions reach the
            ' caller.
            MsgBox(se.Message, MsgBoxStyle.Critical, "CrearDatabase")
            If System.IO.File.Exists("\FlashFX Disk\Tisa\LorvaLia.db3") Then System.IO.File.Delete("\FlashFX Disk\Tisa\LorvaLia.db3")
        End Try

        Return blnOk

    End Function

    ''' <summary>
    ''' Reads Cap_PedAlmacen only to inspect its column list, and adds Bultos with default 0 when it
    ''' is absent, so existing rows get 0. A second run changes nothing because the check then finds
    ''' Bultos.
    ''' </summary>
    Public Sub UpdateDatabase()
        Dim sql As String
        Dim dt As DataTable

        sql = "SELECT * FROM Cap_PedAlmacen"
        dt = conTisa.ExecuteQuery(sql)
        If dt.Columns.IndexOf("Bultos") < 0 Then
            sql = "ALTER TABLE Cap_PedAlmacen ADD COLUMN  [Bultos] INTEGER NOT NULL CONSTRAINT [DF_Cap_PedAlmacen_Bultos] DEFAULT (0)"
            conTisa.ExecuteNonQuery(sql)
        End If


    End Sub
End Class
