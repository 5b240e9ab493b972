/*
 * Runs the mark book maintenance stored procedures and turns their result sets into DTOs or plain
 * values. Most reads call the shared select procedure `_SelectMaintDataSP`; a `@DataType` string
 * picks the query, with `@SelectID` and sometimes `@SelectRef` as keys. Saving course option
 * answers uses its own procedure and reads a scalar return code. The BaseDTO-style methods check
 * the connection string, turn exceptions into `ErrMsg`/`FriendlyMsg` and trace elapsed time. The
 * three plain-value methods return 0 or "" and only log their errors. Each call opens and disposes
 * its own connection, and none needs another method to have run first.
 */
using System;
using System.Data;
using System.Data.SqlClient;
using System.Reflection;
using TC.DAL.DataMGT.DTO;
using TC.DAL.Utils;
using System.Text.RegularExpressions;
using System.Linq;

namespace TC.DAL.DataMGT
{
    /// <summary>
    /// Class representing the Business Data Layer Manager for the Mark Book Maintenance
    /// </summary>
    public partial class MarkBookMaintMGR : BaseMGR
    {

        #region Load Maintenance

        /// <summary>
        /// Loads the Course Option Data
        /// </summary>
        public BaseDTO LoadCourseOptionData(int optionID, int courseID)
        {
            // The method name and log name prefix every error and trace message, and `startTimer`
            // is the tick count that `TraceTimeDifference` measures elapsed time from at the end.
            string methodName = StringUtils.ShortenFullNamespace(MethodInfo.GetCurrentMethod().Name);
            string logName = _ClassName + "." + methodName;
            long startTimer = DateTime.Now.Ticks;

            // `Success` is only set true inside the row loop, so a call that returns no rows
            // leaves `result` with its initial values.
            BaseDTO result = new BaseDTO();

            //Check the Connection String Exists
            if (string.IsNullOrEmpty(_ConnectionString))
            {
                // This early return comes before the `try` and before the timing trace, so a
                // missing connection string is reported but never timed or logged.
                result.FriendlyMsg = logName + ": ConnectionString is Missing";
                result.ErrMsg = logName + ": ConnectionString is Missing";
                result.Success = false;
                return result;
            }

            //localise the connectionstring
            string connectionString = _ConnectionString;
            // One multi-purpose select procedure serves several lookups, and the `@DataType` value
            // passed below decides which query it runs.
            string spToUse = _SelectMaintDataSP;

            try
            {
                // No explicit `Open` is needed, because `SqlDataAdapter.Fill` opens a closed
                // connection itself and closes it again afterwards.
                using (SqlConnection coursesel = new SqlConnection(connectionString))
                {
                    // `"MARKBOOKCOURSEOPTION"` selects the course option query, with the option ID
                    // as `@SelectID` and the course ID as `@SelectRef`.
                    SqlParameter dataTypeparam = new SqlParameter("@DataType", "MARKBOOKCOURSEOPTION");
                    SqlParameter selectID = new SqlParameter("@SelectID", optionID);
                    SqlParameter selectRef = new SqlParameter("@SelectRef", courseID);

                    using (SqlCommand dataTypesel = new SqlCommand(spToUse, coursesel))
                    {
                        // `_TimeoutSeconds` bounds the procedure's run time. An expired command
                        // throws into the `catch` below, where the word TIMEOUT in the message
                        // picks the timeout-specific friendly text.
                        dataTypesel.CommandTimeout = _TimeoutSeconds;
                        dataTypesel.CommandType = CommandType.StoredProcedure;

                        dataTypesel.Parameters.Add(dataTypeparam);
                        dataTypesel.Parameters.Add(selectID);
                        dataTypesel.Parameters.Add(selectRef);

                        SqlDataAdapter da = new SqlDataAdapter(dataTypesel);
                        DataSet ds = new DataSet();

                        da.Fill(ds);

                        // Every row is visited and each one overwrites `ResultID`, so the last row
                        // wins. For example, rows with `MarkbookOptionDetailID` 7 and then 9 give
                        // `ResultID` 9. Zero rows leave `Success` and `ResultID` untouched.
                        foreach (DataRow dr in ds.Tables[0].Rows)
                        {
                            result.Success = true;
                            // `Convert.ToInt32` throws on a DBNull value, so a null
                            // `MarkbookOptionDetailID` ends in the `catch` block and is reported
                            // as a SQL error.
                            result.ResultID =  Convert.ToInt32(dr["MarkbookOptionDetailID"]);
                            
                        }//foreach loop
                    }
                }
            }
            catch (Exception ex)
            {
                var errorMsg = "SQL Error from " + logName + " (" + spToUse + "): " + ex.Message;
                // The whole message, including the exception text, is upper-cased before the
                // search, so "Timeout", "timeout" and "TIMEOUT" all match. The friendly text stays
                // short, while `ErrMsg` below keeps the full detail.
                if (errorMsg.ToUpper().Contains("TIMEOUT")) { result.FriendlyMsg = "The SQL Operation Timed out"; } else { result.FriendlyMsg = "A SQL error has occured (" + logName + ")"; }
                // Logs the full exception together with the session and user, so the failure can
                // be traced even though the caller only sees the friendly text.
                Trace.TraceErrorDAL(_SessionId, logName, errorMsg, _ConnectionString, ex, _UserName);
                result.ErrMsg = errorMsg;
                // `ResultCount` is reset to 0 so that a failed call never reports rows.
                result.ResultCount = 0;
                result.Success = false;
            }

            // The timing trace runs for both a successful call and a caught failure, and receives
            // the result so its outcome is recorded with the duration.
            Trace.TraceTimeDifference(_SessionId, logName, result, startTimer, DateTime.Now.Ticks, "");
            return result;

        } //LoadCourseOptionData


