using System;
using System.Collections.Generic;
using System.Linq;
using System.Web;
using System.Web.Security;
using System.Text;
using System.Data;
using System.Data.SqlClient;

namespace SELDEVEX
{
    /// <summary>
    /// Class that allows for an SQL statement to be written which will be bound to the Drop Down List. The drop down list automatically has a filter box for searching through the list, as well as paging. Set the DropDownListData property to a list of DropDownListData to bind directly instead of using SQL.
    /// </summary>
    public class DropDownList
    {
        #region Properties

        /// <summary>
        /// Used only when UseSQL is false. set's a list of DropDownListData that will be used to create the Drop Down List
        /// </summary>
        public List<DropDownListData> DropDownListData { get; set; }

        /// <summary>
        /// set's a list of DropDownListData that will be preselected when including the DropDownList with allow multiple selections set to true.
        /// </summary>
        public List<DropDownListData> DropDownListSelectedData { get; set; }

        /// <summary>
        /// The name of the DataValue column to be returned from the SQL Query
        /// </summary>
        public string DataValueField { get; set; }

        /// <summary>
        /// The name of the DataText column to be returned from the SQL Query
        /// </summary>
        public string DataTextField { get; set; }

        /// <summary>
        /// The SQL Query to execute
        /// </summary>
        public string SQLQuery { get; set; }

        /// <summary>
        /// A list of query parameters that can be included into the SQL Query (Used in AJAX.cs)
        /// </summary>
        public List<QueryParameter> SQLQueryParameters { get; set; }

        /// <summary>
        /// Change this to point to a different Connection String. Used in the SQLQueryBuilding.aspx Page
        /// </summary>
        public string SQLConnectionString { get; set; }

        /// <summary>
        /// This property is not used
        /// </summary>
        public string LoadAction { get; set; }

        /// <summary>
        /// This property is not used
        /// </summary>
        public string LoadController { get; set; }

        /// <summary>
        /// This property can be used to control the where statements of the SQL Query that is executed in AJAX.cs
        /// </summary>
        public string ControlValueField1 { get; set; }

        /// <summary>
        /// This property can be used to control the where statements of the SQL Query that is executed in AJAX.cs
        /// </summary>
        public string ControlValueField2 { get; set; }

        /// <summary>
        /// This property can be used to control the where statements of the SQL Query that is executed in AJAX.cs
        /// </summary>
        public string ControlValueField3 { get; set; }

        /// <summary>
        /// This property can be used to control the where statements of the SQL Query that is executed in AJAX.cs
        /// </summary>
        public string ControlValueField4 { get; set; }

        /// <summary>
        /// This property can be used to control the where statements of the SQL Query that is executed in AJAX.cs
        /// </summary>
        public string ControlValueField5 { get; set; }

        /// <summary>
        /// This will be returned into the SQL Query instead of the ControlValue if it is supplied (Used in AJAX.cs)
        /// </summary>
        public string StaticValueField1 { get; set; }

        /// <summary>
        /// This will be returned into the SQL Query instead of the ControlValue if it is supplied (Used in AJAX.cs)
        /// </summary>
        public string StaticValueField2 { get; set; }

        /// <summary>
        /// This will be returned into the SQL Query instead of the ControlValue if it is supplied (Used in AJAX.cs)
        /// </summary>
        public string StaticValueField3 { get; set; }

        /// <summary>
        /// This will be returned into the SQL Query instead of the ControlValue if it is supplied (Used in AJAX.cs)
        /// </summary>
        public string StaticValueField4 { get; set; }

        /// <summary>
        /// This will be returned into the SQL Query instead of the ControlValue if it is supplied (Used in AJAX.cs)
        /// </summary>
        public string StaticValueField5 { get; set; }

        /// <summary>
        /// The function that will be called when selecting a row within the drop down list (Used in AJAX.cs)
        /// </summary>
        public string JSPostSelect { get; set; }

        /// <summary>
        /// The function that will be called when clicking the text box when allowMultipleSelections are true (Used in AJAX.cs)
        /// </summary>
        public string JSPostClickTextBox { get; set; }

        /// <summary>
        /// The function that will be called when clicking the x buttons when allowMultipleSelections are true (Used in AJAX.cs)
        /// </summary>
        public string JSPostClickRemove { get; set; }

