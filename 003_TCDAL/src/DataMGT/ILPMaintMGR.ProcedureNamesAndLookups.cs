/*
 * Data access for ILP maintenance. The class keeps stored procedure names as static fields, saves
 * comment reason records, and loads permission lookup lists through one shared procedure that a
 * @DataType value steers. It can also list table, view and column names using a caller's
 * connection string and SQL text, and it can fetch stored SQL text and run it. Most public methods
 * follow one pattern: preset a DTO, return early when the connection string is empty, run the
 * command inside using blocks, map the rows, turn any exception into ErrMsg/FriendlyMsg, and trace
 * the elapsed time. GetSqlCommand supplies the SQL text that LoadSqlCommandData runs. The methods
 * share no mutable state; each one only reads the base fields.
 */
using System;
using System.Data;
using System.Data.SqlClient;
using System.Diagnostics;
using System.Reflection;
using TC.DAL.DataMGT.DTO;
using TC.DAL.DTO;
using TC.DAL.Extensions;
using TC.DAL.Utils;
using Trace = TC.DAL.Utils.Trace;

namespace TC.DAL.DataMGT
{
    public partial class ILPMaintMGR : BaseMGR
    {
        /// <summary>
        /// Runs once in the static initializer, where new StackFrame() captures the type
        /// initializer's own frame, so DeclaringType resolves to this class. The shortened result
        /// prefixes every methodName string used in messages and traces.
        /// </summary>
        private static string _ClassName = StringUtils.ShortenFullNamespace((new StackFrame()).GetMethod().DeclaringType.FullName);


        /// <summary>
        /// Procedure names that are assigned to CommandText together with
        /// CommandType.StoredProcedure. The methods in this part call three of them:
        /// _UpdateCommentReasonSP, _SelectMaintDataSP and _PermissionsSP.
        /// </summary>
        private static string _MakeLiveSP = "sp_WebPlus_ILPMaint_MakeLive";
        private static string _SelectMaintDataSP = "sp_WebPlus_ILPMaint_Select";
        private static string _CopyMaintDataSP = "sp_WebPlus_ILPMaint_Copy";
        private static string _UpdateControlSP = "sp_WebPlus_ILPMaint_UpdateControl";
        private static string _UpdateControlOptionsSP = "sp_WebPlus_ILPMaint_UpdateControlOptions";
        private static string _UpdateControlColumnsSP = "sp_WebPlus_ILPMaint_UpdateControlColumns";
        private static string _UpdateGridColumnOptionsSP = "sp_WebPlus_ILPMaint_UpdateGridColumnOptions";
        private static string _UpdateControlDataSourceSP = "sp_WebPlus_ILPMaint_UpdateControlDataSource";
        private static string _UpdateControlDataSourceFilterSP = "sp_WebPlus_ILPMaint_UpdateControlDataSourceFilter";
        private static string _ReOrderControlSP = "sp_WebPlus_ILPMaint_ReOrderControls";
        private static string _UpdatePageSP = "sp_WebPlus_ILPMaint_UpdatePage";
        private static string _DeletePageSP = "sp_WebPlus_ILPMaint_DeletePage";
        private static string _UpdateFixedPageSP = "sp_WebPlus_ILPMaint_UpdateFixedPage";
        private static string _UpdateFixedPageControlSP = "sp_WebPlus_ILPMaint_UpdateFixedPageControl";
        private static string _UpdateFixedPageControlLookupSP = "sp_WebPlus_ILPMaint_UpdateFixedPageControlLookup";
        private static string _UpdateCategorySP = "sp_WebPlus_ILPMaint_UpdateCategory";
        private static string _UpdatePagePermissionSP = "sp_WebPlus_ILPMaint_UpdatePagePermission";
        private static string _UpdateControlPermissionSP = "sp_WebPlus_ILPMaint_UpdateControlPermission";
        private static string _UpdateFixedPagePermissionSP = "sp_WebPlus_ILPMaint_UpdateFixedPagePermission";
        private static string _UpdateCommentTypeSP = "sp_WebPlus_ILPMaint_UpdateCommentType";
        private static string _UpdateCommentReasonSP = "sp_WebPlus_ILPMaint_UpdateCommentReason";
        private static string _DeleteAllowedSP = "sp_WebPlus_ILPMaint_DeleteAllowed";
        private static string _PermissionsSP = "sp_WebPlus_Permission_Select";


