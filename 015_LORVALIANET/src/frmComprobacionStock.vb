' Lets an operator type or scan an article code and see that article's stock in every warehouse,
' optionally after a message listing its storage locations. Load opens the database, builds the
' grid columns and records whether the inventory warehouse controls locations, in fields that
' CompArticulo later reads. Input comes from the laser scanner's good-read event or from Enter in
' the code box, and both paths end in CompArticulo, which validates the article and calls
' RellenaGridStock to bind the stock query to the grid. The scanner is switched on when the code
' box gains focus and off when it loses it, and closing the form disposes it and closes the
' database.
Imports System.Windows.Forms.DataGrid
Imports System.Windows.Forms.DataGridTextBoxColumn
Imports System.Data.DataSet
Imports System.Data.SQLite
Imports velrara.datacapture
Imports velrara.device2005

Public Class frmComprobacionStock

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Filled in Load from DevNSerie.
    ''' </summary>
    Private strNSerial As String

    Friend WithEvents Laser As velrara.datacapture.Laser
    ''' <summary>
    ''' Set together in Load; when the flag is False the warehouse code is 0.
    ''' </summary>
    Private bolMostrarUbicacion As Boolean
    Private intAlmacenInv As Integer

    ''' <summary>
    ''' A withdrawn article is shown in red and the method exits before the stock query, so the grid
    ''' keeps the previous article's rows. An unknown article is reported in red and the stock query
    ''' still runs, rebinding the grid.
    ''' </summary>
    Private Sub CompArticulo()

        Dim strSQL As String = Nothing
        Dim objArt As New clsArticulo
        Dim cmdSQL As SQLiteCommand = Nothing
        Dim dtrOL As SQLiteDataReader = Nothing
        Dim cmdFicheroUbic As SQLiteCommand = Nothing

        Dim bolArtCorrecc As Boolean

        Try
            If objArt.Cargar(txtArtCodigo.Text.Trim()) = True Then
                If objArt.Baja = True Then
                    lblArtNombre.Text = objArt.Nombre & vbLf & "(NO AUTORIZADO)"
                    lblArtNombre.ForeColor = System.Drawing.Color.Red
                    ' Cleared here because the Exit Sub below skips the final cleanup at the end
                    ' of the method.
                    objArt = Nothing
                    SonidoLecturaError()
                    Me.txtArtCodigo.SelectAll()
                    Me.txtArtCodigo.Focus()
                    Exit Sub
                Else
                    bolArtCorrecc = True
                    lblArtNombre.Text = objArt.Nombre
                    lblArtNombre.ForeColor = System.Drawing.Color.Navy
                End If
            Else
                bolArtCorrecc = False
                lblArtNombre.Text = "EL ARTÍCULO NO EXISTE"
                lblArtNombre.ForeColor = System.Drawing.Color.Red
                SonidoLecturaError()
            End If

            If bolArtCorrecc = True Then

                If bolMostrarUbicacion = True Then
                    Dim strUbic As String

                    strUbic = ""

                    ' Locations are looked up only in the inventory warehouse chosen at Load, not
                    ' in every warehouse.
                    strSQL = "SELECT Ubic1, Ubic2, Ubic3, Ubic4, Ubic5 " & _
                        "FROM Almacen_Articulos_Ubic " & _
                        "WHERE Cod_Almacen =" & intAlmacenInv & " AND Cod_Articulo =" & objArt.Codigo

                    cmdSQL = New SQLiteCommand(strSQL, conAlrivanM)
                    dtrOL = cmdSQL.ExecuteReader()

                    ' Each row becomes one line: Ubic1 always, then each non-empty Ubic2 to Ubic5
                    ' joined by hyphens; for example A, 03, empty, 2, empty gives "A-03-2".
                    While dtrOL.Read()
                        strUbic = strUbic + dtrOL("Ubic1").ToString
                        If dtrOL("Ubic2").ToString <> "" Then
                            strUbic = strUbic & "-" & dtrOL("Ubic2").ToString
                        End If
                        If dtrOL("Ubic3").ToString <> "" Then
                            strUbic = strUbic & "-" & dtrOL("Ubic3").ToString
                        End If
                        If dtrOL("Ubic4").ToString <> "" Then
                            strUbic = strUbic & "-" & dtrOL("Ubic4").ToString
                        End If
                        If dtrOL("Ubic5").ToString <> "" Then
                            strUbic = strUbic & "-" & dtrOL("Ubic5").ToString
                        End If
                        strUbic = strUbic + ControlChars.NewLine

                    End While

                    ' The reader is closed before RellenaGridStock runs its own query on the same
                    ' connection.
                    dtrOL.Close()
                    dtrOL.Dispose()
                    cmdSQL.Dispose()

                    ' Any returned row adds at least a newline, so the message appears whenever a
                    ' location row exists, even one with all parts empty.
                    If strUbic <> "" Then
                        strUbic = "Ubicaciones del Artículo: " + ControlChars.NewLine + strUbic
                        MsgBox(strUbic, MsgBoxStyle.Information, "LorvaLia.NET")
                    End If

                End If

                ' buscamos el stock en todos los almacenes
                strSQL = " SELECT almart.Cod_Almacen, a.Nombre, almart.Stock_Actual " & _
                         "FROM Almacen_Articulos almart " & _
                         " INNER JOIN Almacenes a ON a.Codigo = almart.Cod_Almacen" & _
                         " WHERE almart.Cod_Articulo = " & objArt.Codigo & _
                         " ORDER BY almart.Cod_Almacen"

                RellenaGridStock(strSQL)

                ' Moving focus to the grid raises the code box's LostFocus, which turns the
                ' scanner off until the box is focused again.
                grdUbicaciones.Focus()

            Else
                ' dejamos el grid vacío
                strSQL = " SELECT almart.Cod_Almacen, a.Nombre, almart.Stock_Actual " & _
                         "FROM Almacen_Articulos almart " & _
                         " INNER JOIN Almacenes a ON a.Codigo = almart.Cod_Almacen" & _
                         " WHERE almart.Cod_Articulo = " & objArt.Codigo & _
                         " ORDER BY almart.Cod_Almacen"

                RellenaGridStock(strSQL)
            End If

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "LorvaLia.NET")
        End Try

        objArt = Nothing

    End Sub

    ''' <summary>
    ''' Appends to the grid's first table style, which must already exist because it is reached by
    ''' index; Campo must match a column name returned by the stock query.
    ''' </summary>
    Private Sub AgregarColumna(ByVal Titulo As String, ByVal Campo As String, ByVal Ancho As Integer)
        ' Agrega Columnas al grid de detalle
        Dim cColumna As DataGridTextBoxColumn

        cColumna = New DataGridTextBoxColumn
        cColumna.HeaderText = Titulo
        cColumna.MappingName = Campo
        cColumna.Width = Ancho
        grdUbicaciones.TableStyles(0).GridColumnStyles.Add(cColumna)
        cColumna = Nothing
    End Sub

    ''' <summary>
    ''' Sums every width but the last and stretches the last column to fill the rest, less 5 pixels;
    ''' with the widths from Load (35 and 115) on a 240-pixel grid the Stock column becomes 240 -
    ''' 150 - 5 = 85 instead of 57.
    ''' </summary>
    Private Sub ExtenderUltColumna()
        Dim i, intAcumula As Integer
        For i = 0 To grdUbicaciones.TableStyles(0).GridColumnStyles.Count - 2
            intAcumula += grdUbicaciones.TableStyles(0).GridColumnStyles(i).Width
        Next
        grdUbicaciones.TableStyles(0).GridColumnStyles(grdUbicaciones.TableStyles(0).GridColumnStyles.Count - 1).Width = grdUbicaciones.Width - intAcumula - 5
    End Sub

    Private Sub RellenaGridStock(ByRef strSQL As String)
        ' Rellena el grid con el stock del artículo por almacén

        Dim odtadpDatos As New SQLiteDataAdapter(strSQL, conAlrivanM)
        Dim dtsDatos As New DataSet

        odtadpDatos.Fill(dtsDatos)
        grdUbicaciones.RowHeadersVisible = False
        grdUbicaciones.DataSource = dtsDatos.Tables(0)
        ' The table style applies only when its MappingName equals the bound table's name, so
        ' without this line the custom headers and widths would not be used.
        grdUbicaciones.TableStyles(0).MappingName = dtsDatos.Tables(0).TableName
        ' Run after binding so the last column fills the grid for every result.
        ExtenderUltColumna()
        odtadpDatos = Nothing
        dtsDatos = Nothing

    End Sub


    ''' <summary>
    ''' Scanner handler; a failure to read the text ends the handler, otherwise the code goes
    ''' through the same check as pressing Enter.
    ''' </summary>
    Private Sub Lectura(ByVal sender As velrara.datacapture.ScannerEngine) Handles Laser.GoodReadEvent
        Dim strCodigoLeido As String = String.Empty
        'obtenemos la cadena leida
        Try
            strCodigoLeido = sender.BarcodeDataAsText
        Catch ex As Exception
            'si salta una excepcion obtendremos un mensaje
            MessageBox.Show("Error reading string!")
            Exit Sub
        End Try
        ' comprobamos que la cadena contenga algo
        If strCodigoLeido <> Nothing Then
            Me.txtArtCodigo.Text = strCodigoLeido
            CompArticulo()
        End If
    End Sub

