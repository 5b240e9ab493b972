/*
 * These methods write page-control edits to the database, each through one stored procedure, and
 * report the outcome in a BaseDTO. Every method follows the same sequence: label itself for
 * tracing, seed a failure result, check the connection string and the ids it needs, open a
 * connection, bind parameters, and read one integer return code with ExecuteScalar. That code is
 * mapped to Success, ResultID and messages, and any exception is caught and turned into a failure
 * result. They share the class's connection string, timeout, session and user fields, and the
 * procedure-name fields used as command text.
 */
using System;
using System.Collections.Generic;
using System.Data.SqlClient;
using System.Data;
using TC.DAL.DataMGT.DTO;
using TC.DAL.Utils;
using System.Reflection;

namespace TC.DAL.DataMGT
{
    public partial class ILPMaintMGR : BaseMGR
    {
        /// <summary>
        /// Sends a new control order for a draft page to the reorder procedure. The order is passed
        /// as one string in draftControlIdList, forwarded unchanged. If no draft page id is given,
        /// it is resolved from livePageId.
        /// </summary>
        public BaseDTO ReOrderPageControlData(int userId, int livePageId, int draftPageId, string draftControlIdList)
        {
            // The current method's name, shortened and prefixed with _ClassName, labels every
            // message and trace entry in this method.
            var thisMethodName = StringUtils.ShortenFullNamespace(MethodBase.GetCurrentMethod().Name);
            var callerFuncStack = _ClassName + "." + thisMethodName;

            // Paired with the closing time trace. The early returns below exit before that trace,
            // so only calls that reach the try block are timed.
            var startTicks = DateTime.Now.Ticks;

            // The result starts as a failure with generic messages. It stays that way when the
            // procedure returns no row or an unmapped code.
            BaseDTO result = new BaseDTO() { ErrMsg = callerFuncStack + " could Not be Updated", FriendlyMsg = callerFuncStack + " could Not be Updated", Success = false };

            // Without a connection string nothing can run, so the method returns at once with a
            // message naming the method.
            if (String.IsNullOrEmpty(_ConnectionString))
            {
                result.FriendlyMsg = callerFuncStack + ": ConnectionString is Missing";
                result.ErrMsg = callerFuncStack + ": ConnectionString is Missing";
                result.Success = false;
                return result;
            }

            // Zero or a negative value means the caller has no draft id. GetDraftPageId is asked
            // for one using the live page id.
            if (draftPageId <= 0)
            {
                draftPageId = GetDraftPageId(livePageId);
            }

            // Checked again after the lookup, so a missing draft id fails here instead of being
            // sent to the procedure.
            if (draftPageId <= 0) {
                result.FriendlyMsg = result.ErrMsg = "Draft Page ID is Missing";
                result.Success = false;
                return result;
            }

            // Assigned before the try so the catch block can include the procedure name in its
            // error text.
            string queryString = _ReOrderControlSP;
            try
            {
                // The using block closes the connection on every path, including when
                // ExecuteScalar throws.
                using (SqlConnection conn = new SqlConnection(this._ConnectionString))
                {
                    conn.Open();

                    SqlParameter paramUserId = new SqlParameter("@UserId", userId);
                    SqlParameter paramDraftPageId = new SqlParameter("@DraftPageId", draftPageId);
                    SqlParameter paramDraftControlIdList = new SqlParameter("@DraftPageControlIdList", draftControlIdList);

                    using (SqlCommand cmd = new SqlCommand(queryString, conn))
                    {
                        // The command timeout comes from the shared _TimeoutSeconds field. An
                        // expired timeout surfaces as an exception handled by the catch below.
                        cmd.CommandTimeout = _TimeoutSeconds;
                        cmd.CommandType = CommandType.StoredProcedure;

                        cmd.Parameters.Add(paramUserId);
                        cmd.Parameters.Add(paramDraftPageId);
                        cmd.Parameters.Add(paramDraftControlIdList);

                        // ExecuteScalar returns the first column of the first row, or null if the
                        // procedure returns no rows.
                        var resultObj = cmd.ExecuteScalar();

                        // A null scalar skips the mapping, leaving the seeded failure result.
                        if (resultObj != null)
                        {
                            // Unboxing needs the scalar to be a SQL int. Any other type raises an
                            // exception, which the catch below turns into a failure result.
                            var retVal = (int)resultObj;

                            // Return codes: 0 means nothing changed, a positive value is success
                            // and becomes ResultID, and -1 means the user id was not found. For
                            // example, a scalar of 17 gives Success true and ResultID 17.
                            if (retVal == 0)
                            {
                                result.ErrMsg = result.FriendlyMsg = "No changes to Save";
                                result.Success = false;
                            }
                            else if (retVal > 0)
                            {
                                result.Success = true;
                                result.ResultID = retVal;
                            }
                            else if (retVal == -1)
                            {
                                result.ErrMsg = result.FriendlyMsg = "UserId not found";
                                result.Success = false;
                            }
                            else
                            {
                                // Negative codes other than -1 keep the seeded "could Not be
                                // Updated" messages.
                                result.Success = false;
                            }
                        }
                    }
                }
            }
            catch (Exception e1)
            {
                // The message joins the method label, the procedure name and the exception text,
                // for example "SQL Error from ILPMaintMGR.ReOrderPageControlData (procName):
                // Timeout expired".
                string errMsg = "SQL Error from " + callerFuncStack + " (" + queryString + "): " + e1.Message;

                // The match ignores case, so any casing of "timeout" in the composed message picks
                // the timeout wording.
                if (errMsg.ToUpper().Contains("TIMEOUT"))
                {
                    result.FriendlyMsg = "The SQL Operation Timed out";
                }
                else
                {
                    result.FriendlyMsg = "An error occured Saving ILP Page Control data";
                }

                // The full technical message and the exception go to the error trace, together
                // with the session and user fields, before being stored on the result.
                Trace.TraceErrorDAL(this._SessionId, callerFuncStack, errMsg, this._ConnectionString, e1, this._UserName);

                result.ErrMsg = errMsg;
                // ResultCount is zeroed so callers do not read a count from a failed call.
                result.ResultCount = 0;
                result.Success = false;
            }

            // Runs after both the success path and the catch, recording the elapsed time from
            // startTicks together with the final result.
            Trace.TraceTimeDifference(this._SessionId, callerFuncStack, result, startTicks, DateTime.Now.Ticks, "");

            return result;
        }

