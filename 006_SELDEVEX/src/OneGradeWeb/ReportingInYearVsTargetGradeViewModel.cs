/*
 * Builds a filtered report that compares each student's latest in-year grade with their target, as
 * a column chart plus a detail grid and a per-group averages grid. Every query is limited to the
 * viewed academic year and to rows where the column named by FilterColumn equals FilterValue.
 * CreateLists first reads which teaching groups and learning aims exist for that filter.
 * GenerateChart and the two grid builders then read the Enabled flags on those lists and turn them
 * into SQL IN clauses, so the lists must be filled before any output is built. The grids carry the
 * filter and the three completion flags as hidden variables, and the static Refresh methods
 * rebuild the model from those posted values.
 */
using SELDEVEX;
using OneGradeEnum;
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Text;
using System.Web;

namespace OneGradeWeb
{

    /// <summary>
    /// View model for the in-year versus target report tab; the filter and flag properties drive
    /// every query, and the Chart, average and grid properties hold what those queries produced.
    /// </summary>
    public class ReportingInYearVsTargetGradeViewModel
    {
        #region Properties

        /// <summary>
        /// Column name compared with FilterValue in every WHERE clause; it is always passed through
        /// QuoteColumn before it goes into SQL.
        /// </summary>
        public string FilterColumn { get; set; }

        public string FilterValue { get; set; }

        /// <summary>
        /// Teaching groups found by CreateLists; each entry's Enabled flag decides whether its Code
        /// joins the TeachingGroupCode IN list, and its Colour is numbered to line up with the
        /// chart's colour rank.
        /// </summary>
        public List<CheckBoxList> Groups { get; set; }

        /// <summary>
        /// Learning aims found by CreateLists; enabled entries make up the LearningAimRef IN list.
        /// </summary>
        public List<CheckBoxList> LearningAims { get; set; }

        /// <summary>
        /// Defaults to false, so withdrawn rows are left out unless asked for, while completed and
        /// continuing rows are included by default.
        /// </summary>
        public bool ShowWithdrawn { get; set; }

        public bool ShowCompleted { get; set; } = true;

        public bool ShowContinuing { get; set; } = true;

        public DashboardSectionGraph Chart { get; set; }

        /// <summary>
        /// Mean of all charted YValue rows, set by GenerateChart only when the chart query returns
        /// at least one row; otherwise it keeps its previous value.
        /// </summary>
        public decimal AverageChartValue { get; set; }

        public Grid GridInYearVsTargetGradeDetail { get; set; }

        public Grid GridInYearVsTargetGradeAverage { get; set; }
        #endregion
        #region Methods

        /// <summary>
        /// Full build: reloads both checkbox lists from the database, which resets every Enabled
        /// flag to true, then builds the chart and both grids from them.
        /// </summary>
        public void Initialise()
        {
            // Must run first, because GenerateChart and both grid builders enumerate Groups and
            // LearningAims and would throw on null lists.
            this.CreateLists();
            this.Chart = GenerateChart();
            this.GridInYearVsTargetGradeDetail = ReportingInYearVsTargetGradeViewModel.CreateGridInYearVsTargetGradeDetail(this);
            this.GridInYearVsTargetGradeAverage = ReportingInYearVsTargetGradeViewModel.CreateGridInYearVsTargetGradeAverage(this);
        }

        /// <summary>
        /// Rebuilds the outputs from the current checkbox state without re-reading the lists.
        /// Groups and LearningAims are each set to an empty list when null, because GenerateChart
        /// and the grid builders enumerate them.
        /// </summary>
        public void Refresh()
        {
            if (this.Groups == null)
            {
                this.Groups = new List<CheckBoxList>();
            }
            if (this.LearningAims == null)
            {
                this.LearningAims = new List<CheckBoxList>();
            }
            this.Chart = GenerateChart();
            this.GridInYearVsTargetGradeDetail = ReportingInYearVsTargetGradeViewModel.CreateGridInYearVsTargetGradeDetail(this);
            this.GridInYearVsTargetGradeAverage = ReportingInYearVsTargetGradeViewModel.CreateGridInYearVsTargetGradeAverage(this);
        }

        /// <summary>
        /// Wraps a column name in square brackets and doubles any closing bracket inside it, so
        /// "a]b" becomes "[a]]b]" and a null name becomes "[]".
        /// </summary>
        private static string QuoteColumn(string column)
        {
            return "[" + (column ?? string.Empty).Replace("]", "]]") + "]";
        }

