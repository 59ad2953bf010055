/*
 * Gives the whole application one access point to an OLE DB database, and every operation uses a
 * single static connection. Each query method first calls OleDbConnect, which drops an open
 * connection and opens a fresh one from ConnectionString, so that property must be set before the
 * first query. Non-queries and scalars close the connection in a finally block and rethrow
 * failures as ApplicationException. The fill methods instead catch a failed query and return its
 * message in an Error row. In the fill and reader methods, text beginning with "SELECT" or
 * "select" runs as SQL and anything else runs as a stored procedure name.
 */
using System;
using System.Data;
using System.Data.OleDb;

namespace Search.Data
{
    public class DataGateWay
    {
        #region "Singleton Implementation"
        private static DataGateWay _instance = null;

        public static DataGateWay Instance
        {
            get
            {
                if (_instance == null)
                    _instance = new DataGateWay();
                return _instance;
            }
        }
        /// <summary>
        /// On first creation _OleDbConn is still null, so this closes nothing; it only matters if a
        /// connection is already open.
        /// </summary>
        private DataGateWay()
        {
            OleDbDisconnect();
        }
        #endregion "Singleton Implementation"
        #region "Private data members"
        /// <summary>
        /// Scratch row the fill methods reuse to build their error row; it keeps the last one
        /// built.
        /// </summary>
        DataRow dr = null;
        /// <summary>
        /// Static, so every caller of Instance shares this connection, and each new operation
        /// closes and replaces it.
        /// </summary>
        private static OleDbConnection _OleDbConn = null;
        #endregion
        #region "public properties"
        private string connectionString;
        public string ConnectionString
        {
            get
            {
                return connectionString;
            }
            set
            {
                this.connectionString = value;
            }
        }
        #endregion
        #region "Sql"

        /// <summary>
        /// Disconnecting an open connection first, and passing over one that failed to open, makes a
        /// new connection from the current ConnectionString, so a changed string takes effect on the
        /// next call.
        /// </summary>
        public void OleDbConnect()
        {
            OleDbDisconnect();
            if (_OleDbConn == null || _OleDbConn.State != ConnectionState.Open)
            {
                _OleDbConn = new OleDbConnection(this.ConnectionString);
                _OleDbConn.Open();
            }
        }

        /// <summary>
        /// Closes and clears the shared connection only when it is in the Open state.
        /// </summary>
        public void OleDbDisconnect()
        {
            if (_OleDbConn != null)
                if (_OleDbConn.State == ConnectionState.Open)
                {
                    _OleDbConn.Close();
                    _OleDbConn = null;
                }
        }

        /// <summary>
        /// Parameters are added in array order, which is the order OLE DB binds them to ?
        /// placeholders. A failure becomes an ApplicationException carrying the full original
        /// exception text, and the connection is closed either way.
        /// </summary>
        public int OleDbExecuteNonQuery(string query, params OleDbParameter[] parameters)
        {
            int intResults = -1;
            try
            {
                OleDbConnect();
                OleDbCommand command = new OleDbCommand(query, _OleDbConn);
                command.CommandType = CommandType.Text;
                if (parameters != null)
                    for (int i = 0; i <= parameters.Length - 1; i++)
                        command.Parameters.Add(parameters[i]);
                intResults = command.ExecuteNonQuery();
            }
            catch (Exception ex)
            {
                throw new ApplicationException("Ошибка данных, " + ex.ToString());
            }
            finally
            {
                OleDbDisconnect();
            }
            return intResults;
        }

        
        public DataSet OleDbDataSet(string proc, string parentTable)
        {
            OleDbConnect();
            DataSet ds = new DataSet();
            OleDbCommand command = new OleDbCommand(proc, _OleDbConn);

            // The check is literal: "SELECT ..." and "select ..." run as text, but "Select ..." or
            // " SELECT ..." (with a leading space) is sent as a stored procedure name.
            if (proc.StartsWith("SELECT") || (proc.StartsWith("select")))
                command.CommandType = CommandType.Text;
            else
                command.CommandType = CommandType.StoredProcedure;

            using (OleDbDataAdapter oda = new OleDbDataAdapter(command))
            {
                try
                {
                    // Заполняем данные
                    try
                    {
                        // The result table is named parentTable, so this set can be handed to the
                        // five-argument overload with the same parent name.
                        oda.Fill(ds, parentTable);
                    }
                    catch (Exception ex)
                    {
                        // ошибка SQL-запроса (чаще нет прав)
                        if (!ds.Tables.Contains(parentTable))
                            ds.Tables.Add(parentTable);
                        // A failed query does not throw: the table gets an Error column and one
                        // row holding the exception message, so callers must look for that column.
                        ds.Tables[parentTable].Columns.Add("Error");
                        dr = ds.Tables[parentTable].NewRow();
                        dr["Error"] = ex.Message;
                        ds.Tables[parentTable].Rows.Add(dr);
                    }
                }
                finally
                {
                    // закрываем подключение 
                    if (_OleDbConn.State != ConnectionState.Closed)
                        OleDbDisconnect();
                }
            }
            return ds;
        }

