using Microsoft.Reporting.WebForms;
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SqlClient;
using System.IO;
using System.Web;
using System.Xml;

namespace SELDEVEX
{
    /// <summary>
    /// Renders a stored RDL report to PDF and sends it as a download. DownloadPDF prefers
    /// ReportPathUser when that file exists and otherwise uses ReportPath. It points the connection
    /// string at the application database, rewrites the parameter sections and applies text
    /// replacements. It then runs each dataset's query through DataHelper with QueryParameters,
    /// binds the results by dataset name and writes the PDF to the response.
    /// </summary>
    public class ReportGenerator
    {
        public String ReportPath { get; set; }
        public String ReportPathUser { get; set; }
        public String ReportName { get; set; }
        public List<QueryParameter> QueryParameters { get; set; }
        public List<ReportParameter> ReportParameters { get; set; }
        public Dictionary<String, String> ReplaceTextValues { get; set; }

        /// <summary>
        /// ReportParameters and ReplaceTextValues stay null until the caller sets them. A null
        /// ReportParameters removes that section from the report.
        /// </summary>
        public ReportGenerator(String ReportPath, String ReportPathUser, String ReportName)
        {
            this.ReportPath = ReportPath;
            this.ReportName = ReportName;
            this.ReportPathUser = ReportPathUser;
            this.QueryParameters = new List<QueryParameter>();
        }

        public void DownloadPDF()
        {
            ReportViewer ReportViewer = new ReportViewer();
            var response = HttpContext.Current.Response;
            ReportViewer.ProcessingMode = ProcessingMode.Local;
            System.IO.MemoryStream Stream = new System.IO.MemoryStream();
            XmlDocument xmldoc = new XmlDocument();
            XmlNamespaceManager ns = new XmlNamespaceManager(xmldoc.NameTable);
            String Schema = "http://schemas.microsoft.com/sqlserver/reporting/2010/01/reportdefinition";
            ns.AddNamespace("rdl", Schema);
            // A relative path is mapped to disk only to check that the file exists. The
            // user-specific report wins whenever it is present.
            String RPath = System.IO.File.Exists(HttpContext.Current.Server.MapPath(this.ReportPathUser)) == true ? this.ReportPathUser : this.ReportPath;
            xmldoc.Load(HttpContext.Current.Server.MapPath(RPath));
         
            // remove report and query parameters as these may already exist
            foreach (XmlNode child in xmldoc.GetElementsByTagName("ReportParameters"))
            {
                // Emptying these elements makes them serialize as
                // <ReportParameters></ReportParameters>, which is the exact text the string
                // replacements below look for.
                child.RemoveAll(); // removes all attributes and child nodes
            }

            foreach (XmlNode child in xmldoc.GetElementsByTagName("QueryParameters"))
            {
                child.RemoveAll(); // removes all attributes and child nodes
            }

            String XML = xmldoc.InnerXml.ToString();
            // set the connectstring for our database
            XML = XML.Replace(xmldoc.GetElementsByTagName("ConnectString")[0].InnerText, HttpContext.Current.Application["DatabaseConnectionString"].ToString());
            
              // set report parameters is we have any to set
            if (this.ReportParameters == null)
            {
                XML = XML.Replace("<ReportParameters></ReportParameters>", String.Empty);
            }
            else
            {
                String strReportParameters = "<ReportParameters>";
                foreach (var rp in this.ReportParameters)
                {
                    strReportParameters += rp.GenerateXML();
                }

                strReportParameters += "</ReportParameters>";
                XML = XML.Replace("<ReportParameters></ReportParameters>", strReportParameters);
            }
            // Query parameters are always dropped from the definition. Their values reach the
            // queries through DataHelper instead.
            XML = XML.Replace("<QueryParameters></QueryParameters>", String.Empty);       

            if (this.ReplaceTextValues != null)
            {
                foreach (var i in this.ReplaceTextValues)
                {
                    // Replacements run after the parameter edits, so keys can also match text
                    // inside the generated parameter XML.
                    XML = XML.Replace(i.Key, i.Value);
                }
            }


            // Re-parsing validates the edited text, and the DataSet loop below reads the edited
            // document.
            xmldoc.InnerXml = XML;
            xmldoc.Save(Stream);

            Stream.Position = 0;

            // iterate through our datasets creating a datasource within the report
            foreach (XmlNode node in xmldoc.GetElementsByTagName("DataSet"))
            {
                String strDataSet = node.Attributes["Name"].Value;
                // Position-based lookup: the first child of the DataSet and that child's second
                // child must be the query text, so this depends on the element order in the report
                // file.
                String strCommandText = node.ChildNodes[0].ChildNodes[1].InnerText;

                DataHelper c = new DataHelper();
                c.SQLQuery = strCommandText;
                // Every dataset runs with the same QueryParameters list.
                c.QueryParameters = this.QueryParameters;
                DataTable DataTable = c.CreateDataTable();
                ReportDataSource ReportDataSource = new ReportDataSource();
                ReportDataSource.Name = strDataSet;
                ReportDataSource.Value = DataTable;

                ReportViewer.LocalReport.DataSources.Add(ReportDataSource);
            }

            ReportViewer.LocalReport.LoadReportDefinition(Stream);

            response.Clear();
            response.ClearContent();
            response.ClearHeaders();

            // Only PDF is produced here, and the response is flushed but not ended.
            byte[] FileContents = ReportViewer.LocalReport.Render("PDF");

            response.ContentType = "application/file";
            response.AddHeader("content-disposition", "attachment;filename=" + ReportName + ".pdf");
            response.OutputStream.Write(FileContents, 0, FileContents.Length);
            response.Flush();
        }
    }
}
