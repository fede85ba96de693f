<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmBluetooth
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
        Me.label2 = New System.Windows.Forms.Label
        Me.label1 = New System.Windows.Forms.Label
        Me.BtDiscoverList = New System.Windows.Forms.ListView
        Me.columnHeader3 = New System.Windows.Forms.ColumnHeader
        Me.columnHeader4 = New System.Windows.Forms.ColumnHeader
        Me.EnableBT = New System.Windows.Forms.CheckBox
        Me.UnPair = New System.Windows.Forms.Button
        Me.BtPairList = New System.Windows.Forms.ListView
        Me.columnHeader1 = New System.Windows.Forms.ColumnHeader
        Me.columnHeader2 = New System.Windows.Forms.ColumnHeader
        Me.btnBTDiscover = New System.Windows.Forms.Button
        Me.btnPair = New System.Windows.Forms.Button
        Me.Button1 = New System.Windows.Forms.Button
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
        Me.txtCaption.Text = "LorvaLia.NET - Bluetooth"
        '
        'label2
        '
        Me.label2.Location = New System.Drawing.Point(3, 54)
        Me.label2.Name = "label2"
        Me.label2.Size = New System.Drawing.Size(202, 16)
        Me.label2.Text = "Dispositivo Enlazados"
        '
        'label1
        '
        Me.label1.Location = New System.Drawing.Point(2, 166)
        Me.label1.Name = "label1"
        Me.label1.Size = New System.Drawing.Size(202, 16)
        Me.label1.Text = "Dispositivos Encontrados"
        '
        'BtDiscoverList
        '
        Me.BtDiscoverList.Columns.Add(Me.columnHeader3)
        Me.BtDiscoverList.Columns.Add(Me.columnHeader4)
        Me.BtDiscoverList.Location = New System.Drawing.Point(2, 185)
        Me.BtDiscoverList.Name = "BtDiscoverList"
        Me.BtDiscoverList.Size = New System.Drawing.Size(235, 101)
        Me.BtDiscoverList.TabIndex = 23
        Me.BtDiscoverList.View = System.Windows.Forms.View.Details
        '
        'columnHeader3
        '
        Me.columnHeader3.Text = "Nombre"
        Me.columnHeader3.Width = 80
        '
        'columnHeader4
        '
        Me.columnHeader4.Text = "Dir."
        Me.columnHeader4.Width = 100
        '
        'EnableBT
        '
        Me.EnableBT.Location = New System.Drawing.Point(2, 29)
        Me.EnableBT.Name = "EnableBT"
        Me.EnableBT.Size = New System.Drawing.Size(186, 20)
        Me.EnableBT.TabIndex = 22
        Me.EnableBT.Text = "Habilitar Bluetooth"
        '
        'UnPair
        '
        Me.UnPair.Location = New System.Drawing.Point(121, 292)
        Me.UnPair.Name = "UnPair"
        Me.UnPair.Size = New System.Drawing.Size(53, 23)
        Me.UnPair.TabIndex = 21
        Me.UnPair.Text = "Liberar"
        '
        'BtPairList
        '
        Me.BtPairList.Columns.Add(Me.columnHeader1)
        Me.BtPairList.Columns.Add(Me.columnHeader2)
        Me.BtPairList.Location = New System.Drawing.Point(2, 73)
        Me.BtPairList.Name = "BtPairList"
        Me.BtPairList.Size = New System.Drawing.Size(235, 79)
        Me.BtPairList.TabIndex = 20
        Me.BtPairList.View = System.Windows.Forms.View.Details
        '
        'columnHeader1
        '
        Me.columnHeader1.Text = "Name"
        Me.columnHeader1.Width = 80
        '
        'columnHeader2
        '
        Me.columnHeader2.Text = "Address"
        Me.columnHeader2.Width = 100
        '
        'btnBTDiscover
        '
        Me.btnBTDiscover.ForeColor = System.Drawing.Color.Black
        Me.btnBTDiscover.Location = New System.Drawing.Point(3, 292)
        Me.btnBTDiscover.Name = "btnBTDiscover"
        Me.btnBTDiscover.Size = New System.Drawing.Size(53, 23)
        Me.btnBTDiscover.TabIndex = 17
        Me.btnBTDiscover.Text = "Buscar"
        '
        'btnPair
        '
        Me.btnPair.Location = New System.Drawing.Point(62, 292)
        Me.btnPair.Name = "btnPair"
        Me.btnPair.Size = New System.Drawing.Size(53, 23)
        Me.btnPair.TabIndex = 16
        Me.btnPair.Text = "Enlazar"
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(180, 292)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(53, 23)
        Me.Button1.TabIndex = 24
        Me.Button1.Text = "Salir"
        '
        'frmBluetooth
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(240, 320)
        Me.ControlBox = False
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.label2)
        Me.Controls.Add(Me.label1)
        Me.Controls.Add(Me.BtDiscoverList)
        Me.Controls.Add(Me.EnableBT)
        Me.Controls.Add(Me.UnPair)
        Me.Controls.Add(Me.BtPairList)
        Me.Controls.Add(Me.btnBTDiscover)
        Me.Controls.Add(Me.btnPair)
        Me.Controls.Add(Me.txtCaption)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.KeyPreview = True
        Me.Name = "frmBluetooth"
        Me.Text = "frmBluetooth"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents txtCaption As System.Windows.Forms.TextBox
    Private WithEvents label2 As System.Windows.Forms.Label
    Private WithEvents label1 As System.Windows.Forms.Label
    Private WithEvents BtDiscoverList As System.Windows.Forms.ListView
    Private WithEvents columnHeader3 As System.Windows.Forms.ColumnHeader
    Private WithEvents columnHeader4 As System.Windows.Forms.ColumnHeader
    Private WithEvents EnableBT As System.Windows.Forms.CheckBox
    Private WithEvents UnPair As System.Windows.Forms.Button
    Private WithEvents BtPairList As System.Windows.Forms.ListView
    Private WithEvents columnHeader1 As System.Windows.Forms.ColumnHeader
    Private WithEvents columnHeader2 As System.Windows.Forms.ColumnHeader
    Private WithEvents btnBTDiscover As System.Windows.Forms.Button
    Private WithEvents btnPair As System.Windows.Forms.Button
    Private WithEvents Button1 As System.Windows.Forms.Button
    Dim mainMenu1 As System.Windows.Forms.MainMenu
End Class
