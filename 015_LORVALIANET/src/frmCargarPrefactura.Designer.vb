<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCargarPrefactura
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
        Me.cmdSalir = New System.Windows.Forms.Button
        Me.pnlLectura = New System.Windows.Forms.Panel
        Me.lblRefLeida = New System.Windows.Forms.Label
        Me.lblRef = New System.Windows.Forms.Label
        Me.lblCantidadLeida = New System.Windows.Forms.Label
        Me.lblCantidad = New System.Windows.Forms.Label
        Me.lblUbicacionLeida = New System.Windows.Forms.Label
        Me.lblUbi1 = New System.Windows.Forms.Label
        Me.lblUbi2 = New System.Windows.Forms.Label
        Me.lblUnidades = New System.Windows.Forms.Label
        Me.txtUnidades = New System.Windows.Forms.TextBox
        Me.lblCodBarra = New System.Windows.Forms.Label
        Me.txtCodBarraArticulo = New System.Windows.Forms.TextBox
        Me.lblError = New System.Windows.Forms.Label
        Me.cmpUbicacion = New Ubicacion
        Me.lblDescArticulo = New System.Windows.Forms.Label
        Me.cmdSiguiente = New System.Windows.Forms.Button
        Me.cmdAnterior = New System.Windows.Forms.Button
        Me.lblNo = New System.Windows.Forms.Label
        Me.lblOk = New System.Windows.Forms.Label
        Me.pnlLectura.SuspendLayout()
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
        Me.txtCaption.TabIndex = 0
        Me.txtCaption.Text = "Prefactura - "
        '
        'cmdSalir
        '
        Me.cmdSalir.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.cmdSalir.Location = New System.Drawing.Point(4, 280)
        Me.cmdSalir.Name = "cmdSalir"
        Me.cmdSalir.Size = New System.Drawing.Size(234, 34)
        Me.cmdSalir.TabIndex = 40
        Me.cmdSalir.Text = "SALIR"
        '
        'pnlLectura
        '
        Me.pnlLectura.BackColor = System.Drawing.Color.WhiteSmoke
        Me.pnlLectura.Controls.Add(Me.lblRefLeida)
        Me.pnlLectura.Controls.Add(Me.lblRef)
        Me.pnlLectura.Controls.Add(Me.lblCantidadLeida)
        Me.pnlLectura.Controls.Add(Me.lblCantidad)
        Me.pnlLectura.Controls.Add(Me.lblUbicacionLeida)
        Me.pnlLectura.Controls.Add(Me.lblUbi1)
        Me.pnlLectura.Location = New System.Drawing.Point(8, 59)
        Me.pnlLectura.Name = "pnlLectura"
        Me.pnlLectura.Size = New System.Drawing.Size(224, 64)
        '
        'lblRefLeida
        '
        Me.lblRefLeida.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.lblRefLeida.ForeColor = System.Drawing.Color.Navy
        Me.lblRefLeida.Location = New System.Drawing.Point(98, 42)
        Me.lblRefLeida.Name = "lblRefLeida"
        Me.lblRefLeida.Size = New System.Drawing.Size(126, 20)
        '
        'lblRef
        '
        Me.lblRef.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.lblRef.Location = New System.Drawing.Point(0, 41)
        Me.lblRef.Name = "lblRef"
        Me.lblRef.Size = New System.Drawing.Size(97, 20)
        Me.lblRef.Text = "REFERENCIA:"
        '
        'lblCantidadLeida
        '
        Me.lblCantidadLeida.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.lblCantidadLeida.ForeColor = System.Drawing.Color.Navy
        Me.lblCantidadLeida.Location = New System.Drawing.Point(98, 22)
        Me.lblCantidadLeida.Name = "lblCantidadLeida"
        Me.lblCantidadLeida.Size = New System.Drawing.Size(85, 20)
        '
        'lblCantidad
        '
        Me.lblCantidad.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.lblCantidad.Location = New System.Drawing.Point(0, 22)
        Me.lblCantidad.Name = "lblCantidad"
        Me.lblCantidad.Size = New System.Drawing.Size(92, 20)
        Me.lblCantidad.Text = "PEDIDO:"
        '
        'lblUbicacionLeida
        '
        Me.lblUbicacionLeida.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.lblUbicacionLeida.ForeColor = System.Drawing.Color.Navy
        Me.lblUbicacionLeida.Location = New System.Drawing.Point(98, 2)
        Me.lblUbicacionLeida.Name = "lblUbicacionLeida"
        Me.lblUbicacionLeida.Size = New System.Drawing.Size(126, 20)
        '
        'lblUbi1
        '
        Me.lblUbi1.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.lblUbi1.Location = New System.Drawing.Point(0, 2)
        Me.lblUbi1.Name = "lblUbi1"
        Me.lblUbi1.Size = New System.Drawing.Size(92, 20)
        Me.lblUbi1.Text = "UBICACIÓN:"
        '
        'lblUbi2
        '
        Me.lblUbi2.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.lblUbi2.Location = New System.Drawing.Point(8, 130)
        Me.lblUbi2.Name = "lblUbi2"
        Me.lblUbi2.Size = New System.Drawing.Size(92, 20)
        Me.lblUbi2.Text = "UBICACIÓN:"
        '
        'lblUnidades
        '
        Me.lblUnidades.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.lblUnidades.Location = New System.Drawing.Point(8, 178)
        Me.lblUnidades.Name = "lblUnidades"
        Me.lblUnidades.Size = New System.Drawing.Size(92, 17)
        Me.lblUnidades.Text = "UNIDADES:"
        '
        'txtUnidades
        '
        Me.txtUnidades.AcceptsTab = True
        Me.txtUnidades.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular)
        Me.txtUnidades.Location = New System.Drawing.Point(95, 176)
        Me.txtUnidades.MaxLength = 8
        Me.txtUnidades.Multiline = True
        Me.txtUnidades.Name = "txtUnidades"
        Me.txtUnidades.Size = New System.Drawing.Size(65, 20)
        Me.txtUnidades.TabIndex = 4
        '
        'lblCodBarra
        '
        Me.lblCodBarra.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.lblCodBarra.Location = New System.Drawing.Point(8, 154)
        Me.lblCodBarra.Name = "lblCodBarra"
        Me.lblCodBarra.Size = New System.Drawing.Size(92, 20)
        Me.lblCodBarra.Text = "CÓD BARRA:"
        '
        'txtCodBarraArticulo
        '
        Me.txtCodBarraArticulo.AcceptsTab = True
        Me.txtCodBarraArticulo.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular)
        Me.txtCodBarraArticulo.Location = New System.Drawing.Point(95, 153)
        Me.txtCodBarraArticulo.MaxLength = 20
        Me.txtCodBarraArticulo.Multiline = True
        Me.txtCodBarraArticulo.Name = "txtCodBarraArticulo"
        Me.txtCodBarraArticulo.Size = New System.Drawing.Size(135, 20)
        Me.txtCodBarraArticulo.TabIndex = 3
        '
        'lblError
        '
        Me.lblError.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.lblError.ForeColor = System.Drawing.Color.Red
        Me.lblError.Location = New System.Drawing.Point(8, 199)
        Me.lblError.Name = "lblError"
        Me.lblError.Size = New System.Drawing.Size(224, 17)
        Me.lblError.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'cmpUbicacion
        '
        Me.cmpUbicacion.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular)
        Me.cmpUbicacion.Location = New System.Drawing.Point(95, 125)
        Me.cmpUbicacion.Name = "cmpUbicacion"
        Me.cmpUbicacion.Size = New System.Drawing.Size(137, 26)
        Me.cmpUbicacion.TabIndex = 2
        '
        'lblDescArticulo
        '
        Me.lblDescArticulo.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular)
        Me.lblDescArticulo.Location = New System.Drawing.Point(8, 25)
        Me.lblDescArticulo.Name = "lblDescArticulo"
        Me.lblDescArticulo.Size = New System.Drawing.Size(224, 31)
        Me.lblDescArticulo.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'cmdSiguiente
        '
        Me.cmdSiguiente.Enabled = False
        Me.cmdSiguiente.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.cmdSiguiente.Location = New System.Drawing.Point(121, 246)
        Me.cmdSiguiente.Name = "cmdSiguiente"
        Me.cmdSiguiente.Size = New System.Drawing.Size(117, 34)
        Me.cmdSiguiente.TabIndex = 66
        Me.cmdSiguiente.Text = "F2 - SIGUIENTE"
        '
        'cmdAnterior
        '
        Me.cmdAnterior.Enabled = False
        Me.cmdAnterior.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.cmdAnterior.Location = New System.Drawing.Point(4, 246)
        Me.cmdAnterior.Name = "cmdAnterior"
        Me.cmdAnterior.Size = New System.Drawing.Size(117, 34)
        Me.cmdAnterior.TabIndex = 65
        Me.cmdAnterior.Text = "F1 - ANTERIOR"
        '
        'lblNo
        '
        Me.lblNo.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.lblNo.ForeColor = System.Drawing.Color.Red
        Me.lblNo.Location = New System.Drawing.Point(166, 226)
        Me.lblNo.Name = "lblNo"
        Me.lblNo.Size = New System.Drawing.Size(70, 17)
        Me.lblNo.Text = "NO: 2"
        Me.lblNo.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblOk
        '
        Me.lblOk.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.lblOk.ForeColor = System.Drawing.Color.Green
        Me.lblOk.Location = New System.Drawing.Point(72, 226)
        Me.lblOk.Name = "lblOk"
        Me.lblOk.Size = New System.Drawing.Size(70, 17)
        Me.lblOk.Text = "OK: 12"
        '
        'frmCargarPrefactura
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(240, 320)
        Me.ControlBox = False
        Me.Controls.Add(Me.cmdSiguiente)
        Me.Controls.Add(Me.cmdAnterior)
        Me.Controls.Add(Me.lblNo)
        Me.Controls.Add(Me.lblOk)
        Me.Controls.Add(Me.lblDescArticulo)
        Me.Controls.Add(Me.cmpUbicacion)
        Me.Controls.Add(Me.lblError)
        Me.Controls.Add(Me.txtCodBarraArticulo)
        Me.Controls.Add(Me.lblCodBarra)
        Me.Controls.Add(Me.txtUnidades)
        Me.Controls.Add(Me.lblUnidades)
        Me.Controls.Add(Me.lblUbi2)
        Me.Controls.Add(Me.pnlLectura)
        Me.Controls.Add(Me.cmdSalir)
        Me.Controls.Add(Me.txtCaption)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.KeyPreview = True
        Me.Name = "frmCargarPrefactura"
        Me.Text = "frmCargarPrefactura"
        Me.pnlLectura.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents txtCaption As System.Windows.Forms.TextBox
    Friend WithEvents cmdSalir As System.Windows.Forms.Button
    Friend WithEvents pnlLectura As System.Windows.Forms.Panel
    Friend WithEvents lblCantidadLeida As System.Windows.Forms.Label
    Friend WithEvents lblCantidad As System.Windows.Forms.Label
    Friend WithEvents lblUbicacionLeida As System.Windows.Forms.Label
    Friend WithEvents lblUbi1 As System.Windows.Forms.Label
    Friend WithEvents lblUbi2 As System.Windows.Forms.Label
    Friend WithEvents lblUnidades As System.Windows.Forms.Label
    Friend WithEvents txtUnidades As System.Windows.Forms.TextBox
    Friend WithEvents lblCodBarra As System.Windows.Forms.Label
    Friend WithEvents txtCodBarraArticulo As System.Windows.Forms.TextBox
    Friend WithEvents lblError As System.Windows.Forms.Label
    Friend WithEvents cmpUbicacion As Ubicacion
    Friend WithEvents lblDescArticulo As System.Windows.Forms.Label
    Friend WithEvents cmdSiguiente As System.Windows.Forms.Button
    Friend WithEvents cmdAnterior As System.Windows.Forms.Button
    Friend WithEvents lblNo As System.Windows.Forms.Label
    Friend WithEvents lblOk As System.Windows.Forms.Label
    Friend WithEvents lblRefLeida As System.Windows.Forms.Label
    Friend WithEvents lblRef As System.Windows.Forms.Label

End Class
