/*
 * Reads reporting data from SQL Server for one user session through a set of near-identical
 * methods. Each method opens its own connection, runs one stored procedure (or, in LoadRawData,
 * caller-supplied SQL text), and either fills a TCDataSet or returns a single value as a string.
 * The connection string, timeout, session id and user name are BaseMGR state, and the constructor
 * refuses to build the manager without a connection string. Query errors are caught: the dataset
 * gets a friendly message, the full error text and Success = false (the scalar lookups return a
 * message string instead), and the error goes to Trace.TraceErrorDAL. Several lookups share one
 * generic select procedure and are told apart by the @DataType value they send.
 */
using System;
using System.Data;
using System.Data.SqlClient;
using System.Linq;
using System.Reflection;
using System.Diagnostics;
using TC.DAL.Utils;
using TC.DAL.Extensions;
using TC.DALHelpers;

namespace TC.DAL.DataMGT
{
    /// <summary>
    /// TC 2016 - Manager Class designed to handle all Reporting data access requirements that are not specifically 
    /// covered in other manager classes. For example: certain views or filtered display screens which require
    /// their own specialized queries. This class extends the BaseMGR class.
    /// </summary>
    public class ReportingMGR : BaseMGR
    {
        /// <summary>
        /// Computed once, when the type's static fields are initialised: the new StackFrame belongs
        /// to the static initializer, so its DeclaringType is this class. The full type name passes
        /// through StringUtils.ShortenFullNamespace and is then joined with each method's name, so
        /// error text and trace entries carry a class-qualified method name.
        /// </summary>
        private static string _ClassName = StringUtils.ShortenFullNamespace((new StackFrame()).GetMethod().DeclaringType.FullName);

        private static string _OLD_SelectGroupedReportingFilterItemsSQL = "SELECT * FROM System_SavedView_Filter WHERE SavedViewID = @FilterID ORDER BY Expression";
        private static string _OLD_SelectGroupedReportingFilterSQL = "SELECT * FROM System_SavedView ORDER BY 2";
        private static string _OLD_SelectQualTypeIDSQL = "SELECT CA_QualType.ID FROM CA_QualType WHERE CA_QualType.QualTypeDescription = @QualType";
        private static string _OLD_SelectQualIDSQL = "SELECT QualificationLookup.ID FROM QualificationLookup WHERE QualificationLookup.QualificationDescription = @QualType";

        private static string _SelectGroupedReportingFilterItemsSP = "sp_WebPlus_Data_Select";
        private static string _SelectGroupedReportingFilterSP = "sp_WebPlus_Data_Select";
        private static string _SelectQualTypeIDSP = "sp_WebPlus_Data_Select";
        private static string _SelectQualIDSP = "sp_WebPlus_Data_Select";

        /// <summary>
        /// TC 2015
        /// </summary>
        private static string _SelectHeadlineStatsGroupingsSP = "sp_WebPlus_HeadlineStatsGrouping_Select";

        /// <summary>
        /// TC 2015
        /// </summary>
        private static string _SelectGroupedReportingGroupingsSP = "sp_WebPlus_GroupedReportingGroupings_Select";

        /// <summary>
        /// TC 2015
        /// </summary>
        private static string _SelectGroupedReportingDataSP = "sp_EstActVA_Grouping_Web";
        /// <summary>
        /// TC 2019
        /// </summary>
        private static string _SelectUserDefinedFieldSP = "sp_WebPlus_UserDefinedFieldName_Select";        
        /// <summary>
        /// TC 2020
        /// </summary>
        private static string _SelectHeadlineStatsVASP = "sp_EstActVA_Grouping_Web_Summary";        
        /// <summary>
        /// TC 2020
        /// </summary>
        private static string _SelectHeadlineStatsEMSP = "sp_EM_Grouping_Web_Summary";

        /// <summary>
        /// TC 2018
        /// </summary>
        private static string _SelectDeltaScoresSP = "sp_WebPlus_Delta_StudentScores_Report_Select";

        /// <summary>
        /// TC 2018
        /// </summary>
        private static string _SelectSkillsPeriodSummarySP = "sp_WebPlus_Skills_Reporting_ByStudent";

        /// <summary>
        /// TC 2018
        /// </summary>
        private static string _SelectSkillsQuestionBreakdownSP = "sp_WebPlus_Skills_Reporting_CrossCollege_ByStudent_ByQuestion";

        #region Constructors

        /// <summary>
        /// Constructor used by ReportingMGR consumers
        /// </summary>
        /// <param name="sessionParams">This is an important reference to track and match all behaviour from the same user visit</param>
        public ReportingMGR(MGRHelper.SessionParams sessionParams) : base(sessionParams)
        {
            // _ConnectionString is inherited and is checked only after base(sessionParams) has
            // run. A null or empty value therefore fails at construction with a plain Exception
            // rather than later inside a query, where it would be caught and turned into a dataset
            // error.
            if (String.IsNullOrEmpty(_ConnectionString))
            {
                throw new Exception("Missing Connection String");
            }
        }

        #endregion

        #region Public Members

