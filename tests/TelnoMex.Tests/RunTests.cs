/*
 * Runs TelnoMex.exe end to end under Mono, against the SQL Server at StandIn.Server and two Python
 * scripts that record mail and web notices. The Servers fixture starts those scripts once for the
 * test class on free loopback ports and kills them at the end. Each RunTests instance builds a
 * fresh folder, points the program's settings at the fixture's ports, and clears files left by
 * earlier tests. A test then writes Backup.Config.xml with Configure, starts the program with Run,
 * and checks the backups, database rows, log file, notices and decoded mails.
 */
using System;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Xml.Linq;
using Xunit;

namespace TelnoMex.Tests
{
    /// <summary>
    /// The mail and web-notice stand-ins (stubs/Mail, stubs/Notify), started once for the tests.
    /// </summary>
    public class Servers : IDisposable
    {
        /// <summary>
        /// The scripts are found four folders above the test output folder.
        /// </summary>
        private static readonly string Stubs = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../../stubs"));
        public readonly string Folder = Path.Combine(Path.GetTempPath(), "telnomex" + Guid.NewGuid().ToString("N"));
        public readonly int MailPort = FreePort(), NotifyPort = FreePort();
        private readonly Process mail, notify;

        public Servers()
        {
            Directory.CreateDirectory(Folder);
            // The mail script is given its port, the folder to write mails into, and an account
            // with its password.
            mail = Start("Mail/smtpd.py", MailPort + " " + Folder + "/mail backup@mail.example secreto");
            notify = Start("Notify/notify.py", NotifyPort + " " + Folder + "/notify.txt");
        }

        private static Process Start(string script, string args)
        {
            var p = Process.Start(new ProcessStartInfo("/usr/bin/python3", Path.Combine(Stubs, script) + " " + args) { UseShellExecute = false, RedirectStandardOutput = true });
            // Each script prints ready once it is listening; reading that line blocks until then,
            // so no test connects too early.
            Assert.Equal("ready", p.StandardOutput.ReadLine());
            return p;
        }

        private static int FreePort()
        {
            // Port 0 lets the system pick a free port; the listener is then stopped so the script
            // can bind that port.
            var l = new TcpListener(IPAddress.Loopback, 0);
            l.Start();
            int port = ((IPEndPoint)l.LocalEndpoint).Port;
            l.Stop();
            return port;
        }

        public void Dispose()
        {
            mail.Kill();
            notify.Kill();
        }
    }

    /// <summary>
    /// Runs TelnoMex.exe from its own start, as the nightly task does, in a folder laid out as
    /// installed (serial.ini two folders above the program), against the SQL Server, mail and
    /// notice stand-ins.
    /// </summary>
    public class RunTests : IClassFixture<Servers>, IDisposable
    {
        private readonly Servers servers;
        private readonly string root = Path.Combine(Path.GetTempPath(), "telnomexrun" + Guid.NewGuid().ToString("N"));
        private readonly string bin, target;

