/*
 * Runs an unattended maintenance pass over each enabled database in the configuration. Every run
 * makes a full backup and prunes old .bak files. On Sundays it also runs an integrity check and,
 * only if that passes, index optimisation and a statistics update. The command log table is
 * trimmed last. Run loads the server, login, company and mail settings into static fields that
 * every step reads. Each step has its own try/catch: failures go to mail and the application log,
 * and successes go out as an HTTP GET.
 */
using System;
using System.Data;
using System.Net;
using System.Net.Mail;
using System.Runtime.CompilerServices;
using System.Text;
using Backup.Config;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using Microsoft.VisualBasic.Logging;
using System.Data.SqlClient;

namespace TelnoMex;

/// <summary>
/// Every member is static, and the fields are shared by all steps, so no step may run before Run
/// has filled them from Config.
/// </summary>
[StandardModule]
internal sealed class Main
{
	/// <summary>
	/// server, user and password are joined into every step's connection string, together with the
	/// database name from the ConfigDB.
	/// </summary>
	private static string server;
	private static string user;
	private static string password;
	private static string company;
	/// <summary>
	/// Used as both recipient and sender of every notification mail; the three-argument
	/// WriteException sends mail only when this is not empty.
	/// </summary>
	private static string strEMail;
	private static string strClientKey;
    
	[STAThread]
	public static void Run()
	{
		Config config = null;
		// Set before the config is read, so errors from loading Config are also written to the log
		// beside the executable.
		My.MyProject.Application.Log.DefaultFileLogWriter.Location = LogFileLocation.ExecutableDirectory;
		try
		{
			config = new Config();
			server = config.Server;
			user = config.Login;
			password = config.Password;
			company = config.Company;
			strEMail = config.EMail;
			// A failure inside GetClientKey is only logged, so Run goes on even when serial.ini is
			// missing.
			strClientKey = GetClientKey();
			// The type "0" notice is sent only by each successful backup.
			bool isSunday = DateTime.Now.DayOfWeek == DayOfWeek.Sunday;
			// An exception from one database's steps that is not caught inside the step ends the
			// whole loop in the catch below. BackupHistoryCheck guards the folder listing and each
			// delete, so a missing Target folder is only logged.
			foreach (object item in config.GetAllConfigDB())
			{
				// An entry that is not a ConfigDB throws InvalidCastException here, which ends the
				// loop through the outer catch.
				ConfigDB cdb = (ConfigDB)item;
				if (cdb.Enabled)
				{
					// The backup runs before pruning, and the procedure is called with a cleanup
					// time, so old files are removed only after today's backup has been attempted.
					DatabaseBackup(cdb);
					BackupHistoryCheck(cdb);
					// The && short-circuits: the integrity check runs only on Sunday, and the two
					// follow-up steps run only when the check returned 0.
					if (isSunday && DatabaseIntegrityCheck(cdb))
					{
						IndexOptimize(cdb);
						Exec_Sp_UpdateStats(cdb);
					}
					// Runs on every day, after the procedures that write log rows with LogToTable
					// set to Y.
					DepurarCommandLog(cdb);
				}
			}
		}
		catch (Exception ex)
		{
			// SetProjectError and ClearProjectError keep Visual Basic's Err object in step; apart
			// from that, the exception is logged and swallowed.
			ProjectData.SetProjectError(ex);
			WriteException("Main", ex);
			ProjectData.ClearProjectError();
		}
		config = null;
	}

	/// <summary>
	/// Doubles each closing bracket so the name can be placed inside [...] as a quoted identifier,
	/// e.g. "a]b" becomes "a]]b"; null becomes "".
	/// </summary>
	private static string EscapeName(string name)
	{
		return (name ?? "").Replace("]", "]]");
	}
    
