/*
 * Builds the two admin maintenance pages for the ILP product, each a GET action on a partial MVC
 * controller. Both actions run the same gate in order: session initialisation, then a staff
 * permission check, then an admin permission check, then an ILP licence check. Each failure
 * returns its own redirect. Only when every check passes and a selected year is cached does an
 * ILPMaintMGR, built from the session params, feed dropdown lists and up to ten numbered
 * permission-type slots into ViewBag and ViewData. MaintILPPages loads many more lists than
 * MaintILPFixedPages, plus markbook categories, and both return the default view with a fresh tick
 * value.
 */
using System;
using System.Collections.Generic;
using System.Web;
using System.Web.Mvc;
using static TC.DAL.Utils.OGWPermission;
using BrileDor.Helpers;
using BrileDor.BL.Extensions;
using TC.DAL.DataMGT;

namespace BrileDor.Controllers
{
    public partial class AdminILPController : Controller
    {
        // GET: /AdminILP/

        [HttpGet]
        public ActionResult MaintILPPages(int categoryID = 0)
        {
            //preliminary - get user details
            string pathGet = this.PathGet(_ClassName);

            //do security check, check we have valid session and appyear list
            HttpContext context = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, pathGet);

            //set the permission object for the call
            CallType callType = CallType.Action;

            // Staff is checked before admin so that a user without staff rights goes to the login
            // page, while a staff user who lacks admin rights gets the permission redirect
            // instead.
            if (SecurityHelper.CheckUserAndPermission(context, this, pathGet, _StaffPermission) == false)
            {
                return RedirectToAction("Index", "Login");
            }
            else if (SecurityHelper.CheckUserAndPermission(context, this, pathGet, _AdminPermission) == false)
            {
                return Redirect(SecurityHelper.PermissionRedirectURL(this, _AdminPermission, callType));
            }
            else if (SecurityHelper.CheckLicenceProductOk(context, this, pathGet, Products.ILP) == false)
            {
                return Redirect(SecurityHelper.LicenceRedirectURL(this, Products.ILP, callType));
            }
            else
            {
                // If no year is selected, no list is placed in ViewBag or ViewData, yet the view
                // is still returned below, so the view must render with those keys missing.
                string myYear = Cache.SystemCache.GetSelectedYear();
                if (!string.IsNullOrEmpty(myYear))
                {
                    // The same session params feed the manager and the date, time, image and
                    // data-source loaders, which take them directly rather than the manager.
                    TC.DALHelpers.MGRHelper.SessionParams mySessionParams = SessionHelper.GetSessionParams(context);
                    ILPMaintMGR mi = new ILPMaintMGR(mySessionParams);

                    ViewBag.CategoryID = categoryID;
                    ViewBag.ILPMaintControlFontsizes = LoadLabelFontSizesDDL();
                    ViewBag.ILPMaintControlPositions = LoadLabelPositionsDDL();
                    ViewBag.ILPMaintControlWidths = LoadControlWidthsDDL();
                    ViewBag.ILPMaintOperators = LoadFilterOperatorsDDL();
                    ViewBag.ILPMaintFixedValues = LoadFilterFixedValuesDDL();
                    ViewBag.ILPMaintAndOr = LoadFilterAndOrDDL();
                    ViewBag.ILPMaintDateFormats = LoadDateFormatsDDL(mySessionParams, false);
                    ViewBag.ILPMaintTimeFormats = LoadTimeFormatsDDL(mySessionParams, false);
                    ViewBag.ILPMaintImages = LoadImagesDDL(mySessionParams, true, false);
                    ViewBag.ILPMaintDataSources = LoadDataSourcesDDL(mySessionParams, true, false);
                    // The form and grid control-type lists come from the same manager and are
                    // given the same prompt text, but they go to separate ViewBag keys.
                    ViewBag.ILPMaintControlTypes = LoadControlTypesDDL(mi, true, "Select Control Type...");
                    ViewBag.ILPMaintControlTypesGrid = LoadGridControlTypesDDL(mi, true, "Select Control Type...");
                    ViewData["ILPMaintCategories"] = this.LoadCategoriesDDL(mi, true, false);
                    ViewData["ILPMaintFrequencies"] = this.LoadFrequenciesDDL(mi, false);

                    ViewData["SecurityPermissionGroups"] = this.LoadPermissionGroupsDDL(mi);
                    List<BrileDor.Models.SecurityPermissionTypeViewModel> permissionTypes = this.LoadPermissionTypesDDL(mi, true);
                    ViewData["SecurityPermissionTypes"] = permissionTypes;
                    // Ten slots start hidden, and the loop below reveals one per permission type
                    // in list order. With types whose IDs are 0, 3 and 5, slots 1 and 2 get the
                    // names of types 3 and 5, and slots 3 to 10 stay hidden.
                    ViewData["IsHiddenType1"] = true;
                    ViewData["IsHiddenType2"] = true;
                    ViewData["IsHiddenType3"] = true;
                    ViewData["IsHiddenType4"] = true;
                    ViewData["IsHiddenType5"] = true;
                    ViewData["IsHiddenType6"] = true;
                    ViewData["IsHiddenType7"] = true;
                    ViewData["IsHiddenType8"] = true;
                    ViewData["IsHiddenType9"] = true;
                    ViewData["IsHiddenType10"] = true;
                    int i = 0;
                    foreach (BrileDor.Models.SecurityPermissionTypeViewModel permissionType in permissionTypes)
                    {
                        // Entries whose ID is zero or less are skipped and do not use up a slot,
                        // so slot numbers count only positive-ID types. With more than ten such
                        // types, keys beyond IsHiddenType10 are written that have no hidden
                        // default above.
                        if (permissionType.ID > 0)
                        {
                            i = i + 1;
                            ViewData[string.Format("IsHiddenType{0}", i)] = false;
                            ViewData[string.Format("PermissionTypeName{0}", i)] = permissionType.PermissionTypeName;
                        }
                    }

                    //I have added this in so I can copy teh markbook configure forms (v populate)
                    TC.DAL.DataMGT.MarkBookMaintMGR markBookMainMGR = new MarkBookMaintMGR(mySessionParams);
                    // The key MarkbookMaintCategories is set only when the load reports Success.
                    // On failure the key is left absent rather than holding an empty list.
                    TC.DAL.DataMGT.DTO.MarkbookMaintCategoryListDTO categories = markBookMainMGR.LoadCategoryData();
                    if (categories.Success)
                    {
                        List<BrileDor.Models.MarkbookMaintCategoriesViewModel> markbookCategories = new List<BrileDor.Models.MarkbookMaintCategoriesViewModel>();
                        foreach (TC.DAL.DataMGT.DTO.MarkbookMaintCategoryDTO dto in categories.DTOlist)
                        {
                            // Each DTO is copied into a view model carrying only its ID, Category
                            // and Description, in the order the DTO list returns them.
                            BrileDor.Models.MarkbookMaintCategoriesViewModel viewModel = new Models.MarkbookMaintCategoriesViewModel();
                            viewModel.ID = dto.ID;
                            viewModel.Category = dto.Category;
                            viewModel.Description = dto.Description;
                            markbookCategories.Add(viewModel);
                        }
                        ViewData["MarkbookMaintCategories"] = markbookCategories;
                    }
                }
            }

