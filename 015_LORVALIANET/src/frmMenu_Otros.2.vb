' Menu form that shows the battery level and version text, adjusts the backlight and offers two
' ways out. Load fills both displays once and enables tmrBateria, whose Tick reruns NivelBateria.
' ProcesaTeclado sends keys to the same handlers the buttons use, and cmdSalir stops the timer
' before closing.
Imports System.IO

Partial Public Class frmMenu_Otros

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Public ControlArticuloProv As Boolean

    Private Sub frmMenu_Otros_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Me.NivelBateria()
        MostrarVersion()

        Me.tmrBateria.Enabled = True

        Me.lblI.Text = "---"
        Me.pgb.Visible = False

    End Sub

    ''' <summary>
    ''' Also handles cmdSalir's KeyDown, so the shortcuts work while that button has focus.
    ''' </summary>
    Private Sub ProcesaTeclado(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown, cmdSalir.KeyDown

        Select Case e.KeyCode

            Case System.Windows.Forms.Keys.D1

                Call cmdSalirWindowsCE_Click(sender, e)

            Case System.Windows.Forms.Keys.Escape, Keys.D0

                Call cmdSalir_Click(sender, e)

            Case System.Windows.Forms.Keys.F3

                Dim tBrightness As Integer


                tBrightness = Terminal.API.UnitAPI.DispGetBkltBrightness
                ' Lowers the level by 5 but never below 5: 10 becomes 5, and 5 stays 5.
                If tBrightness > 5 Then
                    tBrightness -= 5
                End If
                Terminal.API.UnitAPI.DispSetBkltBrightness(tBrightness)

            Case System.Windows.Forms.Keys.F4

                Dim tBrightness As Integer


                tBrightness = Terminal.API.UnitAPI.DispGetBkltBrightness
                ' Raises the level by 5 only while it is under 20: 15 becomes 20, and 20 stays 20.
                If tBrightness < 20 Then
                    tBrightness += 5
                End If
                Terminal.API.UnitAPI.DispSetBkltBrightness(tBrightness)

            Case Else


        End Select

    End Sub

    Private Sub cmdSalir_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdSalir.Click

        ' Stopped first so that no later tick updates the controls of a closing form.
        Me.tmrBateria.Enabled = False

        Me.Close()

    End Sub

    Private Sub cmdSalirWindowsCE_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdSalirWindowsCE.Click

        GC.Collect()
        Call modMain.Salir()

    End Sub

    Private Sub NivelBateria()

        Dim RegistrarBateria As New clsBattery
        Dim nTmp As Short

        nTmp = RegistrarBateria.Dev_Nivel

        ' The values -1 and 255 show an unknown level in red with an empty bar, and any other
        ' value outside 0 to 100 leaves the display as it was. A value in range, such as 15, sets
        ' the bar to 15 and the label to "15 %", in red because it is under 20.
        Select Case nTmp

            Case -1, 255
                Me.lblBateria.Text = "Nivel de Batería: (?)"
                Me.lblBateria.ForeColor = Color.Red
                Me.pgbBateria.Value = 0

            Case Is < 0, Is > 100

            Case Else
                Me.pgbBateria.Value = nTmp
                Me.lblBateria.Text = "Nivel de Batería: " & Me.pgbBateria.Value & " %"

                If Me.pgbBateria.Value < 20 Then
                    Me.lblBateria.ForeColor = Color.Red
                Else
                    Me.lblBateria.ForeColor = SystemColors.ControlText
                End If

        End Select

        RegistrarBateria = Nothing

    End Sub

    Private Sub MostrarVersion()

        Dim sr As StreamReader
        Dim Version As String = ""


        Try

            ' Any error opening or reading the file falls to the Catch. The file's whole text,
            ' line breaks included, becomes the label.
            sr = File.OpenText("\FlashFX Disk\Alrivan\LorvaLia.NET\version.txt")
            Version = sr.ReadToEnd
            sr.Close()

            Me.lblVersion.Text = Version

        Catch ex As Exception

            Me.lblVersion.Text = "Desconocida"

        End Try

    End Sub

    Private Sub tmrBateria_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrBateria.Tick

        NivelBateria()

    End Sub

End Class