        public TCDataSet LoadGroupedReportingFilterItems(int filterID)
        {
            string methodName = StringUtils.ShortenFullNamespace(MethodBase.GetCurrentMethod().Name);
            // This class-qualified name goes into the full error text, into the friendly message
            // for non-timeout errors, and into the trace call.
            string dalFullMethodName = _ClassName + "." + methodName;

            long startTicks = DateTime.Now.Ticks;

            String sql;
            // sql holds the procedure name, not a statement. It is set before the try block so the
            // catch block can include it in the error text.
            sql = _SelectGroupedReportingFilterItemsSP;

            // The dataset is created outside the try block so the catch block can still write
            // FriendlyMsg, ErrMsg and Success on it before it is returned.
            TCDataSet ds = new TCDataSet();

            try
            {
                // The connection is never opened here. SqlDataAdapter.Fill opens a closed
                // connection itself and closes it again when it is done. The using block disposes
                // the connection whether Fill succeeds or throws.
                using (SqlConnection myConnection = new SqlConnection(_ConnectionString))
                {
                    SqlParameter datatypeParam = new SqlParameter("@DataType", "SYSTEMSAVEDVIEWFILTER");
                    SqlParameter idParam = new SqlParameter("@SelectID", filterID);
 
                    using (SqlCommand myCommand = new SqlCommand(sql, myConnection))
                    {
                        // _TimeoutSeconds bounds how long the procedure may run. When it runs out,
                        // SqlClient throws an exception whose message mentions the timeout, and
                        // that is what the catch block's text test looks for.
                        myCommand.CommandTimeout = _TimeoutSeconds;
                        myCommand.CommandType = CommandType.StoredProcedure;
                        myCommand.Parameters.Add(datatypeParam);
                        myCommand.Parameters.Add(idParam);
                        SqlDataAdapter da = new SqlDataAdapter(myCommand);
                        // Fill adds one table to ds for each result set the procedure returns, in
                        // the order they come back.
                        da.Fill(ds);
                        // Success is set only after Fill returns. If Fill throws, this line is
                        // skipped and the catch block sets it to false.
                        ds.Success = true;
                    }
                }
            }
            catch (Exception ex)
            {
                // For stored procedure calls the text in brackets is the procedure name. For
                // LoadRawData it is the whole SQL text that was run.
                string errorMessage = "SQL Error from " + dalFullMethodName + " (" + sql + "): " + ex.Message;

                // The upper-cased test scans the whole composed string, not only ex.Message. Any
                // occurrence of "timeout" in the method name, the SQL text or the server message
                // therefore picks the timeout wording.
                if (errorMessage.ToUpper().Contains("TIMEOUT"))
                {
                    ds.FriendlyMsg = "The SQL Operation Timed out";
                }
                else
                {
                    ds.FriendlyMsg = "A SQL error has occured (" + dalFullMethodName + ")";
                }

                // Passes the session id, the full error text, the connection string, the exception
                // and the user name to the shared error trace.
                TC.DAL.Utils.Trace.TraceErrorDAL(_SessionId, dalFullMethodName, errorMessage, _ConnectionString, ex, _UserName);

                // ErrMsg keeps the technical text, including the SQL. FriendlyMsg holds the
                // shorter wording meant for display. Callers are expected to check Success before
                // reading either one.
                ds.ErrMsg = errorMessage;
                ds.Success = false;
            }

            return ds;
        }

        public TCDataSet LoadGroupedReportingFilterData()
        {
            string methodName = StringUtils.ShortenFullNamespace(MethodBase.GetCurrentMethod().Name);
            string dalFullMethodName = _ClassName + "." + methodName;

            long startTicks = DateTime.Now.Ticks;

            String sql;
            sql = _SelectGroupedReportingFilterSP;

            TCDataSet ds = new TCDataSet();

            try
            {
                using (SqlConnection myConnection = new SqlConnection(_ConnectionString))
                {
                    // The data type is the only parameter here, so the shared select procedure
                    // gets no @SelectID for this call.
                    SqlParameter datatypeParam = new SqlParameter("@DataType", "SYSTEMSAVEDVIEW");

                    using (SqlCommand myCommand = new SqlCommand(sql, myConnection))
                    {
                        myCommand.CommandTimeout = _TimeoutSeconds;
                        myCommand.CommandType = CommandType.StoredProcedure;
                        myCommand.Parameters.Add(datatypeParam);
                        SqlDataAdapter da = new SqlDataAdapter(myCommand);
                        da.Fill(ds);
                        ds.Success = true;
                    }
                }
            }
            catch (Exception ex)
            {
                string errorMessage = "SQL Error from " + dalFullMethodName + " (" + sql + "): " + ex.Message;

                if (errorMessage.ToUpper().Contains("TIMEOUT"))
                {
                    ds.FriendlyMsg = "The SQL Operation Timed out";
                }
                else
                {
                    ds.FriendlyMsg = "A SQL error has occured (" + dalFullMethodName + ")";
                }

                TC.DAL.Utils.Trace.TraceErrorDAL(_SessionId, dalFullMethodName, errorMessage, _ConnectionString, ex, _UserName);

                ds.ErrMsg = errorMessage;
                ds.Success = false;
            }

            return ds;
        }        

        /// <summary>
        /// TC 2015 - sp for headline region
        /// </summary>
        /// <returns>SP returns a list of Groupings and their associated Grouping Codes. 
        /// Groupings = Level, DirectOrganisation, Organisation, Site, Delivery Location, 
        /// Programme, Funding Stream, Area Type, Div As, Div Bs, Areas.</returns>
        public TCDataSet LoadGroupedReportingGroupingsData()
        {
            string methodName = StringUtils.ShortenFullNamespace(MethodBase.GetCurrentMethod().Name);
            string dalFullMethodName = _ClassName + "." + methodName;

            long startTicks = DateTime.Now.Ticks;

            String sql;
            // This procedure is called with no parameters at all, so every call returns the same
            // groupings list regardless of the user or year.
            sql = _SelectGroupedReportingGroupingsSP;

            TCDataSet ds = new TCDataSet();

            try
            {
                using (SqlConnection myConnection = new SqlConnection(_ConnectionString))
                {
                    // The command is built on the still-closed connection. Fill opens the
                    // connection later and closes it again.
                    using (SqlCommand myCommand = new SqlCommand(sql, myConnection))
                    {
                        myCommand.CommandTimeout = _TimeoutSeconds;
                        myCommand.CommandType = CommandType.StoredProcedure;
                        SqlDataAdapter da = new SqlDataAdapter(myCommand);
                        da.Fill(ds);
                        ds.Success = true;
                    }
                }
            }
            catch (Exception ex)
            {
                string errorMessage = "SQL Error from " + dalFullMethodName + " (" + sql + "): " + ex.Message;

                if (errorMessage.ToUpper().Contains("TIMEOUT"))
                {
                    ds.FriendlyMsg = "The SQL Operation Timed out";
                }
                else
                {
                    ds.FriendlyMsg = "A SQL error has occured (" + dalFullMethodName + ")";
                }

                TC.DAL.Utils.Trace.TraceErrorDAL(_SessionId, dalFullMethodName, errorMessage, _ConnectionString, ex, _UserName);

                ds.ErrMsg = errorMessage;
                ds.Success = false;
            }

            return ds;
        }

