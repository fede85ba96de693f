' Lookup dialog that lists warehouses (Codigo, Nombre) from the SQLite Almacenes table and returns
' the chosen code in Almacen. Load builds two grid columns, runs Cargar and focuses the search
' box. Enter in the box reloads with a name filter. Enter or F1 accepts the current row, and
' Escape or F2 cancels. The caller reads Almacen after DialogResult OK; cancelling sets it to 0.
Imports System.Data.SQLite
Public Class frmAlmConsulta
    Public Almacen As Integer

    Private Function Cargar() As Boolean
        Dim sSQL As String = "SELECT Codigo, Nombre FROM Almacenes "

        ' The WHERE clause and its @Buscar parameter are added under the same non-empty test, so
        ' the command never carries an unbound parameter.
        If Not txtBuscar.Text = String.Empty Then
            sSQL = sSQL & " WHERE Nombre LIKE @Buscar"
        End If

        sSQL = sSQL & " ORDER BY Nombre "

        Me.InputPanel2.Enabled = False
        Cursor.Current = Cursors.WaitCursor
        Try
            If sSQL <> String.Empty Then
                Dim da As New SQLiteDataAdapter(sSQL, conAlrivanM)
                Dim ds As New DataSet

                If Not txtBuscar.Text = String.Empty Then
                    ' The trimmed text is wrapped in % wildcards, so typing "nor" matches any name
                    ' containing "nor", such as "Almacen Norte".
                    da.SelectCommand.Parameters.AddWithValue("@Buscar", "%" & txtBuscar.Text.Trim & "%")
                End If
                da.Fill(ds)
                DataGrid1.RowHeadersVisible = False
                DataGrid1.DataSource = ds.Tables(0)
                ' The table style must map to the filled table's name, or the columns built in
                ' Load are not applied.
                DataGrid1.TableStyles(0).MappingName = ds.Tables(0).TableName
                ExtenderUltColumna()
                ' The function returns True only after a successful fill. On a SQLiteException it
                ' shows the message and returns False, which keeps the Enter handler from moving
                ' focus to the grid.
                Cargar = True
                da = Nothing
                ds = Nothing
            End If
        Catch sqle As SQLiteException
            MsgBox(sqle.Message, MsgBoxStyle.Critical, "LorvaLia:Load")
        Finally
        End Try
        Cursor.Current = Cursors.Default
    End Function

    Private Sub frmAlmConsulta_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        AgregarColumna("Cod.", "Codigo", 50)
        AgregarColumna("Nombre", "Nombre", 40)
        Cargar()
        txtBuscar.Focus()
        Me.KeyPreview = True
    End Sub
    Private Sub txtBuscar_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtBuscar.KeyPress
        If e.KeyChar = Chr(Keys.Return) Then
            ' With an empty box, Enter does not reload, so the current list stays.
            If Not txtBuscar.Text = Nothing Then
                If Cargar() Then DataGrid1.Focus()
            End If
        End If
    End Sub

    Private Sub frmAlmConsulta_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Select Case e.KeyCode
            Case Keys.Escape, Keys.F2
                ' Escape while the grid has focus does not close the form. The grid's KeyPress
                ' handler clears the search box instead.
                If Not (e.KeyCode = Keys.Escape AndAlso DataGrid1.Focused) Then cmdCancelar_Click(sender, e)
            Case Keys.Tab
                e.Handled = True
            Case Keys.F1
                cmdAceptar_Click(sender, e)
        End Select
    End Sub
    Private Sub DataGrid1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DataGrid1.KeyPress
        Select Case e.KeyChar
            Case Chr(Keys.Enter)
                e.Handled = True
                cmdAceptar_Click(sender, e)
            Case Chr(Keys.Escape)
                Me.txtBuscar.Focus()
                Me.txtBuscar.Text = Nothing
        End Select
    End Sub
    Private Sub ExtenderUltColumna()
        Dim i As Integer, tmpw As Integer
        ' The widths of every column except the last are summed. With Cod. at 50 on a 240-wide
        ' grid, Nombre becomes 240 - 50 - 5 = 185.
        For i = 0 To Me.DataGrid1.TableStyles(0).GridColumnStyles.Count - 2
            tmpw = tmpw + Me.DataGrid1.TableStyles(0).GridColumnStyles(i).Width
        Next i
        Me.DataGrid1.TableStyles(0).GridColumnStyles(Me.DataGrid1.TableStyles(0).GridColumnStyles.Count - 1).Width = Me.DataGrid1.Width - tmpw - 5
    End Sub

    Private Sub AgregarColumna(ByVal Titulo As String, ByVal Campo As String, ByVal Ancho As Integer)
        Dim Col As New DataGridTextBoxColumn
        Col.HeaderText = Titulo
        Col.MappingName = Campo
        Col.Width = Ancho
        ' The columns go into table style 0, which must already exist when Load runs.
        Me.DataGrid1.TableStyles(0).GridColumnStyles.Add(Col)
        Col = Nothing
    End Sub

    Private Sub cmdAceptar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAceptar.Click
        ' A negative index means there is no current row, so the dialog stays open.
        If DataGrid1.CurrentRowIndex < 0 Then Exit Sub
        ' Column 0 is Codigo, and its value is converted to Integer.
        Almacen = DataGrid1.Item(DataGrid1.CurrentRowIndex, 0)
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub cmdCancelar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCancelar.Click
        ' Resetting to 0 means the caller cannot read a stale selection after a cancel.
        Almacen = 0
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub PictureBox1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox1.Click
        Me.InputPanel2.Enabled = Not InputPanel2.Enabled
        Me.txtBuscar.Focus()
    End Sub

End Class
