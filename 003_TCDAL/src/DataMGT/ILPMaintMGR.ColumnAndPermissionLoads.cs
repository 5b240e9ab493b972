// 17Jun2021 vb.net version Original
// 14Apr2022 vb.net version updated for new data structures and functions
// 21Sep2022 c# version

using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.Reflection;

using TC.DAL.DataMGT.DTO;
using TC.DAL.Extensions;
using TC.DAL.Utils;

namespace TC.DAL.DataMGT
{
    /// <summary>
    /// Full&nbsp;Description:&nbsp;/DAL/DataMGT/ILPMaintMGR.cs<br />
    /// Parent&nbsp;Class:&nbsp;<strong>ILPMaintMGR>BaseMGR>[ Object ]</strong>
    /// <hr />
    /// 
    /// Description:<br />
    /// 
    /// Inherit:<br />
    /// 
    /// Class Requires:<br />
    ///     /DataMGT/DTO/ILPMaintDTO.cs     
    ///     /Utils/Trace.cs <br />
    ///     
    /// Methods:<br />
    /// LoadDraftPageControlColumns(Integer, Boolean) As ILPMaintPageControlColumnListDTO <br />
    /// LoadDraftPageControlColumnOptions(Integer, Integer) As ILPMaintPageControlOptionListDTO <br />
    /// LoadPageControlDataSource(Integer) As ILPMaintPageControlDataSourceDTO
    /// </summary>
    /// <remarks></remarks>
    public partial class ILPMaintMGR : BaseMGR
    {
        /// <summary>
        /// Load ALL the columns for a draft page control
        /// <br />
        /// UPDATED: 22OCT2021 - not sure what has changed - but now relies on SPname to identify page control (dialog) as it inherits from Report or ILP_PageControl table
        /// </summary>
        /// <param name="pageControlID">ID for the Page Control to be loaded. If -1 then it indicates the ID for the Student Search Results List - which Does Not have any database record</param>
        /// <returns></returns>
        public ILPMaintPageControlColumnListDTO LoadDraftPageControlColumns(int pageControlID, bool includeInactive)
        {
            // Get Name of Current Method for Reporting
            string methodName = StringUtils.ShortenFullNamespace(MethodBase.GetCurrentMethod().Name);
            // methodGrp prefixes every message and trace entry from this call.
            string methodGrp = _ClassName + "." + methodName;
            // The start ticks are matched with the end ticks in the timing trace at the end of the
            // method.
            long methodStartTick = DateTime.Now.Ticks;

            // Intialise Result to with Empty List
            var methodResult = new ILPMaintPageControlColumnListDTO();

            // Check Db Connection has been set
            if (string.IsNullOrEmpty(_ConnectionString))
            {
                // An empty connection string returns at once without any trace call.
                methodResult.FriendlyMsg = methodGrp + ": ConnectionString is Missing";
                methodResult.ErrMsg = methodGrp + ": ConnectionString is Missing";
                methodResult.Success = false;
                return methodResult;
            }

            // Get DataSet from DB
            // 2022RC5 28Nov2022 removed BasePageTypeId
            string strSPName = _SelectMaintDataSP;

            try
            {
                // The using block closes the connection even when Fill or the row mapping throws.
                // Fill opens and closes the connection itself.
                using (SqlConnection sqlConn = new SqlConnection(_ConnectionString))
                {
                    // DataType
                    string dataType = "ILP_DRAFTPAGECONTROLGRIDCOLUMNS";
                    // Parameters
                    var sqlParam01 = new SqlParameter("@DataType", dataType);
                    // The page control id is sent as @SelectID. The same procedure serves every
                    // loader, and @DataType picks the query it runs.
                    var sqlParam02 = new SqlParameter("@SelectID", pageControlID);
                    //  2022RC5 28Nov2022 bypass DraftVersionID in SP and use SelectID to pass PageContolId

                    // Strored Procedure Name (i.e. The Command)
                    using (SqlCommand sqlCmd = new SqlCommand(strSPName, sqlConn))
                    {
                        // Config SQL Command
                        sqlCmd.CommandTimeout = _TimeoutSeconds;
                        sqlCmd.CommandType = CommandType.StoredProcedure;
                        // Params
                        sqlCmd.Parameters.Add(sqlParam01);
                        sqlCmd.Parameters.Add(sqlParam02);

                        // Fill DataSet
                        var sqlDataAdapter = new SqlDataAdapter(sqlCmd);
                        var sqlDataSet = new DataSet();
                        // Only the first result set is read. If the procedure returns no result
                        // set, Tables[0] throws, and this is reported through the catch below.
                        sqlDataAdapter.Fill(sqlDataSet);

                        // Set Result Count
                        methodResult.ResultCount = sqlDataSet.Tables[0].Rows.Count;

                        // Import Data
                        foreach (DataRow sqlRow in sqlDataSet.Tables[0].Rows)
                        {
                            // Id, ILP_ControlKindId, ControlKindName, OrderBy and IsRequired are
                            // read without DBNull checks, so a null in any of them fails the whole
                            // load. Name and Label default to "" when null.
                            var pageControl = new ILPMaintPageControlColumnDTO
                            {
                                // Required Fields
                                Id = Convert.ToInt32((sqlRow["Id"])),
                                PageControlId = pageControlID,
                                ControlKindId = Convert.ToInt32((sqlRow["ILP_ControlKindId"])),
                                ControlKindName = Convert.ToString((sqlRow["ControlKindName"])),
                                SystemName = "",
                                Label = ""
                            };

                            // Name
                            if (!IsNullDBvalue(sqlRow, "Name"))
                                pageControl.SystemName = Convert.ToString((sqlRow["Name"]));

                            // Label
                            if (!IsNullDBvalue(sqlRow, "Label"))
                                pageControl.Label = Convert.ToString((sqlRow["Label"]));

                            // Length
                            if (!IsNullDBvalue(sqlRow, "Length"))
                                pageControl.Length = Convert.ToInt32((sqlRow["Length"]));

                            // WidthPx
                            if (!IsNullDBvalue(sqlRow, "WidthPx"))
                                pageControl.WidthPx = Convert.ToInt32((sqlRow["WidthPx"]));

                            // OrderBy
                            pageControl.OrderBy = Convert.ToInt32((sqlRow["OrderBy"]));

                            // IsRequired
                            pageControl.IsRequired = Convert.ToBoolean((sqlRow["IsRequired"]));

                            // Change 16Sep2020 - detect change in fields retrieved - IsActive - now IsVisible
                            // IsActive
                            if (sqlRow.Table.Columns.Contains("IsVisible"))
                            {
                                // IsVisible takes priority over IsActive when both columns are
                                // present. When neither is present, IsActive keeps its default. If
                                // that default is false, the column is then dropped unless
                                // includeInactive is true.
                                pageControl.IsActive = Convert.ToBoolean((sqlRow["IsVisible"]));
                            }
                            else if (sqlRow.Table.Columns.Contains("IsActive"))
                            {
                                pageControl.IsActive = Convert.ToBoolean((sqlRow["IsActive"]));
                            }

                            // For Dropdowns the Column Options are required - but for Data Grid - only the header is required and the column details are retrieve by the Data Grid
                            // To indicate whether column is a dropwdown and needs to loade the options or not - then use the ColumnOptionData variable - 14Apr2022 - reengineering the page designer

                            // 14Apr2022 reenineering the page designer and updated vb version to meet latest data structures and contorl requirements 
                            // Load Column Options if there is an associated ControlDataSource
                            pageControl.ColumnOptionData = "NOT_LOADED";
                            // A ControlDataSourceId of -1 together with ColumnOptionData
                            // "NOT_LOADED" marks a column with no data source. Both are
                            // overwritten only when ILP_ControlDataSourceId is not null.
                            pageControl.ControlDataSourceId = -1;

                            // Load Options if this is a Drop down list is required
                            if (!IsNullDBvalue(sqlRow, "ILP_ControlDataSourceId"))
                            {
                                // OGP DataSourceId | 2022RC4 updated to also get OGP DataSourceId
                                pageControl.OGPDataSourceId = Convert.ToInt32((sqlRow["OGP_DataSourceId"]));

                                // 2022RC5 28Nov2022 following need to be set
                                pageControl.ControlDataSourceId = Convert.ToInt32((sqlRow["ILP_ControlDataSourceId"]));
                                // The data source fields are read without DBNull checks. A null
                                // OGP_DataSourceId makes Convert.ToInt32 throw, and the call then
                                // fails as a SQL error. The string fields become "" when null,
                                // because Convert.ToString turns DBNull into an empty string.
                                pageControl.DataSourceTableName = Convert.ToString((sqlRow["DatasourceTableName"]));
                                pageControl.DataSourceColumnsCsv = Convert.ToString((sqlRow["DatasourceColumnsCsv"]));
                                pageControl.DataSourceOrderBy = Convert.ToString((sqlRow["DatasourceOrderBy"]));

                                pageControl.DataSourceColumnsJson = Convert.ToString((sqlRow["DatasourceColumnsJson"]));

                                // "LOADED" tells the caller that the data source fields above have
                                // been filled for this column.
                                pageControl.ColumnOptionData = "LOADED";
                            }

                            // Check include inactive
                            if (includeInactive == true || pageControl.IsActive == true)
                            {
                                // Inactive columns are kept only when includeInactive is true.
                                methodResult.DTOlist.Add(pageControl);
                            }
                        }

                        // Set Operation Status
                        methodResult.Success = true;
                    }
                }
            }
            catch (Exception ex)
            {
                // Populate Friendly msg AND Developer Msg
                string strSpecificError = "SQL Error from " + methodGrp + " (" + strSPName + "): " + ex.Message;

                // The timeout check looks at the whole composed message, so any method name,
                // procedure name or message text that contains "timeout" gives the timeout
                // message.
                if (strSpecificError.ToUpper().Contains("TIMEOUT"))
                    methodResult.FriendlyMsg = "The SQL Operation Timed out";
                else
                    methodResult.FriendlyMsg = "A SQL error has occured (" + methodGrp + ")";

                // ErrMsg holds the procedure name and the exception text for developers, while
                // FriendlyMsg stays generic.
                methodResult.ErrMsg = strSpecificError;
                // Rows added before a failure are left in DTOlist. ResultCount 0 and Success false
                // mark the result as unusable.
                methodResult.ResultCount = 0;
                methodResult.Success = false;

                // Trace Error - Store Procedure
                Trace.TraceErrorDAL(_SessionId, methodGrp, strSpecificError, _ConnectionString, ex, _UserName);
            }

            // Trace Output and Time
            Trace.TraceTimeDifference(_SessionId, methodGrp, methodResult, methodStartTick, DateTime.Now.Ticks);

            // Send back Results
            return methodResult;
        }

