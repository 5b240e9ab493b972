/*
 * Builds the model behind a student detail page, where an optional CoreEngMat request value
 * chooses between the core student data and the English/Maths student data. Initialise runs its
 * steps in a fixed order: LoadStudentDetail parses CoreEngMat and reads the student row, and
 * SetVisibility decides which tab groups to show from licences and that filter. LoadPagePanel and
 * LoadTab then rely on the CoreEngMat already set. The static methods are called separately to
 * build the record selector and the enrolment grids, and they read the student reference and
 * academic year from the request, not from this object's state.
 */
using Elmah;
using OneGradeEnum;
using SELDEVEX;
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Web;


namespace OneGradeWeb
{
    public class StudentDetailViewModel
    {
        public StudentView StudentView { get; set; }
        public CacheUserDefinedFields CacheUserDefinedFields { get; set; }
        public PagePanel PagePanel { get; set; }
        public bool ShowTabCore { get; set; }
        public bool ShowTabEM { get; set; }
        public string Tab { get; set; }
        /// <summary>
        /// Null when the request has no CoreEngMat value. In that case both student tables are
        /// queried, both tab groups can show, and LoadTab picks a default tab from the licences.
        /// </summary>
        public CoreEngMat? CoreEngMat { get; set; }

        /// <summary>
        /// Order matters: LoadPagePanel and LoadTab read CoreEngMat, which is set by the two calls
        /// before them.
        /// </summary>
        public void Initialise()
        {
            CacheUserDefinedFields = new CacheUserDefinedFields();
            LoadStudentDetail();
            SetVisibility();
            LoadPagePanel();
            LoadTab();
        }

        /// <summary>
        /// For a Core, English or Maths filter, SidePanelIcon "Report" forces that subject's
        /// enrolment tab and "Edit" forces its in-year progress tab. Otherwise the requested Tab is
        /// kept only if it is one of the nine known names, else the subject's in-year progress tab
        /// is used. With no filter, the requested Tab is always replaced. Example: English filter,
        /// no icon, Tab "StudentDetail_QoEMaths" stays as it is, because membership is checked
        /// against all three subjects' names.
        /// </summary>
        public void LoadTab()
        {
            Tab = URLHelper.GetRequestValue("Tab");
            string sidePanelIconRequest = URLHelper.GetRequestValue("SidePanelIcon");
            // Allowed tab names for every subject together; only membership is tested, never
            // whether a name belongs to the current subject.
            string[] columnsToAdd = { "StudentDetail_EnrolmentCore", "StudentDetail_EnrolmentEnglish", "StudentDetail_EnrolmentMaths", "StudentDetail_QoECore", "StudentDetail_QoEEnglish", "StudentDetail_QoEMaths", "InYearProgressDetailCore", "InYearProgressDetailEnglish", "InYearProgressDetailMaths" };

            if (CoreEngMat == OneGradeEnum.CoreEngMat.Core)
            {
                if (sidePanelIconRequest == "Report")
                {
                    Tab = "StudentDetail_EnrolmentCore";
                    return;
                }
                else if (sidePanelIconRequest == "Edit")
                {
                    Tab = "InYearProgressDetailCore";
                    return;

                }
                else if (!columnsToAdd.Where(a => a == Tab).Any())
                {
                    Tab = "InYearProgressDetailCore";
                    return;
                }
            }
            else if (CoreEngMat == OneGradeEnum.CoreEngMat.English)
            {
                if (sidePanelIconRequest == "Report")
                {
                    Tab = "StudentDetail_EnrolmentEnglish";
                    return;
                }
                else if (sidePanelIconRequest == "Edit")
                {
                    Tab = "InYearProgressDetailEnglish";
                    return;

                }
                else if (!columnsToAdd.Where(a => a == Tab).Any())
                {
                    Tab = "InYearProgressDetailEnglish";
                    return;
                }
            }
            else if (CoreEngMat == OneGradeEnum.CoreEngMat.Maths)
            {
                if (sidePanelIconRequest == "Report")
                {
                    Tab = "StudentDetail_EnrolmentMaths";
                    return;
                }
                else if (sidePanelIconRequest == "Edit")
                {
                    Tab = "InYearProgressDetailMaths";
                    return;

                }
                else if (!columnsToAdd.Where(a => a == Tab).Any())
                {
                    Tab = "InYearProgressDetailMaths";
                    return;
                }
            }
            else if (CoreEngMat == null)
            {
                // A valid VA licence gives the core tab; in every other case the English tab is
                // chosen, without checking the EM licence.
                if (LicenceKey.IsValid(LicenceKey.LicenceType.VA))
                {
                    Tab = "InYearProgressDetailCore";
                    return;
                }
                else
                {
                    Tab = "InYearProgressDetailEnglish";
                    return;
                }

            }
        }

