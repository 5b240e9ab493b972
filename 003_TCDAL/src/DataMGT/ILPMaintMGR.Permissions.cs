/*
 * Loads and saves permission, category, frequency and name-sequence data for the ILP maintenance
 * pages by calling stored procedures whose names come from fields such as _SelectMaintDataSP.
 * Every method follows the same shape: it builds a qualified method name for messages, rejects a
 * missing connection string, runs one procedure on a fresh SqlConnection and maps the result into
 * a DTO with Success, ErrMsg, FriendlyMsg and result fields. None of the methods throw to the
 * caller. Exceptions are caught, turned into messages, traced with the session and user, and the
 * elapsed ticks are traced before returning. Reads go through one shared select procedure, and the
 * @DataType string decides which data set comes back.
 */
using System;
using System.Linq;
using System.Data;
using System.Data.SqlClient;

using TC.DAL.DataMGT.DTO;
using TC.DAL.Utils;
using TC.DAL.Extensions;

namespace TC.DAL.DataMGT
{
  public partial class ILPMaintMGR : BaseMGR
  {
    #region Public Functions

    public ILPMaintPagePermissionListDTO LoadControlPermissions(int draftControlID)
    {
      // The method name is read by reflection at run time, so renaming the method also changes the
      // prefix in every message and trace entry it writes.
      var methodName = StringUtils.ShortenFullNamespace(System.Reflection.MethodBase.GetCurrentMethod().Name);
      var fqMethodName = _ClassName + "." + methodName;

      // Ticks are taken before the guard below. The early return skips TraceTimeDifference, so a
      // missing connection string is never timed or traced.
      var start = DateTime.Now.Ticks;
      var returnDto = new ILPMaintPagePermissionListDTO();

      // With no connection string nothing is attempted. ErrMsg and FriendlyMsg get the same text
      // and Success is false.
      if (String.IsNullOrEmpty(_ConnectionString))
      {
        returnDto.FriendlyMsg = fqMethodName + ": ConnectionString is Missing";
        returnDto.ErrMsg = fqMethodName + ": ConnectionString is Missing";
        returnDto.Success = false;
        return returnDto;
      }

      var fqSql = _SelectMaintDataSP;

      try
      {
        // The connection is never opened here. SqlDataAdapter.Fill opens a closed connection
        // itself and closes it again when it is done.
        using (var readConn = new SqlConnection(_ConnectionString))
        {
          // The same select procedure serves several reads in this class, and this string chooses
          // the result set. Column names read below must match what the procedure returns for this
          // type.
          var p_type = new SqlParameter("@DataType", "ILP_DRAFTCONTROLPERMISSIONS");
          var p_id = new SqlParameter("@SelectID", draftControlID);

          using (SqlCommand objCmd = new SqlCommand(fqSql, readConn))
          {
            objCmd.CommandTimeout = _TimeoutSeconds;
            objCmd.CommandType = CommandType.StoredProcedure;
            objCmd.Parameters.Add(p_type);
            objCmd.Parameters.Add(p_id);

            SqlDataAdapter da = new SqlDataAdapter(objCmd);
            DataSet ds = new DataSet();
            da.Fill(ds);

            // ResultCount is taken from the first result table before mapping. If the procedure
            // returns no table, Tables[0] throws and the catch below reports a SQL error.
            returnDto.ResultCount = ds.Tables[0].Rows.Count;
            foreach (DataRow dr in ds.Tables[0].Rows)
            {
              var dto = new ILPMaintPagePermissionDTO();

              // Convert.ToInt32 throws on DBNull, so ID, PermissionTypeID and PermissionGroupID
              // must be non-null in every row, or the whole load fails.
              dto.ID = Convert.ToInt32(dr["ID"]);
              // ControlID is copied from the argument and not read from the row, so every DTO
              // carries the id that was asked for.
              dto.ControlID = draftControlID;
              dto.PermissionTypeID = Convert.ToInt32(dr["PermissionTypeID"]);
              dto.PermissionGroupID = Convert.ToInt32(dr["PermissionGroupID"]);

              dto.PermissionTypeName = Convert.ToString(dr["PermissionTypeName"]);
              dto.PermissionGroupName = Convert.ToString(dr["PermissionGroupName"]);
              dto.PermissionGroupTypeName = Convert.ToString(dr["PermissionGroupTypeName"]);

              returnDto.DTOlist.Add(dto);
            }

            returnDto.Success = true;
          }
        }
      }

      catch (Exception ex)
      {
        var localErrMsg = "SQL Error from " + fqMethodName + " (" + fqSql + "): " + ex.Message;

        // Timeouts are found by searching the upper-cased message text for "TIMEOUT". A timeout
        // gets its own friendly message, and every other failure names the method.
        if (localErrMsg.ToUpper().Contains("TIMEOUT"))
        {
          returnDto.FriendlyMsg = "The SQL Operation Timed out";
        }
        else
        {
          returnDto.FriendlyMsg = "A SQL error has occured (" + fqMethodName + ")";
        }

        returnDto.ErrMsg = localErrMsg;
        // ResultCount is zeroed and Success cleared. Rows already added to DTOlist before the
        // exception are not removed.
        returnDto.ResultCount = 0;
        returnDto.Success = false;

        // The full error text, including the procedure name, goes to the trace together with the
        // session, connection string and user name.
        Trace.TraceErrorDAL(_SessionId, fqMethodName, localErrMsg, _ConnectionString, ex, _UserName);
      }

      // Runs on both the success and the exception path, and receives the DTO along with the start
      // and end ticks.
      Trace.TraceTimeDifference(_SessionId, fqMethodName, returnDto, start, DateTime.Now.Ticks);

      return returnDto;
    }

