/*
 * Runs SQL against the database named by the connection string and maps the results either onto
 * view objects by reflection or back from them. Most public methods start with Initialise, which
 * opens the connection, runs SQLQuery with the QueryParameters added, loads the rows into the
 * shared table m_dt and builds a command builder for writing back. They end with CloseConnection.
 * UpdateTable and DeleteData write changed rows back through the same adapter. Along the way they
 * collect audit entries in AuditTrails, then insert them into AuditTrail using a second
 * DataHelper. RunSQL, ExecuteScalar and ValidateConnection open their own connection and skip the
 * adapter.
 */
using System;
using System.Collections.Generic;
using System.Reflection;
using System.Data;
using System.Data.SqlClient;
using System.Linq;
using System.Web;

namespace SELDEVEX
{
    public class DataHelper
    {
        /// <summary>
        /// Connection, command, adapter, builder and table are shared by every step of one call
        /// sequence, so CloseConnection and the write-back methods depend on Initialise or
        /// CreateTableAdapter having set them first.
        /// </summary>
        SqlConnection m_conn;
        SqlCommand m_cmd;
        SqlDataAdapter m_da;
        SqlCommandBuilder m_bldr;
        DataTable m_dt;
        string _SQLConnectionString;
        public string SQLQuery { get; set; }
        public int QueryFirstRowReturned { get; set; }
        public int QueryTotalRowsReturned { get; set; }
        public int QueryTotalRowNumber { get; set; }
        public int? NewRecordID { get; set; }
        /// <summary>
        /// Seconds passed to SqlCommand.CommandTimeout for every command this helper creates.
        /// </summary>
        int _CommandTimeout = 600;
        public int CommandTimeout
        {
            get { return _CommandTimeout; }   // get method
            set { _CommandTimeout = value; }  // set method
        }
        public string SQLConnectionString
        {
            // While no string has been assigned, each read falls back to the application-state
            // value again; nothing is cached.
            get
            {
                if (_SQLConnectionString == null)
                {
                    return GetConnectionString();
                }
                return _SQLConnectionString;
            }
            set { _SQLConnectionString = value; }
        }

        public virtual string GetConnectionString()
        {
            return HttpContext.Current.Application["DatabaseConnectionString"].ToString();
        }

        /// <summary>
        /// Builds the text written to CreatedBy and LastModifiedBy, for example "Jo Bloggs
        /// (jbloggs)", with " Impersonated By x" added only when a pre-impersonation user name is
        /// in the session. FindLastAddedRowID matches the "(user)" part of this text.
        /// </summary>
        protected virtual string GetLoggedInUser()
        {
            return SessionHelper.GetSessionValue(SessionHelper.SessionVariable.UserFullName) + " (" + SessionHelper.GetSessionValue(SessionHelper.SessionVariable.UserName) + ")"
                + (string.IsNullOrEmpty(SessionHelper.GetSessionValue(SessionHelper.SessionVariable.PreImpersonateUserName)) ? string.Empty : " Impersonated By " + SessionHelper.GetSessionValue(SessionHelper.SessionVariable.PreImpersonateUserName));
        }

        //Parameters for the database query
        public List<QueryParameter> QueryParameters = new List<QueryParameter>();
        //Storing audit trail
        public List<AuditTrailView> AuditTrails { get; set; }

        public DataHelper()
        {
        }

