' Builds label print jobs as text commands sent over a serial port, and pulls the label contents
' from SQLite. UbicacionDestino stores a warehouse code and five Ubic parts in fields.
' Imp_ArticulosUbicacion later uses those fields both as query filters and as the label heading.
' Each print run calls InicializarImpresion to open a fresh port, then writes a sequence of
' commands, then calls FinalizarImpresion. ImprimirLinea lays article references out ten rows per
' label, and ImprimirEtiqueta ends a label. ImprimirUbic_CodBarras is a separate one-label run
' that takes its five parts as arguments instead of the fields.
Imports System.Drawing.Printing
Imports System.Data.SQLite
Imports System.Runtime.InteropServices
Imports Microsoft.WindowsCE.Forms
Imports System.IO.Ports
Imports System.Timers

Public Class clsImpresoraZebra
    ''' <summary>
    ''' Five parts set only through UbicacionDestino. Row 1 of each label prints them joined with
    ''' dots, and both queries in Imp_ArticulosUbicacion match on them, sending Nothing as an empty
    ''' string.
    ''' </summary>
    Private Ubic1 As String
    Private Ubic2 As String
    Private Ubic3 As String
    Private Ubic4 As String
    Private Ubic5 As String
    ''' <summary>
    ''' Int16 code joined straight into the SQL text as a number. Almacenes must hold a row with
    ''' this Codigo before Imp_ArticulosUbicacion runs.
    ''' </summary>
    Dim Cod_Almacen As Int16
    '=================================================================================================== 
    Public MiSerialPort As SerialPort
    ''' <summary>
    ''' Must be called before Imp_ArticulosUbicacion, which reads these fields instead of taking
    ''' arguments.
    ''' </summary>
    Public Sub UbicacionDestino(ByVal ValorAlmacen As Int16, ByVal ValorUbic1 As String, _
                                ByVal ValorUbic2 As String, ByVal ValorUbic3 As String, _
                                ByVal ValorUbic4 As String, ByVal ValorUbic5 As String)
        Cod_Almacen = ValorAlmacen
        Ubic1 = ValorUbic1
        Ubic2 = ValorUbic2
        Ubic3 = ValorUbic3
        Ubic4 = ValorUbic4
        Ubic5 = ValorUbic5
    End Sub

    ''' <summary>
    ''' Ends the label being built. ImprimirLinea calls it after row 10, and Imp_ArticulosUbicacion
    ''' calls it for a last label with fewer than ten rows.
    ''' </summary>
    Public Sub ImprimirEtiqueta()
        MiSerialPort.WriteLine("FORM")
        MiSerialPort.WriteLine("PRINT")
    End Sub

    Public Function InicializarImpresion() As Boolean
        Dim EstadoImp As Boolean = False
        Dim nombrepuerto As String() = SerialPort.GetPortNames
        'Creo la instancia del puerto
        MiSerialPort = New SerialPort("COM2", 19200, Parity.None, 8, StopBits.One)
        Try
            'Configuro la impresora
            MiSerialPort.Handshake = Handshake.RequestToSendXOnXOff
            ' A read or write that stalls for 500 ms throws. ImprimirLinea and
            ' ImprimirUbic_CodBarras catch that exception and show it.
            MiSerialPort.ReadTimeout = 500
            MiSerialPort.WriteTimeout = 500
            MiSerialPort.Open()
            ' Set to True only when Open succeeds; callers skip all printing otherwise.
            EstadoImp = True

        Catch ex As Exception
            ' On failure the port is closed and the user is told, and the False result makes the
            ' caller skip the whole job.
            MiSerialPort.Close()
            MsgBox("Asegure que la impresora este encendida y dentro del rango del Bluetooth", MsgBoxStyle.Critical)
        End Try
        Return EstadoImp
    End Function

    Public Sub FinalizarImpresion()
        MiSerialPort.Close()
    End Sub

    ''' <summary>
    ''' Fila picks the row on the current label. Row 1 writes the label header, the dotted Ubic
    ''' heading and the first reference. Rows 2 to 9 each add one reference at a fixed position, and
    ''' row 10 adds the last one and prints. Any other value writes nothing. Errors are shown and
    ''' swallowed, so the loop in Imp_ArticulosUbicacion carries on with the next row.
    ''' </summary>
    Public Sub ImprimirLinea(ByVal Fila As Integer, ByVal Cod_Articulo As String)
        Try
            Select Case Fila
                Case 1
                    MiSerialPort.WriteLine("! 0 200 200 1231 1")
                    MiSerialPort.WriteLine("PW 831")
                    MiSerialPort.WriteLine("TONE 0")
                    MiSerialPort.WriteLine("SPEED 5")
                    MiSerialPort.WriteLine("ON-FEED IGNORE")
                    MiSerialPort.WriteLine("NO-PACE")
                    MiSerialPort.WriteLine("BAR-SENSE")
                    MiSerialPort.WriteLine("FORM")
                    ' Ubic fields that are Nothing concatenate as empty text, leaving only the
                    ' dots.
                    MiSerialPort.WriteLine("T ARIAL08.CPF 0 180 1 " & Ubic1 & "." & Ubic2 & "." & Ubic3 & "." & Ubic4 & "." & Ubic5)
                    MiSerialPort.WriteLine("T ARIAL07.CPF 0 19 103 " & Cod_Articulo)
                Case 2
                    MiSerialPort.WriteLine("T ARIAL07.CPF 0 19 214 " & Cod_Articulo)
                Case 3
                    MiSerialPort.WriteLine("T ARIAL07.CPF 0 19 326 " & Cod_Articulo)
                Case 4
                    MiSerialPort.WriteLine("T ARIAL07.CPF 0 19 434 " & Cod_Articulo)
                Case 5
                    MiSerialPort.WriteLine("T ARIAL07.CPF 0 19 549 " & Cod_Articulo)
                Case 6
                    MiSerialPort.WriteLine("T ARIAL07.CPF 0 19 660 " & Cod_Articulo)
                Case 7
                    MiSerialPort.WriteLine("T ARIAL07.CPF 0 19 771 " & Cod_Articulo)
                Case 8
                    MiSerialPort.WriteLine("T ARIAL07.CPF 0 19 883 " & Cod_Articulo)
                Case 9
                    MiSerialPort.WriteLine("T ARIAL07.CPF 0 19 994 " & Cod_Articulo)
                Case 10
                    MiSerialPort.WriteLine("T ARIAL07.CPF 0 19 1105 " & Cod_Articulo)
                    ' A full label of ten references goes out here. The caller's counter then
                    ' wraps to 1, so the next reference opens a new label.
                    ImprimirEtiqueta()
            End Select
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Exception")
        End Try
    End Sub

    ''' <summary>
    ''' Prints every article reference for the stored Ubic parts of warehouse Cod_Almacen, and only
    ''' when that warehouse has ControlUbicacion set. References come from two sources: stock rows
    ''' with Stock_Actual above zero, and articles whose moves into these parts sum above zero. Both
    ''' sources feed one list, which is then printed ten per label.
    ''' </summary>
    Public Sub Imp_ArticulosUbicacion()
        Dim ControlUbic As Boolean
        Dim Comando As SQLiteCommand = Nothing
        Dim ComandoArticulosRef As SQLiteCommand = Nothing
        Dim DtReader As SQLiteDataReader = Nothing
        Dim DtReaderArticulosRef As SQLiteDataReader = Nothing
        Dim Cont_Art As Integer
        Dim strListadoArt As List(Of String) = New List(Of String)

        Cursor.Current = Cursors.WaitCursor 'Pongo el cursor en modo espera

        Dim strSQLControlUbic As String = "SELECT ControlUbicacion FROM Almacenes " & _
                                          "WHERE Codigo = " & Cod_Almacen
        Comando = New SQLiteCommand(strSQLControlUbic, conAlrivanM)
        DtReader = Comando.ExecuteReader()
        ' Assumes a row exists. With no row, Read returns False and the next line throws.
        DtReader.Read()
        ControlUbic = DtReader("ControlUbicacion")
        DtReader.Close()
        DtReader.Dispose()
        Comando.Dispose()

        If ControlUbic = True Then
            'ubic con control de ubic
            If InicializarImpresion() = True Then

                ' The LEFT JOIN keeps stock rows whose article has no principal Ref, and IFNULL
                ' turns those into '- -'.
                Dim strSQLCargarArt As String = "SELECT IFNULL(Ref, '- -') AS Ref FROM Almacen_Articulos_Ubic aau LEFT JOIN Articulos_Ref ar " & _
                                                  " ON ar.Cod_Articulo = aau.Cod_Articulo AND ar.Principal = 1 " & _
                                                  " WHERE aau.Cod_Almacen = " & Cod_Almacen & _
                                                  " AND aau.Ubic1 = @Ubic1 AND aau.Ubic2 = @Ubic2" & _
                                                  " AND aau.Ubic3 = @Ubic3 AND aau.Ubic4 = @Ubic4" & _
                                                  " AND aau.Ubic5 = @Ubic5 AND aau.Stock_Actual > 0 "
                Comando = New SQLiteCommand(strSQLCargarArt, conAlrivanM)
                Comando.Parameters.AddWithValue("@Ubic1", If(Ubic1, ""))
                Comando.Parameters.AddWithValue("@Ubic2", If(Ubic2, ""))
                Comando.Parameters.AddWithValue("@Ubic3", If(Ubic3, ""))
                Comando.Parameters.AddWithValue("@Ubic4", If(Ubic4, ""))
                Comando.Parameters.AddWithValue("@Ubic5", If(Ubic5, ""))
                DtReader = Comando.ExecuteReader()
                ' Row counter passed to ImprimirLinea, running from 1 to 10 and then wrapping.
                Cont_Art = 1
                'Se recorre el listado de articulos con ubicaciones
                While DtReader.Read()
                    If Len(DtReader("Ref")) > 0 Then
                        ' Only the last 14 characters are kept and compared, so two references
                        ' sharing their last 14 characters print once. A '- -' from IFNULL also
                        ' goes through this check, so this loop adds it at most once.
                        If Not strListadoArt.Contains(Right(DtReader("Ref"), 14)) Then
                            strListadoArt.Add(Right(DtReader("Ref"), 14))
                        End If
                    Else
                        ' Reached only for an empty Ref, and added without a duplicate check.
                        strListadoArt.Add("- -")
                    End If
                End While
                DtReader.Close()
                DtReader.Dispose()
                Comando.Dispose()
                'Consulto los articulos con movimientos
                strSQLCargarArt = " SELECT Codigo_Interno FROM Cap_MovUbicaciones " & _
                                      " WHERE Cod_Almacen = " & Cod_Almacen & _
                                      " AND DstUbic1= @Ubic1 AND DstUbic2 = @Ubic2" & _
                                      " AND DstUbic3= @Ubic3 AND DstUbic4 = @Ubic4" & _
                                      " AND DstUbic5 = @Ubic5 GROUP BY Cod_Articulo " & _
                                      " HAVING SUM(Unidades) > 0"
                ' Moves are read through conAlrivan, while the reference lookup below goes
                ' back to conAlrivanM. GROUP BY with HAVING SUM(Unidades) > 0 keeps only
                ' articles whose summed units moved into this location are positive.
                Comando = New SQLiteCommand(strSQLCargarArt, conAlrivan)
                Comando.Parameters.AddWithValue("@Ubic1", If(Ubic1, ""))
                Comando.Parameters.AddWithValue("@Ubic2", If(Ubic2, ""))
                Comando.Parameters.AddWithValue("@Ubic3", If(Ubic3, ""))
                Comando.Parameters.AddWithValue("@Ubic4", If(Ubic4, ""))
                Comando.Parameters.AddWithValue("@Ubic5", If(Ubic5, ""))
                DtReader = Comando.ExecuteReader()
                While DtReader.Read
                    strSQLControlUbic = "SELECT Ref FROM Articulos_Ref WHERE Cod_Articulo = @Cod_Articulo AND Principal = 1"
                    ComandoArticulosRef = New SQLiteCommand(strSQLControlUbic, conAlrivanM)
                    ComandoArticulosRef.Parameters.AddWithValue("@Cod_Articulo", DtReader("Codigo_Interno"))
                    DtReaderArticulosRef = ComandoArticulosRef.ExecuteReader()
                    If DtReaderArticulosRef.Read Then
                        ' Same 14-character trim and duplicate check as the first loop, so an
                        ' article found by both queries is listed once.
                        If Not strListadoArt.Contains(Right(DtReaderArticulosRef("Ref"), 14)) Then
                            strListadoArt.Add(Right(DtReaderArticulosRef("Ref"), 14))
                        End If
                    Else
                        ' Each article here without a principal Ref adds '- -' again, with no
                        ' duplicate check.
                        strListadoArt.Add("- -")
                    End If
                    DtReaderArticulosRef.Close()
                    DtReaderArticulosRef.Dispose()
                    ComandoArticulosRef.Dispose()
                End While
                DtReader.Close()

                ' Example: 23 references print as rows 1 to 10 (printed), rows 1 to 10 (printed),
                ' then rows 1 to 3, leaving Cont_Art at 4.
                For Each strCodigoRef As String In strListadoArt
                    ImprimirLinea(Cont_Art, strCodigoRef)
                    If Cont_Art < 10 Then
                        Cont_Art = Cont_Art + 1
                    Else
                        Cont_Art = 1
                    End If
                Next
                ' Cont_Art is back at 1 when the last label was sent at row 10, or when no
                ' reference was found; otherwise a label is still open.
                If Cont_Art > 1 Then
                    ImprimirEtiqueta()
                End If
                FinalizarImpresion()
            End If
            Cursor.Current = Cursors.Default 'Quito el cursor de modo espera
        Else
            'ubic sin control de ubic
            Cursor.Current = Cursors.Default 'Quito el cursor de modo espera
            MsgBox("El almacén no tiene Control de Ubicación", MsgBoxStyle.OkOnly)
        End If

        DtReader.Dispose()
        Comando.Dispose()
        strListadoArt.Clear()
    End Sub

    ''' <summary>
    ''' Prints one label for the five given parts, independent of the fields set by
    ''' UbicacionDestino. The parts are joined with dots and written twice, once as a text line and
    ''' once as a barcode line, and then the label is printed at once.
    ''' </summary>
    Public Sub ImprimirUbic_CodBarras(ByVal strUbic1 As String, ByVal strUbic2 As String, ByVal strUbic3 As String, ByVal strUbic4 As String, ByVal strUbic5 As String)
        Cursor.Current = Cursors.WaitCursor 'Pongo el cursor en modo espera

        If InicializarImpresion() = True Then
            Try
                MiSerialPort.WriteLine("! 0 200 200 1231 1")
                MiSerialPort.WriteLine("PW 831")
                MiSerialPort.WriteLine("TONE 0")
                MiSerialPort.WriteLine("SPEED 5")
                MiSerialPort.WriteLine("ON-FEED IGNORE")
                MiSerialPort.WriteLine("NO-PACE")
                MiSerialPort.WriteLine("BAR-SENSE")
                MiSerialPort.WriteLine("FORM")
                MiSerialPort.WriteLine("T 4 0 302 65 " & strUbic1 & "." & strUbic2 & "." & strUbic3 & "." & strUbic4 & "." & strUbic5)
                MiSerialPort.WriteLine("BT OFF")
                MiSerialPort.WriteLine("B 128 2 30 151 187 126 " & strUbic1 & "." & strUbic2 & "." & strUbic3 & "." & strUbic4 & "." & strUbic5)
                MiSerialPort.WriteLine("FORM")
                MiSerialPort.WriteLine("PRINT")
            Catch ex As Exception
                MessageBox.Show(ex.Message, "Exception")
            End Try
            ' The port is released, so that the next label can open it.
            FinalizarImpresion()
        End If

        Cursor.Current = Cursors.Default 'Quito el cursor de modo espera
    End Sub

End Class
