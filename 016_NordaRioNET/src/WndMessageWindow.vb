Imports Microsoft.WindowsCE.Forms

''' <summary>
''' Hidden message-only window whose handle other code can post to; it turns each WM_SCANNED message
''' into a Lectura event.
''' </summary>
Public Class WndMessageWindow
    Inherits MessageWindow


#Region "Delegados"
    Public Delegate Sub LecturaEventHandler(ByVal msgReqID As Integer)
#End Region

#Region "Manejadores de mensajes"
    Public Event Lectura As LecturaEventHandler
#End Region

#Region "Declaraciones"
    Private dlgParent As Form
#End Region
#Region "Constructor"
    Public Sub New(ByRef frm As Form)
        dlgParent = frm
    End Sub
#End Region
#Region "Metodos"
    Protected Overrides Sub WndProc(ByRef msg As Message)
        Select Case msg.Msg
            Case Constants.WM_SCANNED
                ' The message's LParam carries the integer handed to Lectura; every message,
                ' handled or not, still reaches the base WndProc afterwards.
                RaiseEvent Lectura(msg.LParam.ToInt32())
        End Select
        MyBase.WndProc(msg)
    End Sub
#End Region

End Class
