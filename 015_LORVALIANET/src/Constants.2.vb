''' <summary>
''' Window message ids; WM_SCANNED is 32769, which is WM_APP (&amp;H8000) plus one.
''' </summary>
Public Class Constants
    Public Const WM_APP As Integer = &H8000I
    Public Const WM_SCANNED As Integer = 32769
End Class
