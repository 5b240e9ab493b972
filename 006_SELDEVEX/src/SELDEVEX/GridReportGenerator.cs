/*
 * Builds a ReportViewer report definition (RDL) for a grid and sends it to the browser as a PDF or
 * Excel download. The constructor drops photo and zero-width columns, then works out the layout.
 * PDF wraps the columns into bands of at most 12 width units, while Excel keeps all columns on one
 * band. DownLoadFile reads a template, replaces its @@ placeholders with XML fragments from the
 * Generate methods, binds DataListFilter as the data, renders and writes the bytes to the
 * response. The row-break rule in CountReportRows and in the header, data and footer generators
 * must stay identical, because the number of row members has to match the number of TablixRow
 * elements.
 */
using Microsoft.Reporting.WebForms;
using System;
using System.Linq;
using System.Text;
using System.Web;
using System.Xml;

namespace SELDEVEX
{
    public class GridReportGenerator
    {
        /// <summary>
        /// The constructor removes columns from GridColumns in place, so the grid passed in by the
        /// caller is changed as well.
        /// </summary>
        public Grid Grid { get; set; }
        /// <summary>
        /// Sets the layout in the constructor, and its enum name is passed to Render as the output
        /// format.
        /// </summary>
        public ExportType exportType { get; set; }

        // Calculated/Derived Properties
        private int TotalColumns { get; set; }
        /// <summary>
        /// Number of physical tablix columns that every generated row must fill exactly. It sizes
        /// GenerateWidths, GenerateTablixColumnMembers and the padding cells at the end of each
        /// row.
        /// </summary>
        private int TablixColumns { get; set; }
        /// <summary>
        /// Sum of the remaining column widths. It sets TablixColumns and the divisor in
        /// GenerateWidths.
        /// </summary>
        private int TotalColumnWidth { get; set; }
        /// <summary>
        /// Number of TablixRow elements each band (header, data, footer) is split into. The
        /// row-member generators loop this many times.
        /// </summary>
        private decimal ReportRows { get; set; }
        /// <summary>
        /// Either the plain colour "White" or an RDL expression that the renderer evaluates per row
        /// to alternate White and WhiteSmoke. It is applied to data cells and to their padding
        /// cells.
        /// </summary>
        public string RowBackgroundColour { get; set; }

        /// <summary>
        /// The member names double as ReportViewer render format names ("PDF", "Excel"), so
        /// renaming them changes what Render is asked to produce.
        /// </summary>
        public enum ExportType
        {
            PDF, Excel
        }

        /// <summary>
        /// The order matters: columns are pruned first, and only then are the width sum, column
        /// count, tablix columns and rows computed. Reordering these steps would size the report
        /// for columns that are no longer exported.
        /// </summary>
        public GridReportGenerator(Grid Grid, ExportType ExportType)
        {
            this.Grid = Grid;
            this.exportType = ExportType;

            this.Grid.GridColumns.RemoveAll(a => a.InputControlType == PageBuilderEnum.PageControlType.Photo);     // Remove Photo Columns
            this.Grid.GridColumns.RemoveAll(a => a.Width == 0);                                                 // Remove Columns Which Have A Width 0

            // how wide should all columns fit into
            this.TotalColumnWidth = this.Grid.GridColumns.Sum(a => a.Width);

            // count the number of columns in this grid excluding 0 width columns
            this.TotalColumns = this.Grid.GridColumns.Count();

            // pdf uses 12 columns (or the total column width when it is under 12), excel uses the total column width
            // for pdf, the difference is how many rows it will take to fit in the correct width
            this.TablixColumns = this.exportType == ExportType.PDF ? Math.Min(12, this.TotalColumnWidth) : this.TotalColumnWidth;

            // for excel, there will always be 1 row
            // however, for pdf, we need to work out how many rows we need to display
            // this could be 1 or more
            this.ReportRows = this.exportType == ExportType.Excel ? 1 : CountReportRows();

            // alternate background rows is only relevant to pdf
            this.RowBackgroundColour = this.ReportRows == 1 ? "White" : @"=IIF(ROWNUMBER(NOTHING) MOD 2, ""White"", ""WhiteSmoke"")";

            // total row creation first
            this.Grid.GridTotalRowCreating(this.Grid);
        }

