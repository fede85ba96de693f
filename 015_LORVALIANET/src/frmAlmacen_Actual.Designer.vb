<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAlmacen_Actual
    Inherits System.Windows.Forms.Form

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.txtAlmacen = New System.Windows.Forms.TextBox
        Me.lblAlm = New System.Windows.Forms.Label
        Me.cmdSalir = New System.Windows.Forms.Button
        Me.lblAlmacen = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.txtConforme = New System.Windows.Forms.TextBox
        Me.cmdNo = New System.Windows.Forms.Button
        Me.cmdSi = New System.Windows.Forms.Button
        Me.txtCaption = New System.Windows.Forms.TextBox
        Me.SuspendLayout()
        '
        'txtAlmacen
        '
        Me.txtAlmacen.AcceptsTab = True
        Me.txtAlmacen.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.txtAlmacen.Location = New System.Drawing.Point(91, 31)
        Me.txtAlmacen.MaxLength = 3
        Me.txtAlmacen.Multiline = True
        Me.txtAlmacen.Name = "txtAlmacen"
        Me.txtAlmacen.Size = New System.Drawing.Size(55, 20)
        Me.txtAlmacen.TabIndex = 14
        '
        'lblAlm
        '
        Me.lblAlm.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.lblAlm.Location = New System.Drawing.Point(13, 36)
        Me.lblAlm.Name = "lblAlm"
        Me.lblAlm.Size = New System.Drawing.Size(75, 15)
        Me.lblAlm.Text = "ALMACÉN:"
        '
        'cmdSalir
        '
        Me.cmdSalir.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.cmdSalir.Location = New System.Drawing.Point(13, 283)
        Me.cmdSalir.Name = "cmdSalir"
        Me.cmdSalir.Size = New System.Drawing.Size(211, 34)
        Me.cmdSalir.TabIndex = 16
        Me.cmdSalir.Text = "SALIR"
        '
        'lblAlmacen
        '
        Me.lblAlmacen.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.lblAlmacen.ForeColor = System.Drawing.Color.Navy
        Me.lblAlmacen.Location = New System.Drawing.Point(13, 54)
        Me.lblAlmacen.Name = "lblAlmacen"
        Me.lblAlmacen.Size = New System.Drawing.Size(211, 15)
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.Label2.Location = New System.Drawing.Point(13, 160)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(88, 16)
        Me.Label2.Text = "CONFORME:"
        '
        'txtConforme
        '
        Me.txtConforme.AcceptsTab = True
        Me.txtConforme.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.txtConforme.Location = New System.Drawing.Point(91, 156)
        Me.txtConforme.MaxLength = 1
        Me.txtConforme.Multiline = True
        Me.txtConforme.Name = "txtConforme"
        Me.txtConforme.Size = New System.Drawing.Size(38, 20)
        Me.txtConforme.TabIndex = 23
        '
        'cmdNo
        '
        Me.cmdNo.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.cmdNo.Location = New System.Drawing.Point(118, 249)
        Me.cmdNo.Name = "cmdNo"
        Me.cmdNo.Size = New System.Drawing.Size(106, 34)
        Me.cmdNo.TabIndex = 27
        Me.cmdNo.Text = "NO (Esc ó N)"
        '
        'cmdSi
        '
        Me.cmdSi.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.cmdSi.Location = New System.Drawing.Point(13, 249)
        Me.cmdSi.Name = "cmdSi"
        Me.cmdSi.Size = New System.Drawing.Size(105, 34)
        Me.cmdSi.TabIndex = 28
        Me.cmdSi.Text = "SI (S ó 5)"
        '
        'txtCaption
        '
        Me.txtCaption.BackColor = System.Drawing.SystemColors.Desktop
        Me.txtCaption.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.txtCaption.ForeColor = System.Drawing.Color.White
        Me.txtCaption.Location = New System.Drawing.Point(0, 0)
        Me.txtCaption.Name = "txtCaption"
        Me.txtCaption.Size = New System.Drawing.Size(240, 22)
        Me.txtCaption.TabIndex = 37
        Me.txtCaption.Text = "LorvaLia.NET - Almacén Actual"
        '
        'frmAlmacen_Actual
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(240, 320)
        Me.ControlBox = False
        Me.Controls.Add(Me.txtCaption)
        Me.Controls.Add(Me.txtConforme)
        Me.Controls.Add(Me.cmdNo)
        Me.Controls.Add(Me.cmdSi)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.lblAlmacen)
        Me.Controls.Add(Me.txtAlmacen)
        Me.Controls.Add(Me.lblAlm)
        Me.Controls.Add(Me.cmdSalir)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmAlmacen_Actual"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents txtAlmacen As System.Windows.Forms.TextBox
    Friend WithEvents lblAlm As System.Windows.Forms.Label
    Friend WithEvents cmdSalir As System.Windows.Forms.Button
    Friend WithEvents lblAlmacen As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtConforme As System.Windows.Forms.TextBox
    Friend WithEvents cmdNo As System.Windows.Forms.Button
    Friend WithEvents cmdSi As System.Windows.Forms.Button
    Friend WithEvents txtCaption As System.Windows.Forms.TextBox
End Class
