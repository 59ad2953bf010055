/*
 * Supplies a search's SQL text and its condition list. The result form runs Sql and writes one
 * line per condition into the Excel export.
 */
using System.Collections.Generic;
using Search.Entities;


namespace Search
{
    /// <summary>
    /// Интерфейс поиска
    /// </summary>
    public interface ISearch
    {
        /// <summary>
        /// Список параметров
        /// </summary>
        List<sqlItems> Parameter
        {
            get;
        }

        /// <summary>
        /// SQL строка
        /// </summary>
        string Sql
        {
            get;
        }
    }

}