        /// <summary>
        /// Loads the distinct learning aims and teaching groups for the current year and filter,
        /// and replaces both lists with fresh entries that all have Enabled set to true.
        /// </summary>
        public void CreateLists()
        {
            DataHelper DataHelper = new DataHelper();
            // Titles are built in SQL as "code (title)"; COALESCE keeps a null group title from
            // turning the whole TeachingGroupTitle into NULL.
            DataHelper.SQLQuery = @"SELECT DISTINCT LearningAimRef, LearningAimRef + ' (' + LearningAimTitle + ')' AS LearningAimTitle, TeachingGroupCode, TeachingGroupCode + ' (' + COALESCE(TeachingGroupTitle,'') + ')' AS TeachingGroupTitle FROM EstActVA WHERE AcademicYearID = @AcademicYearCode AND " + QuoteColumn(FilterColumn) + " = @FilterValue";
            DataHelper.AddParameter("AcademicYearCode", URLHelper.GetViewedAcademicYearCode(), SqlDbType.VarChar);
            DataHelper.AddParameter("FilterValue", FilterValue, SqlDbType.VarChar);
            var EstActVAs = DataHelper.CreateList<EstActVAView>();
            Groups = new List<CheckBoxList>();
            LearningAims = new List<CheckBoxList>();
            // One checkbox per distinct LearningAimRef; its name comes from the first row with
            // that reference, so if one reference has several titles, one of them is shown.
            foreach (var EstActVA in EstActVAs.GroupBy(a => a.LearningAimRef))
            {
                LearningAims.Add(new CheckBoxList { Code = EstActVA.Key, Name = EstActVAs.Where(a => a.LearningAimRef == EstActVA.Key).FirstOrDefault().LearningAimTitle, Enabled = true });
            }
            // Colour numbering starts at 1 to match DENSE_RANK in the chart query, which also
            // starts at 1 and ranks by TeachingGroupCode.
            int i = 1;
            // Rows with no group code are skipped, as the chart query also skips them, and groups
            // are sorted by code before numbering, so the nth group gets colour n.
            foreach (var EstActVA in EstActVAs.Where(a => (a.TeachingGroupCode != null)).OrderBy(a => a.TeachingGroupCode).GroupBy(a => a.TeachingGroupCode))
            {
                Groups.Add(new CheckBoxList { Code = EstActVA.Key, Name = EstActVAs.Where(a => a.TeachingGroupCode == EstActVA.Key).FirstOrDefault().TeachingGroupTitle, Enabled = true, Colour = (GraphColumnColour)i });
                i++;
            }
        }