        /// <summary>
        /// Load ALL the Options columns for a draft page control
        /// <br />
        /// </summary>
        /// <param name="pageControlID"></param>
        /// <param name="columnID"></param>
        /// <returns></returns>
        public ILPMaintPageControlOptionListDTO LoadDraftPageControlColumnOptions(int pageControlID, int columnID, bool includeInactive)
        {
            // Get Name of Current Method for Reporting
            string methodName = StringUtils.ShortenFullNamespace(MethodBase.GetCurrentMethod().Name);
            string methodGrp = _ClassName + "." + methodName;
            long methodStartTick = DateTime.Now.Ticks;

            // Intialise Result to with Empty List
            var methodResult = new ILPMaintPageControlOptionListDTO();

            // Check Db Connection has been set
            if (string.IsNullOrEmpty(_ConnectionString))
            {
                methodResult.FriendlyMsg = methodGrp + ": ConnectionString is Missing";
                methodResult.ErrMsg = methodGrp + ": ConnectionString is Missing";
                methodResult.Success = false;
                return methodResult;
            }

            // Get DataSet from DB
            string strSPName = _SelectMaintDataSP;

            string strDataType = "ILP_DRAFTPAGECONTROLGRIDCOLUMNOPTIONS";

            try
            {
                using (SqlConnection sqlConn = new SqlConnection(_ConnectionString))
                {
                    // Parameters
                    var sqlParam01 = new SqlParameter("@DataType", strDataType);
                    // Options are selected by columnID. pageControlID is only copied onto each
                    // option and is not sent to the procedure.
                    var sqlParam02 = new SqlParameter("@SelectID", columnID);

                    // Strored Procedure Name (i.e. The Command)
                    using (SqlCommand sqlCmd = new SqlCommand(strSPName, sqlConn))
                    {
                        // Config SQL Command
                        sqlCmd.CommandTimeout = _TimeoutSeconds;
                        sqlCmd.CommandType = CommandType.StoredProcedure;
                        // Params
                        sqlCmd.Parameters.Add(sqlParam01);
                        sqlCmd.Parameters.Add(sqlParam02);

                        // Fill DataSet
                        var sqlDataAdapter = new SqlDataAdapter(sqlCmd);
                        var sqlDataSet = new DataSet();
                        sqlDataAdapter.Fill(sqlDataSet);

                        // Set Result Count
                        methodResult.ResultCount = sqlDataSet.Tables[0].Rows.Count;

                        // Import Data
                        foreach (DataRow sqlRow in sqlDataSet.Tables[0].Rows)
                        {
                            // Id and OrderBy are read without DBNull checks, and Value and Text
                            // default to "".
                            var pageControl = new ILPMaintPageControlOptionDTO
                            {
                                // Required Fields
                                Id = Convert.ToInt32((sqlRow["Id"])),
                                PageControlId = pageControlID,
                                Value = "",
                                Text = ""
                            };

                            // Id - already loaded above

                            // Value
                            if (!IsNullDBvalue(sqlRow, "Value"))
                                pageControl.Value = Convert.ToString((sqlRow["Value"]));

                            // Text
                            if (!IsNullDBvalue(sqlRow, "Text"))
                                pageControl.Text = Convert.ToString((sqlRow["Text"]));

                            // OrderBy
                            pageControl.OrderBy = Convert.ToInt32((sqlRow["OrderBy"]));

                            // Change 16Sep2020 - detect change in fields retrieved - IsActive - now IsVisible
                            // IsActive
                            if (sqlRow.Table.Columns.Contains("IsVisible"))
                            {
                                // IsVisible takes priority over IsActive here too. An option that
                                // has neither column keeps the default IsActive.
                                pageControl.IsActive = Convert.ToBoolean((sqlRow["IsVisible"]));
                            }
                            else if (sqlRow.Table.Columns.Contains("IsActive"))
                            {
                                pageControl.IsActive = Convert.ToBoolean((sqlRow["IsActive"]));
                            }

                            // Check include inactive
                            if (includeInactive == true || pageControl.IsActive == true)
                            {
                                // ResultCount above counts every row, including inactive options
                                // that are left out here.
                                methodResult.DTOlist.Add(pageControl);
                            }
                        }

                        // Set Operation Status
                        methodResult.Success = true;
                    }
                }
            }
            catch (Exception ex)
            {
                // Populate Friendly msg AND Developer Msg
                string strSpecificError = "SQL Error from " + methodGrp + " (" + strSPName + "): " + ex.Message;

                // Timeout detection works the same way as in the other loaders: it searches the
                // whole error text.
                if (strSpecificError.ToUpper().Contains("TIMEOUT"))
                    methodResult.FriendlyMsg = "The SQL Operation Timed out";
                else
                    methodResult.FriendlyMsg = "A SQL error has occured (" + methodGrp + ")";

                methodResult.ErrMsg = strSpecificError;
                methodResult.ResultCount = 0;
                methodResult.Success = false;

                // Trace Error - Store Procedure
                Trace.TraceErrorDAL(_SessionId, methodGrp, strSpecificError, _ConnectionString, ex, _UserName);
            }

            // Trace Output and Time
            Trace.TraceTimeDifference(_SessionId, methodGrp, methodResult, methodStartTick, DateTime.Now.Ticks);

            // Send back Results
            return methodResult;
        }

