/*
 * Builds the view models behind the course detail page and the learning aim and course search
 * grids, reading the current request, session and database through the shared helpers.
 * CourseDetailViewModel.Initialise runs a fixed sequence: it loads the course record, which also
 * settles CoreEngMat from the request or from the data, and only then picks the active tab and
 * side panel, both of which branch on CoreEngMat. Its static tab builders each create one report
 * view model filtered to the course whose ID is in the URL. The two selection view models assemble
 * a Grid from column definitions, a permission-gated link button and SQL text stitched together
 * from licence checks and a staff scope. They also attach a row handler that rewrites the link's
 * CoreEngMat parameter for each row.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Data;
using System.Data.SqlClient;
using System.Web;
using SELDEVEX;
using OneGradeEnum;

namespace OneGradeWeb
{
    /// <summary>
    /// Holds the course record, its Core, English or Maths mode, the selected tab and the side
    /// panel for one course detail request; Initialise fills all of them.
    /// </summary>
    public class CourseDetailViewModel
    {
        public CourseView CourseView { get; set; }
        /// <summary>
        /// Null means the mode was neither given in the request nor found on the loaded record; in
        /// that case LoadTab leaves Tab exactly as requested.
        /// </summary>
        public CoreEngMat? CoreEngMat { get; set; }
        public CacheUserDefinedFields CacheUserDefinedFields { get; set; }
        public PagePanel PagePanel { get; set; }
        /// <summary>
        /// Name of the active tab; whenever CoreEngMat has a value, LoadTab makes sure it belongs
        /// to the set allowed for that mode.
        /// </summary>
        public string Tab { get; set; }

        public void Initialise()
        {
            this.CacheUserDefinedFields = new CacheUserDefinedFields();
            // LoadCourseDetail must run first, because it is what sets CoreEngMat, and LoadTab and
            // LoadPagePanel both read it.
            this.LoadCourseDetail();
            this.LoadTab();
            this.LoadPagePanel();
        }

        /// <summary>
        /// Resolves Tab from the Tab and SidePanelIcon request values. For each mode, a
        /// SidePanelIcon of Report forces that mode's reporting tab, Edit forces its in-year
        /// progress detail tab, and otherwise the requested tab is kept only if it is in that
        /// mode's list. For example, with CoreEngMat English, no SidePanelIcon and
        /// Tab=InYearVsFinalGrade, the name is not in englishTabs, so Tab becomes
        /// InYearProgressDetailEnglish.
        /// </summary>
        public void LoadTab()
        {
            this.Tab = URLHelper.GetRequestValue("Tab");
            string sidePanelIcon = URLHelper.GetRequestValue("SidePanelIcon");
            // Tabs allowed for the Core mode; any requested tab outside its mode's list falls back
            // to that mode's progress detail tab.
            string[] coreTabs = new string[4]
            {
        "ReportingValueAddedGrouped",
        "InYearVsTargetGrade",
        "InYearVsFinalGrade",
        "InYearProgressDetailCore"
            };
            string[] englishTabs = new string[2]
            {
        "ReportingStudentEnglish",
        "InYearProgressDetailEnglish"
            };
            string[] mathsTabs = new string[2]
            {
        "ReportingStudentMaths",
        "InYearProgressDetailMaths"
            };
            CoreEngMat? coreEngMat = this.CoreEngMat;
            // Testing GetValueOrDefault together with HasValue is equivalent to coreEngMat ==
            // Core; the HasValue part stops a null from matching whichever member has the value
            // zero.
            if (coreEngMat.GetValueOrDefault() == OneGradeEnum.CoreEngMat.Core & coreEngMat.HasValue)
            {
                if (sidePanelIcon == "Report")
                {
                    this.Tab = "ReportingValueAddedGrouped";
                }
                else if (sidePanelIcon == "Edit")
                {
                    this.Tab = "InYearProgressDetailCore";
                }
                else
                {
                    if (!coreTabs.Where<string>(a => a == this.Tab).Any<string>())
                        this.Tab = "InYearProgressDetailCore";
                }
            }
            else
            {
                if (coreEngMat.GetValueOrDefault() == OneGradeEnum.CoreEngMat.English & coreEngMat.HasValue)
                {
                    if (sidePanelIcon == "Report")
                    {
                        this.Tab = "ReportingStudentEnglish";
                    }
                    else if (sidePanelIcon == "Edit")
                    {
                        this.Tab = "InYearProgressDetailEnglish";
                    }
                    else
                    {
                        if (!englishTabs.Where<string>(a => a == this.Tab).Any<string>())
                            this.Tab = "InYearProgressDetailEnglish";
                    }
                }
                else
                {
                    // With no mode at all, the method returns here and Tab keeps the request value
                    // without any check.
                    if (!(coreEngMat.GetValueOrDefault() == OneGradeEnum.CoreEngMat.Maths & coreEngMat.HasValue))
                        return;
                    if (sidePanelIcon == "Report")
                    {
                        this.Tab = "ReportingStudentMaths";
                    }
                    else if (sidePanelIcon == "Edit")
                    {
                        this.Tab = "InYearProgressDetailMaths";
                    }
                    else
                    {
                        if (!mathsTabs.Where<string>(a => a == this.Tab).Any<string>())
                            this.Tab = "InYearProgressDetailMaths";
                    }
                }
            }
        }

        /// <summary>
        /// Builds the side panel by delegating to HomeViewModel.LoadPagePanel with the current
        /// mode, so CoreEngMat must already be set.
        /// </summary>
        public void LoadPagePanel()
        {
            this.PagePanel = new PagePanel();
            string courseSelectionTab = URLHelper.GetRequestValue("CourseSelectionTab");
            this.PagePanel = HomeViewModel.LoadPagePanel(this.CoreEngMat);
        }

        /// <summary>
        /// Sets CoreEngMat from the request, picks the SQL that matches it, and loads one
        /// CourseView for the course ID in the URL and the academic year being viewed.
        /// </summary>
        public void LoadCourseDetail()
        {
            DataHelper dataHelper = new DataHelper();
            // English and Maths variant. It aggregates the year's EngMatEnrolment rows per course,
            // counting every row as a starter and CompletionID 1, 2, 3 or 6, and 4 as continuers,
            // completes, withdrawn and transfers. MAX picks a single learning aim per course.
            // Because of the LEFT JOIN the title can be null, and NULL LIKE '%Math%' is not true,
            // so such a course is labelled English, as is any title without Math.
            string engMatQuery = "SELECT CASE WHEN LA.LearningAimRefTitle LIKE '%Math%' THEN 'Maths' ELSE 'English' END AS CoreEngMat, C.*, Q.LearningAimRef, Q.CountOfStarter, Q.CountOfContinuer, Q.CountOfComplete, Q.CountOfWithdrawn, Q.CountOfTransfer, LA.LearningAimRefTitle, LA.NotionalNVQLevel, LA.AwardBodyCode FROM Course C INNER JOIN (SELECT CourseID, MAX(LearningAimRef) AS LearningAimRef, COUNT(ID) AS CountOfStarter, SUM(CASE WHEN CompletionID = 1 THEN 1 ELSE 0 END) AS CountOfContinuer, SUM(CASE WHEN CompletionID = 2 THEN 1 ELSE 0 END) AS CountOfComplete, SUM(CASE WHEN CompletionID IN (3,6) THEN 1 ELSE 0 END) AS CountOfWithdrawn, SUM(CASE WHEN CompletionID = 4 THEN 1 ELSE 0 END) AS CountOfTransfer FROM EngMatEnrolment WHERE AcademicYearID = @AcademicYearCode GROUP BY CourseID) Q ON C.ID = Q.CourseID LEFT JOIN LearningAim LA ON Q.LearningAimRef = LA.LearningAimRef WHERE C.ID = @CourseID ";
            // This query has the same column list as engMatQuery but reads Enrolment and labels every row
            // 'Core'. The two column lists must stay in the same order and types so that the UNION
            // below still works.
            string coreQuery = "SELECT 'Core' AS CoreEngMat, C.*, Q.LearningAimRef, Q.CountOfStarter, Q.CountOfContinuer, Q.CountOfComplete, Q.CountOfWithdrawn, Q.CountOfTransfer, LA.LearningAimRefTitle, LA.NotionalNVQLevel, LA.AwardBodyCode FROM Course C INNER JOIN (SELECT CourseID, MAX(LearningAimRef) AS LearningAimRef, COUNT(ID) AS CountOfStarter, SUM(CASE WHEN CompletionID = 1 THEN 1 ELSE 0 END) AS CountOfContinuer, SUM(CASE WHEN CompletionID = 2 THEN 1 ELSE 0 END) AS CountOfComplete, SUM(CASE WHEN CompletionID IN (3,6) THEN 1 ELSE 0 END) AS CountOfWithdrawn, SUM(CASE WHEN CompletionID = 4 THEN 1 ELSE 0 END) AS CountOfTransfer FROM Enrolment WHERE AcademicYearID = @AcademicYearCode GROUP BY CourseID) Q ON C.ID = Q.CourseID LEFT JOIN LearningAim LA ON Q.LearningAimRef = LA.LearningAimRef WHERE C.ID = @CourseID";
            // Enum.Parse throws an ArgumentException if the request value is not a CoreEngMat
            // member name, so an unrecognised CoreEngMat parameter is not silently treated as no
            // mode.
            if (!string.IsNullOrEmpty(URLHelper.GetRequestValue("CoreEngMat")))
                this.CoreEngMat = new CoreEngMat?((CoreEngMat)Enum.Parse(typeof(CoreEngMat), URLHelper.GetRequestValue("CoreEngMat")));
            else
                this.CoreEngMat = new CoreEngMat?();
            CoreEngMat? coreEngMat = this.CoreEngMat;
            // Core reads only Enrolment, and English or Maths reads only EngMatEnrolment. With no
            // mode, both are read through UNION so the course is found whichever table holds it.
            if (coreEngMat.GetValueOrDefault() == OneGradeEnum.CoreEngMat.Core & coreEngMat.HasValue)
            {
                dataHelper.SQLQuery = coreQuery;
            }
            else
            {
                if ((coreEngMat.GetValueOrDefault() == OneGradeEnum.CoreEngMat.English & coreEngMat.HasValue) || (coreEngMat.GetValueOrDefault() == OneGradeEnum.CoreEngMat.Maths & coreEngMat.HasValue))
                    dataHelper.SQLQuery = engMatQuery;
                else if (!coreEngMat.HasValue)
                    dataHelper.SQLQuery = coreQuery + " UNION " + engMatQuery;
            }
            // The AcademicYearCode parameter is compared with the AcademicYearID column in both
            // queries.
            dataHelper.AddParameter("CourseID", URLHelper.RecordID(), SqlDbType.Int);
            dataHelper.AddParameter("AcademicYearCode", URLHelper.GetViewedAcademicYearCode(), SqlDbType.VarChar);
            this.CourseView = dataHelper.CreateRecord<CourseView>();
            // When the request gave no mode, the label on the returned row ('Core', 'Maths' or
            // 'English') is parsed into CoreEngMat, so LoadTab and LoadPagePanel see a concrete
            // mode. The parse depends on those labels matching enum member names.
            if (!this.CoreEngMat.HasValue && this.CourseView.CoreEngMat != null)
                this.CoreEngMat = new CoreEngMat?((CoreEngMat)Enum.Parse(typeof(CoreEngMat), this.CourseView.CoreEngMat));
        }

        /// <summary>
        /// Builds the value-added report grouped by course code and filtered to the code of the
        /// course in the URL.
        /// </summary>
        public static ReportingValueAddedGroupedCtlViewModel TabReportingValueAddedGrouped()
        {
            ReportingValueAddedGroupedCtlViewModel addedGroupedCtlViewModel = new ReportingValueAddedGroupedCtlViewModel()
            {
                Grouping1 = "CourseCode",
                Grouping1Name = "Course Code",
                FilterColumn = "CourseCode"
            };
            DataHelper dataHelper = new DataHelper();
            dataHelper.SQLQuery = "SELECT CourseCode FROM Course WHERE ID = @CourseID";
            dataHelper.AddParameter("CourseID", URLHelper.RecordID(), SqlDbType.Int);
            // Filter holds the course code itself, matching FilterColumn CourseCode, and
            // Initialise is called only after the grouping and filter fields are set.
            addedGroupedCtlViewModel.Filter = dataHelper.ExecuteScalar();
            addedGroupedCtlViewModel.Initialise();
            return addedGroupedCtlViewModel;
        }

        /// <summary>
        /// Reads the course code for the record ID, trims surrounding spaces and passes it to the
        /// in-year versus final grade report as a CourseCode filter.
        /// </summary>
        public static ReportingInYearVsFinalGradeViewModel TabInYearVsFinalGrade()
        {
            DataHelper dataHelper = new DataHelper();
            dataHelper.SQLQuery = "SELECT CourseCode FROM Course WHERE ID = @ID";
            dataHelper.AddParameter("ID", URLHelper.RecordID(), SqlDbType.Int);
            ReportingInYearVsFinalGradeViewModel gradeViewModel = new ReportingInYearVsFinalGradeViewModel()
            {
                FilterColumn = "CourseCode",
                FilterValue = dataHelper.ExecuteScalar().Trim()
            };
            gradeViewModel.Initialise();
            return gradeViewModel;
        }

        /// <summary>
        /// Same lookup as the final grade tab, but it feeds the in-year versus target grade report.
        /// </summary>
        public static ReportingInYearVsTargetGradeViewModel TabInYearVsTargetGrade()
        {
            DataHelper dataHelper = new DataHelper();
            dataHelper.SQLQuery = "SELECT CourseCode FROM Course WHERE ID = @ID";
            dataHelper.AddParameter("ID", URLHelper.RecordID(), SqlDbType.Int);
            ReportingInYearVsTargetGradeViewModel gradeViewModel = new ReportingInYearVsTargetGradeViewModel()
            {
                FilterColumn = "CourseCode",
                FilterValue = dataHelper.ExecuteScalar().Trim()
            };
            gradeViewModel.Initialise();
            return gradeViewModel;
        }

        /// <summary>
        /// Filters the English and Maths student report by course ID directly, so no code lookup is
        /// needed; GradeType is passed through from the caller.
        /// </summary>
        public static ReportingEMStudentCtlViewModel CreateEMStudentReporting(GradeType GradeType)
        {
            ReportingEMStudentCtlViewModel studentCtlViewModel = new ReportingEMStudentCtlViewModel()
            {
                FilterColumn = "CourseID",
                Filter = URLHelper.RecordID(),
                GradeType = GradeType
            };
            studentCtlViewModel.Initialise();
            return studentCtlViewModel;
        }

        /// <summary>
        /// Looks up and trims the course code, then filters the capped in-year English and Maths
        /// report by it.
        /// </summary>
        public static ReportingEMCappedInYearViewModel TabCourseCappedInYear()
        {
            DataHelper dataHelper = new DataHelper();
            dataHelper.SQLQuery = "SELECT CourseCode FROM Course WHERE ID = @ID";
            dataHelper.AddParameter("ID", URLHelper.RecordID(), SqlDbType.Int);
            ReportingEMCappedInYearViewModel inYearViewModel = new ReportingEMCappedInYearViewModel()
            {
                FilterColumn = "CourseCode",
                FilterValue = dataHelper.ExecuteScalar().Trim()
            };
            inYearViewModel.Initialise();
            return inYearViewModel;
        }

        /// <summary>
        /// Same course code lookup, used to filter the capped in-year versus final report.
        /// </summary>
        public static ReportingEMCappedInYearVsFinalViewModel TabCourseCappedInYearVsFinal()
        {
            DataHelper dataHelper = new DataHelper();
            dataHelper.SQLQuery = "SELECT CourseCode FROM Course WHERE ID = @ID";
            dataHelper.AddParameter("ID", URLHelper.RecordID(), SqlDbType.Int);
            ReportingEMCappedInYearVsFinalViewModel inYearVsFinalViewModel = new ReportingEMCappedInYearVsFinalViewModel()
            {
                FilterColumn = "CourseCode",
                FilterValue = dataHelper.ExecuteScalar().Trim()
            };
            inYearVsFinalViewModel.Initialise();
            return inYearVsFinalViewModel;
        }
    }

    /// <summary>
    /// Builds the learning aim search grid, limited to aims that appear in value-added or English
    /// and Maths enrolments for the viewed year, depending on which licences are valid.
    /// </summary>
    public class LearningAimSelectionViewModel
    {
        /// <summary>
        /// Scope of the grid: aims tied to the staff member's teaching groups or college structure,
        /// only aims in their college structure, or all aims.
        /// </summary>
        public enum GridLearningAimSelectionType
        {
            MyLearningAim,
            AllLearningAimInStaffArea,
            AllLearningAim,
        }

        public Grid GridLearningAimSelection { get; set; }
        public PagePanel PagePanel { get; set; }

        /// <summary>
        /// Always opens on the unscoped AllLearningAim grid.
        /// </summary>
        public void Initialise()
        {
            this.PagePanel = new PagePanel();
            this.GridLearningAimSelection = LearningAimSelectionViewModel.CreateGridLearningAimSelection(LearningAimSelectionViewModel.GridLearningAimSelectionType.AllLearningAim);
        }

        /// <summary>
        /// Builds and initialises the grid for the given scope. The scope decides the load method
        /// name, whether the filter starts open, and the extra WHERE clauses inserted into the SQL.
        /// </summary>
        public static Grid CreateGridLearningAimSelection(LearningAimSelectionViewModel.GridLearningAimSelectionType GridLearningAimSelectionTab)
        {
            List<GridColumn> gridColumnList = new List<GridColumn>();
            gridColumnList.Add(new GridColumn()
            {
                ColumnID = "CoreEngMat",
                ColumnName = "Type",
                Width = 1,
                HasDropdownFilter = true
            });
            gridColumnList.Add(new GridColumn()
            {
                ColumnID = "LearningAimRef",
                ColumnName = "Learning Aim Code",
                Width = 2,
                HasDropdownFilter = true
            });
            gridColumnList.Add(new GridColumn()
            {
                ColumnID = "LearningAimRefTitle",
                ColumnName = "Learning Aim Title",
                Width = 4,
                HasDropdownFilter = true
            });
            gridColumnList.Add(new GridColumn()
            {
                ColumnID = "LearningAimRefType",
                ColumnName = "Type",
                Width = 1,
                HasDropdownFilter = true
            });
            gridColumnList.Add(new GridColumn()
            {
                ColumnID = "NotionalNVQLevel",
                ColumnName = "NVQ Level",
                Width = 1,
                HasDropdownFilter = true
            });
            gridColumnList.Add(new GridColumn()
            {
                ColumnID = "AwardBodyCode",
                ColumnName = "Awarding Body",
                Width = 2,
                HasDropdownFilter = true
            });
            // Link parameters for the detail button. Core is only the starting value, because the
            // row handler overwrites this entry for each row.
            Dictionary<string, string> extraLinkParameters = new Dictionary<string, string>();
            extraLinkParameters.Add("CoreEngMat", "Core");
            CacheUserPermission cacheUserPermission = new CacheUserPermission();
            List<GridButton> gridButtonList = new List<GridButton>();
            // The detail link button is added only for users with edit permission on the Learning
            // Aim Detail page. Without that permission the button list stays empty and the row
            // handler returns early.
            if (cacheUserPermission.HasPermission(Permission.PermissionCategory.Page, Permission.PermissionType.Edit, "Learning Aim Detail"))
            {
                GridButton gridButton = new GridButton();
                gridButton.ButtonType = GridButton.buttonType.Link;
                gridButton.CommandName = "Link";
                gridButton.ButtonClass = "glyphicon-option-horizontal";
                gridButton.URL = "Search/LearningAimDetail";
                gridButton.ExtraLinkParameters = extraLinkParameters;
                gridButtonList.Add(gridButton);
            }
            Grid grid = new Grid();
            grid.HasAddNewButton = false;
            grid.HasFilter = true;
            // The filter panel starts open only on the unscoped tab.
            grid.HasFilterOpen = GridLearningAimSelectionTab == LearningAimSelectionViewModel.GridLearningAimSelectionType.AllLearningAim;
            grid.HasPager = true;
            grid.HasExportPDFButton = true;
            grid.HasExportExcelButton = true;
            grid.IsEditable = false;
            grid.HasScrollHeader = true;
            grid.GridButtonWidth = "1";
            grid.Title = "Learning Aims";
            grid.ID = "GridLearningAim";
            grid.DataListName = "LearningAimView";
            grid.PrimaryKeyColumn = "ID";
            grid.MethodController = "Search";
            // These tags go with the @AcademicYearCode and @StaffID placeholders in the load
            // query; StaffID comes from the session, not from the request.
            List<QueryParameter> queryParameterList = new List<QueryParameter>();
            queryParameterList.Add(new QueryParameter()
            {
                Tag = "AcademicYearCode",
                ReplaceValue = URLHelper.GetViewedAcademicYearCode(),
                DataType = SqlDbType.Char
            });
            queryParameterList.Add(new QueryParameter()
            {
                Tag = "StaffID",
                ReplaceValue = SessionHelper.GetSessionValue(SessionHelper.SessionVariable.StaffID),
                DataType = SqlDbType.Int
            });
            // flag is the VA licence check and licenceIsValid is the EM licence check. Each valid
            // licence contributes one SELECT, and when both are valid the two are joined by UNION,
            // which also drops rows repeated across the halves.
            bool flag = LicenceKey.IsValid(LicenceKey.LicenceType.VA);
            bool licenceIsValid = LicenceKey.IsValid(LicenceKey.LicenceType.EM);
            // Value-added half: every aim that has EstActVA rows, labelled 'Value Added'. The
            // inner UNION ALL adds a row with ref ZPROG and ID -1 so EstActVA rows using that ref
            // still join to a learning aim. {0} is the placeholder for the scope filter.
            if (flag)
                grid.SQLQueryLoad = "SELECT DISTINCT 'Value Added' AS CoreEngMat, LA.* FROM EstActVA E INNER JOIN (SELECT LearningAimRef, LearningAimRefTitle, LearningAimRefType, NotionalNVQLevel, AwardBodyCode, ID FROM LearningAim UNION ALL SELECT 'ZPROG','ZPROG','','','',-1) LA ON E.LearningAimRef = LA.LearningAimRef WHERE {0} AcademicYearID = @AcademicYearCode ";
            if (flag & licenceIsValid)
            {
                grid.SQLQueryLoad = grid.SQLQueryLoad + "UNION ";
            }
            if (licenceIsValid)
            {
                // English and Maths half, labelled Maths or English from the title in the same way
                // as the course detail query, with {1} as its scope placeholder. Its column list
                // has to line up with the value-added half for the UNION.
                grid.SQLQueryLoad = grid.SQLQueryLoad + "SELECT DISTINCT CASE WHEN LA.LearningAimRefTitle LIKE '%Math%' THEN 'Maths' ELSE 'English' END AS CoreEngMat, LA.* FROM EngMat_Enrolment_InYear E INNER JOIN (SELECT LearningAimRef, LearningAimRefTitle, LearningAimRefType, NotionalNVQLevel, AwardBodyCode, ID FROM LearningAim UNION ALL SELECT 'ZPROG','ZPROG','','','',-1) LA ON E.LearningAimRef = LA.LearningAimRef WHERE {1} AcademicYearID = @AcademicYearCode ";
            }
            // Each scope fills {0} and {1} through string.Format. Every non-empty filter ends in
            // AND so it chains onto the AcademicYearID test. For example, AllLearningAim with both
            // licences gives '... WHERE  AcademicYearID = @AcademicYearCode UNION SELECT ... WHERE
            // AcademicYearID = @AcademicYearCode'.
            if (GridLearningAimSelectionTab == LearningAimSelectionViewModel.GridLearningAimSelectionType.MyLearningAim)
            {
                grid.MethodLoad = "GridLearningAimSelection_MyLearningAim";
                // Staff scope: enrolments in the staff member's teaching groups or in their
                // college structure units. The English and Maths half uses the separate
                // Staff_MyEngMatTeachingGroup function, and the college structure column name is
                // spliced into the SQL text from CollegeStructureHelper.
                grid.SQLQueryLoad = string.Format(grid.SQLQueryLoad, "(E.TeachingGroupCode IN (SELECT TeachingGroupCode FROM dbo.Staff_MyTeachingGroup(@StaffID, @AcademicYearCode)) OR E." + CollegeStructureHelper.CollegeStructureColumnName() + " IN (SELECT CollegeStructure FROM dbo.Staff_MyCollegeStructure(@StaffID, @AcademicYearCode))) AND ", "(E.TeachingGroupCode IN (SELECT TeachingGroupCode FROM dbo.Staff_MyEngMatTeachingGroup(@StaffID, @AcademicYearCode)) OR E." + CollegeStructureHelper.CollegeStructureColumnName() + " IN(SELECT CollegeStructure FROM dbo.Staff_MyCollegeStructure(@StaffID, @AcademicYearCode))) AND ");
            }
            else if (GridLearningAimSelectionTab == LearningAimSelectionViewModel.GridLearningAimSelectionType.AllLearningAimInStaffArea)
            {
                grid.MethodLoad = "GridLearningAimSelection_AllLearningAimInStaffArea";
                // Area scope drops the teaching group test and keeps only the college structure
                // match in both halves.
                grid.SQLQueryLoad = string.Format(grid.SQLQueryLoad, "E." + CollegeStructureHelper.CollegeStructureColumnName() + " IN (SELECT CollegeStructure FROM dbo.Staff_MyCollegeStructure(@StaffID, @AcademicYearCode)) AND ", "E." + CollegeStructureHelper.CollegeStructureColumnName() + " IN (SELECT CollegeStructure FROM dbo.Staff_MyCollegeStructure(@StaffID, @AcademicYearCode)) AND ");
            }
            else if (GridLearningAimSelectionTab == LearningAimSelectionViewModel.GridLearningAimSelectionType.AllLearningAim)
            {
                grid.MethodLoad = "GridLearningAimSelection_AllLearningAim";
                grid.SQLQueryLoad = string.Format(grid.SQLQueryLoad, string.Empty, string.Empty);
            }
            grid.SQLQueryParameters = queryParameterList;
            grid.GridColumns = gridColumnList;
            grid.GridButtons = gridButtonList;
            // The row handler is attached before InitialiseGrid runs.
            grid.RowCreating += new GridRowCreatingEventHandler(GridLearningAimSelection_RowCreating);
            grid.InitialiseGrid<LearningAimView>();
            return grid;
        }

        /// <summary>
        /// Rewrites the detail button's CoreEngMat link parameter from each row: 'Value Added'
        /// becomes 'Core', while Maths and English pass through. All rows share one button and one
        /// dictionary, so the entry holds the value of the row most recently handled. The early
        /// return covers users without the button, where FirstOrDefault would give null.
        /// </summary>
        private static void GridLearningAimSelection_RowCreating(ref Grid grid, ref baseView Row)
        {
            LearningAimView row = (LearningAimView)Row;
            if (!grid.GridButtons.Any<GridButton>())
                return;
            grid.GridButtons.FirstOrDefault<GridButton>().ExtraLinkParameters["CoreEngMat"] = row.CoreEngMat == "Value Added" ? "Core" : row.CoreEngMat;
        }
    }

    /// <summary>
    /// Course search grid built the same way as the learning aim grid. It lists courses found in
    /// value-added or English and Maths enrolments and adds enabled user-defined course fields as
    /// columns.
    /// </summary>
    public class CourseSelectionViewModel
    {
        /// <summary>
        /// Scope of the grid: courses tied to the staff member's teaching groups or college
        /// structure, only courses in their college structure, or all courses.
        /// </summary>
        public enum GridCourseSelectionType
        {
            MyCourse,
            AllCourseInStaffArea,
            AllCourse,
        }

        public Grid GridCourseSelection { get; set; }
        public PagePanel PagePanel { get; set; }

        /// <summary>
        /// Always opens on the unscoped AllCourse grid.
        /// </summary>
        public void Initialise()
        {
            this.PagePanel = new PagePanel();
            this.GridCourseSelection = CourseSelectionViewModel.CreateGridCourseSelection(CourseSelectionViewModel.GridCourseSelectionType.AllCourse);
        }

        /// <summary>
        /// Builds and initialises the course grid for the given scope, which decides the load
        /// method name, whether the filter starts open and the SQL scope clauses.
        /// </summary>
        public static Grid CreateGridCourseSelection(CourseSelectionViewModel.GridCourseSelectionType GridCourseSelectionTab)
        {
            List<GridColumn> gridColumnList = new List<GridColumn>();
            gridColumnList.Add(new GridColumn()
            {
                ColumnID = "CoreEngMat",
                ColumnName = "Type",
                Width = 1,
                HasDropdownFilter = true
            });
            gridColumnList.Add(new GridColumn()
            {
                ColumnID = "CourseCode",
                ColumnName = "Course Code",
                Width = 3,
                HasDropdownFilter = true
            });
            gridColumnList.Add(new GridColumn()
            {
                ColumnID = "Title",
                ColumnName = "Course Title",
                Width = 5,
                HasDropdownFilter = true
            });
            CacheUserDefinedFields userDefinedFields = new CacheUserDefinedFields();
            int num = 0;
            bool flag = false;
            // Checks the four user-defined string fields for courses. Each enabled field adds a
            // column headed with its configured text and keyed UserDefinedString1 to
            // UserDefinedString4, matching the aliases in the load query.
            for (int index = 1; index <= 4; ++index)
            {
                if (userDefinedFields.UserDefinedFieldsEnabled("UserDefinedString" + index, "Course"))
                {
                    ++num;
                    gridColumnList.Add(new GridColumn()
                    {
                        ColumnID = "UserDefinedString" + index,
                        ColumnName = userDefinedFields.UserDefinedFieldsText("UserDefinedString" + index, "Course"),
                        Width = 2,
                        HasDropdownFilter = true
                    });
                }
                flag = true;
            }
            // Widens the Title column from 5 to 7, locating it by its ColumnID.
            if (flag)
                gridColumnList.Where<GridColumn>(a => a.ColumnID == "Title").FirstOrDefault<GridColumn>().Width = 7;
            Dictionary<string, string> extraLinkParameters = new Dictionary<string, string>();
            extraLinkParameters.Add("CoreEngMat", "Core");
            CacheUserPermission cacheUserPermission = new CacheUserPermission();
            List<GridButton> gridButtonList = new List<GridButton>();
            // The detail link button is added only for users with edit permission on the Course
            // Detail page; otherwise the row handler returns early.
            if (cacheUserPermission.HasPermission(Permission.PermissionCategory.Page, Permission.PermissionType.Edit, "Course Detail"))
            {
                GridButton gridButton = new GridButton();
                gridButton.ButtonType = GridButton.buttonType.Link;
                gridButton.CommandName = "Link";
                gridButton.ButtonClass = "glyphicon-option-horizontal";
                gridButton.URL = "Search/CourseDetail";
                gridButton.ExtraLinkParameters = extraLinkParameters;
                gridButtonList.Add(gridButton);
            }
            Grid grid = new Grid();
            grid.HasAddNewButton = false;
            grid.HasFilter = true;
            // The filter panel starts open only on the unscoped tab.
            grid.HasFilterOpen = GridCourseSelectionTab == CourseSelectionViewModel.GridCourseSelectionType.AllCourse;
            grid.HasPager = true;
            grid.HasExportPDFButton = true;
            grid.HasExportExcelButton = true;
            grid.IsEditable = false;
            grid.HasScrollHeader = true;
            grid.GridButtonWidth = "1";
            grid.Title = "Courses";
            grid.ID = "GridCourse";
            grid.DataListName = "CourseView";
            grid.PrimaryKeyColumn = "ID";
            grid.MethodController = "Search";
            // Tags for the @AcademicYearCode and @StaffID placeholders; StaffID comes from the
            // session.
            List<QueryParameter> queryParameterList = new List<QueryParameter>();
            queryParameterList.Add(new QueryParameter()
            {
                Tag = "AcademicYearCode",
                ReplaceValue = URLHelper.GetViewedAcademicYearCode(),
                DataType = SqlDbType.Char
            });
            queryParameterList.Add(new QueryParameter()
            {
                Tag = "StaffID",
                ReplaceValue = SessionHelper.GetSessionValue(SessionHelper.SessionVariable.StaffID),
                DataType = SqlDbType.Int
            });
            // VA and EM licence checks. Each valid licence contributes one SELECT, and when both
            // are valid the two are joined by UNION.
            bool flag1 = LicenceKey.IsValid(LicenceKey.LicenceType.VA);
            bool licenceIsValid = LicenceKey.IsValid(LicenceKey.LicenceType.EM);
            // Value-added half: joins EstActVA to Course on both course code and academic year so
            // that C.ID is the course row for the viewed year. CourseTitle and the four
            // user-defined strings are aliased to the names the grid columns use.
            if (flag1)
                grid.SQLQueryLoad = "SELECT DISTINCT 'Value Added' AS CoreEngMat, C.ID, E.CourseCode, E.CourseTitle AS Title, E.CourseUserDefinedString1 AS UserDefinedString1, E.CourseUserDefinedString2 AS UserDefinedString2, E.CourseUserDefinedString3 AS UserDefinedString3, E.CourseUserDefinedString4 AS UserDefinedString4 FROM EstActVA E INNER JOIN Course C ON E.CourseCode = C.CourseCode AND E.AcademicYearID = C.AcademicYearID WHERE {0} E.AcademicYearID = @AcademicYearCode ";
            if (flag1 & licenceIsValid)
            {
                grid.SQLQueryLoad = grid.SQLQueryLoad + "UNION ";
            }
            if (licenceIsValid)
            {
                // English and Maths half, with the same join and aliases and with {1} as its scope
                // placeholder. Its column order has to match the value-added half for the UNION.
                grid.SQLQueryLoad = grid.SQLQueryLoad + "SELECT DISTINCT CASE WHEN E.LearningAimRefTitle LIKE '%Math%' THEN 'Maths' ELSE 'English' END AS CoreEngMat, C.ID, E.CourseCode, E.CourseTitle AS Title, E.CourseUserDefinedString1 AS UserDefinedString1, E.CourseUserDefinedString2 AS UserDefinedString2, E.CourseUserDefinedString3 AS UserDefinedString3, E.CourseUserDefinedString4 AS UserDefinedString4 FROM EngMat_Enrolment_InYear E INNER JOIN Course C ON E.CourseCode = C.CourseCode AND E.AcademicYearID = C.AcademicYearID WHERE {1} E.AcademicYearID = @AcademicYearCode ";
            }
            // Fills {0} and {1} per scope in the same way as the learning aim grid; every
            // non-empty filter ends in AND before the AcademicYearID test.
            if (GridCourseSelectionTab == CourseSelectionViewModel.GridCourseSelectionType.MyCourse)
            {
                grid.MethodLoad = "GridCourseSelection_MyCourse";
                grid.SQLQueryLoad = string.Format(grid.SQLQueryLoad, "(E.TeachingGroupCode IN (SELECT TeachingGroupCode FROM dbo.Staff_MyTeachingGroup(@StaffID, @AcademicYearCode)) OR E." + CollegeStructureHelper.CollegeStructureColumnName() + " IN (SELECT CollegeStructure FROM dbo.Staff_MyCollegeStructure(@StaffID, @AcademicYearCode))) AND ", "(E.TeachingGroupCode IN (SELECT TeachingGroupCode FROM dbo.Staff_MyEngMatTeachingGroup(@StaffID, @AcademicYearCode)) OR E." + CollegeStructureHelper.CollegeStructureColumnName() + " IN(SELECT CollegeStructure FROM dbo.Staff_MyCollegeStructure(@StaffID, @AcademicYearCode))) AND ");
            }
            else if (GridCourseSelectionTab == CourseSelectionViewModel.GridCourseSelectionType.AllCourseInStaffArea)
            {
                grid.MethodLoad = "GridCourseSelection_AllCourseInStaffArea";
                grid.SQLQueryLoad = string.Format(grid.SQLQueryLoad, "E." + CollegeStructureHelper.CollegeStructureColumnName() + " IN (SELECT CollegeStructure FROM dbo.Staff_MyCollegeStructure(@StaffID, @AcademicYearCode)) AND ", "E." + CollegeStructureHelper.CollegeStructureColumnName() + " IN (SELECT CollegeStructure FROM dbo.Staff_MyCollegeStructure(@StaffID, @AcademicYearCode)) AND ");
            }
            else if (GridCourseSelectionTab == CourseSelectionViewModel.GridCourseSelectionType.AllCourse)
            {
                grid.MethodLoad = "GridCourseSelection_AllCourse";
                grid.SQLQueryLoad = string.Format(grid.SQLQueryLoad, string.Empty, string.Empty);
            }
            grid.SQLQueryParameters = queryParameterList;
            grid.GridColumns = gridColumnList;
            grid.GridButtons = gridButtonList;
            grid.RowCreating += new GridRowCreatingEventHandler(GridCourseSelection_RowCreating);
            grid.InitialiseGrid<CourseView>();
            return grid;
        }

        /// <summary>
        /// Rewrites the Course Detail link parameter per row, mapping 'Value Added' to 'Core' and
        /// passing Maths and English through. The link therefore carries one of the labels that
        /// LoadCourseDetail parses from the CoreEngMat request value.
        /// </summary>
        private static void GridCourseSelection_RowCreating(ref Grid grid, ref baseView Row)
        {
            CourseView row = (CourseView)Row;
            if (!grid.GridButtons.Any<GridButton>())
                return;
            grid.GridButtons.FirstOrDefault<GridButton>().ExtraLinkParameters["CoreEngMat"] = row.CoreEngMat == "Value Added" ? "Core" : row.CoreEngMat;
        }
    }
}
