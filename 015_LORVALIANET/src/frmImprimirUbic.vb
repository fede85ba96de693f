' Prints barcode labels for warehouse locations on a handheld scanner. Load opens the database,
' finds the inventory warehouse linked from Empresas, puts its five location component titles on
' the input control and starts a recurring barcode decode listener. A scan with at least three
' dots is treated as a location: it is split into the fields, checked against
' Almacenes_Ubicaciones_Valores and printed. Any other scan is an article code, and that article's
' stored locations fill the list. Printing depends on lblErrorUbic, so CompUbicacion must run
' before Imprimir, and intAlmacenInv from Load scopes every query.
Option Strict Off
Option Explicit On

' ===============================================================================
' LorvaLia.NET
' frmImprimirUbic.vb
' ===============================================================================
' Tablas:
' - Empresas (lectura)
'   Almacen_Inventario - Almacén de la empresa
' - Almacenes (lectura)
'   Codigo
'   Ubic_Compo_1
'   Ubic_Compo_2
'   Ubic_Compo_3
'   Ubic_Compo_4
'   Ubic_Compo_5
' - Almacen_Articulos_Ubic (lectura)
' ===============================================================================

Imports System.Data.SQLite
Imports System.Windows.Forms

Imports Velrara.API

Public Class frmImprimirUbic
    Inherits System.Windows.Forms.Form
#Region " Código generado por el Diseñador de Windows Forms "

	Public Sub New()
		MyBase.New()

		'El Diseñador de Windows Forms requiere esta llamada.
		InitializeComponent()

		'Agregar cualquier inicialización después de la llamada a InitializeComponent()

	End Sub

