/*
 * Serves the AJAX read, create, update and delete calls of a Kendo grid that maintains skills
 * answers. Each call passes an anti-forgery check, session setup and a check for permission U
 * before doing any work. Grid rows carry SkillsAnswerTypeID as a combined dropdown string:
 * FormatDDIDString builds it on read, and ExtractDDId turns it back into an ID on write, while
 * SkillsAnswerMgr does the database work. Create and update turn a unique key violation into a
 * duplicate message and write one audit row per entry in the row's Changes list. Delete writes a
 * single audit row and returns a BaseViewModel instead of a DataSourceResult.
 */
using Kendo.Mvc.Extensions;
using Kendo.Mvc.UI;
using BrileDor.BL.Extensions;
using BrileDor.Helpers;
using BrileDor.Models;
using System;
using System.Collections.Generic;
using System.Data.SqlClient;
using System.Linq;
using System.Web;
using System.Web.Mvc;
using TC.DAL.DataMGT;
using TC.DAL.DataMGT.DTO;
using TC.DAL.Utils;

namespace BrileDor.Controllers
{
    public class SkillsAnswersController : Controller
    {
        /// <summary>
        /// Added as a model error when the SkillsAnswer unique key is violated on create or update;
        /// update also adds it for any non-SQL exception.
        /// </summary>
        private const String DuplicateAnswerTypeDescMsg = "'Response Options' & 'Description' already exist please select another";
        /// <summary>
        /// Computed once, from the stack frame of the static initializer, giving this class's full
        /// name shortened by ShortenFullNamespace. Each action passes it to PathGet to build the
        /// name used for session setup, security and tracing.
        /// </summary>
        private static String _ClassName = new System.Diagnostics.StackFrame().GetMethod().DeclaringType.FullName.ShortenFullNamespace();

        [ValidateAntiForgeryToken]
        [HttpPost]
        public ActionResult SkillsAnswers_Read([DataSourceRequest] DataSourceRequest request)
        {
            String ThisMethodName = this.PathGet(_ClassName);

            HttpContext Context = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, ThisMethodName, true);

            // Read gets session params through the single-argument overload, while the write
            // actions pass TimeoutTypes.None.
            SkillsAnswerMgr skillsAnswerManager = new SkillsAnswerMgr(SessionHelper.GetSessionParams(Context));

            //Check Security
            if (!SecurityHelper.CheckUserAndPermission(Context, this, ThisMethodName, TC.DAL.Utils.OGWPermission.Permission.U))
            {
                // A denied request gets JavaScript from PermissionRedirectURL for the Ajax call
                // type instead of JSON; all four actions check the same U permission.
                return JavaScript(SecurityHelper.PermissionRedirectURL(this, TC.DAL.Utils.OGWPermission.Permission.U, TC.DAL.Utils.OGWPermission.CallType.Ajax));
            }

            SkillsAnswerMaintListDTO skillsListDTO = skillsAnswerManager.GetAll();

            if (skillsListDTO.Success)
            {
                // FormatDDIDString packs the type ID and its description into the one string the
                // grid's dropdown column binds to; the write actions reverse it with ExtractDDId.
                IEnumerable<SkillsAnswersViewModel> SkillsAnswersViewModelList = skillsListDTO.SkillsAnswerList.Select(x => new SkillsAnswersViewModel
                {
                    ID = x.ID,
                    SkillsAnswerTypeID = DropdownGridHelper.FormatDDIDString(x.SkillsAnswerTypeID, x.SkillsAnswerTypeDesc),
                    SkillsAnswerDesc = x.SkillsAnswerDesc,
                    Value = x.Value,
                    SkillsAnswerOrderBy = x.SkillsAnswerOrderBy,
                    SkillsAnswerIsObsolete = x.SkillsAnswerIsObsolete,
                    InUse = x.InUse

                }).ToList();

                TraceHelper.TraceNonError(Context, ThisMethodName, "Success: Success");

                // ToDataSourceResult applies the grid's paging, sorting and filtering from request
                // to this in-memory list, so GetAll loads every answer and Kendo trims it to the
                // requested page.
                return Json(SkillsAnswersViewModelList.ToDataSourceResult(request));
            }
            else
            {
                BaseViewModel NewModel = new BaseViewModel();

                TraceHelper.TraceNonError(Context, ThisMethodName, "Error: " + NewModel.ErrorMsg);

                // Instead of rows, the grid receives Errors as KEY=value strings naming the error
                // type, the procedure and both messages.
                List<String> ErrList = new List<String> { "ERRORTYPE=AJAX",
                "PROCNAME=" + ThisMethodName,
                "FriendlyMsg=" + NewModel.FriendlyMsg,
                "ERRORMSG=" + NewModel.ErrorMsg };

                DataSourceResult result = new DataSourceResult
                {
                    Errors = ErrList
                };

                return Json(result);
            }
        }

