/*
 * Reads and saves markbook data through SQL Server stored procedures, mapping result rows into
 * DTOs for the caller. Every method follows one pattern. It builds a "Class.Method" log label and
 * starts a tick count, then returns early with Success false if `_ConnectionString` is empty. Next
 * it binds parameters and runs the procedure, either filling a DataSet or calling ExecuteScalar,
 * and copies the rows into the DTO. Exceptions are caught, logged through Trace and turned into
 * ErrMsg/FriendlyMsg text, so callers must check Success rather than expect a throw. The
 * elapsed-time trace runs on both the success and the error paths, but not after the early return.
 */
using System;
using System.Data;
using System.Data.SqlClient;
using System.Diagnostics;
using System.Reflection;
using System.Web;
using TC.DAL.DataMGT.DTO;
using TC.DAL.Utils;
using System.Linq;
using Trace = TC.DAL.Utils.Trace;

namespace TC.DAL.DataMGT
{
    public partial class MarkBookMaintMGR : BaseMGR
    {
        /// <summary>
        /// Runs once, in the static initialiser, so the stack frame's method belongs to this class
        /// and DeclaringType gives its full name. The shortened name prefixes every log label
        /// below.
        /// </summary>
        private static string _ClassName = StringUtils.ShortenFullNamespace(new StackFrame().GetMethod().DeclaringType.FullName);

        /// <summary>
        /// Stored procedure names. A method picks one as its command text and runs it with
        /// CommandType.StoredProcedure, and the same name is quoted in error messages.
        /// </summary>
        private static string _SelectMaintDataSP = @"sp_WebPlus_MarkBookMaint_Select";
        private static string _SelectStatsCompletionSP = @"sp_WebPlus_MarkBookStatsCompletion_Select";
        private static string _SelectStatsSummarySP = @"sp_WebPlus_MarkBookStatsSummary_Select";
        private static string _UpdateElementTypesSP = @"sp_WebPlus_MarkBookMaintElementTypes_Update";
        private static string _UpdateFieldNameSP = @"sp_WebPlus_MarkBookMaintFieldName_Update";
        private static string _UpdateElementLevelFieldSP = @"sp_WebPlus_MarkBookMaintElementLevel_Update";
        private static string _UpdateGradeColourSP = @"sp_WebPlus_MarkBookMaintGradeColour_Update";
        private static string _UpdateCategorySP = @"sp_WebPlus_MarkBookMaintCategory_Update";
        private static string _UpdateCourseElementSP = @"sp_WebPlus_MarkBookMaintCourseElement_Update";
        private static string _CreateMultipleCourseElementSP = @"sp_WebPlus_MarkBookMaintCourseElement_Create";
        private static string _UpdateGroupSelectedSP = @"sp_WebPlus_MarkBookMaintGroupSelected_Update";
        private static string _UpdateGroupElementSP = @"sp_WebPlus_MarkBookMaintGroupElement_Update";
        private static string _CopyToAllGroupsSP = @"sp_WebPlus_MarkBookMaintCopyToAllgroups_Update";
        private static string _SaveRelatedGroupSP = @"sp_WebPlus_MarkBookMaintRelatedGroup_Update";
        private static string _SaveEnrolmentElementSP = @"sp_WebPlus_MarkBookMaintEnrolmentElement_Update";
        private static string _ReOrderElementsSP = @"sp_WebPlus_MarkBookMaintCourseElementOrder_Update";
        private static string _DataRolloverCopySP = @"sp_WebPlus_DataRollover_MarkbookElements_Copy";
        private static string _LoadInyearEnrolmentSP = @"sp_WebPlus_MarkbookPopup_AdditionalInfo_Select";
        private static string _SaveStudentFeedbackSP = @"sp_WebPlus_MarkBookStudentFeedback_Update";
        private static string _SaveCourseOptionSP = @"sp_WebPlus_MarkBookOption_Update";

