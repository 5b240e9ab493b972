/*
 * Builds a report over EngMat_Enrolment_InYear for the viewed academic year and one filter column
 * and value: learning aim and teaching group checkbox lists, a column chart of each student's
 * IYProgressMostRecent value coloured by teaching group, and a paged detail grid of the same
 * students. CreateLists must fill Groups and LearningAims before the chart or grid is built,
 * because both turn the enabled entries into parameterised IN lists. Initialise does this with
 * every box ticked, while Refresh keeps lists already set on the model. The three completion flags
 * add a CompletionID filter to both queries. The grid carries the filter and flags in hidden
 * variables, and RefreshGridInYearVsStartPointsDetail reads them back from the request to rebuild
 * the grid.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Text;
using System.Text.RegularExpressions;

namespace OneGradeWeb
{
    /// <summary>
    /// Holds the filter, the checkbox lists and the built chart and grid for one rendering of the
    /// report; the methods below read and write these properties directly.
    /// </summary>
    public class ReportingEMCappedInYearViewModel
    {
        /// <summary>
        /// Column name that is concatenated into every SQL query here (through SafeColumnName),
        /// while FilterValue is always passed as a parameter.
        /// </summary>
        public string FilterColumn { get; set; }
        public string FilterValue { get; set; }
        public List<CheckBoxList> Groups { get; set; }
        public List<CheckBoxList> LearningAims { get; set; }

        /// <summary>
        /// Continuing and completed enrolments are shown by default and withdrawn ones are hidden,
        /// which sets the default CompletionID list to 1,2.
        /// </summary>
        public bool ShowCompleted { get; set; } = true;
        public bool ShowContinuing { get; set; } = true;
        public bool ShowWithdrawn { get; set; }
        public SELDEVEX.DashboardSectionGraph Chart { get; set; }
        /// <summary>
        /// Mean of the charted YValue column; set only when the chart query returns rows, so it
        /// otherwise keeps its previous value, which is 0 on a new instance.
        /// </summary>
        public decimal AverageChartValue { get; set; }
        
        public SELDEVEX.Grid GridInYearVsStartPointsDetail { get; set; }

        /// <summary>
        /// Order matters: CreateLists replaces both lists with every entry enabled, and only then
        /// can the chart and grid read them.
        /// </summary>
        public void Initialise()
        {
            CreateLists();
            Chart = GenerateChart();
            GridInYearVsStartPointsDetail = CreateGridInYearVsStartPointsDetail(this);
        }

        /// <summary>
        /// Rebuilds the chart and grid from whatever lists are already on the model, without
        /// re-querying them.
        /// </summary>
        public void Refresh()
        {
            // Null lists become empty so the Where calls in GenerateChart and the grid builder do
            // not throw; empty lists then fall back to the placeholder parameters there.
            if (Groups == null)
            {
                Groups = new List<CheckBoxList>();
            }
            if (LearningAims == null)
            {
                LearningAims = new List<CheckBoxList>();
            }

            Chart = GenerateChart();
            GridInYearVsStartPointsDetail = CreateGridInYearVsStartPointsDetail(this);
        }

        /// <summary>
        /// Leaves a plain identifier as it is and otherwise wraps the name in square brackets,
        /// doubling any closing bracket: "Group Code" becomes "[Group Code]" and "a]b" becomes
        /// "[a]]b]". Null or empty input is returned unchanged.
        /// </summary>
        private static string SafeColumnName(string ColumnName)
        {
            if (String.IsNullOrEmpty(ColumnName) || Regex.IsMatch(ColumnName, "^[A-Za-z_][A-Za-z0-9_]*$"))
            {
                return ColumnName;
            }
            return "[" + ColumnName.Replace("]", "]]") + "]";
        }

        public void CreateLists()
        {
            // Fetches the distinct aim and group pairs for the year and filter; COALESCE keeps a
            // group with no title as "CODE ()" instead of turning the whole concatenation NULL.
            string TeachingGroupCourseRef = "SELECT DISTINCT LearningAimRef, LearningAimRef + ' (' + LearningAimRefTitle + ')' AS LearningAimTitle, TeachingGroupCode, TeachingGroupCode + ' (' + COALESCE(TeachingGroupTitle,'') + ')' AS TeachingGroupTitle FROM EngMat_Enrolment_InYear WHERE AcademicYearID = @AcademicYearCode AND " + SafeColumnName(FilterColumn) + " = @FilterValue";

            SELDEVEX.DataHelper TeachingGroupCourseRefHelper = new SELDEVEX.DataHelper();
            TeachingGroupCourseRefHelper.SQLQuery = TeachingGroupCourseRef;
            TeachingGroupCourseRefHelper.AddParameter("AcademicYearCode", SELDEVEX.URLHelper.GetViewedAcademicYearCode(), SqlDbType.VarChar);
            TeachingGroupCourseRefHelper.AddParameter("FilterValue", FilterValue, SqlDbType.VarChar);

            List<EstActVAView> TeachingGroupCourseRefAll = TeachingGroupCourseRefHelper.CreateList<EstActVAView>();

            Groups = new List<CheckBoxList>();
            LearningAims = new List<CheckBoxList>();
            // One checkbox per distinct LearningAimRef, named from the first row with that ref and
            // ticked by default.
            foreach (IGrouping<string, EstActVAView> EstActVA in TeachingGroupCourseRefAll.GroupBy(a => a.LearningAimRef))
            {
                LearningAims.Add(new CheckBoxList()
                {
                    Code = EstActVA.Key,
                    Name = TeachingGroupCourseRefAll.Where(a => a.LearningAimRef == EstActVA.Key).FirstOrDefault().LearningAimTitle,
                    Enabled = true,
                });
            }

            // The 1-based position of each group in ascending code order becomes its colour. Rows
            // with a null group code are left out, which matches the chart query's DENSE_RANK over
            // the same non-null groups, so a group keeps one colour in the list and the chart.
            int i = 1;
            foreach (IGrouping<string, EstActVAView> EstActVA in TeachingGroupCourseRefAll.Where(a => a.TeachingGroupCode != null).OrderBy(a => a.TeachingGroupCode).GroupBy(a => a.TeachingGroupCode))
            {
                Groups.Add(new CheckBoxList()
                {
                    Code = EstActVA.Key,
                    Name = TeachingGroupCourseRefAll.Where(a => a.TeachingGroupCode == EstActVA.Key).FirstOrDefault().TeachingGroupTitle,
                    Enabled = true,
                    Colour = (OneGradeEnum.GraphColumnColour)i
                });
                i++;
            }
        }

        /// <summary>
        /// Builds the column chart definition, composes its SQL from the current lists and flags,
        /// and then initialises the graph, which loads DashboardData; the axis and average values
        /// are worked out from that data afterwards.
        /// </summary>
        public SELDEVEX.DashboardSectionGraph GenerateChart()
        {
            SELDEVEX.DashboardSectionGraph DashboardSectionGraph = new SELDEVEX.DashboardSectionGraph();

            SELDEVEX.DashboardSection DashboardSection = new SELDEVEX.DashboardSection();
            DashboardSection.HasButtons = false;
            DashboardSectionGraph.DashboardSection = DashboardSection;

            SELDEVEX.DashboardSectionView DashboardSectionView = new SELDEVEX.DashboardSectionView();
            DashboardSection.DashboardSectionView = DashboardSectionView;
            DashboardSectionView.DashboardSectionID = 2;
            DashboardSectionView.DashboardSectionTypeCode = SELDEVEX.DashboardSection.dashboardSectionType.ColumnChart.ToString();
            DashboardSectionView.DashboardSectionName = "Student Progress - Teacher Judgement versus Start Points";
            DashboardSectionView.Height = 500;
            DashboardSectionView.ChartHasLegend = false;
            DashboardSectionView.ChartAreaWidth = 85;
            DashboardSectionView.ChartAreaHeight = 95;
            DashboardSectionView.ChartHAxisLabel = "Student";
            DashboardSectionView.ChartVAxisLabel = "In Year Progress";
            DashboardSectionView.ChartHasAnimation = false;
            DashboardSectionView.NumberToUseForZero = 0.01;

            List<SELDEVEX.DashboardSectionColumnView> DashboardSectionColumns = new List<SELDEVEX.DashboardSectionColumnView>();
            DashboardSectionColumns.Add(new SELDEVEX.DashboardSectionColumnView() { ColumnID = "StudentNameAndRef", ColumnName = "Student", IsStatisticalColumn = false });
            // FormatColumnBackColour points at the Colour column that ColourNumber adds to the
            // query, so each bar takes its group's colour.
            DashboardSectionColumns.Add(new SELDEVEX.DashboardSectionColumnView() { ColumnID = "YValue", ColumnName = "Capped In Year", IsStatisticalColumn = true, FormatColumnBackColour = "Colour" });
            DashboardSection.DashboardSectionColumns = DashboardSectionColumns;
            DashboardSection.SQLQueryParameters = new List<SELDEVEX.QueryParameter>();

            // {1} is later replaced by the Colour CASE expression and {0} by the completion
            // filter. The rank is computed in the inner query before the group and aim filters, so
            // unticking groups does not shift the colours of the others.
            DashboardSectionView.SQLQuery = "SELECT {1}, * FROM (SELECT DENSE_RANK() OVER (ORDER BY TeachingGroupCode) AS ColourNumber, '' AS Blank, StudentRef, Forenames + ' ' + Surname  AS StudentName, Forenames + ' ' + Surname + ' (' + StudentRef + ')' As StudentNameAndRef, TeachingGroupCode, LearningAimRef, CompletionID, IYProgressMostRecent AS YValue FROM EngMat_Enrolment_InYear WHERE AcademicYearID = @AcademicYearCode AND " + SafeColumnName(FilterColumn) + " = @FilterValue AND TeachingGroupCode IS NOT NULL) A WHERE YValue IS NOT NULL {0} AND TeachingGroupCode IN(";
            // With no group ticked, a single parameter holding the text $%$% keeps the IN list
            // from being empty, which SQL does not allow. The query then only matches a code equal
            // to that text.
            if (!Groups.Where(a => a.Enabled == true).Any())
            {
                DashboardSectionView.SQLQuery += "@Group";
                DashboardSection.SQLQueryParameters.Add(new SELDEVEX.QueryParameter() { Tag = "Group", ReplaceValue = "$%$%", DataType = SqlDbType.VarChar });
            }
            int i = 1;
            // Each ticked group gets its own numbered parameter; for groups A and B the text
            // becomes "IN(@Group1,@Group2," and the trailing comma is trimmed below.
            foreach (CheckBoxList CheckBoxList in Groups.Where(a => a.Enabled == true))
            {
                DashboardSectionView.SQLQuery += ("@Group" + i + ",");
                DashboardSection.SQLQueryParameters.Add(new SELDEVEX.QueryParameter() { Tag = "Group" + i, ReplaceValue = CheckBoxList.Code, DataType = SqlDbType.VarChar });
                i++;
            }
            DashboardSectionView.SQLQuery = DashboardSectionView.SQLQuery.TrimEnd(',');
            DashboardSectionView.SQLQuery += ") AND LearningAimRef IN (";
            // Same placeholder rule as for groups, applied to the learning aims.
            if (!LearningAims.Where(a => a.Enabled == true).Any())
            {
                DashboardSectionView.SQLQuery += "@LearningAim";
                DashboardSection.SQLQueryParameters.Add(new SELDEVEX.QueryParameter() { Tag = "LearningAim", ReplaceValue = "$%$%", DataType = SqlDbType.VarChar });
            }
            i = 1;
            foreach (CheckBoxList LearningAim in LearningAims.Where(a => a.Enabled == true))
            {
                DashboardSectionView.SQLQuery += ("@LearningAim" + i + ",");
                DashboardSection.SQLQueryParameters.Add(new SELDEVEX.QueryParameter() { Tag = "LearningAim" + i, ReplaceValue = LearningAim.Code, DataType = SqlDbType.VarChar });
                i++;
            }
            DashboardSectionView.SQLQuery = DashboardSectionView.SQLQuery.TrimEnd(',');
            DashboardSectionView.SQLQuery += ") ORDER BY TeachingGroupCode";
            // Format runs after all concatenation, so any brace in the text built above would be
            // read as a format item.
            DashboardSectionView.SQLQuery = String.Format(DashboardSectionView.SQLQuery, CompletionFilter(ShowCompleted, ShowContinuing, ShowWithdrawn), ColourNumber());

            DashboardSection.SQLQueryParameters.Add(new SELDEVEX.QueryParameter() { Tag = "AcademicYearCode", ReplaceValue = SELDEVEX.URLHelper.GetViewedAcademicYearCode(), DataType = SqlDbType.VarChar });
            DashboardSection.SQLQueryParameters.Add(new SELDEVEX.QueryParameter() { Tag = "FilterValue", ReplaceValue = FilterValue, DataType = SqlDbType.VarChar });

            // Initialise must come after every parameter is added, because it runs the query that
            // fills DashboardData.
            DashboardSectionGraph.Initialise();

            if (DashboardSection.DashboardData.Rows.Count > 0)
            {

                // Field<decimal> needs a non-null decimal value, which the query's "YValue IS NOT
                // NULL" condition provides for each row.
                decimal dblChartMaxValue = DashboardSection.DashboardData.AsEnumerable().Max(r => r.Field<decimal>("YValue"));
                decimal dblChartMinValue = DashboardSection.DashboardData.AsEnumerable().Min(r => r.Field<decimal>("YValue"));
                AverageChartValue = DashboardSection.DashboardData.AsEnumerable().Average(r => r.Field<decimal>("YValue"));
                // Largest distance from zero in either direction, padded by 10% and rounded up:
                // with a minimum of -3.2 and a maximum of 2 this gives 3.2, then ceiling(3.52) =
                // 4.
                decimal dblHighestChartValueBothWays = (Math.Abs(dblChartMinValue) > dblChartMaxValue ? Math.Abs(dblChartMinValue) : dblChartMaxValue);
                decimal DistanceToZero = Math.Ceiling(dblHighestChartValueBothWays * 1.1m);
                // When every value is positive the axis minimum is pinned at 0, and when every
                // value is negative the maximum is, so the zero line stays on the chart.
                if (dblChartMinValue > 0)
                {
                    DashboardSectionGraph.DashboardSection.DashboardSectionView.ChartMinVAxisValue = 0;
                }
                if (dblChartMaxValue < 0)
                {
                    DashboardSectionGraph.DashboardSection.DashboardSectionView.ChartMaxVAxisValue = 0;
                }

                // JavaScript is generated only when there is data, so an empty result returns a
                // graph with JSOutput left unset.
                DashboardSectionGraph.JSOutput = DashboardSectionGraph.GenerateJavascript();
            }

            return DashboardSectionGraph;
        }

        /// <summary>
        /// Turns the flags into a CompletionID IN list: 1 for continuing, 2 for completed, 3 and 6
        /// for withdrawn. Completed plus withdrawn gives " AND CompletionID IN(2,3,6)". With every
        /// flag false it returns an empty string, so the query applies no completion filter at all.
        /// </summary>
        public static string CompletionFilter(bool ShowCompleted, bool ShowContinuing, bool ShowWithdrawn)
        {
            string Filter = " AND CompletionID IN(";
            if (ShowContinuing)
            {
                Filter += "1,";
            }
            if (ShowCompleted)
            {
                Filter += "2,";
            }
            if (ShowWithdrawn)
            {
                Filter += "3,6,";
            }
            Filter = Filter.TrimEnd(',');
            Filter += ")";
            return (ShowContinuing || ShowCompleted || ShowWithdrawn) ? Filter : String.Empty;
        }

        /// <summary>
        /// Produces "CASE WHEN ColourNumber = 1 THEN '&lt;colour name&gt;' ... END AS Colour" for
        /// ranks 1 to 8 only, so a group ranked 9th or later gets a NULL Colour.
        /// </summary>
        public static string ColourNumber()
        {
            StringBuilder Colours = new StringBuilder();
            Colours.Append("CASE ");
            for (int i = 1; i <= 8; i++)
            {
                Colours.Append("WHEN ColourNumber = ");
                Colours.Append(i);
                Colours.Append(" THEN '");
                Colours.Append((OneGradeEnum.GraphColumnColour)i);
                Colours.Append("' ");
            }
            Colours.Append("END AS Colour");
            return Colours.ToString();
        }
        
        /// <summary>
        /// Static so that the refresh path can build the grid from a model rebuilt out of request
        /// values; it needs Groups and LearningAims to be non-null.
        /// </summary>
        public static SELDEVEX.Grid CreateGridInYearVsStartPointsDetail(ReportingEMCappedInYearViewModel ReportingEMCappedInYearViewModel)
        {
            List<SELDEVEX.GridColumn> GridColumns = new List<SELDEVEX.GridColumn>();
            GridColumns.Add(new SELDEVEX.GridColumn(){ ColumnID = "StudentRef", ColumnName = "Student Ref", Width = 1, CSSClass = "ColumnStudent" });
            GridColumns.Add(new SELDEVEX.GridColumn(){ ColumnID = "Forenames", ColumnName = "Forenames", Width = 2, CSSClass = "ColumnStudent" });
            GridColumns.Add(new SELDEVEX.GridColumn(){ ColumnID = "Surname", ColumnName = "Surname", Width = 1, CSSClass = "ColumnStudent" });
            GridColumns.Add(new SELDEVEX.GridColumn(){ ColumnID = "TeachingGroupCode", ColumnName = "Group Code", Width = 2, HasDropdownFilter = true, CSSClass = "ColumnCourse", TooltipColumnID = "TeachingGroupTitle" });
            GridColumns.Add(new SELDEVEX.GridColumn(){ ColumnID = "CompletionDescriptionShort", ColumnName = "Completion Status", Width = 1, CSSClass = "ColumnEnrolment", TooltipColumnID = "CompletionDescription" });
            GridColumns.Add(new SELDEVEX.GridColumn(){ ColumnID = "StartPoints_Grid", ColumnName = "Start Points", Width = 1, CSSClass = "ColumnTarget" });
            GridColumns.Add(new SELDEVEX.GridColumn(){ColumnID = "StartQOE_HighestGrade", ColumnName = "QoE Start Grade", Width = 1, CSSClass = "ColumnTarget" });
            GridColumns.Add(new SELDEVEX.GridColumn(){ColumnID = "StartQOE_HighestQualType", ColumnName = "QoE Start Qual Type", Width = 1, CSSClass = "ColumnTarget" });
            GridColumns.Add(new SELDEVEX.GridColumn(){ColumnID = "TargetGrade", ColumnName = "Target Grade", Width = 1, CSSClass = "ColumnTarget" });
            GridColumns.Add(new SELDEVEX.GridColumn(){ ColumnID = "TargetPoints", ColumnName = "Target Points", Width = 1, CSSClass = "ColumnTarget" });
            GridColumns.Add(new SELDEVEX.GridColumn(){ ColumnID = "MostRecentIYGrade", ColumnName = "Latest IY Grade", Width = 1, CSSClass = "ColumnProgress" });
            GridColumns.Add(new SELDEVEX.GridColumn(){ ColumnID = "MostRecentIYPoints", ColumnName = "Latest IY Points", Width = 1, CSSClass = "ColumnProgress" });
            GridColumns.Add(new SELDEVEX.GridColumn(){ ColumnID = "IYProgressMostRecent", ColumnName = "Latest In Year Progress (capped)", Width = 1, CSSClass = "ColumnEnrolment" });
            List<SELDEVEX.GridButton> GridButtons = new List<SELDEVEX.GridButton>();

            SELDEVEX.Grid Grid = new SELDEVEX.Grid();
            Grid.HasFilter = true;
            Grid.HasPager = true;
            Grid.HasAddNewButton = false;
            Grid.HasScrollHeader = true;
            Grid.GridButtonWidth = "0";
            Grid.HasExportPDFButton = true;
            Grid.HasExportExcelButton = true;
            Grid.IsEditable = true;
            Grid.IsSelectable = false;
            Grid.Title = "Details";
            Grid.ID = "GridInYearVsStartPointsDetail";
            Grid.DataListName = "EstActVAView";
            Grid.PrimaryKeyColumn = "ID";
            Grid.MethodController = "Search";
            Grid.MethodLoad = "GridInYearVsStartPointsDetail";
            // These hidden values round-trip the filter and the three flags. The refresh method
            // reads them back under the names of this grid ID followed by HiddenVariables,
            // HiddenVariables2 and so on, so the ID and the order must stay in step.
            Grid.HiddenVariables = ReportingEMCappedInYearViewModel.FilterColumn;
            Grid.HiddenVariables2 = ReportingEMCappedInYearViewModel.FilterValue;
            Grid.HiddenVariables3 = ReportingEMCappedInYearViewModel.ShowCompleted.ToString();
            Grid.HiddenVariables4 = ReportingEMCappedInYearViewModel.ShowContinuing.ToString();
            Grid.HiddenVariables5 = ReportingEMCappedInYearViewModel.ShowWithdrawn.ToString();
            Grid.PostBackSelector = "#ReportingEMCappedInYearTab input";

            List<SELDEVEX.QueryParameter> QueryParameters = new List<SELDEVEX.QueryParameter>();
            // Uses the same group, aim and completion filtering as the chart, with the completion
            // filter placed through the {0} slot, but it returns one row per enrolment sorted by
            // name.
            Grid.SQLQueryLoad = "SELECT StudentRef, Forenames, Surname, TeachingGroupCode, TeachingGroupTitle, CompletionStatus AS CompletionDescription, CASE CompletionStatus WHEN 'Continuing' THEN 'Cont' WHEN 'Completed' THEN 'Comp' WHEN 'Withdrawn' THEN 'WD' WHEN 'Temp Withdrawn' THEN 'Temp WD' END AS CompletionDescriptionShort, CAST(StartPoints AS VARCHAR) AS StartPoints_Grid, StartQOE_HighestGrade , StartQOE_HighestQualType,TargetGrade, TargetPoints, MostRecentIYGrade, MostRecentIYPoints, IYProgressMostRecent FROM EngMat_Enrolment_InYear WHERE AcademicYearID = @AcademicYearCode {0} AND " + SafeColumnName(ReportingEMCappedInYearViewModel.FilterColumn) + " = @FilterValue AND TeachingGroupCode IN(";
            // An empty group or aim selection falls back to the same $%$% placeholder parameter as
            // in the chart.
            if (!ReportingEMCappedInYearViewModel.Groups.Where(a => a.Enabled == true).Any())
            {
                Grid.SQLQueryLoad += "@Group";
                QueryParameters.Add(new SELDEVEX.QueryParameter() { Tag = "Group", ReplaceValue = "$%$%", DataType = SqlDbType.VarChar });
            }
            int i = 1;
            foreach (CheckBoxList CheckBoxList in ReportingEMCappedInYearViewModel.Groups.Where(a => a.Enabled == true))
            {
                Grid.SQLQueryLoad += ("@Group" + i + ",");
                QueryParameters.Add(new SELDEVEX.QueryParameter() { Tag = "@Group" + i, ReplaceValue = CheckBoxList.Code, DataType = SqlDbType.VarChar });
                i++;
            }
            Grid.SQLQueryLoad = Grid.SQLQueryLoad.TrimEnd(',');
            Grid.SQLQueryLoad += ") AND LearningAimRef IN (";
            if (!ReportingEMCappedInYearViewModel.LearningAims.Where(a => a.Enabled == true).Any())
            {
                Grid.SQLQueryLoad += "@LearningAim";
                QueryParameters.Add(new SELDEVEX.QueryParameter() { Tag = "LearningAim", ReplaceValue = "$%$%", DataType = SqlDbType.VarChar });
            }
            i = 1;
            foreach (CheckBoxList LearningAim in ReportingEMCappedInYearViewModel.LearningAims.Where(a => a.Enabled == true))
            {
                Grid.SQLQueryLoad += ("@LearningAim" + i + ",");
                QueryParameters.Add(new SELDEVEX.QueryParameter() { Tag = "LearningAim" + i, ReplaceValue = LearningAim.Code, DataType = SqlDbType.VarChar });
                i++;
            }
            Grid.SQLQueryLoad = Grid.SQLQueryLoad.TrimEnd(',');
            Grid.SQLQueryLoad += ") ORDER BY Surname, Forenames";
            // Only the completion filter is substituted here, because this query has no colour
            // slot.
            Grid.SQLQueryLoad = String.Format(Grid.SQLQueryLoad, CompletionFilter(ReportingEMCappedInYearViewModel.ShowCompleted, ReportingEMCappedInYearViewModel.ShowContinuing, ReportingEMCappedInYearViewModel.ShowWithdrawn));

            QueryParameters.Add(new SELDEVEX.QueryParameter() { Tag = "AcademicYearCode", ReplaceValue = SELDEVEX.URLHelper.GetViewedAcademicYearCode(), DataType = SqlDbType.Char });
            QueryParameters.Add(new SELDEVEX.QueryParameter() { Tag = "FilterValue", ReplaceValue = ReportingEMCappedInYearViewModel.FilterValue, DataType = SqlDbType.VarChar });
            Grid.SQLQueryParameters = QueryParameters;

            Grid.GridColumns = GridColumns;
            Grid.GridButtons = GridButtons;
            // The parameters and columns must be assigned before InitialiseGrid, which loads the
            // rows as EstActVAView.
            Grid.InitialiseGrid<EstActVAView>();
            return Grid;
        }
        /// <summary>
        /// Rebuilds the model from the posted hidden variables; Boolean.Parse throws if a flag is
        /// not "True" or "False".
        /// </summary>
        public static SELDEVEX.Grid RefreshGridInYearVsStartPointsDetail()
        {
            ReportingEMCappedInYearViewModel ReportingEMCappedInYearViewModel = new ReportingEMCappedInYearViewModel();
            ReportingEMCappedInYearViewModel.FilterColumn = SELDEVEX.URLHelper.GetRequestValue("GridInYearVsStartPointsDetailHiddenVariables");
            ReportingEMCappedInYearViewModel.FilterValue = SELDEVEX.URLHelper.GetRequestValue("GridInYearVsStartPointsDetailHiddenVariables2");
            ReportingEMCappedInYearViewModel.ShowCompleted = Boolean.Parse(SELDEVEX.URLHelper.GetRequestValue("GridInYearVsStartPointsDetailHiddenVariables3"));
            ReportingEMCappedInYearViewModel.ShowContinuing = Boolean.Parse(SELDEVEX.URLHelper.GetRequestValue("GridInYearVsStartPointsDetailHiddenVariables4"));
            ReportingEMCappedInYearViewModel.ShowWithdrawn = Boolean.Parse(SELDEVEX.URLHelper.GetRequestValue("GridInYearVsStartPointsDetailHiddenVariables5"));
            // CreateLists re-queries the lists with every entry enabled, and the loops below then
            // overwrite each tick state by position.
            ReportingEMCappedInYearViewModel.CreateLists();
            int i = 0;
            foreach (CheckBoxList CheckBoxList in ReportingEMCappedInYearViewModel.Groups)
            {
                // Only the first comma-separated part is parsed, so a posted value such as
                // "true,false" counts as true. Matching Groups[i] by index relies on CreateLists
                // returning the groups in the same order as when the page was rendered.
                CheckBoxList.Enabled = Boolean.Parse(SELDEVEX.URLHelper.GetRequestValue("Groups[" + i + "].Enabled").Split(',')[0]);
                i++;
            }
            i = 0;
            foreach (CheckBoxList CheckBoxList in ReportingEMCappedInYearViewModel.LearningAims)
            {
                CheckBoxList.Enabled = Boolean.Parse(SELDEVEX.URLHelper.GetRequestValue("LearningAims[" + i + "].Enabled").Split(',')[0]);
                i++;
            }
            // The grid is rebuilt with the posted selections.
            return CreateGridInYearVsStartPointsDetail(ReportingEMCappedInYearViewModel);
        }
    }
}
