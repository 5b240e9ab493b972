/*
 * Holds one learning aim as public fields: an ID preset to -1 and text values preset to empty
 * strings, so none starts null.
 */
namespace BrileDor.Models
{
    public  class LearnAimViewModel
    {
        public int ID = -1;
        public string Key = "";
        public string LearnRef = "";
        public string LearnTitle = "";
        public string CohortName = "";
        public string GLH = "";
        public string Size = "";
        public string SizeEquivalence = "";
        public string NotionalNVQLevel = "";
        public string AwardBodyCode = "";
    }
}