        public BaseDTO DeletePageControlData(int userId, int livePageId, int draftPageId, int pageControlId)
        {
            var thisMethodName = StringUtils.ShortenFullNamespace(MethodBase.GetCurrentMethod().Name);
            var callerFuncStack = _ClassName + "." + thisMethodName;

            var startTicks = DateTime.Now.Ticks;

            BaseDTO result = new BaseDTO() { ErrMsg = callerFuncStack + " could Not be Updated", FriendlyMsg = callerFuncStack + " could Not be Updated", Success = false };

            if (String.IsNullOrEmpty(_ConnectionString))
            {
                result.FriendlyMsg = callerFuncStack + ": ConnectionString is Missing";
                result.ErrMsg = callerFuncStack + ": ConnectionString is Missing";
                result.Success = false;
                return result;
            }

            if (draftPageId <= 0)
            {
                // Same fallback as in the reorder method. A live page id with no draft also ends
                // in the "Draft Page ID is Missing" return below.
                draftPageId = GetDraftPageId(livePageId);
            }

            if (draftPageId <= 0)
            {
                result.FriendlyMsg = result.ErrMsg = "Draft Page ID is Missing";
                result.Success = false;
                return result;
            }

            // The delete goes through the same update procedure as other control edits, so the
            // full parameter set is sent even though only the ids matter here.
            string queryString = _UpdateControlSP;
            try
            {
                using (SqlConnection conn = new SqlConnection(this._ConnectionString))
                {
                    conn.Open();

                    // The operation type tells the procedure to delete rather than save.
                    SqlParameter paramOpType = new SqlParameter("@OpType", "DELETE");
                    SqlParameter paramUserId = new SqlParameter("@UserId", userId);
                    SqlParameter paramDraftPageId = new SqlParameter("@DraftPageId", draftPageId);
                    SqlParameter paramLivePageId = new SqlParameter("@LivePageId", livePageId);
                    SqlParameter paramDraftPageControlId = new SqlParameter("@DraftPageControlId", pageControlId);
                    // The values from here to @OrderBy (-1, "Dummy", false) are fixed fillers for
                    // a delete. They do not come from the caller.
                    SqlParameter paramControlKindId = new SqlParameter("@ControlKindId", -1);
                    SqlParameter paramControlName = new SqlParameter("@ControlName", "Dummy");
                    SqlParameter paramControlLabel = new SqlParameter("@ControlLabel", "Dummy");
                    SqlParameter paramControlHelpText = new SqlParameter("@ControlHelpText", "Dummy");
                    SqlParameter paramControlPlaceholder = new SqlParameter("@ControlPlaceholder", "Dummy");
                    SqlParameter paramIsRequired = new SqlParameter("@IsRequired", false);
                    SqlParameter paramIsVisible = new SqlParameter("@IsVisible", false);
                    SqlParameter paramOrderBy = new SqlParameter("@OrderBy", -1);

                    using (SqlCommand cmd = new SqlCommand(queryString, conn))
                    {
                        cmd.CommandTimeout = _TimeoutSeconds;
                        cmd.CommandType = CommandType.StoredProcedure;

                        cmd.Parameters.Add(paramOpType);
                        cmd.Parameters.Add(paramUserId);
                        cmd.Parameters.Add(paramDraftPageId);
                        cmd.Parameters.Add(paramLivePageId);
                        cmd.Parameters.Add(paramDraftPageControlId);
                        cmd.Parameters.Add(paramControlKindId);
                        cmd.Parameters.Add(paramControlName);
                        cmd.Parameters.Add(paramControlLabel);
                        cmd.Parameters.Add(paramControlHelpText);
                        cmd.Parameters.Add(paramControlPlaceholder);
                        cmd.Parameters.Add(paramIsRequired);
                        cmd.Parameters.Add(paramIsVisible);
                        cmd.Parameters.Add(paramOrderBy);

                        // The scalar is read and mapped the same way as in the reorder method.
                        var resultObj = cmd.ExecuteScalar();

                        if (resultObj != null)
                        {
                            var retVal = (int)resultObj;

                            // Zero is reported as "No changes to Save", which for a delete means
                            // nothing was removed.
                            if (retVal == 0)
                            {
                                result.ErrMsg = result.FriendlyMsg = "No changes to Save";
                                result.Success = false;
                            }
                            else if (retVal > 0)
                            {
                                // A positive code counts as a successful delete and is stored in
                                // ResultID.
                                result.Success = true;
                                result.ResultID = retVal;
                            }
                            else {
                                // All negative codes, including -1, land here with the seeded
                                // messages. This method has no separate user-not-found text.
                                result.Success = false;
                            }
                        }
                    }
                }
            }
            catch (Exception e1)
            {
                string errMsg = "SQL Error from " + callerFuncStack + " (" + queryString + "): " + e1.Message;

                if (errMsg.ToUpper().Contains("TIMEOUT"))
                {
                    result.FriendlyMsg = "The SQL Operation Timed out";
                }
                else
                {
                    // The non-timeout message names the delete so callers can tell it apart from
                    // save failures.
                    result.FriendlyMsg = "An error occured Deleting ILP Page Control";
                }

                Trace.TraceErrorDAL(this._SessionId, callerFuncStack, errMsg, this._ConnectionString, e1, this._UserName);

                result.ErrMsg = errMsg;
                result.ResultCount = 0;
                result.Success = false;
            }

            Trace.TraceTimeDifference(this._SessionId, callerFuncStack, result, startTicks, DateTime.Now.Ticks, "");

            return result;
        }

