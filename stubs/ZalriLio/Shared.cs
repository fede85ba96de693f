// Stand-in for the schema-compare engine's shared library: status callbacks, and the execution
// block (the change script as a list of batches) with its saver and executor.
using System;
using System.Collections.Generic;
using System.Data.SqlClient;
using System.IO;
using System.Text;

namespace ZalriLio.Shared.Utils
{
    /// <summary>A progress report: a message (may be null) and a percentage (-1: none).</summary>
    public class StatusEventArgs : EventArgs
    {
        public StatusEventArgs(string message, int percentage)
        {
            Message = message;
            Percentage = percentage;
        }

        public string Message { get; }
        public int Percentage { get; }
    }

    public delegate void StatusEventHandler(object sender, StatusEventArgs e);
}

namespace ZalriLio.Shared.Utils.IO
{
    public enum EncodingType
    {
        Ascii,
        Unicode,
        Utf8
    }
}

namespace ZalriLio.Shared.SQL.ExecutionBlock
{
    using ZalriLio.Shared.Utils;
    using ZalriLio.Shared.Utils.IO;

    /// <summary>A change script: SQL batches run in order.</summary>
    public class ExecutionBlock : IDisposable
    {
        public List<string> Batches { get; } = new List<string>();

        /// <summary>The script as saved: each batch followed by a GO line.</summary>
        public override string ToString()
        {
            var text = new StringBuilder();
            foreach (string batch in Batches) text.Append(batch).Append("\r\nGO\r\n");
            return text.ToString();
        }

        public void Dispose()
        {
            Batches.Clear();
        }
    }

    /// <summary>Writes an execution block to a file.</summary>
    public class BlockSaver
    {
        public string FileName { get; set; }
        public EncodingType EncodingType { get; set; } = EncodingType.Utf8;
        public ExecutionBlock ExecutionBlock { get; set; }
        public bool AppendToFile { get; set; }

        public void SaveToFile()
        {
            Encoding encoding = EncodingType == EncodingType.Utf8 ? Encoding.UTF8 : EncodingType == EncodingType.Unicode ? Encoding.Unicode : Encoding.ASCII;
            if (AppendToFile) File.AppendAllText(FileName, ExecutionBlock.ToString(), encoding);
            else File.WriteAllText(FileName, ExecutionBlock.ToString(), encoding);
        }
    }

    /// <summary>Runs an execution block on a database, batch by batch; the first error stops it.</summary>
    public class BlockExecutor
    {
        public StatusEventHandler Status;

        public void ExecuteBlock(ExecutionBlock block, string server, string database, bool integratedSecurity, string userName, string password)
        {
            var builder = new SqlConnectionStringBuilder { DataSource = server, InitialCatalog = database, IntegratedSecurity = integratedSecurity };
            if (!integratedSecurity)
            {
                builder.UserID = userName;
                builder.Password = password;
            }
            using (var connection = new SqlConnection(builder.ConnectionString))
            {
                connection.Open();
                for (int i = 0; i < block.Batches.Count; i++)
                {
                    new SqlCommand(block.Batches[i], connection) { CommandTimeout = 0 }.ExecuteNonQuery();
                    Status?.Invoke(this, new StatusEventArgs(null, (i + 1) * 100 / block.Batches.Count));
                }
            }
        }
    }
}
