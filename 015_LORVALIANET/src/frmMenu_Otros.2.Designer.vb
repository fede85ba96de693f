Partial Public Class frmMenu_Otros
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.txtCaption = New System.Windows.Forms.TextBox
        Me.lblI = New System.Windows.Forms.Label
        Me.cmdSalir = New System.Windows.Forms.Button
        Me.cmdSalirWindowsCE = New System.Windows.Forms.Button
        Me.pgbBateria = New System.Windows.Forms.ProgressBar
        Me.lblBateria = New System.Windows.Forms.Label
        Me.tmrBateria = New System.Windows.Forms.Timer
        Me.pgb = New System.Windows.Forms.ProgressBar
        Me.Label1 = New System.Windows.Forms.Label
        Me.lblVersion = New System.Windows.Forms.Label
        '
        'txtCaption
        '
        Me.txtCaption.BackColor = System.Drawing.SystemColors.Desktop
        Me.txtCaption.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.txtCaption.ForeColor = System.Drawing.Color.White
        Me.txtCaption.Size = New System.Drawing.Size(240, 23)
        Me.txtCaption.Text = "LorvaLia.NET"
        '
        'lblI
        '
        Me.lblI.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.lblI.ForeColor = System.Drawing.SystemColors.Highlight
        Me.lblI.Location = New System.Drawing.Point(14, 212)
        Me.lblI.Size = New System.Drawing.Size(211, 16)
        Me.lblI.Text = "***********"
        Me.lblI.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'cmdSalir
        '
        Me.cmdSalir.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.cmdSalir.Location = New System.Drawing.Point(14, 272)
        Me.cmdSalir.Size = New System.Drawing.Size(211, 40)
        Me.cmdSalir.Text = "0. SALIR"
        '
        'cmdSalirWindowsCE
        '
        Me.cmdSalirWindowsCE.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.cmdSalirWindowsCE.Location = New System.Drawing.Point(14, 30)
        Me.cmdSalirWindowsCE.Size = New System.Drawing.Size(211, 40)
        Me.cmdSalirWindowsCE.Text = "1. SALIR A WINDOWS CE"
        '
        'pgbBateria
        '
        Me.pgbBateria.Location = New System.Drawing.Point(14, 164)
        Me.pgbBateria.Size = New System.Drawing.Size(211, 12)
        '
        'lblBateria
        '
        Me.lblBateria.Location = New System.Drawing.Point(14, 146)
        Me.lblBateria.Size = New System.Drawing.Size(171, 18)
        Me.lblBateria.Text = "Nivel de Batería: 100%"
        '
        'tmrBateria
        '
        Me.tmrBateria.Interval = 5000
        '
        'pgb
        '
        Me.pgb.Location = New System.Drawing.Point(14, 237)
        Me.pgb.Size = New System.Drawing.Size(211, 12)
        '
        'Label1
        '
        Me.Label1.ForeColor = System.Drawing.Color.Navy
        Me.Label1.Location = New System.Drawing.Point(20, 87)
        Me.Label1.Size = New System.Drawing.Size(198, 13)
        Me.Label1.Text = "Versión"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblVersion
        '
        Me.lblVersion.ForeColor = System.Drawing.Color.Navy
        Me.lblVersion.Location = New System.Drawing.Point(20, 104)
        Me.lblVersion.Size = New System.Drawing.Size(198, 16)
        Me.lblVersion.Text = "00.00.0.0"
        Me.lblVersion.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'frmMenu_Otros
        '
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(240, 320)
        Me.ControlBox = False
        Me.Controls.Add(Me.lblVersion)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.pgb)
        Me.Controls.Add(Me.lblBateria)
        Me.Controls.Add(Me.pgbBateria)
        Me.Controls.Add(Me.cmdSalirWindowsCE)
        Me.Controls.Add(Me.cmdSalir)
        Me.Controls.Add(Me.lblI)
        Me.Controls.Add(Me.txtCaption)
        Me.Text = "frmMenu_Otros"

    End Sub

End Class
