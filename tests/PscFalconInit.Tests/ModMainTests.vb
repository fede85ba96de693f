Imports System.IO
Imports Microsoft.Win32
Imports Xunit

' Runs the program's own Main, as `mono PscFalconInit.exe` does. With MONO_IOMAP=all the
' program's \Windows\Desktop is /Windows/Desktop here.
Public Class ModMainTests
    Implements IDisposable

    Private Const Desktop As String = "/Windows/Desktop"

    Public Sub New()
        Directory.CreateDirectory(Desktop)
        ' The False argument makes the delete do nothing when the key is absent, so each test
        ' starts with no ControlPanel tree, whatever an earlier run left behind.
        Registry.CurrentUser.DeleteSubKeyTree("ControlPanel", False)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Registry.CurrentUser.DeleteSubKeyTree("ControlPanel", False)
    End Sub

    ''' <summary>
    ''' Loads the program from the test output folder and invokes its entry point in this process,
    ''' so the files and registry it changes are the ones the asserts read.
    ''' </summary>
    Private Shared Sub RunMain()
        System.Reflection.Assembly.LoadFrom(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "PscFalconInit.exe")).EntryPoint.Invoke(Nothing, Nothing)
    End Sub

    <Fact>
    Public Sub Main_DeletesDesktopFilesButDesktopIniAndFolders()
        File.WriteAllText(Desktop & "/Acceso.lnk", "x")
        File.WriteAllText(Desktop & "/desktop.ini", "x")
        Directory.CreateDirectory(Desktop & "/Carpeta")

        RunMain()

        Assert.False(File.Exists(Desktop & "/Acceso.lnk"))
        Assert.True(File.Exists(Desktop & "/desktop.ini"))
        Assert.True(Directory.Exists(Desktop & "/Carpeta"))
    End Sub

    <Fact>
    Public Sub Main_SetsRegistryValuesOnlyWhereTheKeyAlreadyHoldsValues()
        ' One unrelated value makes Volume a key that already holds values, while Desktop is left
        ' absent to show that Main writes nothing into a key that held none.
        Registry.CurrentUser.CreateSubKey("ControlPanel\Volume").SetValue("Otro", 0)

        RunMain()

        Dim volume As RegistryKey = Registry.CurrentUser.OpenSubKey("ControlPanel\Volume")
        Assert.Equal(1, volume.GetValue("Key"))
        Assert.Equal(1, volume.GetValue("Screen"))
        Dim desktopKey As RegistryKey = Registry.CurrentUser.OpenSubKey("ControlPanel\Desktop")
        ' Desktop must exist after Main, or OpenSubKey returns Nothing and this line throws, yet
        ' it carries no values.
        Assert.Equal(0, desktopKey.ValueCount)
    End Sub
End Class
