Partial Class frmMenu_Pedidos
    Inherits System.Windows.Forms.Form
    Friend WithEvents cmdProveedor As System.Windows.Forms.Button
    Friend WithEvents cmdAlmacen As System.Windows.Forms.Button
    Friend WithEvents cmdSalir As System.Windows.Forms.Button
    Friend WithEvents txtCaption As System.Windows.Forms.TextBox

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents cmdCheckPProv As System.Windows.Forms.Button

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.txtCaption = New System.Windows.Forms.TextBox
        Me.cmdProveedor = New System.Windows.Forms.Button
        Me.cmdAlmacen = New System.Windows.Forms.Button
        Me.cmdSalir = New System.Windows.Forms.Button
        Me.cmdCheckPProv = New System.Windows.Forms.Button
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
        Me.txtCaption.TabIndex = 4
        Me.txtCaption.TabStop = False
        Me.txtCaption.Text = "LorvaLia.NET - Pedidos"
        '
        'cmdProveedor
        '
        Me.cmdProveedor.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.cmdProveedor.Location = New System.Drawing.Point(14, 30)
        Me.cmdProveedor.Name = "cmdProveedor"
        Me.cmdProveedor.Size = New System.Drawing.Size(211, 40)
        Me.cmdProveedor.TabIndex = 0
        Me.cmdProveedor.Text = "1. PROVEEDOR"
        '
        'cmdAlmacen
        '
        Me.cmdAlmacen.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.cmdAlmacen.Location = New System.Drawing.Point(14, 70)
        Me.cmdAlmacen.Name = "cmdAlmacen"
        Me.cmdAlmacen.Size = New System.Drawing.Size(211, 40)
        Me.cmdAlmacen.TabIndex = 1
        Me.cmdAlmacen.Text = "2. ALMACÉN"
        '
        'cmdSalir
        '
        Me.cmdSalir.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.cmdSalir.Location = New System.Drawing.Point(14, 272)
        Me.cmdSalir.Name = "cmdSalir"
        Me.cmdSalir.Size = New System.Drawing.Size(211, 40)
        Me.cmdSalir.TabIndex = 3
        Me.cmdSalir.Text = "0. SALIR"
        '
        'cmdCheckPProv
        '
        Me.cmdCheckPProv.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.cmdCheckPProv.Location = New System.Drawing.Point(14, 110)
        Me.cmdCheckPProv.Name = "cmdCheckPProv"
        Me.cmdCheckPProv.Size = New System.Drawing.Size(211, 40)
        Me.cmdCheckPProv.TabIndex = 2
        Me.cmdCheckPProv.Text = "3. CHECK PED. PROVEEDOR"
        '
        'frmMenu_Pedidos
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(240, 320)
        Me.ControlBox = False
        Me.Controls.Add(Me.cmdCheckPProv)
        Me.Controls.Add(Me.cmdSalir)
        Me.Controls.Add(Me.cmdAlmacen)
        Me.Controls.Add(Me.cmdProveedor)
        Me.Controls.Add(Me.txtCaption)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "frmMenu_Pedidos"
        Me.Text = "frmMenu_Pedidos"
        Me.ResumeLayout(False)

    End Sub
End Class
