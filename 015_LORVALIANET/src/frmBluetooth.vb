' Drives the handheld's Bluetooth radio from a settings form through the imported device API. The
' constructor runs initApp, which starts the stack, mirrors the radio state in the EnableBT
' checkbox and fills the paired list. Discovery caches the found devices in the same order as the
' BtDiscoverList rows, and pairing uses the selected row index to pick one of them. Unpairing
' reads the pairs arrays the same way, matching BtPairList rows. Closing the form calls
' BtTerminate to end the session that initApp began.
Imports Velrara.API.Device


Public Class frmBluetooth

    Public Sub New()
        MyBase.New()
        InitializeComponent()
        If (GetOSType2() = OSType.WinCE) Then
            Me.MinimizeBox = False
            Me.ResumeLayout(False)

        End If
        initApp()
    End Sub

    ''' <summary>
    ''' COM port number passed to BtCreateSerialPairing and shown to the user, so a pairing reports
    ''' "COM2:".
    ''' </summary>
    Const port As Integer = 2
    Public address(12) As Char
    ''' <summary>
    ''' Replaced by UpdatePairingInfo; its Name and AddrStr arrays line up index for index with
    ''' BtPairList rows.
    ''' </summary>
    Dim pairs As New BTPair
    ''' <summary>
    ''' Stays Nothing until a discovery runs; row i of BtDiscoverList describes devices(i).
    ''' </summary>
    Dim devices As BTDevice()
    Private Shared _continue As Boolean
    Dim macAddress As String


    Private Sub initApp()
        ' inicialization
        If Not BtInitialize() Then
            MessageBox.Show("Error al inicializar el Bluetooth del capturador!")
        End If

        '  Check status of bluetooth subsystem
        Dim status As Boolean = False
        If Not BtStatus(status) Then
            MessageBox.Show("Error al obtener el estado del Bluetooth del capturador!")
        End If
        ' If this changes the box's state, CheckStateChanged fires and calls BtEnable with the
        ' status just read.
        If status = True Then
            EnableBT.CheckState = CheckState.Checked
        Else
            EnableBT.CheckState = CheckState.Unchecked
        End If
        UpdatePairingInfo()
    End Sub


    Private Sub EnableBT_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles EnableBT.CheckStateChanged
        Dim enable As Boolean = False
        Dim result As Boolean = False
        enable = False
        ' The checkbox state after the user's click decides whether the radio is turned on or off.
        If EnableBT.Checked Then enable = True
        Cursor.Current = Cursors.WaitCursor
        result = BtEnable(enable)
        Cursor.Current = Cursors.Default
        If Not result Then
            MessageBox.Show("Error con la señal de Bluetooth del capturador")
        End If
    End Sub

    Private Sub btnBTDiscover_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBTDiscover.Click
        Dim status As Boolean
        ' A failed status query is treated like a radio that is off, so the button does nothing.
        If Not BtStatus(status) Then
            status = False
        End If
        If status = True Then

            ' Clear removes the columns as well as the items, so both headers are added again.
            BtDiscoverList.Clear()
            BtDiscoverList.Columns.Add(columnHeader3)
            BtDiscoverList.Columns.Add(columnHeader4)
            Cursor.Current = Cursors.WaitCursor
            devices = BtDiscoverSerialDevices()
            Cursor.Current = Cursors.Default

            If devices Is Nothing Then
                MessageBox.Show("Error en la búsqueda de dispositivos")
            Else
                Dim listitems(1) As String
                Dim i As Integer
                For i = 0 To devices.Length - 1
                    listitems(0) = devices(i).Name
                    listitems(1) = devices(i).AddrStr
                    BtDiscoverList.Items.Add(New ListViewItem(listitems))

                Next
            End If

        End If
    End Sub

    Private Sub btnPair_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPair.Click
        Dim status As Boolean
        Dim selIndexes As ListView.SelectedIndexCollection
        Dim selIndex As Integer
        If Not BtStatus(status) Then
            status = False
        End If
        If status = True Then
            selIndexes = BtDiscoverList.SelectedIndices
            If (selIndexes.Count > 0 AndAlso Not devices Is Nothing) Then
                ' Only the first selected row is used; the bounds check keeps a stale selection
                ' from indexing past the devices array.
                selIndex = selIndexes.Item(0)
                If selIndex >= 0 AndAlso selIndex < devices.Length Then
                    If Not BtCreateSerialPairing(devices(selIndex).AddrStr.ToCharArray(), port) Then
                        MessageBox.Show("Error al enlazar la impresora.")
                    Else
                        MessageBox.Show("Impresora conectada al puerto COM" + port.ToString() + ":.")
                    End If
                End If
                ' Refreshing shows the new pairing and disables btnPair once a pairing exists.
                UpdatePairingInfo()
            End If
        End If
    End Sub

    Private Sub UnPair_Click_1(ByVal sender As Object, ByVal e As System.EventArgs) Handles UnPair.Click
        Dim status As Boolean
        Dim selIndexes As ListView.SelectedIndexCollection
        Dim selIndex As Integer
        If Not BtStatus(status) Then
            status = False
        End If
        If status = True Then
            selIndexes = BtPairList.SelectedIndices
            ' Row indexes map into pairs.AddrStr, which UpdatePairingInfo filled in the same order
            ' as the list.
            If selIndexes.Count > 0 AndAlso Not pairs Is Nothing Then
                selIndex = selIndexes.Item(0)
                If selIndex >= 0 AndAlso selIndex < pairs.AddrStr.Length Then
                    If Not BtClearSerialPairing(pairs.AddrStr(selIndex).ToCharArray()) Then
                        MessageBox.Show("Error al liberar la impresora.")
                    End If
                End If
                UpdatePairingInfo()
            End If
        End If
    End Sub


    Private Sub frmBluetooth_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' Closes the Bluetooth session opened by BtInitialize in initApp.
        BtTerminate()

    End Sub

    Private Sub UpdatePairingInfo()
        Dim numpairs As Int32 = BtGetPairingCount()
        Dim listitems(1) As String
        Dim i As Int32

        BtPairList.Clear()
        BtPairList.Columns.Add(columnHeader1)
        BtPairList.Columns.Add(columnHeader2)


        numpairs = BtGetPairingCount()
        ' The count is passed in so the returned Name and AddrStr arrays hold that many entries
        ' for the loop below.
        pairs = BtGetPairingInfo(numpairs)
        For i = 0 To numpairs - 1
            listitems(0) = pairs.Name(i)
            listitems(1) = pairs.AddrStr(i)
            BtPairList.Items.Add(New ListViewItem(listitems))

        Next
        ' Pairing is offered only when none exist: with one pairing listed the button stays
        ' disabled until it is removed.
        If numpairs > 0 Then
            btnPair.Enabled = False
        Else
            btnPair.Enabled = True
        End If

    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Me.Close()
    End Sub
End Class
