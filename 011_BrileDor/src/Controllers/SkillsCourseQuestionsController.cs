using Kendo.Mvc.UI;
using Kendo.Mvc.Extensions;
using System;
using System.Data.SqlClient;
using System.Collections.Generic;
using System.Diagnostics;
using System.Linq;
using System.Web;
using System.Web.Mvc;
using TC.DAL;
using TC.DAL.DTO;
using TC.DAL.DataMGT;
using TC.DAL.DataMGT.DTO;
using TC.DAL.Utils;
using static TC.DAL.Utils.OGWPermission;
using TC.DALHelpers;
using static TC.DAL.DataMGT.AuditTrailMGR;
using static TC.DALHelpers.MGRHelper;
using BrileDor.BL.Extensions;
using BrileDor.Helpers;
using BrileDor.Models;

namespace BrileDor.Controllers
{
    /// <summary>
    /// Class contains the Skills Questions Maintenance functions
    /// </summary>
    public class SkillsCourseQuestionsController : Controller
    {
        private const string DuplicateAnswerTypeDescMsg = "'Response Category' & 'Question Description' already exist please select another";

        private static string _ClassName = StringUtils.ShortenFullNamespace(new StackFrame().GetMethod().DeclaringType.FullName);

        #region Gets
        /// <summary>
        /// Gets the list of all Course Questions from the Manager class and converts them to Course Question View Model.
        /// Note the validation is taking place in the JavaScript, any sent via server are effectively a bonus
        /// </summary>
        /// <param name="request">Kendo datasource control</param>
        /// <returns>JsonResult containing a list of all Course Questions</returns>
        [ValidateAntiForgeryToken]
        [HttpPost]
        public ActionResult SkillsCourseQuestions_Read([DataSourceRequest]DataSourceRequest request, int courseID)
        {
            string className = this.PathGet(_ClassName);

            HttpContext context = SessionHelper.PerformInitFunctions(
                System.Web.HttpContext.Current, className, true);

            SkillsCourseQuestionMaintMgr mgr = new SkillsCourseQuestionMaintMgr(
                SessionHelper.GetSessionParams(context, MGRHelper.TimeoutTypes.READ));

            //check page access permission
            if (!SecurityHelper.CheckUserAndPermission(context, this, className, Permission.READ))
                return JavaScript(SecurityHelper.PermissionRedirectURL(this, Permission.READ, CallType.READ));

            SkillsCourseQuestionMaintListDTO skillsItemList;
            try
            {
                //get all Course Questions
                skillsItemList = mgr.GetAll(courseID);
            }
            catch (Exception ex)
            {
                TraceHelper.TraceError(context, className, String.Format("Error: {0}", ex.Message), ex);
                skillsItemList = new SkillsCourseQuestionMaintListDTO { ErrMsg = "Server Error",
                    FriendlyMsg = "Server Error" };
            }

            if (skillsItemList.Success)
            {
                //convert to the view model and return as a JSON object
                var resultVms = skillsItemList.SkillsCourseQuestionList.Select(x => new SkillsCourseQuestionsMaintViewModel
                    {
                       ID = x.ID,
                       Description = x.Description,
                       OrderBy = x.OrderBy,
                       IsObsolete = x.IsObsolete,
                       SkillsAnswerTypeID = x.SkillsAnswerTypeID.
                           FormatDDIDString(x.SkillsAnswerTypeDesc),
                       CourseID = x.CourseID,
                       InUse = x.InUse
                    }).
                    ToList();

                TraceHelper.TraceNonError(context, className, "Success: Success");

                return Json(resultVms.ToDataSourceResult(request));
            }

            List<string> err = new List<string>
            {
                "FriendlyMsg=" + skillsItemList.FriendlyMsg, "ERRORMSG=" + skillsItemList.ErrMsg
            };

            DataSourceResult ds = new DataSourceResult { Errors = err };

            return Json(ds);
        }

