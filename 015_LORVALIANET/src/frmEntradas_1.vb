' A goods-receipt entry screen. The user types a delivery note number and a supplier code, then
' confirms, and the form opens a detail form for that pair. Cargar_Proveedor validates the
' supplier and fills lstProv with it plus every supplier whose Padre is its code, keeping their
' codes in lngProv at matching indexes. bolExiste records whether the code now in txtProv has been
' validated, and Salir proceeds only when it is True. The F1/F4 buttons change meaning with focus:
' on the supplier box they open lookup dialogs, and elsewhere they mean yes and no.
Option Explicit On
Option Strict On

Imports System.ComponentModel
Imports System.Data.SQLite

Public Class frmEntradas_1

    ''' <summary>
    ''' Not read here except to pass it on to whichever detail form Salir opens.
    ''' </summary>
    Public ControlArticuloProv As Boolean
    ''' <summary>
    ''' Must be True together with the Cap_ComprasUbicar parameter for Salir to open
    ''' frmEntradas_2_Ubic instead of frmEntradas_2.
    ''' </summary>
    Public ControlUbicaciones As Boolean
    ''' <summary>
    ''' True only after a successful lookup or a list selection. It is cleared whenever txtProv
    ''' gains focus or its text changes, so Salir never accepts an edited, unvalidated code.
    ''' </summary>
    Private bolExiste As Boolean
    ''' <summary>
    ''' Parallel to lstProv.Items: element i holds the supplier code of list item i, and element 0
    ''' is always the looked-up supplier itself.
    ''' </summary>
    Private lngProv() As Long
    ''' <summary>
    ''' When True, the delivery note accepts only digits and separators and is limited to 9
    ''' characters.
    ''' </summary>
    Private bolSoloNumerico As Boolean
    Private bolComprasUbic As Boolean

    ''' <summary>
    ''' Val reads the leading digits, so "12a" looks up 12 and an empty box looks up 0.
    ''' </summary>
    Private Sub Cargar_Proveedor()
        Dim objProveedor As clsProveedor
        Dim objCmdProveedor As SQLiteCommand = Nothing
        Dim dtrConsulta As SQLiteDataReader = Nothing
        Dim intContador As Integer
        Dim strSQL As String = Nothing

        lstProv.Items.Clear()

        Try

            objProveedor = New clsProveedor

            If objProveedor.Cargar(CInt(Val(txtProv.Text))) = True Then
                lblProv.Text = objProveedor.Nombre
                bolExiste = True

                intContador = 0
                ' ReDim Preserve to index 0 shrinks the array to one element, discarding codes
                ' left from a previous lookup.
                ReDim Preserve lngProv(intContador)
                lngProv(intContador) = objProveedor.Codigo
                ' The trade name is shown when present, otherwise the legal name; the same rule
                ' applies to each child row.
                If objProveedor.Nombre_Comercial <> String.Empty Then
                    lstProv.Items.Add(objProveedor.Nombre_Comercial)
                Else
                    lstProv.Items.Add(objProveedor.Nombre)
                End If
                intContador += 1

                strSQL = "SELECT Codigo, Nombre, Nombre_Comercial FROM Proveedores WHERE Padre = @Padre"
                objCmdProveedor = New SQLiteCommand(strSQL, conAlrivanM)
                objCmdProveedor.Parameters.AddWithValue("@Padre", objProveedor.Codigo)
                dtrConsulta = objCmdProveedor.ExecuteReader()
                While dtrConsulta.Read
                    If dtrConsulta.Item("Nombre_Comercial").ToString <> String.Empty Then
                        lstProv.Items.Add(dtrConsulta.Item("Nombre_Comercial"))
                    Else
                        lstProv.Items.Add(dtrConsulta.Item("Nombre"))
                    End If

                    ' The array grows by one per row, so a supplier with two children ends with
                    ' three codes at indexes 0 to 2.
                    ReDim Preserve lngProv(intContador)
                    lngProv(intContador) = CLng(dtrConsulta.Item("Codigo"))
                    intContador += 1
                End While

                dtrConsulta.Close()
                dtrConsulta.Dispose()
                objCmdProveedor.Dispose()

                ' The list appears only when children exist. Setting SelectedIndex to 0 raises
                ' SelectedIndexChanged, which rewrites txtProv from lngProv(0) and re-sets
                ' bolExiste.
                If lstProv.Items.Count > 1 Then
                    lstProv.Visible = True
                    lstProv.SelectedIndex = 0
                    lstProv.Focus()
                Else
                    lstProv.Visible = False
                    txtConforme.Focus()
                End If
            Else
                lblProv.Text = "EL PROVEEDOR " & txtProv.Text & " NO EXISTE"
                ' Selecting the text lets the next digits typed replace the rejected code.
                txtProv.SelectAll()
                bolExiste = False
            End If

        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly Or MsgBoxStyle.Critical, "LorvaLia.NET")
            txtProv.Focus()
        Finally
            objProveedor = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Releases the connection opened in Load.
    ''' </summary>
    Private Sub frmEntradas_1_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Closed
        CloseDatabase()
    End Sub

    ''' <summary>
    ''' Load sets KeyPreview, so F1 and F4 reach this handler from any control. They act as button
    ''' clicks, so their effect depends on the current button captions.
    ''' </summary>
    Private Sub frmEntradas_1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Select Case e.KeyCode
            Case Keys.F1
                cmdSi_Click(sender, e)
            Case Keys.F4
                cmdNo_Click(sender, e)
        End Select
    End Sub

    Private Sub frmEntradas_1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim strDoc As String

        OpenDatabase()

        txtAlbaran.Focus()
        Me.KeyPreview = True

        lstProv.Visible = False


        ' CBool runs only on a non-empty value; an absent parameter leaves numeric-only mode off.
        strDoc = DevParametros("Compras_DocumentoNumerico")

        ' Val turns a missing or blank parameter into 0, so location capture defaults to off.
        bolComprasUbic = CBool(Val(DevParametros("Cap_ComprasUbicar")))

        If strDoc <> "" Then
            bolSoloNumerico = CBool(strDoc)
        End If

    End Sub

    Private Sub txtAlbaran_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txtAlbaran.KeyPress

        Select Case e.KeyChar
            ' Backspace and the separators / - : . fall through untouched.
            Case ChrW(Keys.Back)
            Case ChrW(Keys.Tab)
                e.Handled = True
            ' Enter is swallowed and moves on to the supplier code.
            Case ChrW(Keys.Enter)
                e.Handled = True

                txtProv.Focus()
            Case "/"c, "-"c, ":"c, "."c
            Case Else
                If bolSoloNumerico = True Then
                    If Char.IsDigit(e.KeyChar) = False Then
                        e.Handled = True
                    End If
                Else
                    If Char.IsLetterOrDigit(e.KeyChar) = False Then
                        e.Handled = True
                    End If
                End If
        End Select

    End Sub

    Private Sub txtProv_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txtProv.KeyPress
        Select Case e.KeyChar
            ' Only Backspace and digits reach the box; Enter runs the lookup instead of inserting
            ' a character.
            Case ChrW(Keys.Back)
            Case ChrW(Keys.Tab)
                e.Handled = True
            Case ChrW(Keys.Enter)

                e.Handled = True

                Call Cargar_Proveedor()

            Case Else
                If IsNumeric(e.KeyChar) = False Then
                    e.Handled = True
                End If

        End Select

    End Sub

    Private Sub txtProv_GotFocus(sender As Object, e As System.EventArgs) Handles txtProv.GotFocus

        bolExiste = False

        ' These captions are what make cmdSi and cmdNo open lookup dialogs, because both click
        ' handlers branch on their own caption text.
        cmdSi.Text = "F1 - CONS.ALFA"
        cmdNo.Text = "F4 - CONS.xART"

        txtProv.BackColor = Color.Yellow

    End Sub

    Private Sub txtProv_TextChanged(sender As Object, e As System.EventArgs) Handles txtProv.TextChanged
        bolExiste = False
    End Sub

    Private Sub cmdSi_Click(sender As System.Object, e As System.EventArgs) Handles cmdSi.Click

        Dim frmProvConsulta As frmProvConsulta

        ' "F1 - SI" means the user is confirming; any other caption means the alphabetical
        ' supplier lookup.
        If cmdSi.Text = "F1 - SI" Then
            Call Salir()
        Else

            frmProvConsulta = New frmProvConsulta()
            frmProvConsulta.ShowDialog()

            ' A Proveedor of 0 or less means the dialog closed without a choice, so the supplier
            ' fields are cleared.
            If frmProvConsulta.Proveedor > 0 Then
                txtProv.Text = frmProvConsulta.Proveedor.ToString
                Call Cargar_Proveedor()
            Else
                txtProv.Text = Nothing
                lblProv.Text = Nothing
                txtProv.Focus()
            End If

            frmProvConsulta.Dispose()
            frmProvConsulta = Nothing

        End If
    End Sub

    Private Sub cmdNo_Click(sender As System.Object, e As System.EventArgs) Handles cmdNo.Click
        Dim frmEntradas_3 As frmEntradas_3

        ' "F4 - NO" discards the entry and restarts at the delivery note; otherwise it opens the
        ' article-based supplier lookup in frmEntradas_3.
        If cmdNo.Text = "F4 - NO" Then
            txtProv.Text = Nothing
            lblProv.Text = Nothing
            txtAlbaran.Text = Nothing
            lstProv.Visible = False
            txtAlbaran.Focus()
        Else

            frmEntradas_3 = New frmEntradas_3()
            frmEntradas_3.ShowDialog()

            If frmEntradas_3.Proveedor > 0 Then
                txtProv.Text = frmEntradas_3.Proveedor.ToString
                Call Cargar_Proveedor()
            Else
                txtProv.Text = Nothing
                lblProv.Text = Nothing
                txtProv.Focus()
            End If

            frmEntradas_3.Dispose()
            frmEntradas_3 = Nothing

        End If
    End Sub

    Private Sub cmdSalir_Click(sender As System.Object, e As System.EventArgs) Handles cmdSalir.Click
        Me.Close()
    End Sub

    Private Sub Salir()
        Dim frmEntradas_2 As frmEntradas_2
        Dim frmEntradas_2_Ubic As frmEntradas_2_Ubic

        ' Without a validated supplier, focus goes back to the code box and nothing opens.
        If bolExiste = False Then
            txtProv.Focus()
        Else

            ' Location capture needs both the stored parameter and the caller's ControlUbicaciones
            ' flag.
            If bolComprasUbic = True And ControlUbicaciones = True Then
                frmEntradas_2_Ubic = New frmEntradas_2_Ubic()
                ' Val takes the leading digits, matching how Cargar_Proveedor read the same text.
                frmEntradas_2_Ubic.Proveedor = CInt(Val(txtProv.Text))
                frmEntradas_2_Ubic.Albaran = txtAlbaran.Text.Trim
                frmEntradas_2_Ubic.ControlArticuloProv = ControlArticuloProv
                frmEntradas_2_Ubic.ShowDialog()
                frmEntradas_2_Ubic.Dispose()
                frmEntradas_2_Ubic = Nothing
            Else
                frmEntradas_2 = New frmEntradas_2()
                frmEntradas_2.Proveedor = CInt(Val(txtProv.Text))
                frmEntradas_2.Albaran = txtAlbaran.Text.Trim
                frmEntradas_2.ControlArticuloProv = ControlArticuloProv
                frmEntradas_2.ShowDialog()
                frmEntradas_2.Dispose()
                frmEntradas_2 = Nothing
            End If

            ' Once the modal detail form closes, every field is reset so the next delivery note
            ' can be entered.
            txtAlbaran.Text = Nothing
            txtProv.Text = Nothing
            lblProv.Text = Nothing
            txtConforme.Text = Nothing
            lstProv.Visible = False
            txtAlbaran.Focus()


        End If

    End Sub

    Private Sub txtConforme_GotFocus(sender As Object, e As System.EventArgs) Handles txtConforme.GotFocus
        txtConforme.BackColor = Color.Yellow
        ' Focus here switches F1/F4 back to yes and no.
        cmdSi.Text = "F1 - SI"
        cmdNo.Text = "F4 - NO"
    End Sub

    Private Sub txtAlbaran_GotFocus(sender As Object, e As System.EventArgs) Handles txtAlbaran.GotFocus
        txtAlbaran.BackColor = Color.Yellow
        cmdSi.Text = "F1 - SI"
        cmdNo.Text = "F4 - NO"
    End Sub

    Private Sub txtProv_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles txtProv.KeyDown

        Select Case e.KeyCode
            Case Keys.Escape
                txtProv.Text = Nothing
                lblProv.Text = Nothing
                txtAlbaran.Focus()

            ' Because txtProv has focus, its caption is "F1 - CONS.ALFA", so F3 opens the
            ' alphabetical lookup.
            Case Keys.F3
                cmdSi_Click(sender, e)

        End Select

    End Sub

    Private Sub txtAlbaran_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles txtAlbaran.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        End If
    End Sub

    Private Sub txtAlbaran_LostFocus(sender As Object, e As System.EventArgs) Handles txtAlbaran.LostFocus
        txtAlbaran.BackColor = Color.White
    End Sub

    Private Sub txtProv_LostFocus(sender As Object, e As System.EventArgs) Handles txtProv.LostFocus
        txtProv.BackColor = Color.White
    End Sub

    Private Sub txtConforme_LostFocus(sender As Object, e As System.EventArgs) Handles txtConforme.LostFocus
        txtConforme.BackColor = Color.White
    End Sub

    ''' <summary>
    ''' txtCaption never keeps focus; it always hands it to the delivery note box.
    ''' </summary>
    Private Sub txtCaption_GotFocus(sender As Object, e As System.EventArgs) Handles txtCaption.GotFocus
        txtAlbaran.Focus()
    End Sub

    Private Sub txtConforme_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txtConforme.KeyPress
        ' Every key is swallowed, so this box never holds text and acts only as a yes/no prompt.
        ' The match is case-sensitive, so a lowercase "s" or "n" does nothing.
        Select Case e.KeyChar
            Case ChrW(Keys.Escape), "N"c, "0"c
                e.Handled = True

                txtProv.Text = Nothing
                lblProv.Text = Nothing
                txtAlbaran.Text = Nothing
                lstProv.Visible = False
                txtAlbaran.Focus()
            Case "S"c, "5"c
                e.Handled = True
                Call Salir()
            Case Else
                e.Handled = True
        End Select

    End Sub

    Private Sub txtConforme_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtConforme.TextChanged

    End Sub

    Private Sub txtAlbaran_TextChanged(sender As Object, e As System.EventArgs) Handles txtAlbaran.TextChanged

    End Sub

    Private Sub lblProv_ParentChanged(sender As Object, e As System.EventArgs) Handles lblProv.ParentChanged

    End Sub

    Private Sub lstProv_GotFocus(sender As Object, e As System.EventArgs) Handles lstProv.GotFocus

        lstProv.BackColor = Color.Yellow

        cmdSi.Text = "F1 - SI"
        cmdNo.Text = "F4 - NO"

    End Sub

    Private Sub lstProv_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles lstProv.KeyDown
        ' Pressing Up on the first item leaves the list and returns to the code box.
        If e.KeyCode = Keys.Up And lstProv.SelectedIndex = 0 Then
            txtProv.Focus()
        End If

    End Sub

    Private Sub lstProv_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles lstProv.KeyPress

        ' Enter accepts the highlighted supplier and moves to confirmation.
        If e.KeyChar = ChrW(Keys.Enter) Then
            txtConforme.Focus()
        End If
    End Sub

    Private Sub lstProv_LostFocus(sender As Object, e As System.EventArgs) Handles lstProv.LostFocus
        lstProv.BackColor = Color.White
    End Sub

    Private Sub lstProv_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles lstProv.SelectedIndexChanged
        ' The index is -1 when the list is cleared, which would not be a valid lngProv index.
        If lstProv.SelectedIndex >= 0 Then
            ' Setting the text raises TextChanged, which clears bolExiste, so the flag is set True
            ' afterwards.
            txtProv.Text = lngProv(lstProv.SelectedIndex).ToString
            lblProv.Text = lstProv.Text
            bolExiste = True
        End If

    End Sub

    Private Sub txtAlbaran_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txtAlbaran.Validating

        If bolSoloNumerico = True Then
            ' In numeric mode a 10-character note such as "1234567890" cancels validation and
            ' keeps focus here.
            If Len(txtAlbaran.Text) > 9 Then
                e.Cancel = True
            End If
        End If

    End Sub

End Class
