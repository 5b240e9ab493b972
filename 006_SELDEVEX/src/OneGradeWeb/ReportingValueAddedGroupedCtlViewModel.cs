/*
 * Builds the grouped value-added report: a summary grid whose rows come from a stored procedure
 * grouped by up to four chosen columns, and a detail grid of individual enrolments for one summary
 * row. SetGroupingColumnList supplies the allowed grouping keys and their display names. Those
 * keys drive the summary headers, the grouping drop-down and which columns the detail query may
 * filter on. Request flags (ShowEnrolGrades, ShowProgressLatest, ShowProgress1-8, SavedViewID) are
 * re-read in several methods, so the columns built and the footer totals computed for one request
 * always agree. GridVAGrouped_PrePopup and the pipe-joined hidden variables carry a row's grouping
 * keys and values from the summary grid into the detail grid.
 */
namespace OneGradeWeb
{
    using System;
    using System.Collections.Generic;
    using System.ComponentModel.DataAnnotations;
    using System.Linq;

    using System.Data;
    using System.Data.SqlClient;
    using SELDEVEX;

    /// <summary>
    /// View model bound to the grouping options. Initialise must run after the grouping and filter
    /// properties are set, because it reads them to decide whether to build a grid.
    /// </summary>
    public class ReportingValueAddedGroupedCtlViewModel
    {

        /// <summary>
        /// Starts true; nothing in this class changes it.
        /// </summary>
        public bool ShowGrouping { get; set; } = true;

        /// <summary>
        /// Only Grouping1 is required; Grouping2-4 may stay empty, and Initialise builds a grid
        /// only when Grouping1 has a value.
        /// </summary>
        [Required]
        public string Grouping1 { get; set; }
        /// <summary>
        /// Optional extra grouping keys. They are expected to be keys of SetGroupingColumnList,
        /// since they are looked up there for column headers and detail filters.
        /// </summary>
        public string Grouping2 { get; set; }
        public string Grouping3 { get; set; }
        public string Grouping4 { get; set; }

        /// <summary>
        /// Display-name properties for the four groupings; no code in this class reads or writes
        /// them.
        /// </summary>
        public string Grouping1Name { get; set; }
        public string Grouping2Name { get; set; }
        public string Grouping3Name { get; set; }
        public string Grouping4Name { get; set; }

        public string FilterColumn { get; set; }
        public string Filter { get; set; }

        /// <summary>
        /// Stays null unless Initialise finds a non-empty Grouping1.
        /// </summary>
        public SELDEVEX.Grid GridReport { get; set; }
        /// <summary>
        /// Grouping key to display text, filled by Initialise from SetGroupingColumnList.
        /// </summary>
        public Dictionary<string, string> GroupingColumnList { get; set; }
        public SELDEVEX.CacheProgressColumn CacheProgressColumn { get; set; }

        #region Initialise

        /// <summary>
        /// Fills the lookup lists first, then builds the grid from the bound properties. Calling it
        /// twice rebuilds everything, including a fresh database-backed column list.
        /// </summary>
        public void Initialise()
        {
            GroupingColumnList = SetGroupingColumnList();
            CacheProgressColumn = new SELDEVEX.CacheProgressColumn();

            // With no first grouping there is nothing to group by, so GridReport is left unset
            // rather than built with empty groupings.
            if (!string.IsNullOrEmpty(Grouping1))
            {
                GridReport = CreateGridVAGrouped(Grouping1, Grouping2, Grouping3, Grouping4, FilterColumn, Filter);
            }
        }

        /// <summary>
        /// Returns a fresh dictionary on each call, so every caller sees the user-defined fields
        /// enabled at that moment. The 24 fixed entries come first, then the user-defined fields
        /// that the cache reports as enabled, in a fixed order. Keys serve both as the values the
        /// grouping drop-down offers and as column names written into the detail SQL.
        /// Dictionary.Add throws on a repeated key, so each new key must stay distinct.
        /// </summary>
        public static Dictionary<string, string> SetGroupingColumnList()
        {
            Dictionary<string, string> GroupingColumnList = new Dictionary<string, string>();
            GroupingColumnList = new Dictionary<string, string>();
            // Key is the column name used in queries; value is the caption shown to the user. Some
            // entries use the key itself as the caption.
            GroupingColumnList.Add("AB", "Awarding Body Code");
            GroupingColumnList.Add("ABAcronym", "Awarding Body Acronym");
            GroupingColumnList.Add("AgeOn31Aug", "Age On 31st Aug");
            GroupingColumnList.Add("CA_LearningAimRef", "CA_LearningAimRef");
            GroupingColumnList.Add("CA_LearningAimTitle", "CA_LearningAimTitle");
            GroupingColumnList.Add("CompletionDescription", "Completion Description");
            GroupingColumnList.Add("CourseCode", "Course Code");
            GroupingColumnList.Add("CourseTitle", "Course Title");
            GroupingColumnList.Add("DC", "DC");
            GroupingColumnList.Add("DCName", "DC Name");
            GroupingColumnList.Add("DCType", "DC Type");
            GroupingColumnList.Add("Duration", "Duration");
            GroupingColumnList.Add("Ethnicity", "Ethnicity");
            GroupingColumnList.Add("FreeSchoolMeal", "Free School Meal");
            GroupingColumnList.Add("Gender", "Gender");
            GroupingColumnList.Add("LearningAimRef", "Learning Aim Ref");
            GroupingColumnList.Add("LearningAimTitle", "Learning Aim Title");
            GroupingColumnList.Add("LLDDandHealthProblem", "LLDD and Health Problem");
            GroupingColumnList.Add("Qualification", "Qualification");
            GroupingColumnList.Add("QualificationCodeAndName", "Qualification Code And Name");
            GroupingColumnList.Add("Size", "Size");
            GroupingColumnList.Add("TeachingGroupCode", "Teaching Group Code");
            GroupingColumnList.Add("TeachingGroupTitle", "Teaching Group Title");
            GroupingColumnList.Add("TutorGroupCode", "Tutor Group Code");

            // One cache instance answers both questions for each field: whether it is enabled, and
            // the caption to show for it.
            CacheUserDefinedFields cache = new CacheUserDefinedFields();

            // Student and Enrolment each have UserDefinedString1 to 8. The key gets a table
            // prefix, so for i = 3 an enabled student field is stored as
            // "StudentUserDefinedString3" with the caption the cache holds for it.
            for (int i = 1; i <= 8; i++)
            {
                if (cache.UserDefinedFieldsEnabled("UserDefinedString" + i, "Student"))
                {
                    GroupingColumnList.Add("StudentUserDefinedString" + i, cache.UserDefinedFieldsText("UserDefinedString" + i, "Student"));
                }
                if (cache.UserDefinedFieldsEnabled("UserDefinedString" + i, "Enrolment"))
                {
                    GroupingColumnList.Add("EnrolmentUserDefinedString" + i, cache.UserDefinedFieldsText("UserDefinedString" + i, "Enrolment"));
                }
            }
            // The single number, second number and date fields are checked one by one for Student
            // and then for Enrolment, with the same prefixing as the string fields.
            if (cache.UserDefinedFieldsEnabled("UserDefinedNumber", "Student"))
            {
                GroupingColumnList.Add("StudentUserDefinedNumber", cache.UserDefinedFieldsText("UserDefinedNumber", "Student"));
            }
            if (cache.UserDefinedFieldsEnabled("UserDefinedNumber", "Enrolment"))
            {
                GroupingColumnList.Add("EnrolmentUserDefinedNumber", cache.UserDefinedFieldsText("UserDefinedNumber", "Enrolment"));
            }
            if (cache.UserDefinedFieldsEnabled("UserDefinedNumber2", "Student"))
            {
                GroupingColumnList.Add("StudentUserDefinedNumber2", cache.UserDefinedFieldsText("UserDefinedNumber2", "Student"));
            }
            if (cache.UserDefinedFieldsEnabled("UserDefinedNumber2", "Enrolment"))
            {
                GroupingColumnList.Add("EnrolmentUserDefinedNumber2", cache.UserDefinedFieldsText("UserDefinedNumber2", "Enrolment"));
            }
            if (cache.UserDefinedFieldsEnabled("UserDefinedDate", "Student"))
            {
                GroupingColumnList.Add("StudentUserDefinedDate", cache.UserDefinedFieldsText("UserDefinedDate", "Student"));
            }
            if (cache.UserDefinedFieldsEnabled("UserDefinedDate", "Enrolment"))
            {
                GroupingColumnList.Add("EnrolmentUserDefinedDate", cache.UserDefinedFieldsText("UserDefinedDate", "Enrolment"));
            }

            // Course has only four user-defined strings, hence the shorter loop. Each key is
            // prefixed "Course".
            for (int i = 1; i <= 4; i++)
            {
                if (cache.UserDefinedFieldsEnabled("UserDefinedString" + i, "Course"))
                {
                    GroupingColumnList.Add("CourseUserDefinedString" + i, cache.UserDefinedFieldsText("UserDefinedString" + i, "Course"));
                }
            }

            // Entries for disabled fields are simply absent, so a grouping key that names a
            // disabled field finds no match in later lookups.
            return GroupingColumnList;
        }

