using Kendo.Mvc;
using Kendo.Mvc.Extensions;
using Kendo.Mvc.UI;
using BrileDor.BL;
using BrileDor.BL.Extensions;
using BrileDor.Helpers;
using BrileDor.Models;
using System;
using System.Collections.Generic;
using System.Configuration;
using System.Linq;
using System.Web;
using System.Web.Configuration;
using System.Web.Mvc;
using TC.DAL.DataMGT;
using TC.DAL.Utils;
using static TC.DAL.Utils.OGWPermission;
using TC.DAL.DataMGT.DTO;
using TC.DALHelpers;
using BrileDor.Cache;
using System.Security.Principal;

namespace BrileDor.Controllers
{
    public class SysinfoController : Controller
    {
        private string _MissingAcademicYearMsg = "Academic Year is missing";
        private static string _ClassName = StringUtils.ShortenFullNamespace(new System.Diagnostics.StackFrame().GetMethod().DeclaringType.FullName);
        private static Permission _StaffPermission = Permission.Staff;
        private static Permission _StudentPermission = Permission.Student;
        private static Permission _NonePermission = Permission.None;

        public ActionResult Index()
        {
            HttpContext AppContext = System.Web.HttpContext.Current;
            TraceHelper.TraceNonError(AppContext, "Sysinfo.Index.Get", "Init");

            SysInfoDetails SysInfoDetailsModel = new SysInfoDetails();
            try
            {

                SysInfoDetailsModel.Name1 = System.Web.HttpContext.Current.Request.LogonUserIdentity.Name;
                SysInfoDetailsModel.Name2 = System.Web.HttpContext.Current.User.Identity.Name;
                SysInfoDetailsModel.Name3 = System.Environment.UserName;
                SysInfoDetailsModel.Name4 = System.Security.Principal.WindowsIdentity.GetCurrent().Name;


                if (System.Web.HttpContext.Current.Request.LogonUserIdentity.IsAuthenticated)
                {
                    SysInfoDetailsModel.IsAuthenticated = "Yes";
                }
                else
                {
                    SysInfoDetailsModel.IsAuthenticated = "No";
                }

                // --- Add a check for the Database TimeZone
                string ZonedName = DataHelper.GetDatabaseTimezone(AppContext);
                if (ZonedName.ToUpper().Contains("LONDON"))
                {
                    SysInfoDetailsModel.InfoMsg = "";
                }
                else if (ZonedName.ToUpper().Contains("UNKNOWN"))
                {
                    SysInfoDetailsModel.InfoMsg = "";
                }
                else
                {
                    SysInfoDetailsModel.InfoMsg = $"The Database Timezone is\n  '{ZonedName}'. It is recommended Onegrade uses a Database with a UK Timezone.";
                }

            }
            catch (Exception ex)
            {
                SysInfoDetailsModel.ErrMsg = ex.Message;
            }

            // Return the UiModel>            
            return View(SysInfoDetailsModel);

        }
        public ActionResult FullInfo()
        {
            HttpContext AppContext = System.Web.HttpContext.Current;
            TraceHelper.TraceNonError(AppContext, "Sysinfo.Index.Get", "Init");

            SysInfoDetails SysInfoDetailsModel = new SysInfoDetails();
            try
            {
                AuthenticationSection authenticationSection = (AuthenticationSection)WebConfigurationManager.OpenWebConfiguration("/").GetSection("system.web/authentication");
                SysInfoDetailsModel.ConfigAuthType = authenticationSection.Mode.ToString();


                SysInfoDetailsModel.AuthenticationType = System.Web.HttpContext.Current.User.Identity.AuthenticationType;


                // The system Authentication Setting
                SystemFlagsHelper.SystemAuthType HelperAuthType = SystemFlagsHelper.GetSystemAuthSetting();
                if (HelperAuthType == SystemFlagsHelper.SystemAuthType.WindowsAuth)
                {
                    SysInfoDetailsModel.SystemFlagAuthType = "Windows Auth=Yes";
                }
                else if (HelperAuthType == SystemFlagsHelper.SystemAuthType.FormsAuth)
                {
                    SysInfoDetailsModel.SystemFlagAuthType = "Forms Auth=Yes";
                }
                else if (HelperAuthType == SystemFlagsHelper.SystemAuthType.DemoMode)
                {
                    SysInfoDetailsModel.SystemFlagAuthType = "Demo Mode =Yes";
                }


                // The Logged in Details
                UserDetsDTO LoginDTOresult = SecurityHelper.GetUserLoginDetails(AppContext);
                //Detect the Logged in WebSession Type
                if (LoginDTOresult.IsLoggedInOk)
                {
                    SysInfoDetailsModel.LoggedInOneGrade = "Yes";
                    SysInfoDetailsModel.UsernameOneGrade = LoginDTOresult.UserName;
                    if (LoginDTOresult.IntegratedAuthentication)
                    {
                        SysInfoDetailsModel.AuthTypeOneGrade = "Integrated Authentication";
                    }
                    else
                    {
                        SysInfoDetailsModel.AuthTypeOneGrade = "Forms Authentication";
                    }

                }
                else
                {
                    SysInfoDetailsModel.LoggedInOneGrade = "No";
                    SysInfoDetailsModel.UsernameOneGrade = "";
                    SysInfoDetailsModel.AuthTypeOneGrade = "";
                }



                SysInfoDetailsModel.Name1 = System.Web.HttpContext.Current.Request.LogonUserIdentity.Name;
                SysInfoDetailsModel.Name2 = System.Web.HttpContext.Current.User.Identity.Name;
                SysInfoDetailsModel.Name3 = System.Environment.UserName;
                SysInfoDetailsModel.Name4 = System.Security.Principal.WindowsIdentity.GetCurrent().Name;


                if (System.Web.HttpContext.Current.Request.LogonUserIdentity.IsAuthenticated)
                {
                    SysInfoDetailsModel.IsAuthenticated = "Yes";
                }
                else
                {
                    SysInfoDetailsModel.IsAuthenticated = "No";
                }



            }
            catch (Exception ex)
            {
                SysInfoDetailsModel.ErrMsg = ex.Message;
            }

            // Return the UiModel>            
            return View(SysInfoDetailsModel);

        }

