using SingleLog;

namespace TSUTLog
{
	public enum AlrivanLogType
	{
		TISALOG_ERROR
	}

	/// <summary>
	/// Appends "date, type, source, message" lines to File, written through SingleLog.Log.
	/// </summary>
	public class clsLog
	{
		public string File = "";

		public void Append(AlrivanLogType type, string source, string message)
		{
			Log log = new Log();
			log.Location = File;
			log.Write(type.ToString(), source, message);
		}
	}
}