        /// <summary>
        /// Loads the groups related to one enrolment in one group through the shared maintenance
        /// select procedure. It returns one TeachingGroupDTO per row in DTOlist.
        /// </summary>
        public TeachingGroupListDTO LoadRelatedGroupData(string selectedYear, int enrolmentID, int groupID)
        {
            // Only the method name is used here. Together with `_ClassName` it forms the label
            // that appears in every message and trace of this call.
            string _MethodName = StringUtils.ShortenFullNamespace(MethodInfo.GetCurrentMethod().Name);
            String logMessage = _ClassName + "." + _MethodName;
            // Start tick for the elapsed-time trace at the end of the method.
            long startTicks = DateTime.Now.Ticks;

            TeachingGroupListDTO DataList = new TeachingGroupListDTO();

            // No connection string means no query is possible, so the DTO is returned as a failure
            // with the same text in both messages. This return skips the timing trace.
            if (string.IsNullOrEmpty(_ConnectionString))
            {
                DataList.FriendlyMsg = logMessage + ": " + "ConnectionString is Missing";
                DataList.ErrMsg = logMessage + ": " + "ConnectionString is Missing";
                DataList.Success = false;
                return DataList;
            }

            string sql = _SelectMaintDataSP;

            try
            {
                // The connection is not opened here: SqlDataAdapter.Fill opens a closed connection
                // itself and closes it again when it finishes.
                using (SqlConnection conn = new SqlConnection(_ConnectionString))
                {
                    // `@DataType` tells the shared select procedure which data to return.
                    // `@SelectID` carries the enrolment ID and `@SelectRef` carries the group ID.
                    SqlParameter dataType = new SqlParameter("@DataType", "RELATEDGROUPS");
                    SqlParameter selectID = new SqlParameter("@SelectID", enrolmentID);
                    SqlParameter selectRef = new SqlParameter("@SelectRef", groupID);

                    using (SqlCommand comm = new SqlCommand(sql, conn))
                    {
                        comm.CommandTimeout = _TimeoutSeconds;
                        comm.CommandType = CommandType.StoredProcedure;
                        comm.Parameters.Add(dataType);
                        comm.Parameters.Add(selectID);
                        comm.Parameters.Add(selectRef);

                        SqlDataAdapter da = new SqlDataAdapter(comm);
                        DataSet ds = new DataSet();
                        da.Fill(ds);

                        // Set from the raw row count before mapping. If the procedure returns no
                        // table at all, `Tables[0]` throws and the catch block reports it as a SQL
                        // error.
                        DataList.ResultCount = ds.Tables[0].Rows.Count;

                        foreach (DataRow dr in ds.Tables[0].Rows)
                        {
                            TeachingGroupDTO groupData = new TeachingGroupDTO();
                            // These columns have no DBNull check, so a null value throws
                            // InvalidCastException and sends the whole call to the catch block.
                            groupData.GroupID = Convert.ToInt32(dr[@"RelatedGroupID"]);
                            groupData.GroupEnrolmentID = Convert.ToInt32(dr[@"RelatedEnrolmentID"]);
                            groupData.AcademicYearID = Convert.ToString(dr[@"AcademicYearID"]);
                            // Optional text columns default to an empty string, so the DTO never
                            // carries null for code or title.
                            groupData.GroupCode = @"";
                            if (!Convert.IsDBNull(dr[@"OGP_GroupCode"]))
                            {
                                groupData.GroupCode = Convert.ToString(dr[@"OGP_GroupCode"]);
                            }
                            groupData.GroupTitle = @"";
                            if (!Convert.IsDBNull(dr[@"OGP_GroupTitle"]))
                            {
                                groupData.GroupTitle = Convert.ToString(dr[@"OGP_GroupTitle"]);
                            }
                            groupData.RecordStatus = Convert.ToString(dr[@"RecordStatus"]);
                            DataList.DTOlist.Add(groupData);
                        }

                        // Set only after every row has mapped; any failure on a row leaves Success
                        // false through the catch.
                        DataList.Success = true;
                    }
                }
            }
            catch (Exception err)
            {
                // The message includes the procedure name and the exception text. Timeout
                // detection is a case-insensitive substring test: an exception message such as
                // "Execution Timeout Expired" gets the timeout wording.
                string microMsg = "SQL Error from " + logMessage + " (" + sql + "): " + err.Message;
                if (microMsg.ToUpper().Contains("TIMEOUT"))
                {
                    DataList.FriendlyMsg = "The SQL Operation Timed out";
                }
                else
                {
                    DataList.FriendlyMsg = "A SQL error has occured (" + logMessage + ")";
                }
                Trace.TraceErrorDAL(_SessionId, logMessage, microMsg, _ConnectionString, err, _UserName);
                DataList.ErrMsg = microMsg;
                // ResultCount is reset, but DTOlist is not cleared, so rows mapped before the
                // failure stay in the list.
                DataList.ResultCount = 0;
                DataList.Success = false;
            }

            // Logs the elapsed ticks together with the outcome DTO.
            Trace.TraceTimeDifference(_SessionId, logMessage, DataList, startTicks, DateTime.Now.Ticks);

            return DataList;
        }

