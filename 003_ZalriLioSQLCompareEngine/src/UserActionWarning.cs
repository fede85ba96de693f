namespace ZalriLio.SQLCompare.Engine
{
	/// <summary>
	/// A structure contains information about something the user should be warned about
	/// </summary>
	public struct UserActionWarning
	{
		/// <summary>
		/// Both fields are readonly, so a warning never changes after construction; a default
		/// instance has a null message.
		/// </summary>
		readonly string m_Message;
		readonly SelectTableEvent m_UserAction;

		/// <summary>
		/// Internal, so only this assembly creates warnings, each pairing a table selection with
		/// its message.
		/// </summary>
		internal UserActionWarning(SelectTableEvent userAction, string message)
		{
			m_Message = message;
			m_UserAction = userAction;
		}

		/// <summary>
		/// The warning message
		/// </summary>
		public string Message
		{
			get { return m_Message; }
		}
		/// <summary>
		/// The action that the user should be warned about
		/// </summary>
		public SelectTableEvent UserAction
		{
			get { return m_UserAction; }
		}
	}
}