    /// <summary>
    /// Writes one page permission through the update procedure. opType is passed through unchecked,
    /// and the procedure interprets it. The procedure's scalar return code is turned into Success,
    /// ResultID and a message; zero and positive codes count as success.
    /// </summary>
    public BaseDTO SavePagePermission(string opType, int userId, int livePageID, int id, 
                                      int permissionGroupID, int permisstionTypeID)
    {
      var methodName = StringUtils.ShortenFullNamespace(System.Reflection.MethodBase.GetCurrentMethod().Name);
      var fqMethodName = _ClassName + "." + methodName;

      var start = DateTime.Now.Ticks;
      // These defaults stay in place when the procedure returns no row, so an empty result reads
      // as "could Not be Updated" with Success false.
      var returnDto = new BaseDTO() { ErrMsg = fqMethodName + " could Not be Updated", FriendlyMsg = fqMethodName + " could Not be Updated", Success = false };

      if (String.IsNullOrEmpty(_ConnectionString))
      {
        returnDto.FriendlyMsg = fqMethodName + ": ConnectionString is Missing";
        returnDto.ErrMsg = fqMethodName + ": ConnectionString is Missing";
        returnDto.Success = false;
        return returnDto;
      }

      var fqSql = _UpdatePagePermissionSP;

      try
      {
        using (var writeConn = new SqlConnection(_ConnectionString))
        {
          // The connection is opened explicitly because ExecuteScalar, unlike Fill, needs an open
          // connection.
          writeConn.Open();

          var p_opType = new SqlParameter("@OpType", opType);
          var p_userID = new SqlParameter("@UserId", userId);
          var p_pageId = new SqlParameter("@PageId", livePageID);
          var p_Id = new SqlParameter("@Id", id);
          var p_PermissionGroupId = new SqlParameter("@PermissionGroupId", permissionGroupID);
          var p_PermissionTypeId = new SqlParameter("@PermissionTypeId", permisstionTypeID);

          using (SqlCommand objCmd = new SqlCommand(fqSql, writeConn))
          {
            objCmd.CommandTimeout = _TimeoutSeconds;
            objCmd.CommandType = CommandType.StoredProcedure;
            objCmd.Parameters.Add(p_opType);
            objCmd.Parameters.Add(p_userID);
            objCmd.Parameters.Add(p_pageId);
            objCmd.Parameters.Add(p_Id);
            objCmd.Parameters.Add(p_PermissionGroupId);
            objCmd.Parameters.Add(p_PermissionTypeId);

            // ExecuteScalar returns only the first column of the first row of the first result
            // set. Anything else the procedure selects is ignored.
            var retObj = objCmd.ExecuteScalar();

            // A null result means no rows came back. Nothing is changed here, so the failure
            // defaults set above are returned.
            if (retObj != null)
            {
              // The unboxing cast needs a boxed Int32. A DBNull or another numeric type such as
              // decimal throws InvalidCastException, which the catch reports as a SQL error.
              var resultInt = (int)retObj;
              // Zero still counts as success. ResultID is 0 and the message "No changes to Save"
              // is put in ErrMsg as well as FriendlyMsg.
              if (resultInt == 0)
              {
                //a return of '0' means a valid save opType, but no changes
                returnDto.ErrMsg = returnDto.FriendlyMsg = "No changes to Save";
                returnDto.Success = true;
                returnDto.ResultID = 0;
              }
              else if (resultInt > 0)
              {
                // A positive code is passed back as ResultID. For example, a return of 57 gives
                // Success true and ResultID 57, with the default messages left unchanged.
                returnDto.Success = true;
                returnDto.ResultID = resultInt;
              }
              else
              {
                //various errors
                if (resultInt == -1) { returnDto.ErrMsg = returnDto.FriendlyMsg = String.Format("User ID ({0}) not found", userId); }
                else if (resultInt == -2) { returnDto.ErrMsg = returnDto.FriendlyMsg = "Unknown Optype (" + opType + ")"; }
                else if (resultInt == -3) { returnDto.ErrMsg = returnDto.FriendlyMsg = "This Permission Group and Type already exists"; }
                else if (resultInt == -4) { returnDto.ErrMsg = returnDto.FriendlyMsg = String.Format("Permission Group ID not found ({0})", id); }

                // Codes -1 to -4 each get a specific message. Any other negative code, such as -9,
                // keeps the default "could Not be Updated" text, and every negative code ends with
                // Success false.
                returnDto.Success = false;
              }

            }
          }
        }
      }

      catch (Exception ex)
      {
        var localErrMsg = "SQL Error from " + fqMethodName + " (" + fqSql + "): " + ex.Message;

        if (localErrMsg.ToUpper().Contains("TIMEOUT"))
        {
          returnDto.FriendlyMsg = "The SQL Operation Timed out";
        }
        else
        {
          // Unlike the load methods, the save methods use a fixed friendly message that does not
          // name the method. The detailed text goes into ErrMsg below.
          returnDto.FriendlyMsg = "An error occured saving ILP Page Permission data";
        }

        Trace.TraceErrorDAL(_SessionId, fqMethodName, localErrMsg, _ConnectionString, ex, _UserName);

        returnDto.ErrMsg = localErrMsg;
        returnDto.ResultCount = 0;
        returnDto.Success = false;
      }

      Trace.TraceTimeDifference(_SessionId, fqMethodName, returnDto, start, DateTime.Now.Ticks);

      return returnDto;
    }

