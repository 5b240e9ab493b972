/*
 * Serves the student markbook pages: two partial views and the Ajax reads and one save behind
 * them. Each action first sets up the request context, then checks the user's permission and the
 * product licence, and only then reads data. Student mode and staff mode take different permission
 * checks. The data itself comes from a MarkBookMaintMGR built from the session parameters. The
 * markbook structure levels supply the labels, colours and images for unit, assessment and
 * criteria elements, and grid reads answer in the Kendo DataSourceResult shape.
 */
using Kendo.Mvc.Extensions;
using Kendo.Mvc.UI;
using BrileDor.BL.Extensions;
using BrileDor.Cache;
using BrileDor.Helpers;
using BrileDor.Models;
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using System.Web;
using System.Web.Mvc;
using TC.DAL.DataMGT;
using TC.DAL.DataMGT.DTO;
using TC.DAL.Utils;
using SessionParams = TC.DALHelpers.MGRHelper.SessionParams;

namespace BrileDor.Controllers
{
    /// <summary>
    /// Keeps no per-request state apart from the two message strings, so each action builds its own
    /// context, session parameters and data manager.
    /// </summary>
    public class MarkbookStudentController : Controller
    {
        /// <summary>
        /// Worked out once, when the type is first used, from the method running the static
        /// initialiser; its declaring type is this controller. The shortened name goes to PathGet
        /// in every action to build the procedure name used for tracing and the security checks.
        /// </summary>
        private static string _ClassName = StringUtils.ShortenFullNamespace(new StackFrame().GetMethod().DeclaringType.FullName);
        /// <summary>
        /// These three levels are handed to CheckUserAndPermission and PermissionRedirectURL. Which
        /// one an action uses depends on its mode or on the caller.
        /// </summary>
        private static OGWPermission.Permission _StaffPermission = OGWPermission.Permission.Staff;
        private static OGWPermission.Permission _AdminPermission = OGWPermission.Permission.Admin;
        private static OGWPermission.Permission _StudentPermission = OGWPermission.Permission.Student;

        /// <summary>
        /// Shared by the read and save actions when no academic year is selected in the system
        /// cache.
        /// </summary>
        private string _MissingAcademicYearMsg = "Academic Year is missing";
        private string _MissingStaffIdMsg = "Staff ID is missing";

        #region Action - Display Page Routines ...

        /// <summary>
        /// Builds the student markbook partial. It fills ViewBag with the level labels and colours
        /// and the student's teaching groups for the group picker. In student mode the studentRef
        /// sent by the client is replaced by the logged-in student's reference.
        /// </summary>
        [HttpPost]
        public ActionResult MarkbookStudent_Partial(string mode, string studentRef)
        {
            // The procedure name is passed to both the init and the security helpers, so traces
            // and checks are tied to this action.
            string currentProcName = this.PathGet(_ClassName);

            // Must run before the permission and licence checks, because they read the returned
            // context.
            HttpContext context = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, currentProcName, false);

            // Read access: it is used only to build the redirect URLs when a check fails.
            OGWPermission.CallType callType = OGWPermission.CallType.Read;
            // The upper-case compare lets "StudentMode" or "studentmode" match. Any other value,
            // including empty, takes the staff check. A null mode throws on ToUpper.
            if (mode.ToUpper() == "STUDENTMODE")
            {
                // Check valid user with correct permission...
                if (!SecurityHelper.CheckUserAndPermission(context, this, currentProcName, MarkbookStudentController._StudentPermission))
                    return JavaScript(SecurityHelper.PermissionRedirectURL(this, MarkbookStudentController._StudentPermission, callType));
                // A student sees only their own groups, whatever reference was sent...
                studentRef = SecurityHelper.GetStudentLoginDetails(context)?.StudentRef;
            }
            else
            {
                // Staff path: the studentRef is used as sent, so staff can open any student's
                // groups.
                if (!SecurityHelper.CheckUserAndPermission(context, this, currentProcName, MarkbookStudentController._StaffPermission))
                    return JavaScript(SecurityHelper.PermissionRedirectURL(this, MarkbookStudentController._StaffPermission, callType));
            }

            // Check correct product Licence...
            OGWPermission.Products licencedProduct = OGWPermission.Products.OneWeb_Plus;
            // The licence check takes both the product and this system setting name. Failing
            // either sends back a JavaScript redirect instead of the view.
            string systemSettingsName = SystemSettingsHelper.SystemSettingName.WebPlusMarkbookDisplay.ToString();
            if (!SecurityHelper.CheckLicenceProductOk(context, this, currentProcName, licencedProduct, systemSettingsName))
                return JavaScript(SecurityHelper.LicenceRedirectURL(this, licencedProduct, callType));

            // Create a DataMgt instance - this will be used for all Data interface calls...
            SessionParams dataMGTSessionParams = SessionHelper.GetSessionParams(context);
            // Built from the same session parameters whose AcademicYear is later used to scope the
            // group load.
            MarkBookMaintMGR dmMGR = new MarkBookMaintMGR(dataMGTSessionParams);

            //Load the Markbook structure definition into the ViewBag components for labels and colours used in the kendo popups
            BaseViewModel biModel = new BaseViewModel();

