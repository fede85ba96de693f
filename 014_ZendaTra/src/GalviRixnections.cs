/*
 * Keeps one lazily created SQL Server connection per ini section, "AlrivanGEST" and "GalviRix", in
 * static fields shared by all callers. Each getter builds its connection from that section's
 * settings on first use and reopens it whenever it is found closed. SetPassword should run first,
 * since GetIniData decrypts the user and password with that stored key.
 */
using System.Data;
using System.Data.SqlClient;

namespace ZendaTra
{
	public class GalviRixnections 
	{
		static SqlConnection connectionAlrivanGEST;
		static SqlConnection connectionGalviRix;
		static GalviRixnections instance;
		static string unEncryptPassWord;

		static public GalviRixnections getInstance(string unEncryptPassWord)
		{
			if (instance == null)
			{
				instance = new GalviRixnections();
			}
			return (instance);
		}

		public static SqlConnection GetAlrivanGestConnection()
		{
			if (connectionAlrivanGEST == null)
			{
				connectionAlrivanGEST = CreateConnection("AlrivanGEST");
			}
			// A connection that is open, or in any state other than Closed, is returned as it is.
			if (connectionAlrivanGEST.State == System.Data.ConnectionState.Closed)
			{
				connectionAlrivanGEST.Open();
			}

			return connectionAlrivanGEST;
		}

		public static void SetPassword(string value)
		{
			unEncryptPassWord = value;
		}

		public static SqlConnection GetGalviRixConnection()
		{
			if (connectionGalviRix == null)
			{
				connectionGalviRix = CreateConnection("GalviRix");
			}
			if (connectionGalviRix.State == System.Data.ConnectionState.Closed)
			{
				connectionGalviRix.Open();
			}

			return connectionGalviRix;
		}

		private static SqlConnection CreateConnection(string appName)
		{
			SqlConnection connection;
			connection = new SqlConnection(GetIniData(appName).ConnectionString);

			return connection;
		}

		public static AppIni GetIniData(string appName)
		{
			Connect_Ini ini = new Connect_Ini();
			AppIni appIni = ini.getAppIni(appName);
			BelbeVex.clsCrypto crypt = new BelbeVex.clsCrypto();

			appIni.Usuario = crypt.UnEncryptStr(appIni.Usuario, unEncryptPassWord);
			appIni.Password = crypt.UnEncryptStr(appIni.Password, unEncryptPassWord);

			// Built from the decrypted values, so any ConnectionString entry read from the ini
			// section is replaced.
			appIni.ConnectionString = "Data Source=" + appIni.Servidor + ";Initial Catalog=" + appIni.BaseDatos + ";User Id=" + appIni.Usuario + "; Password=" + appIni.Password + ";";

			return appIni;
		}

	}
}
