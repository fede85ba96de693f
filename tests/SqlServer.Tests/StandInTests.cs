/*
 * Drives the SQL Server at StandIn.Server through SqlClient the way the application's code does:
 * logins, parameterised commands, stored procedures with output and return values, error numbers,
 * catalog views, schema changes, system procedures and maintenance commands. Most tests create a
 * fresh database with StandIn.NewDatabase, run commands on one open connection, and compare the
 * returned values or SqlException.Number against the numbers SQL Server reports. Fails asserts
 * that an action throws SqlException and hands the exception back so its Number can be checked.
 */
using System;
using System.Data;
using System.Data.SqlClient;
using System.IO;
using Xunit;

namespace SqlServer.Tests
{
    /// <summary>The SQL Server stand-in through Mono's SqlClient, as the parts use it.</summary>
    public class StandInTests
    {
        /// <summary>
        /// Returns a connection that is already open; the caller owns it and disposes it.
        /// </summary>
        private static SqlConnection Open(string db)
        {
            var c = new SqlConnection(StandIn.ConnectionString(db));
            c.Open();
            return c;
        }

        private static SqlException Fails(Action action) => Assert.Throws<SqlException>(action);

        [Fact]
        public void Login_AcceptsTheConfiguredLogin_AndRefusesWrongPasswordOrUnknownDatabase()
        {
            // A login with the configured user into master reports master as its current database.
            using (SqlConnection c = Open("master"))
                Assert.Equal("master", c.Database);

            // There is no Initial Catalog here, so only the password differs from a working login;
            // the failure must carry number 18456.
            var wrong = new SqlConnection("Data Source=" + StandIn.Server + ";User Id=sa;Password=wrong;Pooling=false");
            Assert.Equal(18456, Fails(() => wrong.Open()).Number);
            // SqlClient retries error 4060 after 10 seconds unless told not to.
            var unknown = new SqlConnection(StandIn.ConnectionString("NoSuchDatabase") + ";ConnectRetryCount=0");
            Assert.Equal(4060, Fails(() => unknown.Open()).Number);
        }

        [Fact]
        public void ParameterisedSelect_ReturnsTypedColumns()
        {
            // The table has a primary key and one column for each SQL type that is read back, so
            // every value's .NET type can be checked on the way out.
            string db = StandIn.NewDatabase("Types",
                "CREATE TABLE [dbo].[Articulos] ([Codigo] int NOT NULL, [Nombre] nvarchar(50) NULL, [Precio] money NULL, [Peso] decimal(10,3) NULL, " +
                "[Alta] datetime NULL, [Activo] bit NULL, [Ratio] float NULL, CONSTRAINT [PK_Articulos] PRIMARY KEY CLUSTERED ([Codigo] ASC)) ON [PRIMARY]");
            using (SqlConnection c = Open(db))
            {
                var insert = new SqlCommand("INSERT INTO Articulos VALUES (@c, @n, @p, @w, @a, @b, @r)", c);
                insert.Parameters.AddWithValue("@c", 7);
                // The non-ASCII character checks that nvarchar text round-trips unchanged.
                insert.Parameters.AddWithValue("@n", "Tornillo ñ");
                insert.Parameters.AddWithValue("@p", 12.5m);
                insert.Parameters.AddWithValue("@w", 0.125m);
                insert.Parameters.AddWithValue("@a", new DateTime(2026, 3, 1, 10, 30, 0));
                insert.Parameters.AddWithValue("@b", true);
                insert.Parameters.AddWithValue("@r", 0.25);
                // ExecuteNonQuery reports the one inserted row.
                Assert.Equal(1, insert.ExecuteNonQuery());

                var select = new SqlCommand("SELECT Codigo, Nombre, Precio, Peso, Alta, Activo, Ratio, COUNT(*) AS N FROM Articulos WHERE Codigo = @c GROUP BY Codigo", c);
                select.Parameters.AddWithValue("@c", 7);
                using (SqlDataReader r = select.ExecuteReader())
                {
                    Assert.True(r.Read());
                    Assert.Equal(7, r.GetInt32(0));
                    Assert.Equal("Tornillo ñ", r.GetString(1));
                    Assert.Equal(12.5m, r.GetDecimal(2));
                    Assert.Equal(0.125m, r.GetDecimal(3));
                    Assert.Equal(new DateTime(2026, 3, 1, 10, 30, 0), r.GetDateTime(4));
                    Assert.True(r.GetBoolean(5));
                    Assert.Equal(0.25, r.GetDouble(6));
                    // COUNT(*) comes back as an int, which GetInt32 reads. The second Read returns
                    // false because the key matches a single row.
                    Assert.Equal(1, r.GetInt32(7));
                    Assert.False(r.Read());
                }
            }
        }

