/*
 * Saves and deletes markbook maintenance settings: field names, element levels, grade colours,
 * categories and course elements. Each kind of record has its own stored procedure, and each
 * method turns that procedure's integer scalar into a BaseDTO. Every method follows the same path:
 * build a trace path from the class and method name, return early if _ConnectionString is empty,
 * open a connection, bind parameters, run ExecuteScalar, then map the returned code onto Success,
 * ResultCount, ResultID and the two message fields before logging the elapsed time. Each delete
 * calls the same procedure as its matching save, sending the negated ID and fixed values for the
 * other parameters. Exceptions raised inside the try blocks are caught, logged through
 * Trace.TraceErrorDAL and reported in the DTO rather than rethrown. The shared fields
 * (_ConnectionString, _TimeoutSeconds, the procedure names, _SessionId, _UserName, _ClassName) are
 * only read here, never written.
 */
using System;
using System.Data;
using System.Data.SqlClient;
using System.Linq;
using TC.DAL.Utils;

namespace TC.DAL.DataMGT
{
    public partial class MarkBookMaintMGR : BaseMGR
    {

        #region Maintenance
            
        /// <summary>
        /// Sends one field-name row's names, abbreviations, per-level used and visible flags and
        /// order, together with the acting staffId, to _UpdateFieldNameSP. The scalar it gets back
        /// is read as a status code: a positive value is success, 0 is success with a "No Changes
        /// to Save" message, -1 means the ID was not found, -2 means the staff ID was not found,
        /// and any other negative is a generic update failure.
        /// </summary>
        public BaseDTO SaveFieldNameData(Int32 staffId, Int32 ID, Int32 CategoryID, string SystemName, string OverrideName, string SystemAbbvn, string OverrideAbbvn, Boolean UnitIsUsed, Boolean UnitIsVisibleByDefault, Boolean AssessmentIsUsed, Boolean AssessmentIsVisibleByDefault, Boolean CriteriaIsUsed, Boolean CriteriaIsVisibleByDefault, Int32 order)
        {
            // Reflection finds the running method so pathFull names it in every message and trace
            // entry, for example _ClassName followed by ".SaveFieldNameData".
            var currentMethod = System.Reflection.MethodBase.GetCurrentMethod();
            var methodClassPath = StringUtils.ShortenFullNamespace(currentMethod.Name);
            var pathFull = _ClassName + "." + methodClassPath;
            // Start time in ticks, paired with DateTime.Now.Ticks at the end for
            // TraceTimeDifference; one tick is 100 ns, so a difference of 2,500,000 ticks is 0.25
            // seconds.
            var methodStartTime = DateTime.Now.Ticks;
            // The procedure name is held in a local so the catch block can put it into the logged
            // message.
            string SPName = _UpdateFieldNameSP;
            var baseDTO = new BaseDTO();

            // With no connection string, nothing is opened and the method returns at once, so
            // neither the error trace nor the timing trace is written on this path; both message
            // fields get the same text.
            if (string.IsNullOrEmpty(_ConnectionString))
            {
                baseDTO.FriendlyMsg = pathFull + ": ConnectionString is Missing";
                baseDTO.ErrMsg = pathFull + ": ConnectionString is Missing";
                baseDTO.Success = false;
                return baseDTO;
            }

            try
            {
                // The using block disposes the connection even when ExecuteScalar throws, so it is
                // already closed by the time the catch block builds its message.
                using (SqlConnection sqlConnection = new SqlConnection(_ConnectionString))
                {
                    sqlConnection.Open();
                 
                    // SqlParameter(string, object) infers the SQL type from the CLR value (Int32
                    // becomes Int, string NVarChar, Boolean Bit); a null string stays null rather
                    // than DBNull.Value, which ADO.NET treats as a parameter with no value
                    // supplied.
                    var paramStaffId = new SqlParameter("@staffId", staffId);
                    var paramID = new SqlParameter("@ID", ID);
                    var paramCategoryID = new SqlParameter("@CategoryID", CategoryID);
                    var paramSystemName = new SqlParameter("@SystemName", SystemName);
                    var paramOverrideName = new SqlParameter("@OverrideName", OverrideName);
                    var paramSystemAbbvn = new SqlParameter("@SystemAbbvn", SystemAbbvn);
                    var paramOverrideAbbvn = new SqlParameter("@OverrideAbbvn", OverrideAbbvn);
                    var paramUnitIsUsed = new SqlParameter("@UnitIsUsed", UnitIsUsed);
                    var paramUnitIsVisible = new SqlParameter("@UnitIsVisibleByDefault", UnitIsVisibleByDefault);
                    var paramAssessmentIsUsed = new SqlParameter("@AssessmentIsUsed", AssessmentIsUsed);
                    var paramAssessmentIsVisible = new SqlParameter("@AssessmentIsVisibleByDefault", AssessmentIsVisibleByDefault);
                    var paramCriteriaIsUsed = new SqlParameter("@CriteriaIsUsed", CriteriaIsUsed);
                    var paramCriteriaIsVisible = new SqlParameter("@CriteriaIsVisibleByDefault", CriteriaIsVisibleByDefault);
                    var paramOrder = new SqlParameter("@Order", order);

                    // With CommandType.StoredProcedure, SPName is taken as a procedure name and
                    // parameters are matched by name, so the order of the Add calls below does not
                    // affect binding.
                    using (SqlCommand command = new SqlCommand(SPName, sqlConnection))
                    {
                        // _TimeoutSeconds replaces SqlCommand's default of 30 seconds for this
                        // call; in SqlClient a value of 0 means wait without limit.
                        command.CommandTimeout = _TimeoutSeconds;
                        command.CommandType = CommandType.StoredProcedure;

                        command.Parameters.Add(paramStaffId);
                        command.Parameters.Add(paramID);
                        command.Parameters.Add(paramCategoryID);

                        command.Parameters.Add(paramSystemName);
                        command.Parameters.Add(paramOverrideName);
                        command.Parameters.Add(paramSystemAbbvn);
                        command.Parameters.Add(paramOverrideAbbvn);

                        command.Parameters.Add(paramUnitIsUsed);
                        command.Parameters.Add(paramUnitIsVisible);
                        command.Parameters.Add(paramAssessmentIsUsed);

                        command.Parameters.Add(paramAssessmentIsVisible);
                        command.Parameters.Add(paramCriteriaIsUsed);
                        command.Parameters.Add(paramCriteriaIsVisible);

                        command.Parameters.Add(paramOrder);

                        // ExecuteScalar returns the first column of the first row, or null when
                        // the procedure returns no rows; the procedure is expected to select one
                        // integer status or count.
                        Object result = command.ExecuteScalar();

                        // When the scalar is null, none of the fields below are set and the DTO
                        // goes back as constructed. A DBNull value passes this check, but
                        // Convert.ToInt32 then throws InvalidCastException, which the catch block
                        // reports as a generic SQL error.
                        if (result != null)
                        {
                            // ResultCount takes the raw code even when it is negative, so a caller
                            // sees -2 there when the staff lookup failed.
                            Int32 updatedRows = Convert.ToInt32(result);
                            baseDTO.ResultCount = updatedRows;

                            // Only here does success come with no message at all.
                            if (updatedRows > 0)
                            {
                                baseDTO.Success = true;
                            }
                            else if (updatedRows == 0)
                            {
                                // Zero still counts as success, yet both message fields are
                                // filled, so a caller that treats any non-empty ErrMsg as a
                                // failure would misread this case.
                                baseDTO.ErrMsg = baseDTO.FriendlyMsg = "No Changes to Save";
                                baseDTO.Success = true;
                            }
                            else
                            if (updatedRows == -1)
                            {
                                // The message echoes the ID the caller passed, e.g. ID 15 gives
                                // "Markbook FieldName ID (15) not found".
                                baseDTO.ErrMsg = baseDTO.FriendlyMsg = string.Format("Markbook FieldName ID ({0}) not found", ID);
                                baseDTO.Success = false;
                            }
                            else if (updatedRows == -2)
                            {
                                // Code -2 reports the staffId argument, not the row ID.
                                baseDTO.ErrMsg = baseDTO.FriendlyMsg = string.Format("Staff ID ({0}) not found", staffId);
                                baseDTO.Success = false;
                            }
                            else
                            {
                                // Any other negative code, such as -3 or -99, ends up here with a
                                // fixed message and no number in it.
                                baseDTO.ErrMsg = baseDTO.FriendlyMsg = "Markbook FieldName could Not be Updated";
                                baseDTO.Success = false;
                            }
                        }
                    }
                }

            }
            catch (Exception ex)
            {
                // The log text joins pathFull, the procedure name and the exception message, so a
                // trace entry shows both the calling method and the procedure that failed.
                var logMsg = "SQL Error from " + pathFull + " (" + SPName + "): " + ex.Message;

                // Upper-casing makes the match case-insensitive, so a SqlException message
                // containing "Timeout expired" selects the timeout text. The test runs over the
                // whole composed logMsg, not only ex.Message.
                if (logMsg.ToUpper().Contains("TIMEOUT"))
                {
                    baseDTO.FriendlyMsg = "The SQL Operation Timed out";
                }
                else
                {
                    baseDTO.FriendlyMsg = "A SQL error has occured (" + pathFull + ")";
                }

                // The failure is logged with the session, user, connection string and full
                // exception before the DTO is filled in.
                Trace.TraceErrorDAL(_SessionId, pathFull, logMsg, _ConnectionString, ex, _UserName);

                // ErrMsg holds the full technical text while FriendlyMsg keeps the short one
                // chosen above; ResultCount is reset to 0, overwriting any value set before the
                // exception.
                baseDTO.ErrMsg = logMsg;
                baseDTO.ResultCount = 0;
                baseDTO.Success = false;
            }

            // Timing is recorded on both the normal path and the caught-error path; only the
            // missing-connection-string return skips it.
            Trace.TraceTimeDifference(_SessionId, pathFull, baseDTO, methodStartTime, DateTime.Now.Ticks);

            return baseDTO;
        }


