/*
 * Builds the data for the home page's side panel and in-year progress section, choosing what to
 * build from the session's permission group. Staff get a PagePanel of four or five record
 * selectors: groups, courses, learning aims, an optional college structure selector, and students.
 * Each selector holds a SQL query limited to the staff member's teaching groups or college
 * structure for the viewed academic year, and to English or Maths rows when that module is chosen.
 * The module comes from the "CoreEngMat" request value or, when that is absent, from a licence
 * check. Each selector reads the request to decide whether it starts expanded, and passes the
 * panel section, tab and module on as link parameters through AddExtraParameter. Non-staff users
 * get an empty panel.
 */
using OneGradeEnum;
using SELDEVEX;
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Web;

namespace OneGradeWeb
{
    /// <summary>
    /// Page model filled by Initialise; its public static members can also be called on their own
    /// to build a panel or a single selector from the current request and session.
    /// </summary>
    public class HomeViewModel
    {
        /// <summary>
        /// Side panel of record selectors: for staff it holds the selectors built by LoadPagePanel,
        /// for other users a new PagePanel with none added.
        /// </summary>
        public PagePanel PagePanel { get; set; }

        /// <summary>
        /// Stays null unless the user has the required right on the "In Year Progress" page: Edit
        /// for staff, Open for others.
        /// </summary>
        public InYearProgressViewModel InYearProgressViewModel { get; set; }

        /// <summary>
        /// Read from the session by Initialise and used there to choose between the staff and
        /// non-staff paths.
        /// </summary>
        public Permission.PermissionGroupType PermissionGroupType { get; set; }

        /// <summary>
        /// Module the panel queries are built for; only InitialiseStaff assigns it, so after the
        /// non-staff path it keeps the enum's default value.
        /// </summary>
        public CoreEngMat CoreEngMat { get; set; }

        /// <summary>
        /// Call before reading the other properties, because each of them is filled only by the
        /// branch chosen here.
        /// </summary>
        public void Initialise()
        {
            PermissionGroupType = SessionHelper.GetPermissionGroupType();

            // Any group other than Staff takes the non-staff path.
            if (PermissionGroupType == Permission.PermissionGroupType.Staff) InitialiseStaff();
            else InitialiseNonStaff();
        }

        public void InitialiseStaff()
        {
            // The module must be known before the panel is built, because every selector's query
            // and link parameters depend on it.
            CoreEngMat = LoadCurrentModule();

            PagePanel = LoadPagePanel(CoreEngMat);

            CacheUserPermission SecurityHelper = new CacheUserPermission();

            // Staff need the Edit right on the page here, whereas InitialiseNonStaff asks only for
            // Open.
            if (SecurityHelper.HasPermission(Permission.PermissionCategory.Page, Permission.PermissionType.Edit, "In Year Progress"))
            {
                InYearProgressViewModel = new InYearProgressViewModel();
                InYearProgressViewModel.InitialiseStaff();
            }
        }

        public void InitialiseNonStaff()
        {
            // Non-staff users get an empty panel: no selectors are added and CoreEngMat is not
            // loaded.
            PagePanel = new PagePanel();

            CacheUserPermission SecurityHelper = new CacheUserPermission();

            if (SecurityHelper.HasPermission(Permission.PermissionCategory.Page, Permission.PermissionType.Open, "In Year Progress"))
            {
                InYearProgressViewModel = new InYearProgressViewModel();
                InYearProgressViewModel.InitialiseNonStaff();
            }
        }

        /// <summary>
        /// Selectors sit in the list in the order they are added here. The college structure
        /// selector is inserted fourth only when that feature is enabled, so the list has four or
        /// five entries. Each selector does its own request and session lookups.
        /// </summary>
        public static PagePanel LoadPagePanel(CoreEngMat? CoreEngMat)
        {
            PagePanel PagePanel = new PagePanel();

            PagePanel.PagePanelRecordSelectors = new List<PagePanelRecordSelector>();
            PagePanel.PagePanelRecordSelectors.Add(MyGroupRecordSelector(CoreEngMat));

            PagePanel.PagePanelRecordSelectors.Add(MyCourseRecordSelector(CoreEngMat));

            PagePanel.PagePanelRecordSelectors.Add(MyLearningAimRecordSelector(CoreEngMat));

            // When the feature is disabled, only this selector is left out; the group, course and
            // learning aim queries still splice CollegeStructureHelper's column name into their
            // filters.
            if (CollegeStructureHelper.CollegeStructureEnabled())
                PagePanel.PagePanelRecordSelectors.Add(MyCollegeStructureRecordSelector(CoreEngMat));

            PagePanel.PagePanelRecordSelectors.Add(MyStudentRecordSelector(CoreEngMat));

            return PagePanel;
        }

