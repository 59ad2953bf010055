/*
 * Loads the table for the search's SQL, binds it to the grid and adds the row count to the label,
 * or shows the error text when the first column is named "Error". _ColumnName is shared state. The
 * tools dialog gets this form as ITable and may replace the list. The view command hides every
 * grid column not in it, and the Excel export takes its columns from it in its order. The XML
 * export ignores the list and writes the whole of _dt.
 */
using System;
using System.Collections;
using System.Data;
using System.Drawing;
using System.Windows.Forms;
using System.Xml;
using Search.Entities;
using Search.Properties;
using Search.BusinessLayer;


namespace Search
{
    /// <summary>
    /// Результат поиска
    /// </summary>
    public partial class frmSearchResult : Form, ITable
    {
        private frmTools _frmTools;
        /// <summary>
        /// Chosen column names. An empty list means no choice has been made: the view command then
        /// changes nothing, and the Excel export fills the list with every grid column.
        /// </summary>
        private ArrayList _ColumnName;
        private ISearch _search;
        /// <summary>
        /// Table returned for the search; the XML export serializes this table, not the grid.
        /// </summary>
        private DataTable _dt;

        public frmSearchResult(ISearch search)
        {   
            _search = search;
            InitializeComponent();
        }

        private void frmSearchResult_Load(object sender, EventArgs e)
        {
            string strError = string.Empty;
            _ColumnName = new ArrayList();
            Cursor = Cursors.WaitCursor;
            // Moves the screen pointer to the form's centre so the wait cursor shows where the
            // user is looking during the blocking query below.
            Cursor.Position = new Point(Left + Width/2, Top + Height/2);
            _dt = Manager.Instance.tblSearchResult(_search.Sql);
            Cursor = Cursors.Default;
            if (_dt.Columns[0].ColumnName != "Error")
            {
                // The table is named before binding and before any export; serializing a DataTable
                // needs a table name.
                _dt.TableName = "T_Titul";
                grdSearchResult.DataSource = _dt;
                string strCount = _dt.Rows.Count.ToString();
                // Shifts the label 7 pixels left per digit from x 855 so the text stays near the
                // right edge, e.g. "1234" gives 855 - 28 = 827.
                lblCount.Location = new Point(855 - (strCount.Length * 7), 5);
                lblCount.Text += strCount;
            }
            else
            {
                // The grid stays unbound, so there is nothing to export to Excel.
                mnuExcel.Enabled = false;
                // Only the last row's error text survives the loop and is shown.
                foreach (DataRow row in _dt.Rows)
                {
                    strError = row["Error"].ToString();
                }
                MessageBox.Show(strError + "\nВы используете старую версию базы данных!\nПодключите новую версию или обратитесь к администратору.");
            }
        }

        public ArrayList ColumnName
        {
            get { return _ColumnName; }
            set { _ColumnName = value; }
        }

        private void mnuTools_Click(object sender, EventArgs e)
        {
            // Rebuilt from all grid columns in grid order each time, so an earlier selection is
            // lost before the dialog opens.
            _ColumnName = new ArrayList();
            foreach (DataGridViewColumn col in grdSearchResult.Columns)
            {
                _ColumnName.Add(col.Name.ToString());
            }

            _frmTools = new frmTools(this);
            _frmTools.ShowDialog();
            if (_frmTools != null) _frmTools = null;
        }

        private void mnuView_Click(object sender, EventArgs e)
        {
            if (_ColumnName.Count != 0)
            {
                foreach (DataGridViewColumn col in grdSearchResult.Columns)
                {
                    foreach (string strColName in _ColumnName)
                    {
                        // A match makes the column visible and ends the search; each name that
                        // does not match sets it hidden. The column therefore stays hidden only
                        // when no name matches.
                        if (col.Name == strColName)
                        {
                            col.Visible = true;
                            break;
                        }
                        col.Visible = false;
                    }
                }
            }
        }

        private void mnuExcel_Click(object sender, EventArgs e)
        {
            if (_ColumnName.Count == 0)
            {
                foreach (DataGridViewColumn col in grdSearchResult.Columns)
                {
                    _ColumnName.Add(col.Name);
                }
            }
            // Passes the grid's row count and the number of chosen columns; ExportToExcel sizes
            // its array from these two values.
            ExportToExcel(grdSearchResult.Rows.Count, _ColumnName.Count);
        }

