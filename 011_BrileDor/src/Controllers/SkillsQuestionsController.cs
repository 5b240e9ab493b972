/*
 * Serves the skills-question maintenance grid with read, update, create and delete actions, each a
 * POST that needs an anti-forgery token. Every action runs the same steps: build a path from the
 * class name, initialise the session context, check Update permission, and answer with a
 * JavaScript redirect if that check fails. The data work goes through SkillsQuestionMaintMgr. SQL
 * exceptions are matched by constraint name and turned into user messages, and each successful
 * write adds audit-trail rows. Read returns a Kendo DataSourceResult, update and create echo the
 * submitted row with any ModelState errors, and delete returns a BaseViewModel as JSON.
 */
using Kendo.Mvc.Extensions;
using Kendo.Mvc.UI;
using BrileDor.BL.Extensions;
using BrileDor.Helpers;
using BrileDor.Models;
using System;
using System.Collections.Generic;
using System.Data.SqlClient;
using System.Diagnostics;
using System.Linq;
using System.Web;
using System.Web.Mvc;
using TC.DAL.DataMGT;
using TC.DAL.DataMGT.DTO;
using TC.DAL.Utils;
using static TC.DAL.Utils.OGWPermission;
using static TC.DAL.DataMGT.AuditTrailMGR;
using static TC.DALHelpers.MGRHelper;

namespace BrileDor.Controllers
{
    public class SkillsQuestionsController : Controller
    {
        /// <summary>
        /// Computed once when the type is initialised: a new StackFrame here reports the method
        /// running the static field initialiser, whose declaring type is this controller.
        /// ShortenFullNamespace then trims that name, and PathGet uses the result to build each
        /// action's path for tracing and permission checks.
        /// </summary>
        private static string _ClassName = (new StackFrame()).GetMethod().DeclaringType.FullName.ShortenFullNamespace();
        /// <summary>
        /// Shared by update and create. Both add it when the database rejects a duplicate through a
        /// unique constraint whose name starts with UQ_ and is checked in the exception text.
        /// </summary>
        const string DuplicateAnswerTypeDescMsg = "'Response Category' & 'Question Description' already exist please select another";

        #region Skills Skill Questions
        /// <summary>
        /// Gets the data for the skills skill questions grid
        /// </summary>
        /// <param name="request"></param>
        /// <returns></returns>
        [ValidateAntiForgeryToken()]
        [HttpPost()]
        public ActionResult SkillsQuestions_Read([DataSourceRequest] DataSourceRequest request)
        {
            var path = this.PathGet(_ClassName);
            HttpContext ctx = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, path, true);
            // Reading the grid needs Update permission too, not a read-level one. On failure the
            // client receives a script that redirects, not grid JSON.
            if (!SecurityHelper.CheckUserAndPermission(ctx, this, path, Permission.Update)) return JavaScript(SecurityHelper.PermissionRedirectURL(this, Permission.Update));

            SkillsQuestionMaintMgr MGR = new SkillsQuestionMaintMgr(SessionHelper.GetSessionParams(ctx, TimeoutTypes.ManualDatabase));
            SkillsQuestionMaintListDTO list;
            try
            {
                list = MGR.GetAll();
            }
            catch (Exception ex)
            {
                // The exception is traced, and a DTO holding only error text replaces the list, so
                // the check below still has an object to inspect.
                TraceHelper.TraceError(ctx, path, "Error: " + ex.Message, ex);
                list = new SkillsQuestionMaintListDTO { ErrMsg = "Server Error", FriendlyMsg = "Server Error" };
            }

