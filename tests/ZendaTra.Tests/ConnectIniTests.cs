/*
 * Tests Connect_Ini and GalviRixnections, which find connect.ini through a path remembered in
 * pathconnect.txt beside the assembly or through a folder search, read one named section, decrypt
 * its user and password, and open a shared connection. Each test writes its ini and path files,
 * runs the lookup, and checks the section's values. Dispose removes every file a test may have
 * written, including the remembered path that the search itself writes.
 */
using System;
using System.IO;
using ZendaTra;
using Xunit;

namespace ZendaTra.Tests
{
    // connect.ini is found through files beside the running assembly, so these tests share one
    // class and run one after another. The search tests run in a domain whose base folder ends
    // with a separator, as a started program's does (xunit's own domain leaves it off).
    public class ConnectIniTests : IDisposable
    {
        /// <summary>
        /// The same key encrypts the values written to the ini and, through SetPassword, decrypts
        /// them.
        /// </summary>
        private const string Key = "00112233445566778899AABBCCDDEEFF";
        private static readonly string Base = AppDomain.CurrentDomain.BaseDirectory;
        private readonly string pathFile = Path.Combine(Base, "pathconnect.txt");
        private readonly string parentIni = Path.GetFullPath(Path.Combine(Base, "..", "connect.ini"));
        private readonly string ownIni = Path.Combine(Base, "connect.ini");
        /// <summary>
        /// The GUID name keeps this ini outside the assembly folders, so it can only be reached
        /// through the remembered path.
        /// </summary>
        private readonly string tempIni = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") + ".ini");

        public void Dispose()
        {
            // File.Delete does not throw for a missing file, so tests that write only some of
            // these need no checks.
            foreach (string f in new[] { pathFile, parentIni, ownIni, tempIni })
                File.Delete(f);
        }

        /// <summary>
        /// GalviRix sits between two other sections, so a reader that ran past the end of its
        /// section would pick up otro or gest.
        /// </summary>
        private static string Ini(string servidor, string usuario, string password)
        {
            return "[Otra]\r\nServidor=otro\r\nBaseDatos=otra\r\n" +
                   "[GalviRix]\r\nServidor=" + servidor + "\r\nBaseDatos=Contab\r\nUsuario=" + usuario +
                   "\r\nPassword=" + password + "\r\n[AlrivanGEST]\r\nServidor=gest\r\n";
        }

        /// <summary>
        /// Runs getAppIni in a new AppDomain whose base folder has exactly one trailing slash; the
        /// app name goes in and the server comes back through SetData and GetData, so the callback
        /// lambda captures nothing. The domain is unloaded before returning.
        /// </summary>
        private static string ServidorFromProgramDomain(string app)
        {
            AppDomainSetup setup = new AppDomainSetup { ApplicationBase = Base.TrimEnd('/') + "/" };
            AppDomain domain = AppDomain.CreateDomain("program", null, setup);
            domain.SetData("app", app);
            domain.DoCallBack(() => AppDomain.CurrentDomain.SetData("servidor",
                new Connect_Ini().getAppIni((string)AppDomain.CurrentDomain.GetData("app")).Servidor));
            string servidor = (string)domain.GetData("servidor");
            AppDomain.Unload(domain);
            return servidor;
        }

        [Fact]
        public void GetAppIni_FromRememberedPath_ReadsOnlyItsSection_KeepingValuesWithEquals()
        {
            // The user and password contain equals signs, so each line must be split at its first
            // = only.
            File.WriteAllText(tempIni, Ini("srv1", "ab=c=", "x==y"));
            // The remembered path is the file's first line, ending in CRLF.
            File.WriteAllText(pathFile, tempIni + "\r\n");

            AppIni ini = new Connect_Ini().getAppIni("GalviRix");

            Assert.Equal("srv1", ini.Servidor);
            Assert.Equal("Contab", ini.BaseDatos);
            Assert.Equal("ab=c=", ini.Usuario);
            Assert.Equal("x==y", ini.Password);
        }

        [Fact]
        public void GetAppIni_WithoutRememberedPath_SearchesParentBeforeOwnFolder_AndRemembersIt()
        {
            // Both candidate files exist, so the result shows which folder is searched first.
            File.WriteAllText(parentIni, Ini("parent", "u", "p"));
            File.WriteAllText(ownIni, Ini("own", "u", "p"));

            Assert.Equal("parent", ServidorFromProgramDomain("GalviRix"));
            // The remembered path may hold backslashes; replacing them and normalising it lets it
            // be compared with parentIni.
            Assert.Equal(parentIni, Path.GetFullPath(File.ReadAllLines(pathFile)[0].Replace('\\', '/')));
        }

        [Fact]
        public void GetAppIni_StaleRememberedPath_FallsBackToTheSearch()
        {
            // The remembered path points at a file that does not exist.
            File.WriteAllText(pathFile, "/nonexistent/connect.ini\r\n");
            File.WriteAllText(ownIni, Ini("own", "u", "p"));

            Assert.Equal("own", ServidorFromProgramDomain("GalviRix"));
        }

        [Fact]
        public void GetIniData_DecryptsUserAndPasswordWithTheKey_AndBuildsTheConnectionString()
        {
            BelbeVex.clsCrypto crypto = new BelbeVex.clsCrypto();
            // The ini holds only ciphertext for the user and password.
            File.WriteAllText(tempIni, Ini("srv1", crypto.EncryptStr("sa", Key), crypto.EncryptStr("clave", Key)));
            File.WriteAllText(pathFile, tempIni);
            // The key is set before GetIniData so the values can be decrypted.
            GalviRixnections.SetPassword(Key);

            AppIni ini = GalviRixnections.GetIniData("GalviRix");

            Assert.Equal("sa", ini.Usuario);
            Assert.Equal("clave", ini.Password);
            Assert.Equal("Data Source=srv1;Initial Catalog=Contab;User Id=sa; Password=clave;", ini.ConnectionString);
        }

        [Fact]
        public void GetAlrivanGestConnection_OpensOneSharedConnectionToTheServerOfConnectIni()
        {
            // A new database with one empty table, so a count of 0 below shows the connection
            // reached that database.
            string db = StandIn.NewDatabase("Gest", "CREATE TABLE Empresas (Codigo int)");
            BelbeVex.clsCrypto crypto = new BelbeVex.clsCrypto();
            File.WriteAllText(tempIni, "[AlrivanGEST]\r\nServidor=" + StandIn.Server + "\r\nBaseDatos=" + db + "\r\nUsuario=" +
                crypto.EncryptStr(StandIn.User, Key) + "\r\nPassword=" + crypto.EncryptStr(StandIn.Password, Key) + "\r\n");
            File.WriteAllText(pathFile, tempIni);
            GalviRixnections.SetPassword(Key);

            System.Data.SqlClient.SqlConnection connection = GalviRixnections.GetAlrivanGestConnection();

            Assert.Equal(System.Data.ConnectionState.Open, connection.State);
            // A second call returns the same object, so the connection is shared and stays open.
            Assert.Same(connection, GalviRixnections.GetAlrivanGestConnection());
            Assert.Equal(0, new System.Data.SqlClient.SqlCommand("SELECT COUNT(*) FROM Empresas", connection).ExecuteScalar());
        }
    }
}
