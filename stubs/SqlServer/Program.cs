// Stand-in for SQL Server: a TDS server on 127.0.0.1 that keeps each database as a SQLite file.
// Usage: SqlServer <port> <data folder> [logins file]. Logins are "user=password" lines.
using System;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Threading;

namespace SqlServerStandIn
{
    public static class Program
    {
        public static int Main(string[] args)
        {
            if (args.Length < 2)
            {
                Console.Error.WriteLine("usage: SqlServer <port> <data folder> [logins file]");
                return 2;
            }
            var server = new Server(args[1]);
            string logins = args.Length > 2 ? args[2] : Path.Combine(AppContext.BaseDirectory, "logins.txt");
            foreach (string line in File.ReadAllLines(logins).Select(l => l.Trim()).Where(l => l != "" && !l.StartsWith("#")))
                server.Logins[line.Substring(0, line.IndexOf('='))] = line.Substring(line.IndexOf('=') + 1);
            // Listens on the loopback address only, unlike SQL Server, which can accept
            // connections on any interface.
            var listener = new TcpListener(IPAddress.Loopback, int.Parse(args[0]));
            listener.Start();
            Console.WriteLine("SQL Server stand-in listening on 127.0.0.1," + args[0] + ", data in " + server.DataDir);
            while (true)
            {
                TcpClient client = listener.AcceptTcpClient();
                client.NoDelay = true;
                new Thread(() =>
                {
                    try { new Session(server, client).Run(); }
                    catch (Exception e) { Console.Error.WriteLine(e); }
                    finally { client.Close(); }
                }) { IsBackground = true }.Start();
            }
        }
    }
}
