/*
 * Each test gets a fresh database with Paises (identity codes) and Articulos, each holding one old
 * 'Viejo' row, and a temporary folder with connect.ini, MileRix.xml and the per-table XML files
 * that WriteTable writes. pathconnect.txt in the base directory points at that connect.ini, and
 * Dispose deletes it along with the folder. RunMain then invokes MileRix.exe's entry point with
 * the console redirected and the current directory set to the folder. The tests read the database
 * back through StandIn to see what Main wrote.
 */
using System;
using System.Data;
using System.IO;
using Xunit;

namespace MileRix.Tests
{
    /// <summary>Runs MileRix's Main, as `mono MileRix.exe` in a folder of XML files does.</summary>
    public class ModMainTests : IDisposable
    {
        /// <summary>
        /// The user and password written into connect.ini are encrypted under this key; the server
        /// and database stay plain.
        /// </summary>
        private const string Key = "00112233445566778899AABBCCDDEEFF";
        private readonly string folder = Path.Combine(Path.GetTempPath(), "milerix" + Guid.NewGuid().ToString("N"));
        private readonly string pathFile = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "pathconnect.txt");
        private readonly string database;

        public ModMainTests()
        {
            Directory.CreateDirectory(folder);
            database = StandIn.NewDatabase("MileRix",
                "CREATE TABLE Paises (Codigo int IDENTITY(1,1) NOT NULL, Nombre nvarchar(50) NULL)",
                "INSERT INTO Paises (Nombre) VALUES ('Viejo')",
                "CREATE TABLE Articulos (Codigo int NOT NULL, Nombre nvarchar(50), Activo bit, Precio money, Texto bit)",
                "INSERT INTO Articulos VALUES (99, 'Viejo', 0, 1, 0)");
            var crypto = new BelbeVex.clsCrypto();
            File.WriteAllText(Path.Combine(folder, "connect.ini"), "[Central]\r\nServidor=" + StandIn.Server + "\r\nBaseDatos=" + database +
                "\r\nUsuario=" + crypto.EncryptStr(StandIn.User, Key) + "\r\nPassword=" + crypto.EncryptStr(StandIn.Password, Key) + "\r\n");
            File.WriteAllText(pathFile, Path.Combine(folder, "connect.ini"));
            File.WriteAllText(Path.Combine(folder, "MileRix.xml"), "<MileRix />");
        }

        public void Dispose()
        {
            File.Delete(pathFile);
            Directory.Delete(folder, true);
        }

        /// <summary>
        /// Texto is a string column in the file but bit in the database, so texts such as
        /// "Verdadero" and "falso" must be converted on the way in; a null cell is written as an
        /// empty cell.
        /// </summary>
        private void WriteTable(string name, params object[][] rows)
        {
            var table = new DataTable(name);
            if (name == "Paises")
            {
                table.Columns.Add("Codigo", typeof(int));
                table.Columns.Add("Nombre", typeof(string));
            }
            else
            {
                table.Columns.Add("Codigo", typeof(int));
                table.Columns.Add("Nombre", typeof(string));
                table.Columns.Add("Activo", typeof(bool));
                table.Columns.Add("Precio", typeof(decimal));
                table.Columns.Add("Texto", typeof(string));
            }
            foreach (object[] row in rows) table.Rows.Add(row);
            var set = new DataSet("Datos");
            set.Tables.Add(table);
            // The file name joins connect.ini's section [Central] and the table name, for example
            // "Central,Paises.xml"; WriteSchema keeps the column types in the file.
            set.WriteXml(Path.Combine(folder, "Central," + name + ".xml"), XmlWriteMode.WriteSchema);
        }

        /// <summary>
        /// The finally block puts the console and the current directory back even when Main throws,
        /// so later tests are not left redirected; input feeds Console.In.
        /// </summary>
        private string RunMain(string input = "")
        {
            TextWriter oldOut = Console.Out;
            TextReader oldIn = Console.In;
            string oldDir = Environment.CurrentDirectory;
            var output = new StringWriter();
            try
            {
                Console.SetOut(output);
                Console.SetIn(new StringReader(input));
                Environment.CurrentDirectory = folder;
                System.Reflection.Assembly.LoadFrom(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "MileRix.exe")).EntryPoint.Invoke(null, null);
            }
            finally
            {
                Environment.CurrentDirectory = oldDir;
                Console.SetOut(oldOut);
                Console.SetIn(oldIn);
            }
            return output.ToString();
        }

        [Fact]
        public void Main_ReplacesEachTableWithTheRowsOfItsFile_ConvertingValues()
        {
            WriteTable("Paises", new object[] { 5, "España" }, new object[] { 9, "Francia" });
            WriteTable("Articulos", new object[] { 1, "Tornillo", true, 12.5m, "Verdadero" }, new object[] { 2, "Tuerca", false, 0.75m, "falso" },
                new object[] { 3, null, null, null, null });

            string output = RunMain();

            Assert.Contains("Paises : 5 - España", output);
            Assert.Contains("Articulos : 2 - Tuerca", output);
            // The old 'Viejo' row is gone and the file's codes 5 and 9 are kept rather than
            // renumbered.
            Assert.Equal("5 España|9 Francia|", StandIn.Rows(database, "SELECT Codigo, Nombre FROM Paises ORDER BY Codigo"));
            // Empty cells of the file stay NULL.
            Assert.Equal("1 Tornillo True 12.5000 True|2 Tuerca False 0.7500 False|3    |", StandIn.Rows(database,
                "SELECT Codigo, Nombre, Activo, Precio, Texto FROM Articulos ORDER BY Codigo"));
            // A new identity row gets 10, one past the highest code inserted from the file (9), so
            // the identity carries on from the loaded rows.
            StandIn.Exec(database, "INSERT INTO Paises (Nombre) VALUES ('Italia')");
            Assert.Equal(10, StandIn.Scalar(database, "SELECT Codigo FROM Paises WHERE Nombre = 'Italia'"));
        }

        [Fact]
        public void Main_OnAnSqlError_PrintsItsMessageAndWaitsForEnter()
        {
            // Recreating the table without Activo, Precio and Texto makes the insert of the file's
            // columns fail on the first missing one.
            StandIn.Exec(database, "DROP TABLE Articulos");
            StandIn.Exec(database, "CREATE TABLE Articulos (Codigo int, Nombre nvarchar(50))");
            WriteTable("Articulos", new object[] { 1, "Tornillo", true, 12.5m, "x" });

            // The newline answers the prompt to press Enter that follows the error message.
            string output = RunMain("\n");

            Assert.Contains("Invalid column name 'Activo'.", output);
            Assert.Contains("< Presione [enter] para finalizar >", output);
        }
    }
}