        /// <summary>
        /// Builds a column chart with one bar per student, coloured by teaching group, whose value
        /// is the in-year versus target score. Its SQL is built from the current checkbox and
        /// completion state, bound through QueryParameter entries, then run by
        /// DashboardSectionGraph.Initialise.
        /// </summary>
        public DashboardSectionGraph GenerateChart()
        {
            var DashboardSectionGraph = new DashboardSectionGraph();
            DashboardSection DashboardSection = new DashboardSection();
            DashboardSection.HasButtons = false;
            DashboardSectionGraph.DashboardSection = DashboardSection;
            var DashboardSectionView = new DashboardSectionView();
            DashboardSection.DashboardSectionView = DashboardSectionView;
            DashboardSectionView.DashboardSectionID = 2;
            DashboardSectionView.DashboardSectionTypeCode = DashboardSection.dashboardSectionType.ColumnChart.ToString();
            DashboardSectionView.DashboardSectionName = "Student Performance - Teacher Judgement versus Target";
            DashboardSectionView.Height = 500;
            DashboardSectionView.ChartHasLegend = false;
            DashboardSectionView.ChartAreaWidth = 85;
            DashboardSectionView.ChartAreaHeight = 95;
            DashboardSectionView.ChartHAxisLabel = "Student";
            DashboardSectionView.ChartVAxisLabel = "In Year Grade vs Target";
            DashboardSectionView.ChartHasAnimation = false;
            DashboardSectionView.NumberToUseForZero = 0.01;
            List<DashboardSectionColumnView> columnList = new List<DashboardSectionColumnView>();
            columnList.Add(new DashboardSectionColumnView { ColumnID = "StudentNameAndRef", ColumnName = "Student", IsStatisticalColumn = false });
            // FormatColumnBackColour names the Colour column produced by the ColourNumber CASE
            // expression, so each bar takes its group's colour.
            columnList.Add(new DashboardSectionColumnView { ColumnID = "YValue", ColumnName = "In Year Versus Target", IsStatisticalColumn = true, FormatColumnBackColour = "Colour" });
            DashboardSection.DashboardSectionColumns = columnList;
            DashboardSection.SQLQueryParameters = new System.Collections.Generic.List<QueryParameter>();
            // The inner query ranks groups before the outer query filters them, so a group keeps
            // the same colour rank however many other groups are unticked. {0} is later filled
            // with the completion filter and {1} with the colour CASE. YValue IS NOT NULL keeps
            // null values out of the rows that are later read as decimal.
            DashboardSectionView.SQLQuery = @"SELECT {1}, * FROM (SELECT DENSE_RANK() OVER (ORDER BY TeachingGroupCode) AS ColourNumber, '' AS Blank, StudentRef, Forenames + ' ' + Surname  AS StudentName, Forenames + ' ' + Surname + ' (' + StudentRef + ')' As StudentNameAndRef, TeachingGroupCode, LearningAimRef, CompletionID, IYMostRecent_vs_RecentTarget2dp AS YValue FROM EstActVA WHERE AcademicYearID = @AcademicYearCode AND " + QuoteColumn(FilterColumn) + " = @FilterValue AND TeachingGroupCode IS NOT NULL) A WHERE YValue IS NOT NULL {0} AND TeachingGroupCode IN(";
            // When no group is ticked, a single @Group parameter with the value "$%$%" is bound,
            // so the IN list is never empty, which SQL Server would reject as a syntax error.
            if (!Groups.Where(a => a.Enabled).Any())
            {
                DashboardSectionView.SQLQuery += @"@Group";
                DashboardSection.SQLQueryParameters.Add(new QueryParameter { Tag = "Group", ReplaceValue = "$%$%", DataType = System.Data.SqlDbType.VarChar });
            }
            // Enabled groups become @Group1, @Group2 and so on, each followed by a comma; for two
            // groups the text ends "IN(@Group1,@Group2," before the trailing comma is trimmed.
            var i = 1;
            foreach (CheckBoxList CheckBoxList in Groups.Where(a => a.Enabled))
            {
                DashboardSectionView.SQLQuery += @"@Group" + i + ",";
                DashboardSection.SQLQueryParameters.Add(new QueryParameter { Tag = "Group" + i, ReplaceValue = CheckBoxList.Code, DataType = System.Data.SqlDbType.VarChar });
                i++;
            }
            // Removes the comma left by the last group; when the placeholder branch ran, there is
            // no comma and nothing is removed.
            DashboardSectionView.SQLQuery = DashboardSectionView.SQLQuery.TrimEnd(',');
            DashboardSectionView.SQLQuery += @") AND LearningAimRef IN (";
            if (!LearningAims.Where(a => a.Enabled).Any())
            {
                DashboardSectionView.SQLQuery += @"@LearningAim";
                DashboardSection.SQLQueryParameters.Add(new QueryParameter { Tag = "LearningAim", ReplaceValue = "$%$%", DataType = System.Data.SqlDbType.VarChar });
            }
            // Each enabled aim's Code is used both as its placeholder name and as its parameter
            // tag, so code X becomes "@X" bound to the value X.
            foreach (CheckBoxList CheckBoxList in LearningAims.Where(a => a.Enabled))
            {
                DashboardSectionView.SQLQuery += @"@" + (CheckBoxList.Code + ",");
                DashboardSection.SQLQueryParameters.Add(new QueryParameter { Tag = CheckBoxList.Code, ReplaceValue = CheckBoxList.Code, DataType = System.Data.SqlDbType.VarChar });
            }
            DashboardSectionView.SQLQuery = DashboardSectionView.SQLQuery.TrimEnd(',');
            DashboardSectionView.SQLQuery += @") ORDER BY TeachingGroupCode";
            // Fills the two format slots in one call. Example: with only ShowContinuing and
            // ShowCompleted set, {0} becomes " AND CompletionID IN(1,2)", and {1} becomes the CASE
            // that maps ranks 1 to 8 to colour names.
            DashboardSectionView.SQLQuery = string.Format(DashboardSectionView.SQLQuery, CompletionFilter(ShowCompleted, ShowContinuing, ShowWithdrawn), ColourNumber());
            // The year and filter parameters are added after the IN-list parameters; the query
            // names them @AcademicYearCode and @FilterValue.
            DashboardSection.SQLQueryParameters.Add(new QueryParameter { Tag = "AcademicYearCode", ReplaceValue = URLHelper.GetViewedAcademicYearCode(), DataType = System.Data.SqlDbType.VarChar });
            DashboardSection.SQLQueryParameters.Add(new QueryParameter { Tag = "FilterValue", ReplaceValue = FilterValue, DataType = System.Data.SqlDbType.VarChar });
            // Runs the section set up above; the row checks below read the data table that this
            // step leaves on the section.
            DashboardSectionGraph.Initialise();
            // With no rows, the average, the axis limits and JSOutput are all left unset.
            if (DashboardSection.DashboardData.Rows.Count > 0)
            {
                // The Max, Min and Average calls each need at least one row, which the row count
                // check guarantees; every row's YValue is non-null because the query filters
                // nulls.
                decimal maxValue = DashboardSection.DashboardData.AsEnumerable().Max(r => r.Field<decimal>("YValue"));
                decimal minValue = DashboardSection.DashboardData.AsEnumerable().Min(r => r.Field<decimal>("YValue"));
                AverageChartValue = DashboardSection.DashboardData.AsEnumerable().Average(r => r.Field<decimal>("YValue"));
                decimal calcValue = Math.Ceiling((Math.Abs(minValue) > maxValue ? Math.Abs(minValue) : maxValue) * 1.1m);
                // When every value is positive, the vertical axis is pinned to start at 0. For
                // values from 0.5 to 2.3 the axis runs from 0, not from about 0.5.
                if (minValue > 0)
                {
                    DashboardSectionGraph.DashboardSection.DashboardSectionView.ChartMinVAxisValue = 0;
                }
                // When every value is negative, the axis top is pinned at 0, mirroring the
                // positive case.
                if (maxValue < 0)
                {
                    DashboardSectionGraph.DashboardSection.DashboardSectionView.ChartMaxVAxisValue = 0;
                }
                // Script output is generated only after the axis limits are set, so it includes
                // them.
                DashboardSectionGraph.JSOutput = DashboardSectionGraph.GenerateJavascript();
            }
            return DashboardSectionGraph;
        }

