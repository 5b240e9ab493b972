/*
 * Holds one flat record of identifiers, text, dates and decimal scores for display, with no logic
 * of its own beyond two overrides of the base view. Every value comes in and goes out through
 * auto-property setters and getters, so the code that fills an instance decides each value and any
 * agreement between related fields. Data annotation attributes on some properties set length caps
 * and required values that a DataAnnotations validator enforces; nothing in the class runs that
 * check itself. The two overrides tell the base view that this record has no created or
 * last-modified columns.
 */
using System;
using System.ComponentModel.DataAnnotations;
using System.Web;

namespace OneGradeWeb
{
    /// <summary>
    /// Because every member is an auto-property, a new instance holds null in each string and
    /// nullable member, 0 in each int and decimal, and false in the bool until its filler sets
    /// them.
    /// </summary>
    public class EstActVAView : SELDEVEX.baseView
    {
        /// <summary>
        /// Required on a non-nullable int can never fail, since the value is never null; an unset
        /// ID of 0 passes validation.
        /// </summary>
        [Required]
        public int ID { get; set; }
        /// <summary>
        /// Required rejects null, "" and whitespace-only text such as "   ", and StringLength(5)
        /// rejects six or more characters, so "ABCDEF" fails while "ABCDE" passes.
        /// </summary>
        [StringLength(5), Required]
        public string AcademicYearID { get; set; }
        /// <summary>
        /// The same two rules apply here with a 20-character cap, so a 21-character reference fails
        /// validation.
        /// </summary>
        [StringLength(20), Required]
        public string StudentRef { get; set; }
        /// <summary>
        /// StringLength without Required accepts null and the empty string; only text longer than
        /// 100 characters fails.
        /// </summary>
        [StringLength(100)]
        public string Surname { get; set; }
        [StringLength(100)]
        public string Forenames { get; set; }
        /// <summary>
        /// Required with an 8-character cap: null, blank or 9-character values fail validation.
        /// </summary>
        [StringLength(8), Required]
        public string LearningAimRef { get; set; }
        [StringLength(255)]
        public string LearningAimTitle { get; set; }
        [StringLength(255)]
        public string QualificationDescription { get; set; }
        [StringLength(20)]
        public string WholeQualID { get; set; }
        /// <summary>
        /// A non-nullable decimal cannot record a missing value, so a Size that was never set reads
        /// as 0.
        /// </summary>
        public decimal Size { get; set; }
        public int? QualificationID { get; set; }
        public int? Duration { get; set; }
        [StringLength(120)]
        public string Cohort { get; set; }
        /// <summary>
        /// Each 2dp property and its unrounded partner further down are separate auto-properties;
        /// nothing here rounds one from the other or keeps them in step.
        /// </summary>
        public decimal QOEPoints_College2dp { get; set; }
        public decimal QOEPoints_GCSE_College2dp { get; set; }
        public decimal QOEPoints_Final2dp { get; set; }
        public decimal QOEPoints_GCSE_Final2dp { get; set; }
        public decimal EstPoints_AcYrMin32dp { get; set; }
        public decimal EstPoints_AcYrMin22dp { get; set; }
        public decimal EstPoints_AcYrMin12dp { get; set; }
        /// <summary>
        /// This rounded value can be null, while its unrounded partner EstPoints_L3VAStu is a plain
        /// decimal, so a missing value can read as null here and as 0 there.
        /// </summary>
        public decimal? EstPoints_L3VAStu2dp { get; set; }
        public decimal ActPoints_L3VAStu2dp { get; set; }
        public decimal? VAScore_L3VAStu2dp { get; set; }
        /// <summary>
        /// Any text up to 50 characters passes, and null is allowed.
        /// </summary>
        [StringLength(50)]
        public string HighlightPurple { get; set; }
        [StringLength(10)]
        public string EstGrade_AcYrMin3 { get; set; }
        [StringLength(10)]
        public string EstGrade_AcYrMin2 { get; set; }
        [StringLength(10)]
        public string EstGrade_AcYrMin1 { get; set; }
        [StringLength(10)]
        public string EstGradeInflated_AcYrMin3 { get; set; }
        [StringLength(10)]
        public string EstGradeInflated_AcYrMin2 { get; set; }
        [StringLength(10)]
        public string EstGradeInflated_AcYrMin1 { get; set; }
        [StringLength(10)]
        public string MostRecentCollegeEstGrade { get; set; }
        [StringLength(10)]
        public string MostRecentCollegeEstGradeInflated { get; set; }
        /// <summary>
        /// Capped at 10 characters; null and empty both pass validation.
        /// </summary>
        [StringLength(10)]
        public string Blank { get; set; }
        [StringLength(10)]
        public string EstGrade_L3VAStu { get; set; }
        [StringLength(10)]
        public string ActGrade_L3VAStu { get; set; }
        /// <summary>
        /// The vs_Orig and vs_Adj scores come in 2dp and unrounded pairs, set independently like
        /// the other pairs.
        /// </summary>
        public decimal VAScore_vs_Orig2dp { get; set; }
        public decimal VAScore_vs_Adj2dp { get; set; }
        [StringLength(50)]
        public string HighlightYellow { get; set; }
        public decimal VAScore_vs_Orig { get; set; }
        public decimal VAScore_vs_Adj { get; set; }
        public decimal EnrolmentGradeVAScore_vs_Orig2dp { get; set; }
        public decimal EnrolmentGradeVAScore_vs_Adj2dp { get; set; }
        public decimal EnrolmentGradeVAScore_vs_Orig { get; set; }
        public decimal EnrolmentGradeVAScore_vs_Adj { get; set; }
        public decimal? VAScore_L3VAStu { get; set; }
        /// <summary>
        /// This value is nullable while its 2dp partner QOEPoints_College2dp is not, so the two can
        /// differ between null and 0.
        /// </summary>
        public decimal? QOEPoints_College { get; set; }
        public decimal QOEPoints_GCSE_College { get; set; }
        public decimal QOEPoints_Final { get; set; }
        public decimal QOEPoints_GCSE_Final { get; set; }
        /// <summary>
        /// The lowercase "m" in this name differs from its siblings; C# member names are
        /// case-sensitive, so any code that names it must use this exact spelling.
        /// </summary>
        public decimal EstPoints_AcYrmin3 { get; set; }
        public decimal EstPoints_AcYrMin2 { get; set; }
        public decimal EstPoints_AcYrMin1 { get; set; }
        public decimal EstPoints_L3VAStu { get; set; }
        public decimal ActPoints_L3VAStu { get; set; }
        /// <summary>
        /// All three dates are nullable, so an unset date stays null rather than falling back to
        /// DateTime.MinValue.
        /// </summary>
        public DateTime? StartDate { get; set; }
        public DateTime? PlannedEndDate { get; set; }
        public DateTime? ActualEndDate { get; set; }
        public int? CompletionID { get; set; }
        [StringLength(20)]
        public string EnrolmentGrade { get; set; }
        public decimal? EnrolmentPoints { get; set; }
        [StringLength(255)]
        public string EnrolmentUserDefinedString1 { get; set; }
        [StringLength(255)]
        public string EnrolmentUserDefinedString2 { get; set; }
        [StringLength(255)]
        public string EnrolmentUserDefinedString3 { get; set; }
        [StringLength(255)]
        public string EnrolmentUserDefinedString4 { get; set; }
        /// <summary>
        /// Stored as text capped at 30 characters, so no numeric check applies; the unusual "USer"
        /// casing must be matched exactly by code that names it.
        /// </summary>
        [StringLength(30)]
        public string EnrolmentUSerDefinedNumber { get; set; }
        public DateTime? EnrolmentUserDefinedDate { get; set; }
        [StringLength(50)]
        public string CourseCode { get; set; }
        [StringLength(150)]
        public string CourseTitle { get; set; }
        public DateTime? DOB { get; set; }
        [StringLength(10)]
        public string EthnicityCode { get; set; }
        [StringLength(100)]
        public string EthnicityDefinition { get; set; }
        [StringLength(120)]
        public string Ethnicity { get; set; }
        /// <summary>
        /// With a one-character cap, any two-character value fails validation.
        /// </summary>
        [StringLength(1)]
        public string Gender { get; set; }
        [StringLength(50)]
        public string TutorGroupCode { get; set; }
        [StringLength(255)]
        public string StudentUserDefinedString1 { get; set; }
        [StringLength(255)]
        public string StudentUserDefinedString2 { get; set; }
        [StringLength(255)]
        public string StudentUserDefinedString3 { get; set; }
        [StringLength(255)]
        public string StudentUserDefinedString4 { get; set; }
        [StringLength(30)]
        public string StudentUserDefinedNumber { get; set; }
        public DateTime? StudentUserDefinedDate { get; set; }
        [StringLength(10)]
        public string LLDDandHealthProblemCode { get; set; }
        [StringLength(100)]
        public string LLDDandHealthProblemDefinition { get; set; }
        [StringLength(120)]
        public string LLDDandHealthProblem { get; set; }
        /// <summary>
        /// Required on a non-nullable bool always passes, because false is a value and not null.
        /// </summary>
        [Required]
        public bool FreeSchoolMeal { get; set; }
        [StringLength(20)]
        public string CompletionDescription { get; set; }
        [StringLength(20)]
        public string Qualification { get; set; }
        [StringLength(120)]
        public string QualificationCodeandName { get; set; }
        [StringLength(170)]
        public string SubjectCodeandName { get; set; }
        /// <summary>
        /// Point1 to Point4 each carry a grade, points and both Orig and Adj comparisons in 2dp and
        /// unrounded form; the Point5 to Point8 sets below carry only the MostRecent comparisons.
        /// </summary>
        [StringLength(20)]
        public string Point1_Grade { get; set; }
        [StringLength(20)]
        public string Point2_Grade { get; set; }
        [StringLength(20)]
        public string Point3_Grade { get; set; }
        [StringLength(20)]
        public string Point4_Grade { get; set; }
        public decimal Point1_Points { get; set; }
        public decimal Point2_Points { get; set; }
        public decimal Point3_Points { get; set; }
        public decimal Point4_Points { get; set; }
        public decimal Point1_vs_Orig2dp { get; set; }
        public decimal Point2_vs_Orig2dp { get; set; }
        public decimal Point3_vs_Orig2dp { get; set; }
        public decimal Point4_vs_Orig2dp { get; set; }
        public decimal Point1_vs_Orig { get; set; }
        public decimal Point2_vs_Orig { get; set; }
        public decimal Point3_vs_Orig { get; set; }
        public decimal Point4_vs_Orig { get; set; }
        public decimal Point1_vs_Adj2dp { get; set; }
        public decimal Point2_vs_Adj2dp { get; set; }
        public decimal Point3_vs_Adj2dp { get; set; }
        public decimal Point4_vs_Adj2dp { get; set; }
        public decimal Point1_vs_Adj { get; set; }
        public decimal Point2_vs_Adj { get; set; }
        public decimal Point3_vs_Adj { get; set; }
        public decimal Point4_vs_Adj { get; set; }
        /// <summary>
        /// Nullable, so an age that was never set stays null instead of reading as 0.
        /// </summary>
        public int? AgeOn31Aug { get; set; }
        [StringLength(255)]
        public string CA_LearningAimTitle { get; set; }
        [StringLength(8)]
        public string CA_LearningAimRef { get; set; }
        [StringLength(3)]
        public string AB { get; set; }
        [StringLength(12)]
        public string DC { get; set; }
        [StringLength(50)]
        public string ABAcronym { get; set; }
        [StringLength(255)]
        public string DCName { get; set; }
        [StringLength(4)]
        public string DCType { get; set; }
        [StringLength(50)]
        public string VA_Type { get; set; }
        [StringLength(50)]
        public string GradeRange { get; set; }
        /// <summary>
        /// Nullable day count; null means no value was supplied, distinct from 0.
        /// </summary>
        public int? WDNumDaysAfterStart { get; set; }
        public decimal EstPoints_AcYr2dp { get; set; }
        public decimal EstPoints_AcYr { get; set; }
        [StringLength(10)]
        public string EstGrade_AcYr { get; set; }
        [StringLength(10)]
        public string EstGradeInflated_AcYr { get; set; }
        /// <summary>
        /// The 2dp score is nullable while VAScore_vs_AcYr is not, so a missing value can show as
        /// null in one and 0 in the other.
        /// </summary>
        public decimal? VAScore_vs_AcYr2dp { get; set; }
        public decimal VAScore_vs_AcYr { get; set; }
        public decimal EnrolmentGradeVAScore_vs_AcYr2dp { get; set; }
        public decimal EnrolmentGradeVAScore_vs_AcYr { get; set; }
        [StringLength(5)]
        public string StudentAcYrID { get; set; }
        /// <summary>
        /// InScope, IsGraded and CollegeMapped are strings capped at three characters rather than
        /// bools, so callers compare their text, and longer values fail validation.
        /// </summary>
        [StringLength(3)]
        public string InScope { get; set; }
        [StringLength(3)]
        public string IsGraded { get; set; }
        /// <summary>
        /// No Required attribute, and as a non-nullable int it reads 0 when unset.
        /// </summary>
        public int EnrolmentID { get; set; }
        [StringLength(3)]
        public string CollegeMapped { get; set; }
        public decimal? MostRecentCollegeEstPoints2dp { get; set; }
        public decimal? MostRecentCollegeEstPoints { get; set; }
        public decimal VAScore_vs_MostRecent2dp { get; set; }
        public decimal VAScore_vs_MostRecent { get; set; }
        /// <summary>
        /// Unlike the vs_Orig and vs_Adj enrolment-grade scores above, the MostRecent pair is
        /// nullable.
        /// </summary>
        public decimal? EnrolmentGradeVAScore_vs_MostRecent2dp { get; set; }
        public decimal? EnrolmentGradeVAScore_vs_MostRecent { get; set; }
        public decimal Point1_vs_MostRecent2dp { get; set; }
        public decimal Point1_vs_MostRecent { get; set; }
        public decimal Point2_vs_MostRecent2dp { get; set; }
        public decimal Point2_vs_MostRecent { get; set; }
        public decimal Point3_vs_MostRecent2dp { get; set; }
        public decimal Point3_vs_MostRecent { get; set; }
        public decimal Point4_vs_MostRecent2dp { get; set; }
        public decimal Point4_vs_MostRecent { get; set; }
        [StringLength(20)]
        public string IYMostRecentGrade { get; set; }
        public decimal? IYMostRecentPoints { get; set; }
        /// <summary>
        /// Within this group the Orig and RecentTarget comparisons are nullable while the Adj pair
        /// is not.
        /// </summary>
        public decimal? IYMostRecent_vs_Orig2dp { get; set; }
        public decimal? IYMostRecent_vs_Orig { get; set; }
        public decimal IYMostRecent_vs_Adj2dp { get; set; }
        public decimal IYMostRecent_vs_Adj { get; set; }
        public decimal? IYMostRecent_vs_RecentTarget2dp { get; set; }
        public decimal? IYMostRecent_vs_RecentTarget { get; set; }
        [StringLength(5)]
        public string IYMostRecentPoint { get; set; }
        [StringLength(20)]
        public string MappingInfo { get; set; }
        public int? CA_QualTypeID { get; set; }
        [StringLength(50)]
        public string CA_QualTypeDescription { get; set; }
        [StringLength(50)]
        public string TeachingGroupCode { get; set; }
        /// <summary>
        /// Unlike TeachingGroupCode, this title has no length cap, so validation accepts any
        /// length.
        /// </summary>
        public string TeachingGroupTitle { get; set; }
        [StringLength(255)]
        public string StudentUserDefinedString5 { get; set; }
        [StringLength(255)]
        public string StudentUserDefinedString6 { get; set; }
        [StringLength(255)]
        public string StudentUserDefinedString7 { get; set; }
        [StringLength(255)]
        public string StudentUserDefinedString8 { get; set; }
        /// <summary>
        /// This second number is a decimal, while StudentUserDefinedNumber above is text, so the
        /// two take different kinds of value.
        /// </summary>
        public decimal StudentUserDefinedNumber2 { get; set; }
        [StringLength(255)]
        public string EnrolmentUserDefinedString5 { get; set; }
        [StringLength(255)]
        public string EnrolmentUserDefinedString6 { get; set; }
        [StringLength(255)]
        public string EnrolmentUserDefinedString7 { get; set; }
        [StringLength(255)]
        public string EnrolmentUserDefinedString8 { get; set; }
        public decimal EnrolmentUserDefinedNumber2 { get; set; }
        [StringLength(255)]
        public string CourseUserDefinedString1 { get; set; }
        [StringLength(255)]
        public string CourseUserDefinedString2 { get; set; }
        [StringLength(255)]
        public string CourseUserDefinedString3 { get; set; }
        [StringLength(255)]
        public string CourseUserDefinedString4 { get; set; }
        [StringLength(20)]
        public string Point5_Grade { get; set; }
        [StringLength(20)]
        public string Point6_Grade { get; set; }
        [StringLength(20)]
        public string Point7_Grade { get; set; }
        [StringLength(20)]
        public string Point8_Grade { get; set; }
        public decimal Point5_Points { get; set; }
        public decimal Point6_Points { get; set; }
        public decimal Point7_Points { get; set; }
        public decimal Point8_Points { get; set; }
        public decimal Point5_vs_MostRecent2dp { get; set; }
        public decimal Point5_vs_MostRecent { get; set; }
        public decimal Point6_vs_MostRecent2dp { get; set; }
        public decimal Point6_vs_MostRecent { get; set; }
        public decimal Point7_vs_MostRecent2dp { get; set; }
        public decimal Point7_vs_MostRecent { get; set; }
        public decimal Point8_vs_MostRecent2dp { get; set; }
        public decimal Point8_vs_MostRecent { get; set; }