        [Fact]
        public void StoredProcedure_ReturnsItsStatusAndOutput_AndMissingParameterFails()
        {
            // Account 430 holds 100 and 25.5, so DevSaldo sets @Total to 125.5. That exceeds the
            // default @Minimo of 0, so the procedure returns 1. The rows for 572 make sure the sum
            // filters by account.
            string db = StandIn.NewDatabase("Procs", "CREATE TABLE Saldos (Cuenta varchar(10), Importe money)",
                "INSERT INTO Saldos VALUES ('430', 100); INSERT INTO Saldos VALUES ('430', 25.5); INSERT INTO Saldos VALUES ('572', 3)",
                "CREATE PROCEDURE dbo.DevSaldo @Cuenta varchar(10), @Total money OUTPUT, @Minimo int = 0 AS BEGIN " +
                "SET @Total = (SELECT SUM(Importe) FROM Saldos WHERE Cuenta = @Cuenta); RETURN CASE WHEN @Total > @Minimo THEN 1 ELSE 2 END; END");
            using (SqlConnection c = Open(db))
            {
                var cmd = new SqlCommand("DevSaldo", c) { CommandType = CommandType.StoredProcedure };
                cmd.Parameters.AddWithValue("@Cuenta", "430");
                // Output and return-value parameters are read back from Parameters after the call;
                // the return-value parameter's name is not declared by the procedure.
                cmd.Parameters.Add("@Total", SqlDbType.Money).Direction = ParameterDirection.Output;
                cmd.Parameters.Add("@ReturnCode", SqlDbType.Int).Direction = ParameterDirection.ReturnValue;
                cmd.ExecuteNonQuery();
                Assert.Equal(125.5m, cmd.Parameters["@Total"].Value);
                Assert.Equal(1, cmd.Parameters["@ReturnCode"].Value);

                var missing = new SqlCommand("DevSaldo", c) { CommandType = CommandType.StoredProcedure };
                // A call without @Cuenta, which has no default, must fail with 201; a procedure
                // that does not exist fails with 2812.
                Assert.Equal(201, Fails(() => missing.ExecuteNonQuery()).Number);
                Assert.Equal(2812, Fails(() => new SqlCommand("EXEC NoExiste", c).ExecuteNonQuery()).Number);
            }
        }

        [Fact]
        public void Errors_SurfaceAsSqlExceptionWithSqlServerNumbers()
        {
            string db = StandIn.NewDatabase("Errors", "CREATE TABLE T (Id int PRIMARY KEY, Nombre varchar(10) NOT NULL)");
            using (SqlConnection c = Open(db))
            {
                // All of these run on one connection, so each failure must leave it usable for the
                // next command. An unknown table gives 208, an unknown column 207, and leaving the
                // NOT NULL Nombre empty gives 515.
                Assert.Equal(208, Fails(() => new SqlCommand("SELECT * FROM Nada", c).ExecuteReader()).Number);
                Assert.Equal(207, Fails(() => new SqlCommand("SELECT Nada FROM T", c).ExecuteReader()).Number);
                Assert.Equal(515, Fails(() => new SqlCommand("INSERT INTO T (Id) VALUES (1)", c).ExecuteNonQuery()).Number);
                // The first row with key 1 succeeds, so a second insert with the same key fails
                // with 2627. The undeclared variable gives 137.
                new SqlCommand("INSERT INTO T VALUES (1, 'a')", c).ExecuteNonQuery();
                Assert.Equal(2627, Fails(() => new SqlCommand("INSERT INTO T VALUES (1, 'b')", c).ExecuteNonQuery()).Number);
                Assert.Equal(137, Fails(() => new SqlCommand("SELECT @nada", c).ExecuteScalar()).Number);
            }
        }