        /// <summary>
        /// With no or an empty "CoreEngMat" request value, the default is Core when the VA licence
        /// is valid and English otherwise, so Maths is reached only when the request names it.
        /// Enum.Parse is case-sensitive here and throws ArgumentException for a name that matches
        /// no member.
        /// </summary>
        public static CoreEngMat LoadCurrentModule()
        {
            if (String.IsNullOrEmpty(URLHelper.GetRequestValue("CoreEngMat")))
            {
                if (LicenceKey.IsValid(LicenceKey.LicenceType.VA))
                    return CoreEngMat.Core;
                else
                    return CoreEngMat.English;
            }
            else
                return (CoreEngMat)Enum.Parse(typeof(CoreEngMat), URLHelper.GetRequestValue("CoreEngMat"));
        }

        public static PagePanelRecordSelector MyGroupRecordSelector(CoreEngMat? CoreEngMat)
        {
            PagePanelRecordSelector PagePanelRecordSelector = new PagePanelRecordSelector();

            if (CoreEngMat == OneGradeEnum.CoreEngMat.Core)
            {
                // GROUP BY gives one row per group code and title. COALESCE keeps a missing title
                // from making the whole label NULL: code "G1" with no title gives "G1 - ". The
                // college structure column name is joined into the SQL text rather than passed as
                // a parameter.
                PagePanelRecordSelector.SQLQuery = "SELECT E.TeachingGroupCode, E.TeachingGroupCode + ' - ' + COALESCE(E.TeachingGroupTitle, '') AS TeachingGroupTitle " +
                                                    "FROM EstActVA E " +
                                                  "WHERE (E.TeachingGroupCode IN (SELECT TeachingGroupCode FROM dbo.Staff_MyTeachingGroup(@StaffID, @AcademicYearCode)) OR E." + CollegeStructureHelper.CollegeStructureColumnName() + " IN " +
                                                            "(SELECT CollegeStructure FROM dbo.Staff_MyCollegeStructure(@StaffID, @AcademicYearCode))) AND E.AcademicYearID = @AcademicYearCode AND E.TeachingGroupCode IS NOT NULL " +
                                                  "GROUP BY E.TeachingGroupCode, E.TeachingGroupTitle " +
                                                  "ORDER BY E.TeachingGroupCode";
            }
            else if(CoreEngMat == OneGradeEnum.CoreEngMat.English || CoreEngMat == OneGradeEnum.CoreEngMat.Maths)
            {
                // Same shape as the Core query, but it uses the English/Maths teaching-group
                // function and filters on @EngMatType, which is "Maths" when the module is Maths.
                PagePanelRecordSelector.SQLQuery = "SELECT E.TeachingGroupCode, E.TeachingGroupCode + ' - ' + COALESCE(E.TeachingGroupTitle, '') AS TeachingGroupTitle " +
                                                    "FROM EngMat_Enrolment_InYear E " +
                                                  "WHERE (E.TeachingGroupCode IN (SELECT TeachingGroupCode FROM dbo.Staff_MyEngMatTeachingGroup(@StaffID, @AcademicYearCode)) OR E." + CollegeStructureHelper.CollegeStructureColumnName() + " IN " +
                                                            "(SELECT CollegeStructure FROM dbo.Staff_MyCollegeStructure(@StaffID, @AcademicYearCode))) AND E.AcademicYearID = @AcademicYearCode AND E.EngMatType = @EngMatType AND E.TeachingGroupCode IS NOT NULL " +
                                                  "GROUP BY E.TeachingGroupCode, E.TeachingGroupTitle " +
                                                  "ORDER BY E.TeachingGroupCode";
            }

            // Supplies values for the @-tags in the query. EngMatType is the module name ("Core",
            // "English" or "Maths") and is listed even though the Core query has no @EngMatType
            // tag; for a null module, ToString on the nullable gives an empty string.
            PagePanelRecordSelector.SQLQueryParameters =
                                                new List<QueryParameter>() {
                                                                            new QueryParameter() { Tag = "StaffID", ReplaceValue = SessionHelper.GetSessionValue(SessionHelper.SessionVariable.StaffID), DataType = SqlDbType.Int },
                                                                            new QueryParameter() { Tag = "AcademicYearCode", ReplaceValue = URLHelper.GetViewedAcademicYearCode(), DataType = SqlDbType.Char },
                                                                            new QueryParameter() { Tag = "EngMatType", ReplaceValue = CoreEngMat.ToString(), DataType = SqlDbType.VarChar }
                                                                            };
            // ColumnID matches the query's TeachingGroupTitle alias.
            PagePanelRecordSelector.GridColumn = new GridColumn() { ColumnName = "TeachingGroupTitle", ColumnID = "TeachingGroupTitle", Width = 9 };
            PagePanelRecordSelector.GridTitle = "My Groups";
            PagePanelRecordSelector.URL = "Search/GroupDetail";

            // A selection tab already in the request is passed on; without one, "MyGroup" is used
            // below.
            string GroupSelectionTab = URLHelper.GetRequestValue("GroupSelectionTab");
            var ExtraLinkParameters = new Dictionary<string, string>();

            // An explicit PanelSection of "Group" opens this selector, any other PanelSection
            // closes it, and with none the page name decides. Unlike the other selectors, an empty
            // page name also opens this one. For example, page "GroupDetail" with no PanelSection
            // lower-cases to "groupdetail", which contains "group", so the selector opens.
            if (URLHelper.GetRequestValue("PanelSection") == "Group")
                PagePanelRecordSelector.IsExpanded = true;
            else if(String.IsNullOrEmpty(URLHelper.GetRequestValue("PanelSection")))
                PagePanelRecordSelector.IsExpanded = String.IsNullOrEmpty(URLHelper.CurrentPageName()) || URLHelper.CurrentPageName().ToLower().Contains("group");
            else
                PagePanelRecordSelector.IsExpanded = false;

            if (String.IsNullOrEmpty(GroupSelectionTab))
                ExtraLinkParameters.Add("GroupSelectionTab", "MyGroup");
            else
                ExtraLinkParameters.Add("GroupSelectionTab", GroupSelectionTab);

            // Adds Tab, CoreEngMat and PanelSection "Group". None of these equals
            // "GroupSelectionTab", so Dictionary.Add meets no duplicate key.
            AddExtraParameter(ref ExtraLinkParameters, CoreEngMat, "Group");

            PagePanelRecordSelector.ExtraLinkParameters = ExtraLinkParameters;

            PagePanelRecordSelector.DataListName = "vEnrolmentView";
            // Key column TeachingGroupCode is one of the two columns the query returns.
            PagePanelRecordSelector.PrimaryKeyColumn = "TeachingGroupCode";
            // GenerateGrid runs last, after the query, parameters, column, title, URL, link
            // parameters and key have all been set.
            PagePanelRecordSelector.GenerateGrid<vEnrolmentView>();

            return PagePanelRecordSelector;
        }

