' Reads the device's main battery charge through the Windows CE call GetSystemPowerStatusEx and
' returns it as a percentage, or -1 when the call fails or throws.
Imports System.Runtime.InteropServices

Public Class clsBattery

    ''' <summary>
    ''' Sequential layout keeps the fields in the native structure's order, so the Byte and Int32
    ''' members line up with what coredll fills in.
    ''' </summary>
    <StructLayoutAttribute(LayoutKind.Sequential)> _
    Private Structure SYSTEM_POWER_STATUS
        Public ACLineStatus As Byte

        Public BatteryFlag As Byte

        Public BatteryPercent As Byte

        Public Reserved1 As Byte

        Public BatteryLifeTime As Int32

        Public BatteryFullTime As Int32

        Public Reserved2 As Byte

        Public BackupBatteryFlag As Byte

        Public BackupBatteryPercent As Byte

        Public Reserved3 As Byte

        Public BackupBatteryLifeTime As Int32

        Public BackupBatteryFullTime As Int32

    End Structure

    <DllImport("coredll.dll")> _
    Private Shared Function GetSystemPowerStatusEx(ByRef lpSystemPowerStatus As _
        SYSTEM_POWER_STATUS, ByVal fUpdate As Boolean) As Integer
    End Function

    Public Function Dev_Nivel() As Short
        Dim pst As New SYSTEM_POWER_STATUS()
        Try
            ' Passing True for fUpdate asks for current readings. A zero result means the call
            ' failed.
            If GetSystemPowerStatusEx(pst, True) <> 0 Then
                Return pst.BatteryPercent
            Else
                Return -1
            End If
        Catch ex As Exception
            Return -1
        End Try
    End Function
End Class
