
/*
 * Holds one field in a category with system and override names and abbreviations, and for each of
 * unit, assessment and criteria whether it is used and visible by default; a list wrapper gathers
 * fields.
 */
namespace TC.DAL.DataMGT.DTO
{
    using System.Collections.Generic;

    public class MarkbookMaintElementTypeFieldDTO
    {
        public int      ID;
        public int      CategoryID;
        public string   CategoryName;
        public string   SystemName;
        public string   OverrideName;
        public string   SystemAbbvn;
        public string   OverrideAbbvn;
        public bool     UnitIsUsed;
        public bool     UnitIsVisibleByDefault;
        public bool     AssessmentIsUsed;
        public bool     AssessmentIsVisibleByDefault;
        public bool     CriteriaIsUsed;
        public bool     CriteriaIsVisibleByDefault;
        public int      OrderBy;
    }

    public class MarkBookMaintElementTypeFieldListDTO : BaseDTO
    {
        public List<MarkbookMaintElementTypeFieldDTO> DTOlist = new List<MarkbookMaintElementTypeFieldDTO>();
    }
}