        /// <summary>
        /// Lists distinct courses reached through the staff member's teaching groups or college
        /// structure. Course rows are joined on both code and academic year, so each ID returned is
        /// the Course row for the viewed year.
        /// </summary>
        public static PagePanelRecordSelector MyCourseRecordSelector(CoreEngMat? CoreEngMat)
        {
            CacheUserPermission SecurityHelper = new CacheUserPermission();

            PagePanelRecordSelector PagePanelRecordSelector = new PagePanelRecordSelector();

            string CourseSelectionTab = URLHelper.GetRequestValue("CourseSelectionTab");

            if (CoreEngMat == OneGradeEnum.CoreEngMat.Core)
            {
                // DISTINCT removes repeated courses, and rows are sorted by the "code - title"
                // label.
                PagePanelRecordSelector.SQLQuery = "SELECT DISTINCT C.ID, E.CourseCode + ' - ' + E.CourseTitle AS Title " +
                                                    "FROM EstActVA E INNER JOIN Course C ON E.CourseCode = C.CourseCode AND E.AcademicYearID = C.AcademicYearID " +
                                                   "WHERE E.AcademicYearID = @AcademicYearCode " +
                                                     "AND (E.TeachingGroupCode IN (SELECT TeachingGroupCode FROM dbo.Staff_MyTeachingGroup(@StaffID, @AcademicYearCode)) OR E." + CollegeStructureHelper.CollegeStructureColumnName() + 
                                                            " IN(SELECT CollegeStructure FROM dbo.Staff_MyCollegeStructure(@StaffID, @AcademicYearCode))) " +
                                                   "ORDER BY Title";
            }
            else if(CoreEngMat == OneGradeEnum.CoreEngMat.English ||
                    CoreEngMat == OneGradeEnum.CoreEngMat.Maths)
            {
                // Also returns E.CourseCode, which the Core query does not, so DISTINCT here works
                // on ID, Title and CourseCode together.
                PagePanelRecordSelector.SQLQuery = "SELECT DISTINCT C.ID, E.CourseCode + ' - ' + E.CourseTitle AS Title, E.CourseCode " +
                                    "FROM EngMat_Enrolment_InYear E INNER JOIN Course C ON E.CourseCode = C.CourseCode AND E.AcademicYearID = C.AcademicYearID " +
                                   "WHERE E.AcademicYearID = @AcademicYearCode AND E.EngMatType = @EngMatType " +
                                     "AND (E.TeachingGroupCode IN (SELECT TeachingGroupCode FROM dbo.Staff_MyEngMatTeachingGroup(@StaffID, @AcademicYearCode)) OR E." + CollegeStructureHelper.CollegeStructureColumnName() +
                                            " IN(SELECT CollegeStructure FROM dbo.Staff_MyCollegeStructure(@StaffID, @AcademicYearCode))) " +
                                   "ORDER BY Title";
            }

            var ExtraLinkParameters = new Dictionary<string, string>();

            // Same three tags as the group selector; the Core query has no @EngMatType tag.
            PagePanelRecordSelector.SQLQueryParameters =
                                                new List<QueryParameter>() {
                                                                            new QueryParameter() { Tag = "AcademicYearCode", ReplaceValue = URLHelper.GetViewedAcademicYearCode(), DataType = SqlDbType.Char },
                                                                            new QueryParameter() { Tag = "StaffID", ReplaceValue = SessionHelper.GetSessionValue(SessionHelper.SessionVariable.StaffID), DataType = SqlDbType.Char },
                                                                            new QueryParameter() { Tag = "EngMatType", ReplaceValue = CoreEngMat.ToString(), DataType = SqlDbType.VarChar }
                                                                            };

            // Opens for PanelSection "Course", or, with no PanelSection, when the lower-cased page
            // name contains "course", as "CourseDetail" does.
            if (URLHelper.GetRequestValue("PanelSection") == "Course")
                PagePanelRecordSelector.IsExpanded = true;
            else if (String.IsNullOrEmpty(URLHelper.GetRequestValue("PanelSection")))
                PagePanelRecordSelector.IsExpanded = URLHelper.CurrentPageName().ToLower().Contains("course");
            else
                PagePanelRecordSelector.IsExpanded = false;

            // Default tab "MyCourse" when the request has none.
            if (String.IsNullOrEmpty(CourseSelectionTab))
                ExtraLinkParameters.Add("CourseSelectionTab", "MyCourse");
            else
                ExtraLinkParameters.Add("CourseSelectionTab", CourseSelectionTab);

            AddExtraParameter(ref ExtraLinkParameters, CoreEngMat, "Course");

            PagePanelRecordSelector.ExtraLinkParameters = ExtraLinkParameters;

            // ColumnID "Title" matches the query alias, while the key column "ID" is the Course
            // row ID the query returns.
            PagePanelRecordSelector.GridColumn = new GridColumn() { ColumnName = "CourseTitle", ColumnID = "Title", Width = 9 };
            PagePanelRecordSelector.GridTitle = "My Courses";
            PagePanelRecordSelector.URL = "Search/CourseDetail";

            PagePanelRecordSelector.DataListName = "CourseView";
            PagePanelRecordSelector.PrimaryKeyColumn = "ID";
            PagePanelRecordSelector.GenerateGrid<CourseView>();

            return PagePanelRecordSelector;
        }

