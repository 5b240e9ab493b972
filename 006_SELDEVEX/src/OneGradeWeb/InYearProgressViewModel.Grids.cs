/*
 * Builds the staff and student in-year progress grids for main qualifications (Core) and
 * English/Maths, along with the popup grids, dropdown sources, value-added graph and QoE messages
 * that support them. CreateGridInYearProgress assembles columns, buttons, SQL scope and default
 * filters from licences, permission group, system settings and the show/hide flags posted in
 * request values. It stores those flags again in the grid's HiddenVariables slots, so
 * GridInYearProgress_Command can expand or collapse column groups on a later request. For staff,
 * RowCreating adds links, popup buttons and tooltips built by TooltipProgress from the static
 * formula table, which SetQualificationProgressFormula must fill first. TotalRowCreating puts
 * averages in the footer. The two PreSaveDirectly handlers write edited grades themselves and run
 * a regeneration procedure instead of the grid's own save.
 */
using Elmah;
using SELDEVEX;
using static SELDEVEX.PageBuilderEnum;
using static SELDEVEX.Permission;
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Text;
using System.Web;

namespace OneGradeWeb
{
    /// <summary>
    /// View model for the in-year progress page. Instance members hold one request's grids and
    /// labels. Nearly every builder is static and takes its inputs from request values, session
    /// values and cached settings rather than from the instance.
    /// </summary>
    public class InYearProgressViewModel
    {
        #region Properties
        /// <summary>
        /// Main-qualification grid. InitialiseNonStaff always builds it. InitialiseStaff builds it
        /// only when the English branch is not chosen and a VA licence is valid; otherwise it stays
        /// null.
        /// </summary>
        public Grid GridInYearProgressCore { get; set; }
        /// <summary>
        /// English/Maths grid: staff get the English tab here and non-staff get the combined
        /// EnglishMaths tab.
        /// </summary>
        public Grid GridInYearProgressEnglishMaths { get; set; }
        public PagePanel PagePanel { get; set; }
        /// <summary>
        /// The three label properties are filled by SetLabels, which InitialiseStaff does not call,
        /// so on the staff path they stay null.
        /// </summary>
        public string LabelIntroduction { get; set; }
        public string LabelMainQualProgress { get; set; }
        public string LabelEMProgress { get; set; }

        /// <summary>
        /// Static, so every instance in the process shares the formula rows.
        /// SetQualificationProgressFormula fills it once and TooltipProgress filters it with Where,
        /// which throws while the list is still null.
        /// </summary>
        public static List<QualificationProgressFormulaView> QualificationProgressFormula { get; set; }
        #endregion

        #region Initialisation
        /// <summary>
        /// Staff see one main grid. The formula table is filled before the grid is created because
        /// the staff-only RowCreating handler builds its progress tooltips from it.
        /// </summary>
        public void InitialiseStaff()
        {
            //Initialise PagePanel
            PagePanel = new PagePanel();

            SetQualificationProgressFormula();

            //Create Grid
            if (LicenceKey.IsValid(LicenceKey.LicenceType.EM) && (!LicenceKey.IsValid(LicenceKey.LicenceType.VA) || URLHelper.GetRequestValue("CoreEngMat") == "English"))
            {
                // Worked cases of the condition above. EM valid and VA not valid gives English.
                // Both valid gives Core, unless the request value CoreEngMat is English. Only VA
                // valid gives Core. Neither valid leaves both grids null.
                GridInYearProgressEnglishMaths = CreateGridInYearProgress(GridInYearProgressType.English);
            }
            else if (LicenceKey.IsValid(LicenceKey.LicenceType.VA))
            {
                GridInYearProgressCore = CreateGridInYearProgress(GridInYearProgressType.Core);
            }
        }

        /// <summary>
        /// Non-staff users get both the Core and combined EnglishMaths grids plus the user-defined
        /// intro labels. The formula table is not filled here; RowCreating, which builds tooltips,
        /// is attached only for staff.
        /// </summary>
        public void InitialiseNonStaff()
        {
            //Initialise PagePanel
            PagePanel = new PagePanel();

            SetLabels();

            //Create Grid
            GridInYearProgressCore = CreateGridInYearProgress(GridInYearProgressType.Core);
            GridInYearProgressEnglishMaths = CreateGridInYearProgress(GridInYearProgressType.EnglishMaths);
        }

        /// <summary>
        /// Each member name is turned into strings: request keys such as
        /// GridInYearProgress_CoreHiddenVariables, grid IDs and MethodLoad values, and the
        /// Submit_GridInYearProgress_ JavaScript names in ShowColumnButton. HiddenVariables6 also
        /// holds the name, and the command handler parses it back with Enum.Parse, so renaming a
        /// member changes all of these at once.
        /// </summary>
        public enum GridInYearProgressType
        {
            Core,
            English,
            /// <summary>
            /// CreateGridInYearProgress handles Maths, but neither Initialise method asks for it.
            /// </summary>
            Maths,
            EnglishMaths
        }

        /// <summary>
        /// Chooses what TooltipProgress explains: the latest in-year progress against target, or
        /// the final grade against target.
        /// </summary>
        public enum ProgressType
        {
            InYear,
            Total
        }

