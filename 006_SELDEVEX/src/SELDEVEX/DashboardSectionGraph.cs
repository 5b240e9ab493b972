/*
 * Turns a dashboard section's settings and query results into client-side chart script text, which
 * is stored in JSOutput. Initialise picks one of two paths: annotation charts run their own query
 * and build rows by date in CreateAnnotationJS, while every other type first has DashboardSection
 * load its data and then has GenerateJavascript fill a Chart or Gauge template read from disk.
 * GenerateJavascript replaces @@Name@@ placeholders with array literals built by ColumnData,
 * ColumnDataHeader and ColumnColour and with options taken from the section view. ColumnData also
 * sets ToolTipColumnNumber, which a later replacement reads, so the order of the replacements
 * matters.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Linq;
using System.Text;
using System.Web;

namespace SELDEVEX
{
    /// <summary>
    /// Builds the script for one dashboard section; DashboardSection must be set before Initialise
    /// or GenerateJavascript is called, since every method reads through it.
    /// </summary>
    public class DashboardSectionGraph
    {
        public DashboardSection DashboardSection { get; set; }
        /// <summary>
        /// Filled by Initialise; it is left unchanged when the section reports an error, and is
        /// empty when an annotation query returns no rows.
        /// </summary>
        public string JSOutput { get; set; }

        /// <summary>
        /// Written by ColumnData as a side effect and read by GenerateJavascript; it stays 0 when
        /// there is no tooltip column or no data rows.
        /// </summary>
        public int ToolTipColumnNumber { get; set; }

        /// <summary>
        /// Call once per section; the annotation branch skips GenerateDashboardData because
        /// CreateAnnotationJS runs its own query.
        /// </summary>
        public void Initialise()
        {
            if (this.DashboardSection.DashboardSectionView.DashboardSectionType == DashboardSection.dashboardSectionType.AnnotationChart)
            {
                JSOutput = CreateAnnotationJS();
                return;
            }
            else
            {
                // Loads DashboardData and sets HasError; the data must be present before
                // GenerateJavascript walks its rows.
                this.DashboardSection.GenerateDashboardData();


                if (!this.DashboardSection.HasError)
                {
                        JSOutput = GenerateJavascript();
                }

            }
        }


        /// <summary>
        /// Builds the comma-separated row arrays for the chart data, e.g. columns Region
        /// (non-statistical) and Sales (statistical, colour '#f00') with a row North/120 give
        /// "['North',120,'#f00']". The first column is the label, the rest are values, and the last
        /// one also carries the style and optional tooltip cells.
        /// </summary>
        private string ColumnData()
        {
            StringBuilder DataRecord = new StringBuilder();

            var HasToolTipColumn = !string.IsNullOrEmpty(this.DashboardSection.DashboardSectionView.TooltipColumn);

            foreach (DataRow dr in this.DashboardSection.DashboardData.Rows)
            {
                // Restarted for each row so that position 1 marks the label cell and position
                // Count marks the last cell.
                int colnum = 1;

                // Non-statistical columns sort first (false before true), so the label column
                // comes from them when any exist; ties are broken by ColumnOrder.
                foreach (DashboardSectionColumnView dssc in this.DashboardSection.DashboardSectionColumns.OrderBy(a => a.IsStatisticalColumn).ThenBy(a => a.ColumnOrder))
                {
                    //legend Properties
                    if (colnum == 1)
                    {
                        DataRecord.Append("[");
                        // Statistical columns are written as bare numbers and other columns as
                        // quoted strings, a rule repeated for every cell.
                        DataRecord.Append(dssc.IsStatisticalColumn ? string.Empty : "'");
                        //escape out the speechmarks in the title
                        var text = dr[dssc.ColumnID].ToString();
                        // Escapes quotes and backslashes so the text cannot end the single-quoted
                        // literal early.
                        text = HttpUtility.JavaScriptStringEncode(text);
                        DataRecord.Append(text);
                        DataRecord.Append(dssc.IsStatisticalColumn ? string.Empty : "'");
                    }
                    else
                    {
                        //column data
                        double ColData = 0;
                        DataRecord.Append(",");
                        DataRecord.Append(dssc.IsStatisticalColumn ? string.Empty : "'");

                        if (!string.IsNullOrEmpty(dr[dssc.ColumnID].ToString()))
                        {
                            ColData = Convert.ToDouble(dr[dssc.ColumnID]);
                        }

                        // A zero is plotted at NumberToUseForZero but still shown as '0'; with the
                        // setting 0.1 a zero cell becomes "{v: 0.1, f: '0'}".
                        if (ColData == 0 && this.DashboardSection.DashboardSectionView.NumberToUseForZero.HasValue)
                        {
                            DataRecord.Append("{v: " + this.DashboardSection.DashboardSectionView.NumberToUseForZero + ", f: '0'}");
                        }
                        else
                        {
                            DataRecord.Append(ColData);
                        }
                        DataRecord.Append(dssc.IsStatisticalColumn ? string.Empty : "'");
                    }

                    //column colour and tooltip for the final column

                    if (colnum == this.DashboardSection.DashboardSectionColumns.Count)
                    {
                        // Runs only once per row, after the last column, and adds the style cell
                        // that matches the { role: 'style' } header entry.
                        DataRecord.Append(",'");
                        // Stacked charts get the literal Ignore as their style text instead of a
                        // colour.
                        if (this.DashboardSection.DashboardSectionView.ChartIsStacked)
                        {
                            DataRecord.Append("Ignore");

                        }
                        else
                        {
                            // FormatColumnBackColour holds the name of a data column, so each row
                            // can take its own colour; otherwise the column's fixed colour is
                            // used.
                            if (!string.IsNullOrEmpty(dssc.FormatColumnBackColour))
                            {
                                DataRecord.Append(HttpUtility.JavaScriptStringEncode(dr[dssc.FormatColumnBackColour].ToString()));
                            }
                            else
                            {
                                DataRecord.Append(HttpUtility.JavaScriptStringEncode(dssc.ColumnColour));
                            }
                        }
                        DataRecord.Append("'");
                        if (HasToolTipColumn)
                        {
                            // The tooltip text is read from the data column named in the view, not
                            // from a chart column.
                            DataRecord.Append(",'").Append(HttpUtility.JavaScriptStringEncode(dr[this.DashboardSection.DashboardSectionView.TooltipColumn].ToString()));
                            DataRecord.Append("'");
                            // Records colnum + 1 for later use, e.g. with three chart columns it
                            // is set to 4; the value is the same for every row.
                            ToolTipColumnNumber = colnum + 1;
                        }
                        // Every row ends with "],", so the single trailing comma is cut after the
                        // loop.
                        DataRecord.Append("],");
                    }

                    colnum++;
                }
            }

            // Guards the trim; with no rows the result is an empty string.
            if (DataRecord.Length > 0)
            {
                DataRecord.Remove(DataRecord.Length - 1, 1);
            }
            return DataRecord.ToString();
        }

        /// <summary>
        /// Builds the header row, e.g. columns Region and Sales with a tooltip give
        /// "['Region','Sales',{ role: 'style' },{type: 'string', role: 'tooltip', p: {html:
        /// true}}]".
        /// </summary>
        private string ColumnDataHeader()
        {
            // No rows means no header at all, so the template receives empty text for both header
            // and data.
            if (this.DashboardSection.DashboardData.Rows.Count == 0)
                return string.Empty;

            var HasToolTipColumn = !string.IsNullOrEmpty(this.DashboardSection.DashboardSectionView.TooltipColumn);

            StringBuilder DataRecord = new StringBuilder();
            DataRecord.Append("[");

            // Names are ordered only by ColumnOrder here, while ColumnData also sorts by
            // IsStatisticalColumn first.
            foreach (DashboardSectionColumnView dssc in this.DashboardSection.DashboardSectionColumns.OrderBy(a => a.ColumnOrder))
            {
                DataRecord.Append("'");
                DataRecord.Append(HttpUtility.JavaScriptStringEncode(dssc.ColumnName));
                DataRecord.Append("',");
            }
            //colour for the data point (bar or bubble)
            DataRecord.Append("{ role: 'style' }");
            // Added only when a tooltip column is configured, which keeps the header width equal
            // to the row width built by ColumnData.
            if (HasToolTipColumn)
            {
                DataRecord.Append(",{type: 'string', role: 'tooltip', p: {html: true}}");
            }
            DataRecord.Append("]");
            return DataRecord.ToString();
        }

        /// <summary>
        /// Reads the template and runs a fixed series of string replacements on it; a placeholder
        /// missing from the template is simply not changed, because Replace finds nothing.
        /// </summary>
        public string GenerateJavascript()
        {
            // Gauge sections use Gauge.txt and every other non-annotation type uses Chart.txt.
            var Template = this.DashboardSection.DashboardSectionView.DashboardSectionType == DashboardSection.dashboardSectionType.Gauge ? "Gauge" : "Chart";

            // Requires a live HttpContext to map the site path, and throws if the template file is
            // missing.
            var Output = File.ReadAllText(HttpContext.Current.Server.MapPath("~/Business/Dashboard/Template/" + Template + ".txt"));

            //replace the string contents 
            Output = Output.Replace("@@ColumnData@@", ColumnData());
            Output = Output.Replace("@@ColumnDataHeader@@", ColumnDataHeader());
            Output = Output.Replace("@@ChartColour@@", ColumnColour());
            Output = Output.Replace("@@ColumnID@@", this.DashboardSection.DashboardSectionView.DashboardSectionID.ToString());
            Output = Output.Replace("@@DashboardSectionTypeCode@@", this.DashboardSection.DashboardSectionView.DashboardSectionTypeCode);
            // The label column is computed from chart column 1 and shown as a text annotation.
            if (this.DashboardSection.DashboardSectionView.ChartHasLabel)
            {
                Output = Output.Replace("@@ChartHasLabel@@", ",{calc: 'stringify', sourceColumn: 1, type: 'string', role: 'annotation'}");
            }
            else
            {
                Output = Output.Replace("@@ChartHasLabel@@", string.Empty);
            }

            // ToolTipColumnNumber is only set inside ColumnData, which runs at the first
            // replacement above, so this check must stay after it.
            if (ToolTipColumnNumber > 0)
            {
                Output = Output.Replace("@@ChartHasTooltip@@", ",{sourceColumn: " + ToolTipColumnNumber + ",role:'tooltip'}");
            }
            else
            {
                Output = Output.Replace("@@ChartHasTooltip@@", string.Empty);
            }

            // Builds the column index list, e.g. 3 columns give ",2,3", 2 columns give ",2" and 1
            // column gives ",1"; index c is added from 2 upward and the last step also adds c + 1.
            var Cols = string.Empty;
            for (int c = 0; c < this.DashboardSection.DashboardSectionColumns.Count; c++)
            {
                if (c > 1)
                {
                    Cols += "," + c;
                }
                if (c == this.DashboardSection.DashboardSectionColumns.Count - 1)
                {
                    Cols += "," + (c + 1);
                }
            }

            //tools
            Output = Output.Replace("@@ChartColumnString@@", Cols);
            // A legend is placed at the bottom; otherwise the position text is none.
            if (this.DashboardSection.DashboardSectionView.ChartHasLegend)
            {
                Output = Output.Replace("@@ChartHasLegend@@","bottom");
            }
            else
            {
                Output = Output.Replace("@@ChartHasLegend@@", "none");
            }

            if (this.DashboardSection.DashboardSectionView.ChartHasAnimation)
            {
                Output = Output.Replace("@@ChartHasAnimation@@", "animation: {duration: 1000, easing: 'out', startup: true },");
            }
            else
            {
                Output = Output.Replace("@@ChartHasAnimation@@", string.Empty);
            }

            // The point size is written as-is; a null size leaves "pointSize: ," in the output.
            Output = Output.Replace("@@ChartPointSize@@", "pointSize: " + this.DashboardSection.DashboardSectionView.ChartPointSize + ",");
            if (!string.IsNullOrEmpty(this.DashboardSection.DashboardSectionView.ChartHAxisLabel))
            {
                Output = Output.Replace("@@ChartHAxisLabel@@", HttpUtility.JavaScriptStringEncode(this.DashboardSection.DashboardSectionView.ChartHAxisLabel));
            }
            else
            {
                Output = Output.Replace("@@ChartHAxisLabel@@", string.Empty);
            }
            if (!string.IsNullOrEmpty(this.DashboardSection.DashboardSectionView.ChartVAxisLabel))
            {
                Output = Output.Replace("@@ChartVAxisLabel@@", HttpUtility.JavaScriptStringEncode(this.DashboardSection.DashboardSectionView.ChartVAxisLabel));
            }
            else
            {
                Output = Output.Replace("@@ChartVAxisLabel@@", string.Empty);
            }
            //H axis min max
            if (this.DashboardSection.DashboardSectionView.ChartMinHAxisValue != null || this.DashboardSection.DashboardSectionView.ChartMaxHAxisValue != null)
            {
                // Joins whichever bounds exist, e.g. min 0 and max 100 give "min:0,max:100", and
                // only a max of 100 gives "max:100".
                var haxis = string.Empty;
                if (this.DashboardSection.DashboardSectionView.ChartMinHAxisValue != null)
                {
                    haxis += "min:" + this.DashboardSection.DashboardSectionView.ChartMinHAxisValue;
                }
                if (this.DashboardSection.DashboardSectionView.ChartMaxHAxisValue != null)
                {
                    if (this.DashboardSection.DashboardSectionView.ChartMinHAxisValue != null)
                    {
                        haxis += ",";
                    }
                    haxis += "max:" + this.DashboardSection.DashboardSectionView.ChartMaxHAxisValue;
                }
                Output = Output.Replace("@@ChartHAxisValue@@", haxis);
            }
            else
            {
                Output = Output.Replace("@@ChartHAxisValue@@", string.Empty);
            }

            //V axis min max
            if (this.DashboardSection.DashboardSectionView.ChartMinVAxisValue != null || this.DashboardSection.DashboardSectionView.ChartMaxVAxisValue != null)
            {
                // Same rule as the horizontal axis: a comma is added only when both bounds are
                // present.
                var vaxis = string.Empty;
                if (this.DashboardSection.DashboardSectionView.ChartMinVAxisValue != null)
                {
                    vaxis += "min:" + this.DashboardSection.DashboardSectionView.ChartMinVAxisValue;
                }
                if (this.DashboardSection.DashboardSectionView.ChartMaxVAxisValue != null)
                {
                    if (this.DashboardSection.DashboardSectionView.ChartMinVAxisValue != null)
                    {
                        vaxis += ",";
                    }
                    vaxis += "max:" + this.DashboardSection.DashboardSectionView.ChartMaxVAxisValue;
                }
                Output = Output.Replace("@@ChartVAxisValue@@", vaxis);
            }
            else
            {
                Output = Output.Replace("@@ChartVAxisValue@@", string.Empty);
            }

            //gauge chart configuration
            if (this.DashboardSection.DashboardSectionView.DashboardSectionType == DashboardSection.dashboardSectionType.Gauge)
            {
                // Gauge range bounds that are null are written as 0 through GaugeValue.
                Output = Output.Replace("@@ChartGaugeRedFrom@@", GaugeValue(this.DashboardSection.DashboardSectionView.ChartGaugeRedFrom));
                Output = Output.Replace("@@ChartGaugeRedTo@@", GaugeValue(this.DashboardSection.DashboardSectionView.ChartGaugeRedTo));
                Output = Output.Replace("@@ChartGaugeYellowFrom@@", GaugeValue(this.DashboardSection.DashboardSectionView.ChartGaugeYellowFrom));
                Output = Output.Replace("@@ChartGaugeYellowTo@@", GaugeValue(this.DashboardSection.DashboardSectionView.ChartGaugeYellowTo));
                Output = Output.Replace("@@ChartGaugeGreenFrom@@", GaugeValue(this.DashboardSection.DashboardSectionView.ChartGaugeGreenFrom));
                Output = Output.Replace("@@ChartGaugeGreenTo@@", GaugeValue(this.DashboardSection.DashboardSectionView.ChartGaugeGreenTo));
            }

            // bool.ToString gives True or False, so it is lowered to match script literals true
            // and false.
            Output = Output.Replace("@@ChartIsStacked@@", (this.DashboardSection.DashboardSectionView.ChartIsStacked).ToString().ToLower());

            // Chart area height defaults to 80 and width to 90 when no value is stored.
            if (this.DashboardSection.DashboardSectionView.ChartAreaHeight != null)
            {
                Output = Output.Replace("@@ChartAreaHeight@@", this.DashboardSection.DashboardSectionView.ChartAreaHeight.ToString());
            }
            else
            {
                Output = Output.Replace("@@ChartAreaHeight@@", "80");
            }
            if (this.DashboardSection.DashboardSectionView.ChartAreaWidth != null)
            {
                Output = Output.Replace("@@ChartAreaWidth@@", this.DashboardSection.DashboardSectionView.ChartAreaWidth.ToString());
            }
            else
            {
                Output = Output.Replace("@@ChartAreaWidth@@", "90");
            }

            // Adds a third-degree polynomial trend line for the first series, listed in the legend
            // but without its own tooltip.
            if (this.DashboardSection.DashboardSectionView.ChartHasTrendline)
            {
                Output = Output.Replace("@@ChartTrendLine@@", "trendlines: {0: {type: 'polynomial', degree: 3, visibleInLegend: true, tooltip: false}},");
            }
            else
            {
                Output = Output.Replace("@@ChartTrendLine@@", string.Empty);
            }

            return Output;
        }

        /// <summary>
        /// Turns a nullable setting into text, with null written as 0.
        /// </summary>
        private string GaugeValue(int? Value)
        {
            if (!Value.HasValue)
                return "0";
            return Value.Value.ToString();
        }



        /// <summary>
        /// Returns a "colors: [...]," option or empty text, so the template falls back to its own
        /// colours when none are given.
        /// </summary>
        private string ColumnColour()
        {
            if (this.DashboardSection.DashboardSectionView.DashboardSectionType == DashboardSection.dashboardSectionType.Gauge)
                return string.Empty;

            // Started here and finished at the end by trimming the last comma and closing the
            // bracket.
            string ColoursCols = "colors: [";

            //colours from the format flag or from the colours entered if a bar or line chart

            if (this.DashboardSection.DashboardSectionView.DashboardSectionType == DashboardSection.dashboardSectionType.PieChart)
            {
                // Pie charts use per-slice colours only when exactly one statistical column names
                // a colour field; none or several give empty text.
                if (this.DashboardSection.DashboardSectionColumns.Where(a => a.IsStatisticalColumn && !string.IsNullOrEmpty(a.FormatColumnBackColour)).Count() == 1
                    )
                {
                    //new method of generating colours for pie chart. Generates colour per value and uses the value band colors given if required
                    //if we are doing a pie chart and we have been given format colours then use them
                    string FieldName = this.DashboardSection.DashboardSectionColumns.Where(a => a.IsStatisticalColumn && !string.IsNullOrEmpty(a.FormatColumnBackColour)).FirstOrDefault().FormatColumnBackColour;
                    // Seed for colours made up for rows with a blank colour value; each blank row
                    // moves it up by 20000, so blank slices get different six-digit hex codes.
                    var BlankColCount = 100000;
                    foreach (DataRow dr in this.DashboardSection.DashboardData.Rows)
                    {
                        var value = dr[FieldName].ToString();
                        if (string.IsNullOrEmpty(value))
                        {
                            // Formats the counter as # plus six uppercase hex digits.
                            value = string.Format("#{0:X6}", BlankColCount);
                            //generate a color if we have no col given
                            BlankColCount = BlankColCount + 20000;
                        }
                        ColoursCols += "'" + HttpUtility.JavaScriptStringEncode(value) + "',";
                    }

                }
                else
                {
                    //do not add colors
                    return string.Empty;
                }

            }
            else
            {
                //one colour per statistical column, only when more than one colour is given
                if (this.DashboardSection.DashboardSectionColumns.Where(a => a.IsStatisticalColumn && !string.IsNullOrEmpty(a.ColumnColour)).Count() > 1)
                {
                    // Reached only when more than one statistical column has a colour, and then
                    // all statistical columns are listed in ColumnOrder, e.g. red and blue give
                    // "colors: ['red','blue'],".
                    foreach (DashboardSectionColumnView dssc in this.DashboardSection.DashboardSectionColumns.Where(a=>a.IsStatisticalColumn).OrderBy(a => a.ColumnOrder))
                    {
                        ColoursCols += "'" + HttpUtility.JavaScriptStringEncode(dssc.ColumnColour) + "',";
                    }
                }
                else
                {
                    //no colours supplied so do not output anything.
                    return string.Empty;
                }
            }

            return ColoursCols.TrimEnd(',') + "],";
        }

        /// <summary>
        /// Builds the annotation chart script from its own SQL query: one number column plus Event
        /// and Event Detail text columns per series, and one row per distinct date, sorted by date.
        /// </summary>
        public string CreateAnnotationJS()
        {
            var Template = File.ReadAllText(HttpContext.Current.Server.MapPath("~/Business/Dashboard/Template/Annotation.txt"));

            DataHelper DataCommand = new DataHelper();
            StringBuilder ChartColumns = new StringBuilder();

            // Uses the view's query and the section's parameters directly, not DashboardData.
            DataCommand.SQLQuery = this.DashboardSection.DashboardSectionView.SQLQuery;
            DataCommand.QueryParameters = this.DashboardSection.SQLQueryParameters;
            List<DashboardSectionGraphAnnotationView> AnnotationList = DataCommand.CreateList<DashboardSectionGraphAnnotationView>();

            // No annotation rows means no script at all.
            if (!AnnotationList.Any())
                return string.Empty;

            // Series group keys set the column order and date group keys set the row order; both
            // are sorted ascending.
            List<IGrouping<int, DashboardSectionGraphAnnotationView>> FormatColumns = new List<IGrouping<int, DashboardSectionGraphAnnotationView>>();
            List<IGrouping<DateTime?, DashboardSectionGraphAnnotationView>> FormatRecords = new List<IGrouping<DateTime?, DashboardSectionGraphAnnotationView>>();

            //columns
            FormatColumns = AnnotationList.GroupBy(a => a.EventSeriesID).ToList().OrderBy(b => b.Key).ToList();

            FormatRecords = AnnotationList.GroupBy(a => a.EventDate).ToList().OrderBy(b => b.Key).ToList();

            // Only numeric EventNumber values count; if none are numeric, Min and Max throw on the
            // empty sequence.
            float MinValue = AnnotationList.Where(a => CodeLibrary.IsNumeric(a.EventNumber)).Min(a => float.Parse(a.EventNumber));
            float MaxValue = AnnotationList.Where(a => CodeLibrary.IsNumeric(a.EventNumber)).Max(a => float.Parse(a.EventNumber));

            // Event rows are drawn at the midpoint: min 10 and max 35 give Convert.ToInt32(45) / 2
            // = 22, using integer division.
            var Event_value = Convert.ToInt32(MinValue + MaxValue) / 2;

            foreach (var Series in FormatColumns)
            {
                // Each series adds three columns, so every data row needs three cells per series
                // after the date.
                ChartColumns.Append("data.addColumn('number', '");
                ChartColumns.Append(HttpUtility.JavaScriptStringEncode(Series.Where(a => a.EventSeriesID == Series.Key).FirstOrDefault().EventSeriesName));
                ChartColumns.Append("');");
                ChartColumns.AppendLine();
                ChartColumns.Append("data.addColumn('string', 'Event');");
                ChartColumns.AppendLine();
                ChartColumns.Append("data.addColumn('string', 'Event Detail');");
                ChartColumns.AppendLine();
            }

            //data
            ChartColumns.Append("data.addRows([");
            foreach (var EventDate in FormatRecords)
            {
                // Dates are written as new Date(year, month - 1, day) because script months start
                // at 0; 6 June becomes new Date(y,5,6).
                ChartColumns.Append("[new Date("); //new Date(2015,5,6)
                ChartColumns.Append(EventDate.Key.Value.Year);
                ChartColumns.Append(",");
                ChartColumns.Append(EventDate.Key.Value.Month - 1);
                ChartColumns.Append(",");
                ChartColumns.Append(EventDate.Key.Value.Day);
                ChartColumns.Append(")");

                foreach (var EventSeries in FormatColumns)
                {
                    // Takes the first entry for this date and series; further entries with the
                    // same pair are ignored.
                    var dr = AnnotationList.Where(a => a.EventDate == EventDate.Key && a.EventSeriesID == EventSeries.Key).FirstOrDefault();
                    if (dr == null)
                    {
                        ChartColumns.Append(",");
                        // With no entry on this date, the series repeats its latest earlier value,
                        // or the midpoint if that entry was an event, with empty event text so no
                        // new annotation is drawn.
                        var Repeat = AnnotationList.Where(a => a.EventDate < EventDate.Key && a.EventSeriesID == EventSeries.Key).OrderByDescending(a => a.EventDate).FirstOrDefault();

                        if (Repeat == null)
                        {
                            // With no earlier entry, nothing is written, leaving an empty slot
                            // between the commas.
                            ChartColumns.Append("");//it cannot be null so show no value
                        }
                        else
                        {
                            if (Repeat.IsEvent)
                            {
                                ChartColumns.Append(Event_value);
                            }
                            else
                            {
                                ChartColumns.Append(Repeat.EventNumber);
                            }
                        }

                        // Empty Event and Event Detail cells keep the three-cells-per-series
                        // layout.
                        ChartColumns.Append(",'',''");
                    }
                    else
                    {
                        ChartColumns.Append(",");
                        //event or not?  if the flag is set then all values are Event_value
                        if (dr.IsEvent)
                        {
                            ChartColumns.Append(Event_value);
                        }
                        else
                        {
                            // The number text is written unquoted, as it came from the query.
                            ChartColumns.Append(dr.EventNumber);
                        }
                        ChartColumns.Append(",'");
                        ChartColumns.Append(HttpUtility.JavaScriptStringEncode(dr.EventSummary));
                        ChartColumns.Append("','");
                        // Line breaks are stripped from the detail before encoding, and a null
                        // detail gives an empty string between the quotes.
                        ChartColumns.Append(dr.EventDetail == null ? null : HttpUtility.JavaScriptStringEncode(dr.EventDetail.Replace(Environment.NewLine, string.Empty)));
                        ChartColumns.Append("'");

                    }
                }

                ChartColumns.Append("],");
            }
            //remove last comma
            ChartColumns.Remove(ChartColumns.Length - 1, 1);
            // The list is known not to be empty here, so at least one "]," exists for the trim
            // above to remove.
            ChartColumns.Append("]);");

            Template = Template.Replace("@@Data@@", ChartColumns.ToString());
            // Same 80 default as the other charts when no height is stored.
            if (this.DashboardSection.DashboardSectionView.ChartAreaHeight != null)
            {
                Template = Template.Replace("@@ChartAreaHeight@@", this.DashboardSection.DashboardSectionView.ChartAreaHeight.ToString());
            }
            else
            {
                Template = Template.Replace("@@ChartAreaHeight@@", "80");
            }

            Template = Template.Replace("@@ColumnID@@", this.DashboardSection.DashboardSectionView.DashboardSectionID.ToString());
            Template = Template.Replace("@@DashboardSectionTypeCode@@", this.DashboardSection.DashboardSectionView.DashboardSectionTypeCode);
            // The axis gets a 10% margin of the value range: min -20 and max 80 give -30 and 90,
            // while any min of 0 or more puts the axis floor at 0, so min 5 and max 50 give 0 and
            // 54.5.
            Template = Template.Replace("@@MinAxisValue@@", MinValue >= 0 ? "0" : (MinValue - (MaxValue - MinValue) * 0.1).ToString());
            Template = Template.Replace("@@MaxAxisValue@@", (MaxValue + (MaxValue - MinValue) * 0.1).ToString());

            return Template;

        }
    }
}
