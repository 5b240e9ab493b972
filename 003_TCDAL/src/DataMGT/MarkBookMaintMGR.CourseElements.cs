/*
 * Reads course element records for the markbook maintenance screens through one select stored
 * procedure, named by _SelectMaintDataSP, and turns each returned row into a
 * MarkbookMaintCourseElementDTO inside a MarkbookMaintCourseElementListDTO. The three loaders
 * differ only in the @DataType value they send with @SelectID ("COURSEELEMENTS" or
 * "COURSEELEMENTSTREE" with a course ID, "CHILDELEMENTS" with a parent ID) and in the tree
 * loader's filter on inactive rows. Each checks the connection string, fills a DataSet, maps the
 * first table row by row, and reports failure through Success, FriendlyMsg and ErrMsg on the
 * result instead of throwing. Each traces its elapsed time at the end and traces errors through
 * the shared Trace helper with the instance's session and user values.
 */
using System;
using System.Data;
using System.Data.Sql;
using System.Data.SqlClient;
using TC.DAL.Utils;
using TC.DAL.DataMGT.DTO;
using System.Reflection;

namespace TC.DAL.DataMGT
{
    public partial class MarkBookMaintMGR : BaseMGR
    {

        /// <summary>
        /// Returns every element row the procedure gives back for courseID, with no filtering by
        /// status, so inactive elements are included. Callers must check Success before using
        /// DTOlist, since errors are returned in the result, not thrown.
        /// </summary>
        public MarkbookMaintCourseElementListDTO LoadCourseElementData(int courseID)
        {
            // The method name read by reflection builds methodName, which prefixes every message
            // and trace entry from this call.
            String ProcedureName = StringUtils.ShortenFullNamespace(MethodBase.GetCurrentMethod().Name);
            String methodName = _ClassName + "." + ProcedureName;
            // Start time in ticks (100-nanosecond units), compared with the time taken after the
            // try/catch to trace how long the whole call took.
            long startTicks = DateTime.Now.Ticks;

            MarkbookMaintCourseElementListDTO returnValue = new MarkbookMaintCourseElementListDTO();

            #region Verify base data for SQL command.
            // Without a connection string the method returns at once with Success false and
            // ResultCount untouched; this early return skips the timing trace at the end, so such
            // calls show up only through the returned messages.
            if (String.IsNullOrEmpty(_ConnectionString))
            {
                returnValue.FriendlyMsg = methodName + ": ConnectionString is Missing";
                returnValue.ErrMsg = methodName + ": ConnectionString is Missing";
                returnValue.Success = false;
                return returnValue;
            }
            #endregion

            // commandName is declared outside the try so the catch block can name the procedure in
            // its error message.
            String commandName = _SelectMaintDataSP;

            try
            {
                // The using block disposes the connection even when mapping throws. The connection
                // is not opened here because SqlDataAdapter.Fill opens a closed connection itself
                // and closes it again when done.
                using (SqlConnection connection = new SqlConnection(_ConnectionString))
                {
                    #region Setup SQL command.

                    // @DataType selects which query the shared procedure runs; "COURSEELEMENTS"
                    // asks for the elements of one course, with that course's ID carried in
                    // @SelectID.
                    SqlParameter parameterDraftPlans = new SqlParameter("@DataType", "COURSEELEMENTS");
                 


                    SqlParameter parameterPlanID = new SqlParameter("@SelectID", courseID);
                    


                    #endregion

                    using (SqlCommand command = new SqlCommand(commandName, connection))
                    {
                        // CommandTimeout is in seconds; when it runs out, the exception message
                        // mentions a timeout, which the catch block turns into the timed-out
                        // friendly message.
                        command.CommandTimeout = _TimeoutSeconds;
                        command.CommandType = CommandType.StoredProcedure;
                        command.Parameters.Add(parameterDraftPlans);                        
                        command.Parameters.Add(parameterPlanID);
               

                        SqlDataAdapter adapter = new SqlDataAdapter(command);
                        DataSet data = new DataSet();
                        // Fill puts each result set of the procedure in its own table. Only the
                        // first table is read below, so later result sets are ignored, and a
                        // procedure that returns no result set makes Tables[0] throw, which ends
                        // in the catch block.
                        adapter.Fill(data);

                        // ResultCount is the row count, set before mapping; if any row fails to
                        // map, the catch block resets it to 0.
                        returnValue.ResultCount = data.Tables[0].Rows.Count;

                        // Each row becomes one DTO in the order the procedure returns them;
                        // nothing is sorted here, so OrderBy is only carried through for the
                        // caller.
                        foreach (DataRow row in data.Tables[0].Rows)
                        {
                            #region Setup Object
                            MarkbookMaintCourseElementDTO dto = new MarkbookMaintCourseElementDTO();
                            // ID and OGP_ElementTypeID are read without a DBNull check, so a null
                            // in either makes Convert.ToInt32 throw and the whole load fails
                            // through the catch block, not just this row.
                            dto.ID = Convert.ToInt32(row["ID"]);
                            dto.ElementTypeID = Convert.ToInt32(row["OGP_ElementTypeID"]);
                            // Nullable columns follow one pattern: assign a default first, then
                            // overwrite only when the value is not DBNull, so a null text column
                            // ends up as "" and a null number as 0, never null.
                            dto.ElementTypeName = "";
                            if (!Convert.IsDBNull(row["ElementTypeName"]))
                            {
                                dto.ElementTypeName = Convert.ToString(row["ElementTypeName"]);
                            }
                            dto.ElementAlternativeName = "";
                            if (!Convert.IsDBNull(row["ElementAlternativeName"]))
                            {
                                dto.ElementAlternativeName = Convert.ToString(row["ElementAlternativeName"]);
                            }
                            dto.ParentElementTypeName = "";
                            if (!Convert.IsDBNull(row["ParentElementTypeName"]))
                            {
                                dto.ParentElementTypeName = Convert.ToString(row["ParentElementTypeName"]);
                            }
                            dto.ElementLevelID = 0;
                            if (!Convert.IsDBNull(row["OGP_ElementLevelID"]))
                            {
                                dto.ElementLevelID = Convert.ToInt32(row["OGP_ElementLevelID"]);
                            }
                            dto.ElementLevelName = "";
                            if (!Convert.IsDBNull(row["ElementLevelName"]))
                            {
                                dto.ElementLevelName = Convert.ToString(row["ElementLevelName"]);
                            }
                            dto.DirectParentID = 0;
                            if (!Convert.IsDBNull(row["DirectParentID"]))
                            {
                                dto.DirectParentID = Convert.ToInt32(row["DirectParentID"]);
                            }
                            dto.TopLevelParentID = 0;
                            if (!Convert.IsDBNull(row["TopLevelParentID"]))
                            {
                                dto.TopLevelParentID = Convert.ToInt32(row["TopLevelParentID"]);
                            }
                            dto.ElementCode = "";
                            if (!Convert.IsDBNull(row["ElementCode"]))
                            {
                                dto.ElementCode = Convert.ToString(row["ElementCode"]);
                            }
                            dto.ExternalCode = "";
                            // ExternalUnitCode, Description, ReportToParents, CourseCode and
                            // AutoCompleteStatus are guarded with Columns.Contains, so a result
                            // set without them still maps; the other columns are indexed directly
                            // and a missing one throws and fails the load. Note the DTO's
                            // ExternalCode is filled from the column named ExternalUnitCode.
                            if (row.Table.Columns.Contains("ExternalUnitCode"))
                            {
                                if (!Convert.IsDBNull(row["ExternalUnitCode"]))
                                {
                                    dto.ExternalCode = Convert.ToString(row["ExternalUnitCode"]);
                                }
                            }
                            dto.Description = "";
                            if (row.Table.Columns.Contains("Description"))
                            {
                                if (!Convert.IsDBNull(row["Description"]))
                                {
                                    dto.Description = Convert.ToString(row["Description"]);
                                }
                            }
                            // A ReportToParents column wins; ShowOnReportToParents is read only
                            // when ReportToParents is absent altogether, so a present but null
                            // ReportToParents leaves false without looking at the other column.
                            // Convert.ToBoolean takes a bit or number (1 gives true, 0 gives
                            // false) or a "True"/"False" string.
                            dto.ReportToParents = false;
                            if (row.Table.Columns.Contains("ReportToParents"))
                            {
                                if (!Convert.IsDBNull(row["ReportToParents"]))
                                {
                                    dto.ReportToParents = Convert.ToBoolean(row["ReportToParents"]);
                                }
                            }
                            else
                            {                               
                                if (row.Table.Columns.Contains("ShowOnReportToParents") && !Convert.IsDBNull(row["ShowOnReportToParents"]))
                                {
                                    dto.ReportToParents = Convert.ToBoolean(row["ShowOnReportToParents"]);
                                }
                            }
                            // CourseID is read without a Columns.Contains guard, unlike CourseCode
                            // below, so the result set must carry a CourseID column.
                            dto.CourseID = 0;
                            if (!Convert.IsDBNull(row["CourseID"]))
                            {
                                dto.CourseID = Convert.ToInt32(row["CourseID"]);
                            }
                            dto.CourseCode = "";
                            if (row.Table.Columns.Contains("CourseCode"))
                            {
                                if (!Convert.IsDBNull(row["CourseCode"]))
                                {
                                    dto.CourseCode = Convert.ToString(row["CourseCode"]);
                                }
                            }
                            // Size and OutOfPoints get no default here, so a null leaves whatever
                            // value the DTO starts with.
                            if (!Convert.IsDBNull(row["Size"]))
                            {
                                dto.Size = Convert.ToDecimal(row["Size"]);
                            }
                            if (!Convert.IsDBNull(row["OutOfPoints"]))
                            {
                                dto.OutOfPoints = Convert.ToDecimal(row["OutOfPoints"]);
                            }
                            dto.RecordStatus = "";
                            // RecordStatus is kept as text here and read again below to derive
                            // IsActive.
                            if (!Convert.IsDBNull(row["RecordStatus"]))
                            {
                                dto.RecordStatus = Convert.ToString(row["RecordStatus"]);
                            }
                            dto.OrderBy = 0;
                            if (!Convert.IsDBNull(row["OrderBy"]))
                            {
                                dto.OrderBy = Convert.ToInt32(row["OrderBy"]);
                            }
                            // IsUsed, IsAllocatedToGroup and HasChildren each count as true only
                            // when their string form is exactly "1": a value of 1 gives "1" and
                            // true, while 0, 2 or any other text gives false. ToUpper leaves "1"
                            // unchanged.
                            dto.InUse = false;
                            if (!Convert.IsDBNull(row["IsUsed"]))
                            {
                                if (Convert.ToString(row["IsUsed"]).ToUpper() == "1")
                                {
                                    dto.InUse = true;
                                }
                            }          
                            
                            dto.IsAllocated = false;
                            if (!Convert.IsDBNull(row["IsAllocatedToGroup"]))
                            {
                                if (Convert.ToString(row["IsAllocatedToGroup"]).ToUpper() == "1")
                                {
                                    dto.IsAllocated = true;
                                }
                            }

                            dto.HasChildren = false;
                            if (!Convert.IsDBNull(row["HasChildren"]))
                            {
                                if (Convert.ToString(row["HasChildren"]).ToUpper() == "1")
                                {
                                    dto.HasChildren = true;
                                }
                            }

                            // RecordStatus is compared after upper-casing, so "Active" or "ACTIVE"
                            // gives true, while "Inactive", "" or a null status gives false; this
                            // is the flag LoadCourseElementTreeData filters on.
                            dto.IsActive = false;
                            if (!Convert.IsDBNull(row["RecordStatus"]))
                            {
                                if (Convert.ToString(row["RecordStatus"]).ToUpper() == "ACTIVE")
                                {
                                    dto.IsActive = true;
                                }
                            }
                            dto.AutoCompleteStatus = "";
                            if (row.Table.Columns.Contains("AutoCompleteStatus"))
                            {
                                if (!Convert.IsDBNull(row["AutoCompleteStatus"]))
                                {
                                    dto.AutoCompleteStatus = Convert.ToString(row["AutoCompleteStatus"]);
                                }
                            }



                            // A DTO is added only after all its fields have mapped; if a later row
                            // throws, DTOs from earlier rows stay in DTOlist even though Success
                            // ends up false and ResultCount 0.
                            returnValue.DTOlist.Add(dto);
                            #endregion
                        }
                        // Reached only when every row mapped; an empty first table still gives
                        // Success true with ResultCount 0 and an empty list.
                        returnValue.Success = true;
                    }
                }
            }
            catch (Exception ex)
            {
                // The error text has the form "SQL Error from <class>.<method> (<procedure>):
                // <exception message>", used both for ErrMsg and for the error trace.
                String errorMessage = "SQL Error from " + methodName + " (" + commandName + "): " + ex.Message;
                // The search runs over the whole upper-cased text, not just ex.Message, so any
                // "timeout" in it gives the timed-out friendly message; every other failure,
                // including mapping errors such as a null ID, gets the general message naming the
                // method.
                if (errorMessage.ToUpper().Contains("TIMEOUT"))
                {
                    returnValue.FriendlyMsg = "The SQL Operation Timed out";
                }
                else
                {
                    returnValue.FriendlyMsg = "A SQL error has occured (" + methodName + ")";
                }

                // The trace receives the exception itself, while the caller receives only the
                // built text in ErrMsg.
                Trace.TraceErrorDAL(_SessionId, methodName, errorMessage, _ConnectionString, ex, _UserName);
                returnValue.ErrMsg = errorMessage;
                // Clears the count set before mapping, so a failed call never reports rows.
                returnValue.ResultCount = 0;
                returnValue.Success = false;
            }


            // Runs after both success and caught failure, passing the result along with the start
            // and end ticks.
            Trace.TraceTimeDifference(_SessionId, methodName, returnValue, startTicks, DateTime.Now.Ticks);
            return returnValue;
        }



