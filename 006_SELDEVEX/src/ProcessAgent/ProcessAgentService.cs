using System.ComponentModel;
using System.ServiceProcess;

namespace SELDEVEX.ProcessAgent
{
    /// <summary>
    /// The Windows service. On start it checks the database named in ProcessAgent.exe.config
    /// (ProcessAgentStartUp writes a failure to the event log) and only then starts the queue
    /// adder, the queue processor and the message processor.
    /// </summary>
    public class ProcessAgentService : ServiceBase
    {
        public const string ProcessAgentServiceName = "College Live Process Agent";

        public ProcessAgentService()
        {
            ServiceName = ProcessAgentServiceName;
        }

        static void Main()
        {
            ServiceBase.Run(new ProcessAgentService());
        }

        protected override void OnStart(string[] args)
        {
            ProcessAgentStartUp startUp = new ProcessAgentStartUp(EventLog);
            if (!startUp.IsSuccessful)
            {
                ExitCode = 1;
                Stop();
                return;
            }

            new QueueAdder(EventLog).Initialise();
            new QueueProcessor(EventLog).Initialise();
            new MessageProcessor(EventLog).Initialise();
            ProcessAgentHelper.UpdateProcessAgentStatus(ProcessAgentHelper.ProcessAgentStatusTypeID.Running, "Started");
        }

        /// <summary>
        /// The engine threads run for the life of the process, so stopping ends the process.
        /// </summary>
        protected override void OnStop()
        {
            if (ExitCode == 0)
                ProcessAgentHelper.UpdateProcessAgentStatus(ProcessAgentHelper.ProcessAgentStatusTypeID.Stopped, "Stopped");
            System.Environment.Exit(ExitCode);
        }
    }

    /// <summary>
    /// Registers the service when InstallUtil runs on ProcessAgent.exe (InstallerProcessAgent).
    /// </summary>
    [RunInstaller(true)]
    public class ProjectInstaller : System.Configuration.Install.Installer
    {
        public ProjectInstaller()
        {
            Installers.Add(new ServiceProcessInstaller { Account = ServiceAccount.LocalSystem });
            Installers.Add(new ServiceInstaller { ServiceName = ProcessAgentService.ProcessAgentServiceName, StartType = ServiceStartMode.Automatic });
        }
    }
}
