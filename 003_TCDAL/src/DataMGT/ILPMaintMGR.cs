/*
 * Reads and writes maintenance data for pages, fixed pages and categories through stored
 * procedures. The three loaders call one select procedure, pick the result set with a @DataType
 * value, and map each row into a DTO list. The four write methods each call their own procedure
 * and turn its scalar result into a BaseDTO. Every method follows the same steps: build a routine
 * name and start tick, run the procedure on a new connection inside try/catch, report failures
 * through Success, ErrMsg and FriendlyMsg, and trace the elapsed time. The methods read the
 * connection string, timeout, procedure names, session id and user name from fields set elsewhere,
 * and do not change them.
 */
using System;
using System.Data;
using System.Data.SqlClient;
using System.Linq;
using System.Reflection;

using TC.DAL.Utils;
using TC.DAL.DataMGT.DTO;
using TC.DALHelpers;
using static TC.DALHelpers.MGRHelper;

namespace TC.DAL.DataMGT
{
     public partial class ILPMaintMGR : BaseMGR
    {

        /// <summary>
        /// Runs after the base constructor and refuses to build a manager with a null or empty
        /// _ConnectionString, so callers find a missing connection string at construction rather
        /// than at the first query.
        /// </summary>
        public ILPMaintMGR(MGRHelper.SessionParams sessionParams) 
            :base(sessionParams)
        {
            // String.IsNullOrEmpty treats null and "" the same, so either value makes construction
            // fail.
            if (String.IsNullOrEmpty(_ConnectionString))
            {
                throw new Exception("Missing Connection String");
            }
        }

