/*
 * Serves the markbook maintenance screens: one action builds the markbook options partial view for
 * a course, and two Ajax actions return a course's top-level elements or a parent element's
 * children as Kendo grid data. Each action checks the staff permission and then the Markbook
 * licence, and returns a JavaScript redirect if either fails. The options action resolves the
 * course, reads the element type names, and loads the main question and up to two dependent
 * options into ViewBag and ViewData. The read actions map manager DTOs to view models and return
 * either a DataSourceResult or one carrying error strings.
 */
using System;
using System.Collections.Generic;
using System.Web;
using System.Web.Mvc;
using System.Web.UI;
using BrileDor.Cache;
using BrileDor.Helpers;
using BrileDor.BL.Extensions;
using BrileDor.Models;
using Kendo.Mvc.UI;
using Kendo.Mvc.Extensions;
using Kendo.Mvc;
using static TC.DALHelpers.MGRHelper;
using TC.DAL.DataMGT;
using TC.DAL.DataMGT.DTO;
using System.Linq;
using static TC.DAL.Utils.OGWPermission;

namespace BrileDor.Controllers
{
    public partial class MarkbookMaintController : Controller
    {
        #region Child Markbook Options Controller Methods

        /// <summary>
        /// Builds the options partial for a course. The view receives its data only through ViewBag
        /// and ViewData, so any key left unset here reaches the view as null.
        /// </summary>
        [HttpPost]
        public ActionResult MarkbookOptions_Partial(int courseID, int selectedGroupID, int answerID)
        {
            string thisMethodName = ControllerExtensions.PathGet(this, _ClassName);

            HttpContext context = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, thisMethodName, false);
            var calltype = TC.DAL.Utils.OGWPermission.CallType.View;