        /// <summary>
        /// TC 2015 - LoadHeadlineStatsGroupingsData 
        /// </summary>
        /// <param name="groupType">String used to define which headline stats data to return</param>
        /// <returns>SP returns a list of Groupings and their associated Grouping Codes. 
        /// Groupings = Level, DirectOrganisation, Organisation, Site, Delivery Location, 
        /// Programme, Funding Stream, Area Type, Div As, Div Bs, Areas.</returns>
        public TCDataSet LoadHeadlineStatsGroupingsData(string groupType)
        {
            string methodName = StringUtils.ShortenFullNamespace(MethodBase.GetCurrentMethod().Name);
            string dalFullMethodName = _ClassName + "." + methodName;

            long startTicks = DateTime.Now.Ticks;

            String sql;
            sql = _SelectHeadlineStatsGroupingsSP;

            TCDataSet ds = new TCDataSet();

            try
            {
                using (SqlConnection myConnection = new SqlConnection(_ConnectionString))
                {
                    // groupType is passed through unchanged, with no empty-string substitution,
                    // unlike the grouping arguments of the methods below.
                    SqlParameter groupTypeParam = new SqlParameter("@GroupType", groupType);
                    using (SqlCommand myCommand = new SqlCommand(sql, myConnection))
                    {
                        myCommand.CommandTimeout = _TimeoutSeconds;
                        myCommand.CommandType = CommandType.StoredProcedure;
                        myCommand.Parameters.Add(groupTypeParam);
                        SqlDataAdapter da = new SqlDataAdapter(myCommand);
                        da.Fill(ds);
                        ds.Success = true;
                    }
                }
            }
            catch (Exception ex)
            {
                string errorMessage = "SQL Error from " + dalFullMethodName + " (" + sql + "): " + ex.Message;

                if (errorMessage.ToUpper().Contains("TIMEOUT"))
                {
                    ds.FriendlyMsg = "The SQL Operation Timed out";
                }
                else
                {
                    ds.FriendlyMsg = "A SQL error has occured (" + dalFullMethodName + ")";
                }

                TC.DAL.Utils.Trace.TraceErrorDAL(_SessionId, dalFullMethodName, errorMessage, _ConnectionString, ex, _UserName);

                ds.ErrMsg = errorMessage;
                ds.Success = false;
            }

            return ds;
        }

        /// <summary>
        /// TC 2015 - LoadGroupedReportingGroups 
        /// </summary>
        /// <param name="selectedYear">The year being selected</param>
        /// <param name="grouping1">The first grouping code e.g. "L"</param>
        /// <param name="grouping2">The second grouping code e.g. "D", If no second grouping pass 00000000-0000-0000-0000-000000000000</param>
        /// <param name="grouping3">The third grouping code e.g. "D", If no third grouping pass 00000000-0000-0000-0000-000000000000</param>
        /// <param name="grouping4">The fourth grouping code e.g. "D", if no fourth grouping pass 00000000-0000-0000-0000-000000000000</param>
        /// <param name="filterID">A filter on which data to include</param>
        /// <param name="groupCode">An additional grouping filter in this case grouping1 identifier</param>
        /// <returns>SP returns a dataset with 2 tables - VA Data and Retention Data</returns>
        public TCDataSet LoadGroupedReportingGroups(string selectedYear, int filterID, string grouping1, string grouping2, string grouping3, string grouping4, string groupCode)
        {
            string methodName = StringUtils.ShortenFullNamespace(MethodBase.GetCurrentMethod().Name);
            string dalFullMethodName = _ClassName + "." + methodName;

            long startTicks = DateTime.Now.Ticks;

            String sql;
            // The grouped data procedure gets seven named parameters. Because the command type is
            // StoredProcedure, SqlClient matches them by name, so the order in which they are
            // added does not change the call.
            sql = _SelectGroupedReportingDataSP;

            TCDataSet ds = new TCDataSet();

            try
            {
                using (SqlConnection myConnection = new SqlConnection(_ConnectionString))
                {
                    string academicYearID = "@AcademicYearID";
                    string sqlGrouping1 = "@Grouping1";
                    string sqlGrouping2 = "@Grouping2";
                    string sqlGrouping3 = "@Grouping3";
                    string sqlGrouping4 = "@Grouping4";
                    string sqlFilterID = "@SavedViewID";
                    string sqlGroupCode = "@Grouping1Filter";

                    // A null or empty grouping is replaced by a two-character string made of two
                    // single-quote characters, and that string is sent as the parameter value. A
                    // value made only of spaces is not caught by this test and passes unchanged.
                    if (String.IsNullOrEmpty(grouping1))
                    {
                        grouping1 = "''";
                    }
                    if (String.IsNullOrEmpty(grouping2))
                    {
                        grouping2 = "''";
                    }
                    if (String.IsNullOrEmpty(grouping3))
                    {
                        grouping3 = "''";
                    }
                    if (String.IsNullOrEmpty(grouping4))
                    {
                        grouping4 = "''";
                    }

                    // selectedYear is sent as a string to @AcademicYearID, with no conversion or
                    // check on this side.
                    SqlParameter yearParam = new SqlParameter(academicYearID, selectedYear);
                    SqlParameter param1 = new SqlParameter(sqlGrouping1, grouping1);
                    SqlParameter param2 = new SqlParameter(sqlGrouping2, grouping2);
                    SqlParameter param3 = new SqlParameter(sqlGrouping3, grouping3);
                    SqlParameter param4 = new SqlParameter(sqlGrouping4, grouping4);
                    // The filterID argument is what the procedure receives as @SavedViewID.
                    SqlParameter param5 = new SqlParameter(sqlFilterID, filterID);
                    // groupCode goes to @Grouping1Filter exactly as given. It gets no two-quote
                    // substitution when it is empty.
                    SqlParameter param6 = new SqlParameter(sqlGroupCode, groupCode);

                    using (SqlCommand myCommand = new SqlCommand(sql, myConnection))
                    {
                        myCommand.CommandTimeout = _TimeoutSeconds;
                        myCommand.CommandType = CommandType.StoredProcedure;
                        myCommand.Parameters.Add(yearParam);
                        myCommand.Parameters.Add(param1);
                        myCommand.Parameters.Add(param2);
                        myCommand.Parameters.Add(param3);
                        myCommand.Parameters.Add(param4);
                        myCommand.Parameters.Add(param5);
                        myCommand.Parameters.Add(param6);
                        SqlDataAdapter da = new SqlDataAdapter(myCommand);
                        da.Fill(ds);
                        ds.Success = true;
                    }
                }
            }
            catch (Exception ex)
            {
                string errorMessage = "SQL Error from " + dalFullMethodName + " (" + sql + "): " + ex.Message;

                if (errorMessage.ToUpper().Contains("TIMEOUT"))
                {
                    ds.FriendlyMsg = "The SQL Operation Timed out";
                }
                else
                {
                    ds.FriendlyMsg = "A SQL error has occured (" + dalFullMethodName + ")";
                }

                TC.DAL.Utils.Trace.TraceErrorDAL(_SessionId, dalFullMethodName, errorMessage, _ConnectionString, ex, _UserName);

                ds.ErrMsg = errorMessage;
                ds.Success = false;
            }

            return ds;
        }

