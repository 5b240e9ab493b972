/*
 * Two MVC controllers for a custom reports page. The first controller only renders three views.
 * The second keeps a fixed table that maps report ids to a description and SQL text. Its Test
 * action and GetReportList turn that table into dropdown items. GetReport and GetReportWithTypes
 * then take a posted id, set up the session, run the matching SQL through POCCustomReports and
 * return the rows as JSON.
 */
using BrileDor.BL;
using BrileDor.BL.Extensions;
using BrileDor.Helpers;
using System.Collections.Generic;
using System.Data;
using System.Net.Http;
using System.Threading.Tasks;
using System.Web;
using System.Web.Mvc;
using TC.DAL.DataMGT;
using TC.DAL.Utils;
using static TC.DAL.Utils.OGWPermission;

namespace BrileDor.Controllers
{
    /// <summary>
    /// Each GET action returns its default view with no model and does no session setup.
    /// </summary>
    public class ILPPOCController : Controller
    {

        #region Private variables
        private static string _ClassName =
            StringUtils.ShortenFullNamespace((new System.Diagnostics.StackFrame()).GetMethod().DeclaringType.FullName);
        private static Permission _StaffPermission = Permission.Read;
        #endregion

        [HttpGet]
        public async Task<ActionResult> index(string q)
        {
            return View();
        }

        [HttpGet]
        public async Task<ActionResult> menu()
        {
            return View();
        }

        [HttpGet]
        public async Task<ActionResult> test()
        {
            return View();
        }
    }


    public class CustomReportPOCCController : Controller
    {
        #region Private variables
        /// <summary>
        /// Set once per type from the declaring type of its own initializer's stack frame, then
        /// shortened. It is the key that PathGet uses in each action below.
        /// </summary>
        private static string _ClassName =
            StringUtils.ShortenFullNamespace((new System.Diagnostics.StackFrame()).GetMethod().DeclaringType.FullName);
        private static Permission _StaffPermission = Permission.Read;
        #endregion

        string acadyear = "25";
        /// <summary>
        /// The client posts only the integer key, and only SQL listed here is ever run. Entries 3
        /// and 4 share the same query text but appear as two separate dropdown options.
        /// </summary>
        private Dictionary<int, (string Description, string SqlQuery)> reportQueries = new Dictionary<int, (string, string)>
        {
            { 1 , ("Enrolment Elements", "SELECT *  FROM [dbo].[OGP_EnrolmentElement]") },
            { 2 , ("Resubmissions", "SELECT * FROM [dbo].[OGP_EnrolmentElementResubmission]") },
            { 3 , ("Audit", "SELECT * FROM [dbo].[OGP_MarkbookAudit]") },
            { 4, ("Audit ACAD", "SELECT * FROM [dbo].[OGP_MarkbookAudit]") }
        };


        [HttpGet]
        public async Task<ActionResult> Test()
        {
            string stFormCompletePath = this.PathGet(_ClassName);
            
            // Session setup runs before the dropdown is built. The returned context is not needed
            // here.
            SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, stFormCompletePath);

            List<SelectListItem> objSL = GetSelect(); 
            ViewBag.DD = objSL;


            return View();
        }


        /// <summary>
        /// Builds one item per table entry, with the key as a string Value and the description as
        /// Text. For example, key 2 gives Value "2" and Text "Resubmissions".
        /// </summary>
        private List<SelectListItem> GetSelect()
        {
            List<SelectListItem> objReport = new List<SelectListItem>();

            foreach (var qry in reportQueries)
            {
                objReport.Add(new SelectListItem
                {
                    Value = qry.Key.ToString(),
                    Text = qry.Value.Description                    
                });
            }
            
            return objReport;
        }

        [HttpGet]
        public JsonResult GetReportList()
        {
            List<SelectListItem> objReport = GetSelect();
            // AllowGet is needed because MVC refuses to return JSON to a GET request by default.
            return Json(new { data = objReport }, JsonRequestBehavior.AllowGet);
        }


        [HttpPost]
        public async Task<ActionResult> GetReport(int id)
        {
            string stFormCompletePath = this.PathGet(_ClassName);
            string strConn = this.GetConnectionString();
            // The returned context supplies the session id that is passed on to POCCustomReports
            // with the connection string and configured timeout.
            HttpContext context = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, stFormCompletePath);
            int queryTimeout = ConfigHelper.GetDataLoadTimeoutSeconds();
            string strSessionId = context.GetSessionId();

            string strResult = "";
            // Check if the key exists in the dictionary
            if (reportQueries.TryGetValue(id, out var query))
            {
                // The message echoes the id and the SQL text back to the caller.
                strResult = $"You selected report {id}. SQL Query: {query.SqlQuery}";
                POCCustomReports MgrResult = new POCCustomReports(strSessionId, strConn, queryTimeout);
                DataSet data = MgrResult.ExecuteSQL(query.SqlQuery);
                // Newtonsoft is used here instead of Json() to serialize the DataSet. Ignoring
                // reference loops drops circular references rather than throwing.
                var settings = new Newtonsoft.Json.JsonSerializerSettings { ReferenceLoopHandling = Newtonsoft.Json.ReferenceLoopHandling.Ignore };

                return Content(Newtonsoft.Json.JsonConvert.SerializeObject(new { Success = true, Message = strResult, Data = data }, settings), "application/json");
            }
            else
            {
                // An unknown id, such as 7, runs no SQL and returns Success false, so the client
                // must check the flag.
                return Json(new { Success = false, Message = "Invalid report ID" }, JsonRequestBehavior.AllowGet);
            }
        }


        [HttpPost]
        public async Task<ActionResult> GetReportWithTypes(int id)
        {
            string stFormCompletePath = this.PathGet(_ClassName);
            string strConn = this.GetConnectionString();
            HttpContext context = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, stFormCompletePath);
            int queryTimeout = ConfigHelper.GetDataLoadTimeoutSeconds();
            string strSessionId = context.GetSessionId();

            string strResult = "";

            // Check if the key exists in the dictionary
            if (reportQueries.TryGetValue(id, out var query))
            {
                strResult = $"You selected report {id}. SQL Query: {query.SqlQuery}";
                POCCustomReports MgrResult = new POCCustomReports(strSessionId, strConn, queryTimeout);

                // Execute query and get both data and column type information
                var result = MgrResult.ExecuteSQLWithTypes(query.SqlQuery);

                // This is a POST action, so Json() needs no AllowGet here.
                return Json(new {
                    Success = true,
                    Message = strResult,
                    Data = result.Data,
                    Columns = result.Columns
                });
            }
            else
            {
                return Json(new { Success = false, Message = "Invalid report ID" });
            }
        }

    }
}
