/*
 * Runs one queued process-agent event through three steps in order: PreProcess, then Process only
 * when CurrentlyProcessedTaskStatusID is not Failed, then PostProcess. Derived classes override
 * the virtual steps and share the event, the event log, the status and the error message through
 * these properties.
 */
namespace SELDEVEX.ProcessAgent
{
    class BaseQueueEventProcessor
    {
        public string ErrorMessage { get; set; }
        public ProcessAgentHelper.ProcessAgentTaskHistoryStatusID CurrentlyProcessedTaskStatusID { get; set; }

        protected ProcessAgentTaskEventView CurrentlyProcessedEvent { get; set; }
        protected System.Diagnostics.EventLog EventLog { get; set; }

        public BaseQueueEventProcessor(System.Diagnostics.EventLog EventLog, ProcessAgentTaskEventView CurrentlyProcessedEvent)
        {
            this.EventLog = EventLog;
            this.CurrentlyProcessedEvent = CurrentlyProcessedEvent;
        }

        public void Initialise()
        {
            PreProcess();

            // A PreProcess override that sets the status to Failed skips Process, but PostProcess
            // still runs in every case.
            if (CurrentlyProcessedTaskStatusID != ProcessAgentHelper.ProcessAgentTaskHistoryStatusID.Failed)
            {
                Process();
            }

            PostProcess();
        }

        public virtual void PreProcess()
        {
        }

        protected virtual void Process()
        {
        }

        protected virtual void PostProcess()
        {
        }
    }
}