        #endregion


        #region Update Maintenance

        /// <summary>
        /// Saves the Course Option Data
        /// </summary>
        public BaseDTO SaveCourseOptionData(int staffId, int courseID, int mainQuestionID, int questionAnswerID, int answerQuestion1ID, int optionSelected1ID, int answerQuestion2ID, int optionSelected2ID)
        {
            // Shares the same logging, timing and connection-string guard pattern as the load
            // method above.
            string methodName = StringUtils.ShortenFullNamespace(MethodInfo.GetCurrentMethod().Name);
            string logName = _ClassName + "." + methodName;
            long startTimer = DateTime.Now.Ticks;

            BaseDTO result = new BaseDTO();

            //Check the Connection String Exists
            if (string.IsNullOrEmpty(_ConnectionString))
            {
                result.FriendlyMsg = logName + ": ConnectionString is Missing";
                result.ErrMsg = logName + ": ConnectionString is Missing";
                result.Success = false;
                return result;
            }

            //localise the connectionstring
            string connectionString = _ConnectionString;
            // Saving uses a dedicated procedure rather than the shared select procedure, and its
            // outcome comes back as a single return code.
            string spToUse = _SaveCourseOptionSP;

            try
            {
                using (SqlConnection saveCon = new SqlConnection(connectionString))
                {
                    // The connection is opened explicitly because `ExecuteScalar`, unlike
                    // `SqlDataAdapter.Fill`, requires an already open connection.
                    saveCon.Open();
                    // Each of the eight method arguments maps one-to-one to a named procedure
                    // parameter. The names here must match the procedure's parameter names
                    // exactly, because they are matched by name.
                    SqlParameter staffIdParam = new SqlParameter("@StaffId", staffId);
                    SqlParameter courseIDParam = new SqlParameter("@CourseID", courseID);
                    SqlParameter mainQuestionIDParam = new SqlParameter("@MainQuestionID", mainQuestionID);
                    SqlParameter questionAnswerIDParam = new SqlParameter("@QuestionAnswerID", questionAnswerID);
                    SqlParameter answerQuestion1IDParam = new SqlParameter("@AnswerQuestion1ID", answerQuestion1ID);
                    SqlParameter optionSelected1IDParam = new SqlParameter("@OptionSelected1ID", optionSelected1ID);
                    SqlParameter answerQuestion2IDParam = new SqlParameter("@AnswerQuestion2ID", answerQuestion2ID);
                    SqlParameter optionSelected2IDParam = new SqlParameter("@OptionSelected2ID", optionSelected2ID);

                    using (SqlCommand saveSel = new SqlCommand(spToUse, saveCon))
                    {
                        saveSel.CommandTimeout = _TimeoutSeconds;
                        saveSel.CommandType = CommandType.StoredProcedure;

                        saveSel.Parameters.Add(staffIdParam);
                        saveSel.Parameters.Add(courseIDParam);
                        saveSel.Parameters.Add(mainQuestionIDParam);
                        saveSel.Parameters.Add(questionAnswerIDParam);
                        saveSel.Parameters.Add(answerQuestion1IDParam);
                        saveSel.Parameters.Add(optionSelected1IDParam);
                        saveSel.Parameters.Add(answerQuestion2IDParam);
                        saveSel.Parameters.Add(optionSelected2IDParam);


                        // `ExecuteScalar` returns the first column of the first row. A DBNull
                        // value there would make `Convert.ToInt32` below throw and fall into the
                        // `catch`.
                        object returnValue = saveSel.ExecuteScalar();
                        // When no row comes back, `returnValue` is null, none of the branches
                        // runs, and `result` keeps its initial values.
                        if (returnValue != null)
                        {
                            int returnID = Convert.ToInt32(returnValue);
                            // Return codes are read as follows. Any value of 0 or above, for
                            // example 0 or 15, counts as success. -2 means the staff ID was not
                            // found. Any other negative value, for example -1, gives the generic
                            // update failure.
                            if (returnID >= 0)
                            {
                                //StaffID Found
                                result.Success = true;

                            }
                            else if (returnID == -2)
                            {
                                //Staff ID Not Found

                                result.ErrMsg = result.FriendlyMsg = string.Format("Staff ID ({0}) not found", staffId);
                                // Both `ErrMsg` and `FriendlyMsg` carry the same text naming the
                                // staff ID, so the caller can show it directly.
                                result.Success = false;

                            }
                            else
                            {
                                //Unknown Error in the SP
                                result.ErrMsg = result.FriendlyMsg = "Markbook Option could Not be Updated";
                                // This branch covers every negative code except -2.
                                result.Success = false;
                            }
                        }



                    }
                }



            }
            catch (Exception ex)
            {
                // Same error handling as the load method: full detail goes to `ErrMsg` and the
                // trace log, and only a short message goes to `FriendlyMsg`.
                var errorMsg = "SQL Error from " + logName + " (" + spToUse + "): " + ex.Message;
                if (errorMsg.ToUpper().Contains("TIMEOUT")) { result.FriendlyMsg = "The SQL Operation Timed out"; } else { result.FriendlyMsg = "A SQL error has occured (" + logName + ")"; }
                Trace.TraceErrorDAL(_SessionId, logName, errorMsg, _ConnectionString, ex, _UserName);
                result.ErrMsg = errorMsg;
                result.ResultCount = 0;
                result.Success = false;
            }




            // Timing is traced on both success and failure paths, but not on the missing
            // connection string return above.
            Trace.TraceTimeDifference(_SessionId, logName, result, startTimer, DateTime.Now.Ticks, "");
            return result;


        }//SaveCourseOptionData



