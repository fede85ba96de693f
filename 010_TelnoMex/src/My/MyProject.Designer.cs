namespace TelnoMex.My
{
	[global::Microsoft.VisualBasic.HideModuleNameAttribute()]
	[global::System.CodeDom.Compiler.GeneratedCodeAttribute("MyTemplate", "8.0.0.0")]
	internal static class MyProject
	{
		private static readonly MyComputer computer = new MyComputer();
		private static readonly MyApplication application = new MyApplication();

		[global::System.ComponentModel.Design.HelpKeywordAttribute("My.Computer")]
		internal static MyComputer Computer
		{
			get
			{
				return computer;
			}
		}

		[global::System.ComponentModel.Design.HelpKeywordAttribute("My.Application")]
		internal static MyApplication Application
		{
			get
			{
				return application;
			}
		}
	}
}