        [Fact]
        public void Catalog_SysobjectsSyscolumnsInformationSchemaAndDatabases()
        {
            string db = StandIn.NewDatabase("Catalog", "CREATE TABLE Tpv_Tickets_Vales (Codigo int, Num_Vale money)",
                "CREATE PROCEDURE SQL_IndexOptimize @Databases varchar(100) AS RETURN 0");
            using (SqlConnection c = Open(db))
            {
                // In this format string, {0} is a column name and {1} a syscolumns type code. The
                // asserts show 60 matching the money column Num_Vale and 56 matching the int
                // column Codigo.
                const string column = "SELECT SO.NAME FROM sysobjects SO INNER JOIN syscolumns SC ON SO.ID = SC.ID WHERE SO.XTYPE = 'U' AND SO.NAME = 'Tpv_Tickets_Vales' AND SC.Name = '{0}' AND SC.XTYPE = {1}";
                Assert.Equal("Tpv_Tickets_Vales", new SqlCommand(string.Format(column, "Num_Vale", 60), c).ExecuteScalar());
                Assert.Equal("Tpv_Tickets_Vales", new SqlCommand(string.Format(column, "Codigo", 56), c).ExecuteScalar());
                // A wrong type code for an existing column finds no row, so ExecuteScalar returns
                // null.
                Assert.Null(new SqlCommand(string.Format(column, "Codigo", 60), c).ExecuteScalar());

                // The database name in brackets as part of a three-part name, combined with a
                // named parameter in the WHERE clause.
                var named = new SqlCommand("SELECT SO.NAME FROM [" + db + "].dbo.sysobjects SO WHERE SO.XTYPE = 'U' AND SO.NAME = @Nombre", c);
                named.Parameters.AddWithValue("@Nombre", "Tpv_Tickets_Vales");
                Assert.Equal("Tpv_Tickets_Vales", named.ExecuteScalar());

                // The created procedure appears in ROUTINES; SQL_CommandLog was never created, so
                // TABLES returns no row.
                Assert.Equal("SQL_IndexOptimize", new SqlCommand("SELECT ROUTINE_NAME FROM Information_Schema.ROUTINES WHERE ROUTINE_NAME = 'SQL_IndexOptimize'", c).ExecuteScalar());
                Assert.Null(new SqlCommand("SELECT TABLE_NAME FROM Information_Schema.TABLES WHERE TABLE_NAME = 'SQL_CommandLog'", c).ExecuteScalar());
                // sys.databases lists the new database exactly once, and the count is compared as
                // an int.
                Assert.Equal(1, new SqlCommand("SELECT COUNT(*) FROM sys.databases WHERE name = '" + db + "'", c).ExecuteScalar());
            }
            // From master, the three-part name still reaches the new database's sysobjects.
            using (SqlConnection master = Open("master"))
                Assert.Equal("Tpv_Tickets_Vales", new SqlCommand("SELECT name FROM [" + db + "].[dbo].[sysobjects] WHERE xtype = 'U'", master).ExecuteScalar());
        }

