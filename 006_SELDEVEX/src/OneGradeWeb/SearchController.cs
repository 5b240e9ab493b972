/*
 * Serves the search area of the web app. For college structures, learning aims, courses, groups
 * and students it offers a selection page whose tabs list records in grids, and a detail page
 * whose tabs show reporting partials. College structures have two selection tabs ("my" and "all");
 * the other entities add an "all in staff area" tab. A full page action builds its view model,
 * calls Initialise and renders the view. Tab actions return partial views, grid methods get their
 * grids from static view model factories, and the Refresh actions take a posted view model,
 * refresh it and re-render its data view. The controller keeps no fields of its own.
 */
using Elmah;
using Microsoft.SqlServer.Management.Sdk.Sfc;
using Newtonsoft.Json;
using OneGradeEnum;
using SELDEVEX;
using System;
using System.Diagnostics.Tracing;
using System.IO.Ports;
using System.Web;
using System.Web.Mvc;
using System.Web.UI.WebControls;
using static OneGradeEnum.StaffGroupingAssociation;
using static SELDEVEX.LicenceKey;
using static SELDEVEX.Permission;
using static SELDEVEX.URLHelper;

namespace OneGradeWeb
{
    /// <summary>
    /// Authorize and the licence check sit on the class, so they apply to every action below in
    /// addition to that action's own Permission attribute. WM is the only licence type named here.
    /// </summary>
    [Authorize]
    [LicenceCheck(LicenceKey.LicenceType.WM)]
    public class SearchController : baseController
    {
        #region CollegeSrcutureSelection

        /// <summary>
        /// Every member of this region carries the same Open permission on "College Structure
        /// Selection", so renaming that permission means editing all five attributes.
        /// </summary>
        [Permission(PermissionCategory.Page, PermissionType.Open, "College Structure Selection")]
        public ActionResult CollegeStructureSelection()
        {
            // A new view model is built for each request; nothing carries over between requests
            // through this controller.
            var viewModel = new CollegeStructureSelectionViewModel();
            // Initialise runs before the model reaches the view, so the page renders from the
            // model as Initialise leaves it.
            viewModel.Initialise();

            return View(viewModel);
        }

        #region TabCollegeStructureSelection

        /// <summary>
        /// The tab reaches its grid through a plain C# method call, so MVC does not apply the grid
        /// method's attributes on this path. Only this method's Permission attribute guards the
        /// tab.
        /// </summary>
        [Permission(PermissionCategory.Page, PermissionType.Open, "College Structure Selection")]
        public PartialViewResult TabCollegeStructureSelection_MyCollegeStructure()
        {
            // "Grid" is found through MVC's normal view lookup, which checks the controller's own
            // folder and then Shared. The detail tabs further down pass full paths instead.
            return PartialView("Grid", GridCollegeStructureSelection_MyCollegeStructure());
        }

        /// <summary>
        /// Differs from the "my" tab only in which grid method it calls.
        /// </summary>
        [Permission(PermissionCategory.Page, PermissionType.Open, "College Structure Selection")]
        public PartialViewResult TabCollegeStructureSelection_AllCollegeStructure()
        {
            return PartialView("Grid", GridCollegeStructureSelection_AllCollegeStructure());
        }

        /// <summary>
        /// Returns a Grid rather than an ActionResult. When MVC invokes it directly as an action,
        /// it wraps the returned object in a content result built from the object's string form.
        /// The tab methods instead pass the object to the "Grid" partial.
        /// </summary>
        [Permission(PermissionCategory.Page, PermissionType.Open, "College Structure Selection")]
        public Grid GridCollegeStructureSelection_MyCollegeStructure()
        {
            // The grid type enum is the only input; nothing from the request is passed to the
            // factory, so the view model decides which structures belong in the "my" list.
            return CollegeStructureSelectionViewModel.CreateGridCollegeStructureSelection(CollegeStructureSelectionViewModel.GridCollegeStructureSelectionType.MyCollegeStructure);
        }

        [Permission(PermissionCategory.Page, PermissionType.Open, "College Structure Selection")]
        public Grid GridCollegeStructureSelection_AllCollegeStructure()
        {
            // Differs from the "my" variant only in the enum value passed.
            return CollegeStructureSelectionViewModel.CreateGridCollegeStructureSelection(CollegeStructureSelectionViewModel.GridCollegeStructureSelectionType.AllCollegeStructure);
        }

        #endregion

        #endregion

        #region CollegeStructureDetail

        /// <summary>
        /// Detail pages require Edit on their permission name, whereas selection pages require
        /// Open.
        /// </summary>
        [Permission(PermissionCategory.Page, PermissionType.Edit, "College Structure Detail")]
        public ActionResult CollegeStructureDetail()
        {
            // Built and initialised the same way as the selection page model.
            var viewModel = new CollegeStructureDetailViewModel();
            viewModel.Initialise();

            return View(viewModel);
        }

        #region TabCollegeStructureReportingValueAddedGrouped

        /// <summary>
        /// Same Edit permission as the page itself, so any user who can open the detail page can
        /// load this tab.
        /// </summary>
        [Permission(PermissionCategory.Page, PermissionType.Edit, "College Structure Detail")]
        public PartialViewResult TabCollegeStructureReportingValueAddedGrouped()
        {
            // The path is absolute because the shared value-added view lives under ValueAdded, not
            // Search. The learning aim, course and group detail pages reuse this same view, each
            // with a model from its own static factory.
            return PartialView("~/Views/ValueAdded/ReportingValueAddedGroupedCtl.cshtml", CollegeStructureDetailViewModel.TabReportingValueAddedGrouped());
        }

        #endregion

        #region TabCollegeStructure_English

