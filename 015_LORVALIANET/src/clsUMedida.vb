''' <summary>
''' Looks up a unit-of-measure name by code in the parallel arrays UMCodigo and UMNombre, returning
''' True on the first match.
''' </summary>
Public Class clsUMedida

	Public Codigo As Short
	Public Nombre As String

	Public Function Cargar() As Boolean
		Cargar = Cargar(Codigo)
	End Function

	Public Function Cargar(ByVal codigo As Short) As Boolean
		Dim i As Integer
		Cargar = False
		Me.Nombre = Nothing

		For i = 0 To UBound(UMCodigo)
			If UMCodigo(i) = codigo Then
				Me.Nombre = UMNombre(i)
				Cargar = True
				Exit For
			End If
		Next i

	End Function

End Class