        [Fact]
        public void AlterTable_ConvertsAMoneyColumnToText_AsTheLegacyConversionDoes()
        {
            // Two rows with money values 125 and 7.5, a composite primary key that includes
            // Num_Vale, a named default on it, and an extra index.
            string db = StandIn.NewDatabase("Alter",
                "CREATE TABLE Vales_Movimientos (Codigo int NOT NULL, Num_Vale money NOT NULL CONSTRAINT DF_Vales_Movimientos_Num_Vale DEFAULT (0), " +
                "CONSTRAINT PK_Vales_Movimientos PRIMARY KEY CLUSTERED (Codigo, Num_Vale))",
                "CREATE INDEX IX_Codigo ON Vales_Movimientos (Codigo)",
                "INSERT INTO Vales_Movimientos (Codigo, Num_Vale) VALUES (1, 125); INSERT INTO Vales_Movimientos (Codigo, Num_Vale) VALUES (2, 7.5)");
            // The steps copy the money values to text, strip '.00', drop the key and the default
            // that depend on Num_Vale, drop the column, recreate it as varchar with a '' default,
            // and copy the text back. The column cannot be dropped while those constraints still
            // reference it, so the order matters.
            foreach (string sql in new[]
            {
                "ALTER TABLE Vales_Movimientos ADD Num_ValeTemp VARCHAR(50) NULL",
                "UPDATE Vales_Movimientos SET Num_ValeTemp = CONVERT(VARCHAR, Num_Vale)",
                "UPDATE Vales_Movimientos SET Num_ValeTemp = REPLACE(Num_ValeTemp, '.00', '')",
                "ALTER TABLE Vales_Movimientos DROP PK_Vales_Movimientos",
                "ALTER TABLE Vales_Movimientos DROP CONSTRAINT DF_Vales_Movimientos_Num_Vale",
                "ALTER TABLE Vales_Movimientos DROP COLUMN Num_Vale",
                "ALTER TABLE Vales_Movimientos ADD Num_Vale VARCHAR(50) NULL",
                "ALTER TABLE Vales_Movimientos ADD CONSTRAINT DF_Vales_Movimientos_Num_Vale DEFAULT ('') FOR Num_Vale",
                "UPDATE Vales_Movimientos SET Num_Vale = Num_ValeTemp",
                "ALTER TABLE Vales_Movimientos DROP COLUMN Num_ValeTemp",
            })
                StandIn.Exec(db, sql);

            // Row 3 is inserted without Num_Vale, so the new '' default applies.
            StandIn.Exec(db, "INSERT INTO Vales_Movimientos (Codigo) VALUES (3)");
            // CONVERT gives 125.00 and 7.50. REPLACE turns 125.00 into 125 but leaves 7.50, and
            // row 3 holds the empty default, which gives 125|7.50||.
            Assert.Equal("125|7.50||", StandIn.Rows(db, "SELECT Num_Vale FROM Vales_Movimientos ORDER BY Codigo"));
            // After the change, the column's type code is 167, the code of the new varchar column.
            Assert.Equal(167, StandIn.Scalar(db, "SELECT SC.XTYPE FROM sysobjects SO INNER JOIN syscolumns SC ON SO.ID = SC.ID WHERE SO.NAME = 'Vales_Movimientos' AND SC.Name = 'Num_Vale'"));
            // The key was already dropped in the steps, so dropping it again fails with 3728.
            Assert.Equal(3728, Assert.Throws<SqlException>(() => StandIn.Exec(db, "ALTER TABLE Vales_Movimientos DROP CONSTRAINT PK_Vales_Movimientos")).Number);
        }

        [Fact]
        public void SpRename_RenamesTablesAndColumns_ByLiteralsOrParameters()
        {
            // Codigo is an identity column, so after the renames an insert that gives only Nombre
            // still gets a generated key.
            string db = StandIn.NewDatabase("Rename", "CREATE TABLE Claves (Codigo int IDENTITY(1,1) NOT NULL, Nombre varchar(20))");
            StandIn.Exec(db, "sp_rename 'Claves', 'Regularizaciones_Claves'");
            // A table rename takes the old and new names; a column rename takes Table.Column and
            // the type 'COLUMN'.
            StandIn.Exec(db, "sp_rename 'Regularizaciones_Claves.Codigo', 'Cod_RegClave', 'COLUMN'");
            using (SqlConnection c = Open(db))
            {
                // The same procedure, called with parameters instead of literals.
                var cmd = new SqlCommand("EXEC sp_rename @Origen, @Destino", c);
                cmd.Parameters.AddWithValue("@Origen", "Regularizaciones_Claves");
                cmd.Parameters.AddWithValue("@Destino", "RegClaves");
                cmd.ExecuteNonQuery();
            }
            StandIn.Exec(db, "INSERT INTO RegClaves (Nombre) VALUES ('a')");
            // The first identity value is 1, read through the renamed column of the renamed table.
            Assert.Equal(1, StandIn.Scalar(db, "SELECT Cod_RegClave FROM RegClaves"));
            // Claves was already renamed, so renaming it again fails with 15248.
            Assert.Equal(15248, Assert.Throws<SqlException>(() => StandIn.Exec(db, "sp_rename 'Claves', 'Otra'")).Number);
        }

