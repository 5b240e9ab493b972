/*
 * Reads and writes the delta maintenance tables through SQL Server stored procedures and reports
 * each outcome in a DTO carrying Success, ErrMsg, FriendlyMsg and ResultCount, so the data methods
 * do not throw to their callers. Each data method follows the same sequence. It builds a
 * Class.Method reference for logging and returns a failed DTO at once if the connection string is
 * empty. Otherwise it opens a fresh SqlConnection and command for that call alone, maps the result
 * into the DTO, and on any exception writes an error trace and picks a user-facing message. The
 * four load methods share one select procedure and differ only in the @DataType selector and the
 * columns they map; the save and delete methods call update procedures that answer with a single
 * status number. The connection string, timeout, session id and user name they all rely on are not
 * declared in this class.
 */
using System;
using System.Data;
using System.Data.SqlClient;
using TC.DAL.DataMGT.DTO;
using TC.DAL.Utils;
using static TC.DALHelpers.MGRHelper;

namespace TC.DAL.DataMGT
{
    /// <summary>
    /// This is a management class that deals with Delta Maintenance requests
    /// </summary>
    public class DeltaMaintMGR: BaseMGR
    {
        #region ClassName ...
        /// <summary>
        /// Computed once, when the type is initialised. The new StackFrame is taken inside the
        /// static initialiser, so its method's DeclaringType is this class, and the class's full
        /// name is passed through StringUtils.ShortenFullNamespace. Every method joins this value
        /// to its own name to form _BaseRef. That reference tags every message and trace entry, so
        /// moving or renaming the class changes all of them.
        /// </summary>
        private static string _ClassName = StringUtils.ShortenFullNamespace(new System.Diagnostics.StackFrame().GetMethod().DeclaringType.FullName);
        #endregion

        #region Stored Procedures...
        private static string _SelectMaintDataSP = "sp_WebPlus_DeltaMaint_Select";
        /// <summary>
        /// Called by RecalcStudentStats with an academic year parameter; its scalar result is not
        /// mapped into the returned DTO.
        /// </summary>
        private static string _RecalcStudentStatsSP = "sp_WebPlus_Delta_Student_Stat__Delta_Student_Score_Recalculate";

        /// <summary>
        /// The save methods read a single scalar status from each update procedure and map it as
        /// follows. A positive number means rows changed and 0 means nothing changed. -1 means the
        /// record ID was not found and -2 means the staff ID was not found. Any other value is
        /// reported as a generic failure.
        /// </summary>
        private static string _UpdateDeltaCategoriesSP = "sp_WebPlus_DeltaMaint_Categories_Update";
        private static string _UpdateDeltaCategoryBandingSP = "sp_WebPlus_DeltaMaint_CategoryBanding_Update";
        private static string _UpdateDeltaStartDateSP = "sp_WebPlus_DeltaMaint_StartDate_Update";
        /// <summary>
        /// Receives empty strings rather than nulls for the two display names, because
        /// SaveDeltaInfoFlag coalesces them before building parameters.
        /// </summary>
        private static string _UpdateDeltaInfoFlagSP = "sp_WebPlus_DeltaMaint_InfoFlags_Update";
        #endregion

        /// <summary>
        /// Class Constructor
        /// </summary>
        /// <param name="sessionParams">SessionParam Object</param>
        public DeltaMaintMGR(SessionParams sessionParams) : base (sessionParams) 
        {
            // The base constructor runs before this body, so this tests the connection string as
            // the base left it. A missing value throws a plain Exception here. The data methods
            // instead report the same condition through their returned DTO.
            if (string.IsNullOrEmpty(_ConnectionString))
            {
                throw new Exception("Missing Connection String");
            }
        }

        #region LoadDeltas Methods