        public TCDataSet LoadRawData(string selectedYear, string sqlMainClause, string sqlWhereClause)
        {
            string methodName = StringUtils.ShortenFullNamespace(MethodBase.GetCurrentMethod().Name);
            string dalFullMethodName = _ClassName + "." + methodName;

            long startTicks = DateTime.Now.Ticks;

            // The text is built before the try block, so the catch block can put the full
            // statement into the error text.
            String sql = sqlMainClause + " " + sqlWhereClause;

            TCDataSet ds = new TCDataSet();

            try
            {
                using (SqlConnection myConnection = new SqlConnection(_ConnectionString))
                {
                    string academicYearID = "@SelectedYear";

                    SqlParameter yearParam = new SqlParameter(academicYearID, selectedYear);

                    using (SqlCommand myCommand = new SqlCommand(sql, myConnection))
                    {
                        myCommand.CommandTimeout = _TimeoutSeconds;
                        // CommandType.Text makes SqlClient send the joined clauses as a batch.
                        // @SelectedYear is the only value bound as a parameter.
                        myCommand.CommandType = CommandType.Text;
                        // The year parameter is added only when selectedYear is non-empty. If the
                        // text refers to @SelectedYear while no year is given, the server reports
                        // an undeclared variable, and that error reaches the caller through the
                        // dataset.
                        if (!String.IsNullOrEmpty(selectedYear))
                        {
                            myCommand.Parameters.Add(yearParam);
                        }
                        SqlDataAdapter da = new SqlDataAdapter(myCommand);
                        da.Fill(ds);
                        ds.Success = true;
                    }
                }
            }
            catch (Exception ex)
            {
                string errorMessage = "SQL Error from " + dalFullMethodName + " (" + sql + "): " + ex.Message;

                if (errorMessage.ToUpper().Contains("TIMEOUT"))
                {
                    ds.FriendlyMsg = "The SQL Operation Timed out";
                }
                else
                {
                    ds.FriendlyMsg = "A SQL error has occured (" + dalFullMethodName + ")";
                }

                TC.DAL.Utils.Trace.TraceErrorDAL(_SessionId, dalFullMethodName, errorMessage, _ConnectionString, ex, _UserName);

                ds.ErrMsg = errorMessage;
                ds.Success = false;
            }

            return ds;
        }

        /// <summary>
        /// TC 2020 - LoadHeadlineStatsVA 
        /// </summary>
        /// <param name="selectedYear">The year being selected</param>
        /// <param name="grouping1">The first grouping code e.g. "L"</param>
        /// <param name="viewID">A view on which data to include</param>
        /// <param name="viewDetail">Bool grouping by detail or not</param>
        /// <returns>SP returns a dataset with 3 tables - Title, Data and Suppression</returns>
        public TCDataSet LoadHeadlineStatsVA(string selectedYear, string grouping1, int viewID, bool viewDetail, string viewDetailValue)
        {
            string methodName = StringUtils.ShortenFullNamespace(MethodBase.GetCurrentMethod().Name);
            string dalFullMethodName = _ClassName + "." + methodName;

            long startTicks = DateTime.Now.Ticks;

            String sql;
            sql = _SelectHeadlineStatsVASP;

            TCDataSet ds = new TCDataSet();

            try
            {
                using (SqlConnection myConnection = new SqlConnection(_ConnectionString))
                {
                    string academicYearID = "@AcademicYearID";
                    string sqlGrouping1 = "@Grouping1";
                    string sqlSavedViewID = "@SavedViewID";
                    string sqlViewDetail = "@ViewDetail";
                    string sqlViewDetailValue = "@ViewDetailValue";

                    if (String.IsNullOrEmpty(grouping1))
                    {
                        grouping1 = "''";
                    }
                    // viewDetailValue is replaced by two single-quote characters only when it is
                    // null or empty. Otherwise it goes to @ViewDetailValue unchanged.
                    if (String.IsNullOrEmpty(viewDetailValue))
                    {
                        viewDetailValue = "''";
                    }

                    SqlParameter yearParam = new SqlParameter(academicYearID, selectedYear);
                    SqlParameter param1 = new SqlParameter(sqlGrouping1, grouping1);
                    SqlParameter param2 = new SqlParameter(sqlSavedViewID, viewID);
                    // Because the value is a bool, the parameter type is inferred as bit, so the
                    // procedure receives 1 or 0.
                    SqlParameter param3 = new SqlParameter(sqlViewDetail, viewDetail);
                    SqlParameter param4 = new SqlParameter(sqlViewDetailValue, viewDetailValue);

                    using (SqlCommand myCommand = new SqlCommand(sql, myConnection))
                    {
                        myCommand.CommandTimeout = _TimeoutSeconds;
                        myCommand.CommandType = CommandType.StoredProcedure;
                        myCommand.Parameters.Add(yearParam);
                        myCommand.Parameters.Add(param1);
                        myCommand.Parameters.Add(param2);
                        myCommand.Parameters.Add(param3);
                        myCommand.Parameters.Add(param4);
                        SqlDataAdapter da = new SqlDataAdapter(myCommand);
                        da.Fill(ds);
                        ds.Success = true;
                    }
                }
            }
            catch (Exception ex)
            {
                string errorMessage = "SQL Error from " + dalFullMethodName + " (" + sql + "): " + ex.Message;

                if (errorMessage.ToUpper().Contains("TIMEOUT"))
                {
                    ds.FriendlyMsg = "The SQL Operation Timed out";
                }
                else
                {
                    ds.FriendlyMsg = "A SQL error has occured (" + dalFullMethodName + ")";
                }

                TC.DAL.Utils.Trace.TraceErrorDAL(_SessionId, dalFullMethodName, errorMessage, _ConnectionString, ex, _UserName);

                ds.ErrMsg = errorMessage;
                ds.Success = false;
            }

            return ds;
        }