        /// <summary>
        /// Gets the list of all Course Questions from the Manager class and converts them to Course Question View Model.
        /// Note the validation is taking place in the JavaScript, any sent via server are effectively a bonus
        /// </summary>
        /// <param name="request">Kendo datasource control</param>
        /// <returns>JsonResult containing a list of all Course Questions</returns>
        [ValidateAntiForgeryToken]
        [HttpPost]
        public ActionResult SkillsCourseQuestionsCopy_Read([DataSourceRequest]DataSourceRequest request, int courseID)
        {
            string className = this.PathGet(_ClassName);

            HttpContext context = SessionHelper.PerformInitFunctions(
                System.Web.HttpContext.Current, className, true);

            SkillsCourseQuestionMaintMgr mgr = new SkillsCourseQuestionMaintMgr(
                SessionHelper.GetSessionParams(context, MGRHelper.TimeoutTypes.READ));

            //check page access permission
            if (!SecurityHelper.CheckUserAndPermission(context, this, className, Permission.READ))
                return JavaScript(SecurityHelper.PermissionRedirectURL(this, Permission.READ, CallType.READ));

            SkillsCourseQuestionCopyMaintListDTO skillsItemList;
            try
            {
                //get all Course Questions
                skillsItemList = mgr.GetAllCopyGrid(courseID);
            }
            catch (Exception ex)
            {
                TraceHelper.TraceError(context, className, String.Format("Error: {0}", ex.Message), ex);
                skillsItemList = new SkillsCourseQuestionCopyMaintListDTO
                {
                    ErrMsg = "Server Error",
                    FriendlyMsg = "Server Error"
                };
            }

            if (skillsItemList.Success)
            {
                //convert to the view model and return as a JSON object
                var resultVms = skillsItemList.SkillsCourseQuestionList.Select(x => new SkillsCourseQuestionCopyMaintViewModel
                {
                    ID = x.ID,
                    Description = x.Description,
                    OrderBy = x.OrderBy,
                    SkillsAnswerTypeDesc = x.SkillsAnswerTypeDesc
                }).
                    ToList();

                TraceHelper.TraceNonError(context, className, "Success: Success");

                return Json(resultVms.ToDataSourceResult(request));
            }

            List<string> err = new List<string>
            {
                "FriendlyMsg=" + skillsItemList.FriendlyMsg, "ERRORMSG=" + skillsItemList.ErrMsg
            };

            DataSourceResult ds = new DataSourceResult { Errors = err };

            return Json(ds);
        }
        #endregion

        #region Create/Update/Delete
        /// <summary>
        /// Updates a Course Question. Validates the Model and then
        /// passes the Course Question to the Manager for updating.
        /// Note the validation is taking place in the JavaScript, any sent via server are effectively a bonus
        /// </summary>
        /// <param name="request">Kendo datasource control</param>
        /// <param name="skillsCourseQuestion">The Course Question View Model to update</param>
        /// <returns>JsonResult containing the data and any view errors</returns>
        [ValidateAntiForgeryToken]
        [HttpPost]
        public ActionResult SkillsCourseQuestions_Update
            ([DataSourceRequest]DataSourceRequest request, SkillsCourseQuestionsMaintViewModel skillsCourseQuestion)
        {
            string className = this.PathGet(_ClassName);

            HttpContext context = SessionHelper.PerformInitFunctions
                (System.Web.HttpContext.Current, className, ajaxCall: true);

            //check update permission
            if (!SecurityHelper.CheckUserAndPermission(context, this, className, Permission.Update))
                return JavaScript(SecurityHelper.PermissionRedirectURL(this, Permission.Update, CallType.READ));

            SessionParams param = SessionHelper.GetSessionParams(context, MGRHelper.TimeoutTypes.LONG);
            if (skillsCourseQuestion.CourseID < 1)
            {
                ModelState.AddModelError("", "Course ID cannot be nothing");
                return Json(new[] { skillsCourseQuestion }.ToDataSourceResult(request, ModelState));
            }

            //validate the view model
            if (ModelState.IsValid)
            {
                SkillsCourseQuestionMaintMgr mgr = new SkillsCourseQuestionMaintMgr(param);

                //add the Course Question
                SkillsCourseQuestionMaintDTO skillsQuestion = new SkillsCourseQuestionMaintDTO()
                {
                    ID = skillsCourseQuestion.ID,
                    SkillsAnswerTypeID = skillsCourseQuestion.SkillsAnswerTypeID.ExtractDDId(),
                    CourseID = skillsCourseQuestion.CourseID,
                    Description = skillsCourseQuestion.Description,
                    OrderBy = skillsCourseQuestion.OrderBy,
                    IsObsolete = skillsCourseQuestion.IsObsolete
                };

                //call the Manager to update the Course Question
                bool updated = false;
                try
                {
                    updated = mgr.UpdateSkillsCourseQuestion(skillsQuestion);
                }
                catch (SqlException ex)
                {
                    if (ex.Message.Contains("UQ_SkillsCourseQuestion"))
                    {
                        ModelState.AddModelError("", DuplicateAnswerTypeDescMsg);

                        return Json(new[] { skillsCourseQuestion }.ToDataSourceResult(request, ModelState));
                    }
                }
                catch (Exception)
                {
                    ModelState.AddModelError("", "Update operation exception. Failed due to server error");
                    
                }

                if (!updated)
                    ModelState.AddModelError("", "Update operation failed due to server error");
                else
                {

                    //and the audit
                    foreach (Change cng in skillsCourseQuestion.Changes)
                    {
                        try
                        {
                            UserDetsDTO loginDetails = SecurityHelper.GetUserLoginDetails(context);
                            AuditTrailInputDTO auditInp = new AuditTrailInputDTO(skillsCourseQuestion.ID, cng.ColumnChanged,
                                "SkillsCourseQuestion", AuditChange.UPDATE, "", loginDetails.UserName,
                                null, cng.NewValue, null, cng.OldValue);

                            AuditTrailMGR auditMGR = new AuditTrailMGR(param);
                            if (!auditMGR.InsertAuditTrail(auditInp))
                            {
                                ModelState.AddModelError("", "Error writing audit");
                                break;
                            }
                        }
                        catch (Exception)
                        {
                            ModelState.AddModelError("", "Row was written but there was an error writing the audit");
                            return Json(new[] { skillsCourseQuestion }.ToDataSourceResult(request, ModelState));
                        }
                    }
                }
            }

            //return the JSON object, note the current view model is returned
            return Json(new[] { skillsCourseQuestion }.ToDataSourceResult(request, ModelState));
        }

