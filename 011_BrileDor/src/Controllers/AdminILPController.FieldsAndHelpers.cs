/*
 * These are the shared lookups and helpers for the ILP designer actions. Most loaders read a DTO
 * list from an ILPMaintMGR or a SystemMaintMGR, may drop inactive rows, and map each row to a view
 * model. Some loaders can also put a placeholder row with ID -1 at the front. The copy procedure
 * returns strings of the form "id:message", which ExtractID and ExtractMsg split into their two
 * parts. LoadControlPermissionsAsColumns turns permission rows into a grid with one row per group,
 * filling the numbered columns of the view model by reflection through Set.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Web.Mvc;
using BrileDor.Models;
using TC.DAL.DataMGT;
using TC.DAL.DataMGT.DTO;
using TC.DAL.Utils;
using TC.DAL.Extensions;
using static TC.DAL.Utils.OGWPermission;
using static TC.DALHelpers.MGRHelper;

namespace BrileDor.Controllers
{
    /// <summary>
    /// Fields and shared helpers of the ILP designer: the lists behind its drop-downs, the draft copy of a live page,
    /// and the "id:message" results of the copy procedure.
    /// </summary>
    public partial class AdminILPController : Controller
    {
        private static string _ClassName = StringUtils.ShortenFullNamespace(typeof(AdminILPController).FullName);
        private static Permission _StaffPermission = Permission.Staff;
        private static Permission _AdminPermission = Permission.Admin;
        /// <summary>
        /// These are instance fields, unlike the static ones above, so each controller instance
        /// gets its own copy of these messages.
        /// </summary>
        private string _MissingAcademicYearMsg = "Academic Year is missing";
        private string _MissingStaffIdMsg = "Staff ID is missing";

        private static BaseViewModel Fail(string msg) => BaseViewModel.BaseViewModelError(msg);

        private static int GetDraftPageId(ILPMaintMGR mgr, int livePageId) => mgr.GetDraftPageId(livePageId);

        private static BaseDTO DiscardDraftPage(ILPMaintMGR mgr, int userId, int livePageId) => mgr.DiscardPage(userId, livePageId);

        private static string CopyLiveToDraft(ILPMaintMGR mgr, int userId, int livePageId) => mgr.CopyLiveToDraft(userId, livePageId);

        /// <summary>"12" or "12:text" gives 12; an error such as "-99:SQL Timed out" gives -99.</summary>
        private static int ExtractID(string result)
        {
            // Split always yields at least one element, so indexing [0] is valid even with no
            // colon. A null input, or a prefix that is not a number such as "abc:x", makes
            // TryParse fail and leaves id at 0.
            int.TryParse((result ?? "").Split(':')[0].Trim(), out int id);
            return id;
        }

        private static string ExtractMsg(string result)
        {
            // With no colon the input comes back unchanged, so null stays null. "-99:SQL Timed
            // out" gives "SQL Timed out".
            int i = (result ?? "").IndexOf(':');
            return i < 0 ? result : result.Substring(i + 1).Trim();
        }

        /// <summary>On failure the list holds one item whose IsSuccess is false and which carries the messages.</summary>
        private static List<ILPMaintCategoryViewModel> LoadCategoriesList(ILPMaintMGR mgr, bool includeInactive)
        {
            ILPMaintCategoryListDTO dto = mgr.LoadCategoryData();
            // The error is returned inside the list rather than thrown, so callers must check
            // IsSuccess on the first item before using the list.
            if (!dto.Success)
                return new List<ILPMaintCategoryViewModel> { new ILPMaintCategoryViewModel { IsSuccess = false, ErrorMsg = dto.ErrMsg, FriendlyMsg = dto.FriendlyMsg } };
            // With includeInactive false, only active categories are kept; with true, every
            // category is kept.
            return dto.DTOlist.Where(c => includeInactive || c.IsActive).Select(c => new ILPMaintCategoryViewModel
            {
                IsSuccess = true, ID = c.ID, Name = c.Category, Description = c.Description, HeadingColour = c.HeadingColour,
                OrderBy = c.OrderBy, IsActive = c.IsActive, FlexiblePageCount = c.FlexiblePageCount, FixedPageCount = c.FixedPageCount
            }).ToList();
        }

        private static List<ListItemViewModel> ToListItems(IEnumerable<ListItemViewModel> items, bool addPleaseSelect, string pleaseSelectText = "Please Select...")
        {
            var list = new List<ListItemViewModel>();
            // The placeholder always goes first with IdValue -1, so the code can tell it apart
            // from real rows.
            if (addPleaseSelect) list.Add(new ListItemViewModel { IdValue = -1, TextValue = pleaseSelectText });
            list.AddRange(items);
            return list;
        }

        private List<ListItemViewModel> LoadCategoriesDDL(ILPMaintMGR mgr, bool addPleaseSelect, bool includeInactive)
        {
            // Unlike LoadCategoriesList, this method does not check dto.Success and uses DTOlist
            // directly.
            ILPMaintCategoryListDTO dto = mgr.LoadCategoryData();
            return ToListItems(dto.DTOlist.Where(c => includeInactive || c.IsActive).Select(c => new ListItemViewModel { IdValue = c.ID, TextValue = c.Category, Cargo1 = c.HeadingColour }), addPleaseSelect);
        }

        private List<ListItemViewModel> LoadFrequenciesDDL(ILPMaintMGR mgr, bool includeInactive)
        {
            ILPMaintCategoryListDTO dto = mgr.LoadFrequencyData();
            return dto.DTOlist.Where(c => includeInactive || c.IsActive).Select(c => new ListItemViewModel { IdValue = c.ID, TextValue = c.Category }).ToList();
        }

        private static List<ListItemViewModel> LoadControlTypesDDL(ILPMaintMGR mgr, bool addPleaseSelect, string pleaseSelectText)
        {
            // The manager adds the placeholder row itself from the two arguments, so this method
            // only copies the fields across.
            return mgr.LoadControlTypeData(addPleaseSelect, pleaseSelectText).DTOlist
                .Select(d => new ListItemViewModel { IdValue = d.IdValue, TextValue = d.TextValue, DisplayValue = d.DisplayValue, Cargo1 = d.Cargo1, Cargo2 = d.Cargo2 }).ToList();
        }

        /// <summary>
        /// Grid controls use exactly the same control-type list as ordinary controls.
        /// </summary>
        private static List<ListItemViewModel> LoadGridControlTypesDDL(ILPMaintMGR mgr, bool addPleaseSelect, string pleaseSelectText) => LoadControlTypesDDL(mgr, addPleaseSelect, pleaseSelectText);

        private List<SecurityPermissionGroupViewModel> LoadPermissionGroupsDDL(ILPMaintMGR mgr)
        {
            // ID and PermissionGroupID both take the group's ID, so either property can serve as
            // the key.
            return mgr.LoadPermissionGroups().DTOlist.Select(g => new SecurityPermissionGroupViewModel
            {
                ID = g.PermissionGroupID, PermissionGroupID = g.PermissionGroupID, PermissionGroupTypeID = g.PermissionGroupTypeID,
                PermissionGroupName = g.PermissionGroupName, IsActive = g.IsActive, IsSuccess = true
            }).ToList();
        }

        private List<SecurityPermissionTypeViewModel> LoadPermissionTypesDDL(ILPMaintMGR mgr, bool addPleaseSelect = false)
        {
            var list = mgr.LoadPermissionTypes().DTOlist.Select(t => new SecurityPermissionTypeViewModel { ID = t.ID, PermissionTypeName = t.PermissionTypeName, IsSuccess = true }).ToList();
            if (addPleaseSelect) list.Insert(0, new SecurityPermissionTypeViewModel { ID = -1, PermissionTypeName = "Please Select..." });
            return list;
        }

        /// <summary>One row per permission group, with the permission types in columns 1-10, ticked where the draft control grants them.</summary>
        private List<ILPControlPermissionViewModel> LoadControlPermissionsAsColumns(ILPMaintMGR mgr, int draftControlID)
        {
            var list = new List<ILPControlPermissionViewModel>();
            // Only the first ten types are kept because the view model has numbered properties for
            // columns 1 to 10. A higher number would make Set fail to find a property.
            List<SecurityPermissionTypeViewModel> types = LoadPermissionTypesDDL(mgr).Take(10).ToList();
            ILPMaintPagePermissionListDTO pdto = mgr.LoadControlPermissions(draftControlID);
            // If loading the grants fails, the caller gets an empty grid rather than an error
            // item.
            if (!pdto.Success) return list;
            foreach (var group in LoadPermissionGroupsDDL(mgr))
            {
                var vm = new ILPControlPermissionViewModel { ID = group.PermissionGroupID, ControlID = draftControlID, PermissionGroupID = group.PermissionGroupID, PermissionGroupName = group.PermissionGroupName };
                // For example, take types [ID 5, ID 7] and a grant with ID 42 for this group on
                // type 7. Then PermissionTypeID1=5 and PermissionTypeID2=7, and only column 2 gets
                // PermissionID2=42 and PermissionTypeValue2=true.
                for (int n = 1; n <= types.Count; n++)
                {
                    Set(vm, "PermissionTypeID" + n, types[n - 1].ID);
                    Set(vm, "PermissionTypeName" + n, types[n - 1].PermissionTypeName);
                    // Unticked columns keep the default values of the view model; if several rows
                    // match, only the first is used.
                    var granted = pdto.DTOlist.FirstOrDefault(p => p.PermissionGroupID == group.PermissionGroupID && p.PermissionTypeID == types[n - 1].ID);
                    if (granted != null)
                    {
                        Set(vm, "PermissionID" + n, granted.ID);
                        Set(vm, "PermissionTypeValue" + n, true);
                    }
                }
                list.Add(vm);
            }
            return list;
        }

        /// <summary>
        /// The property is looked up by name at run time. A missing name makes GetProperty return
        /// null, which throws NullReferenceException, and a value of the wrong type makes SetValue
        /// throw.
        /// </summary>
        private static void Set(object target, string property, object value) => target.GetType().GetProperty(property).SetValue(target, value);

        private static List<SystemMaintDataSourceViewModel> LoadDataSourcesDDL(SessionParams sessionParams, bool addPleaseSelect = false, bool includeInactive = true)
        {
            // Here includeInactive defaults to true, so inactive data sources are listed unless
            // the caller asks otherwise. A source with a null or empty connection string is marked
            // IsLocal.
            var list = new SystemMaintMGR(sessionParams).LoadDataSourcesData().DTOlist.Where(d => includeInactive || d.IsActive)
                .Select(d => new SystemMaintDataSourceViewModel { ID = d.ID, Name = d.Name, ConnectionString = d.ConnectionString, IsLocal = string.IsNullOrEmpty(d.ConnectionString), IsActive = d.IsActive }).ToList();
            if (addPleaseSelect) list.Insert(0, new SystemMaintDataSourceViewModel { ID = -1, Name = "Please Select..." });
            return list;
        }

        private static List<SystemMaintImageViewModel> LoadImagesDDL(SessionParams sessionParams, bool addPleaseSelect, bool includeInactive)
        {
            var list = new SystemMaintMGR(sessionParams).LoadImagesData().DTOlist.Where(d => includeInactive || d.IsActive)
                .Select(d => new SystemMaintImageViewModel { ID = d.ID, Name = d.Name, ImageString = d.Image == null ? "" : Convert.ToBase64String(d.Image), IsActive = d.IsActive }).ToList();
            if (addPleaseSelect) list.Insert(0, new SystemMaintImageViewModel { ID = -1, Name = "Please Select..." });
            return list;
        }

        /// <summary>Date formats a control can show; IdValue is the order, TextValue the .NET format string, Cargo1 an example.</summary>
        private static List<ListItemViewModel> LoadDateFormatsDDL(SessionParams sessionParams, bool addPleaseSelect)
            => FormatList(addPleaseSelect, DateExtensions.GetOnegradeDateFormat(), "dd/MM/yyyy", "dd-MMM-yyyy", "d MMMM yyyy", "yyyy-MM-dd");

        private static List<ListItemViewModel> LoadTimeFormatsDDL(SessionParams sessionParams, bool addPleaseSelect)
            => FormatList(addPleaseSelect, DateExtensions.GetOnegradeTimeFormat(), "HH:mm", "HH:mm:ss", "h:mm tt");

        private static List<ListItemViewModel> FormatList(bool addPleaseSelect, params string[] formats)
        {
            // Formatting one fixed sample moment gives every format an example that can be
            // compared side by side. ToString uses the current culture for month and AM/PM names.
            var example = new DateTime(2025, 1, 31, 14, 5, 0);
            // Distinct removes the default format if it is the same as one of the fixed ones, and
            // IDs are given after that, from 1. So a default equal to "dd/MM/yyyy" leaves four
            // date formats with IDs 1 to 4.
            return ToListItems(formats.Distinct().Select((f, i) => new ListItemViewModel { IdValue = i + 1, TextValue = f, Cargo1 = example.ToString(f) }), addPleaseSelect);
        }
    }
}
