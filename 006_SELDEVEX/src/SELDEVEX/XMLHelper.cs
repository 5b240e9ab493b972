/*
 * Converts rows of a table to and from an XML layout of Table, TableRow and Column elements. On
 * the load side, InitialiseLoad fills DataList and DataTable from SQLQuery. LoadColumn is then
 * called per record to fill the shared Columns list, and the header and footer methods return the
 * tag text the caller writes around those columns. On the save side, InitialiseSave reads a Table
 * node, checks it and builds an empty select for the named table. SaveColumn is called once per
 * TableRow node to turn it into a record in DataList, and SaveDataList inserts them through
 * DataHelper.UpdateTable.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Xml;
using System.Data;

namespace SELDEVEX
{
    //A class to handle a single table Column
    public class XMLColumn
    {
        public string ColumnName { get; set; }
        public string ColumnData { get; set; }
        public bool UseForeignKey { get; set; }
        public string ForeignKeyTable { get; set; }
        public string ForeignKeyColumn { get; set; }
        public string ForeignKeyData { get; set; }
        public bool IsPrimaryKey { get; set; }
        public bool UseRecordID { get; set; }

        /// <summary>
        /// Builds the opening Column tag, adding each attribute only when set; booleans are written
        /// as "True". Values are written as given, so LoadColumn escapes ColumnData and
        /// ForeignKeyData before they reach this method.
        /// </summary>
        public string XMLHeader()
        {
            StringBuilder ReturnString = new StringBuilder();
            ReturnString.Append("<Column Name=\"").Append(ColumnName).Append("\"");
            if (!string.IsNullOrEmpty(ColumnData)) { ReturnString.Append(" Data=\"").Append(ColumnData).Append("\""); }
            if (IsPrimaryKey) { ReturnString.Append(" IsPrimaryKey=\"").Append(IsPrimaryKey).Append("\""); }
            if (UseRecordID) { ReturnString.Append(" UseRecordID=\"").Append(UseRecordID).Append("\""); }
            if (UseForeignKey) { ReturnString.Append(" UseForeignKey=\"").Append(UseForeignKey).Append("\""); }
            if (!string.IsNullOrEmpty(ForeignKeyTable)) { ReturnString.Append(" ForeignKeyTable=\"").Append(ForeignKeyTable).Append("\""); }
            if (!string.IsNullOrEmpty(ForeignKeyColumn)) { ReturnString.Append(" ForeignKeyColumn=\"").Append(ForeignKeyColumn).Append("\""); }
            if (!string.IsNullOrEmpty(ForeignKeyData)) { ReturnString.Append(" ForeignKeyData=\"").Append(ForeignKeyData).Append("\""); }
            ReturnString.Append(">");
            return ReturnString.ToString();
        }

        public string XMLFooter()
        {
            return "</Column>";
        }
    }

    //A class to handle a single table and tables associated with it. 
    public class XMLTable
    {
        public string SQLQuery { get; set; }
        public List<QueryParameter> QueryParameters { get; set; }
        public string TableName { get; set; }
        public string DataViewName { get; set; }
        public List<baseView> DataList { get; set; }
        public DataTable DataTable { get; set; }
        public List<XMLColumn> Columns { get; set; }
        /// <summary>
        /// Allow-lists consulted on the save path: table names for InitialiseSave and the
        /// foreign-key table in SaveColumn, and both column names of a foreign-key lookup.
        /// </summary>
        public string[] LegitimateSaveTable = new string[] { "DashboardSection", "DashboardSectionColumn", "DashboardFilter" };
        public string[] LegitimateSaveColumn = new string[] { "DashboardSectionID", "DashboardSectionName" };

        public XMLTable()
        {
            Columns = new List<XMLColumn>();
            QueryParameters = new List<QueryParameter>();
            DataList = new List<baseView>();
        }

        /// <summary>
        /// The same helper and parameter list run the query twice, once mapped to DataViewName
        /// objects and once as a raw table. DataViewName must resolve through Type.GetType to a
        /// baseView type.
        /// </summary>
        public void InitialiseLoad()
        {
            DataHelper DataHelper = new DataHelper();
            DataHelper.QueryParameters = QueryParameters;
            DataHelper.SQLQuery = SQLQuery;
            DataList = DataHelper.CreateList(Type.GetType(DataViewName));
            DataTable = DataHelper.CreateDataTable();
        }

        /// <summary>
        /// Columns keeps its entries across calls, so flags set on a column beforehand survive.
        /// Only columns with no foreign key, primary key or record-ID flag get their data replaced
        /// by this record's value. The four audit columns are never written.
        /// </summary>
        public void LoadColumn(baseView Record)
        {
            //Create the basic Data Column
            List<string> UnsaveColumns = new List<string>();
            UnsaveColumns.Add("CreatedDate");
            UnsaveColumns.Add("CreatedBy");
            UnsaveColumns.Add("LastModifiedDate");
            UnsaveColumns.Add("LastModifiedBy");

            foreach (DataColumn DataColumn in DataTable.Columns)
            {
                if (!UnsaveColumns.Contains(DataColumn.ColumnName)) {
                    //Create the Xml Column fresh, if it doesn't exist
                    if (!Columns.Any(a => a.ColumnName == DataColumn.ColumnName)) { Columns.Add(new XMLColumn() { ColumnName = DataColumn.ColumnName }); }
                    XMLColumn xmlColumn = Columns.Where(a => a.ColumnName == DataColumn.ColumnName).FirstOrDefault();

                    //Load the Column Data
                    string ColumnData = string.Empty;
                    if (Record.GetType().GetProperty(DataColumn.ColumnName).GetValue(Record, null) != null)
                    {
                        // The & is replaced first so the entities added by the later replacements
                        // are not escaped again; for example a<"b" becomes a&lt;&quot;b&quot;.
                        ColumnData = Record.GetType().GetProperty(DataColumn.ColumnName).GetValue(Record, null).ToString()
                                       .Replace("&", "&amp;")
                                       .Replace("<", "&lt;")
                                       .Replace(">", "&gt;")
                                       .Replace("\"", "&quot;");
                    }
                    if (!xmlColumn.UseForeignKey && !xmlColumn.IsPrimaryKey && !xmlColumn.UseRecordID)
                    {
                        xmlColumn.ColumnData = ColumnData;
                    }

                    //Load the Foreign Keys
                    if (xmlColumn.UseForeignKey)
                    {
                        // Reads ForeignKeyColumn from ForeignKeyTable for the row whose column
                        // equals this value. The result is escaped the same way as ColumnData.
                        DataHelper DataHelper = new DataHelper();
                        DataHelper.SQLQuery = "SELECT " + xmlColumn.ForeignKeyColumn + " FROM " + xmlColumn.ForeignKeyTable + " WHERE " + xmlColumn.ColumnName + " = @ColumnData";
                        DataHelper.AddParameter("ColumnData", ColumnData, SqlDbType.VarChar);
                        string ForeignKeyData = DataHelper.ExecuteScalar();
                        xmlColumn.ForeignKeyData = ForeignKeyData == null ? null : ForeignKeyData
                                       .Replace("&", "&amp;")
                                       .Replace("<", "&lt;")
                                       .Replace(">", "&gt;")
                                       .Replace("\"", "&quot;");
                    }
                }
            }
        }

        public string XMLTableHeader()
        {
            StringBuilder ReturnString = new StringBuilder();
            ReturnString.Append("<Table Name=\"").Append(TableName).Append("\"");
            ReturnString.Append(" DataViewName=\"").Append(DataViewName).Append("\">");
            return ReturnString.ToString();
        }

        public string XMLTableFooter()
        {
            return "</Table>";
        }

        public string XMLTableRowHeader()
        {
            return "<TableRow>";
        }

        public string XMLTableRowFooter()
        {
            return "</TableRow>";
        }

        /// <summary>
        /// The view type must derive from baseView and the table must be in LegitimateSaveTable, or
        /// ArgumentException is thrown. The column names come from the first child node only, so
        /// every row is expected to share that layout.
        /// </summary>
        public void InitialiseSave(XmlNode TableNode)
        {
            DataViewName = TableNode.Attributes["DataViewName"].InnerXml;
            Type DataViewType = Type.GetType(DataViewName);
            if (DataViewType == null || !typeof(baseView).IsAssignableFrom(DataViewType)) { throw new ArgumentException("The Data View " + DataViewName + " is not a valid data view"); }
            TableName = TableNode.Attributes["Name"].InnerXml;
            if (!LegitimateSaveTable.Contains(TableName)) { throw new ArgumentException("The Table " + TableName + " is not a valid table"); }

            // WHERE 1=0 returns no rows but gives the table's schema, so every record saved later
            // finds no match and is inserted. For row columns DashboardSectionName and SortOrder,
            // the query becomes SELECT [DashboardSectionName],[SortOrder],CreatedBy,CreatedDate
            // FROM DashboardSection WHERE 1=0.
            SQLQuery = "SELECT {0} FROM " + TableName + " WHERE 1=0";
            string Columns = string.Empty;
            foreach (XmlNode Node in TableNode.ChildNodes[0].ChildNodes)
            {
                Columns += QuoteColumnName(Node.Attributes["Name"].InnerXml);
                Columns += ",";
            }
            Columns += "CreatedBy,CreatedDate";
            SQLQuery = string.Format(SQLQuery, Columns);
        }

        /// <summary>
        /// Wraps the name in brackets and doubles any ], so a]b becomes [a]]b].
        /// </summary>
        private static string QuoteColumnName(string ColumnName)
        {
            return "[" + ColumnName.Replace("]", "]]") + "]";
        }

        /// <summary>
        /// Columns is cleared so each TableRow node starts fresh. The Data and ForeignKeyData
        /// values have the four replacements made in LoadColumn reversed.
        /// </summary>
        public void SaveColumn(XmlNode TableRowNode)
        {
            //Create the Xml Columns
            Columns.Clear();
            foreach (XmlNode Node in TableRowNode.ChildNodes)
            {
                XMLColumn item = new XMLColumn();
                item.ColumnName = Node.Attributes["Name"].InnerXml;
                if (Node.Attributes["Data"] != null) { item.ColumnData = Node.Attributes["Data"].InnerXml.Replace("&amp;", "&").Replace("&lt;", "<").Replace("&gt;", ">").Replace("&quot;", "\""); }
                if (Node.Attributes["ForeignKeyColumn"] != null) { item.ForeignKeyColumn = Node.Attributes["ForeignKeyColumn"].InnerXml; }
                if (Node.Attributes["ForeignKeyData"] != null) { item.ForeignKeyData = Node.Attributes["ForeignKeyData"].InnerXml.Replace("&amp;", "&").Replace("&lt;", "<").Replace("&gt;", ">").Replace("&quot;", "\""); }
                if (Node.Attributes["ForeignKeyTable"] != null) { item.ForeignKeyTable = Node.Attributes["ForeignKeyTable"].InnerXml; }
                if (Node.Attributes["IsPrimaryKey"] != null) { item.IsPrimaryKey = Convert.ToBoolean(Node.Attributes["IsPrimaryKey"].InnerXml); }
                if (Node.Attributes["UseForeignKey"] != null) { item.UseForeignKey = Convert.ToBoolean(Node.Attributes["UseForeignKey"].InnerXml); }
                if (Node.Attributes["UseRecordID"] != null) { item.UseRecordID = Convert.ToBoolean(Node.Attributes["UseRecordID"].InnerXml); }
                Columns.Add(item);
            }

            //Convert the columns to a Data View
            baseView record = (baseView)Activator.CreateInstance(Type.GetType(DataViewName));
            foreach (XMLColumn Column in Columns)
            {
                // Primary-key columns are skipped, so the key property keeps its default and
                // UpdateTable treats the record as new.
                if (!Column.IsPrimaryKey)
                {
                    if (Column.UseRecordID)
                    {
                        record.GetType().GetProperty(Column.ColumnName).SetValue(record, Convert.ToInt32(URLHelper.RecordID()));
                    }
                    else if (Column.UseForeignKey)
                    {
                        DataHelper DataHelper = new DataHelper();
                        // Both column names and the table must be on the allow-lists before the
                        // names are placed in the query. The property gets the highest ColumnName
                        // whose ForeignKeyColumn equals the ForeignKeyData, converted to int.
                        if (!LegitimateSaveTable.Contains(Column.ForeignKeyTable)) { throw new ArgumentException("The Table " + Column.ForeignKeyTable + " is not a valid table"); }
                        if (!LegitimateSaveColumn.Contains(Column.ColumnName)) { throw new ArgumentException("The Column " + Column.ColumnName + " is not a valid column"); }
                        if (!LegitimateSaveColumn.Contains(Column.ForeignKeyColumn)) { throw new ArgumentException("The Column " + Column.ForeignKeyColumn + " is not a valid column"); }
                        DataHelper.SQLQuery = "SELECT MAX(" + Column.ColumnName + ") FROM " + Column.ForeignKeyTable + " WHERE " + Column.ForeignKeyColumn + " = @ForeignKeyData";
                        DataHelper.AddParameter("ForeignKeyData", Column.ForeignKeyData, SqlDbType.VarChar);
                        record.GetType().GetProperty(Column.ColumnName).SetValue(record, Convert.ToInt32(DataHelper.ExecuteScalar()));
                    }
                    else if(record.GetType().GetProperty(Column.ColumnName).PropertyType == typeof(string))
                    {
                        record.GetType().GetProperty(Column.ColumnName).SetValue(record, Column.ColumnData);
                    }
                    else if (record.GetType().GetProperty(Column.ColumnName).PropertyType == typeof(int) || record.GetType().GetProperty(Column.ColumnName).PropertyType == typeof(int?))
                    {
                        if (!string.IsNullOrEmpty(Column.ColumnData))
                        {
                            record.GetType().GetProperty(Column.ColumnName).SetValue(record, int.Parse(Column.ColumnData));
                        }
                        else
                        {
                            record.GetType().GetProperty(Column.ColumnName).SetValue(record, null);
                        }
                    }
                    else if (record.GetType().GetProperty(Column.ColumnName).PropertyType == typeof(DateTime) || record.GetType().GetProperty(Column.ColumnName).PropertyType == typeof(DateTime?))
                    {
                        if (!string.IsNullOrEmpty(Column.ColumnData))
                        {
                            record.GetType().GetProperty(Column.ColumnName).SetValue(record, DateTime.Parse(Column.ColumnData));
                        }
                        else
                        {
                            record.GetType().GetProperty(Column.ColumnName).SetValue(record, null);
                        }
                    }
                    else if (record.GetType().GetProperty(Column.ColumnName).PropertyType == typeof(bool))
                    {
                        record.GetType().GetProperty(Column.ColumnName).SetValue(record, bool.Parse(Column.ColumnData));
                    }

                    
                }
            }
            // Records pile up in DataList across SaveColumn calls until SaveDataList writes them
            // all.
            DataList.Add(record);
        }

        public void SaveDataList()
        {
            DataHelper DataHelper = new DataHelper();
            DataHelper.SQLQuery = SQLQuery;
            // The key passed is the table name plus ID, for example DashboardSectionID, and it
            // must be one of the selected columns because UpdateTable reads it from the loaded
            // schema.
            DataHelper.UpdateTable(DataList, TableName + "ID");
        }

    }
}
