' The office program's part: creates the spreadsheet filler through COM, sets it up, fills the
' template and opens the result.
' Usage: ProcExcelExample template.xlsx result.xlsx "connection string" company year [first month] [last month]
Module Program
    Sub Main(ByVal args() As String)
        Dim excel As Object = CreateObject("GalviRix.ProcExcel.ProcesadorExcel")
        excel.SourceFileName = args(0)
        excel.TargetFileName = args(1)
        excel.ConnectionString = args(2)
        excel.Empresa = args(3)
        excel.Ejercicio = CShort(args(4))
        excel.MesInicial = If(args.Length > 5, CByte(args(5)), CByte(1))
        excel.MesFinal = If(args.Length > 6, CByte(args(6)), CByte(12))
        Console.WriteLine("Cuenta 430 en la plantilla: " & excel.Existe_Cuenta("430"))
        excel.Execute()
        Console.WriteLine("Escrito " & args(1))
        excel.Show()
    End Sub
End Module