        /// <summary>
        /// Creates a Course Question. Validates the Model and then
        /// passes the Course Question to the Manager for insertion.
        /// Note the validation is taking place in the JavaScript, any sent via server are effectively a bonus
        /// </summary>
        /// <param name="request">Kendo datasource control</param>
        /// <param name="skillsCourseQuestion">The Course Question View Model to create</param>
        /// <returns>JsonResult containing the data and any view errors</returns>
        [ValidateAntiForgeryToken]
        [HttpPost]
        public ActionResult SkillsCourseQuestions_Create
            ([DataSourceRequest]DataSourceRequest request, SkillsCourseQuestionsMaintViewModel skillsCourseQuestion)
        {
            string className = this.PathGet(_ClassName);

            HttpContext context = SessionHelper.PerformInitFunctions
                (System.Web.HttpContext.Current, className, ajaxCall: true);

            //check update permission
            if (!SecurityHelper.CheckUserAndPermission(context, this, className, Permission.Update))
                return JavaScript(SecurityHelper.PermissionRedirectURL(this, Permission.Update, CallType.READ));

            SessionParams param = SessionHelper.GetSessionParams(context, MGRHelper.TimeoutTypes.LONG);

            if (skillsCourseQuestion.CourseID < 1)
            {
                ModelState.AddModelError("","Course ID cannot be nothing");
                return Json(new[] { skillsCourseQuestion }.ToDataSourceResult(request, ModelState));
            }
            //validate the view model
            if (ModelState.IsValid)
            {
                SkillsCourseQuestionMaintMgr mgr = new SkillsCourseQuestionMaintMgr(param);

                //add the Course Question
                SkillsCourseQuestionMaintDTO skillsQuestion = new SkillsCourseQuestionMaintDTO()
                {
                    SkillsAnswerTypeID = skillsCourseQuestion.SkillsAnswerTypeID.ExtractDDId(),
                    CourseID = skillsCourseQuestion.CourseID,
                    Description = skillsCourseQuestion.Description,
                    OrderBy = skillsCourseQuestion.OrderBy,
                    IsObsolete = skillsCourseQuestion.IsObsolete
                };

                //call the Manager to insert the Course Question
                int newId = -1;
                try
                {
                    newId = mgr.CreateSkillsCourseQuestion(skillsQuestion);
                }
                catch (SqlException ex)
                {
                    if (ex.Message.Contains("UQ_SkillsCourseQuestion"))
                    {
                        ModelState.AddModelError("", DuplicateAnswerTypeDescMsg);

                        return Json(new[] { skillsCourseQuestion }.ToDataSourceResult(request, ModelState));
                    }

                }
                catch (Exception)
                {
                }

                if (newId < 1)
                    ModelState.AddModelError("", "Create operation failed due to server error");
                else
                {
                    skillsCourseQuestion.ID = newId;

                    //and the audit
                    foreach (Change cng in skillsCourseQuestion.Changes)
                    {
                        try
                        {
                            UserDetsDTO loginDetails = SecurityHelper.GetUserLoginDetails(context);
                            AuditTrailInputDTO auditInp = new AuditTrailInputDTO(skillsCourseQuestion.ID, cng.ColumnChanged,
                                "SkillsCourseQuestion", AuditChange.INSERT, "", loginDetails.UserName,
                                null, cng.NewValue, null, cng.OldValue);

                            AuditTrailMGR auditMGR = new AuditTrailMGR(param);
                            if (!auditMGR.InsertAuditTrail(auditInp))
                            {
                                ModelState.AddModelError("", "Error writing audit");
                                break;
                            }
                        }
                        catch (Exception)
                        {
                            ModelState.AddModelError("","Row was written but there was an error writing the audit");
                            return Json(new[] { skillsCourseQuestion }.ToDataSourceResult(request, ModelState));
                        }
                    }
                }
            }

            //return the JSON object, note the current view model is returned
            return Json(new[] { skillsCourseQuestion }.ToDataSourceResult(request, ModelState));
        }

