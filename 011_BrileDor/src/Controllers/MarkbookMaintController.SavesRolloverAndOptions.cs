/*
 * Handles the AJAX posts that change a course's markbook element tree and its options. One action
 * turns the posted unit rows into top-level unit elements, and another copies chosen elements from
 * one course to another. Others reorder a course's elements, copy data between two academic years,
 * and save a course grade option. Every action starts the same way: it initialises the session
 * context, checks the staff or admin permission and the MarkBook licence, and requires a selected
 * academic year. It then calls MarkBookMaintMGR and collects the outcome in a BaseViewModel.
 * Finally it traces the outcome and returns JSON: either a plain message string, or an error that
 * is a plain string or a DataSourceResult, depending on the action.
 */
using System;
using System.Collections.Generic;
using System.Data.SqlClient;
using System.Linq;
using System.Web;
using System.Web.Mvc;

using TC.DAL;
using TC.DAL.DataMGT;
using TC.DAL.DataMGT.DTO;
using static TC.DAL.Utils.OGWPermission;
using static TC.DALHelpers.MGRHelper;

using Kendo.Mvc.Extensions;
using Kendo.Mvc.UI;

using BrileDor.BL;
using BrileDor.BL.Extensions;
using BrileDor.Helpers;
using BrileDor.Models;
using BrileDor.Cache;

using Newtonsoft.Json.Linq;

using Newtonsoft.Json;
using System.Web.Configuration;

namespace BrileDor.Controllers
{
    public partial class MarkbookMaintController : Controller
    {
        #region MarkbookMaint CRUD and Other methods

        /// <summary>
        /// Creates one unit element on the group's course for each posted row marked RowSelected.
        /// The two pairs of flags pick which row fields become the element code and the element
        /// size. The reply is a plain JSON string listing the results for each unit, or a
        /// DataSourceResult carrying errors when validation fails before any save is tried.
        /// </summary>
        [AcceptVerbs(HttpVerbs.Post)]
        public ActionResult MarkbookMaint_SaveOfqualUnits_AjaxPost(
            [DataSourceRequest]DataSourceRequest request, [Bind(Prefix = "models")]IEnumerable<MarkbookMaintOfqualUnitDTO> ofqualUnitsList,
            int selectedGroupID,
            bool uniqueRefNoChecked, bool unitOwnerRefChecked, bool unitGLHChecked, bool unitCreditValueChecked,
            bool allocateAllChecked, bool allocateSelectedChecked)
        {
            // The path name from PathGet is passed to the session setup, both security checks and
            // every trace call, so redirects and log entries name this action.
            string procName = ControllerExtensions.PathGet(this, _ClassName);
            HttpContext context = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, procName);
            CallType ct = CallType.AJAXGet;
            // A failed permission check returns a JavaScript redirect in place of JSON, before any
            // validation or data access takes place.
            if (!SecurityHelper.CheckUserAndPermission(context, this, procName, _StaffPermission))
                return JavaScript(SecurityHelper.PermissionRedirectURL(this, _StaffPermission, ct));
            Products linkProduct = Products.MarkBook;
            // The licence check uses the WebPlusMarkbookDisplay system setting name and, like the
            // permission check, answers with a JavaScript redirect on failure.
            if (!SecurityHelper.CheckLicenceProductOk(context, this, procName, linkProduct, SystemSettingsHelper.SystemSettingName.WebPlusMarkbookDisplay.ToString()))
                return JavaScript(SecurityHelper.LicenceRedirectURL(this, Products.MarkBook, ct));

            BaseViewModel ret = new BaseViewModel();
            BaseDTO DTOBase = new BaseDTO();

