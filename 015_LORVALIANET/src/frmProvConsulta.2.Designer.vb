<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmProvConsulta
    Inherits System.Windows.Forms.Form

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents cmdTeclado As System.Windows.Forms.Button

    'NOTA: el Diseñador de Windows Forms requiere el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.cmdCancelar = New System.Windows.Forms.Button
        Me.txtCaption = New System.Windows.Forms.TextBox
        Me.txtBuscar = New System.Windows.Forms.TextBox
        Me.cmdAceptar = New System.Windows.Forms.Button
        Me.DataGrid1 = New System.Windows.Forms.DataGrid
        Me.DataGridTableStyle1 = New System.Windows.Forms.DataGridTableStyle
        Me.InputPanel1 = New Microsoft.WindowsCE.Forms.InputPanel
        Me.cmdTeclado = New System.Windows.Forms.Button
        '
        'cmdCancelar
        '
        Me.cmdCancelar.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.cmdCancelar.Location = New System.Drawing.Point(122, 283)
        Me.cmdCancelar.Size = New System.Drawing.Size(114, 34)
        Me.cmdCancelar.Text = "CANCELAR"
        '
        'txtCaption
        '
        Me.txtCaption.BackColor = System.Drawing.SystemColors.Desktop
        Me.txtCaption.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.txtCaption.ForeColor = System.Drawing.Color.White
        Me.txtCaption.Location = New System.Drawing.Point(0, 1)
        Me.txtCaption.Size = New System.Drawing.Size(240, 23)
        Me.txtCaption.Text = "LorvaLia.NET - Proveedores"
        '
        'txtBuscar
        '
        Me.txtBuscar.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.txtBuscar.Location = New System.Drawing.Point(4, 30)
        Me.txtBuscar.Size = New System.Drawing.Size(202, 23)
        Me.txtBuscar.Text = ""
        '
        'cmdAceptar
        '
        Me.cmdAceptar.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.cmdAceptar.Location = New System.Drawing.Point(5, 283)
        Me.cmdAceptar.Size = New System.Drawing.Size(114, 34)
        Me.cmdAceptar.Text = "ACEPTAR"
        '
        'DataGrid1
        '
        Me.DataGrid1.Location = New System.Drawing.Point(4, 58)
        Me.DataGrid1.Size = New System.Drawing.Size(233, 214)
        Me.DataGrid1.TableStyles.Add(Me.DataGridTableStyle1)
        Me.DataGrid1.Text = "DataGrid1"
        '
        'cmdTeclado
        '
        Me.cmdTeclado.Location = New System.Drawing.Point(208, 30)
        Me.cmdTeclado.Size = New System.Drawing.Size(26, 22)
        Me.cmdTeclado.Text = "T"
        '
        'frmProvConsulta
        '
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(240, 320)
        Me.ControlBox = False
        Me.Controls.Add(Me.cmdTeclado)
        Me.Controls.Add(Me.txtBuscar)
        Me.Controls.Add(Me.DataGrid1)
        Me.Controls.Add(Me.cmdAceptar)
        Me.Controls.Add(Me.cmdCancelar)
        Me.Controls.Add(Me.txtCaption)
        Me.Text = "frmProvConsulta"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized

    End Sub

End Class
