' Lets the user search the Proveedores table in SQLite by part of a name and pick one supplier,
' whose code is left in the public Proveedor field once the form closes. On load, two column
' styles are added to the grid's first table style. Enter in the search box runs Cargar, which
' fills the grid and then widens the last column. Enter in the grid, F1 or the accept button reads
' the code from the current row. Column styles must be added before Cargar runs, because
' ExtenderUltColumna sizes columns from them.
Imports System.Data
Imports System.Data.SQLite

Public Class frmProvConsulta

    ''' <summary>
    ''' Holds the chosen supplier code after the form closes, or 0 when the user cancels with the
    ''' button, Escape or F4.
    ''' </summary>
    Public Proveedor As Integer

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' Returns True only after the grid has been filled. On a SQLiteException it shows the message,
    ''' and the function result stays False.
    ''' </summary>
    Private Function Cargar() As Boolean
        Dim strSQL As String = "SELECT Codigo, Nombre FROM Proveedores WHERE Nombre LIKE @Nombre"
        InputPanel1.Enabled = False
        Cursor.Current = Cursors.WaitCursor
        Try
            If strSQL <> String.Empty Then

                Dim dtaProvedor As New SQLiteDataAdapter(strSQL, conAlrivanM)
                ' Wraps the trimmed text in wildcards so it matches anywhere in the name. For
                ' example, "ana" becomes "%ana%" and matches "Banana SA".
                dtaProvedor.SelectCommand.Parameters.AddWithValue("@Nombre", "%" & txtBuscar.Text.Trim & "%")
                Dim dstProveedor As New DataSet()
                dtaProvedor.Fill(dstProveedor)
                DataGrid1.RowHeadersVisible = False
                'Asocio la tabla del DataGrid al DataSet
                DataGrid1.DataSource = dstProveedor.Tables(0)
                'Creo el mapping para el grid con la tabla 
                DataGrid1.TableStyles.Item(0).MappingName = _
                    dstProveedor.Tables(0).TableName
                ExtenderUltColumna()
                Cargar = True
                dtaProvedor = Nothing
                dstProveedor = Nothing
            End If
        Catch sqliteExcpt As SQLiteException
            MsgBox(sqliteExcpt.Message, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "LorvaLia:Load")
        Finally
        End Try
        Cursor.Current = Cursors.Default
    End Function
    Private Sub txtBuscar_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtBuscar.KeyPress
        If e.KeyChar = Chr(13) Then
            ' A VB comparison treats Nothing as an empty string, so an empty search box does not
            ' trigger a search.
            If txtBuscar.Text <> Nothing Then
                'Genero el dataSet para llenar la grilla
                If Cargar() = True Then DataGrid1.Focus()
            End If
        End If
    End Sub
    Private Sub cmdCancelar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCancelar.Click
        Proveedor = 0
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub
    Private Sub cmdAceptar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAceptar.Click
        If DataGrid1.CurrentRowIndex <> -1 Then
            ' Column 0 holds Codigo, following the SELECT order and the first style added on load.
            Proveedor = DataGrid1.Item(DataGrid1.CurrentRowIndex, 0)
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        End If
    End Sub
    ''' <summary>
    ''' Receives keys before child controls because Load sets KeyPreview.
    ''' </summary>
    Private Sub frmProvConsulta_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Select Case e.KeyCode
            Case Keys.Escape, Keys.F4
                Proveedor = 0
                Me.Close()
                e.Handled = True
            Case Keys.Tab
                e.Handled = True
            Case Keys.F1
                cmdAceptar_Click(sender, e)
        End Select
    End Sub
    Private Sub frmProvConsulta_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Both columns start 40 wide; the last one is resized after each load.
        Call AgregarColumna("Cod.", "Codigo", 40)
        Call AgregarColumna("Nombre", "Nombre", 40)
        txtBuscar.Focus()
        Me.KeyPreview = True
    End Sub

    Private Sub AgregarColumna(ByVal Titulo As String, ByVal Campo As String, ByVal Ancho As Integer)
        Dim Columna As DataGridTextBoxColumn = New DataGridTextBoxColumn
        Columna.HeaderText = Titulo
        Columna.MappingName = Campo
        Columna.Width = Ancho
        DataGrid1.TableStyles(0).GridColumnStyles.Add(Columna)
        Columna = Nothing
    End Sub

    Private Sub ExtenderUltColumna()
        Dim AcumAncho As Integer = 0
        ' Sums the widths of every column except the last. For example, with a grid 240 wide, the
        ' last column becomes 240 - 40 - 5 = 195.
        For i As Integer = 0 To DataGrid1.TableStyles(0).GridColumnStyles.Count - 2
            AcumAncho += DataGrid1.TableStyles(0).GridColumnStyles(i).Width
        Next
        DataGrid1.TableStyles(0).GridColumnStyles(DataGrid1.TableStyles(0).GridColumnStyles.Count - 1).Width = _
            DataGrid1.Width - AcumAncho - 5
    End Sub
    Private Sub DataGrid1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DataGrid1.KeyPress
        Select Case e.KeyChar
            Case Chr(13)
                e.Handled = True
                cmdAceptar_Click(sender, e)
            ' Escape in the grid sends the user back to an empty search box for a new search.
            Case Chr(27)
                txtBuscar.Focus()
                txtBuscar.Text = Nothing
        End Select
    End Sub

    Private Sub PictureBox1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBox1.Click
        InputPanel1.Enabled = Not InputPanel1.Enabled
    End Sub

End Class