        /// <summary>
        /// Saves the label, visibility and required flag of one fixed page control. The caller's
        /// opType is sent to the procedure unchanged, so the caller chooses the operation.
        /// </summary>
        public BaseDTO SaveFixedPageControlData(string opType, int userId, int pageId, int pageControlId, string controlLabel, bool isVisible, bool isRequired)
        {
            var thisMethodName = StringUtils.ShortenFullNamespace(MethodBase.GetCurrentMethod().Name);
            var callerFuncStack = _ClassName + "." + thisMethodName;

            var startTicks = DateTime.Now.Ticks;

            BaseDTO result = new BaseDTO() { ErrMsg = callerFuncStack + " could Not be Updated", FriendlyMsg = callerFuncStack + " could Not be Updated", Success = false };

            if (String.IsNullOrEmpty(_ConnectionString))
            {
                result.FriendlyMsg = callerFuncStack + ": ConnectionString is Missing";
                result.ErrMsg = callerFuncStack + ": ConnectionString is Missing";
                result.Success = false;
                return result;
            }

            // pageId must be positive to pass this check, but only pageControlId and the field
            // values are bound as parameters below.
            if (pageId <= 0)
            {
                result.FriendlyMsg = result.ErrMsg = "Fixed Page Id is Missing";
                result.Success = false;
                return result;
            }

            // A missing control id returns early, because the procedure identifies the row by
            // @FixedPageControlId.
            if (pageControlId <= 0)
            {
                result.FriendlyMsg = result.ErrMsg = "Fixed Page Control Id is Missing";
                result.Success = false;
                return result;
            }

            string queryString = _UpdateFixedPageControlSP;
            try
            {
                using (SqlConnection conn = new SqlConnection(this._ConnectionString))
                {
                    conn.Open();

                    // opType is not checked here. Any string, including null or empty, reaches the
                    // procedure as given.
                    SqlParameter paramOpType = new SqlParameter("@OpType", opType);
                    SqlParameter paramUserId = new SqlParameter("@UserId", userId);
                    SqlParameter paramFixedPageControlId = new SqlParameter("@FixedPageControlId", pageControlId);
                    SqlParameter paramControlLabel = new SqlParameter("@ControlLabel", controlLabel);
                    SqlParameter paramIsVisible = new SqlParameter("@IsVisible", isVisible);
                    SqlParameter paramIsRequired = new SqlParameter("@IsRequired", isRequired);

                    using (SqlCommand cmd = new SqlCommand(queryString, conn))
                    {
                        cmd.CommandTimeout = _TimeoutSeconds;
                        cmd.CommandType = CommandType.StoredProcedure;

                        cmd.Parameters.Add(paramOpType);
                        cmd.Parameters.Add(paramUserId);
                        cmd.Parameters.Add(paramFixedPageControlId);
                        cmd.Parameters.Add(paramControlLabel);
                        cmd.Parameters.Add(paramIsVisible);
                        cmd.Parameters.Add(paramIsRequired);

                        var resultObj = cmd.ExecuteScalar();

                        if (resultObj != null)
                        {
                            var retVal = (int)resultObj;

                            // The mapping is the same as for deletes: 0 means no change, a
                            // positive code is success with ResultID, and any negative code keeps
                            // the seeded failure.
                            if (retVal == 0)
                            {
                                result.ErrMsg = result.FriendlyMsg = "No changes to Save";
                                result.Success = false;
                            }
                            else if (retVal > 0)
                            {
                                result.Success = true;
                                result.ResultID = retVal;
                            }
                            else
                            {
                                result.Success = false;
                            }
                        }
                    }
                }
            }
            catch (Exception e1)
            {
                string errMsg = "SQL Error from " + callerFuncStack + " (" + queryString + "): " + e1.Message;

                if (errMsg.ToUpper().Contains("TIMEOUT"))
                {
                    result.FriendlyMsg = "The SQL Operation Timed out";
                }
                else
                {
                    // The non-timeout wording matches the reorder method, so callers see the same
                    // text for both kinds of save failure.
                    result.FriendlyMsg = "An error occured Saving ILP Page Control data";
                }

                Trace.TraceErrorDAL(this._SessionId, callerFuncStack, errMsg, this._ConnectionString, e1, this._UserName);

                result.ErrMsg = errMsg;
                result.ResultCount = 0;
                result.Success = false;
            }

            Trace.TraceTimeDifference(this._SessionId, callerFuncStack, result, startTicks, DateTime.Now.Ticks, "");

            return result;
        }