         /// <summary>
         /// Saves one element-level row through _UpdateElementLevelFieldSP. Unlike
         /// SaveFieldNameData, every non-negative code counts as plain success with no message, so
         /// 0 and positive values cannot be told apart except through ResultCount.
         /// </summary>
         public BaseDTO SaveElementLevelData(Int32 staffId, Int32 ID, string levelName, Int32 order)
        {
            var currentMethod = System.Reflection.MethodBase.GetCurrentMethod();
            var methodClassPath = StringUtils.ShortenFullNamespace(currentMethod.Name);
            var pathFull = _ClassName + "." + methodClassPath;
            var methodStartTime = DateTime.Now.Ticks;
            string SPName = _UpdateElementLevelFieldSP;
            var baseDTO = new BaseDTO();

            if (string.IsNullOrEmpty(_ConnectionString))
            {
                baseDTO.FriendlyMsg = pathFull + ": ConnectionString is Missing";
                baseDTO.ErrMsg = pathFull + ": ConnectionString is Missing";
                baseDTO.Success = false;
                return baseDTO;
            }

            try
            {
                using (SqlConnection sqlConnection = new SqlConnection(_ConnectionString))
                {
                    sqlConnection.Open();

                    var paramStaffId = new SqlParameter("@staffId", staffId);
                    var paramID = new SqlParameter("@ID", ID);
                    // The levelName argument is bound to @ElementLevel and order to @OrderBy;
                    // these SQL names differ from the C# names, so a renamed procedure parameter
                    // has to be changed here by its SQL name.
                    var paramLevelName = new SqlParameter("@ElementLevel", levelName);
                    var paramOrderBy = new SqlParameter("@OrderBy", order);
                   
                    using (SqlCommand command = new SqlCommand(SPName, sqlConnection))
                    {
                        command.CommandTimeout = _TimeoutSeconds;
                        command.CommandType = CommandType.StoredProcedure;

                        command.Parameters.Add(paramStaffId);
                        command.Parameters.Add(paramID);
                        command.Parameters.Add(paramLevelName);
                        command.Parameters.Add(paramOrderBy);
                      
                        Object result = command.ExecuteScalar();

                        if (result != null)
                        {
                            Int32 updatedRows = Convert.ToInt32(result);
                            baseDTO.ResultCount = updatedRows;

                            // Because the first test takes every value from 0 up, the -1, -2 and
                            // other branches below are reached only by negative codes. For
                            // example, 3 gives Success true with ResultCount 3, and -1 with ID 12
                            // gives "Markbook Level ID (12) not found".
                            if (updatedRows >= 0)
                            {
                                baseDTO.Success = true;
                            }
                            else
                            if (updatedRows == -1)
                            {
                                baseDTO.ErrMsg = baseDTO.FriendlyMsg = string.Format("Markbook Level ID ({0}) not found", ID);
                                baseDTO.Success = false;
                            }
                            else if (updatedRows == -2)
                            {
                                baseDTO.ErrMsg = baseDTO.FriendlyMsg = string.Format("Staff ID ({0}) not found", staffId);
                                baseDTO.Success = false;
                            }
                            else
                            {
                                // Negative codes other than -1 and -2 share this fixed failure
                                // message.
                                baseDTO.ErrMsg = baseDTO.FriendlyMsg = "Markbook Level could Not be Updated";
                                baseDTO.Success = false;
                            }
                        }
                    }
                }

            }
            catch (Exception ex)
            {
                // Same error handling as the other methods: timeout text, otherwise a generic SQL
                // error naming pathFull.
                var logMsg = "SQL Error from " + pathFull + " (" + SPName + "): " + ex.Message;

                if (logMsg.ToUpper().Contains("TIMEOUT"))
                {
                    baseDTO.FriendlyMsg = "The SQL Operation Timed out";
                }
                else
                {
                    baseDTO.FriendlyMsg = "A SQL error has occured (" + pathFull + ")";
                }

                Trace.TraceErrorDAL(_SessionId, pathFull, logMsg, _ConnectionString, ex, _UserName);

                baseDTO.ErrMsg = logMsg;
                baseDTO.ResultCount = 0;
                baseDTO.Success = false;
            }

            Trace.TraceTimeDifference(_SessionId, pathFull, baseDTO, methodStartTime, DateTime.Now.Ticks);

            return baseDTO;
        }