    public MarkbookMaintCourseElementListDTO LoadChildElementData(int parentID)
        {
            // methodName here carries this method's own name, which tells its traces and messages
            // apart from the other two loaders.
            String ProcedureName = StringUtils.ShortenFullNamespace(MethodBase.GetCurrentMethod().Name);
            String methodName = _ClassName + "." + ProcedureName;
            long startTicks = DateTime.Now.Ticks;

            MarkbookMaintCourseElementListDTO returnValue = new MarkbookMaintCourseElementListDTO();

            #region Verify base data for SQL command.
            // Same early return as the other loaders: Success false, both messages set, no timing
            // trace.
            if (String.IsNullOrEmpty(_ConnectionString))
            {
                returnValue.FriendlyMsg = methodName + ": ConnectionString is Missing";
                returnValue.ErrMsg = methodName + ": ConnectionString is Missing";
                returnValue.Success = false;
                return returnValue;
            }
            #endregion

            // Kept outside the try so the catch block can name the procedure.
            String commandName = _SelectMaintDataSP;

            try
            {
                // Disposed on every path; Fill opens and closes the connection itself.
                using (SqlConnection connection = new SqlConnection(_ConnectionString))
                {
                    #region Setup SQL command.

                     // "CHILDELEMENTS" picks the child-element query; the parameter names are
                     // shared with the other two loaders and only the values differ.
                     SqlParameter parameterDraftPlans = new SqlParameter("@DataType", "CHILDELEMENTS");
                  

                    

                    SqlParameter parameterPlanID = new SqlParameter("@SelectID", parentID);
                    

                    #endregion

                    using (SqlCommand command = new SqlCommand(commandName, connection))
                    {
                        // Timeout in seconds, feeding the timeout check in the catch block.
                        command.CommandTimeout = _TimeoutSeconds;
                        command.CommandType = CommandType.StoredProcedure;
                        command.Parameters.Add(parameterDraftPlans);                        
                        command.Parameters.Add(parameterPlanID);
                

                        SqlDataAdapter adapter = new SqlDataAdapter(command);
                        DataSet data = new DataSet();
                        // Only the first result table is used; a call that yields no table throws
                        // here or just below and fails through the catch block.
                        adapter.Fill(data);

                        // Counts every row returned, before any row is mapped.
                        returnValue.ResultCount = data.Tables[0].Rows.Count;

                        foreach (DataRow row in data.Tables[0].Rows)
                        {
                            #region Setup Object
                            MarkbookMaintCourseElementDTO dto = new MarkbookMaintCourseElementDTO();
                            // As in the other loaders, a null ID or element type ID throws and
                            // fails the whole call.
                            dto.ID = Convert.ToInt32(row["ID"]);
                            dto.ElementTypeID = Convert.ToInt32(row["OGP_ElementTypeID"]);
                            dto.ElementTypeName = "";
                            if (!Convert.IsDBNull(row["ElementTypeName"]))
                            {
                                dto.ElementTypeName = Convert.ToString(row["ElementTypeName"]);
                            }
                            dto.ElementAlternativeName = "";
                            if (!Convert.IsDBNull(row["ElementAlternativeName"]))
                            {
                                dto.ElementAlternativeName = Convert.ToString(row["ElementAlternativeName"]);
                            }
                            dto.ParentElementTypeName = "";
                            if (!Convert.IsDBNull(row["ParentElementTypeName"]))
                            {
                                dto.ParentElementTypeName = Convert.ToString(row["ParentElementTypeName"]);
                            }
                            dto.ElementLevelID = 0;
                            if (!Convert.IsDBNull(row["OGP_ElementLevelID"]))
                            {
                                dto.ElementLevelID = Convert.ToInt32(row["OGP_ElementLevelID"]);
                            }
                            dto.ElementLevelName = "";
                            if (!Convert.IsDBNull(row["ElementLevelName"]))
                            {
                                dto.ElementLevelName = Convert.ToString(row["ElementLevelName"]);
                            }
                            dto.DirectParentID = 0;
                            if (!Convert.IsDBNull(row["DirectParentID"]))
                            {
                                dto.DirectParentID = Convert.ToInt32(row["DirectParentID"]);
                            }
                            dto.TopLevelParentID = 0;
                            if (!Convert.IsDBNull(row["TopLevelParentID"]))
                            {
                                dto.TopLevelParentID = Convert.ToInt32(row["TopLevelParentID"]);
                            }
                            dto.ElementCode = "";
                            if (!Convert.IsDBNull(row["ElementCode"]))
                            {
                                dto.ElementCode = Convert.ToString(row["ElementCode"]);
                            }
                            // Optional columns are guarded with Columns.Contains; a missing
                            // guarded column leaves the default ("" or false), while a missing
                            // unguarded one fails the load.
                            dto.ExternalCode = "";
                            if (row.Table.Columns.Contains("ExternalUnitCode"))
                            {
                                if (!Convert.IsDBNull(row["ExternalUnitCode"]))
                                {
                                    dto.ExternalCode = Convert.ToString(row["ExternalUnitCode"]);
                                }
                            }
                            dto.Description = "";
                            if (row.Table.Columns.Contains("Description"))
                            {
                                if (!Convert.IsDBNull(row["Description"]))
                                {
                                    dto.Description = Convert.ToString(row["Description"]);
                                }
                            }
                            // ShowOnReportToParents is consulted only when the ReportToParents
                            // column does not exist at all.
                            dto.ReportToParents = false;
                            if (row.Table.Columns.Contains("ReportToParents"))
                            {
                                if (!Convert.IsDBNull(row["ReportToParents"]))
                                {
                                    dto.ReportToParents = Convert.ToBoolean(row["ReportToParents"]);
                                }
                            }
                            else
                            {                               
                                if (row.Table.Columns.Contains("ShowOnReportToParents") && !Convert.IsDBNull(row["ShowOnReportToParents"]))
                                {
                                    dto.ReportToParents = Convert.ToBoolean(row["ShowOnReportToParents"]);
                                }
                            }
                            dto.CourseID = 0;
                            if (!Convert.IsDBNull(row["CourseID"]))
                            {
                                dto.CourseID = Convert.ToInt32(row["CourseID"]);
                            }
                            dto.CourseCode = "";
                            if (row.Table.Columns.Contains("CourseCode"))
                            {
                                if (!Convert.IsDBNull(row["CourseCode"]))
                                {
                                    dto.CourseCode = Convert.ToString(row["CourseCode"]);
                                }
                            }
                            // Null Size or OutOfPoints leaves the DTO's starting value.
                            if (!Convert.IsDBNull(row["Size"]))
                            {
                                dto.Size = Convert.ToDecimal(row["Size"]);
                            }
                            if (!Convert.IsDBNull(row["OutOfPoints"]))
                            {
                                dto.OutOfPoints = Convert.ToDecimal(row["OutOfPoints"]);
                            }
                            dto.RecordStatus = "";
                            if (!Convert.IsDBNull(row["RecordStatus"]))
                            {
                                dto.RecordStatus = Convert.ToString(row["RecordStatus"]);
                            }
                            dto.OrderBy = 0;
                            if (!Convert.IsDBNull(row["OrderBy"]))
                            {
                                dto.OrderBy = Convert.ToInt32(row["OrderBy"]);
                            }
                            // Only a string form of exactly "1" sets these flags; 0 or any other
                            // value leaves false.
                            dto.InUse = false;
                            if (!Convert.IsDBNull(row["IsUsed"]))
                            {
                                if (Convert.ToString(row["IsUsed"]).ToUpper() == "1")
                                {
                                    dto.InUse = true;
                                }
                            }

                            dto.IsAllocated = false;
                            if (!Convert.IsDBNull(row["IsAllocatedToGroup"]))
                            {
                                if (Convert.ToString(row["IsAllocatedToGroup"]).ToUpper() == "1")
                                {
                                    dto.IsAllocated = true;
                                }
                            }

                            dto.HasChildren = false;
                            if (!Convert.IsDBNull(row["HasChildren"]))
                            {
                                if (Convert.ToString(row["HasChildren"]).ToUpper() == "1")
                                {
                                    dto.HasChildren = true;
                                }
                            }

                            // Case-insensitive match on "ACTIVE"; a null status leaves IsActive
                            // false.
                            dto.IsActive = false;
                            if (!Convert.IsDBNull(row["RecordStatus"]))
                            {
                                if (Convert.ToString(row["RecordStatus"]).ToUpper() == "ACTIVE")
                                {
                                    dto.IsActive = true;
                                }
                            }
                            dto.AutoCompleteStatus = "";
                            if (row.Table.Columns.Contains("AutoCompleteStatus"))
                            {
                                if (!Convert.IsDBNull(row["AutoCompleteStatus"]))
                                {
                                    dto.AutoCompleteStatus = Convert.ToString(row["AutoCompleteStatus"]);
                                }
                            }

                            // Added without any status check, so inactive children come back too.
                            returnValue.DTOlist.Add(dto);
                            #endregion
                        }
                        // Set only after all rows map; zero rows still counts as success.
                        returnValue.Success = true;
                    }
                }
            }
            catch (Exception ex)
            {
                String errorMessage = "SQL Error from " + methodName + " (" + commandName + "): " + ex.Message;
                // Timeout text anywhere in the built message gives the timed-out friendly message;
                // anything else gets the general one.
                if (errorMessage.ToUpper().Contains("TIMEOUT"))
                {
                    returnValue.FriendlyMsg = "The SQL Operation Timed out";
                }
                else
                {
                    returnValue.FriendlyMsg = "A SQL error has occured (" + methodName + ")";
                }

                // Error trace first, then ErrMsg, ResultCount 0 and Success false; DTOs mapped
                // before the failure stay in DTOlist.
                Trace.TraceErrorDAL(_SessionId, methodName, errorMessage, _ConnectionString, ex, _UserName);
                returnValue.ErrMsg = errorMessage;
                returnValue.ResultCount = 0;
                returnValue.Success = false;
            }

            // Timing is traced on success and on caught failure alike.
            Trace.TraceTimeDifference(_SessionId, methodName, returnValue, startTicks, DateTime.Now.Ticks);
            return returnValue;
        }



