/*
 * Wraps seven stored-procedure calls that change, copy and read page-control data for draft and
 * live pages. Each call reports its outcome through a DTO's Success, ResultID or DTOlist, ErrMsg
 * and FriendlyMsg fields instead of throwing. Every method first refuses to run without
 * _ConnectionString, then creates a new SqlConnection, binds named parameters, and either reads a
 * scalar status or fills a DataSet. The save methods map integer status codes to success or to
 * fixed messages, while the two copy methods parse a text reply whose leading minus sign marks
 * failure. Any exception is caught, classed as a timeout or a general SQL error by its message
 * text, logged through Trace.TraceErrorDAL and turned into a failed result; elapsed time is traced
 * on every path that gets past the input checks.
 */
using System;
using System.Data;
using System.Reflection;
using System.Data.SqlClient;
using TC.DAL.Utils;
using TC.DAL.DataMGT.DTO;

namespace TC.DAL.DataMGT
{
  public partial class ILPMaintMGR : BaseMGR
  {
    #region "  Public methods  "

    /// <summary>
    /// Calls _UpdateControlColumnsSP with the fixed operation code DELETE_UNUSED_COLUMNS for one
    /// draft page control. It passes pageControlColumnIDs through unparsed as a single string, so
    /// its format is whatever the procedure expects, and maps the scalar status the procedure
    /// returns onto a BaseDTO.
    /// </summary>
    public BaseDTO DeleteUnusedPageControlColumnData(int userId, int draftPageControlId, string pageControlColumnIDs)
    {
      // The reflected method name is prefixed with _ClassName and a dot, so log entries and
      // default messages name both the class and the method.
      string tmpMethodName = StringUtils.ShortenFullNamespace(MethodBase.GetCurrentMethod().Name); 
      string MethodName = _ClassName + "." + tmpMethodName;
      // Start timestamp in DateTime ticks (100-nanosecond units). It is paired with a second
      // reading in the final TraceTimeDifference call to log how long the call took.
      long ticks1 = System.DateTime.Now.Ticks;
      // Starts as a failure: unless a later branch sets Success, the caller receives this generic
      // text. That happens when the procedure returns no row (retVal null) or an unrecognised
      // negative code.
      BaseDTO result = new BaseDTO { ErrMsg = MethodName + " could Not be Updated", FriendlyMsg = MethodName + " could Not be Updated", Success = false };

      // Early returns here and below skip the closing TraceTimeDifference, so rejected calls leave
      // no timing entry.
      if (String.IsNullOrEmpty(_ConnectionString)) {
        result.FriendlyMsg = MethodName + ": ConnectionString is Missing";
        result.ErrMsg = MethodName + ": ConnectionString is Missing";
        result.Success = false;
        return result;
      }

      // Zero and negative ids are rejected before any connection is created.
      if (draftPageControlId <= 0) {
        result.FriendlyMsg = result.ErrMsg = "Draft Page Control ID is Missing";
        result.Success = false;
        return result;
      }

      string SpName = _UpdateControlColumnsSP;
      string OpType = "DELETE_UNUSED_COLUMNS";
      try
      {
        // The using blocks dispose the command and the connection even when ExecuteScalar throws,
        // so the exception reaches the catch below with the connection already closed.
        using (SqlConnection myConnection = new SqlConnection(_ConnectionString))
        {
          myConnection.Open();

          SqlParameter parmOpType = new SqlParameter("@OpType", OpType);
          SqlParameter parmUserId = new SqlParameter("@UserId", userId);
          SqlParameter parmDraftPageControlId = new SqlParameter("@DraftPageControlId", draftPageControlId);
          SqlParameter parmPageControlColumnList = new SqlParameter("@PageControlColumnList", pageControlColumnIDs);

          // CommandType.StoredProcedure makes SpName be treated as a procedure name, and SqlClient
          // binds the parameters by name, so the order of the Add calls does not matter.
          using (SqlCommand myCommand = new SqlCommand(SpName, myConnection))
          {
            myCommand.CommandTimeout = _TimeoutSeconds;
            myCommand.CommandType = CommandType.StoredProcedure;
            myCommand.Parameters.Add(parmOpType);
            myCommand.Parameters.Add(parmUserId);
            myCommand.Parameters.Add(parmDraftPageControlId);
            myCommand.Parameters.Add(parmPageControlColumnList);

            // ExecuteScalar reads the first column of the first row. The cast below requires that
            // value to be a boxed int, so DBNull or another numeric type throws
            // InvalidCastException and is reported through the catch as a SQL error.
            Object retVal = myCommand.ExecuteScalar();
            if (retVal != null)
            {
              int tmpId = (int)retVal;
              // Status mapping: 0 or any positive value is success and becomes ResultID; -1 and -2
              // get specific messages; any other negative keeps the default failure text. Example:
              // a reply of 7 gives Success true and ResultID 7.
              if (tmpId == 0)
              {
                result.Success = true;
                result.ResultID = tmpId;
              }
              else if (tmpId > 0)
              {
                result.Success = true;
                result.ResultID = tmpId;
              }
              else if (tmpId == -1)
              {
                result.ErrMsg = result.FriendlyMsg = "UserID Not Found";
                result.Success = false;
              }
              else if (tmpId == -2)
              {
                result.ErrMsg = result.FriendlyMsg = "PageControlId Not Found";
                result.Success = false;
              }
              else
              {
                result.Success = false;
              }
            }
          }
        }
      }
      catch (Exception ex)
      {
        string tmpErrmsg = "SQL Error from " + MethodName + " (" + SpName + "): " + ex.Message;
        // Timeout detection is a case-insensitive text match on the combined message. A message
        // that mentions a timeout gets the shorter timeout text in FriendlyMsg, while ErrMsg keeps
        // the full detail.
        if (tmpErrmsg.ToUpper().Contains("TIMEOUT"))
        {
          result.FriendlyMsg = "The SQL Operation Timed out";
        }
        else
        {
          result.FriendlyMsg = "An error occured Saving ILP Page Control Column data";
        }

        // The error is logged before ErrMsg is overwritten, and ResultCount is zeroed so callers
        // do not read a stale count.
        Trace.TraceErrorDAL(_SessionId, MethodName, tmpErrmsg, _ConnectionString, ex, _UserName);
        result.ErrMsg = tmpErrmsg;
        result.ResultCount = 0;
        result.Success = false;
      }

      // Runs for successes, status failures and caught exceptions alike, logging the result
      // together with the start and end ticks.
      Trace.TraceTimeDifference(_SessionId, MethodName, result, ticks1, System.DateTime.Now.Ticks);
      return result;
    }
    public BaseDTO SavePageControlColumnOptionData(int userId, int draftPageControlId, int parentId, string pageControlOptions)
    {
      string tmpMethodName = StringUtils.ShortenFullNamespace(MethodBase.GetCurrentMethod().Name); 
      string MethodName = _ClassName + "." + tmpMethodName;
      long ticks1 = System.DateTime.Now.Ticks;
      BaseDTO result = new BaseDTO { ErrMsg = MethodName + " could Not be Updated", FriendlyMsg = MethodName + " could Not be Updated", Success = false };

      if (String.IsNullOrEmpty(_ConnectionString)) {
        result.FriendlyMsg = MethodName + ": ConnectionString is Missing";
        result.ErrMsg = MethodName + ": ConnectionString is Missing";
        result.Success = false;
        return result;
      }

      // A non-positive draftPageControlId stops the call even though that value is not passed on;
      // parentId has no such check.
      if (draftPageControlId <= 0) {
        result.FriendlyMsg = result.ErrMsg = "Draft Page Control ID is Missing";
        result.Success = false;
        return result;
      }

      string SpName = _UpdateGridColumnOptionsSP;
      try
      {
        using (SqlConnection myConnection = new SqlConnection(_ConnectionString))
        {
          myConnection.Open();

          SqlParameter parmUserId = new SqlParameter("@UserId", userId);
          SqlParameter parmPageControlColumnId = new SqlParameter("@DraftGridColumnId", parentId);
          SqlParameter parmDraftPageControlGridColumnOptionList = new SqlParameter("@GridColumnOptionList", pageControlOptions);

          using (SqlCommand myCommand = new SqlCommand(SpName, myConnection))
          {
            myCommand.CommandTimeout = _TimeoutSeconds;
            myCommand.CommandType = CommandType.StoredProcedure;
            myCommand.Parameters.Add(parmUserId);
            myCommand.Parameters.Add(parmPageControlColumnId);
            myCommand.Parameters.Add(parmDraftPageControlGridColumnOptionList);

            // Uses the same scalar contract as DeleteUnusedPageControlColumnData. 0 or positive is
            // success, -1 and -2 carry messages, no row leaves the default failure, and a non-int
            // scalar throws on the cast.
            Object retVal = myCommand.ExecuteScalar();
            if (retVal != null)
            {
              int tmpId = (int)retVal;
              if (tmpId == 0)
              {
                result.Success = true;
                result.ResultID = tmpId;
              }
              else if (tmpId > 0)
              {
                result.Success = true;
                result.ResultID = tmpId;
              }
              else if (tmpId == -1)
              {
                result.ErrMsg = result.FriendlyMsg = "UserID Not Found";
                result.Success = false;
              }
              else if (tmpId == -2)
              {
                result.ErrMsg = result.FriendlyMsg = "PageControlGridColumn Id Not Found";
                result.Success = false;
              }
              else
              {
                result.Success = false;
              }
            }
          }
        }
      }
      catch (Exception ex)
      {
        string tmpErrmsg = "SQL Error from " + MethodName + " (" + SpName + "): " + ex.Message;
        if (tmpErrmsg.ToUpper().Contains("TIMEOUT"))
        {
          result.FriendlyMsg = "The SQL Operation Timed out";
        }
        else
        {
          result.FriendlyMsg = "An error occured Saving ILP Page Control Grid Column Option data";
        }

        Trace.TraceErrorDAL(_SessionId, MethodName, tmpErrmsg, _ConnectionString, ex, _UserName);
        result.ErrMsg = tmpErrmsg;
        result.ResultCount = 0;
        result.Success = false;
      }

      Trace.TraceTimeDifference(_SessionId, MethodName, result, ticks1, System.DateTime.Now.Ticks);
      return result;
    }
    /// <summary>
    /// Sends one control data source definition to _UpdateControlDataSourceSP. opType is forwarded
    /// unchanged, so the action the procedure takes depends on the caller's code. Unlike the column
    /// methods, there is no id check, and a zero status counts as failure.
    /// </summary>
    public BaseDTO SavePageControlDataSourceData(string opType, int userId, int controlDataSourceId, int OGPdataSourceId, string systemName, string tableViewName, string columnsCSV, string columnsJSON, bool isActive, string orderBy)
    {
      string tmpMethodName = StringUtils.ShortenFullNamespace(MethodBase.GetCurrentMethod().Name);
      string MethodName = _ClassName + "." + tmpMethodName;
      long ticks1 = System.DateTime.Now.Ticks;
      BaseDTO result = new BaseDTO { ErrMsg = MethodName + " could Not be Updated", FriendlyMsg = MethodName + " could Not be Updated", Success = false };

      if (String.IsNullOrEmpty(_ConnectionString)) {
        result.FriendlyMsg = MethodName + ": ConnectionString is Missing";
        result.ErrMsg = MethodName + ": ConnectionString is Missing";
        result.Success = false;
        return result;
      }

      string SpName = _UpdateControlDataSourceSP;
      try
      {
        using (SqlConnection myConnection = new SqlConnection(_ConnectionString))
        {
          myConnection.Open();

          SqlParameter parmOpType = new SqlParameter("@OpType", opType);
          SqlParameter parmUserId = new SqlParameter("@UserId", userId);
          SqlParameter parmControlDataSourceId = new SqlParameter("@ControlDataSourceId", controlDataSourceId);
          // systemName is bound as @Name and OGPdataSourceId as @OGP_DataSourceId; every other
          // argument maps to the parameter of the same name.
          SqlParameter parmName = new SqlParameter("@Name", systemName);
          SqlParameter parmTableViewName = new SqlParameter("@TableViewName", tableViewName);
          SqlParameter parmColumnsCSV = new SqlParameter("@ColumnsCSV", columnsCSV);
          SqlParameter parmColumnsJSON = new SqlParameter("@ColumnsJSON", columnsJSON);
          SqlParameter parmOGP_DataSourceId = new SqlParameter("@OGP_DataSourceId", OGPdataSourceId);
          SqlParameter parmIsActive = new SqlParameter("@IsActive", isActive);
          SqlParameter parmOrderBy = new SqlParameter("@OrderBy", orderBy);

          using (SqlCommand myCommand = new SqlCommand(SpName, myConnection))
          {
            myCommand.CommandTimeout = _TimeoutSeconds;
            myCommand.CommandType = CommandType.StoredProcedure;
            myCommand.Parameters.Add(parmOpType);
            myCommand.Parameters.Add(parmUserId);
            myCommand.Parameters.Add(parmControlDataSourceId);
            myCommand.Parameters.Add(parmName);
            myCommand.Parameters.Add(parmTableViewName);
            myCommand.Parameters.Add(parmColumnsCSV);
            myCommand.Parameters.Add(parmColumnsJSON);
            myCommand.Parameters.Add(parmOGP_DataSourceId);
            myCommand.Parameters.Add(parmIsActive);
            myCommand.Parameters.Add(parmOrderBy);

            Object retVal = myCommand.ExecuteScalar();
            if (retVal != null)
            {
              int tmpId = (int)retVal;
              // Here 0 is a failure with the message No changes to Save, not a success as in the
              // column methods. Only a positive value sets Success and ResultID, and any negative
              // keeps the generic failure text. Example: 0 gives Success false, while 12 gives
              // ResultID 12.
              if (tmpId == 0)
              {
                result.ErrMsg = result.FriendlyMsg = "No changes to Save";
                result.Success = false;
              }
              else if (tmpId > 0)
              {
                result.Success = true;
                result.ResultID = tmpId;
              }
              else
              {
                result.Success = false;
              }
            }
          }
        }
      }
      catch (Exception ex)
      {
        string tmpErrmsg = "SQL Error from " + MethodName + " (" + SpName + "): " + ex.Message;
        if (tmpErrmsg.ToUpper().Contains("TIMEOUT"))
        {
          result.FriendlyMsg = "The SQL Operation Timed out";
        }
        else
        {
          result.FriendlyMsg = "An error occured Saving ILP Control DataSource data";
        }

        Trace.TraceErrorDAL(_SessionId, MethodName, tmpErrmsg, _ConnectionString, ex, _UserName);
        result.ErrMsg = tmpErrmsg;
        result.ResultCount = 0;
        result.Success = false;
      }

      Trace.TraceTimeDifference(_SessionId, MethodName, result, ticks1, System.DateTime.Now.Ticks);
      return result;
    }
    /// <summary>
    /// Sends one filter row for a control data source to _UpdateControlDataSourceFilterSP. The
    /// filter object is read only when opType is exactly CREATE (case-sensitive), so other
    /// operations may pass a null filter.
    /// </summary>
    public BaseDTO SavePageControlDataSourceFilter(string opType, int userId, int controlDataSourceId, ILPMaintPageControlDataSourceFilterDTO filter)
    {
      string tmpMethodName = StringUtils.ShortenFullNamespace(MethodBase.GetCurrentMethod().Name);
      string MethodName = _ClassName + "." + tmpMethodName;
      long ticks1 = System.DateTime.Now.Ticks;
      BaseDTO result = new BaseDTO { ErrMsg = MethodName + " could Not be Updated", FriendlyMsg = MethodName + " could Not be Updated", Success = false };

      if (String.IsNullOrEmpty(_ConnectionString)) {
        result.FriendlyMsg = MethodName + ": ConnectionString is Missing";
        result.ErrMsg = MethodName + ": ConnectionString is Missing";
        result.Success = false;
        return result;
      }

      string SpName = _UpdateControlDataSourceFilterSP;
      try
      {
        using (SqlConnection myConnection = new SqlConnection(_ConnectionString))
        {
          myConnection.Open();

          SqlParameter parmOpType = new SqlParameter("@OpType", opType);
          SqlParameter parmUserId = new SqlParameter("@UserId", userId);
          SqlParameter parmControlDataSourceId = new SqlParameter("@ControlDataSourceId", controlDataSourceId);
          // These defaults are sent for every opType other than CREATE: empty strings for the text
          // fields, and @IsActive and @OrderBy created with only a BigInt type and no value
          // assigned.
          SqlParameter parmColumnName = new SqlParameter("@ColumnName", "");
          SqlParameter parmOperatorCode = new SqlParameter("@OperatorCode", "");
          SqlParameter parmValueText = new SqlParameter("@ValueText", "");
          SqlParameter parmJoinCode = new SqlParameter("@JoinCode", "");
          SqlParameter parmIsActive = new SqlParameter("@IsActive", SqlDbType.BigInt);
          SqlParameter parmOrderBy = new SqlParameter("@OrderBy", SqlDbType.BigInt);

          // For CREATE, the defaults are replaced by new parameters built from the filter. The
          // (object) casts pick the name-and-value constructor, so the parameter types are
          // inferred from the filter's values rather than taken from the BigInt setting above.
          if (opType == "CREATE")
          {
            parmColumnName = new SqlParameter("@ColumnName", (object)filter.ColumnName);
            parmOperatorCode = new SqlParameter("@OperatorCode", (object)filter.OperatorCode);
            parmValueText = new SqlParameter("@ValueText", (object)filter.ValueText);
            parmJoinCode = new SqlParameter("@JoinCode", (object)filter.JoinCode);
            parmIsActive = new SqlParameter("@IsActive", (object)filter.IsActive);
            parmOrderBy = new SqlParameter("@OrderBy", (object)filter.OrderBy);
          }

          using (SqlCommand myCommand = new SqlCommand(SpName, myConnection))
          {
            myCommand.CommandTimeout = _TimeoutSeconds;
            myCommand.CommandType = CommandType.StoredProcedure;
            myCommand.Parameters.Add(parmOpType);
            myCommand.Parameters.Add(parmUserId);
            myCommand.Parameters.Add(parmControlDataSourceId);
            myCommand.Parameters.Add(parmColumnName);
            myCommand.Parameters.Add(parmOperatorCode);
            myCommand.Parameters.Add(parmValueText);
            myCommand.Parameters.Add(parmJoinCode);
            myCommand.Parameters.Add(parmIsActive);
            myCommand.Parameters.Add(parmOrderBy);

            Object retVal = myCommand.ExecuteScalar();
            if (retVal != null)
            {
              int tmpId = (int)retVal;
              // Same mapping as SavePageControlDataSourceData: 0 is reported as No changes to
              // Save, a positive value becomes ResultID, and anything else fails with the default
              // text.
              if (tmpId == 0)
              {
                result.ErrMsg = result.FriendlyMsg = "No changes to Save";
                result.Success = false;
              }
              else if (tmpId > 0)
              {
                result.Success = true;
                result.ResultID = tmpId;
              }
              else
              {
                result.Success = false;
              }
            }
          }
        }
      }
      catch (Exception ex)
      {
        string tmpErrmsg = "SQL Error from " + MethodName + " (" + SpName + "): " + ex.Message;
        if (tmpErrmsg.ToUpper().Contains("TIMEOUT"))
        {
          result.FriendlyMsg = "The SQL Operation Timed out";
        }
        else
        {
          result.FriendlyMsg = "An error occured Saving ILP Control DataSource Filter";
        }

        Trace.TraceErrorDAL(_SessionId, MethodName, tmpErrmsg, _ConnectionString, ex, _UserName);
        result.ErrMsg = tmpErrmsg;
        result.ResultCount = 0;
        result.Success = false;
      }

      Trace.TraceTimeDifference(_SessionId, MethodName, result, ticks1, System.DateTime.Now.Ticks);
      return result;
    }
    public BaseDTO CopyPageControlDataToDraft(
                int userId,
                int targetDraftPageId,
                string copyPageType,
                int sourcePageId
                )
    {
      string tmpMethodName = StringUtils.ShortenFullNamespace(MethodBase.GetCurrentMethod().Name); 
      string MethodName = _ClassName + "." + tmpMethodName;
      long ticks1 = System.DateTime.Now.Ticks;
      BaseDTO result = new BaseDTO { ErrMsg = MethodName + " could Not be Updated", FriendlyMsg = MethodName + " could Not be Updated", Success = false };

      if (String.IsNullOrEmpty(_ConnectionString)) {
        result.FriendlyMsg = MethodName + ": ConnectionString is Missing";
        result.ErrMsg = MethodName + ": ConnectionString is Missing";
        result.Success = false;
        return result;
      }

      string SpName = _CopyMaintDataSP;
      try
      {
        using (SqlConnection myConnection = new SqlConnection(_ConnectionString))
        {
          myConnection.Open();

          string tmpDataType = "";

          // LIVE or LIVEDRAFT (exact, case-sensitive) select the live-source code; any other
          // value, including null or empty, selects the draft-source code.
          if (copyPageType == "LIVE" || copyPageType == "LIVEDRAFT")
          {
            tmpDataType = "ILP_COPYLIVEPAGECONTROLSTODRAFT";
          }
          else {
            tmpDataType = "ILP_COPYDRAFTPAGECONTROLSTODRAFT";
          }

          SqlParameter parmDataType = new SqlParameter("@DataType", (object)tmpDataType);
          SqlParameter parmUserId = new SqlParameter("@UserID", (object)userId);
          // The source page is bound to @PageID1 and the target draft page to @PageID2.
          SqlParameter parmSourcePageID = new SqlParameter("@PageID1", (object)sourcePageId);
          SqlParameter parmTargetPageID = new SqlParameter("@PageID2", (object)targetDraftPageId);

          using (SqlCommand myCommand = new SqlCommand(SpName, myConnection))
          {
            myCommand.CommandTimeout = _TimeoutSeconds;
            myCommand.CommandType = CommandType.StoredProcedure;
            myCommand.Parameters.Add(parmDataType);
            myCommand.Parameters.Add(parmUserId);
            myCommand.Parameters.Add(parmSourcePageID);
            myCommand.Parameters.Add(parmTargetPageID);
            // Convert.ToString turns a null or DBNull scalar into an empty string. That string
            // does not start with a minus sign, so it reaches int.Parse, whose FormatException is
            // handled by the catch.
            string id = Convert.ToString(myCommand.ExecuteScalar());
            // A reply that starts with a minus sign is a failure, and the text after the first
            // colon becomes the message; the check is pos > 0 because index 0 holds the minus
            // sign. Example: for -1:abc the colon is at index 2, so the message is abc; a bare -1
            // has no colon and gives empty messages.
            if (id.StartsWith("-"))
            {
              result.Success = false;
              int pos = id.IndexOf(":");
              if (pos > 0)
              {
                result.ErrMsg = result.FriendlyMsg = id.Substring(pos + 1);
              }
              else {
                result.ErrMsg = result.FriendlyMsg = "";
              }
            }
            else
            {
              result.Success = true;
              // Any reply that is not negative must be whole-integer text. int.Parse rejects
              // anything else, and that failure is reported through the catch.
              result.ResultID = int.Parse(id);
            }
          }

        }
      }
      catch (Exception e)
      {
        var tmpErrmsg = "SQL Error from " + MethodName + " (" + SpName + "): " + e.Message;

        if (tmpErrmsg.ToUpper().Contains("TIMEOUT"))
        {
          result.FriendlyMsg = "The SQL Operation Timed out";
        }
        else
        {
          result.FriendlyMsg = "An error occured Saving ILP Page Control data";
        }

        Trace.TraceErrorDAL(_SessionId, MethodName, tmpErrmsg, _ConnectionString, e, _UserName);
        result.ErrMsg = tmpErrmsg;
        result.ResultCount = 0;
        result.Success = false;
      }

      Trace.TraceTimeDifference(_SessionId, MethodName, result, ticks1, System.DateTime.Now.Ticks);
      return result;
    }