            if (list.Success)
            {
                // The answer type id and its description are packed into one dropdown string by
                // FormatDDIDString. Update and create unpack it again with ExtractDDId before
                // saving.
                List<SkillsQuestionsMaintViewModel> modelData = list.SkillsQuestionList.Select(x => new SkillsQuestionsMaintViewModel
                {
                    ID = x.ID,
                    SkillsAnswerTypeID = BrileDor.Helpers.DropdownGridHelper.FormatDDIDString(x.SkillsAnswerTypeID, x.SkillsAnswerTypeDesc),
                    SkillsQuestionDesc = x.SkillsQuestionDesc,
                    SkillsQuestionOrderBy = x.SkillsQuestionOrderBy,
                    SkillsQuestionIsObsolete = x.SkillsQuestionIsObsolete,
                    InUse = x.InUse
                }).ToList();

                TraceHelper.TraceNonError(ctx, path, "Success: Success");
                // ToDataSourceResult applies the grid's paging, sorting and filtering from the
                // request to the list already loaded in memory.
                return Json(modelData.ToDataSourceResult(request));
            }

            // Errors reach the grid as two prefixed strings, FriendlyMsg= and ERRORMSG=, in the
            // result's Errors collection. Their text comes from a new BaseViewModel.
            BaseViewModel bmvm = new BaseViewModel();
            List<string> errs = new List<string>();
            errs.Add("FriendlyMsg=" + bmvm.FriendlyMsg);
            errs.Add("ERRORMSG=" + bmvm.ErrorMsg);
            DataSourceResult results = new DataSourceResult { Errors = errs };
          
            return Json(results);
        }

        /// <summary>
        /// Updates an existing skills skill question
        /// </summary>
        /// <param name="request"></param>
        /// <param name="skillsQuestion"></param>
        /// <returns></returns>
        [ValidateAntiForgeryToken()]
        [HttpPost()]
        public ActionResult SkillsQuestions_Update([DataSourceRequest] DataSourceRequest request, SkillsQuestionsMaintViewModel skillsQuestion)
        {
            var path = this.PathGet(_ClassName);
            HttpContext ctx = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, path, true);
            // Session parameters are read once and reused for the question manager and for every
            // audit-trail manager created below.
            SessionParams _sessionParams = SessionHelper.GetSessionParams(ctx, TimeoutTypes.ManualDatabase);
            if (!SecurityHelper.CheckUserAndPermission(ctx, this, path, Permission.Update)) return JavaScript(SecurityHelper.PermissionRedirectURL(this, Permission.Update));

            // If model binding or validation failed, nothing is saved, and the row is echoed back
            // with the binding errors already in ModelState.
            if (ModelState.IsValid)
            {
                SkillsQuestionMaintMgr MGR = new SkillsQuestionMaintMgr(_sessionParams);
                SkillsQuestionMaintDTO dto = new SkillsQuestionMaintDTO
                {
                    ID = skillsQuestion.ID,
                    SkillsQuestionDesc = skillsQuestion.SkillsQuestionDesc,
                    SkillsQuestionIsObsolete = skillsQuestion.SkillsQuestionIsObsolete,
                    SkillsQuestionOrderBy = skillsQuestion.SkillsQuestionOrderBy,
                    SkillsAnswerTypeID = BrileDor.Helpers.DropdownGridHelper.ExtractDDId(skillsQuestion.SkillsAnswerTypeID)
                };

                // Save the data
                bool dbResult = false;
                try
                {
                    dbResult = MGR.UpdateSkillsQuestion(dto);
                }
                catch (SqlException ex)
                {
                    // A duplicate is found by the constraint name in the message text and returns
                    // at once. Any other SqlException or other exception is swallowed and leaves
                    // dbResult false, so only the generic server-error message below is added.
                    if (ex.Message.Contains("UQ_SkillsQuestion"))
                    {
                        ModelState.AddModelError("", DuplicateAnswerTypeDescMsg);
                        return Json(new[] { skillsQuestion }.ToDataSourceResult(request, ModelState));
                    }
                }
                catch (Exception)
                {
                }

                if (dbResult == false)
                {
                    ModelState.AddModelError("", "Update operation failed due to server error");
                }
                else
                {
                    // Log the changes to the audit trail
                    foreach (var item in skillsQuestion.Changes)
                    {
                        // Each entry in Changes becomes one audit row with its column name and old
                        // and new values. The row is already saved by now, so errors here report
                        // only audit problems. A false result adds an error and stops logging the
                        // remaining columns but still falls through to the normal reply, while an
                        // exception replies at once.
                        try
                        {
                            // Login details are fetched again on every pass of the loop, once per
                            // changed column.
                            UserDetsDTO usrDets = SecurityHelper.GetUserLoginDetails(ctx);
                            AuditTrailInputDTO audDto = new AuditTrailInputDTO(skillsQuestion.ID, item.ColumnChanged, "SkillsQuestion", AuditChange.Update, "", usrDets.UserName, null, item.NewValue, null, item.OldValue);
                            bool auditUpdateResult = new AuditTrailMGR(_sessionParams).InsertAuditTrail(audDto);
                            if (!auditUpdateResult)
                            {
                                ModelState.AddModelError("", "Error writing audit");
                                break;
                            }
                        }
                        catch (Exception)
                        {
                            ModelState.AddModelError("", "Row was written but there was an error writing the audit");
                            return Json(new[] { skillsQuestion }.ToDataSourceResult(request, ModelState));
                        }
                    }
                }
            }