        /// <summary>
        /// Builds one progress grid in stages. It reads the show/hide flags from the request, adds
        /// columns in display order, sizes collapsible groups and attaches group toggle buttons. It
        /// then configures the grid and its page-dependent SQL scope, sets default filters on first
        /// load, subscribes events and calls InitialiseGrid. The order of the Columns list is the
        /// display order, and the staff and non-staff paths add different column sets.
        /// </summary>
        public static Grid CreateGridInYearProgress(GridInYearProgressType GridInYearProgressTab)
        {
            //Get label for Current Year
            CacheUserDefinedFields cUDF = new CacheUserDefinedFields();

            //Work out permissions and what to show
            PermissionGroupType pgt = SessionHelper.GetPermissionGroupType();
            bool ShowColumnsAll = false;
            // Request keys are this name plus a suffix: none for show-all, 2 Student, 3 Course, 4
            // Enrolment, 5 Progress, 7 Target and 8 for the per-point show/hide list. These mirror
            // the values stored in gv.HiddenVariables through HiddenVariables8 further down; slot
            // 6 holds the tab and is not read here. For the Core tab the base key is
            // GridInYearProgress_CoreHiddenVariables.
            string HiddenVariablesName = "GridInYearProgress_" + GridInYearProgressTab.ToString() + "HiddenVariables";
            if (!string.IsNullOrEmpty(URLHelper.GetRequestValue(HiddenVariablesName)))
            {
                // bool.Parse accepts only True or False, in any letter case and with surrounding
                // spaces allowed; any other non-empty value throws. A missing or empty value
                // leaves the flag false, so a first visit shows the collapsed default layout.
                ShowColumnsAll = bool.Parse(URLHelper.GetRequestValue(HiddenVariablesName));
            }
            bool ShowColumnsStudent = false;
            if (!string.IsNullOrEmpty(URLHelper.GetRequestValue(HiddenVariablesName + "2")))
            {
                ShowColumnsStudent = bool.Parse(URLHelper.GetRequestValue(HiddenVariablesName + "2"));
            }
            bool ShowColumnsCourse = false;
            if (!string.IsNullOrEmpty(URLHelper.GetRequestValue(HiddenVariablesName + "3")))
            {
                ShowColumnsCourse = bool.Parse(URLHelper.GetRequestValue(HiddenVariablesName + "3"));
            }
            bool ShowColumnsEnrolment = false;
            if (!string.IsNullOrEmpty(URLHelper.GetRequestValue(HiddenVariablesName + "4")))
            {
                ShowColumnsEnrolment = bool.Parse(URLHelper.GetRequestValue(HiddenVariablesName + "4"));
            }
            bool ShowColumnsProgress = false;
            if (!string.IsNullOrEmpty(URLHelper.GetRequestValue(HiddenVariablesName + "5")))
            {
                ShowColumnsProgress = bool.Parse(URLHelper.GetRequestValue(HiddenVariablesName + "5"));
            }
            bool ShowColumnsTarget = false;
            if (!string.IsNullOrEmpty(URLHelper.GetRequestValue(HiddenVariablesName + "7")))
            {
                ShowColumnsTarget = bool.Parse(URLHelper.GetRequestValue(HiddenVariablesName + "7"));
            }
            // A pipe-separated list of True/False flags, one per progress point. When it is empty,
            // the point loop below asks CacheProgressColumn for each point's default visibility in
            // the viewed academic year.
            string ProgressColumnsShowHide = URLHelper.GetRequestValue(HiddenVariablesName + "8");

            //Create New Columns
            List<GridColumn> Columns = new List<GridColumn>();
            if (pgt == PermissionGroupType.Staff)
            {
                // Width is a relative share, and 0 hides a column. Columns that also carry a Style
                // value can be collapsed: the sizing loop after the column list sets their Width
                // to int.Parse(Style) when their group is expanded and to 0 otherwise, so Style
                // holds the expanded width.
                Columns.Add(new GridColumn() { ColumnID = "StudentRef_Grid", ColumnName = "Student Ref", Width = 1, CSSClass = "ColumnStudent", IsFixedScroll = true });

                Columns.Add(new GridColumn() { ColumnID = "Forenames", ColumnName = "Forenames", Width = 1, CSSClass = "ColumnStudent", IsFixedScroll = true });

                Columns.Add(new GridColumn() { ColumnID = "Surname", ColumnName = "Surname", Width = 1, CSSClass = "ColumnStudent", IsFixedScroll = true });

                // With the student group expanded, Group Code goes straight after Surname at index
                // 3. Otherwise it is added after the student columns below. The command handler
                // puts it back at index 3 when the group is expanded later.
                if (ShowColumnsStudent)
                {
                    Columns.Add(new GridColumn() { ColumnID = "TeachingGroupCode", ColumnName = "Group Code", Width = 1, HasDropdownFilter = true, CSSClass = "ColumnCourse", TooltipColumnID = "TeachingGroupTitle", IsFixedScroll = true });
                }

                // Age, DOB, Ethnicity and Gender carry Style, so they stay hidden until the
                // student group or show-all is on. Ethnicity opens at width 2, the others at width
                // 1.
                Columns.Add(new GridColumn() { ColumnID = "AgeOn31Aug", ColumnName = "Age", Width = 0, CSSClass = "ColumnStudent", Style = "1" });

                Columns.Add(new GridColumn() { ColumnID = "DOB", ColumnName = "DOB", Width = 0, CSSClass = "ColumnStudent", Style = "1", Format = "{0:dd/MM/yyyy}" });

                Columns.Add(new GridColumn() { ColumnID = "Ethnicity", ColumnName = "Ethnicity", Width = 0, CSSClass = "ColumnStudent", Style = "2" });

                Columns.Add(new GridColumn() { ColumnID = "Gender", ColumnName = "Gender", Width = 0, CSSClass = "ColumnStudent", Style = "1" });

                if (GridInYearProgressTab != GridInYearProgressType.Core)
                {
                    // Current Year appears only on the English/Maths tabs.
                    Columns.Add(new GridColumn() { ColumnID = "CurrentYear", ColumnName = "Current Year", Width = 0, CSSClass = "ColumnStudent", Style = "1" });
                }
            }

            // This is the collapsed-group placement of Group Code, so the staff path adds it
            // exactly once. Non-staff users reach Group Code only through this line.
            if (!ShowColumnsStudent)
                Columns.Add(new GridColumn() { ColumnID = "TeachingGroupCode", ColumnName = "Group Code", Width = 1, HasDropdownFilter = true, CSSClass = "ColumnCourse", TooltipColumnID = "TeachingGroupTitle", IsFixedScroll = true });

            // Course code, learning aim and their three titles form the Course group. The codes
            // are always visible and carry dropdown filters. The titles have Style 2 and open only
            // with the course group or show-all.
            Columns.Add(new GridColumn() { ColumnID = "CourseCode", ColumnName = "Course Code", Width = 1, HasDropdownFilter = true, TooltipColumnID = "CourseTitle", CSSClass = "ColumnCourse" });

            Columns.Add(new GridColumn() { ColumnID = "LearningAimRef_Grid", ColumnName = "Learning Aim", Width = 1, HasDropdownFilter = true, TooltipColumnID = "LearningAimTitle", CSSClass = "ColumnCourse" });

            Columns.Add(new GridColumn() { ColumnID = "TeachingGroupTitle", ColumnName = "Group Title", Width = 0, HasDropdownFilter = true, CSSClass = "ColumnCourse", Style = "2" });

            Columns.Add(new GridColumn() { ColumnID = "CourseTitle", ColumnName = "Course Title", Width = 0, HasDropdownFilter = true, CSSClass = "ColumnCourse", Style = "2" });

            Columns.Add(new GridColumn() { ColumnID = "LearningAimTitle", ColumnName = "Learning Aim Title", Width = 0, HasDropdownFilter = true, CSSClass = "ColumnCourse", Style = "2" });

            //Declare DDLs
            DropDownList btnDDLGrade = new DropDownList()
            {
                LoadController = "OneGrade",
                LoadAction = "LoadDDLInYearProgressGrade",
                StaticValueField1 = "VA_Type",
                StaticValueField2 = "QualificationID",
                StaticValueField3 = "CA_QualTypeID",
                StaticValueField4 = "OfqualGradingScheme",
                StaticValueField5 = "LearningAimRef",
                PlaceHolderText = "Select Grade..."
            };

            // The action named in the grade dropdown above matches LoadDDLInYearProgressGrade in
            // this class. That method reads the five named row fields back as StaticValueField1 to
            // 5 to choose the grade scale for each row. This effort dropdown and the start-grade
            // dropdown below name no row fields, and their actions match LoadDDLEffortGrade and
            // LoadDDLHighestStartGrade.
            DropDownList btnDDLEffortGrade = new DropDownList()
            {
                LoadController = "OneGrade",
                LoadAction = "LoadDDLEffortGrade",
                PlaceHolderText = "Select Grade..."
            };

            DropDownList btnDDLHighestStartGrade = new DropDownList()
            {
                LoadController = "OneGrade",
                LoadAction = "LoadDDLHighestStartGrade",
                PlaceHolderText = "Select Grade..."
            };

            // Adds columns for each progress point from 1 to 8: grade, notes and, when
            // ShowInYearEffortGrade is on, effort. This gives IDs such as Point3_Grade,
            // Point3_Notes and Point3_EffortDescription. Other code depends on that pattern: the
            // command handler reads the point number from character 5 of the ID, and the save
            // handlers select these IDs as table columns.
            CacheProgressColumn pc = new CacheProgressColumn();
            // Collects the resolved flags for the next request, each followed by a pipe, e.g.
            // True|False|True|True|False|False|False|False|. Split then yields a ninth, empty
            // entry, which index i-1 never reaches.
            string ProgressColumnsShowHideNext = string.Empty;
            for (int i = 1; i <= 8; i++)
            {
                bool ProgressColumnEnabled = false;
                if (string.IsNullOrEmpty(ProgressColumnsShowHide))
                {
                    ProgressColumnEnabled = pc.ProgressColumnEnabled(i, URLHelper.GetViewedAcademicYearCode());
                }
                else
                {
                    // Index i-1 maps point 1 to the first entry. A posted list with fewer than
                    // eight entries throws here.
                    ProgressColumnEnabled = bool.Parse(ProgressColumnsShowHide.Split('|')[i - 1]);
                }
                ProgressColumnsShowHideNext += ProgressColumnEnabled.ToString();
                ProgressColumnsShowHideNext += "|";
                // An enabled point always shows its grade. Its effort (width 1) and notes (width
                // 2) also need the Progress group expanded. Example: an enabled point with the
                // group collapsed gets widths 1, 0 and 0; a disabled point gets 0 for all three
                // whatever the group state.
                int gradeWidth = ProgressColumnEnabled ? 1 : 0;
                int effortWidth = ShowColumnsProgress && ProgressColumnEnabled ? 1 : 0;
                int notesWidth = ShowColumnsProgress && ProgressColumnEnabled ? 2 : 0;

                // Staff columns can be edited on the grid: grade and effort through single-select
                // dropdowns, notes as free text. The non-staff branch adds display-only grade and
                // effort columns and keeps notes at width 0.
                if (pgt == PermissionGroupType.Staff)
                {
                    // Each point's header text comes from CacheProgressColumn for the viewed
                    // academic year, so headings can differ between years.
                    Columns.Add(new GridColumn() { ColumnID = "Point" + i + "_Grade", ColumnName = pc.ProgressColumnDescription(i, URLHelper.GetViewedAcademicYearCode()), Width = gradeWidth, CanDirectlySaveOnGrid = true, CSSClass = "ColumnProgress", DropDownList = btnDDLGrade, InputControlType = PageControlType.DropDownListSingleSelect });

                    Columns.Add(new GridColumn() { ColumnID = "Point" + i + "_Notes", TooltipColumnID = "Point" + i + "_Notes", ColumnName = "Notes", Width = notesWidth, CanDirectlySaveOnGrid = true, CSSClass = "ColumnProgress" });

                    // The setting is read inside the loop, once per point. The effort header text
                    // comes from the InYearEffortGrade user-defined field.
                    bool ShowInYearEffortGrade = new CacheSystemSettingFlag().SystemSettingValue(SystemSetting.SystemSettingFlagName.ShowInYearEffortGrade);
                    if (ShowInYearEffortGrade == true)
                        Columns.Add(new GridColumn() { ColumnID = "Point" + i + "_EffortDescription", ColumnName = cUDF.UserDefinedFieldsText("InYearEffortGrade", "n/a"), Width = effortWidth, CanDirectlySaveOnGrid = true, CSSClass = "ColumnProgress", DropDownList = btnDDLEffortGrade, InputControlType = PageControlType.DropDownListSingleSelect });
                }
                else
                {
                    Columns.Add(new GridColumn() { ColumnID = "Point" + i + "_Grade", ColumnName = pc.ProgressColumnDescription(i, URLHelper.GetViewedAcademicYearCode()), Width = gradeWidth, CSSClass = "ColumnProgress" });

                    // Non-staff notes stay at width 0. The command handler also gives them 0 for
                    // non-staff when the Progress group opens.
                    Columns.Add(new GridColumn() { ColumnID = "Point" + i + "_Notes", ColumnName = "Notes", Width = 0, CanDirectlySaveOnGrid = true, CSSClass = "ColumnProgress" });

                    bool ShowInYearEffortGrade = new CacheSystemSettingFlag().SystemSettingValue(SystemSetting.SystemSettingFlagName.ShowInYearEffortGrade);
                    if (ShowInYearEffortGrade == true)
                        Columns.Add(new GridColumn() { ColumnID = "Point" + i + "_EffortDescription", ColumnName = cUDF.UserDefinedFieldsText("InYearEffortGrade", "n/a"), Width = effortWidth, CSSClass = "ColumnProgress" });
                }
            }

            // Target-group columns. Core staff see QoE points. English/Maths staff see start
            // points, the optional start-grade override columns, and the maximum available points
            // and maximum potential progress.
            if (pgt == PermissionGroupType.Staff)
            {
                if (GridInYearProgressTab == GridInYearProgressType.Core)
                {
                    // RowCreating appends a popup button to the value of this _Grid column, so
                    // FilterColumnID points filtering at the plain numeric QOEPoints_College2dp
                    // column instead.
                    Columns.Add(new GridColumn() { ColumnID = "QOEPoints_College2dp_Grid", ColumnName = "QoE Pts", Width = 1, CSSClass = "ColumnTarget", FilterColumnID = "QOEPoints_College2dp" });
                }
                else
                {
                    Columns.Add(new GridColumn() { ColumnID = "StartPoints_Grid", ColumnName = "Start Points", Width = 1, CSSClass = "ColumnTarget", FilterColumnID = "StartPoints" });

                    // With ShowEMStartingGrade on, staff can override the start grade with the
                    // multi-select start-grade dropdown, and
                    // GridInYearProgressMatEng_PreSaveDirectly turns the chosen grade into points.
                    // The three info columns after it can be collapsed with the Target group.
                    bool ShowEMStartingGrade = new CacheSystemSettingFlag().SystemSettingValue(SystemSetting.SystemSettingFlagName.ShowEMStartingGrade);
                    if (ShowEMStartingGrade == true)
                    {
                        Columns.Add(new GridColumn() { ColumnID = "OGHighestPreviousGCSEGrade", ColumnName = "Over-ride Start Points", Tooltip = "Enter Highest Start Grade if known to be Different", Width = 1, CSSClass = "ColumnTarget", CanDirectlySaveOnGrid = true, DropDownList = btnDDLHighestStartGrade, InputControlType = PageControlType.DropDownListMultiSelect });

                        Columns.Add(new GridColumn() { ColumnID = "StartPointsInfo", ColumnName = "Start Points Info", Width = 0, CSSClass = "ColumnTarget", Style = "1" });

                        Columns.Add(new GridColumn() { ColumnID = "StartQOE_HighestGrade", ColumnName = "QoE Start Grade", Width = 0, CSSClass = "ColumnTarget", Style = "1" });

                        Columns.Add(new GridColumn() { ColumnID = "StartQOE_HighestQualType", ColumnName = "QoE Start Qual Type", Width = 0, CSSClass = "ColumnTarget", Style = "1" });
                    }

                    Columns.Add(new GridColumn() { ColumnID = "MaximumAvailablePoints", ColumnName = "Max Available Enrol Pts", Width = 0, CSSClass = "ColumnTarget", Style = "1" });

                    Columns.Add(new GridColumn() { ColumnID = "MaxPotentialProgress", ColumnName = "Max Potential Progress", Width = 0, CSSClass = "ColumnTarget", Style = "1" });
                }
            }

            // Core target columns appear only when their user-defined field is enabled, and the
            // field's configured text becomes the header. The personal target is declared editable
            // for every user on this tab, but only staff grids enable direct saving.
            if (GridInYearProgressTab == GridInYearProgressType.Core)
            {
                if (cUDF.UserDefinedFieldsEnabled("NationalTargetGrade", "n/a"))
                {
                    Columns.Add(new GridColumn() { ColumnID = "MostRecentCollegeEstGrade", ColumnName = cUDF.UserDefinedFieldsText("NationalTargetGrade", "n/a"), Width = 1, CSSClass = "ColumnTarget" });
                }

                if (cUDF.UserDefinedFieldsEnabled("InflatedTargetGrade", "n/a"))
                {
                    Columns.Add(new GridColumn() { ColumnID = "MostRecentCollegeEstGradeInflated", ColumnName = cUDF.UserDefinedFieldsText("InflatedTargetGrade", "n/a"), Width = 1, CSSClass = "ColumnTarget" });
                }

                if (cUDF.UserDefinedFieldsEnabled("PersonalTargetGrade", "n/a"))
                {
                    Columns.Add(new GridColumn() { ColumnID = "PersonalTargetGrade", ColumnName = cUDF.UserDefinedFieldsText("PersonalTargetGrade", "n/a"), Width = 1, CSSClass = "ColumnTarget", CanDirectlySaveOnGrid = true, DropDownList = btnDDLGrade, InputControlType = PageControlType.DropDownListMultiSelect });
                }
            }
            else
            {
                // English/Maths: staff get the minimum target grade as a collapsible column, while
                // non-staff always see it. Target points and the editable personal target are
                // staff-only; non-staff see a read-only personal target.
                if (pgt == PermissionGroupType.Staff)
                {
                    Columns.Add(new GridColumn() { ColumnID = "TargetGrade", ColumnName = "Minimum Target Grade", Width = 0, CSSClass = "ColumnTarget", Style = "1" });
                }
                else
                {
                    Columns.Add(new GridColumn() { ColumnID = "TargetGrade", ColumnName = "Minimum Target Grade", Width = 1, CSSClass = "ColumnTarget" });
                }

                if (pgt == PermissionGroupType.Staff)
                {
                    Columns.Add(new GridColumn() { ColumnID = "TargetPoints", ColumnName = "Minimum Target Points", Width = 0, CSSClass = "ColumnTarget", Style = "1" });

                    if (cUDF.UserDefinedFieldsEnabled("PersonalTargetGrade", "n/a"))
                    {
                        Columns.Add(new GridColumn() { ColumnID = "PersonalTargetGrade", ColumnName = cUDF.UserDefinedFieldsText("PersonalTargetGrade", "n/a"), Width = 1, CSSClass = "ColumnTarget", CanDirectlySaveOnGrid = true, DropDownList = btnDDLGrade, InputControlType = PageControlType.DropDownListMultiSelect });
                    }
                }
                else
                {
                    if (cUDF.UserDefinedFieldsEnabled("PersonalTargetGrade", "n/a"))
                    {
                        Columns.Add(new GridColumn() { ColumnID = "PersonalTargetGrade", ColumnName = cUDF.UserDefinedFieldsText("PersonalTargetGrade", "n/a"), Width = 1, CSSClass = "ColumnTarget" });
                    }
                }
            }

            // Progress score columns, staff only. Core shows value added with an info button and
            // tooltip, both added in RowCreating, and filters on the numeric source columns.
            // English/Maths shows capped progress.
            if (pgt == PermissionGroupType.Staff)
            {
                if (GridInYearProgressTab == GridInYearProgressType.Core)
                {
                    // TooltipColumnID names the property that RowCreating fills with the
                    // TooltipProgress text for this column.
                    Columns.Add(new GridColumn() { ColumnID = "IYMostRecent_vs_RecentTarget2dp_Grid", ColumnName = "In Year Value Added", Width = 1, CSSClass = "ColumnEnrolment", TooltipColumnID = "TooltipProgressInYear", FilterColumnID = "IYMostRecent_vs_RecentTarget" });

                    Columns.Add(new GridColumn() { ColumnID = "EnrolmentGradeVAScore_vs_MostRecent2dp_Grid", ColumnName = "Final Value Added", Width = 1, CSSClass = "ColumnEnrolment", TooltipColumnID = "TooltipProgressFinal", FilterColumnID = "EnrolmentGradeVAScore_vs_MostRecent" });
                }
                else
                {
                    Columns.Add(new GridColumn() { ColumnID = "IYProgressMostRecent", ColumnName = "Latest In Year Progress (capped)", Width = 1, CSSClass = "ColumnEnrolment" });

                    Columns.Add(new GridColumn() { ColumnID = "CappedProgress", ColumnName = "Final Progress (capped)", Width = 1, CSSClass = "ColumnEnrolment" });
                }
            }

            // Completion is always visible and gets a default filter on first load. The later
            // collapsible Enrolment columns open with the group.
            Columns.Add(new GridColumn() { ColumnID = "CompletionDescription", ColumnName = "Completion", Width = 1, CSSClass = "ColumnEnrolment" });

            Columns.Add(new GridColumn() { ColumnID = "NotionalNVQLevel", ColumnName = "Level", Width = 1, CSSClass = "ColumnEnrolment" });

            if (GridInYearProgressTab == GridInYearProgressType.Core)
            {
                Columns.Add(new GridColumn() { ColumnID = "VA_Type", ColumnName = "VAType", Width = 0, CSSClass = "ColumnEnrolment", Style = "1" });

                Columns.Add(new GridColumn() { ColumnID = "Cohort", ColumnName = "Cohort", Width = 0, CSSClass = "ColumnEnrolment", Style = "1" });

                Columns.Add(new GridColumn() { ColumnID = "Size", ColumnName = "Size", Width = 0, CSSClass = "ColumnEnrolment", Style = "1" });
            }

            Columns.Add(new GridColumn() { ColumnID = "StartDate", ColumnName = "Start Date", Width = 0, CSSClass = "ColumnEnrolment", Format = "{0:dd/MM/yyyy}", Style = "1" });

            Columns.Add(new GridColumn() { ColumnID = "PlannedEndDate", ColumnName = "Planned End Date", Width = 0, CSSClass = "ColumnEnrolment", Format = "{0:dd/MM/yyyy}", Style = "1" });

            Columns.Add(new GridColumn() { ColumnID = "ActualEndDate", ColumnName = "Actual End Date", Width = 0, CSSClass = "ColumnEnrolment", Format = "{0:dd/MM/yyyy}", Style = "1" });

            if (GridInYearProgressTab != GridInYearProgressType.Core)
            {
                Columns.Add(new GridColumn() { ColumnID = "OutcomeDescription", ColumnName = "Outcome", Width = 0, CSSClass = "ColumnEnrolment", Style = "1" });
            }

            if (pgt == PermissionGroupType.Staff)
            {
                Columns.Add(new GridColumn() { ColumnID = "EnrolmentGrade", ColumnName = "Final Grade", Width = 0, CSSClass = "ColumnEnrolment", Style = "1" });
            }
            else
            {
                Columns.Add(new GridColumn() { ColumnID = "EnrolmentGrade", ColumnName = "Final Grade", Width = 1, CSSClass = "ColumnEnrolment" });
            }

            // Key columns with Width 0, no Style and no CSS class, so neither the sizing loop nor
            // the group toggles ever make them visible.
            Columns.Add(new GridColumn() { ColumnID = "StudentAcYrID", ColumnName = "StudentAcYrID", Width = 0 });

            Columns.Add(new GridColumn() { ColumnID = "AcademicYearID", ColumnName = "AcademicYearID", Width = 0 });

            //Hide columns amended by user or when show all is initiated
            foreach (GridColumn gc in Columns.Where(a => !String.IsNullOrEmpty(a.Style)))
            {
                // Only columns with Style are resized here. Show-all expands every group at once;
                // otherwise each group follows its own flag. Example: a Style 2 course title gets
                // width 2 when ShowColumnsCourse is true and 0 when it is false. Progress columns
                // carry no Style, so they keep the widths set in the point loop.
                if (gc.CSSClass == "ColumnStudent")
                {
                    if (ShowColumnsAll || ShowColumnsStudent)
                    {
                        gc.Width = int.Parse(gc.Style);
                    }
                    else
                    {
                        gc.Width = 0;
                    }
                }
                else if (gc.CSSClass == "ColumnCourse")
                {
                    if (ShowColumnsAll || ShowColumnsCourse)
                    {
                        gc.Width = int.Parse(gc.Style);
                    }
                    else
                    {
                        gc.Width = 0;
                    }
                }
                else if (gc.CSSClass == "ColumnEnrolment")
                {
                    if (ShowColumnsAll || ShowColumnsEnrolment)
                    {
                        gc.Width = int.Parse(gc.Style);
                    }
                    else
                    {
                        gc.Width = 0;
                    }
                }
                else if (gc.CSSClass == "ColumnProgress")
                {
                    if (ShowColumnsAll || ShowColumnsProgress)
                    {
                        gc.Width = int.Parse(gc.Style);
                    }
                    else
                    {
                        gc.Width = 0;
                    }
                }
                else if (gc.CSSClass == "ColumnTarget")
                {
                    if (ShowColumnsAll || ShowColumnsTarget)
                    {
                        gc.Width = int.Parse(gc.Style);
                    }
                    else
                    {
                        gc.Width = 0;
                    }
                }
            }

            // Add in Grid header Buttons
            if (pgt == PermissionGroupType.Staff)
            {
                // Each group's expand/collapse toggle goes into the header of its last visible
                // column through PostColumnNameData. LastOrDefault gives null when a group has no
                // visible column, and setting the property then throws. These three lines
                // therefore need at least one visible Student (staff only), Course and Enrolment
                // column.
                Columns.Where(a => a.CSSClass == "ColumnStudent" && a.Width > 0).LastOrDefault().PostColumnNameData = ShowColumnButton("Student", ShowColumnsStudent, GridInYearProgressTab);
            }
            Columns.Where(a => a.CSSClass == "ColumnCourse" && a.Width > 0).LastOrDefault().PostColumnNameData = ShowColumnButton("Course", ShowColumnsCourse, GridInYearProgressTab);
            Columns.Where(a => a.CSSClass == "ColumnEnrolment" && a.Width > 0).LastOrDefault().PostColumnNameData = ShowColumnButton("Enrolment", ShowColumnsEnrolment, GridInYearProgressTab);
            // The Progress toggle is added only when some point column is visible, so a grid with
            // every point disabled has no Progress toggle.
            if (Columns.Where(a => a.CSSClass == "ColumnProgress" && a.Width > 0).Any())
            {
                Columns.Where(a => a.CSSClass == "ColumnProgress" && a.Width > 0).LastOrDefault().PostColumnNameData = ShowColumnButton("Progress", ShowColumnsProgress, GridInYearProgressTab);
            }
            // The Target toggle depends on the grid having collapsible Target columns. Only
            // English/Maths staff grids have those (start-point info, maximum points and minimum
            // target), so Core grids and non-staff grids get no Target toggle.
            if (Columns.Where(a => a.CSSClass == "ColumnTarget" && !String.IsNullOrEmpty(a.Style)).Any())
            {
                Columns.Where(a => a.CSSClass == "ColumnTarget" && a.Width > 0).LastOrDefault().PostColumnNameData = ShowColumnButton("Target", ShowColumnsTarget, GridInYearProgressTab);
            }

            //Create new Grid Buttons
            List<GridButton> btns = new List<GridButton>();

            // Staff rows get a popup button that opens the detail view. AddNewPopUpFile names the
            // same view, but HasAddNewButton stays false.
            if (pgt == PermissionGroupType.Staff)
            {
                btns.Add(new GridButton()
                {
                    ButtonType = GridButton.buttonType.Popup,
                    CommandName = "Popup",
                    URL = "~/Views/OneGrade/InYearProgressStaffGridDetail.cshtml",
                    ToolTip = "Click to see more information about the Students Quals on Entry and how the target grade has been calculated"
                });
            }

            //Create New Grid Header Button
            List<GridButton> headerbtns = new List<GridButton>();

            // Header buttons. LoadOptions (cog) and ContractRowHeight are staff-only.
            // ShowColumnAll is added for every user, with its icon and tooltip matching the
            // current show-all state. The command handler relies on it existing, because it finds
            // the button by CommandName to update it.
            if (pgt == PermissionGroupType.Staff)
            {
                headerbtns.Add(new GridButton()
                {
                    ButtonType = GridButton.buttonType.Command,
                    CommandName = "LoadOptions",
                    ToolTip = "Change which progress columns to display on the grid",
                    ButtonClass = "glyphicon-cog"
                });
            }
            if (ShowColumnsAll)
            {
                headerbtns.Add(new GridButton()
                {
                    ButtonType = GridButton.buttonType.Command,
                    CommandName = "ShowColumnAll",
                    ToolTip = "Shows less columns in the grid",
                    ButtonClass = "glyphicon-resize-small"
                });
            }
            else
            {
                headerbtns.Add(new GridButton()
                {
                    ButtonType = GridButton.buttonType.Command,
                    CommandName = "ShowColumnAll",
                    ToolTip = "Shows all columns in the grid",
                    ButtonClass = "glyphicon-resize-full"
                });
            }
            if (pgt == PermissionGroupType.Staff)
            {
                headerbtns.Add(new GridButton()
                {
                    ButtonType = GridButton.buttonType.Command,
                    CommandName = "ContractRowHeight",
                    ToolTip = "Contract height of rows on grid",
                    ButtonClass = "glyphicon-chevron-up"
                });
            }

            //Check License
            Grid gv = new Grid();
            gv.AddNewPopUpFile = "~/Views/OneGrade/InYearProgressStaffGridDetail.cshtml";
            gv.HasAddNewButton = false;
            // Filtering and the footer row are staff-only. TotalRowCreating, which fills the
            // footer, is also attached only for staff.
            gv.HasFilter = pgt == PermissionGroupType.Staff;
            gv.HasFilterOpen = false;
            gv.ShowAppliedFilter = true;
            gv.HasPager = true;
            gv.HasExportPDFButton = true;
            gv.HasExportExcelButton = true;
            gv.HasColumnFooter = pgt == PermissionGroupType.Staff;
            gv.IsEditable = false;
            gv.HasScrollHeader = true;
            gv.PagerRowsPerPage = 25;
            // Direct saving on the grid needs a staff user plus valid licences: VA and WM for
            // Core, and EM and WM for the English/Maths tabs.
            if (GridInYearProgressTab == GridInYearProgressType.Core)
                gv.HasSaveDirectlyOnGrid = pgt == PermissionGroupType.Staff && LicenceKey.GetLicenceValidity(LicenceKey.LicenceType.VA) == LicenceKey.LicenceValidity.Valid && LicenceKey.GetLicenceValidity(LicenceKey.LicenceType.WM) == LicenceKey.LicenceValidity.Valid;
            else
                gv.HasSaveDirectlyOnGrid = pgt == PermissionGroupType.Staff && LicenceKey.GetLicenceValidity(LicenceKey.LicenceType.EM) == LicenceKey.LicenceValidity.Valid && LicenceKey.GetLicenceValidity(LicenceKey.LicenceType.WM) == LicenceKey.LicenceValidity.Valid;
            gv.AllowHTML = true;

            // The capping note appears under English/Maths staff grids, which are the ones with
            // capped progress columns.
            if (pgt == PermissionGroupType.Staff && GridInYearProgressTab != GridInYearProgressType.Core)
                gv.HTMLAfterGrid = @"<div class='row padding-bottom'><div class='col-xs-12'>*Progress less than -1.0 is capped at -1.0</div></div>";

            // State for the next request. These slots carry the group flags, the tab name (slot 6)
            // and the point list (slot 8), and GridInYearProgress_Command reads and rewrites them.
            // RowCreating also passes slot 6 on as the CoreEngMat link parameter.
            gv.HiddenVariables = ShowColumnsAll.ToString();
            gv.HiddenVariables2 = ShowColumnsStudent.ToString();
            gv.HiddenVariables3 = ShowColumnsCourse.ToString();
            gv.HiddenVariables4 = ShowColumnsEnrolment.ToString();
            gv.HiddenVariables5 = ShowColumnsProgress.ToString();
            gv.HiddenVariables6 = GridInYearProgressTab.ToString();
            gv.HiddenVariables7 = ShowColumnsTarget.ToString();
            gv.HiddenVariables8 = ProgressColumnsShowHideNext.ToString();
            gv.GridButtonWidth = "0";
            gv.Title = "In Year Progress";
            // DataListName and the InitialiseGrid call both name EstActVAView, which is the row
            // type that the handlers below cast rows to.
            gv.DataListName = "EstActVAView";
            gv.PrimaryKeyColumn = "ID";
            gv.MethodController = "OneGrade";

            //Declare parameters
            List<QueryParameter> lstQueryParameters = new List<QueryParameter>();
            // Every query variant can use these four parameters; the switch statements below add
            // page-specific ones.
            lstQueryParameters.Add(new QueryParameter() { Tag = "AcademicYearCode", ReplaceValue = URLHelper.GetViewedAcademicYearCode(), DataType = SqlDbType.Char });
            lstQueryParameters.Add(new QueryParameter() { Tag = "StaffID", ReplaceValue = SessionHelper.GetSessionValue(SessionHelper.SessionVariable.StaffID), DataType = SqlDbType.Int });
            lstQueryParameters.Add(new QueryParameter() { Tag = "PermissionGroupType", ReplaceValue = pgt.ToString(), DataType = SqlDbType.VarChar });
            lstQueryParameters.Add(new QueryParameter() { Tag = "UserID", ReplaceValue = SessionHelper.GetUserID(), DataType = SqlDbType.Int });

            //Create Grid
            if (GridInYearProgressTab == GridInYearProgressType.Core)
            {
                // Core SQL comes from a script file with a {0} placeholder for the scope
                // condition. Because String.Format fills it, any literal braces in the script
                // would need doubling.
                gv.MethodLoad = "GridInYearProgress_Core";
                gv.ID = "GridInYearProgress_Core";
                gv.SQLQueryLoad = gv.SQLQueryLoad = System.IO.File.ReadAllText(HttpContext.Current.Server.MapPath("~/Scripts/SQL/InYearProgress_Core.txt"));
                if (pgt == PermissionGroupType.Staff)
                {
                    // Staff scope follows the page. The index page and any unlisted page show the
                    // staff member's teaching groups or college structures. Each detail page shows
                    // the one record named by URLHelper.RecordID; for example, groupdetail filters
                    // on E.TeachingGroupCode = @TeachingGroupCode with that ID.
                    switch (URLHelper.CurrentPageName().ToLower())
                    {
                        case "index":
                            gv.SQLQueryLoad = String.Format(gv.SQLQueryLoad, "(" + "E.TeachingGroupCode IN(SELECT TeachingGroupCode FROM dbo.Staff_MyTeachingGroup(@StaffID, @AcademicYearCode))" + "OR E." + CollegeStructureHelper.CollegeStructureColumnName() + " IN (SELECT CollegeStructure FROM dbo.Staff_MyCollegeStructure(@StaffID, @AcademicYearCode))" + ")");
                            break;
                        case "studentdetail":
                            gv.SQLQueryLoad = String.Format(gv.SQLQueryLoad, "E.AcademicYearID = @AcademicYearCode AND E.StudentRef = @StudentRef");
                            lstQueryParameters.Add(new QueryParameter() { Tag = "StudentRef", ReplaceValue = URLHelper.RecordID(), DataType = SqlDbType.VarChar });
                            break;
                        case "groupdetail":
                            gv.SQLQueryLoad = String.Format(gv.SQLQueryLoad, "E.AcademicYearID = @AcademicYearCode AND E.TeachingGroupCode = @TeachingGroupCode");
                            lstQueryParameters.Add(new QueryParameter() { Tag = "TeachingGroupCode", ReplaceValue = URLHelper.RecordID(), DataType = SqlDbType.VarChar });
                            break;
                        case "coursedetail":
                            gv.SQLQueryLoad = String.Format(gv.SQLQueryLoad, "C.ID = @CourseID");
                            lstQueryParameters.Add(new QueryParameter() { Tag = "CourseID", ReplaceValue = URLHelper.RecordID(), DataType = SqlDbType.Int });
                            break;
                        case "learningaimdetail":
                            gv.SQLQueryLoad = String.Format(gv.SQLQueryLoad, "L.ID = @LearningAimID");
                            lstQueryParameters.Add(new QueryParameter() { Tag = "LearningAimID", ReplaceValue = URLHelper.RecordID(), DataType = SqlDbType.Int });
                            break;
                        case "collegestructuredetail":
                            // Only the column name from CollegeStructureHelper is concatenated
                            // into the SQL; the record value stays a parameter.
                            gv.SQLQueryLoad = String.Format(gv.SQLQueryLoad, "E.AcademicYearID = @AcademicYearCode AND E." + CollegeStructureHelper.CollegeStructureColumnName() + " = @CollegeStructure");
                            lstQueryParameters.Add(new QueryParameter() { Tag = "CollegeStructure", ReplaceValue = URLHelper.RecordID(), DataType = SqlDbType.VarChar });
                            break;
                        default:
                            gv.SQLQueryLoad = String.Format(gv.SQLQueryLoad, "(" + "E.TeachingGroupCode IN(SELECT TeachingGroupCode FROM dbo.Staff_MyTeachingGroup(@StaffID, @AcademicYearCode))" + "OR E." + CollegeStructureHelper.CollegeStructureColumnName() + " IN (SELECT CollegeStructure FROM dbo.Staff_MyCollegeStructure(@StaffID, @AcademicYearCode))" + ")");
                            break;
                    }

                    // Edits on staff Core grids go to the Core pre-save handler below.
                    gv.PreSaveDirectly += GridInYearProgressCore_PreSaveDirectly;
                }
                else
                {
                    // Non-staff users see only the students that Student_MyStudent returns for
                    // their user ID and the viewed year.
                    gv.SQLQueryLoad = String.Format(gv.SQLQueryLoad, "S.ID IN(SELECT StudentID FROM dbo.Student_MyStudent(@UserID, @AcademicYearCode))");
                }
            }

            if (GridInYearProgressTab == GridInYearProgressType.English || GridInYearProgressTab == GridInYearProgressType.Maths || GridInYearProgressTab == GridInYearProgressType.EnglishMaths)
            {
                // The English/Maths script has two placeholders: {0} for the scope and {1} for the
                // EngMatType condition. English and Maths fill {1} and add the parameter.
                // EnglishMaths leaves {1} empty, so rows of both types are returned.
                gv.SQLQueryLoad = System.IO.File.ReadAllText(HttpContext.Current.Server.MapPath("~/Scripts/SQL/InYearProgress_EM.txt"));

                string EngMatType = string.Empty;
                if (GridInYearProgressTab == GridInYearProgressType.English)
                {
                    gv.MethodLoad = "GridInYearProgress_English";
                    gv.ID = "GridInYearProgress_English";
                    lstQueryParameters.Add(new QueryParameter() { Tag = "EngMatType", ReplaceValue = "English", DataType = SqlDbType.VarChar });
                    EngMatType = "AND EngMatType = @EngMatType";
                }
                else if (GridInYearProgressTab == GridInYearProgressType.Maths)
                {
                    gv.MethodLoad = "GridInYearProgress_Maths";
                    gv.ID = "GridInYearProgress_Maths";
                    lstQueryParameters.Add(new QueryParameter() { Tag = "EngMatType", ReplaceValue = "Maths", DataType = SqlDbType.VarChar });
                    EngMatType = "AND EngMatType = @EngMatType";
                }
                else if (GridInYearProgressTab == GridInYearProgressType.EnglishMaths)
                {
                    gv.MethodLoad = "GridInYearProgress_EnglishMaths";
                    gv.ID = "GridInYearProgress_EnglishMaths";
                }

                if (pgt == PermissionGroupType.Staff)
                {
                    switch (URLHelper.CurrentPageName().ToLower())
                    {
                        case "index":
                            // Same page-based scope as Core, except that teaching groups come from
                            // Staff_MyEngMatTeachingGroup.
                            gv.SQLQueryLoad = String.Format(gv.SQLQueryLoad, "(" + "E.TeachingGroupCode IN (SELECT TeachingGroupCode FROM dbo.Staff_MyEngMatTeachingGroup(@StaffID, @AcademicYearCode))" + " OR E." + CollegeStructureHelper.CollegeStructureColumnName() + " IN (SELECT CollegeStructure FROM dbo.Staff_MyCollegeStructure(@StaffID, @AcademicYearCode))" + ")", EngMatType);
                            break;
                        case "studentdetail":
                            gv.SQLQueryLoad = String.Format(gv.SQLQueryLoad, "E.AcademicYearID = @AcademicYearCode AND E.StudentRef = @StudentRef", EngMatType);
                            lstQueryParameters.Add(new QueryParameter() { Tag = "StudentRef", ReplaceValue = URLHelper.RecordID(), DataType = SqlDbType.VarChar });
                            break;
                        case "groupdetail":
                            gv.SQLQueryLoad = String.Format(gv.SQLQueryLoad, "E.AcademicYearID = @AcademicYearCode AND E.TeachingGroupCode = @TeachingGroupCode", EngMatType);
                            lstQueryParameters.Add(new QueryParameter() { Tag = "TeachingGroupCode", ReplaceValue = URLHelper.RecordID(), DataType = SqlDbType.VarChar });
                            break;
                        case "coursedetail":
                            gv.SQLQueryLoad = String.Format(gv.SQLQueryLoad, "C.ID = @CourseID", EngMatType);
                            lstQueryParameters.Add(new QueryParameter() { Tag = "CourseID", ReplaceValue = URLHelper.RecordID(), DataType = SqlDbType.Int });
                            break;
                        case "learningaimdetail":
                            gv.SQLQueryLoad = String.Format(gv.SQLQueryLoad, "L.ID = @LearningAimID", EngMatType);
                            lstQueryParameters.Add(new QueryParameter() { Tag = "LearningAimID", ReplaceValue = URLHelper.RecordID(), DataType = SqlDbType.Int });
                            break;
                        case "collegestructuredetail":
                            gv.SQLQueryLoad = String.Format(gv.SQLQueryLoad, "E.AcademicYearID = @AcademicYearCode AND E." + CollegeStructureHelper.CollegeStructureColumnName() + " = @CollegeStructure", EngMatType);
                            lstQueryParameters.Add(new QueryParameter() { Tag = "CollegeStructure", ReplaceValue = URLHelper.RecordID(), DataType = SqlDbType.VarChar });
                            break;
                        default:
                            gv.SQLQueryLoad = String.Format(gv.SQLQueryLoad, "(" + "E.TeachingGroupCode IN (SELECT TeachingGroupCode FROM dbo.Staff_MyEngMatTeachingGroup(@StaffID, @AcademicYearCode))" + " OR E." + CollegeStructureHelper.CollegeStructureColumnName() + " IN (SELECT CollegeStructure FROM dbo.Staff_MyCollegeStructure(@StaffID, @AcademicYearCode))" + ")", EngMatType);
                            break;
                    }

                    gv.PreSaveDirectly += GridInYearProgressMatEng_PreSaveDirectly;
                }
                else
                {
                    // Non-staff scope uses the English/Maths student IDs returned by
                    // Student_MyEngMatStudent.
                    gv.SQLQueryLoad = String.Format(gv.SQLQueryLoad, "E.EngMatStudentID IN (SELECT EngMatStudentID FROM dbo.Student_MyEngMatStudent(@UserID, @AcademicYearCode))", EngMatType);
                }
            }

            gv.SQLQueryParameters = lstQueryParameters;

            //Set Grid Filters
            if (String.IsNullOrEmpty(URLHelper.GetRequestValue("SubmitButton")))
            {
                // Default filters are built only when the request has no SubmitButton value, which
                // marks a first load; later posts do not reset filters here. Each visible column
                // gets one filter, keyed from its FilterColumnID and ColumnID.
                gv.GridFilters = new List<GridFilter>();

                foreach (GridColumn gc in Columns.Where(m => m.Width != 0))
                {
                    GridFilter gridFilter = new GridFilter();

                    gridFilter.ColumnID = CodeLibrary.NZ(gc.FilterColumnID, gc.ColumnID);
                    if (gc.ColumnID == "CompletionDescription")
                    {
                        // Viewing the current academic year sets the Completion filter to
                        // Continuing; any other year also includes Completed.
                        if (CodeLibrary.GetCurrentAcademicYearCode() == URLHelper.GetViewedAcademicYearCode())
                        {
                            gridFilter.Filter = "Continuing";
                        }
                        else
                        {
                            gridFilter.Filter = "Continuing OR Completed";
                        }
                    }
                    gv.GridFilters.Add(gridFilter);
                }
            }

            //Create Post Create Grid code
            gv.LoadJSFunction = @"PostCreateGridInYearProgress('" + gv.ID + "','" + URLHelper.GetBaseUrl() + @"')";

            // Detail pages also run a post-edit script after edits; the index page does not.
            if ((URLHelper.CurrentPageName().ToLower() == "coursedetail") || (URLHelper.CurrentPageName().ToLower() == "groupdetail") || (URLHelper.CurrentPageName().ToLower() == "learningaimdetail") || (URLHelper.CurrentPageName().ToLower() == "collegestructuredetail") || (URLHelper.CurrentPageName().ToLower() == "studentdetail"))
            {
                gv.PostEditJSFunction = @"PostSaveGridInYearProgress();";
            }

            //Declare columns
            gv.GridColumns = Columns;

            //Declare buttons
            gv.GridButtons = btns;
            gv.GridHeaderButtons = headerbtns;

            //Subscribe to Events
            gv.Command += new GridCommandEventHandler(GridInYearProgress_Command);

            //Subscribe to Staff Only Events
            if (pgt == PermissionGroupType.Staff)
            {
                // Only staff grids get links, popups, tooltips and totals. These handlers cast
                // rows to EstActVAView and read properties by name through reflection.
                gv.RowCreating += new GridRowCreatingEventHandler(GridInYearProgress_RowCreating);
                gv.TotalRowCreating += new GridTotalRowCreatingEventHandler(GridInYearProgress_TotalRowCreating);
            }

            //Generate DAL Code
            gv.InitialiseGrid<EstActVAView>();

            //Set minimum width
            if (gv.TotalPercentageGridWidth <= 100)
                gv.TotalPercentageGridWidth = 100;

            // TotalPercentageGridWidth is raised to at least 100 after InitialiseGrid; the command
            // handler applies the same floor after resizing.
            return gv;
        }

