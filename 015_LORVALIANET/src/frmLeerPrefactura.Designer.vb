<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmLeerPrefactura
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

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.txtCaption = New System.Windows.Forms.TextBox
        Me.txtCodigoPrefactura = New System.Windows.Forms.TextBox
        Me.lblCodigoPrefactura = New System.Windows.Forms.Label
        Me.cmdSalir = New System.Windows.Forms.Button
        Me.lblMensaje = New System.Windows.Forms.Label
        Me.cmdAceptar = New System.Windows.Forms.Button
        Me.lblCliente = New System.Windows.Forms.Label
        Me.lblTituloCliente = New System.Windows.Forms.Label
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
        Me.txtCaption.TabIndex = 1
        Me.txtCaption.Text = "LorvaLia.NET - Preparar Prefactura"
        '
        'txtCodigoPrefactura
        '
        Me.txtCodigoPrefactura.AcceptsTab = True
        Me.txtCodigoPrefactura.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.txtCodigoPrefactura.Location = New System.Drawing.Point(8, 43)
        Me.txtCodigoPrefactura.MaxLength = 20
        Me.txtCodigoPrefactura.Multiline = True
        Me.txtCodigoPrefactura.Name = "txtCodigoPrefactura"
        Me.txtCodigoPrefactura.Size = New System.Drawing.Size(224, 20)
        Me.txtCodigoPrefactura.TabIndex = 11
        '
        'lblCodigoPrefactura
        '
        Me.lblCodigoPrefactura.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.lblCodigoPrefactura.Location = New System.Drawing.Point(8, 25)
        Me.lblCodigoPrefactura.Name = "lblCodigoPrefactura"
        Me.lblCodigoPrefactura.Size = New System.Drawing.Size(224, 17)
        Me.lblCodigoPrefactura.Text = "CÓDIGO DE PREFACTURA"
        '
        'cmdSalir
        '
        Me.cmdSalir.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.cmdSalir.Location = New System.Drawing.Point(123, 280)
        Me.cmdSalir.Name = "cmdSalir"
        Me.cmdSalir.Size = New System.Drawing.Size(114, 34)
        Me.cmdSalir.TabIndex = 41
        Me.cmdSalir.Text = "F2 - SALIR"
        '
        'lblMensaje
        '
        Me.lblMensaje.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.lblMensaje.ForeColor = System.Drawing.Color.Navy
        Me.lblMensaje.Location = New System.Drawing.Point(8, 70)
        Me.lblMensaje.Name = "lblMensaje"
        Me.lblMensaje.Size = New System.Drawing.Size(224, 17)
        Me.lblMensaje.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'cmdAceptar
        '
        Me.cmdAceptar.Enabled = False
        Me.cmdAceptar.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.cmdAceptar.Location = New System.Drawing.Point(3, 280)
        Me.cmdAceptar.Name = "cmdAceptar"
        Me.cmdAceptar.Size = New System.Drawing.Size(117, 34)
        Me.cmdAceptar.TabIndex = 44
        Me.cmdAceptar.Text = "F1 - ACEPTAR"
        '
        'lblCliente
        '
        Me.lblCliente.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.lblCliente.ForeColor = System.Drawing.Color.Navy
        Me.lblCliente.Location = New System.Drawing.Point(8, 111)
        Me.lblCliente.Name = "lblCliente"
        Me.lblCliente.Size = New System.Drawing.Size(224, 86)
        Me.lblCliente.Text = "Información del Cliente"
        Me.lblCliente.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblTituloCliente
        '
        Me.lblTituloCliente.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.lblTituloCliente.ForeColor = System.Drawing.Color.Black
        Me.lblTituloCliente.Location = New System.Drawing.Point(8, 94)
        Me.lblTituloCliente.Name = "lblTituloCliente"
        Me.lblTituloCliente.Size = New System.Drawing.Size(224, 17)
        Me.lblTituloCliente.Text = "CLIENTE"
        '
        'frmLeerPrefactura
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(240, 320)
        Me.ControlBox = False
        Me.Controls.Add(Me.cmdAceptar)
        Me.Controls.Add(Me.lblCliente)
        Me.Controls.Add(Me.lblTituloCliente)
        Me.Controls.Add(Me.lblMensaje)
        Me.Controls.Add(Me.cmdSalir)
        Me.Controls.Add(Me.txtCodigoPrefactura)
        Me.Controls.Add(Me.lblCodigoPrefactura)
        Me.Controls.Add(Me.txtCaption)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "frmLeerPrefactura"
        Me.Text = "frmNuevaPrefactura"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents txtCaption As System.Windows.Forms.TextBox
    Friend WithEvents txtCodigoPrefactura As System.Windows.Forms.TextBox
    Friend WithEvents lblCodigoPrefactura As System.Windows.Forms.Label
    Friend WithEvents cmdSalir As System.Windows.Forms.Button
    Friend WithEvents lblMensaje As System.Windows.Forms.Label
    Friend WithEvents cmdAceptar As System.Windows.Forms.Button
    Friend WithEvents lblCliente As System.Windows.Forms.Label
    Friend WithEvents lblTituloCliente As System.Windows.Forms.Label
End Class