        #endregion

        #region Auto-Complete Maintenance

        /// <summary>
        /// Counts the Number of Course Elements for a  Course records
        /// </summary>
        public int CountCourseElementData(int courseID)
        {
            // Unlike the DTO-returning methods, this one has no connection string check and no DTO
            // to carry errors. Any failure is only logged, and the caller receives 0, the same
            // value as a course with no elements.
            string methodName = StringUtils.ShortenFullNamespace(MethodInfo.GetCurrentMethod().Name);
            string currentLogName = _ClassName + "." + methodName;
            long startTimer = DateTime.Now.Ticks;

            int result = 0;

            //localise the connectionstring
            string connectionString = _ConnectionString;
            string spToUse = _SelectMaintDataSP;

            try
            {
                using (SqlConnection parentSel = new SqlConnection(connectionString))
                {
                    // `"COURSEELEMENTSCOUNT"` takes only `@SelectID`; no `@SelectRef` is sent for
                    // this query.
                    SqlParameter dataTypeparam = new SqlParameter("@DataType", "COURSEELEMENTSCOUNT");
                    SqlParameter selectID = new SqlParameter("@SelectID", courseID);

                    using (SqlCommand dataTypesel = new SqlCommand(spToUse, parentSel))
                    {
                        dataTypesel.CommandTimeout = _TimeoutSeconds;
                        dataTypesel.CommandType = CommandType.StoredProcedure;

                        dataTypesel.Parameters.Add(dataTypeparam);
                        dataTypesel.Parameters.Add(selectID);

                        SqlDataAdapter da = new SqlDataAdapter(dataTypesel);
                        DataSet ds = new DataSet();

                        da.Fill(ds);

                        // Only the first row is read, and `break` stops the loop there. An empty
                        // result set leaves `result` at 0.
                        foreach (DataRow dr in ds.Tables[0].Rows)
                        {
                            //returns a count, set outer
                            result = Convert.ToInt32(dr["ElementCount"]);
                            break;

                        }//foreach loop
                    }
                }
            }
            catch (Exception ex)
            {
                // The message is built only for the trace log, since an int return has no room for
                // error text.
                var errorMsg = "SQL Error from " + currentLogName + " (" + spToUse + "): " + ex.Message;

                Trace.TraceErrorDAL(_SessionId, currentLogName, errorMsg, _ConnectionString, ex, _UserName);


            }
            
            // Returns the count, or 0 when there were no rows or the query failed.
            return result;

        }//CountCourseElementData


