' Hidden Windows CE message window that turns each WM_SCANNED message into a Lectura event
' carrying the message LParam as an integer. Every message is then passed on to the base handler.
Imports Microsoft.WindowsCE.Forms

Public Class WndMessageWindow
    Inherits MessageWindow

    Public Event Lectura(ByVal msgReqID As Integer)
    Private dlgParent As Form

    Public Sub New(ByRef frm As Form)
        Me.dlgParent = frm
    End Sub

    Protected Overrides Sub WndProc(ByRef msg As Microsoft.WindowsCE.Forms.Message)
        Select Case msg.Msg
            Case Constants.WM_SCANNED
                RaiseEvent Lectura(msg.LParam.ToInt32())

        End Select
        MyBase.WndProc(msg)

    End Sub
End Class