        /// <summary>
        /// Saves one lookup entry (name, visibility, order) under a fixed page control through the
        /// lookup-update procedure, using the operation named by opType.
        /// </summary>
        public BaseDTO SaveFixedPageControlLookupData(string opType, int userId, int controlId, int lookupId, string lookupName, bool isVisible, int orderBy)
        {
            var thisMethodName = StringUtils.ShortenFullNamespace(MethodBase.GetCurrentMethod().Name);
            var callerFuncStack = _ClassName + "." + thisMethodName;

            var startTicks = DateTime.Now.Ticks;

            BaseDTO result = new BaseDTO() { ErrMsg = callerFuncStack + " could Not be Updated", FriendlyMsg = callerFuncStack + " could Not be Updated", Success = false };

            if (String.IsNullOrEmpty(_ConnectionString))
            {
                result.FriendlyMsg = callerFuncStack + ": ConnectionString is Missing";
                result.ErrMsg = callerFuncStack + ": ConnectionString is Missing";
                result.Success = false;
                return result;
            }

            // No id checks are made before the call. controlId and lookupId are passed as given,
            // and the procedure decides what they mean.
            string queryString = _UpdateFixedPageControlLookupSP;
            try
            {
                using (SqlConnection conn = new SqlConnection(this._ConnectionString))
                {
                    conn.Open();

                    SqlParameter paramOpType = new SqlParameter("@OpType", opType);
                    SqlParameter paramUserId = new SqlParameter("@UserId", userId);
                    SqlParameter paramFixedPageControlId = new SqlParameter("@FixedPageControlId", controlId);
                    SqlParameter paramLookupId = new SqlParameter("@LookupId", lookupId);
                    SqlParameter paramLookupName = new SqlParameter("@LookupName", lookupName);
                    SqlParameter paramIsVisible = new SqlParameter("@IsVisible", isVisible);
                    // orderBy is sent as the caller supplied it. This method does not renumber
                    // entries.
                    SqlParameter paramOrderBy = new SqlParameter("@OrderBy", orderBy);

                    using (SqlCommand cmd = new SqlCommand(queryString, conn))
                    {
                        cmd.CommandTimeout = _TimeoutSeconds;
                        cmd.CommandType = CommandType.StoredProcedure;

                        cmd.Parameters.Add(paramOpType);
                        cmd.Parameters.Add(paramUserId);
                        cmd.Parameters.Add(paramFixedPageControlId);
                        cmd.Parameters.Add(paramLookupId);
                        cmd.Parameters.Add(paramLookupName);
                        cmd.Parameters.Add(paramIsVisible);
                        cmd.Parameters.Add(paramOrderBy);

                        var resultObj = cmd.ExecuteScalar();

                        if (resultObj != null)
                        {
                            var retVal = (int)resultObj;

                            // The usual mapping applies: 0 means no change, a positive code is
                            // success with ResultID, and negatives keep the seeded failure.
                            if (retVal == 0)
                            {
                                result.ErrMsg = result.FriendlyMsg = "No changes to Save";
                                result.Success = false;
                            }
                            else if (retVal > 0)
                            {
                                result.Success = true;
                                result.ResultID = retVal;
                            }
                            else
                            {
                                result.Success = false;
                            }
                        }
                    }
                }
            }
            catch (Exception e1)
            {
                string errMsg = "SQL Error from " + callerFuncStack + " (" + queryString + "): " + e1.Message;

                if (errMsg.ToUpper().Contains("TIMEOUT"))
                {
                    result.FriendlyMsg = "The SQL Operation Timed out";
                }
                else if (errMsg.ToUpper().Contains("VIOLATION OF UNIQUE KEY CONSTRAINT"))
                {
                    result.FriendlyMsg = "The Lookup Name '" + lookupName + "' already exists";
                }
                else
                {
                    // Errors that are neither timeouts nor duplicate names get a generic
                    // lookup-save message, while ErrMsg keeps the full detail.
                    result.FriendlyMsg = "An error occured Saving ILP Page Control Lookup data";
                }

                Trace.TraceErrorDAL(this._SessionId, callerFuncStack, errMsg, this._ConnectionString, e1, this._UserName);

                result.ErrMsg = errMsg;
                result.ResultCount = 0;
                result.Success = false;
            }

            Trace.TraceTimeDifference(this._SessionId, callerFuncStack, result, startTicks, DateTime.Now.Ticks, "");

            return result;
        }