        /// <summary>
        /// Returns an SQL fragment that limits CompletionID to the codes of the ticked statuses: 1
        /// for continuing, 2 for completed, and 3 and 6 for withdrawn. All three together give "
        /// AND CompletionID IN(1,2,3,6)". With none ticked it returns an empty string, so no
        /// completion limit is applied at all.
        /// </summary>
        public static string CompletionFilter(bool ShowCompleted, bool ShowContinuing, bool ShowWithdrawn)
        {
            var ReturnValue = @" AND CompletionID IN(";
            if (ShowContinuing)
            {
                ReturnValue += "1,";
            }
            if (ShowCompleted)
            {
                ReturnValue += "2,";
            }
            if (ShowWithdrawn)
            {
                ReturnValue += "3,6,";
            }
            // Drops the comma after the last code added; with nothing added, the text would be "
            // AND CompletionID IN()", which the check below never returns.
            ReturnValue = ReturnValue.TrimEnd(',');
            ReturnValue += ")";
            if (ShowContinuing || ShowCompleted || ShowWithdrawn)
            {
                return ReturnValue;
            }
            else
            {
                return string.Empty;
            }
        }

        /// <summary>
        /// Builds "CASE WHEN ColourNumber = 1 THEN '&lt;name&gt;' ... END AS Colour" for ranks 1 to
        /// 8, using the GraphColumnColour enum names as text. A group ranked above 8 matches no
        /// WHEN and gets a NULL Colour.
        /// </summary>
        public static string ColourNumber()
        {
            StringBuilder SQLString = new StringBuilder();
            SQLString.Append("CASE ");
            // Eight branches; CreateLists casts the same 1-based numbers to GraphColumnColour, so
            // a checkbox and its chart bars use the same enum name.
            for (int i = 1; i <= 8; i++)
            {
                SQLString.Append("WHEN ColourNumber = ");
                SQLString.Append(i);
                SQLString.Append(" THEN '");
                SQLString.Append((GraphColumnColour)i);
                SQLString.Append("' ");
            }
            SQLString.Append("END AS Colour");
            return SQLString.ToString();
        }