            // The checks run in a fixed order: academic year, then the name field choice, then the
            // size field choice, then the group. Only the first failing check sets the message.
            if (string.IsNullOrEmpty(SystemCache.GetSelectedYear()))
            {
                ret.IsSuccess = false;
                ret.ErrorMsg = ret.FriendlyMsg = _MissingAcademicYearMsg;
            }
            else if (!uniqueRefNoChecked && !unitOwnerRefChecked)
            {
                // At least one of the two reference flags must be set, because one of those
                // references becomes the element code that decides whether a row is saved at all.
                ret.IsSuccess = false;
                ret.ErrorMsg = ret.FriendlyMsg = "Please select the field to import as \'Unit Name\'";
            }
            else if (!unitGLHChecked && !unitCreditValueChecked)
            {
                // At least one size source must be chosen. Rows that carry neither value still get
                // a size of 1 further down.
                ret.IsSuccess = false;
                ret.ErrorMsg = ret.FriendlyMsg = "Please select the field to import as \'Size\'";
            }
            else if (selectedGroupID <= 0)
            {
                // A group id of zero or less is rejected here, because the course that receives
                // the units is resolved from the group.
                ret.IsSuccess = false;
                ret.ErrorMsg = ret.FriendlyMsg = "Group is Not Selected";
            }
            else
            {
                // The manager is built from the current session parameters, and every load and
                // save in this action goes through it.
                MarkBookMaintMGR MGR = new MarkBookMaintMGR(SessionHelper.GetSessionParams(context));
                int? loggedonID = DataHelper.GetLoggedOnStaffId(context);
                // totalCount counts only successful saves. accumulatedErrors gathers one HTML line
                // for each attempted save, whether it succeeded or failed.
                int totalCount = 0;
                string accumulatedErrors = "";

                // When no course is found for the group, nothing is saved. totalCount stays 0 and
                // the reply becomes the "No Units Created" message followed by an empty list.
                int courseID = SessionHelper.GetCourseIDFromGroupID(context, selectedGroupID);
                if (courseID > 0)
                {
                    // targetDigest is -999 when allocate-all is checked, and -1 when only
                    // allocate-selected is checked. If both are checked, -999 wins; if neither is,
                    // it stays 0. The value is passed straight to every SaveCourseElementData
                    // call.
                    int targetDigest = 0;
                    if (allocateAllChecked)
                        targetDigest = -999;
                    else if (allocateSelectedChecked)
                        targetDigest = -1;

                    // The element levels are loaded once, before the row loop, so the rows are
                    // matched against a single list without reloading it.
                    MarkBookMaintElementLevelListDTO elementLevels = GetNVQElementLevels(context, true);

                    int unitOrder = 0;
                    // unitOrder starts at the highest OrderBy among the course's existing
                    // elements, so new units are placed after them. It stays 0 if the load fails
                    // or the course has no elements.
                    MarkbookMaintCourseElementListDTO courseElementsList = MGR.LoadCourseElementData(courseID);
                    if (courseElementsList.Success)
                    {
                        foreach (MarkbookMaintCourseElementDTO courseElementDTO in courseElementsList.DTOlist)
                        {
                            if (courseElementDTO.OrderBy > unitOrder)
                                unitOrder = courseElementDTO.OrderBy;
                        }
                    }

                    // Rows arrive in the posted order. Any row without RowSelected is skipped
                    // without a message.
                    foreach (MarkbookMaintOfqualUnitDTO ofqualUnitDTO in ofqualUnitsList)
                    {
                        if (ofqualUnitDTO.RowSelected)
                        {
                            string elementName = ofqualUnitDTO.Title;
                            string uniqueRefNo = ofqualUnitDTO.UniqueReferenceNumber;
                            string unitOwnerRef = ofqualUnitDTO.UnitOwnerReference;
                            int? unitGLH = ofqualUnitDTO.GuidedLearningHours;
                            int? unitCreditValue = ofqualUnitDTO.UnitCreditValue;
                            string unitLevel = ofqualUnitDTO.UnitLevel;

                            // The unit level is matched against ElementLevel ignoring case, and
                            // the first match wins. An empty unit level, or one with no match,
                            // leaves elementLevelID null.
                            int? elementLevelID = null;
                            if (!string.IsNullOrEmpty(unitLevel))
                            {
                                foreach (MarkbookMaintElementLevelDTO elementLevelDTO in elementLevels.DTOlist)
                                {
                                    if (elementLevelDTO.ElementLevel.ToUpper() == unitLevel.ToUpper())
                                    {
                                        elementLevelID = elementLevelDTO.ID;
                                        break;
                                    }
                                }
                            }

                            // If the unique-reference flag is set and the unique reference is
                            // non-empty, it becomes the code. Otherwise the owner reference is
                            // used whenever it is non-empty, even if its flag is unset. For
                            // example, with the unique-reference flag set, uniqueRefNo "" and
                            // unitOwnerRef "K/1" give the code "K/1".
                            string elementCode = "";
                            if (uniqueRefNoChecked && !string.IsNullOrEmpty(uniqueRefNo))
                                elementCode = uniqueRefNo;
                            else if (!string.IsNullOrEmpty(unitOwnerRef))
                                elementCode = unitOwnerRef;
                            else
                                elementCode = "";

                            // Guided hours are used only when their flag is set and the value is
                            // present. Otherwise the credit value is used when present, whether or
                            // not its flag is set, and 1 is the fallback. For example, with the
                            // hours flag unset and a credit value of 15, the size is 15.
                            int elementSize = 1;
                            if (unitGLHChecked && unitGLH.HasValue)
                                elementSize = unitGLH.Value;
                            else if (unitCreditValue.HasValue)
                                elementSize = unitCreditValue.Value;
                            else
                                elementSize = 1;

                            // A row that ends with an empty code is dropped without a message and
                            // does not count toward totalCount.
                            if (!string.IsNullOrEmpty(elementCode))
                            {
                                // The order is raised before the save, so the first new unit gets
                                // the existing maximum plus 1. The raise happens even when the
                                // save then fails.
                                unitOrder++;
                                int elementTypeID = (int)MarkBookElementType.Unit;
                                // A null parentID makes the element top-level, and its type is
                                // always Unit. The external code is empty, reportToParents and
                                // activeFlag are true, and markbookOptionID is 0.
                                BaseDTO elementSaveDTO = MGR.SaveCourseElementData(
                                    (int)loggedonID, //int staffID, 
                                    0, //int markbookOptionID, 
                                    null, //int? parentID, 
                                    elementTypeID, //int elementTypeID, 
                                    courseID, //int courseID, 
                                    elementCode, //string elementCode, 
                                    elementName, //string description, 
                                    "", //string externalCode, 
                                    elementSize, //decimal? size, 
                                    null, //decimal? outOfPoints, 
                                    elementLevelID, //int? elementLevelID, 
                                    true, //bool reportToParents, 
                                    true, //bool activeFlag, 
                                    unitOrder, //int orderBy, 
                                    selectedGroupID, //int groupID, 
                                    targetDigest //int targetDigest
                                    );
                                // Successes and failures both add one indented HTML line. A
                                // success shows the quoted code with "Created", and a failure
                                // shows the manager's FriendlyMsg.
                                if (elementSaveDTO.Success)
                                {
                                    totalCount++;
                                    accumulatedErrors = accumulatedErrors + "&nbsp;&nbsp;&nbsp;&nbsp;\'" + elementCode + "\' Created<br>";
                                }
                                else
                                {
                                    accumulatedErrors = accumulatedErrors + "&nbsp;&nbsp;&nbsp;&nbsp;" + elementSaveDTO.FriendlyMsg + "<br>";
                                }
                            }
                        }
                    }
                }

                // When at least one unit was saved, the count heads the reply. The short form is
                // used only if the accumulated list is empty; otherwise the list follows the
                // count.
                if (totalCount > 0)
                {
                    if (string.IsNullOrEmpty(accumulatedErrors))
                    {
                        //all saved 
                        ret.SuccessMsg = "<br>" + string.Format("{0} Unit(s) Created", totalCount) + "<br>";
                    }
                    else
                    {
                        //some issues
                        ret.SuccessMsg = "<br>" + string.Format("{0} Unit(s) Created as follows:", totalCount) + "<br><br>" + accumulatedErrors;
                    }
                    ret.IsSuccess = true;
                }
                else
                {
                    ret.SuccessMsg = "<br>No Units Created. The following Errors occurred: <br><br>" + accumulatedErrors;
                    // IsSuccess is set true even when nothing was created, so the error list goes
                    // back as a plain message string rather than as a DataSourceResult error.
                    ret.IsSuccess = true; //to make friendly error display
                }
            }

