<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMenu_Otros
    Inherits System.Windows.Forms.Form

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents txtCaption As System.Windows.Forms.TextBox
    Friend WithEvents lblVersion As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cmdEstablecerAlmacen As System.Windows.Forms.Button
    Friend WithEvents pgb As System.Windows.Forms.ProgressBar
    Public Sub New()

        ' Llamada necesaria para el Diseñador de Windows Forms.
        InitializeComponent()

        ' Agregue cualquier inicialización después de la llamada a InitializeComponent().

    End Sub

    Friend WithEvents lblI As System.Windows.Forms.Label
    Friend WithEvents cmdSalir As System.Windows.Forms.Button

    'NOTA: el Diseñador de Windows Forms requiere el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.txtCaption = New System.Windows.Forms.TextBox
        Me.lblI = New System.Windows.Forms.Label
        Me.cmdSalir = New System.Windows.Forms.Button
        Me.cmdSalirWindowsCE = New System.Windows.Forms.Button
        Me.pgbBateria = New System.Windows.Forms.ProgressBar
        Me.lblBateria = New System.Windows.Forms.Label
        Me.tmrBateria = New System.Windows.Forms.Timer
        Me.pgb = New System.Windows.Forms.ProgressBar
        Me.lblVersion = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.cmdEstablecerAlmacen = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'txtCaption
        '
        Me.txtCaption.BackColor = System.Drawing.SystemColors.Desktop
        Me.txtCaption.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.txtCaption.ForeColor = System.Drawing.Color.White
        Me.txtCaption.Location = New System.Drawing.Point(0, 0)
        Me.txtCaption.Name = "txtCaption"
        Me.txtCaption.Size = New System.Drawing.Size(240, 22)
        Me.txtCaption.TabIndex = 6
        Me.txtCaption.TabStop = False
        Me.txtCaption.Text = "LorvaLia.NET"
        '
        'lblI
        '
        Me.lblI.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.lblI.ForeColor = System.Drawing.SystemColors.Highlight
        Me.lblI.Location = New System.Drawing.Point(14, 212)
        Me.lblI.Name = "lblI"
        Me.lblI.Size = New System.Drawing.Size(211, 16)
        Me.lblI.Text = "***********"
        Me.lblI.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'cmdSalir
        '
        Me.cmdSalir.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.cmdSalir.Location = New System.Drawing.Point(14, 272)
        Me.cmdSalir.Name = "cmdSalir"
        Me.cmdSalir.Size = New System.Drawing.Size(211, 40)
        Me.cmdSalir.TabIndex = 2
        Me.cmdSalir.Tag = "0"
        Me.cmdSalir.Text = "0. SALIR"
        '
        'cmdSalirWindowsCE
        '
        Me.cmdSalirWindowsCE.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.cmdSalirWindowsCE.Location = New System.Drawing.Point(14, 68)
        Me.cmdSalirWindowsCE.Name = "cmdSalirWindowsCE"
        Me.cmdSalirWindowsCE.Size = New System.Drawing.Size(211, 40)
        Me.cmdSalirWindowsCE.TabIndex = 1
        Me.cmdSalirWindowsCE.Tag = "2"
        Me.cmdSalirWindowsCE.Text = "2. SALIR DE LorvaLia.NET"
        Me.cmdSalirWindowsCE.Visible = False
        '
        'pgbBateria
        '
        Me.pgbBateria.Location = New System.Drawing.Point(14, 174)
        Me.pgbBateria.Name = "pgbBateria"
        Me.pgbBateria.Size = New System.Drawing.Size(211, 12)
        '
        'lblBateria
        '
        Me.lblBateria.Location = New System.Drawing.Point(14, 156)
        Me.lblBateria.Name = "lblBateria"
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
        Me.pgb.Name = "pgb"
        Me.pgb.Size = New System.Drawing.Size(210, 10)
        '
        'lblVersion
        '
        Me.lblVersion.ForeColor = System.Drawing.Color.Navy
        Me.lblVersion.Location = New System.Drawing.Point(21, 131)
        Me.lblVersion.Name = "lblVersion"
        Me.lblVersion.Size = New System.Drawing.Size(204, 15)
        Me.lblVersion.Text = "00.00.0.0"
        Me.lblVersion.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label1
        '
        Me.Label1.ForeColor = System.Drawing.Color.Navy
        Me.Label1.Location = New System.Drawing.Point(21, 116)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(204, 15)
        Me.Label1.Text = "Versión"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'cmdEstablecerAlmacen
        '
        Me.cmdEstablecerAlmacen.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.cmdEstablecerAlmacen.Location = New System.Drawing.Point(14, 28)
        Me.cmdEstablecerAlmacen.Name = "cmdEstablecerAlmacen"
        Me.cmdEstablecerAlmacen.Size = New System.Drawing.Size(211, 40)
        Me.cmdEstablecerAlmacen.TabIndex = 0
        Me.cmdEstablecerAlmacen.Tag = "1"
        Me.cmdEstablecerAlmacen.Text = "1. ALMACEN ACTUAL"
        '
        'frmMenu_Otros
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(240, 320)
        Me.ControlBox = False
        Me.Controls.Add(Me.cmdEstablecerAlmacen)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.lblVersion)
        Me.Controls.Add(Me.pgb)
        Me.Controls.Add(Me.lblBateria)
        Me.Controls.Add(Me.pgbBateria)
        Me.Controls.Add(Me.cmdSalirWindowsCE)
        Me.Controls.Add(Me.cmdSalir)
        Me.Controls.Add(Me.lblI)
        Me.Controls.Add(Me.txtCaption)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "frmMenu_Otros"
        Me.Text = "frmMenu_Otros"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents cmdSalirWindowsCE As System.Windows.Forms.Button
    Friend WithEvents pgbBateria As System.Windows.Forms.ProgressBar
    Friend WithEvents lblBateria As System.Windows.Forms.Label
    Friend WithEvents tmrBateria As System.Windows.Forms.Timer
End Class
