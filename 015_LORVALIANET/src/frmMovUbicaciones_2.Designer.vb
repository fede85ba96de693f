<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMovUbicaciones_2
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
        Me.txtArtCodigo = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.lblOrigen = New System.Windows.Forms.Label
        Me.lblDestino = New System.Windows.Forms.Label
        Me.txtUnidades = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.lblArtNombre = New System.Windows.Forms.Label
        Me.cmdSalir = New System.Windows.Forms.Button
        Me.txtAcum = New System.Windows.Forms.TextBox
        Me.Laser = New velrara.datacapture.Laser
        Me.Label3 = New System.Windows.Forms.Label
        Me.lblErrorOrigen = New System.Windows.Forms.Label
        Me.lblErrorDestino = New System.Windows.Forms.Label
        Me.lblDestinoE = New System.Windows.Forms.Label
        Me.txtUbiDestino = New LorvaLia.NET.Ubicacion
        Me.txtUbiOrigen = New LorvaLia.NET.Ubicacion
        Me.Label8 = New System.Windows.Forms.Label
        Me.lblUxC = New System.Windows.Forms.Label
        Me.txtBultosAcum = New System.Windows.Forms.TextBox
        Me.lblMedida = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.txtBultos = New System.Windows.Forms.TextBox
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
        Me.txtCaption.TabIndex = 5
        Me.txtCaption.Text = "LorvaLia.NET - Mov. Ubicaciones"
        '
        'txtArtCodigo
        '
        Me.txtArtCodigo.AcceptsTab = True
        Me.txtArtCodigo.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.txtArtCodigo.Location = New System.Drawing.Point(3, 130)
        Me.txtArtCodigo.MaxLength = 20
        Me.txtArtCodigo.Multiline = True
        Me.txtArtCodigo.Name = "txtArtCodigo"
        Me.txtArtCodigo.Size = New System.Drawing.Size(224, 20)
        Me.txtArtCodigo.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.Label1.Location = New System.Drawing.Point(8, 111)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(212, 17)
        Me.Label1.Text = "CÓDIGO DE ARTÍCULO / EAN:"
        '
        'lblOrigen
        '
        Me.lblOrigen.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.lblOrigen.Location = New System.Drawing.Point(8, 32)
        Me.lblOrigen.Name = "lblOrigen"
        Me.lblOrigen.Size = New System.Drawing.Size(87, 17)
        Me.lblOrigen.Text = "Ub. Or.:"
        '
        'lblDestino
        '
        Me.lblDestino.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.lblDestino.Location = New System.Drawing.Point(8, 68)
        Me.lblDestino.Name = "lblDestino"
        Me.lblDestino.Size = New System.Drawing.Size(61, 17)
        Me.lblDestino.Text = "Ub. Dst:"
        '
        'txtUnidades
        '
        Me.txtUnidades.AcceptsTab = True
        Me.txtUnidades.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.txtUnidades.Location = New System.Drawing.Point(96, 252)
        Me.txtUnidades.MaxLength = 8
        Me.txtUnidades.Multiline = True
        Me.txtUnidades.Name = "txtUnidades"
        Me.txtUnidades.Size = New System.Drawing.Size(70, 20)
        Me.txtUnidades.TabIndex = 3
        '
        'Label4
        '
        Me.Label4.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.Label4.Location = New System.Drawing.Point(3, 254)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(87, 17)
        Me.Label4.Text = "UNIDADES:"
        '
        'lblArtNombre
        '
        Me.lblArtNombre.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.lblArtNombre.ForeColor = System.Drawing.Color.Navy
        Me.lblArtNombre.Location = New System.Drawing.Point(3, 154)
        Me.lblArtNombre.Name = "lblArtNombre"
        Me.lblArtNombre.Size = New System.Drawing.Size(224, 41)
        '
        'cmdSalir
        '
        Me.cmdSalir.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.cmdSalir.Location = New System.Drawing.Point(4, 280)
        Me.cmdSalir.Name = "cmdSalir"
        Me.cmdSalir.Size = New System.Drawing.Size(232, 34)
        Me.cmdSalir.TabIndex = 24
        Me.cmdSalir.TabStop = False
        Me.cmdSalir.Text = "SALIR"
        '
        'txtAcum
        '
        Me.txtAcum.BackColor = System.Drawing.Color.LightBlue
        Me.txtAcum.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.txtAcum.Location = New System.Drawing.Point(168, 252)
        Me.txtAcum.Multiline = True
        Me.txtAcum.Name = "txtAcum"
        Me.txtAcum.Size = New System.Drawing.Size(68, 20)
        Me.txtAcum.TabIndex = 4
        Me.txtAcum.TabStop = False
        '
        'Label3
        '
        Me.Label3.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.Label3.Location = New System.Drawing.Point(4, 228)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(65, 17)
        Me.Label3.Text = "CAJAS:"
        '
        'lblErrorOrigen
        '
        Me.lblErrorOrigen.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Bold)
        Me.lblErrorOrigen.ForeColor = System.Drawing.Color.Red
        Me.lblErrorOrigen.Location = New System.Drawing.Point(172, 38)
        Me.lblErrorOrigen.Name = "lblErrorOrigen"
        Me.lblErrorOrigen.Size = New System.Drawing.Size(68, 17)
        Me.lblErrorOrigen.Text = "No Válido"
        Me.lblErrorOrigen.Visible = False
        '
        'lblErrorDestino
        '
        Me.lblErrorDestino.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Bold)
        Me.lblErrorDestino.ForeColor = System.Drawing.Color.Red
        Me.lblErrorDestino.Location = New System.Drawing.Point(8, 93)
        Me.lblErrorDestino.Name = "lblErrorDestino"
        Me.lblErrorDestino.Size = New System.Drawing.Size(224, 17)
        Me.lblErrorDestino.Text = "Ubic. No Válida"
        Me.lblErrorDestino.Visible = False
        '
        'lblDestinoE
        '
        Me.lblDestinoE.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Bold)
        Me.lblDestinoE.ForeColor = System.Drawing.Color.Red
        Me.lblDestinoE.Location = New System.Drawing.Point(172, 74)
        Me.lblDestinoE.Name = "lblDestinoE"
        Me.lblDestinoE.Size = New System.Drawing.Size(68, 17)
        Me.lblDestinoE.Text = "No Válido"
        Me.lblDestinoE.Visible = False
        '
        'txtUbiDestino
        '
        Me.txtUbiDestino.Location = New System.Drawing.Point(65, 64)
        Me.txtUbiDestino.Name = "txtUbiDestino"
        Me.txtUbiDestino.Size = New System.Drawing.Size(107, 27)
        Me.txtUbiDestino.TabIndex = 2
        '
        'txtUbiOrigen
        '
        Me.txtUbiOrigen.Location = New System.Drawing.Point(65, 28)
        Me.txtUbiOrigen.Name = "txtUbiOrigen"
        Me.txtUbiOrigen.Size = New System.Drawing.Size(107, 27)
        Me.txtUbiOrigen.TabIndex = 0
        '
        'Label8
        '
        Me.Label8.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.Label8.Location = New System.Drawing.Point(157, 205)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(41, 17)
        Me.Label8.Text = "UxC:"
        '
        'lblUxC
        '
        Me.lblUxC.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.lblUxC.ForeColor = System.Drawing.Color.Navy
        Me.lblUxC.Location = New System.Drawing.Point(204, 205)
        Me.lblUxC.Name = "lblUxC"
        Me.lblUxC.Size = New System.Drawing.Size(34, 17)
        '
        'txtBultosAcum
        '
        Me.txtBultosAcum.BackColor = System.Drawing.Color.LightBlue
        Me.txtBultosAcum.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.txtBultosAcum.Location = New System.Drawing.Point(168, 226)
        Me.txtBultosAcum.Multiline = True
        Me.txtBultosAcum.Name = "txtBultosAcum"
        Me.txtBultosAcum.Size = New System.Drawing.Size(70, 20)
        Me.txtBultosAcum.TabIndex = 35
        '
        'lblMedida
        '
        Me.lblMedida.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.lblMedida.ForeColor = System.Drawing.Color.Navy
        Me.lblMedida.Location = New System.Drawing.Point(72, 205)
        Me.lblMedida.Name = "lblMedida"
        Me.lblMedida.Size = New System.Drawing.Size(79, 18)
        '
        'Label5
        '
        Me.Label5.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.Label5.Location = New System.Drawing.Point(4, 206)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(66, 17)
        Me.Label5.Text = "MEDIDA:"
        '
        'txtBultos
        '
        Me.txtBultos.AcceptsTab = True
        Me.txtBultos.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.txtBultos.Location = New System.Drawing.Point(96, 226)
        Me.txtBultos.MaxLength = 4
        Me.txtBultos.Multiline = True
        Me.txtBultos.Name = "txtBultos"
        Me.txtBultos.Size = New System.Drawing.Size(70, 20)
        Me.txtBultos.TabIndex = 34
        '
        'frmMovUbicaciones_2
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(240, 320)
        Me.ControlBox = False
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.lblUxC)
        Me.Controls.Add(Me.txtBultosAcum)
        Me.Controls.Add(Me.lblMedida)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.txtBultos)
        Me.Controls.Add(Me.lblDestinoE)
        Me.Controls.Add(Me.txtUbiDestino)
        Me.Controls.Add(Me.txtUbiOrigen)
        Me.Controls.Add(Me.txtAcum)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.lblErrorOrigen)
        Me.Controls.Add(Me.lblErrorDestino)
        Me.Controls.Add(Me.cmdSalir)
        Me.Controls.Add(Me.lblArtNombre)
        Me.Controls.Add(Me.txtUnidades)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.lblDestino)
        Me.Controls.Add(Me.lblOrigen)
        Me.Controls.Add(Me.txtArtCodigo)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.txtCaption)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmMovUbicaciones_2"
        Me.Text = "frmMovUbicaciones_2"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents txtCaption As System.Windows.Forms.TextBox
    Friend WithEvents txtArtCodigo As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lblOrigen As System.Windows.Forms.Label
    Friend WithEvents lblDestino As System.Windows.Forms.Label
    Friend WithEvents txtUnidades As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents lblArtNombre As System.Windows.Forms.Label
    Friend WithEvents cmdSalir As System.Windows.Forms.Button
    Friend WithEvents txtAcum As System.Windows.Forms.TextBox
    Friend WithEvents Laser As velrara.datacapture.Laser
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtUbiOrigen As LorvaLia.NET.Ubicacion
    Friend WithEvents txtUbiDestino As LorvaLia.NET.Ubicacion
    Friend WithEvents lblErrorOrigen As System.Windows.Forms.Label
    Friend WithEvents lblErrorDestino As System.Windows.Forms.Label
    Friend WithEvents lblDestinoE As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents lblUxC As System.Windows.Forms.Label
    Friend WithEvents txtBultosAcum As System.Windows.Forms.TextBox
    Friend WithEvents lblMedida As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents txtBultos As System.Windows.Forms.TextBox
End Class
