/*
 * Serves the English and Maths reporting pages for the student and enrolment views, behind
 * authorisation and the EM licence check on the class. Each page action builds a view model,
 * initialises it and returns the full view. The grid actions rebuild a grid from values the
 * browser sends back: either three hidden-variable request keys per grid, or explicit GradeType,
 * FilterColumn and Filter arguments. The grade type arrives as text and is turned into the
 * GradeType enum with Enum.Parse, which throws when the value is missing or is neither a member
 * name nor a number.
 */
using System;
using System.Web.Mvc;
using OneGradeEnum;
using SELDEVEX;
using static SELDEVEX.Permission;

namespace OneGradeWeb
{
    [Authorize, LicenceCheck(SELDEVEX.LicenceKey.LicenceType.EM)]
    public class EnglishMathsController : baseController
    {
        #region Page Load Methods

        [Permission(PermissionCategory.Page, PermissionType.Open,
       "Reporting English Maths Student"
       )]
        public ActionResult ReportingStudent()
        {
            ReportingEMStudentViewModel vm = new ReportingEMStudentViewModel();
            vm.Initialise();
            return View("ReportingEMStudent", vm);
        }

        [Permission(PermissionCategory.Page, PermissionType.Open,
       "Reporting English Maths Student"
       )]
        public Grid GridEMStudentEnglish()
        {
            // The filter value is read from the key with suffix 2 on the English grid, so
            // both grids pass the same pair of request keys into one builder.
            string GridEMStudentEnglishHiddenVariables = URLHelper.GetRequestValue("GridEMStudentEnglishHiddenVariables");
            string GridEMStudentEnglishHiddenVariables2 = URLHelper.GetRequestValue("GridEMStudentEnglishHiddenVariables2");
            // The third key carries the grade type. The first two go to CreateGridEMStudent in the
            // same positions as FilterColumn and Filter in ShowReportingEMStudentGrid.
            GradeType gradeType = (GradeType)Enum.Parse(typeof(GradeType), URLHelper.GetRequestValue("GridEMStudentEnglishHiddenVariables3"));

            return ReportingEMStudentCtlViewModel.CreateGridEMStudent(GridEMStudentEnglishHiddenVariables, GridEMStudentEnglishHiddenVariables2, gradeType);
        }

        [Permission(PermissionCategory.Page, PermissionType.Open,
       "Reporting English Maths Student"
       )]
        public Grid GridEMStudentMaths()
        {
            string GridEMStudentMathsHiddenVariables = URLHelper.GetRequestValue("GridEMStudentMathsHiddenVariables");
            string GridEMStudentMathsHiddenVariables2 = URLHelper.GetRequestValue("GridEMStudentMathsHiddenVariables2");
            // Same shape as the English grid but read from the Maths keys; the only value passed
            // that names a subject is the parsed grade type.
            GradeType gradeType = (GradeType)Enum.Parse(typeof(GradeType), URLHelper.GetRequestValue("GridEMStudentMathsHiddenVariables3"));

            return ReportingEMStudentCtlViewModel.CreateGridEMStudent(GridEMStudentMathsHiddenVariables, GridEMStudentMathsHiddenVariables2, gradeType);
        }

        [Permission(PermissionCategory.Page, PermissionType.Open,
       "Reporting English Maths Student"
       )]
        public PartialViewResult ShowReportingEMStudentGrid(string GradeType, string FilterColumn, string Filter)
        {
            // The string parameter named GradeType hides the enum type inside this method, which
            // is why the enum is written fully qualified here.
            return PartialView("~/Views/Shared/Grid.cshtml", ReportingEMStudentCtlViewModel.CreateGridEMStudent(FilterColumn, Filter, (OneGradeEnum.GradeType)Enum.Parse(typeof(OneGradeEnum.GradeType), GradeType)));
        }

