/*
 * Holds one row of a grid that shows how student and enrolment scores changed over a span of
 * weeks, and moves data between that row shape and StudentDTO. Two static loaders turn a list of
 * StudentDTO records into rows. The student loader adds a score-change explanation and picks the
 * type of its category sort keys from a selector, while the enrolment loader always parses
 * categories as decimals and adds per-category info text. CopyViewModelToDTO goes the other way,
 * copying identity, grade and note fields into a new StudentDTO and turning null text into empty
 * strings. Private helpers parse text scores into nullable numbers or fixed-width text, and Left
 * and Right cut strings for that padding. The type keeps no shared state, so every method works
 * only on its arguments.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.ComponentModel.DataAnnotations;
using System.Linq;
using System.Web;
using TC.DAL.DataMGT.DTO;
using TC.DAL.Extensions;

namespace BrileDor.Models
{

    /// <summary>
    /// Flat row model with one public auto-property per grid column, grouped into numbered families
    /// such as Cat1 to Cat20, Flag1 to Flag18, GradeOb1 to GradeOb12 and Notes1 to Notes12 rather
    /// than collections. Each extra column therefore needs its own property and its own lines in
    /// every copy method below. The data-annotation attributes feed MVC metadata:
    /// ScaffoldColumn(false) keeps a property out of scaffolded views, Editable marks whether it
    /// may be edited, and Display or DisplayName supplies the label.
    /// </summary>
    public class StudentDeltaGridViewModel
    {
        #region Student fields
        // Properties / Database FieldNames as per Student Database Table

        [ScaffoldColumn(false)]
        public int ID { get; set; }

        /// <summary>
        /// Both loaders fill this from StudentDTO.EnrolmentID, but CopyViewModelToDTO does not
        /// assign it, so the DTO it returns does not get the enrolment key from the row.
        /// </summary>
        [ScaffoldColumn(false)]
        public int EnrolmentID { get; set; }

        /// <summary>
        /// Tells the two row kinds apart: CopyDatabaseToViewModelDeltaStudents writes "STUDENT" and
        /// CopyDatabaseToViewModelDeltaEnrolments writes "ENROL". Any comparison against it has to
        /// use these exact upper-case strings.
        /// </summary>
        [Display(Name = "StudentRowType")]
        [Editable(false)]
        [DataType(DataType.Text)]
        public string StudentRowType { get; set; }

        /// <summary>
        /// Copied in from the DTO by both loaders and written back by CopyViewModelToDTO, and kept
        /// out of scaffolded views like ID.
        /// </summary>
        [ScaffoldColumn(false)]
        public int GroupID { get; set; }

        /// <summary>
        /// Marked editable, and both loaders fill it from IsWatchListed, yet CopyViewModelToDTO
        /// does not copy it into the DTO, so a change made here does not travel through that
        /// method.
        /// </summary>
        [Display(Name = "Watch List")]
        [Editable(true)]
        public Boolean WatchListed { get; set; }

        [Display(Name = "Dummy")]
        [Editable(false)]
        [DataType(DataType.Text)]
        public string Dummy { get; set; }

        /// <summary>
        /// Display text filled by both loaders straight from StudentDTO.AcademicYear, with no
        /// formatting or checks.
        /// </summary>
        [Display(Name = "Academic Year")]
        [Editable(false)]
        [DataType(DataType.Text)]
        public string AcademicYear { get; set; }

        /// <summary>
        /// Both loaders take the text form of dto.StudentRef through ToString, and
        /// CopyViewModelToDTO copies it back unchanged, so it makes the full round trip.
        /// </summary>
        [Display(Name = "StudentRef")]
        [Editable(false)]
        [DataType(DataType.Text)]
        public string StudentRef { get; set; }

        [Display(Name = "HiddenStudentRef")]
        [Editable(false)]
        [DataType(DataType.Text)]
        public string HiddenStudentRef { get; set; }

        /// <summary>
        /// Surname and Forenames travel both ways: both loaders copy them in from the DTO and
        /// CopyViewModelToDTO writes them back as they are, nulls included.
        /// </summary>
        [Display(Name = "Surname")]
        [Editable(false)]
        [DataType(DataType.Text)]
        public string Surname { get; set; }

        [Display(Name = "Forenames")]
        [Editable(false)]
        [DataType(DataType.Text)]
        public string Forenames { get; set; }

        /// <summary>
        /// Only CopyViewModelToDTO touches Age, copying it into the DTO; neither loader sets it, so
        /// rows built by the loaders carry null here.
        /// </summary>
        [Display(Name = "Age")]
        [Editable(false)]
        [DataType(DataType.Text)]
        public string Age { get; set; }

        /// <summary>
        /// Display text for the date of birth. The student loader sets it to an empty string first
        /// and replaces it with the formatted date only when the DTO has one, while the enrolment
        /// loader leaves it null. It shares the label "DOB" with the nullable DOB property below,
        /// which holds the raw value.
        /// </summary>
        [Display(Name = "DOB")]
        [Editable(false)]
        [DataType(DataType.Text)]
        public string DOBstring { get; set; }

        /// <summary>
        /// Raw date kept next to DOBstring; it stays null when the DTO has no date, and the
        /// enrolment loader never sets it.
        /// </summary>
        [Display(Name = "DOB")]
        [Editable(false)]
        [DataType(DataType.DateTime)]
        public DateTime? DOB { get; set; }

        /// <summary>
        /// Gender and Ethnicity are copied into the DTO by CopyViewModelToDTO, but neither loader
        /// sets them, so loaded rows hold null for both.
        /// </summary>
        [Display(Name = "Gender")]
        [Editable(false)]
        [DataType(DataType.Text)]
        public string Gender { get; set; }

        [Display(Name = "CurrentYear")]
        [Editable(false)]
        [DataType(DataType.Text)]
        public string CurrentYear { get; set; }

        [Display(Name = "Ethnicity")]
        [Editable(false)]
        [DataType(DataType.Text)]
        public string Ethnicity { get; set; }

        /// <summary>
        /// GroupCode and GroupTitle are sent to the DTO by CopyViewModelToDTO; neither loader fills
        /// them, only GroupID.
        /// </summary>
        [Display(Name = "Group Code")]
        [Editable(false)]
        [DataType(DataType.Text)]
        public string GroupCode { get; set; }

        [Display(Name = "Group Title")]
        [Editable(false)]
        [DataType(DataType.Text)]
        public string GroupTitle { get; set; }

        /// <summary>
        /// Only the enrolment loader fills CourseCode and CourseTitle, so student rows leave them
        /// null, and CopyViewModelToDTO copies whatever they hold.
        /// </summary>
        [Display(Name = "Course Code")]
        [Editable(false)]
        [DataType(DataType.Text)]
        public string CourseCode { get; set; }

        [Display(Name = "Course Title")]
        [Editable(false)]
        [DataType(DataType.Text)]
        public string CourseTitle { get; set; }

        /// <summary>
        /// LearningAimRef and LearningAimTitle flow only outward, into the DTO through
        /// CopyViewModelToDTO; neither loader assigns them.
        /// </summary>
        [Display(Name = "LearningAim Ref")]
        [Editable(false)]
        [DataType(DataType.Text)]
        public string LearningAimRef { get; set; }

        [Display(Name = "LearningAim Title")]
        [Editable(false)]
        [DataType(DataType.Text)]
        public string LearningAimTitle { get; set; }

        [Display(Name = "Department Name")]
        [Editable(false)]
        [DataType(DataType.Text)]
        public string DepartmentName { get; set; }

        /// <summary>
        /// Raw score-change text from dto.DeltaOverallScore, shown as it is. OverallScoreForSorting
        /// below holds the same value parsed to decimal, so ordering can be numeric rather than
        /// textual, where "10" would come before "9".
        /// </summary>
        [Display(Name = "Overall Score")]
        [Editable(false)]
        [DataType(DataType.Text)]
        public string OverallScore { get; set; }
        /// <summary>
        /// Null when the score text is null or empty, so a blank score has no sort value instead of
        /// sorting as 0.
        /// </summary>
        public decimal? OverallScoreForSorting { get; set; }
        /// <summary>
        /// Raw text from dto.DeltaOverallScoreTrend, the earlier score that the student loader
        /// subtracts when building ScoreExplanation; its sorting twin follows the same
        /// null-on-empty rule.
        /// </summary>
        public string OverallScoreTrend { get; set; }
        public decimal? OverallScoreTrendForSorting { get; set; }


        /// <summary>
        /// LatestDataDate is a non-nullable DateTime, so a row built by the enrolment loader holds
        /// DateTime.MinValue, and LatestDataWeek holds 0. Only the student loader fills the date,
        /// its formatted text and the week number.
        /// </summary>
        public string LatestDataString { get; set; }
        public DateTime LatestDataDate { get; set; }
        public string OverallDummy  { get; set; }
        public int LatestDataWeek { get; set; }
        /// <summary>
        /// Full sentence describing the overall change with the subtraction spelt out and the
        /// result wrapped in HTML bold tags, so it shows as bold only where the view writes it as
        /// raw HTML.
        /// </summary>
        public string ScoreExplanation { get; set; }
        /// <summary>
        /// Template for per-category explanations. It starts with StartWeek and EndWeek key=value
        /// pairs and keeps bracketed tokens such as [CategoryName] and [TotalCategoryScore] as
        /// literal text; no method in this class replaces them.
        /// </summary>
        public string ScoreCatExplanation { get; set; }


        /// <summary>
        /// Flag1 to Flag12 each come as a pair: the string shows "Yes" or "No" and the matching
        /// FlagNBool keeps the original bool. The loaders set both together, so code that changes
        /// one without the other makes them disagree.
        /// </summary>
        [Display(Name = "Flag1")]
        [Editable(false)]
        [DataType(DataType.Text)]
        public string Flag1 { get; set; }
        [Editable(false)]
        public bool Flag1Bool { get; set; }

        [Display(Name = "Flag2")]
        [Editable(false)]
        [DataType(DataType.Text)]
        public string Flag2 { get; set; }
        public bool Flag2Bool { get; set; }

        [Display(Name = "Flag3")]
        [Editable(false)]
        [DataType(DataType.Text)]
        public string Flag3 { get; set; }
        public bool Flag3Bool { get; set; }

        [Display(Name = "Flag4")]
        [Editable(false)]
        [DataType(DataType.Text)]
        public string Flag4 { get; set; }
        public bool Flag4Bool { get; set; }

        [Display(Name = "Flag5")]
        [Editable(false)]
        [DataType(DataType.Text)]
        public string Flag5 { get; set; }
        public bool Flag5Bool { get; set; }

        [Display(Name = "Flag6")]
        [Editable(false)]
        [DataType(DataType.Text)]
        public string Flag6 { get; set; }
        public bool Flag6Bool { get; set; }

        [Display(Name = "Flag7")]
        [Editable(false)]
        [DataType(DataType.Text)]
        public string Flag7 { get; set; }
        public bool Flag7Bool { get; set; }

        [Display(Name = "Flag8")]
        [Editable(false)]
        [DataType(DataType.Text)]
        public string Flag8 { get; set; }
        public bool Flag8Bool { get; set; }

        [Display(Name = "Flag9")]
        [Editable(false)]
        [DataType(DataType.Text)]
        public string Flag9 { get; set; }
        public bool Flag9Bool { get; set; }

        [Display(Name = "Flag10")]
        [Editable(false)]
        [DataType(DataType.Text)]
        public string Flag10 { get; set; }
        public bool Flag10Bool { get; set; }

        [Display(Name = "Flag11")]
        [Editable(false)]
        [DataType(DataType.Text)]
        public string Flag11 { get; set; }
        public bool Flag11Bool { get; set; }

        [Display(Name = "Flag12")]
        [Editable(false)]
        [DataType(DataType.Text)]
        public string Flag12 { get; set; }
        public bool Flag12Bool { get; set; }

        /// <summary>
        /// Flag13 to Flag18 have no Bool twin and no Yes/No mapping; the loaders copy the DTO's
        /// values straight across.
        /// </summary>
        [Display(Name = "Flag13")]
        [Editable(false)]
        [DataType(DataType.Text)]
        public string Flag13 { get; set; }

        [Display(Name = "Flag14")]
        [Editable(false)]
        [DataType(DataType.Text)]
        public string Flag14 { get; set; }

        [Display(Name = "Flag15")]
        [Editable(false)]
        [DataType(DataType.Text)]
        public string Flag15 { get; set; }

        [Display(Name = "Flag16")]
        [Editable(false)]
        [DataType(DataType.Text)]
        public string Flag16 { get; set; }

        [Display(Name = "Flag17")]
        [Editable(false)]
        [DataType(DataType.Text)]
        public string Flag17 { get; set; }

        [Display(Name = "Flag18")]
        [Editable(false)]
        [DataType(DataType.Text)]
        public string Flag18 { get; set; }

        /// <summary>
        /// Each of the twenty Cat groups holds one category score. CatN is the display text,
        /// CatIntN or CatDecN is the parsed sort key, CatInfoN is extra text set only on enrolment
        /// rows, and CatTrendN is set only on student rows. At most one of the two sort keys is
        /// filled on a row, depending on which loader ran and, for student rows, on radioSelected.
        /// </summary>
        [Display(Name = "Cat1")]
        [Editable(false)]
        [DataType(DataType.Text)]
        public string Cat1 { get; set; }
        /// <summary>
        /// Whole-number sort key, filled only by the student loader when radioSelected is not 2,
        /// and null when the text is empty.
        /// </summary>
        public int? CatInt1 { get; set; }
        /// <summary>
        /// Decimal sort key, filled on every enrolment row and on student rows when radioSelected
        /// is 2, and null when the text is empty.
        /// </summary>
        public decimal? CatDec1 { get; set; }
        /// <summary>
        /// Filled only by the enrolment loader from dto.CatInfo1; student rows leave it null.
        /// </summary>
        public string CatInfo1 { get; set; }
        /// <summary>
        /// Filled only by the student loader from dto.CatTrend1 as raw text; enrolment rows leave
        /// it null.
        /// </summary>
        public string CatTrend1 {get;set;}

        [Display(Name = "Cat2")]
        [Editable(false)]
        [DataType(DataType.Text)]
        public string Cat2 { get; set; }
        public int? CatInt2 { get; set; }
        public decimal? CatDec2 { get; set; }
        public string CatInfo2 { get; set; }
        public string CatTrend2 { get; set; }

        [Display(Name = "Cat3")]
        [Editable(false)]
        [DataType(DataType.Text)]
        public string Cat3 { get; set; }
        public int? CatInt3 { get; set; }
        public decimal? CatDec3 { get; set; }
        public string CatInfo3 { get; set; }
        public string CatTrend3 { get; set; }

        [Display(Name = "Cat4")]
        [Editable(false)]
        [DataType(DataType.Text)]
        public string Cat4 { get; set; }
        public int? CatInt4 { get; set; }
        public decimal? CatDec4 { get; set; }
        public string CatInfo4 { get; set; }
        public string CatTrend4 { get; set; }

        [Display(Name = "Cat5")]
        [Editable(false)]
        [DataType(DataType.Text)]
        public string Cat5 { get; set; }
        public int? CatInt5 { get; set; }
        public decimal? CatDec5 { get; set; }
        public string CatInfo5 { get; set; }
        public string CatTrend5 { get; set; }

        [Display(Name = "Cat6")]
        [Editable(false)]
        [DataType(DataType.Text)]
        public string Cat6 { get; set; }
        public int? CatInt6 { get; set; }
        public decimal? CatDec6 { get; set; }
        public string CatInfo6 { get; set; }
        public string CatTrend6 { get; set; }

        [Display(Name = "Cat7")]
        [Editable(false)]
        [DataType(DataType.Text)]
        public string Cat7 { get; set; }
        public int? CatInt7 { get; set; }
        public decimal? CatDec7 { get; set; }
        public string CatInfo7 { get; set; }
        public string CatTrend7 { get; set; }

        [Display(Name = "Cat8")]
        [Editable(false)]
        [DataType(DataType.Text)]
        public string Cat8 { get; set; }
        public int? CatInt8 { get; set; }
        public decimal? CatDec8 { get; set; }
        public string CatInfo8 { get; set; }
        public string CatTrend8 { get; set; }

        [Display(Name = "Cat9")]
        [Editable(false)]
        [DataType(DataType.Text)]
        public string Cat9 { get; set; }
        public int? CatInt9 { get; set; }
        public decimal? CatDec9 { get; set; }
        public string CatInfo9 { get; set; }
        public string CatTrend9 { get; set; }

        [Display(Name = "Cat10")]
        [Editable(false)]
        [DataType(DataType.Text)]
        public string Cat10 { get; set; }
        public int? CatInt10 { get; set; }
        public decimal? CatDec10 { get; set; }
        public string CatInfo10 { get; set; }
        public string CatTrend10 { get; set; }

        [Display(Name = "Cat11")]
        [Editable(false)]
        [DataType(DataType.Text)]
        public string Cat11 { get; set; }
        public int? CatInt11 { get; set; }
        public decimal? CatDec11 { get; set; }
        public string CatInfo11 { get; set; }
        public string CatTrend11 { get; set; }

        [Display(Name = "Cat12")]
        [Editable(false)]
        [DataType(DataType.Text)]
        public string Cat12 { get; set; }
        public int? CatInt12 { get; set; }
        public decimal? CatDec12 { get; set; }
        public string CatInfo12 { get; set; }
        public string CatTrend12 { get; set; }

        [Display(Name = "Cat13")]
        [Editable(false)]
        [DataType(DataType.Text)]
        public string Cat13 { get; set; }
        public int? CatInt13 { get; set; }
        public decimal? CatDec13 { get; set; }
        public string CatInfo13 { get; set; }
        public string CatTrend13 { get; set; }

        [Display(Name = "Cat14")]
        [Editable(false)]
        [DataType(DataType.Text)]
        public string Cat14 { get; set; }
        public int? CatInt14 { get; set; }
        public decimal? CatDec14 { get; set; }
        public string CatInfo14 { get; set; }
        public string CatTrend14 { get; set; }

        [Display(Name = "Cat15")]
        [Editable(false)]
        [DataType(DataType.Text)]
        public string Cat15 { get; set; }
        public int? CatInt15 { get; set; }
        public decimal? CatDec15 { get; set; }
        public string CatInfo15 { get; set; }
        public string CatTrend15 { get; set; }

        [Display(Name = "Cat16")]
        [Editable(false)]
        [DataType(DataType.Text)]
        public string Cat16 { get; set; }
        public int? CatInt16 { get; set; }
        public decimal? CatDec16 { get; set; }
        public string CatInfo16 { get; set; }
        public string CatTrend16 { get; set; }

        [Display(Name = "Cat17")]
        [Editable(false)]
        [DataType(DataType.Text)]
        public string Cat17 { get; set; }
        public int? CatInt17 { get; set; }
        public decimal? CatDec17 { get; set; }
        public string CatInfo17 { get; set; }
        public string CatTrend17 { get; set; }

        [Display(Name = "Cat18")]
        [Editable(false)]
        [DataType(DataType.Text)]
        public string Cat18 { get; set; }
        public int? CatInt18 { get; set; }
        public decimal? CatDec18 { get; set; }
        public string CatInfo18 { get; set; }
        public string CatTrend18 { get; set; }

        [Display(Name = "Cat19")]
        [Editable(false)]
        [DataType(DataType.Text)]
        public string Cat19 { get; set; }
        public int? CatInt19 { get; set; }
        public decimal? CatDec19 { get; set; }
        public string CatInfo19 { get; set; }
        public string CatTrend19 { get; set; }

        [Display(Name = "Cat20")]
        [Editable(false)]
        [DataType(DataType.Text)]
        public string Cat20 { get; set; }
        public int? CatInt20 { get; set; }
        public decimal? CatDec20 { get; set; }
        public string CatInfo20 { get; set; }
        public string CatTrend20 { get; set; }

        [Display(Name = "Qualification")]
        [Editable(false)]
        [DataType(DataType.Text)]
        public string Qualification { get; set; }

        [Display(Name = "QualificationDescription")]
        [Editable(false)]
        [DataType(DataType.Text)]
        public string QualificationDescription { get; set; }

        [Display(Name = "StartPoints")]
        [Editable(false)]
        public string StartPoints { get; set; }

        [Display(Name = "MaximumAvailablePoints")]
        [Editable(false)]
        public string MaximumAvailablePoints { get; set; }

        [Display(Name = "MaxPotentialProgress")]
        [Editable(false)]
        public string MaxPotentialProgress { get; set; }

        [Display(Name = "TargetGrade")]
        [Editable(false)]
        public string TargetGrade { get; set; }

        [Display(Name = "TargetPoints")]
        [Editable(false)]
        public string TargetPoints { get; set; }

        /// <summary>
        /// Passed into the DTO's QOEPoints by CopyViewModelToDTO; neither loader sets it.
        /// </summary>
        [Display(Name = "QoE Pts")]
        [Editable(false)]
        public string QOEPoints { get; set; }

        /// <summary>
        /// CopyViewModelToDTO writes NTG into the DTO's MostRecentCollegeEstGrade, so the name
        /// changes across the boundary and a search for one name will not find the other.
        /// </summary>
        [Display(Name = "NTG")]
        [Editable(false)]
        [DataType(DataType.Text)]
        public string NTG { get; set; }

        /// <summary>
        /// Written into the DTO's MostRecentCollegeEstGradeInflated by CopyViewModelToDTO.
        /// </summary>
        [Display(Name = "NTG+")]
        [Editable(false)]
        [DataType(DataType.Text)]
        public string NTGplus { get; set; }

        /// <summary>
        /// CopyViewModelToDTO reads GradeName from this object into PersonalTargetGrade, so it must
        /// be non-null whenever a non-null row is converted.
        /// </summary>
        [DisplayName("PTG")]
        public StudentGradeViewModel PTGGradeOb { get; set; }

        /// <summary>
        /// UIHint makes MVC use the template named DynamicGradeDDL1 for this property; the other
        /// grade objects carry no hint and get the template MVC picks for their type.
        /// CopyViewModelToDTO stores GradeName from GradeOb1 to GradeOb12 into Grade1 to Grade12.
        /// </summary>
        [UIHint("DynamicGradeDDL1")]
        [DisplayName("Grade 1")]
        public StudentGradeViewModel GradeOb1 { get; set; }

        /// <summary>
        /// Effort grade objects are converted differently from attainment grades:
        /// CopyViewModelToDTO stores GradeID as text rather than GradeName, though it still uses a
        /// null GradeName to mean no grade.
        /// </summary>
        [DisplayName("Effort Grade 1")]
        public StudentGradeViewModel EffortGradeOb1 { get; set; }

        [DisplayName("Grade 2")]
        public StudentGradeViewModel GradeOb2 { get; set; }

        [DisplayName("Effort Grade 2")]
        public StudentGradeViewModel EffortGradeOb2 { get; set; }

        [DisplayName("Grade 3")]
        public StudentGradeViewModel GradeOb3 { get; set; }

        [DisplayName("Effort Grade 3")]
        public StudentGradeViewModel EffortGradeOb3 { get; set; }

        [DisplayName("Grade 4")]
        public StudentGradeViewModel GradeOb4 { get; set; }

        [DisplayName("Effort Grade 4")]
        public StudentGradeViewModel EffortGradeOb4 { get; set; }

        [DisplayName("Grade 5")]
        public StudentGradeViewModel GradeOb5 { get; set; }

        [DisplayName("Effort Grade 5")]
        public StudentGradeViewModel EffortGradeOb5 { get; set; }

        [DisplayName("Grade 6")]
        public StudentGradeViewModel GradeOb6 { get; set; }

        [DisplayName("Effort Grade 6")]
        public StudentGradeViewModel EffortGradeOb6 { get; set; }

        [DisplayName("Grade 7")]
        public StudentGradeViewModel GradeOb7 { get; set; }

        [DisplayName("Effort Grade 7")]
        public StudentGradeViewModel EffortGradeOb7 { get; set; }

        [DisplayName("Grade 8")]
        public StudentGradeViewModel GradeOb8 { get; set; }

        [DisplayName("Effort Grade 8")]
        public StudentGradeViewModel EffortGradeOb8 { get; set; }

        [DisplayName("Grade 9")]
        public StudentGradeViewModel GradeOb9 { get; set; }

        [DisplayName("Effort Grade 9")]
        public StudentGradeViewModel EffortGradeOb9 { get; set; }

        [DisplayName("Grade 10")]
        public StudentGradeViewModel GradeOb10 { get; set; }

        [DisplayName("Effort Grade 10")]
        public StudentGradeViewModel EffortGradeOb10 { get; set; }

        [DisplayName("Grade 11")]
        public StudentGradeViewModel GradeOb11 { get; set; }

        [DisplayName("Effort Grade 11")]
        public StudentGradeViewModel EffortGradeOb11 { get; set; }

        [DisplayName("Grade 12")]
        public StudentGradeViewModel GradeOb12 { get; set; }

        [DisplayName("Effort Grade 12")]
        public StudentGradeViewModel EffortGradeOb12 { get; set; }

        [Display(Name = "Points1")]
        [Editable(true)]
        [DataType(DataType.Text)]
        public string Points1 { get; set; }

        [Display(Name = "Points2")]
        [Editable(true)]
        [DataType(DataType.Text)]
        public string Points2 { get; set; }

        [Display(Name = "Points3")]
        [Editable(true)]
        [DataType(DataType.Text)]
        public string Points3 { get; set; }

        [Display(Name = "Points4")]
        [Editable(true)]
        [DataType(DataType.Text)]
        public string Points4 { get; set; }

        [Display(Name = "Points5")]
        [Editable(true)]
        [DataType(DataType.Text)]
        public string Points5 { get; set; }

        [Display(Name = "Points6")]
        [Editable(true)]
        [DataType(DataType.Text)]
        public string Points6 { get; set; }

        [Display(Name = "Points7")]
        [Editable(true)]
        [DataType(DataType.Text)]
        public string Points7 { get; set; }

        [Display(Name = "Points8")]
        [Editable(true)]
        [DataType(DataType.Text)]
        public string Points8 { get; set; }

        [Display(Name = "Points9")]
        [Editable(true)]
        [DataType(DataType.Text)]
        public string Points9 { get; set; }

        [Display(Name = "Points10")]
        [Editable(true)]
        [DataType(DataType.Text)]
        public string Points10 { get; set; }

        [Display(Name = "Points11")]
        [Editable(true)]
        [DataType(DataType.Text)]
        public string Points11 { get; set; }

        [Display(Name = "Points12")]
        [Editable(true)]
        [DataType(DataType.Text)]
        public string Points12 { get; set; }


        [Display(Name = "PriorAttainmentKS4")]
        [Editable(true)]
        [DataType(DataType.Text)]
        public decimal? PriorAttainmentKS4 { get; set; }

        [Display(Name = "StartGrade")]
        [Editable(true)]
        [DataType(DataType.Text)]
        public string StartGrade { get; set; }

        [Display(Name = "StartQualType")]
        [Editable(true)]
        [DataType(DataType.Text)]
        public string StartQualType { get; set; }

        [Display(Name = "StartInfo")]
        [Editable(true)]
        [DataType(DataType.Text)]
        public string StartInfo { get; set; }

        [Display(Name = "MostRecentIYPoints")]
        [Editable(false)]
        [DataType(DataType.Text)]
        public string MostRecentIYPoints { get; set; }

        [Display(Name = "IYProgressMostRecent")]
        [Editable(false)]
        [DataType(DataType.Text)]
        public string IYProgressMostRecent { get; set; }

        [Display(Name = "CappedProgress")]
        [Editable(false)]
        [DataType(DataType.Text)]
        public string CappedProgress { get; set; }

        [Display(Name = "CappedPoints")]
        [Editable(false)]
        [DataType(DataType.Text)]
        public string CappedPoints { get; set; }

        [Display(Name = "Progress")]
        [Editable(false)]
        [DataType(DataType.Text)]
        public string Progress { get; set; }

        /// <summary>
        /// Notes1 to Notes12 are editable free text. For a non-null row CopyViewModelToDTO copies
        /// each into the DTO with null turned into an empty string, so the DTO gets no null notes
        /// from it. Neither loader fills them, so loaded rows start with null notes.
        /// </summary>
        [Display(Name = "Notes1")]
        [Editable(true)]
        [DataType(DataType.Text)]
        public string Notes1 { get; set; }

        [Display(Name = "Notes2")]
        [Editable(true)]
        [DataType(DataType.Text)]
        public string Notes2 { get; set; }

        [Display(Name = "Notes3")]
        [Editable(true)]
        [DataType(DataType.Text)]
        public string Notes3 { get; set; }

        [Display(Name = "Notes4")]
        [Editable(true)]
        [DataType(DataType.Text)]
        public string Notes4 { get; set; }

        [Display(Name = "Notes5")]
        [Editable(true)]
        [DataType(DataType.Text)]
        public string Notes5 { get; set; }

        [Display(Name = "Notes6")]
        [Editable(true)]
        [DataType(DataType.Text)]
        public string Notes6 { get; set; }

        [Display(Name = "Notes7")]
        [Editable(true)]
        [DataType(DataType.Text)]
        public string Notes7 { get; set; }

        [Display(Name = "Notes8")]
        [Editable(true)]
        [DataType(DataType.Text)]
        public string Notes8 { get; set; }

        [Display(Name = "Notes9")]
        [Editable(true)]
        [DataType(DataType.Text)]
        public string Notes9 { get; set; }

        [Display(Name = "Notes10")]
        [Editable(true)]
        [DataType(DataType.Text)]
        public string Notes10 { get; set; }

        [Display(Name = "Notes11")]
        [Editable(true)]
        [DataType(DataType.Text)]
        public string Notes11 { get; set; }

        [Display(Name = "Notes12")]
        [Editable(true)]
        [DataType(DataType.Text)]
        public string Notes12 { get; set; }

        /// <summary>
        /// Both loaders set this to the row's ID as text, so ID 42 gives "42".
        /// </summary>
        public string TestSearch { get; set; }

        /// <summary>
        /// Copied in by both loaders and back out by CopyViewModelToDTO; like ID, StudentRef,
        /// Forenames, Surname and GroupID, it makes the full round trip.
        /// </summary>
        [Display(Name = "Completion Description")]
        [Editable(false)]
        [DataType(DataType.Text)]
        public string CompletionDescription { get; set; }
        public string ExternalLink {get;set;}

        /// <summary>
        /// Text only; CopyViewModelToDTO copies it into the DTO, and neither loader sets it.
        /// </summary>
        [Display(Name = "CompletionID")]
        [Editable(false)]
        [DataType(DataType.Text)]
        public string CompletionID { get; set; }

        [Display(Name = "Level")]
        [Editable(false)]
        [DataType(DataType.Text)]
        public string NVQLevel { get; set; }

        [Display(Name = "Outcome ID")]
        [Editable(false)]
        [DataType(DataType.Text)]
        public string OutcomeID { get; set; }

        [Display(Name = "Outcome Description")]
        [Editable(false)]
        [DataType(DataType.Text)]
        public string OutcomeDescription { get; set; }

        /// <summary>
        /// The four value-added fields are copied into the DTO one to one by CopyViewModelToDTO and
        /// are not set by either loader.
        /// </summary>
        [Display(Name = "InYearValueAdded")]
        [Editable(false)]
        [DataType(DataType.Text)]
        public string InYearValueAdded { get; set; }

        [Display(Name = "InYearValueAdddedvsNat")]
        [Editable(false)]
        [DataType(DataType.Text)]
        public string InYearValueAdddedvsNat { get; set; }

        [Display(Name = "FinalValueAdded")]
        [Editable(false)]
        [DataType(DataType.Text)]
        public string FinalValueAdded { get; set; }

        [Display(Name = "FinalValueAdded")]
        [Editable(false)]
        [DataType(DataType.Text)]
        public string FinalValueAddedvsNat { get; set; }

        /// <summary>
        /// VA_Type and EM_Type are sent to the DTO by CopyViewModelToDTO; the loaders leave them
        /// null.
        /// </summary>
        [Display(Name = "VA Type")]
        [Editable(false)]
        [DataType(DataType.Text)]
        public string VA_Type { get; set; }

        [Display(Name = "EM Type")]
        [Editable(false)]
        [DataType(DataType.Text)]
        public string EM_Type { get; set; }

        [Display(Name = "Cohort")]
        [Editable(false)]
        [DataType(DataType.Text)]
        public string Cohort { get; set; }


        [Display(Name = "Duration")]
        [Editable(false)]
        [DataType(DataType.Text)]
        public string Duration { get; set; }


        [Display(Name = "Size")]
        [Editable(false)]
        [DataType(DataType.Text)]
        public string Size { get; set; }


        [Display(Name = "Start Date")]
        [Editable(false)]
        [DataType(DataType.Text)]
        public string StartDatestring { get; set; }


        [Display(Name = "Planned End Date")]
        [Editable(false)]
        [DataType(DataType.Text)]
        public string PlannedEndDatestring { get; set; }


        [Display(Name = "Actual End Date")]
        [Editable(false)]
        [DataType(DataType.Text)]
        public string ActualEndDatestring { get; set; }

        [Display(Name = "Final Grade")]
        [Editable(false)]
        [DataType(DataType.Text)]
        public string EnrolmentGrade { get; set; }

        [Display(Name = "InyearValueAddedPopupInfo")]
        [Editable(false)]
        [DataType(DataType.Text)]
        public string InyearValueAddedPopupInfo { get; set; }

        [Display(Name = "FinalValueAddedPopupInfo")]
        [Editable(false)]
        [DataType(DataType.Text)]
        public string FinalValueAddedPopupInfo { get; set; }

        [Display(Name = "OriginOfQOEText")]
        [Editable(false)]
        [DataType(DataType.Text)]
        public string OriginOfQOEText { get; set; }

        [Display(Name = "MostRecentCollegeEstPoints")]
        [Editable(false)]
        [DataType(DataType.Text)]
        public string MostRecentCollegeEstPoints2dp { get; set; }

        [Display(Name = "MostRecentCollegeEstGrade")]
        [Editable(false)]
        [DataType(DataType.Text)]
        public string MostRecentCollegeEstGrade { get; set; }

        [Display(Name = "IYMostRecentGrade")]
        [Editable(false)]
        [DataType(DataType.Text)]
        public string IYMostRecentGrade { get; set; }

        [Display(Name = "IYMostRecentPoints")]
        [Editable(false)]
        [DataType(DataType.Text)]
        public string IYMostRecentPoints { get; set; }

        [Display(Name = "IYMostRecent_vs_RecentTarget2dp")]
        [Editable(false)]
        [DataType(DataType.Text)]
        public string IYMostRecent_vs_RecentTarget2dp { get; set; }

        [Display(Name = "IYMostRecent_vs_RecentTarget_NationalBanding")]
        [Editable(false)]
        [DataType(DataType.Text)]
        public string IYMostRecent_vs_RecentTarget_NationalBanding { get; set; }

        [Display(Name = "NumCont")]
        [Editable(false)]
        [DataType(DataType.Text)]
        public string NumCont { get; set; }

        [Display(Name = "NumComp")]
        [Editable(false)]
        [DataType(DataType.Text)]
        public string NumComp { get; set; }

        [Display(Name = "NumWD")]
        [Editable(false)]
        [DataType(DataType.Text)]
        public string NumWD { get; set; }

        [Display(Name = "WDNumDays")]
        [Editable(false)]
        [DataType(DataType.Text)]
        public string WDNumDays { get; set; }

        [Display(Name = "NumApproved")]
        [Editable(false)]
        [DataType(DataType.Text)]
        public string NumApproved { get; set; }

        [Display(Name = "Approved")]
        [Editable(false)]
        [DataType(DataType.Text)]
        public string Approved { get; set; }

        /// <summary>
        /// The UserDefined properties are extra columns: eight strings, two numbers held as text, a
        /// nullable date and a date string. Both loaders copy all twelve straight from the DTO with
        /// no conversion, and CopyViewModelToDTO does not send any of them back.
        /// </summary>
        [Editable(false)]
        public string UserDefinedString1
        {
            get;
            set;
        }
        [Editable(false)]
        public string UserDefinedString2
        {
            get;
            set;
        }
        [Editable(false)]
        public string UserDefinedString3
        {
            get;
            set;
        }
        [Editable(false)]
        public string UserDefinedString4
        {
            get;
            set;
        }
        [Editable(false)]
        public string UserDefinedString5
        {
            get;
            set;
        }
        [Editable(false)]
        public string UserDefinedString6
        {
            get;
            set;
        }
        [Editable(false)]
        public string UserDefinedString7
        {
            get;
            set;
        }
        [Editable(false)]
        public string UserDefinedString8
        {
            get;
            set;
        }
        [Editable(false)]
        public string UserDefinedNumber
        {
            get;
            set;
        }
        [Editable(false)]
        public string UserDefinedNumber2
        {
            get;
            set;
        }
        /// <summary>
        /// The nullable date and its text form come from separate DTO fields, so nothing here keeps
        /// them in step; the string is not derived from the date.
        /// </summary>
        [Editable(false)]
        public DateTime? UserDefinedDate
        {
            get;
            set;
        }
        [Editable(false)]
        public string UserDefinedDateString
        {
            get;
            set;
        }

        /// <summary>
        /// Builds a new StudentDTO from a row. A null row yields a DTO with nothing assigned rather
        /// than an exception. For a non-null row, PTGGradeOb, GradeOb1 to GradeOb12 and
        /// EffortGradeOb1 to EffortGradeOb12 must all be non-null, because GradeName is read from
        /// each without a check. Null grade names and notes become "" so the DTO holds empty text,
        /// other fields are copied as they are, and fields not assigned here keep whatever a new
        /// StudentDTO starts with.
        /// </summary>
        public static StudentDTO CopyViewModelToDTO(StudentDeltaGridViewModel vm)
        {
            // Created before the null check, so the method returns an object on every path and
            // never returns null.
            StudentDTO studentDTO = new StudentDTO();

            if (vm != null)
            {
                // Identity and descriptive fields are copied one to one; within this block NTG and
                // NTGplus are the only fields that change name on the way.
                studentDTO.ID = vm.ID;
                studentDTO.VA_Type = vm.VA_Type;
                studentDTO.EM_Type = vm.EM_Type;
                studentDTO.StudentRef = vm.StudentRef;
                studentDTO.Forenames = vm.Forenames;
                studentDTO.Surname = vm.Surname;
                studentDTO.Age = vm.Age;
                studentDTO.Gender = vm.Gender;
                studentDTO.Ethnicity = vm.Ethnicity;
                studentDTO.GroupID = vm.GroupID;
                studentDTO.GroupCode = vm.GroupCode;
                studentDTO.GroupTitle = vm.GroupTitle;
                studentDTO.CourseCode = vm.CourseCode;
                studentDTO.CourseTitle = vm.CourseTitle;
                studentDTO.LearningAimRef = vm.LearningAimRef;
                studentDTO.LearningAimTitle = vm.LearningAimTitle;
                studentDTO.QOEPoints = vm.QOEPoints;
                studentDTO.MostRecentCollegeEstGrade = vm.NTG;
                studentDTO.MostRecentCollegeEstGradeInflated = vm.NTGplus;
                studentDTO.InYearValueAdded = vm.InYearValueAdded;
                studentDTO.InYearValueAdddedvsNat = vm.InYearValueAdddedvsNat;
                studentDTO.FinalValueAdded = vm.FinalValueAdded;
                studentDTO.FinalValueAddedvsNat = vm.FinalValueAddedvsNat;
                studentDTO.CompletionDescription = vm.CompletionDescription;
                studentDTO.CompletionID = vm.CompletionID;

                // A null GradeName is written as "". A PTGGradeOb whose GradeName is null gives
                // PersonalTargetGrade = "", while one whose GradeName is "B" gives "B".
                if (vm.PTGGradeOb.GradeName == null)
                {
                    studentDTO.PersonalTargetGrade = "";
                }
                else
                {
                    studentDTO.PersonalTargetGrade = vm.PTGGradeOb.GradeName;
                }

                // Grade1 to Grade12 follow the same rule, each reading GradeName from the matching
                // GradeObN; a grade object that is itself null throws NullReferenceException here.
                if (vm.GradeOb1.GradeName == null)
                {
                    studentDTO.Grade1 = "";
                }
                else
                {
                    studentDTO.Grade1 = vm.GradeOb1.GradeName;
                }

                if (vm.GradeOb2.GradeName == null)
                {
                    studentDTO.Grade2 = "";
                }
                else
                {
                    studentDTO.Grade2 = vm.GradeOb2.GradeName;
                }
                if (vm.GradeOb3.GradeName == null)
                {
                    studentDTO.Grade3 = "";
                }
                else
                {
                    studentDTO.Grade3 = vm.GradeOb3.GradeName;
                }
                if (vm.GradeOb4.GradeName == null)
                {
                    studentDTO.Grade4 = "";
                }
                else
                {
                    studentDTO.Grade4 = vm.GradeOb4.GradeName;
                }
                if (vm.GradeOb5.GradeName == null)
                {
                    studentDTO.Grade5 = "";
                }
                else
                {
                    studentDTO.Grade5 = vm.GradeOb5.GradeName;
                }
                if (vm.GradeOb6.GradeName == null)
                {
                    studentDTO.Grade6 = "";
                }
                else
                {
                    studentDTO.Grade6 = vm.GradeOb6.GradeName;
                }
                if (vm.GradeOb7.GradeName == null)
                {
                    studentDTO.Grade7 = "";
                }
                else
                {
                    studentDTO.Grade7 = vm.GradeOb7.GradeName;
                }
                if (vm.GradeOb8.GradeName == null)
                {
                    studentDTO.Grade8 = "";
                }
                else
                {
                    studentDTO.Grade8 = vm.GradeOb8.GradeName;
                }
                if (vm.GradeOb9.GradeName == null)
                {
                    studentDTO.Grade9 = "";
                }
                else
                {
                    studentDTO.Grade9 = vm.GradeOb9.GradeName;
                }
                if (vm.GradeOb10.GradeName == null)
                {
                    studentDTO.Grade10 = "";
                }
                else
                {
                    studentDTO.Grade10 = vm.GradeOb10.GradeName;
                }
                if (vm.GradeOb11.GradeName == null)
                {
                    studentDTO.Grade11 = "";
                }
                else
                {
                    studentDTO.Grade11 = vm.GradeOb11.GradeName;
                }
                if (vm.GradeOb12.GradeName == null)
                {
                    studentDTO.Grade12 = "";
                }
                else
                {
                    studentDTO.Grade12 = vm.GradeOb12.GradeName;
                }

                // Effort grades keep the null-name test but store GradeID.ToString() instead of
                // the name. An effort grade with GradeName "Good" and GradeID 3 is stored as "3",
                // while a null name gives "" whatever the ID.
                if (vm.EffortGradeOb1.GradeName == null)
                {
                    studentDTO.EffortGrade1 = "";
                }
                else
                {
                    studentDTO.EffortGrade1 = vm.EffortGradeOb1.GradeID.ToString();
                }
                if (vm.EffortGradeOb2.GradeName == null)
                {
                    studentDTO.EffortGrade2 = "";
                }
                else
                {
                    studentDTO.EffortGrade2 = vm.EffortGradeOb2.GradeID.ToString();
                }
                if (vm.EffortGradeOb3.GradeName == null)
                {
                    studentDTO.EffortGrade3 = "";
                }
                else
                {
                    studentDTO.EffortGrade3 = vm.EffortGradeOb3.GradeID.ToString();
                }
                if (vm.EffortGradeOb4.GradeName == null)
                {
                    studentDTO.EffortGrade4 = "";
                }
                else
                {
                    studentDTO.EffortGrade4 = vm.EffortGradeOb4.GradeID.ToString();
                }
                if (vm.EffortGradeOb5.GradeName == null)
                {
                    studentDTO.EffortGrade5 = "";
                }
                else
                {
                    studentDTO.EffortGrade5 = vm.EffortGradeOb5.GradeID.ToString();
                }
                if (vm.EffortGradeOb6.GradeName == null)
                {
                    studentDTO.EffortGrade6 = "";
                }
                else
                {
                    studentDTO.EffortGrade6 = vm.EffortGradeOb6.GradeID.ToString();
                }
                if (vm.EffortGradeOb7.GradeName == null)
                {
                    studentDTO.EffortGrade7 = "";
                }
                else
                {
                    studentDTO.EffortGrade7 = vm.EffortGradeOb7.GradeID.ToString();
                }
                if (vm.EffortGradeOb8.GradeName == null)
                {
                    studentDTO.EffortGrade8 = "";
                }
                else
                {
                    studentDTO.EffortGrade8 = vm.EffortGradeOb8.GradeID.ToString();
                }
                if (vm.EffortGradeOb9.GradeName == null)
                {
                    studentDTO.EffortGrade9 = "";
                }
                else
                {
                    studentDTO.EffortGrade9 = vm.EffortGradeOb9.GradeID.ToString();
                }
                if (vm.EffortGradeOb10.GradeName == null)
                {
                    studentDTO.EffortGrade10 = "";
                }
                else
                {
                    studentDTO.EffortGrade10 = vm.EffortGradeOb10.GradeID.ToString();
                }
                if (vm.EffortGradeOb11.GradeName == null)
                {
                    studentDTO.EffortGrade11 = "";
                }
                else
                {
                    studentDTO.EffortGrade11 = vm.EffortGradeOb11.GradeID.ToString();
                }
                if (vm.EffortGradeOb12.GradeName == null)
                {
                    studentDTO.EffortGrade12 = "";
                }
                else
                {
                    studentDTO.EffortGrade12 = vm.EffortGradeOb12.GradeID.ToString();
                }

                // Only null is replaced; any other text, including an existing empty string or
                // whitespace, is copied unchanged.
                if (vm.Notes1 == null)
                {
                    studentDTO.Notes1 = "";
                }
                else
                {
                    studentDTO.Notes1 = vm.Notes1;
                }

                if (vm.Notes2 == null)
                {
                    studentDTO.Notes2 = "";
                }
                else
                {
                    studentDTO.Notes2 = vm.Notes2;
                }

                if (vm.Notes3 == null)
                {
                    studentDTO.Notes3 = "";
                }
                else
                {
                    studentDTO.Notes3 = vm.Notes3;
                }

                if (vm.Notes4 == null)
                {
                    studentDTO.Notes4 = "";
                }
                else
                {
                    studentDTO.Notes4 = vm.Notes4;
                }

                if (vm.Notes5 == null)
                {
                    studentDTO.Notes5 = "";
                }
                else
                {
                    studentDTO.Notes5 = vm.Notes5;
                }

                if (vm.Notes6 == null)
                {
                    studentDTO.Notes6 = "";
                }
                else
                {
                    studentDTO.Notes6 = vm.Notes6;
                }

                if (vm.Notes7 == null)
                {
                    studentDTO.Notes7 = "";
                }
                else
                {
                    studentDTO.Notes7 = vm.Notes7;
                }

                if (vm.Notes8 == null)
                {
                    studentDTO.Notes8 = "";
                }
                else
                {
                    studentDTO.Notes8 = vm.Notes8;
                }

                if (vm.Notes9 == null)
                {
                    studentDTO.Notes9 = "";
                }
                else
                {
                    studentDTO.Notes9 = vm.Notes9;
                }

                if (vm.Notes10 == null)
                {
                    studentDTO.Notes10 = "";
                }
                else
                {
                    studentDTO.Notes10 = vm.Notes10;
                }

                if (vm.Notes11 == null)
                {
                    studentDTO.Notes11 = "";
                }
                else
                {
                    studentDTO.Notes11 = vm.Notes11;
                }

                if (vm.Notes12 == null)
                {
                    studentDTO.Notes12 = "";
                }
                else
                {
                    studentDTO.Notes12 = vm.Notes12;
                }

            }

            // Reached on both paths; for a null row this returns the new DTO untouched.
            return studentDTO;
        }

        /// <summary>
        /// Turns each StudentDTO into a STUDENT row, keeping the order of dtoList; an empty list
        /// gives an empty list, and a null list throws when the foreach starts. changeAgainstValue
        /// is the number of weeks the score change spans and is used only in the explanation text.
        /// radioSelected picks the category sort key type, with 2 meaning decimal and any other
        /// value meaning whole number. Non-empty score or category text that cannot be parsed
        /// throws FormatException and aborts the whole list.
        /// </summary>
        public static List<StudentDeltaGridViewModel> CopyDatabaseToViewModelDeltaStudents(List<StudentDTO> dtoList, int changeAgainstValue, int radioSelected)
        {
            List<StudentDeltaGridViewModel> vmList = new List<StudentDeltaGridViewModel>();

            // Every DTO gives exactly one row; duplicates in the input give duplicate rows, since
            // nothing is filtered or merged.
            foreach (StudentDTO dto in dtoList)
            {
                StudentDeltaGridViewModel svm = new StudentDeltaGridViewModel();

                svm.StudentRowType = "STUDENT";
                svm.WatchListed = dto.IsWatchListed;
                svm.CompletionDescription = dto.CompletionDescription;
                svm.TestSearch = dto.ID.ToString();
                svm.ID = dto.ID;
                svm.EnrolmentID = dto.EnrolmentID;
                svm.AcademicYear = dto.AcademicYear;
                svm.StudentRef = dto.StudentRef.ToString();
                svm.Forenames = dto.Forenames;
                svm.Surname = dto.Surname;
                // Set to "" first so a student without a date shows an empty cell instead of null;
                // DOB itself stays null in that case.
                svm.DOBstring = "";
                if (dto.DOB.HasValue)
                {
                    svm.DOB = dto.DOB;
                    // Uses the same ToOnegradeDateString extension as LatestDataString below, so
                    // both dates appear in one format.
                    svm.DOBstring = dto.DOB.Value.ToOnegradeDateString();
                }
                svm.GroupID = dto.GroupID;

                // LatestDataDate is a plain DateTime here, so it is copied and formatted with no
                // null check, even when it holds the default value.
                svm.LatestDataDate = dto.LatestDataDate;
                svm.LatestDataString = dto.LatestDataDate.ToOnegradeDateString();
                svm.LatestDataWeek = dto.LatestDataWeek;

                // thisweek is the span of the comparison in weeks; it appears in both explanation
                // strings and sets the start week.
                int thisweek = changeAgainstValue;

                // Parsed only for the explanation sentence; the row's sortable copy is parsed
                // again further down from the same text.
                decimal newOverallScore = 0;
                if (!string.IsNullOrEmpty(dto.DeltaOverallScore))
                {
                    // Convert.ToDecimal on a string is parsed with the current culture, the same
                    // as the decimal conversion used for the sorting field below. An empty or null
                    // score counts as 0 in the explanation, while the sorting field stays null.
                    newOverallScore = Convert.ToDecimal(dto.DeltaOverallScore);
                }

                // The earlier score comes from DeltaOverallScoreTrend and gets the same
                // empty-means-0 handling as the latest score.
                decimal previousOverallScore = 0;
                if (!string.IsNullOrEmpty(dto.DeltaOverallScoreTrend))
                {
                    previousOverallScore = Convert.ToDecimal(dto.DeltaOverallScoreTrend);
                }

                // With a latest score of "7.5", an earlier score of "5", LatestDataWeek 20 and
                // changeAgainstValue 4, this gives totalScore 2.5, endWeek 20 and startWeek 16.
                var totalScore = newOverallScore - previousOverallScore;
                var endWeek = dto.LatestDataWeek;
                // No clamping is done, so a span larger than the latest week number gives a start
                // week of zero or below; week 3 with a span of 4 gives week -1.
                var startWeek = dto.LatestDataWeek - thisweek;

                // With the example numbers this reads "Overall Score Change over the last 4 weeks:
                // 7.5 (Week 20) - 5 (Week 16) = 2.5", with 2.5 wrapped in HTML bold tags; the
                // decimals are formatted with the current culture, so the separator can differ.
                string t = String.Format("Overall Score Change over the last {0} weeks:  {1} (Week {2}) - {3} (Week {4}) = <b>{5}</b>", thisweek, newOverallScore, endWeek, previousOverallScore, startWeek, totalScore);

                svm.ScoreExplanation = t;

                // With the same numbers the template starts "StartWeek=16;EndWeek=20;Category" and
                // keeps [CategoryName], [EndCategoryScore], [StartCategoryScore] and
                // [TotalCategoryScore] as literal tokens. The StartWeek and EndWeek pairs repeat
                // the week numbers in a form that splits on ';' and '='.
                string t2 = String.Format("StartWeek={0};EndWeek={1};Category ‘[CategoryName]’ Score Change over the last {2} weeks:  [EndCategoryScore] (Week {3}) - [StartCategoryScore] (Week {4}) = <b>[TotalCategoryScore]</b>", startWeek, endWeek, thisweek, endWeek, startWeek);

                svm.ScoreCatExplanation = t2;

                // The display text keeps the DTO string as it is, while the sort key below is null
                // for empty text rather than the 0 used in the explanation; an empty score
                // therefore shows blank and has no sort value.
                svm.OverallScore = dto.DeltaOverallScore;
                if (!string.IsNullOrEmpty(dto.DeltaOverallScore))
                {
                    svm.OverallScoreForSorting = Convert.ToDecimal(dto.DeltaOverallScore);
                }

                svm.OverallScoreTrend = dto.DeltaOverallScoreTrend;
                // The trend sort key follows the same rule: null for empty text, otherwise the
                // parsed decimal, which throws FormatException for non-numeric text.
                if (!string.IsNullOrEmpty(dto.DeltaOverallScoreTrend))
                {
                    svm.OverallScoreTrendForSorting = Convert.ToDecimal(dto.DeltaOverallScoreTrend);
                }
                // For each of the twenty categories the display text is copied, one sort key is
                // parsed according to radioSelected, and the trend text is copied; CatInfo is not
                // set on student rows.
                svm.Cat1 = dto.Cat1;
                // A radioSelected of 2 parses the category text as decimal. Any other value parses
                // it as Int32, which throws FormatException on text such as "2.5", so callers
                // passing another value must supply whole-number text.
                if (radioSelected == 2)
                {
                    svm.CatDec1 = ConvertDecForSorting(dto.Cat1);
                }
                else
                {
                    // Convert.ToInt32 on a string does not round a decimal point away, and a value
                    // outside the Int32 range throws OverflowException.
                    svm.CatInt1 = ConvertIntForSorting(dto.Cat1);
                }

                svm.CatTrend1 = dto.CatTrend1;

                svm.Cat2 = dto.Cat2;
                if (radioSelected == 2)
                {
                    svm.CatDec2 = ConvertDecForSorting(dto.Cat2);
                }
                else
                {
                    svm.CatInt2 = ConvertIntForSorting(dto.Cat2);
                }
                svm.CatTrend2 = dto.CatTrend2;

                svm.Cat3 = dto.Cat3;
                if (radioSelected == 2)
                {
                    svm.CatDec3 = ConvertDecForSorting(dto.Cat3);
                }
                else
                {
                    svm.CatInt3 = ConvertIntForSorting(dto.Cat3);
                }
                svm.CatTrend3 = dto.CatTrend3;

                svm.Cat4 = dto.Cat4;
                if (radioSelected == 2)
                {
                    svm.CatDec4 = ConvertDecForSorting(dto.Cat4);
                }
                else
                {
                    svm.CatInt4 = ConvertIntForSorting(dto.Cat4);
                }
                svm.CatTrend4 = dto.CatTrend4;

                svm.Cat5 = dto.Cat5;
                if (radioSelected == 2)
                {
                    svm.CatDec5 = ConvertDecForSorting(dto.Cat5);
                }
                else
                {
                    svm.CatInt5 = ConvertIntForSorting(dto.Cat5);
                }
                svm.CatTrend5 = dto.CatTrend5;

                svm.Cat6 = dto.Cat6;
                if (radioSelected == 2)
                {
                    svm.CatDec6 = ConvertDecForSorting(dto.Cat6);
                }
                else
                {
                    svm.CatInt6 = ConvertIntForSorting(dto.Cat6);
                }
                svm.CatTrend6 = dto.CatTrend6;

                svm.Cat7 = dto.Cat7;
                if (radioSelected == 2)
                {
                    svm.CatDec7 = ConvertDecForSorting(dto.Cat7);
                }
                else
                {
                    svm.CatInt7 = ConvertIntForSorting(dto.Cat7);
                }
                svm.CatTrend7 = dto.CatTrend7;

                svm.Cat8 = dto.Cat8;
                if (radioSelected == 2)
                {
                    svm.CatDec8 = ConvertDecForSorting(dto.Cat8);
                }
                else
                {
                    svm.CatInt8 = ConvertIntForSorting(dto.Cat8);
                }
                svm.CatTrend8 = dto.CatTrend8;

                svm.Cat9 = dto.Cat9;
                if (radioSelected == 2)
                {
                    svm.CatDec9 = ConvertDecForSorting(dto.Cat9);
                }
                else
                {
                    svm.CatInt9 = ConvertIntForSorting(dto.Cat9);
                }
                svm.CatTrend9 = dto.CatTrend9;

                svm.Cat10 = dto.Cat10;
                if (radioSelected == 2)
                {
                    svm.CatDec10 = ConvertDecForSorting(dto.Cat10);
                }
                else
                {
                    svm.CatInt10 = ConvertIntForSorting(dto.Cat10);
                }
                svm.CatTrend10 = dto.CatTrend10;

                svm.Cat11 = dto.Cat11;
                if (radioSelected == 2)
                {
                    svm.CatDec11 = ConvertDecForSorting(dto.Cat11);
                }
                else
                {
                    svm.CatInt11 = ConvertIntForSorting(dto.Cat11);
                }
                svm.CatTrend11 = dto.CatTrend11;

                svm.Cat12 = dto.Cat12;
                if (radioSelected == 2)
                {
                    svm.CatDec12 = ConvertDecForSorting(dto.Cat12);
                }
                else
                {
                    svm.CatInt12 = ConvertIntForSorting(dto.Cat12);
                }
                svm.CatTrend12 = dto.CatTrend12;

                svm.Cat13 = dto.Cat13;
                if (radioSelected == 2)
                {
                    svm.CatDec13 = ConvertDecForSorting(dto.Cat13);
                }
                else
                {
                    svm.CatInt13 = ConvertIntForSorting(dto.Cat13);
                }
                svm.CatTrend13 = dto.CatTrend13;

                svm.Cat14 = dto.Cat14;
                if (radioSelected == 2)
                {
                    svm.CatDec14 = ConvertDecForSorting(dto.Cat14);
                }
                else
                {
                    svm.CatInt14 = ConvertIntForSorting(dto.Cat14);
                }
                svm.CatTrend14 = dto.CatTrend14;

                svm.Cat15 = dto.Cat15;
                if (radioSelected == 2)
                {
                    svm.CatDec15 = ConvertDecForSorting(dto.Cat15);
                }
                else
                {
                    svm.CatInt15 = ConvertIntForSorting(dto.Cat15);
                }
                svm.CatTrend15 = dto.CatTrend15;

                svm.Cat16 = dto.Cat16;
                if (radioSelected == 2)
                {
                    svm.CatDec16 = ConvertDecForSorting(dto.Cat16);
                }
                else
                {
                    svm.CatInt16 = ConvertIntForSorting(dto.Cat16);
                }
                svm.CatTrend16 = dto.CatTrend16;

                svm.Cat17 = dto.Cat17;
                if (radioSelected == 2)
                {
                    svm.CatDec17 = ConvertDecForSorting(dto.Cat17);
                }
                else
                {
                    svm.CatInt17 = ConvertIntForSorting(dto.Cat17);
                }
                svm.CatTrend17 = dto.CatTrend17;

                svm.Cat18 = dto.Cat18;
                if (radioSelected == 2)
                {
                    svm.CatDec18 = ConvertDecForSorting(dto.Cat18);
                }
                else
                {
                    svm.CatInt18 = ConvertIntForSorting(dto.Cat18);
                }
                svm.CatTrend18 = dto.CatTrend18;

                svm.Cat19 = dto.Cat19;
                if (radioSelected == 2)
                {
                    svm.CatDec19 = ConvertDecForSorting(dto.Cat19);
                }
                else
                {
                    svm.CatInt19 = ConvertIntForSorting(dto.Cat19);
                }
                svm.CatTrend19 = dto.CatTrend19;

                svm.Cat20 = dto.Cat20;
                if (radioSelected == 2)
                {
                    svm.CatDec20 = ConvertDecForSorting(dto.Cat20);
                }
                else
                {
                    svm.CatInt20 = ConvertIntForSorting(dto.Cat20);
                }
                svm.CatTrend20 = dto.CatTrend20;

                // Flag1 to Flag12 are bools in the DTO, shown as "Yes" or "No" with the bool kept
                // alongside; a true Flag1 gives Flag1 = "Yes" and Flag1Bool = true.
                svm.Flag1 = dto.Flag1 ? "Yes" : "No";
                svm.Flag1Bool = dto.Flag1;

                svm.Flag2 = dto.Flag2 ? "Yes" : "No";
                svm.Flag2Bool = dto.Flag2;

                svm.Flag3 = dto.Flag3 ? "Yes" : "No";
                svm.Flag3Bool = dto.Flag3;

                svm.Flag4 = dto.Flag4 ? "Yes" : "No";
                svm.Flag4Bool = dto.Flag4;

                svm.Flag5 = dto.Flag5 ? "Yes" : "No";
                svm.Flag5Bool = dto.Flag5;

                svm.Flag6 = dto.Flag6 ? "Yes" : "No";
                svm.Flag6Bool = dto.Flag6;

                svm.Flag7 = dto.Flag7 ? "Yes" : "No";
                svm.Flag7Bool = dto.Flag7;

                svm.Flag8 = dto.Flag8 ? "Yes" : "No";
                svm.Flag8Bool = dto.Flag8;

                svm.Flag9 = dto.Flag9 ? "Yes" : "No";
                svm.Flag9Bool = dto.Flag9;

                svm.Flag10 = dto.Flag10 ? "Yes" : "No";
                svm.Flag10Bool = dto.Flag10;

                svm.Flag11 = dto.Flag11 ? "Yes" : "No";
                svm.Flag11Bool = dto.Flag11;

                svm.Flag12 = dto.Flag12 ? "Yes" : "No";
                svm.Flag12Bool = dto.Flag12;

                // Flag13 to Flag18 are copied as they come, with no Yes/No mapping.
                svm.Flag13 = dto.Flag13;
                svm.Flag14 = dto.Flag14;
                svm.Flag15 = dto.Flag15;
                svm.Flag16 = dto.Flag16;
                svm.Flag17 = dto.Flag17;
                svm.Flag18 = dto.Flag18;

                // Copied straight through with no parsing or formatting, so the DTO's text,
                // including null, appears as it is.
                svm.UserDefinedString1 = dto.UserDefinedString1;
                svm.UserDefinedString2 = dto.UserDefinedString2;
                svm.UserDefinedString3 = dto.UserDefinedString3;
                svm.UserDefinedString4 = dto.UserDefinedString4;
                svm.UserDefinedString5 = dto.UserDefinedString5;
                svm.UserDefinedString6 = dto.UserDefinedString6;
                svm.UserDefinedString7 = dto.UserDefinedString7;
                svm.UserDefinedString8 = dto.UserDefinedString8;

                svm.UserDefinedNumber = dto.UserDefinedNumber;
                svm.UserDefinedNumber2 = dto.UserDefinedNumber2;
                svm.UserDefinedDate = dto.UserDefinedDate;
                svm.UserDefinedDateString = dto.UserDefinedDateString;

                // Rows are appended in input order, so each output index matches its input index.
                vmList.Add(svm);
            }

            return vmList;
        }



        /// <summary>
        /// Builds one ENROL row per DTO, in input order. Unlike the student loader it takes no week
        /// span or selector: it sets no score explanation, overall score, DOB or latest-data
        /// fields, and every category is parsed as decimal. It adds CourseCode, CourseTitle and
        /// CatInfo text, which student rows do not get. A null list throws at the foreach, and
        /// unparseable category text throws FormatException.
        /// </summary>
        public static List<StudentDeltaGridViewModel> CopyDatabaseToViewModelDeltaEnrolments(List<StudentDTO> dtoList)
        {
            List<StudentDeltaGridViewModel> vmList = new List<StudentDeltaGridViewModel>();

            foreach (StudentDTO dto in dtoList)
            {
                StudentDeltaGridViewModel svm = new StudentDeltaGridViewModel();

                // Marks these rows as enrolment rows for anything that tells the two kinds apart
                // by StudentRowType.
                svm.StudentRowType = "ENROL";
                svm.WatchListed = dto.IsWatchListed;
                svm.CompletionDescription = dto.CompletionDescription;

                // Same text copy of the ID as on student rows, so "42" for ID 42.
                svm.TestSearch = dto.ID.ToString();
                svm.ID = dto.ID;
                svm.EnrolmentID = dto.EnrolmentID;
                svm.AcademicYear = dto.AcademicYear;
                svm.StudentRef = dto.StudentRef.ToString();
                svm.Forenames = dto.Forenames;
                svm.Surname = dto.Surname;
                svm.GroupID = dto.GroupID;
                // Course fields are set only on enrolment rows; the student loader leaves them
                // null.
                svm.CourseCode = dto.CourseCode;
                svm.CourseTitle = dto.CourseTitle;

                // Categories here always use the decimal sort key, so whole-number text like "3"
                // becomes 3 and "2.5" becomes 2.5; CatInt stays null and CatTrend is not set.
                svm.Cat1 = dto.Cat1;
                svm.CatDec1 = ConvertDecForSorting(dto.Cat1);
                // CatInfo is filled only on enrolment rows.
                svm.CatInfo1 = dto.CatInfo1;

                svm.Cat2 = dto.Cat2;
                svm.CatDec2 = ConvertDecForSorting(dto.Cat2);
                svm.CatInfo2 = dto.CatInfo2;

                svm.Cat3 = dto.Cat3;
                svm.CatDec3 = ConvertDecForSorting(dto.Cat3);
                svm.CatInfo3 = dto.CatInfo3;

                svm.Cat4 = dto.Cat4;
                svm.CatDec4 = ConvertDecForSorting(dto.Cat4);
                svm.CatInfo4 = dto.CatInfo4;

                svm.Cat5 = dto.Cat5;
                svm.CatDec5 = ConvertDecForSorting(dto.Cat5);
                svm.CatInfo5 = dto.CatInfo5;

                svm.Cat6 = dto.Cat6;
                svm.CatDec6 = ConvertDecForSorting(dto.Cat6);
                svm.CatInfo6 = dto.CatInfo6;

                svm.Cat7 = dto.Cat7;
                svm.CatDec7 = ConvertDecForSorting(dto.Cat7);
                svm.CatInfo7 = dto.CatInfo7;

                svm.Cat8 = dto.Cat8;
                svm.CatDec8 = ConvertDecForSorting(dto.Cat8);
                svm.CatInfo8 = dto.CatInfo8;

                svm.Cat9 = dto.Cat9;
                svm.CatDec9 = ConvertDecForSorting(dto.Cat9);
                svm.CatInfo9 = dto.CatInfo9;

                svm.Cat10 = dto.Cat10;
                svm.CatDec10 = ConvertDecForSorting(dto.Cat10);
                svm.CatInfo10 = dto.CatInfo10;

                svm.Cat11 = dto.Cat11;
                svm.CatDec11 = ConvertDecForSorting(dto.Cat11);
                svm.CatInfo11 = dto.CatInfo11;

                svm.Cat12 = dto.Cat12;
                svm.CatDec12 = ConvertDecForSorting(dto.Cat12);
                svm.CatInfo12 = dto.CatInfo12;

                svm.Cat13 = dto.Cat13;
                svm.CatDec13 = ConvertDecForSorting(dto.Cat13);
                svm.CatInfo13 = dto.CatInfo13;

                svm.Cat14 = dto.Cat14;
                svm.CatDec14 = ConvertDecForSorting(dto.Cat14);
                svm.CatInfo14 = dto.CatInfo14;

                svm.Cat15 = dto.Cat15;
                svm.CatDec15 = ConvertDecForSorting(dto.Cat15);
                svm.CatInfo15 = dto.CatInfo15;

                svm.Cat16 = dto.Cat16;
                svm.CatDec16 = ConvertDecForSorting(dto.Cat16);
                svm.CatInfo16 = dto.CatInfo16;

                svm.Cat17 = dto.Cat17;
                svm.CatDec17 = ConvertDecForSorting(dto.Cat17);
                svm.CatInfo17 = dto.CatInfo17;

                svm.Cat18 = dto.Cat18;
                svm.CatDec18 = ConvertDecForSorting(dto.Cat18);
                svm.CatInfo18 = dto.CatInfo18;

                svm.Cat19 = dto.Cat19;
                svm.CatDec19 = ConvertDecForSorting(dto.Cat19);
                svm.CatInfo19 = dto.CatInfo19;

                svm.Cat20 = dto.Cat20;
                svm.CatDec20 = ConvertDecForSorting(dto.Cat20);
                svm.CatInfo20 = dto.CatInfo20;

                // Same Yes/No mapping with the bool kept alongside as on student rows.
                svm.Flag1 = dto.Flag1 ? "Yes" : "No";
                svm.Flag1Bool = dto.Flag1;

                svm.Flag2 = dto.Flag2 ? "Yes" : "No";
                svm.Flag2Bool = dto.Flag2;

                svm.Flag3 = dto.Flag3 ? "Yes" : "No";
                svm.Flag3Bool = dto.Flag3;

                svm.Flag4 = dto.Flag4 ? "Yes" : "No";
                svm.Flag4Bool = dto.Flag4;

                svm.Flag5 = dto.Flag5 ? "Yes" : "No";
                svm.Flag5Bool = dto.Flag5;

                svm.Flag6 = dto.Flag6 ? "Yes" : "No";
                svm.Flag6Bool = dto.Flag6;

                svm.Flag7 = dto.Flag7 ? "Yes" : "No";
                svm.Flag7Bool = dto.Flag7;

                svm.Flag8 = dto.Flag8 ? "Yes" : "No";
                svm.Flag8Bool = dto.Flag8;

                svm.Flag9 = dto.Flag9 ? "Yes" : "No";
                svm.Flag9Bool = dto.Flag9;

                svm.Flag10 = dto.Flag10 ? "Yes" : "No";
                svm.Flag10Bool = dto.Flag10;

                svm.Flag11 = dto.Flag11 ? "Yes" : "No";
                svm.Flag11Bool = dto.Flag11;

                svm.Flag12 = dto.Flag12 ? "Yes" : "No";
                svm.Flag12Bool = dto.Flag12;

                // Flag13 to Flag18 are copied as they come, as on student rows.
                svm.Flag13 = dto.Flag13;
                svm.Flag14 = dto.Flag14;
                svm.Flag15 = dto.Flag15;
                svm.Flag16 = dto.Flag16;
                svm.Flag17 = dto.Flag17;
                svm.Flag18 = dto.Flag18;

                // The user-defined columns are copied as they stand, exactly as in the student
                // loader.
                svm.UserDefinedString1 = dto.UserDefinedString1;
                svm.UserDefinedString2 = dto.UserDefinedString2;
                svm.UserDefinedString3 = dto.UserDefinedString3;
                svm.UserDefinedString4 = dto.UserDefinedString4;
                svm.UserDefinedString5 = dto.UserDefinedString5;
                svm.UserDefinedString6 = dto.UserDefinedString6;
                svm.UserDefinedString7 = dto.UserDefinedString7;
                svm.UserDefinedString8 = dto.UserDefinedString8;

                svm.UserDefinedNumber = dto.UserDefinedNumber;
                svm.UserDefinedNumber2 = dto.UserDefinedNumber2;
                svm.UserDefinedDate = dto.UserDefinedDate;
                svm.UserDefinedDateString = dto.UserDefinedDateString;

                vmList.Add(svm);
            }

            // An empty input list returns this empty list.
            return vmList;

        }

        /// <summary>
        /// Returns null for null or empty text and otherwise the parsed decimal, so a blank cell
        /// has no sort value instead of 0. Parsing uses Convert.ToDecimal with the current culture:
        /// "2.85" gives 2.85 where '.' is the decimal separator, while text made only of spaces or
        /// containing letters throws FormatException, which is not caught here.
        /// </summary>
        private static decimal? ConvertDecForSorting(string numericValue)
        {
            // Starts as null so empty input falls straight through to the return.
            decimal? result = null;

            if (!string.IsNullOrEmpty(numericValue))
            {
                result = Convert.ToDecimal(numericValue);
            }

            return result;
        }

        /// <summary>
        /// Same null-on-empty rule as ConvertDecForSorting, but parses with Convert.ToInt32: "12"
        /// gives 12, "12.0" and "2.5" throw FormatException, and a number outside the Int32 range
        /// throws OverflowException.
        /// </summary>
        private static int? ConvertIntForSorting(string numericValue)
        {
            int? result = null;

            if (!string.IsNullOrEmpty(numericValue))
            {
                result = Convert.ToInt32(numericValue);
            }

            return result;
        }

        /// <summary>
        /// Builds a fixed-width text form with ten characters before the point and ten after, so
        /// that plain string comparison orders non-negative numbers with at most ten integer digits
        /// the same way numeric comparison does. Null and empty input both give "". The integer
        /// part is padded on the left and the fraction on the right, then each is cut to ten
        /// characters, so digits beyond ten on either side are dropped.
        /// </summary>
        private static string ConvertNumericForSorting(string numericValue)
        {
            // Convert number string to string for string based sorting
            // E.g. 2.85 = 0000000002.8500000000
            // E.g. 1 = 0000000001.0000000000

            string result = "";

            if (numericValue == null)
            {
                result = "";
            }
            else if (string.IsNullOrEmpty(numericValue))
            {
                result = "";
            }
            else
            {
                result = numericValue;

                string sLeft = "";
                string sRight = "";

                // Only the first '.' splits the text, and a comma separator is not recognised;
                // "2,5" is treated as all integer part and becomes 00000002,5.0000000000.
                if (result.Contains("."))
                {
                    int i = result.IndexOf(".");
                    sRight = result.Substring(i + 1);
                    sLeft = result.Substring(0, i);
                }
                else
                {
                    // With no point the whole text is the integer part and the fraction is empty,
                    // so "123" becomes 0000000123.0000000000.
                    sLeft = result;
                }

                // Adding ten zeros makes each part at least ten characters long, which Right and
                // Left need so their Substring calls stay in range.
                sLeft = "0000000000" + sLeft;
                sRight = sRight + "0000000000";

                // Right keeps the last ten characters, so an integer part of "12345678901" loses
                // its leading 1 and becomes 2345678901; Left keeps the first ten characters of the
                // fraction and drops any eleventh digit.
                sLeft = StudentDeltaGridViewModel.Right(sLeft, 10);
                sRight = StudentDeltaGridViewModel.Left(sRight, 10);

                result = sLeft + "." + sRight;
            }

            return result;
        }
        /// <summary>
        /// Returns the last length characters. length must be between 0 and value.Length, since
        /// Substring throws ArgumentOutOfRangeException otherwise, and value must not be null;
        /// Right("0000000002", 3) gives "002".
        /// </summary>
        public static string Right(string value, int length)
        {
            return value.Substring(value.Length - length);
        }
        /// <summary>
        /// Returns the first length characters under the same range rule; Left("8500000000", 2)
        /// gives "85".
        /// </summary>
        public static string Left(string value, int length)
        {
            return value.Substring(0, length);
        }
        
        #endregion Student fields
    }

}
