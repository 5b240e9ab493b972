/*
 * Loads reference data for mark book maintenance from the database and maps it into list DTOs.
 * Every loader calls the one stored procedure named by the inherited _SelectMaintDataSP field,
 * passing a @DataType value that picks which rows come back; one loader also passes @SelectID.
 * Each loader follows the same path. It checks the connection string, fills a DataSet, turns each
 * row of the first table into a DTO with DBNull mapped to a default, then sets Success. Errors are
 * not thrown to the caller; they are logged through Trace.TraceErrorDAL and returned inside the
 * DTO with Success set to false. The constructor needs a non-empty connection string from the base
 * class, so a usable instance always starts with one.
 */
using System;
using System.Data;
using System.Data.SqlClient;
using System.Reflection;
using static TC.DALHelpers.MGRHelper;
using TC.DAL.DataMGT.DTO;
using TC.DAL.Utils;

namespace TC.DAL.DataMGT
{
    /// <summary>
    /// TC MGR
    /// Management Class to handle view data
    /// </summary>
    public partial class MarkBookMaintMGR : BaseMGR
    {
        /// <summary>
        /// Sets up Connection String etc
        /// </summary>
        /// <param name="sessionParams"></param>
        public MarkBookMaintMGR(TC.DALHelpers.MGRHelper.SessionParams sessionParams)
            : base(sessionParams)
        {

            // The check runs after the base constructor has set _ConnectionString from the session
            // parameters. An empty or null value stops construction with an exception, so a caller
            // never gets an instance that cannot reach the database.
            if (string.IsNullOrEmpty(_ConnectionString)) { throw new Exception("Missing Connection String"); }

        }

        #region Loaders

        /// <summary>
        /// Select All Data for Element Types
        /// </summary>
        public MarkBookMaintElementTypeListDTO LoadTypeData()
        {

            //Start new Method 
            string methodName = _ClassName + "." + StringUtils.ShortenFullNamespace(MethodBase.GetCurrentMethod().Name);

            //Get Timestamp
            long ticksMSStart = DateTime.Now.Ticks;

            //DTO
            MarkBookMaintElementTypeListDTO dataDTOList = new MarkBookMaintElementTypeListDTO();

            // connection Check.
            if (string.IsNullOrEmpty(_ConnectionString))
            {
                // If the connection string is missing, the loader returns at once with the same
                // text in both the friendly and error messages. No SQL is run, nothing is sent to
                // Trace, and ResultCount keeps the value the DTO starts with.
                dataDTOList.FriendlyMsg = methodName + ": " + "ConnectionString is Missing";
                dataDTOList.ErrMsg = methodName + ": " + "ConnectionString is Missing";
                dataDTOList.Success = false;
                return dataDTOList;
            }

            //Define SQL Function
            string SP = _SelectMaintDataSP;

            // The try block covers the connection, the query and the mapping of every row. Any
            // exception, from SQL or from a bad cast while mapping, ends up in the catch below and
            // comes back as a failed DTO instead of being thrown.
            try
            {
                // The connection is never opened here. SqlDataAdapter.Fill opens a closed
                // connection itself and closes it again after reading, and the using block still
                // disposes it when control leaves the block.
                using (SqlConnection conn = new SqlConnection(_ConnectionString))
                {

                    // All loaders call the same stored procedure, and this @DataType value picks
                    // the result set. The column names read below must match what the procedure
                    // returns for this value, or the indexer throws and the whole load fails.
                    SqlParameter sqlDataParams = new SqlParameter("@DataType", "MARKBOOKTYPES");
                    using (SqlCommand cmd = new SqlCommand(SP, conn))
                    {

                        // The timeout comes from the base class and is in seconds. For SqlCommand
                        // a value of 0 means wait with no limit.
                        cmd.CommandTimeout = _TimeoutSeconds;
                        cmd.CommandType = CommandType.StoredProcedure;
                        cmd.Parameters.Add(sqlDataParams);
                        // In this loader the adapter and the DataSet are disposed by using blocks
                        // once the rows have been mapped.
                        using (SqlDataAdapter da = new SqlDataAdapter(cmd))
                        {
                            using (DataSet ds = new DataSet())
                            {

                                // Fill runs the procedure and adds one DataTable for each result
                                // set. Only the first table is read below, so any later result
                                // sets are ignored.
                                da.Fill(ds);
                                // ResultCount is set from the first table before any row is
                                // mapped. If the procedure returns no result set, Tables[0] throws
                                // and the catch handles it.
                                dataDTOList.ResultCount = ds.Tables[0].Rows.Count;
                                foreach (DataRow dr in ds.Tables[0].Rows)
                                {

                                    MarkbookMaintElementTypeDTO dataDTO = new MarkbookMaintElementTypeDTO();
                                    // ID has no DBNull check. Convert.ToInt32 on DBNull throws
                                    // InvalidCastException, so one NULL ID fails the whole load.
                                    dataDTO.ID = Convert.ToInt32(dr["ID"]);
                                    // Each optional column follows the same pattern: assign a
                                    // default first, then overwrite it only when the cell is not
                                    // DBNull. A NULL Description therefore becomes an empty
                                    // string, never null.
                                    dataDTO.Description = "";
                                    if (!Convert.IsDBNull(dr["Description"]))
                                    {
                                        dataDTO.Description = Convert.ToString(dr["Description"]);
                                    }
                                    dataDTO.AltName = "";
                                    if (!Convert.IsDBNull(dr["ElementAlternativeName"]))
                                    {
                                        dataDTO.AltName = Convert.ToString(dr["ElementAlternativeName"]);
                                    }

                                    // Image stays null, not an empty array, when the column is
                                    // NULL, so callers must check for null. The direct cast needs
                                    // a binary column; any other stored type throws
                                    // InvalidCastException.
                                    dataDTO.Image = null;
                                    if (!Convert.IsDBNull(dr["ElementImage"]))
                                    {
                                        dataDTO.Image = (byte[])dr["ElementImage"];
                                    }

                                    // The colour is kept as the raw string from the database and
                                    // is not parsed or checked here.
                                    dataDTO.BackgroundColour = "";
                                    if (!Convert.IsDBNull(dr["ElementBackgroundColour"]))
                                    {
                                        dataDTO.BackgroundColour = Convert.ToString(dr["ElementBackgroundColour"]);
                                    }

                                    dataDTOList.DTOlist.Add(dataDTO);
                                }
                                // Success is set only after every row has mapped without an
                                // exception, so a true value means DTOlist holds all ResultCount
                                // rows.
                                dataDTOList.Success = true;
                            }

                        }
                    }
                }
            }
            catch (Exception ex)
            {

                // The error text names both the method and the procedure. For example, a message
                // "Execution Timeout Expired." from the loader gives "SQL Error from
                // <class>.LoadTypeData (<procedure>): Execution Timeout Expired.".
                string errMsg = "SQL Error from " + methodName + " (" + SP + "): " + ex.Message;
                // The test looks at the whole composed message in upper case, so "Timeout",
                // "timeout" and "TIMEOUT" all pick the timeout wording for FriendlyMsg.
                if (errMsg.ToUpper().Contains("TIMEOUT"))
                {
                    dataDTOList.FriendlyMsg = "The SQL Operation Timed out";
                }
                else
                {
                    dataDTOList.FriendlyMsg = "A SQL error has occured (" + methodName + ")";
                }
                // The full error is logged together with the session id, the connection string,
                // the exception and the user name before the DTO is filled in for the caller.
                TC.DAL.Utils.Trace.TraceErrorDAL(_SessionId, methodName, errMsg, _ConnectionString, ex, _UserName);
                dataDTOList.ErrMsg = errMsg;         //YES, instead of returning error, put it into return DTO
                // ResultCount is reset to 0, but DTOlist is not cleared. Rows mapped before the
                // failing row stay in the list, so callers should trust Success and not the list
                // contents.
                dataDTOList.ResultCount = 0;
                dataDTOList.Success = false;

            }
            //Trace Time
            Trace.TraceTimeDifference(_SessionId, methodName, dataDTOList, ticksMSStart, DateTime.Now.Ticks, "");
            // The timing trace runs after both the success path and the catch path, using the
            // start and end DateTime ticks (100 ns each, so 10,000 ticks is 1 ms). The early
            // return for a missing connection string skips it.
            return dataDTOList;
        }


