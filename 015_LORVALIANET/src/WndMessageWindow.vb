' Forwards window messages for a form: when WM_SCANNED arrives, it raises Lectura with the
' message's LParam as an integer. Every message still reaches the base handler.
Imports Microsoft.WindowsCE.Forms
Imports System.Windows.Forms



Public Class WndMessageWindow : Inherits MessageWindow
	Private dlgParent As Form

	Public Sub New(ByRef frm As Form)
		dlgParent = frm
	End Sub
	Public Event Lectura(ByVal msgReqID As Integer)
	Protected Overrides Sub WndProc(ByRef msg As Microsoft.WindowsCE.Forms.Message)
		Select Case msg.Msg
			Case Constants.WM_SCANNED
				RaiseEvent Lectura(msg.LParam.ToInt32)
			Case Else
		End Select
		MyBase.WndProc(msg)
	End Sub
	End Class