    public BaseDTO CopyPageControlDataToLive(
                int userId,
                int targetLivePageId,
                string copyPageType,
                int sourcePageId
                )
    {
      string tmpMethodName = StringUtils.ShortenFullNamespace(MethodBase.GetCurrentMethod().Name); 
      string MethodName = _ClassName + "." + tmpMethodName;
      long ticks1 = System.DateTime.Now.Ticks;
      BaseDTO result = new BaseDTO { ErrMsg = MethodName + " could Not be Updated", FriendlyMsg = MethodName + " could Not be Updated", Success = false };

      if (String.IsNullOrEmpty(_ConnectionString))
      {
        result.FriendlyMsg = MethodName + ": ConnectionString is Missing";
        result.ErrMsg = MethodName + ": ConnectionString is Missing";
        result.Success = false;
        return result;
      }

      string SpName = _CopyMaintDataSP;
      try
      {
        using (SqlConnection myConnection = new SqlConnection(_ConnectionString))
        {
          myConnection.Open();

          string tmpDataType = "";

          // Same case-sensitive choice as the draft copy: LIVE or LIVEDRAFT pick the live-source
          // code, and everything else picks the draft-source code.
          if (copyPageType == "LIVE" || copyPageType == "LIVEDRAFT")
          {
            tmpDataType = "ILP_COPYLIVEPAGECONTROLSTOLIVE";
          }
          else
          {
            tmpDataType = "ILP_COPYDRAFTPAGECONTROLSTOLIVE";
          }

          SqlParameter parmDataType = new SqlParameter("@DataType", (object)tmpDataType);
          SqlParameter parmUserId = new SqlParameter("@UserID", (object)userId);
          SqlParameter parmSourcePageID = new SqlParameter("@PageID1", (object)sourcePageId);
          SqlParameter parmTargetPageID = new SqlParameter("@PageID2", (object)targetLivePageId);

          using (SqlCommand myCommand = new SqlCommand(SpName, myConnection))
          {
            myCommand.CommandTimeout = _TimeoutSeconds;
            myCommand.CommandType = CommandType.StoredProcedure;
            myCommand.Parameters.Add(parmDataType);
            myCommand.Parameters.Add(parmUserId);
            myCommand.Parameters.Add(parmSourcePageID);
            myCommand.Parameters.Add(parmTargetPageID);
            // Reply handling matches the draft copy: a leading minus sign means failure with the
            // text after the first colon; otherwise the text is parsed as ResultID.
            string id = Convert.ToString(myCommand.ExecuteScalar());
            if (id.StartsWith("-"))
            {
              result.Success = false;
              int pos = id.IndexOf(":");
              if (pos > 0)
              {
                result.ErrMsg = result.FriendlyMsg = id.Substring(pos + 1);
              }
              else
              {
                result.ErrMsg = result.FriendlyMsg = "";
              }
            }
            else
            {
              result.Success = true;
              result.ResultID = int.Parse(id);
            }
          }

        }
      }
      catch (Exception e)
      {
        var tmpErrmsg = "SQL Error from " + MethodName + " (" + SpName + "): " + e.Message;

        if (tmpErrmsg.ToUpper().Contains("TIMEOUT"))
        {
          result.FriendlyMsg = "The SQL Operation Timed out";
        }
        else
        {
          result.FriendlyMsg = "An error occured Saving ILP Page Control data";
        }

        Trace.TraceErrorDAL(_SessionId, MethodName, tmpErrmsg, _ConnectionString, e, _UserName);
        result.ErrMsg = tmpErrmsg;
        result.ResultCount = 0;
        result.Success = false;
      }

      Trace.TraceTimeDifference(_SessionId, MethodName, result, ticks1, System.DateTime.Now.Ticks);
      return result;
    }