            //THIS CALLTYPE CAN ONLY SENT BACK A JSON STRING - NOTHING ELSE - QUITE LIMITED!

            if (ret.IsSuccess)
            {
                TraceHelper.TraceNonError(context, procName, "Success: " + ret.SuccessMsg);
                // Json is called without AllowGet, so this reply can only be sent for a POST
                // request.
                return Json(ret.SuccessMsg);
            }
            else
            {
                TraceHelper.TraceError(context, procName, "Error: " + ret.ErrorMsg);
                // Failures are packed as key=value strings into the Errors list of a
                // DataSourceResult, the error shape a Kendo data source reads. The list carries
                // the error type, the procedure name, the friendly message and the full message.
                List<string> msgList = new List<string> { "ERRORTYPE=AJAXWARNING", "PROCNAME=" + procName, "FriendlyMsg" + "=" + ret.FriendlyMsg, "ERRORMSG" + "=" + ret.ErrorMsg };
                return Json(new DataSourceResult { Errors = msgList });
            }
        }

        /// <summary>
        /// Copies the selected elements of the source course into the target course, keeping their
        /// parent links by matching parents on code and type. selectedIDs holds comma-separated
        /// "level:id" entries. They are processed level by level, so parents are saved before their
        /// children.
        /// </summary>
        [AcceptVerbs(HttpVerbs.Post)]
        public ActionResult MarkbookMaint_SaveCopyFrom_AjaxPost(
            [DataSourceRequest]DataSourceRequest request, 
            int selectedGroupID, 
            int sourceCourseID, 
            int targetCourseID, 
            string selectedIDs,
            bool allocateAllChecked, bool allocateSelectedChecked)
        {
            string procName = ControllerExtensions.PathGet(this, _ClassName);
            HttpContext context = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, procName);
            CallType ct = CallType.AJAXGet;
            if (!SecurityHelper.CheckUserAndPermission(context, this, procName, _StaffPermission))
                return JavaScript(SecurityHelper.PermissionRedirectURL(this, _StaffPermission, ct));
            Products linkProduct = Products.MarkBook;
            if (!SecurityHelper.CheckLicenceProductOk(context, this, procName, linkProduct, SystemSettingsHelper.SystemSettingName.WebPlusMarkbookDisplay.ToString()))
                return JavaScript(SecurityHelper.LicenceRedirectURL(this, Products.MarkBook, ct));

            BaseViewModel ret = new BaseViewModel();
            BaseDTO DTOBase = new BaseDTO();

