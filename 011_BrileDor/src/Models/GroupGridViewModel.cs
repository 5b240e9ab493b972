/*
 * Builds the rows of a teaching-group grid. CopyDatabaseToViewModel walks a list of
 * TeachingGroupDTO records in order and makes one GroupGridViewModel per record. For each it
 * copies identifiers and text, rewrites the record status, trims the department ID list, chooses a
 * cohort caption and marks whether the logged-on staff member owns the group. The caller's staff
 * ID and admin flag are stamped on every row. ScaffoldColumn(false) keeps the IDs and flags out of
 * generated columns, while Display and Editable set captions and whether a field may be edited.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel.DataAnnotations;
using TC.DAL.DataMGT.DTO;

namespace BrileDor.Models
{
    /// <summary>
    /// Header text for one grid column: the grid, the column, a heading and two title lines.
    /// </summary>
    public  class ColTitles
    {
        public string? GridName { get; set; }
        public string? ColName { get; set; }
        public string? ColHdg { get; set; }
        public string? ColTitle1 { get; set; }
        public string? ColTitle2 { get; set; }
    }

    public class GroupGridViewModel : BaseViewModel
    {
        [ScaffoldColumn(false)]
        public int StaffTeachingGroupID { get; set; }

        [ScaffoldColumn(false)]
        public string? Mode { get; set; }

        [ScaffoldColumn(false)]
        public string? Tab { get; set; }

        [ScaffoldColumn(false)]
        public StudentIndDTO? StudentInd { get; set; }

        [ScaffoldColumn(false)]
        public int GroupID { get; set; }

        [ScaffoldColumn(false)]
        public int GroupOwnerStaffID { get; set; }

        [ScaffoldColumn(false)]
        public bool IsUserAdmin { get; set; }

        [ScaffoldColumn(false)]
        public int StaffID { get; set; }

        [ScaffoldColumn(false)]
        public int CourseID { get; set; }

        [Display(Name = "Owned")]
        [Editable(false)]
        public bool IsGroupOwnedByMe { get; set; }

        [Display(Name = "Group Type")]
        [DataType(DataType.Text)]
        public string? GroupTypeProduct { get; set; }
        public string? GroupTypeForDisplay { get; set; }

        [Display(Name = "Is Group Assigned To Me")]
        [Editable(true)]
        public bool IsGroupAssignedToMe { get; set; }

        [Editable(true)]
        public bool OnlyAdministratorsCreateAdhocGroups { get; set; }

        [Display(Name = "Group Code")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string? GroupCode { get; set; }

        [Display(Name = "Group Title")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string? GroupTitle { get; set; }

        [Display(Name = "Cargo Value")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string? CargoValue { get; set; }

        [Display(Name = "Course Code")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string? CourseCode { get; set; }

        [Display(Name = "Course")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string? CourseCodeTitle { get; set; }

        [Display(Name = "Course Title")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string? CourseTitle { get; set; }

        [Display(Name = "LearningAimRef")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string? LearningAimRef { get; set; }

        [Display(Name = "LearningAimTitle")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string? LearningAimTitle { get; set; }

        [Display(Name = "LearningAimType")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string? LearningAimType { get; set; }

        [Display(Name = "LearningAimBody")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string? LearningAimBody { get; set; }

        [Display(Name = "LearningAimNVQ")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string? LearningAimNVQ { get; set; }

        [Display(Name = "Department Code")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string? DepartmentName { get; set; }

        [Display(Name = "Department IdList")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string? DepartmentIdList { get; set; }

        [Display(Name = "CohortList")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string? CohortList { get; set; }
        public string? CohortListInfo { get; set; }

        [Display(Name = "Student Count")]
        [Editable(false)]
        public int VAStudentCount { get; set; }

        [Display(Name = "StudentCountDisplay")]
        [DataType(DataType.Text)]
        public string? StudentCountDisplay { get; set; }

        [Display(Name = "TotalStudentCount")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string? TotalStudentCount { get; set; }

        [Display(Name = "CountOfContinuer")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string? CountOfContinuer { get; set; }

        [Display(Name = "CountOfComplete")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string? CountOfComplete { get; set; }

        [Display(Name = "CountOfWithdrawn")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string? CountOfWithdrawn { get; set; }

        [Display(Name = "CountOfTransfer")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string? CountOfTransfer { get; set; }

        [Display(Name = "CountOfTempWithdrawn")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string? CountOfTempWithdrawn { get; set; }

        [Display(Name = "Type")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string? RecordStatus { get; set; }

        /// <summary>
        /// Column titles keyed by string; CopyDatabaseToViewModel never sets this, so it stays null
        /// on the rows it builds.
        /// </summary>
        public Dictionary<string, ColTitles>? FieldTitles { get; set; }

        #region Copy Dataabse To Viewmodel
        /// <summary>
        /// Returns a new list with one row per DTO, in the same order, and an empty dtoList gives
        /// an empty list. Each DTO must have non-null RecordStatus, DepartmentIdList and
        /// GroupTypeProduct, because they are trimmed or upper-cased without checks.
        /// </summary>
        public static List<GroupGridViewModel> CopyDatabaseToViewModel(List<TeachingGroupDTO> dtoList,int loggedOnStaffID ,bool isLoggedOnUserAdmin)
        {
            List<GroupGridViewModel> vmList = new List<GroupGridViewModel>();
            foreach (TeachingGroupDTO dto in dtoList)
            {
                GroupGridViewModel gridViewModel = new GroupGridViewModel();

                gridViewModel.GroupTypeProduct = dto.GroupTypeProduct;
                // The comparison ignores case, so "adhoc" or "AdHoc" also becomes "Manual"; every
                // other status passes through unchanged.
                if (dto.RecordStatus.ToUpper() == "ADHOC")
                {
                    gridViewModel.RecordStatus = "Manual";
                }
                else
                {
                    gridViewModel.RecordStatus = dto.RecordStatus;
                }

                gridViewModel.StaffTeachingGroupID = dto.StaffTeachingGroupID;
                gridViewModel.GroupID = dto.GroupID;
                gridViewModel.CourseID = dto.CourseID;
                gridViewModel.CourseCode = dto.CourseCode;
                gridViewModel.CourseTitle = dto.CourseTitle;
                // Joins code and title for a single column, e.g. code "C1" and title "Art" give
                // "C1 (Art)".
                gridViewModel.CourseCodeTitle = dto.CourseCode + " (" + dto.CourseTitle + ")";

                gridViewModel.DepartmentName = dto.DepartmentName;
                // Trims surrounding whitespace, then drops at most one trailing comma: " 3,7, "
                // becomes "3,7", but "3,," becomes "3,".
                string depIdList = dto.DepartmentIdList.Trim();
                if(depIdList.EndsWith(","))
                {
                    depIdList = depIdList.Substring(0, depIdList.Length - 1);
                }
                gridViewModel.DepartmentIdList = depIdList;
                gridViewModel.CohortList = dto.CohortList;
                // Order matters: manual groups get an empty caption before the product is checked,
                // so a manual English group shows no cohort text. The test reads the status after
                // the ADHOC rewrite, so it matches both ADHOC and manual records.
                if (gridViewModel.RecordStatus.ToUpper() == "MANUAL")
                {
                    gridViewModel.CohortListInfo = "";
                }
                else if (gridViewModel.GroupTypeProduct.ToUpper()== "ENGLISH")
                {
                    gridViewModel.CohortListInfo = "‘English’ Cohort";
                }
                else if (gridViewModel.GroupTypeProduct.ToUpper() == "MATHS")
                {
                    gridViewModel.CohortListInfo = "‘Maths’ Cohort";
                }
                else if (String.IsNullOrEmpty(dto.CohortList))
                {
                    gridViewModel.CohortListInfo = "There are no Cohort(s) for this Group";
                }
                else if (gridViewModel.CohortList.Contains(","))
                {
                    gridViewModel.CohortListInfo = "Cohort(s) for this Group: " + gridViewModel.CohortList;
                }
                else
                {
                    gridViewModel.CohortListInfo = "‘" + gridViewModel.CohortList + "’ Cohort";
                }
                // The total is kept as text for display; VAStudentCount stays numeric and
                // StudentCountDisplay repeats it as text.
                gridViewModel.TotalStudentCount = dto.TotalStudentCount.ToString();
                gridViewModel.VAStudentCount = dto.VAStudentCount;
                gridViewModel.StudentCountDisplay = dto.VAStudentCount.ToString();

                gridViewModel.IsUserAdmin = isLoggedOnUserAdmin;
                // Reset to false on every row and set only by the owner match below.
                gridViewModel.IsGroupOwnedByMe = false;
                gridViewModel.GroupOwnerStaffID = dto.GroupOwnerStaffID;

                // An owner ID of -1 or below never counts as owned, even when loggedOnStaffID is
                // also -1; otherwise the two IDs must be equal.
                if (gridViewModel.GroupOwnerStaffID > -1 && gridViewModel.GroupOwnerStaffID == loggedOnStaffID)
                {
                    gridViewModel.IsGroupOwnedByMe = true;
                }
                gridViewModel.GroupCode = dto.GroupCode;
                gridViewModel.GroupTitle = dto.GroupTitle;
                vmList.Add(gridViewModel);
            }
            return vmList;
        }
        #endregion

    }
}
