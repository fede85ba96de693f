<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Ubicacion
    Inherits System.Windows.Forms.UserControl

    'UserControl reemplaza a Dispose para limpiar la lista de componentes.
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
        Me.txtCompo_0 = New System.Windows.Forms.TextBox
        Me.txtCompo_1 = New System.Windows.Forms.TextBox
        Me.txtCompo_2 = New System.Windows.Forms.TextBox
        Me.txtCompo_3 = New System.Windows.Forms.TextBox
        Me.txtCompo_4 = New System.Windows.Forms.TextBox
        Me.SuspendLayout()
        '
        'txtCompo_0
        '
        Me.txtCompo_0.Enabled = False
        Me.txtCompo_0.Location = New System.Drawing.Point(3, 2)
        Me.txtCompo_0.MaxLength = 2
        Me.txtCompo_0.Name = "txtCompo_0"
        Me.txtCompo_0.Size = New System.Drawing.Size(20, 23)
        Me.txtCompo_0.TabIndex = 0
        Me.txtCompo_0.Tag = "0"
        '
        'txtCompo_1
        '
        Me.txtCompo_1.Enabled = False
        Me.txtCompo_1.Location = New System.Drawing.Point(23, 2)
        Me.txtCompo_1.MaxLength = 2
        Me.txtCompo_1.Name = "txtCompo_1"
        Me.txtCompo_1.Size = New System.Drawing.Size(20, 23)
        Me.txtCompo_1.TabIndex = 1
        Me.txtCompo_1.Tag = "1"
        '
        'txtCompo_2
        '
        Me.txtCompo_2.Enabled = False
        Me.txtCompo_2.Location = New System.Drawing.Point(43, 2)
        Me.txtCompo_2.MaxLength = 2
        Me.txtCompo_2.Name = "txtCompo_2"
        Me.txtCompo_2.Size = New System.Drawing.Size(20, 23)
        Me.txtCompo_2.TabIndex = 2
        Me.txtCompo_2.Tag = "2"
        '
        'txtCompo_3
        '
        Me.txtCompo_3.Enabled = False
        Me.txtCompo_3.Location = New System.Drawing.Point(63, 2)
        Me.txtCompo_3.MaxLength = 2
        Me.txtCompo_3.Name = "txtCompo_3"
        Me.txtCompo_3.Size = New System.Drawing.Size(20, 23)
        Me.txtCompo_3.TabIndex = 3
        Me.txtCompo_3.Tag = "3"
        '
        'txtCompo_4
        '
        Me.txtCompo_4.Enabled = False
        Me.txtCompo_4.Location = New System.Drawing.Point(83, 2)
        Me.txtCompo_4.MaxLength = 2
        Me.txtCompo_4.Name = "txtCompo_4"
        Me.txtCompo_4.Size = New System.Drawing.Size(20, 23)
        Me.txtCompo_4.TabIndex = 4
        Me.txtCompo_4.Tag = "4"
        '
        'Ubicacion
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.Color.White
        Me.Controls.Add(Me.txtCompo_4)
        Me.Controls.Add(Me.txtCompo_3)
        Me.Controls.Add(Me.txtCompo_2)
        Me.Controls.Add(Me.txtCompo_1)
        Me.Controls.Add(Me.txtCompo_0)
        Me.Name = "Ubicacion"
        Me.Size = New System.Drawing.Size(105, 27)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents txtCompo_0 As System.Windows.Forms.TextBox
    Friend WithEvents txtCompo_1 As System.Windows.Forms.TextBox
    Friend WithEvents txtCompo_2 As System.Windows.Forms.TextBox
    Friend WithEvents txtCompo_3 As System.Windows.Forms.TextBox
    Friend WithEvents txtCompo_4 As System.Windows.Forms.TextBox

End Class
