/*
 * Builds a SQL script that re-inserts a chosen set of rows together with their child rows, then
 * sends it to the browser as Script.sql. Callers set ScriptType, call Initialise to register the
 * tables, parent links and row filters for that type, and then call CreateSQLFile. CreateSQLFile
 * runs GenerateDataTables to load each table and prepare its INSERT template, writes one INSERT
 * per row of the first table, and TableInsert walks down through the child rows recursively.
 * Parent ids in the script travel through @LevelNID variables set from @@Identity, so child rows
 * point at the newly inserted parents rather than at the source ids. The shared StringBuilder sb
 * accumulates the whole script across these calls.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Data;

namespace SELDEVEX
{
    /// <summary>
    /// Class library to help script out tables
    /// </summary>
    public class ScriptTableHelper
    {
        /// <summary>
        /// Registered tables in order; the first one added must be the root, because CreateSQLFile
        /// starts from DataTables[0].
        /// </summary>
        private List<ScriptTable> ScriptTables { get; set; }
        /// <summary>
        /// Loaded tables in the same order as ScriptTables, each named after its source table so
        /// the lookups by name can find it.
        /// </summary>
        private List<DataTable> DataTables { get; set; }
        public String ScriptType { get; set; }
        /// <summary>
        /// Shared output buffer that is never cleared, so calling CreateSQLFile twice on one
        /// instance appends a second script.
        /// </summary>
        public StringBuilder sb { get; set; }

        /// <summary>
        /// Constructor
        /// </summary>
        public ScriptTableHelper()
        {
            ScriptTables = new List<ScriptTable>();
            DataTables = new List<DataTable>();
            sb = new StringBuilder();
        }
        
        /// <summary>
        /// Initialise Tables
        /// </summary>
        public void Initialise()
        {
            // Each type registers exactly one table with no ParentTable, always first, followed by
            // children whose Filter limits them to rows under the same parent filter; an
            // unrecognised ScriptType registers nothing, and CreateSQLFile then throws on
            // DataTables[0].
            if (this.ScriptType == "Dashboard")
            {
                ScriptTables.Add(new ScriptTable { Table = "PageMenu", Filter = "1=1" });
                // ColumnLink names the child column holding the parent's identity value;
                // TableInsert matches rows on it and writes it as the parent's level variable.
                ScriptTables.Add(new ScriptTable { Table = "Dashboard", ParentTable = "PageMenu", ColumnLink = "PageMenuID", Filter = "PageMenuID IN (SELECT PageMenuID FROM PageMenu)" });
                ScriptTables.Add(new ScriptTable { Table = "DashboardFilter", ParentTable = "Dashboard", ColumnLink = "DashboardID", Filter = "DashboardID IN (SELECT DashboardID FROM Dashboard WHERE PageMenuID IN (SELECT PageMenuID FROM PageMenu))" });
                ScriptTables.Add(new ScriptTable { Table = "DashboardSection", ParentTable = "Dashboard", ColumnLink = "DashboardID", Filter = "DashboardID IN (SELECT DashboardID FROM Dashboard WHERE PageMenuID IN (SELECT PageMenuID FROM PageMenu))" });
                ScriptTables.Add(new ScriptTable { Table = "DashboardSectionColumn", ParentTable = "DashboardSection", ColumnLink = "DashboardSectionID", Filter = "DashboardSectionID IN (SELECT DashboardSectionID FROM DashboardSection WHERE DashboardID IN(SELECT DashboardID FROM Dashboard WHERE PageMenuID IN(SELECT PageMenuID FROM PageMenu)))" });
            }
            else if (this.ScriptType == "DashboardSectionType")
            {
                ScriptTables.Add(new ScriptTable { Table = "DashboardSectionType", Filter = "1=1" });
            }
            else if (this.ScriptType == "Template")
            {
                ScriptTables.Add(new ScriptTable { Table = "Template", Filter = "TemplateTypeID = 4 AND AcademicYearID = 8 AND TemplateName IN ('Graded','Learning Walk')" });
                ScriptTables.Add(new ScriptTable { Table = "TemplateValue", ParentTable = "Template", ColumnLink = "TemplateID", Filter = "TemplateID IN (SELECT TemplateID FROM Template WHERE TemplateTypeID = 4 AND AcademicYearID = 8 AND TemplateName IN ('Graded','Learning Walk'))" });
                ScriptTables.Add(new ScriptTable { Table = "TemplateValueGuideText", ParentTable = "TemplateValue", ColumnLink = "TemplateValueID", Filter = "TemplateValueID IN (SELECT TemplateValueID FROM TemplateValue WHERE TemplateID IN (SELECT TemplateID FROM Template WHERE TemplateTypeID = 4 AND AcademicYearID = 8 AND TemplateName IN ('Graded','Learning Walk')))" });
            }
            else if (this.ScriptType == "ObservationEvidence")
            {
                ScriptTables.Add(new ScriptTable { Table = "ObservationEvidence", Filter = "AcademicYearID = 8 AND ObservationEvidenceName = 'Main Evidence List'" });
                // OrderBy is appended to this table's SELECT, so these child rows are scripted in
                // ParentItemID order.
                ScriptTables.Add(new ScriptTable { Table = "ObservationEvidenceItem", ParentTable = "ObservationEvidence", ColumnLink = "ObservationEvidenceID", Filter = "ObservationEvidenceID IN (SELECT ObservationEvidenceID FROM ObservationEvidence WHERE AcademicYearID = 8 AND ObservationEvidenceName = 'Main Evidence List')", OrderBy = "ParentItemID ASC" });
            }
            else if (this.ScriptType == "TemplateList")
            {
                ScriptTables.Add(new ScriptTable { Table = "TemplateList", Filter = "AcademicYearID = 8 AND TemplateListName IN ('Lesson Type','Yes/No','Age Band')" });
                ScriptTables.Add(new ScriptTable { Table = "TemplateListValue", ParentTable = "TemplateList", ColumnLink = "TemplateListID", Filter = "TemplateListID IN (SELECT TemplateListID FROM TemplateList WHERE AcademicYearID = 8 AND TemplateListName IN ('Lesson Type','Yes/No','Age Band'))" });
            }
            
            // This stands outside the chain above, but no branch there matches "MessageCreator",
            // so only one set of tables is registered per type.
            if (this.ScriptType == "MessageCreator")
            {
                ScriptTables.Add(new ScriptTable { Table = "MessageCreator", Filter = "1=1" });
            }

            
        }

        /// <summary>
        /// Create SQL File
        /// </summary>
        /// <returns></returns>
        public String CreateSQLFile()
        {
            // Four level variables cover the deepest chain registered in Initialise, PageMenu down
            // to DashboardSectionColumn; a deeper chain needs another DECLARE.
            sb.Append("DECLARE @Level1ID AS INT").AppendLine(); //Level ID is used as a container for the parent insert ID
            sb.Append("DECLARE @Level2ID AS INT").AppendLine();
            sb.Append("DECLARE @Level3ID AS INT").AppendLine();
            sb.Append("DECLARE @Level4ID AS INT").AppendLine();
 
            // Fills DataTables and each ScriptTable's InsertScript, both of which the loop below
            // reads.
            GenerateDataTables();

            // Only root rows are scripted here; every child row is reached through TableInsert
            // from its parent.
            foreach (DataRow row in DataTables[0].Rows) //Just loop for top level table
            {
                String InsertValues = string.Empty; //Generate insert data
                int IdentityValue = 0; //If the table has an Identity value
                bool HasIdentityColumn = false;
                foreach (DataColumn column in DataTables[0].Columns)
                {
                    // The source identity value is kept only to find this row's children in the
                    // loaded child tables.
                    if (column.AutoIncrement) //Identity value
                    {
                        IdentityValue = (int)row[column.ColumnName];
                        HasIdentityColumn = true;
                    }

                    // Identity and LastModified columns are left out of the values exactly as
                    // GenerateDataTables leaves them out of the column list, so values and columns
                    // line up by position.
                    if (!column.AutoIncrement && column.ColumnName != "LastModifiedBy" && column.ColumnName != "LastModifiedDate") //Skip identity columns
                    {
                        if (column.ColumnName == "CreatedBy") //Default created by
                        {
                            // CreatedBy is always replaced by a fixed literal and CreatedDate by
                            // today's date as yyyyMMdd, whatever the source row holds.
                            InsertValues += "'QuavaRo'" + ",";
                        }
                        else if (column.ColumnName == "CreatedDate")
                        {
                            InsertValues += "'" + DateTime.Now.ToString("yyyyMMdd") + "'" + ",";
                        }
                        else if (row[column.ColumnName] == DBNull.Value)
                        {
                            InsertValues += "NULL" + ",";
                        }
                        else if (column.DataType.Name == "Boolean")
                        {
                            // Booleans are written as 1 or 0.
                            InsertValues += (row[column.ColumnName].ToString() == "True" ? "1" : "0") + ",";
                        }
                        else
                        {
                            // Other values are quoted with single quotes doubled, so it's becomes
                            // 'it''s'.
                            InsertValues += "'" + row[column.ColumnName].ToString().Replace("'","''") + "'" + ",";
                        }
                    }
                }

                // Every value ends with a comma, so trimming removes the final one: 'a',NULL,
                // becomes 'a',NULL.
                InsertValues = InsertValues.Trim(',');
                // The template from GenerateDataTables is found by table name, and the values fill
                // its {0} placeholder.
                String InsertScript = ScriptTables.Where(a => a.Table == row.Table.TableName).FirstOrDefault().InsertScript; //Generate insert script and set value
                sb.Append(String.Format(InsertScript, InsertValues));
                sb.AppendLine();

                if (HasIdentityColumn)
                {
                    // @@Identity captures the id just generated by the INSERT in the target
                    // database; this row's children use it through @Level1ID.
                    sb.Append("SET @Level1ID = @@Identity");
                    sb.AppendLine();
                }

                // Children are scripted straight after their parent, depth first, so each
                // @LevelNID still holds this parent's new id when their INSERTs run.
                TableInsert(row, IdentityValue, 2); //Next level
            }

            // The UTF-8 byte order mark is prepended; DownloadFile clears the response, writes the
            // bytes as an attachment and ends the response.
            CodeLibrary.DownloadFile(System.Text.Encoding.UTF8.GetPreamble().Concat(System.Text.Encoding.UTF8.GetBytes(sb.ToString())).ToArray(), "Script.sql");

            return sb.ToString();
        }

        /// <summary>
        /// Generate data tables
        /// </summary>
        public void GenerateDataTables()
        {
            // Tables are loaded in registration order, so DataTables lines up with ScriptTables.
            foreach (ScriptTable scriptTable in ScriptTables)
            {
                //Initialise
                bool HasIdentityColumn = false; //Identify first column is identity - assume always first column identity
                // Table names and filters come from the fixed strings set in Initialise and are
                // concatenated into the query.
                DataHelper dataHelper = new DataHelper() { SQLQuery = "SELECT * FROM " + scriptTable.Table + " WHERE " + scriptTable.Filter };
                if (!String.IsNullOrEmpty(scriptTable.OrderBy)) //Order by instruction
                {
                    dataHelper.SQLQuery += " ORDER BY " + scriptTable.OrderBy;
                }
                DataTable dataTable = dataHelper.CreateDataTable();
                // Naming the DataTable after its source table lets each row report it through
                // row.Table.TableName, which every lookup by name relies on.
                dataTable.TableName = scriptTable.Table;

                //Generate insert data
                scriptTable.InsertScript = "INSERT INTO " + scriptTable.Table + "(";
                String IdentityColumn = string.Empty; //Column that is identity
                foreach (DataColumn column in dataTable.Columns) 
                {
                    // Identity is taken from AutoIncrement on the loaded columns; if several were
                    // marked, the last one would become the OUTPUT column.
                    if (column.AutoIncrement) //Identity value
                    {
                        IdentityColumn = column.ColumnName;
                        HasIdentityColumn = true;
                    }

                    if (!column.AutoIncrement && column.ColumnName != "LastModifiedBy" && column.ColumnName != "LastModifiedDate") //Skip identity columns
                    {   
                        scriptTable.InsertScript += column.ColumnName; //Column names
                        scriptTable.InsertScript += ",";
                    }                    
                }
                // Removes the comma after the last column name.
                scriptTable.InsertScript = scriptTable.InsertScript.TrimEnd(',');
                scriptTable.InsertScript += ")" + "\n";

                if (HasIdentityColumn)
                {
                    scriptTable.InsertScript += "OUTPUT INSERTED." + IdentityColumn + "\n";
                }

                // For a table T with identity Id and columns A and B the template reads INSERT
                // INTO T(A,B), then OUTPUT INSERTED.Id, then VALUES({0}), each on its own line.
                scriptTable.InsertScript += "VALUES" + "(" + "{0}" + ")";

                DataTables.Add(dataTable); //Add to data table collection
            }
        }

        /// <summary>
        /// Insert Table Values
        /// </summary>
        /// <param name="rowParent"></param>
        /// <param name="IdentityValueParent"></param>
        /// <param name="LevelNumber"></param>
        public void TableInsert(DataRow rowParent, int IdentityValueParent, int LevelNumber){

            //Get all tables from that are children of this one
            foreach (ScriptTable ScriptTable in ScriptTables.Where(a => a.ParentTable == rowParent.Table.TableName))
            {
                // Each registered table has a loaded DataTable, since GenerateDataTables loads all
                // of them.
                DataTable dataTable = DataTables.Where(a => a.TableName == ScriptTable.Table).FirstOrDefault();

                // Selects child rows whose link column equals the parent's source id, e.g.
                // DashboardID = 5; a parent without an identity column passes 0.
                DataRow[] rows = dataTable.Select(ScriptTable.ColumnLink + " = " + IdentityValueParent);

                foreach (DataRow row in rows)
                {
                    int IdentityValue = 0;

                    String InsertValues = string.Empty; //Generate insert data
                    foreach (DataColumn column in dataTable.Columns)
                    {
                        if (column.AutoIncrement) //Identity value
                        {
                            // This row's own source id, used to find its children at the next
                            // level; it stays 0 when the table has no identity column.
                            IdentityValue = (int)row[column.ColumnName];
                        }

                        if (!column.AutoIncrement && column.ColumnName != "LastModifiedBy" && column.ColumnName != "LastModifiedDate") //Skip identity columns
                        {

                            if (column.ColumnName == ScriptTable.ColumnLink) //The parent identity column
                            {
                                // The link column is written as the parent level's variable, so at
                                // level 2 it becomes @Level1ID and the row points at the newly
                                // inserted parent.
                                InsertValues += "@Level" + (LevelNumber - 1) + "ID" + ",";
                            }
                            else if (column.ColumnName == "CreatedBy") //Default created by
                            {
                                InsertValues += "'QuavaRo'" + ",";
                            }
                            else if (column.ColumnName == "CreatedDate")
                            {
                                InsertValues += "'" + DateTime.Now.ToString("yyyyMMdd") + "'" + ",";
                            }
                            else if (row[column.ColumnName] == DBNull.Value)
                            {
                                InsertValues += "NULL" + ",";
                            }
                            else if (column.DataType.Name == "Boolean")
                            {
                                InsertValues += (row[column.ColumnName].ToString() == "True" ? "1" : "0") + ",";
                            }
                            else
                            {
                                InsertValues += "'" + row[column.ColumnName].ToString().Replace("'", "''") + "'" + ",";
                            }
                        }
                    }

                    // Removes the trailing comma, as at the root level.
                    InsertValues = InsertValues.Trim(',');
                    String InsertScript = ScriptTables.Where(a => a.Table == row.Table.TableName).FirstOrDefault().InsertScript; //Generate insert script and set value
                    sb.Append(String.Format(InsertScript, InsertValues));
                    sb.AppendLine();
                    // Unlike the root level, the level variable is set here even when the table
                    // has no identity column.
                    sb.Append("SET @Level" + LevelNumber + "ID = @@Identity");
                    sb.AppendLine();

                    // Each call goes one level deeper and stops once no registered table names
                    // this row's table as its parent.
                    TableInsert(row, IdentityValue, LevelNumber + 1); //Next level
                }
            }
        }
        
    }
}
