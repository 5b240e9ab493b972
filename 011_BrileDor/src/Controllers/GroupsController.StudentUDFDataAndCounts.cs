/*
 * Two AJAX POST actions that return JSON to the groups pages, and both follow the same path: start
 * the session and check permission, then run a chain of checks guarded by one success flag, then
 * log the outcome and return either data or an error object. The first looks up one enrolment's
 * user-defined field values through StudentMGR and pairs them with the cached field setups for the
 * enrolment and student tables. The second counts a student list that an earlier request stored in
 * session, grouping it by completion status at three levels: all students, those with in-year
 * data, and those with final data. Both need an academic year already selected in SystemCache, and
 * the second also needs the logged-in user to have a staff ID.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Web;
using System.Web.Mvc;
using System.Web.UI;
using Microsoft.Owin.Security;
using System.Web.Hosting;
using Newtonsoft.Json;

using TC.DALHelpers;
using static TC.DALHelpers.MGRHelper;
using TC.DAL;
using TC.DAL.DataMGT;
using TC.DAL.DataMGT.DTO;
using TC.DAL.Utils;
using static TC.DAL.Utils.OGWPermission;


using Kendo.Mvc.UI;

using BrileDor.BL.Extensions; // for use for ContollerExtensions
using BrileDor.Cache;
using BrileDor.Helpers;
using BrileDor.Models;



namespace BrileDor.Controllers
{
    public partial class GroupsController : Controller
    {
        /// <summary>
        /// Returns the user-defined field setups for the enrolment and student tables that have a
        /// value for enrolment ID. Each setup carries its value in EnrolmentValue. Any failure
        /// returns a DataSourceResult whose Errors list holds KEY=value strings instead.
        /// </summary>
        [ValidateAntiForgeryToken]
        [HttpPost]
        public ActionResult LoadStudentUDFData_AjaxPost(string prodType, int ID)
        {
            string ProcName = this.PathGet(_ClassName);
            // The session must be initialised before the permission check and the session
            // parameters, because both read from the context returned here.
            HttpContext curContext = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, ProcName);
            if (!SecurityHelper.CheckUserAndPermission(curContext, this, ProcName, _NonePermission))
            {
                // The caller is an AJAX request, so a denied check answers with script that
                // redirects rather than with a view.
                return JavaScript(SecurityHelper.PermissionRedirectURL(this,
                                  _NonePermission, CallType.recall));
            }


            List<UserDefinedFieldDTO> UDFs = new List<UserDefinedFieldDTO>();

            UserDefinedFieldDTO result = new UserDefinedFieldDTO();

            this.GetConnectionString();

            result.Success = true;

            if (result.Success)
            {
                // Later steps depend on an academic year being selected, so a missing year ends
                // the request with a friendly message.
                if (string.IsNullOrEmpty(SystemCache.GetSelectedYear()))
                {
                    result.Success = false;
                    result.ErrMsg = result.FriendlyMsg = _MissingAcademicYearMsg;
                }
            }

            // An ID of zero or less is treated as missing. The else branch runs only when the year
            // check passed, so its message does not replace the year message.
            if (result.Success && ID > 0)
            {
                result.Success = true;
            } 
            else if (result.Success)
            {
                result.Success = false;
                result.FriendlyMsg = result.ErrMsg = _MissingIdMsg;
            }

            if (result.Success)
            {
                // The manager is given the short-timeout session parameters that were read from
                // the initialised context.
                SessionParams currParams = SessionHelper.GetSessionParams(curContext, MGRHelper.TimeoutTypes.Short);

                StudentMGR oMGR = new StudentMGR(currParams);
                Dictionary<string, string> dict = oMGR.LoadAllUDFForEnrolment(prodType, ID);
                
                if (dict.Count > 1)               // If it only has 1 record, then it is an Enrolment with no records
                {
                    // Only setups with a user-defined name on the ENROLMENT or STUDENT table are
                    // matched; the table name is compared without regard to case. Setups that find
                    // no matching key are left out, so the list can be shorter than the cache.
                    foreach (UserDefinedFieldDTO myUdfSetup in UserDefinedFieldsCache.GetUserDefinedFields())
                    {
                        if (!string.IsNullOrEmpty(myUdfSetup.UserDefinedName))
                        {
                            if ((myUdfSetup.TableName.ToUpper() == "ENROLMENT") || (myUdfSetup.TableName.ToUpper() == "STUDENT"))
                            {
                                // The lookup key joins table name and system name with no
                                // separator. For example, "Enrolment" and "UDF1" give
                                // "EnrolmentUDF1", which matches a dictionary key "ENROLMENTUDF1"
                                // because both sides are uppercased.
                                string key = myUdfSetup.TableName + myUdfSetup.SystemName;

                                foreach (KeyValuePair<string, string> kvp in dict)
                                {
                                    string myKey = kvp.Key;
                                    string myValue = kvp.Value;

                                    if (key.ToUpper() == myKey.ToUpper())
                                    {
                                        // The value and the success flag are written onto the
                                        // setup entry itself, and that entry is what gets
                                        // serialised.
                                        myUdfSetup.EnrolmentValue = myValue;
                                        myUdfSetup.Success = true;
                                        UDFs.Add(myUdfSetup);
                                        // Only the first key that matches, ignoring case, supplies
                                        // the value.
                                        break;
                                    }
                                }
                            }
                        }
                    }
                }
                else
                {
                    // An empty dictionary also lands here, so it is reported as a load error just
                    // as a single-entry dictionary is.
                    result.Success = false;
                    result.ErrMsg = result.FriendlyMsg = "Error loading Enrolment UDFs";
                    UDFs.Add(result);
                }
            }
            
            // NOTE: Successful return or error 
            if (result.Success)
            {
                TraceHelper.TraceNonError(curContext, ProcName, "Success: Enrolment UDFs Loaded"); //careful when logging - do not exceed 500 chars total
                return Json(UDFs, JsonRequestBehavior.AllowGet);
            }
            else
            {
                TraceHelper.TraceNonError(curContext, ProcName, "Error: " + result.ErrMsg);   //careful when logging - do not exceed 500 chars total
                // Each message is a KEY=value string that the page's AJAX error handling can
                // split.
                List<string> messages = new List<string> { "ERRORTYPE=AJAX", "PROCNAME=" + ProcName, "FriendlyMsg=" + result.FriendlyMsg, "ERRORMSG=" + result.ErrMsg };

                DataSourceResult a = new DataSourceResult();
                a.Errors = messages;
                // The error payload uses DenyGet while the success payload uses AllowGet. Both are
                // answers to a POST.
                return Json(a, JsonRequestBehavior.DenyGet);
            }
        }

        /// <summary>
        /// Totals the students in the session list held for the value-added view or the progress
        /// view. Each completion status gets an all-students count, an in-year count and a final
        /// count, along with no-data counts. The result comes back as an InYearCountsViewModel, or
        /// as a base model carrying the error.
        /// </summary>
        [ValidateAntiForgeryToken]
        [HttpPost]
        public ActionResult LoadStudentCounts_AjaxPost(string VAorEM)
        {
            string ProcName = this.PathGet(_ClassName);
            HttpContext curContext = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, ProcName);
            if (!SecurityHelper.CheckUserAndPermission(curContext, this, ProcName, _StaffPermission))
            {
                return JavaScript(SecurityHelper.PermissionRedirectURL(this,
                                  _StaffPermission, CallType.recall));
            }


            BaseViewModel result = new BaseViewModel();

            InYearCountsViewModel returnObject = new InYearCountsViewModel();

            // VAorEM is echoed back so the page can tell which view the counts belong to.
            returnObject.VAorEM = VAorEM;
            
            this.GetConnectionString();

            result.IsSuccess = true;

            // NOTE: require Academic year selected
            if (result.IsSuccess)
            {
                if (string.IsNullOrEmpty(SystemCache.GetSelectedYear()))
                {
                    result.IsSuccess = false;
                    result.ErrorMsg = result.FriendlyMsg = _MissingAcademicYearMsg;
                }
            }

            string mystaffId = "";
            if (result.IsSuccess)
            {
                // A staff ID is required. An empty one stops the request before any session data
                // is read.
                UserDetsDTO userLogin = SecurityHelper.GetUserLoginDetails(curContext);
                mystaffId = userLogin.StaffID;
                if (string.IsNullOrEmpty(mystaffId))
                {
                    result.IsSuccess = false;
                    result.FriendlyMsg = result.ErrorMsg = _MissingStaffIdMsg;
                }
                else
                {
                    int UserId = Convert.ToInt32(mystaffId);
                }
            }



            if (result.IsSuccess)
            {
                SessionParams currParams = SessionHelper.GetSessionParams(curContext, MGRHelper.TimeoutTypes.Short);

                LearningAimMGR oMGR = new LearningAimMGR(currParams);
                string keyName = "";
                // Only the exact string "VA" chooses the value-added key and fields. Any other
                // value, null included, uses the progress key and fields.
                if (VAorEM == "VA")
                {
                    keyName = _SessionKeyStudentBeingEditedVA;
                } 
                else
                {
                    keyName = _SessionKeyStudentBeingEditedEM;
                }
                Object pageSessionListObject = curContext.Session[keyName];

                // The list must already have been stored in session by the page that edits the
                // students. If it is absent, an error is returned rather than zero counts.
                if (pageSessionListObject != null)
                {
                    StudentListDTO StudentList = (StudentListDTO)pageSessionListObject;
                    // Tot counts every student by status. IY counts only students with an in-year
                    // value. F counts only students with both an in-year and a final value.
                    int StudentContinuingCountTot = 0;
                    int StudentCompletedCountTot = 0;
                    int StudentWithdrawnCountTot = 0;
                    int StudentTempWithdrawnCountTot = 0;
                    int StudentTransferredCountTot = 0;

                    int StudentContinuingCountIY = 0;
                    int StudentCompletedCountIY = 0;
                    int StudentWithdrawnCountIY = 0;
                    int StudentTempWithdrawnCountIY = 0;
                    int StudentTransferredCountIY = 0;
                    int StudentNoDataCountIY = 0;

                    int StudentContinuingCountF = 0;
                    int StudentCompletedCountF = 0;
                    int StudentWithdrawnCountF = 0;
                    int StudentTempWithdrawnCountF = 0;
                    int StudentTransferredCountF = 0;
                    int StudentNoDataCountF = 0;
                    

                    foreach (StudentDTO dtoItem in StudentList.DTOlist)
                    {
                        string valueType = "";
                        string myValue = "";
                        // The description is trimmed and uppercased, so matching ignores case and
                        // outer spaces. The order of tests matters: "COMPLETE" and "TRANSFER"
                        // match by substring, so "COMPLETED" or "TRANSFERRED OUT" count, while a
                        // status that passes none of the tests is not counted in any status
                        // bucket.
                        string sType = dtoItem.CompletionDescription.ToUpper().Trim();

                        if (sType == "CONTINUING") { StudentContinuingCountTot += 1; }
                        else if (sType.Contains("COMPLETE")) { StudentCompletedCountTot += 1; }
                        else if (sType == "WITHDRAWN") { StudentWithdrawnCountTot += 1; }
                        else if (sType == "TEMP WITHDRAWN") { StudentTempWithdrawnCountTot += 1; }
                        else if (sType.Contains("TRANSFER")) { StudentTransferredCountTot += 1; }

                        // In value-added mode the in-year and final value-added fields are used.
                        // Otherwise the most recent in-year progress and the capped progress are
                        // used.
                        if (VAorEM == "VA")
                        {
                            valueType = dtoItem.InYearValueAdded;
                            myValue = dtoItem.FinalValueAdded;
                        }
                        else
                        {
                            valueType = dtoItem.IYProgressMostRecent;
                            myValue = dtoItem.CappedProgress;
                        }

                        // A student without an in-year value counts as no-data in both IY and F,
                        // and the final value is not looked at.
                        if (valueType == "")
                        {
                            StudentNoDataCountIY += 1;
                            StudentNoDataCountF += 1;
                        }
                        else
                        {

                            if (sType == "CONTINUING") { StudentContinuingCountIY += 1; }
                            else if (sType.Contains("COMPLETE")) { StudentCompletedCountIY += 1; }
                            else if (sType == "WITHDRAWN") { StudentWithdrawnCountIY += 1; }
                            else if (sType == "TEMP WITHDRAWN") { StudentTempWithdrawnCountIY += 1; }
                            else if (sType.Contains("TRANSFER")) { StudentTransferredCountIY += 1; }



                            // With an in-year value but an empty final value, only the final
                            // no-data count rises. For example, a "Completed" student with in-year
                            // "A" and no final value adds one each to CompletedTot, CompletedIY
                            // and NoDataF.
                            if (myValue == "")
                            {
                                StudentNoDataCountF += 1;
                            }
                            else
                            {
                                if (sType == "CONTINUING") { StudentContinuingCountF += 1; }
                                else if (sType.Contains("COMPLETE")) { StudentCompletedCountF += 1; }
                                else if (sType == "WITHDRAWN") { StudentWithdrawnCountF += 1; }
                                else if (sType == "TEMP WITHDRAWN") { StudentTempWithdrawnCountF += 1; }
                                else if (sType.Contains("TRANSFER")) { StudentTransferredCountF += 1; }
                            }
                        }
                     

                    }

                    // NoData has no Tot counterpart, since the totals ignore whether any values
                    // exist.
                    returnObject.StudentContinuingCountTot = StudentContinuingCountTot;
                    returnObject.StudentCompletedCountTot = StudentCompletedCountTot;
                    returnObject.StudentWithdrawnCountTot = StudentWithdrawnCountTot;
                    returnObject.StudentTempWithdrawnCountTot = StudentTempWithdrawnCountTot;
                    returnObject.StudentTransferredCountTot = StudentTransferredCountTot;
                    returnObject.StudentContinuingCountIY = StudentContinuingCountIY;
                    returnObject.StudentCompletedCountIY = StudentCompletedCountIY;
                    returnObject.StudentWithdrawnCountIY = StudentWithdrawnCountIY;
                    returnObject.StudentTempWithdrawnCountIY = StudentTempWithdrawnCountIY;
                    returnObject.StudentTransferredCountIY = StudentTransferredCountIY;
                    returnObject.StudentNoDataCountIY = StudentNoDataCountIY;
                    returnObject.StudentContinuingCountF = StudentContinuingCountF;
                    returnObject.StudentCompletedCountF = StudentCompletedCountF;
                    returnObject.StudentWithdrawnCountF = StudentWithdrawnCountF;
                    returnObject.StudentTempWithdrawnCountF = StudentTempWithdrawnCountF;
                    returnObject.StudentTransferredCountF = StudentTransferredCountF;
                    returnObject.StudentNoDataCountF = StudentNoDataCountF;
                    


                    // The flag and message are set on both objects, because the return branch
                    // reads result while the client receives returnObject.
                    returnObject.IsSuccess = result.IsSuccess = true;
                    returnObject.SuccessMsg = result.SuccessMsg = "Student Counts Loaded (" + VAorEM + ")";
                }
                else
                {
                    // The same message goes into both objects, so whichever one is serialised
                    // carries it.
                    string mymsg = "Students Data is Missing in LoadStudentCounts (" + VAorEM + ")";
                    returnObject.IsSuccess = result.IsSuccess = false;
                    returnObject.ErrorMsg = returnObject.FriendlyMsg = mymsg;
                    result.ErrorMsg = result.FriendlyMsg = mymsg;

                }
            }
            // NOTE: Successful return or error 
            if (result.IsSuccess)
            {
                TraceHelper.TraceNonError(curContext, ProcName,
                     "Success: " + result.SuccessMsg); //careful when logging - do not exceed 500 chars total
                // On success only the counts model is sent. On failure the base model is sent
                // below, holding the messages set during the checks.
                return Json(returnObject, JsonRequestBehavior.AllowGet);
            }

            TraceHelper.TraceNonError(curContext, ProcName,
                 "Error: " + result.ErrorMsg);   //careful when logging - do not exceed 500 chars total

            return Json(result, JsonRequestBehavior.AllowGet);  // Return Base Model - DataSourceResult Models probably don't work

        }

    }
}
