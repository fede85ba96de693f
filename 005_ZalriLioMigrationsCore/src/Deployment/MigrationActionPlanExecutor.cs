/*
 * Runs the actions of a migration plan against a temporary database, one after another in list
 * order, executing each action's SQL. The first SQL error is logged and stops the run with
 * InvalidMigrationScriptException. Actions after the failing one are not run, and actions already
 * run stay applied.
 */
using ZalriLio.Shared.ComparisonInterfaces.TemporaryDatabase;

namespace ZalriLio.Migrations.Core.Deployment
{
	public class MigrationActionPlanExecutor<TDatabase>
	{
		private readonly IProgress m_Progress;

		public MigrationActionPlanExecutor(IProgress progress)
		{
			m_Progress = progress;
		}

		public void ExecuteMigrationActionPlan(ITemporaryDatabase<TDatabase> localDb, MigrationActionPlan actionPlan)
		{
			var migrations = actionPlan.GetMigrationActionList();

		    foreach (var migration in migrations)
		    {
		        string validationResult;
		        if(!ExecuteMigration(localDb, migration, m_Progress, out validationResult))
		        {
		            throw new InvalidMigrationScriptException(validationResult);
		        }
		    }
		}

        /// <summary>
        /// Reports failure through the return value and validationResult instead of throwing. Only
        /// SqlException is caught; other exceptions propagate.
        /// </summary>
        public static bool ExecuteMigration(ITemporaryDatabase<TDatabase> localDb, MigrationAction migrationAction, IProgress progress, out string validationResult)
        {
            try
            {
                localDb.DatabaseExecutor.ExecuteNonQuery(migrationAction.GetSql());
                validationResult = null;
                return true;
            }
            catch (System.Data.SqlClient.SqlException ex)
            {
                var failedScripDetails = migrationAction.GetDetailsString();
                // In the format string, {0} is the newline, {1} the SQL error number and {2} the
                // message, which differs from the order of the arguments.
                progress.LogError("SQL error (code {1}):{0}{2}", System.Environment.NewLine, ex.Number, ex.Message);
                progress.LogError("Failing script details: {0}", failedScripDetails);
                // Only the error message goes into validationResult; the error number and the
                // script details go only to the log.
                validationResult = "Error while running migration script:" + System.Environment.NewLine + " " + ex.Message;
                return false;
            }
        }
	}

    public class InvalidMigrationScriptException : System.Exception
    {
        public InvalidMigrationScriptException(string errorDuringScriptExecution)
            : base(errorDuringScriptExecution){}
    }    
}
