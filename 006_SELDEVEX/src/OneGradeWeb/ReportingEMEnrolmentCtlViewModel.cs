/*
 * Builds a read-only, filterable, paged report grid of English/Maths enrolment rows for one grade
 * type, and fills footer averages for its progress columns. Initialise stores the grid produced by
 * the static factory. The factory builds a column list whose optional parts depend on whether
 * college structure is enabled and on the request values ShowProgressLatest and ShowProgress1 to
 * ShowProgress8. It then formats the SQL, adds its parameters and subscribes the total-row handler
 * before calling InitialiseGrid. The handler reads the same request values again, so footers are
 * set only on columns the factory actually added.
 */
using SELDEVEX;
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Text.RegularExpressions;
using System.Web;
using System.Web.UI;

namespace OneGradeWeb {
    public class ReportingEMEnrolmentCtlViewModel {
        public Grid GridReportingEMEnrolment { get; set; }
        /// <summary>
        /// Inserted into the SQL text as a column name, but only when it passes the identifier
        /// check in the factory; otherwise no filter clause is added.
        /// </summary>
        public string FilterColumn { get; set; }
        public string Filter { get; set; }
        public OneGradeEnum.GradeType GradeType { get; set; }
        public CacheProgressColumn CacheProgressColumn { get; set; }

        /// <summary>
        /// FilterColumn, Filter and GradeType must be set before this is called, because they are
        /// read once here to build the grid; each call replaces the previous grid.
        /// </summary>
        public void Initialise() {
            CacheProgressColumn = new CacheProgressColumn();
            GridReportingEMEnrolment = CreateGridEMEnrolment(FilterColumn, Filter, GradeType);
        }

