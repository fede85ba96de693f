' Looks up the storage locations of an article in the current inventory warehouse and lists them
' in a grid. On load the form opens the database and reads the warehouse code reached from
' Empresas to Almacenes. It then adds one grid column. A code arrives either from the laser
' scanner's good-read event or from Enter in the text box. CompArticulo builds a query that
' LeerUbicacion runs to fill the grid. intAlmacenInv is set once on load and filters every lookup,
' and closing the form disposes the laser and closes the database.
Option Strict Off
Option Explicit On

Imports velrara.datacapture
Imports velrara.device2005
Imports System.Data.SQLite

Public Class frmConsultaUbicacion
    ''' <summary>
    ''' Device serial number, read once on load.
    ''' </summary>
    Dim strNSerial As String

#Region "Controles"
    Friend WithEvents Laser As velrara.datacapture.Laser
#End Region

#Region "Variables"
    ''' <summary>
    ''' Inventory warehouse code found on load; 0 means none was found and the code box stays
    ''' disabled.
    ''' </summary>
    Dim intAlmacenInv As Integer
#End Region

#Region "Métodos Privados"
    Private Sub CompArticulo()
        '------------------------------------------------------------------------------------------------
        'Permite saber si un artículo está dado de Alta/Baja, y qué nombre tiene a partir de su código.
        '------------------------------------------------------------------------------------------------
        Dim Resultado As Boolean, objArticulo As clsArticulo

        Dim strSQL As String = Nothing

        Dim dblCantidad As Decimal = 0

        Resultado = False
        objArticulo = New clsArticulo

        Try
            ' When Cargar finds the article, the query filters by its loaded Codigo unquoted;
            ' otherwise it filters by the typed text as a quoted literal.
            If objArticulo.Cargar(txtArtCodigo.Text.Trim) Then
                Resultado = True

                ' The five location parts are joined with dashes into one Destino column, which
                ' matches the MappingName of the grid column added on load, so parts A,1,2,3,4
                ' show as A-1-2-3-4; in SQLite a NULL part makes the whole Destino NULL.
                strSQL = "SELECT Ubic1 || '-' || Ubic2 || '-' || Ubic3 || '-' || Ubic4 || '-' ||  Ubic5 AS Destino " & _
                    "FROM almacen_articulos_ubic " & _
                    " WHERE Cod_Articulo = " & objArticulo.Codigo & " AND Cod_Almacen = " & intAlmacenInv

                ' Locations are shown before the Baja check, so a deregistered article still lists
                ' them.
                LeerUbicacion(strSQL)


                ' For a deregistered article the name is shown in red with a note on a second line
                ' and an error sound plays. The code is selected so the next scan replaces it, and
                ' Exit Sub skips the navy name below.
                If objArticulo.Baja Then
                    lblArtNombre.Text = objArticulo.Nombre & Chr(10) & "(NO AUTORIZADO)"
                    lblArtNombre.ForeColor = Color.Red
                    objArticulo = Nothing
                    SonidoLecturaError()
                    txtArtCodigo.SelectAll()
                    txtArtCodigo.Focus()
                    Exit Sub
                End If

                lblArtNombre.Text = objArticulo.Nombre
                lblArtNombre.ForeColor = Color.Navy
            Else

                strSQL = "SELECT Ubic1 || '-' || Ubic2 || '-' || Ubic3 || '-' || Ubic4 || '-' ||  Ubic5 AS Destino " & _
                   "FROM almacen_articulos_ubic " & _
                   " WHERE Cod_Articulo = '" & Replace(txtArtCodigo.Text.Trim, "'", "''") & "' AND Cod_Almacen = " & intAlmacenInv

                ' The grid is refreshed even for an unknown article, showing any rows stored under
                ' the raw text or none.
                LeerUbicacion(strSQL)

                lblArtNombre.Text = "EL ARTÍCULO NO EXISTE"
                lblArtNombre.ForeColor = Color.Red
                SonidoLecturaError()
            End If

        Catch objExcepcion As Exception
            ' Errors from loading the article or running the query end here; the grid keeps
            ' whatever it held before.
            MsgBox(objExcepcion.Message(), MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "LorvaLia.NET")
        End Try
        objArticulo = Nothing

    End Sub
#End Region

#Region "Eventos"
    Private Sub frmConsultaUbicacion_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        'Destruimos el objeto para liberar recursos
        Try
            ' Releases the scanner and then the shared database connection.
            Laser.Dispose()
            CloseDatabase()
        Catch objExcepcion As Exception
            MsgBox(objExcepcion.Message(), MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "LorvaLia.NET")
        End Try

    End Sub

    Private Sub frmConsultaUbicacion_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim objVelrara As New clsVelrara
        Dim cmdSelect As SQLiteCommand = Nothing
        Dim rdrSelect As SQLiteDataReader = Nothing

        ' Must run before any query, because conAlrivanM is used here and in LeerUbicacion.
        OpenDatabase()
        strNSerial = objVelrara.DevNSerie()
        objVelrara = Nothing

        'grdUbicaciones
        AgregarColumna("Ubicación", "Destino", 240)

        'Ponemos el control al frente
        Me.BringToFront()

        'Almacen actual
        Dim strSQL As String

        ' There is no WHERE clause, so only the first row returned is used.
        strSQL = "SELECT Almacenes.* " & _
              "FROM Almacenes INNER JOIN Empresas ON Empresas.Almacen_Inventario=Almacenes.Codigo "


        cmdSelect = New SQLiteCommand(strSQL, conAlrivanM)
        rdrSelect = cmdSelect.ExecuteReader()

        If rdrSelect.Read Then
            intAlmacenInv = rdrSelect("Codigo")
            txtArtCodigo.Enabled = True
        Else
            ' With no warehouse the code box is disabled and the form is closed.
            intAlmacenInv = 0
            txtArtCodigo.Enabled = False
            MsgBox("No se ha definido el almacén actual.", MsgBoxStyle.OkOnly + MsgBoxStyle.Exclamation, "LorvaLia.NET")
            rdrSelect.Close()
            rdrSelect.Dispose()
            cmdSelect.Dispose()
            Me.Close()
        End If


        rdrSelect.Close()
        rdrSelect.Dispose()
        cmdSelect.Dispose()

    End Sub
    ''' <summary>
    ''' Raised by the scanner on a good read; scanning is only enabled while txtArtCodigo has focus.
    ''' </summary>
    Private Sub Lectura(ByVal sender As velrara.datacapture.ScannerEngine) Handles Laser.GoodReadEvent

        Dim buffer As String = String.Empty ' the buffer that receives barcode data

        Try
            buffer = sender.BarcodeDataAsText
        Catch ex As Exception
            MessageBox.Show("Error reading string!")
            Return
        End Try

        ' A String compared with Nothing is treated as empty, so empty reads are ignored.
        If buffer <> Nothing Then
            txtArtCodigo.Text = buffer
            CompArticulo()
        End If


    End Sub
