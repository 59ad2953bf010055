/*
 * Stand-in for Microsoft.Office.Interop.Excel (Microsoft Excel driven through COM, which can't be
 * had here), with only the members ManagerExcel calls. Workbooks.Add fails when the template file
 * is missing, as Excel does. Range.set_Value puts the array into the sheet's cells and writes
 * those rows to standard output, tab-separated. The formatting calls just keep their values.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Runtime.InteropServices;

namespace Microsoft.Office.Interop.Excel
{
    public enum XlReferenceStyle { xlA1, xlR1C1 }
    public enum XlRangeValueDataType { xlRangeValueDefault }
    public enum XlHAlign { xlHAlignLeft }
    public enum XlLineStyle { xlContinuous }
    public enum XlBorderWeight { xlMedium }
    public enum XlColorIndex { xlColorIndexAutomatic }
    public enum XlPattern { xlPatternSolid }

    public class ApplicationClass
    {
        public XlReferenceStyle ReferenceStyle { get; set; }
        public bool Visible { get; set; }
        public Workbooks Workbooks { get; } = new Workbooks();
    }

    public class Workbooks
    {
        public Workbook Add(object Template)
        {
            if (!File.Exists(Template.ToString()))
                throw new COMException("'" + Template + "' could not be found.");
            return new Workbook();
        }
    }

    public class Workbook
    {
        public Sheets Worksheets { get; } = new Sheets();
    }

    public class Sheets
    {
        private readonly Worksheet sheet = new Worksheet();

        public object this[object Index]
        {
            // Every index gives the same sheet here, while Excel returns a separate sheet per
            // index and fails on one that doesn't exist.
            get { return sheet; }
        }
    }

    public class Worksheet
    {
        internal readonly Dictionary<Tuple<int, int>, object> values = new Dictionary<Tuple<int, int>, object>();

        public Range Cells
        {
            get { return new Range(this, 1, 1, int.MaxValue, int.MaxValue); }
        }

        public Range get_Range(object Cell1, object Cell2)
        {
            // Only Range arguments work here; an address string such as "A1", which Excel accepts,
            // throws InvalidCastException in this stub.
            Range first = (Range)Cell1, last = (Range)Cell2;
            return new Range(this, first.Row, first.Column, last.Row, last.Column);
        }
    }

    public class Range
    {
        private readonly Worksheet sheet;
        private readonly int lastRow, lastColumn;

        internal Range(Worksheet sheet, int row, int column, int lastRow, int lastColumn)
        {
            this.sheet = sheet;
            Row = row;
            Column = column;
            this.lastRow = lastRow;
            this.lastColumn = lastColumn;
        }

        public int Row { get; }
        public int Column { get; }

        public object this[object RowIndex, object ColumnIndex]
        {
            get
            {
                int row = Row + Convert.ToInt32(RowIndex) - 1, column = Column + Convert.ToInt32(ColumnIndex) - 1;
                return new Range(sheet, row, column, row, column);
            }
        }

        public void set_Value(object RangeValueDataType, object value)
        {
            object[,] data = (object[,])value;
            // Cells of the range beyond the array stay unset here, where Excel fills them with
            // #N/A; each written row also goes to standard output, unlike Excel.
            for (int i = 0; i < data.GetLength(0) && Row + i <= lastRow; i++)
            {
                string[] line = new string[Math.Min(data.GetLength(1), lastColumn - Column + 1)];
                for (int j = 0; j < line.Length; j++)
                {
                    sheet.values[Tuple.Create(Row + i, Column + j)] = data[i, j];
                    line[j] = Convert.ToString(data[i, j]);
                }
                Console.WriteLine(string.Join("\t", line));
            }
        }

        public Range EntireColumn
        {
            get { return new Range(sheet, 1, Column, int.MaxValue, lastColumn); }
        }

        public Range EntireRow
        {
            get { return new Range(sheet, Row, 1, lastRow, int.MaxValue); }
        }

        public object AutoFit()
        {
            // AutoFit and BorderAround change nothing in this stub and just return true.
            return true;
        }

        public object BorderAround(object LineStyle, XlBorderWeight Weight, XlColorIndex ColorIndex, object Color)
        {
            return true;
        }

        public object ColumnWidth { get; set; } = 8.43;
        public object MergeCells { get; set; }
        public object HorizontalAlignment { get; set; }
        public object WrapText { get; set; }
        public Interior Interior { get; } = new Interior();
        public Font Font { get; } = new Font();
    }

    public class Interior
    {
        public object ColorIndex { get; set; }
        public object Pattern { get; set; }
    }

    public class Font
    {
        public object Name { get; set; }
        public object Size { get; set; }
    }
}