         /// <summary>
         /// Deletes an element level by calling the same procedure as SaveElementLevelData
         /// (_UpdateElementLevelFieldSP) with the ID negated and fixed values for the level name
         /// and order.
         /// </summary>
         public BaseDTO DeleteElementLevelData(Int32 staffId, Int32 ID)
         {
             var currentMethod = System.Reflection.MethodBase.GetCurrentMethod();
             var methodClassPath = StringUtils.ShortenFullNamespace(currentMethod.Name);
             var pathFull = _ClassName + "." + methodClassPath;
             var methodStartTime = DateTime.Now.Ticks;
             string SPName = _UpdateElementLevelFieldSP;
             var baseDTO = new BaseDTO();

             if (string.IsNullOrEmpty(_ConnectionString))
             {
                 baseDTO.FriendlyMsg = pathFull + ": ConnectionString is Missing";
                 baseDTO.ErrMsg = pathFull + ": ConnectionString is Missing";
                 baseDTO.Success = false;
                 return baseDTO;
             }

             try
             {
                 using (SqlConnection sqlConnection = new SqlConnection(_ConnectionString))
                 {
                     sqlConnection.Open();

                     var paramStaffId = new SqlParameter("@staffId", staffId);
                     // The ID is sent with its sign flipped, e.g. ID 12 goes out as @ID = -12.
                     // Apart from the fixed values below, this sign is the only thing that sets
                     // the call apart from a save, so callers pass the positive ID.
                     var paramID = new SqlParameter("@ID", -ID);
                     // An empty level name and order 1 fill the two parameters the save also
                     // sends, so the procedure receives the same four parameters.
                     var paramLevelName = new SqlParameter("@ElementLevel", "");
                     var paramOrderBy = new SqlParameter("@OrderBy", 1);

                     using (SqlCommand command = new SqlCommand(SPName, sqlConnection))
                     {
                         command.CommandTimeout = _TimeoutSeconds;
                         command.CommandType = CommandType.StoredProcedure;

                         command.Parameters.Add(paramStaffId);
                         command.Parameters.Add(paramID);
                         command.Parameters.Add(paramLevelName);
                         command.Parameters.Add(paramOrderBy);

                         Object result = command.ExecuteScalar();

                         if (result != null)
                         {
                             // Unlike the save, this method does not copy the returned code into
                             // ResultCount.
                             Int32 updatedRows = Convert.ToInt32(result);

                             // A delete needs a positive code to succeed; 0 falls through to the
                             // last branch and is reported as "could Not be Deleted".
                             if (updatedRows > 0)
                             {
                                 baseDTO.Success = true;
                             }
                             else
                             if (updatedRows == -1)
                             {
                                 // The message shows the positive ID the caller passed, not the
                                 // negated value that was sent.
                                 baseDTO.ErrMsg = baseDTO.FriendlyMsg = string.Format("Markbook Level ID ({0}) not found", ID);
                                 baseDTO.Success = false;
                             }
                             else if (updatedRows == -2)
                             {
                                 baseDTO.ErrMsg = baseDTO.FriendlyMsg = string.Format("Staff ID ({0}) not found", staffId);
                                 baseDTO.Success = false;
                             }
                             else
                             {
                                 baseDTO.ErrMsg = baseDTO.FriendlyMsg = "Markbook Level could Not be Deleted";
                                 baseDTO.Success = false;
                             }
                         }
                     }
                 }

             }
             catch (Exception ex)
             {
                 // The catch block matches the save's: a timeout gets its own text, and everything
                 // else gets the generic SQL message.
                 var logMsg = "SQL Error from " + pathFull + " (" + SPName + "): " + ex.Message;

                 if (logMsg.ToUpper().Contains("TIMEOUT"))
                 {
                     baseDTO.FriendlyMsg = "The SQL Operation Timed out";
                 }
                 else
                 {
                     baseDTO.FriendlyMsg = "A SQL error has occured (" + pathFull + ")";
                 }

                 Trace.TraceErrorDAL(_SessionId, pathFull, logMsg, _ConnectionString, ex, _UserName);

                 baseDTO.ErrMsg = logMsg;
                 baseDTO.ResultCount = 0;
                 baseDTO.Success = false;
             }

             Trace.TraceTimeDifference(_SessionId, pathFull, baseDTO, methodStartTime, DateTime.Now.Ticks);

             return baseDTO;
         }

