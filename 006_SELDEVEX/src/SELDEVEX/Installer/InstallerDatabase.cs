/*
 * Creates or upgrades SQL Server databases through SMO by copying objects from a reference
 * database restored from a backup file. Install and Upgrade follow one path: connect to master,
 * restore the reference copy, bind dhReferenceDatabase and ReferenceDatabase to it, then for each
 * name in InstallEnvironments bind dhInstallDatabase and InstallDatabase to that target, script
 * objects from the reference into it, and finally drop the reference. Install only handles
 * databases that don't exist yet and also creates tables with their data, the login, user, role
 * and administrator password. Upgrade only handles existing databases: it runs version-ordered
 * patch scripts, then drops and recreates the programmable objects. The step methods share these
 * fields, so CreateSMOServer and the connection bindings must run before them.
 */
using System;
using System.Data;
using System.Configuration;
using System.IO;
using System.Linq;
using System.ComponentModel;
using System.Collections.Generic;

using Microsoft.SqlServer.Management.Common;
using Microsoft.SqlServer.Management.Smo;

namespace SELDEVEX.Installer
{
    public class InstallerDatabase
    {
        /// <summary>
        /// Name under which the backup is restored; it also names the restored .mdf and .ldf files
        /// and is dropped when Install or Upgrade finishes.
        /// </summary>
        private string ReferenceDatabaseName = "_CollegeLiveInstall_";
        /// <summary>
        /// Used both as the server login name and as the database user name created for it.
        /// </summary>
        private string InstallLogin = "CollegeLiveUser";
        private string InstallRole = "CollegeLiveRole";

        /// <summary>
        /// Bound by InitialiseConnection after the restore; every Create method reads its objects
        /// from ReferenceDatabase.
        /// </summary>
        public DataHelperInstaller dhReferenceDatabase;
        public Database ReferenceDatabase;

        /// <summary>
        /// Rebound to each target database in turn, so the Create methods always write into the
        /// environment currently being processed.
        /// </summary>
        public DataHelperInstaller dhInstallDatabase;
        public Database InstallDatabase;
        
        public string ServerName { get; set; }
        /// <summary>
        /// Each entry is the name of a target database.
        /// </summary>
        public List<string> InstallEnvironments { get; set; }
        public bool UseWindowsAuthentication { get; set; }
        public string SQLServerUserName { get; set; }
        public string SQLServerPassword { get; set; }
        /// <summary>
        /// Directories for data and log files; RestoreReferenceDatabase creates them if they are
        /// missing.
        /// </summary>
        public string DatabaseFilePathMDF { get; set; }
        public string DatabaseFilePathLDF { get; set; }
        public string ReferenceBackupPath { get; set; }
        /// <summary>
        /// Set during the restore to the product code plus "_Demo" or "_Reference", depending on
        /// InstallDemoData.
        /// </summary>
        string ReferenceBackupFileName { get; set; }
        public bool InstallDemoData { get; set; }
        public string InstallLoginPassword { get; set; }
        public string AdministratorPassword { get; set; }

        /// <summary>
        /// Connection to master opened by CreateSMOServer; every other method reaches the server
        /// through it.
        /// </summary>
        Server SMOServer;
        /// <summary>
        /// Optional. When null, each step skips its progress report. Steps report 1 with a message,
        /// and each patch script reports 0.
        /// </summary>
        public BackgroundWorker BackgroundWorkerInstall { get; set; }

        public static int InstallExtraSteps {get{return 4;}} 
        public static int UpgradeExtraSteps {get{return 3;}} 
        public static int InstallStepsCount { get { return 11; } }
        public static int UpgradeStepsCount { get { return 8; } }

        /// <summary>
        /// Holds "major.minor.revision" for the target, written by FindCurrentVersion and read by
        /// RunPatchScript.
        /// </summary>
        string CurrentVersion{ get; set; }

        #region Install / Upgrade

