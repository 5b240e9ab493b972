/*
 * Answers a Kendo grid's read and inline-update requests for skills periods. A read sets up the
 * session, checks permission and admin rights, and takes the academic year from SystemCache. It
 * loads that year's periods through SkillsPeriodMgr and maps them to view models. An update checks
 * the date order, saves through the manager and writes one audit row for each change the client
 * reports. Failures go back to the grid as strings in the result's Errors or as ModelState errors.
 */
using BrileDor.BL.Extensions;
using BrileDor.Cache;
using BrileDor.Models;
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Web;
using System.Web.Mvc;
using Kendo.Mvc.UI;
using Kendo.Mvc.Extensions;
using BrileDor.Helpers;
using TC.DAL.DataMGT.DTO;
using static TC.DAL.Utils.StringUtils;
using System.Diagnostics;
using TC.DAL.DataMGT;

namespace BrileDor.Controllers
{
	public class SkillsPeriodController : Controller
	{
		string _MissingAcademicYearMsg = "Academic Year is missing";
		#region " fields and construction "
		/// <summary>
		/// Set once when the type loads, from the declaring type of the running method; PathGet
		/// uses it to build the procname used for session setup, permission checks and tracing.
		/// </summary>
		static string _ClassName = new StackFrame().GetMethod().DeclaringType.FullName.ShortenFullNamespace();

		#endregion
		#region " Data Calls "

		[ValidateAntiForgeryToken]
		public ActionResult SkillsPeriod_AjaxRead([DataSourceRequest] DataSourceRequest request)
		{
			string procname = this.PathGet(_ClassName);

			HttpContext context = System.Web.HttpContext.Current;

			// Must run first, because the permission check and the login details both use the
			// context it returns.
			context = SessionHelper.PerformInitFunctions(context, procname);

			if (!SecurityHelper.CheckUserAndPermission(context, this, procname))
			{
				// A failed permission check returns a script result carrying the redirect URL
				// instead of grid data.
				return this.JavaScript(SecurityHelper.PermissionRedirectURL(this));
			}

			var theResult = new BaseViewModel();

			List<SkillsPeriodViewModel> models = new List<SkillsPeriodViewModel>();

			string cs = this.GetConnectionString();

			UserDetsDTO loginDets = SecurityHelper.GetUserLoginDetails(context);
			
			if (!loginDets.IsAdmin)
			{
				throw new Exception("to do redirect to safe screen");
			}

			string year = SystemCache.GetSelectedYear();
			// With no selected year nothing is queried. The grid gets KEY=value strings
			// (ERRORTYPE, PROCNAME, FriendlyMsg, ERRORMSG) in Errors.
			if (String.IsNullOrEmpty(year))
			{
				TraceHelper.TraceNonError(context, procname, "Error: " + _MissingAcademicYearMsg);

				List<string> errorDets = new List<string>();
				errorDets.Add("ERRORTYPE=AJAX");
				errorDets.Add("PROCNAME=" + procname);

				errorDets.Add("FriendlyMsg=" + _MissingAcademicYearMsg);
				errorDets.Add("ERRORMSG=" + _MissingAcademicYearMsg);

				return Json(new DataSourceResult
				{
					Errors = errorDets
				});
			}

			SkillsPeriodMgr mgr = new SkillsPeriodMgr(SessionHelper.GetSessionParams(context));
			SkillsPeriodMaintListDTO dto = mgr.GetSkillsPeriods(year);

			if (dto.Success)
			{
				theResult.IsSuccess = true;
				// Fields are copied one by one, so a new DTO field reaches the grid only if it is
				// added here.
				models = dto.SkillsPeriodList.Select(x =>
				new SkillsPeriodViewModel
				{
					DefaultDescription = x.DefaultDescription,
					ID = x.ID,
					IsEditable = x.IsEditable,
					ShowByDefaultCloseDate = x.ShowByDefaultCloseDate,
					ShowByDefaultOpenDate = x.ShowByDefaultOpenDate,
					SkillsPeriodDescription = x.SkillsPeriodDescription
				}).ToList();

				TraceHelper.TraceNonError(context, procname, "Success: " + theResult.SuccessMsg);

				
				// Paging, sorting and filtering from the request are applied in memory to the
				// whole list fetched for the year.
				return Json(models.ToDataSourceResult(request));
			}
			else
			{
				List<string> errorDets = new List<string>();
				// Only the ERRORMSG key is sent here, unlike in the missing-year case.
				errorDets.Add("ERRORMSG=" + dto.ErrMsg);
				

				return Json(new DataSourceResult
				{
					Errors = errorDets
				});
			}			
		}

