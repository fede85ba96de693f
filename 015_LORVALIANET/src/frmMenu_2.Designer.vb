Partial Class frmMenu_2
    Inherits System.Windows.Forms.Form

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)

    End Sub

    'NOTA: el Diseñador de Windows Forms requiere el siguiente procedimiento
    'Puede modificarse utilizando el Diseñador de Windows Forms. 
    'No lo modifique con el editor de código.
    Friend WithEvents cmdSondeos As System.Windows.Forms.Button
    Friend WithEvents cmdRegularizacion As System.Windows.Forms.Button
    Friend WithEvents cmdFacturacion As System.Windows.Forms.Button
    Friend WithEvents cmdDevoluciones As System.Windows.Forms.Button
    Friend WithEvents cmdGestiones As System.Windows.Forms.Button
    Friend WithEvents txtCaption As System.Windows.Forms.TextBox
    Friend WithEvents cmdMas As System.Windows.Forms.Button
    Friend WithEvents cmdAtras As System.Windows.Forms.Button

    Private Sub InitializeComponent()
        Me.cmdSondeos = New System.Windows.Forms.Button()
        Me.cmdRegularizacion = New System.Windows.Forms.Button()
        Me.cmdAtras = New System.Windows.Forms.Button()
        Me.cmdMas = New System.Windows.Forms.Button()
        Me.cmdFacturacion = New System.Windows.Forms.Button()
        Me.cmdDevoluciones = New System.Windows.Forms.Button()
        Me.cmdGestiones = New System.Windows.Forms.Button()
        Me.txtCaption = New System.Windows.Forms.TextBox()
        Me.SuspendLayout()
        '
        'cmdSondeos
        '
        Me.cmdSondeos.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.cmdSondeos.Location = New System.Drawing.Point(14, 70)
        Me.cmdSondeos.Name = "cmdSondeos"
        Me.cmdSondeos.Size = New System.Drawing.Size(211, 40)
        Me.cmdSondeos.TabIndex = 1
        Me.cmdSondeos.Tag = "2"
        Me.cmdSondeos.Text = "2. SONDEOS"
        '
        'cmdRegularizacion
        '
        Me.cmdRegularizacion.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.cmdRegularizacion.Location = New System.Drawing.Point(14, 150)
        Me.cmdRegularizacion.Name = "cmdRegularizacion"
        Me.cmdRegularizacion.Size = New System.Drawing.Size(211, 40)
        Me.cmdRegularizacion.TabIndex = 4
        Me.cmdRegularizacion.Tag = "4"
        Me.cmdRegularizacion.Text = "4. REGULARIZACION"
        '
        'cmdAtras
        '
        Me.cmdAtras.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.cmdAtras.Location = New System.Drawing.Point(14, 30)
        Me.cmdAtras.Name = "cmdAtras"
        Me.cmdAtras.Size = New System.Drawing.Size(211, 40)
        Me.cmdAtras.TabIndex = 0
        Me.cmdAtras.Tag = "1"
        Me.cmdAtras.Text = "1.MENU ANTERIOR"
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
        'cmdFacturacion
        '
        Me.cmdFacturacion.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.cmdFacturacion.Location = New System.Drawing.Point(14, 110)
        Me.cmdFacturacion.Name = "cmdFacturacion"
        Me.cmdFacturacion.Size = New System.Drawing.Size(211, 40)
        Me.cmdFacturacion.TabIndex = 3
        Me.cmdFacturacion.Tag = "3"
        Me.cmdFacturacion.Text = "3. FACTURACION"
        '
        'cmdDevoluciones
        '
        Me.cmdDevoluciones.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.cmdDevoluciones.Location = New System.Drawing.Point(14, 190)
        Me.cmdDevoluciones.Name = "cmdDevoluciones"
        Me.cmdDevoluciones.Size = New System.Drawing.Size(211, 40)
        Me.cmdDevoluciones.TabIndex = 4
        Me.cmdDevoluciones.Tag = "5"
        Me.cmdDevoluciones.Text = "5. DEVOLUCIONES"
        '
        'cmdGestiones
        '
        Me.cmdGestiones.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.cmdGestiones.Location = New System.Drawing.Point(14, 230)
        Me.cmdGestiones.Name = "cmdGestiones"
        Me.cmdGestiones.Size = New System.Drawing.Size(211, 40)
        Me.cmdGestiones.TabIndex = 5
        Me.cmdGestiones.Tag = "6"
        Me.cmdGestiones.Text = "6. GESTION"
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
        Me.txtCaption.Text = "LorvaLia.NET"
        '
        'frmMenu_2
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(240, 320)
        Me.ControlBox = False
        Me.Controls.Add(Me.txtCaption)
        Me.Controls.Add(Me.cmdSondeos)
        Me.Controls.Add(Me.cmdRegularizacion)
        Me.Controls.Add(Me.cmdAtras)
        Me.Controls.Add(Me.cmdFacturacion)
        Me.Controls.Add(Me.cmdDevoluciones)
        Me.Controls.Add(Me.cmdGestiones)
        Me.Controls.Add(Me.cmdMas)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmMenu_2"
        Me.Text = "LorvaLia.NET"
        Me.ResumeLayout(False)

    End Sub

End Class
