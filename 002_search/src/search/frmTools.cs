/*
 * Picks which columns of an ITable to keep. The list starts with every name in ColumnName checked.
 * OK replaces ColumnName with a new ArrayList of the checked names in list order and closes, and
 * Cancel closes leaving the table unchanged.
 */
using System;
using System.Collections;
using System.Windows.Forms;


namespace Search
{
    /// <summary>
    /// Настройка полей результата поиска
    /// </summary>
    public class frmTools : Form
    {
        private ITable _table;
        private Label lblColumns;
        private CheckedListBox lstColumns;
        private Button btnOK;
        private Button btnCancel;

        public frmTools(ITable table)
        {
            _table = table;
            InitializeComponent();
            foreach (string name in _table.ColumnName)
            {
                lstColumns.Items.Add(name, true);
            }
        }

        #region события
        private void btnOK_Click(object sender, EventArgs e)
        {
            ArrayList columnName = new ArrayList();
            for (int i = 0; i < lstColumns.Items.Count; i++)
            {
                // Unchecking every item gives an empty list, not null.
                if (lstColumns.GetItemChecked(i)) columnName.Add(lstColumns.Items[i]);
            }
            _table.ColumnName = columnName;
            Close();
        }

        private void btnCancel_Click(object sender, EventArgs e)
        {
            Close();
        }
        #endregion события

        #region рисовка формы
        private void InitializeComponent()
        {
            lblColumns = new Label();
            lstColumns = new CheckedListBox();
            btnOK = new Button();
            btnCancel = new Button();

            lblColumns.AutoSize = true;
            lblColumns.Location = new System.Drawing.Point(12, 12);
            lblColumns.Text = "Отметьте поля для просмотра и экспорта:";

            lstColumns.CheckOnClick = true;
            lstColumns.Location = new System.Drawing.Point(12, 32);
            lstColumns.Name = "lstColumns";
            lstColumns.Size = new System.Drawing.Size(360, 380);

            btnOK.Location = new System.Drawing.Point(216, 422);
            btnOK.Name = "btnOK";
            btnOK.Size = new System.Drawing.Size(75, 23);
            btnOK.Text = "OK";
            btnOK.Click += new EventHandler(btnOK_Click);

            btnCancel.Location = new System.Drawing.Point(297, 422);
            btnCancel.Name = "btnCancel";
            btnCancel.Size = new System.Drawing.Size(75, 23);
            btnCancel.Text = "Отмена";
            btnCancel.Click += new EventHandler(btnCancel_Click);

            this.ClientSize = new System.Drawing.Size(384, 457);
            this.Controls.AddRange(new Control[] { lblColumns, lstColumns, btnOK, btnCancel });
            this.FormBorderStyle = FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "frmTools";
            this.StartPosition = FormStartPosition.CenterParent;
            this.Text = "Настройка полей";
        }
        #endregion
    }
}