    /// <summary>
    /// Same flow and return-code mapping as SavePagePermission, with the same parameter list. The
    /// only difference is that it calls the fixed-page update procedure.
    /// </summary>
    public BaseDTO SaveFixedPagePermission(string opType, int userId, int livePageID, int id,
                                      int permissionGroupID, int permisstionTypeID)
    {
      var methodName = StringUtils.ShortenFullNamespace(System.Reflection.MethodBase.GetCurrentMethod().Name);
      var fqMethodName = _ClassName + "." + methodName;

      var start = DateTime.Now.Ticks;
      var returnDto = new BaseDTO() { ErrMsg = fqMethodName + " could Not be Updated", FriendlyMsg = fqMethodName + " could Not be Updated", Success = false };

      if (String.IsNullOrEmpty(_ConnectionString))
      {
        returnDto.FriendlyMsg = fqMethodName + ": ConnectionString is Missing";
        returnDto.ErrMsg = fqMethodName + ": ConnectionString is Missing";
        returnDto.Success = false;
        return returnDto;
      }

      // This procedure must take the same six parameters and return the same integer codes as the
      // flexible-page one, because the mapping below is identical.
      var fqSql = _UpdateFixedPagePermissionSP;

      try
      {
        using (var writeConn = new SqlConnection(_ConnectionString))
        {
          writeConn.Open();

          var p_opType = new SqlParameter("@OpType", opType);
          var p_userID = new SqlParameter("@UserId", userId);
          var p_pageId = new SqlParameter("@PageId", livePageID);
          var p_Id = new SqlParameter("@Id", id);
          var p_PermissionGroupId = new SqlParameter("@PermissionGroupId", permissionGroupID);
          var p_PermissionTypeId = new SqlParameter("@PermissionTypeId", permisstionTypeID);

          using (SqlCommand objCmd = new SqlCommand(fqSql, writeConn))
          {
            objCmd.CommandTimeout = _TimeoutSeconds;
            objCmd.CommandType = CommandType.StoredProcedure;
            objCmd.Parameters.Add(p_opType);
            objCmd.Parameters.Add(p_userID);
            objCmd.Parameters.Add(p_pageId);
            objCmd.Parameters.Add(p_Id);
            objCmd.Parameters.Add(p_PermissionGroupId);
            objCmd.Parameters.Add(p_PermissionTypeId);

            var retObj = objCmd.ExecuteScalar();

            if (retObj != null)
            {
              // The same boxed-Int32 rule applies here. For example, a return of -3 gives the
              // duplicate group-and-type message and Success false.
              var resultInt = (int)retObj;
              if (resultInt == 0)
              {
                //a return of '0' means a valid save opType, but no changes
                returnDto.ErrMsg = returnDto.FriendlyMsg = "No changes to Save";
                returnDto.Success = true;
                returnDto.ResultID = 0;
              }
              else if (resultInt > 0)
              {
                returnDto.Success = true;
                returnDto.ResultID = resultInt;
              }
              else
              {
                //various errors
                if (resultInt == -1) { returnDto.ErrMsg = returnDto.FriendlyMsg = String.Format("User ID ({0}) not found", userId); }
                else if (resultInt == -2) { returnDto.ErrMsg = returnDto.FriendlyMsg = "Unknown Optype (" + opType + ")"; }
                else if (resultInt == -3) { returnDto.ErrMsg = returnDto.FriendlyMsg = "This Permission Group and Type already exists"; }
                else if (resultInt == -4) { returnDto.ErrMsg = returnDto.FriendlyMsg = String.Format("Permission Group ID not found ({0})", id); }

                returnDto.Success = false;
              }

            }
          }
        }
      }

      catch (Exception ex)
      {
        var localErrMsg = "SQL Error from " + fqMethodName + " (" + fqSql + "): " + ex.Message;

        if (localErrMsg.ToUpper().Contains("TIMEOUT"))
        {
          returnDto.FriendlyMsg = "The SQL Operation Timed out";
        }
        else
        {
          returnDto.FriendlyMsg = "An error occured saving ILP Page Permission data";
        }

        Trace.TraceErrorDAL(_SessionId, fqMethodName, localErrMsg, _ConnectionString, ex, _UserName);

        returnDto.ErrMsg = localErrMsg;
        returnDto.ResultCount = 0;
        returnDto.Success = false;
      }

      Trace.TraceTimeDifference(_SessionId, fqMethodName, returnDto, start, DateTime.Now.Ticks);

      return returnDto;
    }

