''' <summary>
''' Finishes an installer. It copies an extracted application and its connection file into place,
''' adds shortcuts, then creates or reuses a SQL Server database and runs script folders and XML
''' data loads against it. InstallGUI and InstallDB are the public entry points; in each, a step
''' runs only when the step before it reported success. CleanUp deletes the extracted folder that
''' both entry points read from, so it must run after them. Each step reports failure with a message
''' box and by setting GlobalVariables.StopInstall, which later stages check before doing any work,
''' while mProgress accumulates the bar position across all three calls.
''' </summary>
Public Class Step5_Finish
    ''' <summary>
    ''' Running percentage shown in ProgressBar1; it is never reset, so values added by InstallGUI,
    ''' InstallDB and CleanUp add up, and SetProgressBar clamps it at 100.
    ''' </summary>
    Private mProgress As Int32 = 0

    Public Sub New()
        InitializeComponent()
    End Sub

#Region "Install GUI Application"
    ''' <summary>
    ''' Does nothing when an earlier stage already set StopInstall. Each of the four steps advances
    ''' the bar by 12 before it runs, so with both tasks selected the GUI stage adds 48, and with
    ''' the GUI alone SetProgressBar doubles this to 96.
    ''' </summary>
    Public Sub InstallGUI()

        If GlobalVariables.StopInstall = False Then
            Cursor.Current = Cursors.WaitCursor
            Try
                SetProgressBar(12, "Copying Files")
                ' The nested Ifs stop at the first step that returns False. The copy and
                ' connection-file steps return False on error, while both shortcut steps return
                ' True even after an error and signal it only through StopInstall.
                If InstallGUI_CopyFiles() Then

                    SetProgressBar(12, "Copying DB Configuration File")
                    If InstallGUI_DBConnectionLocationandFile() Then

                        SetProgressBar(12, "Creating Desktop Shortcut")
                        If InstallGUI_DesktopShortcut() Then

                            SetProgressBar(12, "Creating Start Menu Shortcut")
                            If InstallGUI_StartMenuShortcut() Then
                            End If
                        End If
                    End If
                End If
            Catch ex As Exception
                ' Reached only for errors raised outside the step functions, since each step
                ' catches its own exceptions.
                GlobalVariables.StopInstall = True
                Cursor.Current = Cursors.Default
                MsgBox(ex.Message)
            Finally
                Cursor.Current = Cursors.Default
            End Try
        End If
        ' Checked after the Try so that the message also appears when a step set StopInstall
        ' itself, or when the stage was skipped because the flag was already set on entry.
        If GlobalVariables.StopInstall = True Then
            lblExtractMessage.Text = "GUI Application Installation Incomplete."
        End If

    End Sub

    ' copy files from temp Directory to the final application directory
    Private Function InstallGUI_CopyFiles() As Boolean
        ' Copies three fixed files from the GUI subfolder of the extracted package into
        ' GlobalVariables.GUIFolder, overwriting any existing copies. The target folder must
        ' already exist or Copy throws; the first failure skips the remaining copies, sets
        ' StopInstall and returns False.
        Try
            ' The package is read from a folder named GlobalVariables.ZipArchiveName beside the
            ' running installer, the same folder CleanUp later deletes.
            Dim DirectoryToCopyFrom As String = System.IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, GlobalVariables.ZipArchiveName)
            System.IO.File.Copy((System.IO.Path.Combine(DirectoryToCopyFrom, "GUI\OneGrade.exe")), System.IO.Path.Combine(GlobalVariables.GUIFolder, "OneGrade.exe"), True)
            System.IO.File.Copy((System.IO.Path.Combine(DirectoryToCopyFrom, "GUI\OneGrade256trans.ico")), System.IO.Path.Combine(GlobalVariables.GUIFolder, "OneGrade256trans.ico"), True)
            System.IO.File.Copy((System.IO.Path.Combine(DirectoryToCopyFrom, "GUI\OneGrade.exe.config")), System.IO.Path.Combine(GlobalVariables.GUIFolder, "OneGrade.exe.config"), True)
        Catch ex As Exception
            GlobalVariables.StopInstall = True
            MsgBox("There was a problem copying the Application files" & ControlChars.CrLf & ex.Message)
            Return False
        End Try
        Return True

    End Function

    ' put the DBconnection.xml in the correct location under Allusers
    Private Function InstallGUI_DBConnectionLocationandFile()
        ' Ensures the shared application-data folder exists and copies the connection XML there
        ' only when no copy is present, so an existing configuration is kept. It then sets read
        ' and write access for Everyone on the file in both cases. Any error sets StopInstall and
        ' returns False, which ends InstallGUI before the shortcuts.
        Dim Success = False
        Try
            Dim DirectoryToCopyFrom As String = System.IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, GlobalVariables.ZipArchiveName)

            ' This will create all of the folders in the ProgramData directory
            If Not System.IO.Directory.Exists(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\ZalreRex\" & GlobalVariables.ApplicationName) Then
                ' CreateDirectory creates every missing folder along the path, so the intermediate
                ' folder needs no separate call.
                System.IO.Directory.CreateDirectory(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\ZalreRex\" & GlobalVariables.ApplicationName)
            End If

            ' if the file already is there then presumably don't overwrite it
            If System.IO.File.Exists((Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\ZalreRex\" & GlobalVariables.ApplicationName & "\DataBaseConnection.xml")) Then
            Else
                System.IO.File.Copy((System.IO.Path.Combine(DirectoryToCopyFrom, "GUI\" & "DataBaseConnection.xml")), (Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\ZalreRex\" & GlobalVariables.ApplicationName & "\DataBaseConnection.xml"), True)
            End If
            Dim filepath As String = (Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\ZalreRex\" & GlobalVariables.ApplicationName & "\DataBaseConnection.xml")
            Dim Account As String = "Everyone"
            Dim fileInfo As New System.IO.FileInfo(filepath)
            Dim fileSecurity As New System.Security.AccessControl.FileSecurity
            ' Read and Write go in as two separate allow rules on one new FileSecurity, which
            ' SetAccessControl then applies to the file.
            fileSecurity.AddAccessRule(New System.Security.AccessControl.FileSystemAccessRule(Account, System.Security.AccessControl.FileSystemRights.Read, System.Security.AccessControl.AccessControlType.Allow))
            fileSecurity.AddAccessRule(New System.Security.AccessControl.FileSystemAccessRule(Account, System.Security.AccessControl.FileSystemRights.Write, System.Security.AccessControl.AccessControlType.Allow))
            fileInfo.SetAccessControl(fileSecurity)
        Catch ex As Exception
            GlobalVariables.StopInstall = True
            MsgBox("There was a problem copying the DB configuration file" & ControlChars.CrLf & ex.Message)
            Return False
        End Try
        Return True

    End Function

    ' Put a shortcut on the desktop for the application
    Private Function InstallGUI_DesktopShortcut()
        ' Creates the .lnk through the Windows Script Host COM object in the current user's
        ' desktop folder, naming it after GlobalVariables.ApplicationName and pointing it at the
        ' copied executable and icon. It returns True whether or not an error occurred, so failure
        ' is visible only through StopInstall.
        Dim Success = False
        Try

            Dim WshShell = New IWshRuntimeLibrary.WshShell
            Dim DesktopPath As String = Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory)
            Dim MyShortcut As IWshRuntimeLibrary.IWshShortcut
            MyShortcut = CType(WshShell.CreateShortcut(DesktopPath & "\" & GlobalVariables.ApplicationName & ".lnk"), IWshRuntimeLibrary.IWshShortcut)
            MyShortcut.TargetPath = System.IO.Path.Combine(GlobalVariables.GUIFolder, "OneGrade.exe")
            MyShortcut.IconLocation = System.IO.Path.Combine(GlobalVariables.GUIFolder, "OneGrade256trans.ico")
            MyShortcut.Save()

        Catch ex As Exception
            GlobalVariables.StopInstall = True
            MsgBox("There was a problem creating the desktop shortcut" & ControlChars.CrLf & ex.Message)
        End Try
        Return True
    End Function

    ' put a shortcut in the Start Menu
    Private Function InstallGUI_StartMenuShortcut()

        ' Same shortcut as the desktop one, but placed in a nested folder under the all-users
        ' Start Menu Programs folder, which is created first so the shortcut has a folder to be
        ' saved into.
        Dim Success = False
        Try
            If Not System.IO.Directory.Exists(Environment.GetFolderPath(Environment.SpecialFolder.CommonStartMenu) & "\Programs\ZalreRex\" & GlobalVariables.ApplicationName) Then
                System.IO.Directory.CreateDirectory(Environment.GetFolderPath(Environment.SpecialFolder.CommonStartMenu) & "\Programs\ZalreRex\" & GlobalVariables.ApplicationName)
            End If


            Dim WshShell = New IWshRuntimeLibrary.WshShell
            Dim StartMenuPath As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonStartMenu) & "\Programs\ZalreRex\" & GlobalVariables.ApplicationName
            Dim MyShortcut As IWshRuntimeLibrary.IWshShortcut
            MyShortcut = CType(WshShell.CreateShortcut(StartMenuPath & "\" & GlobalVariables.ApplicationName & ".lnk"), IWshRuntimeLibrary.IWshShortcut)
            MyShortcut.TargetPath = System.IO.Path.Combine(GlobalVariables.GUIFolder, "OneGrade.exe")
            MyShortcut.IconLocation = System.IO.Path.Combine(GlobalVariables.GUIFolder, "OneGrade256trans.ico")
            MyShortcut.Save()
        Catch ex As Exception
            GlobalVariables.StopInstall = True
            MsgBox("There was a problem creating the Start Menu shortcut" & ControlChars.CrLf & ex.Message)
        End Try
        Return True

    End Function

    ''' <summary>
    ''' Deletes the extracted package folder and everything in it, so it has to run after InstallGUI
    ''' and InstallDB, which both read from it. The final 2 percent and the "Complete" text appear
    ''' only when nothing set StopInstall; a delete error is reported but does not set StopInstall,
    ''' and it skips the completion message.
    ''' </summary>
    Public Sub CleanUp()
        Try
            ' now remove the temporary directory
            System.IO.Directory.Delete(System.IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, GlobalVariables.ZipArchiveName), True)
            If GlobalVariables.StopInstall = False Then
                SetProgressBar(2, "Complete")
            End If
        Catch ex As Exception
            MsgBox("There was a problem cleaning up the temporary installation folder" & ControlChars.CrLf & ex.Message)
        End Try

    End Sub

#End Region

#Region "Install Database"
    ''' <summary>
    ''' Two routes lead to the scripts. When DBAlreadyExists is False, the name is looked up on
    ''' master and a new database is created; otherwise, the chosen database must hold no tables,
    ''' views, procedures or scalar functions. Script folders then run in the fixed order Tables,
    ''' Objects, Final, and data loads last, into the finished schema.
    ''' </summary>
    Public Sub InstallDB()
        Cursor.Current = Cursors.WaitCursor

        If GlobalVariables.StopInstall = False Then
            Dim DBExists As Boolean = False
            If GlobalVariables.DBAlreadyExists = False Then ' database is to be created for this installation
                If InstallDB_TestForDBExists() Then
                    SetProgressBar(10, "Creating Database")
                    ' InstallDB_TestForDBExists returns True whenever its lookup query succeeds,
                    ' found or not. If the name is already taken, CREATE DATABASE raises an error
                    ' here, and the stage stops through StopInstall.
                    If InstallDB_CreateDatabase() Then
                        DBExists = True
                    End If
                End If
            Else
                If InstallDB_CheckIfEmptyDBExists() Then
                    DBExists = True
                End If
            End If
            ' With both tasks selected and a new database, this stage adds 10+10+10+10+8 = 48 to
            ' the bar; reusing an existing database skips the first 10.
            If DBExists Then

                Dim Success = True

                SetProgressBar(10, "Creating Database Tables")
                ' ReadFilesandRunScripts returns True when its folder is absent, so a package
                ' without one of these folders simply skips that step.
                Success = InstallDB_ReadFilesandRunScripts("Database\Tables")

                If Success Then
                    SetProgressBar(10, "Creating Database Objects")
                    Success = InstallDB_ReadFilesandRunScripts("Database\Objects")
                End If
                If Success Then
                    SetProgressBar(10, "Creating Permissions")
                    Success = InstallDB_ReadFilesandRunScripts("Database\Final")
                End If
                If Success Then
                    SetProgressBar(8, "Populating Database with Default Data")
                    ' The result is not checked here; a failed load shows only through StopInstall
                    ' and the incomplete message below.
                    InstallDB_PopulateSQLData()
                End If

            End If

        End If
        Cursor.Current = Cursors.Default
        If GlobalVariables.StopInstall = True Then
            lblExtractMessage.Text = "Database Installation Incomplete."
        End If

    End Sub

    ''' <summary>
    ''' Asks master.dbo.sysdatabases for the name, passed as a parameter. ExecuteScalar yields
    ''' Nothing when no row matches, and Len of Nothing is 0, so an unused name sets
    ''' ValidSQLConnectionString True and a taken one sets it False. Returns True after any
    ''' successful query and False only when connecting or querying throws.
    ''' </summary>
    Private Function InstallDB_TestForDBExists() As Boolean
        Dim DBExists = False
        Dim sqlconn As New SqlClient.SqlConnection
        Dim FoundDB As String = ""
        If sqlconn.State = ConnectionState.Closed Then
            sqlconn.ConnectionString = SQLConnectionString("Master")
            Try
                Using selectDB As New SqlClient.SqlCommand("Select name FROM master.dbo.sysdatabases WHERE name = @name", sqlconn)
                    selectDB.Parameters.Add("@name", SqlDbType.VarChar)
                    selectDB.Parameters("@name").Value = GlobalVariables.DatabaseName
                    selectDB.CommandType = CommandType.Text

                    sqlconn.Open()
                    FoundDB = selectDB.ExecuteScalar
                    sqlconn.Close()
                End Using

                If Len(FoundDB) = 0 Then
                    DBExists = True
                    GlobalVariables.ValidSQLConnectionString = True
                Else
                    ' a database name was returned therefore it already exists
                    GlobalVariables.ValidSQLConnectionString = False
                End If
                ' need to return true anyway if the name is already there or not, because we can add additional tables
                DBExists = True
            Catch ex As Exception
                GlobalVariables.StopInstall = True
                Cursor.Current = Cursors.Default
                MsgBox("There was a problem testing to see if the DB Exists." & ControlChars.CrLf & ex.Message)
            Finally
                sqlconn = Nothing
            End Try
        End If
        Return DBExists
    End Function

    ''' <summary>
    ''' Runs the statement from CreateDBSQL against master. FoundDB is never assigned here, so the
    ''' Len check always takes its first branch. A statement that executes returns True and sets
    ''' ValidSQLConnectionString True; any exception returns False with StopInstall set.
    ''' </summary>
    Private Function InstallDB_CreateDatabase() As Boolean
        Dim DBExists = False
        Dim sqlconn As New SqlClient.SqlConnection
        Dim FoundDB As String = ""

        If sqlconn.State = ConnectionState.Closed Then
            sqlconn.ConnectionString = SQLConnectionString("Master")
            Try
                Using createDBcmd As New SqlClient.SqlCommand(CreateDBSQL, sqlconn)
                    createDBcmd.CommandType = CommandType.Text
                    sqlconn.Open()
                    createDBcmd.ExecuteNonQuery()
                    sqlconn.Close()
                End Using

                If Len(FoundDB) = 0 Then
                    DBExists = True
                    GlobalVariables.ValidSQLConnectionString = True
                Else
                    GlobalVariables.ValidSQLConnectionString = False
                End If
            Catch ex As Exception
                GlobalVariables.StopInstall = True
                Cursor.Current = Cursors.Default
                MsgBox("There was a problem creating the database." & ControlChars.CrLf & ex.Message)
            Finally
                sqlconn.Dispose()
                sqlconn = Nothing
            End Try
        End If
        Return DBExists
    End Function

    ''' <summary>
    ''' Builds CREATE DATABASE with explicit data and log files in GlobalVariables.DatabaseFolder,
    ''' first appending a missing trailing backslash to that global in place. Names are bracketed
    ''' with ] doubled, and the path has single quotes doubled for the string literal. For folder
    ''' C:\SQLData and name Grades the files are C:\SQLData\Grades.mdf and
    ''' C:\SQLData\Grades_log.ldf, with logical names [Grades] and [Grades_log]. An empty folder
    ''' gives Mid a start of 0, which throws inside the caller's Try.
    ''' </summary>
    Private Function CreateDBSQL() As String
        If Mid(GlobalVariables.DatabaseFolder, Len(GlobalVariables.DatabaseFolder), 1) <> "\" Then
            GlobalVariables.DatabaseFolder = GlobalVariables.DatabaseFolder & "\"
        End If
        Dim DBName As String = "[" & Replace(GlobalVariables.DatabaseName, "]", "]]") & "]"
        Dim DBLogName As String = "[" & Replace(GlobalVariables.DatabaseName & "_log", "]", "]]") & "]"
        Dim DBFilePath As String = Replace(GlobalVariables.DatabaseFolder & GlobalVariables.DatabaseName, "'", "''")
        Return " CREATE DATABASE " & DBName & "  " &
               "ON " &
               "    ( NAME = " & DBName & ", " &
               "   FILENAME = '" & DBFilePath & ".mdf' " &
               " )   " &
               "LOG ON " &
               "   ( NAME = " & DBLogName & ",     " &
               " FILENAME ='" & DBFilePath & "_log.ldf'   " &
               " )  "
    End Function

    ''' <summary>
    ''' Connects to the target database itself and looks in its sysobjects for any user table, view,
    ''' stored procedure or scalar function. ExecuteScalar returns the first name or Nothing, so
    ''' only a database with none of these returns True. A non-empty one returns False with no
    ''' message, while a missing database or failed login throws and shows the combined message.
    ''' </summary>
    Private Function InstallDB_CheckIfEmptyDBExists() As Boolean
        Dim DBExists = False
        Dim FoundDB As String = ""

        Dim sqlconn As New SqlClient.SqlConnection
        If sqlconn.State = ConnectionState.Closed Then
            sqlconn.ConnectionString = SQLConnectionString(GlobalVariables.DatabaseName)
            Try
                Cursor.Current = Cursors.WaitCursor
                ' do for tables, views, procedures and functions                
                Using CheckForDBObjects As New SqlClient.SqlCommand("SELECT Name FROM [" & Replace(GlobalVariables.DatabaseName, "]", "]]") & "]..sysobjects WHERE xtype IN ('U', 'V', 'P', 'FN') ", sqlconn)
                    CheckForDBObjects.Parameters.Add("@name", SqlDbType.VarChar)
                    CheckForDBObjects.Parameters("@name").Value = GlobalVariables.DatabaseName
                    CheckForDBObjects.CommandType = CommandType.Text

                    sqlconn.Open()
                    FoundDB = CheckForDBObjects.ExecuteScalar
                    sqlconn.Close()
                End Using

                If Len(FoundDB) = 0 Then
                    ' no object name was returned which means there weren't any existing objects
                    GlobalVariables.ValidSQLConnectionString = True
                    DBExists = True

                Else
                    ' an object name was returned therefore the database is not empty
                    GlobalVariables.ValidSQLConnectionString = False
                End If
            Catch ex As Exception
                GlobalVariables.StopInstall = True
                Cursor.Current = Cursors.Default
                MsgBox("The Database is not empty or does not exist.  Please clear all objects from the database " & ControlChars.CrLf & "or alternatively allow the installer to create a new database." & ControlChars.CrLf & ex.Message)
            Finally
                sqlconn.Dispose()
                sqlconn = Nothing
            End Try
        End If
        Return DBExists
    End Function

    ''' <summary>
    ''' Runs every file in one subfolder of the package in the order Array.Sort gives their names,
    ''' so file names set the execution order. With 1_a.sql, 2_b.sql and 10_c.sql the order is 1_a,
    ''' 10_c, 2_b, so numeric prefixes need equal widths. The first failing script ends the folder,
    ''' and the method returns False with StopInstall set.
    ''' </summary>
    Private Function InstallDB_ReadFilesandRunScripts(ExtractItem As String) As Boolean
        Dim Success = False
        Try
            Dim SearchForFolder As String = System.IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, GlobalVariables.ZipArchiveName)

            If System.IO.Directory.Exists(System.IO.Path.Combine(SearchForFolder, ExtractItem)) Then
                Dim di As New IO.DirectoryInfo(System.IO.Path.Combine(SearchForFolder, ExtractItem))
                Dim aryFi As IO.FileInfo() = di.GetFiles
                Dim fi As IO.FileInfo

                ' fill an array so we can sort the file list alphabetically
                Dim listOfFiles = New String() {}
                For Each fi In aryFi
                    ' Only names are collected for sorting; the folder path is joined back on when
                    ' each script runs.
                    listOfFiles = listOfFiles.Concat(New String() {fi.Name}).ToArray
                Next
                Array.Sort(listOfFiles)

                For Each fileName In listOfFiles
                    If RunSQLscript(GlobalVariables.DatabaseName, di.ToString & "\" & fileName) = False Then
                        ' RunSQLscript has already shown its own message; this throw turns the
                        ' failure into a False return, and the handler below adds a second,
                        ' general message.
                        Throw New System.Exception
                    End If
                Next
            End If
        Catch ex As Exception
            GlobalVariables.StopInstall = True
            Cursor.Current = Cursors.Default
            MsgBox("There was a problem reading / executing database scripts." & ControlChars.CrLf & ex.Message)
            Return False
        End Try
        Success = True
        Return Success
    End Function

    ''' <summary>
    ''' Reads the whole file and executes it through an SMO ServerConnection, whose ExecuteNonQuery
    ''' splits the text on GO separators, so one script may hold several batches. Once StopInstall
    ''' is set, it does nothing and returns False.
    ''' </summary>
    Private Function RunSQLscript(DatabaseName As String, FileandPath As String) As Boolean
        Dim Success = False
        If GlobalVariables.StopInstall = False Then
            Try
                Cursor.Current = Cursors.WaitCursor
                Dim sqlconn As New SqlClient.SqlConnection

                ' Open Sql Script
                Dim sqlScript As String = System.IO.File.ReadAllText(FileandPath)
                Dim connection As New Microsoft.Data.SqlClient.SqlConnection(SQLConnectionString(DatabaseName))

                ' Create an SMO connection to the instance
                Dim serverConnection As New Microsoft.SqlServer.Management.Common.ServerConnection(connection)

                ' Server object based on the ServerConnection
                Dim server As New Microsoft.SqlServer.Management.Smo.Server(serverConnection)
                server.ConnectionContext.ExecuteNonQuery(sqlScript)
                ' clear variables
                serverConnection = Nothing
                connection = Nothing
                Success = True
            Catch ex As Exception
                GlobalVariables.StopInstall = True
                Cursor.Current = Cursors.Default
                MsgBox("There was a problem running a script." & ControlChars.CrLf & FileandPath & ControlChars.CrLf & ex.Message)
            End Try
        End If
        Return Success

    End Function

    ''' <summary>
    ''' Loads each XML file in Database\Data, in name order, into the table named by the file name
    ''' minus its first five characters and .xml. For example, 0001_Students.xml loads into
    ''' Students. The loop ends at the first failed load; an empty or absent folder returns False.
    ''' </summary>
    Private Function InstallDB_PopulateSQLData() As Boolean
        Dim Success As Boolean = False
        Try
            Dim SearchForFolder As String = System.IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, GlobalVariables.ZipArchiveName)
            Dim PathandFolder As String = "Database\Data"
            Dim TableName As String = ""
            If System.IO.Directory.Exists(System.IO.Path.Combine(SearchForFolder, PathandFolder)) Then

                Dim di As New IO.DirectoryInfo(System.IO.Path.Combine(SearchForFolder, PathandFolder))
                Dim aryFi As IO.FileInfo() = di.GetFiles
                Dim fi As IO.FileInfo

                ' fill an array so we can sort the file list alphabetically
                Dim listOfFiles = New String() {}
                For Each fi In aryFi
                    listOfFiles = listOfFiles.Concat(New String() {fi.Name}).ToArray
                Next
                Array.Sort(listOfFiles)

                For Each fileName In listOfFiles
                    TableName = Mid(fileName, 6)

                    ' Replace is case-sensitive, so a file ending in .XML would keep that suffix
                    ' in the table name.
                    If RunSQLDataLoad(GlobalVariables.DatabaseName, di.ToString & "\" & fileName, TableName.Replace(".xml", "")) Then
                        Success = True
                    Else
                        Success = False
                        Cursor.Current = Cursors.Default
                        Exit For
                    End If
                Next
            End If

        Catch ex As Exception
            GlobalVariables.StopInstall = True
            Cursor.Current = Cursors.Default
            MsgBox("There was a problem reading an xml data file" & ControlChars.CrLf & ex.Message)
        End Try
        Return Success
    End Function

    ''' <summary>
    ''' Reads the XML into a DataSet, uses its first table, and builds a typed DataTable. Column i
    ''' takes the XML column name and the type TableDataTypes reports for database column i, so
    ''' matching is purely by position, and the XML may not have more columns than the table. The
    ''' rows then go to the server in one SqlBulkCopy, which also maps columns by ordinal when no
    ''' mappings are set.
    ''' </summary>
    Private Function RunSQLDataLoad(DatabaseName As String, FilePath As String, tablename As String) As Boolean
        Dim Success = False
        If GlobalVariables.StopInstall = False Then
            Dim filename As String = FilePath
            Dim DataSetFromXml As New DataSet()
            ' The stream is opened before the Try, so a missing or locked file throws out to
            ' InstallDB_PopulateSQLData's handler; once it is open, the Finally closes it on every
            ' path.
            Dim stream As New IO.FileStream(filename, IO.FileMode.Open)
            Try
                DataSetFromXml.ReadXml(stream)

                Dim ArrayOfDataTypes As String() = TableDataTypes(tablename)

                'create a new DataTable and StronglyTyped columns based on the column names and datatypes from above
                Dim dt_StronglyTyped As New DataTable("dt_StronglyTyped")

                For iCounter = 0 To DataSetFromXml.Tables(0).Columns.Count - 1
                    Dim dc_StronglyTypedCol As New DataColumn
                    ' Names such as System.Int32 resolve without an assembly name because they are
                    ' core library types; an XML column beyond the end of the type array throws
                    ' here.
                    dc_StronglyTypedCol.DataType = System.Type.GetType(ArrayOfDataTypes(iCounter).ToString)
                    dc_StronglyTypedCol.ColumnName = DataSetFromXml.Tables(0).Columns(iCounter).ToString
                    dc_StronglyTypedCol.Caption = DataSetFromXml.Tables(0).Columns(iCounter).ToString
                    dc_StronglyTypedCol.ReadOnly = False
                    dt_StronglyTyped.Columns.Add(dc_StronglyTypedCol)
                Next

                ' if the datatype is boolean then convert the column values (Y / N) to True / False
                For columnCounter = 0 To ArrayOfDataTypes.Count - 1
                    If ArrayOfDataTypes(columnCounter).ToString = "System.Boolean" Then
                        DataSetFromXml.Tables(0).Columns(columnCounter).ReadOnly = False
                        For rowCounter = 0 To DataSetFromXml.Tables(0).Rows.Count - 1
                            Select Case (DataSetFromXml.Tables(0).Rows(rowCounter).Item(columnCounter).ToString)
                                Case "Y", "1"
                                    DataSetFromXml.Tables(0).Rows(rowCounter).Item(columnCounter) = "True"
                                Case "N", "0"
                                    DataSetFromXml.Tables(0).Rows(rowCounter).Item(columnCounter) = "False"
                                Case Else
                            End Select
                        Next
                        DataSetFromXml.Tables(0).Columns(columnCounter).ReadOnly = True
                    End If
                Next

                'create a new row based on dt_strongly typed and populate the row with data from dataset_Xml
                'as data is loaded from the xml dataset to dt_stronglytyped each piece of information is validated against the
                'specified datatype.
                Dim currow As DataRow

                ' Adding each ItemArray converts the text values to the column types. The first
                ' value that fails aborts the whole file before any row reaches the server.
                For Each currow In DataSetFromXml.Tables(0).Rows
                    dt_StronglyTyped.Rows.Add(currow.ItemArray)
                Next

                'insert the data to data table via the bulk copy method
                Using sqlconn As New SqlClient.SqlConnection(SQLConnectionString(GlobalVariables.DatabaseName))
                    sqlconn.Open()
                    Using bulkCopy As New SqlClient.SqlBulkCopy(sqlconn)
                        bulkCopy.DestinationTableName = tablename
                        bulkCopy.WriteToServer(dt_StronglyTyped)
                    End Using
                End Using

                Success = True
            Catch ex As Exception
                GlobalVariables.StopInstall = True
                Cursor.Current = Cursors.Default
                MsgBox("There was a problem formatting or loading data into table " & tablename & ControlChars.CrLf & ex.Message)
            Finally
                stream.Close()
            End Try
        End If
        Return Success
    End Function

    ''' <summary>
    ''' Returns .NET type names for a table's columns in column_id order. It maps int, varchar/char,
    ''' decimal, bit and datetime, and falls back to System.String for any other type, such as
    ''' nvarchar or bigint. OBJECT_ID gives NULL for an unknown table, so no rows come back, and the
    ''' array is empty, as it also is after a query error.
    ''' </summary>
    Private Function TableDataTypes(TableName As String) As String()

        Dim DTResults As New DataTable
        Dim arrayOfDatatypes = New String() {}
        ' retrieve table datatypes from the database and send to an array
        Try
            Using sqlconn As New SqlClient.SqlConnection(SQLConnectionString(GlobalVariables.DatabaseName))
                ' get the column datatypes based on the table name               
                Using CheckForDBTable As New SqlClient.SqlCommand("SELECT c.name 'Column Name', t.Name 'Data type' From sys.columns c INNER Join sys.types t ON c.user_type_id = t.user_type_id WHERE c.object_id = OBJECT_ID(@TableName)  ORDER BY c.column_id", sqlconn)
                    CheckForDBTable.CommandType = CommandType.Text
                    CheckForDBTable.Parameters.Add("@TableName", SqlDbType.NVarChar).Value = If(TableName, "")
                    Using adapter As New SqlClient.SqlDataAdapter(CheckForDBTable)
                        Using DTResults
                            adapter.Fill(DTResults)
                        End Using
                    End Using
                End Using
            End Using

            For Each row As DataRow In DTResults.Rows
                ' Only the type in the second result column is used, so the match to XML columns
                ' rests on column order alone.
                Dim DataType = row.ItemArray(1)
                Select Case DataType
                    Case "int"
                        arrayOfDatatypes = arrayOfDatatypes.Concat(New String() {"System.Int32"}).ToArray
                    Case "varchar", "char"
                        arrayOfDatatypes = arrayOfDatatypes.Concat(New String() {"System.String"}).ToArray
                    Case "decimal"
                        arrayOfDatatypes = arrayOfDatatypes.Concat(New String() {"System.Decimal"}).ToArray
                    Case "bit"
                        arrayOfDatatypes = arrayOfDatatypes.Concat(New String() {"System.Boolean"}).ToArray
                    Case "datetime"
                        arrayOfDatatypes = arrayOfDatatypes.Concat(New String() {"System.DateTime"}).ToArray
                    Case Else
                        arrayOfDatatypes = arrayOfDatatypes.Concat(New String() {"System.String"}).ToArray
                End Select

            Next

        Catch ex As Exception
            GlobalVariables.StopInstall = True
            MsgBox("There was a problem establishing datatypes from the database (" & TableName & ")" & ControlChars.CrLf & ex.Message)
        End Try
        Return arrayOfDatatypes
    End Function

#End Region

#Region "Procedures"
    ''' <summary>
    ''' Builds a connection string for the given database from the global server, login and timeout
    ''' settings. A four-part dotted server name, such as an IPv4 address, has three periods and
    ''' gets the Data Source form with Network Library=DBMSSOCN, which selects TCP/IP. A name like
    ''' server.domain.local has two periods and gets the plain Server form. The password is wrapped
    ''' in double quotes with inner quotes doubled, so characters like semicolons in it stay inside
    ''' the value.
    ''' </summary>
    Private Function SQLConnectionString(databasename As String) As String
        Dim Success As Boolean = True
        Dim Result As String = ""

        Dim ServerName As String = GlobalVariables.ServerName
        Dim DBWinAuth As Boolean = GlobalVariables.DBWinAuth
        Dim SQLUsername As String = GlobalVariables.DBUsername
        Dim SQLPassword As String = GlobalVariables.DBPassword
        Dim ConnectionTimeOut = GlobalVariables.Timeout


        If DBWinAuth = True Then
            ' integrated windows authentication for database connection string
            If DBWinAuth = Success Then ' if true
                Dim PeriodsInServerName = ServerName.Split(".").Length - 1 ' Number of splits = number of periods + 1
                If PeriodsInServerName >= 3 Then

                    Result = "Data Source = " & ServerName &
                    ";Network Library=DBMSSOCN" &
                    ";Initial Catalog = " & databasename &
                    ";Trusted_Connection=True" &
                    ";Connect Timeout=" & ConnectionTimeOut & ""
                Else
                    Result = "Server=" & ServerName &
                    ";Database=" & databasename &
                    ";Trusted_Connection=True;" &
                    "Connect Timeout=" & ConnectionTimeOut & ""
                End If


            End If
        Else
            ' sql server account for database connection string

            Dim PeriodsInServerName = ServerName.Split(".").Length - 1 ' Number of splits = number of periods + 1
            If PeriodsInServerName >= 3 Then
                Result = "Data Source = " & ServerName &
                    ";Network Library=DBMSSOCN" &
                    ";Initial Catalog = " & databasename &
                    ";User ID=" & SQLUsername &
                    ";Password=""" & SQLPassword.Replace("""", """""") & """" &
                    ";Connect Timeout=" & ConnectionTimeOut & ""
            Else
                Result = "Server=" & ServerName &
                    ";Database=" & databasename &
                    ";User Id=" & SQLUsername &
                    ";Password=""" & SQLPassword.Replace("""", """""") & """" &
                    ";Connect Timeout=" & ConnectionTimeOut & ""
            End If
        End If
        Return Result
    End Function

    ''' <summary>
    ''' Adds Progress to mProgress, doubled when only one task was selected so that a single task
    ''' still fills the bar: the GUI alone reaches 96, and CleanUp's doubled 2 brings it to 100.
    ''' With both tasks and a new database the total is 48+48+2 = 98, and the "Complete" branch then
    ''' forces 100.
    ''' </summary>
    Private Sub SetProgressBar(Progress As Int32, Message As String)
        lblExtractMessage.Visible = True
        ProgressBar1.Visible = True
        If GlobalVariables.DoGUI And GlobalVariables.DoDatabase Then
            mProgress += Progress
        Else
            mProgress += 2 * Progress
        End If

        ' Setting Value above the bar's Maximum throws, so the running total is capped at the same
        ' 100 used below.
        If mProgress > 100 Then
            mProgress = 100
        End If
        ProgressBar1.Value = mProgress

        lblProgress.Text = Message

        ' Refresh repaints the label immediately rather than waiting for the next paint message.
        lblProgress.Refresh()
        If Message = "Complete" Then
            lblExtractMessage.Text = "Installation Complete"
            ProgressBar1.Value = 100
        End If

    End Sub

#End Region

End Class