        /// <summary>
        /// Runs for each row of a staff grid. It overwrites the row's display properties with
        /// links, buttons and tooltip text. It also changes the shared column objects (input type,
        /// CSS class, tooltip column), so those column settings follow the row currently being
        /// created.
        /// </summary>
        private static void GridInYearProgress_RowCreating(ref Grid grid, ref baseView Row)
        {
            //get record
            EstActVAView Record = (EstActVAView)Row;

            //Add tab query string
            string PageSection = URLHelper.GetRequestValue("PanelSection");
            // Links carry the current PanelSection so the target page opens the same section;
            // Group is used when none was posted.
            if (string.IsNullOrEmpty(PageSection))
            {
                PageSection = "Group";
            }

            //add hyperlinks
            foreach (GridColumn Column in grid.GridColumns.Where(a => a.ColumnID == "TeachingGroupCode" || a.ColumnID == "CourseCode" || a.ColumnID == "LearningAimRef_Grid" || a.ColumnID == "StudentRef_Grid"))
            {
                string ColumnType = string.Empty;
                string ColumnValue = string.Empty;
                string ColumnText = string.Empty;

                // Each linked column maps to a detail page and a record ID. StudentRef opens
                // StudentDetail with the ref as both value and text. Group opens GroupDetail with
                // the code. Course opens CourseDetail with CourseID as the RecordID and CourseCode
                // as the text. LearningAim uses LearningAimID with the LearningAimRef_Grid text.
                if (Column.ColumnID == "StudentRef_Grid")
                {
                    ColumnType = "Student";
                    ColumnValue = Record.GetType().GetProperty("StudentRef").GetValue(Record).ToString();
                    ColumnText = ColumnValue;
                }
                else if (Column.ColumnID == "TeachingGroupCode")
                {
                    ColumnType = "Group";
                    // A null group code or course ID leaves both value and text empty, which gives
                    // a link with no visible text.
                    if (Record.GetType().GetProperty("TeachingGroupCode").GetValue(Record) != null)
                    {
                        ColumnValue = Record.GetType().GetProperty("TeachingGroupCode").GetValue(Record).ToString();
                        ColumnText = ColumnValue;
                    }
                }
                else if (Column.ColumnID == "CourseCode")
                {
                    ColumnType = "Course";
                    if (Record.GetType().GetProperty("CourseID").GetValue(Record) != null)
                    {
                        ColumnValue = Record.GetType().GetProperty("CourseID").GetValue(Record).ToString();
                        ColumnText = Record.GetType().GetProperty("CourseCode").GetValue(Record).ToString();
                    }
                }
                else if (Column.ColumnID == "LearningAimRef_Grid")
                {
                    ColumnType = "LearningAim";
                    ColumnValue = Record.GetType().GetProperty("LearningAimID").GetValue(Record).ToString();
                    ColumnText = Record.GetType().GetProperty("LearningAimRef_Grid").GetValue(Record).ToString();
                }
                // Example for a group row with code G1 on the Core tab and the default section:
                // base URL +
                // Search/GroupDetail?AcademicYearCode=...&RecordID=G1&GroupSelectionTab=MyGroup&CoreEngMat=Core&PanelSection=Group.
                // Each value is URL-encoded, then the whole URL is attribute-encoded and the text
                // HTML-encoded before the anchor replaces the property value.
                string LinkUrl = URLHelper.GetBaseUrl() + "Search/" + ColumnType + @"Detail?AcademicYearCode=" + HttpUtility.UrlEncode(Convert.ToString(Record.AcademicYearID)) + "&RecordID=" + HttpUtility.UrlEncode(ColumnValue) + @"&" + ColumnType + "SelectionTab=My" + ColumnType + @"&CoreEngMat=" + HttpUtility.UrlEncode(grid.HiddenVariables6) + "&PanelSection=" + HttpUtility.UrlEncode(PageSection);
                String LinkHtml = "<a href='" + HttpUtility.HtmlAttributeEncode(LinkUrl) + @"'>" + HttpUtility.HtmlEncode(ColumnText) + @"</a>";
                Record.GetType().GetProperty(Column.ColumnID).SetValue(Record, LinkHtml);
            }

            //Add popups & Tooltips
            foreach (GridColumn Column in grid.GridColumns)
            {
                // The appended button posts Popup|Popup|row ID through the Submit_ function named
                // after MethodLoad. This matches the Popup row button, so the same detail view can
                // also be opened from the points cell.
                if (Column.ColumnID == "QOEPoints_College2dp_Grid" || Column.ColumnID == "StartPoints_Grid")
                {
                    Record.GetType().GetProperty(Column.ColumnID).SetValue(Record, Record.GetType().GetProperty(Column.ColumnID).GetValue(Record) + "<button class='btn btn-xs btn-primary glyphicon glyphicon-option-horizontal' value='Popup|Popup|" + Record.ID + "' name='submitButton' title='Click to see more information about the Students Quals on Entry and how the target grade has been calculated' onclick='Submit_" + grid.MethodLoad + "(this,event);'></button>");
                }
                else if (Column.ColumnID == "PersonalTargetGrade")
                {
                    // NoGrade rows take the personal target as free text. All other rows get the
                    // single-select grade dropdown, which replaces the multi-select type set when
                    // the column was created.
                    if (Record.VA_Type == "NoGrade")
                    {
                        Column.InputControlType = PageControlType.TextArea;
                    }
                    else
                    {
                        Column.InputControlType = PageControlType.DropDownListSingleSelect;
                    }
                }
                else if (Column.ColumnID == "IYMostRecent_vs_RecentTarget2dp_Grid" || Column.ColumnID == "EnrolmentGradeVAScore_vs_MostRecent2dp_Grid")
                {
                    // The tooltip text goes into the property named by TooltipColumnID
                    // (TooltipProgressInYear or TooltipProgressFinal), and an info icon is
                    // appended to the value. This is why the filters point at the unformatted
                    // source columns.
                    Record.GetType().GetProperty(Column.TooltipColumnID).SetValue(Record, SetTooltipProgress(Record, Column.ColumnID == "IYMostRecent_vs_RecentTarget2dp_Grid" ? ProgressType.InYear : ProgressType.Total));
                    Record.GetType().GetProperty(Column.ColumnID).SetValue(Record, Record.GetType().GetProperty(Column.ColumnID).GetValue(Record) + @"<span class='btn btn-xs btn-primary glyphicon glyphicon-info-sign' onclick='ShowCalculationTooltip(this);'></span>");
                }
            }

            //Highlight cells with a value the same as previous value
            foreach (GridColumn gc in grid.GridColumns.Where(a => a.ColumnID.StartsWith("Point") && a.ColumnID.EndsWith("Grade")))
            {
                // Matches Point1_Grade to Point8_Grade. Each has a companion property with _Valid
                // appended; when that property is non-null, the cell gets a red border and uses it
                // as the tooltip column. The else branch puts the plain class back because the
                // same column object is reused for the next row.
                if (Record.GetType().GetProperty(gc.ColumnID + "_Valid").GetValue(Record) != null)
                {
                    gc.CSSClass = "ColumnProgress RedBorder";
                    gc.TooltipColumnID = gc.ColumnID + "_Valid";
                }
                else
                {
                    gc.CSSClass = "ColumnProgress";
                }
            }
        }