        /// <summary>
        /// Sends one insert/update request for a comment reason and reads back a single int status.
        /// A positive status is the record id, 0 means nothing changed, and -1 to -4 are specific
        /// failures. ResultID is set only on the two success outcomes.
        /// </summary>
        public BaseDTO SaveCommentReasonItem(string opType, int userId, int id, string description, bool isActive, int orderBy)
        {
            // The reflected method name, prefixed with _ClassName, becomes the methodName used in
            // every message and trace call below.
            var mn = StringUtils.ShortenFullNamespace(MethodBase.GetCurrentMethod().Name);
            var methodName = _ClassName + "." + mn;
            // Start time in ticks (100 ns units). TraceTimeDifference receives it together with
            // the end ticks to log the duration.
            var t1 = DateTime.Now.Ticks;


            // Preset to failure, so any path that leaves these values untouched reports "could Not
            // be Updated". Examples are a null scalar and an unrecognised negative code.
            BaseDTO baseDTO = new BaseDTO() { ErrMsg = methodName + " could Not be Updated", FriendlyMsg = methodName + " could Not be Updated", Success = false };
            // This early return happens before the try, so no error trace and no timing trace are
            // written for a missing connection string.
            if (string.IsNullOrEmpty(base._ConnectionString))
            {
                baseDTO.FriendlyMsg = methodName + ": ConnectionString is Missing";
                baseDTO.ErrMsg = methodName + ": ConnectionString is Missing";
                baseDTO.Success = false;
                return baseDTO;
            }

            string SP = _UpdateCommentReasonSP;
            try
            {
                using (SqlConnection sqlConn = new SqlConnection(base._ConnectionString))
                {
                    // ExecuteScalar needs an open connection, unlike SqlDataAdapter.Fill in the
                    // load methods, which opens and closes the connection itself.
                    sqlConn.Open();
                    SqlParameter prm2 = new SqlParameter("@OpType", (object)opType);
                    SqlParameter prm3 = new SqlParameter("@UserId", (object)userId);
                    SqlParameter prm4 = new SqlParameter("@CommentReasonId", (object)id);
                    SqlParameter prm5 = new SqlParameter("@Description", (object)description);
                    SqlParameter prm6 = new SqlParameter("@IsActive", (object)isActive);
                    SqlParameter prm7 = new SqlParameter("@OrderBy", (object)orderBy);

                    using (SqlCommand cmd = new SqlCommand(SP, sqlConn))
                    {
                        cmd.CommandTimeout = base._TimeoutSeconds;
                        cmd.CommandType = System.Data.CommandType.StoredProcedure;
                        cmd.Parameters.Add(prm2);
                        cmd.Parameters.Add(prm3);
                        cmd.Parameters.Add(prm4);
                        cmd.Parameters.Add(prm5);
                        cmd.Parameters.Add(prm6);
                        cmd.Parameters.Add(prm7);

                        // ExecuteScalar returns the first column of the first row, and null when
                        // the procedure yields no rows. The null case leaves the preset failure in
                        // place.
                        object rdr = cmd.ExecuteScalar();
                        if (rdr != null)
                        {
                            // The unbox only works when the value is a SQL int. Any other type,
                            // DBNull included, throws InvalidCastException, and the catch below
                            // handles it as a SQL error.
                            int newCommentReasonId = (int)rdr;
                            if (newCommentReasonId == 0)
                            {
                                // Zero counts as success with ResultID 0, so callers must not read
                                // ResultID 0 as a newly created id.
                                baseDTO.ErrMsg = baseDTO.FriendlyMsg = "No changes to Save";
                                baseDTO.Success = true;
                                baseDTO.ResultID = 0;
                            }
                            else if (newCommentReasonId > 0)
                            {
                                baseDTO.Success = true;
                                baseDTO.ResultID = newCommentReasonId;
                            }
                            else
                            {
                                // Maps each known negative code to a message that embeds the
                                // offending input. For example, -3 with description "Late" gives
                                // "Comment Reason Description already exists (Late)". Any other
                                // negative code keeps the preset messages but still sets Success
                                // false.
                                if (newCommentReasonId == -1)
                                    baseDTO.ErrMsg = baseDTO.FriendlyMsg = "User ID (" + userId + ") not found";
                                else if (newCommentReasonId == -2)
                                    baseDTO.ErrMsg = baseDTO.FriendlyMsg = "Unknown Optype (" + opType + ")";
                                else if (newCommentReasonId == -3)
                                    baseDTO.ErrMsg = baseDTO.FriendlyMsg = "Comment Reason Description already exists (" + description + ")";
                                else if (newCommentReasonId == -4)
                                    baseDTO.ErrMsg = baseDTO.FriendlyMsg = "Id not found (" + id + ")";

                                baseDTO.Success = false;
                            }
                        }


                    }
                }

            }
            catch (Exception ex)
            {
                // errMsg carries the method and procedure names plus the exception text, and it is
                // kept as ErrMsg. FriendlyMsg gets a shorter text meant for display.
                var errMsg = "SQL Error from " + methodName + " (" + SP + "): " + ex.Message;


                // Timeouts are detected by searching the upper-cased message text, so "Timeout"
                // and "timeout" both match. Every other failure gets the generic friendly message.
                if (errMsg.ToUpper().Contains("TIMEOUT"))
                    baseDTO.FriendlyMsg = "The SQL Operation Timed out";
                else
                    baseDTO.FriendlyMsg = "An error occured saving ILP Comment Reason data";

                // The failure is logged with session and user context before the DTO is returned.
                Trace.TraceErrorDAL(base._SessionId, methodName, errMsg, base._ConnectionString, ex, base._UserName);

                baseDTO.ErrMsg = errMsg;
                // ResultCount is zeroed so a caller cannot mistake a failed save for a counted
                // result.
                baseDTO.ResultCount = 0;
                baseDTO.Success = false;
            }

            // Runs on both the success path and the exception path, because the catch does not
            // return.
            Trace.TraceTimeDifference(base._SessionId, methodName, baseDTO, t1, DateTime.Now.Ticks, "");
            return baseDTO;
        }

