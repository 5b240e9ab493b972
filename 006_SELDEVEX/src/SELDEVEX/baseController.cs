/*
 * Serves as a base MVC controller, accessible only to authenticated users, that provides shared
 * grid, drop-down, audit, attachment and impersonation actions. Grid and drop-down posts name a
 * load method, and InvokeLoadMethod finds that method by reflection on the concrete controller, or
 * on its direct base type, and calls it to rebuild the control. The posted copy of the control
 * then supplies the user's filter, sort, page or button state, which is applied to the fresh copy
 * before rendering or exporting.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;
using System.Reflection;
using System.Web;
using System.Web.Mvc;

namespace SELDEVEX
{
    [Authorize]
    public abstract class baseController : Controller
    {
        [HttpPost]
        public PartialViewResult Grid(Grid gridOld, string submitButton, FormCollection form)
        {
            // Posted values in ModelState would otherwise override the rebuilt grid's values when
            // the partial view renders.
            ModelState.Clear();
            var grid = (Grid)InvokeLoadMethod(gridOld.MethodLoad, typeof(Grid));
            grid = grid.UserInteraction(grid, gridOld, submitButton, form);
            RedirectToAction(grid.MethodController);
            return PartialView("Grid", grid);
        }

        /// <summary>
        /// Accepts only a public method with no parameters whose return type can be assigned to
        /// returnType; any other match, or a null type, yields null.
        /// </summary>
        private static MethodInfo FindLoadMethod(Type type, string methodName, Type returnType)
        {
            if (type == null) return null;
            MethodInfo method = type.GetMethod(methodName);
            if (method == null || method.GetParameters().Length != 0 || !returnType.IsAssignableFrom(method.ReturnType)) return null;
            return method;
        }

        private object InvokeLoadMethod(string methodName, Type returnType)
        {
            // Only the concrete controller and its immediate base are searched; if neither has a
            // matching method the request ends as a 404.
            MethodInfo method = FindLoadMethod(GetType(), methodName, returnType) ?? FindLoadMethod(GetType().BaseType, methodName, returnType);
            if (method == null) throw new HttpException(404, "Not Found");
            return method.Invoke(this, null);
        }

        /// <summary>
        /// Same flow as Grid, but ValidateInput(false) lets posted values containing markup through
        /// request validation.
        /// </summary>
        [HttpPost]
        [ValidateInput(false)]
        public PartialViewResult GridNoValidation(Grid gridOld, string submitButton, FormCollection form)
        {
            ModelState.Clear();
            var grid = (Grid)InvokeLoadMethod(gridOld.MethodLoad, typeof(Grid));
            grid = grid.UserInteraction(grid, gridOld, submitButton, form);
            RedirectToAction(grid.MethodController);
            return PartialView("Grid", grid);
        }

        public void GridExport(Grid gridOld, string submitButton, FormCollection form)
        {
            var grid = (Grid)InvokeLoadMethod(gridOld.MethodLoad, typeof(Grid));
            // The freshly loaded grid starts unfiltered, so the browser's filters and sort are
            // copied on before exporting, so that the export matches what the user sees.
            grid.ApplyFilters(ref gridOld, grid); //Apply filter from the browser inputs to the fresh loaded dataset with 0 filter so that it applies the filters for loaded dataset afterwards.
            grid.GridSort = gridOld.GridSort; //Apply the sorting against the new fresh loaded dataset for the same reason above.


            // Buttons containing "Export_" go through the grid's own interaction handling.
            // Otherwise "ExportPDF" produces a PDF, and any other value produces Excel.
            if (submitButton.Contains("Export_"))
            {
                grid.UserInteraction(grid, gridOld, submitButton, form);
                RedirectToAction(grid.MethodController);
            }
            else
            {
                GridReportGenerator.ExportType exportType;

                if (submitButton == "ExportPDF")
                {
                    exportType = GridReportGenerator.ExportType.PDF;
                    GridReportGenerator gridReportGeneratorPDF = new GridReportGenerator(grid, exportType);
                    gridReportGeneratorPDF.DownLoadFile();
                }
                else {
                    exportType = GridReportGenerator.ExportType.Excel;
                    GridReportGenerator gridReportGeneratorExcel = new GridReportGenerator(grid, exportType);
                    gridReportGeneratorExcel.DownLoadFile();
                }
            }


        }


        [HttpPost]
        public string DropDownList(DropDownList model, string Filter, int PagerCurrentPage, FormCollection form, string ControlValueField1, string ControlValueField2, string ControlValueField3, string ControlValueField4, string ControlValueField5, string StaticValueField1, string StaticValueField2, string StaticValueField3, string StaticValueField4, string StaticValueField5)
        {
            DropDownList ddl = model;
            // The posted model only names its loader; the drop-down is rebuilt from that method,
            // and the posted filter, page and field values select what is generated.
            ddl = (DropDownList)InvokeLoadMethod(ddl.LoadAction, typeof(DropDownList));
            return ddl.GenerateDropDownList(Filter, PagerCurrentPage, ControlValueField1, ControlValueField2, ControlValueField3, ControlValueField4, ControlValueField5, StaticValueField1, StaticValueField2, StaticValueField3, StaticValueField4, StaticValueField5);
        }

        /// <summary>
        /// Takes the grid's load method name from StaticValueField1 and a column name from
        /// StaticValueField2. It returns the distinct non-null values of that column as both text
        /// and value. For example, values "A", "B", "A" and null give the options "A" and "B".
        /// </summary>
        public DropDownList DropDownListGridFilter()
        {
            var grid = (Grid)InvokeLoadMethod(URLHelper.GetRequestValue("StaticValueField1"), typeof(Grid));
            DropDownList ddl = new DropDownList();
            ddl.UseSQL = false;
            string columnName = URLHelper.GetRequestValue("StaticValueField2");
            List<DropDownListData> dataList = new List<DropDownListData>();
            foreach (var item in grid.DataListAll.Where(a => a.GetType().GetProperty(columnName).GetValue(a) != null).GroupBy(a => a.GetType().GetProperty(columnName).GetValue(a).ToString()).ToList())
            {
                DropDownListData ddlData = new DropDownListData();
                ddlData.DataText = item.Key;
                ddlData.DataValue = item.Key;
                dataList.Add(ddlData);
            }

            ddl.DropDownListData = dataList;
            return ddl;
        }

        [HttpPost]
        public PartialViewResult HelpVideo()
        {
            HelpVideo HelpVideo = new HelpVideo();

            return PartialView("HelpVideo", HelpVideo);
        }

        [HttpPost]
        public PartialViewResult AuditTrail(string TableName, int AuditRecordID, bool HasCreatedColumns, bool HasLastModifiedColumns)
        {
            AuditTrail AuditTrail = new AuditTrail();
            AuditTrail.TableName = TableName;
            AuditTrail.AuditRecordID = AuditRecordID;
            AuditTrail.HasCreatedColumns = HasCreatedColumns;
            AuditTrail.HasLastModifiedColumns = HasLastModifiedColumns;
            AuditTrail.Initialise();

            return PartialView("AuditTrailData", AuditTrail);
        }

        #region Attachment Function

        [HttpPost]
        public void SaveAttachment()
        {
            PagePanelAttachment.SaveAttachment();
        }

        /// <summary>
        /// Looks up the attachment by integer ID and sends its stored bytes under its saved file
        /// name.
        /// </summary>
        public void DownloadAttachment(string RecordID)
        {
            DataHelper db = new DataHelper();
            db.SQLQuery = "SELECT * FROM vAttachment WHERE AttachmentID = @AttachmentID";
            db.AddParameter("AttachmentID", RecordID, System.Data.SqlDbType.Int);
            vAttachmentView R = db.CreateRecord<vAttachmentView>();
            CodeLibrary.DownloadFile(R.AttachmentDocument, R.FileName);
        }



        #endregion


        [HttpPost]
        public PartialViewResult RefreshSession()
        {
            return null;
        }

        public void RemoveImpersonation()
        {
            // A non-empty PreImpersonateUserName session value is the sign that an impersonation
            // is active; otherwise nothing happens.
            if (!string.IsNullOrEmpty(SessionHelper.GetSessionValue(SessionHelper.SessionVariable.PreImpersonateUserName)))
            {
                SessionHelper.RemoveImpersonation();
            }
        }


        public static DropDownList LoadDDLImpersonateUser()
        {
            // Describes the impersonation list: each option's value is a UserID and its text reads
            // "Forenames Surname (PermissionGroupTypeName)".
            return new DropDownList
            {
                LoadController = "Home",
                LoadAction = "LoadDDLImpersonateUser",
                DataValueField = "ImpersonateUserID",
                DataTextField = "ImpersonateUserName",
                SQLQuery = "SELECT UserID AS DataValue, Forenames + ' ' + Surname + ' (' + PermissionGroupTypeName + ')' AS DataText FROM [vUser]"
            };
        }

        public void ImpersonateUserBanner(string UserID)
        {
            // Switching to another user is only done while an impersonation is already active and
            // a user ID is given; the ID is resolved to a user name first.
            if (!string.IsNullOrEmpty(SessionHelper.GetSessionValue(SessionHelper.SessionVariable.PreImpersonateUserName)))
            {
                if (string.IsNullOrEmpty(UserID)) return;

                DataHelper db = new DataHelper();
                db.SQLQuery = "SELECT UserName FROM [User] WHERE UserID = @UserID";
                db.AddParameter("UserID", UserID, SqlDbType.Int);

                SessionHelper.ImpersonateUser(db.ExecuteScalar());
            }
        }


    }
}
