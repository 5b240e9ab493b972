/*
 * Holds one course's validation settings. There are two flag groups, one for units and one for
 * assessments, and each chooses grade and checkbox checks. It also holds an autocomplete mode and
 * a comma-separated list of values. The computed properties OR those flags together across both
 * groups.
 */
using TC.DAL.DataMGT.DTO;

namespace TC.DAL.DataMGT
{

    /// <summary>
    /// One set of switches, used once for units and once for assessments.
    /// </summary>
    public class DynamicValidationGroup
    {

        public bool ValidateGrades { get; set; }
        public bool ValidateCheckbox { get; set; }
    }

    public class DynamicCriteria
    {
        public enum AutoCompleteTypes {
            None,
            PMD,
            AtoD,
            PassOnly
        }

        /// <summary>
        /// Grade lists are comma-separated, and the None list is empty; nothing in this class keeps
        /// AutoCompleteCriteria in step with AutoCompleteType.
        /// </summary>
        public const string AutoCompleteCriteria_None  = "";
        public const string AutoCompleteCriteria_PMD  = "P,M,D";
        public const string AutoCompleteCriteria_AtoD  = "A*,A,B,C,D";
        public const string AutoCompleteCriteria_PassOnly = "*";

        public int CourseID { get; set; }

        /// <summary>
        /// Both groups must be assigned before any Is* property is read, because those getters
        /// dereference them and throw NullReferenceException on null.
        /// </summary>
        public DynamicValidationGroup Unit { get; set; }
        public DynamicValidationGroup Assessment { get; set; }

        public AutoCompleteTypes AutoCompleteType { get; set; }
        public string AutoCompleteCriteria { get; set; }

        /// <summary>
        /// Example: with only Unit.ValidateGrades set, IsEnabled, IsGradeEnabled and IsUnitEnabled
        /// are true, while IsCompleteEnabled and IsAssessmentEnabled are false.
        /// </summary>
        public bool IsEnabled
        {
            get
            {
                return Unit.ValidateGrades || Unit.ValidateCheckbox || Assessment.ValidateGrades || Assessment.ValidateCheckbox;
            }
        }

        public bool IsGradeEnabled
        {
            get
            {
                return Unit.ValidateGrades || Assessment.ValidateGrades;
            }
        }

        public bool IsCompleteEnabled
        {
            get
            {
                return Unit.ValidateCheckbox || Assessment.ValidateCheckbox;
            }
        }

        public bool IsUnitEnabled
        {
            get
            {
                return Unit.ValidateGrades || Unit.ValidateCheckbox;
            }
        }

        public bool IsAssessmentEnabled
        {
            get
            {
                return Assessment.ValidateGrades || Assessment.ValidateCheckbox;
            }
        }




    }

}
