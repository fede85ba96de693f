' Loads the still-unprepared lines of one customer prefactura from conAlrivanM into a typed
' collection, and records captured lines into Cap_Prefacturas_Clientes on conAlrivan. Cargar must
' run first: it fills the list through the private Add and sets the flag read by EsValida. Callers
' read lines through the default Item property and pass one back to GuardarCaptura, which inserts
' the capture and then sets Preparado on the source row, so a later Cargar of the same code no
' longer returns that line.
Imports System.Data.SQLite

Namespace Prefactura
Public Class Lineas
    Inherits System.Collections.CollectionBase

    ''' <summary>
    ''' Starts True, so an instance that was never loaded reads as valid; Cargar overwrites it with
    ''' whether the prefactura had any rows at all.
    ''' </summary>
    Private aValida As Boolean = True

    Public ReadOnly Property EsValida() As Boolean
        Get
            Return aValida
        End Get
    End Property

    ''' <summary>
    ''' Returns True after a successful read even when the list stays empty; on a SQLiteException it
    ''' shows the message and returns the default False. Only SQLiteException is caught, so a
    ''' failing Convert.ToInt32 reaches the caller. Rows are appended without clearing, so a second
    ''' call on one instance adds the lines again.
    ''' </summary>
    Public Function Cargar(ByVal pCodPrefactura As String) As Boolean
        Dim cmd As SQLiteCommand = Nothing
        Dim dr As SQLiteDataReader = Nothing
        Try
            ' The LEFT JOINs keep lines whose article, main barcode or main reference is missing,
            ' with IFNULL turning those into empty strings. If an article had two Principal = 1
            ' rows in either table, the line would appear once per match. Ordering by the five
            ' location columns fixes the order of the list.
            Dim str_SQL As String _
                 = "SELECT p.*, " _
                 & "IFNULL(a.Nombre, '') AS Nombre, " _
                 & "IFNULL (acb.Cod_Barras, '') AS Cod_Barras, " _
                 & "IFNULL (ar.Ref, '') AS Referencia " _
                 & "FROM Prefacturas_Clientes p " _
                 & "LEFT JOIN Articulos a ON p.Cod_Articulo = a.Codigo  " _
                 & " LEFT JOIN Articulos_CBarras acb ON a.Codigo = acb.Cod_Articulo AND acb.Principal = 1  " _
                 & " LEFT JOIN Articulos_Ref ar ON a.Codigo = ar.Cod_Articulo AND ar.Principal = 1" _
                 & " WHERE p.Codigo = @Codigo" _
                 & " ORDER BY Ubic1, Ubic2, Ubic3, Ubic4, Ubic5"
            cmd = New SQLiteCommand(str_SQL, conAlrivanM)
            cmd.Parameters.AddWithValue("@Codigo", pCodPrefactura)

            dr = cmd.ExecuteReader()
            ' Taken before the Preparado filter, so three rows that all have Preparado = 1 give
            ' EsValida True and Count 0.
            aValida = dr.HasRows()
            If dr.HasRows() Then
                While dr.Read()
                    ' Numeric columns go through ToString before Convert.ToInt32, so an empty or
                    ' non-numeric value throws here.
                    If Convert.ToInt32(dr("Preparado")) = 0 Then
                        Call Me.Add(Convert.ToInt32(dr("Codigo").ToString), _
                        Convert.ToInt32(dr("Num_Linea").ToString), _
                        Convert.ToInt32(dr("Cod_Articulo").ToString), _
                        dr("Nombre").ToString, _
                        Convert.ToInt32(dr("Unidades").ToString), _
                        Convert.ToInt32(dr("CualidadX").ToString), _
                        Convert.ToInt32(dr("CualidadY").ToString), _
                        dr("Cod_Barras").ToString, _
                        dr("Referencia").ToString, _
                        dr("Ubic1").ToString, _
                        dr("Ubic2").ToString, _
                        dr("Ubic3").ToString, _
                        dr("Ubic4").ToString, _
                        dr("Ubic5").ToString, _
                        Convert.ToInt32(dr("Cliente").ToString))
                    End If
                End While
            End If
            Return True

        Catch se As SQLiteException

            MsgBox(se.Message, MsgBoxStyle.Critical, "Prefactura_Lineas")
        Finally
            If dr IsNot Nothing Then
                If dr.IsClosed = False Then
                    dr.Close()
                End If
                dr.Dispose()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Private, so the list only ever holds Linea objects built by Cargar.
    ''' </summary>
    Private Sub Add(ByVal pCodigo As Integer, _
                    ByVal pNumLinea As Integer, _
                    ByVal pCodArticulo As Integer, _
                    ByVal pNombre As String, _
                    ByVal pUnidades As Integer, _
                    ByVal pPropX As Integer, _
                    ByVal pPropY As Integer, _
                    ByVal pCodBarra As String, _
                    ByVal pReferencia As String, _
                    ByVal pUbic1 As String, _
                    ByVal pUbic2 As String, _
                    ByVal pUbic3 As String, _
                    ByVal pUbic4 As String, _
                    ByVal pUbic5 As String, _
                    ByVal pCliente As Integer)
        Dim ln As New Linea
        ln.Codigo = pCodigo
        ln.NumLinea = pNumLinea
        ln.CodigoArticulo = pCodArticulo
        ln.NombreArticulo = pNombre
        ln.Unidades = pUnidades
        ln.CualidadX = pPropX
        ln.CualidadY = pPropY
        ln.Ubic1 = pUbic1
        ln.Ubic2 = pUbic2
        ln.Ubic3 = pUbic3
        ln.Ubic4 = pUbic4
        ln.Ubic5 = pUbic5
        ln.CodigoBarra = pCodBarra
        ln.Referencia = pReferencia
        ln.Cliente = pCliente

        Me.List.Add(ln)
    End Sub

    Default Public ReadOnly Property Item(ByVal index As Integer) As Linea
        Get
            ' TryCast yields Nothing for an element that is not a Linea; an index outside 0 to
            ' Count - 1 throws from the underlying list.
            Return TryCast(Me.List(index), Linea)
        End Get
    End Property

    ''' <summary>
    ''' The serial and the five location strings are bound as parameters, while the numeric keys and
    ''' UnidadesServidas are written into the SQL text; UnidadesServidas fills the Pedido column.
    ''' </summary>
    Public Function GuardarCaptura(ByVal serial As String, ByVal linea As Linea) As Boolean

        Dim cmd As SQLiteCommand = Nothing
        Try
            Dim str_SQL As String _
                = "INSERT INTO Cap_Prefacturas_Clientes (Terminal, Codigo, Num_Linea, Cod_Articulo, Pedido, Ubic1, Ubic2, Ubic3, Ubic4, Ubic5) " _
                & "VALUES (" _
                & "@Terminal, " _
                & linea.Codigo & ", " _
                & linea.NumLinea & ", " _
                & linea.CodigoArticulo & ", " _
                & linea.UnidadesServidas & ", " _
                & "@Ubic1, " _
                & "@Ubic2, " _
                & "@Ubic3, " _
                & "@Ubic4, " _
                & "@Ubic5)"
            ' Captures are written through conAlrivan, while the source lines are read and
            ' updated through conAlrivanM.
            cmd = New SQLiteCommand(str_SQL, conAlrivan)
            cmd.Parameters.AddWithValue("@Terminal", serial)
            cmd.Parameters.AddWithValue("@Ubic1", linea.Ubic1)
            cmd.Parameters.AddWithValue("@Ubic2", linea.Ubic2)
            cmd.Parameters.AddWithValue("@Ubic3", linea.Ubic3)
            cmd.Parameters.AddWithValue("@Ubic4", linea.Ubic4)
            cmd.Parameters.AddWithValue("@Ubic5", linea.Ubic5)
            ' The line is marked prepared only after the insert adds a row, and this call's result is
            ' ignored, so the returned value reports only the insert.
            If cmd.ExecuteNonQuery > 0 Then
                Call Me.ActualizarPreparado(linea)
                Return True
            End If
            Return False

        Catch se As SQLiteException
            ' The line is not marked prepared here, so a later Cargar returns it again.
            MsgBox(se.Message, MsgBoxStyle.Critical, "Prefactura_GuardarCap")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Counts capture rows matching code, line number and article, returning True for a nonzero
    ''' count and the default False when the query fails.
    ''' </summary>
    Private Function ChequearCapturado(ByVal pCodigo As Integer,
                                          ByVal pNumLinea As Integer,
                                          ByVal pCodArticulo As Integer) As Boolean
        Dim cmd As SQLiteCommand = Nothing
        Dim dr As SQLiteDataReader = Nothing
        Try
            Dim str_SQL As String = "SELECT COUNT(*) AS Cantidad" & _
            " FROM Cap_Prefacturas_Clientes l" & _
            " WHERE l.Codigo = " & pCodigo & _
            " AND l.Num_Linea = " & pNumLinea & _
            " AND l.Cod_Articulo = " & pCodArticulo

            cmd = New SQLiteCommand(str_SQL, conAlrivan)
            dr = cmd.ExecuteReader()
            If dr.HasRows Then
                While dr.Read
                    Return (Convert.ToInt32(dr("Cantidad").ToString) <> 0)
                End While
            End If
        Catch se As SQLiteException
            MsgBox(se.Message, MsgBoxStyle.Critical, "Prefactura_ChequearCap")
        Finally
            If dr IsNot Nothing Then
                If dr.IsClosed = False Then
                    dr.Close()
                End If
                dr.Dispose()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Identifies the source row by code, line number and article, and returns True when at least
    ''' one row changed.
    ''' </summary>
    Private Function ActualizarPreparado(ByVal linea As Linea) As Boolean
        Dim cmd As SQLiteCommand = Nothing
        Try
            Dim str_SQL As String = "UPDATE Prefacturas_Clientes SET Preparado = 1" &
                                    " WHERE Codigo = " & linea.Codigo &
                                    " AND Num_Linea = " & linea.NumLinea &
                                    " AND Cod_Articulo = " & linea.CodigoArticulo

            cmd = New SQLiteCommand(str_SQL, conAlrivanM)
            Return (cmd.ExecuteNonQuery > 0)

        Catch se As SQLiteException
            MsgBox(se.Message, MsgBoxStyle.Critical, "Prefactura_ActualizarPrep")
            Return False
        End Try
    End Function
End Class
End Namespace