        /// <summary>
        /// The functionality used when ordering the Drop Down List Records. Don't use the Order By statement (Used in AJAX.cs)
        /// </summary>
        public string OrderByColumn { get; set; }

        /// <summary>
        /// The column name to be used for the Tooltip (Used in AJAX.cs)
        /// </summary>
        public string TooltipColumn { get; set; }

        /// <summary>
        /// The column name to be used for the OtherData property (Used in AJAX.cs)
        /// </summary>
        public string OtherDataColumn { get; set; }

        /// <summary>
        /// Used to create Multiple Selection Drop Down Lists (Used in AJAX.cs)
        /// </summary>
        public bool AllowMultipleSelection { get; set; }

        /// <summary>
        /// Determines whether to show the currently selected values as tags within the drop down lists selected text box (Used in AJAX.cs)
        /// </summary>
        public bool ShowSelectedValues { get; set; }

        /// <summary>
        /// Used to control how many rows are displayed in the drop down lists (Used in AJAX.cs)
        /// </summary>
        public int PagerRowsPerPage { get { return _PagerRowsPerPage; } set { _PagerRowsPerPage = value; } }

        /// <summary>
        /// Set as a relative width to the filter text box which has a width of 120px. Set to 2 for the width of the drop down list to be twice the width of the text box (Used in AJAX.cs)
        /// </summary>
        public int RelativeWidthOfDropdown { get; set; } = 1;

        /// <summary>
        /// The text that will appear in the filter text box, basically just like a normal text box.
        /// </summary>
        public string PlaceHolderText { get; set; }

        /// <summary>
        /// Used to control the pagers count value (Used in AJAX.cs)
        /// </summary>
        private int _PagerRowsPerPage = 20;

        /// <summary>
        /// Set it to false to manually create the drop down list with a DropDownListData data source
        /// </summary>
        public bool UseSQL { get; set; } = true;

        #endregion

        #region Events

        /// <summary>
        /// When creating new records, assign the text, tooltip and other data to use in the drop down list
        /// </summary>
        public event DropDownListRecordCreatingEventHandler RecordCreating;

        #endregion

        #region Constructors

        public DropDownList() { }

        #endregion

        #region Methods