        /// <summary>
        /// Builds the paged, filterable per-student grid with the same group, aim, completion and
        /// year filters as the chart, sorted by group and then surname. The filter state goes out
        /// as hidden variables so that RefreshGridInYearVsTargetGradeDetail can rebuild the same
        /// query when the grid posts back.
        /// </summary>
        public static Grid CreateGridInYearVsTargetGradeDetail(ReportingInYearVsTargetGradeViewModel ReportingInYearVsTargetGradeViewModel)
        {
            // Build the columns
            var GridColumns = new System.Collections.Generic.List<GridColumn>();
            GridColumns.Add(new GridColumn { ColumnID = "StudentRef", ColumnName = "Student Ref", Width = 1, CSSClass = "ColumnStudent" });
            GridColumns.Add(new GridColumn { ColumnID = "Forenames", ColumnName = "Forenames", Width = 2, CSSClass = "ColumnStudent" });
            GridColumns.Add(new GridColumn { ColumnID = "Surname", ColumnName = "Surname", Width = 1, CSSClass = "ColumnStudent" });
            GridColumns.Add(new GridColumn { ColumnID = "TeachingGroupCode", ColumnName = "Group Code", Width = 2, HasDropdownFilter = true, CSSClass = "ColumnCourse", TooltipColumnID = "TeachingGroupTitle" });
            GridColumns.Add(new GridColumn { ColumnID = "CompletionDescriptionShort", ColumnName = "Completion Status", Width = 1, CSSClass = "ColumnEnrolment", TooltipColumnID = "CompletionDescription" });
            GridColumns.Add(new GridColumn { ColumnID = "MostRecentCollegeEstGrade", ColumnName = "Target Grade", Width = 1, CSSClass = "ColumnTarget" });
            GridColumns.Add(new GridColumn { ColumnID = "MostRecentCollegeEstPoints2dp", ColumnName = "Target Points", Width = 1, CSSClass = "ColumnTarget" });
            GridColumns.Add(new GridColumn { ColumnID = "IYMostRecentGrade", ColumnName = "Latest IY Grade", Width = 1, CSSClass = "ColumnProgress" });
            GridColumns.Add(new GridColumn { ColumnID = "IYMostRecentPoints", ColumnName = "Latest IY Points", Width = 1, CSSClass = "ColumnProgress" });
            GridColumns.Add(new GridColumn { ColumnID = "IYMostRecent_vs_RecentTarget2dp", ColumnName = "In Year Grade vs Target", Width = 1, CSSClass = "ColumnEnrolment" });

            var GridButtons = new List<GridButton>();

            // HiddenVariables one to five carry FilterColumn, FilterValue, ShowCompleted,
            // ShowContinuing and ShowWithdrawn, in the order that the refresh method reads them
            // back.
            var Grid = new Grid
            {
                HasFilter = true,
                HasPager = true,
                HasAddNewButton = false,
                HasScrollHeader = true,
                GridButtonWidth = "0",
                HasExportPDFButton = true,
                HasExportExcelButton = true,
                IsEditable = true,
                IsSelectable = false,
                Title = "Details",
                ID = "GridInYearVsTargetGradeDetail",
                DataListName = "EstActVAView",
                PrimaryKeyColumn = "ID",
                MethodController = "Search",
                MethodLoad = "GridInYearVsTargetGradeDetail",
                HiddenVariables = ReportingInYearVsTargetGradeViewModel.FilterColumn,
                HiddenVariables2 = ReportingInYearVsTargetGradeViewModel.FilterValue,
                HiddenVariables3 = ReportingInYearVsTargetGradeViewModel.ShowCompleted.ToString(),
                HiddenVariables4 = ReportingInYearVsTargetGradeViewModel.ShowContinuing.ToString(),
                HiddenVariables5 = ReportingInYearVsTargetGradeViewModel.ShowWithdrawn.ToString(),
                PostBackSelector = "#ReportingInYearVsTargetGradeTab input",
                SQLQueryLoad = @"SELECT StudentRef, Forenames, Surname, TeachingGroupCode, TeachingGroupTitle, PersonalTargetGrade, CompletionDescription, CASE CompletionDescription WHEN 'Continuing' THEN 'Cont' WHEN 'Completed' THEN 'Comp' WHEN 'Withdrawn' THEN 'WD' WHEN 'Temp Withdrawn' THEN 'Temp WD' END AS CompletionDescriptionShort, IYMostRecent_vs_RecentTarget2dp AS IYMostRecent_vs_RecentTarget2dp, MostRecentCollegeEstGrade, MostRecentCollegeEstPoints2dp, IYMostRecentGrade, IYMostRecentPoints FROM EstActVA WHERE AcademicYearID = @AcademicYearCode {0} AND " + QuoteColumn(ReportingInYearVsTargetGradeViewModel.FilterColumn) + " = @FilterValue AND TeachingGroupCode IN(",
                SQLQueryParameters = new List<SELDEVEX.QueryParameter>(),
                GridColumns = GridColumns,
                GridButtons = GridButtons
            };

            // Same IN-list building as in GenerateChart: one placeholder parameter when no group
            // is ticked, otherwise one numbered parameter for each ticked group.
            if (!ReportingInYearVsTargetGradeViewModel.Groups.Where(a => a.Enabled).Any())
            {
                Grid.SQLQueryLoad += @"@Group";
                Grid.SQLQueryParameters.Add(new SELDEVEX.QueryParameter { Tag = "Group", ReplaceValue = "$%$%", DataType = System.Data.SqlDbType.VarChar });
            }
            var i = 1;
            foreach (CheckBoxList CheckBoxList in ReportingInYearVsTargetGradeViewModel.Groups.Where(a => a.Enabled))
            {
                Grid.SQLQueryLoad += @"@Group" + i + ",";
                Grid.SQLQueryParameters.Add(new QueryParameter { Tag = "@Group" + i, ReplaceValue = CheckBoxList.Code, DataType = System.Data.SqlDbType.VarChar });
                i++;
            }
            Grid.SQLQueryLoad = Grid.SQLQueryLoad.TrimEnd(',');
            Grid.SQLQueryLoad += @") AND LearningAimRef IN (";
            // An empty aim selection also falls back to a single placeholder parameter, so the IN
            // list is never empty.
            if (!ReportingInYearVsTargetGradeViewModel.LearningAims.Where(a => a.Enabled).Any())
            {
                Grid.SQLQueryLoad += @"@LearningAim";
                Grid.SQLQueryParameters.Add(new QueryParameter { Tag = "LearningAim", ReplaceValue = "$%$%", DataType = System.Data.SqlDbType.VarChar });
            }
            foreach (CheckBoxList CheckBoxList in ReportingInYearVsTargetGradeViewModel.LearningAims.Where(a => a.Enabled))
            {
                Grid.SQLQueryLoad += @"@" + (CheckBoxList.Code + ",");
                Grid.SQLQueryParameters.Add(new QueryParameter { Tag = CheckBoxList.Code, ReplaceValue = CheckBoxList.Code, DataType = System.Data.SqlDbType.VarChar });
            }
            Grid.SQLQueryLoad = Grid.SQLQueryLoad.TrimEnd(',');
            Grid.SQLQueryLoad += ") ORDER BY TeachingGroupCode, Surname";
            // Only {0} appears in this query, so only the completion filter is supplied. The CASE
            // in the SELECT shortens four known completion descriptions; any other description
            // shows as NULL.
            Grid.SQLQueryLoad = string.Format(Grid.SQLQueryLoad, CompletionFilter(ReportingInYearVsTargetGradeViewModel.ShowCompleted, ReportingInYearVsTargetGradeViewModel.ShowContinuing, ReportingInYearVsTargetGradeViewModel.ShowWithdrawn));
            // The year parameter is declared here as Char, while GenerateChart declares it as
            // VarChar.
            Grid.SQLQueryParameters.Add(new QueryParameter { Tag = "AcademicYearCode", ReplaceValue = URLHelper.GetViewedAcademicYearCode(), DataType = System.Data.SqlDbType.Char });
            Grid.SQLQueryParameters.Add(new QueryParameter { Tag = "FilterValue", ReplaceValue = ReportingInYearVsTargetGradeViewModel.FilterValue, DataType = System.Data.SqlDbType.VarChar });
            // Loads the rows into the grid using the EstActVAView type, after every parameter has
            // been added.
            Grid.InitialiseGrid<EstActVAView>();
            return Grid;
        }

