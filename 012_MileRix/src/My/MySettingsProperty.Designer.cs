namespace MileRix.My
{
	[global::Microsoft.VisualBasic.HideModuleNameAttribute()]
	[global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
	internal sealed class MySettingsProperty
	{
		
		[global::System.ComponentModel.Design.HelpKeywordAttribute("My.Settings")]
		internal static global::MileRix.My.MySettings Settings
		{
			get
			{
				return global::MileRix.My.MySettings.Default;
			}
		}
	}
}