        [ValidateAntiForgeryToken]
        [HttpPost]
        public ActionResult SkillsAnswers_Update([DataSourceRequest] DataSourceRequest request, SkillsAnswersViewModel skillsAnswer)
        {
            String ThisMethodName = this.PathGet(_ClassName);

            HttpContext Context = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, ThisMethodName, true);

            //Check Security
            if (!SecurityHelper.CheckUserAndPermission(Context, this, ThisMethodName, TC.DAL.Utils.OGWPermission.Permission.U))
            {
                return JavaScript(SecurityHelper.PermissionRedirectURL(this, TC.DAL.Utils.OGWPermission.Permission.U, TC.DAL.Utils.OGWPermission.CallType.Ajax));
            }

            TC.DALHelpers.MGRHelper.SessionParams sessionParams = SessionHelper.GetSessionParams(Context, TC.DALHelpers.MGRHelper.TimeoutTypes.None);

            // If binding or validation fails, nothing is saved and the posted row comes back with
            // its ModelState errors.
            if (ModelState.IsValid)
            {
                SkillsAnswerMgr skillsAnswerManager = new SkillsAnswerMgr(sessionParams);
                // The row is copied field by field into the DTO, with the dropdown string reduced
                // to its numeric type ID by ExtractDDId.
                SkillsAnswerMaintDTO skillsAnswerVM = new SkillsAnswerMaintDTO
                {
                    SkillsAnswerDesc = skillsAnswer.SkillsAnswerDesc,
                    ID = skillsAnswer.ID,
                    SkillsAnswerIsObsolete = skillsAnswer.SkillsAnswerIsObsolete,
                    SkillsAnswerOrderBy = skillsAnswer.SkillsAnswerOrderBy,
                    SkillsAnswerTypeID = DropdownGridHelper.ExtractDDId(skillsAnswer.SkillsAnswerTypeID),
                    Value = skillsAnswer.Value
                };

                // updated stays false on any exception, so every failure other than the early
                // duplicate return reaches the server error message below.
                bool updated = false;
                // attempt updating skills answer
                try
                {
                    updated = skillsAnswerManager.UpdateSkillsAnswer(skillsAnswerVM);
                }
                catch (SqlException ex)
                {

                    // The duplicate is recognised by matching the SQL Server message text against
                    // the constraint name prefix, so it depends on that wording. Other SQL errors
                    // fall through with updated still false.
                    if (ex.Message.Contains(@"Violation of UNIQUE KEY constraint 'UQ_SkillsAnswer"))
                    {
                        ModelState.AddModelError("", DuplicateAnswerTypeDescMsg);
                        // Returning here sends back the unchanged row with only the duplicate
                        // message, without the generic failure text added below.
                        return Json(
                           (new List<SkillsAnswersViewModel> { skillsAnswer }).ToDataSourceResult(request, ModelState));

                    }
                }
                catch (Exception)
                {
                    // A non-SQL exception also records the duplicate message; because updated is
                    // false, the server error message is then added after it.
                    ModelState.AddModelError("", DuplicateAnswerTypeDescMsg);

                }

                // stop here if updating was not successfull
                if (!updated)
                {

                    ModelState.AddModelError("", "Update operation failed due to server error");
                }
                else
                {
                    //Audit the changes

                    var AuditTrailManager = new AuditTrailMGR(sessionParams);
                    var userDetails = SecurityHelper.GetUserLoginDetails(Context);

                    // One audit row is written per entry in the posted Changes list, holding that
                    // column's old and new values; an empty list writes no audit.
                    foreach (var change in skillsAnswer.Changes)
                    {
                        try
                        {
                            var auditRequest = new AuditTrailInputDTO(skillsAnswer.ID, change.ColumnChanged, "SkillsAnswer", AuditTrailMGR.AuditChange.Update, "", userDetails.UserName, null, change.NewValue, null, change.OldValue);

                            // A false result stops auditing the remaining changes but still
                            // returns the row, with one error added.
                            if (!AuditTrailManager.InsertAuditTrail(auditRequest))
                            {
                                ModelState.AddModelError("", "Error writing audit");
                                break;
                            }
                        }
                        catch (Exception)
                        {
                            // The update is already saved at this point, so an exception while
                            // auditing returns at once with a message saying so.
                            ModelState.AddModelError("", "Row was written but there was an error writing the audit");
                            return Json(
                              (new List<SkillsAnswersViewModel> { skillsAnswer }).ToDataSourceResult(request, ModelState)
                         );
                        }
                    }
                    // update successful
                }

            }