        /// <summary>
        /// Returns a constant false, so the base view is told this record has no created columns
        /// whatever the data holds.
        /// </summary>
        public override bool HasCreatedColumns
        {
            get
            {
                return false;
            }
        }

        /// <summary>
        /// Likewise a constant false for last-modified columns; both overrides must change if such
        /// columns are added.
        /// </summary>
        public override bool HasLastModifiedColumns
        {
            get
            {
                return false;
            }
        }

        /// <summary>
        /// None of the properties from here on carry attributes, so validation places no length or
        /// required rule on them.
        /// </summary>
        public string OutcomeDescription { get; set; }
        public string NotionalNVQLevel { get; set; }
        public string Point1_Notes { get; set; }
        public string Point2_Notes { get; set; }
        public string Point3_Notes { get; set; }
        public string Point4_Notes { get; set; }
        public string Point5_Notes { get; set; }
        public string Point6_Notes { get; set; }
        public string Point7_Notes { get; set; }
        public string Point8_Notes { get; set; }
        public string MostRecentNationalDataYear { get; set; }
        public string OfqualGradingScheme { get; set; }
        /// <summary>
        /// These ids are non-nullable ints without Required, so an unset id reads as 0 and still
        /// passes validation.
        /// </summary>
        public int StudentID { get; set; }
        public int CourseID { get; set; }
        public int LearningAimID { get; set; }

