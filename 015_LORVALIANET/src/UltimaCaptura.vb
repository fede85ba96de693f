''' <summary>
''' Keeps, in one lazily created shared instance, the last captured text for each operation type.
''' GuardarDatos stores or replaces the text for a type, and leerDatos returns it or a placeholder
''' message.
''' </summary>
Public Class UltimaCaptura
    Private Shared m_instance As UltimaCaptura

    Private colUltimosCapturado As New Generic.Dictionary(Of clsLorvaLia.TipoOpcion, String)

    Public Shared Function Instance() As UltimaCaptura
        If m_instance Is Nothing Then
            m_instance = New UltimaCaptura
        End If
        Return m_instance
    End Function

    Property UltimosCapturado() As Generic.Dictionary(Of clsLorvaLia.TipoOpcion, String)
        Get
            Return colUltimosCapturado
        End Get

        Set(ByVal value As Generic.Dictionary(Of clsLorvaLia.TipoOpcion, String))
            colUltimosCapturado = value
        End Set
    End Property

    Sub GuardarDatos(ByVal tipOperacion As clsLorvaLia.TipoOpcion, ByVal strDatosFicha As String)
        ' A repeated capture for the same type overwrites the earlier text, so only the latest is
        ' kept.
        If UltimosCapturado.ContainsKey(tipOperacion) Then
            UltimosCapturado(tipOperacion) = strDatosFicha
        Else
            UltimosCapturado.Add(tipOperacion, strDatosFicha)
        End If
    End Sub

    Function leerDatos(tipoOperacion As clsLorvaLia.TipoOpcion) As String
        Dim datos As String
        ' The default names the operation through DescTipoOpcion and is returned when nothing has
        ' been stored for that type.
        datos = "Aún no se han capturado datos en " & clsLorvaLia.DescTipoOpcion(tipoOperacion)
        If UltimosCapturado.ContainsKey(tipoOperacion) Then
            datos = UltimosCapturado(tipoOperacion)

        End If

        Return datos
    End Function
End Class