        #endregion

        #region Grid

        /// <summary>
        /// Builds the summary grid. Columns are built first (groupings, fixed measures, then
        /// optional blocks chosen by request flags), then buttons, then the grid with its SQL
        /// parameters. The load query, the event handlers and initialisation follow last. Column
        /// IDs must match property names on EstActVAGroupedView, because the footer handler reads
        /// the values by those names through reflection.
        /// </summary>
        public static SELDEVEX.Grid CreateGridVAGrouped(string Grouping1, string Grouping2, string Grouping3, string Grouping4, string FilterColumn, string Filter)
        {
            // setup column settings
            List<GridColumn> GridColumns = new List<GridColumn>();

            // Defaults used when the request carries no flag: enrolment grades hidden, latest
            // in-year progress shown, and saved view 0.
            bool ShowEnrolGrades = false;
            bool ShowProgressLatest = true;
            int SavedViewID = 0;

            // Only the text before the first comma is parsed, so a posted value such as
            // "true,false" reads as true. bool.Parse accepts only true or false (any case) and
            // throws FormatException for anything else. int.Parse below behaves the same way for
            // SavedViewID.
            if (!string.IsNullOrEmpty(SELDEVEX.URLHelper.GetRequestValue("ShowEnrolGrades")))
            {
                ShowEnrolGrades = bool.Parse(SELDEVEX.URLHelper.GetRequestValue("ShowEnrolGrades").Split(',')[0]);
            }
            if (!string.IsNullOrEmpty(SELDEVEX.URLHelper.GetRequestValue("ShowProgressLatest")))
            {
                ShowProgressLatest = bool.Parse(SELDEVEX.URLHelper.GetRequestValue("ShowProgressLatest").Split(',')[0]);
            }
            if (!string.IsNullOrEmpty(SELDEVEX.URLHelper.GetRequestValue("SavedViewID")))
            {
                SavedViewID = int.Parse(SELDEVEX.URLHelper.GetRequestValue("SavedViewID").Split(',')[0]);
            }

            // A fresh copy is fetched here rather than reusing the property, because this method
            // is static and callable without Initialise.
            Dictionary<string, string> GroupingColumnList = SetGroupingColumnList();

            // Each non-empty grouping adds a fixed-scroll column whose ID is positional
            // ("Grouping1".."Grouping4") and whose header is the display text for the chosen key.
            // Empty groupings add no column, so the grid can have zero to four leading grouping
            // columns.
            if (!string.IsNullOrEmpty(Grouping1))
            {
                // KeyValuePair is a struct, so when the key is not in the list FirstOrDefault
                // returns a default pair. The header then becomes null instead of an exception
                // being thrown.
                GridColumns.Add(new SELDEVEX.GridColumn { ColumnID = "Grouping1", ColumnName = GroupingColumnList.Where(a => a.Key == Grouping1).FirstOrDefault().Value, Width = 1, IsFixedScroll = true, CSSClass = "WhiteBackground" });
            }
            if (!string.IsNullOrEmpty(Grouping2))
            {
                GridColumns.Add(new SELDEVEX.GridColumn { ColumnID = "Grouping2", ColumnName = GroupingColumnList.Where(a => a.Key == Grouping2).FirstOrDefault().Value, Width = 1, IsFixedScroll = true, CSSClass = "WhiteBackground" });
            }
            if (!string.IsNullOrEmpty(Grouping3))
            {
                GridColumns.Add(new SELDEVEX.GridColumn { ColumnID = "Grouping3", ColumnName = GroupingColumnList.Where(a => a.Key == Grouping3).FirstOrDefault().Value, Width = 1, IsFixedScroll = true, CSSClass = "WhiteBackground" });
            }
            if (!string.IsNullOrEmpty(Grouping4))
            {
                GridColumns.Add(new SELDEVEX.GridColumn { ColumnID = "Grouping4", ColumnName = GroupingColumnList.Where(a => a.Key == Grouping4).FirstOrDefault().Value, Width = 1, IsFixedScroll = true, CSSClass = "WhiteBackground" });
            }

            // Columns always present, whatever the flags. The CSSClass values group them visually:
            // identity columns, student counts, QoE, and recent estimates.
            GridColumns.Add(new SELDEVEX.GridColumn { ColumnID = "VA_Type", ColumnName = "VA Type", Width = 1, CSSClass = "WhiteBackground" });
            GridColumns.Add(new SELDEVEX.GridColumn { ColumnID = "Cohort", ColumnName = "Cohort", Width = 1, CSSClass = "WhiteBackground" });
            GridColumns.Add(new SELDEVEX.GridColumn { ColumnID = "QualificationType", ColumnName = "Qualification Type", Width = 2, CSSClass = "WhiteBackground" });

            GridColumns.Add(new SELDEVEX.GridColumn { ColumnID = "CountOfEnrol", ColumnName = "Num Enrols", Width = 1, CSSClass = "ColumnReportingStudent" });
            GridColumns.Add(new SELDEVEX.GridColumn { ColumnID = "CountOfStudent", ColumnName = "Num Students", Width = 1, CSSClass = "ColumnReportingStudent" });
            // QoE and recent-estimate columns are averages. The footer handler recomputes them
            // from the _Dividend and _Divisor properties of each row, not from the displayed
            // values.
            GridColumns.Add(new SELDEVEX.GridColumn { ColumnID = "GroupingQOEPoints_College", ColumnName = "QoE - All (College)", Width = 1, CSSClass = "ColumnReportingQoE" });
            GridColumns.Add(new SELDEVEX.GridColumn { ColumnID = "GroupingQOEPoints_GCSE_College", ColumnName = "QoE - GSCE (College)", Width = 1, CSSClass = "ColumnReportingQoE" });
            GridColumns.Add(new SELDEVEX.GridColumn { ColumnID = "CountofEnrolsWithQOE_All", ColumnName = "Num Enrols with QoE (All)", Width = 1, CSSClass = "ColumnReportingQoE" });
            GridColumns.Add(new SELDEVEX.GridColumn { ColumnID = "CountofEnrolsWithQOE_GCSE", ColumnName = "Num Enrols with QoE (GCSE)", Width = 1, CSSClass = "ColumnReportingQoE" });

            GridColumns.Add(new SELDEVEX.GridColumn { ColumnID = "GroupingMostRecentCollegeEstPoints", ColumnName = "Recent Est. Points", Width = 1, CSSClass = "ColumnReportingRecent" });
            GridColumns.Add(new SELDEVEX.GridColumn { ColumnID = "GroupingMostRecentCollegeEstGrade", ColumnName = "Recent Est. Grade", Width = 1, CSSClass = "ColumnReportingRecent" });

            // The enrolment-grade block appears only when ShowEnrolGrades is true. The footer
            // handler re-reads the same flag, so it never looks for these columns when they are
            // absent.
            if (ShowEnrolGrades)
            {
                GridColumns.Add(new SELDEVEX.GridColumn { ColumnID = "GroupingEnrolmentGrade", ColumnName = "Enrol Grade", Width = 1, CSSClass = "ColumnReportingLatest" });
                GridColumns.Add(new SELDEVEX.GridColumn { ColumnID = "GroupingEnrolmentPoints", ColumnName = "Enrol Points", Width = 1, CSSClass = "ColumnReportingLatest" });
                GridColumns.Add(new SELDEVEX.GridColumn { ColumnID = "CountofEnrolsWithEnrolmentPoints", ColumnName = "Num Enrols with Enrol Points", Width = 1, CSSClass = "ColumnReportingLatest" });
                GridColumns.Add(new SELDEVEX.GridColumn { ColumnID = "GroupingEnrolmentGradeVAScore_vs_MostRecent", ColumnName = "Enrol VA vs Recent", Width = 1, CSSClass = "ColumnReportingLatest" });
            }

            // Num IY Enrols is always shown, but its footer total is computed only inside the
            // ShowProgressLatest branch of the total-row handler.
            GridColumns.Add(new SELDEVEX.GridColumn { ColumnID = "CountofIYEnrol", ColumnName = "Num IY Enrols", Width = 1, CSSClass = "ColumnReportingStudent" });
            // Each of the eight progress points adds seven columns when its ShowProgress flag is
            // true. With ShowProgress2 and ShowProgress5 set, for example, 14 extra columns
            // appear, with IDs built from the point number, such as "GroupingPoint2Grade" and
            // "GroupingIYPoint5AboveEstGradeNo".
            for (int i = 1; i <= 8; i++)
            {
                // The empty check runs first, so bool.Parse is reached only when the parameter
                // exists. Same first-comma rule as above.
                if (!string.IsNullOrEmpty(SELDEVEX.URLHelper.GetRequestValue("ShowProgress" + i)) && bool.Parse(SELDEVEX.URLHelper.GetRequestValue("ShowProgress" + i).Split(',')[0]))
                {
                    GridColumns.Add(new SELDEVEX.GridColumn { ColumnID = "CountofIYEnrolPoint" + i, ColumnName = "Point" + i + "Num IY Enrols", Width = 1, CSSClass = "ColumnReportingStudent" });
                    GridColumns.Add(new SELDEVEX.GridColumn { ColumnID = "GroupingPoint" + i + "Grade", ColumnName = "Point " + i + " IY Grade", Width = 1, CSSClass = "ColumnReportingLatest" });
                    GridColumns.Add(new SELDEVEX.GridColumn { ColumnID = "GroupingPoint" + i + "Points", ColumnName = "Point " + i + " IY Points", Width = 1, CSSClass = "ColumnReportingLatest" });
                    GridColumns.Add(new SELDEVEX.GridColumn { ColumnID = "GroupingPoint" + i + "_vs_RecentTarget", ColumnName = "Point " + i + " IY vs Recent", Width = 1, CSSClass = "ColumnReportingRecent" });
                    GridColumns.Add(new SELDEVEX.GridColumn { ColumnID = "GroupingIYPoint" + i + "AboveEstGradeNo", ColumnName = "Point " + i + " IY Above Recent Est Grade", Width = 1 });
                    GridColumns.Add(new SELDEVEX.GridColumn { ColumnID = "GroupingIYPoint" + i + "BelowEstGradeNo", ColumnName = "Point " + i + " IY Below Recent Est Grade", Width = 1 });
                    GridColumns.Add(new SELDEVEX.GridColumn { ColumnID = "GroupingIYPoint" + i + "EqualEstGradeNo", ColumnName = "Point " + i + " IY Equal Recent Est Grade", Width = 1 });
                }
            }

            // ShowProgressLatest defaults to true here, so these six columns appear unless the
            // request explicitly sends false.
            if (ShowProgressLatest)
            {
                GridColumns.Add(new SELDEVEX.GridColumn { ColumnID = "GroupingIYMostRecentGrade", ColumnName = "Latest IY Grade", Width = 1, CSSClass = "ColumnReportingLatest" });
                GridColumns.Add(new SELDEVEX.GridColumn { ColumnID = "GroupingIYMostRecentPoints", ColumnName = "Latest IY Points", Width = 1, CSSClass = "ColumnReportingLatest" });
                GridColumns.Add(new SELDEVEX.GridColumn { ColumnID = "GroupingIYMostRecent_vs_RecentTarget", ColumnName = "Latest IY vs Recent", Width = 1, CSSClass = "ColumnReportingRecent" });
                GridColumns.Add(new SELDEVEX.GridColumn { ColumnID = "GroupingIYMostRecentAboveEstGradeNo", ColumnName = "Latest IY Above Recent Est Grade", Width = 1 });
                GridColumns.Add(new SELDEVEX.GridColumn { ColumnID = "GroupingIYMostRecentBelowEstGradeNo", ColumnName = "Latest IY Below Recent Est Grade", Width = 1 });
                GridColumns.Add(new SELDEVEX.GridColumn { ColumnID = "GroupingIYMostRecentEqualEstGradeNo", ColumnName = "Latest IY Equal Recent Est Grade", Width = 1 });
            }

            // setup grid buttons
            List<GridButton> GridButtons = new List<GridButton>();
            // One popup button per row opens the detail view. The row is passed to
            // GridVAGrouped_PrePopup first, which rewrites its grouping fields.
            GridButtons.Add(
                new SELDEVEX.GridButton { ButtonType = GridButton.buttonType.Popup, CommandName = "Popup", URL = "~/Views/ValueAdded/ReportingValueAddedGroupedGridDetail.cshtml", ButtonClass = "glyphicon-option-horizontal" }
            );

            // CREATE GRID ////////////////////////
            SELDEVEX.Grid GridReport = new Grid
            {
                HasFilter = true,
                HasFilterOpen = false,
                HasPager = true,
                HasAddNewButton = false,
                AddNewPopUpFile = "~/Views/ValueAdded/ReportingValueAddedGroupedGridDetail.cshtml",
                GridButtonWidth = "1",
                HasExportPDFButton = true,
                HasExportExcelButton = true,
                HasScrollHeader = true,
                HasColumnFooter = true,
                IsEditable = false,
                IsSelectable = false,
                Title = "Value Added",

                ID = "GridVAGrouped",
                DataListName = "EstActVAGroupedView",
                PrimaryKeyColumn = "ID",
                MethodController = "ValueAdded",
                MethodLoad = "GridVAGrouped",

                HiddenVariables = Grouping1,
                HiddenVariables2 = Grouping2,
                HiddenVariables3 = Grouping3,
                HiddenVariables4 = Grouping4,
                HiddenVariables5 = FilterColumn,
                HiddenVariables6 = Filter,

                PostBackSelector = "#divGroupingOptions input",

                SQLQueryParameters = new List<QueryParameter> {
                    new QueryParameter { Tag = "AcademicYearCode", ReplaceValue = SELDEVEX.URLHelper.GetViewedAcademicYearCode(), DataType = SqlDbType.Char },
                    new QueryParameter { Tag = "Grouping1", ReplaceValue = string.IsNullOrEmpty(Grouping1) ? "''" : Grouping1, DataType = SqlDbType.VarChar },
                    new QueryParameter { Tag = "Grouping2", ReplaceValue = string.IsNullOrEmpty(Grouping2) ? "''" : Grouping2, DataType = SqlDbType.VarChar },
                    new QueryParameter { Tag = "Grouping3", ReplaceValue = string.IsNullOrEmpty(Grouping3) ? "''" : Grouping3, DataType = SqlDbType.VarChar },
                    new QueryParameter { Tag = "Grouping4", ReplaceValue = string.IsNullOrEmpty(Grouping4) ? "''" : Grouping4, DataType = SqlDbType.VarChar },
                    new QueryParameter { Tag = "SavedViewID", ReplaceValue = SavedViewID, DataType = SqlDbType.Int }
                },

                GridColumns = GridColumns,
                GridButtons = GridButtons
            };

            // Without a filter the seventh procedure argument is the literal NULL. With one, a
            // seventh parameter is appended to the list created in the initializer above.
            if (string.IsNullOrEmpty(Filter))
            {
                // All arguments except the last are named parameters whose tags match the
                // QueryParameter entries. An empty grouping is sent as the two-character text ''
                // rather than as an empty string.
                GridReport.SQLQueryLoad = "EXEC sp_EstActVA_Grouping_Web @AcademicYearCode, @Grouping1, @Grouping2, @Grouping3, @Grouping4, @SavedViewID, NULL ";
            }
            else
            {
                GridReport.SQLQueryLoad = "EXEC sp_EstActVA_Grouping_Web @AcademicYearCode, @Grouping1, @Grouping2, @Grouping3, @Grouping4, @SavedViewID, @Grouping1Filter ";
                // The filter value is always sent under the Grouping1Filter tag, whatever
                // FilterColumn names.
                GridReport.SQLQueryParameters.Add(new QueryParameter { Tag = "Grouping1Filter", ReplaceValue = Filter, DataType = SqlDbType.VarChar });
            }

            // add custom total row method
            GridReport.TotalRowCreating += new GridTotalRowCreatingEventHandler(GridVAGrouped_TotalRowCreating);

            // add custom pre-popup load method
            GridReport.PrePopup += new GridPrePopupLoadEventHandler(GridVAGrouped_PrePopup);

            // Called only after columns, parameters, query text and both handlers are in place.
            // DataListAll is read right after this call, so the check below must stay after it.
            GridReport.InitialiseGrid<EstActVAGroupedView>();
            
            // When the result has a single row, filtering and sorting are switched off.
            if(GridReport.DataListAll.Count == 1)
            {
                GridReport.HasFilter = false;
                GridReport.HasSort = false;
            }

            return GridReport;
        }

