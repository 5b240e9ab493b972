/*
 * Holds the view classes for In Year Progress data and the controller actions that serve its
 * grids, drop-down lists and graph. vEnrolmentView, LearningAimView, CourseView and
 * vEngMatStudentUserView extend baseView with properties whose data annotations set maximum text
 * lengths and mark required fields; GroupView adds nothing. OneGradeController hands each request
 * to a static InYearProgressViewModel method. It returns the Grid or DropDownList that method
 * builds, or a partial view wrapped around it. Grid actions read their arguments from named
 * request values, while the matching Update actions take the same arguments as bound parameters
 * and wrap the same grid in the "Grid" partial.
 */
namespace OneGradeWeb
{
    using Microsoft.CSharp.RuntimeBinder;
    using SELDEVEX;
    using System;
    using System.ComponentModel.DataAnnotations;
    using System.Runtime.CompilerServices;

    /// <summary>
    /// One enrolment row: student, learning aim, dates, grades, user-defined fields and outcome
    /// counts. StringLength caps each text field and Required marks those validation treats as
    /// mandatory.
    /// </summary>
    public class vEnrolmentView : baseView
    {
        [Required]
        public int ID { get; set; }

        [StringLength(5), Required]
        public string AcademicYearID { get; set; }

        [StringLength(20), Required]
        public string StudentRef { get; set; }

        [StringLength(100)]
        public string Surname { get; set; }

        [StringLength(100)]
        public string Forenames { get; set; }

        /// <summary>
        /// DOB, PlannedEndDate, ActualEndDate and UserDefinedDate are nullable and can stay empty,
        /// while StartDate is a plain DateTime that holds DateTime.MinValue until set.
        /// </summary>
        public DateTime? DOB { get; set; }

        [StringLength(1)]
        public string Gender { get; set; }

        [StringLength(8), Required]
        public string LearningAimRef { get; set; }

        [StringLength(255)]
        public string LearningAimRefTitle { get; set; }

        [Required]
        public DateTime StartDate { get; set; }

        public DateTime? PlannedEndDate { get; set; }

        public DateTime? ActualEndDate { get; set; }

        [Required]
        public int CompletionID { get; set; }

        [StringLength(50)]
        public string CourseCode { get; set; }

        [StringLength(150)]
        public string Title { get; set; }

        [StringLength(20)]
        public string EnrolmentGrade { get; set; }

        [StringLength(255)]
        public string UserDefinedString1 { get; set; }

        [StringLength(255)]
        public string UserDefinedString2 { get; set; }

        [StringLength(255)]
        public string UserDefinedString3 { get; set; }

        [StringLength(255)]
        public string UserDefinedString4 { get; set; }

        /// <summary>
        /// UserDefinedNumber is a non-nullable decimal, so an unset value reads as 0, as do
        /// UserDefinedNumber2, Size and OfqualSize.
        /// </summary>
        public decimal UserDefinedNumber { get; set; }

        public DateTime? UserDefinedDate { get; set; }

        [StringLength(255)]
        public string UserDefinedString5 { get; set; }

        [StringLength(255)]
        public string UserDefinedString6 { get; set; }

        [StringLength(255)]
        public string UserDefinedString7 { get; set; }

        [StringLength(255)]
        public string UserDefinedString8 { get; set; }

        public decimal UserDefinedNumber2 { get; set; }

        [Required]
        public int StudentID { get; set; }

        [StringLength(20)]
        public string WholeQualID { get; set; }

        [StringLength(255)]
        public string QualificationDescription { get; set; }

        [StringLength(7), Required]
        public string LookupGrade { get; set; }

        /// <summary>
        /// NoUpdateGradeOnImport is a real bool, whereas EnrolLAimInScope, IsGraded and
        /// IsQualMapped are one-character strings that readers must compare as text.
        /// </summary>
        [Required]
        public bool NoUpdateGradeOnImport { get; set; }

        [StringLength(20)]
        public string OriginalGrade { get; set; }

        [StringLength(1)]
        public string NotionalNVQLevel { get; set; }

        [StringLength(4)]
        public string VAScope { get; set; }

        [StringLength(8)]
        public string CA_LearningAimRef { get; set; }