        /// <summary>
        /// Counts how many tablix rows the columns wrap into. Example with widths 5, 4, 6 and 12
        /// tablix columns: column 0 starts row 1 (running total 5). Column 1 brings the total to 9,
        /// and adding the next width gives 15 &gt; 12, so the total resets. Column 2 starts row 2
        /// and, being last, resets again. The result is 2.
        /// </summary>
        private decimal CountReportRows()
        {
            decimal Rows = 0;
            int CurrentTablixColumn = 0;
            // The || in the break test short-circuits on the last column, so ElementAt(ColumnID +
            // 1) is never read past the end of the list.
            for (int ColumnID = 0; ColumnID < this.TotalColumns; ColumnID++)
            {
                if (CurrentTablixColumn == 0)
                {
                    Rows++;
                }
                CurrentTablixColumn += this.Grid.GridColumns.ElementAt(ColumnID).Width;
                // A new row starts when the next column would push the running width past
                // TablixColumns. GenerateHeaders, GenerateData and GenerateFooter use this same
                // test, so they emit exactly ReportRows rows.
                if (ColumnID + 1 == this.TotalColumns || CurrentTablixColumn + this.Grid.GridColumns.ElementAt(ColumnID + 1).Width > this.TablixColumns)
                {
                    CurrentTablixColumn = 0;
                }
            }
            return Rows;
        }

