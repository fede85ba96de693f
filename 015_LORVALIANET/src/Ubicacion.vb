Imports System.Runtime.InteropServices

Public Class Ubicacion

    Public Cod_Almacen As Integer

#Region "Variables Globales"
    Private mForeColor As Color
    ''' <summary>
    ''' When true, Blink stops waiting and leaves its loop at the next check.
    ''' </summary>
    Private mblnCancel As Boolean

    ''' <summary>
    ''' Set while Blink runs, because DoEvents can dispatch a second Blink call that would otherwise
    ''' start a nested flash.
    ''' </summary>
    Dim blnFlag As Boolean

    Private Const WM_USER As Integer = 1024
    Private Const WM_SETKEYPAD As Integer = 1526

    Private hwndTaskBar As IntPtr

#End Region

#Region "Funciones"

    ''' <summary>
    ''' Flashes all five boxes red, then white, twice, holding each color about 100 ms, so a flash
    ''' lasts about 400 ms. Every box ends white, which overwrites a focused box's yellow.
    ''' </summary>
    Public Sub Blink()

        Dim lngLoop As Integer
        Dim enEnd As Date

        If Not blnFlag Then
            blnFlag = True

            For lngLoop = 0 To 1

                txtCompo_0.BackColor = Color.Red
                txtCompo_1.BackColor = Color.Red
                txtCompo_2.BackColor = Color.Red
                txtCompo_3.BackColor = Color.Red
                txtCompo_4.BackColor = Color.Red

                enEnd = Now.AddMilliseconds(100)
                ' Busy-waits until the deadline while pumping messages so the screen repaints and
                ' input keeps flowing.
                Do While enEnd > Now And mblnCancel = False
                    System.Windows.Forms.Application.DoEvents()
                Loop

                ' Cancelling here leaves the boxes red, because the white step is skipped.
                If mblnCancel Then
                    Exit For
                End If

                txtCompo_0.BackColor = Color.White
                txtCompo_1.BackColor = Color.White
                txtCompo_2.BackColor = Color.White
                txtCompo_3.BackColor = Color.White
                txtCompo_4.BackColor = Color.White

                enEnd = Now.AddMilliseconds(100)
                Do While enEnd > Now And mblnCancel = False
                    System.Windows.Forms.Application.DoEvents()
                Loop

                If mblnCancel Then
                    Exit For
                End If

            Next lngLoop

            blnFlag = False

        End If

    End Sub

    Private Sub SendTab()

        ' Presionar la tecla TAB (posiciona el foco en el siguiente campo)
        keybd_event(9, 0, 0, 0)
        ' Flag 2 sends the key-up event; without it Tab would stay pressed.
        keybd_event(9, 0, 2, 0)

    End Sub

    Private Sub SendShiftTab()

        ' Presionar simultaneamente las teclas SHIFT y TAB
        keybd_event(16, 0, 0, 0)
        keybd_event(9, 0, 0, 0)
        ' Shift is held down until after Tab is pressed, then both keys are released.
        keybd_event(16, 0, 2, 0)
        keybd_event(9, 0, 2, 0)
    End Sub


    Private Sub UserControl1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Click

    End Sub

#Region "Versión Pocket PC"

    ''' <summary>
    ''' Holds the name of the highest-index enabled box, which KeyPress and LostFocus use to set
    ''' UltimoControl.
    ''' </summary>
    Dim strUltControl As String

    ''' <summary>
    ''' Receives focus when Enter is pressed in the last enabled box; when Nothing, a TAB is sent
    ''' instead.
    ''' </summary>
    Public ControlFoco As Control
    Public UltimoControl As Boolean

    <DllImport("coredll.dll", EntryPoint:="keybd_event")> _
    Private Shared Sub keybd_event(ByVal bVk As Byte, ByVal bScan As Byte, ByVal dwFlags As Integer, ByVal dwExtraInfo As Integer)
    End Sub

    <DllImport("coredll.dll", EntryPoint:="SendMessage")> _
    Private Shared Function SendMessage(ByVal hWnd As IntPtr, ByVal msg As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As UShort
    End Function

    <DllImport("KBDStatus.dll", EntryPoint:="DLKBD_SetYellowMode")> _
    Private Shared Sub DLKBD_SetYellowMode(ByVal fEstado As Boolean)
    End Sub

    ''' <summary>
    ''' Enables box shtIndex only when strTitulo is non-empty; the title text itself is not
    ''' displayed. strTitulo must not be Nothing, since its Length is read. Example: if boxes 0–2
    ''' are enabled and 3–4 are not, the rescan leaves strUltControl set to txtCompo_2's name. If no
    ''' box is enabled, the previous name stays.
    ''' </summary>
    Public Sub Titulo(ByVal shtIndex As Short, ByVal strTitulo As String)

        Select Case shtIndex
            Case 0
                txtCompo_0.Enabled = (strTitulo.Length > 0)
            Case 1
                txtCompo_1.Enabled = (strTitulo.Length > 0)
            Case 2
                txtCompo_2.Enabled = (strTitulo.Length > 0)
            Case 3
                txtCompo_3.Enabled = (strTitulo.Length > 0)
            Case 4
                txtCompo_4.Enabled = (strTitulo.Length > 0)
        End Select

        If txtCompo_0.Enabled Then
            strUltControl = txtCompo_0.Name
        End If
        If txtCompo_1.Enabled Then
            strUltControl = txtCompo_1.Name
        End If
        If txtCompo_2.Enabled Then
            strUltControl = txtCompo_2.Name
        End If
        If txtCompo_3.Enabled Then
            strUltControl = txtCompo_3.Name
        End If
        If txtCompo_4.Enabled Then
            strUltControl = txtCompo_4.Name
        End If

    End Sub

    ''' <summary>
    ''' Any index outside 0–4 returns Nothing.
    ''' </summary>
    Public Function Componente(ByVal shtIndex As Short) As String

        Select Case shtIndex
            Case 0
                Componente = txtCompo_0.Text
            Case 1
                Componente = txtCompo_1.Text
            Case 2
                Componente = txtCompo_2.Text
            Case 3
                Componente = txtCompo_3.Text
            Case 4
                Componente = txtCompo_4.Text
            Case Else
                Return Nothing
        End Select

    End Function

    ''' <summary>
    ''' Indices outside 0–4 are ignored.
    ''' </summary>
    Public Sub Tipo_Compo(ByVal shtIndex As Short, ByVal strTipo As String)

        Select Case shtIndex
            Case 0
                txtCompo_0.Tag = strTipo
            Case 1
                txtCompo_1.Tag = strTipo
            Case 2
                txtCompo_2.Tag = strTipo
            Case 3
                txtCompo_3.Tag = strTipo
            Case 4
                txtCompo_4.Tag = strTipo
        End Select

    End Sub

    ''' <summary>
    ''' Clears text only; enabled state, colors and UltimoControl are untouched.
    ''' </summary>
    Public Sub Limpiar()

        txtCompo_0.Text = Nothing
        txtCompo_1.Text = Nothing
        txtCompo_2.Text = Nothing
        txtCompo_3.Text = Nothing
        txtCompo_4.Text = Nothing

    End Sub

    ''' <summary>
    ''' Writes the mode to the registry as CurKeyMode under ControlPanel\Keybd, then notifies the
    ''' window held in hwndTaskBar.
    ''' </summary>
    Private Sub SetActualMode(ByVal nMode As Int32)
        clsRegistro.CreateValueDWORD("ControlPanel\Keybd", "CurKeyMode", nMode)

        ' Activar el teclado virtual
        SendMessage(hwndTaskBar, WM_SETKEYPAD, 0, nMode)
        SendMessage(hwndTaskBar, WM_SETKEYPAD, 0, nMode)
    End Sub

    Private Sub txtCompo_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtCompo_0.GotFocus, txtCompo_1.GotFocus, txtCompo_2.GotFocus, txtCompo_3.GotFocus, txtCompo_4.GotFocus
        Dim txtControl As TextBox

        txtControl = CType(sender, TextBox)
        DLKBD_SetYellowMode(False)
        ' Selecting all text lets the first keystroke replace the old value.
        txtControl.SelectAll()
        If txtControl.Enabled Then
            txtControl.BackColor = System.Drawing.Color.Yellow
        End If

        ' Raises this control's own GotFocus so the parent sees focus arriving at any box.
        MyBase.OnGotFocus(e)
    End Sub

    Private Sub txtCompo_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtCompo_0.KeyDown, txtCompo_1.KeyDown, txtCompo_2.KeyDown, txtCompo_3.KeyDown, txtCompo_4.KeyDown
        ' Forwards the key to this control's KeyDown so the parent can react to keys typed in any
        ' box.
        MyBase.OnKeyDown(e)
    End Sub

    Private Sub txtCompo_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtCompo_0.KeyPress, txtCompo_1.KeyPress, txtCompo_2.KeyPress, txtCompo_3.KeyPress, txtCompo_4.KeyPress
        Dim txtControl As TextBox

        txtControl = CType(sender, TextBox)
        Select Case e.KeyChar
            Case Chr(13)
                ' Evitar que suenen los "beeps" del sistema
                ' cuando se presiona la tecla RETURN.
                If txtControl.Text <> Nothing Then
                    If txtControl.Name = strUltControl Then
                        UltimoControl = True
                        DLKBD_SetYellowMode(False)
                        If Not ControlFoco Is Nothing Then
                            ControlFoco.Focus()
                        Else
                            SendTab()
                        End If
                    Else
                        UltimoControl = False
                        DLKBD_SetYellowMode(False)
                        SendTab()
                    End If

                    ' Marked handled only when the box had text, so Enter in an empty box is still
                    ' processed normally.
                    e.Handled = True
                End If

            Case Chr(39)
                ' La tecla [ABC] actúa como TAB
                SendTab()
            Case Chr(37)
                ' La tecla SHIFT actúa como SHIFT-TAB
                SendShiftTab()
            ' Escape and the period character are swallowed, so they never reach the box.
            Case Chr(27)
                e.Handled = True
            Case Chr(46)
                e.Handled = True
        End Select

    End Sub

    Private Sub txtCompo_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtCompo_0.LostFocus, txtCompo_1.LostFocus, txtCompo_2.LostFocus, txtCompo_3.LostFocus, txtCompo_4.LostFocus
        Dim txtControl As TextBox

        txtControl = CType(sender, TextBox)

        ' Uppercasing here means Componente returns uppercase text once a box has lost focus; it
        ' also raises TextChanged.
        txtControl.Text = txtControl.Text.ToUpper
        txtControl.BackColor = Color.White

        DLKBD_SetYellowMode(False)

        MyBase.OnLostFocus(e)

        ' Recomputed on every exit, so UltimoControl reflects whether the box just left was the
        ' last enabled one.
        If txtControl.Name = strUltControl Then
            UltimoControl = True
        Else
            UltimoControl = False
        End If

    End Sub

#End Region

#End Region

    Private Sub txtCompo_4_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtCompo_4.TextChanged

    End Sub
End Class
