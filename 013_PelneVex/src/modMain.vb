''' <summary>
''' Brings a SQL Server database's schema in line with a saved snapshot file, after first running a
''' fixed series of one-off repairs and table renames on that database. Main takes one target from
''' the command line, or, with fewer than three arguments, one target per nonblank line of
''' AppUpdate.txt, each loaded from stored connection settings with decrypted credentials. For each
''' target the Check* helpers and RenameTable run first; each opens its own connection, tests the
''' system catalog and prints Inicio, then OK, NOP or Error, then Fin, and each catches its own
''' errors, so the sequence goes on to UpdateDB_Esquema. That method loads the snapshot, compares it
''' with the live database, deselects excluded, permission and trigger differences, saves the
''' generated script and, unless compare-only, runs it. Failures in the schema step are logged to
''' PelneVex.log and end the process with exit code 1; otherwise Main exits with 0.
''' </summary>
Module modMain

    ''' <summary>
    ''' Progress handler attached to both the snapshot loader and the block executor. It prints the
    ''' message when there is one and the percentage unless it is -1, so an event can carry text, a
    ''' percentage, both or neither.
    ''' </summary>
    Sub StatusCallback(ByVal sender As Object, ByVal e As ZalriLio.Shared.Utils.StatusEventArgs)
        If e.Message Is Nothing = False Then Console.WriteLine(e.Message)
        If e.Percentage <> -1 Then Console.WriteLine("{0}%", e.Percentage)
    End Sub

    ''' <summary>
    ''' strNombFichero may be a bare file name or a path. A blank strUsuario selects integrated
    ''' authentication. When bolCompareOnly is True the generated script is saved but not run. The
    ''' folder that holds the snapshot becomes strDirActiva, which is where the exclusion list, the
    ''' warnings file, the block file and PelneVex.log are read or written.
    ''' </summary>
    Private Sub UpdateDB_Esquema(ByVal strServidor As String, ByVal strBaseDatos As String, ByVal strNombFichero As String, ByVal strUsuario As String, ByVal strPassw As String, ByVal bolCompareOnly As Boolean)

        ' Both engine objects are created inside the Try, and the Finally disposes both on every
        ' path out of it.
        Dim oSrcDB As ZalriLio.SQLCompare.Engine.Database = Nothing
        Dim oDestDB As ZalriLio.SQLCompare.Engine.Database = Nothing

        Dim strFicheroSnapShot As String = Nothing
        ' Set by either Catch and tested only after the Finally, so the engine objects are
        ' disposed before the process ends.
        Dim bolError As Boolean = False

        ' The defaults plus ignoring users, user properties, owners and permissions. The same
        ' options object is used to register the live database, to compare and to build the work,
        ' so all three steps see the same set of objects.
        Dim options As ZalriLio.SQLCompare.Engine.Options = ZalriLio.SQLCompare.Engine.Options.Default.Plus(ZalriLio.SQLCompare.Engine.Options.IgnoreUsers, _
                                                                                                          ZalriLio.SQLCompare.Engine.Options.IgnoreUserProperties, _
                                                                                                          ZalriLio.SQLCompare.Engine.Options.IgnoreUserProperties, _
                                                                                                          ZalriLio.SQLCompare.Engine.Options.IgnoreOwners, _
                                                                                                          ZalriLio.SQLCompare.Engine.Options.IgnorePermissions)

        ' Starts as the current directory and is replaced by the snapshot's folder when
        ' strNombFichero contains a path.
        Dim strDirActiva As String = My.Computer.FileSystem.CurrentDirectory

        If strNombFichero.IndexOf("\") <= 0 Then
            strFicheroSnapShot = My.Computer.FileSystem.CombinePath(strDirActiva, strNombFichero)
        Else
            strFicheroSnapShot = strNombFichero
            If strFicheroSnapShot.IndexOf("\") > 0 Then
                strDirActiva = strFicheroSnapShot.Substring(0, strFicheroSnapShot.LastIndexOf("\"))
            End If
        End If

        ' This runs after path resolution, so the existence test uses the resolved file. In VB
        ' string comparison an empty string equals Nothing, so empty arguments fail too. This
        ' branch returns without setting bolError, so Main still finishes with exit code 0, and in
        ' AppUpdate.txt mode the loop moves on to the next application.
        If strServidor = Nothing Or strBaseDatos = Nothing Or strNombFichero = Nothing _
        Or System.IO.File.Exists(strFicheroSnapShot) = False Then
            System.Console.WriteLine()
            System.Console.WriteLine("************************************************")
            System.Console.WriteLine("***                   ERROR                  ***")
            System.Console.WriteLine("************************************************")
            System.Console.WriteLine("***    Faltan parámetros. Este error puede   ***")
            System.Console.WriteLine("***     dañar la estabilidad del sistema     ***")
            System.Console.WriteLine("*** Contacte urgentemente con MIDATRO ALRIVAN ***")
            System.Console.WriteLine("************************************************")
            System.Console.WriteLine(strServidor & "  " & strBaseDatos)
            System.Console.WriteLine(strFicheroSnapShot)
            System.Console.WriteLine("************************************************")

            System.Console.WriteLine()
            System.Console.WriteLine(" < Presione una [enter] para finalizar >  ")
            ' Waits for Enter, so an unattended run stops here until someone presses it.
            System.Console.ReadLine()
            Return

        End If

        System.Console.WriteLine()
        System.Console.WriteLine("************************************************")
        System.Console.WriteLine("***        ACTUALIZANDO BASE DE DATOS        ***")
        System.Console.WriteLine("************************************************")
        System.Console.WriteLine()

        Try
            oSrcDB = New ZalriLio.SQLCompare.Engine.Database
            oDestDB = New ZalriLio.SQLCompare.Engine.Database

            ' The handler is attached before LoadFromDisk so that loading progress is printed.
            oSrcDB.Status = New ZalriLio.Shared.Utils.StatusEventHandler(AddressOf StatusCallback)
            oSrcDB.LoadFromDisk(strFicheroSnapShot, False)
            System.Console.WriteLine("Lectura de fichero SNP Ok")
            System.Console.WriteLine("Procesando Diferencias...")
            ' A user that is Nothing or "" fails this test and selects integrated authentication.
            ' The same test chooses the execution mode further down, so registration and execution
            ' use the same kind of login.
            If strUsuario <> Nothing Then
                System.Console.WriteLine("Modo autenticación: SQL Server")
                oDestDB.Register(New ZalriLio.SQLCompare.Engine.ConnectionProperties(strServidor, strBaseDatos, strUsuario, strPassw), options, Nothing)

            Else
                System.Console.WriteLine("Modo autenticación: Integrada")
                oDestDB.Register(New ZalriLio.SQLCompare.Engine.ConnectionProperties(strServidor, strBaseDatos), options, Nothing)
            End If
            System.Console.WriteLine("Registro de Diferencias Ok")

            ' Holds the differences between the loaded snapshot and the registered live database,
            ' found with the shared options.
            Dim oDiffs As ZalriLio.SQLCompare.Engine.Differences = oSrcDB.CompareWith(oDestDB, options)

            ' When everything matches, nothing is built, saved or executed, so no block file is
            ' written for that run.
            If oDiffs.AreAllEqual = False Then

                ' Comprobación de Exclusiones
                Dim oStreamReader As System.IO.StreamReader
                ' The exclusion list is read from strDirActiva. Each line is
                ' "<database><tab><object name>", and both parts are compared without regard to
                ' case. Example: with strBaseDatos "Ventas", the line "VENTAS<tab>Clientes"
                ' deselects a difference named "clientes", and lines for other databases are
                ' ignored. If a line's first field matches but the line has no tab, reading
                ' arstDatos(1) throws, and the general Catch below handles it.
                If System.IO.File.Exists(strDirActiva & "\PelneVex_TablasExcluidas.txt") = True Then
                    oStreamReader = My.Computer.FileSystem.OpenTextFileReader(strDirActiva & "\PelneVex_TablasExcluidas.txt")

                    Dim strTexto As String = oStreamReader.ReadLine
                    Dim arstDatos As String()
                    While Not strTexto Is Nothing
                        ' vbTab is converted to the tab character, so the line is split at each
                        ' tab and only the first two fields are read.
                        arstDatos = strTexto.Split(vbTab)
                        If strBaseDatos.ToUpper = arstDatos(0).ToUpper Then
                            Try
                                For Each Diferencia As ZalriLio.SQLCompare.Engine.Difference In oDiffs
                                    If Diferencia.Name.ToUpper = arstDatos(1).ToUpper Then
                                        Console.WriteLine("Exclusión: " & arstDatos(1))
                                        Diferencia.Selected = False
                                        ' Exit Try stops the scan at the first matching
                                        ' difference, so one exclusion line deselects at most one
                                        ' difference. The While loop then goes on with the next
                                        ' line of the file.
                                        Exit Try
                                    End If
                                Next

                            Finally
                            End Try
                        End If
                        strTexto = oStreamReader.ReadLine
                    End While
                    oStreamReader.Close()
                    oStreamReader = Nothing
                End If

                ' After the exclusion list is applied, every permission difference and every
                ' trigger difference is deselected, whether or not the list named it. This happens
                ' before the work is built from the differences.
                For Each Diferencia As ZalriLio.SQLCompare.Engine.Difference In oDiffs

                    If Diferencia.DatabaseObjectType = ZalriLio.SQLCompare.Engine.ObjectType.Permission Then
                        Diferencia.Selected = False
                    End If

                    If Diferencia.DatabaseObjectType = ZalriLio.SQLCompare.Engine.ObjectType.Trigger Then
                        Diferencia.Selected = False

                    End If
                Next


                ' The work is built from the differences as they stand after the deselection steps
                ' above, using the shared options.
                Dim oWork As New ZalriLio.SQLCompare.Engine.Work
                oWork.BuildFromDifferences(oDiffs, options, True)
                If oWork.Warnings.Count > 0 Then
                    ' The base name is cut at the first dot, so the file name in strNombFichero must contain one;
                    ' "App.v2.snp" gives "App_Warnings.txt". Each run appends a timestamp line and
                    ' then its warnings, so the file grows across runs.
                    Dim fileWarnings As String = My.Computer.FileSystem.CombinePath(strDirActiva, System.IO.Path.GetFileName(strNombFichero).Substring(0, System.IO.Path.GetFileName(strNombFichero).IndexOf(".")) & "_Warnings.txt")
                    System.IO.File.AppendAllText(fileWarnings, vbCrLf & Now.ToString & vbCrLf)
                    For Each aviso As ZalriLio.SQLCompare.Engine.Message In oWork.Warnings
                        System.IO.File.AppendAllText(fileWarnings, aviso.Text & vbCrLf)
                    Next
                End If

                ' The Using block disposes the execution block after it is saved and optionally
                ' run, including when execution throws.
                Using oEB As ZalriLio.Shared.SQL.ExecutionBlock.ExecutionBlock = oWork.ExecutionBlock

                    Dim fSave As New ZalriLio.Shared.SQL.ExecutionBlock.BlockSaver
                    ' Example: database "Ventas" gives "block_Ventas.txt" in strDirActiva. Because
                    ' AppendToFile is False, each run replaces the previous file for that
                    ' database. The file is written in compare-only mode too, so a compare-only
                    ' run leaves the script on disk without applying it.
                    fSave.FileName = My.Computer.FileSystem.CombinePath(strDirActiva, "block_" & strBaseDatos & ".txt")
                    fSave.EncodingType = ZalriLio.Shared.Utils.IO.EncodingType.Utf8
                    fSave.ExecutionBlock = oEB
                    fSave.AppendToFile = False
                    fSave.SaveToFile()
                    fSave = Nothing

                    ' bolCompareOnly comes only from the sixth command-line argument; the
                    ' AppUpdate.txt path always passes False.
                    If Not bolCompareOnly Then
                        Dim oEBX As ZalriLio.Shared.SQL.ExecutionBlock.BlockExecutor = New ZalriLio.Shared.SQL.ExecutionBlock.BlockExecutor
                        oEBX.Status = New ZalriLio.Shared.Utils.StatusEventHandler(AddressOf StatusCallback)
                        If strUsuario <> Nothing Then
                            ' The Boolean argument selects integrated security: False here with
                            ' the SQL login, and True in the branch below with Nothing
                            ' credentials.
                            oEBX.ExecuteBlock(oEB, strServidor, strBaseDatos, False, strUsuario, strPassw)
                        Else
                            oEBX.ExecuteBlock(oEB, strServidor, strBaseDatos, True, Nothing, Nothing)
                        End If
                    End If
                End Using
                oWork = Nothing

            End If
            oDiffs = Nothing

        Catch ex1 As ZalriLio.SQLCompare.Engine.SqlCompareException
            If System.IO.File.Exists(strDirActiva & "\..\version.txt") Then
                System.IO.File.Delete(strDirActiva & "\..\version.txt")
            End If
            Dim objLog As New TSUTLog.clsLog
            objLog.File = strDirActiva & "\PelneVex.log"
            objLog.Append(TSUTLog.AlrivanLogType.TISALOG_ERROR, "UpdateDB", ex1.Message)
            objLog = Nothing

            System.Console.WriteLine(New String("!", 40))
            System.Console.WriteLine(New String("!", 40))
            System.Console.WriteLine()
            System.Console.WriteLine(ex1.Message)
            System.Console.WriteLine()
            System.Console.WriteLine(New String("!", 40))
            System.Console.WriteLine(New String("!", 40))
            bolError = True

        Catch ex As Exception
            If System.IO.File.Exists(strDirActiva & "\..\version.txt") Then
                System.IO.File.Delete(strDirActiva & "\..\version.txt")
            End If
            Dim objLog As New TSUTLog.clsLog
            objLog.File = strDirActiva & "\PelneVex.log"
            objLog.Append(TSUTLog.AlrivanLogType.TISALOG_ERROR, "UpdateDB", ex.Message)
            objLog = Nothing

            System.Console.WriteLine(New String("!", 40))
            System.Console.WriteLine(New String("!", 40))
            System.Console.WriteLine()
            System.Console.WriteLine(ex.Message)
            System.Console.WriteLine()
            System.Console.WriteLine(New String("!", 40))
            System.Console.WriteLine(New String("!", 40))
            bolError = True

        Finally

            oSrcDB.Dispose()
            oDestDB.Dispose()

        End Try

        ' Environment.Exit ends the process straight away, bypassing Main's Catch and its final
        ' Exit(0). In AppUpdate.txt mode this also skips every application still left in the list.
        If bolError Then Environment.Exit(1)

    End Sub

    ''' <summary>
    ''' With three or more arguments they are read as server, database and snapshot file. The fourth
    ''' and fifth are used as user and password only when both are present, so four arguments still
    ''' mean integrated authentication. The sixth is the compare-only flag. Example: "srv db App.snp
    ''' u p 1" gives Val("1") = 1, so the run is compare-only. With fewer than three arguments the
    ''' targets come from AppUpdate.txt instead.
    ''' </summary>
    Sub Main(ByVal sArgs() As String)

        Dim bolCompareOnly As Boolean = False

        Dim sDBServer As String = Nothing
        Dim sDatabase As String = Nothing
        Dim sFichero As String = Nothing
        Dim strUsuario As String = Nothing
        Dim strPassword As String = Nothing

        Dim strDirActiva As String = My.Computer.FileSystem.CurrentDirectory

        Try

            If sArgs.GetLength(0) >= 3 Then

                sDBServer = sArgs(0)
                sDatabase = sArgs(1)
                sFichero = sArgs(2)
                If sArgs.GetLength(0) >= 5 Then
                    strUsuario = sArgs(3)
                    strPassword = sArgs(4)
                End If

                If sArgs.GetLength(0) >= 6 Then
                    ' Val reads the leading numeric text. "1", "2" or "-1" mean compare-only,
                    ' while "0", "" or "abc" give 0, which means the script is applied.
                    bolCompareOnly = (Val(sArgs(5)) <> 0)
                End If
                ' The repairs run before the schema step, so the comparison sees the database
                ' after the columns are converted and the tables renamed. Each helper catches its
                ' own errors and Main ignores their return values, so a failed repair does not
                ' stop the ones after it or the schema update.
                CheckTPVTicketsVales(sDBServer, sDatabase, strUsuario, strPassword)
                CheckValesMovimientos(sDBServer, sDatabase, strUsuario, strPassword)
                CheckReservasHistorico(sDBServer, sDatabase, strUsuario, strPassword)
                CheckRegularizacionesClaves(sDBServer, sDatabase, strUsuario, strPassword)
                CheckArticulosVentasDiaExportar(sDBServer, sDatabase, strUsuario, strPassword)
                CheckAplicacionesExportar(sDBServer, sDatabase, strUsuario, strPassword)
                ' Each rename happens only when the old table exists and the new one does not. On
                ' a second run the old name is gone, so every call prints NOP.
                RenameTable(sDBServer, sDatabase, strUsuario, strPassword, "CN_Filtro", "Reposicion_Pedidos_ArtCentral_Filtro")
                RenameTable(sDBServer, sDatabase, strUsuario, strPassword, "CN_Filtro_Almacenes", "Reposicion_Pedidos_ArtCentral_Filtro_Almacenes")
                RenameTable(sDBServer, sDatabase, strUsuario, strPassword, "CN_Filtro_Categorias", "Reposicion_Pedidos_ArtCentral_Filtro_Categorias")
                RenameTable(sDBServer, sDatabase, strUsuario, strPassword, "CN_Filtro_Lineas", "Reposicion_Pedidos_ArtCentral_Filtro_Lineas")
                RenameTable(sDBServer, sDatabase, strUsuario, strPassword, "CN_Filtro_Lineas_Valores", "Reposicion_Pedidos_ArtCentral_Filtro_Lineas_Valores")
                RenameTable(sDBServer, sDatabase, strUsuario, strPassword, "CN_Filtro_Lineas_Valores_Temp", "Reposicion_Pedidos_ArtCentral_Filtro_Lineas_Valores_Temp")
                RenameTable(sDBServer, sDatabase, strUsuario, strPassword, "CN_ProgPedidos", "Reposicion_Pedidos_ArtCentral_ProgPedidos")
                RenameTable(sDBServer, sDatabase, strUsuario, strPassword, "CN_ProgPedidos_FiltroA", "Reposicion_Pedidos_ArtCentral_ProgPedidos_FiltroA")
                RenameTable(sDBServer, sDatabase, strUsuario, strPassword, "CN_ProgPedidos_FiltroB", "Reposicion_Pedidos_ArtCentral_ProgPedidos_FiltroB")
                RenameTable(sDBServer, sDatabase, strUsuario, strPassword, "CN_ProgPedidos_Grp_Fam", "Reposicion_Pedidos_ArtCentral_ProgPedidos_Grp_Fam")
                RenameTable(sDBServer, sDatabase, strUsuario, strPassword, "CN_ProgPedidos_Usuario_Almacen", "Reposicion_Pedidos_ArtCentral_ProgPedidos_Usuario_Almacen")
                RenameTable(sDBServer, sDatabase, strUsuario, strPassword, "Entradas_ConceptoDiferencias", "Proveedores_Cargos_Conceptos")
                UpdateDB_Esquema(sDBServer, sDatabase, sFichero, strUsuario, strPassword, bolCompareOnly)

            Else
                ' AppUpdate.txt is read from the current directory. If the file is missing or
                ' empty, Main does nothing and exits with 0.
                If System.IO.File.Exists(My.Computer.FileSystem.CombinePath(strDirActiva, "AppUpdate.txt")) = True Then

                    Dim ars As String() = System.IO.File.ReadAllLines(My.Computer.FileSystem.CombinePath(strDirActiva, "AppUpdate.txt"))
                    If ars.Length > 0 Then
                        ' The two objects are created once and reused for every line. The
                        ' properties read after Cargar are used as that application's connection
                        ' settings.
                        Dim objConnect As New TSUTConnect.clsConnect
                        Dim objCrypto As New BelbeVex.clsCrypto

                        For Each strAplicacion As String In ars

                            ' Lines that are blank or only whitespace are skipped. Otherwise the
                            ' line is used untrimmed, both as the application name and as the base
                            ' name of the snapshot file.
                            If strAplicacion.Trim <> String.Empty Then

                                objConnect.Aplicacion = strAplicacion
                                objConnect.Cargar()

                                sDBServer = objConnect.Servidor
                                sDatabase = objConnect.BaseDatos
                                ' The stored user and password are decrypted. The existence check,
                                ' the repairs and the renames use these decrypted values whatever
                                ' the SSPI setting; only the schema step below switches on SSPI.
                                strUsuario = objCrypto.UnEncryptStr(objConnect.Usuario)
                                strPassword = objCrypto.UnEncryptStr(objConnect.Password)

                                ' And evaluates all three operands, so ExisteDatabase runs even
                                ' when the server or database is empty. It returns False on any
                                ' error, so an unreachable or missing database skips this
                                ' application with nothing printed.
                                If objConnect.Servidor <> String.Empty And objConnect.BaseDatos <> String.Empty And ExisteDatabase(objConnect.Servidor, objConnect.BaseDatos, strUsuario, strPassword) Then

                                    Console.WriteLine("Servidor : " & objConnect.Servidor)
                                    Console.WriteLine("BaseDatos: " & objConnect.BaseDatos)

                                    'Caso especial AlrivanMODA y AlrivanPOS
                                    If objConnect.BaseDatos.ToUpper = "TISAMODA" And strAplicacion.ToUpper = "TISAPOS" Then
                                        ' Only the snapshot name changes: this database and
                                        ' application pair loads AlrivanMODA.snp.
                                        strAplicacion = "AlrivanMODA"
                                    End If
                                    CheckTPVTicketsVales(objConnect.Servidor, objConnect.BaseDatos, strUsuario, strPassword)
                                    CheckValesMovimientos(objConnect.Servidor, objConnect.BaseDatos, strUsuario, strPassword)
                                    CheckReservasHistorico(objConnect.Servidor, objConnect.BaseDatos, strUsuario, strPassword)
                                    CheckRegularizacionesClaves(objConnect.Servidor, objConnect.BaseDatos, strUsuario, strPassword)
                                    CheckArticulosVentasDiaExportar(objConnect.Servidor, objConnect.BaseDatos, strUsuario, strPassword)
                                    CheckAplicacionesExportar(objConnect.Servidor, objConnect.BaseDatos, strUsuario, strPassword)
                                    ' sDBServer and sDatabase were assigned from
                                    ' objConnect.Servidor and objConnect.BaseDatos above, so these
                                    ' calls reach the same database as the checks above.
                                    RenameTable(sDBServer, sDatabase, strUsuario, strPassword, "CN_Filtro", "Reposicion_Pedidos_ArtCentral_Filtro")
                                    RenameTable(sDBServer, sDatabase, strUsuario, strPassword, "CN_Filtro_Almacenes", "Reposicion_Pedidos_ArtCentral_Filtro_Almacenes")
                                    RenameTable(sDBServer, sDatabase, strUsuario, strPassword, "CN_Filtro_Categorias", "Reposicion_Pedidos_ArtCentral_Filtro_Categorias")
                                    RenameTable(sDBServer, sDatabase, strUsuario, strPassword, "CN_Filtro_Lineas", "Reposicion_Pedidos_ArtCentral_Filtro_Lineas")
                                    RenameTable(sDBServer, sDatabase, strUsuario, strPassword, "CN_Filtro_Lineas_Valores", "Reposicion_Pedidos_ArtCentral_Filtro_Lineas_Valores")
                                    RenameTable(sDBServer, sDatabase, strUsuario, strPassword, "CN_Filtro_Lineas_Valores_Temp", "Reposicion_Pedidos_ArtCentral_Filtro_Lineas_Valores_Temp")
                                    RenameTable(sDBServer, sDatabase, strUsuario, strPassword, "CN_ProgPedidos", "Reposicion_Pedidos_ArtCentral_ProgPedidos")
                                    RenameTable(sDBServer, sDatabase, strUsuario, strPassword, "CN_ProgPedidos_FiltroA", "Reposicion_Pedidos_ArtCentral_ProgPedidos_FiltroA")
                                    RenameTable(sDBServer, sDatabase, strUsuario, strPassword, "CN_ProgPedidos_FiltroB", "Reposicion_Pedidos_ArtCentral_ProgPedidos_FiltroB")
                                    RenameTable(sDBServer, sDatabase, strUsuario, strPassword, "CN_ProgPedidos_Grp_Fam", "Reposicion_Pedidos_ArtCentral_ProgPedidos_Grp_Fam")
                                    RenameTable(sDBServer, sDatabase, strUsuario, strPassword, "CN_ProgPedidos_Usuario_Almacen", "Reposicion_Pedidos_ArtCentral_ProgPedidos_Usuario_Almacen")
                                    RenameTable(sDBServer, sDatabase, strUsuario, strPassword, "Entradas_ConceptoDiferencias", "Proveedores_Cargos_Conceptos")

                                    ' With SSPI, Nothing credentials make UpdateDB_Esquema use
                                    ' integrated authentication; otherwise the stored credentials
                                    ' are decrypted again. The snapshot name "<application>.snp"
                                    ' contains no backslash, so it is resolved against the current
                                    ' directory. Compare-only is always False here.
                                    If objConnect.SSPI = True Then
                                        UpdateDB_Esquema(objConnect.Servidor, objConnect.BaseDatos, strAplicacion & ".snp", Nothing, Nothing, False)

                                    Else
                                        UpdateDB_Esquema(objConnect.Servidor, objConnect.BaseDatos, strAplicacion & ".snp", objCrypto.UnEncryptStr(objConnect.Usuario), objCrypto.UnEncryptStr(objConnect.Password), False)

                                    End If

                                End If

                            End If

                        Next

                        objCrypto = Nothing
                        objConnect = Nothing

                    End If
                    ars = Nothing
                End If

            End If
        Catch ex As Exception
            Dim objLog As New TSUTLog.clsLog
            objLog.File = strDirActiva & "\PelneVex.log"
            objLog.Append(TSUTLog.AlrivanLogType.TISALOG_ERROR, "Main", ex.Message)
            objLog = Nothing

            System.Console.WriteLine(New String("!", 40))
            System.Console.WriteLine(New String("!", 40))
            System.Console.WriteLine()
            System.Console.WriteLine(ex.Message)
            System.Console.WriteLine()
            System.Console.WriteLine(New String("!", 40))
            System.Console.WriteLine(New String("!", 40))
            Environment.Exit(1)
        End Try
        Environment.Exit(0)
    End Sub


    ''' <summary>
    ''' Runs sp_helpdb for the named database over a connection opened to that same database, and
    ''' returns True when at least one row comes back. Every exception, such as a failed connection,
    ''' a rejected login or an unknown database, is swallowed and gives False.
    ''' </summary>
    Private Function ExisteDatabase(ByVal servidor As String, ByVal database As String, ByVal user As String, ByVal password As String) As Boolean

        Dim objCommand As System.Data.SqlClient.SqlCommand
        Dim objConn As System.Data.SqlClient.SqlConnection
        Dim objDataReader As System.Data.SqlClient.SqlDataReader

        Dim strSql As String = "sp_helpdb"
        Dim blnOk As Boolean

        objConn = Nothing
        objCommand = Nothing
        objDataReader = Nothing
        blnOk = False

        Try
            ' A user that is Nothing or "" selects Windows authentication; otherwise the SQL login
            ' is written into the connection string. The other helpers below use the same rule.
            If user = Nothing Then
                objConn = New System.Data.SqlClient.SqlConnection("Data Source=" & servidor & ";Initial Catalog=" & database & ";Trusted_Connection=True;")
            Else
                objConn = New System.Data.SqlClient.SqlConnection("Data Source=" & servidor & ";Initial Catalog=" & database & ";User Id=" & user & ";Password=" & password & ";")
            End If
            objConn.Open()
            objCommand = New System.Data.SqlClient.SqlCommand(strSql, objConn)
            objCommand.CommandType = CommandType.StoredProcedure
            ' The database name is passed as a parameter value of the stored procedure rather than
            ' written into the SQL text.
            objCommand.Parameters.AddWithValue("@dbname", database)
            objDataReader = objCommand.ExecuteReader
            ' Read returns True only if the result has a first row, which makes it an existence
            ' test.
            blnOk = objDataReader.Read
            objDataReader.Close()
        Catch ex As Exception
        Finally
            If Not objDataReader Is Nothing Then objDataReader = Nothing
            ' The Finally disposes the command and closes and disposes the connection on every
            ' path, including after a swallowed exception.
            If Not objCommand Is Nothing Then objCommand.Dispose()
            If Not objConn Is Nothing Then
                If objConn.State = ConnectionState.Open Then objConn.Close()
                objConn.Dispose()
            End If
        End Try

        Return blnOk

    End Function

    ''' <summary>
    ''' Converts Tpv_Tickets_Vales.Num_Vale, when its xtype is 60, into VARCHAR(50) and keeps each
    ''' row's value as text. After the conversion the column's xtype is no longer 60, so later runs
    ''' find no row and print NOP. The statements run one at a time with no transaction, so if one
    ''' fails the earlier ones stay applied and the error is only printed. Main ignores the result.
    ''' </summary>
    Private Function CheckTPVTicketsVales(ByVal servidor As String, ByVal database As String, ByVal user As String, ByVal password As String) As Boolean

        Dim objCommand As System.Data.SqlClient.SqlCommand
        Dim objConn As System.Data.SqlClient.SqlConnection
        Dim objDataReader As System.Data.SqlClient.SqlDataReader

        ' Matches one row only for a user table ('U') with this name that has a Num_Vale column of
        ' xtype 60.
        Dim strSql As String = "SELECT SO.NAME FROM sysobjects SO INNER JOIN syscolumns SC ON SO.ID = SC.ID WHERE SO.XTYPE = 'U' AND SO.NAME = 'Tpv_Tickets_Vales' AND SC.Name = 'Num_Vale' AND SC.XTYPE = 60"

        Dim blnOk As Boolean

        objConn = Nothing
        objCommand = Nothing
        objDataReader = Nothing
        blnOk = False

        Console.WriteLine("CheckTPVTicketsVales - Inicio")

        Try
            If user = Nothing Then
                objConn = New System.Data.SqlClient.SqlConnection("Data Source=" & servidor & ";Initial Catalog=" & database & ";Trusted_Connection=True;")
            Else
                objConn = New System.Data.SqlClient.SqlConnection("Data Source=" & servidor & ";Initial Catalog=" & database & ";User Id=" & user & ";Password=" & password & ";")
            End If
            objConn.Open()
            objCommand = New System.Data.SqlClient.SqlCommand(strSql, objConn)
            objDataReader = objCommand.ExecuteReader
            blnOk = objDataReader.Read
            objDataReader.Close()

            If blnOk = True Then

                ' The values are copied into a temporary text column first, because the original
                ' column is dropped before its replacement is created.
                objCommand.CommandText = "ALTER TABLE Tpv_Tickets_Vales ADD Num_ValeTemp VARCHAR(50) NULL"
                objCommand.ExecuteNonQuery()
                objCommand.CommandText = "UPDATE Tpv_Tickets_Vales SET Num_ValeTemp = CONVERT(VARCHAR, Num_Vale)"
                objCommand.ExecuteNonQuery()
                ' Trims the text form. Example: a value whose converted text is "1234.00" becomes
                ' "1234". REPLACE removes every ".00" in the string, not only a trailing one.
                objCommand.CommandText = "UPDATE Tpv_Tickets_Vales SET Num_ValeTemp = REPLACE(Num_ValeTemp, '.00', '')"
                objCommand.ExecuteNonQuery()
                ' SQL Server will not drop a column that a default constraint depends on, so the
                ' default is dropped first. It is recreated under the same name, with the value
                ' '', on the new column.
                objCommand.CommandText = "ALTER TABLE Tpv_Tickets_Vales DROP CONSTRAINT DF_Tpv_Tickets_Vales_Num_Vale"
                objCommand.ExecuteNonQuery()
                objCommand.CommandText = "ALTER TABLE Tpv_Tickets_Vales DROP COLUMN Num_Vale"
                objCommand.ExecuteNonQuery()
                objCommand.CommandText = "ALTER TABLE Tpv_Tickets_Vales ADD Num_Vale VARCHAR(50) NULL"
                objCommand.ExecuteNonQuery()
                objCommand.CommandText = "ALTER TABLE Tpv_Tickets_Vales ADD CONSTRAINT DF_Tpv_Tickets_Vales_Num_Vale DEFAULT ('') FOR Num_Vale"
                objCommand.ExecuteNonQuery()
                ' Existing rows get their converted text back; rows inserted later without a value
                ' get the default ''.
                objCommand.CommandText = "UPDATE Tpv_Tickets_Vales SET Num_Vale = Num_ValeTemp"
                objCommand.ExecuteNonQuery()
                objCommand.CommandText = "ALTER TABLE Tpv_Tickets_Vales DROP COLUMN Num_ValeTemp"
                objCommand.ExecuteNonQuery()

                Console.WriteLine("CheckTPVTicketsVales - OK")

            Else

                Console.WriteLine("CheckTPVTicketsVales - NOP")

            End If

        Catch ex As Exception

            Console.WriteLine("CheckTPVTicketsVales - Error")
            Console.WriteLine(ex.Message)

        Finally
            If Not objDataReader Is Nothing Then objDataReader = Nothing
            If Not objCommand Is Nothing Then objCommand.Dispose()
            If Not objConn Is Nothing Then
                If objConn.State = ConnectionState.Open Then objConn.Close()
                objConn.Dispose()
            End If
        End Try

        Console.WriteLine("CheckTPVTicketsVales - Fin")

        Return blnOk

    End Function


    ''' <summary>
    ''' Applies the same conversion to Vales_Movimientos.Num_Vale. This table also has its primary
    ''' key constraint dropped, and the key is not recreated in this method.
    ''' </summary>
    Private Function CheckValesMovimientos(ByVal servidor As String, ByVal database As String, ByVal user As String, ByVal password As String) As Boolean

        Dim objCommand As System.Data.SqlClient.SqlCommand
        Dim objConn As System.Data.SqlClient.SqlConnection
        Dim objDataReader As System.Data.SqlClient.SqlDataReader

        Dim strSql As String = "SELECT SO.NAME FROM sysobjects SO INNER JOIN syscolumns SC ON SO.ID = SC.ID WHERE SO.XTYPE = 'U' AND SO.NAME = 'Vales_Movimientos' AND SC.Name = 'Num_Vale' AND SC.XTYPE = 60"

        Dim blnOk As Boolean

        objConn = Nothing
        objCommand = Nothing
        objDataReader = Nothing
        blnOk = False

        Console.WriteLine("CheckValesMovimientos - Inicio")

        Try
            If user = Nothing Then
                objConn = New System.Data.SqlClient.SqlConnection("Data Source=" & servidor & ";Initial Catalog=" & database & ";Trusted_Connection=True;")
            Else
                objConn = New System.Data.SqlClient.SqlConnection("Data Source=" & servidor & ";Initial Catalog=" & database & ";User Id=" & user & ";Password=" & password & ";")
            End If
            objConn.Open()
            objCommand = New System.Data.SqlClient.SqlCommand(strSql, objConn)
            objDataReader = objCommand.ExecuteReader
            blnOk = objDataReader.Read
            objDataReader.Close()

            If blnOk = True Then

                objCommand.CommandText = "ALTER TABLE Vales_Movimientos ADD Num_ValeTemp VARCHAR(50) NULL"
                objCommand.ExecuteNonQuery()
                objCommand.CommandText = "UPDATE Vales_Movimientos SET Num_ValeTemp = CONVERT(VARCHAR, Num_Vale)"
                objCommand.ExecuteNonQuery()
                objCommand.CommandText = "UPDATE Vales_Movimientos SET Num_ValeTemp = REPLACE(Num_ValeTemp, '.00', '')"
                objCommand.ExecuteNonQuery()
                ' The primary key is dropped before the column is dropped, and the new Num_Vale
                ' column is nullable.
                objCommand.CommandText = "ALTER TABLE Vales_Movimientos DROP PK_Vales_Movimientos"
                objCommand.ExecuteNonQuery()
                objCommand.CommandText = "ALTER TABLE Vales_Movimientos DROP CONSTRAINT DF_Vales_Movimientos_Num_Vale"
                objCommand.ExecuteNonQuery()
                objCommand.CommandText = "ALTER TABLE Vales_Movimientos DROP COLUMN Num_Vale"
                objCommand.ExecuteNonQuery()
                objCommand.CommandText = "ALTER TABLE Vales_Movimientos ADD Num_Vale VARCHAR(50) NULL"
                objCommand.ExecuteNonQuery()
                objCommand.CommandText = "ALTER TABLE Vales_Movimientos ADD CONSTRAINT DF_Vales_Movimientos_Num_Vale DEFAULT ('') FOR Num_Vale"
                objCommand.ExecuteNonQuery()
                objCommand.CommandText = "UPDATE Vales_Movimientos SET Num_Vale = Num_ValeTemp"
                objCommand.ExecuteNonQuery()
                objCommand.CommandText = "ALTER TABLE Vales_Movimientos DROP COLUMN Num_ValeTemp"
                objCommand.ExecuteNonQuery()

                Console.WriteLine("CheckValesMovimientos - OK")

            Else

                Console.WriteLine("CheckValesMovimientos - NOP")

            End If

        Catch ex As Exception

            Console.WriteLine("CheckValesMovimientos - Error")
            Console.WriteLine(ex.Message)

        Finally
            If Not objDataReader Is Nothing Then objDataReader = Nothing
            If Not objCommand Is Nothing Then objCommand.Dispose()
            If Not objConn Is Nothing Then
                If objConn.State = ConnectionState.Open Then objConn.Close()
                objConn.Dispose()
            End If
        End Try

        Console.WriteLine("CheckValesMovimientos - Fin")

        Return blnOk

    End Function


    ''' <summary>
    ''' Applies the same xtype-60 to VARCHAR(50) conversion to Reservas_Historico.Num_Vale, with the
    ''' same steps as for Tpv_Tickets_Vales: temporary column, trimmed copy, default dropped and
    ''' recreated, copy back.
    ''' </summary>
    Private Function CheckReservasHistorico(ByVal servidor As String, ByVal database As String, ByVal user As String, ByVal password As String) As Boolean

        Dim objCommand As System.Data.SqlClient.SqlCommand
        Dim objConn As System.Data.SqlClient.SqlConnection
        Dim objDataReader As System.Data.SqlClient.SqlDataReader

        Dim strSql As String = "SELECT SO.NAME FROM sysobjects SO INNER JOIN syscolumns SC ON SO.ID = SC.ID WHERE SO.XTYPE = 'U' AND SO.NAME = 'Reservas_Historico' AND SC.Name = 'Num_Vale' AND SC.XTYPE = 60"

        Dim blnOk As Boolean

        objConn = Nothing
        objCommand = Nothing
        objDataReader = Nothing
        blnOk = False

        Console.WriteLine("CheckReservasHistorico - Inicio")

        Try
            If user = Nothing Then
                objConn = New System.Data.SqlClient.SqlConnection("Data Source=" & servidor & ";Initial Catalog=" & database & ";Trusted_Connection=True;")
            Else
                objConn = New System.Data.SqlClient.SqlConnection("Data Source=" & servidor & ";Initial Catalog=" & database & ";User Id=" & user & ";Password=" & password & ";")
            End If
            objConn.Open()
            objCommand = New System.Data.SqlClient.SqlCommand(strSql, objConn)
            objDataReader = objCommand.ExecuteReader
            blnOk = objDataReader.Read
            objDataReader.Close()

            If blnOk = True Then

                objCommand.CommandText = "ALTER TABLE Reservas_Historico ADD Num_ValeTemp VARCHAR(50) NULL"
                objCommand.ExecuteNonQuery()
                objCommand.CommandText = "UPDATE Reservas_Historico SET Num_ValeTemp = CONVERT(VARCHAR, Num_Vale)"
                objCommand.ExecuteNonQuery()
                objCommand.CommandText = "UPDATE Reservas_Historico SET Num_ValeTemp = REPLACE(Num_ValeTemp, '.00', '')"
                objCommand.ExecuteNonQuery()
                objCommand.CommandText = "ALTER TABLE Reservas_Historico DROP CONSTRAINT DF_Reservas_Historico_Num_Vale"
                objCommand.ExecuteNonQuery()
                objCommand.CommandText = "ALTER TABLE Reservas_Historico DROP COLUMN Num_Vale"
                objCommand.ExecuteNonQuery()
                objCommand.CommandText = "ALTER TABLE Reservas_Historico ADD Num_Vale VARCHAR(50) NULL"
                objCommand.ExecuteNonQuery()
                objCommand.CommandText = "ALTER TABLE Reservas_Historico ADD CONSTRAINT DF_Reservas_Historico_Num_Vale DEFAULT ('') FOR Num_Vale"
                objCommand.ExecuteNonQuery()
                objCommand.CommandText = "UPDATE Reservas_Historico SET Num_Vale = Num_ValeTemp"
                objCommand.ExecuteNonQuery()
                objCommand.CommandText = "ALTER TABLE Reservas_Historico DROP COLUMN Num_ValeTemp"
                objCommand.ExecuteNonQuery()

                Console.WriteLine("CheckReservasHistorico - OK")

            Else

                Console.WriteLine("CheckReservasHistorico - NOP")

            End If

        Catch ex As Exception

            Console.WriteLine("CheckReservasHistorico - Error")
            Console.WriteLine(ex.Message)

        Finally
            If Not objDataReader Is Nothing Then objDataReader = Nothing
            If Not objCommand Is Nothing Then objCommand.Dispose()
            If Not objConn Is Nothing Then
                If objConn.State = ConnectionState.Open Then objConn.Close()
                objConn.Dispose()
            End If
        End Try

        Console.WriteLine("CheckReservasHistorico - Fin")

        Return blnOk

    End Function

    ''' <summary>
    ''' When Regularizaciones_Claves already exists, this does nothing more, prints neither OK nor
    ''' NOP and returns True. Otherwise, if a table Claves has a Codigo column of xtype 56, it drops
    ''' PK_Claves, renames the table to Regularizaciones_Claves and renames Codigo to Cod_RegClave.
    ''' The function also returns True after a successful rename.
    ''' </summary>
    Private Function CheckRegularizacionesClaves(ByVal servidor As String, ByVal database As String, ByVal user As String, ByVal password As String) As Boolean

        Dim objCommand As System.Data.SqlClient.SqlCommand
        Dim objConn As System.Data.SqlClient.SqlConnection = Nothing
        Dim objDataReader As System.Data.SqlClient.SqlDataReader = Nothing

        Dim strSql As String
        Dim blnOk As Boolean = False

        objCommand = Nothing

        Console.WriteLine("CheckRegularizacionesClaves - Inicio")

        Try
            If user = Nothing Then
                objConn = New System.Data.SqlClient.SqlConnection("Data Source=" & servidor & ";Initial Catalog=" & database & ";Trusted_Connection=True;")
            Else
                objConn = New System.Data.SqlClient.SqlConnection("Data Source=" & servidor & ";Initial Catalog=" & database & ";User Id=" & user & ";Password=" & password & ";")
            End If
            objConn.Open()

            strSql = "SELECT * FROM sysobjects WHERE XTYPE = 'U' AND NAME = 'Regularizaciones_Claves'"
            objCommand = New System.Data.SqlClient.SqlCommand(strSql, objConn)
            objDataReader = objCommand.ExecuteReader
            blnOk = objDataReader.Read
            objDataReader.Close()

            If blnOk = False Then

                strSql = "SELECT SO.NAME FROM sysobjects SO INNER JOIN syscolumns SC ON SO.ID = SC.ID WHERE SO.XTYPE = 'U' AND SO.NAME = 'Claves' AND SC.Name = 'Codigo' AND SC.XTYPE = 56"
                ' This is a second command on the same open connection; the first reader has
                ' already been closed, so the new query can run.
                objCommand = New System.Data.SqlClient.SqlCommand(strSql, objConn)
                objDataReader = objCommand.ExecuteReader
                blnOk = objDataReader.Read
                objDataReader.Close()

                If blnOk Then

                    ' The primary key is dropped before the renames and is not recreated in this
                    ' method.
                    objCommand.CommandText = "ALTER TABLE Claves DROP CONSTRAINT PK_Claves"
                    objCommand.ExecuteNonQuery()
                    objCommand.CommandText = "sp_rename 'Claves', 'Regularizaciones_Claves'"
                    objCommand.ExecuteNonQuery()
                    ' The column rename has to name the table by its new name, because the table
                    ' rename has already run.
                    objCommand.CommandText = "sp_rename 'Regularizaciones_Claves.Codigo', 'Cod_RegClave', 'COLUMN'"
                    objCommand.ExecuteNonQuery()

                    Console.WriteLine("CheckRegularizacionesClaves - OK")
                Else

                    Console.WriteLine("CheckRegularizacionesClaves - NOP")

                End If

            End If

        Catch ex As Exception

            Console.WriteLine("CheckRegularizacionesClaves - Error")
            Console.WriteLine(ex.Message)

        Finally
            If Not objDataReader Is Nothing Then objDataReader = Nothing
            If Not objCommand Is Nothing Then objCommand.Dispose()
            If Not objConn Is Nothing Then
                If objConn.State = ConnectionState.Open Then objConn.Close()
                objConn.Dispose()
            End If
        End Try

        Console.WriteLine("CheckRegularizacionesClaves - Fin")

        Return blnOk

    End Function

    ''' <summary>
    ''' Renames the table Articulos_Ventas_Dia_Exportar to Articulos_Ventas_Dia_ExportarPdte when it
    ''' exists. If both names already exist, sp_rename fails and the error is printed. Once renamed,
    ''' later runs find no source table and print NOP.
    ''' </summary>
    Private Function CheckArticulosVentasDiaExportar(ByVal servidor As String, ByVal database As String, ByVal user As String, ByVal password As String) As Boolean

        Dim objCommand As System.Data.SqlClient.SqlCommand
        Dim objConn As System.Data.SqlClient.SqlConnection
        Dim objDataReader As System.Data.SqlClient.SqlDataReader

        Dim strSql As String = "SELECT SO.NAME FROM sysobjects SO WHERE SO.XTYPE = 'U' AND SO.NAME = 'Articulos_Ventas_Dia_Exportar'"

        Dim blnOk As Boolean

        objConn = Nothing
        objCommand = Nothing
        objDataReader = Nothing
        blnOk = False

        Console.WriteLine("CheckArticulosVentasDiaExportar - Inicio")

        Try
            If user = Nothing Then
                objConn = New System.Data.SqlClient.SqlConnection("Data Source=" & servidor & ";Initial Catalog=" & database & ";Trusted_Connection=True;")
            Else
                objConn = New System.Data.SqlClient.SqlConnection("Data Source=" & servidor & ";Initial Catalog=" & database & ";User Id=" & user & ";Password=" & password & ";")
            End If
            objConn.Open()
            objCommand = New System.Data.SqlClient.SqlCommand(strSql, objConn)
            objDataReader = objCommand.ExecuteReader
            blnOk = objDataReader.Read
            objDataReader.Close()

            If blnOk = True Then

                objCommand.CommandText = "sp_rename 'Articulos_Ventas_Dia_Exportar', 'Articulos_Ventas_Dia_ExportarPdte'"
                objCommand.ExecuteNonQuery()

                Console.WriteLine("CheckArticulosVentasDiaExportar - OK")

            Else

                Console.WriteLine("CheckArticulosVentasDiaExportar - NOP")

            End If

        Catch ex As Exception

            Console.WriteLine("CheckArticulosVentasDiaExportar - Error")
            Console.WriteLine(ex.Message)

        Finally
            If Not objDataReader Is Nothing Then objDataReader = Nothing
            If Not objCommand Is Nothing Then objCommand.Dispose()
            If Not objConn Is Nothing Then
                If objConn.State = ConnectionState.Open Then objConn.Close()
                objConn.Dispose()
            End If
        End Try

        Console.WriteLine("CheckArticulosVentasDiaExportar - Fin")

        Return blnOk

    End Function

    ''' <summary>
    ''' Renames the column Venta of Aplicaciones_Exportar to Articulos_Ventas_Dia when it has xtype
    ''' 60; the column type is left unchanged. After the rename no column is named Venta, so later
    ''' runs print NOP.
    ''' </summary>
    Private Function CheckAplicacionesExportar(ByVal servidor As String, ByVal database As String, ByVal user As String, ByVal password As String) As Boolean

        Dim objCommand As System.Data.SqlClient.SqlCommand
        Dim objConn As System.Data.SqlClient.SqlConnection
        Dim objDataReader As System.Data.SqlClient.SqlDataReader

        Dim strSql As String = "SELECT SO.NAME FROM sysobjects SO INNER JOIN syscolumns SC ON SO.ID = SC.ID WHERE SO.XTYPE = 'U' AND SO.NAME = 'Aplicaciones_Exportar' AND SC.Name = 'Venta' AND SC.XTYPE = 60"

        Dim blnOk As Boolean

        objConn = Nothing
        objCommand = Nothing
        objDataReader = Nothing
        blnOk = False

        Console.WriteLine("CheckAplicacionesExportar - Inicio")

        Try
            If user = Nothing Then
                objConn = New System.Data.SqlClient.SqlConnection("Data Source=" & servidor & ";Initial Catalog=" & database & ";Trusted_Connection=True;")
            Else
                objConn = New System.Data.SqlClient.SqlConnection("Data Source=" & servidor & ";Initial Catalog=" & database & ";User Id=" & user & ";Password=" & password & ";")
            End If
            objConn.Open()
            objCommand = New System.Data.SqlClient.SqlCommand(strSql, objConn)
            objDataReader = objCommand.ExecuteReader
            blnOk = objDataReader.Read
            objDataReader.Close()

            If blnOk = True Then

                objCommand.CommandText = "sp_rename 'Aplicaciones_Exportar.Venta', 'Articulos_Ventas_Dia', 'COLUMN'"
                objCommand.ExecuteNonQuery()

                Console.WriteLine("CheckAplicacionesExportar - OK")

            Else

                Console.WriteLine("CheckAplicacionesExportar - NOP")

            End If

        Catch ex As Exception

            Console.WriteLine("CheckAplicacionesExportar - Error")
            Console.WriteLine(ex.Message)

        Finally
            If Not objDataReader Is Nothing Then objDataReader = Nothing
            If Not objCommand Is Nothing Then objCommand.Dispose()
            If Not objConn Is Nothing Then
                If objConn.State = ConnectionState.Open Then objConn.Close()
                objConn.Dispose()
            End If
        End Try

        Console.WriteLine("CheckAplicacionesExportar - Fin")

        Return blnOk

    End Function

    ''' <summary>
    ''' A general table rename used for the fixed list in Main. It checks whether the source and
    ''' destination names exist in the given database and renames only when the source exists and
    ''' the destination does not. Both names travel as parameters rather than as SQL text.
    ''' </summary>
    Private Function RenameTable(ByVal servidor As String, ByVal database As String, ByVal user As String, ByVal password As String, ByVal stTablaOrigen As String, ByVal strTablaDestino As String) As Boolean

        Dim objCommand As System.Data.SqlClient.SqlCommand
        Dim objConn As System.Data.SqlClient.SqlConnection = Nothing
        Dim objDataReader As System.Data.SqlClient.SqlDataReader = Nothing

        Dim strSql As String
        Dim blnExisteOrigen As Boolean = False
        Dim blnExisteDestino As Boolean = False

        objCommand = Nothing

        Console.WriteLine("RenameTable : " & database & ".dbo." & stTablaOrigen & " - Inicio")

        Try
            If user = Nothing Then
                objConn = New System.Data.SqlClient.SqlConnection("Data Source=" & servidor & ";Initial Catalog=" & database & ";Trusted_Connection=True;")
            Else
                objConn = New System.Data.SqlClient.SqlConnection("Data Source=" & servidor & ";Initial Catalog=" & database & ";User Id=" & user & ";Password=" & password & ";")
            End If
            objConn.Open()

            ' The database name is placed in a bracketed identifier with each "]" doubled, so the
            ' identifier stays well formed. Example: "My]Db" becomes "[My]]Db]". The table name is
            ' bound as @Nombre.
            strSql = "SELECT SO.NAME FROM [" & Replace(database, "]", "]]") & "].dbo.sysobjects SO WHERE SO.XTYPE = 'U' AND SO.NAME = @Nombre"
            objCommand = New System.Data.SqlClient.SqlCommand(strSql, objConn)
            objCommand.Parameters.AddWithValue("@Nombre", stTablaOrigen)
            objDataReader = objCommand.ExecuteReader
            blnExisteOrigen = objDataReader.Read
            objDataReader.Close()

            ' The same query is run with the destination name, so the rename below cannot
            ' overwrite an existing table.
            strSql = "SELECT SO.NAME FROM [" & Replace(database, "]", "]]") & "].dbo.sysobjects SO WHERE SO.XTYPE = 'U' AND SO.NAME = @Nombre"
            objCommand = New System.Data.SqlClient.SqlCommand(strSql, objConn)
            objCommand.Parameters.AddWithValue("@Nombre", strTablaDestino)
            objDataReader = objCommand.ExecuteReader
            blnExisteDestino = objDataReader.Read
            objDataReader.Close()

            ' If both tables exist, or neither does, the method prints NOP and changes nothing.
            If blnExisteOrigen = True And blnExisteDestino = False Then

                ' The parameters are cleared because the command still holds @Nombre from the
                ' existence query. sp_rename runs in the connection's initial database, which is
                ' the same database named in the checks above.
                objCommand.CommandText = "EXEC sp_rename @Origen, @Destino"
                objCommand.Parameters.Clear()
                objCommand.Parameters.AddWithValue("@Origen", stTablaOrigen)
                objCommand.Parameters.AddWithValue("@Destino", strTablaDestino)
                objCommand.ExecuteNonQuery()

                Console.WriteLine("RenameTable : " & database & ".dbo." & stTablaOrigen & " - OK")

            Else

                Console.WriteLine("RenameTable : " & database & ".dbo." & stTablaOrigen & " - NOP")

            End If

        Catch ex As Exception

            Console.WriteLine("RenameTable : " & database & ".dbo." & stTablaOrigen & " - Error")
            Console.WriteLine(ex.Message)

        Finally
            If Not objDataReader Is Nothing Then objDataReader = Nothing
            If Not objCommand Is Nothing Then objCommand.Dispose()
            If Not objConn Is Nothing Then
                If objConn.State = ConnectionState.Open Then objConn.Close()
                objConn.Dispose()
            End If
        End Try

        Console.WriteLine("RenameTable : " & database & ".dbo." & stTablaOrigen & " - Fin")

        ' The result is computed from the two existence checks, and Main does not use it.
        Return blnExisteOrigen And (Not blnExisteDestino)

    End Function


End Module