        /// <summary>
        /// Fills the template and re-parses it as XML. It then loads the definition, binds the
        /// grid's filtered list, renders in the chosen format and replaces the whole HTTP response
        /// with the file.
        /// </summary>
        public void DownLoadFile()
        {
            // setup report writer and response header
            ReportViewer ReportViewer = new ReportViewer();
            var response = HttpContext.Current.Response;
            ReportViewer.ProcessingMode = ProcessingMode.Local;
            System.IO.MemoryStream Stream = new System.IO.MemoryStream();
            XmlDocument xmldoc = new XmlDocument();
            XmlNamespaceManager ns = new XmlNamespaceManager(xmldoc.NameTable);
            ns.AddNamespace("rdl", "http://schemas.microsoft.com/sqlserver/reporting/2010/01/reportdefinition");
            // The template is loaded as XML, so it must be well-formed even though it still
            // contains the @@ placeholders.
            xmldoc.Load(HttpContext.Current.Server.MapPath("~/Business/Grid/Report/GridReport.txt"));
            String XML = xmldoc.InnerXml.ToString();

            // build report rdl 
            XML = XML.Replace("@@Field@@", GenerateFields());
            XML = XML.Replace("@@Width@@", GenerateWidths());
            XML = XML.Replace("@@Header@@", GenerateHeaders());
            XML = XML.Replace("@@Data@@", GenerateData());
            XML = XML.Replace("@@Footer@@", GenerateFooter());
            XML = XML.Replace("@@TablixColumnMembers@@", GenerateTablixColumnMembers());
            XML = XML.Replace("@@TablixRowMembersHeader@@", GenerateTablixRowMembersHeader());
            XML = XML.Replace("@@TablixRowMembersData@@", GenerateTablixRowMembersData());
            XML = XML.Replace("@@TablixRowMembersFooter@@", GenerateTablixRowMembersFooter());
            // Title and user text go through SecurityElement.Escape so that characters such as <
            // and & stay valid XML. The other fragments are inserted as markup.
            XML = XML.Replace("@@ReportTitle@@", System.Security.SecurityElement.Escape(this.Grid.Title));
            XML = XML.Replace("@@UserName@@", System.Security.SecurityElement.Escape(GenerateUserText()));
            XML = XML.Replace("@@SortOrder@@", GenerateSortOrder());

            // Assigning InnerXml re-parses the filled template and throws if any generated
            // fragment is malformed. This happens before the response is cleared.
            xmldoc.InnerXml = XML;
            xmldoc.Save(Stream);
            Stream.Position = 0;
            ReportViewer.LocalReport.LoadReportDefinition(Stream);

            // Buffered page output and headers are dropped so that the file bytes are the only
            // content sent.
            response.Clear();
            response.ClearContent();
            response.ClearHeaders();

            ReportDataSource ReportDataSource = new ReportDataSource();
            // ReportViewer matches data sources to the definition's datasets by name, so this name
            // has to match a DataSet name in the template.
            ReportDataSource.Name = "DataSet1";
            ReportDataSource.Value = this.Grid.DataListFilter;

            ReportViewer.LocalReport.DataSources.Add(ReportDataSource);

            // The enum name is used as the format string, for example ExportType.Excel gives
            // "Excel".
            byte[] FileContents = ReportViewer.LocalReport.Render(this.exportType.ToString());

            response.ContentType = "application/file";

            String Extension = String.Empty;
            if (this.exportType == ExportType.Excel)
            {
                Extension = ".xls";
            }
            else if (this.exportType == ExportType.PDF)
            {
                Extension = ".pdf";
            }

            response.AddHeader("content-disposition", "attachment;filename=" + this.Grid.Title + Extension);
            response.OutputStream.Write(FileContents, 0, FileContents.Length);
            response.Flush();
            // Response.End stops the rest of the request pipeline once the file has been flushed.
            response.End();
        }
        /// <summary>
        /// Type names are read from the first item of DataListFilter and are left out when the list is empty.
        /// ReportColumnID has to be a property name on the item type, or GetProperty returns null
        /// and this throws.
        /// </summary>
        private String GenerateFields()
        {
            StringBuilder strFields = new StringBuilder();

            // Each field's Name and DataField are both ReportColumnID, so the field binds to the
            // item property of that name. Expressions such as the sort's Fields!<id>.Value also
            // refer to it by that name.
            foreach (var Column in this.Grid.GridColumns)
            {
                strFields.AppendLine();
                strFields.Append(@"<Field Name=""");
                strFields.Append(Column.ReportColumnID);
                strFields.Append(@""">");
                strFields.AppendLine();

                strFields.Append(@"<DataField>");
                strFields.Append(Column.ReportColumnID);
                strFields.Append(@"</DataField>");
                strFields.AppendLine();

                if (this.Grid.DataListFilter.Cast<object>().Any())
                {
                    strFields.Append(@"<rd:TypeName>");
                    strFields.Append(this.Grid.DataListFilter[0].GetType().GetProperty(Column.ReportColumnID).PropertyType.FullName);
                    strFields.Append(@"</rd:TypeName>");
                    strFields.AppendLine();
                }

                strFields.Append(@"</Field>");
            }
            strFields.AppendLine();

            return strFields.ToString();
        }
        /// <summary>
        /// Emits one equal-width TablixColumn per tablix column.
        /// </summary>
        private String GenerateWidths()
        {
            StringBuilder strWidths = new StringBuilder();

            // one width per tablix column, the width of each column is the same
            //
            // width of the columns combined needs to be as close as possible to 280mm
            // so we divide it by 12
            // except when the total column width is less than 12, in which case we only divide by the total column width
            for (int i = 1; i <= this.TablixColumns; i++)
            {
                strWidths.AppendLine();
                strWidths.Append(@"<TablixColumn>");
                strWidths.AppendLine();
                strWidths.Append(@"<Width>");
                // Integer division: a total width of 12 or more gives 280/12 = 23mm, and a total
                // width of 5 gives 280/5 = 56mm. For Excel with a total width above 12,
                // TablixColumns exceeds 12 but each column is still 23mm.
                strWidths.Append(280 / (this.TotalColumnWidth >= 12 ? 12 : this.TotalColumnWidth));
                strWidths.Append("mm");
                strWidths.Append(@"</Width>");
                strWidths.AppendLine();
                strWidths.Append(@"</TablixColumn>");
            }
            strWidths.AppendLine();
            return strWidths.ToString();
        }
        /// <summary>
        /// Emits the header band. Each column becomes one textbox spanning Width tablix columns.
        /// Columns are wrapped into rows by the same rule as CountReportRows, and each row is
        /// padded out to TablixColumns cells.
        /// </summary>
        private String GenerateHeaders()
        {
            StringBuilder strHeaders = new StringBuilder();
            int CurrentTablixColumn = 0;
            int ColumnID = 0;
            
            foreach (var Column in this.Grid.GridColumns)
            {
                ColumnID++;
                // A running width of 0 means the previous row was closed, or this is the first
                // column, so a new TablixRow is opened.
                if (CurrentTablixColumn == 0)
                {
                    strHeaders.Append(TablixRowStart());
                }

                CurrentTablixColumn += Column.Width;

                // The cell template is read from disk again for every cell, and the placeholders
                // are replaced on that fresh copy.
                String strTextBox = System.IO.File.ReadAllText(HttpContext.Current.Server.MapPath("~/Business/Grid/Report/GridCell.txt"));
                // Textbox names combine a band prefix with ReportColumnID, which keeps header,
                // data and footer names distinct from each other.
                strTextBox = strTextBox.Replace("@@TextBoxName@@", "txtHeader" + Column.ReportColumnID);
                strTextBox = strTextBox.Replace("@@TextBoxValue@@", System.Security.SecurityElement.Escape(Column.ColumnName));
                strTextBox = strTextBox.Replace("@@ColSpan@@", Column.Width.ToString());
                strTextBox = strTextBox.Replace("@@FontSize@@", "10pt");
                strTextBox = strTextBox.Replace("@@BackgroundColor@@", "#7292cc");

                strHeaders.Append(strTextBox);

                // append n number of empty tablixcells
                for (int i = 1; i < Column.Width; i++)
                {
                    strHeaders.Append("<TablixCell />");
                }

                // ColumnID has already been incremented, so ElementAt(ColumnID) is the next
                // column. The first test stops that read on the last column.
                if (this.TotalColumns == ColumnID || CurrentTablixColumn + this.Grid.GridColumns.ElementAt(ColumnID).Width > TablixColumns)
                {
                    // Fills the unused tail of the row with empty one-column cells. Example: a
                    // running width of 9 with 12 tablix columns adds cells for i = 9, 10 and 11.
                    for (int i = CurrentTablixColumn; i < this.TablixColumns; i++)
                    {
                        strTextBox = System.IO.File.ReadAllText(HttpContext.Current.Server.MapPath("~/Business/Grid/Report/GridCell.txt"));
                        // Appending i keeps the padding textbox names distinct within a row.
                        strTextBox = strTextBox.Replace("@@TextBoxName@@", "txtHeaderSpan" + Column.ReportColumnID + i);
                        strTextBox = strTextBox.Replace("@@TextBoxValue@@", String.Empty);
                        strTextBox = strTextBox.Replace("@@ColSpan@@", "1");
                        strTextBox = strTextBox.Replace("@@FontSize@@", "8pt");
                        strTextBox = strTextBox.Replace("@@BackgroundColor@@", "#7292cc");

                        strHeaders.Append(strTextBox);
                    }
                    strHeaders.Append(TablixRowEnd());
                    CurrentTablixColumn = 0;
                }
            }

            return strHeaders.ToString();
        }
        /// <summary>
        /// Every generated row, in all three bands, gets this fixed height.
        /// </summary>
        private String TablixRowStart()
        {
            return @"<TablixRow><Height>8.14917mm</Height><TablixCells>";
        }
        private String TablixRowEnd()
        {
            return @"</TablixCells></TablixRow>";
        }
        /// <summary>
        /// Emits the data band with the same wrapping and padding as GenerateHeaders, but builds
        /// each cell from GridData.txt.
        /// </summary>
        private String GenerateData()
        {
            StringBuilder strData = new StringBuilder();

            int CurrentTablixColumn = 0;
            int ColumnID = 0;
            
            foreach (var Column in this.Grid.GridColumns)
            {
                ColumnID++;
                if (CurrentTablixColumn == 0)
                {
                    strData.Append(TablixRowStart());
                }

                CurrentTablixColumn += Column.Width;

                String strTextBox = System.IO.File.ReadAllText(HttpContext.Current.Server.MapPath("~/Business/Grid/Report/GridData.txt"));
                strTextBox = strTextBox.Replace("@@TextBoxName@@", "txtData" + Column.ReportColumnID);
                // The data cell receives the column id rather than a display name, which ties it
                // to the field declared in GenerateFields.
                strTextBox = strTextBox.Replace("@@TextBoxValue@@", Column.ReportColumnID);
                strTextBox = strTextBox.Replace("@@ColSpan@@", Column.Width.ToString());
                strTextBox = strTextBox.Replace("@@BackgroundColor@@", this.RowBackgroundColour);
                // Columns with no format, or exactly "{0:HH:mm}", get no Format element. Every
                // other .NET format string is converted to an RDL format.
                if (String.IsNullOrEmpty(Column.Format) || Column.Format == "{0:HH:mm}")
                {
                    strTextBox = strTextBox.Replace("@@TextBoxFormat@@", "");
                }
                else
                {
                    // Strips the composite-format wrapper: "{0:N2}" becomes "N2", and
                    // "{0:dd/MM/yyyy}" becomes "dd/MM/yyyy".
                    String Format = Column.Format.Replace("{0:", "").Replace("}", "");
                    Format = "<Format>" + Format + "</Format>";

                    strTextBox = strTextBox.Replace("@@TextBoxFormat@@", Format);
                }

                // HTML markup is turned on only for unformatted columns, and only when the grid
                // allows HTML.
                if (this.Grid.AllowHTML && String.IsNullOrEmpty(Column.Format))
                {
                    strTextBox = strTextBox.Replace("@@TextBoxHTML@@", "<MarkupType>HTML</MarkupType>");
                }
                else
                {
                    strTextBox = strTextBox.Replace("@@TextBoxHTML@@", "");
                }

                strData.Append(strTextBox);

                // append n number of empty tablixcells
                for (int i = 1; i < Column.Width; i++)
                {
                    strData.Append("<TablixCell />");
                }

               

                if (this.TotalColumns == ColumnID || CurrentTablixColumn + this.Grid.GridColumns.ElementAt(ColumnID).Width > TablixColumns)
                {
                    // Padding cells use RowBackgroundColour so that the whole data row alternates
                    // colour together.
                    for (int i = CurrentTablixColumn; i < this.TablixColumns; i++)
                    {
                        strTextBox = System.IO.File.ReadAllText(HttpContext.Current.Server.MapPath("~/Business/Grid/Report/GridCell.txt"));
                        strTextBox = strTextBox.Replace("@@TextBoxName@@", "txtDataSpan" + Column.ReportColumnID + i);
                        strTextBox = strTextBox.Replace("@@TextBoxValue@@", String.Empty);
                        strTextBox = strTextBox.Replace("@@ColSpan@@", "1");
                        strTextBox = strTextBox.Replace("@@FontSize@@", "8pt");
                        strTextBox = strTextBox.Replace("@@BackgroundColor@@", this.RowBackgroundColour);

                        strData.Append(strTextBox);
                    }
                    strData.Append(TablixRowEnd());
                    CurrentTablixColumn = 0;
                }
            }
            
            return strData.ToString();
        }
        /// <summary>
        /// Emits the footer band only when the grid has a column footer. It uses the same layout as
        /// the header, with the escaped FooterValue as the text. Otherwise it returns an empty
        /// string, which removes the placeholder.
        /// </summary>
        private String GenerateFooter()
        {
            if (this.Grid.HasColumnFooter)
            {
                StringBuilder strFooter = new StringBuilder();
                int CurrentTablixColumn = 0;
                int ColumnID = 0;
                
                foreach (var Column in this.Grid.GridColumns)
                {
                    ColumnID++;
                    if (CurrentTablixColumn == 0)
                    {
                        strFooter.Append(TablixRowStart());
                    }

                    CurrentTablixColumn += Column.Width;

                    String strTextBox = System.IO.File.ReadAllText(HttpContext.Current.Server.MapPath("~/Business/Grid/Report/GridCell.txt"));
                    strTextBox = strTextBox.Replace("@@TextBoxName@@", "txtFooter" + Column.ReportColumnID);
                    strTextBox = strTextBox.Replace("@@TextBoxValue@@", System.Security.SecurityElement.Escape(Column.FooterValue));
                    strTextBox = strTextBox.Replace("@@ColSpan@@", Column.Width.ToString());
                    strTextBox = strTextBox.Replace("@@FontSize@@", "10pt");
                    strTextBox = strTextBox.Replace("@@BackgroundColor@@", "#7292cc");

                    strFooter.Append(strTextBox);

                    // append n number of empty tablixcells
                    for (int i = 1; i < Column.Width; i++)
                    {
                        strFooter.Append("<TablixCell />");
                    }

                    if (this.TotalColumns == ColumnID || CurrentTablixColumn + this.Grid.GridColumns.ElementAt(ColumnID).Width > TablixColumns)
                    {
                        for (int i = CurrentTablixColumn; i < this.TablixColumns; i++)
                        {
                            strTextBox = System.IO.File.ReadAllText(HttpContext.Current.Server.MapPath("~/Business/Grid/Report/GridCell.txt"));
                            strTextBox = strTextBox.Replace("@@TextBoxName@@", "txtFooterSpan" + Column.ReportColumnID + i);
                            strTextBox = strTextBox.Replace("@@TextBoxValue@@", String.Empty);
                            strTextBox = strTextBox.Replace("@@ColSpan@@", "1");
                            strTextBox = strTextBox.Replace("@@FontSize@@", "8pt");
                            strTextBox = strTextBox.Replace("@@BackgroundColor@@", "#7292cc");

                            strFooter.Append(strTextBox);
                        }
                        strFooter.Append(TablixRowEnd());
                        CurrentTablixColumn = 0;
                    }
                }
                return strFooter.ToString();
            }
            return String.Empty;
        }
        /// <summary>
        /// One TablixMember per tablix column, which keeps the column hierarchy the same size as
        /// the TablixColumn list from GenerateWidths.
        /// </summary>
        private String GenerateTablixColumnMembers()
        {
            StringBuilder strTablixColumnMembers = new StringBuilder();
            for (int i = 1; i <= this.TablixColumns; i++)
            {
                strTablixColumnMembers.Append(@"<TablixMember/>");
                strTablixColumnMembers.AppendLine();
            }
            return strTablixColumnMembers.ToString();
        }
        /// <summary>
        /// One member per header row. KeepWithGroup After keeps the header with the data that
        /// follows it, and RepeatOnNewPage repeats it on every page.
        /// </summary>
        private String GenerateTablixRowMembersHeader()
        {
            StringBuilder strTablixRowMemberHeader = new StringBuilder();
            for (int i = 1; i <= this.ReportRows; i++)
            {
                strTablixRowMemberHeader.Append(@"<TablixMember><KeepWithGroup>After</KeepWithGroup><RepeatOnNewPage>true</RepeatOnNewPage></TablixMember>");
                strTablixRowMemberHeader.AppendLine();
            }
            return strTablixRowMemberHeader.ToString();
        }
        /// <summary>
        /// One static member per data row. The count must equal the TablixRow elements from
        /// GenerateData.
        /// </summary>
        private String GenerateTablixRowMembersData()
        {
            StringBuilder strTablixRowMemberData = new StringBuilder();
            for (int i = 1; i <= this.ReportRows; i++)
            {
                strTablixRowMemberData.Append(@"<TablixMember/>");
                strTablixRowMemberData.AppendLine();
            }
            return strTablixRowMemberData.ToString();
        }
        /// <summary>
        /// The footer has the same number of rows as the data band, so the data member list is
        /// reused. Both this and GenerateFooter return empty when there is no footer, so rows and
        /// members stay in step.
        /// </summary>
        private String GenerateTablixRowMembersFooter()
        {
            if (this.Grid.HasColumnFooter)
            {
                return GenerateTablixRowMembersData();
            }
            else
            {
                return String.Empty;
            }
        }
        /// <summary>
        /// When a sort column is set, adds a sort on Fields!&lt;ColumnID&gt;.Value, with
        /// SortDirection's string form as the RDL Direction. Otherwise it returns empty, which
        /// removes the placeholder.
        /// </summary>
        private String GenerateSortOrder()
        {
            StringBuilder strSort = new StringBuilder();
            if (this.Grid.GridSort.ColumnID != null)
            {
                strSort.Append("<SortExpressions>");
                strSort.AppendLine();
                strSort.Append("<SortExpression>");
                strSort.AppendLine();
                strSort.Append("<Value>=Fields!");
                strSort.Append(this.Grid.GridSort.ColumnID);
                strSort.Append(".Value</Value>");
                strSort.AppendLine();
                strSort.Append("<Direction>");
                strSort.Append(this.Grid.GridSort.SortDirection);
                strSort.Append("</Direction>");
                strSort.AppendLine();
                strSort.Append("</SortExpression>");
                strSort.AppendLine();
                strSort.Append("</SortExpressions>");
            }

            return strSort.ToString();
        }
        /// <summary>
        /// DateTime.Now.ToString() follows the server's current culture. The caller escapes the
        /// whole string.
        /// </summary>
        private string GenerateUserText()
        {
            return "Created By " + SessionHelper.GetSessionValue(SessionHelper.SessionVariable.UserFullName) + " " + DateTime.Now.ToString();
        }
    }
}
