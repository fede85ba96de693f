''' <summary>
''' Window message numbers; WM_SCANNED is the first value above WM_APP.
''' </summary>
Public Class Constants

	Public Const WM_APP As Integer = &H8000
	Public Const WM_SCANNED As Integer = WM_APP + 1

End Class