    /// <summary>
    /// Reads the option rows of one draft page control through _SelectMaintDataSP and builds one
    /// DTO per row, dropping inactive rows unless includeInactive is true.
    /// </summary>
    public ILPMaintPageControlOptionListDTO LoadDraftPageControlOptions(int pageControlID, bool includeInactive)
    {
      string tmpMethodName = StringUtils.ShortenFullNamespace(MethodBase.GetCurrentMethod().Name); 
      string MethodName = _ClassName + "." + tmpMethodName;
      long ticks1 = System.DateTime.Now.Ticks;
      // Unlike the save methods, no default failure text is set here; Success becomes true only
      // after every row has been read.
      ILPMaintPageControlOptionListDTO result = new ILPMaintPageControlOptionListDTO();

      if (String.IsNullOrEmpty(_ConnectionString))
      {
        result.FriendlyMsg = MethodName + ": ConnectionString is Missing";
        result.ErrMsg = MethodName + ": ConnectionString is Missing";
        result.Success = false;
        return result;
      }

      string SpName = _SelectMaintDataSP;
      try
      {
        // The connection is never opened explicitly, because SqlDataAdapter.Fill opens a closed
        // connection itself and closes it again when done.
        using (SqlConnection myConnection = new SqlConnection(_ConnectionString))
        {
          string tmpDataType = "ILP_DRAFTPAGECONTROLOPTIONS";
          SqlParameter parmDataType = new SqlParameter("@DataType", (object)tmpDataType);
          SqlParameter parmSelectId = new SqlParameter("@SelectID", (object)pageControlID);

          using (SqlCommand myCommand = new SqlCommand(SpName, myConnection))
          {
            myCommand.CommandTimeout = _TimeoutSeconds;
            myCommand.CommandType = CommandType.StoredProcedure;
            myCommand.Parameters.Add(parmDataType);
            myCommand.Parameters.Add(parmSelectId);
            SqlDataAdapter myAdapter = new SqlDataAdapter(myCommand);
            DataSet myDS = new DataSet();
            // Fill loads every result set the procedure returns, but only Tables[0] is read. If
            // the procedure returns no result set, accessing Tables[0] throws, and the catch
            // reports it.
            myAdapter.Fill(myDS);
            // ResultCount is the raw row count taken before the inactive filter, so it can exceed
            // DTOlist.Count when includeInactive is false. Example: 5 rows with 2 inactive give
            // ResultCount 5 and 3 list entries.
            result.ResultCount = myDS.Tables[0].Rows.Count;
            foreach (DataRow myRow in myDS.Tables[0].Rows)
            {
              ILPMaintPageControlOptionDTO found = new ILPMaintPageControlOptionDTO();

              // Id and OrderBy go through Convert.ToInt32, which throws on DBNull, so a single
              // null in either column fails the whole load. Value and Text fall back to empty
              // strings instead.
              found.Id = Convert.ToInt32(myRow["Id"]);
              // PageControlId is taken from the argument, not from the row.
              found.PageControlId = pageControlID;
              found.Value = "";
              if (!IsNullDBvalue(myRow, "Value"))
              {
                found.Value = Convert.ToString(myRow["Value"]);
              }
              found.Text = "";
              if (!IsNullDBvalue(myRow, "Text"))
              {
                found.Text = Convert.ToString(myRow["Text"]);
              }
              found.OrderBy = Convert.ToInt32(myRow["OrderBy"]);

              // IsVisible wins when both columns exist. When neither exists, IsActive keeps the
              // value the DTO was constructed with, and that value decides the filter below.
              if (myRow.Table.Columns.Contains("IsVisible"))
              {
                found.IsActive = Convert.ToBoolean(myRow["IsVisible"]);
              }
              else if (myRow.Table.Columns.Contains("IsActive"))
              {
                found.IsActive = Convert.ToBoolean(myRow["IsActive"]);
              }

              // Example: with includeInactive false, a row whose IsVisible is 0 is skipped; with
              // includeInactive true, the same row is added.
              if (includeInactive || found.IsActive)
              {
                result.DTOlist.Add(found);
              }

            }

            result.Success = true;
          }

        }
      }
      catch (Exception e)
      {
        // The catch zeroes ResultCount and clears Success but leaves in DTOlist any DTOs that were
        // already added.
        var tmpErrmsg = "SQL Error from " + MethodName + " (" + SpName + "): " + e.Message;

        if (tmpErrmsg.ToUpper().Contains("TIMEOUT"))
        {
          result.FriendlyMsg = "The SQL Operation Timed out";
        }
        else
        {
          result.FriendlyMsg = "A SQL error has occured (" + MethodName + ")";
        }
        result.ErrMsg = tmpErrmsg;
        result.ResultCount = 0;
        result.Success = false;

        Trace.TraceErrorDAL(_SessionId, MethodName, tmpErrmsg, _ConnectionString, e, _UserName);
      }

      Trace.TraceTimeDifference(_SessionId, MethodName, result, ticks1, System.DateTime.Now.Ticks);
      return result;
    }
    #endregion
  }
}