        /// <summary>
        /// (sp_WebPlus_DeltaMaint_Select) This Method Returns a List of Delta Categories
        /// </summary>
        public DeltaCategoryListDTO LoadDeltaCategoriesData()
        {
            // GetCurrentMethod().Name gives only the bare method name, which is passed through the
            // same shortening helper as the class name. _BaseRef becomes _ClassName plus "." plus
            // that name. _StartTicks is read before any work, so the timing trace at the end
            // covers the whole call, including failed ones.
            var _MethodName = StringUtils.ShortenFullNamespace(System.Reflection.MethodBase.GetCurrentMethod().Name);
            var _BaseRef = _ClassName + "." + _MethodName;
            var _StartTicks = DateTime.Now.Ticks;

            // Create the Object to Return
            var dtoData = new DeltaCategoryListDTO();


            // On an empty connection string this returns a failed DTO with identical text in
            // FriendlyMsg and ErrMsg. This early exit skips the timing trace and leaves
            // ResultCount as the new DTO set it.
            if (string.IsNullOrEmpty(_ConnectionString))
            {
                dtoData.FriendlyMsg = _BaseRef + ": ConnectionString is Missing";
                dtoData.ErrMsg = _BaseRef + ": ConnectionString is Missing";
                dtoData.Success = false;
                return dtoData;
            }

            // Held in a local so the catch block can put the procedure name into the error
            // message.
            string _SQLcommand = _SelectMaintDataSP;

            try
            {
                // There is no explicit Open here because SqlDataAdapter.Fill opens a closed
                // connection itself and closes it again afterwards. The using blocks dispose the
                // connection and command even when an exception is thrown.
                using (var con = new SqlConnection(_ConnectionString))
                {
                    // This selector picks the category list from the shared select procedure. The
                    // column names read below must match what the procedure returns for this exact
                    // string.
                    SqlParameter _DataTypeParm = new SqlParameter("@DataType", "DELTACATEGORIES");
                    using (var cmd = new SqlCommand(_SQLcommand, con))
                    {
                        // _TimeoutSeconds bounds the command. When it expires, the exception
                        // message contains "Timeout", and the catch block turns that into the
                        // timed-out FriendlyMsg.
                        cmd.CommandTimeout = _TimeoutSeconds;
                        cmd.CommandType = CommandType.StoredProcedure;
                        cmd.Parameters.Add(_DataTypeParm);
                        var dataAdapter = new SqlDataAdapter(cmd);

                        var ds = new DataSet();
                        // Only Tables[0] is read. If the procedure returned no result set,
                        // indexing Tables[0] throws, and the call ends in the catch block reported
                        // as a SQL error.
                        dataAdapter.Fill(ds);

                        // ResultCount is set to the raw row count before any row is mapped. If a
                        // later row fails to convert, the catch block resets ResultCount to 0, but
                        // any items already added to DTOlist stay there.
                        dtoData.ResultCount = ds.Tables[0].Rows.Count;

                        foreach (DataRow _row in ds.Tables[0].Rows)
                        {
                            var dtoItem = new DeltaCategoryDTO();

                            // The numeric and boolean conversions below have no DBNull guard, and
                            // Convert.ToInt32, ToDecimal and ToBoolean throw InvalidCastException
                            // on DBNull. A null in any of those columns therefore fails the whole
                            // load. For example, a row with a null Weighting ends in the catch
                            // block with the generic "A SQL error has occured" message, even
                            // though the query itself succeeded.
                            dtoItem.ID = Convert.ToInt32(_row["ID"]);
                            dtoItem.SystemName = Convert.ToString(_row["SystemName"]);
                            dtoItem.DisplayName = Convert.ToString(_row["DisplayName"]);
                            dtoItem.ShortDisplayName = Convert.ToString(_row["ShortDisplayName"]);
                            dtoItem.Weighting = Convert.ToDecimal(_row["Weighting"]);
                            dtoItem.TaperDays = Convert.ToInt32(_row["TaperDays"]);
                            dtoItem.OrderBy = Convert.ToInt32(_row["OrderBy"]);
                            dtoItem.IsActive = Convert.ToBoolean(_row["IsActive"]);
                            dtoItem.IsFixed = Convert.ToBoolean(_row["IsFixed"]);
                            dtoItem.IsExternalDataSource = Convert.ToBoolean(_row["IsExternalDataSource"]);
                            dtoItem.ContributeToStudentScore = Convert.ToBoolean(_row["ContributeToStudentScore"]);
                            dtoData.DTOlist.Add(dtoItem);
                        }


                        // Reached only after every row has mapped. Any exception before this point
                        // leaves it to the catch block to set Success to false.
                        dtoData.Success = true;


                    }
                }

            }
            catch (Exception ex)
            {
                // The message prefixes the Class.Method reference and the procedure name to the
                // exception text. The timeout test runs on the whole uppercased string: "Execution
                // Timeout Expired" becomes "EXECUTION TIMEOUT EXPIRED" and selects the timeout
                // message. Every other failure, row conversion errors included, gets the generic
                // message.
                string _ErrMsg = "SQL Error from " + _BaseRef + " (" + _SQLcommand + "): " + ex.Message;
                if (_ErrMsg.ToUpper().Contains("TIMEOUT"))
                {
                    dtoData.FriendlyMsg = "The SQL Operation Timed out";
                }
                else
                {
                    dtoData.FriendlyMsg = "A SQL error has occured (" + _BaseRef + ")";
                }
                // The error trace receives the full message, the connection string and the
                // exception. The returned DTO carries the short FriendlyMsg for display and the
                // full text in ErrMsg.
                Trace.TraceErrorDAL(_SessionId, _BaseRef, _ErrMsg, _ConnectionString, ex, _UserName);
                dtoData.ErrMsg = _ErrMsg;
                // Reset so that a failed call never reports the row count taken before the
                // exception.
                dtoData.ResultCount = 0;
                dtoData.Success = false;

            }

            // Runs on both the success path and the exception path. It passes the DTO with the
            // start and end tick values, which are 100-nanosecond units taken from DateTime.Now.
            Trace.TraceTimeDifference(_SessionId, _BaseRef, dtoData, _StartTicks, DateTime.Now.Ticks);

            return dtoData;
        }

        /// <summary>
        /// (sp_WebPlus_DeltaMaint_Select) This Method Returns a List of Delta CategoryBandings
        /// </summary>
        public DeltaCategoryBandingListDTO LoadDeltaCategoryBandingsData(int categoryID = 0)
        {
            // Same logging prefix and timing setup as the other loaders. The optional categoryID
            // defaults to 0, which means no filtering.
            var _MethodName = StringUtils.ShortenFullNamespace(System.Reflection.MethodBase.GetCurrentMethod().Name);
            var _BaseRef = _ClassName + "." + _MethodName;
            var _StartTicks = DateTime.Now.Ticks;

            // Create the Object to Return
            var dtoData = new DeltaCategoryBandingListDTO();


            if (string.IsNullOrEmpty(_ConnectionString))
            {
                dtoData.FriendlyMsg = _BaseRef + ": ConnectionString is Missing";
                dtoData.ErrMsg = _BaseRef + ": ConnectionString is Missing";
                dtoData.Success = false;
                return dtoData;
            }

            string _SQLcommand = _SelectMaintDataSP;

            try
            {
                using (var con = new SqlConnection(_ConnectionString))
                {
                    // Requests bandings for every category. The categoryID filter is not sent to
                    // the procedure; it is applied in C# after the rows arrive.
                    SqlParameter _DataTypeParm = new SqlParameter("@DataType", "DELTACATEGORYBANDINGS");
                    using (var cmd = new SqlCommand(_SQLcommand, con))
                    {
                        cmd.CommandTimeout = _TimeoutSeconds;
                        cmd.CommandType = CommandType.StoredProcedure;
                        cmd.Parameters.Add(_DataTypeParm);
                        var dataAdapter = new SqlDataAdapter(cmd);

                        var ds = new DataSet();
                        dataAdapter.Fill(ds);

                        // Counts every returned row before filtering, so ResultCount can exceed
                        // DTOlist.Count. For example, 12 rows across three categories, with
                        // categoryID 3 matching four of them, gives ResultCount 12 but only four
                        // items in DTOlist.
                        dtoData.ResultCount = ds.Tables[0].Rows.Count;

                        foreach (DataRow _row in ds.Tables[0].Rows)
                        {
                            var dtoItem = new DeltaCategoryBandingDTO();

                            dtoItem.ID = Convert.ToInt32(_row["ID"]);
                            dtoItem.CategoryID = Convert.ToInt32(_row["DeltaCategoryID"]);
                            dtoItem.CategoryName = Convert.ToString(_row["CategoryDisplayName"]);
                            // Pre-set to an empty string so that a DBNull in DeltaScoreName yields
                            // an empty name instead of reaching the conversion.
                            dtoItem.DeltaScoreName = "";
                            if (!Convert.IsDBNull(_row["DeltaScoreName"]))
                            {
                                // Its possibe to get a DBNull for this value
                                dtoItem.DeltaScoreName = Convert.ToString(_row["DeltaScoreName"]);
                            }
                            // Score, Min and Max have no DBNull guard. A null in any of them
                            // throws InvalidCastException, and the whole load fails in the catch
                            // block.
                            dtoItem.DeltaScore = Convert.ToInt32(_row["Score"]);
                            dtoItem.Min = Convert.ToDecimal(_row["Min"]);
                            dtoItem.Max = Convert.ToDecimal(_row["Max"]);
                            // A categoryID of 0 or below keeps every row. A positive value keeps
                            // only rows whose DeltaCategoryID equals it; if none match, the list
                            // is empty and Success is still true.
                            if (categoryID <= 0 || dtoItem.CategoryID == categoryID)
                            {
                                // Add this item to the list if we have no caterogory ID of if the category ID matches
                                dtoData.DTOlist.Add(dtoItem);
                            }
                        }


                        dtoData.Success = true;


                    }
                }

            }
            catch (Exception ex)
            {
                string _ErrMsg = "SQL Error from " + _BaseRef + " (" + _SQLcommand + "): " + ex.Message;
                if (_ErrMsg.ToUpper().Contains("TIMEOUT"))
                {
                    dtoData.FriendlyMsg = "The SQL Operation Timed out";
                }
                else
                {
                    dtoData.FriendlyMsg = "A SQL error has occured (" + _BaseRef + ")";
                }
                Trace.TraceErrorDAL(_SessionId, _BaseRef, _ErrMsg, _ConnectionString, ex, _UserName);
                dtoData.ErrMsg = _ErrMsg;
                dtoData.ResultCount = 0;
                dtoData.Success = false;

            }

            Trace.TraceTimeDifference(_SessionId, _BaseRef, dtoData, _StartTicks, DateTime.Now.Ticks);

            return dtoData;
        }


