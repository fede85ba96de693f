<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmArticulos
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso Laser IsNot Nothing Then
            Laser.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblMedida = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.lblArtNombre = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.cmdSalir = New System.Windows.Forms.Button
        Me.txtCaption = New System.Windows.Forms.TextBox
        Me.txtArtCodigo = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.lblPvp = New System.Windows.Forms.Label
        Me.Laser = New velrara.datacapture.Laser
        Me.Label2 = New System.Windows.Forms.Label
        Me.lblStock = New System.Windows.Forms.Label
        Me.lblCodigo = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.lblMsgEtiqueta = New System.Windows.Forms.Label
        Me.tmrBlink = New System.Windows.Forms.Timer
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.lblPvpPromo = New System.Windows.Forms.Label
        Me.labelPromo = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'lblMedida
        '
        Me.lblMedida.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.lblMedida.ForeColor = System.Drawing.Color.Navy
        Me.lblMedida.Location = New System.Drawing.Point(92, 117)
        Me.lblMedida.Name = "lblMedida"
        Me.lblMedida.Size = New System.Drawing.Size(133, 17)
        '
        'Label4
        '
        Me.Label4.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.Label4.Location = New System.Drawing.Point(8, 117)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(66, 17)
        Me.Label4.Text = "MEDIDA:"
        '
        'lblArtNombre
        '
        Me.lblArtNombre.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.lblArtNombre.ForeColor = System.Drawing.Color.Navy
        Me.lblArtNombre.Location = New System.Drawing.Point(6, 70)
        Me.lblArtNombre.Name = "lblArtNombre"
        Me.lblArtNombre.Size = New System.Drawing.Size(224, 47)
        '
        'Label3
        '
        Me.Label3.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.Label3.Location = New System.Drawing.Point(8, 136)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(48, 17)
        Me.Label3.Text = "PVP:"
        '
        'cmdSalir
        '
        Me.cmdSalir.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.cmdSalir.Location = New System.Drawing.Point(4, 280)
        Me.cmdSalir.Name = "cmdSalir"
        Me.cmdSalir.Size = New System.Drawing.Size(232, 34)
        Me.cmdSalir.TabIndex = 5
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
        Me.txtCaption.TabIndex = 6
        Me.txtCaption.Text = "LorvaLia.NET - Artículos"
        '
        'txtArtCodigo
        '
        Me.txtArtCodigo.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.txtArtCodigo.Location = New System.Drawing.Point(8, 45)
        Me.txtArtCodigo.Name = "txtArtCodigo"
        Me.txtArtCodigo.Size = New System.Drawing.Size(224, 22)
        Me.txtArtCodigo.TabIndex = 7
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.Label1.Location = New System.Drawing.Point(6, 25)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(212, 17)
        Me.Label1.Text = "CÓDIGO DE ARTÍCULO / EAN:"
        '
        'lblPvp
        '
        Me.lblPvp.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.lblPvp.ForeColor = System.Drawing.Color.Navy
        Me.lblPvp.Location = New System.Drawing.Point(92, 136)
        Me.lblPvp.Name = "lblPvp"
        Me.lblPvp.Size = New System.Drawing.Size(73, 17)
        '
        'Laser
        '
        Me.Laser.ApplyDesignTimeConfiguration = False
        Me.Laser.ScannerEnabled = False
        Me.Laser.ScanTimeout = 2500
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.Label2.Location = New System.Drawing.Point(8, 174)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(66, 17)
        Me.Label2.Text = "STOCK:"
        '
        'lblStock
        '
        Me.lblStock.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.lblStock.ForeColor = System.Drawing.Color.Navy
        Me.lblStock.Location = New System.Drawing.Point(92, 174)
        Me.lblStock.Name = "lblStock"
        Me.lblStock.Size = New System.Drawing.Size(133, 17)
        '
        'lblCodigo
        '
        Me.lblCodigo.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.lblCodigo.ForeColor = System.Drawing.Color.Navy
        Me.lblCodigo.Location = New System.Drawing.Point(92, 193)
        Me.lblCodigo.Name = "lblCodigo"
        Me.lblCodigo.Size = New System.Drawing.Size(133, 17)
        '
        'Label6
        '
        Me.Label6.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.Label6.Location = New System.Drawing.Point(8, 193)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(66, 17)
        Me.Label6.Text = "CÓDIGO:"
        '
        'lblMsgEtiqueta
        '
        Me.lblMsgEtiqueta.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold)
        Me.lblMsgEtiqueta.ForeColor = System.Drawing.Color.Red
        Me.lblMsgEtiqueta.Location = New System.Drawing.Point(17, 217)
        Me.lblMsgEtiqueta.Name = "lblMsgEtiqueta"
        Me.lblMsgEtiqueta.Size = New System.Drawing.Size(207, 17)
        Me.lblMsgEtiqueta.Text = "- Etiqueta Generada -"
        Me.lblMsgEtiqueta.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.lblMsgEtiqueta.Visible = False
        '
        'tmrBlink
        '
        Me.tmrBlink.Interval = 1000
        '
        'Label5
        '
        Me.Label5.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Bold)
        Me.Label5.ForeColor = System.Drawing.Color.Black
        Me.Label5.Location = New System.Drawing.Point(8, 243)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(207, 14)
        Me.Label5.Text = "F1 - Añadir a Gestión"
        '
        'Label7
        '
        Me.Label7.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Bold)
        Me.Label7.ForeColor = System.Drawing.Color.Black
        Me.Label7.Location = New System.Drawing.Point(8, 259)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(207, 14)
        Me.Label7.Text = "F2 - Generar Etiqueta"
        '
        'lblPvpPromo
        '
        Me.lblPvpPromo.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.lblPvpPromo.ForeColor = System.Drawing.Color.Navy
        Me.lblPvpPromo.Location = New System.Drawing.Point(92, 155)
        Me.lblPvpPromo.Name = "lblPvpPromo"
        Me.lblPvpPromo.Size = New System.Drawing.Size(73, 17)
        '
        'labelPromo
        '
        Me.labelPromo.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.labelPromo.Location = New System.Drawing.Point(8, 155)
        Me.labelPromo.Name = "labelPromo"
        Me.labelPromo.Size = New System.Drawing.Size(78, 17)
        Me.labelPromo.Text = "PVP Prom:"
        '
        'frmArticulos
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(240, 320)
        Me.ControlBox = False
        Me.Controls.Add(Me.labelPromo)
        Me.Controls.Add(Me.lblPvpPromo)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.lblMsgEtiqueta)
        Me.Controls.Add(Me.lblCodigo)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.lblStock)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.lblPvp)
        Me.Controls.Add(Me.lblMedida)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.lblArtNombre)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.cmdSalir)
        Me.Controls.Add(Me.txtCaption)
        Me.Controls.Add(Me.txtArtCodigo)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.KeyPreview = True
        Me.Name = "frmArticulos"
        Me.Text = "frmArticulos"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblMedida As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents lblArtNombre As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents cmdSalir As System.Windows.Forms.Button
    Friend WithEvents txtCaption As System.Windows.Forms.TextBox
    Friend WithEvents txtArtCodigo As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lblPvp As System.Windows.Forms.Label
    Friend WithEvents Laser As velrara.datacapture.Laser
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lblStock As System.Windows.Forms.Label
    Friend WithEvents lblCodigo As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents lblMsgEtiqueta As System.Windows.Forms.Label
    Friend WithEvents tmrBlink As System.Windows.Forms.Timer
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents lblPvpPromo As System.Windows.Forms.Label
    Friend WithEvents labelPromo As System.Windows.Forms.Label
End Class
