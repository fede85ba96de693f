' Shows a menu form with a battery gauge, a version label and buttons to set the current
' warehouse, leave the application or close the menu. Load saves the battery label's original
' colour before the first battery reading, so a later reading of 20 or more can restore it after a
' red warning. A timer repeats that reading, and keys 1, 2, 0, Escape and Enter map onto the same
' button handlers.
Imports System.IO
Public Class frmMenu_Otros
    Private m_cColorBateria As Color

    Private Sub frmMenu_Otros_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        m_cColorBateria = lblBateria.ForeColor
        NivelBateria()
        tmrBateria.Enabled = True
        lblI.Text = "---"
        cmdSalirWindowsCE.Visible = True
        pgb.Visible = False
        MostrarVersion()
    End Sub

    Private Sub ProcesaTeclado(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown, cmdEstablecerAlmacen.KeyDown, cmdSalirWindowsCE.KeyDown, cmdSalir.KeyDown
        Select Case e.KeyCode
            Case Keys.D1
                cmdEstablecerAlmacen_Click(sender, e)
            Case Keys.D2
                cmdSalirWindowsCE_Click(sender, e)
            Case Keys.Escape, Keys.D0
                cmdSalir_Click(sender, e)
            ' F10 creates a clsVelrara and calls its Shutdown method.
            Case Keys.F10
                Dim s As New clsVelrara
                s.Shutdown()
                s = Nothing
        End Select
    End Sub
    Private Sub ProcesarEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress, cmdEstablecerAlmacen.KeyPress, cmdSalirWindowsCE.KeyPress, cmdSalir.KeyPress
        ' The button's Tag is added to Keys.D0, so a Tag of 1 becomes Keys.D1 and opens the
        ' warehouse form.
        If e.KeyChar = Chr(Keys.Enter) Then
            ProcesaTeclado(sender, New KeyEventArgs(CType(CInt(CType(sender, Button).Tag) + Keys.D0, Keys)))
        End If
    End Sub
    Private Sub cmdSalir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSalir.Click
        tmrBateria.Enabled = False
        Close()
    End Sub

    Private Sub cmdSalirWindowsCE_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSalirWindowsCE.Click
        GC.Collect()
        modMain.Salir()
    End Sub
    Private Sub NivelBateria()
        Dim b As New clsBattery
        Dim l_iNivel As Short = b.Dev_Nivel
        Select Case l_iNivel
            ' A reading of -1 or 255 counts as unknown. Values outside both cases leave the label
            ' and bar as they were.
            Case -1, 255
                lblBateria.Text = "Nivel de Batería: (?)"
                lblBateria.ForeColor = Color.Red
                pgbBateria.Value = 0
            Case 0 To 100
                pgbBateria.Value = b.Dev_Nivel()
                lblBateria.Text = "Nivel de Batería: " & pgbBateria.Value & " %"
                ' Levels below 20 turn red. Otherwise the colour saved at load is restored.
                If pgbBateria.Value < 20 Then
                    lblBateria.ForeColor = Color.Red
                Else
                    lblBateria.ForeColor = m_cColorBateria
                End If
        End Select
        b = Nothing
    End Sub
    Private Sub MostrarVersion()
        Dim s As StreamReader
        Dim Version As String = ""
        Try
            ' Any failure to open or read the file shows "Desconocida". On success, the whole file
            ' content becomes the label text.
            s = File.OpenText("\" & modMain.AppPath & "\Alrivan\LorvaLia.NET\version.txt")
            Version = s.ReadToEnd
            s.Close()
            lblVersion.Text = Version
        Catch ex As Exception
            lblVersion.Text = "Desconocida"
        End Try
    End Sub
    Private Sub tmrBateria_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrBateria.Tick
        NivelBateria()
    End Sub
    Private Function GetNumRegistros(ByVal fich As String) As Integer
        Dim f As StreamReader = Nothing
        ' A missing or unreadable file returns 0. A three-line file returns 3, and an empty file
        ' returns 1.
        GetNumRegistros = 0
        Try
            f = New StreamReader(fich)
            f.ReadLine()
            GetNumRegistros = 1
            Do Until f.EndOfStream = True
                f.ReadLine()
                GetNumRegistros += 1
            Loop
        Catch ex As Exception

        Finally
            If f IsNot Nothing Then f.Close()
        End Try
    End Function

    Private Sub txtCaption_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCaption.GotFocus
        ' Focus moves straight to the exit button, so the caption box never keeps it.
        cmdSalirWindowsCE.Focus()
    End Sub

    Private Sub cmdEstablecerAlmacen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdEstablecerAlmacen.Click
        Dim [oF] As frmAlmacen_Actual = New frmAlmacen_Actual
        [oF].ShowDialog()
        [oF].Dispose()
        [oF] = Nothing
    End Sub

End Class
