' Inventory capture screen: a scanned or typed code goes to CompArticulo, which loads the article
' into clsArt, rejects it if unknown or outside the inventory order, shows its measure, price and
' units per box, and sums what Cap_Inventarios already holds for it. The user then enters boxes in
' txtBultos and units in txtUnidades, and Enter in txtUnidades inserts one row tagged with the
' terminal serial. State flows between handlers through fields: clsArt carries the current article
' to the insert, and bolNoInventario keeps focus off the units box after a rejected code. Load
' must open the database before anything queries it; Closing disposes the scanner and Closed
' closes the database.
Option Strict Off
Option Explicit On
Imports velrara.datacapture
Imports System.Data.SQLite
Public Class frmInventario

	Public Sub New()
		MyBase.New()

		'This call is required by the Windows Form Designer.
		InitializeComponent()

        'Add any initialization after the InitializeComponent() call
		
	End Sub

    ''' <summary>
    ''' Set from the Cap_HabilitarCajasInventario parameter; BorrarPantalla uses it to re-enable
    ''' txtBultos after CompArticulo disabled it for an article with UxCaja = 0.
    ''' </summary>
    Dim blnPermitirCajas As Boolean
    ''' <summary>
    ''' Terminal serial read at load and written to the Terminal column; an empty string is used
    ''' when it is Nothing.
    ''' </summary>
    Dim strNSerial As String
    Dim reqID As Integer
    ''' <summary>
    ''' Article loaded by the latest CompArticulo; the insert takes Cod_Interno from it, so the
    ''' quantities must be saved before another code is checked.
    ''' </summary>
    Dim clsArt As New clsArticulo
    Dim clsMed As New clsUMedida
    ''' <summary>
    ''' Last code passed to CompArticulo; with the flag below it rejects the same code read twice in
    ''' a row.
    ''' </summary>
    Dim mstrCodBarraAnterior As String
    Dim mblnEvitarCodBarrasContinuos As Boolean

    ''' <summary>
    ''' True after an unknown code or one outside the inventory order; while true,
    ''' txtUnidades_GotFocus sends focus back to the code box.
    ''' </summary>
    Dim bolNoInventario As Boolean
    Private clsEAN128 As clsEAN128

    ''' <summary>
    ''' From Cap_TraspUnidadesDF; Val yields 0 for a missing value, which turns the pre-fill off.
    ''' </summary>
    Private dblUnidadesDefault As Double

    Private Sub CompArticulo()

        Dim clsArtCmd As SQLiteCommand
        Dim clsArtdr As SQLiteDataReader

        Dim strSQL As String

        Dim dblUnidades As Decimal = 0
        Dim dblBultos As Decimal = 0

        Try

            ' The previous code is cleared on rejection, so a third identical read passes: "123",
            ' "123" is an error, then "123" is accepted.
            If mblnEvitarCodBarrasContinuos And mstrCodBarraAnterior = txtArtCodigo.Text.Trim Then
                SonidoLecturaError()
                mstrCodBarraAnterior = ""
                MsgBox("Error de lectura. Por favor, repita la captura.", MsgBoxStyle.Critical Or MsgBoxStyle.OKOnly, "LorvaLia.NET")
                txtArtCodigo.Text = ""
                txtArtCodigo.Focus()
                Exit Sub
            End If
            mstrCodBarraAnterior = txtArtCodigo.Text.Trim
            ' Reset before each check and set again on every failure path, so only a valid article
            ' unlocks the units box.
            bolNoInventario = False

            If clsArt.Cargar(txtArtCodigo.Text.Trim) Then

                ' Exiting here also skips the focus logic after the Try, leaving focus on the code
                ' box.
                If Not clsArt.InvAsignado Then
                    lblArtNombre.Text = "EL ARTÍCULO NO PERTENECE A LA ORDEN DE INVENTARIO"
                    lblArtNombre.ForeColor = Color.Red
                    txtArtCodigo.Text = ""
                    bolNoInventario = True
                    Exit Sub
                End If

                'Preparo la pantalla para concatenar cantidades
                txtBultosAcum.Text = vbNullString
                txtAcum.Text = vbNullString

                lblMedida.Text = Format(clsArt.Medida, "###0.000")
                lblPvp.Text = Format(clsArt.Pvp, "###0.00")

                If clsArt.UMedida > 0 Then
                    If clsMed.Cargar(clsArt.UMedida) Then
                        lblMedida.Text = lblMedida.Text & Space(1) & clsMed.Nombre
                    End If
                End If

                ' Scale articles have the scanned text replaced by the internal code, so
                ' Cod_Articulo is saved as that code.
                If clsArt.TipoBalanza > 0 Then
                    txtArtCodigo.Text = clsArt.Codigo.ToString
                End If

                lblUxC.Text = Format(clsArt.UxCaja, "")
                ' Disabled boxes stay disabled until BorrarPantalla re-enables them, which it does
                ' only when blnPermitirCajas is set.
                If clsArt.UxCaja = 0 Then
                    txtBultos.Enabled = False
                End If

                'Precargo el campo "Acumulado" con las unidades ya capturadas
                ' para ese mismo artículo
                strSQL = "SELECT Bultos, Unidades FROM Cap_Inventarios WHERE Cod_Interno = " & clsArt.Codigo
                ' Sums every row for this internal code with no Terminal filter: rows (2 boxes, 24
                ' units) and (0, 5) show 29 accumulated units and 2 boxes.
                clsArtCmd = New SQLiteCommand(strSQL, conAlrivan)
                clsArtdr = clsArtCmd.ExecuteReader
                While clsArtdr.Read = True
                    dblUnidades = dblUnidades + clsArtdr("Unidades")
                    dblBultos = dblBultos + clsArtdr("Bultos")
                End While
                clsArtdr.Close()
                clsArtdr.Dispose()
                clsArtCmd.Dispose()
                txtAcum.Text = dblUnidades.ToString
                txtBultosAcum.Text = dblBultos.ToString

                ' A discontinued article is still accepted for capture; it is only flagged in red
                ' with the error sound.
                If clsArt.Baja Then
                    lblArtNombre.Text = clsArt.Nombre & vbLf & "(NO AUTORIZADO)"
                    lblArtNombre.ForeColor = Color.Red
                    SonidoLecturaError()
                Else
                    lblArtNombre.Text = clsArt.Nombre
                    lblArtNombre.ForeColor = Color.Navy
                    SonidoLecturaOK()
                End If

            Else

                lblArtNombre.Text = "EL ARTÍCULO NO EXISTE"
                lblArtNombre.ForeColor = Color.Red
                bolNoInventario = True
                SonidoLecturaError()

            End If

        Catch exc As SQLiteException
            ' Only SQLite errors are caught; execution then continues to the focus logic below.
            MsgBox(exc.Message, MsgBoxStyle.Critical Or MsgBoxStyle.OKOnly, "LorvaLia.NET")
        Finally

        End Try

        ' Focus order: scale article with preset units goes straight to units, otherwise boxes if
        ' enabled, otherwise units pre-filled with dblUnidadesDefault when it is above 0.
        txtBultos.Text = vbNullString

        If clsArt.TipoBalanza > 0 And clsArt.UnidadesBalanza > 0 Then
            txtUnidades.Text = clsArt.UnidadesBalanza.ToString
            txtUnidades.Focus()
        Else
            txtUnidades.Text = vbNullString
            If txtBultos.Enabled = True Then
                txtBultos.Focus()
            Else
                If dblUnidadesDefault > 0 Then
                    txtUnidades.Text = dblUnidadesDefault.ToString
                End If
                txtUnidades.Focus()
            End If
        End If

    End Sub

    Private Sub txtArtCodigo_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles _
      txtArtCodigo.KeyPress
        ' Enter on an empty box does nothing; Tab is taken over to append "-" and put the caret at
        ' the end.
        Select Case e.KeyChar
            Case Chr(Keys.Enter)
                e.Handled = True
                If txtArtCodigo.Text = System.String.Empty Then Exit Sub
                CompArticulo()
            Case Chr(Keys.Tab)
                e.Handled = True
                txtArtCodigo.Text = txtArtCodigo.Text & "-"
                txtArtCodigo.SelectionStart = CInt(txtArtCodigo.Text.Length)
        End Select
    End Sub

    Private Sub txtUnidades_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles _
      txtUnidades.KeyPress
        Dim dblUnidades As Decimal
        Dim strSQL As String = vbNullString
        Dim cmdInv As SQLiteCommand = Nothing
        ' Accepts digits, one decimal point and Backspace; Tab toggles a leading minus so negative
        ' quantities can be entered.
        Select Case e.KeyChar
            Case "."c
                ' InStr returns a position, and any non-zero position counts as True, blocking a
                ' second point.
                If InStr(txtUnidades.Text, ".") Then e.Handled = True
            Case Chr(Keys.Back)
                'permitimos back
            Case Chr(Keys.Tab)
                e.Handled = True
                If txtUnidades.Text.Trim.Length > 0 Then
                    If txtUnidades.Text.Trim.Substring(0, 1) = "-" Then
                        txtUnidades.Text = txtUnidades.Text.Substring(1)
                    Else
                        txtUnidades.Text = "-" & txtUnidades.Text
                    End If
                    txtUnidades.SelectionStart = CInt(txtUnidades.Text.Length)
                End If
            Case Chr(Keys.Enter)
                e.Handled = True
                ' Blank fields are set to "0" so the CDec calls below get a number.
                If txtBultos.Text.Trim = "" Then txtBultos.Text = "0"
                If lblUxC.Text.Trim = "" Then lblUxC.Text = "0"
                If txtUnidades.Text.Trim = "" Then txtUnidades.Text = "0"
                ' Total units = boxes × units per box + loose units, e.g. 2 × 12 + 5 = 29; Val
                ' reads only the leading numeric part of the units text.
                dblUnidades = CDec(txtBultos.Text) * CDec(lblUxC.Text) + CDec(Val(txtUnidades.Text))
                ' A zero total is refused without saving, clearing only the units box.
                If dblUnidades = 0 Then
                    SonidoLecturaError()
                    txtUnidades.Text = ""
                    Exit Sub
                End If
                ' With no code, nothing is saved but the screen is still cleared.
                If txtArtCodigo.Text <> System.String.Empty Then
                    Try
                        ' Bultos is stored as typed and Unidades as the combined total; any
                        ' decimal comma is swapped for a point so the SQL literal parses.
                        strSQL = "INSERT INTO Cap_Inventarios (Terminal, Cod_Articulo, Bultos, Unidades, Cod_Interno) " & _
                            "VALUES (@Terminal, @CodArticulo, " & _
                            txtBultos.Text & ", " & _
                            Replace(dblUnidades, ",", ".") & ", " & _
                            clsArt.Codigo & ")"
                        cmdInv = New SQLiteCommand(strSQL, conAlrivan)
                        cmdInv.Parameters.AddWithValue("@Terminal", If(strNSerial, String.Empty))
                        cmdInv.Parameters.AddWithValue("@CodArticulo", txtArtCodigo.Text.Trim)
                        cmdInv.ExecuteNonQuery()
                    Catch exc As SQLiteException
                        MsgBox(exc.Message, MsgBoxStyle.Critical Or MsgBoxStyle.OKOnly, "LorvaLia.NET")
                    Finally
                        cmdInv.Dispose()
                    End Try
                End If
                ' BorrarPantalla leaves mstrCodBarraAnterior set, so rescanning the just-saved
                ' code is rejected while the duplicate guard is on.
                BorrarPantalla()
                txtArtCodigo.Focus()
            Case Else
                If Not IsNumeric(e.KeyChar) Then e.Handled = True
        End Select
    End Sub

	''' <summary>
	''' Runs after Closing, so the scanner is already disposed when the database is closed here.
	''' </summary>
	Private Sub frmInventario_Closed(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Closed
		clsArt = Nothing
		clsMed = Nothing
		clsEAN128 = Nothing
		CloseDatabase()
	End Sub

    Private Sub frmInventario_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Laser.Dispose()
    End Sub

    ''' <summary>
    ''' OpenDatabase must run first because DevNombrePlantilla queries at once.
    ''' </summary>
    Private Sub frmInventario_1_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        OpenDatabase()
        DevNombrePlantilla()
        txtArtCodigo.Focus()
        mblnEvitarCodBarrasContinuos = Config.Instance.EvitarCodBarrasContinuos

        Dim Velrara As New clsVelrara
        strNSerial = Velrara.DevNSerie
        Velrara = Nothing

        dblUnidadesDefault = Val(DevParametros("Cap_TraspUnidadesDF"))

        Dim strCajas As String = DevParametros("Cap_HabilitarCajasInventario")
        If strCajas <> "" Then

            ' Any non-zero numeric value enables boxes; text that is not numeric gives 0 through
            ' Val.
            blnPermitirCajas = IIf(Val(strCajas) = 0, False, True)
            If blnPermitirCajas Then
                txtBultos.Enabled = True
            End If
        End If

    End Sub

    Private Sub cmdSalir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSalir.Click
        Me.Close()
    End Sub

    Private Sub txtArtCodigo_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles _
      txtArtCodigo.KeyDown
        ' Escape in the code box closes the form.
        Select Case e.KeyCode
            Case Keys.Escape
                Me.Close()
        End Select
    End Sub

    Private Sub txtUnidades_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles _
      txtUnidades.KeyDown
        ' Escape in the units box discards the entry without saving.
        Select Case e.KeyCode
            Case Keys.Escape
                BorrarPantalla()
                txtArtCodigo.Focus()
        End Select
    End Sub

    ''' <summary>
    ''' Does not reset bolNoInventario; it changes only on the next CompArticulo.
    ''' </summary>
    Private Sub BorrarPantalla()
        txtArtCodigo.Text = vbNullString
        lblArtNombre.Text = vbNullString
        txtUnidades.Text = vbNullString
        txtAcum.Text = vbNullString
        lblMedida.Text = vbNullString
        lblPvp.Text = vbNullString
        txtBultos.Text = vbNullString
        txtBultosAcum.Text = vbNullString
        lblUxC.Text = vbNullString
        If blnPermitirCajas Then
            txtBultos.Enabled = True
        End If
    End Sub

    Private Sub txtUnidades_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtUnidades.GotFocus
        ' Keeps a rejected article from reaching quantity entry when CompArticulo or the Enter key
        ' moves focus here.
        If bolNoInventario Then
            txtArtCodigo.Focus()
        Else
            txtUnidades.BackColor = Color.Yellow
        End If

    End Sub

    Private Sub txtUnidades_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtUnidades.LostFocus
        txtUnidades.BackColor = Color.White
    End Sub

    Private Sub txtArtCodigo_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtArtCodigo.GotFocus
        txtArtCodigo.BackColor = Color.Yellow
        ' The scanner is on only while the code box has focus, so reads never land in the quantity
        ' fields.
        Laser.ScannerEnabled = True
    End Sub

    Private Sub txtArtCodigo_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtArtCodigo.LostFocus
        txtArtCodigo.BackColor = Color.White
        Laser.ScannerEnabled = False
    End Sub

    ''' <summary>
    ''' The caption is display-only and hands focus back to the code box.
    ''' </summary>
    Private Sub txtCaption_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCaption.GotFocus
        txtArtCodigo.Focus()
    End Sub

    Private Sub Lectura(ByVal sender As velrara.datacapture.ScannerEngine) Handles Laser.GoodReadEvent
        Dim str As String = String.Empty

        ' A failed read of the barcode text is dropped silently.
        Try
            str = sender.BarcodeDataAsText
        Catch ex As Exception
            Exit Sub
        End Try

        If str <> vbNullString Then

            ' Codes longer than 14 characters are parsed as EAN-128; if no article part is found,
            ' txtArtCodigo keeps its previous text and that text is checked instead.
            If Len(str) > 14 Then
                clsEAN128 = New clsEAN128
                clsEAN128.EAN128 = str
                clsEAN128.devDatosEAN128()
                If clsEAN128.EANArticulo.Length > 0 Then
                    txtArtCodigo.Text = clsEAN128.EANArticulo
                End If
            Else
                txtArtCodigo.Text = str
            End If

            If txtArtCodigo.Text.Length > 0 Then
                CompArticulo()
            End If

        End If
    End Sub

    Private Sub DevNombrePlantilla()

        Dim cmdEmpresas As SQLiteCommand = Nothing
        Dim drEmpresas As SQLiteDataReader = Nothing

        Dim strSQL As String

        ' Default caption stays when Empresas has no rows or the query fails.
        txtCaption.Text = "LorvaLia.NET - Inventario"

        Try

            strSQL = "SELECT NombInvAsis FROM Empresas"
            ' This reads through conAlrivanM, not conAlrivan.
            cmdEmpresas = New SQLiteCommand(strSQL, conAlrivanM)
            drEmpresas = cmdEmpresas.ExecuteReader
            If drEmpresas.Read Then
                txtCaption.Text = CStr(drEmpresas("NombInvAsis"))
            End If
            drEmpresas.Close()

            ' Leaving here still runs Finally, which disposes the reader and command.
            Exit Sub

        Catch exc As SQLiteException
            MsgBox(exc.Message, MsgBoxStyle.Critical Or MsgBoxStyle.OKOnly, "DevNombrePlantilla")
            Exit Sub
        Finally
            If drEmpresas IsNot Nothing Then
                If drEmpresas.IsClosed = False Then drEmpresas.Close()
                drEmpresas.Dispose()
            End If
            cmdEmpresas.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' The accumulated totals are display-only, so focus returns to the code box.
    ''' </summary>
    Private Sub txtAcum_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtAcum.GotFocus, txtBultosAcum.GotFocus
        txtArtCodigo.Focus()
    End Sub

    Private Sub txtBultos_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles _
      txtBultos.KeyPress
        Dim cmd As SQLiteCommand = Nothing
        Dim dr As SQLiteDataReader = Nothing

        Dim strSQL As String = vbNullString

        ' Boxes are whole numbers: the point is always refused, and Enter only moves to the units
        ' box, where saving happens.
        Select Case e.KeyChar
            Case "."c
                e.Handled = True
            Case Chr(Keys.Back)
                'permitimos back
            Case Chr(Keys.Tab)
                e.Handled = True
                If txtBultos.Text.Trim.Length > 0 Then
                    If txtBultos.Text.Trim.Substring(0, 1) = "-" Then
                        txtBultos.Text = txtBultos.Text.Substring(1)
                    Else
                        txtBultos.Text = "-" & txtBultos.Text
                    End If
                    txtBultos.SelectionStart = CInt(txtBultos.Text.Length)
                End If
            Case Chr(Keys.Enter)
                e.Handled = True

                txtUnidades.Focus()
            Case Else
                If Not IsNumeric(e.KeyChar) Then e.Handled = True
        End Select
    End Sub

    Private Sub txtBultos_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtBultos.GotFocus
        ' Yellow marks the box being edited; LostFocus restores white.
        txtBultos.BackColor = Color.Yellow
    End Sub

    Private Sub txtBultos_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtBultos.LostFocus
        txtBultos.BackColor = Color.White
    End Sub

    Private Sub txtUnidades_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _
      txtUnidades.TextChanged
    End Sub

End Class