            // The permission check comes before the licence check, so a user lacking both is sent
            // to the permission redirect.
            if (!SecurityHelper.CheckUserAndPermission(context, this, thisMethodName, _StaffPermission))
            {
                return JavaScript(SecurityHelper.PermissionRedirectURL(this, _StaffPermission, calltype));
            }
            else
            {
                var product = TC.DAL.Utils.OGWPermission.Products.Markbook;
                string systemSetting = SystemSettingsHelper.SystemSettingName.WebPlusMarkbookDisplay.ToString();
                if (!SecurityHelper.CheckLicenceProductOk(context, this, thisMethodName, product, systemSetting))
                {
                    return JavaScript(SecurityHelper.LicenceRedirectURL(this, TC.DAL.Utils.OGWPermission.Products.Markbook, TC.DAL.Utils.OGWPermission.CallType.View));
                }
                else
                {
                    // The returned year is not used here; the read actions below, unlike this one,
                    // stop when it is empty.
                    SystemCache.GetSelectedYear();
                    string connStr = ControllerExtensions.GetConnectionString(this);
                    var timeout = ConfigHelper.GetDataLoadTimeoutSeconds();
                    var sessionID = SessionHelper.GetSessionId(context);

                    // A course ID of zero or less falls back to the group's course. When neither
                    // gives a positive ID, the view is returned with no option data set.
                    if (courseID <= 0 && selectedGroupID > 0)
                    {
                        courseID = SessionHelper.GetCourseIDFromGroupID(context, selectedGroupID);
                    }

                    if (courseID > 0)
                    {
                        // These defaults are kept when the structure levels fail to load or
                        // contain no matching entry.
                        string unitTypeName = "Unit";
                        string assessmentTypeName = "Assessment";
                        string criteriaTypeName = "Criteria";

                        MarkBookMaintElementTypeListDTO eTypes = DataHelper.RetrieveMarkbookStructureLevels(context);
                        if (eTypes.Success == true)
                        {
                            // Description is matched case-insensitively through ToUpper, and
                            // AltName wins over Description whenever it is not empty. For example,
                            // Description "Unit" with AltName "Topic" gives unitTypeName "Topic".
                            foreach (MarkbookMaintElementTypeDTO eType in eTypes.DTOlist)
                            {
                                if (eType.Description.ToUpper() == "UNIT")
                                {
                                    if (string.IsNullOrEmpty(eType.AltName))
                                    {
                                        unitTypeName = eType.Description;
                                    }
                                    else
                                    {
                                        unitTypeName = eType.AltName;
                                    }
                                }
                                else if (eType.Description.ToUpper() == "ASSESSMENT")
                                {
                                    if (string.IsNullOrEmpty(eType.AltName))
                                    {
                                        assessmentTypeName = eType.Description;
                                    }
                                    else
                                    {
                                        assessmentTypeName = eType.AltName;
                                    }
                                }
                                else if (eType.Description.ToUpper() == "CRITERIA")
                                {
                                    if (string.IsNullOrEmpty(eType.AltName))
                                    {
                                        criteriaTypeName = eType.Description;
                                    }
                                    else
                                    {
                                        criteriaTypeName = eType.AltName;
                                    }
                                }
                            }
                        }

                        // Singular and plural forms are both computed so that every help text
                        // below can be passed the same six names.
                        string unitTypeNamePlural = Pluralise(unitTypeName);
                        string assessmentTypeNamePlural = Pluralise(assessmentTypeName);
                        string criteriaTypeNamePlural = Pluralise(criteriaTypeName);

                        // Each footer template contains placeholders in braces, such as
                        // {unitplural} and {criteria}, and is handed to
                        // ReplaceHelpTextElementNames together with the six names.
                        string helpFooter1 = "If you apply these options and then use the re-submission button on the markbook grid to track re-submission dates for {unitplural} and/or {assessmentplural}:";
                        string helpFooter2 = "Please use the re-submission screen to only record date submitted and/or date marked for the re-submitted work.\u00A0{criteria} should be updated on the main markbook screen as per the first submission, which will then update the Completed tickbox and/or Grade.";
                        ViewBag.MarkbookOptionHelpTextFooter1 = ReplaceHelpTextElementNames(helpFooter1, unitTypeName, assessmentTypeName, criteriaTypeName, unitTypeNamePlural, assessmentTypeNamePlural, criteriaTypeNamePlural);
                        ViewBag.MarkbookOptionHelpTextFooter2 = ReplaceHelpTextElementNames(helpFooter2, unitTypeName, assessmentTypeName, criteriaTypeName, unitTypeNamePlural, assessmentTypeNamePlural, criteriaTypeNamePlural);

                        // The option whose ID is 0 is the main question. If the list has no such
                        // entry, the loop sets nothing and the main question and both detail lists
                        // stay unset.
                        int defaultOptionID = 0;
                        MarkbookMaintGradeOptionListDTO mList = GetMarkbookOptions(context);
                        foreach (MarkbookMaintGradeOptionDTO m in mList.DTOlist)
                        {
                            if (m.ID == defaultOptionID)
                            {
                                ViewBag.MarkbookMainQuestionText = m.OptionName;
                                string htext = ReplaceHelpTextElementNames(m.HelpText, unitTypeName, assessmentTypeName, criteriaTypeName, unitTypeNamePlural, assessmentTypeNamePlural, criteriaTypeNamePlural);
                                ViewBag.MarkbookMainQuestionHelpText = htext;
                                // courseID is already known to be positive at this point, so this
                                // branch is the one taken.
                                if (courseID > 0)
                                {
                                    // Loads the possible answers to the main question, which fill
                                    // the main dropdown.
                                    MarkbookMaintGradeOptionListDTO oList = GetMarkbookOptionDetails(context, defaultOptionID, true);
                                    ViewData["MarkbookMainQuestionOptions"] = oList.DTOlist;

                                    int pAnswerID = 0;
                                    // A negative answerID means the caller did not pick an answer,
                                    // so the stored course answer is read. Any answer of zero or
                                    // more that the caller passes is used as given, including 0.
                                    if (answerID < 0)
                                    {
                                        pAnswerID = GetMarkbookCourseOption(context, defaultOptionID, courseID);
                                        // When no answer is stored, the course falls back to PMD
                                        // only if options 1 and 2 both hold a positive stored
                                        // value. If no answer is named PMD (matched
                                        // case-insensitively), pAnswerID stays 0.
                                        if (pAnswerID <= 0)
                                        {
                                            int ompID = GetMarkbookCourseOption(context, 1, courseID);
                                            int rangeID = GetMarkbookCourseOption(context, 2, courseID);
                                            if ((ompID > 0) && (rangeID > 0))
                                            {
                                                //Set to show PMD
                                                foreach (MarkbookMaintGradeOptionDTO o in oList.DTOlist)
                                                {
                                                    if (o.OptionName.ToUpper() == "PMD")
                                                    {
                                                        pAnswerID = o.ID;
                                                        break;
                                                    }
                                                }
                                            }
                                        }
                                    }
                                    else
                                    {
                                        pAnswerID = answerID;
                                    }

                                    ViewData["MarkbookMainQuestionSelected"] = pAnswerID.ToString();

                                    // With no answer chosen, both dependent dropdowns get the list
                                    // loaded with ID -1 and are set to "0".
                                    if (pAnswerID <= 0)
                                    {
                                        MarkbookMaintGradeOptionListDTO o1List = GetMarkbookOptionDetails(context, -1, true);
                                        ViewData["MarkbookOptionDetails1"] = o1List.DTOlist;
                                        ViewData["MarkbookOptionSelected1"] = "0";
                                        ViewData["MarkbookOptionDetails2"] = o1List.DTOlist;
                                        ViewData["MarkbookOptionSelected2"] = "0";
                                    }
                                    else
                                    {
                                        // Options are matched to the chosen answer through
                                        // MarkbookOptionDetailID. The first match fills slot 1 and
                                        // the second fills slot 2; any later match leaves
                                        // isSelected false and is skipped, although count still
                                        // rises.
                                        int count = 0;
                                        foreach (MarkbookMaintGradeOptionDTO o in mList.DTOlist)
                                        {
                                            if (o.MarkbookOptionDetailID == pAnswerID)
                                            {
                                                bool isSelected = false;
                                                int oID = o.ID;

                                                count++;
                                                if (count == 1)
                                                {
                                                    isSelected = true;
                                                    htext = ReplaceHelpTextElementNames(o.HelpText, unitTypeName, assessmentTypeName, criteriaTypeName, unitTypeNamePlural, assessmentTypeNamePlural, criteriaTypeNamePlural);
                                                    ViewBag.MarkbookOptionHelpText1 = htext;
                                                    ViewBag.MarkbookOptionText1 = o.OptionName;
                                                }
                                                else if (count == 2)
                                                {
                                                    isSelected = true;
                                                    htext = ReplaceHelpTextElementNames(o.HelpText, unitTypeName, assessmentTypeName, criteriaTypeName, unitTypeNamePlural, assessmentTypeNamePlural, criteriaTypeNamePlural);
                                                    ViewBag.MarkbookOptionHelpText2 = htext;
                                                    ViewBag.MarkbookOptionText2 = o.OptionName;

                                                }

                                                if (isSelected)
                                                {
                                                    // The ViewData keys are built from count, so the
                                                    // first match writes MarkbookOptionDetails1 and
                                                    // MarkbookOptionSelected1, and the second writes the
                                                    // keys ending in 2.
                                                    MarkbookMaintGradeOptionListDTO o1List = GetMarkbookOptionDetails(context, oID, true);
                                                    ViewData[string.Format("MarkbookOptionDetails{0}", count)] = o1List.DTOlist;
                                                    // Each dependent option's selection comes from the
                                                    // value stored for this course under that option's
                                                    // ID, not from the request.
                                                    int fAnswerID = GetMarkbookCourseOption(context, oID, courseID);
                                                    ViewData[string.Format("MarkbookOptionSelected{0}", count)] = fAnswerID.ToString();
                                                }
                                            }
                                        }

                                        // Fills any slot that no match reached. For example, if
                                        // only one option depends on the answer, slot 2 gets the
                                        // -1 list and the selection "0", so the view always finds
                                        // all four keys.
                                        MarkbookMaintGradeOptionListDTO o4List = GetMarkbookOptionDetails(context, -1, true);
                                        if (ViewData["MarkbookOptionDetails1"] == null)
                                        {
                                            ViewData["MarkbookOptionDetails1"] = o4List.DTOlist;
                                        }
                                        if (ViewData["MarkbookOptionDetails2"] == null)
                                        {
                                            ViewData["MarkbookOptionDetails2"] = o4List.DTOlist;
                                        }
                                        if (ViewData["MarkbookOptionSelected1"] == null)
                                        {
                                            ViewData["MarkbookOptionSelected1"] = "0";
                                        }
                                        if (ViewData["MarkbookOptionSelected2"] == null)
                                        {
                                            ViewData["MarkbookOptionSelected2"] = "0";
                                        }
                                    }
                                }
                                else
                                {
                                    // Fills the main and both dependent dropdowns with the -1
                                    // list, each with "0" selected.
                                    MarkbookMaintGradeOptionListDTO oList = GetMarkbookOptionDetails(context, -1, true);
                                    ViewData["MarkbookMainQuestionOptions"] = oList.DTOlist;
                                    ViewData["MarkbookMainQuestionSelected"] = "0";

                                    ViewData["MarkbookOptionDetails1"] = oList.DTOlist;
                                    ViewData["MarkbookOptionSelected1"] = "0";
                                    ViewData["MarkbookOptionDetails2"] = oList.DTOlist;
                                    ViewData["MarkbookOptionSelected2"] = "0";
                                }
                                // Stops after the main question's entry, so option entries after
                                // it are not examined by this loop.
                                break;
                            }
                        }
                    }
                }
            }

