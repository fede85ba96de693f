// Stand-in for the licence service of the company's TSUT suite, which cannot be had here: no
// licence is installed, so every module is answered with no licence (an empty text), and the
// refusal is written to the standard error, as a machine without a licence would log it.
using System;

namespace TSUTLic
{
	public enum LicModulos
	{
		MODUL_WORKFLOW
	}

	public class clsLicencia
	{
		public ADODB.Connection Conexion { get; set; }

		public string DevLicencia(LicModulos modulo)
		{
			Console.Error.WriteLine("TSUTLic: no licence for " + modulo);
			return "";
		}
	}
}
