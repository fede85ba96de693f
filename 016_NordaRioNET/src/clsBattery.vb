Option Explicit On
''' <summary>
''' Reads the main battery charge through the Windows CE power API.
''' </summary>
Public Class clsBattery

#Region "Declaraciones"
    <System.Runtime.InteropServices.DllImport("coredll.dll")> _
    Private Shared Function GetSystemPowerStatusEx(ByRef lpSystemPowerStatus As SYSTEM_POWER_STATUS, _
         ByVal fUpdate As Boolean) As Integer
    End Function ' GetSystemPowerStatusEx'

    ''' <summary>
    ''' Passed by reference to native code, so field order and sizes must match the native
    ''' structure.
    ''' </summary>
    Private Structure SYSTEM_POWER_STATUS
        Dim ACLineStatus As Byte
        Dim BatteryFlag As Byte
        Dim BatteryPercent As Byte
        Dim Reserved1 As Byte
        Dim BatteryLifeTime As Integer
        Dim BatteryFullTime As Integer

        ' extended members
        Dim Reserved2 As Byte
        Dim BackupBatteryFlag As Byte
        Dim BackupBatteryPercent As Byte
        Dim Reserved3 As Byte
        Dim BackupBatteryLifeTime As Integer
        Dim BackupBatteryFullTime As Integer
    End Structure 'SYSTEM_POWER_STATUS'
#End Region
#Region "Metodos y funciones publicas"
    ''' <summary>
    ''' Returns the battery percentage byte. It returns -1 when the call reports failure by
    ''' returning 0, or when it throws, for example when coredll.dll can't be loaded.
    ''' </summary>
    Public Function Dev_Nivel() As Short
        Dim SysPowerStatus As New SYSTEM_POWER_STATUS
        Try
            ' True asks the system for a fresh reading instead of cached values.
            If Not (GetSystemPowerStatusEx(SysPowerStatus, True) = 0) Then
                Dev_Nivel = SysPowerStatus.BatteryPercent
            Else
                Dev_Nivel = -1
            End If
        Catch ex As Exception
            Dev_Nivel = -1
        End Try
    End Function
#End Region
End Class