        public void Install()
        {
            // The server connection must exist before the restore and the existence checks can
            // run.
            CreateSMOServer();
            RestoreReferenceDatabase();
            // Bound after the restore so that SMO can find the reference database by name.
            InitialiseConnection(ReferenceDatabaseName, ref dhReferenceDatabase, ref ReferenceDatabase);

            // The login lives at server level, so it is created once, before any database user
            // that CreateUser maps to it.
            CreateLogin();

            foreach (string databaseName in InstallEnvironments)
            {
                // Databases that already exist are skipped, so running Install again leaves them
                // untouched.
                if (!DoesDatabaseExists(databaseName))
                {
                    CreateDatabase(databaseName);

                    // Rebinding after CreateDatabase points dhInstallDatabase and InstallDatabase
                    // at the new, empty database.
                    InitialiseConnection(databaseName, ref dhInstallDatabase, ref InstallDatabase);
                    EnableCLR();
                    // Tables come before views and procedures that refer to them. Their scripts
                    // also copy the reference rows, including the Administrator user row that
                    // SetAdministratorPassword updates.
                    CreateTables();
                    CreateViews();
                    CreateStoredProcedures();
                    CreateFunctions();
                    CreateAssembly();
                    CreateUserDefinedAggregates();
                    // The user must exist before CreateRole adds it to the role.
                    // AssignPermissionToRole calls a procedure that CreateStoredProcedures copied
                    // in.
                    CreateUser();
                    CreateRole();
                    AssignPermissionToRole();
                    SetAdministratorPassword();
                }
            }

            // The reference copy is dropped only after every environment has been processed.
            DeleteReferenceDatabase();
        }

        public void Upgrade()
        {
            CreateSMOServer();
            RestoreReferenceDatabase();
            InitialiseConnection(ReferenceDatabaseName, ref dhReferenceDatabase, ref ReferenceDatabase);         

            foreach (string databaseName in InstallEnvironments)
            {
                // Only existing databases are upgraded; missing names are skipped.
                if (DoesDatabaseExists(databaseName))
                {
                    InitialiseConnection(databaseName, ref dhInstallDatabase, ref InstallDatabase);
                    // The version must be read before the patch scripts run, because
                    // RunPatchScript compares each script against it.
                    FindCurrentVersion(databaseName);
                    RunPatchScript();
                    // Procedures, views, functions, aggregates and assemblies are dropped and then
                    // recreated from the reference. Tables are kept, so table changes come only
                    // from the patch scripts.
                    DeleteObjects();
                    CreateViews();
                    CreateStoredProcedures();
                    CreateFunctions();
                    CreateAssembly();
                    CreateUserDefinedAggregates();
                    AssignPermissionToRole();
                }
            }

            DeleteReferenceDatabase(); 
        }

        #endregion

        #region SMO Options

        public void CreateSMOServer()
        {
            // Connects to master so the server can be reached before any target database exists.
            this.SMOServer = new Server( new ServerConnection() { ConnectionString = DatabaseConnection.BuildSQLConnectionString(this.ServerName, "Master", this.SQLServerUserName, this.SQLServerPassword, this.UseWindowsAuthentication, 1000)  });
            // Opens the connection at once, so connection failures surface here rather than in a
            // later step.
            this.SMOServer.ConnectionContext.Connect();
        }

        public void CreateDatabase(string DatabaseName)
        {
            if (BackgroundWorkerInstall != null)
                BackgroundWorkerInstall.ReportProgress(1, "Database - Creating Database");
            
            Database CreatedDatabase = new Database(SMOServer, DatabaseName);
            CreatedDatabase.FileGroups.Add(new FileGroup(CreatedDatabase, "PRIMARY"));
            // The data file's logical name is the database name, and its physical file is
            // <DatabaseName>.mdf in the MDF directory.
            CreatedDatabase.FileGroups[0].Files.Add(new DataFile(CreatedDatabase.FileGroups[0], DatabaseName, DatabaseFilePathMDF + "/" + DatabaseName + ".mdf"));
            CreatedDatabase.FileGroups[0].Files[0].GrowthType = FileGrowthType.KB;
            // With growth type KB, 102400 KB means the file grows 100 MB at a time.
            CreatedDatabase.FileGroups[0].Files[0].Growth = 102400;
            CreatedDatabase.Create();
            CreatedDatabase.Alter();
        }