        /// <summary>
        /// Fetches the "ILP_PAGES" result set and maps each row into an ILPMaintPageDTO holding the
        /// live and draft ids, category, frequency, text fields, flags and last-update details;
        /// Success is true only if every row mapped without an exception.
        /// </summary>
        public ILPMaintPageListDTO LoadPagesData()
        {
            // The method name from reflection is combined with _ClassName into routineName, which
            // labels every message and trace entry from this call; if _ClassName were
            // "ILPMaintMGR", routineName would be "ILPMaintMGR.LoadPagesData".
            String mt = StringUtils.ShortenFullNamespace(MethodBase.GetCurrentMethod().Name);
            String routineName = _ClassName + "." + mt;
            // Ticks are 100-nanosecond units; this start value and the tick count at the end are
            // both handed to TraceTimeDifference to log how long the call took.
            Int64 starttick = DateTime.Now.Ticks;
            ILPMaintPageListDTO retData = new ILPMaintPageListDTO();

            // This repeats the constructor's guard and returns a failed result without touching
            // the database; both messages carry routineName so the caller can tell which load
            // failed.
            if (String.IsNullOrEmpty(_ConnectionString))
            {
                retData.FriendlyMsg = routineName + ": ConnectionString is Missing";
                retData.ErrMsg = routineName + ": ConnectionString is Missing";
                retData.Success = false;
                return retData;
            }

            // The same select procedure serves LoadPagesData, LoadFixedPagesData and
            // LoadDraftPageControlsUsed; only the @DataType argument (and @SelectID for the
            // control lookup) differs.
            String sqlString = _SelectMaintDataSP;

            try
            {
                // The connection is never opened here because SqlDataAdapter.Fill opens a closed
                // connection itself and closes it again when done; the using block disposes it
                // even when mapping throws.
                using (SqlConnection conn = new SqlConnection(_ConnectionString))
                {
                    // "ILP_PAGES" selects which data the procedure returns; changing this string
                    // changes the result set, and the column names read below must match it.
                    SqlParameter ptype = new SqlParameter("@DataType", "ILP_PAGES");
                    using (SqlCommand dCmd = new SqlCommand(sqlString, conn))
                    {
                        dCmd.CommandTimeout = _TimeoutSeconds;
                        dCmd.CommandType = CommandType.StoredProcedure;
                        dCmd.Parameters.Add(ptype);

                        // The adapter wraps the prepared command, so the timeout and parameters
                        // set above apply when Fill runs.
                        SqlDataAdapter sd = new SqlDataAdapter(dCmd);

                        DataSet ds = new DataSet();
                        // Fill puts each result set into its own table, and only Tables[0] is
                        // read; if the procedure returns no result set, the index throws and the
                        // catch reports a SQL error.
                        sd.Fill(ds);

                        // ResultCount is set before mapping, so it holds the number of rows
                        // returned even though the catch later resets it to 0 if any row fails.
                        retData.ResultCount = ds.Tables[0].Rows.Count;

                        foreach (DataRow dr in ds.Tables[0].Rows)
                        {
                            ILPMaintPageDTO dto = new ILPMaintPageDTO();

                            // LiveId, DraftId and CategoryID are converted without a DBNull check,
                            // so a null in any of them throws InvalidCastException and the whole
                            // load ends in the catch with no partial list reported as success.
                            dto.LiveID = Convert.ToInt32(dr["LiveId"]);
                            dto.DraftID = Convert.ToInt32(dr["DraftId"]);
                            dto.PageType = "";
                            if (!Convert.IsDBNull(dr["PageType"]))
                            {
                                dto.PageType = Convert.ToString(dr["PageType"]);
                            }
                            dto.CategoryID = Convert.ToInt32(dr["CategoryID"]);
                            dto.CategoryName = "";
                            if (!Convert.IsDBNull(dr["CategoryName"]))
                            {
                                dto.CategoryName = Convert.ToString(dr["CategoryName"]);
                            }
                            // -1 is kept as the FrequencyID whenever FrequencyName is null in the
                            // row; the id is read only when that name column has a value.
                            dto.FrequencyID = -1;
                            if (!Convert.IsDBNull(dr["FrequencyName"]))
                            {
                                dto.FrequencyID = Convert.ToInt32(dr["FrequencyID"]);
                            }
                            dto.FrequencyName = "";
                            if (!Convert.IsDBNull(dr["FrequencyName"]))
                            {
                                dto.FrequencyName = Convert.ToString(dr["FrequencyName"]);
                            }
                            dto.Title = "";
                            if (!Convert.IsDBNull(dr["Title"]))
                            {
                                dto.Title = Convert.ToString(dr["Title"]);
                            }
                            dto.Description = "";
                            if (!Convert.IsDBNull(dr["Description"]))
                            {
                                dto.Description = Convert.ToString(dr["Description"]);
                            }
                            // When IsActive is null the property is not assigned, so it keeps
                            // whatever value the DTO gives it on construction.
                            if (!Convert.IsDBNull(dr["IsActive"]))
                            {
                                dto.IsActive = Convert.ToBoolean(dr["IsActive"]);
                            }
                            dto.IsSignOffReqd = false;
                            // Columns.Contains lets the same mapping work with result sets that
                            // lack these optional columns: a missing or null IsSignOffReqd gives
                            // false, a missing OrderBy gives 0, and missing last-name columns give
                            // "".
                            if (dr.Table.Columns.Contains("IsSignOffReqd") && !Convert.IsDBNull(dr["IsSignOffReqd"]))
                            {
                                dto.IsSignOffReqd = Convert.ToBoolean(dr["IsSignOffReqd"]);
                            }
                            dto.OrderBy = 0;
                            if (dr.Table.Columns.Contains("OrderBy") && !Convert.IsDBNull(dr["OrderBy"]))
                            {
                                dto.OrderBy = Convert.ToInt32(dr["OrderBy"]);
                            }
                            dto.LastNameLive = "";
                            if (dr.Table.Columns.Contains("LastNameLive") && !Convert.IsDBNull(dr["LastNameLive"]))
                            {
                                dto.LastNameLive = Convert.ToString(dr["LastNameLive"]);
                            }
                            dto.LastNameDraft = "";
                            if (dr.Table.Columns.Contains("LastNameDraft") && !Convert.IsDBNull(dr["LastNameDraft"]))
                            {
                                dto.LastNameDraft = Convert.ToString(dr["LastNameDraft"]);
                            }

                            // The draft editor's details stay "" and the id stays -1 unless
                            // IsNullDBvalue reports DraftUpdatedUserId as having a value; only
                            // then are the name parts read.
                            dto.DraftUpdatedUserDetails = "";
                            dto.DraftUpdatedUserId = -1;
                            if (!IsNullDBvalue(dr, "DraftUpdatedUserId"))
                            {
                                dto.DraftUpdatedUserId = Convert.ToInt32(dr["DraftUpdatedUserId"]);
                                String UserName = "";
                                if (!IsNullDBvalue(dr, "DraftUserName"))
                                {
                                    UserName = Convert.ToString(dr["DraftUserName"]);
                                }
                                String Forenames = "";
                                if (!IsNullDBvalue(dr, "DraftForenames"))
                                {
                                    Forenames = Convert.ToString(dr["DraftForenames"]);
                                }
                                String Surname = "";
                                if (!IsNullDBvalue(dr, "DraftSurname"))
                                {
                                    Surname = Convert.ToString(dr["DraftSurname"]);
                                }
                                if (!String.IsNullOrEmpty(UserName))
                                {
                                    // The display text is built only when a user name exists, in
                                    // the form UserName (Forenames Surname); for example "admin",
                                    // "Sam" and "Roe" give "admin (Sam Roe)", a missing forename
                                    // gives "admin ( Roe)", and an empty user name leaves the
                                    // details "" even if the names are present.
                                    dto.DraftUpdatedUserDetails = UserName + " (" + Forenames + " " + Surname + ")";
                                }
                            }
                            
                            // The live side mirrors the draft block but reads UpdatedUserId and
                            // the Live-prefixed name columns, so the two sets of details can
                            // differ for the same page.
                            dto.LiveUpdatedUserDetails = "";
                            dto.LiveUpdatedUserId = -1;
                            if (!IsNullDBvalue(dr, "UpdatedUserId"))
                            {
                                dto.LiveUpdatedUserId = Convert.ToInt32(dr["UpdatedUserId"]);
                                String UserName = "";
                                if (!IsNullDBvalue(dr, "LiveUserName"))
                                {
                                    UserName = Convert.ToString(dr["LiveUserName"]);
                                }
                                String Forenames = "";
                                if (!IsNullDBvalue(dr, "LiveForenames"))
                                {
                                    Forenames = Convert.ToString(dr["LiveForenames"]);
                                }
                                String Surname = "";
                                if (!IsNullDBvalue(dr, "LiveSurname"))
                                {
                                    Surname = Convert.ToString(dr["LiveSurname"]);
                                }
                                if (!String.IsNullOrEmpty(UserName))
                                {
                                    dto.LiveUpdatedUserDetails = UserName + " (" + Forenames + " " + Surname + ")";
                                }
                            }

                            // A null date becomes a null DateTime rather than DateTime.MinValue,
                            // so callers can tell "never updated" apart from a real date.
                            dto.DraftUpdatedDateUtc = null;
                            if (!IsNullDBvalue(dr, "DraftUpdatedDateUtc"))
                            {
                                dto.DraftUpdatedDateUtc = Convert.ToDateTime(dr["DraftUpdatedDateUtc"]);
                            }

                            dto.LiveUpdatedDateUtc = null;
                            if (!IsNullDBvalue(dr, "UpdatedDateUtc"))
                            {
                                dto.LiveUpdatedDateUtc = Convert.ToDateTime(dr["UpdatedDateUtc"]);
                            }

                            // Rows are added in the order the procedure returns them; no sorting
                            // is applied here, even though OrderBy is mapped.
                            retData.DTOlist.Add(dto);
                        }

                        // Success is set only after every row has mapped, so one bad row makes the
                        // whole load fail.
                        retData.Success = true;
                    }
                }
            }
            catch (Exception ex)
            {
                // The detail text includes routineName, the procedure name and the exception
                // message; it is kept in ErrMsg and the trace, while the caller is shown the
                // shorter FriendlyMsg.
                String excepDet = "SQL Error from " + routineName + " (" + sqlString + "): " + ex.Message;
                // The check is a case-insensitive substring search over the whole detail text, so
                // "Execution Timeout Expired" in the message, or "timeout" anywhere in routineName
                // or the procedure name, selects the timeout message.
                if (excepDet.ToUpper().Contains("TIMEOUT"))
                {
                    retData.FriendlyMsg = "The SQL Operation Timed out";
                }
                else
                {
                    retData.FriendlyMsg = "A SQL error has occured (" + routineName + ")";
                }

                // The error is traced with the session id and user name, and also receives the
                // connection string and the exception itself.
                Utils.Trace.TraceErrorDAL(_SessionId, routineName, excepDet, _ConnectionString, ex, _UserName);

                // ResultCount is reset to 0 so a count taken before the failure is not reported
                // next to Success = false, even though DTOlist may already hold rows mapped before
                // the exception.
                retData.ErrMsg = excepDet;
                retData.ResultCount = 0;
                retData.Success = false;
            }

            // Tracing runs on both the success and failure paths because it sits outside the
            // try/catch; only the early connection-string return skips it.
            Utils.Trace.TraceTimeDifference(_SessionId, routineName, retData, starttick, DateTime.Now.Ticks);
            return retData;
        }

