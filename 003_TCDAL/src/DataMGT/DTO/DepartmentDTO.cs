/*
 * Holds a department's name and record status, whether it is assigned to staff and its group
 * count, with a list wrapper.
 */
using System.Collections.Generic;

namespace TC.DAL.DataMGT.DTO
{
    public class DepartmentDTO : BaseDTO
    {
        public int ID;
        public string DepartmentName;
        public string RecordStatus;
        public bool IsAssignedToStaff;
        public int GroupCount;
    }

    public class DepartmentListDTO : BaseDTO
    {
        public List<DepartmentDTO> DTOlist = new List<DepartmentDTO>();
    }
}
