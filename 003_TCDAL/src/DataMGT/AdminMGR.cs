/*
 * Reads and refreshes summary data in the SQL database named by the session's connection string.
 * Dropdown lists come either from text queries run through LoadRawData, which returns a TCDataSet
 * with a success flag and messages, or from the summarise stored procedure called with a select
 * data type. The same procedure called with an update data type records a run, and
 * ExecuteSummariseData runs a product's population procedure. SQL failures are traced and reported
 * through Success and message fields or an empty list instead of being thrown, but the constructor
 * throws on a missing connection string.
 */
using System;
using System.Collections.Generic;
using System.Threading.Tasks;
using System.Data;
using System.Data.SqlClient;
using TC.DAL.DataMGT.DTO;
using static TC.DALHelpers.MGRHelper;
using TC.DAL.Utils;
using TC.DAL.Extensions;

namespace TC.DAL.DataMGT {
    public class AdminMGR : BaseMGR {

        #region Class Setup

        /// <summary>
        /// The StackFrame is created inside the static field initializer, so its method is the type
        /// initializer and DeclaringType is AdminMGR. The shortened name is prefixed to method
        /// names in trace messages.
        /// </summary>
        private static string _ClassName = StringUtils.ShortenFullNamespace(new System.Diagnostics.StackFrame().GetMethod().DeclaringType.FullName);

        /// <summary>
        /// The base constructor copies ConnectionString from sessionParams first, so a null or
        /// empty value there stops construction here.
        /// </summary>
        public AdminMGR(SessionParams sessionParams) : base(sessionParams) {
            if (string.IsNullOrEmpty(_ConnectionString)) {
                throw new Exception("Missing Connection String");
            }
        }
        #endregion

        #region Public Procedures

        /// <summary>
        /// List ids are 1-based positions in query order, not database keys. For rows "AA" and
        /// "BB", the placeholder gets -1, AA gets 1 and BB gets 2. TextValue holds the import type
        /// code that callers filter on.
        /// </summary>
        public List<ListItemDTO> RetrieveImportHistoryFilters(string selectedYear, bool addPleaseSelect = true, string pleaseSelectText = "No Filter Chosen, Please Select...") {
            List<ListItemDTO> list = new List<ListItemDTO>();

            if (addPleaseSelect) {
                ListItemDTO lid = new ListItemDTO();
                lid.IdValue = -1;
                lid.TextValue = "";
                lid.DisplayValue = pleaseSelectText;
                list.Add(lid);
            }

            string sqlText = "";
            // DISTINCT applies to the type and name pair, and IsNull turns a null product name
            // into '', so the display text becomes "XX - ".
            sqlText += " SELECT DISTINCT ImportType, IsNull(ProductName, '') AS ProductName ";
            sqlText += " FROM vImport_LatestInformation ";
            sqlText += " INNER JOIN SystemProduct ON SystemProduct.ProductCode = vImport_LatestInformation.ImportType ";
            sqlText += " ORDER BY ImportType ";

            TCDataSet ds = LoadRawData(selectedYear, sqlText, "");
            // When the query fails, LoadRawData has already traced it and the list holds only the
            // placeholder, if one was requested.
            if (ds.Success) {
                int counter = 0;
                foreach (DataRow dr in ds.Tables[0].Rows) {
                    counter += 1;
                    ListItemDTO lid = new ListItemDTO();
                    lid.IdValue = counter;
                    lid.TextValue = Convert.ToString(dr["ImportType"]);
                    lid.DisplayValue = Convert.ToString(dr["ImportType"]) + " - " + Convert.ToString(dr["ProductName"]); 
                    list.Add(lid);
                }
            }
            return list;
        }