        /// <summary>
        /// (sp_WebPlus_DeltaMaint_Select) This Method Returns a List of Delta StartDates
        /// </summary>
        public DeltaStartDateListDTO LoadDeltaStartDatesData()
        {
            var _MethodName = StringUtils.ShortenFullNamespace(System.Reflection.MethodBase.GetCurrentMethod().Name);
            var _BaseRef = _ClassName + "." + _MethodName;
            var _StartTicks = DateTime.Now.Ticks;

            // Create the Object to Return
            var dtoData = new DeltaStartDateListDTO();


            if (string.IsNullOrEmpty(_ConnectionString))
            {
                dtoData.FriendlyMsg = _BaseRef + ": ConnectionString is Missing";
                dtoData.ErrMsg = _BaseRef + ": ConnectionString is Missing";
                dtoData.Success = false;
                return dtoData;
            }

            string _SQLcommand = _SelectMaintDataSP;

            try
            {
                using (var con = new SqlConnection(_ConnectionString))
                {
                    // Selector for the start-date list. Each row becomes an ID, an academic year
                    // held as text, and a start date.
                    SqlParameter _DataTypeParm = new SqlParameter("@DataType", "DELTASTARTDATES");
                    using (var cmd = new SqlCommand(_SQLcommand, con))
                    {
                        cmd.CommandTimeout = _TimeoutSeconds;
                        cmd.CommandType = CommandType.StoredProcedure;
                        cmd.Parameters.Add(_DataTypeParm);
                        var dataAdapter = new SqlDataAdapter(cmd);

                        var ds = new DataSet();
                        dataAdapter.Fill(ds);

                        // Like the other loaders, this is the raw row count; it drops to 0 only if
                        // the catch block runs.
                        dtoData.ResultCount = ds.Tables[0].Rows.Count;

                        foreach (DataRow _row in ds.Tables[0].Rows)
                        {
                            var dtoItem = new DeltaStartDateDTO();

                            dtoItem.ID = Convert.ToInt32(_row["ID"]);
                            // Read as a string, matching the string academicYear that
                            // RecalcStudentStats sends as @AcademicYearID.
                            dtoItem.AcademicYearID = Convert.ToString(_row["AcademicYearID"]);
                            // Convert.ToDateTime throws on DBNull, so a single row without a start
                            // date fails the whole load.
                            dtoItem.StartDate = Convert.ToDateTime(_row["StartDate"]);
                            dtoData.DTOlist.Add(dtoItem);
                        }


                        dtoData.Success = true;


                    }
                }

            }
            catch (Exception ex)
            {
                string _ErrMsg = "SQL Error from " + _BaseRef + " (" + _SQLcommand + "): " + ex.Message;
                if (_ErrMsg.ToUpper().Contains("TIMEOUT"))
                {
                    dtoData.FriendlyMsg = "The SQL Operation Timed out";
                }
                else
                {
                    dtoData.FriendlyMsg = "A SQL error has occured (" + _BaseRef + ")";
                }
                Trace.TraceErrorDAL(_SessionId, _BaseRef, _ErrMsg, _ConnectionString, ex, _UserName);
                dtoData.ErrMsg = _ErrMsg;
                dtoData.ResultCount = 0;
                dtoData.Success = false;

            }

            Trace.TraceTimeDifference(_SessionId, _BaseRef, dtoData, _StartTicks, DateTime.Now.Ticks);

            return dtoData;
        }