        /// <summary>
        /// The college structure English and Maths tabs build their model here. The learning aim,
        /// course and group tabs delegate this work to CreateEMStudentReporting.
        /// </summary>
        [Permission(PermissionCategory.Page, PermissionType.Edit, "College Structure Detail")]
        public PartialViewResult TabCollegeStructure_English()
        {
            var viewModel = new ReportingEMStudentCtlViewModel();
            // FilterColumn, Filter and GradeType are all set before Initialise is called. Moving
            // Initialise earlier would run it with these properties unset.
            viewModel.FilterColumn = CollegeStructureHelper.CollegeStructureColumnName();
            // The filter value comes from the base controller's RecordID() and is paired with the
            // column name supplied by CollegeStructureHelper.
            viewModel.Filter = RecordID();
            viewModel.GradeType = GradeType.English;
            viewModel.Initialise();

            // Renders the same partial view as the learning aim, course and group English and
            // Maths tabs.
            return PartialView("~/Views/EnglishMaths/ReportingEMStudentCtl.cshtml", viewModel);
        }

        #endregion

        #region TabCollegeStructure_Maths

        /// <summary>
        /// Identical to TabCollegeStructure_English except for the grade type.
        /// </summary>
        [Permission(PermissionCategory.Page, PermissionType.Edit, "College Structure Detail")]
        public PartialViewResult TabCollegeStructure_Maths()
        {
            var viewModel = new ReportingEMStudentCtlViewModel();
            viewModel.FilterColumn = CollegeStructureHelper.CollegeStructureColumnName();
            viewModel.Filter = RecordID();
            // Maths is the only value that differs from the English tab above.
            viewModel.GradeType = GradeType.Maths;
            viewModel.Initialise();

            return PartialView("~/Views/EnglishMaths/ReportingEMStudentCtl.cshtml", viewModel);
        }

        #endregion

        #region ChangeStaffCollegeStructureAssociation

        /// <summary>
        /// staffGroupingAssociation arrives as text and must name a member of
        /// StaffGroupingAssociation.
        /// </summary>
        [Permission(PermissionCategory.Page, PermissionType.Edit, "College Structure Detail")]
        public PartialViewResult ChangeStaffCollegeStructureAssociation(string staffGroupingAssociation)
        {
            // Enum.Parse is case-sensitive here. It throws ArgumentException for an unknown name
            // and ArgumentNullException when the value is missing, so a bad request fails before
            // the view model is reached. A numeric string such as "7" still parses, even if no
            // member has that value. Whatever the view model returns is rendered through
            // MessageViewer.
            return PartialView("MessageViewer", CollegeStructureDetailViewModel.ChangeStaffCollegeStructureAssociation((StaffGroupingAssociation)Enum.Parse(typeof(StaffGroupingAssociation), staffGroupingAssociation)));
        }

        #endregion

        #region ReloadPagePagelCollegeStructureDetail

        /// <summary>
        /// Rebuilds only the page panel for the CoreEngMat value named by the request.
        /// </summary>
        [Permission(PermissionCategory.Page, PermissionType.Edit, "College Structure Detail")]
        public PartialViewResult ReloadPagePagelCollegeStructureDetail(string coreEngMat)
        {
            var viewModel = new CollegeStructureDetailViewModel();
            // The parsing rules are the same as for the association change above: unknown or
            // missing names throw, and numeric strings pass.
            viewModel.CoreEngMat = (CoreEngMat)Enum.Parse(typeof(CoreEngMat), coreEngMat);
            // The detail is loaded before SetPagePanel is called, the same order
            // ReloadPagePagelGroupDetail uses. Keep load first when changing either method.
            viewModel.LoadCollegeStructureDetail();
            viewModel.SetPagePanel();

            // Only the PagePanel part of the model is sent back, not the whole detail view model.
            return PartialView("PagePanel", viewModel.PagePanel);
        }

        #endregion

        #endregion

        #region LearningAimSelection

        /// <summary>
        /// Follows the college structure selection pattern but has three tabs: my learning aims,
        /// all in the staff area, and all.
        /// </summary>
        [Permission(PermissionCategory.Page, PermissionType.Open, "Learning Aim Selection")]
        public ActionResult LearningAimSelection()
        {
            var viewModel = new LearningAimSelectionViewModel();
            viewModel.Initialise();

            return View(viewModel);
        }

        #region TabLearningAimSelection

        /// <summary>
        /// Like every tab in this region, the tab reaches its grid by a direct call, so only this
        /// attribute is applied.
        /// </summary>
        [Permission(PermissionCategory.Page, PermissionType.Open, "Learning Aim Selection")]
        public PartialViewResult TabLearningAimSelection_MyLearningAim()
        {
            return PartialView("Grid", GridLearningAimSelection_MyLearningAim());
        }

        [Permission(PermissionCategory.Page, PermissionType.Open, "Learning Aim Selection")]
        public PartialViewResult TabLearningAimSelection_AllLearningAimInStaffArea()
        {
            return PartialView("Grid", GridLearningAimSelection_AllLearningAimInStaffArea());
        }

        [Permission(PermissionCategory.Page, PermissionType.Open, "Learning Aim Selection")]
        public PartialViewResult TabLearningAimSelection_AllLearningAim()
        {
            return PartialView("Grid", GridLearningAimSelection_AllLearningAim());
        }

        /// <summary>
        /// Has the same Permission attribute as the tab methods, so a grid fetched directly
        /// requires the same access as its tab.
        /// </summary>
        [Permission(PermissionCategory.Page, PermissionType.Open, "Learning Aim Selection")]
        public Grid GridLearningAimSelection_MyLearningAim()
        {
            return LearningAimSelectionViewModel.CreateGridLearningAimSelection(LearningAimSelectionViewModel.GridLearningAimSelectionType.MyLearningAim);
        }

        [Permission(PermissionCategory.Page, PermissionType.Open, "Learning Aim Selection")]
        public Grid GridLearningAimSelection_AllLearningAimInStaffArea()
        {
            return LearningAimSelectionViewModel.CreateGridLearningAimSelection(LearningAimSelectionViewModel.GridLearningAimSelectionType.AllLearningAimInStaffArea);
        }