        public static Grid CreateGridEMEnrolment(string FilterColumn, string Filter, OneGradeEnum.GradeType GradeType) {
            // The column is shown when the request value is missing. A value such as "true,false"
            // is split and only the first item is parsed, giving true. Any first item other than
            // true or false (case-insensitive) makes Boolean.Parse throw.
            bool showProgressLatest = true;
            if(!String.IsNullOrEmpty(URLHelper.GetRequestValue("ShowProgressLatest"))) {
                showProgressLatest = Boolean.Parse(URLHelper.GetRequestValue("ShowProgressLatest").Split(',')[0]);
            }
            // The first five columns are marked IsFixedScroll with a white background; the rest
            // scroll normally.
            List<GridColumn> listGridColumns = new List<GridColumn> {
                new GridColumn { ColumnID = "VA_Type", ColumnName = "Type", Width = 1, IsFixedScroll = true, CSSClass = "WhiteBackground" },
                new GridColumn { ColumnID = "AcademicYearID", ColumnName = "Ac Year", Width = 1, IsFixedScroll = true, CSSClass = "WhiteBackground" },
                new GridColumn { ColumnID = "StudentRef", ColumnName = "Student Ref", Width = 1, IsFixedScroll = true, CSSClass = "WhiteBackground" },
                new GridColumn { ColumnID = "Forenames", ColumnName = "Forenames", Width = 1, IsFixedScroll = true, CSSClass = "WhiteBackground" },
                new GridColumn { ColumnID = "Surname", ColumnName = "Surname", Width = 1, IsFixedScroll = true, CSSClass = "WhiteBackground" },
                new GridColumn { ColumnID = "AgeOn31Aug", ColumnName = "Age On 31st Aug", Width = 1 },
                new GridColumn { ColumnID = "CurrentYear", ColumnName = "Current Year", Width = 1 },
                new GridColumn { ColumnID = "LearningAimRef", ColumnName = "Learning Aim Ref", Width = 1 },
                new GridColumn { ColumnID = "LearningAimRefTitle", ColumnName = "Learning Aim Ref Title", Width = 2 },
                new GridColumn { ColumnID = "CourseCode", ColumnName = "Course Code", Width = 1 },
                new GridColumn { ColumnID = "CourseTitle", ColumnName = "Course Title", Width = 2 }
            };
            // The column ID comes from the same helper as the extra column appended to the SELECT
            // list, so the grid column and the query column always carry the same name.
            if(CollegeStructureHelper.CollegeStructureEnabled()) {
                listGridColumns.Add(new GridColumn { ColumnID = CollegeStructureHelper.CollegeStructureColumnName(), ColumnName = CollegeStructureHelper.CollegeStructureLabel(), Width = 2 });
            }
            // CSS classes group the columns into course, target and progress sets; the three date
            // columns display as dd/MM/yyyy.
            listGridColumns.AddRange(new List<GridColumn> {
                new GridColumn { ColumnID = "TeachingGroupCode", ColumnName = "Teaching Group Code", Width = 1 },
                new GridColumn { ColumnID = "TeachingGroupTitle", ColumnName = "Teaching Group Title", Width = 2 },
                new GridColumn { ColumnID = "NotionalNVQLevel", ColumnName = "Level", Width = 1 },
                new GridColumn { ColumnID = "StartDate", ColumnName = "Start Date", Width = 1, Format = "{0:dd/MM/yyyy}" },
                new GridColumn { ColumnID = "PlannedEndDate", ColumnName = "Planned End Date", Width = 1, Format = "{0:dd/MM/yyyy}" },
                new GridColumn { ColumnID = "ActualEndDate", ColumnName = "Actual End Date", Width = 1, Format = "{0:dd/MM/yyyy}" },
                new GridColumn { ColumnID = "CompletionStatus", ColumnName = "Completion Status", Width = 1 },
                new GridColumn { ColumnID = "OutcomeDescription", ColumnName = "Outcome Description ", Width = 1 },
                new GridColumn { ColumnID = "WDNumDaysAfterStart", ColumnName = "WD Num Days After Start", Width = 1 },
                new GridColumn { ColumnID = "PriorAttainment_KS4", ColumnName = "Prior Attainment KS4", Width = 1, CSSClass = "ColumnCourse" },
                new GridColumn { ColumnID = "StartPoints", ColumnName = "Start Points", Width = 1, CSSClass = "ColumnCourse" },
                new GridColumn { ColumnID = "StartQOE_HighestGrade", ColumnName = "QoE Start Grade", Width=1, CSSClass = "ColumnCourse" },
                new GridColumn { ColumnID = "StartQOE_HighestQualType", ColumnName = "QoE Start Qual Type", Width=1, CSSClass = "ColumnCourse" },
                new GridColumn { ColumnID = "StartInfo", ColumnName = "Start Info", Width = 1, CSSClass = "ColumnCourse" },
                new GridColumn { ColumnID = "MaximumAvailablePoints", ColumnName = "Max Available Enrol Pts", Width = 1, CSSClass = "ColumnCourse" },
                new GridColumn { ColumnID = "MaxPotentialProgress", ColumnName = "Max Potential Progress", Width = 1, CSSClass = "ColumnCourse" },
                new GridColumn { ColumnID = "TargetGrade", ColumnName = "Target Grade", Width = 1, CSSClass = "ColumnTarget" },
                new GridColumn { ColumnID = "TargetPoints", ColumnName = "Target Points", Width = 1, CSSClass = "ColumnTarget" },
                new GridColumn { ColumnID = "EnrolmentGrade", ColumnName = "Enrolment Grade", Width = 1, CSSClass = "ColumnProgress" },
                new GridColumn { ColumnID = "CappedPoints", ColumnName = "End Points", Width = 1, CSSClass = "ColumnProgress" },
                new GridColumn { ColumnID = "Progress", ColumnName = "Progress Points", Width = 1, CSSClass = "ColumnProgress" },
                new GridColumn { ColumnID = "CappedProgress", ColumnName = "Capped Progress Points", Width = 1, CSSClass = "ColumnProgress" }
            });
            // Each of up to eight in-year checkpoints adds three columns when its flag's first
            // comma item parses as true. For example, ShowProgress2=true and ShowProgress5=true
            // add six columns: IYGrade2, IYPoints2, IYProgress2, then the same for 5. The SQL
            // selects all eight sets regardless.
            for(int i=1; i<=8; i++) {
                if(!String.IsNullOrEmpty(URLHelper.GetRequestValue("ShowProgress" + i)) && Boolean.Parse(URLHelper.GetRequestValue("ShowProgress" + i).Split(',')[0])) {
                    listGridColumns.Add(new GridColumn { ColumnID = "IYGrade" + i, ColumnName = "IY Grade " + i, Width = 1, CSSClass = "ColumnProgress" });
                    listGridColumns.Add(new GridColumn { ColumnID = "IYPoints" + i, ColumnName = "IY Points " + i, Width = 1, CSSClass = "ColumnProgress" });
                    listGridColumns.Add(new GridColumn { ColumnID = "IYProgress" + i, ColumnName = "IY Progress " + i, Width = 1, CSSClass = "ColumnProgress" });
                }
            }
            // The latest in-year columns are appended after any numbered checkpoint columns.
            if(showProgressLatest) {
                listGridColumns.Add(new GridColumn { ColumnID = "MostRecentIYGrade", ColumnName = "Latest In Year Grade", Width = 1, CSSClass = "ColumnProgress" });
                listGridColumns.Add(new GridColumn { ColumnID = "MostRecentIYPoints", ColumnName = "Latest In Year Points", Width = 1, CSSClass = "ColumnProgress" });
                listGridColumns.Add(new GridColumn { ColumnID = "IYProgressMostRecent", ColumnName = "Latest In Year Progress (capped)", Width = 1, CSSClass = "ColumnProgress" });
            }

            // One popup button per row opens the staff grid detail view; the same view is set as
            // the add-new popup file.
            List<GridButton> listGridButtons = new List<GridButton> {
                new GridButton { ButtonType = GridButton.buttonType.Popup, CommandName = "Link", URL = "~/Views/OneGrade/InYearProgressStaffGridDetail.cshtml", ButtonClass = "glyphicon-option-horizontal" }
            }; 
            // The grid ID, load method name, title and postback selector all embed GradeType, so
            // each grade type gets its own distinct identifiers. The {0} placeholder in
            // SQLQueryLoad receives either nothing or the optional filter clause. The college
            // structure column is appended to the SELECT list only when that feature is enabled.
            Grid gridReportingEMEnrolment= new Grid {
                AddNewPopUpFile = "~/Views/OneGrade/InYearProgressStaffGridDetail.cshtml",
                HasFilter = true,
                HasFilterOpen = false,
                HasPager = true,
                HasAddNewButton = false,
                GridButtonWidth = "1",
                HasExportPDFButton = true,
                HasExportExcelButton = true,
                IsEditable = false,
                IsSelectable = false,
                Title = GradeType.ToString(),
                ID = "GridEMEnrolment" + GradeType.ToString(),
                DataListName = "EstActVAView",
                PrimaryKeyColumn = "ID",
                MethodController = "EnglishMaths",
                MethodLoad = "GridEMEnrolment" + GradeType.ToString(),
                HiddenVariables = FilterColumn,
                HiddenVariables2 = Filter,
                HiddenVariables3 = GradeType.ToString(),
                HasScrollHeader = true,
                HasColumnFooter = true,
                PostBackSelector = "#divGridReportingEMEnrolmentOptions[type=" + GradeType.ToString() + "] input",
                SQLQueryLoad = @"SELECT DISTINCT T.ID, T.EngMatType AS VA_Type, T.AcademicYearID, T.EngMatStudentID, T.StudentRef, T.Surname, T.Forenames, T.AgeOn31Aug, T.CurrentYear, T.LearningAimRef, T.LearningAimRefTitle, T.CourseCode, T.CourseTitle, T.TeachingGroupCode, T.TeachingGroupTitle, T.NotionalNVQLevel, T.StartDate, T.PlannedEndDate, T.ActualEndDate, T.CompletionStatus, T.OutcomeDescription, T.WDNumDaysAfterStart,T.PriorAttainment_KS4, T.IYGrade1, T.IYGrade2, T.IYGrade3, T.IYGrade4, T.IYGrade5, T.IYGrade6, T.IYGrade7, T.IYGrade8, T.IYPoints1, T.IYPoints2, T.IYPoints3, T.IYPoints4, T.IYPoints5, T.IYPoints6, T.IYPoints7, T.IYPoints8, T.IYProgress1, T.IYProgress2, T.IYProgress3, T.IYProgress4, T.IYProgress5, T.IYProgress6, T.IYProgress7, T.IYProgress8, T.StartPoints, T.StartInfo, T.StartQOE_HighestGrade, T.StartQOE_HighestQualType, T.MaximumAvailablePoints, T.MaxPotentialProgress, T.EnrolmentGrade, T.TargetGrade, T.TargetPoints,T.CappedPoints, Progress, T.CappedProgress, T.MostRecentIYGrade, T.MostRecentIYPoints, T.IYProgressMostRecent" + (CollegeStructureHelper.CollegeStructureEnabled() ? ", T." + CollegeStructureHelper.CollegeStructureColumnName() : String.Empty) + @" FROM EngMat_Enrolment_InYear T WHERE T.AcademicYearID = @AcademicYearCode AND T.EngMatType = @GradeType {0} ORDER BY T.Surname, T.Forenames, T.LearningAimRef",
                SQLQueryParameters = new List<QueryParameter>()
            };
            // The pattern accepts one identifier, optionally qualified by a single dotted part.
            // For example, "T.CourseCode" passes and yields "AND T.CourseCode = @Filter", while
            // "Course Code" fails because of its space. An empty or failing name removes the
            // placeholder entirely, so the query then filters only by year and grade type.
            if(String.IsNullOrEmpty(FilterColumn) || !Regex.IsMatch(FilterColumn, @"^[A-Za-z_][A-Za-z0-9_]*(\.[A-Za-z_][A-Za-z0-9_]*)?$")) {
                gridReportingEMEnrolment.SQLQueryLoad = String.Format(gridReportingEMEnrolment.SQLQueryLoad, String.Empty, GradeType.ToString());
            } else {
                gridReportingEMEnrolment.SQLQueryParameters.Add(new QueryParameter { Tag = "Filter", ReplaceValue = Filter, DataType = SqlDbType.VarChar });
                gridReportingEMEnrolment.SQLQueryLoad = String.Format(gridReportingEMEnrolment.SQLQueryLoad, "AND " + FilterColumn + " = @Filter", GradeType.ToString());
            }
            // The academic year and grade type are always bound as varchar parameters, whichever
            // filter branch ran above.
            gridReportingEMEnrolment.SQLQueryParameters.Add(new QueryParameter { Tag = "AcademicYearCode", ReplaceValue = URLHelper.GetViewedAcademicYearCode(), DataType = SqlDbType.VarChar });
            gridReportingEMEnrolment.SQLQueryParameters.Add(new QueryParameter { Tag = "GradeType", ReplaceValue = GradeType.ToString(), DataType = SqlDbType.VarChar });
            // The handler, columns and buttons are all attached before InitialiseGrid is called.
            // InitialiseGrid is given EstActVAView, the same type named in DataListName.
            gridReportingEMEnrolment.TotalRowCreating += GridEMEnrolment_TotalRowCreating;
            gridReportingEMEnrolment.GridColumns = listGridColumns;
            gridReportingEMEnrolment.GridButtons = listGridButtons;
            gridReportingEMEnrolment.InitialiseGrid<EstActVAView>();

            return gridReportingEMEnrolment;
        }

