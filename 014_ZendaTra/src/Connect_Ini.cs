using System;
using System.IO;
using System.Windows.Forms;

namespace ZendaTra
{
	public class Connect_Ini
	{
		public AppIni getAppIni(string appName)
		{
			string PathAppConnect = "";
			int i;
			AppIni appini = new AppIni();
			StreamReader objReader = null;
			string linea = "";


			//Inicio de tratamientoo de path de archivo connect.ini
			if (File.Exists(AppDomain.CurrentDomain.BaseDirectory + @"\pathconnect.txt"))
			{
				objReader = File.OpenText(AppDomain.CurrentDomain.BaseDirectory + @"\pathconnect.txt");
				if (!objReader.EndOfStream)
				{
					PathAppConnect = objReader.ReadLine();
				}
				objReader.Close();
			}

			// An empty or stale remembered path falls back to the search below; a valid one skips
			// the search and the dialog.
			if (PathAppConnect == "" || !File.Exists(PathAppConnect))
			{
				string[] path = {
					AppDomain.CurrentDomain.BaseDirectory + @"..\TisaGEST\Comun\",
					AppDomain.CurrentDomain.BaseDirectory + @"..\",
					AppDomain.CurrentDomain.BaseDirectory
				};

				PathAppConnect = Path.GetFullPath(path[0]) + "connect.ini";

				// Para salir del ciclo cuando el arhcivo se encuentre en el path especificado en el array path
				for (i = 1; i < 3 && !File.Exists(PathAppConnect); i++)
				{
					PathAppConnect = Path.GetFullPath(path[i]) + "connect.ini";
				}

				if (!File.Exists(PathAppConnect))
				{
					OpenFileDialog fsArchivo = new OpenFileDialog();

					//Asignamos Conficuracion iniciua, Propiedades y valida si el archivo existe en la ruta que se busca
					fsArchivo.FileName = "connect.ini";
					fsArchivo.CheckFileExists = true;
					fsArchivo.Title = "Especifique la ruta donde se encuetra el archivo connect.ini";

					//Realizado la busqueda de los datos indicados en fsArchivo, muestra formulario apra que seleccione la ruta de archivo deseada por el usuario
					if (fsArchivo.ShowDialog() == DialogResult.OK)
					{
						PathAppConnect = fsArchivo.FileName;
					}
					else
					{
						// A cancelled dialog returns an empty AppIni and leaves pathconnect.txt
						// untouched.
						return appini;
					}
				}

				// Crear un archivo nuevo pathconnect.txt el cual mantendra el path donde se encuentra el archivo connect.ini
				StreamWriter log = File.CreateText(AppDomain.CurrentDomain.BaseDirectory + @"\pathconnect.txt");
				log.WriteLine(PathAppConnect);
				log.Close();

			}
			//Fin de tratamiento de path de archivo connect.ini



			//Lectura del archivo de ini
			// Open the file using a stream reader.
			objReader = File.OpenText(PathAppConnect);
			// Skips lines up to and including the "[appName]" header; if no such header exists the
			// reader ends at end of file and every field stays unset.
			do
			{
			}
			while (!objReader.EndOfStream && objReader.ReadLine() != "[" + appName + "]");

			// Seeded with a non-bracket value so the loop body runs at least once.
			linea = " ";
			// Stops at the next section header, but that header line has already been read and
			// split, so its own text passes through the switch.
			while (!objReader.EndOfStream && linea.IndexOf('[') == -1)
			{
				linea = objReader.ReadLine();
				// A line with no '=' gives one element, so only the keys below reach datos[1].
				string[] datos = linea.Split('=');

				switch (datos[0].ToLower())
				{
					case "servidor":
						appini.Servidor = datos[1];
						break;
					case "basedatos":
						appini.BaseDatos = datos[1];
						break;
					case "usuario":
						// Encrypted values may contain '=', so the remaining pieces are joined
						// back; "usuario=ab=c=" becomes "ab=c=".
						appini.Usuario = datos[1];

						for (int j = 2; j < datos.Length; j++)
						{
							appini.Usuario += "=" + datos[j];
						}
						break;
					case "password":
						appini.Password = datos[1];
						for (int k = 2; k < datos.Length; k++)
						{
							appini.Password += "=" + datos[k];
						}
						break;
					case "sspi":
						appini.SSPI = datos[1].Trim() == "1" || datos[1].Trim().ToLower() == "true";
						break;
					case "connectionstring":
						appini.ConnectionString = String.Join("=", datos, 1, datos.Length - 1);
						break;
					case "connectiontimeout":
						appini.ConnectionTimeout = int.Parse(datos[1]);
						break;
					case "commandtimeout":
						appini.CommandTimeout = int.Parse(datos[1]);
						break;
				}
			}
			objReader.Close();
			return appini;
		}
	}
}