            // An empty reference, including a null one from missing student login details, skips
            // all data loading. The view then renders with no structure labels or group list in
            // ViewBag.
            if (string.IsNullOrEmpty(studentRef))
            {
                biModel.IsSuccess = false;
                biModel.ErrorMsg = biModel.FriendlyMsg = "StudentRef is Missing";
            }
            else
            {
                // Load Markbook Structure
                MarkBookMaintElementTypeListDTO markbookMaintElementTypeListDTO = DataHelper.RetrieveMarkbookStructureLevels(context);
                // If the structure load fails, the level ViewBag entries and ViewData list stay
                // unset and the view still renders.
                if (markbookMaintElementTypeListDTO.Success)
                {
                    List<MarkbookMaintTypeViewModel> markbookTypeModel = new List<MarkbookMaintTypeViewModel>();

                    // Each structure level becomes one view model. All levels are added to the
                    // list, including ones outside the three named types.
                    foreach (MarkbookMaintElementTypeDTO markbookMaintElementTypeDTOInst in markbookMaintElementTypeListDTO.DTOlist)
                    {
                        MarkbookMaintTypeViewModel markbookMaintTypeModel = new MarkbookMaintTypeViewModel();

                        // The ID, the raw Description and the colour are copied across.
                        // Description stays the matching key below.
                        markbookMaintTypeModel.ElementTypeID = markbookMaintElementTypeDTOInst.ID;
                        markbookMaintTypeModel.ElementType = markbookMaintElementTypeDTOInst.Description;
                        markbookMaintTypeModel.ElementBackgroundColour = markbookMaintElementTypeDTOInst.BackgroundColour;
                        // AltName wins when present, otherwise Description is the shown label. For
                        // example, Description "Unit" with AltName "Module" gives ElementTypeName
                        // "Module" and Level1TypeName "Module".
                        if (!string.IsNullOrEmpty(markbookMaintElementTypeDTOInst.AltName))
                        {
                            markbookMaintTypeModel.ElementTypeName = markbookMaintElementTypeDTOInst.AltName;
                        }
                        else
                        {
                            markbookMaintTypeModel.ElementTypeName = markbookMaintElementTypeDTOInst.Description;
                        }
                        // Matching is on Description, not the shown name, and ignores case. If two
                        // levels share a description, the later one overwrites the ViewBag pair.
                        if (markbookMaintTypeModel.ElementType.ToUpper() == "UNIT")
                        {
                            // Level 1 label and colour for unit elements.
                            ViewBag.MarkbookMaintLevel1TypeName = markbookMaintTypeModel.ElementTypeName;
                            ViewBag.MarkbookMaintLevel1Colour = markbookMaintTypeModel.ElementBackgroundColour;
                        }
                        else if (markbookMaintTypeModel.ElementType.ToUpper() == "ASSESSMENT")
                        {
                            // Level 2 label and colour for assessment elements.
                            ViewBag.MarkbookMaintLevel2TypeName = markbookMaintTypeModel.ElementTypeName;
                            ViewBag.MarkbookMaintLevel2Colour = markbookMaintTypeModel.ElementBackgroundColour;
                        }
                        else if (markbookMaintTypeModel.ElementType.ToUpper() == "CRITERIA")
                        {
                            // Level 3 label and colour for criteria elements.
                            ViewBag.MarkbookMaintLevel3TypeName = markbookMaintTypeModel.ElementTypeName;
                            ViewBag.MarkbookMaintLevel3Colour = markbookMaintTypeModel.ElementBackgroundColour;
                        }

                        // The entry is added whether or not it matched one of the three named
                        // types.
                        markbookTypeModel.Add(markbookMaintTypeModel);
                    }
                    // The full list is kept in ViewData as well, for the views that need every
                    // type rather than just the three fixed levels.
                    ViewData["MarkbookMaintTypes"] = markbookTypeModel;
                }

                // Only groups in the session's academic year for this student are loaded. On
                // failure ViewBag gets no group list.
                TeachingGroupListDTO teachingGroupListDTO = dmMGR.LoadStudentGroupData(dataMGTSessionParams.AcademicYear, studentRef);
                if (teachingGroupListDTO.Success)
                {
                    // The placeholder goes at index 0 so the dropdown opens on a prompt. Its
                    // GroupID of -1 marks "no group chosen", since real IDs are checked to be
                    // above zero elsewhere.
                    teachingGroupListDTO.DTOlist.Insert(0, new TeachingGroupDTO() { GroupID = -1, GroupCode = "Select Group...", GroupTitle = "" });
                    // This list holds the placeholder followed by the student's groups.
                    ViewBag.MarkbookStudentGroupsList = teachingGroupListDTO.DTOlist;
                }

            }

            // Renders the view named after the action. Check failures leave earlier as JavaScript
            // results.
            return View();
        }

        /// <summary>
        /// Builds the enrolment partial. It uses the same permission and licence gate as
        /// MarkbookStudent_Partial and loads only the markbook structure into ViewBag and ViewData;
        /// no group list is loaded here.
        /// </summary>
        [HttpPost]
        public ActionResult MarkbookEnrolment_Partial(string mode, int enrolmentID, int groupID)
        {
            // Procedure name for the init and security calls below.
            string currentProcName = this.PathGet(_ClassName);

            // Context setup must come before the checks that read it.
            HttpContext context = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, currentProcName, false);

            // Used only for the redirect URLs if a check fails.
            OGWPermission.CallType callType = OGWPermission.CallType.Read;
            // Same case-insensitive mode test as the student partial: anything but "STUDENTMODE"
            // needs staff permission.
            if(mode.ToUpper() == "STUDENTMODE")
            {
                // Check valid user with correct permission...
                if (!SecurityHelper.CheckUserAndPermission(context, this, currentProcName, MarkbookStudentController._StudentPermission))
                    return JavaScript(SecurityHelper.PermissionRedirectURL(this, MarkbookStudentController._StudentPermission, callType));
            }
            else
            {
                // Staff permission is required whenever the mode is not student mode.
                if (!SecurityHelper.CheckUserAndPermission(context, this, currentProcName, MarkbookStudentController._StaffPermission))
                    return JavaScript(SecurityHelper.PermissionRedirectURL(this, MarkbookStudentController._StaffPermission, callType));
            }

