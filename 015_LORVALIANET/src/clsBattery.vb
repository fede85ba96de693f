Imports System
Imports System.Runtime.InteropServices

Public Class clsBattery

    ''' <summary>
    ''' Field order and sizes follow the native structure that GetSystemPowerStatusEx fills.
    ''' Sequential layout keeps them as declared, so they must not be reordered or resized.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)> _
    Private Structure SYSTEM_POWER_STATUS
        Public ACLineStatus As Byte     ' 0 - Batería 1 - Tablet conectada a la alimentación
        Public BatteryFlag As Byte      ' 1 - Alta; 2 - Baja; 4 Crítica; 128 - No hay.  Varios valores son sumados
        Public BatteryPercent As Byte   ' 0-100% o 255 si se desconoce
        Public Reserved1 As Byte        ' Reservado
        Public BatteryLifeTime As Int32 ' Segundos de vida. 0xFFFFFFFF Si se desconoce
        Public BatteryFullTime As Int32 ' Segundos de vida completa. 0xFFFFFFFF Si se desconoce
        Public Reserved2 As Byte        ' Reservado
        Public BackupBatteryFlag As Byte
        Public BackupBatteryPercent As Byte
        Public Reserved3 As Byte
        Public BackupBatteryLifeTime As Int32 ' Segundos de vida.
        Public BackupBatteryFullTime As Int32 ' Segundos de vida completa.
    End Structure

    <DllImport("coredll.dll", EntryPoint:="GetSystemPowerStatusEx")> _
    Private Shared Function GetSystemPowerStatusEx( _
                            ByRef lpSystemPowerStatus As SYSTEM_POWER_STATUS, _
                            ByVal fUpdate As Boolean) _
   As Integer
    End Function

    ''' <summary>
    ''' Returns the percentage as reported, including 255 when it is unknown. Returns -1 when the
    ''' call fails or throws. Passing True asks for current values rather than cached ones.
    ''' </summary>
    Public Function Dev_Nivel() As Short
        Dim batPS As New SYSTEM_POWER_STATUS
        Dim numRet As Short

        Try
            If GetSystemPowerStatusEx(batPS, True) <> 0 Then
                numRet = batPS.BatteryPercent
            Else
                numRet = -1
            End If

            Return numRet

        Catch ex As Exception
            Return -1

        End Try


    End Function

End Class