        /// <summary>
        /// Lists distinct learning aims reached through the staff member's teaching groups or
        /// college structure. LearningAim is joined on LearningAimRef alone, with no academic-year
        /// condition on the join.
        /// </summary>
        public static PagePanelRecordSelector MyLearningAimRecordSelector(CoreEngMat? CoreEngMat)
        {
            PagePanelRecordSelector PagePanelRecordSelector = new PagePanelRecordSelector();

            CacheUserPermission SecurityHelper = new CacheUserPermission();

            string LearningAimSelectionTab = URLHelper.GetRequestValue("LearningAimSelectionTab");

            if (CoreEngMat == OneGradeEnum.CoreEngMat.Core)
            {
                // The label is "ref - title", and rows are sorted by that label.
                PagePanelRecordSelector.SQLQuery = "SELECT DISTINCT LA.ID, LA.LearningAimRef + ' - ' + LA.LearningAimRefTitle AS LearningAimRefTitle " +
                                                    "FROM EstActVA E INNER JOIN LearningAim LA ON E.LearningAimRef = LA.LearningAimRef " +
                                                   "WHERE E.AcademicYearID = @AcademicYearCode " +
                                                     "AND (E.TeachingGroupCode IN (SELECT TeachingGroupCode FROM dbo.Staff_MyTeachingGroup(@StaffID, @AcademicYearCode)) OR E." + CollegeStructureHelper.CollegeStructureColumnName() +
                                                            " IN(SELECT CollegeStructure FROM dbo.Staff_MyCollegeStructure(@StaffID, @AcademicYearCode))) " +
                                                   "ORDER BY LearningAimRefTitle";
            }
            else if (CoreEngMat == OneGradeEnum.CoreEngMat.English || CoreEngMat == OneGradeEnum.CoreEngMat.Maths)
            {
                // English/Maths version of the query, limited to the module by @EngMatType and
                // using the English/Maths teaching-group function.
                PagePanelRecordSelector.SQLQuery = "SELECT DISTINCT LA.ID, LA.LearningAimRef + ' - ' + LA.LearningAimRefTitle AS LearningAimRefTitle " +
                                    "FROM EngMat_Enrolment_InYear E INNER JOIN LearningAim LA ON E.LearningAimRef = LA.LearningAimRef " +
                                   "WHERE E.AcademicYearID = @AcademicYearCode AND E.EngMatType = @EngMatType " +
                                     "AND (E.TeachingGroupCode IN (SELECT TeachingGroupCode FROM dbo.Staff_MyEngMatTeachingGroup(@StaffID, @AcademicYearCode)) OR E." + CollegeStructureHelper.CollegeStructureColumnName() +
                                            " IN(SELECT CollegeStructure FROM dbo.Staff_MyCollegeStructure(@StaffID, @AcademicYearCode))) " +
                                   "ORDER BY LearningAimRefTitle";
            }

            var ExtraLinkParameters = new Dictionary<string, string>();

            PagePanelRecordSelector.SQLQueryParameters =
                                                new List<QueryParameter>() {
                                                                            new QueryParameter() { Tag = "AcademicYearCode", ReplaceValue = URLHelper.GetViewedAcademicYearCode(), DataType = SqlDbType.Char },
                                                                            new QueryParameter() { Tag = "StaffID", ReplaceValue = SessionHelper.GetSessionValue(SessionHelper.SessionVariable.StaffID), DataType = SqlDbType.Char },
                                                                            new QueryParameter() { Tag = "EngMatType", ReplaceValue = CoreEngMat.ToString(), DataType = SqlDbType.VarChar }
                                                                            };

            // Opens for PanelSection "LearningAim", or, with none, when the lower-cased page name
            // contains "learningaim", as "LearningAimDetail" does.
            if (URLHelper.GetRequestValue("PanelSection") == "LearningAim")
                PagePanelRecordSelector.IsExpanded = true;
            else if (String.IsNullOrEmpty(URLHelper.GetRequestValue("PanelSection")))
                PagePanelRecordSelector.IsExpanded = URLHelper.CurrentPageName().ToLower().Contains("learningaim");
            else
                PagePanelRecordSelector.IsExpanded = false;

            // Default tab "MyLearningAim" when the request has none.
            if (String.IsNullOrEmpty(LearningAimSelectionTab))
                ExtraLinkParameters.Add("LearningAimSelectionTab", "MyLearningAim");
            else
                ExtraLinkParameters.Add("LearningAimSelectionTab", LearningAimSelectionTab);

            AddExtraParameter(ref ExtraLinkParameters, CoreEngMat, "LearningAim");

            PagePanelRecordSelector.ExtraLinkParameters = ExtraLinkParameters;

            // ColumnName and ColumnID both match the query alias LearningAimRefTitle.
            PagePanelRecordSelector.GridColumn = new GridColumn() { ColumnName = "LearningAimRefTitle", ColumnID = "LearningAimRefTitle", Width = 9 };
            PagePanelRecordSelector.GridTitle = "My Learning Aims";
            PagePanelRecordSelector.URL = "Search/LearningAimDetail";

            PagePanelRecordSelector.DataListName = "LearningAimView";
            PagePanelRecordSelector.PrimaryKeyColumn = "ID";
            PagePanelRecordSelector.GenerateGrid<LearningAimView>();

            return PagePanelRecordSelector;
        }

