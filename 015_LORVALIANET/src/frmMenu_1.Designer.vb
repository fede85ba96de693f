Partial Public Class frmMenu_1
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents cmdEntradas As System.Windows.Forms.Button
    Friend WithEvents cmdInventario As System.Windows.Forms.Button
    Friend WithEvents cmdEtiquetas As System.Windows.Forms.Button
    Friend WithEvents cmdTraspasos As System.Windows.Forms.Button
    Friend WithEvents cmdArticulos As System.Windows.Forms.Button
    Friend WithEvents tmrCheck As System.Windows.Forms.Timer
    Friend WithEvents txtCaption As System.Windows.Forms.TextBox
    Friend WithEvents cmdMas As System.Windows.Forms.Button
    Friend WithEvents cmdPedidos As System.Windows.Forms.Button

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Private Sub InitializeComponent()
        Me.cmdEntradas = New System.Windows.Forms.Button()
        Me.cmdInventario = New System.Windows.Forms.Button()
        Me.cmdPedidos = New System.Windows.Forms.Button()
        Me.cmdMas = New System.Windows.Forms.Button()
        Me.cmdEtiquetas = New System.Windows.Forms.Button()
        Me.cmdTraspasos = New System.Windows.Forms.Button()
        Me.cmdArticulos = New System.Windows.Forms.Button()
        Me.txtCaption = New System.Windows.Forms.TextBox()
        Me.tmrCheck = New System.Windows.Forms.Timer()
        Me.SuspendLayout()
        '
        'cmdEntradas
        '
        Me.cmdEntradas.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.cmdEntradas.Location = New System.Drawing.Point(14, 30)
        Me.cmdEntradas.Name = "cmdEntradas"
        Me.cmdEntradas.Size = New System.Drawing.Size(211, 40)
        Me.cmdEntradas.TabIndex = 0
        Me.cmdEntradas.Tag = "1"
        Me.cmdEntradas.Text = "1. ENTRADAS"
        '
        'cmdInventario
        '
        Me.cmdInventario.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.cmdInventario.Location = New System.Drawing.Point(14, 70)
        Me.cmdInventario.Name = "cmdInventario"
        Me.cmdInventario.Size = New System.Drawing.Size(211, 40)
        Me.cmdInventario.TabIndex = 1
        Me.cmdInventario.Tag = "2"
        Me.cmdInventario.Text = "2. INVENTARIO"
        '
        'cmdPedidos
        '
        Me.cmdPedidos.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.cmdPedidos.Location = New System.Drawing.Point(14, 110)
        Me.cmdPedidos.Name = "cmdPedidos"
        Me.cmdPedidos.Size = New System.Drawing.Size(211, 40)
        Me.cmdPedidos.TabIndex = 2
        Me.cmdPedidos.Tag = "3"
        Me.cmdPedidos.Text = "3. PEDIDOS"
        '
        'cmdMas
        '
        Me.cmdMas.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.cmdMas.Location = New System.Drawing.Point(14, 270)
        Me.cmdMas.Name = "cmdMas"
        Me.cmdMas.Size = New System.Drawing.Size(211, 40)
        Me.cmdMas.TabIndex = 6
        Me.cmdMas.Tag = "7"
        Me.cmdMas.Text = "7. SIGUIENTE MENU"
        '
        'cmdEtiquetas
        '
        Me.cmdEtiquetas.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.cmdEtiquetas.Location = New System.Drawing.Point(14, 150)
        Me.cmdEtiquetas.Name = "cmdEtiquetas"
        Me.cmdEtiquetas.Size = New System.Drawing.Size(211, 40)
        Me.cmdEtiquetas.TabIndex = 3
        Me.cmdEtiquetas.Tag = "4"
        Me.cmdEtiquetas.Text = "4. ETIQUETAS"
        '
        'cmdTraspasos
        '
        Me.cmdTraspasos.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.cmdTraspasos.Location = New System.Drawing.Point(14, 190)
        Me.cmdTraspasos.Name = "cmdTraspasos"
        Me.cmdTraspasos.Size = New System.Drawing.Size(211, 40)
        Me.cmdTraspasos.TabIndex = 4
        Me.cmdTraspasos.Tag = "5"
        Me.cmdTraspasos.Text = "5. TRASPASOS"
        '
        'cmdArticulos
        '
        Me.cmdArticulos.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.cmdArticulos.Location = New System.Drawing.Point(14, 230)
        Me.cmdArticulos.Name = "cmdArticulos"
        Me.cmdArticulos.Size = New System.Drawing.Size(211, 40)
        Me.cmdArticulos.TabIndex = 5
        Me.cmdArticulos.Tag = "6"
        Me.cmdArticulos.Text = "6. ARTÍCULOS"
        '
        'txtCaption
        '
        Me.txtCaption.BackColor = System.Drawing.SystemColors.Desktop
        Me.txtCaption.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.txtCaption.ForeColor = System.Drawing.Color.White
        Me.txtCaption.Location = New System.Drawing.Point(0, 0)
        Me.txtCaption.Name = "txtCaption"
        Me.txtCaption.Size = New System.Drawing.Size(240, 22)
        Me.txtCaption.TabIndex = 0
        Me.txtCaption.TabStop = False
        '
        'tmrCheck
        '
        Me.tmrCheck.Interval = 2000
        '
        'frmMenu_1
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(240, 320)
        Me.ControlBox = False
        Me.Controls.Add(Me.txtCaption)
        Me.Controls.Add(Me.cmdEntradas)
        Me.Controls.Add(Me.cmdInventario)
        Me.Controls.Add(Me.cmdPedidos)
        Me.Controls.Add(Me.cmdEtiquetas)
        Me.Controls.Add(Me.cmdTraspasos)
        Me.Controls.Add(Me.cmdArticulos)
        Me.Controls.Add(Me.cmdMas)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmMenu_1"
        Me.Text = "LorvaLia.NET"
        Me.ResumeLayout(False)

    End Sub

End Class