        /// <summary>
        /// Fills column footers for the rows currently in DataListFilter. Count columns get a plain
        /// sum of the non-null values. Average columns get a weighted mean: the sum of each row's
        /// _Dividend over the sum of its _Divisor, rounded to two places. Every property name read
        /// by reflection must exist on the row type, or GetValue is called on a null PropertyInfo.
        /// </summary>
        static void GridVAGrouped_TotalRowCreating(ref SELDEVEX.Grid grid)
        {
            // The footer is set only if at least one row has a value; otherwise FooterValue is
            // left as it was.
            if (grid.DataListFilter.Where(a => a.GetType().GetProperty("CountOfEnrol").GetValue(a) != null).Any())
            {
                SELDEVEX.GridColumn Column = grid.GridColumns.Where(a => a.ColumnID == "CountOfEnrol").FirstOrDefault();
                // Null counts are skipped before the cast to int, so a row with no value adds
                // nothing. For example, 12, null and 5 give 17.
                int Total = grid.DataListFilter.Where(a => a.GetType().GetProperty("CountOfEnrol").GetValue(a) != null).Sum(a => (int)a.GetType().GetProperty("CountOfEnrol").GetValue(a));
                Column.FooterValue = Total.ToString();
            }
            if (grid.DataListFilter.Where(a => a.GetType().GetProperty("CountOfStudent").GetValue(a) != null).Any())
            {
                SELDEVEX.GridColumn Column = grid.GridColumns.Where(a => a.ColumnID == "CountOfStudent").FirstOrDefault();
                int Total = grid.DataListFilter.Where(a => a.GetType().GetProperty("CountOfStudent").GetValue(a) != null).Sum(a => (int)a.GetType().GetProperty("CountOfStudent").GetValue(a));
                Column.FooterValue = Total.ToString();
            }
            // Averages are not taken over the displayed row averages. Two rows with dividend 30,
            // divisor 10 and dividend 12, divisor 3 give 42 / 13 = 3.2307…, shown as 3.23, where
            // averaging 3.0 and 4.0 would give 3.5.
            if (grid.DataListFilter.Where(a => a.GetType().GetProperty("GroupingQOEPoints_College").GetValue(a) != null).Any())
            {
                SELDEVEX.GridColumn Column = grid.GridColumns.Where(a => a.ColumnID == "GroupingQOEPoints_College").FirstOrDefault();
                // Rows are selected by the displayed value being non-null, but the sums are taken
                // from the companion _Dividend and _Divisor properties of those same rows. The
                // divisor sum is int and is widened to decimal.
                decimal Dividend = grid.DataListFilter.Where(a => a.GetType().GetProperty("GroupingQOEPoints_College").GetValue(a) != null).Sum(a => (decimal)a.GetType().GetProperty("GroupingQOEPoints_College_Dividend").GetValue(a));
                decimal Divisor = grid.DataListFilter.Where(a => a.GetType().GetProperty("GroupingQOEPoints_College").GetValue(a) != null).Sum(a => (int)a.GetType().GetProperty("GroupingQOEPoints_College_Divisor").GetValue(a));
                // Math.Round on decimal rounds half to even by default, so 2.345 becomes 2.34 and
                // 2.355 becomes 2.36.
                Column.FooterValue = Math.Round(Dividend / Divisor, 2).ToString();
            }
            if (grid.DataListFilter.Where(a => a.GetType().GetProperty("GroupingQOEPoints_GCSE_College").GetValue(a) != null).Any())
            {
                SELDEVEX.GridColumn Column = grid.GridColumns.Where(a => a.ColumnID == "GroupingQOEPoints_GCSE_College").FirstOrDefault();
                decimal Dividend = grid.DataListFilter.Where(a => a.GetType().GetProperty("GroupingQOEPoints_GCSE_College").GetValue(a) != null).Sum(a => (decimal)a.GetType().GetProperty("GroupingQOEPoints_GCSE_College_Dividend").GetValue(a));
                decimal Divisor = grid.DataListFilter.Where(a => a.GetType().GetProperty("GroupingQOEPoints_GCSE_College").GetValue(a) != null).Sum(a => (int)a.GetType().GetProperty("GroupingQOEPoints_GCSE_College_Divisor").GetValue(a));
                Column.FooterValue = Math.Round(Dividend / Divisor, 2).ToString();
            }

            if (grid.DataListFilter.Where(a => a.GetType().GetProperty("GroupingMostRecentCollegeEstPoints").GetValue(a) != null).Any())
            {
                SELDEVEX.GridColumn Column = grid.GridColumns.Where(a => a.ColumnID == "GroupingMostRecentCollegeEstPoints").FirstOrDefault();
                decimal Dividend = grid.DataListFilter.Where(a => a.GetType().GetProperty("GroupingMostRecentCollegeEstPoints").GetValue(a) != null).Sum(a => (decimal)a.GetType().GetProperty("GroupingMostRecentCollegeEstPoints_Dividend").GetValue(a));
                decimal Divisor = grid.DataListFilter.Where(a => a.GetType().GetProperty("GroupingMostRecentCollegeEstPoints").GetValue(a) != null).Sum(a => (int)a.GetType().GetProperty("GroupingMostRecentCollegeEstPoints_Divisor").GetValue(a));
                Column.FooterValue = Math.Round(Dividend / Divisor, 2).ToString();
            }

            // Re-reads ShowEnrolGrades from the request with the same first-comma parsing as
            // CreateGridVAGrouped. This keeps the column lookups below in step with the columns
            // that were actually added; otherwise FirstOrDefault would find no column.
            if (!string.IsNullOrEmpty(SELDEVEX.URLHelper.GetRequestValue("ShowEnrolGrades")) && bool.Parse(SELDEVEX.URLHelper.GetRequestValue("ShowEnrolGrades").Split(',')[0]))
            {
                if (grid.DataListFilter.Where(a => a.GetType().GetProperty("GroupingEnrolmentPoints").GetValue(a) != null).Any())
                {
                    SELDEVEX.GridColumn Column = grid.GridColumns.Where(a => a.ColumnID == "GroupingEnrolmentPoints").FirstOrDefault();
                    decimal Dividend = grid.DataListFilter.Where(a => a.GetType().GetProperty("GroupingEnrolmentPoints").GetValue(a) != null).Sum(a => (decimal)a.GetType().GetProperty("GroupingEnrolmentPoints_Dividend").GetValue(a));
                    decimal Divisor = grid.DataListFilter.Where(a => a.GetType().GetProperty("GroupingEnrolmentPoints").GetValue(a) != null).Sum(a => (int)a.GetType().GetProperty("GroupingEnrolmentPoints_Divisor").GetValue(a));
                    Column.FooterValue = Math.Round(Dividend / Divisor, 2).ToString();
                }
                if (grid.DataListFilter.Where(a => a.GetType().GetProperty("CountofEnrolsWithEnrolmentPoints").GetValue(a) != null).Any())
                {
                    SELDEVEX.GridColumn Column = grid.GridColumns.Where(a => a.ColumnID == "CountofEnrolsWithEnrolmentPoints").FirstOrDefault();
                    int Total = grid.DataListFilter.Where(a => a.GetType().GetProperty("CountofEnrolsWithEnrolmentPoints").GetValue(a) != null).Sum(a => (int)a.GetType().GetProperty("CountofEnrolsWithEnrolmentPoints").GetValue(a));
                    Column.FooterValue = Total.ToString();
                }

                if (grid.DataListFilter.Where(a => a.GetType().GetProperty("GroupingEnrolmentGradeVAScore_vs_MostRecent").GetValue(a) != null).Any())
                {
                    SELDEVEX.GridColumn Column = grid.GridColumns.Where(a => a.ColumnID == "GroupingEnrolmentGradeVAScore_vs_MostRecent").FirstOrDefault();
                    decimal Dividend = grid.DataListFilter.Where(a => a.GetType().GetProperty("GroupingEnrolmentGradeVAScore_vs_MostRecent").GetValue(a) != null).Sum(a => (decimal)a.GetType().GetProperty("GroupingEnrolmentGradeVAScore_vs_MostRecent_Dividend").GetValue(a));
                    decimal Divisor = grid.DataListFilter.Where(a => a.GetType().GetProperty("GroupingEnrolmentGradeVAScore_vs_MostRecent").GetValue(a) != null).Sum(a => (decimal)a.GetType().GetProperty("GroupingEnrolmentGradeVAScore_vs_MostRecent_Divisor").GetValue(a));
                    Column.FooterValue = Math.Round(Dividend / Divisor, 2).ToString();
                }
            }

            // The QoE enrolment counts are outside any flag block because their columns are always
            // present.
            if (grid.DataListFilter.Where(a => a.GetType().GetProperty("CountofEnrolsWithQOE_All").GetValue(a) != null).Any())
            {
                SELDEVEX.GridColumn Column = grid.GridColumns.Where(a => a.ColumnID == "CountofEnrolsWithQOE_All").FirstOrDefault();
                int Total = grid.DataListFilter.Where(a => a.GetType().GetProperty("CountofEnrolsWithQOE_All").GetValue(a) != null).Sum(a => (int)a.GetType().GetProperty("CountofEnrolsWithQOE_All").GetValue(a));
                Column.FooterValue = Total.ToString();
            }
            if (grid.DataListFilter.Where(a => a.GetType().GetProperty("CountofEnrolsWithQOE_GCSE").GetValue(a) != null).Any())
            {
                SELDEVEX.GridColumn Column = grid.GridColumns.Where(a => a.ColumnID == "CountofEnrolsWithQOE_GCSE").FirstOrDefault();
                int Total = grid.DataListFilter.Where(a => a.GetType().GetProperty("CountofEnrolsWithQOE_GCSE").GetValue(a) != null).Sum(a => (int)a.GetType().GetProperty("CountofEnrolsWithQOE_GCSE").GetValue(a));
                Column.FooterValue = Total.ToString();
            }

            // Groups the in-year totals under ShowProgressLatest. Unlike CreateGridVAGrouped, a
            // missing flag here counts as false, so these footers are computed only when the
            // request explicitly sends true.
            if (!string.IsNullOrEmpty(SELDEVEX.URLHelper.GetRequestValue("ShowProgressLatest")) && bool.Parse(SELDEVEX.URLHelper.GetRequestValue("ShowProgressLatest").Split(',')[0]))
            {
                if (grid.DataListFilter.Where(a => a.GetType().GetProperty("CountofIYEnrol").GetValue(a) != null).Any())
                {
                    SELDEVEX.GridColumn Column = grid.GridColumns.Where(a => a.ColumnID == "CountofIYEnrol").FirstOrDefault();
                    int Total = grid.DataListFilter.Where(a => a.GetType().GetProperty("CountofIYEnrol").GetValue(a) != null).Sum(a => (int)a.GetType().GetProperty("CountofIYEnrol").GetValue(a));
                    Column.FooterValue = Total.ToString();
                }
                // For the latest in-year points and vs-target averages, the guard is a positive
                // divisor on at least one row rather than a non-null value. The divisor property
                // is cast straight to int, so it must be non-null on every filtered row.
                if (grid.DataListFilter.Where(a => (int)a.GetType().GetProperty("GroupingIYMostRecentPoints_Divisor").GetValue(a) > 0).Any())
                {
                    SELDEVEX.GridColumn Column = grid.GridColumns.Where(a => a.ColumnID == "GroupingIYMostRecentPoints").FirstOrDefault();
                    // The sums still select rows by the displayed value being non-null, as in the
                    // other average footers.
                    decimal Dividend = grid.DataListFilter.Where(a => a.GetType().GetProperty("GroupingIYMostRecentPoints").GetValue(a) != null).Sum(a => (decimal)a.GetType().GetProperty("GroupingIYMostRecentPoints_Dividend").GetValue(a));
                    decimal Divisor = grid.DataListFilter.Where(a => a.GetType().GetProperty("GroupingIYMostRecentPoints").GetValue(a) != null).Sum(a => (int)a.GetType().GetProperty("GroupingIYMostRecentPoints_Divisor").GetValue(a));
                    Column.FooterValue = Math.Round(Dividend / Divisor, 2).ToString();
                }
                if (grid.DataListFilter.Where(a => (int)a.GetType().GetProperty("GroupingIYMostRecent_vs_RecentTarget_Divisor").GetValue(a) > 0).Any())
                {
                    SELDEVEX.GridColumn Column = grid.GridColumns.Where(a => a.ColumnID == "GroupingIYMostRecent_vs_RecentTarget").FirstOrDefault();
                    decimal Dividend = grid.DataListFilter.Where(a => a.GetType().GetProperty("GroupingIYMostRecent_vs_RecentTarget").GetValue(a) != null).Sum(a => (decimal)a.GetType().GetProperty("GroupingIYMostRecent_vs_RecentTarget_Dividend").GetValue(a));
                    decimal Divisor = grid.DataListFilter.Where(a => a.GetType().GetProperty("GroupingIYMostRecent_vs_RecentTarget").GetValue(a) != null).Sum(a => (int)a.GetType().GetProperty("GroupingIYMostRecent_vs_RecentTarget_Divisor").GetValue(a));
                    Column.FooterValue = Math.Round(Dividend / Divisor, 2).ToString();
                }
                if (grid.DataListFilter.Where(a => a.GetType().GetProperty("GroupingIYMostRecentAboveEstGradeNo").GetValue(a) != null).Any())
                {
                    SELDEVEX.GridColumn Column = grid.GridColumns.Where(a => a.ColumnID == "GroupingIYMostRecentAboveEstGradeNo").FirstOrDefault();
                    int Total = grid.DataListFilter.Where(a => a.GetType().GetProperty("GroupingIYMostRecentAboveEstGradeNo").GetValue(a) != null).Sum(a => (int)a.GetType().GetProperty("GroupingIYMostRecentAboveEstGradeNo").GetValue(a));
                    Column.FooterValue = Total.ToString();
                }
                if (grid.DataListFilter.Where(a => a.GetType().GetProperty("GroupingIYMostRecentBelowEstGradeNo").GetValue(a) != null).Any())
                {
                    SELDEVEX.GridColumn Column = grid.GridColumns.Where(a => a.ColumnID == "GroupingIYMostRecentBelowEstGradeNo").FirstOrDefault();
                    int Total = grid.DataListFilter.Where(a => a.GetType().GetProperty("GroupingIYMostRecentBelowEstGradeNo").GetValue(a) != null).Sum(a => (int)a.GetType().GetProperty("GroupingIYMostRecentBelowEstGradeNo").GetValue(a));
                    Column.FooterValue = Total.ToString();
                }
                if (grid.DataListFilter.Where(a => a.GetType().GetProperty("GroupingIYMostRecentEqualEstGradeNo").GetValue(a) != null).Any())
                {
                    SELDEVEX.GridColumn Column = grid.GridColumns.Where(a => a.ColumnID == "GroupingIYMostRecentEqualEstGradeNo").FirstOrDefault();
                    int Total = grid.DataListFilter.Where(a => a.GetType().GetProperty("GroupingIYMostRecentEqualEstGradeNo").GetValue(a) != null).Sum(a => (int)a.GetType().GetProperty("GroupingIYMostRecentEqualEstGradeNo").GetValue(a));
                    Column.FooterValue = Total.ToString();
                }
            }

            // Same per-point loop and flag check as the column builder. A point's footers are
            // computed only when its columns exist, so the FirstOrDefault lookups find them.
            for (int i = 1; i <= 8; i++)
            {
                if (!string.IsNullOrEmpty(SELDEVEX.URLHelper.GetRequestValue("ShowProgress" + i)) && bool.Parse(SELDEVEX.URLHelper.GetRequestValue("ShowProgress" + i).Split(',')[0]))
                {
                    // The "CountofIYEnrolPoint" + i pattern must match the ColumnID built in
                    // CreateGridVAGrouped exactly; for i = 4 both produce "CountofIYEnrolPoint4".
                    if (grid.DataListFilter.Where(a => a.GetType().GetProperty("CountofIYEnrolPoint" + i).GetValue(a) != null).Any())
                    {
                        SELDEVEX.GridColumn Column = grid.GridColumns.Where(a => a.ColumnID == "CountofIYEnrolPoint" + i).FirstOrDefault();
                        int Total = grid.DataListFilter.Where(a => a.GetType().GetProperty("CountofIYEnrolPoint" + i).GetValue(a) != null).Sum(a => (int)a.GetType().GetProperty("CountofIYEnrolPoint" + i).GetValue(a));
                        Column.FooterValue = Total.ToString();
                    }
                    // For point i the points average is guarded by a positive
                    // "GroupingPoint{i}Points_Divisor" on any row, and then weighted like the
                    // other averages.
                    if (grid.DataListFilter.Where(a => (int)a.GetType().GetProperty("GroupingPoint" + i + "Points_Divisor").GetValue(a) > 0).Any())
                    {
                        SELDEVEX.GridColumn Column = grid.GridColumns.Where(a => a.ColumnID == "GroupingPoint" + i + "Points").FirstOrDefault();
                        decimal Dividend = grid.DataListFilter.Where(a => a.GetType().GetProperty("GroupingPoint" + i + "Points").GetValue(a) != null).Sum(a => (decimal)a.GetType().GetProperty("GroupingPoint" + i + "Points_Dividend").GetValue(a));
                        decimal Divisor = grid.DataListFilter.Where(a => a.GetType().GetProperty("GroupingPoint" + i + "Points").GetValue(a) != null).Sum(a => (int)a.GetType().GetProperty("GroupingPoint" + i + "Points_Divisor").GetValue(a));
                        Column.FooterValue = Math.Round(Dividend / Divisor, 2).ToString();
                    }
                    if (grid.DataListFilter.Where(a => (int)a.GetType().GetProperty("GroupingPoint" + i + "_vs_RecentTarget_Divisor").GetValue(a) > 0).Any())
                    {
                        SELDEVEX.GridColumn Column = grid.GridColumns.Where(a => a.ColumnID == "GroupingPoint" + i + "_vs_RecentTarget").FirstOrDefault();
                        decimal Dividend = grid.DataListFilter.Where(a => a.GetType().GetProperty("GroupingPoint" + i + "_vs_RecentTarget").GetValue(a) != null).Sum(a => (decimal)a.GetType().GetProperty("GroupingPoint" + i + "_vs_RecentTarget_Dividend").GetValue(a));
                        decimal Divisor = grid.DataListFilter.Where(a => a.GetType().GetProperty("GroupingPoint" + i + "_vs_RecentTarget").GetValue(a) != null).Sum(a => (int)a.GetType().GetProperty("GroupingPoint" + i + "_vs_RecentTarget_Divisor").GetValue(a));
                        Column.FooterValue = Math.Round(Dividend / Divisor, 2).ToString();
                    }
                    if (grid.DataListFilter.Where(a => a.GetType().GetProperty("GroupingIYPoint" + i + "AboveEstGradeNo").GetValue(a) != null).Any())
                    {
                        SELDEVEX.GridColumn Column = grid.GridColumns.Where(a => a.ColumnID == "GroupingIYPoint" + i + "AboveEstGradeNo").FirstOrDefault();
                        int Total = grid.DataListFilter.Where(a => a.GetType().GetProperty("GroupingIYPoint" + i + "AboveEstGradeNo").GetValue(a) != null).Sum(a => (int)a.GetType().GetProperty("GroupingIYPoint" + i + "AboveEstGradeNo").GetValue(a));
                        Column.FooterValue = Total.ToString();
                    }
                    if (grid.DataListFilter.Where(a => a.GetType().GetProperty("GroupingIYPoint" + i + "BelowEstGradeNo").GetValue(a) != null).Any())
                    {
                        SELDEVEX.GridColumn Column = grid.GridColumns.Where(a => a.ColumnID == "GroupingIYPoint" + i + "BelowEstGradeNo").FirstOrDefault();
                        int Total = grid.DataListFilter.Where(a => a.GetType().GetProperty("GroupingIYPoint" + i + "BelowEstGradeNo").GetValue(a) != null).Sum(a => (int)a.GetType().GetProperty("GroupingIYPoint" + i + "BelowEstGradeNo").GetValue(a));
                        Column.FooterValue = Total.ToString();
                    }
                    if (grid.DataListFilter.Where(a => a.GetType().GetProperty("GroupingIYPoint" + i + "EqualEstGradeNo").GetValue(a) != null).Any())
                    {
                        SELDEVEX.GridColumn Column = grid.GridColumns.Where(a => a.ColumnID == "GroupingIYPoint" + i + "EqualEstGradeNo").FirstOrDefault();
                        int Total = grid.DataListFilter.Where(a => a.GetType().GetProperty("GroupingIYPoint" + i + "EqualEstGradeNo").GetValue(a) != null).Sum(a => (int)a.GetType().GetProperty("GroupingIYPoint" + i + "EqualEstGradeNo").GetValue(a));
                        Column.FooterValue = Total.ToString();
                    }
                }
            }
        }