        /// <summary>
        /// (sp_WebPlus_DeltaMaint_Select) This Method Returns a List of Delta InfoFlags
        /// </summary>
        public DeltaInfoFlagListDTO LoadDeltaInfoFlagsData()
        {
            var _MethodName = StringUtils.ShortenFullNamespace(System.Reflection.MethodBase.GetCurrentMethod().Name);
            var _BaseRef = _ClassName + "." + _MethodName;
            var _StartTicks = DateTime.Now.Ticks;

            // Create the Object to Return
            var dtoData = new DeltaInfoFlagListDTO();


            if (string.IsNullOrEmpty(_ConnectionString))
            {
                dtoData.FriendlyMsg = _BaseRef + ": ConnectionString is Missing";
                dtoData.ErrMsg = _BaseRef + ": ConnectionString is Missing";
                dtoData.Success = false;
                return dtoData;
            }

            string _SQLcommand = _SelectMaintDataSP;

            try
            {
                using (var con = new SqlConnection(_ConnectionString))
                {
                    // Selector for the info-flag list; its rows are mapped into DeltaInfoFlagDTO
                    // below.
                    SqlParameter _DataTypeParm = new SqlParameter("@DataType", "DELTASTUDENTINFOFLAGS");
                    using (var cmd = new SqlCommand(_SQLcommand, con))
                    {
                        cmd.CommandTimeout = _TimeoutSeconds;
                        cmd.CommandType = CommandType.StoredProcedure;
                        cmd.Parameters.Add(_DataTypeParm);
                        var dataAdapter = new SqlDataAdapter(cmd);

                        var ds = new DataSet();
                        dataAdapter.Fill(ds);

                        dtoData.ResultCount = ds.Tables[0].Rows.Count;

                        foreach (DataRow _row in ds.Tables[0].Rows)
                        {
                            var dtoItem = new DeltaInfoFlagDTO();

                            dtoItem.ID = Convert.ToInt32(_row["ID"]);
                            dtoItem.SystemName = Convert.ToString(_row["SystemName"]);
                            // Both display names are pre-set to empty strings, so DBNull columns
                            // come back as "". SaveDeltaInfoFlag also sends "" for null names, so
                            // a round trip does not turn empties into nulls.
                            dtoItem.ShortDisplayName = "";
                            if (!Convert.IsDBNull(_row["ShortDisplayName"]))
                            {
                                dtoItem.ShortDisplayName = Convert.ToString(_row["ShortDisplayName"]);
                            }
                            dtoItem.DisplayName = "";
                            if (!Convert.IsDBNull(_row["DisplayName"]))
                            {
                                dtoItem.DisplayName = Convert.ToString(_row["DisplayName"]);
                            }
                            // IsActive is filled from the IsVisible column, so the DTO property
                            // name and the column name differ. SaveDeltaInfoFlag writes the same
                            // value back as @IsActive.
                            dtoItem.IsActive = Convert.ToBoolean(_row["IsVisible"]); // !! Yes, its is.IsVisible in the SQL!
                            dtoData.DTOlist.Add(dtoItem);
                        }


                        dtoData.Success = true;


                    }
                }

            }
            catch (Exception ex)
            {
                string _ErrMsg = "SQL Error from " + _BaseRef + " (" + _SQLcommand + "): " + ex.Message;
                if (_ErrMsg.ToUpper().Contains("TIMEOUT"))
                {
                    dtoData.FriendlyMsg = "The SQL Operation Timed out";
                }
                else
                {
                    dtoData.FriendlyMsg = "A SQL error has occured (" + _BaseRef + ")";
                }
                Trace.TraceErrorDAL(_SessionId, _BaseRef, _ErrMsg, _ConnectionString, ex, _UserName);
                dtoData.ErrMsg = _ErrMsg;
                dtoData.ResultCount = 0;
                dtoData.Success = false;

            }

            Trace.TraceTimeDifference(_SessionId, _BaseRef, dtoData, _StartTicks, DateTime.Now.Ticks);

            return dtoData;
        }

        #endregion




        #region Recalc Methods

        /// <summary>
        /// (_RecalcStudentStatsSP) This Method Recalculates the Delta Student Score for all students
        /// </summary>
        public BaseDTO RecalcStudentStats(int staffId, string academicYear)
        {
            // Runs the recalculation procedure for one academic year. The DTO reports only whether
            // the call finished without an exception.
            var _MethodName = StringUtils.ShortenFullNamespace(System.Reflection.MethodBase.GetCurrentMethod().Name);
            var _BaseRef = _ClassName + "." + _MethodName;
            var _StartTicks = DateTime.Now.Ticks;

            // Create the Object to Return
            var dtoData = new BaseDTO();

            if (string.IsNullOrEmpty(_ConnectionString))
            {
                dtoData.FriendlyMsg = _BaseRef + ": ConnectionString is Missing";
                dtoData.ErrMsg = _BaseRef + ": ConnectionString is Missing";
                dtoData.Success = false;
                return dtoData;
            }


            string _SQLcommand = _RecalcStudentStatsSP;

            try
            {
                using (var con = new SqlConnection(_ConnectionString))
                {
                    // Opened explicitly because ExecuteScalar, unlike the adapter Fill used by the
                    // loaders, needs an open connection. The using block closes it again.
                    con.Open();

                    // If academicYear is null, this parameter's Value is null. ADO.NET leaves such
                    // a parameter out of the procedure call, whereas an empty string would be sent
                    // as a real value.
                    SqlParameter _AcademicYearIDParm = new SqlParameter("@AcademicYearID", academicYear);
                    using (var cmd = new SqlCommand(_SQLcommand, con))
                    {
                        cmd.CommandTimeout = _TimeoutSeconds;
                        cmd.CommandType = CommandType.StoredProcedure;
                        cmd.Parameters.Add(_AcademicYearIDParm);
                        // Success depends only on this call returning without an exception. A
                        // recalculation that runs longer than _TimeoutSeconds ends in the catch
                        // block with the timed-out message, and ResultCount set to 0.
                        object retVal = cmd.ExecuteScalar();

                        dtoData.FriendlyMsg = "Ok";
                        dtoData.Success = true;
                    }
                }

            }
            catch (Exception ex)
            {
                string _ErrMsg = "SQL Error from " + _BaseRef + " (" + _SQLcommand + "): " + ex.Message;
                if (_ErrMsg.ToUpper().Contains("TIMEOUT"))
                {
                    dtoData.FriendlyMsg = "The SQL Operation Timed out";
                }
                else
                {
                    dtoData.FriendlyMsg = "A SQL error has occured (" + _BaseRef + ")";
                }
                Trace.TraceErrorDAL(_SessionId, _BaseRef, _ErrMsg, _ConnectionString, ex, _UserName);
                dtoData.ErrMsg = _ErrMsg;
                dtoData.ResultCount = 0;
                dtoData.Success = false;

            }

            Trace.TraceTimeDifference(_SessionId, _BaseRef, dtoData, _StartTicks, DateTime.Now.Ticks);

            return dtoData;
        }

        #endregion


        #region Save/Update Methods