        /// <summary>
        /// Saves one student's feedback text for an enrolment element. The procedure's scalar
        /// result is read as the number of rows changed.
        /// </summary>
        public BaseDTO SaveStudentFeedbackData(string selectedYear, int loggedOnUserID, int selectedGroupID, int enrolmentElementID,
                         int enrolmentID, int elementID, string feedback)
        {
            String _MethodName = StringUtils.ShortenFullNamespace(MethodInfo.GetCurrentMethod().Name);
            String logMessage = _ClassName + "." + _MethodName;
            long startTicks = DateTime.Now.Ticks;

            // The defaults are pessimistic: if the procedure returns no row, ExecuteScalar gives
            // null, no branch below runs, and the call reports failure with this text.
            BaseDTO returnStatus = new BaseDTO();
            returnStatus.ErrMsg = logMessage + " could Not be Updated";
            returnStatus.FriendlyMsg = logMessage + " could Not be Updated";
            returnStatus.Success = false;

            if (string.IsNullOrEmpty(_ConnectionString))
            {
                returnStatus.FriendlyMsg = logMessage + ": " + "ConnectionString is Missing";
                returnStatus.ErrMsg = logMessage + ": " + "ConnectionString is Missing";
                returnStatus.Success = false;
                return returnStatus;
            }

            string sql = _SaveStudentFeedbackSP;

            try
            {
                using (SqlConnection conn = new SqlConnection(_ConnectionString))
                {
                    // ExecuteScalar needs an open connection, unlike Fill in the load methods, so
                    // it is opened explicitly.
                    conn.Open();
                    SqlParameter userID = new SqlParameter("@UserID", loggedOnUserID);
                    SqlParameter selectedGroup = new SqlParameter("@SelectedGroupID", selectedGroupID);
                    SqlParameter enrolmentElementId = new SqlParameter("@EnrolmentElementID", enrolmentElementID);
                    SqlParameter enrolmentId = new SqlParameter("@EnrolmentID", enrolmentID);
                    SqlParameter elementId = new SqlParameter("@ElementID", elementID);
                    SqlParameter fb = new SqlParameter("@Feedback", feedback);

                    using (SqlCommand comm = new SqlCommand(sql, conn))
                    {
                        comm.CommandTimeout = _TimeoutSeconds;
                        comm.CommandType = CommandType.StoredProcedure;
                        comm.Parameters.Add(userID);
                        comm.Parameters.Add(selectedGroup);
                        comm.Parameters.Add(enrolmentElementId);
                        comm.Parameters.Add(enrolmentId);
                        comm.Parameters.Add(elementId);
                        comm.Parameters.Add(fb);

                        // The unboxing cast below needs the first column to be a SQL int. A
                        // bigint, decimal or DBNull value throws InvalidCastException and is
                        // handled by the catch.
                        object result = comm.ExecuteScalar();
                        if (result != null)
                        {
                            int updateCount = (int)result;
                            // Zero rows changed counts as a failure with its own message in both
                            // fields.
                            if (updateCount == 0)
                            {
                                returnStatus.ErrMsg = returnStatus.FriendlyMsg = "No changes to Save";
                                returnStatus.Success = false;
                            }
                            else if (updateCount > 0)
                            {
                                // On success, ErrMsg and FriendlyMsg keep their "could Not be
                                // Updated" defaults, so callers must go by Success and not by the
                                // message fields.
                                returnStatus.Success = true;
                            }
                            else
                            {
                                // A negative count is a failure that keeps the default messages.
                                returnStatus.Success = false;
                            }
                        }
                    }
                }
            }
            catch (Exception err)
            {
                string microMsg = "SQL Error from " + logMessage + " (" + sql + "): " + err.Message;
                if (microMsg.ToUpper().Contains("TIMEOUT"))
                {
                    returnStatus.FriendlyMsg = "The SQL Operation Timed out";
                }
                else
                {
                    // This method uses a save-specific friendly message for non-timeout errors
                    // instead of the generic SQL-error text.
                    returnStatus.FriendlyMsg = "An error occured Saving EnrolmentElement data";
                }
                Trace.TraceErrorDAL(_SessionId, logMessage, microMsg, _ConnectionString, err, _UserName);
                returnStatus.ErrMsg = microMsg;
                returnStatus.ResultCount = 0;
                returnStatus.Success = false;
            }

            Trace.TraceTimeDifference(_SessionId, logMessage, returnStatus, startTicks, DateTime.Now.Ticks);

            return returnStatus;
        }