#End Region 
    ''' <summary>
    ''' Device serial number read once during Load.
    ''' </summary>
    Dim strNSerial As String

    ''' <summary>
    ''' Scan event source, recreated by InitScan and stopped and disposed when the form closes.
    ''' </summary>
    Private WithEvents dcdEvent As DecodeEvent
    ''' <summary>
    ''' Decoder handle created in Load, which InitScan needs before it can build the event source.
    ''' </summary>
    Dim hDcd As DecodeHandle
    ''' <summary>
    ''' Warehouse code found in Load, or 0 when no warehouse is defined, used in the WHERE clause of
    ''' both location queries.
    ''' </summary>
    Dim intAlmacenInv As Integer
    ''' <summary>
    ''' Guard in dcdEvent_Scanned, so a scan that arrives while another is being processed is
    ''' dropped.
    ''' </summary>
    Dim mblnFlag As Boolean
    ''' <summary>
    ''' Cleared on Escape so that the LostFocus raised while closing does not validate and print.
    ''' </summary>
    Dim bolImprimir As Boolean

    ''' <summary>
    ''' The result is given only through lblErrorUbic's visibility, which Imprimir reads. SQL joins
    ''' the five components with dots and compares the result to the trimmed input, so
    ''' "A.01.02.03.04" matches a row with Compo1 "A" through compo5 "04".
    ''' </summary>
    Private Sub CompUbicacion(ByVal strUbicacion As String)
        Dim blnExist As Boolean
        Dim SQLSentencia As String = Nothing
        Dim SQLCommand As SQLiteCommand
        Dim SQLReader As SQLiteDataReader
        Dim num1 As Decimal
        Dim num2 As Decimal

        blnExist = False
        num2 = Nothing
        num1 = Nothing

        ' With a closed connection the label is left as it was, so Imprimir uses the previous
        ' check's result.
        If conAlrivanM.State <> ConnectionState.Open Then Exit Sub

        SQLSentencia = "SELECT * FROM Almacenes_Ubicaciones_Valores WHERE Cod_Almacen = " & intAlmacenInv & " AND Compo1 || '.' || Compo2 || '.' || Compo3 || '.' || Compo4 || '.' || compo5 = @Ubicacion"
        SQLCommand = New SQLiteCommand(SQLSentencia, conAlrivanM)
        SQLCommand.Parameters.AddWithValue("@Ubicacion", strUbicacion.Trim)
        SQLReader = SQLCommand.ExecuteReader

        ' Only existence matters, so at most the first row is read.
        blnExist = SQLReader.Read

        txtUbicacion.Text = strUbicacion

        If blnExist Then
            lblErrorUbic.Visible = False
            Call SonidoLecturaOK()
        Else
            lblErrorUbic.Visible = True
            Call SonidoLecturaError()
        End If

        SQLReader.Close()
        SQLReader.Dispose()
        SQLCommand.Dispose()
    End Sub

    ''' <summary>
    ''' The article is resolved through clsArticulo first, and its Codigo is used in the query
    ''' rather than the scanned text. For an unknown article the list is cleared and no sound plays.
    ''' </summary>
    Private Sub CargarUbicaciones(ByVal Cod_Artilo As String)
        Dim blnExist As Boolean
        Dim SQLSentencia As String = Nothing
        Dim SQLCommand As SQLiteCommand
        Dim SQLReader As SQLiteDataReader
        Dim NewArticulo As clsArticulo

        If conAlrivanM.State <> ConnectionState.Open Then Exit Sub

        lstUbicaciones.Items.Clear()
        NewArticulo = New clsArticulo

        If NewArticulo.Cargar(Cod_Artilo) Then
            SQLSentencia = "SELECT Ubic1, Ubic2, Ubic3, Ubic4, Ubic5 FROM Almacen_Articulos_Ubic WHERE Cod_Almacen = " & intAlmacenInv & " AND Cod_Articulo = " & NewArticulo.Codigo
            SQLCommand = New SQLiteCommand(SQLSentencia, conAlrivanM)
            SQLReader = SQLCommand.ExecuteReader

            Dim Ubic As String
            Ubic = ""
            While SQLReader.Read
                ' Rows are joined with dots in the same format that CompUbicacion compares
                ' against, so list entries can be checked as they stand.
                Ubic = SQLReader.GetString(0) & "." & SQLReader.GetString(1) & "." & SQLReader.GetString(2) & "." & SQLReader.GetString(3) & "." & SQLReader.GetString(4)
                Me.lstUbicaciones.Items.Add(Ubic)
                blnExist = True
            End While


            ' Selecting the first entry loads it into the location fields, checked as a read
            ' location is, so it can be printed right away.
            If lstUbicaciones.Items.Count > 0 Then
                lstUbicaciones.SelectedIndex = 0
                setUbicacion(lstUbicaciones.Text)
                CompUbicacion(lstUbicaciones.Text)
                blnExist = True
            End If

            ' When the list is not empty, this sound follows the one that CompUbicacion already
            ' played.
            If blnExist Then
                Call SonidoLecturaOK()
            Else
                Call SonidoLecturaError()
            End If

            SQLReader.Close()
            SQLReader.Dispose()
            SQLCommand.Dispose()

        End If

    End Sub

    ''' <summary>
    ''' The listener is stopped before the database is closed and before its event source is
    ''' disposed.
    ''' </summary>
    Private Sub frmImprimirUbic_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Try
            If dcdEvent IsNot Nothing AndAlso dcdEvent.IsListening Then
                dcdEvent.StopScanListener()
            End If
            CloseDatabase()
            If dcdEvent IsNot Nothing Then dcdEvent.Dispose()
            dcdEvent = Nothing
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "LorvaLia.NET")
        End Try
    End Sub

    Private Sub frmImprimirUbic_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim NewImpresoraZebra As clsVelrara = New clsVelrara()
        Dim SQLSentencia As String = Nothing
        Dim SQLCommand As SQLiteCommand = Nothing
        Dim SQLReader As SQLiteDataReader = Nothing

        bolImprimir = True
        Call OpenDatabase()

        strNSerial = NewImpresoraZebra.DevNSerie
        NewImpresoraZebra = Nothing

        Me.BringToFront()

        ' Only the first row of the join is read, giving the warehouse that
        ' Empresas.Almacen_Inventario points to.
        SQLSentencia = "SELECT Almacenes.* FROM Almacenes INNER JOIN Empresas ON Empresas.Almacen_Inventario=Almacenes.Codigo "
        SQLCommand = New SQLiteCommand(SQLSentencia, conAlrivanM)
        SQLReader = SQLCommand.ExecuteReader
        If SQLReader.Read Then
            intAlmacenInv = SQLReader.Item("Codigo")
            ' An empty first component title means the warehouse has no location control. The
            ' input is hidden, but the scanner is still started.
            If SQLReader.Item("Ubic_Compo_1").ToString.Length = 0 Then
                txtUbicacion.Visible = False
                MsgBox("El almacén actual no tiene control de ubicación.", MsgBoxStyle.Exclamation, "LorvaLia.NET")
            Else
                txtUbicacion.Titulo(0, SQLReader.Item("Ubic_Compo_1").ToString)
                txtUbicacion.Titulo(1, SQLReader.Item("Ubic_Compo_2").ToString)
                txtUbicacion.Titulo(2, SQLReader.Item("Ubic_Compo_3").ToString)
                txtUbicacion.Titulo(3, SQLReader.Item("Ubic_Compo_4").ToString)
                txtUbicacion.Titulo(4, SQLReader.Item("Ubic_Compo_5").ToString)
                SQLReader.Close()
            End If
        Else
            ' Without a warehouse, a close is requested and the code below still runs.
            intAlmacenInv = 0
            txtUbicacion.Enabled = False
            MsgBox("No se ha definido el almacén actual.", MsgBoxStyle.Exclamation, "LorvaLia.NET")
            SQLReader.Close()
            SQLReader.Dispose()
            SQLCommand.Dispose()
            Me.Close()
        End If

        SQLReader.Close()
        SQLReader.Dispose()
        SQLCommand.Dispose()

        Try
            ' If this fails, InitScan is skipped and no scans arrive, but manual entry and the
            ' print button still work.
            hDcd = New DecodeHandle(DecodeDeviceCap.Exists Or DecodeDeviceCap.Barcode)
        Catch ex As DecodeException
            MessageBox.Show("Ha ocurrido un error al inicializar el escaner", "Escaner Error")
            Return
        End Try

        InitScan()
        Return
    End Sub

    Private Sub dcdEvent_Scanned(ByVal sender As Object, ByVal e As DecodeEventArgs)
        Dim iCodeId As CodeId = Nothing
        Dim sData As String = String.Empty
        If mblnFlag = False Then
            mblnFlag = True
            Try
                sData = hDcd.ReadString(e.RequestID, iCodeId)
            Catch ex As Exception
                MessageBox.Show("Error reading string!")
                mblnFlag = False
                Return
            End Try

            Try
                If sData <> Nothing Then
                    ' Split gives one more part than there are dots. "A.01.02.03.04" has UBound 4
                    ' and is a location, while "12345" has UBound 0 and is an article code.
                    If UBound(Split(sData, ".")) > 2 Then
                        Call setUbicacion(sData)

                        Call CompUbicacion(sData)
                        ' A scanned location is printed straight away if the check passed.
                        Call Imprimir()
                    Else
                        txtArtCodigo.Text = sData
                        Call CargarUbicaciones(sData)
                    End If
                End If
            Catch ex As Exception

            End Try

            mblnFlag = False
        End If
    End Sub

    Private Sub InitScan()
        If dcdEvent IsNot Nothing Then
            dcdEvent.Dispose()
            dcdEvent = Nothing
        End If
        ' PostRecurring keeps the listener posting results for every scan rather than just one.
        Dim request As DecodeRequest = CType(1, DecodeRequest) Or DecodeRequest.PostRecurring
        dcdEvent = New DecodeEvent(hDcd, request, Me)
        AddHandler dcdEvent.Scanned, AddressOf dcdEvent_Scanned
    End Sub

    ''' <summary>
    ''' Only enabled fields are filled. Parts beyond the fifth are ignored, and with fewer parts the
    ''' later fields keep their old text, so "A.01" sets only the first two.
    ''' </summary>
    Private Sub setUbicacion(ByVal strData As String)
        Dim Aux() As String
        Aux = Split(strData, ".")

        If txtUbicacion.txtCompo_0.Enabled And Aux.Length >= 1 Then txtUbicacion.txtCompo_0.Text = Aux(0)
        If txtUbicacion.txtCompo_1.Enabled And Aux.Length >= 2 Then txtUbicacion.txtCompo_1.Text = Aux(1)
        If txtUbicacion.txtCompo_2.Enabled And Aux.Length >= 3 Then txtUbicacion.txtCompo_2.Text = Aux(2)
        If txtUbicacion.txtCompo_3.Enabled And Aux.Length >= 4 Then txtUbicacion.txtCompo_3.Text = Aux(3)
        If txtUbicacion.txtCompo_4.Enabled And Aux.Length >= 5 Then txtUbicacion.txtCompo_4.Text = Aux(4)
    End Sub

    ''' <summary>
    ''' Escape on the location control clears bolImprimir before closing, so the focus change that
    ''' closing causes does not print.
    ''' </summary>
    Private Sub txtUbicacion_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtUbicacion.KeyDown
        If e.KeyCode = Keys.Escape Then
            bolImprimir = False
            Call cmdSalir_Click(sender, e)
            Exit Sub
        End If
    End Sub

    Private Sub cmdSalir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSalir.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Fires after leaving the last component, joining the five trimmed fields with dots in the
    ''' format that CompUbicacion expects.
    ''' </summary>
    Private Sub txtUbicacion_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtUbicacion.LostFocus
        If txtUbicacion.UltimoControl And bolImprimir Then
            CompUbicacion(txtUbicacion.txtCompo_0.Text.Trim & "." & txtUbicacion.txtCompo_1.Text.Trim & "." & txtUbicacion.txtCompo_2.Text.Trim & "." & txtUbicacion.txtCompo_3.Text.Trim & "." & txtUbicacion.txtCompo_4.Text.Trim)
            Call Imprimir()
        End If
    End Sub

    ''' <summary>
    ''' Prints only when the last check passed, then clears the fields for the next location. Focus
    ''' goes back to the first component in both cases.
    ''' </summary>
    Private Sub Imprimir()
        Dim ImpresoraZebra As clsImpresoraZebra
        ImpresoraZebra = New clsImpresoraZebra
        If Not lblErrorUbic.Visible Then
            ImpresoraZebra.ImprimirUbic_CodBarras(txtUbicacion.txtCompo_0.Text.Trim, txtUbicacion.txtCompo_1.Text.Trim, txtUbicacion.txtCompo_2.Text.Trim, txtUbicacion.txtCompo_3.Text.Trim, txtUbicacion.txtCompo_4.Text.Trim)
            txtUbicacion.txtCompo_0.Text = String.Empty
            txtUbicacion.txtCompo_1.Text = String.Empty
            txtUbicacion.txtCompo_2.Text = String.Empty
            txtUbicacion.txtCompo_3.Text = String.Empty
            txtUbicacion.txtCompo_4.Text = String.Empty
        End If
        txtUbicacion.txtCompo_0.Focus()
    End Sub

    ''' <summary>
    ''' Escape or 0 closes the form, and 5, 6 and 7 do nothing. Every key is marked handled.
    ''' </summary>
    Private Sub ProcesaTeclado(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown

        Select Case e.KeyCode
            Case Keys.Escape, Keys.D0
                cmdSalir_Click(sender, e)
            Case Keys.D5
            Case Keys.D6
            Case Keys.D7
        End Select
        e.Handled = True

    End Sub


    ''' <summary>
    ''' Fills the fields without checking them again, so printing afterwards uses the label state
    ''' left by the last check.
    ''' </summary>
    Private Sub lstUbicaciones_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstUbicaciones.SelectedIndexChanged
        Try
            setUbicacion(lstUbicaciones.Text)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Prints the current fields using the last check's result.
    ''' </summary>
    Private Sub btnImprimir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnImprimir.Click
        Imprimir()
    End Sub

    ''' <summary>
    ''' Highlights the article code field while it has focus, and LostFocus restores white.
    ''' </summary>
    Private Sub txtArtCodigo_GotFocus1(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtArtCodigo.GotFocus
        txtArtCodigo.BackColor = Color.Yellow
    End Sub

    Private Sub txtArtCodigo_LostFocus1(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtArtCodigo.LostFocus
        txtArtCodigo.BackColor = Color.White
    End Sub
End Class
