/*
 * Serves the AJAX requests from a Kendo grid that maintains skills answer types, shown to users as
 * response categories: it lists, creates, updates and deletes them. Each action works out a
 * procedure name, checks the Maintenance permission and answers a denied check with a JavaScript
 * redirect instead of data. It then builds session parameters and calls SkillsAnswerTypeMgr. After
 * a successful create or update, AuditTrailMGR writes one audit row for each entry in the posted
 * Changes list, and a successful delete writes a single audit row. Grid actions report problems
 * through ModelState inside a DataSourceResult, while delete reports them through a BaseViewModel.
 */
using System;
using System.Collections.Generic;
using System.Data.SqlClient;
using System.Diagnostics;
using System.Linq;
using System.Reflection;
using System.Web.Mvc;
using Kendo.Mvc.UI;
using Kendo.Mvc.Extensions;
using BrileDor.BL.Extensions;
using BrileDor.Helpers;
using BrileDor.Models;
using TC.DAL.DataMGT.DTO;
using TC.DAL.Utils;
using static TC.DAL.Utils.OGWPermission;
using static TC.DALHelpers.MGRHelper;
using TC.DALHelpers;
using TC.DAL.DataMGT;
using Permission = TC.DAL.Utils.OGWPermission.Permission;
using HttpContext = System.Web.HttpContext;
using BrileDor.Models.Skills;

namespace BrileDor.Controllers
{
    public class SkillsAnswerTypeController : Controller
    {
        /// <summary>
        /// The name used for performance, security and logging purposes
        /// </summary>
        private static string _ClassName = new StackFrame().GetMethod().DeclaringType.FullName.ShortenFullNamespace();

        /// <summary>
        /// Loads every answer type and hands the list to Kendo's ToDataSourceResult, which applies
        /// the paging, sorting and filtering in the request to the in-memory list.
        /// </summary>
        [ValidateAntiForgeryToken]
        [HttpPost]
        public ActionResult SkillsAnswerType_Read([DataSourceRequest] DataSourceRequest request)
        {
            // The procedure name comes from this controller and _ClassName, and it is the key
            // passed to session set-up, permission checks and tracing below.
            var procName = ControllerExtensions.PathGet(this, _ClassName);

            //Initialise helper
            var currentHttpContext = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, procName, true);
            // Read asks for session parameters with the default timeout, whereas the write actions
            // ask for TimeoutTypes.Short.
            var sessionParams = SessionHelper.GetSessionParams(currentHttpContext);
            var _skillsAnswerTypeMgr = new SkillsAnswerTypeMgr(sessionParams);
            // A failed check returns a JavaScript result rather than JSON, so the AJAX caller
            // receives the redirect script built for CallType.Ajax.
            if (!SecurityHelper.CheckUserAndPermission(currentHttpContext, this, procName, Permission.Maintenance))
            {
                return JavaScript(SecurityHelper.PermissionRedirectURL(this, Permission.Maintenance, CallType.Ajax));
            }

            //Perform operation
            SkillsAnswerTypeMaintListDTO answerTypes = _skillsAnswerTypeMgr.GetSkillsAnswerTypes();

            //Make object then return
            if (answerTypes.Success)
            {
                // Copies each DTO into a view model, including InUse, which create and update
                // never pass back to the manager.
                List<SkillsAnswerTypeMaintViewModel> answerList = answerTypes.SkillsAnswerTypeList.Select(x =>
                    new SkillsAnswerTypeMaintViewModel()
                    {
                        ID = x.ID,
                        Description = x.Description,
                        OrderBy = x.OrderBy,
                        IsObsolete = x.IsObsolete,
                        InUse = x.InUse
                    }).ToList();

                // A successful read is traced together with the manager's FriendlyMsg.
                TraceHelper.TraceNonError(currentHttpContext, procName, $"Success: {answerTypes.FriendlyMsg}");
                return Json(answerList.ToDataSourceResult(request));
            }
            else
            {
                BaseViewModel model = new BaseViewModel();
                TraceHelper.TraceNonError(currentHttpContext, procName, $"Error: {model.ErrorMsg}");

                // Failure details travel as KEY=value strings in the result's Errors property,
                // tagged ERRORTYPE=AJAX, rather than through ModelState.
                var errorList = new List<string>()
                    {
                        "ERRORTYPE=AJAX",
                        "PROCNAME=" + procName,
                        "FriendlyMsg=" + model.FriendlyMsg,
                        "ERRORMSG=" + model.ErrorMsg
                    };

                var result = new DataSourceResult
                {
                    Errors = errorList
                };
                return Json(result);
            }

        }