	/// <summary>
	/// Looks up SQL_DatabaseBackup in the configured database before calling it. A return code of 0
	/// sends the web notice; any other code, or a missing procedure, sends a mail instead.
	/// </summary>
	private static void DatabaseBackup(ConfigDB cdb)
	{
		SqlConnection sqlConnection = new SqlConnection();
		SqlCommand sqlCommand = new SqlCommand();
		try
		{
			sqlConnection.ConnectionString = "server = " + server + "; Database=" + cdb.DBName + "; user=" + user + "; pwd=" + password;
			sqlConnection.Open();
            
			// Without MARS a connection allows only one open reader, so the reader is closed in
			// both branches before sqlCommand runs on the same connection.
			SqlDataReader reader = new SqlCommand("SELECT ROUTINE_NAME FROM Information_Schema.ROUTINES WHERE ROUTINE_NAME = 'SQL_DatabaseBackup'", sqlConnection).ExecuteReader();
			if (reader.Read())
			{
				reader.Close();
				sqlCommand.Connection = sqlConnection;
				// A three-part name built with EscapeName, so the procedure is resolved in the
				// configured database.
				sqlCommand.CommandText = "[" + EscapeName(cdb.DBName) + "].[dbo].[SQL_DatabaseBackup]";
				sqlCommand.Parameters.Add("@Databases", SqlDbType.VarChar);
				sqlCommand.Parameters["@Databases"].Value = cdb.DBName;
				sqlCommand.Parameters.Add("@Directory", SqlDbType.VarChar);
				sqlCommand.Parameters["@Directory"].Value = cdb.Target;
				sqlCommand.Parameters.Add("@BackupType", SqlDbType.VarChar);
				sqlCommand.Parameters["@BackupType"].Value = "FULL";
				sqlCommand.Parameters.Add("@Verify", SqlDbType.VarChar);
				sqlCommand.Parameters["@Verify"].Value = "Y";
				sqlCommand.Parameters.Add("@CleanupTime", SqlDbType.Int);
				// Days is turned into hours, e.g. Days = 7 gives 168. The checked multiply throws
				// OverflowException when the result does not fit in an int, and the catch below
				// logs it.
				sqlCommand.Parameters["@CleanupTime"].Value = checked(cdb.Days * 24);
				sqlCommand.Parameters.Add("@CheckSum", SqlDbType.VarChar);
				sqlCommand.Parameters["@CheckSum"].Value = "Y";
				sqlCommand.Parameters.Add("@LogToTable", SqlDbType.VarChar);
				sqlCommand.Parameters["@LogToTable"].Value = "Y";
				// A ReturnValue parameter receives the procedure's RETURN value once
				// ExecuteNonQuery has finished.
				sqlCommand.Parameters.Add("@ReturnCode", SqlDbType.Int);
				sqlCommand.Parameters["@ReturnCode"].Direction = ParameterDirection.ReturnValue;
				sqlCommand.CommandType = CommandType.StoredProcedure;
				// A timeout of 0 lets the backup run without a time limit.
				sqlCommand.CommandTimeout = 0;
				sqlCommand.ExecuteNonQuery();
				// The return value arrives as an object, so Visual Basic's comparison rules are
				// used: a boxed 0 compares equal to 0.
				if (Operators.ConditionalCompareObjectEqual(sqlCommand.Parameters["@ReturnCode"].Value, 0, false))
				{
					BackupWebNotify();
				}
				else
				{
					SendNotificationMail(CreateMail(strSubject: "DatabaseBackup", MessageError: "Copia de seguridad ha devuelto error: " + Conversions.ToString(RuntimeHelpers.GetObjectValue(sqlCommand.Parameters["@ReturnCode"].Value)), DataBase: cdb.DBName, BackupName: null));
				}
			}
			else
			{
				reader.Close();
				SendNotificationMail(CreateMail(strSubject: "DatabaseBackup", MessageError: "No existe procedimiento almacenado SQL_DatabaseBackup", DataBase: cdb.DBName, BackupName: null));
			}
		}
		catch (Exception ex)
		{
			ProjectData.SetProjectError(ex);
			WriteException("DatabaseBackup", ex, cdb);
			ProjectData.ClearProjectError();
		}
		finally
		{
			sqlCommand.Dispose();
			sqlConnection.Close();
			sqlConnection.Dispose();
		}
		sqlConnection = null;
		sqlCommand = null;
	}