        /// <summary>
        /// Returns the `AutoCompleteType` text from the first row for the course. It returns ""
        /// when there are no rows, the value is null, or the query fails; these cases cannot be
        /// told apart by the caller.
        /// </summary>
        public string GetCourseAutoCompleteType(int courseID)
        {
            string methodName = StringUtils.ShortenFullNamespace(MethodInfo.GetCurrentMethod().Name);
            string currentLogName = _ClassName + "." + methodName;
            long startTimer = DateTime.Now.Ticks;
            string result = "";

            //localise the connectionstring
            string connectionString = _ConnectionString;
            string spToUse = _SelectMaintDataSP;

            try
            {
                using (SqlConnection coursesel = new SqlConnection(connectionString))
                {
                    // `"GETAUTOCOMPLETETYPE"` is the selector for this lookup, with the course ID
                    // as `@SelectID`.
                    SqlParameter dataTypeparam = new SqlParameter("@DataType", "GETAUTOCOMPLETETYPE");
                    SqlParameter courseIDparam = new SqlParameter("@SelectID", courseID);

                    using (SqlCommand dataTypesel = new SqlCommand(spToUse, coursesel))
                    {
                        dataTypesel.CommandTimeout = _TimeoutSeconds;
                        dataTypesel.CommandType = CommandType.StoredProcedure;

                        dataTypesel.Parameters.Add(dataTypeparam);
                        dataTypesel.Parameters.Add(courseIDparam);

                        SqlDataAdapter da = new SqlDataAdapter(dataTypesel);
                        DataSet ds = new DataSet();

                        da.Fill(ds);

                        foreach (DataRow dr in ds.Tables[0].Rows)
                        {
                            // `Convert.ToString` turns a DBNull value into an empty string, so a
                            // null column gives "" rather than throwing.
                            result = Convert.ToString(dr["AutoCompleteType"]);
                            break;

                        }//foreach loop
                    }
                }
            }
            catch (Exception ex)
            {
                // The error is only logged; the caller still receives the default "".
                var errorMsg = "SQL Error from " + currentLogName + " (" + spToUse + "): " + ex.Message;

                Trace.TraceErrorDAL(_SessionId, currentLogName, errorMsg, _ConnectionString, ex, _UserName);


            }
            
            return result;

        }//GetCourseAutoCompleteType

        /// <summary>
        /// Returns the `AutoCompleteStatus` text for one element of a course, or "" when there are
        /// no rows, the value is null, or the query fails.
        /// </summary>
        public string GetElementAutoCompleteStatus(int courseID, int elementID)
        {
            string methodName = StringUtils.ShortenFullNamespace(MethodInfo.GetCurrentMethod().Name);
            string currentLogName = _ClassName + "." + methodName;
            long startTimer = DateTime.Now.Ticks;
            string result = "";

            //localise the connectionstring
            string connectionString = _ConnectionString;
            string spToUse = _SelectMaintDataSP;

            try
            {
                using (SqlConnection coursesel = new SqlConnection(connectionString))
                {
                    // `"GETAUTOCOMPLETESTATUS"` takes the course ID as `@SelectID` and the element
                    // ID as `@SelectRef`.
                    SqlParameter dataTypeparam = new SqlParameter("@DataType", "GETAUTOCOMPLETESTATUS");
                    SqlParameter courseIDparam = new SqlParameter("@SelectID", courseID);
                    SqlParameter elementIDparam = new SqlParameter("@SelectRef", elementID);

                    using (SqlCommand dataTypesel = new SqlCommand(spToUse, coursesel))
                    {
                        dataTypesel.CommandTimeout = _TimeoutSeconds;
                        dataTypesel.CommandType = CommandType.StoredProcedure;

                        dataTypesel.Parameters.Add(dataTypeparam);
                        dataTypesel.Parameters.Add(courseIDparam);
                        dataTypesel.Parameters.Add(elementIDparam);

                        SqlDataAdapter da = new SqlDataAdapter(dataTypesel);
                        DataSet ds = new DataSet();

                        da.Fill(ds);

                        foreach (DataRow dr in ds.Tables[0].Rows)
                        {
                            // Only the first row is used; `Convert.ToString` maps DBNull to "",
                            // and `break` skips any further rows.
                            result = Convert.ToString(dr["AutoCompleteStatus"]);
                            break;

                        }//foreach loop
                    }
                }
            }
            catch (Exception ex)
            {
                // Logged only; no status text is returned for a failure.
                var errorMsg = "SQL Error from " + currentLogName + " (" + spToUse + "): " + ex.Message;

                Trace.TraceErrorDAL(_SessionId, currentLogName, errorMsg, _ConnectionString, ex, _UserName);


            }
            
            return result;

        }//GetElementAutoCompleteStatus


        #endregion

        #region Maintenance Element Load