        /// <summary>
        /// The _Grid strings sit beside numeric values but are plain text, so they can hold any
        /// format; nothing here keeps them matching their numeric partners.
        /// </summary>
        public string QOEPoints_College2dp_Grid { get; set; }
        public string TargetGrade { get; set; }

        public decimal? PriorAttainment_KS4 { get; set; }
        public string PriorAttainment_KS4_Grid { get; set; }
        public decimal? CappedPoints { get; set; }

        //Start
        public decimal? Progress { get; set; }//Progress+/-
        public decimal? CappedProgress { get; set; }//Progress+/- Capped

        //InYear
        public string MostRecentIYGrade { get; set; }
        public decimal? MostRecentIYPoints { get; set; }

        //End
        public decimal? IYProgressMostRecent { get; set; }

        /// <summary>
        /// PersonalTargetGrade and TargetGrade are separate properties; setting one does not affect
        /// the other.
        /// </summary>
        public string PersonalTargetGrade { get; set; }
        public int? InYearGradeID { get; set; }

        public string TooltipProgressInYear { get; set; }
        public string TooltipProgressFinal { get; set; }

        public string IYMostRecent_vs_RecentTarget2dp_Grid { get; set; }
        public string EnrolmentGradeVAScore_vs_MostRecent2dp_Grid { get; set; }
        public string LearningAimRef_Grid { get; set; }
        public string LearningAimRefType { get; set; }