        /// <summary>
        /// Post-back entry for the detail grid. It rebuilds a model from the request, reloads the
        /// checkbox lists, applies the posted tick states, then builds the grid again. It throws if
        /// any posted flag is missing or is not "True" or "False", because bool.Parse rejects those
        /// values.
        /// </summary>
        public static Grid RefreshGridInYearVsTargetGradeDetail()
        {
            var ReportingInYearVsTargetGradeViewModel = new ReportingInYearVsTargetGradeViewModel();
            // Request keys are the grid ID followed by HiddenVariables, HiddenVariables2 and so
            // on, matching the values set in CreateGridInYearVsTargetGradeDetail.
            ReportingInYearVsTargetGradeViewModel.FilterColumn = URLHelper.GetRequestValue("GridInYearVsTargetGradeDetailHiddenVariables");
            ReportingInYearVsTargetGradeViewModel.FilterValue = URLHelper.GetRequestValue("GridInYearVsTargetGradeDetailHiddenVariables2");
            ReportingInYearVsTargetGradeViewModel.ShowCompleted = bool.Parse(URLHelper.GetRequestValue("GridInYearVsTargetGradeDetailHiddenVariables3"));
            ReportingInYearVsTargetGradeViewModel.ShowContinuing = bool.Parse(URLHelper.GetRequestValue("GridInYearVsTargetGradeDetailHiddenVariables4"));
            ReportingInYearVsTargetGradeViewModel.ShowWithdrawn = bool.Parse(URLHelper.GetRequestValue("GridInYearVsTargetGradeDetailHiddenVariables5"));
            // CreateLists sets every Enabled flag to true; the loops below then overwrite them
            // with the posted states.
            ReportingInYearVsTargetGradeViewModel.CreateLists();
            int index = 0;
            // States are matched to checkboxes by position, so the lists must come back in the
            // same order and length as when the page was rendered.
            foreach (CheckBoxList CheckBoxList in ReportingInYearVsTargetGradeViewModel.Groups)
            {
                // A checked box posted together with its hidden companion field arrives as a value
                // such as "true,false", so only the first element is parsed.
                CheckBoxList.Enabled = bool.Parse(URLHelper.GetRequestValue("Groups[" + index + "].Enabled").Split(',')[0]);
                index++;
            }
            index = 0;
            foreach (CheckBoxList CheckBoxList in ReportingInYearVsTargetGradeViewModel.LearningAims)
            {
                CheckBoxList.Enabled = bool.Parse(URLHelper.GetRequestValue("LearningAims[" + index + "].Enabled").Split(',')[0]);
                index++;
            }
            return ReportingInYearVsTargetGradeViewModel.CreateGridInYearVsTargetGradeDetail(ReportingInYearVsTargetGradeViewModel);
        }

