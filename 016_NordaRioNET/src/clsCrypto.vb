Option Explicit On

''' <summary>
''' Reversible character-shifting cipher. EncryptStr adds password character codes and then applies
''' Encrypt2's alternating ±1. UnEncryptStr undoes both steps in reverse order.
''' </summary>
Public Class clsCrypto

#Region "Metodos y funciones publicas"
    Public Function EncryptStr(ByVal str As String, ByVal Password As String) As String
        Dim i As Integer
        Dim KeyP As Integer
        Dim TempV As Integer
        Dim temp As String
        Dim LenPass As Integer
        Dim LenStr As Integer
        Dim temp2() As Integer
        Dim KeysP() As Integer
        LenPass = Len(Password)
        ReDim KeysP(LenPass)
        ' The key and text arrays are used from index 1; index 0 stays unused.
        For i = 1 To LenPass
            KeysP(i) = Asc(Mid(Password, i, 1))
        Next i
        LenStr = Len(str)
        ReDim temp2(LenStr)
        For i = 1 To LenStr
            temp2(i) = Asc(Mid(str, i, 1))
        Next i
        temp = ""
        For i = 1 To LenStr
            ' KeyP cycles 1, 2, …, LenPass-1 and back to 1. With a three-character password the
            ' keys used are characters 1,2,1,2…, and a one-character password always uses
            ' character 1.
            If KeyP + 1 >= LenPass Then
                KeyP = 1
            Else
                KeyP = KeyP + 1
            End If
            TempV = temp2(i) + KeysP(KeyP)
            ' Sums above 255 wrap by subtracting 255, e.g. 200+100=300 becomes 45. UnEncryptStr
            ' adds 255 to results at or below 0, so 45-100=-55 maps back to 200.
            If TempV > 255 Then
                TempV = TempV - 255
            End If
            temp = temp & Chr(TempV)
        Next i
        Return Encrypt2(temp)
    End Function
    Public Function UnEncryptStr(ByVal str As String, ByVal Password As String) As String
        Dim i As Integer
        Dim KeyP As Integer
        Dim TempV As Integer
        Dim temp As String
        Dim LenPass As Integer
        Dim LenStr As Integer
        Dim temp2() As Integer
        Dim KeysP() As Integer
        LenPass = Len(Password)
        ReDim KeysP(LenPass)
        For i = 1 To LenPass
            KeysP(i) = Asc(Mid(Password, i, 1))
        Next i
        ' The ±1 layer is removed first because EncryptStr applied it last.
        str = UnEncrypt2(str)
        LenStr = Len(str)
        ReDim temp2(LenStr)
        For i = 1 To LenStr
            temp2(i) = Asc(Mid(str, i, 1))
        Next i
        temp = ""
        For i = 1 To LenStr
            ' The key index follows the same cycle as in EncryptStr, so each character is paired
            ' with the key that encrypted it.
            If KeyP + 1 >= LenPass Then
                KeyP = 1
            Else
                KeyP = KeyP + 1
            End If
            TempV = temp2(i) - KeysP(KeyP)
            If TempV <= 0 Then
                TempV = TempV + 255
            End If
            temp = temp & Chr(TempV)
        Next i
        Return temp
    End Function
#End Region
#Region "Funciones privadas"
    Private Function Encrypt2(ByVal str As String) As String
        Dim i As Integer
        Dim Increase As Integer
        Dim TempStr As String
        TempStr = ""
        Increase = 1
        For i = 1 To Len(str)
            ' Odd positions get +1 and even positions -1 (code minus Increase), so "AA" becomes
            ' "B@". UnEncrypt2 adds Increase instead, which reverses this.
            If Increase = 1 Then
                Increase = -1
            Else
                Increase = 1
            End If
            TempStr = TempStr & Chr(Asc((Mid(str, i, 1))) - Increase)
        Next i

        Return TempStr
    End Function
    Private Function UnEncrypt2(ByVal str As String) As String
        Dim i As Integer
        Dim Increase As Integer
        Dim TempStr As String
        TempStr = ""
        Increase = 1
        For i = 1 To Len(str)
            If Increase = 1 Then
                Increase = -1
            Else
                Increase = 1
            End If
            TempStr = TempStr & Chr(Asc((Mid(str, i, 1))) + Increase)
        Next i

        Return TempStr
    End Function
#End Region

End Class
