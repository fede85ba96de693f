<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmImprimirUbic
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
    Private mainMenu1 As System.Windows.Forms.MainMenu

    'NOTA: el Diseñador de Windows Forms requiere el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.mainMenu1 = New System.Windows.Forms.MainMenu
        Me.txtCaption = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.lblErrorUbic = New System.Windows.Forms.Label
        Me.cmdSalir = New System.Windows.Forms.Button
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.txtArtCodigo = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.lstUbicaciones = New System.Windows.Forms.ListBox
        Me.btnImprimir = New System.Windows.Forms.Button
        Me.txtUbicacion = New LorvaLia.NET.Ubicacion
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
        Me.txtCaption.TabIndex = 7
        Me.txtCaption.Text = "LorvaLia.NET - Imprimir Ubicación"
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.Label1.Location = New System.Drawing.Point(3, 32)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(212, 17)
        Me.Label1.Text = "UBICACIÓN:"
        '
        'lblErrorUbic
        '
        Me.lblErrorUbic.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Bold)
        Me.lblErrorUbic.ForeColor = System.Drawing.Color.Red
        Me.lblErrorUbic.Location = New System.Drawing.Point(4, 62)
        Me.lblErrorUbic.Name = "lblErrorUbic"
        Me.lblErrorUbic.Size = New System.Drawing.Size(127, 26)
        Me.lblErrorUbic.Text = "Ubicación No Válida"
        Me.lblErrorUbic.Visible = False
        '
        'cmdSalir
        '
        Me.cmdSalir.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.cmdSalir.Location = New System.Drawing.Point(3, 280)
        Me.cmdSalir.Name = "cmdSalir"
        Me.cmdSalir.Size = New System.Drawing.Size(232, 34)
        Me.cmdSalir.TabIndex = 4
        Me.cmdSalir.Tag = "0"
        Me.cmdSalir.Text = "SALIR"
        '
        'Panel1
        '
        Me.Panel1.Location = New System.Drawing.Point(-38, 94)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(287, 2)
        '
        'txtArtCodigo
        '
        Me.txtArtCodigo.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.txtArtCodigo.Location = New System.Drawing.Point(7, 120)
        Me.txtArtCodigo.Name = "txtArtCodigo"
        Me.txtArtCodigo.Size = New System.Drawing.Size(224, 22)
        Me.txtArtCodigo.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.Label2.Location = New System.Drawing.Point(8, 102)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(212, 17)
        Me.Label2.Text = "CÓDIGO DE ARTÍCULO / EAN:"
        '
        'lstUbicaciones
        '
        Me.lstUbicaciones.Font = New System.Drawing.Font("Tahoma", 14.0!, System.Drawing.FontStyle.Regular)
        Me.lstUbicaciones.Location = New System.Drawing.Point(6, 146)
        Me.lstUbicaciones.Name = "lstUbicaciones"
        Me.lstUbicaciones.Size = New System.Drawing.Size(225, 94)
        Me.lstUbicaciones.TabIndex = 2
        '
        'btnImprimir
        '
        Me.btnImprimir.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.btnImprimir.Location = New System.Drawing.Point(3, 245)
        Me.btnImprimir.Name = "btnImprimir"
        Me.btnImprimir.Size = New System.Drawing.Size(232, 34)
        Me.btnImprimir.TabIndex = 3
        Me.btnImprimir.Tag = "0"
        Me.btnImprimir.Text = "IMPRIMIR"
        '
        'txtUbicacion
        '
        Me.txtUbicacion.Location = New System.Drawing.Point(90, 28)
        Me.txtUbicacion.Name = "txtUbicacion"
        Me.txtUbicacion.Size = New System.Drawing.Size(107, 27)
        Me.txtUbicacion.TabIndex = 0
        '
        'frmImprimirUbic
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(240, 320)
        Me.ControlBox = False
        Me.Controls.Add(Me.lstUbicaciones)
        Me.Controls.Add(Me.txtArtCodigo)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.btnImprimir)
        Me.Controls.Add(Me.cmdSalir)
        Me.Controls.Add(Me.lblErrorUbic)
        Me.Controls.Add(Me.txtUbicacion)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.txtCaption)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmImprimirUbic"
        Me.Text = "frmImprimirUbic"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents txtCaption As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtUbicacion As LorvaLia.NET.Ubicacion
    Friend WithEvents lblErrorUbic As System.Windows.Forms.Label
    Friend WithEvents cmdSalir As System.Windows.Forms.Button
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents txtArtCodigo As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lstUbicaciones As System.Windows.Forms.ListBox
    Friend WithEvents btnImprimir As System.Windows.Forms.Button
End Class