        /// <summary>
        /// Builds the per-group averages grid: average target points, average in-year points, and
        /// the in-year average's percentage difference from the target average. It uses the same
        /// filters as the detail grid but groups rows by TeachingGroupCode, with no paging or
        /// filter row.
        /// </summary>
        public static Grid CreateGridInYearVsTargetGradeAverage(ReportingInYearVsTargetGradeViewModel ReportingInYearVsTargetGradeViewModel)
        {
            // Build the columns
            var GridColumns = new List<GridColumn>();
            GridColumns.Add(new GridColumn { ColumnID = "TeachingGroupCode", ColumnName = "Group", Width = 3 });
            GridColumns.Add(new GridColumn { ColumnID = "AvgTargetPoints", ColumnName = "Avg Targ", Width = 3, CSSClass = "ColumnTarget" });
            GridColumns.Add(new GridColumn { ColumnID = "AvgInYearPoints", ColumnName = "Avg In Year", Width = 3, CSSClass = "ColumnProgress" });
            GridColumns.Add(new GridColumn { ColumnID = "InYearPercent", ColumnName = "In Year %", Width = 3 });
            var GridButtons = new List<GridButton>();

            // Each average is SUM divided by COUNT(ID), so rows with null points still count in
            // the divisor. InYearPercent is (avg in-year - avg target) / avg target * 100, for
            // example (44 - 40) / 40 * 100 = 10.00. It is NULL when the target sum is not above 0,
            // which avoids dividing by zero.
            var Grid = new Grid
            {
                HasFilter = false,
                HasPager = false,
                HasAddNewButton = false,
                HasScrollHeader = true,
                GridButtonWidth = "0",
                HasExportPDFButton = true,
                HasExportExcelButton = true,
                IsEditable = true,
                IsSelectable = false,
                Title = "Averages By Group",
                ID = "GridInYearVsTargetGradeAverage",
                DataListName = "EstActVAView",
                PrimaryKeyColumn = "ID",
                MethodController = "Search",
                MethodLoad = "GridInYearVsTargetGradeAverage",
                HiddenVariables = ReportingInYearVsTargetGradeViewModel.FilterColumn,
                HiddenVariables2 = ReportingInYearVsTargetGradeViewModel.FilterValue,
                HiddenVariables3 = ReportingInYearVsTargetGradeViewModel.ShowCompleted.ToString(),
                HiddenVariables4 = ReportingInYearVsTargetGradeViewModel.ShowContinuing.ToString(),
                HiddenVariables5 = ReportingInYearVsTargetGradeViewModel.ShowWithdrawn.ToString(),
                PostBackSelector = "#ReportingInYearVsTargetGradeTab input",
                SQLQueryLoad = @"SELECT TeachingGroupCode, CAST(SUM(MostRecentCollegeEstPoints) / COUNT(ID) AS DECIMAL(9,2)) AS AvgTargetPoints, CAST(SUM(IYMostRecentPoints) / COUNT(ID) AS DECIMAL(9,2)) AS AvgInYearPoints, CASE WHEN SUM(MostRecentCollegeEstPoints) > 0 THEN CAST((SUM(IYMostRecentPoints) / COUNT(ID) - SUM(MostRecentCollegeEstPoints)  / COUNT(ID)) / (SUM(MostRecentCollegeEstPoints) / COUNT(ID)) * 100 AS DECIMAL(9,2)) END AS InYearPercent FROM EstActVA WHERE AcademicYearID = @AcademicYearCode {0} AND " + QuoteColumn(ReportingInYearVsTargetGradeViewModel.FilterColumn) + " = @FilterValue AND TeachingGroupCode IN(",
                SQLQueryParameters = new List<SELDEVEX.QueryParameter>(),
                GridColumns = GridColumns,
                GridButtons = GridButtons
            };

            // Same group IN-list logic as the detail grid, including the single placeholder
            // parameter when nothing is ticked.
            if (!ReportingInYearVsTargetGradeViewModel.Groups.Where(a => a.Enabled).Any())
            {
                Grid.SQLQueryLoad += @"@Group";
                Grid.SQLQueryParameters.Add(new SELDEVEX.QueryParameter { Tag = "Group", ReplaceValue = "$%$%", DataType = System.Data.SqlDbType.VarChar });
            }
            var i = 1;
            foreach (CheckBoxList CheckBoxList in ReportingInYearVsTargetGradeViewModel.Groups.Where(a => a.Enabled))
            {
                Grid.SQLQueryLoad += @"@Group" + i + ",";
                Grid.SQLQueryParameters.Add(new QueryParameter { Tag = "@Group" + i, ReplaceValue = CheckBoxList.Code, DataType = System.Data.SqlDbType.VarChar });
                i++;
            }
            Grid.SQLQueryLoad = Grid.SQLQueryLoad.TrimEnd(',');
            Grid.SQLQueryLoad += @") AND LearningAimRef IN (";
            if (!ReportingInYearVsTargetGradeViewModel.LearningAims.Where(a => a.Enabled).Any())
            {
                Grid.SQLQueryLoad += @"@LearningAim";
                Grid.SQLQueryParameters.Add(new QueryParameter { Tag = "LearningAim", ReplaceValue = "$%$%", DataType = System.Data.SqlDbType.VarChar });
            }
            foreach (CheckBoxList CheckBoxList in ReportingInYearVsTargetGradeViewModel.LearningAims.Where(a => a.Enabled))
            {
                Grid.SQLQueryLoad += @"@" + (CheckBoxList.Code + ",");
                Grid.SQLQueryParameters.Add(new QueryParameter { Tag = CheckBoxList.Code, ReplaceValue = CheckBoxList.Code, DataType = System.Data.SqlDbType.VarChar });
            }
            Grid.SQLQueryLoad = Grid.SQLQueryLoad.TrimEnd(',');
            // GROUP BY replaces the detail grid's ORDER BY, so each output row is one teaching
            // group.
            Grid.SQLQueryLoad += ") GROUP BY TeachingGroupCode";
            // Only the completion filter is formatted in; this query has no colour slot.
            Grid.SQLQueryLoad = string.Format(Grid.SQLQueryLoad, CompletionFilter(ReportingInYearVsTargetGradeViewModel.ShowCompleted, ReportingInYearVsTargetGradeViewModel.ShowContinuing, ReportingInYearVsTargetGradeViewModel.ShowWithdrawn));
            Grid.SQLQueryParameters.Add(new QueryParameter { Tag = "AcademicYearCode", ReplaceValue = URLHelper.GetViewedAcademicYearCode(), DataType = System.Data.SqlDbType.Char });
            Grid.SQLQueryParameters.Add(new QueryParameter { Tag = "FilterValue", ReplaceValue = ReportingInYearVsTargetGradeViewModel.FilterValue, DataType = System.Data.SqlDbType.VarChar });
            Grid.InitialiseGrid<EstActVAView>();
            return Grid;
        }

