/*
 * Lets a user build search criteria row by row and turns them into one SQL query over the Т_ТИТУЛ
 * table. Picking a field in the tree combo runs DataSetField, which looks up that field's column,
 * table and lookup table and shows a text box, a masked date box or a lookup combo for the value.
 * The operation and value handlers write into the shared _sqlItems builder. btnPlus_Click checks
 * that builder, copies it into a ListView row whose hidden subitems carry the SQL pieces, and
 * starts a new builder. btnOK_Click walks the rows, adds the Т_РАБОТА join when needed, stores the
 * query in Sql and the display triples in Parameter, then opens frmSearchResult with this form.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Drawing;
using System.Windows.Forms;
using System.Text.RegularExpressions;
using System.Globalization;
using Search.BusinessLayer;
using Search.Entities;
using AT.STO.UI.Win;
using Search.Properties;

namespace Search
{
    /// <summary>
    /// Controls are laid out by hand in InitComponent. The value input row sits just under the list
    /// and moves down 35 pixels for each criteria row added.
    /// </summary>
    public class MainForm : System.Windows.Forms.Form, ISearch
    {      
        #region Перечень переменных              

        /// <summary>
        /// Created anew for each OK click that has rows, and disposed as soon as its modal dialog
        /// closes.
        /// </summary>
        private frmSearchResult _frmSearchResult;
        /// <summary>
        /// Created in OnLoad. DataSetField hands it the shared cmbValue under the property that
        /// matches the lookup table, and btnPlus_Click passes it the ids of selected parent values.
        /// </summary>
        private CmbManager _cmbValue;
        /// <summary>
        /// The criterion being built. Handlers fill it field by field, and btnPlus_Click swaps in a
        /// fresh instance after a row is added. It is created in OnLoad, so the handlers that write
        /// to it depend on the form having loaded.
        /// </summary>
        private sqlItems _sqlItems;

        #region свойства
        /// <summary>
        /// Stays null until the first OK click. Each OK rebuilds it with one entry per list row,
        /// holding only the display texts (field, operation, value).
        /// </summary>
        private List<sqlItems> _parameter;
        public List<sqlItems> Parameter
        {
            get { return _parameter; }
        }
        /// <summary>
        /// Stays null until the first OK click, then holds the full SELECT text built from the list
        /// rows.
        /// </summary>
        private string _sql;
        public string Sql
        {
            get { return _sql; }
        }
        #endregion

        #region переменные для TreeView
        /// <summary>
        /// Id of the tree node picked last. DataSetField matches it against column 0 of the table
        /// for the expanded root.
        /// </summary>
        private long Id;
        /// <summary>
        /// Filled by CreateNodes. Column 0 is the node id, column 1 the field name, column 2 the
        /// caption, column 3 the data table and column 4 the lookup table name (empty when there is
        /// none).
        /// </summary>
        private DataTable tblOD1;
        private DataTable tblOD2;
        private DataTable tbl103;
        /// <summary>
        /// The expanded state of these three roots tells DropDown_ValueChanged which table the
        /// chosen node came from.
        /// </summary>
        private DropDownNode root1;
        private DropDownNode root2;
        private DropDownNode root3;
        #endregion
        #endregion

        #region созданный контрол
        private Label lblSearch;
        /// <summary>
        /// Only the first four columns are shown. Each row also carries subitems 4 to 7 (field
        /// name, SQL operator, SQL value, table), which btnOK_Click reads to build the query.
        /// </summary>
        private ListView listView1;
        private Button btnPlus;
        private DerivedTreeCombo derivedTreeCombo;
        private ComboBox cmbOperation;
        private TextBox txtValue;
        /// <summary>
        /// Sits at the same spot as txtValue and cmbValue. DataSetField keeps just one of the three
        /// visible for the current field.
        /// </summary>
        private MaskedTextBox dateValue;
        private Label lblFormatDate;
        private ComboBox cmbValue;
        private Button btnOK;
        private Button btnCancel;
        #endregion

        #region конструкторы форм
        public MainForm()
        {
            InitializeComponent();
            InitComponent();
        }
        #endregion

        #region создание контроллов
        /// <summary>
        /// Creates the builder and CmbManager when the form loads and gives CmbManager the
        /// operation combo.
        /// </summary>
        protected override void OnLoad(System.EventArgs e)
        {
            base.OnLoad(e);
            _cmbValue = new CmbManager();
            _sqlItems = new sqlItems();
            _cmbValue.cmbOperation = cmbOperation;
        }
        /// <summary>
        /// Runs from the constructor after InitializeComponent. Through CreateNodes it already
        /// queries the three field tables while the form is being constructed.
        /// </summary>
        private void InitComponent()
        {
            lblSearch = new Label();
            listView1 = new ListView();
            btnPlus = new Button();
            derivedTreeCombo = new DerivedTreeCombo();
            cmbOperation = new ComboBox();
            txtValue = new TextBox();
            dateValue = new MaskedTextBox();
            lblFormatDate = new Label();
            cmbValue = new ComboBox();
            btnOK = new Button();
            btnCancel = new Button(); 
                        
            #region lblSearch
            lblSearch.AutoSize = true;
            lblSearch.Font = new System.Drawing.Font("Helvetica", 11F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(204)));
            lblSearch.Location = new System.Drawing.Point(50, 45);
            lblSearch.Name = "lblSearch";
            lblSearch.Size = new System.Drawing.Size(202, 17);
            lblSearch.TabIndex = 0;
            lblSearch.Text = "Укажите критерии поиска:";	
            this.Controls.Add(lblSearch);
            #endregion lblSearch
 
            #region listView1
            // Height 25 fits only the column header. btnPlus_Click and ListViewClear grow it by 35
            // pixels per row.
            this.listView1.Bounds = new System.Drawing.Rectangle(new System.Drawing.Point(50, 70), new System.Drawing.Size(890, 25));
            this.listView1.View = System.Windows.Forms.View.Details;
            this.listView1.LabelEdit = false;
            this.listView1.AllowColumnReorder = true;
            this.listView1.FullRowSelect = true; // Mono: иначе щелчок по строке её не выделяет
            this.listView1.GridLines = true;
            this.listView1.Scrollable = true;
            // The list holds one image, at index 0. Every row is created with that image, and
            // selecting a row deletes it (see listView1_ItemSelectionChanged).
            System.Windows.Forms.ImageList imgList = new ImageList();
            imgList.ImageSize = new Size(32, 34);
            this.listView1.Columns.Add("", 40, HorizontalAlignment.Right);														    
            this.listView1.Columns.Add("Параметр", 370, HorizontalAlignment.Left);	   										
            this.listView1.Columns.Add("Операция", 113, HorizontalAlignment.Left);															
            this.listView1.Columns.Add("Значение", 360, HorizontalAlignment.Left);		
            this.listView1.Font = new System.Drawing.Font("Helvetica", 10F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(204))); 
            this.listView1.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable;
            imgList.Images.Add(Search.Properties.Resources.btnMinus);
			this.listView1.SmallImageList = imgList;
            this.Controls.Add(listView1);
            this.listView1.ItemSelectionChanged += new ListViewItemSelectionChangedEventHandler(listView1_ItemSelectionChanged);
            #endregion listView1

            #region btnMinus
            btnPlus.Image = Search.Properties.Resources.Plus;
            btnPlus.Location = new System.Drawing.Point(55, 96);
            btnPlus.Name = "btnMinus";
            btnPlus.Size = new System.Drawing.Size(34, 32);
            btnPlus.TabIndex = 0;
            btnPlus.UseVisualStyleBackColor = true;
            btnPlus.Click += new System.EventHandler(btnPlus_Click);
            this.Controls.Add(btnPlus);
            #endregion btnMinus
            
            #region derivedTreeCombo
            // CreateNodes fills the tree before the value-changed handler is hooked up.
            derivedTreeCombo.DropDownControl.Size = new System.Drawing.Size(362, 300);
            CreateNodes(derivedTreeCombo.DropDownControl);
            derivedTreeCombo.ValueChanged += new AT.STO.UI.Win.DropDownValueChangedEventHandler(DropDown_ValueChanged);
            derivedTreeCombo.Location = new System.Drawing.Point(95, 99);
            derivedTreeCombo.Name = "derivedTreeCombo";
            derivedTreeCombo.Size = new System.Drawing.Size(364, 28);
            derivedTreeCombo.TabIndex = 0;	
            derivedTreeCombo.Value = null;
            this.Controls.Add(derivedTreeCombo);
            #endregion derivedTreeCombo

            #region cmbOperation
            cmbOperation.Font = new System.Drawing.Font("Helvetica", 10F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(204)));
            cmbOperation.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            cmbOperation.FormattingEnabled = true;
            cmbOperation.Location = new System.Drawing.Point(465, 99);
            cmbOperation.Name = "cmbOperation";
            cmbOperation.Size = new System.Drawing.Size(107, 28);
            cmbOperation.TabIndex = 0;
            cmbOperation.SelectedIndexChanged += new System.EventHandler(cmbOperation_SelectedIndexChanged);	
            this.Controls.Add(cmbOperation);
            #endregion cmbOperation
            
            #region txtVALUE
            txtValue.Font = new System.Drawing.Font("Helvetica", 10F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(204)));
            txtValue.Location = new System.Drawing.Point(578, 99);
            txtValue.Name = "txtValue";
            txtValue.Size = new System.Drawing.Size(355, 28);
            txtValue.TabIndex = 0;
            txtValue.LostFocus += new EventHandler(txtValue_LostFocus);
            this.Controls.Add(txtValue);
            #endregion txtValue

            #region dateField
            dateValue.Font = new System.Drawing.Font("Helvetica", 10F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(204)));
            dateValue.Location = new System.Drawing.Point(578, 99);
            // The mask takes eight digits. The '/' is shown as the current culture's date
            // separator, which is why btnPlus_Click compares the value with a dotted empty
            // pattern.
            dateValue.Mask = "00/00/0000";
            dateValue.Name = "dateValue";
            dateValue.Size = new System.Drawing.Size(100, 28);
            dateValue.TabIndex = 0;
            dateValue.ValidatingType = typeof(System.DateTime);	
            dateValue.Visible = false;									 
            dateValue.LostFocus += new EventHandler(dateValue_LostFocus);
            this.Controls.Add(dateValue);
            #endregion dateFields

            #region lblFormatDate
            lblFormatDate.AutoSize = true;
            lblFormatDate.Font = new System.Drawing.Font("Helvetica", 10F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(204)));
            lblFormatDate.ForeColor = System.Drawing.Color.Red;
            lblFormatDate.Location = new System.Drawing.Point(680, 101);
            lblFormatDate.Name = "lblFormatDate";
            lblFormatDate.Size = new System.Drawing.Size(67, 13);
            lblFormatDate.TabIndex = 0;
            lblFormatDate.Text = "(дд.мм.гггг)";
            lblFormatDate.Visible = false;
            this.Controls.Add(lblFormatDate);
            #endregion lblFormatDate

            #region cmbVALUE
            cmbValue.Font = new System.Drawing.Font("Helvetica", 10F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(204)));
            // DropDownList is the default. DataSetField switches this combo to an editable
            // DropDown only for the S_SPEC_VUZ lookup.
            cmbValue.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            cmbValue.FormattingEnabled = true;
            cmbValue.Location = new System.Drawing.Point(578, 99);
            cmbValue.Name = "cmbValue";
            cmbValue.Size = new System.Drawing.Size(355, 28);
            cmbValue.TabIndex = 0;
            cmbValue.Visible = false;
            cmbValue.SelectedIndexChanged += new System.EventHandler(cmbValue_SelectedIndexChanged);	
            this.Controls.Add(cmbValue);
            #endregion cmbValue

            #region btnOK
            btnOK.Location = new System.Drawing.Point(820, 425);
            btnOK.Name = "btnOK";
            btnOK.Size = new System.Drawing.Size(75, 23);
            btnOK.TabIndex = 0;
            btnOK.Text = "OK";
            btnOK.UseVisualStyleBackColor = true;
            btnOK.Click += new System.EventHandler(btnOK_Click);					
            this.Controls.Add(btnOK);
            #endregion btnOK

            #region btnCancel
            btnCancel.Location = new System.Drawing.Point(900, 425);
            btnCancel.Name = "btnCancel";
            btnCancel.Size = new System.Drawing.Size(75, 23);
            btnCancel.TabIndex = 0;
            btnCancel.Text = "Сбросить";
            btnCancel.UseVisualStyleBackColor = true;
            btnCancel.Click += new System.EventHandler(btnCancel_Click);					
            this.Controls.Add(btnCancel);
            #endregion btnCancel           
        }
        #endregion
             
        #region события

        #region derivedTreeCombo_DropDown
        /// <summary>
        /// Tree_BeforeExpand collapses every root before one expands, so at most one root is open
        /// and only its table is searched for the chosen id. If no root is expanded, the builder is
        /// not updated.
        /// </summary>
        private void DropDown_ValueChanged(object sender, DropDownValueChangedEventArgs e)
        {
            #region DataTable  - 1-я форма
            if (root1.IsExpanded)
            {
                DataSetField(tblOD1);
            }
            #endregion DataTable  - 1-я форма

            #region DataTable - 2-я форма
            if (root2.IsExpanded)
            {
                DataSetField(tblOD2);
            }
            #endregion DataTable - 2-я форма

            #region DataTable - Форма 103
            if (root3.IsExpanded)
            {
                DataSetField(tbl103);
            }
            #endregion DataTable - Форма 103
        }
        /// <summary>
        /// Collapsing all three roots first keeps a single form's fields open at a time, which
        /// DropDown_ValueChanged relies on. Setting Cancel to false lets the requested expansion go
        /// ahead.
        /// </summary>
        private void Tree_BeforeExpand(object sender, System.Windows.Forms.TreeViewCancelEventArgs e)
        {
            root1.Collapse();
            root2.Collapse();
            root3.Collapse();
            e.Cancel = false;
        }        
        #endregion derivedTreeCombo_DropDown

        #region cmbOperation_SelectedIndexChang
        /// <summary>
        /// btnPlus_Click maps operation ids "6" and "7" to Is Null and Is Not Null, which take no
        /// value, so the value inputs are locked for them. Any value already stored in _sqlItems is
        /// left in place.
        /// </summary>
        private void cmbOperation_SelectedIndexChanged(object sender, System.EventArgs e)
        {
            cmbItems strOperator = (cmbItems)cmbOperation.SelectedItem;
 
            // When the selection is reset to -1 the item is null and both fields become empty
            // strings. btnPlus_Click then rejects the row because OperationText is empty.
            _sqlItems.OperationId = strOperator != null ? strOperator.Value.ToString() : string.Empty;
            _sqlItems.OperationText = strOperator != null ? strOperator.Name.ToString() : string.Empty;
            if (_sqlItems.OperationId == "6" || (_sqlItems.OperationId == "7"))
            {
                txtValue.ReadOnly = true;
                dateValue.ReadOnly = true;
                cmbValue.Enabled = false;
            }
            else
            {
                txtValue.ReadOnly = false;
                dateValue.ReadOnly = false;
                cmbValue.Enabled = true;
            }
        }
        #endregion

        #region txtVALUE_LostFocus
        private void txtValue_LostFocus(object sender, System.EventArgs e)
        {
            // The text is captured only when the box loses focus. Clicking btnPlus takes focus
            // away from the box, so this runs before btnPlus_Click reads ValueText.
            _sqlItems.ValueText = txtValue.Text;
        }
        #endregion

        #region dateValue_LostFocus
        private void dateValue_LostFocus(object sender, System.EventArgs e)
        {
            DateTime date;
            // An incomplete or unparsable date stores null. btnPlus_Click then refuses the row
            // unless a ValueId is set.
            _sqlItems.ValueText = DateTime.TryParse(dateValue.Text, out date) ? dateValue.Text : null;
        }
        #endregion
        
        #region cmbValue_SelectedIndexChanged
        private void cmbValue_SelectedIndexChanged(object sender, System.EventArgs e)
        {
            cmbItems strValue = (cmbItems)cmbValue.SelectedItem;
 
            // When ValueId is not null, btnPlus_Click uses it as the SQL value in place of the
            // text, unless the field has its own rule.
            _sqlItems.ValueId = strValue != null ? strValue.Value.ToString() : string.Empty;
            _sqlItems.ValueText = strValue != null ? strValue.Name.ToString() : string.Empty;
        }
        #endregion

        #region listView1_ItemSelectionChanged
        /// <summary>
        /// Selecting any row removes it, acting as that row's minus button. With fewer than eight
        /// rows left, ListViewClear resizes the list and moves the input row. For example, going
        /// from 3 rows to 2 sets the list height to 95 and the combo to y 170.
        /// </summary>
        private void listView1_ItemSelectionChanged(object sender, ListViewItemSelectionChangedEventArgs e)
        {
            // Mono: строка удаляется после того, как ListView закончит её выделение
            BeginInvoke(new MethodInvoker(delegate
            {
                e.Item.Remove();
                if (listView1.Items.Count < 8)
                {
                    ListViewClear();
                }
            }));
        }
        #endregion

        #region btnPlus
        /// <summary>
        /// Checks and stores the criterion being built as a new list row, then resets the inputs
        /// for the next one. The field-specific steps must run before _sqlItems is replaced.
        /// </summary>
        private void btnPlus_Click(object sender, System.EventArgs e)
        {
            #region Специальная обработка полей
            // Reads the combo's current text instead of the value captured when the selection
            // changed.
            if (_sqlItems.FieldName == "Квалиф")
            {
                _sqlItems.ValueText = cmbValue.Text;
            }
            // These region fields pass the chosen id to _cmbValue now, because the builder holding
            // it is discarded once the row is added.
            if (_sqlItems.FieldName == "Обл_прож")
            {
                _cmbValue.IdOblProzh = _sqlItems.ValueId;
            }
            if (_sqlItems.FieldName == "УЗ_Обл")
            {
                _cmbValue.IdUzObl = _sqlItems.ValueId;
            }
            if (_sqlItems.FieldName == "ВУЗ_Обл")
            {
                _cmbValue.IdVuzObl = _sqlItems.ValueId;
            }

            if (_sqlItems.FieldName == "Р_Обл")
            {
                _cmbValue.IdWorkObl = _sqlItems.ValueId;
            }

            // Maps type id "8" to "3", id "9" to "2", and any other id to null before storing it
            // in UrUzSpec.
            if (_sqlItems.FieldName == "УЗ_Тип")
            {
                if(_sqlItems.ValueId !="8" && _sqlItems.ValueId !="9")
                {
                    _cmbValue.UrUzSpec = null;
                }
                if (_sqlItems.ValueId == "8")
                {
                    _cmbValue.UrUzSpec = "3";
                }
                if (_sqlItems.ValueId == "9")
                {
                    _cmbValue.UrUzSpec = "2";
                }
            }

            #endregion Специальная обработка полей

            // A row needs a field and a non-empty operation. If either is missing, the click does
            // nothing and shows no message.
            if (_sqlItems.FieldText != null && _sqlItems.OperationText != null && _sqlItems.OperationText != "")
            {
                // Operations "пусто" and "не пусто" need no value. Any other operation needs a
                // value text that is not empty and not the blank date mask, or a non-empty
                // ValueId.
                if (_sqlItems.OperationText == "пусто" || _sqlItems.OperationText == "не пусто" || ((_sqlItems.ValueText != null && _sqlItems.ValueText != "" && _sqlItems.ValueText != "  .  ."
                    || _sqlItems.ValueId != null && _sqlItems.ValueId != "")))
                {
                    #region формирование Таблицы
                    // The height is set from the count before adding, so it already fits the new
                    // row. Example: 0 rows gives 59 (header plus one row). At 8 rows it stops
                    // growing and the list scrolls.
                    if (listView1.Items.Count < 8)
                    {
                        listView1.Height = 59 + 35 * listView1.Items.Count;
                    }
                    // Slot 0 is left empty for the image column, and slots 4 to 7 are the hidden
                    // SQL parts that btnOK_Click reads by index.
                    string[] temp = new string[8];
                    temp[0] = null;
                    temp[1] = _sqlItems.FieldText;
                    temp[2] = _sqlItems.OperationText;
                    temp[3] = _sqlItems.ValueText;
                    temp[4] = _sqlItems.FieldName;	

                    // Ids "6" and "7" become IS NULL / IS NOT NULL. Any other operation's display
                    // text is used directly as the SQL operator.
                    switch (_sqlItems.OperationId)
                    {
                        case "6":
                            temp[5] = " Is Null ";
                            break;
                        case "7":
                            temp[5] = " Is Not Null ";
                            break;
                        default: temp[5] = _sqlItems.OperationText;
                            break;
                    }
                    // A ValueId goes in unquoted. Otherwise the text is quoted with single quotes
                    // doubled, e.g. a'b becomes 'a''b'. The field-specific lines below override
                    // this.
                    temp[6] = _sqlItems.ValueId != null ? _sqlItems.ValueId : "'" + EscapeSql(_sqlItems.ValueText) + "'";
                    // Birth dates stay as raw text here. btnOK_Click converts them with
                    // Convert.ToDateTime and FormatAccessDate when it builds the WHERE clause.
                    if (_sqlItems.FieldName == "Дата_рожд") { temp[6] = _sqlItems.ValueText; }
                   if (_sqlItems.FieldName == "Специализация") { temp[6] = "'" + _sqlItems.ValueId + "'"; }
                   if (_sqlItems.FieldName == "Квалиф") { temp[6] = "'" + EscapeSql(_sqlItems.ValueText) + "'"; }
                   // For year fields, a valid integer is placed unquoted and anything else is
                   // quoted (see FormatSqlYear).
                   if (_sqlItems.FieldName == "Год_ш" || _sqlItems.FieldName == "Год_ок_ш" || _sqlItems.FieldName == "Год_пост"
                      || _sqlItems.FieldName == "Год_в" || _sqlItems.FieldName == "Год_ок_в" || _sqlItems.FieldName == "Год_ок_а")
                   {
                       temp[6] = FormatSqlYear(_sqlItems.ValueText);
                   }
                    temp[7] = _sqlItems.Table;
                    ListViewItem item = new ListViewItem(temp, 0);
                    item.Font = new System.Drawing.Font("Times New Roman", 12F,
                        System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point,
                        ((byte)(204)));
                    listView1.Items.Add(item);

                    // The count now includes the new row. Example: after the first row, btnPlus
                    // moves to y 130 and the other inputs to y 134. After the ninth row the inputs
                    // stop moving.
                    if (listView1.Items.Count < 9)
                    {
                        btnPlus.Location = new System.Drawing.Point(55, 95 + 35 * listView1.Items.Count);
                        derivedTreeCombo.Location = new System.Drawing.Point(95, 99 + 35 * listView1.Items.Count);
                        cmbOperation.Location = new System.Drawing.Point(465, 99 + 35 * listView1.Items.Count);
                        txtValue.Location = new System.Drawing.Point(578, 99 + 35 * listView1.Items.Count);
                        dateValue.Location = new System.Drawing.Point(578, 99 + 35 * listView1.Items.Count);
                        lblFormatDate.Location = new System.Drawing.Point(680, 101 + 35 * listView1.Items.Count);
                        cmbValue.Location = new System.Drawing.Point(578, 99 + 35 * listView1.Items.Count);
                    }
                    #endregion формирование Таблицы
                    
                    #region ОЧИСТКА Контроллов
                    // Clearing the tree value and both combos moves them to no selection. The new
                    // builder keeps old values from leaking into the next row.
                    derivedTreeCombo.Value = null;
                    cmbOperation.SelectedIndex = -1;
                    cmbOperation.SelectedIndex = -1; // Mono: первое -1 у списка с DataSource выбирает элемент 0
                    txtValue.Text = null;
                    dateValue.Text = string.Empty;
                    cmbValue.SelectedIndex = -1;
                    cmbValue.Visible = false;
                    dateValue.Visible = false;
                    txtValue.Visible = true;
                    _sqlItems = new sqlItems();
                    #endregion ОЧИСТКА Контроллов
                }
            }
        }

        #endregion btnPlus
        
        #region btnOK
        /// <summary>
        /// Builds the query from the list rows. The query is built even when the list is empty;
        /// only opening the result form requires rows.
        /// </summary>
        private void btnOK_Click(object sender, System.EventArgs e)
        {
            bool first = true;
            // Column prefix for the current row: "r." for fields of the joined Т_РАБОТА table,
            // "t." for everything else.
            string tableValue = "t.";
            _parameter = new List<sqlItems>();

            #region Основной SQL запрос
            // A fixed column list with correlated subselects that turn codes into names. In Soato,
            // a region is the row with KRN=0 and matching OB, and a district matches on both OB
            // and KRN.
            string strSelect = @"SELECT t.Kod, t.Идентиф_номер AS [Идентификационный номер], t.Фамилия, t.Имя, t.Отчество, t.Дата_рожд AS [Дата рождения], 
(Select obl.NM from Soato AS obl where (obl.KRN=0) AND (t.Обл_прож=obl.OB)) AS [Область проживания], 
(Select rn.NM from Soato AS rn where (t.Обл_прож=rn.OB) AND (t.Рн_прож=rn.KRN)) AS [Район проживания], 
t.Н_п_прож AS Адрес, t.Тел1 AS Телефон, t.Дата_ввода_инф, t.Дата_п_к AS [Дата последней корректировки], 
(Select kat.Kategor from S_Kategor AS kat where (kat.Kod=t.Категория)) AS Категория, (Select st1.Tip from S_Tip1 AS st1 where (st1.Kod=t.УЗ_Тип)) AS [Тип УЗ], t.УЗ_Наимен AS [Наименование УЗ], 
t.УЗ_Тел AS [Телефон УЗ], (Select oblUZ.NM from Soato AS oblUZ  where (oblUZ.KRN=0) AND (t.УЗ_Обл=oblUZ.OB)) AS [Область УЗ], 
(Select rnUZ.NM from Soato AS rnUZ  where  (t.УЗ_Обл=rnUZ.OB) AND (t.УЗ_Рн=rnUZ.KRN)) AS [Район УЗ], t.Год_ш AS [Год участия в мероприятии (УЗ)],
(Select ur.Uroven from S_Uroven AS ur where (ur.Kod=t.Уровень_ш)) AS [Уровень мероприятия (УЗ)], 
(Select vd.Vid from S_Vid AS vd where (vd.Kod=t.Вид_ш)) AS [Вид мероприятия (УЗ)], 
(Select pd.Naimen from S_Predm AS pd where (pd.Kod=t.Специализация_ш)) AS [Предмет мероприятия (УЗ)], 
t.Доп_характ_ш AS [Доп характеристики (УЗ)], (Select  ng.Nagrada from S_Nagrada AS ng where ( ng.Kod=t.Награды_ш))
AS [Награды мероприятия (УЗ)], (Select  pz.Поощрение from S_Priz AS pz where ( pz.Kod=t.Поощрения_ш)) AS [Поощрение спецфонда (УЗ)],
t.Номер AS [Номер протокола (УЗ)], t.Дата_п AS [Дата протокола (УЗ)], t.Год_ок_ш AS [Год окончания УЗ], t.Признак, 
t.Карьера_ш AS [Карьера (УЗ)], (Select su.Spec from S_SPEC_UZ AS su where (su.Kod=t.Спец_обуч_ш)) AS [Специальность обучения  (УЗ)],
t.Год_в AS [Год участия в мероприятии (УВО)], (Select st2.Tip from S_Tip2 AS st2 where (st2.Kod=t.ВУЗ_Тип)) AS [Тип УВО], 
(Select vuz.Наимен from S_VUZ AS vuz where (vuz.Код=t.ВУЗ_Наимен)) AS [Наименование УВО], 
t.ВУЗ_Тел AS [Телефон УВО], (Select oblVUZ.NM from Soato AS oblVUZ  where (oblVUZ.KRN=0) AND (t.ВУЗ_Обл=oblVUZ.OB))
 AS [Область УВО], (Select rnVUZ.NM from Soato AS rnVUZ where  (t.ВУЗ_Обл=rnVUZ.OB) AND (t.ВУЗ_Рн=rnVUZ.KRN)) AS [Район УВО],
 (Select ur.Uroven from S_Uroven AS ur where (ur.Kod=t.Уровень)) AS [Уровень мероприятия (УВО)], 
(Select vd.Vid from S_Vid AS vd where (vd.Kod=t.Вид)) AS [Вид мероприятия (УВО)], 
(Select prof.Naimen from S_Profil AS prof where (prof.Kod=t.Специализация)) AS [Профиль мероприятия (УВО)],
t.Доп_характ AS [Доп характеристики (УВО)], (Select  ng.Nagrada from S_Nagrada AS ng where ( ng.Kod=t.Награды)) AS [Награды мероприятия (УВО)],
(Select  pz.Поощрение from S_Priz AS pz where ( pz.Kod=t.Поощрения)) AS [Поощрение спецфонда (УВО)],
(Select  sz.Zaslugi from S_Zaslugi AS sz where ( sz.Kod=t.Заслуги1)) AS [Основания для поощрения  (УВО)],
t.Примечания, t.Достижения, t.Номер_в AS [Номер протокола (УВО)], t.Дата_в AS [дата протокола (УВО)],
t.Год_пост AS [Год поступления УВО], t.Год_ок_в AS [Год окончания УВО], 
(Select sv.Spec from S_SPEC_VUZ AS sv where  (sv.Kod=t.Спец_обуч)) AS [Специальность обучения (УВО)],
t.Квалиф AS [Квалификация (УВО)], t.Карьера_в AS [Карьера (УВО)],
t.Год_ок_а AS [Год окончания аспирантуры], t.Карьера_а AS [Карьера (аспирантура)],
(Select o.NAME from S_OSNOV AS o where (o.ID=t.Основ)) AS [Основания вкл в БД], t.Ходот_орг AS [Ходотайствующая орг-ция],
(Select o1.NAME from S_OSNOV1 AS o1 where (o1.ID=t.Основ1)) AS [Основания искл из БД] ";
            string strFrom = "FROM Т_ТИТУЛ AS t ";
            // Each condition is added followed by " AND ". The query is closed with (1=1), so the
            // trailing AND is always completed, and an empty list yields WHERE (1=1).
            string strWhere = "WHERE ";
            #endregion Основной SQL запрос         
           
            foreach (ListViewItem item in listView1.Items)
            {
                // Rebuilt only from the visible texts (columns 1 to 3), not from the hidden SQL
                // parts.
                sqlItems parameter = new sqlItems();
                parameter.FieldText = item.SubItems[1].Text;
                parameter.OperationText = item.SubItems[2].Text;
                parameter.ValueText = item.SubItems[3].Text;
                _parameter.Add(parameter);

                #region формирование SQL параметров    

                #region Select SQL запрос
                if (item.SubItems[7].Text == "Т_РАБОТА")
                {
                    // The first flag adds the Т_РАБОТА columns, join and filter once, however many
                    // work fields are used.
                    if (first)
                    {
                        strSelect += @",r.Наименов AS [Наименование организации], r.Должность AS Должность, (Select obl.NM from Soato AS obl where (obl.KRN=0) 
AND ( r.Р_Обл=obl.OB)) AS [Область работы], 
(Select rn.NM from Soato AS rn where (r.Р_Обл=rn.OB) AND (r.Р_Рн=rn.KRN)) AS [Район работы], (Select tip.Tip from S_TIP AS tip where (tip.Kod= r.Тип)) AS [Тип организации], 
(Select so.Наименование from S_OKOGU AS so where (so.Kod= r.Отрасль)) AS Отрасль ";
                        strFrom += ", Т_РАБОТА AS r ";
                        // Joins work rows on Kod and keeps only the row with the latest Год for
                        // each person.
                        strWhere += @"r.Kod=t.Kod AND r.Год=(Select Max(r.Год) from Т_РАБОТА AS r Where  r.Kod=t.Kod Group by  r.Kod ) AND ";
                        first = false; 
                    }
                    tableValue = "r.";
                }
                else
                {
                    tableValue = "t.";    
                }
                #endregion Select SQL запрос

                // Null checks have no value part. Other rows append alias, field, operator and
                // value. For example, a row on Фамилия with operator = and value 'X' gives
                // t.Фамилия='X' AND .
                if (item.SubItems[5].Text != " Is Null " && item.SubItems[5].Text != " Is Not Null ")
                {
                    // Date fields are parsed from subitem 6 and written as a #month/day/year#
                    // literal. All other values use subitem 6 as btnPlus_Click formatted it.
                    if (item.SubItems[4].Text != "Дата_рожд" && item.SubItems[4].Text != "Дата_п" && item.SubItems[4].Text != "Дата_в")
                        strWhere += tableValue + item.SubItems[4].Text + item.SubItems[5].Text + item.SubItems[6].Text + " AND ";
                    else
                        strWhere += tableValue + item.SubItems[4].Text + item.SubItems[5].Text + FormatAccessDate(Convert.ToDateTime(item.SubItems[6].Text)) + " AND ";
                }
                else
                {
                    strWhere += tableValue + item.SubItems[4].Text + item.SubItems[5].Text + " AND ";
                }
                #endregion формирование SQL параметров           
            }
            
            #region условие окончания
            _sql = strSelect + strFrom + strWhere;
            _sql += @"(1=1) ORDER BY t.Фамилия,t.Имя";
            #endregion
            
            #region вызов формы результата поиска
            // ShowDialog does not dispose the form when it closes, so it is disposed right after.
            if (listView1.Items.Count != 0)
            {
                _frmSearchResult = new frmSearchResult(this);
                _frmSearchResult.ShowDialog();
                _frmSearchResult.Dispose();
            }
            else
                MessageBox.Show("Введите параметры для поиска!", "Внимание", MessageBoxButtons.OK, MessageBoxIcon.Warning);
            #endregion
        }
        #endregion btnOK

        #region btnCancel
        /// <summary>
        /// Removes every row and moves the input row back under the empty header. The builder and
        /// the current inputs are kept.
        /// </summary>
        private void btnCancel_Click(object sender, System.EventArgs e)
        {
            listView1.Items.Clear();
            ListViewClear();
        }
        #endregion btnCancel

        #region mnuTools
        /// <summary>
        /// Opens the database settings dialog. Its ControlUpdate event rebuilds the field tree from
        /// the newly chosen database.
        /// </summary>
        private void mnuTools_Click(object sender, System.EventArgs e)
        {
            frmSettingsDB frm = new frmSettingsDB();
            // Hooked up before ShowDialog so that an update raised while the dialog is open
            // rebuilds the tree.
            frm.ControlUpdate += new System.EventHandler(derivedTreeCombo_Update);
            frm.ShowDialog();
            frm.Dispose();
        }
        #endregion mnuTools

        #region mnuExit
        private void mnuExit_Click(object sender, System.EventArgs e)
        {
            this.Close();
        }
        #endregion mnuExit

        #region derivedTreeCombo_Update
        /// <summary>
        /// Rebuilds the roots and reloads the three field tables. The root fields now point at new
        /// nodes.
        /// </summary>
        private void derivedTreeCombo_Update(object sender, System.EventArgs e)
        {
            CreateNodes(derivedTreeCombo.DropDownControl);
        }
        #endregion derivedTreeCombo_Update

        #endregion события
        
        #region методы

        #region Наполнение дерева справочников
        /// <summary>
        /// Adds one root per form with ids -1, -2 and -3, and one child per table row. A table
        /// whose first column is named "Error" is shown as an error message and its root stays
        /// empty.
        /// </summary>
        private void CreateNodes(DropDownTree Tree)
        {
            // Clearing first keeps a rebuild from duplicating nodes.
            Tree.Nodes.Clear();
            
            #region DataTable - Форма ОД-1
            root1 = new DropDownNode(-1, "Форма ОД-1");
            Tree.Nodes.Add(root1);
            // The returned table signals failure by a first column named "Error", not by an
            // exception.
            tblOD1 = Manager.Instance.tbl(@"SELECT * FROM tblOD1 ORDER BY Id");
            if (tblOD1.Columns[0].ColumnName != "Error")
            {
                foreach (DataRow r in tblOD1.Rows)
                {
                    // The node id is column 0 cast to int, and the caption is column 2.
                    // DataSetField later finds the row again by that id.
                    DropDownNode n = new DropDownNode((int)r[0], r[2].ToString());
                    root1.Nodes.Add(n);
                }
            }
            else
            {
                ErrorMessage(tblOD1);
            }
            // Only this root starts expanded, so picking a field before opening another root looks
            // it up in tblOD1.
            root1.Expand();
            #endregion

            #region DataTable - Форма ОД-2
            root2 = new DropDownNode(-2, "Форма ОД-2");
            Tree.Nodes.Add(root2);
            tblOD2 = Manager.Instance.tbl(@"SELECT * FROM tblOD2 ORDER BY Id");
            if (tblOD2.Columns[0].ColumnName != "Error")
            {
                foreach (DataRow r in tblOD2.Rows)
                {
                    DropDownNode n = new DropDownNode((int)r[0], r[2].ToString());
                    root2.Nodes.Add(n);
                }
            }
            else
            {
                ErrorMessage(tblOD2);
            }
            #endregion
           
            #region DataTable - Форма №103
            root3 = new DropDownNode(-3, "Форма №103");
            Tree.Nodes.Add(root3);
            tbl103 = Manager.Instance.tbl(@"SELECT * FROM tbl103 ORDER BY Id");
            if (tbl103.Columns[0].ColumnName != "Error")
            {
                foreach (DataRow r in tbl103.Rows)
                {
                    DropDownNode n = new DropDownNode((int)r[0], r[2].ToString());
                    root3.Nodes.Add(n);
                }
            }
            else
            {
                ErrorMessage(tbl103);
            }
            #endregion

            // Hooked up on each call, so after a settings rebuild the handler is attached more
            // than once.
            Tree.BeforeExpand += new System.Windows.Forms.TreeViewCancelEventHandler(Tree_BeforeExpand);
        }
        #endregion

        #region Наполнение справочников FIelds
        /// <summary>
        /// Fills the builder from the table row whose id matches the chosen node, connects the
        /// value combo to the matching CmbManager property, and shows the right value input. It
        /// expects a node to be selected.
        /// </summary>
        private void DataSetField(DataTable tbl)
        {
            Id = derivedTreeCombo.Value.Id;
            _sqlItems.FieldText = derivedTreeCombo.Value.Text;

            // If several rows match, the last one wins. If none match, FieldName, Table and
            // TableSprav keep their previous values.
            foreach (DataRow r in tbl.Rows)
            {
                if ((int)r[0] == Id)
                {
                    _sqlItems.FieldName = r[1].ToString();
                    _sqlItems.Table = r[3].ToString();
                    _sqlItems.TableSprav = r[4].ToString();
                }
            }

            #region Наполнение справочников
            // Each lookup table gives the one shared cmbValue to a different CmbManager property,
            // so a single combo serves every lookup field.
            if (_sqlItems.TableSprav != "")
            {
                cmbValue.DropDownStyle = ComboBoxStyle.DropDownList;
                switch (_sqlItems.TableSprav)
                {
                    // Soato fields are told apart by field name, because regions and districts of
                    // residence, school, higher education and work all use that table.
                    case "Soato":
                        if (_sqlItems.FieldName == "Обл_прож") 
                        { _cmbValue.cmbOblProzh = cmbValue; };
                        if (_sqlItems.FieldName == "Рн_прож") 
                         { _cmbValue.cmbRnProzh = cmbValue; };
                        if (_sqlItems.FieldName == "УЗ_Обл") 
                         { _cmbValue.cmbUzObl = cmbValue; };
                        if (_sqlItems.FieldName == "УЗ_Рн") 
                        { _cmbValue.cmbUzRn = cmbValue; };
                        if (_sqlItems.FieldName == "ВУЗ_Обл") 
                        { _cmbValue.cmbVuzObl = cmbValue; };
                        if (_sqlItems.FieldName == "ВУЗ_Рн") 
                        { _cmbValue.cmbVuzRn = cmbValue; }
                        if (_sqlItems.FieldName == "Р_Обл")
                         { _cmbValue.cmbWorkObl = cmbValue; }
                        if (_sqlItems.FieldName == "Р_Рн") 
                        { _cmbValue.cmbWorkRn = cmbValue; }
                        break;
                    case "S_OSNOV":
                        _cmbValue.cmbOsnov = cmbValue;
                        break;
                    case "S_OSNOV1":
                        _cmbValue.cmbOsnov1 = cmbValue;
                        break;
                    case "S_Tip1":
                        _cmbValue.cmbUzTip = cmbValue;
                        break;
                    case "S_Tip2":
                        _cmbValue.cmbVuzTip = cmbValue;
                        break;
                    case "S_TIP":
                        _cmbValue.cmbWorkTip = cmbValue;
                        break;
                    case "S_VUZ":
                            _cmbValue.cmbVuzName = cmbValue;
                        break;
                    case "S_SPEC_VUZ":
                        _cmbValue.cmbVuzSpec = cmbValue;
                        // This lookup alone allows typed text, since the style was reset to
                        // DropDownList above.
                        cmbValue.DropDownStyle = ComboBoxStyle.DropDown;
                        break;
                    case "S_SPEC_UZ":
                        _cmbValue.cmbUzSpec = cmbValue;
                        break;
                    case "S_Uroven":
                        _cmbValue.cmbUroven = cmbValue;
                        break;
                    case "S_Vid":
                            _cmbValue.cmbVid = cmbValue;
                        break;
                    case "S_Predm":
                            _cmbValue.cmbPredm = cmbValue;
                        break;
                    case "S_Profil":
                        _cmbValue.cmbProfil = cmbValue;
                        break;
                    case "S_Nagrada":
                        _cmbValue.cmbNagrada = cmbValue;
                        break;
                    case "S_Zaslugi":
                        _cmbValue.cmbZaslugi = cmbValue;
                        break;
                    case "S_Priz":
                        _cmbValue.cmbPriz = cmbValue;
                        break;
                    // Номер and Номер_в share one protocol-number property, and Дата_п and Дата_в
                    // share one protocol-date property.
                    case "S_Protokol":
                        if (_sqlItems.FieldName == "Номер") 
                            { _cmbValue.cmbProtokolNum = cmbValue; }
                        if (_sqlItems.FieldName == "Номер_в") 
                            { _cmbValue.cmbProtokolNum = cmbValue; }
                        if (_sqlItems.FieldName == "Дата_п") 
                            { _cmbValue.cmbProtokolDate = cmbValue; }
                        if (_sqlItems.FieldName == "Дата_в") 
                            { _cmbValue.cmbProtokolDate = cmbValue; }
                        break;
                    case "S_OKOGU":
                            _cmbValue.cmbOtrasl = cmbValue;
                        break;
                }
            }
            #endregion

            // The three checks run in order and the later ones win, so Дата_рожд always gets the
            // masked date box, even if it has a lookup table.
            if (_sqlItems.TableSprav == "" && _sqlItems.FieldName != "Дата_рожд")
            {
                cmbValue.Visible = false;
                txtValue.Visible = true;
                dateValue.Visible = false;
                lblFormatDate.Visible = false;
            }

            if (_sqlItems.TableSprav != "")
            {
                cmbValue.Visible = true;
                txtValue.Visible = false;
                dateValue.Visible = false;
                lblFormatDate.Visible = false;
            }

            if (_sqlItems.FieldName == "Дата_рожд")
            {
                cmbValue.Visible = false;
                txtValue.Visible = false;
                dateValue.Visible = true;
                lblFormatDate.Visible = true;
            }
        }
        #endregion Наполнение справочников FIelds

        #region прчие методы
        /// <summary>
        /// Builds a #month/day/year# literal with no zero padding. For example, month 3 and day 14
        /// give #3/14/ followed by the four-digit year and #.
        /// </summary>
        private string FormatAccessDate(DateTime dt)
        {
            string dateSQL = "#";
            dateSQL += dt.Month.ToString() + "/";
            dateSQL += dt.Day.ToString() + "/";
            dateSQL += dt.Year.ToString() + "#";
            return dateSQL;
        }
        private string EscapeSql(string value)
        {
            // Doubles each single quote so the value can sit inside a quoted SQL literal. Null is
            // returned as null.
            return value != null ? value.Replace("'", "''") : value;
        }
        /// <summary>
        /// Parses with the invariant culture and integer style. For example, "1998" gives 1998
        /// unquoted, while "abc" gives 'abc' quoted and escaped.
        /// </summary>
        private string FormatSqlYear(string value)
        {
            int year;
            if (int.TryParse(value, NumberStyles.Integer, CultureInfo.InvariantCulture, out year))
            {
                return year.ToString(CultureInfo.InvariantCulture);
            }
            return "'" + EscapeSql(value) + "'";
        }
        /// <summary>
        /// Resizes the list to the header plus 35 pixels per row and moves the input row under it.
        /// Example: 2 rows give height 95, btnPlus at y 166 and the combo at y 170.
        /// </summary>
        private void ListViewClear()
        {
            this.listView1.Bounds = new System.Drawing.Rectangle(new System.Drawing.Point(50, 70), new System.Drawing.Size(890, 25 + 35 * this.listView1.Items.Count));
            btnPlus.Location = new System.Drawing.Point(55, 96 + 35 * listView1.Items.Count);
            derivedTreeCombo.Location = new System.Drawing.Point(95, 100 + 35 * listView1.Items.Count);
            cmbOperation.Location = new System.Drawing.Point(465, 100 + 35 * listView1.Items.Count);
            txtValue.Location = new System.Drawing.Point(578, 100 + 35 * listView1.Items.Count);
            dateValue.Location = new System.Drawing.Point(578, 100 + 35 * listView1.Items.Count);
            lblFormatDate.Location = new System.Drawing.Point(680, 102 + 35 * listView1.Items.Count);
            cmbValue.Location = new System.Drawing.Point(578, 100 + 35 * listView1.Items.Count);
        }
        #endregion

        #region обработка Message
        /// <summary>
        /// Shows the Error value of the last row (empty if there are no rows), followed by a notice
        /// about an old database version.
        /// </summary>
        private void ErrorMessage(DataTable tbl)
        {
            string error=String.Empty;
            foreach (DataRow r in tbl.Rows)
            {
                error = r["Error"].ToString();
            }
            System.Windows.Forms.MessageBox.Show(error + "\nВы используете старую версию базы данных!\nПодключите новую версию или обратитесь к администратору.");
        }
        #endregion

        #endregion методы
        
        #region рисовка формы
        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            // base.Dispose also runs when components is null, and it releases the form's child
            // controls.
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }
        private System.ComponentModel.IContainer components;
        /// <summary>
        /// The menu has two items: the database settings dialog (mnuTools_Click) and closing the
        /// form (mnuExit_Click).
        /// </summary>
        private System.Windows.Forms.MenuStrip MainMenu;
        private System.Windows.Forms.ToolStripMenuItem mnuTools;
        private System.Windows.Forms.ToolStripMenuItem mnuExit;
        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(MainForm));
            this.MainMenu = new System.Windows.Forms.MenuStrip();
            this.mnuTools = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuExit = new System.Windows.Forms.ToolStripMenuItem();
            MainMenu.SuspendLayout();
            this.SuspendLayout();
            // 
            // MainMenu
            // 
            this.MainMenu.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
                this.mnuTools,
                this.mnuExit});
            this.MainMenu.Location = new System.Drawing.Point(0, 0);
            this.MainMenu.Name = "MainMenu";
            this.MainMenu.Size = new System.Drawing.Size(975, 24);
            this.MainMenu.TabIndex = 0;
            this.MainMenu.Text = "menuStrip1";
            // 
            // mnuTools
            // 
            this.mnuTools.Image = global::Search.Properties.Resources.Settings;
            this.mnuTools.Name = "mnuTools";
            this.mnuTools.Size = new System.Drawing.Size(106, 20);
            this.mnuTools.Text = "Настройка БД";
            this.mnuTools.Click += new System.EventHandler(this.mnuTools_Click);
            // 
            // mnuExit
            // 
            this.mnuExit.Image = global::Search.Properties.Resources.exit;
            this.mnuExit.Name = "mnuExit";
            this.mnuExit.Size = new System.Drawing.Size(68, 20);
            this.mnuExit.Text = "Выход";
            this.mnuExit.Click += new System.EventHandler(this.mnuExit_Click);
            // 
            // MainForm
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.AutoScroll = true;
            this.AutoScrollMargin = new System.Drawing.Size(10, 10);
            this.ClientSize = new System.Drawing.Size(975, 460);
            this.Controls.Add(this.MainMenu);
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.MainMenuStrip = this.MainMenu;
            this.Name = "MainForm";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "Поиск данных по параметрам";
            MainMenu.ResumeLayout(false);
            MainMenu.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();

        }
        #endregion
    }
}