    public BaseDTO SaveControlPermission(string opType, int userId, int draftControlID, int id,
                                        int permissionGroupID, int permisstionTypeID)
    {
      var methodName = StringUtils.ShortenFullNamespace(System.Reflection.MethodBase.GetCurrentMethod().Name);
      var fqMethodName = _ClassName + "." + methodName;

      var start = DateTime.Now.Ticks;
      var returnDto = new BaseDTO() { ErrMsg = fqMethodName + " could Not be Updated", FriendlyMsg = fqMethodName + " could Not be Updated", Success = false };

      if (String.IsNullOrEmpty(_ConnectionString))
      {
        returnDto.FriendlyMsg = fqMethodName + ": ConnectionString is Missing";
        returnDto.ErrMsg = fqMethodName + ": ConnectionString is Missing";
        returnDto.Success = false;
        return returnDto;
      }

      var fqSql = _UpdateControlPermissionSP;

      try
      {
        using (var writeConn = new SqlConnection(_ConnectionString))
        {
          writeConn.Open();

          var p_opType = new SqlParameter("@OpType", opType);
          var p_userID = new SqlParameter("@UserId", userId);
          // This is the only parameter that differs from the page save methods. The control update
          // procedure expects @ControlId.
          var p_ControlId = new SqlParameter("@ControlId", draftControlID);
          var p_Id = new SqlParameter("@Id", id);
          var p_PermissionGroupId = new SqlParameter("@PermissionGroupId", permissionGroupID);
          var p_PermissionTypeId = new SqlParameter("@PermissionTypeId", permisstionTypeID);

          using (SqlCommand objCmd = new SqlCommand(fqSql, writeConn))
          {
            objCmd.CommandTimeout = _TimeoutSeconds;
            objCmd.CommandType = CommandType.StoredProcedure;
            objCmd.Parameters.Add(p_opType);
            objCmd.Parameters.Add(p_userID);
            objCmd.Parameters.Add(p_ControlId);
            objCmd.Parameters.Add(p_Id);
            objCmd.Parameters.Add(p_PermissionGroupId);
            objCmd.Parameters.Add(p_PermissionTypeId);

            var retObj = objCmd.ExecuteScalar();

            if (retObj != null)
            {
              var resultInt = (int)retObj;
              if (resultInt == 0)
              {
                //a return of '0' means a valid save opType, but no changes
                returnDto.ErrMsg = returnDto.FriendlyMsg = "No changes to Save";
                returnDto.Success = true;
                returnDto.ResultID = 0;
              }
              else if (resultInt > 0)
              {
                returnDto.Success = true;
                returnDto.ResultID = resultInt;
              }
              else
              {
                //various errors
                if (resultInt == -1) { returnDto.ErrMsg = returnDto.FriendlyMsg = String.Format("User ID ({0}) not found", userId); }
                else if (resultInt == -2) { returnDto.ErrMsg = returnDto.FriendlyMsg = "Unknown Optype (" + opType + ")"; }
                else if (resultInt == -3) { returnDto.ErrMsg = returnDto.FriendlyMsg = "This Permission Group and Type already exists"; }
                else if (resultInt == -4) { returnDto.ErrMsg = returnDto.FriendlyMsg = String.Format("Permission Group ID not found ({0})", id); }

                returnDto.Success = false;
              }

            }
          }
        }
      }

      catch (Exception ex)
      {
        var localErrMsg = "SQL Error from " + fqMethodName + " (" + fqSql + "): " + ex.Message;

        if (localErrMsg.ToUpper().Contains("TIMEOUT"))
        {
          returnDto.FriendlyMsg = "The SQL Operation Timed out";
        }
        else
        {
          // The friendly text still mentions page permission data, so control-save failures read
          // the same as page-save failures to the user.
          returnDto.FriendlyMsg = "An error occured saving ILP Page Permission data";
        }

        Trace.TraceErrorDAL(_SessionId, fqMethodName, localErrMsg, _ConnectionString, ex, _UserName);

        returnDto.ErrMsg = localErrMsg;
        returnDto.ResultCount = 0;
        returnDto.Success = false;
      }

      Trace.TraceTimeDifference(_SessionId, fqMethodName, returnDto, start, DateTime.Now.Ticks);

      return returnDto;
    }