        [Authorize]
        public ActionResult SysInfo()
        {
            String ThisControllerName = this.PathGet(_ClassName);
            HttpContext AppContext = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, ThisControllerName);
            ViewBag.Title = "System Information";
            SysInfoViewModel UiModel = new SysInfoViewModel();
            UiModel.ScreenSize = "";

            // Assembly Versions
            UiModel.ProductVersion = ScriptCache.GetDatabaseVersionWeb();
            UiModel.AssemblyVersion = ScriptCache.GetWebsiteVersionSimple();
            UiModel.BuildType = "Release";
#if DEBUG
            UiModel.BuildType = "DEBUG";
#endif


            // Connection String
            foreach (string connectionToken in ConfigHelper.GetConnectionString().Split(';'))
            {
                if (connectionToken.ToUpper().StartsWith("SERVER"))
                {
                    UiModel.ConnectionServer = GetToken(connectionToken, '=');
                }
                if (connectionToken.ToUpper().StartsWith("DATABASE"))
                {
                    UiModel.ConnectionDatabase = GetToken(connectionToken, '=');
                }

                if (connectionToken.ToUpper().StartsWith("TRUSTED_CONNECTION"))
                {
                    UiModel.ConnectionTrusted = GetToken(connectionToken, '=');
                }
                if (connectionToken.ToUpper().StartsWith("USER"))
                {
                    UiModel.ConnectionUser = GetToken(connectionToken, '=');
                }

            }

            String ValueQueryStore = ScriptCache.GetDatabaseQueryStore();
            String ValueCompatibilityLevel = ScriptCache.GetDatabaseCompatibilityLevel();
            UiModel.DatabaseOptions = "QueryStore=" + ValueQueryStore + "    CompatibilityLevel=" + ValueCompatibilityLevel;

            string ConfigAUTH_MODE = ConfigurationManager.AppSettings["OGP_AUTH_MODE"];
            string ConfigTRACE_ALL = "";
            ConfigTRACE_ALL = ConfigurationManager.AppSettings["OGP_TRACE_ALL"];
            string ConfigTRACE_LOCATION = ConfigurationManager.AppSettings["OGP_TRACE_LOCATION"];
            string ConfigTRACE_KEEPFOR = ConfigurationManager.AppSettings["OGP_TRACE_KEEPFOR"];
            string ConfigTIMEOUT_SEARCH = ConfigurationManager.AppSettings["OGP_SEARCH_TIMEOUT_SECONDS"];
            string ConfigTIMEOUT_SAVE = ConfigurationManager.AppSettings["OGP_DATASAVE_TIMEOUT_SECONDS"];
            string ConfigTIMEOUT_LOAD = ConfigurationManager.AppSettings["OGP_DATALOAD_TIMEOUT_SECONDS"];
            String ConfigTIMEOUT_LOGOUT = ConfigurationManager.AppSettings["OGP_TIMOUT_LOGOUT_SECONDS"];

            UiModel.AuthMode = ConfigAUTH_MODE;
            if (!string.IsNullOrEmpty(ConfigTRACE_ALL))
            {
                if (ConfigTRACE_ALL == "0")
                {
                    UiModel.TraceType = "Errors Only";
                }
                else if (ConfigTRACE_ALL == "1")
                {
                    UiModel.TraceType = "Full Trace";
                }
                else
                {
                    UiModel.TraceType = "None";
                }
            }
            UiModel.SessionTimeout = HttpContext.Session.Timeout.ToString();
            UiModel.TraceLocation = ConfigTRACE_LOCATION;
            UiModel.TraceKeep = ConfigTRACE_KEEPFOR;


