' Starts the handheld application and holds the state its forms share. Main clears leftover files,
' checks the battery, writes a device info file, removes old database and runtime files, sets up
' the barcode decoder, creates or updates the local SQLite database, and then runs the first menu
' form until its message loop ends. The two connections and the unit arrays are module-wide: Main
' creates both connections, OpenDatabase opens them on demand and loads units from the master
' file, and Salir closes everything and exits. Helpers play feedback sounds, set the clock from a
' file and react to marker files ending in .del.
Imports System.Runtime.InteropServices

Module modMain
    'Atributos
    <StructLayout(LayoutKind.Sequential)> _
    Private Structure SYSTEMTIME
        ''' <summary>
        ''' Sequential layout keeps these eight 16-bit fields in declaration order, which is the
        ''' order SetLocalTime reads them in, so the fields must not be reordered.
        ''' </summary>
        Public year As Short
        Public month As Short
        Public dayOfWeek As Short
        Public day As Short
        Public hour As Short
        Public minute As Short
        Public second As Short
        Public milliseconds As Short
    End Structure

    'Metodos API
    <DllImport("coredll.dll", EntryPoint:="PlaySoundW")> _
    Private Function PlaySoundW(ByVal File As String, ByVal hMod As Integer, ByVal Flag As Integer) As Boolean
    End Function
    <DllImport("coredll.dll", EntryPoint:="SetForegroundWindow")> _
    Public Function SetForegroundWindow(ByVal hWnd As IntPtr) As Boolean
    End Function
    <DllImport("coredll.dll", EntryPoint:="FindWindow")> _
    Public Function FindWindow(ByVal lpClassName As String, ByVal lpWindowName As String) As IntPtr
    End Function
    ''' <summary>
    ''' ByRef hands the native call a pointer to the structure filled in by CheckTime.
    ''' </summary>
    Private Declare Function SetLocalTime Lib "coredll.dll" ( _
    ByRef time As SYSTEMTIME) As Boolean

    ''' <summary>
    ''' Connection to LorvaLia.db3. Main creates it, so callers of OpenDatabase and CloseDatabase
    ''' can assume it is not Nothing until Salir clears it.
    ''' </summary>
    Public conAlrivan As Alrivan.SQLite.SQLite
    ''' <summary>
    ''' Connection to the master file AlrivanMST.db3. It stays closed until OpenDatabase finds that
    ''' file.
    ''' </summary>
    Public conAlrivanM As Alrivan.SQLite.SQLite
    ''' <summary>
    ''' Parallel to UMNombre: the same index gives the code and the name of one unit row from the
    ''' master database.
    ''' </summary>
    Public UMCodigo() As Int32
    Public UMNombre() As String
    Public frmM1 As frmMenu_1
    Public frmM2 As frmMenu_2
    Public AppPath As String

    Public Sub Main()
        Try
            ' The Try discards any error here, such as a missing folder, so startup goes on even
            ' when this cleanup fails.
            DeleteOldFiles()
        Catch ex As Exception

        End Try

        AppPath = System.IO.Path.GetDirectoryName(Reflection.Assembly.GetExecutingAssembly.GetName.CodeBase)
        Dim dirs() As String = AppPath.Split("\"c)
        ' CodeBase starts with a backslash here, so dirs(0) is empty and dirs(1) is the first
        ' folder. For example, "\FlashFX Disk\Alrivan\LorvaLia.NET" gives AppPath = "FlashFX
        ' Disk", not the full directory.
        AppPath = dirs(1)
        dirs = Nothing

        ' A false result means the battery is low and Salir has already been called, so none of
        ' the startup below runs.
        If CheckBateria(True) = True Then

            ' False turns off appending, so each start replaces model.txt with the model line and
            ' the OS version line.
            With New IO.StreamWriter("\FlashFX Disk\Alrivan\model.txt", False)
                .WriteLine("PSC Falcon 4410")
                .WriteLine(Environment.OSVersion.ToString)
                .Close()
            End With
            ' Clears text files, old .sdf databases and runtime DLLs from earlier installs. Each
            ' file is deleted only when it exists, so a missing one is not an error.
            If IO.File.Exists("\FlashFX Disk\Alrivan\LorvaLia.NET\Articulos.txt") Then IO.File.Delete("\FlashFX Disk\Alrivan\LorvaLia.NET\Articulos.txt")
            If IO.File.Exists("\FlashFX Disk\Alrivan\LorvaLia.NET\Articulos_CBarras.txt") Then IO.File.Delete("\FlashFX Disk\Alrivan\LorvaLia.NET\Articulos_CBarras.txt")
            If IO.File.Exists("\FlashFX Disk\Alrivan\LorvaLia.NET\Almacenes.txt") Then IO.File.Delete("\FlashFX Disk\Alrivan\LorvaLia.NET\Almacenes.txt")
            If IO.File.Exists("\FlashFX Disk\Alrivan\LorvaLia.NET\Empresas.txt") Then IO.File.Delete("\FlashFX Disk\Alrivan\LorvaLia.NET\Empresas.txt")
            If IO.File.Exists("\FlashFX Disk\Alrivan\LorvaLia.NET\Proveedores.txt") Then IO.File.Delete("\FlashFX Disk\Alrivan\LorvaLia.NET\Proveedores.txt")
            If IO.File.Exists("\FlashFX Disk\Alrivan\LorvaLia.NET\Unidades_Medida.txt") Then IO.File.Delete("\FlashFX Disk\Alrivan\LorvaLia.NET\Unidades_Medida.txt")
            If IO.File.Exists("\FlashFX Disk\Alrivan\LorvaLia.sdf") Then IO.File.Delete("\FlashFX Disk\Alrivan\LorvaLia.sdf")
            If IO.File.Exists("\FlashFX Disk\Alrivan\AlrivanMST.sdf") Then IO.File.Delete("\FlashFX Disk\Alrivan\AlrivanMST.sdf")
            If IO.File.Exists("\FlashFX Disk\Alrivan\LorvaLia.NET\sqlceer35ES.dll") Then IO.File.Delete("\FlashFX Disk\Alrivan\LorvaLia.NET\sqlceer35ES.dll")
            If IO.File.Exists("\FlashFX Disk\Alrivan\LorvaLia.NET\sqlceme35.dll") Then IO.File.Delete("\FlashFX Disk\Alrivan\LorvaLia.NET\sqlceme35.dll")
            If IO.File.Exists("\FlashFX Disk\Alrivan\LorvaLia.NET\sqlceqp35.dll") Then IO.File.Delete("\FlashFX Disk\Alrivan\LorvaLia.NET\sqlceqp35.dll")
            If IO.File.Exists("\FlashFX Disk\Alrivan\LorvaLia.NET\sqlcese35.dll") Then IO.File.Delete("\FlashFX Disk\Alrivan\LorvaLia.NET\sqlcese35.dll")
            If IO.File.Exists("\FlashFX Disk\Alrivan\LorvaLia.NET\System.Data.SqlServerCe.dll") Then IO.File.Delete("\FlashFX Disk\Alrivan\LorvaLia.NET\System.Data.SqlServerCe.dll")

            Dim dcd As Terminal.API.DcdAPI
            Dim scansett As Terminal.API.Param

            Try
                ' The Catch is empty, so if any call throws, the settings after it are skipped and
                ' startup still goes on.
                dcd = New Terminal.API.DcdAPI
                ' Turns the beeper volume to 0. Read feedback comes from the WAV files that the
                ' Sonido methods play.
                Terminal.API.DcdAPI.SetParam(Terminal.API.Param.BEEPER_VOLUME, 0)
                Terminal.API.DcdAPI.SetParam(Terminal.API.Param.CODABAR_ENABLE, 0)
                ' Among the symbologies set here, only Code 128, EAN-13, EAN-8, UPC-A and UPC-E0
                ' are enabled. Their check and system digits are sent with the data, and label
                ' prefix, suffix and separator are turned off.
                Terminal.API.DcdAPI.SetParam(Terminal.API.Param.CODE128_ENABLE, 1)
                Terminal.API.DcdAPI.SetParam(Terminal.API.Param.CODE39_ENABLE, 0)
                Terminal.API.DcdAPI.SetParam(Terminal.API.Param.CODE93_ENABLE, 0)
                Terminal.API.DcdAPI.SetParam(Terminal.API.Param.COMPOSITE_ENABLE, 0)
                Terminal.API.DcdAPI.SetParam(Terminal.API.Param.DATAMATRIX_ENABLE, 0)
                Terminal.API.DcdAPI.SetParam(Terminal.API.Param.EAN13_ENABLE, 1)
                Terminal.API.DcdAPI.SetParam(Terminal.API.Param.EAN13_SEND_CHECK, 1)
                Terminal.API.DcdAPI.SetParam(Terminal.API.Param.EAN13_SEND_SYS, 1)
                Terminal.API.DcdAPI.SetParam(Terminal.API.Param.EAN8_ENABLE, 1)
                Terminal.API.DcdAPI.SetParam(Terminal.API.Param.EAN8_SEND_CHECK, 1)
                Terminal.API.DcdAPI.SetParam(Terminal.API.Param.I25_ENABLE, 0)
                Terminal.API.DcdAPI.SetParam(Terminal.API.Param.IMAGER_AIM_ENABLE, 0)
                Terminal.API.DcdAPI.SetParam(Terminal.API.Param.LABEL_PREFIX, 0)
                Terminal.API.DcdAPI.SetParam(Terminal.API.Param.LABEL_PROG_ENABLE, 0)
                Terminal.API.DcdAPI.SetParam(Terminal.API.Param.LABEL_SEPARATOR, 0)
                Terminal.API.DcdAPI.SetParam(Terminal.API.Param.LABEL_SUFFIX, 0)
                Terminal.API.DcdAPI.SetParam(Terminal.API.Param.M25_ENABLE, 0)
                Terminal.API.DcdAPI.SetParam(Terminal.API.Param.MAXICODE_ENABLE, 0)
                Terminal.API.DcdAPI.SetParam(Terminal.API.Param.MICROPDF417_ENABLE, 0)
                Terminal.API.DcdAPI.SetParam(Terminal.API.Param.MSI_ENABLE, 0)
                Terminal.API.DcdAPI.SetParam(Terminal.API.Param.OCR_ENABLE_CHECK, 0)
                Terminal.API.DcdAPI.SetParam(Terminal.API.Param.PDF417_ENABLE, 0)
                Terminal.API.DcdAPI.SetParam(Terminal.API.Param.PHARMA39_ENABLE, 0)
                Terminal.API.DcdAPI.SetParam(Terminal.API.Param.QRCODE_ENABLE, 0)
                Terminal.API.DcdAPI.SetParam(Terminal.API.Param.QRCODE_ENABLE, 0)
                Terminal.API.DcdAPI.SetParam(Terminal.API.Param.RFID_CLASS0_ENABLE, 0)
                Terminal.API.DcdAPI.SetParam(Terminal.API.Param.RFID_CLASS1_ENABLE, 0)
                Terminal.API.DcdAPI.SetParam(Terminal.API.Param.RSS14_ENABLE, 0)
                Terminal.API.DcdAPI.SetParam(Terminal.API.Param.RSS_LIMIT_ENABLE, 0)
                Terminal.API.DcdAPI.SetParam(Terminal.API.Param.S25_ENABLE, 0)
                Terminal.API.DcdAPI.SetParam(Terminal.API.Param.TRIOPTIC_ENABLE, 0)
                Terminal.API.DcdAPI.SetParam(Terminal.API.Param.UPCA_ENABLE, 1)
                Terminal.API.DcdAPI.SetParam(Terminal.API.Param.UPCA_SEND_CHECK, 1)
                Terminal.API.DcdAPI.SetParam(Terminal.API.Param.UPCA_SEND_SYS, 1)
                Terminal.API.DcdAPI.SetParam(Terminal.API.Param.UPCE0_ENABLE, 1)
                Terminal.API.DcdAPI.SetParam(Terminal.API.Param.UPCE_SEND_CHECK, 1)
                Terminal.API.DcdAPI.SetParam(Terminal.API.Param.UPCE_SEND_SYS, 1)

            Catch
            Finally
                scansett = Nothing
                dcd = Nothing
            End Try

            Try
                conAlrivan = New Alrivan.SQLite.SQLite

                ' With no database file, CrearDatabase builds it; otherwise UpdateDatabase runs on
                ' the existing file. In both cases conAlrivan is open only for that one call and
                ' is closed afterwards.
                If IO.File.Exists("\FlashFX Disk\Alrivan\LorvaLia.db3") = False Then
                    With New clsDataBase
                        conAlrivan.OpenDatabase("\FlashFX Disk\Alrivan\LorvaLia.db3")
                        .CrearDatabase()
                        conAlrivan.CloseDatabase()
                    End With
                Else
                    With New clsDataBase
                        conAlrivan.OpenDatabase("\FlashFX Disk\Alrivan\LorvaLia.db3")
                        .UpdateDatabase()
                        conAlrivan.CloseDatabase()
                    End With
                End If

                ' The master connection is only created here. OpenDatabase opens it later, and
                ' only if AlrivanMST.db3 exists.
                conAlrivanM = New Alrivan.SQLite.SQLite
                ' The file is checked again after creation. If it is still missing, the user is
                ' told and the application exits before any form is built.
                If IO.File.Exists("\FlashFX Disk\Alrivan\LorvaLia.db3") = True Then
                    frmM1 = New frmMenu_1
                    frmM2 = New frmMenu_2
                    ' Application.Run blocks until the frmM1 message loop ends. frmM2 is built
                    ' beforehand so that it already exists when it is used.
                    Application.Run(frmM1)
                Else
                    MsgBox("Base de datos no creada", MsgBoxStyle.Exclamation, "Main")
                    Application.Exit()
                End If
            Catch ex As Alrivan.SQLite.SQLiteException
                MsgBox(ex.Message, MsgBoxStyle.Critical, "Main")
                Application.Exit()
            End Try
        End If
    End Sub

    Public Sub Salir()
        ' Each object is checked for Nothing, so this can run at startup before the connections
        ' and forms exist, as it does from CheckBateria.
        If Not (conAlrivan Is Nothing) Then
            If conAlrivan.State = ConnectionState.Open Then conAlrivan.CloseDatabase()
            conAlrivan = Nothing
        End If
        If Not (conAlrivanM Is Nothing) Then
            If conAlrivanM.State = ConnectionState.Open Then conAlrivanM.CloseDatabase()
            conAlrivanM = Nothing
        End If
        If Not (frmM2 Is Nothing) Then
            frmM2.Close()
            frmM2.Dispose()
        End If
        If Not (frmM1 Is Nothing) Then
            frmM1.Close()
            frmM1.Dispose()
        End If
        Application.Exit()
    End Sub

    Public Sub SonidoLecturaOK()
        ' Plays a WAV file from the application folder and ignores the result. The same path
        ' pattern and flag serve all three feedback sounds.
        PlaySoundW("\FlashFX Disk\Alrivan\LorvaLia.NET\Ok.wav", 0, &H80)
    End Sub
    Public Sub SonidoLecturaError()
        PlaySoundW("\FlashFX Disk\Alrivan\LorvaLia.NET\Error.wav", 0, &H80)
    End Sub
    Public Sub SonidoNotifica()
        PlaySoundW("\FlashFX Disk\Alrivan\LorvaLia.NET\Notifica.wav", 0, &H80)
    End Sub

    ''' <summary>
    ''' Returns False only when the level reads from 0 to 9. In that case it also calls Salir, so
    ''' the application is shutting down. A negative reading means the measurement failed: the
    ''' warning is shown, but the result stays True. For example, 5 gives False, -1 gives True, and
    ''' 10 gives True.
    ''' </summary>
    Public Function CheckBateria(ByVal bolMsg As Boolean) As Boolean
        Dim blnRetorno As Boolean
        With New clsBattery
            Dim Bateria As Short
            blnRetorno = True
            Bateria = .Dev_Nivel
            If Bateria < 0 Then
                If bolMsg = True Then MsgBox("Error en Medición del Nivel de Bateria", MsgBoxStyle.Critical, "¡¡¡ Atención !!!")
            Else
                If Bateria < 10 Then
                    If bolMsg = True Then MsgBox("Nivel de Bateria muy Bajo", MsgBoxStyle.Critical, "¡¡¡ Atención !!!")
                    blnRetorno = False
                    Salir()
                End If
            End If
        End With

        Return blnRetorno

    End Function

    ''' <summary>
    ''' And evaluates both sides, so conAlrivanM and conAlrivan must already exist even when a
    ''' file is missing. Call this only after Main has created them. Units are reloaded only when
    ''' the master connection was closed.
    ''' </summary>
    Public Sub OpenDatabase()
        If IO.File.Exists("\FlashFX Disk\Alrivan\AlrivanMST.db3") = True And conAlrivanM.State = ConnectionState.Closed Then
            ' Units are reloaded only when this connection goes from closed to open, so UMCodigo
            ' and UMNombre keep the values from the first open for as long as it stays open.
            conAlrivanM.OpenDatabase("\FlashFX Disk\Alrivan\AlrivanMST.db3")
            CargarUnidadMedida()
        End If
        If IO.File.Exists("\FlashFX Disk\Alrivan\LorvaLia.db3") = True And conAlrivan.State = ConnectionState.Closed Then conAlrivan.OpenDatabase("\FlashFX Disk\Alrivan\LorvaLia.db3")
    End Sub
    Public Sub CloseDatabase()
        ' Neither connection is checked for Nothing, so this relies on Main having created both
        ' and on Salir not having run yet.
        If conAlrivanM.State = ConnectionState.Open Then conAlrivanM.CloseDatabase()
        If conAlrivan.State = ConnectionState.Open Then conAlrivan.CloseDatabase()
    End Sub

    Private Sub CargarUnidadMedida()
        Dim dtt As System.Data.DataTable
        Dim dtrUM As System.Data.DataRow

        ' Column 0 must hold the code, as an Int32, and column 1 the name, because the loop below
        ' reads them by position.
        dtt = conAlrivanM.ExecuteQuery("SELECT Codigo, Nombre FROM Unidades_Medida")

        Dim Cont As Int32 = 0
        ' The arrays start with one element. With no rows they stay that way, holding a single
        ' default entry: 0 and Nothing.
        ReDim UMCodigo(Cont)
        ReDim UMNombre(Cont)
        For Each dtrUM In dtt.Rows
            ' Each row grows both arrays to index Cont, so after three rows they have indexes 0 to
            ' 2.
            ReDim Preserve UMCodigo(Cont)
            ReDim Preserve UMNombre(Cont)
            UMCodigo(Cont) = dtrUM.Item(0)
            UMNombre(Cont) = dtrUM.Item(1)
            Cont += 1
        Next
    End Sub

    Public Sub CheckTime()
        If IO.File.Exists("\FlashFX Disk\Alrivan\LorvaLia.NET\time.txt") = True Then
            Dim str As System.IO.StreamReader
            Dim lpSystemTime As New SYSTEMTIME

            ' The file must hold six lines in this order: year, month, day, hour, minute, second.
            ' Day of week is fixed at 1, and milliseconds at 0.
            str = New System.IO.StreamReader("\FlashFX Disk\Alrivan\LorvaLia.NET\time.txt")
            lpSystemTime.year = CShort(str.ReadLine)
            lpSystemTime.month = CShort(str.ReadLine)
            lpSystemTime.dayOfWeek = 1
            lpSystemTime.day = CShort(str.ReadLine)
            lpSystemTime.hour = CShort(str.ReadLine)
            lpSystemTime.minute = CShort(str.ReadLine)
            lpSystemTime.second = CShort(str.ReadLine)
            lpSystemTime.milliseconds = 0

            SetLocalTime(lpSystemTime)
            str.Close()
            str = Nothing
            ' The file is deleted once the time is applied, so it sets the clock only once.
            IO.File.Delete("\FlashFX Disk\Alrivan\LorvaLia.NET\time.txt")
        End If

    End Sub

    Public Sub DeleteOldFiles()
        Dim strFI As String
        ' Deletes every *.del file, first in the data folder and then in the application folder.
        ' Marker files such as restart.del are removed this way on the next start.
        Dim Files() As String = IO.Directory.GetFiles("\FlashFX Disk\Alrivan\", "*.del")

        For Each strFI In Files
            IO.File.Delete(strFI)
        Next


        Files = IO.Directory.GetFiles("\FlashFX Disk\Alrivan\LorvaLia.NET\", "*.del")

        For Each strFI In Files
            IO.File.Delete(strFI)
        Next

        Files = Nothing

    End Sub

    Public Sub CheckRestarDevice()
        ' Finding restart.del is the signal to shut down through Salir. The marker stays where it
        ' is until DeleteOldFiles removes it at the next start.
        If IO.File.Exists("\FlashFX Disk\Alrivan\LorvaLia.NET\restart.del") = True Then
            GC.Collect()
            Salir()
        End If

    End Sub

End Module
