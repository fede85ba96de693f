Imports System.Data.SQLite
Imports System.Diagnostics
Imports System.IO
Imports System.Text.RegularExpressions

' A handheld as the tests lay it out: a folder like the device's (<X>/Alrivan/LorvaLia.NET with
' the program, <X>/Alrivan/AlrivanMST.db3), whose master database 007_PrepSDF makes once from
' examples/PrepSDF/Gestion.sql on the SQL Server stand-in.
Public Module Handheld

    Private master As String

    ''' <summary>The AlrivanMST.db3 that PrepSDF.exe writes, made on first use.</summary>
    Public Function MasterDatabase() As String
        If master IsNot Nothing Then Return master
        Const Key As String = "00112233445566778899AABBCCDDEEFF"
        Dim bin As String = AppDomain.CurrentDomain.BaseDirectory
        Dim program As String = Path.Combine(Path.GetTempPath(), "prepsdf" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(Path.Combine(program, "Data"))
        Directory.CreateDirectory(Path.Combine(program, "eanchkprov"))
        For Each f As String In Directory.GetFiles(Path.Combine(bin, "../../../../007_PrepSDF/src/bin/Debug"))
            File.Copy(f, Path.Combine(program, Path.GetFileName(f)))
        Next
        Dim config As String = Path.Combine(program, "PrepSDF.exe.config")
        File.WriteAllText(config, File.ReadAllText(config).Replace("key=""CryptoKey"" value=""""", "key=""CryptoKey"" value=""" & Key & """"))
        Dim script As String = File.ReadAllText(Path.Combine(bin, "../../../../examples/PrepSDF/Gestion.sql"))
        Dim database As String = StandIn.NewDatabase("Gestion", Regex.Split(script, "^\s*GO\s*$", RegexOptions.Multiline).Where(Function(b) b.Trim() <> "").ToArray())
        Dim crypto As New BelbeVex.clsCrypto
        File.WriteAllText(Path.Combine(program, "connect.ini"), "[AlrivanGEST]" & vbCrLf & "Servidor=" & StandIn.Server & vbCrLf & "BaseDatos=" & database & vbCrLf &
                          "Usuario=" & crypto.EncryptStr(StandIn.User, Key) & vbCrLf & "Password=" & crypto.EncryptStr(StandIn.Password, Key) & vbCrLf)
        Using p As Process = Process.Start(New ProcessStartInfo("mono", Path.Combine(program, "PrepSDF.exe") & " emp:1 alm:1 inv:5") With {.UseShellExecute = False, .WorkingDirectory = program})
            p.WaitForExit(120000)
        End Using
        master = Path.Combine(program, "Data", "AlrivanMST.db3")
        Return master
    End Function

    ''' <summary>A new device: the program folder and a copy of the master database. Returns the
    ''' folder that holds Alrivan.</summary>
    Public Function NewDevice() As String
        Dim root As String = Path.Combine(Path.GetTempPath(), "handheld" & Guid.NewGuid().ToString("N"), "Flash")
        Dim program As String = Path.Combine(root, "Alrivan", "LorvaLia.NET")
        Directory.CreateDirectory(program)
        For Each f As String In Directory.GetFiles(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../../015_LORVALIANET/src/bin/Debug"))
            File.Copy(f, Path.Combine(program, Path.GetFileName(f)))
        Next
        File.Copy(MasterDatabase(), Path.Combine(root, "Alrivan", "AlrivanMST.db3"))
        Return root
    End Function

    Public Sub Exec(file As String, sql As String)
        Using c As New SQLiteConnection("Data Source=" & file)
            c.Open()
            Call New SQLiteCommand(sql, c).ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>The rows of a query as "a b|c d".</summary>
    Public Function Rows(file As String, sql As String) As String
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
End Module

' In this process: the device as modMain.Main leaves it before the menu, and its screens driven
' from the X keyboard (xdotool) as the user types.
Public Module Screens

    ''' <summary>A new device with AppPath, both connections and LorvaLia.db3 as Main sets
    ''' them. Returns the folder that holds Alrivan.</summary>
    Public Function OpenDevice() As String
        Dim root As String = NewDevice()
        LORVALIA.NET.modMain.AppPath = root
        LORVALIA.NET.modMain.conAlrivan = New SQLiteConnection With {.ConnectionString = "Data Source=\" & root & "\Alrivan\LorvaLia.db3"}
        Dim db As New LORVALIA.NET.clsDataBase
        db.CrearDatabase() : db.UpdateDatabase()
        LORVALIA.NET.modMain.conAlrivanM = New SQLiteConnection With {.ConnectionString = "Data Source=\" & root & "\Alrivan\AlrivanMST.db3"}
        Return root
    End Function

    Public Function Shown(Of T As Windows.Forms.Form)(form As T) As T
        form.Show()
        Pump()
        Keys(form)
        Return form
    End Function

    ''' <summary>Typed into the form: plain text as typed, "{Return}", "{Tab}", "{F1}"… as keys.</summary>
    Public Sub Keys(form As Windows.Forms.Form, ParamArray input As String())
        For Each piece As String In If(input.Length = 0, {""}, input)
            Dim action As String = If(piece = "", "", If(piece.StartsWith("{"), "key " & piece.Trim("{"c, "}"c), "type --delay 5 '" & piece & "'"))
            ' As Windows does when a window comes back from a message box or another screen
            ' (Mono leaves nothing focused): focus returns to its active control.
            If form.ActiveControl IsNot Nothing AndAlso Not form.ActiveControl.Focused Then form.ActiveControl.Focus()
            Using p As Process = Process.Start(New ProcessStartInfo("xdotool", "windowfocus --sync " & form.Handle.ToInt64() & " " & action) With {.UseShellExecute = False})
                p.WaitForExit()
            End Using
            Pump()
        Next
    End Sub

    Public Sub Pump()
        For i As Integer = 1 To 30
            Windows.Forms.Application.DoEvents()
            Threading.Thread.Sleep(10)
        Next
    End Sub
End Module

''' <summary>
''' A test of the screens in-process: a new device opened as Main opens it, its serial
''' PDA-0042, modal windows answered; the screens still open are closed and the device removed
''' after each test.
''' </summary>
Public MustInherit Class InProcessTests
    Implements IDisposable

    Protected ReadOnly root As String
    Protected ReadOnly capture As String
    Protected ReadOnly master As String

    Protected Sub New()
        Environment.SetEnvironmentVariable("VELRARA_SERIAL", "PDA-0042")
        root = OpenDevice()
        capture = Path.Combine(root, "Alrivan", "LorvaLia.db3")
        master = Path.Combine(root, "Alrivan", "AlrivanMST.db3")
        Dialogs.Reset()
        Dialogs.Answer()
    End Sub

    Public Overridable Sub Dispose() Implements IDisposable.Dispose
        For Each f As Windows.Forms.Form In Windows.Forms.Application.OpenForms.Cast(Of Windows.Forms.Form)().ToList()
            f.Close()
        Next
        Directory.Delete(Path.GetDirectoryName(root), True)
    End Sub

    ''' <summary>The rows of a grid's table as "a b|c d".</summary>
    Protected Shared Function Grid(source As Object) As String
        Return String.Join("|", DirectCast(source, DataTable).Rows.Cast(Of DataRow)().Select(Function(row) String.Join(" ", row.ItemArray)))
    End Function
End Class