            // Reached on every path that passes both checks, including when no course was found.
            return View();
        }

        #endregion

        #region Course Elements Controller Methods

        /// <summary>
        /// Returns the top-level elements of the course taught by the selected group. mode and
        /// modeID are accepted but not read here.
        /// </summary>
        [HttpPost]
        public ActionResult MarkbookMaint_CourseElements_AjaxRead([DataSourceRequest]DataSourceRequest request, int selectedGroupID, string mode, string modeID, bool activeOnly)
        {

            string thisMethodName = ControllerExtensions.PathGet(this, _ClassName);
            HttpContext context = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, thisMethodName, true);
            var calltype = TC.DAL.Utils.OGWPermission.CallType.View;
            if (!SecurityHelper.CheckUserAndPermission(context, this, thisMethodName, _StaffPermission))
            {
                return JavaScript(SecurityHelper.PermissionRedirectURL(this, _StaffPermission, calltype));
            }
            var product = TC.DAL.Utils.OGWPermission.Products.Markbook;
            string systemSetting = SystemSettingsHelper.SystemSettingName.WebPlusMarkbookDisplay.ToString();
            if (!SecurityHelper.CheckLicenceProductOk(context, this, thisMethodName, product, systemSetting))
            {
                return JavaScript(SecurityHelper.LicenceRedirectURL(this, TC.DAL.Utils.OGWPermission.Products.Markbook, TC.DAL.Utils.OGWPermission.CallType.View));
            }
            BaseViewModel view = new BaseViewModel();
            List<MarkbookMaintCourseElementsViewModel> elements = new List<MarkbookMaintCourseElementsViewModel>();
            // An empty selected academic year makes the request fail with the shared missing-year
            // message before any data is read.
            if (string.IsNullOrEmpty(SystemCache.GetSelectedYear()))
            {
                view.IsSuccess = false;
                view.ErrorMsg = view.FriendlyMsg = _MissingAcademicYearMsg;
            }
            else
            {
                TC.DALHelpers.MGRHelper.SessionParams sesParms = SessionHelper.GetSessionParams(context);

                int courseID = 0;
                string errMsg = "";
                string friendlyMsg = "";

                // A group ID of zero or less fails without a lookup. A positive ID that maps to no
                // course fails later with the course message.
                if (selectedGroupID <= 0)
                {
                    view.IsSuccess = false;
                    view.ErrorMsg = "GroupID is Missing";
                    view.FriendlyMsg = "GroupID is Missing";
                }
                else
                {
                    //Get Course ID
                    courseID = SessionHelper.GetCourseIDFromGroupID(context, selectedGroupID);

                    if (courseID > 0)
                    {
                        MarkBookMaintMGR mgr = new MarkBookMaintMGR(sesParms);

                        MarkbookMaintCourseElementListDTO list = mgr.LoadCourseElementData(courseID);

                        if (list.Success == true)
                        {

                            // Each DTO is copied into a new view model. The display name uses the
                            // alternative name when present and otherwise the type name, matching
                            // the options screen's naming rule.
                            foreach (MarkbookMaintCourseElementDTO a in list.DTOlist)
                            {
                                MarkbookMaintCourseElementsViewModel element = new MarkbookMaintCourseElementsViewModel();
                                element.ID = a.ID;
                                element.ElementTypeID = a.ElementTypeID;
                                element.ElementTypeName = a.ElementTypeName;
                                if (string.IsNullOrEmpty(a.ElementAlternativeName))
                                {
                                    element.ElementTypeDisplayName = a.ElementTypeName;
                                }
                                else
                                {
                                    element.ElementTypeDisplayName = a.ElementAlternativeName;
                                }
                                element.ParentElementTypeName = a.ParentElementTypeName;
                                element.ElementLevelID = a.ElementLevelID;
                                element.ElementLevelName = a.ElementLevelName;
                                element.CourseID = a.CourseID;
                                element.CourseCode = a.CourseCode;
                                element.ElementCode = a.ElementCode;
                                element.Description = a.Description;
                                element.ExternalCode = a.ExternalCode;
                                element.Size = a.Size;
                                element.OutOfPoints = a.OutOfPoints;
                                element.OrderBy = a.OrderBy;
                                element.ReportToParents = a.ReportToParents;
                                element.InUse = a.InUse;
                                element.IsAllocated = a.IsAllocated;
                                element.IsActive = a.IsActive;
                                element.HasChildren = a.HasChildren;
                                element.AutoCompleteStatus = a.AutoCompleteStatus;
                                // With activeOnly set, inactive elements are dropped after
                                // mapping. Without it, every element is returned.
                                if (activeOnly == true)
                                {
                                    if (element.IsActive == true)
                                    {
                                        elements.Add(element);
                                    }
                                }
                                else
                                {
                                    elements.Add(element);
                                }
                            }
                            view.IsSuccess = true;
                            // The count is taken after filtering, so it reports the rows sent
                            // rather than the rows loaded.
                            view.SuccessMsg = string.Format("Loaded {0} CourseElement records", elements.Count);
                        }
                        else
                        {
                            // A failed load passes the manager's own technical and friendly
                            // messages through unchanged.
                            view.IsSuccess = false;
                            view.ErrorMsg = list.ErrMsg;
                            view.FriendlyMsg = list.FriendlyMsg;
                        }
                    }
                    else
                    {
                        view.IsSuccess = false;
                        view.ErrorMsg = view.FriendlyMsg = "Course ID is Missing";
                    }
                }
            }

