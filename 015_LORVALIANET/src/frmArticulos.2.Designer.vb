Partial Class frmArticulos
    Inherits System.Windows.Forms.Form

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If Not hDcd Is Nothing Then
            hDcd.FlushData()
            hDcd.CancelRequest(reqID)
            hDcd.Dispose()
        End If

        MyBase.Dispose(disposing)
    End Sub

    'NOTA: el Diseñador de Windows Forms requiere el siguiente procedimiento
    'Puede modificarse utilizando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.lblMedida = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.lblArtNombre = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.cmdSalir = New System.Windows.Forms.Button
        Me.txtCaption = New System.Windows.Forms.TextBox
        Me.txtArtCodigo = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.lblPvp = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.lblStock = New System.Windows.Forms.Label
        Me.lblCodigo = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.lblMsgEtiqueta = New System.Windows.Forms.Label
        Me.tmrBlink = New System.Windows.Forms.Timer
        '
        'lblMedida
        '
        Me.lblMedida.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.lblMedida.ForeColor = System.Drawing.Color.Navy
        Me.lblMedida.Location = New System.Drawing.Point(92, 144)
        Me.lblMedida.Size = New System.Drawing.Size(133, 17)
        '
        'Label4
        '
        Me.Label4.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.Label4.Location = New System.Drawing.Point(6, 144)
        Me.Label4.Size = New System.Drawing.Size(66, 17)
        Me.Label4.Text = "MEDIDA:"
        '
        'lblArtNombre
        '
        Me.lblArtNombre.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.lblArtNombre.ForeColor = System.Drawing.Color.Navy
        Me.lblArtNombre.Location = New System.Drawing.Point(8, 86)
        Me.lblArtNombre.Size = New System.Drawing.Size(224, 44)
        '
        'Label3
        '
        Me.Label3.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.Label3.Location = New System.Drawing.Point(6, 175)
        Me.Label3.Size = New System.Drawing.Size(48, 17)
        Me.Label3.Text = "PVP:"
        '
        'cmdSalir
        '
        Me.cmdSalir.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.cmdSalir.Location = New System.Drawing.Point(4, 282)
        Me.cmdSalir.Size = New System.Drawing.Size(232, 34)
        Me.cmdSalir.Text = "SALIR"
        '
        'txtCaption
        '
        Me.txtCaption.BackColor = System.Drawing.SystemColors.Desktop
        Me.txtCaption.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.txtCaption.ForeColor = System.Drawing.Color.White
        Me.txtCaption.Size = New System.Drawing.Size(240, 23)
        Me.txtCaption.Text = "LorvaLia.NET - Artículos"
        '
        'txtArtCodigo
        '
        Me.txtArtCodigo.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.txtArtCodigo.Location = New System.Drawing.Point(6, 52)
        Me.txtArtCodigo.Size = New System.Drawing.Size(224, 23)
        Me.txtArtCodigo.Text = ""
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.Label1.Location = New System.Drawing.Point(6, 34)
        Me.Label1.Size = New System.Drawing.Size(212, 17)
        Me.Label1.Text = "CÓDIGO DE ARTÍCULO / EAN:"
        '
        'lblPvp
        '
        Me.lblPvp.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.lblPvp.ForeColor = System.Drawing.Color.Navy
        Me.lblPvp.Location = New System.Drawing.Point(92, 175)
        Me.lblPvp.Size = New System.Drawing.Size(133, 17)
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.Label2.Location = New System.Drawing.Point(6, 206)
        Me.Label2.Size = New System.Drawing.Size(61, 17)
        Me.Label2.Text = "STOCK:"
        '
        'lblStock
        '
        Me.lblStock.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.lblStock.ForeColor = System.Drawing.Color.Navy
        Me.lblStock.Location = New System.Drawing.Point(92, 206)
        Me.lblStock.Size = New System.Drawing.Size(133, 17)
        '
        'lblCodigo
        '
        Me.lblCodigo.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.lblCodigo.ForeColor = System.Drawing.Color.Navy
        Me.lblCodigo.Location = New System.Drawing.Point(92, 237)
        Me.lblCodigo.Size = New System.Drawing.Size(133, 17)
        '
        'Label6
        '
        Me.Label6.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.Label6.Location = New System.Drawing.Point(6, 237)
        Me.Label6.Size = New System.Drawing.Size(61, 17)
        Me.Label6.Text = "CÓDIGO:"
        '
        'lblMsgEtiqueta
        '
        Me.lblMsgEtiqueta.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold)
        Me.lblMsgEtiqueta.ForeColor = System.Drawing.Color.Red
        Me.lblMsgEtiqueta.Location = New System.Drawing.Point(6, 266)
        Me.lblMsgEtiqueta.Size = New System.Drawing.Size(228, 15)
        Me.lblMsgEtiqueta.Text = "- Etiqueta Generada -"
        Me.lblMsgEtiqueta.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.lblMsgEtiqueta.Visible = False
        '
        'tmrBlink
        '
        Me.tmrBlink.Interval = 1000
        '
        'frmArticulos
        '
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(240, 320)
        Me.ControlBox = False
        Me.Controls.Add(Me.lblMsgEtiqueta)
        Me.Controls.Add(Me.lblCodigo)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.lblStock)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.lblPvp)
        Me.Controls.Add(Me.lblMedida)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.lblArtNombre)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.cmdSalir)
        Me.Controls.Add(Me.txtCaption)
        Me.Controls.Add(Me.txtArtCodigo)
        Me.Controls.Add(Me.Label1)
        Me.Text = "frmArticulos"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized

    End Sub

End Class
