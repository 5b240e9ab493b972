/*
 * Runs one queued import end to end. The constructor loads the enabled import for the event's
 * foreign key, derives the staging table and stored procedure names from its type code, and writes
 * an ImportHistory row marked Importing. PreProcess tests the source connection, checks the
 * academic year, loads the source rows, checks column count and names against the staging table,
 * copies the rows into it and runs the validation procedure, stopping at the first step that
 * returns false. Each failing step sets ErrorMessage and the task status to Failed. Process moves
 * the staged data into live tables and runs type-specific follow-up, and PostProcess writes the
 * end time, message and final status back to the same ImportHistory row.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Diagnostics;
using System.IO;
using System.Net;
using System.Text;
using System.Web;
using System.Text.RegularExpressions;

namespace SELDEVEX.ProcessAgent
{
    /// <summary>
    /// All state lives in the properties below. They are filled by the constructor and PreProcess,
    /// and read by the later steps, so one instance handles exactly one import event.
    /// </summary>
    class ImportQueueProcessor : BaseQueueEventProcessor
    {
        /// <summary>
        /// The history row for this run. Its ImportHistoryID is what per-row error records, the
        /// validation procedure, the error count and the final update in UpdateImportHistory all
        /// refer to.
        /// </summary>
        private ImportHistory ImportHistory { get; set; }

        /// <summary>
        /// The vImport record for this event. It supplies the source server settings, the
        /// datasource choice, the academic year flags and the import type code.
        /// </summary>
        private vImportView CurrentlyProcessedImport { get; set; }
        /// <summary>
        /// Built by BuildSQLConnectionString and used for every query against the source server.
        /// Queries against the staging and history tables do not set it.
        /// </summary>
        private string SourceSQLConnectionString { get; set; }
        private DataTable SourceDataTable { get; set; }
        /// <summary>
        /// Derived from the type code. For example, type code "Staff" gives the table
        /// ImportDataStaff, the procedure spImportDataStaff and the validation procedure
        /// spImportDataStaffValidation.
        /// </summary>
        private string ImportTemporaryDataTableName { get; set; }
        private string ImportProcessStoredProcedureName { get; set; }
        private string ImportValidationStoredProcedureName { get; set; }

        /// <summary>
        /// These values are stored in ImportHistory.ImportHistoryStatusID. They are numbered
        /// differently from ProcessAgentTaskHistoryStatusID, where Failed is 1, so
        /// UpdateImportHistory maps one to the other rather than casting.
        /// </summary>
        private enum ImportHistoryStatusID
        {
            Importing = 1,
            Successful = 2,
            Failed = 3,
        }
        /// <summary>
        /// The names match SQL Server's sys.objects type codes: U is a user table, V a view and P a
        /// stored procedure. LoadImportSourceDataCustom parses the looked-up type into this enum,
        /// so any other object type makes Enum.Parse throw.
        /// </summary>
        private enum SQLObjectType
        {
            U,
            V,
            P,
        }

        public ImportQueueProcessor(EventLog EventLog, ProcessAgentTaskEventView CurrentlyProcessedEvent)
            : base(EventLog, CurrentlyProcessedEvent)
        {
            // Runs before any processing step, so the history row and the derived names exist
            // before PreProcess reads them.
            InitialiseImportVariables();
        }

        private void InitialiseImportVariables()
        {

            DataHelperProcessAgent dataHelper = new DataHelperProcessAgent();
            // Only an enabled import is loaded. The event's EventForeignKeyID is taken to be an
            // ImportID.
            dataHelper.SQLQuery = "SELECT * FROM vImport WHERE ImportID = @ImportID AND [Enabled] = 1";
            dataHelper.AddParameter("ImportID", CurrentlyProcessedEvent.EventForeignKeyID, System.Data.SqlDbType.Int);
            this.CurrentlyProcessedImport = dataHelper.CreateRecord<vImportView>();
            this.ImportTemporaryDataTableName = "ImportData" + CurrentlyProcessedImport.ImportTypeCode;
            this.ImportValidationStoredProcedureName = "sp" + ImportTemporaryDataTableName + "Validation";
            this.ImportProcessStoredProcedureName = "sp" + ImportTemporaryDataTableName;

            // The same helper is reused for the history insert. The next line replaces the
            // parameter list, so the ImportID parameter added above is not sent with this query.
            dataHelper.SQLQuery = "SELECT ImportHistoryID, ImportID, ImportStartTime, ImportHistoryStatusID, ErrorMessage FROM ImportHistory";
            dataHelper.QueryParameters = new List<QueryParameter>();
            this.ImportHistory = new ImportHistory();
            this.ImportHistory.ImportID = CurrentlyProcessedImport.ImportID;
            this.ImportHistory.ImportStartTime = DateTime.Now;
            this.ImportHistory.ImportHistoryStatusID = (int)ImportHistoryStatusID.Importing;
            // ImportHistoryID is left unset on the new object. UpdateImportHistory later writes to
            // the row with this object's ImportHistoryID.
            dataHelper.UpdateTable(ImportHistory, "ImportHistoryID");

            // The status starts as Successful and is only switched to Failed by later steps.
            // CheckFieldNamesMatch depends on this starting value because it decides its own
            // result by reading the status after its loop.
            CurrentlyProcessedTaskStatusID = ProcessAgentHelper.ProcessAgentTaskHistoryStatusID.Successful;
        }

        /// <summary>
        /// The order matters. Loading needs the connection string built during the connection test,
        /// the column checks need SourceDataTable, and the validation procedure reads the staging
        /// table filled just before it. The outcome is carried in ErrorMessage and
        /// CurrentlyProcessedTaskStatusID, not in a return value.
        /// </summary>
        public override void PreProcess()
        {
            if (!this.ValidConnection())
                return;

            if (!this.CheckAcademicYear())
                return;

            if (!this.LoadImportSourceData())
                return;

            if (!this.CheckNumberOfFields())
                return;

            if (!this.CheckFieldNamesMatch())
                return;

            if (!this.ImportIntoTemporaryTable())
                return;

            this.AdditionalValidationChecks();
        }

        private bool ValidConnection()
        {
            BuildSQLConnectionString();
            DataHelperProcessAgent dataHelper = new DataHelperProcessAgent();
            // The connection string is built with a 10000 second timeout for the data loads. For
            // the test alone that exact text is swapped for 30, so an unreachable server fails
            // within 30 seconds. The replacement only matches the text exactly as
            // BuildSQLConnectionString writes it.
            dataHelper.SQLConnectionString = this.SourceSQLConnectionString.Replace("Connection TimeOut=10000", "Connection TimeOut=30");
            string outputMessage = dataHelper.ValidateConnection();
            // The helper reports success as the string "true". Any other text is treated as the
            // failure reason and appended to the message.
            var ValidConnection = outputMessage == "true";
            if (!ValidConnection)
            {
                // The password value, up to the next semicolon and in any letter case, is replaced
                // with asterisks before the connection string goes into the error message.
                string maskedConnectionString = Regex.Replace(SourceSQLConnectionString, "password=[^;]*", "password=*****", RegexOptions.IgnoreCase);
                ErrorMessage = "Unable to connection to the database with the supplied datasource parameters: " + maskedConnectionString + "," + outputMessage;
                CurrentlyProcessedTaskStatusID = ProcessAgentHelper.ProcessAgentTaskHistoryStatusID.Failed;
            }
            return ValidConnection;
        }

        /// <summary>
        /// Passes at once for imports that do not depend on an academic year. Otherwise it needs a
        /// year ID, either from the current-year lookup or from the import's own AcademicYearID,
        /// which is the case that can be null.
        /// </summary>
        private bool CheckAcademicYear()
        {
            if (!this.CurrentlyProcessedImport.AcademicYearDependent)
                return true;
            if (this.GetImportAcademicYearID() != null)
                return true;
            else
            {
                ErrorMessage = "The import requires an academic year to be supplied when 'Use Current Academic Year' is false.";
                CurrentlyProcessedTaskStatusID = ProcessAgentHelper.ProcessAgentTaskHistoryStatusID.Failed;
                return false;
            }
        }

        /// <summary>
        /// The result has the form server=X;Database=Y;Connection TimeOut=10000, followed by either
        /// Integrated Security=True or User ID=U and, only when a stored password exists, password=
        /// with the decrypted value.
        /// </summary>
        private void BuildSQLConnectionString()
        {
            StringBuilder sb = new StringBuilder();
            sb.Append("server=");
            sb.Append(CurrentlyProcessedImport.Server);
            sb.Append(";Database=");
            sb.Append(CurrentlyProcessedImport.DatabaseName);
            sb.Append(";Connection TimeOut=10000");
            if (!CurrentlyProcessedImport.WindowsAuthentication)
            {
                sb.Append(";User ID=");
                sb.Append(CurrentlyProcessedImport.Username);
                if (CurrentlyProcessedImport.Password != null)
                {
                    sb.Append(";password=");
                    sb.Append(Security.DecrytPassword(CurrentlyProcessedImport.Password));
                }
            }
            else
            {
                sb.Append(";Integrated Security=True");
            }
            SourceSQLConnectionString = sb.ToString();
        }

        /// <summary>
        /// A null datasource type means the source is a named table, view or procedure on the
        /// source server. Any other value selects a query file for that datasource type.
        /// </summary>
        private bool LoadImportSourceData()
        {
            if(this.CurrentlyProcessedImport.ImportDatasourceTypeID == null)
                return LoadImportSourceDataCustom();
            else
                return LoadImportSourceDataDefault();
        }

        private bool LoadImportSourceDataCustom()
        {

            try
            {
                DataHelperProcessAgent dataHelper = new DataHelperProcessAgent();
                dataHelper.SQLConnectionString = SourceSQLConnectionString;
                // The name is matched as schema.object. For example, "dbo.StaffSource" can match,
                // but "StaffSource" without a schema never does and is reported as inaccessible.
                dataHelper.SQLQuery = "select O.[type] from sys.objects O inner join sys.schemas S ON O.schema_id = S.schema_id WHERE S.name + '.' + O.name = @ImportDatasourceObjectName";
                dataHelper.AddParameter("ImportDatasourceObjectName", CurrentlyProcessedImport.ImportDatasourceObjectName, System.Data.SqlDbType.VarChar);
                // An empty result means the object does not exist or is not visible to the source
                // login.
                if (string.IsNullOrEmpty(dataHelper.ExecuteScalar()))
                {
                    ErrorMessage = "Unable to Load Data from Datasource Object " + this.CurrentlyProcessedImport.ImportDatasourceObjectName + "." + Environment.NewLine;
                    ErrorMessage += "The object cannot be accessed.";
                    CurrentlyProcessedTaskStatusID = ProcessAgentHelper.ProcessAgentTaskHistoryStatusID.Failed;
                    return false;
                }
                // The lookup query is run a second time to get the type for parsing. A function or
                // other unlisted type throws here and is reported by the catch below.
                ImportQueueProcessor.SQLObjectType objectType = (ImportQueueProcessor.SQLObjectType)Enum.Parse(typeof(ImportQueueProcessor.SQLObjectType), dataHelper.ExecuteScalar());
                if (objectType == ImportQueueProcessor.SQLObjectType.U || objectType == ImportQueueProcessor.SQLObjectType.V)
                {
                    // Tables and views are read whole. A procedure is executed with no arguments,
                    // and the name checked above is placed directly into the statement.
                    dataHelper.SQLQuery = "SELECT * FROM " + this.CurrentlyProcessedImport.ImportDatasourceObjectName;
                }
                else if (objectType == ImportQueueProcessor.SQLObjectType.P)
                {
                    dataHelper.SQLQuery = "EXEC " + this.CurrentlyProcessedImport.ImportDatasourceObjectName;
                }
                // The name parameter is cleared so it is not sent with the data query.
                dataHelper.QueryParameters = new List<QueryParameter>();
                this.SourceDataTable = dataHelper.CreateDataTable();
                return true;
            }
            catch (Exception ex)
            {
                this.ErrorMessage = "Unable to Load Data from Datasource Object " + this.CurrentlyProcessedImport.ImportDatasourceObjectName;
                this.ErrorMessage = this.ErrorMessage + Environment.NewLine + ex.Message + ex.StackTrace;
                this.CurrentlyProcessedTaskStatusID = ProcessAgentHelper.ProcessAgentTaskHistoryStatusID.Failed;
                return false;
            }
        }

        /// <summary>
        /// Reads the query text from
        /// BaseDirectory\Import\&lt;ImportDatasourceTypeName&gt;\&lt;ImportTypeCode&gt;.txt. A
        /// missing file throws, and the catch reports it as a load failure.
        /// </summary>
        private bool LoadImportSourceDataDefault()
        {
            try
            {

                DataHelperProcessAgent dataHelper = new DataHelperProcessAgent();
                dataHelper.SQLConnectionString = SourceSQLConnectionString;
                dataHelper.SQLQuery = File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Import", CurrentlyProcessedImport.ImportDatasourceTypeName, CurrentlyProcessedImport.ImportTypeCode + ".txt"));

                // The AcademicYearCode parameter is only added for year-dependent imports.
                if (this.CurrentlyProcessedImport.AcademicYearDependent)
                {
                    string ImportAcademicYearCode = string.Empty;
                    // This branch uses ImportDatasourceUseCurrentAcademicYear. The lookup it calls
                    // then chooses between the current year and the configured year using a
                    // different flag, UseCurrentAcademicYear.
                    if (this.CurrentlyProcessedImport.ImportDatasourceUseCurrentAcademicYear)
                    {
                        //The Planning Academic Year
                        ImportAcademicYearCode = this.GetImportAcademicYearCode();
                    }
                    else
                    {
                        //The Source Datasource's Academic Year
                        ImportAcademicYearCode = this.CurrentlyProcessedImport.ImportDatasourceAcademicYearCode;
                    }
                    dataHelper.AddParameter("AcademicYearCode", ImportAcademicYearCode, System.Data.SqlDbType.VarChar);
                }
                SourceDataTable = dataHelper.CreateDataTable();
                return true;
            }
            catch (Exception ex)
            {
                this.ErrorMessage = "Unable to Load Data from " + this.CurrentlyProcessedImport.ImportDatasourceTypeName + Environment.NewLine;
                this.ErrorMessage = this.ErrorMessage + Environment.NewLine + ex.Message + ex.StackTrace;
                this.CurrentlyProcessedTaskStatusID = ProcessAgentHelper.ProcessAgentTaskHistoryStatusID.Failed;
                return false;
            }
        }

        /// <summary>
        /// The staging table carries one extra identity column not present in the source. For
        /// example, ImportDataStaffID plus five data columns gives six columns, so a source with
        /// five columns passes.
        /// </summary>
        private bool CheckNumberOfFields()
        {
            int TemporaryTableNumberOfColumns = SourceDataTable.Columns.Count;
                   
            DataHelperProcessAgent dataHelper = new DataHelperProcessAgent();
            // WHERE 1=0 returns no rows but still returns the column schema.
            dataHelper.SQLQuery = "SELECT * FROM " + ImportTemporaryDataTableName + " WHERE 1=0";
            int ExpectedNumberOfColumns = dataHelper.CreateDataTable().Columns.Count - 1; //-1 to ignore the Primary Key
            if (TemporaryTableNumberOfColumns == ExpectedNumberOfColumns)
            {
                return true;
            }
            else
            {
                ErrorMessage = "The Source Data contains the incorrect number of fields. " + "Expected: " + ExpectedNumberOfColumns + ", " + "Actual: " + TemporaryTableNumberOfColumns;
                CurrentlyProcessedTaskStatusID = ProcessAgentHelper.ProcessAgentTaskHistoryStatusID.Failed;
                return false;
            }
        }

        /// <summary>
        /// Every source column must exist in the staging table. Extra staging columns are not
        /// checked here; the column count check handles that.
        /// </summary>
        private bool CheckFieldNamesMatch()
        {
            DataHelperProcessAgent dataHelper = new DataHelperProcessAgent();
            dataHelper.SQLQuery = "SELECT * FROM " + this.ImportTemporaryDataTableName + " WHERE 1=0";
            DataTable temporaryDataTable = dataHelper.CreateDataTable();
            foreach (DataColumn dataColumn in SourceDataTable.Columns)
            {
                if (!temporaryDataTable.Columns.Contains(dataColumn.ColumnName))
                {
                    // ErrorMessage is used to collect the missing names with a trailing comma
                    // each. Earlier steps only set it when they fail, and a failure ends
                    // PreProcess before this step.
                    ErrorMessage = ErrorMessage + dataColumn.ColumnName + ",";
                    CurrentlyProcessedTaskStatusID = ProcessAgentHelper.ProcessAgentTaskHistoryStatusID.Failed;
                }
            }
            if (CurrentlyProcessedTaskStatusID == ProcessAgentHelper.ProcessAgentTaskHistoryStatusID.Failed)
            {
                // For example, missing Surname and Email give "Incorrect fieldname(s) within the
                // source data:", then a new line, then "Surname,Email".
                ErrorMessage = "Incorrect fieldname(s) within the source data: " + Environment.NewLine + ErrorMessage.TrimEnd(new Char[] { ',' });
                return false;
            }
            else
            {
                return true;
            }
        }

        /// <summary>
        /// The staging table is emptied first so rows left from an earlier run of the same import
        /// type are not validated or imported again.
        /// </summary>
        private void DeleteDataFromTemporaryTable()
        {
            DataHelperProcessAgent dataHelper = new DataHelperProcessAgent();
            dataHelper.SQLQuery = "DELETE FROM " + ImportTemporaryDataTableName;
            dataHelper.RunSQL();
        }

        /// <summary>
        /// Builds one INSERT per source row. The first value is a 1-based record number written
        /// into the &lt;table&gt;ID column. For example, row 3 with columns A and B gives INSERT
        /// INTO ImportDataStaff(ImportDataStaffID,A,B) VALUES(3,'x',NULL).
        /// </summary>
        private bool ImportIntoTemporaryTable()
        {
            bool ValidImport = true;
            DeleteDataFromTemporaryTable();
            string FieldList = string.Empty;
            foreach (DataColumn dataColumn in SourceDataTable.Columns)
            {
                FieldList = FieldList + dataColumn.ColumnName + ",";
            }
            // Drops the trailing comma left by the loop above.
            FieldList = FieldList.Remove(FieldList.Length - 1);
            DataHelperProcessAgent dataHelper = new DataHelperProcessAgent();
            int recordNumber = 1;
            foreach (DataRow dataRow in SourceDataTable.Rows)
            {
                StringBuilder SqlStr = new StringBuilder();
                SqlStr.Append("INSERT INTO " + ImportTemporaryDataTableName + "(" + ImportTemporaryDataTableName + "ID," + FieldList + ") VALUES(");
                SqlStr.Append(recordNumber.ToString() + ",");
                foreach (DataColumn dataColumn in SourceDataTable.Columns)
                {
                    string fieldValue = string.Empty;
                    // DBNull and empty strings both convert to an empty string, so both are
                    // inserted as NULL.
                    if (!string.IsNullOrEmpty(dataRow[dataColumn.ColumnName].ToString()))
                    {
                        fieldValue = dataRow[dataColumn.ColumnName].ToString();
                        // Dates are cut to midnight and written in an unambiguous format, so any
                        // time part is always stored as 00:00:00.
                        if (dataColumn.DataType.Name == "DateTime"){
                            DateTime dt = DateTime.Parse(fieldValue);
                            dt = dt.Date;
                            fieldValue = dt.ToString("yyyy-MM-dd HH:mm:ss");
                        }
                        // Byte arrays become a hex literal such as 0x0AFF, and are appended
                        // without quotes.
                        if (dataColumn.DataType.Name == "Byte[]") {
                            fieldValue = "0x" + BitConverter.ToString((byte[])dataRow[dataColumn.ColumnName]).Replace("-","");
                        }
                        if (dataColumn.DataType.Name != "Byte[]")
                        {
                            SqlStr.Append("'");
                            // Single quotes are doubled inside the literal, so O'Brien is written
                            // as 'O''Brien'.
                            SqlStr.Append(fieldValue.Replace("'", "''"));
                            SqlStr.Append("'");
                        }
                        else
                        {
                            SqlStr.Append(fieldValue);
                        }
                        SqlStr.Append(",");
                    }
                    else
                    {
                        SqlStr.Append("NULL,");
                    }

                }
                // Removes the comma after the last value before the closing bracket.
                SqlStr.Remove(SqlStr.Length - 1, 1);
                SqlStr.Append(")");
                // A failing row is recorded with its record number and the loop carries on, so one
                // run logs every bad row rather than only the first.
                try
                {
                    dataHelper.SQLQuery = SqlStr.ToString();
                    dataHelper.RunSQL();
                }
                catch (Exception ex)
                {
                    AddImportHistoryError(ex.Message, recordNumber, dataRow);
                    ValidImport = false;
                }
                recordNumber += 1;
            }
            if (!ValidImport)
            {
                ErrorMessage = "Error Importing Data from datasource into temporary table";
                CurrentlyProcessedTaskStatusID = ProcessAgentHelper.ProcessAgentTaskHistoryStatusID.Failed;
            }
            return ValidImport;
        }

        /// <summary>
        /// The parameter ErrorMessage shadows the class property, so this method never changes the
        /// task's own message.
        /// </summary>
        private void AddImportHistoryError(string ErrorMessage, int ProblemRecordNumber, DataRow ErrorRow)
        {
            DataHelperProcessAgent dataHelper = new DataHelperProcessAgent();
            dataHelper.SQLQuery = "SELECT * FROM ImportHistoryError WHERE 1=0";
            ImportHistoryError importHistoryError = new ImportHistoryError();
            importHistoryError.ImportHistoryID = this.ImportHistory.ImportHistoryID;
            importHistoryError.ErrorMessage = ErrorMessage;
            importHistoryError.ProblemRecordNumber = ProblemRecordNumber;
            StringBuilder builder = new StringBuilder();
            foreach (var item in ErrorRow.ItemArray)
            {
                builder.Append(item);
                builder.Append(",");
            }
            // The row's values are joined with commas and the final comma is cut off. For example,
            // values Smith, null and 5 give "Smith,,5".
            importHistoryError.ProblemRecordInformation = builder.ToString().Substring(0, builder.ToString().Length - 1);
            dataHelper.UpdateTable(importHistoryError, "ImportHistoryErrorID");
        }

        /// <summary>
        /// The validation procedure is given this run's ImportHistoryID and is expected to record
        /// problems as ImportHistoryError rows. Any such row for this history, counted afterwards,
        /// fails the import with a generic message.
        /// </summary>
        private bool AdditionalValidationChecks()
        {
            try
            {
                DataHelperProcessAgent dataHelper = new DataHelperProcessAgent();
                dataHelper.SQLQuery = "EXEC " + ImportValidationStoredProcedureName + " @ImportHistoryID";
                dataHelper.AddParameter("ImportHistoryID", this.ImportHistory.ImportHistoryID, System.Data.SqlDbType.Int);
                dataHelper.RunSQL();

                dataHelper = new DataHelperProcessAgent();
                dataHelper.SQLQuery = "SELECT COUNT(*) FROM ImportHistoryError WHERE ImportHistoryID = @ImportHistoryID";
                dataHelper.AddParameter("ImportHistoryID", this.ImportHistory.ImportHistoryID, System.Data.SqlDbType.Int);
                // Rows from ImportIntoTemporaryTable cannot be counted here, because a failed
                // insert returns false and ends PreProcess first. Only errors written by the
                // validation procedure decide this check.
                if (int.Parse(dataHelper.ExecuteScalar()) > 0)
                {
                    this.ErrorMessage = "Validation Check Error";
                    this.CurrentlyProcessedTaskStatusID = ProcessAgentHelper.ProcessAgentTaskHistoryStatusID.Failed;
                    return false;
                }
                return true;
            }
            catch (Exception ex)
            {
                this.ErrorMessage = "Validation Check Error: " + ex.Message;
                this.CurrentlyProcessedTaskStatusID = ProcessAgentHelper.ProcessAgentTaskHistoryStatusID.Failed;
                return false;
            }
        }

        /// <summary>
        /// Returns the current planning year when UseCurrentAcademicYear is set, otherwise the
        /// import's configured AcademicYearID, which may be null.
        /// </summary>
        private int? GetImportAcademicYearID()
        {
            int? AcademicYearID;
            if (this.CurrentlyProcessedImport.UseCurrentAcademicYear)
            {
                //Get the Planning System Academic Year
                AcademicYearID = GetCurrentAcademicYearID();
            }
            else
            {
                AcademicYearID = this.CurrentlyProcessedImport.AcademicYearID;
            }
            return AcademicYearID;
        }

        private string GetImportAcademicYearCode()
        {
            DataHelperProcessAgent dataHelper = new DataHelperProcessAgent();
            dataHelper.SQLQuery = "SELECT AcademicYearCode FROM AcademicYear WHERE AcademicYearID = @AcademicYearID";
            // The nullable int ID is sent as a VarChar parameter.
            dataHelper.AddParameter("AcademicYearID", this.GetImportAcademicYearID(), System.Data.SqlDbType.VarChar);
            return dataHelper.ExecuteScalar();
        }

        /// <summary>
        /// Maps the year code from CodeLibrary to its AcademicYear ID. int.Parse throws unless the
        /// lookup returns a numeric string, and CheckAcademicYear does not catch that.
        /// </summary>
        public static int GetCurrentAcademicYearID()
        {
            DataHelperProcessAgent dataHelper = new DataHelperProcessAgent();
            dataHelper.SQLQuery = "SELECT AcademicYearID FROM AcademicYear WHERE AcademicYearCode = @AcademicYearCode";

            dataHelper.AddParameter("AcademicYearCode", CodeLibrary.GetCurrentAcademicYearCode(), System.Data.SqlDbType.VarChar);
            return int.Parse(dataHelper.ExecuteScalar());
        }

        /// <summary>
        /// The follow-up step only runs after the live insert succeeds. Both report through the
        /// task status rather than their return values.
        /// </summary>
        protected override void Process()
        {
            if (!this.InsertIntoLiveTables())
                return;
            this.CustomProcess();
        }

        private bool InsertIntoLiveTables()
        {
            try
            {
                DataHelperProcessAgent dataHelper = new DataHelperProcessAgent();
                // The live-table procedure takes the ImportID, whereas the validation procedure
                // takes the ImportHistoryID.
                dataHelper.SQLQuery = "EXEC " + ImportProcessStoredProcedureName + " @ImportID";
                dataHelper.AddParameter("ImportID", this.CurrentlyProcessedImport.ImportID, System.Data.SqlDbType.Int);
                dataHelper.RunSQL();
                return true;
            }
            catch (Exception ex)
            {
                ErrorMessage = "Error inserting data into live tables. " + ex.Message;
                CurrentlyProcessedTaskStatusID = ProcessAgentHelper.ProcessAgentTaskHistoryStatusID.Failed;
                return false;
            }
        }

        /// <summary>
        /// Matching is by exact, case-sensitive type code. Any other code has no follow-up and
        /// counts as success.
        /// </summary>
        private bool CustomProcess()
        {
            if (this.CurrentlyProcessedImport.ImportTypeCode == "Staff")
            {
                return this.CustomProcessStaff();
            }
            else if (this.CurrentlyProcessedImport.ImportTypeCode == "Student")
            {
                return this.CustomProcessNonStaff("Student");
            }
            else if (this.CurrentlyProcessedImport.ImportTypeCode == "OtherUser")
            {
                return this.CustomProcessNonStaff("OtherUser");
            }
            else if (this.CurrentlyProcessedImport.ImportTypeCode == "OrgStructure")
            {
                return this.CustomProcessOrgStructure();
            }
            return true;
        }

        private bool CustomProcessStaff()
        {
            // errorLocation is switched to "Cache" before the only call that can throw, so a
            // failure here reports the cache message.
            string errorLocation = "Password";
            try
            {
                errorLocation = "Cache";
                this.ImportStaffRefreshPermissionCache();
                return true;
            }
            catch (Exception ex)
            {
                ErrorMessage = errorLocation == "Password" ? "Error Setting Passwords. " + ex.Message : "Error Refreshing Permission Cache " + ex.Message;
                CurrentlyProcessedTaskStatusID = ProcessAgentHelper.ProcessAgentTaskHistoryStatusID.Failed;
                return false;
            }
        }

        /// <summary>
        /// First re-encrypts the passwords supplied in the staging table into matching User rows,
        /// then asks the website to refresh its permission cache. errorLocation records which of
        /// the two phases a failure came from.
        /// </summary>
        private bool CustomProcessNonStaff(string ImportTypeCode)
        {
            string errorLocation = "Password";
            try
            {
                DataHelperProcessAgent dataHelper = new DataHelperProcessAgent();
                dataHelper.SQLQuery = "SELECT UserName, Password FROM ImportData" + ImportTypeCode;
                foreach (UserView dataRow in dataHelper.CreateList<UserView>())
                {
                    // Rows lacking either a user name or a password are skipped, and those users
                    // keep their existing password.
                    if ((!string.IsNullOrEmpty(dataRow.Password)) && (!string.IsNullOrEmpty(dataRow.UserName)))
                    {
                        dataHelper.SQLQuery = "SELECT * FROM [User] WHERE UserName = @UserName";
                        // The helper is reused on every pass, so the parameter list is reset to
                        // hold only this row's UserName.
                        dataHelper.QueryParameters = new List<QueryParameter>();
                        dataHelper.AddParameter("UserName", dataRow.UserName, System.Data.SqlDbType.VarChar);
                        UserView user = dataHelper.CreateRecord<UserView>();
                        user.Password = Security.EncrytPassword(dataRow.Password);
                        dataHelper.UpdateTable(user, "UserID");
                    }
                }
                errorLocation = "Cache";
                this.ImportNonStaffRefreshPermissionCache();
                return true;
            }
            catch (Exception ex)
            {
                ErrorMessage = errorLocation == "Password" ? "Error Setting Passwords. " + ex.Message : "Error Refreshing Permission Cache " + ex.Message;
                CurrentlyProcessedTaskStatusID = ProcessAgentHelper.ProcessAgentTaskHistoryStatusID.Failed;
                return false;
            }
        }

        /// <summary>
        /// Reads the Website Root URL setting, falling back to its default when the value is empty.
        /// It then requests the refresh endpoint with the encrypted current time as a URL-encoded
        /// sid. The timeout is in milliseconds, so the call waits at most 10 seconds. The response
        /// body is never read; a network error or error status throws to the caller's catch.
        /// </summary>
        private void ImportStaffRefreshPermissionCache()
        {
            DataHelperProcessAgent dataHelper = new DataHelperProcessAgent();
            dataHelper.SQLQuery = "SELECT CASE WHEN LEN(SystemSettingValue) > 0 THEN SystemSettingValue ELSE DefaultValue END FROM SystemSetting WHERE SystemSettingName = 'Website Root URL'";

            var systemUrl = dataHelper.ExecuteScalar();
            WebRequest myWebRequest = WebRequest.Create(systemUrl + "/Anonymous/ImportStaffRefreshPermissionCache?sid=" + HttpUtility.UrlEncode(Encryption.EncryptCurrentTime()));
            myWebRequest.Timeout = 10000;
            HttpWebResponse myHttpWebResponse = (HttpWebResponse)myWebRequest.GetResponse();
        }
        /// <summary>
        /// Works the same way as ImportStaffRefreshPermissionCache but calls the non-staff
        /// endpoint. Failures also propagate to the caller.
        /// </summary>
        private void ImportNonStaffRefreshPermissionCache()
        {
            DataHelperProcessAgent dataHelper = new DataHelperProcessAgent();
            dataHelper.SQLQuery = "SELECT CASE WHEN LEN(SystemSettingValue) > 0 THEN SystemSettingValue ELSE DefaultValue END FROM SystemSetting WHERE SystemSettingName = 'Website Root URL'";
            var systemUrl = dataHelper.ExecuteScalar();
            WebRequest myWebRequest = WebRequest.Create(systemUrl + "/Anonymous/ImportNonStaffRefreshPermissionCache?sid=" + HttpUtility.UrlEncode(Encryption.EncryptCurrentTime()));
            myWebRequest.Timeout = 10000;
            HttpWebResponse myHttpWebResponse = (HttpWebResponse)myWebRequest.GetResponse();
        }
        /// <summary>
        /// Uses the same URL and sid pattern against the manager-cache endpoint under /Manage/.
        /// Unlike the two methods above, it catches its own failures and marks the task Failed.
        /// </summary>
        private bool CustomProcessOrgStructure()
        {
            try
            {
                DataHelperProcessAgent dataHelper = new DataHelperProcessAgent();
                dataHelper.SQLQuery = "SELECT CASE WHEN LEN(SystemSettingValue) > 0 THEN SystemSettingValue ELSE DefaultValue END FROM SystemSetting WHERE SystemSettingName = 'Website Root URL'";
                var systemUrl = dataHelper.ExecuteScalar();
                WebRequest myWebRequest = WebRequest.Create(systemUrl + "/Manage/ImportOrgStructureRefreshManagerCache?sid=" + HttpUtility.UrlEncode(Encryption.EncryptCurrentTime()));
                myWebRequest.Timeout = 10000;
                HttpWebResponse myHttpWebResponse = (HttpWebResponse)myWebRequest.GetResponse();
                return true;
            }
            catch (Exception ex)
            {
                ErrorMessage = "Error Refreshing Manager Cache " + ex.Message;
                CurrentlyProcessedTaskStatusID = ProcessAgentHelper.ProcessAgentTaskHistoryStatusID.Failed;
                return false;
            }
        }

        protected override void PostProcess()
        {
            this.UpdateImportHistory();
        }

        /// <summary>
        /// Writes the end time and any message back to the row created in the constructor. A
        /// Successful task maps to Successful, and every other task status, including Cancelled,
        /// maps to Failed.
        /// </summary>
        private void UpdateImportHistory()
        {
            DataHelperProcessAgent dataHelper = new DataHelperProcessAgent();
            dataHelper.SQLQuery = "SELECT * FROM ImportHistory WHERE ImportHistoryID = @ImportHistoryID";
            dataHelper.AddParameter("ImportHistoryID", this.ImportHistory.ImportHistoryID, System.Data.SqlDbType.Int);
            this.ImportHistory.ImportEndTime = DateTime.Now;
            this.ImportHistory.ErrorMessage = ErrorMessage;
            if (CurrentlyProcessedTaskStatusID == ProcessAgentHelper.ProcessAgentTaskHistoryStatusID.Successful)
            {
                this.ImportHistory.ImportHistoryStatusID = (int)ImportHistoryStatusID.Successful;
            }
            else
            {
                this.ImportHistory.ImportHistoryStatusID = (int)ImportHistoryStatusID.Failed;
            }
            dataHelper.UpdateTable(this.ImportHistory, "ImportHistoryID");

        }
    }
}
