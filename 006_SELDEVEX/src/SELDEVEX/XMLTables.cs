using System;
using System.Collections.Generic;
using System.Linq;
using System.Web;
using System.Web.Security;
using System.Data;
using System.Data.SqlClient;
using System.Text;
using System.Xml;

namespace SELDEVEX
{
    /// <summary>
    /// This class can be used to generate an Import Data Structure that will allow basic data into AppStore SQL Live for used by Original Equipment Manufactures.
    /// </summary>
    public class XMLTableGenerator
    {
        #region Properties

        public List<XMLTable> XMLTables { get; set; }

        public string Filename { get; set; }

        #endregion

        #region Constructors

        public XMLTableGenerator()
        {
            XMLTables = new List<XMLTable>();
        }

        #endregion

        #region Methods

        /// <summary>
        /// Builds the whole import file in memory, one element per table and one child per row, and
        /// sends it to the client as Filename plus ".imp".
        /// </summary>
        public void CreateFile()
        {
            StringBuilder sb = new StringBuilder();

            sb.Append("<?xml version=\"1.0\" encoding=\"utf-8\"?>");
            sb.AppendLine();
            sb.Append("<assembly manifestVersion=\"1.0\" xmlns=\"urn:schemas-microsoft-com:asm.v1\">");
            sb.AppendLine();

            foreach (XMLTable XT in XMLTables)
            {
                // InitialiseLoad fills DataList, so it must run before the row count is checked.
                XT.InitialiseLoad();

                // A table that loads no rows writes no element at all, so the file only holds
                // tables with data.
                if (XT.DataList.Count != 0)
                {
                    sb.Append(XT.XMLTableHeader());
                    sb.AppendLine();

                    foreach (baseView BA in XT.DataList)
                    {
                        // LoadColumn sets the column values from this row, so it must run before
                        // the columns are written.
                        XT.LoadColumn(BA);

                        sb.Append("\t");
                        sb.Append(XT.XMLTableRowHeader());
                        sb.AppendLine();

                        foreach (XMLColumn XC in XT.Columns)
                        {
                            sb.Append("\t\t");
                            sb.Append(XC.XMLHeader());
                            sb.Append(XC.XMLFooter());
                            sb.AppendLine();
                        }
                        sb.Append("\t");
                        sb.Append(XT.XMLTableRowFooter());
                        sb.AppendLine();
                    }

                    sb.Append(XT.XMLTableFooter());
                    sb.AppendLine();
                }
            }

            sb.Append("</assembly>");

            // The text is encoded as UTF-8 to match the encoding declared in the XML header.
            CodeLibrary.DownloadFile(Encoding.UTF8.GetBytes(sb.ToString()), Filename + ".imp");
        }

        #endregion
    }

    /// <summary>
    /// This class can be used to load the Import Data Structure file into AppStore SQL Live for used by Original Equipment Manufactures.
    /// </summary>
    public class XMLTableSave
    {
        /// <summary>
        /// Reads the uploaded .imp file and saves each table it holds. It returns a success or
        /// danger message instead of throwing.
        /// </summary>
        public MessageViewer ImportFile()
        {
            MessageViewer MV = new MessageViewer();

            if (HttpContext.Current.Request.Files != null)
            {
                // Only the first uploaded file is read. With an empty file collection this index
                // throws before the try block.
                HttpPostedFile PS = HttpContext.Current.Request.Files[0];

                // The extension check is case-sensitive and uses only the last dot, so "data.IMP"
                // is rejected while "x.tar.imp" is accepted.
                if (PS.FileName.Split('.').Last() != "imp")
                {
                    MV.MessageType = MessageViewer.messageType.danger;
                    MV.MessageText = "Unable to import the import file. The file does not appear to be of the type .imp.";
                    return MV;
                }

                try
                {
                    XmlDocument doc = new XmlDocument();
                    // With no resolver, external DTDs and entities in the uploaded file are not
                    // fetched while loading.
                    doc.XmlResolver = null;
                    doc.Load(PS.InputStream);

                    //Load Tables
                    foreach (XmlNode node in doc.DocumentElement.ChildNodes)
                    {
                        XMLTable XT = new XMLTable();
                        XT.InitialiseSave(node);

                        //Loads Columns
                        foreach (XmlNode subNode in node.ChildNodes)
                        {
                            XT.SaveColumn(subNode);
                        }

                        // Tables are saved one at a time, so a failure part way leaves the earlier
                        // tables saved while the message reports failure, unless the caller's
                        // transaction (as in DashboardImport) rolls them back.
                        XT.SaveDataList();
                    }

                    MV.MessageType = MessageViewer.messageType.success;
                    MV.MessageText = "The import file has been successfully imported";
                }
                catch (Exception ex)
                {
                    MV.MessageType = MessageViewer.messageType.danger;
                    MV.MessageText = "The import file has not been successfully imported: " + ex.Message;
                }
            }

            return MV;
        }
    }
}
