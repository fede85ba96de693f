''' <summary>
''' Finds a unit-of-measure name by a linear search of the parallel arrays modMain.UMCodigo and
''' modMain.UMNombre, taking the name at the first matching index. When no code matches, Nombre
''' stays Nothing and False is returned.
''' </summary>
Public Class clsUMedida
    Public Codigo As Short
    Public Nombre As String

    Public Function Cargar() As Boolean
        Return Cargar(Me.Codigo)
    End Function
    Public Function Cargar(ByVal codigo As Short) As Boolean
        Dim i As Integer
        Dim blnOk As Boolean = False

        Me.Nombre = Nothing

        For i = 0 To UBound(modMain.UMCodigo)
            If modMain.UMCodigo(i) = codigo Then
                Me.Nombre = modMain.UMNombre(i)
                blnOk = True
                Exit For
            End If
        Next

        Return blnOk
    End Function
End Class