    /// <summary>
    /// Asks the delete-check procedure whether the item of the given data type and id may be
    /// deleted. ResultID is 1 for allowed and 0 otherwise. Because ResultID is also 0 on failure,
    /// callers must check Success to tell "not allowed" apart from an error.
    /// </summary>
    public BaseDTO IsDeleteAllowed(string typeOfData, int id)
    {
      var methodName = StringUtils.ShortenFullNamespace(System.Reflection.MethodBase.GetCurrentMethod().Name);
      var fqMethodName = _ClassName + "." + methodName;

      var start = DateTime.Now.Ticks;
      // ResultID starts at 0, so every failure path, including a null scalar, reports "not
      // allowed".
      var returnDto = new BaseDTO() { ErrMsg = fqMethodName + " could Not be Updated", FriendlyMsg = fqMethodName + " could Not be Updated", Success = false, ResultID = 0 };

      if (String.IsNullOrEmpty(_ConnectionString))
      {
        returnDto.FriendlyMsg = fqMethodName + ": ConnectionString is Missing";
        returnDto.ErrMsg = fqMethodName + ": ConnectionString is Missing";
        returnDto.Success = false;
        return returnDto;
      }

      // Ids of zero or below are rejected before any database call, with a message that names a
      // page control whatever typeOfData is.
      if (id <= 0)
      {
        returnDto.FriendlyMsg = returnDto.ErrMsg = "PageControl ID is Missing";
        returnDto.Success = false;
        return returnDto;
      }

      var fqSql = _DeleteAllowedSP;

      try
      {
        using (var readConn = new SqlConnection(_ConnectionString))
        {
          readConn.Open();
          var p_typeData = new SqlParameter("@DataType", typeOfData);
          var p_id = new SqlParameter("@DeleteID", id);


          using (SqlCommand objCmd = new SqlCommand(fqSql, readConn))
          {
            objCmd.CommandTimeout = _TimeoutSeconds;
            objCmd.CommandType = CommandType.StoredProcedure;
            objCmd.Parameters.Add(p_typeData);
            objCmd.Parameters.Add(p_id);

            // The scalar is checked by its runtime type, because the procedure can return either a
            // reason string or a value that converts to a boolean.
            object retObj = objCmd.ExecuteScalar();
            if (retObj != null)
            {
              // A string result is read as the reason the delete is refused. The text becomes both
              // messages, ResultID is 0, and Success stays false from the defaults.
              if (retObj is string)
              {
                returnDto.ResultID = 0;
                returnDto.FriendlyMsg = returnDto.ErrMsg = retObj.ToString();
              }
              else
              {
                // Convert.ToBoolean turns a non-zero number into true, so a returned 1 gives
                // ResultID 1 and 0 gives ResultID 0. A DBNull result cannot be converted; it
                // throws and is caught below.
                if (Convert.ToBoolean(retObj))
                {
                  returnDto.ResultID = 1;
                }
                else
                {
                  returnDto.ResultID = 0;
                }
                // Success is set only on this branch. A clean "not allowed" answer is ResultID 0
                // with Success true.
                returnDto.Success = true;
              }
            }
          }
        }
      }

      catch (Exception ex)
      {
        var localErrMsg = "SQL Error from " + fqMethodName + " (" + fqSql + "): " + ex.Message;

        if (localErrMsg.ToUpper().Contains("TIMEOUT"))
        {
          returnDto.FriendlyMsg = "The SQL Operation Timed out";
        }
        else
        {
          returnDto.FriendlyMsg = "An error occured Deleting ILP Page Control";
        }

        Trace.TraceErrorDAL(_SessionId, fqMethodName, localErrMsg, _ConnectionString, ex, _UserName);

        returnDto.ErrMsg = localErrMsg;
        returnDto.ResultCount = 0;
        returnDto.Success = false;
      }

      Trace.TraceTimeDifference(_SessionId, fqMethodName, returnDto, start, DateTime.Now.Ticks);

      return returnDto;
    }