	/// <summary>
	/// Follows the same pattern as DatabaseBackup, but success sends no notice; only a nonzero
	/// return code or a missing procedure sends mail.
	/// </summary>
	private static void IndexOptimize(ConfigDB cdb)
	{
		SqlConnection sqlConnection = new SqlConnection();
		SqlCommand sqlCommand = new SqlCommand();
		try
		{
			sqlConnection.ConnectionString = "server = " + server + "; Database=" + cdb.DBName + "; user=" + user + "; pwd=" + password;
			sqlConnection.Open();
            
			SqlDataReader reader = new SqlCommand("SELECT ROUTINE_NAME FROM Information_Schema.ROUTINES WHERE ROUTINE_NAME = 'SQL_IndexOptimize'", sqlConnection).ExecuteReader();
			if (reader.Read())
			{
				reader.Close();
				sqlCommand.Connection = sqlConnection;
				sqlCommand.CommandText = "[" + EscapeName(cdb.DBName) + "].[dbo].[SQL_IndexOptimize]";
				sqlCommand.Parameters.Add("@Databases", SqlDbType.VarChar);
				sqlCommand.Parameters["@Databases"].Value = cdb.DBName;
				sqlCommand.Parameters.Add("@LogToTable", SqlDbType.VarChar);
				sqlCommand.Parameters["@LogToTable"].Value = "Y";
				sqlCommand.Parameters.Add("@ReturnCode", SqlDbType.Int);
				sqlCommand.Parameters["@ReturnCode"].Direction = ParameterDirection.ReturnValue;
				sqlCommand.CommandType = CommandType.StoredProcedure;
				sqlCommand.CommandTimeout = 0;
				sqlCommand.ExecuteNonQuery();
				if (Operators.ConditionalCompareObjectNotEqual(sqlCommand.Parameters["@ReturnCode"].Value, 0, false))
				{
					SendNotificationMail(CreateMail(strSubject: "IndexOptimize", MessageError: "Optimización de indices ha devuelto error: " + Conversions.ToString(RuntimeHelpers.GetObjectValue(sqlCommand.Parameters["@ReturnCode"].Value)), DataBase: cdb.DBName, BackupName: null));
				}
			}
			else
			{
				reader.Close();
				SendNotificationMail(CreateMail(strSubject: "DatabaseBackup", MessageError: "No existe procedimiento almacenado SQL_IndexOptimize", DataBase: cdb.DBName, BackupName: null));
			}
		}
		catch (Exception ex)
		{
			ProjectData.SetProjectError(ex);
			WriteException("IndexOptimize", ex, cdb);
			ProjectData.ClearProjectError();
		}
		finally
		{
			sqlCommand.Dispose();
			sqlConnection.Close();
			sqlConnection.Dispose();
		}
		sqlConnection = null;
		sqlCommand = null;
	}

