/*
 * Handles the markbook page's AJAX calls. Read endpoints return grid data, resubmission details,
 * grade colours, the tree view, progress and field views as JSON. Write endpoints save grid cells,
 * resubmissions, lock state and field views. Writes follow one order: build the session context,
 * check staff permission, then check the markbook lock and group membership, then hand the data to
 * the markbook manager. Most endpoints catch exceptions and reply with success=false rather than
 * an HTTP error, so the client has to read the success flag.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Threading.Tasks;
using System.Web;
using System.Web.Mvc;
using BrileDor.BL.Extensions;
using BrileDor.Helpers;
using TC.DAL.DTO.Markbook;
using TC.DALHelpers;
using TC.DAL.Extensions;

namespace BrileDor.Controllers
{
	public class MarkbookAjaxController : Controller
	{
		/// <summary>
		/// Computed once for the type from the static initializer's stack frame. Each method passes
		/// it with this to PathGet to get the method name used for session setup and permission
		/// checks.
		/// </summary>
		static string _ClassName = TC.DAL.Utils.StringUtils.ShortenFullNamespace(new System.Diagnostics.StackFrame().GetMethod().DeclaringType.FullName);

		/// <summary>
		/// Request body bound for SaveResub. Its date strings are parsed by ParseNullableDate, and
		/// a non-empty string in the wrong format throws; SaveResub reports that exception's
		/// message as the error.
		/// </summary>
		public class ResubPayload
		{
			public int EnrolmentElementId { get; set; }

			public bool Complete { get; set; }

			public string Grade { get; set; }

			public decimal? Points { get; set; }

			public string Comment { get; set; }

			// Audit
			public string UpdatedBy { get; set; }

			public int UpdatedByUserId { get; set; }

			// UD fields
			public string UserDefinedStringShort1 { get; set; }

			public string UserDefinedStringShort2 { get; set; }

			public string UserDefinedStringLong1 { get; set; }

			public string UserDefinedStringLong2 { get; set; }

			/// <summary>
			/// For non-admins this must equal the stored value, with null and missing both treated
			/// as empty, or SaveResubAsync refuses the whole save.
			/// </summary>
			public string FeedbackStudent { get; set; }

			public bool? UserDefinedCheck1 { get; set; }

			public bool? UserDefinedCheck2 { get; set; }

			public decimal? UserDefinedNumeric1 { get; set; }

			public decimal? UserDefinedNumeric2 { get; set; }

			public string DateMarked { get; set; }       // "dd/MM/yy" or null

			public string DateExpected { get; set; }     // "dd/MM/yy" or null

			public string DateSubmitted { get; set; }    // "dd/MM/yy" or null

			public string DateSet { get; set; }          // "dd/MM/yy" or null

			public string FeedbackStudentDateUpdated { get; set; } // "dd/MM/yy" or null

			public string UserDefinedDate1 { get; set; } // "dd/MM/yy" or null

			public string UserDefinedDate2 { get; set; } // "dd/MM/yy" or null

			/// <summary>
			/// Drives the membership check, the lock check and the course lookup that chooses the
			/// dynamic grade rules.
			/// </summary>
			public int GroupId { get; set; }

			/// <summary>
			/// Passed unchanged to Resubmit.
			/// </summary>
			public List<TC.DAL.DataMGT.MarkBookMGR.SystemGen> SystemGenList { get; set; }
		}

		/// <summary>
		/// The membership flag is computed before the grid loads and is returned alongside it; it
		/// does not stop the data being sent. MaxJsonLength is raised to int.MaxValue so large
		/// grids are not cut off by the serializer's default length limit. On failure the full
		/// exception text is returned.
		/// </summary>
		[HttpPost]
		[ValidateHeaderAntiForgeryToken]
		public async Task<ActionResult> GetStudentMarkbookAsync(List<int> elementIds, int groupID, bool getRelatedGroups)
		{
			try
			{
				var isUserMemberOfGroup = IsUserMemberOfGroup(groupID);

				var studentMarkBook = await GetMarkbookGridDataAsync(elementIds, groupID, getRelatedGroups);
				return new JsonResult()
				{
					Data = new { success = true, data = studentMarkBook, isUserMemberOfGroup = isUserMemberOfGroup },
					JsonRequestBehavior = JsonRequestBehavior.AllowGet,
					MaxJsonLength = int.MaxValue
				};
			}
			catch (Exception ex)
			{
				return Json(new { success = false, error = ex.ToString() });
			}
		}

		[HttpPost]
		[ValidateHeaderAntiForgeryToken]
		public async Task<ActionResult> GetMarkbookResub(int elementId, int enrolmentID)
		{
			try
			{
				// The manager returns a tuple, which is split into the two JSON properties.
				var (markbookMainList, studentDetails) = await GetMarkbookResubData(elementId, enrolmentID);
				return Json(new { data = markbookMainList, studentDets = studentDetails, success = true, error = "" }, JsonRequestBehavior.AllowGet);
			}
			catch (Exception ex)
			{
				List<TC.DAL.DataMGT.MarkBookMGR.EnrolmentElementDto> data = null; ;
				return Json(new { data = data, success = false, error = ex.ToString() }, JsonRequestBehavior.AllowGet);
			}
		}

		// Get grade colours
		[HttpPost]
		[ValidateHeaderAntiForgeryToken]
		public async Task<ActionResult> GetMarkbookGradeColours()
		{
			try
			{
				var gradeColours = await GetMarkbookGradeColourData();
				return Json(new { data = gradeColours, success = true, error = "" }, JsonRequestBehavior.AllowGet);
			}
			catch (Exception ex)
			{
				List<object> data = null; ;
				return Json(new { data = data, success = false, error = ex.ToString() }, JsonRequestBehavior.AllowGet);
			}
		}

		// Get tree view for markbook
		[HttpPost]
		[ValidateHeaderAntiForgeryToken]
		public async Task<ActionResult> GetMarkbookTreeview(int groupID, bool getRelatedGroups)
		{
			// Returns before any BL call, so a group id of zero or less never reaches the lookups.
			if (groupID < 1)
			{
				return Json(new { success = false, error = "No group is selected" }, JsonRequestBehavior.AllowGet);
			}

			try
			{
				BL.MarkbookData mbd = new BL.MarkbookData();
				var isMemberOfGroup = mbd.IsUserMemberOfGroup(groupID);
				var isMarkbookLocked = await mbd.GetIsMarkbookLocked(groupID);
				var tvi = await mbd.GetTree(groupID, getRelatedGroups);
				var courseId = await mbd.GetMarkbookCourseOnGroup(groupID);

				var dsp = new BL.DynamicGradeSettings();
				// If the group has no markbook course, courseId has no value and .Value throws;
				// the catch below turns that into an error response.
				var dynamicSetting = await dsp.GetDynamicCriteria(courseId.Value);

				return Json(new  { data = tvi,  dynamicSetting = dynamicSetting, isMemberOfGroup = isMemberOfGroup, isMarkbookLocked = isMarkbookLocked, markBookCourseId = courseId, success = true, error = "" }, JsonRequestBehavior.AllowGet);
			}
			catch (Exception ex)
			{
				return Json(new { success = false, error = ex.ToString() }, JsonRequestBehavior.AllowGet);
			}
		}

		[HttpPost]
		[ValidateHeaderAntiForgeryToken]
		public async Task<ActionResult> SaveStudentMarkbookData(List<MarkbookItem> e, bool autoSave, int courseId)
		{
			// A null list means model binding received no items at all.
			if (e is null)
			{
				return Json(new { success = false, error = "No data sent" });
			}

			return await SaveMarkbookData(e, autoSave, courseId);
		}

		/// <summary>
		/// Validates every item first: type name, uppercase status, the admin-only feedback rule
		/// and numeric format. One bad item rejects the whole batch before anything is written. It
		/// then checks locks and membership and saves in one DAL call. A permission failure returns
		/// a JavaScript redirect, not JSON.
		/// </summary>
		private async Task<ActionResult> SaveMarkbookData(List<MarkbookItem> d, bool autoSave, int courseId)
		{
			string MethodName = ControllerExtensions.PathGet(this, _ClassName);
			var context = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, MethodName, true);

			if (!SecurityHelper.CheckUserAndPermission(context, this, MethodName, TC.DAL.Utils.OGWPermission.Permission.Staff))
			{
				return JavaScript(SecurityHelper.PermissionRedirectURL(this, TC.DAL.Utils.OGWPermission.Permission.Staff));
			}

			var logonDetails = SecurityHelper.GetUserLoginDetails(context);

			foreach (var x in d)
			{
				if (x is null)
				{
					return Json(new { success = false, error = "Nothing to save" });
				}

				// ignoreCase is false, so the type text must match the enum member's case exactly.
				// As with any Enum.TryParse, a numeric string also parses.
				if (Enum.TryParse<TC.DAL.DataMGT.MarkBookMGR.MarkbookType>(x.Type, false, out TC.DAL.DataMGT.MarkBookMGR.MarkbookType eType) == false)
				{
					return Json(new { success = false, error = x.Type + " isnt a valid type (check data attr case)" });
				}

				// make upper case if status
				if (eType is TC.DAL.DataMGT.MarkBookMGR.MarkbookType.Status)
				{
					// The item is changed in place, so the saved status is uppercase and a null
					// status is saved as empty.
					x.Value = x.Value is null ? "" : x.Value.ToUpper();
				}

				// if feedback student or teacher we need to ensure they are an administrator and not a normal staff
				if (eType is TC.DAL.DataMGT.MarkBookMGR.MarkbookType.Feedback || eType is TC.DAL.DataMGT.MarkBookMGR.MarkbookType.FeedbackStudent)
				{
					if (logonDetails.IsAdmin == false)
					{
						return Json(new { success = false, error = "You cannot save feedback you are not an admin" });
					}
				}

				// ensure it fits in the correct type
				switch (eType)
				{
					// The three numeric types share one check. For example, " " becomes null and
					// passes, "12.30" passes, and "12.345" fails on scale.
					case TC.DAL.DataMGT.MarkBookMGR.MarkbookType.Number:
					case TC.DAL.DataMGT.MarkBookMGR.MarkbookType.Points:
					case TC.DAL.DataMGT.MarkBookMGR.MarkbookType.PointsNotRequired:
						{
							// updated to allow for decimal null
							if (string.IsNullOrWhiteSpace(x.Value))
							{
								// blank is okay
								x.Value = null;
							}

							if (IsValidNullOrDecimal192(x.Value) == false)
							{
								return Json(new { success = false, error = StringExtensions.ToTitleCase(x.Type) + " isnt a valid type it must be 19 and 2 decimals only" });
							}
							break;
						}

					default:
						// continue moves on to the next item; nothing follows the switch, so only
						// numeric types get extra validation.
						continue;
				}
			}

			// check we arent locked
			BL.MarkbookData mbd = new BL.MarkbookData();

			// One lookup per distinct group. Items in groups 5, 5 and 7 cause two lock checks, and
			// either group being locked stops the whole save.
			foreach (var gid in d.Select(x => x.GroupID).Distinct())
			{
				if (await mbd.GetIsMarkbookLocked(gid))
				{
					return Json(new { success = false, error = "This markbook is locked" });
				}
			}

			// stop the save if user tries sending data they aren't allowed to save, "hacking" say
			if (logonDetails.IsAdmin == false && d.Select(x => x.GroupID).Distinct().Any(gid => IsUserMemberOfGroup(gid) == false))
			{
				// Reached when a non-admin sends any item whose group is missing from their cached
				// group list; admins skip this check.
				return Json(new { success = false, error = "You are not a member of this group" });
			}

			try
			{
				// The grade rules come from the courseId the client sends, not from the items'
				// groups.
				var dynamicSetting = await new BL.DynamicGradeSettings().GetDynamicCriteria(courseId);

				var sp = SessionHelper.GetSessionParams(context);
				var dalObject = new TC.DAL.DataMGT.MarkBookMGR(sp);

				// so now we reduce all of these calls and set all and all markbook progress tables at once, in one call, cool!!
				var result = await dalObject.SaveMarkbookData(d, logonDetails.UserName, logonDetails.UserId, logonDetails.IsAdmin, sp.AcademicYear, autoSave, dynamicSetting);

				// Dynamic grade values worked out during the save are reshaped into camelCase
				// objects so the client can refresh those cells. It stays null when the DAL
				// returns none.
				object computedData = null;
				if (result.MarkbookDynamicGradeItems is not null)
				{
					computedData = result.MarkbookDynamicGradeItems.Select(item => new { elementId = item.ElementID, enrolmentId = item.EnrolmentID, value = item.Value, type = item.Type }).ToList();
				}


				return Json(new { success = result.Success, error = result.Error, computedData = computedData });
			}
			catch (Exception)
			{
				// Unlike the read endpoints, no exception detail is sent back here.
				return Json(new { success = false });
			}
		}

		/// <summary>
		/// Permission failures here return JSON instead of a redirect. Only admins or markbook
		/// administrators pass, and groupID is checked only after those checks. The response
		/// repeats the requested isLocked, not a value read back from storage.
		/// </summary>
		[HttpPost]
		[ValidateHeaderAntiForgeryToken]
		public async Task<ActionResult> SetMarkbookLock(int groupID, bool isLocked)
		{
			string MethodName = ControllerExtensions.PathGet(this, _ClassName);
			var context = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, MethodName, true);

			if (!SecurityHelper.CheckUserAndPermission(context, this, MethodName, TC.DAL.Utils.OGWPermission.Permission.Staff))
			{
				return Json(new { success = false, error = "Staff permission is required" });
			}

			var logonDetails = SecurityHelper.GetUserLoginDetails(context);

			// Check if user is admin or markbook administrator
			if (logonDetails.IsAdmin == false && logonDetails.IsMarkbookAdministrator == false)
			{
				return Json(new { success = false, error = "Markbook Administrator permission is required" });
			}

			if (groupID < 1)
			{
				return Json(new { success = false, error = "No group is selected" });
			}

			try
			{
				BL.MarkbookData mbd = new BL.MarkbookData();
				var success = await mbd.SetIsMarkbookLocked(groupID, isLocked, logonDetails.UserName);
				return Json(new { success = success, isLocked = isLocked });
			}
			catch (Exception ex)
			{
				return Json(new { success = false, error = ex.Message });
			}
		}

		/// <summary>
		/// No session setup, permission step or try/catch in this action, so exceptions from
		/// GetGroupProgress propagate out of the action.
		/// </summary>
		[HttpPost]
		[ValidateHeaderAntiForgeryToken]
		public async Task<ActionResult> GetMarkbookProgress(int groupID, bool isWithdrawnFiltered)
		{
			if (groupID < 1)
			{
				return Json(new { success = false, error = "Invalid group ID" });
			}

			var mgr = new BL.MarkbookData();
			var progress = await mgr.GetGroupProgress(groupID, isWithdrawnFiltered);

			return Json(new { success = true, progress = progress });
		}



		[HttpPost]
		[ValidateHeaderAntiForgeryToken]
		public async Task<ActionResult> SaveResub(ResubPayload payload)
		{
			// The year comes from the system cache, not session parameters. A date-format
			// exception from SaveResubAsync lands here, and its message becomes the error text.
			try
			{
				// Get selected year
				string YearSelected = Cache.SystemCache.GetSelectedYear();

				// Await the result of the SaveResubAsync task
				var result = await SaveResubAsync(payload, YearSelected);

				// Return a response with success or failure info
				if (result.Success)
				{
					return Json(new { success = true });
				}
				else
				{
					string errorMessage = result.Error;
					return Json(new { success = false, error = errorMessage });
				}
			}
			catch (Exception ex)
			{
				return Json(new { success = false, error = ex.Message });
			}
		}


		/// <summary>
		/// Read-only, so there is no administrator check, and failures return a bare success=false.
		/// </summary>
		[HttpPost]
		[ValidateHeaderAntiForgeryToken]
		public async Task<ActionResult> GetMarkbookFieldsViews()
		{
			try
			{
				var mgr = new BL.MarkbookData();
				var data = await mgr.GetMarkbookVisibleFieldsViewData();
				return Json(new { success = true, data = data });
			}
			catch (Exception)
			{
				return Json(new { success = false });
			}
		}

		/// <summary>
		/// Value must be a non-empty JSON object. That check runs before the try, so exceptions it
		/// raises are not turned into success=false here.
		/// </summary>
		[HttpPost]
		[ValidateHeaderAntiForgeryToken]
		public async Task<ActionResult> InsertMarkbookFieldsViews(TC.DAL.DataMGT.MarkbookVisibleFieldsMGR.MarkbookVisibleFieldOptionDto dto)
		{
			if (!ValidateJsonNotEmpty(dto.Value))
			{
				return Json(new { success = false });
			}

			try
			{
				// Placed inside the try, so a user without rights gets the same plain
				// success=false as any other failure.
				ThrowIfCannotAdministerMarkbook();

				var mgr = new BL.MarkbookData();
				var newId = await mgr.InsertMarkbookVisibleFieldsViewData(dto);
				return Json(new { success = true, newId });
			}
			catch (Exception)
			{
				return Json(new { success = false });
			}
		}

		/// <summary>
		/// Same validation and rights rules as the insert; the manager's boolean becomes the
		/// success flag.
		/// </summary>
		[HttpPost]
		[ValidateHeaderAntiForgeryToken]
		public async Task<ActionResult> SaveMarkbookFieldsViews(TC.DAL.DataMGT.MarkbookVisibleFieldsMGR.MarkbookVisibleFieldOptionDto dto)
		{
			if (!ValidateJsonNotEmpty(dto.Value))
			{
				return Json(new { success = false });
			}

			try
			{
				ThrowIfCannotAdministerMarkbook();

				var mgr = new BL.MarkbookData();
				var updated = await mgr.SaveMarkbookVisibleFieldsViewData(dto);
				return Json(new { success = updated });
			}
			catch (Exception)
			{
				return Json(new { success = false });
			}
		}

		/// <summary>
		/// Uses the standard MVC form antiforgery attribute instead of
		/// ValidateHeaderAntiForgeryToken, so the token has to arrive in the posted form.
		/// </summary>
		[ValidateAntiForgeryToken]
		[HttpPost]
		public async Task<ActionResult> DeleteMarkbookFieldsView(int id)
		{
			try
			{
				ThrowIfCannotAdministerMarkbook();

				var mgr = new BL.MarkbookData();
				var deleted = await mgr.DeleteMarkbookVisibleFieldsView(id);
				return Json(new { success = deleted });
			}
			catch
			{
				return Json(new { success = false });
			}
		}



		// --- Non api functions ---

		private static bool ValidateJsonNotEmpty(string json)
		{
			// Examples: whitespace returns false, "{}" gives an empty dictionary and returns
			// false, "null" gives null and returns false, and {"a":1} returns true. Text that is
			// not a JSON object makes Deserialize throw.
			if (string.IsNullOrWhiteSpace(json))
				return false;

			var serializer = new System.Web.Script.Serialization.JavaScriptSerializer();
			var data = serializer.Deserialize<Dictionary<string, object>>(json);

			if (data == null || data.Count == 0)
				return false;

			return true;
		}

		// Used just on markbook pages to check if has student or is admin
		private bool IsUserMemberOfGroup(int groupID)
		{
			string MethodName = ControllerExtensions.PathGet(this, _ClassName);

			// Passes false as the third flag, where the other callers pass true.
			var context = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, MethodName, false);

			// session not include on this in case we need to set a new group according to a fucked up session, so we ignore it
			var sid = SessionHelper.GetSessionId(context);

			var connstring = this.GetConnectionString();

			var dto = ConfigHelper.GetDataLoadTimeoutSeconds();

			// Membership rests solely on whether the cached group list for this context contains
			// groupID; Any() already yields the bool.
			return Cache.DataCache.Groups.GetAllMyGroups(context).Where(x => x.GroupID == groupID).Any() == true;
		}

		/// <summary>
		/// Order matters: permission gate, lock, id check, date parsing, dynamic settings, date
		/// rules, then Resubmit. Each failure returns a Result with Success false instead of
		/// throwing, except a bad date or a missing course, which throw. Session parameters use the
		/// SaveData timeout type.
		/// </summary>
		private async Task<TC.DAL.DataMGT.MarkBookMGR.Result> SaveResubAsync(ResubPayload payload, string selectedYear)
		{
			string MethodName = ControllerExtensions.PathGet(this, _ClassName);
			var context = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, MethodName, true);

			var sp = SessionHelper.GetSessionParams(context, MGRHelper.TimeoutTypes.SaveData);

			var dalObject = new TC.DAL.DataMGT.MarkBookMGR(sp);

			var logonDetails = SecurityHelper.GetUserLoginDetails(context);

			// staff only, members of the group unless admin, and only admins may change student feedback
			if (!SecurityHelper.CheckUserAndPermission(context, this, MethodName, TC.DAL.Utils.OGWPermission.Permission.Staff)
				|| (logonDetails.IsAdmin == false && (IsUserMemberOfGroup(payload.GroupId) == false
					|| (payload.FeedbackStudent ?? "") != ((await dalObject.GetEnrolmentElementById(payload.EnrolmentElementId)).TryGetValue("FeedbackStudent", out object storedFeedback) ? storedFeedback as string ?? "" : ""))))
			{
				// Staff permission is always required. Non-admins must also belong to the group
				// and leave FeedbackStudent equal to the stored value, read from the element's
				// dictionary, where a missing key or non-string counts as "". For example, null
				// sent against null stored passes, but "Good" against "" is refused.
				// Short-circuiting means the stored value is fetched only for non-admin members.
				return new TC.DAL.DataMGT.MarkBookMGR.Result
				{
					Success = false,
					Error = "You do not have permission to save this",
				};
			}

			// Check if the markbook is locked for this group
			BL.MarkbookData mbd = new BL.MarkbookData();
			// Checked after permission, so unauthorised users get the permission error even on a
			// locked markbook.
			if (await mbd.GetIsMarkbookLocked(payload.GroupId))
			{
				var errorResult = new TC.DAL.DataMGT.MarkBookMGR.Result
				{
					Success = false,
					Error = "This markbook is locked",
				};
				return errorResult;
			}

			// This runs after the permission gate has already used EnrolmentElementId to look up
			// stored feedback.
			if (payload.EnrolmentElementId < 1)
			{
				var errorResult = new TC.DAL.DataMGT.MarkBookMGR.Result
				{
					Success = false,
					Error = "EnrolmentElementId is zero on server",
				};
				return errorResult;
			}

			// Process and parse the dates
			DateTime? actualDateMarked = ParseNullableDate(payload.DateMarked);

			// These dates are parsed before validation because the rules below depend on
			// DateMarked and DateSubmitted. A malformed string throws here, before anything is
			// saved.
			DateTime? dateExpected = ParseNullableDate(payload.DateExpected);
			DateTime? dateSet = ParseNullableDate(payload.DateSet);
			DateTime? dateSubmitted = ParseNullableDate(payload.DateSubmitted);

			// Grade mode changes on some courses so this is required to use the correct method
			var courseId = await mbd.GetMarkbookCourseOnGroup(payload.GroupId);
			// .Value throws when the group has no markbook course, and SaveResub reports that as
			// an error.
			var dsp = new BL.DynamicGradeSettings();
			var dynamicSetting = await dsp.GetDynamicCriteria(courseId.Value);

			// Perform validations
			if (dynamicSetting.IsEnabled && dateSubmitted == null && actualDateMarked == null)
			{
				// With dynamic grading, either date meets the rule; for example, a submitted date
				// with no marked date passes.
				var errorResult = new TC.DAL.DataMGT.MarkBookMGR.Result
				{
					Success = false,
					Error = "Dynamic grade is set. Date marked or date submitted fields are required",
				};
				return errorResult;
			}

			if (dynamicSetting.IsEnabled == false && actualDateMarked == null)
			{
				// Without dynamic grading, DateMarked is required whether or not DateSubmitted is
				// set.
				var errorResult = new TC.DAL.DataMGT.MarkBookMGR.Result
				{
					Success = false,
					Error = "Date Marked is not valid",
				};
				return errorResult;
			}

			// Parsed after validation, but a malformed value here still throws before Resubmit
			// runs.
			DateTime? userDefinedDate1 = ParseNullableDate(payload.UserDefinedDate1);
			DateTime? userDefinedDate2 = ParseNullableDate(payload.UserDefinedDate2);
			DateTime? feedbackStudentDateUpdated = ParseNullableDate(payload.FeedbackStudentDateUpdated);

			// Call the Resubmit method with the parsed dates
			var result = await dalObject.Resubmit(
				payload.EnrolmentElementId,
				payload.Complete,
				payload.Grade,
				payload.Points,
				actualDateMarked,
				payload.Comment,
				logonDetails.UserName,
				logonDetails.UserId,
				userDefinedDate1,
				userDefinedDate2,
				payload.UserDefinedStringShort1,
				payload.UserDefinedStringShort2,
				payload.UserDefinedStringLong1,
				payload.UserDefinedStringLong2,
				payload.FeedbackStudent,
				payload.UserDefinedCheck1,
				payload.UserDefinedCheck2,
				payload.UserDefinedNumeric1,
				payload.UserDefinedNumeric2,
				dateExpected,
				dateSubmitted,
				dateSet,
				feedbackStudentDateUpdated,
				selectedYear,
				payload.GroupId,
				payload.SystemGenList
			);

			// Resubmit's outcome is returned unchanged for SaveResub to map to JSON. The author
			// passed to it is the session login's name and id.
			return result;
		}

		/// <summary>
		/// Builds its own session context and manager and passes the element ids straight to the
		/// DAL.
		/// </summary>
		private async Task<List<TC.DAL.DTO.StudentMarkBook>> GetMarkbookGridDataAsync(List<int> elementId, int groupID, bool getRelatedGroups)
		{
			string MethodName = ControllerExtensions.PathGet(this, _ClassName);
			var context = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, MethodName, true);

			var dalObject = new TC.DAL.DataMGT.MarkBookMGR(SessionHelper.GetSessionParams(context));

			return await dalObject.GetMarkbookgradesAsync(elementId, groupID, getRelatedGroups);
		}

		private async Task<List<object>> GetMarkbookGradeColourData()
		{
			string MethodName = ControllerExtensions.PathGet(this, _ClassName);
			var context = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, MethodName, true);

			var dalObject = new TC.DAL.DataMGT.MarkBookMGR(SessionHelper.GetSessionParams(context));

			// Like the other private loaders, a fresh context and manager are made for each call.
			return await dalObject.GetElementGradeColours();
		}

		private async Task<(List<Tuple<TC.DAL.DataMGT.MarkBookMGR.MarkbookMain>> markbookMainList, TC.DAL.DataMGT.MarkBookMGR.PersonalDetails studentDetails)> GetMarkbookResubData(int elementId, int enrolmentID)
		{
			string MethodName = ControllerExtensions.PathGet(this, _ClassName);
			var context = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, MethodName, true);

			var dalObject = new TC.DAL.DataMGT.MarkBookMGR(SessionHelper.GetSessionParams(context));

			return await dalObject.GetMarkbookResub(elementId, enrolmentID);
		}

		// make sure we can handle dates
		private DateTime? ParseNullableDate(string dateValue)
		{
			// The format is exactly dd/MM/yy and uses the current culture because the provider is
			// null, so "/" means that culture's date separator. A day or month without a leading
			// zero, or a four-digit year, fails.
			if (!string.IsNullOrEmpty(dateValue) &&
				DateTime.TryParseExact(dateValue, "dd/MM/yy", null, System.Globalization.DateTimeStyles.None, out DateTime result))
			{
				return result;
			}

			// We cant determine a ddmmyy
			if (!string.IsNullOrEmpty(dateValue))
			{
				// Empty or null input gives null. Any other unparseable text throws a plain
				// Exception, which callers turn into an error response.
				throw new Exception("Date is incorrect format");
			}

			return null;
		}

		// value must fit 16 whole digits with at most 2 decimal places
		private bool IsValidNullOrDecimal192(string input)
		{

			if (string.IsNullOrWhiteSpace(input))
				return true;  // Treat null or whitespace as valid

			// Parsing uses the current culture, and trailing zeros are kept in the scale. "12.30"
			// has scale 2 and passes, while "12.300" has scale 3 and fails even though the value
			// is equal.
			if (decimal.TryParse(input, out decimal value))
			{
				// The bounds allow 16 whole digits and 2 decimals, so 10000000000000000 is
				// rejected on range.
				decimal maxValue = 9999999999999999.99m;
				decimal minValue = -9999999999999999.99m;
				return value >= minValue && value <= maxValue && HasTwoOrFewerDecimalPlaces(value); // Check range and decimal be less than 2
			}

			return false; // Parsing failed
		}

		// helper to process decimals
		private bool HasTwoOrFewerDecimalPlaces(decimal number)
		{
			int[] bits = decimal.GetBits(number);
			// For 12.30m the flags word is 0x00020000, which gives scale 2.
			int scale = (bits[3] >> 16) & 0xFF; // Scale is held in bits 16-23 of the flags
			return scale <= 2;
		}

		// only admins and markbook administrators may change field views
		private void ThrowIfCannotAdministerMarkbook()
		{
			// Throws instead of returning a result; every caller catches it and answers
			// success=false.
			string MethodName = ControllerExtensions.PathGet(this, _ClassName);
			var context = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, MethodName, true);
			var logonDetails = SecurityHelper.GetUserLoginDetails(context);

			if (!logonDetails.IsAdmin && !logonDetails.IsMarkbookAdministrator)
			{
				throw new Exception("User cannot administer the markbook");
			}
		}
	}
}