        [StringLength(255)]
        public string CA_LearningAimRefTitle { get; set; }

        public int? WDNumDaysAfterStart { get; set; }

        public int? AgeOn31Aug { get; set; }

        [StringLength(1), Required]
        public string EnrolLAimInScope { get; set; }

        public decimal Size { get; set; }

        [StringLength(1), Required]
        public string IsGraded { get; set; }

        [StringLength(20)]
        public string MappingInfo { get; set; }

        [StringLength(50)]
        public string TeachingGroupCode { get; set; }

        [StringLength(9), Required]
        public string UngradedQualificationNotCA { get; set; }

        [StringLength(1), Required]
        public string IsQualMapped { get; set; }

        [StringLength(255)]
        public string OfqualGradingScale { get; set; }

        public int? OfqualGLH { get; set; }

        public decimal OfqualSize { get; set; }

        [Required]
        public int CourseID { get; set; }

        public string TeachingGroupTitle { get; set; }

        /// <summary>
        /// Both flags return false; the other views repeat this, except vEngMatStudentUserView,
        /// which overrides only HasLastModifiedColumns.
        /// </summary>
        public override bool HasCreatedColumns { get { return false; } }

        public override bool HasLastModifiedColumns { get { return false; } }

        /// <summary>
        /// CohortName and the fields below carry no annotations, so validation puts no length limit
        /// on them. The five CountOf ints default to 0, and LearningAimView and CourseView carry
        /// the same five.
        /// </summary>
        public string CohortName { get; set; }

        public int CountOfStarter { get; set; }
        public int CountOfContinuer { get; set; }
        public int CountOfComplete { get; set; }
        public int CountOfWithdrawn { get; set; }
        public int CountOfTransfer { get; set; }
        
        /// <summary>
        /// CoreEngMat is a string in all three views that hold it, not the OneGradeEnum.CoreEngMat
        /// type that HomeController parses into.
        /// </summary>
        public string CoreEngMat { get; set; }
        public string StaffGroupingAssociation { get; set; }

        public vEnrolmentView()
        {
        }
    }

    /// <summary>
    /// A learning aim: reference, title, type, level and awarding body are required strings
    /// alongside the required ID. The hours, grading and size figures, CoreEngMat and the outcome
    /// counts are optional.
    /// </summary>
    public class LearningAimView : baseView
    {
        [StringLength(8), Required]
        public string LearningAimRef { get; set; }

        [StringLength(255), Required]
        public string LearningAimRefTitle { get; set; }

        [StringLength(4), Required]
        public string LearningAimRefType { get; set; }

        [StringLength(1), Required]
        public string NotionalNVQLevel { get; set; }

        [StringLength(20), Required]
        public string AwardBodyCode { get; set; }

        [Required]
        public int ID { get; set; }

        [StringLength(255)]
        public string QualificationLevel { get; set; }

        /// <summary>
        /// The hours, qualification time and size-equivalence figures are nullable, so an aim
        /// without them keeps null rather than zero, unlike OfqualSize in vEnrolmentView.
        /// </summary>
        public int? MinimumGuidedLearningHours { get; set; }

        public int? MaximumGuidedLearningHours { get; set; }

        public int? TotalQualificationTime { get; set; }

        public int? GuidedLearningHours { get; set; }

        [StringLength(255)]
        public string OverallGradingType { get; set; }

        public decimal? GCESizeEquivalence { get; set; }

        public decimal? GCSESizeEquivalence { get; set; }

        [StringLength(255)]
        public string GradingScale { get; set; }

        /// <summary>
        /// AB, Map and DC are short codes of at most 3, 4 and 4 characters, with ABName, ABAcronym
        /// and DCName holding longer text beside them.
        /// </summary>
        [StringLength(3)]
        public string AB { get; set; }

        [StringLength(4)]
        public string Map { get; set; }

        [StringLength(4)]
        public string DC { get; set; }

        [StringLength(255)]
        public string ABName { get; set; }

        [StringLength(50)]
        public string ABAcronym { get; set; }

        [StringLength(255)]
        public string DCName { get; set; }

        [StringLength(20)]
        public string SSFT1 { get; set; }

        [StringLength(20)]
        public string SSFT2 { get; set; }

