' A menu form that opens further screens from seven options, chosen by button click, number keys 1
' to 7, or Enter on a focused button. On load it reads the company settings once through the
' shared connection conAlrivanM to cache ControlArticuloProv. That flag is passed on to the option
' forms for liquidation and survey templates. Each child form is shown modally and disposed once
' it closes. The location-movement option checks the inventory warehouse settings on every click
' before opening its form. Back shows the parent menu held since construction.
Imports System.Data.SQLite

Public Class frmMenu_3

    ''' <summary>
    ''' Parent menu passed to the constructor; cmdAtras_Click shows it again.
    ''' </summary>
    Private frmM2 As frmMenu_2
    ''' <summary>
    ''' Filled in Load from the first Empresas row and copied into the option forms for liquidation
    ''' and survey templates.
    ''' </summary>
    Public ControlArticuloProv As Boolean
    ''' <summary>
    ''' Set in cmdMovUbicaciones_Click from the warehouse linked to the company's inventory
    ''' warehouse.
    ''' </summary>
    Private ControlUbicaciones As Boolean

    Public Sub New(ByVal frmParen As frmMenu_2)
        MyBase.New()

        'El Diseñador de Windows Forms requiere esta llamada.
        InitializeComponent()

        frmM2 = frmParen
    End Sub 'New

    Private Sub frmMenu_3_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing

    End Sub

    Private Sub frmPrincipal_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim sqlComm As SQLiteCommand = Nothing
        Dim sqlRead As SQLiteDataReader = Nothing

        Me.BringToFront()

        'Abro la base de datos principal
        OpenDatabase()
        ' The query runs only if OpenDatabase left the connection open, but CloseDatabase is
        ' called on both paths.
        If conAlrivanM.State = ConnectionState.Open Then
            'Averiguo si tiene control de articulos por proveedor
            Try
                sqlComm = New SQLiteCommand("SELECT * FROM Empresas", conAlrivanM)
                sqlRead = sqlComm.ExecuteReader

                ' Only the first row is read; with no rows the flag keeps its default False.
                If sqlRead.Read Then
                    ControlArticuloProv = CType(sqlRead("TER_ControlArticulosProv"), Boolean)
                End If
            Catch sqlEx As SQLiteException
                ' A database error leaves the form running with product-per-supplier control off.
                ControlArticuloProv = False
            Finally
                If sqlRead IsNot Nothing Then
                    sqlRead.Close()
                    sqlRead.Dispose()
                End If
            End Try
        End If

        CloseDatabase()
    End Sub

    Private Sub txtCaption_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCaption.GotFocus
        ' Para seguridad que no ejecuta la opcion menu
        cmdAtras.Focus()
    End Sub

    Private Sub ProcesaTeclado(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles _
        MyBase.KeyDown, cmdAtras.KeyDown, cmdLiquidacion.KeyDown, cmdSondeosPlantillas.KeyDown, cmdPrefactura.KeyDown, _
        cmdOtros.KeyDown, cmdComprobacionStock.KeyDown, cmdMovUbicaciones.KeyDown, txtCaption.KeyDown

        ' Digit keys map to the buttons in menu order, so D1 is Back and D7 is Others; any other
        ' key is ignored.
        Select Case e.KeyCode
            Case Keys.D1
                cmdAtras_Click(sender, e)
            Case Keys.D2
                cmdLiquidacion_Click(sender, e)
            Case Keys.D3
                cmdSondeosPlantillas_Click(sender, e)
            Case Keys.D4
                cmdPrefactura_Click(sender, e)
            Case Keys.D5
                cmdMovUbicaciones_Click(sender, e)
            Case Keys.D6
                cmdComprobacionStock_Click(sender, e)
            Case Keys.D7
                cmdOtros_Click(sender, e)
        End Select
    End Sub

    Private Sub ProcesarEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles _
        MyBase.KeyPress, cmdAtras.KeyPress, cmdLiquidacion.KeyPress, cmdSondeosPlantillas.KeyPress, cmdPrefactura.KeyPress, cmdComprobacionStock.KeyPress

        If e.KeyChar = ChrW(Keys.Enter) Then
            ' The sender is cast to Button and its Tag must hold the option digit, for example Tag
            ' 4 gives 4 + 48 = 52, which is Keys.D4 and opens the pre-invoice menu.
            ProcesaTeclado(sender, New System.Windows.Forms.KeyEventArgs(CType(CInt(CType(sender, Button).Tag) + 48, Keys)))
        End If
    End Sub

    Private Sub cmdLiquidacion_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdLiquidacion.Click
        Dim frmM As New frmMenu_Opciones

        frmM.ModoOperacion = clsLorvaLia.TipoOpcion.Liquidacion
        frmM.ControlArticuloProv = ControlArticuloProv
        frmM.ShowDialog()
        frmM.Dispose()
        frmM = Nothing
    End Sub

    Private Sub cmdComprobacionStock_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdComprobacionStock.Click
        Dim frmC As New frmComprobacionStock

        frmC.ShowDialog()
        frmC.Dispose()
        frmC = Nothing
    End Sub

    Private Sub cmdOtros_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOtros.Click
        Dim frmM As New frmMenu_Otros

        frmM.ShowDialog()
        frmM.Dispose()
        frmM = Nothing
    End Sub

    Private Sub cmdSondeosPlantillas_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdSondeosPlantillas.Click
        Dim frmM As New frmMenu_Opciones

        frmM.ModoOperacion = clsLorvaLia.TipoOpcion.SondeosPlantillas
        frmM.ControlArticuloProv = ControlArticuloProv
        frmM.ShowDialog()
        frmM.Dispose()
        frmM = Nothing
    End Sub

    ''' <summary>
    ''' Only shows the parent; this form is neither hidden nor closed here.
    ''' </summary>
    Private Sub cmdAtras_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAtras.Click
        'Retorno
        Me.frmM2.Show()
    End Sub

    Private Sub cmdMovUbicaciones_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdMovUbicaciones.Click
        Dim frmM As New frmMovUbicaciones_1
        Dim sqlComm As SQLiteCommand = Nothing
        Dim sqlRead As SQLiteDataReader = Nothing

        'Abro la base de datos principal
        OpenDatabase()
        If conAlrivanM.State = ConnectionState.Open Then
            'Averiguo si tiene control de ubicaciones
            Try
                ' The LEFT JOIN keeps the company row even when no warehouse matches, leaving
                ' ControlUbicacion null.
                sqlComm = New SQLiteCommand("SELECT a.ControlUbicacion, e.* FROM Empresas e " & _
                    "LEFT JOIN Almacenes a ON a.Codigo = e.Almacen_Inventario", conAlrivanM)
                sqlRead = sqlComm.ExecuteReader

                If sqlRead.Read Then
                    ' A code of zero or less skips the check, so the flag keeps whatever value it
                    ' already had.
                    If CType(sqlRead("Almacen_Inventario"), Integer) > 0 Then
                        ' The DBNull test is needed because of the LEFT JOIN; a null counts as no
                        ' location control.
                        ControlUbicaciones = Not IsDBNull(sqlRead("ControlUbicacion")) AndAlso CType(sqlRead("ControlUbicacion"), Boolean)
                    End If
                End If
            Catch sqlEx As SQLiteException
                ' No hacemos nada
            Finally
                If sqlRead IsNot Nothing Then
                    sqlRead.Close()
                    sqlRead.Dispose()
                End If
            End Try
        End If

        CloseDatabase()

        ' The form was created before the check, so it is disposed on both branches.
        If Not ControlUbicaciones Then
            MsgBox("El almacén actual no tiene control de ubicación.", MsgBoxStyle.Exclamation, "LorvaLia.NET")
            frmM.Dispose()
            frmM = Nothing
        Else
            frmM.ShowDialog()
            frmM.Dispose()
            frmM = Nothing
        End If
    End Sub

    Private Sub cmdPrefactura_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdPrefactura.Click
        Dim frmM As New frmMenu_Opciones

        ' Unlike the other two option modes, no ControlArticuloProv value is passed here.
        frmM.ModoOperacion = clsLorvaLia.TipoOpcion.Prefactura
        frmM.ShowDialog()
        frmM.Dispose()
        frmM = Nothing
    End Sub

End Class