	/// <summary>
	/// Returns true only when the procedure exists, runs without throwing and returns 0. Run uses
	/// this result to decide whether to optimise indexes and update statistics.
	/// </summary>
	private static bool DatabaseIntegrityCheck(ConfigDB cdb)
	{
		bool result = default;
		SqlConnection sqlConnection = new SqlConnection();
		SqlCommand sqlCommand = new SqlCommand();
		try
		{
			sqlConnection.ConnectionString = "server = " + server + "; Database=" + cdb.DBName + "; user=" + user + "; pwd=" + password;
			sqlConnection.Open();
            
			SqlDataReader reader = new SqlCommand("SELECT ROUTINE_NAME FROM Information_Schema.ROUTINES WHERE ROUTINE_NAME = 'SQL_DatabaseIntegrityCheck'", sqlConnection).ExecuteReader();
			if (reader.Read())
			{
				reader.Close();
				sqlCommand.Connection = sqlConnection;
				sqlCommand.CommandText = "[" + EscapeName(cdb.DBName) + "].[dbo].[SQL_DatabaseIntegrityCheck]";
				sqlCommand.Parameters.Add("@Databases", SqlDbType.VarChar);
				sqlCommand.Parameters["@Databases"].Value = cdb.DBName;
				sqlCommand.Parameters.Add("@LogToTable", SqlDbType.VarChar);
				sqlCommand.Parameters["@LogToTable"].Value = "Y";
				sqlCommand.Parameters.Add("@ReturnCode", SqlDbType.Int);
				sqlCommand.Parameters["@ReturnCode"].Direction = ParameterDirection.ReturnValue;
				sqlCommand.CommandType = CommandType.StoredProcedure;
				sqlCommand.CommandTimeout = 0;
				sqlCommand.ExecuteNonQuery();
				if (Operators.ConditionalCompareObjectEqual(sqlCommand.Parameters["@ReturnCode"].Value, 0, false))
				{
					// The result is set before the notice is sent, and CheckDBWebNotify catches
					// its own errors, so a failed notice does not change the outcome.
					result = true;
					CheckDBWebNotify();
				}
				else
				{
					SendNotificationMail(CreateMail(strSubject: "DatabaseIntegrityCheck", MessageError: "Chequeo de integridad ha devuelto error: " + Conversions.ToString(RuntimeHelpers.GetObjectValue(sqlCommand.Parameters["@ReturnCode"].Value)), DataBase: cdb.DBName, BackupName: null));
				}
			}
			else
			{
				reader.Close();
				SendNotificationMail(CreateMail(strSubject: "DatabaseBackup", MessageError: "No existe procedimiento almacenado SQL_DatabaseIntegrityCheck", DataBase: cdb.DBName, BackupName: null));
			}
		}
		catch (Exception ex)
		{
			ProjectData.SetProjectError(ex);
			WriteException("DatabaseIntegrityCheck", ex, cdb);
			ProjectData.ClearProjectError();
		}
		finally
		{
			sqlCommand.Dispose();
			sqlConnection.Close();
			sqlConnection.Dispose();
		}
		sqlConnection = null;
		sqlCommand = null;
		return result;
	}

	/// <summary>
	/// When SQL_CommandLog exists in the configured database, deletes its rows whose EndTime is
	/// more than five days old. When the table is missing, it does nothing and sends no mail.
	/// </summary>
	private static bool DepurarCommandLog(ConfigDB cdb)
	{
		bool result = default;
		SqlConnection sqlConnection = new SqlConnection();
		SqlCommand sqlCommand = new SqlCommand();
		// A late-bound DateTime.Now.AddDays(-5), which keeps the time of day: a run at 10:00 on
		// the 20th deletes rows that ended before 10:00 on the 15th.
		object limitDate = RuntimeHelpers.GetObjectValue(NewLateBinding.LateGet(DateTime.Now, null, "AddDays", new object[1]
		{
			-5
		}, null, null, null));
		try
		{
			sqlConnection.ConnectionString = "server = " + server + "; Database=" + cdb.DBName + "; user=" + user + "; pwd=" + password;
			sqlConnection.Open();
            
			SqlDataReader reader = new SqlCommand("SELECT TABLE_NAME FROM Information_Schema.TABLES WHERE TABLE_NAME = 'SQL_CommandLog'", sqlConnection).ExecuteReader();
			if (reader.Read())
			{
				reader.Close();
				sqlCommand.Connection = sqlConnection;
				sqlCommand.CommandText = "DELETE FROM [" + EscapeName(cdb.DBName) + "].[dbo].[SQL_CommandLog] WHERE EndTime < @EndTime";
				// AddWithValue takes the parameter type from the boxed DateTime.
				sqlCommand.Parameters.AddWithValue("@EndTime", limitDate);
				sqlCommand.CommandType = CommandType.Text;
				sqlCommand.CommandTimeout = 0;
				sqlCommand.ExecuteNonQuery();
			}
			else
			{
				reader.Close();
			}
        }
		catch (Exception ex)
		{
			ProjectData.SetProjectError(ex);
			WriteException("DepurarCommandLog", ex, cdb);
			ProjectData.ClearProjectError();
		}
		finally
		{
			sqlCommand.Dispose();
			sqlConnection.Close();
			sqlConnection.Dispose();

		}
		sqlConnection = null;
		sqlCommand = null;
		return result;
	}