            if (view.IsSuccess)
            {
                TraceHelper.TraceNonError(context, thisMethodName, string.Format("Success: {0}", view.SuccessMsg));
                // ToDataSourceResult applies the Kendo request's paging, sorting and filtering to
                // the mapped list. The JSON length limit is raised to Int32.MaxValue so that a
                // large element list is not rejected by the serializer's default limit.
                JsonResult Json1 = Json(elements.ToDataSourceResult(request));
                Json1.MaxJsonLength = Int32.MaxValue;
                return (Json1);
            }
            else
            {
                TraceHelper.TraceError(context, thisMethodName, string.Format("Error: {0}", view.ErrorMsg), null);
                // Errors are sent as "KEY=value" strings in a DataSourceResult, not as an HTTP
                // error, so the grid's error handler must read them from Errors. The friendly key
                // is the only mixed-case key.
                List<string> errorMessages = new List<string> { "ERRORTYPE=AJAXWARNING", string.Format("PROCNAME={0}", thisMethodName), string.Format("FriendlyMsg={0}", view.FriendlyMsg), string.Format("ERRORMSG={0}", view.ErrorMsg) };
                DataSourceResult result = new DataSourceResult
                {
                    Errors = errorMessages
                };
                return Json(result);
            }
        }

        /// <summary>
        /// Returns the children of one element for a nested grid row. parentID is passed straight
        /// to the manager with no range check.
        /// </summary>
        [HttpPost]
        public ActionResult MarkbookMaint_ChildCourseElements_AjaxRead([DataSourceRequest]DataSourceRequest request, int parentID, bool activeOnly)
        {

            string thisMethodName = ControllerExtensions.PathGet(this, _ClassName);
            HttpContext context = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, thisMethodName, true);
            var calltype = TC.DAL.Utils.OGWPermission.CallType.View;
            if (!SecurityHelper.CheckUserAndPermission(context, this, thisMethodName, _StaffPermission))
            {
                return JavaScript(SecurityHelper.PermissionRedirectURL(this, _StaffPermission, calltype));
            }
            var product = TC.DAL.Utils.OGWPermission.Products.Markbook;
            string systemSetting = SystemSettingsHelper.SystemSettingName.WebPlusMarkbookDisplay.ToString();
            if (!SecurityHelper.CheckLicenceProductOk(context, this, thisMethodName, product, systemSetting))
            {
                return JavaScript(SecurityHelper.LicenceRedirectURL(this, TC.DAL.Utils.OGWPermission.Products.Markbook, TC.DAL.Utils.OGWPermission.CallType.View));
            }
            BaseViewModel view = new BaseViewModel();
            List<MarkbookMaintCourseElementsViewModel> elements = new List<MarkbookMaintCourseElementsViewModel>();
            if (string.IsNullOrEmpty(SystemCache.GetSelectedYear()))
            {
                view.IsSuccess = false;
                view.ErrorMsg = view.FriendlyMsg = _MissingAcademicYearMsg;
            }
            else
            {
                // Unlike the course read, this action needs no group or course lookup, since the
                // parent element identifies the data.
                TC.DALHelpers.MGRHelper.SessionParams sesParms = SessionHelper.GetSessionParams(context);

                MarkBookMaintMGR mgr = new MarkBookMaintMGR(sesParms);
                string errMsg = "";
                string friendlyMsg = "";

                {

                    MarkbookMaintCourseElementListDTO list = mgr.LoadChildElementData(parentID);

                    if (list.Success == true)
                    {

                        foreach (MarkbookMaintCourseElementDTO a in list.DTOlist)
                        {
                            MarkbookMaintCourseElementsViewModel element = new BrileDor.Models.MarkbookMaintCourseElementsViewModel();
                            element.ID = a.ID;
                            // ParentID comes from the request parameter, not from the DTO, while
                            // TopLevelParentID is copied from the DTO.
                            element.ParentID = parentID;
                            element.TopLevelParentID = a.TopLevelParentID;
                            element.ElementTypeID = a.ElementTypeID;
                            element.ElementTypeName = a.ElementTypeName;
                            if (string.IsNullOrEmpty(a.ElementAlternativeName))
                            {
                                element.ElementTypeDisplayName = a.ElementTypeName;
                            }
                            else
                            {
                                element.ElementTypeDisplayName = a.ElementAlternativeName;
                            }
                            element.ParentElementTypeName = a.ParentElementTypeName;
                            element.ElementLevelID = a.ElementLevelID;
                            element.ElementLevelName = a.ElementLevelName;
                            element.CourseID = a.CourseID;
                            element.CourseCode = a.CourseCode;
                            element.ElementCode = a.ElementCode;
                            element.Description = a.Description;
                            element.ExternalCode = a.ExternalCode;
                            // Progress criterion elements are sent with Size and OutOfPoints set
                            // to null and ReportToParents set to false, whatever the DTO holds.
                            // Every other type copies these three values unchanged.
                            if (element.ElementTypeID == (int)MarkBookElementType.ProgressCriterion)
                            {
                                element.Size = null;
                            }
                            else
                            {
                                element.Size = a.Size;
                            }
                            if (element.ElementTypeID == (int)MarkBookElementType.ProgressCriterion)
                            {
                                element.OutOfPoints = null;
                            }
                            else
                            {
                                element.OutOfPoints = a.OutOfPoints;
                            }
                            element.OrderBy = a.OrderBy;
                            if (element.ElementTypeID == (int)MarkBookElementType.ProgressCriterion)
                            {
                                element.ReportToParents = false;
                            }
                            else
                            {
                                element.ReportToParents = a.ReportToParents;
                            }
                            element.InUse = a.InUse;
                            element.IsAllocated = a.IsAllocated;
                            element.IsActive = a.IsActive;
                            element.HasChildren = a.HasChildren;
                            element.AutoCompleteStatus = a.AutoCompleteStatus;
                            // The same activeOnly filter as the course read is applied, so a child
                            // row shows only active elements when requested.
                            if (activeOnly == true)
                            {
                                if (element.IsActive == true)
                                {
                                    elements.Add(element);
                                }
                            }
                            else
                            {
                                elements.Add(element);
                            }
                        }
                        view.IsSuccess = true;
                        view.SuccessMsg = string.Format("Loaded {0} CourseElement records", elements.Count);
                    }
                    else
                    {
                        view.IsSuccess = false;
                        view.ErrorMsg = list.ErrMsg;
                        view.FriendlyMsg = list.FriendlyMsg;
                    }
                }
            }
            // Success and failure are returned in the same shapes as the course read, so both
            // grids can share one client-side error handler.
            if (view.IsSuccess)
            {
                TraceHelper.TraceNonError(context, thisMethodName, string.Format("Success: {0}", view.SuccessMsg));
                JsonResult Json1 = Json(elements.ToDataSourceResult(request));
                Json1.MaxJsonLength = Int32.MaxValue;
                return (Json1);
            }
            else
            {
                TraceHelper.TraceError(context, thisMethodName, string.Format("Error: {0}", view.ErrorMsg), null);
                List<string> errorMessages = new List<string> { "ERRORTYPE=AJAXWARNING", string.Format("PROCNAME={0}", thisMethodName), string.Format("FriendlyMsg={0}", view.FriendlyMsg), string.Format("ERRORMSG={0}", view.ErrorMsg) };
                DataSourceResult result = new DataSourceResult
                {
                    Errors = errorMessages
                };
                return Json(result);
            }
        }

        #endregion
    }
}
