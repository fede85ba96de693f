/*
 * Checks that clsConnect.Cargar finds its settings file through pathconnect.txt beside the test
 * binary, and that it reads only the section named by Aplicacion.
 */
using System;
using System.IO;
using Xunit;

namespace TSUT.Tests
{
    public class TsutTests : IDisposable
    {
        private readonly string pathFile = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "pathconnect.txt");
        private readonly string temp = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"));

        public void Dispose()
        {
            File.Delete(pathFile);
            File.Delete(temp);
        }

        [Fact]
        public void Cargar_ReadsTheApplicationSection_KeepingEqualsAndDefaultingMissingKeys()
        {
            // Several values end in '=', and the asserts require those values to be kept whole.
            File.WriteAllText(temp, "[AlrivanGEST]\r\nServidor=gest\r\nUsuario=g==\r\n" +
                "[MileRix]\r\nServidor=127.0.0.1,1433\r\nBaseDatos=Datos\r\nUsuario=dXN1=\r\nPassword=cA==\r\n" +
                "SSPI=1\r\nConnectionString=U2VydmVy==\r\nCommandTimeout=0\r\n");
            // pathconnect.txt holds only the path of the settings file; Dispose deletes both
            // files.
            File.WriteAllText(pathFile, temp);

            TSUTConnect.clsConnect connect = new TSUTConnect.clsConnect();
            connect.Aplicacion = "MileRix";
            connect.Cargar();

            Assert.Equal("127.0.0.1,1433", connect.Servidor);
            Assert.Equal("Datos", connect.BaseDatos);
            Assert.Equal("dXN1=", connect.Usuario);
            Assert.Equal("cA==", connect.Password);
            Assert.True(connect.SSPI);
            Assert.Equal("U2VydmVy==", connect.ConnectionString);
            Assert.Equal(0, connect.CommandTimeout);
            // ConnectionTimeout is absent from the section, so it takes 15; CommandTimeout=0 stays
            // 0.
            Assert.Equal(15, connect.ConnectionTimeout);

            connect.Aplicacion = "AlrivanGEST";
            connect.Cargar();
            // The second section has no BaseDatos or SSPI, so these fall back to empty and false
            // instead of keeping the earlier values.
            Assert.Equal("", connect.BaseDatos);
            Assert.False(connect.SSPI);
        }
    }
}