        /// <summary>
        /// Lists the distinct college structure values within the staff member's own college
        /// structure for the viewed year. The column name from CollegeStructureHelper is used to
        /// select, group, order, label the grid column and serve as the key.
        /// </summary>
        public static PagePanelRecordSelector MyCollegeStructureRecordSelector(CoreEngMat? CoreEngMat)
        {
            PagePanelRecordSelector PagePanelRecordSelector = new PagePanelRecordSelector();

            CacheUserPermission SecurityHelper = new CacheUserPermission();

            string CollegeStructureSelectionTab = URLHelper.GetRequestValue("CollegeStructureSelectionTab");
            
            if (CoreEngMat == OneGradeEnum.CoreEngMat.Core)
            {
                // {0} marks where the staff filter goes; String.Format fills it below for both
                // modules. IS NOT NULL with GROUP BY gives one row per non-null value.
                PagePanelRecordSelector.SQLQuery = "SELECT " + CollegeStructureHelper.CollegeStructureColumnName() + " FROM EstActVA E WHERE {0} E.AcademicYearID = @AcademicYearCode AND " + CollegeStructureHelper.CollegeStructureColumnName() + " IS NOT NULL " +
                                                   "GROUP BY " + CollegeStructureHelper.CollegeStructureColumnName() + " ORDER BY " + CollegeStructureHelper.CollegeStructureColumnName();

            }
            else if(CoreEngMat == OneGradeEnum.CoreEngMat.English || CoreEngMat == OneGradeEnum.CoreEngMat.Maths)
            {
                PagePanelRecordSelector.SQLQuery = "SELECT " + CollegeStructureHelper.CollegeStructureColumnName() + " FROM EngMat_Enrolment_InYear E WHERE {0} E.AcademicYearID = @AcademicYearCode AND E.EngMatType = @EngMatType " +
                                                    " AND " + CollegeStructureHelper.CollegeStructureColumnName() + " IS NOT NULL GROUP BY " + CollegeStructureHelper.CollegeStructureColumnName() +
                                                   " ORDER BY " + CollegeStructureHelper.CollegeStructureColumnName();
            }

            // Fills {0} with "E.<column> IN (SELECT ...) AND ", so the WHERE clause reads
            // "E.<column> IN (...) AND E.AcademicYearID = @AcademicYearCode ...". The trailing AND
            // is needed because the placeholder comes before the year test. Any other braces in
            // the query text would also be read as format placeholders.
            PagePanelRecordSelector.SQLQuery = String.Format(PagePanelRecordSelector.SQLQuery, ("E." + CollegeStructureHelper.CollegeStructureColumnName() + " IN " + "(SELECT CollegeStructure FROM dbo.Staff_MyCollegeStructure(@StaffID, @AcademicYearCode)) AND "));

            var ExtraLinkParameters = new Dictionary<string, string>();

            PagePanelRecordSelector.SQLQueryParameters =
                                                new List<QueryParameter>() {
                                                                            new QueryParameter() { Tag = "AcademicYearCode", ReplaceValue = URLHelper.GetViewedAcademicYearCode(), DataType = SqlDbType.Char },
                                                                            new QueryParameter() { Tag = "StaffID", ReplaceValue = SessionHelper.GetSessionValue(SessionHelper.SessionVariable.StaffID), DataType = SqlDbType.Char },
                                                                            new QueryParameter() { Tag = "EngMatType", ReplaceValue = CoreEngMat.ToString(), DataType = SqlDbType.VarChar }
                                                                            };

            // Opens for PanelSection "CollegeStructure", or, with none, when the lower-cased page
            // name contains "collegestructure".
            if (URLHelper.GetRequestValue("PanelSection") == "CollegeStructure")
                PagePanelRecordSelector.IsExpanded = true;
            else if (String.IsNullOrEmpty(URLHelper.GetRequestValue("PanelSection")))
                PagePanelRecordSelector.IsExpanded = URLHelper.CurrentPageName().ToLower().Contains("collegestructure");
            else
                PagePanelRecordSelector.IsExpanded = false;

            if (String.IsNullOrEmpty(CollegeStructureSelectionTab))
                ExtraLinkParameters.Add("CollegeStructureSelectionTab", "MyCollegeStructure");
            else
                ExtraLinkParameters.Add("CollegeStructureSelectionTab", CollegeStructureSelectionTab);

            AddExtraParameter(ref ExtraLinkParameters, CoreEngMat, "CollegeStructure");

            PagePanelRecordSelector.ExtraLinkParameters = ExtraLinkParameters;

            // ColumnID and the key column below are both the configured column, the only one the
            // query returns, so the same value is both shown and used as the key.
            PagePanelRecordSelector.GridColumn = new GridColumn() { ColumnName = "CollegeStructure", ColumnID = CollegeStructureHelper.CollegeStructureColumnName(), Width = 9 };
            // The title is "My " followed by whatever label CollegeStructureHelper provides.
            PagePanelRecordSelector.GridTitle = "My " + CollegeStructureHelper.CollegeStructureLabel();
            PagePanelRecordSelector.URL = "Search/CollegeStructureDetail";

            PagePanelRecordSelector.DataListName = "EstActVAView";
            PagePanelRecordSelector.PrimaryKeyColumn = CollegeStructureHelper.CollegeStructureColumnName();
            PagePanelRecordSelector.GenerateGrid<EstActVAView>();

            return PagePanelRecordSelector;
        }

