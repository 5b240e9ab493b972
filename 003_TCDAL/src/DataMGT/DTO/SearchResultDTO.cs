/*
 * Holds one search hit: its id, the matched value, a category, a type code and three extra
 * free-text fields.
 */
namespace TC.DAL.DataMGT.DTO
{
    public class SearchResultDTO : BaseDTO
    {
        public int ID;
        public string SearchValue;
        public string SearchCategory;
        public string SearchTypeCode;

        public string AddInfo1;
        public string AddInfo2;
        public string AddInfo3;
    }
}
