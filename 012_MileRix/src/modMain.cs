/*
 * Reloads SQL Server tables from the XML files in the current working directory, one file per
 * table, named as application, comma, table name and extension, with the MileRix file skipped. For
 * each file, clsConnect gets the application part, loads the connection settings through Cargar,
 * and a connection is opened. The file is read with its schema into a DataSet, the target table is
 * truncated, and every row is inserted through a parameterised command. A SqlException ends the
 * whole loop, so remaining files are not processed.
 */
using System;
using System.IO;
using System.Data.OleDb;
using System.Data.SqlClient;
using System.Data;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using TSUTConnect;
using BelbeVex;

namespace MileRix
{
	static class modMain
	{
		/// <summary>
		/// Punto de entrada principal de la aplicación.
		/// </summary>
		[STAThread]
		public static void Main()
		{
			SqlConnection conn = null;
			SqlCommand cmd = null;

			clsConnect obj1;
			clsCrypto objCrypto;
			DirectoryInfo di;

			FileInfo[] fi;
			DataSet ds = null;
			
			String nombreApli;

			String strSQl;
			String tablaBD;
			String campos;
			short i;
			String valores;
			DataRow dr1;
			string tipoDato;
			String valor;
			object valorParametro;

			System.Console.WriteLine();
			System.Console.WriteLine("******************************************");
			System.Console.WriteLine("***    INICIANDO MileRix      ***");
			System.Console.WriteLine("******************************************");
			System.Console.WriteLine();

			di = My.MyProject.Computer.FileSystem.GetDirectoryInfo(Environment.CurrentDirectory);
			fi = di.GetFiles("*.xml", SearchOption.TopDirectoryOnly);

			di = null;

			try
			{
				obj1 = new clsConnect();
				objCrypto = new clsCrypto();

				foreach (FileInfo Registro in fi)
				{

					// Takes the name up to its first dot, e.g. "Ventas,Paises.xml" gives
					// "Ventas,Paises"; without a dot or comma, IndexOf returns -1 and Substring
					// throws.
					nombreApli = Registro.Name.Substring(0, Registro.Name.IndexOf("."));

					if (nombreApli != "MileRix")
					{

						
						// The part before the comma, "Ventas" in the example, selects which stored
						// settings Cargar loads.
						obj1.Aplicacion = nombreApli.Substring(0, nombreApli.IndexOf(","));

						obj1.Cargar();

						// SSPI chooses Windows integrated authentication; otherwise the stored
						// user and password are decrypted by objCrypto before being put into the
						// connection string.
						if (obj1.SSPI)
						{
							conn = new SqlConnection("Data Source=" + obj1.Servidor + ";Integrated Security=SSPI;Initial Catalog=" + obj1.BaseDatos);
						}
						else
						{
							conn = new SqlConnection("Data Source=" + obj1.Servidor + ";Initial Catalog=" + obj1.BaseDatos + ";Uid=" + objCrypto.UnEncryptStr(obj1.Usuario) + ";Pwd=" + objCrypto.UnEncryptStr(obj1.Password));
						}
						conn.Open();

						System.Console.WriteLine("-> Servidor  : " + obj1.Servidor);
						System.Console.WriteLine("-> BaseDatos : " + obj1.BaseDatos);

						// The part after the comma, "Paises" in the example, is the target table
						// name.
						tablaBD = nombreApli.Substring(nombreApli.IndexOf(",") + 1);

						ds = new DataSet();
						// ReadSchema makes the column DataTypes come from the schema inside the
						// file, and those types drive the conversion switch below.
						ds.ReadXml(My.MyProject.Computer.FileSystem.CombinePath(Environment.CurrentDirectory, Registro.Name), XmlReadMode.ReadSchema);

						cmd = conn.CreateCommand();

						// Emptying the table first makes each run replace the table's contents
						// instead of adding to them.
						cmd.CommandText = "TRUNCATE TABLE " + tablaBD;
						cmd.ExecuteNonQuery();

						switch (tablaBD)
						{
							case "Empresas_Parametros":
							case "Paises":
							case "Licencias_NSSk":
							case "Etiquetas_Articulos_Parametros":

								// These four tables are loaded with explicit identity values,
								// which SQL Server refuses unless IDENTITY_INSERT is on; it is
								// switched off again after the rows.
								cmd.CommandText = "SET IDENTITY_INSERT " + tablaBD + " ON";
								cmd.ExecuteNonQuery();

								break;
						}

						campos = string.Empty;

						for (i = 0; i <= (short)(ds.Tables[0].Columns.Count - 1); i = (short)(i + 1))
						{
							// Builds the column list in DataSet order, e.g. "Id, Nombre", matching
							// the @p0, @p1 order used for values.
							campos = Conversions.ToString(campos + Interaction.IIf(campos == string.Empty, string.Empty, ", ") + ds.Tables[0].Columns[i].ColumnName);
						}

						for (int j = 0; j <= ds.Tables[0].Rows.Count - 1; j++)
						{
							dr1 = ds.Tables[0].Rows[j];

							// The progress line reads columns 0 and 1, so a table with fewer than
							// two columns throws here.
							System.Console.WriteLine(tablaBD + " : " + dr1[0].ToString() + " - " + dr1[1].ToString());

							valores = string.Empty;
							// The same command is reused for every row, so the previous row's
							// parameters must be removed.
							cmd.Parameters.Clear();
							for (short i2 = 0; i2 <= (short)(ds.Tables[0].Columns.Count - 1); i2 = (short)(i2 + 1))
							{
								tipoDato = ds.Tables[0].Columns[i2].DataType.Name;

								switch (tipoDato)
								{

									case "String":
										// verdadero, falso o true, false 
										valor = ds.Tables[0].Rows[j][i2].ToString().ToLower();

										// Comparison is on the lower-cased text, so "TRUE" or
										// "Verdadero" becomes "1".
										if (valor == "true" || valor == "verdadero")
										{
											valorParametro = "1";
										}
										else if (valor == "false" || valor == "falso")
										{
											valorParametro = "0";
										}
										else
										{
											valorParametro = ds.Tables[0].Rows[j][i2].ToString();
										}

										break;

									case "Decimal":
										// cambiar coma por punto

										valorParametro = Strings.Replace(ds.Tables[0].Rows[j][i2].ToString(), ",", ".", 1, -1, CompareMethod.Binary);

										break;

									case "Boolean":

										// convertirlo a 1 o 0 directamente
										valorParametro = Conversions.ToString(Interaction.IIf(ds.Tables[0].Rows[j][i2].ToString().ToLower() == "true", "1", "0"));

										break;

									default:

										valorParametro = ds.Tables[0].Rows[j][i2];

										break;

								}

								// A null cell overrides any conversion above, so DBNull is always
								// sent for it.
								if (dr1.IsNull(i2))
								{
									valorParametro = DBNull.Value;
								}

								strSQl = "@p" + i2.ToString();
								cmd.Parameters.AddWithValue(strSQl, valorParametro);

								valores = Conversions.ToString(valores + Interaction.IIf(valores == string.Empty, string.Empty, ", ") + strSQl);
							}

							cmd.CommandText = "INSERT INTO " + tablaBD + " (" + campos + ") VALUES (" + valores + ")";

							cmd.ExecuteNonQuery();
						}

						cmd.Parameters.Clear();

						ds.Dispose();

						switch (tablaBD)
						{
							case "Empresas_Parametros":
							case "Paises":
							case "Licencias_NSSk":
							case "Etiquetas_Articulos_Parametros":

								cmd.CommandText = "SET IDENTITY_INSERT " + tablaBD + " OFF";
								cmd.ExecuteNonQuery();

								break;
						}

						cmd.Dispose();

						conn.Close();

					}

				}

			}
			catch (SqlException ex)
			{
				
				System.Console.WriteLine(ex.Message);
				System.Console.WriteLine();
				// Keeps the console open so the error can be read before the program ends.
				System.Console.WriteLine("   < Presione [enter] para finalizar >    ");
				System.Console.ReadLine();
			}
			finally
			{
				// Only objects from the last file processed remain here; earlier ones were already
				// disposed inside the loop.
				if (ds != null)
				{
					ds.Dispose();
				}

				if (cmd != null)
				{
					cmd.Dispose();
				}

				if (conn != null)
				{
					if (conn.State == ConnectionState.Open)
					{
						conn.Close();
					}

					conn.Dispose();
				}

				obj1 = null;
				objCrypto = null;

			}

			fi = null;

		}
	}
}
