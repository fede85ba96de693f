<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPedidosProv_Chk
    Inherits System.Windows.Forms.Form

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.txtCaption = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.txtPedido = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.txtArtCodigo = New System.Windows.Forms.TextBox
        Me.lblArtNombre = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.txtUnidades = New System.Windows.Forms.TextBox
        Me.txtAcum = New System.Windows.Forms.TextBox
        Me.cmdSalir = New System.Windows.Forms.Button
        Me.Laser = New velrara.datacapture.Laser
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
        Me.txtCaption.TabIndex = 8
        Me.txtCaption.Text = "LorvaLia.NET - Check Ped.Proveedor"
        '
        'Label4
        '
        Me.Label4.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.Label4.Location = New System.Drawing.Point(8, 32)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(102, 16)
        Me.Label4.Text = "PEDIDO:"
        '
        'txtPedido
        '
        Me.txtPedido.AcceptsTab = True
        Me.txtPedido.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.txtPedido.Location = New System.Drawing.Point(98, 30)
        Me.txtPedido.MaxLength = 8
        Me.txtPedido.Multiline = True
        Me.txtPedido.Name = "txtPedido"
        Me.txtPedido.Size = New System.Drawing.Size(68, 20)
        Me.txtPedido.TabIndex = 3
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.Label1.Location = New System.Drawing.Point(8, 94)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(212, 17)
        Me.Label1.Text = "CÓDIGO DE ARTÍCULO / EAN:"
        '
        'txtArtCodigo
        '
        Me.txtArtCodigo.AcceptsTab = True
        Me.txtArtCodigo.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.txtArtCodigo.Location = New System.Drawing.Point(8, 114)
        Me.txtArtCodigo.MaxLength = 20
        Me.txtArtCodigo.Multiline = True
        Me.txtArtCodigo.Name = "txtArtCodigo"
        Me.txtArtCodigo.Size = New System.Drawing.Size(224, 20)
        Me.txtArtCodigo.TabIndex = 9
        '
        'lblArtNombre
        '
        Me.lblArtNombre.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.lblArtNombre.ForeColor = System.Drawing.Color.Navy
        Me.lblArtNombre.Location = New System.Drawing.Point(8, 137)
        Me.lblArtNombre.Name = "lblArtNombre"
        Me.lblArtNombre.Size = New System.Drawing.Size(224, 29)
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.Label2.Location = New System.Drawing.Point(8, 250)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(87, 17)
        Me.Label2.Text = "UNIDADES:"
        '
        'txtUnidades
        '
        Me.txtUnidades.AcceptsTab = True
        Me.txtUnidades.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.txtUnidades.Location = New System.Drawing.Point(87, 247)
        Me.txtUnidades.MaxLength = 8
        Me.txtUnidades.Multiline = True
        Me.txtUnidades.Name = "txtUnidades"
        Me.txtUnidades.Size = New System.Drawing.Size(70, 20)
        Me.txtUnidades.TabIndex = 10
        '
        'txtAcum
        '
        Me.txtAcum.BackColor = System.Drawing.Color.LightBlue
        Me.txtAcum.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.txtAcum.Location = New System.Drawing.Point(160, 247)
        Me.txtAcum.Multiline = True
        Me.txtAcum.Name = "txtAcum"
        Me.txtAcum.Size = New System.Drawing.Size(73, 20)
        Me.txtAcum.TabIndex = 5
        '
        'cmdSalir
        '
        Me.cmdSalir.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.cmdSalir.Location = New System.Drawing.Point(4, 280)
        Me.cmdSalir.Name = "cmdSalir"
        Me.cmdSalir.Size = New System.Drawing.Size(232, 34)
        Me.cmdSalir.TabIndex = 7
        Me.cmdSalir.Text = "SALIR"
        '
        'Laser
        '
        Me.Laser.ApplyDesignTimeConfiguration = False
        Me.Laser.ScannerEnabled = False
        Me.Laser.ScanTimeout = 2500
        '
        'frmPedidosProv_Chk
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(240, 320)
        Me.ControlBox = False
        Me.Controls.Add(Me.txtPedido)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.txtAcum)
        Me.Controls.Add(Me.cmdSalir)
        Me.Controls.Add(Me.txtCaption)
        Me.Controls.Add(Me.txtArtCodigo)
        Me.Controls.Add(Me.txtUnidades)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.lblArtNombre)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "frmPedidosProv_Chk"
        Me.Text = "frmPedidosProv_Chk"
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents txtCaption As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtPedido As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtArtCodigo As System.Windows.Forms.TextBox
    Friend WithEvents lblArtNombre As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtUnidades As System.Windows.Forms.TextBox
    Friend WithEvents txtAcum As System.Windows.Forms.TextBox
    Friend WithEvents cmdSalir As System.Windows.Forms.Button
    Friend WithEvents Laser As velrara.datacapture.Laser
End Class