    /// <summary>
    /// Finds the highest numeric LastNameSeq for a draft page and returns it in ResultID. Callers
    /// can build the next name sequence from it. An empty result gives 0.
    /// </summary>
    public BaseDTO GetLastPageNameSeq(int draftPageId)
    {
      var methodName = StringUtils.ShortenFullNamespace(System.Reflection.MethodBase.GetCurrentMethod().Name);
      var fqMethodName = _ClassName + "." + methodName;

      var start = DateTime.Now.Ticks;
      // The defaults here say "could Not be read" rather than "Updated", since this method only
      // reads.
      var returnDto = new BaseDTO() { ErrMsg = fqMethodName + " could Not be read", FriendlyMsg = fqMethodName + " could Not be read", Success = false, ResultID = 0 };

      if (String.IsNullOrEmpty(_ConnectionString))
      {
        returnDto.FriendlyMsg = fqMethodName + ": ConnectionString is Missing";
        returnDto.ErrMsg = fqMethodName + ": ConnectionString is Missing";
        returnDto.Success = false;
        return returnDto;
      }

      // Page ids of zero or below return at once with Success false, so the select procedure never
      // sees them.
      if (draftPageId <= 0)
      {
        returnDto.FriendlyMsg = returnDto.ErrMsg = "Page ID is Missing";
        returnDto.Success = false;
        return returnDto;
      }

      var fqSql = _SelectMaintDataSP;

      try
      {
        using (var readConn = new SqlConnection(_ConnectionString))
        {
          readConn.Open();
          // This uses the shared select procedure, so the data-type string must match a case the
          // procedure handles for last name sequences.
          var p_typeData = new SqlParameter("@DataType", "ILP_LASTNAMESEQ");
          var p_id = new SqlParameter("@SelectID", draftPageId);


          using (SqlCommand objCmd = new SqlCommand(fqSql, readConn))
          {
            objCmd.CommandTimeout = _TimeoutSeconds;
            objCmd.CommandType = CommandType.StoredProcedure;
            objCmd.Parameters.Add(p_typeData);
            objCmd.Parameters.Add(p_id);

            SqlDataAdapter da = new SqlDataAdapter(objCmd);
            DataSet ds = new DataSet();
            da.Fill(ds);

            // The maximum starts at 0, so negative values can never win. For example, rows "3",
            // "abc", empty and "12" give 12.
            var maxNamSeq = 0;
            // The inner try means any exception during the scan, such as a missing column or a
            // failed Int32 conversion, resets the result to 0 without failing the call.
            try
            {
              var localNameSeq = "";

              foreach (DataRow dr in ds.Tables[0].Rows)
              {
                // Convert.ToString returns an empty string for DBNull, so null rows are skipped by
                // the empty-string check below.
                localNameSeq = Convert.ToString(dr["LastNameSeq"]);

                // Is_Numeric is an extension from TC.DAL.Extensions. Only values that pass both
                // checks are converted and compared.
                if (!String.IsNullOrEmpty(localNameSeq) && localNameSeq.Is_Numeric())
                {
                  var intNameSeq = Convert.ToInt32(localNameSeq);
                  if (intNameSeq > maxNamSeq)
                  {
                    maxNamSeq = intNameSeq;
                  }
                }
              }
            }
            catch(Exception)
            {
              // After this reset the method still reports success, so a 0 result can mean either
              // "no numeric values" or "values could not be read".
              maxNamSeq = 0;
            }

            returnDto.ResultID = maxNamSeq;
            returnDto.Success = true;
            // Both messages are cleared on success, unlike the save methods, which keep their
            // default text.
            returnDto.ErrMsg = returnDto.FriendlyMsg = "";
          }
        }
      }

      catch (Exception ex)
      {
        var localErrMsg = "SQL Error from " + fqMethodName + " (" + fqSql + "): " + ex.Message;

        if (localErrMsg.ToUpper().Contains("TIMEOUT"))
        {
          returnDto.FriendlyMsg = "The SQL Operation Timed out";
        }
        else
        {
          returnDto.FriendlyMsg = "An error occured Retrieving Last NAme Seq";
        }

        Trace.TraceErrorDAL(_SessionId, fqMethodName, localErrMsg, _ConnectionString, ex, _UserName);

        returnDto.ErrMsg = localErrMsg;
        returnDto.ResultCount = 0;
        returnDto.Success = false;
      }

      Trace.TraceTimeDifference(_SessionId, fqMethodName, returnDto, start, DateTime.Now.Ticks);

      return returnDto;
    }