         /// <summary>
         /// Saves one grade-colour row (type, grade, description, background and font colour,
         /// order) through _UpdateGradeColourSP. Any non-negative code is success, and ResultCount
         /// carries the raw code.
         /// </summary>
         public BaseDTO SaveGradeColourData(Int32 staffId, Int32 ID, Int32 typeID, string grade, string description, string backgroundColour, string fontColour, Int32 order)
         {
             var currentMethod = System.Reflection.MethodBase.GetCurrentMethod();
             var methodClassPath = StringUtils.ShortenFullNamespace(currentMethod.Name);
             var pathFull = _ClassName + "." + methodClassPath;
             var methodStartTime = DateTime.Now.Ticks;
             string SPName = _UpdateGradeColourSP;
             var baseDTO = new BaseDTO();

             if (string.IsNullOrEmpty(_ConnectionString))
             {
                 baseDTO.FriendlyMsg = pathFull + ": ConnectionString is Missing";
                 baseDTO.ErrMsg = pathFull + ": ConnectionString is Missing";
                 baseDTO.Success = false;
                 return baseDTO;
             }

             try
             {
                 using (SqlConnection sqlConnection = new SqlConnection(_ConnectionString))
                 {
                     sqlConnection.Open();

                     var paramStaffId = new SqlParameter("@staffId", staffId);
                     var paramID = new SqlParameter("@ID", ID);
                     // typeID is bound as @ElementTypeID; the colour values are passed as strings
                     // with no checking here.
                     var paramElementTypeID = new SqlParameter("@ElementTypeID", typeID);
                     var paramGrade = new SqlParameter("@Grade", grade);
                     var paramDescription = new SqlParameter("@Description", description);
                     var paramBackgroundColour = new SqlParameter("@BackgroundColour", backgroundColour);
                     var paramFontColour = new SqlParameter("@FontColour", fontColour);
                     var paramOrderBy = new SqlParameter("@OrderBy", order);

                     using (SqlCommand command = new SqlCommand(SPName, sqlConnection))
                     {
                         command.CommandTimeout = _TimeoutSeconds;
                         command.CommandType = CommandType.StoredProcedure;

                         command.Parameters.Add(paramStaffId);
                         command.Parameters.Add(paramID);
                         command.Parameters.Add(paramElementTypeID);
                         command.Parameters.Add(paramGrade);
                         command.Parameters.Add(paramDescription);
                         command.Parameters.Add(paramBackgroundColour);
                         command.Parameters.Add(paramFontColour);
                         command.Parameters.Add(paramOrderBy);

                         Object result = command.ExecuteScalar();

                         if (result != null)
                         {
                             Int32 updatedRows = Convert.ToInt32(result);
                             baseDTO.ResultCount = updatedRows;

                             // As in the other saves, 0 and positive codes are both success with
                             // no message.
                             if (updatedRows >= 0)
                             {
                                 baseDTO.Success = true;
                             }
                             else
                             if (updatedRows == -1)
                             {
                                 baseDTO.ErrMsg = baseDTO.FriendlyMsg = string.Format("Markbook GradeColour ID ({0}) not found", ID);
                                 baseDTO.Success = false;
                             }
                             else if (updatedRows == -2)
                             {
                                 baseDTO.ErrMsg = baseDTO.FriendlyMsg = string.Format("Staff ID ({0}) not found", staffId);
                                 baseDTO.Success = false;
                             }
                             else
                             {
                                 // Other negative codes share this fixed failure text.
                                 baseDTO.ErrMsg = baseDTO.FriendlyMsg = "Markbook GradeColour could Not be Updated";
                                 baseDTO.Success = false;
                             }
                         }
                     }
                 }

             }
             catch (Exception ex)
             {
                 var logMsg = "SQL Error from " + pathFull + " (" + SPName + "): " + ex.Message;

                 // Timeout is checked first, so a message that contains both "TIMEOUT" and "UNIQUE
                 // KEY" gets the timeout text.
                 if (logMsg.ToUpper().Contains("TIMEOUT"))
                 {
                     baseDTO.FriendlyMsg = "The SQL Operation Timed out";
                 }
                 else if (logMsg.ToUpper().Contains("UNIQUE KEY"))
                 {
                     baseDTO.FriendlyMsg = "A Duplicate GradeColour with these values already exists";
                 }
                 else
                 {
                     baseDTO.FriendlyMsg = "A SQL error has occured (" + pathFull + ")";
                 }

                 Trace.TraceErrorDAL(_SessionId, pathFull, logMsg, _ConnectionString, ex, _UserName);

                 baseDTO.ErrMsg = logMsg;
                 baseDTO.ResultCount = 0;
                 baseDTO.Success = false;
             }

             Trace.TraceTimeDifference(_SessionId, pathFull, baseDTO, methodStartTime, DateTime.Now.Ticks);

             return baseDTO;
         }


