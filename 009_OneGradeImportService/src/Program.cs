using System.ServiceProcess;

namespace OneGradeImportService
{
    static class Program
    {
        /// <summary>
        /// The service control manager (or mono-service here) starts the service through this.
        /// </summary>
        static void Main()
        {
            ServiceBase.Run(new ServiceBase[] { new ImportService1() });
        }
    }
}
