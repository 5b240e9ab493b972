/*
 * Serves the grouped estimated-versus-actual reporting page and the requests its grid control
 * makes, behind authorisation and the VA licence check. Most grid and drop-down actions list the
 * grouped report page alongside edit rights on the college structure, learning aim, course and
 * group detail pages. This fits the grouped control also being built for the college structure
 * detail page. The actions only gather request values and pass them to static builders on
 * ReportingValueAddedGroupedCtlViewModel.
 */
using System.Web.Mvc;
using OneGradeEnum;
using SELDEVEX;
using static SELDEVEX.Permission;

namespace OneGradeWeb
{
    [Authorize, LicenceCheck(SELDEVEX.LicenceKey.LicenceType.VA)]
    public class ValueAddedController : baseController
    {
        #region Page Load Methods

        [Permission(PermissionCategory.Page, PermissionType.Open,
            "Reporting Estimated vs Actual Grouped")]
        public ActionResult ReportingGrouped()
        {
            ReportingValueAddedGroupedViewModel vm = new ReportingValueAddedGroupedViewModel();
            vm.Initialise();
            return View("ReportingValueAddedGrouped", vm);
        }

        /// <summary>
        /// Unlike the other grid actions, this one lists only the report page permission.
        /// </summary>
        [Permission(PermissionCategory.Page, PermissionType.Open,
            "Reporting Estimated vs Actual Grouped")]
        public PartialViewResult ShowValueAddedGroupedGrid(string Grouping1, string Grouping2, string Grouping3, string Grouping4, string FilterColumn, string Filter)
        {
            // Takes up to four groupings plus one filter column and value. The college structure
            // detail tab, for example, sets Grouping1 and FilterColumn to the structure column and
            // Filter to the record ID.
            return PartialView("~/Views/Shared/Grid.cshtml", ReportingValueAddedGroupedCtlViewModel.CreateGridVAGrouped(Grouping1, Grouping2, Grouping3, Grouping4, FilterColumn, Filter));
        }

        [Permission(PermissionCategory.Page, PermissionType.Open, "Reporting Estimated vs Actual Grouped",
            PermissionCategory.Page, PermissionType.Edit, "College Structure Detail",
            PermissionCategory.Page, PermissionType.Edit, "Learning Aim Detail",
            PermissionCategory.Page, PermissionType.Edit, "Course Detail",
            PermissionCategory.Page, PermissionType.Edit, "Group Detail")]
        public Grid GridVAGrouped()
        {
            // The six hidden variables map by position to Grouping1–Grouping4, FilterColumn and
            // Filter, as in ShowValueAddedGroupedGrid; reordering them changes which value is
            // grouped or filtered on.
            string GridVAGroupedHiddenVariables = URLHelper.GetRequestValue("GridVAGroupedHiddenVariables");
            string GridVAGroupedHiddenVariables2 = URLHelper.GetRequestValue("GridVAGroupedHiddenVariables2");
            string GridVAGroupedHiddenVariables3 = URLHelper.GetRequestValue("GridVAGroupedHiddenVariables3");
            string GridVAGroupedHiddenVariables4 = URLHelper.GetRequestValue("GridVAGroupedHiddenVariables4");
            string GridVAGroupedHiddenVariables5 = URLHelper.GetRequestValue("GridVAGroupedHiddenVariables5");
            string GridVAGroupedHiddenVariables6 = URLHelper.GetRequestValue("GridVAGroupedHiddenVariables6");

            return ReportingValueAddedGroupedCtlViewModel.CreateGridVAGrouped(GridVAGroupedHiddenVariables, GridVAGroupedHiddenVariables2, GridVAGroupedHiddenVariables3, GridVAGroupedHiddenVariables4, GridVAGroupedHiddenVariables5, GridVAGroupedHiddenVariables6);
        }

        [Permission(PermissionCategory.Page, PermissionType.Open, "Reporting Estimated vs Actual Grouped",
    PermissionCategory.Page, PermissionType.Edit, "College Structure Detail",
    PermissionCategory.Page, PermissionType.Edit, "Learning Aim Detail",
    PermissionCategory.Page, PermissionType.Edit, "Course Detail",
    PermissionCategory.Page, PermissionType.Edit, "Group Detail")]
        public DropDownList LoadDDLGrouping()
        {
            // Carries the same permission list as GridVAGrouped, so the grouping drop-down and the
            // grid are gated alike.
            return ReportingValueAddedGroupedCtlViewModel.LoadDDLGrouping();
        }

        [Permission(PermissionCategory.Page, PermissionType.Open, "Reporting Estimated vs Actual Grouped",
PermissionCategory.Page, PermissionType.Edit, "College Structure Detail",
PermissionCategory.Page, PermissionType.Edit, "Learning Aim Detail",
PermissionCategory.Page, PermissionType.Edit, "Course Detail",
PermissionCategory.Page, PermissionType.Edit, "Group Detail")]
        public Grid GridVAGroupedDetail()
        {
            // Takes no request values here; everything is left to the builder.
            return ReportingValueAddedGroupedCtlViewModel.CreateGridVAGroupedDetail();
        }

        [Permission(PermissionCategory.Page, PermissionType.Open, "Reporting Estimated vs Actual Grouped",
            PermissionCategory.Page, PermissionType.Edit, "College Structure Detail",
PermissionCategory.Page, PermissionType.Edit, "Learning Aim Detail",
PermissionCategory.Page, PermissionType.Edit, "Course Detail",
PermissionCategory.Page, PermissionType.Edit, "Group Detail")]
        public DropDownList LoadDDLSavedView()
        {
            // Loads the saved-view drop-down under the same permission list as the grid and
            // grouping actions.
            return ReportingValueAddedGroupedCtlViewModel.LoadDDLSavedView();
        }

        #endregion
    }
}
