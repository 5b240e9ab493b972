using System;
using System.Linq;
using System.Web;
using System.Web.Mvc;
using BrileDor.Properties;
using BrileDor.Helpers;

namespace BrileDor.Controllers
{
	/// <summary>
	/// Error controller views
	/// </summary>
    [AllowAnonymous]
    public class ErrorController : Controller
    {
        /// <summary>
		/// The General Error Page to show
		/// </summary>
		/// <param name="msg">The Error Message to Show</param>
		/// <returns></returns>
		[AllowAnonymous]
        public ActionResult Index(string msg)
        {
            // Both null and empty fall back to the generic resource text, so an empty query value
            // never leaves the page without a message.
            if (string.IsNullOrEmpty(msg))
            {
                ViewBag.ErrorMsg = Resources.MSG_GENERIC_UNKNOWN_ERROR;
            }
            else
            {
                ViewBag.ErrorMsg = msg;
            }

            return View();
        }

        /// <summary>
        /// The Missing Connection String Error Page to show
        /// </summary>
        /// <returns></returns>
        [AllowAnonymous]
        public ActionResult MissingConnectionString()
        {
            string sHeading = Resources.MSG_MISSING_CONNECTION_STRING_ERROR;
            ViewBag.Heading = sHeading;

            // This page always gets an empty friendly message; only the heading carries the text.
            string sFriendlyMsg = "";
            ViewBag.FriendlyMsg = sFriendlyMsg;

            return View();
        }

        /// <summary>
        /// The Unauthorised Error Page to show
        /// </summary>
        /// <param name="msg">The Error Message to Show</param>
        /// <returns></returns>
        [AllowAnonymous]
        public ActionResult Unauthorised(string msg)
        {
            if (string.IsNullOrEmpty(msg))
            {
                // With no message the page gets an empty string rather than a generic text, unlike
                // the other error pages.
                ViewBag.ErrorMsg = "";
            }
            else
            {
                ViewBag.ErrorMsg = msg;
            }

            return View();
        }

        /// <summary>
        /// The System Error Error Page to show
        /// </summary>
        /// <param name="msg">The Error Message to Show</param>
        /// <returns></returns>
        [AllowAnonymous]
        public ActionResult SystemError(string msg)
        {
            if (string.IsNullOrEmpty(msg))
            {
                ViewBag.ErrorMsg = Resources.MSG_GENERIC_UNKNOWN_ERROR;
            }
            else
            {
                ViewBag.ErrorMsg = msg;
            }

            return View();
        }

        /// <summary>
        /// The Database Error Error Page to show
        /// </summary>
        /// <param name="msg">The Error Message to Show</param>
        /// <returns></returns>
        [AllowAnonymous]
        public ActionResult Database(string msg)
        {
            if (string.IsNullOrEmpty(msg))
            {
                // This fixed text is not taken from the resources, so it is not localised like the
                // generic message in Index.
                ViewBag.ErrorMsg = "An error occured communicating with the database!";
            }
            else
            {
                ViewBag.ErrorMsg = msg;
            }

            return View();
        }

        /// <summary>
        /// The Missing Data Error Page to show
        /// </summary>
        /// <param name="msg">The Error Message to Show</param>
        /// <returns></returns>
        [AllowAnonymous]
        public ActionResult MissingData(string msg)
        {
            // MissingData shares its heading with MissingDataError but does not log; use
            // MissingDataError when the failure must reach the error log.
            string sHeading = Resources.MSG_MISSING_DATA_ERROR;
            ViewBag.Heading = sHeading;

            if (string.IsNullOrEmpty(msg))
            {
                ViewBag.ErrorMsg = "An error occured communicating with the database!";
            }
            else
            {
                ViewBag.ErrorMsg = msg;
            }

            return View();
        }

        /// <summary>
        /// This error page will write the error to the error logger.
        /// Include the procedure or method name that failed!
        /// ALWAYS CHECK THE ERROR LOGS!
        /// </summary>
        /// <param name="ProcName">'Include the procedure or method name that failed!</param>
        /// <param name="FriendlyMsg">The Friendly Error Message To Show</param>
        /// <param name="ErrorMsg">The Error Message To Show</param>
        /// <returns></returns>
        [AllowAnonymous]
        public ActionResult MissingDataError(string ProcName, string FriendlyMsg, string ErrorMsg)
        {
            string sHeading = Resources.MSG_MISSING_DATA_ERROR;
            ViewBag.Heading = sHeading;

            // FriendlyMsg is checked first and falls back to the fixed database text when null or
            // empty.
            if (string.IsNullOrEmpty(FriendlyMsg))
            {
                ViewBag.FriendlyMsg = "An error occured communicating with the database!";
            }
            else
            {
                ViewBag.FriendlyMsg = FriendlyMsg;
            }

            ViewBag.ErrorMsg = "";
            // The detail line is left blank when it would only repeat the friendly text, so the
            // page never shows the same message twice; an empty ErrorMsg also leaves it blank.
            if (!string.IsNullOrEmpty(ErrorMsg) && FriendlyMsg != ErrorMsg)
            {
                ViewBag.ErrorMsg = ErrorMsg;
            }

            //Log the Exception
            TraceHelper.TraceError(System.Web.HttpContext.Current, ProcName, FriendlyMsg + " Error=" + ErrorMsg, null);
            // The log entry is built from the raw FriendlyMsg parameter, not the fallback shown on
            // the page, so an empty FriendlyMsg is logged as just " Error=" followed by ErrorMsg.
            return View();
        }