            if (string.IsNullOrEmpty(SystemCache.GetSelectedYear()))
            {
                ret.IsSuccess = false;
                ret.ErrorMsg = ret.FriendlyMsg = _MissingAcademicYearMsg;
            }
            else
            {
                MarkBookMaintMGR MGR = new MarkBookMaintMGR(SessionHelper.GetSessionParams(context));
                int? loggedonID = DataHelper.GetLoggedOnStaffId(context);
                // elementsCount and exceptionsCount count the saves that succeeded and those that
                // were refused or failed. exceptionsList keeps one message for each exception, and
                // these are later joined into accumulatedErrors.
                string accumulatedErrors = "";
                int elementsCount = 0;
                int exceptionsCount = 0;

                List<string> exceptionsList = new List<string>();

                // With a target course id of zero or less, nothing is attempted, and the reply is
                // "No Elements were Created" with an empty exception list.
                if (targetCourseID > 0)
                {
                    // This uses the same rule as the unit import: -999 for allocate-all, -1 for
                    // allocate-selected only, and otherwise 0. The value is passed to every save.
                    int targetDigest = 0;
                    if (allocateAllChecked)
                        targetDigest = -999;
                    else if (allocateSelectedChecked)
                        targetDigest = -1;

                    MarkBookMaintElementLevelListDTO elementLevels = GetNVQElementLevels(context, true);

                    // The source tree is loaded once, because only the target changes during the
                    // copy.
                    MarkbookMaintCourseElementListDTO sourceCourseElementsList = MGR.LoadCourseElementTreeData(sourceCourseID, false);
                    // The three order counters are declared outside all the loops and never reset.
                    // Each update only takes a larger OrderBy, so the values only rise across
                    // elements and passes.
                    int unitOrder = 0;
                    int criteriaOrder = 0;
                    int measureOrder = 0;

                    // These scratch values describe the current source element and its parent.
                    // They are reset for every element, so a value left over from an earlier
                    // element is never reused.
                    string sourceElementCode = "";
                    int sourceElementTypeID = -1;
                    string sourceParentElementCode = "";
                    int sourceDirectParentTypeID = -1;
                    int targetDirectParentID = -1;


                    // Entries are split on commas only. An empty entry, or one without a colon, is
                    // skipped later.
                    string[] selectedList = selectedIDs.Split(',');

                    // There are three passes, for L1, L2 and L3 in that order. A criterion's
                    // parent unit is therefore saved in an earlier pass than the criterion, and a
                    // measure's parent criterion earlier than the measure.
                    for (int levelCount = 1; levelCount <= 3; levelCount++)
                    {
                        string checkLevel = "L" + levelCount.ToString();

                        // The target tree is reloaded at the start of each pass, so elements saved
                        // in earlier passes can be found as parents and counted in the duplicate
                        // check.
                        MarkbookMaintCourseElementListDTO targetElementsList = MGR.LoadCourseElementTreeData(targetCourseID, false);
                        if (targetElementsList.Success)
                        {
                            for (int selectedCount = 0; selectedCount < selectedList.Length; selectedCount++)
                            {
                                string selectedValue = selectedList[selectedCount];
                                // For example, "L2:456" splits into the level "L2" and the id
                                // "456". Only entries whose level equals the current pass are
                                // handled in that pass.
                                if (!string.IsNullOrEmpty(selectedValue) && selectedValue.Contains(":"))
                                {
                                    string[] valueParts = selectedValue.Split(':');
                                    string chkLevel = valueParts[0];//L1, L2 etc
                                    string chkID = valueParts[1];
                                    if (chkLevel == checkLevel)
                                    {
                                        // The source element is looked up by its id string in the
                                        // source tree. An id that is not found is skipped without
                                        // adding an exception.
                                        MarkbookMaintCourseElementDTO sourceElementDTO = GetSourceElement(sourceCourseElementsList.DTOlist, chkID);
                                        if (sourceElementDTO != null)
                                        {
                                            sourceElementCode = sourceElementDTO.ElementCode;
                                            sourceElementTypeID = sourceElementDTO.ElementTypeID;
                                            sourceParentElementCode = "";
                                            sourceDirectParentTypeID = -1;
                                            int elementDirectParentID = sourceElementDTO.DirectParentID;
                                            // A DirectParentID of zero or less means the element
                                            // has no parent. The parent code then stays empty and
                                            // the parent type stays -1.
                                            if (elementDirectParentID > 0)
                                            {
                                                MarkbookMaintCourseElementDTO sourceParentElementDTO = GetSourceElement(sourceCourseElementsList.DTOlist, elementDirectParentID.ToString());
                                                if (sourceParentElementDTO != null)
                                                {
                                                    sourceParentElementCode = sourceParentElementDTO.ElementCode;
                                                    sourceDirectParentTypeID = sourceParentElementDTO.ElementTypeID;
                                                }
                                            }


                                            // Only types whose numeric value is greater than Unit
                                            // look for a parent in the target. For units,
                                            // targetDirectParentID stays -1.
                                            targetDirectParentID = -1;
                                            if (sourceElementTypeID > (int)MarkBookElementType.Unit)
                                            {
                                                // The target parent is found by the source parent's
                                                // code and type, not by id, because ids differ
                                                // between the two courses.
                                                MarkbookMaintCourseElementDTO targetParentElementDTO = GetTargetElementByNameType(targetElementsList.DTOlist, sourceParentElementCode, sourceDirectParentTypeID);
                                                if (targetParentElementDTO != null)
                                                {
                                                    targetDirectParentID = targetParentElementDTO.ID;
                                                }
                                            }

                                            //create the new element - get the last orderByID - based upon typeid and directparentid
                                            foreach (MarkbookMaintCourseElementDTO elementDTO in targetElementsList.DTOlist)
                                            {
                                                // Units are counted across the whole target tree,
                                                // while Assessment and ProgressCriterion elements
                                                // are counted only under the resolved target parent.
                                                // For example, target units with OrderBy 3 and 5
                                                // make unitOrder 5, so the copied unit gets 6.
                                                if (elementDTO.ElementTypeID == (int)MarkBookElementType.Unit && elementDTO.OrderBy > unitOrder)
                                                    unitOrder = elementDTO.OrderBy;
                                                if (elementDTO.ElementTypeID == (int)MarkBookElementType.Assessment && elementDTO.DirectParentID == targetDirectParentID && elementDTO.OrderBy > criteriaOrder)
                                                    criteriaOrder = elementDTO.OrderBy;
                                                if (elementDTO.ElementTypeID == (int)MarkBookElementType.ProgressCriterion && elementDTO.DirectParentID == targetDirectParentID && elementDTO.OrderBy > measureOrder)
                                                    measureOrder = elementDTO.OrderBy;
                                            }

                                            // A match on code, type and target parent counts as a
                                            // duplicate. It is recorded as an exception and not
                                            // saved.
                                            MarkbookMaintCourseElementDTO targetParentElementDTO2 = GetTargetParentElement(targetElementsList.DTOlist, sourceElementCode, sourceElementTypeID, targetDirectParentID);
                                            if (targetParentElementDTO2 != null)
                                            {
                                                //IS CHECKING THE DUPLICATES
                                                exceptionsCount++;
                                                exceptionsList.Add("Element " + sourceElementCode + " already exists");
                                            }
                                            else
                                            {
                                                BaseDTO elementSaveDTO = null;
                                                // The save branch is picked by the entry's level
                                                // prefix, not by the source element's type.
                                                if (chkLevel == "L1")
                                                {
                                                    //unit

                                                    unitOrder++;

                                                    // An L1 element is saved top-level, with a null
                                                    // parent, under the next unit order. Its
                                                    // description, external code, size, points, level
                                                    // and reportToParents are copied from the source.
                                                    elementSaveDTO = MGR.SaveCourseElementData(
                                                                                (int)loggedonID, //int staffID, 
                                                                                0, //int markbookOptionID, 
                                                                                null, //int? parentID, 
                                                                                sourceElementTypeID, //int elementTypeID, 
                                                                                targetCourseID, //int courseID, 
                                                                                sourceElementCode, //string elementCode, 
                                                                                sourceElementDTO.Description, //string description, 
                                                                                sourceElementDTO.ExternalCode, //string externalCode, 
                                                                                sourceElementDTO.Size, //decimal? size, 
                                                                                sourceElementDTO.OutOfPoints, //decimal? outOfPoints, 
                                                                                sourceElementDTO.ElementLevelID, //int? elementLevelID, 
                                                                                sourceElementDTO.ReportToParents, //bool reportToParents, 
                                                                                true, //bool activeFlag, 
                                                                                unitOrder, //int orderBy, 
                                                                                selectedGroupID, //int groupID, 
                                                                                targetDigest //int targetDigest
                                                                                );
                                                }
                                                else if (chkLevel == "L2")
                                                {
                                                    //criteria

                                                    criteriaOrder++;

                                                    //need to resolve the parentID from the element list
                                                    if (targetDirectParentID > 0)
                                                    {
                                                        // An L2 element is saved under the resolved target
                                                        // parent with the next criteria order. Every other
                                                        // field is copied as for L1.
                                                        elementSaveDTO = MGR.SaveCourseElementData(
                                                                                (int)loggedonID, //int staffID, 
                                                                                0, //int markbookOptionID, 
                                                                                targetDirectParentID, //int? parentID, 
                                                                                sourceElementTypeID, //int elementTypeID, 
                                                                                targetCourseID, //int courseID, 
                                                                                sourceElementCode, //string elementCode, 
                                                                                sourceElementDTO.Description, //string description, 
                                                                                sourceElementDTO.ExternalCode, //string externalCode, 
                                                                                sourceElementDTO.Size, //decimal? size, 
                                                                                sourceElementDTO.OutOfPoints, //decimal? outOfPoints, 
                                                                                sourceElementDTO.ElementLevelID, //int? elementLevelID, 
                                                                                sourceElementDTO.ReportToParents, //bool reportToParents, 
                                                                                true, //bool activeFlag, 
                                                                                criteriaOrder, //int orderBy, 
                                                                                selectedGroupID, //int groupID, 
                                                                                targetDigest //int targetDigest
                                                                                );
                                                    }
                                                    else
                                                    {
                                                        // A failure result is built locally, so a missing
                                                        // parent goes through the same tally as a failed
                                                        // save and shows its message in the exception list.
                                                        elementSaveDTO = new BaseDTO();
                                                        elementSaveDTO.Success = false;
                                                        elementSaveDTO.FriendlyMsg = "Parent Element for " + sourceElementCode + " was not found";
                                                    }
                                                }
                                                else if (chkLevel == "L3")
                                                {
                                                    //measure

                                                    measureOrder++;

                                                    //need to resolve the parentID from the element list
                                                    if (targetDirectParentID > 0)
                                                    {
                                                        // An L3 element is saved under the resolved parent
                                                        // with the next measure order. Unlike L1 and L2, its
                                                        // external code is empty and reportToParents is
                                                        // false.
                                                        elementSaveDTO = MGR.SaveCourseElementData(
                                                                                (int)loggedonID, //int staffID, 
                                                                                0, //int markbookOptionID, 
                                                                                targetDirectParentID, //int? parentID, 
                                                                                sourceElementTypeID, //int elementTypeID, 
                                                                                targetCourseID, //int courseID, 
                                                                                sourceElementCode, //string elementCode, 
                                                                                sourceElementDTO.Description, //string description, 
                                                                                "", //string externalCode, 
                                                                                sourceElementDTO.Size, //decimal? size, 
                                                                                sourceElementDTO.OutOfPoints, //decimal? outOfPoints, 
                                                                                sourceElementDTO.ElementLevelID, //int? elementLevelID, 
                                                                                false, //bool reportToParents, 
                                                                                true, //bool activeFlag, 
                                                                                measureOrder, //int orderBy, 
                                                                                selectedGroupID, //int groupID, 
                                                                                targetDigest //int targetDigest
                                                                                );
                                                    }
                                                    else
                                                    {
                                                        elementSaveDTO = new BaseDTO();
                                                        elementSaveDTO.Success = false;
                                                        elementSaveDTO.FriendlyMsg = "Parent Element for " + sourceElementCode + " was not found";
                                                    }
                                                }

                                                // elementSaveDTO is always set by this point,
                                                // because each pass's level is one of L1, L2 or L3,
                                                // which the branches above cover.
                                                if (elementSaveDTO.Success)
                                                {
                                                    elementsCount++;
                                                }
                                                else
                                                {
                                                    exceptionsCount++;
                                                    exceptionsList.Add(elementSaveDTO.FriendlyMsg);
                                                }

                                            } //doesnt exists
                                        }
                                    }
                                }
                            }
                        }
                    }
                }

                // Each exception becomes an indented HTML line, and the lines are joined in the
                // order they were recorded.
                if (exceptionsCount > 0)
                {
                    foreach (string str in exceptionsList)
                    {
                        accumulatedErrors = accumulatedErrors + "<br>&nbsp;&nbsp;&nbsp;&nbsp; " + str;
                    }
                }

                // The count of created elements heads the reply. The exception list is appended
                // only when there were exceptions.
                if (elementsCount > 0)
                {
                    if (exceptionsCount > 0)
                    {
                        ret.SuccessMsg = (string.Format("{0} Element(s) Created with the following exceptions:", elementsCount)) + "<br>" + accumulatedErrors;
                    }
                    else
                    {
                        ret.SuccessMsg = string.Format("{0} Element(s) Created", elementsCount);
                    }
                    ret.IsSuccess = true;
                }
                else
                {
                    ret.SuccessMsg = "No Elements were Created. The following exceptions occurred: <br>" + accumulatedErrors;
                    // IsSuccess is set true when nothing was created, so the exceptions still come
                    // back as a plain message string.
                    ret.IsSuccess = true; //to make friendly error display
                }
            }

