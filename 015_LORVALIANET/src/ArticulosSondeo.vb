' Loads the articles that belong to one survey template into a typed in-memory list.
' Articulos.obtenerArticulos reads the template's lines joined to Articulos. For each row, the
' private Add builds an Articulo with its code and name and appends it to the list inherited from
' CollectionBase. Callers then read entries through the default Item indexer and empty the list
' with Cerrar. obtenerArticulos appends without clearing first, so loading twice without Cerrar
' keeps both result sets.
Imports System.Data.SQLite

Public Class ArticulosSondeo

    Public Class Articulo

        Private cod_Articulo As Integer
        Private nom_Articulo As String

        Public Property CodArticulo() As Integer
            Get
                Return cod_Articulo
            End Get
            Set(ByVal value As Integer)
                cod_Articulo = value
            End Set
        End Property

        Public Property NombreArticulo() As String
            Get
                Return Me.nom_Articulo
            End Get
            Set(ByVal value As String)
                Me.nom_Articulo = value
            End Set
        End Property
    End Class


    Public Class Articulos
        Inherits CollectionBase

        Public Function obtenerArticulos(ByVal codPlantilla As Integer) As Boolean

            Dim sSQL As String
            Dim SQLCmd As SQLiteCommand = Nothing
            Dim lector As SQLiteDataReader = Nothing

            Try

                ' Rows come ordered by Familia_1, Familia_2, Marca and Nombre, so index 0 is the
                ' first article of that grouping. A SQLite error is shown in a message box and
                ' swallowed, which keeps any rows already added.
                sSQL = "SELECT a.Codigo, a.Nombre " & _
                                      " FROM Sondeos2_Plantillas_Lineas AS spl" & _
                                      " INNER JOIN Articulos AS a ON spl.Cod_Articulo = a.Codigo " & _
                                      " WHERE(spl.Cod_PtllaSondeo = " & codPlantilla & ") ORDER BY a.Familia_1, a.Familia_2, a.Marca, a.Nombre "

                SQLCmd = New SQLiteCommand(sSQL, conAlrivanM)

                lector = SQLCmd.ExecuteReader

                While lector.Read

                    Add(System.Convert.ToInt32(lector("Codigo").ToString()), lector("Nombre").ToString())

                End While

            Catch exSQL As System.Data.SQLite.SQLiteException

                MsgBox(exSQL.Message, MsgBoxStyle.Critical, "Plantilla Sondeo_Obtener Articulos")

            Finally
                If lector IsNot Nothing AndAlso Not lector.IsClosed() Then
                    lector.Close()
                End If
                If lector IsNot Nothing Then lector.Dispose()

            End Try

        End Function

        Private Sub Add(ByVal codigo As Integer, ByVal nombre As String)

            Dim art As New Articulo

            art.CodArticulo = codigo
            art.NombreArticulo = nombre
            ' add new art to list
            List.Add(art)

        End Sub

        Default Public ReadOnly Property Item(ByVal index As Integer) As Articulo
            Get

                ' Casts the stored object back to Articulo. An index outside 0 to Count - 1 throws
                ' from the underlying list.
                Return CType(List(index), Articulo)

            End Get
        End Property

        ''' <summary>
        ''' Empties only the in-memory list; the database is not touched.
        ''' </summary>
        Public Sub Cerrar()
            Me.List.Clear()
        End Sub


    End Class

End Class
