/*
 * Sits between the UI and the DataGateWay singleton as one lazily created object. At construction
 * it fixes the database connection string and keeps that value as a fallback. It turns query
 * results into combo-box item lists, tables or a DataSet. Search results are built in two steps:
 * seven helper queries each reuse the caller's FROM and WHERE fragments in a derived table and are
 * loaded into lists keyed by NUM, then the main query is read and matching names are appended to
 * each record. Saved searches are stored as one header row plus one row per condition.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Data.OleDb;
using System.Configuration;

using Search.Data;
using Search.Entities;

namespace Search.BusinessLayer
{
    /// <summary>
    /// Бизнес-операции приложения.
    /// </summary>
    public class Manager
    {
        /// <summary>
        /// Set on the first read of Instance and returned unchanged afterwards.
        /// </summary>
        private static Manager instance = null;

        /// <summary>
        /// These fields are shared working storage: reader, objParams and dt are overwritten by
        /// each method that uses them, so their values only matter within the call that last set
        /// them.
        /// </summary>
        OleDbDataReader reader;
        OleDbParameter[] objParams;
        protected DataTable dt;
        public event EventHandler ProgressBarMax;//Событие устанавливает максимальное значения прогресса ProgressBar
        public event EventHandler ProgressBar;   //Событие обновляет значения хода выполнения задачи в ProgressBar
        /// <summary>
        /// Holds the PrgBar passed to the most recent SearchResult call; only ProgressBarMax is
        /// written to it here.
        /// </summary>
        private PrgBar _prgBar;

        private ArrayList _items;
        private DataSet _dsSearchResult;
        private DataTable _tbl;
        private string _conn;

        // Singleton pattern
        public static Manager Instance
        {
            // The first access runs the private constructor, which also sets the gateway's
            // connection string. Every later access returns that same object.
            get
            {
                if (instance == null)
                {
                    instance = new Manager();
                }
                return instance;
            }
        }

        // Конструктор класса
        private Manager()
        {
            string appData = System.Environment.GetFolderPath(System.Environment.SpecialFolder.ApplicationData);
            // Inserts the user's application data folder right after "Data Source=". For example,
            // "Data Source=\X.mdb" becomes "Data Source=" + that folder + "\X.mdb", so the
            // configured path must start with its own separator. The result is kept in _conn so
            // DbOpen can restore it.
            _conn = ConfigurationManager.ConnectionStrings["conn"].ConnectionString.Replace("Data Source=", "Data Source=" + appData);
            DataGateWay.Instance.ConnectionString = _conn;
        }

        public string GetConnectionString()
        {
            //строка подключения к базе данных
            return DataGateWay.Instance.ConnectionString;
        }

        public void SetConnectionString(string conn)
        {
            //изменяет строку подключения к базе данных
            DataGateWay.Instance.ConnectionString = conn;
        }

        /// <summary>
        /// Returns a message to display rather than a flag. Callers tell success from failure by
        /// the text.
        /// </summary>
        public string DbOpen()
        {
            //проверяет базу данных
            try
            {
                // Only tests whether a connection can be opened. The finally block closes it again
                // whether or not the open succeeded.
                DataGateWay.Instance.OleDbConnect();
            }
            catch
            {
                // Any failure discards a string set through SetConnectionString and reverts to the
                // one built at startup.
                DataGateWay.Instance.ConnectionString = _conn;
                return "База данных не найдена или не может быть открыта!";
            }
            finally
            {
                DataGateWay.Instance.OleDbDisconnect();
            }
            return "База данных подключена!";
        }

        /// <summary>
        /// Ids are the zero-based positions as strings, so {"a","b"} gives ("0","a") and ("1","b").
        /// A new list is created on each call, so lists returned earlier are not changed.
        /// </summary>
        public ArrayList GetItems(string[] items)
        {
            _items = new ArrayList();

            int id = 0;
            foreach (string item in items)
            {
                _items.Add(new cmbItems(id.ToString(), item));
                id++;
            }
            return _items;
        }

        /// <summary>
        /// Runs proc through the gateway and takes column 0 as the item id and column 1 as its
        /// text. The rows need at least two columns.
        /// </summary>
        public ArrayList GetItems(string proc)
        {
            _items = new ArrayList();
            dt = DataGateWay.Instance.OleDbDataTable(proc);
            foreach (DataRow row in dt.Rows)
            {
                _items.Add(new cmbItems(row[0].ToString(), row[1].ToString()));
            }
            return _items;
        }

        /// <summary>
        /// Only column 0 is used, serving as both id and text.
        /// </summary>
        public ArrayList GetItemsKvalif(string proc)
        {
            _items = new ArrayList();
            dt = DataGateWay.Instance.OleDbDataTable(proc);
            foreach (DataRow row in dt.Rows)
            {
                _items.Add(new cmbItems(row[0].ToString(), row[0].ToString()));
            }
            return _items;
        }

        public ArrayList GetItemsDate(string proc)
        {
            _items = new ArrayList();
            dt = DataGateWay.Instance.OleDbDataTable(proc);
            foreach (DataRow row in dt.Rows)
            {
                // Column 0 is converted to a date and formatted as a short date using the current
                // culture. That string is both id and text, so any time of day is dropped.
                string date = Convert.ToDateTime(row[0]).ToShortDateString();
                _items.Add(new cmbItems(date, date));
            }
            return _items;
        }

        /// <summary>
        /// Runs every helper query before the main one, because the main loop looks each record up
        /// in the in-memory lists. It raises ProgressBarMax once and then ProgressBar once per
        /// record.
        /// </summary>
        public List<DataSearch> SearchResult(sqlQuery _sqlQuery, PrgBar prgBar)
        {
            _prgBar = prgBar;
            DataSearch _DataSearch;

            List<DataSearch> _DataSearchSearch = new List<DataSearch>();

            List<FAMILY> _FAMILY = new List<FAMILY>();
            List<MOTHER> _MOTHER = new List<MOTHER>();
            List<FATHER> _FATHER = new List<FATHER>();
            List<TUVZ> _TUVZ = new List<TUVZ>();
            List<VUVZ> _VUVZ = new List<VUVZ>();
            List<DIA> _DIA = new List<DIA>();
            List<SubDIA> _SubDIA = new List<SubDIA>();

            string query; //запрос

            // The caller's From and Where are spliced into a derived table written as "[SELECT
            // k.NUM ... (1=1)]. AS kk". Where must therefore be empty, "WHERE ", or end with a
            // connective. For example, "WHERE k.X=5 AND " gives "WHERE k.X=5 AND (1=1)". Ordering
            // by NUM and then the lookup id fixes the order in which names are appended.
            query = @"SELECT tfm.NUM, fm.NAME AS [FAMILY] FROM [SELECT k.NUM  " +
                _sqlQuery.From + " " + _sqlQuery.Where +
                "(1=1)]. AS kk, FAMILY AS fm, tbl_FAMILY AS tfm " +
                "WHERE (fm.NUM=tfm.FAMILY and kk.NUM=tfm.NUM) ORDER BY tfm.NUM, fm.NUM";

            reader = DataGateWay.Instance.OleDbExecuteReader(query);
            while (reader.Read()) _FAMILY.Add(Reader.FAMILY(reader));
            // Each reader is closed before the next query opens a new one in the shared field.
            if (reader != null) { reader.Close(); reader = null; }

            query = @"SELECT m.NUM, pm.NAME AS [MOTHER] FROM [SELECT k.NUM  " +
                _sqlQuery.From + " " + _sqlQuery.Where +
                "(1=1)]. AS kk, PARENTS AS pm, tbl_MOTHER AS m " +
                "WHERE (pm.NUM=m.MOTHER and kk.NUM=m.NUM) ORDER BY m.NUM, pm.NUM";

            reader = DataGateWay.Instance.OleDbExecuteReader(query);
            while (reader.Read()) _MOTHER.Add(Reader.MOTHER(reader));
            if (reader != null) { reader.Close(); reader = null; }

            query = @"SELECT f.NUM, pf.NAME AS [FATHER] FROM [SELECT k.NUM  " +
                _sqlQuery.From + " " + _sqlQuery.Where +
                "(1=1)]. AS kk, PARENTS AS pf, tbl_FATHER AS f " +
                "WHERE (pf.NUM=f.FATHER and kk.NUM=f.NUM) ORDER BY f.NUM, pf.NUM";

            reader = DataGateWay.Instance.OleDbExecuteReader(query);
            while (reader.Read()) _FATHER.Add(Reader.FATHER(reader));
            if (reader != null) { reader.Close(); reader = null; }

            // The same link table tbl_TUVZ feeds two lists. Entries whose TIPUVZ row has idVid=0
            // go to TUVZ, and those with a nonzero idVid that matches the link row go to VUVZ.
            query = @"SELECT ttu.NUM, tu.NAME AS [TUVZ] FROM [SELECT k.NUM  " +
                _sqlQuery.From + " " + _sqlQuery.Where +
                "(1=1)]. AS kk, TIPUVZ AS tu, tbl_TUVZ AS ttu " +
                "WHERE (tu.NUM=ttu.TUVZ and tu.idVid=0 and kk.NUM=ttu.NUM) ORDER BY ttu.NUM, tu.NUM";

            reader = DataGateWay.Instance.OleDbExecuteReader(query);
            while (reader.Read()) _TUVZ.Add(Reader.TUVZ(reader));
            if (reader != null) { reader.Close(); reader = null; }

            query = @"SELECT tvu.NUM, vu.NAME AS [VUVZ] FROM [SELECT k.NUM  " +
                _sqlQuery.From + " " + _sqlQuery.Where +
                "(1=1)]. AS kk, TIPUVZ AS vu, tbl_TUVZ AS tvu " +
                "WHERE (vu.NUM=tvu.TUVZ and vu.idVid=tvu.idVid and vu.idVid<>0 and kk.NUM=tvu.NUM) ORDER BY tvu.NUM, vu.idVid";

            reader = DataGateWay.Instance.OleDbExecuteReader(query);
            while (reader.Read()) _VUVZ.Add(Reader.VUVZ(reader));
            if (reader != null) { reader.Close(); reader = null; }

            // GROUP BY on NUM and name lists a diagnosis name once per record, even if it is
            // linked several times. The other helper queries do not group.
            query = @"SELECT td.NUM, d.NAME AS [DIA] FROM [SELECT k.NUM  " +
                _sqlQuery.From + " " + _sqlQuery.Where +
                "(1=1)]. AS kk, DIAGNOZ AS d, tbl_DIA AS td " +
                "WHERE (d.NUM=td.DIA and d.idSubDIA=0 and kk.NUM=td.NUM) GROUP BY td.NUM, d.NAME ORDER BY td.NUM";

            reader = DataGateWay.Instance.OleDbExecuteReader(query);
            while (reader.Read()) _DIA.Add(Reader.DIA(reader));
            if (reader != null) { reader.Close(); reader = null; }

            query = @"SELECT tsd.NUM, sd.NAME AS [SubDIA] FROM [SELECT k.NUM  " +
                _sqlQuery.From + " " + _sqlQuery.Where +
                "(1=1)]. AS kk, DIAGNOZ AS sd, tbl_DIA AS tsd " +
                "WHERE (sd.NUM=tsd.DIA and sd.idSubDIA=tsd.idSubDIA and sd.idSubDIA<>0 and kk.NUM=tsd.NUM) ORDER BY tsd.NUM, sd.idSubDIA";

            reader = DataGateWay.Instance.OleDbExecuteReader(query);
            while (reader.Read()) _SubDIA.Add(Reader.SubDIA(reader));
            if (reader != null) { reader.Close(); reader = null; }
            

            // The count covers the same derived table as the helpers. The scalar is turned into
            // text and parsed back to an int to set the progress maximum before the event fires.
            _prgBar.ProgressBarMax = int.Parse((DataGateWay.Instance.OleDbExecuteScalar(@"SELECT Count(kk.NUM) FROM [SELECT k.NUM  " +
                _sqlQuery.From + @" " +
                _sqlQuery.Where +
                "(1=1)]. AS kk")).ToString());

            // The main query is separate text supplied in _sqlQuery.Query. Its NUM values are
            // matched against the lists, so it should select the same records as From and Where.
            reader = DataGateWay.Instance.OleDbExecuteReader(_sqlQuery.Query);
            // The sender is a fresh object, not this Manager. Handlers must read the maximum from
            // the PrgBar they passed in.
            if (ProgressBarMax != null) ProgressBarMax(new object(), new EventArgs());//Отправить событие PrgBarMax
            while (reader.Read())
            {
                _DataSearch = Reader.DataSearch(reader);
                // Every record scans all seven lists in full, so the work grows with records times
                // helper rows. Appending to a null string starts from empty. For example, FAMILY
                // rows (5,"A") and (5,"B") give record 5 the value "A; B; ".
                foreach (FAMILY row in _FAMILY) if (row.NUM == _DataSearch.NUM) _DataSearch.FAMILY = _DataSearch.FAMILY + row.NAME + "; ";
                foreach (MOTHER row in _MOTHER) if (row.NUM == _DataSearch.NUM) _DataSearch.MOTHER = _DataSearch.MOTHER + row.NAME + "; ";
                foreach (FATHER row in _FATHER) if (row.NUM == _DataSearch.NUM) _DataSearch.FATHER = _DataSearch.FATHER + row.NAME + "; ";
                foreach (TUVZ row in _TUVZ) if (row.NUM == _DataSearch.NUM) _DataSearch.TUVZ = _DataSearch.TUVZ + row.NAME + "; ";
                foreach (VUVZ row in _VUVZ) if (row.NUM == _DataSearch.NUM) _DataSearch.VUVZ = _DataSearch.VUVZ + row.NAME + "; ";
                foreach (DIA row in _DIA) if (row.NUM == _DataSearch.NUM) _DataSearch.DIA = _DataSearch.DIA + row.NAME + "; ";
                foreach (SubDIA row in _SubDIA) if (row.NUM == _DataSearch.NUM) _DataSearch.SubDIA = _DataSearch.SubDIA + row.NAME + "; ";

                _DataSearchSearch.Add(_DataSearch);
                if (ProgressBar != null) ProgressBar(new object(), new EventArgs());//Отправить событие PrgBar
            }
            if (reader != null) { reader.Close(); reader = null; }
            return _DataSearchSearch;
        }

        /// <summary>
        /// Loads the main query as table tbl_KART first, because every later call names tbl_KART.
        /// Each helper result is added by passing the current DataSet together with a link alias
        /// and a name, and the returned DataSet replaces it.
        /// </summary>
        public DataSet dsSearchResult(sqlQuery _sqlQuery)
        {
            _dsSearchResult = DataGateWay.Instance.OleDbDataSet(_sqlQuery.Query, "tbl_KART");
            string query; //запрос

            query = @"SELECT tfm.NUM, fm.NAME FROM [SELECT k.NUM  " +
                _sqlQuery.From + " " + _sqlQuery.Where +
                "(1=1)]. AS kk, FAMILY AS fm, tbl_FAMILY AS tfm " +
                "WHERE (fm.NUM=tfm.FAMILY and kk.NUM=tfm.NUM) ORDER BY tfm.NUM, fm.NUM";
            _dsSearchResult = DataGateWay.Instance.OleDbDataSet(_dsSearchResult, query, "tbl_KART", "tfm", "FAMILY");

            query = @"SELECT m.NUM, pm.NAME FROM [SELECT k.NUM  " +
                _sqlQuery.From + " " + _sqlQuery.Where +
                "(1=1)]. AS kk, PARENTS AS pm, tbl_MOTHER AS m " +
                "WHERE (pm.NUM=m.MOTHER and kk.NUM=m.NUM) ORDER BY m.NUM, pm.NUM";
            _dsSearchResult = DataGateWay.Instance.OleDbDataSet(_dsSearchResult, query, "tbl_KART", "m", "MOTHER");

            query = @"SELECT f.NUM, pf.NAME FROM [SELECT k.NUM  " +
                _sqlQuery.From + " " + _sqlQuery.Where +
                "(1=1)]. AS kk, PARENTS AS pf, tbl_FATHER AS f " +
                "WHERE (pf.NUM=f.FATHER and kk.NUM=f.NUM) ORDER BY f.NUM, pf.NUM";
            _dsSearchResult = DataGateWay.Instance.OleDbDataSet(_dsSearchResult, query, "tbl_KART", "f", "FATHER");

            query = @"SELECT ttu.NUM, tu.NAME FROM [SELECT k.NUM  " +
                _sqlQuery.From + " " + _sqlQuery.Where +
                "(1=1)]. AS kk, TIPUVZ AS tu, tbl_TUVZ AS ttu " +
                "WHERE (tu.NUM=ttu.TUVZ and tu.idVid=0 and kk.NUM=ttu.NUM) ORDER BY ttu.NUM, tu.NUM";
            _dsSearchResult = DataGateWay.Instance.OleDbDataSet(_dsSearchResult, query, "tbl_KART", "ttu", "TUVZ");

            query = @"SELECT tvu.NUM, vu.NAME FROM [SELECT k.NUM  " +
                _sqlQuery.From + " " + _sqlQuery.Where +
                "(1=1)]. AS kk, TIPUVZ AS vu, tbl_TUVZ AS tvu " +
                "WHERE (vu.NUM=tvu.TUVZ and vu.idVid=tvu.idVid and vu.idVid<>0 and kk.NUM=tvu.NUM) ORDER BY tvu.NUM, vu.idVid";
            _dsSearchResult = DataGateWay.Instance.OleDbDataSet(_dsSearchResult, query, "tbl_KART", "tvu", "VUVZ");

            // Unlike the version in SearchResult, this diagnosis query is not grouped, so repeated
            // links produce repeated rows.
            query = @"SELECT td.NUM, d.NAME FROM [SELECT k.NUM  " +
                _sqlQuery.From + " " + _sqlQuery.Where +
                "(1=1)]. AS kk, DIAGNOZ AS d, tbl_DIA AS td " +
                "WHERE (d.NUM=td.DIA and d.idSubDIA=0 and kk.NUM=td.NUM) ORDER BY td.NUM, d.NUM";
            _dsSearchResult = DataGateWay.Instance.OleDbDataSet(_dsSearchResult, query, "tbl_KART", "td", "DIA");

            query = @"SELECT tsd.NUM, sd.NAME FROM [SELECT k.NUM  " +
                _sqlQuery.From + " " + _sqlQuery.Where +
                "(1=1)]. AS kk, DIAGNOZ AS sd, tbl_DIA AS tsd " +
                "WHERE (sd.NUM=tsd.DIA and sd.idSubDIA=tsd.idSubDIA and sd.idSubDIA<>0 and kk.NUM=tsd.NUM) ORDER BY tsd.NUM, sd.idSubDIA";
            _dsSearchResult = DataGateWay.Instance.OleDbDataSet(_dsSearchResult, query, "tbl_KART", "tsd", "SubDIA");
            return _dsSearchResult;
        }

        /// <summary>
        /// Runs proc as a table query and keeps the result in _tbl. tblSearchResult does exactly
        /// the same.
        /// </summary>
        public DataTable tbl(string proc)
        {
            _tbl = DataGateWay.Instance.OleDbDataTable(proc);
            return _tbl;
        }

        public DataTable tblSearchResult(string proc)
        {
            _tbl = DataGateWay.Instance.OleDbDataTable(proc);
            return _tbl;
        }


#region "Запросы"

        /// <summary>
        /// Метод сохраняет поисковый запрос.
        /// </summary>
        /// <param name="viewItems">Список условий запроса.</param>
        /// <param name="queryName">Имя запроса.</param>
        public int SaveQuery(List<ViewItem> viewItems, string queryName)
        {
            // Stays -1 when nothing runs. After a successful header insert it holds the count from
            // the last item insert, or 1 when viewItems is empty.
            int rez = -1;
            string sql = string.Empty;
            // objParams is shared, so it is rebuilt right before each command that uses it.
            objParamQuery(queryName);
            rez = DataGateWay.Instance.OleDbExecuteNonQuery("INSERT INTO search_Query (QueryName) VALUES (@queryName)", objParams);
            // Item rows are written only when exactly one header row was inserted.
            if (rez == 1)
            {
                objParamQuery(queryName);
                // The new Id is read back by name because the insert returns only a row count. If
                // several saved queries share the name, which Id comes back depends on the first
                // row the scalar returns.
                int QueryId  = int.Parse((DataGateWay.Instance.OleDbExecuteScalar("SELECT Id FROM search_Query WHERE QueryName=@queryName", objParams)).ToString());
                foreach (ViewItem item in viewItems)
                {
                    objParamQuery(QueryId, item); 
                    sql = "INSERT INTO search_Query_Items " +
                      " (QueryId, Item0, Item1, Item2, Item3, Item4, Item5, Item6, Item7, Item8) " +
                      " VALUES " +
                      " (@QueryId, @Item0, @Item1, @Item2, @Item3, @Item4, @Item5, @Item6, @Item7, @Item8);";
                    rez = DataGateWay.Instance.OleDbExecuteNonQuery(sql, objParams);
                }
            }
            return rez;
        }

        /// <summary>
        /// Метод устанавливает параметры запроса
        /// </summary>
        /// <param name="queryName">Имя запроса</param>
        private void objParamQuery(string queryName)
        {
            // OleDb binds parameters by position, so array order must match the order of
            // placeholders in the SQL.
            objParams = new OleDbParameter[1];
            objParams[0] = new OleDbParameter("@queryName", queryName);
        }

        /// <summary>
        /// Метод устанавливает параметры запроса
        /// </summary>
        /// <param name="QueryId">id запроса</param>
        /// <param name="viewItem">Условия запроса</param>
        private void objParamQuery(int QueryId, ViewItem viewItem)
        {
            // The order QueryId, Item0 … Item8 matches the column and placeholder order of the
            // INSERT in SaveQuery.
            objParams = new OleDbParameter[10];
            objParams[0] = new OleDbParameter("@QueryId", QueryId);
            objParams[1] = new OleDbParameter("@Item0", viewItem.Item0);
            objParams[2] = new OleDbParameter("@Item1", viewItem.Item1);
            objParams[3] = new OleDbParameter("@Item2", viewItem.Item2);
            objParams[4] = new OleDbParameter("@Item3", viewItem.Item3);
            objParams[5] = new OleDbParameter("@Item4", viewItem.Item4);
            objParams[6] = new OleDbParameter("@Item5", viewItem.Item5);
            objParams[7] = new OleDbParameter("@Item6", viewItem.Item6);
            objParams[8] = new OleDbParameter("@Item7", viewItem.Item7);
            objParams[9] = new OleDbParameter("@Item8", viewItem.Item8);
        }

        /// <summary>
        /// Метод возвращает запрос и его условия
        /// </summary>
        public List<ViewItem> GetQuery(string query)
        {
            List<ViewItem> viewItems = new List<ViewItem>();
            // The caller supplies the whole SQL text. It must return columns named Item0 to Item8,
            // or the indexers below throw.
            reader = DataGateWay.Instance.OleDbExecuteReader(query);
            while (reader.Read())
            {
                ViewItem viewItem = new ViewItem();

                // ToString turns a database null into an empty string, so every item is non-null.
                viewItem.Item0 = reader["Item0"].ToString();
                viewItem.Item1 = reader["Item1"].ToString();
                viewItem.Item2 = reader["Item2"].ToString();
                viewItem.Item3 = reader["Item3"].ToString();
                viewItem.Item4 = reader["Item4"].ToString();
                viewItem.Item5 = reader["Item5"].ToString();
                viewItem.Item6 = reader["Item6"].ToString();
                viewItem.Item7 = reader["Item7"].ToString();
                viewItem.Item8 = reader["Item8"].ToString();            
                
                viewItems.Add(viewItem);
            }
            // Closed without being cleared from the shared field, unlike in SearchResult.
            reader.Close();
            return viewItems;
        }

        /// <summary>
        /// Метод удаляет заданный запрос
        /// </summary>
        public int DeleteQuery(string query)
        {
            // No parameters are sent, so the caller's statement must be complete text. The return
            // value is the affected-row count from the gateway.
            return DataGateWay.Instance.OleDbExecuteNonQuery(query, null);
        }

        /// <summary>
        /// Метод возвращает кол-во найденных карточек.
        /// </summary>
        public int CountRecords(string query)
        {
            // The scalar is converted to text and then parsed, so the query must return a single
            // integer-valued result such as a COUNT.
            return int.Parse((DataGateWay.Instance.OleDbExecuteScalar(query)).ToString());
        }
        #endregion
    }
}
