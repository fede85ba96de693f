Imports System.Diagnostics
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports NordaRio.NET
Imports NordaRio.NET.WSInventario
Imports Xunit

' 016's stock web-service client against stubs/WSInventario (its stock file written here), and
' its string cipher.
Public Class NordaRioNETTests
    Implements IDisposable

    Private ReadOnly data As String = Path.GetTempFileName()
    Private ReadOnly port As Integer
    Private ReadOnly server As Process

    Public Sub New()
        File.WriteAllText(data, "1,1,1001,120" & vbLf & "1,2,1001,15" & vbLf & "1,1,1002,36.5" & vbLf)
        Dim listener As New TcpListener(IPAddress.Loopback, 0)
        listener.Start()
        port = CType(listener.LocalEndpoint, IPEndPoint).Port
        listener.Stop()
        server = Process.Start(New ProcessStartInfo("/usr/bin/python3", Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../../stubs/WSInventario/wsinventario.py") & " " & port & " " & data) With {.UseShellExecute = False, .RedirectStandardOutput = True})
        server.StandardOutput.ReadLine()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If Not server.HasExited Then server.Kill()
        server.WaitForExit()
        File.Delete(data)
    End Sub

    Private Function Service() As Inventario
        Return New Inventario With {.Url = "http://127.0.0.1:" & port & "/WSInventario/Inventario.asmx"}
    End Function

    <Fact>
    Public Sub GetStock_AnswersTheStockOfEachArticleAndWarehouse_SyncAndAsync()
        Dim ws As Inventario = Service()

        Assert.Equal(120.0, ws.getStock(1, 1, 1001))
        Assert.Equal(15.0, ws.getStock(1, 2, 1001))
        Assert.Equal(0.0, ws.getStock(1, 1, 1003))
        Assert.Equal(36.5, ws.EndgetStock(ws.BegingetStock(1, 1, 1002, Nothing, Nothing)))
    End Sub

    <Fact>
    Public Sub GetStock_WithTheServerDown_RaisesTheClientsError()
        server.Kill()
        server.WaitForExit()

        Assert.Throws(Of WebException)(Sub() Service().getStock(1, 1, 1001))
    End Sub

    ' The cipher keeps its format: a text encrypted by this code (key "clave") still decrypts,
    ' and texts with accents go round as on the device (Windows-1252 characters).
    <Fact>
    Public Sub Crypto_RoundTripsAndKeepsItsFormat()
        Dim crypto As New clsCrypto
        Dim encrypted As String = New String({183, 223, 195, 227, 200, 180, 208, 163, 8211, 8250, 8221, 171}.Select(Function(c) ChrW(c)).ToArray())

        Assert.Equal(encrypted, crypto.EncryptStr("StandIn.2026", "clave"))
        Assert.Equal("StandIn.2026", crypto.UnEncryptStr(encrypted, "clave"))
        Assert.Equal("Año señal, café", crypto.UnEncryptStr(crypto.EncryptStr("Año señal, café", "clave"), "clave"))
        Assert.Equal("ÿ", crypto.UnEncryptStr(crypto.EncryptStr("ÿ", "clave"), "clave"))
    End Sub
End Class