        /// <summary>
        /// Load the Page Control Data Source for a draft Page Control - the page control may be a report, ilp page control or a label<br />
        /// </summary>
        /// <param name="pageControlID"></param>
        /// <returns></returns>
        public ILPMaintPageControlDataSourceDTO LoadPageControlDataSource(int pageControlID)
        {
            // Get Name of Current Method for Reporting
            string methodName = StringUtils.ShortenFullNamespace(MethodBase.GetCurrentMethod().Name);
            string methodGrp = _ClassName + "." + methodName;
            long methodStartTick = DateTime.Now.Ticks;

            // Intialise Result to with Empty List
            var methodResult = new ILPMaintPageControlDataSourceDTO();

            // Check Db Connection has been set
            if (string.IsNullOrEmpty(_ConnectionString))
            {
                methodResult.FriendlyMsg = methodGrp + ": ConnectionString is Missing";
                methodResult.ErrMsg = methodGrp + ": ConnectionString is Missing";
                methodResult.Success = false;
                return methodResult;
            }

            // Get DataSet from DB
            string strSPName = _SelectMaintDataSP;

            try
            {
                using (SqlConnection sqlConn = new SqlConnection(_ConnectionString))
                {
                    // DataType
                    string dataType = "ILP_PAGECONTROLDATASOURCE";

                    // Parameters
                    var sqlParam01 = new SqlParameter("@DataType", dataType);
                    // The page control id is sent as @SelectID, and ILP_PAGECONTROLDATASOURCE
                    // selects the data source query.
                    var sqlParam02 = new SqlParameter("@SelectID", pageControlID);

                    // Strored Procedure Name (i.e. The Command)
                    using (SqlCommand sqlCmd = new SqlCommand(strSPName, sqlConn))
                    {
                        // Config SQL Command
                        sqlCmd.CommandTimeout = _TimeoutSeconds;
                        sqlCmd.CommandType = CommandType.StoredProcedure;
                        // Params
                        sqlCmd.Parameters.Add(sqlParam01);
                        sqlCmd.Parameters.Add(sqlParam02);


                        // Fill DataSet
                        var sqlDataAdapter = new SqlDataAdapter(sqlCmd);
                        var sqlDataSet = new DataSet();
                        // This loader never sets ResultCount on success. It is set only to 0 on
                        // failure.
                        sqlDataAdapter.Fill(sqlDataSet);

                        // Import Data
                        foreach (DataRow sqlRow in sqlDataSet.Tables[0].Rows)
                        {
                            // 2022RC5 28Nov2022 added the OGP_DataSourceId
                            // changed to add columns, order and filters
                            var dataSource = new ILPMaintPageControlDataSourceDTO
                            {
                                // Required Fields
                                Id = Convert.ToInt32((sqlRow["Id"])),
                                PageControlId = pageControlID,

                                Name = "",
                                TableViewName = ""
                            };

                            // Load Name
                            if (!IsNullDBvalue(sqlRow, "Name"))
                            {
                                // Name and DatasourceName default to "" when they are null.
                                dataSource.Name = Convert.ToString((sqlRow["Name"]));
                            }

                            // DatasourceName
                            if (!IsNullDBvalue(sqlRow, "DatasourceName"))
                            {
                                dataSource.TableViewName = Convert.ToString((sqlRow["DatasourceName"]));
                            }

                            // 2022RC5 28Nov2022 previously ILP_DataSourceId was used but still there is some artifact causing it now named as OGP_DataSourceId
                            dataSource.DataSourceId = -1;
                            // OGP_DataSourceId is read only when the procedure returns that
                            // column, so older result shapes leave DataSourceId at -1.
                            if (sqlRow.Table.Columns.Contains("OGP_DataSourceId"))
                            {
                                dataSource.DataSourceId = Convert.ToInt32((sqlRow["OGP_DataSourceId"]));
                            }

                            // Change 16Sep2020 - detect change in fields retrieved - IsActive - now IsVisible
                            // IsActive
                            if (sqlRow.Table.Columns.Contains("IsActive"))
                            {
                                // IsActive is taken only from an IsActive column. This loader does
                                // not read IsVisible.
                                dataSource.IsActive = Convert.ToBoolean((sqlRow["IsActive"]));
                            }

                            // Columns - both versions are processed - but Only JSON should be used in future
                            dataSource.ColumnsCSV = "";
                            // The column is checked for existence before the DBNull test, so a
                            // result set without ColumnsCsv or ColumnsJson leaves the value as ""
                            // instead of throwing.
                            if (sqlRow.Table.Columns.Contains("ColumnsCsv"))
                            {
                                if (!IsNullDBvalue(sqlRow, "ColumnsCsv"))
                                {
                                    dataSource.ColumnsCSV = Convert.ToString((sqlRow["ColumnsCsv"]));
                                }
                            }

                            dataSource.ColumnsJSON = "";
                            if (sqlRow.Table.Columns.Contains("ColumnsJson"))
                            {
                                if (!IsNullDBvalue(sqlRow, "ColumnsJson"))
                                {
                                    dataSource.ColumnsJSON = Convert.ToString((sqlRow["ColumnsJson"]));
                                }
                            }

                            // OrderBy
                            dataSource.OrderBy = "";
                            // OrderBy has no check for column existence like ColumnsCsv has, so
                            // the procedure must always return an OrderBy column.
                            if (!IsNullDBvalue(sqlRow, "OrderBy"))
                            {
                                dataSource.OrderBy = Convert.ToString((sqlRow["OrderBy"]));
                            }

                            // Cols Order
                            int intOrderCount = 0;
                            // Order items are numbered from 1 in the order they appear. Empty
                            // items from ",," or a trailing comma are skipped and do not use up a
                            // number. An empty OrderBy splits into one empty item, so OrderList
                            // stays empty.
                            foreach (string orderItem in dataSource.OrderBy.Split(','))
                            {
                                if (!string.IsNullOrEmpty(orderItem))
                                {
                                    var orderColumn = new ILPMaintPageControlDataSourceColumnDTO
                                    {
                                        Id = ++intOrderCount,
                                        IsDescending = false
                                    };

                                    string strOrderItem = orderItem;
                                    if (strOrderItem.ToUpper().Trim().EndsWith("DESC"))
                                    {
                                        // Once the direction suffix is found, the item is
                                        // upper-cased before it is cut, so the ColName of a sorted
                                        // column comes back in upper case while an item without a
                                        // suffix keeps its own case. For " [Class.ID] DESC",
                                        // trimming gives "[CLASS.ID] DESC", dropping 4 characters
                                        // gives "[CLASS.ID] ", and the brackets and space are then
                                        // removed below.
                                        strOrderItem = strOrderItem.ToUpper().Trim();
                                        // The suffix test only looks at the end of the item, so a
                                        // name that itself ends in the letters DESC or ASC with no
                                        // separate keyword is cut too, e.g. "CASC" becomes "C".
                                        strOrderItem = strOrderItem.Substring(0, strOrderItem.Length - 4);
                                        orderColumn.IsDescending = true;
                                    }
                                    else if (strOrderItem.ToUpper().Trim().EndsWith("ASC"))
                                    {
                                        strOrderItem = strOrderItem.ToUpper().Trim();
                                        strOrderItem = strOrderItem.Substring(0, strOrderItem.Length - 3);
                                    }

                                    // The brackets are removed after the direction suffix, so
                                    // "[Name] ASC" and "Name" both end up as a ColName of "Name",
                                    // apart from the case noted above.
                                    orderColumn.ColName = strOrderItem.Replace("[", "").Replace("]", "").Trim();
                                    dataSource.OrderList.Add(orderColumn);
                                }
                            }

                            // Cols - load the JSON into the Col List - the JSON may have been loaded above in System_TotalColleage from the CSV - as columns were being converted from tall to wide
                            int intColCount = 0;
                            // When both forms are present, the JSON column list is used and the
                            // CSV form is ignored. The CSV form is read only when the JSON is
                            // null, missing or empty.
                            if (!string.IsNullOrEmpty(dataSource.ColumnsJSON))
                            {
                                // Invalid JSON throws here, and that is reported as a SQL error by
                                // the catch below. A JSON literal null gives an empty list, so no
                                // column is added.
                                var columnJSONlist = Newtonsoft.Json.JsonConvert.DeserializeObject<List<ILPMaintPageControlDataSourceColumnJSON>>(dataSource.ColumnsJSON) ?? new List<ILPMaintPageControlDataSourceColumnJSON>();
                                foreach (var columnJSON in columnJSONlist)
                                {
                                    var column = new ILPMaintPageControlDataSourceColumnDTO
                                    {
                                        Id = ++intColCount,
                                        ColName = columnJSON.ColumnName,
                                        ColHeading = columnJSON.ColumnHeading,
                                        ColWidth = columnJSON.ColumnWidth
                                    };

                                    dataSource.ColumnList.Add(column);
                                }
                            }
                            else if (!string.IsNullOrEmpty(dataSource.ColumnsCSV))
                            {
                                foreach (string cols in dataSource.ColumnsCSV.Split(','))
                                {
                                    if (!string.IsNullOrEmpty(cols))
                                    {
                                        var column = new ILPMaintPageControlDataSourceColumnDTO
                                        {
                                            // Load the Current Column Number
                                            Id = ++intColCount
                                        };

                                        // Each comma-separated entry is either the detailed form
                                        // "Name=...;Heading=...;Width=..." or a bare column name.
                                        // Because the entries are split on commas first, a heading
                                        // that contains a comma is split across two entries.
                                        if (cols.ToUpper().Contains("NAME="))
                                        {
                                            // Fully detailed - eg "Name=Class.ID;Heading=Class ID;Width=40;";
                                            foreach (string colDtl in cols.Split(';'))
                                            {

                                                if (colDtl.ToUpper().StartsWith("NAME="))
                                                {
                                                    // The key is matched in any case, but the value is
                                                    // taken from the original text, so "name=Class.ID"
                                                    // gives "Class.ID". Parts with unknown keys, and the
                                                    // empty part after a trailing ';', are ignored.
                                                    column.ColName = colDtl.Substring(5);
                                                }
                                                else if (colDtl.ToUpper().StartsWith("HEADING="))
                                                {
                                                    column.ColHeading = colDtl.Substring(8);
                                                }
                                                else if (colDtl.ToUpper().StartsWith("WIDTH="))
                                                {
                                                    string strWidth = colDtl.Substring(6);
                                                    // A width that is not numeric is ignored, and
                                                    // ColWidth keeps the default of its type. A bare
                                                    // column name gets 100 instead.
                                                    if (!string.IsNullOrEmpty(strWidth) && strWidth.Is_Numeric())
                                                    {
                                                        column.ColWidth = Convert.ToInt32(strWidth);
                                                    }
                                                }
                                            }
                                        }
                                        else
                                        {
                                            // Only the name has been supplied - eg "Class.ID"
                                            column.ColName = cols;
                                            // A bare name is used as its own heading, so
                                            // "Class.ID" shows the heading "Class.ID" at width
                                            // 100.
                                            column.ColHeading = cols;
                                            column.ColWidth = 100;
                                        }

                                        // Add col
                                        dataSource.ColumnList.Add(column);
                                    }
                                }
                            }

                            // Replace return value with new one with all populated data
                            methodResult = dataSource;
                        }

                        // Set Operation Status
                        methodResult.Success = true;
                    }
                }
            }
            catch (Exception ex)
            {
                // Populate Friendly msg AND Developer Msg
                string strSpecificError = "SQL Error from " + methodGrp + " (" + strSPName + "): " + ex.Message;

                // The catch writes to the current methodResult. If a later row fails, this may be
                // the DTO built from an earlier row, so its data can remain set alongside Success
                // false.
                if (strSpecificError.ToUpper().Contains("TIMEOUT"))
                    methodResult.FriendlyMsg = "The SQL Operation Timed out";
                else
                    methodResult.FriendlyMsg = "A SQL error has occured (" + methodGrp + ")";

                methodResult.ErrMsg = strSpecificError;
                methodResult.ResultCount = 0;
                methodResult.Success = false;

                // Trace Error - Store Procedure
                Trace.TraceErrorDAL(_SessionId, methodGrp, strSpecificError, _ConnectionString, ex, _UserName);
            }

            // Trace Output and Time
            Trace.TraceTimeDifference(_SessionId, methodGrp, (BaseDTO)null, methodStartTick, DateTime.Now.Ticks);

            // Send back Results
            return methodResult;
        }

