/*
 * Holds one student's record for an academic year as a view shape derived from baseView.
 * Data-annotation attributes mark the required members and the maximum string lengths, so
 * validation or mapping that reads them can enforce these limits. Both HasCreatedColumns and
 * HasLastModifiedColumns are overridden to return false. UserName is the only member with no
 * attributes at all.
 */
using System;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;
using SELDEVEX;

namespace CollegeLive {
    public class vStudentView : baseView {

        /// <summary>
        /// Required on a non-nullable int always passes, because the value can never be null; an
        /// unset ID is simply 0.
        /// </summary>
        [Required]
        public int StudentID { get; set; }

        [Required]
        public int AcademicYearID { get; set; }

        [StringLength(5)]
        [Required]
        public string AcademicYearCode { get; set; }

        [StringLength(12)]
        [Required]
        public string Title { get; set; }

        [StringLength(100)]
        [Required]
        public string Forenames { get; set; }

        [StringLength(100)]
        [Required]
        public string Surname { get; set; }

        /// <summary>
        /// 201 leaves room for a 100-character Forenames, one separating character and a
        /// 100-character Surname.
        /// </summary>
        [StringLength(201)]
        [Required]
        public string StudentFullName { get; set; }

        [StringLength(201)]
        [Required]
        public string StudentName { get; set; }

        [StringLength(12)]
        [Required]
        public string StudentRef { get; set; }

        [StringLength(100)]
        public string EmailAddress { get; set; }

        /// <summary>
        /// Nullable, so a missing date of birth is stored as null rather than a default date.
        /// </summary>
        public Nullable<System.DateTime> DateOfBirth { get; set; }

        /// <summary>
        /// Limited to a single character, so only a one-letter code fits.
        /// </summary>
        [StringLength(1)]
        public string Gender { get; set; }

        [StringLength(500)]
        public string ILPURL { get; set; }

        [StringLength(500)]
        public string ALSURL { get; set; }

        [Required]
        public bool StudentEnabled { get; set; }

        [StringLength(100)]
        public string Ethnicity { get; set; }

        [StringLength(100)]
        public string LearningDifficulty { get; set; }

        [StringLength(20)]
        public string GCSEMathsGrade { get; set; }

        [StringLength(20)]
        public string GCSEEnglishGrade { get; set; }

        [StringLength(20)]
        public string InitialAssessmentMathsGrade { get; set; }

        [StringLength(20)]
        public string InitialAssessmentEnglishGrade { get; set; }

        [StringLength(255)]
        public string UserDefined1 { get; set; }

        [StringLength(255)]
        public string UserDefined2 { get; set; }

        [StringLength(255)]
        public string UserDefined3 { get; set; }

        [StringLength(255)]
        public string UserDefined4 { get; set; }

        [StringLength(50)]
        public string PhotoBorderColour { get; set; }



        /// <summary>
        /// This view reports that it has no created-audit columns.
        /// </summary>
        public override bool HasCreatedColumns
        {
            get { return false; }
        }


        /// <summary>
        /// It likewise reports no last-modified columns.
        /// </summary>
        public override bool HasLastModifiedColumns
        {
            get { return false; }
        
        }

        /// <summary>
        /// With no attributes, this value is neither required nor length-limited by validation.
        /// </summary>
        public string UserName { get; set; }

    }

}