        /// <summary>
        /// Select All Data for Element Category
        /// </summary>
        public MarkbookMaintCategoryListDTO LoadCategoryData()
        {

            //Start new Method 
            string methodName = _ClassName + "." + StringUtils.ShortenFullNamespace(MethodBase.GetCurrentMethod().Name);

            //Get Timestamp
            long ticksMSStart = DateTime.Now.Ticks;

            //DTO
            MarkbookMaintCategoryListDTO dataDTOList = new MarkbookMaintCategoryListDTO();

            // connection Check.
            if (string.IsNullOrEmpty(_ConnectionString))
            {
                // This is the same guard as in the other loaders. It returns a failed DTO without
                // tracing or touching the database.
                dataDTOList.FriendlyMsg = methodName + ": " + "ConnectionString is Missing";
                dataDTOList.ErrMsg = methodName + ": " + "ConnectionString is Missing";
                dataDTOList.Success = false;
                return dataDTOList;
            }

            //Define SQL Function
            string SP = _SelectMaintDataSP;

            try
            {
                using (SqlConnection conn = new SqlConnection(_ConnectionString))
                {

                    // "MARKBOOKCATEGORIES" makes the procedure return category rows with the
                    // Category, OrderBy and CategoryCount columns read below.
                    SqlParameter sqlDataParams = new SqlParameter("@DataType", "MARKBOOKCATEGORIES");
                    using (SqlCommand cmd = new SqlCommand(SP, conn))
                    {
                        cmd.CommandTimeout = _TimeoutSeconds;
                        cmd.CommandType = CommandType.StoredProcedure;
                        cmd.Parameters.Add(sqlDataParams);
                        SqlDataAdapter da = new SqlDataAdapter(cmd);
                        DataSet ds = new DataSet();

                        // Fill opens and closes the connection itself. Rows are then read from the
                        // first table only.
                        da.Fill(ds);
                        dataDTOList.ResultCount = ds.Tables[0].Rows.Count;
                        foreach (DataRow dr in ds.Tables[0].Rows)
                        {

                            MarkbookMaintCategoryDTO dataDTO = new MarkbookMaintCategoryDTO();
                            // A NULL ID throws here and fails the whole category load.
                            dataDTO.ID = Convert.ToInt32(dr["ID"]);
                            dataDTO.Category = "";
                            if (!Convert.IsDBNull(dr["Category"]))
                            {
                                dataDTO.Category = Convert.ToString(dr["Category"]);
                            }
                            dataDTO.Description = "";
                            // Description is read only if the result set has that column. Without
                            // the Columns.Contains check, a missing column would throw
                            // ArgumentException and fail the load; with it, the field stays empty.
                            if (dr.Table.Columns.Contains("Description"))
                            {
                                if (!Convert.IsDBNull(dr["Description"]))
                                {
                                    dataDTO.Description = Convert.ToString(dr["Description"]);
                                }
                            }
                            // OrderBy defaults to 0 when NULL. Convert.ToInt32 takes any numeric
                            // column type, but a decimal value is rounded, for example 2.5 becomes
                            // 2.
                            dataDTO.OrderBy = 0;
                            if (!Convert.IsDBNull(dr["OrderBy"]))
                            {
                                dataDTO.OrderBy = Convert.ToInt32(dr["OrderBy"]);
                            }

                            // CategoryCount also defaults to 0 when NULL, so a category with no
                            // count reads the same as one with a count of zero.
                            dataDTO.CategoryCount = 0;
                            if (!Convert.IsDBNull(dr["CategoryCount"]))
                            {
                                dataDTO.CategoryCount = Convert.ToInt32(dr["CategoryCount"]);
                            }

                            dataDTOList.DTOlist.Add(dataDTO);
                        }
                        // Success is set only once all rows have been added.
                        dataDTOList.Success = true;

                    }
                }
            }
            catch (Exception ex)
            {

                string errMsg = "SQL Error from " + methodName + " (" + SP + "): " + ex.Message;
                // The same case-insensitive timeout test decides which friendly message is shown.
                if (errMsg.ToUpper().Contains("TIMEOUT"))
                {
                    dataDTOList.FriendlyMsg = "The SQL Operation Timed out";
                }
                else
                {
                    dataDTOList.FriendlyMsg = "A SQL error has occured (" + methodName + ")";
                }
                TC.DAL.Utils.Trace.TraceErrorDAL(_SessionId, methodName, errMsg, _ConnectionString, ex, _UserName);
                dataDTOList.ErrMsg = errMsg;         //YES, instead of returning error, put it into return DTO
                dataDTOList.ResultCount = 0;
                dataDTOList.Success = false;

            }
            //Trace Time
            Trace.TraceTimeDifference(_SessionId, methodName, dataDTOList, ticksMSStart, DateTime.Now.Ticks, "");
            // Timing is traced on both the success path and the error path before the DTO is
            // returned.
            return dataDTOList;
        }


