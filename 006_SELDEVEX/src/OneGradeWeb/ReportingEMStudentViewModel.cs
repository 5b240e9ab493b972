/*
 * Pairs a page panel with a student report control model and builds both in Initialise.
 */
namespace OneGradeWeb
{
    public class ReportingEMStudentViewModel
    {
        public SELDEVEX.PagePanel PagePanel { get; set; }

        public ReportingEMStudentCtlViewModel ReportingEMStudentCtlViewModel { get; set; }

        public OneGradeEnum.GradeType GradeType { get; set;  }


        public void Initialise()
        {
            PagePanel = new SELDEVEX.PagePanel();

            // The grade type is set to English before the child's Initialise runs; Initialise
            // leaves this model's own GradeType unassigned.
            ReportingEMStudentCtlViewModel = new ReportingEMStudentCtlViewModel() { GradeType =  OneGradeEnum.GradeType.English};
            ReportingEMStudentCtlViewModel.Initialise();
        }
    }
}
