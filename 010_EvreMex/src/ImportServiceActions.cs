/*
 * Finds, queries, starts, stops, installs and removes a Windows service whose name comes from
 * Global, using the Service Control Manager through ServiceController and the service's registered
 * executable path through WMI. The class holds no state. Every operation re-enumerates the
 * installed services and looks up the service by name through GetService, so each call sees the
 * current set of services. Most string-returning methods return an empty string on success and
 * text starting with "Error" on failure. Install and uninstall catch and log their exceptions,
 * while the start and stop methods let controller exceptions reach the caller.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Configuration.Install;
using System.Linq;
using System.Management;
using System.ServiceProcess;
using System.Windows.Forms;

namespace EvreMex
{
    //----------------------------------------------------------------------------
    // CLASS HEADER:    ImportServiceActions
    //
    // DESCRIPTION:     Contains common import service related functions 
    //
    //----------------------------------------------------------------------------
    public class ImportServiceActions
    {

        //----------------------------------------------------------------------------
        // FUNCTION HEADER:   GetInstalledServicesWithPrefix
        //
        // DESCRIPTION:   Get a list of installed services for this configuration
        //
        //----------------------------------------------------------------------------
        public static List<ServiceController> GetInstalledServicesWithPrefix()
        {
            // Upper-casing both sides makes the prefix match case-insensitive, so a prefix of
            // "imp" also matches a service named "IMPORTER".
            string serviceName = Global.ImportServiceNamePrefix.ToUpper();
            List<ServiceController> hits = new List<ServiceController>();

            // GetServices returns a snapshot of all installed services. The filter keeps every
            // name that begins with the prefix, in enumeration order, and yields an empty list
            // when none match.
            foreach (ServiceController service in System.ServiceProcess.ServiceController.GetServices().Where(x => x.ServiceName.ToUpper().StartsWith(serviceName)))
            {
                hits.Add(service);
            }
            return hits;

        }   // GetInstalledServicesWithPrefix

        //----------------------------------------------------------------------------
        // FUNCTION HEADER:   GetInstalledServiceWithSuffix
        //
        // DESCRIPTION:   Find a service with this configs suffix
        //
        //----------------------------------------------------------------------------
        public static List<ServiceController> GetInstalledServiceWithSuffix()
        {
            // StartsWith is used here rather than equality, so if this name were "SVC1", a service
            // named "SVC12" would be returned too. Use GetService for an exact match.
            string serviceName = Global.ImportServiceNameWithSuffix().ToUpper();
            List<ServiceController> hits = new List<ServiceController>();

            foreach (ServiceController service in System.ServiceProcess.ServiceController.GetServices().Where(x => x.ServiceName.ToUpper().StartsWith(serviceName)))
            {
                hits.Add(service);
            }
            return hits;

        }     // GetInstalledServiceWithSuffix

        //----------------------------------------------------------------------------
        // FUNCTION HEADER:   GetService
        //
        // DESCRIPTION:   Get service object for supplied name
        //
        //----------------------------------------------------------------------------
        public static ServiceController GetService(string serviceName)
        {
            // Only an exact, case-insensitive match counts. Calling ToUpper on a null serviceName
            // throws before any lookup happens.
            string serviceNameUpper = serviceName.ToUpper();

            // FirstOrDefault yields null when no service has this name, which is how every other
            // method here detects "not found".
            return System.ServiceProcess.ServiceController.GetServices()
                .Where(x => x.ServiceName.ToUpper() == serviceNameUpper)
                .FirstOrDefault();

        }    // GetService

        //----------------------------------------------------------------------------
        // FUNCTION HEADER:   EscapeWmiValue
        //
        // DESCRIPTION:   Escape a value for use inside a quoted WMI object path key
        //
        //----------------------------------------------------------------------------
        private static string EscapeWmiValue(string value)
        {
            // Backslashes are doubled first, so the backslash added in front of each quote is not
            // doubled again. For example, a\b'c becomes a\\b\'c, which keeps the single-quoted key
            // in the WMI object path intact.
            return value.Replace("\\", "\\\\").Replace("'", "\\'");

        }   // EscapeWmiValue

        //----------------------------------------------------------------------------
        // FUNCTION HEADER:   GetServicePathNoFilename
        //
        //----------------------------------------------------------------------------
        /// <returns>Returns the path without OneGradeImportService.exe</returns>
        public static string GetServicePathNoFilename(string serviceName)
        {
            string sPath = "";
            try
            {
                // The key is quoted with single quotes, so the name must be escaped or a quote in
                // it would end the key early.
                using (ManagementObject wmiService = new ManagementObject("Win32_Service.Name='" + EscapeWmiValue(serviceName) + "'"))
                {
                    // Get binds to the actual service instance. If no service has this name it
                    // throws, and the catch below turns that into an error string rather than an
                    // exception.
                    wmiService.Get();
                    sPath = wmiService["PathName"].ToString();
                    // Quotes are stripped because paths containing spaces are usually registered
                    // in quotes. Any arguments after the executable stay in the string.
                    sPath = sPath.Replace("\"", "");

                    // Only the text before the service executable's file name is kept, including
                    // the trailing separator, so C:\Svc\<exe> becomes C:\Svc\. If that file name
                    // is not found, the whole path is returned unchanged.
                    if (sPath.ToUpper().Contains(".EXE"))
                    {
                        int iPos = sPath.ToUpper().IndexOf("ONEGRADEIMPORTSERVICE.EXE");
                        if (iPos >= 0)
                        {
                            sPath = sPath.Substring(0, iPos);
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // Callers receive this message in place of a path, so they must check for the
                // "Error" prefix before using the result as a file system path.
                sPath = "Error: Unable to retrieve path (" + ex.Message + ")";
            }
            return sPath;
        }   // GetServicePathNoFilename

        //----------------------------------------------------------------------------
        // FUNCTION HEADER:   GetServicePathIncFilename
        //
        //----------------------------------------------------------------------------
        /// <returns>Returns the path with OneGradeImportService.exe</returns>
        public static string GetServicePathIncFilename(string serviceName)
        {
            string sPath = "";
            try
            {
                using (ManagementObject wmiService = new ManagementObject("Win32_Service.Name='" + EscapeWmiValue(serviceName) + "'"))
                {
                    wmiService.Get();
                    sPath = wmiService["PathName"].ToString();
                    // Same lookup as GetServicePathNoFilename but without trimming, so the result
                    // is the full registered command with quotes removed.
                    sPath = sPath.Replace("\"", "");
                }
            }
            catch (Exception ex)
            {
                sPath = "Error: Unable to retrieve path (" + ex.Message + ")";
            }
            return sPath;
        }   // GetServicePathIncFilename

        //----------------------------------------------------------------------------
        // FUNCTION HEADER:  GetServiceStatusMsg
        //
        //----------------------------------------------------------------------------
        public static string GetServiceStatusMsg()
        {
            string statusMsg = "Unknown";

            ServiceControllerStatus status;
            uint count = 0;
            // Polls until the service settles at Running or Stopped. The body runs at most 30
            // times, so the sleeps add up to about 3 seconds. A fresh controller is fetched on
            // each pass so a new status is read each time.
            do
            {
                ServiceController sc = ImportServiceActions.GetService(Global.ImportServiceNameWithSuffix());

                // The service can be removed while polling, so the lookup is checked on every
                // pass, not just the first.
                if (sc == null)
                    return "Service Not Found";

                // The sleep runs before every read, including the first, so even a service that is
                // already settled costs at least 100 ms.
                System.Threading.Thread.Sleep(100);
                status = sc.Status;
            } while (status != ServiceControllerStatus.Running
                && status != ServiceControllerStatus.Stopped
                && ++count < 30);

            // After the polling limit the status may still be a pending or paused state, which the
            // branches below report by name.
            if (status == ServiceControllerStatus.Running)
                statusMsg = "Service is Running";
            else if (status == ServiceControllerStatus.Stopped)
                statusMsg = "Service is Stopped";
            else if (status == ServiceControllerStatus.Paused)
                statusMsg = "Service is Paused";
            else if (status == ServiceControllerStatus.StartPending)
                statusMsg = "Service is StartPending";
            else if (status == ServiceControllerStatus.ContinuePending)
                statusMsg = "Service is ContinuePending";
            else if (status == ServiceControllerStatus.StopPending)
                statusMsg = "Service is StopPending";
            else if (status == ServiceControllerStatus.PausePending)
                statusMsg = "Service is PausePending";
            else
                statusMsg = "Service Status is Unknown";

            return statusMsg;

        }     // GetServiceStatusMsg

        //----------------------------------------------------------------------------
        // FUNCTION HEADER:   IsServiceRunning
        //
        //----------------------------------------------------------------------------
        public static bool IsServiceRunning()
        {
            // Uses the same bounded polling as GetServiceStatusMsg. A service still pending after
            // about 3 seconds counts as not running.
            ServiceControllerStatus status;
            uint count = 0;
            do
            {
                ServiceController sc = ImportServiceActions.GetService(Global.ImportServiceNameWithSuffix());

                if (sc == null)
                    return false;

                System.Threading.Thread.Sleep(100);
                status = sc.Status;
            } while (status != ServiceControllerStatus.Running
                && status != ServiceControllerStatus.Stopped
                && ++count < 30);

            return (status == ServiceControllerStatus.Running);

        }   // IsServiceRunning

        //----------------------------------------------------------------------------
        // FUNCTION HEADER:    IsServiceInstalled
        //
        // DESCRIPTION:   Determines if the service is registered on 'this' system
        //
        //----------------------------------------------------------------------------
        public static bool IsServiceInstalled()
        {
            // Uses GetService's exact, case-insensitive match, unlike the prefix matching in
            // GetInstalledServiceWithSuffix.
            return (GetService(Global.ImportServiceNameWithSuffix()) != null);

        }     // IsServiceInstalled

        //----------------------------------------------------------------------------
        // FUNCTION HEADER:   StopService
        //
        //----------------------------------------------------------------------------
        public static string StopService()
        {
            string rs = "";

            ServiceController sc = ImportServiceActions.GetService(Global.ImportServiceNameWithSuffix());

            if (sc == null)
                return "Error: Service not found";

            // Stop throws if the service cannot accept a stop request, such as when it is already
            // stopped. That exception is not caught here.
            sc.Stop();
            // WaitForStatus has no timeout here, so this call blocks until the service reports
            // Stopped.
            sc.WaitForStatus(ServiceControllerStatus.Stopped);

            return rs;

        }   // StopService

        //----------------------------------------------------------------------------
        // FUNCTION HEADER:   StartService
        //
        //----------------------------------------------------------------------------
        public static string StartService()
        {
            string rs = "";

            ServiceController sc = ImportServiceActions.GetService(Global.ImportServiceNameWithSuffix());

            if (sc == null)
                return "Error: Service not found";

            // This returns as soon as the start request is sent; an empty string does not mean the
            // service is running. StartServiceAndWait waits for Running instead.
            sc.Start();

            return rs;

        }   // StartService

        //----------------------------------------------------------------------------
        // FUNCTION HEADER:   StartServiceAndWait
        //
        //----------------------------------------------------------------------------
        public static string StartServiceAndWait()
        {
            string rs = "";

            ServiceController sc = ImportServiceActions.GetService(Global.ImportServiceNameWithSuffix());

            if (sc == null)
                return "Error: Service not found";

            sc.Start();
            // Waits with no timeout, so the method returns only after Running is observed. A
            // service that never reaches Running keeps the caller blocked.
            sc.WaitForStatus(ServiceControllerStatus.Running);

            return rs;

        }   // StartServiceAndWait

        //----------------------------------------------------------------------------
        // FUNCTION HEADER:  UninstallService
        //
        //----------------------------------------------------------------------------
        public static string UninstallService()
        {
            string res = "";
            // Fields are not zero-padded, so a minute of 7 is written as 7 rather than 07.
            string logTxt = $"{DateTime.Now.Day}-{DateTime.Now.Month}-{DateTime.Now.Year} {DateTime.Now.Hour}:{DateTime.Now.Minute}:{DateTime.Now.Second}";

            try
            {
                string logPathname = Global.LogFilesPath();

                Global.WriteTextToFile(logTxt + " Uninstalling ImportService " + Global.ImportServiceNameWithSuffix());

                // The installer writes its own log to the path given here. Without this context
                // the installer has nowhere to log.
                InstallContext context = new InstallContext(logPathname, null);

                // Removal needs only the service name; no executable path is given.
                ServiceInstaller serviceInstaller =
                    new ServiceInstaller
                    {
                        Context = context,
                        ServiceName = Global.ImportServiceNameWithSuffix(),
                    };

                // Uninstall accepts a null saved state, unlike Install below, which needs a
                // dictionary.
                serviceInstaller.Uninstall(null);
            }
            catch (Exception ex)
            {
                // The exception is logged and reported as a string instead of being rethrown, so
                // callers must check the result.
                res = "Error: " + ex.Message;
                Global.WriteTextToFile(res);
            }
            return res;
        }     // UninstallService

        //----------------------------------------------------------------------------
        // FUNCTION HEADER:  InstallService
        //
        //----------------------------------------------------------------------------
        public static string InstallService(string filenamePath)
        {
            string res = "";
            string logTxt = $"{DateTime.Now.Day}-{DateTime.Now.Month}-{DateTime.Now.Year} {DateTime.Now.Hour}:{DateTime.Now.Minute}:{DateTime.Now.Second}";

            try
            {
                string logPath = Global.LogFilesPath();

                Global.WriteTextToFile(logTxt + " Installing ImportService " + Global.ImportServiceNameWithSuffix());

                ServiceProcessInstaller processInstaller = new ServiceProcessInstaller();

                // The relative log file name resolves against the current working directory. The
                // /assemblypath parameter supplies the executable that the registered service will
                // run, taken from filenamePath.
                InstallContext context = new InstallContext("service_install.log",
                    new string[] { $"/assemblypath={filenamePath}" });


                //Set the parameters for the ServiceInstaller class
                ServiceInstaller serviceInstaller =
                    new System.ServiceProcess.ServiceInstaller
                    {
                        Context = context,
                        DisplayName = Global.ImportServiceNameWithSuffix(),
                        ServiceName = Global.ImportServiceNameWithSuffix(),
                        Description = "OneGrade Import Service by Brightfield Learning Ltd.",
                        StartType = System.ServiceProcess.ServiceStartMode.Automatic,
                        Parent = processInstaller,
                    };

                // This is set after the parent link but before Install, which is when the account
                // is read. The service runs as the built-in LocalService account.
                processInstaller.Account = ServiceAccount.LocalService;



                // Install throws if the state dictionary is null, so an empty dictionary is passed
                // even though it is not kept afterwards.
                IDictionary savedState = new System.Collections.Specialized.ListDictionary();
                // Registering a service with the Service Control Manager requires administrator
                // rights. Any failure lands in the catch below and is returned as an "Error"
                // string.
                serviceInstaller.Install(savedState);
            }
            catch (Exception ex)
            {
                res = "Error: " + ex.Message;
                Global.WriteTextToFile(res);
            }

            return res;
        }   // InstallService

    }   // ImportServiceActions

}   // EvreMex