        /// <summary>
        /// Writes footer averages for the progress columns. For each column, it reads the property
        /// of that name from every filtered row by reflection and skips nulls. It averages the rest
        /// as decimal, rounds to two places with banker's rounding, and stores the text in that
        /// column's FooterValue. For example, Progress values 0.5, null and 1.25 average to 0.875,
        /// which rounds to "0.88".
        /// </summary>
        private static void GridEMEnrolment_TotalRowCreating(ref Grid grid) {
            // When no rows survive filtering, no footer is set at all.
            if(grid.DataListFilter.Any()) {
                // The non-null check is needed because Average throws on an empty sequence. Values
                // are unboxed straight to decimal, so these properties must hold decimal or
                // nullable decimal values.
                if(grid.DataListFilter.Where(a => a.GetType().GetProperty("Progress").GetValue(a) != null).Any()) {
                    grid.GridColumns.Where(a => a.ColumnID == "Progress").FirstOrDefault().FooterValue = Math.Round(grid.DataListFilter.Where(a => a.GetType().GetProperty("Progress").GetValue(a) != null).Average(a => (decimal)a.GetType().GetProperty("Progress").GetValue(a)), 2).ToString();
                }

                // Capped progress, like Progress, is always in the column list, so its footer
                // needs only the non-null check.
                if(grid.DataListFilter.Where(a => a.GetType().GetProperty("CappedProgress").GetValue(a) != null).Any()) {
                    grid.GridColumns.Where(a => a.ColumnID == "CappedProgress").FirstOrDefault().FooterValue = Math.Round(grid.DataListFilter.Where(a => a.GetType().GetProperty("CappedProgress").GetValue(a) != null).Average(a => (decimal)a.GetType().GetProperty("CappedProgress").GetValue(a)), 2).ToString();
                }
                // This condition mirrors the factory's default, where a missing value means shown.
                // If the two disagreed, FirstOrDefault would return null for the absent column and
                // setting FooterValue would throw.
                if(String.IsNullOrEmpty(URLHelper.GetRequestValue("ShowProgressLatest")) || Boolean.Parse(URLHelper.GetRequestValue("ShowProgressLatest").Split(',')[0])) {
                    if(grid.DataListFilter.Where(a => a.GetType().GetProperty("IYProgressMostRecent").GetValue(a) != null).Any()) {
                        grid.GridColumns.Where(a => a.ColumnID == "IYProgressMostRecent").FirstOrDefault().FooterValue = Math.Round(grid.DataListFilter.Where(a => a.GetType().GetProperty("IYProgressMostRecent").GetValue(a) != null).Average(a => (decimal)a.GetType().GetProperty("IYProgressMostRecent").GetValue(a)), 2).ToString();
                    }
                }
                // The loop variable is captured by the lambdas, but Any and Average run at once
                // within the same iteration, so each lambda sees the current value of i. The
                // request check must match the factory's check so that only columns that exist are
                // looked up.
                for(int i = 1; i <= 8; i++) {
                    if(!String.IsNullOrEmpty(URLHelper.GetRequestValue("ShowProgress" + i)) && Boolean.Parse(URLHelper.GetRequestValue("ShowProgress" + i).Split(',')[0])) {
                        if(grid.DataListFilter.Where(a => a.GetType().GetProperty("IYProgress" + i).GetValue(a) != null).Any()) {
                            grid.GridColumns.Where(a => a.ColumnID == "IYProgress" + i).FirstOrDefault().FooterValue = Math.Round(grid.DataListFilter.Where(a => a.GetType().GetProperty("IYProgress" + i).GetValue(a) != null).Average(a => (decimal)a.GetType().GetProperty("IYProgress" + i).GetValue(a)), 2).ToString();
                        }
                    }
                }
            }
        }
    }
}
