// Stand-in for Microsoft.Reporting.WebForms (Microsoft.ReportViewer.WebForms.dll), which can't be had
// here. A report renderer is not rebuilt: LocalReport.Render writes the rows of its first data source
// (a DataTable or a list of objects) as a plain table: "Excel" as an HTML table that spreadsheets open,
// "PDF" as a one-font text PDF. Of the report definition (it must be XML) only the fields that its
// text boxes show (=Fields!X.Value) and their header text boxes (txtHeaderX) are used, not its layout.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Data;
using System.IO;
using System.Linq;
using System.Net;
using System.Text;
using System.Xml;

namespace Microsoft.Reporting.WebForms
{
    public enum ProcessingMode { Local, Remote }

    public class ReportViewer
    {
        /// <summary>
        /// Nothing reads this, and only LocalReport is offered, with no ServerReport for Remote
        /// mode.
        /// </summary>
        public ProcessingMode ProcessingMode { get; set; }
        public LocalReport LocalReport { get; } = new LocalReport();
    }

    public class ReportDataSource
    {
        /// <summary>
        /// Render ignores Name, unlike Reporting Services, which binds each dataset of the report
        /// to the data source with that name.
        /// </summary>
        public string Name { get; set; }
        public object Value { get; set; }
    }

    public class ReportDataSourceCollection : Collection<ReportDataSource> { }

    public class LocalReport
    {
        private XmlDocument definition;

        public ReportDataSourceCollection DataSources { get; } = new ReportDataSourceCollection();

        public void LoadReportDefinition(Stream report)
        {
            definition = new XmlDocument();
            definition.Load(report);
        }

        public byte[] Render(string format)
        {
            if (definition == null) throw new InvalidOperationException("The report definition has not been loaded.");
            List<string[]> rows = Rows(DataSources.FirstOrDefault()?.Value);
            var ns = new XmlNamespaceManager(definition.NameTable);
            ns.AddNamespace("r", definition.DocumentElement.NamespaceURI);
            var fields = definition.SelectNodes("//r:Value", ns).Cast<XmlNode>().Select(v => System.Text.RegularExpressions.Regex.Match(v.InnerText, @"^=Fields!(\w+)\.Value$"))
                .Where(m => m.Success).Select(m => m.Groups[1].Value).Distinct().ToList();
            if (fields.Count > 0 && rows.Count > 0)
            {
                int[] index = fields.Select(f => Array.IndexOf(rows[0], f)).ToArray();
                rows = rows.Select(r => index.Select(i => i < 0 ? "" : r[i]).ToArray()).ToList();
                rows[0] = fields.Select(f => definition.SelectSingleNode("//r:Textbox[@Name='txtHeader" + f + "']//r:Value", ns)?.InnerText ?? f).ToArray();
            }
            if (string.Equals(format, "PDF", StringComparison.OrdinalIgnoreCase)) return Pdf(rows);
            // EXCELOPENXML matches this prefix too, so it also gives HTML rather than a workbook.
            if (format != null && format.StartsWith("Excel", StringComparison.OrdinalIgnoreCase)) return Html(rows);
            // WORD and IMAGE, which the ReportViewer control renders, also end here.
            throw new NotSupportedException("Rendering format " + format + " is not supported.");
        }

        // The first row holds the column names.
        private static List<string[]> Rows(object value)
        {
            var rows = new List<string[]>();
            if (value is DataTable table)
            {
                rows.Add(table.Columns.Cast<DataColumn>().Select(c => c.ColumnName).ToArray());
                foreach (DataRow r in table.Rows) rows.Add(r.ItemArray.Select(v => Convert.ToString(v)).ToArray());
            }
            else if (value is IEnumerable items)
            {
                var list = items.Cast<object>().ToList();
                var props = list.Count == 0 ? new System.Reflection.PropertyInfo[0] : list[0].GetType().GetProperties();
                rows.Add(props.Select(p => p.Name).ToArray());
                foreach (object o in list) rows.Add(props.Select(p => Convert.ToString(p.GetValue(o))).ToArray());
            }
            return rows;
        }

        private static byte[] Html(List<string[]> rows)
        {
            var sb = new StringBuilder("<html><body><table>");
            foreach (var r in rows) sb.Append("<tr>").Append(string.Concat(r.Select(c => "<td>" + WebUtility.HtmlEncode(c) + "</td>"))).Append("</tr>");
            return Encoding.UTF8.GetBytes(sb.Append("</table></body></html>").ToString());
        }

        private static byte[] Pdf(List<string[]> rows)
        {
            var lines = rows.Select(r => string.Join("  |  ", r)).ToList();
            var pages = new List<string>();
            for (int p = 0; p == 0 || p * 50 < lines.Count; p++)
            {
                var text = new StringBuilder("BT /F1 9 Tf 36 806 Td 12 TL");
                foreach (var l in lines.Skip(p * 50).Take(50))
                    text.Append(" (").Append(l.Replace("\\", "\\\\").Replace("(", "\\(").Replace(")", "\\)")).Append(") '");
                pages.Add(text.Append(" ET").ToString());
            }
            var objects = new List<string> { "<< /Type /Catalog /Pages 2 0 R >>", null, "<< /Type /Font /Subtype /Type1 /BaseFont /Helvetica >>" };
            var kids = new List<string>();
            foreach (var content in pages)
            {
                objects.Add("<< /Length " + Encoding.ASCII.GetByteCount(content) + " >>\nstream\n" + content + "\nendstream");
                objects.Add("<< /Type /Page /Parent 2 0 R /MediaBox [0 0 595 842] /Resources << /Font << /F1 3 0 R >> >> /Contents " + (objects.Count) + " 0 R >>");
                kids.Add(objects.Count + " 0 R");
            }
            objects[1] = "<< /Type /Pages /Kids [" + string.Join(" ", kids) + "] /Count " + kids.Count + " >>";
            var pdf = new StringBuilder("%PDF-1.4\n");
            var offsets = new List<int>();
            for (int n = 0; n < objects.Count; n++)
            {
                offsets.Add(Encoding.ASCII.GetByteCount(pdf.ToString()));
                pdf.Append(n + 1).Append(" 0 obj\n").Append(objects[n]).Append("\nendobj\n");
            }
            int xref = Encoding.ASCII.GetByteCount(pdf.ToString());
            pdf.Append("xref\n0 ").Append(objects.Count + 1).Append("\n0000000000 65535 f \n");
            foreach (int o in offsets) pdf.Append(o.ToString("D10")).Append(" 00000 n \n");
            pdf.Append("trailer\n<< /Size ").Append(objects.Count + 1).Append(" /Root 1 0 R >>\nstartxref\n").Append(xref).Append("\n%%EOF\n");
            return Encoding.ASCII.GetBytes(pdf.ToString());
        }
    }
}
