' Loads one article from the Articulos table through modMain.conTisaM, by internal code, by
' scanned or typed text, or by a supplier barcode. The string overload and the supplier overload
' only work out an article code. They then hand it to Cargar(Integer), which fills the fields from
' the first matching row. On failure, Nombre and EAN are left Nothing and False is returned, while
' the other fields keep their earlier values.
Imports Tisa.SQLite

Public Class clsArticulo
    Public Codigo As Integer
    Public Nombre As String
    Public EAN As String
    Public Pvp As Decimal
    Public UMedida As Short
    Public Medida As Decimal
    Public ControlCaducidad As Boolean
    Public Baja As Boolean
    Public Bloqueo As Boolean
    Public Proveedor As Integer
    Public UxCaja As Integer
    Public Stock As Decimal

    Public Sub New()
    End Sub
    Public Function Cargar() As Boolean
        Return Cargar(Me.Codigo)
    End Function
    ''' <summary>
    ''' Returns True only when a row matches. Database errors are shown in a message box and give
    ''' False instead of propagating.
    ''' </summary>
    Public Function Cargar(ByVal codigo As Integer) As Boolean
        Dim blnOk As Boolean = False
        Dim dt As DataTable
        Dim sSQL As String

        Me.Nombre = Nothing
        Me.EAN = Nothing

        Try
            sSQL = "SELECT * FROM Articulos WHERE Codigo =" & codigo
            dt = modMain.conTisaM.ExecuteQuery(sSQL)
            If dt.Rows.Count > 0 Then
                Me.Codigo = codigo
                Me.Nombre = dt.Rows(0).Item("Nombre")
                Me.UMedida = dt.Rows(0).Item("UMedida")
                Me.ControlCaducidad = dt.Rows(0).Item("Control_Caducidad")
                ' An article counts as withdrawn when MotivoBaja is above zero: 3 gives Baja True,
                ' 0 gives False.
                Me.Baja = CInt(dt.Rows(0).Item("MotivoBaja")) > 0
                Me.Bloqueo = dt.Rows(0).Item("Bloqueo")
                Me.Proveedor = dt.Rows(0).Item("Cod_Prov")
                Me.UxCaja = dt.Rows(0).Item("UxCaja")
                Me.Stock = dt.Rows(0).Item("Stock")
                Me.Pvp = dt.Rows(0).Item("Pvp")
                ' A positive PvpP replaces the normal price: Pvp 2.50 with PvpP 1.99 loads 1.99,
                ' and PvpP 0 keeps 2.50.
                If CDec(dt.Rows(0).Item("PvpP")) > 0 Then Me.Pvp = dt.Rows(0).Item("PvpP")
                ' Medida holds the weight when Peso is non-zero, otherwise the volume.
                If CDec(dt.Rows(0).Item("Peso")) = 0 Then
                    Me.Medida = dt.Rows(0).Item("Volumen")
                Else
                    Me.Medida = dt.Rows(0).Item("Peso")
                End If
                blnOk = True
            End If
        Catch se As Tisa.SQLite.SQLiteException
            MsgBox(se.Message, MsgBoxStyle.Critical, "clsArticulo::Cargar")
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "clsArticulo::Cargar")
        Finally
            dt = Nothing
        End Try

        Return blnOk
    End Function
    Public Function Cargar(ByVal ean As String) As Boolean
        Dim blnOk As Boolean = False
        Dim dt As DataTable
        Dim sSQL As String
        Dim ExceptionFlag As Boolean

        ' Codigo starts at 0 so that 0 means nothing was resolved. Text longer than six
        ' characters, non-numeric text, or text starting with "-" is treated as a barcode.
        ' Anything else, such as "12345", is read straight as article code 12345 by Val.
        Me.Codigo = 0
        Me.Nombre = Nothing
        Me.EAN = Nothing

        'busca codigo de barras
        If ean.Length > 6 Or Not IsNumeric(ean) Or Left(ean, 1) = "-" Then
            Try
                'busca codigo de barras
                If Left(ean, 1) = "-" Then
                    ean = ean.Substring(1, ean.Length - 1)
                    ' A leading "-" forces a barcode-only lookup: "-12345" searches barcode
                    ' "12345" and never falls back to the article code.
                    ExceptionFlag = True
                Else
                    ExceptionFlag = False
                End If

                sSQL = "SELECT Cod_Articulo FROM Articulos_CBarras WHERE Cod_Barras ='" & ean.Replace("'", "''") & "'"
                dt = modMain.conTisaM.ExecuteQuery(sSQL)
                If dt.Rows.Count > 0 Then
                    Me.Codigo = dt.Rows(0).Item("Cod_Articulo")
                    dt = Nothing
                End If


                ' An unmatched numeric text longer than six digits, such as "1234567", is retried
                ' as an article code. If it matches, EAN is cleared because the text was not a
                ' barcode.
                If Me.Codigo = 0 And ean.Length > 6 And IsNumeric(ean) And Not ExceptionFlag Then

                    'busca cod articulo
                    sSQL = "SELECT Codigo FROM Articulos WHERE Codigo=" & ean
                    dt = modMain.conTisaM.ExecuteQuery(sSQL)
                    If dt.Rows.Count > 0 Then
                        Me.Codigo = dt.Rows(0).Item("Codigo")
                        ean = Nothing
                    End If
                End If

            Catch se As Tisa.SQLite.SQLiteException
                ' Only SQLite errors are caught here; any other exception reaches the caller.
                MsgBox(se.Message, MsgBoxStyle.Critical, "clsArticulo::Cargar")
            Finally
                dt = Nothing
            End Try
            Me.EAN = ean
        Else
            Me.Codigo = Val(ean)
        End If

        ' Cargar(Integer) resets EAN to Nothing, so the resolved barcode is saved and restored
        ' around the call.
        Dim sEAN As String = Me.EAN
        blnOk = Cargar(Me.Codigo)
        Me.EAN = sEAN

        Return blnOk
    End Function

    ''' <summary>
    ''' Maps a supplier's own barcode through EANChkProv to the internal barcode and then to the
    ''' article. It loads only when a code was found, and leaves EAN as Nothing.
    ''' </summary>
    Public Function CargarEANProv(ByVal ean As String) As Boolean
        Dim blnOk As Boolean = False
        Dim dt As DataTable
        Dim sSQL As String
        Me.Codigo = 0
        Me.Nombre = Nothing
        Me.EAN = Nothing

        Try
            'busca codigo de barras
            sSQL = "SELECT b.Cod_Articulo FROM EANChkProv a INNER JOIN Articulos_CBarras b ON a.Cod_Barras = " & _
                    "b.Cod_Barras WHERE a.EANProv = '" & ean.Replace("'", "''") & "'"
            dt = modMain.conTisaM.ExecuteQuery(sSQL)
            If dt.Rows.Count > 0 Then
                Me.Codigo = dt.Rows(0).Item("Cod_Articulo")
                dt = Nothing
            End If

        Catch se As Tisa.SQLite.SQLiteException
            MsgBox(se.Message, MsgBoxStyle.Critical, "clsArticulo::Cargar")
        Finally
            dt = Nothing
        End Try

        If Me.Codigo > 0 Then blnOk = Cargar(Me.Codigo)

        Return blnOk
    End Function
End Class