        /// <summary>
        /// (_UpdateDeltaCategoriesSP) This Method Saves/Update Delta Category data
        /// </summary>
        public BaseDTO SaveDeltaCategory(int staffId, int ID, string systemName, string displayName, string shortDisplayName, decimal weighting, bool isActive, bool isExternalDataSource, bool contributeToStudentScore, int orderBy)
        {
            // Sends one category's editable fields to the category update procedure and turns the
            // scalar status it returns into the BaseDTO's Success, messages and ResultCount.
            var _MethodName = StringUtils.ShortenFullNamespace(System.Reflection.MethodBase.GetCurrentMethod().Name);
            var _BaseRef = _ClassName + "." + _MethodName;
            var _StartTicks = DateTime.Now.Ticks;

            // Create the Object to Return
            var dtoData = new BaseDTO();

            if (string.IsNullOrEmpty(_ConnectionString))
            {
                dtoData.FriendlyMsg = _BaseRef + ": ConnectionString is Missing";
                dtoData.ErrMsg = _BaseRef + ": ConnectionString is Missing";
                dtoData.Success = false;
                return dtoData;
            }


            string _SQLcommand = _UpdateDeltaCategoriesSP;

            try
            {
                using (var con = new SqlConnection(_ConnectionString))
                {
                    // Opened explicitly because ExecuteScalar requires an open connection; the
                    // using block closes it on every path.
                    con.Open();

                    SqlParameter _staffIdParm = new SqlParameter("@StaffId", staffId);
                    SqlParameter _IDParm = new SqlParameter("@ID", ID);
                    // A null displayName or shortDisplayName produces a parameter whose Value is
                    // null, and ADO.NET leaves it out of the call. SaveDeltaInfoFlag avoids this
                    // by coalescing names to "" first.
                    SqlParameter _DisplayNameParm = new SqlParameter("@DisplayName", displayName);
                    SqlParameter _ShortDisplayNameParm = new SqlParameter("@ShortDisplayName", shortDisplayName);
                    // Adding zero does not change the amount, so @Weighting carries the same
                    // number as weighting. Passing a decimal makes SqlParameter infer a decimal
                    // SQL type.
                    decimal _value = (decimal)0.00 + weighting; // To Add Decimal points
                    SqlParameter _WeightingParm = new SqlParameter("@Weighting", _value);
                    SqlParameter _IsActiveParm = new SqlParameter("@IsActive", isActive);
                    SqlParameter _IsExternalDataSourceParm = new SqlParameter("@IsExternalDataSource", isExternalDataSource);
                    SqlParameter _ContributeToStudentScoreParm = new SqlParameter("@ContributeToStudentScore", contributeToStudentScore);
                    SqlParameter _OrderByParm = new SqlParameter("@OrderBy", orderBy);
                    using (var cmd = new SqlCommand(_SQLcommand, con))
                    {
                        cmd.CommandTimeout = _TimeoutSeconds;
                        cmd.CommandType = CommandType.StoredProcedure;
                        cmd.Parameters.Add(_staffIdParm);
                        cmd.Parameters.Add(_IDParm);
                        cmd.Parameters.Add(_DisplayNameParm);
                        cmd.Parameters.Add(_ShortDisplayNameParm);
                        cmd.Parameters.Add(_WeightingParm);
                        cmd.Parameters.Add(_IsActiveParm);
                        cmd.Parameters.Add(_IsExternalDataSourceParm);
                        cmd.Parameters.Add(_ContributeToStudentScoreParm);
                        cmd.Parameters.Add(_OrderByParm);
                        // ExecuteScalar returns the first column of the first row, or null when
                        // the procedure returns no rows. In the null case none of the branches
                        // below run, so Success, ErrMsg and ResultCount keep the values the new
                        // BaseDTO started with.
                        object retVal = cmd.ExecuteScalar();
                        if (retVal != null)
                        {
                            // Get the RowsUpdated value
                            int rowsUpdated = Convert.ToInt32(retVal);
                            dtoData.ResultCount = rowsUpdated;
                            // The status is checked in order. Any positive count succeeds. 0 also
                            // succeeds but puts "No Changes to Save" in both messages. -1 and -2
                            // fail with the category ID or staff ID in the message, and any other
                            // value, such as -3, fails with a generic message. For example, a
                            // return of -2 with staffId 15 gives "Staff ID (15) not found".
                            if (rowsUpdated > 0)
                            {
                                dtoData.Success = true;
                            }
                            else if (rowsUpdated == 0)
                            {
                                // No rows to update
                                dtoData.ErrMsg = dtoData.FriendlyMsg = "No Changes to Save";
                                // A caller that checks only Success treats an unchanged record as
                                // saved. ErrMsg is still filled here, so a non-empty ErrMsg does
                                // not by itself mean failure.
                                dtoData.Success = true; // Ignoring this
                            }
                            else if (rowsUpdated == -1)
                            {
                                dtoData.ErrMsg = dtoData.FriendlyMsg = string.Format("Delta Category ID ({0}) not found", ID); ;
                                dtoData.Success = false;
                            }
                            else if (rowsUpdated == -2)
                            {
                                dtoData.ErrMsg = dtoData.FriendlyMsg = string.Format("Staff ID ({0}) not found", staffId);
                                dtoData.Success = false;
                            }
                            else
                            {
                                dtoData.ErrMsg = dtoData.FriendlyMsg = "Delta Category could Not be Updated"; ;
                                dtoData.Success = false;
                            }

                        }


                    }
                }

            }
            catch (Exception ex)
            {
                string _ErrMsg = "SQL Error from " + _BaseRef + " (" + _SQLcommand + "): " + ex.Message;
                if (_ErrMsg.ToUpper().Contains("TIMEOUT"))
                {
                    dtoData.FriendlyMsg = "The SQL Operation Timed out";
                }
                else
                {
                    dtoData.FriendlyMsg = "A SQL error has occured (" + _BaseRef + ")";
                }
                Trace.TraceErrorDAL(_SessionId, _BaseRef, _ErrMsg, _ConnectionString, ex, _UserName);
                dtoData.ErrMsg = _ErrMsg;
                dtoData.ResultCount = 0;
                dtoData.Success = false;

            }

            Trace.TraceTimeDifference(_SessionId, _BaseRef, dtoData, _StartTicks, DateTime.Now.Ticks);

            return dtoData;
        }