            // Check correct product Licence...
            OGWPermission.Products licencedProduct = OGWPermission.Products.OneWeb_Plus;
            // The same product and setting gate as the student partial.
            string systemSettingsName = SystemSettingsHelper.SystemSettingName.WebPlusMarkbookDisplay.ToString();
            if (!SecurityHelper.CheckLicenceProductOk(context, this, currentProcName, licencedProduct, systemSettingsName))
                return JavaScript(SecurityHelper.LicenceRedirectURL(this, licencedProduct, callType));

            // Create a DataMgt instance - this will be used for all Data interface calls...
            SessionParams dataMGTSessionParams = SessionHelper.GetSessionParams(context);
            // Built from the session parameters. The structure below is read through DataHelper,
            // not this manager.
            MarkBookMaintMGR dmMGR = new MarkBookMaintMGR(dataMGTSessionParams);

            //Load the Markbook structure definition into the ViewBag components for labels and colours used in the kendo popups
            MarkBookMaintElementTypeListDTO markbookMaintElementTypeListDTO = DataHelper.RetrieveMarkbookStructureLevels(context);
            // Same mapping as in MarkbookStudent_Partial, so both partials show the same level
            // names and colours. A failed load leaves them unset.
            if (markbookMaintElementTypeListDTO.Success)
            {

                // Gathers one view model per structure level for ViewData.
                List<MarkbookMaintTypeViewModel> markbookTypeModel = new List<MarkbookMaintTypeViewModel>();

                foreach (MarkbookMaintElementTypeDTO markbookMaintElementTypeDTOInst in markbookMaintElementTypeListDTO.DTOlist)
                {
                    // One view model per level, all of them kept.
                    MarkbookMaintTypeViewModel markbookMaintTypeModel = new MarkbookMaintTypeViewModel();

                    // The ID, Description and colour are copied straight from the level.
                    markbookMaintTypeModel.ElementTypeID = markbookMaintElementTypeDTOInst.ID;
                    markbookMaintTypeModel.ElementType = markbookMaintElementTypeDTOInst.Description;
                    markbookMaintTypeModel.ElementBackgroundColour = markbookMaintElementTypeDTOInst.BackgroundColour;
                    // AltName is preferred as the label, with Description as the fallback.
                    if (!string.IsNullOrEmpty(markbookMaintElementTypeDTOInst.AltName))
                    {
                        markbookMaintTypeModel.ElementTypeName = markbookMaintElementTypeDTOInst.AltName;
                    }
                    else
                    {
                        markbookMaintTypeModel.ElementTypeName = markbookMaintElementTypeDTOInst.Description;
                    }
                    // Case-insensitive match on Description, so "unit" and "UNIT" both set level
                    // 1.
                    if (markbookMaintTypeModel.ElementType.ToUpper() == "UNIT")
                    {
                        // Level 1 label and colour.
                        ViewBag.MarkbookMaintLevel1TypeName = markbookMaintTypeModel.ElementTypeName;
                        ViewBag.MarkbookMaintLevel1Colour = markbookMaintTypeModel.ElementBackgroundColour;
                    }
                    else if (markbookMaintTypeModel.ElementType.ToUpper() == "ASSESSMENT")
                    {
                        // Level 2 label and colour.
                        ViewBag.MarkbookMaintLevel2TypeName = markbookMaintTypeModel.ElementTypeName;
                        ViewBag.MarkbookMaintLevel2Colour = markbookMaintTypeModel.ElementBackgroundColour;
                    }
                    else if (markbookMaintTypeModel.ElementType.ToUpper() == "CRITERIA")
                    {
                        // Level 3 label and colour.
                        ViewBag.MarkbookMaintLevel3TypeName = markbookMaintTypeModel.ElementTypeName;
                        ViewBag.MarkbookMaintLevel3Colour = markbookMaintTypeModel.ElementBackgroundColour;
                    }

                    // Added even when the description matched none of the three types.
                    markbookTypeModel.Add(markbookMaintTypeModel);
                }
                // The full list of levels for the view.
                ViewData["MarkbookMaintTypes"] = markbookTypeModel;
            }