        /// <summary>
        /// Like LoadPagesData but for the "ILP_FIXEDPAGES" result set, which is mapped into the
        /// same ILPMaintPageDTO type with a smaller set of fields plus SystemTitle.
        /// </summary>
        public ILPMaintPageListDTO LoadFixedPagesData()
        {
            String mt = StringUtils.ShortenFullNamespace(MethodBase.GetCurrentMethod().Name);
            String routineName = _ClassName + "." + mt;
            Int64 starttick = DateTime.Now.Ticks;
            ILPMaintPageListDTO retData = new ILPMaintPageListDTO();

            if (String.IsNullOrEmpty(_ConnectionString))
            {
                retData.FriendlyMsg = routineName + ": ConnectionString is Missing";
                retData.ErrMsg = routineName + ": ConnectionString is Missing";
                retData.Success = false;
                return retData;
            }

            String sqlString = _SelectMaintDataSP;

            try
            {
                using (SqlConnection conn = new SqlConnection(_ConnectionString))
                {
                    // This @DataType value is the only difference in the call itself; the columns
                    // read below, such as SystemTitle, must exist in the result set it returns.
                    SqlParameter ptype = new SqlParameter("@DataType", "ILP_FIXEDPAGES");
                    using (SqlCommand dCmd = new SqlCommand(sqlString, conn))
                    {
                        dCmd.CommandTimeout = _TimeoutSeconds;
                        dCmd.CommandType = CommandType.StoredProcedure;
                        dCmd.Parameters.Add(ptype);

                        SqlDataAdapter sd = new SqlDataAdapter(dCmd);

                        DataSet ds = new DataSet();
                        sd.Fill(ds);

                        retData.ResultCount = ds.Tables[0].Rows.Count;

                        foreach (DataRow dr in ds.Tables[0].Rows)
                        {
                            ILPMaintPageDTO dto = new ILPMaintPageDTO();

                            // As in LoadPagesData, a DBNull in LiveId or CategoryID throws, and
                            // the catch turns the whole load into a failure.
                            dto.LiveID = Convert.ToInt32(dr["LiveId"]);
                            dto.PageType = "";
                            if (!Convert.IsDBNull(dr["PageType"]))
                            {
                                dto.PageType = Convert.ToString(dr["PageType"]);
                            }
                            dto.CategoryID = Convert.ToInt32(dr["CategoryID"]);
                            dto.CategoryName = "";
                            if (!Convert.IsDBNull(dr["CategoryName"]))
                            {
                                dto.CategoryName = Convert.ToString(dr["CategoryName"]);
                            }
                            // SystemTitle is read only by this loader; pages loaded by
                            // LoadPagesData keep whatever the DTO gives it.
                            dto.SystemTitle = "";
                            if (!Convert.IsDBNull(dr["SystemTitle"]))
                            {
                                dto.SystemTitle = Convert.ToString(dr["SystemTitle"]);
                            }
                            dto.Title = "";
                            if (!Convert.IsDBNull(dr["Title"]))
                            {
                                dto.Title = Convert.ToString(dr["Title"]);
                            }
                            dto.Description = "";
                            if (!Convert.IsDBNull(dr["Description"]))
                            {
                                dto.Description = Convert.ToString(dr["Description"]);
                            }
                            if (!Convert.IsDBNull(dr["IsActive"]))
                            {
                                dto.IsActive = Convert.ToBoolean(dr["IsActive"]);
                            }
                            dto.OrderBy = 0;
                            if (dr.Table.Columns.Contains("OrderBy") && !Convert.IsDBNull(dr["OrderBy"]))
                            {
                                dto.OrderBy = Convert.ToInt32(dr["OrderBy"]);
                            }

                            retData.DTOlist.Add(dto);
                        }

                        retData.Success = true;
                    }
                }
            }
            catch (Exception ex)
            {
                String excepDet = "SQL Error from " + routineName + " (" + sqlString + "): " + ex.Message;
                if (excepDet.ToUpper().Contains("TIMEOUT"))
                {
                    retData.FriendlyMsg = "The SQL Operation Timed out";
                }
                else
                {
                    retData.FriendlyMsg = "A SQL error has occured (" + routineName + ")";
                }

                Utils.Trace.TraceErrorDAL(_SessionId, routineName, excepDet, _ConnectionString, ex, _UserName);

                retData.ErrMsg = excepDet;
                retData.ResultCount = 0;
                retData.Success = false;
            }

            Utils.Trace.TraceTimeDifference(_SessionId, routineName, retData, starttick, DateTime.Now.Ticks);
            return retData;
        }