        /// <summary>
        /// Select All Data for Element 'Field' Names
        /// </summary>
        public MarkBookMaintElementTypeFieldListDTO LoadFieldNameData()
        {

            //Start new Method 
            string methodName = _ClassName + "." + StringUtils.ShortenFullNamespace(MethodBase.GetCurrentMethod().Name);

            //Get Timestamp
            long ticksMSStart = DateTime.Now.Ticks;

            //DTO
            MarkBookMaintElementTypeFieldListDTO dataDTOList = new MarkBookMaintElementTypeFieldListDTO();

            // connection Check.
            if (string.IsNullOrEmpty(_ConnectionString))
            {
                dataDTOList.FriendlyMsg = methodName + ": " + "ConnectionString is Missing";
                dataDTOList.ErrMsg = methodName + ": " + "ConnectionString is Missing";
                dataDTOList.Success = false;
                return dataDTOList;
            }

            //Define SQL Function
            string SP = _SelectMaintDataSP;

            try
            {
                using (SqlConnection conn = new SqlConnection(_ConnectionString))
                {

                    // "MARKBOOKFIELDS" returns one row per field name, together with the category
                    // it belongs to and its usage flags.
                    SqlParameter sqlDataParams = new SqlParameter("@DataType", "MARKBOOKFIELDS");
                    using (SqlCommand cmd = new SqlCommand(SP, conn))
                    {
                        cmd.CommandTimeout = _TimeoutSeconds;
                        cmd.CommandType = CommandType.StoredProcedure;
                        cmd.Parameters.Add(sqlDataParams);
                        SqlDataAdapter da = new SqlDataAdapter(cmd);
                        DataSet ds = new DataSet();

                        da.Fill(ds);
                        dataDTOList.ResultCount = ds.Tables[0].Rows.Count;
                        foreach (DataRow dr in ds.Tables[0].Rows)
                        {

                            MarkbookMaintElementTypeFieldDTO dataDTO = new MarkbookMaintElementTypeFieldDTO();
                            dataDTO.ID = Convert.ToInt32(dr["ID"]);
                            // CategoryID defaults to -1, not 0, when the link is NULL. An unlinked
                            // field is therefore not confused with a category whose id is 0.
                            dataDTO.CategoryID = -1;
                            if (!Convert.IsDBNull(dr["MarkbookField_CategoryID"]))
                            {
                                dataDTO.CategoryID = Convert.ToInt32(dr["MarkbookField_CategoryID"]);
                            }
                            // The category name comes from the "Category" column of the result
                            // set.
                            dataDTO.CategoryName = "";
                            if (!Convert.IsDBNull(dr["Category"]))
                            {
                                dataDTO.CategoryName = Convert.ToString(dr["Category"]);
                            }
                            // The system and override versions of the name and the abbreviation
                            // are each read on their own, with NULL becoming an empty string. This
                            // method does not choose between them.
                            dataDTO.SystemName = "";
                            if (!Convert.IsDBNull(dr["SystemName"]))
                            {
                                dataDTO.SystemName = Convert.ToString(dr["SystemName"]);
                            }
                            dataDTO.OverrideName = "";
                            if (!Convert.IsDBNull(dr["OverrideName"]))
                            {
                                dataDTO.OverrideName = Convert.ToString(dr["OverrideName"]);
                            }
                            dataDTO.SystemAbbvn = "";
                            if (!Convert.IsDBNull(dr["SystemAbbvn"]))
                            {
                                dataDTO.SystemAbbvn = Convert.ToString(dr["SystemAbbvn"]);
                            }
                            dataDTO.OverrideAbbvn = "";
                            if (!Convert.IsDBNull(dr["OverrideAbbvn"]))
                            {
                                dataDTO.OverrideAbbvn = Convert.ToString(dr["OverrideAbbvn"]);
                            }
                            // The flags are unboxed with a direct (bool) cast, so these columns
                            // must be SQL bit. A column of another type, such as int, throws
                            // InvalidCastException and fails the load.
                            dataDTO.UnitIsUsed = false;
                            if (!Convert.IsDBNull(dr["UnitIsUsed"]))
                            {
                                dataDTO.UnitIsUsed = (bool)dr["UnitIsUsed"];
                            }
                            // There are six flags in three pairs (Unit, Assessment, Criteria),
                            // each with an IsUsed flag and an IsVisibleByDefault flag. Every flag
                            // becomes false when its cell is NULL.
                            dataDTO.UnitIsVisibleByDefault = false;
                            if (!Convert.IsDBNull(dr["UnitIsVisibleByDefault"]))
                            {
                                dataDTO.UnitIsVisibleByDefault = (bool)dr["UnitIsVisibleByDefault"];
                            }
                            dataDTO.AssessmentIsUsed = false;
                            if (!Convert.IsDBNull(dr["AssessmentIsUsed"]))
                            {
                                dataDTO.AssessmentIsUsed = (bool)dr["AssessmentIsUsed"];
                            }
                            dataDTO.AssessmentIsVisibleByDefault = false;
                            if (!Convert.IsDBNull(dr["AssessmentIsVisibleByDefault"]))
                            {
                                dataDTO.AssessmentIsVisibleByDefault = (bool)dr["AssessmentIsVisibleByDefault"];
                            }
                            dataDTO.CriteriaIsUsed = false;
                            if (!Convert.IsDBNull(dr["CriteriaIsUsed"]))
                            {
                                dataDTO.CriteriaIsUsed = (bool)dr["CriteriaIsUsed"];
                            }
                            dataDTO.CriteriaIsVisibleByDefault = false;
                            if (!Convert.IsDBNull(dr["CriteriaIsVisibleByDefault"]))
                            {
                                dataDTO.CriteriaIsVisibleByDefault = (bool)dr["CriteriaIsVisibleByDefault"];
                            }
                            // OrderBy becomes 0 when NULL, just as it does in the other loaders.
                            dataDTO.OrderBy = 0;
                            if (!Convert.IsDBNull(dr["OrderBy"]))
                            {
                                dataDTO.OrderBy = Convert.ToInt32(dr["OrderBy"]);
                            }

                            dataDTOList.DTOlist.Add(dataDTO);
                        }
                        // Success is only reached after all rows, including every bool cast, have
                        // mapped.
                        dataDTOList.Success = true;

                    }
                }
            }
            catch (Exception ex)
            {

                string errMsg = "SQL Error from " + methodName + " (" + SP + "): " + ex.Message;
                if (errMsg.ToUpper().Contains("TIMEOUT"))
                {
                    dataDTOList.FriendlyMsg = "The SQL Operation Timed out";
                }
                else
                {
                    dataDTOList.FriendlyMsg = "A SQL error has occured (" + methodName + ")";
                }
                TC.DAL.Utils.Trace.TraceErrorDAL(_SessionId, methodName, errMsg, _ConnectionString, ex, _UserName);
                // The error text goes into the DTO while ResultCount and Success are reset. Any
                // rows already added stay in DTOlist.
                dataDTOList.ErrMsg = errMsg;         //YES, instead of returning error, put it into return DTO
                dataDTOList.ResultCount = 0;
                dataDTOList.Success = false;

            }
            //Trace Time
            Trace.TraceTimeDifference(_SessionId, methodName, dataDTOList, ticksMSStart, DateTime.Now.Ticks, "");
            // The timing trace and the return follow both outcomes.
            return dataDTOList;
        }


