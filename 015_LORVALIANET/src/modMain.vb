' Starts the handheld application and holds the state and helpers its screens share. Main lets one
' copy run, using a named mutex and a search for the main window by title. It then works out
' AppPath, clears leftover files, checks the battery and, when serial.txt is present, the device
' licence. After that it records device details, prepares the SQLite database and runs the menu
' form. OpenDatabase, CloseDatabase, DevParametros and the file and sound helpers all assume Main
' has already set AppPath and created both connections, while Salir closes everything, releases
' the mutex and ends the process.
Option Strict On
Imports System.Windows.Forms
Imports System.Security.Cryptography
Imports System.IO
Imports System.Runtime.InteropServices
Module modMain
    Const ERROR_ALREADY_EXISTS As Long = 183
    ''' <summary>
    ''' Connection to the working database LorvaLia.db3; Main only creates it and sets its
    ''' connection string, and OpenDatabase is what opens it.
    ''' </summary>
    Public conAlrivan As System.Data.SQLite.SQLiteConnection
    ''' <summary>
    ''' Connection to AlrivanMST.db3, read by CargarUnidadMedida and DevParametros; it too is opened
    ''' only through OpenDatabase.
    ''' </summary>
    Public conAlrivanM As System.Data.SQLite.SQLiteConnection
    ''' <summary>
    ''' Parallel arrays filled by CargarUnidadMedida: index i of UMCodigo and index i of UMNombre
    ''' come from the same row of Unidades_Medida.
    ''' </summary>
    Public UMCodigo() As Integer
    Public UMNombre() As String
    ''' <summary>
    ''' Folder that holds the Alrivan folder, stored without a leading backslash on the device,
    ''' which is why most paths are built as "\" &amp; AppPath &amp; the rest.
    ''' </summary>
    Public AppPath As String
    ''' <summary>
    ''' Not assigned in this module, so it keeps IntPtr.Zero and stands for the value FindWindow
    ''' returns when no window matches.
    ''' </summary>
    Public ceroIntPtr As IntPtr

    ''' <summary>
    ''' Handle of the named mutex created in Main; Main's early exits and Salir release it.
    ''' </summary>
    Dim mutexHandle As IntPtr
    Private Declare Function PlaySoundW Lib "coredll.dll" Alias "PlaySoundW" (ByVal File As String, ByVal hMod As Int32, ByVal Flag As Int32) As Boolean
    Public Declare Function SetForegroundWindow Lib "coredll.dll" (ByVal hWnd As IntPtr) As Boolean
    ' The class name is always NULL; a String Nothing cannot be passed through Mono's Declare marshalling.
    Public Declare Function FindWindow Lib "coredll.dll" (ByVal lpClassName As IntPtr, ByVal lpWindowName As String) As IntPtr

    Public Declare Function CreateMutex Lib "coredll.dll" (ByVal Attr As IntPtr, ByVal Own As Boolean, ByVal Name As String) As IntPtr
    Public Declare Function ReleaseMutex Lib "coredll.dll" (ByVal hMutex As IntPtr) As Boolean

    ''' <summary>
    ''' Each failed check shows a message, releases the mutex and calls Application.Exit before Exit
    ''' Sub. AppPath must be known before any file is touched, and the database must exist before
    ''' the menu runs, which fixes the order of the steps.
    ''' </summary>
    Public Sub Main()

        Dim sha1 As New SHA1CryptoServiceProvider
        Dim strSerial As String
        Dim stringToHashBytes As Byte()
        Dim appName As String = System.Reflection.Assembly.GetExecutingAssembly().GetName().Name


        'Open the mutex with given name
        mutexHandle = CreateMutex(IntPtr.Zero, True, appName)
        Dim swLogFichero As StreamWriter
        'If function deosn't return error ALREADY_EXISTS
        'that means it is a premiere and no other instance
        'exists
        Dim getLastError As Long
        ' Reads the error code CreateMutex left behind; 183 means a mutex with this assembly's
        ' name already exists, so this copy stops without releasing anything.
        getLastError = Marshal.GetLastWin32Error()

        If getLastError = ERROR_ALREADY_EXISTS Then
            'Terminate our app
            Application.Exit()
        Else
            'Perform initializations for our first instance here
            Dim ptrWndALN As IntPtr
            ' Second guard: if a window with the main title already exists, it is brought to the
            ' front and this copy exits.
            ptrWndALN = FindWindow(Nothing, "LorvaLia.NET")
            If Not ptrWndALN.Equals(ceroIntPtr) Then
                SetForegroundWindow(ptrWndALN)
                ReleaseMutex(mutexHandle)
                Application.Exit()
            Else
                ' On the device CodeBase is a plain path; elsewhere it is a file:/// URL.
                AppPath = Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().GetName().CodeBase.Replace("file:///", "/"))
                ' Stops before anything is deleted or written when the derived folder does not
                ' exist.
                If Not Directory.Exists(AppPath) Then
                    MsgBox("No se ha podido localizar el App.Path", MsgBoxStyle.Critical, "¡ Atención !")
                    ReleaseMutex(mutexHandle)
                    Application.Exit()
                    Exit Sub
                End If
                ' Keeps the folder that holds Alrivan\LorvaLia.NET, and every later path puts "\"
                ' back in front of it. For example, "\Flash\Alrivan\LorvaLia.NET" gives "Flash";
                ' "/tmp/x/Alrivan/LorvaLia.NET" gives "/tmp/x", whose paths stay absolute.
                AppPath = Path.GetDirectoryName(Path.GetDirectoryName(AppPath)).TrimStart("\"c)
                ' Removes *.del markers first; any failure, such as a missing folder, is ignored
                ' so start-up continues.
                Try
                    ' File from old version is still on device so delete it.
                    DeleteOldFiles()
                Catch ex As Exception
                End Try
                ' Borramos el ficheron de Log de ftp.
                If File.Exists("\" & AppPath & "\Alrivan\LorvaLia.NET\ftp.log") Then File.Delete("\" & AppPath & "\Alrivan\LorvaLia.NET\ftp.log")
                ' With True the user sees a message; a level below 10 ends the process inside
                ' CheckBateria through Salir, so nothing after this runs.
                If CheckBateria(True) = True Then
                    If File.Exists(AppPath & "\Alrivan\LorvaLia.NET\serial.txt") = True Then
                        Dim d = New clsVelrara
                        ' The licence key is the SHA-1 of the device serial number taken as UTF-16
                        ' bytes, written out as hex by PrintHexBytes.
                        stringToHashBytes = System.Text.Encoding.Unicode.GetBytes(d.DevNSerie)
                        strSerial = PrintHexBytes(sha1.ComputeHash(stringToHashBytes))
                        d = Nothing
                        ' -------------------------------------------------------------------------
                        ' Si existe velrara.vor.dll generamos el fichero licencia.txt
                        ' -------------------------------------------------------------------------
                        Dim strLicencia As String
                        ' When velrara.vor.dll is present it acts as a one-time trigger:
                        ' licencia.txt is overwritten with this device's key and the trigger is
                        ' deleted, so later starts only compare.
                        If File.Exists("\" & AppPath & "\Alrivan\LorvaLia.NET\velrara.vor.dll") = True Then
                            swLogFichero = New StreamWriter(AppPath & "\Alrivan\LorvaLia.NET\licencia.txt", False)
                            swLogFichero.WriteLine(strSerial)
                            swLogFichero.Close()
                            swLogFichero = Nothing
                            File.Delete("\" & AppPath & "\Alrivan\LorvaLia.NET\velrara.vor.dll")
                        End If
                        ' -------------------------------------------------------------------------
                        ' Checkeamos si nuestro dispositivo está correctamente licenciado
                        ' -------------------------------------------------------------------------
                        strLicencia = String.Empty
                        If File.Exists(AppPath & "\Alrivan\LorvaLia.NET\licencia.txt") = True Then
                            With New StreamReader(AppPath & "\Alrivan\LorvaLia.NET\licencia.txt")
                                strLicencia = .ReadLine() : .Close()
                            End With
                        End If
                        ' -------------------------------------------------------------------------
                        ' Comparamos el serial del terminal con el del fichero licencia.txt
                        ' -------------------------------------------------------------------------
                        If strLicencia <> strSerial Then
                            MessageBox.Show("La información de licencia del terminal no es válida." & vbCrLf & "Contacte con Alrivan MIDATRO.", "LorvaLia.NET", MessageBoxButtons.OK, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button1)
                            ReleaseMutex(mutexHandle)
                            Application.Exit()
                            Exit Sub
                        End If
                    Else
                        Dim d = New clsVelrara : d.DevNSerie() : d = Nothing
                    End If


                    ' model.txt is rewritten on every start with three lines: the model name from
                    ' the device library, the OS version string and AppPath.
                    swLogFichero = New StreamWriter("\" & AppPath & "\Alrivan\model.txt", False)
                    Dim pda As Velrara.Device.Device
                    Dim Model As String

                    pda = New Velrara.Device.Device
                    Model = String.Empty
                    pda.GetName(Model)
                    swLogFichero.WriteLine(Model)
                    swLogFichero.WriteLine(System.Environment.OSVersion.ToString)
                    swLogFichero.WriteLine(AppPath)
                    swLogFichero.Close()
                    swLogFichero = Nothing
                    ' ****************************************************** *
                    ' Creamos nuevas tablas en base de datos independientes *
                    ' ****************************************************** *
                    If File.Exists("\" & AppPath & "\Alrivan\LorvaLia.NET\Articulos.txt") Then File.Delete("\" & AppPath & "\Alrivan\LorvaLia.NET\Articulos.txt")
                    If File.Exists("\" & AppPath & "\Alrivan\LorvaLia.NET\Articulos_CBarras.txt") Then File.Delete("\" & AppPath & "\Alrivan\LorvaLia.NET\Articulos_CBarras.txt")
                    If File.Exists("\" & AppPath & "\Alrivan\LorvaLia.NET\Almacenes.txt") Then File.Delete("\" & AppPath & "\Alrivan\LorvaLia.NET\Almacenes.txt")
                    If File.Exists("\" & AppPath & "\Alrivan\LorvaLia.NET\Empresas.txt") Then File.Delete("\" & AppPath & "\Alrivan\LorvaLia.NET\Empresas.txt")
                    If File.Exists("\" & AppPath & "\Alrivan\LorvaLia.NET\Proveedores.txt") Then File.Delete("\" & AppPath & "\Alrivan\LorvaLia.NET\Proveedores.txt")
                    If File.Exists("\" & AppPath & "\Alrivan\LorvaLia.NET\Unidades_Medida.txt") Then File.Delete("\" & AppPath & "\Alrivan\LorvaLia.NET\Unidades_Medida.txt")
                    If File.Exists("\" & AppPath & "\Alrivan\LorvaLia.sdf") Then File.Delete("\" & AppPath & "\Alrivan\LorvaLia.sdf")
                    If File.Exists("\" & AppPath & "\Alrivan\AlrivanMST.sdf") Then File.Delete("\" & AppPath & "\Alrivan\AlrivanMST.sdf")
                    If File.Exists("\" & AppPath & "\Alrivan\LorvaLia.NET\sqlceer35ES.dll") Then File.Delete("\" & AppPath & "\Alrivan\LorvaLia.NET\sqlceer35ES.dll")
                    If File.Exists("\" & AppPath & "\Alrivan\LorvaLia.NET\sqlceme35.dll") Then File.Delete("\" & AppPath & "\Alrivan\LorvaLia.NET\sqlceme35.dll")
                    If File.Exists("\" & AppPath & "\Alrivan\LorvaLia.NET\sqlceqp35.dll") Then File.Delete("\" & AppPath & "\Alrivan\LorvaLia.NET\sqlceqp35.dll")
                    If File.Exists("\" & AppPath & "\Alrivan\LorvaLia.NET\sqlcese35.dll") Then File.Delete("\" & AppPath & "\Alrivan\LorvaLia.NET\sqlcese35.dll")
                    If File.Exists("\" & AppPath & "\Alrivan\LorvaLia.NET\System.Data.SqlServerCe.dll") Then File.Delete("\" & AppPath & "\Alrivan\LorvaLia.NET\System.Data.SqlServerCe.dll")
                    Try
                        ' Sets the connection string only; the connection is opened later by
                        ' OpenDatabase.
                        conAlrivan = New System.Data.SQLite.SQLiteConnection : conAlrivan.ConnectionString = "Data Source=\" & AppPath & "\Alrivan\LorvaLia.db3"
                        Dim db = New clsDataBase
                        ' A missing LorvaLia.db3 is created first and then updated; an existing
                        ' one is only updated.
                        If File.Exists("\" & AppPath & "\Alrivan\LorvaLia.db3") = False Then
                            db.CrearDatabase() : db.UpdateDatabase()
                        Else
                            db.UpdateDatabase()
                        End If
                        db = Nothing
                        conAlrivanM = New System.Data.SQLite.SQLiteConnection : conAlrivanM.ConnectionString = "Data Source=\" & AppPath & "\Alrivan\AlrivanMST.db3"
                        ' Checked again after creation: the menu runs only if the file now exists,
                        ' and Application.Run blocks until its forms close.
                        If File.Exists("\" & AppPath & "\Alrivan\LorvaLia.db3") = True Then
                            Application.Run(New frmMenu)
                        Else : MsgBox("Base de datos no creada", MsgBoxStyle.Exclamation, "Main")
                            ReleaseMutex(mutexHandle)
                            Application.Exit() : Exit Sub
                        End If
                    Catch ex As System.Data.SQLite.SQLiteException
                        MsgBox(ex.Message, MsgBoxStyle.Critical, "Main")
                        ReleaseMutex(mutexHandle)
                        Application.Exit() : Exit Sub
                    End Try
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Each connection is closed only if open and is then disposed. Any error during this is
    ''' swallowed, so the mutex is still released and the process still ends.
    ''' </summary>
    Public Sub Salir()

        Try
            If Not (conAlrivan Is Nothing) Then
                If conAlrivan.State = ConnectionState.Open Then conAlrivan.Close()
                conAlrivan.Dispose()
            End If
            If Not (conAlrivanM Is Nothing) Then
                If conAlrivanM.State = ConnectionState.Open Then conAlrivanM.Close()
                conAlrivanM.Dispose()
            End If
        Catch E As Exception
            'Capturamos el error de yn readerA under construction que hay en la base de datos y seguimos adelante
        End Try
        ReleaseMutex(mutexHandle)
        Application.Exit()
        ' Under Mono, Application.Exit called from a screen shown with ShowDialog does not make
        ' Application.Run in Main return, so the process ends here, as it does on the device.
        Environment.Exit(0)
    End Sub

    ''' <summary>
    ''' The three sound helpers differ only in the .wav file under the program folder; PlaySoundW's
    ''' result is ignored, so a missing file raises no error.
    ''' </summary>
    Public Sub SonidoLecturaOK()
        Call PlaySoundW("\" & AppPath & "\Alrivan\LorvaLia.NET\Ok.wav", 0, 128)
    End Sub

    Public Sub SonidoLecturaError()
        Call PlaySoundW("\" & AppPath & "\Alrivan\LorvaLia.NET\Error.wav", 0, 128)
    End Sub

    Public Sub SonidoNotifica()
        Call PlaySoundW("\" & AppPath & "\Alrivan\LorvaLia.NET\Notifica.wav", 0, 128)
    End Sub

    ''' <summary>
    ''' Returns True for a normal level and also when the reading fails with a negative value.
    ''' Example: -1 shows a measuring error but lets the caller go on, 10 passes silently, and 9
    ''' sets False and calls Salir, which ends the process.
    ''' </summary>
    Public Function CheckBateria(mostrarMensaje As Boolean) As Boolean
        Dim bca As clsBattery
        Dim iNivel As Short

        bca = New clsBattery
        CheckBateria = True
        iNivel = bca.Dev_Nivel()
        If iNivel < 0 Then
            If mostrarMensaje Then MsgBox("Error en Medición del Nivel de Bateria", MsgBoxStyle.Critical, "¡¡¡ Atención !!!")
        ElseIf iNivel < 10 Then
            bca = Nothing
            If mostrarMensaje Then MsgBox("Nivel de Bateria muy Bajo", MsgBoxStyle.Critical, "¡¡¡ Atención !!!")
            CheckBateria = False
            Salir() : Exit Function
        End If
        bca = Nothing
    End Function

    ''' <summary>
    ''' Calls clsVelrara.Shutdown when restart.del exists. DeleteOldFiles removes *.del files at the
    ''' next start of Main, so one marker acts once.
    ''' </summary>
    Public Sub CheckRestarDevice()

        If File.Exists("\" & AppPath & "\Alrivan\LorvaLia.NET\restart.del") Then
            Dim d = New clsVelrara
            d.Shutdown()
            d = Nothing
        End If
    End Sub

    Public Sub OpenDatabase()

        ' Uses And, not AndAlso, so State is read even when the file is missing, and both
        ' connections must already exist. Units of measure are loaded only on the call that
        ' actually opens the master database.
        If File.Exists("\" & AppPath & "\Alrivan\AlrivanMST.db3") And (conAlrivanM.State = ConnectionState.Closed) Then conAlrivanM.Open() : CargarUnidadMedida()
        If File.Exists("\" & AppPath & "\Alrivan\LorvaLia.db3") And (conAlrivan.State = ConnectionState.Closed) Then conAlrivan.Open()
    End Sub

    Public Sub CloseDatabase()

        ' Closes only connections that are open, so a repeated call does nothing more, but both
        ' connections must have been created by Main.
        If conAlrivanM.State = ConnectionState.Open Then conAlrivanM.Close()
        If conAlrivan.State = ConnectionState.Open Then conAlrivan.Close()
    End Sub

    Private Sub CargarUnidadMedida()
        Dim cmdUnidad_Medida As System.Data.SQLite.SQLiteCommand = Nothing
        Dim drUnidad_Medida As System.Data.SQLite.SQLiteDataReader = Nothing
        Dim i As Integer = 0

        ' Both arrays start with one element, so an empty table or a failed query leaves
        ' UMCodigo(0) = 0 and UMNombre(0) = Nothing rather than empty arrays.
        ReDim UMCodigo(i) : ReDim UMNombre(i)
        Try
            Dim strSQL As String = "SELECT Codigo, Nombre FROM Unidades_Medida"
            cmdUnidad_Medida = New System.Data.SQLite.SQLiteCommand(strSQL, conAlrivanM)
            drUnidad_Medida = cmdUnidad_Medida.ExecuteReader
            While drUnidad_Medida.Read
                ' Each row grows both arrays to i + 1 elements: two rows give indexes 0 and 1, and
                ' the first row overwrites the placeholder element.
                ReDim Preserve UMCodigo(i)
                ReDim Preserve UMNombre(i)
                UMCodigo(i) = CInt(drUnidad_Medida("Codigo"))
                UMNombre(i) = drUnidad_Medida("Nombre").ToString
                i += 1
            End While
        Catch ex As Exception
            ' An error shows a message but keeps the rows read so far.
            MsgBox(ex.Message, MsgBoxStyle.Critical, "clsUMedida::Cargar")
        Finally
            If Not (drUnidad_Medida Is Nothing) Then drUnidad_Medida.Close() : drUnidad_Medida.Dispose()
            If Not (cmdUnidad_Medida Is Nothing) Then cmdUnidad_Medida.Dispose()
        End Try
    End Sub

    Public Sub CheckTime()
        ' Reads year, month, day, hour, minute and second, one per line, and sets the device's
        ' local clock; the day of week is fixed at 1 and milliseconds at 0.
        If File.Exists("\" & AppPath & "\Alrivan\LorvaLia.NET\time.txt") Then
            With New StreamReader("\" & AppPath & "\Alrivan\LorvaLia.NET\time.txt")
              Try
                Dim time As SYSTEMTIME
                ' CShort throws on a non-numeric or missing line. The reader is still closed, but
                ' the exception leaves before the delete, so time.txt stays in place.
                time.year = CShort(.ReadLine)
                time.month = CShort(.ReadLine)
                time.dayOfWeek = 1
                time.day = CShort(.ReadLine)
                time.hour = CShort(.ReadLine)
                time.minute = CShort(.ReadLine)
                time.second = CShort(.ReadLine)
                time.milliseconds = 0
                SetLocalTime(time)
              Finally
                .Close()
              End Try
            End With
            ' The file is removed after use, so each time.txt sets the clock once.
            File.Delete("\" & AppPath & "\Alrivan\LorvaLia.NET\time.txt")
        End If
    End Sub

    Public Sub DeleteOldFiles()
        'Si es un reinicio (no necesariamente arranque en frio), borramos viejos archivos .del
        'Si es arranque en frio, seguro que hay viejos *.del para borrar

        Dim fileList As String()
        Dim sFic As String
        ' Deletes *.del only in the Alrivan folder and its LorvaLia.NET subfolder, not deeper; a
        ' missing folder throws, and Main catches that.
        fileList = Directory.GetFiles("\" & AppPath & "\Alrivan\", "*.del")
        For Each sFic In fileList
            File.Delete(sFic)
        Next sFic
        fileList = Directory.GetFiles("\" & AppPath & "\Alrivan\LorvaLia.NET\", "*.del")
        For Each sFic In fileList
            File.Delete(sFic)
        Next sFic
        fileList = Nothing

    End Sub

    Public Function PrintHexBytes(ByVal bytes() As Byte) As String
        Dim str As String
        Dim i As Integer = 0
        str = String.Empty
        If bytes Is Nothing OrElse bytes.Length = 0 Then
            str = "<none>"
        Else
            For i = 0 To bytes.Length - 1
                str += Hex(bytes(i))
            Next i
        End If
        PrintHexBytes = str
    End Function

    ''' <summary>
    ''' Returns the company value for a parameter, falls back to ValorDefecto when none is found or
    ''' it is empty, and returns "" if neither exists. Only the first row is used. conAlrivanM must
    ''' be open.
    ''' </summary>
    Public Function DevParametros(ByVal strNombre As String) As String
        Dim cmdParametros As System.Data.SQLite.SQLiteCommand = Nothing
        Dim drParametros As System.Data.SQLite.SQLiteDataReader = Nothing
        DevParametros = ""
        Dim strValor As String = ""

        Try
            Dim strSQL As String = "SELECT epv.valor " & _
                                   "  FROM Empresas_Parametros ep " & _
                                   " INNER JOIN Empresas_Parametros_valores epv ON ep.Id = epv.IdPrm " & _
                                   " WHERE ep.Prm_Nombre = @Nombre"
            cmdParametros = New System.Data.SQLite.SQLiteCommand(strSQL, conAlrivanM)
            cmdParametros.Parameters.AddWithValue("@Nombre", strNombre)
            drParametros = cmdParametros.ExecuteReader
            ' The parameter is matched by name alone, and only the first row SQLite returns is
            ' read when several match.
            If drParametros.Read Then strValor = CStr(drParametros("Valor"))
            drParametros.Close()
            ' The first command is disposed here and the variable is then reused for the fallback
            ' query, so Finally disposes whichever command is current.
            cmdParametros.Dispose()

            If strValor = "" Then
                strSQL = "SELECT ep.ValorDefecto " & _
                         "  FROM Empresas_Parametros ep " & _
                         " WHERE ep.Prm_Nombre = @Nombre"
                cmdParametros = New System.Data.SQLite.SQLiteCommand(strSQL, conAlrivanM)
                cmdParametros.Parameters.AddWithValue("@Nombre", strNombre)
                drParametros = cmdParametros.ExecuteReader
                If drParametros.Read Then strValor = CStr(drParametros("ValorDefecto"))
                drParametros.Close()
            End If
        Catch ex As System.Data.SQLite.SQLiteException
            MsgBox(ex.Message, MsgBoxStyle.Critical, "DevParametros")
        Finally
            If Not (drParametros Is Nothing) Then
                If Not drParametros.IsClosed Then drParametros.Close()
                drParametros.Dispose()
            End If
            If Not (cmdParametros Is Nothing) Then cmdParametros.Dispose()
        End Try
        DevParametros = strValor
    End Function

    ''' <summary>
    ''' Field order and Short sizes follow the Win32 SYSTEMTIME layout passed ByRef to SetLocalTime,
    ''' so the fields must not be reordered or resized.
    ''' </summary>
    Private Structure SYSTEMTIME
        Public year As Short
        Public month As Short
        Public dayOfWeek As Short
        Public day As Short
        Public hour As Short
        Public minute As Short
        Public second As Short
        Public milliseconds As Short
    End Structure 'SYSTEMTIME

    Private Declare Function SetLocalTime Lib "coredll.dll" (ByRef time As SYSTEMTIME) As Boolean


End Module