        public override bool HasCreatedColumns { get { return false; } }
        public override bool HasLastModifiedColumns { get { return false; } }

        public string CoreEngMat { get; set; }
        public int CountOfStarter { get; set; }
        public int CountOfContinuer { get; set; }
        public int CountOfComplete { get; set; }
        public int CountOfWithdrawn { get; set; }
        public int CountOfTransfer { get; set; }

        public LearningAimView()
        {
        }
    }

    /// <summary>
    /// Declares no members; everything it exposes comes from baseView.
    /// </summary>
    public class GroupView : baseView
    {
        public GroupView()
        {
        }
    }

    /// <summary>
    /// A course row where ID, AcademicYearID and CourseCode are required. The remaining text and
    /// learning-aim fields are optional, alongside the same CoreEngMat and counts as the views
    /// above.
    /// </summary>
    public class CourseView : baseView
    {
        [Required]
        public int ID { get; set; }

        [StringLength(5), Required]
        public string AcademicYearID { get; set; }

        [StringLength(50), Required]
        public string CourseCode { get; set; }

        [StringLength(150)]
        public string Title { get; set; }

        [StringLength(255)]
        public string UserDefinedString1 { get; set; }

        [StringLength(255)]
        public string UserDefinedString2 { get; set; }

        [StringLength(255)]
        public string UserDefinedString3 { get; set; }

        [StringLength(255)]
        public string UserDefinedString4 { get; set; }

        [StringLength(8)]
        public string LearningAimRef { get; set; }

        [StringLength(255)]
        public string LearningAimRefTitle { get; set; }

        [StringLength(1)]
        public string NotionalNVQLevel { get; set; }

        [StringLength(20)]
        public string AwardBodyCode { get; set; }

        public override bool HasCreatedColumns { get { return false; } }

        public override bool HasLastModifiedColumns { get { return false; } }

        public string CoreEngMat { get; set; }
        public int CountOfStarter { get; set; }
        public int CountOfContinuer { get; set; }
        public int CountOfComplete { get; set; }
        public int CountOfWithdrawn { get; set; }
        public int CountOfTransfer { get; set; }

        public CourseView()
        {
        }
    }

    /// <summary>
    /// Pairs a user with a student record and a permission group type. Every field except
    /// EmailAddress, DateOfBirth and PermissionGroupTypeID is Required.
    /// </summary>
    public class vEngMatStudentUserView : baseView
    {
        [Required]
        public int EngMatStudentUserID { get; set; }

        [Required]
        public int EngMatStudentID { get; set; }

        [Required]
        public int UserID { get; set; }

        [StringLength(24), Required]
        public string UserName { get; set; }

        [StringLength(5), Required]
        public string AcademicYearID { get; set; }

        /// <summary>
        /// StudentRef allows 12 characters here but 20 in vEnrolmentView, so a 15-character
        /// reference passes that view's validation and fails this one.
        /// </summary>
        [StringLength(12), Required]
        public string StudentRef { get; set; }

        [StringLength(100), Required]
        public string Forenames { get; set; }

        [StringLength(100), Required]
        public string Surname { get; set; }

        /// <summary>
        /// 201 is room for a 100-character forename and a 100-character surname plus one more
        /// character.
        /// </summary>
        [StringLength(201), Required]
        public string StudentFullName { get; set; }

        [StringLength(100)]
        public string EmailAddress { get; set; }

        public DateTime? DateOfBirth { get; set; }

        [Required]
        public bool StudentEnabled { get; set; }

        public int? PermissionGroupTypeID { get; set; }

        [StringLength(50), Required]
        public string PermissionGroupTypeName { get; set; }

        /// <summary>
        /// Only HasLastModifiedColumns is overridden; HasCreatedColumns keeps whatever baseView
        /// returns.
        /// </summary>
        public override bool HasLastModifiedColumns { get { return false; } }

        public vEngMatStudentUserView()
        {
        }
    }
}

namespace OneGradeWeb
{
    using SELDEVEX;
    using System;
    using System.Web.Mvc;

