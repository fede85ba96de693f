' Loads one supplier row from the Proveedores table by Codigo through the shared SQLite connection
' conAlrivanM. Cargar returns True only when a row is found, and the parameterless overload reuses
' the current Codigo. SQLite errors are shown in a message box rather than thrown.
Imports System.Data.SQLite
Public Class clsProveedor

	Public Codigo As Integer
	Public Nombre As String
	Public Nombre_Comercial As String
	Public Padre As Long

	Public Function Cargar() As Boolean
		Cargar = Cargar(Codigo)
	End Function

	Public Function Cargar(ByVal codigo As Integer) As Boolean
		Dim rst As SQLiteCommand = Nothing
		Dim rstData As SQLiteDataReader = Nothing
		Dim sSQL As String

		Cargar = False
		' The names are cleared first, so a failed or empty lookup leaves no stale names; Codigo
		' and Padre keep their old values.
		Me.Nombre = Nothing
		Me.Nombre_Comercial = Nothing
		Try
			sSQL = "SELECT Nombre, Nombre_Comercial, Padre FROM Proveedores " & _
							"WHERE Codigo = @Codigo"
			rst = New SQLiteCommand(sSQL, conAlrivanM)
			rst.Parameters.AddWithValue("@Codigo", codigo)
			rstData = rst.ExecuteReader()
			If rstData.Read() Then
				Me.Codigo = codigo
				Me.Nombre = rstData("Nombre").ToString
				Me.Nombre_Comercial = rstData("Nombre_Comercial").ToString
				Me.Padre = rstData("Padre")
				Cargar = True
			End If

		Catch ex As SQLiteException
			Call MsgBox(ex.Message, MsgBoxStyle.Critical, "clsProveedor::Cargar")

		Finally
			If rstData IsNot Nothing Then
				rstData.Close()
				rstData.Dispose()
			End If
			If rst IsNot Nothing Then rst.Dispose()
		End Try

	End Function

End Class
