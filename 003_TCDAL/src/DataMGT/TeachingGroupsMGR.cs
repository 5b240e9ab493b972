/*
 * Reads and writes teaching-group data in SQL Server through ADO.NET. Each read binds a few values
 * to a stored procedure or a parameterised query, fills a DataSet and maps the rows of the first
 * table into TeachingGroupDTO, StudentDTO or StaffDTO objects. Most writes open the connection
 * themselves and turn one scalar status code into Success and messages. The mode loaders all pass
 * through LoadGroupsForMode, which normalises the mode string before the private loader runs the
 * one shared procedure. Shared state is limited to static strings holding the class name and
 * procedure names, plus base-class settings such as the connection string and timeout.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.Diagnostics;
using TC.DAL.DataMGT.DTO;
using TC.DAL.Utils;
using static TC.DALHelpers.MGRHelper;

namespace TC.DAL.DataMGT
{
    /// <summary>
    /// Data-access manager for teaching groups, their students, assigned staff and averages. Every
    /// public method returns a DTO instead of throwing: Success, FriendlyMsg (for display) and
    /// ErrMsg (for the trace) carry the outcome, and each call opens and disposes its own
    /// connection.
    /// </summary>
    public class TeachingGroupsMGR : BaseMGR
    {
        #region Constructors

        /// <summary>
        /// Constructor (using Session)
        /// </summary>
        /// <param name="sessionParams">Session Params</param>
        public TeachingGroupsMGR(SessionParams sessionParams) : base(sessionParams)
        {
            // The constructor rejects an empty connection string, so the per-method checks below
            // only matter if _ConnectionString is changed after construction.
            if (string.IsNullOrEmpty(_ConnectionString)) { throw new Exception("Missing Connection String"); }
        }
        #endregion

        #region Public methods        

        /// <summary>
        /// Load Group For ID
        /// </summary>
        /// <param name="selectedYear">Academic Year</param>
        /// <param name="groupID">Group ID</param>
        /// <returns>TeachingGroupDTO</returns>
        public TeachingGroupDTO LoadGroupForID(string selectedYear, int groupID)
        {
            // Each method builds "ClassName.MethodName" for its messages and traces. The start
            // ticks feed the timing trace written just before the method returns.
            string thisMethodName = StringUtils.ShortenFullNamespace(System.Reflection.MethodBase.GetCurrentMethod().Name);
            string thisFnName = _ClassName + "." + thisMethodName;
            // DateTime.Now.Ticks counts 100-nanosecond intervals of local time. The same clock is
            // read again when TraceTimeDifference is called at the end, so the traced duration
            // covers validation, the query and the row mapping together, not just the database
            // round trip.
            long startTicks = DateTime.Now.Ticks;

            // Every exit from this method sets Success explicitly, so the DTO's own default for it
            // is never relied on. The other fields keep whatever defaults TeachingGroupDTO gives
            // them unless the mapping loop overwrites them.
            TeachingGroupDTO dto = new TeachingGroupDTO();

            // If this guard fires, the method returns before the try block. Neither TraceErrorDAL
            // nor the timing trace runs, so the failure leaves no trace entry and only the DTO
            // messages report it.
            if (string.IsNullOrEmpty(_ConnectionString))
            {
                // Both messages start with thisFnName, so even the text meant for display shows
                // the class and method name, followed by ': ConnectionString is Missing'.
                dto.FriendlyMsg = thisFnName + ": ConnectionString is Missing";
                dto.ErrMsg = thisFnName + ": ConnectionString is Missing";
                dto.Success = false;
                return dto;
            }

            // A zero or negative ID is rejected before any database call. Success stays false and
            // both messages name the method.
            if (groupID <= 0)
            {
                dto.FriendlyMsg = thisFnName + ": Group ID is Missing";
                dto.ErrMsg = thisFnName + ": Group ID is Missing";
                dto.Success = false;
                return dto;
            }

            // thisSP is declared outside the try so that the catch block can still read it and put
            // the procedure name into errMsg.
            string thisSP = _SelectGroupForIDSP;
            try
            {
                // The connection is disposed when this using block exits. If Fill or the mapping
                // throws, that disposal runs before the catch body does, so the catch never works
                // with an open connection.
                using (SqlConnection connection = new SqlConnection(_ConnectionString))
                {
                    // selectedYear is never sent to the procedure and appears only in the trace
                    // text.
                    SqlParameter parGroupID = new SqlParameter("@GroupID", groupID);

                    using (SqlCommand command = new SqlCommand(thisSP, connection))
                    {
                        // CommandTimeout is in seconds and comes from the base class. A value of 0
                        // would let SqlCommand wait without limit, and a slow query would then
                        // never reach the timeout branch of the catch.
                        command.CommandTimeout = _TimeoutSeconds;
                        // With CommandType.StoredProcedure, thisSP is taken as a procedure name
                        // and SqlClient binds each SqlParameter by its name. The order of the
                        // Parameters.Add calls therefore does not have to match the order in which
                        // the procedure declares them.
                        command.CommandType = CommandType.StoredProcedure;
                        command.Parameters.Add(parGroupID);

                        // Fill opens the connection itself when it finds it closed and closes it
                        // again afterwards. That is why the read methods in this class never call
                        // connection.Open, while the write methods, which use ExecuteScalar, do.
                        SqlDataAdapter adapter = new SqlDataAdapter(command);
                        // Fill adds one DataTable for each result set, and only Tables[0] is read,
                        // so any extra result sets are ignored. A procedure that returns no result
                        // set leaves Tables empty. The index then throws and the catch reports it
                        // as a SQL error.
                        DataSet ds = new DataSet();

                        // the dataadapter opens the connection and fills the architect table
                        //
                        adapter.Fill(ds);
                        // ResultCount holds the raw row count from the procedure, even though only
                        // the first row is mapped below.
                        dto.ResultCount = ds.Tables[0].Rows.Count;

                        if (dto.ResultCount > 0)
                        {
                            // Columns are read by name, so the procedure must return every column
                            // used below. A missing column makes the DataRow indexer throw
                            // ArgumentException, which ends in the catch with the generic SQL
                            // error message.
                            foreach (DataRow row in ds.Tables[0].Rows)
                            {
                                // StaffTeachingGroupID is -1 because this lookup is not made for a
                                // staff member. Other missing IDs also use -1 and missing strings
                                // use "", so callers never see DBNull or null.
                                dto.StaffTeachingGroupID = -1;
                                // ID has no DBNull check. Convert.ToInt32 on DBNull.Value throws
                                // InvalidCastException, so a row without an ID fails the whole
                                // call through the catch instead of yielding -1.
                                dto.GroupID = Convert.ToInt32(row["ID"]);
                                dto.GroupCode = "";
                                if (!Convert.IsDBNull(row["OGP_GroupCode"])) { dto.GroupCode = Convert.ToString(row["OGP_GroupCode"]); }
                                
                                dto.GroupTitle = "";
                                if (!Convert.IsDBNull(row["OGP_GroupTitle"])) { dto.GroupTitle = Convert.ToString(row["OGP_GroupTitle"]); }
                                
                                dto.CourseID = -1;
                                // CourseID is null-checked here, so a group with no course loads
                                // with CourseID -1. The staff and type loaders convert the same
                                // field directly.
                                if (!Convert.IsDBNull(row["CourseID"])) { dto.CourseID = Convert.ToInt32(row["CourseID"]); }

                                dto.CourseCode = "";
                                if (!Convert.IsDBNull(row["CourseCode"])) { dto.CourseCode = Convert.ToString(row["CourseCode"]); }

                                dto.CourseTitle = "";
                                if (!Convert.IsDBNull(row["CourseTitle"])) { dto.CourseTitle = Convert.ToString(row["CourseTitle"]); }

                                dto.GroupTypeProduct = "";
                                // GroupTypeProduct is filled from OGP_TypeCode here, from
                                // TeachingGroupType in the staff and type loaders, and from
                                // TypeCode in the mode loader. The same DTO field therefore takes
                                // its value from three differently named columns depending on the
                                // caller.
                                if (!Convert.IsDBNull(row["OGP_TypeCode"])) { dto.GroupTypeProduct = Convert.ToString(row["OGP_TypeCode"]); }

                                dto.RecordStatus = "";
                                if (!Convert.IsDBNull(row["RecordStatus"])) { dto.RecordStatus = Convert.ToString(row["RecordStatus"]); }

                                dto.GroupOwnerStaffID = -1;
                                // Owner_StaffID feeds GroupOwnerStaffID here. The staff and type
                                // loaders read the same field from a column called
                                // GroupOwnerStaffID. In both cases -1 means the row carried no
                                // owner.
                                if (!Convert.IsDBNull(row["Owner_StaffID"])) { dto.GroupOwnerStaffID = Convert.ToInt32(row["Owner_StaffID"]); }

                                dto.DepartmentIdList = "";
                                // DepartmentIDs arrives as one string and is stored unsplit in
                                // DepartmentIdList, so callers receive whatever delimited form the
                                // procedure produces and must split it themselves.
                                if (!Convert.IsDBNull(row["DepartmentIDs"])) { dto.DepartmentIdList = Convert.ToString(row["DepartmentIDs"]); }


                                // Success is set inside the loop after every field has converted,
                                // so it becomes true only when the first row was mapped without an
                                // exception.
                                dto.Success = true;

                                // Only the first row is used. If the procedure returns more than
                                // one row, the rest are ignored.
                                break;  // Only 1 Row
                            }
                        }
                        else
                        {
                            // No rows gives Success = false with a "not found" message. This
                            // differs from LoadGroupForCode, which leaves Success false but sets
                            // no message.
                            dto.Success = false;
                            // Chained assignment gives both messages the same text. For groupID 42
                            // both read 'GroupID (42) not found'. ResultCount is already 0 on this
                            // path because no rows came back.
                            dto.FriendlyMsg = dto.ErrMsg = string.Format("GroupID ({0}) not found", groupID);
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // errMsg joins thisFnName, the procedure name or SQL text in brackets, and the
                // exception message. The same string is written to the trace and stored in ErrMsg,
                // so both show identical detail.
                string errMsg = "SQL Error from " + thisFnName + " (" + thisSP + "): " + ex.Message;

                // A timeout is detected by searching the exception text for "TIMEOUT", so the
                // friendly message depends on the provider's wording. Any other failure gets a
                // generic message that names the method.
                if (errMsg.ToUpper().Contains("TIMEOUT"))
                {
                    dto.FriendlyMsg = "The SQL Operation Timed out";
                }
                else
                {
                    // The generic text names the method, and the same name is passed to
                    // TraceErrorDAL. A displayed error can therefore be matched to its trace entry
                    // while the exception text itself stays out of FriendlyMsg.
                    dto.FriendlyMsg = "A SQL error has occured (" + thisFnName + ")";
                }

                // The full error text, including the procedure name or SQL text, goes only to the
                // trace and ErrMsg, not to FriendlyMsg.
                Utils.Trace.TraceErrorDAL(_SessionId, thisFnName, errMsg, _ConnectionString, ex, _UserName);
                // ErrMsg is overwritten here, replacing anything set earlier in the try, so after
                // any exception it holds the full SQL error text.
                dto.ErrMsg = errMsg;
                // ResultCount is reset so a partly filled DTO is not read as a valid result after
                // an exception.
                dto.ResultCount = 0;
                dto.Success = false;
            }

            // string.Format writes an empty string for a null argument. A null selectedYear with
            // groupID 42 shows as 'Year= GroupID=42' in the trace rather than throwing.
            string functionParams = string.Format("Year={0} GroupID={1}", selectedYear, groupID);
            // The timing trace runs on both success and failure. The early-return paths above skip
            // it.
            Utils.Trace.TraceTimeDifference(_SessionId, thisFnName, dto, startTicks, DateTime.Now.Ticks, functionParams);

            return dto;
        }


        /// <summary>
        /// Load Group For Code
        /// </summary>
        /// <param name="selectedYear">Academic Year</param>
        /// <param name="groupCode">Group Code</param>
        /// <returns>TeachingGroupDTO</returns>
        public TeachingGroupDTO LoadGroupForCode(string selectedYear, string groupCode)
        {
            // GetCurrentMethod().Name yields the simple name LoadGroupForCode before
            // ShortenFullNamespace is applied, and that name is combined with _ClassName. The
            // naming, timing and connection-string steps are the same as in LoadGroupForID.
            string thisMethodName = StringUtils.ShortenFullNamespace(System.Reflection.MethodBase.GetCurrentMethod().Name);
            string thisFnName = _ClassName + "." + thisMethodName;
            long startTicks = DateTime.Now.Ticks;

            TeachingGroupDTO dto = new TeachingGroupDTO();

            if (string.IsNullOrEmpty(_ConnectionString))
            {
                dto.FriendlyMsg = thisFnName + ": ConnectionString is Missing";
                dto.ErrMsg = thisFnName + ": ConnectionString is Missing";
                dto.Success = false;
                return dto;
            }

            // IsNullOrEmpty rejects only null and '', so a code made of spaces passes and is sent
            // to the query unchanged. selectedYear is not checked at all. A null year leaves
            // @AcademicYearID without a value, which SqlClient reports for a Text command as a
            // parameter that was not supplied, ending in the catch.
            if (string.IsNullOrEmpty(groupCode))
            {
                dto.FriendlyMsg = thisFnName + ": Group Code is Missing";
                dto.ErrMsg = thisFnName + ": Group Code is Missing";
                dto.Success = false;
                return dto;
            }

            // This is inline parameterised SQL, not a stored procedure, but it still goes in
            // thisSP so error messages show the statement text. The group code and academic year
            // are bound as parameters, not concatenated.
            string thisSP = "SELECT ID, OGP_GroupCode, OGP_GroupTitle, OGP_TypeCode, RecordStatus  FROM OGP_Group WHERE AcademicYearID = @AcademicYearID AND OGP_GroupCode = @GroupCode";
            try
            {
                using (SqlConnection connection = new SqlConnection(_ConnectionString))
                {
                    // selectedYear is sent as a string. SQL Server converts it to AcademicYearID's
                    // column type when it runs, so a value that cannot convert raises an error and
                    // lands in the catch.
                    SqlParameter parAcademicYear = new SqlParameter("@AcademicYearID", selectedYear);
                    // SqlParameter(name, value) infers the SQL type from the .NET value, so both
                    // values go as nvarchar strings. SQL Server then compares them with the
                    // columns using its own conversion and collation rules.
                    SqlParameter parGroupCode = new SqlParameter("@GroupCode", groupCode);

                    using (SqlCommand command = new SqlCommand(thisSP, connection))
                    {
                        command.CommandTimeout = _TimeoutSeconds;
                        // CommandType.Text runs thisSP as a parameterised batch. That is why the
                        // full statement text, not a procedure name, appears in errMsg when this
                        // method fails.
                        command.CommandType = CommandType.Text;
                        command.Parameters.Add(parAcademicYear);
                        command.Parameters.Add(parGroupCode);

                        SqlDataAdapter adapter = new SqlDataAdapter(command);
                        var ds = new DataSet();

                        // the dataadapter opens the connection and fills the architect table
                        //
                        adapter.Fill(ds);
                        // If no row matches, Success stays false with empty messages and
                        // ResultCount is 0. Callers must check ResultCount, not just the messages.
                        dto.ResultCount = ds.Tables[0].Rows.Count;

                        // The statement has no ORDER BY. When several rows share the code in one
                        // year, SQL Server decides which one arrives first, and that row is the
                        // one kept.
                        foreach (DataRow row in ds.Tables[0].Rows)
                        {
                            dto.StaffTeachingGroupID = -1;
                            // Only the five columns in the SELECT list are read. Asking the row
                            // for any other column, such as CourseID, would throw, because the
                            // query does not return it.
                            dto.GroupID = Convert.ToInt32(row["ID"]);
                            dto.GroupCode = "";
                            if (!Convert.IsDBNull(row["OGP_GroupCode"])) { dto.GroupCode = Convert.ToString(row["OGP_GroupCode"]); }

                            dto.GroupTitle = "";
                            if (!Convert.IsDBNull(row["OGP_GroupTitle"])) { dto.GroupTitle = Convert.ToString(row["OGP_GroupTitle"]); }

                            dto.GroupTypeProduct = "";
                            if (!Convert.IsDBNull(row["OGP_TypeCode"])) { dto.GroupTypeProduct = Convert.ToString(row["OGP_TypeCode"]); }

                            dto.RecordStatus = "";
                            if (!Convert.IsDBNull(row["RecordStatus"])) { dto.RecordStatus = Convert.ToString(row["RecordStatus"]); }

                            dto.Success = true;
                            // The first matching row wins. Course, owner and department fields
                            // keep their DTO defaults because this query does not select them.
                            break;  // Only 1 Row
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                string errMsg = "SQL Error from " + thisFnName + " (" + thisSP + "): " + ex.Message;

                if (errMsg.ToUpper().Contains("TIMEOUT"))
                {
                    dto.FriendlyMsg = "The SQL Operation Timed out";
                }
                else
                {
                    dto.FriendlyMsg = "A SQL error has occured (" + thisFnName + ")";
                }

                Utils.Trace.TraceErrorDAL(_SessionId, thisFnName, errMsg, _ConnectionString, ex, _UserName);
                dto.ErrMsg = errMsg;
                dto.ResultCount = 0;
                dto.Success = false;
            }

            // An empty string is passed as the parameter text, so the timing entry for this method
            // records neither the year nor the code searched for.
            Utils.Trace.TraceTimeDifference(_SessionId, thisFnName, dto, startTicks, DateTime.Now.Ticks, "");

            return dto;
        }


        /// <summary>
        /// Load Groups For Code
        /// </summary>
        /// <param name="selectedYear">Academic Year</param>
        /// <param name="groupCode">Group Code</param>
        /// <returns>TeachingGroupListDTO</returns>
        public TeachingGroupListDTO LoadGroupsForCode(string selectedYear, string groupCode)
        {
            // The query shape is the same as in LoadGroupForCode, but every matching row is kept.
            // Each becomes its own TeachingGroupDTO in DTOlist, so duplicate codes within one year
            // all show up.
            string thisMethodName = StringUtils.ShortenFullNamespace(System.Reflection.MethodBase.GetCurrentMethod().Name);
            string thisFnName = _ClassName + "." + thisMethodName;
            long startTicks = DateTime.Now.Ticks;

            TeachingGroupListDTO dto = new TeachingGroupListDTO();

            if (string.IsNullOrEmpty(_ConnectionString))
            {
                dto.FriendlyMsg = thisFnName + ": ConnectionString is Missing";
                dto.ErrMsg = thisFnName + ": ConnectionString is Missing";
                dto.Success = false;
                return dto;
            }

            if (string.IsNullOrEmpty(groupCode))
            {
                dto.FriendlyMsg = thisFnName + ": Group Code is Missing";
                dto.ErrMsg = thisFnName + ": Group Code is Missing";
                dto.Success = false;
                return dto;
            }

            // SELECT * is used, but only ID and four named columns are read below, so extra
            // columns are harmless. A renamed column would throw inside the loop and be caught as
            // a SQL error.
            string thisSP = @"SELECT * FROM OGP_Group WHERE OGP_GroupCode = @GroupCode AND AcademicYearID = @AcademicYearID ";
            try
            {
                using (SqlConnection connection = new SqlConnection(_ConnectionString))
                {
                    // The parameters are added year first although the WHERE clause names the code
                    // first. In a Text command SqlClient matches @-parameters by name, so the
                    // order here does not matter.
                    SqlParameter parAcademicYear = new SqlParameter("@AcademicYearID", selectedYear);
                    SqlParameter parGroupCode = new SqlParameter("@GroupCode", groupCode);

                    using (SqlCommand command = new SqlCommand(thisSP, connection))
                    {
                        command.CommandTimeout = _TimeoutSeconds;
                        command.CommandType = CommandType.Text;
                        command.Parameters.Add(parAcademicYear);
                        command.Parameters.Add(parGroupCode);

                        SqlDataAdapter adapter = new SqlDataAdapter(command);
                        var ds = new DataSet();

                        // the dataadapter opens the connection and fills the architect table
                        //
                        adapter.Fill(ds);
                        // Unlike the single-group load, an empty result here leaves Success false
                        // even though nothing failed. Success is set only on each child DTO.
                        dto.ResultCount = ds.Tables[0].Rows.Count;

                        // A fresh TeachingGroupDTO is created for each row, so no value carries
                        // over from one group to the next. An empty result leaves DTOlist empty.
                        foreach (DataRow row in ds.Tables[0].Rows)
                        {
                            var tgDTO = new TeachingGroupDTO();
                            tgDTO.StaffTeachingGroupID = -1;
                            // ID comes from the table's own column, as in the single-code lookup.
                            // The procedure-based loaders read a column named TeachingGroupID for
                            // the same DTO field.
                            tgDTO.GroupID = Convert.ToInt32(row["ID"]);
                            tgDTO.GroupCode = "";
                            if (!Convert.IsDBNull(row["OGP_GroupCode"])) { tgDTO.GroupCode = Convert.ToString(row["OGP_GroupCode"]); }

                            tgDTO.GroupTitle = "";
                            if (!Convert.IsDBNull(row["OGP_GroupTitle"])) { tgDTO.GroupTitle = Convert.ToString(row["OGP_GroupTitle"]); }

                            tgDTO.GroupTypeProduct = "";
                            if (!Convert.IsDBNull(row["OGP_TypeCode"])) { tgDTO.GroupTypeProduct = Convert.ToString(row["OGP_TypeCode"]); }

                            tgDTO.RecordStatus = "";
                            if (!Convert.IsDBNull(row["RecordStatus"])) { tgDTO.RecordStatus = Convert.ToString(row["RecordStatus"]); }

                            tgDTO.Success = true;
                            // Each child DTO is marked successful on its own. The list DTO's own
                            // Success flag is never set true on this path.
                            dto.DTOlist.Add(tgDTO);
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // When this catch runs after some rows were mapped, those DTOs stay in DTOlist.
                // ResultCount is reset to 0 and ErrMsg is set, so those two, not the list, show
                // that the call failed.
                string errMsg = "SQL Error from " + thisFnName + " (" + thisSP + "): " + ex.Message;

                if (errMsg.ToUpper().Contains("TIMEOUT"))
                {
                    dto.FriendlyMsg = "The SQL Operation Timed out";
                }
                else
                {
                    dto.FriendlyMsg = "A SQL error has occured (" + thisFnName + ")";
                }

                Utils.Trace.TraceErrorDAL(_SessionId, thisFnName, errMsg, _ConnectionString, ex, _UserName);
                dto.ErrMsg = errMsg;
                dto.ResultCount = 0;
                dto.Success = false;
            }

            // As in the single-code lookup, the timing trace gets no parameter text, so the code
            // and year searched for are not recorded.
            Utils.Trace.TraceTimeDifference(_SessionId, thisFnName, dto, startTicks, DateTime.Now.Ticks, "");

            return dto;
        }


        /// <summary>
        /// Loads all groups of one type for a year, then keeps only those whose RecordStatus
        /// matches the requested sources. With both flags false the list is always empty, yet
        /// Success is still true.
        /// </summary>
        public TeachingGroupListDTO LoadGroupsAllForProduct(string selectedYear, string product, bool includeImported = true, bool includeAdhoc = true)
        {
            string thisMethodName = StringUtils.ShortenFullNamespace(System.Reflection.MethodBase.GetCurrentMethod().Name);
            string thisFnName = _ClassName + "." + thisMethodName;
            long startTicks = DateTime.Now.Ticks;

            TeachingGroupListDTO dto = new TeachingGroupListDTO();

            if (string.IsNullOrEmpty(_ConnectionString))
            {
                dto.FriendlyMsg = thisFnName + ": ConnectionString is Missing";
                dto.ErrMsg = thisFnName + ": ConnectionString is Missing";
                dto.Success = false;
                return dto;
            }

            // ResultCount is the count before filtering, so it can be larger than DTOlist.Count.
            string thisSP = _SelectAllGroupsForTypeSP;
            try
            {
                using (SqlConnection connection = new SqlConnection(_ConnectionString))
                {
                    // product is sent as @TeachingGroupType, and no guard checks it. A null
                    // product leaves the parameter value null, so the parameter is not sent and
                    // the procedure's own handling decides the outcome.
                    SqlParameter parAcademicYear = new SqlParameter("@AcademicYearID", selectedYear);
                    SqlParameter parType = new SqlParameter("@TeachingGroupType", product);

                    using (SqlCommand command = new SqlCommand(thisSP, connection))
                    {
                        command.CommandTimeout = _TimeoutSeconds;
                        command.CommandType = CommandType.StoredProcedure;
                        command.Parameters.Add(parAcademicYear);
                        command.Parameters.Add(parType);

                        SqlDataAdapter adapter = new SqlDataAdapter(command);
                        DataSet ds = new DataSet();

                        // the dataadapter opens the connection and fills the architect table
                        //
                        adapter.Fill(ds);
                        dto.ResultCount = ds.Tables[0].Rows.Count;

                        // Every row is fully mapped before the source filter below runs. A row
                        // that the filter would drop can therefore still fail the whole call if
                        // one of its conversions throws.
                        foreach (DataRow row in ds.Tables[0].Rows)
                        {
                            TeachingGroupDTO teachingGroupDTO = new TeachingGroupDTO();
                            teachingGroupDTO.StaffTeachingGroupID = -1;
                            // TeachingGroupID is this procedure's group key column. No column
                            // named ID is read here, unlike the inline-SQL lookups.
                            teachingGroupDTO.GroupID = Convert.ToInt32(row["TeachingGroupID"]);
                            // CourseID is converted without a DBNull check, so a group with no
                            // course makes Convert throw. The whole load then fails through the
                            // catch.
                            teachingGroupDTO.CourseID = Convert.ToInt32(row["CourseID"]);
                            teachingGroupDTO.CourseCode = "";
                            if (!Convert.IsDBNull(row["CourseCode"])) { teachingGroupDTO.CourseCode = Convert.ToString(row["CourseCode"]); }

                            teachingGroupDTO.GroupCode = "";
                            if (!Convert.IsDBNull(row["TeachingGroupCode"])) { teachingGroupDTO.GroupCode = Convert.ToString(row["TeachingGroupCode"]); }

                            teachingGroupDTO.GroupTitle = "";
                            if (!Convert.IsDBNull(row["TeachingGroupTitle"])) { teachingGroupDTO.GroupTitle = Convert.ToString(row["TeachingGroupTitle"]); }

                            teachingGroupDTO.GroupTypeProduct = "";
                            if (!Convert.IsDBNull(row["TeachingGroupType"])) { teachingGroupDTO.GroupTypeProduct = Convert.ToString(row["TeachingGroupType"]); }

                            teachingGroupDTO.RecordStatus = "";
                            if (!Convert.IsDBNull(row["RecordStatus"])) { teachingGroupDTO.RecordStatus = Convert.ToString(row["RecordStatus"]); }

                            teachingGroupDTO.GroupOwnerStaffID = -1;
                            if (!Convert.IsDBNull(row["GroupOwnerStaffID"])) { teachingGroupDTO.GroupOwnerStaffID = Convert.ToInt32(row["GroupOwnerStaffID"]); }

                            // Keep Selected Product Source
                            if (includeImported && teachingGroupDTO.RecordStatus.ToUpper().Contains("IMPORT"))
                            {
                                // The test is a case-insensitive substring match, so statuses such
                                // as 'Imported' or 'IMPORT' pass. A status containing both IMPORT
                                // and ADHOC is added once, by this first branch, because the
                                // second test is an else-if and is skipped.
                                dto.DTOlist.Add(teachingGroupDTO);
                            }
                            else if (includeAdhoc && teachingGroupDTO.RecordStatus.ToUpper().Contains("ADHOC"))
                            {
                                // A row whose status contains neither word, including an empty
                                // status, is dropped even when both flags are true. With
                                // includeImported false, an 'Imported' row reaches this test and
                                // is kept only if its status also contains ADHOC.
                                dto.DTOlist.Add(teachingGroupDTO);
                            }
                        }
                        // Success is set after the loop, so an empty result, or a list emptied
                        // entirely by the filter, still reports true.
                        dto.Success = true;
                    }
                }
            }
            catch (Exception ex)
            {
                string errMsg = "SQL Error from " + thisFnName + " (" + thisSP + "): " + ex.Message;

                if (errMsg.ToUpper().Contains("TIMEOUT"))
                {
                    dto.FriendlyMsg = "The SQL Operation Timed out";
                }
                else
                {
                    dto.FriendlyMsg = "A SQL error has occured (" + thisFnName + ")";
                }

                Utils.Trace.TraceErrorDAL(_SessionId, thisFnName, errMsg, _ConnectionString, ex, _UserName);
                dto.ErrMsg = errMsg;
                dto.ResultCount = 0;
                dto.Success = false;
            }

            // Concatenation turns a null selectedYear or product into nothing. A null year with
            // product 'X' gives the text 'Year= Product=X'.
            string functionParams = "Year=" + selectedYear + " Product=" + product;
            Utils.Trace.TraceTimeDifference(_SessionId, thisFnName, dto, startTicks, DateTime.Now.Ticks, functionParams);

            return dto;
        }


        /// <summary>
        /// Loads the groups linked to one staff member. Each row also carries that staff member's
        /// StaffTeachingGroupID, the student counts and the cohort list.
        /// </summary>
        public TeachingGroupListDTO LoadGroupsForStaff(string selectedYear, int staffId, string rowType)
        {
            string thisMethodName = StringUtils.ShortenFullNamespace(System.Reflection.MethodBase.GetCurrentMethod().Name);
            string thisFnName = _ClassName + "." + thisMethodName;
            long startTicks = DateTime.Now.Ticks;

            TeachingGroupListDTO dto = new TeachingGroupListDTO();

            if (string.IsNullOrEmpty(_ConnectionString))
            {
                dto.FriendlyMsg = thisFnName + ": ConnectionString is Missing";
                dto.ErrMsg = thisFnName + ": ConnectionString is Missing";
                dto.Success = false;
                return dto;
            }

            // A missing staff ID is not an error here. It returns an empty list with Success =
            // true, and the timing trace is skipped.
            if (staffId <= 0)
            {
                dto.Success = true;
                return dto;
            }

            // staffId is known to be positive from here on. selectedYear and rowType are still
            // sent without any check.
            string thisSP = _SelectGroupsForStaffSP;
            try
            {
                using (SqlConnection connection = new SqlConnection(_ConnectionString))
                {
                    // rowType is sent as @TeachingGroupType, the same parameter name that the type
                    // loader uses for its product argument.
                    SqlParameter parAcademicYear = new SqlParameter("@AcademicYearID", selectedYear);
                    SqlParameter parStaffID = new SqlParameter("@StaffId", staffId);
                    SqlParameter parRowType = new SqlParameter("@TeachingGroupType", rowType);

                    using (SqlCommand command = new SqlCommand(thisSP, connection))
                    {
                        command.CommandTimeout = _TimeoutSeconds;
                        command.CommandType = CommandType.StoredProcedure;
                        command.Parameters.Add(parAcademicYear);
                        command.Parameters.Add(parStaffID);
                        command.Parameters.Add(parRowType);

                        SqlDataAdapter adapter = new SqlDataAdapter(command);
                        var ds = new DataSet();

                        // the dataadapter opens the connection and fills the architect table
                        //
                        adapter.Fill(ds);
                        dto.ResultCount = ds.Tables[0].Rows.Count;

                        foreach (DataRow row in ds.Tables[0].Rows)
                        {
                            var teachingGroupDTO = new TeachingGroupDTO();
                            // These three IDs are converted without DBNull checks. The procedure
                            // must return them for every row, or the whole load fails.
                            teachingGroupDTO.StaffTeachingGroupID = Convert.ToInt32(row["StaffTeachingGroupID"]);
                            teachingGroupDTO.GroupID = Convert.ToInt32(row["TeachingGroupID"]);
                            teachingGroupDTO.CourseID = Convert.ToInt32(row["CourseID"]);

                            teachingGroupDTO.CourseCode = "";
                            if (!Convert.IsDBNull(row["CourseCode"])) { teachingGroupDTO.CourseCode = Convert.ToString(row["CourseCode"]); }

                            teachingGroupDTO.CourseTitle = "";
                            if (!Convert.IsDBNull(row["CourseTitle"])) { teachingGroupDTO.CourseTitle = Convert.ToString(row["CourseTitle"]); }

                            teachingGroupDTO.GroupCode = "";
                            if (!Convert.IsDBNull(row["TeachingGroupCode"])) { teachingGroupDTO.GroupCode = Convert.ToString(row["TeachingGroupCode"]); }

                            teachingGroupDTO.GroupTitle = "";
                            if (!Convert.IsDBNull(row["TeachingGroupTitle"])) { teachingGroupDTO.GroupTitle = Convert.ToString(row["TeachingGroupTitle"]); }

                            teachingGroupDTO.GroupTypeProduct = "";
                            if (!Convert.IsDBNull(row["TeachingGroupType"])) { teachingGroupDTO.GroupTypeProduct = Convert.ToString(row["TeachingGroupType"]); }

                            teachingGroupDTO.RecordStatus = "";
                            if (!Convert.IsDBNull(row["RecordStatus"])) { teachingGroupDTO.RecordStatus = Convert.ToString(row["RecordStatus"]); }

                            teachingGroupDTO.GroupOwnerStaffID = -1;
                            if (!Convert.IsDBNull(row["GroupOwnerStaffID"])) { teachingGroupDTO.GroupOwnerStaffID = Convert.ToInt32(row["GroupOwnerStaffID"]); }

                            teachingGroupDTO.TotalStudentCount = 0;
                            // Counts fall back to 0, not -1 as the IDs do. A null count therefore
                            // reads the same as a group with no students.
                            if (!Convert.IsDBNull(row["TotalStudentCount"])) { teachingGroupDTO.TotalStudentCount = Convert.ToInt32(row["TotalStudentCount"]); }

                            teachingGroupDTO.VAStudentCount = 0;
                            // VAStudentCount comes from the CountOfCompleteContinuer column, not
                            // from a column named after VA.
                            if (!Convert.IsDBNull(row["CountOfCompleteContinuer"])) { teachingGroupDTO.VAStudentCount = Convert.ToInt32(row["CountOfCompleteContinuer"]); }

                            // DepartmentName is always blank here. Only the ID list comes from the
                            // procedure.
                            teachingGroupDTO.DepartmentName = "";
                            teachingGroupDTO.DepartmentIdList = "";
                            // DepartmentIDs and VACohortList below are each copied as a single
                            // string. Nothing here splits them into separate values.
                            if (!Convert.IsDBNull(row["DepartmentIDs"])) { teachingGroupDTO.DepartmentIdList = Convert.ToString(row["DepartmentIDs"]); }

                            teachingGroupDTO.CohortList = "";
                            if (!Convert.IsDBNull(row["VACohortList"])) { teachingGroupDTO.CohortList = Convert.ToString(row["VACohortList"]); }

                            dto.DTOlist.Add(teachingGroupDTO);
                        }
                        // Success is set only after every row has mapped. One failing conversion
                        // discards the result through the catch, although the DTOs added before it
                        // remain in DTOlist.
                        dto.Success = true;
                    }
                }
            }
            catch (Exception ex)
            {
                string errMsg = "SQL Error from " + thisFnName + " (" + thisSP + "): " + ex.Message;

                if (errMsg.ToUpper().Contains("TIMEOUT"))
                {
                    dto.FriendlyMsg = "The SQL Operation Timed out";
                }
                else
                {
                    dto.FriendlyMsg = "A SQL error has occured (" + thisFnName + ")";
                }

                Utils.Trace.TraceErrorDAL(_SessionId, thisFnName, errMsg, _ConnectionString, ex, _UserName);
                dto.ErrMsg = errMsg;
                dto.ResultCount = 0;
                dto.Success = false;
            }

            // string.Format prints a null rowType or year as empty. For a null year and rowType
            // with staff 7 the text is 'Year= StaffID=7 RowType='.
            string functionParams = string.Format("Year={0} StaffID={1} RowType={2}", selectedYear, staffId, rowType);
            Utils.Trace.TraceTimeDifference(_SessionId, thisFnName, dto, startTicks, DateTime.Now.Ticks, functionParams);

            return dto;
        }


        /// <summary>
        /// Load Groups For Mode
        /// </summary>
        /// <param name="selectedYear">Academic Year</param>
        /// <param name="mode">Mode</param>
        /// <param name="modeID">Mode ID</param>
        /// <returns>List of TeachingGroupDTO</returns>
        public TeachingGroupListDTO LoadGroupsForModeID(string selectedYear, string mode, int modeID, string recordStatuses = "")
        {
            // Maps the caller's short mode names to the ID-based modes the procedure expects,
            // comparing case-insensitively. Any other mode is passed through unchanged.
            if (mode.ToUpper() == "GROUP")
            {
                // ToUpper on the caller's mode makes 'group', 'Group' and 'GROUP' all map here. A
                // null mode throws NullReferenceException at this point, outside any try, so it
                // reaches the caller as an exception instead of a DTO.
                mode = "GROUPID";
            }
            else if (mode.ToUpper() == "COURSE")
            {
                mode = "COURSEID";
            }

            // modeID becomes a string because the procedure takes one @SearchValue for both ID and
            // code searches. For example, a GROUP search for 42 sends "42" with mode GROUPID.
            return LoadGroupsForMode(selectedYear, mode, modeID.ToString(), recordStatuses);
        }



        /// <summary>
        /// Load Groups For Mode
        /// </summary>
        /// <param name="selectedYear">Academic Year</param>
        /// <param name="mode">Mode</param>
        /// <param name="modeCode">Mode Code</param>
        /// <returns>List of TeachingGroupDTO</returns>
        public TeachingGroupListDTO LoadGroupsForModeCode(string selectedYear, string mode, string modeCode, string recordStatuses = "")
        {
            // Same mapping as above, but to the code-based modes, so GROUP becomes GROUPCODE and
            // COURSE becomes COURSECODE.
            if (mode.ToUpper() == "GROUP")
            {
                // With mode 'Group' and code 'ABC', this sends GROUPCODE and ABC on to
                // LoadGroupsForMode. As in the ID variant, a null mode throws at the ToUpper call
                // before anything is sent.
                mode = "GROUPCODE";
            }
            else if (mode.ToUpper() == "COURSE")
            {
                mode = "COURSECODE";
            }
 
            // recordStatuses passes through unchanged. If it is left at its default of '', the
            // private loader leaves @RecordStatuses out of the call.
            return LoadGroupsForMode(selectedYear, mode, modeCode, recordStatuses);
        }

        /// <summary>
        /// Load Groups For Mode
        /// </summary>
        /// <param name="selectedYear">Academic Year</param>
        /// <param name="mode">Mode</param>
        /// <param name="modeCode">Mode Code</param>
        /// <returns>List of TeachingGroupDTO</returns>
        public TeachingGroupListDTO LoadGroupsForMode(string selectedYear, string mode, string modeCode, string recordStatuses = "")
        {
            // Normalises a mode before the query. GROUP and COURSE become ID modes here, so a code
            // passed with them is sent as if it were an ID. Prefixes such as "LEARNING" or
            // "DEPARTMENT" shrink to LEARN and DEPT.
            if (mode.ToUpper() == "GROUP")
            {
                mode = "GROUPID";
            }
            else if (mode.ToUpper() == "COURSE")
            {
                mode = "COURSEID";
            }
            else if (mode.ToUpper().StartsWith("LEARN"))
            {
                // Any mode starting with LEARN, such as 'Learning Aim' or 'learn', becomes LEARN.
                // The checks run in order, so exact GROUP and COURSE are handled before any prefix
                // test is reached.
                mode = "LEARN";
            }
            else if (mode.ToUpper().StartsWith("DEP"))
            {
                // Any mode starting with DEP, such as 'Dept' or 'Department', becomes DEPT. A mode
                // matching none of these branches, for example 'ALL', is passed on unchanged with
                // its original casing.
                mode = "DEPT";
            }

            // The ID and code variants above rewrite GROUP and COURSE before calling this method.
            // Their results (GROUPID, GROUPCODE and so on) match none of the branches here, so
            // they reach the procedure unchanged.
            return ActuallyLoadGroupsForMode(selectedYear, mode, modeCode, recordStatuses);
        }


        /// <summary>
        /// Load Groups For Mode
        /// </summary>
        /// <param name="selectedYear">Academic Year</param>
        /// <param name="mode">Mode</param>
        /// <param name="modeCode">Mode Code</param>
        /// <returns>List of TeachingGroupDTO</returns>
        private TeachingGroupListDTO ActuallyLoadGroupsForMode(string selectedYear, string mode, string modeCode, string recordStatuses = "")
        {
            string thisMethodName = StringUtils.ShortenFullNamespace(System.Reflection.MethodBase.GetCurrentMethod().Name);
            string thisFnName = _ClassName + "." + thisMethodName;
            long startTicks = DateTime.Now.Ticks;

            TeachingGroupListDTO dto = new TeachingGroupListDTO();

            if (string.IsNullOrEmpty(_ConnectionString))
            {
                dto.FriendlyMsg = thisFnName + ": ConnectionString is Missing";
                dto.ErrMsg = thisFnName + ": ConnectionString is Missing";
                dto.Success = false;
                return dto;
            }

            // One procedure serves every mode. Between an ID search and a code search, only the
            // @Mode text and the @SearchValue string change.
            string thisSP = _SelectGroupsForModeIDSP;
            try
            {
                using (SqlConnection connection = new SqlConnection(_ConnectionString))
                {
                    // No guard checks mode or modeCode here, unlike the single-group lookups, so
                    // an empty search value goes to the procedure as an empty string.
                    SqlParameter parAcademicYear = new SqlParameter("@AcademicYearID", selectedYear);
                    SqlParameter parMode = new SqlParameter("@Mode", mode);
                    SqlParameter parSearchValue = new SqlParameter("@SearchValue", modeCode);
                    SqlParameter parRecordStatuses = new SqlParameter("@RecordStatuses", recordStatuses);

                    using (SqlCommand command = new SqlCommand(thisSP, connection))
                    {
                        command.CommandTimeout = _TimeoutSeconds;
                        command.CommandType = CommandType.StoredProcedure;
                        command.Parameters.Add(parAcademicYear);
                        command.Parameters.Add(parMode);
                        command.Parameters.Add(parSearchValue);
                        // @RecordStatuses is sent only when non-empty, so the procedure's own
                        // default applies otherwise. The parameter object is still built either
                        // way.
                        if (!string.IsNullOrEmpty(recordStatuses))
                        {
                            command.Parameters.Add(parRecordStatuses);
                        }

                        SqlDataAdapter adapter = new SqlDataAdapter(command);
                        var ds = new DataSet();

                        // the dataadapter opens the connection and fills the architect table
                        //
                        adapter.Fill(ds);
                        dto.ResultCount = ds.Tables[0].Rows.Count;

                        foreach (DataRow row in ds.Tables[0].Rows)
                        {
                            var groupDTO = new TeachingGroupDTO();

                            // ID is converted before the error test. A row whose ID is null
                            // therefore throws and ends in the catch rather than being read as an
                            // error row.
                            int id = Convert.ToInt32(row["ID"]);
                            // The procedure reports errors as a row with ID <= 0 and the message
                            // in GroupTitle. The first such row aborts the whole load with Success
                            // = false, and the timing trace is skipped.
                            if (id <= 0)
                            {
                                string errText = "";
                                if (!Convert.IsDBNull(row["GroupTitle"])) { errText = Convert.ToString(row["GroupTitle"]); }

                                // For mode GROUPID, search value 42 and error text 'x', the
                                // message reads 'Error retrieving Groups For GROUPID=42: x'. DTOs
                                // added for earlier rows remain in DTOlist.
                                dto.ErrMsg = dto.FriendlyMsg = "Error retrieving Groups For " + mode + "=" + modeCode + ": " + errText;
                                dto.Success = false;
                                // Returning from inside the using blocks still disposes the
                                // command and the connection, so this early exit leaves nothing
                                // open.
                                return dto;
                            }

                            groupDTO.GroupID = id;
                            groupDTO.GroupCode = "";
                            // This procedure names its columns GroupCode and GroupTitle, without
                            // the OGP_ or TeachingGroup prefixes used by the other group loaders,
                            // so its mapping cannot be shared with theirs.
                            if (!Convert.IsDBNull(row["GroupCode"])) { groupDTO.GroupCode = Convert.ToString(row["GroupCode"]); }

                            groupDTO.GroupTitle = "";
                            if (!Convert.IsDBNull(row["GroupTitle"])) { groupDTO.GroupTitle = Convert.ToString(row["GroupTitle"]); }

                            // These columns are optional in the result set. Fields whose columns
                            // are absent keep their DTO defaults instead of being blanked.
                            if (row.Table.Columns.Contains("AcademicYearID"))
                            {
                                groupDTO.AcademicYearID = "";
                                if (!Convert.IsDBNull(row["AcademicYearID"])) { groupDTO.AcademicYearID = Convert.ToString(row["AcademicYearID"]); }
                            }

                            if (row.Table.Columns.Contains("RecordStatus"))
                            {
                                groupDTO.RecordStatus = "";
                                if (!Convert.IsDBNull(row["RecordStatus"])) { groupDTO.RecordStatus = Convert.ToString(row["RecordStatus"]); }
                            }

                            if (row.Table.Columns.Contains("TypeCode"))
                            {
                                groupDTO.GroupTypeProduct = "";
                                if (!Convert.IsDBNull(row["TypeCode"])) { groupDTO.GroupTypeProduct = Convert.ToString(row["TypeCode"]); }
                            }

                            if (row.Table.Columns.Contains("CourseID"))
                            {
                                groupDTO.CourseID = -1;
                                if (!Convert.IsDBNull(row["CourseID"])) { groupDTO.CourseID = Convert.ToInt32(row["CourseID"]); }
                            }

                            if (row.Table.Columns.Contains("CourseCode"))
                            {
                                groupDTO.CourseCode = "";
                                if (!Convert.IsDBNull(row["CourseCode"])) { groupDTO.CourseCode = Convert.ToString(row["CourseCode"]); }
                            }

                            dto.DTOlist.Add(groupDTO);
                        }
                        // Success is reached only when no error row appeared. An empty result set
                        // also gives true, with an empty list.
                        dto.Success = true;
                    }
                }
            }
            catch (Exception ex)
            {
                // This catch covers both SQL failures and mapping failures, such as a column
                // missing from the result, and reports both in the same way.
                string errMsg = "SQL Error from " + thisFnName + " (" + thisSP + "): " + ex.Message;
                
                if (errMsg.ToUpper().Contains("TIMEOUT"))
                {
                    dto.FriendlyMsg = "The SQL Operation Timed out";
                }
                else
                {
                    dto.FriendlyMsg = "A SQL error has occured (" + thisFnName + ")";
                }

                Utils.Trace.TraceErrorDAL(_SessionId, thisFnName, errMsg, _ConnectionString, ex, _UserName);
                dto.ErrMsg = errMsg;
                dto.ResultCount = 0;
                dto.Success = false;
            }

            // The trace shows the mode after normalisation, not the value the caller passed.
            string functionParams = "Year=" + selectedYear + " Mode=" + mode + " ModeID=" + modeCode;
            Utils.Trace.TraceTimeDifference(_SessionId, thisFnName, dto, startTicks, DateTime.Now.Ticks, functionParams);

            return dto;
        }



        #region Students

        /// <summary>
        /// Load All VA Students Skills For Group
        /// </summary>
        /// <param name="selectedYear">Academic Year</param>
        /// <param name="groupName"></param>
        /// <param name="maxRowsAllowed">Max Rows Allowed (Can be 0 to get all rows)</param>
        /// <returns>BaseDTO with StudentDTO List</returns>
        public StudentListDTO LoadSkillsForGroupVA(string selectedYear, string groupName, int groupID,
                                                   int maxRowsAllowed)
        {
            string thisMethodName = StringUtils.ShortenFullNamespace(System.Reflection.MethodBase.GetCurrentMethod().Name);
            string thisFnName = _ClassName + "." + thisMethodName;
            long startTicks = DateTime.Now.Ticks;

            // StudentListDTO holds StudentDTOs built by StudentDTO's own copy methods. The column
            // names read from each row are therefore defined in StudentDTO, not in this class.
            var dto = new StudentListDTO();

            if (string.IsNullOrEmpty(_ConnectionString))
            {
                dto.FriendlyMsg = thisFnName + ": ConnectionString is Missing";
                dto.ErrMsg = thisFnName + ": ConnectionString is Missing";
                dto.Success = false;
                return dto;
            }

            string thisSP = _SelectVASkillStudentsSP;
            try
            {
                using (SqlConnection connection = new SqlConnection(_ConnectionString))
                {
                    SqlParameter parAcademicYear = new SqlParameter("@AcademicYearID", selectedYear);
                    // @SearchType is fixed to 'GROUP', so this loader always searches by group,
                    // and groupName is the value sent as @SearchCode.
                    SqlParameter parSearchType = new SqlParameter("@SearchType", "GROUP");
                    SqlParameter parSearchValue = new SqlParameter("@SearchCode", groupName);

                    using (SqlCommand command = new SqlCommand(thisSP, connection))
                    {
                        command.CommandTimeout = _TimeoutSeconds;
                        command.CommandType = CommandType.StoredProcedure;
                        command.Parameters.Add(parAcademicYear);
                        command.Parameters.Add(parSearchType);
                        command.Parameters.Add(parSearchValue);

                        // Adapter and DataSet are disposed here, unlike the other loaders. The
                        // rows have already been copied into DTOs before disposal.
                        using (SqlDataAdapter adapter = new SqlDataAdapter(command))
                        {
                            using (DataSet ds = new DataSet())
                            {
                                // the dataadapter opens the connection and fills the architect table
                                //
                                adapter.Fill(ds);
                                dto.ResultCount = ds.Tables[0].Rows.Count;

                                foreach (DataRow row in ds.Tables[0].Rows)
                                {
                                    var studentDTO = new StudentDTO();
                                    // CopySkillsRowVA receives the row and the year. Which columns
                                    // it reads is decided in StudentDTO, and anything it throws
                                    // lands in this method's catch because the call sits inside
                                    // the try.
                                    studentDTO.CopySkillsRowVA(row, selectedYear);
                                    // With maxRowsAllowed 3 and 10 rows returned, the check after
                                    // the third Add breaks the loop. That leaves 3 students in
                                    // DTOlist, while ResultCount reads 10.
                                    dto.DTOlist.Add(studentDTO);

                                    // Row limiting is done in code: a maxRowsAllowed of 0 or less
                                    // returns every row. ResultCount still reports the full row
                                    // count, so it can exceed DTOlist.Count.
                                    if (maxRowsAllowed > 0 && dto.DTOlist.Count >= maxRowsAllowed)
                                    {
                                        // Only the Top N 
                                        break;
                                    }
                                }

                                // Success is set whether the loop ran to the end or stopped at the
                                // row limit, so a truncated list still counts as a successful
                                // result.
                                dto.Success = true;
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                string errMsg = "SQL Error from " + thisFnName + " (" + thisSP + "): " + ex.Message;

                if (errMsg.ToUpper().Contains("TIMEOUT"))
                {
                    dto.FriendlyMsg = "The SQL Operation Timed out";
                }
                else
                {
                    dto.FriendlyMsg = "A SQL error has occured (" + thisFnName + ")";
                }

                Utils.Trace.TraceErrorDAL(_SessionId, thisFnName, errMsg, _ConnectionString, ex, _UserName);
                dto.ErrMsg = errMsg;
                dto.ResultCount = 0;
                dto.Success = false;
            }

            // The trace labels groupName as GroupCode. Neither the row count nor the limit is
            // included in the parameter text.
            string functionParams = "Year=" + selectedYear + " GroupCode=" + groupName;
            Utils.Trace.TraceTimeDifference(_SessionId, thisFnName, dto, startTicks, DateTime.Now.Ticks, functionParams);

            return dto;
        }

        /// <summary>
        /// Load All EM Students Skills For Group
        /// </summary>
        /// <param name="selectedYear">Academic Year</param>
        /// <param name="maxRowsAllowed">Max Rows Allowed (Can be 0 to get all rows)</param>
        /// <returns>BaseDTO with StudentDTO List</returns>
        public StudentListDTO LoadSkillsForGroupEM(string selectedYear, string productType, string groupName, int groupID,
                                                   int maxRowsAllowed)
        {
            string thisMethodName = StringUtils.ShortenFullNamespace(System.Reflection.MethodBase.GetCurrentMethod().Name);
            string thisFnName = _ClassName + "." + thisMethodName;
            long startTicks = DateTime.Now.Ticks;

            var dto = new StudentListDTO();

            if (string.IsNullOrEmpty(_ConnectionString))
            {
                dto.FriendlyMsg = thisFnName + ": ConnectionString is Missing";
                dto.ErrMsg = thisFnName + ": ConnectionString is Missing";
                dto.Success = false;
                return dto;
            }

            string thisSP = _SelectEMSkillStudentsSP;
            try
            {
                using (SqlConnection connection = new SqlConnection(_ConnectionString))
                {
                    SqlParameter parAcademicYear = new SqlParameter("@AcademicYearID", selectedYear);
                    // productType is sent as @EngMatType. That is the only parameter this loader
                    // adds over the VA skills loader, which calls a different procedure.
                    SqlParameter parEngMatType = new SqlParameter("@EngMatType", productType);
                    SqlParameter parSearchType = new SqlParameter("@SearchType", "GROUP");
                    SqlParameter parSearchValue = new SqlParameter("@SearchCode", groupName);

                    using (SqlCommand command = new SqlCommand(thisSP, connection))
                    {
                        command.CommandTimeout = _TimeoutSeconds;
                        command.CommandType = CommandType.StoredProcedure;
                        command.Parameters.Add(parAcademicYear);
                        command.Parameters.Add(parEngMatType);
                        command.Parameters.Add(parSearchType);
                        command.Parameters.Add(parSearchValue);

                        using (SqlDataAdapter adapter = new SqlDataAdapter(command))
                        {
                            using (DataSet ds = new DataSet())
                            {
                                // the dataadapter opens the connection and fills the architect table
                                //
                                adapter.Fill(ds);
                                dto.ResultCount = ds.Tables[0].Rows.Count;

                                foreach (DataRow row in ds.Tables[0].Rows)
                                {
                                    var studentDTO = new StudentDTO();
                                    // CopySkillsRowEM is the English and Maths counterpart of the
                                    // VA skills copy. It receives only the row and the year, not
                                    // the product type sent to the procedure.
                                    studentDTO.CopySkillsRowEM(row, selectedYear);
                                    dto.DTOlist.Add(studentDTO);

                                    if (maxRowsAllowed > 0 && dto.DTOlist.Count >= maxRowsAllowed)
                                    {
                                        // Only the Top N 
                                        break;
                                    }
                                }

                                // As in the VA skills loader, Success does not depend on whether
                                // the row limit cut the list short.
                                dto.Success = true;
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                string errMsg = "SQL Error from " + thisFnName + " (" + thisSP + "): " + ex.Message;

                if (errMsg.ToUpper().Contains("TIMEOUT"))
                {
                    dto.FriendlyMsg = "The SQL Operation Timed out";
                }
                else
                {
                    dto.FriendlyMsg = "A SQL error has occured (" + thisFnName + ")";
                }

                Utils.Trace.TraceErrorDAL(_SessionId, thisFnName, errMsg, _ConnectionString, ex, _UserName);
                dto.ErrMsg = errMsg;
                dto.ResultCount = 0;
                dto.Success = false;
            }

            string functionParams = "Year=" + selectedYear + " GroupCode=" + groupName;
            Utils.Trace.TraceTimeDifference(_SessionId, thisFnName, dto, startTicks, DateTime.Now.Ticks, functionParams);

            return dto;
        }


        /// <summary>
        /// Load All VA Students ILP for a Group
        /// </summary>
        /// <param name="selectedYear">Academic Year</param>
        /// <param name="groupName"></param>
        /// <param name="maxRowsAllowed">Max Rows Allowed (Can be 0 to get all rows)</param>
        /// <returns>BaseDTO with StudentDTO List</returns>
        public StudentListDTO LoadStudentsForILPVA(string selectedYear, string groupName, int groupID,
                                                   int maxRowsAllowed)
        {
            string thisMethodName = StringUtils.ShortenFullNamespace(System.Reflection.MethodBase.GetCurrentMethod().Name);
            string thisFnName = _ClassName + "." + thisMethodName;
            long startTicks = DateTime.Now.Ticks;

            var dto = new StudentListDTO();

            if (string.IsNullOrEmpty(_ConnectionString))
            {
                dto.FriendlyMsg = thisFnName + ": ConnectionString is Missing";
                dto.ErrMsg = thisFnName + ": ConnectionString is Missing";
                dto.Success = false;
                return dto;
            }

            // "Max Rows" is not supported in this SP so we are doing it in code
            string thisSP = _SelectVAGroupILPSP;
            try
            {
                using (SqlConnection connection = new SqlConnection(_ConnectionString))
                {
                    SqlParameter parAcademicYear = new SqlParameter("@AcademicYearID", selectedYear);
                    SqlParameter parSearchType = new SqlParameter("@SearchType", "GROUP");
                    SqlParameter parSearchValue = new SqlParameter("@SearchCode", groupName);

                    using (SqlCommand command = new SqlCommand(thisSP, connection))
                    {
                        command.CommandTimeout = _TimeoutSeconds;
                        command.CommandType = CommandType.StoredProcedure;
                        command.Parameters.Add(parAcademicYear);
                        command.Parameters.Add(parSearchType);
                        command.Parameters.Add(parSearchValue);

                        SqlDataAdapter adapter = new SqlDataAdapter(command);
                        DataSet ds = new DataSet();

                        // the dataadapter opens the connection and fills the architect table
                        //
                        adapter.Fill(ds);
                        dto.ResultCount = ds.Tables[0].Rows.Count;

                        // Rows come from the same procedure as LoadStudentsForGroupVA, called with
                        // the same three parameters. Only the copy call inside this loop differs
                        // between the two loaders.
                        foreach (DataRow row in ds.Tables[0].Rows)
                        {
                            var studentDTO = new StudentDTO();
                            // -1 is passed for the group ID whatever groupID holds.
                            studentDTO.CopyDataRowVA(row, -1, selectedYear, "ILP");
                            dto.DTOlist.Add(studentDTO);

                            if (maxRowsAllowed > 0 && dto.DTOlist.Count >= maxRowsAllowed)
                            {
                                // Only the Top N 
                                break;
                            }
                        }
                        // Success is set after the loop whether or not the row limit stopped it
                        // early.
                        dto.Success = true;
                    }
                }
            }
            catch (Exception ex)
            {
                string errMsg = "SQL Error from " + thisFnName + " (" + thisSP + "): " + ex.Message;

                if (errMsg.ToUpper().Contains("TIMEOUT"))
                {
                    dto.FriendlyMsg = "The SQL Operation Timed out";
                }
                else
                {
                    dto.FriendlyMsg = "A SQL error has occured (" + thisFnName + ")";
                }

                Utils.Trace.TraceErrorDAL(_SessionId, thisFnName, errMsg, _ConnectionString, ex, _UserName);
                dto.ErrMsg = errMsg;
                dto.ResultCount = 0;
                dto.Success = false;
            }

            string functionParams = "Year=" + selectedYear + " GroupCode=" + groupName;
			Utils.Trace.TraceTimeDifference(_SessionId, thisFnName, dto, startTicks, DateTime.Now.Ticks, functionParams);

            return dto;
        }



        /// <summary>
        /// Load All VA Students for a Group
        /// </summary>
        /// <param name="selectedYear">Academic Year</param>
        /// <param name="groupName"></param>
        /// <param name="maxRowsAllowed">Max Rows Allowed (Can be 0 to get all rows)</param>
        /// <returns>BaseDTO with StudentDTO List</returns>
        public StudentListDTO LoadStudentsForGroupVA(string selectedYear, string groupName, int groupID,
                                                     int maxRowsAllowed)
        {
            string thisMethodName = StringUtils.ShortenFullNamespace(System.Reflection.MethodBase.GetCurrentMethod().Name);
            string thisFnName = _ClassName + "." + thisMethodName;
            long startTicks = DateTime.Now.Ticks;

            var dto = new StudentListDTO();

            if (string.IsNullOrEmpty(_ConnectionString))
            {
                dto.FriendlyMsg = thisFnName + ": ConnectionString is Missing";
                dto.ErrMsg = thisFnName + ": ConnectionString is Missing";
                dto.Success = false;
                return dto;
            }

            // "Max Rows" is not supported in this SP so we are doing it in code
            string thisSP = _SelectVAGroupStudentsSP;
            try
            {
                using (SqlConnection connection = new SqlConnection(_ConnectionString))
                {
                    SqlParameter parAcademicYear = new SqlParameter("@AcademicYearID", selectedYear);
                    SqlParameter parSearchType = new SqlParameter("@SearchType", "GROUP");
                    SqlParameter parSearchValue = new SqlParameter("@SearchCode", groupName);

                    using (SqlCommand command = new SqlCommand(thisSP, connection))
                    {
                        command.CommandTimeout = _TimeoutSeconds;
                        command.CommandType = CommandType.StoredProcedure;
                        command.Parameters.Add(parAcademicYear);
                        command.Parameters.Add(parSearchType);
                        command.Parameters.Add(parSearchValue);

                        SqlDataAdapter adapter = new SqlDataAdapter(command);
                        DataSet ds = new DataSet();

                        // the dataadapter opens the connection and fills the architect table
                        //
                        adapter.Fill(ds);
                        dto.ResultCount = ds.Tables[0].Rows.Count;

                        foreach (DataRow row in ds.Tables[0].Rows)
                        {
                            var studentDTO = new StudentDTO();
                            // This is the two-argument form of CopyDataRowVA. The ILP loader calls
                            // a four-argument form, passing -1 and 'ILP', on rows from the same
                            // procedure.
                            studentDTO.CopyDataRowVA(row, selectedYear);
                            dto.DTOlist.Add(studentDTO);

                            if (maxRowsAllowed > 0 && dto.DTOlist.Count >= maxRowsAllowed)
                            {
                                // Only the Top N 
                                break;
                            }
                        }
                        // An empty result gives Success true with an empty student list.
                        dto.Success = true;
                    }
                }
            }
            catch (Exception ex)
            {
                string errMsg = "SQL Error from " + thisFnName + " (" + thisSP + "): " + ex.Message;

                if (errMsg.ToUpper().Contains("TIMEOUT"))
                {
                    dto.FriendlyMsg = "The SQL Operation Timed out";
                }
                else
                {
                    dto.FriendlyMsg = "A SQL error has occured (" + thisFnName + ")";
                }

                Utils.Trace.TraceErrorDAL(_SessionId, thisFnName, errMsg, _ConnectionString, ex, _UserName);
                dto.ErrMsg = errMsg;
                dto.ResultCount = 0;
                dto.Success = false;
            }

            string functionParams = "Year=" + selectedYear + " GroupCode=" + groupName;
            Utils.Trace.TraceTimeDifference(_SessionId, thisFnName, dto, startTicks, DateTime.Now.Ticks, functionParams);

            return dto;
        }

        /// <summary>
        /// Load All EM Students for a Group
        /// </summary>
        /// <param name="selectedYear">Academic Year</param>
        /// <param name="maxRowsAllowed">Max Rows Allowed (Can be 0 to get all rows)</param>
        /// <returns>BaseDTO with StudentDTO List</returns>
        public StudentListDTO LoadStudentsForGroupEM(string selectedYear, string productType, string groupName, int groupID,
                                                     int maxRowsAllowed)
        {
            string thisMethodName = StringUtils.ShortenFullNamespace(System.Reflection.MethodBase.GetCurrentMethod().Name);
            string thisFnName = _ClassName + "." + thisMethodName;
            long startTicks = DateTime.Now.Ticks;

            var dto = new StudentListDTO();

            if (string.IsNullOrEmpty(_ConnectionString))
            {
                dto.FriendlyMsg = thisFnName + ": ConnectionString is Missing";
                dto.ErrMsg = thisFnName + ": ConnectionString is Missing";
                dto.Success = false;
                return dto;
            }

            // "Max Rows" is not supported in this SP so we are doing it in code
            string thisSP = _SelectEMGroupStudentsSP;
            try
            {
                using (SqlConnection connection = new SqlConnection(_ConnectionString))
                {
                    SqlParameter parAcademicYear = new SqlParameter("@AcademicYearID", selectedYear);
                    // productType is sent as @EngMatType to choose the product. The search type is
                    // again fixed to GROUP, and groupName is the search code.
                    SqlParameter parEngMatType = new SqlParameter("@EngMatType", productType);
                    SqlParameter parSearchType = new SqlParameter("@SearchType", "GROUP");
                    SqlParameter parSearchValue = new SqlParameter("@SearchCode", groupName);

                    using (SqlCommand command = new SqlCommand(thisSP, connection))
                    {
                        command.CommandTimeout = _TimeoutSeconds;
                        command.CommandType = CommandType.StoredProcedure;
                        command.Parameters.Add(parAcademicYear);
                        command.Parameters.Add(parEngMatType);
                        command.Parameters.Add(parSearchType);
                        command.Parameters.Add(parSearchValue);

                        SqlDataAdapter adapter = new SqlDataAdapter(command);
                        DataSet ds = new DataSet();

                        // the dataadapter opens the connection and fills the architect table
                        //
                        adapter.Fill(ds);
                        dto.ResultCount = ds.Tables[0].Rows.Count;

                        foreach (DataRow row in ds.Tables[0].Rows)
                        {
                            var studentDTO = new StudentDTO();
                            // CopyDataRowEM gets only the row and the year here. The
                            // unique-student loader calls a form that also takes the group ID.
                            studentDTO.CopyDataRowEM(row, selectedYear);
                            dto.DTOlist.Add(studentDTO);

                            if (maxRowsAllowed > 0 && dto.DTOlist.Count >= maxRowsAllowed)
                            {
                                // Only the Top N 
                                break;
                            }
                        }

                        dto.Success = true;
                    }
                }
            }
            catch (Exception ex)
            {
                string errMsg = "SQL Error from " + thisFnName + " (" + thisSP + "): " + ex.Message;

                if (errMsg.ToUpper().Contains("TIMEOUT"))
                {
                    dto.FriendlyMsg = "The SQL Operation Timed out";
                }
                else
                {
                    dto.FriendlyMsg = "A SQL error has occured (" + thisFnName + ")";
                }

                Utils.Trace.TraceErrorDAL(_SessionId, thisFnName, errMsg, _ConnectionString, ex, _UserName);
                dto.ErrMsg = errMsg;
                dto.ResultCount = 0;
                dto.Success = false;
            }

            string functionParams = "Year=" + selectedYear + " GroupCode=" + groupName;
            Utils.Trace.TraceTimeDifference(_SessionId, thisFnName, dto, startTicks, DateTime.Now.Ticks, functionParams);

            return dto;
        }

        /// <summary>
        /// Load Unique EM Students for a Group
        /// </summary>
        /// <param name="selectedYear">Academic Year</param>
        /// <returns>BaseDTO with StudentDTO List</returns>
        public StudentListDTO LoadUniqueStudentsForGroupEM(string selectedYear, string productType, string groupName, int groupID)
        {
            string thisMethodName = StringUtils.ShortenFullNamespace(System.Reflection.MethodBase.GetCurrentMethod().Name);
            string thisFnName = _ClassName + "." + thisMethodName;
            long startTicks = DateTime.Now.Ticks;

            var dto = new StudentListDTO();

            if (string.IsNullOrEmpty(_ConnectionString))
            {
                dto.FriendlyMsg = thisFnName + ": ConnectionString is Missing";
                dto.ErrMsg = thisFnName + ": ConnectionString is Missing";
                dto.Success = false;
                return dto;
            }

            // This uses a separate procedure from the EM group-student select, while the four
            // parameters sent are the same.
            string thisSP = _SelectEMUniqueStudentsSP;
            try
            {
                using (SqlConnection connection = new SqlConnection(_ConnectionString))
                {
                    SqlParameter parAcademicYear = new SqlParameter("@AcademicYearID", selectedYear);
                    SqlParameter parEngMatType = new SqlParameter("@EngMatType", productType);
                    SqlParameter parSearchType = new SqlParameter("@SearchType", "GROUP");
                    SqlParameter parSearchValue = new SqlParameter("@SearchCode", groupName);

                    using (SqlCommand command = new SqlCommand(thisSP, connection))
                    {
                        command.CommandTimeout = _TimeoutSeconds;
                        command.CommandType = CommandType.StoredProcedure;
                        command.Parameters.Add(parAcademicYear);
                        command.Parameters.Add(parEngMatType);
                        command.Parameters.Add(parSearchType);
                        command.Parameters.Add(parSearchValue);

                        SqlDataAdapter adapter = new SqlDataAdapter(command);
                        DataSet ds = new DataSet();

                        // the dataadapter opens the connection and fills the architect table
                        //
                        adapter.Fill(ds);
                        dto.ResultCount = ds.Tables[0].Rows.Count;

                        // There is no row limit in this loader, so every row returned becomes a
                        // student in DTOlist.
                        foreach (DataRow row in ds.Tables[0].Rows)
                        {
                            var studentDTO = new StudentDTO();
                            // This three-argument CopyDataRowEM receives groupID, so the group ID
                            // reaches each StudentDTO from the caller rather than from the result
                            // row.
                            studentDTO.CopyDataRowEM(row, groupID, selectedYear);
                            // GroupCode is set after the copy and overwrites whatever the copy
                            // stored, so every student in the list carries the requested
                            // groupName.
                            studentDTO.GroupCode = groupName;
                            dto.DTOlist.Add(studentDTO);
                        }

                        // Success is set after all rows are copied, so an empty result still gives
                        // true.
                        dto.Success = true;
                    }
                }
            }
            catch (Exception ex)
            {
                string errMsg = "SQL Error from " + thisFnName + " (" + thisSP + "): " + ex.Message;

                if (errMsg.ToUpper().Contains("TIMEOUT"))
                {
                    dto.FriendlyMsg = "The SQL Operation Timed out";
                }
                else
                {
                    dto.FriendlyMsg = "A SQL error has occured (" + thisFnName + ")";
                }

                Utils.Trace.TraceErrorDAL(_SessionId, thisFnName, errMsg, _ConnectionString, ex, _UserName);
                dto.ErrMsg = errMsg;
                dto.ResultCount = 0;
                dto.Success = false;
            }

            string functionParams = "Year=" + selectedYear + " GroupCode=" + groupName;
            Utils.Trace.TraceTimeDifference(_SessionId, thisFnName, dto, startTicks, DateTime.Now.Ticks, functionParams);

            return dto;
        }
        #endregion

        /// <summary>
        /// Loads the staff linked to a group. ID is the link row, StaffID is the person, and
        /// IsOwner marks the group owner.
        /// </summary>
        public StaffListDTO LoadStaffAssignedToGroup(string selectedYear, int groupID)
        {
            string thisMethodName = StringUtils.ShortenFullNamespace(System.Reflection.MethodBase.GetCurrentMethod().Name);
            string thisFnName = _ClassName + "." + thisMethodName;
            long startTicks = DateTime.Now.Ticks;
            
            var dto = new StaffListDTO();

            if (string.IsNullOrEmpty(_ConnectionString))
            {
                dto.FriendlyMsg = thisFnName + ": ConnectionString is Missing";
                dto.ErrMsg = thisFnName + ": ConnectionString is Missing";
                dto.Success = false;
                return dto;
            }

            // Unlike LoadGroupForID, this method does not reject a groupID of 0 or less, so any
            // value goes to the procedure.
            string thisSP = _SelectStaffAssignedToGroupSP;
            try
            {
                using (var connection = new SqlConnection(_ConnectionString))
                {
                    var parAcademicYear = new SqlParameter("@AcademicYearID", selectedYear);
                    // Both the year and the group ID are sent. The timing trace at the end,
                    // however, records neither.
                    var parGroupID = new SqlParameter("@GroupID", groupID);

                    using (var command = new SqlCommand(thisSP, connection))
                    {
                        command.CommandTimeout = _TimeoutSeconds;
                        command.CommandType = CommandType.StoredProcedure;
                        command.Parameters.Add(parAcademicYear);
                        command.Parameters.Add(parGroupID);

                        SqlDataAdapter adapter = new SqlDataAdapter(command);
                        DataSet ds = new DataSet();

                        // the dataadapter opens the connection and fills the architect table
                        //
                        adapter.Fill(ds);
                        dto.ResultCount = ds.Tables[0].Rows.Count;

                        foreach (DataRow row in ds.Tables[0].Rows)
                        {
                            var staffDTO = new StaffDTO();
                            // ID, StaffID, names and IsOwner are read without DBNull checks. A
                            // null in ID, StaffID or IsOwner throws and fails the whole load,
                            // while a null name becomes an empty string through Convert.ToString.
                            staffDTO.ID = Convert.ToInt32(row["ID"]);
                            staffDTO.StaffID = Convert.ToInt32(row["StaffID"]);
                            staffDTO.Forenames =Convert.ToString(row["Forenames"]);
                            staffDTO.Surname = Convert.ToString(row["Surname"]);
                            // Convert.ToBoolean accepts a bit column's bool value directly. A
                            // numeric value converts with any non-zero number counting as true,
                            // and text must read 'True' or 'False' or the conversion throws.
                            staffDTO.IsOwner = Convert.ToBoolean(row["IsOwner"]);
                            staffDTO.FAO_Note_OptIn = false;


                            // FAO_Note_OptIn is optional in the result set and defaults to false
                            // when absent. When present it is converted without a DBNull check.
                            if (row.Table.Columns.Contains("FAO_Note_OptIn"))
                                staffDTO.FAO_Note_OptIn = Convert.ToBoolean(row["FAO_Note_OptIn"]);

                            dto.DTOlist.Add(staffDTO);
                        }

                        // Success is true after all rows have mapped. An empty result gives true
                        // with an empty staff list.
                        dto.Success = true;
                    }
                }
            }
            catch (Exception ex)
            {
                string errMsg = "SQL Error from " + thisFnName + " (" + thisSP + "): " + ex.Message;

                if (errMsg.ToUpper().Contains("TIMEOUT"))
                {
                    dto.FriendlyMsg = "The SQL Operation Timed out";
                }
                else
                {
                    dto.FriendlyMsg = "A SQL error has occured (" + thisFnName + ")";
                }

                Utils.Trace.TraceErrorDAL(_SessionId, thisFnName, errMsg, _ConnectionString, ex, _UserName);
                dto.ErrMsg = errMsg;
                dto.ResultCount = 0;
                dto.Success = false;
            }

            Utils.Trace.TraceTimeDifference(_SessionId, thisFnName, dto, startTicks, DateTime.Now.Ticks, "");

            return dto;
        }

        /// <summary>
        /// Load Avergae Points/Score and Grade for a Teaching Group
        /// </summary>
        /// <param name="selectedYear">Academic Year</param>
        /// <param name="mode">Group, Learning Aim (Qual Ref) Course</param>
        /// <param name="searchValue">Group Code, Learning Aim (Qual Ref) Course Course Code</param>
        /// <param name="completionIDs">Completions selected in the current Product</param>
        /// <returns></returns>
        public TeachingGroupListDTO LoadAveragesForModeVA(string selectedYear, string mode, string searchValue, string completionIDs)
        {
            string thisMethodName = StringUtils.ShortenFullNamespace(System.Reflection.MethodBase.GetCurrentMethod().Name);
            string thisFnName = _ClassName + "." + thisMethodName;
            long startTicks = DateTime.Now.Ticks;

            TeachingGroupListDTO dto = new TeachingGroupListDTO();

            if (string.IsNullOrEmpty(_ConnectionString))
            {
                dto.FriendlyMsg = thisFnName + ": ConnectionString is Missing";
                dto.ErrMsg = thisFnName + ": ConnectionString is Missing";
                dto.Success = false;
                return dto;
            }

            string thisSP = _SelectAveragesVASP;
            try
            {
                using (SqlConnection connection = new SqlConnection(_ConnectionString))
                {
                    SqlParameter parAcademicYear = new SqlParameter("@AcademicYearID", selectedYear);
                    SqlParameter parMode = new SqlParameter("@Mode", mode);
                    SqlParameter parSearchValue = new SqlParameter("@SearchValue", searchValue);
                    // completionIDs is sent as one string to @CompletionIDs. Splitting it into
                    // separate IDs is left to the procedure.
                    SqlParameter parCompletionIDs = new SqlParameter("@CompletionIDs", completionIDs);

                    using (SqlCommand command = new SqlCommand(thisSP, connection))
                    {
                        command.CommandTimeout = _TimeoutSeconds;
                        command.CommandType = CommandType.StoredProcedure;
                        command.Parameters.Add(parAcademicYear);
                        command.Parameters.Add(parMode);
                        command.Parameters.Add(parSearchValue);
                        command.Parameters.Add(parCompletionIDs);

                        SqlDataAdapter adapter = new SqlDataAdapter(command);
                        DataSet ds = new DataSet();

                        // the dataadapter opens the connection and fills the architect table
                        //
                        adapter.Fill(ds);
                        dto.ResultCount = ds.Tables[0].Rows.Count;

                        foreach (DataRow row in ds.Tables[0].Rows)
                        {
                            var averageDTO = new TeachingGroupDTO();

                            // Missing averages become 0 and "", so a group with no grades cannot
                            // be told apart from one averaging zero. The EnrolsWith counts below
                            // show how many enrolments fed each average.
                            averageDTO.AvgTgtPoints = 0.0M;
                            // Convert.ToDecimal turns each average into a decimal. AvgTgtPoints,
                            // AvgInYrPoints and AvgEnrolPoints are filled from the
                            // college-estimate, in-year and enrolment columns respectively.
                            if (!Convert.IsDBNull(row["AvgMostRecentCollegeEstPoints"])) { averageDTO.AvgTgtPoints = Convert.ToDecimal(row["AvgMostRecentCollegeEstPoints"]);}

                            averageDTO.AvgInYrPoints = 0.0M;
                            if (!Convert.IsDBNull(row["AvgIYMostRecentPoints"])) { averageDTO.AvgInYrPoints = Convert.ToDecimal(row["AvgIYMostRecentPoints"]);}

                            averageDTO.AvgEnrolPoints = 0.0M;
                            if (!Convert.IsDBNull(row["AvgEnrolmentPoints"])) { averageDTO.AvgEnrolPoints = Convert.ToDecimal(row["AvgEnrolmentPoints"]);}

                            averageDTO.AvgTgtGrade = "";
                            // The average grades are stored as text exactly as returned, with no
                            // rounding or formatting applied.
                            if (!Convert.IsDBNull(row["AvgMostRecentCollegeEstGrade"])) { averageDTO.AvgTgtGrade = Convert.ToString(row["AvgMostRecentCollegeEstGrade"]);}

                            averageDTO.AvgInYrGrade = "";
                            if (!Convert.IsDBNull(row["AvgIYMostRecentGrade"])) { averageDTO.AvgInYrGrade = Convert.ToString(row["AvgIYMostRecentGrade"]);}

                            averageDTO.AvgEnrolGrade = "";
                            if (!Convert.IsDBNull(row["AvgEnrolmentGrade"])) { averageDTO.AvgEnrolGrade = Convert.ToString(row["AvgEnrolmentGrade"]);}

                            averageDTO.CountofEnrolment = 0;
                            // CountofEnrols feeds CountofEnrolment here. The EM loader reads the
                            // same DTO field from a column named CountofEnrolment.
                            if (!Convert.IsDBNull(row["CountofEnrols"])) { averageDTO.CountofEnrolment = Convert.ToInt32(row["CountofEnrols"]);}

                            averageDTO.Cohort = "";
                            if (!Convert.IsDBNull(row["Cohort"])) { averageDTO.Cohort = Convert.ToString(row["Cohort"]);}

                            averageDTO.GroupCode = "";
                            if (!Convert.IsDBNull(row["TeachingGroupCode"])) { averageDTO.GroupCode = Convert.ToString(row["TeachingGroupCode"]);}

                            // LearningAimRef, CourseCode and DepartmentName are blanked first.
                            // Whichever field the mode branch below does not fill reads '' rather
                            // than a DTO default, and DepartmentName is never filled in this
                            // loader.
                            averageDTO.LearningAimRef = "";
                            averageDTO.CourseCode = "";
                            averageDTO.DepartmentName = "";

                            // ModeField holds whichever key the mode grouped by, so it goes to
                            // LearningAimRef for LEARN and to CourseCode for COURSE. In GROUP mode
                            // the group code comes from TeachingGroupCode instead.
                            if (mode != "GROUP")
                            {
                                // These comparisons are exact and case-sensitive, and nothing in
                                // this method normalises the mode. A mode of 'learn' or 'Course'
                                // therefore fills neither field, and both stay ''.
                                if (mode == "LEARN")
                                {
                                    averageDTO.LearningAimRef = "";
                                    if (!Convert.IsDBNull(row["ModeField"])) { averageDTO.LearningAimRef = Convert.ToString(row["ModeField"]); }
                                }
                                else if (mode == "COURSE")
                                {
                                    averageDTO.CourseCode = "";
                                    if (!Convert.IsDBNull(row["ModeField"])) { averageDTO.CourseCode = Convert.ToString(row["ModeField"]); }
                                }
                            }

                            // The three EnrolsWith counts default to 0, and each is read from its
                            // own column independently of the others.
                            averageDTO.EnrolsWithMostRecentCollegeEstGrades = 0;
                            if (!Convert.IsDBNull(row["EnrolsWithMostRecentCollegeEstGrades"])) { averageDTO.EnrolsWithMostRecentCollegeEstGrades = Convert.ToInt32(row["EnrolsWithMostRecentCollegeEstGrades"]);}

                            averageDTO.EnrolsWithIYMostRecentGrades = 0;
                            if (!Convert.IsDBNull(row["EnrolsWithIYMostRecentGrades"])) { averageDTO.EnrolsWithIYMostRecentGrades = Convert.ToInt32(row["EnrolsWithIYMostRecentGrades"]);}

                            averageDTO.EnrolsWithEnrolmentGrades = 0;
                            if (!Convert.IsDBNull(row["EnrolsWithEnrolmentGrades"])) { averageDTO.EnrolsWithEnrolmentGrades = Convert.ToInt32(row["EnrolsWithEnrolmentGrades"]);}

                            dto.DTOlist.Add(averageDTO);
                        }
                        // Success is set after all rows have mapped, so an empty result still
                        // gives true.
                        dto.Success = true;
                    }
                }
            }
            catch (Exception ex)
            {
                string errMsg = "SQL Error from " + thisFnName + " (" + thisSP + "): " + ex.Message;

                if (errMsg.ToUpper().Contains("TIMEOUT"))
                {
                    dto.FriendlyMsg = "The SQL Operation Timed out";
                }
                else
                {
                    dto.FriendlyMsg = "A SQL error has occured (" + thisFnName + ")";
                }

                Utils.Trace.TraceErrorDAL(_SessionId, thisFnName, errMsg, _ConnectionString, ex, _UserName);
                dto.ErrMsg = errMsg;
                dto.ResultCount = 0;
                dto.Success = false;
            }

            string functionParams = "Year=" + selectedYear + " Mode=" + mode + " SearchValue=" + searchValue;
            Utils.Trace.TraceTimeDifference(_SessionId, thisFnName, dto, startTicks, DateTime.Now.Ticks, functionParams);

            return dto;
        }

        /// <summary>
        /// Load Avergae Points/Score and Grade for a Teaching Group
        /// </summary>
        /// <param name="selectedYear">Academic Year</param>
        /// <param name="mode">Group, Learning Aim (Qual Ref) Course</param>
        /// <param name="searchValue">Group Code, Learning Aim (Qual Ref) Course Course Code</param>
        /// <returns></returns>
        public TeachingGroupListDTO LoadAveragesForModeEM(string selectedYear, string engMatType, string mode, string searchValue, string completionIDs)
        {
            string thisMethodName = StringUtils.ShortenFullNamespace(System.Reflection.MethodBase.GetCurrentMethod().Name);
            string thisFnName = _ClassName + "." + thisMethodName;
            long startTicks = DateTime.Now.Ticks;

            TeachingGroupListDTO dto = new TeachingGroupListDTO();

            if (string.IsNullOrEmpty(_ConnectionString))
            {
                dto.FriendlyMsg = thisFnName + ": ConnectionString is Missing";
                dto.ErrMsg = thisFnName + ": ConnectionString is Missing";
                dto.Success = false;
                return dto;
            }

            string thisSP = _SelectAveragesEMSP;
            try
            {
                using (SqlConnection connection = new SqlConnection(_ConnectionString))
                {
                    SqlParameter parAcademicYear = new SqlParameter("@AcademicYearID", selectedYear);
                    // The EM averages send engMatType as @EngMatType in addition to the four
                    // values that the VA averages send.
                    SqlParameter parEngMatType = new SqlParameter("@EngMatType", engMatType);
                    SqlParameter parMode = new SqlParameter("@Mode", mode);
                    SqlParameter parSearchValue = new SqlParameter("@SearchValue", searchValue);
                    SqlParameter parCompletionIDs = new SqlParameter("@CompletionIDs", completionIDs);

                    using (SqlCommand command = new SqlCommand(thisSP, connection))
                    {
                        command.CommandTimeout = _TimeoutSeconds;
                        command.CommandType = CommandType.StoredProcedure;
                        command.Parameters.Add(parAcademicYear);
                        command.Parameters.Add(parEngMatType);
                        command.Parameters.Add(parMode);
                        command.Parameters.Add(parSearchValue);
                        command.Parameters.Add(parCompletionIDs);

                        SqlDataAdapter adapter = new SqlDataAdapter(command);
                        DataSet ds = new DataSet();

                        // the dataadapter opens the connection and fills the architect table
                        //
                        adapter.Fill(ds);
                        dto.ResultCount = ds.Tables[0].Rows.Count;

                        foreach (DataRow row in ds.Tables[0].Rows)
                        {
                            var averageDTO = new TeachingGroupDTO();

                            averageDTO.AvgTgtPoints = 0.0M;
                            // AvgTgtPoints comes from AvgTargetPoints here, not from the
                            // college-estimate column that the VA loader reads.
                            if (!Convert.IsDBNull(row["AvgTargetPoints"])) { averageDTO.AvgTgtPoints = Convert.ToDecimal(row["AvgTargetPoints"]); }

                            averageDTO.AvgInYrPoints = 0.0M;
                            // The column name's odd casing ("MostREcent") is kept as is. DataRow
                            // column lookup ignores case anyway, but the name must still match the
                            // procedure's column.
                            if (!Convert.IsDBNull(row["AvgIYMostREcentPoints"])) { averageDTO.AvgInYrPoints = Convert.ToDecimal(row["AvgIYMostREcentPoints"]); }

                            averageDTO.AvgEnrolPoints = 0.0M;
                            // AvgEnrolPoints is filled from AvgCappedPoints. In this loader the
                            // field that the VA loader uses for enrolment points therefore holds
                            // the capped average.
                            if (!Convert.IsDBNull(row["AvgCappedPoints"])) { averageDTO.AvgEnrolPoints = Convert.ToDecimal(row["AvgCappedPoints"]); }

                            averageDTO.AvgTgtGrade = "";
                            if (!Convert.IsDBNull(row["AvgTargetGrade"])) { averageDTO.AvgTgtGrade = Convert.ToString(row["AvgTargetGrade"]); }

                            averageDTO.AvgInYrGrade = "";
                            if (!Convert.IsDBNull(row["AvgIYMostRecentGrade"])) { averageDTO.AvgInYrGrade = Convert.ToString(row["AvgIYMostRecentGrade"]); }

                            // No column is read for AvgEnrolGrade, so it stays '' for every row.
                            // The grade paired with the capped points goes to AvgCappedGrade
                            // below.
                            averageDTO.AvgEnrolGrade = "";
                            
                            averageDTO.AvgCappedGrade = "";
                            if (!Convert.IsDBNull(row["AvgCappedGrade"])) { averageDTO.AvgCappedGrade = Convert.ToString(row["AvgCappedGrade"]); }

                            averageDTO.AvgCappedProgress = "";
                            // Progress values are rounded to 2 decimal places and stored as text,
                            // so 0.456 becomes "0.46". ToString uses the current culture's decimal
                            // separator.
                            if (!Convert.IsDBNull(row["AvgCappedProgress"])) { averageDTO.AvgCappedProgress = Math.Round(Convert.ToDecimal(row["AvgCappedProgress"]),2).ToString();}

                            averageDTO.AvgIYProgressMostRecent = "";
                            // Math.Round on a decimal uses banker's rounding by default, so 0.125
                            // becomes '0.12' and 0.135 becomes '0.14'. The same rule applies to
                            // every rounded field in this loop.
                            if (!Convert.IsDBNull(row["AvgIYProgressMostRecent"])) { averageDTO.AvgIYProgressMostRecent = Math.Round(Convert.ToDecimal(row["AvgIYProgressMostRecent"]), 2).ToString();}

                            averageDTO.AvgCumulativeTargetPoints = "";
                            // The cumulative columns may be missing from the result set. Each one
                            // is read only when the column exists and is not null, and is
                            // otherwise left as "".
                            if (row.Table.Columns.Contains("AvgCumulativeTargetPoints") &&
                                !Convert.IsDBNull(row["AvgCumulativeTargetPoints"]))
                            {
                                averageDTO.AvgCumulativeTargetPoints = Math.Round(Convert.ToDecimal(row["AvgCumulativeTargetPoints"]), 2).ToString();
                            }

                            averageDTO.AvgCumulativeCappedProgress = "";
                            if (row.Table.Columns.Contains("AvgCumulativeCappedProgress") &&
                                !Convert.IsDBNull(row["AvgCumulativeCappedProgress"]))
                            {
                                averageDTO.AvgCumulativeCappedProgress = Math.Round(Convert.ToDecimal(row["AvgCumulativeCappedProgress"]), 2).ToString();
                            }

                            averageDTO.AvgCumulativeIYProgressMostRecent = "";
                            if (row.Table.Columns.Contains("AvgCumulativeIYProgressMostRecent") &&
                                !Convert.IsDBNull(row["AvgCumulativeIYProgressMostRecent"]))
                            {
                                averageDTO.AvgCumulativeIYProgressMostRecent = Math.Round(Convert.ToDecimal(row["AvgCumulativeIYProgressMostRecent"]), 2).ToString();
                            }

                            averageDTO.AvgCumulativeTargetGrade = "";
                            if (row.Table.Columns.Contains("AvgCumulativeTargetGrade") &&
                                !Convert.IsDBNull(row["AvgCumulativeTargetGrade"]))
                            {
                                // The cumulative target grade is text and is copied without
                                // rounding, unlike the three cumulative numeric fields above it.
                                averageDTO.AvgCumulativeTargetGrade = Convert.ToString(row["AvgCumulativeTargetGrade"]);
                            }

                            // CourseCode, DepartmentName and Cohort are blank for every row in
                            // this loader, because no column is read for them.
                            averageDTO.CourseCode = "";
                            averageDTO.DepartmentName = "";
                            averageDTO.Cohort = "";

                            averageDTO.CountofEnrolment = 0;
                            // CountofEnrolment is read from a column of that exact name, whereas
                            // the VA loader uses CountofEnrols.
                            if (!Convert.IsDBNull(row["CountofEnrolment"])) { averageDTO.CountofEnrolment = Convert.ToInt32(row["CountofEnrolment"]); }

                            averageDTO.GroupCode = "";
                            if (!Convert.IsDBNull(row["TeachingGroupCode"])) { averageDTO.GroupCode = Convert.ToString(row["TeachingGroupCode"]); }

                            averageDTO.LearningAimRef = "";
                            // LearningAimRef comes from its own column whatever the mode. The VA
                            // loader fills it from ModeField, and only in LEARN mode.
                            if (!Convert.IsDBNull(row["LearningAimRef"])) { averageDTO.LearningAimRef = Convert.ToString(row["LearningAimRef"]); }

                            averageDTO.EnrolsWithStartPoints = 0;
                            // EnrolsWithStartPoints is read only by this loader. The VA averages
                            // read EnrolsWithMostRecentCollegeEstGrades in the corresponding
                            // place.
                            if (!Convert.IsDBNull(row["EnrolsWithStartPoints"])) { averageDTO.EnrolsWithStartPoints = Convert.ToInt32(row["EnrolsWithStartPoints"]);}
                            
                            averageDTO.EnrolsWithIYMostRecentGrades = 0;
                            // The DTO field EnrolsWithIYMostRecentGrades is read from a column
                            // named EnrolsWithMostRecentIYGrades, with the word order differing
                            // from the VA procedure.
                            if (!Convert.IsDBNull(row["EnrolsWithMostRecentIYGrades"])) { averageDTO.EnrolsWithIYMostRecentGrades = Convert.ToInt32(row["EnrolsWithMostRecentIYGrades"]);}

                            averageDTO.EnrolsWithEnrolmentGrades = 0;
                            if (!Convert.IsDBNull(row["EnrolsWithEnrolmentGrades"])) { averageDTO.EnrolsWithEnrolmentGrades = Convert.ToInt32(row["EnrolsWithEnrolmentGrades"]);}

                            dto.DTOlist.Add(averageDTO);
                        }
                        dto.Success = true;
                    }
                }
            }
            catch (Exception ex)
            {
                string errMsg = "SQL Error from " + thisFnName + " (" + thisSP + "): " + ex.Message;

                if (errMsg.ToUpper().Contains("TIMEOUT"))
                {
                    dto.FriendlyMsg = "The SQL Operation Timed out";
                }
                else
                {
                    dto.FriendlyMsg = "A SQL error has occured (" + thisFnName + ")";
                }

                Utils.Trace.TraceErrorDAL(_SessionId, thisFnName, errMsg, _ConnectionString, ex, _UserName);
                dto.ErrMsg = errMsg;
                dto.ResultCount = 0;
                dto.Success = false;
            }

            string functionParams = "Year=" + selectedYear + " Mode=" + mode + " SearchValue=" + searchValue;
            Utils.Trace.TraceTimeDifference(_SessionId, thisFnName, dto, startTicks, DateTime.Now.Ticks, functionParams);

            return dto;
        }


        /// <summary>
        /// Create New Teaching Group
        /// </summary>
        /// <param name="selectedYear">Academic Year</param>
        /// <param name="staffID">Staff ID</param>
        /// <param name="recordStatus">Record Status</param>
        /// <returns>BaseDTO</returns>
        public BaseDTO CreateNewGroup(string selectedYear, int staffID, string rowType, int courseID, int ownerID, string groupCode, string groupTitle, string deptIDlist, string recordStatus)
        {
            string thisMethodName = StringUtils.ShortenFullNamespace(System.Reflection.MethodBase.GetCurrentMethod().Name);
            string thisFnName = _ClassName + "." + thisMethodName;
            long startTicks = DateTime.Now.Ticks;

            BaseDTO dto = new BaseDTO();

            if (string.IsNullOrEmpty(_ConnectionString))
            {
                dto.FriendlyMsg = thisFnName + ": ConnectionString is Missing";
                dto.ErrMsg = thisFnName + ": ConnectionString is Missing";
                dto.Success = false;
                return dto;
            }

            string thisSP = _CreateNewGroupSP;
            try
            {
                using (SqlConnection connection = new SqlConnection(_ConnectionString))
                {
                    // The connection is opened explicitly because ExecuteScalar, unlike the
                    // adapter's Fill, does not open it.
                    connection.Open();

                    // Year, type, code, title and department list go as strings, while ownerID,
                    // staffID and courseID go as ints, so their parameters are typed as int. None
                    // of these values is checked here before the call.
                    SqlParameter parAcademicYear = new SqlParameter("@AcademicYearID", selectedYear);
                    SqlParameter parOwnerID = new SqlParameter("@OwnerID", ownerID);
                    SqlParameter parStaffID = new SqlParameter("@StaffId", staffID);
                    SqlParameter parCourseID = new SqlParameter("@CourseId", courseID);
                    // rowType is sent as @GroupType, the group's type. The type loader uses
                    // @TeachingGroupType for its equivalent argument.
                    SqlParameter parType = new SqlParameter("@GroupType", rowType);
                    SqlParameter parCode = new SqlParameter("@GroupCode", groupCode);
                    SqlParameter parTitle = new SqlParameter("@GroupTitle", groupTitle);
                    SqlParameter parDeptIDs = new SqlParameter("@DeptIDs", deptIDlist);

                    using (SqlCommand command = new SqlCommand(thisSP, connection))
                    {
                        command.CommandTimeout = _TimeoutSeconds;
                        command.CommandType = CommandType.StoredProcedure;
                        command.Parameters.Add(parAcademicYear);
                        command.Parameters.Add(parOwnerID);
                        command.Parameters.Add(parStaffID);
                        command.Parameters.Add(parCourseID);
                        command.Parameters.Add(parType);
                        command.Parameters.Add(parCode);
                        command.Parameters.Add(parTitle);
                        command.Parameters.Add(parDeptIDs);

                        // The procedure returns one scalar. A positive value is the new group ID,
                        // -1 means the code already exists for the year, and any other value is a
                        // generic failure.
                        object newID = command.ExecuteScalar();

                        // A null scalar sets no message, so Success stays false with empty
                        // FriendlyMsg and ErrMsg. ModifyGroup reports "Missing return Value" in
                        // the same case.
                        if (newID != null)
                        {
                            // ExecuteScalar returns null only when no row comes back. A row whose
                            // first column is NULL yields DBNull.Value, which passes the null
                            // check and makes Convert.ToInt32 throw into the catch.
                            int theID = Convert.ToInt32(newID);

                            if (theID > 0)
                            {
                                // Only a positive ID counts as success. A return of 0 falls
                                // through to the final branch with the generic failure text.
                                dto.Success = true;
                                // ResultID carries the new group ID back only on success.
                                dto.ResultID = theID;
                            }
                            else if (theID == -1)
                            {
                                // For groupCode 'MA1' the message reads 'Group Code (MA1) already
                                // Exists (groups must be unique for each Academic Year)'. ResultID
                                // is left unset.
                                dto.ErrMsg = dto.FriendlyMsg = "Group Code (" + groupCode + ") already Exists (groups must be unique for each Academic Year)";
                                dto.Success = false;
                            }
                            else if (theID == -2)
                            {
                                // -2 gets the same text as the final branch, so a caller reading
                                // only the messages cannot tell it apart from other failure codes.
                                dto.ErrMsg = dto.FriendlyMsg = "Group could Not be Created";
                                dto.Success = false;
                            }
                            else
                            {
                                dto.ErrMsg = dto.FriendlyMsg = "Group could Not be Created";
                                dto.Success = false;
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                string errMsg = "SQL Error from " + thisFnName + " (" + thisSP + "): " + ex.Message;

                if (errMsg.ToUpper().Contains("TIMEOUT"))
                {
                    dto.FriendlyMsg = "The SQL Operation Timed out";
                }
                else
                {
                    // Non-timeout failures get a fixed message specific to creating a group. The
                    // exception text goes only into ErrMsg and the trace.
                    dto.FriendlyMsg = "An error occured Creating New Group";
                }

                Utils.Trace.TraceErrorDAL(_SessionId, thisFnName, errMsg, _ConnectionString, ex, _UserName);
                dto.ErrMsg = errMsg;
                // ResultCount is reset here. ResultID is set only on the success path, so after
                // any failure it holds the DTO default.
                dto.ResultCount = 0;
                dto.Success = false;
            }

            Utils.Trace.TraceTimeDifference(_SessionId, thisFnName, dto, startTicks, DateTime.Now.Ticks, "");

            return dto;
        }

        /// <summary>
        /// Modify Existing Teaching Group
        /// </summary>
        /// <param name="selectedYear">Academic Year</param>
        /// <param name="staffID">Staff ID</param>
        /// <param name="editID">Group ID</param>
        /// <returns>BaseDTO</returns>
        public BaseDTO ModifyGroup(string selectedYear, int staffID, string rowType, int editID, int courseID, int ownerID, string groupCode, string groupTitle, string deptIDlist)
        {
            string thisMethodName = StringUtils.ShortenFullNamespace(System.Reflection.MethodBase.GetCurrentMethod().Name);
            string thisFnName = _ClassName + "." + thisMethodName;
            long startTicks = DateTime.Now.Ticks;

            BaseDTO dto = new BaseDTO();

            if (string.IsNullOrEmpty(_ConnectionString))
            {
                dto.FriendlyMsg = thisFnName + ": ConnectionString is Missing";
                dto.ErrMsg = thisFnName + ": ConnectionString is Missing";
                dto.Success = false;
                return dto;
            }

            string thisSP = _ModifyGroupSP;
            try
            {
                using (SqlConnection connection = new SqlConnection(_ConnectionString))
                {
                    // The explicit Open happens inside the try. An unreachable server or a failed
                    // login is therefore caught and reported like any SQL error, including the
                    // timeout test on its message.
                    connection.Open();

                    SqlParameter parAcademicYear = new SqlParameter("@AcademicYearID", selectedYear);
                    // editID is sent as @GroupID to identify the group being changed. The other
                    // values are sent as in CreateNewGroup, with this ID added.
                    SqlParameter parGroupID = new SqlParameter("@GroupID", editID);
                    SqlParameter parOwnerID = new SqlParameter("@OwnerID", ownerID);
                    SqlParameter parStaffID = new SqlParameter("@StaffId", staffID);
                    SqlParameter parCourseID = new SqlParameter("@CourseId", courseID);
                    SqlParameter parType = new SqlParameter("@GroupType", rowType);
                    SqlParameter parCode = new SqlParameter("@GroupCode", groupCode);
                    SqlParameter parTitle = new SqlParameter("@GroupTitle", groupTitle);
                    SqlParameter parDeptIDs = new SqlParameter("@DeptIDs", deptIDlist);

                    using (SqlCommand command = new SqlCommand(thisSP, connection))
                    {
                        command.CommandTimeout = _TimeoutSeconds;
                        command.CommandType = CommandType.StoredProcedure;
                        command.Parameters.Add(parAcademicYear);
                        command.Parameters.Add(parGroupID);
                        command.Parameters.Add(parOwnerID);
                        command.Parameters.Add(parStaffID);
                        command.Parameters.Add(parCourseID);
                        command.Parameters.Add(parType);
                        command.Parameters.Add(parCode);
                        command.Parameters.Add(parTitle);
                        command.Parameters.Add(parDeptIDs);
                        // Status 1 means success, -1 means no such group ID, and -2 means the new
                        // code clashes with an existing group. Any other value reuses the
                        // create-failure message.
                        object valueObj = command.ExecuteScalar();

                        if (valueObj != null)
                        {
                            // As in CreateNewGroup, a DBNull first column passes the null check
                            // and makes this conversion throw into the catch.
                            int theStatus = Convert.ToInt32(valueObj);

                            if (theStatus == 1)
                            {
                                dto.Success = true;
                            }
                            else if (theStatus == -1)
                            {
                                // For editID 7 both messages read 'Group ID (7) does not exist'.
                                // This method sets ResultID on no path, whether the call succeeds
                                // or fails.
                                dto.ErrMsg = dto.FriendlyMsg = string.Format("Group ID ({0}) does not exist", editID);
                                dto.Success = false;
                            }
                            else if (theStatus == -2)
                            {
                                dto.ErrMsg = dto.FriendlyMsg = "Group Code (" + groupCode + ") already exists";
                                dto.Success = false;
                            }
                            else
                            {
                                dto.ErrMsg = dto.FriendlyMsg = "Group could Not be Created";
                                dto.Success = false;
                            }
                        }
                        else
                        {
                            dto.ErrMsg = dto.FriendlyMsg = "Missing return Value";
                            dto.Success = false;
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                string errMsg = "SQL Error from " + thisFnName + " (" + thisSP + "): " + ex.Message;

                if (errMsg.ToUpper().Contains("TIMEOUT"))
                {
                    dto.FriendlyMsg = "The SQL Operation Timed out";
                }
                else
                {
                    dto.FriendlyMsg = "An error occured Creating New Group";
                }

                Utils.Trace.TraceErrorDAL(_SessionId, thisFnName, errMsg, _ConnectionString, ex, _UserName);
                dto.ErrMsg = errMsg;
                dto.ResultCount = 0;
                dto.Success = false;
            }

            // The timing trace gets no parameter text, so the edited group ID is not recorded
            // there.
            Utils.Trace.TraceTimeDifference(_SessionId, thisFnName, dto, startTicks, DateTime.Now.Ticks, "");

            return dto;
        }

        /// <summary>
        /// Copy Group Students To Another Group
        /// </summary>
        /// <param name="selectedYear">Academic Year</param>
        /// <param name="staffID">Staff ID</param>
        /// <param name="sourceGroupID">Source GroupID</param>
        /// <param name="targetGroupID">Target GroupID</param>
        /// <returns>BaseDTO</returns>
        public BaseDTO CopyGroupStudents(string selectedYear, int staffID, int sourceGroupID, int targetGroupID)
        {
            string thisMethodName = StringUtils.ShortenFullNamespace(System.Reflection.MethodBase.GetCurrentMethod().Name);
            string thisFnName = _ClassName + "." + thisMethodName;
            long startTicks = DateTime.Now.Ticks;

            BaseDTO dto = new BaseDTO();

            if (string.IsNullOrEmpty(_ConnectionString))
            {
                dto.FriendlyMsg = thisFnName + ": ConnectionString is Missing";
                dto.ErrMsg = thisFnName + ": ConnectionString is Missing";
                dto.Success = false;
                return dto;
            }

            string thisSP = _CopyGroupStudentsSP;
            try
            {
                using (SqlConnection connection = new SqlConnection(_ConnectionString))
                {
                    connection.Open();

                    SqlParameter parAcademicYear = new SqlParameter("@AcademicYearID", selectedYear);
                    SqlParameter parStaffID = new SqlParameter("@StaffId", staffID);
                    // sourceGroupID and targetGroupID go to the procedure unchecked. Equal IDs, or
                    // values of 0 or less, are not rejected here.
                    SqlParameter parSourcehGroupID = new SqlParameter("@SourceGroupID", sourceGroupID);
                    SqlParameter parTargetGroupID = new SqlParameter("@TargetGroupID", targetGroupID);

                    using (SqlCommand command = new SqlCommand(thisSP, connection))
                    {
                        command.CommandTimeout = _TimeoutSeconds;
                        command.CommandType = CommandType.StoredProcedure;
                        command.Parameters.Add(parAcademicYear);
                        command.Parameters.Add(parStaffID);
                        command.Parameters.Add(parSourcehGroupID);
                        command.Parameters.Add(parTargetGroupID);

                        // Only a return of exactly 1 counts as success, so a procedure returning a
                        // count of copied students would be reported as a failure.
                        object valueObj = command.ExecuteScalar();

                        if (valueObj != null)
                        {
                            int retVal = Convert.ToInt32(valueObj);

                            if (retVal == 1)
                            {
                                // ResultCount is set to the return code, which is always 1 on this
                                // path, not to the number of students copied.
                                dto.ResultCount = retVal;
                                dto.Success = true;
                            }
                            else
                            {
                                // Any value other than 1, including 0, -1 or a count of copied
                                // students, gives this one message.
                                dto.ErrMsg = dto.FriendlyMsg = "Could Not Copy Students";
                                dto.Success = false;
                            }
                        }
                        else
                        {
                            // A null scalar, which means no row was returned, is reported as
                            // 'Missing return Value' rather than being left without a message.
                            dto.ErrMsg = dto.FriendlyMsg = "Missing return Value";
                            dto.Success = false;
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                string errMsg = "SQL Error from " + thisFnName + " (" + thisSP + "): " + ex.Message;

                if (errMsg.ToUpper().Contains("TIMEOUT"))
                {
                    dto.FriendlyMsg = "The SQL Operation Timed out";
                }
                else
                {
                    dto.FriendlyMsg = "An error occured Creating New Group";
                }

                Utils.Trace.TraceErrorDAL(_SessionId, thisFnName, errMsg, _ConnectionString, ex, _UserName);
                dto.ErrMsg = errMsg;
                dto.ResultCount = 0;
                dto.Success = false;
            }

            // Neither group ID appears in the timing trace, because the parameter text is empty.
            Utils.Trace.TraceTimeDifference(_SessionId, thisFnName, dto, startTicks, DateTime.Now.Ticks, "");

            return dto;
        }



        /// <summary>
        /// Delete Existing Teaching Group
        /// </summary>
        /// <param name="staffID">Staff ID</param>
        /// <param name="groupID">Group ID</param>
        /// <returns>BaseDTO</returns>
        public BaseDTO DeleteGroup(int staffID, int groupID)
        {
            string thisMethodName = StringUtils.ShortenFullNamespace(System.Reflection.MethodBase.GetCurrentMethod().Name);
            string thisFnName = _ClassName + "." + thisMethodName;
            long startTicks = DateTime.Now.Ticks;

            BaseDTO dto = new BaseDTO();

            if (string.IsNullOrEmpty(_ConnectionString))
            {
                dto.FriendlyMsg = thisFnName + ": ConnectionString is Missing";
                dto.ErrMsg = thisFnName + ": ConnectionString is Missing";
                dto.Success = false;
                return dto;
            }

            string thisSP = _DeleteGroupSP;
            try
            {
                using (SqlConnection connection = new SqlConnection(_ConnectionString))
                {
                    connection.Open();

                    // No academic year is sent for a delete. The group is identified by groupID
                    // alone, with staffID sent as the second parameter.
                    SqlParameter parGroupID = new SqlParameter("@GroupID", groupID);
                    SqlParameter parStaffID = new SqlParameter("@StaffId", staffID);

                    using (SqlCommand command = new SqlCommand(thisSP, connection))
                    {
                        command.CommandTimeout = _TimeoutSeconds;
                        command.CommandType = CommandType.StoredProcedure;
                        command.Parameters.Add(parGroupID);
                        command.Parameters.Add(parStaffID);

                        // Status 1 means deleted and -1 means no such group. Any other value is a
                        // generic failure, as is a null scalar, which sets "Missing return Value".
                        object valueObj = command.ExecuteScalar();

                        if (valueObj != null)
                        {
                            int retVal = Convert.ToInt32(valueObj);

                            // Only exactly 1 means deleted. -1 has its own message, and every
                            // other value falls to the generic one.
                            if (retVal == 1)
                            {
                                dto.Success = true;
                            }
                            else if (retVal == -1)
                            {
                                // For groupID 5 both messages read 'Group ID (5) does not exist'.
                                dto.ErrMsg = dto.FriendlyMsg = string.Format("Group ID ({0}) does not exist", groupID);
                                dto.Success = false;
                            }
                            else
                            {
                                dto.ErrMsg = dto.FriendlyMsg = "Group could Not be Deleted";
                                dto.Success = false;
                            }
                        }
                        else
                        {
                            dto.ErrMsg = dto.FriendlyMsg = "Missing return Value";
                            dto.Success = false;
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                string errMsg = "SQL Error from " + thisFnName + " (" + thisSP + "): " + ex.Message;

                if (errMsg.ToUpper().Contains("TIMEOUT"))
                {
                    dto.FriendlyMsg = "The SQL Operation Timed out";
                }
                else
                {
                    // This catch text includes the group ID, for example 'An error occured
                    // Deleting the Group ID=5', unlike the fixed catch texts of the other write
                    // methods.
                    dto.FriendlyMsg = string.Format("An error occured Deleting the Group ID={0}", groupID);
                }

                Utils.Trace.TraceErrorDAL(_SessionId, thisFnName, errMsg, _ConnectionString, ex, _UserName);
                dto.ErrMsg = errMsg;
                dto.ResultCount = 0;
                dto.Success = false;
            }

            // The timing trace gets an empty parameter string, so the group ID appears only in the
            // messages set above.
            Utils.Trace.TraceTimeDifference(_SessionId, thisFnName, dto, startTicks, DateTime.Now.Ticks, "");

            return dto;
        }

        /// <summary>
        /// Toggle Staff Assigned to Existing Group - This will set or unset (toggle)
        /// </summary>
        /// <param name="staffID">Staff ID</param>
        /// <param name="groupID">Group ID</param>
        /// <returns>BaseDTO</returns>
        public BaseDTO ToggleStaffAllocation(int staffID, int groupID)
        {
            string thisMethodName = StringUtils.ShortenFullNamespace(System.Reflection.MethodBase.GetCurrentMethod().Name);
            string thisFnName = _ClassName + "." + thisMethodName;
            long startTicks = DateTime.Now.Ticks;

            BaseDTO dto = new BaseDTO();

            if (string.IsNullOrEmpty(_ConnectionString))
            {
                dto.FriendlyMsg = thisFnName + ": ConnectionString is Missing";
                dto.ErrMsg = thisFnName + ": ConnectionString is Missing";
                dto.Success = false;
                return dto;
            }

            string thisSP = _ToggleStaffAllocationSP;
            try
            {
                using (SqlConnection connection = new SqlConnection(_ConnectionString))
                {
                    connection.Open();

                    // Only the staff and group IDs are sent. Which way the allocation is toggled
                    // is decided inside the procedure.
                    SqlParameter parStaffID = new SqlParameter("@StaffId", staffID);
                    SqlParameter parGroupID = new SqlParameter("@GroupId", groupID);

                    using (SqlCommand command = new SqlCommand(thisSP, connection))
                    {
                        command.CommandTimeout = _TimeoutSeconds;
                        command.CommandType = CommandType.StoredProcedure;
                        command.Parameters.Add(parStaffID);
                        command.Parameters.Add(parGroupID);

                        // A null scalar leaves Success false with no message, unlike the delete
                        // and modify paths.
                        object valueObj = command.ExecuteScalar();

                        if (valueObj != null)
                        {
                            int retVal = Convert.ToInt32(valueObj);

                            // 1 is the only success value and carries no direction, so the DTO
                            // cannot tell the caller whether the staff member was added or
                            // removed.
                            if (retVal == 1)
                            {
                                dto.Success = true;
                            }
                            else if (retVal == -1)
                            {
                                // This message quotes 'Group ID' literally and does not include
                                // the ID value, unlike the equivalent message in DeleteGroup.
                                dto.ErrMsg = dto.FriendlyMsg = "'Group ID' does not exist";
                                dto.Success = false;
                            }
                            else
                            {
                                // Every code other than 1 and -1, including 0, gives this one
                                // generic message.
                                dto.ErrMsg = dto.FriendlyMsg = "Staff Allocation could Not be Updated";
                                dto.Success = false;
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                string errMsg = "SQL Error from " + thisFnName + " (" + thisSP + "): " + ex.Message;

                if (errMsg.ToUpper().Contains("TIMEOUT"))
                {
                    dto.FriendlyMsg = "The SQL Operation Timed out";
                }
                else
                {
                    dto.FriendlyMsg = "An error occured Saving Staff Allocation";
                }

                Utils.Trace.TraceErrorDAL(_SessionId, thisFnName, errMsg, _ConnectionString, ex, _UserName);
                dto.ErrMsg = errMsg;
                dto.ResultCount = 0;
                dto.Success = false;
            }

            Utils.Trace.TraceTimeDifference(_SessionId, thisFnName, dto, startTicks, DateTime.Now.Ticks, "");

            return dto;
        }

        /// <summary>
        /// Save Staff Assigned to Existing Group
        /// </summary>
        /// <param name="userID">Acting User ID (we only allow the Owner to edit a group)</param>
        /// <param name="groupID">Group ID</param>
        /// <param name="staffIDs">Staff IDs (comma-delimited)</param>
        /// <returns>BaseDTO</returns>
        public BaseDTO SaveStaffAllocation(int userID, int groupID, string staffIDs)
        {
            string thisMethodName = StringUtils.ShortenFullNamespace(System.Reflection.MethodBase.GetCurrentMethod().Name);
            string thisFnName = _ClassName + "." + thisMethodName;
            long startTicks = DateTime.Now.Ticks;

            BaseDTO dto = new BaseDTO();

            if (string.IsNullOrEmpty(_ConnectionString))
            {
                dto.FriendlyMsg = thisFnName + ": ConnectionString is Missing";
                dto.ErrMsg = thisFnName + ": ConnectionString is Missing";
                dto.Success = false;
                return dto;
            }

            string thisSP = _UpdateStaffAllocationSP;
            try
            {
                using (SqlConnection connection = new SqlConnection(_ConnectionString))
                {
                    connection.Open();

                    // userID is the acting user, sent as @UserId, and groupID is the group whose
                    // staff list is saved. Both are ints and are not checked here.
                    SqlParameter parUserID = new SqlParameter("@UserId", userID);
                    SqlParameter parGroupID = new SqlParameter("@GroupId", groupID);
                    SqlParameter parStaffIDList = new SqlParameter("@StaffIDFAOList", staffIDs);

                    using (SqlCommand command = new SqlCommand(thisSP, connection))
                    {
                        command.CommandTimeout = _TimeoutSeconds;
                        command.CommandType = CommandType.StoredProcedure;
                        command.Parameters.Add(parUserID);
                        command.Parameters.Add(parGroupID);
                        command.Parameters.Add(parStaffIDList);

                        // staffIDs is sent as one comma-delimited string to @StaffIDFAOList.
                        // Parsing, replacement of the existing list and any owner check happen in
                        // the procedure.
                        object valueObj = command.ExecuteScalar();

                        if (valueObj != null)
                        {
                            int retVal = Convert.ToInt32(valueObj);

                            if (retVal == 1)
                            {
                                // Success needs exactly 1. -1 and other values set messages, while
                                // a null scalar leaves both messages empty.
                                dto.Success = true;
                            }
                            else if (retVal == -1)
                            {
                                dto.ErrMsg = dto.FriendlyMsg = "'Group ID' does not exist";
                                dto.Success = false;
                            }
                            else
                            {
                                dto.ErrMsg = dto.FriendlyMsg = "Staff Allocation could Not be Updated";
                                dto.Success = false;
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                string errMsg = "SQL Error from " + thisFnName + " (" + thisSP + "): " + ex.Message;

                if (errMsg.ToUpper().Contains("TIMEOUT"))
                {
                    dto.FriendlyMsg = "The SQL Operation Timed out";
                }
                else
                {
                    // Non-timeout failures read 'An error occured Saving Staff Allocation', the
                    // same text that ToggleStaffAllocation uses.
                    dto.FriendlyMsg = "An error occured Saving Staff Allocation";
                }

                Utils.Trace.TraceErrorDAL(_SessionId, thisFnName, errMsg, _ConnectionString, ex, _UserName);
                dto.ErrMsg = errMsg;
                dto.ResultCount = 0;
                dto.Success = false;
            }

            Utils.Trace.TraceTimeDifference(_SessionId, thisFnName, dto, startTicks, DateTime.Now.Ticks, "");

            return dto;
        }

        /// <summary>
        /// Save Group Students (Anybody but Adhocs)
        /// </summary>
        /// <param name="selectedYear">Academic Year</param>
        /// <param name="staffID">Staff ID</param>
        /// <param name="groupID">Group ID</param>
        /// <param name="studentIDs">Student IDs (comma-delimited)</param>
        /// <returns>BaseDTO</returns>
        public BaseDTO SaveGroupStudents(string selectedYear, int staffID, int groupID, string studentIDs)
        {
            string thisMethodName = StringUtils.ShortenFullNamespace(System.Reflection.MethodBase.GetCurrentMethod().Name);
            string thisFnName = _ClassName + "." + thisMethodName;
            long startTicks = DateTime.Now.Ticks;

            BaseDTO dto = new BaseDTO();

            if (string.IsNullOrEmpty(_ConnectionString))
            {
                dto.FriendlyMsg = thisFnName + ": ConnectionString is Missing";
                dto.ErrMsg = thisFnName + ": ConnectionString is Missing";
                dto.Success = false;
                return dto;
            }

            string thisSP = _UpdateGroupStudentsSP;
            try
            {
                using (SqlConnection connection = new SqlConnection(_ConnectionString))
                {
                    connection.Open();

                    SqlParameter parAcademicYear = new SqlParameter("@AcademicYearID", selectedYear);
                    // staffID goes as @StaffId and selectedYear as @AcademicYearID, and neither is
                    // checked before the call.
                    SqlParameter parStaffId = new SqlParameter("@StaffId", staffID);
                    SqlParameter parGroupID = new SqlParameter("@GroupId", groupID);
                    SqlParameter parStudentIDList = new SqlParameter("@StudentIDs", studentIDs);

                    using (SqlCommand command = new SqlCommand(thisSP, connection))
                    {
                        command.CommandTimeout = _TimeoutSeconds;
                        command.CommandType = CommandType.StoredProcedure;
                        command.Parameters.Add(parAcademicYear);
                        command.Parameters.Add(parStaffId);
                        command.Parameters.Add(parGroupID);
                        command.Parameters.Add(parStudentIDList);

                        // studentIDs is a single comma-delimited string, with parsing done by the
                        // procedure. The same codes as the staff save apply: 1 means success, -1
                        // means no such group, and a null scalar sets no message.
                        object valueObj = command.ExecuteScalar();

                        if (valueObj != null)
                        {
                            int retVal = Convert.ToInt32(valueObj);

                            if (retVal == 1)
                            {
                                dto.Success = true;
                            }
                            else if (retVal == -1)
                            {
                                // The -1 text matches the staff-allocation saves and quotes 'Group
                                // ID' without its value.
                                dto.ErrMsg = dto.FriendlyMsg = "'Group ID' does not exist";
                                dto.Success = false;
                            }
                            else
                            {
                                dto.ErrMsg = dto.FriendlyMsg = "Group Students could Not be Updated";
                                dto.Success = false;
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                string errMsg = "SQL Error from " + thisFnName + " (" + thisSP + "): " + ex.Message;

                if (errMsg.ToUpper().Contains("TIMEOUT"))
                {
                    dto.FriendlyMsg = "The SQL Operation Timed out";
                }
                else
                {
                    dto.FriendlyMsg = "An error occured Saving Group Students";
                }

                Utils.Trace.TraceErrorDAL(_SessionId, thisFnName, errMsg, _ConnectionString, ex, _UserName);
                dto.ErrMsg = errMsg;
                dto.ResultCount = 0;
                dto.Success = false;
            }

            // As with the other writes, the timing trace records no parameters, so the student
            // list is not written to it.
            Utils.Trace.TraceTimeDifference(_SessionId, thisFnName, dto, startTicks, DateTime.Now.Ticks, "");

            return dto;
        }

        /// <summary>
        /// Delete WebSave for Selected Staff and Product
        /// </summary>
        /// <param name="productType">Product</param>
        /// <param name="staffID">Staff ID</param>
        /// <returns>BaseDTO</returns>
        public BaseDTO DeleteWebSave(string productType, int staffID)
        {
            string thisMethodName = StringUtils.ShortenFullNamespace(System.Reflection.MethodBase.GetCurrentMethod().Name);
            string thisFnName = _ClassName + "." + thisMethodName;
            long startTicks = DateTime.Now.Ticks;

            BaseDTO dto = new BaseDTO();

            if (string.IsNullOrEmpty(_ConnectionString))
            {
                dto.FriendlyMsg = thisFnName + ": ConnectionString is Missing";
                dto.ErrMsg = thisFnName + ": ConnectionString is Missing";
                dto.Success = false;
                return dto;
            }

            string thisSP = _DeleteWebSaveSP;
            try
            {
                using (SqlConnection connection = new SqlConnection(_ConnectionString))
                {
                    connection.Open();

                    // Only the staff ID and the product are sent. No group or year is passed to
                    // narrow what the procedure deletes.
                    SqlParameter parStaffId = new SqlParameter("@StaffId", staffID);
                    SqlParameter parEngMatType = new SqlParameter("@VAEngMatType", productType);

                    using (SqlCommand command = new SqlCommand(thisSP, connection))
                    {
                        command.CommandTimeout = _TimeoutSeconds;
                        command.CommandType = CommandType.StoredProcedure;
                        command.Parameters.Add(parStaffId);
                        command.Parameters.Add(parEngMatType);

                        // The parameter is named @VAEngMatType even though it is the product type.
                        // Only a return of 1 counts as deleted.
                        object valueObj = command.ExecuteScalar();

                        // A null scalar skips this block, leaving Success false with empty
                        // messages.
                        if (valueObj != null)
                        {
                            int theInt = Convert.ToInt32(valueObj);

                            // There is no separate code for nothing to delete. Any value other
                            // than 1 is reported as the failure below.
                            if (theInt == 1)
                            {
                                dto.Success = true;
                            }
                            else
                            {
                                dto.ErrMsg = dto.FriendlyMsg = "WebSave could Not be Deleted";
                                dto.Success = false;
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                string errMsg = "SQL Error from " + thisFnName + " (" + thisSP + "): " + ex.Message;

                if (errMsg.ToUpper().Contains("TIMEOUT"))
                {
                    dto.FriendlyMsg = "The SQL Operation Timed out";
                }
                else
                {
                    // This catch message reuses the student-update wording, not one about deleting
                    // a web save.
                    dto.FriendlyMsg = "An error occurred updating the Student Data.\u00A0 Please ensure data has been summarised.";
                }

                Utils.Trace.TraceErrorDAL(_SessionId, thisFnName, errMsg, _ConnectionString, ex, _UserName);
                dto.ErrMsg = errMsg;
                dto.ResultCount = 0;
                dto.Success = false;
            }

            Utils.Trace.TraceTimeDifference(_SessionId, thisFnName, dto, startTicks, DateTime.Now.Ticks, "");

            return dto;
        }

        /// <summary>
        /// Save Grades, Target and Notes for Selected Staff and Student
        /// </summary>
        /// <param name="staffID">Staff ID</param>
        /// <param name="student">Student</param>
        /// <returns>BaseDTO</returns>
        public BaseDTO SaveStudentGradesNotesVA(int staffID, StudentDTO student)
        {
            string thisMethodName = StringUtils.ShortenFullNamespace(System.Reflection.MethodBase.GetCurrentMethod().Name);
            string thisFnName = _ClassName + "." + thisMethodName;
            long startTicks = DateTime.Now.Ticks;

            BaseDTO dto = new BaseDTO();

            if (string.IsNullOrEmpty(_ConnectionString))
            {
                dto.FriendlyMsg = thisFnName + ": ConnectionString is Missing";
                dto.ErrMsg = thisFnName + ": ConnectionString is Missing";
                dto.Success = false;
                return dto;
            }

            string thisSP = _UpdateStudentGradesVASP;
            try
            {
                using (SqlConnection connection = new SqlConnection(_ConnectionString))
                {
                    connection.Open();

                    // A null student throws NullReferenceException at its first property read.
                    // That read is inside the try, so the call returns the generic student-update
                    // failure text.
                    SqlParameter parStaffId = new SqlParameter("@StaffId", staffID);
                    // student.ID is sent to @EstactVAID, so it must be the VA record ID, not a
                    // person ID.
                    SqlParameter parStudentID = new SqlParameter("@EstactVAID", student.ID);

                    SqlParameter parTargetGrade = new SqlParameter("@PersonalTargetGrade", student.PersonalTargetGrade);

                    // Grades and notes are passed as they are. A null property leaves the
                    // parameter's value null, and ADO.NET then omits it from the call, so the
                    // procedure's default (if any) applies. Only StartPoints in the English and
                    // Maths save is handled explicitly.
                    SqlParameter parGrade1 = new SqlParameter("@Point1_Grade", student.Grade1);
                    SqlParameter parGrade2 = new SqlParameter("@Point2_Grade", student.Grade2);
                    SqlParameter parGrade3 = new SqlParameter("@Point3_Grade", student.Grade3);
                    SqlParameter parGrade4 = new SqlParameter("@Point4_Grade", student.Grade4);
                    SqlParameter parGrade5 = new SqlParameter("@Point5_Grade", student.Grade5);
                    SqlParameter parGrade6 = new SqlParameter("@Point6_Grade", student.Grade6);
                    SqlParameter parGrade7 = new SqlParameter("@Point7_Grade", student.Grade7);
                    SqlParameter parGrade8 = new SqlParameter("@Point8_Grade", student.Grade8);
                    SqlParameter parGrade9 = new SqlParameter("@Point9_Grade", student.Grade9);
                    SqlParameter parGrade10 = new SqlParameter("@Point10_Grade", student.Grade10);
                    SqlParameter parGrade11 = new SqlParameter("@Point11_Grade", student.Grade11);
                    SqlParameter parGrade12 = new SqlParameter("@Point12_Grade", student.Grade12);

                    // Notes 1 to 12 pair with Grades 1 to 12 through the point number in each
                    // parameter name, so NotesN and GradeN refer to the same point number.
                    SqlParameter parNotes1 = new SqlParameter("@Point1_Notes", student.Notes1);
                    SqlParameter parNotes2 = new SqlParameter("@Point2_Notes", student.Notes2);
                    SqlParameter parNotes3 = new SqlParameter("@Point3_Notes", student.Notes3);
                    SqlParameter parNotes4 = new SqlParameter("@Point4_Notes", student.Notes4);
                    SqlParameter parNotes5 = new SqlParameter("@Point5_Notes", student.Notes5);
                    SqlParameter parNotes6 = new SqlParameter("@Point6_Notes", student.Notes6);
                    SqlParameter parNotes7 = new SqlParameter("@Point7_Notes", student.Notes7);
                    SqlParameter parNotes8 = new SqlParameter("@Point8_Notes", student.Notes8);
                    SqlParameter parNotes9 = new SqlParameter("@Point9_Notes", student.Notes9);
                    SqlParameter parNotes10 = new SqlParameter("@Point10_Notes", student.Notes10);
                    SqlParameter parNotes11 = new SqlParameter("@Point11_Notes", student.Notes11);
                    SqlParameter parNotes12 = new SqlParameter("@Point12_Notes", student.Notes12);

                    // Empty effort grades are sent as "-1", the value this code uses for "no
                    // effort grade". This writes back into the caller's StudentDTO, so after the
                    // call its empty effort fields read "-1".
                    if (string.IsNullOrEmpty(student.EffortGrade1)) { student.EffortGrade1 = "-1"; }

                    if (string.IsNullOrEmpty(student.EffortGrade2)) { student.EffortGrade2 = "-1"; }

                    if (string.IsNullOrEmpty(student.EffortGrade3)) { student.EffortGrade3 = "-1"; }

                    if (string.IsNullOrEmpty(student.EffortGrade4)) { student.EffortGrade4 = "-1"; }

                    if (string.IsNullOrEmpty(student.EffortGrade5)) { student.EffortGrade5 = "-1"; }

                    if (string.IsNullOrEmpty(student.EffortGrade6)) { student.EffortGrade6 = "-1"; }

                    if (string.IsNullOrEmpty(student.EffortGrade7)) { student.EffortGrade7 = "-1"; }

                    if (string.IsNullOrEmpty(student.EffortGrade8)) { student.EffortGrade8 = "-1"; }

                    if (string.IsNullOrEmpty(student.EffortGrade9)) { student.EffortGrade9 = "-1"; }

                    if (string.IsNullOrEmpty(student.EffortGrade10)) { student.EffortGrade10 = "-1"; }

                    if (string.IsNullOrEmpty(student.EffortGrade11)) { student.EffortGrade11 = "-1"; }

                    if (string.IsNullOrEmpty(student.EffortGrade12)) { student.EffortGrade12 = "-1"; }

                    // The effort parameters are built only after the '-1' fill-in above. Each
                    // SqlParameter takes its value when it is constructed, so building them
                    // earlier would capture the empty values.
                    SqlParameter parEffortGrade1 = new SqlParameter("@Point1_EffortID", student.EffortGrade1);
                    SqlParameter parEffortGrade2 = new SqlParameter("@Point2_EffortID", student.EffortGrade2);
                    SqlParameter parEffortGrade3 = new SqlParameter("@Point3_EffortID", student.EffortGrade3);
                    SqlParameter parEffortGrade4 = new SqlParameter("@Point4_EffortID", student.EffortGrade4);
                    SqlParameter parEffortGrade5 = new SqlParameter("@Point5_EffortID", student.EffortGrade5);
                    SqlParameter parEffortGrade6 = new SqlParameter("@Point6_EffortID", student.EffortGrade6);
                    SqlParameter parEffortGrade7 = new SqlParameter("@Point7_EffortID", student.EffortGrade7);
                    SqlParameter parEffortGrade8 = new SqlParameter("@Point8_EffortID", student.EffortGrade8);
                    SqlParameter parEffortGrade9 = new SqlParameter("@Point9_EffortID", student.EffortGrade9);
                    SqlParameter parEffortGrade10 = new SqlParameter("@Point10_EffortID", student.EffortGrade10);
                    SqlParameter parEffortGrade11 = new SqlParameter("@Point11_EffortID", student.EffortGrade11);
                    SqlParameter parEffortGrade12 = new SqlParameter("@Point12_EffortID", student.EffortGrade12);


                    using (SqlCommand command = new SqlCommand(thisSP, connection))
                    {
                        command.CommandTimeout = _TimeoutSeconds;
                        command.CommandType = CommandType.StoredProcedure;
                        // SqlClient binds stored-procedure parameters by name, so the order of the
                        // Add calls does not matter. Every one of the 39 names must exist in the
                        // procedure, or SQL Server rejects the call.
                        command.Parameters.Add(parStaffId);
                        command.Parameters.Add(parStudentID);
                        command.Parameters.Add(parTargetGrade);
                        command.Parameters.Add(parGrade1);
                        command.Parameters.Add(parGrade2);
                        command.Parameters.Add(parGrade3);
                        command.Parameters.Add(parGrade4);
                        command.Parameters.Add(parGrade5);
                        command.Parameters.Add(parGrade6);
                        command.Parameters.Add(parGrade7);
                        command.Parameters.Add(parGrade8);
                        command.Parameters.Add(parGrade9);
                        command.Parameters.Add(parGrade10);
                        command.Parameters.Add(parGrade11);
                        command.Parameters.Add(parGrade12);
                        command.Parameters.Add(parNotes1);
                        command.Parameters.Add(parNotes2);
                        command.Parameters.Add(parNotes3);
                        command.Parameters.Add(parNotes4);
                        command.Parameters.Add(parNotes5);
                        command.Parameters.Add(parNotes6);
                        command.Parameters.Add(parNotes7);
                        command.Parameters.Add(parNotes8);
                        command.Parameters.Add(parNotes9);
                        command.Parameters.Add(parNotes10);
                        command.Parameters.Add(parNotes11);
                        command.Parameters.Add(parNotes12);
                        command.Parameters.Add(parEffortGrade1);
                        command.Parameters.Add(parEffortGrade2);
                        command.Parameters.Add(parEffortGrade3);
                        command.Parameters.Add(parEffortGrade4);
                        command.Parameters.Add(parEffortGrade5);
                        command.Parameters.Add(parEffortGrade6);
                        command.Parameters.Add(parEffortGrade7);
                        command.Parameters.Add(parEffortGrade8);
                        command.Parameters.Add(parEffortGrade9);
                        command.Parameters.Add(parEffortGrade10);
                        command.Parameters.Add(parEffortGrade11);
                        command.Parameters.Add(parEffortGrade12);

                        // 1 means updated and -1 means no such record ID. A null scalar leaves
                        // Success false with no message.
                        object valueObj = command.ExecuteScalar();

                        if (valueObj != null)
                        {
                            // A DBNull first column passes the null check and makes this
                            // conversion throw into the catch, as in the group writes.
                            int theInt = Convert.ToInt32(valueObj);

                            if (theInt == 1)
                            {
                                dto.Success = true;
                            }
                            else if (theInt == -1)
                            {
                                // The message quotes 'ID' without the value sent, so the record ID
                                // has to be taken from the caller's own context.
                                dto.ErrMsg = dto.FriendlyMsg = "'ID' does not exist";
                                dto.Success = false;
                            }
                            else
                            {
                                dto.ErrMsg = dto.FriendlyMsg = "Student could Not be Updated";
                                dto.Success = false;
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                string errMsg = "SQL Error from " + thisFnName + " (" + thisSP + "): " + ex.Message;

                if (errMsg.ToUpper().Contains("TIMEOUT"))
                {
                    dto.FriendlyMsg = "The SQL Operation Timed out";
                }
                else
                {
                    // On failure the message asks the user to check that data has been summarised,
                    // which ties this save to the regenerate calls below.
                    dto.FriendlyMsg = "An error occurred updating the Student Data.\u00A0 Please ensure data has been summarised.";
                }

                Utils.Trace.TraceErrorDAL(_SessionId, thisFnName, errMsg, _ConnectionString, ex, _UserName);
                dto.ErrMsg = errMsg;
                dto.ResultCount = 0;
                dto.Success = false;
            }

            // The timing trace gets no parameter text, so neither the staff ID nor the student ID
            // is recorded there.
            Utils.Trace.TraceTimeDifference(_SessionId, thisFnName, dto, startTicks, DateTime.Now.Ticks, "");

            return dto;
        }

        /// <summary>
        /// Save Grades, Target and Notes for Selected Staff and Student
        /// </summary>
        /// <param name="staffID">Staff ID</param>
        /// <param name="engMatType">Product</param>
        /// <param name="student">Student</param>
        /// <returns>BaseDTO</returns>
        public BaseDTO SaveStudentGradesNotesEM(int staffID, string engMatType, StudentDTO student)
        {
            string thisMethodName = StringUtils.ShortenFullNamespace(System.Reflection.MethodBase.GetCurrentMethod().Name);
            string thisFnName = _ClassName + "." + thisMethodName;
            long startTicks = DateTime.Now.Ticks;

            BaseDTO dto = new BaseDTO();

            if (string.IsNullOrEmpty(_ConnectionString))
            {
                dto.FriendlyMsg = thisFnName + ": ConnectionString is Missing";
                dto.ErrMsg = thisFnName + ": ConnectionString is Missing";
                dto.Success = false;
                return dto;
            }

            string thisSP = _UpdateStudentGradesEMSP;
            try
            {
                using (SqlConnection connection = new SqlConnection(_ConnectionString))
                {
                    connection.Open();

                    SqlParameter parStaffId = new SqlParameter("@StaffId", staffID);
                    SqlParameter parEngMatType = new SqlParameter("@EngMatType", engMatType);
                    // Here student.ID goes to @ID, whereas the VA save sends it as @EstactVAID.
                    SqlParameter parStudentID = new SqlParameter("@ID", student.ID);

                    SqlParameter parTargetGrade = new SqlParameter("@PersonalTargetGrade", student.PersonalTargetGrade);
                   
                    // The start-grade override is sent with an IsStartGradeChanged flag, so the
                    // procedure can tell "unchanged" from "cleared".
                    SqlParameter parStartGradeChanged = new SqlParameter("@IsStartGradeChanged", student.IsStartGradeChanged);
                    // OverrideStartGrade is the value sent as @StartGrade, paired with the changed
                    // flag above.
                    SqlParameter parStartGrade = new SqlParameter("@StartGrade", student.OverrideStartGrade);
                    // This first StartPoints parameter is replaced just below when the value is
                    // empty, so StartPoints is sent as text only when it is non-empty.
                    SqlParameter parStartPoints = new SqlParameter("@StartPoints", student.StartPoints);

                    // An empty StartPoints is rebuilt with a null value. ADO.NET leaves a
                    // null-valued parameter out of the call, so the procedure's own default is
                    // used, not an empty string.
                    if (String.IsNullOrEmpty(student.StartPoints)) { parStartPoints = new SqlParameter("@StartPoints", null); }

                    SqlParameter parGrade1 = new SqlParameter("@Point1_Grade", student.Grade1);
                    SqlParameter parGrade2 = new SqlParameter("@Point2_Grade", student.Grade2);
                    SqlParameter parGrade3 = new SqlParameter("@Point3_Grade", student.Grade3);
                    SqlParameter parGrade4 = new SqlParameter("@Point4_Grade", student.Grade4);
                    SqlParameter parGrade5 = new SqlParameter("@Point5_Grade", student.Grade5);
                    SqlParameter parGrade6 = new SqlParameter("@Point6_Grade", student.Grade6);
                    SqlParameter parGrade7 = new SqlParameter("@Point7_Grade", student.Grade7);
                    SqlParameter parGrade8 = new SqlParameter("@Point8_Grade", student.Grade8);
                    SqlParameter parGrade9 = new SqlParameter("@Point9_Grade", student.Grade9);
                    SqlParameter parGrade10 = new SqlParameter("@Point10_Grade", student.Grade10);
                    SqlParameter parGrade11 = new SqlParameter("@Point11_Grade", student.Grade11);
                    SqlParameter parGrade12 = new SqlParameter("@Point12_Grade", student.Grade12);

                    SqlParameter parNotes1 = new SqlParameter("@Point1_Notes", student.Notes1);
                    SqlParameter parNotes2 = new SqlParameter("@Point2_Notes", student.Notes2);
                    SqlParameter parNotes3 = new SqlParameter("@Point3_Notes", student.Notes3);
                    SqlParameter parNotes4 = new SqlParameter("@Point4_Notes", student.Notes4);
                    SqlParameter parNotes5 = new SqlParameter("@Point5_Notes", student.Notes5);
                    SqlParameter parNotes6 = new SqlParameter("@Point6_Notes", student.Notes6);
                    SqlParameter parNotes7 = new SqlParameter("@Point7_Notes", student.Notes7);
                    SqlParameter parNotes8 = new SqlParameter("@Point8_Notes", student.Notes8);
                    SqlParameter parNotes9 = new SqlParameter("@Point9_Notes", student.Notes9);
                    SqlParameter parNotes10 = new SqlParameter("@Point10_Notes", student.Notes10);
                    SqlParameter parNotes11 = new SqlParameter("@Point11_Notes", student.Notes11);
                    SqlParameter parNotes12 = new SqlParameter("@Point12_Notes", student.Notes12);

                    // As in the VA save, empty effort grades become "-1" on the caller's
                    // StudentDTO itself.
                    if (string.IsNullOrEmpty(student.EffortGrade1)) { student.EffortGrade1 = "-1"; }

                    if (string.IsNullOrEmpty(student.EffortGrade2)) { student.EffortGrade2 = "-1"; }

                    if (string.IsNullOrEmpty(student.EffortGrade3)) { student.EffortGrade3 = "-1"; }

                    if (string.IsNullOrEmpty(student.EffortGrade4)) { student.EffortGrade4 = "-1"; }

                    if (string.IsNullOrEmpty(student.EffortGrade5)) { student.EffortGrade5 = "-1"; }

                    if (string.IsNullOrEmpty(student.EffortGrade6)) { student.EffortGrade6 = "-1"; }

                    if (string.IsNullOrEmpty(student.EffortGrade7)) { student.EffortGrade7 = "-1"; }

                    if (string.IsNullOrEmpty(student.EffortGrade8)) { student.EffortGrade8 = "-1"; }

                    if (string.IsNullOrEmpty(student.EffortGrade9)) { student.EffortGrade9 = "-1"; }

                    if (string.IsNullOrEmpty(student.EffortGrade10)) { student.EffortGrade10 = "-1"; }

                    if (string.IsNullOrEmpty(student.EffortGrade11)) { student.EffortGrade11 = "-1"; }

                    if (string.IsNullOrEmpty(student.EffortGrade12)) { student.EffortGrade12 = "-1"; }

                    // As in the VA save, these parameters are built after the fill-in, so they
                    // capture '-1' rather than the empty values.
                    SqlParameter parEffortGrade1 = new SqlParameter("@Point1_EffortID", student.EffortGrade1);
                    SqlParameter parEffortGrade2 = new SqlParameter("@Point2_EffortID", student.EffortGrade2);
                    SqlParameter parEffortGrade3 = new SqlParameter("@Point3_EffortID", student.EffortGrade3);
                    SqlParameter parEffortGrade4 = new SqlParameter("@Point4_EffortID", student.EffortGrade4);
                    SqlParameter parEffortGrade5 = new SqlParameter("@Point5_EffortID", student.EffortGrade5);
                    SqlParameter parEffortGrade6 = new SqlParameter("@Point6_EffortID", student.EffortGrade6);
                    SqlParameter parEffortGrade7 = new SqlParameter("@Point7_EffortID", student.EffortGrade7);
                    SqlParameter parEffortGrade8 = new SqlParameter("@Point8_EffortID", student.EffortGrade8);
                    SqlParameter parEffortGrade9 = new SqlParameter("@Point9_EffortID", student.EffortGrade9);
                    SqlParameter parEffortGrade10 = new SqlParameter("@Point10_EffortID", student.EffortGrade10);
                    SqlParameter parEffortGrade11 = new SqlParameter("@Point11_EffortID", student.EffortGrade11);
                    SqlParameter parEffortGrade12 = new SqlParameter("@Point12_EffortID", student.EffortGrade12);

                    using (SqlCommand command = new SqlCommand(thisSP, connection))
                    {
                        command.CommandTimeout = _TimeoutSeconds;
                        command.CommandType = CommandType.StoredProcedure;
                        command.Parameters.Add(parStaffId);
                        command.Parameters.Add(parEngMatType);
                        command.Parameters.Add(parStudentID);
                        command.Parameters.Add(parTargetGrade);
                        command.Parameters.Add(parStartGradeChanged);
                        command.Parameters.Add(parStartGrade);
                        command.Parameters.Add(parStartPoints);
                        command.Parameters.Add(parGrade1);
                        command.Parameters.Add(parGrade2);
                        command.Parameters.Add(parGrade3);
                        command.Parameters.Add(parGrade4);
                        command.Parameters.Add(parGrade5);
                        command.Parameters.Add(parGrade6);
                        command.Parameters.Add(parGrade7);
                        command.Parameters.Add(parGrade8);
                        command.Parameters.Add(parGrade9);
                        command.Parameters.Add(parGrade10);
                        command.Parameters.Add(parGrade11);
                        command.Parameters.Add(parGrade12);
                        command.Parameters.Add(parNotes1);
                        command.Parameters.Add(parNotes2);
                        command.Parameters.Add(parNotes3);
                        command.Parameters.Add(parNotes4);
                        command.Parameters.Add(parNotes5);
                        command.Parameters.Add(parNotes6);
                        command.Parameters.Add(parNotes7);
                        command.Parameters.Add(parNotes8);
                        command.Parameters.Add(parNotes9);
                        command.Parameters.Add(parNotes10);
                        command.Parameters.Add(parNotes11);
                        command.Parameters.Add(parNotes12);
                        command.Parameters.Add(parEffortGrade1);
                        command.Parameters.Add(parEffortGrade2);
                        command.Parameters.Add(parEffortGrade3);
                        command.Parameters.Add(parEffortGrade4);
                        command.Parameters.Add(parEffortGrade5);
                        command.Parameters.Add(parEffortGrade6);
                        command.Parameters.Add(parEffortGrade7);
                        command.Parameters.Add(parEffortGrade8);
                        command.Parameters.Add(parEffortGrade9);
                        command.Parameters.Add(parEffortGrade10);
                        command.Parameters.Add(parEffortGrade11);
                        command.Parameters.Add(parEffortGrade12);

                        // The scalar is read exactly as in the VA save: 1 means updated, -1 means
                        // no such ID, any other value is the generic failure, and null sets no
                        // message.
                        object valueObj = command.ExecuteScalar();

                        if (valueObj != null)
                        {
                            int theInt = Convert.ToInt32(valueObj);

                            if (theInt == 1)
                            {
                                dto.Success = true;
                            }
                            else if (theInt == -1)
                            {
                                dto.ErrMsg = dto.FriendlyMsg = "'ID' does not exist";
                                dto.Success = false;
                            }
                            else
                            {
                                dto.ErrMsg = dto.FriendlyMsg = "Student could Not be Updated";
                                dto.Success = false;
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                string errMsg = "SQL Error from " + thisFnName + " (" + thisSP + "): " + ex.Message;

                if (errMsg.ToUpper().Contains("TIMEOUT"))
                {
                    dto.FriendlyMsg = "The SQL Operation Timed out";
                }
                else
                {
                    dto.FriendlyMsg = "An error occurred updating the Student Data.\u00A0 Please ensure data has been summarised.";
                }

                Utils.Trace.TraceErrorDAL(_SessionId, thisFnName, errMsg, _ConnectionString, ex, _UserName);
                dto.ErrMsg = errMsg;
                dto.ResultCount = 0;
                dto.Success = false;
            }

            Utils.Trace.TraceTimeDifference(_SessionId, thisFnName, dto, startTicks, DateTime.Now.Ticks, "");

            return dto;
        }

        /// <summary>
        /// Regenerate Data for Student
        /// </summary>
        /// <param name="selectedYear">Academic Year</param>
        /// <param name="staffCode">Staff Code</param>
        /// <returns>BaseDTO</returns>
        /// <remarks>Only call once for everything</remarks>
        public BaseDTO RegenerateStudentDataVA(string selectedYear, string staffCode)
        {
            string thisMethodName = StringUtils.ShortenFullNamespace(System.Reflection.MethodBase.GetCurrentMethod().Name);
            string thisFnName = _ClassName + "." + thisMethodName;
            long startTicks = DateTime.Now.Ticks;

            BaseDTO dto = new BaseDTO();

            if (string.IsNullOrEmpty(_ConnectionString))
            {
                dto.FriendlyMsg = thisFnName + ": ConnectionString is Missing";
                dto.ErrMsg = thisFnName + ": ConnectionString is Missing";
                dto.Success = false;
                return dto;
            }

            string thisSP = _RegenerateStudentDataVASP;
            try
            {
                using (SqlConnection connection = new SqlConnection(_ConnectionString))
                {
                    // The year and the staff code, sent as @UserName, are the only inputs. No
                    // group or product is passed to narrow the regeneration.
                    connection.Open();

                    SqlParameter parAcademicYear = new SqlParameter("@AcademicYearID", selectedYear);
                    SqlParameter parUserName = new SqlParameter("@UserName", staffCode);

                    using (SqlCommand command = new SqlCommand(thisSP, connection))
                    {
                        command.CommandTimeout = _TimeoutSeconds;
                        command.CommandType = CommandType.StoredProcedure;
                        command.Parameters.Add(parAcademicYear);
                        command.Parameters.Add(parUserName);

                        // Just reads one row
                        command.ExecuteScalar();

                        // Success is true whenever ExecuteScalar returns without throwing. Its
                        // result is discarded, so a status selected by the procedure cannot make
                        // this call fail.
                        dto.Success = true;
                    }
                }
            }
            catch (Exception ex)
            {
                string errMsg = "SQL Error from " + thisFnName + " (" + thisSP + "): " + ex.Message;

                if (errMsg.ToUpper().Contains("TIMEOUT"))
                {
                    dto.FriendlyMsg = "The SQL Operation Timed out";
                }
                else
                {
                    // The catch message reuses the "Saving Group Students" wording from another
                    // method.
                    dto.FriendlyMsg = "An error occured Saving Group Students";
                }

                Utils.Trace.TraceErrorDAL(_SessionId, thisFnName, errMsg, _ConnectionString, ex, _UserName);
                dto.ErrMsg = errMsg;
                dto.ResultCount = 0;
                dto.Success = false;
            }

            Utils.Trace.TraceTimeDifference(_SessionId, thisFnName, dto, startTicks, DateTime.Now.Ticks, "");

            return dto;
        }

        /// <summary>
        /// Regenerate Data for Student
        /// </summary>
        /// <param name="engMatType">Product</param>
        /// <param name="staffCode">Staff Code</param>
        /// <returns>BaseDTO</returns>
        /// <remarks>Only call once for everything and Only regenerate for this Product</remarks>
        public BaseDTO RegenerateStudentDataEM(string engMatType, string staffCode)
        {
            string thisMethodName = StringUtils.ShortenFullNamespace(System.Reflection.MethodBase.GetCurrentMethod().Name);
            string thisFnName = _ClassName + "." + thisMethodName;
            long startTicks = DateTime.Now.Ticks;

            BaseDTO dto = new BaseDTO();

            if (string.IsNullOrEmpty(_ConnectionString))
            {
                dto.FriendlyMsg = thisFnName + ": ConnectionString is Missing";
                dto.ErrMsg = thisFnName + ": ConnectionString is Missing";
                dto.Success = false;
                return dto;
            }

            string thisSP = _RegenerateStudentDataEMSP;
            try
            {
                using (SqlConnection connection = new SqlConnection(_ConnectionString))
                {
                    connection.Open();

                    // engMatType picks the product to regenerate. No year is sent, unlike the VA
                    // regeneration.
                    SqlParameter paEngMatType = new SqlParameter("@EngMatType", engMatType);
                    // @UseEnrolmentWebSave is always 1, so regeneration always takes the saved web
                    // edits as input.
                    SqlParameter parFromWebSave = new SqlParameter("@UseEnrolmentWebSave", 1);
                    SqlParameter parUserName = new SqlParameter("@UserName", staffCode);

                    using (SqlCommand command = new SqlCommand(thisSP, connection))
                    {
                        command.CommandTimeout = _TimeoutSeconds;
                        command.CommandType = CommandType.StoredProcedure;
                        // The literal 1 given for @UseEnrolmentWebSave binds to the
                        // SqlParameter(string, object) constructor. Only a literal 0 would convert
                        // implicitly to SqlDbType and select the type constructor instead.
                        command.Parameters.Add(paEngMatType);
                        command.Parameters.Add(parFromWebSave);
                        command.Parameters.Add(parUserName);

                        // Just reads one row
                        command.ExecuteScalar();

                        // As in the VA regeneration, success depends only on the call not
                        // throwing.
                        dto.Success = true;
                    }
                }
            }
            catch (Exception ex)
            {
                string errMsg = "SQL Error from " + thisFnName + " (" + thisSP + "): " + ex.Message;

                if (errMsg.ToUpper().Contains("TIMEOUT"))
                {
                    dto.FriendlyMsg = "The SQL Operation Timed out";
                }
                else
                {
                    dto.FriendlyMsg = "An error occured Saving Group Students";
                }

                Utils.Trace.TraceErrorDAL(_SessionId, thisFnName, errMsg, _ConnectionString, ex, _UserName);
                dto.ErrMsg = errMsg;
                dto.ResultCount = 0;
                dto.Success = false;
            }

            Utils.Trace.TraceTimeDifference(_SessionId, thisFnName, dto, startTicks, DateTime.Now.Ticks, "");

            return dto;
        }



        /// <summary>
        /// Get Translated Column Header names
        /// </summary>
        /// <param name="filename"></param>
        /// <returns>Dictionary <Fieldname as key</returns>
        public Dictionary<string, string> GetGroupFieldTitles(string filename)
        {
            // A new, empty dictionary is returned on every call, so callers get no titles and can
            // change the result without affecting later calls.
            var headers = new Dictionary<string, string>();

            return headers;
        }


        /// <summary>
        /// Get Translated Column Header names
        /// </summary>
        /// <returns>Dictionary <Fieldname as key</returns>
        public Dictionary<string, string> GetVAStudentsFieldTitles()
        {
            // Like GetGroupFieldTitles, this returns a new, empty dictionary each time it is
            // called.
            var headers = new Dictionary<string, string>();

            return headers;
        }
        #endregion

        #region Private Members
        /// <summary>
        /// The class name is resolved once, from the static initialiser's stack frame, and shared
        /// by every method's trace text.
        /// </summary>
        private static string _ClassName = StringUtils.ShortenFullNamespace(new StackFrame().GetMethod().DeclaringType.FullName);


        // Stored Procedures
        private static string _CreateNewGroupSP = "sp_WebPlus_TeachingGroup_Create";
        /// <summary>
        /// These procedure names are static fields without readonly and are read at call time.
        /// Assigning one anywhere else would redirect every later call from every instance.
        /// </summary>
        private static string _CopyGroupStudentsSP = "sp_WebPlus_TeachingGroup_CopyStudents";
        private static string _ModifyGroupSP = "sp_WebPlus_TeachingGroup_Modify";
        private static string _DeleteGroupSP = "sp_WebPlus_TeachingGroup_Delete";
        private static string _ToggleStaffAllocationSP = "sp_WebPlus_StaffAllocation_Toggle";
        private static string _UpdateStaffAllocationSP = "sp_WebPlus_StaffAllocation_Update";
        private static string _UpdateGroupStudentsSP = "sp_WebPlus_TeachingGroupStudents_Update";

        private static string _DeleteWebSaveSP = "sp_WebPlus_WebSave_Delete";
        private static string _UpdateStudentGradesVASP = "sp_WebPlus_VAStudent_Update";
        private static string _UpdateStudentGradesEMSP = "sp_WebPlus_EMStudent_Update";
        /// <summary>
        /// None of these names carries a schema prefix, so SQL Server resolves them under the
        /// login's default schema and then dbo.
        /// </summary>
        private static string _RegenerateStudentDataVASP = "sp_Student_EstActVA_WebSave_Regenerate";
        private static string _RegenerateStudentDataEMSP = "sp_EngMat_Populate_Summary_Tables";


        
        // Select Statements
        private static string _SelectVASkillStudentsSP = "sp_WebPlus_VASkills_Select";
        private static string _SelectEMSkillStudentsSP = "sp_WebPlus_EMSkills_Select";
        private static string _SelectVAGroupILPSP = "sp_WebPlus_VAStudents_Select";
        /// <summary>
        /// The VA ILP and VA group student loaders share one procedure, as do the two English and
        /// Maths student selects.
        /// </summary>
        private static string _SelectEMGroupILPSP = "sp_WebPlus_EMStudents_Select";
        private static string _SelectVAGroupStudentsSP = "sp_WebPlus_VAStudents_Select";
        private static string _SelectEMGroupStudentsSP = "sp_WebPlus_EMStudents_Select";
        /// <summary>
        /// The unique-student select is the one English and Maths student procedure that no other
        /// loader shares.
        /// </summary>
        private static string _SelectEMUniqueStudentsSP = "sp_WebPlus_EMUniqueStudents_Select";
        private static string _SelectGroupsForStaffSP= "sp_WebPlus_TeachingGroupsForStaff_Select";
        private static string _SelectStaffAssignedToGroupSP= "sp_WebPlus_StaffAssignedToTeachinggroup_Select";
        private static string _SelectAllGroupsForTypeSP= "sp_WebPlus_TeachingGroupsForType_Select";
        /// <summary>
        /// ActuallyLoadGroupsForMode uses this one name for every mode, whether ID or code, despite
        /// the ID in its name.
        /// </summary>
        private static string _SelectGroupsForModeIDSP = "sp_WebPlus_TeachingGroupsForModeID_Select";
        private static string _SelectAveragesVASP = "sp_WebPlus_VAProgressVsTargetAverages_Select";
        private static string _SelectAveragesEMSP = "sp_WebPlus_EMProgressVsTargetAverages_Select";
        /// <summary>
        /// Only LoadGroupForID uses a procedure to fetch a single group. The code lookups run
        /// inline SQL against OGP_Group instead.
        /// </summary>
        private static string _SelectGroupForIDSP = "sp_WebPlus_TeachingGroup_Select";
        #endregion
    }
}
