/*
 * Provides the shared component logger for project-related logging.
 */
using ZalriLio.SQLCompare.Logging.Log;

namespace ZalriLio.SQLCompare.Engine.UIProject.UIProject
{
	public static class Logging
	{
		public static ComponentLogger Project { get; } = Log.Logger.GetComponentLogger("SQL Compare Project");
	}
}