        /// <summary>
        /// Returns every permission group row as a DTO. Success and ResultCount are set only when
        /// the fill and the mapping both finish without an exception.
        /// </summary>
        public ILPMaintPermissionGroupListDTO LoadPermissionGroups()
        {
            var mn = StringUtils.ShortenFullNamespace(MethodBase.GetCurrentMethod().Name);
            var methodName = _ClassName + "." + mn;
            var t1 = DateTime.Now.Ticks;

            ILPMaintPermissionGroupListDTO baseDTO = new ILPMaintPermissionGroupListDTO();
            if (string.IsNullOrEmpty(base._ConnectionString))
            {
                baseDTO.FriendlyMsg = methodName + ": ConnectionString is Missing";
                baseDTO.ErrMsg = methodName + ": ConnectionString is Missing";
                baseDTO.Success = false;
                return baseDTO;
            }

            string SP = _PermissionsSP;
            try
            {
                // The connection is not opened here, because SqlDataAdapter.Fill opens a closed
                // connection and closes it again afterwards.
                using (SqlConnection sqlConn = new SqlConnection(base._ConnectionString))
                {
                    // "PERMISSIONGROUPS" selects which list the shared permissions procedure
                    // returns.
                    SqlParameter prm1 = new SqlParameter("@DataType", (object)"PERMISSIONGROUPS");

                    using (SqlCommand cmd = new SqlCommand(SP, sqlConn))
                    {
                        cmd.CommandTimeout = base._TimeoutSeconds;
                        cmd.CommandType = System.Data.CommandType.StoredProcedure;
                        cmd.Parameters.Add(prm1);

                        SqlDataAdapter da = new SqlDataAdapter(cmd);
                        System.Data.DataSet data = new System.Data.DataSet();
                        da.Fill(data);

                        // ResultCount is the raw row count of the first result set. If the
                        // procedure returns no result set, Tables[0] throws and the catch reports
                        // a SQL error.
                        baseDTO.ResultCount = data.Tables[0].Rows.Count;
                        foreach (DataRow row in data.Tables[0].Rows)
                        {
                            ILPMaintPermissionGroupDTO item = new ILPMaintPermissionGroupDTO();
                            // Convert.ToInt32 throws on DBNull, so a null id in any row fails the
                            // whole load. Convert.ToString turns DBNull into an empty string.
                            item.PermissionGroupID = Convert.ToInt32(row["PermissionGroupID"]);
                            item.PermissionGroupTypeID = Convert.ToInt32(row["PermissionGroupTypeID"]);
                            item.PermissionGroupName = Convert.ToString(row["PermissionGroupName"]);
                            item.PermissionGroupTypeName = Convert.ToString(row["PermissionGroupTypeName"]);
                            // IsActive defaults to true. It is overwritten only when the result
                            // set has an IsActive column and that row's value is not null, so
                            // older result shapes without the column still load.
                            item.IsActive = true;
                            if (row.Table.Columns.Contains("IsActive"))
                            {
                                if (!row.IsNull("IsActive"))
                                    item.IsActive = Convert.ToBoolean(row["IsActive"]);
                            }

                            baseDTO.DTOlist.Add(item);
                        }

                        baseDTO.Success = true;
                    }
                }
            }

            catch (Exception ex)
            {
                // Same error mapping as the save method, with a generic friendly message that
                // names the method.
                var errMsg = "SQL Error from " + methodName + " (" + SP + "): " + ex.Message;

                if (errMsg.ToUpper().Contains("TIMEOUT"))
                    baseDTO.FriendlyMsg = "The SQL Operation Timed out";
                else
                    baseDTO.FriendlyMsg = "A SQL error has occured (" + methodName + ")";

                baseDTO.ErrMsg = errMsg;
                baseDTO.ResultCount = 0;
                baseDTO.Success = false;
                Trace.TraceErrorDAL(base._SessionId, methodName, errMsg, base._ConnectionString, ex, base._UserName);
            }

            // The timing trace records the DTO, so it reflects the final Success state.
            Trace.TraceTimeDifference(base._SessionId, methodName, baseDTO, t1, DateTime.Now.Ticks, "");
            return baseDTO;

        }



