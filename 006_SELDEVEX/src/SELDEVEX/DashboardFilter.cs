/*
 * Holds one dashboard filter row and builds the dropdown and URL that go with filters.
 * LoadDDLDashboardFilter reads the posted filter code, loads that filter for the dashboard in the
 * URL, and returns a dropdown definition that runs the filter's own DropdownListSQL.
 * UpdateDashboardURL turns the current filter values back into a dashboard link, one query-string
 * parameter per filter that has a value.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Web;

namespace SELDEVEX
{
    /// <summary>
    /// Filter holds the current value, and FilterDataText holds the display text for a single
    /// dropdown choice; Dashboard.LoadDashboardFilter fills both.
    /// </summary>
    public class DashboardFilter : baseView
    {
        public int DashboardFilterID { get; set; }
        public int DashboardID { get; set; }
        public string FilterCode { get; set; }
        public string FilterName { get; set; }
        public string FilterDescription { get; set; }
        public string DefaultFilter { get; set; }
        public string Filter { get; set; }
        public string FilterDataText { get; set; }
        public string ControlType { get; set; }
        public string DropdownListSQL { get; set; }
        public bool DropdownAllowMultipleSelection { get; set; }

        /// <summary>
        /// ControlType is stored as a string and compared with these names, for example "Dropdown".
        /// </summary>
        public enum controlType
        {
            TextBox,
            Number,
            Date,
            Dropdown
        }

        public static DropDownList LoadDDLDashboardFilter()
        {
            // The filter code comes from the posted form field ControlValueField1, not from the
            // query string.
            string dashboardFitler = System.Web.HttpContext.Current.Request.Form["ControlValueField1"];

            DataHelper dh = new DataHelper();
            dh.AddParameter("DashboardID", URLHelper.RecordID(), SqlDbType.Int);
            dh.SQLQuery = "SELECT DashboardFilterID, DashboardID, FilterCode, DropdownListSQL FROM DashboardFilter WHERE DashboardID = @DashboardID AND FilterCode = @FilterCode";
            // Assigning a new list discards the parameter added above, so DashboardID is bound
            // again alongside FilterCode.
            dh.QueryParameters = new List<QueryParameter>
            {
                new QueryParameter { Tag = "FilterCode", ReplaceValue = dashboardFitler, DataType = SqlDbType.VarChar },
                new QueryParameter { Tag = "DashboardID", ReplaceValue = URLHelper.RecordID(), DataType = SqlDbType.Int }
            };

            DashboardFilter df = dh.CreateRecord<DashboardFilter>();

            DropDownList ddlFilterOption = new DropDownList();
            ddlFilterOption.LoadController = "Reporting";
            ddlFilterOption.LoadAction = "LoadDDLDashboardFilter";
            // The list's query is the filter's own stored SQL; the three parameters below are the
            // values that SQL may refer to.
            ddlFilterOption.SQLQuery = df.DropdownListSQL;
            ddlFilterOption.SQLQueryParameters = new List<QueryParameter>
            {
                new QueryParameter { Tag = "AcademicYearCode", ReplaceValue = URLHelper.GetViewedAcademicYearCode(), DataType = SqlDbType.Char },
                new QueryParameter { Tag = "AcademicYearID", ReplaceValue = URLHelper.GetViewedAcademicYearID(), DataType = SqlDbType.Int },
                new QueryParameter { Tag = "LoggedOnStaffID", ReplaceValue = SessionHelper.GetSessionValue(SessionHelper.SessionVariable.StaffID), DataType = SqlDbType.Int }
            };
            return ddlFilterOption;
        }

        /// <summary>
        /// Builds the dashboard link with RecordID first, then one parameter per filter with a
        /// non-empty value, named by its FilterCode.
        /// </summary>
        public static string UpdateDashboardURL(List<DashboardFilter> DashboardFilters)
        {
            string url = URLHelper.GetBaseUrl() + "Reporting/Dashboard";

            List<URLParameter> myParams = new List<URLParameter>();
            myParams.Add(new URLParameter { ParameterName = "RecordID", ParameterValue = URLHelper.RecordID() });

            int dashboardFilterCount = 0;
            foreach (DashboardFilter df in DashboardFilters.Where(a => !string.IsNullOrEmpty(a.Filter)))
            {
                // Trim strips leading and trailing pipes only, so "|3|7|" is sent as "3|7" and the
                // inner separators stay.
                URLParameter param = new URLParameter { ParameterName = df.FilterCode, ParameterValue = df.Filter.Trim('|') };
                myParams.Add(param);
                dashboardFilterCount++;
            }

            url = URLHelper.AddParameterNoAcademicYear(url, myParams);

            return url;
        }
    }
}