        /// <summary>
        /// In each selection region, HttpGet appears only on the "all" grid method. It limits
        /// direct requests to GET and has no effect when the matching tab method calls this method
        /// in code.
        /// </summary>
        [HttpGet]
        [Permission(PermissionCategory.Page, PermissionType.Open, "Learning Aim Selection")]
        public Grid GridLearningAimSelection_AllLearningAim()
        {
            return LearningAimSelectionViewModel.CreateGridLearningAimSelection(LearningAimSelectionViewModel.GridLearningAimSelectionType.AllLearningAim);
        }

        #endregion

        #endregion

        #region LearningAimDetail

        /// <summary>
        /// Unlike the college structure detail page, this page has in-year and capped reporting
        /// tabs as well as value-added and English/Maths tabs.
        /// </summary>
        [Permission(PermissionCategory.Page, PermissionType.Edit, "Learning Aim Detail")]
        public ActionResult LearningAimDetail()
        {
            var viewModel = new LearningAimDetailViewModel();
            viewModel.Initialise();

            return View(viewModel);
        }

        #region TabLearningAimReportingValueAddedGrouped

        [Permission(PermissionCategory.Page, PermissionType.Edit, "Learning Aim Detail")]
        public PartialViewResult TabLearningAimReportingValueAddedGrouped()
        {
            // The model comes from a static factory on LearningAimDetailViewModel, which receives
            // no arguments from this action.
            return PartialView("~/Views/ValueAdded/ReportingValueAddedGroupedCtl.cshtml", LearningAimDetailViewModel.TabReportingValueAddedGrouped());
        }

        #endregion

        /// <summary>
        /// The tab view and the data view rendered by RefreshTabInYearVsFinalGrade are separate
        /// files under Views/Search. This action renders the tab view.
        /// </summary>
        [Permission(PermissionCategory.Page, PermissionType.Edit, "Learning Aim Detail")]
        public PartialViewResult TabLearningAimInYearVsFinalGrade()
        {
            return PartialView("~/Views/Search/ReportingInYearVsFinalGradeTab.cshtml", LearningAimDetailViewModel.TabInYearVsFinalGrade());
        }

        #region RefreshTabInYearVsFinalGrade

        /// <summary>
        /// The attribute carries four category/type/name triplets, for the college structure,
        /// learning aim, course and group detail pages, so one action serves all four. The
        /// attribute itself decides how the triplets combine.
        /// </summary>
        [Permission(PermissionCategory.Page, PermissionType.Edit, "College Structure Detail", PermissionCategory.Page, PermissionType.Edit, "Learning Aim Detail", PermissionCategory.Page, PermissionType.Edit, "Course Detail", PermissionCategory.Page, PermissionType.Edit, "Group Detail")]
        public PartialViewResult RefreshTabInYearVsFinalGrade(ReportingInYearVsFinalGradeViewModel ReportingInYearVsFinalGradeViewModel)
        {
            ReportingInYearVsFinalGradeViewModel.Refresh();

            // Renders the data view, not the tab view used by TabLearningAimInYearVsFinalGrade.
            return PartialView("~/Views/Search/ReportingInYearVsFinalGradeData.cshtml", ReportingInYearVsFinalGradeViewModel);
        }

        #endregion

        #region GridInYearVsFinalGradeDetail

        [Permission(PermissionCategory.Page, PermissionType.Edit, "College Structure Detail", PermissionCategory.Page, PermissionType.Edit, "Learning Aim Detail", PermissionCategory.Page, PermissionType.Edit, "Course Detail", PermissionCategory.Page, PermissionType.Edit, "Group Detail")]
        public Grid GridInYearVsFinalGradeDetail()
        {
            // Here the same name refers to the type, and the static refresh method receives no
            // request input.
            return ReportingInYearVsFinalGradeViewModel.RefreshGridInYearVsFinalGradeDetail();
        }

        #endregion

        #region GridInYearVsFinalGradeAverage

        [Permission(PermissionCategory.Page, PermissionType.Edit, "College Structure Detail", PermissionCategory.Page, PermissionType.Edit, "Learning Aim Detail", PermissionCategory.Page, PermissionType.Edit, "Course Detail", PermissionCategory.Page, PermissionType.Edit, "Group Detail")]
        public Grid GridInYearVsFinalGradeAverage()
        {
            // Uses the same four triplets as the detail grid above.
            return ReportingInYearVsFinalGradeViewModel.RefreshGridInYearVsFinalGradeAverage();
        }

        #endregion

        [Permission(PermissionCategory.Page, PermissionType.Edit, "Learning Aim Detail")]
        public PartialViewResult TabLearningAimInYearVsTargetGrade()
        {
            return PartialView("~/Views/Search/ReportingInYearVsTargetGradeTab.cshtml", LearningAimDetailViewModel.TabInYearVsTargetGrade());
        }

        /// <summary>
        /// Five triplets: student detail is added to the four pages listed on the refresh actions.
        /// </summary>
        [Permission(PermissionCategory.Page, PermissionType.Edit, "College Structure Detail", PermissionCategory.Page, PermissionType.Edit, "Learning Aim Detail", PermissionCategory.Page, PermissionType.Edit, "Course Detail", PermissionCategory.Page, PermissionType.Edit, "Group Detail", PermissionCategory.Page, PermissionType.Edit, "Student Detail")]
        public PartialViewResult TabInYearProgressDetailCore()
        {
            // SetQualificationProgressFormula is called on a fresh instance before the static grid
            // factory runs. The core, English and Maths progress tabs repeat this pair and differ
            // only in the grid type passed.
            var ViewModel = new InYearProgressViewModel();
            ViewModel.SetQualificationProgressFormula();

            return PartialView("Grid", InYearProgressViewModel.CreateGridInYearProgress(InYearProgressViewModel.GridInYearProgressType.Core));
        }

