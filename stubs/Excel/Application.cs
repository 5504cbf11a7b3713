// Plain stand-in for Excel's automation object "Excel.Application", which 019's evaluation import
// (ExcelEvalImport.vb) creates with CreateObject and calls late bound. There is no COM here: the
// VB run-time's CreateObject takes the class beside the program whose ProgId fits. Written from
// 019's calls: Workbooks.Open(path, missing, readOnly) and Workbooks.Close, Range("A1").Value,
// Cells(row, column).Value on the first sheet of the open workbook, and Quit. The .xlsx is read
// with DocumentFormat.OpenXml; values come back as Excel gives them: text as String, numbers as
// Double, TRUE/FALSE as Boolean, an empty cell as Nothing.
namespace Excel
{
    using System;
    using System.Collections.Generic;
    using System.Globalization;
    using System.Linq;
    using System.Runtime.InteropServices;
    using DocumentFormat.OpenXml.Packaging;
    using DocumentFormat.OpenXml.Spreadsheet;

    [ProgId("Excel.Application")]
    public class Application
    {
        public Application()
        {
            Workbooks = new Workbooks();
        }

        public Workbooks Workbooks { get; }

        /// <summary>A cell of the active sheet by its A1 reference.</summary>
        public Range Range(string reference)
        {
            Workbooks.Cell(reference, out int row, out int column);
            return Cells(row, column);
        }

        /// <summary>A cell of the active sheet, row and column counted from 1.</summary>
        public Range Cells(int row, int column)
        {
            return new Range(Workbooks.Value(row, column));
        }

        public void Quit()
        {
            Workbooks.Close();
        }
    }

    /// <summary>The open workbooks; the cells of the first sheet of the last one opened are the active sheet.</summary>
    public class Workbooks
    {
        private Dictionary<(int, int), object> cells = new Dictionary<(int, int), object>();

        /// <summary>Reads the workbook at path; it is not kept open, so readOnly changes nothing.</summary>
        public void Open(string path, object updateLinks = null, object readOnly = null)
        {
            var read = new Dictionary<(int, int), object>();
            using (var doc = SpreadsheetDocument.Open(path, false))
            {
                var wb = doc.WorkbookPart;
                var sheet = wb.Workbook.Descendants<Sheet>().First();
                var ws = (WorksheetPart)wb.GetPartById(sheet.Id);
                var strings = wb.SharedStringTablePart?.SharedStringTable.Elements<SharedStringItem>().Select(s => s.InnerText).ToList();
                int row = 0;
                foreach (var r in ws.Worksheet.Descendants<Row>())
                {
                    row = r.RowIndex != null ? (int)r.RowIndex.Value : row + 1;
                    int column = 0;
                    foreach (var c in r.Elements<Cell>())
                    {
                        if (c.CellReference != null) Cell(c.CellReference.Value, out _, out column);
                        else column++;
                        var value = Value(c, strings);
                        if (value != null) read[(row, column)] = value;
                    }
                }
            }
            cells = read;
        }

        public void Close()
        {
            cells = new Dictionary<(int, int), object>();
        }

        internal object Value(int row, int column)
        {
            return cells.TryGetValue((row, column), out var v) ? v : null;
        }

        /// <summary>Row and column of an A1 reference ("B12" is row 12, column 2).</summary>
        internal static void Cell(string reference, out int row, out int column)
        {
            string letters = new string(reference.TakeWhile(char.IsLetter).ToArray()).ToUpperInvariant();
            column = letters.Aggregate(0, (n, ch) => n * 26 + ch - 'A' + 1);
            row = int.Parse(reference.Substring(letters.Length), CultureInfo.InvariantCulture);
        }

        private static object Value(Cell c, List<string> strings)
        {
            var type = c.DataType?.Value;
            if (type == CellValues.InlineString) return c.InlineString?.InnerText;
            var text = c.CellValue?.Text;
            if (text == null) return null;
            if (type == CellValues.SharedString) return strings[int.Parse(text, CultureInfo.InvariantCulture)];
            if (type == CellValues.Boolean) return text == "1";
            if (type == null || type == CellValues.Number)
                return double.Parse(text, NumberStyles.Float, CultureInfo.InvariantCulture);
            return text;
        }
    }

    /// <summary>One cell and its value.</summary>
    public class Range
    {
        internal Range(object value)
        {
            Value = value;
        }

        public object Value { get; }
    }
}
