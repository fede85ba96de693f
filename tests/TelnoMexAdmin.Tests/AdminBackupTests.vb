Imports System.IO
Imports System.Windows.Forms
Imports Backup.Config
Imports Xunit

' The backup administration window of 004, driven in-process under Xvfb as the administrator
' uses it, on the settings file beside the program and the SQL Server stand-in.
Public Class AdminBackupTests
    Implements IDisposable

    Public Sub New()
        ' Config.FileName is the settings file beside the program. Deleting it, which does nothing
        ' when the file is absent, and resetting the queued dialog answers make each test start
        ' from no saved settings.
        File.Delete(Config.FileName)
        Dialogs.Reset()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        File.Delete(Config.FileName)
    End Sub

    Private Shared Function Ctl(Of T As Control)(form As Form, name As String) As T
        ' Find with True also searches nested containers such as tab pages; indexing (0) throws
        ' when no control has the name, so a renamed control fails the test here.
        Return DirectCast(form.Controls.Find(name, True)(0), T)
    End Function

    Private Shared Sub SaveSettings(ParamArray databases As String())
        Dim cfg As New Config
        cfg.Server = StandIn.Server
        cfg.Login = StandIn.User
        cfg.Password = StandIn.Password
        cfg.Company = "Acme"
        cfg.EMail = "admin@example.com"
        ' SaveConfigGeneral stores the general values. Each SaveConfigDataBase call then adds one
        ' database whose backup name, target, days and flags derive from its name: "Ventas" gives
        ' Ventas_bak, /tmp/Ventas, 7, True, False.
        cfg.SaveConfigGeneral()
        For Each db As String In databases
            cfg.SaveConfigDataBase(db, db & "_bak", "/tmp/" & db, 7, True, False)
        Next
    End Sub

    <Fact>
    Public Sub Config_RoundTripsGeneralValuesAndDatabases()
        SaveSettings("Ventas", "Contab")
        Dim cfg As New Config
        ' The removal goes through a fresh Config read from the file, and another instance reads
        ' the file again below, so the asserts check what was persisted rather than what was held
        ' in memory.
        cfg.RemoveConfigDB("Ventas")

        cfg = New Config
        Assert.Equal(StandIn.Server & " sa Acme admin@example.com", String.Join(" ", cfg.Server, cfg.Login, cfg.Company, cfg.EMail))
        Assert.Equal({"Contab"}, cfg.GetAllConfigDB().Select(Function(d) d.DBName).ToArray())
        Dim db As ConfigDB = cfg.GetConfigDB("Contab")
        Assert.Equal("Contab_bak /tmp/Contab 7 True False", String.Join(" ", db.BackupName, db.Target, db.Days, db.Enabled, db.SendMailErrorMsg))
        Assert.Null(cfg.GetConfigDB("Ventas"))
    End Sub

    <Fact>
    Public Sub Window_LoadsSelectsSavesOnSwitchRemovesAndSavesOnClose()
        SaveSettings("Ventas", "Contab")
        Using frm As New TelnoMex.frmAdminBackup
            frm.Show()
            Application.DoEvents()
            Assert.Equal("Acme", Ctl(Of TextBox)(frm, "txtCompany").Text)
            ' The window opens on the second tab with the first saved database selected, so its
            ' fields show Ventas.
            Assert.Equal(1, Ctl(Of TabControl)(frm, "TabControl1").SelectedIndex)
            Dim list As ListView = Ctl(Of ListView)(frm, "lvwDataBase")
            Assert.Equal("Ventas_bak", Ctl(Of TextBox)(frm, "txtBackupName").Text)

            Ctl(Of TextBox)(frm, "txtTarget").Text = "/tmp/nuevo"
            ' The target edit and btnDesHabilitar change only the form; selecting the other item
            ' makes the window save them into Ventas before it loads Contab, which the read
            ' through a new Config confirms.
            Ctl(Of Button)(frm, "btnDesHabilitar").PerformClick()
            list.Items(1).Selected = True
            Application.DoEvents()
            Assert.Equal("Contab_bak", Ctl(Of TextBox)(frm, "txtBackupName").Text)
            Dim ventas As ConfigDB = New Config().GetConfigDB("Ventas")
            Assert.Equal("/tmp/nuevo False", ventas.Target & " " & ventas.Enabled)

            ' Queues a Yes reply for the dialog that btnQuitar raises, so the removal goes ahead
            ' without a real message box and drops the entry from both the file and the list.
            Dialogs.Answer(Dialogs.Result(DialogResult.Yes))
            Ctl(Of Button)(frm, "btnQuitar").PerformClick()
            Assert.Null(New Config().GetConfigDB("Contab"))
            Assert.Equal(1, list.Items.Count)

            Ctl(Of TextBox)(frm, "txtEMail").Text = "otro@example.com"
            ' Cancel still saves the general fields on close, as the read after the window is
            ' disposed shows.
            Ctl(Of Button)(frm, "btnCancel").PerformClick()
        End Using
        Assert.Equal("otro@example.com", New Config().EMail)
    End Sub

    ' A stored day count outside the window's range shows an error; the fields loaded before it
    ' are not saved into the database selected before.
    <Fact>
    Public Sub Window_ADayCountOutOfRangeSavesNothingIntoThePreviousDatabase()
        SaveSettings("Ventas")
        Call New Config().SaveConfigDataBase("Contab", "Contab_bak", "/tmp/Contab", 500, True, False)
        ' Queues one dialog answer, taken by the error that loading Contab's 500 days raises.
        Dialogs.Answer()
        Using frm As New TelnoMex.frmAdminBackup
            frm.Show()
            Application.DoEvents()
            Dim list As ListView = Ctl(Of ListView)(frm, "lvwDataBase")
            list.Items(1).Selected = True
            Application.DoEvents()
            ' Switching back is where fields half-loaded from Contab could be written into Ventas;
            ' the assert shows Ventas keeps its own name and target.
            list.Items(0).Selected = True
            Application.DoEvents()
        End Using
        Dim ventas As ConfigDB = New Config().GetConfigDB("Ventas")
        Assert.Equal("Ventas_bak /tmp/Ventas", ventas.BackupName & " " & ventas.Target)
    End Sub

    <Fact>
    Public Sub AddDialog_ListsTheServersDatabasesAndAddsTheCheckedOnesOnce()
        ' Creates a database on the server so that the add dialog lists a real entry besides
        ' master.
        Dim db As String = StandIn.NewDatabase("Admin")
        SaveSettings(db)
        Dim listed As String() = Nothing
        Using frm As New TelnoMex.frmAdminBackup
            frm.Show()
            Application.DoEvents()
            ' Two identical rounds: the second would add duplicates unless the window skipped
            ' databases it already lists, so the final list holds each once, in the order db,
            ' master.
            For i As Integer = 1 To 2
                ' The handler receives the add dialog, records what it lists, checks only db and
                ' master, and closes it with OK.
                Dialogs.Answer(Sub(dialog As Form)
                                   Dim items As ListView = Ctl(Of ListView)(dialog, "lvwDataBase")
                                   listed = items.Items.Cast(Of ListViewItem).Select(Function(it) it.Text).ToArray()
                                   For Each it As ListViewItem In items.Items
                                       it.Checked = it.Text = db OrElse it.Text = "master"
                                   Next
                                   dialog.DialogResult = DialogResult.OK
                               End Sub)
                Ctl(Of Button)(frm, "btnAddDB").PerformClick()
            Next
            Assert.Contains(db, listed)
            Assert.Equal({db, "master"}, Ctl(Of ListView)(frm, "lvwDataBase").Items.Cast(Of ListViewItem).Select(Function(it) it.Text).ToArray())
        End Using
    End Sub
End Class
