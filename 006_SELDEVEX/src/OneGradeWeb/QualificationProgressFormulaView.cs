/*
 * Holds in-year and final progress formula text for a combination of VA_Type, Cohort,
 * QualificationType and TargetBasedOn. None of the six strings has attributes, so any value, null
 * included, passes validation.
 */
namespace OneGradeWeb
{
    using System.ComponentModel.DataAnnotations;

    public class QualificationProgressFormulaView : SELDEVEX.baseView
    {
        public string VA_Type { get; set; }
        public string Cohort { get; set; }
        public string QualificationType { get; set; }
        public string TargetBasedOn { get; set; }
        public string InYearProgressFormula { get; set; }
        public string FinalProgressFormula { get; set; }
    }
}