        //initialises the query. 
        public void Initialise()
        {
            //Create the Table Adapter
            CreateTableAdapter();

            //Fill the Data
            m_dt = new DataTable();
            // Runs the query once and reads all its rows into memory; the connection stays open so
            // later updates can reuse m_cmd and m_da.
            m_dt.Load(m_cmd.ExecuteReader());

            // Audit entries and the new key are reset on every Initialise, so audit methods must
            // not run before it.
            AuditTrails = new List<AuditTrailView>();
            NewRecordID = null;
            
            // Paging trace for a query returning 10 rows: with QueryFirstRowReturned = 3 and
            // QueryTotalRowsReturned = 4, rows 3 to 6 (zero-based) are kept. With
            // QueryFirstRowReturned = 12, which is at least 10, it is reset to 1 and the Skip
            // starts at row 1. A QueryTotalRowsReturned of 0 keeps all rows.
            QueryTotalRowNumber = m_dt.Rows.Cast<DataRow>().Select(row => row).Count();
            if (QueryFirstRowReturned >= QueryTotalRowNumber) { QueryFirstRowReturned = 1; }
            if (QueryTotalRowsReturned != 0)
            {
                IEnumerable<DataRow> query = m_dt.Select().Skip(QueryFirstRowReturned).Take(QueryTotalRowsReturned);
                // CopyToDataTable throws on an empty sequence, so an empty page becomes an empty
                // table with the same columns.
                m_dt = query.Any() ? query.CopyToDataTable() : m_dt.Clone(); 
            }
        }

        //Create the SqlConnection based on the Connection String
        void CreateConnection()
        {
            string sConn = SQLConnectionString;
            m_conn = new SqlConnection(sConn);
        }

        //closes the SQLConnection
        public void CloseConnection()
        {
            // Needs m_da, so it can only follow a call that went through CreateTableAdapter.
            m_conn.Close();
            m_da.Dispose();
        }

        //Create the Table Adapter using the SQL String and the SQL Connection
        void CreateTableAdapter()
        {
            CreateConnection();
            // Parameters must be attached before the adapter is built, because the adapter's
            // select command is this same command object.
            m_cmd = new SqlCommand(SQLQuery, m_conn);
            m_cmd.CommandTimeout = CommandTimeout;
            AddParameterToQuery();
            m_conn.Open();

            m_da = new SqlDataAdapter(m_cmd);
            // The command builder gives the adapter its insert, update and delete commands from
            // the select, which is why SQLQuery must select from a single table including its key.
            m_bldr = new SqlCommandBuilder(m_da);
            m_bldr.ConflictOption = ConflictOption.OverwriteChanges;
        }

        /// <summary>
        /// Loads the query result, closes the connection and returns the whole table, or just the
        /// page when paging is set.
        /// </summary>
        public DataTable CreateDataTable()
        {
            Initialise();
            CloseConnection();
            return m_dt;
        }

        //Creates a list from the SQL query, and returns it
        public List<T> CreateList<T>()
        {
            Initialise();
            List<T> TList = new List<T>();
            // For each row, every column whose text is not empty is copied to the property of the
            // same name on T. A missing property makes GetProperty return null and SetValue throw.
            // DBNull and empty strings are skipped, so those properties keep T's defaults.
            foreach (DataRow dr in m_dt.Rows)
            {
                T item = (T)Activator.CreateInstance(typeof(T));
                foreach (DataColumn DataColumn in m_dt.Columns)
                {
                    if (dr[DataColumn.ColumnName].ToString() != "")
                    {
                        item.GetType().GetProperty(DataColumn.ColumnName).SetValue(item, dr[DataColumn.ColumnName]);
                    }
                }
                TList.Add(item);
            }
            CloseConnection();
            return TList;
        }

        /// <summary>
        /// Same mapping as CreateList&lt;T&gt;, but the type is chosen at run time and must derive
        /// from baseView.
        /// </summary>
        public List<baseView> CreateList(Type DataType)
        {
            Initialise();
            List<baseView> TList = new List<baseView>();
            foreach (DataRow dr in m_dt.Rows)
            {
                baseView item = (baseView)Activator.CreateInstance(DataType);
                foreach (DataColumn DataColumn in m_dt.Columns)
                {
                    if (dr[DataColumn.ColumnName].ToString() != "")
                    {
                        item.GetType().GetProperty(DataColumn.ColumnName).SetValue(item, dr[DataColumn.ColumnName]);
                    }
                }
                TList.Add(item);
            }
            CloseConnection();
            return TList;
        }