        /// <summary>
        /// Lists students in the staff member's teaching groups for the viewed year; unlike the
        /// other selectors, it has no college structure alternative. Core joins Enrolment to
        /// Student, while English and Maths read names straight from EngMat_Enrolment_InYear.
        /// </summary>
        public static PagePanelRecordSelector MyStudentRecordSelector(CoreEngMat? CoreEngMat)
        {
            PagePanelRecordSelector PagePanelRecordSelector = new PagePanelRecordSelector();

            CacheUserPermission SecurityHelper = new CacheUserPermission();

            string StudentSelectionTab = URLHelper.GetRequestValue("StudentSelectionTab");

            if (CoreEngMat == OneGradeEnum.CoreEngMat.Core)
            {
                // Uses placeholder {0} and tests the year on the Student row, S.AcademicYearID.
                PagePanelRecordSelector.SQLQuery = "SELECT DISTINCT S.StudentRef, S.Forenames + ' ' + S.Surname AS StudentName " +
                                                     "FROM Enrolment E INNER JOIN Student S ON E.StudentID = S.ID " +
                                                   "WHERE {0} " +
                                                     "S.AcademicYearID = @AcademicYearCode " +
                                                   "ORDER BY S.StudentRef";
            }
            else if(CoreEngMat == OneGradeEnum.CoreEngMat.English || CoreEngMat == OneGradeEnum.CoreEngMat.Maths)
            {
                // Uses {1} rather than {0}, so the single String.Format call below can serve both
                // queries.
                PagePanelRecordSelector.SQLQuery = "SELECT DISTINCT E.StudentRef, E.Forenames + ' ' + E.Surname AS StudentName FROM EngMat_Enrolment_InYear E " +
                                                  "WHERE {1} E.AcademicYearID = @AcademicYearCode AND E.EngMatType = @EngMatType ORDER BY E.StudentRef";
            }

            // Two filters are passed: {0} receives the Core teaching-group filter and {1} the
            // English/Maths one. Each query holds only one placeholder, and String.Format ignores
            // arguments the format does not use, so the English query receives only the
            // Staff_MyEngMatTeachingGroup filter.
            PagePanelRecordSelector.SQLQuery = String.Format(PagePanelRecordSelector.SQLQuery, ("E.TeachingGroupCode IN " +
                                                                                                    "(SELECT TeachingGroupCode FROM dbo.Staff_MyTeachingGroup(@StaffID, @AcademicYearCode)) AND "), 
                                                                                                ("E.TeachingGroupCode IN " +
                                                                                                "(SELECT TeachingGroupCode FROM dbo.Staff_MyEngMatTeachingGroup(@StaffID, @AcademicYearCode)) AND "));

            var ExtraLinkParameters = new Dictionary<string, string>();

            PagePanelRecordSelector.SQLQueryParameters =
                                                new List<QueryParameter>() {
                                                                            new QueryParameter() { Tag = "AcademicYearCode", ReplaceValue = URLHelper.GetViewedAcademicYearCode(), DataType = SqlDbType.Char },
                                                                            new QueryParameter() { Tag = "StaffID", ReplaceValue = SessionHelper.GetSessionValue(SessionHelper.SessionVariable.StaffID), DataType = SqlDbType.Char },
                                                                            new QueryParameter() { Tag = "EngMatType", ReplaceValue = CoreEngMat.ToString(), DataType = SqlDbType.VarChar }
                                                                            };

            // Opens for PanelSection "Student", or, with none, when the lower-cased page name
            // contains "student".
            if (URLHelper.GetRequestValue("PanelSection") == "Student")
                PagePanelRecordSelector.IsExpanded = true;
            else if (String.IsNullOrEmpty(URLHelper.GetRequestValue("PanelSection")))
                PagePanelRecordSelector.IsExpanded = URLHelper.CurrentPageName().ToLower().Contains("student");
            else
                PagePanelRecordSelector.IsExpanded = false;


            // Default tab "MyStudent" when the request has none.
            if (String.IsNullOrEmpty(StudentSelectionTab))
                ExtraLinkParameters.Add("StudentSelectionTab", "MyStudent");
            else
                ExtraLinkParameters.Add("StudentSelectionTab", StudentSelectionTab);

            AddExtraParameter(ref ExtraLinkParameters, CoreEngMat, "Student");

            PagePanelRecordSelector.ExtraLinkParameters = ExtraLinkParameters;

            // The grid shows StudentName, while StudentRef, also returned by the query, is the
            // key.
            PagePanelRecordSelector.GridColumn = new GridColumn() { ColumnName = "StudentName", ColumnID = "StudentName", Width = 9 };
            PagePanelRecordSelector.GridTitle = "My Students";
            PagePanelRecordSelector.URL = "Search/StudentDetail";

            PagePanelRecordSelector.DataListName = "StudentView";
            PagePanelRecordSelector.PrimaryKeyColumn = "StudentRef";
            PagePanelRecordSelector.GenerateGrid<StudentView>();

            return PagePanelRecordSelector;
        }

        /// <summary>
        /// Adds the link parameters all selectors share: Tab only when the request has a non-empty
        /// one, CoreEngMat only when a module is given, and PanelSection every time. The
        /// PanelSection value is the same word each selector compares with the request's
        /// PanelSection to set IsExpanded, such as "Course". Dictionary.Add throws on a repeated
        /// key, so callers must not add these keys beforehand.
        /// </summary>
        public static void AddExtraParameter(ref Dictionary<string, string> ExtraLinkParameters, CoreEngMat? CoreEngMat, string PageType)
        {
            string Tab = URLHelper.GetRequestValue("Tab");

            // A missing or empty Tab is left out rather than added as an empty value.
            if (!String.IsNullOrEmpty(Tab))
                ExtraLinkParameters.Add("Tab", Tab);

            // For Maths this adds "Maths", a name LoadCurrentModule can parse back from a request.
            if(CoreEngMat.HasValue)
                ExtraLinkParameters.Add("CoreEngMat", CoreEngMat.ToString());

            ExtraLinkParameters.Add("PanelSection", PageType);
        }
    }
}
