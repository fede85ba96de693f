Partial Class frmEntradas_2
    Inherits System.Windows.Forms.Form

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents txtArtCodigo As System.Windows.Forms.TextBox
    Friend WithEvents lblArtNombre As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Laser As velrara.datacapture.Laser
    Friend WithEvents chkSinCargo As System.Windows.Forms.CheckBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtBultos As System.Windows.Forms.TextBox
    Friend WithEvents txtBultosAcum As System.Windows.Forms.TextBox
    Friend WithEvents lblUxC As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents lblStock As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtUnidades As System.Windows.Forms.TextBox
    Friend WithEvents cmdSalir As System.Windows.Forms.Button
    Friend WithEvents txtAcum As System.Windows.Forms.TextBox
    Friend WithEvents txtLote As System.Windows.Forms.TextBox
    Friend WithEvents txtCaption As System.Windows.Forms.TextBox
    Friend WithEvents lblMedida As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents txtDia As System.Windows.Forms.TextBox
    Friend WithEvents txtMes As System.Windows.Forms.TextBox
    Friend WithEvents txtAño As System.Windows.Forms.TextBox
    Friend WithEvents lblLote As System.Windows.Forms.Label
    Friend WithEvents lblCaducidad As System.Windows.Forms.Label
    Friend WithEvents lblCad1 As System.Windows.Forms.Label
    Friend WithEvents lblCad2 As System.Windows.Forms.Label

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label
        Me.txtArtCodigo = New System.Windows.Forms.TextBox
        Me.lblArtNombre = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.txtUnidades = New System.Windows.Forms.TextBox
        Me.txtCaption = New System.Windows.Forms.TextBox
        Me.cmdSalir = New System.Windows.Forms.Button
        Me.txtAcum = New System.Windows.Forms.TextBox
        Me.lblLote = New System.Windows.Forms.Label
        Me.txtLote = New System.Windows.Forms.TextBox
        Me.lblMedida = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.lblCaducidad = New System.Windows.Forms.Label
        Me.txtDia = New System.Windows.Forms.TextBox
        Me.txtMes = New System.Windows.Forms.TextBox
        Me.txtAño = New System.Windows.Forms.TextBox
        Me.lblCad1 = New System.Windows.Forms.Label
        Me.lblCad2 = New System.Windows.Forms.Label
        Me.Laser = New velrara.datacapture.Laser
        Me.chkSinCargo = New System.Windows.Forms.CheckBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.txtBultos = New System.Windows.Forms.TextBox
        Me.txtBultosAcum = New System.Windows.Forms.TextBox
        Me.lblUxC = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.lblStock = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.Label1.Location = New System.Drawing.Point(8, 25)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(212, 17)
        Me.Label1.Text = "CÓDIGO DE ARTÍCULO / EAN:"
        '
        'txtArtCodigo
        '
        Me.txtArtCodigo.AcceptsTab = True
        Me.txtArtCodigo.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.txtArtCodigo.Location = New System.Drawing.Point(5, 45)
        Me.txtArtCodigo.MaxLength = 20
        Me.txtArtCodigo.Multiline = True
        Me.txtArtCodigo.Name = "txtArtCodigo"
        Me.txtArtCodigo.Size = New System.Drawing.Size(227, 20)
        Me.txtArtCodigo.TabIndex = 0
        '
        'lblArtNombre
        '
        Me.lblArtNombre.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.lblArtNombre.ForeColor = System.Drawing.Color.Navy
        Me.lblArtNombre.Location = New System.Drawing.Point(5, 68)
        Me.lblArtNombre.Name = "lblArtNombre"
        Me.lblArtNombre.Size = New System.Drawing.Size(224, 42)
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.Label2.Location = New System.Drawing.Point(5, 231)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(86, 17)
        Me.Label2.Text = "UNIDADES:"
        '
        'txtUnidades
        '
        Me.txtUnidades.AcceptsTab = True
        Me.txtUnidades.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.txtUnidades.Location = New System.Drawing.Point(94, 232)
        Me.txtUnidades.MaxLength = 8
        Me.txtUnidades.Multiline = True
        Me.txtUnidades.Name = "txtUnidades"
        Me.txtUnidades.Size = New System.Drawing.Size(70, 20)
        Me.txtUnidades.TabIndex = 5
        '
        'txtCaption
        '
        Me.txtCaption.BackColor = System.Drawing.SystemColors.Desktop
        Me.txtCaption.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.txtCaption.ForeColor = System.Drawing.Color.White
        Me.txtCaption.Location = New System.Drawing.Point(0, 0)
        Me.txtCaption.Name = "txtCaption"
        Me.txtCaption.Size = New System.Drawing.Size(240, 22)
        Me.txtCaption.TabIndex = 15
        Me.txtCaption.Text = "LorvaLia.NET - Entradas"
        '
        'cmdSalir
        '
        Me.cmdSalir.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.cmdSalir.Location = New System.Drawing.Point(4, 280)
        Me.cmdSalir.Name = "cmdSalir"
        Me.cmdSalir.Size = New System.Drawing.Size(232, 34)
        Me.cmdSalir.TabIndex = 14
        Me.cmdSalir.Text = "SALIR"
        '
        'txtAcum
        '
        Me.txtAcum.BackColor = System.Drawing.Color.LightBlue
        Me.txtAcum.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.txtAcum.Location = New System.Drawing.Point(167, 232)
        Me.txtAcum.Multiline = True
        Me.txtAcum.Name = "txtAcum"
        Me.txtAcum.Size = New System.Drawing.Size(68, 20)
        Me.txtAcum.TabIndex = 12
        '
        'lblLote
        '
        Me.lblLote.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.lblLote.Location = New System.Drawing.Point(5, 158)
        Me.lblLote.Name = "lblLote"
        Me.lblLote.Size = New System.Drawing.Size(82, 17)
        Me.lblLote.Text = "LOTE:"
        '
        'txtLote
        '
        Me.txtLote.AcceptsTab = True
        Me.txtLote.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.txtLote.Location = New System.Drawing.Point(94, 154)
        Me.txtLote.MaxLength = 15
        Me.txtLote.Multiline = True
        Me.txtLote.Name = "txtLote"
        Me.txtLote.Size = New System.Drawing.Size(141, 20)
        Me.txtLote.TabIndex = 1
        '
        'lblMedida
        '
        Me.lblMedida.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.lblMedida.ForeColor = System.Drawing.Color.Navy
        Me.lblMedida.Location = New System.Drawing.Point(76, 134)
        Me.lblMedida.Name = "lblMedida"
        Me.lblMedida.Size = New System.Drawing.Size(80, 17)
        '
        'Label5
        '
        Me.Label5.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.Label5.Location = New System.Drawing.Point(5, 134)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(66, 17)
        Me.Label5.Text = "MEDIDA:"
        '
        'lblCaducidad
        '
        Me.lblCaducidad.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.lblCaducidad.Location = New System.Drawing.Point(5, 182)
        Me.lblCaducidad.Name = "lblCaducidad"
        Me.lblCaducidad.Size = New System.Drawing.Size(99, 18)
        Me.lblCaducidad.Text = "CADUCIDAD:"
        '
        'txtDia
        '
        Me.txtDia.AcceptsTab = True
        Me.txtDia.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.txtDia.Location = New System.Drawing.Point(94, 181)
        Me.txtDia.MaxLength = 2
        Me.txtDia.Multiline = True
        Me.txtDia.Name = "txtDia"
        Me.txtDia.Size = New System.Drawing.Size(25, 20)
        Me.txtDia.TabIndex = 2
        '
        'txtMes
        '
        Me.txtMes.AcceptsTab = True
        Me.txtMes.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.txtMes.Location = New System.Drawing.Point(134, 181)
        Me.txtMes.MaxLength = 2
        Me.txtMes.Multiline = True
        Me.txtMes.Name = "txtMes"
        Me.txtMes.Size = New System.Drawing.Size(25, 20)
        Me.txtMes.TabIndex = 3
        '
        'txtAño
        '
        Me.txtAño.AcceptsTab = True
        Me.txtAño.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.txtAño.Location = New System.Drawing.Point(174, 181)
        Me.txtAño.MaxLength = 4
        Me.txtAño.Multiline = True
        Me.txtAño.Name = "txtAño"
        Me.txtAño.Size = New System.Drawing.Size(40, 20)
        Me.txtAño.TabIndex = 4
        '
        'lblCad1
        '
        Me.lblCad1.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.lblCad1.Location = New System.Drawing.Point(122, 182)
        Me.lblCad1.Name = "lblCad1"
        Me.lblCad1.Size = New System.Drawing.Size(10, 18)
        Me.lblCad1.Text = "/"
        '
        'lblCad2
        '
        Me.lblCad2.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.lblCad2.Location = New System.Drawing.Point(162, 182)
        Me.lblCad2.Name = "lblCad2"
        Me.lblCad2.Size = New System.Drawing.Size(10, 18)
        Me.lblCad2.Text = "/"
        '
        'Laser
        '
        Me.Laser.ApplyDesignTimeConfiguration = False
        Me.Laser.ScannerEnabled = False
        Me.Laser.ScanTimeout = 2500
        '
        'chkSinCargo
        '
        Me.chkSinCargo.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Bold)
        Me.chkSinCargo.Location = New System.Drawing.Point(94, 258)
        Me.chkSinCargo.Name = "chkSinCargo"
        Me.chkSinCargo.Size = New System.Drawing.Size(135, 20)
        Me.chkSinCargo.TabIndex = 19
        Me.chkSinCargo.Text = "SIN CARGO (F4)"
        '
        'Label4
        '
        Me.Label4.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.Label4.Location = New System.Drawing.Point(5, 207)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(80, 17)
        Me.Label4.Text = "CAJAS:"
        '
        'txtBultos
        '
        Me.txtBultos.AcceptsTab = True
        Me.txtBultos.Enabled = False
        Me.txtBultos.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.txtBultos.Location = New System.Drawing.Point(94, 206)
        Me.txtBultos.MaxLength = 4
        Me.txtBultos.Multiline = True
        Me.txtBultos.Name = "txtBultos"
        Me.txtBultos.Size = New System.Drawing.Size(70, 20)
        Me.txtBultos.TabIndex = 32
        '
        'txtBultosAcum
        '
        Me.txtBultosAcum.BackColor = System.Drawing.Color.LightBlue
        Me.txtBultosAcum.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.txtBultosAcum.Location = New System.Drawing.Point(167, 206)
        Me.txtBultosAcum.Multiline = True
        Me.txtBultosAcum.Name = "txtBultosAcum"
        Me.txtBultosAcum.Size = New System.Drawing.Size(68, 20)
        Me.txtBultosAcum.TabIndex = 33
        '
        'lblUxC
        '
        Me.lblUxC.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.lblUxC.ForeColor = System.Drawing.Color.Navy
        Me.lblUxC.Location = New System.Drawing.Point(202, 134)
        Me.lblUxC.Name = "lblUxC"
        Me.lblUxC.Size = New System.Drawing.Size(34, 17)
        '
        'Label3
        '
        Me.Label3.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.Label3.Location = New System.Drawing.Point(162, 134)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(38, 17)
        Me.Label3.Text = "UxC:"
        '
        'lblStock
        '
        Me.lblStock.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.lblStock.ForeColor = System.Drawing.Color.Navy
        Me.lblStock.Location = New System.Drawing.Point(71, 115)
        Me.lblStock.Name = "lblStock"
        Me.lblStock.Size = New System.Drawing.Size(87, 17)
        '
        'Label6
        '
        Me.Label6.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.Label6.Location = New System.Drawing.Point(5, 115)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(60, 17)
        Me.Label6.Text = "STOCK:"
        '
        'frmEntradas_2
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(240, 320)
        Me.ControlBox = False
        Me.Controls.Add(Me.lblStock)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.lblUxC)
        Me.Controls.Add(Me.txtBultosAcum)
        Me.Controls.Add(Me.txtBultos)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.chkSinCargo)
        Me.Controls.Add(Me.txtArtCodigo)
        Me.Controls.Add(Me.txtLote)
        Me.Controls.Add(Me.txtDia)
        Me.Controls.Add(Me.txtMes)
        Me.Controls.Add(Me.txtAño)
        Me.Controls.Add(Me.txtUnidades)
        Me.Controls.Add(Me.lblCad2)
        Me.Controls.Add(Me.lblCad1)
        Me.Controls.Add(Me.lblCaducidad)
        Me.Controls.Add(Me.lblMedida)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.lblLote)
        Me.Controls.Add(Me.txtAcum)
        Me.Controls.Add(Me.cmdSalir)
        Me.Controls.Add(Me.txtCaption)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.lblArtNombre)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmEntradas_2"
        Me.Text = "LorvaLia.NET - ENTRADAS"
        Me.ResumeLayout(False)

    End Sub

End Class