        public BaseDTO SaveCategoryData(String opType, Int32 userId, Int32 id, String name, String description, 
            String headingColour, Boolean isActve, Int32 orderBy)
        {
            String mt = StringUtils.ShortenFullNamespace(MethodBase.GetCurrentMethod().Name);
            String routineName = _ClassName + "." + mt;
            Int64 starttick = DateTime.Now.Ticks;

            // The result starts as a failure with "could Not be Updated" messages; these stand if
            // the procedure returns no row or a negative code other than -1 to -4.
            BaseDTO retData = new BaseDTO { ErrMsg = routineName + " could Not be Updated", FriendlyMsg = routineName + " could Not be Updated", Success = false };

            if (String.IsNullOrEmpty(_ConnectionString))
            {
                retData.FriendlyMsg = routineName + ": ConnectionString is Missing";
                retData.ErrMsg = routineName + ": ConnectionString is Missing";
                retData.Success = false;
                return retData;
            }

            String sqlString = _UpdateCategorySP;

            try
            {
                using (SqlConnection conn = new SqlConnection(_ConnectionString))
                {
                    // ExecuteScalar, unlike SqlDataAdapter.Fill, needs an already open connection,
                    // so the save methods open it explicitly.
                    conn.Open();

                    // Every value is passed as a typed parameter, so quotes or SQL keywords in the
                    // name or description travel as data; isActve becomes a bit and orderBy an int
                    // through SqlParameter's type inference.
                    SqlParameter pType = new SqlParameter("@OpType", opType);
                    SqlParameter pUserId = new SqlParameter("@UserId", userId);
                    SqlParameter pId = new SqlParameter("@CategoryId", id);
                    SqlParameter pName = new SqlParameter("@CategoryName", name);
                    SqlParameter pDesn = new SqlParameter("@CategoryDescription", description);
                    SqlParameter pHead = new SqlParameter("@HeadingColour", headingColour);
                    SqlParameter pActive = new SqlParameter("@IsActive", isActve);
                    SqlParameter pOrder = new SqlParameter("@OrderBy", orderBy); 

                    using (SqlCommand dCmd = new SqlCommand(sqlString, conn))
                    {
                        dCmd.CommandTimeout = _TimeoutSeconds;
                        dCmd.CommandType = CommandType.StoredProcedure;
                        dCmd.Parameters.Add(pType);
                        dCmd.Parameters.Add(pUserId);
                        dCmd.Parameters.Add(pId);
                        dCmd.Parameters.Add(pName);
                        dCmd.Parameters.Add(pDesn);
                        dCmd.Parameters.Add(pHead);
                        dCmd.Parameters.Add(pActive);
                        dCmd.Parameters.Add(pOrder);

                        // Only the first column of the first row of the procedure's output is used
                        // as the return code; any other output is ignored.
                        Object rtnob = dCmd.ExecuteScalar();

                        // ExecuteScalar returns null when there are no rows, and then the initial
                        // failure messages are returned unchanged.
                        if (rtnob != null)
                        {
                            // The unboxing cast needs the scalar to be exactly an Int32; a bigint,
                            // decimal or DBNull result throws InvalidCastException, which the
                            // catch reports as a save error.
                            Int32 success = (Int32)rtnob;
                            // A code of 0 counts as a success with ResultID 0 and "No changes to
                            // Save" in both messages, so callers must check ResultID and not just
                            // Success to know whether a row changed.
                            if (success == 0)
                            {
                                retData.ErrMsg = retData.FriendlyMsg = "No changes to Save";
                                retData.Success = true;
                                retData.ResultID = 0;
                            }
                            else if (success > 0)
                            {
                                // A positive code is taken as the id of the saved row; for example
                                // a return of 57 gives Success true and ResultID 57, with the
                                // messages left at their initial text.
                                retData.Success = true;
                                retData.ResultID = success;
                            }
                            else
                            {
                                // Codes -1 to -4 each get their own message; for example -3 with
                                // name "Finance" gives "Category Name already exists (Finance)",
                                // while a code such as -5 keeps the initial "could Not be Updated"
                                // text.
                                if (success == -1)
                                {
                                    retData.ErrMsg = retData.FriendlyMsg = "User ID (" + userId.ToString() + ") not found";
                                }
                                else if (success == -2)
                                {
                                    retData.ErrMsg = retData.FriendlyMsg = "Unknown Optype (" + opType + ")";
                                }
                                else if (success == -3)
                                {
                                    retData.ErrMsg = retData.FriendlyMsg = "Category Name already exists (" + name + ")";
                                }
                                else if (success == -4)
                                {
                                    retData.ErrMsg = retData.FriendlyMsg = "Id not found (" + id.ToString() + ")";
                                }
                                // Success is set to false for every negative code, whether or not
                                // a specific message was chosen.
                                retData.Success = false;
                            }
                        }
                    }
                }
            }

            catch (Exception ex)
            {
                String excepDet = "SQL Error from " + routineName + " (" + sqlString + "): " + ex.Message;
                if (excepDet.ToUpper().Contains("TIMEOUT"))
                {
                    retData.FriendlyMsg = "The SQL Operation Timed out";
                }
                else
                {
                    // Save failures get a domain-specific friendly message instead of the generic
                    // one used by the loaders.
                    retData.FriendlyMsg = "An error occured saving ILP Category data";
                }

                Utils.Trace.TraceErrorDAL(_SessionId, routineName, excepDet, _ConnectionString, ex, _UserName);

                retData.ErrMsg = excepDet;
                retData.ResultCount = 0;
                retData.Success = false;
            }

            // The same result object is traced and returned, so the caller sees exactly what was
            // logged.
            Utils.Trace.TraceTimeDifference(_SessionId, routineName, retData, starttick, DateTime.Now.Ticks);

            return retData;

        }