        public RunTests(Servers servers)
        {
            this.servers = servers;
            bin = Path.Combine(root, "a", "b", "bin");
            target = Path.Combine(root, "salvas");
            Directory.CreateDirectory(bin);
            Directory.CreateDirectory(target);
            foreach (string f in new[] { "TelnoMex.exe", "TelnoMex.exe.config", "Backup.Config.dll" })
                File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, f), Path.Combine(bin, f));
            File.WriteAllText(Path.Combine(root, "a", "serial.ini"), "[Cliente]\r\nKey=AB12\r\n");
            // The list adds one recipient to the configured EMail; its trailing empty line is not
            // mailed to, as the envelope checked in the mail test shows.
            File.WriteAllText(Path.Combine(bin, "contactos.txt"), "otro@example.com\r\n\r\n");
            string config = Path.Combine(bin, "TelnoMex.exe.config");
            XDocument doc = XDocument.Load(config);
            foreach (XElement s in doc.Descendants("setting"))
            {
                // Only the mail and notice settings are pointed at the fixture; every other
                // setting keeps the value from the copied config.
                string value = (string)s.Attribute("name") switch
                {
                    "SmtpHost" => "localhost",
                    "SmtpPort" => servers.MailPort.ToString(),
                    "SmtpPassword" => "secreto",
                    "NotifyUrl" => "http://127.0.0.1:" + servers.NotifyPort + "/SetFechaBackup.aspx",
                    _ => s.Element("value").Value
                };
                s.Element("value").Value = value;
            }
            doc.Save(config);
            // The fixture and its folder are shared by every test in the class, so mails and
            // notices from an earlier test are removed before this one runs.
            foreach (string f in Directory.GetFiles(servers.Folder, "*.*", SearchOption.AllDirectories).Where(f => f.EndsWith(".eml") || f.EndsWith(".txt")))
                File.Delete(f);
        }

        public void Dispose()
        {
            Directory.Delete(root, true);
        }

        private const string BackupProcedure =
            "CREATE PROCEDURE SQL_DatabaseBackup @Databases varchar(100), @Directory varchar(200), @BackupType varchar(10), @Verify varchar(1), " +
            "@CleanupTime int, @CheckSum varchar(1), @LogToTable varchar(1) AS BEGIN " +
            "BACKUP DATABASE @Databases TO DISK = @Directory + '/' + @Databases + '.bak' WITH CHECKSUM; " +
            "INSERT INTO SQL_CommandLog VALUES ('BACKUP', GETDATE()); RETURN 0; END";

        private void Configure(params string[] databases)
        {
            // Writes one DataBase element per name. Each backs up to target with Days set to 3,
            // and errors are mailed to the Company's EMail.
            var xml = new XElement("Backup", new XAttribute("Server", StandIn.Server), new XAttribute("Login", StandIn.User),
                new XAttribute("Password", StandIn.Password), new XAttribute("Company", "Acme"), new XAttribute("EMail", "admin@example.com"),
                databases.Select(db => new XElement("DataBase", new XAttribute("DBName", db), new XAttribute("BackupName", db),
                    new XAttribute("Target", target), new XAttribute("Days", 3), new XAttribute("Enabled", true), new XAttribute("SendMailErrorMsg", true))));
            xml.Save(Path.Combine(bin, "Backup.Config.xml"));
        }

        private void Run(string fakeDate = null)
        {
            string exe = Path.Combine(bin, "TelnoMex.exe");
            // Given a date, faketime runs Mono with the clock set to that moment; the argument is
            // quoted because it contains a space.
            var start = fakeDate == null ? new ProcessStartInfo("mono", exe) : new ProcessStartInfo("faketime", "-f \"@" + fakeDate + "\" mono " + exe);
            start.UseShellExecute = false;
            start.WorkingDirectory = bin;
            // The run must end within two minutes; its exit code is not checked.
            using (Process p = Process.Start(start))
                Assert.True(p.WaitForExit(120000));
        }

        private string[] Notices() => File.ReadAllLines(Path.Combine(servers.Folder, "notify.txt"));

        private string[] Mails() => Directory.GetFiles(Path.Combine(servers.Folder, "mail"), "*.eml").OrderBy(f => f).Select(File.ReadAllText).ToArray();

        /// <summary>
        /// Skips the headers up to the first blank line, joins the base64 body lines, and decodes
        /// them as UTF-8.
        /// </summary>
        private static string Body(string mail) => Encoding.UTF8.GetString(Convert.FromBase64String(mail.Substring(mail.IndexOf("\r\n\r\n") + 4).Replace("\r\n", "")));

        [Fact]
        public void Run_BacksUpNotifiesDeletesOldBackupsAndPurgesTheCommandLog()
        {
            // Log rows six and four days old, and file dates four and two days back, fall on both
            // sides of the Days value of 3.
            string db = StandIn.NewDatabase("Backup", "CREATE TABLE SQL_CommandLog (Command nvarchar(200), EndTime datetime)",
                "INSERT INTO SQL_CommandLog VALUES ('viejo', '" + DateTime.Now.AddDays(-6).ToString("yyyy-MM-dd HH:mm:ss") + "')",
                "INSERT INTO SQL_CommandLog VALUES ('reciente', '" + DateTime.Now.AddDays(-4).ToString("yyyy-MM-dd HH:mm:ss") + "')",
                BackupProcedure);
            Configure(db);
            string old = Path.Combine(target, db + "_viejo.bak"), recent = Path.Combine(target, db + "_reciente.bak");
            File.WriteAllText(old, "");
            File.WriteAllText(recent, "");
            File.SetLastWriteTime(old, DateTime.Today.AddDays(-4));
            File.SetLastWriteTime(recent, DateTime.Today.AddDays(-2));

            Run();

            Assert.True(File.Exists(Path.Combine(target, db + ".bak")));
            // With Days at 3, the four-day-old file is deleted and the two-day-old one is kept.
            Assert.False(File.Exists(old));
            Assert.True(File.Exists(recent));
            // A normal run sends one notice, carrying the key from serial.ini and Tipo=0, and
            // sends no mail.
            Assert.Equal(new[] { "/SetFechaBackup.aspx?Key=AB12&Tipo=0" }, Notices());
            Assert.Empty(Mails());
            // The six-day-old log row is purged; the four-day-old row and the new BACKUP row
            // remain, in time order.
            Assert.Equal("reciente|BACKUP|", StandIn.Rows(db, "SELECT Command FROM SQL_CommandLog ORDER BY EndTime"));
        }

        [Fact]
        public void Run_MailsAFailingReturnCodeAndAMissingProcedure()
        {
            // One database's procedure returns 3 and the other has no procedure, so both backups
            // fail in turn.
            string failing = StandIn.NewDatabase("Fails", "CREATE PROCEDURE SQL_DatabaseBackup @Databases varchar(100), @Directory varchar(200), @BackupType varchar(10), " +
                "@Verify varchar(1), @CleanupTime int, @CheckSum varchar(1), @LogToTable varchar(1) AS RETURN 3");
            string missing = StandIn.NewDatabase("NoProc");
            Configure(failing, missing);

            Run();

            string[] mails = Mails();
            Assert.Equal(2, mails.Length);
            // Mails are read in file-name order. The first goes to the configured EMail and to the
            // address from contactos.txt.
            Assert.Contains("X-Envelope-To: admin@example.com, otro@example.com", mails[0]);
            Assert.Contains("Subject: DatabaseBackup (Acme)", mails[0]);
            // The body lists the server and the database, then a blank line, a line of text, a
            // blank line, and the return code.
            Assert.Matches("^Servidor: " + StandIn.Server + "\r\nBase de Datos: " + failing + "\r\n\r\n.+\r\n\r\nCopia de seguridad ha devuelto error: 3$", Body(mails[0]));
            // The second line of the second mail names the database that lacks the procedure.
            Assert.EndsWith("Base de Datos: " + missing, Body(mails[1]).Split('\r')[1]);
            Assert.EndsWith("No existe procedimiento almacenado SQL_DatabaseBackup", Body(mails[1]));
            // No database was backed up, and no notice file was written.
            Assert.False(File.Exists(Path.Combine(servers.Folder, "notify.txt")));
        }

        [Fact]
        public void Run_OnSunday_ChecksIntegrityThenKeepsIndexesAndNotifiesType1()
        {
            // In this database the backup procedure logs nothing, and each of the two upkeep
            // procedures records its step in Upkeep.
            string db = StandIn.NewDatabase("Sunday", "CREATE TABLE Upkeep (Step nvarchar(50))", BackupProcedure.Replace("INSERT INTO SQL_CommandLog VALUES ('BACKUP', GETDATE()); ", ""),
                "CREATE PROCEDURE SQL_DatabaseIntegrityCheck @Databases varchar(100), @LogToTable varchar(1) AS BEGIN DBCC CHECKDB; INSERT INTO Upkeep VALUES ('check'); RETURN 0; END",
                "CREATE PROCEDURE SQL_IndexOptimize @Databases varchar(100), @LogToTable varchar(1) AS BEGIN INSERT INTO Upkeep VALUES ('index'); RETURN 0; END");
            Configure(db);

            // The coming Sunday: the mail stand-in's certificate is valid from its start on.
            Run(DateTime.Today.AddDays(7 - (int)DateTime.Today.DayOfWeek).ToString("yyyy-MM-dd") + " 03:00:00");

            // check comes before index, so the integrity procedure ran first. For the faked date:
            // on a Wednesday DayOfWeek is 3, and 7 − 3 = 4 days ahead is Sunday; on a Sunday, 7 −
            // 0 lands a week ahead.
            Assert.Equal("check|index|", StandIn.Rows(db, "SELECT Step FROM Upkeep"));
            // sp_updatestats: the stand-in's ANALYZE leaves its statistics table in the database.
            Assert.Equal("sqlite_stat1|", StandIn.Rows(db, "SELECT name FROM sqlite_master WHERE name = 'sqlite_stat1'"));
            // A run without errors leaves no log file.
            Assert.False(File.Exists(Path.Combine(bin, "TelnoMex.log")));
            // The Sunday run's last notice carries Tipo=1.
            Assert.Equal("/SetFechaBackup.aspx?Key=AB12&Tipo=1", Notices().Last());
        }

        [Fact]
        public void Run_WritesAnErrorToTheLogFileBesideTheProgram()
        {
            string next = StandIn.NewDatabase("Next", "CREATE TABLE SQL_CommandLog (Command nvarchar(200), EndTime datetime)", BackupProcedure);
            // The first name is random, so no such database exists on the server.
            Configure("NoExiste" + Guid.NewGuid().ToString("N").Substring(0, 6), next);
            // The first database's Target folder is missing: its error is logged and the next one is still backed up.
            string config = Path.Combine(bin, "Backup.Config.xml");
            XDocument doc = XDocument.Load(config);
            doc.Root.Element("DataBase").SetAttributeValue("Target", Path.Combine(root, "falta"));
            doc.Save(config);

            Run();

            // The log sits beside the program in bin. It names the failing step, the server's
            // message, and a [BackupHistoryCheck] entry.
            string log = File.ReadAllText(Path.Combine(bin, "TelnoMex.log"));
            Assert.Contains("DatabaseBackup", log);
            Assert.Contains("Cannot open database", log);
            Assert.Contains("[BackupHistoryCheck]", log);
            Assert.True(File.Exists(Path.Combine(target, next + ".bak")));
            // Each failing step mails its error: the backup and the log purge.
            Assert.Equal(2, Mails().Length);
        }
    }
}
