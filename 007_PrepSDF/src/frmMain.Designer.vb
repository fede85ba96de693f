<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
    Inherits System.Windows.Forms.Form

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblI = New System.Windows.Forms.Label()
        Me.lblI2 = New System.Windows.Forms.Label()
        Me.pgb1 = New System.Windows.Forms.ProgressBar()
        Me.pgb2 = New System.Windows.Forms.ProgressBar()
        Me.SuspendLayout()
        '
        'lblI
        '
        Me.lblI.AutoEllipsis = True
        Me.lblI.Location = New System.Drawing.Point(12, 74)
        Me.lblI.Name = "lblI"
        Me.lblI.Size = New System.Drawing.Size(334, 13)
        Me.lblI.TabIndex = 1
        Me.lblI.Text = "---"
        Me.lblI.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblI2
        '
        Me.lblI2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblI2.Location = New System.Drawing.Point(12, 18)
        Me.lblI2.Name = "lblI2"
        Me.lblI2.Size = New System.Drawing.Size(334, 13)
        Me.lblI2.TabIndex = 3
        Me.lblI2.Text = "---"
        Me.lblI2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'pgb1
        '
        Me.pgb1.Location = New System.Drawing.Point(12, 34)
        Me.pgb1.Name = "pgb1"
        Me.pgb1.Size = New System.Drawing.Size(334, 21)
        Me.pgb1.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        Me.pgb1.TabIndex = 4
        '
        'pgb2
        '
        Me.pgb2.Location = New System.Drawing.Point(12, 90)
        Me.pgb2.Name = "pgb2"
        Me.pgb2.Size = New System.Drawing.Size(334, 21)
        Me.pgb2.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        Me.pgb2.TabIndex = 5
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(358, 132)
        Me.ControlBox = False
        Me.Controls.Add(Me.pgb2)
        Me.Controls.Add(Me.pgb1)
        Me.Controls.Add(Me.lblI2)
        Me.Controls.Add(Me.lblI)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Name = "frmMain"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Preparando datos..."
        Me.TopMost = True
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblI As System.Windows.Forms.Label
    Friend WithEvents lblI2 As System.Windows.Forms.Label
    Friend WithEvents pgb1 As System.Windows.Forms.ProgressBar
    Friend WithEvents pgb2 As System.Windows.Forms.ProgressBar
End Class