        /// <summary>
        /// Picks the fields for the chosen ProgressType and forwards them. In-year progress
        /// compares the latest progress grade and points with the latest target. Total compares the
        /// enrolment grade and points with EstPoints_L3VAStu2dp. VA_Type is parsed exactly, with no
        /// space removal, so a value that names no GradeType throws.
        /// </summary>
        public static string SetTooltipProgress(EstActVAView Record, ProgressType ProgressType)
        {
            OneGradeEnum.GradeType VA_Type = (OneGradeEnum.GradeType)Enum.Parse(typeof(OneGradeEnum.GradeType), Record.VA_Type);
            if (ProgressType == ProgressType.InYear)
            {
                return TooltipProgress(VA_Type, ProgressType, Record.Cohort, Record.Size, Record.IYMostRecentGrade, Record.MostRecentCollegeEstGrade, Record.IYMostRecentPoints, Record.MostRecentCollegeEstPoints2dp, Record.IYMostRecent_vs_RecentTarget2dp_Grid, Record.LearningAimRef, Record.LearningAimTitle, Record.MostRecentNationalDataYear);
            }
            else
            {
                return TooltipProgress(VA_Type, ProgressType, Record.Cohort, Record.Size, Record.EnrolmentGrade, Record.MostRecentCollegeEstGrade, Record.EnrolmentPoints, Record.EstPoints_L3VAStu2dp, Record.EnrolmentGradeVAScore_vs_MostRecent2dp_Grid, Record.LearningAimRef, Record.LearningAimTitle, Record.MostRecentNationalDataYear);
            }
            
        }

        /// <summary>
        /// Builds a plain-text, multi-line explanation of a value-added score. The formula row is
        /// found by VA_Type name and cohort together, e.g. CA with Tech Level; when there is no
        /// match, only a one-line message is returned. Grade1 and Points1 are the achieved side,
        /// Grade2 and Points2 the target side, and FinalGrade is the computed score.
        /// </summary>
        public static string TooltipProgress(OneGradeEnum.GradeType GradeType, ProgressType ProgressType, string Cohort, decimal Size, string Grade1, string Grade2, decimal? Points1, decimal? Points2, string FinalGrade, string LearningAimRef, string LearningAimTitle, string MostRecentNationalDataYear)
        {
            //Get correct formula
            QualificationProgressFormulaView qpf = QualificationProgressFormula.Where(a => a.VA_Type == GradeType.ToString() && a.Cohort == Cohort).FirstOrDefault();
            if (qpf == null)
            {
                return "Unable to show calculation: Unknown Qualification Type " + GradeType + ", " + Cohort;
            }

            //Generate tooltip text
            StringBuilder Message = new StringBuilder();

            // The runs of spaces after each label pad the text into rough columns.
            Message.Append("Enrolment Qualification:                    ");
            Message.Append(LearningAimRef);
            Message.Append(@" ");
            Message.Append(LearningAimTitle);
            Message.Append(Environment.NewLine);

            Message.Append("The Qualification is:                           ");
            Message.Append(qpf.QualificationType);
            Message.Append(Environment.NewLine);

            Message.Append("The Target Grade is based on:           ");
            // TargetBasedOn may contain {0}. For PassOnly it becomes the default ungraded grade;
            // for other types it becomes the national data year. For example, {0} National Level 3
            // Value Added Data with year 18/19 reads 18/19 National Level 3 Value Added Data.
            if (qpf.TargetBasedOn.Contains("{0}"))
            {
                if (GradeType == OneGradeEnum.GradeType.PassOnly)
                    Message.Append(String.Format(qpf.TargetBasedOn, new CacheUngradedPointsGradeDefault().DefaultGrade()));
                else
                    Message.Append(String.Format(qpf.TargetBasedOn, MostRecentNationalDataYear));
            }
            else
            {
                Message.Append(qpf.TargetBasedOn);
            }
            Message.Append(Environment.NewLine);

            Message.Append(@"Latest Target Grade:                           ");
            Message.Append(Grade2);
            Message.Append(Environment.NewLine);

            Message.Append((ProgressType == ProgressType.InYear ? @"Latest Progress Grade:                       " : @"Final Grade:                                        "));
            Message.Append(Grade1);
            Message.Append(Environment.NewLine);

            Message.Append((ProgressType == ProgressType.InYear ? @"In Year Grade Progress Formula:        " : @"Final Grade Progress Formula:           "));
            Message.Append(ProgressType == ProgressType.InYear ? qpf.InYearProgressFormula : qpf.FinalProgressFormula);
            Message.Append(Environment.NewLine);

            Message.Append((ProgressType == ProgressType.InYear ? @"In Year Grade Progress Calculation:   " : @"Final Grade Progress Calculation:      "));
            // The calculation line is filled only when a score exists. For QUAL with grades B and
            // C, points 40 and 30, Size 1 and score 0.50: (B-C)/(10xSize) = (40-30)/(10x1) = 0.50.
            // PassOnly, OfqualGraded, English and Maths rows have no division part, e.g. (B-C) =
            // (40-30) = 10. NoGrade shows only Points1 = score.
            if (!string.IsNullOrEmpty(FinalGrade))
            {
                if (GradeType != OneGradeEnum.GradeType.NoGrade)
                {
                    Message.Append(@"(");
                }
                if (GradeType != OneGradeEnum.GradeType.NoGrade)
                {
                    if (!string.IsNullOrEmpty(Grade1))
                        Message.Append(Grade1.Trim());
                    Message.Append(@"-");
                    Message.Append(Grade2);
                    Message.Append(@")");
                }
                // CA rows get the division part only for the Tech Level cohort, while both QUAL
                // and CA get the size factor.
                if (GradeType == OneGradeEnum.GradeType.QUAL || (GradeType == OneGradeEnum.GradeType.CA && Cohort == "Tech Level"))
                {
                    Message.Append(@"/");
                    if (GradeType == OneGradeEnum.GradeType.QUAL || GradeType == OneGradeEnum.GradeType.CA)
                    {
                        Message.Append(@"(");
                    }
                    Message.Append(@"10");
                }
                if (GradeType == OneGradeEnum.GradeType.QUAL || GradeType == OneGradeEnum.GradeType.CA)
                {
                    Message.Append("xSize)");
                }
                if (GradeType != OneGradeEnum.GradeType.NoGrade)
                {
                    Message.Append(@" = (");
                }
                // Points are nullable decimals, and StringBuilder.Append of a null value appends
                // nothing, so a missing value leaves a gap in the line.
                Message.Append(Points1);
                if (GradeType != OneGradeEnum.GradeType.NoGrade)
                {
                    Message.Append(@"-");
                    Message.Append(Points2);
                    Message.Append(@")");
                }
                if (GradeType == OneGradeEnum.GradeType.QUAL || (GradeType == OneGradeEnum.GradeType.CA && Cohort == "Tech Level"))
                {
                    Message.Append(@"/");
                    if (GradeType == OneGradeEnum.GradeType.QUAL || GradeType == OneGradeEnum.GradeType.CA)
                    {
                        Message.Append(@"(");
                    }
                    Message.Append(@"10");
                }
                if (GradeType == OneGradeEnum.GradeType.QUAL || GradeType == OneGradeEnum.GradeType.CA)
                {
                    Message.Append("x");
                    Message.Append(Size);
                    Message.Append(")");
                }
                Message.Append(@" = ");
                Message.Append(FinalGrade);
            }
            return Message.ToString();
        }

        /// <summary>
        /// Handles header commands for the main grids. LoadOptions and the ShowColumn commands
        /// recompute every group flag, the column widths, the toggles and the filters on the
        /// existing grid; other commands do nothing here. ShowColumnAll with a stored False sets
        /// every group True, and with a stored True sets every group False. ShowColumnCourse flips
        /// only the course flag. LoadOptions keeps all group flags as stored. Every command except
        /// ShowColumnAll stores False as the show-all state.
        /// </summary>
        private static void GridInYearProgress_Command(Grid grid, baseView row, string ButtonCommandName)
        {
            if (ButtonCommandName.Contains("ShowColumn") || ButtonCommandName.Contains("LoadOptions"))
            {
                bool NewValue = false;
                if (ButtonCommandName == "ShowColumnAll")
                {
                    NewValue = !bool.Parse(grid.HiddenVariables);
                }

                bool ShowColumnsStudent = NewValue;
                bool ShowColumnsCourse = NewValue;
                bool ShowColumnsEnrolment = NewValue;
                bool ShowColumnsProgress = NewValue;
                bool ShowColumnsTarget = NewValue;
                if (ButtonCommandName != "ShowColumnAll")
                {
                    if (ButtonCommandName == "ShowColumnStudent")
                    {
                        // NewValue is false on this path, so the OR reduces to the negated stored
                        // flag.
                        ShowColumnsStudent = NewValue || !bool.Parse(grid.HiddenVariables2);
                    }
                    else
                    {
                        ShowColumnsStudent = bool.Parse(grid.HiddenVariables2);
                    }

                    if (ButtonCommandName == "ShowColumnCourse")
                    {
                        ShowColumnsCourse = NewValue || !bool.Parse(grid.HiddenVariables3);
                    }
                    else
                    {
                        ShowColumnsCourse = bool.Parse(grid.HiddenVariables3);
                    }

                    if (ButtonCommandName == "ShowColumnEnrolment")
                    {
                        ShowColumnsEnrolment = NewValue || !bool.Parse(grid.HiddenVariables4);
                    }
                    else
                    {
                        ShowColumnsEnrolment = bool.Parse(grid.HiddenVariables4);
                    }

                    if (ButtonCommandName == "ShowColumnProgress")
                    {
                        ShowColumnsProgress = NewValue || !bool.Parse(grid.HiddenVariables5);
                    }
                    else
                    {
                        ShowColumnsProgress = bool.Parse(grid.HiddenVariables5);
                    }

                    if (ButtonCommandName == "ShowColumnTarget")
                    {
                        ShowColumnsTarget = NewValue || !bool.Parse(grid.HiddenVariables7);
                    }
                    else
                    {
                        ShowColumnsTarget = bool.Parse(grid.HiddenVariables7);
                    }
                }

                //Reset Variables
                grid.HiddenVariables = NewValue.ToString();
                grid.HiddenVariables2 = ShowColumnsStudent.ToString();
                grid.HiddenVariables3 = ShowColumnsCourse.ToString();
                grid.HiddenVariables4 = ShowColumnsEnrolment.ToString();
                grid.HiddenVariables5 = ShowColumnsProgress.ToString();
                grid.HiddenVariables7 = ShowColumnsTarget.ToString();
                // The tab name comes back from HiddenVariables6 and decides which JavaScript
                // submit function the re-created toggles call.
                GridInYearProgressType GridInYearProgressTab = (GridInYearProgressType)Enum.Parse(typeof(GridInYearProgressType), grid.HiddenVariables6);
                PermissionGroupType pgt = SessionHelper.GetPermissionGroupType();
                CacheProgressColumn pc = new CacheProgressColumn();
                // Point visibility comes from the list stored when the grid was created, and this
                // handler does not change its entries.
                string ProgressColumnsShowHide = grid.HiddenVariables8;

                //Update Columns
                foreach (GridColumn gc in grid.GridColumns)
                {
                    // Same Style-based sizing as at creation, but with no show-all override,
                    // because ShowColumnAll has already set every flag. Progress columns are
                    // handled by the block below.
                    if (!String.IsNullOrEmpty(gc.Style))
                    {
                        if (gc.CSSClass == "ColumnStudent")
                        {
                            if (ShowColumnsStudent == true)
                            {
                                gc.Width = int.Parse(gc.Style);
                            }
                            else
                            {
                                gc.Width = 0;
                            }
                        }
                        else if (gc.CSSClass == "ColumnCourse")
                        {
                            if (ShowColumnsCourse == true)
                            {
                                gc.Width = int.Parse(gc.Style);
                            }
                            else
                            {
                                gc.Width = 0;
                            }
                        }
                        else if (gc.CSSClass == "ColumnEnrolment")
                        {
                            if (ShowColumnsEnrolment == true)
                            {
                                gc.Width = int.Parse(gc.Style);
                            }
                            else
                            {
                                gc.Width = 0;
                            }
                        }
                        else if (gc.CSSClass == "ColumnTarget")
                        {
                            if (ShowColumnsTarget == true)
                            {
                                gc.Width = int.Parse(gc.Style);
                            }
                            else
                            {
                                gc.Width = 0;
                            }
                        }
                    }

                    //Hide progress columns individually
                    if (gc.CSSClass == "ColumnProgress")
                    {
                        // Character 5 of an ID such as Point3_Notes is the point number (Point has
                        // five letters), so Point3 columns read entry 2 of the list. Grades show
                        // whenever their point is enabled. With the Progress group expanded,
                        // effort gets width 1 and notes get width 2 for staff and 0 for others.
                        int PointID = int.Parse(gc.ColumnID.Substring(5, 1));
                        if (bool.Parse(ProgressColumnsShowHide.Split('|')[PointID - 1]))
                        {
                            if (gc.ColumnID.EndsWith("Grade"))
                            {
                                gc.Width = 1;
                            }
                            else
                            {
                                if (ShowColumnsProgress == true)
                                {
                                    if (gc.ColumnID.Contains("EffortDescription"))
                                        gc.Width = 1;
                                    else
                                        gc.Width = pgt == PermissionGroupType.Staff ? 2 : 0;
                                }
                                else
                                    gc.Width = 0;
                            }
                        }
                        else
                            gc.Width = 0;
                    }

                    //Reset Extra Button names
                    gc.PostColumnNameData = null;
                }

                // Add in Grid header Buttons
                if (pgt == PermissionGroupType.Staff)
                {
                    // Every column's toggle was cleared in the loop above and is now placed again
                    // on each group's last visible column, as at creation. Student, Course and
                    // Enrolment each need a visible column.
                    grid.GridColumns.Where(a => a.CSSClass == "ColumnStudent" && a.Width > 0).LastOrDefault().PostColumnNameData = ShowColumnButton("Student", ShowColumnsStudent, GridInYearProgressTab);
                }
                grid.GridColumns.Where(a => a.CSSClass == "ColumnCourse" && a.Width > 0).LastOrDefault().PostColumnNameData = ShowColumnButton("Course", ShowColumnsCourse, GridInYearProgressTab);
                grid.GridColumns.Where(a => a.CSSClass == "ColumnEnrolment" && a.Width > 0).LastOrDefault().PostColumnNameData = ShowColumnButton("Enrolment", ShowColumnsEnrolment, GridInYearProgressTab);
                if (grid.GridColumns.Where(a => a.CSSClass == "ColumnProgress" && a.Width > 0).Any())
                {
                    grid.GridColumns.Where(a => a.CSSClass == "ColumnProgress" && a.Width > 0).LastOrDefault().PostColumnNameData = ShowColumnButton("Progress", ShowColumnsProgress, GridInYearProgressTab);
                }
                if (grid.GridColumns.Where(a => a.CSSClass == "ColumnTarget" && !String.IsNullOrEmpty(a.Style)).Any())
                {
                    grid.GridColumns.Where(a => a.CSSClass == "ColumnTarget" && a.Width > 0).LastOrDefault().PostColumnNameData = ShowColumnButton("Target", ShowColumnsTarget, GridInYearProgressTab);
                }

                //Update Grid Header Buttons
                if (NewValue == true)
                {
                    // CreateGridInYearProgress always adds the show-all header button, so
                    // FirstOrDefault finds it here; its icon and tooltip follow the new show-all
                    // state.
                    grid.GridHeaderButtons.Where(a => a.CommandName == "ShowColumnAll").FirstOrDefault().ButtonClass = "glyphicon-resize-small";
                    grid.GridHeaderButtons.Where(a => a.CommandName == "ShowColumnAll").FirstOrDefault().ToolTip = "Shows less columns in the grid";
                }
                else
                {
                    grid.GridHeaderButtons.Where(a => a.CommandName == "ShowColumnAll").FirstOrDefault().ButtonClass = "glyphicon-resize-full";
                    grid.GridHeaderButtons.Where(a => a.CommandName == "ShowColumnAll").FirstOrDefault().ToolTip = "Shows all columns in the grid";
                }

                //put group code after the student columns if students shown
                if (pgt == PermissionGroupType.Staff && ShowColumnsStudent == true)
                {
                    // When the student group is expanded, Group Code moves to index 3, after
                    // StudentRef, Forenames and Surname, matching the creation order. Removing it
                    // before inserting keeps a single copy.
                    GridColumn GridTeachingGroupCode = grid.GridColumns.Where(a => a.ColumnID == "TeachingGroupCode").FirstOrDefault();
                    grid.GridColumns.Remove(GridTeachingGroupCode);
                    grid.GridColumns.Insert(3, GridTeachingGroupCode);
                }

                //Rebuild filters for staff
                if (pgt == PermissionGroupType.Staff)
                {
                    //keep previously selected filter
                    List<GridFilter> OriginalFilters = grid.GridFilters;
                    // After InitialiseGridFilters rebuilds the list, each earlier filter value is
                    // copied to the filter with the same ColumnID when one exists. Values for
                    // columns with no matching filter are not carried over.
                    grid.GridFilters = null;

                    //reinitialise grid
                    grid.InitialiseGridFilters();

                    //Keep previously selected filters
                    foreach (GridFilter OriginalFilter in OriginalFilters)
                    {
                        if (grid.GridFilters.Where(a => a.ColumnID == OriginalFilter.ColumnID).Any())
                        {
                            grid.GridFilters.Where(a => a.ColumnID == OriginalFilter.ColumnID).FirstOrDefault().Filter = OriginalFilter.Filter;
                        }
                    }
                }
                // Width totals are recalculated after the width changes, again with a floor of
                // 100.
                grid.SetTotalPercentageGridWidth();
                if (grid.TotalPercentageGridWidth <= 100)
                    grid.TotalPercentageGridWidth = 100;
            }
        }