          /// <summary>
          /// Deletes a grade colour through the same procedure as SaveGradeColourData, sending the
          /// negated ID, element type 1, empty strings for grade, description and both colours, and
          /// order 1.
          /// </summary>
          public BaseDTO DeleteGradeColourData(Int32 staffId, Int32 ID)
         {
             var currentMethod = System.Reflection.MethodBase.GetCurrentMethod();
             var methodClassPath = StringUtils.ShortenFullNamespace(currentMethod.Name);
             var pathFull = _ClassName + "." + methodClassPath;
             var methodStartTime = DateTime.Now.Ticks;
             string SPName = _UpdateGradeColourSP;
             var baseDTO = new BaseDTO();

             if (string.IsNullOrEmpty(_ConnectionString))
             {
                 baseDTO.FriendlyMsg = pathFull + ": ConnectionString is Missing";
                 baseDTO.ErrMsg = pathFull + ": ConnectionString is Missing";
                 baseDTO.Success = false;
                 return baseDTO;
             }

             try
             {
                 using (SqlConnection sqlConnection = new SqlConnection(_ConnectionString))
                 {
                     sqlConnection.Open();

                     var paramStaffId = new SqlParameter("@staffId", staffId);
                     // For example, ID 8 is sent as -8; every other value below is fixed and does
                     // not come from the caller.
                     var paramID = new SqlParameter("@ID", -ID);
                     var paramElementTypeID = new SqlParameter("@ElementTypeID", 1);
                     var paramGrade = new SqlParameter("@Grade", "");
                     var paramDescription = new SqlParameter("@Description", "");
                     var paramBackgroundColour = new SqlParameter("@BackgroundColour", "");
                     var paramFontColour = new SqlParameter("@FontColour", "");
                     var paramOrderBy = new SqlParameter("@OrderBy", 1);

                     using (SqlCommand command = new SqlCommand(SPName, sqlConnection))
                     {
                         command.CommandTimeout = _TimeoutSeconds;
                         command.CommandType = CommandType.StoredProcedure;

                         command.Parameters.Add(paramStaffId);
                         command.Parameters.Add(paramID);
                         command.Parameters.Add(paramElementTypeID);
                         command.Parameters.Add(paramGrade);
                         command.Parameters.Add(paramDescription);
                         command.Parameters.Add(paramBackgroundColour);
                         command.Parameters.Add(paramFontColour);
                         command.Parameters.Add(paramOrderBy);

                         Object result = command.ExecuteScalar();

                         if (result != null)
                         {
                             Int32 updatedRows = Convert.ToInt32(result);

                             // A positive code is needed for success; 0 is reported as "could Not
                             // be Deleted".
                             if (updatedRows > 0)
                             {
                                 baseDTO.Success = true;
                             }
                             else
                             if (updatedRows == -1)
                             {
                                 // The message echoes the caller's positive ID.
                                 baseDTO.ErrMsg = baseDTO.FriendlyMsg = string.Format("Markbook GradeColour ID ({0}) not found", ID);
                                 baseDTO.Success = false;
                             }
                             else if (updatedRows == -2)
                             {
                                 baseDTO.ErrMsg = baseDTO.FriendlyMsg = string.Format("Staff ID ({0}) not found", staffId);
                                 baseDTO.Success = false;
                             }
                             else
                             {
                                 baseDTO.ErrMsg = baseDTO.FriendlyMsg = "Markbook GradeColour could Not be Deleted";
                                 baseDTO.Success = false;
                             }
                         }
                     }
                 }

             }
             catch (Exception ex)
             {
                 var logMsg = "SQL Error from " + pathFull + " (" + SPName + "): " + ex.Message;

                 // Unlike the grade-colour save, this catch has no unique-key branch, so any error
                 // that is not a timeout gets the generic text.
                 if (logMsg.ToUpper().Contains("TIMEOUT"))
                 {
                     baseDTO.FriendlyMsg = "The SQL Operation Timed out";
                 }
                 else
                 {
                     baseDTO.FriendlyMsg = "A SQL error has occured (" + pathFull + ")";
                 }

                 Trace.TraceErrorDAL(_SessionId, pathFull, logMsg, _ConnectionString, ex, _UserName);

                 baseDTO.ErrMsg = logMsg;
                 baseDTO.ResultCount = 0;
                 baseDTO.Success = false;
             }

             Trace.TraceTimeDifference(_SessionId, pathFull, baseDTO, methodStartTime, DateTime.Now.Ticks);

             return baseDTO;
         }