        /// <summary>
        /// Inserts one answer type and returns that same record to the grid, with its new ID filled
        /// in when the insert succeeds.
        /// </summary>
        [ValidateAntiForgeryToken]
        [HttpPost]
        public ActionResult SkillsAnswerType_Create([DataSourceRequest] DataSourceRequest request, SkillsAnswerTypeMaintViewModel skillsAnswerType)
        {
            var procName = ControllerExtensions.PathGet(this, _ClassName);

            var currentHttpContext = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, procName, true);
            if (!SecurityHelper.CheckUserAndPermission(currentHttpContext, this, procName, Permission.Maintenance))
            {
                return JavaScript(SecurityHelper.PermissionRedirectURL(this, Permission.Maintenance, CallType.Ajax));
            }
            // Short timeout for this write, fetched only after the permission check has passed.
            var sessionParams = SessionHelper.GetSessionParams(currentHttpContext, MGRHelper.TimeoutTypes.Short);

            try
            {
                if (ModelState.IsValid)
                {
                    var _skillsAnswerTypeMgr = new SkillsAnswerTypeMgr(sessionParams);

                    //Response category to add
                    SkillsAnswerTypeMaintDTO addAnswerType = new SkillsAnswerTypeMaintDTO()
                    {
                        Description = skillsAnswerType.Description,
                        OrderBy = skillsAnswerType.OrderBy,
                        IsObsolete = skillsAnswerType.IsObsolete
                    };

                    // The manager's return value becomes the record's key. For example, if it
                    // returns 42, the grid receives the row with ID 42 and can edit or delete it
                    // later.
                    skillsAnswerType.ID = _skillsAnswerTypeMgr.AddSkillsAnswerType(addAnswerType);
                }

                // Covers two cases: an invalid model, where no insert ran and ID keeps its posted
                // value, and a manager result of zero or below. Either way a generic error is
                // added and no audit is written.
                if (skillsAnswerType.ID < 1)
                {
                    ModelState.AddModelError("", "Server Error Skills response category not created");
                }
                else
                {
                    // Writes one Insert audit row per changed column. The first failed write stops
                    // the loop, so any later changes go unaudited while the inserted row remains.
                    foreach (Change change in skillsAnswerType.Changes)
                    {
                        try
                        {
                            // User details are looked up again for every change in the loop.
                            UserDetsDTO u = SecurityHelper.GetUserLoginDetails(currentHttpContext);

                            AuditTrailInputDTO input = new AuditTrailInputDTO(skillsAnswerType.ID, change.ColumnChanged, "SkillsAnswerType", AuditTrailMGR.AuditChange.Insert,
                                "", u.UserName, null, change.NewValue, null, change.OldValue);

                            var auditTrailMgr = new AuditTrailMGR(sessionParams);
                            var success = auditTrailMgr.InsertAuditTrail(input);

                            if (!success)
                            {
                                ModelState.AddModelError("", "Error writing audit");
                                break;
                            }
                        }
                        catch (Exception e)
                        {
                            ModelState.AddModelError("", "Row was written but there was an error writing the audit");
                            // An exception during auditing returns at once with this message and
                            // skips the outer catches, because the inner catch has already handled
                            // it.
                            return Json(new[] { skillsAnswerType }.ToDataSourceResult(request, ModelState));
                        }
                    }
                }
            }
            catch (SqlException sqlExp)
            {
                // Looks for the constraint name in the SQL error text so that a duplicate
                // Description gets a specific message; any other SQL error gets the generic one.
                if (sqlExp.Message.Contains("UQ_SkillsAnswerType"))
                {
                    ModelState.AddModelError("", "Response Category not saved. Description already exists");
                }
                else
                {
                    ModelState.AddModelError("", "Server Error Skills response category not created");
                }
            }
            catch (Exception e)
            {
                ModelState.AddModelError("", "Server Error Skills response category not created");
            }

