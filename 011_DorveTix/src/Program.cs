using System.ServiceProcess;

namespace DorveTix
{
	static class Program
	{
		/// <summary>
		/// Punto de entrada principal de la aplicación.
		/// </summary>
		static void Main()
		{
			ServiceBase[] ServicesToRun;
			ServicesToRun = new ServiceBase[]
			{
				new DorveTix()
			};
			ServiceBase.Run(ServicesToRun);
		}
	}
}
