// Stand-in for ADO's Connection (COM, Windows only): what 011 sets and calls before handing it to
// the licence service. It keeps the connection text, user and timeouts and its open state.
namespace ADODB
{
	public class Connection
	{
		public int ConnectionTimeout { get; set; } = 15;
		public int CommandTimeout { get; set; } = 30;
		public string ConnectionString { get; private set; } = "";
		public string UserID { get; private set; }
		public int State { get; private set; }

		public void Open(string connectionString, string userId, string password, int options)
		{
			ConnectionString = connectionString;
			UserID = userId;
			State = 1;
		}

		public void Close()
		{
			State = 0;
		}
	}
}