        public string[] CreateStringArray()
        {
            Initialise();
            List<string> TStringArray = new List<string>();

            // Flattens the table row by row, column by column, skipping empty cells. Two rows {A,
            // B} and {C, ""} give ["A", "B", "C"].
            foreach (DataRow dr in m_dt.Rows)
            {
                foreach (DataColumn DataColumn in m_dt.Columns)
                {
                    if (dr[DataColumn.ColumnName].ToString() != "")
                    {
                        TStringArray.Add(dr[DataColumn.ColumnName].ToString());
                    }
                }
            }
            CloseConnection();
            return TStringArray.ToArray();
        }

        public T CreateRecord<T>()
        {
            Initialise();

            T item = (T)Activator.CreateInstance(typeof(T));
            // With no rows the caller still gets a new, default-filled instance rather than null.
            if (m_dt.Rows.Count > 0)
            {
                DataRow dr = m_dt.Rows[0];
                foreach (DataColumn DataColumn in m_dt.Columns)
                {
                    if (dr[DataColumn.ColumnName].ToString() != "")
                    {
                        item.GetType().GetProperty(DataColumn.ColumnName).SetValue(item, dr[DataColumn.ColumnName]);
                    }
                }
            }

            CloseConnection();
            return item;
        }

        public baseView CreateRecord(Type DataType)
        {
            Initialise();
            baseView item = (baseView)Activator.CreateInstance(DataType);
            if (m_dt.Rows.Count > 0)
            {
                DataRow dr = m_dt.Rows[0];
                foreach (DataColumn DataColumn in m_dt.Columns)
                {
                    if (dr[DataColumn.ColumnName].ToString() != "")
                    {
                        item.GetType().GetProperty(DataColumn.ColumnName).SetValue(item, dr[DataColumn.ColumnName]);
                    }
                }
            }

            CloseConnection();
            return item;
        }

        /// <summary>
        /// Saves each item of the list against one load of the table. OriginalTable is a snapshot
        /// taken before any save, so key lookups only see rows that existed when the query ran.
        /// </summary>
        public void UpdateTable<T>(List<T> List, string PrimaryKey) where T: baseView
        {
            Initialise();

            DataTable OriginalTable = m_dt.Copy();
            foreach (T item in List)
            {
                baseView DataView = (baseView)item;
                bool AddNew = UpdateTableSave(OriginalTable, (baseView)DataView, PrimaryKey);
                
                //Ascertain if new record has been added. If yes, retrieve the new id and update it in the list
                if (AddNew && m_dt.Columns[PrimaryKey].AutoIncrement)
                {
                    // Runs on the still-open connection straight after the insert. The key is
                    // stored in NewRecordID and copied onto the view before AuditLogSave, which
                    // uses NewRecordID to fill in the RowID of an INSERT entry.
                    m_cmd.CommandText = "SELECT @@IDENTITY";
                    NewRecordID = Convert.ToInt32(m_cmd.ExecuteScalar());
                    DataView.GetType().GetProperty(PrimaryKey).SetValue(DataView, NewRecordID);
                }

                // Audit entries are flushed per item, so each item's entries carry that item's new
                // key.
                AuditLogSave();

                if (AddNew) { DataView.PostAddNew(); }
                else { DataView.PostEdit(); }
            }
            CloseConnection();
        }

