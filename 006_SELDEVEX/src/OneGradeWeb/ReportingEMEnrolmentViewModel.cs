/*
 * Holds a page panel and an enrolment control view model. Initialise creates both and sets the
 * control's grade type to English before initialising it.
 */
using System.Web;
using System.Web.UI;

namespace OneGradeWeb
{
    public class ReportingEMEnrolmentViewModel
    {
        #region Properties

        public SELDEVEX.PagePanel PagePanel { get; set; }

        public ReportingEMEnrolmentCtlViewModel ReportingEMEnrolmentCtlViewModel { get; set; }

        public OneGradeEnum.GradeType GradeType { get; set; }

        
        #endregion
        #region Methods

        public void Initialise()
        {
            this.PagePanel = new SELDEVEX.PagePanel();
    
           ReportingEMEnrolmentCtlViewModel = new ReportingEMEnrolmentCtlViewModel();
           ReportingEMEnrolmentCtlViewModel.GradeType = OneGradeEnum.GradeType.English;
           ReportingEMEnrolmentCtlViewModel.Initialise();
           
        }

        #endregion
    }

}