        /// <summary>
        /// Non-nullable, so it reads as 0 until set.
        /// </summary>
        public int EngMatStudentID { get; set; }

        public decimal? StartPoints { get; set; }
        public decimal? DfE3Yr_Progress { get; set; }

        public string StartPoints_Grid { get; set; }

        /// <summary>
        /// These totals and percentages are each set independently; no member here derives one from
        /// the others.
        /// </summary>
        public decimal? AvgTargetPoints { get; set; }
        public decimal? AvgInYearPoints { get; set; }
        public decimal? InYearPercent { get; set; }
        public decimal? FinalPoints { get; set; }
        public decimal? FinalPercent { get; set; }
        public decimal? InYearFinalDifference { get; set; }

        // allows us to have a popup grid for our student ref.
        public string StudentRef_Grid { get; set; }

        /// <summary>
        /// Unbounded text, unlike the five-character AcademicYearID and StudentAcYrID.
        /// </summary>
        public string CurrentYear { get; set; }

        public decimal? MaximumAvailablePoints { get; set; }
        public decimal? MaxPotentialProgress { get; set; }

        // OG Grades
        public string OGHighestPreviousGCSEGrade { get; set; }
        /// <summary>
        /// The grade, previous grade, points, saved-by and saved-when values are separate
        /// properties, so nothing ties the audit fields to a change of grade.
        /// </summary>
        public string OGHighestPreviousGCSEGradePrevious { get; set; }
        public decimal? OGHighestPreviousGCSEPoints { get; set; }
        public string OGHighestPreviousGCSEGradeSavedBy { get; set; }
        public DateTime? OGHighestPreviousGCSEGradeSavedWhen { get; set; }