            // Kendo copies the ModelState errors into the result, so the grid shows them against
            // this single record.
            return Json(new[] { skillsAnswerType }.ToDataSourceResult(request, ModelState));
        }

        /// <summary>
        /// Saves edits to an existing answer type. When the model is invalid, nothing runs and the
        /// posted record comes back with its validation errors.
        /// </summary>
        [ValidateAntiForgeryToken]
        [HttpPost]
        public ActionResult SkillsAnswerType_Update([DataSourceRequest] DataSourceRequest request,
            SkillsAnswerTypeMaintViewModel skillsAnswerType)
        {
            if (ModelState.IsValid)
            {
                var procName = ControllerExtensions.PathGet(this, _ClassName);

                // Unlike read and create, update takes the current context directly and does not
                // call PerformInitFunctions.
                var currentHttpContext = System.Web.HttpContext.Current;
                var sessionParams = SessionHelper.GetSessionParams(currentHttpContext, MGRHelper.TimeoutTypes.Short);

                var _skillsAnswerTypeMgr = new SkillsAnswerTypeMgr(sessionParams);
                // User details are fetched once here and reused for every audit row in the loop.
                var u = SecurityHelper.GetUserLoginDetails(currentHttpContext);

                if (!SecurityHelper.CheckUserAndPermission(currentHttpContext, this, procName, Permission.Maintenance))
                {
                    return JavaScript(SecurityHelper.PermissionRedirectURL(this, Permission.Maintenance, CallType.Ajax));
                }

                try
                {

                var updateAnswerType = new SkillsAnswerTypeMaintDTO()
                {
                    ID = skillsAnswerType.ID,
                    Description = skillsAnswerType.Description,
                    OrderBy = skillsAnswerType.OrderBy,
                        IsObsolete = skillsAnswerType.IsObsolete
                };

                // A result below 1 counts as no row updated, so no audit is written.
                if (_skillsAnswerTypeMgr.UpdateSkillsAnswerType(updateAnswerType) < 1)
                {
                    ModelState.AddModelError("", "Update operation failed due to server error");
                }
                else
                {
                    // Same audit loop as create but tagged as Update, and it also stops at the
                    // first failed write.
                    foreach (Change change in skillsAnswerType.Changes)
                    {
                        try
                        {
                            AuditTrailInputDTO input = new AuditTrailInputDTO(skillsAnswerType.ID, change.ColumnChanged,
                                "SkillsAnswerType", AuditTrailMGR.AuditChange.Update,
                                "", u.UserName, null, change.NewValue, null, change.OldValue);

                            var auditTrailMgr = new AuditTrailMGR(sessionParams);
                            var success = auditTrailMgr.InsertAuditTrail(input);

                            if (!success)
                            {
                                ModelState.AddModelError("", "Error writing audit");
                                break;
                            }
                        }
                        catch (Exception e)
                        {
                            ModelState.AddModelError("", "Row was written but there was an error writing the audit");
                            return Json(new[] { skillsAnswerType }.ToDataSourceResult(request, ModelState));
                        }
                    }
                }
            }
                catch (SqlException sqlExp)
                {
                    // This match needs the full SQL Server unique-key message that names the
                    // constraint, which is stricter than create's check on the constraint name
                    // alone.
                    if (sqlExp.Message.Contains("Violation of UNIQUE KEY constraint 'UQ_SkillsAnswerType'"))
        {
                        ModelState.AddModelError("", "A unique constraint violation occurred.");
                        return Json(new[] { skillsAnswerType }.ToDataSourceResult(request, ModelState));
            }
                    else
                    {
                        // Any other SQL error falls through to the shared return at the end of the
                        // method, with this message added.
                        ModelState.AddModelError("", "Update operation failed due to server error");
                    }
                }
                catch (Exception e)
                {
                    // Non-SQL failures return straight away with a generic message.
                    ModelState.AddModelError("", "An unexpected error occurred.");
                    return Json(new[] { skillsAnswerType }.ToDataSourceResult(request, ModelState));
                }
            }

            // Reached after a clean update, a failed update, a non-constraint SQL error or an
            // invalid model.
            return Json(new[] { skillsAnswerType }.ToDataSourceResult(request, ModelState));
        }

        /// <summary>
        /// Deletes by ID alone and returns a BaseViewModel as JSON instead of a DataSourceResult,
        /// so the caller reads IsSuccess and the message fields.
        /// </summary>
        [ValidateAntiForgeryToken]
        [HttpPost]
        public ActionResult SkillsAnswerType_Delete(int id)
        {
            BaseViewModel model = new BaseViewModel();
            var currentHttpContext = System.Web.HttpContext.Current;
            var procName = ControllerExtensions.PathGet(this, _ClassName);
            // Because success starts at 0, any exception leaves it below 1 and the request takes
            // the failure branch.
            var success = 0;

            if (!SecurityHelper.CheckUserAndPermission(currentHttpContext, this, procName, Permission.Maintenance))
            {
                return JavaScript(SecurityHelper.PermissionRedirectURL(this, Permission.Maintenance, CallType.Ajax));
            }

            var sessionParams = SessionHelper.GetSessionParams(currentHttpContext, MGRHelper.TimeoutTypes.Short);
           
            try
            {
                var skillsAnswerMgr = new SkillsAnswerTypeMgr(sessionParams);
                success = skillsAnswerMgr.DeleteSkillsAnswerType(id);
            }
            catch (SqlException sqlExp)
            {
                // A REFERENCE constraint conflict means other rows still point at this type, so
                // the user is told it is in use.
                if (sqlExp.Message.Contains("The DELETE statement conflicted with the REFERENCE constraint"))
                {
                    model.FriendlyMsg = "This type is being used and cannot be deleted.";
                }
                else
                {
                    model.FriendlyMsg = "An unexpected database error occurred.";
                }
            }
            catch (Exception e)
            {
                model.FriendlyMsg = "An unexpected error occurred.";
            }

            if (success < 1)
            {
                model.IsSuccess = false;
                // Keeps a message already set in a catch block; the default message applies only
                // when the manager returned below 1 without throwing.
                if (model.FriendlyMsg == null)
                {
                    model.FriendlyMsg = "Error: Skills response category has not been deleted";
                }

                return Json(model);
            }
            else
            {
                model.IsSuccess = true;
                model.SuccessMsg = "Response Category Deleted";
                // Auditing runs only after a successful delete. ColumnChanged is empty and the
                // description carries the ID, so deleting ID 7 records "Deleted ID 7".
                UserDetsDTO u = SecurityHelper.GetUserLoginDetails(currentHttpContext);
                var AuditTrailManager = new AuditTrailMGR(sessionParams);
                AuditTrailInputDTO input = new AuditTrailInputDTO(id, "", "SkillsAnswerType", AuditTrailMGR.AuditChange.Delete,
                                string.Format("Deleted ID {0}", id), u.UserName, null, null, null, null);

                var returnSuccess = AuditTrailManager.InsertAuditTrail(input);

                if (!returnSuccess)
                {
                    // An audit failure is recorded in ModelState, while the JSON returned is still
                    // the model with IsSuccess set to true.
                    ModelState.AddModelError("", "Skills response category has been deleted but error writing audit");
                }

                return Json(model);
            }

        }
    }
}
