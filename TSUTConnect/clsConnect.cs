using ZendaTra;

namespace TSUTConnect
{
	/// <summary>
	/// Connection settings of one application, read from its [Aplicacion] section of connect.ini
	/// through ZendaTra.Connect_Ini. Usuario, Password and ConnectionString stay encrypted, as
	/// stored; callers decrypt them with BelbeVex.clsCrypto.
	/// </summary>
	public class clsConnect
	{
		public string Aplicacion = "";
		public string Servidor = "";
		public string BaseDatos = "";
		public string Usuario = "";
		public string Password = "";
		public string ConnectionString = "";
		public bool SSPI;
		public int ConnectionTimeout;
		public int CommandTimeout;

		public void Cargar()
		{
			AppIni appIni = new Connect_Ini().getAppIni(Aplicacion);

			Servidor = appIni.Servidor ?? "";
			BaseDatos = appIni.BaseDatos ?? "";
			Usuario = appIni.Usuario ?? "";
			Password = appIni.Password ?? "";
			ConnectionString = appIni.ConnectionString ?? "";
			SSPI = appIni.SSPI;
			ConnectionTimeout = appIni.ConnectionTimeout;
			CommandTimeout = appIni.CommandTimeout;
		}
	}
}