        [Permission(PermissionCategory.Page, PermissionType.Edit, "College Structure Detail", PermissionCategory.Page, PermissionType.Edit, "Learning Aim Detail", PermissionCategory.Page, PermissionType.Edit, "Course Detail", PermissionCategory.Page, PermissionType.Edit, "Group Detail", PermissionCategory.Page, PermissionType.Edit, "Student Detail")]
        public PartialViewResult TabInYearProgressDetailEnglish()
        {
            var ViewModel = new InYearProgressViewModel();
            ViewModel.SetQualificationProgressFormula();

            // English is the only difference from the core tab.
            return PartialView("Grid", InYearProgressViewModel.CreateGridInYearProgress(InYearProgressViewModel.GridInYearProgressType.English));
        }

        [Permission(PermissionCategory.Page, PermissionType.Edit, "College Structure Detail", PermissionCategory.Page, PermissionType.Edit, "Learning Aim Detail", PermissionCategory.Page, PermissionType.Edit, "Course Detail", PermissionCategory.Page, PermissionType.Edit, "Group Detail", PermissionCategory.Page, PermissionType.Edit, "Student Detail")]
        public PartialViewResult TabInYearProgressDetailMaths()
        {
            var ViewModel = new InYearProgressViewModel();
            ViewModel.SetQualificationProgressFormula();

            // Maths is the only difference from the core tab.
            return PartialView("Grid", InYearProgressViewModel.CreateGridInYearProgress(InYearProgressViewModel.GridInYearProgressType.Maths));
        }

        #region RefreshTabInYearVsTargetGrade

        /// <summary>
        /// Mirrors RefreshTabInYearVsFinalGrade for target grades, with the same four triplets and
        /// the same parameter-shadows-type naming.
        /// </summary>
        [Permission(PermissionCategory.Page, PermissionType.Edit, "College Structure Detail", PermissionCategory.Page, PermissionType.Edit, "Learning Aim Detail", PermissionCategory.Page, PermissionType.Edit, "Course Detail", PermissionCategory.Page, PermissionType.Edit, "Group Detail")]
        public PartialViewResult RefreshTabInYearVsTargetGrade(ReportingInYearVsTargetGradeViewModel ReportingInYearVsTargetGradeViewModel)
        {
            ReportingInYearVsTargetGradeViewModel.Refresh();

            return PartialView("~/Views/Search/ReportingInYearVsTargetGradeData.cshtml", ReportingInYearVsTargetGradeViewModel);
        }

        #endregion

        #region GridInYearVsTargetGradeDetail

        [Permission(PermissionCategory.Page, PermissionType.Edit, "College Structure Detail", PermissionCategory.Page, PermissionType.Edit, "Learning Aim Detail", PermissionCategory.Page, PermissionType.Edit, "Course Detail", PermissionCategory.Page, PermissionType.Edit, "Group Detail")]
        public Grid GridInYearVsTargetGradeDetail()
        {
            // A static call on the type; no parameter in this method shadows the name.
            return ReportingInYearVsTargetGradeViewModel.RefreshGridInYearVsTargetGradeDetail();
        }

        #endregion

        #region GridInYearVsTargetGradeAverage

        [Permission(PermissionCategory.Page, PermissionType.Edit, "College Structure Detail", PermissionCategory.Page, PermissionType.Edit, "Learning Aim Detail", PermissionCategory.Page, PermissionType.Edit, "Course Detail", PermissionCategory.Page, PermissionType.Edit, "Group Detail")]
        public Grid GridInYearVsTargetGradeAverage()
        {
            return ReportingInYearVsTargetGradeViewModel.RefreshGridInYearVsTargetGradeAverage();
        }

        #endregion

        #region TabLearningAim_English
        /// <summary>
        /// Delegates model building to CreateEMStudentReporting with the grade type and renders the
        /// same partial as the college structure English tab.
        /// </summary>
        [Permission(PermissionCategory.Page, PermissionType.Edit, "Learning Aim Detail")]
        public PartialViewResult TabLearningAim_English()
        {
            return PartialView("~/Views/EnglishMaths/ReportingEMStudentCtl.cshtml", LearningAimDetailViewModel.CreateEMStudentReporting(GradeType.English));
        }
        #endregion

        #region TabLearningAim_Maths
        /// <summary>
        /// Identical to TabLearningAim_English apart from GradeType.Maths.
        /// </summary>
        [Permission(PermissionCategory.Page, PermissionType.Edit, "Learning Aim Detail")]
        public PartialViewResult TabLearningAim_Maths()
        {
            return PartialView("~/Views/EnglishMaths/ReportingEMStudentCtl.cshtml", LearningAimDetailViewModel.CreateEMStudentReporting(GradeType.Maths));
        }
        #endregion

        #region TabLearningAimCappedInYear
        /// <summary>
        /// The capped tab's model comes from a factory named for the learning aim,
        /// TabLearningAimCappedInYear. The course and group equivalents have their own
        /// entity-specific names.
        /// </summary>
        [Permission(PermissionCategory.Page, PermissionType.Edit, "Learning Aim Detail")]
        public PartialViewResult TabLearningAimCappedInYear()
        {
            return PartialView("~/Views/EnglishMaths/ReportingEMCappedInYearTab.cshtml", LearningAimDetailViewModel.TabLearningAimCappedInYear());
        }
        #endregion

        #region TabLearningAimCappedInYearVsFinal
        /// <summary>
        /// Renders the in-year-vs-final capped tab view, a different file from the plain capped tab
        /// above.
        /// </summary>
        [Permission(PermissionCategory.Page, PermissionType.Edit, "Learning Aim Detail")]
        public PartialViewResult TabLearningAimCappedInYearVsFinal()
        {
            return PartialView("~/Views/EnglishMaths/ReportingEMCappedInYearVsFinalTab.cshtml", LearningAimDetailViewModel.TabLearningAimCappedInYearVsFinal());
        }
        #endregion