        public bool DoesDatabaseExists(string DatabaseName)
        {
            // The SMO database collection's indexer yields null for a name it doesn't hold.
            if (SMOServer.Databases[DatabaseName] == null)
                return false;

            return true;
        }

        #endregion

        #region Query Execution

        /// <summary>
        /// Fills whichever helper and SMO database pair the caller passes by ref, so the same code
        /// binds either the reference or the install target. Database is null if SMO doesn't list
        /// the name.
        /// </summary>
        public void InitialiseConnection(string DatabaseName, ref DataHelperInstaller dh, ref Database Database)
        {
            dh = new DataHelperInstaller();
            dh.SQLConnectionString = DatabaseConnection.BuildSQLConnectionString(this.ServerName, DatabaseName, this.SQLServerUserName, this.SQLServerPassword, this.UseWindowsAuthentication, 0);

            Database = SMOServer.Databases[DatabaseName];
        }

        #endregion

        #region Restore Database

        public void RestoreReferenceDatabase()
        {
            // A reference database left over from an earlier run is dropped first, because the
            // restore reuses the same name and file paths.
            if (DoesDatabaseExists(ReferenceDatabaseName))
                DeleteReferenceDatabase();

            if (BackgroundWorkerInstall != null)
                BackgroundWorkerInstall.ReportProgress(1, "Database - Restoring Reference Database");

            // CreateDirectory does nothing when the directory already exists.
            System.IO.Directory.CreateDirectory(this.DatabaseFilePathMDF);
            System.IO.Directory.CreateDirectory(this.DatabaseFilePathLDF);

            DataHelperInstaller dh = new DataHelperInstaller();

            // The "Product Code" setting serves both as the backup's base file name and as its
            // logical data file name. For example, code X with InstallDemoData restores X_Demo.bak
            // and moves logical files X and X_log.
            string MDFLogicalName = ConfigurationManager.AppSettings["Product Code"];

            this.ReferenceBackupFileName = InstallDemoData? MDFLogicalName + "_Demo" : MDFLogicalName + "_Reference";

            // The restore runs from master, since a database can't be restored through a
            // connection to itself.
            dh.SQLConnectionString = DatabaseConnection.BuildSQLConnectionString(this.ServerName, "Master", this.SQLServerUserName, this.SQLServerPassword, this.UseWindowsAuthentication, 1000);
            // REPLACE overwrites any existing database of that name. Each MOVE relocates a logical
            // file from the backup to a path named after the reference database.
            dh.SQLQuery = "RESTORE DATABASE @DatabaseName FROM DISK = @BackupFile WITH REPLACE, MOVE @MDFLogicalName TO @MDFFile, MOVE @LDFLogicalName TO @LDFFile";
            dh.AddParameter("DatabaseName", ReferenceDatabaseName, SqlDbType.NVarChar);
            dh.AddParameter("BackupFile", ReferenceBackupPath + "\\" + ReferenceBackupFileName + ".bak", SqlDbType.NVarChar);
            dh.AddParameter("MDFLogicalName", MDFLogicalName, SqlDbType.NVarChar);
            dh.AddParameter("MDFFile", DatabaseFilePathMDF + "\\" + ReferenceDatabaseName + ".mdf", SqlDbType.NVarChar);
            dh.AddParameter("LDFLogicalName", MDFLogicalName + "_log", SqlDbType.NVarChar);
            dh.AddParameter("LDFFile", DatabaseFilePathLDF + "\\" + ReferenceDatabaseName + ".ldf", SqlDbType.NVarChar);
            dh.RunSQL();
        }

        #endregion

        #region Create Database Objects

