/*
 * Serves the reporting and dashboard pages, renders dashboard sections as partial views, and
 * handles dashboard editing, copy, import and export. Each action sets up a model from the
 * SELDEVEX dashboard classes and hands it to a view or returns the helper's result directly.
 * LoadDashboardSection picks the section type, builds the matching model, and sends it through
 * LoadDashboardSectionOrError, which chooses between the error, no-data and type-specific views.
 * Edit actions return a MessageViewer partial holding the helper's outcome.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Web;
using System.Web.Mvc;
using System.Web.UI.WebControls;

namespace SELDEVEX
{
    /// <summary>
    /// Authorize on the class applies to every action, so anonymous requests are refused before any
    /// permission attribute is checked.
    /// </summary>
    [Authorize()]
    public class ReportingController : baseController
    {
        public System.Web.Mvc.ActionResult Index()
        {
            return View();
        }

        //GlobalParameter =====
        [Permission(Permission.PermissionCategory.Page, Permission.PermissionType.Open, "Reporting Home")]
        public ActionResult ReportingHome()
        {
            // The view receives the model only after Initialise has run on it.
            SELDEVEX.DashboardHome Dash = new DashboardHome();

            Dash.Initialise();

            return View(Dash);
        }

        [PermissionDashboard(Permission.PermissionType.Open)]
        public ActionResult Dashboard()
        {
            SELDEVEX.Dashboard Dash = new SELDEVEX.Dashboard();
            Dash.Initialise();
            return View(Dash);
        }

        [PermissionDashboard(Permission.PermissionType.Open)]
        public PartialViewResult LoadDashboardSection(int DashboardSectionID, bool ForceShow, List<SELDEVEX.DashboardFilter> DashboardFilter)
        {
            SELDEVEX.DashboardSection Dash;
            Dash = new SELDEVEX.DashboardSection();
            // The posted filters are assigned before Initialise runs on the section.
            Dash.DashboardFilters = DashboardFilter;

            Dash.Initialise(DashboardSectionID);
            // ForceShow is stored after Initialise; the load check below reads the argument
            // itself.
            Dash.ForceShow = ForceShow;
            if (Dash.DashboardSectionView.DashboardSectionType == DashboardSection.dashboardSectionType.Label)
            {
                //Type is label so a graph cannot be rendered straight away
                return LoadDashboardSectionOrError(Dash, Dash, "Label");
            }
            else
            {
                // Both operands are plain bools, so the non-short-circuit | gives the same result
                // as ||.
                if (Dash.DashboardSectionView.ShowOnPageLoad == true | ForceShow == true)
                {
                    // The type code is tested by substring before the type enum, so any code
                    // containing "Chart" or "Gauge" takes the graph path whatever its other
                    // branches would match.
                    if (Dash.DashboardSectionView.DashboardSectionTypeCode.Contains("Chart") || Dash.DashboardSectionView.DashboardSectionTypeCode.Contains("Gauge"))
                    {
                        SELDEVEX.DashboardSectionGraph DashGraph = new SELDEVEX.DashboardSectionGraph();
                        DashGraph.DashboardSection = Dash;
                        DashGraph.Initialise();

                        //Data return from query
                        return LoadDashboardSectionOrError(Dash, DashGraph, "Graph");
                    }
                    else if (Dash.DashboardSectionView.DashboardSectionType == DashboardSection.dashboardSectionType.Headline)
                    {
                        // Only headline sections generate their data here; graph and grid data
                        // come from their own Initialise calls.
                        Dash.GenerateDashboardData();

                        return LoadDashboardSectionOrError(Dash, Dash, "Headline");                       
                    }
                    else if (Dash.DashboardSectionView.DashboardSectionType == DashboardSection.dashboardSectionType.Iframe)
                    {
                        return LoadDashboardSectionOrError(Dash, Dash, "Iframe");
                    }
                    else if (Dash.DashboardSectionView.DashboardSectionType == DashboardSection.dashboardSectionType.Grid)
                    {
                        DashboardSectionGrid DashGrid = new DashboardSectionGrid();
                        DashGrid.DashboardSection = Dash;
                        DashGrid.Initialise();

                        return LoadDashboardSectionOrError(Dash, DashGrid, "Grid");
                    }
                }
                else
                {
                    return PartialView("~/Views/Reporting/DashboardSectionUnloaded.cshtml", Dash);
                }
            }

            // Reached when a section is due to load but matches none of the types above, in which
            // case the action returns null.
            return null;
        }

        /// <summary>
        /// Type names the view: "Graph" renders ~/Views/Reporting/DashboardSectionGraph.cshtml with
        /// the given model. The section itself is always passed as the first argument, so error and
        /// data checks stay the same whatever model is rendered.
        /// </summary>
        public PartialViewResult LoadDashboardSectionOrError(DashboardSection DashboardSection, object model, string Type)
        {
            if (DashboardSection.HasError == false)
            {
                if (DashboardSection.DashboardData != null)
                {//No layout when data table is empty for type grid
                    // Applies to every type that carries a data table, not only grids: a non-null
                    // table with zero rows shows the no-data view instead.
                    if (DashboardSection.DashboardData.Rows.Count == 0)
                    {
                        return PartialView("~/Views/Reporting/DashboardSectionNoData.cshtml", DashboardSection);

                    }
                }

                return PartialView("~/Views/Reporting/DashboardSection" + Type  + ".cshtml", model);
            }
            else
            {

                // On error, the type-specific view is skipped and the section and its message are
                // wrapped for the error view.
                DashboardSectionError DashError = new DashboardSectionError();
                DashError.DashboardSection = DashboardSection;
                DashError.ErrorMessage = DashboardSection.ErrorMessage;

                return PartialView("~/Views/Reporting/DashboardSectionError.cshtml", DashError);
            }
        }

       
        [PermissionDashboard(Permission.PermissionType.Open)]
        public Grid DashboardRecordSelector()
        {
            return SELDEVEX.Dashboard.DashboardRecordSelector();
        }

        [PermissionDashboard(Permission.PermissionType.Open)]
        public Grid GridDashboardSectionLoad()
        {
            return SELDEVEX.DashboardSectionGrid.GridDashboardSectionReload();
        }

        [PermissionDashboard(Permission.PermissionType.Open)]
        public DropDownList LoadDDLDashboardFilter()
        {
             return DashboardFilter.LoadDDLDashboardFilter();
        }

        [PermissionDashboard(Permission.PermissionType.Open)]
        public string UpdateDashboardURL(List<DashboardFilter> DashboardFilter)
        {
            return SELDEVEX.DashboardFilter.UpdateDashboardURL(DashboardFilter);
        }
        //Summary End //GlobalParameter End




        //DashboardSectionEdit ==================

        [PermissionDashboard(Permission.PermissionType.Edit)]
        public PartialViewResult DashboardSectionEditLoad(int DashboardSectionID)
        {
            SELDEVEX.DashboardSectionEdit lSection = new DashboardSectionEdit();
            lSection.Initialise(DashboardSectionID);
            return PartialView("~/Views/Reporting/DashboardSectionEdit.cshtml", lSection);
        }

        /// <summary>
        /// ValidateInput(false) turns off ASP.NET request validation for this action, so posted
        /// fields with markup-like text reach the model binder.
        /// </summary>
        [ValidateInput(false)]
        [PermissionDashboard(Permission.PermissionType.Edit)]
        public PartialViewResult DashboardSectionEditSave(SELDEVEX.DashboardSectionEdit model)
        {

            MessageViewer lMsg = model.SaveData();           
            return PartialView("MessageViewer", lMsg);
        }

        [PermissionDashboard(Permission.PermissionType.Edit)]
        public DropDownList LoadDDLDashboardType()
        {
            return SELDEVEX.DashboardSectionEditTabDetail.LoadDDLDashboardType();
        }

        [PermissionDashboard(Permission.PermissionType.Edit)]
        //Dashboard Edit - Load the data grid for the chart data 
        public PartialViewResult DashboardSectionEditTabChart(int DashboardSectionID)
        {
            SELDEVEX.DashboardSectionEditTabChart lTab = new SELDEVEX.DashboardSectionEditTabChart();
            lTab.Initialise(DashboardSectionID);

            // Setting the prefix makes the partial's generated field names start with
            // "DashboardSectionEditTabChart.", so they bind to that property when the edit form is
            // posted.
            ViewData.TemplateInfo.HtmlFieldPrefix = "DashboardSectionEditTabChart";
            return PartialView("~/Views/Reporting/DashboardSectionEditTabChart.cshtml", lTab);            
        }

        [PermissionDashboard(Permission.PermissionType.Edit)]
        //Dashboard Edit - Load the data grid for the Column data 
        public PartialViewResult DashboardSectionEditTabColumn(int DashboardSectionID)
        {
            SELDEVEX.DashboardSectionEditTabColumn lTab = new SELDEVEX.DashboardSectionEditTabColumn();
            lTab.Initialise(DashboardSectionID);

            return PartialView("~/Views/Reporting/DashboardSectionEditTabColumn.cshtml", lTab);
        }



        [PermissionDashboard(Permission.PermissionType.Edit)]
        //Dashboard Edit - Show grid for the column data
        public Grid GridDashboardSectionEditTabColumn()
        {
            // The section ID comes from a posted hidden field instead of a route argument; if the
            // field is missing or not numeric, int.Parse throws.
            return SELDEVEX.DashboardSectionEditTabColumn.CreateGridColumn(int.Parse(HttpContext.Request.Form["GridDashboardSectionEditTabColumnHiddenVariables"]));
        }

        [PermissionDashboard(Permission.PermissionType.Edit)]
        //Dashboard Edit - Tab 4 Conditional Formatting
        public PartialViewResult DashboardSectionEditTabConditionalFormatting(int DashboardSectionID)
        {
            SELDEVEX.DashboardSectionEditTabConditionalFormatting lTab = new SELDEVEX.DashboardSectionEditTabConditionalFormatting();
            lTab.Initialise(DashboardSectionID);

            return PartialView("~/Views/Reporting/DashboardSectionEditTabConditionalFormatting.cshtml", lTab);
        }

        [PermissionDashboard(Permission.PermissionType.Edit)]
        //Dashboard Edit - Conditional Formatting - Load the list of conditional options for the column
        public Grid GridDashboardSectionEditTabConditionalFormatting()
        {
            // Reads its section ID from its own hidden form field, with the same int.Parse failure
            // when it is absent or non-numeric.
            return SELDEVEX.DashboardSectionEditTabConditionalFormatting.CreateGridConditionalFormatting(int.Parse(HttpContext.Request.Form["GridDashboardSectionEditTabConditionalFormattingHiddenVariables"]));
        }

        [PermissionDashboard(Permission.PermissionType.Edit)]
        //Dashboard Edit - Delete Section
        public PartialViewResult DashboardSectionDelete(int DashboardSectionID)
        {
            SELDEVEX.MessageViewer lView = SELDEVEX.DashboardSection.DashboardSectionDelete(DashboardSectionID);
            return PartialView("MessageViewer", lView);
        }

        [PermissionDashboard(Permission.PermissionType.Edit)]
        //Dashboard Edit - Move the dashboard section down one order position
        public PartialViewResult DashboardSectionMoveDown(int DashboardSectionID)
        {
            SELDEVEX.MessageViewer lView = SELDEVEX.DashboardSection.DashboardSectionMoveDown(DashboardSectionID);
            return PartialView("MessageViewer", lView);
        }

        [PermissionDashboard(Permission.PermissionType.Edit)]
        //Dashboard Edit - Move the section up one order position
        public PartialViewResult DashboardSectionMoveUp(int DashboardSectionID)
        {
            SELDEVEX.MessageViewer lView = SELDEVEX.DashboardSection.DashboardSectionMoveUp(DashboardSectionID);
            return PartialView("MessageViewer", lView);
        }
        //Summary End //DashboardSection End


                
        [PermissionDashboard(Permission.PermissionType.Edit)]
        //Dashboard Edit - Refresh Column
        public PartialViewResult DashboardRefreshColumn(int DashboardSectionID)
        {
            SELDEVEX.MessageViewer lView = SELDEVEX.DashboardSectionEditTabDetail.DashboardRefreshColumn(DashboardSectionID);

            return PartialView("MessageViewer", lView);
        }

        //// DashboardCopyInto ==========

        [PermissionDashboard(Permission.PermissionType.Edit)]
        //Dashboard Edit - Copy Section Load
        public PartialViewResult DashboardCopyIntoLoad()
        {
            // An empty view model is passed, so the copy form opens with no values filled in.
            SELDEVEX.DashboardSectionView lDash = new SELDEVEX.DashboardSectionView();

            return PartialView("~/Views/Reporting/DashboardCopyInto.cshtml", lDash);
        }

        [PermissionDashboard(Permission.PermissionType.Edit)]
        //Dashboard Edit - Copy Section - Load the dashboard dropdown
        public DropDownList LoadDDLDashboard()
        {
            return SELDEVEX.Dashboard.LoadDDLDashboard();
        }

        [PermissionDashboard(Permission.PermissionType.Edit)]
        //Dashboard Edit - Copy Section - Load the dashboard section dropdown
        public DropDownList LoadDDLDashboardSection()
        {
            return SELDEVEX.Dashboard.LoadDDLDashboardSection();
        }

        [PermissionDashboard(Permission.PermissionType.Edit)]
        //Dashboard Edit - Copy Section - Save
        public PartialViewResult DashboardCopyIntoSave(SELDEVEX.DashboardSectionView model)
        {
            SELDEVEX.MessageViewer lView = SELDEVEX.Dashboard.DashboardCopyIntoSave(model);

            return PartialView("MessageViewer", lView);
        }
        //Summary End //Dashboard Copy end


        [PermissionDashboard(Permission.PermissionType.Edit)]
        //Dashboard Edit - Export
        public void DashboardExport()
        {
            // The action returns nothing itself; any response content comes from
            // Dashboard.DashboardExport.
            SELDEVEX.Dashboard.DashboardExport();
        }


        //// Dashboard Import ==========
        [PermissionDashboard(Permission.PermissionType.Edit)]
        //Dashboard Edit - Import
        public PartialViewResult DashboardImportLoad()
        {            
            // The view is found by name through the normal MVC lookup, not by a full path as the
            // other dashboard partials are.
            return PartialView("DashboardImport");
        }

        [PermissionDashboard(Permission.PermissionType.Edit)]
        //Dashboard Edit - Import Save
        public PartialViewResult DashboardImport(DashboardSectionView model)
        {
            SELDEVEX.MessageViewer lView = SELDEVEX.Dashboard.DashboardImport();

            return PartialView("MessageViewer", lView);
        }

    }
}
