
/*
 * Holds, for a selected year, two counts: items with questions and items without questions.
 */
namespace TC.DAL.DataMGT.DTO
{
    public class SkillsCourseQuestionsCountDTO : BaseDTO
    {
        public string SelectedYear;
        public int NumberWithQuestions;
        public int NumberWithoutQuestions;
    }
}