        /// <summary>
        /// Fills footer averages for staff grids from the filtered rows. Core is recognised by its
        /// QoE points column. Averages skip null values and round to 2 places with Math.Round's
        /// default round-half-to-even rule: 1.234, 2.0 and null give 1.617, shown as 1.62, and an
        /// average of exactly 0.125 shows 0.12. A footer is set only when at least one non-null
        /// value exists, because Average of an empty sequence throws.
        /// </summary>
        private static void GridInYearProgress_TotalRowCreating(ref Grid grid)
        {
            if (grid.DataListFilter.Any())
            {
                if (grid.GridColumns.Where(a => a.ColumnID == "QOEPoints_College2dp_Grid").Any())
                {
                    if (grid.DataListFilter.Where(a => a.GetType().GetProperty("QOEPoints_College").GetValue(a) != null).Any())
                        grid.GridColumns.Where(a => a.ColumnID == "QOEPoints_College2dp_Grid").FirstOrDefault().FooterValue = Math.Round(grid.DataListFilter.Where(a => a.GetType().GetProperty("QOEPoints_College").GetValue(a) != null).Average(a => (decimal)a.GetType().GetProperty("QOEPoints_College").GetValue(a)), 2).ToString();
                    if (grid.DataListFilter.Where(a => a.GetType().GetProperty("IYMostRecent_vs_RecentTarget").GetValue(a) != null).Any())
                        grid.GridColumns.Where(a => a.ColumnID == "IYMostRecent_vs_RecentTarget2dp_Grid").FirstOrDefault().FooterValue = Math.Round(grid.DataListFilter.Where(a => a.GetType().GetProperty("IYMostRecent_vs_RecentTarget").GetValue(a) != null).Average(a => (decimal)a.GetType().GetProperty("IYMostRecent_vs_RecentTarget").GetValue(a)), 2).ToString();
                    if (grid.DataListFilter.Where(a => a.GetType().GetProperty("EnrolmentGradeVAScore_vs_MostRecent").GetValue(a) != null).Any())
                        grid.GridColumns.Where(a => a.ColumnID == "EnrolmentGradeVAScore_vs_MostRecent2dp_Grid").FirstOrDefault().FooterValue = Math.Round(grid.DataListFilter.Where(a => a.GetType().GetProperty("EnrolmentGradeVAScore_vs_MostRecent").GetValue(a) != null).Average(a => (decimal)a.GetType().GetProperty("EnrolmentGradeVAScore_vs_MostRecent").GetValue(a)), 2).ToString();
                }
                else
                {
                    // English/Maths footers average the latest and final capped progress values.
                    if (grid.DataListFilter.Where(a => a.GetType().GetProperty("IYProgressMostRecent").GetValue(a) != null).Any())
                        grid.GridColumns.Where(a => a.ColumnID == "IYProgressMostRecent").FirstOrDefault().FooterValue = Math.Round(grid.DataListFilter.Where(a => a.GetType().GetProperty("IYProgressMostRecent").GetValue(a) != null).Average(a => (decimal)a.GetType().GetProperty("IYProgressMostRecent").GetValue(a)), 2).ToString();
                    if (grid.DataListFilter.Where(a => a.GetType().GetProperty("CappedProgress").GetValue(a) != null).Any())
                        grid.GridColumns.Where(a => a.ColumnID == "CappedProgress").FirstOrDefault().FooterValue = Math.Round(grid.DataListFilter.Where(a => a.GetType().GetProperty("CappedProgress").GetValue(a) != null).Average(a => (decimal)a.GetType().GetProperty("CappedProgress").GetValue(a)), 2).ToString();
                }
            }
        }

        /// <summary>
        /// Takes over direct saving for Core rows. Each edited row becomes an InYearGradeView with
        /// grades, effort IDs and notes, plus an EnrolmentWebSaveView marking the enrolment. Both
        /// lists go through DataHelper.UpdateTable, then sp_Student_EstActVA_WebSave_Regenerate
        /// recalculates for the viewed year and user, and the grid reloads with a success message.
        /// An empty SaveList returns before ContinueSave is changed.
        /// </summary>
        private static void GridInYearProgressCore_PreSaveDirectly(ref Grid grid, ref List<baseView> SaveList, ref bool ContinueSave)
        {
            //cancel if no records
            if (!SaveList.Any()) return;

            //don't continue save as we are saving via procedure
            ContinueSave = false;

            //Create save queries;
            DataHelper dh = new DataHelper();
            List<InYearGradeView> lstInYearGrades = new List<InYearGradeView>();
            List<EnrolmentWebSaveView> lstEnrolmentWebSaves = new List<EnrolmentWebSaveView>();

            //Get Effort Grade details
            List<InYearEffortGradeView> lstInYearEffortGrades = new List<InYearEffortGradeView>();
            bool ProcessEffortGradeDescription = false;
            // Effort descriptions are turned into IDs only when an effort column is visible and
            // the effort table has rows; otherwise the EffortID fields are left unset.
            if (grid.GridColumns.Where(a => a.ColumnID.Contains("EffortDescription") && a.Width > 0).Any())
            {
                dh.SQLQuery = @"SELECT * FROM InYearGradeEffort";
                lstInYearEffortGrades = dh.CreateList<InYearEffortGradeView>();
                ProcessEffortGradeDescription = lstInYearEffortGrades.Any();
            }

            foreach (baseView GridView in SaveList)
            {
                EstActVAView Record = (EstActVAView)GridView;

                //insert into InYearGrade
                InYearGradeView iyg = new InYearGradeView();
                // A row without InYearGradeID leaves iyg.ID at its default, so the ID > 0 tests
                // below leave it out of the IN list as a new record.
                if (Record.InYearGradeID.HasValue)
                {
                    iyg.ID = Record.InYearGradeID.Value;
                }
                iyg.AcademicYearID = Record.AcademicYearID;
                iyg.StudentID = Record.StudentID;
                iyg.CourseID = Record.CourseID;
                iyg.LearningAimRef = Record.LearningAimRef;
                iyg.PersonalTargetGrade = Record.PersonalTargetGrade;
                // Only the first space-separated token is stored, so a dropdown text such as 4
                // (4.5 Points) saves as 4. Null or empty grades save as an empty string.
                iyg.Point1_Grade = string.IsNullOrEmpty(Record.Point1_Grade) ? string.Empty : Record.Point1_Grade.Split(' ')[0];
                iyg.Point2_Grade = string.IsNullOrEmpty(Record.Point2_Grade) ? string.Empty : Record.Point2_Grade.Split(' ')[0];
                iyg.Point3_Grade = string.IsNullOrEmpty(Record.Point3_Grade) ? string.Empty : Record.Point3_Grade.Split(' ')[0];
                iyg.Point4_Grade = string.IsNullOrEmpty(Record.Point4_Grade) ? string.Empty : Record.Point4_Grade.Split(' ')[0];
                iyg.Point5_Grade = string.IsNullOrEmpty(Record.Point5_Grade) ? string.Empty : Record.Point5_Grade.Split(' ')[0];
                iyg.Point6_Grade = string.IsNullOrEmpty(Record.Point6_Grade) ? string.Empty : Record.Point6_Grade.Split(' ')[0];
                iyg.Point7_Grade = string.IsNullOrEmpty(Record.Point7_Grade) ? string.Empty : Record.Point7_Grade.Split(' ')[0];
                iyg.Point8_Grade = string.IsNullOrEmpty(Record.Point8_Grade) ? string.Empty : Record.Point8_Grade.Split(' ')[0];
                if (ProcessEffortGradeDescription)
                {
                    // A description with no match leaves that point's EffortID unset; when several
                    // rows share a description, the first one is used.
                    if (lstInYearEffortGrades.Where(a => a.Description == Record.Point1_EffortDescription).Any())
                        iyg.Point1_EffortID = lstInYearEffortGrades.Where(a => a.Description == Record.Point1_EffortDescription).FirstOrDefault().ID;
                    if (lstInYearEffortGrades.Where(a => a.Description == Record.Point2_EffortDescription).Any())
                        iyg.Point2_EffortID = lstInYearEffortGrades.Where(a => a.Description == Record.Point2_EffortDescription).FirstOrDefault().ID;
                    if (lstInYearEffortGrades.Where(a => a.Description == Record.Point3_EffortDescription).Any())
                        iyg.Point3_EffortID = lstInYearEffortGrades.Where(a => a.Description == Record.Point3_EffortDescription).FirstOrDefault().ID;
                    if (lstInYearEffortGrades.Where(a => a.Description == Record.Point4_EffortDescription).Any())
                        iyg.Point4_EffortID = lstInYearEffortGrades.Where(a => a.Description == Record.Point4_EffortDescription).FirstOrDefault().ID;
                    if (lstInYearEffortGrades.Where(a => a.Description == Record.Point5_EffortDescription).Any())
                        iyg.Point5_EffortID = lstInYearEffortGrades.Where(a => a.Description == Record.Point5_EffortDescription).FirstOrDefault().ID;
                    if (lstInYearEffortGrades.Where(a => a.Description == Record.Point6_EffortDescription).Any())
                        iyg.Point6_EffortID = lstInYearEffortGrades.Where(a => a.Description == Record.Point6_EffortDescription).FirstOrDefault().ID;
                    if (lstInYearEffortGrades.Where(a => a.Description == Record.Point7_EffortDescription).Any())
                        iyg.Point7_EffortID = lstInYearEffortGrades.Where(a => a.Description == Record.Point7_EffortDescription).FirstOrDefault().ID;
                    if (lstInYearEffortGrades.Where(a => a.Description == Record.Point8_EffortDescription).Any())
                        iyg.Point8_EffortID = lstInYearEffortGrades.Where(a => a.Description == Record.Point8_EffortDescription).FirstOrDefault().ID;
                }
                // Notes longer than 1024 characters are cut to their first 1024; null notes stay
                // null.
                iyg.Point1_Notes = Record.Point1_Notes != null && Record.Point1_Notes.Length > 1024 ? Record.Point1_Notes.Substring(0, 1024) : Record.Point1_Notes;
                iyg.Point2_Notes = Record.Point2_Notes != null && Record.Point2_Notes.Length > 1024 ? Record.Point2_Notes.Substring(0, 1024) : Record.Point2_Notes;
                iyg.Point3_Notes = Record.Point3_Notes != null && Record.Point3_Notes.Length > 1024 ? Record.Point3_Notes.Substring(0, 1024) : Record.Point3_Notes;
                iyg.Point4_Notes = Record.Point4_Notes != null && Record.Point4_Notes.Length > 1024 ? Record.Point4_Notes.Substring(0, 1024) : Record.Point4_Notes;
                iyg.Point5_Notes = Record.Point5_Notes != null && Record.Point5_Notes.Length > 1024 ? Record.Point5_Notes.Substring(0, 1024) : Record.Point5_Notes;
                iyg.Point6_Notes = Record.Point6_Notes != null && Record.Point6_Notes.Length > 1024 ? Record.Point6_Notes.Substring(0, 1024) : Record.Point6_Notes;
                iyg.Point7_Notes = Record.Point7_Notes != null && Record.Point7_Notes.Length > 1024 ? Record.Point7_Notes.Substring(0, 1024) : Record.Point7_Notes;
                iyg.Point8_Notes = Record.Point8_Notes != null && Record.Point8_Notes.Length > 1024 ? Record.Point8_Notes.Substring(0, 1024) : Record.Point8_Notes;
                // The audit text joins academic year, forenames and surname, and course code with
                // commas.
                iyg.AuditRowDescription = Record.AcademicYearID + "," + Record.Forenames + " " + Record.Surname + "," + Record.CourseCode;
                lstInYearGrades.Add(iyg);

                //insert into EnrolmentWebSave
                EnrolmentWebSaveView esw = new EnrolmentWebSaveView();
                esw.EnrolmentID = Record.EnrolmentID;
                // One marker row per saved enrolment, stamped with the session user name that the
                // delete statement and the procedure below also use.
                esw.UserName = SessionHelper.GetSessionValue(SessionHelper.SessionVariable.UserName);
                lstEnrolmentWebSaves.Add(esw);
            }

            //Regenerate Universal returns
            dh.SQLQuery = @"SELECT ID, AcademicYearID, StudentID, CourseID, PersonalTargetGrade, LearningAimRef,";
            // The SELECT lists the fixed columns, then each visible Point column, with
            // EffortDescription renamed to EffortID to match the table, e.g.
            // Point1_Grade,Point1_Notes,Point1_EffortID. Hidden point columns are left out. The
            // fixed part ends with a comma, so the trim below always removes one trailing comma,
            // even when no point column is visible.
            foreach (GridColumn gc in grid.GridColumns.Where(a => a.ColumnID.StartsWith("Point") && a.Width > 0))
            {
                dh.SQLQuery += gc.ColumnID.Replace("EffortDescription", "EffortID") + ",";
            }
            dh.SQLQuery = dh.SQLQuery.Substring(0, dh.SQLQuery.Length - 1);
            dh.SQLQuery += @" FROM InYearGrade";
            // Rows that already have an ID are listed as @ID1, @ID2 and so on inside IN(...). The
            // WHERE clause is added only when at least one such row exists.
            if (lstInYearGrades.Where(a => a.ID > 0).Any())
                dh.SQLQuery += @" WHERE ID IN(";
            int i = 1;
            foreach (InYearGradeView iyg in lstInYearGrades.Where(a => a.ID > 0))
            {
                dh.AddParameter("ID" + i, iyg.ID, SqlDbType.Int);
                dh.SQLQuery += "@ID" + i + ",";
                i++;
            }
            if (lstInYearGrades.Where(a => a.ID > 0).Any())
            {
                dh.SQLQuery = dh.SQLQuery.Substring(0, dh.SQLQuery.Length - 1);
                dh.SQLQuery += @")";
            }
            // UpdateTable is keyed on ID and works from the SELECT just built.
            dh.UpdateTable<InYearGradeView>(lstInYearGrades, "ID");
            // Two statements in one batch: the first removes this user's earlier EnrolmentWebSave
            // rows, and the second selects the table's columns with no rows (1=0) as the base for
            // adding one row per saved enrolment, keyed on EnrolmentID.
            dh.SQLQuery = @"DELETE FROM EnrolmentWebSave WHERE Username = @Username SELECT * FROM EnrolmentWebSave WHERE 1=0";
            dh.AddParameter("UserName", SessionHelper.GetSessionValue(SessionHelper.SessionVariable.UserName), SqlDbType.VarChar);
            dh.UpdateTable<EnrolmentWebSaveView>(lstEnrolmentWebSaves, "EnrolmentID");

            // The procedure gets @UserName from the parameter added for the previous statement,
            // which is still on dh; only AcademicYearCode is added here.
            dh.SQLQuery = @"EXEC sp_Student_EstActVA_WebSave_Regenerate @AcademicYearCode, @UserName";
            dh.AddParameter("AcademicYearCode", URLHelper.GetViewedAcademicYearCode(), SqlDbType.Char);
            dh.ExecuteScalar();

            // Final Grid Build and Message
            grid.InitialiseGrid<EstActVAView>();
            // The grid has just been reloaded so that the recalculated values show alongside the
            // success message.
            MessageViewer mv = new MessageViewer();
            mv.MessageType = MessageViewer.messageType.success;
            mv.MessageText = "Data Saved Successfully";
            grid.MessageViewer = mv;
        }