        /// <summary>
        /// Reads one student row, choosing the table from CoreEngMat. The same filter is also
        /// parsed in SetVisibility, so either method can set it.
        /// </summary>
        public void LoadStudentDetail()
        {
            DataHelper dh = new DataHelper();


            // The core and English/Maths queries select identical columns in the same order, which
            // the UNION below needs. AgeOn31Aug passes a date built from the year number to
            // dbo.GetAgeOnDate with DOB: AcademicYearNo 2023 becomes '20230831', which is then
            // cast to DateTime.
            string coreQuery = "SELECT " +
            "S.ID, " +
            "S.AcademicYearID, " +
            "S.StudentRef, " +
            "S.Surname, " +
            "S.Forenames, " +
            "S.DOB, " +
            "S.EthnicityID, " +
            "E.Code AS EthnicityCode, " +
            "E.Definition AS EthnicityDefinition, " +
            "S.Gender, " +
            "S.TutorGroupCode, " +
            "S.UserDefinedString1, " +
            "S.UserDefinedString2, " +
            "S.UserDefinedNumber, " +
            "S.UserDefinedDate, " +
            "S.UserDefinedString3, " +
            "S.UserDefinedString4, " +
            "S.LLDDandHealthProblemID, " +
            "L.Code AS LLDDandHealthProblemCode, " +
            "L.Definition AS LLDDandHealthProblemDefinition, " +
            "S.FreeSchoolMeal, " +
            "S.UserDefinedString5, " +
            "S.UserDefinedString6, " +
            "S.UserDefinedString7, " +
            "S.UserDefinedString8, " +
            "S.UserDefinedNumber2, " +
            "dbo.GetAgeOnDate(CAST(CAST(A.AcademicYearNo AS VARCHAR(4)) + '0831' AS DateTime),S.DOB) AS AgeOn31Aug " +
            "FROM Student S " +
            "LEFT JOIN Ethnicity E ON S.EthnicityID = E.ID " +
            "LEFT JOIN LLDDandHealthProblem L ON S.LLDDandHealthProblemID = L.ID " +
            "LEFT JOIN AcademicYear A ON S.AcademicYearID = A.AcademicYearID ";
            coreQuery += "WHERE S.StudentRef = @StudentRef AND S.AcademicYearID = @AcademicYearCode ";

            // Same column list as coreQuery, but read from EngMatStudent.
            string engMatQuery = "SELECT " +
            "S.ID, " +
            "S.AcademicYearID, " +
            "S.StudentRef, " +
            "S.Surname, " +
            "S.Forenames, " +
            "S.DOB, " +
            "S.EthnicityID, " +
            "E.Code AS EthnicityCode, " +
            "E.Definition AS EthnicityDefinition, " +
            "S.Gender, " +
            "S.TutorGroupCode, " +
            "S.UserDefinedString1, " +
            "S.UserDefinedString2, " +
            "S.UserDefinedNumber, " +
            "S.UserDefinedDate, " +
            "S.UserDefinedString3, " +
            "S.UserDefinedString4, " +
            "S.LLDDandHealthProblemID, " +
            "L.Code AS LLDDandHealthProblemCode, " +
            "L.Definition AS LLDDandHealthProblemDefinition, " +
            "S.FreeSchoolMeal, " +
            "S.UserDefinedString5, " +
            "S.UserDefinedString6, " +
            "S.UserDefinedString7, " +
            "S.UserDefinedString8, " +
            "S.UserDefinedNumber2, " +
            "dbo.GetAgeOnDate(CAST(CAST(A.AcademicYearNo AS VARCHAR(4)) + '0831' AS DateTime),S.DOB) AS AgeOn31Aug " +
            "FROM EngMatStudent S " +
            "LEFT JOIN Ethnicity E ON S.EthnicityID = E.ID " +
            "LEFT JOIN LLDDandHealthProblem L ON S.LLDDandHealthProblemID = L.ID " +
            "LEFT JOIN AcademicYear A ON S.AcademicYearID = A.AcademicYearID ";
            engMatQuery += "WHERE S.StudentRef = @StudentRef AND S.AcademicYearID = @AcademicYearCode";

            // Both parameters are added once; in the UNION case both SELECTs use the same names,
            // so one set of values serves both.
            dh.AddParameter("StudentRef", URLHelper.RecordID(), SqlDbType.VarChar);
            dh.AddParameter("AcademicYearCode", URLHelper.GetViewedAcademicYearCode(), SqlDbType.Char);

            if (!String.IsNullOrEmpty(URLHelper.GetRequestValue("CoreEngMat")))
            {
                // Enum.Parse is case-sensitive and accepts member names or numeric strings; any
                // other text makes it throw, which stops Initialise at this step.
                CoreEngMat = (CoreEngMat)Enum.Parse(typeof(OneGradeEnum.CoreEngMat), URLHelper.GetRequestValue("CoreEngMat"));
            }


            // If CoreEngMat holds a value outside these three members, none of the branches runs
            // and SQLQuery is not assigned here.
            if (CoreEngMat == OneGradeEnum.CoreEngMat.Core)
            {
                dh.SQLQuery = coreQuery;
            }
            else if (CoreEngMat == OneGradeEnum.CoreEngMat.English || CoreEngMat == OneGradeEnum.CoreEngMat.Maths)
            {
                dh.SQLQuery = engMatQuery;
            }
            else if (CoreEngMat == null)
            {
                // No filter means the student may be in either table, so both are read; UNION
                // drops rows identical in every column.
                dh.SQLQuery = coreQuery + " UNION " + engMatQuery;
            }


            StudentView = dh.CreateRecord<StudentView>();
        }