        /// <summary>
        /// Post-back entry for the averages grid. It reads the same five posted values under this
        /// grid's own ID prefix, reloads the lists and applies the tick states by position, as the
        /// detail refresh does.
        /// </summary>
        public static Grid RefreshGridInYearVsTargetGradeAverage()
        {
            var ReportingInYearVsTargetGradeViewModel = new ReportingInYearVsTargetGradeViewModel();
            ReportingInYearVsTargetGradeViewModel.FilterColumn = URLHelper.GetRequestValue("GridInYearVsTargetGradeAverageHiddenVariables");
            ReportingInYearVsTargetGradeViewModel.FilterValue = URLHelper.GetRequestValue("GridInYearVsTargetGradeAverageHiddenVariables2");
            ReportingInYearVsTargetGradeViewModel.ShowCompleted = bool.Parse(URLHelper.GetRequestValue("GridInYearVsTargetGradeAverageHiddenVariables3"));
            ReportingInYearVsTargetGradeViewModel.ShowContinuing = bool.Parse(URLHelper.GetRequestValue("GridInYearVsTargetGradeAverageHiddenVariables4"));
            ReportingInYearVsTargetGradeViewModel.ShowWithdrawn = bool.Parse(URLHelper.GetRequestValue("GridInYearVsTargetGradeAverageHiddenVariables5"));
            // Lists are reloaded here because the posted request carries only tick states, not the
            // codes they belong to.
            ReportingInYearVsTargetGradeViewModel.CreateLists();
            int index = 0;
            foreach (CheckBoxList CheckBoxList in ReportingInYearVsTargetGradeViewModel.Groups)
            {
                CheckBoxList.Enabled = bool.Parse(URLHelper.GetRequestValue("Groups[" + index + "].Enabled").Split(',')[0]);
                index++;
            }
            index = 0;
            // Aim states are read by index in the same way as groups; a missing key or a value
            // other than true or false makes bool.Parse throw.
            foreach (CheckBoxList CheckBoxList in ReportingInYearVsTargetGradeViewModel.LearningAims)
            {
                CheckBoxList.Enabled = bool.Parse(URLHelper.GetRequestValue("LearningAims[" + index + "].Enabled").Split(',')[0]);
                index++;
            }
            return ReportingInYearVsTargetGradeViewModel.CreateGridInYearVsTargetGradeAverage(ReportingInYearVsTargetGradeViewModel);
        }
        #endregion
    }
}
