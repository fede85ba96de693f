/*
 * Runs a Windows service that checks the database for a workflow licence and then starts a
 * background thread that refreshes a shared task organizer every fifteen minutes. It also
 * publishes a singleton remoting object on TCP port 8080. Before that, it turns on the database
 * server's xp_cmdshell option. Database settings come from an encrypted string that is read and
 * decrypted once, then cached statically. OnStop always shuts the organizer down, but tears down
 * the channel and thread only if OnStart got past the licence check.
 */
using System;
using System.Linq;
using System.ServiceProcess;
using System.Threading;
using System.Runtime.Remoting.Channels.Tcp;
using System.Runtime.Remoting.Channels;
using System.Runtime.Remoting;
using System.Net.Security;
using System.Security.Cryptography.X509Certificates;
using Quartz;
using Quartz.Impl;
using RemotableObjects;

using System.Data.SqlClient;

namespace DorveTix
{
	public class DorveTix : ServiceBase
	{
		private System.ComponentModel.IContainer components = null;
		protected System.Threading.Thread thread;
		protected ManualResetEvent shutdownEvent;

		protected TimeSpan delay;

		/// <summary>
		/// Null until the first GetConnectionString call builds it; later calls return this cached
		/// value.
		/// </summary>
		private static string ConnectionString = null;

		/// <summary>
		/// Static and created when the class loads, so the update loop, Cache.Attach and
		/// GetOrganizadorTareas all share one organizer.
		/// </summary>
		private static OrganizadorTareas OrganizadorTareas = new OrganizadorTareas();
		
		protected TcpChannel channel;

		protected override void Dispose(bool disposing)
		{
			if (disposing && (components != null))
			{
				components.Dispose();
			}
			base.Dispose(disposing);
		}

		private void InitializeComponent()
		{
			components = new System.ComponentModel.Container();
			this.ServiceName = "DorveTix";
		}

		public DorveTix()
		{
			InitializeComponent();

			delay = new TimeSpan(0, 0, 15, 0, 0); //the 'delay' variable determines the minutes between updates of the task organizer
		}

		protected override void OnStart(string[] args)
		{
			//Datos de la licencia de la aplicación

			if (!this.CheckLicencia())
			{
				// Returning here leaves channel, thread and shutdownEvent null, and OnStop checks
				// channel to know this happened.
				return;
			}
			//Habilitamos la ejecución del comando xp_cmdshell para poder ejecutar comandos del sistema
			EnableXp_cmdshell();
			// Created unsignalled; OnStop sets it to end the wait in ServiceMain.
			shutdownEvent = new ManualResetEvent(false);
			thread = new Thread(ServiceMain);
			thread.Start();

			channel = new TcpChannel(8080);
			ChannelServices.RegisterChannel(channel, false);
			// One instance serves every call to the URI "DorveTix" on port 8080.
			RemotingConfiguration.RegisterWellKnownServiceType(typeof(MyRemotableObject), "DorveTix", WellKnownObjectMode.Singleton);
			Cache.Attach(OrganizadorTareas);

			base.OnStart(args);
		}

		protected override void OnStop()
		{
			// This runs before the null check, so the organizer is shut down even after a failed
			// licence check.
			OrganizadorTareas.Shutdown();
			// Nothing else was started when OnStart stopped at the licence check.
			if (channel == null)
				return;
			ChannelServices.UnregisterChannel(channel);
			shutdownEvent.Set();
			// Waits at most five seconds; if an Update is still running, the stop goes on without
			// it.
			thread.Join(5000);
			base.OnStop();
		}

		protected void ServiceMain()
		{
			
			bool shuttingDown = false;
			do
			{
				// The first update runs at once; WaitOne then returns false on timeout, which
				// repeats the loop after 15 minutes, or true once the event is set, which ends it.
				OrganizadorTareas.Update();

				// wait until the delay TimeSpan has been reached or the ManualResetEvent has been triggered
				shuttingDown = shutdownEvent.WaitOne(delay, true);
			}
			while (!shuttingDown);

			
		}

