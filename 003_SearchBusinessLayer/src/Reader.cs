/*
 * Maps the current row of an OleDbDataReader onto entity objects, one static method per entity
 * type. Text columns are copied with ToString, integer columns are parsed from their text, and
 * date columns become short date strings in the current culture. The reader must already be on a
 * row; none of the methods advance it.
 */
using System;
using System.Linq;
using Search.Entities;
using System.Data.OleDb;

namespace Search.BusinessLayer
{
    class Reader
    {
        #region Get data from source

        /// <summary>
        /// Copies one search-result row field by field; a column name not present in the result
        /// throws from the reader indexer.
        /// </summary>
        public static DataSearch DataSearch(OleDbDataReader reader)
        {
            DataSearch obj = new DataSearch();

            // A NULL value gives an empty string here, so int.Parse throws FormatException; NUM,
            // CLASS and KURS all need a whole number.
            obj.NUM = int.Parse(reader["NUM"].ToString());
            obj.FIO = reader["FIO"].ToString();

            // A NULL date gives an empty string and the field is left unset; otherwise the value
            // is converted and formatted, e.g. a date value becomes its short date text.
            if (reader["DATE_BORN"].ToString() != string.Empty)
                obj.DATE_BORN = Convert.ToDateTime(reader["DATE_BORN"]).ToShortDateString();
            
            obj.SEX = reader["SEX"].ToString();
            obj.OBL_BORN = reader["OBL_BORN"].ToString();
            obj.RAJON_BORN = reader["RAJON_BORN"].ToString();
            obj.NP_BORN = reader["NP_BORN"].ToString();
            obj.LOCALITY = reader["LOCALITY"].ToString();
            obj.PHONE_BORN = reader["PHONE_BORN"].ToString();
            obj.CARE = reader["CARE"].ToString();
            obj.FAMILY_TYP = reader["FAMILY_TYP"].ToString();
            obj.FioM = reader["FioM"].ToString();
            obj.FioF = reader["FioF"].ToString();
            obj.OBL_UVZ = reader["OBL_UVZ"].ToString();
            obj.RAJON_UVZ = reader["RAJON_UVZ"].ToString();
            obj.NameUVZ = reader["NameUVZ"].ToString();
            obj.AddressUVZ = reader["AddressUVZ"].ToString();
            obj.CLASS = int.Parse(reader["CLASS"].ToString());
            obj.KURS = int.Parse(reader["KURS"].ToString());
            obj.LSTCKRO = reader["LSTCKRO"].ToString();
            obj.LSTUVZ = reader["LSTUVZ"].ToString();
            obj.TRANSPORT = reader["TRANSPORT"].ToString();
            obj.TEX_SREDSTVA = reader["TEX_SREDSTVA"].ToString();
            obj.INVALIDN = reader["INVALIDN"].ToString();

            // The four dates below follow the same rule: each is set only when its column is not
            // empty.
            if (reader["DATE_U"].ToString() != string.Empty)
                obj.DATE_U = Convert.ToDateTime(reader["DATE_U"]).ToShortDateString();
            
            if (reader["DATE_ReU"].ToString() != string.Empty)
                obj.DATE_ReU = Convert.ToDateTime(reader["DATE_ReU"]).ToShortDateString();
            
            if (reader["DATE_INB"].ToString() != string.Empty)
                obj.DATE_INB = Convert.ToDateTime(reader["DATE_INB"]).ToShortDateString();

            if (reader["DATE_RED"].ToString() != string.Empty)    
                obj.DATE_RED = Convert.ToDateTime(reader["DATE_RED"]).ToShortDateString();
            
            // Text columns accept NULL, which becomes an empty string.
            obj.Life = reader["Life"].ToString();
            obj.NED = reader["NED"].ToString();
            obj.OSH = reader["OSH"].ToString();

            return obj;
        }

        /// <summary>
        /// Each lookup mapper reads an integer NUM and a name column that, here and in the methods
        /// below, has the same name as the returned type.
        /// </summary>
        public static FAMILY FAMILY(OleDbDataReader reader)
        {
            FAMILY f = new FAMILY();
            f.NUM = int.Parse(reader["NUM"].ToString());
            f.NAME = reader["FAMILY"].ToString();
            return f;
        }

        public static MOTHER MOTHER(OleDbDataReader reader)
        {
            MOTHER m = new MOTHER();
            m.NUM = int.Parse(reader["NUM"].ToString());
            m.NAME = reader["MOTHER"].ToString();
            return m;
        }

        public static FATHER FATHER(OleDbDataReader reader)
        {
            FATHER f = new FATHER();
            f.NUM = int.Parse(reader["NUM"].ToString());
            f.NAME = reader["FATHER"].ToString();
            return f;
        }

        public static TUVZ TUVZ(OleDbDataReader reader)
        {
            TUVZ t = new TUVZ();
            t.NUM = int.Parse(reader["NUM"].ToString());
            t.NAME = reader["TUVZ"].ToString();
            return t;
        }

        public static VUVZ VUVZ(OleDbDataReader reader)
        {
            VUVZ v = new VUVZ();
            v.NUM = int.Parse(reader["NUM"].ToString());
            v.NAME = reader["VUVZ"].ToString();
            return v;
        }

        public static DIA DIA(OleDbDataReader reader)
        {
            DIA d = new DIA();
            d.NUM = int.Parse(reader["NUM"].ToString());
            d.NAME = reader["DIA"].ToString();
            return d;
        }

        public static SubDIA SubDIA(OleDbDataReader reader)
        {
            SubDIA d = new SubDIA();
            d.NUM = int.Parse(reader["NUM"].ToString());
            d.NAME = reader["SubDIA"].ToString();
            return d;
        }
        #endregion
    }
}