        /// <summary>
        /// English/Maths version of the Core pre-save handler. It saves to EngMatInYearGrade keyed
        /// by EngMatStudentID and also stores the first token of the personal target. It handles
        /// the start-grade override with its points and who/when stamp, and it runs
        /// sp_EngMat_Populate_Summary_Tables for the tab's type instead of the Core procedure.
        /// </summary>
        private static void GridInYearProgressMatEng_PreSaveDirectly(ref Grid grid, ref List<baseView> SaveList, ref bool ContinueSave)
        {
            //cancel if no records
            if (!SaveList.Any()) return;

            //don't continue save as we are saving via procedure
            ContinueSave = false;

            //Create save queries;
            List<EngMatInYearGradeView> lstInYearGrades = new List<EngMatInYearGradeView>();
            List<EngMatEnrolmentWebSaveView> lstEnrolmentWebSaves = new List<EngMatEnrolmentWebSaveView>();
            DataHelper dh = new DataHelper();

            // load english gcse scale
            dh.SQLQuery = @"SELECT Grade, CappedPoints FROM EngMatLearningAimBase where learningaimref = 'ENGGCSE'";
            // Points for the start-grade override come from the ENGGCSE rows of
            // EngMatLearningAimBase, loaded once per save.
            List<EngMatLearningAimBaseView> lstEngMatLearningAimBase = dh.CreateList<EngMatLearningAimBaseView>();

            //Get Effort Grade details
            List<InYearEffortGradeView> lstInYearEffortGrades = new List<InYearEffortGradeView>();
            bool ProcessEffortGradeDescription = false;
            if (grid.GridColumns.Where(a => a.ColumnID.Contains("EffortDescription") && a.Width > 0).Any())
            {
                dh.SQLQuery = @"SELECT * FROM InYearGradeEffort";
                lstInYearEffortGrades = dh.CreateList<InYearEffortGradeView>();
                ProcessEffortGradeDescription = lstInYearEffortGrades.Any();
            }

            foreach (baseView GridView in SaveList)
            {
                EstActVAView Record = (EstActVAView)GridView;

                //insert into InYearGrade
                EngMatInYearGradeView iyg = new EngMatInYearGradeView();
                {
                    if (Record.InYearGradeID.HasValue)
                    {
                        iyg.ID = Record.InYearGradeID.Value;
                    }
                    iyg.AcademicYearID = Record.AcademicYearID;
                    iyg.EngMatStudentID = Record.EngMatStudentID;
                    iyg.CourseID = Record.CourseID;
                    iyg.LearningAimRef = Record.LearningAimRef;
                    // Unlike the Core handler, this one also cuts the personal target to its first
                    // token. On these tabs it comes from the English/Maths grade list, whose text
                    // includes points.
                    iyg.PersonalTargetGrade = string.IsNullOrEmpty(Record.PersonalTargetGrade) ? string.Empty : Record.PersonalTargetGrade.Split(' ')[0];
                    iyg.Point1_Grade = string.IsNullOrEmpty(Record.Point1_Grade) ? string.Empty : Record.Point1_Grade.Split(' ')[0];
                    iyg.Point2_Grade = string.IsNullOrEmpty(Record.Point2_Grade) ? string.Empty : Record.Point2_Grade.Split(' ')[0];
                    iyg.Point3_Grade = string.IsNullOrEmpty(Record.Point3_Grade) ? string.Empty : Record.Point3_Grade.Split(' ')[0];
                    iyg.Point4_Grade = string.IsNullOrEmpty(Record.Point4_Grade) ? string.Empty : Record.Point4_Grade.Split(' ')[0];
                    iyg.Point5_Grade = string.IsNullOrEmpty(Record.Point5_Grade) ? string.Empty : Record.Point5_Grade.Split(' ')[0];
                    iyg.Point6_Grade = string.IsNullOrEmpty(Record.Point6_Grade) ? string.Empty : Record.Point6_Grade.Split(' ')[0];
                    iyg.Point7_Grade = string.IsNullOrEmpty(Record.Point7_Grade) ? string.Empty : Record.Point7_Grade.Split(' ')[0];
                    iyg.Point8_Grade = string.IsNullOrEmpty(Record.Point8_Grade) ? string.Empty : Record.Point8_Grade.Split(' ')[0];
                    if (ProcessEffortGradeDescription)
                    {
                        if (lstInYearEffortGrades.Where(a => a.Description == Record.Point1_EffortDescription).Any())
                            iyg.Point1_EffortID = lstInYearEffortGrades.Where(a => a.Description == Record.Point1_EffortDescription).FirstOrDefault().ID;
                        if (lstInYearEffortGrades.Where(a => a.Description == Record.Point2_EffortDescription).Any())
                            iyg.Point2_EffortID = lstInYearEffortGrades.Where(a => a.Description == Record.Point2_EffortDescription).FirstOrDefault().ID;
                        if (lstInYearEffortGrades.Where(a => a.Description == Record.Point3_EffortDescription).Any())
                            iyg.Point3_EffortID = lstInYearEffortGrades.Where(a => a.Description == Record.Point3_EffortDescription).FirstOrDefault().ID;
                        if (lstInYearEffortGrades.Where(a => a.Description == Record.Point4_EffortDescription).Any())
                            iyg.Point4_EffortID = lstInYearEffortGrades.Where(a => a.Description == Record.Point4_EffortDescription).FirstOrDefault().ID;
                        if (lstInYearEffortGrades.Where(a => a.Description == Record.Point5_EffortDescription).Any())
                            iyg.Point5_EffortID = lstInYearEffortGrades.Where(a => a.Description == Record.Point5_EffortDescription).FirstOrDefault().ID;
                        if (lstInYearEffortGrades.Where(a => a.Description == Record.Point6_EffortDescription).Any())
                            iyg.Point6_EffortID = lstInYearEffortGrades.Where(a => a.Description == Record.Point6_EffortDescription).FirstOrDefault().ID;
                        if (lstInYearEffortGrades.Where(a => a.Description == Record.Point7_EffortDescription).Any())
                            iyg.Point7_EffortID = lstInYearEffortGrades.Where(a => a.Description == Record.Point7_EffortDescription).FirstOrDefault().ID;
                        if (lstInYearEffortGrades.Where(a => a.Description == Record.Point8_EffortDescription).Any())
                            iyg.Point8_EffortID = lstInYearEffortGrades.Where(a => a.Description == Record.Point8_EffortDescription).FirstOrDefault().ID;
                    }
                    iyg.Point1_Notes = Record.Point1_Notes != null && Record.Point1_Notes.Length > 1024 ? Record.Point1_Notes.Substring(0, 1024) : Record.Point1_Notes;
                    iyg.Point2_Notes = Record.Point2_Notes != null && Record.Point2_Notes.Length > 1024 ? Record.Point2_Notes.Substring(0, 1024) : Record.Point2_Notes;
                    iyg.Point3_Notes = Record.Point3_Notes != null && Record.Point3_Notes.Length > 1024 ? Record.Point3_Notes.Substring(0, 1024) : Record.Point3_Notes;
                    iyg.Point4_Notes = Record.Point4_Notes != null && Record.Point4_Notes.Length > 1024 ? Record.Point4_Notes.Substring(0, 1024) : Record.Point4_Notes;
                    iyg.Point5_Notes = Record.Point5_Notes != null && Record.Point5_Notes.Length > 1024 ? Record.Point5_Notes.Substring(0, 1024) : Record.Point5_Notes;
                    iyg.Point6_Notes = Record.Point6_Notes != null && Record.Point6_Notes.Length > 1024 ? Record.Point6_Notes.Substring(0, 1024) : Record.Point6_Notes;
                    iyg.Point7_Notes = Record.Point7_Notes != null && Record.Point7_Notes.Length > 1024 ? Record.Point7_Notes.Substring(0, 1024) : Record.Point7_Notes;
                    iyg.Point8_Notes = Record.Point8_Notes != null && Record.Point8_Notes.Length > 1024 ? Record.Point8_Notes.Substring(0, 1024) : Record.Point8_Notes;

                    string OGHighestPreviousGCSEGrade = string.IsNullOrEmpty(Record.OGHighestPreviousGCSEGrade) ? string.Empty : Record.OGHighestPreviousGCSEGrade.Split(' ')[0];
                    iyg.OGHighestPreviousGCSEGrade = OGHighestPreviousGCSEGrade;
                    // Start-grade override. A grade found in the scale that differs from the
                    // previously saved grade gets fresh points, the user's full name and the
                    // current time. An unchanged grade on an existing row copies the stored points
                    // and stamp back from EngMatInYearGrade, so the update keeps them. A grade not
                    // found in the scale clears all four fields.
                    if (lstEngMatLearningAimBase.Where(a => a.Grade == OGHighestPreviousGCSEGrade).Any())
                    {
                        if (OGHighestPreviousGCSEGrade != Record.OGHighestPreviousGCSEGradePrevious)
                        {
                            iyg.OGHighestPreviousGCSEPoints = lstEngMatLearningAimBase.Where(a => a.Grade == OGHighestPreviousGCSEGrade).FirstOrDefault().CappedPoints;
                            iyg.OGHighestPreviousGCSEGradeSavedBy = SessionHelper.GetSessionValue(SessionHelper.SessionVariable.UserFullName);
                            iyg.OGHighestPreviousGCSEGradeSavedWhen = DateTime.Now;
                        }
                        else if (Record.InYearGradeID.HasValue)
                        {
                            // A separate DataHelper keeps this lookup's query and ID parameter
                            // apart from the query being built on dh.
                            DataHelper dhPrevious = new DataHelper();
                            dhPrevious.SQLQuery = @"SELECT ID, OGHighestPreviousGCSEPoints, OGHighestPreviousGCSEGradeSavedBy, OGHighestPreviousGCSEGradeSavedWhen FROM EngMatInYearGrade WHERE ID = @ID";
                            dhPrevious.AddParameter("ID", iyg.ID, SqlDbType.Int);
                            EngMatInYearGradeView Previous = dhPrevious.CreateRecord<EngMatInYearGradeView>();
                            if (Previous != null)
                            {
                                iyg.OGHighestPreviousGCSEPoints = Previous.OGHighestPreviousGCSEPoints;
                                iyg.OGHighestPreviousGCSEGradeSavedBy = Previous.OGHighestPreviousGCSEGradeSavedBy;
                                iyg.OGHighestPreviousGCSEGradeSavedWhen = Previous.OGHighestPreviousGCSEGradeSavedWhen;
                            }
                        }
                    }
                    else
                    {
                        iyg.OGHighestPreviousGCSEGrade = null;
                        iyg.OGHighestPreviousGCSEPoints = null;
                        iyg.OGHighestPreviousGCSEGradeSavedBy = null;
                        iyg.OGHighestPreviousGCSEGradeSavedWhen = null;
                    }

                    iyg.AuditRowDescription = Record.AcademicYearID + "," + Record.Forenames + " " + Record.Surname + "," + Record.CourseCode;
                    lstInYearGrades.Add(iyg);
                }

                //insert into EnrolmentWebSave
                EngMatEnrolmentWebSaveView esw = new EngMatEnrolmentWebSaveView();
                esw.EngMatEnrolmentID = Record.EngMatEnrolmentID;
                esw.UserName = SessionHelper.GetSessionValue(SessionHelper.SessionVariable.UserName);
                lstEnrolmentWebSaves.Add(esw);
            }

            //Regenerate Universal returns
            dh.SQLQuery = @"SELECT ID, AcademicYearID, EngMatStudentID, CourseID, LearningAimRef, PersonalTargetGrade, ";
            // The four override columns join the SELECT only when ShowEMStartingGrade is on, so
            // with the setting off they are outside the update's column list.
            if (new CacheSystemSettingFlag().SystemSettingValue(SystemSetting.SystemSettingFlagName.ShowEMStartingGrade))
            {
                dh.SQLQuery += @"OGHighestPreviousGCSEGrade, OGHighestPreviousGCSEPoints, OGHighestPreviousGCSEGradeSavedBy, OGHighestPreviousGCSEGradeSavedWhen,";
            }
            foreach (GridColumn gc in grid.GridColumns.Where(a => a.ColumnID.StartsWith("Point") && a.Width > 0))
            {
                dh.SQLQuery += gc.ColumnID.Replace("EffortDescription", "EffortID") + ",";
            }
            dh.SQLQuery = dh.SQLQuery.Substring(0, dh.SQLQuery.Length - 1);
            dh.SQLQuery += @" FROM EngMatInYearGrade";
            if (lstInYearGrades.Where(a => a.ID > 0).Any())
                dh.SQLQuery += @" WHERE ID IN(";
            int i = 1;
            foreach (EngMatInYearGradeView iyg in lstInYearGrades.Where(a => a.ID > 0))
            {
                dh.AddParameter("ID" + i, iyg.ID, SqlDbType.Int);
                dh.SQLQuery += "@ID" + i + ",";
                i++;
            }
            if (lstInYearGrades.Where(a => a.ID > 0).Any())
            {
                dh.SQLQuery = dh.SQLQuery.Substring(0, dh.SQLQuery.Length - 1);
                dh.SQLQuery += @")";
            }
            dh.UpdateTable<EngMatInYearGradeView>(lstInYearGrades, "ID");
            dh.SQLQuery = @"DELETE FROM EngMatEnrolmentWebSave WHERE UserName = @UserName SELECT * FROM EngMatEnrolmentWebSave WHERE 1=0";
            dh.AddParameter("UserName", SessionHelper.GetSessionValue(SessionHelper.SessionVariable.UserName), SqlDbType.VarChar);
            dh.UpdateTable<EngMatEnrolmentWebSaveView>(lstEnrolmentWebSaves, "EngMatEnrolmentID");

            // EngMatType comes from MethodLoad with the GridInYearProgress_ prefix removed, so it
            // is English, Maths or EnglishMaths.
            dh.SQLQuery = @"EXEC sp_EngMat_Populate_Summary_Tables @EngMatType, 1, @UserName";
            dh.AddParameter("EngMatType", grid.MethodLoad.Replace("GridInYearProgress_", string.Empty), SqlDbType.VarChar);
            dh.ExecuteScalar();

            // Final Grid Build and Message
            grid.InitialiseGrid<EstActVAView>();
            MessageViewer mv = new MessageViewer();
            mv.MessageType = MessageViewer.messageType.success;
            mv.MessageText = "Data Saved Successfully";
            grid.MessageViewer = mv;
        }

        /// <summary>
        /// Returns the HTML for a group toggle. Its value Command|ShowColumn{group}|0 posts a
        /// command such as ShowColumnCourse to the command handler through
        /// Submit_GridInYearProgress_{tab}. An expanded group shows the resize-small icon with a
        /// back-to-default tooltip, and a collapsed one shows resize-full. stopPropagation keeps
        /// the click from also reaching the header cell's own click handling.
        /// </summary>
        public static string ShowColumnButton(string ButtonType, bool ShowColumn, GridInYearProgressType GridInYearProgressTab)
        {
            return "<span class='GridInputResizeButton btn btn-primary glyphicon glyphicon-resize-" + (ShowColumn ? "small" : "full") + " pull-right' value='Command|ShowColumn" + ButtonType + "|0' name='submitButton' title='" + (ShowColumn ? "Sets " + ButtonType + " columns back to default in the grid'" : "Shows all " + ButtonType + " columns in the grid'") + " onclick='event.stopPropagation(); Submit_GridInYearProgress_" + GridInYearProgressTab.ToString() + "(this,event);'></span>";
        }

        /// <summary>
        /// Returns the grade list for one row's dropdown. StaticValueField1 is the row's VA_Type
        /// with spaces removed before parsing, e.g. Pass Only becomes PassOnly; a value that names
        /// no GradeType throws. The other fields pick the scale: QualificationID for QUAL,
        /// CA_QualTypeID for CA, OfqualGradingScheme for OfqualGraded and LearningAimRef for
        /// English and Maths. Any other type leaves SQLQuery unset. Grades are listed highest
        /// points first.
        /// </summary>
        public static DropDownList LoadDDLInYearProgressGrade()
        {
            DropDownList ddl = new DropDownList();

            OneGradeEnum.GradeType GradeType = (OneGradeEnum.GradeType)Enum.Parse(typeof(OneGradeEnum.GradeType), URLHelper.GetRequestValue("StaticValueField1").Replace(" ", ""));
            string QualificationID = URLHelper.GetRequestValue("StaticValueField2");
            string CA_QualTypeID = URLHelper.GetRequestValue("StaticValueField3");
            string OfqualGradingScheme = URLHelper.GetRequestValue("StaticValueField4");
            string LearningAimRef = URLHelper.GetRequestValue("StaticValueField5");

            if (GradeType == OneGradeEnum.GradeType.QUAL)
            {
                ddl.SQLQuery = @"SELECT ISNULL(RTRIM(Grade), '') AS DataValue, ISNULL(RTRIM(Grade), '') AS DataText, Points FROM vQualificationGradePoints WHERE ID = @StaticValueField2";
            }
            else if (GradeType == OneGradeEnum.GradeType.CA)
            {
                ddl.SQLQuery = @"SELECT Grade AS DataValue, Grade AS DataText, Points FROM CA_QualType_Grade WHERE CA_QualTypeID = @StaticValueField3";
            }
            else if (GradeType == OneGradeEnum.GradeType.PassOnly)
            {
                ddl.SQLQuery = @"SELECT Grade AS DataValue, Grade AS DataText, Points FROM UnGradedQualifications_PointsGrades WHERE ViewOnWebsite = 1";
            }
            else if (GradeType == OneGradeEnum.GradeType.OfqualGraded)
            {
                ddl.SQLQuery = @"SELECT Grade AS DataValue, Grade AS DataText, Points FROM GradingScheme_Ofqual WHERE OfqualGradingScheme = @StaticValueField4";
            }
            else if (GradeType == OneGradeEnum.GradeType.NoGrade)
            {
                ddl.SQLQuery = @"SELECT Grade AS DataValue, Grade + ' (' + Description + ')' AS DataText, Points FROM GradingScheme_NoGrade";
            }
            else if (GradeType == OneGradeEnum.GradeType.Maths || GradeType == OneGradeEnum.GradeType.English)
            {
                // English and Maths texts include points. A capped value of 4.50 shows as 4 (4.5
                // Points) because LEFT keeps three characters. The setting chooses the from-1920
                // points column, and the save handlers keep only the text before the first space.
                if (new CacheSystemSettingFlag().SystemSettingValue(SystemSetting.SystemSettingFlagName.UsePointSchemeFrom1920))
                {
                    ddl.SQLQuery = @"SELECT Grade AS DataValue, Grade + ' (' + LEFT(CAST(CappedPoints_from1920 AS VARCHAR(10)),3) + ' Points)' AS DataText, CappedPoints_from1920 AS Points FROM EngMatLearningAimProgress WHERE DisplayInWeb = 1 AND LearningAimRef = @StaticValueField5";
                }
                else
                {
                    ddl.SQLQuery = @"SELECT Grade AS DataValue, Grade + ' (' + LEFT(CAST(CappedPoints AS VARCHAR(10)),3) + ' Points)' AS DataText, CappedPoints AS Points FROM EngMatLearningAimProgress WHERE DisplayInWeb = 1 AND LearningAimRef = @StaticValueField5";
                }
            }

            ddl.OrderByColumn = @"Points DESC";
            return ddl;
        }