		public static string GetConnectionString()
		{
			if (DorveTix.ConnectionString == null)
			{
				TSUTConnect.clsConnect oClsConnect = new TSUTConnect.clsConnect();
				BelbeVex.clsCrypto oClsCrypto = new BelbeVex.clsCrypto();

				oClsConnect.Aplicacion = "AlrivanGEST";
				oClsConnect.Cargar();

				//Obtenemos los datos de conexión
				string sCadAux = oClsCrypto.UnEncryptStr(oClsConnect.ConnectionString);
				
				String Server = null;
				String User = null;
				String Password = null;
				String Database = null;
				// Only Server, Uid, Pwd and Database are kept, matched case-insensitively. A
				// missing key concatenates as empty, so "uid=app;server=db1" gives
				// "Server=db1;User ID=app;Password=;Database=;".
				foreach (String sAux in sCadAux.Split(';'))
				{
					// The value is the text after the first '='; a trailing ';' gives an empty
					// segment that matches no key.
					String[] sAux2 = sAux.Split('=');

					if (sAux2[0].Equals("Server", StringComparison.OrdinalIgnoreCase))
					{
						Server = sAux2[1];
					}
					else if (sAux2[0].Equals("Uid", StringComparison.OrdinalIgnoreCase))
					{
						User = sAux2[1];
					}
					else if (sAux2[0].Equals("Pwd", StringComparison.OrdinalIgnoreCase))
					{
						Password = sAux2[1];
					}
					else if (sAux2[0].Equals("Database", StringComparison.OrdinalIgnoreCase))
					{
						Database = sAux2[1];
					}
				}

				DorveTix.ConnectionString = "Server=" + Server + ";User ID=" + User + ";Password=" + Password + ";Database=" + Database + ";";			
				
				//Liberamos objetos SQL
				oClsCrypto = null;
				oClsConnect = null;
			}

			return DorveTix.ConnectionString;
		}

		public static OrganizadorTareas GetOrganizadorTareas()
		{
			return DorveTix.OrganizadorTareas;
		}



		//Chequear validez de Licencia -> Chequear número de usuarios del módulo y del número de usuarios conectados
		private bool CheckLicencia()
		{
			// Reads the same encrypted settings as GetConnectionString, but opens an ADO
			// connection with the whole decrypted string plus the extracted user and password.
			TSUTLic.clsLicencia oClsLicencia = new TSUTLic.clsLicencia();
			TSUTConnect.clsConnect oClsConnect = new TSUTConnect.clsConnect();
			BelbeVex.clsCrypto oClsCrypto = new BelbeVex.clsCrypto();
			ADODB.Connection gAdoCon = new ADODB.Connection();
			oClsConnect.Aplicacion = "AlrivanGEST";
			oClsConnect.Cargar();
			//Obtenemos los datos de conexión
			string sCadAux = oClsCrypto.UnEncryptStr(oClsConnect.ConnectionString);
			String User = null;
			String Password = null;
			foreach (String sAux in sCadAux.Split(';'))
			{
				String[] sAux2 = sAux.Split('=');
				if (sAux2[0].Equals("Uid", StringComparison.OrdinalIgnoreCase))
				{
					User = sAux2[1];
				}
				else if (sAux2[0].Equals("Pwd", StringComparison.OrdinalIgnoreCase))
				{
					Password = sAux2[1];
				}
			}

			gAdoCon.ConnectionTimeout = oClsConnect.ConnectionTimeout;
			gAdoCon.CommandTimeout = oClsConnect.CommandTimeout;
			gAdoCon.Open(sCadAux, User, Password, -1);
			oClsLicencia.Conexion = gAdoCon;
				////Obtenemos los datos de la licencia de la aplicación
				String sLicencia = oClsLicencia.DevLicencia(TSUTLic.LicModulos.MODUL_WORKFLOW);

				//Liberamos objetos SQL
				
				oClsLicencia = null;
				gAdoCon.Close();
				gAdoCon = null;
				oClsCrypto = null;
				oClsConnect = null;

				// A null or empty licence string counts as unlicensed and stops OnStart.
				return sLicencia != null && sLicencia.Length > 0;			
		}

		private void EnableXp_cmdshell()
		{
			try
			{
				using (SqlConnection conn = new SqlConnection(DorveTix.GetConnectionString()))
				{
					conn.Open();
					// xp_cmdshell is an advanced option, so advanced options are shown first; each
					// RECONFIGURE applies the preceding change.
					string sqlCode = "EXEC sp_configure 'show advanced options', 1; RECONFIGURE; EXEC sp_configure 'xp_cmdshell', 1; RECONFIGURE;";
					using (SqlCommand command = new SqlCommand(sqlCode, conn))
					{
						command.ExecuteNonQuery();
					}
				}
			}
			catch (Exception ex)
			{
				// Errors are only written out; OnStart goes on to start the thread and channel
				// either way.
				Console.WriteLine(ex.StackTrace);
			}
		}
	}
}
