Imports System.Diagnostics
Imports System.IO
Imports Xunit

' modMain.Main as the device runs it: the program started with Mono on a newly laid-out folder,
' its windows looked for with xdotool on a display of the class's own.
Public Class StartTests
    Implements IDisposable

    Private ReadOnly root As String = NewDevice()
    Private ReadOnly roots As New List(Of String) From {root}
    Private ReadOnly started As New List(Of Process)
    Private Shared ReadOnly display As String = OwnDisplay()

    ''' <summary>An X display of the class's own (the in-process tests' windows would answer the
    ''' program's search for a running copy), ended with the test run.</summary>
    Private Shared Function OwnDisplay() As String
        Dim n As Integer = 70
        While File.Exists("/tmp/.X" & n & "-lock")
            n += 1
        End While
        Dim xvfb As Process = Process.Start(New ProcessStartInfo("Xvfb", ":" & n & " -screen 0 1024x768x24") With {.UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True})
        AddHandler AppDomain.CurrentDomain.DomainUnload, Sub() If Not xvfb.HasExited Then xvfb.Kill()
        For i As Integer = 1 To 100
            If File.Exists("/tmp/.X11-unix/X" & n) Then Exit For
            Threading.Thread.Sleep(100)
        Next
        Return ":" & n
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each p As Process In started
            If Not p.HasExited Then p.Kill()
            p.WaitForExit()
        Next
        For Each r As String In roots
            Directory.Delete(Path.GetDirectoryName(r), True)
        Next
    End Sub

    ''' <summary>The program of <paramref name="device"/> (the test's own by default) started, with
    ''' the temporary folder of its single-instance lock the same for every device.</summary>
    Private Function Start(Optional battery As Integer = 80, Optional device As String = Nothing) As Process
        Dim info As New ProcessStartInfo("mono", Path.Combine(If(device, root), "Alrivan", "LorvaLia.NET", "LORVALIANET.exe")) With {.UseShellExecute = False, .WorkingDirectory = Path.GetTempPath()}
        info.EnvironmentVariables("VELRARA_BATTERY") = battery.ToString()
        info.EnvironmentVariables("TMPDIR") = root
        info.EnvironmentVariables("DISPLAY") = display
        Dim p As Process = Process.Start(info)
        started.Add(p)
        Return p
    End Function

    ''' <summary>The names of the process's windows once one is named <paramref name="name"/>
    ''' (empty if none appears within a minute).</summary>
    Private Shared Function WaitForWindow(p As Process, name As String) As String()
        For i As Integer = 1 To 120
            Dim info As New ProcessStartInfo("xdotool", "search --pid " & p.Id & " --name . getwindowname %@") With {.UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True}
            info.EnvironmentVariables("DISPLAY") = display
            Using search As Process = Process.Start(info)
                Dim names As String() = search.StandardOutput.ReadToEnd().Split({vbLf}, StringSplitOptions.RemoveEmptyEntries)
                search.WaitForExit()
                If names.Contains(name) Then Return names
            End Using
            If p.HasExited Then Exit For
            Threading.Thread.Sleep(500)
        Next
        Return {}
    End Function

    ''' <summary>Keys pressed, one at a time, in the process's window named <paramref name="name"/>.</summary>
    Private Shared Sub Press(p As Process, name As String, ParamArray keys As String())
        For Each k As String In keys
            Dim info As New ProcessStartInfo("xdotool", "search --sync --onlyvisible --pid " & p.Id & " --name ^" & name & "$ windowfocus --sync key " & k) With {.UseShellExecute = False}
            info.EnvironmentVariables("DISPLAY") = display
            Using x As Process = Process.Start(info)
                If Not x.WaitForExit(30000) Then x.Kill()
            End Using
            Threading.Thread.Sleep(500)
        Next
    End Sub

    <Fact>
    Public Sub NewDevice_CreatesTheCaptureDatabaseWritesTheModelAndShowsTheMenuItsParametersAllow()
        ' Cap_OpcionesOcultar hides the options whose bits it sets: 1 is ENTRADAS.
        Exec(Path.Combine(root, "Alrivan", "AlrivanMST.db3"), "UPDATE Empresas_Parametros SET ValorDefecto = '1' WHERE Prm_Nombre = 'Cap_OpcionesOcultar'")

        Dim program As Process = Start()
        ' The menu's buttons are named a moment after its window is.
        WaitForWindow(program, "1. INVENTARIO")
        Dim names As String() = WaitForWindow(program, "frmMenu")

        Assert.Contains("1. INVENTARIO", names)
        Assert.DoesNotContain(names, Function(n) n.EndsWith("ENTRADAS"))
        Assert.Equal("Cap_Devoluciones Cap_Entradas Cap_Etiquetas Cap_Facturacion Cap_Gestiones Cap_Inventarios Cap_Liquidaciones Cap_MovUbicaciones " &
                     "Cap_PedAlmacen Cap_PedProveedores Cap_PedProveedores_Chk Cap_Prefacturas Cap_Prefacturas_Clientes Cap_PrepararPedido_Online Cap_Regularizaciones Cap_Sondeos Cap_Traspasos",
                     Rows(Path.Combine(root, "Alrivan", "LorvaLia.db3"), "SELECT name FROM sqlite_master WHERE type = 'table' AND name LIKE 'Cap%' ORDER BY name").Replace("|", " "))
        Dim model As String() = File.ReadAllLines(Path.Combine(root, "Alrivan", "model.txt"))
        Assert.Equal(3, model.Length)
        Assert.Equal(root, model(2))

        ' SALIR DE LorvaLia.NET (2 in CONFIGURACION, the 7th button of the third page) ends the
        ' program, so the next start, on a device laid out anew, opens the menu.
        Press(program, "frmMenu", "7", "7", "7")
        Press(program, "frmMenu_Otros", "2")
        Assert.True(program.WaitForExit(30000))
        roots.Add(NewDevice())
        Assert.NotEmpty(WaitForWindow(Start(device:=roots(1)), "frmMenu"))
    End Sub

    <Fact>
    Public Sub SecondStart_WhileTheFirstRuns_Exits()
        Dim first As Process = Start()
        Assert.NotEmpty(WaitForWindow(first, "frmMenu"))

        Dim second As Process = Start()

        Assert.True(second.WaitForExit(30000))
        Assert.False(first.HasExited)
    End Sub

    ' A device with serial.txt has been started before, and needs its licencia.txt; a battery
    ' below 10 % quits. Either way the capture database is not made.
    <Theory>
    <InlineData(True, 80, "LorvaLia.NET")>
    <InlineData(False, 5, "¡¡¡ Atención !!!")>
    Public Sub Start_StopsAtItsMessage(serial As Boolean, battery As Integer, caption As String)
        If serial Then File.WriteAllText(Path.Combine(root, "Alrivan", "LorvaLia.NET", "serial.txt"), "PDA-0042")

        Assert.NotEmpty(WaitForWindow(Start(battery), caption))
        Assert.False(File.Exists(Path.Combine(root, "Alrivan", "LorvaLia.db3")))
    End Sub
End Class
