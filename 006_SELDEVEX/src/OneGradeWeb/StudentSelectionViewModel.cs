/*
 * Builds the student search grid. CreateGridStudentSelection defines fixed columns, adds a detail
 * link only when the user has Edit permission on "Student Detail", and builds the load SQL from
 * licence checks. The VA licence adds a query over EstActVA and Student, the EM licence adds one
 * over EngMat_Enrolment_InYear and EngMatStudent, and UNION joins them when both licences are
 * valid. Each half carries a placeholder in its WHERE clause that the chosen tab fills with a
 * staff filter or with empty text. Initialise always builds the AllStudent variant.
 */
using SELDEVEX;
using System;
using System.Collections.Generic;
using System.Data;
using System.Web;

namespace OneGradeWeb
{
    public class StudentSelectionViewModel
    {
        /// <summary>
        /// The tabs differ only in the WHERE filter and the MethodLoad name. MyStudent filters by
        /// the staff member's teaching groups or college structure, AllStudentInStaffArea by
        /// college structure only, and AllStudent applies no filter.
        /// </summary>
        public enum GridStudentSelectionType { MyStudent, AllStudentInStaffArea, AllStudent}
        public Grid GridStudentSelection { get; set; }
        public PagePanel PagePanel { get; set; }

        public void Initialise()
        {
            this.PagePanel = new PagePanel();

            // The first page load uses AllStudent, so the grid opens with its filter panel open.
            this.GridStudentSelection = StudentSelectionViewModel.CreateGridStudentSelection(GridStudentSelectionType.AllStudent);
        }

