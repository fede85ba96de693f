<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmConsultaUbicacion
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

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.mainMenu1 = New System.Windows.Forms.MainMenu()
        Me.txtCaption = New System.Windows.Forms.TextBox
        Me.cmdSalir = New System.Windows.Forms.Button
        Me.txtArtCodigo = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.Laser = New velrara.datacapture.Laser
        Me.lblArtNombre = New System.Windows.Forms.Label
        Me.grdUbicaciones = New System.Windows.Forms.DataGrid
        Dim DataGridTableStyle1 As System.Windows.Forms.DataGridTableStyle = New System.Windows.Forms.DataGridTableStyle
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
        Me.txtCaption.Text = "LorvaLia.NET - Consulta Ubicación"
        '
        'cmdSalir
        '
        Me.cmdSalir.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.cmdSalir.Location = New System.Drawing.Point(4, 280)
        Me.cmdSalir.Name = "cmdSalir"
        Me.cmdSalir.Size = New System.Drawing.Size(232, 34)
        Me.cmdSalir.TabIndex = 25
        Me.cmdSalir.Text = "SALIR"
        '
        'txtArtCodigo
        '
        Me.txtArtCodigo.AcceptsTab = True
        Me.txtArtCodigo.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.txtArtCodigo.Location = New System.Drawing.Point(3, 51)
        Me.txtArtCodigo.MaxLength = 20
        Me.txtArtCodigo.Multiline = True
        Me.txtArtCodigo.Name = "txtArtCodigo"
        Me.txtArtCodigo.Size = New System.Drawing.Size(232, 20)
        Me.txtArtCodigo.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.Label1.Location = New System.Drawing.Point(3, 31)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(212, 17)
        Me.Label1.Text = "CÓDIGO DE ARTÍCULO / EAN:"
        '
        'lblArtNombre
        '
        Me.lblArtNombre.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.lblArtNombre.ForeColor = System.Drawing.Color.Navy
        Me.lblArtNombre.Location = New System.Drawing.Point(3, 80)
        Me.lblArtNombre.Name = "lblArtNombre"
        Me.lblArtNombre.Size = New System.Drawing.Size(232, 29)
        '
        'grdUbicaciones
        '
        Me.grdUbicaciones.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.grdUbicaciones.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        Me.grdUbicaciones.Location = New System.Drawing.Point(3, 117)
        Me.grdUbicaciones.Name = "grdUbicaciones"
        Me.grdUbicaciones.Size = New System.Drawing.Size(232, 157)
        Me.grdUbicaciones.TabIndex = 26
        Me.grdUbicaciones.TableStyles.Add(DataGridTableStyle1)
        '
        'frmConsultaUbicacion
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(240, 320)
        Me.ControlBox = False
        Me.Controls.Add(Me.grdUbicaciones)
        Me.Controls.Add(Me.lblArtNombre)
        Me.Controls.Add(Me.txtArtCodigo)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.cmdSalir)
        Me.Controls.Add(Me.txtCaption)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmConsultaUbicacion"
        Me.Text = "frmConsultaUbicacion"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents txtCaption As System.Windows.Forms.TextBox
    Friend WithEvents cmdSalir As System.Windows.Forms.Button
    Friend WithEvents txtArtCodigo As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lblArtNombre As System.Windows.Forms.Label
    Friend WithEvents grdUbicaciones As System.Windows.Forms.DataGrid
End Class
