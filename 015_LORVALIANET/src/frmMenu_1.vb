' Main menu form that opens each work area as a modal dialog and reads company settings once at
' load. Most buttons open frmMenu_Opciones with a different ModoOperacion, and each dialog is
' disposed as soon as it closes. At load, the form opens the shared SQLite connection, reads the
' first Empresas row with its inventory warehouse, and sets ControlArticuloProv and
' ControlUbicaciones. It then closes the connection and starts tmrCheck. Digit keys 1 to 7 act as
' shortcuts for the buttons, and Enter on a button is turned into the digit stored in its Tag.
Option Explicit On 

Partial Public Class frmMenu_1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Built once with this form as its argument and reused by each cmdMas click, so it is shown
    ''' non-modally rather than recreated; it is disposed in the Closing handler.
    ''' </summary>
    Private frmM2 As New frmMenu_2(Me)
    ''' <summary>
    ''' Filled from TER_ControlArticulosProv at load and passed only to the Entradas dialog.
    ''' </summary>
    Public ControlArticuloProv As Boolean
    Dim ControlUbicaciones As Boolean

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Private Sub cmdEntradas_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdEntradas.Click
        Dim frmM As New frmMenu_Opciones
        frmM.ModoOperacion = LorvaLia.NET.clsLorvaLia.TipoOpcion.Entrada
        frmM.ControlArticuloProv = ControlArticuloProv
        frmM.ShowDialog()
        ' A form shown with ShowDialog is not disposed when it closes, so it is disposed here
        ' explicitly.
        frmM.Dispose()
        frmM = Nothing
    End Sub

    Private Sub cmdArticulos_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdArticulos.Click
        Dim frmM As New frmArticulos()
        frmM.ShowDialog()
        frmM.Dispose()
        frmM = Nothing
    End Sub

    Private Sub cmdInventario_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdInventario.Click
        Dim frmM As New frmMenu_Opciones
        frmM.ModoOperacion = LorvaLia.NET.clsLorvaLia.TipoOpcion.Inventario
        frmM.ShowDialog()
        frmM.Dispose()
        frmM = Nothing
    End Sub

    Private Sub cmdEtiquetas_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdEtiquetas.Click
        Dim frmM As New frmMenu_Opciones
        frmM.ModoOperacion = LorvaLia.NET.clsLorvaLia.TipoOpcion.Etiqueta
        frmM.ShowDialog()
        frmM.Dispose()
        frmM = Nothing
    End Sub

    Private Sub cmdTraspasos_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdTraspasos.Click
        Dim frmM As New frmMenu_Opciones
        frmM.ModoOperacion = LorvaLia.NET.clsLorvaLia.TipoOpcion.Traspaso
        frmM.ShowDialog()
        frmM.Dispose()
        frmM = Nothing
    End Sub

    Private Sub cmdPedidos_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdPedidos.Click
        Dim frmM As New frmMenu_Pedidos
        frmM.ShowDialog()
        frmM.Dispose()
        frmM = Nothing
    End Sub

    Private Sub frmMenu_1_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        frmM2.Dispose()
        frmM2 = Nothing
    End Sub

    Private Sub frmPrincipal_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim com As System.Data.SQLite.SQLiteCommand = Nothing
        Dim reader As System.Data.SQLite.SQLiteDataReader = Nothing

        txtCaption.Text = "LorvaLia.NET"

        Me.BringToFront()
        Call OpenDatabase()

        Try
        If conAlrivanM.State = ConnectionState.Open Then
            Try
                ControlUbicaciones = False

                com = New System.Data.SQLite.SQLiteCommand("SELECT e.*, a.ControlUbicacion " & _
                                                            "FROM Empresas e " & _
                                                                "LEFT JOIN Almacenes a ON a.Codigo = e.Almacen_Inventario", conAlrivanM)
                reader = com.ExecuteReader()

                ' Only the first row returned is used; with no rows both flags keep their
                ' defaults.
                If reader.Read() Then
                    ControlArticuloProv = reader("TER_ControlArticulosProv")
                    ' The LEFT JOIN gives a null ControlUbicacion when no warehouse matches. The
                    ' flag is therefore taken only when both values are present and the warehouse
                    ' code is above zero; otherwise it stays False.
                    If reader("Almacen_Inventario") IsNot DBNull.Value AndAlso reader("ControlUbicacion") IsNot DBNull.Value AndAlso CInt(reader("Almacen_Inventario")) > 0 Then ControlUbicaciones = reader("ControlUbicacion")
                End If
            Catch ex As System.Data.SQLite.SQLiteException
                ' If the query fails, article-by-supplier control falls back to off.
                ControlArticuloProv = False
            Finally
                If reader IsNot Nothing Then
                    reader.Close()
                    reader.Dispose()
                End If
                If com IsNot Nothing Then com.Dispose()
            End Try
        End If

        Finally
        ' This runs even if the settings read throws, so the connection is always closed and the
        ' timer always starts after loading.
        Call CloseDatabase()
        tmrCheck.Enabled = True
        End Try

    End Sub

    Private Sub cmdMas_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdMas.Click
        frmM2.Show()
    End Sub

    Private Sub txtCaption_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCaption.GotFocus
        ' Focus is passed on so the caption box never keeps the cursor.
        cmdEntradas.Focus()
    End Sub

    ''' <summary>
    ''' Shared by the form and every button, so the digit shortcuts work whichever control has
    ''' focus.
    ''' </summary>
    Private Sub ProcesaTeclado(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown, cmdArticulos.KeyDown, cmdEntradas.KeyDown, cmdEtiquetas.KeyDown, cmdInventario.KeyDown, cmdPedidos.KeyDown, cmdTraspasos.KeyDown, cmdMas.KeyDown, txtCaption.KeyDown
        Select Case e.KeyCode
            Case Keys.D1
                cmdEntradas_Click(sender, e)

            Case Keys.D2
                cmdInventario_Click(sender, e)

            Case Keys.D3
                cmdPedidos_Click(sender, e)

            Case Keys.D4
                cmdEtiquetas_Click(sender, e)

            Case Keys.D5
                cmdTraspasos_Click(sender, e)

            Case Keys.D6
                cmdArticulos_Click(sender, e)

            Case Keys.D7
                cmdMas_Click(sender, e)

        End Select
    End Sub

    Private Sub ProcesarEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress, cmdArticulos.KeyPress, cmdEntradas.KeyPress, cmdEtiquetas.KeyPress, cmdInventario.KeyPress, cmdPedidos.KeyPress, cmdTraspasos.KeyPress, cmdMas.KeyPress
        If e.KeyChar = ChrW(Keys.Enter) Then
            ' Adding 48 turns the Tag digit into the matching Keys.D value, since Keys.D0 is 48.
            ' For example, Tag 3 gives 51, which is Keys.D3 and opens Pedidos.
            Call ProcesaTeclado(sender, New System.Windows.Forms.KeyEventArgs(CInt(CType(sender, System.Windows.Forms.Button).Tag) + 48))
        End If
    End Sub

    Private Sub tmrCheck_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrCheck.Tick
        ' Each tick calls CheckRestarDevice; ticks begin only after the load handler has finished.
        CheckRestarDevice()
    End Sub
End Class
