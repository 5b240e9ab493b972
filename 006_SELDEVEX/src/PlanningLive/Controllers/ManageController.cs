/*
 * Admin pages for system settings, themes and academic years, plus developer tools that work only
 * under a debugger. Each page action builds its view model and calls Initialise before returning
 * the view. A matching Grid or DropDownList action returns the data for that page, built by a
 * static view-model helper. The class-level Authorize requires a signed-in user, and each
 * Permission attribute names the page whose edit right the action needs. The Test POST and
 * ScriptTables actions do their work only while a debugger is attached.
 */
using System.Web;
using System.Web.Mvc;
using System.Diagnostics;
using SELDEVEX;
using System.Net.Mail;
using System.Web.UI;
using System.ServiceProcess;
using System.Data.SqlClient;
using System.Data;
using Microsoft.Web.Administration;
using static SELDEVEX.Permission;
using PlanningLive.Models;

namespace PlanningLive.Controllers
{
    [Authorize]
    public partial class ManageController : baseController
    {
        #region System Settings

        [Permission(Permission.PermissionCategory.Page, PermissionType.Edit, "System Settings")]
        public ActionResult SystemSetting()
        {
            SystemSettingViewModel model = new SystemSettingViewModel();
            model.Initialise();
            return View(model);
        }

        [HttpPost, Permission(Permission.PermissionCategory.Page, PermissionType.Edit, "System Settings")]
        public Grid GridSystemSetting()
        {
            // Passes the All category together with this action's name and this controller's name.
            return SystemSettingViewModel.CreateGridSystemSetting(SELDEVEX.SystemSetting.SystemSettingCategory.All, "GridSystemSetting", "Manage");
        }


        [Permission(Permission.PermissionCategory.Page, PermissionType.Edit, "System Settings")]
        public DropDownList LoadDDLCollegeStructureUDF()
        {
            return OneGradeWeb.CollegeStructureHelper.LoadDDLCollegeStructureUDF();
        }
        #endregion

        #region Themes
        [Permission(Permission.PermissionCategory.Page, PermissionType.Edit, "Themes")]
        public ActionResult Theme()
        {
            ThemeViewModel model = new ThemeViewModel();
            model.Initialise();
            return View(model);
        }

        [Permission(Permission.PermissionCategory.Page, PermissionType.Edit, "Themes")]
        public Grid GridTheme()
        {
            return ThemeViewModel.CreateGridTheme();
        }

        [Permission(Permission.PermissionCategory.Page, PermissionType.Edit, "Themes")]
        public DropDownList LoadDDLThemeCopy()
        {
            return ThemeViewModel.LoadDDLThemeCopy();
        }

        [Permission(Permission.PermissionCategory.Page, PermissionType.Edit, "Themes")]
        public ActionResult ThemeDetail()
        {
            ThemeDetailViewModel model = new ThemeDetailViewModel();
            model.Initialise();

            // When no ThemeID record matches, the action returns null, which MVC renders as an
            // empty response instead of the view.
            if (NoAccess.CheckRecordExists(model.ThemeView, "ThemeID")) //First Check the Grid ID Exits
                return View(model);
            else
                return null;
        }

        [Permission(Permission.PermissionCategory.Page, PermissionType.Edit, "Themes")]
        public Grid GridThemeValue()
        {
            return ThemeDetailViewModel.CreateGridThemeValue();
        }

        [Permission(Permission.PermissionCategory.Page, PermissionType.Edit, "Themes")]
        public PartialViewResult SaveThemeDetail(ThemeView ThemeView)
        {
            // The view model's save result is shown through the shared MessageViewer partial
            // rather than a full page.
            return PartialView("MessageViewer", ThemeDetailViewModel.SaveThemeDetail(ThemeView));
        }
        #endregion

        #region Academic Year
        [Permission(Permission.PermissionCategory.Page, PermissionType.Edit, "Academic Year")]
        public ActionResult AcademicYear()
        {
            AcademicYearViewModel model = new AcademicYearViewModel();
            model.Initialise();
            return View(model);
        }

        [Permission(Permission.PermissionCategory.Page, PermissionType.Edit, "Academic Year")]
        public Grid GridAcademicYear()
        {
            return AcademicYearViewModel.CreateGridAcademicYear();
        }
        #endregion

        [HttpPost]
        public ActionResult Test(TestModelView model, string submitButton)
        {
            // Outside a debugger the action returns null, so the posted form is ignored.
            if (Debugger.IsAttached)
            {
                // submitButton carries the value of the clicked button; each value picks one
                // branch, and an unmatched value just redisplays the model.
                if (submitButton == "Save")
                {
                    DataHelper helper = new DataHelper();
                    helper.SQLQuery = "SELECT * FROM Resource WHERE ResourceID = @ResourceID";
                    // The select's parameter is the posted ResourceID, the same key column that is
                    // passed to UpdateTable below.
                    helper.AddParameter("ResourceID", model.ResourceView.ResourceID, SqlDbType.Int);
                    try
                    {
                        //This could be an Add or Update depending on the User Interface. ResourceId is only filled out in an Update scenario
                        helper.UpdateTable(model.ResourceView, "ResourceID");
                        model.messageViewer = new MessageViewer();
                        model.messageViewer.MessageText = "Room data Saved Successfully";
                        model.messageViewer.MessageType = MessageViewer.messageType.success;
                    }
                    catch
                    {
                        // Any exception from the save is caught and reported to the user as a
                        // danger message instead of propagating.
                        model.messageViewer = new MessageViewer();
                        model.messageViewer.MessageText = "Room data was not successfully saved";
                        model.messageViewer.MessageType = MessageViewer.messageType.danger;
                    }
                }
                else if (submitButton == "Download")
                {
                }
                else if (submitButton == "RunSQLTest")
                {
                    DataHelper helper = new DataHelper();
                    // Increments Cost on the fixed row ResourceID 1 each time it runs.
                    helper.SQLQuery = "UPDATE Resource SET Cost = Cost + 1 WHERE ResourceID = 1";
                    helper.RunSQL();
                }
                else if (submitButton == "GenerateCode")
                {
                    // Clearing ModelState makes the redisplayed form show the model's new values,
                    // since MVC HTML helpers otherwise prefer the posted ones.
                    ModelState.Clear();
                    DataHelper helper = new DataHelper();
                    helper.SQLQuery = model.SQLQuery;
                    // Runs the posted SQLQuery into a DataTable and turns the resulting table into
                    // view class source text for the page.
                    model.DataViewClassCode = baseView.GenerateViewCode(helper.CreateDataTable());
                }
                return View(model);
            }
            else
                return null;
        }

        public ActionResult Test()
        {
            // The GET shows an empty test form and, unlike the POST, runs without the debugger
            // check.
            TestModelView model = new TestModelView();
            return View(model);
        }

        /// <summary>
        /// Only available in Debug Mode
        /// </summary>
        public void ScriptTables(string ScriptType)
        {
            if (Debugger.IsAttached)
            {
                // ScriptType comes straight from the request and is set before Initialise and
                // CreateSQLFile run.
                ScriptTableHelper helper = new ScriptTableHelper();
                helper.ScriptType = ScriptType;
                helper.Initialise();
                helper.CreateSQLFile();
            }
        }
    }
}