            UiModel.TimeoutSearch = ConfigTIMEOUT_SEARCH;
            UiModel.TimeoutSave = ConfigTIMEOUT_SAVE;
            UiModel.TimeoutLoad = ConfigTIMEOUT_LOAD;
            if (!string.IsNullOrEmpty(ConfigTIMEOUT_LOGOUT))
            {
                int timeoutMinutes = (Convert.ToInt32(ConfigTIMEOUT_LOGOUT) / 60);
                UiModel.TimeoutInactivity = timeoutMinutes.ToString();
            }

            // Session Variables
            UiModel.SessionDetails = $"{HttpContext.Session.Count} Objects";


            // --- Add a check for the Database TimeZone
            string ZonedName = DataHelper.GetDatabaseTimezone(AppContext);
            if (ZonedName.ToUpper().Contains("LONDON"))
            {
                UiModel.InfoMsg = "";
            }
            else if (ZonedName.ToUpper().Contains("UNKNOWN"))
            {
                UiModel.InfoMsg = "";
            }
            else
            {
                UiModel.InfoMsg = $"The Database Timezone is\n  '{ZonedName}'. It is recommended Onegrade uses a Database with a UK Timezone.";
            }

            return View(UiModel);
        }

        private static string GetToken(string tokenvalue, char token)
        {
            string rVal = "";
            if (tokenvalue.Contains(token))
            {
                rVal = tokenvalue.Split(token)[1];
            }
            return rVal;
        }


        [HttpPost]
        public ActionResult StaffAdmins_AjaxRead([DataSourceRequest] DataSourceRequest request)
        {
            // Set up what we need to use and log.
            String ThisControllerName = this.PathGet(_ClassName);
            HttpContext AppContext = SessionHelper.PerformInitFunctions(System.Web.HttpContext.Current, ThisControllerName, ajaxCall: true);

            BaseViewModel ErrorHandler = new BaseViewModel();
            Object selectedStaffGroupsType = AppContext.Session["SELECTED_STAFFGROUPS_TYPE"];
            string groupTypeProduct = null;
            if (selectedStaffGroupsType != null)
            {
                groupTypeProduct = (string)selectedStaffGroupsType;
            }

            List<GroupGridViewModel> UiModels = new List<GroupGridViewModel>();
            String connectionString = this.GetConnectionString();
            // Check their permission to data, and extract which staff they may view - 
            // this may differ depending on their role (E.G. Admin, StaffMember, Student)
            // and Filter (QualWise Staff, OneGrade Staff etc).
            UserDetsDTO LogonDTO = SecurityHelper.GetUserLoginDetails(AppContext);
            var StaffID = LogonDTO.StaffID;
            var IsAdmin = LogonDTO.IsAdmin;

            // Who are we? What year is it? 
            String AcademicYear = SystemCache.GetSelectedYear();
            if (string.IsNullOrEmpty(AcademicYear))
            {
                ErrorHandler.IsSuccess = false;
                ErrorHandler.ErrorMsg = ErrorHandler.FriendlyMsg = _MissingAcademicYearMsg;
            }
            UserListDTO list = new UserListDTO();
            // Get data.
            if (ErrorHandler.IsSuccess == true)
            {
                SystemMGR SysMGR = new SystemMGR(SessionHelper.GetSessionParams(AppContext));
                list = SysMGR.LoadAllStaffAdmins();
                if (list.Success == true)
                {
                    ErrorHandler.IsSuccess = true;
                    ErrorHandler.SuccessMsg = $"{list.DTOlist.Count()} Staff Adins Loaded";
                }
                else
                {
                    ErrorHandler.IsSuccess = false;
                    ErrorHandler.ErrorMsg = list.ErrMsg;
                    ErrorHandler.FriendlyMsg = list.FriendlyMsg;
                }
            }
            if (ErrorHandler.IsSuccess == true)
            {
                // Success. Build up an info msg and return.
                TraceHelper.TraceNonError(AppContext, ThisControllerName, $"Success: {ErrorHandler.SuccessMsg}");
                var result = list.DTOlist.ToDataSourceResult(request);
                return Json(result);
            }
            else
            {
                // A Problem occurred, display UiModel about it.
                TraceHelper.TraceNonError(AppContext, ThisControllerName, $"Error: {ErrorHandler.ErrorMsg}");
                var ErrorList = new List<string>();
                ErrorList.Add("ERRORTYPE=AJAX");
                ErrorList.Add($"PROCNAME={ThisControllerName}");
                ErrorList.Add($"FriendlyMsg={ErrorHandler.FriendlyMsg}");
                ErrorList.Add($"ERRORMSG={ErrorHandler.ErrorMsg}");
                var result = new DataSourceResult { Errors = ErrorList };
                return Json(result);
            }
        }
    }
}