        public BaseDTO DeleteFixedPageControlLookupItem(int userId, int lookupId)
        {
            var thisMethodName = StringUtils.ShortenFullNamespace(MethodBase.GetCurrentMethod().Name);
            var callerFuncStack = _ClassName + "." + thisMethodName;

            var startTicks = DateTime.Now.Ticks;

            // Unlike the other methods, the result is not seeded with failure messages, so a null
            // scalar returns a BaseDTO with its default values.
            BaseDTO result = new BaseDTO();

            if (String.IsNullOrEmpty(_ConnectionString))
            {
                result.FriendlyMsg = callerFuncStack + ": ConnectionString is Missing";
                result.ErrMsg = callerFuncStack + ": ConnectionString is Missing";
                result.Success = false;
                return result;
            }

            // The save and delete paths share this procedure name, and @OpType chooses the action.
            string queryString = _UpdateFixedPageControlLookupSP;
            try
            {
                using (SqlConnection conn = new SqlConnection(this._ConnectionString))
                {
                    conn.Open();

                    SqlParameter paramOpType = new SqlParameter("@OpType", "DELETE");
                    SqlParameter paramUserId = new SqlParameter("@UserId", userId);
                    // -1 for the control id, empty strings, and 1 for visibility and order are
                    // fixed fillers. Only @OpType, @UserId and @LookupId come from the caller.
                    SqlParameter paramFixedPageControlId = new SqlParameter("@FixedPageControlId", -1);
                    SqlParameter paramLookupId = new SqlParameter("@LookupId", lookupId);
                    // This call also binds @LookupGrade, which the save method above does not
                    // send.
                    SqlParameter paramLookupGrade = new SqlParameter("@LookupGrade", ""); 
                    SqlParameter paramLookupName = new SqlParameter("@LookupName", "");
                    SqlParameter paramIsVisible = new SqlParameter("@IsVisible", 1); 
                    SqlParameter paramOrderBy = new SqlParameter("@OrderBy", 1);

                    using (SqlCommand cmd = new SqlCommand(queryString, conn))
                    {
                        cmd.CommandTimeout = _TimeoutSeconds;
                        cmd.CommandType = CommandType.StoredProcedure;

                        cmd.Parameters.Add(paramOpType);
                        cmd.Parameters.Add(paramUserId);
                        cmd.Parameters.Add(paramFixedPageControlId);
                        cmd.Parameters.Add(paramLookupId);
                        cmd.Parameters.Add(paramLookupGrade);
                        cmd.Parameters.Add(paramLookupName);
                        cmd.Parameters.Add(paramIsVisible);
                        cmd.Parameters.Add(paramOrderBy);

                        var resultObj = cmd.ExecuteScalar();

                        if (resultObj != null)
                        {
                            // Convert.ToInt32 accepts any numeric scalar type, not just a boxed
                            // int as the other methods' casts require.
                            var retVal = Convert.ToInt32(resultObj);

                            // Here 0 means the lookup id was not found, not "no changes".
                            if (retVal == 0)
                            {
                                result.Success = false;
                                result.ErrMsg = result.FriendlyMsg = "Lookup ID not found";
                            } else if (retVal > 0) {
                                // A positive code means the delete succeeded. ResultID is not set
                                // on this path.
                                result.Success = true;
                            }
                            else if (retVal == -1)
                            {
                                result.Success = false;
                                // The message includes the caller's id, for example "User ID (42)
                                // not found" for userId 42.
                                result.ErrMsg = result.FriendlyMsg = string.Format("User ID ({0}) not found", userId);
                            }
                            else
                            {
                                result.Success = false;
                                // Any other negative code gets its own delete-specific message
                                // instead of a seeded default.
                                result.ErrMsg = result.FriendlyMsg = "ILP Control Lookup Item could Not be Deleted";
                            }
                        }
                    }
                }
            }
            catch (Exception e1)
            {
                string errMsg = "SQL Error from " + callerFuncStack + " (" + queryString + "): " + e1.Message;

                if (errMsg.ToUpper().Contains("TIMEOUT"))
                {
                    result.FriendlyMsg = "The SQL Operation Timed out";
                }
                else
                {
                    // The generic SQL message names the method label, since this method has no
                    // seeded text to fall back on.
                    result.FriendlyMsg = "A SQL error has occured (" + callerFuncStack + ")";
                }

                Trace.TraceErrorDAL(this._SessionId, callerFuncStack, errMsg, this._ConnectionString, e1, this._UserName);

                result.ErrMsg = errMsg;
                result.ResultCount = 0;
                result.Success = false;
            }

            Trace.TraceTimeDifference(this._SessionId, callerFuncStack, result, startTicks, DateTime.Now.Ticks, "");

            return result;
        }

