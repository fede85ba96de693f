<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAvisoPVP
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Private mainMenu1 As System.Windows.Forms.MainMenu

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.mainMenu1 = New System.Windows.Forms.MainMenu
        Me.txtCaption = New System.Windows.Forms.TextBox
        Me.lblAviso = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.cmdCancelar = New System.Windows.Forms.Button
        Me.cmdAceptar = New System.Windows.Forms.Button
        Me.lblPrecio = New System.Windows.Forms.Label
        Me.lblPrecioNuevo = New System.Windows.Forms.Label
        Me.lblPrec1 = New System.Windows.Forms.Label
        Me.lblPrec2 = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'txtCaption
        '
        Me.txtCaption.BackColor = System.Drawing.SystemColors.[Desktop]
        Me.txtCaption.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.txtCaption.ForeColor = System.Drawing.Color.White
        Me.txtCaption.Location = New System.Drawing.Point(-2, 0)
        Me.txtCaption.Name = "txtCaption"
        Me.txtCaption.Size = New System.Drawing.Size(240, 22)
        Me.txtCaption.TabIndex = 2
        Me.txtCaption.TabStop = False
        Me.txtCaption.Text = "Aviso"
        '
        'lblAviso
        '
        Me.lblAviso.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.lblAviso.ForeColor = System.Drawing.Color.Red
        Me.lblAviso.Location = New System.Drawing.Point(3, 37)
        Me.lblAviso.Name = "lblAviso"
        Me.lblAviso.Size = New System.Drawing.Size(224, 49)
        Me.lblAviso.Text = "Diferencia de precio superior al porcentaje permitido."
        Me.lblAviso.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.Label1.Location = New System.Drawing.Point(17, 161)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(196, 40)
        Me.Label1.Text = "¿Desea continuar de todas formas?"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'cmdCancelar
        '
        Me.cmdCancelar.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.cmdCancelar.Location = New System.Drawing.Point(119, 226)
        Me.cmdCancelar.Name = "cmdCancelar"
        Me.cmdCancelar.Size = New System.Drawing.Size(116, 34)
        Me.cmdCancelar.TabIndex = 8
        Me.cmdCancelar.Text = "Cancelar"
        '
        'cmdAceptar
        '
        Me.cmdAceptar.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.cmdAceptar.Location = New System.Drawing.Point(7, 226)
        Me.cmdAceptar.Name = "cmdAceptar"
        Me.cmdAceptar.Size = New System.Drawing.Size(106, 34)
        Me.cmdAceptar.TabIndex = 7
        Me.cmdAceptar.Text = "Aceptar"
        '
        'lblPrecio
        '
        Me.lblPrecio.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.lblPrecio.ForeColor = System.Drawing.Color.Black
        Me.lblPrecio.Location = New System.Drawing.Point(17, 90)
        Me.lblPrecio.Name = "lblPrecio"
        Me.lblPrecio.Size = New System.Drawing.Size(133, 23)
        Me.lblPrecio.Text = "Precio del Artículo:"
        '
        'lblPrecioNuevo
        '
        Me.lblPrecioNuevo.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.lblPrecioNuevo.ForeColor = System.Drawing.Color.Black
        Me.lblPrecioNuevo.Location = New System.Drawing.Point(17, 110)
        Me.lblPrecioNuevo.Name = "lblPrecioNuevo"
        Me.lblPrecioNuevo.Size = New System.Drawing.Size(107, 23)
        Me.lblPrecioNuevo.Text = "Precio Nuevo:"
        '
        'lblPrec1
        '
        Me.lblPrec1.Location = New System.Drawing.Point(156, 90)
        Me.lblPrec1.Name = "lblPrec1"
        Me.lblPrec1.Size = New System.Drawing.Size(57, 20)
        '
        'lblPrec2
        '
        Me.lblPrec2.Location = New System.Drawing.Point(156, 110)
        Me.lblPrec2.Name = "lblPrec2"
        Me.lblPrec2.Size = New System.Drawing.Size(57, 20)
        '
        'frmAvisoPVP
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoScroll = True
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(238, 295)
        Me.ControlBox = False
        Me.Controls.Add(Me.lblPrec2)
        Me.Controls.Add(Me.lblPrec1)
        Me.Controls.Add(Me.lblPrecioNuevo)
        Me.Controls.Add(Me.lblPrecio)
        Me.Controls.Add(Me.cmdCancelar)
        Me.Controls.Add(Me.cmdAceptar)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.lblAviso)
        Me.Controls.Add(Me.txtCaption)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmAvisoPVP"
        Me.Text = "frmAvisoPVP"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents txtCaption As System.Windows.Forms.TextBox
    Friend WithEvents lblAviso As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cmdCancelar As System.Windows.Forms.Button
    Friend WithEvents cmdAceptar As System.Windows.Forms.Button
    Friend WithEvents lblPrecio As System.Windows.Forms.Label
    Friend WithEvents lblPrecioNuevo As System.Windows.Forms.Label
    Friend WithEvents lblPrec1 As System.Windows.Forms.Label
    Friend WithEvents lblPrec2 As System.Windows.Forms.Label

End Class
