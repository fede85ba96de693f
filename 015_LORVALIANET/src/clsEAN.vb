Public Class clsEAN

	''' <summary>
	''' 	Función que comprueba si es correcto el dígito de control de un
	''' 	Código EAN.
	''' </summary>
	''' <param name="strEAN">Código EAN a comprobar</param>
	''' <param name="valCheck">Valor del dígito de control</param>
	''' <returns>Boolean</returns>
	''' <remarks>Devuelve True si es correcto el dígito de control</remarks>
	Public Shared Function Dev_Check(ByVal strEAN As String, ByVal valCheck As Integer) As Boolean

		Dim i As Integer = 1
		Dim ValorPar As Integer
		Dim ValorInpar As Integer
		Dim digControl As Integer

		ValorInpar = 0
		' Odd positions 1 to 11 and even positions 2 to 12 are summed; longer codes weight the
		' even sum by 3, 8-character codes the odd sum.
		Do While i <= 11 AndAlso i <= Len(strEAN)
			ValorInpar = ValorInpar + CType(Mid(strEAN, i, 1), Integer)
			i = i + 2
		Loop

		i = 2
		ValorPar = 0
		Do While i <= 12 AndAlso i <= Len(strEAN)
			ValorPar = ValorPar + CType(Mid(strEAN, i, 1), Integer)
			i = i + 2
		Loop

		If Len(strEAN) > 8 Then
			ValorPar = ValorPar * 3
		Else
			ValorInpar = ValorInpar * 3
		End If

		' Example for 400638133393: odd sum 20, even 23×3=69, total 89, so the check digit is
		' 1.
		digControl = 10 - ((ValorPar + ValorInpar) Mod 10)

		' A total ending in 0 gives 10, which maps to check digit 0.
		If digControl = 10 Then digControl = 0

		If digControl = valCheck Then
			Return True
		Else
			Return False
		End If

	End Function

End Class
