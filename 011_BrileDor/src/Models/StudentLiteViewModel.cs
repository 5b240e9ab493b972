/*
 * A read-only student row for display, plus two static converters between StudentDTO records from
 * the data layer and StudentGridViewModel grid rows. The properties carry Display names and
 * Editable(false), so scaffolded MVC views label them and treat them as not editable.
 * CopyDatabaseToViewModel turns each DTO into a grid row: it parses numbers stored as text,
 * formats the date of birth, and wraps every grade string in a StudentGradeViewModel.
 * CopyViewModelToDTO goes the other way, flattening those grade objects back to strings and
 * replacing null text with empty strings. Both methods are static and keep no state, so they can
 * be called in any order and on any thread.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Web;
using System.Web.Mvc;
using System.ComponentModel.DataAnnotations;
using Kendo.Mvc.UI;
using TC.DAL.Extensions;


namespace BrileDor.Models
{    
    /// <summary>
    /// Every display property is a plain auto-property, and nothing in the class computes or
    /// validates values, so a view shows whatever a caller assigned. Values that may be absent use
    /// nullable types (decimal?, DateTime?), so a missing value stays null instead of becoming
    /// zero.
    /// </summary>
    public class StudentLiteViewModel
    {
        /// <summary>
        /// ScaffoldColumn(false) hides this from scaffolded views. The mapping methods below copy
        /// ID unchanged in both directions between the grid model and StudentDTO.
        /// </summary>
        [ScaffoldColumn(false)]
        public int ID { get; set; }

        /// <summary>
        /// Has no attributes, so scaffolding shows it under its property name with the default
        /// editor. It is text, unlike the integer ID and GroupID, and neither mapping method reads
        /// or writes it.
        /// </summary>
        public string AcademicYearID { get; set; }

        /// <summary>
        /// Hidden from scaffolding like ID. Both mapping methods copy GroupID unchanged.
        /// </summary>
        [ScaffoldColumn(false)]
        public int GroupID { get; set; }

        /// <summary>
        /// Declared like the other read-only text columns, but nothing in this file assigns it.
        /// </summary>
        [Display(Name = "Dummy")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string Dummy { get; set; }


        /// <summary>
        /// On the load path the DTO value passes through Convert.ToString. On the save path it is
        /// copied back as is.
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
        /// Text here, while the grid model's Age is a nullable int that CopyDatabaseToViewModel
        /// parses from the DTO text. A view bound to this class shows whatever string the caller
        /// supplied.
        /// </summary>
        [Display(Name = "Age")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string Age { get; set; }

        /// <summary>
        /// Preformatted text beside the DateTime below. On the grid model, CopyDatabaseToViewModel
        /// sets DOBstring to "" first and fills it only when the DTO has a date, so there it is
        /// never null.
        /// </summary>
        [Display(Name = "DOB")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string DOBstring { get; set; }


        /// <summary>
        /// Nullable so an unknown birth date stays null. CopyViewModelToDTO does not send DOB back
        /// to the DTO.
        /// </summary>
        [Display(Name = "DOB")]
        [DataType(DataType.DateTime)]
        [Editable(false)]
        public DateTime? DOB { get; set; }


        [Display(Name = "Gender")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string Gender { get; set; }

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
        /// A nullable decimal with no DataType, so the default numeric editor applies. Loading
        /// leaves it null when the DTO text is null or empty, and saving writes "" for null.
        /// </summary>
        [Display(Name = "QoE Pts")]
        [Editable(false)]
        public decimal? QOEPoints { get; set; }

        /// <summary>
        /// The DTO calls this value MostRecentCollegeEstGrade, and both mapping methods move it
        /// under that name.
        /// </summary>
        [Display(Name = "NTG")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string NTG { get; set; }

        /// <summary>
        /// Maps to the DTO's MostRecentCollegeEstGradeInflated in both directions.
        /// </summary>
        [Display(Name = "NTG+")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string NTGplus { get; set; }

        /// <summary>
        /// Wraps the target grade in a StudentGradeViewModel carrying GradeName, GradeID and
        /// IsNoGrade. CopyDatabaseToViewModel always creates this object, with GradeID 0 and
        /// IsNoGrade derived from VA_Type.
        /// </summary>
        [DisplayName("PTG")]
        public StudentGradeViewModel PTGGradeOb { get; set; }


        [Display(Name = "Completion Description")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string CompletionDescription { get; set; }

        [Display(Name = "Level")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string NVQLevel { get; set; }

        /// <summary>
        /// The four value-added strings pass through unchanged in both directions. No number is
        /// parsed from them.
        /// </summary>
        [Display(Name = "InYearValueAdded")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string InYearValueAdded { get; set; }


        [Display(Name = "InYearValueAdddedvsNat")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string InYearValueAdddedvsNat { get; set; }

        [Display(Name = "FinalValueAdded")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string FinalValueAdded { get; set; }


        [Display(Name = "FinalValueAdded")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string FinalValueAddedvsNat { get; set; }

        /// <summary>
        /// When loading, this text is compared with "NOGRADE" without regard to case. A match sets
        /// the target-grade object's IsNoGrade to "true".
        /// </summary>
        [Display(Name = "VA Type")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string VA_Type { get; set; }

        [Display(Name = "Cohort")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string Cohort { get; set; }

        [Display(Name = "Size")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string Size { get; set; }

        [Display(Name = "Duration")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string Duration { get; set; }

        /// <summary>
        /// The three date columns arrive from the DTO already formatted as text and are copied
        /// unchanged on load. CopyViewModelToDTO does not write them back.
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


        /// <summary>
        /// Labelled "Final Grade" but filled from the DTO's EnrolmentGrade on load, and not sent
        /// back on save.
        /// </summary>
        [Display(Name = "Final Grade")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public string EnrolmentGrade { get; set; }
      
        /// <summary>
        /// Has no display attributes and is not assigned by either mapping method.
        /// </summary>
        public decimal? EnrolmentPoints { get; set; }

        /// <summary>
        /// Both popup texts are copied from the DTO on load and are not written back on save.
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
        /// Neither mapping method sets this property or the IYMostRecent properties below. They
        /// hold only what a caller assigns.
        /// </summary>
        [Display(Name = "MostRecentCollegeEstPoints")]
        [DataType(DataType.Text)]
        [Editable(false)]
        public decimal? MostRecentCollegeEstPoints2dp { get; set; }

        /// <summary>
        /// Not filled from the DTO's MostRecentCollegeEstGrade: CopyDatabaseToViewModel puts that
        /// value into NTG instead.
        /// </summary>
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
        /// Builds a new StudentDTO from a grid row for saving. A null row gives a DTO with every
        /// property at its default, and no exception is thrown. Otherwise text passes through,
        /// numbers become text, and age, QoE points, grades, effort grades and notes never reach
        /// the DTO as null. PTGGradeOb, GradeOb1–12 and EffortGradeOb1–12 are read without a null
        /// check, so each must be set on the row; rows made by CopyDatabaseToViewModel always have
        /// them. DOB, department, qualification, duration, size, level, cohort and the date strings
        /// are not copied.
        /// </summary>
        public static TC.DAL.DataMGT.DTO.StudentDTO CopyViewModelToDTO(StudentGridViewModel vm)
        {
            TC.DAL.DataMGT.DTO.StudentDTO resultDTO = new TC.DAL.DataMGT.DTO.StudentDTO();

            // Only a null row is guarded. An empty DTO is still returned in that case.
            if (vm != null)
            {
                resultDTO.ID = vm.ID;

                resultDTO.VA_Type = vm.VA_Type;

                resultDTO.StudentRef = vm.StudentRef;

                resultDTO.Forenames = vm.Forenames;
                resultDTO.Surname = vm.Surname;
                // A null Age gives "". An Age of 17 gives "17" through Convert.ToString.
                if (vm.Age == null)
                {
                    resultDTO.Age = "";
                }
                else
                {
                    resultDTO.Age = Convert.ToString(vm.Age);
                }

                resultDTO.Gender = vm.Gender;
                resultDTO.Ethnicity = vm.Ethnicity;

                resultDTO.GroupID = vm.GroupID;
                resultDTO.GroupCode = vm.GroupCode;
                resultDTO.GroupTitle = vm.GroupTitle;

                resultDTO.CourseCode = vm.CourseCode;
                resultDTO.CourseTitle = vm.CourseTitle;
                resultDTO.LearningAimRef = vm.LearningAimRef;
                resultDTO.LearningAimTitle = vm.LearningAimTitle;

                // Starts at "" and is overwritten only when a value exists. Convert.ToString uses
                // the current culture, so 12.5 may become "12,5" where the decimal separator is a
                // comma. CopyDatabaseToViewModel parses it back with the same current culture.
                resultDTO.QOEPoints = "";
                if (vm.QOEPoints != null)
                {
                    resultDTO.QOEPoints = Convert.ToString(vm.QOEPoints);
                }

                // NTG and NTGplus go to the DTO's estimated-grade fields, mirroring the load path.
                resultDTO.MostRecentCollegeEstGrade = vm.NTG;

                resultDTO.MostRecentCollegeEstGradeInflated = vm.NTGplus;

                resultDTO.InYearValueAdded = vm.InYearValueAdded;
                resultDTO.InYearValueAdddedvsNat = vm.InYearValueAdddedvsNat;
                resultDTO.FinalValueAdded = vm.FinalValueAdded;
                resultDTO.FinalValueAddedvsNat = vm.FinalValueAddedvsNat;

                resultDTO.CompletionDescription = vm.CompletionDescription;

                // A null GradeName becomes "". PTGGradeOb itself is dereferenced, so a null object
                // throws NullReferenceException here.
                if (vm.PTGGradeOb.GradeName == null)
                {
                    resultDTO.PersonalTargetGrade = "";
                }
                else
                {
                    resultDTO.PersonalTargetGrade = vm.PTGGradeOb.GradeName;
                }
 
                // The twelve grade slots follow one pattern: the grade name text is sent, and a
                // null name becomes "".
                if (vm.GradeOb1.GradeName == null)
                {
                    resultDTO.Grade1 = "";
                }
                else
                {
                    resultDTO.Grade1 = vm.GradeOb1.GradeName;
                }

                if (vm.GradeOb2.GradeName == null)
                {
                    resultDTO.Grade2 = "";
                }
                else
                {
                    resultDTO.Grade2 = vm.GradeOb2.GradeName;
                }

                if (vm.GradeOb3.GradeName == null)
                {
                    resultDTO.Grade3 = "";
                }
                else
                {
                    resultDTO.Grade3 = vm.GradeOb3.GradeName;
                }

                if (vm.GradeOb4.GradeName == null)
                {
                    resultDTO.Grade4 = "";
                }
                else
                {
                    resultDTO.Grade4 = vm.GradeOb4.GradeName;
                }

                if (vm.GradeOb5.GradeName == null)
                {
                    resultDTO.Grade5 = "";
                }
                else
                {
                    resultDTO.Grade5 = vm.GradeOb5.GradeName;
                }

                if (vm.GradeOb6.GradeName == null)
                {
                    resultDTO.Grade6 = "";
                }
                else
                {
                    resultDTO.Grade6 = vm.GradeOb6.GradeName;
                }

                if (vm.GradeOb7.GradeName == null)
                {
                    resultDTO.Grade7 = "";
                }
                else
                {
                    resultDTO.Grade7 = vm.GradeOb7.GradeName;
                }

                if (vm.GradeOb8.GradeName == null)
                {
                    resultDTO.Grade8 = "";
                }
                else
                {
                    resultDTO.Grade8 = vm.GradeOb8.GradeName;
                }

                if (vm.GradeOb9.GradeName == null)
                {
                    resultDTO.Grade9 = "";
                }
                else
                {
                    resultDTO.Grade9 = vm.GradeOb9.GradeName;
                }

                if (vm.GradeOb10.GradeName == null)
                {
                    resultDTO.Grade10 = "";
                }
                else
                {
                    resultDTO.Grade10 = vm.GradeOb10.GradeName;
                }

                if (vm.GradeOb11.GradeName == null)
                {
                    resultDTO.Grade11 = "";
                }
                else
                {
                    resultDTO.Grade11 = vm.GradeOb11.GradeName;
                }

                if (vm.GradeOb12.GradeName == null)
                {
                    resultDTO.Grade12 = "";
                }
                else
                {
                    resultDTO.Grade12 = vm.GradeOb12.GradeName;
                }

                // Effort grades test GradeName for null but send GradeID as text. A slot with
                // GradeName "B" and GradeID 3 produces "3", while a null GradeName produces ""
                // whatever the GradeID holds. The same holds for EffortGrade2 to EffortGrade12.
                if (vm.EffortGradeOb1.GradeName == null)
                {
                    resultDTO.EffortGrade1 = "";
                }
                else
                {
                    resultDTO.EffortGrade1 = vm.EffortGradeOb1.GradeID.ToString();
                }

                if (vm.EffortGradeOb2.GradeName == null)
                {
                    resultDTO.EffortGrade2 = "";
                }
                else
                {
                    resultDTO.EffortGrade2 = vm.EffortGradeOb2.GradeID.ToString();
                }

                if (vm.EffortGradeOb3.GradeName == null)
                {
                    resultDTO.EffortGrade3 = "";
                }
                else
                {
                    resultDTO.EffortGrade3 = vm.EffortGradeOb3.GradeID.ToString();
                }

                if (vm.EffortGradeOb4.GradeName == null)
                {
                    resultDTO.EffortGrade4 = "";
                }
                else
                {
                    resultDTO.EffortGrade4 = vm.EffortGradeOb4.GradeID.ToString();
                }

                if (vm.EffortGradeOb5.GradeName == null)
                {
                    resultDTO.EffortGrade5 = "";
                }
                else
                {
                    resultDTO.EffortGrade5 = vm.EffortGradeOb5.GradeID.ToString();
                }

                if (vm.EffortGradeOb6.GradeName == null)
                {
                    resultDTO.EffortGrade6 = "";
                }
                else
                {
                    resultDTO.EffortGrade6 = vm.EffortGradeOb6.GradeID.ToString();
                }

                if (vm.EffortGradeOb7.GradeName == null)
                {
                    resultDTO.EffortGrade7 = "";
                }
                else
                {
                    resultDTO.EffortGrade7 = vm.EffortGradeOb7.GradeID.ToString();
                }

                if (vm.EffortGradeOb8.GradeName == null)
                {
                    resultDTO.EffortGrade8 = "";
                }
                else
                {
                    resultDTO.EffortGrade8 = vm.EffortGradeOb8.GradeID.ToString();
                }

                if (vm.EffortGradeOb9.GradeName == null)
                {
                    resultDTO.EffortGrade9 = "";
                }
                else
                {
                    resultDTO.EffortGrade9 = vm.EffortGradeOb9.GradeID.ToString();
                }

                if (vm.EffortGradeOb10.GradeName == null)
                {
                    resultDTO.EffortGrade10 = "";
                }
                else
                {
                    resultDTO.EffortGrade10 = vm.EffortGradeOb10.GradeID.ToString();
                }

                if (vm.EffortGradeOb11.GradeName == null)
                {
                    resultDTO.EffortGrade11 = "";
                }
                else
                {
                    resultDTO.EffortGrade11 = vm.EffortGradeOb11.GradeID.ToString();
                }

                if (vm.EffortGradeOb12.GradeName == null)
                {
                    resultDTO.EffortGrade12 = "";
                }
                else
                {
                    resultDTO.EffortGrade12 = vm.EffortGradeOb12.GradeID.ToString();
                }


                // Notes1–12 are copied with null replaced by "". Any non-null text, including
                // whitespace, passes through unchanged.
                if (vm.Notes1 == null)
                {
                    resultDTO.Notes1 = "";
                }
                else
                {
                    resultDTO.Notes1 = vm.Notes1;
                }

                if (vm.Notes2 == null)
                {
                    resultDTO.Notes2 = "";
                }
                else
                {
                    resultDTO.Notes2 = vm.Notes2;
                }


                if (vm.Notes3 == null)
                {
                    resultDTO.Notes3 = "";
                }
                else
                {
                    resultDTO.Notes3 = vm.Notes3;
                }

                if (vm.Notes4 == null)
                {
                    resultDTO.Notes4 = "";
                }
                else
                {
                    resultDTO.Notes4 = vm.Notes4;
                }

                if (vm.Notes5 == null)
                {
                    resultDTO.Notes5 = "";
                }
                else
                {
                    resultDTO.Notes5 = vm.Notes5;
                }

                if (vm.Notes6 == null)
                {
                    resultDTO.Notes6 = "";
                }
                else
                {
                    resultDTO.Notes6 = vm.Notes6;
                }

                if (vm.Notes7 == null)
                {
                    resultDTO.Notes7 = "";
                }
                else
                {
                    resultDTO.Notes7 = vm.Notes7;
                }

                if (vm.Notes8 == null)
                {
                    resultDTO.Notes8 = "";
                }
                else
                {
                    resultDTO.Notes8 = vm.Notes8;
                }

                if (vm.Notes9 == null)
                {
                    resultDTO.Notes9 = "";
                }
                else
                {
                    resultDTO.Notes9 = vm.Notes9;
                }

                if (vm.Notes10 == null)
                {
                    resultDTO.Notes10 = "";
                }
                else
                {
                    resultDTO.Notes10 = vm.Notes10;
                }

                if (vm.Notes11 == null)
                {
                    resultDTO.Notes11 = "";
                }
                else
                {
                    resultDTO.Notes11 = vm.Notes11;
                }

                if (vm.Notes12 == null)
                {
                    resultDTO.Notes12 = "";
                }
                else
                {
                    resultDTO.Notes12 = vm.Notes12;
                }




            }


            // Returned for both the null and the filled case, as a new object the caller owns.
            return resultDTO;
        }

        /// <summary>
        /// Converts each StudentDTO into a new StudentGridViewModel, keeping the input order, one
        /// row per DTO with no filtering or deduplication. An empty list gives an empty result. A
        /// null list throws when foreach asks for its enumerator, and a null element throws on its
        /// first property read. Age and QOEPoints are parsed with Convert, so non-numeric text
        /// throws FormatException and ends the whole call with no list returned.
        /// </summary>
        public static List<StudentGridViewModel> CopyDatabaseToViewModel(List<TC.DAL.DataMGT.DTO.StudentDTO> dtoList)
        {
            List<StudentGridViewModel> modelList = new List<StudentGridViewModel>();

            foreach (TC.DAL.DataMGT.DTO.StudentDTO sto in dtoList)
            {
                StudentGridViewModel vm = new StudentGridViewModel();

                vm.ID = sto.ID;

                vm.GroupID = sto.GroupID;

                vm.VA_Type = sto.VA_Type;
                // StudentRef goes through Convert.ToString here, while the save path copies it
                // back as is.
                vm.StudentRef = Convert.ToString(sto.StudentRef);

                vm.Forenames = sto.Forenames;
                vm.Surname = sto.Surname;
                // Null or "" gives null, and "17" gives 17. Text such as " " or "17.5" makes
                // Convert.ToInt32 throw FormatException.
                if (string.IsNullOrEmpty(sto.Age))
                {
                    vm.Age = null;
                }
                else
                {
                    vm.Age = Convert.ToInt32(sto.Age);
                }
                // Defaults to "" so the grid gets text even without a date. DOB itself stays at
                // the new object's default when the DTO has none.
                vm.DOBstring = "";
                if (sto.DOB != null)
                {
                    vm.DOB = sto.DOB;
                    // ToOnegradeDateString is an extension from TC.DAL.Extensions; the text it
                    // returns is what the grid displays.
                    vm.DOBstring = sto.DOB.Value.ToOnegradeDateString();
                }

                vm.Gender = sto.Gender;
                vm.Ethnicity = sto.Ethnicity;

                vm.GroupCode = sto.GroupCode;
                vm.GroupTitle = sto.GroupTitle;

                vm.CourseCode = sto.CourseCode;
                vm.CourseTitle = sto.CourseTitle;
                vm.LearningAimRef = sto.LearningAimRef;
                vm.LearningAimTitle = sto.LearningAimTitle;

                // Department and qualification fields are loaded here, but the save path does not
                // send them back.
                vm.DepartmentName = sto.DepartmentName;

                vm.Qualification = sto.Qualification;
                vm.QualificationDescription = sto.QualificationDescription;

                // Each grade slot gets its own StudentGradeViewModel with GradeID 0 and the DTO
                // text as GradeName. Every GradeObN is therefore non-null even when the DTO grade
                // is null, which CopyViewModelToDTO relies on when it reads GradeName.
                StudentGradeViewModel gradeOb1 = new StudentGradeViewModel();
                gradeOb1.GradeID = 0;
                gradeOb1.GradeName = sto.Grade1;
                vm.GradeOb1 = gradeOb1;

                StudentGradeViewModel gradeOb2 = new StudentGradeViewModel();
                gradeOb2.GradeID = 0;
                gradeOb2.GradeName = sto.Grade2;
                vm.GradeOb2 = gradeOb2;

                StudentGradeViewModel gradeOb3 = new StudentGradeViewModel();
                gradeOb3.GradeID = 0;
                gradeOb3.GradeName = sto.Grade3;
                vm.GradeOb3 = gradeOb3;

                StudentGradeViewModel gradeOb4 = new StudentGradeViewModel();
                gradeOb4.GradeID = 0;
                gradeOb4.GradeName = sto.Grade4;
                vm.GradeOb4 = gradeOb4;

                StudentGradeViewModel gradeOb5 = new StudentGradeViewModel();
                gradeOb5.GradeID = 0;
                gradeOb5.GradeName = sto.Grade5;
                vm.GradeOb5 = gradeOb5;

                StudentGradeViewModel gradeOb6 = new StudentGradeViewModel();
                gradeOb6.GradeID = 0;
                gradeOb6.GradeName = sto.Grade6;
                vm.GradeOb6 = gradeOb6;

                StudentGradeViewModel gradeOb7 = new StudentGradeViewModel();
                gradeOb7.GradeID = 0;
                gradeOb7.GradeName = sto.Grade7;
                vm.GradeOb7 = gradeOb7;

                StudentGradeViewModel gradeOb8 = new StudentGradeViewModel();
                gradeOb8.GradeID = 0;
                gradeOb8.GradeName = sto.Grade8;
                vm.GradeOb8 = gradeOb8;

                StudentGradeViewModel gradeOb9 = new StudentGradeViewModel();
                gradeOb9.GradeID = 0;
                gradeOb9.GradeName = sto.Grade9;
                vm.GradeOb9 = gradeOb9;

                StudentGradeViewModel gradeOb10 = new StudentGradeViewModel();
                gradeOb10.GradeID = 0;
                gradeOb10.GradeName = sto.Grade10;
                vm.GradeOb10 = gradeOb10;

                StudentGradeViewModel gradeOb11 = new StudentGradeViewModel();
                gradeOb11.GradeID = 0;
                gradeOb11.GradeName = sto.Grade11;
                vm.GradeOb11 = gradeOb11;

                StudentGradeViewModel gradeOb12 = new StudentGradeViewModel();
                gradeOb12.GradeID = 0;
                gradeOb12.GradeName = sto.Grade12;
                vm.GradeOb12 = gradeOb12;

                // Effort grades are wrapped the same way, with the DTO text in GradeName and
                // GradeID left at 0. CopyViewModelToDTO reads GradeID, not GradeName, for these
                // slots.
                StudentGradeViewModel egradeOb1 = new StudentGradeViewModel();
                egradeOb1.GradeID = 0;
                egradeOb1.GradeName = sto.EffortGrade1;
                vm.EffortGradeOb1 = egradeOb1;

                StudentGradeViewModel egradeOb2 = new StudentGradeViewModel();
                egradeOb2.GradeID = 0;
                egradeOb2.GradeName = sto.EffortGrade2;
                vm.EffortGradeOb2 = egradeOb2;

                StudentGradeViewModel egradeOb3 = new StudentGradeViewModel();
                egradeOb3.GradeID = 0;
                egradeOb3.GradeName = sto.EffortGrade3;
                vm.EffortGradeOb3 = egradeOb3;

                StudentGradeViewModel egradeOb4 = new StudentGradeViewModel();
                egradeOb4.GradeID = 0;
                egradeOb4.GradeName = sto.EffortGrade4;
                vm.EffortGradeOb4 = egradeOb4;

                StudentGradeViewModel egradeOb5 = new StudentGradeViewModel();
                egradeOb5.GradeID = 0;
                egradeOb5.GradeName = sto.EffortGrade5;
                vm.EffortGradeOb5 = egradeOb5;

                StudentGradeViewModel egradeOb6 = new StudentGradeViewModel();
                egradeOb6.GradeID = 0;
                egradeOb6.GradeName = sto.EffortGrade6;
                vm.EffortGradeOb6 = egradeOb6;

                StudentGradeViewModel egradeOb7 = new StudentGradeViewModel();
                egradeOb7.GradeID = 0;
                egradeOb7.GradeName = sto.EffortGrade7;
                vm.EffortGradeOb7 = egradeOb7;

                StudentGradeViewModel egradeOb8 = new StudentGradeViewModel();
                egradeOb8.GradeID = 0;
                egradeOb8.GradeName = sto.EffortGrade8;
                vm.EffortGradeOb8 = egradeOb8;

                StudentGradeViewModel egradeOb9 = new StudentGradeViewModel();
                egradeOb9.GradeID = 0;
                egradeOb9.GradeName = sto.EffortGrade9;
                vm.EffortGradeOb9 = egradeOb9;

                StudentGradeViewModel egradeOb10 = new StudentGradeViewModel();
                egradeOb10.GradeID = 0;
                egradeOb10.GradeName = sto.EffortGrade10;
                vm.EffortGradeOb10 = egradeOb10;

                StudentGradeViewModel egradeOb11 = new StudentGradeViewModel();
                egradeOb11.GradeID = 0;
                egradeOb11.GradeName = sto.EffortGrade11;
                vm.EffortGradeOb11 = egradeOb11;

                StudentGradeViewModel egradeOb12 = new StudentGradeViewModel();
                egradeOb12.GradeID = 0;
                egradeOb12.GradeName = sto.EffortGrade12;
                vm.EffortGradeOb12 = egradeOb12;

                // Notes are copied as is, including null. Only the save direction turns null into
                // "".
                vm.Notes1 = sto.Notes1;
                vm.Notes2 = sto.Notes2;
                vm.Notes3 = sto.Notes3;
                vm.Notes4 = sto.Notes4;
                vm.Notes5 = sto.Notes5;
                vm.Notes6 = sto.Notes6;
                vm.Notes7 = sto.Notes7;
                vm.Notes8 = sto.Notes8;
                vm.Notes9 = sto.Notes9;
                vm.Notes10 = sto.Notes10;
                vm.Notes11 = sto.Notes11;
                vm.Notes12 = sto.Notes12;


                // QOEPoints is left null for null or "". Text "12.5" becomes 12.5m, parsed with
                // the current culture, and non-numeric text throws FormatException.
                if (!string.IsNullOrEmpty(sto.QOEPoints))
                {
                    vm.QOEPoints = Convert.ToDecimal(sto.QOEPoints);
                }
                vm.NTG = sto.MostRecentCollegeEstGrade;
                vm.NTGplus = sto.MostRecentCollegeEstGradeInflated;

                // The target grade is wrapped like the other grades, but it also carries the
                // IsNoGrade flag set below.
                StudentGradeViewModel ptgGradeOb = new StudentGradeViewModel();
                ptgGradeOb.GradeID = 0;
                ptgGradeOb.GradeName = sto.PersonalTargetGrade;

                // The ?? "" keeps ToUpper off a null, so a null VA_Type gives "false". "NoGrade"
                // and "NOGRADE" both give "true". IsNoGrade is the string "true" or "false", not a
                // bool.
                if ((vm.VA_Type ?? "").ToUpper() == "NOGRADE")
                {
                    ptgGradeOb.IsNoGrade = "true";
                }
                else
                {
                    ptgGradeOb.IsNoGrade = "false";
                }
                vm.PTGGradeOb = ptgGradeOb;

                // Completion and value-added texts pass through unchanged. The save path copies
                // them back under the same names.
                vm.CompletionDescription = sto.CompletionDescription;

                vm.InYearValueAdded = sto.InYearValueAdded;
                vm.InYearValueAdddedvsNat = sto.InYearValueAdddedvsNat;
                vm.FinalValueAdded = sto.FinalValueAdded;
                vm.FinalValueAddedvsNat = sto.FinalValueAddedvsNat;

                // Duration, size, level, cohort and the three date strings are copied unchanged as
                // text. None of them is sent back by CopyViewModelToDTO.
                vm.Duration = sto.Duration;

                vm.Size = sto.Size;
                vm.NVQLevel = sto.NVQLevel;
                vm.Cohort = sto.Cohort;

                vm.StartDatestring = sto.StartDatestring;
                vm.PlannedEndDatestring = sto.PlannedEndDatestring;
                vm.ActualEndDatestring = sto.ActualEndDatestring;

                vm.EnrolmentGrade = sto.EnrolmentGrade;
                vm.InyearValueAddedPopupInfo = sto.InyearValueAddedPopupInfo;
                vm.FinalValueAddedPopupInfo = sto.FinalValueAddedPopupInfo;
                vm.OriginOfQOEText = sto.OriginOfQOEText;

                // The row is added only after every property is set. A FormatException above
                // therefore never leaves a half-filled row in the list, though the exception still
                // escapes the method.
                modelList.Add(vm);
            }


            // One entry per input DTO, in input order.
            return modelList;
        }





    }
}
