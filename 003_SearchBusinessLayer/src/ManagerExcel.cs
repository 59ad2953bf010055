/*
 * Copies a prepared two-dimensional block of values into a new workbook built from an Excel
 * template, then formats it as a report. The sheet layout is fixed: parameter lines start at row
 * 3, one merged line follows, then a grey header row, then the data rows. Everything hangs off the
 * three counts given to the constructor, so they must match the shape of the data array.
 * ExportToExcel leaves Excel open and visible for the user; only the COM reference to the
 * application is released.
 */
using System;
using System.Data.OleDb;
using Microsoft.Office.Interop.Excel;

namespace Search.BusinessLayer
{
    public class ManagerExcel
    {
        /// <summary>
        /// Template workbook path passed to Workbooks.Add; a new workbook is created from it, so
        /// the template file itself is not written to.
        /// </summary>
        private string _path;
        /// <summary>
        /// Number of parameter lines placed at the top of the sheet, starting at row 3.
        /// </summary>
        private int _parCount;
        private int rowCount;
        private int colCount;
        /// <summary>
        /// Written in one call, so its size must equal the target range: rowCount + _parCount + 2
        /// rows by colCount + 1 columns.
        /// </summary>
        private object[,] data;

        public ManagerExcel(string path, int parCount, int RowCount, int ColCount, object[,] Data)
        {
            _path = path;
            _parCount = parCount;
            rowCount = RowCount;
            colCount = ColCount;
            data = Data;
        }

        public void ExportToExcel()
        {
            ApplicationClass xlApp = new ApplicationClass();
            XlReferenceStyle originRefStyle = xlApp.ReferenceStyle;
            xlApp.Visible = true;

            Microsoft.Office.Interop.Excel.Workbook xlBook = null;
            try
            {
                xlBook = xlApp.Workbooks.Add(_path);
            }
            catch (Exception x)
            {
                // Excel is already running at this point, so its COM reference is released before
                // the failure is reported.
                ReleaseExcel(xlApp);
                throw new Exception("Не удалось загрузить шаблон для экспорта " + _path + "\n" + x.Message);
            }

            Worksheet currSheet = xlBook.Worksheets[1] as Worksheet;

            // Example: _parCount 2, rowCount 10, colCount 5 gives A3 to F16, which is 14 rows by 6
            // columns.
            Microsoft.Office.Interop.Excel.Range re = currSheet.get_Range(currSheet.Cells[3, 1], currSheet.Cells[rowCount + _parCount + 4, colCount + 1]);
            re.set_Value(XlRangeValueDataType.xlRangeValueDefault, data);

            // Merges rows 3 to _parCount + 2 across columns A to F and left-aligns them so each
            // parameter line can run past one cell.
            for (int i = 0; i < _parCount; i++)
            {
                currSheet.get_Range(currSheet.Cells[i + 3, 1], currSheet.Cells[i + 3, 6]).MergeCells = true;
                currSheet.get_Range(currSheet.Cells[i + 3, 1], currSheet.Cells[i + 3, 6]).HorizontalAlignment = XlHAlign.xlHAlignLeft;
            }

            // The row right after the parameter lines is merged the same way.
            currSheet.get_Range(currSheet.Cells[_parCount + 3, 1], currSheet.Cells[_parCount + 3, 6]).MergeCells = true;
            currSheet.get_Range(currSheet.Cells[_parCount + 3, 1], currSheet.Cells[_parCount + 3, 6]).HorizontalAlignment = XlHAlign.xlHAlignLeft;

            // Covers columns 1 to colCount + 1; any column that autofits wider than 30 is set to
            // exactly 40.
            for (int i = 1; i < colCount + 2; i++)
            {
                (currSheet.Cells[1, i] as Microsoft.Office.Interop.Excel.Range).EntireColumn.AutoFit();

                if ((double)(currSheet.Cells[1, i] as Microsoft.Office.Interop.Excel.Range).ColumnWidth > 30.0)
                    (currSheet.Cells[1, i] as Microsoft.Office.Interop.Excel.Range).ColumnWidth = 40;
            }

            unchecked
            {
                // Row _parCount + 4 is the header row: it gets a medium outline and, below, a
                // solid grey fill.
                currSheet.get_Range(currSheet.Cells[_parCount + 4, 1], currSheet.Cells[_parCount + 4, colCount + 1]).BorderAround(XlLineStyle.xlContinuous, XlBorderWeight.xlMedium, XlColorIndex.xlColorIndexAutomatic, Type.Missing);
            }


            currSheet.get_Range(currSheet.Cells[_parCount + 4, 1], currSheet.Cells[_parCount + 4, colCount + 1]).Interior.ColorIndex = 15;
            currSheet.get_Range(currSheet.Cells[_parCount + 4, 1], currSheet.Cells[_parCount + 4, colCount + 1]).Interior.Pattern = XlPattern.xlPatternSolid;

            // Rows _parCount + 5 to rowCount + _parCount + 4 hold exactly rowCount data rows.
            currSheet.get_Range(currSheet.Cells[_parCount + 5, 1], currSheet.Cells[rowCount + _parCount + 4, colCount + 1]).Font.Name = "Times New Roman";
            currSheet.get_Range(currSheet.Cells[_parCount + 5, 1], currSheet.Cells[rowCount + _parCount + 4, colCount + 1]).Font.Size = 10;
            currSheet.get_Range(currSheet.Cells[_parCount + 5, 1], currSheet.Cells[rowCount + _parCount + 4, colCount + 1]).HorizontalAlignment = XlHAlign.xlHAlignLeft;
            currSheet.get_Range(currSheet.Cells[_parCount + 5, 1], currSheet.Cells[rowCount + _parCount + 4, colCount + 1]).WrapText = true;
            // Must follow WrapText, so row heights grow to fit the wrapped text.
            currSheet.get_Range(currSheet.Cells[_parCount + 5, 1], currSheet.Cells[rowCount + _parCount + 4, colCount + 1]).EntireRow.AutoFit();

            xlApp.ReferenceStyle = originRefStyle;
            // Excel is not closed here; the workbook stays open for the user.
            ReleaseExcel(xlApp);
        }

        /// <summary>
        /// Releases the COM reference if the object is one, then forces a full garbage collection
        /// through GetTotalMemory(true).
        /// </summary>
        private void ReleaseExcel(object excel)
        {
            if (System.Runtime.InteropServices.Marshal.IsComObject(excel)) System.Runtime.InteropServices.Marshal.ReleaseComObject(excel);
            GC.GetTotalMemory(true);
        }
    }
}
