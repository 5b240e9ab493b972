/*
 * Holds one student's record for an academic year: name parts, date of birth, ethnicity and
 * LLDD-and-health-problem lookups (each an optional ID plus code and definition), gender, tutor
 * group, free school meal flag and eight user-defined strings plus numeric and date slots. Only
 * AcademicYearID and StudentRef are required strings. Both column flags are overridden to false.
 */
namespace OneGradeWeb
{
    using System;
    using System.ComponentModel.DataAnnotations;

    public class StudentView : SELDEVEX.baseView
    {
        /// <summary>
        /// Required on an int always passes, so an unset ID of 0 is not caught here.
        /// </summary>
        [Required()]
        public int ID { get; set; }
        [StringLength(5), Required()]
        public string AcademicYearID { get; set; }
        [StringLength(20), Required()]
        public string StudentRef { get; set; }
        [StringLength(100)]
        public string Surname { get; set; }
        [StringLength(100)]
        public string Forenames { get; set; }
        /// <summary>
        /// Nullable, so students without a recorded date of birth are allowed.
        /// </summary>
        public DateTime? DOB { get; set; }
        public int? EthnicityID { get; set; }
        [StringLength(10)]
        public string EthnicityCode { get; set; }
        [StringLength(100)]
        public string EthnicityDefinition { get; set; }
        [StringLength(1)]
        public string Gender { get; set; }
        [StringLength(50)]
        public string TutorGroupCode { get; set; }
        [StringLength(255)]
        public string UserDefinedString1 { get; set; }
        [StringLength(255)]
        public string UserDefinedString2 { get; set; }
        public decimal? UserDefinedNumber { get; set; }
        public DateTime? UserDefinedDate { get; set; }
        [StringLength(255)]
        public string UserDefinedString3 { get; set; }
        [StringLength(255)]
        public string UserDefinedString4 { get; set; }
        public int? LLDDandHealthProblemID { get; set; }
        [StringLength(10)]
        public string LLDDandHealthProblemCode { get; set; }
        [StringLength(100)]
        public string LLDDandHealthProblemDefinition { get; set; }
        /// <summary>
        /// A non-nullable bool defaults to false, so a student with no value set reads as not
        /// having free school meals.
        /// </summary>
        [Required()]
        public bool FreeSchoolMeal { get; set; }
        [StringLength(255)]
        public string UserDefinedString5 { get; set; }
        [StringLength(255)]
        public string UserDefinedString6 { get; set; }
        [StringLength(255)]
        public string UserDefinedString7 { get; set; }
        [StringLength(255)]
        public string UserDefinedString8 { get; set; }
        /// <summary>
        /// UserDefinedNumber2 is a nullable decimal here, while EngMat_Maths_InYearView declares
        /// StudentUserDefinedNumber2 as a string.
        /// </summary>
        public decimal? UserDefinedNumber2 { get; set; }
        public override bool HasCreatedColumns
        {
            get
            {
                return false;
            }
        }
        public override bool HasLastModifiedColumns
        {
            get
            {
                return false;
            }
        }
        /// <summary>
        /// These two properties carry no attributes and sit after the overrides; no length or
        /// required check covers them.
        /// </summary>
        public string StudentName { get; set; }
        public int? AgeOn31Aug { get; set; }
    }
}
