namespace ZendaTra
{
	/// <summary>
	/// Values of one [application] section of connect.ini, as read by Connect_Ini.getAppIni.
	/// </summary>
	public class AppIni
	{
		public string Servidor;
		public string BaseDatos;
		public string Usuario;
		public string Password;
		public string ConnectionString;
		public bool SSPI;
		public int ConnectionTimeout = 15;
		public int CommandTimeout = 30;
	}
}
