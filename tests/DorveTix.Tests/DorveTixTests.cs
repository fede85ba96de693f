using System;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Net.Sockets;
using System.Runtime.Remoting;
using System.Runtime.Remoting.Channels;
using System.Runtime.Remoting.Channels.Tcp;
using System.Threading;
using Quartz;
using Quartz.Impl.Matchers;
using RemotableObjects;
using Xunit;

// 011's service: its start stops at the licence check (stubs/TSUTLic refuses); behind it, its
// task organizer against a Tareas table on the SQL Server stand-in, reached through connect.ini
// (remembered in pathconnect.txt) as the service reaches it.
public class DorveTixTests : IDisposable
{
    private static readonly string database = Setup();
    private readonly string folder = Path.Combine(Path.GetTempPath(), "dorvetix" + Guid.NewGuid().ToString("N"));
    private static DorveTix.OrganizadorTareas Organizador => DorveTix.DorveTix.GetOrganizadorTareas();

    private static string Setup()
    {
        string name = StandIn.NewDatabase("Gestion",
            "CREATE TABLE Tareas (Codigo int NOT NULL, Comando varchar(200), Programada bit, Patron_Plan varchar(100), Cancelar_Por varchar(50), " +
            "Esperar_Por varchar(50), Ejecucion_Inmediata bit, Ultimo_Intento varchar(20), Ultima_Ejecucion varchar(20), En_Ejecucion bit)");
        var crypto = new BelbeVex.clsCrypto();
        string key = System.Configuration.ConfigurationManager.AppSettings["CryptoKey"];
        string ini = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "connect.ini");
        File.WriteAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "pathconnect.txt"), ini);
        File.WriteAllText(ini,
            "[AlrivanGEST]\r\nConnectionString=" + crypto.EncryptStr("Server=" + StandIn.Server + ";Uid=" + StandIn.User + ";Pwd=" + StandIn.Password + ";Database=" + name, key) + "\r\n");
        return name;
    }

    public DorveTixTests()
    {
        Directory.CreateDirectory(folder);
        StandIn.Exec(database, "DELETE FROM Tareas");
    }

    public void Dispose()
    {
        StandIn.Exec(database, "DELETE FROM Tareas");
        Organizador.Update();
        Directory.Delete(folder, true);
    }

    private void Tarea(int codigo, string comando, bool programada, string patron, string cancelarPor, string esperarPor, bool inmediata)
    {
        StandIn.Exec(database, string.Format("INSERT INTO Tareas (Codigo, Comando, Programada, Patron_Plan, Cancelar_Por, Esperar_Por, Ejecucion_Inmediata, En_Ejecucion) " +
            "VALUES ({0}, '{1}', {2}, '{3}', '{4}', '{5}', {6}, 0)", codigo, comando, programada ? 1 : 0, patron, cancelarPor, esperarPor, inmediata ? 1 : 0));
    }

    private static string[] Crons(int codigo) =>
        Organizador.GetScheduler().GetTriggersOfJob(new JobKey("job" + codigo, "AlrivanCRON")).Cast<ICronTrigger>().Select(t => t.CronExpressionString).OrderBy(c => c).ToArray();

    private static void WaitFor(Func<bool> condition)
    {
        for (int i = 0; i < 100 && !condition(); i++) Thread.Sleep(100);
    }

    // The service as mono-service runs it, from a folder of its own: its start stops at the
    // licence check (no remoting channel), and it stops when asked.
    [Fact]
    public void Service_WithoutALicence_StopsAtTheCheck_AndStopsWhenAsked()
    {
        foreach (string file in Directory.GetFiles(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../../011_DorveTix/src/bin/Debug")))
            File.Copy(file, Path.Combine(folder, Path.GetFileName(file)));
        string config = Path.Combine(folder, "DorveTix.exe.config");
        File.WriteAllText(config, File.ReadAllText(config).Replace("value=\"\"", "value=\"" + System.Configuration.ConfigurationManager.AppSettings["CryptoKey"] + "\""));
        File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "connect.ini"), Path.Combine(folder, "connect.ini"));
        File.WriteAllText(Path.Combine(folder, "pathconnect.txt"), Path.Combine(folder, "connect.ini"));
        string lockFile = Path.Combine(folder, "dorvetix.lock");
        var info = new ProcessStartInfo("mono-service", "--debug -l:" + lockFile + " " + Path.Combine(folder, "DorveTix.exe")) { UseShellExecute = false, RedirectStandardError = true, WorkingDirectory = folder };
        using (Process service = Process.Start(info))
        {
            Assert.Equal("TSUTLic: no licence for MODUL_WORKFLOW", service.StandardError.ReadLine());
            WaitFor(() => File.Exists(lockFile));
            Assert.Throws<SocketException>(() => new TcpClient("127.0.0.1", 8080));

            Process.Start("kill", File.ReadAllText(lockFile).Trim()).WaitForExit();
            bool stopped = service.WaitForExit(10000);
            if (!stopped) service.Kill();
            Assert.True(stopped);
        }
    }

    // Unix cron lines (several split on "|") become Quartz triggers; a changed row is
    // rescheduled and a removed one stops.
    [Fact]
    public void Update_SchedulesReschedulesAndStopsTasks()
    {
        Tarea(1, "true", true, "30 2 * * 1|*/15 8-18 * * *", "", "", false);
        Organizador.Update();
        Assert.Equal(new[] { "0 0/15 8-18 * * ?", "0 30 2 ? * 2" }, Crons(1));

        StandIn.Exec(database, "UPDATE Tareas SET Patron_Plan = '0 22 1 * 7' WHERE Codigo = 1");
        Organizador.Update();
        Assert.Equal(new[] { "0 0 22 ? * 1" }, Crons(1));

        StandIn.Exec(database, "DELETE FROM Tareas");
        Organizador.Update();
        Assert.False(Organizador.GetScheduler().CheckExists(new JobKey("job1", "AlrivanCRON")));
    }

    // A task flagged for immediate run runs its command at once, the flag is cleared, and the
    // run is recorded.
    [Fact]
    public void Update_RunsAnImmediateTaskAndRecordsTheRun()
    {
        string ran = Path.Combine(folder, "ran");
        Tarea(3, "touch " + ran, false, "", "", "", true);
        Organizador.Update();
        // En_Ejecucion is 0 before the run as well: the run has ended once its start is recorded too.
        const string recorded = "SELECT Ejecucion_Inmediata, CASE WHEN Ultimo_Intento IS NULL THEN 0 ELSE 1 END, CASE WHEN Ultima_Ejecucion IS NULL THEN 0 ELSE 1 END, En_Ejecucion FROM Tareas";
        WaitFor(() => File.Exists(ran) && StandIn.Rows(database, recorded) == "False 1 1 False|");

        Assert.True(File.Exists(ran));
        Assert.Equal("False 1 1 False|", StandIn.Rows(database, recorded));
    }

    // While task 10 runs, one that CancelarPor it is skipped and one that EsperarPor it waits.
    [Fact]
    public void CancelarPorSkips_AndEsperarPorWaits()
    {
        Tarea(10, "sleep 2", false, "", "", "", true);
        Organizador.Update();
        WaitFor(() => Organizador.IsRunning(10));
        Tarea(11, "touch " + Path.Combine(folder, "cancelled"), false, "", "10", "", true);
        Tarea(12, "touch " + Path.Combine(folder, "waited"), false, "", "", "10", true);
        Organizador.Update();
        Thread.Sleep(500);
        Assert.True(Organizador.IsRunning(10));
        Assert.False(File.Exists(Path.Combine(folder, "waited")));

        WaitFor(() => File.Exists(Path.Combine(folder, "waited")));
        Assert.True(File.Exists(Path.Combine(folder, "waited")));
        Assert.False(File.Exists(Path.Combine(folder, "cancelled")));
    }

    // A firing for a task that the organizer no longer holds runs nothing, and the service
    // goes on.
    [Fact]
    public void AFiringForATaskNoLongerHeld_RunsNothing()
    {
        var unhandled = new System.Collections.Generic.List<object>();
        UnhandledExceptionEventHandler seen = (s, e) => unhandled.Add(e.ExceptionObject);
        AppDomain.CurrentDomain.UnhandledException += seen;
        IScheduler sched = Organizador.GetScheduler();
        sched.ScheduleJob(JobBuilder.Create<DorveTix.TareaProgramada>().WithIdentity("job99", "AlrivanCRON").UsingJobData(DorveTix.TareaProgramada.CODIGO, 99).Build(),
            TriggerBuilder.Create().StartNow().Build());
        WaitFor(() => !sched.CheckExists(new JobKey("job99", "AlrivanCRON")));
        Thread.Sleep(500);
        AppDomain.CurrentDomain.UnhandledException -= seen;

        Assert.False(sched.CheckExists(new JobKey("job99", "AlrivanCRON")));
        Assert.Empty(unhandled);
    }

    // A client hands "DorveTix" to the service's remoting object (as OnStart registers it), and
    // the organizer reloads the table.
    [Fact]
    public void RemotingNotification_TriggersAnUpdate()
    {
        var channel = new TcpChannel(8080);
        ChannelServices.RegisterChannel(channel, false);
        RemotingConfiguration.RegisterWellKnownServiceType(typeof(MyRemotableObject), "DorveTix", WellKnownObjectMode.Singleton);
        Cache.Attach(Organizador);
        try
        {
            string ran = Path.Combine(folder, "notified");
            Tarea(4, "touch " + ran, false, "", "", "", true);
            ((MyRemotableObject)Activator.GetObject(typeof(MyRemotableObject), "tcp://localhost:8080/DorveTix")).Notify("DorveTix");
            WaitFor(() => File.Exists(ran));

            Assert.True(File.Exists(ran));
        }
        finally
        {
            ChannelServices.UnregisterChannel(channel);
        }
    }
}