        /// <summary>
        /// Single-record form of UpdateTable: it matches by key against the freshly loaded table,
        /// inserts or updates one row, writes the audit entries and calls the view's post-save
        /// hook.
        /// </summary>
        public void UpdateTable(baseView DataView, string PrimaryKey)
        {
            Initialise();

            bool AddNew = UpdateTableSave(m_dt, DataView, PrimaryKey);
            
            //Ascertain if new record has been added. If yes, retrieve the new id and update it in the list
            if (AddNew && m_dt.Columns[PrimaryKey].AutoIncrement)
            {
                m_cmd.CommandText = "SELECT @@IDENTITY";
                NewRecordID = Convert.ToInt32(m_cmd.ExecuteScalar());
                DataView.GetType().GetProperty(PrimaryKey).SetValue(DataView, NewRecordID);
            }

            AuditLogSave();

            if (AddNew) { DataView.PostAddNew(); }
            else { DataView.PostEdit(); }

            CloseConnection();
        }

        bool UpdateTableSave(DataTable OriginalTable, baseView DataView, string PrimaryKey)
        {
            // Finds the existing row whose int key equals the view's key property. Both must be
            // int, otherwise Field<int> or the cast throws. No match means the view is saved as a
            // new row.
            DataRow dr = OriginalTable.AsEnumerable().Where(row => row.Field<int>(PrimaryKey) == (int)DataView.GetType().GetProperty(PrimaryKey).GetValue(DataView, null)).FirstOrDefault();
            
            bool AddNew = false;

            //if there isn't has already an existing DataTable Row, create a new one and add it.
            if (dr == null)
            {
                dr = m_dt.NewRow();
                AddNew = true;

                //If the ID column is an autoincremented column, take its next number
                if (m_dt.Columns[0].AutoIncrement)
                {
                    DataView.GetType().GetProperty(PrimaryKey).SetValue(DataView, dr[0]);
                }

                DataView.PreAddNew();

                if (DataView.HasCreatedColumns)
                {
                    dr["CreatedBy"] = GetLoggedInUser();
                    dr["CreatedDate"] = DateTime.Now;
                }
            }
            else
            {
                DataView.PreEdit();
            }

            // Unused slots stay as empty strings, which match no column name, so only the flagged
            // audit columns are excluded from the copy below.
            string[] TableExceptionNames = new string[] { "", "", "", "" };
            if (DataView.HasCreatedColumns)
            {
                TableExceptionNames[0] = "CreatedBy";
                TableExceptionNames[1] = "CreatedDate";
            }
            if (DataView.HasLastModifiedColumns)
            {
                TableExceptionNames[2] = "LastModifiedBy";
                TableExceptionNames[3] = "LastModifiedDate";
            }
            

            //Load the data from the view
            foreach (DataColumn DataColumn in m_dt.Columns)
            {
                // Read-only columns are left alone. For existing rows the audit check runs before
                // the assignment, because it compares the row's current value with the view's.
                if (DataColumn.ReadOnly != true && TableExceptionNames.Contains(DataColumn.ColumnName) == false)
                {
                    if (AddNew == false) { AuditLogUpdateLoad(dr, DataView, DataColumn.ColumnName, PrimaryKey); }
                    // A null property value is written as DBNull so the database column becomes
                    // NULL.
                    if (DataView.GetType().GetProperty(DataColumn.ColumnName).GetValue(DataView, null) != null)
                    {
                        dr[DataColumn.ColumnName] = DataView.GetType().GetProperty(DataColumn.ColumnName).GetValue(DataView, null);
                    }
                    else
                    {
                        dr[DataColumn.ColumnName] = DBNull.Value;
                    }
                }
            }

            //Complete the saving process
            if (AddNew)
            {
                AuditLogCreateLoad(dr, DataView, PrimaryKey);
                // The audit entry is built before the row joins the table; its RowID is "0" until
                // AuditLogSave replaces it with NewRecordID.
                m_dt.Rows.Add(dr);
            }
            else
            {
                if (DataView.HasLastModifiedColumns)
                {
                    dr["LastModifiedBy"] = GetLoggedInUser();
                    dr["LastModifiedDate"] = DateTime.Now;
                }
            }

            // Only this row is sent through the adapter, so other pending changes in the table are
            // not written by this call.
            m_da.Update(new DataRow[] { dr });

            return AddNew;
        }