        /// <summary>
        /// Nullable, so a missing maximum stays null rather than 0.
        /// </summary>
        public decimal? Enr_MaxPts { get; set; }

        public string StartPointsInfo { get; set; }
        public string StartInfo { get; set; }

        /// <summary>
        /// All counts are nullable ints; null marks an absent count, distinct from 0.
        /// </summary>
        public int? NumCont { get; set; }
        public int? NumComp { get; set; }
        public int? NumWD { get; set; }
        public int? WDNumDays { get; set; }
        public int? NumApproved { get; set; }

        public decimal? EndPoints { get; set; }
        public decimal? IYPointsMostRecent { get; set; }
        public decimal? TargetPoints { get; set; }

        public int EngMatEnrolmentID { get; set; }

        public decimal? QOEPointsGCSEOnly { get; set; }
        public decimal? QOEPointsAll { get; set; }
        /// <summary>
        /// Non-nullable bool with no attribute, so it reads false until set.
        /// </summary>
        public bool QOEAvgUpdated { get; set; }

        /// <summary>
        /// IYPoints and IYProgress run from 1 to 8 in two groups of four; index n in one group is
        /// not linked in code to index n of the other.
        /// </summary>
        public decimal? IYPoints1 { get; set; }
        public decimal? IYPoints2 { get; set; }
        public decimal? IYPoints3 { get; set; }
        public decimal? IYPoints4 { get; set; }