    /// <summary>
    /// Every action below inherits Authorize and the LicenceCheck for LicenceType.WM in addition to
    /// its own Permission attributes.
    /// </summary>
    [Authorize, LicenceCheck(LicenceKey.LicenceType.WM)]
    public class OneGradeController : baseController
    {
        [Permission(Permission.PermissionCategory.Page, Permission.PermissionType.Edit, "In Year Progress")]
        public PartialViewResult TabInYearProgress_Core()
        {
            // The tab actions call the grid methods as ordinary C# methods, so MVC runs only the
            // tab's own attributes; the grid method's Permission attributes are not applied again
            // on this path.
            return PartialView("Grid", GridInYearProgress_Core());
        }

        [Permission(Permission.PermissionCategory.Page, Permission.PermissionType.Edit, "In Year Progress")]
        public PartialViewResult TabInYearProgress_English()
        {
            return PartialView("Grid", GridInYearProgress_English());
        }

        [Permission(Permission.PermissionCategory.Page, Permission.PermissionType.Edit, "In Year Progress")]
        public PartialViewResult TabInYearProgress_Maths()
        {
            return PartialView("Grid", GridInYearProgress_Maths());
        }

        /// <summary>
        /// This grid carries both Edit and Open for In Year Progress, while the English and Maths
        /// grids carry only Edit and the EnglishMaths grid only Open.
        /// </summary>
        [Permission(Permission.PermissionCategory.Page, Permission.PermissionType.Edit, "In Year Progress"), Permission(Permission.PermissionCategory.Page, Permission.PermissionType.Open, "In Year Progress")]
        public Grid GridInYearProgress_Core()
        {
            return InYearProgressViewModel.CreateGridInYearProgress(InYearProgressViewModel.GridInYearProgressType.Core);
        }

        [Permission(Permission.PermissionCategory.Page, Permission.PermissionType.Edit, "In Year Progress")]
        public Grid GridInYearProgress_English()
        {
            return InYearProgressViewModel.CreateGridInYearProgress(InYearProgressViewModel.GridInYearProgressType.English);
        }

        [Permission(Permission.PermissionCategory.Page, Permission.PermissionType.Edit, "In Year Progress")]
        public Grid GridInYearProgress_Maths()
        {
            return InYearProgressViewModel.CreateGridInYearProgress(InYearProgressViewModel.GridInYearProgressType.Maths);
        }

        [Permission(Permission.PermissionCategory.Page, Permission.PermissionType.Open, "In Year Progress")]
        public Grid GridInYearProgress_EnglishMaths()
        {
            return InYearProgressViewModel.CreateGridInYearProgress(InYearProgressViewModel.GridInYearProgressType.EnglishMaths);
        }

        [Permission(Permission.PermissionCategory.Page, Permission.PermissionType.Edit, "In Year Progress")]
        public DropDownList LoadDDLInYearProgressGrade()
        {
            // The three grade drop-down actions return the DropDownList object as built, without a
            // view around it.
            return InYearProgressViewModel.LoadDDLInYearProgressGrade();
        }

        [Permission(Permission.PermissionCategory.Page, Permission.PermissionType.Edit, "In Year Progress")]
        public DropDownList LoadDDLEffortGrade()
        {
            return InYearProgressViewModel.LoadDDLEffortGrade();
        }

        [Permission(Permission.PermissionCategory.Page, Permission.PermissionType.Edit, "In Year Progress")]
        public DropDownList LoadDDLHighestStartGrade()
        {
            return InYearProgressViewModel.LoadDDLHighestStartGrade();
        }

        /// <summary>
        /// This attribute carries two triples: Edit on In Year Progress and Open on Student
        /// Selection.
        /// </summary>
        [Permission(Permission.PermissionCategory.Page, Permission.PermissionType.Edit, "In Year Progress", Permission.PermissionCategory.Page, Permission.PermissionType.Open, "Student Selection")]
        public Grid GridInYearProgressQoE()
        {
            // Arguments come from three request values: student ID text, a GradeType name and a
            // show-all flag. A missing value or unknown name makes Enum.Parse throw, though a
            // numeric string such as "3" parses even with no matching member. bool.Parse accepts
            // "true" or "False" in any case but throws FormatException on "1".
            string studentIDs = URLHelper.GetRequestValue("GridInYearProgressQoEHiddenVariables");
            OneGradeEnum.GradeType gradeType = (OneGradeEnum.GradeType)Enum.Parse(typeof(OneGradeEnum.GradeType), URLHelper.GetRequestValue("GridInYearProgressQoEHiddenVariables2"));
            bool showAll = bool.Parse(URLHelper.GetRequestValue("GridInYearProgressQoEHiddenVariables3"));

            return InYearProgressViewModel.CreateGridInYearProgressQoE(studentIDs, gradeType, showAll);
        }