        /// <summary>
        /// Adds an UPDATE audit entry only when the text forms of the old and new values differ.
        /// Both null and DBNull count as empty text.
        /// </summary>
        void AuditLogUpdateLoad(DataRow dr, baseView DataView, string ColumnName, string PrimaryKey)
        {
            if (!DataView.ShouldAudit) { return; }
            
            string OldValue = (dr[ColumnName] == null) ? string.Empty : dr[ColumnName].ToString();
            string NewValue = (DataView.GetType().GetProperty(ColumnName).GetValue(DataView, null) == null) ? string.Empty : DataView.GetType().GetProperty(ColumnName).GetValue(DataView, null).ToString();

            //If the value has been updated, create a record to mark the changes
            if (OldValue != NewValue)
            {
                AuditTrailView AuditTrail = new AuditTrailView();
                AuditTrail.AuditDate = DateTime.Now;
                AuditTrail.AuditBy = SessionHelper.GetSessionValue(SessionHelper.SessionVariable.UserName);
                AuditTrail.TableName = DataView.SaveTableName;
                AuditTrail.RowID = dr[PrimaryKey].ToString();
                AuditTrail.FieldName = ColumnName;
                AuditTrail.AuditChange = "UPDATE";

                //checks to see whether it's a ID, then gets the description for the record
                if (ColumnName.EndsWith("ID"))
                {
                    string ForeignKeyTable = ColumnName.Replace("ID", string.Empty);
                    DataHelper DataHelper = new DataHelper();
                    if (string.IsNullOrEmpty(OldValue)) { OldValue = "0"; }
                    if (string.IsNullOrEmpty(NewValue)) { NewValue = "0"; }
                    DataHelper.SQLQuery =
                          "SELECT " + ColumnName + " AS ID," + ForeignKeyTable + "Name AS Description FROM v" + ForeignKeyTable + " WHERE " + ColumnName + " IN (@Value1,@Value2) "
                        + "UNION SELECT 0, '' ";
                    DataHelper.AddParameter("Value1", OldValue, SqlDbType.Int);
                    DataHelper.AddParameter("Value2", NewValue, SqlDbType.Int);
                    try
                    {
                        DataTable DataTable = DataHelper.CreateDataTable();
                        OldValue = DataTable.Select("[ID] = " + OldValue).FirstOrDefault()["Description"].ToString();
                        NewValue = DataTable.Select("[ID] = " + NewValue).FirstOrDefault()["Description"].ToString();
                    }
                    catch (Exception)
                    {
                    }
                }

                AuditTrail.RowDescription = GetAuditDataDescription(dr, DataView, ColumnName, NewValue);
                AuditTrail.OldValueDescription = OldValue;
                AuditTrail.NewValueDescription = NewValue;

                AuditTrails.Add(AuditTrail);
            }
        }

        /// <summary>
        /// INSERT entries carry no field name or values. RowID starts as "0" and is replaced in
        /// AuditLogSave once the new key is known.
        /// </summary>
        void AuditLogCreateLoad(DataRow dr, baseView DataView, string PrimaryKey)
        {
            if (!DataView.ShouldAudit) { return; }

            AuditTrailView AuditTrail = new AuditTrailView();
            AuditTrail.AuditDate = DateTime.Now;
            AuditTrail.AuditBy = SessionHelper.GetSessionValue(SessionHelper.SessionVariable.UserName);
            AuditTrail.TableName = DataView.SaveTableName;
            AuditTrail.RowID = "0";
            AuditTrail.FieldName = string.Empty;
            AuditTrail.AuditChange = "INSERT";
            AuditTrail.RowDescription = GetAuditDataDescription(dr, DataView, DataView.DataLookupTableName + "ID", AuditTrail.NewValueDescription);
            AuditTrails.Add(AuditTrail);
        }