        public TCDataSet LoadHeadlineStatsEM(string selectedYear, string grouping1, string filterValue, string filterContinuing, bool viewDetail, string viewDetailValue, bool viewCumulative)
        {
            string methodName = StringUtils.ShortenFullNamespace(MethodBase.GetCurrentMethod().Name);
            string dalFullMethodName = _ClassName + "." + methodName;

            long startTicks = DateTime.Now.Ticks;

            String sql;
            sql = _SelectHeadlineStatsEMSP;

            // A null filterValue is treated as empty, and each single quote is doubled so the text
            // stays one literal. For example, A'B gives "EngMatType = 'A''B' ", and null gives
            // "EngMatType = '' ". The trailing space stays in the text.
            string sqlWhere = "EngMatType = '" + (filterValue ?? "").Replace("'", "''") + "' ";

            // This clause is appended only when filterContinuing is non-empty. For example, "3, x,
            // 7" passes through ToIdList and appends " AND CompletionID IN (3,7)", so the whole
            // filter reads "EngMatType = '...'  AND CompletionID IN (3,7)".
            if (!string.IsNullOrEmpty(filterContinuing))
            {
                sqlWhere = sqlWhere + " AND CompletionID IN (" + ToIdList(filterContinuing) + ")";
            }

            TCDataSet ds = new TCDataSet();

            try
            {
                using (SqlConnection myConnection = new SqlConnection(_ConnectionString))
                {
                    string academicYearID = "@AcademicYearID";
                    string sqlGrouping1 = "@Grouping1";
                    string sqlFilter = "@Filter";
                    string sqlViewDetail = "@ViewDetail";
                    string sqlViewDetailValue = "@ViewDetailValue";
                    string sqlViewCumulative = "@ViewCumulative";

                    if (String.IsNullOrEmpty(grouping1))
                    {
                        grouping1 = "''";
                    }
                    if (String.IsNullOrEmpty(viewDetailValue))
                    {
                        viewDetailValue = "''";
                    }

                    SqlParameter yearParam = new SqlParameter(academicYearID, selectedYear);
                    SqlParameter param1 = new SqlParameter(sqlGrouping1, grouping1);
                    // @Filter receives the whole composed clause, not the raw filterValue. The
                    // clause is not run here; the procedure receives it as a parameter value.
                    SqlParameter param2 = new SqlParameter(sqlFilter, sqlWhere);
                    SqlParameter param3 = new SqlParameter(sqlViewDetail, viewDetail);
                    SqlParameter param4 = new SqlParameter(sqlViewDetailValue, viewDetailValue);
                    // Both bool flags become bit parameters, sent as 1 or 0.
                    SqlParameter param5 = new SqlParameter(sqlViewCumulative, viewCumulative);

                    using (SqlCommand myCommand = new SqlCommand(sql, myConnection))
                    {
                        myCommand.CommandTimeout = _TimeoutSeconds;
                        myCommand.CommandType = CommandType.StoredProcedure;
                        myCommand.Parameters.Add(yearParam);
                        myCommand.Parameters.Add(param1);
                        myCommand.Parameters.Add(param2);
                        myCommand.Parameters.Add(param3);
                        myCommand.Parameters.Add(param4);
                        myCommand.Parameters.Add(param5);
                        SqlDataAdapter da = new SqlDataAdapter(myCommand);
                        da.Fill(ds);
                        ds.Success = true;
                    }
                }
            }
            catch (Exception ex)
            {
                string errorMessage = "SQL Error from " + dalFullMethodName + " (" + sql + "): " + ex.Message;

                if (errorMessage.ToUpper().Contains("TIMEOUT"))
                {
                    ds.FriendlyMsg = "The SQL Operation Timed out";
                }
                else
                {
                    ds.FriendlyMsg = "A SQL error has occured (" + dalFullMethodName + ")";
                }

                TC.DAL.Utils.Trace.TraceErrorDAL(_SessionId, dalFullMethodName, errorMessage, _ConnectionString, ex, _UserName);

                ds.ErrMsg = errorMessage;
                ds.Success = false;
            }

            return ds;
        }

