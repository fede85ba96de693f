' Works out which article a typed code, a scanned barcode, a scale label or a supplier reference
' stands for, then fills the public fields from its Articulos row. Each string overload of Cargar
' only settles Codigo, plus EAN and TipoBalanza for scale labels, and then calls Cargar(codigo),
' which reads the row and derives price, measure and scale quantities. That final step decodes
' scale labels from EAN and TipoBalanza, so for those labels a string overload has to run first.
' CodigoBalanza is the shared test that tags a 13-digit code as a scale label. PertenceAlProveedor
' and CargarRef query supplier references for the Codigo already loaded.
Imports System.Data.SQLite

Public Class clsArticulo

    Public Codigo As Integer
    Public Nombre As String
    Public EAN As String
    ''' <summary>
    ''' Effective selling price: after a load it holds PvpP when that is above zero, otherwise Pvp.
    ''' PvpFicha and PvpFichaPromo keep both stored values.
    ''' </summary>
    Public Pvp As Decimal
    Public UMedida As Short
    Public Medida As Decimal
    Public ControlCaducidad As Boolean
    Public Baja As Boolean
    Public Bloqueo As Boolean
    Public Proveedor As Integer
    Public UxCaja As Integer
    Public Stock As Decimal
    Public DiasCadCompras As Integer
    Public InvAsignado As Boolean
    ''' <summary>
    ''' Set from Valor2 by CodigoBalanza and reset to 0 by the string overloads. Cargar(codigo)
    ''' reads it to decide whether EAN carries a weight or an amount.
    ''' </summary>
    Public TipoBalanza As Integer
    Public TipoReposicion As Integer
    Public UnidadesBalanza As Decimal
    Public ControlLotes As Boolean
    Public ImporteBal As Decimal
    Public PesoBal As Decimal
    Public EsProm As Boolean
    Public PvpFicha As Decimal
    Public PvpFichaPromo As Decimal

    ''' <summary>
    ''' Units per barcode, read from Articulos_CBarras by Cargar(ean). When it is above 1 it
    ''' replaces UxCaja. Only Cargar(ean) resets it, so other overloads see the last value it set.
    ''' </summary>
    Dim UnidadesEAN As Integer = 0

    Public Function Cargar() As Boolean
        Return Me.Cargar(Codigo)
    End Function

    ''' <summary>
    ''' Returns True only when the Articulos row exists. On a miss, Nombre is left Nothing while
    ''' other fields keep earlier values. A SQLite error is shown in a message box and gives False.
    ''' </summary>
    Public Function Cargar(ByVal codigo As Integer) As Boolean
        Dim SQL As String
        Dim cmd As SQLite.SQLiteCommand = Nothing
        Dim Preciokilo As Decimal
        Dim Lector As SQLiteDataReader = Nothing

        ' Valores por defecto
        Cargar = False
        Me.Nombre = Nothing

        ' A scale label's EAN must survive, because the Select Case below takes its digits 8 to
        ' 12.
        If TipoBalanza = 0 Then Me.EAN = Nothing
        Try
            SQL = "SELECT Nombre, UMedida, Volumen, Peso, Pvp, PvpP, Control_Caducidad, " & _
                "MotivoBaja, Bloqueo, Cod_Prov, UxCaja, Stock, DiasCadCompras, " & _
                "InvAsignado, TipoRep, Control_Lotes " & _
                "FROM Articulos WHERE Codigo =" & codigo

            cmd = New SQLite.SQLiteCommand(SQL, conAlrivanM)

            Lector = cmd.ExecuteReader()
            If Lector.Read Then
                Codigo = codigo
                Nombre = Lector("Nombre").ToString
                UMedida = CShort(Lector("UMedida"))
                ControlCaducidad = CBool(Lector("Control_Caducidad"))
                ControlLotes = CBool(Lector("Control_Lotes"))
                ' Any MotivoBaja above zero marks the article as withdrawn.
                Baja = (CInt(Lector("MotivoBaja")) > 0)
                Bloqueo = CBool(Lector("Bloqueo"))
                Proveedor = CInt(Lector("Cod_Prov"))
                ' A barcode row with Unidades 12 gives UxCaja 12. A value of 0 or 1 falls back to
                ' the article's own UxCaja.
                If UnidadesEAN > 1 Then
                    UxCaja = UnidadesEAN
                Else
                    UxCaja = CInt(Lector("UxCaja"))
                End If
                Stock = CDec(Lector("Stock"))
                Pvp = CDec(Lector("Pvp"))
                DiasCadCompras = CInt(Lector("DiasCadCompras"))
                InvAsignado = CBool(Lector("InvAsignado"))

                TipoReposicion = CInt(Lector("TipoRep"))

                'Verificar si es promocional
                EsProm = False
                ' Example: Pvp 2.50 and PvpP 1.99 give EsProm True and Pvp 1.99. PvpP 0 leaves Pvp
                ' at 2.50.
                If CDec(Lector("PvpP")) > 0 Then
                    EsProm = True
                    Pvp = CDec(Lector("PvpP"))
                End If

                PvpFicha = CDec(Lector("Pvp"))
                PvpFichaPromo = CDec(Lector("PvpP"))


                ' Este algoritmo sólo es válido si el artículo vendido
                ' por volumen. A partir de 17-01-2006 se vende por peso, por 
                ' lo que el tratamiento posterior será diferente

                If CDec(Lector("Peso")) = 0 Then
                    ' Volumen is used only when Peso is zero; otherwise Peso takes precedence.
                    Medida = CDec(Lector("Volumen"))
                Else
                    Medida = CDec(Lector("Peso"))
                End If

                ' Five digits at Substring(7, 5) carry the label value. In the first group they
                ' are thousandths, so 01250 gives PesoBal and UnidadesBalanza 1.25. In the second
                ' group they are hundredths, so 00375 gives ImporteBal 3.75. Any other
                ' TipoBalanza, including 0, skips this block.
                Select Case TipoBalanza
                    Case enumTipoRef.Balanza, enumTipoRef.Balanza_CBCCRD, enumTipoRef.Balanza_ICCP
                        ' cargamos las unidades
                        UnidadesBalanza = CDec(Me.EAN.Substring(7, 5)) / 1000
                        PesoBal = CDec(Me.EAN.Substring(7, 5)) / 1000
                        ImporteBal = 0

                    Case enumTipoRef.Balanza_IB, enumTipoRef.Balanza_CBCI, enumTipoRef.Balanza_IBPVP
                        Preciokilo = CDec(Me.EAN.Substring(7, 5)) / 100
                        'cargamos el importe
                        PesoBal = 0
                        ImporteBal = CDec(Me.EAN.Substring(7, 5)) / 100

                        If Pvp = 0 Then
                            ' No dividir por cero
                            ' No es normal que llegue por dentro porque antes se 
                            ' habrá hecho el 'control de precis'
                            UnidadesBalanza = 1
                        Else
                            ' Quantity is the amount divided by the unit price, rounded to 3
                            ' decimals: 3.75 / 2.50 = 1.5. Pvp is already the promotional price
                            ' here when one exists.
                            UnidadesBalanza = Math.Round(Preciokilo / Pvp, 3)
                        End If

                End Select
                Cargar = True
            End If

        Catch exSQL As System.Data.SQLite.SQLiteException
            MsgBox(exSQL.Message, MsgBoxStyle.Critical, "clsArticulo::Cargar")
        Finally
            Lector.Close()
            Lector.Dispose()
            cmd.Dispose()

        End Try
    End Function

    ''' <summary>
    ''' Resolves a string to Codigo and returns the result of Cargar(codigo). A leading dot means a
    ''' supplier reference. Input longer than 6 characters, non-numeric or starting with '-' is
    ''' treated as a barcode. A short number is the article code itself. An empty string leaves
    ''' Codigo 0 for the final load.
    ''' </summary>
    Public Function Cargar(ByVal ean As String) As Boolean
        Dim cmd As SQLiteCommand = Nothing
        Dim lector As SQLiteDataReader = Nothing
        Dim SQL As String

        ' Valores por defecto
        Cargar = False
        Me.Codigo = 0
        Me.Nombre = Nothing
        Me.EAN = Nothing
        Me.TipoBalanza = 0
        Me.UnidadesBalanza = 0
        Me.UnidadesEAN = 0

        ' Aqui debemos controlar que el EAN.Ref no esté en blanco
        If ean <> "" Then

            ' Buscar referencia
            If Mid(ean, 1, 1) = "." Then
                ' A supplier kept in Me.Proveedor from an earlier load narrows the reference
                ' lookup. The dot is removed, so '.AB12' searches 'AB12'.
                Dim Proveedor As String = ""
                If Me.Proveedor > 0 Then
                    Proveedor = " AND Cod_Prov =" & Me.Proveedor
                End If
                SQL = "SELECT Cod_Articulo FROM Articulos_Ref WHERE Ref = @Ref" & Proveedor

                cmd = New SQLiteCommand(SQL, conAlrivanM)
                cmd.Parameters.AddWithValue("@Ref", Mid(ean, 2, Len(ean) - 1))
                lector = cmd.ExecuteReader

                If lector.Read Then
                    Codigo = CInt(lector("Cod_Articulo"))
                End If

                lector.Close()
                lector.Dispose()
                cmd.Dispose()

            ElseIf ean.Length > 6 Or Not IsNumeric(ean) Or Left(ean, 1) = "-" Then
                Try
                    Dim EsTipo3 As Boolean
                    ' A '-' as the second character marks the type-3 form. The first two
                    ' characters are dropped, so 'X-123' searches '123'. Such codes are never
                    ' decoded as scale labels or tried as article codes.
                    If Mid(ean, 2, 1) = "-" Then
                        ean = ean.Substring(2)
                        EsTipo3 = True
                    Else
                        EsTipo3 = False
                    End If

                    SQL = "SELECT Cod_Articulo, Unidades FROM Articulos_CBarras WHERE Cod_Barras = @CodBarras"
                    cmd = New SQLiteCommand(SQL, conAlrivanM)
                    cmd.Parameters.AddWithValue("@CodBarras", ean)
                    lector = cmd.ExecuteReader

                    ' A direct barcode match sets Codigo and UnidadesEAN. A valid scale label
                    ' below can still override Codigo.
                    If lector.Read Then
                        Codigo = CInt(lector("Cod_Articulo"))
                        UnidadesEAN = CInt(lector("Unidades"))
                    End If

                    lector.Close()

                    ' And does not short-circuit, so CodigoBalanza runs for every barcode that
                    ' reaches here and may set TipoBalanza. When the whole test fails, the Else
                    ' branch resets TipoBalanza to 0.
                    If ean.Length = 13 And Not EsTipo3 And CodigoBalanza(ean) Then 'Comprobamos si es un EAN13 y no esta marcado como tipo3
                        'Es un EAN13
                        If clsEAN.Dev_Check(ean.Substring(0, 12), CInt(ean.Substring(12, 1))) Then 'Solo si el checksum es correcto
                            ' Example: 2100123012503. Balanza and Balanza_IB take Substring(2, 5),
                            ' '00123', as code 123. CBCCRD and CBCI look up the first seven digits
                            ' as a barcode. ICCP and IBPVP map those five digits as a PLU through
                            ' Balanzas_Articulos. If the checksum fails, Codigo keeps the direct
                            ' match or 0.
                            Select Case Me.TipoBalanza
                                Case enumTipoRef.Balanza, enumTipoRef.Balanza_IB
                                    Codigo = CInt(ean.Substring(2, 5))
                                Case enumTipoRef.Balanza_CBCCRD, enumTipoRef.Balanza_CBCI
                                    SQL = "SELECT Cod_Articulo FROM Articulos_CBarras WHERE Cod_Barras = @CodBarras"
                                    cmd = New SQLiteCommand(SQL, conAlrivanM)
                                    cmd.Parameters.AddWithValue("@CodBarras", ean.Substring(0, 7))
                                    lector = cmd.ExecuteReader

                                    If lector.Read Then
                                        Codigo = CInt(lector("Cod_Articulo"))
                                    End If

                                    lector.Close()
                                Case enumTipoRef.Balanza_ICCP, enumTipoRef.Balanza_IBPVP
                                    'Comprobamos si es un aartículo de peso fijo
                                    SQL = "SELECT Cod_Articulo FROM Balanzas_Articulos WHERE PLU =" & CInt(ean.Substring(2, 5))
                                    cmd = New SQLiteCommand(SQL, conAlrivanM)
                                    lector = cmd.ExecuteReader

                                    If lector.Read Then
                                        Codigo = CInt(lector("Cod_Articulo"))
                                    End If

                                    lector.Close()
                            End Select
                        End If

                    Else
                        Me.TipoBalanza = 0
                        'No es UN EAN 13 Comprobamos si pude ser un EAN stantard
                        If Me.Codigo = 0 And ean.Length > 6 And IsNumeric(ean) And Not EsTipo3 Then   'is an EAN 8, or 12. Search in Articulos Table

                            SQL = "SELECT Codigo FROM Articulos WHERE Codigo=" & ean

                            cmd.CommandText = SQL
                            lector = cmd.ExecuteReader
                            If lector.Read Then Codigo = CInt(lector("Codigo"))

                            lector.Close()

                            ean = Nothing
                        End If

                    End If

                    lector.Dispose()
                    cmd.Dispose()

                Catch exSQL As System.Data.SQLite.SQLiteException
                    MsgBox(exSQL.Message, MsgBoxStyle.Critical, "clsArticulo::Cargar")

                Finally
                    If lector IsNot Nothing AndAlso Not lector.IsClosed() Then
                        lector.Close()
                    End If
                    If lector IsNot Nothing Then lector.Dispose()
                    cmd.Dispose()

                End Try


                ' EAN keeps the barcode without any type-3 prefix, so Cargar(codigo) can read
                ' scale digits from it.
                EAN = ean
            Else
                ' A short numeric input is parsed by Val, so '123' gives code 123.
                Codigo = CType(Val(ean), Integer)
            End If
        End If

        ' An input that resolved to nothing arrives here with Codigo 0, and the result is whatever
        ' the load of that code returns.
        Cargar = Me.Cargar(Me.Codigo)
    End Function

    ''' <summary>
    ''' Tries own barcodes first, then competitor barcodes. bolArtPropio is set True only when the
    ''' first attempt succeeds; otherwise it keeps the caller's value. Each attempt resets the
    ''' instance, so the fields show the attempt that ran last.
    ''' </summary>
    Public Function CargarArtSondeo(ByVal ean As String, ByRef bolArtPropio As Boolean) As Boolean

        If Me.Cargar(ean, True) = False Then  'True: Artículo Propio
            If Me.Cargar(ean, False) = False Then   'False: Artículo de la Competencia
                Return False
            Else
                Return True
            End If
        Else
            bolArtPropio = True
            Return True
        End If


    End Function

    ''' <summary>
    ''' Resolves like Cargar(ean), except that it has no dot-reference branch and does not read or
    ''' reset UnidadesEAN. The barcode table follows bolArtPropio, and only own articles fall back
    ''' to code-as-number.
    ''' </summary>
    Public Function Cargar(ByVal ean As String, ByVal bolArtPropio As Boolean) As Boolean
        Dim cmd As SQLiteCommand = Nothing
        Dim lector As SQLiteDataReader = Nothing
        Dim SQL As String

        ' Valores por defecto
        Cargar = False
        Me.Codigo = 0
        Me.Nombre = Nothing
            Me.EAN = Nothing
            Me.TipoBalanza = 0
            Me.UnidadesBalanza = 0

            If bolArtPropio = True Then
                SQL = "SELECT Cod_Articulo FROM Articulos_CBarras WHERE Cod_Barras = @CodBarras"
            Else
                SQL = "SELECT Cod_Articulo FROM Articulos_CBarras_Competencia WHERE Cod_Barras = @CodBarras"
            End If
            ' The barcode query uses the input as given, before any type-3 prefix is removed.
            ' Scale detection and EAN use the stripped value.
            Dim codBarras As String = ean


                'Aguas abajo se comprueba si este código pertenece a una balanza

                If ean.Length > 6 Or Not IsNumeric(ean) Or Left(ean, 1) = "-" Then
                Try
                    Dim EsTipo3 As Boolean
                        If Mid(ean, 2, 1) = "-" Then
                            ean = ean.Substring(2)
                            EsTipo3 = True
                        Else
                            EsTipo3 = False
                        End If

                        cmd = New SQLiteCommand(SQL, conAlrivanM)
                        cmd.Parameters.AddWithValue("@CodBarras", codBarras)
                        lector = cmd.ExecuteReader

                        If lector.Read Then
                            Codigo = CInt(lector("Cod_Articulo"))
                        End If

                        lector.Close()

                        If ean.Length = 13 And Not EsTipo3 And CodigoBalanza(ean) Then 'Comprobamos si es un EAN13 y no esta marcado como tipo3
                            'Es un EAN13
                            If clsEAN.Dev_Check(ean.Substring(0, 12), CInt(ean.Substring(12, 1))) Then 'Solo si el checksum es correcto
                                Select Case Me.TipoBalanza
                                Case enumTipoRef.Balanza, enumTipoRef.Balanza_IB
                                    Codigo = CInt(ean.Substring(2, 5))

                                Case enumTipoRef.Balanza_CBCCRD, enumTipoRef.Balanza_CBCI
                                    SQL = "SELECT Cod_Articulo FROM Articulos_CBarras WHERE Cod_Barras = @CodBarras"
                                    cmd = New SQLiteCommand(SQL, conAlrivanM)
                                    cmd.Parameters.AddWithValue("@CodBarras", ean.Substring(0, 7))
                                    lector = cmd.ExecuteReader

                                    If lector.Read Then
                                        Codigo = CInt(lector("Cod_Articulo"))
                                    End If

                                    lector.Close()

                                Case enumTipoRef.Balanza_ICCP, enumTipoRef.Balanza_IBPVP
                                    'Comprobamos si es un aartículo de peso fijo
                                    SQL = "SELECT Cod_Articulo FROM Balanzas_Articulos WHERE PLU =" & CInt(ean.Substring(2, 5))
                                    cmd = New SQLiteCommand(SQL, conAlrivanM)
                                    lector = cmd.ExecuteReader

                                    If lector.Read Then
                                        Codigo = CInt(lector("Cod_Articulo"))
                                    End If

                                    lector.Close()

                                End Select
                            End If
                    Else
                            Me.TipoBalanza = 0
                            'No es UN EAN 13 Comprobamos si pude ser un EAN stantard
                            If Me.Codigo = 0 And ean.Length > 6 And IsNumeric(ean) And Not EsTipo3 And bolArtPropio = True Then   'is an EAN 8, or 12. Search in Articulos Table

                                SQL = "SELECT Codigo FROM Articulos WHERE Codigo=" & ean

                                cmd.CommandText = SQL
                                lector = cmd.ExecuteReader
                                If lector.Read Then Codigo = CInt(lector("Codigo"))

                                lector.Close()

                                ean = Nothing
                            End If

                        End If

                        lector.Dispose()
                        cmd.Dispose()

                    Catch exSQL As System.Data.SQLite.SQLiteException
                        MsgBox(exSQL.Message, MsgBoxStyle.Critical, "clsArticulo::Cargar")

                    Finally
                        If lector IsNot Nothing AndAlso Not lector.IsClosed() Then
                            lector.Close()
                        End If
                        If lector IsNot Nothing Then lector.Dispose()
                        cmd.Dispose()

                    End Try


                EAN = ean
                Else
                    Codigo = CInt(Val(ean))
                End If

            Cargar = Me.Cargar(Me.Codigo)

    End Function

    ''' <summary>
    ''' Returns True when Articulos_Ref links the loaded Codigo to Cod_Proveedor. A NULL or empty
    ''' first column counts as no link. Codigo must already be set.
    ''' </summary>
    Public Function PertenceAlProveedor(ByVal Cod_Proveedor As Integer) As Boolean

        Dim cmd As SQLiteCommand = Nothing
        Dim Ref
        Dim sSQL As String

        PertenceAlProveedor = False

        Try
            sSQL = "SELECT Cod_Articulo FROM Articulos_Ref " & _
                    "WHERE Cod_Articulo =" & Codigo & _
                    " AND Cod_Prov = " & Cod_Proveedor

            cmd = New SQLiteCommand(sSQL, conAlrivanM)
            Ref = cmd.ExecuteScalar

            If Ref Is Nothing OrElse Ref.ToString = "" Then
                PertenceAlProveedor = False
            Else
                PertenceAlProveedor = True
            End If

            cmd.Dispose()

        Catch exSQL As System.Data.SQLite.SQLiteException
            MsgBox(exSQL.Message, MsgBoxStyle.Critical, "clsArticulo::Cargar")

        Finally
            cmd.Dispose()

        End Try

    End Function

    ''' <summary>
    ''' With Cod_Proveedor 0, returns the reference of the row flagged Principal = 1; otherwise
    ''' returns the first reference for that supplier. Gives an empty string when nothing matches or
    ''' a SQLite error is shown.
    ''' </summary>
    Public Function CargarRef(ByVal Cod_Proveedor As Integer) As String

        Dim cmd As SQLiteCommand = Nothing
        Dim Lector As SQLiteDataReader = Nothing
        Dim sSQL As String

        CargarRef = String.Empty

        Try
            If Cod_Proveedor = 0 Then
                sSQL = "SELECT Ref FROM Articulos_Ref " & _
                        "WHERE Cod_Articulo =" & Codigo & _
                        " AND Principal = 1 LIMIT 1"
            Else
                sSQL = "SELECT Ref FROM Articulos_Ref " & _
                        "WHERE Cod_Articulo =" & Codigo & _
                        " AND Cod_Prov = " & Cod_Proveedor & _
                        " LIMIT 1"
            End If

            cmd = New SQLiteCommand(sSQL, conAlrivanM)

            Lector = cmd.ExecuteReader

            If Lector.Read Then
                CargarRef = Lector("Ref").ToString
            End If

            Lector.Close()

        Catch exSQL As System.Data.SQLite.SQLiteException
            MsgBox(exSQL.Message, MsgBoxStyle.Critical, "clsArticulo::CargarRef")

        Finally
            Lector.Dispose()
            cmd.Dispose()

        End Try

    End Function

    ''' <summary>
    ''' A code counts as a scale label when its first two characters are numeric and equal Valor in
    ''' a TPV_Parametros row whose Codigo lies between 300 and 320. On a match, TipoBalanza takes
    ''' that row's Valor2 as a side effect, and Cargar(codigo) later decodes the weight or amount
    ''' with it.
    ''' </summary>
    Private Function CodigoBalanza(ByVal ean As String) As Boolean
        Dim lector As SQLiteDataReader = Nothing
        Dim cmd As SQLiteCommand = Nothing

        CodigoBalanza = False

        If Not IsNumeric(Left(ean, 2)) Then
            CodigoBalanza = False

        Else

            Try
                Dim SQL As String = "SELECT Valor2 FROM TPV_Parametros " & _
                                    "WHERE Valor  = '" & Left(ean, 2) & "' " & _
                                    "AND (Codigo BETWEEN 300 AND 320) "
                cmd = New SQLiteCommand(SQL, conAlrivanM)
                lector = cmd.ExecuteReader

                If lector.Read Then
                    Me.TipoBalanza = CInt(lector("Valor2"))
                    CodigoBalanza = True
                Else
                    CodigoBalanza = False
                End If

                lector.Close()
                lector.Dispose()
                cmd.Dispose()

            Catch exSQL As System.Data.SQLite.SQLiteException
                MsgBox(exSQL.Message, MsgBoxStyle.Critical, "clsArticulo::CodigoBalanza")


            Finally
                If lector IsNot Nothing Then lector.Dispose()
                cmd.Dispose()

            End Try
        End If

    End Function

End Class