            return Json(new[] { skillsQuestion }.ToDataSourceResult(request, ModelState));
        }

        /// <summary>
        /// Create a new skills skill question
        /// </summary>
        /// <param name="request"></param>
        /// <param name="skillsQuestion"></param>
        /// <returns></returns>
        [ValidateAntiForgeryToken()]
        [HttpPost()]
        public ActionResult SkillsQuestions_Create([DataSourceRequest] DataSourceRequest request, SkillsQuestionsMaintViewModel skillsQuestion)
        {
            var path = this.PathGet(_ClassName);
            HttpContext ctx = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, path, true);
            SessionParams _sessionParams = SessionHelper.GetSessionParams(ctx, TimeoutTypes.ManualDatabase);
            if (!SecurityHelper.CheckUserAndPermission(ctx, this, path, Permission.Update)) return JavaScript(SecurityHelper.PermissionRedirectURL(this, Permission.Update));

            if (ModelState.IsValid)
            {
                SkillsQuestionMaintMgr MGR = new SkillsQuestionMaintMgr(_sessionParams);
                SkillsQuestionMaintDTO dto = new SkillsQuestionMaintDTO
                {
                    SkillsQuestionDesc = skillsQuestion.SkillsQuestionDesc,
                    ID = skillsQuestion.ID,
                    SkillsQuestionIsObsolete = skillsQuestion.SkillsQuestionIsObsolete,
                    SkillsQuestionOrderBy = skillsQuestion.SkillsQuestionOrderBy,
                    SkillsAnswerTypeID = BrileDor.Helpers.DropdownGridHelper.ExtractDDId(skillsQuestion.SkillsAnswerTypeID),
                };

                // Save the data
                int dbResult = -1;
                // Unlike update, every failure here adds a message. For example, a non-duplicate
                // SqlException adds "Error trying to save to the database", dbResult stays -1, and
                // the check below adds the generic server-error message as well, so the grid shows
                // two errors.
                try
                {
                    dbResult = MGR.AddSkillsQuestion(dto);
                }
                catch (SqlException ex)
                {
                    // The match uses the full SQL Server unique-key message prefix plus the
                    // constraint name. A duplicate returns immediately, so the generic message
                    // below is not added.
                    if (ex.Message.Contains("Violation of UNIQUE KEY constraint 'UQ_skillsQuestion"))
                    {
                        ModelState.AddModelError("", DuplicateAnswerTypeDescMsg);
                        return Json(new[] { skillsQuestion }.ToDataSourceResult(request, ModelState));
                    }
                    else
                    {
                        ModelState.AddModelError("", "Error trying to save to the database");
                    }
                }
                catch (Exception)
                {
                    ModelState.AddModelError("", "Error trying to save");
                }

                // AddSkillsQuestion's return is treated as the new row's id, and any value below 1
                // counts as failure. That includes the initial -1 when an exception was caught.
                if (dbResult < 1)
                {
                    ModelState.AddModelError("", "Update operation failed due to server error");
                }
                else
                {
                    // Log the changes to the audit trail
                    skillsQuestion.ID = dbResult;
                    // The new id was copied into the model just above. The grid therefore receives
                    // the key for the created row, and each audit row refers to it.
                    foreach (var item in skillsQuestion.Changes)
                    {
                        try
                        {
                            UserDetsDTO usrDets = SecurityHelper.GetUserLoginDetails(ctx);
                            // This matches the update audit loop except that it records
                            // AuditChange.Add. Each column listed in Changes gets its own row.
                            AuditTrailInputDTO audDto = new AuditTrailInputDTO(skillsQuestion.ID, item.ColumnChanged, "SkillsQuestion", AuditChange.Add, "", usrDets.UserName, null, item.NewValue, null, item.OldValue);
                            bool auditUpdateResult = new AuditTrailMGR(_sessionParams).InsertAuditTrail(audDto);
                            if (!auditUpdateResult)
                            {
                                ModelState.AddModelError("", "Error writing audit");
                                break;
                            }
                        }
                        catch (Exception)
                        {
                            ModelState.AddModelError("", "Row was written but there was an error writing the audit");
                            return Json(new[] { skillsQuestion }.ToDataSourceResult(request, ModelState));
                        }
                    }
                }
            }
            return Json(new[] { skillsQuestion }.ToDataSourceResult(request, ModelState));
        }

        /// <summary>
        /// Delete an existing skills skill question
        /// </summary>
        /// <param name="id"></param>
        /// <returns></returns>
        [ValidateAntiForgeryToken()]
        [HttpPost()]
        public ActionResult SkillsQuestions_Delete(int id)
        {
            // The reply object is created before the delete so the catch blocks can store a
            // specific FriendlyMsg in it.
            BaseViewModel res = new BaseViewModel();

            var path = this.PathGet(_ClassName);
            HttpContext ctx = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, path, true);
            SessionParams _sessionParams = SessionHelper.GetSessionParams(ctx, TimeoutTypes.ManualDatabase);
            if (!SecurityHelper.CheckUserAndPermission(ctx, this, path, Permission.Update)) return JavaScript(SecurityHelper.PermissionRedirectURL(this, Permission.Update));

            bool result = false;
            try
            {
                result = new SkillsQuestionMaintMgr(_sessionParams).DeleteSkillsQuestion(id);
            }
            catch (SqlException ex)
            {
                // Foreign-key names in the message show which table still refers to the question.
                // Any other SQL error leaves FriendlyMsg null, and the generic text is set further
                // down.
                if (ex.Message.Contains("FK_SkillsCourse"))
                {
                    res.FriendlyMsg = "This question is being used so cannot be deleted (Skills Course)";
                }
                else if (ex.Message.Contains("FK_SkillsStudentAnswer_SkillsQuestion"))
                {
                    res.FriendlyMsg = "This question is being used so cannot be deleted (Student Answer)";
                }
            }
            catch (Exception)
            {
            }

            if (result == false)
            {
                res.IsSuccess = false;
                // The generic text is used only when no foreign-key message was set. The more
                // specific reason is kept for the user.
                if (res.FriendlyMsg == null)
                    res.FriendlyMsg = "Error: Skills question has not been deleted";
            }
            else
            {
                res.IsSuccess = true;
                res.SuccessMsg = "Question Deleted";
                // Log the changes to the audit trail
                UserDetsDTO usrDets = SecurityHelper.GetUserLoginDetails(ctx);
                // One audit row records the delete, with no column name or values and the table
                // name "SkillsQuestions". Unlike the update and create loops, this write is not
                // inside a try block, so an exception from it leaves the action.
                AuditTrailInputDTO audDto = new AuditTrailInputDTO(id, "", "SkillsQuestions", AuditChange.Deleted, $"Deleted ID {id}", usrDets.UserName, null, null, null, null);
                bool auditUpdateResult = new AuditTrailMGR(_sessionParams).InsertAuditTrail(audDto);
                if (!auditUpdateResult)
                {
                    // A failed audit write replaces the message text but leaves IsSuccess true,
                    // because the row has already been deleted.
                    res.FriendlyMsg = "Error writing audit";
                }
            }
            return Json(res);
        }
        #endregion Skills Skill Questions

    }
}
