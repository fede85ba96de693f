' A menu form for one capture mode. The caller picks the mode through ModoOperacion before showing
' the form. The form sets its title from the mode and sends four actions (capture, review, delete
' and download) to buttons and to the number keys 1 to 4. Capture and review open a modal child
' form for the mode, and delete empties the mode's whole table after two confirmations. Download
' writes this terminal's rows to a tab-separated text file, removes them from the table except in
' the check-order mode, and rewrites a list of that table's files. The blink timer then flashes
' the status labels until no file starting with the table name remains in the folder it scans.
Imports System.IO
Imports Terminal.API
Imports Alrivan.SQLite

Public Class frmMenu_Opciones

    ''' <summary>
    ''' Read by Load, cmdGrabar, cmdDescargar and cmdBorrar to choose the title, child form and
    ''' table, and passed on to the review form, so it must be set before the form is shown.
    ''' </summary>
    Public ModoOperacion As clsLorvaLia.TipoOpcion
    ''' <summary>
    ''' Not used by this form itself; it is only copied onto the entry form when capture runs in
    ''' Entrada mode.
    ''' </summary>
    Public ControlArticuloProv As Boolean

    ''' <summary>
    ''' Table name for the current mode, set only by cmdDescargar_Click and later used by
    ''' tmrBlink_Tick as the file-name prefix to look for.
    ''' </summary>
    Private strTabla As String


    ''' <summary>
    ''' Sets the caption from the mode, shows the DevNSerie value as the serial label, then calls
    ''' CheckTime.
    ''' </summary>
    Private Sub frmMenu_Opciones_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim Serie As New clsNSerie

        ' Mostrar Titulo
        Select Case ModoOperacion
            Case clsLorvaLia.TipoOpcion.Entrada
                txtCaption.Text = "LorvaLia.NET - Entradas"
            Case clsLorvaLia.TipoOpcion.Inventario
                txtCaption.Text = "LorvaLia.NET - Inventarios"
            Case clsLorvaLia.TipoOpcion.PedProvedor
                txtCaption.Text = "LorvaLia.NET - Ped.Proveedor"
            Case clsLorvaLia.TipoOpcion.PedAlmacen
                txtCaption.Text = "LorvaLia.NET - Ped.Almacen"
            Case clsLorvaLia.TipoOpcion.Etiqueta
                txtCaption.Text = "LorvaLia.NET - Etiquetas"
            Case clsLorvaLia.TipoOpcion.Traspaso
                txtCaption.Text = "LorvaLia.NET - Traspasos"
            Case clsLorvaLia.TipoOpcion.CheckPedProvedor
                txtCaption.Text = "LorvaLia.NET - Check Ped.Proveedor"
            Case clsLorvaLia.TipoOpcion.Facturacion
                txtCaption.Text = "LorvaLia.NET - Facturación"
        End Select

        lblSerial.Text = "N/S: " & Serie.DevNSerie
        Serie = Nothing

        CheckTime()
    End Sub

    Private Sub cmdSalir_Click(ByVal sender As System.Object, _
                               ByVal e As System.EventArgs) Handles cmdSalir.Click
        'meSalgo
        Me.Close()
    End Sub

    Private Sub cmdGrabar_Click(ByVal sender As System.Object, _
                                ByVal e As System.EventArgs) Handles cmdGrabar.Click
        ' Holds the child form for every mode except Entrada; if the mode matches no case it stays
        ' Nothing and nothing is shown.
        Dim frmAux As Form
        Dim frmEnt As frmEntradas_1

        Select Case ModoOperacion
            ' Entrada needs its own typed variable so ControlArticuloProv can be set, and it
            ' returns early because it has already shown and disposed its form.
            Case clsLorvaLia.TipoOpcion.Entrada
                frmEnt = New frmEntradas_1
                frmEnt.ControlArticuloProv = ControlArticuloProv

                frmEnt.ShowDialog()
                frmEnt.Dispose()
                frmEnt = Nothing
                Return
            Case clsLorvaLia.TipoOpcion.Inventario
                frmAux = New frmInventario
            Case clsLorvaLia.TipoOpcion.PedProvedor
                frmAux = New frmPedidosProv
            Case clsLorvaLia.TipoOpcion.PedAlmacen
                frmAux = New frmPedidosAlm
            Case clsLorvaLia.TipoOpcion.Etiqueta
                frmAux = New frmEtiquetas
            Case clsLorvaLia.TipoOpcion.Traspaso
                frmAux = New frmTraspasos
            Case clsLorvaLia.TipoOpcion.CheckPedProvedor
                frmAux = New frmPedidosProv_Chk
            Case clsLorvaLia.TipoOpcion.Sondeos
                frmAux = New frmSondeos
            Case clsLorvaLia.TipoOpcion.Facturacion
                frmAux = New frmFacturacion
        End Select

        If Not (frmAux Is Nothing) Then
            ' Shown modally, so Dispose runs only after the user closes the child form.
            frmAux.ShowDialog()
            frmAux.Dispose()
            frmAux = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Attached to the form, the caption and every button, so the shortcuts work wherever the focus
    ''' is.
    ''' </summary>
    Private Sub ProcesaTeclado(ByVal sender As Object, _
                               ByVal e As System.Windows.Forms.KeyEventArgs) _
                               Handles Me.KeyDown, cmdGrabar.KeyDown, _
                                       cmdRevisar.KeyDown, cmdBorrar.KeyDown, _
                                       cmdDescargar.KeyDown, cmdSalir.KeyDown, _
                                       txtCaption.KeyDown
        Dim iRetro As Integer
        Dim iAdelanta As Integer

        Select Case e.KeyCode
            Case Keys.D1
                cmdGrabar_Click(sender, e)
            Case Keys.D2
                cmdRevisar_Click(sender, e)
            Case Keys.D3
                cmdBorrar_Click(sender, e)
            Case Keys.D4
                cmdDescargar_Click(sender, e)
            Case Keys.D0, Keys.Escape
                cmdSalir_Click(sender, e)
            Case Keys.F3
                ' F3 dims the backlight by 5 but only when the level is above 5, so 12 becomes 7
                ' while 5 or lower stays unchanged.
                iRetro = UnitAPI.DispGetBkltBrightness
                If (iRetro > 5) Then iRetro = iRetro - 5
                UnitAPI.DispSetBkltBrightness(iRetro)

            Case Keys.F4
                iAdelanta = UnitAPI.DispGetBkltBrightness
                ' F4 adds 5 only while the level is below 20, so 18 becomes 23, and from 20 upward
                ' the level stays where it is.
                If (iAdelanta < 20) Then iAdelanta = iAdelanta + 5
                UnitAPI.DispSetBkltBrightness(iAdelanta)

        End Select
        ' Marks every key as handled, including keys with no shortcut, so none of them reach the
        ' controls' default key handling.
        e.Handled = True
    End Sub

    Private Sub cmdDescargar_Click(ByVal sender As System.Object, _
                                   ByVal e As System.EventArgs) _
                                   Handles cmdDescargar.Click

        Dim rstData As DataTable = Nothing
        Dim Serie As clsNSerie

        Dim DataRow As DataRow
        Dim I As Integer
        Dim WriteFile As StreamWriter = Nothing
        Dim WriteFile_Inve As StreamWriter = Nothing

        Dim Cadena As String
        Dim strArchivo As String
        Dim FileName As String

        Dim NSerie As String = Nothing
        strArchivo = Nothing
        FileName = String.Empty

        Dim isWirelessCon As Boolean
        ' A wifi.txt file in the application folder only chooses which message the second status
        ' label shows; the download steps are the same either way.
        isWirelessCon = System.IO.File.Exists("\" & AppPath & "\Alrivan\LorvaLia.NET\wifi.txt")

        ' Stopped so the blinking from an earlier download cannot hide the labels while this one
        ' runs.
        tmrBlink.Enabled = False
        lblEstado1.Text = "Proceso en curso" : lblEstado1.Visible = True : lblEstado1.Refresh()
        If isWirelessCon = True Then
            lblEstado2.Text = "Trasmitiendo Descarga"
        Else
            lblEstado2.Text = "No Retire el Capturador de la Cuna"
        End If

        lblEstado2.Visible = True : lblEstado2.Refresh()

        OpenDatabase()

        Try
            Serie = New clsNSerie
            NSerie = Serie.DevNSerie
            Serie = Nothing

            'Obtener los datos 
            Select Case ModoOperacion
                Case clsLorvaLia.TipoOpcion.Entrada
                    strTabla = "Cap_Entradas"
                Case clsLorvaLia.TipoOpcion.Inventario
                    strTabla = "Cap_Inventarios"
                Case clsLorvaLia.TipoOpcion.PedProvedor
                    strTabla = "Cap_PedProveedores"
                Case clsLorvaLia.TipoOpcion.PedAlmacen
                    strTabla = "Cap_PedAlmacen"
                Case clsLorvaLia.TipoOpcion.Etiqueta
                    strTabla = "Cap_Etiquetas"
                Case clsLorvaLia.TipoOpcion.Traspaso
                    strTabla = "Cap_Traspasos"
                Case clsLorvaLia.TipoOpcion.CheckPedProvedor
                    strTabla = "Cap_PedProveedores_Chk"
                Case clsLorvaLia.TipoOpcion.Sondeos
                    strTabla = "Cap_Sondeos"
                Case clsLorvaLia.TipoOpcion.Facturacion
                    strTabla = "Cap_Facturacion"
            End Select

            ' The serial's single quotes are doubled so the value stays one SQL string literal;
            ' Orden fixes the order of lines in the output file.
            Cadena = "SELECT * FROM " & strTabla & _
                      " WHERE Terminal='" & Replace(NSerie, "'", "''") & "' ORDER BY Orden"

            rstData = conAlrivan.ExecuteQuery(Cadena)

            For Each DataRow In rstData.Rows
                ' The file is created lazily on the first row, so a terminal with no stored rows
                ' produces no file at all.
                If WriteFile Is Nothing Then
                    ' Name pattern is table_serial_timestamp.txt, with the timestamp as day,
                    ' month, year, then hour on the 12-hour clock, minute and second, for example
                    ' Cap_Traspasos_X1_ followed by that stamp.
                    FileName = strTabla & "_" & NSerie & "_" & _
                               Format(Now(), "dd_MM_yyyy_hh_mm_ss") & _
                               ".txt"
                    WriteFile = New StreamWriter("\" & AppPath & "\Alrivan\LorvaLia.NET\" & FileName, True)
                End If

                Cadena = Nothing

                ' Every column is prefixed with a tab, so for three values a, b, c the string is
                ' tab a tab b tab c, and Mid from position 2 drops the first tab, leaving a tab b
                ' tab c.
                For I = 0 To rstData.Columns.Count - 1
                    Cadena = Cadena & Chr(9) & DataRow(I).ToString
                Next
                WriteFile.WriteLine(Mid(Cadena, 2))
            Next
            If Not WriteFile Is Nothing Then WriteFile.Close()

            ' The check-order mode keeps its rows in the table after download; every other mode
            ' removes this terminal's rows, while rows of other terminals stay.
            If ModoOperacion <> clsLorvaLia.TipoOpcion.CheckPedProvedor Then
                Cadena = "DELETE FROM " & strTabla & _
                         " WHERE Terminal='" & Replace(NSerie, "'", "''") & "'"
                rstData = conAlrivan.ExecuteQuery(Cadena)
            End If

            rstData.Clear()
            rstData = Nothing
            ' Runs only when no SQLite error occurred, after the new file is closed, so the
            ' rebuilt list includes it.
            RegistrarDescargas(strTabla, NSerie)

            ' Restarting the timer starts the wait for the downloaded files to leave the folder.
            tmrBlink.Enabled = True

        Catch Excepcion As SQLiteException
            MsgBox(Excepcion.Message, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, _
                   "Descarga de " & strTabla)
            lblEstado1.Text = "Error al Preparar Descarga" : lblEstado1.Refresh()
            lblEstado2.Text = Nothing : lblEstado2.Refresh()

        Finally
            ' Plays the notification sound whether the download succeeded or raised an error.
            SonidoNotifica()
        End Try

        CloseDatabase()

        GC.Collect()
    End Sub

    ''' <summary>
    ''' Overwrites ListInveFiles.txt with the bare names of all Cap_Inventarios text files in the
    ''' fixed folder, and leaves any existing list untouched when there are none.
    ''' </summary>
    Private Sub RegistrarDescargaInventario()
        Dim FileName As String
        Dim objFiles() As String
        Dim WriteFile As StreamWriter = Nothing


        objFiles = Directory.GetFiles("\FlashFX Disk\Alrivan\LorvaLia.NET", "Cap_Inventarios*.txt")
        If objFiles.Length > 0 Then
            WriteFile = New StreamWriter("\FlashFX Disk\Alrivan\LorvaLia.NET\ListInveFiles.txt", False)
            For Each FileName In objFiles
                WriteFile.WriteLine(Path.GetFileName(FileName))
            Next
            WriteFile.Close()
        End If
    End Sub


    ''' <summary>
    ''' Rebuilds Files_&lt;table&gt;.txt with the names of every file of this table and serial still
    ''' in the folder, including ones from earlier downloads.
    ''' </summary>
    Private Sub RegistrarDescargas(ByVal strTabla As String, ByVal strNSerie As String)
        Dim FileName As String
        Dim objFiles() As String
        Dim WriteFile As StreamWriter = Nothing


        ' Deleted first, so when no matching file exists no stale list is left behind.
        If System.IO.File.Exists("\" & AppPath & "\Alrivan\LorvaLia.NET\Files_" & strTabla & ".txt") Then
            System.IO.File.Delete("\" & AppPath & "\Alrivan\LorvaLia.NET\Files_" & strTabla & ".txt")
        End If

        ' The pattern needs the table_serial_ prefix, so the Files_ list itself and other
        ' terminals' files are never listed.
        objFiles = Directory.GetFiles("\" & AppPath & "\Alrivan\LorvaLia.NET", strTabla & "_" & strNSerie & "_*.txt")
        If objFiles.Length > 0 Then
            WriteFile = New StreamWriter("\" & AppPath & "\Alrivan\LorvaLia.NET\Files_" & strTabla & ".txt", False)
            For Each FileName In objFiles
                WriteFile.WriteLine(Path.GetFileName(FileName))
            Next
            WriteFile.Close()
        End If
    End Sub

    ''' <summary>
    ''' Unlike the download, the DELETE here has no Terminal filter, so it removes every row of the
    ''' mode's table for all terminals.
    ''' </summary>
    Private Sub cmdBorrar_Click(ByVal sender As System.Object, _
                              ByVal e As System.EventArgs) Handles cmdBorrar.Click
        Dim strSQL As String

        ' Opened before the questions, so each No answer below has to close it before returning.
        OpenDatabase()

        Dim NSerie As clsNSerie
        Dim strNSerie As String
        NSerie = New clsNSerie
        strNSerie = NSerie.DevNSerie
        NSerie = Nothing

        Select Case ModoOperacion
            Case clsLorvaLia.TipoOpcion.Entrada
                ' DefaultButton2 makes No the default answer for each confirmation, so pressing
                ' Enter cancels the deletion.
                If MsgBox("¿Desea borrar las entradas almacenadas?", MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, "¡ Atención !") = MsgBoxResult.No Then CloseDatabase() : Return
            Case clsLorvaLia.TipoOpcion.Inventario
                If MsgBox("¿Desea borrar el inventario almacenado?", MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, "¡ Atención !") = MsgBoxResult.No Then CloseDatabase() : Return
            Case clsLorvaLia.TipoOpcion.PedProvedor, clsLorvaLia.TipoOpcion.PedAlmacen
                If MsgBox("¿Desea borrar los pedidos almacenados?", MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, "¡ Atención !") = MsgBoxResult.No Then CloseDatabase() : Return
            Case clsLorvaLia.TipoOpcion.Etiqueta
                If MsgBox("¿Desea borrar las etiquetas almacenadas?", MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, "¡ Atención !") = MsgBoxResult.No Then CloseDatabase() : Return
            Case clsLorvaLia.TipoOpcion.Traspaso
                If MsgBox("¿Desea borrar los traspasos almacenados?", MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, "¡ Atención !") = MsgBoxResult.No Then CloseDatabase() : Return
            Case clsLorvaLia.TipoOpcion.CheckPedProvedor
                If MsgBox("¿Desea borrar los pedidos almacenados?", MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, "¡ Atención !") = MsgBoxResult.No Then CloseDatabase() : Return
            Case clsLorvaLia.TipoOpcion.Sondeos
                If MsgBox("¿Desea borrar los sondeos almacenados?", MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, "¡ Atención !") = MsgBoxResult.No Then CloseDatabase() : Return
            Case clsLorvaLia.TipoOpcion.Facturacion
                If MsgBox("¿Desea borrar las facturas almacenadas?", MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, "¡ Atención !") = MsgBoxResult.No Then CloseDatabase() : Return
        End Select

        ' A second confirmation common to all modes; the rows are deleted only if the user says
        ' Yes to both questions.
        If MsgBox("¿Esta seguro?", MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, "¡ Atención !") = MsgBoxResult.No Then CloseDatabase() : Return

        'Seleccionar SQL
        Select Case ModoOperacion
            Case clsLorvaLia.TipoOpcion.Entrada
                strSQL = "DELETE FROM Cap_Entradas"
            Case clsLorvaLia.TipoOpcion.Inventario
                strSQL = "DELETE FROM Cap_Inventarios"
            Case clsLorvaLia.TipoOpcion.PedProvedor
                strSQL = "DELETE FROM Cap_PedProveedores"
            Case clsLorvaLia.TipoOpcion.PedAlmacen
                strSQL = "DELETE FROM Cap_PedAlmacen"
            Case clsLorvaLia.TipoOpcion.Etiqueta
                strSQL = "DELETE FROM Cap_Etiquetas"
            Case clsLorvaLia.TipoOpcion.Traspaso
                strSQL = "DELETE FROM Cap_Traspasos"
            Case clsLorvaLia.TipoOpcion.CheckPedProvedor
                strSQL = "DELETE FROM Cap_PedProveedores_Chk"
            Case clsLorvaLia.TipoOpcion.Sondeos
                strSQL = "DELETE FROM Cap_Sondeos"
            Case clsLorvaLia.TipoOpcion.Facturacion
                strSQL = "DELETE FROM Cap_Facturacion"
        End Select

        Try
            conAlrivan.ExecuteNonQuery(strSQL)
            MsgBox("Los datos han sido borrados", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "LorvaLia.NET")
        Catch ex As SQLiteException
            ' SQLite failures are reported in a message box, and the connection is still closed
            ' afterwards.
            MsgBox(ex.Message, MsgBoxStyle.Information + MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, "LorvaLia.NET")
        End Try

        CloseDatabase()

    End Sub

    ''' <summary>
    ''' Opens the review form for the same mode and waits until it is closed before disposing it.
    ''' </summary>
    Private Sub cmdRevisar_Click(ByVal sender As System.Object, _
                                 ByVal e As System.EventArgs) Handles cmdRevisar.Click
        Dim frmRev As New frmRevisar
        frmRev.ModoOperacion = ModoOperacion
        frmRev.ShowDialog()
        frmRev.Dispose()
        frmRev = Nothing
    End Sub

    Private Sub tmrBlink_Tick(ByVal sender As System.Object, _
                              ByVal e As System.EventArgs) Handles tmrBlink.Tick
        Dim objFiles() As String
        Try
            ' With strTabla set to, for example, Cap_Inventarios, the pattern matches the data
            ' files but not Files_Cap_Inventarios.txt, so the list file never keeps the labels
            ' blinking.
            objFiles = Directory.GetFiles("\FlashFX Disk\Alrivan\LorvaLia.NET\", strTabla & "*.txt")
            ' Once no matching file remains, shows the completion messages and stops the timer, so
            ' this branch runs only once for each download.
            If objFiles.Length = 0 Then
                lblEstado1.Text = "Descarga Adquirida" : lblEstado1.Visible = True : lblEstado1.Refresh()
                lblEstado2.Text = "Puede retirar el Capturador" : lblEstado2.Visible = True : lblEstado2.Refresh()

                tmrBlink.Enabled = False
            Else
                ' While files remain, each tick flips both labels' visibility, making them blink.
                lblEstado1.Visible = Not lblEstado1.Visible
                lblEstado2.Visible = Not lblEstado2.Visible
            End If
            objFiles = Nothing
        Catch ex As Exception

        End Try


        CheckTime()
    End Sub

    Private Sub frmMenu_Opciones_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        ' Stops the timer so no tick updates the labels once the form is closing.
        tmrBlink.Enabled = False
    End Sub
End Class
