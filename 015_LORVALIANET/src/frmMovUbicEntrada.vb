' Lists the purchase entries stored in the local SQLite database and lets the user pick one to
' place into locations. On load the form opens the database, adds five column styles to the grid,
' fills it with Cargar and selects the first row's Proveedor cell. Accepting closes the database
' first, then opens frmMovUbicaciones_2 as a dialog with the selected row's four key values. This
' form then reports OK and closes. CloseDatabase runs again whenever the form closes.
Imports velrara.datacapture
Imports velrara.device.external
Imports System.Data.SQLite

Imports LorvaLia.NET.clsLorvaLia

Public Class frmMovUbicEntrada

    ''' <summary>
    ''' Queries the entries sorted by Proveedor and then Documento, and binds the first result table
    ''' to the grid.
    ''' </summary>
    Private Function Cargar() As Boolean

        Dim sSQL As String = "SELECT Cod_Ejercicio, Cod_Almacen, Codigo, Proveedor, Documento FROM Entradas " + _
                             "ORDER BY Proveedor, Documento"

        Dim iDa As SQLiteDataAdapter
        Dim iDs As DataSet

        Cursor.Current = Cursors.WaitCursor
        Try
            If sSQL <> String.Empty Then

                'Fill con datos
                iDa = New SQLiteDataAdapter(sSQL, conAlrivanM)
                iDs = New DataSet
                iDa.Fill(iDs)

                'DataSource con datos
                vsEntradas.RowHeadersVisible = False
                vsEntradas.DataSource = iDs.Tables(0)

                'Estilo de las columnas
                vsEntradas.TableStyles(0).MappingName = iDs.Tables(0).TableName

                ' Runs after binding, so the last column is stretched to fill the grid.
                ExtenderUltColumna()

                'Fin
                iDa = Nothing
                iDs = Nothing

            End If

        Catch ex As SQLiteException
            MsgBox(ex.Message, MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, "LorvaLia:Load")

        Finally

        End Try

        Cursor.Current = Cursors.Default

    End Function

    ''' <summary>
    ''' Moves focus from the caption box to the grid and selects column 3 (Proveedor) of the first
    ''' row, but only when rows are visible.
    ''' </summary>
    Private Sub txtCaption_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtCaption.GotFocus
        vsEntradas.Focus()
        If vsEntradas.VisibleRowCount > 0 Then
            vsEntradas.CurrentCell = New DataGridCell(0, 3)
        End If
    End Sub

    Private Sub cmdCancelar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancelar.Click
        Me.Close()
    End Sub

    Private Sub cmdAceptar_Click(sender As System.Object, e As System.EventArgs) Handles cmdAceptar.Click

        ' With no selected row there is nothing to pass, so the child form is not opened.
        If vsEntradas.CurrentRowIndex < 0 Then Exit Sub

        Try
            ' The connection is closed before the child form opens; a failure is only shown and
            ' does not stop the flow.
            CloseDatabase()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, "LorvaLia.NET")
        End Try

        Dim iFrm As New frmMovUbicaciones_2
        iFrm.Tag = TipoOpcion.MovUbicar

        ' Values are read by column position, which matches the order of the column styles: 0
        ' Cod_Ejercicio, 1 Cod_Almacen, 2 Codigo, 3 Proveedor. Documento (4) is not passed.
        iFrm.Compra_Cod_Ejercicio = CShort(vsEntradas.Item(vsEntradas.CurrentRowIndex, 0))
        iFrm.Compra_Cod_Almacen = CShort(vsEntradas.Item(vsEntradas.CurrentRowIndex, 1))
        iFrm.Compra_Codigo = CInt(vsEntradas.Item(vsEntradas.CurrentRowIndex, 2))
        iFrm.Compra_Proveedor = CInt(vsEntradas.Item(vsEntradas.CurrentRowIndex, 3))

        iFrm.ShowDialog()
        iFrm.Dispose()
        iFrm = Nothing

        ' This form reports OK whatever happened in the child dialog.
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()

    End Sub

    Private Sub frmMovUbicEntrada_KeyDown(sender As System.Object, e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        With e
            Select Case .KeyCode
                Case Keys.Escape
                    Me.Close()
                    .Handled = True

                Case Keys.Tab
                    .Handled = True

                Case Else

            End Select
        End With

    End Sub

    Private Sub frmMovUbicEntrada_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load

        ''Abrir conexión a la BD
        OpenDatabase()

        'Agrego columnas
        AgregarColumna("", "Cod_Ejercicio", 0)
        AgregarColumna("", "Cod_Almacen", 0)
        AgregarColumna("", "Codigo", 0)
        AgregarColumna("Prov.", "Proveedor", 60)
        AgregarColumna("Documento", "Documento", 80)

        ' The column styles must exist before Cargar, because ExtenderUltColumna sums their
        ' widths.
        Cargar()

        vsEntradas.Focus()
        If vsEntradas.VisibleRowCount > 0 Then
            vsEntradas.CurrentCell = New DataGridCell(0, 3)
        End If

        Me.BringToFront()
    End Sub

    Private Sub AgregarColumna(ByVal Titulo As String, ByVal Campo As String, ByVal Ancho As Integer)

        Dim iCol As DataGridTextBoxColumn
        iCol = New DataGridTextBoxColumn
        iCol.HeaderText = Titulo
        iCol.MappingName = Campo
        iCol.Width = Ancho
        Me.vsEntradas.TableStyles(0).GridColumnStyles.Add(iCol)
        iCol = Nothing

    End Sub

    ''' <summary>
    ''' Sums the widths of every column except the last and gives the last column the remaining grid
    ''' width minus 3. For example, widths 0,0,0,60 with a grid 240 wide leave 240-60-3=177 for
    ''' Documento.
    ''' </summary>
    Private Sub ExtenderUltColumna()
        Dim i As Integer
        Dim iWidthCols As Integer

        For i = 0 To Me.vsEntradas.TableStyles(0).GridColumnStyles.Count - 2
            iWidthCols += Me.vsEntradas.TableStyles(0).GridColumnStyles(i).Width
        Next

        Me.vsEntradas.TableStyles(0).GridColumnStyles(Me.vsEntradas.TableStyles(0).GridColumnStyles.Count - 1).Width = Me.vsEntradas.Width - iWidthCols - 3
    End Sub

    ''' <summary>
    ''' Enter in the grid does the same as the accept button, and Escape closes the form.
    ''' </summary>
    Private Sub vsEntradas_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles vsEntradas.KeyPress

        With e
            Select Case .KeyChar
                Case ChrW(Keys.Enter)
                    .Handled = True
                    cmdAceptar_Click(sender, e)

                Case ChrW(Keys.Escape)
                    Me.Close()
                    .Handled = True

                Case Else

            End Select
        End With

    End Sub

    ''' <summary>
    ''' Runs on every close, including after cmdAceptar has already closed the database; errors are
    ''' only shown.
    ''' </summary>
    Private Sub frmMovUbicEntrada_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        Try
            CloseDatabase()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly + MsgBoxStyle.Critical, "LorvaLia.NET")
        End Try
    End Sub

End Class