        /// <summary>
        /// Replaces the option list of one draft page control. The options are flattened into a
        /// single delimited string and passed to the control-options procedure in one call.
        /// </summary>
        public BaseDTO SavePageControlOptionData(int userId, int livePageId, int draftPageId, int draftPageControlId, 
            List<ILPMaintPageControlOptionDTO> pageControlOptions)
        {
            var thisMethodName = StringUtils.ShortenFullNamespace(MethodBase.GetCurrentMethod().Name);
            var callerFuncStack = _ClassName + "." + thisMethodName;

            var startTicks = DateTime.Now.Ticks;

            BaseDTO result = new BaseDTO() { ErrMsg = callerFuncStack + " could Not be Updated", FriendlyMsg = callerFuncStack + " could Not be Updated", Success = false };

            if (String.IsNullOrEmpty(_ConnectionString))
            {
                result.FriendlyMsg = callerFuncStack + ": ConnectionString is Missing";
                result.ErrMsg = callerFuncStack + ": ConnectionString is Missing";
                result.Success = false;
                return result;
            }

            // Only the control id is checked. livePageId and draftPageId are neither validated nor
            // bound as parameters.
            if (draftPageControlId <= 0)
            {
                result.FriendlyMsg = result.ErrMsg = "Draft Page Control ID is Missing";
                result.Success = false;
                return result;
            }

            // Build up PageControlOptionList. Format:  Id=1,Value=1,Text=Written Test,IsActive=False,OrderBy=1; ... ;
            var pageControlOptionList = "";
            // Order numbers come from each option's position in the list, starting at 1, not from
            // any value on the DTO.
            var orderBy = 0;
            // pageControlOptions must not be null. This loop runs before the try, so a null list
            // throws to the caller instead of becoming a failure result. An empty list sends an
            // empty string.
            foreach(var pageControlOption in pageControlOptions)
            {
                orderBy++;
                // Each option adds "key=value" pairs joined by commas and ends with a semicolon.
                // Two options give
                // "Id=5,Value=A,Text=Alpha,IsActive=True,OrderBy=1;Id=9,Value=B,Text=Beta,IsActive=False,OrderBy=2;".
                pageControlOptionList += "Id=" + pageControlOption.Id.ToString();
                pageControlOptionList += ",Value=" + pageControlOption.Value;
                pageControlOptionList += ",Text=" + pageControlOption.Text;
                // bool.ToString writes "True" or "False" with a capital first letter.
                pageControlOptionList += ",IsActive=" + pageControlOption.IsActive.ToString();
                pageControlOptionList += ",OrderBy=" + orderBy.ToString();
                pageControlOptionList += ";";
            }

            string queryString = _UpdateControlOptionsSP;
            try
            {
                using (SqlConnection conn = new SqlConnection(this._ConnectionString))
                {
                    conn.Open();

                    SqlParameter paramUserId = new SqlParameter("@UserId", userId);
                    SqlParameter paramDraftPageControlId = new SqlParameter("@DraftPageControlId", draftPageControlId);
                    SqlParameter paramPageControlOptionList = new SqlParameter("@PageControlOptionList", pageControlOptionList);

                    using (SqlCommand cmd = new SqlCommand(queryString, conn))
                    {
                        cmd.CommandTimeout = _TimeoutSeconds;
                        cmd.CommandType = CommandType.StoredProcedure;

                        cmd.Parameters.Add(paramUserId);
                        cmd.Parameters.Add(paramDraftPageControlId);
                        cmd.Parameters.Add(paramPageControlOptionList);

                        var resultObj = cmd.ExecuteScalar();

                        if (resultObj != null)
                        {
                            var retVal = (int)resultObj;

                            // Unlike the single-row methods, a return code of 0 counts as success
                            // here, and ResultID is set to 0.
                            if (retVal == 0)
                            {
                                result.Success = true;
                                result.ResultID = retVal;
                            }
                            else if (retVal > 0)
                            {
                                result.Success = true;
                                result.ResultID = retVal;
                            }
                            else if (retVal == -1)
                            {
                                // -1 means the user id was not found.
                                result.ErrMsg = result.FriendlyMsg = "UserID Not Found";
                                result.Success = false;
                            }
                            else if (retVal == -2)
                            {
                                // -2 means the draft page control id was not found by the
                                // procedure.
                                result.ErrMsg = result.FriendlyMsg = "PageControlId Not Found";
                                result.Success = false;
                            }
                            else
                            {
                                // Codes below -2 keep the seeded messages.
                                result.Success = false;
                            }
                        }
                    }
                }
            }
            catch (Exception e1)
            {
                string errMsg = "SQL Error from " + callerFuncStack + " (" + queryString + "): " + e1.Message;

                if (errMsg.ToUpper().Contains("TIMEOUT"))
                {
                    result.FriendlyMsg = "The SQL Operation Timed out";
                }
                else
                {
                    result.FriendlyMsg = "An error occured Saving ILP Page Control Option data";
                }

                Trace.TraceErrorDAL(this._SessionId, callerFuncStack, errMsg, this._ConnectionString, e1, this._UserName);

                result.ErrMsg = errMsg;
                result.ResultCount = 0;
                result.Success = false;
            }

            Trace.TraceTimeDifference(this._SessionId, callerFuncStack, result, startTicks, DateTime.Now.Ticks, "");

            return result;
        }