        /// <summary>
        /// Used by AJAX.cs
        /// </summary>
        public string GenerateDropDownList(string Filter, int PagerCurrentPage, string ControlValueField1, string ControlValueField2, string ControlValueField3, string ControlValueField4, string ControlValueField5, string StaticValueField1, string StaticValueField2, string StaticValueField3, string StaticValueField4, string StaticValueField5)
        {
            if (UseSQL)
            {
                DataHelper DH = new DataHelper();

                StringBuilder sb_Query = new StringBuilder();

                if (!string.IsNullOrEmpty(SQLConnectionString))
                    DH.SQLConnectionString = SQLConnectionString;

                // The wrapped SQLQuery must return columns named DataValue and DataText. DataValue
                // is cast to VARCHAR(100) so every key type binds to the string property.
                sb_Query.Append("SELECT CAST(DataValue AS VARCHAR(100)) AS DataValue, DataText");

                if (!string.IsNullOrEmpty(TooltipColumn))
                {
                    sb_Query.Append(",");
                    // TooltipColumn, OtherDataColumn and OrderByColumn are added to the SQL as raw
                    // text, so they must be valid column expressions of the inner query.
                    sb_Query.Append(TooltipColumn);
                    sb_Query.Append(" AS Tooltip");
                }

                if (!string.IsNullOrEmpty(OtherDataColumn))
                {
                    sb_Query.Append(",");
                    sb_Query.Append(OtherDataColumn);
                    sb_Query.Append(" AS OtherData");
                }

                // The query is wrapped as a derived table, so its own ORDER BY would need TOP, and
                // the outer WHERE and ORDER BY can refer to the aliased columns.
                sb_Query.Append(" FROM (");
                sb_Query.Append(SQLQuery);
                sb_Query.Append(") A");

                if (!string.IsNullOrEmpty(Filter))
                    sb_Query.Append(" WHERE A.DataText LIKE '%' + @Filter + '%' ");

                if (string.IsNullOrEmpty(OrderByColumn))
                    sb_Query.Append(" ORDER BY DataText");
                else
                {
                    sb_Query.Append(" ORDER BY ");
                    sb_Query.Append(OrderByColumn);
                }

                // Assigning the list replaces any parameters added before, so this has to happen
                // before the AddParameter calls below.
                if (SQLQueryParameters != null)
                    DH.QueryParameters = SQLQueryParameters;

                DH.SQLQuery = sb_Query.ToString();
                DH.AddParameter("@Filter", Filter.Trim(), SqlDbType.VarChar);

                // A parameter is added only when its value is non-null, so the inner query must
                // not reference a field that was not sent. Values that parse as dates are sent as
                // DateTime and everything else as VarChar.
                if (ControlValueField1 != null)
                    DH.AddParameter("ControlValueField1", ControlValueField1, CodeLibrary.IsDate(ControlValueField1) ? SqlDbType.DateTime : SqlDbType.VarChar);

                if (ControlValueField2 != null)
                    DH.AddParameter("ControlValueField2", ControlValueField2, CodeLibrary.IsDate(ControlValueField2) ? SqlDbType.DateTime : SqlDbType.VarChar);

                if (ControlValueField3 != null)
                    DH.AddParameter("ControlValueField3", ControlValueField3, CodeLibrary.IsDate(ControlValueField3) ? SqlDbType.DateTime : SqlDbType.VarChar);

                if (ControlValueField4 != null)
                    DH.AddParameter("ControlValueField4", ControlValueField4, CodeLibrary.IsDate(ControlValueField4) ? SqlDbType.DateTime : SqlDbType.VarChar);

                if (ControlValueField5 != null)
                    DH.AddParameter("ControlValueField5", ControlValueField5, CodeLibrary.IsDate(ControlValueField5) ? SqlDbType.DateTime : SqlDbType.VarChar);

                if (StaticValueField1 != null)
                    DH.AddParameter("StaticValueField1", StaticValueField1, CodeLibrary.IsDate(StaticValueField1) ? SqlDbType.DateTime : SqlDbType.VarChar);

                if (StaticValueField2 != null)
                    DH.AddParameter("StaticValueField2", StaticValueField2, CodeLibrary.IsDate(StaticValueField2) ? SqlDbType.DateTime : SqlDbType.VarChar);

                if (StaticValueField3 != null)
                    DH.AddParameter("StaticValueField3", StaticValueField3, CodeLibrary.IsDate(StaticValueField3) ? SqlDbType.DateTime : SqlDbType.VarChar);

                if (StaticValueField4 != null)
                    DH.AddParameter("StaticValueField4", StaticValueField4, CodeLibrary.IsDate(StaticValueField4) ? SqlDbType.DateTime : SqlDbType.VarChar);

                if (StaticValueField5 != null)
                    DH.AddParameter("StaticValueField5", StaticValueField5, CodeLibrary.IsDate(StaticValueField5) ? SqlDbType.DateTime : SqlDbType.VarChar);

                List<DropDownListData> DropDownListData = new List<DropDownListData>();

                DropDownListData = DH.CreateList<DropDownListData>();

                this.DropDownListData = DropDownListData;
            }

            if (!UseSQL)
                this.DropDownListData = this.DropDownListData.Where(a => a.DataText.ToLower().Contains(Filter.ToLower())).OrderBy(a => a.DataText).ToList();

            StringBuilder sb = new StringBuilder();

            // PagerCurrentPage starts at 1. With 20 rows per page, page 3 skips 40 rows and takes
            // rows 41 to 60.
            foreach (DropDownListData DD in this.DropDownListData.Skip(PagerRowsPerPage * (PagerCurrentPage - 1)).Take(PagerRowsPerPage))
            {
                // Handlers run only for the rows on the current page, before each row is rendered,
                // so they can change its tooltip or text.
                if (RecordCreating != null)
                    RecordCreating(this, DD, Filter, PagerCurrentPage, ControlValueField1, ControlValueField2, ControlValueField3, ControlValueField4, ControlValueField5);

                sb.Append("<div class='DropDownListItem' ");

                if (!string.IsNullOrEmpty(DD.Tooltip))
                {
                    sb.Append("title = '");
                    sb.Append(HttpUtility.HtmlEncode(DD.Tooltip));
                    sb.Append("' ");
                }

                sb.Append("value=\"");
                sb.Append(HttpUtility.HtmlEncode(DD.DataValue));
                sb.Append("\">");
                sb.Append(HttpUtility.HtmlEncode(DD.DataText));
                sb.Append("</div>");
            }

            // TotalPages is the count of all filtered rows divided by the page size and rounded
            // up, for example 45 rows at 20 per page gives 3. A PagerRowsPerPage of zero gives
            // Infinity or NaN here.
            return "<div id='DropDownList' class='DropDownList' TotalPages=" + Math.Ceiling((double)this.DropDownListData.Count / (double)PagerRowsPerPage) + ">" + sb.ToString() + "</div>";
        }