        #region RefreshTabEMCappedInYear

        /// <summary>
        /// Three triplets (learning aim, course and group), matching the detail pages in this file
        /// that expose capped tabs; college structure detail is not listed.
        /// </summary>
        [Permission(PermissionCategory.Page, PermissionType.Edit, "Learning Aim Detail", PermissionCategory.Page, PermissionType.Edit, "Course Detail", PermissionCategory.Page, PermissionType.Edit, "Group Detail")]
        public PartialViewResult RefreshTabEMCappedInYear(ReportingEMCappedInYearViewModel ReportingEMCappedInYearViewModel)
        {
            // As with the other refresh actions, the bound parameter shadows the type name, so
            // this is an instance call.
            ReportingEMCappedInYearViewModel.Refresh();

            return PartialView("~/Views/EnglishMaths/ReportingEMCappedInYearData.cshtml", ReportingEMCappedInYearViewModel);
        }

        #endregion

        #region RefreshTabEMCappedInYearVsFinal

        /// <summary>
        /// Binds and refreshes the in-year-vs-final capped model, then renders
        /// ReportingEMCappedInYearData.cshtml, the same data view used by RefreshTabEMCappedInYear.
        /// </summary>
        [Permission(PermissionCategory.Page, PermissionType.Edit, "Learning Aim Detail", PermissionCategory.Page, PermissionType.Edit, "Course Detail", PermissionCategory.Page, PermissionType.Edit, "Group Detail")]
        public PartialViewResult RefreshTabEMCappedInYearVsFinal(ReportingEMCappedInYearVsFinalViewModel ReportingEMCappedInYearVsFinalViewModel)
        {
            ReportingEMCappedInYearVsFinalViewModel.Refresh();

            return PartialView("~/Views/EnglishMaths/ReportingEMCappedInYearData.cshtml", ReportingEMCappedInYearVsFinalViewModel);
        }

        #endregion

        #region GridInYearVsStartPointsDetail

        /// <summary>
        /// Four triplets including college structure detail, whereas the capped refresh actions
        /// above list three.
        /// </summary>
        [Permission(PermissionCategory.Page, PermissionType.Edit, "College Structure Detail", PermissionCategory.Page, PermissionType.Edit, "Learning Aim Detail", PermissionCategory.Page, PermissionType.Edit, "Course Detail", PermissionCategory.Page, PermissionType.Edit, "Group Detail")]
        public Grid GridInYearVsStartPointsDetail()
        {
            // A static method on the capped model type, called with no arguments.
            return ReportingEMCappedInYearViewModel.RefreshGridInYearVsStartPointsDetail();
        }

        #endregion

        #region GridInYearVsFinalDetail

        [Permission(PermissionCategory.Page, PermissionType.Edit, "College Structure Detail", PermissionCategory.Page, PermissionType.Edit, "Learning Aim Detail", PermissionCategory.Page, PermissionType.Edit, "Course Detail", PermissionCategory.Page, PermissionType.Edit, "Group Detail")]
        public Grid GridInYearVsFinalDetail()
        {
            // A static method on the in-year-vs-final capped model type, called with no arguments.
            return ReportingEMCappedInYearVsFinalViewModel.RefreshGridInYearVsFinalDetail();
        }

        #endregion
        #endregion

        #region CourseSelection

        /// <summary>
        /// Course selection follows the same three-tab pattern as learning aim selection.
        /// </summary>
        [Permission(PermissionCategory.Page, PermissionType.Open, "Course Selection")]
        public ActionResult CourseSelection()
        {
            var viewModel = new CourseSelectionViewModel();
            viewModel.Initialise();

            return View(viewModel);
        }

        #region TabCourseSelection

        [Permission(PermissionCategory.Page, PermissionType.Open, "Course Selection")]
        public PartialViewResult TabCourseSelection_MyCourse()
        {
            return PartialView("Grid", GridCourseSelection_MyCourse());
        }

        [Permission(PermissionCategory.Page, PermissionType.Open, "Course Selection")]
        public PartialViewResult TabCourseSelection_AllCourseInStaffArea()
        {
            return PartialView("Grid", GridCourseSelection_AllCourseInStaffArea());
        }

        [Permission(PermissionCategory.Page, PermissionType.Open, "Course Selection")]
        public PartialViewResult TabCourseSelection_AllCourse()
        {
            return PartialView("Grid", GridCourseSelection_AllCourse());
        }

        /// <summary>
        /// The enum value passed to the factory is the only thing that separates the three course
        /// grids.
        /// </summary>
        [Permission(PermissionCategory.Page, PermissionType.Open, "Course Selection")]
        public Grid GridCourseSelection_MyCourse()
        {
            return CourseSelectionViewModel.CreateGridCourseSelection(CourseSelectionViewModel.GridCourseSelectionType.MyCourse);
        }

        [Permission(PermissionCategory.Page, PermissionType.Open, "Course Selection")]
        public Grid GridCourseSelection_AllCourseInStaffArea()
        {
            return CourseSelectionViewModel.CreateGridCourseSelection(CourseSelectionViewModel.GridCourseSelectionType.AllCourseInStaffArea);
        }

        /// <summary>
        /// HttpGet limits only direct requests; the call from TabCourseSelection_AllCourse is
        /// unaffected.
        /// </summary>
        [HttpGet]
        [Permission(PermissionCategory.Page, PermissionType.Open, "Course Selection")]
        public Grid GridCourseSelection_AllCourse()
        {
            return CourseSelectionViewModel.CreateGridCourseSelection(CourseSelectionViewModel.GridCourseSelectionType.AllCourse);
        }

        #endregion

        #endregion

        #region CourseDetail