            // Every update path that did not return earlier ends here, sending back the posted row
            // and any ModelState errors as a single-item DataSourceResult.
            return Json(
            (new List<SkillsAnswersViewModel> { skillsAnswer }).ToDataSourceResult(request, ModelState)
         );
        }

        [ValidateAntiForgeryToken]
        [HttpPost]
        public ActionResult SkillsAnswers_Create([DataSourceRequest] DataSourceRequest request, SkillsAnswersViewModel skillsAnswer)
        {
            String ThisMethodName = this.PathGet(_ClassName);

            HttpContext Context = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, ThisMethodName, true);

            //Check Security
            if (!SecurityHelper.CheckUserAndPermission(Context, this, ThisMethodName, TC.DAL.Utils.OGWPermission.Permission.U))
            {
                return JavaScript(SecurityHelper.PermissionRedirectURL(this, TC.DAL.Utils.OGWPermission.Permission.U, TC.DAL.Utils.OGWPermission.CallType.Ajax));
            }
            TC.DALHelpers.MGRHelper.SessionParams sessionParams = SessionHelper.GetSessionParams(Context, TC.DALHelpers.MGRHelper.TimeoutTypes.None);

            if (ModelState.IsValid)
            {
                SkillsAnswerMgr skillsAnswerManager = new SkillsAnswerMgr(sessionParams);
                // Same mapping as in update; the posted ID is ignored in the result because it is
                // replaced by the key the insert returns.
                SkillsAnswerMaintDTO skillsAnswerVM = new SkillsAnswerMaintDTO
                {
                    SkillsAnswerDesc = skillsAnswer.SkillsAnswerDesc,
                    ID = skillsAnswer.ID,
                    SkillsAnswerIsObsolete = skillsAnswer.SkillsAnswerIsObsolete,
                    SkillsAnswerOrderBy = skillsAnswer.SkillsAnswerOrderBy,
                    SkillsAnswerTypeID = DropdownGridHelper.ExtractDDId(skillsAnswer.SkillsAnswerTypeID),
                    Value = skillsAnswer.Value
                };

                // -1 marks failure: any exception, or a returned ID below 1, leads to the server
                // error message below.
                int insertSkillsAnswerID = -1;

                // attempt add skills answer
                try
                {
                    insertSkillsAnswerID = skillsAnswerManager.AddSkillsAnswer(skillsAnswerVM);
                }
                catch (SqlException ex)
                {

                    // Same duplicate detection as in update. Any other SQL error gets a database
                    // error message now and the server error message after the check below.
                    if (ex.Message.Contains(@"Violation of UNIQUE KEY constraint 'UQ_SkillsAnswer"))
                    {
                        ModelState.AddModelError("", DuplicateAnswerTypeDescMsg);

                        return Json(
                            (new List<SkillsAnswersViewModel> { skillsAnswer }).ToDataSourceResult(request, ModelState)
                        );
                    }
                    else
                    {
                        ModelState.AddModelError("", "Unexpected database error");
                    }

                }
                catch (Exception)
                {

                }

                // stop here if update was not successfull
                if (insertSkillsAnswerID < 1)
                {

                    // For example, a SqlException for some other constraint leaves
                    // insertSkillsAnswerID at -1, so the row carries both 'Unexpected database
                    // error' and this message.
                    ModelState.AddModelError("", "Update operation failed due to server error");
                }
                else
                {
                    // Everything has been successful

                    skillsAnswer.ID = insertSkillsAnswerID;

                    //Audit the changes
                    foreach (var change in skillsAnswer.Changes)
                    {
                        // The new ID, copied onto the row just above, is what the grid receives as
                        // the record's key and what each Insert audit row records. User details
                        // and the audit manager are fetched again for every change, where update
                        // fetches them once before its loop.
                        try
                        {
                            var userDetails = SecurityHelper.GetUserLoginDetails(Context);
                            var AuditTrailManager = new AuditTrailMGR(sessionParams);
                            var auditRequest = new AuditTrailInputDTO(skillsAnswer.ID, change.ColumnChanged, "SkillsAnswer", AuditTrailMGR.AuditChange.Insert, "", userDetails.UserName, null, change.NewValue, null, change.OldValue);

                            if (!AuditTrailManager.InsertAuditTrail(auditRequest))
                            {
                                ModelState.AddModelError("", "Error writing audit");
                                break;
                            }
                        }
                        catch (Exception)
                        {
                            ModelState.AddModelError("", "Row was written but there was an error writing the audit");
                            return Json(
                            (new List<SkillsAnswersViewModel> { skillsAnswer }).ToDataSourceResult(request, ModelState)
                         );
                        }
                    }
                }

            }

            // On success, the returned row carries the new ID; otherwise it carries the errors
            // gathered above.
            return Json(
            (new List<SkillsAnswersViewModel> { skillsAnswer }).ToDataSourceResult(request, ModelState)
         );
        }

        [ValidateAntiForgeryToken]
        [HttpPost]
        public ActionResult SkillsAnswers_Delete(int id)
        {
            // baseViewModel is the whole response, and a FriendlyMsg that is already set marks
            // that a specific reason for failure was found.
            BaseViewModel baseViewModel = new BaseViewModel();

            String ThisMethodName = this.PathGet(_ClassName);

            HttpContext Context = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, ThisMethodName, true);

            bool deleted = false;

            //Check Security
            if (!SecurityHelper.CheckUserAndPermission(Context, this, ThisMethodName, TC.DAL.Utils.OGWPermission.Permission.U))
            {
                return JavaScript(SecurityHelper.PermissionRedirectURL(this, TC.DAL.Utils.OGWPermission.Permission.U, TC.DAL.Utils.OGWPermission.CallType.Ajax));
            }

            TC.DALHelpers.MGRHelper.SessionParams sessionParams = SessionHelper.GetSessionParams(Context, TC.DALHelpers.MGRHelper.TimeoutTypes.None);

            try
            {
                SkillsAnswerMgr skillsAnswerManager = new SkillsAnswerMgr(sessionParams);
                deleted = skillsAnswerManager.DeleteSkillsAnswer(id);

            }
            catch (SqlException ex)
            {

                // A violation of this foreign key means student answers still reference the row,
                // so a specific message is kept. Any other exception leaves FriendlyMsg null and
                // deleted false.
                if (ex.Message.Contains(@"FK_SkillsCourseStudentAnswer_SkillsAnswer"))
                {
                    baseViewModel.FriendlyMsg = "This answer is being used so cannot be deleted";
                }
            }
            catch (Exception)
            {

            }

            if (!deleted)
            {
                baseViewModel.IsSuccess = false;
                // Only fills in the generic message when no specific reason was recorded above.
                if (baseViewModel.FriendlyMsg == null)
                {
                    baseViewModel.FriendlyMsg = "Error: Skills answer has not been deleted";
                }
            }
            else
            {

                baseViewModel.IsSuccess = true;
                baseViewModel.SuccessMsg = "Answer Deleted";

                var userDetails = SecurityHelper.GetUserLoginDetails(Context);
                var AuditTrailManager = new AuditTrailMGR(sessionParams);
                // The delete writes a single audit row with an empty column name and no old or new
                // values; the description carries the ID, for example "Deleted ID 42".
                var auditRequest = new AuditTrailInputDTO(id, "", "SkillsAnswer", AuditTrailMGR.AuditChange.Delete, $"Deleted ID {id}", userDetails.UserName, null, null, null,null);

                if (!AuditTrailManager.InsertAuditTrail(auditRequest))
                {
                    ModelState.AddModelError("", "Error writing audit");

                }
            }

            // JSON is returned on both success and failure, so the client reads IsSuccess and the
            // messages rather than an HTTP status.
            return Json(baseViewModel);
        }
    }
}
