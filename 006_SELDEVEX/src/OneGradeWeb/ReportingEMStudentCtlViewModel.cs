/*
 * Builds a read-only, paged, filterable report grid of English and Maths student rows for one
 * grade type, and fills footer averages for its progress columns. Initialise creates a new
 * CacheProgressColumn and passes the view model's FilterColumn, Filter and GradeType to
 * CreateGridEMStudent, so those properties must be set first. CreateGridEMStudent reads request
 * flags to pick the optional columns, builds the SQL from the grade type and an optional filter
 * clause, and registers a footer handler. That handler reads the same flags again, so footers are
 * only computed for columns that were added.
 */
using OneGradeEnum;
using SELDEVEX;
using System;
using System.Collections.Generic;
using System.Data;
using System.Linq;

namespace OneGradeWeb
{
	public class ReportingEMStudentCtlViewModel
	{
		public Grid GridReportingEMStudent { get; set; }

		public string FilterColumn { get; set; }

		public string Filter { get; set; }

		public GradeType GradeType { get; set; }

		public CacheProgressColumn CacheProgressColumn { get; set; }

		public void Initialise()
		{
			CacheProgressColumn = new CacheProgressColumn();

			GridReportingEMStudent = CreateGridEMStudent(FilterColumn, Filter, GradeType);
		}

		/// <summary>
		/// Returns defaultValue when the request value is missing or empty; otherwise only the text
		/// before the first comma is parsed, so "true,false" gives true. Text that is not a boolean
		/// makes bool.Parse throw a FormatException.
		/// </summary>
		private static bool GetRequestFlag(string name, bool defaultValue)
		{
			var value = URLHelper.GetRequestValue(name);

			if (string.IsNullOrEmpty(value)) return defaultValue;

			return bool.Parse(value.Split(',')[0]);
		}