#Region " EVENTOS DEL FORMULARIO "


    Private Sub cmdSalir_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdSalir.Click
        Me.Close()
    End Sub

#End Region

#Region " GESTION DEL CÓDIGO DE ARTÍCULO "

    Private Sub txtArtCodigo_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtArtCodigo.GotFocus

        txtArtCodigo.BackColor = Color.Yellow
        ' The scanner is active only while the code box has focus.
        Laser.ScannerEnabled = True

    End Sub

    Private Sub txtArtCodigo_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtArtCodigo.KeyDown

        ' si pulsan ESC cerramos el formulario
        If e.KeyCode = System.Windows.Forms.Keys.Escape Then
            Me.Close()
            Exit Sub
        End If

    End Sub

    ''' <summary>
    ''' Enter is swallowed and starts the check when the box has text; Tab is swallowed so focus
    ''' stays in the box.
    ''' </summary>
    Private Sub txtArtCodigo_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtArtCodigo.KeyPress

        Dim caracter As Char = e.KeyChar

        Select Case caracter

            Case ControlChars.Cr
                e.Handled = True
                If txtArtCodigo.Text <> Nothing Then
                    CompArticulo()
                End If

            Case ControlChars.Tab
                ' lo descartamos
                e.Handled = True
                Exit Sub

        End Select

    End Sub

    Private Sub txtArtCodigo_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtArtCodigo.LostFocus

        txtArtCodigo.BackColor = Color.White
        Laser.ScannerEnabled = False

    End Sub