        private void mnuXml_Click(object sender, EventArgs e)
        {
            string filename = Application.StartupPath + "\\search.xml";
            if (System.IO.File.Exists(filename))
            {
                if (MessageBox.Show("Такой файл уже существует. Заменить?",
                              "Внимание",
                              MessageBoxButtons.YesNo,
                              MessageBoxIcon.Question) == DialogResult.Yes)
                {
                    ExportToXml(filename);
                }
            }
            else
            {
                ExportToXml(filename);
            }
        }

        private void mnuExit_Click(object sender, EventArgs e)
        {
            Close();
        }

        private void ExportToExcel(int rowCount, int colCount)
        {
            string pr = string.Empty;
            string cr = string.Empty;
            int parameterCount = _search.Parameter.Count;
            // Layout: one row per condition, then the date row, then the header row, then data.
            // Column 0 holds texts and row numbers. Example: 2 conditions, 3 columns and 10 grid
            // rows give a 13 by 4 array.
            object[,] arg = new object[rowCount + parameterCount + 1, colCount + 1];
            if (parameterCount != 0)
            {
                int count = 0;
                foreach (sqlItems item in _search.Parameter)
                {
                    arg[count, 0] = item.FieldText + " " + item.OperationText + " " + item.ValueText;
                    count++;
                }
            }
            arg[parameterCount, 0] = "по состоянию на " + DateTime.Now.ToShortDateString();
            arg[parameterCount + 1, 0] = "№";
            for (int i = 1; i < colCount + 1; i++)
            {
                arg[parameterCount + 1, i] = ColumnName[i - 1];
            }
            int count2 = 0;
            int count3 = 0;
            // Data starts at parameterCount + 2 and stops before rowCount + parameterCount + 1, so
            // rowCount - 1 grid rows are copied; count2 - 1 is the grid row index.
            for (int i = parameterCount + 2; i < rowCount + parameterCount + 1; i++)
            {
                count2++;
                // pr keeps the previous row's full name so that the numbering can compare against
                // it.
                pr = cr;
                cr = string.Empty;
                for (int j = 1; j < colCount + 1; j++)
                {
                    string name = ColumnName[j - 1].ToString();
                    // Cells are found by column name, so the exported order follows ColumnName,
                    // not the grid's display order.
                    int index = grdSearchResult.Columns[name].Index;
                    arg[i, j] = grdSearchResult.Rows[count2 - 1].Cells[index].Value;
                    // The name is built only from the surname, first name and patronymic columns
                    // that are among the chosen columns.
                    if (name == "Фамилия")
                    {
                        cr = grdSearchResult.Rows[count2 - 1].Cells[index].Value.ToString();
                    }
                    if (name == "Имя")
                    {
                        cr = cr + " " + grdSearchResult.Rows[count2 - 1].Cells[index].Value.ToString();
                    }
                    if (name == "Отчество")
                    {
                        cr = cr + " " + grdSearchResult.Rows[count2 - 1].Cells[index].Value.ToString();
                    }
                }
                // Consecutive rows with the same full name share a number. For the names A, A, B
                // the rows get 1, 1, 2. When no name column is chosen, every row gets a new
                // number.
                if (cr != string.Empty)
                {
                    if (pr != cr) count3 = count3 + 1;
                }
                else
                {
                    count3 = count3 + 1;
                }
                arg[i, 0] = count3;
            }
            string fileName = Application.StartupPath + "\\search.xlt";
            // ManagerExcel receives the template beside the program, the section sizes and the
            // filled array.
            ManagerExcel managerObject = new ManagerExcel(fileName, parameterCount, rowCount, colCount, arg);
            managerObject.ExportToExcel();
        }

        private void ExportToXml(string filename)
        {
            System.Xml.Serialization.XmlSerializer x = new System.Xml.Serialization.XmlSerializer(typeof(DataTable));
            // CreateText overwrites an existing file; mnuXml_Click has already asked the user
            // before replacing it.
            System.IO.StreamWriter sw = System.IO.File.CreateText(filename);
            try
            {
                x.Serialize(sw, _dt);
                MessageBox.Show("Информация успешно экспортирована в файл " + filename,
                "Информация",
                MessageBoxButtons.OK,
                MessageBoxIcon.Asterisk);

            }
            catch
            {
                MessageBox.Show("Информация не была экспортирована.",
              "Внимание",
              MessageBoxButtons.OK,
              MessageBoxIcon.Hand);
            }

            finally
            {
                sw.Flush();
                sw.Close();
            }
        }

        private void ImportFromXml()
        {
        }
    }
}
