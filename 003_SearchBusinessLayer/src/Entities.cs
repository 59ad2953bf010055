/*
 * Plain data holders for the search business layer, with no logic: a list item of value and name,
 * one search condition, the parts of a query, a progress maximum, nine slots of a saved query, one
 * found card, and seven lookup classes of a number and a name. All are auto-properties, so until
 * set, strings are null and ints are 0.
 */
namespace Search.Entities
{
    /// <summary>
    /// Элемент выпадающего списка: значение и отображаемое имя.
    /// </summary>
    public class cmbItems
    {
        /// <summary>
        /// Stores both arguments as given, with no check; null values are kept.
        /// </summary>
        public cmbItems(string value, string name)
        {
            Value = value;
            Name = name;
        }

        /// <summary>
        /// With no ToString override, a ComboBox holding these objects shows the class name unless
        /// its DisplayMember is set, for example to "Name".
        /// </summary>
        public string Value { get; set; }
        public string Name { get; set; }
    }

    /// <summary>
    /// Условие поиска: поле, операция и значение.
    /// </summary>
    public class sqlItems
    {
        /// <summary>
        /// Display text and key come in pairs: FieldText with FieldName, OperationText with
        /// OperationId, ValueText with ValueId.
        /// </summary>
        public string FieldText { get; set; }
        public string FieldName { get; set; }
        public string OperationId { get; set; }
        public string OperationText { get; set; }
        public string ValueId { get; set; }
        public string ValueText { get; set; }
        public string Table { get; set; }
        public string TableSprav { get; set; }
    }

    /// <summary>
    /// Части поискового запроса.
    /// </summary>
    public class sqlQuery
    {
        /// <summary>
        /// Nothing here joins From and Where into Query; the three strings are set independently.
        /// </summary>
        public string From { get; set; }
        public string Where { get; set; }
        public string Query { get; set; }
    }

    /// <summary>
    /// Максимальное значение прогресса ProgressBar.
    /// </summary>
    public class PrgBar
    {
        public int ProgressBarMax { get; set; }
    }

    /// <summary>
    /// Условия сохраненного запроса.
    /// </summary>
    public class ViewItem
    {
        /// <summary>
        /// The nine slots carry no names or types of their own, so their meaning rests on the code
        /// that fills and reads them.
        /// </summary>
        public string Item0 { get; set; }
        public string Item1 { get; set; }
        public string Item2 { get; set; }
        public string Item3 { get; set; }
        public string Item4 { get; set; }
        public string Item5 { get; set; }
        public string Item6 { get; set; }
        public string Item7 { get; set; }
        public string Item8 { get; set; }
    }

    /// <summary>
    /// Найденная карточка.
    /// </summary>
    public class DataSearch
    {
        /// <summary>
        /// NUM, CLASS and KURS are ints, so an unset value reads as 0 and can't be told from a real
        /// 0; the rest, dates included, are strings that nothing here parses or checks.
        /// </summary>
        public int NUM { get; set; }
        public string FIO { get; set; }
        public string DATE_BORN { get; set; }
        public string SEX { get; set; }
        public string OBL_BORN { get; set; }
        public string RAJON_BORN { get; set; }
        public string NP_BORN { get; set; }
        public string LOCALITY { get; set; }
        public string PHONE_BORN { get; set; }
        public string CARE { get; set; }
        public string FAMILY_TYP { get; set; }
        public string FioM { get; set; }
        public string FioF { get; set; }
        public string OBL_UVZ { get; set; }
        public string RAJON_UVZ { get; set; }
        public string NameUVZ { get; set; }
        public string AddressUVZ { get; set; }
        public int CLASS { get; set; }
        public int KURS { get; set; }
        public string LSTCKRO { get; set; }
        public string LSTUVZ { get; set; }
        public string TRANSPORT { get; set; }
        public string TEX_SREDSTVA { get; set; }
        public string INVALIDN { get; set; }
        public string DATE_U { get; set; }
        public string DATE_ReU { get; set; }
        public string DATE_INB { get; set; }
        public string DATE_RED { get; set; }
        public string Life { get; set; }
        public string NED { get; set; }
        public string OSH { get; set; }
        /// <summary>
        /// These string properties share their names with the lookup classes below but hold plain
        /// text, not those objects.
        /// </summary>
        public string FAMILY { get; set; }
        public string MOTHER { get; set; }
        public string FATHER { get; set; }
        public string TUVZ { get; set; }
        public string VUVZ { get; set; }
        public string DIA { get; set; }
        public string SubDIA { get; set; }
    }

    /// <summary>
    /// Each of the seven lookup classes has the same two members, an int NUM and a string NAME.
    /// </summary>
    public class FAMILY
    {
        public int NUM { get; set; }
        public string NAME { get; set; }
    }

    public class MOTHER
    {
        public int NUM { get; set; }
        public string NAME { get; set; }
    }

    public class FATHER
    {
        public int NUM { get; set; }
        public string NAME { get; set; }
    }

    public class TUVZ
    {
        public int NUM { get; set; }
        public string NAME { get; set; }
    }

    public class VUVZ
    {
        public int NUM { get; set; }
        public string NAME { get; set; }
    }

    public class DIA
    {
        public int NUM { get; set; }
        public string NAME { get; set; }
    }

    public class SubDIA
    {
        public int NUM { get; set; }
        public string NAME { get; set; }
    }
}