        /// <summary>
        /// Writes a page record through _UpdatePageSP and uses the same return-code scheme as
        /// SaveCategoryData; pageType is taken as an argument but no parameter is built from it
        /// below.
        /// </summary>
        public BaseDTO SavePageData(String opType, Int32 userId, String pageType, Int32 id, Int32 categoryId, 
            String title, String description, Boolean isActve, Int32 orderBy, Boolean isSignOffReqd, Int32 frequencyID)
        {
            String mt = StringUtils.ShortenFullNamespace(MethodBase.GetCurrentMethod().Name);
            String routineName = _ClassName + "." + mt;
            Int64 starttick = DateTime.Now.Ticks;

            BaseDTO retData = new BaseDTO { ErrMsg = routineName + " could Not be Updated", FriendlyMsg = routineName + " could Not be Updated", Success = false };

            if (String.IsNullOrEmpty(_ConnectionString))
            {
                retData.FriendlyMsg = routineName + ": ConnectionString is Missing";
                retData.ErrMsg = routineName + ": ConnectionString is Missing";
                retData.Success = false;
                return retData;
            }

            String sqlString = _UpdatePageSP;

            try
            {
                using (SqlConnection conn = new SqlConnection(_ConnectionString))
                {
                    conn.Open();

                    SqlParameter pType = new SqlParameter("@OpType", opType);
                    SqlParameter pUserId = new SqlParameter("@UserId", userId);
                    // The id travels as @PageId here, unlike the @CategoryId used for the id in
                    // SaveCategoryData, so the name must match what this procedure declares.
                    SqlParameter pId = new SqlParameter("@PageId", id);
                    SqlParameter pCatId = new SqlParameter("@CategoryId", categoryId);
                    SqlParameter pTitle= new SqlParameter("@PageTitle", title);
                    SqlParameter pDesn = new SqlParameter("@PageDescription", description);
                    SqlParameter pActive = new SqlParameter("@IsActive", isActve);
                    SqlParameter pOrder = new SqlParameter("@OrderBy", orderBy);
                    // The sign-off flag and frequency id are the two values this save sends that
                    // SaveFixedPageData does not.
                    SqlParameter pSignOff = new SqlParameter("@IsSignOffReqd", isSignOffReqd);
                    SqlParameter pfrequencyID = new SqlParameter("@FrequencyId", frequencyID);

                    using (SqlCommand dCmd = new SqlCommand(sqlString, conn))
                    {
                        dCmd.CommandTimeout = _TimeoutSeconds;
                        dCmd.CommandType = CommandType.StoredProcedure;
                        dCmd.Parameters.Add(pType);
                        dCmd.Parameters.Add(pUserId);
                        dCmd.Parameters.Add(pId);
                        dCmd.Parameters.Add(pCatId);
                        dCmd.Parameters.Add(pTitle);
                        dCmd.Parameters.Add(pDesn);
                        dCmd.Parameters.Add(pActive);
                        dCmd.Parameters.Add(pOrder);
                        dCmd.Parameters.Add(pSignOff);
                        dCmd.Parameters.Add(pfrequencyID);

                        // Codes are read as in SaveCategoryData: 0 means no change, a positive
                        // value is the saved id, and -1 to -4 map to the messages below.
                        Object rtnob = dCmd.ExecuteScalar();

                        if (rtnob != null)
                        {
                            Int32 success = (Int32)rtnob;
                            if (success == 0)
                            {
                                retData.ErrMsg = retData.FriendlyMsg = "No changes to Save";
                                retData.Success = true;
                                retData.ResultID = 0;
                            }
                            else if (success > 0)
                            {
                                retData.Success = true;
                                retData.ResultID = success;
                            }
                            else
                            {
                                if (success == -1)
                                {
                                    retData.ErrMsg = retData.FriendlyMsg = "User ID (" + userId.ToString() + ") not found";
                                }
                                else if (success == -2)
                                {
                                    retData.ErrMsg = retData.FriendlyMsg = "Unknown Optype (" + opType + ")";
                                }
                                else if (success == -3)
                                {
                                    // The -3 and -4 messages name no value, unlike the category
                                    // save, which includes the name or id.
                                    retData.ErrMsg = retData.FriendlyMsg = "Page Code already exists ";
                                }
                                else if (success == -4)
                                {
                                    retData.ErrMsg = retData.FriendlyMsg = "Page Code not found ";
                                }
                                retData.Success = false;
                            }
                        }
                    }
                }
            }

            catch (Exception ex)
            {
                String excepDet = "SQL Error from " + routineName + " (" + sqlString + "): " + ex.Message;
                if (excepDet.ToUpper().Contains("TIMEOUT"))
                {
                    retData.FriendlyMsg = "The SQL Operation Timed out";
                }
                else
                {
                    retData.FriendlyMsg = "An error occured saving ILP Page data";
                }

                Utils.Trace.TraceErrorDAL(_SessionId, routineName, excepDet, _ConnectionString, ex, _UserName);

                retData.ErrMsg = excepDet;
                retData.ResultCount = 0;
                retData.Success = false;
            }

            Utils.Trace.TraceTimeDifference(_SessionId, routineName, retData, starttick, DateTime.Now.Ticks);

            return retData;
        }

