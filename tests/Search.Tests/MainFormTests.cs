/*
 * Builds a SQLite database from the shipped search.sql plus test rows and drives the whole search
 * GUI against it. The tests pick fields in MainForm's drop-down tree, add condition lines, press
 * OK to open frmSearchResult and use its menus. Modal windows block the test thread, so Next and
 * CloseLater arm WinForms timers whose ticks run inside the nested message loop and answer or
 * close the window. Failures from those ticks and from the body are kept in the shared failure
 * field, and Run rethrows the first one after disposing every form.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Threading;
using System.Windows.Forms;
using Mono.Data.Sqlite;
using Search.BusinessLayer;
using Xunit;

namespace Search.Tests
{
    // Runs MainForm as Program.Main makes it, and frmSearchResult as its OK button opens it, on an STA thread
    // in the ru-RU culture under Xvfb. Modal windows and message boxes are answered from a timer.
    public class MainFormTests
    {
        /// <summary>
        /// Root node texts of the three forms in the field tree.
        /// </summary>
        const string OD1 = "Форма ОД-1", OD2 = "Форма ОД-2", F103 = "Форма №103";
        static readonly string Folder = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "Search.Tests");
        /// <summary>
        /// Read once from search.sql beside the test binaries; Db puts it before each test's rows.
        /// </summary>
        static readonly string Schema = File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "search.sql"));
        /// <summary>
        /// Soato rows hold region code, district code and name, where district 0 is the region
        /// itself. Сидоров has no patronymic, and Иванов and Сидоров share year 2005 and the first
        /// protocol's date. Т_РАБОТА gives Иванов two jobs and Петров one, with the region code in
        /// the fifth column.
        /// </summary>
        const string Cards = @"
INSERT INTO Soato VALUES (1, 0, '000', 'Минская'), (1, 10, '000', 'Борисовский'), (2, 0, '000', 'Гомельская'), (2, 10, '000', 'Мозырский');
INSERT INTO S_Protokol VALUES (12, '2010-05-01'), (15, '2011-06-02');
INSERT INTO Т_ТИТУЛ (Kod, Фамилия, Имя, Отчество, Дата_рожд, Обл_прож, Рн_прож, Год_ш, Дата_п) VALUES
 (1, 'Иванов', 'Иван', 'Иванович', '1990-05-01', 1, 10, 2005, '2010-05-01'),
 (2, 'Петров', 'Пётр', 'Петрович', '1991-02-03', 1, 10, 2006, '2011-06-02'),
 (3, 'Сидоров', 'Сидор', NULL, '1992-07-08', 2, 10, 2005, '2010-05-01');
INSERT INTO Т_РАБОТА VALUES (1, 2012, 'Завод', 'Инженер', 1, 10, 1, NULL), (1, 2015, 'Институт', 'Физик', 2, 10, 1, NULL),
 (2, 2014, 'Банк', 'Экономист', 2, 10, 2, NULL);";
        /// <summary>
        /// The first failure wins; later ones are dropped by failure ?? e.
        /// </summary>
        static Exception failure;

        // Makes a database file from the shipped schema plus sql and returns its connection string.
        static string Db(string name, string sql)
        {
            // The file is deleted and rebuilt, so each test starts from the same rows.
            Directory.CreateDirectory(Folder);
            string file = Path.Combine(Folder, name);
            File.Delete(file);
            using (SqliteConnection connection = new SqliteConnection("Data Source=" + file))
            {
                connection.Open();
                using (SqliteCommand command = new SqliteCommand(Schema + sql, connection))
                    command.ExecuteNonQuery();
            }
            // Manager is given a Jet-style string and opens the file named by Data Source.
            return "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" + file;
        }

        static void Run(string sql, Action body)
        {
            // Set before any form opens, since MainForm fills its tree from the database.
            Manager.Instance.SetConnectionString(Db("search.db", Cards + sql));
            failure = null;
            Thread thread = new Thread(() =>
            {
                // Set on the worker thread, where the forms run, so dates are formatted and parsed
                // as ru-RU does.
                Thread.CurrentThread.CurrentCulture = new CultureInfo("ru-RU");
                try { body(); } catch (Exception e) { failure = failure ?? e; }
                // Disposing every form left open lets the thread end even after a failure.
                foreach (Form form in Application.OpenForms.Cast<Form>().ToList()) form.Dispose();
            });
            // A background thread, so a thread stuck in a modal loop past the 60 s wait does not
            // keep the test process alive.
            thread.IsBackground = true;
            thread.SetApartmentState(ApartmentState.STA);
            thread.Start();
            Assert.True(thread.Join(60000), "a window was left open");
            if (failure != null) throw new Exception(failure.ToString());
        }

        // Hands the next window that opens to handle, then closes it unless handle did or answered it.
        static void Next(Action<Form> handle)
        {
            // Windows already visible are excluded, so only a window opened after this call is
            // handled.
            List<Form> known = Application.OpenForms.Cast<Form>().Where(f => f.Visible).ToList();
            System.Windows.Forms.Timer timer = new System.Windows.Forms.Timer { Interval = 50 };
            timer.Tick += delegate
            {
                // Takes the newest new window; the timer is disposed once it finds one, so each
                // Next handles a single window.
                Form form = Application.OpenForms.Cast<Form>().LastOrDefault(f => !known.Contains(f) && f.Visible);
                if (form == null) return;
                timer.Dispose();
                try { handle(form); } catch (Exception e) { failure = failure ?? e; }
                // A handler that set DialogResult has already answered the window; otherwise the
                // window is closed here, which lets the modal call that opened it return.
                if (form.Visible && form.DialogResult == DialogResult.None) form.Close();
            };
            timer.Start();
        }

        // Closes the result window once the message box that its loading raised is answered, after handing it to look.
        static void CloseLater(Action<Form> look = null)
        {
            // Taken now, while the result window is loading behind its message box.
            Form result = Application.OpenForms.OfType<frmSearchResult>().Last();
            System.Windows.Forms.Timer timer = new System.Windows.Forms.Timer { Interval = 50 };
            // The box is closed in the same tick that called CloseLater, so this later tick runs
            // in the result window's own loop.
            timer.Tick += delegate
            {
                timer.Dispose();
                try { if (look != null) look(result); } catch (Exception e) { failure = failure ?? e; }
                result.Close();
            };
            timer.Start();
        }

        // The text of a message box.
        static string Message(Form box)
        {
            // Joins every private string field of the box, so asserts look for text with Contains
            // instead of equality.
            return string.Join("|", box.GetType().GetFields(BindingFlags.NonPublic | BindingFlags.Instance)
                .Where(f => f.FieldType == typeof(string)).Select(f => (string)f.GetValue(box)));
        }

        static T F<T>(object owner, string name)
        {
            // Fails with an exception if the type has no private field by that name.
            return (T)owner.GetType().GetField(name, BindingFlags.NonPublic | BindingFlags.Instance).GetValue(owner);
        }

        static void Menu(Form form, string name)
        {
            F<ToolStripMenuItem>(form, name).PerformClick();
        }

        static MainForm Open()
        {
            MainForm form = new MainForm();
            form.Show();
            Application.DoEvents();
            return form;
        }

        static TreeView Tree(MainForm form)
        {
            Control combo = F<Control>(form, "derivedTreeCombo");
            // The tree lives in the combo's DropDownControl, which is read by reflection.
            return (TreeView)combo.GetType().GetProperty("DropDownControl").GetValue(combo, null);
        }

        static string[] Texts(IEnumerable<object> items)
        {
            // List items may be bound objects with a Name property or plain values.
            return items.Select(i => i.GetType().GetProperty("Name") != null ? (string)i.GetType().GetProperty("Name").GetValue(i, null) : i.ToString()).ToArray();
        }

        // Chooses a field in the drop-down tree as a click on it does.
        static void Pick(MainForm form, string root, string field)
        {
            TreeNode node = Tree(form).Nodes.Cast<TreeNode>().First(n => n.Text == root);
            node.Expand();
            // Setting SelectedNode raises the tree's selection events, which the form handles as a
            // click on the field.
            Tree(form).SelectedNode = node.Nodes.Cast<TreeNode>().First(n => n.Text == field);
        }

        // Field, operation and a typed value or a list item, then "+".
        static void Add(MainForm form, string root, string field, int operation, string text = null, int item = -1)
        {
            Pick(form, root, field);
            F<ComboBox>(form, "cmbOperation").SelectedIndex = operation;
            if (text != null)
            {
                // Date fields use the masked box and other typed values the text box; whichever is
                // visible takes the text.
                Control box = F<TextBox>(form, "txtValue").Visible ? (Control)F<TextBox>(form, "txtValue") : F<MaskedTextBox>(form, "dateValue");
                box.Text = text;
                // Focus never moves in a test, so the lost-focus handler is raised by reflection
                // to commit the typed value as leaving the box would.
                typeof(Control).GetMethod("OnLostFocus", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(box, new object[] { EventArgs.Empty });
            }
            // item picks a list value, either instead of or after typed text.
            if (item >= 0) F<ComboBox>(form, "cmbValue").SelectedIndex = item;
            F<Button>(form, "btnPlus").PerformClick();
        }

        static string[] Column(frmSearchResult result, string name)
        {
            // Skips the grid's empty new row.
            return F<DataGridView>(result, "grdSearchResult").Rows.Cast<DataGridViewRow>().Where(r => !r.IsNewRow)
                .Select(r => r.Cells[name].Value.ToString()).ToArray();
        }

        // Presses OK, hands the result window to look and closes it; returns the surnames found.
        static string[] Search(MainForm form, Action<frmSearchResult> look = null)
        {
            string[] names = null;
            Next(f =>
            {
                // A window other than the result is a message box raised while the result loads.
                // Its text fails the test, and the result window, already open behind it, is
                // closed later.
                if (!(f is frmSearchResult)) { CloseLater(); throw new Exception(Message(f)); }
                names = Column((frmSearchResult)f, "Фамилия");
                if (look != null) look((frmSearchResult)f);
            });
            // PerformClick returns only after the result window closes, so names is filled by
            // then; it stays null if no result window appeared.
            F<Button>(form, "btnOK").PerformClick();
            return names;
        }

        [Fact]
        public void Start_ShowsTheFieldsOfTheThreeForms()
        {
            Run("", () =>
            {
                TreeView tree = Tree(Open());
                // The root order, and each root's field count taken from tblOD1, tblOD2 and
                // tbl103.
                Assert.Equal(new[] { OD1, OD2, F103 }, tree.Nodes.Cast<TreeNode>().Select(n => n.Text));
                string[] tables = { "tblOD1", "tblOD2", "tbl103" };
                for (int i = 0; i < 3; i++)
                    Assert.Equal(Manager.Instance.tbl("SELECT * FROM " + tables[i]).Rows.Count, tree.Nodes[i].Nodes.Count);
                Assert.Equal("Фамилия", tree.Nodes[0].Nodes[0].Text);
            });
        }

        [Fact]
        public void Start_OnAnOldDatabaseSaysSo()
        {
            // Without tblOD1 the form warns about an old database, leaves that root empty and
            // still fills the others.
            Run("DROP TABLE tblOD1;", () =>
            {
                string message = null;
                // Armed before Open because the warning appears while the form loads.
                Next(box => message = Message(box));
                TreeView tree = Tree(Open());
                Assert.Contains("старую версию базы данных", message);
                Assert.Empty(tree.Nodes[0].Nodes);
                Assert.NotEmpty(tree.Nodes[1].Nodes);
            });
        }

        [Fact]
        public void Field_ShowsItsValueEditor()
        {
            Run("", () =>
            {
                MainForm form = Open();
                ComboBox list = F<ComboBox>(form, "cmbValue");
                Pick(form, OD1, "Фамилия");
                Assert.True(F<TextBox>(form, "txtValue").Visible);
                // A date field swaps the text box for the masked box.
                Pick(form, OD1, "Дата рождения");
                Assert.True(F<MaskedTextBox>(form, "dateValue").Visible);
                Assert.False(F<TextBox>(form, "txtValue").Visible);
                Pick(form, OD1, "Область проживания");
                Assert.True(list.Visible);
                // Only Soato rows with district 0, the regions, are listed.
                Assert.Equal(new[] { "Минская", "Гомельская" }, Texts(list.Items.Cast<object>()));
                string message = null;
                Next(box => message = Message(box));
                // A district needs a chosen region first; the form warns and leaves the list
                // unbound.
                Pick(form, OD1, "Район проживания");
                Assert.Contains("Сначала выберите область проживания!", message);
                Assert.Null(list.DataSource);
                // Choosing region item 1, code 2, and adding that line narrows the districts to
                // code 2's, Мозырский.
                Add(form, OD1, "Область проживания", 0, item: 1);
                Pick(form, OD1, "Район проживания");
                Assert.Equal(new[] { "Мозырский" }, Texts(list.Items.Cast<object>()));
            });
        }

        [Fact]
        public void Plus_AddsALine_AClickRemovesIt_ResetClears()
        {
            Run("", () =>
            {
                MainForm form = Open();
                ListView lines = F<ListView>(form, "listView1");
                Add(form, OD1, "Фамилия", 0, "Иванов");
                // Operation 6 takes no value, and its line shows "пусто".
                Add(form, OD1, "Отчество", 6);
                // Operation 0 with no value adds no line, and neither does the incomplete date on
                // the next line, so two lines remain.
                Add(form, OD1, "Имя", 0);
                Add(form, OD1, "Дата рождения", 0, "0105");
                Assert.Equal(2, lines.Items.Count);
                Assert.Equal(new[] { "Фамилия", "=", "Иванов" }, lines.Items[0].SubItems.Cast<ListViewItem.ListViewSubItem>().Skip(1).Take(3).Select(s => s.Text));
                Assert.Equal("пусто", lines.Items[1].SubItems[2].Text);
                // Selecting a line removes it once messages are processed.
                lines.Items[0].Selected = true;
                Application.DoEvents();
                Assert.Equal("Отчество", lines.Items.Cast<ListViewItem>().Single().SubItems[1].Text);
                // btnCancel clears every line.
                F<Button>(form, "btnCancel").PerformClick();
                Assert.Empty(lines.Items);
            });
        }

        [Fact]
        public void OK_ShowsTheMatchingCards()
        {
            Run("", () =>
            {
                MainForm form = Open();
                string message = null;
                // OK with no lines warns instead of searching.
                Next(box => message = Message(box));
                F<Button>(form, "btnOK").PerformClick();
                Assert.Contains("Введите параметры для поиска!", message);
                // Operation 1 excludes Петров; the typed date reads day first and matches only
                // Иванов.
                Add(form, OD1, "Фамилия", 1, "Петров");
                Add(form, OD1, "Дата рождения", 0, "01051990");
                // Имя is picked with operation 6 but not added. The search still finds Иванов, so
                // only listed lines count, and pressing "+" afterwards adds Имя as the third line.
                Pick(form, OD1, "Имя");
                F<ComboBox>(form, "cmbOperation").SelectedIndex = 6;
                string count = null;
                Assert.Equal(new[] { "Иванов" }, Search(form, r => count = F<Label>(r, "lblCount").Text));
                Assert.Equal("Найдено записей : 1", count);
                F<Button>(form, "btnPlus").PerformClick();
                Assert.Equal("Имя", F<ListView>(form, "listView1").Items[2].SubItems[1].Text);
            });
        }

        [Fact]
        public void OK_EmptyOperations_YearAndProtocolDate_WorkColumns()
        {
            Run("", () =>
            {
                MainForm form = Open();
                Add(form, OD1, "Отчество", 6);
                // Operation 6 finds the card with a null patronymic.
                Assert.Equal(new[] { "Сидоров" }, Search(form));
                F<Button>(form, "btnCancel").PerformClick();
                // Operation 7 keeps the cards that have a patronymic; year 2005 then drops Петров,
                // whose year is 2006.
                Add(form, OD1, "Отчество", 7);
                Add(form, OD1, "Год участия в мероприятии (УЗ)", 0, "2005");
                Assert.Equal(new[] { "Иванов" }, Search(form));
                F<Button>(form, "btnCancel").PerformClick();
                // List item 0 of the protocol dates matches both cards that carry the first
                // protocol's date.
                Add(form, OD1, "Дата протокола (УЗ)", 0, item: 0);
                Assert.Equal(new[] { "Иванов", "Сидоров" }, Search(form));
                F<Button>(form, "btnCancel").PerformClick();
                // Region item 1, code 2, matches the work rows of Иванов and Петров in that
                // region; Иванов's job in region 1 is not shown.
                Add(form, F103, "Область работы", 0, item: 1);
                string[] work = null;
                Assert.Equal(new[] { "Иванов", "Петров" }, Search(form, r => work = Column(r, "Наименование организации")));
                Assert.Equal(new[] { "Институт", "Банк" }, work);
            });
        }

        [Fact]
        public void OK_OnAnOldDatabaseSaysSo()
        {
            Run("DROP TABLE S_Kategor;", () =>
            {
                MainForm form = Open();
                Add(form, OD1, "Фамилия", 0, "Иванов");
                string message = null;
                // The box is raised while the result loads; the result window is closed later,
                // after its Excel menu is clicked.
                Next(box => { message = Message(box); CloseLater(result => Menu(result, "mnuExcel")); });
                F<Button>(form, "btnOK").PerformClick();
                Assert.Contains("старую версию базы данных", message);
            });
        }

        [Fact]
        public void FieldSettings_ThenViewHideTheUntickedColumns()
        {
            Run("", () =>
            {
                MainForm form = Open();
                Add(form, OD1, "Фамилия", 0, "Иванов");
                string[] shown = null;
                Search(form, r =>
                {
                    Next(tools =>
                    {
                        CheckedListBox names = F<CheckedListBox>(tools, "lstColumns");
                        // Ticks only the third and fourth column names.
                        for (int i = 0; i < names.Items.Count; i++) names.SetItemChecked(i, i == 2 || i == 3);
                        F<Button>(tools, "btnOK").PerformClick();
                    });
                    // On the result window, mnuTools opens the column chooser answered above, and
                    // mnuView then applies it.
                    Menu(r, "mnuTools");
                    Menu(r, "mnuView");
                    shown = F<DataGridView>(r, "grdSearchResult").Columns.Cast<DataGridViewColumn>().Where(c => c.Visible).Select(c => c.Name).ToArray();
                });
                Assert.Equal(new[] { "Фамилия", "Имя" }, shown);
            });
        }

        [Fact]
        public void Export_ToExcelAndToXml()
        {
            // Both files sit in the startup folder, where the export looks for the template and
            // writes the XML.
            string template = Path.Combine(Application.StartupPath, "search.xlt"), xml = Path.Combine(Application.StartupPath, "search.xml");
            string missing = null, excel = null, done = null, kept = null, replaced = null;
            Run("", () =>
            {
                MainForm form = Open();
                Add(form, OD1, "Фамилия", 0, "Иванов");
                Search(form, r =>
                {
                    File.Delete(template);
                    // The Excel load error surfaces as an exception from the menu click.
                    try { Menu(r, "mnuExcel"); } catch (Exception e) { missing = e.Message; }
                    File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "search.xlt"), template, true);
                    TextWriter console = Console.Out;
                    StringWriter output = new StringWriter();
                    Console.SetOut(output);
                    // The template is deleted in finally so no copy is left behind for a later
                    // run's absent-template case.
                    try { Menu(r, "mnuExcel"); } finally { Console.SetOut(console); File.Delete(template); }
                    excel = output.ToString();
                    File.Delete(xml);
                    // With no XML file yet, the export writes one and reports success.
                    Next(box => done = Message(box));
                    Menu(r, "mnuXml");
                    File.WriteAllText(xml, "old");
                    // An existing file brings up a question; No keeps the file.
                    Next(box => box.DialogResult = DialogResult.No);
                    Menu(r, "mnuXml");
                    kept = File.ReadAllText(xml);
                    // Yes replaces the file. The inner Next is armed inside the handler, so its
                    // snapshot already holds the question box and it catches the info box that
                    // follows.
                    Next(box => { box.DialogResult = DialogResult.Yes; Next(info => { }); });
                    Menu(r, "mnuXml");
                    replaced = File.ReadAllText(xml);
                    File.Delete(xml);
                });
            });
            Assert.Contains("Не удалось загрузить шаблон для экспорта", missing);
            // Trailing tabs and carriage returns are trimmed before lines are compared.
            string[] rows = excel.Split('\n').Select(l => l.TrimEnd('\r', '\t')).ToArray();
            Assert.Equal("Фамилия = Иванов", rows[0]);
            Assert.Equal("по состоянию на " + DateTime.Now.ToString("dd.MM.yyyy"), rows[1]);
            // A row number comes first, then the card fields; Иванов's empty identification number
            // shows as an empty cell.
            Assert.StartsWith("№\tKod\tИдентификационный номер\tФамилия\tИмя", rows[2]);
            Assert.StartsWith("1\t1\t\tИванов\tИван", rows[3]);
            Assert.Contains("успешно экспортирована", done);
            Assert.Equal("old", kept);
            Assert.Contains("<Фамилия>Иванов</Фамилия>", replaced);
        }

        [Fact]
        public void DatabaseSettings_SwitchTheDatabaseAndRebuildTheTree()
        {
            Run("", () =>
            {
                MainForm form = Open();
                // other.db keeps only the tblOD1 rows with Id up to 2, so a rebuilt tree shows two
                // OD1 fields.
                string current = Manager.Instance.GetConnectionString(), other = Db("other.db", "DELETE FROM tblOD1 WHERE Id > 2;");
                string shown = null, wrong = null, restored = null, right = null;
                Next(settings =>
                {
                    TextBox text = F<TextBox>(settings, "txtConn");
                    shown = text.Text;
                    // Connecting to a file that does not exist fails, the status says so, and the
                    // Manager keeps the current string.
                    text.Text = "Data Source=" + Path.Combine(Folder, "missing.db");
                    F<Button>(settings, "btnConnect").PerformClick();
                    wrong = F<Label>(settings, "lblStatus").Text;
                    restored = Manager.Instance.GetConnectionString();
                    text.Text = other;
                    F<Button>(settings, "btnConnect").PerformClick();
                    right = F<Label>(settings, "lblStatus").Text;
                });
                // mnuTools on the main form opens the database settings dialog handled above.
                Menu(form, "mnuTools");
                Assert.Equal(current, shown);
                Assert.Equal("База данных не найдена или не может быть открыта!", wrong);
                Assert.Equal(current, restored);
                Assert.Equal("База данных подключена!", right);
                // Connecting to other.db rebuilds the tree from its tables.
                Assert.Equal(2, Tree(form).Nodes[0].Nodes.Count);
            });
        }

        [Fact]
        public void Exit_ClosesEachWindow()
        {
            Run("", () =>
            {
                MainForm form = Open();
                Add(form, OD1, "Фамилия", 0, "Иванов");
                bool open = true;
                // mnuExit on the result window closes only that window; open records its
                // visibility before Next's own check runs.
                Search(form, r => { Menu(r, "mnuExit"); open = r.Visible; });
                Assert.False(open);
                // mnuExit on the main form hides it.
                Menu(form, "mnuExit");
                Assert.False(form.Visible);
            });
        }
    }
}
