Imports System.Diagnostics
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Windows.Forms
Imports LORVALIA.NET
Imports Velrara.API
Imports Xunit

' Export, label printing, pro-forma preparation, Bluetooth and device upkeep, in-process as in
' CaptureTests; the device stand-in logs to VELRARA_LOG, the FTP server is Debian's pyftpdlib
' and the printer stubs/Printer (tests/run.sh preloads its library).
Public Class DeviceTests
    Inherits InProcessTests

    Private ReadOnly program As String
    Private ReadOnly log As String
    Private ReadOnly servers As New List(Of Process)
    Private ReadOnly folder As String = Directory.GetCurrentDirectory()

    Public Sub New()
        program = Path.Combine(root, "Alrivan", "LorvaLia.NET")
        log = Path.Combine(root, "device.log")
        Environment.SetEnvironmentVariable("VELRARA_LOG", log)
    End Sub

    Public Overrides Sub Dispose()
        For Each p As Process In servers
            p.Kill()
            p.WaitForExit()
        Next
        Directory.SetCurrentDirectory(folder)
        MyBase.Dispose()
    End Sub

    Private Function Start(file As String, args As String) As Process
        Dim p As Process = Process.Start(New ProcessStartInfo(file, args) With {.UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True})
        servers.Add(p)
        Return p
    End Function

    Private Shared Function Ctl(Of T As Control)(form As Form, name As String) As T
        Return DirectCast(form.Controls.Find(name, True)(0), T)
    End Function

    Private Shared Sub WaitFor(condition As Func(Of Boolean))
        For i As Integer = 1 To 100
            If condition() Then Exit For
            Pump()
        Next
    End Sub

    ''' <summary>The printer stand-in on COM2 in the device's folder, where the screens then run;
    ''' returns the file that the printed labels land in.</summary>
    Private Function StartPrinter() As String
        Dim printed As String = Path.Combine(root, "printed.txt")
        Using sh As Process = Process.Start(New ProcessStartInfo("/bin/sh", Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../../stubs/Printer/printer.sh") & " " & root & " " & printed) With {.UseShellExecute = False, .RedirectStandardOutput = True})
            servers.Add(Process.GetProcessById(CInt(sh.StandardOutput.ReadLine())))
            sh.WaitForExit()
        End Using
        Directory.SetCurrentDirectory(root)
        Return printed
    End Function

    Private Function Descargar(mode As clsLorvaLia.TipoOpcion) As frmMenu_Opciones
        Exec(capture, "INSERT INTO Cap_Traspasos (Terminal, Cod_Almacen, Cod_Articulo, Unidades) VALUES ('PDA-0042', 2, '1001', 7), ('OTRA', 1, '1002', 3)")
        Dim m As frmMenu_Opciones = Shown(New frmMenu_Opciones With {.ModoOperacion = mode})
        Keys(m, "4")
        Return m
    End Function

    ' DESCARGAR: this terminal's rows, tab-separated, into <table>_<serial>_<time>.txt, listed in
    ' Files_<table>.txt, then deleted; Tbl_Empresas.txt beside them. While the screen blinks it
    ' applies time.txt (the clock, once) and the export ends with the notice sound.
    <Fact>
    Public Sub Descargar_WritesTheTerminalsRowsAndTheirList_AndSetsTheClockOfTimeTxt()
        File.WriteAllLines(Path.Combine(program, "time.txt"), {"2027", "1", "2", "3", "4", "5"})
        Descargar(clsLorvaLia.TipoOpcion.Traspaso)
        WaitFor(Function() Not File.Exists(Path.Combine(program, "time.txt")))

        Dim export As String = Directory.GetFiles(program, "Cap_Traspasos_PDA-0042_*.txt").Single()
        Assert.StartsWith("PDA-0042" & vbTab & "2" & vbTab & "1001" & vbTab, File.ReadAllLines(export).Single())
        Assert.Equal({Path.GetFileName(export)}, File.ReadAllLines(Path.Combine(program, "Files_Cap_Traspasos.txt")))
        Assert.StartsWith("1" & vbTab, File.ReadAllText(Path.Combine(program, "Tbl_Empresas.txt")))
        Assert.Equal("OTRA", Rows(capture, "SELECT Terminal FROM Cap_Traspasos"))
        Dim lines As String() = File.ReadAllLines(log)
        Assert.Contains(lines, Function(l) l.EndsWith("Notifica.wav"))
        Assert.Contains("clock 2027-01-02 03:04:05", lines)
        Assert.False(File.Exists(Path.Combine(program, "time.txt")))
    End Sub

    ' With wifi.txt (server address, port) the files go by FTP and are deleted here.
    <Fact>
    Public Sub Descargar_WithWifiTxt_UploadsTheFilesByFtp()
        Dim listener As New TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        Dim port As Integer = CType(listener.LocalEndpoint, IPEndPoint).Port
        listener.Stop()
        Dim served As String = Path.Combine(root, "ftp")
        Directory.CreateDirectory(served)
        Start("/usr/bin/python3", "-m pyftpdlib -i 127.0.0.1 -p " & port & " -u ftpuser -P YOUR_FTP_PASSWORD -w -d " & served)
        WaitFor(Function()
                    Try
                        Using c As New TcpClient("127.0.0.1", port)
                        End Using
                        Return True
                    Catch ex As SocketException
                        Return False
                    End Try
                End Function)
        File.WriteAllLines(Path.Combine(program, "wifi.txt"), {"127.0.0.1", port.ToString()})
        ' Behind the component's licence check, which refuses the code's placeholder key.
        EnterpriseDT.Net.Ftp.ExFTPConnection.ConnectWithoutLicenceForTests = True
        Try
            Descargar(clsLorvaLia.TipoOpcion.Traspaso)
        Finally
            EnterpriseDT.Net.Ftp.ExFTPConnection.ConnectWithoutLicenceForTests = False
        End Try

        Assert.Single(Directory.GetFiles(served, "Cap_Traspasos_PDA-0042_*.txt"))
        Assert.Single(Directory.GetFiles(served, "Files_Cap_Traspasos_PDA-0042_*.txt"))
        Assert.Empty(Directory.GetFiles(program, "Cap_Traspasos_*.txt"))
        Assert.True(File.Exists(Path.Combine(program, "ftp.log")))
    End Sub

    ' Location labels (frmImprimirUbic, opened by no menu): a scanned location prints its label
    ' in CPCL on COM2; the port is released, so a second label prints too.
    <Fact>
    Public Sub ImprimirUbic_PrintsTheLabelOfEachScannedLocation()
        Exec(master, "UPDATE Empresas SET Almacen_Inventario = 1; INSERT INTO Almacenes_Ubicaciones_Valores VALUES (1, '01', '03', '2', '', '', 0)")
        Dim printed As String = StartPrinter()
        Shown(New frmImprimirUbic)
        DecodeEvent.Scan("01.02.1..")
        DecodeEvent.Scan("01.03.2..")
        WaitFor(Function() File.Exists(printed) AndAlso File.ReadAllText(printed).Split({"PRINT"}, StringSplitOptions.None).Length = 3)

        Dim labels As String() = File.ReadAllText(printed).Split({"PRINT" & vbLf}, StringSplitOptions.RemoveEmptyEntries)
        Assert.Equal(2, labels.Length)
        Assert.StartsWith("! 0 200 200 1231 1" & vbLf, labels(0))
        Assert.Contains("B 128 2 30 151 187 126 01.02.1.." & vbLf, labels(0))
        Assert.Contains("T 4 0 302 65 01.03.2.." & vbLf, labels(1))
        Assert.Empty(Dialogs.Seen)
    End Sub

    ' The label of a location's articles (clsImpresoraZebra, called by no screen): a location
    ' with none prints nothing, one with articles one label of their references.
    <Fact>
    Public Sub ArticulosUbicacion_PrintsALabelOnlyForReferences()
        Dim printed As String = StartPrinter()
        Dim zebra As New clsImpresoraZebra
        modMain.OpenDatabase()
        zebra.UbicacionDestino(1, "09", "09", "9", "", "")
        zebra.Imp_ArticulosUbicacion()
        zebra.UbicacionDestino(1, "01", "02", "1", "", "")
        zebra.Imp_ArticulosUbicacion()
        WaitFor(Function() File.Exists(printed) AndAlso File.ReadAllText(printed).Contains("LN-1000" & vbLf & "FORM" & vbLf & "PRINT"))

        Assert.StartsWith("! 0 200 200 1231 1" & vbLf, File.ReadAllText(printed))
        Assert.Equal(2, File.ReadAllText(printed).Split({"PRINT"}, StringSplitOptions.None).Length)
    End Sub

    ' A pro-forma read by its code is prepared line by line in location order: the location and
    ' the article's barcode must match the line's, then the units served are kept and the line
    ' is marked prepared in the master data; F7 prints the label of the line's location, and
    ' the last line saved closes the screen.
    <Fact>
    Public Sub Prefactura_PreparedLineByLine_RefusingAWrongLocationOrBarcode()
        Exec(master, "INSERT INTO Prefacturas_Clientes VALUES (901, 1, 1001, 0, 0, 5, '01', '02', '1', '', '', 7, 0), (901, 2, 1002, 0, 0, 3, '01', '03', '2', '', '', 7, 0)")
        Dim printed As String = StartPrinter()
        Dim errors As New List(Of String)
        ' An exception that a screen's handler leaves unhandled counts as an error too.
        Dim thrown As Threading.ThreadExceptionEventHandler = Sub(s, e) errors.Add(e.Exception.Message)
        AddHandler Application.ThreadException, thrown
        Dialogs.Answer(Sub(lines)
                           Dim c As frmCargarPrefactura = DirectCast(lines, frmCargarPrefactura)
                           Keys(c, "{F7}")
                           DecodeEvent.Scan("01.03.2")
                           errors.Add(c.lblError.Text)
                           DecodeEvent.Scan("01.02.1")
                           DecodeEvent.Scan("8410000000028")
                           errors.Add(c.lblError.Text)
                           DecodeEvent.Scan("8410000000011")
                           Keys(c, "5", "{Return}")
                           DecodeEvent.Scan("01.03.2")
                           DecodeEvent.Scan("8410000000028")
                           Keys(c, "2", "{Return}")
                           ' Saving the last line closes the screen; one left open fails the test.
                           If c.Visible Then c.Close()
                       End Sub, Dialogs.Result(DialogResult.Yes))
        Dim f As frmLeerPrefactura = Shown(New frmLeerPrefactura)
        Keys(f, "901", "{Return}", "{F1}")
        RemoveHandler Application.ThreadException, thrown
        WaitFor(Function() File.Exists(printed) AndAlso File.ReadAllText(printed).Contains("PRINT"))

        Assert.Contains("B 128 2 30 151 187 126 01.02.1.." & vbLf, File.ReadAllText(printed))
        Assert.Equal({"UBICACIÓN NO VÁLIDA", "CÓDIGO DE BARRA INCORRECTO"}, errors)
        Assert.Equal({"frmCargarPrefactura", "La cantidad unidades es inferior a la cantidad pedida." & vbCrLf & "¿DESEA GUARDAR?", "No quedan líneas por procesar."}, Dialogs.Seen)
        Assert.Equal("PDA-0042 901 1 1001 5 01 02 1|PDA-0042 901 2 1002 2 01 03 2", Rows(capture, "SELECT Terminal, Codigo, Num_Linea, Cod_Articulo, Pedido, Ubic1, Ubic2, Ubic3 FROM Cap_Prefacturas_Clientes ORDER BY Orden"))
        Assert.Equal("1 True|2 True", Rows(master, "SELECT Num_Linea, Preparado FROM Prefacturas_Clientes WHERE Codigo = 901"))
    End Sub

    ' A barcode check that the master data cannot answer shows the database's error, and the
    ' screen goes on.
    <Fact>
    Public Sub Prefactura_ABarcodeCheckThatFailsShowsTheErrorAndGoesOn()
        Exec(master, "INSERT INTO Prefacturas_Clientes VALUES (901, 1, 1001, 0, 0, 5, '01', '02', '1', '', '', 7, 0)")
        Dim errors As New List(Of String)
        Dim thrown As Threading.ThreadExceptionEventHandler = Sub(s, e) errors.Add(e.Exception.Message)
        AddHandler Application.ThreadException, thrown
        Dialogs.Answer(Sub(lines)
                           DecodeEvent.Scan("01.02.1")
                           Exec(master, "DROP TABLE Articulos_CBarras")
                           Keys(lines, "8410000000028", "{Return}")
                           lines.Close()
                       End Sub)
        Keys(Shown(New frmLeerPrefactura), "901", "{Return}", "{F1}")
        RemoveHandler Application.ThreadException, thrown

        Assert.Empty(errors)
        Assert.Contains("no such table", Dialogs.Seen(1))
    End Sub

    ' frmBluetooth (opened by no menu): discover the serial devices, pair the printer to COM2,
    ' release it.
    <Fact>
    Public Sub Bluetooth_DiscoverPairAndUnpairThePrinter()
        Environment.SetEnvironmentVariable("VELRARA_BT_DEVICES", "QL420@00A0961234AB")
        Dim f As frmBluetooth = Shown(New frmBluetooth)
        Dim found As ListView = Ctl(Of ListView)(f, "BtDiscoverList"), pairs As ListView = Ctl(Of ListView)(f, "BtPairList")
        ' A tap toggles its CheckState (setting Checked would not raise CheckStateChanged in Mono).
        Ctl(Of CheckBox)(f, "EnableBT").CheckState = CheckState.Checked
        Ctl(Of Button)(f, "btnBTDiscover").PerformClick()
        Assert.Equal("QL420 00A0961234AB", String.Join(" ", found.Items(0).SubItems.Cast(Of ListViewItem.ListViewSubItem)().Select(Function(s) s.Text.TrimEnd(ChrW(0)))))
        found.Items(0).Selected = True
        Ctl(Of Button)(f, "btnPair").PerformClick()
        Pump()
        Assert.Equal("00A0961234AB", pairs.Items(0).SubItems(1).Text.TrimEnd(ChrW(0)))
        pairs.Items(0).Selected = True
        Ctl(Of Button)(f, "UnPair").PerformClick()

        Assert.Equal({"Impresora conectada al puerto COM2:."}, Dialogs.Seen)
        Assert.Equal(0, pairs.Items.Count)
    End Sub

    ' restart.del (left by an update) restarts the device from the main menu's check.
    <Fact>
    Public Sub RestartDel_RestartsTheDevice()
        File.WriteAllText(Path.Combine(program, "restart.del"), "")
        Shown(New frmMenu)
        WaitFor(Function() File.Exists(log) AndAlso File.ReadAllText(log).Contains("reset"))

        Assert.Contains(File.ReadAllLines(log), Function(l) l.StartsWith("reset "))
    End Sub
End Class