        /// <summary>
        /// Loads the permission type list. Each row maps its ID and PermissionTypeName columns
        /// directly onto the DTO.
        /// </summary>
        public PermissionTypeListDTO LoadPermissionTypes()
        {
            var mn = StringUtils.ShortenFullNamespace(MethodBase.GetCurrentMethod().Name);
            var methodName = _ClassName + "." + mn;
            var t1 = DateTime.Now.Ticks;

            PermissionTypeListDTO baseDTO = new PermissionTypeListDTO();
            if (string.IsNullOrEmpty(base._ConnectionString))
            {
                baseDTO.FriendlyMsg = methodName + ": ConnectionString is Missing";
                baseDTO.ErrMsg = methodName + ": ConnectionString is Missing";
                baseDTO.Success = false;
                return baseDTO;
            }

            string SP = _PermissionsSP;
            try
            {
                using (SqlConnection sqlConn = new SqlConnection(base._ConnectionString))
                {
                    // "PERMISSIONTYPES" selects the permission type list from the shared
                    // procedure.
                    SqlParameter prm1 = new SqlParameter("@DataType", (object)"PERMISSIONTYPES");

                    using (SqlCommand cmd = new SqlCommand(SP, sqlConn))
                    {
                        cmd.CommandTimeout = base._TimeoutSeconds;
                        cmd.CommandType = System.Data.CommandType.StoredProcedure;
                        cmd.Parameters.Add(prm1);

                        SqlDataAdapter da = new SqlDataAdapter(cmd);
                        System.Data.DataSet data = new System.Data.DataSet();
                        da.Fill(data);

                        baseDTO.ResultCount = data.Tables[0].Rows.Count;
                        foreach (DataRow row in data.Tables[0].Rows)
                        {
                            PermissionTypeDTO item = new PermissionTypeDTO();
                            // A null ID makes Convert.ToInt32 throw, and the catch then reports
                            // the whole load as failed.
                            item.ID = Convert.ToInt32(row["ID"]);
                            item.PermissionTypeName = Convert.ToString(row["PermissionTypeName"]);

                            baseDTO.DTOlist.Add(item);
                        }

                        baseDTO.Success = true;
                    }
                }
            }

            catch (Exception ex)
            {
                var errMsg = "SQL Error from " + methodName + " (" + SP + "): " + ex.Message;

                if (errMsg.ToUpper().Contains("TIMEOUT"))
                    baseDTO.FriendlyMsg = "The SQL Operation Timed out";
                else
                    baseDTO.FriendlyMsg = "A SQL error has occured (" + methodName + ")";

                baseDTO.ErrMsg = errMsg;
                baseDTO.ResultCount = 0;
                baseDTO.Success = false;
                Trace.TraceErrorDAL(base._SessionId, methodName, errMsg, base._ConnectionString, ex, base._UserName);
            }

            Trace.TraceTimeDifference(base._SessionId, methodName, baseDTO, t1, DateTime.Now.Ticks, "");
            return baseDTO;

        }