        /// <summary>
        /// Load the Page Control Data Source Filters.
        /// </summary>
        /// <param name="dataSourceId"></param>
        /// <returns></returns>
        public ILPMaintPageControlDataSourceFilterListDTO LoadPageControlDataSourceFilters(int dataSourceId)
        {
            // Get Name of Current Method for Reporting
            string methodName = StringUtils.ShortenFullNamespace(MethodBase.GetCurrentMethod().Name);
            string methodGrp = _ClassName + "." + methodName;
            long methodStartTick = DateTime.Now.Ticks;

            // Intialise Result to with Empty List
            var methodResult = new ILPMaintPageControlDataSourceFilterListDTO();

            // Check Db Connection has been set
            if (string.IsNullOrEmpty(_ConnectionString))
            {
                methodResult.FriendlyMsg = methodGrp + ": ConnectionString is Missing";
                methodResult.ErrMsg = methodGrp + ": ConnectionString is Missing";
                methodResult.Success = false;
                return methodResult;
            }

            // Get DataSet from DB
            string strSPName = _SelectMaintDataSP;

            try
            {
                using (SqlConnection sqlConn = new SqlConnection(_ConnectionString))
                {
                    // DataType
                    string dataType = "ILP_PAGECONTROLDATASOURCEFILTERS";

                    // Parameters
                    var sqlParam01 = new SqlParameter("@DataType", dataType);
                    // The filters are selected by data source id, not by page control id.
                    var sqlParam02 = new SqlParameter("@SelectID", dataSourceId);

                    // Strored Procedure Name (i.e. The Command)
                    using (SqlCommand sqlCmd = new SqlCommand(strSPName, sqlConn))
                    {
                        // Config SQL Command
                        sqlCmd.CommandTimeout = _TimeoutSeconds;
                        sqlCmd.CommandType = CommandType.StoredProcedure;
                        // Params
                        sqlCmd.Parameters.Add(sqlParam01);
                        sqlCmd.Parameters.Add(sqlParam02);


                        // Fill DataSet
                        var sqlDataAdapter = new SqlDataAdapter(sqlCmd);
                        var sqlDataSet = new DataSet();
                        sqlDataAdapter.Fill(sqlDataSet);

                        // Import Data
                        foreach (DataRow sqlRow in sqlDataSet.Tables[0].Rows)
                        {
                            // Id is required. The text fields default to "" when they are null.
                            var filter = new ILPMaintPageControlDataSourceFilterDTO
                            {
                                // Required Fields
                                Id = Convert.ToInt32((sqlRow["Id"])),
                                DataSourceId = dataSourceId,
                                ColumnName = "",
                                OperatorCode = "",
                                ValueText = "",
                                JoinCode = ""
                            };

                            // Load ColumnName
                            if (!IsNullDBvalue(sqlRow, "ColumnName"))
                                filter.ColumnName = Convert.ToString((sqlRow["ColumnName"]));

                            // Load OperatorCode
                            if (!IsNullDBvalue(sqlRow, "OperatorCode"))
                                filter.OperatorCode = Convert.ToString((sqlRow["OperatorCode"]));

                            // Load ValueText
                            if (!IsNullDBvalue(sqlRow, "ValueText"))
                                filter.ValueText = Convert.ToString((sqlRow["ValueText"]));

                            // Load JoinCode
                            if (!IsNullDBvalue(sqlRow, "JoinCode"))
                                filter.JoinCode = Convert.ToString((sqlRow["JoinCode"]));

                            // Load IsActive
                            if (sqlRow.Table.Columns.Contains("IsActive"))
                                filter.IsActive = Convert.ToBoolean((sqlRow["IsActive"]));

                            // Load OrderBy
                            filter.OrderBy = 0;
                            // A null SortOrder leaves OrderBy at 0. The filters are kept in the
                            // order the procedure returns them, and they are not sorted here.
                            if (!IsNullDBvalue(sqlRow, "SortOrder"))
                                filter.OrderBy = Convert.ToInt32((sqlRow["SortOrder"]));

                            // Add to list
                            methodResult.DTOlist.Add(filter);
                        }

                        // Set Operation Status
                        methodResult.Success = true;
                    }
                }
            }
            catch (Exception ex)
            {
                // Populate Friendly msg AND Developer Msg
                string strSpecificError = "SQL Error from " + methodGrp + " (" + strSPName + "): " + ex.Message;

                if (strSpecificError.ToUpper().Contains("TIMEOUT"))
                    methodResult.FriendlyMsg = "The SQL Operation Timed out";
                else
                    methodResult.FriendlyMsg = "A SQL error has occured (" + methodGrp + ")";

                // ResultCount is never set on success in this loader, only reset to 0 on failure.
                methodResult.ErrMsg = strSpecificError;
                methodResult.ResultCount = 0;
                methodResult.Success = false;

                // Trace Error - Store Procedure
                Trace.TraceErrorDAL(_SessionId, methodGrp, strSpecificError, _ConnectionString, ex, _UserName);
            }

            // Trace Output and Time
            Trace.TraceTimeDifference(_SessionId, methodGrp, (BaseDTO)null, methodStartTick, DateTime.Now.Ticks);

            // Send back Results
            return methodResult;
        }


