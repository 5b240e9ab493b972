/*
 * Turns department records from the data layer into rows for a read-only grid. The static
 * CopyDatabaseToViewModel builds one DeptsGridViewModel per record. It copies the name, the
 * assignment flag and the ID, and turns the group count into text for display.
 */
using System.ComponentModel.DataAnnotations;
using System.Web;
using System.Web.Mvc;
using TC.DAL.DataMGT.DTO;

namespace BrileDor.Models
{
    public class DeptsGridViewModel : BaseViewModel
    {
        /// <summary>
        /// Department Id
        /// </summary>
        [ScaffoldColumn(false)]
        public int DepartmentID { get; set; }

        /// <summary>
        /// Department Name
        /// </summary>
        [Display(Name = "Department Name")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string DepartmentName { get; set; }

        /// <summary>
        /// Group Count
        /// </summary>
        [Display(Name = "Group Count")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string GroupCount { get; set; }

        /// <summary>
        /// Is Assigned To Currently Logged On User
        /// </summary>
        [Display(Name = "Is Dept Assigned To Me")]
        [Editable(false)]
        public bool IsDeptAssignedToMe { get; set; }

        /// <summary>
        /// Copy departments to view models
        /// </summary>
        /// <param name="dtoList">Dto List</param>
        /// <returns></returns>
        public static System.Collections.Generic.List<DeptsGridViewModel> CopyDatabaseToViewModel
            (System.Collections.Generic.List<DepartmentDTO> dtoList, int loggedOnStaffID)
        {
            System.Collections.Generic.List<DeptsGridViewModel> vmList = new
                System.Collections.Generic.List<DeptsGridViewModel>();

            // Rows come out in the same order as dtoList, one per entry. An empty list gives an
            // empty result, and a null list throws as soon as the loop starts.
            foreach (DepartmentDTO dataMGTDept in dtoList)
            {
                DeptsGridViewModel viewModelDept = new DeptsGridViewModel();
                viewModelDept.DepartmentName = dataMGTDept.DepartmentName;
                viewModelDept.IsDeptAssignedToMe = dataMGTDept.IsAssignedToStaff;
                viewModelDept.DepartmentID = dataMGTDept.ID;
                // Kept as text to match the string-typed grid column, so a count of 3 becomes "3".
                viewModelDept.GroupCount = dataMGTDept.GroupCount.ToString();
                vmList.Add(viewModelDept);
            }

            return vmList;
        }
    }
}
