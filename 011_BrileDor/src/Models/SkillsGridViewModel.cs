/*
 * Turns rows of student enrolment data from the data layer into a flat row type for a grid view.
 * The class has one property per grid column, and data-annotation attributes give each column its
 * label and data type and say whether metadata-aware editors should treat it as read-only or hide
 * it. The static CopyDatabaseToViewModel walks a list of StudentDTO objects in order and builds
 * one view model per row. It copies most values straight across, parses a few string values into
 * numbers, builds two StudentGradeViewModel objects for grade cells and formats the date of birth.
 * No state is kept between rows, so the output list has the same count and order as the input.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.ComponentModel.DataAnnotations;
using System.Web;
using TC.DAL.Extensions;

namespace BrileDor.Models
{
    /// <summary>
    /// One grid row per enrolment record. Values are filled by CopyDatabaseToViewModel rather than
    /// by a constructor, so a default-constructed instance has every reference and nullable
    /// property null and every int key 0.
    /// </summary>
    public class SkillsGridViewModel
    {

        /// <summary>
        /// The four key columns carry ScaffoldColumn(false), so scaffolded views leave them out of
        /// the visible columns while the values stay on the object.
        /// </summary>
        [ScaffoldColumn(false)]
        public int ID { get; set; }

        [ScaffoldColumn(false)]
        public int EnrolmentID { get; set; }

        [ScaffoldColumn(false)]
        public int GroupID { get; set; }

        [ScaffoldColumn(false)]
        public int CourseID { get; set; }

        [Display(Name = "Dummy")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string Dummy { get; set; }

        /// <summary>
        /// Text columns in this block use DataType.Text with Editable(false), which marks them
        /// read-only for any editor or grid that honours data-annotation metadata.
        /// </summary>
        [Display(Name = "Academic Year")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string AcademicYear { get; set; }

        /// <summary>
        /// StudentRef is held as text; the copier produces it by calling ToString on the DTO value.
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
        /// Age is a nullable int so that a blank age from the DTO is kept as null rather than 0;
        /// the copier parses the DTO's string value into it.
        /// </summary>
        [Display(Name = "Age")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public Nullable<int> Age { get; set; }

        /// <summary>
        /// DOBstring and DOB share the label DOB. The string is ready-made display text, and the
        /// nullable DateTime keeps the raw value.
        /// </summary>
        [Display(Name = "DOB")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string DOBstring { get; set; }

        /// <summary>
        /// The format uses hh, a 12-hour clock, so an hour of 14 renders as 02.
        /// ApplyFormatInEditMode makes the same pattern apply when the value is shown in an editor.
        /// </summary>
        [Display(Name = "DOB")]
        [DataType(DataType.DateTime)]
        [DisplayFormat(DataFormatString = "{0:dd/MM/yyyy hh:mm:ss}", ApplyFormatInEditMode = true)]
        [Editable(false)]
        public Nullable<DateTime> DOB { get; set; }

        [Display(Name = "Gender")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string Gender { get; set; }

        [Display(Name = "CurrentYear")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string CurrentYear { get; set; }

        [Display(Name = "Ethnicity")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string Ethnicity { get; set; }


        /// <summary>
        /// Group, course, learning aim and department columns are display-only text that the copier
        /// takes verbatim from the same DTO row that supplies GroupID and CourseID.
        /// </summary>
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
        /// StartPoints and StartPointsInfo have no DataType attribute, unlike their neighbours, but
        /// are still plain strings copied as-is.
        /// </summary>
        [Display(Name = "StartPoints")]
        [Editable(false)]
        public string StartPoints { get; set; }

        [Display(Name = "StartPointsInfo")]
        [Editable(false)]
        public string StartPointsInfo { get; set; }

        /// <summary>
        /// StartGradeOb is a nested grade object rather than a string. The copier always sets it,
        /// with GradeID 0 and GradeName taken from the DTO's OverrideStartGrade, so its name
        /// mirrors OverrideStartGrade below.
        /// </summary>
        [DisplayName(@"StartGradeOb")]
        public StudentGradeViewModel StartGradeOb { get; set; }

        /// <summary>
        /// OverrideStartGrade holds the same DTO value that also feeds StartGradeOb.GradeName.
        /// </summary>
        [Display(Name = "Override StartGrade")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string OverrideStartGrade { get; set; }

        /// <summary>
        /// The property is named QoEStartGrade but is labelled StartGrade for display.
        /// </summary>
        [Display(Name = "StartGrade")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string QoEStartGrade { get; set; }

        [Display(Name = "StartQualType")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string StartQualType { get; set; }


        /// <summary>
        /// MaximumAvailablePoints and MaxPotentialProgress lack a DataType attribute but are
        /// strings filled verbatim from the DTO.
        /// </summary>
        [Display(Name = "MaximumAvailablePoints")]
        [Editable(false)]
        public string MaximumAvailablePoints { get; set; }

        [Display(Name = "MaxPotentialProgress")]
        [Editable(false)]
        public string MaxPotentialProgress { get; set; }

        /// <summary>
        /// TargetGrade and TargetPoints are strings copied as-is. They are separate from the PTG
        /// grade object, which is built from the DTO's PersonalTargetGrade instead.
        /// </summary>
        [Display(Name = "TargetGrade")]
        [Editable(false)]
        public string TargetGrade { get; set; }

        [Display(Name = "TargetPoints")]
        [Editable(false)]
        public string TargetPoints { get; set; }

        /// <summary>
        /// QOEPoints and CountOfMappedQOE are numeric here although the DTO supplies them as
        /// strings. The copier turns a null or empty string into null and parses anything else, so
        /// non-numeric text raises an exception.
        /// </summary>
        [Display(Name = "QoE Pts")]
        [Editable(false)]
        public Nullable<decimal> QOEPoints { get; set; }

        [Display(Name = "CountOfMappedQOE")]
        [Editable(false)]
        public Nullable<int> CountOfMappedQOE { get; set; }


        /// <summary>
        /// NTG and NTGplus are filled from the DTO's MostRecentCollegeEstGrade and
        /// MostRecentCollegeEstGradeInflated respectively, not from DTO fields named NTG.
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
        /// PTGGradeOb is set only when the DTO's VA_Type is non-empty. Otherwise it stays null, so
        /// views reading it must allow for a missing object.
        /// </summary>
        [System.ComponentModel.DisplayName(@"PTG")]
        public StudentGradeViewModel PTGGradeOb { get; set; }

        [Editable(false)]
        public Nullable<int> CountOfSkillsCourseQuestion { get; set; }


        [Editable(false)]
        public Nullable<decimal> Period_button_1 { get; set; }

        [Editable(false)]
        public Nullable<decimal> Period_button_2 { get; set; }

        [Editable(false)]
        public Nullable<decimal> Period_button_3 { get; set; }

        [Editable(false)]
        public Nullable<decimal> Period_button_4 { get; set; }


        [Editable(false)]
        public Nullable<decimal> Period_button_5 { get; set; }

        [Editable(false)]
        public Nullable<decimal> Period_button_6 { get; set; }

        [Editable(false)]
        public Nullable<decimal> Period_button_7 { get; set; }

        [Editable(false)]
        public Nullable<decimal> Period_button_8 { get; set; }


        [Editable(false)]
        public Nullable<decimal> Period_button_9 { get; set; }

        [Editable(false)]
        public Nullable<decimal> Period_button_10 { get; set; }

        [Editable(false)]
        public string StudentDummy_Period1 { get; set; }

        [Editable(false)]
        public string StudentDummy_Period2 { get; set; }

        [Editable(false)]
        public string StudentDummy_Period3 { get; set; }

        [Editable(false)]
        public string StudentDummy_Period4 { get; set; }

        [Editable(false)]
        public string StudentDummy_Period5 { get; set; }

        [Editable(false)]
        public string StudentDummy_Period6 { get; set; }

        [Editable(false)]
        public string StudentDummy_Period7 { get; set; }

        [Editable(false)]
        public string StudentDummy_Period8 { get; set; }

        [Editable(false)]
        public string StudentDummy_Period9 { get; set; }

        [Editable(false)]
        public string StudentDummy_Period10 { get; set; }

        /// <summary>
        /// StudentAvg_Period1 to StudentAvg_Period10 and the matching StudentCt columns form ten
        /// per-period slots. The copier maps each slot by number one-to-one from the DTO, so slot n
        /// here always holds DTO slot n.
        /// </summary>
        [Editable(false)]
        public Nullable<decimal> StudentAvg_Period1 { get; set; }

        [Editable(false)]
        public Nullable<decimal> StudentAvg_Period2 { get; set; }

        [Editable(false)]
        public Nullable<decimal> StudentAvg_Period3 { get; set; }

        [Editable(false)]
        public Nullable<decimal> StudentAvg_Period4 { get; set; }

        [Editable(false)]
        public Nullable<decimal> StudentAvg_Period5 { get; set; }

        [Editable(false)]
        public Nullable<decimal> StudentAvg_Period6 { get; set; }

        [Editable(false)]
        public Nullable<decimal> StudentAvg_Period7 { get; set; }

        [Editable(false)]
        public Nullable<decimal> StudentAvg_Period8 { get; set; }

        [Editable(false)]
        public Nullable<decimal> StudentAvg_Period9 { get; set; }

        [Editable(false)]
        public Nullable<decimal> StudentAvg_Period10 { get; set; }

        /// <summary>
        /// Counts use decimal? like the averages, and the copier assigns them directly with no
        /// parsing or rounding.
        /// </summary>
        [Editable(false)]
        public Nullable<decimal> StudentCt_Period1 { get; set; }

        [Editable(false)]
        public Nullable<decimal> StudentCt_Period2 { get; set; }

        [Editable(false)]
        public Nullable<decimal> StudentCt_Period3 { get; set; }

        [Editable(false)]
        public Nullable<decimal> StudentCt_Period4 { get; set; }

        [Editable(false)]
        public Nullable<decimal> StudentCt_Period5 { get; set; }

        [Editable(false)]
        public Nullable<decimal> StudentCt_Period6 { get; set; }

        [Editable(false)]
        public Nullable<decimal> StudentCt_Period7 { get; set; }

        [Editable(false)]
        public Nullable<decimal> StudentCt_Period8 { get; set; }

        [Editable(false)]
        public Nullable<decimal> StudentCt_Period9 { get; set; }

        [Editable(false)]
        public Nullable<decimal> StudentCt_Period10 { get; set; }


        [Editable(false)]
        public string CourseDummy_Period1 { get; set; }

        [Editable(false)]
        public string CourseDummy_Period2 { get; set; }

        [Editable(false)]
        public string CourseDummy_Period3 { get; set; }

        [Editable(false)]
        public string CourseDummy_Period4 { get; set; }

        [Editable(false)]
        public string CourseDummy_Period5 { get; set; }

        [Editable(false)]
        public string CourseDummy_Period6 { get; set; }

        [Editable(false)]
        public string CourseDummy_Period7 { get; set; }

        [Editable(false)]
        public string CourseDummy_Period8 { get; set; }

        [Editable(false)]
        public string CourseDummy_Period9 { get; set; }

        [Editable(false)]
        public string CourseDummy_Period10 { get; set; }


        /// <summary>
        /// Course-level averages and counts follow the same ten-slot layout as the student ones and
        /// are copied slot for slot.
        /// </summary>
        [Editable(false)]
        public Nullable<decimal> CourseAvg_Period1 { get; set; }

        [Editable(false)]
        public Nullable<decimal> CourseAvg_Period2 { get; set; }

        [Editable(false)]
        public Nullable<decimal> CourseAvg_Period3 { get; set; }

        [Editable(false)]
        public Nullable<decimal> CourseAvg_Period4 { get; set; }

        [Editable(false)]
        public Nullable<decimal> CourseAvg_Period5 { get; set; }

        [Editable(false)]
        public Nullable<decimal> CourseAvg_Period6 { get; set; }

        [Editable(false)]
        public Nullable<decimal> CourseAvg_Period7 { get; set; }

        [Editable(false)]
        public Nullable<decimal> CourseAvg_Period8 { get; set; }

        [Editable(false)]
        public Nullable<decimal> CourseAvg_Period9 { get; set; }

        [Editable(false)]
        public Nullable<decimal> CourseAvg_Period10 { get; set; }


        [Editable(false)]
        public Nullable<decimal> CourseCt_Period1 { get; set; }

        [Editable(false)]
        public Nullable<decimal> CourseCt_Period2 { get; set; }

        [Editable(false)]
        public Nullable<decimal> CourseCt_Period3 { get; set; }

        [Editable(false)]
        public Nullable<decimal> CourseCt_Period4 { get; set; }

        [Editable(false)]
        public Nullable<decimal> CourseCt_Period5 { get; set; }

        [Editable(false)]
        public Nullable<decimal> CourseCt_Period6 { get; set; }

        [Editable(false)]
        public Nullable<decimal> CourseCt_Period7 { get; set; }

        [Editable(false)]
        public Nullable<decimal> CourseCt_Period8 { get; set; }

        [Editable(false)]
        public Nullable<decimal> CourseCt_Period9 { get; set; }

        [Editable(false)]
        public Nullable<decimal> CourseCt_Period10 { get; set; }

        [Editable(false)]
        public string OverallDummy_Period1 { get; set; }

        [Editable(false)]
        public string OverallDummy_Period2 { get; set; }

        [Editable(false)]
        public string OverallDummy_Period3 { get; set; }

        [Editable(false)]
        public string OverallDummy_Period4 { get; set; }

        [Editable(false)]
        public string OverallDummy_Period5 { get; set; }

        [Editable(false)]
        public string OverallDummy_Period6 { get; set; }

        [Editable(false)]
        public string OverallDummy_Period7 { get; set; }

        [Editable(false)]
        public string OverallDummy_Period8 { get; set; }

        [Editable(false)]
        public string OverallDummy_Period9 { get; set; }

        [Editable(false)]
        public string OverallDummy_Period10 { get; set; }


        /// <summary>
        /// Overall averages and counts make up the third set of ten slots, again copied slot for
        /// slot with no conversion.
        /// </summary>
        [Editable(false)]
        public Nullable<decimal> OverallAvg_Period1 { get; set; }

        [Editable(false)]
        public Nullable<decimal> OverallAvg_Period2 { get; set; }

        [Editable(false)]
        public Nullable<decimal> OverallAvg_Period3 { get; set; }

        [Editable(false)]
        public Nullable<decimal> OverallAvg_Period4 { get; set; }

        [Editable(false)]
        public Nullable<decimal> OverallAvg_Period5 { get; set; }

        [Editable(false)]
        public Nullable<decimal> OverallAvg_Period6 { get; set; }

        [Editable(false)]
        public Nullable<decimal> OverallAvg_Period7 { get; set; }

        [Editable(false)]
        public Nullable<decimal> OverallAvg_Period8 { get; set; }

        [Editable(false)]
        public Nullable<decimal> OverallAvg_Period9 { get; set; }

        [Editable(false)]
        public Nullable<decimal> OverallAvg_Period10 { get; set; }


        [Editable(false)]
        public Nullable<decimal> OverallCt_Period1 { get; set; }

        [Editable(false)]
        public Nullable<decimal> OverallCt_Period2 { get; set; }

        [Editable(false)]
        public Nullable<decimal> OverallCt_Period3 { get; set; }

        [Editable(false)]
        public Nullable<decimal> OverallCt_Period4 { get; set; }

        [Editable(false)]
        public Nullable<decimal> OverallCt_Period5 { get; set; }

        [Editable(false)]
        public Nullable<decimal> OverallCt_Period6 { get; set; }

        [Editable(false)]
        public Nullable<decimal> OverallCt_Period7 { get; set; }

        [Editable(false)]
        public Nullable<decimal> OverallCt_Period8 { get; set; }

        [Editable(false)]
        public Nullable<decimal> OverallCt_Period9 { get; set; }

        [Editable(false)]
        public Nullable<decimal> OverallCt_Period10 { get; set; }


        /// <summary>
        /// PriorAttainmentKS4 and StartInfo are the only two properties marked Editable(true).
        /// PriorAttainmentKS4 is a decimal? shown as text, and the copier parses it from the DTO
        /// string the same way as QOEPoints.
        /// </summary>
        [Display(Name = "PriorAttainmentKS4")]
        [DataType(DataType.Text)]
        [Editable(true)]
        public Nullable<decimal> PriorAttainmentKS4 { get; set; }

        [Display(Name = "StartInfo")]
        [DataType(DataType.Text)]
        [Editable(true)]
        public string StartInfo { get; set; }


        /// <summary>
        /// These progress columns stay strings, so the copier passes along whatever text the DTO
        /// holds, without parsing or formatting.
        /// </summary>
        [Display(Name = "MostRecentIYPoints")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string MostRecentIYPoints { get; set; }

        [Display(Name = "IYProgressMostRecent")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string IYProgressMostRecent { get; set; }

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
        /// Completion and outcome values each keep an ID and a description as strings. The copier
        /// fills both halves from separately named DTO fields and does not check them against each
        /// other.
        /// </summary>
        [Display(Name = "Completion Description")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string CompletionDescription { get; set; }

        [Display(Name = "CompletionID")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string CompletionID { get; set; }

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
        /// InYearValueAdded and InYearValueAddedDec share a label: the string is display text and
        /// the decimal is a numeric form. Each is copied from its own DTO field.
        /// </summary>
        [Display(Name = "InYearValueAdded")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string InYearValueAdded { get; set; }

        [Display(Name = "InYearValueAdded")]
        [Editable(false)]
        public Nullable<decimal> InYearValueAddedDec { get; set; }

        [Display(Name = "InYearValueAdddedvsNat")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string InYearValueAdddedvsNat { get; set; }

        [Display(Name = "FinalValueAdded")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string FinalValueAdded { get; set; }

        /// <summary>
        /// FinalValueAddedDec is the numeric counterpart kept beside the text FinalValueAdded,
        /// copied from its own DTO field.
        /// </summary>
        [Display(Name = "FinalValueAddedDec")]
        [Editable(false)]
        public Nullable<decimal> FinalValueAddedDec { get; set; }

        [Display(Name = "FinalValueAdded")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string FinalValueAddedvsNat { get; set; }


        /// <summary>
        /// VA_Type decides whether PTGGradeOb is built, and a value of NOGRADE in any letter case
        /// marks that grade object as no-grade.
        /// </summary>
        [Display(Name = "VA Type")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string VA_Type { get; set; }

        /// <summary>
        /// EM_Type is copied alongside VA_Type but, unlike it, does not affect any other field in
        /// the copier.
        /// </summary>
        [Display(Name = "EM Type")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string EM_Type { get; set; }

        [Display(Name = "Cohort")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string Cohort { get; set; }

        [Display(Name = "Duration")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string Duration { get; set; }

        [Display(Name = "Size")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string Size { get; set; }

        /// <summary>
        /// Start, planned end and actual end dates arrive as strings, unlike DOB, so the grid shows
        /// them exactly as supplied.
        /// </summary>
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

        [Display(Name = "Final Grade")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string EnrolmentGrade { get; set; }

        [Display(Name = "InyearValueAddedPopupInfo")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string InyearValueAddedPopupInfo { get; set; }

        [Display(Name = "FinalValueAddedPopupInfo")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string FinalValueAddedPopupInfo { get; set; }

        /// <summary>
        /// OriginOfQOEText is passed through as text, while the QOEPoints value beside it is parsed
        /// by the copier.
        /// </summary>
        [Display(Name = "OriginOfQOEText")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string OriginOfQOEText { get; set; }


        [Display(Name = "MostRecentCollegeEstPoints")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public Nullable<decimal> MostRecentCollegeEstPoints2dp { get; set; }

        [Display(Name = "MostRecentCollegeEstGrade")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string MostRecentCollegeEstGrade { get; set; }

        [Display(Name = "IYMostRecentGrade")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string IYMostRecentGrade { get; set; }

        [Display(Name = "IYMostRecentPoints")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public Nullable<decimal> IYMostRecentPoints { get; set; }

        [Display(Name = "IYMostRecent_vs_RecentTarget2dp")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public Nullable<decimal> IYMostRecent_vs_RecentTarget2dp { get; set; }


        [Display(Name = "IYMostRecent_vs_RecentTarget_NationalBanding")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string IYMostRecent_vs_RecentTarget_NationalBanding { get; set; }




        /// <summary>
        /// These counts and the approval value are kept as strings and copied verbatim, so blank or
        /// non-numeric content cannot make the copier fail.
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

        /// <summary>
        /// The six target-comparison values have no display attributes, so metadata-driven views
        /// fall back to labels from the property names. They are copied one-to-one from the DTO.
        /// </summary>
        public string MostRecentBelowTarget { get; set; }
        public string MostRecentAboveTarget { get; set; }
        public string MostRecentAtTarget { get; set; }
        public string EnrolmentGradeBelowTarget { get; set; }
        public string EnrolmentGradeAboveTarget { get; set; }
        public string EnrolmentGradeAtTarget { get; set; }

        /// <summary>
        /// MostRecentCollegeEstPoints is a plain decimal? with no attributes, taken straight from
        /// the DTO's value.
        /// </summary>
        public decimal? MostRecentCollegeEstPoints { get; set; }
        public string MostRecentNationalDataYear { get; set; }

        /// <summary>
        /// Builds one SkillsGridViewModel per DTO and keeps the input order. An empty list gives an
        /// empty result, and a null list throws NullReferenceException when the foreach starts. If
        /// any row has Age, QOEPoints, CountOfMappedQOE or PriorAttainmentKS4 text that is
        /// non-empty but not a valid number, Convert throws, which ends the whole call without
        /// returning a partial list.
        /// </summary>
        public static List<SkillsGridViewModel> CopyDatabaseToViewModel(List<TC.DAL.DataMGT.DTO.StudentDTO> dtoList)
        {
            // The result list starts empty and gains exactly one entry per loop pass, added only
            // after every field on that row has been set.
            List<SkillsGridViewModel> vmList = new List<SkillsGridViewModel>();

            foreach (TC.DAL.DataMGT.DTO.StudentDTO dto in dtoList)
            {
                // The initializer copies keys, identity and per-period fields in one step, and
                // sets VA_Type, which the grade block after it reads from vm. Age "17" becomes 17,
                // while a null or empty Age gives null. A whitespace-only Age such as " " is not
                // empty, so Convert.ToInt32 throws FormatException. QOEPoints is parsed with
                // Convert.ToDecimal under the current culture: "12.5" gives 12.5 where the decimal
                // separator is a point. DOBstring starts as an empty string here.
                SkillsGridViewModel vm = new SkillsGridViewModel
                {
                    ID = dto.ID
                     ,
                    EnrolmentID = dto.EnrolmentID
                     ,
                    GroupID = dto.GroupID
                     ,
                    CourseID = dto.CourseID

                    ,
                    AcademicYear = dto.AcademicYear
                     ,
                    CurrentYear = dto.CurrentYear
                     ,
                    VA_Type = dto.VA_Type
                     ,
                    EM_Type = dto.EM_Type
                     ,
                    StudentRef = dto.StudentRef.ToString()
                     ,
                    Forenames = dto.Forenames
                     ,
                    Surname = dto.Surname
                     ,
                    Age = string.IsNullOrEmpty(dto.Age) ? (int?)null : Convert.ToInt32(dto.Age)
                     ,
                    DOBstring = ""
                     ,
                    Gender = dto.Gender
                     ,
                    Ethnicity = dto.Ethnicity
                     ,
                    GroupCode = dto.GroupCode
                     ,
                    GroupTitle = dto.GroupTitle
                     ,
                    CourseCode = dto.CourseCode
                     ,
                    CourseTitle = dto.CourseTitle
                     ,
                    LearningAimRef = dto.LearningAimRef
                     ,
                    LearningAimTitle = dto.LearningAimTitle
                     ,
                    DepartmentName = dto.DepartmentName
                     ,
                    Qualification = dto.Qualification
                     ,
                    QualificationDescription = dto.QualificationDescription
                     ,
                    CountOfSkillsCourseQuestion = dto.CountOfSkillsCourseQuestion
                     ,
                    StudentAvg_Period1 = dto.StudentAvg_Period1
                     ,
                    StudentAvg_Period2 = dto.StudentAvg_Period2
                     ,
                    StudentAvg_Period3 = dto.StudentAvg_Period3
                     ,
                    StudentAvg_Period4 = dto.StudentAvg_Period4
                     ,
                    StudentAvg_Period5 = dto.StudentAvg_Period5
                     ,
                    StudentAvg_Period6 = dto.StudentAvg_Period6
                     ,
                    StudentAvg_Period7 = dto.StudentAvg_Period7
                     ,
                    StudentAvg_Period8 = dto.StudentAvg_Period8
                     ,
                    StudentAvg_Period9 = dto.StudentAvg_Period9
                     ,
                    StudentAvg_Period10 = dto.StudentAvg_Period10
                     ,
                    StudentCt_Period1 = dto.StudentCt_Period1
                     ,
                    StudentCt_Period2 = dto.StudentCt_Period2
                     ,
                    StudentCt_Period3 = dto.StudentCt_Period3
                     ,
                    StudentCt_Period4 = dto.StudentCt_Period4
                     ,
                    StudentCt_Period5 = dto.StudentCt_Period5
                     ,
                    StudentCt_Period6 = dto.StudentCt_Period6
                     ,
                    StudentCt_Period7 = dto.StudentCt_Period7
                     ,
                    StudentCt_Period8 = dto.StudentCt_Period8
                     ,
                    StudentCt_Period9 = dto.StudentCt_Period9
                     ,
                    StudentCt_Period10 = dto.StudentCt_Period10
                     ,

                    CourseAvg_Period1 = dto.CourseAvg_Period1
                     ,
                    CourseAvg_Period2 = dto.CourseAvg_Period2
                     ,
                    CourseAvg_Period3 = dto.CourseAvg_Period3
                     ,
                    CourseAvg_Period4 = dto.CourseAvg_Period4
                     ,
                    CourseAvg_Period5 = dto.CourseAvg_Period5
                     ,
                    CourseAvg_Period6 = dto.CourseAvg_Period6
                     ,
                    CourseAvg_Period7 = dto.CourseAvg_Period7
                     ,
                    CourseAvg_Period8 = dto.CourseAvg_Period8
                     ,
                    CourseAvg_Period9 = dto.CourseAvg_Period9
                     ,
                    CourseAvg_Period10 = dto.CourseAvg_Period10
                     ,
                    CourseCt_Period1 = dto.CourseCt_Period1
                     ,
                    CourseCt_Period2 = dto.CourseCt_Period2
                     ,
                    CourseCt_Period3 = dto.CourseCt_Period3
                     ,
                    CourseCt_Period4 = dto.CourseCt_Period4
                     ,
                    CourseCt_Period5 = dto.CourseCt_Period5
                     ,
                    CourseCt_Period6 = dto.CourseCt_Period6
                     ,
                    CourseCt_Period7 = dto.CourseCt_Period7
                     ,
                    CourseCt_Period8 = dto.CourseCt_Period8
                     ,
                    CourseCt_Period9 = dto.CourseCt_Period9
                     ,
                    CourseCt_Period10 = dto.CourseCt_Period10
                     ,



                    OverallAvg_Period1 = dto.OverallAvg_Period1
                     ,
                    OverallAvg_Period2 = dto.OverallAvg_Period2
                     ,
                    OverallAvg_Period3 = dto.OverallAvg_Period3
                     ,
                    OverallAvg_Period4 = dto.OverallAvg_Period4
                     ,
                    OverallAvg_Period5 = dto.OverallAvg_Period5
                     ,
                    OverallAvg_Period6 = dto.OverallAvg_Period6
                     ,
                    OverallAvg_Period7 = dto.OverallAvg_Period7
                     ,
                    OverallAvg_Period8 = dto.OverallAvg_Period8
                     ,
                    OverallAvg_Period9 = dto.OverallAvg_Period9
                     ,
                    OverallAvg_Period10 = dto.OverallAvg_Period10
                     ,
                    OverallCt_Period1 = dto.OverallCt_Period1
                     ,
                    OverallCt_Period2 = dto.OverallCt_Period2
                     ,
                    OverallCt_Period3 = dto.OverallCt_Period3
                     ,
                    OverallCt_Period4 = dto.OverallCt_Period4
                     ,
                    OverallCt_Period5 = dto.OverallCt_Period5
                     ,
                    OverallCt_Period6 = dto.OverallCt_Period6
                     ,
                    OverallCt_Period7 = dto.OverallCt_Period7
                     ,
                    OverallCt_Period8 = dto.OverallCt_Period8
                     ,
                    OverallCt_Period9 = dto.OverallCt_Period9
                     ,
                    OverallCt_Period10 = dto.OverallCt_Period10

                     ,
                    QOEPoints = string.IsNullOrEmpty(dto.QOEPoints) ? (decimal?)null : Convert.ToDecimal(dto.QOEPoints)
                     ,
                    CountOfMappedQOE = string.IsNullOrEmpty(dto.CountOfMappedQOE) ? (int?)null : Convert.ToInt32(dto.CountOfMappedQOE)
                     ,

                    NTG = dto.MostRecentCollegeEstGrade
                     ,
                    NTGplus = dto.MostRecentCollegeEstGradeInflated

                };
                {
                    // Builds the personal target grade object: GradeID is fixed at 0, and only
                    // GradeName carries data, from the DTO's PersonalTargetGrade.
                    StudentGradeViewModel gradeOb = new StudentGradeViewModel();
                    gradeOb.GradeID = 0;
                    gradeOb.GradeName = dto.PersonalTargetGrade;

                    // With a null or empty VA_Type the object built above is dropped and
                    // PTGGradeOb stays null. A row without a VA type therefore gets no target
                    // grade object even when PersonalTargetGrade has a value.
                    if (!string.IsNullOrEmpty(vm.VA_Type))
                    {
                        // The value is upper-cased before comparing, so "NoGrade" or "nograde"
                        // both match and give IsNoGrade the text "true". Any other non-empty
                        // value, such as "Standard", gives "false".
                        if (vm.VA_Type.ToUpper() == "NOGRADE")
                        {
                            gradeOb.IsNoGrade = "true";
                        }
                        else
                        {
                            gradeOb.IsNoGrade = "false";
                        }
                        vm.PTGGradeOb = gradeOb;
                    }
                }



                // After the initializer, outcome, completion, value-added and date fields are
                // copied one by one. None of these assignments depends on another, so their order
                // can change freely.
                vm.OutcomeDescription = dto.OutcomeDescription;
                vm.OutcomeID = dto.OutcomeID;
                vm.CompletionDescription = dto.CompletionDescription;
                vm.CompletionID = dto.CompletionID;
                vm.InYearValueAddedDec = dto.InYearValueAddedDec;
                vm.InYearValueAdded = dto.InYearValueAdded;
                vm.InYearValueAdddedvsNat = dto.InYearValueAdddedvsNat;
                vm.FinalValueAddedDec = dto.FinalValueAddedDec;
                vm.FinalValueAdded = dto.FinalValueAdded;
                vm.FinalValueAddedvsNat = dto.FinalValueAddedvsNat;
                vm.Duration = dto.Duration;
                vm.Size = dto.Size;
                vm.NVQLevel = dto.NVQLevel;
                vm.Cohort = dto.Cohort;
                vm.StartDatestring = dto.StartDatestring;
                vm.PlannedEndDatestring = dto.PlannedEndDatestring;
                vm.ActualEndDatestring = dto.ActualEndDatestring;
                vm.EnrolmentGrade = dto.EnrolmentGrade;
                vm.InyearValueAddedPopupInfo = dto.InyearValueAddedPopupInfo;
                vm.FinalValueAddedPopupInfo = dto.FinalValueAddedPopupInfo;
                vm.OriginOfQOEText = dto.OriginOfQOEText;

                vm.StartPoints = dto.StartPoints;
                vm.StartPointsInfo = dto.StartPointsInfo;

                vm.OverrideStartGrade = dto.OverrideStartGrade;
                vm.QoEStartGrade = dto.QoEStartGrade;
                vm.StartQualType = dto.StartQualType;
                vm.StartPointsInfo = dto.StartPointsInfo;
                vm.StartInfo = dto.StartInfo;
                {
                    // The start grade object is built unconditionally, unlike PTGGradeOb, so
                    // StartGradeOb is never null after copying. When OverrideStartGrade is null or
                    // empty, GradeName simply carries that value.
                    StudentGradeViewModel gradeOb = new StudentGradeViewModel();
                    gradeOb.GradeID = 0;
                    gradeOb.GradeName = dto.OverrideStartGrade;
                    vm.StartGradeOb = gradeOb;
                }
                vm.MaximumAvailablePoints = dto.MaximumAvailablePoints;
                vm.MaxPotentialProgress = dto.MaxPotentialProgress;
                vm.TargetGrade = dto.TargetGrade;
                vm.TargetPoints = dto.TargetPoints;
                // The KS4 prior attainment string is parsed like QOEPoints: null or empty gives
                // null, "45.5" gives 45.5 under a culture whose decimal separator is a point, and
                // non-numeric text throws FormatException.
                vm.PriorAttainmentKS4 = string.IsNullOrEmpty(dto.PriorAttainmentKS4) ? (decimal?)null : Convert.ToDecimal(dto.PriorAttainmentKS4);
                vm.MostRecentIYPoints = dto.MostRecentIYPoints;
                vm.IYProgressMostRecent = dto.IYProgressMostRecent;
                vm.CappedPoints = dto.CappedPoints;
                vm.Progress = dto.Progress;
                vm.CappedProgress = dto.CappedProgress;



                // Counts and approval values pass through as text with no parsing.
                vm.NumCont = dto.NumCont;
                vm.NumComp = dto.NumComp;
                vm.NumWD = dto.NumWD;
                vm.WDNumDays = dto.WDNumDays;
                vm.NumApproved = dto.NumApproved;
                vm.Approved = dto.Approved;


                // Target comparison values and the most recent national data year are copied
                // verbatim. MostRecentCollegeEstPoints keeps the DTO's nullable decimal as it is.
                vm.MostRecentBelowTarget = dto.MostRecentBelowTarget;
                vm.MostRecentAboveTarget = dto.MostRecentAboveTarget;
                vm.MostRecentAtTarget = dto.MostRecentAtTarget;
                vm.EnrolmentGradeBelowTarget = dto.EnrolmentGradeBelowTarget;
                vm.EnrolmentGradeAboveTarget = dto.EnrolmentGradeAboveTarget;
                vm.EnrolmentGradeAtTarget = dto.EnrolmentGradeAtTarget;
                vm.MostRecentCollegeEstPoints = dto.MostRecentCollegeEstPoints;
                vm.MostRecentNationalDataYear = dto.MostRecentNationalDataYear;


                // Only a present DOB replaces the empty DOBstring set in the initializer. When the
                // DTO has no date, DOB stays null and DOBstring stays empty, and this check keeps
                // the Value access below from throwing.
                if (dto.DOB != null)
                {
                    vm.DOB = dto.DOB;
                    // The display text comes from the ToOnegradeDateString extension, so the
                    // grid's DOB text follows that method's output rather than the DisplayFormat
                    // attribute on DOB.
                    vm.DOBstring = dto.DOB.Value.ToOnegradeDateString();
                }

                // Adding at the end of each pass keeps output order equal to input order, one view
                // model per DTO.
                vmList.Add(vm);
            }
            // The caller receives a newly created list holding one entry per input DTO.
            return vmList;
        }

    }

}