        /// <summary>
        /// Select All Data for Element Levels
        /// </summary>
        public MarkBookMaintElementLevelListDTO LoadElementLevelData()
        {

            //Start new Method 
            string methodName = _ClassName + "." + StringUtils.ShortenFullNamespace(MethodBase.GetCurrentMethod().Name);

            //Get Timestamp
            long ticksMSStart = DateTime.Now.Ticks;

            //DTO
            MarkBookMaintElementLevelListDTO dataDTOList = new MarkBookMaintElementLevelListDTO();

            // connection Check.
            if (string.IsNullOrEmpty(_ConnectionString))
            {
                dataDTOList.FriendlyMsg = methodName + ": " + "ConnectionString is Missing";
                dataDTOList.ErrMsg = methodName + ": " + "ConnectionString is Missing";
                dataDTOList.Success = false;
                return dataDTOList;
            }

            //Define SQL Function
            string SP = _SelectMaintDataSP;

            try
            {
                using (SqlConnection conn = new SqlConnection(_ConnectionString))
                {

                    // "MARKBOOKLEVELS" returns element level rows with their level text, name
                    // description, order and element count.
                    SqlParameter sqlDataParams = new SqlParameter("@DataType", "MARKBOOKLEVELS");
                    using (SqlCommand cmd = new SqlCommand(SP, conn))
                    {

                        cmd.CommandTimeout = _TimeoutSeconds;
                        cmd.CommandType = CommandType.StoredProcedure;
                        cmd.Parameters.Add(sqlDataParams);
                        SqlDataAdapter da = new SqlDataAdapter(cmd);
                        DataSet ds = new DataSet();

                        da.Fill(ds);
                        dataDTOList.ResultCount = ds.Tables[0].Rows.Count;
                        foreach (DataRow dr in ds.Tables[0].Rows)
                        {

                            MarkbookMaintElementLevelDTO dataDTO = new MarkbookMaintElementLevelDTO();
                            // The ID is required. A NULL value throws and ends up in the catch.
                            dataDTO.ID = Convert.ToInt32(dr["ID"]);
                            dataDTO.ElementLevel = "";
                            if (!Convert.IsDBNull(dr["ElementLevel"]))
                            {
                                dataDTO.ElementLevel = Convert.ToString(dr["ElementLevel"]);
                            }
                            // The name description becomes an empty string when NULL.
                            dataDTO.ElementNameDescription = "";
                            if (!Convert.IsDBNull(dr["ElementNameDescription"]))
                            {
                                dataDTO.ElementNameDescription = Convert.ToString(dr["ElementNameDescription"]);
                            }
                            dataDTO.OrderBy = 0;
                            if (!Convert.IsDBNull(dr["OrderBy"]))
                            {
                                dataDTO.OrderBy = Convert.ToInt32(dr["OrderBy"]);
                            }
                            // ElementCount becomes 0 when NULL, in the same way as CategoryCount
                            // in the category loader.
                            dataDTO.ElementCount = 0;
                            if (!Convert.IsDBNull(dr["ElementCount"]))
                            {
                                dataDTO.ElementCount = Convert.ToInt32(dr["ElementCount"]);
                            }

                            dataDTOList.DTOlist.Add(dataDTO);
                        }
                        // Success is true only once the loop has finished.
                        dataDTOList.Success = true;

                    }
                }
            }
            catch (Exception ex)
            {

                string errMsg = "SQL Error from " + methodName + " (" + SP + "): " + ex.Message;
                // The timeout wording is chosen by a case-insensitive match on the composed
                // message.
                if (errMsg.ToUpper().Contains("TIMEOUT"))
                {
                    dataDTOList.FriendlyMsg = "The SQL Operation Timed out";
                }
                else
                {
                    dataDTOList.FriendlyMsg = "A SQL error has occured (" + methodName + ")";
                }
                TC.DAL.Utils.Trace.TraceErrorDAL(_SessionId, methodName, errMsg, _ConnectionString, ex, _UserName);
                dataDTOList.ErrMsg = errMsg;         //YES, instead of returning error, put it into return DTO
                dataDTOList.ResultCount = 0;
                dataDTOList.Success = false;

            }
            //Trace Time
            Trace.TraceTimeDifference(_SessionId, methodName, dataDTOList, ticksMSStart, DateTime.Now.Ticks, "");
            // The elapsed time is traced for both success and failure.
            return dataDTOList;
        }

