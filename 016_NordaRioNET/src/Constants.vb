''' <summary>
''' Holds window-message numbers; WM_SCANNED sits one above the WM_APP base.
''' </summary>
Public Class Constants
    'Message Values
    Public Const WM_APP As Integer = &H8000
    Public Const WM_SCANNED As Integer = WM_APP + 1
End Class
