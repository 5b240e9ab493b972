/*
 * Holds one category row as public fields: its ID, category text and description, a heading
 * colour, a sort position, an active flag, and separate flexible and fixed page counts.
 */
namespace TC.DAL.DataMGT.DTO
{
    //==========================================================
    public class ILPMaintCategoryDTO
    {
        public int ID;
        public string Category;
        public string Description;
        public string HeadingColour;
        public int OrderBy;
        public bool IsActive;
        public int FlexiblePageCount;
        public int FixedPageCount;

        //=====================================================================================
        public ILPMaintCategoryDTO()
        {
        }
    }
}