        /// <summary>
        /// The panel stays a new empty PagePanel unless StudentSelectionTab is "MyStudent". In that
        /// case it comes from HomeViewModel using the CoreEngMat already parsed.
        /// </summary>
        public void LoadPagePanel()
        {
            string selectionTab = URLHelper.GetRequestValue("StudentSelectionTab");

            PagePanel = new PagePanel();
            if (selectionTab == "MyStudent")
            {
                PagePanel = HomeViewModel.LoadPagePanel(CoreEngMat);
            }
        }

        /// <summary>
        /// Builds the student picker from students in the signed-in staff member's teaching groups
        /// for the viewed year. The core query is included when the VA licence is valid and the
        /// English/Maths query when EM is valid, joined with UNION when both are valid.
        /// </summary>
        public static Grid StudentDetailRecordSelector()
        {
            CacheUserPermission userPermissions = new CacheUserPermission();

            PagePanelRecordSelector recordselector = new PagePanelRecordSelector();
            string selectionTab = URLHelper.GetRequestValue("StudentSelectionTab");
            bool isVAOn = LicenceKey.IsValid(LicenceKey.LicenceType.VA);
            bool isEMOn = LicenceKey.IsValid(LicenceKey.LicenceType.EM);

            if (isVAOn)
            {
                // DISTINCT lists a student once even with several core enrolments; {0} is a
                // placeholder filled by string.Format below.
                recordselector.SQLQuery = "SELECT DISTINCT " +
                "S.StudentRef, " +
                "S.Forenames + ' ' + S.Surname AS StudentName " +
                "FROM Enrolment E " +
                "INNER JOIN Student S ON E.StudentID = S.ID " +
                "WHERE {0} S.AcademicYearID = @AcademicYearCode ";
            }

            if (isVAOn && isEMOn)
            {
                recordselector.SQLQuery += "UNION ";
            }

            // Uses placeholder {1}, so each part gets its own teaching-group filter from the same
            // Format call.
            if (isEMOn)
            {
                recordselector.SQLQuery += "SELECT " +
                    "S.StudentRef, " +
                    "S.Forenames + ' ' + S.Surname AS StudentName " +
                    "FROM EngMatEnrolment E " +
                    "INNER JOIN EngMatStudent S ON E.EngMatStudentID = S.ID " +
                    "WHERE {1} S.AcademicYearID = @AcademicYearCode";
            }

            // Each filter ends in "AND ", so it joins onto the year condition. "WHERE {0}
            // S.AcademicYearID = @AcademicYearCode" becomes "WHERE E.TeachingGroupCode IN (...)
            // AND S.AcademicYearID = @AcademicYearCode". A query with only {1} still formats,
            // because an unused argument is allowed.
            recordselector.SQLQuery = string.Format(recordselector.SQLQuery, "E.TeachingGroupCode IN (SELECT TeachingGroupCode FROM dbo.Staff_MyTeachingGroup(@StaffID, @AcademicYearCode)) AND ", "E.TeachingGroupCode IN (SELECT TeachingGroupCode FROM dbo.Staff_MyEngMatTeachingGroup(@StaffID, @AcademicYearCode)) AND "); ;

            // Carries StudentSelectionTab and any CoreEngMat onto each record link. The detail
            // page then reads them in LoadPagePanel, LoadStudentDetail and SetVisibility and keeps
            // the same panel and subject filter.
            Dictionary<string, string> extra = new Dictionary<string, string>();
            extra.Add("StudentSelectionTab", selectionTab);
            if (!String.IsNullOrEmpty(URLHelper.GetRequestValue("CoreEngMat")))
            {
                extra.Add("CoreEngMat", URLHelper.GetRequestValue("CoreEngMat"));
            }
            // StaffID comes from the session and feeds both teaching-group functions alongside the
            // academic year.
            recordselector.SQLQueryParameters = new List<QueryParameter>() {
           new QueryParameter() { Tag = "AcademicYearCode", ReplaceValue = URLHelper.GetViewedAcademicYearCode(), DataType = System.Data.SqlDbType.Char },
           new QueryParameter() { Tag = "StaffID", ReplaceValue = SessionHelper.GetSessionValue(SessionHelper.SessionVariable.StaffID), DataType = System.Data.SqlDbType.Char}
          };

            recordselector.ExtraLinkParameters = extra;

            recordselector.GridColumn = new GridColumn() { ColumnName = "StudentName", ColumnID = "StudentName", Width = 9 };
            recordselector.URL = "Search/StudentDetail";
            recordselector.DataListName = "StudentView";
            // Records are keyed by StudentRef, the same value the detail page queries by.
            recordselector.PrimaryKeyColumn = "StudentRef";
            recordselector.GenerateGrid<StudentView>();

            return recordselector.RecordSelectorGrid;
        }