          /// <summary>
          /// Saves one category row (name and order) through _UpdateCategorySP, using the same
          /// status-code rules as the other saves: non-negative is success, -1 means the category
          /// ID was not found, -2 means the staff ID was not found.
          /// </summary>
          public BaseDTO SaveCategoryData(Int32 staffId, Int32 ID, string category, Int32 orderBy)
          {
              var currentMethod = System.Reflection.MethodBase.GetCurrentMethod();
              var methodClassPath = StringUtils.ShortenFullNamespace(currentMethod.Name);
              var pathFull = _ClassName + "." + methodClassPath;
              var methodStartTime = DateTime.Now.Ticks;
              string SPName = _UpdateCategorySP;
              var baseDTO = new BaseDTO();

              if (string.IsNullOrEmpty(_ConnectionString))
              {
                  baseDTO.FriendlyMsg = pathFull + ": ConnectionString is Missing";
                  baseDTO.ErrMsg = pathFull + ": ConnectionString is Missing";
                  baseDTO.Success = false;
                  return baseDTO;
              }

              try
              {
                  using (SqlConnection sqlConnection = new SqlConnection(_ConnectionString))
                  {
                      sqlConnection.Open();

                      var paramStaffId = new SqlParameter("@staffId", staffId);
                      var paramID = new SqlParameter("@ID", ID);
                      // The category argument is bound as @Category and orderBy as @OrderBy.
                      var paramCategory = new SqlParameter("@Category", category);
                      var paramOrderBy = new SqlParameter("@OrderBy", orderBy);

                      using (SqlCommand command = new SqlCommand(SPName, sqlConnection))
                      {
                          command.CommandTimeout = _TimeoutSeconds;
                          command.CommandType = CommandType.StoredProcedure;

                          command.Parameters.Add(paramStaffId);
                          command.Parameters.Add(paramID);
                          command.Parameters.Add(paramCategory);
                          command.Parameters.Add(paramOrderBy);

                          Object result = command.ExecuteScalar();

                          if (result != null)
                          {
                              Int32 updatedRows = Convert.ToInt32(result);
                              baseDTO.ResultCount = updatedRows;

                              // Zero and positive codes both count as success, and ResultCount
                              // holds the value returned.
                              if (updatedRows >= 0)
                              {
                                  baseDTO.Success = true;
                              }
                              else
                              if (updatedRows == -1)
                              {
                                  baseDTO.ErrMsg = baseDTO.FriendlyMsg = string.Format("Markbook Category ID ({0}) not found", ID);
                                  baseDTO.Success = false;
                              }
                              else if (updatedRows == -2)
                              {
                                  baseDTO.ErrMsg = baseDTO.FriendlyMsg = string.Format("Staff ID ({0}) not found", staffId);
                                  baseDTO.Success = false;
                              }
                              else
                              {
                                  // Other negative codes get this fixed failure message.
                                  baseDTO.ErrMsg = baseDTO.FriendlyMsg = "Markbook Category could Not be Updated";
                                  baseDTO.Success = false;
                              }
                          }
                      }
                  }

              }
              catch (Exception ex)
              {
                  var logMsg = "SQL Error from " + pathFull + " (" + SPName + "): " + ex.Message;

                  if (logMsg.ToUpper().Contains("TIMEOUT"))
                  {
                      baseDTO.FriendlyMsg = "The SQL Operation Timed out";
                  }
                  else
                  {
                      baseDTO.FriendlyMsg = "A SQL error has occured (" + pathFull + ")";
                  }

                  Trace.TraceErrorDAL(_SessionId, pathFull, logMsg, _ConnectionString, ex, _UserName);

                  baseDTO.ErrMsg = logMsg;
                  baseDTO.ResultCount = 0;
                  baseDTO.Success = false;
              }

              Trace.TraceTimeDifference(_SessionId, pathFull, baseDTO, methodStartTime, DateTime.Now.Ticks);

              return baseDTO;
          }

