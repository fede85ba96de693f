' Shows the stored transfers in a grid and hands the one the user picks to the location-movement
' form. On load the form opens the database, builds three column styles and then fills the grid.
' Accept, or Enter in the grid, closes the database and passes the selected row's year, origin
' warehouse and code to frmMovUbicaciones_2 as a modal dialog. The form then closes with an OK
' result. Closing the form by any route also calls CloseDatabase.
Imports System.ComponentModel
Imports System.Data.SQLite

Public Class frmMovUbicTraspaso

    Private Function Cargar() As Boolean
        Dim SQL As String

        ' The column order here must match the indexes 0, 1 and 2 that cmdAceptar_Click reads from
        ' the current row.
        SQL = "SELECT Cod_Ejercicio, Alm_Origen, Codigo FROM Traspasos ORDER BY Alm_Origen, Codigo"

        Cursor.Current = Cursors.WaitCursor

        Try
            If SQL <> String.Empty Then
                Dim Adaptador As New SQLiteDataAdapter(SQL, modMain.conAlrivanM)
                Dim Datos As New DataSet()

                Adaptador.Fill(Datos)

                vsTraspasos.RowHeadersVisible = False
                vsTraspasos.DataSource = Datos.Tables(0)
                ' The style built in Load applies only if its MappingName equals the bound table's
                ' name, so it is renamed after binding.
                vsTraspasos.TableStyles(0).MappingName = Datos.Tables(0).TableName
                ' This runs after binding, so the last column's width uses the styles already
                ' added in Load.
                ExtenderUltColumna()

                Adaptador = Nothing
                Datos = Nothing
            End If
        Catch ex As SQLiteException
            MsgBox(ex.Message, MsgBoxStyle.Critical, "LorvaLia:Load")
        Finally
        End Try

        Cursor.Current = Cursors.Default

    End Function

    Private Sub txtCaption_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCaption.GotFocus
        vsTraspasos.Focus()
        If vsTraspasos.VisibleRowCount > 0 Then
            ' Column 1 is chosen because column 0, the year, has zero width and stays hidden.
            vsTraspasos.CurrentCell = New DataGridCell(0, 1)
        End If
    End Sub

    Private Sub cmdCancelar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCancelar.Click
        Me.Close()
    End Sub

    Private Sub cmdAceptar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAceptar.Click
        ' A negative index means no row is selected, and then nothing happens.
        If vsTraspasos.CurrentRowIndex >= 0 Then
            ' cerramos la conexión a la BD actual......
            Try
                modMain.CloseDatabase()
            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.Critical, "LorvaLia.NET")
            End Try

            Dim frmUbicar As New frmMovUbicaciones_2

            frmUbicar.Tag = clsLorvaLia.TipoOpcion.MovUbicar
            ' The casts assume the fields hold whole numbers that fit; a value out of range throws
            ' here.
            frmUbicar.Traspaso_Cod_Ejercicio = CShort(vsTraspasos(vsTraspasos.CurrentRowIndex, 0))
            frmUbicar.Traspaso_Alm_Origen = CShort(vsTraspasos(vsTraspasos.CurrentRowIndex, 1))
            frmUbicar.Traspaso_Codigo = CInt(vsTraspasos(vsTraspasos.CurrentRowIndex, 2))
            frmUbicar.ShowDialog()
            frmUbicar.Dispose()
            frmUbicar = Nothing

            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        End If
    End Sub

    Private Sub frmMovUbicTraspaso_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Select Case e.KeyCode
            Case Keys.Escape
                Me.Close()
                e.Handled = True
            Case Keys.Tab
                ' Tab is swallowed, so focus cannot leave the grid with the keyboard.
                e.Handled = True

        End Select
    End Sub

    Private Sub frmMovUbicTraspaso_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        modMain.OpenDatabase()

        ' Columns must exist before Cargar, because ExtenderUltColumna sizes the last one by
        ' index.
        AgregarColumna("", "Cod_Ejercicio", 0)
        AgregarColumna("Alm.Origen", "Alm_Origen", 75)
        AgregarColumna("Código", "Codigo", 60)

        Cargar()

        ' Nos aseguramos de que el foco esté en la tabla...
        vsTraspasos.Focus()
        If vsTraspasos.VisibleRowCount > 0 Then
            vsTraspasos.CurrentCell = New DataGridCell(0, 1)
        End If

        ' This lets the form's KeyDown see Escape and Tab before the focused control does.
        Me.KeyPreview = True

    End Sub

    Private Sub AgregarColumna(ByVal Titulo As String, ByVal Campo As String, ByVal Ancho As Integer)
        Dim vsColumna As New DataGridTextBoxColumn

        vsColumna.HeaderText = Titulo
        vsColumna.MappingName = Campo
        vsColumna.Width = Ancho

        vsTraspasos.TableStyles(0).GridColumnStyles.Add(vsColumna)

        vsColumna = Nothing
    End Sub

    ''' <summary>
    ''' Fills the grid width with the last column by giving it whatever the other columns leave. For
    ''' example, widths 0 and 75 in a grid 400 wide give 400 - 75 - 3 = 322.
    ''' </summary>
    Private Sub ExtenderUltColumna()
        Dim TotalGrid As Integer
        Dim NumColumna As Integer

        ' With one column this loop does not run, and the only column gets the full width minus 3.
        For NumColumna = 0 To vsTraspasos.TableStyles(0).GridColumnStyles.Count - 2
            TotalGrid += vsTraspasos.TableStyles(0).GridColumnStyles(NumColumna).Width
        Next

        vsTraspasos.TableStyles(0).GridColumnStyles(vsTraspasos.TableStyles(0).GridColumnStyles.Count - 1).Width = vsTraspasos.Width - TotalGrid - 3
    End Sub

    Private Sub vsTraspasos_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles vsTraspasos.KeyPress
        Select Case e.KeyChar
            Case ChrW(Keys.Enter)
                ' si se enmascara este carácter, no genera un sonido de error
                e.Handled = True
                ' This reuses the Accept handler, so Enter behaves the same as clicking the
                ' button.
                Call Me.cmdAceptar_Click(sender, e)
            Case ChrW(Keys.Escape)
                Me.Close()
                e.Handled = True
        End Select
    End Sub

    Private Sub frmMovUbicTraspaso_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Try
            modMain.CloseDatabase()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "LorvaLia.NET")
        End Try

    End Sub

End Class