	/// <summary>
	/// Deletes files in Target named BackupName*.bak whose last write falls before midnight, Days
	/// days ago. For example, with Days = 7 on the 20th, the cutoff is the 13th at 00:00: a file
	/// written on the 13th at 01:00 stays, and one written on the 12th at 23:00 is deleted.
	/// </summary>
	private static void BackupHistoryCheck(ConfigDB cdb)
	{
		DateTime objDate = DateTime.Today.AddDays(checked(0 - cdb.Days));
		string[] files;
		try
		{
			// Errors here, such as a missing Target folder, are logged without a ConfigDB, so no
			// mail is sent; the method then returns.
			files = System.IO.Directory.GetFiles(cdb.Target, cdb.BackupName + "*.bak");
		}
		catch (Exception ex)
		{
			ProjectData.SetProjectError(ex);
			WriteException("BackupHistoryCheck", ex);
			ProjectData.ClearProjectError();
			return;
		}
		foreach (string file in files)
		{
			// GetLastWriteTime returns local time, matching the local midnight cutoff built from
			// Today.
			if (DateTime.Compare(System.IO.File.GetLastWriteTime(file), objDate) < 0)
			{
				try
				{
					// Each delete has its own try, so one locked file does not stop the others
					// from being removed.
					System.IO.File.Delete(file);
				}
				catch (Exception ex)
				{
					ProjectData.SetProjectError(ex);
					WriteException("BackupHistoryCheck", ex);
					ProjectData.ClearProjectError();
				}
			}
		}
	}

	/// <summary>
	/// Runs the system procedure sp_updatestats in the database named by the connection string.
	/// There is no existence check, and no return code is read.
	/// </summary>
	private static void Exec_Sp_UpdateStats(ConfigDB cdb)
	{
		SqlConnection sqlConnection = new SqlConnection();
		SqlCommand sqlCommand = new SqlCommand();
		try
		{
			sqlConnection.ConnectionString = "server = " + server + "; Database=" + cdb.DBName + "; user=" + user + "; pwd=" + password;
			sqlConnection.Open();
            
			sqlCommand.Connection = sqlConnection;
			sqlCommand.CommandText = "sp_updatestats";
			sqlCommand.CommandType = CommandType.StoredProcedure;
			sqlCommand.CommandTimeout = 0;
			sqlCommand.ExecuteNonQuery();
		}
		catch (Exception ex)
		{
			ProjectData.SetProjectError(ex);
			WriteException("Exec_Sp_UpdateStats", ex, cdb);
			ProjectData.ClearProjectError();
		}
		finally
		{
			sqlCommand.Dispose();
			sqlConnection.Close();
			sqlConnection.Dispose();
		}
		sqlConnection = null;
		sqlCommand = null;
	}

	/// <summary>
	/// The subject gets the company in parentheses. The body gives the server, database, optional
	/// backup file name, a timestamp and the message up to its first carriage return.
	/// </summary>
	private static MailMessage CreateMail(string strSubject, string MessageError, string DataBase, string BackupName)
	{
		strSubject = strSubject + " (" + company + ")";
		string body = "Servidor: " + server + "\r\n";
		body = body + "Base de Datos: " + DataBase + "\r\n";
		// CompareString treats null and "" as equal, so an empty backup name is also left out of
		// the body.
		if (Operators.CompareString(BackupName, null, false) != 0)
		{
			body = body + "Nombre Salva: " + BackupName + ".bak\r\n";
		}
		body += "\r\n";
		body = body + DateTime.Now.ToString() + "\r\n\r\n";
		// Splits on character 13 and keeps the first part: "error\r\nstack" becomes "error".
		body = body + MessageError.Split(Convert.ToChar(13))[0];
		return CreateOrdinalMail(strSubject, body);
	}