        /// <summary>
        /// Saves a fixed page through _UpdateFixedPageSP with the same parameters as SavePageData
        /// minus sign-off and frequency, and the same return-code handling.
        /// </summary>
        public BaseDTO SaveFixedPageData(String opType, Int32 userId, Int32 id, Int32 categoryId,
            String title, String description, Boolean isActve, Int32 orderBy)
        {
            String mt = StringUtils.ShortenFullNamespace(MethodBase.GetCurrentMethod().Name);
            String routineName = _ClassName + "." + mt;
            Int64 starttick = DateTime.Now.Ticks;

            BaseDTO retData = new BaseDTO { ErrMsg = routineName + " could Not be Updated", FriendlyMsg = routineName + " could Not be Updated", Success = false };

            if (String.IsNullOrEmpty(_ConnectionString))
            {
                retData.FriendlyMsg = routineName + ": ConnectionString is Missing";
                retData.ErrMsg = routineName + ": ConnectionString is Missing";
                retData.Success = false;
                return retData;
            }

            // Fixed pages use a separate update procedure from normal pages, although both send
            // @PageId and @CategoryId under the same names.
            String sqlString = _UpdateFixedPageSP; 

            try
            {
                using (SqlConnection conn = new SqlConnection(_ConnectionString))
                {
                    conn.Open();

                    SqlParameter pType = new SqlParameter("@OpType", opType);
                    SqlParameter pUserId = new SqlParameter("@UserId", userId);
                    SqlParameter pId = new SqlParameter("@PageId", id);
                    SqlParameter pCatId = new SqlParameter("@CategoryId", categoryId);
                    SqlParameter pTitle = new SqlParameter("@PageTitle", title);
                    SqlParameter pDesn = new SqlParameter("@PageDescription", description);
                    SqlParameter pActive = new SqlParameter("@IsActive", isActve);
                    SqlParameter pOrder = new SqlParameter("@OrderBy", orderBy);

                    using (SqlCommand dCmd = new SqlCommand(sqlString, conn))
                    {
                        dCmd.CommandTimeout = _TimeoutSeconds;
                        dCmd.CommandType = CommandType.StoredProcedure;
                        dCmd.Parameters.Add(pType);
                        dCmd.Parameters.Add(pUserId);
                        dCmd.Parameters.Add(pId);
                        dCmd.Parameters.Add(pCatId);
                        dCmd.Parameters.Add(pTitle);
                        dCmd.Parameters.Add(pDesn);
                        dCmd.Parameters.Add(pActive);
                        dCmd.Parameters.Add(pOrder);
                        
                        // The return code follows the shared scheme; only the -4 text ("Page Id
                        // not found") differs from SavePageData.
                        Object rtnob = dCmd.ExecuteScalar();

                        if (rtnob != null)
                        {
                            Int32 success = (Int32)rtnob;
                            if (success == 0)
                            {
                                retData.ErrMsg = retData.FriendlyMsg = "No changes to Save";
                                retData.Success = true;
                                retData.ResultID = 0;
                            }
                            else if (success > 0)
                            {
                                retData.Success = true;
                                retData.ResultID = success;
                            }
                            else
                            {
                                if (success == -1)
                                {
                                    retData.ErrMsg = retData.FriendlyMsg = "User ID (" + userId.ToString() + ") not found";
                                }
                                else if (success == -2)
                                {
                                    retData.ErrMsg = retData.FriendlyMsg = "Unknown Optype (" + opType + ")";
                                }
                                else if (success == -3)
                                {
                                    retData.ErrMsg = retData.FriendlyMsg = "Page Code already exists ";
                                }
                                else if (success == -4)
                                {
                                    retData.ErrMsg = retData.FriendlyMsg = "Page Id not found ";
                                }
                                retData.Success = false;
                            }
                        }
                    }
                }
            }

            catch (Exception ex)
            {
                String excepDet = "SQL Error from " + routineName + " (" + sqlString + "): " + ex.Message;
                if (excepDet.ToUpper().Contains("TIMEOUT"))
                {
                    retData.FriendlyMsg = "The SQL Operation Timed out";
                }
                else
                {
                    retData.FriendlyMsg = "An error occured saving ILP Page data";
                }

                Utils.Trace.TraceErrorDAL(_SessionId, routineName, excepDet, _ConnectionString, ex, _UserName);

                retData.ErrMsg = excepDet;
                retData.ResultCount = 0;
                retData.Success = false;
            }

            Utils.Trace.TraceTimeDifference(_SessionId, routineName, retData, starttick, DateTime.Now.Ticks);

            return retData;
        }

