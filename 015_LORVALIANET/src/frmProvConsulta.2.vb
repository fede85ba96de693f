''' <summary>
''' Lets the user search suppliers by name and pick one, returning the chosen code in Proveedor.
''' Load sets up the two grid columns and focuses the search box. Enter in the box runs Cargar,
''' which queries the supplier table, binds the result to the grid and moves focus there. Enter in
''' the grid or the accept button copies the current row's code and closes with OK. Cancel and
''' Escape in the box leave Proveedor at 0.
''' </summary>
Public Class frmProvConsulta
    Inherits System.Windows.Forms.Form

#Region " Código generado por el Diseñador de Windows Forms "

    Public Sub New()
        MyBase.New()

        'El Diseñador de Windows Forms requiere esta llamada.
        InitializeComponent()

        'Agregar cualquier inicialización después de la llamada a InitializeComponent()

    End Sub

#End Region
    ''' <summary>
    ''' Result read by the caller after the dialog closes: the selected supplier's Codigo, or 0
    ''' after cancel or Escape in the search box.
    ''' </summary>
    Public Proveedor As Integer

    '
#Region " CLASS METHODS FOR FORM "
    '
    ' CARGAR DATOS DE GRID
    Private Function Cargar() As Boolean
        ' 
        Dim SelectGrid As String
        '
        ' COMPONEMOS LA CONSULTA DE SELECCION
        SelectGrid = "SELECT Codigo, Nombre FROM Proveedores" & _
                     " WHERE Nombre LIKE " & "'%" & Replace(txtBuscar.Text.Trim, "'", "''") & "%'"
        '
        ' DESACTIVAR INPUT PANEL Y CURSOR RELOJ
        InputPanel1.Enabled = False
        ' The soft keyboard is hidden here and stays hidden until the keyboard button toggles it
        ' back on; only the cursor is restored afterwards.
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
        '
        ' RECUPERAR ARTICULOS DE LA B.D.
        Try
            ' The query above matches names that contain the trimmed text anywhere and doubles
            ' single quotes so they stay literal, e.g. d'or gives LIKE '%d''or%'; text of only
            ' spaces trims to '%%' and matches every supplier.
            If SelectGrid <> String.Empty Then
                '
                Dim dt As DataTable = modMain.conAlrivanM.ExecuteQuery(SelectGrid)
                '
                Me.DataGrid1.RowHeadersVisible = False
                ' After binding, the style at TableStyles(0) is pointed at the bound table's name
                ' so the columns defined on Load apply, then the last column is widened to fill
                ' the grid.
                Me.DataGrid1.DataSource = dt
                '
                Me.DataGrid1.TableStyles(0).MappingName = dt.TableName
                '
                ExtenderUltColumna()

                dt = Nothing
            End If

        Catch ex As Alrivan.SQLite.SQLiteException
            ' A SQLite error is shown and swallowed; Cargar returns True on every path, so the
            ' caller still moves focus to the grid.
            MsgBox(ex.Message, MsgBoxStyle.Critical, "LorvaLia:Load")
        Finally
            '
        End Try
        ' 
        System.Windows.Forms.Cursor.Current = Cursors.Default
        '
        Return True
    End Function

    ' AGREGAR COLUMNAS AL GRID   
    Private Sub AgregarColumna(ByVal Titulo As String, ByVal Campo As String, ByVal Ancho As Integer)
        '
        Dim tColumna As DataGridTextBoxColumn
        tColumna = New DataGridTextBoxColumn
        tColumna.HeaderText = Titulo
        tColumna.MappingName = Campo
        tColumna.Width = Ancho
        ' Columns appear in the order of these calls, and each MappingName must equal a column
        ' name in the query result to bind to it.
        Me.DataGrid1.TableStyles(0).GridColumnStyles.Add(tColumna)
        tColumna = Nothing
        '
    End Sub

    ' EXTENDER ULTIMA COLUMNA
    Private Sub ExtenderUltColumna()

        Dim AnchoColumnas As Integer
        Dim NumColumnas As Integer

        ' Sums every column width except the last, then gives the last one the rest of the grid
        ' minus 5. E.g. with the two 40-wide columns here and a 240-wide grid, the name column
        ' becomes 240 - 40 - 5 = 195.
        For NumColumnas = 0 To Me.DataGrid1.TableStyles(0).GridColumnStyles.Count - 2
            AnchoColumnas += DataGrid1.TableStyles(0).GridColumnStyles(NumColumnas).Width
        Next

        Me.DataGrid1.TableStyles(0).GridColumnStyles(Me.DataGrid1.TableStyles(0).GridColumnStyles.Count - 1).Width = Me.DataGrid1.Width - AnchoColumnas - 5

    End Sub

#End Region


    '
#Region " FORM METHODS "
    '
    Private Sub frmProvConsulta_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '
        ' DEFINIR COLUMNAS
        AgregarColumna("Cod.", "Codigo", 40)
        ' Columns are defined once on Load, before any query; the 40 given to the name column is
        ' overwritten by ExtenderUltColumna after each search.
        AgregarColumna("Nombre", "Nombre", 40)

        '
        ' FOCO AL CONTROL
        txtBuscar.Focus()
        '
    End Sub

    ''' <summary>
    ''' An empty box compares equal to Nothing, so Enter on an empty box runs no query.
    ''' </summary>
    Private Sub txtBuscar_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtBuscar.KeyPress
        '
        ' IR AL GRID (si pulsamos enter)
        If e.KeyChar = ChrW(Keys.Enter) Then
            '
            If txtBuscar.Text <> Nothing Then
                '
                If Cargar() = True Then
                    DataGrid1.Focus()
                End If
                '
            End If
        End If
        '
    End Sub

    Private Sub cmdCancelar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancelar.Click
        '
        ' CANCELAR 
        Proveedor = 0
        ' Setting DialogResult lets a caller using ShowDialog tell cancel from accept.
        DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub


    Private Sub cmdAceptar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAceptar.Click
        '
        ' 
        If DataGrid1.CurrentRowIndex < 0 Then Exit Sub
        ' Column 0 is Codigo, so the code of the highlighted row becomes the result; the check
        ' above stops this when no row is current.
        Proveedor = DataGrid1.Item(DataGrid1.CurrentRowIndex, 0)
        DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()

    End Sub

    Private Sub txtBuscar_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtBuscar.KeyDown
        '
        Select Case e.KeyCode
            ' Escape closes the dialog with Proveedor = 0, the same result the cancel button
            ' gives.
            Case Keys.Escape
                '
                ' CANCELAR, SALIR 
                Proveedor = 0
                Me.Close()
                e.Handled = True
                '
            Case Keys.Tab
                ' Tab is marked handled so the key isn't passed on from the search box.
                e.Handled = True
        End Select
        '
    End Sub

    Private Sub DataGrid1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DataGrid1.KeyPress

        Select Case e.KeyChar
            ' Enter in the grid accepts the current row, following the same path as the accept
            ' button.
            Case ChrW(Keys.Enter)
                e.Handled = True
                cmdAceptar_Click(sender, e)
            Case ChrW(Keys.Escape)
                '
                ' CANCELAR, SALIR 
                txtBuscar.Focus()
                ' Escape in the grid doesn't close; it returns to the search box and clears it for
                ' a new search.
                txtBuscar.Text = Nothing
                '
        End Select

    End Sub

    Private Sub cmdTeclado_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdTeclado.Click
        '
        InputPanel1.Enabled = Not InputPanel1.Enabled
        ' Turning the keyboard on also puts focus back in the search box so typing goes there.
        If InputPanel1.Enabled = True Then Me.txtBuscar.Focus()

    End Sub

    Private Sub txtBuscar_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtBuscar.TextChanged

    End Sub

    Private Sub txtBuscar_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtBuscar.GotFocus
        ' The box is yellow while it has focus and white again when focus leaves.
        txtBuscar.BackColor = Color.Yellow
    End Sub

    Private Sub txtBuscar_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtBuscar.LostFocus
        txtBuscar.BackColor = Color.White
    End Sub
#End Region


End Class