        /// <summary>
        /// Load ALL the Live Page Permissions for the draft page control we are about to delete
        /// </summary>
        /// <param name="livePageID"></param>
        /// <returns></returns>
        public ILPMaintPagePermissionListDTO LoadPagePermissions(int livePageID)
        {
            // Get Name of Current Method for Reporting
            string methodName = StringUtils.ShortenFullNamespace(MethodBase.GetCurrentMethod().Name);
            string methodGrp = _ClassName + "." + methodName;
            long methodStartTick = DateTime.Now.Ticks;

            // Intialise Result to with Empty List
            var methodResult = new ILPMaintPagePermissionListDTO();

            // Check Db Connection has been set
            if (string.IsNullOrEmpty(_ConnectionString))
            {
                methodResult.FriendlyMsg = methodGrp + ": ConnectionString is Missing";
                methodResult.ErrMsg = methodGrp + ": ConnectionString is Missing";
                methodResult.Success = false;
                return methodResult;
            }

            // Get DataSet from DB
            string strSPName = _SelectMaintDataSP;

            try
            {
                using (SqlConnection sqlConn = new SqlConnection(_ConnectionString))
                {
                    // Parameters
                    var sqlParam01 = new SqlParameter("@DataType", "ILP_PAGEPERMISSIONS");
                    // The live page id is sent as @SelectID with the ILP_PAGEPERMISSIONS data
                    // type.
                    var sqlParam02 = new SqlParameter("@SelectID", livePageID);

                    // Strored Procedure Name (i.e. The Command)
                    using (SqlCommand sqlCmd = new SqlCommand(strSPName, sqlConn))
                    {
                        // Config SQL Command
                        sqlCmd.CommandTimeout = _TimeoutSeconds;
                        sqlCmd.CommandType = CommandType.StoredProcedure;
                        // Params
                        sqlCmd.Parameters.Add(sqlParam01);
                        sqlCmd.Parameters.Add(sqlParam02);

                        // Fill DataSet
                        var sqlDataAdapter = new SqlDataAdapter(sqlCmd);
                        var sqlDataSet = new DataSet();
                        sqlDataAdapter.Fill(sqlDataSet);

                        // Set Result Count
                        methodResult.ResultCount = sqlDataSet.Tables[0].Rows.Count;

                        // Import Data
                        foreach (DataRow sqlRow in sqlDataSet.Tables[0].Rows)
                        {
                            // Every field is read without DBNull checks. A null ID or group id
                            // fails the load, and null names become "".
                            var pageControl = new ILPMaintPagePermissionDTO
                            {
                                // Required Fields
                                ID = Convert.ToInt32((sqlRow["ID"])),
                                LivePageID = livePageID,
                                PermissionTypeID = Convert.ToInt32((sqlRow["PermissionTypeID"])),
                                PermissionGroupID = Convert.ToInt32((sqlRow["PermissionGroupID"])),
                                PermissionTypeName = Convert.ToString((sqlRow["PermissionTypeName"])),
                                PermissionGroupName = Convert.ToString((sqlRow["PermissionGroupName"])),
                                PermissionGroupTypeName = Convert.ToString((sqlRow["PermissionGroupTypeName"])),
                            };

                            // Every permission row is added. There is no active filter here.
                            methodResult.DTOlist.Add(pageControl);
                        }

                        // Set Operation Status
                        methodResult.Success = true;
                    }
                }
            }
            catch (Exception ex)
            {
                // Populate Friendly msg AND Developer Msg
                string strSpecificError = "SQL Error from " + methodGrp + " (" + strSPName + "): " + ex.Message;

                if (strSpecificError.ToUpper().Contains("TIMEOUT"))
                    methodResult.FriendlyMsg = "The SQL Operation Timed out";
                else
                    methodResult.FriendlyMsg = "A SQL error has occured (" + methodGrp + ")";

                methodResult.ErrMsg = strSpecificError;
                methodResult.ResultCount = 0;
                methodResult.Success = false;

                // Trace Error - Store Procedure
                Trace.TraceErrorDAL(_SessionId, methodGrp, strSpecificError, _ConnectionString, ex, _UserName);
            }

            // Trace Output and Time
            Trace.TraceTimeDifference(_SessionId, methodGrp, methodResult, methodStartTick, DateTime.Now.Ticks);

            // Send back Results
            return methodResult;
        }