        /// <summary>
        /// Builds a one-record summary of a student's enrolment in a group from name/value rows
        /// returned by the procedure.
        /// </summary>
        public MarkbookInyearEnrolmentDTO LoadInyearEnrolmentSummaryData(string selectedYear, int enrolmentID, int groupID)
        {
            string _MethodName = StringUtils.ShortenFullNamespace(MethodInfo.GetCurrentMethod().Name);
            String logMessage = _ClassName + "." + _MethodName;
            long startTicks = DateTime.Now.Ticks;

            // The DTO is prefilled from the inputs, so it still identifies the request when it
            // comes back as a failure. RelatedGroupCount stays 0 unless a row supplies it.
            MarkbookInyearEnrolmentDTO DataList = new MarkbookInyearEnrolmentDTO();
            DataList.AcademicYearID = selectedYear;
            DataList.RelatedGroupCount = 0;
            DataList.GroupID = groupID;
            DataList.EnrolmentID = enrolmentID;

            if (string.IsNullOrEmpty(_ConnectionString))
            {
                DataList.FriendlyMsg = logMessage + ": " + "ConnectionString is Missing";
                DataList.ErrMsg = logMessage + ": " + "ConnectionString is Missing";
                DataList.Success = false;
                return DataList;
            }

            string sql = _LoadInyearEnrolmentSP;

            try
            {
                using (SqlConnection conn = new SqlConnection(_ConnectionString))
                {
                    // This procedure takes parameters named `@OGPEnrolmentID` and `@OGPGroupID`,
                    // not the names the other methods use.
                    SqlParameter enrolmentId = new SqlParameter("@OGPEnrolmentID", enrolmentID);
                    SqlParameter groupId = new SqlParameter("@OGPGroupID", groupID);

                    using (SqlCommand comm = new SqlCommand(sql, conn))
                    {
                        comm.CommandTimeout = _TimeoutSeconds;
                        comm.CommandType = CommandType.StoredProcedure;
                        comm.Parameters.Add(enrolmentId);
                        comm.Parameters.Add(groupId);

                        SqlDataAdapter da = new SqlDataAdapter(comm);
                        DataSet ds = new DataSet();
                        da.Fill(ds);

                        // Each row is a Category/Detail pair that fills one DTO property.
                        // Convert.ToString turns DBNull into an empty string, so rows with a null
                        // category are skipped. Unknown categories are ignored, and a repeated
                        // category overwrites the earlier value.
                        foreach (DataRow dr in ds.Tables[0].Rows)
                        {
                            string category = Convert.ToString(dr["Category"]);
                            string detail = Convert.ToString(dr["Detail"]);

                            if (!string.IsNullOrEmpty(category))
                            {
                                // Upper-casing makes the match case-insensitive. For example, the
                                // row ("RelatedGroupCount", "3") becomes "RELATEDGROUPCOUNT" and
                                // sets RelatedGroupCount to 3.
                                category = category.ToUpper();
                                if (category == "STUDENTREF")
                                {
                                    DataList.StudentRef = detail;
                                }
                                else if (category == "STUDENTNAME")
                                {
                                    DataList.StudentName = detail;
                                }
                                else if (category == "GROUPCODE")
                                {
                                    DataList.GroupCode = detail;
                                }
                                else if (category == "GROUPTITLE")
                                {
                                    DataList.GroupTitle = detail;
                                }
                                else if (category == "ATTENDANCESUMMARY")
                                {
                                    DataList.AttendanceSummary = detail;
                                }
                                else if (category == "CRITERIASUMMARY")
                                {
                                    DataList.CriteriaSummary = detail;
                                }
                                else if (category == "OVERDUEWORK")
                                {
                                    DataList.OverdueWork = detail;
                                }
                                else if (category == "RELATEDGROUPCOUNT")
                                {
                                    // A non-numeric or empty Detail throws FormatException here,
                                    // which fails the whole load through the catch block.
                                    DataList.RelatedGroupCount = Convert.ToInt32(detail);
                                }
                            }
                        }

                        // ResultCount is not set on this path; only the catch block assigns it.
                        DataList.Success = true;
                    }
                }
            }
            catch (Exception err)
            {
                string microMsg = "SQL Error from " + logMessage + " (" + sql + "): " + err.Message;
                if (microMsg.ToUpper().Contains("TIMEOUT"))
                {
                    DataList.FriendlyMsg = "The SQL Operation Timed out";
                }
                else
                {
                    DataList.FriendlyMsg = "A SQL error has occured (" + logMessage + ")";
                }
                Trace.TraceErrorDAL(_SessionId, logMessage, microMsg, _ConnectionString, err, _UserName);
                DataList.ErrMsg = microMsg;
                DataList.ResultCount = 0;
                DataList.Success = false;
            }

            Trace.TraceTimeDifference(_SessionId, logMessage, DataList, startTicks, DateTime.Now.Ticks);

            return DataList;
        }

