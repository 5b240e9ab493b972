/*
 * Adapts DataHelper for the process agent: the connection string comes from the agent's start-up
 * setting, and the logged-in user is always reported as a fixed name.
 */
namespace SELDEVEX.ProcessAgent
{
    class DataHelperProcessAgent : DataHelper
    {
        public override string GetConnectionString()
        {
            return SELDEVEX.ProcessAgent.ProcessAgentStartUp.SQLConnectionString;
        }

        protected override string GetLoggedInUser()
        {
            return "Process Agent";
        }
    }
}
