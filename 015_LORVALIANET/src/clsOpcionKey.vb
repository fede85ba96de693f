''' <summary>
''' Pairs a Long identifier with an Integer key.
''' </summary>
Public Class clsOpcionKey

	Public Id As Long
	Public Key As Integer

	Public Sub New(ByVal Id As Long, ByVal key As Integer)
		Me.Id = Id
		Me.Key = key
	End Sub

End Class