        /// <summary>
        /// The description is chosen in order. If DescriptionLookupTableName is set, a Name column
        /// is looked up in its view by the record's matching ID property, unless ColumnName is that
        /// same ID column, in which case the given Description is returned. Otherwise, if
        /// DescriptionColumnName is empty, the result is "". Otherwise it comes from that property
        /// when the view has it, else from the row's column.
        /// </summary>
        public string GetAuditDataDescription(DataRow dr, baseView DataView, string ColumnName, string Description)
        {
            if (!string.IsNullOrEmpty(DataView.DescriptionLookupTableName))
            {
                if (ColumnName == DataView.DescriptionLookupTableName + "ID") { return Description; }
                DataHelper DataHelper = new DataHelper();
                DataHelper.SQLQuery = "SELECT " + DataView.DescriptionLookupTableName + "Name AS Description FROM v" + DataView.DescriptionLookupTableName
                        + " WHERE " + DataView.DescriptionLookupTableName + "ID = @Value1";
                DataHelper.AddParameter("Value1", (DataView.GetType().GetProperty(DataView.DescriptionLookupTableName + "ID").GetValue(DataView, null) == null) ? "0" : DataView.GetType().GetProperty(DataView.DescriptionLookupTableName + "ID").GetValue(DataView, null).ToString(), SqlDbType.Int);
                return DataHelper.ExecuteScalar();
            }
            else if (string.IsNullOrEmpty(DataView.DescriptionColumnName))
            {
                return string.Empty;
            }
            else
            {
                if (DataView.GetType().GetProperty(DataView.DescriptionColumnName) != null)
                {
                    return DataView.GetType().GetProperty(DataView.DescriptionColumnName).GetValue(DataView, null).ToString();
                }
                else
                {
                    return dr[DataView.DescriptionColumnName].ToString();
                }
            }
        }

        /// <summary>
        /// Only the first entry is checked for INSERT, which matches UpdateTableSave producing a
        /// single INSERT entry per save. The query returns no rows, so every entry is saved as a
        /// new AuditTrail row through UpdateTable. Clearing afterwards stops the entries being
        /// written again on the next item.
        /// </summary>
        void AuditLogSave()
        {
            if (AuditTrails.Count > 0) {
                if (NewRecordID != null && AuditTrails[0].AuditChange == "INSERT")
                    AuditTrails[0].RowID = NewRecordID.ToString();
                
                DataHelper DataHelper = new DataHelper();
                DataHelper.SQLQuery = "SELECT * FROM AuditTrail WHERE 1 = 0";
                DataHelper.UpdateTable(AuditTrails, "ID");
                AuditTrails.Clear();
            }
        }

        //Deletes Data from the data list based on the primary key
        public void DeleteData(baseView DataView, string PrimaryKey)
        {
            Initialise();

            DataRow dr = DeleteDataPreDelete(DataView, PrimaryKey);
            dr.Delete();
            m_da.Update(m_dt);

            AuditLogSave();
            DataView.PostDelete();

            CloseConnection();
        }

        /// <summary>
        /// CreateList loads and closes the connection, then every loaded row, or the current page
        /// when paging is set, is marked deleted. CreateTableAdapter opens a fresh connection and
        /// adapter so the deletes can be written.
        /// </summary>
        public void DeleteRecords<T>(string PrimaryKey) where T : baseView
        {
            List<T> TList = CreateList<T>();
            foreach(T item in TList){
                baseView BaseView = (baseView)item;
                // Called for each item to run its PreDelete hook; the returned row is not used
                // here because all rows are deleted below.
                DeleteDataPreDelete(BaseView, PrimaryKey);
            }

            foreach (DataRow dr in m_dt.Rows)
            {
                dr.Delete();
            }

            CreateTableAdapter();
            m_da.Update(m_dt);
            AuditLogSave();

            CloseConnection();
        }

