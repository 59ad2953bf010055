/*
 * Fills the search form's combo boxes with lookup lists. Each control property's setter stores the
 * assigned ComboBox and loads its items through Manager.Instance, from a fixed query or, for
 * operators, a fixed array. It then binds the display text to Name and the value to Value and
 * leaves nothing selected. Four district lists and the specialty list are filtered by a string key
 * (IdOblProzh, IdUzObl, IdVuzObl, IdWorkObl or UrUzSpec), which SqlNumber turns into a number or
 * NULL before it goes into the query. The key is read only when the control is assigned, so set it
 * first; reassigning the control reloads its list.
 */
using System.Windows.Forms;
using AT.STO.UI.Win;
using Search.BusinessLayer;
using Search.Entities;


namespace Search
{
    /// <summary>
    /// Every setter below uses the assigned control at once, so assigning null throws a
    /// NullReferenceException. Each assignment runs its query again, even for the same control.
    /// Nothing here checks the string keys until SqlNumber reads them.
    /// </summary>
    public class CmbManager
    {
        #region Свойства для выпадающих списков поиска

        /// <summary>
        /// Свойство для хранения сведений об области проживания
        /// </summary>
        private string _IdOblProzh = null;
        /// <summary>
        /// Region key read only by the cmbRnProzh setter. For example, "5" filters districts by
        /// Soato.OB=5, while null makes that setter show a warning and load nothing.
        /// </summary>
        public string IdOblProzh
        {
            get { return _IdOblProzh; }
            set { _IdOblProzh = value; }
        }

        /// <summary>
        /// Свойство для хранения сведений об обасти учебного заведения
        /// </summary>
        private string _IdUzObl = null;
        /// <summary>
        /// Region key read only by the cmbUzRn setter, in the same way IdOblProzh is read by
        /// cmbRnProzh.
        /// </summary>
        public string IdUzObl
        {
            get { return _IdUzObl; }
            set { _IdUzObl = value; }
        }

        /// <summary>
        /// Свойство для хранения сведений об области учебного заведения
        /// </summary>
        private string _IdVuzObl = null;
        /// <summary>
        /// Region key read only by the cmbVuzRn setter, in the same way IdOblProzh is read by
        /// cmbRnProzh.
        /// </summary>
        public string IdVuzObl
        {
            get { return _IdVuzObl; }
            set { _IdVuzObl = value; }
        }

        /// <summary>
        /// Свойство для хранения сведений об обасти работы после окончания учебного заведения
        /// </summary>
        private string _IdWorkObl = null;
        /// <summary>
        /// Region key read only by the cmbWorkRn setter, in the same way IdOblProzh is read by
        /// cmbRnProzh.
        /// </summary>
        public string IdWorkObl
        {
            get { return _IdWorkObl; }
            set { _IdWorkObl = value; }
        }

        /// <summary>
        /// Свойство для хранения сведений об уровне специальности учебного заведения
        /// </summary>
        private string _UrUzSpec = null;
        /// <summary>
        /// Level key read only by the cmbUzSpec setter and matched against S_SPEC_UZ.Ur. Unlike the
        /// region keys, null here empties that list without any warning.
        /// </summary>
        public string UrUzSpec
        {
            get { return _UrUzSpec; }
            set { _UrUzSpec = value; }
        }

        /// <summary>
        /// Свойство содержит элемент управления для области проживания
        /// </summary>
        private ComboBox _cmbOblProzh = null;

        /// <summary>
        /// Loads the region list: Soato rows where KRN is 0 and SEL is '000', selecting OB and NM
        /// and ordered by OB. The same query fills cmbUzObl, cmbVuzObl and cmbWorkObl. The district
        /// queries filter on Soato.OB, the first column selected here.
        /// </summary>
        public ComboBox cmbOblProzh
        {
            get { return _cmbOblProzh; }
            set
            {
                _cmbOblProzh = value;
                _cmbOblProzh.DataSource = Manager.Instance.GetItems("SELECT Soato.OB, Soato.NM FROM Soato " +
                                                                    "WHERE (((Soato.KRN)=0) AND ((Soato.SEL)='000')) " +
                                                                    "ORDER BY Soato.OB");

                _cmbOblProzh.DisplayMember = "Name";
                _cmbOblProzh.ValueMember = "Value";
                // This comes after DataSource because binding a list selects its first item.
                // Resetting to -1 leaves the box blank until the user picks.
                _cmbOblProzh.SelectedIndex = -1;
            }
        }

