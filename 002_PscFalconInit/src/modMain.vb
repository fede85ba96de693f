''' <summary>
''' Deletes every file in the device's desktop folder except desktop.ini, then sets the wallpaper
''' and volume values under the current user's ControlPanel registry keys; each phase has its own
''' Try, so a deletion error does not stop the registry writes.
''' </summary>
Module modMain

    Sub Main()
        Dim oDir As IO.DirectoryInfo
        Dim oFiles() As IO.FileInfo
        Dim oFile As IO.FileInfo

        oDir = New IO.DirectoryInfo("\Windows\Desktop")

        oFiles = oDir.GetFiles

        Try
            ' An exception stops the loop at that file, so later files stay and the empty Catch
            ' hides the error.
            For Each oFile In oFiles
                If oFile.Name <> "desktop.ini" Then
                    IO.File.Delete("\Windows\Desktop\" & oFile.Name)
                End If
            Next oFile

        Catch
        Finally
            oDir = Nothing
            oFiles = Nothing
            oFile = Nothing
        End Try

        Dim oReg As OpenNETCF.Win32.Registry
        Dim oRegKey As OpenNETCF.Win32.RegistryKey

        Try

            oReg = New OpenNETCF.Win32.Registry
            oRegKey = OpenNETCF.Win32.Registry.CurrentUser.CreateSubKey("ControlPanel\Desktop")

            ' ValueCount converts to Boolean, so a key with no values, such as one just created,
            ' is left unchanged.
            If oRegKey.ValueCount Then
                oRegKey.SetValue("WallPaper", "\FlashFX Disk\Alrivan\PscFalconInit\DeskLogo.bmp")
            End If

            oRegKey.Close()

            oRegKey = OpenNETCF.Win32.Registry.CurrentUser.CreateSubKey("ControlPanel\Volume")

            If oRegKey.ValueCount Then
                oRegKey.SetValue("Key", 1)
            End If

            oRegKey.Close()

            ' Reopens the same Volume key, so Screen is written under the same nonzero-count test
            ' as Key.
            oRegKey = OpenNETCF.Win32.Registry.CurrentUser.CreateSubKey("ControlPanel\Volume")

            If oRegKey.ValueCount Then
                oRegKey.SetValue("Screen", 1)
            End If

            oRegKey.Close()
        Catch
        Finally
            If Not oRegKey Is Nothing Then
                oRegKey.Dispose()
            End If
            oReg = Nothing
        End Try

    End Sub

End Module
