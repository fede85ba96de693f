''' <summary>
''' Pulls the article code, batch and expiry date out of the application-identifier barcode in
''' EAN128. devDatosEAN128 copies the code into strCopiaEAN and keeps passing its first two
''' characters to valorIdentificador. Each call removes that identifier and its data from the front
''' of the copy. Only identifiers 01, 10, 15 and 17 fill fields; the rest are dropped.
''' </summary>
Public Class clsEAN128

	Public EAN128 As String
	Private strCopiaEAN As String
	Public EANArticulo As String
	Public FechaCaducidad As Date
	Public Lote As String

	''' <summary>
	''' Every branch must shorten strCopiaEAN, because devDatosEAN128 loops until the copy is empty.
	''' A fixed field drops two identifier characters plus its data width, e.g. 00 drops 2+18=20.
	''' </summary>
	Private Sub valorIdentificador(ByVal idIdentificador As String)
		Select Case idIdentificador
			Case "00" 'Nº de Serie, 18 caracteres
				strCopiaEAN = strCopiaEAN.Substring(20)

			Case "01" 'Nº de Artículo, 14 caracteres
				' The 14 characters after the identifier become EANArticulo, then 2+14=16
				' characters are dropped.
				EANArticulo = strCopiaEAN.Substring(2, 14)
				strCopiaEAN = strCopiaEAN.Substring(16)

			Case "02" 'Nº de Artículo, 14 caracteres
				strCopiaEAN = strCopiaEAN.Substring(16)

			Case "10" 'Lote, hasta 10 caracteres
				Dim cCaracter As Char
				strCopiaEAN = strCopiaEAN.Substring(2)
				' Characters go into Lote until a control character, the separator that ends a
				' variable field, is read; that character is consumed but not stored.
				Do Until Len(strCopiaEAN) <= 0
					cCaracter = CType((strCopiaEAN.Substring(0, 1)), Char)
					strCopiaEAN = strCopiaEAN.Substring(1)
					If Char.IsControl(cCaracter) Then Exit Do
					Lote = Lote & cCaracter
				Loop

			Case "17", "15" 'Fecha de Caducidad
				strCopiaEAN = strCopiaEAN.Substring(2)
				Try
					' The six digits are YYMMDD; they are rearranged to dd/MM/yy and parsed with
					' the es-ES culture, e.g. 251231 becomes 31/12/25.
					FechaCaducidad = Date.ParseExact(strCopiaEAN.Substring(4, 2) & "/" & strCopiaEAN.Substring(2, 2) & "/" & strCopiaEAN.Substring(0, 2), "dd/MM/yy", New System.Globalization.CultureInfo("es-ES"))
				Catch
					' On failure FechaCaducidad is cleared, and the six digits
					' are still skipped below.
					FechaCaducidad = Nothing
					MessageBox.Show("Se debe configurar el capturador con fecha estilo español.", "¡ATENCION!")
				End Try
				strCopiaEAN = strCopiaEAN.Substring(6)

			' These variable-length fields are discarded up to and including the first control
			' character, or to the end of the string.
			Case "91", "21", "22", "24", "25", "30", "37", "39", "90", "91", "92", "93", "94", "95", "96", "97", "98", "99"
				Dim cCaracter As Char
				strCopiaEAN = strCopiaEAN.Substring(2)
				Do Until Len(strCopiaEAN) <= 0
					cCaracter = CType((strCopiaEAN.Substring(0, 1)), Char)
					strCopiaEAN = strCopiaEAN.Substring(1)
					If Char.IsControl(cCaracter) Then Exit Sub
				Loop

			' Two identifier characters plus six date digits.
			Case "11", "12", "13"
				strCopiaEAN = strCopiaEAN.Substring(8)

			Case "20" '2 caracteres
				strCopiaEAN = strCopiaEAN.Substring(4)

			Case "31", "32", "33", "34", "35", "36" 'Variable number of decimals, 6 characters
				' Four identifier characters plus six digits, so 4+6=10 are dropped.
				strCopiaEAN = strCopiaEAN.Substring(10)

			Case "40", "41", "42", "70", "80", "81" 'Variable length
				Dim cCaracter As Char
				Select Case idIdentificador
					Case "40"
						' The third character picks the layout: 2 drops 20 characters, and
						' anything else is read up to a control character.
						If strCopiaEAN.Substring(2, 1) = "2" Then
							strCopiaEAN = strCopiaEAN.Substring(20)
						Else
							strCopiaEAN = strCopiaEAN.Substring(2)
							Do Until Len(strCopiaEAN) <= 0
								cCaracter = CType((strCopiaEAN.Substring(0, 1)), Char)
								strCopiaEAN = strCopiaEAN.Substring(1)
								If Char.IsControl(cCaracter) Then Exit Do
							Loop
						End If

					Case "41"
						strCopiaEAN = strCopiaEAN.Substring(16)

					Case "42"
						If strCopiaEAN.Substring(2, 1) = "0" Or strCopiaEAN.Substring(2, 1) = "1" Or strCopiaEAN.Substring(2, 1) = "3" Then
							strCopiaEAN = strCopiaEAN.Substring(2)
							Do Until Len(strCopiaEAN) <= 0
								cCaracter = CType((strCopiaEAN.Substring(0, 1)), Char)
								strCopiaEAN = strCopiaEAN.Substring(1)
								If Char.IsControl(cCaracter) Then Exit Do
							Loop
						Else
							strCopiaEAN = strCopiaEAN.Substring(6)
						End If

					Case "70"
						If strCopiaEAN.Substring(2, 2) = "01" Then
							strCopiaEAN = strCopiaEAN.Substring(17)
						Else
							strCopiaEAN = strCopiaEAN.Substring(2)
							Do Until Len(strCopiaEAN) <= 0
								cCaracter = CType((strCopiaEAN.Substring(0, 1)), Char)
								strCopiaEAN = strCopiaEAN.Substring(1)
								If Char.IsControl(cCaracter) Then Exit Do
							Loop
						End If

					Case "80"
						Select Case (strCopiaEAN.Substring(2, 2))
							Case "01"
								strCopiaEAN = strCopiaEAN.Substring(18)

							Case "05"
								strCopiaEAN = strCopiaEAN.Substring(10)

							Case "18", "06"
								strCopiaEAN = strCopiaEAN.Substring(22)

							Case Else
								strCopiaEAN = strCopiaEAN.Substring(2)
								Do Until Len(strCopiaEAN) <= 0
									cCaracter = CType((strCopiaEAN.Substring(0, 1)), Char)
									strCopiaEAN = strCopiaEAN.Substring(1)
									If Char.IsControl(cCaracter) Then Exit Do
								Loop
						End Select

					Case "81"
						If strCopiaEAN.Substring(2, 2) = "02" Then
							strCopiaEAN = strCopiaEAN.Substring(6)
						Else
							strCopiaEAN = strCopiaEAN.Substring(10)
						End If
				End Select
			' An unrecognised identifier empties the copy, which ends parsing and ignores the rest
			' of the code.
			Case Else
				strCopiaEAN = String.Empty
		End Select
	End Sub

	''' <summary>
	''' EANArticulo and Lote are reset here, but FechaCaducidad keeps values from earlier calls.
	''' </summary>
	Public Sub devDatosEAN128()
		strCopiaEAN = EAN128
		EANArticulo = String.Empty
		Lote = String.Empty
		' Each pass reads the next two-character identifier; the loop ends only because
		' valorIdentificador shortens the copy every time.
		Do While Len(strCopiaEAN) > 0
			valorIdentificador(strCopiaEAN.Substring(0, 2))
		Loop
	End Sub

End Class