        /// <summary>
        /// Builds the list of controls for one draft page and whether each is in use, using the
        /// "ILP_DRAFTPAGECONTROLSUSED" result set filtered by draftPageId.
        /// </summary>
        public ILPMaintPageControlListDTO LoadDraftPageControlsUsed(Int32 draftPageId)
        {
            String mt = StringUtils.ShortenFullNamespace(MethodBase.GetCurrentMethod().Name);
            String routineName = _ClassName + "." + mt;
            Int64 starttick = DateTime.Now.Ticks;
            ILPMaintPageControlListDTO retData = new ILPMaintPageControlListDTO();

            if (String.IsNullOrEmpty(_ConnectionString))
            {
                retData.FriendlyMsg = routineName + ": ConnectionString is Missing";
                retData.ErrMsg = routineName + ": ConnectionString is Missing";
                retData.Success = false;
                return retData;
            }

            String sqlString = _SelectMaintDataSP;

            try
            {
                using (SqlConnection conn = new SqlConnection(_ConnectionString))
                {
                    SqlParameter ptype = new SqlParameter("@DataType", "ILP_DRAFTPAGECONTROLSUSED");
                    // @SelectID carries the draft page id that this data type is filtered on; the
                    // page loaders send no such parameter.
                    SqlParameter prec = new SqlParameter("@SelectID", draftPageId);
                    using (SqlCommand dCmd = new SqlCommand(sqlString, conn))
                    {
                        dCmd.CommandTimeout = _TimeoutSeconds;
                        dCmd.CommandType = CommandType.StoredProcedure;
                        dCmd.Parameters.Add(ptype);
                        dCmd.Parameters.Add(prec);

                        SqlDataAdapter sd = new SqlDataAdapter(dCmd);

                        DataSet ds = new DataSet();
                        sd.Fill(ds);

                        retData.ResultCount = ds.Tables[0].Rows.Count;

                        foreach (DataRow dr in ds.Tables[0].Rows)
                        {
                            ILPMaintPageControlDTO dto = new ILPMaintPageControlDTO();

                            // The control id comes from the Id column and is converted without a
                            // null check, so a null id fails the whole load.
                            dto.PageControlId = Convert.ToInt32(dr["Id"]);
                            dto.IsUsed = false;  
                            if (!IsNullDBvalue(dr, "ControlUsed"))
                            {
                                // The flag is true when ControlUsed starts with "USED" in any
                                // case: "Used" and "used by x" give true, while "UNUSED" or ""
                                // give false, and a null value leaves it false.
                                dto.IsUsed = dr["ControlUsed"].ToString().StartsWith("USED", StringComparison.OrdinalIgnoreCase);
                            }

                            retData.DTOlist.Add(dto);
                        }

                        retData.Success = true;
                    }
                }
            }
            catch (Exception ex)
            {
                String excepDet = "SQL Error from " + routineName + " (" + sqlString + "): " + ex.Message;
                if (excepDet.ToUpper().Contains("TIMEOUT"))
                {
                    retData.FriendlyMsg = "The SQL Operation Timed out";
                }
                else
                {
                    retData.FriendlyMsg = "A SQL error has occured (" + routineName + ")";
                }

                Utils.Trace.TraceErrorDAL(_SessionId, routineName, excepDet, _ConnectionString, ex, _UserName);

                retData.ErrMsg = excepDet;
                retData.ResultCount = 0;
                retData.Success = false;
            }

            Utils.Trace.TraceTimeDifference(_SessionId, routineName, retData, starttick, DateTime.Now.Ticks);
            return retData;
        }
        public BaseDTO DiscardPage(Int32 userId, Int32 livePageID, String pageType="LIVE")
        {
            String mt = StringUtils.ShortenFullNamespace(MethodBase.GetCurrentMethod().Name);
            String routineName = _ClassName + "." + mt;
            Int64 starttick = DateTime.Now.Ticks;

            // The result is built with its defaults, so it is returned as constructed when the
            // procedure returns nothing or a text matching neither pattern below.
            BaseDTO retData = new BaseDTO(); 
           
            // Unlike the other methods, this one does not recheck the connection string first; an
            // empty string ends in an exception from Open, reported as "Unexpected Error".
            String sqlString = _DeletePageSP;

            try
            {
                using (SqlConnection conn = new SqlConnection(_ConnectionString))
                {   
                    conn.Open();

                    SqlParameter pUserId = new SqlParameter("@UserId", userId);
                    // The parameters are added in the order user, type, id; they bind by name, so
                    // the order itself does not matter to SQL Server.
                    SqlParameter pType = new SqlParameter("@PageType", pageType);
                    SqlParameter pId = new SqlParameter("@LivePageID", livePageID);

                    using (SqlCommand dCmd = new SqlCommand(sqlString, conn))
                    {
                        dCmd.CommandTimeout = _TimeoutSeconds;
                        dCmd.CommandType = CommandType.StoredProcedure;
                        dCmd.Parameters.Add(pUserId);
                        dCmd.Parameters.Add(pType);
                        dCmd.Parameters.Add(pId);

                        // The first cell is read as text with ToString, so the procedure may
                        // return a string or a number without a cast failing.
                        Object rtnob = dCmd.ExecuteScalar();

                        if (rtnob != null)
                        {
                            String result = rtnob.ToString();
                            // A result starting with "1:SUCCESS" counts as a delete; any text
                            // after that prefix is ignored, and "Page Deleted" is placed in both
                            // messages.
                            if (result.StartsWith("1:SUCCESS"))
                            {
                                retData.Success = true;
                                retData.ErrMsg = retData.FriendlyMsg = "Page Deleted";
                            }
                            else if (result.StartsWith("-"))
                            {
                                retData.Success = false;
                                // The text after the first three characters becomes the message,
                                // so "-1:Page not found" gives "Page not found"; with a two-digit
                                // code such as "-10:x" the colon stays, giving ":x", and a result
                                // shorter than three characters throws and is caught as
                                // "Unexpected Error".
                                retData.ErrMsg = retData.FriendlyMsg = result.Substring(3);
                            }
                        }
                    }
                }
            }

            catch (Exception ex)
            {
                // Here the catch places only a short label in ErrMsg and FriendlyMsg, so the full
                // exception text reaches only the trace.
                retData.Success = false;
                String excepDet = "SQL Error from " + routineName + " (" + sqlString + "): " + ex.Message;
                if (excepDet.ToUpper().Contains("TIMEOUT"))
                {
                    // The same case-insensitive "TIMEOUT" check as elsewhere chooses between the
                    // two labels.
                    retData.ErrMsg = retData.FriendlyMsg = "Timeout Error";
                }
                else
                {
                    retData.ErrMsg = retData.FriendlyMsg = "Unexpected Error";
                }

                Utils.Trace.TraceErrorDAL(_SessionId, routineName, excepDet, _ConnectionString, ex, _UserName);
            }

            // Null is traced in place of the result object, unlike the other methods, so this
            // entry records only the elapsed time for the routine.
            Utils.Trace.TraceTimeDifference(_SessionId, routineName, null, starttick, DateTime.Now.Ticks);

            return retData;
        }

    }
}