		public static Grid CreateGridEMStudent(string FilterColumn, string Filter, GradeType GradeType)
		{
			// Unless the request says otherwise, the enrolment count columns are hidden and the
			// latest in-year columns are shown.
			var ShowEnrolInfo = GetRequestFlag("ShowEnrolInfo", false);
			var ShowProgressLatest = GetRequestFlag("ShowProgressLatest", true);

			List<GridColumn> gridColumns = new List<GridColumn>();

			// The first five columns stay fixed during horizontal scrolling.
			gridColumns.Add(new GridColumn { ColumnID = "VA_Type", ColumnName = "Type", Width = 1, IsFixedScroll = true, CSSClass = "WhiteBackground" });
			gridColumns.Add(new GridColumn { ColumnID = "AcademicYearID", ColumnName = "Ac Year", Width = 1, IsFixedScroll = true, CSSClass = "WhiteBackground" });
			gridColumns.Add(new GridColumn { ColumnID = "StudentRef", ColumnName = "Student Ref", Width = 1, IsFixedScroll = true, CSSClass = "WhiteBackground" });
			gridColumns.Add(new GridColumn { ColumnID = "Forenames", ColumnName = "Forenames", Width = 1, IsFixedScroll = true, CSSClass = "WhiteBackground" });
			gridColumns.Add(new GridColumn { ColumnID = "Surname", ColumnName = "Surname", Width = 1, IsFixedScroll = true, CSSClass = "WhiteBackground" });
			gridColumns.Add(new GridColumn { ColumnID = "AgeOn31Aug", ColumnName = "Age On 31st Aug", Width = 1 });
			gridColumns.Add(new GridColumn { ColumnID = "CurrentYear", ColumnName = "Current Year", Width = 1 });
			gridColumns.Add(new GridColumn { ColumnID = "PriorAttainment_KS4", ColumnName = "Prior Attainment KS4", Width = 1, CSSClass = "ColumnCourse" });
			gridColumns.Add(new GridColumn { ColumnID = "StartPoints", ColumnName = "Start Points", Width = 1, CSSClass = "ColumnCourse" });
			gridColumns.Add(new GridColumn { ColumnID = "StartQOE_HighestGrade", ColumnName = "QoE Start Grade", Width = 1, CSSClass = "ColumnCourse" });
			gridColumns.Add(new GridColumn { ColumnID = "StartQOE_HighestQualType", ColumnName = "QoE Start Qual Type", Width = 1, CSSClass = "ColumnCourse" });
			gridColumns.Add(new GridColumn { ColumnID = "StartInfo", ColumnName = "Start Info", Width = 1, CSSClass = "ColumnCourse" });
			gridColumns.Add(new GridColumn { ColumnID = "Enr_MaxPts", ColumnName = "Max Available Enrol Pts", Width = 1, CSSClass = "ColumnCourse" });
			gridColumns.Add(new GridColumn { ColumnID = "MaxPotentialProgress", ColumnName = "Max Potential Progress", Width = 1, CSSClass = "ColumnCourse" });

			if (ShowEnrolInfo)
			{
				gridColumns.Add(new GridColumn { ColumnID = "NumCont", ColumnName = "Num Cont", Width = 1, CSSClass = "ColumnStudent" });
				gridColumns.Add(new GridColumn { ColumnID = "NumComp", ColumnName = "Num Comp", Width = 1, CSSClass = "ColumnStudent" });
				gridColumns.Add(new GridColumn { ColumnID = "NumWD", ColumnName = "Num WD", Width = 1, CSSClass = "ColumnStudent" });
				gridColumns.Add(new GridColumn { ColumnID = "WDNumDays", ColumnName = "Num WD Days", Width = 1, CSSClass = "ColumnStudent" });
				gridColumns.Add(new GridColumn { ColumnID = "NumApproved", ColumnName = "Num Approv", Width = 1, CSSClass = "ColumnStudent" });
			}

			gridColumns.Add(new GridColumn { ColumnID = "EndPoints", ColumnName = "End Points", Width = 1, CSSClass = "ColumnProgress" });
			gridColumns.Add(new GridColumn { ColumnID = "Progress", ColumnName = "Progress Points", Width = 1, CSSClass = "ColumnProgress" });
			gridColumns.Add(new GridColumn { ColumnID = "CappedProgress", ColumnName = "Capped Progress Points", Width = 1, CSSClass = "ColumnProgress" });

			// Each flag from ShowProgress1 to ShowProgress8 that is true adds a points and
			// progress pair; for example, ShowProgress3=true adds IYPoints3 and IYProgress3 after
			// the capped progress column.
			for (int i = 1; i <= 8; i++)
			{
				if (GetRequestFlag("ShowProgress" + i, false))
				{
					gridColumns.Add(new GridColumn { ColumnID = "IYPoints" + i, ColumnName = "IY Points " + i, Width = 1, CSSClass = "ColumnProgress" });
					gridColumns.Add(new GridColumn { ColumnID = "IYProgress" + i, ColumnName = "IY Progress " + i, Width = 1, CSSClass = "ColumnProgress" });
				}
			}

			if (ShowProgressLatest)
			{
				gridColumns.Add(new GridColumn { ColumnID = "IYPointsMostRecent", ColumnName = "Latest In Year Points", Width = 1, CSSClass = "ColumnProgress" });
				gridColumns.Add(new GridColumn { ColumnID = "IYProgressMostRecent", ColumnName = "Latest In Year Progress (capped)", Width = 1, CSSClass = "ColumnProgress" });
			}

			List<GridButton> gridButtons = new List<GridButton>();

			gridButtons.Add(new GridButton { ButtonType = GridButton.buttonType.Popup, CommandName = "Link", URL = "~/Views/OneGrade/InYearProgressStaffGridDetail.cshtml", ButtonClass = "glyphicon-option-horizontal" });

			Grid gridReportingEMStudent = new Grid();

			gridReportingEMStudent.AddNewPopUpFile = "~/Views/OneGrade/InYearProgressStaffGridDetail.cshtml";
			gridReportingEMStudent.HasFilter = true;
			gridReportingEMStudent.HasFilterOpen = false;
			gridReportingEMStudent.HasPager = true;
			gridReportingEMStudent.HasAddNewButton = false;
			gridReportingEMStudent.GridButtonWidth = "1";
			gridReportingEMStudent.HasExportPDFButton = true;
			gridReportingEMStudent.HasExportExcelButton = true;
			gridReportingEMStudent.IsEditable = false;
			gridReportingEMStudent.IsSelectable = false;

			// The grade type name sets the title, the grid ID and the load method, so grids for
			// different grade types get distinct IDs.
			gridReportingEMStudent.Title = GradeType.ToString();
			gridReportingEMStudent.ID = "GridEMStudent" + GradeType.ToString();
			gridReportingEMStudent.DataListName = "EstActVAView";
			gridReportingEMStudent.PrimaryKeyColumn = "ID";
			gridReportingEMStudent.MethodController = "EnglishMaths";
			gridReportingEMStudent.MethodLoad = "GridEMStudent" + GradeType.ToString();
			// The filter column, filter value and grade type travel with the grid as hidden
			// variables.
			gridReportingEMStudent.HiddenVariables = FilterColumn;
			gridReportingEMStudent.HiddenVariables2 = Filter;
			gridReportingEMStudent.HiddenVariables3 = GradeType.ToString();
			gridReportingEMStudent.HasScrollHeader = true;
			gridReportingEMStudent.HasColumnFooter = true;
			// Selects the inputs inside the options container whose type attribute equals this
			// grade type.
			gridReportingEMStudent.PostBackSelector = "#divGridReportingEMStudentOptions[type=" + GradeType.ToString() + "] input";

			// {0} takes the optional filter clause and {1} the grade type table suffix. All eight
			// IY column pairs and the enrolment columns are selected whatever is displayed.
			// @AcademicYearCode and @GradeType are bound below.
			gridReportingEMStudent.SQLQueryLoad = @"SELECT DISTINCT T.ID, T.EngMatType AS VA_Type, T.AcademicYearID, S.ID AS EngMatStudentID, T.StudentRef, T.Surname, T.Forenames, T.AgeOn31Aug, T.CurrentYear, T.PriorAttainment_KS4, T.IYPoints1, T.IYPoints2, T.IYPoints3, T.IYPoints4, T.IYPoints5, T.IYPoints6, T.IYPoints7, T.IYPoints8, T.IYProgress1, T.IYProgress2, T.IYProgress3, T.IYProgress4, T.IYProgress5, T.IYProgress6, T.IYProgress7, T.IYProgress8, T.StartPoints, T.StartInfo, T.StartQOE_HighestGrade, T.StartQOE_HighestQualType, T.Enr_MaxPts, MaxPotentialProgress, T.EndPoints, Progress, T.CappedProgress, T.IYPointsMostRecent, T.IYProgressMostRecent, T.NumCont, T.NumComp, T.NumWD, T.WDNumDays, T.NumApproved FROM EngMat_{1}_InYear T INNER JOIN vEngMatEnrolment V ON T.ID = V.ENGMATStudentID INNER JOIN EngMatStudent S ON T.StudentRef = S.StudentRef AND T.AcademicYearID = S.AcademicYearID WHERE T.AcademicYearID = @AcademicYearCode AND T.EngMatType = @GradeType {0} ORDER BY T.Surname, T.Forenames";

			gridReportingEMStudent.SQLQueryParameters = new List<QueryParameter>();

			// With no filter column, {0} becomes empty and no @Filter parameter is added.
			if (string.IsNullOrEmpty(FilterColumn))
			{
				gridReportingEMStudent.SQLQueryLoad = string.Format(gridReportingEMStudent.SQLQueryLoad, string.Empty, GradeType.ToString());
			}
			else
			{
				gridReportingEMStudent.SQLQueryParameters.Add(new QueryParameter { Tag = "Filter", ReplaceValue = Filter, DataType = SqlDbType.VarChar });

				// Only the column name is placed in the SQL text, bracket-quoted; the value is
				// passed through @Filter. For example, FilterColumn "T.Surname" gives "AND
				// [T].[Surname] = @Filter".
				gridReportingEMStudent.SQLQueryLoad = string.Format(gridReportingEMStudent.SQLQueryLoad, "AND " + QuoteColumnName(FilterColumn) + " = @Filter", GradeType.ToString());
			}

			gridReportingEMStudent.SQLQueryParameters.Add(new QueryParameter { Tag = "AcademicYearCode", ReplaceValue = URLHelper.GetViewedAcademicYearCode(), DataType = SqlDbType.VarChar });
			gridReportingEMStudent.SQLQueryParameters.Add(new QueryParameter { Tag = "GradeType", ReplaceValue = GradeType.ToString(), DataType = SqlDbType.VarChar });

			// The handler fills the average footers when the total row is built.
			gridReportingEMStudent.TotalRowCreating += GridEMStudent_TotalRowCreating;

			gridReportingEMStudent.GridColumns = gridColumns;
			gridReportingEMStudent.GridButtons = gridButtons;

			// Called last, after the columns, buttons, query and parameters have all been set.
			gridReportingEMStudent.InitialiseGrid<EstActVAView>();

			return gridReportingEMStudent;
		}