        [Permission(Permission.PermissionCategory.Page, Permission.PermissionType.Edit, "In Year Progress", Permission.PermissionCategory.Page, Permission.PermissionType.Open, "Student Selection")]
        public PartialViewResult UpdateGridInYearProgressQoE(string StudentRef, string GradeType, bool ShowAll)
        {
            // Same grid as GridInYearProgressQoE, with values bound from parameters; StudentRef
            // fills the student-ID slot unchanged and the result is wrapped in the "Grid" partial.
            return PartialView("Grid", InYearProgressViewModel.CreateGridInYearProgressQoE(StudentRef, (OneGradeEnum.GradeType)Enum.Parse(typeof(OneGradeEnum.GradeType), GradeType), ShowAll));
        }

        [Permission(Permission.PermissionCategory.Page, Permission.PermissionType.Edit, "In Year Progress", Permission.PermissionCategory.Page, Permission.PermissionType.Open, "Student Selection")]
        public Grid GridInYearProgressCANational()
        {
            // The student ID text is passed on as read, with no parsing.
            string studentIDs = URLHelper.GetRequestValue("GridInYearProgressCANationalHiddenVariables");

            return InYearProgressViewModel.CreateGridInYearProgressCANational(studentIDs);
        }

        [Permission(Permission.PermissionCategory.Page, Permission.PermissionType.Edit, "In Year Progress")]
        public Grid GridInYearProgressEnrolment()
        {
            string studentIDs = URLHelper.GetRequestValue("GridInYearProgressEnrolmentHiddenVariables");
            // Reads the same three kinds of value as the QoE grid from its own Enrolment keys, and
            // fails the same ways on a bad GradeType or flag.
            OneGradeEnum.GradeType gradeType = (OneGradeEnum.GradeType)Enum.Parse(typeof(OneGradeEnum.GradeType), URLHelper.GetRequestValue("GridInYearProgressEnrolmentHiddenVariables2"));
            bool showAll = bool.Parse(URLHelper.GetRequestValue("GridInYearProgressEnrolmentHiddenVariables3"));

            return InYearProgressViewModel.CreateGridInYearProgressEnrolment(studentIDs, gradeType, showAll);
        }

        [Permission(Permission.PermissionCategory.Page, Permission.PermissionType.Edit, "In Year Progress")]
        public PartialViewResult UpdateGridInYearProgressEnrolment(string StudentID, string GradeType, bool ShowAll)
        {
            return PartialView("Grid", InYearProgressViewModel.CreateGridInYearProgressEnrolment(StudentID, (OneGradeEnum.GradeType)Enum.Parse(typeof(OneGradeEnum.GradeType), GradeType), ShowAll));
        }


        [Permission(Permission.PermissionCategory.Page, Permission.PermissionType.Edit, "In Year Progress")]
        public DropDownList LoadDDLInYearProgressAcademicYear()
        {
            return InYearProgressViewModel.LoadDDLInYearProgressAcademicYear();
        }

        [Permission(Permission.PermissionCategory.Page, Permission.PermissionType.Edit, "In Year Progress")]
        public PartialViewResult UpdateInYearProgressGraph(int QualificationID, string AcademicYearCode)
        {
            // The partial is addressed by full path into the Reporting views folder, so moving or
            // renaming that file breaks this action.
            return PartialView("~/Views/Reporting/DashboardSectionGraph.cshtml", InYearProgressViewModel.GenerateInYearProgressGraph(QualificationID, AcademicYearCode));
        }

        [Permission(Permission.PermissionCategory.Page, Permission.PermissionType.Edit, "In Year Progress")]
        public PartialViewResult ShowInYearProgressGridOption(string GridID)
        {
            // The GridID string itself is the view's model, exactly as the client sent it.
            return PartialView("~/Views/OneGrade/InYearProgressStaffGridOption.cshtml", GridID);
        }

    }
}