        /// <summary>
        /// Course detail offers value-added, in-year, English/Maths and capped tabs. It has no
        /// association change or panel reload action in this file.
        /// </summary>
        [Permission(PermissionCategory.Page, PermissionType.Edit, "Course Detail")]
        public ActionResult CourseDetail()
        {
            var viewModel = new CourseDetailViewModel();
            viewModel.Initialise();

            return View(viewModel);
        }

        #region TabCourseReportingValueAddedGrouped

        [Permission(PermissionCategory.Page, PermissionType.Edit, "Course Detail")]
        public PartialViewResult TabCourseReportingValueAddedGrouped()
        {
            // Renders the shared value-added view with a model from CourseDetailViewModel.
            return PartialView("~/Views/ValueAdded/ReportingValueAddedGroupedCtl.cshtml", CourseDetailViewModel.TabReportingValueAddedGrouped());
        }

        #endregion

        [Permission(PermissionCategory.Page, PermissionType.Edit, "Course Detail")]
        public PartialViewResult TabCourseInYearVsFinalGrade()
        {
            // Reuses the Search in-year-vs-final tab view with the course model; its data is
            // refreshed through the shared RefreshTabInYearVsFinalGrade action.
            return PartialView("~/Views/Search/ReportingInYearVsFinalGradeTab.cshtml", CourseDetailViewModel.TabInYearVsFinalGrade());
        }

        [Permission(PermissionCategory.Page, PermissionType.Edit, "Course Detail")]
        public PartialViewResult TabCourseInYearVsTargetGrade()
        {
            // Reuses the in-year-vs-target tab view; its data is refreshed through the shared
            // RefreshTabInYearVsTargetGrade action.
            return PartialView("~/Views/Search/ReportingInYearVsTargetGradeTab.cshtml", CourseDetailViewModel.TabInYearVsTargetGrade());
        }

        #region TabCourse_English
        [Permission(PermissionCategory.Page, PermissionType.Edit, "Course Detail")]
        public PartialViewResult TabCourse_English()
        {
            // The grade type is the only argument, and the same partial as the other English tabs
            // is used.
            return PartialView("~/Views/EnglishMaths/ReportingEMStudentCtl.cshtml", CourseDetailViewModel.CreateEMStudentReporting(GradeType.English));
        }
        #endregion

        #region TabCourse_Maths
        [Permission(PermissionCategory.Page, PermissionType.Edit, "Course Detail")]
        public PartialViewResult TabCourse_Maths()
        {
            return PartialView("~/Views/EnglishMaths/ReportingEMStudentCtl.cshtml", CourseDetailViewModel.CreateEMStudentReporting(GradeType.Maths));
        }
        #endregion

        #region TabCourseCappedInYear
        [Permission(PermissionCategory.Page, PermissionType.Edit, "Course Detail")]
        public PartialViewResult TabCourseCappedInYear()
        {
            // The factory name is specific to courses; the view is the same one the learning aim
            // and group capped tabs use.
            return PartialView("~/Views/EnglishMaths/ReportingEMCappedInYearTab.cshtml", CourseDetailViewModel.TabCourseCappedInYear());
        }
        #endregion

        #region TabCourseCappedInYearVsFinal

        [Permission(PermissionCategory.Page, PermissionType.Edit, "Course Detail")]
        public PartialViewResult TabCourseCappedInYearVsFinal()
        {
            // Same view as the learning aim and group in-year-vs-final capped tabs.
            return PartialView("~/Views/EnglishMaths/ReportingEMCappedInYearVsFinalTab.cshtml", CourseDetailViewModel.TabCourseCappedInYearVsFinal());
        }
        #endregion

        #endregion

        #region GroupSelection

        /// <summary>
        /// Group selection follows the same three-tab pattern as course selection.
        /// </summary>
        [Permission(PermissionCategory.Page, PermissionType.Open, "Group Selection")]
        public ActionResult GroupSelection()
        {
            var viewModel = new GroupSelectionViewModel();
            viewModel.Initialise();

            return View(viewModel);
        }

        #region TabGroupSelection

        [Permission(PermissionCategory.Page, PermissionType.Open, "Group Selection")]
        public PartialViewResult TabGroupSelection_MyGroup()
        {
            return PartialView("Grid", GridGroupSelection_MyGroup());
        }

        [Permission(PermissionCategory.Page, PermissionType.Open, "Group Selection")]
        public PartialViewResult TabGroupSelection_AllGroupInStaffArea()
        {
            return PartialView("Grid", GridGroupSelection_AllGroupInStaffArea());
        }

        [Permission(PermissionCategory.Page, PermissionType.Open, "Group Selection")]
        public PartialViewResult TabGroupSelection_AllGroup()
        {
            return PartialView("Grid", GridGroupSelection_AllGroup());
        }

        [Permission(PermissionCategory.Page, PermissionType.Open, "Group Selection")]
        public Grid GridGroupSelection_MyGroup()
        {
            // The enum value is the only input, so the view model decides what counts as "my"
            // groups.
            return GroupSelectionViewModel.CreateGridGroupSelection(GroupSelectionViewModel.GridGroupSelectionType.MyGroup);
        }

        [Permission(PermissionCategory.Page, PermissionType.Open, "Group Selection")]
        public Grid GridGroupSelection_AllGroupInStaffArea()
        {
            return GroupSelectionViewModel.CreateGridGroupSelection(GroupSelectionViewModel.GridGroupSelectionType.AllGroupInStaffArea);
        }

        /// <summary>
        /// HttpGet affects only direct requests, not the call from TabGroupSelection_AllGroup.
        /// </summary>
        [HttpGet]
        [Permission(PermissionCategory.Page, PermissionType.Open, "Group Selection")]
        public Grid GridGroupSelection_AllGroup()
        {
            return GroupSelectionViewModel.CreateGridGroupSelection(GroupSelectionViewModel.GridGroupSelectionType.AllGroup);
        }

