/*
 * Loads a dashboard section's settings and column definitions, rewrites its stored SQL by
 * expanding @@ filter tokens, runs it into a DataTable, and builds the client script that reloads
 * the section on a timer. Each token becomes either SQL parameters or a neutral (1=1) criterion.
 * Initialise fills DashboardSectionView and DashboardSectionColumns. DashboardFilters must be set
 * before GenerateDashboardData runs, because that method calls ApplyFilterToSQL, stores the
 * rewritten SQL back on the view, and hands the parameters collected in SQLQueryParameters to
 * DataHelper. Failures in that run are kept in HasError, ErrorMessage and ErrorStackTrace instead
 * of being thrown. The static methods delete a section or move it within its dashboard, shifting
 * neighbouring rows so that DashboardSectionOrder stays in sequence.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Web;
using System.Data;
using System.Web.Mvc;


namespace SELDEVEX
{
    public class DashboardSection
    {
        /// <summary>
        /// Each member has an explicit number, so reordering or inserting members leaves every
        /// existing value unchanged.
        /// </summary>
        public enum dashboardSectionType
        {
            ColumnChart=0,
            BarChart=1,
            PieChart=2,
            Gauge=3,
            ScatterChart=4,
            LineChart=5,
            AnnotationChart=6,
            Label=7,
            Headline=8,
            Iframe=9,
            Grid=10
        }

        public DashboardSectionView DashboardSectionView { get; set; }
        public List<DashboardSectionColumnView> DashboardSectionColumns { get; set; }
        public List<QueryParameter> SQLQueryParameters { get; set; }
        public List<DashboardFilter> DashboardFilters { get; set; }
        public bool ForceShow { get; set; }
        public bool HasError { get; set; }
        /// <summary>
        /// The backing field makes HasButtons default to true until a caller sets it.
        /// </summary>
        private bool _HasButtons = true;
        public bool HasButtons { get {return _HasButtons; } set { _HasButtons = value; } }
        public string ErrorMessage { get; set; }
        public string ErrorStackTrace { get; set; }
        /// <summary>
        /// Holds the result of GenerateDashboardData: the query's rows, or an empty DataTable with
        /// no columns when the query returns no rows. It stays unset if that method fails.
        /// </summary>
        public DataTable DashboardData { get; set; }


        public void GenerateDashboardData()
        {
            try
            {
                DataHelper helper = new DataHelper();
                // Rewriting must come first, because ApplyFilterToSQL may create
                // SQLQueryParameters and add the filter values to it, and the null check below has
                // to see them. The expanded text is also written back to the view, so later reads
                // of DashboardSectionView.SQLQuery get the rewritten SQL.
                this.DashboardSectionView.SQLQuery = this.ApplyFilterToSQL(this.DashboardSectionView.SQLQuery);
                helper.SQLQuery = this.DashboardSectionView.SQLQuery;
                if (this.SQLQueryParameters != null)
                {
                    helper.QueryParameters = this.SQLQueryParameters;
                }

                // The query is run once to test for rows and, when there are any, run again to
                // fill DashboardData; when there are none, an empty table is used instead.
                if (helper.CreateDataTable().Rows.Count > 0)
                {
                    DashboardData = helper.CreateDataTable();
                }
                else
                {
                    DashboardData = new DataTable();
                }

            }
            catch (Exception ex)
            {
                // Any failure, including one thrown inside ApplyFilterToSQL, is recorded here
                // rather than rethrown, so callers must check HasError after the call.
                this.HasError = true;
                this.ErrorMessage = "Error Generating SQL data. Please check the SQL used to generate the dashboard section - " + ex.Message;
                this.ErrorStackTrace = ex.StackTrace;
            }
            
        }
        
        /// <summary>
        /// Returns script that starts a setInterval timer named after the section ID, which calls
        /// LoadDashboardSection with the ID and two 'true' flags. AutoReloadMinute is converted to
        /// milliseconds: 5 minutes gives 5 * 60000 = 300000. When reload is off, or the minute
        /// value is zero or less, the result is an empty string.
        /// </summary>
        public string GenerateJavascriptAutoReload()
        {
            if (this.DashboardSectionView.AutoReload)
            {
                if(this.DashboardSectionView.AutoReloadMinute > 0)
                {

                    // Doubled braces are literal braces in string.Format. Argument {2} is
                    // AutoReload lower-cased, which is always 'true' inside this branch.
                    return string.Format("var DashboardTimeout{0}; " +
                    "DashboardTimeout{0} = setInterval(function()" +
                    "{{LoadDashboardSection({0},'{2}','{3}');}}" +
                    ",{1});",
                    this.DashboardSectionView.DashboardSectionID,
                    this.DashboardSectionView.AutoReloadMinute*60000,
                    this.DashboardSectionView.AutoReload.ToString().ToLower(),
                    "true");

                }
                else
                {
                    return string.Empty;
                }
                
            }
            else
            {
                return string.Empty;
            }

        }

        public void Initialise(int DashboardSectionID)
        {
            DataHelper helper = new DataHelper();
            helper.SQLQuery = "SELECT * FROM vDashboardSection WHERE DashboardSectionID = @DashboardSectionID";
            helper.AddParameter("DashboardSectionID", DashboardSectionID, System.Data.SqlDbType.Int);
            DashboardSectionView = helper.CreateRecord<DashboardSectionView>();
            helper.SQLQuery = "SELECT * FROM vDashboardSectionColumn WHERE DashboardSectionID = @DashboardSectionID";
            DashboardSectionColumns = helper.CreateList<DashboardSectionColumnView>();

            InitialChecks();
        }

        public void InitialChecks()
        {

        }

        public string ApplyFilterToSQL(string SQL)
        {
            string OriginalSQL = SQL;
            SQL = SQL.Replace("\n", " ");
            SQL = SQL.Replace("\r", " ");
            // The appended space means a token at the very end still has a following space, so
            // IndexOf(" ") below finds its end instead of returning -1, which would make Substring
            // throw.
            SQL = SQL.Replace("\t", " ") + " ";

            //store key value pair to replace after
            Dictionary<string, string> ReplaceFilter = new Dictionary<string, string>();

            var FilterCharacter = "@@";
            int stringSearch = 0;
            // The loop ends once IndexOf returns -1, meaning no further @@ occurs after the
            // current position.
            while (stringSearch >= 0)
            {

                stringSearch = SQL.IndexOf(FilterCharacter, stringSearch);
                if (stringSearch >= 0)
                {
                    string FilterCode;
                    //get full text starting with filter character, find where between the filter character and the next space.
                    int stringEnd = SQL.IndexOf(" ", stringSearch);

                    // The token runs from @@ up to the next space, so 'Region = @@Region AND'
                    // yields '@@Region'. A character written directly after the token, such as
                    // ')', becomes part of it.
                    FilterCode = SQL.Substring(stringSearch, stringEnd - stringSearch);

                    DashboardFilter SQLCodeFilter = new DashboardFilter();
                    if (DashboardFilters != null)
                    {
                        // Filters are matched on FilterCode without the @@ prefix. FirstOrDefault
                        // gives null when nothing matches, which sends the token to the (1=1)
                        // branch.
                        SQLCodeFilter = (from a in DashboardFilters where a.FilterCode == FilterCode.Replace(FilterCharacter, "") select a).FirstOrDefault();
                    }
                    
                    if (SQLCodeFilter != null && !string.IsNullOrEmpty(SQLCodeFilter.Filter))
                    {
                        // Surrounding pipes are stripped, so '|North|South|' becomes
                        // 'North|South'. This also changes the filter object held in
                        // DashboardFilters.
                        SQLCodeFilter.Filter = SQLCodeFilter.Filter.Trim('|');

                        //add filter values
                        string SQLParameter = FilterCode.Replace("@@", "@");
                        string SQLReplaceValue = string.Empty;



                        SqlDbType CriteriaColumnDataType = SqlDbType.BigInt; //default if not set
                        // Values are bound as DateTime only for a Date control whose value parses
                        // as a date; every other value is bound as VarChar.
                        if (SQLCodeFilter.ControlType == DashboardFilter.controlType.Date.ToString() && CodeLibrary.IsDate(SQLCodeFilter.Filter))
                        {
                            CriteriaColumnDataType = System.Data.SqlDbType.DateTime;
                        }
                        else
                        {
                            CriteriaColumnDataType = SqlDbType.VarChar;
                        }


                        // The word just before the token decides the form: IN, LIKE, or any other
                        // operator.
                        string PreviousWord = SQL.Substring(0, stringSearch).TrimEnd().Split(' ').Last();

                        // IN example: the filter 'North|South' on '@@Region' gives '
                        // (@Region1,@Region2)', numbered from 1 for each value.
                        if (PreviousWord.ToUpper() == "IN")
                        {
                            string InValue = string.Empty;
                            int InValueParameterCount = 1;
                            foreach (string filterValue in SQLCodeFilter.Filter.Split('|'))
                            {
                                InValue = InValue + SQLParameter + (InValueParameterCount) + ",";
                                InValueParameterCount = InValueParameterCount + 1;
                            }
                            SQLReplaceValue = " (" + InValue.Trim(',') + ")";
                        }
                        else if (PreviousWord.ToUpper() == "LIKE")
                        {
                            // With single spaces between words, the fourth word from the end of
                            // the text up to the token's trailing space is the column. For
                            // example, '...Name LIKE @@Name ' splits into ..., 'Name', 'LIKE',
                            // '@@Name', '', and reversed index 3 is 'Name'.
                            string LikeColumn = SQL.Substring(1, stringEnd).Split(' ').Reverse().ElementAt(3);
                            string LikeValue = string.Empty;
                            int LikeValueParameterCount = 1;
                            foreach (string filterValue in SQLCodeFilter.Filter.Split('|'))
                            {
                                // Each value adds "Name LIKE '%'+@Name1+'%' OR ". The last ' OR '
                                // (4 characters) is removed below, giving " (Name LIKE
                                // '%'+@Name1+'%' OR Name LIKE '%'+@Name2+'%')".
                                LikeValue = LikeValue + LikeColumn + " LIKE '%'+"  + SQLParameter + (LikeValueParameterCount) + "+'%' OR ";
                                LikeValueParameterCount = LikeValueParameterCount + 1;
                            }
                            SQLReplaceValue = " (" + LikeValue.Remove(LikeValue.Length - 4, 4) + ")";
                            // The key widens to 'Name LIKE @@Name' so the column and operator are
                            // replaced along with the token, because the replacement already
                            // repeats the column.
                            FilterCode = LikeColumn + " LIKE " + FilterCode ;
                        }
                        else
                        {
                            // Any other operator, such as '=', simply swaps '@@Code' for the
                            // single '@Code' parameter.
                            SQLReplaceValue = SQLParameter;
                        }

                        // A token that appears more than once is mapped only once, since
                        // Dictionary.Add throws on a repeated key.
                        if (!ReplaceFilter.Where(a => a.Key == FilterCode).Any())
                        {
                            ReplaceFilter.Add(FilterCode, SQLReplaceValue);
                        }

                        if (SQLQueryParameters == null)
                        {
                            SQLQueryParameters = new List<QueryParameter>();
                        }

                        if (PreviousWord.ToUpper() == "IN" || PreviousWord.ToUpper() == "LIKE")
                        {
                            int Count = 1;
                            foreach (string filterValue2 in SQLCodeFilter.Filter.Split('|'))
                            {
                                // Tags already present are skipped, so a repeated token, or a
                                // parameter the caller already supplied with the same tag, is not
                                // added twice.
                                if (!SQLQueryParameters.Where(a => a.Tag == (SQLParameter + Count)).Any())
                                {
                                    SQLQueryParameters.Add(new QueryParameter { Tag = SQLParameter + Count, ReplaceValue = filterValue2, DataType = CriteriaColumnDataType });
                                }

                                Count = Count + 1;
                            }

                            
                        }
                        else
                        {
                            if (!SQLQueryParameters.Where(a => a.Tag == SQLParameter).Any())
                            {
                                SQLQueryParameters.Add(new QueryParameter { Tag = SQLParameter, ReplaceValue = SQLCodeFilter.Filter, DataType = CriteriaColumnDataType });
                            }
                                
                        }

                    }
                    else //if empty filter then replace full criteria with 1=1
                    {

                        // Walks back two words from the token: the word just before it is the
                        // operator and the one before that is the column. For 'WHERE Region =
                        // @@Region AND', the span from the space before 'Region' to the token's
                        // end, trimmed, is 'Region = @@Region', which is replaced by '(1=1)' so
                        // the condition always holds. 'Region IN @@Region' is handled the same
                        // way.
                        string CriteriaColumn = SQL.Substring(0, stringSearch).TrimEnd().Split(' ').Last();
                        int LastColumnSpaceIndex = SQL.Substring(0, stringSearch).TrimEnd().LastIndexOf(' ');

                        string PreviousWord = SQL.Substring(0, LastColumnSpaceIndex).TrimEnd().Split(' ').Last();
                        int SecondLastColumnSpaceIndex = SQL.Substring(0, LastColumnSpaceIndex).TrimEnd().LastIndexOf(' ');

                        string ReplaceValue = SQL.Substring(SecondLastColumnSpaceIndex, stringEnd - SecondLastColumnSpaceIndex).Trim();

                        if (!ReplaceFilter.Where(a => a.Key == ReplaceValue).Any())
                        {
                            ReplaceFilter.Add(ReplaceValue, "(1=1)");
                        }
                    }

                    // Moving one past the match start lets the next IndexOf find the following
                    // token.
                    stringSearch = stringSearch + 1;
                    
                }
               

            }
            //add logged on staff id
            ReplaceFilter.Add("$$LoggedOnStaffID$$", "'" + SessionHelper.GetSessionValue(SessionHelper.SessionVariable.StaffID) + "'");
            // Replacements run in insertion order on the original text, and each key is a plain
            // text match, so every occurrence of it is replaced.
            foreach (KeyValuePair<string, string> R in ReplaceFilter)
            {


                OriginalSQL = OriginalSQL.Replace(R.Key, R.Value);
            }

            return OriginalSQL;


        }

        #region Static

        /// <summary>
        /// Deletes the section, then lowers DashboardSectionOrder by one for each later section in
        /// the same dashboard to close the gap. For example, deleting order 2 from 1,2,3,4 leaves
        /// 1,2,3. Errors are returned as a danger message instead of being thrown.
        /// </summary>
        public static MessageViewer DashboardSectionDelete(int DashboardSectionID)
        {
            MessageViewer MessageViewer = new MessageViewer();
            DataHelper helper = new DataHelper();
            try
            {
                helper.SQLQuery = "SELECT * FROM DashboardSection WHERE DashboardSectionID = @DashboardSectionID";
                helper.AddParameter("DashboardSectionID", DashboardSectionID, System.Data.SqlDbType.Int);
                DashboardSectionView Record = helper.CreateRecord<DashboardSectionView>();

                int DashboardSectionOrder = Record.DashboardSectionOrder;
                helper.DeleteData(Record, "DashboardSectionID");

                helper.SQLQuery = "SELECT * FROM DashboardSection WHERE DashboardID = @DashboardID AND DashboardSectionOrder > @DashboardSectionOrder";
                // Record still holds the deleted row's values, so its dashboard and order can be
                // read after DeleteData.
                helper.AddParameter("DashboardID", Record.DashboardID, SqlDbType.Int);
                helper.AddParameter("DashboardSectionOrder", Record.DashboardSectionOrder, SqlDbType.Int);

                List<DashboardSectionView> CollectionToUpdate = new List<DashboardSectionView>();
                CollectionToUpdate = helper.CreateList<DashboardSectionView>();
                foreach (DashboardSectionView RecordToSort in CollectionToUpdate)
                {
                    RecordToSort.DashboardSectionOrder = RecordToSort.DashboardSectionOrder - 1;
                }
                helper.UpdateTable(CollectionToUpdate, "DashboardSectionID");

                MessageViewer.MessageType = MessageViewer.messageType.success;
                MessageViewer.MessageText = "The Dashboard Section was successfully deleted.";

            }
            catch (Exception ex)
            {
                MessageViewer.MessageType = MessageViewer.messageType.danger;
                MessageViewer.MessageText = "The Dashboard Section was not successfully deleted.: " + ex.Message;
            }

            return MessageViewer;
        }

        public static MessageViewer DashboardSectionMoveDown(int DashboardSectionID)
        {
            MessageViewer MessageViewer = new MessageViewer();
            DataHelper helper = new DataHelper();
            try
            {

                helper.SQLQuery = "SELECT * FROM DashboardSection WHERE DashboardSectionID = @DashboardSectionID";
                helper.AddParameter("DashboardSectionID", DashboardSectionID, System.Data.SqlDbType.Int);
                DashboardSectionView Record = helper.CreateRecord<DashboardSectionView>();

                Record.DashboardSectionOrder = Record.DashboardSectionOrder + 1;
                helper.UpdateTable(Record, "DashboardSectionID");

                helper.SQLQuery = "SELECT * FROM DashboardSection WHERE DashboardID = @DashboardID AND DashboardSectionOrder = @DashboardSectionOrder AND DashboardSectionID <> @DashboardSectionID";
                helper.AddParameter("DashboardSectionOrder", Record.DashboardSectionOrder, SqlDbType.Int);
                helper.AddParameter("DashboardID", Record.DashboardID, SqlDbType.Int);

                List<DashboardSectionView> CollectionToUpdate = new List<DashboardSectionView>();
                CollectionToUpdate = helper.CreateList<DashboardSectionView>();
                foreach (DashboardSectionView RecordToSort in CollectionToUpdate)
                {
                    RecordToSort.DashboardSectionOrder = RecordToSort.DashboardSectionOrder - 1;
                }
                helper.UpdateTable(CollectionToUpdate, "DashboardSectionID");


                MessageViewer.MessageType = MessageViewer.messageType.success;
                MessageViewer.MessageText = "The Dashboard Section was successfully moved down.";

            }
            catch (Exception ex)
            {
                MessageViewer.MessageType = MessageViewer.messageType.danger;
                MessageViewer.MessageText = "The Dashboard Section was not successfully moved down: " + ex.Message;
            }

            return MessageViewer;
        }

        /// <summary>
        /// Works like DashboardSectionMoveDown in the other direction: the order falls by one and
        /// the section already at the new order rises by one. At order 1 the value is kept, so the
        /// lookup finds only other rows also at 1.
        /// </summary>
        public static MessageViewer DashboardSectionMoveUp(int DashboardSectionID)
        {
            MessageViewer MessageViewer = new MessageViewer();
            DataHelper helper = new DataHelper();
            try
            {

                helper.SQLQuery = "SELECT * FROM DashboardSection WHERE DashboardSectionID = @DashboardSectionID";
                helper.AddParameter("DashboardSectionID", DashboardSectionID, System.Data.SqlDbType.Int);
                DashboardSectionView Record = helper.CreateRecord<DashboardSectionView>();

                if (Record.DashboardSectionOrder > 1)
                {
                    Record.DashboardSectionOrder = Record.DashboardSectionOrder - 1;
                }

                helper.UpdateTable(Record, "DashboardSectionID");

                helper.SQLQuery = "SELECT * FROM DashboardSection WHERE DashboardID = @DashboardID AND DashboardSectionOrder = @DashboardSectionOrder AND DashboardSectionID <> @DashboardSectionID";
                helper.AddParameter("DashboardSectionOrder", Record.DashboardSectionOrder, SqlDbType.Int);
                helper.AddParameter("DashboardID", Record.DashboardID, SqlDbType.Int);

                List<DashboardSectionView> CollectionToUpdate = new List<DashboardSectionView>();
                CollectionToUpdate = helper.CreateList<DashboardSectionView>();
                foreach (DashboardSectionView RecordToSort in CollectionToUpdate)
                {
                    RecordToSort.DashboardSectionOrder = RecordToSort.DashboardSectionOrder + 1;
                }
                helper.UpdateTable(CollectionToUpdate, "DashboardSectionID");


                MessageViewer.MessageType = MessageViewer.messageType.success;
                MessageViewer.MessageText = "The Dashboard Section was successfully moved up.";

            }
            catch (Exception ex)
            {
                MessageViewer.MessageType = MessageViewer.messageType.danger;
                MessageViewer.MessageText = "The Dashboard Section was not successfully moved up: " + ex.Message;
            }

            return MessageViewer;
        }

        #endregion
    }
}
