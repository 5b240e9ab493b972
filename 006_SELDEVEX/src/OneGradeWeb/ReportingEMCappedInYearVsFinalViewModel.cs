/*
 * Builds a report for the viewed academic year and one column/value filter: a scatter chart of
 * each completed student's capped in-year progress against their capped final progress, and a
 * detail grid of the same enrolments. CreateLists reads the distinct teaching groups and learning
 * aims in that scope into checkbox lists. GenerateChart and CreateGridInYearVsFinalDetail turn the
 * ticked entries into parameterised IN lists. Initialise runs all three for a first render.
 * Refresh keeps the posted checkbox state. RefreshGridInYearVsFinalDetail rebuilds the model from
 * request values when only the grid reloads.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Web;
using System.Web.UI;
using System.Text.RegularExpressions;
using System.Data;

namespace OneGradeWeb
{
    /// <summary>
    /// View model whose filter properties and checkbox lists are the shared state read by every
    /// query builder below.
    /// </summary>
    public class ReportingEMCappedInYearVsFinalViewModel
    {
        #region Properties

        /// <summary>
        /// Column name inserted directly into the SQL text of all three queries, so it only reaches
        /// them after passing SafeFilterColumn.
        /// </summary>
        public string FilterColumn { get; set; }
        public string FilterValue { get; set; }

        public List<CheckBoxList> Groups { get; set; }
        /// <summary>
        /// One entry per learning aim; Enabled entries become IN-list parameters named after the
        /// aim code itself.
        /// </summary>
        public List<CheckBoxList> LearningAims { get; set; }

        public SELDEVEX.DashboardSectionGraph Chart { get; set; }
        public SELDEVEX.Grid GridInYearVsFinalDetail { get; set; }

        #endregion

        #region Methods
        /// <summary>
        /// CreateLists must run first because the chart and grid builders enumerate Groups and
        /// LearningAims, and a fresh model has both null. Every entry starts enabled, so the first
        /// render shows all groups and aims.
        /// </summary>
        public void Initialise()
        {
            CreateLists();
            Chart = GenerateChart();
            GridInYearVsFinalDetail = ReportingEMCappedInYearVsFinalViewModel.CreateGridInYearVsFinalDetail(this);
        }

        /// <summary>
        /// Keeps the posted checkbox state instead of rebuilding the lists; Groups and
        /// LearningAims are defaulted to empty lists when not posted.
        /// </summary>
        public void Refresh()
        {
            if (Groups == null)
                Groups = new List<CheckBoxList>();
            if (LearningAims == null)
                LearningAims = new List<CheckBoxList>();

            Chart = GenerateChart();
            GridInYearVsFinalDetail = ReportingEMCappedInYearVsFinalViewModel.CreateGridInYearVsFinalDetail(this);
        }

        private static string SafeFilterColumn(string FilterColumn)
        {
            if (FilterColumn != null && Regex.IsMatch(FilterColumn, @"^[A-Za-z_][A-Za-z0-9_.]*$"))
                return FilterColumn;

            return "NULL";
        }

        /// <summary>
        /// Loads the distinct aim/group pairs for the current year and filter, then replaces both
        /// checkbox lists, discarding any earlier Enabled state.
        /// </summary>
        public void CreateLists()
        {
            SELDEVEX.DataHelper DataHelper = new SELDEVEX.DataHelper();

            // TeachingGroupTitle is COALESCEd to an empty string, so a group with no title still
            // gets a name of the form 'CODE ()' rather than NULL.
            DataHelper.SQLQuery = "SELECT DISTINCT LearningAimRef, LearningAimRef + ' (' + LearningAimRefTitle + ')' AS LearningAimTitle, TeachingGroupCode, TeachingGroupCode + ' (' + COALESCE(TeachingGroupTitle,'') + ')' AS TeachingGroupTitle FROM EngMat_Enrolment_InYear WHERE AcademicYearID = @AcademicYearCode AND " + SafeFilterColumn(FilterColumn) + " = @FilterValue";
            DataHelper.AddParameter("AcademicYearCode", SELDEVEX.URLHelper.GetViewedAcademicYearCode(), System.Data.SqlDbType.VarChar);
            DataHelper.AddParameter("FilterValue", FilterValue, System.Data.SqlDbType.VarChar);

            List<EstActVAView> EstActVAList = DataHelper.CreateList<EstActVAView>();

            this.Groups = new List<CheckBoxList>();
            this.LearningAims = new List<CheckBoxList>();
            
            // Each row is an aim/group pair, so an aim taught in several groups appears several
            // times; grouping by LearningAimRef gives one checkbox per aim, named from its first
            // row.
            foreach (var EstActVA in EstActVAList.GroupBy(a => a.LearningAimRef))
            {
                LearningAims.Add(new CheckBoxList
                    {
                        Code = EstActVA.Key,
                        Name =  EstActVAList.Where(a => a.LearningAimRef == EstActVA.Key).FirstOrDefault().LearningAimTitle,
                        Enabled = true
                    });
            }

            // Colours are numbered from 1 by teaching group code, the same numbering the chart
            // query produces with DENSE_RANK as ColourNumber.
            int ColourNumber = 1;
           
            // Rows without a teaching group are skipped, matching the chart query's
            // TeachingGroupCode IS NOT NULL. For example, codes B, A, C become A=1, B=2, C=3 after
            // OrderBy.
            foreach (var EstActVA in EstActVAList.Where(a => a.TeachingGroupCode != null).OrderBy(a => a.TeachingGroupCode).GroupBy(a => a.TeachingGroupCode))
            {                
                Groups.Add(new CheckBoxList
                    {
                        Code = EstActVA.Key,
                        Name = EstActVAList.Where(a => a.TeachingGroupCode == EstActVA.Key).FirstOrDefault().TeachingGroupTitle,
                        Enabled = true,
                        Colour = (OneGradeEnum.GraphColumnColour)ColourNumber
                    });

                ColourNumber++;
            }

        }

        /// <summary>
        /// Builds a scatter-chart section definition and attaches its SQL and parameters. It then
        /// runs the graph initialisation and, when data comes back, sets symmetric axes and
        /// generates the chart script.
        /// </summary>
        public SELDEVEX.DashboardSectionGraph GenerateChart()
        {
            SELDEVEX.DashboardSectionGraph DashboardSectionGraph = new SELDEVEX.DashboardSectionGraph();

            SELDEVEX.DashboardSection DashboardSection = new SELDEVEX.DashboardSection();
            DashboardSection.HasButtons = false;

            DashboardSectionGraph.DashboardSection = DashboardSection;

            SELDEVEX.DashboardSectionView DashboardSectionView = new SELDEVEX.DashboardSectionView();
            DashboardSection.DashboardSectionView = DashboardSectionView;

            DashboardSectionView.DashboardSectionID = 1;
            DashboardSectionView.DashboardSectionTypeCode = SELDEVEX.DashboardSection.dashboardSectionType.ScatterChart.ToString();
            DashboardSectionView.DashboardSectionName = "Student Progress - Teacher Judgement versus Final Grade";
            DashboardSectionView.Height = 500;
            DashboardSectionView.ChartHasLegend = false;
            DashboardSectionView.ChartAreaWidth = 85;
            DashboardSectionView.ChartHAxisLabel = "<<<    In Year Progress (capped) >>>";
            DashboardSectionView.ChartVAxisLabel = "<<<    Final Progress (capped)    >>>";
            DashboardSectionView.ChartHasTrendline = true;
            DashboardSectionView.ChartPointSize = 5;
            DashboardSectionView.TooltipColumn = "StudentNameAndRef";
            DashboardSectionView.DashboardSectionDescription = "<b>Top-Right</b> Quadrant: &nbsp; &nbsp; Teacher Predicted <b>Positive</b> Progress and Student Achieved <b>Positive</b> Progress. </br>"
                                           + "<b>Lower-Left</b> Quadrant: &nbsp; Teacher Predicted <b>Negative</b> Progress and Student Achieved <b>Negative</b> Progress. </br>"
                                           + "<b>Top-Left</b> Quadrant: &nbsp; &nbsp; &nbsp; Teacher Predicted <b>Negative</b> Progress but Student Achieved <b>Positive</b> Progress. </br>"
                                           + " <b>Lower-Right</b> Quadrant: Teacher Predicted <b>Positive</b> Progress but Student Achieved <b>Negative</b> Progress.";

            // XValue and YValue must match the aliases the query below gives to the cast in-year
            // and final progress values.
            DashboardSection.DashboardSectionColumns = new List<SELDEVEX.DashboardSectionColumnView>
                {
                    new SELDEVEX.DashboardSectionColumnView { ColumnID = "XValue", ColumnName = "Teacher Judgement", IsStatisticalColumn = true },
                    new SELDEVEX.DashboardSectionColumnView { ColumnID = "YValue", ColumnName = "Final Grade", IsStatisticalColumn = true, FormatColumnBackColour = "Colour" }
                };

            DashboardSection.SQLQueryParameters = new List<SELDEVEX.QueryParameter>();

            // The inner query ranks teaching groups with DENSE_RANK before the outer WHERE applies
            // the completion, null-value and tick-box filters, so a group keeps the same
            // ColourNumber when other groups are unticked. The {0} is filled by String.Format once
            // the text is complete, which means the text must contain no other braces.
            DashboardSectionView.SQLQuery = "SELECT {0}, * "
                                  + "FROM (SELECT "
                                          + "DENSE_RANK() OVER (ORDER BY TeachingGroupCode) AS ColourNumber,"
                                          + " StudentRef, Forenames + ' ' + Surname As StudentName, Forenames + ' ' + Surname + ' (' + StudentRef + ')' As StudentNameAndRef, TeachingGroupCode, LearningAimRef, CompletionID, CAST(IYProgressMostRecent AS DECIMAL(9,2)) AS XValue, CAST(CappedProgress AS DECIMAL(9,2)) AS YValue "
                                         +  "FROM EngMat_Enrolment_InYear "
                                         +  "WHERE AcademicYearID = @AcademicYearCode AND " + SafeFilterColumn(FilterColumn) + " = @FilterValue AND TeachingGroupCode IS NOT NULL"
                                        +  ") A "
                                  + "WHERE CompletionID = 2 AND XValue IS NOT NULL AND YValue IS NOT NULL AND TeachingGroupCode IN(";

            // An IN () with nothing inside is invalid SQL, so when no group is ticked a single
            // @Group parameter with a fixed value is bound instead of an empty list.
            if (Groups.Where(a => a.Enabled).Any() == false)
            {
                DashboardSectionView.SQLQuery += "@Group";
                DashboardSection.SQLQueryParameters.Add(new SELDEVEX.QueryParameter { Tag = "Group", ReplaceValue = "$%$%", DataType = SqlDbType.VarChar });
            }

            // Ticked groups become @Group1, @Group2, and so on, in list order. With two ticked,
            // the text reads IN(@Group1,@Group2, and the TrimEnd below drops that trailing comma
            // before the bracket closes.
            int GroupCounter = 1;
            foreach (var Group in Groups.Where(a => a.Enabled))
            {
                DashboardSectionView.SQLQuery += "@Group" + GroupCounter + ",";
                DashboardSection.SQLQueryParameters.Add(new SELDEVEX.QueryParameter { Tag = "Group" + GroupCounter, ReplaceValue = Group.Code, DataType = SqlDbType.VarChar });
                GroupCounter++;
            }
            DashboardSectionView.SQLQuery = DashboardSectionView.SQLQuery.TrimEnd(',');
            DashboardSectionView.SQLQuery += ") AND LearningAimRef IN (";

            // Same empty-list guard as for groups, using a single @LearningAim parameter.
            if (LearningAims.Where(a => a.Enabled).Any() == false)
            {
                DashboardSectionView.SQLQuery += "@LearningAim";
                DashboardSection.SQLQueryParameters.Add(new SELDEVEX.QueryParameter { Tag = "LearningAim", ReplaceValue = "$%$%", DataType = SqlDbType.VarChar });
            }

            // Learning aim parameters are named after the aim code, so a ticked aim X gives @X
            // bound to the value X.
            foreach (var LearningAim in LearningAims.Where(a => a.Enabled))
            {
                DashboardSectionView.SQLQuery += "@" + LearningAim.Code + ",";
                DashboardSection.SQLQueryParameters.Add(new SELDEVEX.QueryParameter { Tag = LearningAim.Code, ReplaceValue = LearningAim.Code, DataType = SqlDbType.VarChar });
            }
            DashboardSectionView.SQLQuery = DashboardSectionView.SQLQuery.TrimEnd(',');
            DashboardSectionView.SQLQuery += ") ORDER BY TeachingGroupCode";

            // Formatting runs only after every fragment is appended, so the {0} in the fixed
            // prefix is the only format item present.
            DashboardSectionView.SQLQuery = String.Format(DashboardSectionView.SQLQuery, ReportingInYearVsTargetGradeViewModel.ColourNumber()); 

            DashboardSection.SQLQueryParameters.Add(new SELDEVEX.QueryParameter { Tag = "AcademicYearCode", ReplaceValue = SELDEVEX.URLHelper.GetViewedAcademicYearCode(), DataType = System.Data.SqlDbType.VarChar });
            DashboardSection.SQLQueryParameters.Add(new SELDEVEX.QueryParameter { Tag = "FilterValue", ReplaceValue = this.FilterValue, DataType = System.Data.SqlDbType.VarChar });
            // After Initialise, DashboardData is read for the axis calculation; when it has no
            // rows, the axis limits and JSOutput are not set here.
            DashboardSectionGraph.Initialise();
            if (DashboardSection.DashboardData.Rows.Count > 0)
            {

                // Field<decimal> suits these columns because the query casts both values to
                // DECIMAL and filters out rows where either is NULL.
                decimal MaxIYProgress = DashboardSection.DashboardData.AsEnumerable().Max(r => r.Field<decimal>("XValue"));
                decimal MinIYProgress = DashboardSection.DashboardData.AsEnumerable().Min(r => r.Field<decimal>("XValue"));
                // The limit is the larger of |min| and max, which gives axes symmetric about zero
                // so the four quadrants in the description meet in the middle. For example, min
                // -4.5 and max 3.2 give 4.5.
                decimal HAxisLimit =  (Math.Abs(MinIYProgress) > MaxIYProgress) ? Math.Abs(MinIYProgress) : MaxIYProgress;
                // Adds 10% headroom and rounds up to a whole number: 4.5 × 1.1 = 4.95, ceiling 5,
                // so the axis runs from -5 to 5.
                HAxisLimit = Math.Ceiling(HAxisLimit * 1.1m);

                decimal MaxFinalProgress = DashboardSection.DashboardData.AsEnumerable().Max(r => r.Field<decimal>("YValue"));
                decimal MinFinalProgress = DashboardSection.DashboardData.AsEnumerable().Min(r => r.Field<decimal>("YValue"));
                decimal VAxisLimit = (Math.Abs(MinFinalProgress) > MaxFinalProgress) ? Math.Abs(MinFinalProgress) : MaxFinalProgress;
                VAxisLimit = Math.Ceiling(VAxisLimit * 1.1m);

                DashboardSectionGraph.DashboardSection.DashboardSectionView.ChartMinHAxisValue = -1 * HAxisLimit;
                DashboardSectionGraph.DashboardSection.DashboardSectionView.ChartMaxHAxisValue = HAxisLimit;
                DashboardSectionGraph.DashboardSection.DashboardSectionView.ChartMinVAxisValue = -1 * VAxisLimit;
                DashboardSectionGraph.DashboardSection.DashboardSectionView.ChartMaxVAxisValue = VAxisLimit;

                DashboardSectionGraph.JSOutput = DashboardSectionGraph.GenerateJavascript();
            }
            return DashboardSectionGraph;
        }

        /// <summary>
        /// Static so that RefreshGridInYearVsFinalDetail can call it on a model it rebuilt from the
        /// request. It reads FilterColumn, FilterValue, Groups and LearningAims from the passed
        /// model, which must have both lists set.
        /// </summary>
        public static SELDEVEX.Grid CreateGridInYearVsFinalDetail(ReportingEMCappedInYearVsFinalViewModel ReportingEMCappedInYearVsFinalViewModel)
        {
            List<SELDEVEX.GridColumn> GridColumns = new List<SELDEVEX.GridColumn> { 
            new SELDEVEX.GridColumn { ColumnID = "StudentRef", ColumnName = "Student Ref", Width = 1, CSSClass = "ColumnStudent" } ,		
            new SELDEVEX.GridColumn { ColumnID = "Forenames", ColumnName = "Forenames", Width = 2, CSSClass = "ColumnStudent" } ,	
            new SELDEVEX.GridColumn { ColumnID = "Surname", ColumnName = "Surname", Width = 1, CSSClass = "ColumnStudent" } , 			
            new SELDEVEX.GridColumn { ColumnID = "TeachingGroupCode", ColumnName = "Group Code", Width = 2, HasDropdownFilter = true, CSSClass = "ColumnCourse", TooltipColumnID = "TeachingGroupTitle" } ,  		
            new SELDEVEX.GridColumn { ColumnID = "CompletionDescriptionShort", ColumnName = "Completion Status", Width = 1, CSSClass = "ColumnEnrolment" , TooltipColumnID = "CompletionDescription" } , 					
            new SELDEVEX.GridColumn { ColumnID = "StartPoints_Grid", ColumnName = "Start Points", Width = 1, CSSClass = "ColumnTarget" } ,
	        new SELDEVEX.GridColumn { ColumnID = "StartQOE_HighestGrade", ColumnName = "QoE Start Grade", Width = 1, CSSClass = "ColumnTarget" } , 
            new SELDEVEX.GridColumn { ColumnID = "StartQOE_HighestQualType", ColumnName = "QoE Start Qual Type", Width = 1, CSSClass = "ColumnTarget" } , 
            new SELDEVEX.GridColumn { ColumnID = "TargetGrade", ColumnName = "Target Grade", Width = 1, CSSClass = "ColumnTarget" } ,
            new SELDEVEX.GridColumn { ColumnID = "TargetPoints", ColumnName = "Target Points", Width = 1, CSSClass = "ColumnTarget" } ,
	        new SELDEVEX.GridColumn { ColumnID = "MostRecentIYGrade", ColumnName = "Latest IY Grade", Width = 1, CSSClass = "ColumnProgress" } , 		
            new SELDEVEX.GridColumn { ColumnID = "MostRecentIYPoints", ColumnName = "Latest IY Points", Width = 1, CSSClass = "ColumnProgress" } ,
	        new SELDEVEX.GridColumn { ColumnID = "EnrolmentGrade", ColumnName = "Final Grade", Width = 1, CSSClass = "ColumnEnrolment" } ,
	        new SELDEVEX.GridColumn { ColumnID = "CappedPoints", ColumnName = "Final Points", Width = 1, CSSClass = "ColumnEnrolment" } ,
            new SELDEVEX.GridColumn { ColumnID = "IYProgressMostRecent", ColumnName = "Latest In Year Progress (capped)", Width = 1, CSSClass = "ColumnEnrolment" } ,
	        new SELDEVEX.GridColumn { ColumnID = "CappedProgress", ColumnName = "Final Progress (capped)", Width = 1, CSSClass = "ColumnEnrolment" } 
            };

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
            Grid.ID = "GridInYearVsFinalDetail";
            Grid.DataListName = "EstActVAView";
            Grid.PrimaryKeyColumn = "ID";
            Grid.MethodController = "Search";
            Grid.MethodLoad = "GridInYearVsFinalDetail";
            // The filter column and value travel with the grid as hidden variables;
            // RefreshGridInYearVsFinalDetail reads them back as
            // GridInYearVsFinalDetailHiddenVariables and GridInYearVsFinalDetailHiddenVariables2.
            Grid.HiddenVariables = ReportingEMCappedInYearVsFinalViewModel.FilterColumn;
            Grid.HiddenVariables2 = ReportingEMCappedInYearVsFinalViewModel.FilterValue;
            Grid.PostBackSelector = "#ReportingEMCappedInYearVsFinalTab input";
            List<SELDEVEX.QueryParameter> GridQueryParameters = new List<SELDEVEX.QueryParameter>();

            // Uses the same scope as the chart (year, CompletionID 2, filter column, ticked groups
            // and aims) but without the null-progress checks, so students lacking an in-year or
            // final value still get a row. Completion statuses outside the four in the CASE give a
            // NULL short description.
            Grid.SQLQueryLoad = "SELECT StudentRef, Forenames, Surname, TeachingGroupCode, TeachingGroupTitle, CompletionStatus AS CompletionDescription, "
                              + "CASE CompletionStatus WHEN 'Continuing' THEN 'Cont' WHEN 'Completed' THEN 'Comp' WHEN 'Withdrawn' THEN 'WD' WHEN 'Temp Withdrawn' THEN 'Temp WD' END "
                              + "AS CompletionDescriptionShort, CAST(StartPoints AS VARCHAR) AS StartPoints_Grid, StartQOE_HighestGrade ,"
                              + " StartQOE_HighestQualType,TargetGrade, TargetPoints, MostRecentIYGrade, MostRecentIYPoints, IYProgressMostRecent, CAST(CappedProgress AS DECIMAL(9,2)) AS CappedProgress, EnrolmentGrade, CappedPoints "
                              + "FROM EngMat_Enrolment_InYear "
                              + "WHERE AcademicYearID = @AcademicYearCode AND CompletionID = '2' AND " + SafeFilterColumn(ReportingEMCappedInYearVsFinalViewModel.FilterColumn) + " = @FilterValue AND TeachingGroupCode IN(";

            // Same empty-list guard as the chart: with no ticked group, one fixed-value @Group
            // parameter keeps the IN list valid.
            if (ReportingEMCappedInYearVsFinalViewModel.Groups.Where(a => a.Enabled).Any() == false)
            {
                Grid.SQLQueryLoad += "@Group";
                GridQueryParameters.Add(new SELDEVEX.QueryParameter { Tag = "Group", ReplaceValue = "$%$%", DataType = System.Data.SqlDbType.VarChar });
            }

            int GroupCounter = 1;
            foreach (var Group in ReportingEMCappedInYearVsFinalViewModel.Groups.Where(a => a.Enabled))
            {
                Grid.SQLQueryLoad += "@Group" + GroupCounter + ",";
                GridQueryParameters.Add(new SELDEVEX.QueryParameter { Tag = "@Group" + GroupCounter, ReplaceValue = Group.Code, DataType = System.Data.SqlDbType.VarChar });
                GroupCounter++;
            }
            Grid.SQLQueryLoad = Grid.SQLQueryLoad.TrimEnd(',');
            Grid.SQLQueryLoad += ") AND LearningAimRef IN (";

            if (ReportingEMCappedInYearVsFinalViewModel.LearningAims.Where(a => a.Enabled).Any() == false)
            {
                Grid.SQLQueryLoad += "@LearningAim";
                GridQueryParameters.Add(new SELDEVEX.QueryParameter { Tag = "LearningAim", ReplaceValue = "$%$%", DataType = System.Data.SqlDbType.VarChar });
            }

            foreach (var LearningAim in ReportingEMCappedInYearVsFinalViewModel.LearningAims.Where(a => a.Enabled))
            {
                Grid.SQLQueryLoad += "@" + LearningAim.Code + ",";
                GridQueryParameters.Add(new SELDEVEX.QueryParameter { Tag = LearningAim.Code, ReplaceValue = LearningAim.Code, DataType = System.Data.SqlDbType.VarChar });
            }
            Grid.SQLQueryLoad = Grid.SQLQueryLoad.TrimEnd(',');
            // Rows are ordered by surname then forename, whereas the chart orders by teaching
            // group.
            Grid.SQLQueryLoad += ") ORDER BY Surname, Forenames";

            GridQueryParameters.Add(new SELDEVEX.QueryParameter { Tag = "AcademicYearCode", ReplaceValue = SELDEVEX.URLHelper.GetViewedAcademicYearCode(), DataType = System.Data.SqlDbType.Char });
            GridQueryParameters.Add(new SELDEVEX.QueryParameter { Tag = "FilterValue", ReplaceValue = ReportingEMCappedInYearVsFinalViewModel.FilterValue, DataType = System.Data.SqlDbType.VarChar });

            Grid.SQLQueryParameters = GridQueryParameters;

            Grid.GridColumns = GridColumns;
            Grid.GridButtons = GridButtons;

            Grid.InitialiseGrid<EstActVAView>();
            return Grid;
        }

        /// <summary>
        /// Rebuilds the model for a grid-only reload. The filters come from the grid's hidden
        /// variables, the lists are re-queried, and each entry's Enabled flag is restored by
        /// position from the posted checkboxes.
        /// </summary>
        public static SELDEVEX.Grid RefreshGridInYearVsFinalDetail()
        {
            ReportingEMCappedInYearVsFinalViewModel ReportingEMCappedInYearVsFinalViewModel = new ReportingEMCappedInYearVsFinalViewModel();

            ReportingEMCappedInYearVsFinalViewModel.FilterColumn = SELDEVEX.URLHelper.GetRequestValue("GridInYearVsFinalDetailHiddenVariables");
            ReportingEMCappedInYearVsFinalViewModel.FilterValue = SELDEVEX.URLHelper.GetRequestValue("GridInYearVsFinalDetailHiddenVariables2");

            // CreateLists recreates both lists in the order they had when the page was rendered;
            // that order is what lets the index-based request keys below match the right entries.
            ReportingEMCappedInYearVsFinalViewModel.CreateLists();
            
            int Counter = 0;
            foreach (var Group in ReportingEMCappedInYearVsFinalViewModel.Groups)
            {
                // Takes the first comma-separated value, so a posted pair such as "true,false"
                // reads as true; Boolean.Parse throws FormatException on anything other than true
                // or false.
                Group.Enabled = Boolean.Parse(SELDEVEX.URLHelper.GetRequestValue("Groups[" + Counter + "].Enabled").Split(',')[0]);
                Counter++;
            }

            Counter = 0;
            foreach (var LearningAim in ReportingEMCappedInYearVsFinalViewModel.LearningAims)
            {
                LearningAim.Enabled = Boolean.Parse(SELDEVEX.URLHelper.GetRequestValue("LearningAims[" + Counter + "].Enabled").Split(',')[0]);
                Counter++;
            }

            return ReportingEMCappedInYearVsFinalViewModel.CreateGridInYearVsFinalDetail(ReportingEMCappedInYearVsFinalViewModel);
        }

        #endregion
    }

}