        #endregion

        #endregion

        #region GroupDetail

        /// <summary>
        /// Group detail adds an association change and a panel reload to the reporting tabs shared
        /// with course detail.
        /// </summary>
        [Permission(PermissionCategory.Page, PermissionType.Edit, "Group Detail")]
        public ActionResult GroupDetail()
        {
            var viewModel = new GroupDetailViewModel();
            viewModel.Initialise();

            return View(viewModel);
        }

        #region TabGroupReportingValueAddedGrouped

        [Permission(PermissionCategory.Page, PermissionType.Edit, "Group Detail")]
        public PartialViewResult TabGroupReportingValueAddedGrouped()
        {
            return PartialView("~/Views/ValueAdded/ReportingValueAddedGroupedCtl.cshtml", GroupDetailViewModel.TabReportingValueAddedGrouped());
        }

        #endregion

        [Permission(PermissionCategory.Page, PermissionType.Edit, "Group Detail")]
        public PartialViewResult TabGroupInYearVsFinalGrade()
        {
            // Reuses the Search in-year-vs-final tab view with the group model.
            return PartialView("~/Views/Search/ReportingInYearVsFinalGradeTab.cshtml", GroupDetailViewModel.TabInYearVsFinalGrade());
        }

        [Permission(PermissionCategory.Page, PermissionType.Edit, "Group Detail")]
        public PartialViewResult TabGroupInYearVsTargetGrade()
        {
            return PartialView("~/Views/Search/ReportingInYearVsTargetGradeTab.cshtml", GroupDetailViewModel.TabInYearVsTargetGrade());
        }

        #region TabGroup_English
        [Permission(PermissionCategory.Page, PermissionType.Edit, "Group Detail")]
        public PartialViewResult TabGroup_English()
        {
            return PartialView("~/Views/EnglishMaths/ReportingEMStudentCtl.cshtml", GroupDetailViewModel.CreateEMStudentReporting(GradeType.English));
        }
        #endregion

        #region TabGroup_Maths
        [Permission(PermissionCategory.Page, PermissionType.Edit, "Group Detail")]
        public PartialViewResult TabGroup_Maths()
        {
            return PartialView("~/Views/EnglishMaths/ReportingEMStudentCtl.cshtml", GroupDetailViewModel.CreateEMStudentReporting(GradeType.Maths));
        }
        #endregion

        #region ChangeStaffTeachingGroupAssociation

        /// <summary>
        /// Both strings must name members of their enums.
        /// </summary>
        [Permission(PermissionCategory.Page, PermissionType.Edit, "Group Detail")]
        public PartialViewResult ChangeStaffTeachingGroupAssociation(string coreEngMat, string staffGroupingAssociation)
        {
            // C# evaluates arguments left to right, so coreEngMat is parsed first. If either parse
            // throws, ChangeStaffTeachingGroupAssociation is never called. Parsing is
            // case-sensitive and accepts numeric strings.
            return PartialView("MessageViewer", GroupDetailViewModel.ChangeStaffTeachingGroupAssociation((CoreEngMat)Enum.Parse(typeof(CoreEngMat), coreEngMat), (StaffGroupingAssociation)Enum.Parse(typeof(StaffGroupingAssociation), staffGroupingAssociation)));
        }

        #endregion

        #region ReloadPagePagelGroupDetail
        /// <summary>
        /// Unlike the college structure reload, this action takes no request parameter;
        /// LoadGroupDetail is called with no argument from here.
        /// </summary>
        [Permission(PermissionCategory.Page, PermissionType.Edit, "Group Detail")]
        public PartialViewResult ReloadPagePagelGroupDetail()
        {
            var viewModel = new GroupDetailViewModel();
            // Load runs before SetPagePanel, the same order as the college structure reload.
            viewModel.LoadGroupDetail();
            viewModel.SetPagePanel();

            // Only the panel is returned for the client to swap in.
            return PartialView("PagePanel", viewModel.PagePanel);
        }

        #endregion

        #region TabGroupCappedInYear
        [Permission(PermissionCategory.Page, PermissionType.Edit, "Group Detail")]
        public PartialViewResult TabGroupCappedInYear()
        {
            // The group-specific factory name follows the same per-entity naming as the learning
            // aim and course capped tabs.
            return PartialView("~/Views/EnglishMaths/ReportingEMCappedInYearTab.cshtml", GroupDetailViewModel.TabGroupCappedInYear());
        }
        #endregion

        #region TabGroupCappedInYearVsFinal
        [Permission(PermissionCategory.Page, PermissionType.Edit, "Group Detail")]
        public PartialViewResult TabGroupCappedInYearVsFinal()
        {
            // Same capped in-year-vs-final view as the learning aim and course tabs.
            return PartialView("~/Views/EnglishMaths/ReportingEMCappedInYearVsFinalTab.cshtml", GroupDetailViewModel.TabGroupCappedInYearVsFinal());
        }
        #endregion

        #endregion

        #region StudentSelection

        /// <summary>
        /// Student selection follows the same three-tab pattern as the other selection pages.
        /// </summary>
        [Permission(PermissionCategory.Page, PermissionType.Open, "Student Selection")]
        public ActionResult StudentSelection()
        {
            var viewModel = new StudentSelectionViewModel();
            viewModel.Initialise();

            return View(viewModel);
        }

        #region TabStudentSelection

        [Permission(PermissionCategory.Page, PermissionType.Open, "Student Selection")]
        public PartialViewResult TabStudentSelection_MyStudent()
        {
            return PartialView("Grid", GridStudentSelection_MyStudent());
        }

        [Permission(PermissionCategory.Page, PermissionType.Open, "Student Selection")]
        public PartialViewResult TabStudentSelection_AllStudentInStaffArea()
        {
            return PartialView("Grid", GridStudentSelection_AllStudentInStaffArea());
        }

