<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPedidosProv
    Inherits System.Windows.Forms.Form

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.txtAcum = New System.Windows.Forms.TextBox
        Me.cmdSalir = New System.Windows.Forms.Button
        Me.txtCaption = New System.Windows.Forms.TextBox
        Me.txtArtCodigo = New System.Windows.Forms.TextBox
        Me.txtUnidades = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.lblArtNombre = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.txtProv = New System.Windows.Forms.TextBox
        Me.lblProv = New System.Windows.Forms.Label
        Me.lblMedida = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Laser = New velrara.datacapture.Laser
        Me.Label6 = New System.Windows.Forms.Label
        Me.lblStock = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.lblUxC = New System.Windows.Forms.Label
        Me.txtBultosAcum = New System.Windows.Forms.TextBox
        Me.txtBultos = New System.Windows.Forms.TextBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.SuspendLayout()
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
        'txtCaption
        '
        Me.txtCaption.BackColor = System.Drawing.SystemColors.Desktop
        Me.txtCaption.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.txtCaption.ForeColor = System.Drawing.Color.White
        Me.txtCaption.Location = New System.Drawing.Point(0, 0)
        Me.txtCaption.Name = "txtCaption"
        Me.txtCaption.Size = New System.Drawing.Size(240, 22)
        Me.txtCaption.TabIndex = 8
        Me.txtCaption.Text = "LorvaLia.NET - Ped. Proveedor"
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
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.Label2.Location = New System.Drawing.Point(8, 250)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(87, 17)
        Me.Label2.Text = "UNIDADES:"
        '
        'lblArtNombre
        '
        Me.lblArtNombre.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.lblArtNombre.ForeColor = System.Drawing.Color.Navy
        Me.lblArtNombre.Location = New System.Drawing.Point(8, 137)
        Me.lblArtNombre.Name = "lblArtNombre"
        Me.lblArtNombre.Size = New System.Drawing.Size(224, 29)
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.Label1.Location = New System.Drawing.Point(8, 94)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(212, 17)
        Me.Label1.Text = "CÓDIGO DE ARTÍCULO / EAN:"
        '
        'Label4
        '
        Me.Label4.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.Label4.Location = New System.Drawing.Point(8, 32)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(102, 16)
        Me.Label4.Text = "PROVEEDOR:"
        '
        'txtProv
        '
        Me.txtProv.AcceptsTab = True
        Me.txtProv.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.txtProv.Location = New System.Drawing.Point(98, 30)
        Me.txtProv.MaxLength = 8
        Me.txtProv.Multiline = True
        Me.txtProv.Name = "txtProv"
        Me.txtProv.Size = New System.Drawing.Size(68, 20)
        Me.txtProv.TabIndex = 3
        '
        'lblProv
        '
        Me.lblProv.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.lblProv.ForeColor = System.Drawing.Color.Navy
        Me.lblProv.Location = New System.Drawing.Point(8, 63)
        Me.lblProv.Name = "lblProv"
        Me.lblProv.Size = New System.Drawing.Size(224, 17)
        '
        'lblMedida
        '
        Me.lblMedida.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.lblMedida.ForeColor = System.Drawing.Color.Navy
        Me.lblMedida.Location = New System.Drawing.Point(87, 166)
        Me.lblMedida.Name = "lblMedida"
        Me.lblMedida.Size = New System.Drawing.Size(70, 17)
        '
        'Label5
        '
        Me.Label5.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.Label5.Location = New System.Drawing.Point(8, 166)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(66, 17)
        Me.Label5.Text = "MEDIDA:"
        '
        'Laser
        '
        Me.Laser.ApplyDesignTimeConfiguration = False
        Me.Laser.ScannerEnabled = False
        Me.Laser.ScanTimeout = 2500
        '
        'Label6
        '
        Me.Label6.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.Label6.Location = New System.Drawing.Point(8, 193)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(66, 17)
        Me.Label6.Text = "STOCK:"
        '
        'lblStock
        '
        Me.lblStock.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.lblStock.ForeColor = System.Drawing.Color.Navy
        Me.lblStock.Location = New System.Drawing.Point(87, 193)
        Me.lblStock.Name = "lblStock"
        Me.lblStock.Size = New System.Drawing.Size(145, 17)
        '
        'Label3
        '
        Me.Label3.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.Label3.Location = New System.Drawing.Point(158, 166)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(38, 17)
        Me.Label3.Text = "UxC:"
        '
        'lblUxC
        '
        Me.lblUxC.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.lblUxC.ForeColor = System.Drawing.Color.Navy
        Me.lblUxC.Location = New System.Drawing.Point(198, 166)
        Me.lblUxC.Name = "lblUxC"
        Me.lblUxC.Size = New System.Drawing.Size(34, 17)
        '
        'txtBultosAcum
        '
        Me.txtBultosAcum.BackColor = System.Drawing.Color.LightBlue
        Me.txtBultosAcum.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.txtBultosAcum.Location = New System.Drawing.Point(160, 221)
        Me.txtBultosAcum.Multiline = True
        Me.txtBultosAcum.Name = "txtBultosAcum"
        Me.txtBultosAcum.Size = New System.Drawing.Size(72, 20)
        Me.txtBultosAcum.TabIndex = 20
        '
        'txtBultos
        '
        Me.txtBultos.AcceptsTab = True
        Me.txtBultos.Enabled = False
        Me.txtBultos.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.txtBultos.Location = New System.Drawing.Point(87, 221)
        Me.txtBultos.MaxLength = 4
        Me.txtBultos.Multiline = True
        Me.txtBultos.Name = "txtBultos"
        Me.txtBultos.Size = New System.Drawing.Size(70, 20)
        Me.txtBultos.TabIndex = 19
        '
        'Label7
        '
        Me.Label7.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.Label7.Location = New System.Drawing.Point(8, 223)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(73, 17)
        Me.Label7.Text = "CAJAS:"
        '
        'frmPedidosProv
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(240, 320)
        Me.ControlBox = False
        Me.Controls.Add(Me.txtBultosAcum)
        Me.Controls.Add(Me.txtBultos)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.lblUxC)
        Me.Controls.Add(Me.lblStock)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.lblMedida)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.lblProv)
        Me.Controls.Add(Me.txtProv)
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
        Me.Name = "frmPedidosProv"
        Me.Text = "frmPedidosProv_1"
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents txtAcum As System.Windows.Forms.TextBox
    Friend WithEvents cmdSalir As System.Windows.Forms.Button
    Friend WithEvents txtCaption As System.Windows.Forms.TextBox
    Friend WithEvents txtArtCodigo As System.Windows.Forms.TextBox
    Friend WithEvents txtUnidades As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lblArtNombre As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Laser As velrara.datacapture.Laser
    Friend WithEvents txtProv As System.Windows.Forms.TextBox
    Friend WithEvents lblProv As System.Windows.Forms.Label
    Friend WithEvents lblMedida As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents lblStock As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents lblUxC As System.Windows.Forms.Label
    Friend WithEvents txtBultosAcum As System.Windows.Forms.TextBox
    Friend WithEvents txtBultos As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
End Class
