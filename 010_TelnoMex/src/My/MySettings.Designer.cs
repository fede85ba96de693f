namespace TelnoMex.My
{
	/// <summary>
	/// The job's settings, in TelnoMex.exe.config: the mail server that notices go through and
	/// the address of the web notice.
	/// </summary>
	[global::System.Runtime.CompilerServices.CompilerGeneratedAttribute()]
	[global::System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Editors.SettingsDesigner.SettingsSingleFileGenerator", "11.0.0.0")]
	internal sealed partial class MySettings : global::System.Configuration.ApplicationSettingsBase
	{
		private static MySettings defaultInstance = ((MySettings)(global::System.Configuration.ApplicationSettingsBase.Synchronized(new MySettings())));

		public static MySettings Default
		{
			get
			{
				return defaultInstance;
			}
		}

		[global::System.Configuration.ApplicationScopedSettingAttribute()]
		[global::System.Configuration.DefaultSettingValueAttribute("smtp.ionos.es")]
		public string SmtpHost
		{
			get
			{
				return ((string)(this["SmtpHost"]));
			}
		}

		[global::System.Configuration.ApplicationScopedSettingAttribute()]
		[global::System.Configuration.DefaultSettingValueAttribute("587")]
		public int SmtpPort
		{
			get
			{
				return ((int)(this["SmtpPort"]));
			}
		}

		[global::System.Configuration.ApplicationScopedSettingAttribute()]
		[global::System.Configuration.DefaultSettingValueAttribute("backup@mail.example")]
		public string SmtpUser
		{
			get
			{
				return ((string)(this["SmtpUser"]));
			}
		}

		[global::System.Configuration.ApplicationScopedSettingAttribute()]
		[global::System.Configuration.DefaultSettingValueAttribute("")]
		public string SmtpPassword
		{
			get
			{
				return ((string)(this["SmtpPassword"]));
			}
		}

		[global::System.Configuration.ApplicationScopedSettingAttribute()]
		[global::System.Configuration.DefaultSettingValueAttribute("http://software.example/software/SetFechaBackup.aspx")]
		public string NotifyUrl
		{
			get
			{
				return ((string)(this["NotifyUrl"]));
			}
		}
	}
}
