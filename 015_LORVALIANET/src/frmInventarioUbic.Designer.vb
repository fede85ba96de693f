Partial Public Class frmInventarioUbic
    Inherits System.Windows.Forms.Form

#Region " Código generado por el Diseñador de Windows Forms "

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    Friend WithEvents txtAcum As System.Windows.Forms.TextBox
    Friend WithEvents cmdSalir As System.Windows.Forms.Button
    Friend WithEvents txtArtCodigo As System.Windows.Forms.TextBox
    Friend WithEvents txtUnidades As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lblArtNombre As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtUbicacion As LorvaLia.NET.Ubicacion
    Friend WithEvents lblEstadoUbic As System.Windows.Forms.Label
    Friend WithEvents Laser As velrara.datacapture.Laser
    Friend WithEvents lblPvp As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents btnVerUbi As System.Windows.Forms.Button
    Friend WithEvents txtAcumTotal As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents txtBultosAcum As System.Windows.Forms.TextBox
    Friend WithEvents txtBultos As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents lblUxC As System.Windows.Forms.Label
    Friend WithEvents txtCaption As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents lblMedida As System.Windows.Forms.Label

    'NOTA: el Diseñador de Windows Forms requiere el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.txtAcum = New System.Windows.Forms.TextBox
        Me.cmdSalir = New System.Windows.Forms.Button
        Me.txtCaption = New System.Windows.Forms.TextBox
        Me.txtArtCodigo = New System.Windows.Forms.TextBox
        Me.txtUnidades = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.lblArtNombre = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.Laser = New velrara.datacapture.Laser
        Me.Label4 = New System.Windows.Forms.Label
        Me.lblMedida = New System.Windows.Forms.Label
        Me.lblEstadoUbic = New System.Windows.Forms.Label
        Me.lblPvp = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.txtUbicacion = New LorvaLia.NET.Ubicacion
        Me.btnVerUbi = New System.Windows.Forms.Button
        Me.txtAcumTotal = New System.Windows.Forms.TextBox
        Me.Label6 = New System.Windows.Forms.Label
        Me.txtBultosAcum = New System.Windows.Forms.TextBox
        Me.txtBultos = New System.Windows.Forms.TextBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.lblUxC = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'txtAcum
        '
        Me.txtAcum.BackColor = System.Drawing.Color.LightBlue
        Me.txtAcum.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.txtAcum.Location = New System.Drawing.Point(166, 230)
        Me.txtAcum.Multiline = True
        Me.txtAcum.Name = "txtAcum"
        Me.txtAcum.Size = New System.Drawing.Size(72, 20)
        Me.txtAcum.TabIndex = 2
        '
        'cmdSalir
        '
        Me.cmdSalir.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.cmdSalir.Location = New System.Drawing.Point(4, 280)
        Me.cmdSalir.Name = "cmdSalir"
        Me.cmdSalir.Size = New System.Drawing.Size(234, 34)
        Me.cmdSalir.TabIndex = 3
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
        Me.txtCaption.TabIndex = 5
        Me.txtCaption.Text = "LorvaLia.NET - Inventario"
        '
        'txtArtCodigo
        '
        Me.txtArtCodigo.AcceptsTab = True
        Me.txtArtCodigo.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.txtArtCodigo.Location = New System.Drawing.Point(8, 103)
        Me.txtArtCodigo.MaxLength = 20
        Me.txtArtCodigo.Multiline = True
        Me.txtArtCodigo.Name = "txtArtCodigo"
        Me.txtArtCodigo.Size = New System.Drawing.Size(224, 20)
        Me.txtArtCodigo.TabIndex = 1
        '
        'txtUnidades
        '
        Me.txtUnidades.AcceptsTab = True
        Me.txtUnidades.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.txtUnidades.Location = New System.Drawing.Point(94, 230)
        Me.txtUnidades.MaxLength = 8
        Me.txtUnidades.Multiline = True
        Me.txtUnidades.Name = "txtUnidades"
        Me.txtUnidades.Size = New System.Drawing.Size(70, 20)
        Me.txtUnidades.TabIndex = 2
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.Label2.Location = New System.Drawing.Point(8, 232)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(89, 17)
        Me.Label2.Text = "UNIDADES:"
        '
        'lblArtNombre
        '
        Me.lblArtNombre.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.lblArtNombre.ForeColor = System.Drawing.Color.Navy
        Me.lblArtNombre.Location = New System.Drawing.Point(8, 129)
        Me.lblArtNombre.Name = "lblArtNombre"
        Me.lblArtNombre.Size = New System.Drawing.Size(224, 36)
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.Label1.Location = New System.Drawing.Point(8, 85)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(212, 17)
        Me.Label1.Text = "CÓDIGO DE ARTÍCULO / EAN:"
        '
        'Label4
        '
        Me.Label4.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.Label4.Location = New System.Drawing.Point(8, 165)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(66, 17)
        Me.Label4.Text = "MEDIDA:"
        '
        'lblMedida
        '
        Me.lblMedida.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.lblMedida.ForeColor = System.Drawing.Color.Navy
        Me.lblMedida.Location = New System.Drawing.Point(71, 165)
        Me.lblMedida.Name = "lblMedida"
        Me.lblMedida.Size = New System.Drawing.Size(67, 17)
        '
        'lblEstadoUbic
        '
        Me.lblEstadoUbic.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.lblEstadoUbic.ForeColor = System.Drawing.Color.Navy
        Me.lblEstadoUbic.Location = New System.Drawing.Point(3, 66)
        Me.lblEstadoUbic.Name = "lblEstadoUbic"
        Me.lblEstadoUbic.Size = New System.Drawing.Size(232, 19)
        '
        'lblPvp
        '
        Me.lblPvp.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.lblPvp.ForeColor = System.Drawing.Color.Navy
        Me.lblPvp.Location = New System.Drawing.Point(94, 186)
        Me.lblPvp.Name = "lblPvp"
        Me.lblPvp.Size = New System.Drawing.Size(133, 17)
        '
        'Label5
        '
        Me.Label5.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.Label5.Location = New System.Drawing.Point(8, 186)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(66, 17)
        Me.Label5.Text = "PVP:"
        '
        'txtUbicacion
        '
        Me.txtUbicacion.Location = New System.Drawing.Point(101, 28)
        Me.txtUbicacion.Name = "txtUbicacion"
        Me.txtUbicacion.Size = New System.Drawing.Size(134, 35)
        Me.txtUbicacion.TabIndex = 0
        '
        'btnVerUbi
        '
        Me.btnVerUbi.Location = New System.Drawing.Point(132, 255)
        Me.btnVerUbi.Name = "btnVerUbi"
        Me.btnVerUbi.Size = New System.Drawing.Size(32, 18)
        Me.btnVerUbi.TabIndex = 21
        Me.btnVerUbi.Text = "Ver"
        Me.btnVerUbi.Visible = False
        '
        'txtAcumTotal
        '
        Me.txtAcumTotal.BackColor = System.Drawing.Color.LightBlue
        Me.txtAcumTotal.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.txtAcumTotal.Location = New System.Drawing.Point(166, 254)
        Me.txtAcumTotal.Multiline = True
        Me.txtAcumTotal.Name = "txtAcumTotal"
        Me.txtAcumTotal.Size = New System.Drawing.Size(72, 20)
        Me.txtAcumTotal.TabIndex = 20
        Me.txtAcumTotal.Visible = False
        '
        'Label6
        '
        Me.Label6.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.Label6.Location = New System.Drawing.Point(8, 37)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(89, 17)
        Me.Label6.Text = "UBICACIÓN:"
        '
        'txtBultosAcum
        '
        Me.txtBultosAcum.BackColor = System.Drawing.Color.LightBlue
        Me.txtBultosAcum.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.txtBultosAcum.Location = New System.Drawing.Point(166, 206)
        Me.txtBultosAcum.Multiline = True
        Me.txtBultosAcum.Name = "txtBultosAcum"
        Me.txtBultosAcum.Size = New System.Drawing.Size(72, 20)
        Me.txtBultosAcum.TabIndex = 35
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
        Me.txtBultos.TabIndex = 34
        '
        'Label3
        '
        Me.Label3.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.Label3.Location = New System.Drawing.Point(8, 208)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(76, 17)
        Me.Label3.Text = "CAJAS:"
        '
        'Label7
        '
        Me.Label7.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.Label7.Location = New System.Drawing.Point(144, 164)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(38, 17)
        Me.Label7.Text = "UxC:"
        '
        'lblUxC
        '
        Me.lblUxC.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.lblUxC.ForeColor = System.Drawing.Color.Navy
        Me.lblUxC.Location = New System.Drawing.Point(187, 164)
        Me.lblUxC.Name = "lblUxC"
        Me.lblUxC.Size = New System.Drawing.Size(50, 17)
        '
        'frmInventarioUbic
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(240, 320)
        Me.ControlBox = False
        Me.Controls.Add(Me.txtBultosAcum)
        Me.Controls.Add(Me.txtBultos)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.lblUxC)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.btnVerUbi)
        Me.Controls.Add(Me.txtAcumTotal)
        Me.Controls.Add(Me.lblPvp)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.lblEstadoUbic)
        Me.Controls.Add(Me.txtUbicacion)
        Me.Controls.Add(Me.lblMedida)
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
        Me.KeyPreview = True
        Me.Name = "frmInventarioUbic"
        Me.Text = "frmInventarioUbic"
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