        /// <summary>
        /// Loads the element structure of one enrolment in one group. Each result row becomes one
        /// MarkbookStudentElementDTO in DTOlist.
        /// </summary>
        public MarkbookStudentElementListDTO LoadInyearEnrolmentElementData(int enrolmentID, int groupID)
        {
            string _MethodName = StringUtils.ShortenFullNamespace(MethodInfo.GetCurrentMethod().Name);
            String logMessage = _ClassName + "." + _MethodName;
            long startTicks = DateTime.Now.Ticks;

            MarkbookStudentElementListDTO DataList = new MarkbookStudentElementListDTO();

            if (string.IsNullOrEmpty(_ConnectionString))
            {
                DataList.FriendlyMsg = logMessage + ": " + "ConnectionString is Missing";
                DataList.ErrMsg = logMessage + ": " + "ConnectionString is Missing";
                DataList.Success = false;
                return DataList;
            }

            // The procedure name is written inline instead of being taken from the class's name
            // fields.
            string sql = "sp_WebPlus_MarkbookEnrolment_ElementStructure_Select";

            try
            {
                using (SqlConnection conn = new SqlConnection(_ConnectionString))
                {
                    SqlParameter enrolmentId = new SqlParameter("@EnrolmentID", enrolmentID);
                    SqlParameter groupId = new SqlParameter("@GroupID", groupID);

                    using (SqlCommand comm = new SqlCommand(sql, conn))
                    {
                        comm.CommandTimeout = _TimeoutSeconds;
                        comm.CommandType = CommandType.StoredProcedure;
                        comm.Parameters.Add(enrolmentId);
                        comm.Parameters.Add(groupId);

                        SqlDataAdapter da = new SqlDataAdapter(comm);
                        DataSet ds = new DataSet();
                        da.Fill(ds);

                        // A running 1-based sequence in row order that is independent of database
                        // keys; three rows get IDs 1, 2 and 3.
                        int id = 0;
                        DataList.ResultCount = ds.Tables[0].Rows.Count;
                        foreach (DataRow dr in ds.Tables[0].Rows)
                        {
                            MarkbookStudentElementDTO data = new MarkbookStudentElementDTO();
                            id++;
                            data.ID = id;

                            // Convert.ToString turns a DBNull year into an empty string instead of
                            // throwing.
                            data.AcademicYearID = Convert.ToString(dr[@"AcademicYearID"]);
                            // -1 marks a missing key, so callers can tell "no record" apart from a
                            // real ID. This row's EnrolmentElementID is -1 when the ID column is
                            // null.
                            data.EnrolmentElementID = -1;
                            if (!Convert.IsDBNull(dr[@"ID"]))
                            {
                                data.EnrolmentElementID = Convert.ToInt32(dr[@"ID"]);
                            }
                            data.EnrolmentID = -1;
                            if (!Convert.IsDBNull(dr[@"OGP_EnrolmentID"]))
                            {
                                data.EnrolmentID = Convert.ToInt32(dr[@"OGP_EnrolmentID"]);
                            }
                            data.ElementID = -1;
                            if (!Convert.IsDBNull(dr[@"OGP_ElementID"]))
                            {
                                data.ElementID = Convert.ToInt32(dr[@"OGP_ElementID"]);
                            }
                            data.GroupID = -1;
                            if (!Convert.IsDBNull(dr[@"OGP_GroupID"]))
                            {
                                data.GroupID = Convert.ToInt32(dr[@"OGP_GroupID"]);
                            }
                            // The element type ID has no DBNull check, so a null value throws and
                            // the whole load fails.
                            data.ElementTypeID = Convert.ToInt32(dr[@"OGP_ElementTypeID"]);
                            data.ElementTypeName = @"";
                            if (!Convert.IsDBNull(dr[@"ElementTypeName"]))
                            {
                                data.ElementTypeName = Convert.ToString(dr[@"ElementTypeName"]);
                            }

                            // The display name prefers the alternative name and falls back to the
                            // type name. That can be an empty string when both columns are null.
                            if (!Convert.IsDBNull(dr[@"ElementAlternativeName"]))
                            {
                                data.ElementTypeDisplayName = Convert.ToString(dr[@"ElementAlternativeName"]);
                            }
                            else
                            {
                                data.ElementTypeDisplayName = data.ElementTypeName;
                            }

                            data.ElementCode = @"";
                            if (!Convert.IsDBNull(dr[@"ElementCode"]))
                            {
                                data.ElementCode = Convert.ToString(dr[@"ElementCode"]);
                            }
                            data.Description = @"";
                            // The column-existence check lets this column be absent from the
                            // result. Every other column read here must exist, or indexing the row
                            // by name throws.
                            if (dr.Table.Columns.Contains("ElementDescription") && !Convert.IsDBNull(dr[@"ElementDescription"]))
                            {
                                data.Description = Convert.ToString(dr[@"ElementDescription"]);
                            }
                            // Numeric, boolean and date columns that are null are skipped, leaving
                            // those DTO properties at their initial values instead of a sentinel.
                            if (!Convert.IsDBNull(dr[@"Size"]))
                            {
                                data.Size = Convert.ToDecimal(dr[@"Size"]);
                            }
                            if (!Convert.IsDBNull(dr[@"OutOfPoints"]))
                            {
                                data.OutOfPoints = Convert.ToDecimal(dr[@"OutOfPoints"]);
                            }
                            if (!Convert.IsDBNull(dr[@"Points"]))
                            {
                                data.Points = Convert.ToDecimal(dr[@"Points"]);
                            }
                            if (!Convert.IsDBNull(dr[@"Complete"]))
                            {
                                data.Complete = Convert.ToBoolean(dr[@"Complete"]);
                            }
                            data.Grade = @"";
                            if (!Convert.IsDBNull(dr[@"Grade"]))
                            {
                                data.Grade = Convert.ToString(dr[@"Grade"]);
                            }
                            if (!Convert.IsDBNull(dr[@"NumResubmissions"]))
                            {
                                data.NumResubmissions = Convert.ToInt32(dr[@"NumResubmissions"]);
                            }
                            if (!Convert.IsDBNull(dr[@"DateSet"]))
                            {
                                data.DateSet = Convert.ToDateTime(dr[@"DateSet"]);
                            }
                            if (!Convert.IsDBNull(dr[@"DateExpected"]))
                            {
                                data.DateExpected = Convert.ToDateTime(dr[@"DateExpected"]);
                            }
                            if (!Convert.IsDBNull(dr[@"DateMarked"]))
                            {
                                data.DateMarked = Convert.ToDateTime(dr[@"DateMarked"]);
                            }
                            data.Comment = @"";
                            if (!Convert.IsDBNull(dr[@"Comment"]))
                            {
                                data.Comment = Convert.ToString(dr[@"Comment"]);
                            }

                            // Feedback text defaults to an empty string. This is the value that
                            // SaveStudentFeedbackData writes.
                            data.FeedbackStudent = @"";
                            if (!Convert.IsDBNull(dr[@"FeedbackStudent"]))
                            {
                                data.FeedbackStudent = Convert.ToString(dr[@"FeedbackStudent"]);
                            }
                            // The indent level is passed through as text exactly as the procedure
                            // returns it.
                            data.IndentLevel = @"";
                            if (!Convert.IsDBNull(dr[@"IndentLevel"]))
                            {
                                data.IndentLevel = Convert.ToString(dr[@"IndentLevel"]);
                            }
                            DataList.DTOlist.Add(data);
                        }

                        // Set only after every row has mapped. A cast failure on any row leaves
                        // Success false, and the rows already added stay in DTOlist.
                        DataList.Success = true;
                    }
                }
            }
            catch (Exception err)
            {
                string microMsg = "SQL Error from " + logMessage + " (" + sql + "): " + err.Message;
                if (microMsg.ToUpper().Contains("TIMEOUT"))
                {
                    DataList.FriendlyMsg = "The SQL Operation Timed out";
                }
                else
                {
                    DataList.FriendlyMsg = "A SQL error has occured (" + logMessage + ")";
                }
                Trace.TraceErrorDAL(_SessionId, logMessage, microMsg, _ConnectionString, err, _UserName);
                DataList.ErrMsg = microMsg;
                DataList.ResultCount = 0;
                DataList.Success = false;
            }

            Trace.TraceTimeDifference(_SessionId, logMessage, DataList, startTicks, DateTime.Now.Ticks);

            return DataList;
        }
    }
}