        /// <summary>
        /// Scripts every non-system table of the reference with keys, constraints, indexes,
        /// dependencies and its rows, then runs it all against the target in one batch.
        /// </summary>
        private void CreateTables()
        {
            if (BackgroundWorkerInstall != null)
                BackgroundWorkerInstall.ReportProgress(1, "Database - Creating Database Tables");

            System.Text.StringBuilder TablesScriptBuilder = new System.Text.StringBuilder();

            foreach (Table tb in ReferenceDatabase.Tables)
            {
                if (!tb.IsSystemObject)
                {
                    Scripter ss = new Scripter(this.SMOServer);
                    // WithDependencies can pull a table in again while another table is scripted.
                    // IncludeIfNotExists keeps the second CREATE from failing.
                    ss.Options.IncludeIfNotExists = true;
                    ss.Options.ScriptData = true;
                    // Without collation clauses, the columns take the target database's default
                    // collation.
                    ss.Options.NoCollation = true;
                    ss.Options.WithDependencies = true;
                    ss.Options.DriAllConstraints = true;
                    ss.Options.DriAll = true;
                    ss.Options.DriAllKeys = true;
                    ss.Options.DriIndexes = true;
                    ss.Options.ClusteredIndexes = true;
                    ss.Options.NonClusteredIndexes = true;

                    foreach (string s in ss.EnumScript(new SqlSmoObject[] { tb }))
                    {
                        // Error handling 
                        if (s.Contains("INSERT"))
                            TablesScriptBuilder.AppendLine(" BEGIN TRY ");

                        TablesScriptBuilder.AppendLine(s);

                        if (s.Contains("INSERT"))
                            TablesScriptBuilder.AppendLine(" END TRY BEGIN CATCH END CATCH");
                    }
                }
            }

            dhInstallDatabase.SQLQuery = TablesScriptBuilder.ToString();
            dhInstallDatabase.RunSQL();
        }

        public void DeleteObjects()
        {
            if (BackgroundWorkerInstall != null)
                BackgroundWorkerInstall.ReportProgress(1, "Database - Deleting Objects");

            System.Text.StringBuilder DropBuilder = new System.Text.StringBuilder();

            // Database objects get DropOrder 0 and user-defined assemblies get 1, so assemblies
            // are dropped only after the CLR objects that use them.
            dhInstallDatabase.SQLQuery = "SELECT Name, XType, 0 AS DropOrder FROM Sysobjects WHERE XType In ('P','V','TF','IF','FN','FT','AF','FS') UNION SELECT Name ,'AS', 1 from sys.assemblies WHERE IS_User_Defined= 1 ORDER BY DropOrder";

            foreach (DataRow ObjectRow in dhInstallDatabase.CreateDataTable().Rows)
            {
                DropBuilder.Append("DROP ");

                // Sysobjects xtype is a two-character value, so one-letter types arrive padded
                // with a space, as in "P " and "V ". The assembly rows carry the literal 'AS'. A
                // procedure spX becomes "DROP PROCEDURE [spX]".
                switch (ObjectRow["XType"].ToString())
                {
                    case "P ":
                        DropBuilder.Append("PROCEDURE ");
                        break;

                    case "V ":
                        DropBuilder.Append("VIEW ");
                        break;

                    case "TF":
                    case "IF":
                    case "FT":
                        DropBuilder.Append("FUNCTION ");
                        break;

                    case "FN":
                        DropBuilder.Append("FUNCTION ");
                        break;

                    case "FS":
                        DropBuilder.Append("FUNCTION ");
                        break;

                    case "AF":
                        DropBuilder.Append("AGGREGATE ");
                        break;

                    case "AS":
                        DropBuilder.Append("ASSEMBLY ");
                        break;
                }

                DropBuilder.Append("[");
                DropBuilder.Append(ObjectRow["Name"]);
                DropBuilder.Append("]");
                DropBuilder.AppendLine();
            }

            dhInstallDatabase.SQLQuery = DropBuilder.ToString();

            // With no rows the builder stays empty, and no statement is sent.
            if (!String.IsNullOrEmpty(dhInstallDatabase.SQLQuery))
                dhInstallDatabase.RunSQL();
        }

        public void CreateViews()
        {
            if (BackgroundWorkerInstall != null)
                BackgroundWorkerInstall.ReportProgress(1, "Database - Creating Database Views");

            System.Text.StringBuilder ViewsScriptBuilder = new System.Text.StringBuilder();

            foreach (View v in ReferenceDatabase.Views)
            {
                if (!v.IsSystemObject)
                {
                    Scripter ss = new Scripter(this.SMOServer);
                    ss.Options.IncludeIfNotExists = true;
                    // Dependencies are scripted too, and IncludeIfNotExists skips any objects
                    // already present in the target.
                    ss.Options.WithDependencies = true;

                    foreach (string s in ss.EnumScript(new SqlSmoObject[] { v }))
                    {
                        ViewsScriptBuilder.AppendLine(s);
                    }
                }
            }

            dhInstallDatabase.SQLQuery = ViewsScriptBuilder.ToString();
            dhInstallDatabase.RunSQL();
        }

