/*
 * Runs SQL text supplied by the caller, with optional parameters, on a connection string given at
 * construction. It returns either the raw DataSet or the first result set flattened into column
 * metadata and one dictionary per row. Both methods create a connection and a text command, attach
 * any parameters and let SqlDataAdapter.Fill open and close the connection. On any error they log
 * through Trace and rethrow the original exception. SQLResult and ColumnMetadata hold the
 * flattened form so that it can be serialised.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.Diagnostics;
using System.Reflection;
using TC.DAL.Utils;
using Trace = TC.DAL.Utils.Trace;

namespace TC.DAL.DataMGT
{
    public class POCCustomReports : BaseMGR
    {
        private static string _ClassName = StringUtils.ShortenFullNamespace(new StackFrame().GetMethod().DeclaringType.FullName);

        /// <summary>
        /// Both constructors reject a null or empty connection string by throwing, so the methods
        /// below do not check it again. This overload leaves `_TimeoutSeconds` at whatever value it
        /// inherits.
        /// </summary>
        public POCCustomReports(string sessionId, string connectionString)
        {
            if (string.IsNullOrEmpty(connectionString))
            {
                throw new Exception("Missing Connection String");
            }
            _ConnectionString = connectionString;
            _SessionId = sessionId;
        }

        public POCCustomReports(string sessionId, string connectionString, int timeoutSeconds)
        {
            if (string.IsNullOrEmpty(connectionString))
            {
                throw new Exception("Missing Connection String");
            }
            _ConnectionString = connectionString;
            _SessionId = sessionId;
            _TimeoutSeconds = timeoutSeconds;
        }

        /// <summary>
        /// Runs caller-supplied SQL text with optional parameters. Errors are logged and rethrown,
        /// so a failed query does not look the same as one with no rows.
        /// </summary>
        public DataSet ExecuteSQL(string sqlQuery, List<SqlParameter> parameters = null)
        {
            string _MethodName = StringUtils.ShortenFullNamespace(MethodInfo.GetCurrentMethod().Name);
            String logMessage = _ClassName + "." + _MethodName;
            long startTicks = DateTime.Now.Ticks;

            DataSet resultData = new DataSet();

            try
            {
                using (SqlConnection conn = new SqlConnection(_ConnectionString))
                {
                    using (SqlCommand comm = new SqlCommand(sqlQuery, conn))
                    {
                        comm.CommandTimeout = _TimeoutSeconds;
                        comm.CommandType = CommandType.Text; // Dynamic SQL

                        if (parameters != null)
                        {
                            // The caller's SqlParameter objects are attached as given; their names
                            // must match the placeholders in the SQL text.
                            comm.Parameters.AddRange(parameters.ToArray());
                        }

                        SqlDataAdapter da = new SqlDataAdapter(comm);
                        // Fill adds one DataTable per result set returned by the SQL.
                        da.Fill(resultData);
                    }
                }
            }
            catch (Exception err)
            {
                string microMsg = "SQL Error from " + logMessage + " (" + sqlQuery + "): " + err.Message;
                Trace.TraceErrorDAL(_SessionId, logMessage, microMsg, _ConnectionString, err, _UserName);
                // A bare throw keeps the original stack trace for the caller after the error has
                // been logged.
                throw;
            }

            return resultData;
        }

        /// <summary>
        /// Like ExecuteSQL, but flattens the first result set into rows of dictionaries plus column
        /// metadata for serialisation. Errors are logged and rethrown, as in ExecuteSQL.
        /// </summary>
        public SQLResult ExecuteSQLWithTypes(string sqlQuery, List<SqlParameter> parameters = null)
        {
            string _MethodName = StringUtils.ShortenFullNamespace(MethodInfo.GetCurrentMethod().Name);
            String logMessage = _ClassName + "." + _MethodName;
            long startTicks = DateTime.Now.Ticks;

            SQLResult result = new SQLResult();

            try
            {
                using (SqlConnection conn = new SqlConnection(_ConnectionString))
                {
                    using (SqlCommand comm = new SqlCommand(sqlQuery, conn))
                    {
                        comm.CommandTimeout = _TimeoutSeconds;
                        comm.CommandType = CommandType.Text; // Dynamic SQL

                        if (parameters != null)
                        {
                            comm.Parameters.AddRange(parameters.ToArray());
                        }

                        SqlDataAdapter da = new SqlDataAdapter(comm);
                        DataTable dataTable = new DataTable();
                        // Filling a single DataTable keeps only the first result set; any later
                        // ones are discarded.
                        da.Fill(dataTable);

                        // Extract metadata and data
                        foreach (DataColumn column in dataTable.Columns)
                        {
                            // The short CLR type name is stored, for example "Int32", "String" or
                            // "DateTime", not the SQL column type.
                            result.Columns.Add(new ColumnMetadata
                            {
                                ColumnName = column.ColumnName,
                                DataType = column.DataType.Name
                            });
                        }

                        foreach (DataRow row in dataTable.Rows)
                        {
                            Dictionary<string, object> rowData = new Dictionary<string, object>();
                            foreach (DataColumn column in dataTable.Columns)
                            {
                                // DBNull becomes a plain null, so serialisers emit null instead of
                                // a DBNull object. Keys follow the column names in column order.
                                rowData[column.ColumnName] = row[column] != DBNull.Value ? row[column] : null;
                            }
                            result.Data.Add(rowData);
                        }
                    }
                }
            }
            catch (Exception err)
            {
                string microMsg = "SQL Error from " + logMessage + " (" + sqlQuery + "): " + err.Message;
                Trace.TraceErrorDAL(_SessionId, logMessage, microMsg, _ConnectionString, err, _UserName);
                throw;
            }

            return result;
        }

        /// <summary>
        /// Both lists start empty, so a query with no rows still yields column metadata and an
        /// empty Data list, never null.
        /// </summary>
        public class SQLResult
        {
            public List<Dictionary<string, object>> Data { get; set; } = new List<Dictionary<string, object>>();
            public List<ColumnMetadata> Columns { get; set; } = new List<ColumnMetadata>();
        }

        public class ColumnMetadata
        {
            public string ColumnName { get; set; }
            public string DataType { get; set; }
        }
    }
}
