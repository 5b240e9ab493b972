/*
 * Builds the grid that lists the distinct college structure values for the viewed academic year.
 * The values come from the value-added table, the English and Maths enrolment table, or both,
 * depending on which licences are valid. The query is assembled as text with a {0} placeholder in
 * each part. It is then formatted either with a clause that limits rows to the staff member's own
 * structures or with nothing. Initialise always builds the all-structures version.
 */
using System.Collections.Generic;
using OneGradeEnum;
using SELDEVEX;
using static SELDEVEX.Permission;

namespace OneGradeWeb
{
    public class CollegeStructureSelectionViewModel
    {
        public Grid GridCollegeStructureSelection { get; set; }
        public PagePanel PagePanel { get; set; }

        public void Initialise()
        {
            this.PagePanel = new PagePanel();
            this.GridCollegeStructureSelection = CreateGridCollegeStructureSelection(GridCollegeStructureSelectionType.AllCollegeStructure);
        }

        #region Grid

        public enum GridCollegeStructureSelectionType
        {
            MyCollegeStructure,
            AllCollegeStructure
        }

        /// <summary>
        /// Each call builds a fresh Grid. The tab value chooses the load method name, whether the
        /// filter opens expanded, and whether the staff restriction is applied.
        /// </summary>
        public static Grid CreateGridCollegeStructureSelection(GridCollegeStructureSelectionType GridCollegeStructureSelectionTab)
        {
            List<GridColumn> columns = new List<GridColumn>();
            columns.Add(new GridColumn
                {
                    ColumnID = CollegeStructureHelper.CollegeStructureColumnName(),
                    ColumnName = CollegeStructureHelper.CollegeStructureLabel(),
                    Width = 11
                });

            CacheUserPermission cacheUserPermission = new CacheUserPermission();
            List<GridButton> gridButtons = new List<GridButton>();
            // Only users with edit rights on the College Structure Detail page get the row link to
            // Search/CollegeStructureDetail; everyone else sees the list without it.
            if (cacheUserPermission.HasPermission(PermissionCategory.Page, PermissionType.Edit, "College Structure Detail"))
            {
                gridButtons.Add(new GridButton
                {
                    ButtonType = GridButton.buttonType.Link,
                    CommandName = "Link",
                    ButtonClass = "glyphicon-option-horizontal",
                    URL = "Search/CollegeStructureDetail"
                });
            }
            Grid gridClassSelection = new Grid();
            gridClassSelection.HasAddNewButton = false;
            gridClassSelection.HasFilter = true;
            gridClassSelection.HasFilterOpen = (GridCollegeStructureSelectionTab == GridCollegeStructureSelectionType.AllCollegeStructure);
            gridClassSelection.HasPager = true;
            gridClassSelection.HasExportPDFButton = true;
            gridClassSelection.HasExportExcelButton = true;
            gridClassSelection.IsEditable = false;
            gridClassSelection.HasScrollHeader = true;
            gridClassSelection.GridButtonWidth = "1";
            gridClassSelection.Title = CollegeStructureHelper.CollegeStructureLabel();
            gridClassSelection.ID = "GridCollegeStructure";
            gridClassSelection.DataListName = "EstActVAView";
            // The structure value itself is the key, because the query returns that one column
            // grouped down to distinct values.
            gridClassSelection.PrimaryKeyColumn = CollegeStructureHelper.CollegeStructureColumnName();
            gridClassSelection.MethodController = "Search";

            List<QueryParameter> parameters = new List<QueryParameter>();
            parameters.Add(new QueryParameter
                {
                    Tag = "AcademicYearCode",
                    ReplaceValue = URLHelper.GetViewedAcademicYearCode(),
                    DataType = System.Data.SqlDbType.Char
                });

            // Added for both tabs, though only the my-structures query refers to @StaffID.
            parameters.Add(new QueryParameter
            {
                Tag = "StaffID",
                ReplaceValue = SessionHelper.GetSessionValue(SELDEVEX.SessionHelper.SessionVariable.StaffID),
                DataType = System.Data.SqlDbType.Int
            });

            bool IsValidVA = LicenceKey.IsValid(LicenceKey.LicenceType.VA);
            bool IsValidEM = LicenceKey.IsValid(LicenceKey.LicenceType.EM);

            // LEN > 0 drops blank values and GROUP BY makes each value appear once. This part has
            // no ORDER BY of its own; with both licences, the ORDER BY at the end of the EM part
            // applies to the whole UNION.
            if (IsValidVA)
            {
                gridClassSelection.SQLQueryLoad = "SELECT " + CollegeStructureHelper.CollegeStructureColumnName() + " FROM EstActVA E WHERE {0} E.AcademicYearID = @AcademicYearCode AND LEN(" + CollegeStructureHelper.CollegeStructureColumnName() + ") > 0 GROUP BY " + CollegeStructureHelper.CollegeStructureColumnName();
            }

            if (IsValidVA && IsValidEM)
            {
                // UNION rather than UNION ALL, so a structure found in both tables is listed once.
                gridClassSelection.SQLQueryLoad += " UNION ";
            }

            if (IsValidEM)
            {
                gridClassSelection.SQLQueryLoad += "SELECT " + CollegeStructureHelper.CollegeStructureColumnName() + " FROM EngMat_Enrolment_InYear E WHERE {0} E.AcademicYearID = @AcademicYearCode  AND LEN(" + CollegeStructureHelper.CollegeStructureColumnName() + ") > 0 GROUP BY " + CollegeStructureHelper.CollegeStructureColumnName() + " ORDER BY " + CollegeStructureHelper.CollegeStructureColumnName() + "";
            }

            if (GridCollegeStructureSelectionTab == GridCollegeStructureSelectionType.MyCollegeStructure)
            {
                gridClassSelection.MethodLoad = "GridCollegeStructureSelection_MyCollegeStructure";
                // string.Format fills every {0}, so both parts get the same clause. The text
                // becomes "WHERE E.<column> IN (SELECT CollegeStructure FROM
                // dbo.Staff_MyCollegeStructure(@StaffID, @AcademicYearCode)) AND E.AcademicYearID
                // = ...", with the trailing AND joining the year condition.
                gridClassSelection.SQLQueryLoad = string.Format(gridClassSelection.SQLQueryLoad, "E." + CollegeStructureHelper.CollegeStructureColumnName() + " IN (SELECT CollegeStructure" + (" FROM dbo.Staff_MyCollegeStructure(@StaffID, @AcademicYearCode)) AND "));

            }
            else if (GridCollegeStructureSelectionTab == GridCollegeStructureSelectionType.AllCollegeStructure)
            {
                gridClassSelection.MethodLoad = "GridCollegeStructureSelection_AllCollegeStructure";
                // An empty fill leaves "WHERE  E.AcademicYearID = @AcademicYearCode", so all
                // structures for the year are listed.
                gridClassSelection.SQLQueryLoad = string.Format(gridClassSelection.SQLQueryLoad, string.Empty);
            }
            gridClassSelection.SQLQueryParameters = parameters;
            gridClassSelection.GridColumns = columns;
            gridClassSelection.GridButtons = gridButtons;
            // Columns, buttons and parameters are all assigned before InitialiseGrid, which is
            // given EstActVAView, the same name set as DataListName.
            gridClassSelection.InitialiseGrid<EstActVAView>();
            return gridClassSelection;
        }

        #endregion
    }
}