        public static Grid CreateGridStudentSelection(GridStudentSelectionType GridStudentSelectionTab)
        {

            //Setup Grid
            //****************
            List<GridColumn> GridColumns = new List<GridColumn>();

            // Each ColumnID matches a column alias in the load queries below; for example,
            // AgeOn31Aug and EthnicityDefinition are produced there.
            GridColumns.Add(new GridColumn() { ColumnID = "StudentRef", ColumnName = "Student Ref", Width = 1 });
            GridColumns.Add(new GridColumn() { ColumnID = "Forenames", ColumnName = "Forenames", Width = 2 });
            GridColumns.Add(new GridColumn() { ColumnID = "Surname", ColumnName = "Surname", Width = 1 });
            GridColumns.Add(new GridColumn() { ColumnID = "DOB", ColumnName = "DOB", Width = 1, Format = "{0:dd/MM/yyyy}" });
            GridColumns.Add(new GridColumn() { ColumnID = "AgeOn31Aug", ColumnName = "Age", Width = 1 });
            GridColumns.Add(new GridColumn() { ColumnID = "EthnicityDefinition", ColumnName = "Ethnicity", Width = 2, HasDropdownFilter = true });
            GridColumns.Add(new GridColumn() { ColumnID = "Gender", ColumnName = "Gender", Width = 1, HasDropdownFilter = true });
            GridColumns.Add(new GridColumn() { ColumnID = "FreeSchoolMeal", ColumnName = "Free School Meal", Width = 1 });
            GridColumns.Add(new GridColumn() { ColumnID = "TutorGroupCode", ColumnName = "Tutor Group Code", Width = 1 });

            //Setup the buttons at the end of the grid if any available
            List<GridButton> GridButtons = new List<GridButton>();
            CacheUserPermission CacheUserPermission = new CacheUserPermission();
            // Without this permission the button list stays empty but is still assigned to the
            // grid.
            if (CacheUserPermission.HasPermission(Permission.PermissionCategory.Page, Permission.PermissionType.Edit, "Student Detail") == true)
            {
                GridButtons.Add(new GridButton()
                {
                    ButtonType = GridButton.buttonType.Link,
                    CommandName = "Link",
                    ButtonClass = "glyphicon-option-horizontal",
                    URL = "Search/StudentDetail"
                });
            }

            Grid GridStudentSelection = new Grid();
            GridStudentSelection.HasAddNewButton = false;
            GridStudentSelection.HasFilter = true;
            // The filter panel starts open only on the AllStudent tab.
            GridStudentSelection.HasFilterOpen =  GridStudentSelectionTab == GridStudentSelectionType.AllStudent;
            GridStudentSelection.HasPager = true;
            GridStudentSelection.HasExportPDFButton = true;
            GridStudentSelection.HasExportExcelButton = true;
            GridStudentSelection.IsEditable = false;
            GridStudentSelection.HasScrollHeader = true;
            GridStudentSelection.GridButtonWidth = "1";
            GridStudentSelection.Title = "Students";
            GridStudentSelection.ID = "GridStudent";
            GridStudentSelection.DataListName = "StudentView";
            GridStudentSelection.PrimaryKeyColumn = "StudentRef";
            GridStudentSelection.MethodController = "Search";

            List<QueryParameter> SQLQueryParameters = new List<QueryParameter>();

            // These tags are passed to the grid as @AcademicYearCode and @StaffID, the names used
            // in the SQL and the staff functions.
            SQLQueryParameters.Add(new QueryParameter() { Tag = "AcademicYearCode", ReplaceValue = URLHelper.GetViewedAcademicYearCode(), DataType = System.Data.SqlDbType.Char });
            SQLQueryParameters.Add(new QueryParameter() { Tag = "StaffID", ReplaceValue = SessionHelper.GetSessionValue(SessionHelper.SessionVariable.StaffID), DataType = System.Data.SqlDbType.Int });

            bool QualityApproved = LicenceKey.IsValid(LicenceKey.LicenceType.VA);
            bool EnglishMath = LicenceKey.IsValid(LicenceKey.LicenceType.EM);

            if (QualityApproved == true)
            {
                // Age is computed at 31 August of the row's academic year by appending '0831' to
                // the four-character year number and casting the result to DateTime. The {0}
                // placeholder comes before the year test, so any filter put there must end in "AND
                // ".
                GridStudentSelection.SQLQueryLoad = "SELECT DISTINCT S.ID, S.AcademicYearID, S.StudentRef, S.Surname, S.Forenames, S.DOB, S.EthnicityID, ET.Code AS EthnicityCode, ET.Definition AS EthnicityDefinition, S.Gender, S.TutorGroupCode, S.UserDefinedString1, S.UserDefinedString2, S.UserDefinedNumber, S.UserDefinedDate, S.UserDefinedString3, S.UserDefinedString4, S.LLDDandHealthProblemID, L.Code AS LLDDandHealthProblemCode, L.Definition AS LLDDandHealthProblemDefinition, S.FreeSchoolMeal, S.UserDefinedString5, S.UserDefinedString6, S.UserDefinedString7, S.UserDefinedString8, S.UserDefinedNumber2, dbo.GetAgeOnDate(CAST(CAST(A.AcademicYearNo AS VARCHAR(4)) + '0831' AS DateTime),S.DOB) AS AgeOn31Aug FROM EstActVA E INNER JOIN Student S ON E.StudentRef = S.StudentRef AND E.AcademicYearID = S.AcademicYearID LEFT JOIN Ethnicity ET ON S.EthnicityID = ET.ID LEFT JOIN LLDDandHealthProblem L ON S.LLDDandHealthProblemID = L.ID LEFT JOIN AcademicYear A ON S.AcademicYearID = A.AcademicYearID WHERE {0} S.AcademicYearID = @AcademicYearCode ";
            }
            // UNION is only valid because both selects list the same columns in the same order. It
            // also removes students that appear identically in both sources.
            if ((QualityApproved == true) && (EnglishMath == true))
            {
                GridStudentSelection.SQLQueryLoad += "UNION ";
            }
            if (EnglishMath == true)
            {
                // This half uses {1}. When only the EM licence is valid, the text contains only
                // {1}, and String.Format with two arguments fills it with the second one, the
                // English/Maths filter.
                GridStudentSelection.SQLQueryLoad += "SELECT DISTINCT S.ID, S.AcademicYearID, S.StudentRef, S.Surname, S.Forenames, S.DOB, S.EthnicityID, ET.Code AS EthnicityCode, ET.Definition AS EthnicityDefinition, S.Gender, S.TutorGroupCode, S.UserDefinedString1, S.UserDefinedString2, S.UserDefinedNumber, S.UserDefinedDate, S.UserDefinedString3, S.UserDefinedString4, S.LLDDandHealthProblemID, L.Code AS LLDDandHealthProblemCode, L.Definition AS LLDDandHealthProblemDefinition, S.FreeSchoolMeal, S.UserDefinedString5, S.UserDefinedString6, S.UserDefinedString7, S.UserDefinedString8, S.UserDefinedNumber2, dbo.GetAgeOnDate(CAST(CAST(A.AcademicYearNo AS VARCHAR(4)) + '0831' AS DateTime),S.DOB) AS AgeOn31Aug FROM EngMat_Enrolment_InYear E INNER JOIN EngMatStudent S ON E.StudentRef = S.StudentRef AND E.AcademicYearID = S.AcademicYearID LEFT JOIN Ethnicity ET ON S.EthnicityID = ET.ID LEFT JOIN LLDDandHealthProblem L ON S.LLDDandHealthProblemID = L.ID LEFT JOIN AcademicYear A ON S.AcademicYearID = A.AcademicYearID WHERE {1} S.AcademicYearID = @AcademicYearCode";
            }
           
                             
            if (GridStudentSelectionTab == GridStudentSelectionType.MyStudent)
            {
                GridStudentSelection.MethodLoad = "GridStudentSelection_MyStudent";
                // The first filter uses the Staff_MyTeachingGroup function and the second uses
                // Staff_MyEngMatTeachingGroup. Both also accept students whose college-structure
                // column, named by CollegeStructureHelper and concatenated into the SQL text, is
                // one of the staff member's structures.
                GridStudentSelection.SQLQueryLoad = String.Format(GridStudentSelection.SQLQueryLoad, "(E.TeachingGroupCode IN (SELECT TeachingGroupCode FROM dbo.Staff_MyTeachingGroup(@StaffID, @AcademicYearCode)) OR E." + CollegeStructureHelper.CollegeStructureColumnName() + " IN (SELECT CollegeStructure FROM dbo.Staff_MyCollegeStructure(@StaffID, @AcademicYearCode))) AND ", "(E.TeachingGroupCode IN (SELECT TeachingGroupCode FROM dbo.Staff_MyEngMatTeachingGroup(@StaffID, @AcademicYearCode)) OR E." + CollegeStructureHelper.CollegeStructureColumnName() + " IN(SELECT CollegeStructure FROM dbo.Staff_MyCollegeStructure(@StaffID, @AcademicYearCode))) AND ");
            }
            // This tab limits each half to the staff member's college structure area.
            if (GridStudentSelectionTab == GridStudentSelectionType.AllStudentInStaffArea)
            {
                GridStudentSelection.MethodLoad = "GridStudentSelection_AllStudentInStaffArea";
                GridStudentSelection.SQLQueryLoad = String.Format(GridStudentSelection.SQLQueryLoad, "E." + CollegeStructureHelper.CollegeStructureColumnName() + " IN (SELECT CollegeStructure FROM dbo.Staff_MyCollegeStructure(@StaffID, @AcademicYearCode)) AND ", "E." + CollegeStructureHelper.CollegeStructureColumnName() + " IN (SELECT CollegeStructure FROM dbo.Staff_MyCollegeStructure(@StaffID, @AcademicYearCode)) AND ");
            }
            if (GridStudentSelectionTab == GridStudentSelectionType.AllStudent)
            {
                GridStudentSelection.MethodLoad = "GridStudentSelection_AllStudent";
                // Passing empty strings removes both placeholders, leaving only the academic year
                // condition.
                GridStudentSelection.SQLQueryLoad = String.Format(GridStudentSelection.SQLQueryLoad, String.Empty, String.Empty);
            }
            
            // Both parameters are supplied for every tab, even though the AllStudent SQL does not
            // reference @StaffID.
            GridStudentSelection.SQLQueryParameters = SQLQueryParameters;
            
            GridStudentSelection.GridColumns = GridColumns;
            GridStudentSelection.GridButtons = GridButtons;
            // InitialiseGrid is called last, after the columns, buttons, SQL and parameters have
            // all been assigned.
            GridStudentSelection.InitialiseGrid<StudentView>();

            return GridStudentSelection;
        }
    }
}
