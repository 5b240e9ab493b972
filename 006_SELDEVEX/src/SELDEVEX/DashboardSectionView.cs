/*
 * Holds the full configuration of one dashboard section: its dashboard, type, name, SQL query and
 * datasource, order and size, and the chart, gauge, grid and reload options used to draw it. The
 * section type is stored as a code string and turned into an enum value only when it is read.
 * Before the section is deleted, PreDelete removes its rows in DashboardSectionColumn, so the
 * section's column settings are deleted along with it.
 */
using System;
using System.Web;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Data;
using System.Data.SqlClient;
using System.ComponentModel.DataAnnotations;
using System.Security.Cryptography;
using System.Web.Mvc;

namespace SELDEVEX
{
	public class DashboardSectionView : baseView
	{
		[Required]
		public int DashboardSectionID { get; set; }
		[Required]
		public int DashboardID { get; set; }
		[Required]
		public int DashboardSectionTypeID { get; set; }
		public string DashboardSectionTypeCode { get; set; }
		/// <summary>
		/// Parses DashboardSectionTypeCode into the enum by name, and falls back to ColumnChart
		/// when the code is null; for example, a code of "ColumnChart" yields ColumnChart.
		/// Enum.Parse is case-sensitive in this form and throws ArgumentException for an empty
		/// string or a code that matches no member.
		/// </summary>
		public DashboardSection.dashboardSectionType DashboardSectionType { get { return (DashboardSection.dashboardSectionType)System.Enum.Parse(typeof(DashboardSection.dashboardSectionType), this.DashboardSectionTypeCode == null ? DashboardSection.dashboardSectionType.ColumnChart.ToString() : this.DashboardSectionTypeCode); } }
		[StringLength(100), Required]
		public string DashboardSectionTypeName { get; set; }
		/// <summary>
		/// AllowHtml lets MVC model binding accept markup in the name and description, where
		/// request validation would otherwise reject it.
		/// </summary>
		[StringLength(1000), Required, AllowHtml]
		public string DashboardSectionName { get; set; }
		[StringLength(1000), AllowHtml]
		public string DashboardSectionDescription { get; set; }
		[Required]
		public string SQLQuery { get; set; }
		[Required]
		public int DatasourceID { get; set; }
		[Required]
		public int DashboardSectionOrder { get; set; }
		[Required]
		public bool DashboardSectionEnabled { get; set; }
		[Required]
		public int Width { get; set; }
		public int? Height { get; set; }
		[Required]
		public bool ShowOnPageLoad { get; set; }
		public decimal? ChartMinHAxisValue { get; set; }
		public decimal? ChartMaxHAxisValue { get; set; }
		public decimal? ChartMinVAxisValue { get; set; }
		public decimal? ChartMaxVAxisValue { get; set; }
		[Required]
		public bool ChartHasLabel { get; set; }
		public bool ChartHasLegend { get; set; }
		public string ChartHAxisLabel { get; set; }
		public string ChartVAxisLabel { get; set; }
		public int? ChartGaugeRedFrom { get; set; }
		public int? ChartGaugeRedTo { get; set; }
		public int? ChartGaugeYellowFrom { get; set; }
		public int? ChartGaugeYellowTo { get; set; }
		public int? ChartGaugeGreenFrom { get; set; }
		public int? ChartGaugeGreenTo { get; set; }
		public bool ChartIsStacked { get; set; }
		public int? ChartAreaHeight { get; set; }
		public int? ChartAreaWidth { get; set; }
		/// <summary>
		/// Animation is on and point size is 2 unless the stored row or the posted form sets them
		/// otherwise.
		/// </summary>
		public bool ChartHasAnimation { get; set; } = true;
		public int? ChartPointSize { get; set; } = 2;
		public bool ChartHasTrendline { get; set; }
		public bool AutoReload { get; set; }
		public int? AutoReloadMinute { get; set; }
		public int? GridPagerRowsPerPage { get; set; }
		public bool GridHasFilter { get; set; }
		public bool GridHasLink { get; set; }
		public string GridLinkURL { get; set; }
		[StringLength(100)]
		public string TooltipColumn { get; set; }
		public double? NumberToUseForZero { get; set; }
		public override void PreDelete()
        {
			DataHelper dh = new DataHelper();
			dh.SQLQuery = "DELETE FROM DashboardSectionColumn WHERE DashboardSectionID = @DashboardSectionID";
			dh.AddParameter("DashboardSectionID", this.DashboardSectionID, SqlDbType.Int);
			dh.RunSQL();

		}
	}
}
