/*
 * Exercises the Manager singleton and ManagerExcel against a SQLite file rebuilt from Schema
 * before each test. The file holds card rows in KART, lookup lists joined to cards through the
 * tbl_ link tables, and the saved-query tables. The tests rely on Manager.Instance's default
 * connection reaching this file, and on any connection string one test sets being put back,
 * because the singleton outlives each test. Queries use Access/Jet syntax such as #m/d/yyyy#
 * dates. tblSearchResult and dsSearchResult report failing queries as rows with an Error column
 * instead of throwing.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.IO;
using Mono.Data.Sqlite;
using Search.BusinessLayer;
using Search.Data;
using Search.Entities;
using Xunit;

namespace Search.BusinessLayer.Tests
{
    public class ManagerTests
    {
        /// <summary>
        /// Under the user's application data folder; the constructor deletes and recreates
        /// search.db here.
        /// </summary>
        static readonly string Folder = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "Search.BusinessLayer.Tests");

        /// <summary>
        /// Link tables join cards to lists by NUM. Card 1 has families 1 and 2, mother 2, and type
        /// and diagnosis links with sub id 1. Card 3 has family 2, father 1, and links with sub id
        /// 0. S_SPEC_VUZ repeats a value so GROUP BY has something to merge.
        /// </summary>
        const string Schema = @"
CREATE TABLE KART (NUM INT, FIO TEXT, DATE_BORN DATETIME, SEX TEXT, OBL_BORN TEXT, RAJON_BORN TEXT, NP_BORN TEXT,
 LOCALITY TEXT, PHONE_BORN TEXT, CARE TEXT, FAMILY_TYP TEXT, FioM TEXT, FioF TEXT, OBL_UVZ TEXT, RAJON_UVZ TEXT,
 NameUVZ TEXT, AddressUVZ TEXT, CLASS INT, KURS INT, LSTCKRO TEXT, LSTUVZ TEXT, TRANSPORT TEXT, TEX_SREDSTVA TEXT,
 INVALIDN TEXT, DATE_U DATETIME, DATE_ReU DATETIME, DATE_INB DATETIME, DATE_RED DATETIME, Life TEXT, NED TEXT, OSH TEXT);
INSERT INTO KART (NUM, FIO, DATE_BORN, SEX, CLASS, KURS) VALUES (1, 'Иванов', '1990-05-03', 'м', 9, 0),
 (2, 'Петрова', '1991-01-02', 'ж', 10, 1), (3, 'Сидоров', '1992-12-31', 'м', 11, 2);
CREATE TABLE FAMILY (NUM INT, NAME TEXT);
INSERT INTO FAMILY VALUES (1, 'полная'), (2, 'многодетная');
CREATE TABLE tbl_FAMILY (NUM INT, FAMILY INT);
INSERT INTO tbl_FAMILY VALUES (1, 1), (1, 2), (2, 1), (3, 2);
CREATE TABLE PARENTS (NUM INT, NAME TEXT);
INSERT INTO PARENTS VALUES (1, 'врач'), (2, 'учитель');
CREATE TABLE tbl_MOTHER (NUM INT, MOTHER INT);
INSERT INTO tbl_MOTHER VALUES (1, 2);
CREATE TABLE tbl_FATHER (NUM INT, FATHER INT);
INSERT INTO tbl_FATHER VALUES (3, 1);
CREATE TABLE TIPUVZ (NUM INT, idVid INT, NAME TEXT);
INSERT INTO TIPUVZ VALUES (1, 0, 'школа'), (1, 1, 'гимназия');
CREATE TABLE tbl_TUVZ (NUM INT, TUVZ INT, idVid INT);
INSERT INTO tbl_TUVZ VALUES (1, 1, 1), (3, 1, 0);
CREATE TABLE DIAGNOZ (NUM INT, idSubDIA INT, NAME TEXT);
INSERT INTO DIAGNOZ VALUES (1, 0, 'здоров'), (1, 1, 'I группа');
CREATE TABLE tbl_DIA (NUM INT, DIA INT, idSubDIA INT);
INSERT INTO tbl_DIA VALUES (1, 1, 1), (3, 1, 0);
CREATE TABLE S_SPEC_VUZ (Kvalific TEXT);
INSERT INTO S_SPEC_VUZ VALUES ('инженер'), ('экономист'), ('инженер');
CREATE TABLE S_Protokol (Номер_п INT, Дата_п DATETIME);
INSERT INTO S_Protokol VALUES (2, '2021-11-30'), (1, '2020-03-05');
CREATE TABLE search_Query (Id INTEGER PRIMARY KEY, QueryName TEXT);
CREATE TABLE search_Query_Items (QueryId INT, Item0 TEXT, Item1 TEXT, Item2 TEXT, Item3 TEXT, Item4 TEXT,
 Item5 TEXT, Item6 TEXT, Item7 TEXT, Item8 TEXT);";

        /// <summary>
        /// Matches cards 1 and 3; From and Where carry the same filter in parts, and Query holds it
        /// whole.
        /// </summary>
        static readonly sqlQuery Boys = new sqlQuery
        {
            From = "FROM KART AS k",
            Where = "WHERE k.SEX='м' AND ",
            Query = "SELECT k.* FROM KART AS k WHERE k.SEX='м' ORDER BY k.NUM"
        };

        public ManagerTests()
        {
            Directory.CreateDirectory(Folder);
            string file = Path.Combine(Folder, "search.db");
            // Deleting first gives each test the same rows, including any tables an earlier test
            // dropped.
            File.Delete(file);
            using (SqliteConnection connection = new SqliteConnection("Data Source=" + file))
            {
                connection.Open();
                // The whole script runs in one ExecuteNonQuery call, statement by statement.
                using (SqliteCommand command = new SqliteCommand(Schema, connection))
                    command.ExecuteNonQuery();
            }
        }

        static void AssertItem(object item, string value, string name)
        {
            Assert.Equal(value, ((cmbItems)item).Value);
            Assert.Equal(name, ((cmbItems)item).Name);
        }

        [Fact]
        public void GetItems_FromSqlAndFromArray()
        {
            // Value comes from the first column as text and Name from the second.
            ArrayList items = Manager.Instance.GetItems("SELECT NUM, NAME FROM FAMILY ORDER BY NUM");
            Assert.Equal(2, items.Count);
            AssertItem(items[1], "2", "многодетная");

            // From an array, Value is the element's index as text: "пусто" at index 2 gives "2".
            items = Manager.Instance.GetItems(new string[] { "=", "<>", "пусто" });
            AssertItem(items[2], "2", "пусто");
        }

        [Fact]
        public void GetItemsKvalif_ValueIsTheName()
        {
            // Value and Name both take the single column; GROUP BY leaves two distinct names.
            ArrayList items = Manager.Instance.GetItemsKvalif("SELECT S_SPEC_VUZ.Kvalific FROM S_SPEC_VUZ GROUP BY S_SPEC_VUZ.Kvalific ORDER BY S_SPEC_VUZ.Kvalific");
            Assert.Equal(2, items.Count);
            AssertItem(items[0], "инженер", "инженер");
            AssertItem(items[1], "экономист", "экономист");
        }

        [Fact]
        public void GetItemsDate_ShortDatesThatReadBack()
        {
            // Both items hold the date in the current culture's short format, and the Value
            // converts back to the same DateTime.
            ArrayList items = Manager.Instance.GetItemsDate("SELECT S_Protokol.Дата_п, S_Protokol.Дата_п FROM S_Protokol  ORDER BY S_Protokol.Номер_п");
            string date = new DateTime(2020, 3, 5).ToShortDateString();
            AssertItem(items[0], date, date);
            Assert.Equal(new DateTime(2021, 11, 30), Convert.ToDateTime(((cmbItems)items[1]).Value));
        }

        [Fact]
        public void Tbl_TypedColumns()
        {
            DataTable table = Manager.Instance.tbl("SELECT * FROM FAMILY ORDER BY NUM");
            Assert.Equal(2, table.Rows.Count);
            // NUM comes back typed as int, so the unboxing cast works.
            Assert.Equal(2, (int)table.Rows[1][0]);
        }

        [Fact]
        public void TblSearchResult_JetDateLiteral()
        {
            // The Jet literal is month/day/year and matches Иванов's birth date.
            DataTable table = Manager.Instance.tblSearchResult("SELECT t.NUM, t.FIO FROM KART AS t WHERE t.DATE_BORN=#5/3/1990# AND (1=1) ORDER BY t.FIO");
            Assert.Single(table.Rows);
            Assert.Equal("Иванов", table.Rows[0]["FIO"]);
        }

        [Fact]
        public void TblSearchResult_FailingQueryGivesErrorRow()
        {
            // The error comes back as a one-column Error table holding the message.
            DataTable table = Manager.Instance.tblSearchResult("SELECT * FROM NO_SUCH_TABLE");
            Assert.Equal("Error", table.Columns[0].ColumnName);
            Assert.Contains("NO_SUCH_TABLE", table.Rows[0]["Error"].ToString());
        }

        [Fact]
        public void DbOpen_PresentAndMissingFile()
        {
            // Saved so the singleton's connection can be restored for later tests.
            string conn = Manager.Instance.GetConnectionString();
            Assert.Equal("База данных подключена!", Manager.Instance.DbOpen());

            // A Jet provider string with a quoted path to a file that does not exist. DbOpen
            // reports failure, and the next assert checks that the file was not created, as a
            // plain SQLite open would have done.
            Manager.Instance.SetConnectionString("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=\"" + Path.Combine(Folder, "missing.db") + "\"");
            Assert.Equal("База данных не найдена или не может быть открыта!", Manager.Instance.DbOpen());
            Assert.False(File.Exists(Path.Combine(Folder, "missing.db")));

            Manager.Instance.SetConnectionString(conn);
            Assert.Equal("База данных подключена!", Manager.Instance.DbOpen());
        }

        [Fact]
        public void SaveGetCountDeleteQuery()
        {
            List<ViewItem> viewItems = new List<ViewItem>();
            viewItems.Add(new ViewItem { Item0 = "1", Item1 = "Пол", Item2 = "=", Item3 = "м", Item8 = "T" });
            viewItems.Add(new ViewItem { Item0 = "2", Item1 = "Класс", Item2 = ">", Item3 = "9" });
            Assert.Equal(1, Manager.Instance.SaveQuery(viewItems, "мальчики"));

            // The saved items are found by joining on QueryId for the saved name.
            List<ViewItem> saved = Manager.Instance.GetQuery("SELECT i.* FROM search_Query AS q, search_Query_Items AS i WHERE q.Id=i.QueryId AND q.QueryName='мальчики'");
            Assert.Equal(2, saved.Count);
            Assert.Equal("м", saved[0].Item3);
            Assert.Equal("T", saved[0].Item8);
            Assert.Equal("Класс", saved[1].Item1);
            // An item never set reads back as an empty string, not null.
            Assert.Equal(string.Empty, saved[1].Item8);

            Assert.Equal(2, Manager.Instance.CountRecords("SELECT Count(*) FROM search_Query_Items"));
            // DeleteQuery returns the number of rows affected, here both items.
            Assert.Equal(2, Manager.Instance.DeleteQuery("DELETE FROM search_Query_Items"));
            Assert.Equal(0, Manager.Instance.CountRecords("SELECT Count(*) FROM search_Query_Items"));
        }

        [Fact]
        public void SearchResult_JoinsTheListsToEachCard()
        {
            PrgBar prgBar = new PrgBar();
            int steps = 0;
            // Counts ProgressBar raises; the handler is removed afterwards because
            // Manager.Instance is shared.
            EventHandler step = delegate { steps++; };
            Manager.Instance.ProgressBar += step;
            List<DataSearch> cards = Manager.Instance.SearchResult(Boys, prgBar);
            Manager.Instance.ProgressBar -= step;

            // The maximum equals the card count, and the event fires once per card.
            Assert.Equal(2, prgBar.ProgressBarMax);
            Assert.Equal(2, steps);
            Assert.Equal(new int[] { 1, 3 }, cards.ConvertAll(c => c.NUM));
            Assert.Equal(new DateTime(1990, 5, 3).ToShortDateString(), cards[0].DATE_BORN);
            Assert.Equal(9, cards[0].CLASS);
            // Each list value ends with "; ", in link order; a card with no link leaves the field
            // null, as FATHER is for card 1.
            Assert.Equal("полная; многодетная; ", cards[0].FAMILY);
            Assert.Equal("учитель; ", cards[0].MOTHER);
            Assert.Null(cards[0].FATHER);
            // Card 1's type and diagnosis links carry sub id 1, which picks гимназия and I группа
            // from lists that share NUM 1.
            Assert.Equal("гимназия; ", cards[0].VUVZ);
            Assert.Equal("I группа; ", cards[0].SubDIA);
            Assert.Equal("многодетная; ", cards[1].FAMILY);
            Assert.Equal("врач; ", cards[1].FATHER);
        }

        [Fact]
        public void DsSearchResult_RelatesTheListsToEachCard()
        {
            // Cards go in tbl_KART, and each list is joined through a relation named after the
            // card field.
            DataSet ds = Manager.Instance.dsSearchResult(Boys);
            DataTable kart = ds.Tables["tbl_KART"];
            Assert.Equal(2, kart.Rows.Count);
            Assert.Equal(2, kart.Rows[0].GetChildRows("FAMILY").Length);
            Assert.Equal("учитель", kart.Rows[0].GetChildRows("MOTHER")[0]["NAME"]);
            Assert.Equal("врач", kart.Rows[1].GetChildRows("FATHER")[0]["NAME"]);
            // Card 3's type and diagnosis links use sub id 0, and the test expects them not to
            // relate.
            Assert.Empty(kart.Rows[1].GetChildRows("VUVZ"));
            Assert.Empty(kart.Rows[1].GetChildRows("SubDIA"));
        }

        [Fact]
        public void DsSearchResult_FailingQueriesGiveErrorRows()
        {
            // DeleteQuery runs any non-query statement, here a DROP.
            Manager.Instance.DeleteQuery("DROP TABLE tbl_FATHER");
            DataTable kart = Manager.Instance.dsSearchResult(Boys).Tables["tbl_KART"];
            // The failing father query adds an Error row after the two cards, while the other
            // relations still fill.
            Assert.Contains("tbl_FATHER", kart.Rows[2]["Error"].ToString());
            Assert.Equal("гимназия", kart.Rows[0].GetChildRows("VUVZ")[0]["NAME"]);

            Manager.Instance.DeleteQuery("DROP TABLE KART");
            kart = Manager.Instance.dsSearchResult(Boys).Tables["tbl_KART"];
            // With KART gone the table holds eight rows, and the last one carries the KART error.
            Assert.Equal(8, kart.Rows.Count);
            Assert.Contains("KART", kart.Rows[7]["Error"].ToString());
        }

        [Fact]
        public void ExportToExcel_MissingTemplate()
        {
            ManagerExcel excel = new ManagerExcel(Path.Combine(Folder, "missing.xlt"), 0, 1, 1, new object[2, 2]);
            // A template path that does not exist fails with a message starting with the
            // load-template text.
            Exception x = Assert.Throws<Exception>(() => excel.ExportToExcel());
            Assert.StartsWith("Не удалось загрузить шаблон для экспорта", x.Message);
        }

        [Fact]
        public void ExportToExcel_WritesTheRows()
        {
            string template = Path.Combine(Folder, "search.xlt");
            // An empty file is enough to get past the template check.
            File.WriteAllText(template, string.Empty);
            object[,] data = { { "Пол = м", null }, { "по состоянию на 01.01.2024", null }, { "№", "Фамилия" }, { 1, "Иванов" }, { 2, "Сидоров" } };
            TextWriter console = Console.Out;
            StringWriter output = new StringWriter();
            // ExportToExcel writes the rows to the console, so the output is captured here and
            // Console.Out is restored in finally even if the export throws.
            Console.SetOut(output);
            try
            {
                new ManagerExcel(template, 1, 3, 1, data).ExportToExcel();
            }
            finally
            {
                Console.SetOut(console);
            }
            // Cells are tab-joined, with a null cell written as an empty string; "\r" is stripped
            // so the comparison does not depend on the platform newline.
            Assert.Equal("Пол = м\t\nпо состоянию на 01.01.2024\t\n№\tФамилия\n1\tИванов\n2\tСидоров\n", output.ToString().Replace("\r", ""));
        }
    }
}