        [Fact]
        public void Reload_TruncateIdentityInsertTopAndIsnull()
        {
            string db = StandIn.NewDatabase("Reload", "CREATE TABLE Paises (Codigo int IDENTITY(1,1) NOT NULL, Nombre nvarchar(30), Bloqueo bit NULL)",
                "INSERT INTO Paises (Nombre) VALUES ('Uno'); INSERT INTO Paises (Nombre) VALUES ('Dos'); INSERT INTO Paises (Nombre) VALUES ('Tres')");
            using (SqlConnection c = Open(db))
            {
                // Truncate empties the table of its three rows.
                new SqlCommand("TRUNCATE TABLE Paises", c).ExecuteNonQuery();
                // An explicit Codigo on an identity column fails with 544 until IDENTITY_INSERT is
                // turned on.
                Assert.Equal(544, Fails(() => new SqlCommand("INSERT INTO Paises (Codigo, Nombre) VALUES (10, 'X')", c).ExecuteNonQuery()).Number);
                new SqlCommand("SET IDENTITY_INSERT Paises ON", c).ExecuteNonQuery();
                new SqlCommand("INSERT INTO Paises (Codigo, Nombre) VALUES (10, 'Diez')", c).ExecuteNonQuery();
                new SqlCommand("SET IDENTITY_INSERT Paises OFF", c).ExecuteNonQuery();
                // With IDENTITY_INSERT off again, the next generated key follows the highest
                // value, 10, so Once gets 11.
                new SqlCommand("INSERT INTO Paises (Nombre) VALUES ('Once')", c).ExecuteNonQuery();

                // Only the rows with keys 10 and 11 remain after the truncate. Both are above 0,
                // and TOP 100 does not cut them.
                Assert.Equal(2, new SqlCommand("SELECT COUNT(*) AS CANT FROM (SELECT TOP 100 * FROM Paises WHERE Codigo > 0) T1", c).ExecuteScalar());
                Assert.Equal("Diez", new SqlCommand("SELECT TOP 1 Nombre FROM Paises ORDER BY Codigo", c).ExecuteScalar());
                // Bloqueo is NULL in both rows. ISNULL turns it into 0, so both rows pass and the
                // maximum is 11.
                Assert.Equal(11, new SqlCommand("SELECT MAX(Codigo) FROM Paises WHERE ISNULL(Bloqueo, 0) = 0", c).ExecuteScalar());
            }
        }

        [Fact]
        public void SystemProcedures_HelpdbUpdatestatsConfigure()
        {
            string db = StandIn.NewDatabase("Sys", "CREATE TABLE T (Id int)");
            using (SqlConnection c = Open(db))
            {
                // Called as a stored procedure with @dbname, sp_helpdb returns a row whose name
                // column is the database.
                var help = new SqlCommand("sp_helpdb", c) { CommandType = CommandType.StoredProcedure };
                help.Parameters.AddWithValue("@dbname", db);
                using (SqlDataReader r = help.ExecuteReader())
                {
                    Assert.True(r.Read());
                    Assert.Equal(db, r["name"]);
                }
                // Reusing the same command with an unknown name must fail with 15010.
                help.Parameters["@dbname"].Value = "NoSuchDatabase";
                Assert.Equal(15010, Fails(() => help.ExecuteReader()).Number);

                string messages = "";
                // Informational messages arrive through InfoMessage rather than as rows; the
                // handler appends each one to messages.
                c.InfoMessage += (s, e) => messages += e.Message;
                new SqlCommand("sp_updatestats", c) { CommandType = CommandType.StoredProcedure }.ExecuteNonQuery();
                Assert.Contains("Statistics for all tables have been updated.", messages);
                new SqlCommand("EXEC sp_configure 'show advanced options', 1", c).ExecuteNonQuery();
                // The earlier setting may be 0 or 1, hence [01]; the final dot is escaped for the
                // regular expression.
                Assert.Matches("Configuration option 'show advanced options' changed from [01] to 1\\.", messages);
            }
        }