        /// <summary>
        /// Loads permission group types. The DTO's ID comes from the PermissionGroupTypeID column,
        /// not from a column named ID.
        /// </summary>
        public PermissionGroupTypeListDTO LoadPermissionGroupTypes()
        {
            var mn = StringUtils.ShortenFullNamespace(MethodBase.GetCurrentMethod().Name);
            var methodName = _ClassName + "." + mn;
            var t1 = DateTime.Now.Ticks;


            PermissionGroupTypeListDTO baseDTO = new PermissionGroupTypeListDTO();
            if (string.IsNullOrEmpty(base._ConnectionString))
            {
                baseDTO.FriendlyMsg = methodName + ": ConnectionString is Missing";
                baseDTO.ErrMsg = methodName + ": ConnectionString is Missing";
                baseDTO.Success = false;
                return baseDTO;
            }

            string SP = _PermissionsSP;
            try
            {
                using (SqlConnection sqlConn = new SqlConnection(base._ConnectionString))
                {
                    // "PERMISSIONGROUPTYPES" selects the group type list from the shared
                    // procedure.
                    SqlParameter prm1 = new SqlParameter("@DataType", (object)"PERMISSIONGROUPTYPES");

                    using (SqlCommand cmd = new SqlCommand(SP, sqlConn))
                    {
                        cmd.CommandTimeout = base._TimeoutSeconds;
                        cmd.CommandType = System.Data.CommandType.StoredProcedure;
                        cmd.Parameters.Add(prm1);

                        SqlDataAdapter da = new SqlDataAdapter(cmd);
                        System.Data.DataSet data = new System.Data.DataSet();
                        da.Fill(data);

                        baseDTO.ResultCount = data.Tables[0].Rows.Count;
                        foreach (DataRow row in data.Tables[0].Rows)
                        {
                            PermissionGroupTypeDTO item = new PermissionGroupTypeDTO();
                            // The source column differs from the DTO property name, so a rename on
                            // either side must be matched here.
                            item.ID = Convert.ToInt32(row["PermissionGroupTypeID"]);
                            item.PermissionGroupTypeName = Convert.ToString(row["PermissionGroupTypeName"]);

                            baseDTO.DTOlist.Add(item);
                        }

                        baseDTO.Success = true;
                    }
                }
            }

            catch (Exception ex)
            {
                var errMsg = "SQL Error from " + methodName + " (" + SP + "): " + ex.Message;

                if (errMsg.ToUpper().Contains("TIMEOUT"))
                    baseDTO.FriendlyMsg = "The SQL Operation Timed out";
                else
                    baseDTO.FriendlyMsg = "A SQL error has occured (" + methodName + ")";

                baseDTO.ErrMsg = errMsg;
                baseDTO.ResultCount = 0;
                baseDTO.Success = false;
                Trace.TraceErrorDAL(base._SessionId, methodName, errMsg, base._ConnectionString, ex, base._UserName);
            }

            Trace.TraceTimeDifference(base._SessionId, methodName, baseDTO, t1, DateTime.Now.Ticks, "");
            return baseDTO;

        }