        /// <summary>
        /// Start-grade override choices come from the MATHGCSE rows of EngMatLearningAimBase, with
        /// the same points text and setting switch as the English and Maths grade list.
        /// </summary>
        public static DropDownList LoadDDLHighestStartGrade()
        {
            DropDownList ddl = new DropDownList();

            if (new CacheSystemSettingFlag().SystemSettingValue(SystemSetting.SystemSettingFlagName.UsePointSchemeFrom1920))
            {
                ddl.SQLQuery = @"SELECT Grade AS DataValue, Grade + ' (' + LEFT(CAST(CappedPoints_from1920 AS VARCHAR(10)),3) + ' Points)' AS DataText, CappedPoints_from1920 AS Points FROM EngMatLearningAimBase WHERE LearningAimRef = 'MATHGCSE'";
            }
            else
            {
                ddl.SQLQuery = @"SELECT Grade AS DataValue, Grade + ' (' + LEFT(CAST(CappedPoints AS VARCHAR(10)),3) + ' Points)' AS DataText, CappedPoints AS Points FROM EngMatLearningAimBase WHERE LearningAimRef = 'MATHGCSE'";                
            }

            ddl.OrderByColumn = @"Points DESC";
            return ddl;
        }

        /// <summary>
        /// Effort choices leave out obsolete descriptions and use the description as both value and
        /// text. This is why the save handlers map effort back to IDs by description.
        /// </summary>
        public static DropDownList LoadDDLEffortGrade()
        {
            DropDownList ddl = new DropDownList();
            ddl.SQLQuery = @"SELECT Description AS DataValue, Description AS DataText FROM InYearGradeEffort WHERE Obsolete = 0";
            ddl.OrderByColumn = @"DataText ASC";
            return ddl;
        }

        /// <summary>
        /// Popup grid of one learner's English/Maths enrolments for one type. The {0} slot becomes
        /// a filter on the viewed year unless ShowAll is set, in which case every year is listed,
        /// newest first. The inputs are stored in HiddenVariables to HiddenVariables3, and the
        /// EngMatType and EngMatStudentID parameters are read from those slots.
        /// GradeType.ToString() therefore has to match the stored EngMatType values, e.g. English.
        /// </summary>
        public static Grid CreateGridInYearProgressEnrolment(string EngMatStudentID, OneGradeEnum.GradeType GradeType, bool ShowAll)
        {
            //Create columns
            List<GridColumn> Columns = new List<GridColumn>();
            Columns.Add(new GridColumn() { ColumnID = "AcademicYearID", ColumnName = "Ac Year", Width = 1 });
            Columns.Add(new GridColumn() { ColumnID = "CurrentYear", ColumnName = "Year", Width = 1 });
            Columns.Add(new GridColumn() { ColumnID = "LearningAimRef", ColumnName = "Learning Aim Ref", Width = 2 });
            Columns.Add(new GridColumn() { ColumnID = "LearningAimRefTitle", ColumnName = "Title", Width = 3 });
            Columns.Add(new GridColumn() { ColumnID = "EnrolmentGrade", ColumnName = "Enrolment Grade", Width = 2 });
            Columns.Add(new GridColumn() { ColumnID = "CappedPoints", ColumnName = "Capped Points", Width = 2 });
            Columns.Add(new GridColumn() { ColumnID = "CompletionID", ColumnName = "Completion ID", Width = 2 });
            Columns.Add(new GridColumn() { ColumnID = "CompletionStatus", ColumnName = "Completion Status", Width = 2 });
            Columns.Add(new GridColumn() { ColumnID = "OutcomeID", ColumnName = "Outcome ID", Width = 2 });
            Columns.Add(new GridColumn() { ColumnID = "OutcomeDescription", ColumnName = "Outcome Desc", Width = 2 });
            Columns.Add(new GridColumn() { ColumnID = "WDNumDaysAfterStart", ColumnName = "WD Num Days After Start", Width = 2 });
            Columns.Add(new GridColumn() { ColumnID = "Approved", ColumnName = "Approved", Width = 2 });
            Columns.Add(new GridColumn() { ColumnID = "MaximumAvailablePoints", ColumnName = "Max Available points", Width = 2 });
            Columns.Add(new GridColumn() { ColumnID = "StartDate", ColumnName = "Start Date", Width = 2, Format = "{0:dd/MM/yyyy}" });
            Columns.Add(new GridColumn() { ColumnID = "ActualEndDate", ColumnName = "Actual End Date", Width = 2, Format = "{0:dd/MM/yyyy}" });

            //Create buttons
            List<GridButton> btns = new List<GridButton>();

            //Configure the grid
            Grid gv = new Grid();
            gv.HasAddNewButton = false;
            gv.HasFilter = true;
            gv.HasPager = true;
            gv.HasExportPDFButton = true;
            gv.HasExportExcelButton = true;
            gv.IsEditable = false;
            gv.HasScrollHeader = true;
            gv.InPopup = true;
            gv.GridButtonWidth = "0";
            gv.Title = "Enrolments";
            gv.ID = "GridInYearProgressEnrolment";
            gv.DataListName = "vEngMatEnrolmentPointsView";
            gv.PrimaryKeyColumn = "ID";
            gv.MethodController = "OneGrade";
            gv.HiddenVariables = EngMatStudentID;
            gv.HiddenVariables2 = GradeType.ToString();
            gv.HiddenVariables3 = ShowAll.ToString();

            //Declare parameters
            List<QueryParameter> lstQueryParameters = new List<QueryParameter>();

            //Create Grid
            gv.MethodLoad = "GridInYearProgressEnrolment";
            gv.SQLQueryLoad = @"SELECT Q.AcademicYearID, Q.CurrentYear, Q.LearningAimRef, Q.LearningAimRefTitle, Q.EnrolmentGrade, Q.CappedPoints, Q.CompletionID, Q.CompletionStatus, Q.OutcomeID, Q.OutcomeDescription, Q.WDNumDaysAfterStart, Q.Approved, Q.MaximumAvailablePoints, Q.StartDate, Q.ActualEndDate FROM vEngMatEnrolmentPoints Q WHERE Q.StudentRef IN (SELECT StudentRef FROM EngMatStudent WHERE ID = @EngMatStudentID) {0} AND Q.EngMatType = @EngMatType ORDER BY Q.AcademicYearID DESC";
            lstQueryParameters.Add(new QueryParameter() { Tag = "EngMatType", ReplaceValue = gv.HiddenVariables2, DataType = SqlDbType.VarChar });
            lstQueryParameters.Add(new QueryParameter() { Tag = "AcademicYearCode", ReplaceValue = URLHelper.GetViewedAcademicYearCode(), DataType = SqlDbType.VarChar });
            lstQueryParameters.Add(new QueryParameter() { Tag = "EngMatStudentID", ReplaceValue = gv.HiddenVariables, DataType = SqlDbType.Int });
            gv.SQLQueryLoad = String.Format(gv.SQLQueryLoad, ShowAll ? string.Empty : "AND Q.AcademicYearID = @AcademicYearCode");

            //Declare Parameters
            gv.SQLQueryParameters = lstQueryParameters;

            //Declare columns
            gv.GridColumns = Columns;

            //Declare buttons
            gv.GridButtons = btns;

            //Generate DAL Code
            gv.InitialiseGrid<vEngMatEnrolmentPointsView>();

            return gv;
        }

        /// <summary>
        /// Popup grid of a student's quals on entry. English and Maths read vEngMatQOEPoints with
        /// mapped grades and capped points, filtered to the viewed year unless ShowAll is set.
        /// Every other grade type reads vStudentQOESummary for the viewed year only, so ShowAll has
        /// no effect there. The column set and the query are chosen by the same GradeType test.
        /// </summary>
        public static Grid CreateGridInYearProgressQoE(string StudentRef, OneGradeEnum.GradeType GradeType, bool ShowAll = false)
        {
            //Create columns
            List<GridColumn> Columns = new List<GridColumn>();
            if (GradeType == OneGradeEnum.GradeType.Maths || GradeType == OneGradeEnum.GradeType.English)
            {
                Columns.Add(new GridColumn() { ColumnID = "AcademicYearID", ColumnName = "Ac Year", Width = 1 });
                Columns.Add(new GridColumn() { ColumnID = "CurrentYear", ColumnName = "Year", Width = 1 });
            }
            Columns.Add(new GridColumn() { ColumnID = "EntryLearningAimRef", ColumnName = "Entry Learning Aim Ref", Width = 2 });
            Columns.Add(new GridColumn() { ColumnID = "LearningAimRefTitle", ColumnName = "Title", Width = 3 });
            Columns.Add(new GridColumn() { ColumnID = "Grade", ColumnName = "Grade", Width = 2 });
            if (GradeType == OneGradeEnum.GradeType.Maths || GradeType == OneGradeEnum.GradeType.English)
            {
                Columns.Add(new GridColumn() { ColumnID = "MappedGrade", ColumnName = "Mapped Grade", Width = 2 });
                Columns.Add(new GridColumn() { ColumnID = "CappedPoints", ColumnName = "Capped Points", Width = 2 });
            }
            Columns.Add(new GridColumn() { ColumnID = "DateAwarded", ColumnName = "Date Awarded", Width = 2, Format = "{0:dd/MM/yyyy}" });
            if (GradeType == OneGradeEnum.GradeType.Maths || GradeType == OneGradeEnum.GradeType.English)
            {
                Columns.Add(new GridColumn() { ColumnID = "AwardedAcademicYearID", ColumnName = "Awarded Academic Year", Width = 2 });
                Columns.Add(new GridColumn() { ColumnID = "PriorAttainment_AwardedYr", ColumnName = "Prior Attainment Awarded Yr", Width = 2 });
                Columns.Add(new GridColumn() { ColumnID = "EngMatType", ColumnName = "Eng Mat Type", Width = 2 });
            }
            else
            {
                Columns.Add(new GridColumn() { ColumnID = "Points", ColumnName = "Points", Width = 1 });
                Columns.Add(new GridColumn() { ColumnID = "Pointsfrom1718", ColumnName = "Points from 1718", Width = 2 });
                Columns.Add(new GridColumn() { ColumnID = "Volume", ColumnName = "Volume", Width = 1 });
                Columns.Add(new GridColumn() { ColumnID = "LearningAimType", ColumnName = "Learning Aim Type", Width = 2 });
                Columns.Add(new GridColumn() { ColumnID = "GCSE", ColumnName = "Is GCSE?", Width = 2 });
                Columns.Add(new GridColumn() { ColumnID = "IsQualTypeMapped", ColumnName = "Qual Type Mapped?", Width = 2 });
                Columns.Add(new GridColumn() { ColumnID = "IsGradeMapped", ColumnName = "Grade Mapped?", Width = 2 });
            }

            //Create buttons
            List<GridButton> btns = new List<GridButton>();

            //Configure the grid
            Grid gv = new Grid();
            gv.HasAddNewButton = false;
            gv.HasFilter = true;
            gv.HasPager = true;
            gv.HasExportPDFButton = true;
            gv.HasExportExcelButton = true;
            gv.IsEditable = false;
            gv.HasScrollHeader = true;
            gv.InPopup = true;
            gv.GridButtonWidth = "0";
            gv.Title = "Quals on Entry";
            gv.ID = "GridInYearProgressQoE";
            gv.DataListName = "StudentEntryLearningAimView";
            gv.PrimaryKeyColumn = "ID";
            gv.MethodController = "OneGrade";
            gv.HiddenVariables = StudentRef;
            gv.HiddenVariables2 = GradeType.ToString();
            gv.HiddenVariables3 = ShowAll.ToString();

            //Declare parameters
            List<QueryParameter> lstQueryParameters = new List<QueryParameter>();

            //Create Grid
            gv.MethodLoad = "GridInYearProgressQoE";
            if (GradeType == OneGradeEnum.GradeType.English || GradeType == OneGradeEnum.GradeType.Maths)
            {
                gv.SQLQueryLoad = @"SELECT Q.ID, Q.AcademicYearID, Q.CurrentYear, Q.EntryLearningAimRef, Q.EngMatStudentID, Q.StudentRef, Q.LearningAimRefTitle, Q.Grade, Q.MappedGrade, Q.CappedPoints, Q.EngMatType, Q.DateAwarded, Q.AwardedAcademicYearNo, Q.AwardedAcademicYearID, Q.PriorAttainment_AwardedYr FROM vEngMatQOEPoints Q WHERE Q.StudentRef = @StudentRef {0} AND Q.EngMatType = @EngMatType ORDER BY Q.AcademicYearID DESC";
                lstQueryParameters.Add(new QueryParameter() { Tag = "EngMatType", ReplaceValue = gv.HiddenVariables2, DataType = SqlDbType.VarChar });
                gv.SQLQueryLoad = String.Format(gv.SQLQueryLoad, ShowAll ? string.Empty : "AND Q.AcademicYearID = @AcademicYearCode");
            }
            else
            {
                // IsQualTypeMapped and IsGradeMapped arrive as text and are turned into bits: Yes
                // gives 1 and any other value gives 0.
                gv.SQLQueryLoad = @"SELECT S.ID, S.AcademicYearID, S.EntryLearningAimRef, S.Title AS LearningAimRefTitle, S.Grade, S.DateAwarded, S.Points, S.Pointsfrom1718,S. Volume, S.StudentID, S.LearningAimType, S.GCSE, CAST(CASE WHEN S.IsQualTypeMapped = 'Yes' THEN 1 ELSE 0 END AS BIT) AS IsQualTypeMapped, CAST(CASE WHEN S.IsGradeMapped = 'Yes' THEN 1 ELSE 0 END AS BIT) AS IsGradeMapped FROM vStudentQOESummary S INNER JOIN Student ST ON S.StudentID = ST.ID WHERE ST.StudentRef = @StudentRef AND S.AcademicYearID = @AcademicYearCode ORDER BY S.EntryLearningAimRef";
            }
            lstQueryParameters.Add(new QueryParameter() { Tag = "AcademicYearCode", ReplaceValue = URLHelper.GetViewedAcademicYearCode(), DataType = SqlDbType.VarChar });
            lstQueryParameters.Add(new QueryParameter() { Tag = "StudentRef", ReplaceValue = gv.HiddenVariables, DataType = SqlDbType.VarChar });

            //Declare Parameters
            gv.SQLQueryParameters = lstQueryParameters;

            //Declare columns
            gv.GridColumns = Columns;

            //Declare buttons
            gv.GridButtons = btns;

            //Generate DAL Code
            gv.InitialiseGrid<StudentEntryLearningAimView>();

            return gv;
        }

        /// <summary>
        /// Builds a line chart of national entry points against exit points for one qualification
        /// and year. The QualificationAcYr row for that pair supplies the ID used by the chart
        /// query, and its ID is read with no null check, so the row has to exist.
        /// </summary>
        public static DashboardSectionGraph GenerateInYearProgressGraph(int QualificationID, string AcademicYearCode)
        {
            //initialise chart
            DashboardSectionGraph dsg = new DashboardSectionGraph();

            //Generate DashboardSection object
            DashboardSection ds = new DashboardSection();
            ds.HasButtons = false;
            dsg.DashboardSection = ds;

            //Create properties
            DashboardSectionView dsv = new DashboardSectionView();
            ds.DashboardSectionView = dsv;
            dsv.DashboardSectionID = 1;
            dsv.DashboardSectionTypeCode = DashboardSection.dashboardSectionType.LineChart.ToString();
            dsv.DashboardSectionName = "Value Added Graph based on Values published for Academic Year " + AcademicYearCode;
            dsv.Height = 500;
            dsv.ChartHasLegend = false;
            dsv.ChartAreaWidth = 85;
            dsv.ChartHAxisLabel = "Entry Points";
            dsv.ChartVAxisLabel = "Exit Points";
            dsv.ChartHasAnimation = false;
            dsv.ChartPointSize = 5;

            //Create columns
            List<DashboardSectionColumnView> dscvs = new List<DashboardSectionColumnView>();
            dscvs.Add(new DashboardSectionColumnView() { ColumnID = "XValue", ColumnName = "Entry Points", IsStatisticalColumn = true });
            dscvs.Add(new DashboardSectionColumnView() { ColumnID = "YValue", ColumnName = "Exit Points", IsStatisticalColumn = true });
            ds.DashboardSectionColumns = dscvs;

            DataHelper dh = new DataHelper();
            dh.SQLQuery = "SELECT * FROM QualificationAcYr WHERE QualificationID = @QualificationID AND AcademicYearID = @AcademicYearCode";
            dh.AddParameter("QualificationID", QualificationID, SqlDbType.Int);
            dh.AddParameter("AcademicYearCode", AcademicYearCode, SqlDbType.VarChar);
            QualificationAcYrView qav = dh.CreateRecord<QualificationAcYrView>();

            // Points are ordered by XYPoint so the line is drawn in sequence.
            dsv.SQLQuery = "SELECT XValue, YValue FROM NationalLinesLookup_Normalised WHERE QualificationAcYrID = @QualificationAcYrID ORDER BY XYPoint";
            ds.SQLQueryParameters = new List<QueryParameter>() { new QueryParameter() { Tag = "QualificationAcYrID", ReplaceValue = qav.ID, DataType = SqlDbType.Int } };

            //Initialise the Graph
            dsg.Initialise();

            return dsg;
        }