            // Renders the view named after the action.
            return View();
        }

        #endregion

        #region Action - Ajax CRUD routines ...

        // -------------------------------------------------------------------------------------------------------------------------
        // Read the Element Type images...
        // -------------------------------------------------------------------------------------------------------------------------
        [HttpGet]
        public ActionResult MarkbookMaint_ElementTypesImage_AjaxRead(string elementtype)
        {
            // Procedure name for init and the licence check.
            string currentProcName = this.PathGet(_ClassName);

            // Context setup needed by the licence check.
            HttpContext context = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, currentProcName, false);

            // Used only for the licence redirect URL.
            OGWPermission.CallType callType = OGWPermission.CallType.Read;

            // Check correct product Licence...
            if (!SecurityHelper.CheckLicenceProductOk(context, this, currentProcName, OGWPermission.Products.OneWeb_Plus
                , SystemSettingsHelper.SystemSettingName.WebPlusMarkbookDisplay.ToString()))
                return JavaScript(SecurityHelper.LicenceRedirectURL(this, OGWPermission.Products.OneWeb_Plus, callType));

            // Starts empty. If no image is found or loading fails, this empty array is what gets
            // sent back.
            byte[] imgByteArray = new byte[0];
            // An empty element type stands for an unmarked element and gets the default image from
            // the content folder. A named type gets the image stored on its structure level.
            if (string.IsNullOrEmpty(elementtype))
            {
                // Load the default NOT_MARKED image...
                try
                {
                    // MapPath turns the app-relative folder into a physical path, and the file
                    // name is joined with a backslash.
                    string imgLocation = Server.MapPath("~/Content/images") + @"\pending-changes-clock-24.png";
                    if (System.IO.File.Exists(imgLocation))
                    {
                        // The file is decoded and then re-encoded as PNG into memory, so the bytes
                        // sent are PNG whatever form the file is in.
                        Image img = Image.FromFile(imgLocation);
                        MemoryStream ms = new MemoryStream();
                        img.Save(ms, ImageFormat.Png);
                        imgByteArray = ms.ToArray();
                    }
                }
                catch (System.Exception After)
                {
                    // The message is only held in a local. After a failure imgByteArray is still
                    // the empty array.
                    string sString = After.Message;
                }
            }
            else
            {
                // The lookup is by Description, ignoring case, so "assessment" finds "Assessment".
                // The first match ends the loop.
                MarkBookMaintElementTypeListDTO markbookMaintElementTypeListDTO = DataHelper.RetrieveMarkbookStructureLevels(context);
                foreach (MarkbookMaintElementTypeDTO markbookMaintElementTypeDTOInst in markbookMaintElementTypeListDTO.DTOlist)
                {
                    if (markbookMaintElementTypeDTOInst.Description.ToUpper() == elementtype.ToUpper())
                    {
                        // A matching level without an image keeps the empty array.
                        if (markbookMaintElementTypeDTOInst.Image == null)
                            break;

                        // The stored bytes are returned as they are, with no re-encoding.
                        imgByteArray = markbookMaintElementTypeDTOInst.Image;
                        break;
                    }
                }
            }

            // Returned as a file result with the given content type. The body can be empty.
            return File(imgByteArray, "image/jpg");
        }


        // -------------------------------------------------------------------------------------------------------------------------
        // LOAD MARKBOOK Student ENROLMENT DETAILS
        // -------------------------------------------------------------------------------------------------------------------------
        [HttpPost()]
        public ActionResult MarkbookStudent_GroupElements_AjaxRead([DataSourceRequest] DataSourceRequest request, int groupEnrolmentID)
        {
            // Loads the marked elements for one group enrolment into a Kendo grid. Paging, sorting
            // and filtering come from the DataSourceRequest.
            string currentProcName = this.PathGet(_ClassName);

            // This call passes no third argument, unlike the partial actions.
            HttpContext context = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, currentProcName);


            // Used only for the licence redirect URL.
            OGWPermission.CallType callType = OGWPermission.CallType.Read;

            // Check correct product Licence...
            if (!SecurityHelper.CheckLicenceProductOk(context, this, currentProcName, OGWPermission.Products.OneWeb_Plus
                , SystemSettingsHelper.SystemSettingName.WebPlusMarkbookDisplay.ToString()))
                return JavaScript(SecurityHelper.LicenceRedirectURL(this, OGWPermission.Products.OneWeb_Plus, callType));

            // Carries the success flag and messages that decide between the grid result and the
            // error result below.
            BaseViewModel biModel = new BaseViewModel();
            // Stays an empty list unless the load succeeds.
            List<MarkbookStudentElementDTO> markbookMaintGroupElementsDTO = new List<MarkbookStudentElementDTO>();

            // The login's IsStudent flag goes to the data layer along with the enrolment ID.
            UserDetsDTO currentUser = SecurityHelper.GetUserLoginDetails(context);
            bool isAStudent = currentUser.IsStudent;

            // The academic year is read from the system cache here, not from the session
            // parameters.
            if (string.IsNullOrEmpty(SystemCache.GetSelectedYear()))
            {
                biModel.IsSuccess = false;
                biModel.ErrorMsg = biModel.FriendlyMsg = this._MissingAcademicYearMsg;
            }
            else
            {
                SessionParams dataMGTSessionParams = SessionHelper.GetSessionParams(context);

                // Zero or negative IDs are refused before any data call.
                if (groupEnrolmentID <= 0)
                {
                    biModel.IsSuccess = false;
                    biModel.ErrorMsg = "GroupEnrolmentID is Missing";
                    biModel.FriendlyMsg = "GroupEnrolmentID is Missing";
                }
                else
                {
                    // Create a DataMgt instance - this will be used for all Data interface calls...
                    MarkBookMaintMGR dmMGR = new MarkBookMaintMGR(dataMGTSessionParams);

                    // The load uses the enrolment ID and the IsStudent flag taken from the login.
                    MarkbookStudentElementListDTO markbookMaintGroupElementListDTO = dmMGR.LoadStudentElementData(groupEnrolmentID, isAStudent);
                    if (markbookMaintGroupElementListDTO.Success)
                    {
                        // The full loaded list is used, with no filtering here.
                        markbookMaintGroupElementsDTO = markbookMaintGroupElementListDTO.DTOlist;

                        biModel.IsSuccess = true;
                        // The count is of all loaded records, before Kendo paging is applied.
                        biModel.SuccessMsg = string.Format("Loaded {0} GroupElement records", markbookMaintGroupElementsDTO.Count);
                    }
                    else
                    {
                        // The data layer's messages are passed through to the error result.
                        biModel.IsSuccess = false;
                        biModel.ErrorMsg = markbookMaintGroupElementListDTO.ErrMsg;
                        biModel.FriendlyMsg = markbookMaintGroupElementListDTO.FriendlyMsg;
                    }
                }
            }

            // ToDataSourceResult applies the grid request's paging, sorting and filtering to the
            // in-memory list. For example, 45 records with page size 20 on page 3 return 5 rows
            // and Total 45.
            if (biModel.IsSuccess)
            {
                TraceHelper.TraceNonError(context, currentProcName, "Success: " + biModel.SuccessMsg);
                var markbookMaintGroupElementsDataSourceResult = markbookMaintGroupElementsDTO.ToDataSourceResult(request);

                var result = Json(markbookMaintGroupElementsDataSourceResult);
                // Lifts the serializer's default length limit so large element lists serialise
                // without error.
                result.MaxJsonLength = int.MaxValue;

                return result;
            }

            // Failures are traced as errors before the error result is built.
            TraceHelper.TraceError(context, currentProcName, "Error: " + biModel.ErrorMsg, null);

            // Each error travels as a "KEY=value" string inside the DataSourceResult Errors,
            // tagged AJAXWARNING, with the procedure name and both messages.
            List<string> errors = new List<string>() { "ERRORTYPE=AJAXWARNING"
                                , "PROCNAME=" + currentProcName
                                , "FriendlyMsg=" + biModel.FriendlyMsg
                                , "ERRORMSG=" + biModel.ErrorMsg};
            // Kendo grids read failures from the Errors member of the DataSourceResult.
            var errorResults = new DataSourceResult { Errors = errors, };
            // This is a POST action, so the default JSON behaviour is enough.
            return Json(errorResults);
        }


        // -------------------------------------------------------------------------------------------------------------------------
        // Related Groups
        // -------------------------------------------------------------------------------------------------------------------------
        [HttpGet()]
        public ActionResult MarkbookEnrolment_RelatedGroups_AjaxRead([DataSourceRequest] DataSourceRequest request, int enrolmentID, int groupID)
        {
            // Returns the groups related to an enrolment and group for a dropdown, with a prompt
            // entry first. It is a GET action, so the JSON result must allow GET.
            string currentProcName = this.PathGet(_ClassName);

            // Context setup for the licence check and session parameters.
            HttpContext context = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, currentProcName, false);


            // Used only for the licence redirect URL.
            OGWPermission.CallType callType = OGWPermission.CallType.Read;

            // Check correct product Licence...
            if (!SecurityHelper.CheckLicenceProductOk(context, this, currentProcName, OGWPermission.Products.OneWeb_Plus
                , SystemSettingsHelper.SystemSettingName.WebPlusMarkbookDisplay.ToString()))
                return JavaScript(SecurityHelper.LicenceRedirectURL(this, OGWPermission.Products.OneWeb_Plus, callType));

            // The session parameters give the academic year that gates the lookup.
            SessionParams dataMGTSessionParams = SessionHelper.GetSessionParams(context);
            // The data manager used for the related group lookup.
            MarkBookMaintMGR dmMGR = new MarkBookMaintMGR(dataMGTSessionParams);

            UserDetsDTO currentUser = SecurityHelper.GetUserLoginDetails(context);
            // StaffID is a string on the login details.
            string staffID = currentUser.StaffID;

            // Stays 0 when the login has no staff ID, for example a student login.
            int intStaffID = 0;
            // A non-numeric staff ID makes Convert.ToInt32 throw a FormatException.
            if (!string.IsNullOrEmpty(staffID))
                intStaffID = Convert.ToInt32(staffID);

            // Sent back empty, with no placeholder, when there is no academic year or the load
            // fails.
            List<TeachingGroupDTO> relatedGroupsData = new List<TeachingGroupDTO>();
            // With no academic year, no data call is made and an empty array is returned instead
            // of an error.
            if (!string.IsNullOrEmpty(dataMGTSessionParams.AcademicYear))
            {
                // Related groups are looked up for this enrolment and group in the session's
                // academic year.
                TeachingGroupListDTO teachingGroupListDTO = dmMGR.LoadRelatedGroupData(dataMGTSessionParams.AcademicYear, enrolmentID, groupID);
                if (teachingGroupListDTO.Success)
                {
                    // The prompt entry sets both GroupID and GroupEnrolmentID to -1, so whichever
                    // field the dropdown binds to reads as no selection.
                    teachingGroupListDTO.DTOlist.Insert(0, new TeachingGroupDTO() { GroupID = -1, GroupEnrolmentID = -1, GroupCode = "Select Related Group...", GroupTitle = "" });
                    relatedGroupsData = teachingGroupListDTO.DTOlist;
                }
            }


            // AllowGet is required: MVC refuses JSON answers to GET requests without it.
            return Json(relatedGroupsData, JsonRequestBehavior.AllowGet);
        }

        // -------------------------------------------------------------------------------------------------------------------------
        // Update the MarkbookStudent_ StudentFeedback Data
        // -------------------------------------------------------------------------------------------------------------------------
        [ValidateAntiForgeryToken(), HttpPost]
        public ActionResult MarkbookStudent_SaveFeedback_AjaxPost(string StudentRef, int SelectedGroupEnrolmentID, int EnrolmentElementID, int EnrolmentID, int ElementID, string feedback)
        {
            // Saves feedback text on one enrolment element. The anti-forgery attribute rejects
            // posts that lack a valid token. The response body is a single string: a success or
            // error message, or empty.
            string currentProcName = this.PathGet(_ClassName);

            // Context setup for the checks and session parameters below.
            HttpContext context = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, currentProcName, false);


            // Update access, used for the redirect URLs.
            OGWPermission.CallType callType = OGWPermission.CallType.Update;

            // Check valid user: staff, or a student saving on their own record...
            StudentDetsDTO studentLoginDetails = SecurityHelper.GetStudentLoginDetails(context);
            // Staff may save for any student. A student may save only when their login's
            // StudentRef exactly equals the posted StudentRef (ordinal, case-sensitive). Anyone
            // else gets the redirect URL as JSON.
            if (!SecurityHelper.CheckUserAndPermission(context, this, currentProcName, MarkbookStudentController._StaffPermission)
                && !(SecurityHelper.CheckUserAndPermission(context, this, currentProcName, MarkbookStudentController._StudentPermission)
                     && studentLoginDetails != null && studentLoginDetails.StudentRef == StudentRef))
                return Json(SecurityHelper.PermissionRedirectURL(this, MarkbookStudentController._StaffPermission, callType));

            // Check correct product Licence...
            if (!SecurityHelper.CheckLicenceProductOk(context, this, currentProcName, OGWPermission.Products.OneWeb_Plus, ""))
                return Json(SecurityHelper.LicenceRedirectURL(this, OGWPermission.Products.OneWeb_Plus, callType));

            BaseViewModel biModel = new BaseViewModel();
            // This is the value returned to the client. It stays empty for the validation failures
            // below, which set only biModel messages.
            string sSuccessMsg = "";
            // Trace text for a failed save. It stays empty for the other failures.
            string traceMsg = "";

            // Session parameters for the data manager.
            SessionParams dataMGTSessionParams = SessionHelper.GetSessionParams(context);
            // The manager used for the group lookup and the save.
            MarkBookMaintMGR dmMGR = new MarkBookMaintMGR(dataMGTSessionParams);

            // The saving user's ID is passed to the data layer with the feedback.
            int loginID = SecurityHelper.GetUserLoginDetails(context).UserId;

            // The year comes from the system cache and is used both for the group lookup and for
            // the save.
            string AcademicYear = SystemCache.GetSelectedYear();
            // The checks run in order, and the first missing value stops the save.
            if (string.IsNullOrEmpty(AcademicYear))
            {
                biModel.IsSuccess = false;
                biModel.ErrorMsg = biModel.FriendlyMsg = this._MissingAcademicYearMsg;
            }
            else if (string.IsNullOrEmpty(StudentRef))
            {
                biModel.IsSuccess = false;
                // A missing StudentRef stops the save, even for staff.
                biModel.ErrorMsg = biModel.FriendlyMsg = "StudentRef is missing";
            }
            else if (SelectedGroupEnrolmentID <= 0)
            {
                biModel.IsSuccess = false;
                // A zero or negative group enrolment ID stops the save.
                biModel.ErrorMsg = biModel.FriendlyMsg = "SelectedGroupEnrolmentID is missing";
            }
            else
            {
                // Works out the group from the student's own groups. For example, groups
                // [{GroupEnrolmentID 42, GroupID 7}] and SelectedGroupEnrolmentID 42 give 7. No
                // match, or a failed load, leaves -1.
                int selectedGroupID = -1;
                // Groups are loaded for the posted student in the cached year.
                TeachingGroupListDTO teachingGroupListDTO = dmMGR.LoadStudentGroupData(AcademicYear, StudentRef);
                if (teachingGroupListDTO.Success)
                {
                    foreach (TeachingGroupDTO teachingGroupInst in teachingGroupListDTO.DTOlist)
                    {
                        // The first group whose enrolment ID matches ends the search.
                        if (teachingGroupInst.GroupEnrolmentID == SelectedGroupEnrolmentID)
                        {
                            selectedGroupID = teachingGroupInst.GroupID;
                            break;
                        }
                    }

                }

                // The save happens only when the posted enrolment matched one of the student's
                // groups.
                if (selectedGroupID > 0)
                {
                    // Save the item fields ...
                    BaseDTO dmrecordSaved = dmMGR.SaveStudentFeedbackData(AcademicYear, loginID, selectedGroupID, EnrolmentElementID, EnrolmentID, ElementID, feedback);
                    if (dmrecordSaved.Success)
                    {
                        biModel.IsSuccess = true;
                        // This text is sent back to the client on success.
                        sSuccessMsg = "Student Feedback Updated";

                    }
                    else
                    {
                        biModel.IsSuccess = false;
                        // The friendly text goes to the client, while the technical ErrMsg goes
                        // only to the trace.
                        string sErrMsg = string.Format("Error: {0}", dmrecordSaved.FriendlyMsg);
                        traceMsg = string.Format("Error: {0}", dmrecordSaved.ErrMsg);

                        // On a failed save the error text replaces the success message as the
                        // response.
                        sSuccessMsg = sErrMsg;
                    }
                }
                else
                {
                    biModel.IsSuccess = false;
                    // No matching group: the response stays an empty string.
                    biModel.ErrorMsg = biModel.FriendlyMsg = "SelectedGroupID is missing";
                }

                // Both outcomes are traced as non-errors. After a validation failure the trace
                // text is empty.
                if (biModel.IsSuccess)
                {
                    TraceHelper.TraceNonError(context, currentProcName, "Success: " + sSuccessMsg);
                }
                else
                {
                    // Traces the save error text, which is empty for the unmatched-group case.
                    TraceHelper.TraceNonError(context, currentProcName, traceMsg);
                }
            }

            // Returns the message string with AllowGet, although the action accepts only POST.
            return Json(sSuccessMsg, JsonRequestBehavior.AllowGet);
        }
        #endregion

        #region Enrolment based Page Methods

        // -------------------------------------------------------------------------------------------------------------------------
        // LOAD MARKBOOK ENROLMENT DETAILS
        // -------------------------------------------------------------------------------------------------------------------------
        [HttpPost()]
        public ActionResult MarkbookStudent_LoadInyearMarkbookEnrolment_AjaxRead([DataSourceRequest] DataSourceRequest request, string mode, int enrolmentID, int groupID)
        {
            // Returns the in-year summary for one enrolment and group as plain JSON, not a grid
            // result. Unlike the other actions, failed permission or licence checks do not
            // redirect. They set an error on the model, and the JSON error object is returned.
            string currentProcName = this.PathGet(_ClassName);

            // Context setup for the checks below.
            HttpContext context = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, currentProcName);

            MarkbookInyearEnrolmentDTO markbookInyearEnrolmentModel = new MarkbookInyearEnrolmentDTO();
            // Starts as success, and each failing check turns it off. The checks do not stop
            // early, so a licence failure overwrites an earlier permission message.
            markbookInyearEnrolmentModel.Success = true;
            // Same case-insensitive mode switch as the partials.
            if (mode.ToUpper() == "STUDENTMODE")
            {
                // Check valid user with correct permission...
                if (!SecurityHelper.CheckUserAndPermission(context, this, currentProcName, MarkbookStudentController._StudentPermission))
                {
                    // A missing student permission becomes an error in the result, with no
                    // redirect.
                    markbookInyearEnrolmentModel.Success = false;
                    markbookInyearEnrolmentModel.ErrMsg = markbookInyearEnrolmentModel.FriendlyMsg = "Student permission is required";
                }
            }
            else
            {
                if (!SecurityHelper.CheckUserAndPermission(context, this, currentProcName, MarkbookStudentController._StaffPermission))
                {
                    // A missing staff permission is handled the same way.
                    markbookInyearEnrolmentModel.Success = false;
                    markbookInyearEnrolmentModel.ErrMsg = markbookInyearEnrolmentModel.FriendlyMsg = "Staff permission is required";
                }
            }

            // Check correct product Licence...
            OGWPermission.Products licencedProduct = OGWPermission.Products.OneWeb_Plus;
            string systemSettingsName = SystemSettingsHelper.SystemSettingName.WebPlusMarkbookDisplay.ToString();
            // This check runs even after a permission failure, so its message is the one reported
            // if both fail.
            if (!SecurityHelper.CheckLicenceProductOk(context, this, currentProcName, licencedProduct, systemSettingsName))
            {
                markbookInyearEnrolmentModel.Success = false;
                markbookInyearEnrolmentModel.ErrMsg = markbookInyearEnrolmentModel.FriendlyMsg = "You are not licensed for Markbook. Please contact your System Administrator";
            }

            // Data is loaded only when every check passed.
            if (markbookInyearEnrolmentModel.Success)
            {

                // Academic year from the system cache, used in the summary load.
                string AcademicYear = BrileDor.Cache.SystemCache.GetSelectedYear();
                string GDSConnectionString = this.GetConnectionString();
                int DataLoadTimeoutSeconds = ConfigHelper.GetDataLoadTimeoutSeconds();
                string sessionID = SessionHelper.GetSessionId(context);

                // Create a DataMgt instance - this will be used for all Data interface calls...
                SessionParams dataMGTSessionParams = SessionHelper.GetSessionParams(context);
                TeachingGroupsMGR dmTeachingGroupsMGR = new TeachingGroupsMGR(dataMGTSessionParams);
                MarkBookMaintMGR dmMGR = new MarkBookMaintMGR(dataMGTSessionParams);

                // IDs of zero or below are refused before the data call.
                if (enrolmentID <= 0)
                {
                    markbookInyearEnrolmentModel.Success = false;
                    markbookInyearEnrolmentModel.ErrMsg = "EnrolmentID is Missing";
                    markbookInyearEnrolmentModel.FriendlyMsg = "EnrolmentID is Missing";
                }
                else if (groupID <= 0)
                {
                    markbookInyearEnrolmentModel.Success = false;
                    markbookInyearEnrolmentModel.ErrMsg = "GroupID is Missing";
                    markbookInyearEnrolmentModel.FriendlyMsg = "GroupID is Missing";
                }
                else
                {
                    // The whole model is replaced by the data layer's result, so its Success and
                    // ErrMsg now decide the outcome.
                    markbookInyearEnrolmentModel = dmMGR.LoadInyearEnrolmentSummaryData(AcademicYear, enrolmentID, groupID);
                    if (markbookInyearEnrolmentModel.Success)
                    {
                        // On success FriendlyMsg is overwritten with a trace line naming the
                        // enrolment.
                        markbookInyearEnrolmentModel.FriendlyMsg = string.Format("Markbook Data for Enrolment={0}", enrolmentID);
                    }
                }
            }

            if (markbookInyearEnrolmentModel.Success)
            {
                // The FriendlyMsg set above is what gets traced.
                TraceHelper.TraceNonError(context, currentProcName, "Success: " + markbookInyearEnrolmentModel.FriendlyMsg);

                // On success the summary DTO is serialised whole.
                var result = Json(markbookInyearEnrolmentModel);
                // The length limit is lifted so large summaries still serialise.
                result.MaxJsonLength = int.MaxValue;

                return result;
            }

            // Failures are traced as errors.
            TraceHelper.TraceError(context, currentProcName, "Error: " + markbookInyearEnrolmentModel.ErrMsg, null);


            // On failure an anonymous object with keys Success, ErrorMsg and FriendlyMsg is sent
            // instead of the DTO, so clients test Success.
            var resultErr = Json(new { Success = false, ErrorMsg = markbookInyearEnrolmentModel.ErrMsg, FriendlyMsg = markbookInyearEnrolmentModel.FriendlyMsg });
            resultErr.MaxJsonLength = int.MaxValue;

            return resultErr;
        }

        // -------------------------------------------------------------------------------------------------------------------------
        // LOAD MARKBOOK LIVE ENROLMENT DETAILS
        // -------------------------------------------------------------------------------------------------------------------------
        [HttpPost()]
        public ActionResult MarkbookEnrolment_EnrolmentElements_AjaxRead([DataSourceRequest] DataSourceRequest request, int enrolmentID, int groupID, bool showUnmarkedChecked, bool showUnitChecked, bool showAssessmentChecked, bool showCriteriaChecked)
        {
            // Loads one enrolment's elements for a grid, filtered by the four checkboxes before
            // Kendo paging is applied.
            string currentProcName = this.PathGet(_ClassName);

            // Context setup for the licence check.
            HttpContext context = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, currentProcName);


            // Used only for the licence redirect URL.
            OGWPermission.CallType callType = OGWPermission.CallType.Read;

            // Check correct product Licence...
            if (!SecurityHelper.CheckLicenceProductOk(context, this, currentProcName, OGWPermission.Products.OneWeb_Plus
                , SystemSettingsHelper.SystemSettingName.WebPlusMarkbookDisplay.ToString()))
                return JavaScript(SecurityHelper.LicenceRedirectURL(this, OGWPermission.Products.OneWeb_Plus, callType));

            // Holds the outcome that picks between the grid result and the error result.
            BaseViewModel biModel = new BaseViewModel();
            // Collects the records that pass the checkbox filters.
            List<MarkbookStudentElementDTO> markbookMaintGroupElementsDTO = new List<MarkbookStudentElementDTO>();

            // Without a cached academic year, nothing is loaded and an error result is returned.
            if (string.IsNullOrEmpty(SystemCache.GetSelectedYear()))
            {
                biModel.IsSuccess = false;
                biModel.ErrorMsg = biModel.FriendlyMsg = this._MissingAcademicYearMsg;
            }
            else
            {
                SessionParams dataMGTSessionParams = SessionHelper.GetSessionParams(context);

                // Only the enrolment ID is checked here. groupID is passed on as sent.
                if (enrolmentID <= 0)
                {
                    biModel.IsSuccess = false;
                    biModel.ErrorMsg = "EnrolmentID is Missing";
                    biModel.FriendlyMsg = "EnrolmentID is Missing";
                }
                else
                {
                    // Create a DataMgt instance - this will be used for all Data interface calls...
                    MarkBookMaintMGR dmMGR = new MarkBookMaintMGR(dataMGTSessionParams);

                    // The load returns every element, and the filtering below happens in memory.
                    MarkbookStudentElementListDTO markbookMaintGroupElementListDTO = dmMGR.LoadInyearEnrolmentElementData(enrolmentID, groupID);
                    if (markbookMaintGroupElementListDTO.Success)
                    {
                        // Decides per record whether it passes the checkboxes.
                        bool includeRecord = false;
                        foreach (MarkbookStudentElementDTO markbookMaintGroupElementsDTOInst in markbookMaintGroupElementListDTO.DTOlist)
                        {
                            // Each record starts included, so element types other than unit,
                            // assessment and criteria pass the type filters.
                            includeRecord = true;
                            // Each of the three named types is kept only when its checkbox is on.
                            // The names are compared ignoring case.
                            if (markbookMaintGroupElementsDTOInst.ElementTypeName.ToUpper() == "UNIT")
                            {
                                if (showUnitChecked) includeRecord = true; else includeRecord = false;
                            }
                            else if (markbookMaintGroupElementsDTOInst.ElementTypeName.ToUpper() == "ASSESSMENT")
                            {
                                if (showAssessmentChecked) includeRecord = true; else includeRecord = false;
                            }
                            else if (markbookMaintGroupElementsDTOInst.ElementTypeName.ToUpper() == "CRITERIA")
                            {
                                if (showCriteriaChecked) includeRecord = true; else includeRecord = false;
                            }
                            // When unmarked elements are hidden, records without a DateMarked are
                            // dropped. For example, with showUnit off, showAssessment on and
                            // showUnmarked off, units go, unmarked assessments go, and marked
                            // assessments stay.
                            if (includeRecord && !showUnmarkedChecked)
                            {
                                if (!markbookMaintGroupElementsDTOInst.DateMarked.HasValue)
                                    includeRecord = false;

                            }
                            // Records that pass every filter go to the result list.
                            if (includeRecord)
                            {
                                markbookMaintGroupElementsDTO.Add(markbookMaintGroupElementsDTOInst);
                            }

                        }

                        biModel.IsSuccess = true;
                        // The count is taken after filtering and before paging.
                        biModel.SuccessMsg = string.Format("Loaded {0} GroupElement records", markbookMaintGroupElementsDTO.Count);
                    }
                    else
                    {
                        // The data layer's messages are passed through on failure.
                        biModel.IsSuccess = false;
                        biModel.ErrorMsg = markbookMaintGroupElementListDTO.ErrMsg;
                        biModel.FriendlyMsg = markbookMaintGroupElementListDTO.FriendlyMsg;
                    }
                }
            }

            if (biModel.IsSuccess)
            {
                TraceHelper.TraceNonError(context, currentProcName, "Success: " + biModel.SuccessMsg);
                // Kendo paging, sorting and filtering run on the already filtered list, so totals
                // reflect the checkboxes.
                var markbookMaintGroupElementsDataSourceResult = markbookMaintGroupElementsDTO.ToDataSourceResult(request);

                var result = Json(markbookMaintGroupElementsDataSourceResult);
                // The length limit is lifted for large element lists.
                result.MaxJsonLength = int.MaxValue;

                return result;
            }

            // Failures are traced as errors.
            TraceHelper.TraceError(context, currentProcName, "Error: " + biModel.ErrorMsg, null);

            // Same "KEY=value" error list as the group elements read, returned in the Errors
            // member.
            List<string> errors = new List<string>() { "ERRORTYPE=AJAXWARNING"
                                , "PROCNAME=" + currentProcName
                                , "FriendlyMsg=" + biModel.FriendlyMsg
                                , "ERRORMSG=" + biModel.ErrorMsg};
            var errorResults = new DataSourceResult { Errors = errors, };
            // POST action, so the default JSON behaviour applies.
            return Json(errorResults);
        }
        #endregion

    }
}