        /// <summary>
        /// Loads the Group Element  Data for the Selected Course
        /// </summary>
        public MarkbookMaintCourseElementListDTO LoadGroupElementData(int courseID, int groupID)
        {
            string methodName = StringUtils.ShortenFullNamespace(MethodInfo.GetCurrentMethod().Name);
            string logName = _ClassName + "." + methodName;
            long startTimer = DateTime.Now.Ticks;

            // `responsedto` collects one element DTO per returned row in `DTOlist`, alongside the
            // success flag, the messages and the row count.
            MarkbookMaintCourseElementListDTO responsedto = new MarkbookMaintCourseElementListDTO();

            //Check the Connection String Exists
            if (string.IsNullOrEmpty(_ConnectionString))
            {
                responsedto.FriendlyMsg = logName + ": ConnectionString is Missing";
                responsedto.ErrMsg = logName + ": ConnectionString is Missing";
                responsedto.Success = false;
                return responsedto;
            }

            //localise the connectionstring
            string connectionString = _ConnectionString;
            string spToUse = _SelectMaintDataSP;

            try
            {
                using (SqlConnection coursesel = new SqlConnection(connectionString))
                {
                    // Only `groupID` is sent, as `@SelectID`; the `courseID` argument is not
                    // passed to the procedure.
                    SqlParameter dataTypeparam = new SqlParameter("@DataType", "GROUPELEMENTS");
                    SqlParameter selectID = new SqlParameter("@SelectID", groupID);

                    using (SqlCommand dataTypesel = new SqlCommand(spToUse, coursesel))
                    {
                        dataTypesel.CommandTimeout = _TimeoutSeconds;
                        dataTypesel.CommandType = CommandType.StoredProcedure;

                        dataTypesel.Parameters.Add(dataTypeparam);
                        dataTypesel.Parameters.Add(selectID);

                        SqlDataAdapter da = new SqlDataAdapter(dataTypesel);
                        DataSet ds = new DataSet();

                        da.Fill(ds);

                        // `ResultCount` is set from the raw row count before mapping. If a row
                        // fails to convert, the `catch` resets it to 0, but rows already added
                        // stay in `DTOlist`.
                        responsedto.ResultCount = ds.Tables[0].Rows.Count;

                        foreach (DataRow dr in ds.Tables[0].Rows)
                        {
                            MarkbookMaintCourseElementDTO newdto = new MarkbookMaintCourseElementDTO();

                            // `ElementID` and `ElementTypeID` are converted without a DBNull
                            // check. A null in either throws and fails the whole load.
                            newdto.ID = Convert.ToInt32(dr["ElementID"]);
                            newdto.ElementTypeID = Convert.ToInt32(dr["ElementTypeID"]);
                            // -1 marks an element with no group element when the column is null.
                            newdto.GroupElementID = -1;
                            if (!Convert.IsDBNull(dr["GroupElementID"])) { newdto.GroupElementID = Convert.ToInt32(dr["GroupElementID"]); }

                            
                            // Each text field defaults to "" and is overwritten only for a
                            // non-null value. Indexing a column that is missing from the result
                            // set throws, so these columns must always be returned.
                            newdto.ElementTypeName = "";
                            if(!Convert.IsDBNull(dr["ElementTypeName"])) { newdto.ElementTypeName = Convert.ToString(dr["ElementTypeName"]); }

                            newdto.ElementAlternativeName = "";
                            if (!Convert.IsDBNull(dr["ElementAlternativeName"])) { newdto.ElementAlternativeName = Convert.ToString(dr["ElementAlternativeName"]); }

                            newdto.ElementCode = "";
                            if (!Convert.IsDBNull(dr["ElementCode"])) { newdto.ElementCode = Convert.ToString(dr["ElementCode"]); }

                            newdto.Description = "";
                            // The `Columns.Contains` guard makes `ElementDescription` optional:
                            // the load still succeeds if the result set has no such column.
                            if ((dr.Table.Columns.Contains("ElementDescription")) && (!Convert.IsDBNull(dr["ElementDescription"]))) { newdto.Description = Convert.ToString(dr["ElementDescription"]); }

                            newdto.RecordStatus = "";
                            if (!Convert.IsDBNull(dr["RecordStatus"])) { newdto.RecordStatus = Convert.ToString(dr["RecordStatus"]); }

                            // A null `OrderBy` becomes 0.
                            newdto.OrderBy = 0;
                            if (!Convert.IsDBNull(dr["OrderBy"])) { newdto.OrderBy = Convert.ToInt32(dr["OrderBy"]); }

                            
                            // A null `StaffID` becomes -1, which the staff name step below treats
                            // as "no staff".
                            newdto.StaffID = -1;
                            if (!Convert.IsDBNull(dr["StaffID"])) { newdto.StaffID = Convert.ToInt32(dr["StaffID"]); }

                            //Get the Staff Name
                            newdto.StaffFullName = "";
                            // The staff name is built only for a positive `StaffID`, so -1 or 0
                            // leave `StaffFullName` as "". The three staff columns are read only
                            // on this path.
                            if (newdto.StaffID > 0)
                            {
                                string StaffForenames = "";
                                string StaffSurname = "";
                                string StaffCode = "";

                                if (!Convert.IsDBNull(dr["StaffForenames"])) { StaffForenames = Convert.ToString(dr["StaffForenames"]); }

                                if (!Convert.IsDBNull(dr["StaffSurname"])) { StaffSurname = Convert.ToString(dr["StaffSurname"]); }

                                if (!Convert.IsDBNull(dr["StaffCode"])) { StaffCode = Convert.ToString(dr["StaffCode"]); }

                                // This produces "Forenames Surname (Code)". For example, forenames
                                // "A", surname "B" and code "C" give "A B (C)". Null parts become
                                // empty, so a missing code gives "A B ()".
                                newdto.StaffFullName = StaffForenames + " " + StaffSurname + " (" + StaffCode + ")";
                            }
                           
                            // When a date is null, `DateSet` and `DateExpected` are left at
                            // whatever value the DTO already holds. Both columns must still exist
                            // in the result set.
                            if (!Convert.IsDBNull(dr["DateSet"])) { newdto.DateSet = Convert.ToDateTime(dr["DateSet"]); }

                            if (!Convert.IsDBNull(dr["DateExpected"])) { newdto.DateExpected = Convert.ToDateTime(dr["DateExpected"]); }

                            // The four resubmission and retake dates are optional columns, guarded
                            // like `ElementDescription`, and are assigned only when present and
                            // non-null.
                            if ((dr.Table.Columns.Contains("ResubmissionLaunch")) && (!Convert.IsDBNull(dr["ResubmissionLaunch"]))) { newdto.ResubmissionLaunch = Convert.ToDateTime(dr["ResubmissionLaunch"]); }
                            
                            if ((dr.Table.Columns.Contains("ResubmissionHandIn")) && (!Convert.IsDBNull(dr["ResubmissionHandIn"]))) { newdto.ResubmissionHandIn = Convert.ToDateTime(dr["ResubmissionHandIn"]); }
                            
                            if ((dr.Table.Columns.Contains("RetakeLaunch")) && (!Convert.IsDBNull(dr["RetakeLaunch"]))) { newdto.RetakeLaunch = Convert.ToDateTime(dr["RetakeLaunch"]); }
                            
                            if ((dr.Table.Columns.Contains("RetakeHandIn")) && (!Convert.IsDBNull(dr["RetakeHandIn"]))) { newdto.RetakeHandIn = Convert.ToDateTime(dr["RetakeHandIn"]); }
                            
                            newdto.DisplayInStudentView = false;
                            // `Convert.ToBoolean` accepts a bit value, a numeric value (non-zero
                            // is true) or the strings "True"/"False". Any other string would throw
                            // into the `catch`.
                            if ((dr.Table.Columns.Contains("DisplayInStudentView")) && (!Convert.IsDBNull(dr["DisplayInStudentView"]))) { newdto.DisplayInStudentView = Convert.ToBoolean(dr["DisplayInStudentView"]); }
                            
                            //Is the Element Active
                            newdto.IsActive = false;
                            // `IsActive` is derived from `RecordStatus` case-insensitively:
                            // "Active" and "ACTIVE" give true, while "Inactive" or a null status
                            // give false.
                            if (!Convert.IsDBNull(dr["RecordStatus"]))
                            {
                                if (Convert.ToString(dr["RecordStatus"]).ToUpper() == "ACTIVE") { newdto.IsActive = true; }
                            }

                            newdto.HasChildren = false;
                            if (!Convert.IsDBNull(dr["HasChildren"]))
                            {
                                // The value must convert to exactly the string "1". An integer 1
                                // gives true and 0 or 2 give false, while a boolean true converts
                                // to "True" and does not match.
                                if (Convert.ToString(dr["HasChildren"]).ToUpper() == "1") { newdto.HasChildren = true; }
                            }

                            newdto.HasActiveChildren = false;
                            if (!Convert.IsDBNull(dr["HasActiveChildren"]))
                            {
                                // Uses the same "1" string test as `HasChildren`, applied to the
                                // active-children flag.
                                if (Convert.ToString(dr["HasActiveChildren"]).ToUpper() == "1") { newdto.HasActiveChildren = true; }
                            }


                            responsedto.DTOlist.Add(newdto);

                        }//foreach loop


                        // `Success` is set only after every row has been mapped. A group with no
                        // elements is still a success, with an empty list and `ResultCount` 0.
                        responsedto.Success = true;
                    }
                }
            }
            catch (Exception ex)
            {
                var errorMsg = "SQL Error from " + logName + " (" + spToUse + "): " + ex.Message;
                // The same timeout test and message split as in the other DTO methods.
                if (errorMsg.ToUpper().Contains("TIMEOUT")) { responsedto.FriendlyMsg = "The SQL Operation Timed out"; } else { responsedto.FriendlyMsg = "A SQL error has occured (" + logName + ")"; }
                Trace.TraceErrorDAL(_SessionId, logName, errorMsg, _ConnectionString, ex, _UserName);
                responsedto.ErrMsg = errorMsg;
                responsedto.ResultCount = 0;
                responsedto.Success = false;
            }

            // Traces elapsed time with the final DTO, whether the load succeeded or failed in the
            // `catch`.
            Trace.TraceTimeDifference(_SessionId, logName, responsedto, startTimer, DateTime.Now.Ticks, "");
            return responsedto;
        }//LoadGroupElementData


