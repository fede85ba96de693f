' Looks up an article by a code that is either typed into the text box or read by the barcode
' scanner, then shows its name, price, stock and measure and plays an OK or error sound. Enter and
' scanner messages both lead to CompArticulo, which fills the shared clsArt and clsMed objects and
' the labels. Load opens the terminal database, posts the scanner trigger request and reads the
' terminal serial number. F2 then queues a label row for the shown code. Salir releases that state
' and closes the database before closing the form.
Option Explicit On

Imports Terminal.API

Public Class frmArticulos

#Region "Declaraciones para el control del lector"
    '# Scanner API Declarations
    Private WithEvents wndMsg As WndMessageWindow
    Private hDcd As DcdHandle
    Private reqID As Integer
#End Region

    Public Sub New()
        MyBase.New()

        'Llamada necesaria para el Diseñador de Windows Forms.
        InitializeComponent()

        'Agregar cualquier inicialización después de la llamada a InitializeComponent()
        wndMsg = New WndMessageWindow(Me)
    End Sub

    ''' <summary>
    ''' Shared by every lookup; each call to Cargar overwrites what the previous lookup loaded.
    ''' </summary>
    Dim clsArt As New clsArticulo
    Dim clsMed As New clsUMedida

    ''' <summary>
    ''' Filled once in Load and written as the Terminal column of each F2 insert.
    ''' </summary>
    Dim strNSerial As String

#Region " Métodos privados "

    ''' <summary>
    ''' A blank or all-space code returns at once and leaves the labels as they were. When forzarEAN
    ''' is True, the lookup uses CargarEANProv instead of Cargar.
    ''' </summary>
    Private Sub CompArticulo(ByVal forzarEAN As Boolean)

        If txtArtCodigo.Text.Trim = String.Empty Then Exit Sub

        Dim blnFound As Boolean

        Try
            Dim strCod As String = txtArtCodigo.Text.Trim

            If forzarEAN Then
                blnFound = clsArt.CargarEANProv(strCod)
                ' After a match, the box shows the article's own code instead of the scanned one,
                ' so a later F2 insert stores that code.
                If blnFound Then txtArtCodigo.Text = clsArt.Codigo
            Else
                blnFound = clsArt.Cargar(strCod)
            End If

            If blnFound Then

                lblCodigo.Text = clsArt.Codigo.ToString
                lblArtNombre.Text = clsArt.Nombre
                ' For example, 1234.5 is shown as "1,234.50".
                lblPvp.Text = Format(clsArt.Pvp, "###,##0.00")
                lblStock.Text = Format(clsArt.Stock, "###,##0.00")
                ' Shown with three decimals, for example "1.500". The unit name is appended only
                ' when UMedida is above zero and that unit loads.
                lblMedida.Text = Format(clsArt.Medida, "###0.000")

                If clsArt.UMedida > 0 Then
                    If clsMed.Cargar(clsArt.UMedida) Then
                        lblMedida.Text = lblMedida.Text & Space(1) & clsMed.Nombre
                    End If
                End If

                ' A withdrawn or blocked article still shows its data, but in red with a warning
                ' line and the error sound.
                If clsArt.Baja Or clsArt.Bloqueo Then

                    lblCodigo.Text = clsArt.Codigo.ToString
                    lblArtNombre.Text = clsArt.Nombre & Chr(10) & "(NO AUTORIZADO)"
                    lblArtNombre.ForeColor = Color.Red

                    SonidoLecturaError()

                Else

                    lblCodigo.Text = clsArt.Codigo.ToString
                    lblArtNombre.Text = clsArt.Nombre
                    lblArtNombre.ForeColor = Color.Navy

                    SonidoLecturaOK()

                End If

            Else

                lblArtNombre.Text = "EL ARTÍCULO NO EXISTE"
                lblArtNombre.ForeColor = Color.Red

                SonidoLecturaError()

            End If

        Catch Ex As Exception
            MsgBox(Ex.Message, MsgBoxStyle.Critical, "LorvaLia.NET")
        End Try

        ' Selecting the text lets the next scan or keystroke replace the old code.
        txtArtCodigo.SelectAll()

    End Sub