        /// <summary>
        /// Runs caller-supplied SQL text against a caller-supplied connection string and collects
        /// the table or view names it returns. Only the command timeout comes from this instance.
        /// </summary>
        public ListItemListDTO LoadDataSourceTableViews(string connectionString, string sqlCommand)
        {
            var mn = StringUtils.ShortenFullNamespace(MethodBase.GetCurrentMethod().Name);
            var methodName = _ClassName + "." + mn;
            var t1 = DateTime.Now.Ticks;

            ListItemListDTO baseDTO = new ListItemListDTO();
            // Only the supplied connectionString is checked here. The instance's own connection
            // string plays no part in the query.
            if (string.IsNullOrEmpty(connectionString))
            {
                baseDTO.FriendlyMsg = methodName + ": ConnectionString is Missing";
                baseDTO.ErrMsg = methodName + ": ConnectionString is Missing";
                baseDTO.Success = false;
                return baseDTO;
            }

            // SP holds the raw command text, so error messages embed the full SQL string.
            string SP = sqlCommand;
            try
            {
                using (SqlConnection sqlConn = new SqlConnection(connectionString))
                {
                    using (SqlCommand cmd = new SqlCommand(SP, sqlConn))
                    {
                        cmd.CommandTimeout = base._TimeoutSeconds;
                        // CommandType.Text makes the string run as a SQL batch, not as a procedure
                        // name.
                        cmd.CommandType = System.Data.CommandType.Text;

                        SqlDataAdapter da = new SqlDataAdapter(cmd);
                        System.Data.DataSet data = new System.Data.DataSet();
                        da.Fill(data);

                        // IdValue is a 1-based position counter, not a database key. It advances
                        // for every row, including rows that are dropped later.
                        int cnt = 0;
                        baseDTO.ResultCount = data.Tables[0].Rows.Count;
                        foreach (DataRow row in data.Tables[0].Rows)
                        {
                            ListItemDTO item = new ListItemDTO();
                            cnt++;
                            item.IdValue = cnt;
                            item.TextValue = "";

                            // TABLE_SCHEMA_NAME is used in preference to TABLE_NAME. TABLE_NAME is
                            // read only when the first column is absent, not when it is merely
                            // null.
                            if (row.Table.Columns.Contains("TABLE_SCHEMA_NAME"))
                            {
                                if (!row.IsNull("TABLE_SCHEMA_NAME"))
                                    item.TextValue = Convert.ToString(row["TABLE_SCHEMA_NAME"]);
                            }
                            else if (row.Table.Columns.Contains("TABLE_NAME"))
                            {
                                if (!row.IsNull("TABLE_NAME"))
                                    item.TextValue = Convert.ToString(row["TABLE_NAME"]);
                            }

                            // Rows with no name are skipped, so IdValues can have gaps and the
                            // list can be shorter than ResultCount. For rows "A", null, "C", the
                            // items get IdValues 1 and 3 while ResultCount is 3.
                            if (!string.IsNullOrEmpty(item.TextValue))
                            {
                                baseDTO.DTOlist.Add(item);
                            }
                        }

                        baseDTO.Success = true;
                    }
                }
            }

            catch (Exception ex)
            {
                var errMsg = "SQL Error from " + methodName + " (" + SP + "): " + ex.Message;

                if (errMsg.ToUpper().Contains("TIMEOUT"))
                    baseDTO.FriendlyMsg = "The SQL Operation Timed out";
                else
                    baseDTO.FriendlyMsg = "A SQL error has occured (" + methodName + ")";

                Trace.TraceErrorDAL(base._SessionId, methodName, errMsg, base._ConnectionString, ex, base._UserName);

                baseDTO.ErrMsg = errMsg;
                baseDTO.ResultCount = 0;
                baseDTO.Success = false;
            }

            Trace.TraceTimeDifference(base._SessionId, methodName, baseDTO, t1, DateTime.Now.Ticks, "");
            return baseDTO;

        }