        /// <summary>
        /// (_UpdateDeltaCategoryBandingSP) This Method Saves/Update Delta CategoryBanding data
        /// </summary>
        public BaseDTO SaveDeltaCategoryBanding(int staffId, int ID, int categoryID, string deltaScoreName, int deltaScore, decimal minValue, decimal maxValue)
        {
            // Sends one banding's category, score name, score and min/max range to the banding
            // update procedure. The status is mapped the same way as in SaveDeltaCategory.
            var _MethodName = StringUtils.ShortenFullNamespace(System.Reflection.MethodBase.GetCurrentMethod().Name);
            var _BaseRef = _ClassName + "." + _MethodName;
            var _StartTicks = DateTime.Now.Ticks;

            // Create the Object to Return
            var dtoData = new BaseDTO();

            if (string.IsNullOrEmpty(_ConnectionString))
            {
                dtoData.FriendlyMsg = _BaseRef + ": ConnectionString is Missing";
                dtoData.ErrMsg = _BaseRef + ": ConnectionString is Missing";
                dtoData.Success = false;
                return dtoData;
            }


            string _SQLcommand = _UpdateDeltaCategoryBandingSP;

            try
            {
                using (var con = new SqlConnection(_ConnectionString))
                {
                    con.Open();

                    SqlParameter _staffIdParm = new SqlParameter("@StaffId", staffId);
                    SqlParameter _IDParm = new SqlParameter("@ID", ID);
                    // categoryID links the banding to its category. minValue and maxValue are
                    // passed through without being compared to each other.
                    SqlParameter _categoryIDParm = new SqlParameter("@DeltaCategoryID", categoryID);
                    SqlParameter _DeltaScoreNameParm = new SqlParameter("@DeltaScoreName", deltaScoreName);
                    SqlParameter _DeltaScoreParm = new SqlParameter("@DeltaScore", deltaScore);
                    // As in SaveDeltaCategory, adding zero leaves each bound numerically
                    // unchanged, and the decimal type makes both parameters decimal on the SQL
                    // side.
                    decimal _value = (decimal)0.00 + minValue; // To Add Decimal points
                    SqlParameter _MinValueParm = new SqlParameter("@MinValue", _value);
                    decimal _value2 = (decimal)0.00 + maxValue; // To Add Decimal points
                    SqlParameter _MaxValueParm = new SqlParameter("@MaxValue", _value2);
                    using (var cmd = new SqlCommand(_SQLcommand, con))
                    {
                        cmd.CommandTimeout = _TimeoutSeconds;
                        cmd.CommandType = CommandType.StoredProcedure;
                        cmd.Parameters.Add(_staffIdParm);
                        cmd.Parameters.Add(_IDParm);
                        cmd.Parameters.Add(_categoryIDParm);
                        cmd.Parameters.Add(_DeltaScoreNameParm);
                        cmd.Parameters.Add(_DeltaScoreParm);
                        cmd.Parameters.Add(_MinValueParm);
                        cmd.Parameters.Add(_MaxValueParm);
                        // A null result skips all the branches below. A DBNull result throws in
                        // Convert.ToInt32 and lands in the catch block.
                        object retVal = cmd.ExecuteScalar();
                        if (retVal != null)
                        {
                            // Get the RowsUpdated value
                            int rowsUpdated = Convert.ToInt32(retVal);
                            // ResultCount holds the raw status. The mapping is the same as
                            // SaveDeltaCategory, with banding wording in the -1 and fallback
                            // messages.
                            dtoData.ResultCount = rowsUpdated;
                            if (rowsUpdated > 0)
                            {
                                dtoData.Success = true;
                            }
                            else if (rowsUpdated == 0)
                            {
                                // No rows to update
                                dtoData.ErrMsg = dtoData.FriendlyMsg = "No Changes to Save";
                                // A zero status also counts as success here, with "No Changes to
                                // Save" in both messages.
                                dtoData.Success = true;
                            }
                            else if (rowsUpdated == -1)
                            {
                                dtoData.ErrMsg = dtoData.FriendlyMsg = string.Format("Delta CategoryBanding ID ({0}) not found", ID); ;
                                dtoData.Success = false;
                            }
                            else if (rowsUpdated == -2)
                            {
                                dtoData.ErrMsg = dtoData.FriendlyMsg = string.Format("Staff ID ({0}) not found", staffId);
                                dtoData.Success = false;
                            }
                            else
                            {
                                dtoData.ErrMsg = dtoData.FriendlyMsg = "Delta CategoryBanding could Not be Updated"; ;
                                dtoData.Success = false;
                            }

                        }


                    }
                }

            }
            catch (Exception ex)
            {
                string _ErrMsg = "SQL Error from " + _BaseRef + " (" + _SQLcommand + "): " + ex.Message;
                // The timeout test runs before the unique-key test, so a message containing both
                // reports a timeout. A "Violation of UNIQUE KEY" message, matched
                // case-insensitively through ToUpper, is shown as a duplicate Delta Score within
                // the category, while ErrMsg keeps the full exception text.
                if (_ErrMsg.ToUpper().Contains("TIMEOUT"))
                {
                    dtoData.FriendlyMsg = "The SQL Operation Timed out";
                }
                else if (_ErrMsg.ToUpper().Contains("VIOLATION OF UNIQUE KEY"))
                {
                    dtoData.FriendlyMsg = "A duplicate 'Delta Score' exists for this Category";
                }
                else
                {
                    dtoData.FriendlyMsg = "A SQL error has occured (" + _BaseRef + ")";
                }
                Trace.TraceErrorDAL(_SessionId, _BaseRef, _ErrMsg, _ConnectionString, ex, _UserName);
                dtoData.ErrMsg = _ErrMsg;
                dtoData.ResultCount = 0;
                dtoData.Success = false;

            }

            Trace.TraceTimeDifference(_SessionId, _BaseRef, dtoData, _StartTicks, DateTime.Now.Ticks);

            return dtoData;
        }