    /// <summary>
    /// Loads every category row from the select procedure. Some columns are required and others are
    /// optional. Optional columns are checked with Columns.Contains and given a default when
    /// missing or null.
    /// </summary>
    public ILPMaintCategoryListDTO LoadCategoryData()
    {
      var methodName = StringUtils.ShortenFullNamespace(System.Reflection.MethodBase.GetCurrentMethod().Name);
      var fqMethodName = _ClassName + "." + methodName;

      var start = DateTime.Now.Ticks;
      var returnDto = new ILPMaintCategoryListDTO();

      if (String.IsNullOrEmpty(_ConnectionString))
      {
        returnDto.FriendlyMsg = fqMethodName + ": ConnectionString is Missing";
        returnDto.ErrMsg = fqMethodName + ": ConnectionString is Missing";
        returnDto.Success = false;
        return returnDto;
      }

      var fqSql = _SelectMaintDataSP;

      try
      {
        using (var readConn = new SqlConnection(_ConnectionString))
        {
          // Only @DataType is sent, so the procedure must treat @SelectID as optional for this
          // data type.
          var p_type = new SqlParameter("@DataType", "ILP_CATEGORIES");

          using (SqlCommand objCmd = new SqlCommand(fqSql, readConn))
          {
            objCmd.CommandTimeout = _TimeoutSeconds;
            objCmd.CommandType = CommandType.StoredProcedure;
            objCmd.Parameters.Add(p_type);

            SqlDataAdapter da = new SqlDataAdapter(objCmd);
            DataSet ds = new DataSet();
            da.Fill(ds);

            // ResultCount is the number of rows returned, and one DTO is added per row.
            returnDto.ResultCount = ds.Tables[0].Rows.Count;
            foreach (DataRow dr in ds.Tables[0].Rows)
            {
              var dto = new ILPMaintCategoryDTO();

              // ID, Name, FlexiblePageCount and FixedPageCount are read without a column check. If
              // any of these columns is missing, the indexer throws and the whole load fails.
              dto.ID = Convert.ToInt32(dr["ID"]);
              dto.Category = "";
              // Each field is first set to a default and only overwritten when the value is not
              // DBNull, so null names become empty strings.
              if (!Convert.IsDBNull(dr["Name"])) { dto.Category = Convert.ToString(dr["Name"]); }
              dto.Description = "";
              // Description, HeadingColour, OrderBy and IsActive may be absent from the result
              // set. A missing or null column leaves the default in place.
              if (dr.Table.Columns.Contains("Description") && !Convert.IsDBNull(dr["Description"])) { dto.Description = Convert.ToString(dr["Description"]); }
              dto.HeadingColour = "";
              if (dr.Table.Columns.Contains("HeadingColour") && !Convert.IsDBNull(dr["HeadingColour"])) { dto.HeadingColour = Convert.ToString(dr["HeadingColour"]); }
              dto.OrderBy = 0;
              if (dr.Table.Columns.Contains("OrderBy") && !Convert.IsDBNull(dr["OrderBy"])) { dto.OrderBy = Convert.ToInt32(dr["OrderBy"]); }
              dto.IsActive = true;
              // IsActive defaults to true, so a result set without this column shows every
              // category as active.
              if (dr.Table.Columns.Contains("IsActive") && !Convert.IsDBNull(dr["IsActive"])) { dto.IsActive = Convert.ToBoolean(dr["IsActive"]); }
              dto.FlexiblePageCount = 0;
              // A null page count becomes 0. A non-null value must still convert to Int32.
              if (!Convert.IsDBNull(dr["FlexiblePageCount"])) { dto.FlexiblePageCount = Convert.ToInt32(dr["FlexiblePageCount"]); }
              dto.FixedPageCount = 0;
              if (!Convert.IsDBNull(dr["FixedPageCount"])) { dto.FixedPageCount = Convert.ToInt32(dr["FixedPageCount"]); }

              returnDto.DTOlist.Add(dto);
            }

            returnDto.Success = true;
          }
        }
      }

      catch (Exception ex)
      {
        var localErrMsg = "SQL Error from " + fqMethodName + " (" + fqSql + "): " + ex.Message;

        if (localErrMsg.ToUpper().Contains("TIMEOUT"))
        {
          returnDto.FriendlyMsg = "The SQL Operation Timed out";
        }
        else
        {
          returnDto.FriendlyMsg = "A SQL error has occured (" + fqMethodName + ")";
        }

        Trace.TraceErrorDAL(_SessionId, fqMethodName, localErrMsg, _ConnectionString, ex, _UserName);

        returnDto.ErrMsg = localErrMsg;
        returnDto.ResultCount = 0;
        returnDto.Success = false;
      }

      Trace.TraceTimeDifference(_SessionId, fqMethodName, returnDto, start, DateTime.Now.Ticks);

      return returnDto;
    }