        [Permission(PermissionCategory.Page, PermissionType.Open,
       "Reporting English Maths Student"
       )]
        public PartialViewResult TabReportingEMStudent_Maths()
        {
            // Configured for Maths and initialised before being handed to the partial view; this
            // controller defines no matching English tab action.
            ReportingEMStudentCtlViewModel vm = new ReportingEMStudentCtlViewModel();
            vm.GradeType = OneGradeEnum.GradeType.Maths;
            vm.Initialise();
            return PartialView("~/Views/EnglishMaths/ReportingEMStudentCtl.cshtml", vm);
        }

        [Permission(PermissionCategory.Page, PermissionType.Open,
       "Reporting English Maths Enrolment"
       )]
        public ActionResult ReportingEnrolment()
        {
            ReportingEMEnrolmentViewModel vm = new ReportingEMEnrolmentViewModel();
            vm.Initialise();
            return View("ReportingEMEnrolment", vm);
        }

        [Permission(PermissionCategory.Page, PermissionType.Open,
       "Reporting English Maths Enrolment"
       )]
        public Grid GridEMEnrolmentEnglish()
        {
            string GridEMEnrolmentEnglishHiddenVariables = URLHelper.GetRequestValue("GridEMEnrolmentEnglishHiddenVariables");
            string GridEMEnrolmentEnglishHiddenVariables2 = URLHelper.GetRequestValue("GridEMEnrolmentEnglishHiddenVariables2");
            // Same three-key pattern as the student grids, passed to CreateGridEMEnrolment with
            // the grade type last.
            GradeType gradeType = (GradeType)Enum.Parse(typeof(GradeType), URLHelper.GetRequestValue("GridEMEnrolmentEnglishHiddenVariables3"));

            return ReportingEMEnrolmentCtlViewModel.CreateGridEMEnrolment(GridEMEnrolmentEnglishHiddenVariables, GridEMEnrolmentEnglishHiddenVariables2, gradeType);
        }

        [Permission(PermissionCategory.Page, PermissionType.Open,
       "Reporting English Maths Enrolment"
       )]
        public Grid GridEMEnrolmentMaths()
        {
            string GridEMEnrolmentMathsHiddenVariables = URLHelper.GetRequestValue("GridEMEnrolmentMathsHiddenVariables");
            string GridEMEnrolmentMathsHiddenVariables2 = URLHelper.GetRequestValue("GridEMEnrolmentMathsHiddenVariables2");
            GradeType gradeType = (GradeType)Enum.Parse(typeof(GradeType), URLHelper.GetRequestValue("GridEMEnrolmentMathsHiddenVariables3"));

            return ReportingEMEnrolmentCtlViewModel.CreateGridEMEnrolment(GridEMEnrolmentMathsHiddenVariables, GridEMEnrolmentMathsHiddenVariables2, gradeType);
        }

        [Permission(PermissionCategory.Page, PermissionType.Open,
       "Reporting English Maths Enrolment"
       )]
        public PartialViewResult ShowReportingEMEnrolmentGrid(string GradeType, string FilterColumn, string Filter)
        {
            // The argument order FilterColumn, Filter, grade type matches the hidden-variable grid
            // actions above.
            return PartialView("~/Views/Shared/Grid.cshtml", ReportingEMEnrolmentCtlViewModel.CreateGridEMEnrolment(FilterColumn, Filter, (OneGradeEnum.GradeType)Enum.Parse(typeof(OneGradeEnum.GradeType), GradeType)));
        }

        [Permission(PermissionCategory.Page, PermissionType.Open,
       "Reporting English Maths Enrolment"
       )]
        public PartialViewResult TabReportingEMEnrolment_Maths()
        {
            // The enrolment counterpart of TabReportingEMStudent_Maths, set to Maths before
            // Initialise.
            ReportingEMEnrolmentCtlViewModel vm = new ReportingEMEnrolmentCtlViewModel();
            vm.GradeType = OneGradeEnum.GradeType.Maths;
            vm.Initialise();
            return PartialView("~/Views/EnglishMaths/ReportingEMEnrolmentCtl.cshtml", vm);
        }

        #endregion
    }
}