        /// <summary>
        /// Deletes a Course Question by Id.
        /// Note the validation is taking place in the JavaScript, any sent via server are effectively a bonus
        /// </summary>
        /// <param name="id">The Id of the Course Question to delete</param>
        /// <returns>JsonResult containing the data and any view errors</returns>
        [ValidateAntiForgeryToken]
        [HttpPost]
        public ActionResult SkillsCourseQuestions_Delete(int id)
        {
            string className = this.PathGet(_ClassName);
            HttpContext context = SessionHelper.PerformInitFunctions(
                System.Web.HttpContext.Current, className, true);
            if (!SecurityHelper.CheckUserAndPermission(context, this, className, Permission.Update))
                return JavaScript(SecurityHelper.PermissionRedirectURL(this,
                   Permission.Update, CallType.READ));
            SessionParams param = SessionHelper.GetSessionParams(context, MGRHelper.TimeoutTypes.LONG);
            BaseViewModel vm;
            try
            {
                SkillsCourseQuestionMaintMgr mgr = new SkillsCourseQuestionMaintMgr(param);
                if (!mgr.DeleteSkillsCourseQuestion(id))
                    vm = BaseViewModel.BaseViewModelError("Database Error during deletion");
                else
                {
                    vm = new BaseViewModel("Course Question Deleted");
                    //write an audit
                    UserDetsDTO loginDetails = SecurityHelper.GetUserLoginDetails(context);
                    AuditTrailMGR auditMGR = new AuditTrailMGR(param);
                    AuditTrailInputDTO auditInp = new AuditTrailInputDTO(id,
                       "", "SkillsCourseQuestion", AuditChange.DELETE,
                       $"Deleted ID {id}", loginDetails.UserName, null, null, null, null);
                    if (!auditMGR.InsertAuditTrail(auditInp))
                    {
                        ModelState.AddModelError("", "Course Question has been deleted but error writing audit");
                    }
                }
            }
            catch (SqlException)
            {
                vm = BaseViewModel.BaseViewModelError("Database Error during deletion");
            }
            catch (Exception)
            {
                vm = BaseViewModel.BaseViewModelError("Error during deletion");
            }

            return Json(vm);
        }
        #endregion