        /// <summary>
        /// Used to save the data after selecting multiple options. See the MultipleSelectionDemo.aspx for an example of this
        /// </summary>
        public static void SaveMultipleSelection<T>(string SaveTable, string PrimaryKeyColumn, string ValueColumn, string ForeignKeyColumn, int ForeignKeyValue, string SaveString) where T : baseView
        {
            DataHelper DH = new DataHelper();

            // SaveTable and ForeignKeyColumn are joined into the SQL as raw text, so only table
            // and column names may be passed.
            DH.SQLQuery = "SELECT * FROM " + SaveTable + " WHERE " + ForeignKeyColumn + " = @ForeignKeyValue";

            DH.AddParameter("ForeignKeyValue", ForeignKeyValue, SqlDbType.Int);

            List<T> ListBase = DH.CreateList<T>();
            List<T> ListInsert = new List<T>();
            List<T> ListDelete = new List<T>();

            List<string> ListSave = new List<string>();

            if(!string.IsNullOrEmpty(SaveString))
            {
                // Leading and trailing pipes are ignored and spaces are removed, so "|3| 5|" gives
                // "3" and "5". Empty pieces such as "3||5" are kept and then fail int.Parse.
                foreach (string Item in SaveString.Trim('|').Split('|'))
                {
                    ListSave.Add(Item.Replace(" ", ""));
                }
            }
            
            foreach (T PData in ListBase)
            {
                string Value = PData.GetType().GetProperty(ValueColumn).GetValue(PData, null).ToString();

                if (!ListSave.Contains(Value))
                {
                    ListDelete.Add(PData);
                    // Deletes happen at once, row by row, but the inserts below are only written
                    // at the end. A failure in between leaves the deletions done.
                    DH.DeleteData(PData, PrimaryKeyColumn);
                }
            }

            foreach (string Value in ListSave)
            {
                if (!ListBase.Where(a => a.GetType().GetProperty(ValueColumn).GetValue(a, null).ToString() == Value).Any())
                {
                    T PData = (T)Activator.CreateInstance(typeof(T));

                    // Values are parsed as int, so ValueColumn must be an int property. Duplicate
                    // values in SaveString are inserted twice.
                    PData.GetType().GetProperty(ValueColumn).SetValue(PData, int.Parse(Value));
                    PData.GetType().GetProperty(ForeignKeyColumn).SetValue(PData, ForeignKeyValue);

                    ListInsert.Add(PData);
                }
            }

            DH.UpdateTable(ListInsert, PrimaryKeyColumn);
        }

        /// <summary>
        /// Used for preselecting specific values within the drop down list. Returns the selected values and the selected texts, each separated by |
        /// </summary>
        public List<string> GetPreselectedData()
        {
            StringBuilder SaveString = new StringBuilder();
            StringBuilder NameString = new StringBuilder();

            List<string> ReturnList = new List<string>();

            int Loop = 0;

            foreach (DropDownListData DLD in DropDownListSelectedData)
            {
                Loop++;

                SaveString.Append(DLD.DataValue);
                NameString.Append(DLD.DataText);

                // A separator goes only between items, so there is no trailing pipe. An empty list
                // gives two empty strings.
                if (Loop < DropDownListSelectedData.Count())
                {
                    SaveString.Append("|");
                    NameString.Append("|");
                }
            }

            ReturnList.Add(SaveString.ToString());
            ReturnList.Add(NameString.ToString());

            return ReturnList;
        }

        #endregion
    }
}