#End Region


    ''' <summary>
    ''' Errors while disposing or closing are reported, but the close goes ahead because the event
    ''' is never cancelled.
    ''' </summary>
    Private Sub frmComprobacionStock_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Try
            Laser.Dispose()
            CloseDatabase()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "LorvaLia.NET")
        End Try
    End Sub

    ''' <summary>
    ''' The database must be opened first, since every later query here and in CompArticulo uses
    ''' conAlrivanM.
    ''' </summary>
    Private Sub frmComprobacionStock_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim objVelrara As New clsVelrara
        Dim cmdDatos As SQLiteCommand = Nothing
        Dim odtDatosGen As SQLiteDataReader = Nothing
        Dim strSQL As String

        OpenDatabase()

        strNSerial = objVelrara.DevNSerie()

        objVelrara = Nothing

        ' Mapping names match the columns of the stock query: warehouse code, warehouse name and
        ' current stock.
        AgregarColumna("Cod.", "Cod_Almacen", 35)
        AgregarColumna("Nombre", "Nombre", 115)
        AgregarColumna("Stock", "Stock_Actual", 57)

        Me.BringToFront()

        ' buscar si se controlan las ubicaciones (en el almacén de inventario)
        strSQL = "SELECT a.ControlUbicacion, a.Codigo " & _
            "FROM Almacenes a " & _
            "INNER JOIN Empresas e ON e.Almacen_Inventario=a.Codigo"

        cmdDatos = New SQLiteCommand(strSQL, conAlrivanM)
        odtDatosGen = cmdDatos.ExecuteReader()

        ' Only the first matching row is read, so if several companies point to warehouses the
        ' first one returned decides; no row turns location display off.
        If odtDatosGen.Read = True Then

            ' When location control is on, that warehouse's code is kept for the location query in
            ' CompArticulo.
            If CBool(odtDatosGen("ControlUbicacion")) Then
                intAlmacenInv = CInt(odtDatosGen("Codigo"))
                bolMostrarUbicacion = True
            Else
                intAlmacenInv = 0
                bolMostrarUbicacion = False
            End If
        Else
            intAlmacenInv = 0
            bolMostrarUbicacion = False
        End If

        odtDatosGen.Close()
        odtDatosGen.Dispose()
        cmdDatos.Dispose()

    End Sub

End Class