        /// <summary>
        /// Select All Data for Course Element Grade
        /// </summary>
        public MarkbookMaintCourseElementGradeListDTO LoadCourseElementGradeData()
        {

            //Start new Method 
            string methodName = _ClassName + "." + StringUtils.ShortenFullNamespace(MethodBase.GetCurrentMethod().Name);

            //Get Timestamp
            long ticksMSStart = DateTime.Now.Ticks;

            //DTO
            MarkbookMaintCourseElementGradeListDTO dataDTOList = new MarkbookMaintCourseElementGradeListDTO();

            // connection Check.
            if (string.IsNullOrEmpty(_ConnectionString))
            {
                dataDTOList.FriendlyMsg = methodName + ": " + "ConnectionString is Missing";
                dataDTOList.ErrMsg = methodName + ": " + "ConnectionString is Missing";
                dataDTOList.Success = false;
                return dataDTOList;
            }

            //Define SQL Function
            string SP = _SelectMaintDataSP;

            try
            {
                using (SqlConnection conn = new SqlConnection(_ConnectionString))
                {

                    // "COURSEELEMENTGRADE" returns grade rows linked to an element type, an
                    // element level and a course.
                    SqlParameter sqlDataParams = new SqlParameter("@DataType", "COURSEELEMENTGRADE");
                    using (SqlCommand cmd = new SqlCommand(SP, conn))
                    {
                        cmd.CommandTimeout = _TimeoutSeconds;
                        cmd.CommandType = CommandType.StoredProcedure;
                        cmd.Parameters.Add(sqlDataParams);
                        SqlDataAdapter da = new SqlDataAdapter(cmd);
                        DataSet ds = new DataSet();

                        da.Fill(ds);
                        dataDTOList.ResultCount = ds.Tables[0].Rows.Count;
                        foreach (DataRow dr in ds.Tables[0].Rows)
                        {

                            MarkbookMaintCourseElementGradeDTO dataDTO = new MarkbookMaintCourseElementGradeDTO();
                            dataDTO.ID = Convert.ToInt32(dr["ID"]);
                            // Unlike most fields in this class, the three link ids and Points get
                            // no default here. When a cell is NULL the property keeps whatever
                            // value the DTO type gives it when created.
                            if (!Convert.IsDBNull(dr["OGP_ElementTypeID"]))
                            {
                                dataDTO.ElementTypeID = Convert.ToInt32(dr["OGP_ElementTypeID"]);
                            }
                            if (!Convert.IsDBNull(dr["OGP_ElementLevelID"]))
                            {
                                dataDTO.ElementLevelID = Convert.ToInt32(dr["OGP_ElementLevelID"]);
                            }
                            if (!Convert.IsDBNull(dr["CourseID"]))
                            {
                                dataDTO.CourseID = Convert.ToInt32(dr["CourseID"]);
                            }
                            // Points is read as decimal. Convert.ToDecimal takes int, float and
                            // decimal columns alike.
                            if (!Convert.IsDBNull(dr["Points"]))
                            {
                                dataDTO.Points = Convert.ToDecimal(dr["Points"]);
                            }
                            // Grade becomes an empty string when NULL.
                            dataDTO.Grade = "";
                            if (!Convert.IsDBNull(dr["Grade"]))
                            {
                                dataDTO.Grade = Convert.ToString(dr["Grade"]);
                            }
                            dataDTO.OrderBy = 0;
                            if (!Convert.IsDBNull(dr["OrderBy"]))
                            {
                                dataDTO.OrderBy = Convert.ToInt32(dr["OrderBy"]);
                            }

                            dataDTOList.DTOlist.Add(dataDTO);
                        }
                        // Success is only set after every row has mapped.
                        dataDTOList.Success = true;

                    }
                }
            }
            catch (Exception ex)
            {

                // The message is built in the same way as in the other loaders, naming the method
                // and the procedure.
                string errMsg = "SQL Error from " + methodName + " (" + SP + "): " + ex.Message;
                if (errMsg.ToUpper().Contains("TIMEOUT"))
                {
                    dataDTOList.FriendlyMsg = "The SQL Operation Timed out";
                }
                else
                {
                    dataDTOList.FriendlyMsg = "A SQL error has occured (" + methodName + ")";
                }
                TC.DAL.Utils.Trace.TraceErrorDAL(_SessionId, methodName, errMsg, _ConnectionString, ex, _UserName);
                dataDTOList.ErrMsg = errMsg;         //YES, instead of returning error, put it into return DTO
                dataDTOList.ResultCount = 0;
                dataDTOList.Success = false;

            }
            //Trace Time
            Trace.TraceTimeDifference(_SessionId, methodName, dataDTOList, ticksMSStart, DateTime.Now.Ticks, "");
            // The timing trace runs whatever the outcome.
            return dataDTOList;
        }


