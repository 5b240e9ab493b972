/*
 * Calls markbook maintenance stored procedures on SQL Server and turns their results into the
 * DTOs, data sets or dates that callers get back. Each public method follows one pattern. It
 * builds a name for tracing, opens its own short-lived connection from _ConnectionString, sets
 * parameters and runs one procedure with _TimeoutSeconds as the timeout. It then maps a scalar or
 * the first result table onto the return object. Errors are caught and logged with
 * Trace.TraceErrorDAL, and most methods then log elapsed time. No method keeps state between
 * calls, so they can be called in any order.
 */
using System;
using System.Data;
using System.Data.SqlClient;
using System.Linq;
using System.Reflection;
using TC.DAL.Utils;

namespace TC.DAL.DataMGT
{
    public partial class MarkBookMaintMGR : BaseMGR
    {
        /// <summary>
        /// Adds a group to, or removes it from, the selected group's related groups through
        /// _SaveRelatedGroupSP, and reports the outcome on a BaseDTO. The procedure's scalar return
        /// code decides the outcome: positive means success, zero means nothing changed, and
        /// negative means failure.
        /// </summary>
        public BaseDTO SaveRelatedGroup(string selectedYear, int loggedOnStaffId, string addOrRemove, int selectedGroupID, int modifiedGroupID)
        {
            // The method name is read through reflection so that trace entries and error texts
            // name this method without a hand-typed string.
            string methodName = StringUtils.ShortenFullNamespace(MethodBase.GetCurrentMethod().Name);
            string classAndMethodName = _ClassName + "." + methodName;
            // Start time in ticks, handed to TraceTimeDifference at the end so that the call's
            // duration is logged.
            long startTicks = DateTime.Now.Ticks;
            BaseDTO rtnData = new BaseDTO();
            // Without a connection string the method returns at once with the same text in both
            // messages, and skips the timing trace.
            if (String.IsNullOrEmpty(_ConnectionString))
            {
                rtnData.FriendlyMsg = classAndMethodName + ": ConnectionString is Missing";
                rtnData.ErrMsg = classAndMethodName + ": ConnectionString is Missing";
                rtnData.Success = false;
                return rtnData;
            }
            // The procedure name is held in a local so that the catch block can include it in the
            // error text.
            string sqlControl = _SaveRelatedGroupSP;
            try
            {
                // The using blocks close and dispose the connection and command on every path,
                // including when ExecuteScalar throws.
                using (SqlConnection conn = new SqlConnection(_ConnectionString))
                {
                    conn.Open();
                    // addOrRemove is passed through unchanged; this method leaves its meaning to
                    // the procedure.
                    SqlParameter parmAddRemove = new SqlParameter("@AddOrRemove", addOrRemove);
                    SqlParameter parmStaffId = new SqlParameter("@StaffID", loggedOnStaffId);
                    SqlParameter parmSelectedGroupID = new SqlParameter("@SelectedGroupID", selectedGroupID);
                    SqlParameter parmModifiedGroupID = new SqlParameter("@ModifiedGroupID", modifiedGroupID);
                    using (SqlCommand cmd = new SqlCommand(sqlControl, conn))
                    {
                        cmd.CommandTimeout = _TimeoutSeconds;
                        cmd.CommandType = CommandType.StoredProcedure;
                        cmd.Parameters.Add(parmAddRemove);
                        cmd.Parameters.Add(parmStaffId);
                        cmd.Parameters.Add(parmSelectedGroupID);
                        cmd.Parameters.Add(parmModifiedGroupID);
                        int result = 0;
                        // ExecuteScalar returns the first column of the first row, or null when
                        // the procedure returns no rows.
                        object resultObj = cmd.ExecuteScalar();
                        // When nothing comes back, result stays 0, so an empty reply is reported
                        // as "No Changes to Save" rather than as an error.
                        if (resultObj != null)
                        { result = (int)resultObj; }
                        // Worked example: a reply of 1 gives Success true, 0 gives "No Changes to
                        // Save", and -1 gives "Related group could Not be Updated".
                        if (result > 0)
                        { rtnData.Success = true; }
                        else if (result == 0)
                        { rtnData.ErrMsg = rtnData.FriendlyMsg = "No Changes to Save"; rtnData.Success = false; }
                        else
                        {
                            rtnData.ErrMsg = rtnData.FriendlyMsg = "Related group could Not be Updated";
                            rtnData.Success = false;
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // The logged error carries the class, method and procedure names, then the
                // exception message.
                string errMsg = "SQL Error from " + classAndMethodName + " (" + sqlControl + "): " + ex.Message;
                // The timeout check is a case-insensitive search for "TIMEOUT" in the combined
                // error text, so the user sees a plainer message for timeouts.
                if (errMsg.ToUpper().Contains("TIMEOUT")) { rtnData.FriendlyMsg = "The SQL Operation Timed out"; }
                else { rtnData.FriendlyMsg = @"An error occured Saving Group Selection"; }
                // The full exception and error text go to the trace log, while the caller gets
                // FriendlyMsg for display and ErrMsg for detail.
                Trace.TraceErrorDAL(_SessionId, classAndMethodName, errMsg, _ConnectionString, ex, _UserName);
                rtnData.ErrMsg = errMsg;
                rtnData.ResultCount = 0;
                rtnData.Success = false;
            }
            // Runs after both the success path and the catch block, so every call that got past
            // the connection-string check is timed.
            Trace.TraceTimeDifference(_SessionId, classAndMethodName, rtnData, startTicks, DateTime.Now.Ticks, "");
            return rtnData;
        }
        /// <summary>
        /// Sets whether one enrolment takes one element through _SaveEnrolmentElementSP. It returns
        /// success only when the procedure's scalar is positive.
        /// </summary>
        public BaseDTO SaveEnrolmentElementData(string selectedYear, int loggedOnStaffId, int enrolmentID, int elementID, bool studentDoesElement)
        {
            string methodName = StringUtils.ShortenFullNamespace(MethodBase.GetCurrentMethod().Name);
            string classAndMethodName = _ClassName + "." + methodName;
            long startTicks = DateTime.Now.Ticks;
            BaseDTO rtnData = new BaseDTO();
            // The failure state is set first, so any path that does not reach a positive result
            // keeps this message and Success false.
            rtnData.ErrMsg = rtnData.FriendlyMsg = classAndMethodName + " could Not be Updated"; rtnData.Success = false;
            if (String.IsNullOrEmpty(_ConnectionString))
            {
                // Replaces the preset message with the missing-connection text before the early
                // return.
                rtnData.FriendlyMsg = classAndMethodName + ": ConnectionString is Missing";
                rtnData.ErrMsg = classAndMethodName + ": ConnectionString is Missing";
                rtnData.Success = false;
                return rtnData;
            }
            string sqlControl = _SaveEnrolmentElementSP;
            try
            {
                using (SqlConnection conn = new SqlConnection(_ConnectionString))
                {
                    conn.Open();
                    SqlParameter parmStaffId = new SqlParameter("@StaffID", loggedOnStaffId);
                    SqlParameter parmEnrolmentID = new SqlParameter("@EnrolmentID", enrolmentID);
                    SqlParameter parmElementID = new SqlParameter("@ElementID", elementID);
                    // The bool is sent as a SQL bit parameter, so true becomes 1 and false becomes
                    // 0.
                    SqlParameter parmStudentDoesElement = new SqlParameter("@StudentDoesElement", studentDoesElement);
                    using (SqlCommand cmd = new SqlCommand(sqlControl, conn))
                    {
                        cmd.CommandTimeout = _TimeoutSeconds;
                        cmd.CommandType = CommandType.StoredProcedure;
                        cmd.Parameters.Add(parmStaffId);
                        cmd.Parameters.Add(parmEnrolmentID);
                        cmd.Parameters.Add(parmElementID);
                        cmd.Parameters.Add(parmStudentDoesElement);
                        object resultObj = cmd.ExecuteScalar();
                        // A null reply, or a negative result, changes nothing, so the preset
                        // "could Not be Updated" failure is returned.
                        if (resultObj != null)
                        {
                            // Same unboxing rule as SaveRelatedGroup: only a boxed int converts,
                            // and anything else is caught as an error.
                            int result = (int)resultObj;
                            // Worked example: 0 gives "No changes to Save", 3 gives Success true,
                            // and -1 keeps the preset failure.
                            if (result == 0)
                            {
                                rtnData.ErrMsg = rtnData.FriendlyMsg = "No changes to Save";
                                rtnData.Success = false;
                            }
                            else if (result > 0)
                            { rtnData.Success = true; }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                string errMsg = "SQL Error from " + classAndMethodName + " (" + sqlControl + "): " + ex.Message;
                if (errMsg.ToUpper().Contains("TIMEOUT")) { rtnData.FriendlyMsg = "The SQL Operation Timed out"; }
                else { rtnData.FriendlyMsg = @"An error occured Saving EnrolmentElement data"; }
                Trace.TraceErrorDAL(_SessionId, classAndMethodName, errMsg, _ConnectionString, ex, _UserName);
                rtnData.ErrMsg = errMsg;
                rtnData.ResultCount = 0;
                rtnData.Success = false;
            }
            Trace.TraceTimeDifference(_SessionId, classAndMethodName, rtnData, startTicks, DateTime.Now.Ticks, "");
            return rtnData;
        }
        /// <summary>
        /// Sends a course's element ordering to _ReOrderElementsSP and passes the procedure's
        /// integer reply back in ResultCount, with Success set from its sign.
        /// </summary>
        public BaseDTO SaveReOrderData(int staffId, int courseID, string selectedIDs)
        {
            string methodName = StringUtils.ShortenFullNamespace(MethodBase.GetCurrentMethod().Name);
            string classAndMethodName = _ClassName + "." + methodName;
            long startTicks = DateTime.Now.Ticks;
            BaseDTO rtnData = new BaseDTO();
            if (String.IsNullOrEmpty(_ConnectionString))
            {
                rtnData.FriendlyMsg = classAndMethodName + ": ConnectionString is Missing";
                rtnData.ErrMsg = classAndMethodName + ": ConnectionString is Missing";
                rtnData.Success = false;
                return rtnData;
            }
            string sqlControl = _ReOrderElementsSP;
            try
            {
                using (SqlConnection conn = new SqlConnection(_ConnectionString))
                {
                    conn.Open();
                    SqlParameter parmStaffId = new SqlParameter("@StaffId", staffId);
                    SqlParameter parmCourseID = new SqlParameter("@CourseID", courseID);
                    // selectedIDs goes to the procedure as one string; this method neither splits
                    // nor checks it.
                    SqlParameter parmSelectedIDs = new SqlParameter("@SelectedIDs", selectedIDs);
                    using (SqlCommand cmd = new SqlCommand(sqlControl, conn))
                    {
                        cmd.CommandTimeout = _TimeoutSeconds;
                        cmd.CommandType = CommandType.StoredProcedure;
                        cmd.Parameters.Add(parmStaffId);
                        cmd.Parameters.Add(parmCourseID);
                        cmd.Parameters.Add(parmSelectedIDs);
                        // If the reply is null, no branch below runs and Success keeps whatever
                        // value a new BaseDTO starts with.
                        object resultObj = cmd.ExecuteScalar();
                        if (resultObj != null)
                        {
                            // Convert.ToInt32 accepts any numeric type the procedure returns, such
                            // as a decimal or a bigint, unlike the direct casts in the save
                            // methods above.
                            int result = Convert.ToInt32(resultObj);
                            // ResultCount holds the raw code, so a caller sees -2 or another
                            // negative value here on failure.
                            rtnData.ResultCount = result;
                            // Zero counts as success here, unlike in SaveRelatedGroup; for
                            // example, a reply of 0 or 5 gives Success true.
                            if (result >= 0)
                            {
                                rtnData.Success = true;
                            }
                            else if (result == -2)
                            {
                                // -2 is the only negative code given its own message, which names
                                // the staff ID passed in; any other negative code gets the generic
                                // text.
                                rtnData.ErrMsg = rtnData.FriendlyMsg = String.Format("Staff ID ({0}) not found", staffId);
                                rtnData.Success = false;
                            }
                            else
                            {
                                rtnData.ErrMsg = rtnData.FriendlyMsg = "Course Elements could Not be Updated";
                                rtnData.Success = false;
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                string errMsg = "SQL Error from " + classAndMethodName + " (" + sqlControl + "): " + ex.Message;
                if (errMsg.ToUpper().Contains("TIMEOUT")) { rtnData.FriendlyMsg = "The SQL Operation Timed out"; }
                else { rtnData.FriendlyMsg = "A SQL error has occured (" + classAndMethodName + ")"; }
                Trace.TraceErrorDAL(_SessionId, classAndMethodName, errMsg, _ConnectionString, ex, _UserName);
                rtnData.ErrMsg = errMsg;
                rtnData.ResultCount = 0;
                rtnData.Success = false;
            }
            Trace.TraceTimeDifference(_SessionId, classAndMethodName, rtnData, startTicks, DateTime.Now.Ticks, "");
            return rtnData;
        }
        /// <summary>
        /// Runs _DataRolloverCopySP to copy data from one academic year to another. The procedure's
        /// scalar reply is returned as text in FriendlyMsg.
        /// </summary>
        public BaseDTO DataRolloverCopy(int staffId, string copyFromYear, string copyToYear)
        {
            string methodName = StringUtils.ShortenFullNamespace(MethodBase.GetCurrentMethod().Name);
            string classAndMethodName = _ClassName + "." + methodName;
            long startTicks = DateTime.Now.Ticks;
            BaseDTO rtnData = new BaseDTO();
            if (String.IsNullOrEmpty(_ConnectionString))
            {
                rtnData.FriendlyMsg = classAndMethodName + ": ConnectionString is Missing";
                rtnData.ErrMsg = classAndMethodName + ": ConnectionString is Missing";
                rtnData.Success = false;
                return rtnData;
            }
            string sqlControl = _DataRolloverCopySP;
            try
            {
                using (SqlConnection conn = new SqlConnection(_ConnectionString))
                {
                    conn.Open();
                    // Both years are passed as strings to the AcademicYearID parameters; staffId
                    // is not sent to the procedure.
                    SqlParameter parmCopyFromID = new SqlParameter("@CopyFrom_AcademicYearID", copyFromYear);
                    SqlParameter parmCopyToID = new SqlParameter("@CopyTo_AcademicYearID", copyToYear);
                    using (SqlCommand cmd = new SqlCommand(sqlControl, conn))
                    {
                        cmd.CommandTimeout = _TimeoutSeconds;
                        cmd.CommandType = CommandType.StoredProcedure;
                        cmd.Parameters.Add(parmCopyFromID);
                        cmd.Parameters.Add(parmCopyToID);
                        // Success depends only on whether a non-null value comes back, not on what
                        // it says; a null reply leaves the BaseDTO's default state.
                        object resultObj = cmd.ExecuteScalar();
                        if (resultObj != null)
                        {
                            string result = Convert.ToString(resultObj);
                            // The procedure's own text becomes the message shown to the user, so
                            // its wording is controlled in SQL rather than here.
                            rtnData.FriendlyMsg = result;
                            rtnData.Success = true;
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                string errMsg = "SQL Error from " + classAndMethodName + " (" + sqlControl + "): " + ex.Message;
                if (errMsg.ToUpper().Contains("TIMEOUT")) { rtnData.FriendlyMsg = "The SQL Operation Timed out"; }
                else { rtnData.FriendlyMsg = "A SQL error has occured (" + classAndMethodName + ")"; }
                Trace.TraceErrorDAL(_SessionId, classAndMethodName, errMsg, _ConnectionString, ex, _UserName);
                rtnData.ErrMsg = errMsg;
                rtnData.ResultCount = 0;
                rtnData.Success = false;
            }
            Trace.TraceTimeDifference(_SessionId, classAndMethodName, rtnData, startTicks, DateTime.Now.Ticks, "");
            return rtnData;
        }
        /// <summary>
        /// Loads per-enrolment completion statistics for one group in one year from
        /// _SelectStatsCompletionSP, giving one DTO per row of the first result table.
        /// </summary>
        public DTO.MarkbookStatsGroupEnrolmentListDTO LoadMarkbookStatsCompletion(string selectedYear, int groupID)
        {
            string methodName = StringUtils.ShortenFullNamespace(MethodBase.GetCurrentMethod().Name);
            string classAndMethodName = _ClassName + "." + methodName;
            long startTicks = DateTime.Now.Ticks;
            DTO.MarkbookStatsGroupEnrolmentListDTO rtnData = new DTO.MarkbookStatsGroupEnrolmentListDTO();
            if (String.IsNullOrEmpty(_ConnectionString))
            {
                rtnData.FriendlyMsg = classAndMethodName + ": ConnectionString is Missing";
                rtnData.ErrMsg = classAndMethodName + ": ConnectionString is Missing";
                rtnData.Success = false;
                return rtnData;
            }
            string sqlControl = _SelectStatsCompletionSP;
            try
            {
                // The connection is never opened here, because SqlDataAdapter.Fill opens a closed
                // connection itself and closes it again when it finishes.
                using (SqlConnection conn = new SqlConnection(_ConnectionString))
                {
                    SqlParameter parmAcademicYear = new SqlParameter("@AcademicYearID", selectedYear);
                    SqlParameter parmGroupID = new SqlParameter("@GroupID", groupID);
                    using (SqlCommand cmd = new SqlCommand(sqlControl, conn))
                    {
                        cmd.CommandTimeout = _TimeoutSeconds;
                        cmd.CommandType = CommandType.StoredProcedure;
                        cmd.Parameters.Add(parmAcademicYear);
                        cmd.Parameters.Add(parmGroupID);
                        SqlDataAdapter dA = new SqlDataAdapter(cmd);
                        DataSet ds = new DataSet();
                        // Fill puts each result set into its own table, but only Tables[0] is read
                        // below.
                        dA.Fill(ds);
                        // ResultCount is the row count of the first table, so it equals the number
                        // of DTOs added to DTOlist.
                        rtnData.ResultCount = ds.Tables[0].Rows.Count;
                        foreach (DataRow dr in ds.Tables[0].Rows)
                        {
                            DTO.MarkbookStatsGroupEnrolmentDTO aDTO = new DTO.MarkbookStatsGroupEnrolmentDTO();
                            // No column here is checked for DBNull, so a null in any of them makes
                            // Convert throw and sends the whole load to the catch block, with
                            // ResultCount reset to 0.
                            aDTO.EnrolmentID = Convert.ToInt32(dr["OGP_EnrolmentID"]);
                            aDTO.ElementTypeID = Convert.ToInt32(dr["OGP_ElementTypeID"]);
                            aDTO.SumComplete = Convert.ToInt32(dr["SumComplete"]);
                            aDTO.CountOfAvailable = Convert.ToInt32(dr["CountOfAvailable"]);
                            // PercentComplete keeps the procedure's decimal value as is; Progress
                            // and CompletionDescription are copied as strings.
                            aDTO.PercentComplete = Convert.ToDecimal(dr["PercentComplete"]);
                            aDTO.Progress = Convert.ToString(dr["Progress"]);
                            aDTO.CompletionID = Convert.ToInt32(dr["CompletionID"]);
                            aDTO.CompletionDescription = Convert.ToString(dr["CompletionDescription"]);
                            aDTO.StudentRef = Convert.ToString(dr["StudentRef"]);
                            aDTO.Surname = Convert.ToString(dr["Surname"]);
                            aDTO.Forenames = Convert.ToString(dr["Forenames"]);
                            rtnData.DTOlist.Add(aDTO);
                        }
                        rtnData.Success = true;
                    }
                }
            }
            catch (Exception ex)
            {
                string errMsg = "SQL Error from " + classAndMethodName + " (" + sqlControl + "): " + ex.Message;
                if (errMsg.ToUpper().Contains("TIMEOUT")) { rtnData.FriendlyMsg = "The SQL Operation Timed out"; }
                else { rtnData.FriendlyMsg = "A SQL error has occured (" + classAndMethodName + ")"; }
                Trace.TraceErrorDAL(_SessionId, classAndMethodName, errMsg, _ConnectionString, ex, _UserName);
                rtnData.ErrMsg = errMsg;
                rtnData.ResultCount = 0;
                rtnData.Success = false;
            }
            Trace.TraceTimeDifference(_SessionId, classAndMethodName, rtnData, startTicks, DateTime.Now.Ticks, "");
            return rtnData;
        }
        /// <summary>
        /// Returns the raw tables from _SelectStatsSummarySP for the given filters and grouping,
        /// without mapping them to DTOs. The caller reads the columns it needs.
        /// </summary>
        public Extensions.TCDataSet LoadMarkbookStatsSummary(string selectedYear,
                                                                    string mode, string searchValue, string completionIDlist, 
                                                                    string groupBy, int dueDays = 0, bool includeRelatedGroups = false)
        {
            string methodName = StringUtils.ShortenFullNamespace(MethodBase.GetCurrentMethod().Name);
            string classAndMethodName = _ClassName + "." + methodName;
            long startTicks = DateTime.Now.Ticks;
            string sqlControl = _SelectStatsSummarySP;
            // Extensions.TCDataSet is passed to SqlDataAdapter.Fill below, so it is a DataSet that
            // also carries the Success and message fields set here.
            Extensions.TCDataSet rtnData = new Extensions.TCDataSet();
            // There is no connection-string check here; an empty connection string fails only when
            // Fill opens the connection, and that failure lands in the catch block.
            try
            {
                using (SqlConnection conn = new SqlConnection(_ConnectionString))
                {
                    SqlParameter parmAcademicYear = new SqlParameter("@AcademicYearID", selectedYear);
                    SqlParameter parmMode = new SqlParameter("@Mode", mode);
                    SqlParameter parmSearchValue = new SqlParameter("@SearchValue", searchValue);
                    SqlParameter parmCompletionIDs = new SqlParameter("@CompletionIDs", completionIDlist);
                    SqlParameter parmGroupBy = new SqlParameter("@GroupBy", groupBy);
                    // dueDays defaults to 0 and includeRelatedGroups to false; the bool goes to
                    // the procedure as a bit.
                    SqlParameter parmDueDays = new SqlParameter("@DueDays", dueDays);
                    SqlParameter parmShowRelatedGroups = new SqlParameter("@ShowRelatedGroups", includeRelatedGroups);
                    using (SqlCommand cmd = new SqlCommand(sqlControl, conn))
                    {
                        cmd.CommandTimeout = _TimeoutSeconds;
                        cmd.CommandType = CommandType.StoredProcedure;
                        cmd.Parameters.Add(parmAcademicYear);
                        cmd.Parameters.Add(parmMode);
                        cmd.Parameters.Add(parmSearchValue);
                        cmd.Parameters.Add(parmCompletionIDs);
                        cmd.Parameters.Add(parmGroupBy);
                        cmd.Parameters.Add(parmDueDays);
                        cmd.Parameters.Add(parmShowRelatedGroups);
                        SqlDataAdapter dA = new SqlDataAdapter(cmd);
                        // Every result set the procedure returns becomes a table in rtnData, in
                        // order, so callers can read more than Tables[0].
                        dA.Fill(rtnData);
                        rtnData.Success = true;
                    }
                }
            }
            catch (Exception ex)
            {
                string errMsg = "SQL Error from " + classAndMethodName + " (" + sqlControl + "): " + ex.Message;
                if (errMsg.ToUpper().Contains("TIMEOUT")) { rtnData.FriendlyMsg = "The SQL Operation Timed out"; }
                else { rtnData.FriendlyMsg = "A SQL error has occured (" + classAndMethodName + ")"; }
                Trace.TraceErrorDAL(_SessionId, classAndMethodName, errMsg, _ConnectionString, ex, _UserName);
                rtnData.ErrMsg = errMsg;
                // Unlike the other loaders, this catch block sets no ResultCount, and the method
                // logs no elapsed time on either path.
                rtnData.Success = false;
            }
            return rtnData;
        }
        /// <summary>
        /// Reads the current academic year end date through the shared maintenance procedure. It
        /// falls back to the current time when the date cannot be read.
        /// </summary>
        public DateTime LoadAcademicYearEndDate(string academicYearID)
        {
            string methodName = StringUtils.ShortenFullNamespace(MethodBase.GetCurrentMethod().Name);
            string classAndMethodName = _ClassName + "." + methodName;
            long startTicks = DateTime.Now.Ticks;
            // This fallback is returned when there are no rows or when an exception occurs, so a
            // caller cannot tell a real date from a failed read.
            DateTime rtnDate = DateTime.Now;
            string sqlControl = _SelectMaintDataSP;
            try
            {
                using (SqlConnection conn = new SqlConnection(_ConnectionString))
                {
                    // "ACADEMICYEARDATES" selects which data _SelectMaintDataSP returns; the same
                    // procedure serves LoadStudentGroupData and LoadStudentElementData with other
                    // DataType values.
                    SqlParameter parmDataType = new SqlParameter("@DataType", "ACADEMICYEARDATES");
                    // @SelectID is declared with a BigInt type but is given no value.
                    SqlParameter parmSelectId = new SqlParameter("@SelectID", SqlDbType.BigInt);
                    SqlParameter parmSelectRef = new SqlParameter("@SelectRef", academicYearID);
                    using (SqlCommand cmd = new SqlCommand(sqlControl, conn))
                    {
                        cmd.CommandTimeout = _TimeoutSeconds;
                        cmd.CommandType = CommandType.StoredProcedure;
                        cmd.Parameters.Add(parmDataType);
                        cmd.Parameters.Add(parmSelectId);
                        cmd.Parameters.Add(parmSelectRef);
                        SqlDataAdapter dA = new SqlDataAdapter(cmd);
                        DataSet ds = new DataSet();
                        dA.Fill(ds);
                        foreach (DataRow dr in ds.Tables[0].Rows)
                        {
                            // Only the first row is used; a DBNull in CurrentAcYearEndDate makes
                            // Convert throw, so the caught error leaves the fallback in place.
                            rtnDate = Convert.ToDateTime(dr["CurrentAcYearEndDate"]);
                            break;       //Only Fill First
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // Errors are only logged, with no friendly message, because the method returns
                // just a DateTime.
                string errMsg = "SQL Error from " + classAndMethodName + " (" + sqlControl + "): " + ex.Message;
                Trace.TraceErrorDAL(_SessionId, classAndMethodName, errMsg, _ConnectionString, ex, _UserName);
            }
            return rtnDate;
        }
        /// <summary>
        /// Lists the teaching groups a student belongs to in a given year, read through
        /// _SelectMaintDataSP with DataType "STUDENTGROUPS".
        /// </summary>
        public DTO.TeachingGroupListDTO LoadStudentGroupData(string selectedYear, string studentRef)
        {
            string methodName = StringUtils.ShortenFullNamespace(MethodBase.GetCurrentMethod().Name);
            string classAndMethodName = _ClassName + "." + methodName;
            long startTicks = DateTime.Now.Ticks;
            DTO.TeachingGroupListDTO rtnData = new DTO.TeachingGroupListDTO();
            if (String.IsNullOrEmpty(_ConnectionString))
            {
                rtnData.FriendlyMsg = classAndMethodName + ": ConnectionString is Missing";
                rtnData.ErrMsg = classAndMethodName + ": ConnectionString is Missing";
                rtnData.Success = false;
                return rtnData;
            }
            string sqlControl = _SelectMaintDataSP;
            try
            {
                using (SqlConnection conn = new SqlConnection(_ConnectionString))
                {
                    SqlParameter parmDataType = new SqlParameter("@DataType", "STUDENTGROUPS");
                    // For this DataType the student reference goes in @SelectRef and the year goes
                    // in @SelectCargo.
                    SqlParameter parmSelectRef = new SqlParameter("@SelectRef", studentRef);
                    SqlParameter parmSelectCargo = new SqlParameter("@SelectCargo", selectedYear);
                    using (SqlCommand cmd = new SqlCommand(sqlControl, conn))
                    {
                        cmd.CommandTimeout = _TimeoutSeconds;
                        cmd.CommandType = CommandType.StoredProcedure;
                        cmd.Parameters.Add(parmDataType);
                        cmd.Parameters.Add(parmSelectRef);
                        cmd.Parameters.Add(parmSelectCargo);
                        SqlDataAdapter dA = new SqlDataAdapter(cmd);
                        DataSet ds = new DataSet();
                        dA.Fill(ds);
                        // ResultCount is the number of rows in the first table, which matches the
                        // number of DTOs added.
                        rtnData.ResultCount = ds.Tables[0].Rows.Count;
                        foreach (DataRow dr in ds.Tables[0].Rows)
                        {
                            DTO.TeachingGroupDTO aDTO = new DTO.TeachingGroupDTO();
                            // GroupID and GroupEnrolmentID are converted without a DBNull check,
                            // so a null in either fails the whole call through the catch block.
                            aDTO.GroupID = Convert.ToInt32(dr["GroupID"]);
                            aDTO.GroupEnrolmentID = Convert.ToInt32(dr["GroupEnrolmentID"]);
                            // Group code and title default to empty strings, so callers get ""
                            // rather than null when the column holds DBNull.
                            aDTO.GroupCode = "";
                            if (!Convert.IsDBNull(dr["OGP_GroupCode"]))
                            { aDTO.GroupCode = Convert.ToString(dr["OGP_GroupCode"]); }
                            aDTO.GroupTitle = "";
                            if (!Convert.IsDBNull(dr["OGP_GroupTitle"]))
                            { aDTO.GroupTitle = Convert.ToString(dr["OGP_GroupTitle"]); }
                            rtnData.DTOlist.Add(aDTO);
                        }
                        rtnData.Success = true;
                    }
                }
            }
            catch (Exception ex)
            {
                string errMsg = "SQL Error from " + classAndMethodName + " (" + sqlControl + "): " + ex.Message;
                if (errMsg.ToUpper().Contains("TIMEOUT")) { rtnData.FriendlyMsg = "The SQL Operation Timed out"; }
                else { rtnData.FriendlyMsg = "A SQL error has occured (" + classAndMethodName + ")"; }
                Trace.TraceErrorDAL(_SessionId, classAndMethodName, errMsg, _ConnectionString, ex, _UserName);
                rtnData.ErrMsg = errMsg; rtnData.ResultCount = 0; rtnData.Success = false;
            }
            Trace.TraceTimeDifference(_SessionId, classAndMethodName, rtnData, startTicks, DateTime.Now.Ticks, "");
            return rtnData;
        }
        /// <summary>
        /// Loads every element row for one group enrolment through _SelectMaintDataSP with DataType
        /// "STUDENTVIEW". Each row is mapped to a DTO, and nullable columns fall back to sentinels
        /// or empty strings.
        /// </summary>
        public DTO.MarkbookStudentElementListDTO LoadStudentElementData(int groupEnrolmentID, bool isStudent)
        {
            string methodName = StringUtils.ShortenFullNamespace(MethodBase.GetCurrentMethod().Name);
            string classAndMethodName = _ClassName + "." + methodName;
            long startTicks = DateTime.Now.Ticks;
            DTO.MarkbookStudentElementListDTO rtnData = new DTO.MarkbookStudentElementListDTO();
            if (String.IsNullOrEmpty(_ConnectionString))
            {
                rtnData.FriendlyMsg = classAndMethodName + ": ConnectionString is Missing";
                rtnData.ErrMsg = classAndMethodName + ": ConnectionString is Missing";
                rtnData.Success = false;
                return rtnData;
            }
            string sqlControl = _SelectMaintDataSP;
            // The flag goes to @SelectRef as the string "1" or "0", because that parameter carries
            // text for the other DataType values too.
            string isStudentControl = "0";
            if (isStudent)
            { isStudentControl = "1"; }
            try
            {
                using (SqlConnection conn = new SqlConnection(_ConnectionString))
                {
                    SqlParameter parmDataType = new SqlParameter("@DataType", "STUDENTVIEW");
                    SqlParameter parmSelectID = new SqlParameter("@SelectID", groupEnrolmentID);
                    SqlParameter parmSelectRef = new SqlParameter("@SelectRef", isStudentControl);
                    using (SqlCommand cmd = new SqlCommand(sqlControl, conn))
                    {
                        cmd.CommandTimeout = _TimeoutSeconds;
                        cmd.CommandType = CommandType.StoredProcedure;
                        cmd.Parameters.Add(parmDataType);
                        cmd.Parameters.Add(parmSelectID);
                        cmd.Parameters.Add(parmSelectRef);
                        SqlDataAdapter dA = new SqlDataAdapter(cmd);
                        DataSet ds = new DataSet();
                        dA.Fill(ds);
                        // rowIndex gives each DTO a 1-based position in the list; for example, the
                        // third row gets ID 3.
                        int rowIndex = 0;
                        rtnData.ResultCount = ds.Tables[0].Rows.Count;
                        foreach (DataRow dr in ds.Tables[0].Rows)
                        {
                            DTO.MarkbookStudentElementDTO aDTO = new DTO.MarkbookStudentElementDTO();
                            rowIndex++;
                            aDTO.ID = rowIndex;
                            // -1 marks an ID column that came back as DBNull; the same sentinel is
                            // used for the enrolment, element and group IDs below.
                            aDTO.EnrolmentElementID = -1;
                            if (!Convert.IsDBNull(dr["ID"]))
                            { aDTO.EnrolmentElementID = Convert.ToInt32(dr["ID"]); }
                            aDTO.EnrolmentID = -1;
                            if (!Convert.IsDBNull(dr["OGP_EnrolmentID"]))
                            { aDTO.EnrolmentID = Convert.ToInt32(dr["OGP_EnrolmentID"]); }
                            aDTO.ElementID = -1;
                            if (!Convert.IsDBNull(dr["OGP_ElementID"]))
                            { aDTO.ElementID = Convert.ToInt32(dr["OGP_ElementID"]); }
                            aDTO.GroupID = -1;
                            if (!Convert.IsDBNull(dr["OGP_GroupID"]))
                            { aDTO.GroupID = Convert.ToInt32(dr["OGP_GroupID"]); }
                            // ElementTypeID has no null check, so every row must carry a value or
                            // the whole load fails through the catch block.
                            aDTO.ElementTypeID = Convert.ToInt32(dr["OGP_ElementTypeID"]);
                            aDTO.ElementTypeName = "";
                            if (!Convert.IsDBNull(dr["ElementTypeName"]))
                            { aDTO.ElementTypeName = Convert.ToString(dr["ElementTypeName"]); }
                            // The display name uses ElementAlternativeName when present and
                            // otherwise the type name; for example, a DBNull alternative with type
                            // name "Quiz" shows "Quiz".
                            if (!Convert.IsDBNull(dr["ElementAlternativeName"]))
                            { aDTO.ElementTypeDisplayName = Convert.ToString(dr["ElementAlternativeName"]); }
                            else
                            { aDTO.ElementTypeDisplayName = aDTO.ElementTypeName; }
                            aDTO.ElementCode = "";
                            if (!Convert.IsDBNull(dr["ElementCode"]))
                            { aDTO.ElementCode = Convert.ToString(dr["ElementCode"]); }
                            aDTO.Description = "";
                            // ElementDescription is the only column checked for existence first,
                            // so the result set may leave it out; any other missing column makes
                            // the row indexer throw.
                            if (dr.Table.Columns.Contains("ElementDescription") && !Convert.IsDBNull(dr["ElementDescription"]))
                            { aDTO.Description = Convert.ToString(dr["ElementDescription"]); }
                            // When these numeric, bool and date columns are DBNull, they are not
                            // assigned and keep the DTO's own defaults.
                            if (!Convert.IsDBNull(dr["Size"]))
                            { aDTO.Size = Convert.ToDecimal(dr["Size"]); }
                            if (!Convert.IsDBNull(dr["OutOfPoints"]))
                            { aDTO.OutOfPoints = Convert.ToDecimal(dr["OutOfPoints"]); }
                            if (!Convert.IsDBNull(dr["Points"]))
                            { aDTO.Points = Convert.ToDecimal(dr["Points"]); }
                            if (!Convert.IsDBNull(dr["Complete"]))
                            { aDTO.Complete = Convert.ToBoolean(dr["Complete"]); }
                            aDTO.Grade = "";
                            if (!Convert.IsDBNull(dr["Grade"]))
                            { aDTO.Grade = Convert.ToString(dr["Grade"]); }
                            if (!Convert.IsDBNull(dr["NumResubmissions"]))
                            { aDTO.NumResubmissions = Convert.ToInt32(dr["NumResubmissions"]); }
                            if (!Convert.IsDBNull(dr["DateSet"]))
                            { aDTO.DateSet = Convert.ToDateTime(dr["DateSet"]); }
                            if (!Convert.IsDBNull(dr["DateExpected"]))
                            { aDTO.DateExpected = Convert.ToDateTime(dr["DateExpected"]); }
                            if (!Convert.IsDBNull(dr["DateMarked"]))
                            { aDTO.DateMarked = Convert.ToDateTime(dr["DateMarked"]); }
                            aDTO.Comment = "";
                            if (!Convert.IsDBNull(dr["Comment"]))
                            { aDTO.Comment = Convert.ToString(dr["Comment"]); }
                            aDTO.FeedbackStudent = "";
                            if (!Convert.IsDBNull(dr["FeedbackStudent"]))
                            { aDTO.FeedbackStudent = Convert.ToString(dr["FeedbackStudent"]); }
                            // IndentLevel is kept as a string, with "" when it is DBNull.
                            aDTO.IndentLevel = "";
                            if (!Convert.IsDBNull(dr["IndentLevel"]))
                            { aDTO.IndentLevel = Convert.ToString(dr["IndentLevel"]); }
                            // DTOs are added in the order the procedure returns its rows, so the
                            // list order and the rowIndex values match.
                            rtnData.DTOlist.Add(aDTO);
                        }
                        rtnData.Success = true;
                    }
                }
            }
            catch (Exception ex)
            {
                string errMsg = "SQL Error from " + classAndMethodName + " (" + sqlControl + "): " + ex.Message;
                if (errMsg.ToUpper().Contains("TIMEOUT")) { rtnData.FriendlyMsg = "The SQL Operation Timed out"; }
                else { rtnData.FriendlyMsg = "A SQL error has occured (" + classAndMethodName + ")"; }
                Trace.TraceErrorDAL(_SessionId, classAndMethodName, errMsg, _ConnectionString, ex, _UserName);
                rtnData.ErrMsg = errMsg; rtnData.ResultCount = 0; rtnData.Success = false;
            }
            Trace.TraceTimeDifference(_SessionId, classAndMethodName, rtnData, startTicks, DateTime.Now.Ticks, "");
            return rtnData;
        }
    }
}
