/*
 * Supports assigning staff to a teaching group. StaffViewModel describes one staff member and
 * derives an owner-marked label. StaffAllocationViewModel carries the group, the logged-on staff
 * member, a success flag, the candidate staff list and the IDs of staff already assigned.
 */
using System.Collections.Generic;
using System.ComponentModel.DataAnnotations;

namespace BrileDor.Models
{
    public  class StaffViewModel
    {
        public int CustomerID { get; set; }
        public string? CompanyName { get; set; }
        public string? ContactName { get; set; }
        public string? Username { get; set; }
        public string? StaffID { get; set; }
        public string? StaffCode { get; set; }
        public string? Forenames { get; set; }
        public string? Surname { get; set; }
        public string? Fullname { get; set; }
        public string? FullnameCode { get; set; }
        public string? FullnameOrCode { get; set; }
        public string? StaffEmail { get; set; }
        public string? StaffType{ get; set; }
        public bool FAO_Note_OptIn { get; set; }
        public bool IsGroupOwner = false;
        public bool DisallowStaffRemoval = false;
        /// <summary>
        /// Appends " - owner" to FullnameCode only for group owners whose StaffID is not the string
        /// "-1", e.g. an owner with FullnameCode "X" gives "X - owner". Every other case returns
        /// FullnameCode unchanged, null included.
        /// </summary>
        public string? FullnameCodeOwner
        {
            get
            {
               string?  _fnco = "";
                if (StaffID == "-1")
                {
                    _fnco = FullnameCode;
                }
                else if (IsGroupOwner)
                {
                    _fnco = FullnameCode + " - owner";
                }
                else
                {
                    _fnco = FullnameCode;
                }
                return _fnco;
            }

        }
    }

    public class StaffAllocationViewModel
    {
        public int GroupID;
        public string? GroupCode;
        public int staffTeachingGroupID;
        public string? TypeOfData;
        public int loggedOnStaffID;
        public bool isLoggedOnStaffAssigned;
        public bool IsSuccess;
        /// <summary>
        /// Both lists start empty, so they can be filled or checked without a null test.
        /// </summary>
        public List<StaffViewModel> staffList = new List<StaffViewModel>();
        public List<int> staffAssigned = new List<int>();

    }
}
