Partial Class frmEntradas_1
    Inherits System.Windows.Forms.Form

    'Obligatorio para el Diseñador de Windows Forms
    Public Sub New()
        MyBase.New()

        'El Diseñador de Windows Forms requiere esta llamada.
        InitializeComponent()

        'Agregue cualquier inicialización después de la llamada a InitializeComponent()

    End Sub

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtAlbaran As System.Windows.Forms.TextBox
    Friend WithEvents lstProv As System.Windows.Forms.ListBox
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.txtAlbaran = New System.Windows.Forms.TextBox
        Me.txtProv = New System.Windows.Forms.TextBox
        Me.lblProv = New System.Windows.Forms.Label
        Me.cmdSi = New System.Windows.Forms.Button
        Me.cmdNo = New System.Windows.Forms.Button
        Me.txtCaption = New System.Windows.Forms.TextBox
        Me.cmdSalir = New System.Windows.Forms.Button
        Me.txtConforme = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.lstProv = New System.Windows.Forms.ListBox
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.Label1.Location = New System.Drawing.Point(6, 33)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(74, 17)
        Me.Label1.Text = "ALBARÁN:"
        '
        'Label3
        '
        Me.Label3.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.Label3.Location = New System.Drawing.Point(6, 61)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(94, 17)
        Me.Label3.Text = "PROVEEDOR:"
        '
        'txtAlbaran
        '
        Me.txtAlbaran.AcceptsTab = True
        Me.txtAlbaran.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.txtAlbaran.Location = New System.Drawing.Point(104, 31)
        Me.txtAlbaran.MaxLength = 20
        Me.txtAlbaran.Multiline = True
        Me.txtAlbaran.Name = "txtAlbaran"
        Me.txtAlbaran.Size = New System.Drawing.Size(121, 20)
        Me.txtAlbaran.TabIndex = 7
        Me.txtAlbaran.WordWrap = False
        '
        'txtProv
        '
        Me.txtProv.AcceptsTab = True
        Me.txtProv.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.txtProv.Location = New System.Drawing.Point(104, 59)
        Me.txtProv.MaxLength = 8
        Me.txtProv.Multiline = True
        Me.txtProv.Name = "txtProv"
        Me.txtProv.Size = New System.Drawing.Size(68, 20)
        Me.txtProv.TabIndex = 8
        '
        'lblProv
        '
        Me.lblProv.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.lblProv.ForeColor = System.Drawing.Color.Navy
        Me.lblProv.Location = New System.Drawing.Point(6, 87)
        Me.lblProv.Name = "lblProv"
        Me.lblProv.Size = New System.Drawing.Size(228, 38)
        '
        'cmdSi
        '
        Me.cmdSi.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.cmdSi.Location = New System.Drawing.Point(4, 248)
        Me.cmdSi.Name = "cmdSi"
        Me.cmdSi.Size = New System.Drawing.Size(117, 34)
        Me.cmdSi.TabIndex = 5
        Me.cmdSi.Text = "F1- SI"
        '
        'cmdNo
        '
        Me.cmdNo.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.cmdNo.Location = New System.Drawing.Point(121, 248)
        Me.cmdNo.Name = "cmdNo"
        Me.cmdNo.Size = New System.Drawing.Size(117, 34)
        Me.cmdNo.TabIndex = 4
        Me.cmdNo.Text = "F4 - NO"
        '
        'txtCaption
        '
        Me.txtCaption.BackColor = System.Drawing.SystemColors.Desktop
        Me.txtCaption.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.txtCaption.ForeColor = System.Drawing.Color.White
        Me.txtCaption.Location = New System.Drawing.Point(0, 0)
        Me.txtCaption.Name = "txtCaption"
        Me.txtCaption.Size = New System.Drawing.Size(240, 22)
        Me.txtCaption.TabIndex = 3
        Me.txtCaption.Text = "LorvaLia.NET - Entradas"
        '
        'cmdSalir
        '
        Me.cmdSalir.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.cmdSalir.Location = New System.Drawing.Point(4, 282)
        Me.cmdSalir.Name = "cmdSalir"
        Me.cmdSalir.Size = New System.Drawing.Size(234, 34)
        Me.cmdSalir.TabIndex = 2
        Me.cmdSalir.Text = "SALIR"
        '
        'txtConforme
        '
        Me.txtConforme.AcceptsTab = True
        Me.txtConforme.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.txtConforme.Location = New System.Drawing.Point(104, 221)
        Me.txtConforme.MaxLength = 1
        Me.txtConforme.Multiline = True
        Me.txtConforme.Name = "txtConforme"
        Me.txtConforme.Size = New System.Drawing.Size(38, 20)
        Me.txtConforme.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.Label2.Location = New System.Drawing.Point(6, 223)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(88, 16)
        Me.Label2.Text = "CONFORME:"
        '
        'lstProv
        '
        Me.lstProv.Location = New System.Drawing.Point(5, 132)
        Me.lstProv.Name = "lstProv"
        Me.lstProv.Size = New System.Drawing.Size(228, 82)
        Me.lstProv.TabIndex = 11
        '
        'frmEntradas_1
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(240, 320)
        Me.ControlBox = False
        Me.Controls.Add(Me.lstProv)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.txtConforme)
        Me.Controls.Add(Me.cmdSalir)
        Me.Controls.Add(Me.txtCaption)
        Me.Controls.Add(Me.cmdNo)
        Me.Controls.Add(Me.cmdSi)
        Me.Controls.Add(Me.lblProv)
        Me.Controls.Add(Me.txtAlbaran)
        Me.Controls.Add(Me.txtProv)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmEntradas_1"
        Me.Text = "LorvaLia.NET - ENTRADAS"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents txtProv As System.Windows.Forms.TextBox
    Friend WithEvents lblProv As System.Windows.Forms.Label
    Friend WithEvents cmdSi As System.Windows.Forms.Button
    Friend WithEvents cmdNo As System.Windows.Forms.Button
    Friend WithEvents txtConforme As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cmdSalir As System.Windows.Forms.Button
    Friend WithEvents txtCaption As System.Windows.Forms.TextBox

End Class