        /// <summary>
        /// Builds a read-only popup grid of the student's core enrolments for the viewed year from
        /// vEnrolment. The INNER JOINs leave out any enrolment without a matching Course,
        /// LearningAim or Completion row.
        /// </summary>
        public static Grid CreateGridValueAddedEnrolmentCore()
        {
            List<GridColumn> columns = new List<GridColumn>();
            columns.Add(new GridColumn() { ColumnID = "TeachingGroupCode", ColumnName = "Group Code", Width = 1, TooltipColumnID = "TeachingGroupTitle" });
            columns.Add(new GridColumn() { ColumnID = "CourseCode", ColumnName = "Course Code", Width = 1 });
            columns.Add(new GridColumn() { ColumnID = "LearningAimRef", ColumnName = "Learning Aim", Width = 1, TooltipColumnID = "LearningAimTitle" });
            columns.Add(new GridColumn() { ColumnID = "TeachingGroupTitle", ColumnName = "Group Title", Width = 2 });
            columns.Add(new GridColumn() { ColumnID = "CourseTitle", ColumnName = "Course Title", Width = 2 });
            columns.Add(new GridColumn() { ColumnID = "LearningAimTitle", ColumnName = "Learning Aim Title", Width = 2 });
            columns.Add(new GridColumn() { ColumnID = "CompletionDescription", ColumnName = "Completion", Width = 1 });
            columns.Add(new GridColumn() { ColumnID = "NotionalNVQLevel", ColumnName = "Level", Width = 1 });
            columns.Add(new GridColumn() { ColumnID = "StartDate", ColumnName = "Start Date", Width = 1, Format = "{0:dd/MM/yyyy}" });
            columns.Add(new GridColumn() { ColumnID = "PlannedEndDate", ColumnName = "Planned End Date", Width = 1, Format = "{0:dd/MM/yyyy}" });
            columns.Add(new GridColumn() { ColumnID = "ActualEndDate", ColumnName = "Actual End Date", Width = 1, Format = "{0:dd/MM/yyyy}" });
            columns.Add(new GridColumn() { ColumnID = "EnrolmentGrade", ColumnName = "Final Grade", Width = 1 });

            // No row buttons, matching the zero button width set on the grid.
            List<GridButton> gridButtons = new List<GridButton>();

            Grid grid = new Grid()
            {
                HasAddNewButton = false,
                HasFilter = true,
                HasPager = true,
                HasExportPDFButton = true,
                HasExportExcelButton = true,
                IsEditable = false,
                HasScrollHeader = true,
                InPopup = true,
                GridButtonWidth = "0",
                Title = "Enrolments",
                ID = "GridValueAddedEnrolment",
                DataListName = "EstActVAView",
                PrimaryKeyColumn = "ID",
                MethodController = "Search"
            };

            List<QueryParameter> parameters = new List<QueryParameter>();

            grid.MethodLoad = "GridValueAddedEnrolmentCore";
            // TeachingGroupTitle is just TeachingGroupCode under another alias, so that column and
            // the group code tooltip show the code.
            grid.SQLQueryLoad = "SELECT E.ID, E.TeachingGroupCode, E.CourseID, C.CourseCode, E.LearningAimRef, E.TeachingGroupCode AS TeachingGroupTitle, C.Title AS CourseTitle, LA.LearningAimRefTitle AS LearningAimTitle, CO.Description AS CompletionDescription, E.NotionalNVQLevel, E.StartDate, E.PlannedEndDate, E.ActualEndDate, E.EnrolmentGrade " +
                "FROM vEnrolment E " +
                "INNER JOIN Course C ON E.CourseID = C.ID " +
                "INNER JOIN LearningAim LA ON E.LearningAimRef = LA.LearningAimRef " +
                "INNER JOIN Completion CO ON E.CompletionID = CO.ID " +
                "WHERE E.StudentRef = @StudentRef AND E.AcademicYearID = @AcademicYearCode ";

            parameters.Add(new QueryParameter() { Tag = "StudentRef", ReplaceValue = URLHelper.RecordID(), DataType = SqlDbType.VarChar });
            parameters.Add(new QueryParameter() { Tag = "AcademicYearCode", ReplaceValue = URLHelper.GetViewedAcademicYearCode(), DataType = SqlDbType.Char });

            grid.SQLQueryParameters = parameters;

            grid.GridColumns = columns;
            grid.GridButtons = gridButtons;
            grid.InitialiseGrid<EstActVAView>();

            return grid;
        }