        /// <summary>
        /// Looks up the row with the view's int key in the loaded table, returning null when none
        /// matches, and runs the view's PreDelete hook either way.
        /// </summary>
        public DataRow DeleteDataPreDelete(baseView DataView, string PrimaryKey)
        {
            DataRow dr = m_dt.AsEnumerable().Where(row => row.Field<int>(PrimaryKey) == (int)DataView.GetType().GetProperty(PrimaryKey).GetValue(DataView, null)).FirstOrDefault();
            DataView.PreDelete();

            return dr;
        }

        /// <summary>
        /// Runs SQLQuery with its parameters as a non-query on its own connection and closes it;
        /// m_da is never created here.
        /// </summary>
        public void RunSQL()
        {
            CreateConnection();
            m_cmd = new SqlCommand(SQLQuery, m_conn);
            m_cmd.CommandTimeout = CommandTimeout;
            AddParameterToQuery();
            m_conn.Open();

            m_cmd.ExecuteNonQuery();

            m_conn.Close();
        }

        //Returns a single string from the SQL query
        public string ExecuteScalar()
        {
            CreateConnection();
            m_cmd = new SqlCommand(SQLQuery, m_conn);
            m_cmd.CommandTimeout = CommandTimeout;
            AddParameterToQuery();
            m_conn.Open();

            object item = m_cmd.ExecuteScalar();

            m_conn.Close();

            // A null result (no rows) gives an empty string; a DBNull result also becomes empty
            // through ToString.
            if (item != null)
            {
                return item.ToString();
            }
            else
            {
                return string.Empty;
            }
        }

        /// <summary>
        /// Returns the text "true" when the connection opens, otherwise the exception message.
        /// </summary>
        public string ValidateConnection()
        {
            try
            {
                CreateConnection();
                m_conn.Open();
                m_conn.Close();
            }
            catch (Exception ex)
            {
                return ex.Message;
            }
            return "true";
        }

        /// <summary>
        /// Returns the highest ColumnID in TableName among rows whose CreatedBy contains
        /// "(username)", the form GetLoggedInUser writes. With no matching rows MAX returns NULL,
        /// ExecuteScalar returns "", and int.Parse throws.
        /// </summary>
        public static int FindLastAddedRowID(string ColumnID, string TableName)
        {
            DataHelper dh = new DataHelper();
            dh.SQLQuery = "SELECT MAX(" + ColumnID + ") FROM [" + TableName + "] WHERE CreatedBy LIKE '%(' + @UserName + ')%'";
            dh.AddParameter("@UserName", SessionHelper.GetSessionValue(SessionHelper.SessionVariable.UserName), System.Data.SqlDbType.VarChar);

            return int.Parse(dh.ExecuteScalar());
        }

        /// <summary>
        /// Re-adding a tag replaces the earlier entry, so the last value set for a tag wins.
        /// </summary>
        public void AddParameter(string strTag, object objReplaceString, SqlDbType strDataType)
        {
            if (QueryParameters == null) { QueryParameters = new List<QueryParameter>(); }
            QueryParameters.RemoveAll(a => a.Tag == strTag);
            QueryParameters.Add(new QueryParameter() { Tag = strTag, ReplaceValue = objReplaceString, DataType = strDataType });
        }

        void AddParameterToQuery()
        {
            if (QueryParameters != null)
            {
                foreach (QueryParameter Item in QueryParameters)
                {
                    // Each stored entry becomes a typed parameter named by its Tag and given its
                    // value. The command must be created first, which is why callers construct
                    // m_cmd before calling this.
                    m_cmd.Parameters.Add(Item.Tag, Item.DataType);
                    m_cmd.Parameters[Item.Tag].Value = Item.ReplaceValue;
                }
            }
        }
    }

    //A class to hold the parameters used in the SQL Query
    public class QueryParameter
    {
        public string Tag { get; set; }
        public object ReplaceValue { get; set; }
        public SqlDbType DataType { get; set; }
    }
}