        #region Utilities
        [ValidateAntiForgeryToken]
        [HttpPost]
        /// <summary>
        /// Uses the manager to copy the Skills Course Questions related to the supplied ID
        /// </summary>
        /// <param name="selectedCourseQueIds">The Skills Course Question ids to use for the manager call</param>
        /// <param name="selectedCourseID">The new assessment Course ID</param>
        /// <returns></returns>
        public ActionResult CopySelectedQuestions(int[] selectedCourseQueIds, int selectedCourseID)
        {
            try
            {
                string className = this.PathGet(_ClassName);
                HttpContext context = SessionHelper.PerformInitFunctions
                    (System.Web.HttpContext.Current, className, ajaxCall: true);

                //check update permission
                if (!SecurityHelper.CheckUserAndPermission(context, this, className, Permission.Update))
                    return JavaScript(SecurityHelper.PermissionRedirectURL(this, Permission.Update, CallType.READ));

                SessionParams param = SessionHelper.GetSessionParams(context, MGRHelper.TimeoutTypes.LONG);

                SkillsCourseQuestionMaintMgr mgr = new SkillsCourseQuestionMaintMgr(param);

                UserDetsDTO loginDetails = SecurityHelper.GetUserLoginDetails(context);

                AjaxResult res = mgr.CopySkillsCourseQuestionsByIds(selectedCourseQueIds, selectedCourseID, loginDetails.UserName);

                return Json(res);
            }
            catch (Exception)
            {
                return Json(new AjaxResult(false, "There was an error writing the Course Questions"));
            }
        }
        #endregion
        #region Report
        /// <summary>
        /// Gets the list of all Course Questions from the Manager class to
        /// supply report data for the Skills Course Question and converts them to
        /// Skills Course Question View Model.
        /// </summary>
        /// <param name="request">Kendo datasource control</param>
        /// <param name="courseID"></param>
        /// <returns>JsonResult containing a list of all Course Questions</returns>
        [ValidateAntiForgeryToken]
        [HttpPost]
        public ActionResult SkillsReportingByCourse_Read([DataSourceRequest]DataSourceRequest request
            , int courseID)
        {
            string className = this.PathGet(_ClassName);

            HttpContext context = SessionHelper.PerformInitFunctions(
                System.Web.HttpContext.Current, className, true);

            SkillsCourseQuestionMaintMgr mgr = new SkillsCourseQuestionMaintMgr(
                SessionHelper.GetSessionParams(context, MGRHelper.TimeoutTypes.READ));

            //check page access permission
            if (!SecurityHelper.CheckUserAndPermission(context, this, className, Permission.READ))
                return JavaScript(SecurityHelper.PermissionRedirectURL(this, Permission.READ, CallType.READ));

            List<SkillsCourseQueReportingDTO> dtoList;
            try
            {
                //get all Course Questions
                dtoList = mgr.GetReportingByCourse(courseID);
            }
            catch (Exception ex)
            {
                TraceHelper.TraceError(context, className, "Error: " + ex.Message, ex);
                DataSourceResult ds = new DataSourceResult { Errors = ("Server Error") };
                return Json(ds);
            }

            //convert to the view model and return as a JSON object
            List<SkillsReportingByCourseViewModel> resultVms
                = dtoList.Select(dto => new SkillsReportingByCourseViewModel
                {
                    Question = dto.Question,
                    Period01 = dto.Period01,
                    Period02 = dto.Period02,
                    Period03 = dto.Period03,
                    Period04 = dto.Period04,
                    Period05 = dto.Period05,
                    Period06 = dto.Period06,
                    Period07 = dto.Period07,
                    Period08 = dto.Period08,
                    Period09 = dto.Period09,
                    Period10 = dto.Period10,
                }).ToList();

            TraceHelper.TraceNonError(context, className, "Success: Success");

            return Json(resultVms.ToDataSourceResult(request));
        }

        /// <summary>
        /// Gets the list of all Course Questions from the Manager class and converts them to Course Question View Model.
        /// Note the validation is taking place in the JavaScript, any sent via server are effectively a bonus
        /// </summary>
        /// <param name="request">Kendo datasource control</param>
        /// <returns>JsonResult containing a list of all Course Questions</returns>
        [ValidateAntiForgeryToken]
        [HttpPost]
        public ActionResult SkillsCourseQuestionReport_Read([DataSourceRequest] DataSourceRequest request
            , int courseID)
        {
            string className = this.PathGet(_ClassName);

            HttpContext context = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, className, true);

            //check page access permission
            if (!SecurityHelper.CheckUserAndPermission(context, this, className, Permission.READ))
                return JavaScript(SecurityHelper.PermissionRedirectURL(this, Permission.READ, CallType.READ));

            try
            {
                SkillsCourseQuestionMaintMgr mgr = new SkillsCourseQuestionMaintMgr(SessionHelper.GetSessionParams(context, MGRHelper.TimeoutTypes.READ));

                var resultVms = mgr.LoadSkillsCourseQuestionReport(courseID).Select(dto => new SkillsReportingByCourseViewModel
                {
                    Question = dto.Question,
                    Period01 = dto.Period01,
                    Period02 = dto.Period02,
                    Period03 = dto.Period03,
                    Period04 = dto.Period04,
                    Period05 = dto.Period05,
                    Period06 = dto.Period06,
                    Period07 = dto.Period07,
                    Period08 = dto.Period08,
                    Period09 = dto.Period09,
                    Period10 = dto.Period10,
                }).ToList();

                return Json(resultVms.ToDataSourceResult(request));
            }
            catch (Exception ex)
            {
                TraceHelper.TraceError(context, className, "Error: " + ex.Message, ex);

                DataSourceResult ds = new DataSourceResult { Errors = ("An error occurred while fetching the report data.") };
                return Json(ds);
            }
        }
        #endregion
    }
}