	/// <summary>
	/// Addresses the mail to strEMail plus each non-empty line of contactos.txt in the executable's
	/// folder.
	/// </summary>
	private static MailMessage CreateOrdinalMail(string strSubject, string strBody)
	{
		MailMessage mailMessage = new MailMessage();
		// This call is outside the try, so if To.Add rejects strEMail as empty or malformed, the
		// exception leaves this method.
		mailMessage.To.Add(strEMail);
		try
		{
			string directoryName = System.IO.Path.GetDirectoryName(System.Windows.Forms.Application.ExecutablePath);
			if (System.IO.File.Exists(directoryName + "\\contactos.txt"))
			{
				System.IO.StreamReader streamReader = System.IO.File.OpenText(directoryName + "\\contactos.txt");
				while (!streamReader.EndOfStream)
				{
					object line = streamReader.ReadLine();
					if (Operators.ConditionalCompareObjectNotEqual(RuntimeHelpers.GetObjectValue(line), "", false))
					{
						object[] args = new object[1]
						{
							RuntimeHelpers.GetObjectValue(line)
						};
						bool[] copyBack = new bool[1]
						{
							true
						};
						// A late-bound form of mailMessage.To.Add(line); a malformed line throws
						// into the catch, which stops reading but keeps the addresses added so
						// far.
						NewLateBinding.LateCall(RuntimeHelpers.GetObjectValue(mailMessage.To), null, "Add", args, null, null, copyBack, true);
						if (copyBack[0])
						{
							line = RuntimeHelpers.GetObjectValue(args[0]);
						}
					}
				}
				streamReader.Close();
			}
		}
		catch (Exception ex)
		{
			// Errors while reading contacts are dropped without logging, and the mail still goes
			// to strEMail.
			ProjectData.SetProjectError(ex);
			ProjectData.ClearProjectError();
		}
		mailMessage.From = new MailAddress(strEMail, "Telnomex." + company, Encoding.UTF8);
		mailMessage.Subject = strSubject;
		mailMessage.SubjectEncoding = Encoding.UTF8;
		mailMessage.Body = strBody;
		mailMessage.BodyEncoding = Encoding.UTF8;
		mailMessage.IsBodyHtml = false;
		mailMessage.Priority = MailPriority.High;
		return mailMessage;
	}

	/// <summary>
	/// SMTP host, port and credentials come from application settings, with SSL on. A send failure
	/// is logged through the overload that never mails, so a mail failure cannot start another
	/// mail.
	/// </summary>
	private static void SendNotificationMail(MailMessage mail)
	{
		SmtpClient smtpClient = new SmtpClient();
		smtpClient.Credentials = new NetworkCredential(My.MySettings.Default.SmtpUser, My.MySettings.Default.SmtpPassword);
		smtpClient.Host = My.MySettings.Default.SmtpHost;
		smtpClient.Port = My.MySettings.Default.SmtpPort;
		smtpClient.EnableSsl = true;
		try
		{
			smtpClient.Send(mail);
		}
		catch (Exception ex)
		{
			ProjectData.SetProjectError(ex);
			WriteException("SendNotificationMail", ex);
			ProjectData.ClearProjectError();
		}
		smtpClient = null;
	}

	private static void BackupWebNotify()
	{
		try
		{
			// Tipo "0" marks a successful backup; CheckDBWebNotify sends "1" for a passed
			// integrity check.
			SendHPPTGet("0");
		}
		catch (Exception ex)
		{
			ProjectData.SetProjectError(ex);
			WriteException("BackupWebNotify", ex);
			ProjectData.ClearProjectError();
		}
	}

	private static void CheckDBWebNotify()
	{
		try
		{
			SendHPPTGet("1");
		}
		catch (Exception ex)
		{
			ProjectData.SetProjectError(ex);
			WriteException("CheckDBWebNotify", ex);
			ProjectData.ClearProjectError();
		}
	}

