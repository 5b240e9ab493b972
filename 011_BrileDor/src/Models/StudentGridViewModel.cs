/*
 * Holds one row of a student performance grid and maps it to and from StudentDTO.
 * CopyDatabaseToViewModel builds one row per DTO. It copies the text fields, parses a few numeric
 * strings, and wraps every grade, effort grade, personal target grade and start grade in its own
 * StudentGradeViewModel with GradeID 0. CopyViewModelToDTO maps one edited row back into a smaller
 * DTO: it flattens grade objects to text, replaces null with "", and decides whether the start
 * grade was changed. That start-grade decision also reads the cached Grades setting
 * IsStartColsHidden. Grade objects need to be non-null on the way back, and
 * CopyDatabaseToViewModel always creates them.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.ComponentModel.DataAnnotations;
using System.Linq;
using System.Web;
using TC.DAL;

namespace BrileDor.Models
{
    using TC.DAL.DataMGT.DTO;
    using TC.DAL.Extensions;

    /// <summary>
    /// view model for kendo grid for student performance
    /// </summary>
    public class StudentGridViewModel
    {
        #region Columns

        /// <summary>
        /// Row key, kept out of scaffolded columns but carried with the row; CopyViewModelToDTO
        /// writes it back to StudentDTO.ID so the submitted DTO refers to the same record.
        /// </summary>
        [ScaffoldColumn(false)]
        public int ID { get; set; }

        /// <summary>
        /// Hidden value filled on load only; CopyViewModelToDTO does not copy it to the DTO.
        /// </summary>
        [ScaffoldColumn(false)]
        public int EnrolmentID { get; set; }

        /// <summary>
        /// Hidden flag taken from the DTO on load; it is not part of the DTO built by
        /// CopyViewModelToDTO.
        /// </summary>
        [ScaffoldColumn(false)]
        public bool IsStudentInSync { get; set; }

        /// <summary>
        /// Hidden like EnrolmentID and CourseID, but unlike them it is copied back to
        /// StudentDTO.GroupID when the row is submitted.
        /// </summary>
        [ScaffoldColumn(false)]
        public int GroupID { get; set; }

        /// <summary>
        /// Hidden value filled on load only; not sent back by CopyViewModelToDTO.
        /// </summary>
        [ScaffoldColumn(false)]
        public int CourseID { get; set; }


        [Display(Name = "Dummy")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string Dummy { get; set; }

        /// <summary>
        /// Read-only text copied from the DTO on load and not sent back.
        /// </summary>
        [Display(Name = "Academic Year")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string AcademicYear { get; set; }

        /// <summary>
        /// Not read from the DTO: CopyDatabaseToViewModel sets it to the fixed text "Cumulative" on
        /// every row.
        /// </summary>
        [Display(Name = "Start Points CUmulative")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string SPcum { get; set; }

        /// <summary>
        /// Also fixed rather than loaded: every row gets the text "InYear" in
        /// CopyDatabaseToViewModel.
        /// </summary>
        [Display(Name = "Start Points CUmulative")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string SPyear { get; set; }

        /// <summary>
        /// Filled from the DTO value through ToString() and copied back as the same string.
        /// </summary>
        [Display(Name = "StudentRef")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string StudentRef { get; set; }

        [Display(Name = "Surname")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string Surname { get; set; }

        [Display(Name = "Forenames")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string Forenames { get; set; }

        /// <summary>
        /// Nullable so a blank DTO age can show as empty. On load, "" or null becomes null and "17"
        /// becomes 17. On save, null becomes "" and 17 becomes "17".
        /// </summary>
        [Display(Name = "Age")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public int? Age { get; set; }

        /// <summary>
        /// Display text for DOB: "" when the DTO has no date, otherwise the result of the
        /// ToOnegradeDateString extension from TC.DAL.Extensions.
        /// </summary>
        [Display(Name = "DOB")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string DOBstring { get; set; }

        /// <summary>
        /// Raw date kept next to DOBstring and left null when the DTO has none; the format shows
        /// day/month/year with time and is applied in edit mode too.
        /// </summary>
        [Display(Name = "DOB")]
        [DataType(DataType.DateTime)]
        [DisplayFormat(DataFormatString = "{0:dd/MM/yyyy hh:mm:ss}", ApplyFormatInEditMode = true)]
        [Editable(false)]
        public DateTime? DOB { get; set; }

        [Display(Name = "Gender")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string Gender { get; set; }

        /// <summary>
        /// Read-only text copied from the DTO on load; CopyViewModelToDTO does not send it back.
        /// </summary>
        [Display(Name = "CurrentYear")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string CurrentYear { get; set; }


        /// <summary>
        /// Copied both ways unchanged, like Gender and the group, course and learning aim codes and
        /// titles below.
        /// </summary>
        [Display(Name = "Ethnicity")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string Ethnicity { get; set; }

        [Display(Name = "Group Code")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string GroupCode { get; set; }

        [Display(Name = "Group Title")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string GroupTitle { get; set; }

        [Display(Name = "Course Code")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string CourseCode { get; set; }

        [Display(Name = "Course Title")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string CourseTitle { get; set; }

        [Display(Name = "LearningAim Ref")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string LearningAimRef { get; set; }

        [Display(Name = "LearningAim Title")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string LearningAimTitle { get; set; }

        /// <summary>
        /// DepartmentName, Qualification and QualificationDescription are loaded from the DTO but
        /// not copied back.
        /// </summary>
        [Display(Name = "Department Name")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string DepartmentName { get; set; }

        [Display(Name = "Qualification")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string Qualification { get; set; }

        [Display(Name = "QualificationDescription")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string QualificationDescription { get; set; }

        /// <summary>
        /// Loaded as text from the DTO, but CopyViewModelToDTO never reads it: it sets the DTO's
        /// StartPoints itself, to "0" or to the points of a newly picked start grade.
        /// </summary>
        [Display(Name = "StartPoints")]
        [Editable(false)]
        public string StartPoints { get; set; }

        [Display(Name = "StartPointsInfo")]
        [Editable(false)]
        public string StartPointsInfo { get; set; }

        /// <summary>
        /// InitialStart and the Cumulative values below are read-only strings copied one-to-one
        /// from the DTO on load and not sent back.
        /// </summary>
        [Editable(false)]
        public string InitialStart { get; set; }

        [Editable(false)]
        public string CumulativeStartPoints { get; set; }

        [Editable(false)]
        public string CumulativeProgress { get; set; }

        [Editable(false)]
        public string CumulativeCappedProgress { get; set; }

        [Editable(false)]
        public string CumulativeStartQOE_HighestGrade { get; set; }

        [Editable(false)]
        public string CumulativeStartQOE_HighestQualType { get; set; }

        [Editable(false)]
        public string CumulativeStartInfo { get; set; }

        [Editable(false)]
        public string CumulativeMaxPotentialProgress { get; set; }

        [Editable(false)]
        public string CumulativeTargetGrade { get; set; }

        [Editable(false)]
        public string CumulativeTargetPoints { get; set; }

        /// <summary>
        /// Along with CumulativeIYProgress1 to 12, numbered like the grade, points and notes slots;
        /// all are load-only strings.
        /// </summary>
        [Editable(false)]
        public string CumulativeIYProgressMostRecent { get; set; }
        [Editable(false)]
        public string CumulativeIYProgress1 { get; set; }
        [Editable(false)]
        public string CumulativeIYProgress2 { get; set; }
        [Editable(false)]
        public string CumulativeIYProgress3 { get; set; }
        [Editable(false)]
        public string CumulativeIYProgress4 { get; set; }
        [Editable(false)]
        public string CumulativeIYProgress5 { get; set; }
        [Editable(false)]
        public string CumulativeIYProgress6 { get; set; }
        [Editable(false)]
        public string CumulativeIYProgress7 { get; set; }
        [Editable(false)]
        public string CumulativeIYProgress8 { get; set; }
        [Editable(false)]
        public string CumulativeIYProgress9 { get; set; }
        [Editable(false)]
        public string CumulativeIYProgress10 { get; set; }
        [Editable(false)]
        public string CumulativeIYProgress11 { get; set; }
        [Editable(false)]
        public string CumulativeIYProgress12 { get; set; }

        /// <summary>
        /// Start-grade editor value. On load its GradeName is seeded from the DTO's
        /// OverrideStartGrade, which also fills OverrideStartGrade, so the two start out equal.
        /// CopyViewModelToDTO compares them to detect a newly picked start grade and takes its
        /// Points as the new StartPoints.
        /// </summary>
        [DisplayName("StartGradeOb")]
        public StudentGradeViewModel StartGradeOb { get; set; }

        /// <summary>
        /// Read-only copy of the loaded start grade; CopyViewModelToDTO writes it back unchanged
        /// unless StartGradeOb now holds a different grade name, in which case that name replaces
        /// it.
        /// </summary>
        [Display(Name = "Override StartGrade")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string OverrideStartGrade { get; set; }

        /// <summary>
        /// Copied both ways without change; the start-grade check does not touch it.
        /// </summary>
        [Display(Name = "StartGrade")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string QoEStartGrade { get; set; }

        /// <summary>
        /// StartQualType, MaximumAvailablePoints, MaxPotentialProgress, TargetGrade and
        /// TargetPoints are load-only strings.
        /// </summary>
        [Display(Name = "StartQualType")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string StartQualType { get; set; }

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
        /// Parsed from the DTO string with Convert.ToDecimal only when it is non-empty, so "" or
        /// null leaves it null. Parsing follows the current culture. It is written back with
        /// Convert.ToString, or "" when null.
        /// </summary>
        [Display(Name = "QoE Pts")]
        [Editable(false)]
        public decimal? QOEPoints { get; set; }

        /// <summary>
        /// Parsed with Convert.ToInt32 only when the DTO text is non-empty; otherwise stays null.
        /// Not sent back.
        /// </summary>
        [Display(Name = "CountOfMappedQOE")]
        [Editable(false)]
        public int? CountOfMappedQOE { get; set; }

        /// <summary>
        /// Mirrors the DTO's MostRecentCollegeEstGrade in both mapping directions, while NTGplus
        /// mirrors MostRecentCollegeEstGradeInflated.
        /// </summary>
        [Display(Name = "NTG")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string NTG { get; set; }

        [Display(Name = "NTG+")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string NTGplus { get; set; }

        /// <summary>
        /// Personal target grade as a grade object. On load its IsNoGrade is the string "true" when
        /// VA_Type upper-cased equals "NOGRADE", else "false". Only GradeName is sent back, as
        /// PersonalTargetGrade, with null sent as "".
        /// </summary>
        [DisplayName("PTG")]
        public StudentGradeViewModel PTGGradeOb { get; set; }

        /// <summary>
        /// UIHint names the editor template for this slot. Grade objects 1 to 12 load with GradeID
        /// 0 and the DTO's grade text as GradeName; only GradeName goes back, so the grade text
        /// round-trips whatever GradeID holds.
        /// </summary>
        [UIHint("DynamicGradeDDL1")]
        [DisplayName("Grade 1")]
        public StudentGradeViewModel GradeOb1 { get; set; }
        /// <summary>
        /// Effort grades load the DTO text into GradeName, but CopyViewModelToDTO sends
        /// GradeID.ToString() whenever GradeName is not null. So the DTO gets an ID string, such as
        /// "0" for an object that still has its load-time GradeID, and "" only when GradeName is
        /// null.
        /// </summary>
        [DisplayName("Effort Grade 1")]
        public StudentGradeViewModel EffortGradeOb1 { get; set; }

        /// <summary>
        /// Same as GradeOb1 with its own template, and on load this slot alone also gets
        /// DisplayGradeName set to the DTO's grade text.
        /// </summary>
        [UIHint("DynamicGradeDDL2")]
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

        /// <summary>
        /// Points1 to Points12 are marked editable and loaded from the DTO, but CopyViewModelToDTO
        /// does not copy any of them back.
        /// </summary>
        [Display(Name = "Points1")]
        [DataType(DataType.Text)]
        [Editable(true)]
        public string Points1 { get; set; }

        [Display(Name = "Points2")]
        [DataType(DataType.Text)]
        [Editable(true)]
        public string Points2 { get; set; }

        [Display(Name = "Points3")]
        [DataType(DataType.Text)]
        [Editable(true)]
        public string Points3 { get; set; }

        [Display(Name = "Points4")]
        [DataType(DataType.Text)]
        [Editable(true)]
        public string Points4 { get; set; }

        [Display(Name = "Points5")]
        [DataType(DataType.Text)]
        [Editable(true)]
        public string Points5 { get; set; }

        [Display(Name = "Points6")]
        [DataType(DataType.Text)]
        [Editable(true)]
        public string Points6 { get; set; }

        [Display(Name = "Points7")]
        [DataType(DataType.Text)]
        [Editable(true)]
        public string Points7 { get; set; }

        [Display(Name = "Points8")]
        [DataType(DataType.Text)]
        [Editable(true)]
        public string Points8 { get; set; }

        [Display(Name = "Points9")]
        [DataType(DataType.Text)]
        [Editable(true)]
        public string Points9 { get; set; }

        [Display(Name = "Points10")]
        [DataType(DataType.Text)]
        [Editable(true)]
        public string Points10 { get; set; }

        [Display(Name = "Points11")]
        [DataType(DataType.Text)]
        [Editable(true)]
        public string Points11 { get; set; }

        [Display(Name = "Points12")]
        [DataType(DataType.Text)]
        [Editable(true)]
        public string Points12 { get; set; }

        /// <summary>
        /// Parsed with Convert.ToDecimal only when the DTO text is non-empty, otherwise null;
        /// load-only.
        /// </summary>
        [Display(Name = "PriorAttainmentKS4")]
        [DataType(DataType.Text)]
        [Editable(true)]
        public decimal? PriorAttainmentKS4 { get; set; }

        /// <summary>
        /// StartInfo and MostRecentIYPoints are read-only strings copied from the DTO on load.
        /// </summary>
        [Display(Name = "StartInfo")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string StartInfo { get; set; }

        [Display(Name = "MostRecentIYPoints")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string MostRecentIYPoints { get; set; }

        /// <summary>
        /// Text as loaded. IYProgressMostRecentDec holds the same value parsed as a decimal when
        /// the text is non-empty, e.g. "1.25" gives 1.25 where '.' is the culture's decimal
        /// separator.
        /// </summary>
        [Display(Name = "IYProgressMostRecent")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string IYProgressMostRecent { get; set; }

        /// <summary>
        /// Stays null when the DTO text is null or empty; neither form is sent back.
        /// </summary>
        [Display(Name = "IYProgressMostRecent")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public decimal? IYProgressMostRecentDec { get; set; }

        /// <summary>
        /// CappedProgress, CappedPoints and Progress are load-only strings.
        /// </summary>
        [Display(Name = "CappedProgress")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string CappedProgress { get; set; }

        [Display(Name = "CappedPoints")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string CappedPoints { get; set; }

        [Display(Name = "Progress")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string Progress { get; set; }

        /// <summary>
        /// Notes1 to Notes12 are editable and round-trip: loaded as-is, and sent back with null
        /// replaced by "" so no note in the built DTO is null.
        /// </summary>
        [Display(Name = "Notes1")]
        [DataType(DataType.Text)]
        [Editable(true)]
        public string Notes1 { get; set; }

        [Display(Name = "Notes2")]
        [DataType(DataType.Text)]
        [Editable(true)]
        public string Notes2 { get; set; }

        [Display(Name = "Notes3")]
        [DataType(DataType.Text)]
        [Editable(true)]
        public string Notes3 { get; set; }

        [Display(Name = "Notes4")]
        [DataType(DataType.Text)]
        [Editable(true)]
        public string Notes4 { get; set; }

        [Display(Name = "Notes5")]
        [DataType(DataType.Text)]
        [Editable(true)]
        public string Notes5 { get; set; }

        [Display(Name = "Notes6")]
        [DataType(DataType.Text)]
        [Editable(true)]
        public string Notes6 { get; set; }

        [Display(Name = "Notes7")]
        [DataType(DataType.Text)]
        [Editable(true)]
        public string Notes7 { get; set; }

        [Display(Name = "Notes8")]
        [DataType(DataType.Text)]
        [Editable(true)]
        public string Notes8 { get; set; }

        [Display(Name = "Notes9")]
        [DataType(DataType.Text)]
        [Editable(true)]
        public string Notes9 { get; set; }

        [Display(Name = "Notes10")]
        [DataType(DataType.Text)]
        [Editable(true)]
        public string Notes10 { get; set; }

        [Display(Name = "Notes11")]
        [DataType(DataType.Text)]
        [Editable(true)]
        public string Notes11 { get; set; }

        [Display(Name = "Notes12")]
        [DataType(DataType.Text)]
        [Editable(true)]
        public string Notes12 { get; set; }

        /// <summary>
        /// CompletionDescription and CompletionID are copied both ways without change.
        /// </summary>
        [Display(Name = "Completion Description")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string CompletionDescription { get; set; }

        [Display(Name = "CompletionID")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string CompletionID { get; set; }

        /// <summary>
        /// NVQLevel and the outcome ID and description are load-only.
        /// </summary>
        [Display(Name = "Level")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string NVQLevel { get; set; }

        [Display(Name = "Outcome ID")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string OutcomeID { get; set; }

        [Display(Name = "Outcome Description")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string OutcomeDescription { get; set; }

        /// <summary>
        /// The text forms of in-year and final value added and their vsNat variants are copied both
        /// ways; the decimal forms are loaded only.
        /// </summary>
        [Display(Name = "InYearValueAdded")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string InYearValueAdded { get; set; }

        /// <summary>
        /// Taken from the DTO's decimal value as-is, with no parsing of the text form.
        /// </summary>
        [Display(Name = "InYearValueAdded")]
        [Editable(false)]
        public decimal? InYearValueAddedDec { get; set; }

        /// <summary>
        /// This indicator and its cumulative and enrolment-grade variants are load-only strings.
        /// </summary>
        [Display(Name = "AboveBelowOnTargetIndicator")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string AboveBelowOnTargetIndicator { get; set; }

        [Display(Name = "AboveBelowOnTargetIndicator")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string CumulativeAboveBelowOnTargetIndicator { get; set; }

        [Display(Name = "AboveBelowOnTargetIndicator_EnrolmentGrade")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string AboveBelowOnTargetIndicator_EnrolmentGrade { get; set; }

        [Display(Name = "AboveBelowOnTargetIndicator_EnrolmentGrade")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string CumulativeAboveBelowOnTargetIndicator_EnrolmentGrade { get; set; }

        [Display(Name = "InYearValueAdddedvsNat")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string InYearValueAdddedvsNat { get; set; }

        [Display(Name = "FinalValueAdded")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string FinalValueAdded { get; set; }

        [Display(Name = "FinalValueAddedDec")]
        [Editable(false)]
        public decimal? FinalValueAddedDec { get; set; }


        [Display(Name = "FinalValueAdded")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string FinalValueAddedvsNat { get; set; }

        /// <summary>
        /// Copied both ways. On load it is upper-cased to set PTGGradeOb.IsNoGrade, so it must not
        /// be null there. CopyViewModelToDTO compares productType with "VA", not this field.
        /// </summary>
        [Display(Name = "VA Type")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string VA_Type { get; set; }

        [Display(Name = "EM Type")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string EM_Type { get; set; }

        [Display(Name = "Cohort")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string Cohort { get; set; }

        /// <summary>
        /// Duration, Size, Cohort and the date strings arrive already formatted from the DTO and
        /// are shown as-is, never parsed or sent back.
        /// </summary>
        [Display(Name = "Duration")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string Duration { get; set; }

        [Display(Name = "Size")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string Size { get; set; }

        [Display(Name = "Start Date")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string StartDatestring { get; set; }

        [Display(Name = "Planned End Date")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string PlannedEndDatestring { get; set; }

        [Display(Name = "Actual End Date")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string ActualEndDatestring { get; set; }

        /// <summary>
        /// Final grade text, load-only.
        /// </summary>
        [Display(Name = "Final Grade")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string EnrolmentGrade { get; set; }

        /// <summary>
        /// The two popup texts and OriginOfQOEText are load-only strings taken from the DTO.
        /// </summary>
        [Display(Name = "InyearValueAddedPopupInfo")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string InyearValueAddedPopupInfo { get; set; }

        [Display(Name = "FinalValueAddedPopupInfo")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string FinalValueAddedPopupInfo { get; set; }

        [Display(Name = "OriginOfQOEText")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string OriginOfQOEText { get; set; }

        /// <summary>
        /// Set from the DTO on load; it has no display attributes.
        /// </summary>
        public decimal? MostRecentCollegeEstPoints { get; set; }

        [Display(Name = "MostRecentCollegeEstPoints")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public decimal? MostRecentCollegeEstPoints2dp { get; set; }

        [Display(Name = "MostRecentCollegeEstGrade")]
        [DataType(DataType.Text)]
        [Editable (false)]
        public string MostRecentCollegeEstGrade { get; set; }

        /// <summary>
        /// Load-only value with no display attributes.
        /// </summary>
        public string MostRecentNationalDataYear { get; set; }

        [Display(Name = "IYMostRecentGrade")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string IYMostRecentGrade { get; set; }

        [Display(Name = "IYMostRecentPoints")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public decimal? IYMostRecentPoints { get; set; }

        [Display(Name = "IYMostRecent_vs_RecentTarget2dp")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public decimal? IYMostRecent_vs_RecentTarget2dp { get; set; }

        [Display(Name = "IYMostRecent_vs_RecentTarget_NationalBanding")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string IYMostRecent_vs_RecentTarget_NationalBanding { get; set; }

        /// <summary>
        /// The six below/above/at target values are plain strings copied from the DTO on load and
        /// not sent back.
        /// </summary>
        public string MostRecentBelowTarget { get; set; }

        public string MostRecentAboveTarget { get; set; }

        public string MostRecentAtTarget { get; set; }

        public string EnrolmentGradeBelowTarget { get; set; }

        public string EnrolmentGradeAboveTarget { get; set; }

        public string EnrolmentGradeAtTarget { get; set; }

        /// <summary>
        /// The counts are held as strings exactly as the DTO supplies them; none is parsed or sent
        /// back.
        /// </summary>
        [Display(Name = "NumCont")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string NumCont { get; set; }

        [Display(Name = "NumComp")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string NumComp { get; set; }

        [Display(Name = "NumWD")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string NumWD { get; set; }

        [Display(Name = "WDNumDays")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string WDNumDays { get; set; }

        [Display(Name = "NumApproved")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string NumApproved { get; set; }

        [Display(Name = "Approved")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string Approved { get; set; }

        #endregion

        #region mapping to dto

        /// <summary>
        /// copy viewmodel to dto for submitting back to the server
        /// </summary>
        /// <param name="productType"></param>
        /// <param name="vm"></param>
        /// <returns></returns>
        public static StudentDTO CopyViewModelToDTO(string productType, StudentGridViewModel vm)
        {
            // When vm is null the DTO is returned as newly constructed, with none of the
            // assignments below applied.
            var c = new StudentDTO();

            if (vm != null)
            {
                c.ID = vm.ID;
                c.VA_Type = vm.VA_Type;
                c.EM_Type = vm.EM_Type;
                c.StudentRef = vm.StudentRef;
                c.Forenames = vm.Forenames;
                c.Surname = vm.Surname;
                // Turns the nullable age back into text: null gives "" and 17 gives "17".
                if (!vm.Age.HasValue)
                {
                    c.Age = "";
                }
                else
                {
                    c.Age = vm.Age.ToString();
                }
                c.Gender = vm.Gender;
                c.Ethnicity = vm.Ethnicity;
                c.GroupID = vm.GroupID;
                c.GroupCode = vm.GroupCode;
                c.GroupTitle = vm.GroupTitle;
                c.CourseCode = vm.CourseCode;
                c.CourseTitle = vm.CourseTitle;
                c.LearningAimRef = vm.LearningAimRef;
                c.LearningAimTitle = vm.LearningAimTitle;

                // Defaults to "" and is overwritten only when a value exists, e.g. 12.5 becomes
                // "12.5" under a culture using '.' as decimal separator.
                c.QOEPoints = "";
                if (vm.QOEPoints.HasValue) { c.QOEPoints = Convert.ToString(vm.QOEPoints); }

                //map NTG to MostRecentCollegeEstGrade
                c.MostRecentCollegeEstGrade = vm.NTG;

                //map NTG+ to MostRecentCollegeEstGradeInflated
                c.MostRecentCollegeEstGradeInflated = vm.NTGplus;

                // Only the text forms of value added are sent back; the decimal forms stay on the
                // view model.
                c.InYearValueAdded = vm.InYearValueAdded;
                c.InYearValueAdddedvsNat = vm.InYearValueAdddedvsNat;
                c.FinalValueAdded = vm.FinalValueAdded;
                c.FinalValueAddedvsNat = vm.FinalValueAddedvsNat;
                c.CompletionDescription = vm.CompletionDescription;
                c.CompletionID = vm.CompletionID;

                // Defaults for the start-grade fields: no change flagged and StartPoints "0". The
                // block below overrides them only when a different start grade was picked.
                c.IsStartGradeChanged = false;
                c.StartPoints = "0";
                // Starts as the loaded start grade; replaced below only when StartGradeOb names a
                // different grade.
                c.OverrideStartGrade = vm.OverrideStartGrade;
                c.QoEStartGrade = vm.QoEStartGrade;

                // Runs only when productType is not "VA" and the cached Grades setting does not
                // hide the start columns; otherwise the defaults above stand. StartGradeOb is
                // dereferenced only inside this branch, so it must be non-null only here.
                if ((productType != "VA") && (!BrileDor.Cache.DataCache.Grades.IsStartColsHidden()))
                {
                    // Both stay empty when StartGradeOb has no GradeName, so a null name compares
                    // as "" below.
                    string gradeNameForPoints = "";
                    string pointsForPoints = "";
                    if(vm.StartGradeOb.GradeName != null)
                    {
                        gradeNameForPoints = vm.StartGradeOb.GradeName;
                        pointsForPoints = vm.StartGradeOb.Points.ToString();
                    }

                    // Skips rows where both the loaded and the picked start grade are null or
                    // empty, so an untouched blank row keeps IsStartGradeChanged false.
                    if (!String.IsNullOrEmpty(vm.OverrideStartGrade) || !String.IsNullOrEmpty(gradeNameForPoints)) 
                    {
                        // Ordinal, case-sensitive test. Loaded "C" and picked "B" with Points 40
                        // gives IsStartGradeChanged true, StartPoints "40" and OverrideStartGrade
                        // "B". Loaded "C" with no pick gives the flag with StartPoints "" and
                        // OverrideStartGrade "". Equal names keep StartPoints "0".
                        if (vm.OverrideStartGrade != gradeNameForPoints)
                        {
                            c.IsStartGradeChanged = true;
                            c.StartPoints = pointsForPoints;
                            c.OverrideStartGrade = gradeNameForPoints;
                        }
                    }
                }

                // PTGGradeOb must be non-null here, since GradeName is read without a check; a
                // null name is sent as "".
                if (vm.PTGGradeOb.GradeName == null)
                {
                    c.PersonalTargetGrade = "";
                }
                else
                {
                    c.PersonalTargetGrade = vm.PTGGradeOb.GradeName;
                }

                // Each GradeOb from 1 to 12 must be non-null, because GradeName is read directly;
                // a null name is sent as "" and any other name as-is.
                if (vm.GradeOb1.GradeName == null)
                {
                    c.Grade1 = "";
                }
                else
                {
                    c.Grade1 = vm.GradeOb1.GradeName;
                }

                if (vm.GradeOb2.GradeName == null)
                {
                    c.Grade2 = "";
                }
                else
                {
                    c.Grade2 = vm.GradeOb2.GradeName;
                }

                if (vm.GradeOb3.GradeName == null)
                {
                    c.Grade3 = "";
                }
                else
                {
                    c.Grade3 = vm.GradeOb3.GradeName;
                }

                if (vm.GradeOb4.GradeName == null)
                {
                    c.Grade4 = "";
                }
                else
                {
                    c.Grade4 = vm.GradeOb4.GradeName;
                }

                if (vm.GradeOb5.GradeName == null)
                {
                    c.Grade5 = "";
                }
                else
                {
                    c.Grade5 = vm.GradeOb5.GradeName;
                }

                if (vm.GradeOb6.GradeName == null)
                {
                    c.Grade6 = "";
                }
                else
                {
                    c.Grade6 = vm.GradeOb6.GradeName;
                }

                if (vm.GradeOb7.GradeName == null)
                {
                    c.Grade7 = "";
                }
                else
                {
                    c.Grade7 = vm.GradeOb7.GradeName;
                }

                if (vm.GradeOb8.GradeName == null)
                {
                    c.Grade8 = "";
                }
                else
                {
                    c.Grade8 = vm.GradeOb8.GradeName;
                }

                if (vm.GradeOb9.GradeName == null)
                {
                    c.Grade9 = "";
                }
                else
                {
                    c.Grade9 = vm.GradeOb9.GradeName;
                }

                if (vm.GradeOb10.GradeName == null)
                {
                    c.Grade10 = "";
                }
                else
                {
                    c.Grade10 = vm.GradeOb10.GradeName;
                }
                if (vm.GradeOb11.GradeName == null)
                {
                    c.Grade11 = "";
                }
                else
                {
                    c.Grade11 = vm.GradeOb11.GradeName;
                }

                if (vm.GradeOb12.GradeName == null)
                {
                    c.Grade12 = "";
                }
                else
                {
                    c.Grade12 = vm.GradeOb12.GradeName;
                }

                // Effort grades test GradeName for null but send GradeID as text, so a named
                // effort grade is submitted by its ID, not its name.
                if (vm.EffortGradeOb1.GradeName == null)
                {
                    c.EffortGrade1 = "";
                }
                else
                {
                    c.EffortGrade1 = vm.EffortGradeOb1.GradeID.ToString();
                }

                if (vm.EffortGradeOb2.GradeName == null)
                {
                    c.EffortGrade2 = "";
                }
                else
                {
                    c.EffortGrade2 = vm.EffortGradeOb2.GradeID.ToString();
                }

                if (vm.EffortGradeOb3.GradeName == null)
                {
                    c.EffortGrade3 = "";
                }
                else
                {
                    c.EffortGrade3 = vm.EffortGradeOb3.GradeID.ToString();
                }

                if (vm.EffortGradeOb4.GradeName == null)
                {
                    c.EffortGrade4 = "";
                }
                else
                {
                    c.EffortGrade4 = vm.EffortGradeOb4.GradeID.ToString();
                }

                if (vm.EffortGradeOb5.GradeName == null)
                {
                    c.EffortGrade5 = "";
                }
                else
                {
                    c.EffortGrade5 = vm.EffortGradeOb5.GradeID.ToString();
                }

                if (vm.EffortGradeOb6.GradeName == null)
                {
                    c.EffortGrade6 = "";
                }
                else
                {
                    c.EffortGrade6 = vm.EffortGradeOb6.GradeID.ToString();
                }

                if (vm.EffortGradeOb7.GradeName == null)
                {
                    c.EffortGrade7 = "";
                }
                else
                {
                    c.EffortGrade7 = vm.EffortGradeOb7.GradeID.ToString();
                }

                if (vm.EffortGradeOb8.GradeName == null)
                {
                    c.EffortGrade8 = "";
                }
                else
                {
                    c.EffortGrade8 = vm.EffortGradeOb8.GradeID.ToString();
                }

                if (vm.EffortGradeOb9.GradeName == null)
                {
                    c.EffortGrade9 = "";
                }
                else
                {
                    c.EffortGrade9 = vm.EffortGradeOb9.GradeID.ToString();
                }

                if (vm.EffortGradeOb10.GradeName == null)
                {
                    c.EffortGrade10 = "";
                }
                else
                {
                    c.EffortGrade10 = vm.EffortGradeOb10.GradeID.ToString();
                }

                if (vm.EffortGradeOb11.GradeName == null)
                {
                    c.EffortGrade11 = "";
                }
                else
                {
                    c.EffortGrade11 = vm.EffortGradeOb11.GradeID.ToString();
                }

                if (vm.EffortGradeOb12.GradeName == null)
                {
                    c.EffortGrade12 = "";
                }
                else
                {
                    c.EffortGrade12 = vm.EffortGradeOb12.GradeID.ToString();
                }

                // Notes are sent as-is, with null turned into "".
                if (vm.Notes1 == null)
                {
                    c.Notes1 = "";
                }
                else
                {
                    c.Notes1 = vm.Notes1;
                }

                if (vm.Notes2 == null)
                {
                    c.Notes2 = "";
                }
                else
                {
                    c.Notes2 = vm.Notes2;
                }

                if (vm.Notes3 == null)
                {
                    c.Notes3 = "";
                }
                else
                {
                    c.Notes3 = vm.Notes3;
                }

                if (vm.Notes4 == null)
                {
                    c.Notes4 = "";
                }
                else
                {
                    c.Notes4 = vm.Notes4;
                }

                if (vm.Notes5 == null)
                {
                    c.Notes5 = "";
                }
                else
                {
                    c.Notes5 = vm.Notes5;
                }

                if (vm.Notes6 == null)
                {
                    c.Notes6 = "";
                }
                else
                {
                    c.Notes6 = vm.Notes6;
                }

                if (vm.Notes7 == null)
                {
                    c.Notes7 = "";
                }
                else
                {
                    c.Notes7 = vm.Notes7;
                }

                if (vm.Notes8 == null)
                {
                    c.Notes8 = "";
                }
                else
                {
                    c.Notes8 = vm.Notes8;
                }

                if (vm.Notes9 == null)
                {
                    c.Notes9 = "";
                }
                else
                {
                    c.Notes9 = vm.Notes9;
                }

                if (vm.Notes10 == null)
                {
                    c.Notes10 = "";
                }
                else
                {
                    c.Notes10 = vm.Notes10;
                }

                if (vm.Notes11 == null)
                {
                    c.Notes11 = "";
                }
                else
                {
                    c.Notes11 = vm.Notes11;
                }

                if (vm.Notes12 == null)
                {
                    c.Notes12 = "";
                }
                else
                {
                    c.Notes12 = vm.Notes12;
                }
            }
            // Returns the DTO to the caller, which submits it; the view model itself is not
            // changed.
            return c;
        }

        /// <summary>
        /// map list of dtos from the database to grid view models
        /// </summary>
        public static List<StudentGridViewModel> CopyDatabaseToViewModel(List<StudentDTO> dtoList)
        {
            // One view model per DTO, in list order; an empty list gives an empty result, and a
            // null dtoList throws when the foreach starts.
            var c = new List<StudentGridViewModel>();

            foreach (var d in dtoList)
            {
                // A fresh row per DTO, so no grade object is shared between rows.
                var vm = new StudentGridViewModel();

                vm.ID = d.ID;
                vm.EnrolmentID = d.EnrolmentID;
                vm.IsStudentInSync = d.IsStudentInSync;
                vm.GroupID = d.GroupID;
                vm.CourseID = d.CourseID;
                vm.AcademicYear = d.AcademicYear;
                vm.CurrentYear = d.CurrentYear;

                // Fixed labels, not DTO values; every row gets the same two texts.
                vm.SPcum = "Cumulative";
                vm.SPyear = "InYear";
                vm.VA_Type = d.VA_Type;
                vm.EM_Type = d.EM_Type;
                // Converted with ToString() so the view model always holds text.
                vm.StudentRef = d.StudentRef.ToString();
                vm.Forenames = d.Forenames;
                vm.Surname = d.Surname;
                // Null or empty age stays null. Otherwise Convert.ToInt32 parses it, e.g. "17"
                // gives 17; non-numeric text throws FormatException and stops the whole list.
                if(String.IsNullOrEmpty(d.Age))
                {
                    vm.Age = null;
                }
                else
                {
                    vm.Age = Convert.ToInt32(d.Age);
                }
                // DOBstring defaults to "" and DOB stays null unless the DTO has a date.
                vm.DOBstring = "";
                if (d.DOB.HasValue)
                {
                    vm.DOB= d.DOB;
                    vm.DOBstring = d.DOB.Value.ToOnegradeDateString();
                }
                vm.Gender = d.Gender;
                vm.Ethnicity = d.Ethnicity;
                vm.GroupCode = d.GroupCode;
                vm.GroupTitle = d.GroupTitle;
                vm.CourseCode = d.CourseCode;
                vm.CourseTitle = d.CourseTitle;
                vm.LearningAimRef = d.LearningAimRef;
                vm.LearningAimTitle = d.LearningAimTitle;
                vm.DepartmentName = d.DepartmentName;
                vm.Qualification = d.Qualification;
                vm.QualificationDescription = d.QualificationDescription;

                // Every grade slot gets its own StudentGradeViewModel with GradeID 0 and the DTO
                // text as GradeName. None is left null, which CopyViewModelToDTO needs because it
                // reads GradeName without a null check.
                StudentGradeViewModel gr1 = new StudentGradeViewModel();
                gr1.GradeID = 0;
                gr1.GradeName = d.Grade1;
                vm.GradeOb1 = gr1;

                // Only slot 2 also sets DisplayGradeName, to the same text as GradeName.
                StudentGradeViewModel gr2 = new StudentGradeViewModel();
                gr2.GradeID = 0;
                gr2.GradeName = d.Grade2;
                gr2.DisplayGradeName = d.Grade2;
                vm.GradeOb2 = gr2;

                StudentGradeViewModel gr3 = new StudentGradeViewModel();
                gr3.GradeID = 0;
                gr3.GradeName = d.Grade3;
                vm.GradeOb3 = gr3;

                StudentGradeViewModel gr4 = new StudentGradeViewModel();
                gr4.GradeID = 0;
                gr4.GradeName = d.Grade4;
                vm.GradeOb4 = gr4;

                StudentGradeViewModel gr5 = new StudentGradeViewModel();
                gr5.GradeID = 0;
                gr5.GradeName = d.Grade5;
                vm.GradeOb5 = gr5;

                StudentGradeViewModel gr6 = new StudentGradeViewModel();
                gr6.GradeID = 0;
                gr6.GradeName = d.Grade6;
                vm.GradeOb6 = gr6;

                StudentGradeViewModel gr7 = new StudentGradeViewModel();
                gr7.GradeID = 0;
                gr7.GradeName = d.Grade7;
                vm.GradeOb7 = gr7;

                StudentGradeViewModel gr8 = new StudentGradeViewModel();
                gr8.GradeID = 0;
                gr8.GradeName = d.Grade8;
                vm.GradeOb8 = gr8;

                StudentGradeViewModel gr9 = new StudentGradeViewModel();
                gr9.GradeID = 0;
                gr9.GradeName = d.Grade9;
                vm.GradeOb9 = gr9;

                StudentGradeViewModel gr10 = new StudentGradeViewModel();
                gr10.GradeID = 0;
                gr10.GradeName = d.Grade10;
                vm.GradeOb10 = gr10;

                StudentGradeViewModel gr11 = new StudentGradeViewModel();
                gr11.GradeID = 0;
                gr11.GradeName = d.Grade11;
                vm.GradeOb11 = gr11;

                StudentGradeViewModel gr12 = new StudentGradeViewModel();
                gr12.GradeID = 0;
                gr12.GradeName = d.Grade12;
                vm.GradeOb12 = gr12;

                // Effort grades are built the same way, holding the DTO text as GradeName and 0 as
                // GradeID; CopyViewModelToDTO later sends GradeID, not this name.
                StudentGradeViewModel gre1 = new StudentGradeViewModel();
                gre1.GradeID = 0;
                gre1.GradeName = d.EffortGrade1;
                vm.EffortGradeOb1 = gre1;

                StudentGradeViewModel gre2 = new StudentGradeViewModel();
                gre2.GradeID = 0;
                gre2.GradeName = d.EffortGrade2;
                vm.EffortGradeOb2 = gre2;

                StudentGradeViewModel gre3 = new StudentGradeViewModel();
                gre3.GradeID = 0;
                gre3.GradeName = d.EffortGrade3;
                vm.EffortGradeOb3 = gre3;

                StudentGradeViewModel gre4 = new StudentGradeViewModel();
                gre4.GradeID = 0;
                gre4.GradeName = d.EffortGrade4;
                vm.EffortGradeOb4 = gre4;

                StudentGradeViewModel gre5 = new StudentGradeViewModel();
                gre5.GradeID = 0;
                gre5.GradeName = d.EffortGrade5;
                vm.EffortGradeOb5 = gre5;

                StudentGradeViewModel gre6 = new StudentGradeViewModel();
                gre6.GradeID = 0;
                gre6.GradeName = d.EffortGrade6;
                vm.EffortGradeOb6 = gre6;

                StudentGradeViewModel gre7 = new StudentGradeViewModel();
                gre7.GradeID = 0;
                gre7.GradeName = d.EffortGrade7;
                vm.EffortGradeOb7 = gre7;

                StudentGradeViewModel gre8 = new StudentGradeViewModel();
                gre8.GradeID = 0;
                gre8.GradeName = d.EffortGrade8;
                vm.EffortGradeOb8 = gre8;

                StudentGradeViewModel gre9 = new StudentGradeViewModel();
                gre9.GradeID = 0;
                gre9.GradeName = d.EffortGrade9;
                vm.EffortGradeOb9 = gre9;

                StudentGradeViewModel gre10 = new StudentGradeViewModel();
                gre10.GradeID = 0;
                gre10.GradeName = d.EffortGrade10;
                vm.EffortGradeOb10 = gre10;

                StudentGradeViewModel gre11 = new StudentGradeViewModel();
                gre11.GradeID = 0;
                gre11.GradeName = d.EffortGrade11;
                vm.EffortGradeOb11 = gre11;

                StudentGradeViewModel gre12 = new StudentGradeViewModel();
                gre12.GradeID = 0;
                gre12.GradeName = d.EffortGrade12;
                vm.EffortGradeOb12 = gre12;

                // Plain copies: null stays null here, unlike the reverse mapping, which replaces
                // null notes with "".
                vm.Points1 = d.Points1;
                vm.Points2 = d.Points2;
                vm.Points3 = d.Points3;
                vm.Points4 = d.Points4;
                vm.Points5 = d.Points5;
                vm.Points6 = d.Points6;
                vm.Points7 = d.Points7;
                vm.Points8 = d.Points8;
                vm.Points9 = d.Points9;
                vm.Points10 = d.Points10;
                vm.Points11 = d.Points11;
                vm.Points12 = d.Points12;
                vm.Notes1 = d.Notes1;
                vm.Notes2 = d.Notes2;
                vm.Notes3 = d.Notes3;
                vm.Notes4 = d.Notes4;
                vm.Notes5 = d.Notes5;
                vm.Notes6 = d.Notes6;
                vm.Notes7 = d.Notes7;
                vm.Notes8 = d.Notes8;
                vm.Notes9 = d.Notes9;
                vm.Notes10 = d.Notes10;
                vm.Notes11 = d.Notes11;
                vm.Notes12 = d.Notes12;
                // Both values are parsed only when the DTO text is non-empty, leaving the nullable
                // fields null otherwise; malformed text throws.
                if (!String.IsNullOrEmpty(d.QOEPoints)) { vm.QOEPoints = Convert.ToDecimal(d.QOEPoints); }
                if (!String.IsNullOrEmpty(d.CountOfMappedQOE)) { vm.CountOfMappedQOE = Convert.ToInt32(d.CountOfMappedQOE); }

                // NTG and NTGplus take the DTO's estimated grade values, matching how
                // CopyViewModelToDTO maps them back.
                vm.NTG = d.MostRecentCollegeEstGrade;
                vm.NTGplus = d.MostRecentCollegeEstGradeInflated;

                // Personal target grade object with GradeID 0 and the DTO's grade text as name.
                StudentGradeViewModel gr_ptg = new StudentGradeViewModel();
                gr_ptg.GradeID = 0;
                gr_ptg.GradeName = d.PersonalTargetGrade;

                //check if we shoudl hide VA only columns
                if (vm.VA_Type.ToUpper() == "NOGRADE")
                {
                    // Reached when VA_Type upper-cases to "NOGRADE", so "NoGrade" also sets
                    // "true". IsNoGrade is a string, not a bool, and VA_Type must be non-null or
                    // ToUpper throws.
                    gr_ptg.IsNoGrade = "true"; 
                }
                else 
                { 
                    gr_ptg.IsNoGrade = "false";
                }

                vm.PTGGradeOb = gr_ptg;
                vm.OutcomeDescription = d.OutcomeDescription;
                vm.OutcomeID = d.OutcomeID;
                vm.CompletionDescription = d.CompletionDescription;
                vm.CompletionID = d.CompletionID;
                // Value added is copied in both decimal and text forms with no parsing between
                // them.
                vm.InYearValueAddedDec = d.InYearValueAddedDec;
                vm.InYearValueAdded = d.InYearValueAdded;
                vm.InYearValueAdddedvsNat = d.InYearValueAdddedvsNat;
                vm.FinalValueAddedDec = d.FinalValueAddedDec;
                vm.FinalValueAdded = d.FinalValueAdded;
                vm.FinalValueAddedvsNat = d.FinalValueAddedvsNat;

                vm.Duration = d.Duration;
                vm.Size = d.Size;
                vm.NVQLevel = d.NVQLevel;
                vm.Cohort = d.Cohort;
                vm.StartDatestring = d.StartDatestring;
                vm.PlannedEndDatestring = d.PlannedEndDatestring;
                vm.ActualEndDatestring = d.ActualEndDatestring;
                vm.EnrolmentGrade = d.EnrolmentGrade;
                vm.InyearValueAddedPopupInfo = d.InyearValueAddedPopupInfo;
                vm.FinalValueAddedPopupInfo = d.FinalValueAddedPopupInfo;
                vm.OriginOfQOEText = d.OriginOfQOEText;

                // Start fields copied as text; OverrideStartGrade also seeds StartGradeOb below.
                vm.StartPoints = d.StartPoints;
                vm.StartPointsInfo = d.StartPointsInfo;
                vm.OverrideStartGrade = d.OverrideStartGrade;
                vm.QoEStartGrade = d.QoEStartGrade;
                vm.StartQualType = d.StartQualType;
                vm.StartInfo = d.StartInfo;
                vm.InitialStart = d.InitialStart;
                vm.CumulativeStartPoints = d.CumulativeStartPoints;
                vm.CumulativeProgress = d.CumulativeProgress;
                vm.CumulativeCappedProgress  = d.CumulativeCappedProgress;
                vm.CumulativeStartQOE_HighestGrade = d.CumulativeStartQOE_HighestGrade;
                vm.CumulativeStartQOE_HighestQualType = d.CumulativeStartQOE_HighestQualType;
                vm.CumulativeStartInfo = d.CumulativeStartInfo;
                vm.CumulativeMaxPotentialProgress = d.CumulativeMaxPotentialProgress;
                vm.CumulativeTargetGrade = d.CumulativeTargetGrade;
                vm.CumulativeTargetPoints = d.CumulativeTargetPoints;
                vm.CumulativeIYProgressMostRecent = d.CumulativeIYProgressMostRecent;
                vm.CumulativeIYProgress1 = d.CumulativeIYProgress1;
                vm.CumulativeIYProgress2 = d.CumulativeIYProgress2;
                vm.CumulativeIYProgress3 = d.CumulativeIYProgress3;
                vm.CumulativeIYProgress4 = d.CumulativeIYProgress4;
                vm.CumulativeIYProgress5 = d.CumulativeIYProgress5;
                vm.CumulativeIYProgress6 = d.CumulativeIYProgress6;
                vm.CumulativeIYProgress7 = d.CumulativeIYProgress7;
                vm.CumulativeIYProgress8 = d.CumulativeIYProgress8;
                vm.CumulativeIYProgress9 = d.CumulativeIYProgress9;
                vm.CumulativeIYProgress10 = d.CumulativeIYProgress10;
                vm.CumulativeIYProgress11 = d.CumulativeIYProgress11;
                vm.CumulativeIYProgress12 = d.CumulativeIYProgress12;

                // Seeded from the same OverrideStartGrade, so StartGradeOb and OverrideStartGrade
                // match until the start grade is changed in the grid. CopyViewModelToDTO uses that
                // match to tell an unchanged start grade from a new one.
                StudentGradeViewModel gr_SG = new StudentGradeViewModel();
                gr_SG.GradeID = 0;
                gr_SG.GradeName = d.OverrideStartGrade;
                vm.StartGradeOb = gr_SG;

                vm.MaximumAvailablePoints = d.MaximumAvailablePoints;
                vm.MaxPotentialProgress = d.MaxPotentialProgress;
                vm.TargetGrade = d.TargetGrade;
                vm.TargetPoints = d.TargetPoints;
                // Parsed with Convert.ToDecimal only when non-empty; otherwise it stays null.
                if (!String.IsNullOrEmpty(d.PriorAttainmentKS4)) { vm.PriorAttainmentKS4 = Convert.ToDecimal(d.PriorAttainmentKS4); }
                vm.MostRecentIYPoints = d.MostRecentIYPoints;
                vm.IYProgressMostRecent = d.IYProgressMostRecent;
                // The text is kept as loaded, and a decimal copy is added only when the text is
                // non-empty; malformed text throws FormatException.
                if (!String.IsNullOrEmpty(d.IYProgressMostRecent))
                {
                    vm.IYProgressMostRecentDec  = Convert.ToDecimal(d.IYProgressMostRecent );
                }
                vm.CappedPoints = d.CappedPoints;
                vm.Progress = d.Progress;
                vm.CappedProgress = d.CappedProgress;

                // Counts are passed through as strings with no parsing.
                vm.NumCont = d.NumCont;
                vm.NumComp = d.NumComp;
                vm.NumWD = d.NumWD;
                vm.WDNumDays = d.WDNumDays;
                vm.NumApproved = d.NumApproved;
                vm.Approved = d.Approved;

                vm.MostRecentBelowTarget = d.MostRecentBelowTarget;
                vm.MostRecentAboveTarget = d.MostRecentAboveTarget ;
                vm.MostRecentAtTarget = d.MostRecentAtTarget;
                vm.EnrolmentGradeBelowTarget = d.EnrolmentGradeBelowTarget;
                vm.EnrolmentGradeAboveTarget = d.EnrolmentGradeAboveTarget;
                vm.EnrolmentGradeAtTarget = d.EnrolmentGradeAtTarget;
                vm.MostRecentCollegeEstPoints = d.MostRecentCollegeEstPoints;
                vm.MostRecentNationalDataYear = d.MostRecentNationalDataYear;
                vm.AboveBelowOnTargetIndicator = d.AboveBelowOnTargetIndicator;
                vm.AboveBelowOnTargetIndicator_EnrolmentGrade = d.AboveBelowOnTargetIndicator_EnrolmentGrade;
                vm.CumulativeAboveBelowOnTargetIndicator = d.CumulativeAboveBelowOnTargetIndicator;
                vm.CumulativeAboveBelowOnTargetIndicator_EnrolmentGrade = d.CumulativeAboveBelowOnTargetIndicator_EnrolmentGrade;

                // The row is added only after every field is set, so an exception above leaves no
                // half-filled row in the list.
                c.Add(vm);
            }

            // Returns the rows in the same order as dtoList.
            return c;
        }

        #endregion
    }
}