            //THIS CALLTYPE CAN ONLY SENT BACK A JSON STRING - NOTHING ELSE - QUITE LIMITED!

            if (ret.IsSuccess)
            {
                TraceHelper.TraceNonError(context, procName, "Success: " + ret.SuccessMsg);
                // The replies use the same shapes as the unit import: a plain string on success,
                // or a DataSourceResult error list when no academic year is selected.
                return Json(ret.SuccessMsg);
            }
            else
            {
                TraceHelper.TraceError(context, procName, "Error: " + ret.ErrorMsg);
                List<string> msgList = new List<string> { "ERRORTYPE=AJAXWARNING", "PROCNAME=" + procName, "FriendlyMsg" + "=" + ret.FriendlyMsg, "ERRORMSG" + "=" + ret.ErrorMsg };
                return Json(new DataSourceResult { Errors = msgList });
            }
        }

        /// <summary>
        /// Checks that every id in the posted "level:id" list belongs to the course's element tree,
        /// then passes the whole unchanged list to SaveReOrderData. Both success and failure come
        /// back as a plain JSON string.
        /// </summary>
        [AcceptVerbs(HttpVerbs.Post)]
        public ActionResult MarkbookMaint_SaveReOrder_AjaxPost([DataSourceRequest]DataSourceRequest request, int selectedGroupID, int courseID, string selectedIDs)
        {
            string procName = ControllerExtensions.PathGet(this, _ClassName);
            HttpContext context = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, procName);
            CallType ct = CallType.AJAXPost;
            if (!SecurityHelper.CheckUserAndPermission(context, this, procName, _StaffPermission))
                return JavaScript(SecurityHelper.PermissionRedirectURL(this, _StaffPermission, ct));
            Products linkProduct = Products.MarkBook;
            if (!SecurityHelper.CheckLicenceProductOk(context, this, procName, linkProduct, SystemSettingsHelper.SystemSettingName.WebPlusMarkbookDisplay.ToString()))
                return JavaScript(SecurityHelper.LicenceRedirectURL(this, Products.MarkBook, ct));

            BaseViewModel ret = new BaseViewModel();

            // courseCode is used only in the success message. It stays empty if the course load
            // fails, and the save still goes ahead.
            string courseCode = "";
            string selectedYear = SystemCache.GetSelectedYear();
            if (string.IsNullOrEmpty(selectedYear))
            {
                ret.IsSuccess = false;
                ret.ErrorMsg = ret.FriendlyMsg = _MissingAcademicYearMsg;
            }
            else
            {
                // Both managers are built from the same session parameters.
                SessionParams mgrParams = SessionHelper.GetSessionParams(context);
                string connectionString = ControllerExtensions.GetConnectionString(this);
                int timeOutSecs = ConfigHelper.GetDataSaveTimeoutSeconds();
                string sessionid = SessionHelper.GetSessionId(context);

                MarkBookMaintMGR MGR = new MarkBookMaintMGR(mgrParams);
                CourseMGR CourseMGR = new CourseMGR(mgrParams);
                int? loggedonID = DataHelper.GetLoggedOnStaffId(context);

                // With a course id of zero or less, no check or save is made, and the reply
                // depends only on the default state of ret.
                if (courseID > 0)
                {
                    //get course code
                    CourseDTO courseDTO = CourseMGR.LoadCourseForID(selectedYear, courseID);
                    if (courseDTO.Success)
                    {
                        courseCode = courseDTO.CourseCode;
                    }

                    //check whether all new priority ids are on the current list 
                    MarkbookMaintCourseElementListDTO DTOlist = MGR.LoadCourseElementTreeData(courseID, true);

                    string[] selectedList = selectedIDs.Split(',');

                    string errorCourseElmtID = "";
                    // The entries are scanned in order. Empty entries, and entries without a
                    // colon, are not checked.
                    for (int x = 0; x < selectedList.Length; x++)
                    {
                        string chkValue = selectedList[x];
                        if (!string.IsNullOrEmpty(chkValue))
                        {
                            if (chkValue.Contains(":"))
                            {
                                //sample: L3:559956
                                string[] valueParts = chkValue.Split(':');

                                //First Check that the CourseElement has been found in the tree already i.e. it exists
                                string checkCourseElmtIDStr = valueParts[1];
                                // Ids are compared as strings against each element's ID, so an
                                // entry such as "L3:0042" would not match an element whose ID is
                                // 42.
                                bool found = false;
                                foreach (MarkbookMaintCourseElementDTO elementDTO in DTOlist.DTOlist)
                                {
                                    if (elementDTO.ID.ToString() == checkCourseElmtIDStr)
                                    {
                                        found = true;
                                        break;
                                    }
                                }
                                // The first id not found stops the scan, and the error message
                                // names only that id.
                                if (!found)
                                {
                                    errorCourseElmtID = checkCourseElmtIDStr;
                                    break;
                                }
                            }
                        }
                    }

                    if (!string.IsNullOrEmpty(errorCourseElmtID))
                    {
                        ret.FriendlyMsg = ret.ErrorMsg = "Course Element ID " + errorCourseElmtID + " not found";
                        ret.IsSuccess = false;
                    }
                    else
                    {
                        // The full original string, including any entries the check skipped, goes
                        // to the manager, which does the reordering.
                        BaseDTO DTOBase = MGR.SaveReOrderData((int)loggedonID, courseID, selectedIDs);
                        if (DTOBase.Success)
                        {
                            // The success message names the course by code, which may be empty, as
                            // noted above.
                            ret.SuccessMsg = "Course \'" + courseCode + "\' Elements have been Updated";
                            ret.IsSuccess = true;
                        }
                        else
                        {
                            ret.ErrorMsg = DTOBase.ErrMsg;
                            ret.FriendlyMsg = DTOBase.FriendlyMsg;
                            ret.IsSuccess = false;
                        }
                    }
                }
            }


            // Unlike the two actions above, errors come back as a plain string starting "Error: "
            // and carrying only the friendly message, and both replies allow GET.
            if (ret.IsSuccess)
            {
                TraceHelper.TraceNonError(context, procName, "Success: " + ret.SuccessMsg);
                return Json(ret.SuccessMsg, JsonRequestBehavior.AllowGet);
            }
            else
            {
                TraceHelper.TraceError(context, procName, "Error: " + ret.ErrorMsg);
                return Json("Error: " + ret.FriendlyMsg, JsonRequestBehavior.AllowGet);
            }
        }

        #endregion

        #region Data Rollover Functions

        /// <summary>
        /// Copies markbook data from one academic year to another through DataRolloverCopy. It
        /// needs the admin permission rather than the staff permission.
        /// </summary>
        [AcceptVerbs(HttpVerbs.Post)]
        public ActionResult MarkbookMaint_DataRolloverCopy_AjaxPost([DataSourceRequest]DataSourceRequest request, string copyFromYear, string copyToYear)
        {
            string procName = ControllerExtensions.PathGet(this, _ClassName);
            HttpContext context = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, procName);
            CallType ct = CallType.AJAXPost;
            if (!SecurityHelper.CheckUserAndPermission(context, this, procName, _AdminPermission))
                return JavaScript(SecurityHelper.PermissionRedirectURL(this, _AdminPermission, ct));
            Products linkProduct = Products.MarkBook;
            if (!SecurityHelper.CheckLicenceProductOk(context, this, procName, linkProduct, SystemSettingsHelper.SystemSettingName.WebPlusMarkbookDisplay.ToString()))
                return JavaScript(SecurityHelper.LicenceRedirectURL(this, Products.MarkBook, ct));

            BaseViewModel ret = new BaseViewModel();

            if (string.IsNullOrEmpty(SystemCache.GetSelectedYear()))
            {
                ret.IsSuccess = false;
                ret.ErrorMsg = ret.FriendlyMsg = _MissingAcademicYearMsg;
            }
            else
            {
                MarkBookMaintMGR MGR = new MarkBookMaintMGR(SessionHelper.GetSessionParams(context));
                int? loggedonID = DataHelper.GetLoggedOnStaffId(context);

                // Both years must be non-empty, and the From year is checked first. Nothing else
                // is checked here; the manager receives both strings as posted.
                if (string.IsNullOrEmpty(copyFromYear))
                {
                    ret.FriendlyMsg = ret.ErrorMsg = "Copy \'From\' Year is Missing";
                    ret.IsSuccess = false;
                }
                else if (string.IsNullOrEmpty(copyToYear))
                {
                    ret.FriendlyMsg = ret.ErrorMsg = "Copy \'To\' Year is Missing";
                    ret.IsSuccess = false;
                }
                else
                {
                    // The staff id and the two year strings are all the manager receives.
                    BaseDTO DTOBase = MGR.DataRolloverCopy((int)loggedonID, copyFromYear, copyToYear);
                    if (DTOBase.Success)
                    {
                        // The manager's own friendly message becomes the success text shown to the
                        // user.
                        ret.SuccessMsg = DTOBase.FriendlyMsg;
                        ret.IsSuccess = true;
                    }
                    else
                    {
                        ret.FriendlyMsg = DTOBase.FriendlyMsg;
                        ret.ErrorMsg = DTOBase.ErrMsg;
                        ret.IsSuccess = false;
                    }
                }
            }

            // The replies use the plain-string form with GET allowed, and errors start with
            // "Error: ".
            if (ret.IsSuccess)
            {
                TraceHelper.TraceNonError(context, procName, "Success: " + ret.SuccessMsg);
                return Json(ret.SuccessMsg, JsonRequestBehavior.AllowGet);
            }
            else
            {
                TraceHelper.TraceError(context, procName, "Error: " + ret.ErrorMsg);
                return Json("Error: " + ret.FriendlyMsg, JsonRequestBehavior.AllowGet);
            }
        }

        #endregion


        #region Markbook Equiv Grades Option Functions

        /// <summary>
        /// Saves a course's grade option for a group, then removes that course's entry from the
        /// DynamicGradeSettings cache. It needs the admin permission.
        /// </summary>
        [AcceptVerbs(HttpVerbs.Post)]
        public ActionResult MarkbookMaint_SaveOption_AjaxPost([DataSourceRequest]DataSourceRequest request, int groupID, int questionAnswerID, int optionSelected1ID, int optionSelected2ID)
        {
            string procName = ControllerExtensions.PathGet(this, _ClassName);
            HttpContext context = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, procName);
            CallType ct = CallType.AJAXPost;
            if (!SecurityHelper.CheckUserAndPermission(context, this, procName, _AdminPermission))
                return JavaScript(SecurityHelper.PermissionRedirectURL(this, _AdminPermission, ct));
            Products linkProduct = Products.MarkBook;
            if (!SecurityHelper.CheckLicenceProductOk(context, this, procName, linkProduct, SystemSettingsHelper.SystemSettingName.WebPlusMarkbookDisplay.ToString()))
                return JavaScript(SecurityHelper.LicenceRedirectURL(this, Products.MarkBook, ct));

            BaseViewModel ret = new BaseViewModel();

            if (string.IsNullOrEmpty(SystemCache.GetSelectedYear()))
            {
                ret.IsSuccess = false;
                ret.ErrorMsg = ret.FriendlyMsg = _MissingAcademicYearMsg;
            }
            else
            {
                MarkBookMaintMGR MGR = new MarkBookMaintMGR(SessionHelper.GetSessionParams(context));
                int? loggedonID = DataHelper.GetLoggedOnStaffId(context);

                // groupID must be positive. questionAnswerID may be zero, and only negative values
                // are rejected.
                if (groupID <= 0)
                {
                    ret.FriendlyMsg = ret.ErrorMsg = "GroupID is Missing";
                    ret.IsSuccess = false;
                }
                else if (questionAnswerID < 0)
                {
                    ret.FriendlyMsg = ret.ErrorMsg = "QuestionAnswerID is Missing";
                    ret.IsSuccess = false;
                }
                else
                {
                    //need to convert the incoming questionAnswerID back into the 2 source option ids 
                    int optionID = 0;
                    // option1ID and option2ID keep the value 0 unless the lookup below finds
                    // matching options, and they are passed to the save either way.
                    int option1ID = 0;
                    int option2ID = 0;

                    // The course comes from the group. If none is found, the reply names the group
                    // id and nothing is saved.
                    int courseID = SessionHelper.GetCourseIDFromGroupID(context, groupID);
                    if (courseID > 0)
                    {
                        // The lookup runs only for a positive questionAnswerID. With zero, the
                        // save receives 0 for both option ids.
                        if (questionAnswerID > 0)
                        {
                            MarkbookMaintGradeOptionListDTO gradeOptionDTOList = GetMarkbookOptions(context);
                            // The outer scan looks for the option whose ID equals optionID. Only
                            // on that match does the inner scan run.
                            foreach (MarkbookMaintGradeOptionDTO markbookMaintGradeOptionDTO in gradeOptionDTOList.DTOlist)
                            {
                                if (markbookMaintGradeOptionDTO.ID == optionID)
                                {
                                    int countMarksCount = 0;
                                    // The first option whose MarkbookOptionDetailID equals
                                    // questionAnswerID gives option1ID, and the second gives
                                    // option2ID. A third or later match is counted but ignored.
                                    foreach (MarkbookMaintGradeOptionDTO gradeOptionDTO in gradeOptionDTOList.DTOlist)
                                    {
                                        if (gradeOptionDTO.MarkbookOptionDetailID == questionAnswerID)
                                        {
                                            countMarksCount++;
                                            if (countMarksCount == 1)
                                            {
                                                option1ID = gradeOptionDTO.ID;
                                            }
                                            else if (countMarksCount == 2)
                                            {
                                                option2ID = gradeOptionDTO.ID;
                                            }
                                        }
                                    }
                                    // The outer scan stops after the first match, so the inner
                                    // scan runs at most once.
                                    break;
                                }
                            }
                        }

                       
                        // Each option id is saved together with the selection posted for it, along
                        // with the course, the option and the question answer id.
                        BaseDTO DTOBase = SaveMarkbookCourseOption(context, (int)loggedonID, courseID, optionID, questionAnswerID, option1ID, optionSelected1ID, option2ID, optionSelected2ID);
                        if (DTOBase.Success)
                        {
                            ret.SuccessMsg = "Option Updated";
                            ret.IsSuccess = true;

                            //remove associated entry from cache
                            DynamicGradeSettings.RemoveFromCache(courseID);
                        }
                        else
                        {
                            ret.FriendlyMsg = DTOBase.FriendlyMsg;
                            ret.ErrorMsg = DTOBase.ErrMsg;
                            ret.IsSuccess = false;
                        }
                    }
                    else
                    {
                        // This message includes the group id so the failing group can be found in
                        // the trace.
                        ret.FriendlyMsg = ret.ErrorMsg = string.Format("CourseID Not Found for GroupID={0}", groupID);
                        ret.IsSuccess = false;
                    }
                }
            }

            // The replies use the plain-string form with GET allowed. The cache entry has already
            // been removed on success before this reply is sent.
            if (ret.IsSuccess)
            {
                TraceHelper.TraceNonError(context, procName, "Success: " + ret.SuccessMsg);
                return Json(ret.SuccessMsg, JsonRequestBehavior.AllowGet);
            }
            else
            {
                TraceHelper.TraceError(context, procName, "Error: " + ret.ErrorMsg);
                return Json("Error: " + ret.FriendlyMsg, JsonRequestBehavior.AllowGet);
            }
        }

        #endregion

    }
}
