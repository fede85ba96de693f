Imports Microsoft.Win32

''' <summary>
''' Values of the current user's registry.
''' </summary>
Public Class clsRegistro

    ''' <summary>
    ''' Writes a DWORD value, creating the key (under HKEY_CURRENT_USER) when it is missing.
    ''' </summary>
    Public Shared Sub CreateValueDWORD(ByVal strKey As String, ByVal strName As String, ByVal intValue As Integer)
        Using key As RegistryKey = Registry.CurrentUser.CreateSubKey(strKey)
            key.SetValue(strName, intValue, RegistryValueKind.DWord)
        End Using
    End Sub

End Class