        /// <summary>
        /// Select All Data for GradeColour
        /// </summary>
        public MarkbookMaintGradeColourListDTO LoadGradeColourData()
        {

            //Start new Method 
            string methodName = _ClassName + "." + StringUtils.ShortenFullNamespace(MethodBase.GetCurrentMethod().Name);

            //Get Timestamp
            long ticksMSStart = DateTime.Now.Ticks;

            //DTO
            MarkbookMaintGradeColourListDTO dataDTOList = new MarkbookMaintGradeColourListDTO();

            // connection Check.
            if (string.IsNullOrEmpty(_ConnectionString))
            {
                dataDTOList.FriendlyMsg = methodName + ": " + "ConnectionString is Missing";
                dataDTOList.ErrMsg = methodName + ": " + "ConnectionString is Missing";
                dataDTOList.Success = false;
                return dataDTOList;
            }

            //Define SQL Function
            string SP = _SelectMaintDataSP;

            try
            {
                using (SqlConnection conn = new SqlConnection(_ConnectionString))
                {

                    // "MARKBOOKGRADECOLOUR" returns the display colours used for each grade of an
                    // element type.
                    SqlParameter sqlDataParams = new SqlParameter("@DataType", "MARKBOOKGRADECOLOUR");
                    using (SqlCommand cmd = new SqlCommand(SP, conn))
                    {
                        cmd.CommandTimeout = _TimeoutSeconds;
                        cmd.CommandType = CommandType.StoredProcedure;
                        cmd.Parameters.Add(sqlDataParams);
                        SqlDataAdapter da = new SqlDataAdapter(cmd);
                        DataSet ds = new DataSet();

                        da.Fill(ds);
                        dataDTOList.ResultCount = ds.Tables[0].Rows.Count;
                        foreach (DataRow dr in ds.Tables[0].Rows)
                        {

                            MarkbookMaintGradeColourDTO dataDTO = new MarkbookMaintGradeColourDTO();
                            dataDTO.ID = Convert.ToInt32(dr["ID"]);
                            // The element type id has no DBNull check, unlike the other columns. A
                            // NULL value throws InvalidCastException and fails the whole colour
                            // load.
                            dataDTO.ElementTypeID = Convert.ToInt32(dr["OGP_ElementTypeID"]);
                            // The type name is read from "ElementTypeName", and NULL becomes an
                            // empty string.
                            dataDTO.ElementTypeName = "";
                            if (!Convert.IsDBNull(dr["ElementTypeName"]))
                            {
                                dataDTO.ElementTypeName = Convert.ToString(dr["ElementTypeName"]);
                            }
                            dataDTO.Grade = "";
                            if (!Convert.IsDBNull(dr["Grade"]))
                            {
                                dataDTO.Grade = Convert.ToString(dr["Grade"]);
                            }
                            dataDTO.Description = "";
                            if (!Convert.IsDBNull(dr["Description"]))
                            {
                                dataDTO.Description = Convert.ToString(dr["Description"]);
                            }
                            // Both colours are kept as raw strings, with NULL becoming empty.
                            // Nothing here checks their format.
                            dataDTO.BackgroundColour = "";
                            if (!Convert.IsDBNull(dr["BackgroundColour"]))
                            {
                                dataDTO.BackgroundColour = Convert.ToString(dr["BackgroundColour"]);
                            }
                            dataDTO.FontColour = "";
                            if (!Convert.IsDBNull(dr["FontColour"]))
                            {
                                dataDTO.FontColour = Convert.ToString(dr["FontColour"]);
                            }
                            dataDTO.OrderBy = 0;
                            if (!Convert.IsDBNull(dr["OrderBy"]))
                            {
                                dataDTO.OrderBy = Convert.ToInt32(dr["OrderBy"]);
                            }

                            dataDTOList.DTOlist.Add(dataDTO);
                        }
                        // Success is set once the loop completes.
                        dataDTOList.Success = true;

                    }
                }
            }
            catch (Exception ex)
            {

                string errMsg = "SQL Error from " + methodName + " (" + SP + "): " + ex.Message;
                // As in the other loaders, any message containing "timeout" in any letter case
                // gets the timeout friendly message.
                if (errMsg.ToUpper().Contains("TIMEOUT"))
                {
                    dataDTOList.FriendlyMsg = "The SQL Operation Timed out";
                }
                else
                {
                    dataDTOList.FriendlyMsg = "A SQL error has occured (" + methodName + ")";
                }
                TC.DAL.Utils.Trace.TraceErrorDAL(_SessionId, methodName, errMsg, _ConnectionString, ex, _UserName);
                dataDTOList.ErrMsg = errMsg;         //YES, instead of returning error, put it into return DTO
                dataDTOList.ResultCount = 0;
                dataDTOList.Success = false;

            }
            //Trace Time
            Trace.TraceTimeDifference(_SessionId, methodName, dataDTOList, ticksMSStart, DateTime.Now.Ticks, "");
            // The timing trace runs and the DTO is returned.
            return dataDTOList;
        }