        [Fact]
        public void MaintenanceProcedures_BackupCheckdbAndIndexUpkeep_InAnotherDatabase()
        {
            // A new temporary folder receives the backup file and is deleted at the end.
            string dir = Path.Combine(Path.GetTempPath(), "backup" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(dir);
            // The procedure lives in the new database. It backs up to Directory/name.bak, runs
            // CHECKDB, rebuilds the indexes and statistics on Datos, and logs one row.
            string db = StandIn.NewDatabase("Maint", "CREATE TABLE SQL_CommandLog (Command nvarchar(200), EndTime datetime)",
                "CREATE TABLE Datos (Id int, Nombre varchar(10))", "CREATE INDEX IX_Datos ON Datos (Id)", "INSERT INTO Datos VALUES (1, 'uno')",
                "CREATE PROCEDURE SQL_DatabaseBackup @Databases varchar(100), @Directory varchar(200), @BackupType varchar(10) = 'FULL' AS BEGIN " +
                "BACKUP DATABASE @Databases TO DISK = @Directory + '/' + @Databases + '.bak' WITH CHECKSUM; " +
                "DBCC CHECKDB (@Databases) WITH NO_INFOMSGS; ALTER INDEX ALL ON Datos REBUILD; UPDATE STATISTICS Datos; " +
                "INSERT INTO SQL_CommandLog VALUES ('BACKUP ' + @Databases, GETDATE()); RETURN 0; END");
            using (SqlConnection master = Open("master"))
            {
                // The call comes from a master connection through a three-part name. The procedure
                // runs in its own database, which is where Datos and SQL_CommandLog resolve.
                var cmd = new SqlCommand("[" + db + "].[dbo].[SQL_DatabaseBackup]", master) { CommandType = CommandType.StoredProcedure };
                cmd.Parameters.Add("@Databases", SqlDbType.VarChar).Value = db;
                cmd.Parameters.Add("@Directory", SqlDbType.VarChar).Value = dir;
                cmd.Parameters.Add("@ReturnCode", SqlDbType.Int).Direction = ParameterDirection.ReturnValue;
                cmd.ExecuteNonQuery();
                Assert.Equal(0, cmd.Parameters["@ReturnCode"].Value);

                cmd.Parameters["@Directory"].Value = Path.Combine(dir, "missing");
                // Pointing at a folder that does not exist makes the backup fail with 3201.
                Assert.Equal(3201, Fails(() => cmd.ExecuteNonQuery()).Number);

                var delete = new SqlCommand("DELETE FROM [" + db + "].[dbo].[SQL_CommandLog] WHERE EndTime < @EndTime", master);
                delete.Parameters.AddWithValue("@EndTime", DateTime.Now.AddMinutes(1));
                // Exactly one log row is deleted: the first call wrote it with GETDATE, below the
                // cut-off one minute ahead, and the failed call added none.
                Assert.Equal(1, delete.ExecuteNonQuery());
            }
            byte[] header = new byte[15];
            using (FileStream f = File.OpenRead(Path.Combine(dir, db + ".bak"))) f.Read(header, 0, 15);
            // The backup file must start with the SQLite header, which is what this server writes
            // for BACKUP DATABASE.
            Assert.Equal("SQLite format 3", System.Text.Encoding.ASCII.GetString(header));
            Directory.Delete(dir, true);
        }

        [Fact]
        public void CustomerProcedure_CalledAsTextWithParameters_GivesItsScalar()
        {
            // For the given company, year and account, months 1 to 3 give (100 − 20) + (50 − 0) =
            // 130; month 5 lies outside the range and is left out.
            string db = StandIn.NewDatabase("Balance", "CREATE TABLE Apuntes (Empresa int, Ejercicio int, Cuenta varchar(10), Mes int, Debe money, Haber money)",
                "INSERT INTO Apuntes VALUES (1, 2026, '430', 1, 100, 20); INSERT INTO Apuntes VALUES (1, 2026, '430', 2, 50, 0); INSERT INTO Apuntes VALUES (1, 2026, '430', 5, 9, 0)",
                "CREATE PROCEDURE con_DevSaldoMesBalance @Empresa int, @Ejercicio int, @Cuenta varchar(10), @MesI int, @MesF int, @Dpto int AS " +
                "SELECT ISNULL(SUM(Debe - Haber), 0) FROM Apuntes WHERE Empresa = @Empresa AND Ejercicio = @Ejercicio AND Cuenta = @Cuenta AND Mes BETWEEN @MesI AND @MesF; RETURN 0");
            using (SqlConnection c = Open(db))
            {
                // The procedure name followed by parameter names is sent as plain text, not as
                // CommandType.StoredProcedure. The scalar is the value of its single SELECT.
                var cmd = new SqlCommand("con_DevSaldoMesBalance @Empresa, @Ejercicio, @Cuenta, @MesI, @MesF, @Dpto", c);
                cmd.Parameters.AddWithValue("@Empresa", 1);
                cmd.Parameters.AddWithValue("@Ejercicio", 2026);
                cmd.Parameters.AddWithValue("@Cuenta", "430");
                cmd.Parameters.AddWithValue("@MesI", 1);
                cmd.Parameters.AddWithValue("@MesF", 3);
                cmd.Parameters.AddWithValue("@Dpto", 0);
                // Convert.ToDecimal accepts whichever numeric type the money value comes back as.
                Assert.Equal(130m, Convert.ToDecimal(cmd.ExecuteScalar()));
            }
        }
    }
}