        /// <summary>
        /// Calls the summarise procedure in select mode for a staff member and year. It expects
        /// ImportType, ProductName, SummariseDataExecutedBy and SummariseDataExecutedWhen in the
        /// first result table. Items use the same 1-based numbering as
        /// RetrieveImportHistoryFilters, with the last runner in Cargo1 and the last run time in
        /// DateValue.
        /// </summary>
        public List<ListItemDTO> RetrieveSummariseProducts(int staffId, string selectedYear, bool addPleaseSelect = true, string pleaseSelectText = "No Filter Chosen, Please Select...") {

            var methodName = StringUtils.ShortenFullNamespace(System.Reflection.MethodBase.GetCurrentMethod().Name);
            string classprocName = _ClassName + "." + methodName;
            var startDateTime = DateTime.Now.Ticks;

            List<ListItemDTO> list = new List<ListItemDTO>();

            if (addPleaseSelect) {
                ListItemDTO lid = new ListItemDTO();
                lid.IdValue = -1;
                lid.TextValue = "";
                lid.DisplayValue = pleaseSelectText;
                list.Add(lid);
            }

            string sqlToUse = "sp_WebPlus_SummariseData";
            string dataType = "SELECTSUMMARISEDATA";

            try {
                // The connection is not opened here because SqlDataAdapter.Fill opens a closed
                // connection and closes it again.
                using (SqlConnection cnn = new SqlConnection(this._ConnectionString)) {

                    SqlParameter staffIdParam = new SqlParameter("@StaffId", staffId);
                    SqlParameter DataTypeParam = new SqlParameter("@DataType", dataType);
                    SqlParameter yearParam = new SqlParameter("@AcademicYearID", selectedYear);

                    using (SqlCommand cmd = new SqlCommand(sqlToUse, cnn)) {
                        cmd.CommandTimeout = this._TimeoutSeconds;
                        cmd.CommandType = CommandType.StoredProcedure;
                        cmd.Parameters.Add(staffIdParam);
                        cmd.Parameters.Add(DataTypeParam);
                        cmd.Parameters.Add(yearParam);

                        using (SqlDataAdapter da = new SqlDataAdapter(cmd)) {
                            using (DataSet ds = new DataSet()) {
                                da.Fill(ds);

                                int counter = 0;
                                // If the procedure returns no result set, Tables[0] throws and the
                                // catch below runs. An exception partway through the rows keeps
                                // the items already added.
                                foreach (DataRow dr in ds.Tables[0].Rows) {
                                    counter += 1;
                                    ListItemDTO lid = new ListItemDTO();
                                    lid.IdValue = counter;
                                    lid.TextValue = Convert.ToString(dr["ImportType"]);
                                    lid.DisplayValue = Convert.ToString(dr["ImportType"]) + " - " + Convert.ToString(dr["ProductName"]);

                                    if (!Convert.IsDBNull(dr["SummariseDataExecutedBy"])) {
                                        lid.Cargo1 = Convert.ToString(dr["SummariseDataExecutedBy"]);
                                    }

                                    // DateTime.MinValue marks a product that has never been
                                    // summarised, and a NULL run time keeps that value.
                                    lid.DateValue = DateTime.MinValue;
                                    if (!Convert.IsDBNull(dr["SummariseDataExecutedWhen"])) {
                                        lid.DateValue = Convert.ToDateTime(dr["SummariseDataExecutedWhen"]);
                                    }
    
                                    list.Add(lid);
                                }
                            }
                        }
                    }
                }
            } catch (Exception ex) {
                // The error is only traced, and the list is still returned, so callers see a
                // failure as a list without product rows.
                string errMsg = "SQL Error from " + classprocName + " (" + sqlToUse + "): " + ex.Message;
                
                Trace.TraceErrorDAL(this._SessionId, classprocName, errMsg, this._ConnectionString, ex, _UserName);
            } 
            return list;
        }