        public void CreateStoredProcedures()
        {
            if (BackgroundWorkerInstall != null)
                BackgroundWorkerInstall.ReportProgress(1, "Database - Creating Database Stored Procedures");

            System.Text.StringBuilder ProceduresScriptBuilder = new System.Text.StringBuilder();

            foreach (StoredProcedure p in ReferenceDatabase.StoredProcedures)
            {
                if (!p.IsSystemObject)
                {
                    Scripter ss = new Scripter(this.SMOServer);
                    ss.Options.IncludeIfNotExists = true;

                    foreach (string s in ss.EnumScript(new SqlSmoObject[] { p }))
                    {
                        // CREATE and ALTER PROCEDURE must start their own batch. A piece
                        // containing ALTER PROCEDURE is therefore wrapped in sp_executesql, with
                        // its single quotes doubled so it fits inside the N'...' literal; for
                        // example, it's becomes it''s.
                        if (s.Contains("ALTER PROCEDURE"))
                            ProceduresScriptBuilder.AppendLine(" EXEC dbo.sp_executesql @statement = N' ");

                        if (s.Contains("ALTER PROCEDURE"))
                           ProceduresScriptBuilder.AppendLine(s.Replace("'", "''"));
                        else
                            ProceduresScriptBuilder.AppendLine(s);

                        if (s.Contains("ALTER PROCEDURE"))
                            ProceduresScriptBuilder.AppendLine("'");
                    }
                }
            }

            dhInstallDatabase.SQLQuery = ProceduresScriptBuilder.ToString();
            dhInstallDatabase.RunSQL();
        }

        public void CreateFunctions()
        {
            if (BackgroundWorkerInstall != null)
                BackgroundWorkerInstall.ReportProgress(1, "Database - Creating Database Functions");

            System.Text.StringBuilder FunctionScriptBuilder = new System.Text.StringBuilder();

            foreach (UserDefinedFunction uf in ReferenceDatabase.UserDefinedFunctions)
            {
                if (!uf.IsSystemObject)
                {
                    Scripter ss = new Scripter(this.SMOServer);
                    ss.Options.IncludeIfNotExists = true;

                    foreach (string s in ss.EnumScript(new SqlSmoObject[] { uf }))
                    {
                        FunctionScriptBuilder.AppendLine(s);
                    }
                }
            }

            dhInstallDatabase.SQLQuery = FunctionScriptBuilder.ToString();
            dhInstallDatabase.RunSQL();
        }

        public void CreateAssembly()
        {
            if (BackgroundWorkerInstall != null)
                BackgroundWorkerInstall.ReportProgress(1, "Database - Creating Database Assemblies");

            System.Text.StringBuilder FunctionScriptBuilder = new System.Text.StringBuilder();

            foreach (SqlAssembly sqa in ReferenceDatabase.Assemblies)
            {
                if (!sqa.IsSystemObject)
                {
                    Scripter ss = new Scripter(this.SMOServer);
                    ss.Options.IncludeIfNotExists = true;

                    foreach (string s in ss.EnumScript(new SqlSmoObject[] { sqa }))
                    {
                        FunctionScriptBuilder.AppendLine(s);
                    }
                }
            }

            dhInstallDatabase.SQLQuery = FunctionScriptBuilder.ToString();
            dhInstallDatabase.RunSQL();
        }

