/*
 * Lets the column settings dialog read and replace the result form's list of chosen column names.
 */
using System.Collections;

namespace Search
{
    /// <summary>
    /// Интерфейс таблицы
    /// </summary>
    public interface ITable
    {
        /// <summary>
        /// Наименования столбцов
        /// </summary>
        ArrayList ColumnName
        {
            get;
            set;
        }
    }

}