        [Permission(PermissionCategory.Page, PermissionType.Open, "Student Selection")]
        public PartialViewResult TabStudentSelection_AllStudent()
        {
            return PartialView("Grid", GridStudentSelection_AllStudent());
        }

        [Permission(PermissionCategory.Page, PermissionType.Open, "Student Selection")]
        public Grid GridStudentSelection_MyStudent()
        {
            // The enum value is the only input to the factory.
            return StudentSelectionViewModel.CreateGridStudentSelection(StudentSelectionViewModel.GridStudentSelectionType.MyStudent);
        }

        [Permission(PermissionCategory.Page, PermissionType.Open, "Student Selection")]
        public Grid GridStudentSelection_AllStudentInStaffArea()
        {
            return StudentSelectionViewModel.CreateGridStudentSelection(StudentSelectionViewModel.GridStudentSelectionType.AllStudentInStaffArea);
        }

        /// <summary>
        /// HttpGet limits only direct GET requests to the full student grid.
        /// </summary>
        [HttpGet]
        [Permission(PermissionCategory.Page, PermissionType.Open, "Student Selection")]
        public Grid GridStudentSelection_AllStudent()
        {
            return StudentSelectionViewModel.CreateGridStudentSelection(StudentSelectionViewModel.GridStudentSelectionType.AllStudent);
        }

        #endregion

        #endregion

        #region StudentDetail

        /// <summary>
        /// Student detail has only enrolment and QoE tabs here, each split into core, English and
        /// Maths. It has none of the value-added, in-year or capped tabs the other detail pages
        /// use.
        /// </summary>
        [Permission(PermissionCategory.Page, PermissionType.Edit, "Student Detail")]
        public ActionResult StudentDetail()
        {
            var viewModel = new StudentDetailViewModel();
            viewModel.Initialise();

            return View(viewModel);
        }

        #region TabStudentDetail_Enrolment

        /// <summary>
        /// The enrolment tabs call grid methods defined in the second region of the same name
        /// further down; the region name appears twice in this class.
        /// </summary>
        [Permission(PermissionCategory.Page, PermissionType.Edit, "Student Detail")]
        public PartialViewResult TabStudentDetail_EnrolmentCore()
        {
            return PartialView("Grid", GridValueAddedEnrolmentCore());
        }

        [Permission(PermissionCategory.Page, PermissionType.Edit, "Student Detail")]
        public PartialViewResult TabStudentDetail_EnrolmentEnglish()
        {
            return PartialView("Grid", GridValueAddedEnrolmentEnglish());
        }

        [Permission(PermissionCategory.Page, PermissionType.Edit, "Student Detail")]
        public PartialViewResult TabStudentDetail_EnrolmentMaths()
        {
            return PartialView("Grid", GridValueAddedEnrolmentMaths());
        }

        #endregion

        #region TabStudentDetail_QoE

        /// <summary>
        /// The core QoE tab builds and initialises a full view model and renders a dedicated view,
        /// whereas the English and Maths QoE tabs render a bare grid.
        /// </summary>
        [Permission(PermissionCategory.Page, PermissionType.Edit, "Student Detail")]
        public PartialViewResult TabStudentDetail_QoECore()
        {
            var viewModel = new StudentDetailTabQoECoreViewModel();
            viewModel.Initialise();

            // The view is under Search but named by full path, unlike the "Grid" partial used by
            // the other tabs.
            return PartialView("~/Views/Search/StudentDetailTabQoECore.cshtml", viewModel);
        }

        [Permission(PermissionCategory.Page, PermissionType.Edit, "Student Detail")]
        public PartialViewResult TabStudentDetail_QoEEnglish()
        {
            return PartialView("Grid", GridInYearProgressQoEEnglish());
        }

        [Permission(PermissionCategory.Page, PermissionType.Edit, "Student Detail")]
        public PartialViewResult TabStudentDetail_QoEMaths()
        {
            return PartialView("Grid", GridInYearProgressQoEMaths());
        }

        /// <summary>
        /// Passes the base controller's RecordID() and the grade type to the static factory. Most
        /// grid methods in this controller pass only an enum.
        /// </summary>
        [Permission(PermissionCategory.Page, PermissionType.Edit, "Student Detail")]
        public Grid GridInYearProgressQoEEnglish()
        {
            return InYearProgressViewModel.CreateGridInYearProgressQoE(RecordID(), GradeType.English);
        }

        [Permission(PermissionCategory.Page, PermissionType.Edit, "Student Detail")]
        public Grid GridInYearProgressQoEMaths()
        {
            // Identical to the English variant apart from GradeType.Maths.
            return InYearProgressViewModel.CreateGridInYearProgressQoE(RecordID(), GradeType.Maths);
        }

        #endregion

        #region TabStudentDetail_Enrolment

        /// <summary>
        /// Core, English and Maths each map to a separate factory on StudentDetailViewModel rather
        /// than to one factory with an enum argument.
        /// </summary>
        [Permission(PermissionCategory.Page, PermissionType.Edit, "Student Detail")]
        public Grid GridValueAddedEnrolmentCore()
        {
            return StudentDetailViewModel.CreateGridValueAddedEnrolmentCore();
        }

        [Permission(PermissionCategory.Page, PermissionType.Edit, "Student Detail")]
        public Grid GridValueAddedEnrolmentEnglish()
        {
            // Takes no arguments; the factory alone decides which enrolments appear.
            return StudentDetailViewModel.CreateGridValueAddedEnrolmentEnglish();
        }

        [Permission(PermissionCategory.Page, PermissionType.Edit, "Student Detail")]
        public Grid GridValueAddedEnrolmentMaths()
        {
            // Like the core and English variants, this is reached through its tab method by a
            // direct call, so only the tab's attribute is applied on that path.
            return StudentDetailViewModel.CreateGridValueAddedEnrolmentMaths();
        }

        #endregion

        #endregion

    }
}