		[ValidateAntiForgeryToken]
		[HttpPost]
		public ActionResult SkillsPeriod_Update([DataSourceRequest] DataSourceRequest request, SkillsPeriodViewModel skillsPeriod)
		{
			// Runs before the ModelState and permission checks. Only a strictly later open date is
			// rejected: open 1 March with close 28 February fails, and equal dates pass.
			if (skillsPeriod.ShowByDefaultOpenDate > skillsPeriod.ShowByDefaultCloseDate)
			{
				ModelState.AddModelError("", "Open date cannot be later than closing date");
				
				return Json(new[] { skillsPeriod }.ToDataSourceResult(request, ModelState));
			}

			if (ModelState.IsValid)
			{
				string procname = this.PathGet(_ClassName);

				HttpContext context = System.Web.HttpContext.Current;
				context = SessionHelper.PerformInitFunctions(context, procname);
				// Session parameters with the long timeout, shared by the period manager and the
				// audit manager.
				TC.DALHelpers.MGRHelper.SessionParams SessionParams = SessionHelper.GetSessionParams(context, TC.DALHelpers.MGRHelper.TimeoutTypes.Long);
				

				UserDetsDTO userDetails = SecurityHelper.GetUserLoginDetails(context);

				if (!SecurityHelper.CheckUserAndPermission(context, this, procname))
				{
					return this.JavaScript(SecurityHelper.PermissionRedirectURL(this));
				}

				
				SkillsPeriodMgr mgr = new SkillsPeriodMgr(SessionParams);
				
					if (!userDetails.IsAdmin)
					{
						throw new Exception("to do redirect to safe screen");
					}

					SkillsPeriodMaintDTO dto = new SkillsPeriodMaintDTO()
					{
						ID = skillsPeriod.ID,
						SkillsPeriodDescription = skillsPeriod.SkillsPeriodDescription,
						ShowByDefaultOpenDate = skillsPeriod.ShowByDefaultOpenDate,
						ShowByDefaultCloseDate = skillsPeriod.ShowByDefaultCloseDate,						
						IsEditable = skillsPeriod.IsEditable
					};

					try
					{
						bool updated = mgr.UpdateSkillsPeriod(dto);
						// Audit rows are written only if the update reports success and the client
						// sent Changes. Each change becomes one row with its old and new value.
						// The first failed insert stops the loop, so later changes get no audit
						// row, while earlier rows stay.
						if (updated && skillsPeriod.Changes != null)
						{
							foreach (Change chg in skillsPeriod.Changes)
							{
								AuditTrailInputDTO inputDTO = new AuditTrailInputDTO(skillsPeriod.ID, chg.ColumnChanged, "SkillsPeriod", TC.DAL.DataMGT.AuditTrailMGR.AuditChange.UPDATE,
									"", userDetails.UserName, null, chg.NewValue, null, chg.OldValue);
								AuditTrailMGR auditMgr = new AuditTrailMGR(SessionParams);

								if (!auditMgr.InsertAuditTrail(inputDTO))
								{
									ModelState.AddModelError("", "Error writing audit");
									break;
								}

							}
						}
						else if (!updated)
						{
							ModelState.AddModelError("", "Update operation failed due to no rows writing");
						}

					}
					catch (Exception)
					{
						// The exception details are dropped; the grid sees only this message.
						ModelState.AddModelError("", "Update operation failed due to server error");
					}				
			}

			// The posted record goes back with any ModelState errors attached, on success as well
			// as on failure.
			return Json(new[] { skillsPeriod }.ToDataSourceResult(request, ModelState));
		}


		#endregion
	}
}
