''' <summary>
''' Wraps Velrara device calls for reading the terminal serial and resetting the terminal.
''' </summary>
Public Class clsVelrara

	''' <summary>
	''' 	Método que nos devuelve el SerialID de la Memoria
	''' </summary>
	Public Function DevNSerie() As String

		Dim myVelrara As velrara.device.Device
		Dim strVelrara As String = Nothing
		Dim strNumSerie As String = String.Empty
		Dim sr As IO.StreamWriter
		Dim i As Integer

		DevNSerie = String.Empty
		Try
			myVelrara = New velrara.device.Device
			If myVelrara.GetSerialNumber(strVelrara) Then _
					strNumSerie = strVelrara.ToString
			' Strips characters 0 to 31 so control characters returned with the serial reach
			' neither the result nor serial.txt.
			For i = 0 To 31
				strNumSerie = strNumSerie.Replace(Chr(i), String.Empty)
			Next

			sr = New IO.StreamWriter("\" & AppPath & "\Alrivan\LorvaLia.NET\serial.txt", False)
			Try
				sr.WriteLine(strNumSerie)
			Finally
				sr.Close()
			End Try
			DevNSerie = strNumSerie
		Catch ex As Exception
			' Any failure, including the file write, returns an empty string.
			DevNSerie = String.Empty
		End Try

	End Function

	''' <summary>
	''' 	Procedimiento para apagar la terminal
	''' </summary>
	Public Sub Shutdown()

		Dim myVelrara As velrara.device.Device
		Dim strVelrara As String = Nothing

		Try
			myVelrara = New velrara.device.Device
			myVelrara.ResetTerm(False)
		Catch ex As Exception
		End Try

	End Sub

End Class
