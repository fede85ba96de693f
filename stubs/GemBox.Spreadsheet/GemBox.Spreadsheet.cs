// Stand-in for GemBox.Spreadsheet, which is not served: only the members 006 calls, reading and
// writing .xlsx files through ClosedXML. It behaves as the library does in its free mode, whatever
// key SetLicense is given: a file of more than 5 sheets, or a sheet of more than 150 rows, can be
// neither loaded nor saved (FreeLimitReachedException).
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using ClosedXML.Excel;

namespace GemBox.Spreadsheet
{
    public static class SpreadsheetInfo
    {
        public const int MaxSheets = 5;
        public const int MaxRows = 150;

        /// <summary>The key given; any key leaves the free mode's limits in force.</summary>
        public static string LicenseKey { get; private set; }

        public static void SetLicense(string key)
        {
            LicenseKey = key;
        }

        internal static void CheckLimits(XLWorkbook workbook)
        {
            if (workbook.Worksheets.Count > MaxSheets)
                throw new FreeLimitReachedException("Free version is limited to " + MaxSheets + " sheets per workbook.");
            foreach (IXLWorksheet sheet in workbook.Worksheets)
                if (sheet.LastRowUsed()?.RowNumber() > MaxRows)
                    throw new FreeLimitReachedException("Free version is limited to " + MaxRows + " rows per sheet.");
        }
    }

    public class FreeLimitReachedException : Exception
    {
        public FreeLimitReachedException(string message) : base(message)
        {
        }
    }

    public class ExcelFile
    {
        private readonly XLWorkbook workbook;

        private ExcelFile(XLWorkbook workbook)
        {
            this.workbook = workbook;
            Worksheets = new ExcelWorksheetCollection(workbook);
        }

        public ExcelWorksheetCollection Worksheets { get; }

        public static ExcelFile Load(string fileName)
        {
            var workbook = new XLWorkbook(fileName);
            SpreadsheetInfo.CheckLimits(workbook);
            return new ExcelFile(workbook);
        }

        public void Save(string fileName)
        {
            SpreadsheetInfo.CheckLimits(workbook);
            workbook.SaveAs(fileName);
        }
    }

    public class ExcelWorksheetCollection : IEnumerable<ExcelWorksheet>
    {
        private readonly XLWorkbook workbook;
        private readonly List<ExcelWorksheet> sheets;

        internal ExcelWorksheetCollection(XLWorkbook workbook)
        {
            this.workbook = workbook;
            sheets = workbook.Worksheets.Select(s => new ExcelWorksheet(s)).ToList();
        }

        public ExcelWorksheet this[int index] => sheets[index];

        /// <summary>The sheet the file opens on.</summary>
        public ExcelWorksheet ActiveWorksheet
        {
            get => sheets.FirstOrDefault(s => s.Sheet.TabActive) ?? sheets[0];
            set
            {
                foreach (ExcelWorksheet s in sheets)
                {
                    s.Sheet.TabActive = s == value;
                    s.Sheet.TabSelected = s == value;
                }
            }
        }

        public IEnumerator<ExcelWorksheet> GetEnumerator() => sheets.GetEnumerator();

        IEnumerator IEnumerable.GetEnumerator() => GetEnumerator();
    }

    public class ExcelWorksheet
    {
        internal ExcelWorksheet(IXLWorksheet sheet)
        {
            Sheet = sheet;
            ViewOptions = new WorksheetViewOptions(sheet);
        }

        internal IXLWorksheet Sheet { get; }

        /// <summary>The rows that hold cells.</summary>
        public IEnumerable<ExcelRow> Rows => Sheet.RowsUsed().Select(r => new ExcelRow(r)).ToList();

        public WorksheetViewOptions ViewOptions { get; }
    }

    public class WorksheetViewOptions
    {
        private readonly IXLWorksheet sheet;

        internal WorksheetViewOptions(IXLWorksheet sheet)
        {
            this.sheet = sheet;
        }

        public bool ShowFormulas
        {
            get => sheet.ShowFormulas;
            set => sheet.ShowFormulas = value;
        }
    }

    public class ExcelRow
    {
        private readonly IXLRow row;

        internal ExcelRow(IXLRow row)
        {
            this.row = row;
        }

        public IEnumerable<ExcelCell> AllocatedCells => row.CellsUsed().Select(c => new ExcelCell(c)).ToList();
    }

    public class ExcelCell
    {
        private readonly IXLCell cell;

        internal ExcelCell(IXLCell cell)
        {
            this.cell = cell;
        }

        /// <summary>The cell's value (for a formula, its text), or null when empty.</summary>
        public object Value
        {
            // GemBox.Spreadsheet's Value gives a formula cell's result, but this stub gives the
            // formula text instead. A cell holding =A1+1 therefore reads as "=A1+1" from both
            // Value and Formula.
            get => cell.HasFormula ? "=" + cell.FormulaA1 : cell.IsEmpty() ? null : cell.Value;
            set => cell.Value = value;
        }

        public string Formula
        {
            get => cell.HasFormula ? "=" + cell.FormulaA1 : null;
            set => cell.FormulaA1 = value;
        }
    }
}