	/// <summary>
	/// Sends a GET to NotifyUrl?Key=&lt;client key&gt;&amp;Tipo=&lt;type&gt;. Exceptions other than
	/// proxy errors reach the caller.
	/// </summary>
	private static void SendHPPTGet(string Tipo)
	{
		string clientKey = GetClientKey();
		// CompareString treats null as "", so a key that is null or empty skips the request.
		if (Operators.CompareString(clientKey, "", false) != 0)
		{
			WebRequest webRequest = WebRequest.Create(My.MySettings.Default.NotifyUrl + "?Key=" + clientKey + "&Tipo=" + Tipo);
			WebProxy webProxy = new WebProxy();
			try
			{
				// If the cast or the proxy lookup throws, the error is ignored and the request
				// keeps its own proxy setting.
				webProxy = (WebProxy)WebRequest.DefaultWebProxy;
				if (webProxy.Address != null)
				{
					webProxy.UseDefaultCredentials = true;
					webRequest.Proxy = webProxy;
				}
			}
			catch (Exception ex)
			{
				ProjectData.SetProjectError(ex);
				ProjectData.ClearProjectError();
			}
			// GetResponse sends the request. The body is unused and the response is closed at
			// once; an error status throws WebException to the caller.
			webRequest.GetResponse().Close();
		}
	}

	/// <summary>
	/// Reads the second line of serial.ini, two folders above the startup path, and returns the
	/// text after its first "=": "Key=ABC" gives "ABC". A line with no "=" gives IndexOf -1 + 1 =
	/// 0, so the whole line is returned.
	/// </summary>
	private static string GetClientKey()
	{
		string result = "";
		string folder = System.Windows.Forms.Application.StartupPath + "\\..\\..\\";
		try
		{
			System.IO.StreamReader streamReader = new System.IO.StreamReader(folder + "serial.ini");
			streamReader.ReadLine();
			result = streamReader.ReadLine();
			streamReader.Close();
			if (Operators.CompareString(result, "", false) == 0)
			{
				// Throwing here sends an empty key line through the same catch and log entry as a
				// missing file.
				throw new Exception("No se encontro la llave del cliente");
			}
			result = result.Substring(checked(result.IndexOf("=") + 1));
		}
		catch (Exception ex)
		{
			ProjectData.SetProjectError(ex);
			WriteException("GetClientKey", ex);
			ProjectData.ClearProjectError();
		}
		return result;
	}
    
	private static void WriteException(string strSourceName, string ex)
	{
		My.MyProject.Application.Log.WriteEntry(DateTime.Now.ToShortDateString() + "\r\n" + ex);
	}

	/// <summary>
	/// Writes a one-line entry with the short date, the source in brackets and the first line of
	/// the exception text; no mail is sent.
	/// </summary>
	private static void WriteException(string strSourceName, Exception ex)
	{
		object firstLine = ex.ToString().Split(Convert.ToChar(13))[0];
		My.MyProject.Application.Log.WriteEntry(Conversions.ToString(Operators.ConcatenateObject(DateTime.Now.ToShortDateString() + " [" + strSourceName + "] ", RuntimeHelpers.GetObjectValue(firstLine))));
	}

	/// <summary>
	/// Mails the first line of the exception only when strEMail is set and the database has
	/// SendMailErrorMsg on, then always writes a multi-line log entry.
	/// </summary>
	private static void WriteException(string strSourceName, Exception ex, ConfigDB cdb)
	{
		object firstLine = ex.ToString().Split(Convert.ToChar(13))[0];
		if (Operators.CompareString(strEMail, "", false) != 0 && cdb.SendMailErrorMsg)
		{
			SendNotificationMail(CreateMail(strSourceName, Conversions.ToString(RuntimeHelpers.GetObjectValue(firstLine)), cdb.DBName, cdb.BackupName));
		}
		My.MyProject.Application.Log.WriteEntry(Conversions.ToString(Operators.ConcatenateObject(Operators.ConcatenateObject(DateTime.Now.ToShortDateString() + "\r\n" + strSourceName + "\r\n", RuntimeHelpers.GetObjectValue(firstLine)), "\r\n")));
	}
}
