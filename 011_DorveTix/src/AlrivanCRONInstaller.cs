/*
 * Registers the DorveTix Windows service at install time. The constructor adds a process installer
 * that runs it under the LocalSystem account, and a service installer that sets its name and makes
 * it start automatically.
 */
using System.ComponentModel;
using System.Configuration.Install;
using System.ServiceProcess;

using System.Xml.Serialization;


namespace DorveTix
{
	[RunInstaller(true)]
	public class AlrivanCRONInstaller : Installer
	{
		private System.ComponentModel.IContainer components = null;

		public AlrivanCRONInstaller()
		{
			InitializeComponent();

			// Both installers are added to Installers, so installing the assembly runs them
			// together.
			ServiceProcessInstaller AlrivanCRONProcess = new ServiceProcessInstaller();
			AlrivanCRONProcess.Account = ServiceAccount.LocalSystem;

			ServiceInstaller DorveTix = new ServiceInstaller();
			DorveTix.ServiceName = "DorveTix";
			DorveTix.DisplayName = "DorveTix";
			DorveTix.StartType = ServiceStartMode.Automatic;

			Installers.Add(AlrivanCRONProcess);
			Installers.Add(DorveTix);
		}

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
			this.components = new System.ComponentModel.Container();
		}
	}
}
