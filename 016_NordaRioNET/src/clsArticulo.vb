Imports System.Data.SQLite

''' <summary>
''' Article record filled from the Articulos tables; the Cargar overloads resolve a code or a
''' scanned string to Codigo, then load Nombre.
''' </summary>
Public Class clsArticulo

#Region "Propiedades"
    Public Codigo As Integer
    Public Nombre As String
#End Region

#Region "Metodos y funciones publicas"
    Public Function Cargar() As Boolean
        Return Cargar(Me.Codigo)
    End Function
    ''' <summary>
    ''' Looks up Nombre by article code. With no row it returns False, with Nombre left Nothing and
    ''' Codigo unchanged. On a SQLite error it shows the message and returns False.
    ''' </summary>
    Public Function Cargar(ByVal codigo As Integer) As Boolean
        Dim mComando As SQLiteCommand = Nothing
        Dim mLector As SQLiteDataReader = Nothing
        Cargar = False
        Me.Nombre = Nothing
        Try
            mComando = New SQLiteCommand("SELECT Nombre " & _
              " FROM Articulos WHERE Cod_Articulo =" & codigo, conAlrivanM)
            mLector = mComando.ExecuteReader
            If mLector.Read Then
                Me.Codigo = codigo
                Me.Nombre = mLector("Nombre").ToString
                Cargar = True
            End If
        Catch ex As SQLiteException
            MessageBox.Show("clsArticulo::Cargar" & vbCr & ex.Message, "NordaRio.NET", MessageBoxButtons.OK, MessageBoxIcon.Hand, MessageBoxDefaultButton.Button1)
        Finally
            ' The reader is closed before the command is disposed; the null checks cover a failure
            ' before either was created.
            If mLector IsNot Nothing Then mLector.Close()
            If mLector IsNot Nothing Then mLector.Dispose()
            If mComando IsNot Nothing Then mComando.Dispose()
        End Try
    End Function
    ''' <summary>
    ''' Resolves a scanned string to an article code. Strings longer than six characters,
    ''' non-numeric strings, and strings starting with a minus go through the barcode table. Short
    ''' numeric strings such as "12345" become Codigo 12345 directly.
    ''' </summary>
    Public Function Cargar(ByVal ean As String) As Boolean
        Dim bmedidor As Boolean
        Dim mComando As SQLiteCommand = Nothing
        Dim mLector As SQLiteDataReader = Nothing
        Cargar = False
        Me.Codigo = Nothing
        Me.Nombre = Nothing
        If ean.Length > 6 Or Not IsNumeric(ean) Or Left(ean, 1) = "-" Then
            Try
                ' A leading minus, as in "-123", is stripped, and the flag makes the article-code
                ' fallback below be skipped.
                If Left(ean, 1) = "-" Then
                    ean = ean.Substring(1)
                    bmedidor = True
                Else
                    bmedidor = False
                End If
                mComando = New SQLiteCommand("SELECT Cod_Articulo FROM Articulos_CBarras WHERE Cod_Barras = @ean", conAlrivanM)
                mComando.Parameters.AddWithValue("@ean", ean)
                mLector = mComando.ExecuteReader
                If mLector.Read Then
                    Me.Codigo = CInt(mLector("Cod_Articulo"))
                End If
                ' The first reader must be closed before the same command runs again.
                mLector.Close()
                ' Only when no barcode matched (Codigo still 0) and the string is a long number is
                ' the same @ean value tried as an article code.
                If Me.Codigo = 0 And ean.Length > 6 And IsNumeric(ean) And Not bmedidor Then
                    mComando.CommandText = "SELECT Cod_Articulo FROM Articulos WHERE Cod_Articulo=@ean"
                    mLector = mComando.ExecuteReader
                    If mLector.Read Then
                        Me.Codigo = CInt(mLector("Cod_Articulo"))
                    End If
                    mLector.Close()
                    ean = Nothing
                End If
                mLector.Dispose()
                mComando.Dispose()
            Catch ex As SQLiteException
                MessageBox.Show("clsArticulo::Cargar" & vbCr & ex.Message, "NordaRio.NET", MessageBoxButtons.OK, MessageBoxIcon.Hand, MessageBoxDefaultButton.Button1)
            Finally
                If mLector IsNot Nothing AndAlso mLector.IsClosed = False Then mLector.Close()
                If mLector IsNot Nothing Then mLector.Dispose()
                If mComando IsNot Nothing Then mComando.Dispose()
            End Try
        Else
            Me.Codigo = Val(ean)
        End If
        ' Whatever code was resolved is passed to the code overload, which sets the result and
        ' Nombre; this includes 0 when nothing matched.
        Return Me.Cargar(Me.Codigo)
    End Function
#End Region


End Class