        /// <summary>
        /// Fills childTable into the caller's DataSet, which must already contain parentTable, then
        /// links the two tables under relName and returns the same set.
        /// </summary>
        public DataSet OleDbDataSet(DataSet ds, string proc, string parentTable,string childTable,string relName)
        {
            OleDbConnect();
            OleDbCommand command = new OleDbCommand(proc, _OleDbConn);

            if (proc.StartsWith("SELECT") || (proc.StartsWith("select")))
                command.CommandType = CommandType.Text;
            else
                command.CommandType = CommandType.StoredProcedure;

            OleDbDataAdapter oda = new OleDbDataAdapter(command);
            try
            {
                // Заполняем данные
                try
                {
                    oda.Fill(ds, childTable);
                }
                catch (Exception ex)
                {
                    // ошибка SQL-запроса (чаще нет прав)
                    if (!ds.Tables[parentTable].Columns.Contains("Error"))
                        ds.Tables[parentTable].Columns.Add("Error");
                    // The error row goes into the parent table, not into childTable.
                    dr = ds.Tables[parentTable].NewRow();
                    dr["Error"] = ex.Message;
                    ds.Tables[parentTable].Rows.Add(dr);
                }
            }
            finally
            {
                if (oda != null) oda.Dispose();
                // закрываем подключение 
                if (_OleDbConn.State != ConnectionState.Closed)
                    OleDbDisconnect();
            }
            // The relation pairs column 0 of each table, so both queries must put the key first,
            // e.g. parent "SELECT Id, Name ..." and child "SELECT ParentId, ...". Adding it by
            // default also makes the parent column unique and requires each child value to exist
            // in it, so duplicates or orphan rows throw here. A failed child query made no
            // child table and gets no relation.
            if (ds.Tables.Contains(childTable))
            {
                DataRelation relation = new DataRelation(relName, ds.Tables[parentTable].Columns[0], ds.Tables[childTable].Columns[0]);
                ds.Relations.Add(relation);
            }
            return ds;
        }

        
        /// <summary>
        /// Works like the two-argument OleDbDataSet but fills and returns a standalone DataTable,
        /// with the same Error-row handling.
        /// </summary>
        public DataTable OleDbDataTable(string proc)
        {
            OleDbConnect();
            DataTable dataTable = new DataTable();
            OleDbCommand command = new OleDbCommand(proc, _OleDbConn);

            if (proc.StartsWith("SELECT") || (proc.StartsWith("select")))
                command.CommandType = CommandType.Text;
            else
                command.CommandType = CommandType.StoredProcedure;

            using (OleDbDataAdapter oda = new OleDbDataAdapter(command))
            {
                try
                {
                    // Заполняем данные
                    try
                    {
                        oda.Fill(dataTable);
                    }
                    catch (Exception ex)
                    {
                        // ошибка SQL-запроса (чаще нет прав)
                        dataTable.Columns.Add("Error");
                        dr = dataTable.NewRow();
                        dr["Error"] = ex.Message;
                        dataTable.Rows.Add(dr);
                    }
                }
                finally
                {
                    // закрываем подключение 
                    if (_OleDbConn.State != ConnectionState.Closed)
                        OleDbDisconnect();
                }
            }
            return dataTable;
        }

        
        /// <summary>
        /// Returns an open reader, and CloseConnection ties the shared connection to it. The caller
        /// must close or dispose the reader to release the connection. Any other call through
        /// Instance before the reader is finished closes that connection underneath it.
        /// </summary>
        public OleDbDataReader OleDbExecuteReader(string query)
        {
            try
            {
                OleDbConnect();
                OleDbCommand command = new OleDbCommand(query,_OleDbConn);
                command.CommandType = (query.StartsWith("SELECT") || (query.StartsWith("select")))?CommandType.Text:CommandType.StoredProcedure;
                return command.ExecuteReader(CommandBehavior.CloseConnection);
            }
            catch(Exception ex)
            {
                OleDbDisconnect();
                throw new ApplicationException("Ошибка данных, " + ex.ToString());
            }
        }

        
        /// <summary>
        /// Always runs as text. It returns the first column of the first row, or null when the
        /// query returns no rows.
        /// </summary>
        public object OleDbExecuteScalar(string query)
        {
            object result = null;
            try
            {
                OleDbConnect();
                OleDbCommand command = new OleDbCommand(query,_OleDbConn);
                command.CommandType = CommandType.Text;
                result = command.ExecuteScalar();
            }
            catch (Exception ex)
            {
                throw new ApplicationException("Ошибка данных, " + ex.ToString());
            }
            finally
            {
                OleDbDisconnect();
            }
            return result;
        }
        /// <summary>
        /// A call with only a query string binds to the overload above, because C# prefers the
        /// non-params overload.
        /// </summary>
        public object OleDbExecuteScalar(string query, params OleDbParameter[] parameters)
        {
            object result = null;
            try
            {
                OleDbConnect();
                OleDbCommand command = new OleDbCommand(query, _OleDbConn);
                command.CommandType = CommandType.Text;
                if (parameters != null)
                    for (int i = 0; i <= parameters.Length - 1; i++)
                        command.Parameters.Add(parameters[i]);
                result = command.ExecuteScalar();
            }
            catch (Exception ex)
            {
                throw new ApplicationException("Ошибка данных, " + ex.ToString());
            }
            finally
            {
                OleDbDisconnect();
            }
            return result;
        }
        #endregion
        
    }
}