        /// <summary>
        /// Runs before the detail popup opens. On entry the row's Grouping1-4 hold that row's group
        /// values. These are moved to GroupingValue1-4, and Grouping1-4 are then overwritten with
        /// the column keys kept in the grid's hidden variables. The popup row therefore carries
        /// both the column names and the values to filter on.
        /// </summary>
        static void GridVAGrouped_PrePopup(ref SELDEVEX.Grid grid, ref SELDEVEX.baseView row)
        {
        
            // The cast assumes every row of this grid is an EstActVAGroupedView, which matches the
            // type passed to InitialiseGrid.
            EstActVAGroupedView VAGroupedRow = (EstActVAGroupedView)row;
            // The values must be copied before the next four assignments overwrite Grouping1-4.
            VAGroupedRow.GroupingValue1 = VAGroupedRow.Grouping1;
            VAGroupedRow.GroupingValue2 = VAGroupedRow.Grouping2;
            VAGroupedRow.GroupingValue3 = VAGroupedRow.Grouping3;
            VAGroupedRow.GroupingValue4 = VAGroupedRow.Grouping4;
            // HiddenVariables through HiddenVariables4 were set from Grouping1-4 in
            // CreateGridVAGrouped, so they hold keys such as "Gender", not display text.
            VAGroupedRow.Grouping1 = grid.HiddenVariables;
            VAGroupedRow.Grouping2 = grid.HiddenVariables2;
            VAGroupedRow.Grouping3 = grid.HiddenVariables3;
            VAGroupedRow.Grouping4 = grid.HiddenVariables4;
        }

