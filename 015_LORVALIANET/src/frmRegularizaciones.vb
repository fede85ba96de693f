' Records stock regularization counts on a handheld terminal. The user first enters a key code,
' which is checked against the Claves table. Then the user scans or types an article, which
' CompArticulo looks up and shows with the units already captured for that key. Finally a typed
' quantity is added to the matching Cap_Regularizaciones row, or inserted as a new row tagged with
' the terminal serial. The shared flag bolClaveExiste controls focus: the article and units boxes
' send focus back to the key box until a key has been found. The database is opened in Load and
' closed in Closed.
Option Strict On
Option Explicit On
Imports System.Data.SQLite
Imports velrara.datacapture
Imports System.ComponentModel
Imports edtFTPnetCF

Public Class frmRegularizaciones
    ''' <summary>
    ''' Set to True only when Enter in txtClave finds a row in Claves. Both TextChanged and GotFocus
    ''' on txtClave reset it, so any change to the key forces a new lookup before articles can be
    ''' entered.
    ''' </summary>
    Dim bolClaveExiste As Boolean = False
    ''' <summary>
    ''' Terminal serial read once at load and written into the Terminal column of each inserted row.
    ''' </summary>
    Dim strNSerial As String
    Private reqID As Integer

    'Acceso a datos
    Private clsArt As New clsArticulo
    Private clsMed As New clsUMedida
    ''' <summary>
    ''' Last code passed to CompArticulo, compared with the next read only when
    ''' mblnEvitarCodBarrasContinuos is on.
    ''' </summary>
    Private mstrCodBarraAnterior As String
    Private mblnEvitarCodBarrasContinuos As Boolean

    ''' <summary>
    ''' A new instance is created for each scan longer than 14 characters.
    ''' </summary>
    Private clsEAN128 As clsEAN128
    ''' <summary>
    ''' Limit read from parameter Reg_LimiteMaxUnd at load, compared with the accumulated units plus
    ''' the new entry.
    ''' </summary>
    Private decMaxUnidades As Decimal

#Region "Funciones y Subrutinas"

    ''' <summary>
    ''' Looks up the article in txtArtCodigo, fills in its name, measure and units already captured
    ''' under the current key, then moves focus to txtUnidades. Both Enter in txtArtCodigo and the
    ''' scanner event call it.
    ''' </summary>
    Private Sub CompArticulo()
        Dim cmd As SQLiteCommand = Nothing
        Dim myDR As SQLiteDataReader = Nothing
        Dim strSQL As String = Nothing

        Try
            ' With the option on, the same code read twice in a row is treated as a misread. The
            ' stored code is then reset, so a third identical read is accepted: A, A is rejected,
            ' then A again passes.
            If mblnEvitarCodBarrasContinuos And mstrCodBarraAnterior = Me.txtArtCodigo.Text.Trim Then
                Call SonidoLecturaError()
                mstrCodBarraAnterior = ""
                MsgBox("Error de lectura. Por favor, repita la captura.", MsgBoxStyle.Critical, "LorvaLia.NET")
                Me.txtArtCodigo.Text = ""
                Me.txtArtCodigo.Focus()
                Exit Sub
            Else
                mstrCodBarraAnterior = Me.txtArtCodigo.Text.Trim
            End If

            If clsArt.Cargar(Me.txtArtCodigo.Text.Trim) Then
                Me.lblArtNombre.Text = clsArt.Nombre
                Me.txtAcum.Text = Nothing
                ' Shown with three decimals, so 1.5 appears as 1.500; the decimal separator
                ' follows the device culture.
                Me.lblMedida.Text = Format(clsArt.Medida, "###0.000")

                If clsArt.UMedida > 0 Then
                    If clsMed.Cargar(clsArt.UMedida) Then
                        Me.lblMedida.Text = Me.lblMedida.Text + Space(1) + clsMed.Nombre
                    End If
                End If
                ' For scale articles the box is overwritten with the article's own code, so the
                ' units query and the later update use the stored code rather than the scanned
                ' one.
                If clsArt.TipoBalanza > 0 Then
                    Me.txtArtCodigo.Text = clsArt.Codigo.ToString
                End If

                ' Unidades capturadas
                strSQL = "SELECT Unidades FROM Cap_Regularizaciones WHERE Cod_Clave =" & Val(Me.txtClave.Text) & " AND Cod_Articulo = @Cod_Articulo"
                ' The key is inlined through Val, so non-numeric key text becomes 0. The article
                ' code goes in as a parameter.
                cmd = New SQLiteCommand(strSQL, conAlrivan)
                cmd.Parameters.AddWithValue("@Cod_Articulo", Me.txtArtCodigo.Text.Trim)
                myDR = cmd.ExecuteReader()

                ' If no row exists, txtAcum stays empty, which the units handler reads as nothing
                ' captured yet.
                If myDR.Read Then
                    Me.txtAcum.Text = myDR("Unidades").ToString
                End If

                myDR.Close()
                myDR.Dispose()
                cmd.Dispose()

                ' Withdrawn or blocked articles are marked only by the red label and the error
                ' sound. Execution still continues to the units prefill and moves focus to
                ' txtUnidades.
                If (clsArt.Baja Or clsArt.Bloqueo) Then
                    Me.lblArtNombre.Text = clsArt.Nombre & vbLf & "(NO AUTORIZADO)"
                    Me.lblArtNombre.ForeColor = Color.Red
                    Call SonidoLecturaError()
                Else
                    Me.lblArtNombre.Text = clsArt.Nombre
                    Me.lblArtNombre.ForeColor = Color.Navy
                    Call SonidoLecturaOK()
                End If
            Else
                ' Selecting the text lets the next read replace it. The early exit keeps focus in
                ' the article box.
                Me.lblArtNombre.Text = "EL ARTÍCULO NO EXISTE"
                Me.lblArtNombre.ForeColor = Color.Red
                Call SonidoLecturaError()
                Me.txtAcum.Text = Nothing
                Me.txtUnidades.Text = Nothing
                Me.txtArtCodigo.SelectAll()
                Exit Sub

            End If
        Catch ex As SQLiteException
            ' After the message, execution falls through to the units prefill and the focus change
            ' below.
            MsgBox(ex.Message, MsgBoxStyle.Critical, "LorvaLia.NET")
            If myDR IsNot Nothing Then
                myDR.Close()
                myDR.Dispose()
            End If
            If cmd IsNot Nothing Then cmd.Dispose()
        End Try

        ' For scale articles, a positive UnidadesBalanza prefills the quantity; otherwise the box
        ' is cleared.
        If clsArt.TipoBalanza > 0 And clsArt.UnidadesBalanza > 0 Then
            Me.txtUnidades.Text = clsArt.UnidadesBalanza.ToString
        Else
            Me.txtUnidades.Text = Nothing
        End If

        Me.txtUnidades.Focus()

    End Sub

    ''' <summary>
    ''' Enter runs the lookup when the box has text. Tab appends "-" and moves the caret to the end
    ''' instead of leaving the box.
    ''' </summary>
    Private Sub txtArtCodigo_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtArtCodigo.KeyPress
        Select Case e.KeyChar
            Case Chr(13)
                e.Handled = True
                If Me.txtArtCodigo.Text <> Nothing Then
                    Call CompArticulo()
                End If
            Case Chr(9)
                e.Handled = True
                Me.txtArtCodigo.Text = Me.txtArtCodigo.Text & "-"
                Me.txtArtCodigo.SelectionStart = Me.txtArtCodigo.Text.Length
        End Select

    End Sub

    ''' <summary>
    ''' Accepts only digits, a single ".", and backspace. Tab toggles a leading minus so negative
    ''' adjustments can be entered, e.g. "5" becomes "-5" and back to "5". Enter validates and
    ''' saves.
    ''' </summary>
    Private Sub txtUnidades_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtUnidades.KeyPress
        Dim decAcuUnidades As Decimal
        Dim bolCantidadCorrecta As Boolean
        Dim cmd As SQLiteCommand = Nothing
        Dim strSQL As String = Nothing

        Select Case e.KeyChar
            Case "."c
                If InStr(Me.txtUnidades.Text, ".") <> 0 Then e.Handled = True

            Case Chr(8)
            Case Chr(9)
                e.Handled = True
                If Me.txtUnidades.Text.Trim.Length > 0 Then
                    If Me.txtUnidades.Text.Trim.Substring(0, 1) = "-" Then
                        Me.txtUnidades.Text = Me.txtUnidades.Text.Substring(1)
                    Else
                        Me.txtUnidades.Text = "-" & Me.txtUnidades.Text
                    End If

                    Me.txtUnidades.SelectionStart = Me.txtUnidades.Text.Length
                End If
            Case Chr(13)
                e.Handled = True
                ' Non-numeric units or an empty article clears the screen without saving.
                ' Disabling txtClave keeps the key fixed for the next article.
                If Not IsNumeric(Me.txtUnidades.Text) Or Me.txtArtCodigo.Text = Nothing Then
                    BorrarPantalla()
                    Me.txtClave.Enabled = False
                    Me.txtArtCodigo.Focus()

                ElseIf CDec(Me.txtUnidades.Text.Replace(",", ".")) = 0 Then
                    BorrarPantalla()
                    Me.txtClave.Enabled = False
                    Me.txtArtCodigo.Focus()

                Else
                    ' When nothing has been captured yet, the accumulated total stays at 0.
                    If Me.txtAcum.Text <> String.Empty Then
                        decAcuUnidades = CDec(Me.txtAcum.Text.Replace(",", "."))
                    End If

                    bolCantidadCorrecta = False

                    ' Example: 8 already captured, 5 typed, limit 10. The total is 13, which is
                    ' over 10, so confirmation is asked. A negative entry lowers the total.
                    decAcuUnidades = decAcuUnidades + CDec(Me.txtUnidades.Text.Replace(",", "."))
                    'Comprobamos si la cantidad supera la máxima autorizada
                    If decAcuUnidades > decMaxUnidades Then
                        ' Answering No saves nothing, keeps the article on screen and selects the
                        ' quantity for re-entry.
                        If MsgBox("Las unidades a regularizar supera el límite establecido. ¿Es correcto?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question, "LorvaLia.NET") = MsgBoxResult.No Then
                            bolCantidadCorrecta = False
                            Me.txtUnidades.SelectAll()
                        Else
                            bolCantidadCorrecta = True
                        End If
                    Else
                        bolCantidadCorrecta = True
                    End If

                    If bolCantidadCorrecta Then
                        If IsNumeric(Me.txtUnidades.Text) And Me.txtArtCodigo.Text <> Nothing Then
                            Try
                                ' The update adds to the existing row first. Commas are replaced
                                ' with dots so the inlined number parses as a SQL decimal.
                                strSQL = "UPDATE Cap_Regularizaciones SET Unidades = Unidades + " & Replace(Me.txtUnidades.Text, ",", ".") & " WHERE Cod_Clave =" & Val(Me.txtClave.Text) _
                                & " AND Cod_Articulo = @Cod_Articulo"
                                cmd = New SQLiteCommand(strSQL, conAlrivan)
                                cmd.Parameters.AddWithValue("@Cod_Articulo", Me.txtArtCodigo.Text.Trim)

                                ' If no row matched, the same command object is reused to insert
                                ' the first entry for this key and article.
                                If cmd.ExecuteNonQuery = 0 Then
                                    strSQL = "INSERT INTO Cap_Regularizaciones (Terminal, Cod_Clave, Cod_Articulo, Unidades) VALUES ('" & strNSerial & "', " _
                                    & Val(Me.txtClave.Text) & ", @Cod_Articulo, " _
                                    & Replace(Me.txtUnidades.Text, ",", ".") & ")"
                                    cmd.CommandText = strSQL
                                    cmd.ExecuteNonQuery()
                                End If
                            Catch ex As SQLiteException
                                MsgBox(ex.Message, MsgBoxStyle.Critical, "LorvaLia.NET")
                            Finally
                                cmd.Dispose()
                            End Try
                        End If

                        ' The screen is cleared even when the save raised an error, so after a
                        ' failure the user sees only the message.
                        BorrarPantalla()
                        Me.txtClave.Enabled = False
                        Me.txtArtCodigo.Focus()
                    End If
                End If

            Case Else
                If Not IsNumeric(e.KeyChar) Then e.Handled = True
        End Select
    End Sub

    ''' <summary>
    ''' Releases the helper objects and closes the database opened in Load.
    ''' </summary>
    Private Sub frmTraspasos_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Closed
        clsArt = Nothing
        clsMed = Nothing
        Me.clsEAN128 = Nothing

        CloseDatabase()

    End Sub

    Private Sub frmTraspasos_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        ' Runs before Closed and releases the scanner engine.
        Me.Laser.Dispose()
    End Sub

    Private Sub frmTraspasos_1_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        OpenDatabase()
        mblnEvitarCodBarrasContinuos = Config.Instance.EvitarCodBarrasContinuos
        ' CDec is applied directly to the parameter value, so it must be numeric.
        decMaxUnidades = CDec(DevParametros("Reg_LimiteMaxUnd"))
        Me.txtClave.Focus()

        Dim clsVelrara As New clsVelrara
        strNSerial = clsVelrara.DevNSerie
        clsVelrara = Nothing
    End Sub

    Private Sub cmdSalir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSalir.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Accepts only digits and backspace and swallows Tab. Enter looks up the key description in
    ''' Claves.
    ''' </summary>
    Private Sub txtClave_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtClave.KeyPress
        Dim strSQL As String
        Dim cmd As SQLiteCommand = Nothing
        Dim myDR As SQLiteDataReader = Nothing

        Select Case e.KeyChar
            Case Chr(8)
            Case Chr(9)
                e.Handled = True

            Case Chr(13)
                e.Handled = True
                Try
                    strSQL = "SELECT Descripcion FROM Claves WHERE Codigo = " & Val(Me.txtClave.Text)
                    ' Keys are read through conAlrivanM, a different connection from the one
                    ' holding the captured units.
                    cmd = New SQLiteCommand(strSQL, conAlrivanM)
                    myDR = cmd.ExecuteReader()

                    If myDR.Read Then
                        Me.lblClaveNombre.Text = myDR("Descripcion").ToString
                        bolClaveExiste = True
                        ' Focus moves only after the flag is set, because txtArtCodigo_GotFocus
                        ' sends focus straight back to the key box while the flag is False.
                        Me.txtArtCodigo.Focus()
                    Else
                        ' An unknown key leaves the flag False, so the article and units boxes
                        ' stay unreachable.
                        Me.lblClaveNombre.Text = "LA CLAVE REG. " & Me.txtClave.Text & " NO EXISTE"
                        Me.txtClave.SelectAll()
                        bolClaveExiste = False
                    End If

                Catch ex As SQLiteException
                    MsgBox(ex.Message, MsgBoxStyle.Critical, "LorvaLia.NET")
                    Me.txtClave.Focus()
                Finally
                    If myDR IsNot Nothing Then
                        myDR.Close()
                        myDR.Dispose()
                    End If
                    If cmd IsNot Nothing Then cmd.Dispose()
                End Try
            Case Else
                If Not IsNumeric(e.KeyChar) Then e.Handled = True
        End Select
    End Sub

    Private Sub txtClave_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtClave.TextChanged
        bolClaveExiste = False
    End Sub

    Private Sub txtClave_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtClave.GotFocus
        bolClaveExiste = False
        Me.txtClave.BackColor = Color.Yellow
    End Sub

    Private Sub txtArtCodigo_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtArtCodigo.GotFocus
        Me.txtArtCodigo.BackColor = Color.Yellow
        ' The scanner is enabled only while the article box has focus and is disabled again in its
        ' LostFocus handler.
        Me.Laser.ScannerEnabled = True

        If bolClaveExiste = False Then
            Me.txtClave.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Clears the article, quantity and measure fields. The key and its description are kept.
    ''' </summary>
    Private Sub BorrarPantalla()
        Me.txtArtCodigo.Text = Nothing
        Me.lblArtNombre.Text = Nothing
        Me.txtUnidades.Text = Nothing
        Me.txtAcum.Text = Nothing
        Me.lblMedida.Text = Nothing
    End Sub

    Private Sub txtClave_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtClave.KeyDown
        ' Escape in the key box closes the form.
        If e.KeyCode = Keys.Escape Then cmdSalir_Click(sender, e)
    End Sub

    Private Sub txtArtCodigo_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtArtCodigo.KeyDown
        ' Escape in the article box returns to key entry and re-enables the key box that a
        ' completed entry had disabled.
        If e.KeyCode = Keys.Escape Then
            Call BorrarPantalla()
            Me.txtClave.Enabled = True
            Me.txtClave.Focus()
        End If
    End Sub

    Private Sub txtUnidades_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtUnidades.KeyDown
        ' Escape in the units box discards the current article but keeps the key.
        If e.KeyCode = Keys.Escape Then
            Call BorrarPantalla()
            Me.txtArtCodigo.Focus()
        End If
    End Sub

    Private Sub txtUnidades_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtUnidades.GotFocus
        Me.txtUnidades.BackColor = Color.Yellow

        If bolClaveExiste = False Then
            Me.txtClave.Focus()
        End If
    End Sub

    Private Sub txtUnidades_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtUnidades.LostFocus
        Me.txtUnidades.BackColor = Color.White
    End Sub

    Private Sub txtArtCodigo_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtArtCodigo.LostFocus
        Me.txtArtCodigo.BackColor = Color.White
        Me.Laser.ScannerEnabled = False
    End Sub

    Private Sub txtClave_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtClave.LostFocus
        Me.txtClave.BackColor = Color.White
    End Sub

    ''' <summary>
    ''' Redirects focus to the key box while it is enabled, otherwise to the article box.
    ''' </summary>
    Private Sub txtCaption_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCaption.GotFocus
        If Me.txtClave.Enabled Then
            Me.txtClave.Focus()
        Else
            Me.txtArtCodigo.Focus()
        End If
    End Sub

    ''' <summary>
    ''' The accumulated box only displays values; focus is diverted to article entry.
    ''' </summary>
    Private Sub txtAcum_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtAcum.GotFocus
        Me.txtArtCodigo.Focus()
    End Sub

    ''' <summary>
    ''' Handles a good read from the scanner. If reading the barcode text fails, the event is
    ''' ignored.
    ''' </summary>
    Private Sub Lectura(ByVal sender As velrara.datacapture.ScannerEngine) Handles Laser.GoodReadEvent
        Dim strData As String = String.Empty

        Try
            strData = sender.BarcodeDataAsText

        Catch ex As Exception
            Exit Sub
        End Try

        If strData <> Nothing Then
            'Captura del EAN128
            If Len(strData) > 14 Then
                ' Reads longer than 14 characters are parsed as EAN-128 and only the extracted
                ' article code is used. If the extracted code is empty, the box keeps its previous
                ' text. A 13-digit EAN goes in directly.
                Me.clsEAN128 = New clsEAN128
                Me.clsEAN128.EAN128 = strData
                Me.clsEAN128.devDatosEAN128()
                If Me.clsEAN128.EANArticulo.Length > 0 Then
                    Me.txtArtCodigo.Text = Me.clsEAN128.EANArticulo
                End If
            Else
                Me.txtArtCodigo.Text = strData
            End If

            ' The lookup runs only when the box ends up holding text.
            If Me.txtArtCodigo.Text.Length > 0 Then
                Call CompArticulo()
            End If
        End If
    End Sub

#End Region

End Class