#Region "Controles"

#Region "Comandos"
    Private Sub cmdSalir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSalir.Click
        Me.Close()
    End Sub
#End Region

#Region "Textos"

    Private Sub txtArtCodigo_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtArtCodigo.GotFocus
        txtArtCodigo.BackColor = Color.Yellow
        ' Scanning is switched on only while this box has focus, so each read lands in it.
        Laser.ScannerEnabled = True
    End Sub

    Private Sub txtArtCodigo_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtArtCodigo.KeyDown
        If e.KeyCode = System.Windows.Forms.Keys.Escape Then Me.Close()
    End Sub

    Private Sub txtArtCodigo_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtArtCodigo.KeyPress
        Select Case e.KeyChar
            Case Chr(13)
                'Si pulsamos INTRO en el artículo comprobamos el mismo
                e.Handled = True
                ' Enter triggers a lookup only when the box is not empty.
                If txtArtCodigo.Text <> vbNullString Then CompArticulo()
            Case Chr(9) 'TAB
                ' TAB is swallowed so focus stays on the code box.
                e.Handled = True
        End Select
    End Sub

    Private Sub txtArtCodigo_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtArtCodigo.LostFocus
        txtArtCodigo.BackColor = Color.White
        Laser.ScannerEnabled = False
    End Sub
#End Region

#End Region

    ''' <summary>
    ''' Adds a text column to the grid's first table style, which must already exist.
    ''' </summary>
    Private Sub AgregarColumna(ByVal Titulo As String, ByVal Campo As String, ByVal Ancho As Integer)

        'Creamos la columna
        Dim ColumnaMan As New System.Windows.Forms.DataGridTextBoxColumn

        With ColumnaMan
            .HeaderText = Titulo
            .MappingName = Campo
            .Width = Ancho
        End With

        'Agregamos las columnas
        grdUbicaciones.TableStyles(0).GridColumnStyles.Add(ColumnaMan)

        'Liberamos las columnas
        ColumnaMan = Nothing
    End Sub
    ''' <summary>
    ''' Sums the widths of every column but the last and gives the last one the rest of the grid
    ''' width minus 5. With one column and a grid 240 wide, the loop runs from 0 to -1, so it adds
    ''' nothing and the column becomes 235.
    ''' </summary>
    Private Sub ExtenderUltColumna()
        '-----------------------------------
        'Extiende la última columna hasta el final
        '-----------------------------------
        Dim i As Integer
        Dim TotalColumna As Integer

        For i = 0 To grdUbicaciones.TableStyles(0).GridColumnStyles.Count - 2
            TotalColumna = TotalColumna + grdUbicaciones.TableStyles(0).GridColumnStyles(i).Width
        Next

        grdUbicaciones.TableStyles(0).GridColumnStyles(grdUbicaciones.TableStyles(0).GridColumnStyles.Count - 1).Width = grdUbicaciones.Width - TotalColumna - 5

    End Sub

    ''' <summary>
    ''' Runs the query on the shared connection into a fresh DataSet and binds its first table to
    ''' the grid.
    ''' </summary>
    Private Sub LeerUbicacion(ByRef strSQL As String)

        Dim Datos As SQLiteDataAdapter
        Dim vDatos As DataSet

        Datos = New SQLiteDataAdapter(strSQL, conAlrivanM)

        vDatos = New DataSet
        Datos.Fill(vDatos)

        'Conf. del grid
        grdUbicaciones.RowHeadersVisible = False
        grdUbicaciones.DataSource = vDatos.Tables(0)
        ' A DataGrid applies a table style only when its MappingName matches the bound table's
        ' name, so without this the Destino column style would not be used.
        grdUbicaciones.TableStyles(0).MappingName = vDatos.Tables(0).TableName
        ExtenderUltColumna()

        Datos = Nothing
        vDatos = Nothing

    End Sub
#End Region

End Class