        /// <summary>
        /// Builds the grouping drop-down in memory from SetGroupingColumnList instead of running a
        /// query. Keys already chosen in any of the four grouping controls are left out, so the
        /// same column cannot be offered twice.
        /// </summary>
        public static SELDEVEX.DropDownList LoadDDLGrouping()
        {
            Dictionary<string, string> GroupingColumnList = SetGroupingColumnList();

            SELDEVEX.DropDownList ddl = new DropDownList();
            // UseSQL is false because the list below is filled directly.
            ddl.UseSQL = false;

            // The current selections come from the request values ControlValueField1-4. Missing
            // ones simply exclude nothing.
            string Grouping1 = SELDEVEX.URLHelper.GetRequestValue("ControlValueField1");
            string Grouping2 = SELDEVEX.URLHelper.GetRequestValue("ControlValueField2");
            string Grouping3 = SELDEVEX.URLHelper.GetRequestValue("ControlValueField3");
            string Grouping4 = SELDEVEX.URLHelper.GetRequestValue("ControlValueField4");

            List<DropDownListData> ddlData = new List<DropDownListData>();
            foreach (KeyValuePair<string, string> item in GroupingColumnList)
            {
                // Keys are compared with ordinal, case-sensitive string equality, so a selection
                // must match the key exactly to be excluded.
                if (item.Key != Grouping1 && item.Key != Grouping2 && item.Key != Grouping3 && item.Key != Grouping4)
                {
                    // DataValue is the key that becomes a Grouping value; DataText is the caption
                    // the user sees.
                    SELDEVEX.DropDownListData data = new DropDownListData();
                    data.DataText = item.Value;
                    data.DataValue = item.Key;
                    ddlData.Add(data);
                }
            }
            ddl.DropDownListData = ddlData;

            return ddl;
        }