        public decimal? IYProgress1 { get; set; }
        public decimal? IYProgress2 { get; set; }
        public decimal? IYProgress3 { get; set; }
        public decimal? IYProgress4 { get; set; }

        public decimal? IYPoints5 { get; set; }
        public decimal? IYPoints6 { get; set; }
        public decimal? IYPoints7 { get; set; }
        public decimal? IYPoints8 { get; set; }
        public decimal? IYProgress5 { get; set; }
        public decimal? IYProgress6 { get; set; }
        public decimal? IYProgress7 { get; set; }
        public decimal? IYProgress8 { get; set; }

        /// <summary>
        /// Plain text per point, with no cap or check tying it to the matching Point grade.
        /// </summary>
        public string Point1_Grade_Valid { get; set; }
        public string Point2_Grade_Valid { get; set; }
        public string Point3_Grade_Valid { get; set; }
        public string Point4_Grade_Valid { get; set; }
        public string Point5_Grade_Valid { get; set; }
        public string Point6_Grade_Valid { get; set; }
        public string Point7_Grade_Valid { get; set; }
        public string Point8_Grade_Valid { get; set; }

        public string CompletionDescriptionShort { get; set; }

        public string StartQOE_HighestGrade { get; set; }
        public string StartQOE_HighestQualType { get; set; }

        public string LearningAimRefTitle { get; set; }
        public string CompletionStatus { get; set; }

        /// <summary>
        /// In-year grades as text, one per index 1 to 8, set apart from the numeric IYPoints
        /// values.
        /// </summary>
        public string IYGrade1 { get; set; }
        public string IYGrade2 { get; set; }
        public string IYGrade3 { get; set; }
        public string IYGrade4 { get; set; }
        public string IYGrade5 { get; set; }
        public string IYGrade6 { get; set; }
        public string IYGrade7 { get; set; }
        public string IYGrade8 { get; set; }

        /// <summary>
        /// Each effort id has a matching description, but both are set independently, so nothing
        /// here keeps an id and its description consistent.
        /// </summary>
        public int? Point1_EffortID { get; set; }
        public int? Point2_EffortID { get; set; }
        public int? Point3_EffortID { get; set; }
        public int? Point4_EffortID { get; set; }
        public int? Point5_EffortID { get; set; }
        public int? Point6_EffortID { get; set; }
        public int? Point7_EffortID { get; set; }
        public int? Point8_EffortID { get; set; }
        public string Point1_EffortDescription { get; set; }
        public string Point2_EffortDescription { get; set; }
        public string Point3_EffortDescription { get; set; }
        public string Point4_EffortDescription { get; set; }
        public string Point5_EffortDescription { get; set; }
        public string Point6_EffortDescription { get; set; }
        public string Point7_EffortDescription { get; set; }
        public string Point8_EffortDescription { get; set; }
    }
}