        /// <summary>
        /// A tab group shows only when its licence is valid and CoreEngMat is either unset or one
        /// of its subjects. Example: CoreEngMat Maths with both licences valid gives ShowTabCore
        /// false and ShowTabEM true.
        /// </summary>
        public void SetVisibility()
        {
            if (!String.IsNullOrEmpty(URLHelper.GetRequestValue("CoreEngMat")))
            {
                CoreEngMat = (CoreEngMat)Enum.Parse(typeof(OneGradeEnum.CoreEngMat), URLHelper.GetRequestValue("CoreEngMat"));
            }

            ShowTabCore = LicenceKey.IsValid(LicenceKey.LicenceType.VA) && (!CoreEngMat.HasValue || CoreEngMat == OneGradeEnum.CoreEngMat.Core);
            ShowTabEM = LicenceKey.IsValid(LicenceKey.LicenceType.EM) && (!CoreEngMat.HasValue || CoreEngMat == OneGradeEnum.CoreEngMat.English || CoreEngMat == OneGradeEnum.CoreEngMat.Maths);

        }

        /// <summary>
        /// English and Maths enrolments are looked up by the EngMatStudent ID, not by StudentRef.
        /// </summary>
        public static Grid CreateGridValueAddedEnrolmentEnglish()
        {
            return InYearProgressViewModel.CreateGridInYearProgressEnrolment(GetEngMatStudentID(), OneGradeEnum.GradeType.English, false);
        }

        public static Grid CreateGridValueAddedEnrolmentMaths()
        {
            return InYearProgressViewModel.CreateGridInYearProgressEnrolment(GetEngMatStudentID(), OneGradeEnum.GradeType.Maths, false);
        }

        /// <summary>
        /// Finds the EngMatStudent ID for the requested student and viewed year as a string. If
        /// ExecuteScalar gives null or empty, "0" is returned instead, so the grid builders always
        /// receive a value.
        /// </summary>
        public static string GetEngMatStudentID()
        {
            SELDEVEX.DataHelper dh = new SELDEVEX.DataHelper();
            dh.SQLQuery = "SELECT ID FROM EngMatStudent WHERE StudentRef = @StudentRef AND AcademicYearID = @AcademicYearID";
            dh.AddParameter("StudentRef", SELDEVEX.URLHelper.RecordID(), System.Data.SqlDbType.VarChar);
            dh.AddParameter("AcademicYearID", SELDEVEX.URLHelper.GetViewedAcademicYearCode(), System.Data.SqlDbType.Char);

            var result = dh.ExecuteScalar();

            result = String.IsNullOrEmpty(result) ? "0" : result;

            return result;
        }
    }
}