        /// <summary>
        /// Runs caller-supplied SQL on a caller-supplied connection and returns one item per row,
        /// holding the COLUMN_NAME value.
        /// </summary>
        public ListItemListDTO LoadDataSourceColumns(string connectionString, string sqlCommand)
        {
            var mn = StringUtils.ShortenFullNamespace(MethodBase.GetCurrentMethod().Name);
            var methodName = _ClassName + "." + mn;
            var t1 = DateTime.Now.Ticks;


            ListItemListDTO baseDTO = new ListItemListDTO();
            if (string.IsNullOrEmpty(connectionString))
            {
                baseDTO.FriendlyMsg = methodName + ": ConnectionString is Missing";
                baseDTO.ErrMsg = methodName + ": ConnectionString is Missing";
                baseDTO.Success = false;
                return baseDTO;
            }

            string SP = sqlCommand;
            try
            {
                using (SqlConnection sqlConn = new SqlConnection(connectionString))
                {
                    using (SqlCommand cmd = new SqlCommand(SP, sqlConn))
                    {
                        cmd.CommandTimeout = base._TimeoutSeconds;
                        cmd.CommandType = System.Data.CommandType.Text;

                        SqlDataAdapter da = new SqlDataAdapter(cmd);
                        System.Data.DataSet data = new System.Data.DataSet();
                        da.Fill(data);

                        int cnt = 0;
                        baseDTO.ResultCount = data.Tables[0].Rows.Count;
                        foreach (DataRow row in data.Tables[0].Rows)
                        {
                            ListItemDTO item = new ListItemDTO();
                            cnt++;
                            // Every row is added, even with empty text. IdValues therefore run
                            // 1..n without gaps, and the list count equals ResultCount.
                            item.IdValue = cnt;
                            item.TextValue = "";

                            // If the result lacks a COLUMN_NAME column, every item keeps an empty
                            // TextValue, and the call still reports success.
                            if (row.Table.Columns.Contains("COLUMN_NAME"))
                            {
                                if (!row.IsNull("COLUMN_NAME"))
                                    item.TextValue = Convert.ToString(row["COLUMN_NAME"]);
                            }

                            baseDTO.DTOlist.Add(item);
                        }

                        baseDTO.Success = true;
                    }
                }
            }

            catch (Exception ex)
            {
                var errMsg = "SQL Error from " + methodName + " (" + SP + "): " + ex.Message;

                if (errMsg.ToUpper().Contains("TIMEOUT"))
                    baseDTO.FriendlyMsg = "The SQL Operation Timed out";
                else
                    baseDTO.FriendlyMsg = "A SQL error has occured (" + methodName + ")";

                Trace.TraceErrorDAL(base._SessionId, methodName, errMsg, base._ConnectionString, ex, base._UserName);

                baseDTO.ErrMsg = errMsg;
                baseDTO.ResultCount = 0;
                baseDTO.Success = false;
            }

            Trace.TraceTimeDifference(base._SessionId, methodName, baseDTO, t1, DateTime.Now.Ticks, "");
            return baseDTO;

        }