        /// <summary>
        /// TC 2018
        /// </summary>
        /// <param name="selectedYear">The year being selected</param>
        /// <param name="staffID">The staff member being selected</param>
        /// <param name="numWeeksTrend">The number of weeks trend being selected</param>
        /// <returns>Store procedure sp_WebPlus_Delta_StudentScores_Report_Select</returns>
        public TCDataSet LoadDeltaScoresData(string selectedYear, int staffID, int numWeeksTrend, int includeStudents)
        {
            string methodName = StringUtils.ShortenFullNamespace(MethodBase.GetCurrentMethod().Name);
            string dalFullMethodName = _ClassName + "." + methodName;

            long startTicks = DateTime.Now.Ticks;

            String sql;
            sql = _SelectDeltaScoresSP;

            TCDataSet ds = new TCDataSet();

            try
            {
                using (SqlConnection myConnection = new SqlConnection(_ConnectionString))
                {
                    string sqlSelectedYear = "@AcademicYearID";
                    string sqlNumWeeksTrend = "@NumWeeksTrend";
                    string sqlStaffID = "@StaffID";
                    string sqlApplyWatchlist = "@ApplyWatchlist";
                    string sqlApplyStaffGroups = "@ApplyStaffGroups";

                    // The local variable names do not match the parameters they carry: evaluations
                    // sends numWeeksTrend and staffsID sends staffID. The @-names are what the
                    // procedure sees.
                    SqlParameter year = new SqlParameter(sqlSelectedYear, selectedYear);
                    SqlParameter evaluations = new SqlParameter(sqlNumWeeksTrend, numWeeksTrend);
                    SqlParameter staffsID = new SqlParameter(sqlStaffID, staffID);
                    // Both flags are declared as bigint with no value. The branch below always
                    // gives each one a value before the command is built.
                    SqlParameter watchlist = new SqlParameter(sqlApplyWatchlist, SqlDbType.BigInt);
                    SqlParameter groups = new SqlParameter(sqlApplyStaffGroups, SqlDbType.BigInt);
                                        // includeStudents maps to the flags as follows: 2 gives
                                        // watchlist 0 and groups 1, 3 gives watchlist 1 and groups
                                        // 0, and any other number (for example 0, 1 or 4) gives 0
                                        // and 0. The two flags are never both 1.
                                        if (includeStudents == 2)
                                        {
                                            watchlist.Value = 0;
                                            groups.Value = 1;
                                        }else if (includeStudents == 3)
                                        {
                                            watchlist.Value = 1;
                                            groups.Value = 0;
                                        }
                                        else
                                        {
                                            watchlist.Value = 0;
                                            groups.Value = 0;
                                        }


                    using (SqlCommand myCommand = new SqlCommand(sql, myConnection))
                    {
                        myCommand.CommandTimeout = _TimeoutSeconds;
                        myCommand.CommandType = CommandType.StoredProcedure;
                        myCommand.Parameters.Add(year);
                        myCommand.Parameters.Add(evaluations);
                        myCommand.Parameters.Add(staffsID);
                        myCommand.Parameters.Add(watchlist);
                        myCommand.Parameters.Add(groups);
                        SqlDataAdapter da = new SqlDataAdapter(myCommand);
                        da.Fill(ds);
                        ds.Success = true;
                    }
                }
            }
            catch (Exception ex)
            {
                string errorMessage = "SQL Error from " + dalFullMethodName + " (" + sql + "): " + ex.Message;

                if (errorMessage.ToUpper().Contains("TIMEOUT"))
                {
                    ds.FriendlyMsg = "The SQL Operation Timed out";
                }
                else
                {
                    ds.FriendlyMsg = "A SQL error has occured (" + dalFullMethodName + ")";
                }

                TC.DAL.Utils.Trace.TraceErrorDAL(_SessionId, dalFullMethodName, errorMessage, _ConnectionString, ex, _UserName);

                ds.ErrMsg = errorMessage;
                ds.Success = false;
            }

            // These values label the timing entry. For example, selectedYear "Y1" and staffID 42
            // give "Year=Y1 StaffID=42". numWeeksTrend and includeStudents are not recorded.
            string extendedParams = string.Format("Year={0} StaffID={1}", selectedYear, staffID);

            // startTicks was read from DateTime.Now when the method began, so the span passed here
            // covers connecting, running the procedure, filling the dataset and any error
            // handling. Both tick values and the procedure name go to the timing trace.
            TC.DAL.Utils.Trace.TraceTimeDifference(_SessionId, dalFullMethodName, null, startTicks,
                                                   DateTime.Now.Ticks, extendedParams,
                                                   sql);

            return ds;
        }

