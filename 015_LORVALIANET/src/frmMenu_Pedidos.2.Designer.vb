Partial Public Class frmMenu_Pedidos
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.txtCaption = New System.Windows.Forms.TextBox
        Me.cmdProveedor = New System.Windows.Forms.Button
        Me.cmdAlmacen = New System.Windows.Forms.Button
        Me.cmdSalir = New System.Windows.Forms.Button
        Me.cmdCheckPProv = New System.Windows.Forms.Button
        '
        'txtCaption
        '
        Me.txtCaption.BackColor = System.Drawing.SystemColors.Desktop
        Me.txtCaption.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.txtCaption.ForeColor = System.Drawing.Color.White
        Me.txtCaption.Size = New System.Drawing.Size(240, 23)
        Me.txtCaption.Text = "LorvaLia.NET - Pedidos"
        '
        'cmdProveedor
        '
        Me.cmdProveedor.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.cmdProveedor.Location = New System.Drawing.Point(14, 30)
        Me.cmdProveedor.Size = New System.Drawing.Size(211, 40)
        Me.cmdProveedor.Text = "1. PROVEEDOR"
        '
        'cmdAlmacen
        '
        Me.cmdAlmacen.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.cmdAlmacen.Location = New System.Drawing.Point(14, 70)
        Me.cmdAlmacen.Size = New System.Drawing.Size(211, 40)
        Me.cmdAlmacen.Text = "2. ALMACÉN"
        '
        'cmdSalir
        '
        Me.cmdSalir.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.cmdSalir.Location = New System.Drawing.Point(14, 272)
        Me.cmdSalir.Size = New System.Drawing.Size(211, 40)
        Me.cmdSalir.Text = "0. SALIR"
        '
        'cmdCheckPProv
        '
        Me.cmdCheckPProv.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.cmdCheckPProv.Location = New System.Drawing.Point(14, 110)
        Me.cmdCheckPProv.Size = New System.Drawing.Size(211, 40)
        Me.cmdCheckPProv.Text = "3. CHECK PED. PROVEEDOR"
        '
        'frmMenu_Pedidos
        '
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(240, 320)
        Me.ControlBox = False
        Me.Controls.Add(Me.cmdCheckPProv)
        Me.Controls.Add(Me.cmdSalir)
        Me.Controls.Add(Me.cmdAlmacen)
        Me.Controls.Add(Me.cmdProveedor)
        Me.Controls.Add(Me.txtCaption)
        Me.Text = "frmMenu_Pedidos"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized

    End Sub

End Class
