<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMenu_Opciones
    Inherits System.Windows.Forms.Form

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

    'NOTA: el Diseñador de Windows Forms requiere el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.txtCaption = New System.Windows.Forms.TextBox()
        Me.cmdGrabar = New System.Windows.Forms.Button()
        Me.cmdRevisar = New System.Windows.Forms.Button()
        Me.cmdBorrar = New System.Windows.Forms.Button()
        Me.cmdSalir = New System.Windows.Forms.Button()
        Me.cmdDescargar = New System.Windows.Forms.Button()
        Me.lblSerial = New System.Windows.Forms.Label()
        Me.lblEstado1 = New System.Windows.Forms.Label()
        Me.lblEstado2 = New System.Windows.Forms.Label()
        Me.tmrBlink = New System.Windows.Forms.Timer()
        Me.lblFechaActual = New System.Windows.Forms.Label()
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
        Me.txtCaption.TabIndex = 7
        Me.txtCaption.TabStop = False
        Me.txtCaption.Text = "LorvaLia.NET"
        '
        'cmdGrabar
        '
        Me.cmdGrabar.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.cmdGrabar.Location = New System.Drawing.Point(14, 30)
        Me.cmdGrabar.Name = "cmdGrabar"
        Me.cmdGrabar.Size = New System.Drawing.Size(211, 40)
        Me.cmdGrabar.TabIndex = 0
        Me.cmdGrabar.Tag = "1"
        Me.cmdGrabar.Text = "1. GRABAR"
        '
        'cmdRevisar
        '
        Me.cmdRevisar.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.cmdRevisar.Location = New System.Drawing.Point(14, 70)
        Me.cmdRevisar.Name = "cmdRevisar"
        Me.cmdRevisar.Size = New System.Drawing.Size(211, 40)
        Me.cmdRevisar.TabIndex = 1
        Me.cmdRevisar.Tag = "2"
        Me.cmdRevisar.Text = "2. REVISAR"
        '
        'cmdBorrar
        '
        Me.cmdBorrar.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.cmdBorrar.Location = New System.Drawing.Point(14, 110)
        Me.cmdBorrar.Name = "cmdBorrar"
        Me.cmdBorrar.Size = New System.Drawing.Size(211, 40)
        Me.cmdBorrar.TabIndex = 2
        Me.cmdBorrar.Tag = "3"
        Me.cmdBorrar.Text = "3. BORRAR"
        '
        'cmdSalir
        '
        Me.cmdSalir.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.cmdSalir.Location = New System.Drawing.Point(14, 272)
        Me.cmdSalir.Name = "cmdSalir"
        Me.cmdSalir.Size = New System.Drawing.Size(211, 40)
        Me.cmdSalir.TabIndex = 4
        Me.cmdSalir.Tag = "0"
        Me.cmdSalir.Text = "0. SALIR"
        '
        'cmdDescargar
        '
        Me.cmdDescargar.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.cmdDescargar.Location = New System.Drawing.Point(14, 150)
        Me.cmdDescargar.Name = "cmdDescargar"
        Me.cmdDescargar.Size = New System.Drawing.Size(211, 40)
        Me.cmdDescargar.TabIndex = 3
        Me.cmdDescargar.Tag = "4"
        Me.cmdDescargar.Text = "4. DESCARGAR"
        '
        'lblSerial
        '
        Me.lblSerial.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.lblSerial.ForeColor = System.Drawing.Color.Red
        Me.lblSerial.Location = New System.Drawing.Point(14, 193)
        Me.lblSerial.Name = "lblSerial"
        Me.lblSerial.Size = New System.Drawing.Size(211, 18)
        Me.lblSerial.Text = "N/S:"
        Me.lblSerial.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblEstado1
        '
        Me.lblEstado1.Font = New System.Drawing.Font("Tahoma", 9.5!, System.Drawing.FontStyle.Bold)
        Me.lblEstado1.ForeColor = System.Drawing.SystemColors.Highlight
        Me.lblEstado1.Location = New System.Drawing.Point(0, 211)
        Me.lblEstado1.Name = "lblEstado1"
        Me.lblEstado1.Size = New System.Drawing.Size(240, 15)
        Me.lblEstado1.Text = "***************"
        Me.lblEstado1.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblEstado2
        '
        Me.lblEstado2.Font = New System.Drawing.Font("Tahoma", 9.5!, System.Drawing.FontStyle.Bold)
        Me.lblEstado2.ForeColor = System.Drawing.SystemColors.Highlight
        Me.lblEstado2.Location = New System.Drawing.Point(0, 226)
        Me.lblEstado2.Name = "lblEstado2"
        Me.lblEstado2.Size = New System.Drawing.Size(240, 15)
        Me.lblEstado2.Text = "***************"
        Me.lblEstado2.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'tmrBlink
        '
        Me.tmrBlink.Interval = 1000
        '
        'lblFechaActual
        '
        Me.lblFechaActual.Font = New System.Drawing.Font("Tahoma", 9.5!, System.Drawing.FontStyle.Bold)
        Me.lblFechaActual.ForeColor = System.Drawing.SystemColors.Highlight
        Me.lblFechaActual.Location = New System.Drawing.Point(14, 254)
        Me.lblFechaActual.Name = "lblFechaActual"
        Me.lblFechaActual.Size = New System.Drawing.Size(211, 15)
        Me.lblFechaActual.Text = "***************"
        Me.lblFechaActual.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'frmMenu_Opciones
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(240, 320)
        Me.ControlBox = False
        Me.Controls.Add(Me.lblFechaActual)
        Me.Controls.Add(Me.lblEstado2)
        Me.Controls.Add(Me.lblEstado1)
        Me.Controls.Add(Me.lblSerial)
        Me.Controls.Add(Me.cmdGrabar)
        Me.Controls.Add(Me.cmdRevisar)
        Me.Controls.Add(Me.cmdBorrar)
        Me.Controls.Add(Me.cmdDescargar)
        Me.Controls.Add(Me.cmdSalir)
        Me.Controls.Add(Me.txtCaption)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "frmMenu_Opciones"
        Me.Text = "LorvaLia.NET"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblEstado2 As System.Windows.Forms.Label
    Friend WithEvents tmrBlink As System.Windows.Forms.Timer
    Friend WithEvents lblFechaActual As System.Windows.Forms.Label
    Friend WithEvents txtCaption As System.Windows.Forms.TextBox
    Friend WithEvents cmdGrabar As System.Windows.Forms.Button
    Friend WithEvents cmdRevisar As System.Windows.Forms.Button
    Friend WithEvents cmdBorrar As System.Windows.Forms.Button
    Friend WithEvents cmdSalir As System.Windows.Forms.Button
    Friend WithEvents cmdDescargar As System.Windows.Forms.Button
    Friend WithEvents lblSerial As System.Windows.Forms.Label
    Friend WithEvents lblEstado1 As System.Windows.Forms.Label

End Class