#End Region

    Private Sub txtArtCodigo_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtArtCodigo.KeyPress
        ' A typed code is always looked up with forzarEAN False.
        If e.KeyChar = vbCr Then
            CompArticulo(False)
        End If
    End Sub

    Private Sub frmArticulos_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Abrir base de datos de Terminal...

        OpenDatabase()
        Me.txtArtCodigo.Focus()

        ' If the scanner cannot be opened, the error is only shown, so the form still works from
        ' the keyboard and the serial is still read.
        Try

            'Get the scanner object
            hDcd = New DcdHandle(DcdDeviceCap.DeviceCapMsgQ)

            'Request the scanner trigger
            reqID = hDcd.PostRequestMsg(DcdRequestType.DeviceTrigger, wndMsg, DcdRequestData.NewScanData)

        Catch ex As DcdException
            MsgBox(ex.Message, MsgBoxStyle.Critical, "Scanner Error")
        End Try

        Dim clsNS As clsNSerie = New clsNSerie()
        strNSerial = clsNS.DevNSerie()
        clsNS = Nothing

    End Sub

    Private Sub cmdSalir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSalir.Click
        Salir()
    End Sub

    Private Sub txtArtCodigo_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtArtCodigo.KeyDown
        If e.KeyCode = Keys.Escape Then
            'Salir del Formulario.
            Salir()
        End If
    End Sub

    Private Sub txtArtCodigo_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtArtCodigo.TextChanged
        ' Any edit hides the F2 confirmation and stops its blinking.
        lblMsgEtiqueta.Visible = False
        tmrBlink.Enabled = False
    End Sub

    Private Sub txtArtCodigo_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtArtCodigo.GotFocus
        txtArtCodigo.BackColor = Color.Yellow
    End Sub

    Private Sub txtArtCodigo_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtArtCodigo.LostFocus
        txtArtCodigo.BackColor = Color.White
    End Sub

    Private Sub txtCaption_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCaption.TextChanged

    End Sub

    Private Sub txtCaption_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCaption.GotFocus
        ' Focus is sent back to the code box, so the caption box never keeps the cursor.
        txtArtCodigo.Focus()
    End Sub

#Region "Funciones API para el manejo del lector de códigos de barras"

    ''' <summary>
    ''' Runs when wndMsg reports scan data. If the read fails, it returns without changing the code
    ''' box.
    ''' </summary>
    Private Sub Lectura(ByVal msgReqID As Integer) Handles wndMsg.Lectura

        Dim codeID As CodeId = 0
        Dim lec As String = String.Empty
        Dim blnForzarEAN As Boolean = False

        'Read the data 
        Try
            lec = hDcd.ReadString(msgReqID, codeID)
        Catch ex As System.Exception
            MessageBox.Show("Error reading string!")
            Return
        End Try


        If lec <> vbNullString Then
            'Display the data 
            If codeID = 8 Then blnForzarEAN = True
            txtArtCodigo.Text = lec
            CompArticulo(blnForzarEAN)
        End If


    End Sub
#End Region

    ''' <summary>
    ''' The timer is stopped and the database closed before the form itself closes.
    ''' </summary>
    Private Sub Salir()
        clsArt = Nothing
        clsMed = Nothing

        tmrBlink.Enabled = False
        tmrBlink = Nothing

        CloseDatabase()
        Me.Close()
    End Sub

    Private Sub frmArticulos_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp


    End Sub

    Private Sub frmArticulos_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed


    End Sub

    Private Sub tmrBlink_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrBlink.Tick
        ' Toggling on each tick makes the confirmation label blink.
        lblMsgEtiqueta.Visible = Not lblMsgEtiqueta.Visible
    End Sub

    Private Sub txtArtCodigo_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtArtCodigo.KeyUp
        ' F2 with a non-empty code inserts one row with 1 unit. Single quotes are doubled so each
        ' value stays inside its SQL literal. On success the blinking message starts and stays
        ' until the text changes.
        If txtArtCodigo.Text <> String.Empty Then
            If e.KeyCode = Keys.F2 Then
                Try
                    Dim strSQL As String = "INSERT INTO Cap_Etiquetas (Terminal, Cod_Articulo, Unidades) VALUES ('" & Replace(strNSerial, "'", "''") & "', '" & Replace(txtArtCodigo.Text.Trim, "'", "''") & "', 1)"
                    conTisa.ExecuteNonQuery(strSQL)
                    lblMsgEtiqueta.Visible = True
                    tmrBlink.Enabled = True
                Catch Ex As Tisa.SQLite.SQLiteException
                    MsgBox(Ex.Message, MsgBoxStyle.Critical, "LorvaLia.NET::frmArticulos_KeyPress")
                End Try
            End If
        End If

    End Sub
End Class