            // This is set on every path that reaches the view, including the empty-year case, so
            // each request gets a different tick value for the view to use.
            ViewBag.OneGradeQueryStringTicks = DateTime.Now.Ticks.ToString();
            return View();
        }


        // GET: /AdminILP/

        [HttpGet]
        public ActionResult MaintILPFixedPages(int categoryID = 0)
        {
            //preliminary - get user details
            string pathGet = this.PathGet(_ClassName);

            //do security check, check we have valid session and appyear list
            HttpContext context = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, pathGet);

            //set the permission object for the call
            CallType callType = CallType.Action;

            // This is the same four-step gate as MaintILPPages: a missing staff permission goes to
            // login, a missing admin permission goes to the permission redirect, and a missing ILP
            // licence goes to the licence redirect.
            if (SecurityHelper.CheckUserAndPermission(context, this, pathGet, _StaffPermission) == false)
            {
                return RedirectToAction("Index", "Login");
            }
            else if (SecurityHelper.CheckUserAndPermission(context, this, pathGet, _AdminPermission) == false)
            {
                return Redirect(SecurityHelper.PermissionRedirectURL(this, _AdminPermission, callType));
            }
            else if (SecurityHelper.CheckLicenceProductOk(context, this, pathGet, Products.ILP) == false)
            {
                return Redirect(SecurityHelper.LicenceRedirectURL(this, Products.ILP, callType));
            }
            else
            {
                string myYear = Cache.SystemCache.GetSelectedYear();
                if (!string.IsNullOrEmpty(myYear))
                {
                    // The session params are passed inline here because, unlike the other action,
                    // no loader on this page needs them apart from the manager.
                    TC.DAL.DataMGT.ILPMaintMGR mi = new TC.DAL.DataMGT.ILPMaintMGR(SessionHelper.GetSessionParams(context));

                    ViewBag.CategoryID = categoryID;
                    // Only the control types, categories, permission groups and permission types
                    // are loaded. The fonts, positions, filters, formats, images, data sources and
                    // frequencies from the other page are not set here.
                    ViewBag.ILPMaintControlTypes = LoadControlTypesDDL(mi, true, "Select Control Type...");
                    ViewData["ILPMaintCategories"] = this.LoadCategoriesDDL(mi, true, false);
                    ViewData["SecurityPermissionGroups"] = this.LoadPermissionGroupsDDL(mi);
                    List<BrileDor.Models.SecurityPermissionTypeViewModel> permissionTypes = this.LoadPermissionTypesDDL(mi, true);
                    ViewData["SecurityPermissionTypes"] = permissionTypes;
                    // This is the same ten-slot permission-type scheme as the other action: every
                    // slot starts hidden and one is revealed per type with a positive ID, in list
                    // order.
                    ViewData["IsHiddenType1"] = true;
                    ViewData["IsHiddenType2"] = true;
                    ViewData["IsHiddenType3"] = true;
                    ViewData["IsHiddenType4"] = true;
                    ViewData["IsHiddenType5"] = true;
                    ViewData["IsHiddenType6"] = true;
                    ViewData["IsHiddenType7"] = true;
                    ViewData["IsHiddenType8"] = true;
                    ViewData["IsHiddenType9"] = true;
                    ViewData["IsHiddenType10"] = true;
                    int i = 0;
                    foreach (BrileDor.Models.SecurityPermissionTypeViewModel permissionType in permissionTypes)
                    {
                        if (permissionType.ID > 0)
                        {
                            i = i + 1;
                            ViewData[string.Format("IsHiddenType{0}", i)] = false;
                            ViewData[string.Format("PermissionTypeName{0}", i)] = permissionType.PermissionTypeName;
                        }
                    }
                }
            }

            // As in the other action, this runs even when the year was empty, so the view always
            // receives a tick value.
            ViewBag.OneGradeQueryStringTicks = DateTime.Now.Ticks.ToString();
            return View();
        }


    }
}