          /// <summary>
          /// Deletes a category through the same procedure as SaveCategoryData, sending the negated
          /// ID and an empty category name.
          /// </summary>
          public BaseDTO DeleteCategoryData(Int32 staffId, Int32 ID)
          {
              var currentMethod = System.Reflection.MethodBase.GetCurrentMethod();
              var methodClassPath = StringUtils.ShortenFullNamespace(currentMethod.Name);
              var pathFull = _ClassName + "." + methodClassPath;
              var methodStartTime = DateTime.Now.Ticks;
              string SPName = _UpdateCategorySP;
              var baseDTO = new BaseDTO();

              if (string.IsNullOrEmpty(_ConnectionString))
              {
                  baseDTO.FriendlyMsg = pathFull + ": ConnectionString is Missing";
                  baseDTO.ErrMsg = pathFull + ": ConnectionString is Missing";
                  baseDTO.Success = false;
                  return baseDTO;
              }

              try
              {
                  using (SqlConnection sqlConnection = new SqlConnection(_ConnectionString))
                  {
                      sqlConnection.Open();

                      var paramStaffId = new SqlParameter("@staffId", staffId);
                      // For example, ID 4 is sent as @ID = -4.
                      var paramID = new SqlParameter("@ID", -ID);
                      // Only three parameters are built and added for this call; no @OrderBy value
                      // is bound here, unlike in the save.
                      var paramCategory = new SqlParameter("@Category", "");

                      using (SqlCommand command = new SqlCommand(SPName, sqlConnection))
                      {
                          command.CommandTimeout = _TimeoutSeconds;
                          command.CommandType = CommandType.StoredProcedure;

                          command.Parameters.Add(paramStaffId);
                          command.Parameters.Add(paramID);
                          command.Parameters.Add(paramCategory);

                          Object result = command.ExecuteScalar();

                          if (result != null)
                          {
                              Int32 updatedRows = Convert.ToInt32(result);

                              // Success needs a positive code; 0 and negatives other than -1 and
                              // -2 fall to "could Not be Deleted".
                              if (updatedRows > 0)
                              {
                                  baseDTO.Success = true;
                              }
                              else
                              if (updatedRows == -1)
                              {
                                  // The message reports the caller's positive ID.
                                  baseDTO.ErrMsg = baseDTO.FriendlyMsg = string.Format("Markbook Category ID ({0}) not found", ID);
                                  baseDTO.Success = false;
                              }
                              else if (updatedRows == -2)
                              {
                                  baseDTO.ErrMsg = baseDTO.FriendlyMsg = string.Format("Staff ID ({0}) not found", staffId);
                                  baseDTO.Success = false;
                              }
                              else
                              {
                                  baseDTO.ErrMsg = baseDTO.FriendlyMsg = "Markbook Category could Not be Deleted";
                                  baseDTO.Success = false;
                              }
                          }
                      }
                  }

              }
              catch (Exception ex)
              {
                  // The error handling matches the other deletes: timeout text, otherwise the
                  // generic SQL message.
                  var logMsg = "SQL Error from " + pathFull + " (" + SPName + "): " + ex.Message;

                  if (logMsg.ToUpper().Contains("TIMEOUT"))
                  {
                      baseDTO.FriendlyMsg = "The SQL Operation Timed out";
                  }
                  else
                  {
                      baseDTO.FriendlyMsg = "A SQL error has occured (" + pathFull + ")";
                  }

                  Trace.TraceErrorDAL(_SessionId, pathFull, logMsg, _ConnectionString, ex, _UserName);

                  baseDTO.ErrMsg = logMsg;
                  baseDTO.ResultCount = 0;
                  baseDTO.Success = false;
              }

              Trace.TraceTimeDifference(_SessionId, pathFull, baseDTO, methodStartTime, DateTime.Now.Ticks);

              return baseDTO;
          }

