Imports System.Data.SQLite
Imports System.Diagnostics
Imports System.IO
Imports System.IO.Compression
Imports System.Text.RegularExpressions
Imports Xunit

' Runs 007 (PrepSDF) and 008 (PrepSDFTM) from their own start, under Xvfb, in a program folder
' laid out as installed (connect.ini, Data, eanchkprov), on an ERP database made on the SQL Server
' stand-in from examples/PrepSDF/Gestion.sql.
Public Class PrepSDFTests
    Implements IDisposable

    Private Const Key As String = "00112233445566778899AABBCCDDEEFF"
    Private ReadOnly program As String = Path.Combine(Path.GetTempPath(), "prepsdf" & Guid.NewGuid().ToString("N"))
    Private ReadOnly data As String = Path.Combine(program, "Data")

    Public Sub New()
        Directory.CreateDirectory(data)
        Directory.CreateDirectory(Path.Combine(program, "eanchkprov"))
        File.WriteAllText(Path.Combine(program, "eanchkprov", "lactenor.txt"), "8410000000011,12345678" & vbLf & "8410000000028,87654321" & vbLf)
        Dim bin As String = AppDomain.CurrentDomain.BaseDirectory
        For Each f As String In Directory.GetFiles(bin).Where(Function(n) n.EndsWith(".dll") OrElse n.EndsWith(".dll.config") OrElse n.Contains("PrepSDF"))
            File.Copy(f, Path.Combine(program, Path.GetFileName(f)))
        Next
        For Each config As String In Directory.GetFiles(program, "PrepSDF*.exe.config")
            File.WriteAllText(config, File.ReadAllText(config).Replace("key=""CryptoKey"" value=""""", "key=""CryptoKey"" value=""" & Key & """"))
        Next
        Dim script As String = File.ReadAllText(Path.Combine(bin, "../../../../examples/PrepSDF/Gestion.sql"))
        Dim database As String = StandIn.NewDatabase("Gestion", Regex.Split(script, "^\s*GO\s*$", RegexOptions.Multiline).Where(Function(b) b.Trim() <> "").ToArray())
        Dim crypto As New BelbeVex.clsCrypto
        File.WriteAllText(Path.Combine(program, "connect.ini"), "[AlrivanGEST]" & vbCrLf & "Servidor=" & StandIn.Server & vbCrLf & "BaseDatos=" & database & vbCrLf &
                          "Usuario=" & crypto.EncryptStr(StandIn.User, Key) & vbCrLf & "Password=" & crypto.EncryptStr(StandIn.Password, Key) & vbCrLf)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(program, True)
    End Sub

    Private Function Start(exe As String, args As String) As Process
        Return Process.Start(New ProcessStartInfo("mono", Path.Combine(program, exe) & " " & args) With {.UseShellExecute = False, .WorkingDirectory = program})
    End Function

    Private Sub Run(exe As String, args As String)
        Using p As Process = Start(exe, args)
            Assert.True(p.WaitForExit(120000), exe & " did not end")
        End Using
    End Sub

    Private Shared Function Rows(file As String, sql As String) As String
        Using c As New SQLiteConnection("Data Source=" & file)
            c.Open()
            Dim text As New List(Of String)
            Using r As SQLiteDataReader = New SQLiteCommand(sql, c).ExecuteReader()
                While r.Read()
                    text.Add(String.Join(" ", Enumerable.Range(0, r.FieldCount).Select(Function(i) Convert.ToString(r(i), Globalization.CultureInfo.InvariantCulture))))
                End While
            End Using
            Return String.Join("|", text)
        End Using
    End Function

    Private ReadOnly Property MachineDb As String
        Get
            Return Path.Combine(data, Environment.MachineName & "_AlrivanMST.db3")
        End Get
    End Property

    <Fact>
    Public Sub PrepSDF_BuildsTheHandheldsMasterDatabaseItsCopyAndZip()
        Run("PrepSDF.exe", "emp:1 alm:1 inv:5")

        Dim db As String = Path.Combine(data, "AlrivanMST.db3")
        Assert.Equal(25, CInt(Rows(db, "SELECT COUNT(*) FROM sqlite_master WHERE type = 'table'")))
        Assert.Equal("1 1 True INVENTARIO PASILLO 1 5 0", Rows(db, "SELECT Codigo, Almacen_PD, TER_ControlArticulosProv, NombInvAsis, Cod_InvOrden, Almacen_Inventario FROM Empresas"))
        Assert.Equal("1001 Leche entera 1L 0.89 0.79 False 400 120 True|1002 Agua mineral 1.5L 0.55 0 True 401 36 False|1003 Yogur natural 0 0 True 0 0 False",
                     Rows(db, "SELECT Codigo, Nombre, Pvp, PvpP, Bloqueo, Cod_Prov, Stock, InvAsignado FROM Articulos ORDER BY Codigo"))
        Assert.Equal("1001 18410000000018 6 False|1001 8410000000011 1 True|1002 8410000000028 1 True", Rows(db, "SELECT Cod_Articulo, Cod_Barras, Unidades, Principal FROM Articulos_CBarras"))
        Assert.Equal("400 Lactenor|401 ONeill", Rows(db, "SELECT Codigo, Nombre_Comercial FROM Proveedores"))
        Assert.Equal("1 Central P|2 Tienda Sur ", Rows(db, "SELECT Codigo, Nombre, Ubic_Ini_Ubic1 FROM Almacenes"))
        Assert.Equal("8410000000011 12345678|8410000000028 87654321", Rows(db, "SELECT Cod_Barras, EANProv FROM EANChkProv"))
        Assert.Equal("300 21 5|301 22 4", Rows(db, "SELECT Codigo, Valor, Valor2 FROM TPV_Parametros"))
        Assert.Equal("77 ALB-9001|12 2", Rows(db, "SELECT Codigo, Documento FROM Entradas") & "|" & Rows(db, "SELECT Codigo, Alm_Origen FROM Traspasos"))
        Assert.Equal("900 1 1001 12 7|900 2 1002 6 7", Rows(db, "SELECT Codigo, Num_Linea, Cod_Articulo, Unidades, Cliente FROM Prefacturas_Clientes"))
        Assert.Equal("1 1001 120|1 1002 36|2 1001 15", Rows(db, "SELECT Cod_Almacen, Cod_Articulo, Stock_Actual FROM Almacen_Articulos"))
        Assert.True(File.Exists(MachineDb))
        Using zip As ZipArchive = ZipFile.OpenRead(Path.ChangeExtension(MachineDb, "zip"))
            Assert.Equal("AlrivanMST.db3", zip.Entries.Single().FullName)
            Assert.Equal(New FileInfo(db).Length, zip.Entries.Single().Length)
        End Using
    End Sub

    ' Without the folder of provider check files, every table still loads; that one stays empty.
    <Fact>
    Public Sub PrepSDF_WithoutTheCheckFilesFolder_LoadsEveryOtherTable()
        Directory.Delete(Path.Combine(program, "eanchkprov"), True)

        Run("PrepSDF.exe", "emp:1")

        Dim db As String = Path.Combine(data, "AlrivanMST.db3")
        Assert.Equal("0", Rows(db, "SELECT COUNT(*) FROM EANChkProv"))
        Assert.Equal("900 1 1001 12 7|900 2 1002 6 7", Rows(db, "SELECT Codigo, Num_Linea, Cod_Articulo, Unidades, Cliente FROM Prefacturas_Clientes"))
    End Sub

    <Fact>
    Public Sub PrepSDF_WritesIntoTheExchangeFolderOfTheMachineIni()
        Dim exchange As String = Path.Combine(program, "intercambio")
        Directory.CreateDirectory(Path.Combine(exchange, "Data"))
        File.WriteAllText(Path.Combine(data, "AlrivanGESTTER_" & Environment.MachineName & ".ini"), "RutaIntercambioDatos=" & exchange & vbCrLf & "Otro=1" & vbCrLf)

        Run("PrepSDF.exe", "emp:1")

        Assert.True(File.Exists(Path.Combine(exchange, "Data", "AlrivanMST.db3")))
        Assert.False(File.Exists(Path.Combine(data, "AlrivanMST.db3")))
    End Sub

    <Fact>
    Public Sub PrepSDFTM_BuildsTheOlderSchemasMasterDatabase()
        Run("PrepSDFTM.exe", "1 1")

        Assert.False(File.Exists(Path.Combine(data, "AlrivanMST.db3")))
        Assert.Equal(16, CInt(Rows(MachineDb, "SELECT COUNT(*) FROM sqlite_master WHERE type = 'table'")))
        Assert.Equal("1001 0.89 0 0|1002 0.55 1 2|1003 0 0 0", Rows(MachineDb, "SELECT Codigo, Pvp, CualidadX, CualidadY FROM Articulos ORDER BY Codigo"))
        Assert.Equal("1001 18410000000018|1001 8410000000011", Rows(MachineDb, "SELECT Cod_Articulo, Cod_Barras FROM Articulos_CBarras"))
        Assert.Equal("1 Talla|1 2 M", Rows(MachineDb, "SELECT * FROM Cualidades") & "|" & Rows(MachineDb, "SELECT * FROM Cualidades_Des"))
    End Sub

    ' The message box of a wrong command line: its window, titled "¡ Atención !", is looked for
    ' with xdotool on the display the tests run on; the tool then stops without a database.
    <Theory>
    <InlineData("PrepSDF.exe", "emp:x")>
    <InlineData("PrepSDFTM.exe", "1")>
    Public Sub WrongArguments_ShowTheFormatMessageAndStop(exe As String, args As String)
        Using p As Process = Start(exe, args)
            Dim found As Boolean = False
            For i As Integer = 1 To 60
                Threading.Thread.Sleep(500)
                Using search As Process = Process.Start(New ProcessStartInfo("xdotool", "search --pid " & p.Id & " --name Atenci") With {.UseShellExecute = False, .RedirectStandardOutput = True})
                    found = search.StandardOutput.ReadToEnd().Trim() <> ""
                    search.WaitForExit()
                End Using
                If found OrElse p.HasExited Then Exit For
            Next
            If Not p.HasExited Then p.Kill()
            Assert.True(found)
        End Using
        Assert.False(File.Exists(MachineDb))
    End Sub
End Class