        /// <summary>
        /// Popup listing the grade/points bands for the same five scales as the grade dropdown.
        /// English and Maths have no branch here, and any type outside the five leaves SQLQueryLoad
        /// unset. Only the parameter for the chosen scale is added.
        /// </summary>
        public static Grid CreateGridInYearProgressGradePoints(OneGradeEnum.GradeType GradeType, string QualificationID, string CA_QualTypeID, string OfqualGradingScheme)
        {
            //Create columns
            List<GridColumn> Columns = new List<GridColumn>();
            Columns.Add(new GridColumn() { ColumnID = "Grade", ColumnName = "Grade", Width = 6 });
            Columns.Add(new GridColumn() { ColumnID = "Points", ColumnName = "Points", Width = 6 });

            //Create buttons
            List<GridButton> btns = new List<GridButton>();

            //Configure the grid
            Grid gv = new Grid();
            gv.HasAddNewButton = false;
            gv.HasFilter = false;
            gv.HasPager = true;
            gv.HasSort = false;
            gv.HasExportPDFButton = false;
            gv.HasExportExcelButton = false;
            gv.IsEditable = false;
            gv.HasScrollHeader = true;
            gv.InPopup = true;
            gv.GridButtonWidth = "0";
            gv.Title = "Grade/Points Bands";
            gv.ID = "GridInYearProgressGradePoints";
            gv.DataListName = "vQualificationGradePointsView";
            gv.PrimaryKeyColumn = "ID";
            gv.MethodController = "OneGrade";

            //Declare parameters
            List<QueryParameter> lstQueryParameters = new List<QueryParameter>();

            //Create Grid
            gv.MethodLoad = "GridInYearProgressGradePoints";
            if (GradeType == OneGradeEnum.GradeType.QUAL)
            {
                gv.SQLQueryLoad = @"SELECT ID, ISNULL(RTRIM(Grade),'') AS Grade, Points FROM vQualificationGradePoints WHERE ID = @QualificationID ORDER BY Points DESC";
                lstQueryParameters.Add(new QueryParameter() { Tag = "QualificationID", ReplaceValue = QualificationID, DataType = SqlDbType.Int });
            }
            else if (GradeType == OneGradeEnum.GradeType.CA)
            {
                gv.SQLQueryLoad = @"SELECT Grade, Points FROM CA_QualType_Grade WHERE CA_QualTypeID = @CA_QualTypeID ORDER BY Points DESC";
                lstQueryParameters.Add(new QueryParameter() { Tag = "CA_QualTypeID", ReplaceValue = CA_QualTypeID, DataType = SqlDbType.VarChar });
            }
            else if (GradeType == OneGradeEnum.GradeType.PassOnly)
            {
                gv.SQLQueryLoad = @"SELECT Grade, Points FROM UnGradedQualifications_PointsGrades WHERE ViewOnWebsite = 1 ORDER BY Points DESC, Grade";
            }
            else if (GradeType == OneGradeEnum.GradeType.OfqualGraded)
            {
                gv.SQLQueryLoad = @"SELECT Grade, Points FROM GradingScheme_Ofqual WHERE OfqualGradingScheme = @OfqualGradingScheme ORDER BY Points DESC";
                lstQueryParameters.Add(new QueryParameter() { Tag = "OfqualGradingScheme", ReplaceValue = OfqualGradingScheme, DataType = SqlDbType.VarChar });
            }
            else if (GradeType == OneGradeEnum.GradeType.NoGrade)
            {
                gv.SQLQueryLoad = @"SELECT Grade, Points FROM GradingScheme_NoGrade ORDER BY Points DESC";
            }

            //Declare Parameters
            gv.SQLQueryParameters = lstQueryParameters;

            //Declare columns
            gv.GridColumns = Columns;

            //Declare buttons
            gv.GridButtons = btns;

            //Generate DAL Code
            gv.InitialiseGrid<vQualificationGradePointsView>();

            return gv;
        }

        /// <summary>
        /// Returns QoE points as text. When the viewed year is 18/19 or later and the comparison
        /// data year is 16/17 or earlier, it recomputes the average from the student's entry
        /// grades; otherwise it returns QoEPoints unchanged. Both year tests are string
        /// comparisons, which rely on the two-digit NN/NN code form.
        /// </summary>
        public static string CalculateQoEScore(int StudentID, decimal QoEPoints, string Cohort, string ComparisonYear)
        {
            if (URLHelper.GetViewedAcademicYearCode().CompareTo("18/19") >= 0 && ComparisonYear.CompareTo("16/17") <= 0)
            {
                DataHelper dh = new DataHelper();
                // Average points per unit of volume, rounded to 2 places, or 0 when the volumes
                // sum to 0; entries totalling 90 points over volume 2 give 45.00. The {0} slot
                // sits in the Student join and limits matches to GCSE entry types unless the
                // cohort is Applied general.
                dh.SQLQuery = @"SELECT CASE Sum(ELATG.Volume) WHEN 0 THEN 0 ELSE CAST(SUM(ELATG.Points)/SUM(ELATG.Volume) AS DECIMAL(19,2)) END AS QOEPoints FROM EntryLearningAimTypeGrade ELATG INNER JOIN EntryLearningAimType ELAT ON ELATG.EntryLearningAimTypeID = ELAT.ID INNER JOIN EntryLearningAim ELA ON ELAT.ID = ELA.EntryLearningAimTypeID INNER JOIN StudentEntryLearningAim SELA ON SELA.EntryLearningAimRef = ELA.EntryLearningAimRef INNER JOIN Student S ON S.ID = SELA.StudentID AND ELATG.Grade = SELA.Grade {0} AND S.ID = @StudentID";
                dh.AddParameter("StudentID", StudentID, SqlDbType.Int);
                if (Cohort == "Applied general")
                {
                    dh.SQLQuery = String.Format(dh.SQLQuery, string.Empty);
                }
                else
                {
                    dh.SQLQuery = String.Format(dh.SQLQuery, "AND ELAT.GCSE = 1");
                }
                // An empty result falls back to converting the supplied points with
                // fn_ConvertNewQOEPointstoOldQOEPoints. dh still holds the StudentID parameter,
                // and QoEPoints is added for the new query.
                string QOEPointsFull = dh.ExecuteScalar();
                if (!string.IsNullOrEmpty(QOEPointsFull))
                {
                    return QOEPointsFull;
                }
                else
                {
                    dh.SQLQuery = @"SELECT CAST(dbo.fn_ConvertNewQOEPointstoOldQOEPoints(@QoEPoints) AS DECIMAL(19, 2))";
                    dh.AddParameter("QoEPoints", QoEPoints, SqlDbType.Decimal);
                    return dh.ExecuteScalar();
                }
            }
            else
            {
                return QoEPoints.ToString();
            }
        }

        /// <summary>
        /// Popup of national completion-attainment averages for one learning aim across all years.
        /// The SQL trims the text columns and turns nulls into empty strings.
        /// </summary>
        public static Grid CreateGridInYearProgressCANational(string LearningAimRef)
        {
            //Create columns
            List<GridColumn> Columns = new List<GridColumn>();
            Columns.Add(new GridColumn() { ColumnID = "AcademicYearID", ColumnName = "Year", Width = 1 });
            Columns.Add(new GridColumn() { ColumnID = "CA_QualificationCode", ColumnName = "Qual Code", Width = 2 });
            Columns.Add(new GridColumn() { ColumnID = "QualificationCodeName", ColumnName = "Qual Name", Width = 2 });
            Columns.Add(new GridColumn() { ColumnID = "Size", ColumnName = "Size", Width = 1 });
            Columns.Add(new GridColumn() { ColumnID = "SizeEquivalence", ColumnName = "Equiv", Width = 2 });
            Columns.Add(new GridColumn() { ColumnID = "AvgPoints", ColumnName = "Avg. Points", Width = 2 });
            Columns.Add(new GridColumn() { ColumnID = "AvgGrade", ColumnName = "Avg. Grade", Width = 2 });

            //Create buttons
            List<GridButton> btns = new List<GridButton>();

            //Configure the grid
            Grid gv = new Grid();
            gv.HasAddNewButton = false;
            gv.HasFilter = true;
            gv.HasPager = true;
            gv.HasExportPDFButton = true;
            gv.HasExportExcelButton = true;
            gv.IsEditable = false;
            gv.HasScrollHeader = true;
            gv.InPopup = true;
            gv.GridButtonWidth = "0";
            gv.Title = "Completion-Attainment National Data";
            gv.ID = "GridInYearProgressCANational";
            gv.DataListName = "vLearningAim_CA_NationalView";
            gv.PrimaryKeyColumn = "ID";
            gv.MethodController = "OneGrade";
            gv.HiddenVariables = LearningAimRef;

            //Declare parameters
            List<QueryParameter> lstQueryParameters = new List<QueryParameter>();

            //Create Grid
            gv.MethodLoad = "GridInYearProgressCANational";
            gv.SQLQueryLoad = @"SELECT ID, ISNULL(RTRIM(AcademicYearID),'') AS AcademicYearID, ISNULL(RTRIM(CA_QualificationCode),'') AS CA_QualificationCode, ISNULL(RTRIM(QualificationCodeName),'') AS QualificationCodeName, Size, ISNULL(RTRIM(SizeEquivalence),'') AS SizeEquivalence, AvgPoints, ISNULL(RTRIM(AvgGrade),'') AS AvgGrade FROM vLearningAim_CA_National WHERE LearningAimRef = @LearningAimRef";
            lstQueryParameters.Add(new QueryParameter() { Tag = "LearningAimRef", ReplaceValue = gv.HiddenVariables, DataType = SqlDbType.VarChar });

            //Declare Parameters
            gv.SQLQueryParameters = lstQueryParameters;

            //Declare columns
            gv.GridColumns = Columns;

            //Declare buttons
            gv.GridButtons = btns;

            //Generate DAL Code
            gv.InitialiseGrid<vLearningAim_CA_NationalView>();

            return gv;
        }

        /// <summary>
        /// Page label texts come from user-defined fields; InitialiseNonStaff calls this before
        /// building its grids.
        /// </summary>
        public void SetLabels()
        {
            //Get UserDefined Field names
            CacheUserDefinedFields cUDF = new CacheUserDefinedFields();
            LabelIntroduction = cUDF.UserDefinedFieldsText("StudentIntroLabel", "n/a");
            LabelMainQualProgress = cUDF.UserDefinedFieldsText("StudentMainQualLabel", "n/a");
            LabelEMProgress = cUDF.UserDefinedFieldsText("StudentEnglishMathsLabel", "n/a");
        }

        /// <summary>
        /// Fills the static formula table on the first call, while it is null; later calls change
        /// nothing. TooltipProgress matches rows on VA_Type and Cohort together, so each pair here
        /// must equal the values stored on enrolment rows. TooltipProgress also fills any {0} in
        /// TargetBasedOn with a data year or the default ungraded grade.
        /// </summary>
        public void SetQualificationProgressFormula()
        {
            if (QualificationProgressFormula == null)
            {
                QualificationProgressFormula = new List<QualificationProgressFormulaView>();
                QualificationProgressFormula.Add(new QualificationProgressFormulaView() { VA_Type = "L3VA", Cohort = "Applied general", QualificationType = "Level 3 Value Added (L3VA) Applied General", TargetBasedOn = "{0} National Level 3 Value Added Data", InYearProgressFormula = "(Progress Grade-Target Grade)/(10xSize)", FinalProgressFormula = "(Final Grade-Target Grade)/(10xSize)" });
                QualificationProgressFormula.Add(new QualificationProgressFormulaView() { VA_Type = "L3VA", Cohort = "A level", QualificationType = "Level 3 Value Added (L3VA) A Level", TargetBasedOn = "{0} National Level 3 Value Added Data", InYearProgressFormula = "(Progress Grade-Target Grade)/(10xSize)", FinalProgressFormula = "(Final Grade-Target Grade)/(10xSize)" });
                QualificationProgressFormula.Add(new QualificationProgressFormulaView() { VA_Type = "L3VA", Cohort = "Academic", QualificationType = "Level 3 Value Added (L3VA) Academic", TargetBasedOn = "{0} National Level 3 Value Added Data", InYearProgressFormula = "(Progress Grade-Target Grade)/(10xSize)", FinalProgressFormula = "(Final Grade-Target Grade)/(10xSize)" });
                QualificationProgressFormula.Add(new QualificationProgressFormulaView() { VA_Type = "L3VA", Cohort = "None", QualificationType = "Level 3 Value Added (L3VA) None", TargetBasedOn = "{0} National Level 3 Value Added Data", InYearProgressFormula = "(Progress Grade-Target Grade)/(10xSize)", FinalProgressFormula = "(Final Grade-Target Grade)/(10xSize)" });
                QualificationProgressFormula.Add(new QualificationProgressFormulaView() { VA_Type = "CA", Cohort = "Tech Level", QualificationType = "Completion Attainment (CA) Tech Level", TargetBasedOn = "{0} National Completion Attainment Tech Level Data", InYearProgressFormula = "(Progress Grade-Target Grade)/(10xSize)", FinalProgressFormula = "(Final Grade-Target Grade)/(10xSize)" });
                QualificationProgressFormula.Add(new QualificationProgressFormulaView() { VA_Type = "CA", Cohort = "L3 CA", QualificationType = "Completion Attainment (CA) Level 3", TargetBasedOn = "{0} Level 3 College Average Headline Data", InYearProgressFormula = "(Progress Grade-Target Grade)/(10xSize)", FinalProgressFormula = "(Final Grade-Target Grade)/(10xSize)" });
                QualificationProgressFormula.Add(new QualificationProgressFormulaView() { VA_Type = "CA", Cohort = "Tech Cert", QualificationType = "Completion Attainment (CA) Tech Certificate", TargetBasedOn = "{0} National Completion Attainment Tech Certificate Data", InYearProgressFormula = "(Progress Grade-Target Grade)/Size", FinalProgressFormula = "(Final Grade-Target Grade)/Size" });
                QualificationProgressFormula.Add(new QualificationProgressFormulaView() { VA_Type = "CA", Cohort = "L2 Other", QualificationType = "Completion Attainment (CA) Level 2 Vocational", TargetBasedOn = "{0} National Completion Attainment Level 2 Vocational Data", InYearProgressFormula = "(Progress Grade-Target Grade)/Size", FinalProgressFormula = "(Final Grade-Target Grade)/Size" });
                QualificationProgressFormula.Add(new QualificationProgressFormulaView() { VA_Type = "CA", Cohort = "L2 CA", QualificationType = "Completion Attainment (CA) Level 2", TargetBasedOn = "{0} Level 3 College Average Headline Data", InYearProgressFormula = "(Progress Grade-Target Grade)/Size", FinalProgressFormula = "(Final Grade-Target Grade)/Size" });
                QualificationProgressFormula.Add(new QualificationProgressFormulaView() { VA_Type = "PassOnly", Cohort = "Pass Only", QualificationType = "Pass Only Qualification for which no national data exists", TargetBasedOn = "The Target Grade has been set as {0}", InYearProgressFormula = "(Progress Grade – Target Grade)", FinalProgressFormula = "(Final Grade – Target Grade)" });
                QualificationProgressFormula.Add(new QualificationProgressFormulaView() { VA_Type = "OfqualGraded", Cohort = "Ofqual Graded", QualificationType = "Graded Qualification for which no national data exists.", TargetBasedOn = "The Personal Target Grade entered for this enrolment", InYearProgressFormula = "(Progress Grade – Personal Target Grade)", FinalProgressFormula = "(Final Grade – Personal Target Grade)" });
                QualificationProgressFormula.Add(new QualificationProgressFormulaView() { VA_Type = "NoGrade", Cohort = "Ofqual NoGrade", QualificationType = "A Qualification for which no Ofqual Grades exist and no national data exists", TargetBasedOn = "The Personal Target Grade entered for this enrolment", InYearProgressFormula = "Progress Grade Points", FinalProgressFormula = "N/A" });
            }
        }

        /// <summary>
        /// Returns, as text from ExecuteScalar, the latest academic year that has national line
        /// data for the whole qualification; MAX is taken over the AcademicYearID values.
        /// </summary>
        public static string GetGraphAcademicYearCode(string WholeQualID)
        {
            DataHelper dh = new DataHelper();
            dh.SQLQuery = @"SELECT Max(QualificationAcYr.AcademicYearID) AS MaxAcademicYearNo FROM QualificationLookup INNER JOIN QualificationAcYr ON QualificationLookup.ID = QualificationAcYr.QualificationID INNER JOIN NationalLinesLookup ON QualificationAcYr.ID = NationalLinesLookup.QualificationAcYrID WHERE QualificationLookup.WholeQualID = @WholeQualID";
            dh.AddParameter("WholeQualID", WholeQualID, SqlDbType.VarChar);
            return dh.ExecuteScalar();
        }

        /// <summary>
        /// Lists visible academic years; no ORDER BY or OrderByColumn is set, so the order is
        /// whatever the database returns.
        /// </summary>
        public static DropDownList LoadDDLInYearProgressAcademicYear()
        {
            DropDownList ddl = new DropDownList();
            ddl.SQLQuery = @"SELECT AcademicYearID AS DataValue, AcademicYearID AS DataText FROM AcademicYear WHERE Visible = 1";
            return ddl;
        }

        /// <summary>
        /// Explains which QoE points were used. With QoEImportUsePrecalculated on, A level and
        /// Academic cohorts are judged on GCSE-only points and other cohorts on all points. In both
        /// cases the order is: a pre-calculated value not averaged, then listed QoE rows, then an
        /// averaged value, then cannot calculate. With the setting off, listed QoE rows come first.
        /// Example: setting on, cohort A level, GCSE points 30 and QOEAvgUpdated false give the
        /// pre-calculated GCSE message.
        /// </summary>
        public static string QoECalculationMessage(decimal? QOEPointsGCSEOnly, decimal? QOEPointsAll, bool QOEAvgUpdated, string Cohort, List<StudentEntryLearningAimView> QoEs)
        {
            //Show the message
            string QoEMessage = string.Empty;
            if (new CacheSystemSettingFlag().SystemSettingValue(SystemSetting.SystemSettingFlagName.QoEImportUsePrecalculated))
            {
                if (Cohort == "A level" || Cohort == "Academic")
                {
                    bool QOEPointsGCSEOnlyHasValue = QOEPointsGCSEOnly.HasValue;
                    if (QOEPointsGCSEOnlyHasValue && !QOEAvgUpdated)
                    {
                        QoEMessage = "GCSE Only pre - calculated Points are being used.";
                    }
                    else if (QoEs.Where(a => a.GCSE == true).Any())
                    {
                        QoEMessage = "QoE Points (GCSE Only) are used and calculated from the list of GCSE QoE shown above.";
                    }
                    else if (QOEPointsGCSEOnlyHasValue && QOEAvgUpdated)
                    {
                        QoEMessage = "GCSE Points calculated from average of associated enrolments are being used.";
                    }
                    else
                    {
                        QoEMessage = "QoE Points (GCSE Only) cannot be calculated.";
                    }
                }
                else
                {
                    bool QOEPointsAllHasValue = QOEPointsAll.HasValue;
                    if (QOEPointsAllHasValue && !QOEAvgUpdated)
                    {
                        QoEMessage = "Pre-calculated Points are being used.";
                    }
                    else if (QoEs.Any())
                    {
                        QoEMessage = "QoE Points are used and calculated from the list of QoE shown above.";
                    }                    
                    else if (QOEPointsAllHasValue && QOEAvgUpdated)
                    {
                        QoEMessage = "Points calculated from average of associated enrolments are being used.";
                    }
                    else
                    {
                        QoEMessage = "QoE Points cannot be calculated.";
                    }
                }
            }
            else
            {
                if (QoEs.Any())
                {
                    QoEMessage = "QOE Points (All) are used and calculated from the list of QOE shown above.";
                }
                else if (QOEPointsAll.HasValue)
                {
                    if (QOEAvgUpdated)
                    {
                        QoEMessage = "Points calculated from average of associated enrolments are being used.";
                    }
                    else
                    {
                        QoEMessage = "Pre-calculated Points are being used.";
                    }
                }
                else
                {
                    QoEMessage = "QoE Points (All) cannot be calculated.";
                }
            }

            //add previous 16/17 message
            if (Cohort == "A level" || Cohort == "Academic" || Cohort == "Applied general")
            {
                // A level, Academic and Applied general always get this note about the older
                // points scale, appended after whichever message was chosen.
                QoEMessage += " For Applied General and A Level and Academic qualifications where national data is from 16/17 or before, the 0-58 points scale is used.";
            }
            
            return QoEMessage;
        }
        #endregion
    }
}
