/*
 * Builds a scatter chart and two grids that compare a teacher's in-year judgement and the final
 * grade against target, using EstActVA rows for the viewed academic year where the column named by
 * FilterColumn equals FilterValue. CreateLists first fills the Groups and LearningAims checkbox
 * lists from those rows. GenerateChart and the two grid builders then turn the enabled entries
 * into parameterised IN lists. Initialise runs the whole sequence with every box ticked, while
 * Refresh rebuilds the outputs from posted checkbox state. The static Refresh grid methods rebuild
 * a model from request values so that a grid can reload on its own.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Web;
using SELDEVEX;

namespace OneGradeWeb
{
    /// <summary>
    /// This model represents the inyear vs final grade report (chart and grids).
    /// It also holds the grids for those tab contents.
    /// </summary>
    public class ReportingInYearVsFinalGradeViewModel
    {
        /// <summary>
        /// The filter column used for the data.
        /// </summary>
        public string FilterColumn { get; set; }
        /// <summary>
        /// The filter value applied to the filter column of that specific grid.
        /// </summary>
        public string FilterValue { get; set; }
        /// <summary>
        /// Teaching-group checkboxes, one per distinct non-null TeachingGroupCode, in code order;
        /// only entries with Enabled true reach the IN lists of the chart and grid queries.
        /// </summary>
        public List<CheckBoxList> Groups { get; set; }
        /// <summary>
        /// Learning-aim checkboxes, one per distinct LearningAimRef; each Code also becomes a query
        /// parameter name, so only enabled aims are filtered on.
        /// </summary>
        public List<CheckBoxList> LearningAims { get; set; }
        /// <summary>
        /// The chart.
        /// </summary>
        public SELDEVEX.DashboardSectionGraph Chart { get; set; }
        /// <summary>
        /// The details grid below the chart.
        /// </summary>
        public Grid GridInYearVsFinalGradeDetail { get; set; }
        /// <summary>
        /// The details averages grid below the details.
        /// </summary>
        public Grid GridInYearVsFinalGradeAverage { get; set; }

        /// <summary>
        /// Initialise view.
        /// </summary>
        public void Initialise()
        {
            // CreateLists must run first, because GenerateChart and both grid builders read Groups
            // and LearningAims; FilterColumn and FilterValue must already be set, since
            // CreateLists queries with them.
            CreateLists();
            Chart = GenerateChart();
            GridInYearVsFinalGradeDetail = CreateGridInYearVsFinalGradeDetail(this);
            GridInYearVsFinalGradeAverage = CreateGridInYearVsFinalGradeAverage(this);
        }

        /// <summary>
        /// Refresh the values of the statistcis after a change in view.
        /// </summary>
        public void Refresh()
        {
            // A posted view model may arrive without groups or learning aims. Empty lists let
            // GenerateChart and the grids query them without a null check, and then they fall back
            // to the single placeholder item.
            if (Groups == null)
            {
                Groups = new List<CheckBoxList>();
            }
            if (LearningAims == null)
            {
                LearningAims = new List<CheckBoxList>();
            }

            // Unlike Initialise, the lists are not rebuilt here, so the posted Enabled flags
            // decide which groups and aims appear in the chart and grids.
            Chart = GenerateChart();
            GridInYearVsFinalGradeDetail = CreateGridInYearVsFinalGradeDetail(this);
            GridInYearVsFinalGradeAverage = CreateGridInYearVsFinalGradeAverage(this);
        }

        /// <summary>
        /// Quotes a column name so it can be placed safely in a query.
        /// </summary>
        private static string QuoteColumnName(string columnName)
        {
            // A column name cannot be passed as a SQL parameter, so it is bracket-quoted and any
            // closing bracket is doubled, e.g. "Dept]X" becomes "[Dept]]X]"; a null name becomes
            // "[]".
            return "[" + (columnName ?? "").Replace("]", "]]") + "]";
        }

        /// <summary>
        /// Create the group and llearning aim lists
        /// </summary>
        public void CreateLists()
        {
            DataHelper DataHelper = new DataHelper();
            // The DISTINCT covers aim and group together, so one learning aim comes back once for
            // each group it is taught in; the GroupBy steps below collapse these repeats.
            DataHelper.SQLQuery = $"SELECT DISTINCT LearningAimRef, LearningAimRef + ' (' + LearningAimTitle + ')' AS LearningAimTitle, TeachingGroupCode, TeachingGroupCode + ' (' + COALESCE(TeachingGroupTitle,'') + ')' AS TeachingGroupTitle FROM EstActVA WHERE AcademicYearID = @AcademicYearCode AND {QuoteColumnName(FilterColumn)} = @FilterValue";
            DataHelper.AddParameter("AcademicYearCode", URLHelper.GetViewedAcademicYearCode(), SqlDbType.VarChar);
            DataHelper.AddParameter("FilterValue", FilterValue, SqlDbType.VarChar);
            // Each row carries both aim and group fields; the same list feeds both checkbox lists
            // below.
            List<EstActVAView> costCentreSummaryGroupModules = DataHelper.CreateList<EstActVAView>();

            // Both lists are replaced outright, so any earlier Enabled choices are lost and every
            // entry starts ticked.
            Groups = new List<CheckBoxList>();
            LearningAims = new List<CheckBoxList>();

            // Learning aims keep the order in which the query returned them and are not sorted;
            // the refresh methods match posted checkboxes by this position.
            foreach (var EstActVA in costCentreSummaryGroupModules.GroupBy(a => a.LearningAimRef))
            {
                // FirstOrDefault cannot return null here, because the key came from that same
                // list; the title is taken from the first row carrying that aim.
                LearningAims.Add(new CheckBoxList
                {
                    Code = EstActVA.Key,
                    Name = costCentreSummaryGroupModules.Where(a => a.LearningAimRef == EstActVA.Key).FirstOrDefault().LearningAimTitle,
                    Enabled = true
                });
            }

            // Colours are numbered from 1 in TeachingGroupCode order, the same numbering
            // DENSE_RANK over TeachingGroupCode gives each row in the chart query, e.g. the third
            // group by code gets colour 3.
            int i = 1;
            // Rows without a group are dropped to match the chart query's TeachingGroupCode IS NOT
            // NULL; sorting before GroupBy fixes the order in which groups are listed and
            // numbered.
            foreach (var EstActVA in costCentreSummaryGroupModules.Where(a => a.TeachingGroupCode != null).OrderBy(a => a.TeachingGroupCode).GroupBy(a => a.TeachingGroupCode))
            {
                Groups.Add(new CheckBoxList
                {
                    Code = EstActVA.Key,
                    Name = costCentreSummaryGroupModules.Where(a => a.TeachingGroupCode == EstActVA.Key).FirstOrDefault().TeachingGroupTitle,
                    Enabled = true,
                    Colour = (OneGradeEnum.GraphColumnColour)i
                });
                i++;
            }
        }


        /// <summary>
        /// This function dynamically generates the graph for the view based on current statistics.
        /// </summary>
        public SELDEVEX.DashboardSectionGraph GenerateChart()
        {
            SELDEVEX.DashboardSectionGraph DashboardSectionGraph = new SELDEVEX.DashboardSectionGraph();
            DashboardSectionGraph.DashboardSection = new SELDEVEX.DashboardSection();
            DashboardSectionGraph.DashboardSection.HasButtons = false;
            DashboardSectionGraph.DashboardSection.DashboardSectionView = new SELDEVEX.DashboardSectionView();
            DashboardSectionGraph.DashboardSection.DashboardSectionView.DashboardSectionID = 1;
            // A scatter chart with a trendline: each point is one student, with X the in-year
            // judgement versus target and Y the final grade versus target.
            DashboardSectionGraph.DashboardSection.DashboardSectionView.DashboardSectionTypeCode = SELDEVEX.DashboardSection.dashboardSectionType.ScatterChart.ToString();
            DashboardSectionGraph.DashboardSection.DashboardSectionView.DashboardSectionName = "Student Performance - Teacher Judgement and Final Grade versus Target";
            DashboardSectionGraph.DashboardSection.DashboardSectionView.Height = 500;
            DashboardSectionGraph.DashboardSection.DashboardSectionView.ChartHasLegend = false;
            DashboardSectionGraph.DashboardSection.DashboardSectionView.ChartAreaWidth = 85;
            DashboardSectionGraph.DashboardSection.DashboardSectionView.ChartHAxisLabel = "<<<    Teacher Judgement vs Target    >>>";
            DashboardSectionGraph.DashboardSection.DashboardSectionView.ChartVAxisLabel = "<<<    Final Grade vs Target    >>>";
            DashboardSectionGraph.DashboardSection.DashboardSectionView.ChartHasTrendline = true;
            DashboardSectionGraph.DashboardSection.DashboardSectionView.ChartPointSize = 5;
            DashboardSectionGraph.DashboardSection.DashboardSectionView.TooltipColumn = "StudentNameAndRef";
            DashboardSectionGraph.DashboardSection.DashboardSectionView.DashboardSectionDescription =
                  "<b>Top-Right</b> Quadrant: &nbsp; &nbsp;"
                + " Teacher Predicted <b>Above</b> Target and Student Achieved <b>Above</b> Target. "
                + "</br><b>Lower-Left</b> Quadrant: &nbsp;"
                + " Teacher Predicted <b>Below</b> Target and Student Achieved <b>Below</b> Target. "
                + "</br><b>Top-Left</b> Quadrant: &nbsp; &nbsp; &nbsp;"
                + " Teacher Predicted <b>Below</b> Target but Student Achieved <b>Above</b> Target. "
                + "</br> <b>Lower-Right</b> Quadrant: Teacher Predicted <b>Above</b> Target but Student Achieved <b>Below</b> Target.";
            // The Colour format column on YValue links each point to the colour column that
            // string.Format inserts into the query below.
            DashboardSectionGraph.DashboardSection.DashboardSectionColumns = new List<SELDEVEX.DashboardSectionColumnView>
            {
                new SELDEVEX.DashboardSectionColumnView
                {
                    ColumnID = "XValue",
                    ColumnName = "Teacher Judgement",
                    IsStatisticalColumn = true
                },
                new SELDEVEX.DashboardSectionColumnView
                {
                    ColumnID = "YValue",
                    ColumnName = "Final Grade",
                    IsStatisticalColumn = true,
                    FormatColumnBackColour = "Colour"
                },
            };
            // Parameters are collected here, in step with the SQL text below, so each placeholder
            // written into the query has a matching entry.
            DashboardSectionGraph.DashboardSection.SQLQueryParameters = new List<SELDEVEX.QueryParameter>();
            // DENSE_RANK runs in the inner query before the outer query filters groups, so a
            // group's colour number stays the same when other groups are unticked. For va_type
            // 'nograde', YValue is 0 for OutcomeID 1 and -1 for OutcomeID 3, and NULL otherwise;
            // the outer WHERE then drops the NULL rows. The {0} token is left for string.Format.
            DashboardSectionGraph.DashboardSection.DashboardSectionView.SQLQuery =
                  "SELECT {0}, * FROM "
                + "(SELECT DENSE_RANK() OVER (ORDER BY TeachingGroupCode) AS ColourNumber, StudentRef, Forenames + ' ' + Surname As StudentName, Forenames + ' ' + Surname + ' (' + StudentRef + ')' As StudentNameAndRef, TeachingGroupCode, LearningAimRef, CompletionID, CAST(IYMostRecent_vs_RecentTarget AS DECIMAL(9,2)) AS XValue, CASE WHEN va_type = 'nograde' THEN CASE WHEN OutcomeID = 1 THEN 0 WHEN OutcomeID = 3 THEN -1 ELSE NULL END ELSE CAST(EnrolmentGradeVAScore_vs_MostRecent AS DECIMAL(9,2)) END AS YValue FROM EstActVA WHERE AcademicYearID = @AcademicYearCode AND " + QuoteColumnName(FilterColumn) + " = @FilterValue AND TeachingGroupCode IS NOT NULL)"
                + " A WHERE CompletionID = 2 AND XValue IS NOT NULL AND YValue IS NOT NULL AND TeachingGroupCode IN(";

            // With no group ticked, a single placeholder parameter is written in so that "IN(" is
            // not followed by an empty list, which would be invalid SQL.
            if (!Groups.Where(a => a.Enabled == true).Any())
            {
                DashboardSectionGraph.DashboardSection.DashboardSectionView.SQLQuery += "@Group";
                DashboardSectionGraph.DashboardSection.SQLQueryParameters.Add(new SELDEVEX.QueryParameter
                {
                    Tag = "Group",
                    ReplaceValue = "$%$%",
                    DataType = SqlDbType.VarChar
                });
            }

            // Parameter names are numbered from 1, giving e.g. "@Group1,@Group2," for two ticked
            // groups.
            int i = 1;
            foreach (CheckBoxList CheckBoxList in Groups.Where(a => a.Enabled == true))
            {
                // Each entry ends with a comma, and the TrimEnd below removes the last one.
                DashboardSectionGraph.DashboardSection.DashboardSectionView.SQLQuery += "@Group" + i + ",";
                DashboardSectionGraph.DashboardSection.SQLQueryParameters.Add(new SELDEVEX.QueryParameter
                {
                    Tag = "Group" + i,
                    ReplaceValue = CheckBoxList.Code,
                    DataType = SqlDbType.VarChar
                });
                i++;
            }
            // Removes the trailing comma, so "IN(@Group1,@Group2," becomes "IN(@Group1,@Group2";
            // the placeholder branch adds no comma, so nothing is trimmed there.
            DashboardSectionGraph.DashboardSection.DashboardSectionView.SQLQuery = DashboardSectionGraph.DashboardSection.DashboardSectionView.SQLQuery.TrimEnd(',');
            DashboardSectionGraph.DashboardSection.DashboardSectionView.SQLQuery += ") AND LearningAimRef IN (";

            // The same empty-list guard is applied to learning aims.
            if (!LearningAims.Where(a => a.Enabled == true).Any())
            {
                DashboardSectionGraph.DashboardSection.DashboardSectionView.SQLQuery += "@LearningAim";
                DashboardSectionGraph.DashboardSection.SQLQueryParameters.Add(new SELDEVEX.QueryParameter
                {
                    Tag = "LearningAim",
                    ReplaceValue = "$%$%",
                    DataType = SqlDbType.VarChar
                });
            }

            // Aim codes are used directly as parameter names rather than numbered ones; this
            // relies on each code being distinct, which the GroupBy in CreateLists provides.
            foreach (CheckBoxList LearningAim in LearningAims.Where(a => a.Enabled == true))
            {
                // e.g. aims "A1" and "B2" produce "@A1,@B2," before the comma is trimmed.
                DashboardSectionGraph.DashboardSection.DashboardSectionView.SQLQuery += "@" + LearningAim.Code + ",";
                DashboardSectionGraph.DashboardSection.SQLQueryParameters.Add(new SELDEVEX.QueryParameter
                {
                    Tag = LearningAim.Code,
                    ReplaceValue = LearningAim.Code,
                    DataType = SqlDbType.VarChar
                });
            }

            DashboardSectionGraph.DashboardSection.DashboardSectionView.SQLQuery = DashboardSectionGraph.DashboardSection.DashboardSectionView.SQLQuery.TrimEnd(',');
            DashboardSectionGraph.DashboardSection.DashboardSectionView.SQLQuery += ") ORDER BY TeachingGroupCode";
            // string.Format runs over the whole query text, so it must contain no other braces;
            // the ColourNumber result takes the {0} slot in the outer SELECT.
            DashboardSectionGraph.DashboardSection.DashboardSectionView.SQLQuery = string.Format(DashboardSectionGraph.DashboardSection.DashboardSectionView.SQLQuery, ReportingInYearVsTargetGradeViewModel.ColourNumber());

            // The academic year and filter value are added last; parameter order does not matter,
            // since each is matched by its tag.
            DashboardSectionGraph.DashboardSection.SQLQueryParameters.Add(new SELDEVEX.QueryParameter
            {
                Tag = "AcademicYearCode",
                ReplaceValue = URLHelper.GetViewedAcademicYearCode(),
                DataType = SqlDbType.VarChar
            });
            DashboardSectionGraph.DashboardSection.SQLQueryParameters.Add(new SELDEVEX.QueryParameter
            {
                Tag = "FilterValue",
                ReplaceValue = FilterValue,
                DataType = SqlDbType.VarChar
            });

            // Initialise is what runs the assembled query; the DashboardData read below exists
            // only after this call.
            DashboardSectionGraph.Initialise();

            // With no rows, the axis ranges and JSOutput are left unset, because Max and Min would
            // throw on an empty sequence.
            if (DashboardSectionGraph.DashboardSection.DashboardData.Rows.Count > 0)
            {
                // Field<decimal> would throw on a null, but the outer WHERE keeps only rows where
                // XValue and YValue are not null.
                decimal MaxHorizontal = DashboardSectionGraph.DashboardSection.DashboardData.AsEnumerable().Max(r => r.Field<decimal>("XValue"));
                decimal MinHorizontal = DashboardSectionGraph.DashboardSection.DashboardData.AsEnumerable().Min(r => r.Field<decimal>("XValue"));

                // Each axis uses the larger absolute extreme, so the range is symmetric around
                // zero and the four quadrants described above meet at the origin.
                decimal MaxHorizontalAxis = Math.Abs(MinHorizontal) > MaxHorizontal ? Math.Abs(MinHorizontal) : MaxHorizontal;
                // Adds 10% headroom, then rounds up, e.g. X from -2.3 to 1.5 gives 2.3 × 1.1 =
                // 2.53, which becomes 3, so the axis runs from -3 to 3.
                MaxHorizontalAxis = Math.Ceiling(MaxHorizontalAxis * 1.1M);


                decimal MaxVertical = DashboardSectionGraph.DashboardSection.DashboardData.AsEnumerable().Max(r => r.Field<decimal>("YValue"));
                decimal MinVertical = DashboardSectionGraph.DashboardSection.DashboardData.AsEnumerable().Min(r => r.Field<decimal>("YValue"));

                decimal MaxVerticalAxis = Math.Abs(MinVertical) > MaxVertical ? Math.Abs(MinVertical) : MaxVertical;
                MaxVerticalAxis = Math.Ceiling(MaxVerticalAxis * 1.1M);

                // The same limit is mirrored to negative, so zero sits in the middle of the
                // horizontal axis.
                DashboardSectionGraph.DashboardSection.DashboardSectionView.ChartMinHAxisValue = -1 * MaxHorizontalAxis;
                DashboardSectionGraph.DashboardSection.DashboardSectionView.ChartMaxHAxisValue = MaxHorizontalAxis;

                DashboardSectionGraph.DashboardSection.DashboardSectionView.ChartMinVAxisValue = -1 * MaxVerticalAxis;
                DashboardSectionGraph.DashboardSection.DashboardSectionView.ChartMaxVAxisValue = MaxVerticalAxis;

                // The script is produced only after the axis limits are set, so it includes them.
                DashboardSectionGraph.JSOutput = DashboardSectionGraph.GenerateJavascript();
            }

            // The graph is returned even without data; in that case JSOutput has not been set.
            return DashboardSectionGraph;
        }

        /// <summary>
        /// Creates the details grid.
        /// </summary>
        public static Grid CreateGridInYearVsFinalGradeDetail(ReportingInYearVsFinalGradeViewModel ReportingInYearVsFinalGradeViewModel)
        {
            List<GridColumn> GridColumns = new List<GridColumn>();
            // Column IDs must match the names selected in SQLQueryLoad below, e.g. the computed
            // aliases IYMostRecent_vs_RecentTarget2dp and EnrolmentGradeVAScore_vs_MostRecent.
            GridColumns.Add(new GridColumn { ColumnID = "StudentRef", ColumnName = "Student Ref", Width = 1, CSSClass = "ColumnStudent" });
            GridColumns.Add(new GridColumn { ColumnID = "Forenames", ColumnName = "Forenames", Width = 1, CSSClass = "ColumnStudent" });
            GridColumns.Add(new GridColumn { ColumnID = "Surname", ColumnName = "Surname", Width = 1, CSSClass = "ColumnStudent" });
            // Group Code has a dropdown filter, and its tooltip shows TeachingGroupTitle, which is
            // why the query selects that column even though no grid column shows it.
            GridColumns.Add(new GridColumn { ColumnID = "TeachingGroupCode", ColumnName = "Group Code", Width = 1, HasDropdownFilter = true, CSSClass = "ColumnCourse", TooltipColumnID = "TeachingGroupTitle" });
            GridColumns.Add(new GridColumn { ColumnID = "MostRecentCollegeEstGrade", ColumnName = "Target Grade", Width = 1, CSSClass = "ColumnTarget" });
            GridColumns.Add(new GridColumn { ColumnID = "MostRecentCollegeEstPoints2dp", ColumnName = "Target Points", Width = 1, CSSClass = "ColumnTarget" });
            GridColumns.Add(new GridColumn { ColumnID = "IYMostRecentGrade", ColumnName = "Latest IY Grade", Width = 1, CSSClass = "ColumnProgress" });
            GridColumns.Add(new GridColumn { ColumnID = "IYMostRecentPoints", ColumnName = "Latest IY Points", Width = 1, CSSClass = "ColumnProgress" });
            GridColumns.Add(new GridColumn { ColumnID = "EnrolmentGrade", ColumnName = "Final Grade", Width = 1, CSSClass = "ColumnEnrolment" });
            GridColumns.Add(new GridColumn { ColumnID = "EnrolmentPoints", ColumnName = "Final Points", Width = 1, CSSClass = "ColumnEnrolment" });
            GridColumns.Add(new GridColumn { ColumnID = "IYMostRecent_vs_RecentTarget2dp", ColumnName = "In Year Grade vs Target", Width = 1, CSSClass = "ColumnEnrolment" });
            GridColumns.Add(new GridColumn { ColumnID = "EnrolmentGradeVAScore_vs_MostRecent", ColumnName = "Final Grade vs Target", Width = 1, CSSClass = "ColumnEnrolment" });

            // No row buttons are defined, matching the GridButtonWidth of "0".
            List<GridButton> GridButtons = new List<GridButton>();

            // HiddenVariables and HiddenVariables2 carry the filter column and value with the
            // grid; RefreshGridInYearVsFinalGradeDetail reads them back from the request keys
            // formed from this ID plus those property names.
            Grid Grid = new Grid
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
                ID = "GridInYearVsFinalGradeDetail",
                DataListName = "EstActVAView",
                PrimaryKeyColumn = "ID",
                MethodController = "Search",
                MethodLoad = "GridInYearVsFinalGradeDetail",
                HiddenVariables = ReportingInYearVsFinalGradeViewModel.FilterColumn,
                HiddenVariables2 = ReportingInYearVsFinalGradeViewModel.FilterValue,
                PostBackSelector = "#ReportingInYearVsFinalGradeTab input"
            };

            List<SELDEVEX.QueryParameter> Parameters = new List<QueryParameter>();

            // The final-grade expression repeats the chart's YValue rule, so the grid and chart
            // agree for 'nograde' rows, but here rows with a NULL result are kept. The IN list is
            // completed below, in the same way as in GenerateChart.
            Grid.SQLQueryLoad = "SELECT StudentRef, Forenames, Surname, TeachingGroupCode, TeachingGroupTitle, PersonalTargetGrade, EnrolmentGrade, CAST(IYMostRecent_vs_RecentTarget AS DECIMAL(9,2)) AS IYMostRecent_vs_RecentTarget2dp, CASE WHEN va_type = 'nograde' THEN CASE WHEN OutcomeID = 1 THEN 0 WHEN OutcomeID = 3 THEN -1 ELSE NULL END ELSE CAST(EnrolmentGradeVAScore_vs_MostRecent AS DECIMAL(9,2)) END AS EnrolmentGradeVAScore_vs_MostRecent, MostRecentCollegeEstGrade, MostRecentCollegeEstPoints2dp, VAScore_vs_MostRecent2dp, EnrolmentPoints,  IYMostRecentGrade, IYMostRecentPoints FROM EstActVA WHERE AcademicYearID = @AcademicYearCode AND CompletionID = 2 AND " + QuoteColumnName(ReportingInYearVsFinalGradeViewModel.FilterColumn) + " = @FilterValue AND TeachingGroupCode IN(";

            // The same empty-list guard as the chart, so the IN list always has at least one
            // entry.
            if (!ReportingInYearVsFinalGradeViewModel.Groups.Where(a => a.Enabled == true).Any())
            {
                Grid.SQLQueryLoad += "@Group";
                Parameters.Add(new SELDEVEX.QueryParameter
                {
                    Tag = "Group",
                    ReplaceValue = "$%$%",
                    DataType = SqlDbType.VarChar
                });
            }
            int i = 1;
            // The numbering restarts at 1 for each query, so @Group1 always means the first ticked
            // group in Groups order.
            foreach (CheckBoxList CheckBoxList in ReportingInYearVsFinalGradeViewModel.Groups.Where(a => a.Enabled == true))
            {
                Grid.SQLQueryLoad += "@Group" + i + ",";
                Parameters.Add(new SELDEVEX.QueryParameter
                {
                    Tag = "@Group" + i,
                    ReplaceValue = CheckBoxList.Code,
                    DataType = SqlDbType.VarChar
                });
                i++;
            }
            // Drops the comma after the last group parameter before the list is closed.
            Grid.SQLQueryLoad = Grid.SQLQueryLoad.TrimEnd(',');
            Grid.SQLQueryLoad += ") AND LearningAimRef IN (";

            if (!ReportingInYearVsFinalGradeViewModel.LearningAims.Where(a => a.Enabled == true).Any())
            {
                Grid.SQLQueryLoad += "@LearningAim";
                Parameters.Add(new SELDEVEX.QueryParameter
                {
                    Tag = "LearningAim",
                    ReplaceValue = "$%$%",
                    DataType = SqlDbType.VarChar
                });
            }

            foreach (CheckBoxList LearningAim in ReportingInYearVsFinalGradeViewModel.LearningAims.Where(a => a.Enabled == true))
            {
                Grid.SQLQueryLoad += "@" + LearningAim.Code + ",";
                Parameters.Add(new SELDEVEX.QueryParameter
                {
                    Tag = LearningAim.Code,
                    ReplaceValue = LearningAim.Code,
                    DataType = SqlDbType.VarChar
                });
            }

            Grid.SQLQueryLoad = Grid.SQLQueryLoad.TrimEnd(',');
            // Rows are sorted by group, then surname, so each group's students appear together.
            Grid.SQLQueryLoad += ") ORDER BY TeachingGroupCode, Surname";

            // Unlike the chart, the academic year is passed here as Char rather than VarChar.
            Parameters.Add(new SELDEVEX.QueryParameter
            {
                Tag = "AcademicYearCode",
                ReplaceValue = URLHelper.GetViewedAcademicYearCode(),
                DataType = SqlDbType.Char
            });
            Parameters.Add(new SELDEVEX.QueryParameter
            {
                Tag = "FilterValue",
                ReplaceValue = ReportingInYearVsFinalGradeViewModel.FilterValue,
                DataType = SqlDbType.VarChar
            });

            // Query, parameters and columns must all be assigned before InitialiseGrid, which uses
            // them to build the grid.
            Grid.SQLQueryParameters = Parameters;
            Grid.GridColumns = GridColumns;
            Grid.GridButtons = GridButtons;
            Grid.InitialiseGrid<EstActVAView>();

            return Grid;
        }

        /// <summary>
        /// This function gets new grid details according to the filters you have applied to the graph and grid.
        /// </summary>
        /// <returns>Grid details.</returns>
        public static Grid RefreshGridInYearVsFinalGradeDetail()
        {
            // A fresh model is built, since a standalone grid reload has no posted view model,
            // only the individual request values.
            ReportingInYearVsFinalGradeViewModel ReportingInYearVsFinalGradeViewModel = new ReportingInYearVsFinalGradeViewModel();
            // These keys are the grid ID plus HiddenVariables and HiddenVariables2, the fields the
            // grid was created with.
            ReportingInYearVsFinalGradeViewModel.FilterColumn = URLHelper.GetRequestValue("GridInYearVsFinalGradeDetailHiddenVariables");
            ReportingInYearVsFinalGradeViewModel.FilterValue = URLHelper.GetRequestValue("GridInYearVsFinalGradeDetailHiddenVariables2");
            // Rebuilds the lists in the same order as when the page was rendered, so the posted
            // index i refers to the same group or aim as before.
            ReportingInYearVsFinalGradeViewModel.CreateLists();

            // Posted checkboxes are matched by position, so if the underlying data changed between
            // render and reload, a flag can land on a different entry.
            int i = 0;
            foreach (CheckBoxList CheckBoxList in ReportingInYearVsFinalGradeViewModel.Groups)
            {
                // Only the first comma-separated value is parsed, because a field can post several
                // values joined by commas, e.g. "true,false"; bool.Parse throws unless that first
                // part is "true" or "false".
                CheckBoxList.Enabled = bool.Parse(URLHelper.GetRequestValue("Groups[" + i + "].Enabled").Split(',')[0]);
                i++;
            }
            i = 0;
            foreach (CheckBoxList CheckBoxList in ReportingInYearVsFinalGradeViewModel.LearningAims)
            {
                CheckBoxList.Enabled = bool.Parse(URLHelper.GetRequestValue("LearningAims[" + i + "].Enabled").Split(',')[0]);
                i++;
            }
            // The grid is rebuilt with the same builder used on the first render, so its SQL and
            // columns are the same apart from the ticked selection.
            return CreateGridInYearVsFinalGradeDetail(ReportingInYearVsFinalGradeViewModel);
        }


        /// <summary>
        /// Creates the details average grid.
        /// </summary>
        public static Grid CreateGridInYearVsFinalGradeAverage(ReportingInYearVsFinalGradeViewModel ReportingInYearVsFinalGradeViewModel)
        {
            List<GridColumn> GridColumns = new List<GridColumn>();
            // Only TeachingGroupCode and the computed averages are returned, matching the GROUP BY
            // TeachingGroupCode at the end of the query.
            GridColumns.Add(new GridColumn { ColumnID = "TeachingGroupCode", ColumnName = "Group", Width = 2 });
            GridColumns.Add(new GridColumn { ColumnID = "AvgTargetPoints", ColumnName = "Avg Targ Pts", Width = 1, CSSClass = "ColumnTarget" });
            GridColumns.Add(new GridColumn { ColumnID = "AvgInYearPoints", ColumnName = "Avg In Year Pts", Width = 1, CSSClass = "ColumnProgress" });
            GridColumns.Add(new GridColumn { ColumnID = "InYearPercent", ColumnName = "In Year % Difference to Target", Width = 2 });
            GridColumns.Add(new GridColumn { ColumnID = "FinalPoints", ColumnName = "Avg Final Pts", Width = 2, CSSClass = "ColumnEnrolment" });
            GridColumns.Add(new GridColumn { ColumnID = "FinalPercent", ColumnName = "Final % Difference to Target", Width = 2 });
            GridColumns.Add(new GridColumn { ColumnID = "InYearFinalDifference", ColumnName = "Final % vs In Year % Difference", Width = 2 });

            List<GridButton> GridButtons = new List<GridButton>();

            Grid Grid = new Grid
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
                ID = "GridInYearVsFinalGradeAverage",
                DataListName = "EstActVAView",
                PrimaryKeyColumn = "ID",
                MethodController = "Search",
                MethodLoad = "GridInYearVsFinalGradeAverage",
                HiddenVariables = ReportingInYearVsFinalGradeViewModel.FilterColumn,
                HiddenVariables2 = ReportingInYearVsFinalGradeViewModel.FilterValue,
                PostBackSelector = "#ReportingInYearVsFinalGradeTab input"
            };

            List<SELDEVEX.QueryParameter> Parameters = new List<QueryParameter>();

            // Each average is a SUM divided by COUNT(ID). The percentages guard on SUM of target
            // points > 0, and are NULL otherwise, so there is no division by zero. Example: two
            // students with target sum 100 give an average of 50; an in-year sum of 110 gives 55,
            // so InYearPercent = (55 − 50) / 50 × 100 = 10.00; a final sum of 90 gives
            // FinalPercent = −10.00; InYearFinalDifference = −10 − 10 = −20.00.
            Grid.SQLQueryLoad = "SELECT TeachingGroupCode, CAST(SUM(MostRecentCollegeEstPoints) / COUNT(ID) AS DECIMAL(9,2)) AS AvgTargetPoints, CAST(SUM(IYMostRecentPoints) / COUNT(ID) AS DECIMAL(9,2)) AS AvgInYearPoints, CASE WHEN SUM(MostRecentCollegeEstPoints) > 0 THEN CAST((SUM(IYMostRecentPoints) / COUNT(ID) - SUM(MostRecentCollegeEstPoints)  / COUNT(ID)) / (SUM(MostRecentCollegeEstPoints) / COUNT(ID)) * 100 AS DECIMAL(9,2))END AS InYearPercent, CAST(SUM(EnrolmentPoints) / COUNT(ID) AS DECIMAL(9,2)) AS FinalPoints, CASE WHEN SUM(MostRecentCollegeEstPoints) > 0 THEN CAST((SUM(EnrolmentPoints) / COUNT(ID) - SUM(MostRecentCollegeEstPoints)  / COUNT(ID)) / (SUM(MostRecentCollegeEstPoints) / COUNT(ID)) * 100 AS DECIMAL(9,2)) END AS FinalPercent, CASE WHEN SUM(MostRecentCollegeEstPoints) > 0 THEN CAST((SUM(EnrolmentPoints) / COUNT(ID) - SUM(MostRecentCollegeEstPoints)  / COUNT(ID)) / (SUM(MostRecentCollegeEstPoints) / COUNT(ID)) * 100 AS DECIMAL(9,2)) - CAST((SUM(IYMostRecentPoints) / COUNT(ID) - SUM(MostRecentCollegeEstPoints)  / COUNT(ID)) / (SUM(MostRecentCollegeEstPoints) / COUNT(ID)) * 100 AS DECIMAL(9,2)) END AS InYearFinalDifference FROM EstActVA WHERE AcademicYearID = @AcademicYearCode AND CompletionID = 2 AND " + QuoteColumnName(ReportingInYearVsFinalGradeViewModel.FilterColumn) + " = @FilterValue AND TeachingGroupCode IN(";

            // Without this placeholder, an empty selection would leave "IN()" in the query, which
            // is invalid SQL.
            if (!ReportingInYearVsFinalGradeViewModel.Groups.Where(a => a.Enabled == true).Any())
            {
                Grid.SQLQueryLoad += "@Group";
                Parameters.Add(new SELDEVEX.QueryParameter
                {
                    Tag = "Group",
                    ReplaceValue = "$%$%",
                    DataType = SqlDbType.VarChar
                });
            }
            // The parameter numbering restarts at 1 for this query's group list.
            int i = 1;
            foreach (CheckBoxList CheckBoxList in ReportingInYearVsFinalGradeViewModel.Groups.Where(a => a.Enabled == true))
            {
                Grid.SQLQueryLoad += "@Group" + i + ",";
                Parameters.Add(new SELDEVEX.QueryParameter
                {
                    Tag = "@Group" + i,
                    ReplaceValue = CheckBoxList.Code,
                    DataType = SqlDbType.VarChar
                });
                i++;
            }
            Grid.SQLQueryLoad = Grid.SQLQueryLoad.TrimEnd(',');
            Grid.SQLQueryLoad += ") AND LearningAimRef IN (";

            if (!ReportingInYearVsFinalGradeViewModel.LearningAims.Where(a => a.Enabled == true).Any())
            {
                Grid.SQLQueryLoad += "@LearningAim";
                Parameters.Add(new SELDEVEX.QueryParameter
                {
                    Tag = "LearningAim",
                    ReplaceValue = "$%$%",
                    DataType = SqlDbType.VarChar
                });
            }

            foreach (CheckBoxList LearningAim in ReportingInYearVsFinalGradeViewModel.LearningAims.Where(a => a.Enabled == true))
            {
                Grid.SQLQueryLoad += "@" + LearningAim.Code + ",";
                Parameters.Add(new SELDEVEX.QueryParameter
                {
                    Tag = LearningAim.Code,
                    ReplaceValue = LearningAim.Code,
                    DataType = SqlDbType.VarChar
                });
            }

            Grid.SQLQueryLoad = Grid.SQLQueryLoad.TrimEnd(',');
            // Groups the rows so that each teaching group yields one row of averages; the group
            // filter above limits which groups appear.
            Grid.SQLQueryLoad += ") GROUP BY TeachingGroupCode";


            // The academic year uses Char, as in the detail grid.
            Parameters.Add(new SELDEVEX.QueryParameter
            {
                Tag = "AcademicYearCode",
                ReplaceValue = URLHelper.GetViewedAcademicYearCode(),
                DataType = SqlDbType.Char
            });
            Parameters.Add(new SELDEVEX.QueryParameter
            {
                Tag = "FilterValue",
                ReplaceValue = ReportingInYearVsFinalGradeViewModel.FilterValue,
                DataType = SqlDbType.VarChar
            });

            Grid.SQLQueryParameters = Parameters;
            Grid.GridColumns = GridColumns;
            Grid.GridButtons = GridButtons;
            // InitialiseGrid must run last, after the query, parameters and columns have been
            // assigned.
            Grid.InitialiseGrid<EstActVAView>();

            return Grid;
        }

        /// <summary>
        /// This function gets new grid details according to the filters you have applied to the graph and grid.
        /// </summary>
        /// <returns>Grid details.</returns>
        public static Grid RefreshGridInYearVsFinalGradeAverage()
        {
            // Mirrors RefreshGridInYearVsFinalGradeDetail, but reads this grid's own
            // hidden-variable keys.
            ReportingInYearVsFinalGradeViewModel ReportingInYearVsFinalGradeViewModel = new ReportingInYearVsFinalGradeViewModel();
            ReportingInYearVsFinalGradeViewModel.FilterColumn = URLHelper.GetRequestValue("GridInYearVsFinalGradeAverageHiddenVariables");
            ReportingInYearVsFinalGradeViewModel.FilterValue = URLHelper.GetRequestValue("GridInYearVsFinalGradeAverageHiddenVariables2");
            // The lists are rebuilt before the posted flags are applied, so the index positions
            // match the rendered checkboxes.
            ReportingInYearVsFinalGradeViewModel.CreateLists();

            int i = 0;
            foreach (CheckBoxList CheckBoxList in ReportingInYearVsFinalGradeViewModel.Groups)
            {
                // The first comma-separated posted value is parsed as the Enabled flag, as in the
                // detail refresh.
                CheckBoxList.Enabled = bool.Parse(URLHelper.GetRequestValue("Groups[" + i + "].Enabled").Split(',')[0]);
                i++;
            }
            i = 0;
            foreach (CheckBoxList CheckBoxList in ReportingInYearVsFinalGradeViewModel.LearningAims)
            {
                CheckBoxList.Enabled = bool.Parse(URLHelper.GetRequestValue("LearningAims[" + i + "].Enabled").Split(',')[0]);
                i++;
            }

            // Returns a rebuilt averages grid limited to the groups and aims ticked in the
            // request.
            return CreateGridInYearVsFinalGradeAverage(ReportingInYearVsFinalGradeViewModel);
        }
    }
}