        /// <summary>
        /// Will load all the Course Elements returned in the TreeView format.
        /// </summary>
        /// <param name="courseID">Course ID to filter Elements by.</param>
        /// <param name="loadInactive">Indicates if the In-Active Elements should be returned.</param>
        public MarkbookMaintCourseElementListDTO LoadCourseElementTreeData(int courseID, bool loadInactive)
        {
            // Sends "COURSEELEMENTSTREE" with courseID and maps each row as the other two loaders
            // do; the one extra step is the active filter applied just before each DTO is added.
            String ProcedureName = StringUtils.ShortenFullNamespace(MethodBase.GetCurrentMethod().Name);
            String methodName = _ClassName + "." + ProcedureName;
            long startTicks = DateTime.Now.Ticks;

            MarkbookMaintCourseElementListDTO returnValue = new MarkbookMaintCourseElementListDTO();

            #region Verify base data for SQL command.
            // Returns early with Success false and no timing trace, as the other loaders do.
            if (String.IsNullOrEmpty(_ConnectionString))
            {
                returnValue.FriendlyMsg = methodName + ": ConnectionString is Missing";
                returnValue.ErrMsg = methodName + ": ConnectionString is Missing";
                returnValue.Success = false;
                return returnValue;
            }
            #endregion

            String commandName = _SelectMaintDataSP;

            try
            {
                using (SqlConnection connection = new SqlConnection(_ConnectionString))
                {
                    #region Setup SQL command.

                    // "COURSEELEMENTSTREE" selects the tree query; @SelectID carries the course ID
                    // as in LoadCourseElementData.
                    SqlParameter parameterDraftPlans = new SqlParameter("@DataType", "COURSEELEMENTSTREE");
                  


                    SqlParameter parameterPlanID = new SqlParameter("@SelectID", courseID);
                    


                    #endregion

                    using (SqlCommand command = new SqlCommand(commandName, connection))
                    {
                        // Timeout in seconds; expiry ends in the catch block with the timed-out
                        // message.
                        command.CommandTimeout = _TimeoutSeconds;
                        command.CommandType = CommandType.StoredProcedure;
                        command.Parameters.Add(parameterDraftPlans);                        
                        command.Parameters.Add(parameterPlanID);
                       

                        SqlDataAdapter adapter = new SqlDataAdapter(command);
                        DataSet data = new DataSet();
                        // Fill opens and closes the connection; only Tables[0] is read.
                        adapter.Fill(data);

                        // ResultCount counts all rows from the procedure, before the active
                        // filter, so with loadInactive false it can exceed DTOlist.Count: 10 rows
                        // of which 3 are inactive give ResultCount 10 and 7 DTOs.
                        returnValue.ResultCount = data.Tables[0].Rows.Count;

                        foreach (DataRow row in data.Tables[0].Rows)
                        {
                            #region Setup Object
                            MarkbookMaintCourseElementDTO dto = new MarkbookMaintCourseElementDTO();
                            // Unguarded reads: a null ID or element type ID fails the whole load,
                            // including rows the filter would have dropped.
                            dto.ID = Convert.ToInt32(row["ID"]);
                            dto.ElementTypeID = Convert.ToInt32(row["OGP_ElementTypeID"]);
                            dto.ElementTypeName = "";
                            if (!Convert.IsDBNull(row["ElementTypeName"]))
                            {
                                dto.ElementTypeName = Convert.ToString(row["ElementTypeName"]);
                            }
                            dto.ElementAlternativeName = "";
                            if (!Convert.IsDBNull(row["ElementAlternativeName"]))
                            {
                                dto.ElementAlternativeName = Convert.ToString(row["ElementAlternativeName"]);
                            }
                            dto.ParentElementTypeName = "";
                            if (!Convert.IsDBNull(row["ParentElementTypeName"]))
                            {
                                dto.ParentElementTypeName = Convert.ToString(row["ParentElementTypeName"]);
                            }
                            dto.ElementLevelID = 0;
                            if (!Convert.IsDBNull(row["OGP_ElementLevelID"]))
                            {
                                dto.ElementLevelID = Convert.ToInt32(row["OGP_ElementLevelID"]);
                            }
                            dto.ElementLevelName = "";
                            if (!Convert.IsDBNull(row["ElementLevelName"]))
                            {
                                dto.ElementLevelName = Convert.ToString(row["ElementLevelName"]);
                            }
                            dto.DirectParentID = 0;
                            if (!Convert.IsDBNull(row["DirectParentID"]))
                            {
                                dto.DirectParentID = Convert.ToInt32(row["DirectParentID"]);
                            }
                            dto.TopLevelParentID = 0;
                            if (!Convert.IsDBNull(row["TopLevelParentID"]))
                            {
                                dto.TopLevelParentID = Convert.ToInt32(row["TopLevelParentID"]);
                            }
                            dto.ElementCode = "";
                            if (!Convert.IsDBNull(row["ElementCode"]))
                            {
                                dto.ElementCode = Convert.ToString(row["ElementCode"]);
                            }
                            dto.ExternalCode = "";
                            if (row.Table.Columns.Contains("ExternalUnitCode"))
                            {
                                if (!Convert.IsDBNull(row["ExternalUnitCode"]))
                                {
                                    dto.ExternalCode = Convert.ToString(row["ExternalUnitCode"]);
                                }
                            }
                            dto.Description = "";
                            if (row.Table.Columns.Contains("Description"))
                            {
                                if (!Convert.IsDBNull(row["Description"]))
                                {
                                    dto.Description = Convert.ToString(row["Description"]);
                                }
                            }
                            // Falls back to ShowOnReportToParents only when no ReportToParents
                            // column exists.
                            dto.ReportToParents = false;
                            if (row.Table.Columns.Contains("ReportToParents"))
                            {
                                if (!Convert.IsDBNull(row["ReportToParents"]))
                                {
                                    dto.ReportToParents = Convert.ToBoolean(row["ReportToParents"]);
                                }
                            }
                            else
                            {                               
                                if (row.Table.Columns.Contains("ShowOnReportToParents") && !Convert.IsDBNull(row["ShowOnReportToParents"]))
                                {
                                    dto.ReportToParents = Convert.ToBoolean(row["ShowOnReportToParents"]);
                                }
                            }
                            dto.CourseID = 0;
                            if (!Convert.IsDBNull(row["CourseID"]))
                            {
                                dto.CourseID = Convert.ToInt32(row["CourseID"]);
                            }
                            dto.CourseCode = "";
                            if (row.Table.Columns.Contains("CourseCode"))
                            {
                                if (!Convert.IsDBNull(row["CourseCode"]))
                                {
                                    dto.CourseCode = Convert.ToString(row["CourseCode"]);
                                }
                            }
                            // Null decimals are skipped, leaving the DTO's starting values.
                            if (!Convert.IsDBNull(row["Size"]))
                            {
                                dto.Size = Convert.ToDecimal(row["Size"]);
                            }
                            if (!Convert.IsDBNull(row["OutOfPoints"]))
                            {
                                dto.OutOfPoints = Convert.ToDecimal(row["OutOfPoints"]);
                            }
                            dto.RecordStatus = "";
                            if (!Convert.IsDBNull(row["RecordStatus"]))
                            {
                                dto.RecordStatus = Convert.ToString(row["RecordStatus"]);
                            }
                            dto.OrderBy = 0;
                            if (!Convert.IsDBNull(row["OrderBy"]))
                            {
                                dto.OrderBy = Convert.ToInt32(row["OrderBy"]);
                            }
                            // Flags become true only for a string form of exactly "1".
                            dto.InUse = false;
                            if (!Convert.IsDBNull(row["IsUsed"]))
                            {
                                if (Convert.ToString(row["IsUsed"]).ToUpper() == "1")
                                {
                                    dto.InUse = true;
                                }
                            }

                            dto.IsAllocated = false;
                            if (!Convert.IsDBNull(row["IsAllocatedToGroup"]))
                            {
                                if (Convert.ToString(row["IsAllocatedToGroup"]).ToUpper() == "1")
                                {
                                    dto.IsAllocated = true;
                                }
                            }

                            dto.HasChildren = false;
                            if (!Convert.IsDBNull(row["HasChildren"]))
                            {
                                if (Convert.ToString(row["HasChildren"]).ToUpper() == "1")
                                {
                                    dto.HasChildren = true;
                                }
                            }

                            // This IsActive value drives the filter below: "Active" in any case
                            // gives true, any other or null status gives false.
                            dto.IsActive = false;
                            if (!Convert.IsDBNull(row["RecordStatus"]))
                            {
                                if (Convert.ToString(row["RecordStatus"]).ToUpper() == "ACTIVE")
                                {
                                    dto.IsActive = true;
                                }
                            }



                            // Keep the DTO when loadInactive is true or the row is active; with
                            // loadInactive false a row with status "Inactive" or a null status is
                            // mapped and then dropped.
                            if (loadInactive == true || dto.IsActive == true)
                            {
                                returnValue.DTOlist.Add(dto);
                            }
                            #endregion
                        }
                        // Success is true even when the filter drops every row, leaving DTOlist
                        // empty while ResultCount stays above zero.
                        returnValue.Success = true;
                    }
                }
            }
            catch (Exception ex)
            {
                String errorMessage = "SQL Error from " + methodName + " (" + commandName + "): " + ex.Message;
                // Same timeout check as the other loaders, over the whole upper-cased message.
                if (errorMessage.ToUpper().Contains("TIMEOUT"))
                {
                    returnValue.FriendlyMsg = "The SQL Operation Timed out";
                }
                else
                {
                    returnValue.FriendlyMsg = "A SQL error has occured (" + methodName + ")";
                }

                // The error trace gets the exception, ErrMsg gets the built text, and ResultCount
                // is reset to 0.
                Trace.TraceErrorDAL(_SessionId, methodName, errorMessage, _ConnectionString, ex, _UserName);
                returnValue.ErrMsg = errorMessage;
                returnValue.ResultCount = 0;
                returnValue.Success = false;
            }

            // Traced on both success and caught failure, using the ticks taken at the start.
            Trace.TraceTimeDifference(_SessionId, methodName, returnValue, startTicks, DateTime.Now.Ticks);
            return returnValue;
        }

    }
}
