/*
 * Edits the database connection string. The box is filled from Manager.Instance when the form is
 * created, and Connect stores the typed string, opens the database and shows DbOpen's reply.
 * ControlUpdate is raised only on a successful connection.
 */
using System;
using System.Windows.Forms;
using Search.BusinessLayer;


namespace Search
{
    /// <summary>
    /// Настройка подключения к базе данных
    /// </summary>
    public class frmSettingsDB : Form
    {
        /// <summary>
        /// База данных подключена: дерево полей надо построить заново
        /// </summary>
        public event EventHandler ControlUpdate;

        private Label lblConn;
        private TextBox txtConn;
        private Label lblStatus;
        private Button btnConnect;
        private Button btnExit;

        public frmSettingsDB()
        {
            InitializeComponent();
            txtConn.Text = Manager.Instance.GetConnectionString();
        }

        #region события
        private void btnConnect_Click(object sender, EventArgs e)
        {
            Manager.Instance.SetConnectionString(txtConn.Text);
            string answer = Manager.Instance.DbOpen();
            lblStatus.Text = answer;
            // Success is detected by exact comparison with DbOpen's reply text, so any other
            // wording, or no subscriber, skips the event.
            if (answer == "База данных подключена!" && ControlUpdate != null)
            {
                ControlUpdate(this, EventArgs.Empty);
            }
        }

        private void btnExit_Click(object sender, EventArgs e)
        {
            Close();
        }
        #endregion события

        #region рисовка формы
        private void InitializeComponent()
        {
            lblConn = new Label();
            txtConn = new TextBox();
            lblStatus = new Label();
            btnConnect = new Button();
            btnExit = new Button();

            lblConn.AutoSize = true;
            lblConn.Location = new System.Drawing.Point(12, 12);
            lblConn.Text = "Строка подключения к базе данных:";

            txtConn.Location = new System.Drawing.Point(12, 32);
            txtConn.Name = "txtConn";
            txtConn.Size = new System.Drawing.Size(560, 20);

            lblStatus.AutoSize = true;
            lblStatus.Location = new System.Drawing.Point(12, 64);
            lblStatus.Name = "lblStatus";

            btnConnect.Location = new System.Drawing.Point(386, 90);
            btnConnect.Name = "btnConnect";
            btnConnect.Size = new System.Drawing.Size(100, 23);
            btnConnect.Text = "Подключить";
            btnConnect.Click += new EventHandler(btnConnect_Click);

            btnExit.Location = new System.Drawing.Point(492, 90);
            btnExit.Name = "btnExit";
            btnExit.Size = new System.Drawing.Size(80, 23);
            btnExit.Text = "Закрыть";
            btnExit.Click += new EventHandler(btnExit_Click);

            this.ClientSize = new System.Drawing.Size(584, 125);
            this.Controls.AddRange(new Control[] { lblConn, txtConn, lblStatus, btnConnect, btnExit });
            this.FormBorderStyle = FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "frmSettingsDB";
            this.StartPosition = FormStartPosition.CenterParent;
            this.Text = "Настройка БД";
        }
        #endregion
    }
}