        /// <summary>
        /// Returns the last population time for each of three summaries, or DateTime.MinValue for
        /// any that is missing. For a row where EstactVA holds a date, EngMat is NULL and there is
        /// no Delta column, the result is (date, MinValue, MinValue).
        /// </summary>
        public (DateTime estactvaDate, DateTime engmatDate, DateTime deltaDate) RetrieveSummaryDates() {
            (DateTime estactvaDate, DateTime engmatDate, DateTime deltaDate) output = (DateTime.MinValue, DateTime.MinValue, DateTime.MinValue);

            string sqlText = "";
            sqlText += " SELECT * ";
            sqlText += " FROM ";
            sqlText += "   SummaryTablePopulateTime ";

            // An empty year makes LoadRawData skip the @SelectedYear parameter, which this query
            // does not use.
            TCDataSet ds = LoadRawData("", sqlText, "");
            if (ds.Success) {
                int counter = 0;
                foreach (DataRow dr in ds.Tables[0].Rows) {
                    counter += 1;

                    // The Columns.Contains check matters because SELECT * may return a table
                    // without this column, and this loop is outside any try, so a missing column
                    // would throw to the caller.
                    if (dr.Table.Columns.Contains("EstactVA") && !Convert.IsDBNull(dr["EstactVA"])) {
                        output.estactvaDate = Convert.ToDateTime(dr["EstactVA"]);
                    }

                    if (dr.Table.Columns.Contains("EngMat") && !Convert.IsDBNull(dr["EngMat"])) {
                        output.engmatDate = Convert.ToDateTime(dr["EngMat"]);
                    }

                    if (dr.Table.Columns.Contains("Delta") && !Convert.IsDBNull(dr["Delta"])) {
                        output.deltaDate = Convert.ToDateTime(dr["Delta"]);
                    }
                    // Only the first row is read.
                    break;
                }
            }
            return output;
        }

        /// <summary>
        /// Picks the population procedure from the product code, ignoring case: VA runs
        /// sp_populate_EstActVA with the year, and EM runs the EngMat procedure with no parameters.
        /// Only these two codes select a procedure.
        /// </summary>
        public async Task<BaseDTO> ExecuteSummariseData(string selectedYear, string productCode) {
            var methodName = StringUtils.ShortenFullNamespace(System.Reflection.MethodBase.GetCurrentMethod().Name);
            string classprocName = _ClassName + "." + methodName;
            var startDateTime = DateTime.Now.Ticks;

            string sqlToUse = "";
            // ToUpper is called before the try, so a null productCode throws to the caller.
            if (productCode.ToUpper() == "VA") {
                sqlToUse = "sp_populate_EstActVA";
            } else if (productCode.ToUpper() == "EM") {
                sqlToUse = "sp_EngMat_Run_Populate_Summary_Tables";
            }

            var dto = new BaseDTO();

            try {
                using (SqlConnection cnn = new SqlConnection(this._ConnectionString)) {

                    // ExecuteNonQueryAsync needs an open connection, unlike the adapter Fill used
                    // elsewhere.
                    await cnn.OpenAsync();

                    SqlParameter yearParam = new SqlParameter("@SummariseAcademicYearID", selectedYear);

                    using (SqlCommand cmd = new SqlCommand(sqlToUse, cnn)) {
                        // CommandTimeout is in seconds and overrides the session timeout used by
                        // the other methods.
                        cmd.CommandTimeout = 10000;
                        cmd.CommandType = CommandType.StoredProcedure;

                        if (productCode.ToUpper() == "VA") {
                            cmd.Parameters.Add(yearParam);
                        }

                        // Execution errors are caught here with the raw exception message only.
                        // FriendlyMsg stays unset and nothing is traced. The outer catch handles
                        // failures such as opening the connection.
                        try {
                            await cmd.ExecuteNonQueryAsync();                           

                            dto.Success = true;
                        }
                        catch (Exception ex) {
                            dto.ErrMsg = ex.Message;
                            dto.Success = false;
                        }
                    }
                }
            } catch (Exception ex) {
                string errMsg = "SQL Error from " + classprocName + " (" + sqlToUse + "): " + ex.Message;
                // A timeout is recognised by the text TIMEOUT anywhere in the upper-cased message.
                // For example, "Execution Timeout Expired" selects the timeout wording.
                if (errMsg.ToUpper().Contains("TIMEOUT")) {
                    dto.FriendlyMsg = "The SQL Operation Timed out";
                } else {
                    dto.FriendlyMsg = "A SQL error has occured (" + classprocName + ")";
                }
                Trace.TraceErrorDAL(this._SessionId, classprocName, errMsg, this._ConnectionString, ex, _UserName);
                dto.ErrMsg = errMsg;
                dto.Success = false;
            }

            return dto;
        }