          /// <summary>
          /// Saves one course element through _UpdateCourseElementSP, binding sixteen parameters.
          /// The returned code is mapped onto ResultID as well as Success, so a caller can read
          /// back the row ID for a positive result or the negative status code for a failure.
          /// </summary>
          public BaseDTO SaveCourseElementData(Int32 staffId, Int32 ID, Int32? parentRowID, Int32 elementTypeID, Int32 courseID, string code, string description, string externalCode, decimal? size, decimal? outOfPoints, Int32? elementLevelID, bool reportToPG, bool isActive, Int32 orderBy, int optionalGroupID, int addElementsID)
          {
              var currentMethod = System.Reflection.MethodBase.GetCurrentMethod();
              var methodClassPath = StringUtils.ShortenFullNamespace(currentMethod.Name);
              var pathFull = _ClassName + "." + methodClassPath;
              var methodStartTime = DateTime.Now.Ticks;
              string SPName = _UpdateCourseElementSP;
              var baseDTO = new BaseDTO();

              if (string.IsNullOrEmpty(_ConnectionString))
              {
                  baseDTO.FriendlyMsg = pathFull + ": ConnectionString is Missing";
                  baseDTO.ErrMsg = pathFull + ": ConnectionString is Missing";
                  baseDTO.Success = false;
                  return baseDTO;
              }

              try
              {
                  using (SqlConnection sqlConnection = new SqlConnection(_ConnectionString))
                  {
                      sqlConnection.Open();

                      // A missing or non-positive parent or element-level ID is turned into null
                      // before binding. For example, parentRowID 0 or -3 becomes null, while 17
                      // stays 17.
                      if ((parentRowID ?? 0) <= 0) { parentRowID = null; }
                      if ((elementLevelID ?? 0) <= 0) { elementLevelID = null; }

                      var paramStaffId = new SqlParameter("@staffId", staffId);
                      var paramRowID = new SqlParameter("@ID", ID);
                      var paramElementTypeID = new SqlParameter("@ElementTypeID", elementTypeID);
                      var paramCourseID = new SqlParameter("@CourseID", courseID);
                      var paramCode = new SqlParameter("@Code", code);
                      var paramDescription = new SqlParameter("@Description", description);
                      // Nullable size and out-of-points values are passed as they are; when null
                      // they go in as null rather than DBNull.Value.
                      var paramSize = new SqlParameter("@Size", size);
                      var paramOutOfPoints = new SqlParameter("@OutOfPoints", outOfPoints);
                      // parentRowID is bound as @DirectParentID after the normalising step above,
                      // so a non-positive parent is never sent as a number.
                      var paramDirectParentID = new SqlParameter("@DirectParentID", parentRowID);
                      var paramElementLevelID = new SqlParameter("@ElementLevelID", elementLevelID);
                      var paramExternalCode = new SqlParameter("@ExternalCode", externalCode);
                      var paramReportToPG = new SqlParameter("@ReportToPG", reportToPG);
                      var paramIsActive = new SqlParameter("@IsActive", isActive);
                      var paramOrderBy = new SqlParameter("@OrderBy", orderBy);
                      // optionalGroupID and addElementsID are plain ints bound as @GroupID and
                      // @AddGroupElements; unlike the parent and level IDs, they get no mapping to
                      // null.
                      var paramGroupID = new SqlParameter("@GroupID", optionalGroupID);
                      var paramAddGroupElements = new SqlParameter("@AddGroupElements", addElementsID);


                      using (SqlCommand command = new SqlCommand(SPName, sqlConnection))
                      {
                          command.CommandTimeout = _TimeoutSeconds;
                          command.CommandType = CommandType.StoredProcedure;

                          command.Parameters.Add(paramStaffId);
                          command.Parameters.Add(paramRowID);
                          command.Parameters.Add(paramElementTypeID);
                          command.Parameters.Add(paramCourseID);
                          command.Parameters.Add(paramCode);
                          command.Parameters.Add(paramDescription);
                          command.Parameters.Add(paramSize);
                          command.Parameters.Add(paramOutOfPoints);
                          command.Parameters.Add(paramDirectParentID);
                          command.Parameters.Add(paramElementLevelID);
                          command.Parameters.Add(paramExternalCode);
                          command.Parameters.Add(paramReportToPG);
                          command.Parameters.Add(paramIsActive);
                          command.Parameters.Add(paramOrderBy);
                          command.Parameters.Add(paramGroupID);
                          command.Parameters.Add(paramAddGroupElements);


                          Object result = command.ExecuteScalar();

                          if (result != null)
                          {
                              Int32 saveResult = Convert.ToInt32(result); // new row ID if >0

                              // Zero is success with no row touched: ResultCount and ResultID are
                              // both set to 0.
                              if (saveResult == 0)
                              {
                                  baseDTO.Success = true;
                                  baseDTO.ResultCount = 0;
                                  baseDTO.ResultID = 0;
                              }
                              else if (saveResult > 0)
                              {
                                  // For a positive code, ResultCount is fixed at 1 and ResultID
                                  // takes the returned value, e.g. 845 gives ResultID 845.
                                  baseDTO.Success = true;
                                  baseDTO.ResultCount = 1;
                                  baseDTO.ResultID = saveResult;
                              }
                              else if (saveResult == -1)
                              {
                                  // On each failure code ResultID is set to that negative value,
                                  // e.g. -1, so callers can tell the cases apart without parsing
                                  // the message; ResultCount is not set on these paths.
                                  baseDTO.Success = false;
                                  baseDTO.ErrMsg = baseDTO.FriendlyMsg = string.Format("Course Element ID ({0}) not found", ID);
                                  baseDTO.ResultID = saveResult;
                              }
                              else if (saveResult == -2)
                              {
                                  baseDTO.Success = false;
                                  baseDTO.ErrMsg = baseDTO.FriendlyMsg = string.Format("Staff ID ({0}) not found", staffId);
                                  baseDTO.ResultID = saveResult;
                              }
                              else
                              {
                                  baseDTO.Success = false;
                                  // Negative codes other than -1 and -2 land here, and ResultID
                                  // still carries the exact code.
                                  baseDTO.ErrMsg = baseDTO.FriendlyMsg = "Course Element could Not be Updated";
                                  baseDTO.ResultID = saveResult;
                              }
                          }
                      }
                  }

              }
              catch (Exception ex)
              {
                  var logMsg = "SQL Error from " + pathFull + " (" + SPName + "): " + ex.Message;

                  // Timeout is tested before the unique-key text, so a timeout message is never
                  // reported as a duplicate code.
                  if (logMsg.ToUpper().Contains("TIMEOUT"))
                  {
                      baseDTO.FriendlyMsg = "The SQL Operation Timed out";
                  }
                  else if (logMsg.ToUpper().Contains("UNIQUE KEY CONSTRAINT"))
                  {
                      // The friendly text names the code the caller passed, e.g. code "MATH1"
                      // gives "The Code (MATH1) already exists - it may be Inactive".
                      baseDTO.FriendlyMsg = "The Code (" + code + ") already exists - it may be Inactive";
                  }
                  else
                  {
                      baseDTO.FriendlyMsg = "A SQL error has occured (" + pathFull + ")";
                  }

                  Trace.TraceErrorDAL(_SessionId, pathFull, logMsg, _ConnectionString, ex, _UserName);

                  // ResultID is left as it was before the exception, while ErrMsg, ResultCount and
                  // Success are overwritten.
                  baseDTO.ErrMsg = logMsg;
                  baseDTO.ResultCount = 0;
                  baseDTO.Success = false;
              }

              // The elapsed time is logged with the final DTO, after either the status mapping or
              // the catch block has filled it in.
              Trace.TraceTimeDifference(_SessionId, pathFull, baseDTO, methodStartTime, DateTime.Now.Ticks);

              return baseDTO;
          }

        #endregion


    }
}
