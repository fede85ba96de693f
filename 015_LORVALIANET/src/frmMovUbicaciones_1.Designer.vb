<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMovUbicaciones_1
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.mainMenu1 = New System.Windows.Forms.MainMenu
        Me.txtCaption = New System.Windows.Forms.TextBox
        Me.cmdUbicarCompra = New System.Windows.Forms.Button
        Me.cmdReubicar = New System.Windows.Forms.Button
        Me.cmdSalir = New System.Windows.Forms.Button
        Me.cmdConsultar = New System.Windows.Forms.Button
        Me.cmdUbicarTraspaso = New System.Windows.Forms.Button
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
        Me.txtCaption.TabIndex = 6
        Me.txtCaption.Text = "LorvaLia.NET - Mov. Ubicaciones"
        '
        'cmdUbicarCompra
        '
        Me.cmdUbicarCompra.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.cmdUbicarCompra.Location = New System.Drawing.Point(14, 30)
        Me.cmdUbicarCompra.Name = "cmdUbicarCompra"
        Me.cmdUbicarCompra.Size = New System.Drawing.Size(211, 40)
        Me.cmdUbicarCompra.TabIndex = 0
        Me.cmdUbicarCompra.Tag = "1"
        Me.cmdUbicarCompra.Text = "1. UBICAR COMPRA"
        '
        'cmdReubicar
        '
        Me.cmdReubicar.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.cmdReubicar.Location = New System.Drawing.Point(14, 110)
        Me.cmdReubicar.Name = "cmdReubicar"
        Me.cmdReubicar.Size = New System.Drawing.Size(211, 40)
        Me.cmdReubicar.TabIndex = 2
        Me.cmdReubicar.Tag = "3"
        Me.cmdReubicar.Text = "3. REUBICAR"
        '
        'cmdSalir
        '
        Me.cmdSalir.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.cmdSalir.Location = New System.Drawing.Point(15, 260)
        Me.cmdSalir.Name = "cmdSalir"
        Me.cmdSalir.Size = New System.Drawing.Size(211, 40)
        Me.cmdSalir.TabIndex = 4
        Me.cmdSalir.Tag = "0"
        Me.cmdSalir.Text = "0. SALIR"
        '
        'cmdConsultar
        '
        Me.cmdConsultar.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.cmdConsultar.Location = New System.Drawing.Point(14, 150)
        Me.cmdConsultar.Name = "cmdConsultar"
        Me.cmdConsultar.Size = New System.Drawing.Size(211, 40)
        Me.cmdConsultar.TabIndex = 3
        Me.cmdConsultar.Tag = "4"
        Me.cmdConsultar.Text = "4. CONSULTAR UBICACIÓN"
        '
        'cmdUbicarTraspaso
        '
        Me.cmdUbicarTraspaso.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.cmdUbicarTraspaso.Location = New System.Drawing.Point(14, 70)
        Me.cmdUbicarTraspaso.Name = "cmdUbicarTraspaso"
        Me.cmdUbicarTraspaso.Size = New System.Drawing.Size(211, 40)
        Me.cmdUbicarTraspaso.TabIndex = 1
        Me.cmdUbicarTraspaso.Tag = "2"
        Me.cmdUbicarTraspaso.Text = "2. UBICAR TRASPASO"
        '
        'frmMovUbicaciones_1
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(240, 320)
        Me.ControlBox = False
        Me.Controls.Add(Me.cmdUbicarTraspaso)
        Me.Controls.Add(Me.cmdConsultar)
        Me.Controls.Add(Me.cmdSalir)
        Me.Controls.Add(Me.cmdReubicar)
        Me.Controls.Add(Me.cmdUbicarCompra)
        Me.Controls.Add(Me.txtCaption)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmMovUbicaciones_1"
        Me.Text = "LorvaLia.NET - Mov Ubicaciones"
        Me.ResumeLayout(False)

    End Sub
    Private mainMenu1 As System.Windows.Forms.MainMenu
    Friend WithEvents txtCaption As System.Windows.Forms.TextBox
    Friend WithEvents cmdUbicarCompra As System.Windows.Forms.Button
    Friend WithEvents cmdReubicar As System.Windows.Forms.Button
    Friend WithEvents cmdSalir As System.Windows.Forms.Button
    Friend WithEvents cmdConsultar As System.Windows.Forms.Button
    Friend WithEvents cmdUbicarTraspaso As System.Windows.Forms.Button
End Class