        /// <summary>
        /// Entry point that reads the detail arguments from the request as one pipe-separated
        /// string. That string must hold exactly eleven fields in the order of the other overload,
        /// the same order the detail grid writes into its own HiddenVariables.
        /// </summary>
        public static SELDEVEX.Grid CreateGridVAGroupedDetail()
        {
            string Hidden = SELDEVEX.URLHelper.GetRequestValue("GridVAGroupedDetailHiddenVariables");

            // The string is split again for each index, and positions 0-10 map to Grouping1-4,
            // GroupingValue1-4, VA_Type, Cohort and QualificationType. For example,
            // "Gender||||F||||A|2|Q" gives Grouping1 "Gender", GroupingValue1 "F", VA_Type "A",
            // Cohort "2" and QualificationType "Q", with the rest empty.
            return CreateGridVAGroupedDetail(Hidden.Split('|')[0], Hidden.Split('|')[1], Hidden.Split('|')[2], Hidden.Split('|')[3], Hidden.Split('|')[4], Hidden.Split('|')[5], Hidden.Split('|')[6], Hidden.Split('|')[7], Hidden.Split('|')[8], Hidden.Split('|')[9], Hidden.Split('|')[10]);
        }

        /// <summary>
        /// Builds the per-enrolment detail grid for one summary row. The SQL text is read from a
        /// template file. A WHERE fragment is then assembled from the non-empty arguments, the
        /// saved-view filters and their parameters, substituted into the template, and the grid is
        /// initialised.
        /// </summary>
        public static SELDEVEX.Grid CreateGridVAGroupedDetail(string Grouping1, string Grouping2, string Grouping3, string Grouping4, string GroupingValue1, string GroupingValue2, string GroupingValue3, string GroupingValue4, string VA_Type, string Cohort, string QualificationType)
        {
            // setup column settings
            List<GridColumn> GridColumns = new List<GridColumn>();

            // Student identity columns are fixed-scroll so they stay visible. The 2dp column IDs
            // point at row properties distinct from the summary grid's names.
            GridColumns.Add(new SELDEVEX.GridColumn { ColumnID = "StudentRef", ColumnName = "Student Ref", Width = 2, IsFixedScroll = true, CSSClass = "WhiteBackground" });
            GridColumns.Add(new SELDEVEX.GridColumn { ColumnID = "Surname", ColumnName = "Surname", Width = 2, IsFixedScroll = true, CSSClass = "WhiteBackground" });
            GridColumns.Add(new SELDEVEX.GridColumn { ColumnID = "Forenames", ColumnName = "Forenames", Width = 2, IsFixedScroll = true, CSSClass = "WhiteBackground" });
            GridColumns.Add(new SELDEVEX.GridColumn { ColumnID = "LearningAimRef", ColumnName = "Learning Aim Ref", Width = 2 });
            GridColumns.Add(new SELDEVEX.GridColumn { ColumnID = "LearningAimTitle", ColumnName = "Learning Aim Title", Width = 4 });
            GridColumns.Add(new SELDEVEX.GridColumn { ColumnID = "CourseCode", ColumnName = "Course Code", Width = 2 });
            GridColumns.Add(new SELDEVEX.GridColumn { ColumnID = "CourseTitle", ColumnName = "Course Title", Width = 4 });

            GridColumns.Add(new SELDEVEX.GridColumn { ColumnID = "QOEPoints_College2dp", ColumnName = "QoE - All (College)", Width = 1, CSSClass = "ColumnReportingQoE" });
            GridColumns.Add(new SELDEVEX.GridColumn { ColumnID = "QOEPoints_GCSE_College2dp", ColumnName = "QoE - GSCE (College)", Width = 1, CSSClass = "ColumnReportingQoE" });

            GridColumns.Add(new SELDEVEX.GridColumn { ColumnID = "MostRecentCollegeEstPoints2dp", ColumnName = "Recent Est. Points", Width = 1, CSSClass = "ColumnReportingRecent" });
            GridColumns.Add(new SELDEVEX.GridColumn { ColumnID = "MostRecentCollegeEstGrade", ColumnName = "Recent Est. Grade", Width = 1, CSSClass = "ColumnReportingRecent" });

            // Progress points use the same ShowProgress flags as the summary grid, so the detail
            // shows the same points. Column IDs follow the detail row's naming, for example
            // "Point3_Points" rather than "GroupingPoint3Points".
            for (int i = 1; i <= 8; i++)
            {
                if (!string.IsNullOrEmpty(SELDEVEX.URLHelper.GetRequestValue("ShowProgress" + i)) && bool.Parse(SELDEVEX.URLHelper.GetRequestValue("ShowProgress" + i).Split(',')[0]))
                {
                    GridColumns.Add(new SELDEVEX.GridColumn { ColumnID = "Point" + i + "_Grade", ColumnName = "Point " + i + " IY Grade", Width = 1, CSSClass = "ColumnReportingLatest" });
                    GridColumns.Add(new SELDEVEX.GridColumn { ColumnID = "Point" + i + "_Points", ColumnName = "Point " + i + " IY Points", Width = 1, CSSClass = "ColumnReportingLatest" });
                    GridColumns.Add(new SELDEVEX.GridColumn { ColumnID = "Point" + i + "_vs_MostRecent", ColumnName = "Point " + i + " IY vs Recent", Width = 1, CSSClass = "ColumnReportingRecent" });
                }
            }

            // ShowProgressLatest defaults to false here, unlike the summary grid, so the latest
            // in-year columns appear only when the request sends true.
            bool ShowProgressLatest = false;
            if (!string.IsNullOrEmpty(SELDEVEX.URLHelper.GetRequestValue("ShowProgressLatest")))
            {
                ShowProgressLatest = bool.Parse(SELDEVEX.URLHelper.GetRequestValue("ShowProgressLatest").Split(',')[0]);
            }
            if (ShowProgressLatest)
            {
                GridColumns.Add(new SELDEVEX.GridColumn { ColumnID = "IYMostRecentGrade", ColumnName = "Latest IY Grade", Width = 1, CSSClass = "ColumnReportingLatest" });
                GridColumns.Add(new SELDEVEX.GridColumn { ColumnID = "IYMostRecentPoints", ColumnName = "Latest IY Points", Width = 1, CSSClass = "ColumnReportingLatest" });
                GridColumns.Add(new SELDEVEX.GridColumn { ColumnID = "IYMostRecent_vs_RecentTarget2dp", ColumnName = "Latest IY vs Recent", Width = 1, CSSClass = "ColumnReportingRecent" });
            }

            // setup grid buttons
            List<GridButton> GridButtons = new List<GridButton>();

            // CREATE GRID ////////////////////////
            SELDEVEX.Grid GridReport = new Grid
            {
                HasFilter = true,
                HasPager = true,
                HasAddNewButton = false,
                GridButtonWidth = "0",
                HasExportPDFButton = true,
                HasExportExcelButton = true,
                HasScrollHeader = true,
                IsEditable = false,
                IsSelectable = false,
                Title = "Value Added Detail",

                ID = "GridVAGroupedDetail",
                DataListName = "EstActVAView",
                PrimaryKeyColumn = "AcademicYearID",
                MethodController = "ValueAdded",
                MethodLoad = "GridVAGroupedDetail",

                PostBackSelector = "#divGroupingOptions input",

                HiddenVariables = Grouping1 + "|" + Grouping2 + "|" + Grouping3 + "|" + Grouping4 + "|" + GroupingValue1 + "|" + GroupingValue2 + "|" + GroupingValue3 + "|" + GroupingValue4 + "|" + VA_Type + "|" + Cohort + "|" + QualificationType,

                SQLQueryLoad = System.IO.File.ReadAllText(System.Web.HttpContext.Current.Server.MapPath("~/Scripts/SQL/EstActVAGroupedDetail.txt")),

                GridColumns = GridColumns,
                GridButtons = GridButtons
            };

            // The key list is used below to accept a grouping column name into the SQL text only
            // when it is one of the known keys, including enabled user-defined fields.
            Dictionary<string, string> GroupingColumnList = SetGroupingColumnList();
            // The parameter list is created here, after the initializer, and every parameter for
            // the query is added to it below.
            GridReport.SQLQueryParameters = new List<QueryParameter>();

            // Collects conditions, each ending in " AND ". With VA_Type "A" and Grouping1 "Gender"
            // with value "F", it becomes "VA_Type = @VA_Type AND Gender = @GroupingValue1 AND ".
            // Whatever follows {0} in the template must therefore start another condition.
            string SQLQueryWithSpecificSQLParameters = string.Empty;

            // Empty arguments add neither a parameter nor a condition, so an empty field in the
            // hidden string means that column is not filtered.
            if (!string.IsNullOrEmpty(VA_Type))
            {
                GridReport.SQLQueryParameters.Add(new QueryParameter { Tag = "VA_Type", ReplaceValue = VA_Type, DataType = SqlDbType.VarChar });
                SQLQueryWithSpecificSQLParameters += "VA_Type = @VA_Type AND ";
            }
            if (!string.IsNullOrEmpty(Cohort))
            {
                GridReport.SQLQueryParameters.Add(new QueryParameter { Tag = "Cohort", ReplaceValue = Cohort, DataType = SqlDbType.VarChar });
                SQLQueryWithSpecificSQLParameters += "Cohort = @Cohort AND ";
            }
            if (!string.IsNullOrEmpty(QualificationType))
            {
                GridReport.SQLQueryParameters.Add(new QueryParameter { Tag = "QualificationType", ReplaceValue = QualificationType, DataType = SqlDbType.VarChar });
                SQLQueryWithSpecificSQLParameters += "QualificationType = @QualificationType AND ";
            }

            // A grouping adds a condition only when its key and value are both non-empty and the
            // key is in the grouping list. The key is written into the SQL as a column name, while
            // the value goes in as a parameter.
            if (!string.IsNullOrEmpty(Grouping1) && !string.IsNullOrEmpty(GroupingValue1) && GroupingColumnList.Where(a => a.Key == Grouping1).Any())
            {
                GridReport.SQLQueryParameters.Add(new QueryParameter { Tag = "GroupingValue1", ReplaceValue = GroupingValue1, DataType = SqlDbType.VarChar });
                SQLQueryWithSpecificSQLParameters += Grouping1 + " = @GroupingValue1 AND ";
            }
            if (!string.IsNullOrEmpty(Grouping2) && !string.IsNullOrEmpty(GroupingValue2) && GroupingColumnList.Where(a => a.Key == Grouping2).Any())
            {
                GridReport.SQLQueryParameters.Add(new QueryParameter { Tag = "GroupingValue2", ReplaceValue = GroupingValue2, DataType = SqlDbType.VarChar });
                SQLQueryWithSpecificSQLParameters += Grouping2 + " = @GroupingValue2 AND ";
            }
            if (!string.IsNullOrEmpty(Grouping3) && !string.IsNullOrEmpty(GroupingValue3) && GroupingColumnList.Where(a => a.Key == Grouping3).Any())
            {
                GridReport.SQLQueryParameters.Add(new QueryParameter { Tag = "GroupingValue3", ReplaceValue = GroupingValue3, DataType = SqlDbType.VarChar });
                SQLQueryWithSpecificSQLParameters += Grouping3 + " = @GroupingValue3 AND ";
            }
            if (!string.IsNullOrEmpty(Grouping4) && !string.IsNullOrEmpty(GroupingValue4) && GroupingColumnList.Where(a => a.Key == Grouping4).Any())
            {
                GridReport.SQLQueryParameters.Add(new QueryParameter { Tag = "GroupingValue4", ReplaceValue = GroupingValue4, DataType = SqlDbType.VarChar });
                SQLQueryWithSpecificSQLParameters += Grouping4 + " = @GroupingValue4 AND ";
            }
            // When a saved view is selected, each of its stored filter expressions is appended as
            // its own condition, in the order the query returns them, followed by " AND ".
            if (!string.IsNullOrEmpty(SELDEVEX.URLHelper.GetRequestValue("SavedViewID")))
            {
                int SavedViewID = int.Parse(SELDEVEX.URLHelper.GetRequestValue("SavedViewID").Split(',')[0]);
                SELDEVEX.DataHelper db = new DataHelper();
                // Only the Expression column is used below; ID and SavedViewID are loaded into the
                // view objects along with it.
                db.SQLQuery = "SELECT ID, SavedViewID, Expression FROM System_SavedView_Filter WHERE SavedViewID = @SavedViewID";
                db.AddParameter("SavedViewID", SavedViewID, System.Data.SqlDbType.Int);
                List<System_SavedView_FilterView> FilterList = db.CreateList<System_SavedView_FilterView>();

                foreach (System_SavedView_FilterView item in FilterList)
                {
                    // Expressions are inserted as SQL text, not as parameters, so each must be a
                    // complete condition valid against the template's columns.
                    SQLQueryWithSpecificSQLParameters += item.Expression + " AND ";
                }
            }

            // AcademicYearCode is always added, so the template can reference @AcademicYearCode
            // whatever other filters apply.
            GridReport.SQLQueryParameters.Add(new QueryParameter { Tag = "AcademicYearCode", ReplaceValue = SELDEVEX.URLHelper.GetViewedAcademicYearCode(), DataType = SqlDbType.VarChar });
            // string.Format replaces {0} in the template with the collected conditions. Any other
            // braces in the template file must be doubled, or Format throws FormatException.
            GridReport.SQLQueryLoad = string.Format(GridReport.SQLQueryLoad, SQLQueryWithSpecificSQLParameters);

            // Initialised last, after the final query text and the full parameter list are in
            // place.
            GridReport.InitialiseGrid<EstActVAView>();

            return GridReport;
        }

        #endregion

        #region misc

        /// <summary>
        /// Saved-view drop-down filled by query. The SQL aliases the columns to DataValue and
        /// DataText, the same property names LoadDDLGrouping fills by hand.
        /// </summary>
        public static SELDEVEX.DropDownList LoadDDLSavedView()
        {
            SELDEVEX.DropDownList ddl = new DropDownList();

            // Only saved views whose DataViewName equals this fixed value are listed. The chosen
            // ID comes back as the SavedViewID request value read by both grid builders.
            ddl.SQLQuery = "SELECT ID AS DataValue, Name AS DataText FROM System_SavedView WHERE DataViewName = 'sp_Student_Est_Act_VAColumnList'";

            return ddl;
        }

        #endregion
    }
}