        public BaseDTO UpdateSummariseData(int staffId, string selectedYear, string typeCode, string staffName) {
            var methodName = StringUtils.ShortenFullNamespace(System.Reflection.MethodBase.GetCurrentMethod().Name);
            string classprocName = _ClassName + "." + methodName;
            var startDateTime = DateTime.Now.Ticks;

            string sqlToUse = "sp_WebPlus_SummariseData";
            string dataType = "UPDATESUMMARISEDATA";

            var dto = new BaseDTO();

            try {
                using (SqlConnection cnn = new SqlConnection(this._ConnectionString)) {

                    SqlParameter staffIdParam = new SqlParameter("@StaffId", staffId);
                    SqlParameter DataTypeParam = new SqlParameter("@DataType", dataType);
                    SqlParameter yearParam = new SqlParameter("@AcademicYearID", selectedYear);
                    SqlParameter summaryTypeParam = new SqlParameter("@SummaryType", typeCode);
                    SqlParameter descParam = new SqlParameter("@Description", "");

                    // ExecuteNonQuery requires an open connection, so it is opened before the
                    // command runs.
                    cnn.Open();

                    using (SqlCommand cmd = new SqlCommand(sqlToUse, cnn)) {
                        cmd.CommandTimeout = this._TimeoutSeconds;
                        cmd.CommandType = CommandType.StoredProcedure;
                        cmd.Parameters.Add(staffIdParam);
                        cmd.Parameters.Add(DataTypeParam);
                        cmd.Parameters.Add(yearParam);
                        cmd.Parameters.Add(summaryTypeParam);
                        cmd.Parameters.Add(descParam);

                        cmd.ExecuteNonQuery();

                        dto.Success = true;
                    }
                }
            } catch (Exception ex) {
                string errMsg = "SQL Error from " + classprocName + ": " + ex.Message;
                if (errMsg.ToUpper().Contains("TIMEOUT")) {
                    dto.FriendlyMsg = "The SQL Operation Timed out";
                } else {
                    dto.FriendlyMsg = "A SQL error has occured (" + classprocName + ")";
                }
                Trace.TraceErrorDAL(this._SessionId, classprocName, errMsg, this._ConnectionString, ex, _UserName);
                dto.ErrMsg = errMsg;
                dto.Success = false;
            }

            return dto;
        }

        #endregion

        public TCDataSet LoadRawData(string selectedYear, string sqlMainClause, string sqlWhereClause) {

            var methodName = StringUtils.ShortenFullNamespace(System.Reflection.MethodBase.GetCurrentMethod().Name);
            string classprocName = _ClassName + "." + methodName;
            var startDateTime = DateTime.Now.Ticks;

            string sqlText = sqlMainClause + " " + sqlWhereClause;
            var dsList = new TCDataSet();
     
            try {
                using (SqlConnection cnn = new SqlConnection(this._ConnectionString)) {

                    SqlParameter yearParam = new SqlParameter("@SelectedYear", selectedYear);

                    using (SqlCommand cmd = new SqlCommand(sqlText, cnn)) {
                        cmd.CommandTimeout = this._TimeoutSeconds;
                        cmd.CommandType = CommandType.Text;
                        if (!string.IsNullOrEmpty(selectedYear)) {
                            cmd.Parameters.Add(yearParam);
                        }

                        // Fill opens the closed connection and closes it again when it finishes.
                        var da = new SqlDataAdapter(cmd);
                        da.Fill(dsList);

                        dsList.Success = true;
                    }
                }
            } catch (Exception ex) {
                // The message includes the full SQL text, which is then traced and returned in
                // ErrMsg.
                string errMsg = "SQL Error from " + classprocName + " (" + sqlText + "): " + ex.Message;
                if (errMsg.ToUpper().Contains("TIMEOUT")) {
                    dsList.FriendlyMsg = "The SQL Operation Timed out";
                } else {
                    dsList.FriendlyMsg = "A SQL error has occured (" + classprocName + ")";
                }
                Trace.TraceErrorDAL(this._SessionId, classprocName, errMsg, this._ConnectionString, ex, _UserName);
                dsList.ErrMsg = errMsg;
                dsList.Success = false;
            }

            return dsList;
        }


    }
}
