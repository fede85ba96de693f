Public Enum AlrivanLogType
    TISALOG_ERROR
End Enum

''' <summary>
''' Appends "date, type, source, message" lines to File, written through SingleLog.Log.
''' </summary>
Public Class clsLog
    Public File As String = ""

    Public Sub Append(ByVal type As AlrivanLogType, ByVal source As String, ByVal message As String)
        Dim log As New SingleLog.Log
        log.Location = File
        log.Write(type.ToString(), source, message)
    End Sub
End Class