		/// <summary>
		/// Splits on dots and trims each part, removes any surrounding brackets and turns "]]" back
		/// into "]", then re-escapes "]" and wraps the part in brackets. For example,
		/// "dbo.[My]]Col]" gives "[dbo].[My]]Col]", so quoting a name twice gives the same result
		/// as quoting it once.
		/// </summary>
		private static string QuoteColumnName(string columnName)
		{
			return string.Join(".", columnName.Split('.').Select(part =>
			{
				var name = part.Trim();

				if (name.Length > 1 && name.StartsWith("[") && name.EndsWith("]"))
				{
					name = name.Substring(1, name.Length - 2).Replace("]]", "]");
				}

				return "[" + name.Replace("]", "]]") + "]";
			}));
		}

		/// <summary>
		/// Looks up columnID by reflection on each row and averages the non-null values as
		/// decimals, rounded to two places with Math.Round's default to-even rounding. For example,
		/// 1.5, 2 and null give 1.75. If every value is null, the footer is left unchanged. Values
		/// that are not boxed decimals throw an InvalidCastException on the cast.
		/// </summary>
		private static void SetAverageFooter(Grid grid, string columnID)
		{
			// This query is deferred, so it runs again for Any and for Average.
			var rows = grid.DataListFilter.Where(a => a.GetType().GetProperty(columnID).GetValue(a) != null);

			if (rows.Any())
			{
				// FirstOrDefault returns null when the column is not in the grid, so callers must
				// only pass columns that were added.
				var gridColumn = grid.GridColumns.Where(a => a.ColumnID == columnID).FirstOrDefault();

				gridColumn.FooterValue = Math.Round(rows.Average(a => (decimal)a.GetType().GetProperty(columnID).GetValue(a)), 2).ToString();
			}
		}

		/// <summary>
		/// Progress and CappedProgress are always added as columns. The flag checks below repeat
		/// those in CreateGridEMStudent, so averages are only requested for optional columns that
		/// exist.
		/// </summary>
		private static void GridEMStudent_TotalRowCreating(ref Grid grid)
		{
			if (grid.DataListFilter.Any())
			{
				SetAverageFooter(grid, "Progress");
				SetAverageFooter(grid, "CappedProgress");

				if (GetRequestFlag("ShowProgressLatest", true))
				{
					SetAverageFooter(grid, "IYProgressMostRecent");
				}

				for (int i = 1; i <= 8; i++)
				{
					if (GetRequestFlag("ShowProgress" + i, false))
					{
						SetAverageFooter(grid, "IYProgress" + i);
					}
				}
			}
		}
	}
}