        public void CreateUserDefinedAggregates()
        {
            if (BackgroundWorkerInstall != null)
                BackgroundWorkerInstall.ReportProgress(1, "Database - Creating Database User Defined Aggregates");

            System.Text.StringBuilder FunctionScriptBuilder = new System.Text.StringBuilder();

            // Unlike the other Create methods, aggregates are scripted without a system-object
            // filter.
            foreach (UserDefinedAggregate uf in ReferenceDatabase.UserDefinedAggregates)
            {
                Scripter ss = new Scripter(this.SMOServer);
                ss.Options.IncludeIfNotExists = true;

                foreach (string s in ss.EnumScript(new SqlSmoObject[] { uf }))
                {
                    FunctionScriptBuilder.AppendLine(s);
                }
            }

            dhInstallDatabase.SQLQuery = FunctionScriptBuilder.ToString();
            dhInstallDatabase.RunSQL();
        }

        #endregion

        #region CreateUser

        public void CreateLogin()
        {
            if (BackgroundWorkerInstall != null)
                BackgroundWorkerInstall.ReportProgress(1, "Database - SQL Server Login");

            // Created only when missing, so one login serves all environments and survives reruns.
            // With the password policy off, InstallLoginPassword isn't checked against Windows
            // policy.
            if (SMOServer.Logins[InstallLogin] == null)
            {
                Login InstallLoginObject = new Login(SMOServer, InstallLogin);
                InstallLoginObject.LoginType = LoginType.SqlLogin;
                InstallLoginObject.PasswordPolicyEnforced = false;
                InstallLoginObject.Create(InstallLoginPassword);
            }
        }

        public void CreateUser()
        {
            if (BackgroundWorkerInstall != null)
                BackgroundWorkerInstall.ReportProgress(1, "Database - SQL Server User");

            // Relies on CreateLogin having run, since TheLogin is null if the login is absent and
            // the next lines would throw.
            Login TheLogin = SMOServer.Logins[InstallLogin];

            User InstallUser = new User(InstallDatabase, InstallLogin);
            InstallUser.Login = TheLogin.Name;
            InstallUser.Create();
        }

        public void CreateRole()
        {
            if (BackgroundWorkerInstall != null)
                BackgroundWorkerInstall.ReportProgress(1, "Database - SQL Server Role");

            // Must follow CreateUser, because the user is looked up by the login name and then
            // added to the new role.
            User TheUser = InstallDatabase.Users[InstallLogin];

            DatabaseRole InstallRoleObject = new DatabaseRole(InstallDatabase, InstallRole);
            InstallRoleObject.Create();
            TheUser.AddToRole(InstallRole);
        }

        #endregion

        #region Reference Database

        /// <summary>
        /// These sp_configure options are server-wide even though they are sent through the target
        /// connection, and each change takes effect at the following RECONFIGURE.
        /// </summary>
        public void EnableCLR()
        {
            if (BackgroundWorkerInstall != null)
                BackgroundWorkerInstall.ReportProgress(1, "Database - Enabling CLR");

            dhInstallDatabase.SQLQuery = "sp_configure 'clr enabled', 1;";
            dhInstallDatabase.RunSQL();

            dhInstallDatabase.SQLQuery = "RECONFIGURE; ";
            dhInstallDatabase.RunSQL();

            // 'clr strict security' is an advanced option, so advanced options are shown first.
            // The TRY/CATCH lets the change fail quietly on servers that lack that option.
            dhInstallDatabase.SQLQuery = "EXEC sp_configure 'show advanced options', 1";
            dhInstallDatabase.RunSQL();

            dhInstallDatabase.SQLQuery = "RECONFIGURE; ";
            dhInstallDatabase.RunSQL();

            dhInstallDatabase.SQLQuery = "BEGIN TRY EXEC sp_configure 'clr strict security', 0; END TRY BEGIN CATCH END CATCH";
            dhInstallDatabase.RunSQL();

            dhInstallDatabase.SQLQuery = "RECONFIGURE; ";
            dhInstallDatabase.RunSQL();
        }

        public void AssignPermissionToRole()
        {
            if (BackgroundWorkerInstall != null)
                BackgroundWorkerInstall.ReportProgress(1, "Database - Assigning Permissions");

            // The procedure is copied from the reference by CreateStoredProcedures, so this step
            // must come after it.
            dhInstallDatabase.SQLQuery = "EXEC spAdministrator_AssignDefaultPermission";
            dhInstallDatabase.RunSQL();
        }