        /// <summary>
        /// Fetches stored SQL text by type through the select procedure. The return value has three
        /// forms: the text itself, "" when there is no connection string or no row, and "ERROR: "
        /// plus the message when an exception occurs. Callers must tell these apart.
        /// </summary>
        public string GetSqlCommand(string typeOfSql, int selectId = 0, string selectRef = "")
        {
            var mn = StringUtils.ShortenFullNamespace(MethodBase.GetCurrentMethod().Name);
            var methodName = _ClassName + "." + mn;
            var t1 = DateTime.Now.Ticks;
            // Starts empty, so the early return and a null scalar both yield "".
            string SQLstring = "";

            if (string.IsNullOrEmpty(_ConnectionString))
            {
                return SQLstring;
            }

            string SP = _SelectMaintDataSP;
            try
            {
                using (SqlConnection sqlConn = new SqlConnection(_ConnectionString))
                {
                    // Opened explicitly, because ExecuteScalar needs an open connection.
                    sqlConn.Open();

                    SqlParameter prm0 = new SqlParameter("@DataType", (object)typeOfSql);
                    // The defaults of 0 and "" are sent as real parameter values, not omitted, so
                    // the procedure always receives all three parameters.
                    SqlParameter prm2 = new SqlParameter("@SelectID", (object)selectId);
                    SqlParameter prm3 = new SqlParameter("@SelectRef", (object)selectRef);

                    using (SqlCommand cmd = new SqlCommand(SP, sqlConn))
                    {
                        cmd.CommandTimeout = base._TimeoutSeconds;
                        cmd.CommandType = System.Data.CommandType.StoredProcedure;
                        cmd.Parameters.Add(prm0);
                        cmd.Parameters.Add(prm2);
                        cmd.Parameters.Add(prm3);

                        object rdr = cmd.ExecuteScalar();
                        if (rdr != null)
                        {
                            // Convert.ToString maps a DBNull scalar to "", which matches the
                            // no-row result.
                            SQLstring = Convert.ToString(rdr);
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                var errMsg = "SQL Error from " + methodName + " (" + SP + "): " + ex.Message;
                Trace.TraceErrorDAL(base._SessionId, methodName, errMsg, base._ConnectionString, ex, base._UserName);
                // An error is signalled inside the returned string rather than by an exception, so
                // this method never throws to its caller for SQL failures.
                SQLstring = "ERROR: " + errMsg;
            }

            return SQLstring;

        }
        /// <summary>
        /// Works in two steps. GetSqlCommand looks up stored SQL text by name using its default
        /// select id and ref, and that text then runs against the same connection string. Each
        /// DataValue cell becomes a list item.
        /// </summary>
        public ListItemListDTO LoadSqlCommandData(string sqlCommandName)
        {
            var mn = StringUtils.ShortenFullNamespace(MethodBase.GetCurrentMethod().Name);
            var methodName = _ClassName + "." + mn;
            var t1 = DateTime.Now.Ticks;

            ListItemListDTO baseDTO = new ListItemListDTO();
            if (string.IsNullOrEmpty(_ConnectionString))
            {
                baseDTO.FriendlyMsg = methodName + ": ConnectionString is Missing";
                baseDTO.ErrMsg = methodName + ": ConnectionString is Missing";
                baseDTO.Success = false;
                return baseDTO;
            }

            // The returned text is run as-is. If it is empty or carries the "ERROR: " prefix, the
            // query fails and the catch below reports the failure with that text in errMsg.
            string SQLstring = GetSqlCommand(sqlCommandName);

            try
            {
                using (SqlConnection sqlConn = new SqlConnection(_ConnectionString))
                {

                    using (SqlCommand cmd = new SqlCommand(SQLstring, sqlConn))
                    {
                        cmd.CommandTimeout = _TimeoutSeconds;
                        cmd.CommandType = System.Data.CommandType.Text;

                        SqlDataAdapter da = new SqlDataAdapter(cmd);
                        System.Data.DataSet data = new System.Data.DataSet();
                        da.Fill(data);

                        int cnt = 0;
                        baseDTO.ResultCount = data.Tables[0].Rows.Count;
                        foreach (DataRow row in data.Tables[0].Rows)
                        {
                            // The column check gives the same answer for every row. When DataValue
                            // is missing, the list stays empty while ResultCount still holds the
                            // row count, and Success is still true.
                            if (row.Table.Columns.Contains("DataValue"))
                            {
                                ListItemDTO item = new ListItemDTO();
                                cnt++;
                                // IdValue is a 1-based running position over the added rows, not a
                                // key from the data.
                                item.IdValue = cnt;
                                item.TextValue = "";
                                if (!row.IsNull("DataValue"))
                                    item.TextValue = Convert.ToString(row["DataValue"]);
                                baseDTO.DTOlist.Add(item);
                            }
                        }
                        baseDTO.Success = true;
                    }
                }
            }

            catch (Exception ex)
            {
                // The message embeds the SQL text itself instead of a procedure name, because no
                // procedure name is involved here.
                var errMsg = "SQL Error from " + methodName + " (" + SQLstring + "): " + ex.Message;

                if (errMsg.ToUpper().Contains("TIMEOUT"))
                    baseDTO.FriendlyMsg = "The SQL Operation Timed out";
                else
                    baseDTO.FriendlyMsg = "A SQL error has occured (" + methodName + ")";

                Trace.TraceErrorDAL(base._SessionId, methodName, errMsg, base._ConnectionString, ex, base._UserName);

                baseDTO.ErrMsg = errMsg;
                baseDTO.ResultCount = 0;
                baseDTO.Success = false;
            }

            Trace.TraceTimeDifference(base._SessionId, methodName, baseDTO, t1, DateTime.Now.Ticks, "");
            return baseDTO;
        }

        /// <summary>
        /// Casts the int to ControlKindType and returns its member name. An int that matches no
        /// member comes back as its decimal digits instead of throwing.
        /// </summary>
        private string TransformControlKindId(int controlKindId)
        {
            return ((ControlKindType)controlKindId).ToString();
        }

        /// <summary>
        /// Returns the trailing number after the last underscore in a control name, or 0. For
        /// example, "a_b_7" gives 7, while "txt_", "txt" and null all give 0.
        /// </summary>
        private int ExtractNameSeq(string controlName)
        {
            int nameSeq = 0;
            if (!string.IsNullOrEmpty(controlName) && controlName.Contains("_"))
            {
                // Split yields at least two parts here because an underscore is present, so
                // arr.Length - 1 always points to the text after the last underscore.
                var arr = controlName.Split('_');
                var seq = arr[arr.Length - 1];
                // Convert.ToInt32 runs only after Is_Numeric accepts the text. If Is_Numeric
                // accepts something Convert.ToInt32 cannot parse, the exception reaches the
                // caller, because this method has no catch.
                if(!string.IsNullOrEmpty(seq) && seq.Is_Numeric())
                {
                    nameSeq = Convert.ToInt32(seq);
                }
            }

            return nameSeq;

        }

    }

}
