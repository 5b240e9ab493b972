/*
 * Loads a section's row from vDashboardSection for the chart settings tab and saves it back keyed
 * on DashboardSectionID.
 */
using System.Web;

namespace SELDEVEX
{
    public class DashboardSectionEditTabChart
    {
        public int DashboardSectionID { get; set; }
        public DashboardSectionView DashboardSectionView { get; set; }

        public void Initialise(int DashboardSectionID)
        {
            
            this.DashboardSectionID = DashboardSectionID;
            LoadData();
        }

        public void LoadData()
        {
            DataHelper helper = new DataHelper();
            helper.SQLQuery = "SELECT * FROM vDashboardSection WHERE DashboardSectionID = @DashboardSectionID";
            helper.AddParameter("DashboardSectionID", this.DashboardSectionID, System.Data.SqlDbType.Int);
            DashboardSectionView = helper.CreateRecord<DashboardSectionView>();
        }

        public void SaveData()
        {
            DataHelper helper = new DataHelper();
            // The query names the DashboardSection base table rather than the view used for
            // loading, and only its sizing, axis, gauge-band, label, legend, stacking and audit
            // columns. UpdateTable is then given the loaded view object while this query is set.
            helper.SQLQuery = "SELECT DashboardSectionID, Height, ChartMinHAxisValue, ChartMaxHAxisValue, ChartMinVAxisValue, ChartMaxVAxisValue, ChartHasLabel, ChartHasLegend, ChartHAxisLabel, ChartVAxisLabel, ChartGaugeRedFrom, ChartGaugeRedTo, ChartGaugeYellowFrom, ChartGaugeYellowTo, ChartGaugeGreenFrom, ChartGaugeGreenTo, ChartIsStacked, ChartAreaHeight, ChartAreaWidth, LastModifiedBy, LastModifiedDate, CreatedBy, CreatedDate FROM DashboardSection WHERE DashboardSectionID = @DashboardSectionID";
            helper.AddParameter("DashboardSectionID", this.DashboardSectionID, System.Data.SqlDbType.Int);
            helper.UpdateTable(this.DashboardSectionView, "DashboardSectionID");
        }

    }
}
