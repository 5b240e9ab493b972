/*
 * Pairs a page panel with a grouped value-added control model and builds both in Initialise.
 */
namespace OneGradeWeb
{
    public class ReportingValueAddedGroupedViewModel
    {
        public SELDEVEX.PagePanel PagePanel { get; set; }

        public ReportingValueAddedGroupedCtlViewModel ReportingValueAddedGroupedCtlViewModel { get; set; }

        public void Initialise()
        {
            PagePanel = new SELDEVEX.PagePanel();

            // ShowGrouping is already true when the child's Initialise runs.
            ReportingValueAddedGroupedCtlViewModel = new ReportingValueAddedGroupedCtlViewModel() { ShowGrouping = true};
            ReportingValueAddedGroupedCtlViewModel.Initialise();
        }
    }
}
