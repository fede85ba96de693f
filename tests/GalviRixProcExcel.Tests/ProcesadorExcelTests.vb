Imports System.IO
Imports System.Text.RegularExpressions
Imports ClosedXML.Excel
Imports GalviRix.ProcExcel
Imports Xunit

' ProcesadorExcel as an office program drives it: a template made here, the accounting procedures
' of examples/ProcExcelExample/Contab.sql installed on the SQL Server stand-in.
Public Class ProcesadorExcelTests
    Implements IDisposable

    ''' <summary>
    ''' Each test gets its own instance, so each test gets its own folder and template and result
    ''' files are never shared.
    ''' </summary>
    Private ReadOnly folder As String = Path.Combine(Path.GetTempPath(), "procexcel" & Guid.NewGuid().ToString("N"))

    Public Sub New()
        Directory.CreateDirectory(folder)
        ' The processor's message boxes are answered, and their text kept.
        Dialogs.Reset()
        Dialogs.Answer()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The recursive delete removes the template and any result together with the folder.
        Directory.Delete(folder, True)
    End Sub

    Private Shared Function Contab() As String
        ' Climbs four folders from the test output directory to reach the examples folder, so this
        ' depends on the build output layout.
        Dim script As String = File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../../examples/ProcExcelExample/Contab.sql"))
        ' The Multiline anchors match only lines holding nothing but GO. Each remaining non-blank
        ' chunk becomes one batch, so "A GO B GO" on separate lines gives two.
        Return StandIn.NewDatabase("Contab", Regex.Split(script, "^\s*GO\s*$", RegexOptions.Multiline).Where(Function(b) b.Trim() <> "").ToArray())
    End Function

    ' Writes the cells (address, text) as the template and fills it; returns the filled cells' text.
    Private Function Fill(database As String, empresa As String, setUp As Action(Of ProcesadorExcel), ParamArray cells As String()) As Dictionary(Of String, String)
        Dim template As String = Path.Combine(folder, "plantilla.xlsx")
        Using wb As New XLWorkbook()
            Dim ws As IXLWorksheet = wb.AddWorksheet("Balance")
            ' Arguments alternate address and text, so index i is an address and i+1 is its text.
            ' An odd count runs past the end.
            For i As Integer = 0 To cells.Length - 1 Step 2
                ws.Cell(cells(i)).Value = cells(i + 1)
            Next
            wb.SaveAs(template)
        End Using
        ' These defaults are set first so setUp can override them or act on the processor before
        ' Fill's own Execute.
        Dim excel As New ProcesadorExcel With {.SourceFileName = template, .TargetFileName = Path.Combine(folder, "resultado.xlsx"),
            .ConnectionString = StandIn.ConnectionString(database), .Empresa = empresa, .Ejercicio = 2026, .MesInicial = 1, .MesFinal = 12}
        If setUp IsNot Nothing Then setUp(excel)
        excel.Execute()
        Dim result As New Dictionary(Of String, String)
        Using wb As New XLWorkbook(excel.TargetFileName)
            For Each c As IXLCell In wb.Worksheet(1).CellsUsed()
                ' Formula cells are reported as "=" plus the A1 formula and other cells as text,
                ' keyed by relative address such as "A1".
                result(c.Address.ToStringRelative()) = If(c.HasFormula, "=" & c.FormulaA1, c.GetString())
            Next
        End Using
        Return result
    End Function

    <Fact>
    Public Sub Execute_ReplacesEveryPlaceholderWithTheServersFigures()
        Dim r = Fill(Contab(), "1", Sub(e) e.MesCierre = 0,
                     "A1", "saldo(""430"")", "A2", "saldoa(""430"")", "A3", "debe(""430"")", "A4", "debem(""430"",2,2)",
                     "A5", "haber(""430"")", "A6", "haberm(""431"",1,1)", "A7", "debea(""430"")", "A8", "habera(""430"")",
                     "A9", "apertura(""430"")", "A10", "aperturaa(""430"")", "A11", "ejercicio()", "A12", "empresa()",
                     "A13", "desde()", "A14", "hasta()", "A15", "_saldo(""430"")-saldo(""431"")", "A16", "_si(saldo(""430"")>100,1,0)",
                     "A17", "Texto libre", "A18", "otra(""430"")", "A19", "saldo(""430"",1,12,2)", "A20", "Total saldo(""430"")", "A21", "saldoEj(""430"")")

        Assert.Equal("450 400 500 300 50 75.5 500 100 1000 10", String.Join(" ", {"A1", "A2", "A3", "A4", "A5", "A6", "A7", "A8", "A9", "A10"}.Select(Function(a) r(a))))
        Assert.Equal("2026|Empresa: 1 - Acme|Desde: Enero|Hasta: Diciembre", String.Join("|", r("A11"), r("A12"), r("A13"), r("A14")))
        ' The leading underscore keeps the cell as a formula with each placeholder replaced by its
        ' figure. saldo("431") is -75.5, hence the double minus.
        Assert.Equal("=(450--75.5)", r("A15"))
        ' _si is written as IF.
        Assert.Equal("=(IF(450>100,1,0))", r("A16"))
        ' Plain text and an unknown function name are left as they are.
        Assert.Equal("Texto libre|otra(""430"")", r("A17") & "|" & r("A18"))
        ' Department 2 only, beside A1's all departments.
        Assert.Equal("300", r("A19"))
        ' A label before a placeholder stays, in lower case.
        Assert.Equal("total 450", r("A20"))
        ' saldoEj is the previous year's balance, as saldoa.
        Assert.Equal("400", r("A21"))
    End Sub

    <Fact>
    Public Sub Execute_WithACompanyList_AddsUpEveryCompanyListed()
        ' With "1;2", A1 reads 490 against 450 for company 1 alone, so company 2 adds 40.
        Dim r = Fill(Contab(), "1;2", Nothing, "A1", "saldo(""430"")", "A2", "empresa()")

        Assert.Equal("490", r("A1"))
        Assert.Equal("Empresa: 1;2", r("A2"))
    End Sub

    ' The same processor run a second time builds the same company condition.
    <Fact>
    Public Sub Execute_RunTwiceWithACompanyList_GivesTheSameFigures()
        ' setUp runs Execute once and deletes its output, so Fill's Execute is the second run. The
        ' unchanged 490 shows the company condition is not built up twice.
        Dim r = Fill(Contab(), "1;2", Sub(e)
                                          e.Execute()
                                          File.Delete(e.TargetFileName)
                                      End Sub, "A1", "saldo(""430"")")

        Assert.Equal("490", r("A1"))
    End Sub

    <Fact>
    Public Sub Execute_ACellNamingNoDepartmentUsesTheProcessorsDepartment()
        ' A processor-wide Dpto of 2 gives the same 300 as A19's explicit department 2.
        Dim r = Fill(Contab(), "1", Sub(e) e.Dpto = 2, "A1", "saldo(""430"")")

        Assert.Equal("300", r("A1"))
    End Sub

    ' A balance that the server fails to give is shown as its error, and no report is saved.
    <Fact>
    Public Sub Execute_AServerErrorIsShownAndSavesNoReport()
        ' The database has no procedures. ThrowsAny also accepts exceptions derived from
        ' IOException.
        Assert.ThrowsAny(Of IOException)(Function() Fill(StandIn.NewDatabase("SinProcedimientos"), "1", Nothing, "A1", "saldo(""430"")", "A2", "ejercicio()"))

        Assert.False(File.Exists(Path.Combine(folder, "resultado.xlsx")))
        ' Exactly one message box was shown, and it names the missing procedure.
        Assert.Contains("con_DevSaldoMesBalance", Dialogs.Seen.Single())
    End Sub

    <Fact>
    Public Sub ExisteCuenta_SaysWhetherTheTemplateAsksForThatAccountsBalance()
        ' Fill only writes the template here. "Saldo" with a capital letter still counts, while
        ' debe does not count for account 572.
        Fill(Contab(), "1", Nothing, "A1", "Saldo(""430"")", "A2", "debe(""572"")")
        ' Only the template path is set; no connection or company is needed to inspect it.
        Dim excel As New ProcesadorExcel With {.SourceFileName = Path.Combine(folder, "plantilla.xlsx")}

        Assert.True(excel.Existe_Cuenta("430"))
        Assert.False(excel.Existe_Cuenta("572"))
    End Sub
End Class
