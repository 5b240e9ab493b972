/*
 * Serves the markbook screen and its audit page. Markbook_Partial first initialises the session
 * context and then checks the staff permission and the product licence. It then builds the group
 * dropdown and fills the ViewBag with user rights, element colours, system flags and the lock
 * state for the view. Audit lets admins through and requires non-admins to pass a positive group
 * they belong to. The private helpers read flags from SystemFlagsCache.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Linq;
using System.Runtime.CompilerServices;
using System.Threading.Tasks;
using System.Web;
using System.Web.Mvc;
using Microsoft.CSharp.RuntimeBinder;
using Newtonsoft.Json;
using BrileDor.BL;
using BrileDor.BL.Extensions;
using BrileDor.Cache;
using BrileDor.Helpers;
using TC.DAL.DataMGT.DTO;
using static TC.DAL.DataMGT.MarkBookMGR;
using TC.DAL.Utils;

namespace BrileDor.Controllers;

public class MarkbookController : Controller
{
	/// <summary>
	/// Built once, when the type is initialised, from the declaring type of the running frame.
	/// PathGet uses it to form each action's path.
	/// </summary>
	private static string _ClassName = StringUtils.ShortenFullNamespace(new StackFrame().GetMethod().DeclaringType.FullName);

	private static TC.DAL.Utils.OGWPermission.Permission _StaffPermission = TC.DAL.Utils.OGWPermission.Permission.Staff;

	private static TC.DAL.Utils.OGWPermission.Permission _StudentPermission = TC.DAL.Utils.OGWPermission.Permission.Student;

	[HttpPost]
	public async Task<ActionResult> Markbook_Partial(int? groupID)
	{
		string path = this.PathGet(_ClassName);
		System.Web.HttpContext context = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, path, false, "", "");
		TC.DAL.Utils.OGWPermission.CallType callType = TC.DAL.Utils.OGWPermission.CallType.Ajax;
		// The call type is Ajax, so a failed check returns a JavaScript redirect instead of a
		// page.
		if (!SecurityHelper.CheckUserAndPermission(context, this, path, _StaffPermission))
		{
			return JavaScript(SecurityHelper.PermissionRedirectURL(this, _StaffPermission, callType));
		}
		TC.DAL.Utils.OGWPermission.Products product = TC.DAL.Utils.OGWPermission.Products.Markbook;
		string settingName = SystemSettingsHelper.SystemSettingName.WebPlusMarkbookDisplay.ToString();
		if (!SecurityHelper.CheckLicenceProductOk(context, this, path, product, settingName))
		{
			return JavaScript(SecurityHelper.LicenceRedirectURL(this, product, callType));
		}
		List<TeachingGroupDTO> groups = new List<TeachingGroupDTO>();
		string placeholder = "";
		int selectedGroupID = -1;
		MarkbookData markbookData = new MarkbookData();
		TeachingGroupListDTO groupList = markbookData.GetGroups();
		if (groupList.Success)
		{
			groups = groupList.DTOlist;
			// An explicit positive groupID wins over the list contents, even if that ID is not in
			// the list.
			if (groupID.HasValue && groupID > 0)
			{
				selectedGroupID = groupID.Value;
				placeholder = "";
			}
			else if (groupList.DTOlist.Any())
			{
				// With three groups, nothing is preselected and the "No Group Selected" entry is
				// shown. With exactly one group, its ID is selected directly and no placeholder is
				// added.
				if (groups.Count > 1)
				{
					selectedGroupID = 0;
					placeholder = "--- No Group Selected ---";
				}
				else
				{
					selectedGroupID = groupList.DTOlist.First().GroupID;
					placeholder = "";
				}
			}
			else
			{
				selectedGroupID = 0;
				placeholder = "--- No Groups Found ---";
			}
		}
		else
		{
			selectedGroupID = 0;
			placeholder = "--- No Groups Found ---";
			TraceHelper.TraceNonError(context, path, "Unable to load Groups list: " + groupList.ErrMsg);
		}
		// The inserted entry has GroupID 0, which matches selectedGroupID 0, so the dropdown shows
		// the placeholder text as the current choice.
		if (!string.IsNullOrEmpty(placeholder))
		{
			groups.Insert(0, new TeachingGroupDTO
			{
				GroupID = 0,
				GroupCode = placeholder,
				GroupTitle = ""
			});
		}
		base.ViewBag.GroupID = selectedGroupID;
		base.ViewBag.ShowGroupDropdown = true;
		base.ViewBag.MarkbookGroupsList = groups;
		UserDetsDTO user = SecurityHelper.GetUserLoginDetails(context);
		List<EnrolmentElementFieldDisplay> visibleFields = await markbookData.GetVisibleFieldConfig();
		List<ElementType> elementTypes = await markbookData.GetMarkbookElementType();
		base.ViewBag.Visible1 = JsonConvert.SerializeObject(visibleFields);
		// SingleOrDefault throws if two element types share a description. A null list or no match
		// falls back to the fixed colour.
		base.ViewBag.UnitColour = elementTypes?.Where(x => x.Description == "Unit").SingleOrDefault()?.ElementBackgroundColour ?? "red";
		base.ViewBag.AssessmentColour = elementTypes?.Where(x => x.Description == "Assessment").SingleOrDefault()?.ElementBackgroundColour ?? "blue";
		base.ViewBag.CriteriaColour = elementTypes?.Where(x => x.Description == "Criteria").SingleOrDefault()?.ElementBackgroundColour ?? "green";
		base.ViewBag.ElementType = JsonConvert.SerializeObject(elementTypes);
		// Membership is still checked when selectedGroupID is 0. The result goes to the view as
		// the lowercase string "true" or "false".
		base.ViewBag.IsUserMemberOfGroup = markbookData.IsUserMemberOfGroup(selectedGroupID).ToString().ToLower();
		base.ViewBag.UserID = user.UserId;
		base.ViewBag.IsAdmin = user.IsAdmin;
		base.ViewBag.StaffID = user.StaffIDInt;
		bool canAdminister = user.IsAdmin || user.IsMarkbookAdministrator;
		bool onlyAdministratorsCanCreate = GetOnlyMarkbookAdministratorsCanCreateMarkbook();
		base.ViewBag.CanAdministerMarkbook = canAdminister;
		// Building is allowed when the flag is off, or when the user is an admin or a markbook
		// administrator.
		base.ViewBag.CanBuildMarkbook = !onlyAdministratorsCanCreate || canAdminister;
		// The && short-circuits, so the lock lookup is skipped when no group is selected and the
		// value is false.
		base.ViewBag.IsMarkbookLocked = selectedGroupID > 0 && await markbookData.GetIsMarkbookLocked(selectedGroupID);
		base.ViewBag.StaffCanEditOthers = await GetStaffCanEditOthersSetting();
		base.ViewBag.MarkbookDefaultAutoSave = await GetMarkbookDefaultAutoSave();
		Dictionary<string, string> colours = await markbookData.GetMarkbookCompleteCheckColoursAsync();
		string backColourKey = SystemSettingsHelper.SystemSettingName.WebPlusMarkbookCompleteBgdColour.ToString();
		// A missing colour key leaves the ViewBag value null.
		base.ViewBag.CompleteBackColour = colours.ContainsKey(backColourKey) ? colours[backColourKey] : null;
		string foreColourKey = SystemSettingsHelper.SystemSettingName.WebPlusMarkbookCompleteTickColour.ToString();
		base.ViewBag.CompleteForeColour = colours.ContainsKey(foreColourKey) ? colours[foreColourKey] : null;
		return View();
	}

	/// <summary>
	/// Contains no await, so it completes synchronously. A missing flag throws here, whereas
	/// GetOnlyMarkbookAdministratorsCanCreateMarkbook treats a missing flag as false.
	/// </summary>
	private async Task<string> GetStaffCanEditOthersSetting()
	{
		SystemFlagDTO d = SystemFlagsCache.GetSystemFlagByID((int)SystemFlagsCache.SystemSettingFlags.MarkbookCanEditMarksRecordedByOthers);
		if (d == null)
		{
			throw new Exception("Cannot find SystemSettingFlag ID 29");
		}
		// The bool becomes "true" or "false" for use in script.
		return d.FlagValue.ToString().ToLower();
	}

	private async Task<string> GetMarkbookDefaultAutoSave()
	{
		SystemFlagDTO d = SystemFlagsCache.GetSystemFlagByID((int)SystemFlagsCache.SystemSettingFlags.MarkbookDefaultAutoSave);
		if (d == null)
		{
			throw new Exception("Cannot find SystemSettingFlag ID 30");
		}
		return d.FlagValue.ToString().ToLower();
	}

	private bool GetOnlyMarkbookAdministratorsCanCreateMarkbook()
	{
		return SystemFlagsCache.GetSystemFlagByID((int)SystemFlagsCache.SystemSettingFlags.OnlyMarkbookAdministratorsCanCreateMarkbook)?.FlagValue ?? false;
	}

	[HttpGet]
	public async Task<ActionResult> Audit(int? groupID)
	{
		bool flag = SecurityHelper.IsAdmin(this.PathGet(_ClassName));
		// A null or negative groupID is normalised to 0.
		if (!groupID.HasValue || groupID < 0)
		{
			groupID = 0;
		}
		if (!flag && groupID == 0)
		{
			throw new Exception("You dont have the required permission");
		}
		if (!flag && !new MarkbookData().IsUserMemberOfGroup(groupID.Value))
		{
			throw new Exception("You dont have the required permission to view this group");
		}
		base.ViewBag.GroupID = groupID;
		// Sent as the integer 1 or 0 rather than a bool.
		base.ViewBag.Admin = flag ? 1 : 0;
		return View();
	}
}
