<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMenu_Opciones
    Inherits System.Windows.Forms.Form

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.txtCaption = New System.Windows.Forms.TextBox
        Me.cmdGrabar = New System.Windows.Forms.Button
        Me.cmdRevisar = New System.Windows.Forms.Button
        Me.cmdBorrar = New System.Windows.Forms.Button
        Me.cmdSalir = New System.Windows.Forms.Button
        Me.cmdDescargar = New System.Windows.Forms.Button
        Me.lblSerial = New System.Windows.Forms.Label
        Me.lblEstado1 = New System.Windows.Forms.Label
        Me.lblEstado2 = New System.Windows.Forms.Label
        Me.tmrBlink = New System.Windows.Forms.Timer
        '
        'txtCaption
        '
        Me.txtCaption.BackColor = System.Drawing.SystemColors.Desktop
        Me.txtCaption.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.txtCaption.ForeColor = System.Drawing.Color.White
        Me.txtCaption.Size = New System.Drawing.Size(240, 23)
        Me.txtCaption.Text = "LorvaLia.NET"
        '
        'cmdGrabar
        '
        Me.cmdGrabar.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.cmdGrabar.Location = New System.Drawing.Point(14, 30)
        Me.cmdGrabar.Size = New System.Drawing.Size(211, 40)
        Me.cmdGrabar.Text = "1. GRABAR"
        '
        'cmdRevisar
        '
        Me.cmdRevisar.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.cmdRevisar.Location = New System.Drawing.Point(14, 70)
        Me.cmdRevisar.Size = New System.Drawing.Size(211, 40)
        Me.cmdRevisar.Text = "2. REVISAR"
        '
        'cmdBorrar
        '
        Me.cmdBorrar.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.cmdBorrar.Location = New System.Drawing.Point(14, 110)
        Me.cmdBorrar.Size = New System.Drawing.Size(211, 40)
        Me.cmdBorrar.Text = "3. BORRAR"
        '
        'cmdSalir
        '
        Me.cmdSalir.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.cmdSalir.Location = New System.Drawing.Point(14, 272)
        Me.cmdSalir.Size = New System.Drawing.Size(211, 40)
        Me.cmdSalir.Text = "0. SALIR"
        '
        'cmdDescargar
        '
        Me.cmdDescargar.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.cmdDescargar.Location = New System.Drawing.Point(14, 150)
        Me.cmdDescargar.Size = New System.Drawing.Size(211, 40)
        Me.cmdDescargar.Text = "4. DESCARGAR"
        '
        'lblSerial
        '
        Me.lblSerial.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.lblSerial.ForeColor = System.Drawing.Color.Red
        Me.lblSerial.Location = New System.Drawing.Point(14, 198)
        Me.lblSerial.Size = New System.Drawing.Size(211, 18)
        Me.lblSerial.Text = "N/S:"
        Me.lblSerial.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblEstado1
        '
        Me.lblEstado1.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.lblEstado1.ForeColor = System.Drawing.SystemColors.Highlight
        Me.lblEstado1.Location = New System.Drawing.Point(0, 226)
        Me.lblEstado1.Size = New System.Drawing.Size(240, 15)
        Me.lblEstado1.Text = "***************"
        Me.lblEstado1.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblEstado2
        '
        Me.lblEstado2.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.lblEstado2.ForeColor = System.Drawing.SystemColors.Highlight
        Me.lblEstado2.Location = New System.Drawing.Point(0, 247)
        Me.lblEstado2.Size = New System.Drawing.Size(240, 15)
        Me.lblEstado2.Text = "***************"
        Me.lblEstado2.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'tmrBlink
        '
        Me.tmrBlink.Interval = 1000
        '
        'frmMenu_Opciones
        '
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(240, 320)
        Me.ControlBox = False
        Me.Controls.Add(Me.lblEstado2)
        Me.Controls.Add(Me.lblEstado1)
        Me.Controls.Add(Me.lblSerial)
        Me.Controls.Add(Me.cmdDescargar)
        Me.Controls.Add(Me.cmdGrabar)
        Me.Controls.Add(Me.cmdRevisar)
        Me.Controls.Add(Me.cmdBorrar)
        Me.Controls.Add(Me.cmdSalir)
        Me.Controls.Add(Me.txtCaption)
        Me.Text = "LorvaLia.NET"

    End Sub

End Class