        /// <summary>
        /// (_UpdateDeltaCategoryBandingSP) This Method Deletes Delta CategoryBanding data
        /// </summary>
        public BaseDTO DeleteDeltaCategoryBanding(int staffId, int ID)
        {
            // Deletes one banding by calling the banding update procedure with a negated ID. The
            // other parameters are filled with placeholder values so that the procedure's
            // parameter list is satisfied.
            var _MethodName = StringUtils.ShortenFullNamespace(System.Reflection.MethodBase.GetCurrentMethod().Name);
            var _BaseRef = _ClassName + "." + _MethodName;
            var _StartTicks = DateTime.Now.Ticks;

            // Create the Object to Return
            var dtoData = new BaseDTO();

            if (string.IsNullOrEmpty(_ConnectionString))
            {
                dtoData.FriendlyMsg = _BaseRef + ": ConnectionString is Missing";
                dtoData.ErrMsg = _BaseRef + ": ConnectionString is Missing";
                dtoData.Success = false;
                return dtoData;
            }


            string _SQLcommand = _UpdateDeltaCategoryBandingSP;

            try
            {
                using (var con = new SqlConnection(_ConnectionString))
                {
                    con.Open();

                    SqlParameter _staffIdParm = new SqlParameter("@StaffId", staffId);

                    // This makes the key negative, so that _UpdateDeltaCategoryBandingSP performs a Delete
                    SqlParameter _IDParm = new SqlParameter("@ID", -ID);
                    // Because @ID is negated (ID 7 is sent as -7), these category, name and score
                    // values are placeholders only. A caller who passes an already negative ID
                    // sends a positive @ID, which is the same form SaveDeltaCategoryBanding uses.
                    SqlParameter _categoryIDParm = new SqlParameter("@DeltaCategoryID", 1);
                    SqlParameter _DeltaScoreNameParm = new SqlParameter("@DeltaScoreName", "");
                    SqlParameter _DeltaScoreParm = new SqlParameter("@DeltaScore", 1);
                    // Built with the (name, SqlDbType) constructor, so these two parameters carry
                    // a BigInt type but no Value. A parameter whose Value is null is not sent, so
                    // the procedure gets no @MinValue or @MaxValue argument.
                    SqlParameter _MinValueParm = new SqlParameter("@MinValue", System.Data.SqlDbType.BigInt);
                    SqlParameter _MaxValueParm = new SqlParameter("@MaxValue", System.Data.SqlDbType.BigInt);
                    using (var cmd = new SqlCommand(_SQLcommand, con))
                    {
                        cmd.CommandTimeout = _TimeoutSeconds;
                        cmd.CommandType = CommandType.StoredProcedure;
                        cmd.Parameters.Add(_staffIdParm);
                        cmd.Parameters.Add(_IDParm);
                        cmd.Parameters.Add(_categoryIDParm);
                        cmd.Parameters.Add(_DeltaScoreNameParm);
                        cmd.Parameters.Add(_DeltaScoreParm);
                        cmd.Parameters.Add(_MinValueParm);
                        cmd.Parameters.Add(_MaxValueParm);
                        // Unlike the save methods, this does not copy the status into ResultCount.
                        // A status of 0 falls into the failure branch with "could Not be Deleted",
                        // so a delete that removed nothing is reported as failed.
                        object retVal = cmd.ExecuteScalar();
                        if (retVal != null)
                        {
                            // Get the RowsUpdated value
                            int rowsUpdated = Convert.ToInt32(retVal);
                            if (rowsUpdated > 0)
                            {
                                dtoData.Success = true;
                            }
                            else
                            {
                                if (rowsUpdated == -1)
                                {
                                    dtoData.ErrMsg = dtoData.FriendlyMsg = string.Format("Delta CategoryBanding ID ({0}) not found", ID); ;
                                    dtoData.Success = false;
                                }
                                else if (rowsUpdated == -2)
                                {
                                    dtoData.ErrMsg = dtoData.FriendlyMsg = string.Format("Staff ID ({0}) not found", staffId);
                                    dtoData.Success = false;
                                }
                                else
                                {
                                    dtoData.ErrMsg = dtoData.FriendlyMsg = "Delta CategoryBanding could Not be Deleted"; ;
                                    dtoData.Success = false;
                                }
                            }
                        }
                    }
                }

            }
            catch (Exception ex)
            {
                // The catch has the same shape as the save methods, but there is no unique-key
                // branch; every non-timeout failure gets the generic message.
                string _ErrMsg = "SQL Error from " + _BaseRef + " (" + _SQLcommand + "): " + ex.Message;
                if (_ErrMsg.ToUpper().Contains("TIMEOUT"))
                {
                    dtoData.FriendlyMsg = "The SQL Operation Timed out";
                }
                else
                {
                    dtoData.FriendlyMsg = "A SQL error has occured (" + _BaseRef + ")";
                }
                Trace.TraceErrorDAL(_SessionId, _BaseRef, _ErrMsg, _ConnectionString, ex, _UserName);
                dtoData.ErrMsg = _ErrMsg;
                dtoData.ResultCount = 0;
                dtoData.Success = false;

            }

            Trace.TraceTimeDifference(_SessionId, _BaseRef, dtoData, _StartTicks, DateTime.Now.Ticks);

            return dtoData;
        }



        /// <summary>
        /// (_UpdateDeltaStartDateSP) This Method Saves/Update Delta StartDate data
        /// </summary>
        public BaseDTO SaveDeltaStartDate(int staffId, int ID, DateTime startDate)
        {
            // Updates one start-date record with a new date and maps the procedure's scalar status
            // the same way as the other save methods.
            var _MethodName = StringUtils.ShortenFullNamespace(System.Reflection.MethodBase.GetCurrentMethod().Name);
            var _BaseRef = _ClassName + "." + _MethodName;
            var _StartTicks = DateTime.Now.Ticks;

            // Create the Object to Return
            var dtoData = new BaseDTO();

            if (string.IsNullOrEmpty(_ConnectionString))
            {
                dtoData.FriendlyMsg = _BaseRef + ": ConnectionString is Missing";
                dtoData.ErrMsg = _BaseRef + ": ConnectionString is Missing";
                dtoData.Success = false;
                return dtoData;
            }


            string _SQLcommand = _UpdateDeltaStartDateSP;

            try
            {
                using (var con = new SqlConnection(_ConnectionString))
                {
                    con.Open();

                    SqlParameter _staffIdParm = new SqlParameter("@StaffId", staffId);
                    SqlParameter _IDParm = new SqlParameter("@ID", ID);
                    // SqlParameter infers a DateTime type from the value. A date outside SQL
                    // Server's datetime range, such as DateTime.MinValue, makes the call throw and
                    // end in the catch block with the generic message.
                    SqlParameter _StartDateParm = new SqlParameter("@StartDate", startDate);
                    using (var cmd = new SqlCommand(_SQLcommand, con))
                    {
                        cmd.CommandTimeout = _TimeoutSeconds;
                        cmd.CommandType = CommandType.StoredProcedure;
                        cmd.Parameters.Add(_staffIdParm);
                        cmd.Parameters.Add(_IDParm);
                        cmd.Parameters.Add(_StartDateParm);
                        object retVal = cmd.ExecuteScalar();
                        if (retVal != null)
                        {
                            // Get the RowsUpdated value
                            int rowsUpdated = Convert.ToInt32(retVal);
                            // ResultCount keeps the raw status. Positive and zero statuses
                            // succeed, -1 and -2 name the missing start-date or staff ID, and any
                            // other value gets the generic failure message.
                            dtoData.ResultCount = rowsUpdated;
                            if (rowsUpdated > 0)
                            {
                                dtoData.Success = true;
                            }
                            else if (rowsUpdated == 0)
                            {
                                // No rows to update
                                dtoData.ErrMsg = dtoData.FriendlyMsg = "No Changes to Save";
                                // As in the other saves, an unchanged start date counts as success
                                // and still fills both messages.
                                dtoData.Success = true; // Ignoring this
                            }
                            else if (rowsUpdated == -1)
                            {
                                dtoData.ErrMsg = dtoData.FriendlyMsg = string.Format("Delta StartDate ID ({0}) not found", ID); ;
                                dtoData.Success = false;
                            }
                            else if (rowsUpdated == -2)
                            {
                                dtoData.ErrMsg = dtoData.FriendlyMsg = string.Format("Staff ID ({0}) not found", staffId);
                                dtoData.Success = false;
                            }
                            else
                            {
                                dtoData.ErrMsg = dtoData.FriendlyMsg = "Delta StartDate could Not be Updated"; ;
                                dtoData.Success = false;
                            }

                        }


                    }
                }

            }
            catch (Exception ex)
            {
                string _ErrMsg = "SQL Error from " + _BaseRef + " (" + _SQLcommand + "): " + ex.Message;
                if (_ErrMsg.ToUpper().Contains("TIMEOUT"))
                {
                    dtoData.FriendlyMsg = "The SQL Operation Timed out";
                }
                else
                {
                    dtoData.FriendlyMsg = "A SQL error has occured (" + _BaseRef + ")";
                }
                Trace.TraceErrorDAL(_SessionId, _BaseRef, _ErrMsg, _ConnectionString, ex, _UserName);
                dtoData.ErrMsg = _ErrMsg;
                dtoData.ResultCount = 0;
                dtoData.Success = false;

            }

            Trace.TraceTimeDifference(_SessionId, _BaseRef, dtoData, _StartTicks, DateTime.Now.Ticks);

            return dtoData;
        }