        public void DeleteReferenceDatabase()
        {
            if (BackgroundWorkerInstall != null)
                BackgroundWorkerInstall.ReportProgress(1, "Database - Deleting Reference Database");

            // Taking the database offline before KillDatabase closes other sessions. Both calls
            // throw if the reference database is absent.
            SMOServer.Databases[ReferenceDatabaseName].SetOffline();
            SMOServer.KillDatabase(ReferenceDatabaseName);
        }

        #endregion

        #region Administrator Password

        public void SetAdministratorPassword()
        {
            if (BackgroundWorkerInstall != null)
                BackgroundWorkerInstall.ReportProgress(1, "Database - Set Administrator Password");

            // The Administrator row's Password is replaced with the encrypted
            // AdministratorPassword and written back keyed on UserID.
            dhInstallDatabase.SQLQuery = "SELECT UserID, Password, LastModifiedBy, LastModifiedDate FROM [User] WHERE Username = 'Administrator'";
            UserView UserRow = dhInstallDatabase.CreateRecord<UserView>();
            UserRow.Password = Security.EncrytPassword(this.AdministratorPassword);
            dhInstallDatabase.UpdateTable(UserRow, "UserID");
        }

        #endregion

        #region Patch Scripts

        private void FindCurrentVersion(string DatabaseName)
        {
            // Runs through dhInstallDatabase, so the target's InitialiseConnection must come
            // first.
            dhInstallDatabase.SQLQuery = "SELECT * FROM SystemVersion";
            VersionView Row = dhInstallDatabase.CreateRecord<VersionView>();

            // The version is compared numerically by RunPatchScript, for example "1.2.10" sorts
            // after "1.2.9".
            this.CurrentVersion = Row.Major + "." + Row.Minor + "." + Row.Revision;
        }

        public void RunPatchScript()
        {
            if (BackgroundWorkerInstall != null)
                BackgroundWorkerInstall.ReportProgress(1, "Database - Run Upgrade Scripts");

            // Scripts are read from Database\Upgrade under the application path.
            string PatchPath = FileHelper.ApplicationPath("Database\\Upgrade");

            // Scripts run in version order. The first three dot-separated parts of a name form
            // its version, so a name with fewer than three dots throws.
            foreach (var row in Directory.GetFiles(PatchPath).OrderBy(f => PatchVersion(f)).ThenBy(f => f))
            {
                string FileName = Path.GetFileName(row);
                string Version = FileName.Split('.')[0] + "." + FileName.Split('.')[1] + "." + FileName.Split('.')[2];

                // Scripts at or above the current version run, including the one equal to it. With
                // current 1.2.9, scripts 1.2.8 are skipped and 1.2.9 then 1.2.10 run, in that
                // order.
                if (PatchVersion(row).CompareTo(new System.Version(CurrentVersion)) >= 0)
                {
                    if (BackgroundWorkerInstall != null)
                        BackgroundWorkerInstall.ReportProgress(0, "Database - Run Upgrade Scripts - " + row );

                    // Directory.GetFiles returns paths that already include PatchPath; when that
                    // path is rooted, Path.Combine returns row unchanged.
                    string sql = new StreamReader(Path.Combine(PatchPath, row)).ReadToEnd();

                    dhInstallDatabase.SQLQuery = sql;
                    dhInstallDatabase.RunSQL();
                }
            }
        }

        private static System.Version PatchVersion(string path)
        {
            string[] parts = Path.GetFileName(path).Split('.');
            // "1.2.10.sql" splits into 1, 2, 10 and sql, giving Version 1.2.10. A non-numeric part
            // throws FormatException.
            return new System.Version(parts[0] + "." + parts[1] + "." + parts[2]);
        }

        #endregion
    
        public void CleanReferenceDatabase()
        {
            // Both DELETE statements run in one batch, separated only by a space, against
            // whichever database dhInstallDatabase is bound to, and remove every row from both
            // tables.
            dhInstallDatabase.SQLQuery = "DELETE FROM ELMAH_Error " +
                                        "DELETE FROM UserLogin";

            dhInstallDatabase.RunSQL();
        }
    }
}