        /// <summary>
        /// Saves one column definition of a draft page control. It builds the same kind of
        /// delimited string as the options method, but with a single entry, and sends it with the
        /// operation type "INSERT_UPDATE_COLUMN".
        /// </summary>
        public BaseDTO SavePageControlColumnData(int userId, int draftPageControlId,
            ILPMaintPageControlColumnDTO pageControlColumn)
        {
            var thisMethodName = StringUtils.ShortenFullNamespace(MethodBase.GetCurrentMethod().Name);
            var callerFuncStack = _ClassName + "." + thisMethodName;

            var startTicks = DateTime.Now.Ticks;

            BaseDTO result = new BaseDTO() { ErrMsg = callerFuncStack + " could Not be Updated", FriendlyMsg = callerFuncStack + " could Not be Updated", Success = false };

            if (String.IsNullOrEmpty(_ConnectionString))
            {
                result.FriendlyMsg = callerFuncStack + ": ConnectionString is Missing";
                result.ErrMsg = callerFuncStack + ": ConnectionString is Missing";
                result.Success = false;
                return result;
            }

            // The control id must be positive. pageControlColumn must not be null, because it is
            // read before the try and a null value would throw to the caller.
            if (draftPageControlId <= 0)
            {
                result.ErrMsg = result.FriendlyMsg = "Draft Page Control ID is Missing";
                result.Success = false;
                return result;
            }

            // Build up PageControlColumnList. Format:  Id=1,ControlKindId=1,SystemName=Fake Column,Label=Fake Header,Length=35,
            //  WidthPx=70,IsRequired=true,IsVisible=true,OrderBy=2,ControlDataSourceId=1; ... ;
            var pageControlColumnList = "";
            // orderBy is incremented once, so the column entry is always sent with OrderBy=1.
            var orderBy = 0;
            orderBy++;
            // A null Length or WidthPx becomes an empty value, giving "Length=" or "WidthPx=" in
            // the string. A value of 35 gives "Length=35".
            var length = pageControlColumn.Length?.ToString() ?? string.Empty;   // An empty string results in Null when Converted to int
            var widthPx = pageControlColumn.WidthPx?.ToString() ?? string.Empty;   // An empty string results in Null when Converted to int
            // With Id 3, kind 1, name "Col", label "Head", Length 35, no width, both flags true
            // and data source 2, the string is
            // "Id=3,ControlKindId=1,SystemName=Col,Label=Head,Length=35,WidthPx=,IsRequired=True,IsVisible=True,OrderBy=1,ControlDataSourceId=2;".
            pageControlColumnList += "Id=" + pageControlColumn.Id.ToString();
            pageControlColumnList += ",ControlKindId=" + pageControlColumn.ControlKindId.ToString();
            pageControlColumnList += ",SystemName=" + pageControlColumn.SystemName;
            pageControlColumnList += ",Label=" + pageControlColumn.Label;
            pageControlColumnList += ",Length=" + length;
            pageControlColumnList += ",WidthPx=" + widthPx;
            pageControlColumnList += ",IsRequired=" + pageControlColumn.IsRequired.ToString();
            // The IsVisible key is filled from the DTO's IsActive property.
            pageControlColumnList += ",IsVisible=" + pageControlColumn.IsActive.ToString();
            pageControlColumnList += ",OrderBy=" + orderBy.ToString();
            pageControlColumnList += ",ControlDataSourceId=" + pageControlColumn.ControlDataSourceId.ToString();
            pageControlColumnList += ";";

            string queryString = _UpdateControlColumnsSP;
            // The operation type is fixed, so this method can only insert or update a column
            // through the procedure.
            string opType = "INSERT_UPDATE_COLUMN";
            try
            {
                using (SqlConnection conn = new SqlConnection(this._ConnectionString))
                {
                    conn.Open();

                    SqlParameter paramOpType = new SqlParameter("@OpType", opType);
                    SqlParameter paramUserId = new SqlParameter("@UserId", userId);
                    SqlParameter paramDraftPageControlId = new SqlParameter("@DraftPageControlId", draftPageControlId);
                    SqlParameter paramPageControlColumnList = new SqlParameter("@PageControlColumnList", pageControlColumnList);

                    using (SqlCommand cmd = new SqlCommand(queryString, conn))
                    {
                        cmd.CommandTimeout = _TimeoutSeconds;
                        cmd.CommandType = CommandType.StoredProcedure;

                        cmd.Parameters.Add(paramOpType);
                        cmd.Parameters.Add(paramUserId);
                        cmd.Parameters.Add(paramDraftPageControlId);
                        cmd.Parameters.Add(paramPageControlColumnList);

                        var resultObj = cmd.ExecuteScalar();

                        if (resultObj != null)
                        {
                            var retVal = (int)resultObj;

                            // As in the options method, 0 is treated as success, and the code
                            // becomes ResultID.
                            if (retVal == 0)
                            {
                                result.Success = true;
                                result.ResultID = retVal;
                            }
                            else if (retVal > 0)
                            {
                                result.Success = true;
                                result.ResultID = retVal;
                            }
                            else if (retVal == -1)
                            {
                                result.ErrMsg = result.FriendlyMsg = "UserID Not Found";
                                result.Success = false;
                            }
                            else if (retVal == -2)
                            {
                                // -2 means the procedure did not find the draft page control.
                                result.ErrMsg = result.FriendlyMsg = "PageControlId Not Found";
                                result.Success = false;
                            }
                            else
                            {
                                // Codes below -2 fall back to the seeded messages.
                                result.Success = false;
                            }
                        }
                    }
                }
            }
            catch (Exception e1)
            {
                string errMsg = "SQL Error from " + callerFuncStack + " (" + queryString + "): " + e1.Message;

                if (errMsg.ToUpper().Contains("TIMEOUT"))
                {
                    result.FriendlyMsg = "The SQL Operation Timed out";
                }
                else
                {
                    // The non-timeout message names column data, which sets it apart from the
                    // option and control save failures.
                    result.FriendlyMsg = "An error occured Saving ILP Page Control Column data";
                }

                Trace.TraceErrorDAL(this._SessionId, callerFuncStack, errMsg, this._ConnectionString, e1, this._UserName);

                result.ErrMsg = errMsg;
                result.ResultCount = 0;
                result.Success = false;
            }

            Trace.TraceTimeDifference(this._SessionId, callerFuncStack, result, startTicks, DateTime.Now.Ticks, "");

            return result;
        }
    }
}