        /// <summary>
        /// (_UpdateDeltaInfoFlagSP) This Method Saves/Update Delta InfoFlag data
        /// </summary>
        public BaseDTO SaveDeltaInfoFlag(int staffId, int ID, string displayName, string shortDisplayName, bool isActive)
        {
            // Updates an info flag's display names and active state, then maps the procedure's
            // scalar status into the BaseDTO like the other save methods.
            var _MethodName = StringUtils.ShortenFullNamespace(System.Reflection.MethodBase.GetCurrentMethod().Name);
            var _BaseRef = _ClassName + "." + _MethodName;
            var _StartTicks = DateTime.Now.Ticks;

            // Create the Object to Return
            var dtoData = new BaseDTO();

            if (string.IsNullOrEmpty(_ConnectionString))
            {
                dtoData.FriendlyMsg = _BaseRef + ": ConnectionString is Missing";
                dtoData.ErrMsg = _BaseRef + ": ConnectionString is Missing";
                dtoData.Success = false;
                return dtoData;
            }


            string _SQLcommand = _UpdateDeltaInfoFlagSP;

            try
            {
                using (var con = new SqlConnection(_ConnectionString))
                {
                    con.Open();

                    // Null names are replaced with empty strings before the parameters are built.
                    // A SqlParameter with a null Value is left out of the call, while "" is sent
                    // as a real value.
                    displayName = displayName ?? "";
                    shortDisplayName = shortDisplayName ?? "";

                    SqlParameter _staffIdParm = new SqlParameter("@StaffId", staffId);
                    SqlParameter _IDParm = new SqlParameter("@ID", ID);
                    SqlParameter _DisplayNameParm = new SqlParameter("@DisplayName", displayName);
                    SqlParameter _ShortDisplayNameParm = new SqlParameter("@ShortDisplayName", shortDisplayName);
                    // Stored as the flag's active state. LoadDeltaInfoFlagsData reads it back from
                    // the IsVisible column.
                    SqlParameter _IsActiveParm = new SqlParameter("@IsActive", isActive);
                    using (var cmd = new SqlCommand(_SQLcommand, con))
                    {
                        cmd.CommandTimeout = _TimeoutSeconds;
                        cmd.CommandType = CommandType.StoredProcedure;
                        cmd.Parameters.Add(_staffIdParm);
                        cmd.Parameters.Add(_IDParm);
                        cmd.Parameters.Add(_DisplayNameParm);
                        cmd.Parameters.Add(_ShortDisplayNameParm);
                        cmd.Parameters.Add(_IsActiveParm);
                        object retVal = cmd.ExecuteScalar();
                        if (retVal != null)
                        {
                            // Get the RowsUpdated value
                            int rowsUpdated = Convert.ToInt32(retVal);
                            // The status mapping matches the other saves: positive or 0 succeeds,
                            // -1 and -2 fail naming the info-flag ID or staff ID, and any other
                            // value fails generically.
                            dtoData.ResultCount = rowsUpdated;
                            if (rowsUpdated > 0)
                            {
                                dtoData.Success = true;
                            }
                            else if (rowsUpdated == 0)
                            {
                                // No rows to update
                                dtoData.ErrMsg = dtoData.FriendlyMsg = "No Changes to Save";
                                dtoData.Success = true; // Ignoring this
                            }
                            else if (rowsUpdated == -1)
                            {
                                dtoData.ErrMsg = dtoData.FriendlyMsg = string.Format("Delta InfoFlag ID ({0}) not found", ID); ;
                                dtoData.Success = false;
                            }
                            else if (rowsUpdated == -2)
                            {
                                dtoData.ErrMsg = dtoData.FriendlyMsg = string.Format("Staff ID ({0}) not found", staffId);
                                dtoData.Success = false;
                            }
                            else
                            {
                                dtoData.ErrMsg = dtoData.FriendlyMsg = "Delta InfoFlag could Not be Updated"; ;
                                dtoData.Success = false;
                            }

                        }


                    }
                }

            }
            catch (Exception ex)
            {
                // Same error handling as the other methods: timeout detection by substring, a
                // generic message for everything else, a trace entry, and ResultCount reset to 0.
                string _ErrMsg = "SQL Error from " + _BaseRef + " (" + _SQLcommand + "): " + ex.Message;
                if (_ErrMsg.ToUpper().Contains("TIMEOUT"))
                {
                    dtoData.FriendlyMsg = "The SQL Operation Timed out";
                }
                else
                {
                    dtoData.FriendlyMsg = "A SQL error has occured (" + _BaseRef + ")";
                }
                Trace.TraceErrorDAL(_SessionId, _BaseRef, _ErrMsg, _ConnectionString, ex, _UserName);
                dtoData.ErrMsg = _ErrMsg;
                dtoData.ResultCount = 0;
                dtoData.Success = false;

            }

            // The timing trace is written on success and failure alike; only the early return for
            // a missing connection string skips it.
            Trace.TraceTimeDifference(_SessionId, _BaseRef, dtoData, _StartTicks, DateTime.Now.Ticks);

            return dtoData;
        }



        #endregion





    }

}
