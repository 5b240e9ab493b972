/*
 * Data holder for the import detail page: the import record, its task and schedule, queue and
 * history grids, panel and message. The empty constructor leaves every property null.
 */
using System.Web;
using System.Data.SqlClient;
using System.Web.Mvc;

namespace SELDEVEX
{
    public class ImportDetailViewModel
    {
        public vImportView vImport { get; set; }
        public ProcessAgentTaskScheduleView ProcessAgentTaskScheduleView { get; set; }
        public ProcessAgentTaskView ProcessAgentTaskView { get; set; }
        public Grid GridImportQueue { get; set; }
        public Grid GridImportHistory { get; set; }
        public PagePanel PagePanel { get; set; }
        public MessageViewer MessageViewer { get; set; }
        public ImportDetailViewModel()
        {
        }
    }
}
