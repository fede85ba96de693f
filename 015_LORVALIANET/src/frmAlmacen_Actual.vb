' Lets the user pick the warehouse used for inventory, which is stored in the Almacen_Inventario
' column of the Empresas table. On load the form opens the shared SQLite connection, reads the
' currently assigned warehouse through a join and checks it again through Cargar_Almacen. The user
' types a numeric code and presses Enter to look it up in Almacenes. A found code moves focus to
' the confirmation box, where S, 5 or the Si button save it. The bolAlmExiste flag links lookup
' and save, and closing the form closes the connection.
Imports System.Data.SQLite
Imports System.ComponentModel
Imports System.Windows.Forms.Control

Public Class frmAlmacen_Actual
    ''' <summary>
    ''' Set True only after a lookup finds the code now in txtAlmacen, and cleared on focus or any
    ''' text change, so a save always matches the shown code.
    ''' </summary>
    Dim bolAlmExiste As Boolean
    Private Sub txtAlmacen_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtAlmacen.GotFocus
        bolAlmExiste = False
        Me.txtAlmacen.BackColor = Color.Yellow 'Cambiamos Color

    End Sub

    Private Sub txtAlmacen_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtAlmacen.KeyDown
        Select Case e.KeyCode
            Case Keys.Escape
                cmdSalir_Click(sender, e)
        End Select
    End Sub

    ''' <summary>
    ''' Backspace passes through, Tab is swallowed and Enter runs the lookup. Any other character is
    ''' kept only if IsNumeric accepts it, so typing 1, 2 then Enter looks up code 12.
    ''' </summary>
    Private Sub txtAlmacen_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtAlmacen.KeyPress

        Select Case e.KeyChar
            Case Chr(Keys.Back)

            Case Chr(Keys.Tab) 'SI presiona la tecla tabulador lo eliminamos
                e.Handled = True

            Case Chr(Keys.Enter)
                e.Handled = True
                Cargar_Almacen()
            Case Else
                If Not IsNumeric(e.KeyChar) Then
                    e.Handled = True
                End If
        End Select
    End Sub

    Private Sub txtAlmacen_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtAlmacen.LostFocus
        Me.txtAlmacen.BackColor = Color.White 'Cambiamos Color
    End Sub

    Private Sub txtAlmacen_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtAlmacen.TextChanged
        bolAlmExiste = False

    End Sub

    Private Sub cmdSalir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSalir.Click
        Me.Close()
    End Sub

    Private Sub txtConforme_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtConforme.GotFocus
        Me.cmdSi.Visible = True
        Me.cmdNo.Visible = True
        Me.txtConforme.BackColor = Color.Yellow 'Cambiamos Color
    End Sub

    ''' <summary>
    ''' Only S or 5 (save) and N, 0 or Escape (clear and retype) act, and the check is
    ''' case-sensitive, so a lowercase s is swallowed. Every key is marked handled, so this box
    ''' never holds text.
    ''' </summary>
    Private Sub txtConforme_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtConforme.KeyPress
        Select Case e.KeyChar
            Case Chr(Keys.Escape), "N"c, "0"c
                e.Handled = True
                txtAlmacen.Text = Nothing
                txtAlmacen.Focus()

            Case "S"c, "5"c
                e.Handled = True
                Grabar_Almacen()
            Case Else
                'Para que solo ingrese S ó N
                e.Handled = True
        End Select
    End Sub

    Private Sub txtConforme_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtConforme.LostFocus
        Me.txtConforme.BackColor = Color.White 'Cambiamos Color
    End Sub


    Private Sub cmdSi_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSi.Click
        Grabar_Almacen()
    End Sub


    ''' <summary>
    ''' If no confirmed lookup exists, this runs Cargar_Almacen instead and returns, so the user
    ''' must confirm again. Val turns the text into a number, so "12" gives 12 and empty text gives
    ''' 0. The UPDATE has no WHERE, so it sets every Empresas row. The form closes only when the
    ''' statement succeeds; on an error it shows the message and stays open.
    ''' </summary>
    Private Sub Grabar_Almacen()
        Dim cmdAlmacen As SQLiteCommand = Nothing
        Dim strSql As String = Nothing

        If Not bolAlmExiste Then
            Cargar_Almacen()
            Exit Sub
        End If

        strSql = "UPDATE Empresas SET Almacen_Inventario=" & Val(txtAlmacen.Text)
        Try
            cmdAlmacen = New SQLiteCommand(strSql, conAlrivanM)
            cmdAlmacen.ExecuteNonQuery()
            Me.Close()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "LorvaLia.NET")
        Finally
            If cmdAlmacen IsNot Nothing Then cmdAlmacen.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' On a match this shows the name, sets the flag and focuses txtConforme, whose GotFocus shows
    ''' the Si and No buttons. Otherwise it shows a not-found message and selects the code for
    ''' retyping. Readers are closed before their commands are disposed.
    ''' </summary>
    Private Function Cargar_Almacen() As Boolean
        Dim cdoExiste As SQLiteCommand = Nothing
        Dim rdoExiste As SQLiteDataReader = Nothing
        Dim strsql As String

        Try
            strsql = "SELECT * FROM Almacenes WHERE Codigo = " & Val(txtAlmacen.Text)
            cdoExiste = New SQLiteCommand(strsql, conAlrivanM)
            rdoExiste = cdoExiste.ExecuteReader

            If rdoExiste.Read Then
                lblAlmacen.Text = rdoExiste("Nombre").ToString
                bolAlmExiste = True
                txtConforme.Focus()

            Else
                Me.lblAlmacen.Text = "EL ALMACÉN " & txtAlmacen.Text & " NO EXISTE"
                txtAlmacen.SelectAll()
                bolAlmExiste = False
                txtAlmacen.Focus()
            End If

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "LorvaLia.NET")
            txtAlmacen.Focus()
        Finally

            If rdoExiste IsNot Nothing AndAlso Not rdoExiste.IsClosed Then rdoExiste.Close()
            If rdoExiste IsNot Nothing Then rdoExiste.Dispose()
            If cdoExiste IsNot Nothing Then cdoExiste.Dispose()
        End Try

    End Function

    Private Sub cmdNo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdNo.Click
        txtAlmacen.Text = Nothing
        txtAlmacen.Focus()
    End Sub

    ''' <summary>
    ''' Pairs with OpenDatabase in Load, so the shared connection is open only while this form is.
    ''' </summary>
    Private Sub frmAlmacen_Inventario_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        CloseDatabase()
    End Sub

    Private Sub frmAlmacen_Inventario_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim cdoResults As SQLiteCommand = Nothing
        Dim rdoResults As SQLiteDataReader = Nothing
        Dim strsql As String

        ' This must run before any query, since both lookups use conAlrivanM.
        OpenDatabase()

        Try
            'Comparar con campo Almacen_Inventario de tabla Empresas
            strsql = "SELECT Almacenes.Codigo, Almacenes.Nombre " _
            & "FROM Almacenes  INNER JOIN Empresas ON " _
            & "Almacenes.Codigo=Empresas.Almacen_Inventario "

            cdoResults = New SQLiteCommand(strsql, conAlrivanM)
            rdoResults = cdoResults.ExecuteReader

            If rdoResults.Read Then
                txtAlmacen.Text = rdoResults("Codigo").ToString
                lblAlmacen.Text = rdoResults("Nombre").ToString
                ' Set after the text assignment because that assignment raises TextChanged, which
                ' clears the flag.
                bolAlmExiste = True
                ' Closed before Cargar_Almacen so its reader does not open while this one is still
                ' open on the same connection.
                rdoResults.Close()
                Cargar_Almacen()
            Else
                ' Set before the label so the message reads with this code: EL ALMACÉN 0 NO
                ' EXISTE.
                txtAlmacen.Text = "0"
                lblAlmacen.Text = "EL ALMACÉN " & txtAlmacen.Text & " NO EXISTE"
                txtAlmacen.SelectAll()
                bolAlmExiste = False
            End If

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "LorvaLia.NET")
            txtAlmacen.Focus()
        Finally

            ' IsClosed is checked because the found branch has already closed this reader.
            If rdoResults IsNot Nothing AndAlso Not rdoResults.IsClosed Then rdoResults.Close()
            If rdoResults IsNot Nothing Then rdoResults.Dispose()
            If cdoResults IsNot Nothing Then cdoResults.Dispose()

        End Try

    End Sub

    Private Sub txtConforme_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtConforme.TextChanged

    End Sub

    Private Sub txtCaption_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub
End Class