        /// <summary>
        /// Свойство содержит элемент управления для района проживания
        /// </summary>
        private ComboBox _cmbRnProzh = null;

        /// <summary>
        /// Loads the districts of the residence region: Soato rows with nonzero KRN whose OB equals
        /// IdOblProzh, ordered by NM. Set IdOblProzh before assigning this control.
        /// </summary>
        public ComboBox cmbRnProzh
        {
            get { return _cmbRnProzh; }
            set
            {
                _cmbRnProzh = value;

                // Only null skips the query. A key that is not a whole number, such as "abc",
                // still runs it with OB=NULL, which under SQL null comparison matches no rows, and
                // no warning appears.
                if (_IdOblProzh != null)
                {
                    _cmbRnProzh.DataSource = Manager.Instance.GetItems("SELECT Soato.KRN, Soato.NM FROM Soato " +
                                                                        "WHERE (((Soato.KRN)<>0) AND ((Soato.OB)=" + SqlNumber(IdOblProzh) + ")) " +
                                                                        "ORDER BY Soato.NM");

                    _cmbRnProzh.DisplayMember = "Name";
                    _cmbRnProzh.ValueMember = "Value";
                    _cmbRnProzh.SelectedIndex = -1;
                }
                else
                {

                    // The warning is shown during the assignment itself, so it appears whenever
                    // this control is assigned while the region key is null.
                    MessageBox.Show("Сначала выберите область проживания!", "Внимание", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                    // Clearing the data source drops a list loaded by an earlier assignment, so
                    // districts of a previously chosen region do not stay in the box.
                    _cmbRnProzh.DataSource = null;
                }
            }
        }

        /// <summary>
        /// Свойство для хранения элемента управления для области учебного заведения 
        /// </summary>
        private ComboBox _cmbUzObl = null;

        /// <summary>
        /// Same region query as cmbOblProzh. Nothing in this class copies its selection into
        /// IdUzObl, so that key must be set elsewhere before cmbUzRn is assigned.
        /// </summary>
        public ComboBox cmbUzObl
        {
            get { return _cmbUzObl; }
            set
            {
                _cmbUzObl = value;
                _cmbUzObl.DataSource = Manager.Instance.GetItems("SELECT Soato.OB, Soato.NM FROM Soato " +
                                                                    "WHERE (((Soato.KRN)=0) AND ((Soato.SEL)='000')) " +
                                                                    "ORDER BY Soato.OB");

                _cmbUzObl.DisplayMember = "Name";
                _cmbUzObl.ValueMember = "Value";
                _cmbUzObl.SelectedIndex = -1;
            }
        }

        /// <summary>
        /// Свойство для хранения элемента управления для района области учебного заведения
        /// </summary>
        private ComboBox _cmbUzRn = null;

        /// <summary>
        /// Works like cmbRnProzh but takes its region from IdUzObl.
        /// </summary>
        public ComboBox cmbUzRn
        {
            get { return _cmbUzRn; }
            set
            {
                _cmbUzRn = value;

                if ((_IdUzObl != null))
                {
                    _cmbUzRn.DataSource = Manager.Instance.GetItems("SELECT Soato.KRN, Soato.NM FROM Soato " +
                                                                        "WHERE (((Soato.KRN)<>0) AND ((Soato.OB)=" + SqlNumber(IdUzObl) + ")) " +
                                                                        "ORDER BY Soato.NM");

                    _cmbUzRn.DisplayMember = "Name";
                    _cmbUzRn.ValueMember = "Value";
                    _cmbUzRn.SelectedIndex = -1;

                }
                else
                {
                    MessageBox.Show("Сначала выберите область учебного заведения!", "Внимание", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                    _cmbUzRn.DataSource = null;
                }
            }
        }

        /// <summary>
        /// Свойство для хранения элемента управления для области учебного заведения 
        /// </summary>
        private ComboBox _cmbVuzObl = null;

        /// <summary>
        /// Same region query as cmbOblProzh. IdVuzObl must be set from outside before cmbVuzRn is
        /// assigned.
        /// </summary>
        public ComboBox cmbVuzObl
        {
            get { return _cmbVuzObl; }
            set
            {
                _cmbVuzObl = value;
                _cmbVuzObl.DataSource = Manager.Instance.GetItems("SELECT Soato.OB, Soato.NM FROM Soato " +
                                                                    "WHERE (((Soato.KRN)=0) AND ((Soato.SEL)='000')) " +
                                                                    "ORDER BY Soato.OB");

                _cmbVuzObl.DisplayMember = "Name";
                _cmbVuzObl.ValueMember = "Value";
                _cmbVuzObl.SelectedIndex = -1;
            }
        }


        /// <summary>
        /// Свойство для хранения элемента управления для района области учебного заведения
        /// </summary>
        private ComboBox _cmbVuzRn = null;

        /// <summary>
        /// Works like cmbRnProzh, keyed by IdVuzObl. Its warning text is the same as cmbUzRn's.
        /// </summary>
        public ComboBox cmbVuzRn
        {
            get { return _cmbVuzRn; }
            set
            {
                _cmbVuzRn = value;

                if ((_IdVuzObl != null))
                {
                    _cmbVuzRn.DataSource = Manager.Instance.GetItems("SELECT Soato.KRN, Soato.NM FROM Soato " +
                                                                        "WHERE (((Soato.KRN)<>0) AND ((Soato.OB)=" + SqlNumber(IdVuzObl) + ")) " +
                                                                        "ORDER BY Soato.NM");

                    _cmbVuzRn.DisplayMember = "Name";
                    _cmbVuzRn.ValueMember = "Value";
                    _cmbVuzRn.SelectedIndex = -1;

                }
                else
                {
                    MessageBox.Show("Сначала выберите область учебного заведения!", "Внимание", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                    _cmbVuzRn.DataSource = null;
                }
            }
        }


        /// <summary>
        /// Свойство содержит элемент управления для области работы
        /// </summary>
        private ComboBox _cmbWorkObl = null;

        /// <summary>
        /// Same region query as cmbOblProzh. It pairs with IdWorkObl and cmbWorkRn.
        /// </summary>
        public ComboBox cmbWorkObl
        {
            get { return _cmbWorkObl; }
            set
            {
                _cmbWorkObl = value;
                _cmbWorkObl.DataSource = Manager.Instance.GetItems("SELECT Soato.OB, Soato.NM FROM Soato " +
                                                                    "WHERE (((Soato.KRN)=0) AND ((Soato.SEL)='000')) " +
                                                                    "ORDER BY Soato.OB");

                _cmbWorkObl.DisplayMember = "Name";
                _cmbWorkObl.ValueMember = "Value";
                _cmbWorkObl.SelectedIndex = -1;
            }
        }

        /// <summary>
        /// Свойство для хранения элемента управления для района области работы
        /// </summary>
        private ComboBox _cmbWorkRn = null;

        /// <summary>
        /// Works like cmbRnProzh, keyed by IdWorkObl, with its own warning text when that key is
        /// null.
        /// </summary>
        public ComboBox cmbWorkRn
        {
            get { return _cmbWorkRn; }
            set
            {
                _cmbWorkRn = value;

                if (_IdWorkObl != null)
                {
                    _cmbWorkRn.DataSource = Manager.Instance.GetItems("SELECT Soato.KRN, Soato.NM FROM Soato " +
                                                                        "WHERE (((Soato.KRN)<>0) AND ((Soato.OB)=" + SqlNumber(IdWorkObl) + ")) " +
                                                                        "ORDER BY Soato.NM");

                    _cmbWorkRn.DisplayMember = "Name";
                    _cmbWorkRn.ValueMember = "Value";
                    _cmbWorkRn.SelectedIndex = -1;
                }
                else
                {
                    MessageBox.Show("Сначала выберите область работы!", "Внимание", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                    _cmbWorkRn.DataSource = null;
                }
            }
        }

        /// <summary>
        /// Свойство содержит элемент управдения для всех операторов сравнения в поиске
        /// </summary>
        private ComboBox _cmbOperation = null;

        /// <summary>
        /// Fills the list from a fixed array instead of a query. It holds eight entries: the six
        /// SQL comparison symbols plus two Russian words for the empty and not-empty checks.
        /// </summary>
        public ComboBox cmbOperation
        {
            get { return _cmbOperation; }
            set
            {
                _cmbOperation = value;
                _cmbOperation.DataSource = Manager.Instance.GetItems(new string[] { "=", "<>", ">", "<", ">=", "<=", "пусто", "не пусто" });
                _cmbOperation.DisplayMember = "Name";
                _cmbOperation.ValueMember = "Value";
                _cmbOperation.SelectedIndex = -1;
            }
        }

        /// <summary>
        /// Свойство содержит элемент управления для формы образования
        /// </summary>
        private ComboBox _cmbOsnov = null;

        /// <summary>
        /// A plain lookup: S_OSNOV ID and NAME ordered by ID. It needs no key, so it can be
        /// assigned in any order.
        /// </summary>
        public ComboBox cmbOsnov
        {
            get { return _cmbOsnov; }
            set
            {
                _cmbOsnov = value;
                _cmbOsnov.DataSource = Manager.Instance.GetItems("SELECT S_OSNOV.ID, S_OSNOV.NAME FROM S_OSNOV  ORDER BY S_OSNOV.ID");

                _cmbOsnov.DisplayMember = "Name";
                _cmbOsnov.ValueMember = "Value";
                _cmbOsnov.SelectedIndex = -1;
            }
        }

        /// <summary>
        /// Свойство содержит элемент управления для источника финансирования
        /// </summary>
        private ComboBox _cmbOsnov1 = null;

        /// <summary>
        /// A plain lookup on S_OSNOV1, built the same way as cmbOsnov.
        /// </summary>
        public ComboBox cmbOsnov1
        {
            get { return _cmbOsnov1; }
            set
            {
                _cmbOsnov1 = value;
                _cmbOsnov1.DataSource = Manager.Instance.GetItems("SELECT S_OSNOV1.ID, S_OSNOV1.NAME FROM S_OSNOV1  ORDER BY S_OSNOV1.ID");

                _cmbOsnov1.DisplayMember = "Name";
                _cmbOsnov1.ValueMember = "Value";
                _cmbOsnov1.SelectedIndex = -1;
            }
        }

        /// <summary>
        /// Свойство содержит элемент управления для типов учебных заведений
        /// </summary>
        private ComboBox _cmbUzTip = null;

        /// <summary>
        /// A plain lookup of S_Tip1 Kod and Tip, ordered by Kod.
        /// </summary>
        public ComboBox cmbUzTip
        {
            get { return _cmbUzTip; }
            set
            {
                _cmbUzTip = value;
                _cmbUzTip.DataSource = Manager.Instance.GetItems("SELECT S_Tip1.Kod, S_Tip1.Tip FROM S_Tip1  ORDER BY S_Tip1.Kod");

                _cmbUzTip.DisplayMember = "Name";
                _cmbUzTip.ValueMember = "Value";
                _cmbUzTip.SelectedIndex = -1;
            }
        }

        /// <summary>
        /// Свойство содержит элемент управлени для Вузов(типов)
        /// </summary>
        private ComboBox _cmbVuzTip = null;

        /// <summary>
        /// A plain lookup on S_Tip2, built the same way as cmbUzTip.
        /// </summary>
        public ComboBox cmbVuzTip
        {
            get { return _cmbVuzTip; }
            set
            {
                _cmbVuzTip = value;
                _cmbVuzTip.DataSource = Manager.Instance.GetItems("SELECT S_Tip2.Kod, S_Tip2.Tip FROM S_Tip2  ORDER BY S_Tip2.Kod");

                _cmbVuzTip.DisplayMember = "Name";
                _cmbVuzTip.ValueMember = "Value";
                _cmbVuzTip.SelectedIndex = -1;
            }
        }

        /// <summary>
        /// Свойство содержит элемент управления для Вузов(названий)
        /// </summary>
        private ComboBox _cmbVuzName = null;

        /// <summary>
        /// A plain lookup of S_VUZ, whose columns have Cyrillic names, ordered by the code column.
        /// </summary>
        public ComboBox cmbVuzName
        {
            get { return _cmbVuzName; }
            set
            {
                _cmbVuzName = value;
                _cmbVuzName.DataSource = Manager.Instance.GetItems("SELECT S_VUZ.Код, S_VUZ.Наимен FROM S_VUZ  ORDER BY S_VUZ.Код");

                _cmbVuzName.DisplayMember = "Name";
                _cmbVuzName.ValueMember = "Value";
                _cmbVuzName.SelectedIndex = -1;
            }
        }

        /// <summary>
        /// Свойство содержит элемент управления для Вузов(специальностей)
        /// </summary>
        private ComboBox _cmbVuzSpec = null;

        /// <summary>
        /// Uses GetItemsKvalif with a single selected column. GROUP BY makes each non-null,
        /// non-empty Kvalific value appear once, sorted, and there is no separate code column as in
        /// the other lookups.
        /// </summary>
        public ComboBox cmbVuzSpec
        {
            get { return _cmbVuzSpec; }
            set
            {
                _cmbVuzSpec = value;
                _cmbVuzSpec.DataSource = Manager.Instance.GetItemsKvalif("SELECT S_SPEC_VUZ.Kvalific FROM S_SPEC_VUZ " +
                                                                    "WHERE (S_SPEC_VUZ.Kvalific IS NOT NULL) and (S_SPEC_VUZ.Kvalific <> '') " +
                                                                    "GROUP BY S_SPEC_VUZ.Kvalific ORDER BY S_SPEC_VUZ.Kvalific");

                _cmbVuzSpec.DisplayMember = "Name";
                _cmbVuzSpec.ValueMember = "Value";
                _cmbVuzSpec.SelectedIndex = -1;
            }
        }

        /// <summary>
        /// Свойство содержит элемент упарления для Спец.УЗ
        /// </summary>
        private ComboBox _cmbUzSpec = null;

        /// <summary>
        /// Filtered by UrUzSpec against S_SPEC_UZ.Ur and ordered by Ur, then Spec. A null key
        /// clears the box silently, and a non-numeric key becomes Ur=NULL through SqlNumber.
        /// </summary>
        public ComboBox cmbUzSpec
        {
            get { return _cmbUzSpec; }
            set
            {
                _cmbUzSpec = value;

                if (_UrUzSpec != null)
                {
                    _cmbUzSpec.DataSource = Manager.Instance.GetItems("SELECT S_SPEC_UZ.Kod, S_SPEC_UZ.Spec FROM S_SPEC_UZ " +
                                                                        "WHERE (S_SPEC_UZ.Ur=" + SqlNumber(UrUzSpec) + ") " +
                                                                        "ORDER BY S_SPEC_UZ.Ur,S_SPEC_UZ.Spec");
                }
                else
                {
                    _cmbUzSpec.DataSource = null;
                }

                // These three lines run in both branches, so the binding members are set and the
                // selection is cleared whether or not a list was loaded.
                _cmbUzSpec.DisplayMember = "Name";
                _cmbUzSpec.ValueMember = "Value";
                _cmbUzSpec.SelectedIndex = -1;

            }
        }

        /// <summary>
        /// Свойство содержит элемент управления для степени образования
        /// </summary>
        private ComboBox _cmbUroven = null;

        /// <summary>
        /// A plain lookup of S_Uroven, ordered by Kod.
        /// </summary>
        public ComboBox cmbUroven
        {
            get { return _cmbUroven; }
            set
            {
                _cmbUroven = value;
                _cmbUroven.DataSource = Manager.Instance.GetItems("SELECT S_Uroven.Kod, S_Uroven.Uroven FROM S_Uroven  ORDER BY S_Uroven.Kod");

                _cmbUroven.DisplayMember = "Name";
                _cmbUroven.ValueMember = "Value";
                _cmbUroven.SelectedIndex = -1;
            }
        }

        /// <summary>
        /// Свойство содержит элемент управления для вида поступаемости
        /// </summary>
        private ComboBox _cmbVid = null;

        /// <summary>
        /// A plain lookup of S_Vid, ordered by Kod.
        /// </summary>
        public ComboBox cmbVid
        {
            get { return _cmbVid; }
            set
            {
                _cmbVid = value;
                _cmbVid.DataSource = Manager.Instance.GetItems("SELECT S_Vid.Kod, S_Vid.Vid FROM S_Vid  ORDER BY S_Vid.Kod");

                _cmbVid.DisplayMember = "Name";
                _cmbVid.ValueMember = "Value";
                _cmbVid.SelectedIndex = -1;
            }
        }

        /// <summary>
        /// Свойство содержит элемент управлени для предметов
        /// </summary>
        private ComboBox _cmbPredm = null;

        /// <summary>
        /// A plain lookup of S_Predm, ordered by Kod.
        /// </summary>
        public ComboBox cmbPredm
        {
            get { return _cmbPredm; }
            set
            {
                _cmbPredm = value;
                _cmbPredm.DataSource = Manager.Instance.GetItems("SELECT S_Predm.Kod, S_Predm.Naimen FROM S_Predm  ORDER BY S_Predm.Kod");

                _cmbPredm.DisplayMember = "Name";
                _cmbPredm.ValueMember = "Value";
                _cmbPredm.SelectedIndex = -1;
            }
        }

        /// <summary>
        /// Свойство содержит элемент управления для профиля
        /// </summary>
        private ComboBox _cmbProfil = null;

        /// <summary>
        /// A plain lookup of S_Profil, ordered by Kod.
        /// </summary>
        public ComboBox cmbProfil
        {
            get { return _cmbProfil; }
            set
            {
                _cmbProfil = value;
                _cmbProfil.DataSource = Manager.Instance.GetItems("SELECT S_Profil.Kod, S_Profil.Naimen FROM S_Profil  ORDER BY S_Profil.Kod");

                _cmbProfil.DisplayMember = "Name";
                _cmbProfil.ValueMember = "Value";
                _cmbProfil.SelectedIndex = -1;
            }
        }

        /// <summary>
        /// Свойство содержит элемент управлени для наград
        /// </summary>
        private ComboBox _cmbNagrada = null;

        /// <summary>
        /// A plain lookup of S_Nagrada, ordered by Kod.
        /// </summary>
        public ComboBox cmbNagrada
        {
            get { return _cmbNagrada; }
            set
            {
                _cmbNagrada = value;
                _cmbNagrada.DataSource = Manager.Instance.GetItems("SELECT S_Nagrada.Kod, S_Nagrada.Nagrada FROM S_Nagrada  ORDER BY S_Nagrada.Kod");

                _cmbNagrada.DisplayMember = "Name";
                _cmbNagrada.ValueMember = "Value";
                _cmbNagrada.SelectedIndex = -1;
            }
        }

        /// <summary>
        /// Свойство содержит элемент управления для заслуг
        /// </summary>
        private ComboBox _cmbZaslugi = null;

        /// <summary>
        /// A plain lookup of S_Zaslugi, ordered by Kod.
        /// </summary>
        public ComboBox cmbZaslugi
        {
            get { return _cmbZaslugi; }
            set
            {
                _cmbZaslugi = value;
                _cmbZaslugi.DataSource = Manager.Instance.GetItems("SELECT S_Zaslugi.Kod, S_Zaslugi.Zaslugi FROM S_Zaslugi  ORDER BY S_Zaslugi.Kod");

                _cmbZaslugi.DisplayMember = "Name";
                _cmbZaslugi.ValueMember = "Value";
                _cmbZaslugi.SelectedIndex = -1;
            }
        }

        /// <summary>
        /// Свойство содержит элемент управления для поощрений
        /// </summary>
        private ComboBox _cmbPriz = null;

        /// <summary>
        /// A plain lookup of S_Priz, ordered by Kod, whose text column has a Cyrillic name.
        /// </summary>
        public ComboBox cmbPriz
        {
            get { return _cmbPriz; }
            set
            {
                _cmbPriz = value;
                _cmbPriz.DataSource = Manager.Instance.GetItems("SELECT S_Priz.Kod, S_Priz.Поощрение FROM S_Priz  ORDER BY S_Priz.Kod");

                _cmbPriz.DisplayMember = "Name";
                _cmbPriz.ValueMember = "Value";
                _cmbPriz.SelectedIndex = -1;
            }
        }

        /// <summary>
        /// Свойство содержит элемент управления для Номера протокола
        /// </summary>
        private ComboBox _cmbProtokolNum = null;

        /// <summary>
        /// Selects the protocol number column twice, so both columns passed to GetItems hold the
        /// same number.
        /// </summary>
        public ComboBox cmbProtokolNum
        {
            get { return _cmbProtokolNum; }
            set
            {
                _cmbProtokolNum = value;
                _cmbProtokolNum.DataSource = Manager.Instance.GetItems("SELECT S_Protokol.Номер_п, S_Protokol.Номер_п FROM S_Protokol  ORDER BY S_Protokol.Номер_п");

                _cmbProtokolNum.DisplayMember = "Name";
                _cmbProtokolNum.ValueMember = "Value";
                _cmbProtokolNum.SelectedIndex = -1;
            }
        }
        /// <summary>
        /// Свойство содержит элемент управления для даты протокола
        /// </summary>
        private ComboBox _cmbProtokolDate = null;

        /// <summary>
        /// Loaded through GetItemsDate with the date column selected twice. It is ordered by
        /// protocol number rather than by date, so the dates follow the same order as the entries
        /// in cmbProtokolNum.
        /// </summary>
        public ComboBox cmbProtokolDate
        {
            get { return _cmbProtokolDate; }
            set
            {
                _cmbProtokolDate = value;
                _cmbProtokolDate.DataSource = Manager.Instance.GetItemsDate("SELECT S_Protokol.Дата_п, S_Protokol.Дата_п FROM S_Protokol  ORDER BY S_Protokol.Номер_п");

                _cmbProtokolDate.DisplayMember = "Name";
                _cmbProtokolDate.ValueMember = "Value";
                _cmbProtokolDate.SelectedIndex = -1;
            }
        }

        /// <summary>
        /// Свойство содержит элемент управления для работы(типа)
        /// </summary>
        private ComboBox _cmbWorkTip = null;

        /// <summary>
        /// A plain lookup of S_TIP, ordered by Kod.
        /// </summary>
        public ComboBox cmbWorkTip
        {
            get { return _cmbWorkTip; }
            set
            {
                _cmbWorkTip = value;
                _cmbWorkTip.DataSource = Manager.Instance.GetItems("SELECT S_TIP.Kod, S_TIP.Tip FROM S_TIP  ORDER BY S_TIP.Kod");

                _cmbWorkTip.DisplayMember = "Name";
                _cmbWorkTip.ValueMember = "Value";
                _cmbWorkTip.SelectedIndex = -1;
            }
        }

        /// <summary>
        /// Свойство содержит элемент управления для Отрасли
        /// </summary>
        private ComboBox _cmbOtrasl = null;

        /// <summary>
        /// Sorted by the name column instead of Kod, unlike most of the plain lookups here, which
        /// sort by code.
        /// </summary>
        public ComboBox cmbOtrasl
        {
            get { return _cmbOtrasl; }
            set
            {
                _cmbOtrasl = value;
                _cmbOtrasl.DataSource = Manager.Instance.GetItems("SELECT S_OKOGU.Kod, S_OKOGU.Наименование FROM S_OKOGU  ORDER BY S_OKOGU.Наименование");

                _cmbOtrasl.DisplayMember = "Name";
                _cmbOtrasl.ValueMember = "Value";
                _cmbOtrasl.SelectedIndex = -1;
            }
        }

        #endregion

        /// <summary>
        /// Возвращает значение для подстановки в запрос, если это целое число, иначе NULL
        /// </summary>
        private static string SqlNumber(string value)
        {
            // long.TryParse with default settings accepts an optional sign and surrounding spaces,
            // so " 12" gives "12" and "-3" gives "-3". Null, "1.5", "abc" and values beyond the
            // long range, such as "99999999999999999999", fail and give NULL.
            long number;
            // The query receives the parsed number as ToString formats it, never the caller's
            // text, so only a whole number or the word NULL is placed into the SQL.
            return long.TryParse(value, out number) ? number.ToString() : "NULL";
        }
    }
}
