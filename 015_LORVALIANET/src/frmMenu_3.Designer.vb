Partial Class frmMenu_3
    Inherits System.Windows.Forms.Form

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents cmdLiquidacion As System.Windows.Forms.Button
    Friend WithEvents cmdSondeosPlantillas As System.Windows.Forms.Button
    Friend WithEvents cmdPrefactura As System.Windows.Forms.Button
    Friend WithEvents cmdComprobacionStock As System.Windows.Forms.Button
    Friend WithEvents cmdMovUbicaciones As System.Windows.Forms.Button
    Friend WithEvents txtCaption As System.Windows.Forms.TextBox
    Friend WithEvents cmdOtros As System.Windows.Forms.Button
    Friend WithEvents cmdAtras As System.Windows.Forms.Button

    Private Sub InitializeComponent()
        Me.cmdLiquidacion = New System.Windows.Forms.Button
        Me.cmdSondeosPlantillas = New System.Windows.Forms.Button
        Me.cmdAtras = New System.Windows.Forms.Button
        Me.cmdOtros = New System.Windows.Forms.Button
        Me.cmdPrefactura = New System.Windows.Forms.Button
        Me.cmdComprobacionStock = New System.Windows.Forms.Button
        Me.cmdMovUbicaciones = New System.Windows.Forms.Button
        Me.txtCaption = New System.Windows.Forms.TextBox
        Me.SuspendLayout()
        '
        'cmdLiquidacion
        '
        Me.cmdLiquidacion.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.cmdLiquidacion.Location = New System.Drawing.Point(14, 70)
        Me.cmdLiquidacion.Name = "cmdLiquidacion"
        Me.cmdLiquidacion.Size = New System.Drawing.Size(211, 40)
        Me.cmdLiquidacion.TabIndex = 1
        Me.cmdLiquidacion.Tag = "2"
        Me.cmdLiquidacion.Text = "2. LIQUIDACIONES"
        '
        'cmdSondeosPlantillas
        '
        Me.cmdSondeosPlantillas.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.cmdSondeosPlantillas.Location = New System.Drawing.Point(14, 110)
        Me.cmdSondeosPlantillas.Name = "cmdSondeosPlantillas"
        Me.cmdSondeosPlantillas.Size = New System.Drawing.Size(211, 40)
        Me.cmdSondeosPlantillas.TabIndex = 2
        Me.cmdSondeosPlantillas.Tag = "3"
        Me.cmdSondeosPlantillas.Text = "3. SONDEO x PLANTILLA"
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
        'cmdOtros
        '
        Me.cmdOtros.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.cmdOtros.Location = New System.Drawing.Point(14, 270)
        Me.cmdOtros.Name = "cmdOtros"
        Me.cmdOtros.Size = New System.Drawing.Size(211, 40)
        Me.cmdOtros.TabIndex = 6
        Me.cmdOtros.Tag = "7"
        Me.cmdOtros.Text = "7. OTROS"
        '
        'cmdPrefactura
        '
        Me.cmdPrefactura.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.cmdPrefactura.Location = New System.Drawing.Point(14, 150)
        Me.cmdPrefactura.Name = "cmdPrefactura"
        Me.cmdPrefactura.Size = New System.Drawing.Size(211, 40)
        Me.cmdPrefactura.TabIndex = 3
        Me.cmdPrefactura.Tag = "4"
        Me.cmdPrefactura.Text = "4. PREFACTURAS"
        '
        'cmdComprobacionStock
        '
        Me.cmdComprobacionStock.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.cmdComprobacionStock.Location = New System.Drawing.Point(14, 230)
        Me.cmdComprobacionStock.Name = "cmdComprobacionStock"
        Me.cmdComprobacionStock.Size = New System.Drawing.Size(211, 40)
        Me.cmdComprobacionStock.TabIndex = 5
        Me.cmdComprobacionStock.Tag = "6"
        Me.cmdComprobacionStock.Text = "6. COMPROBACION STOCK"
        '
        'cmdMovUbicaciones
        '
        Me.cmdMovUbicaciones.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.cmdMovUbicaciones.Location = New System.Drawing.Point(14, 190)
        Me.cmdMovUbicaciones.Name = "cmdMovUbicaciones"
        Me.cmdMovUbicaciones.Size = New System.Drawing.Size(211, 40)
        Me.cmdMovUbicaciones.TabIndex = 4
        Me.cmdMovUbicaciones.Tag = "5"
        Me.cmdMovUbicaciones.Text = "5. MOV. UBICACIONES"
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
        'frmMenu_3
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(240, 320)
        Me.ControlBox = False
        Me.Controls.Add(Me.txtCaption)
        Me.Controls.Add(Me.cmdLiquidacion)
        Me.Controls.Add(Me.cmdSondeosPlantillas)
        Me.Controls.Add(Me.cmdAtras)
        Me.Controls.Add(Me.cmdPrefactura)
        Me.Controls.Add(Me.cmdComprobacionStock)
        Me.Controls.Add(Me.cmdMovUbicaciones)
        Me.Controls.Add(Me.cmdOtros)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmMenu_3"
        Me.Text = "LorvaLia.NET"
        Me.ResumeLayout(False)

    End Sub
End Class
