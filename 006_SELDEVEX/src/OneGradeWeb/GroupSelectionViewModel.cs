/*
 * Builds the group selection grid for the search page, with one query per licensed data source and
 * a per-tab filter on which teaching groups a staff member may see. CreateGridGroupSelection
 * assembles the columns, an optional link button, the SQL text and its parameters, then
 * initialises the grid over vEnrolmentView. Initialise uses it for the all-groups tab. As each row
 * is created, GridGroupSelection_RowCreating rewrites the link parameter the button shares, so the
 * value depends on the row being built.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Web;

namespace OneGradeWeb
{
    /// <summary>
    /// Holds the page panel and the group grid that the group selection page renders.
    /// </summary>
    public class GroupSelectionViewModel
    {
        public SELDEVEX.Grid GridGroupSelection { get; set; }
        public SELDEVEX.PagePanel PagePanel { get; set; }
        /// <summary>
        /// MyGroup limits rows to the staff member's own groups or college structure,
        /// AllGroupInStaffArea to their college structure only, and AllGroup applies no staff
        /// limit.
        /// </summary>
        public enum GridGroupSelectionType
        {
            MyGroup,
            AllGroupInStaffArea,
            AllGroup
        }

        /// <summary>
        /// The default view is the unrestricted AllGroup tab, which is also the only tab that opens
        /// the filter panel.
        /// </summary>
        public void Initialise()
        {
            PagePanel = new SELDEVEX.PagePanel();
            GridGroupSelection = CreateGridGroupSelection(GridGroupSelectionType.AllGroup);
        }
        /// <summary>
        /// The query holds {0} and {1} placeholders that must be filled by String.Format before it
        /// runs; each tab fills them here with its own filter.
        /// </summary>
        public static SELDEVEX.Grid CreateGridGroupSelection(GridGroupSelectionType GridGroupSelectionTab)
        {
            
            // Each ColumnID matches a column alias produced by the query below; widths are
            // relative sizes and every column offers a dropdown filter.
            List<SELDEVEX.GridColumn> GridColumns = new List<SELDEVEX.GridColumn>();
            GridColumns.Add(new SELDEVEX.GridColumn { ColumnID = "CoreEngMat", ColumnName = "Type", Width = 1, HasDropdownFilter=true });
            GridColumns.Add(new SELDEVEX.GridColumn { ColumnID = "TeachingGroupCode", ColumnName = "Group Code", Width = 2, HasDropdownFilter = true });
            GridColumns.Add(new SELDEVEX.GridColumn { ColumnID = "TeachingGroupTitle", ColumnName = "Group Title", Width = 3, HasDropdownFilter = true });
            GridColumns.Add(new SELDEVEX.GridColumn { ColumnID = "LearningAimRef", ColumnName = "Learning Aim Ref", Width = 2, HasDropdownFilter=true });
            GridColumns.Add(new SELDEVEX.GridColumn { ColumnID = "LearningAimRefTitle", ColumnName = "Learning Aim Title", Width = 3, HasDropdownFilter = true });

            // This one dictionary is held by the link button. It starts at Core and is overwritten
            // per row in GridGroupSelection_RowCreating.
            Dictionary<String, String> LinkParameters = new Dictionary<String, String>()
            {
                {"CoreEngMat","Core"}
            };

            var CacheUserPermission = new SELDEVEX.CacheUserPermission();

            List<SELDEVEX.GridButton> GridButtons = new List<SELDEVEX.GridButton>();

            // Without edit permission on the Group Detail page no button is added. The button list
            // then stays empty and the row handler skips its update.
            if (CacheUserPermission.HasPermission(SELDEVEX.Permission.PermissionCategory.Page, SELDEVEX.Permission.PermissionType.Edit, "Group Detail"))
            {
                GridButtons.Add(new SELDEVEX.GridButton { ButtonType = SELDEVEX.GridButton.buttonType.Link, CommandName = "Link", ButtonClass = "glyphicon-option-horizontal", URL = "Search/GroupDetail", ExtraLinkParameters = LinkParameters });
            }

            SELDEVEX.Grid GridGroupSelection = new SELDEVEX.Grid();
            GridGroupSelection.HasAddNewButton = false;
            GridGroupSelection.HasFilter = true;
            GridGroupSelection.HasFilterOpen = (GridGroupSelectionTab== GridGroupSelectionType.AllGroup);
            GridGroupSelection.HasPager = true;
            GridGroupSelection.HasExportPDFButton = true;
            GridGroupSelection.HasExportExcelButton = true;
            GridGroupSelection.IsEditable = false;
            GridGroupSelection.HasScrollHeader = true;
            GridGroupSelection.GridButtonWidth = "1";
            GridGroupSelection.Title = "Groups";
            GridGroupSelection.ID = "GridGroup";
            GridGroupSelection.DataListName = "EnrolmentView";
            GridGroupSelection.PrimaryKeyColumn = "TeachingGroupCode";
            GridGroupSelection.MethodController = "Search";

            List<SELDEVEX.QueryParameter> SQLQueryParameters = new List<SELDEVEX.QueryParameter>();

            // Each licence adds one SELECT. With both licences the two are joined by UNION, which
            // also drops rows that appear in both parts. {0} sits in the Value Added part and {1}
            // in the English and Maths part.
            bool VAIncluded = SELDEVEX.LicenceKey.IsValid(SELDEVEX.LicenceKey.LicenceType.VA);
            bool EMIncluded = SELDEVEX.LicenceKey.IsValid(SELDEVEX.LicenceKey.LicenceType.EM);
            if (VAIncluded)
            {
                // The LEFT JOIN adds a ZPROG row to LearningAim so enrolments with aim ref ZPROG
                // still get a title. Rows with an empty TeachingGroupCode are dropped.
                GridGroupSelection.SQLQueryLoad = "SELECT 'Value Added' AS CoreEngMat, E.TeachingGroupCode, E.TeachingGroupTitle, LA.LearningAimRef, LA.LearningAimRefTitle FROM EstActVA E LEFT JOIN (SELECT LearningAimRef, LearningAimRefTitle FROM LearningAim UNION SELECT 'ZPROG', 'ZPROG') LA ON E.LearningAimRef = LA.LearningAimRef WHERE {0} LEN(TeachingGroupCode) > 0 AND E.AcademicYearID = @AcademicYearCode ";
            }
            if (VAIncluded && EMIncluded)
            {
                GridGroupSelection.SQLQueryLoad += "UNION ";
            }
            if (EMIncluded)
            {
                // The type comes from the title: a title containing Math yields Maths, and any
                // other title yields English.
                GridGroupSelection.SQLQueryLoad += "SELECT CASE WHEN E.LearningAimRefTitle LIKE '%Math%' THEN 'Maths' ELSE 'English' END AS CoreEngMat, E.TeachingGroupCode, E.TeachingGroupTitle, LA.LearningAimRef, LA.LearningAimRefTitle FROM EngMat_Enrolment_InYear E LEFT JOIN (SELECT LearningAimRef, LearningAimRefTitle FROM LearningAim UNION SELECT 'ZPROG', 'ZPROG') LA ON E.LearningAimRef = LA.LearningAimRef WHERE {1} LEN(TeachingGroupCode) > 0 AND E.AcademicYearID = @AcademicYearCode";
            }


            // AcademicYearCode comes from the viewed year in the URL and StaffID from the session,
            // and the tab filters below refer to both.
            SQLQueryParameters.Add(new SELDEVEX.QueryParameter { Tag = "AcademicYearCode", ReplaceValue = SELDEVEX.URLHelper.GetViewedAcademicYearCode(), DataType = SqlDbType.Char });
            SQLQueryParameters.Add(new SELDEVEX.QueryParameter { Tag = "StaffID", ReplaceValue = SELDEVEX.SessionHelper.GetSessionValue(SELDEVEX.SessionHelper.SessionVariable.StaffID), DataType = SqlDbType.Int });

            // Each filter text ends in AND so that it prefixes the LEN(TeachingGroupCode) test.
            // The college structure column name is read from CollegeStructureHelper at run time.
            // MyGroup keeps a group if the staff member teaches it or it belongs to their college
            // structure.
            if (GridGroupSelectionTab == GridGroupSelectionType.MyGroup)
            {
                GridGroupSelection.MethodLoad = "GridGroupSelection_MyGroup";
                GridGroupSelection.SQLQueryLoad = String.Format(GridGroupSelection.SQLQueryLoad, "(E.TeachingGroupCode IN (SELECT TeachingGroupCode FROM dbo.Staff_MyTeachingGroup(@StaffID, @AcademicYearCode)) OR E." + CollegeStructureHelper.CollegeStructureColumnName() + " IN (SELECT CollegeStructure FROM dbo.Staff_MyCollegeStructure(@StaffID, @AcademicYearCode))) AND ", "(E.TeachingGroupCode IN (SELECT TeachingGroupCode FROM dbo.Staff_MyEngMatTeachingGroup(@StaffID, @AcademicYearCode)) OR E." + CollegeStructureHelper.CollegeStructureColumnName() + " IN(SELECT CollegeStructure FROM dbo.Staff_MyCollegeStructure(@StaffID, @AcademicYearCode))) AND ");
            }
            else if (GridGroupSelectionTab == GridGroupSelectionType.AllGroupInStaffArea)
            {
                GridGroupSelection.MethodLoad = "GridGroupSelection_AllGroupInStaffArea";
                // The same college structure test fills both placeholders, so only groups in the
                // staff member's area remain.
                GridGroupSelection.SQLQueryLoad = String.Format(GridGroupSelection.SQLQueryLoad, "E." + CollegeStructureHelper.CollegeStructureColumnName() + " IN (SELECT CollegeStructure FROM dbo.Staff_MyCollegeStructure(@StaffID, @AcademicYearCode)) AND ", "E." + CollegeStructureHelper.CollegeStructureColumnName() + " IN (SELECT CollegeStructure FROM dbo.Staff_MyCollegeStructure(@StaffID, @AcademicYearCode)) AND ");
            }
            else if (GridGroupSelectionTab == GridGroupSelectionType.AllGroup)
            {
                GridGroupSelection.MethodLoad = "GridGroupSelection_AllGroup";
                // Empty strings remove both placeholders, leaving only the group code and academic
                // year conditions.
                GridGroupSelection.SQLQueryLoad = String.Format(GridGroupSelection.SQLQueryLoad, String.Empty, String.Empty);
            }


            GridGroupSelection.SQLQueryParameters = SQLQueryParameters;

            GridGroupSelection.GridColumns = GridColumns;
            GridGroupSelection.GridButtons = GridButtons;
            GridGroupSelection.RowCreating += GridGroupSelection_RowCreating;

            GridGroupSelection.InitialiseGrid<vEnrolmentView>();

            return GridGroupSelection;
        }

        /// <summary>
        /// Runs for each row. The row is cast to vEnrolmentView, the type the grid was initialised
        /// with.
        /// </summary>
        private static void GridGroupSelection_RowCreating(ref SELDEVEX.Grid grid, ref SELDEVEX.baseView Row)
        {
            var View = (vEnrolmentView)Row;
            if (grid.GridButtons.Any())
            {
                // Value Added rows link with Core and the others with their own type, so a Maths
                // row sets CoreEngMat to Maths. Only the first button is updated.
                grid.GridButtons.FirstOrDefault().ExtraLinkParameters["CoreEngMat"] = View.CoreEngMat == "Value Added" ? "Core" : View.CoreEngMat;
            }
        }
    }
}