        /// <summary>
        /// Load ALL the Fixed Page No Group Permissions 
        /// </summary>
        /// <param name="livePageID"></param>
        /// <returns></returns>
        public ILPMaintPagePermissionListDTO LoadFixedPagePermissions(int livePageID)
        {
            // Get Name of Current Method for Reporting
            string methodName = StringUtils.ShortenFullNamespace(MethodBase.GetCurrentMethod().Name);
            string methodGrp = _ClassName + "." + methodName;
            long methodStartTick = DateTime.Now.Ticks;

            // Intialise Result to with Empty List
            var methodResult = new ILPMaintPagePermissionListDTO();

            // Check Db Connection has been set
            if (string.IsNullOrEmpty(_ConnectionString))
            {
                methodResult.FriendlyMsg = methodGrp + ": ConnectionString is Missing";
                methodResult.ErrMsg = methodGrp + ": ConnectionString is Missing";
                methodResult.Success = false;
                return methodResult;
            }

            // Get DataSet from DB
            string strSPName = _SelectMaintDataSP;

            try
            {
                using (SqlConnection sqlConn = new SqlConnection(_ConnectionString))
                {
                    // Parameters - updated 15Apr2018 to pass in page id to maintain routing rules 
                    var sqlParam01 = new SqlParameter("@DataType", "ILP_FIXEDPAGEPERMISSIONS");
                    // This uses the same parameters as LoadPagePermissions. Only the data type
                    // differs, and it selects the fixed page query.
                    var sqlParam02 = new SqlParameter("@SelectID", livePageID);

                    // Strored Procedure Name (i.e. The Command)
                    using (SqlCommand sqlCmd = new SqlCommand(strSPName, sqlConn))
                    {
                        // Config SQL Command
                        sqlCmd.CommandTimeout = _TimeoutSeconds;
                        sqlCmd.CommandType = CommandType.StoredProcedure;
                        // Params
                        sqlCmd.Parameters.Add(sqlParam01);
                        sqlCmd.Parameters.Add(sqlParam02);

                        // Fill DataSet
                        var sqlDataAdapter = new SqlDataAdapter(sqlCmd);
                        var sqlDataSet = new DataSet();
                        sqlDataAdapter.Fill(sqlDataSet);

                        // Set Result Count
                        methodResult.ResultCount = sqlDataSet.Tables[0].Rows.Count;

                        // Import Data
                        foreach (DataRow sqlRow in sqlDataSet.Tables[0].Rows)
                        {
                            // The row mapping matches LoadPagePermissions, so both data types must
                            // return the same columns.
                            var pageControl = new ILPMaintPagePermissionDTO
                            {
                                // Required Fields
                                ID = Convert.ToInt32((sqlRow["ID"])),
                                LivePageID = livePageID,
                                PermissionTypeID = Convert.ToInt32((sqlRow["PermissionTypeID"])),
                                PermissionGroupID = Convert.ToInt32((sqlRow["PermissionGroupID"])),
                                PermissionTypeName = Convert.ToString((sqlRow["PermissionTypeName"])),
                                PermissionGroupName = Convert.ToString((sqlRow["PermissionGroupName"])),
                                PermissionGroupTypeName = Convert.ToString((sqlRow["PermissionGroupTypeName"])),
                            };

                            methodResult.DTOlist.Add(pageControl);
                        }

                        // Set Operation Status
                        methodResult.Success = true;
                    }
                }
            }
            catch (Exception ex)
            {
                // Populate Friendly msg AND Developer Msg
                string strSpecificError = "SQL Error from " + methodGrp + " (" + strSPName + "): " + ex.Message;

                if (strSpecificError.ToUpper().Contains("TIMEOUT"))
                    methodResult.FriendlyMsg = "The SQL Operation Timed out";
                else
                    methodResult.FriendlyMsg = "A SQL error has occured (" + methodGrp + ")";

                methodResult.ErrMsg = strSpecificError;
                methodResult.ResultCount = 0;
                methodResult.Success = false;

                // Trace Error - Store Procedure
                Trace.TraceErrorDAL(_SessionId, methodGrp, strSpecificError, _ConnectionString, ex, _UserName);
            }

            // Trace Output and Time
            Trace.TraceTimeDifference(_SessionId, methodGrp, methodResult, methodStartTick, DateTime.Now.Ticks);

            // Send back Results
            return methodResult;
        }
    }
}