        /// <summary>
        /// Select All Data  Grade Options
        /// </summary>
        public MarkbookMaintGradeOptionListDTO LoadOptionData()
        {

            //Start new Method 
            string methodName = _ClassName + "." + StringUtils.ShortenFullNamespace(MethodBase.GetCurrentMethod().Name);

            //Get Timestamp
            long ticksMSStart = DateTime.Now.Ticks;

            //DTO
            MarkbookMaintGradeOptionListDTO dataDTOList = new MarkbookMaintGradeOptionListDTO();

            // connection Check.
            if (string.IsNullOrEmpty(_ConnectionString))
            {
                dataDTOList.FriendlyMsg = methodName + ": " + "ConnectionString is Missing";
                dataDTOList.ErrMsg = methodName + ": " + "ConnectionString is Missing";
                dataDTOList.Success = false;
                return dataDTOList;
            }

            //Define SQL Function
            string SP = _SelectMaintDataSP;

            try
            {
                using (SqlConnection conn = new SqlConnection(_ConnectionString))
                {

                    // "MARKBOOKOPTION" returns the option headers. LoadOptionDetailData fetches
                    // the details of one option by its ID.
                    SqlParameter sqlDataParams = new SqlParameter("@DataType", "MARKBOOKOPTION");
                    using (SqlCommand cmd = new SqlCommand(SP, conn))
                    {
                        cmd.CommandTimeout = _TimeoutSeconds;
                        cmd.CommandType = CommandType.StoredProcedure;
                        cmd.Parameters.Add(sqlDataParams);
                        SqlDataAdapter da = new SqlDataAdapter(cmd);
                        DataSet ds = new DataSet();

                        da.Fill(ds);
                        dataDTOList.ResultCount = ds.Tables[0].Rows.Count;
                        foreach (DataRow dr in ds.Tables[0].Rows)
                        {

                            MarkbookMaintGradeOptionDTO dataDTO = new MarkbookMaintGradeOptionDTO();
                            dataDTO.ID = Convert.ToInt32(dr["ID"]);
                            // OptionName is filled from the "Description" column, not from a
                            // column called OptionName.
                            dataDTO.OptionName = "";
                            if (!Convert.IsDBNull(dr["Description"]))
                            {
                                dataDTO.OptionName = Convert.ToString(dr["Description"]);
                            }
                            // The detail id defaults to -1, and the column is optional. If the
                            // column is missing or NULL the value stays -1, so the load still
                            // succeeds.
                            dataDTO.MarkbookOptionDetailID = -1;
                            if (dr.Table.Columns.Contains("OGP_MarkbookOptionDetailID"))
                            {
                                if (!Convert.IsDBNull(dr["OGP_MarkbookOptionDetailID"]))
                                {
                                    dataDTO.MarkbookOptionDetailID = Convert.ToInt32(dr["OGP_MarkbookOptionDetailID"]);
                                }
                            }
                            // HelpText is also optional. A missing column or a NULL cell both
                            // leave an empty string.
                            dataDTO.HelpText = "";
                            if (dr.Table.Columns.Contains("HelpText"))
                            {
                                if (!Convert.IsDBNull(dr["HelpText"]))
                                {
                                    dataDTO.HelpText = Convert.ToString(dr["HelpText"]);
                                }
                            }
                            dataDTOList.DTOlist.Add(dataDTO);
                        }
                        // Success is set only when every option row has mapped.
                        dataDTOList.Success = true;

                    }
                }
            }
            catch (Exception ex)
            {

                string errMsg = "SQL Error from " + methodName + " (" + SP + "): " + ex.Message;
                // The timeout wording is chosen by a case-insensitive match, as in every other
                // loader.
                if (errMsg.ToUpper().Contains("TIMEOUT"))
                {
                    dataDTOList.FriendlyMsg = "The SQL Operation Timed out";
                }
                else
                {
                    dataDTOList.FriendlyMsg = "A SQL error has occured (" + methodName + ")";
                }
                TC.DAL.Utils.Trace.TraceErrorDAL(_SessionId, methodName, errMsg, _ConnectionString, ex, _UserName);
                dataDTOList.ErrMsg = errMsg;         //YES, instead of returning error, put it into return DTO
                dataDTOList.ResultCount = 0;
                dataDTOList.Success = false;

            }
            //Trace Time
            Trace.TraceTimeDifference(_SessionId, methodName, dataDTOList, ticksMSStart, DateTime.Now.Ticks, "");
            // Timing is traced and the DTO is returned.
            return dataDTOList;
        }


