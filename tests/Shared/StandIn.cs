/*
 * Gives tests one way to reach the SQL Server named by the SQLSTANDIN environment variable.
 * ConnectionString builds the login string and NewDatabase makes an isolated database. Exec, Rows
 * and Scalar each open their own connection for one statement and close it again, so no session
 * state carries from one call to the next.
 */
using System;
using System.Data.SqlClient;

/// <summary>Reaches the SQL Server stand-in that tests/run.sh starts (address in SQLSTANDIN).</summary>
public static class StandIn
{
    /// <summary>
    /// Falls back to a fixed loopback address and port when the variable is unset.
    /// </summary>
    public static string Server => Environment.GetEnvironmentVariable("SQLSTANDIN") ?? "127.0.0.1,14330";
    public const string User = "sa";
    public const string Password = "StandIn.2026";

    /// <summary>
    /// Pooling is off, so each disposed connection really closes and the next Open logs in again.
    /// </summary>
    public static string ConnectionString(string db) =>
        "Data Source=" + Server + ";Initial Catalog=" + db + ";User Id=" + User + ";Password=" + Password + ";Pooling=false";

    /// <summary>Creates a database with a unique name and runs the given set-up batches in it.</summary>
    public static string NewDatabase(string prefix, params string[] setup)
    {
        // Eight hex digits of a new GUID keep parallel tests apart: prefix Types gives Types
        // followed by eight hex characters.
        string name = prefix + Guid.NewGuid().ToString("N").Substring(0, 8);
        Exec("master", "CREATE DATABASE [" + name + "]");
        // Batches run in the given order, each on its own connection; one that fails throws and
        // leaves the database already created.
        foreach (string sql in setup) Exec(name, sql);
        return name;
    }

    public static int Exec(string db, string sql)
    {
        using (var c = new SqlConnection(ConnectionString(db)))
        {
            c.Open();
            return new SqlCommand(sql, c).ExecuteNonQuery();
        }
    }

    /// <summary>The rows of a query as "a b|c d|".</summary>
    public static string Rows(string db, string sql)
    {
        using (var c = new SqlConnection(ConnectionString(db)))
        {
            c.Open();
            var text = new System.Text.StringBuilder();
            using (SqlDataReader r = new SqlCommand(sql, c).ExecuteReader())
                while (r.Read())
                {
                    // Columns are joined by spaces and each row ends with '|'. Invariant culture
                    // keeps '.' as the decimal point, and a NULL becomes an empty field, so rows
                    // (1, a) and NULL give "1 a||".
                    for (int i = 0; i < r.FieldCount; i++) text.Append(i == 0 ? "" : " ").Append(Convert.ToString(r[i], System.Globalization.CultureInfo.InvariantCulture));
                    text.Append('|');
                }
            return text.ToString();
        }
    }

    public static object Scalar(string db, string sql)
    {
        using (var c = new SqlConnection(ConnectionString(db)))
        {
            c.Open();
            return new SqlCommand(sql, c).ExecuteScalar();
        }
    }
}