        /// <summary>
        /// Loads the Child Group Element  Data for the Selected Group
        /// </summary>
        public MarkbookMaintCourseElementListDTO LoadGroupChildElementData(int parentID, int selectedGroupID)
        {
            string methodName = StringUtils.ShortenFullNamespace(MethodInfo.GetCurrentMethod().Name);
            string logName = _ClassName + "." + methodName;
            long startTimer = DateTime.Now.Ticks;

            // Builds the same list DTO shape as `LoadGroupElementData`, so callers can handle both
            // results alike.
            MarkbookMaintCourseElementListDTO responsedto = new MarkbookMaintCourseElementListDTO();

            //Check the Connection String Exists
            if (string.IsNullOrEmpty(_ConnectionString))
            {
                responsedto.FriendlyMsg = logName + ": ConnectionString is Missing";
                responsedto.ErrMsg = logName + ": ConnectionString is Missing";
                responsedto.Success = false;
                return responsedto;
            }

            //localise the connectionstring
            string connectionString = _ConnectionString;
            string spToUse = _SelectMaintDataSP;

            try
            {
                using (SqlConnection coursesel = new SqlConnection(connectionString))
                {
                    // `"CHILDGROUPELEMENTS"` sends the parent ID as `@SelectID` and the selected
                    // group ID as `@SelectRef`.
                    SqlParameter dataTypeparam = new SqlParameter("@DataType", "CHILDGROUPELEMENTS");
                    SqlParameter selectID = new SqlParameter("@SelectID", parentID);
                    SqlParameter selectIDref = new SqlParameter("@SelectRef", selectedGroupID);

                    using (SqlCommand dataTypesel = new SqlCommand(spToUse, coursesel))
                    {
                        dataTypesel.CommandTimeout = _TimeoutSeconds;
                        dataTypesel.CommandType = CommandType.StoredProcedure;

                        dataTypesel.Parameters.Add(dataTypeparam);
                        dataTypesel.Parameters.Add(selectID);
                        dataTypesel.Parameters.Add(selectIDref);

                        SqlDataAdapter da = new SqlDataAdapter(dataTypesel);
                        DataSet ds = new DataSet();

                        da.Fill(ds);

                        // As in the group load, the row count is recorded before mapping and reset
                        // to 0 by the `catch` if any row fails.
                        responsedto.ResultCount = ds.Tables[0].Rows.Count;

                        foreach (DataRow dr in ds.Tables[0].Rows)
                        {
                            MarkbookMaintCourseElementDTO newdto = new MarkbookMaintCourseElementDTO();

                            // The row mapping matches `LoadGroupElementData`, with the same
                            // required and optional columns and the same -1, 0 and "" defaults.
                            newdto.ID = Convert.ToInt32(dr["ElementID"]);
                            newdto.ElementTypeID = Convert.ToInt32(dr["ElementTypeID"]);
                            newdto.GroupElementID = -1;
                            if (!Convert.IsDBNull(dr["GroupElementID"])) { newdto.GroupElementID = Convert.ToInt32(dr["GroupElementID"]); }


                            newdto.ElementTypeName = "";
                            if (!Convert.IsDBNull(dr["ElementTypeName"])) { newdto.ElementTypeName = Convert.ToString(dr["ElementTypeName"]); }

                            newdto.ElementAlternativeName = "";
                            if (!Convert.IsDBNull(dr["ElementAlternativeName"])) { newdto.ElementAlternativeName = Convert.ToString(dr["ElementAlternativeName"]); }

                            newdto.ElementCode = "";
                            if (!Convert.IsDBNull(dr["ElementCode"])) { newdto.ElementCode = Convert.ToString(dr["ElementCode"]); }

                            newdto.Description = "";
                            if ((dr.Table.Columns.Contains("ElementDescription")) && (!Convert.IsDBNull(dr["ElementDescription"]))) { newdto.Description = Convert.ToString(dr["ElementDescription"]); }

                            newdto.RecordStatus = "";
                            if (!Convert.IsDBNull(dr["RecordStatus"])) { newdto.RecordStatus = Convert.ToString(dr["RecordStatus"]); }

                            newdto.OrderBy = 0;
                            if (!Convert.IsDBNull(dr["OrderBy"])) { newdto.OrderBy = Convert.ToInt32(dr["OrderBy"]); }


                            // No staff full name is built here, so `StaffFullName` keeps the DTO's
                            // own value, and the staff name columns are not required in this
                            // result set.
                            newdto.StaffID = -1;
                            if (!Convert.IsDBNull(dr["StaffID"])) { newdto.StaffID = Convert.ToInt32(dr["StaffID"]); }

                            // Null dates are skipped, leaving the DTO's existing values.
                            if (!Convert.IsDBNull(dr["DateSet"])) { newdto.DateSet = Convert.ToDateTime(dr["DateSet"]); }

                            if (!Convert.IsDBNull(dr["DateExpected"])) { newdto.DateExpected = Convert.ToDateTime(dr["DateExpected"]); }

                            if ((dr.Table.Columns.Contains("ResubmissionLaunch")) && (!Convert.IsDBNull(dr["ResubmissionLaunch"]))) { newdto.ResubmissionLaunch = Convert.ToDateTime(dr["ResubmissionLaunch"]); }

                            if ((dr.Table.Columns.Contains("ResubmissionHandIn")) && (!Convert.IsDBNull(dr["ResubmissionHandIn"]))) { newdto.ResubmissionHandIn = Convert.ToDateTime(dr["ResubmissionHandIn"]); }

                            if ((dr.Table.Columns.Contains("RetakeLaunch")) && (!Convert.IsDBNull(dr["RetakeLaunch"]))) { newdto.RetakeLaunch = Convert.ToDateTime(dr["RetakeLaunch"]); }

                            if ((dr.Table.Columns.Contains("RetakeHandIn")) && (!Convert.IsDBNull(dr["RetakeHandIn"]))) { newdto.RetakeHandIn = Convert.ToDateTime(dr["RetakeHandIn"]); }

                            newdto.DisplayInStudentView = false;
                            if ((dr.Table.Columns.Contains("DisplayInStudentView")) && (!Convert.IsDBNull(dr["DisplayInStudentView"]))) { newdto.DisplayInStudentView = Convert.ToBoolean(dr["DisplayInStudentView"]); }

                            //Is the Element Active
                            newdto.IsActive = false;
                            // Case-insensitive "ACTIVE" check, as in the group load.
                            if (!Convert.IsDBNull(dr["RecordStatus"]))
                            {
                                if (Convert.ToString(dr["RecordStatus"]).ToUpper() == "ACTIVE") { newdto.IsActive = true; }
                            }

                            newdto.HasChildren = false;
                            // `HasChildren` and `HasActiveChildren` use the same exact "1" string
                            // comparison as the group load.
                            if (!Convert.IsDBNull(dr["HasChildren"]))
                            {
                                if (Convert.ToString(dr["HasChildren"]).ToUpper() == "1") { newdto.HasChildren = true; }
                            }

                            newdto.HasActiveChildren = false;
                            if (!Convert.IsDBNull(dr["HasActiveChildren"]))
                            {
                                if (Convert.ToString(dr["HasActiveChildren"]).ToUpper() == "1") { newdto.HasActiveChildren = true; }
                            }

                            responsedto.DTOlist.Add(newdto);

                        }//foreach loop


                        // Reached only when every child row mapped without throwing; an empty
                        // result is still a success.
                        responsedto.Success = true;
                    }
                }
            }
            catch (Exception ex)
            {
                // Errors are handled as in the other DTO methods, with the full message in
                // `ErrMsg` and short text in `FriendlyMsg`.
                var errorMsg = "SQL Error from " + logName + " (" + spToUse + "): " + ex.Message;
                if (errorMsg.ToUpper().Contains("TIMEOUT")) { responsedto.FriendlyMsg = "The SQL Operation Timed out"; } else { responsedto.FriendlyMsg = "A SQL error has occured (" + logName + ")"; }
                Trace.TraceErrorDAL(_SessionId, logName, errorMsg, _ConnectionString, ex, _UserName);
                responsedto.ErrMsg = errorMsg;
                responsedto.ResultCount = 0;
                responsedto.Success = false;
            }

            // Traces elapsed time on both success and caught failure before returning the DTO.
            Trace.TraceTimeDifference(_SessionId, logName, responsedto, startTimer, DateTime.Now.Ticks, "");
            return responsedto;
        }//LoadGroupChildElementData


        #endregion
    }
}
