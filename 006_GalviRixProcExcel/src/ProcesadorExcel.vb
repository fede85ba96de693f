' Fills an Excel template with accounting figures. Execute loads the source workbook, walks every
' allocated cell of every worksheet and rewrites cells whose text holds lookup calls such as
' saldo("4300"), then saves the result to the target file. The properties must be set before
' Execute, which opens the connection and builds the company filter in fields that GetSaldo and
' GetEmpresa read during the walk. ProcesarCelda finds the calls in a cell, GetValue turns one
' call into text, and GetSaldo runs a stored procedure for each balance. Existe_Cuenta searches
' the source workbook for a plain saldo call on one account, and Show opens the target file.
Imports System.Runtime.InteropServices
Imports System.Text.RegularExpressions
Imports GemBox
Imports GemBox.Spreadsheet
Imports System.Data.SqlClient

''' <summary>
''' AutoDual exposes the public properties and methods to COM clients through a dual class
''' interface, which is why the class keeps a parameterless constructor and is configured through
''' properties.
''' </summary>
<ClassInterface(ClassInterfaceType.AutoDual)> _
Public Class ProcesadorExcel

    Private _sourceFileName As String
    Private _targetFileName As String
    Private _connectionString As String
    Private _empresa As String
    Private _ejercicio As Int16
    ''' <summary>
    ''' Month numbers of the default range, used when a cell call gives fewer than three arguments;
    ''' for desde and hasta a value of 0 prints "Apertura" instead of a month name.
    ''' </summary>
    Private _mesInicial As Byte
    Private _mesFinal As Byte
    ''' <summary>
    ''' Offset added by GetNombreMes to turn a period month into a calendar month.
    ''' </summary>
    Private _mesCierre As Byte
    Private _dpto As Int16
    ''' <summary>
    ''' Opened at the start of Execute and closed in its Finally, so GetSaldo and GetEmpresa can
    ''' only run during Execute.
    ''' </summary>
    Private sqlConn As SqlConnection
    Private sqlEmpresa As String

    Public Sub New()
        Call GemBox.Spreadsheet.SpreadsheetInfo.SetLicense("YOUR-GEMBOX-LICENSE-KEY")
    End Sub
    Public Property SourceFileName() As String
        Get
            Return _sourceFileName
        End Get
        Set(ByVal value As String)
            _sourceFileName = value
        End Set
    End Property
    Public Property TargetFileName() As String
        Get
            Return _targetFileName
        End Get
        Set(ByVal value As String)
            _targetFileName = value
        End Set
    End Property
    Public Property ConnectionString() As String
        Get
            Return _connectionString
        End Get
        Set(ByVal value As String)
            _connectionString = value
        End Set
    End Property
    Public Property Empresa() As String
        Get
            Return _empresa
        End Get
        Set(ByVal value As String)
            _empresa = value
        End Set
    End Property
    Public Property Ejercicio() As Int16
        Get
            Return _ejercicio
        End Get
        Set(ByVal value As Int16)
            _ejercicio = value
        End Set
    End Property
    Public Property MesInicial() As Byte
        Get
            Return _mesInicial
        End Get
        Set(ByVal value As Byte)
            _mesInicial = value
        End Set
    End Property
    Public Property MesFinal() As Byte
        Get
            Return _mesFinal
        End Get
        Set(ByVal value As Byte)
            _mesFinal = value
        End Set
    End Property
    Public Property MesCierre() As Byte
        Get
            Return _mesCierre
        End Get
        Set(ByVal value As Byte)
            _mesCierre = value
        End Set
    End Property
    Public Property Dpto() As Int16
        Get
            Return _dpto
        End Get
        Set(ByVal value As Int16)
            _dpto = value
        End Set
    End Property

    Public Sub Execute()
        Dim colEmpresas() As String
        Dim empresa As String
        Dim ec As ExcelCell
        Dim cellValue As String
        Dim message As String = String.Empty

        ' The license is set again here as well as in the constructor.
        SpreadsheetInfo.SetLicense("YOUR-GEMBOX-LICENSE-KEY")

        'codigo empresa
        If (IsNumeric(_empresa)) Then
            sqlEmpresa = " Cod_Empresa=" & _empresa
        Else
            colEmpresas = _empresa.Split(";")
            sqlEmpresa = ""
            For Each empresa In colEmpresas
                If IsNumeric(empresa) Then
                    sqlEmpresa &= " OR Cod_Empresa=" & empresa
                Else
                    sqlEmpresa &= " OR Cod_Empresa='" & empresa.Replace("'", "''") & "'"
                End If
            Next
            ' Substring(3) drops the leading " OR": "1;A" builds " OR Cod_Empresa=1 OR
            ' Cod_Empresa='A'", which becomes "( Cod_Empresa=1 OR Cod_Empresa='A')".
            sqlEmpresa = "(" & sqlEmpresa.Substring(3) & ")"
        End If

        ' Load Excel file.
        Try

            ' The connection is opened before the workbook is loaded because every balance lookup
            ' during the cell walk runs on it.
            sqlConn = New SqlClient.SqlConnection(_connectionString)
            sqlConn.Open()

            Dim ef As ExcelFile = ExcelFile.Load(_sourceFileName)

            ' For every worksheet in Excel file do 
            '   search for every cell with start "=Fórmula"
            '   if exists, change cell value substituing the formula content
            For Each ew As ExcelWorksheet In ef.Worksheets
                ' Each worksheet is made active while it is processed; after the loop the first
                ' sheet is made active again so the saved file opens on it.
                ef.Worksheets.ActiveWorksheet = ew

                For Each er As ExcelRow In ew.Rows
                    For Each ec In er.AllocatedCells
                        If ec.Value IsNot Nothing Then
                            cellValue = ec.Value.ToString()
                            ' ProcesarCelda rewrites cellValue by reference and returns True only
                            ' when it replaced a call; otherwise the cell is left untouched.
                            If ProcesarCelda(cellValue) Then
                                ' A result starting with "=" comes from a cell prefixed with "_"
                                ' and is stored as a formula, so Excel evaluates it; any other
                                ' result is stored as plain text.
                                If cellValue(0) = "=" Then
                                    ec.Formula = cellValue
                                Else
                                    ec.Value = cellValue
                                End If
                            End If
                        End If
                    Next
                Next
                ' Formula display is switched off so the sheet shows the computed values rather
                ' than the formula text.
                ew.ViewOptions.ShowFormulas = False
            Next

            ef.Worksheets.ActiveWorksheet = ef.Worksheets(0)

            ' Save Excel file.
            ef.Save(_targetFileName)

        Catch ex As Exception
            ' Errors are only shown in a message box and not rethrown, so the caller cannot tell a
            ' failed run from a good one; an error before the save leaves the target file
            ' unwritten.
            MsgBox(ex.Message, MsgBoxStyle.Critical, "ProcesadorExcel::Execute")
        Finally
            If sqlConn IsNot Nothing Then
                If sqlConn.State = ConnectionState.Open Then
                    sqlConn.Close()
                End If
                sqlConn.Dispose()
            End If
        End Try
    End Sub
    ''' <summary>
    ''' Worked case: `_Saldo("4300")` loses the "_" and is lowercased to `saldo("4300")`. The call
    ''' regex finds it, the name is "saldo" and the argument list is "4300". If GetValue returns
    ''' "1234.5", the text becomes "1234.5" and then "=(1234.5)", and the function returns True.
    ''' </summary>
    Private Function ProcesarCelda(ByRef cellValue As String) As Boolean
        Dim lExit As Boolean
        Dim bPosibleFormula As Boolean = False

        If cellValue.Length > 1 Then
            ' A leading "_" marks a cell whose result should become a formula; the check needs at
            ' least two characters so a lone "_" stays text.
            bPosibleFormula = cellValue.Substring(0, 1) = "_"
            If bPosibleFormula Then
                cellValue = cellValue.Substring(1)
            End If
        End If
        cellValue = cellValue.ToLower()
        ' Spanish "si(" becomes Excel's IF(; because the call regex only starts on a lowercase
        ' letter, IF is not taken as a lookup.
        cellValue = cellValue.Replace("si(", "IF(") 'tranformar

        Dim matchFunction As Match
        Dim matchFuncion As Match
        Dim funcionName As String
        Dim funcionParams As String
        Dim funcionArgs() As String
        Dim funcionValue As String


        ' A call is a lowercase letter followed by at least one word character and a parenthesised
        ' list without a closing parenthesis inside, so one-letter names are never matched.
        matchFunction = Regex.Match(cellValue, "[a-z]\w+\([^)]*\)")
        Do While matchFunction.Success
            funcionName = matchFunction.Value

            ' Obtengo el nombre la función
            funcionName = Regex.Match(funcionName, "^\w+").Value

            ' busco sus parámetros; si existen
            matchFuncion = Regex.Match(matchFunction.Value, "\([^(]+[^)]+\)")
            If matchFuncion.Success Then
                ' Parentheses and double quotes are stripped, so ("4300",1,6) becomes 4300,1,6
                ' before it is split on commas.
                funcionParams = Regex.Replace(matchFuncion.Value, "[\(\)]|[\""]", "")
                If funcionParams.Length > 0 Then
                    '  si existe más de un parámetro se espera que vengan separados por coma
                    funcionArgs = funcionParams.Split(",")
                End If
            End If

            funcionValue = GetValue(funcionName, funcionArgs)

            ' An empty value means the name is unknown or the lookup gave nothing; the call stays
            ' in the text. The returned flag follows the last call found in the loop.
            If funcionValue = "" Then
                lExit = False
            Else
                ' reemplazar el ocurrencia encontrada por su valor
                cellValue = cellValue.Replace(matchFunction.Value, funcionValue)
                lExit = True
            End If

            matchFunction = matchFunction.NextMatch()
        Loop

        If (lExit And bPosibleFormula) Then
            ' Parentheses keep the substituted expression grouped as one formula.
            cellValue = "=(" & cellValue & ")"
        End If

        Return lExit
    End Function
    ''' <summary>
    ''' prms(0) is the account, prms(1) and prms(2) the months when at least three arguments are
    ''' given, and prms(3) the department only when there are exactly four; saldo("4300",1,6,2)
    ''' gives account 4300, months 1 to 6 and department 2. Non-numeric or out-of-range month or
    ''' department text makes Byte.Parse throw, and Execute reports the error.
    ''' </summary>
    Private Function GetValue(ByVal nombre As String, ByVal prms() As String) As String
        Dim mesInicio As Int16 = _mesInicial
        Dim mesFinal As Int16 = _mesFinal
        Dim Value As String = ""
        Dim valueCuenta As String = ""
        Dim dpto As Int16 = 0

        ' valueCuenta ver datos
        If (Not prms Is Nothing) Then
            If prms.Length >= 1 Then
                valueCuenta = prms(0)

                If prms.Length >= 3 Then
                    mesInicio = Byte.Parse(prms(1))
                    mesFinal = Byte.Parse(prms(2))

                    If prms.Length = 4 Then
                        dpto = Byte.Parse(prms(3))
                    End If
                End If
            End If
        End If

        Select Case nombre
            Case "saldo"
                ' Decimal text follows the current culture; commas become points so a value such
                ' as 1234,5 reads as 1234.5 inside an Excel formula.
                Value = GetSaldo(valueCuenta, _ejercicio, 0, mesInicio, mesFinal, dpto).ToString() _
                           .Replace(",", ".")
            ' Names ending in "a", and saldoej, query the previous year (Ejercicio - 1); the
            ' others query the current year.
            Case "saldoa"
                Value = GetSaldo(valueCuenta, CType(_ejercicio - 1, Int16), 0, mesInicio, mesFinal, dpto) _
                            .ToString().Replace(",", ".")
            Case "saldoej"
                Value = GetSaldo(valueCuenta, CType(_ejercicio - 1, Int16), 0, mesInicio, mesFinal, dpto) _
                            .ToString().Replace(",", ".")
            Case "debe", "debem"
                Value = GetSaldo(valueCuenta, _ejercicio, 1, mesInicio, mesFinal, dpto) _
                            .ToString().Replace(",", ".")
            Case "debea", "debema"
                Value = GetSaldo(valueCuenta, CType(_ejercicio - 1, Int16), 1, mesInicio, mesFinal, dpto) _
                            .ToString().Replace(",", ".")
            Case "haber", "haberm"
                Value = GetSaldo(valueCuenta, _ejercicio, 2, mesInicio, mesFinal, dpto) _
                            .ToString().Replace(",", ".")
            Case "habera", "haberma"
                Value = GetSaldo(valueCuenta, CType(_ejercicio - 1, Int16), 2, mesInicio, mesFinal, dpto) _
                            .ToString().Replace(",", ".")
            Case "ejercicio"
                Value = _ejercicio.ToString()
            Case "empresa"
                Value = GetEmpresa()
            Case "desde"
                ' The "Apertura" check uses the property, but the month shown comes from
                ' mesInicio, which may come from the cell's arguments.
                If _mesInicial = 0 Then
                    Value = "Desde: Apertura"
                Else
                    Value = "Desde: " & GetNombreMes(Byte.Parse(mesInicio.ToString()))
                End If
            Case "hasta"
                If _mesFinal = 0 Then
                    Value = "Hasta: Apertura"
                Else
                    Value = "Hasta: " & GetNombreMes(Byte.Parse(mesFinal.ToString()))
                End If
            Case "apertura"
                ' Opening balances ignore any month range and send 0 for both months.
                Value = GetSaldo(valueCuenta, _ejercicio, 3, 0, 0, dpto).ToString().Replace(",", ".")
            Case "aperturaa"
                Value = GetSaldo(valueCuenta, CType(_ejercicio - 1, Int16), 3, 0, 0, dpto).ToString().Replace(",", ".")
            Case Else
                Value = ""
        End Select

        Return Value
    End Function
    ''' <summary>
    ''' Returns True on the first cell whose lowercased text contains saldo("account") exactly, with
    ''' no spaces and no month arguments. It returns False when there is no match, and also after an
    ''' error, once the message box has been shown.
    ''' </summary>
    Public Function Existe_Cuenta(ByVal strCuenta As String) As Boolean


        Dim bolResult As Boolean = False
        Dim ew As ExcelWorksheet


        Try

            Dim ef As ExcelFile = ExcelFile.Load(_sourceFileName)

            For Each ew In ef.Worksheets
                For Each er As ExcelRow In ew.Rows
                    Dim ec As ExcelCell

                    For Each ec In er.AllocatedCells
                        If ec.Value IsNot Nothing Then


                            If InStr(ec.Value.ToString().ToLower(), "saldo(""" & strCuenta & """)") > 0 Then
                                Existe_Cuenta = True
                                Exit Function
                            End If

                        End If
                    Next
                Next
            Next

            Return False
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "ProcesadorExcel::Existe_Cuenta")
        End Try
    End Function
    Public Sub Show()
        Dim objProcess As Process = Nothing
        Try
            objProcess = New Process()
            objProcess.StartInfo.FileName = _targetFileName
            ' Shell execution opens the file with the application associated with its extension;
            ' disposing the Process object afterwards does not close that application.
            objProcess.StartInfo.UseShellExecute = True
            objProcess.Start()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, "GalviRix.ProcExcel.ProcesadorExcel::Show")
        Finally
            objProcess.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' tipo selects the procedure: 0 balance, 1 debit, 2 credit, 3 opening balance. The scalar
    ''' result is rounded to two decimals.
    ''' </summary>
    Private Function GetSaldo(ByVal cuenta As String, ByVal ej As Int16, ByVal tipo As Int16, ByVal mesI As Int16, ByVal mesF As Int16, ByVal dpto As Int16) As Decimal
        Dim vResult As Decimal
        Dim strCommand As String = String.Empty
        Dim cmd As SqlCommand
        Dim dValue As Decimal

        If tipo <> 3 Then
            ' For the three period queries the account is sent as condition text, e.g. "4300"
            ' becomes " (Cuenta ='4300')"; opening balances receive the raw account.
            cuenta = " (Cuenta ='" & cuenta.Replace("'", "''") & "')"
        End If

        ' @Dpto is the cell's department where it gives one, else the Dpto property.
        If (dpto = 0) Then
            dpto = _dpto
        End If

        Select Case tipo
            Case 0
                ' The procedure name is the first statement of the batch, so SQL Server runs it
                ' without EXEC, with the added parameters bound by name.
                strCommand = "con_DevSaldoMesBalance @Empresa, @Ejercicio, @Cuenta, @MesI, @MesF, @Dpto"
            Case 1
                strCommand = "con_DevDebeMesBalance @Empresa, @Ejercicio, @Cuenta, @MesI, @MesF, @Dpto"
            Case 2
                strCommand = "con_DevHaberMesBalance @Empresa, @Ejercicio, @Cuenta, @MesI, @MesF, @Dpto"
            Case 3
                strCommand = "con_DevApertura @Empresa, @Ejercicio, @Cuenta, @Dpto"
        End Select

        Try
            cmd = New SqlCommand(strCommand, sqlConn)
            If tipo = 3 Then
                ' Opening balances receive the raw Empresa text; the other queries receive the
                ' filter built in Execute.
                cmd.Parameters.AddWithValue("@Empresa", _empresa)
            Else
                cmd.Parameters.AddWithValue("@Empresa", sqlEmpresa)
            End If
            cmd.Parameters.AddWithValue("@Ejercicio", ej)
            cmd.Parameters.AddWithValue("@Cuenta", cuenta)
            cmd.Parameters.AddWithValue("@MesI", mesI)
            cmd.Parameters.AddWithValue("@MesF", mesF)
            cmd.Parameters.AddWithValue("@Dpto", dpto)
            dValue = CType(cmd.ExecuteScalar(), Decimal)
            cmd.Dispose()

            vResult = Decimal.Round(dValue, 2)

        Catch ex As SqlException
            ' A server error or timeout gives no balance: Execute shows it and saves no report.
            Throw
        Catch ex As Exception
            ' A null result or a value that cannot convert to Decimal yields 0, so the cell shows
            ' zero instead of stopping the run.
            vResult = 0
        End Try


        Return vResult

    End Function

    ''' <summary>
    ''' A numeric code is looked up by name, giving "Empresa: 5 - &lt;name&gt;". If no row is found
    ''' the result is empty, and the cell call is left in place. A code list is printed as typed.
    ''' </summary>
    Private Function GetEmpresa() As String
        Dim value As String = String.Empty
        Dim cmd As SqlCommand
        Dim dr As SqlDataReader

        If IsNumeric(_empresa) Then
            cmd = New SqlCommand("SELECT Nombre FROM Empresas WHERE Codigo=@Codigo", sqlConn)
            cmd.Parameters.AddWithValue("@Codigo", _empresa)
            dr = cmd.ExecuteReader()
            If dr.Read() Then
                value = "Empresa: " & _empresa & " - " & dr("Nombre").ToString()
            End If
            dr.Close()
            dr = Nothing
            cmd.Dispose()
            Return value
        Else
            Return "Empresa: " & _empresa
        End If

    End Function
    Private Function GetNombreMes(ByVal mes As Byte) As String
        ' Adds the closing-month offset and wraps past December: with MesCierre 6, month 9 gives
        ' 15, which becomes 3 ("Marzo"). A result of 0 gives an empty name.
        mes = IIf(_mesCierre + mes > 12, _mesCierre + mes - 12, _mesCierre + mes)
        Select Case mes
            Case 1
                Return "Enero"
            Case 2
                Return "Febrero"
            Case 3
                Return "Marzo"
            Case 4
                Return "Abril"
            Case 5
                Return "Mayo"
            Case 6
                Return "Junio"
            Case 7
                Return "Julio"
            Case 8
                Return "Agosto"
            Case 9
                Return "Septiembre"
            Case 10
                Return "Octubre"
            Case 11
                Return "Noviembre"
            Case 12
                Return "Diciembre"
            Case Else
                Return String.Empty
        End Select

    End Function
    ''' <summary>
    ''' Takes the first three runs of digits in order: "cta 4300 meses 1 a 6" gives account "4300",
    ''' months 1 and 6. With fewer than three runs the outputs stay cleared.
    ''' </summary>
    Private Sub GetInfoFromText(ByVal text As String, ByRef cuenta As String, ByRef mesI As Int16, ByRef mesF As Int16)
        Dim match As Match
        Dim r As Regex

        r = New Regex(".*?(\d+).*?(\d+).*?(\d+)", RegexOptions.Singleline Or RegexOptions.IgnoreCase)
        match = r.Match(text)

        cuenta = String.Empty
        mesI = 0
        mesF = 0
        If (match.Success) Then
            cuenta = match.Groups(1).ToString()
            mesI = match.Groups(2).Value
            mesF = match.Groups(3).Value
        End If
    End Sub
End Class
