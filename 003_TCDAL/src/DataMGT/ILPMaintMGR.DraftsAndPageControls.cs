/*
 * Reads and writes draft and live pages and their controls through stored procedures, opening a
 * fresh SqlConnection per call and mapping result rows into DTOs. Every method builds a source
 * label from the class and method name, times itself from a tick count taken at entry, and always
 * logs that elapsed time through Trace.TraceTimeDifference after the try/catch, so it is logged on
 * failure too. Errors never escape: the int method returns negative codes, the string methods
 * return text prefixed "-99:" or "-999:", and the DTO methods set Success, FriendlyMsg and ErrMsg.
 * All of them share the instance fields for connection string, timeout, session, user and
 * procedure names. SavePageControlData calls GetDraftPageId when it is not given a positive draft
 * page id.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.Reflection;
using TC.DAL.DataMGT.DTO;
using TC.DAL.Helpers;
using TC.DAL.Utils;

namespace TC.DAL.DataMGT
{
    public partial class ILPMaintMGR : BaseMGR
    {
        /// <summary>
        /// Looks up the draft page that belongs to a live page by sending the "ILP_GETDRAFTPAGEID"
        /// data type to the shared select procedure. Returns the Id from the result, -1 when no row
        /// comes back, -2 when the error message mentions a timeout and -3 for any other exception.
        /// SavePageControlData treats every value of zero or below as "no draft".
        /// </summary>
        public int GetDraftPageId(int livePageID)
        {
            // The source label is used both in the error message text and as the key for the
            // timing trace.
            string mName = StringUtils.ShortenFullNamespace(MethodBase.GetCurrentMethod().Name);
            string source = _ClassName + "." + mName;
            // Ticks are taken at entry and again at the end, so the logged difference covers
            // connection, query and row mapping.
            long start = DateTime.Now.Ticks;

            // -1 survives only when the query succeeds but returns no rows.
            int result = -1;
            string storedProc = _SelectMaintDataSP;

            try
            {
                string dataType = "ILP_GETDRAFTPAGEID";

                // The connection is never opened here because SqlDataAdapter.Fill opens a closed
                // connection itself and closes it again when done.
                using (SqlConnection conn = new SqlConnection(_ConnectionString))
                {
                    SqlParameter pType = new SqlParameter("@DataType", dataType);
                    SqlParameter pId = new SqlParameter("@SelectID", livePageID);

                    using (SqlCommand cmd = new SqlCommand(storedProc, conn))
                    {
                        cmd.CommandTimeout = _TimeoutSeconds;
                        cmd.CommandType = CommandType.StoredProcedure;
                        cmd.Parameters.Add(pType);
                        cmd.Parameters.Add(pId);

                        SqlDataAdapter da = new SqlDataAdapter(cmd);
                        DataSet ds = new DataSet();
                        // If the procedure returns no result set, Tables[0] throws, and the catch
                        // below turns that into -3.
                        da.Fill(ds);

                        // Every row overwrites result, so with several rows the Id of the last one
                        // is returned.
                        foreach (DataRow aRow in ds.Tables[0].Rows)
                        {
                            result = Convert.ToInt32(aRow["Id"]);
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // The message joins the source label, the procedure name and the exception text,
                // and that whole string is what the timeout test checks.
                string msg = "SQL Error from " + source + " (" + storedProc + "): " + ex.Message;
                // The test is a case-insensitive substring match: for example, an exception
                // message "Execution Timeout Expired" upper-cases to contain "TIMEOUT" and yields
                // -2.
                if (msg.ToUpper().Contains("TIMEOUT"))
                {
                    result = -2;
                }
                else
                {
                    result = -3;
                }
                // The error is logged with the session and user, and the method then falls through
                // to the timing trace rather than rethrowing.
                Trace.TraceErrorDAL(_SessionId,
                                    source,
                                    msg, _ConnectionString, ex, _UserName);
            }

            // No DTO exists here, so null is passed in place of a result object.
            Trace.TraceTimeDifference(_SessionId,
                                      source,
                                      null,
                                      start,
                                      DateTime.Now.Ticks);

            return result;
        }

        /// <summary>
        /// Asks the copy procedure to copy a live page into a draft for a user and returns the
        /// procedure's first scalar value as text. On failure it returns "-99:SQL Timed out" or
        /// "-999:SQL Error=" followed by the exception message, so callers can tell errors apart by
        /// the leading minus sign and code.
        /// </summary>
        public string CopyLiveToDraft(int userID, int livePageID)
        {
            string mName = StringUtils.ShortenFullNamespace(MethodBase.GetCurrentMethod().Name);
            string source = _ClassName + "." + mName;
            long start = DateTime.Now.Ticks;

            // An empty string is also what comes back when the procedure returns no rows or a
            // NULL, because Convert.ToString turns both null and DBNull into "".
            string result = "";

            string storedProc = _CopyMaintDataSP;

            try
            {
                using (SqlConnection conn = new SqlConnection(_ConnectionString))
                {
                    // ExecuteScalar, unlike SqlDataAdapter.Fill, needs an open connection, so it
                    // is opened explicitly here.
                    conn.Open();

                    string dataType = "ILP_COPYLIVEPAGETODRAFT";                    
                    SqlParameter pType = new SqlParameter("@DataType", dataType);
                    SqlParameter pUserId = new SqlParameter("@UserID", userID);
                    SqlParameter pPageId1 = new SqlParameter("@PageID1", livePageID);
                    // Only the live page id is known at this point, so the second page id is sent
                    // as -1.
                    SqlParameter pPageId2 = new SqlParameter("@PageID2", -1);                    

                    using (SqlCommand cmd = new SqlCommand(storedProc, conn))
                    {
                        cmd.CommandTimeout = _TimeoutSeconds;
                        cmd.CommandType = CommandType.StoredProcedure;
                        cmd.Parameters.Add(pType);
                        cmd.Parameters.Add(pUserId);
                        cmd.Parameters.Add(pPageId1);
                        cmd.Parameters.Add(pPageId2);

                        // ExecuteScalar reads the first column of the first row and ignores
                        // everything else the procedure returns.
                        result = Convert.ToString(cmd.ExecuteScalar());
                    }
                }
            }
            catch (Exception ex)
            {
                // The timeout test matches "TIMEOUT" anywhere in the composed message, in any
                // case.
                string msg = "SQL Error from " + source + " (" + storedProc + "): " + ex.Message;
                if (msg.ToUpper().Contains("TIMEOUT"))
                {
                    // The fixed code prefixes keep the error form of the return value apart from a
                    // normal result, which the caller must parse.
                    result = "-99:SQL Timed out";
                }
                else
                {
                    result = "-999:SQL Error=" + ex.Message;
                }
                Trace.TraceErrorDAL(_SessionId,
                                    source,
                                    msg, _ConnectionString, ex, _UserName);
            }

            Trace.TraceTimeDifference(_SessionId,
                                      source,
                                      null,
                                      start,
                                      DateTime.Now.Ticks);

            return result;
        }

        /// <summary>
        /// Runs the make-live procedure for a live page and user, returning its first scalar value
        /// as text, or the same "-99:" and "-999:" error strings as CopyLiveToDraft.
        /// </summary>
        public string MakeDraftPageLive(int userId, int livePageID)
        {
            
            string mName = StringUtils.ShortenFullNamespace(MethodBase.GetCurrentMethod().Name);
            string source = _ClassName + "." + mName;
            long start = DateTime.Now.Ticks;

            string result = "";

            // This procedure is called directly with only user and page ids and gets no @DataType
            // selector, unlike the select and copy calls.
            string storedProc = _MakeLiveSP;

            try
            {
                using (SqlConnection conn = new SqlConnection(_ConnectionString))
                {
                    // The connection must be open before ExecuteScalar.
                    conn.Open();
                   
                    SqlParameter pUserId = new SqlParameter("@UserId", userId);
                    SqlParameter pLivePageId = new SqlParameter("@LivePageID", livePageID);
                    

                    using (SqlCommand cmd = new SqlCommand(storedProc, conn))
                    {
                        cmd.CommandTimeout = _TimeoutSeconds;
                        cmd.CommandType = CommandType.StoredProcedure;
                        cmd.Parameters.Add(pUserId);
                        cmd.Parameters.Add(pLivePageId);

                        // A missing row or NULL scalar becomes "" through Convert.ToString.
                        result = Convert.ToString(cmd.ExecuteScalar());
                    }
                }
            }
            catch (Exception ex)
            {
                // Errors are logged and folded into the return string, so the caller never sees an
                // exception from this method.
                string msg = "SQL Error from " + source + " (" + storedProc + "): " + ex.Message;
                if (msg.ToUpper().Contains("TIMEOUT"))
                {
                    result = "-99:SQL Timed out";
                }
                else
                {
                    result = "-999:SQL Error=" + ex.Message;
                }
                Trace.TraceErrorDAL(_SessionId,
                                    source,
                                    msg, _ConnectionString, ex, _UserName);
            }

            Trace.TraceTimeDifference(_SessionId,
                                      source,
                                      null,
                                      start,
                                      DateTime.Now.Ticks);

            return result;
        }

        /// <summary>
        /// Loads every control of one page into a list DTO, reading either the live or the draft
        /// controls through the shared select procedure. Each row becomes an ILPMaintPageControlDTO
        /// with nullable columns given defaults, style settings decoded from PropertiesJson into
        /// numeric ids, and optional columns read only when the result set carries them.
        /// </summary>
        public ILPMaintPageControlListDTO LoadPageControls(bool isLive, int pageId)
        {
            string mName = StringUtils.ShortenFullNamespace(MethodBase.GetCurrentMethod().Name);
            string source = _ClassName + "." + mName;
            long start = DateTime.Now.Ticks;

            // The DTO starts without Success set to true, and only a full pass over all rows sets
            // it.
            ILPMaintPageControlListDTO results = new ILPMaintPageControlListDTO();

            //validation
            if (string.IsNullOrEmpty(_ConnectionString))
            {
                // The call is refused before any SQL runs, with the same text as both the
                // user-facing and the detailed message.
                results.FriendlyMsg = source + ": ConnectionString is Missing";
                results.ErrMsg = source + ": ConnectionString is Missing";
                results.Success = false;
                return results;
            }

            // The isLive flag only switches the data type string, and both cases share the
            // procedure, the parameters and the row mapping below.
            string storedProc = _SelectMaintDataSP;
            string dataType = "ILP_DRAFTPAGECONTROLS";
            if (isLive) { dataType = "ILP_LIVEPAGECONTROLS"; }

            try
            {
                // The connection stays closed because Fill opens and closes it on its own.
                using (SqlConnection conn = new SqlConnection(_ConnectionString))
                {
                    SqlParameter pType = new SqlParameter("@DataType", dataType);
                    SqlParameter pId = new SqlParameter("@SelectID", pageId);

                    using (SqlCommand cmd = new SqlCommand(storedProc, conn))
                    {
                        cmd.CommandTimeout = _TimeoutSeconds;
                        cmd.CommandType = CommandType.StoredProcedure;
                        cmd.Parameters.Add(pType);
                        cmd.Parameters.Add(pId);

                        SqlDataAdapter da = new SqlDataAdapter(cmd);
                        DataSet ds = new DataSet();
                        da.Fill(ds);

                        // ResultCount is the raw row count set before mapping, so a row that later
                        // fails to map makes the catch reset it to 0.
                        results.ResultCount = ds.Tables[0].Rows.Count;

                        // If mapping throws partway through, items already added stay in DTOlist
                        // while Success is false.
                        foreach (DataRow aRow in ds.Tables[0].Rows)
                        {
                            ILPMaintPageControlDTO item = new ILPMaintPageControlDTO();
                            // Id is read without a DBNull check, so the procedure must always
                            // return a non-null Id for every row.
                            item.PageControlId = Convert.ToInt32(aRow["Id"]);
                            // PageId is taken from the argument rather than from the row.
                            item.PageId = pageId;
                            item.SystemName = "";
                            // Text columns default to "" so callers never get null for them.
                            if (!Convert.IsDBNull(aRow["Name"])) { item.SystemName = Convert.ToString(aRow["Name"]); }
                            item.Label = "";
                            if (!Convert.IsDBNull(aRow["Label"])) { item.Label = Convert.ToString(aRow["Label"]); }
                            item.HelpText = "";
                            if (!Convert.IsDBNull(aRow["HelpText"])) { item.HelpText = Convert.ToString(aRow["HelpText"]); }
                            item.Placeholder = "";
                            if (!Convert.IsDBNull(aRow["Placeholder"])) { item.Placeholder = Convert.ToString(aRow["Placeholder"]); }
                            item.IsUsed = false;
                            // IsUsed is true only when the column holds exactly "USED", compared
                            // case-sensitively, and any other text, such as "used", gives false.
                            if (!IsNullDBvalue(aRow, "LiveControlUsed")) { item.IsUsed = (Convert.ToString(aRow["LiveControlUsed"]) == "USED"); }
                            item.IsRequired = false;
                            // The boolean flags default to false when the column is NULL.
                            if (!IsNullDBvalue(aRow, "IsRequired")) { item.IsRequired = Convert.ToBoolean(aRow["IsRequired"]); }
                            item.IsVisible = false;
                            if (!IsNullDBvalue(aRow, "IsVisible")) { item.IsVisible = Convert.ToBoolean(aRow["IsVisible"]); }
                            // Kind id and name default to 0 and "", but ControlKindDescription is
                            // not reset and keeps the DTO's own default when the kind id is NULL.
                            item.ControlKindId = 0;
                            item.ControlKindName = "";
                            if (!IsNullDBvalue(aRow, "ILP_ControlKindId"))
                            {
                                item.ControlKindId = Convert.ToInt32(aRow["ILP_ControlKindId"]);
                                // The kind name and description are read only when the kind id is
                                // present, and are then converted without their own NULL checks.
                                item.ControlKindName = Convert.ToString(aRow["ControlKindName"]);
                                item.ControlKindDescription = Convert.ToString(aRow["ControlKindDescription"]);
                            }
                            item.OrderBy = 0;
                            if (!IsNullDBvalue(aRow, "OrderBy")) { item.OrderBy = Convert.ToInt32(aRow["OrderBy"]); }
                            // Length stays null rather than 0 when the column is NULL, so callers
                            // can tell "no limit given" from a length of zero.
                            item.Length = null;
                            if (!IsNullDBvalue(aRow, "Length")) { item.Length = Convert.ToInt32(aRow["Length"]); }

                            item.Fontcolour = "";
                            // Style values are decoded from the JSON only when the column is
                            // non-null and non-empty, and otherwise the style fields keep their
                            // defaults, with Fontcolour "" and the rest as the DTO leaves them.
                            if (!IsNullDBvalue(aRow, "PropertiesJson"))
                            {
                                // The list of unrecognised properties produced by FromJson is
                                // collected but not used further.
                                List<string> unusedProps = new List<string>();
                                string json = Convert.ToString(aRow["PropertiesJson"]);
                                if (!string.IsNullOrEmpty(json))
                                {
                                    // Properties are applied in the order FromJson returns them,
                                    // so when two properties write the same field, the later one
                                    // wins.
                                    foreach (ControlPropertyJSON prop in ControlPropertyJSON.FromJson(json, out unusedProps))
                                    {
                                        // Only Style-category properties are applied, and any
                                        // other category in the JSON is ignored here.
                                        if (prop.PropertyCatDef == ControlPropertyJSON.PropertyCat.Style)
                                        {
                                            // The property name picks the target field, and a
                                            // property whose name matches none of the branches
                                            // changes nothing. The dateFormat and timeFormat
                                            // branches both write DateTimeFormat, so if both are
                                            // present, whichever comes later is kept. A value that
                                            // Convert.ToBoolean cannot convert throws, and the
                                            // outer catch then fails the whole load.
                                            if (prop.Name == ControlPropertyJSON.Types.labelLeft) 
                                            { 
                                                if (Convert.ToBoolean(prop.Value)) 
                                                { 
                                                    // A true labelLeft gives PositionID 1 and false
                                                    // gives 2, while a control with no labelLeft
                                                    // property keeps the DTO default.
                                                    item.PositionID = 1; //Left
                                                }
                                                else                                                 
                                                { 
                                                    item.PositionID = 2; //Top 
                                                }
                                            }                                            
                                            else if (prop.Name == ControlPropertyJSON.Types.labelFontSize)
                                            {
                                                // Only the five exact strings are mapped. For
                                                // example "12px" gives FontsizeID 3, while "12 px"
                                                // or "13px" match nothing and leave FontsizeID
                                                // unchanged.
                                                string theFontSize = Convert.ToString(prop.Value);
                                                if (theFontSize == "8px") { item.FontsizeID = 1; }   // Smaller
                                                else if (theFontSize == "10px") { item.FontsizeID = 2; } // Small
                                                else if (theFontSize == "12px") { item.FontsizeID = 3; } //Normal
                                                else if (theFontSize == "14px") { item.FontsizeID = 4; } //Larger
                                                else if (theFontSize == "16px") { item.FontsizeID = 5; } //Largest
                                            }
                                            else if (prop.Name == ControlPropertyJSON.Types.controlWidth) 
                                            {
                                                // These are separate if statements rather than an
                                                // else-if chain, but the strings are distinct, so at
                                                // most one matches: "60%" gives WidthID 3, and an
                                                // unlisted width such as "50%" leaves WidthID
                                                // unchanged.
                                                string theCtrlWidth = Convert.ToString(prop.Value);
                                                if (theCtrlWidth == "20%") { item.WidthID = 1; } //Extra-Narrow, 
                                                if (theCtrlWidth == "40%") { item.WidthID = 2; } //Narrow, 
                                                if (theCtrlWidth == "60%") { item.WidthID = 3; } //Normal, 
                                                if (theCtrlWidth == "80%") { item.WidthID = 4; } //Wide,
                                                if (theCtrlWidth == "100%") { item.WidthID = 5; } //Extra-Wide                                                
                                            }
                                            else if (prop.Name == ControlPropertyJSON.Types.labelFontColour) 
                                            { 
                                                // An empty or missing colour value stores "" and any
                                                // other text is stored as given, with no check of
                                                // its format.
                                                if (string.IsNullOrEmpty(Convert.ToString(prop.Value)))
                                                {
                                                    item.Fontcolour = ""; //None
                                                }
                                                else
                                                {
                                                    item.Fontcolour = Convert.ToString(prop.Value); //Custom
                                                }
                                                
                                            }
                                            else if (prop.Name == ControlPropertyJSON.Types.labelBold) { item.IsBold = Convert.ToBoolean(prop.Value); } //FontBold
                                            else if (prop.Name == ControlPropertyJSON.Types.labelItalic) { item.IsItalic = Convert.ToBoolean(prop.Value); } //FontItalic
                                            else if (prop.Name == ControlPropertyJSON.Types.labelUnderline) { item.IsUnderline = Convert.ToBoolean(prop.Value); } //Underlined

                                            else if (prop.Name == ControlPropertyJSON.Types.dateFormat) { item.DateTimeFormat = Convert.ToString(prop.Value); } //Date Format
                                            else if (prop.Name == ControlPropertyJSON.Types.timeFormat) { item.DateTimeFormat = Convert.ToString(prop.Value); } //Time Format
                                        }
                                    }
                                }
                            }

                            // ImageId uses -1 for "none", both when the column is absent and when
                            // it is NULL.
                            item.ImageId = -1;
                            // Columns.Contains guards the optional columns, so this mapping also
                            // works for result sets that do not include them.
                            if (aRow.Table.Columns.Contains("OGP_ImageId")) 
                            { 
                                if (!IsNullDBvalue(aRow, "OGP_ImageId"))
                                {
                                    item.ImageId = Convert.ToInt32(aRow["OGP_ImageId"]);
                                }
                            }

                            item.IsShowOnGroupProfile = false;
                            if (aRow.Table.Columns.Contains("IsShowOnGroupProfile")) 
                            { 
                                if (!IsNullDBvalue(aRow, "IsShowOnGroupProfile"))
                                {
                                    item.IsShowOnGroupProfile = Convert.ToBoolean(aRow["IsShowOnGroupProfile"]);
                                }
                            }

                            // AdditionalInfo follows the same rule: "" when the column is absent
                            // or NULL.
                            item.AdditionalInfo = "";
                            if (aRow.Table.Columns.Contains("AdditionalInfo"))
                            {
                                if (!IsNullDBvalue(aRow, "AdditionalInfo"))
                                {
                                    item.AdditionalInfo = Convert.ToString(aRow["AdditionalInfo"]);
                                }
                            }

                            // ControlDataSourceId uses -1 for "none", and the other data-source
                            // fields are filled only in the branch below.
                            item.ControlDataSourceId = -1;
                            if (aRow.Table.Columns.Contains("ILP_ControlDataSourceId")) 
                            { 
                                if (!IsNullDBvalue(aRow, "ILP_ControlDataSourceId"))
                                {
                                    // When ILP_ControlDataSourceId is present and non-null, the
                                    // result set must also carry these five columns, and
                                    // OGP_DataSourceId must not be NULL, or the conversion throws
                                    // and the whole load fails.
                                    item.OGPDataSourceId = Convert.ToInt32(aRow["OGP_DataSourceId"]);
                                    item.ControlDataSourceId = Convert.ToInt32(aRow["ILP_ControlDataSourceId"]);
                                    item.DataSourceTableName = Convert.ToString(aRow["DatasourceTableName"]);
                                    item.DataSourceColumnsCsv = Convert.ToString(aRow["DatasourceColumnsCsv"]);
                                    item.DataSourceOrderBy = Convert.ToString(aRow["DatasourceOrderBy"]);
                                    item.DataSourceColumnsJson = Convert.ToString(aRow["DatasourceColumnsJson"]);
                                }                                
                            }

                            // Rows are added in the order the procedure returns them, since
                            // nothing here sorts by OrderBy.
                            results.DTOlist.Add(item);
                        }
                        // Success is set only after every row has mapped without an exception.
                        results.Success = true;
                    }
                }
            }
            catch (Exception ex)
            {
                // The same case-insensitive "TIMEOUT" test picks which user-facing message is
                // shown, while ErrMsg always gets the full text.
                string msg = "SQL Error from " + source + " (" + storedProc + "): " + ex.Message;
                if (msg.ToUpper().Contains("TIMEOUT"))
                {
                    results.FriendlyMsg = "The SQL Operation Timed out";
                }
                else
                {
                    results.FriendlyMsg = "A SQL error has occured (" + source + ")";
                }
                Trace.TraceErrorDAL(_SessionId,
                                    source,
                                    msg, _ConnectionString, ex, _UserName);
                // The full technical message, including procedure name and exception text, goes to
                // ErrMsg, and FriendlyMsg stays generic.
                results.ErrMsg = msg;
                results.ResultCount = 0;
                results.Success = false;
            }

            // Unlike the scalar methods, this one passes the result DTO to the timing trace.
            Trace.TraceTimeDifference(_SessionId,
                                      source,
                                      results,
                                      start,
                                      DateTime.Now.Ticks);

            return results;
        }


        /// <summary>
        /// Loads the fixed controls of a page using the "ILP_FIXEDPAGECONTROLS" data type and maps
        /// a smaller set of columns than LoadPageControls. It adds the IsSystemVisibleLock flag and
        /// skips JSON styling and the optional image and data-source columns.
        /// </summary>
        public ILPMaintPageControlListDTO LoadFixedPageControls(bool isLive, int pageId)
        {
            string mName = StringUtils.ShortenFullNamespace(MethodBase.GetCurrentMethod().Name);
            string source = _ClassName + "." + mName;
            long start = DateTime.Now.Ticks;

            ILPMaintPageControlListDTO results = new ILPMaintPageControlListDTO();

            //validation
            if (string.IsNullOrEmpty(_ConnectionString))
            {
                results.FriendlyMsg = source + ": ConnectionString is Missing";
                results.ErrMsg = source + ": ConnectionString is Missing";
                results.Success = false;
                return results;
            }

            string storedProc = _SelectMaintDataSP;
            // The data type is fixed here, so the same query runs for live and draft calls.
            string dataType = "ILP_FIXEDPAGECONTROLS"; 

            try
            {
                using (SqlConnection conn = new SqlConnection(_ConnectionString))
                {
                    SqlParameter pType = new SqlParameter("@DataType", dataType);
                    SqlParameter pId = new SqlParameter("@SelectID", pageId);

                    using (SqlCommand cmd = new SqlCommand(storedProc, conn))
                    {
                        cmd.CommandTimeout = _TimeoutSeconds;
                        cmd.CommandType = CommandType.StoredProcedure;
                        cmd.Parameters.Add(pType);
                        cmd.Parameters.Add(pId);

                        SqlDataAdapter da = new SqlDataAdapter(cmd);
                        DataSet ds = new DataSet();
                        da.Fill(ds);

                        // As in LoadPageControls, the count is set before mapping and reset to 0
                        // if any row throws.
                        results.ResultCount = ds.Tables[0].Rows.Count;

                        foreach (DataRow aRow in ds.Tables[0].Rows)
                        {
                            ILPMaintPageControlDTO item = new ILPMaintPageControlDTO();
                            // Id must be non-null in every row, and PageId comes from the argument
                            // rather than the row.
                            item.PageControlId = Convert.ToInt32(aRow["Id"]);
                            item.PageId = pageId;
                            item.SystemName = "";
                            if (!Convert.IsDBNull(aRow["Name"])) { item.SystemName = Convert.ToString(aRow["Name"]); }
                            item.Label = "";
                            if (!Convert.IsDBNull(aRow["Label"])) { item.Label = Convert.ToString(aRow["Label"]); }
                           
                            item.IsRequired = false;
                            if (!IsNullDBvalue(aRow, "IsRequired")) { item.IsRequired = Convert.ToBoolean(aRow["IsRequired"]); }
                            item.IsVisible = false;
                            if (!IsNullDBvalue(aRow, "IsVisible")) { item.IsVisible = Convert.ToBoolean(aRow["IsVisible"]); }
                            // IsSystemVisibleLock is read like the other flags: false when NULL.
                            item.IsSystemVisibleLock = false;
                            if (!IsNullDBvalue(aRow, "IsSystemVisibleLock")) { item.IsSystemVisibleLock = Convert.ToBoolean(aRow["IsSystemVisibleLock"]); }
                            item.ControlKindId = 0;
                            item.ControlKindName = "";
                            if (!IsNullDBvalue(aRow, "ILP_ControlKindId"))
                            {
                                item.ControlKindId = Convert.ToInt32(aRow["ILP_ControlKindId"]);
                                item.ControlKindName = Convert.ToString(aRow["ControlKindName"]);
                                item.ControlKindDescription = Convert.ToString(aRow["ControlKindDescription"]);
                            }

                            // Fields this mapping does not set, such as HelpText, Placeholder,
                            // OrderBy and the style ids, keep whatever defaults the DTO defines.
                            results.DTOlist.Add(item);
                        }
                        results.Success = true;
                    }
                }
            }
            catch (Exception ex)
            {
                string msg = "SQL Error from " + source + " (" + storedProc + "): " + ex.Message;
                if (msg.ToUpper().Contains("TIMEOUT"))
                {
                    results.FriendlyMsg = "The SQL Operation Timed out";
                }
                else
                {
                    results.FriendlyMsg = "A SQL error has occured (" + source + ")";
                }
                Trace.TraceErrorDAL(_SessionId,
                                    source,
                                    msg, _ConnectionString, ex, _UserName);
                results.ErrMsg = msg;
                results.ResultCount = 0;
                results.Success = false;
            }

            Trace.TraceTimeDifference(_SessionId,
                                      source,
                                      results,
                                      start,
                                      DateTime.Now.Ticks);

            return results;
        }


        /// <summary>
        /// Loads the lookup entries of one fixed page control, sending the control id as the select
        /// id with the "ILP_FIXEDPAGECONTROLLOOKUPS" data type. It returns them as a list DTO with
        /// the same Success, FriendlyMsg and ErrMsg conventions as the page-control loaders.
        /// </summary>
        public ILPMaintPageControlLookupListDTO LoadFixedPageControlLookupData(int controlId)
        {
            string mName = StringUtils.ShortenFullNamespace(MethodBase.GetCurrentMethod().Name);
            string source = _ClassName + "." + mName;
            long start = DateTime.Now.Ticks;

            ILPMaintPageControlLookupListDTO results = new ILPMaintPageControlLookupListDTO();

            //validation
            if (string.IsNullOrEmpty(_ConnectionString))
            {
                results.FriendlyMsg = source + ": ConnectionString is Missing";
                results.ErrMsg = source + ": ConnectionString is Missing";
                results.Success = false;
                return results;
            }

            string storedProc = _SelectMaintDataSP;
            string dataType = "ILP_FIXEDPAGECONTROLLOOKUPS";

            try
            {
                using (SqlConnection conn = new SqlConnection(_ConnectionString))
                {
                    SqlParameter pType = new SqlParameter("@DataType", dataType);
                    // The control id, not a page id, is what the shared select procedure receives
                    // as @SelectID for this data type.
                    SqlParameter pId = new SqlParameter("@SelectID", controlId);

                    using (SqlCommand cmd = new SqlCommand(storedProc, conn))
                    {
                        cmd.CommandTimeout = _TimeoutSeconds;
                        cmd.CommandType = CommandType.StoredProcedure;
                        cmd.Parameters.Add(pType);
                        cmd.Parameters.Add(pId);

                        SqlDataAdapter da = new SqlDataAdapter(cmd);
                        DataSet ds = new DataSet();
                        da.Fill(ds);

                        results.ResultCount = ds.Tables[0].Rows.Count;

                        foreach (DataRow aRow in ds.Tables[0].Rows)
                        {
                            ILPMaintPageControlLookupDTO item = new ILPMaintPageControlLookupDTO();
                            item.Id = Convert.ToInt32(aRow["Id"]);
                            // Every lookup item is tagged with the requested control id rather
                            // than one read from the row.
                            item.PageControlId = controlId;
                            item.Name = "";
                            if (!Convert.IsDBNull(aRow["Name"])) { item.Name = Convert.ToString(aRow["Name"]); }
                                      
                            // A NULL IsVisible means hidden, and a NULL OrderBy means 0.
                            item.IsVisible = false;
                            if (!IsNullDBvalue(aRow, "IsVisible")) { item.IsVisible = Convert.ToBoolean(aRow["IsVisible"]); }
                            item.OrderBy = 0;
                            if (!IsNullDBvalue(aRow, "OrderBy")) { item.OrderBy = Convert.ToInt32(aRow["OrderBy"]); }

                            // Entries keep the procedure's row order.
                            results.DTOlist.Add(item);
                        }
                        results.Success = true;
                    }
                }
            }
            catch (Exception ex)
            {
                string msg = "SQL Error from " + source + " (" + storedProc + "): " + ex.Message;
                if (msg.ToUpper().Contains("TIMEOUT"))
                {
                    results.FriendlyMsg = "The SQL Operation Timed out";
                }
                else
                {
                    results.FriendlyMsg = "A SQL error has occured (" + source + ")";
                }
                Trace.TraceErrorDAL(_SessionId,
                                    source,
                                    msg, _ConnectionString, ex, _UserName);
                results.ErrMsg = msg;
                results.ResultCount = 0;
                results.Success = false;
            }

            Trace.TraceTimeDifference(_SessionId,
                                      source,
                                      results,
                                      start,
                                      DateTime.Now.Ticks);

            return results;
        }


        /// <summary>
        /// Inserts or updates one draft page control through the update procedure, with opType
        /// passed straight through for the procedure to interpret. On success it returns Success
        /// true and the procedure's positive scalar in ResultID. A zero scalar gives "No changes to
        /// Save", and a negative one, a null one or a missing draft page each give a failed result.
        /// </summary>
        public BaseDTO SavePageControlData(string opType, int userId, int livePageId, int draftPageId, int pageControlId, int controlKindId, string controlName, string controlLabel, string controlHelpText, string controlPlaceholder, bool isRequired, bool isVisible, int orderBy, int? fieldLength, string jsonProperties = "", int? imageId = 0, int? dataSourceId = 0, bool isShowOnGroupProfile = false, string additionalInfo = "")
        {
            string mName = StringUtils.ShortenFullNamespace(MethodBase.GetCurrentMethod().Name);
            string source = _ClassName + "." + mName;
            long start = DateTime.Now.Ticks;

            // The result starts as a failure with "could Not be Updated" messages, so any path
            // that never sets Success returns those texts, including a procedure that returns no
            // rows.
            BaseDTO results = new BaseDTO { ErrMsg = source + " could Not be Updated", FriendlyMsg = source + " could Not be Updated", Success = false };

            //validation
            if (string.IsNullOrEmpty(_ConnectionString))
            {
                results.FriendlyMsg = source + ": ConnectionString is Missing";
                results.ErrMsg = source + ": ConnectionString is Missing";
                results.Success = false;
                return results;
            }
            // A draft page id of zero or below means "not known", so it is looked up from the live
            // page first.
            if (draftPageId <= 0)
            {
                // The lookup's error codes are all negative: -1 for no draft, -2 for a timeout and
                // -3 for another error.
                draftPageId = GetDraftPageId(livePageId);
            }
            // Any of those codes, or a zero, stops the save here. For example, a draft id of 0 and
            // a live page 42 with no draft row gives -1, and the method returns "Draft Page ID is
            // Missing" without calling the update procedure.
            if (draftPageId <= 0)
            {
                results.FriendlyMsg = results.ErrMsg = "Draft Page ID is Missing";
                results.Success = false;
                return results;
            }

            // Control values go to a separate update procedure, not through the shared select
            // procedure.
            string storedProc = _UpdateControlSP;

            try
            {
                using (SqlConnection conn = new SqlConnection(_ConnectionString))
                {
                    // ExecuteScalar needs an open connection.
                    conn.Open();

                    // Zero or negative image and data-source ids, including the default of 0,
                    // become null, and a null id stays null because a lifted comparison with null
                    // is false.
                    if (imageId <= 0) { imageId = null; }
                    if (dataSourceId <= 0) { dataSourceId = null; }

                    SqlParameter pOpType = new SqlParameter("@OpType", opType);
                    SqlParameter pUserId = new SqlParameter("@UserId", userId);
                    SqlParameter pDraftPageId = new SqlParameter("@DraftPageId", draftPageId);
                    SqlParameter pLivePageId = new SqlParameter("@LivePageId", livePageId);

                    SqlParameter pDraftPageControlId = new SqlParameter("@DraftPageControlId", pageControlId);
                    SqlParameter pControlKindId = new SqlParameter("@ControlKindId", controlKindId);
                    SqlParameter pControlName = new SqlParameter("@ControlName", controlName);
                    SqlParameter pControlLabel = new SqlParameter("@ControlLabel", controlLabel);
                    SqlParameter pControlHelpText = new SqlParameter("@ControlHelpText", controlHelpText);
                    SqlParameter pControlPlaceholder = new SqlParameter("@ControlPlaceholder", controlPlaceholder);
                    SqlParameter pIsRequired = new SqlParameter("@IsRequired", isRequired);
                    SqlParameter pIsVisible = new SqlParameter("@IsVisible", isVisible);
                    SqlParameter pOrderBy = new SqlParameter("@OrderBy", orderBy);
                    // The nullable values fieldLength, imageId and dataSourceId may be null here,
                    // and a SqlParameter whose Value is null rather than DBNull.Value is sent as
                    // no value, so the procedure's own default for that parameter applies.
                    SqlParameter pFieldLength = new SqlParameter("@FieldLength", fieldLength);
                    SqlParameter pJsonProperties = new SqlParameter("@JsonProperties", jsonProperties);
                    SqlParameter pImageId = new SqlParameter("@ImageId", imageId);
                    SqlParameter pDataSourceId = new SqlParameter("@DataSourceId", dataSourceId);
                    SqlParameter pIsShowOnGroupProfile = new SqlParameter("@IsShowOnGroupProfile", isShowOnGroupProfile);
                    SqlParameter pAdditionalInfo = new SqlParameter("@AdditionalInfo", additionalInfo);
                    

                    using (SqlCommand cmd = new SqlCommand(storedProc, conn))
                    {
                        cmd.CommandTimeout = _TimeoutSeconds;
                        cmd.CommandType = CommandType.StoredProcedure;
                        cmd.Parameters.Add(pOpType);
                        cmd.Parameters.Add(pUserId);
                        cmd.Parameters.Add(pDraftPageId);
                        cmd.Parameters.Add(pLivePageId);                        
                        
                        cmd.Parameters.Add(pDraftPageControlId);
                        cmd.Parameters.Add(pControlKindId);
                        cmd.Parameters.Add(pControlName);
                        cmd.Parameters.Add(pControlLabel);
                        cmd.Parameters.Add(pControlHelpText);
                        cmd.Parameters.Add(pControlPlaceholder);
                        cmd.Parameters.Add(pIsRequired);
                        cmd.Parameters.Add(pIsVisible);
                        cmd.Parameters.Add(pOrderBy);
                        cmd.Parameters.Add(pFieldLength);
                        cmd.Parameters.Add(pJsonProperties);
                        cmd.Parameters.Add(pImageId);
                        cmd.Parameters.Add(pDataSourceId);
                        cmd.Parameters.Add(pIsShowOnGroupProfile);
                        cmd.Parameters.Add(pAdditionalInfo);
                        

                        // Only the first column of the first row is read, and null means the
                        // procedure returned no rows, which leaves the failure defaults set above
                        // in place.
                        object tmp = cmd.ExecuteScalar();
                        if (tmp != null)
                        {
                            // The unboxing cast requires the scalar to be a SQL int, and a DBNull
                            // or any other type throws InvalidCastException, which the catch
                            // reports as a failed save.
                            Int32 tmp2 = (Int32)tmp;

                            // A zero return is reported as "No changes to Save" with Success
                            // false.
                            if (tmp2 == 0)
                            {
                                results.ErrMsg = results.FriendlyMsg = "No changes to Save";
                                results.Success = false;
                            }
                            else if (tmp2 > 0)
                            {
                                // A positive return is the success case. For example, a scalar of
                                // 17 gives Success true and ResultID 17.
                                results.Success = true;
                                results.ResultID = tmp2;
                            }
                            else
                            {
                                // A negative return fails but keeps the initial "could Not be
                                // Updated" messages.
                                results.Success = false;
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // The same "TIMEOUT" substring test chooses between the timeout message and the
                // generic save-failure message.
                string msg = "SQL Error from " + source + " (" + storedProc + "): " + ex.Message;
                if (msg.ToUpper().Contains("TIMEOUT"))
                {
                    results.FriendlyMsg = "The SQL Operation Timed out";
                }
                else
                {
                    results.FriendlyMsg = "An error occured Saving ILP Page Control data";
                }
                Trace.TraceErrorDAL(_SessionId,
                                    source,
                                    msg, _ConnectionString, ex, _UserName);
                // ErrMsg gets the full technical text, and ResultCount is zeroed together with
                // Success.
                results.ErrMsg = msg;
                results.ResultCount = 0;
                results.Success = false;
            }

            // The timing trace runs for every path that reaches the SQL call, but the two early
            // returns for a missing connection string and a missing draft page skip it.
            Trace.TraceTimeDifference(_SessionId,
                                      source,
                                      results,
                                      start,
                                      DateTime.Now.Ticks);

            return results;
        }
    }
}