        /// <summary>
        /// Returns the skills summary for one year. showStudentsWithAnswers is sent as given, as an
        /// int. Timing is recorded the same way as in LoadDeltaScoresData.
        /// </summary>
        public TCDataSet LoadSkillsPeriodSummaryData(string selectedYear, int showStudentsWithAnswers)
        {
            string methodName = StringUtils.ShortenFullNamespace(MethodBase.GetCurrentMethod().Name);
            string dalFullMethodName = _ClassName + "." + methodName;

            long startTicks = DateTime.Now.Ticks;

            String sql;
            sql = _SelectSkillsPeriodSummarySP;

            TCDataSet ds = new TCDataSet();

            try
            {
                using (SqlConnection myConnection = new SqlConnection(_ConnectionString))
                {
                    string sqlSelectedYear = "@AcademicYearID";
                    string sqlShowStudentsWithAnswers = "@ShowStudentsWithAnswers";

                    SqlParameter year = new SqlParameter(sqlSelectedYear, selectedYear);
                    SqlParameter showStudentsWithAnswersID = new SqlParameter(sqlShowStudentsWithAnswers, showStudentsWithAnswers);

                    using (SqlCommand myCommand = new SqlCommand(sql, myConnection))
                    {
                        myCommand.CommandTimeout = _TimeoutSeconds;
                        myCommand.CommandType = CommandType.StoredProcedure;
                        myCommand.Parameters.Add(year);
                        myCommand.Parameters.Add(showStudentsWithAnswersID);
                        // This adapter sits in a using block, so it is disposed as soon as Fill
                        // returns or throws. The connection and command are disposed by their own
                        // enclosing blocks.
                        using (var da = new SqlDataAdapter(myCommand))
                        {
                            da.Fill(ds);
                        }
                        ds.Success = true;
                    }
                }
            }
            catch (Exception ex)
            {
                string errorMessage = "SQL Error from " + dalFullMethodName + " (" + sql + "): " + ex.Message;

                if (errorMessage.ToUpper().Contains("TIMEOUT"))
                {
                    ds.FriendlyMsg = "The SQL Operation Timed out";
                }
                else
                {
                    ds.FriendlyMsg = "A SQL error has occured (" + dalFullMethodName + ")";
                }

                TC.DAL.Utils.Trace.TraceErrorDAL(_SessionId, dalFullMethodName, errorMessage, _ConnectionString, ex, _UserName);

                ds.ErrMsg = errorMessage;
                ds.Success = false;
            }

            // Only the year labels the timing entry. The showStudentsWithAnswers value is not
            // recorded.
            string extendedParams = string.Format("Year={0}", selectedYear);

            TC.DAL.Utils.Trace.TraceTimeDifference(_SessionId, dalFullMethodName, null, startTicks,
                                                   DateTime.Now.Ticks, extendedParams,
                                                   sql);

            return ds;
        }
        public TCDataSet LoadSkillsQuestionBreakdownData(string selectedYear, int questionID, int showStudentsWithAnswers)
        {
            string methodName = StringUtils.ShortenFullNamespace(MethodBase.GetCurrentMethod().Name);
            string dalFullMethodName = _ClassName + "." + methodName;

            long startTicks = DateTime.Now.Ticks;

            String sql;
            sql = _SelectSkillsQuestionBreakdownSP;

            TCDataSet ds = new TCDataSet();

            try
            {
                using (SqlConnection myConnection = new SqlConnection(_ConnectionString))
                {
                    string sqlSelectedYear = "@AcademicYearID";
                    string sqlQuestionID = "@QuestionID";
                    string sqlShowStudentsWithAnswers = "@ShowStudentsWithAnswers";
                    SqlParameter year = new SqlParameter(sqlSelectedYear, selectedYear);
                    SqlParameter param1 = new SqlParameter(sqlQuestionID, questionID);
                    SqlParameter showStudentsWithAnswersID = new SqlParameter(sqlShowStudentsWithAnswers, showStudentsWithAnswers);

                    using (SqlCommand myCommand = new SqlCommand(sql, myConnection))
                    {
                        myCommand.CommandTimeout = _TimeoutSeconds;
                        myCommand.CommandType = CommandType.StoredProcedure;
                        myCommand.Parameters.Add(year);
                        myCommand.Parameters.Add(param1);
                        myCommand.Parameters.Add(showStudentsWithAnswersID);
                        using (var da = new SqlDataAdapter(myCommand))
                        {
                            da.Fill(ds);
                        }
                        ds.Success = true;
                    }
                }
            }
            catch (Exception ex)
            {
                string errorMessage = "SQL Error from " + dalFullMethodName + " (" + sql + "): " + ex.Message;

                if (errorMessage.ToUpper().Contains("TIMEOUT"))
                {
                    ds.FriendlyMsg = "The SQL Operation Timed out";
                }
                else
                {
                    ds.FriendlyMsg = "A SQL error has occured (" + dalFullMethodName + ")";
                }

                TC.DAL.Utils.Trace.TraceErrorDAL(_SessionId, dalFullMethodName, errorMessage, _ConnectionString, ex, _UserName);

                ds.ErrMsg = errorMessage;
                ds.Success = false;
            }

            string extendedParams = string.Format("Year={0}", selectedYear);

            TC.DAL.Utils.Trace.TraceTimeDifference(_SessionId, dalFullMethodName, null, startTicks,
                                                   DateTime.Now.Ticks, extendedParams,
                                                   sql);

            return ds;
        }

