/*
 * Gathers the data for a student's QoE core tab. Initialise first loads one EstActVA row for the
 * requested student and viewed academic year, then builds the in-year progress QoE grid for the
 * L3VA grade type.
 */
using Elmah;
using OneGradeEnum;
using SELDEVEX;
using System;
using System.Web;

namespace OneGradeWeb
{
    public class StudentDetailTabQoECoreViewModel
    {
        public EstActVAView EstActVAView { get; set; }
        public Grid GridQoECore { get; set; }

        public void Initialise()
        {
            CreateDetail();
            CreateGrid();
        }

        public void CreateGrid()
        {
            string StudentRef = URLHelper.RecordID();

            GridQoECore = InYearProgressViewModel.CreateGridInYearProgressQoE(StudentRef, GradeType.L3VA, false);
        }

        public void CreateDetail()
        {
            DataHelper dh = new DataHelper();
            // Only the ID and the two QoE point columns are read, and TOP 1 keeps a single row
            // even when several match the student and year.
            dh.SQLQuery = "SELECT TOP 1 ID, QOEPoints_College2dp, QOEPoints_GCSE_College2dp FROM EstActVA WHERE StudentRef = @StudentRef AND AcademicYearID = @AcademicYearID";
            dh.AddParameter("StudentRef", URLHelper.RecordID(), System.Data.SqlDbType.VarChar);
            dh.AddParameter("AcademicYearID", URLHelper.GetViewedAcademicYearCode(), System.Data.SqlDbType.Char);

            this.EstActVAView = dh.CreateRecord<EstActVAView>();

        }

    }
}