        /// <summary>
        /// This error page will write the error to the error logger.
        /// Include the procedure or method name that failed!
        /// ALWAYS CHECK THE ERROR LOGS!
        /// </summary>
        /// <param name="msg">The Error Message To Show</param>
        /// <param name="ProcName">'Include the procedure or method name that failed!</param>
        /// <param name="FriendlyMsg">The Friendly Error Message To Show</param>
        /// <param name="ErrorMsg">The Error Message To Show</param>
        /// <returns></returns>
        [AllowAnonymous]
        public ActionResult GridError(string msg, string ProcName, string FriendlyMsg, string ErrorMsg)
        {
            string sHeading = Resources.MSG_GENERIC_GRID_EROR;
            ViewBag.Heading = sHeading;


            // The friendly text is picked in order: FriendlyMsg, then msg, then the fixed grid
            // message; msg is never logged, only shown.
            if (!string.IsNullOrEmpty(FriendlyMsg))
            {
                ViewBag.FriendlyMsg = FriendlyMsg;
            }
            else
            {
                if (!string.IsNullOrEmpty(msg))
                {
                    ViewBag.FriendlyMsg = msg;
                }
                else
                {
                    ViewBag.FriendlyMsg = "An error occured loading the Grid!";
                }
            }

            // Unlike MissingDataError, the detail is shown even when it equals the friendly text,
            // so the same message can appear twice.
            ViewBag.ErrorMsg = "";
            if (!string.IsNullOrEmpty(ErrorMsg))
            {
                ViewBag.ErrorMsg = ErrorMsg;
            }

            //Log the Exception
            TraceHelper.TraceError(System.Web.HttpContext.Current, ProcName, FriendlyMsg + " Error=" + ErrorMsg, null);
            return View();
        }

        /// <summary>
        /// This error page will write the error to the error logger.
        /// Include the procedure or method name that failed!
        /// ALWAYS CHECK THE ERROR LOGS!
        /// </summary>
        /// <param name="msg">The Error Message To Show</param>
        /// <param name="ProcName">'Include the procedure or method name that failed!</param>
        /// <param name="FriendlyMsg">The Friendly Error Message To Show</param>
        /// <param name="ErrorMsg">The Error Message To Show</param>
        /// <returns></returns>
        [AllowAnonymous]
        public ActionResult AjaxError(string msg, string ProcName, string FriendlyMsg, string ErrorMsg)
        {
            string sHeading = Resources.MSG_GENERIC_AJAX_ERROR;
            ViewBag.Heading = sHeading;


            // The friendly text falls back through FriendlyMsg, msg, ErrorMsg and then the fixed
            // AJAX message, so a call with only ErrorMsg still shows that text as the friendly
            // line.
            if (!string.IsNullOrEmpty(FriendlyMsg))
            {
                ViewBag.FriendlyMsg = FriendlyMsg;
            }
            else
            {
                if (!string.IsNullOrEmpty(msg))
                {
                    ViewBag.FriendlyMsg = msg;
                }
                else
                {
                    if (!string.IsNullOrEmpty(ErrorMsg))
                    {
                        // When this branch runs, ErrorMsg is set further down as the detail as
                        // well, so the page shows the same text on both lines.
                        ViewBag.FriendlyMsg = ErrorMsg;
                    }
                    else
                    {
                        ViewBag.FriendlyMsg = "An error occured calling Ajax!";
                    }
                }
            }

            // ProcName is shown to the user here as the location of the failure as well as being
            // passed to the log; it may be null when the caller leaves it out.
            ViewBag.Location = ProcName;

            ViewBag.ErrorMsg = "";
            if (!string.IsNullOrEmpty(ErrorMsg))
            {
                ViewBag.ErrorMsg = ErrorMsg;
            }

            //Log the Exception
            TraceHelper.TraceError(System.Web.HttpContext.Current, ProcName, FriendlyMsg + " Error=" + ErrorMsg, null);
            return View();
        }

        /// <summary>
        /// The DataLoad Error Page to show
        /// </summary>
        /// <param name="msg">The Error Message to Show</param>
        /// <returns></returns>
        [AllowAnonymous]
        public ActionResult DataLoad(string msg)
        {
            // The data load page uses the generic database heading, while Database itself sets no
            // heading.
            string sHeading = Resources.MSG_GENERIC_DATABASE_ERROR;
            ViewBag.Heading = sHeading;

            if (string.IsNullOrEmpty(msg))
            {
                ViewBag.ErrorMsg = "An error occured Loading data from the database!";
            }
            else
            {
                ViewBag.ErrorMsg = msg;
            }

            return View();
        }

        /// <summary>
        /// The Data Not Found Error Page to show
        /// </summary>
        /// <param name="msg">The Error Message to Show</param>
        /// <returns></returns>
        [AllowAnonymous]
        public ActionResult NotFound(string msg)
        {
            if (string.IsNullOrEmpty(msg))
            {
                // This fixed text differs from the resource text used by Index and SystemError, so
                // changing that resource does not change this page.
                ViewBag.ErrorMsg = "An Unknown error has occured!";
            }
            else
            {
                ViewBag.ErrorMsg = msg;
            }

            return View();
        }
    }
}