        public string GetQualTypeID(string qualType)
        {
            string methodName = StringUtils.ShortenFullNamespace(MethodBase.GetCurrentMethod().Name);
            string dalFullMethodName = _ClassName + "." + methodName;

            long startTicks = DateTime.Now.Ticks;

            // Stays "" when no row comes back. ExecuteScalar returns null in that case, so this
            // initial value is what the caller receives.
            string returnObject = "";

            // This checks again for a connection string, although the constructor already refuses
            // an empty one. The missing-string message is returned in the same string that would
            // normally carry the id.
            if (String.IsNullOrEmpty(_ConnectionString))
            {
                returnObject = dalFullMethodName + ": ConnectionString is Missing";
                return returnObject;
            }

            String sql;
            sql = _SelectQualTypeIDSP;

            try
            {
                using (SqlConnection myConnection = new SqlConnection(_ConnectionString))
                {
                    // The connection is opened explicitly because ExecuteScalar, unlike
                    // SqlDataAdapter.Fill, needs an already open connection.
                    myConnection.Open();
                    SqlParameter datatypeParam = new SqlParameter("@DataType", "QUALTYPE");
                    // @SelectID is given a type but no value. Only @DataType and @SelectRef carry
                    // data for this lookup.
                    SqlParameter idParam = new SqlParameter("@SelectID", SqlDbType.BigInt);
                    SqlParameter valueParam = new SqlParameter("@SelectRef", qualType);

                    using (SqlCommand myCommand = new SqlCommand(sql, myConnection))
                    {
                        myCommand.CommandTimeout = _TimeoutSeconds;
                        myCommand.CommandType = CommandType.StoredProcedure;
                        myCommand.Parameters.Add(datatypeParam);
                        myCommand.Parameters.Add(idParam);
                        myCommand.Parameters.Add(valueParam);
                        // ExecuteScalar returns the first column of the first row and ignores the
                        // rest. If that cell is DBNull, Convert.ToString turns it into "".
                        var obj = myCommand.ExecuteScalar();
                        if (obj != null)
                        {
                            returnObject = Convert.ToString(obj);
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                string errorMessage = "SQL Error from " + dalFullMethodName + " (" + sql + "): " + ex.Message;

                if (errorMessage.ToUpper().Contains("TIMEOUT"))
                {
                    // On error, the caller receives the friendly text in place of an id. The full
                    // error text goes only to the trace call below.
                    returnObject = "The SQL Operation Timed out";
                }
                else
                {
                    returnObject = "A SQL error has occured (" + dalFullMethodName + ")";
                }

                TC.DAL.Utils.Trace.TraceErrorDAL(_SessionId, dalFullMethodName, errorMessage, _ConnectionString, ex, _UserName);
            }

            return returnObject;
        }

        public string GetQualID(string qualType)
        {
            string methodName = StringUtils.ShortenFullNamespace(MethodBase.GetCurrentMethod().Name);
            string dalFullMethodName = _ClassName + "." + methodName;

            long startTicks = DateTime.Now.Ticks;

            string returnObject = "";

            if (String.IsNullOrEmpty(_ConnectionString))
            {
                returnObject = dalFullMethodName + ": ConnectionString is Missing";
                return returnObject;
            }

            String sql;
            sql = _SelectQualIDSP;

            try
            {
                using (SqlConnection myConnection = new SqlConnection(_ConnectionString))
                {
                    myConnection.Open();
                    // Only the @DataType value differs from GetQualTypeID. The parameter is still
                    // named qualType and is sent as @SelectRef.
                    SqlParameter datatypeParam = new SqlParameter("@DataType", "QUALIFICATIONLOOKUP");
                    SqlParameter idParam = new SqlParameter("@SelectID", SqlDbType.BigInt);
                    SqlParameter valueParam = new SqlParameter("@SelectRef", qualType);

                    using (SqlCommand myCommand = new SqlCommand(sql, myConnection))
                    {
                        myCommand.CommandTimeout = _TimeoutSeconds;
                        myCommand.CommandType = CommandType.StoredProcedure;
                        myCommand.Parameters.Add(datatypeParam);
                        myCommand.Parameters.Add(idParam);
                        myCommand.Parameters.Add(valueParam);
                        // With no matching row, obj is null and the method returns "". With a
                        // DBNull cell it also returns "", so the caller cannot tell the two cases
                        // apart.
                        var obj = myCommand.ExecuteScalar();
                        if (obj != null)
                        {
                            returnObject = Convert.ToString(obj);
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                string errorMessage = "SQL Error from " + dalFullMethodName + " (" + sql + "): " + ex.Message;

                if (errorMessage.ToUpper().Contains("TIMEOUT"))
                {
                    returnObject = "The SQL Operation Timed out";
                }
                else
                {
                    returnObject = "A SQL error has occured (" + dalFullMethodName + ")";
                }

                TC.DAL.Utils.Trace.TraceErrorDAL(_SessionId, dalFullMethodName, errorMessage, _ConnectionString, ex, _UserName);
            }

            return returnObject;
        }

        public string GetUserDefinedField(string fieldName)
        {
            string methodName = StringUtils.ShortenFullNamespace(MethodBase.GetCurrentMethod().Name);
            string dalFullMethodName = _ClassName + "." + methodName;

            long startTicks = DateTime.Now.Ticks;

            string returnObject = "";

            if (String.IsNullOrEmpty(_ConnectionString))
            {
                returnObject = dalFullMethodName + ": ConnectionString is Missing";
                return returnObject;
            }

            String sql;
            sql = _SelectUserDefinedFieldSP;

            try
            {
                using (SqlConnection myConnection = new SqlConnection(_ConnectionString))
                {
                    myConnection.Open();
                    // The variable is named datatypeParam, but it carries @SettingName. This
                    // procedure is not the shared select procedure and takes no @DataType.
                    SqlParameter datatypeParam = new SqlParameter("@SettingName", fieldName);

                    using (SqlCommand myCommand = new SqlCommand(sql, myConnection))
                    {
                        myCommand.CommandTimeout = _TimeoutSeconds;
                        myCommand.CommandType = CommandType.StoredProcedure;
                        myCommand.Parameters.Add(datatypeParam);
                        // Only the first column of the first row is used. Any further rows or
                        // columns the procedure returns are dropped.
                        var obj = myCommand.ExecuteScalar();
                        if (obj != null)
                        {
                            returnObject = Convert.ToString(obj);
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                string errorMessage = "SQL Error from " + dalFullMethodName + " (" + sql + "): " + ex.Message;

                if (errorMessage.ToUpper().Contains("TIMEOUT"))
                {
                    returnObject = "The SQL Operation Timed out";
                }
                else
                {
                    returnObject = "A SQL error has occured (" + dalFullMethodName + ")";
                }

                TC.DAL.Utils.Trace.TraceErrorDAL(_SessionId, dalFullMethodName, errorMessage, _ConnectionString, ex, _UserName);
            }

            return returnObject;
        }        

        #endregion

        /// <summary>
        /// Turns a comma-separated string into a clean list of integer ids for the IN clause in
        /// LoadHeadlineStatsEM. Each piece is trimmed, pieces that long.TryParse rejects are
        /// dropped, and the rest are re-parsed and written with the invariant culture. For example,
        /// " 12, abc,007, 99999999999999999999" gives "12,7": "abc" and the out-of-range number are
        /// dropped, and "007" becomes 7.
        /// </summary>
        private static string ToIdList(string values)
        {
            // id only satisfies TryParse's out argument; its value is never read. The Select step
            // parses each kept piece a second time.
            long id;
            // values must not be null, because Split is called on it directly. The only caller
            // passes it only after a non-empty check.
            return string.Join(",", values.Split(',')
                .Where(v => long.TryParse(v.Trim(), out id))
                .Select(v => long.Parse(v.Trim()).ToString(System.Globalization.CultureInfo.InvariantCulture)));
        }
    }
}
