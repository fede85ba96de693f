' Lets the user scan or type an article code, looks the article up, and lists the suppliers linked
' to it through Articulos_Ref. Choosing a supplier stores its code in Proveedor and closes the
' form. The supplier list and the lngProv array are filled together in the same order, so a list
' index maps straight to a supplier code. Proveedor is set to 0 on load and on cancel, so it only
' holds a code after a supplier is accepted.
Option Strict Off
Option Explicit On

Imports System.Data.SQLite

Public Class frmEntradas_3
    ''' <summary>
    ''' Reused for every lookup. Cargar refills it each time, and the instance is released when the
    ''' form closes.
    ''' </summary>
    Dim clsArt As New clsArticulo
    ''' <summary>
    ''' Runs parallel to lstProv: the item at index i in the list has its supplier code at
    ''' lngProv(i).
    ''' </summary>
    Dim lngProv() As Long
    ''' <summary>
    ''' Result of the form: 0 unless a supplier was accepted through cmdAceptar_Click.
    ''' </summary>
    Public Proveedor As Long
    Dim mstrCodBarraAnterior As String
    Dim mblnEvitarCodBarrasContinuos As Boolean

    ''' <summary>
    ''' Runs for both Enter in the code box and scanner reads. It validates the code, shows the
    ''' article state and rebuilds the supplier list.
    ''' </summary>
    Private Sub CompArticulo()
        Dim oCommand As SQLiteCommand = Nothing
        Dim oDataReader As SQLiteDataReader = Nothing
        Dim intIndex As Integer
        Dim cmdSQL As String = Nothing
        intIndex = 0

        Try
            If Me.txtArtCodigo.Text.Trim.Length > 0 Then
                ' The list and array are reset before the repeat-read check, so a rejected read
                ' leaves the list empty. With no rows, lngProv keeps one unused element, but the
                ' empty list keeps cmdAceptar_Click from reading it.
                ReDim lngProv(0)
                intIndex = 0
                Me.lstProv.Items.Clear()
                ' When the setting is on, a code equal to the previous read is rejected and the
                ' stored code is cleared, so only the very next identical read is refused. For
                ' example, reading 123 three times in a row gives accepted, rejected, accepted.
                ' Typed codes go through the same check.
                If mblnEvitarCodBarrasContinuos = True And _
                    mstrCodBarraAnterior = Me.txtArtCodigo.Text.Trim Then
                    SonidoLecturaError()
                    mstrCodBarraAnterior = ""
                    MsgBox("Error de lectura. Por favor, repita la captura.", MsgBoxStyle.Critical, "LorvaLia.NET")
                    Me.txtArtCodigo.Text = ""
                    Me.txtArtCodigo.Focus()
                    Return
                Else
                    mstrCodBarraAnterior = Me.txtArtCodigo.Text.Trim
                End If
                If clsArt.Cargar(Me.txtArtCodigo.Text.Trim) Then
                    Me.lblArtNombre.Text = clsArt.Nombre
                    ' For articles with TipoBalanza above 0, the box is rewritten with the
                    ' article's own Codigo in place of the text that was read.
                    If clsArt.TipoBalanza > 0 Then Me.txtArtCodigo.Text = clsArt.Codigo.ToString

                    ' Withdrawn or blocked articles are only flagged in red with the error sound.
                    ' Their suppliers are still listed and can be chosen.
                    If clsArt.Baja Or clsArt.Bloqueo Then
                        Me.lblArtNombre.Text = clsArt.Nombre & vbLf & "(NO AUTORIZADO)"
                        Me.lblArtNombre.ForeColor = Color.Red
                        SonidoLecturaError()
                    Else
                        Me.lblArtNombre.Text = clsArt.Nombre
                        Me.lblArtNombre.ForeColor = Color.Navy
                        SonidoLecturaOK()
                    End If

                    cmdSQL = "SELECT Codigo, Nombre, Nombre_Comercial FROM Proveedores " & _
                             "WHERE Codigo IN (SELECT Cod_Prov FROM Articulos_Ref WHERE Cod_Articulo = @Codigo)"
                    oCommand = New SQLiteCommand(cmdSQL, modMain.conAlrivanM)
                    oCommand.Parameters.AddWithValue("@Codigo", clsArt.Codigo)
                    oDataReader = oCommand.ExecuteReader()

                    While oDataReader.Read()
                        ' DBNull.ToString returns an empty string, so a null Nombre_Comercial also
                        ' falls back to Nombre.
                        If Not oDataReader.Item("Nombre_Comercial").ToString = String.Empty Then
                            lstProv.Items.Add(oDataReader.Item("Nombre_Comercial"))
                        Else
                            lstProv.Items.Add(oDataReader.Item("Nombre"))
                        End If

                        ' The array grows by one per row. For three suppliers it ends with indexes
                        ' 0 to 2, matching the list items.
                        ReDim Preserve lngProv(intIndex)
                        lngProv(intIndex) = oDataReader.Item("Codigo")
                        intIndex += 1
                    End While

                    oDataReader.Close()
                    oDataReader.Dispose()
                    oCommand.Dispose()

                    ' Focusing the first supplier lets a single Enter or F1 accept it. Otherwise
                    ' focus returns to the code box for the next read.
                    If lstProv.Items.Count > 0 Then
                        lstProv.SelectedIndex = 0
                        lstProv.Focus()
                    Else
                        Me.txtArtCodigo.Focus()
                    End If
                Else
                    Me.lblArtNombre.Text = "EL ARTÍCULO NO EXISTE"
                    Me.lblArtNombre.ForeColor = Color.Red
                    SonidoLecturaError()
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "LorvaLia.NET")
        End Try

        ' Runs after success, not-found and exceptions alike, so the next scan or keystroke
        ' replaces the old code.
        Me.txtArtCodigo.SelectAll()

    End Sub

    Private Sub txtArtCodigo_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtArtCodigo.KeyPress
        If e.KeyChar = Chr(13) Then
            CompArticulo()
        End If
    End Sub

    Private Sub frmEntradas_3_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Closed
        clsArt = Nothing
    End Sub

    ''' <summary>
    ''' KeyPreview, set on load, lets the form see these keys before the focused control. Tab is
    ''' swallowed, so focus only moves through the handlers below.
    ''' </summary>
    Private Sub frmEntradas_3_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyCode
            Case Keys.Escape, Keys.F4       'Esc, F4
                e.Handled = True
                Me.Close()
                Exit Sub
            Case Keys.F1                    'F1
                e.Handled = True
                cmdAceptar_Click(sender, e)
                Exit Sub
            Case Keys.Tab
                e.Handled = True
                Exit Sub
        End Select
    End Sub

    Private Sub frmEntradas_3_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.txtArtCodigo.Focus()

        ' Read once per form load, so a setting change takes effect the next time the form opens.
        mblnEvitarCodBarrasContinuos = Config.Instance.EvitarCodBarrasContinuos

        'Activar el lector
        Laser.ScannerEnabled = True
        Proveedor = 0
        Me.KeyPreview = True
    End Sub

    Private Sub cmdCancelar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCancelar.Click
        Proveedor = 0
        Me.Close()
    End Sub

    Private Sub txtArtCodigo_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtArtCodigo.KeyDown
        'Si es el cursor abajo
        If e.KeyCode = Keys.Down And lstProv.Items.Count > 0 Then
            e.Handled = True
            lstProv.Focus()
        End If
    End Sub

    Private Sub txtArtCodigo_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtArtCodigo.GotFocus
        Me.txtArtCodigo.BackColor = System.Drawing.Color.Yellow
    End Sub

    Private Sub txtArtCodigo_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtArtCodigo.LostFocus
        Me.txtArtCodigo.BackColor = System.Drawing.Color.White
    End Sub


    ''' <summary>
    ''' Sends focus back to the code box, so the caption box never keeps focus.
    ''' </summary>
    Private Sub txtCaption_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCaption.GotFocus
        Me.txtArtCodigo.Focus()
    End Sub

    ''' <summary>
    ''' Raised by the scanner engine on a good read. VB compares a Nothing string as equal to an
    ''' empty one, so empty reads are ignored.
    ''' </summary>
    Private Sub Lectura(ByVal sender As velrara.datacapture.ScannerEngine) Handles Laser.GoodReadEvent
        Dim strcode As String = String.Empty
        Try
            strcode = sender.BarcodeDataAsText
        Catch ex As Exception
            MessageBox.Show("Error reading string!")
            Return
        End Try
        If strcode <> Nothing Then
            Me.txtArtCodigo.Text = strcode
            CompArticulo()
        End If
    End Sub

    Private Sub lstProv_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstProv.GotFocus
        Me.lstProv.BackColor = System.Drawing.Color.Yellow
    End Sub

    Private Sub lstProv_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles lstProv.KeyDown
        'Si es el cursor arriba
        If e.KeyCode = Keys.Up And lstProv.SelectedIndex = 0 Then
            Me.txtArtCodigo.Focus()
        End If
    End Sub

    Private Sub cmdAceptar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAceptar.Click
        ' With no selection, the form stays open and Proveedor keeps its current value.
        If lstProv.SelectedIndex > -1 Then
            Proveedor = lngProv(lstProv.SelectedIndex)
            Me.Close()
        End If
    End Sub

    Private Sub lstProv_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles lstProv.KeyPress
        If e.KeyChar = Chr(13) Then
            cmdAceptar_Click(sender, e)
        End If
    End Sub

    Private Sub lstProv_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstProv.LostFocus
        Me.lstProv.BackColor = System.Drawing.Color.White
    End Sub

    Private Sub lstProv_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstProv.SelectedIndexChanged

    End Sub
End Class