        /// <summary>
        /// Select All Data for a given Option
        /// </summary>
        public MarkbookMaintGradeOptionListDTO LoadOptionDetailData(int optionID)
        {

            //Start new Method 
            string methodName = _ClassName + "." + StringUtils.ShortenFullNamespace(MethodBase.GetCurrentMethod().Name);

            //Get Timestamp
            long ticksMSStart = DateTime.Now.Ticks;

            //DTO
            MarkbookMaintGradeOptionListDTO dataDTOList = new MarkbookMaintGradeOptionListDTO();

            // connection Check.
            if (string.IsNullOrEmpty(_ConnectionString))
            {
                dataDTOList.FriendlyMsg = methodName + ": " + "ConnectionString is Missing";
                dataDTOList.ErrMsg = methodName + ": " + "ConnectionString is Missing";
                dataDTOList.Success = false;
                return dataDTOList;
            }

            //Define SQL Function
            string SP = _SelectMaintDataSP;

            try
            {
                using (SqlConnection conn = new SqlConnection(_ConnectionString))
                {

                    // "MARKBOOKOPTIONDETAIL" returns the detail rows of one option, and @SelectID
                    // below picks which option.
                    SqlParameter sqlDataParams = new SqlParameter("@DataType", "MARKBOOKOPTIONDETAIL");

                    // optionID is boxed into the (string, object) constructor, so the parameter
                    // type is inferred as Int. No check is made on the value; an id with no rows
                    // gives an empty list with Success true.
                    SqlParameter sqlTableParams = new SqlParameter("@SelectID", optionID);

                    using (SqlCommand cmd = new SqlCommand(SP, conn))
                    {
                        cmd.CommandTimeout = _TimeoutSeconds;
                        cmd.CommandType = CommandType.StoredProcedure;
                        cmd.Parameters.Add(sqlDataParams);
                        // Both parameters are added by name. With CommandType.StoredProcedure they
                        // are matched to the procedure by name, not by position.
                        cmd.Parameters.Add(sqlTableParams);
                        SqlDataAdapter da = new SqlDataAdapter(cmd);
                        DataSet ds = new DataSet();

                        da.Fill(ds);
                        dataDTOList.ResultCount = ds.Tables[0].Rows.Count;
                        foreach (DataRow dr in ds.Tables[0].Rows)
                        {

                            // This loader reuses the option DTO but fills only ID and OptionName.
                            // MarkbookOptionDetailID and HelpText are not set here, so they keep
                            // the DTO defaults rather than the -1 and empty string that
                            // LoadOptionData gives them.
                            MarkbookMaintGradeOptionDTO dataDTO = new MarkbookMaintGradeOptionDTO();
                            dataDTO.ID = Convert.ToInt32(dr["ID"]);
                            dataDTO.OptionName = "";
                            if (!Convert.IsDBNull(dr["Description"]))
                            {
                                dataDTO.OptionName = Convert.ToString(dr["Description"]);
                            }
                            dataDTOList.DTOlist.Add(dataDTO);
                        }
                        // Success is true once all detail rows are in the list, and that includes
                        // an empty list.
                        dataDTOList.Success = true;

                    }
                }
            }
            catch (Exception ex)
            {

                string errMsg = "SQL Error from " + methodName + " (" + SP + "): " + ex.Message;
                // A timeout is detected by matching "TIMEOUT" anywhere in the upper-cased message.
                if (errMsg.ToUpper().Contains("TIMEOUT"))
                {
                    dataDTOList.FriendlyMsg = "The SQL Operation Timed out";
                }
                else
                {
                    dataDTOList.FriendlyMsg = "A SQL error has occured (" + methodName + ")";
                }
                TC.DAL.Utils.Trace.TraceErrorDAL(_SessionId, methodName, errMsg, _ConnectionString, ex, _UserName);
                // On failure ResultCount is 0 and Success is false, but rows mapped before the
                // failure stay in DTOlist.
                dataDTOList.ErrMsg = errMsg;         //YES, instead of returning error, put it into return DTO
                dataDTOList.ResultCount = 0;
                dataDTOList.Success = false;

            }
            //Trace Time
            Trace.TraceTimeDifference(_SessionId, methodName, dataDTOList, ticksMSStart, DateTime.Now.Ticks, "");
            // The timing trace covers both outcomes before the DTO is returned to the caller.
            return dataDTOList;
        }

        #endregion Loaders
    }
}