    /// <summary>
    /// Loads frequency rows into the same category DTO types. The frequency name goes into
    /// Category, and the other fields get the same defaults as in LoadCategoryData.
    /// </summary>
    public ILPMaintCategoryListDTO LoadFrequencyData()
    {
      var methodName = StringUtils.ShortenFullNamespace(System.Reflection.MethodBase.GetCurrentMethod().Name);
      var fqMethodName = _ClassName + "." + methodName;

      var start = DateTime.Now.Ticks;
      var returnDto = new ILPMaintCategoryListDTO();

      if (String.IsNullOrEmpty(_ConnectionString))
      {
        returnDto.FriendlyMsg = fqMethodName + ": ConnectionString is Missing";
        returnDto.ErrMsg = fqMethodName + ": ConnectionString is Missing";
        returnDto.Success = false;
        return returnDto;
      }

      var fqSql = _SelectMaintDataSP;

      try
      {
        using (var readConn = new SqlConnection(_ConnectionString))
        {
          // The DataType value chooses the frequency result set from the shared select procedure.
          var p_type = new SqlParameter("@DataType", "ILP_FREQUENCIES");

          using (SqlCommand objCmd = new SqlCommand(fqSql, readConn))
          {
            objCmd.CommandTimeout = _TimeoutSeconds;
            objCmd.CommandType = CommandType.StoredProcedure;
            objCmd.Parameters.Add(p_type);

            SqlDataAdapter da = new SqlDataAdapter(objCmd);
            DataSet ds = new DataSet();
            da.Fill(ds);

            returnDto.ResultCount = ds.Tables[0].Rows.Count;
            foreach (DataRow dr in ds.Tables[0].Rows)
            {
              var dto = new ILPMaintCategoryDTO();

              // Only ID and Name are required here. Description and OrderBy are optional, and
              // HeadingColour and the page counts are never assigned.
              dto.ID = Convert.ToInt32(dr["ID"]);
              dto.Category = "";
              if (!Convert.IsDBNull(dr["Name"])) { dto.Category = Convert.ToString(dr["Name"]); }
              dto.Description = "";
              if (dr.Table.Columns.Contains("Description") && !Convert.IsDBNull(dr["Description"])) { dto.Description = Convert.ToString(dr["Description"]); }
              dto.OrderBy = 0;
              if (dr.Table.Columns.Contains("OrderBy") && !Convert.IsDBNull(dr["OrderBy"])) { dto.OrderBy = Convert.ToInt32(dr["OrderBy"]); }
              // IsActive is always set to true, with no column read, so every frequency is
              // reported as active.
              dto.IsActive = true;

              returnDto.DTOlist.Add(dto);
            }

            returnDto.Success = true;
          }
        }
      }

      catch (Exception ex)
      {
        var localErrMsg = "SQL Error from " + fqMethodName + " (" + fqSql + "): " + ex.Message;

        if (localErrMsg.ToUpper().Contains("TIMEOUT"))
        {
          returnDto.FriendlyMsg = "The SQL Operation Timed out";
        }
        else
        {
          returnDto.FriendlyMsg = "A SQL error has occured (" + fqMethodName + ")";
        }

        Trace.TraceErrorDAL(_SessionId, fqMethodName, localErrMsg, _ConnectionString, ex, _UserName);

        returnDto.ErrMsg = localErrMsg;
        returnDto.ResultCount = 0;
        returnDto.Success = false;
      }

      // Both the load path and the error path end here, so every call that passes the
      // connection-string guard is timed.
      Trace.TraceTimeDifference(_SessionId, fqMethodName, returnDto, start, DateTime.Now.Ticks);

      return returnDto;
    }


    #endregion
  }
}
