Imports System.IO
Imports System.IO.Compression

Public Class Main
    '
    'Form load event
    Private Sub Main_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            ' The Next button doubles as Start on the first page. The Next handler sets its text
            ' back to "Next >>".
            btnNext.Text = "Start"
            btnNext.Enabled = True
            lblExtractMessage.Visible = True
            lblExtractMessage.Text = "Please press Start to begin..."
            ' mStep drives the Select Case in both button handlers. Every value assigned must
            ' match a Case string exactly or the click does nothing.
            mStep = "Start"
        Catch ex As Exception
            lblMessage.Text = "There was a problem starting the Installer" & vbCrLf &
                                ex.Message
        End Try
    End Sub
    '
    'Main form helper variable for recording which step the 
    'installer is currently on, so it knows where to go when
    'the user presses the Back button
    Private mStep As String
    '
    'Function to extract the install files from the zip file.
    'Updates a progress bar as it extracts the files - this proved
    'to be important as it makes sure that the installer doesn't
    'crash out in a lengthy extract process.
    Private Function ExtractFiles() As String
        ' An empty string means success. The caller tests Len = 0, so any failure must leave a
        ' non-empty message.
        Dim msg As String = ""
        '
        'Set the cursor to the waiting cursor
        Cursor.Current = Cursors.WaitCursor
        Try
            'Set extract message to the user
            lblExtractMessage.Text = "Extracting installation files.  Please wait..."
            ' Extraction runs on the UI thread, so without Refresh the new text would not paint
            ' until the click handler returns.
            lblExtractMessage.Refresh()
            ProgressBar1.Visible = True
            '
            'Determine the folder to extract to and the zip file name
            Dim LocalFolder As String = AppDomain.CurrentDomain.BaseDirectory
            Dim strZipArchiveName As String = Path.Combine(LocalFolder, GlobalVariables.ZipArchiveName + ".zip")
            Dim strExtractedFilesName As String = Path.Combine(LocalFolder, GlobalVariables.ZipArchiveName)
            '
            'Find out how many entries there are in the archive (so we can see when it completes)
            Dim iEntryTotal As Integer = 0
            Dim Entry As ZipArchiveEntry
            Dim iEntryCount As Integer = 0
            '
            'The archive takes a while to start up, so it's important to warn the user before
            'the process begins, otherwise they may think their program has hung and abort it.
            Using fZip As ZipArchive = ZipFile.OpenRead(strZipArchiveName)
                For Each Entry In fZip.Entries()
                    iEntryTotal += 1
                Next
            End Using
            ' Keeps the percentage division below from ever dividing by zero.
            If iEntryTotal = 0 Then iEntryTotal = 1
            '
            '(Re)Create a directory for the extracted files
            If Directory.Exists(strExtractedFilesName) Then
                Directory.Delete(strExtractedFilesName, True)
            End If
            Do
            Loop Until Not Directory.Exists(strExtractedFilesName) 'make sure folder has been deleted
            Directory.CreateDirectory(strExtractedFilesName)
            Do
            Loop Until Directory.Exists(strExtractedFilesName) 'make sure folder has been created
            '
            'Extract the files and folders to the extract directory
            If Directory.Exists(strExtractedFilesName) Then
                '
                'Open the zip archive for reading, create the folder structure
                'first and then the files
                Using fZipArchive As ZipArchive = ZipFile.OpenRead(strZipArchiveName)
                    'create the folder structure first
                    For Each Entry In fZipArchive.Entries
                        'If the entry is a folder the length of the name will be 0
                        If Len(Entry.Name) = 0 Then
                            'This entry is a folder, so just create the folder
                            Directory.CreateDirectory(EntryTargetPath(LocalFolder, Entry.FullName))
                        End If
                    Next
                End Using
                '
                'Now that the folder structure is created, extract the files.....
                Using fZipArchive As ZipArchive = ZipFile.OpenRead(strZipArchiveName)
                    ' Targets are resolved against LocalFolder. Files land in the recreated folder
                    ' only when entry paths begin with that folder's name.
                    For Each Entry In fZipArchive.Entries
                        'If the entry is a folder the length of the name will be 0
                        If Len(Entry.Name) = 0 Then
                            'This entry is a folder, it has already been created
                        Else
                            '
                            'This entry is a file, so extract it to the local folder
                            ZipFileExtensions.ExtractToFile(Entry, EntryTargetPath(LocalFolder, Entry.FullName))
                        End If
                        iEntryCount += 1
                        ' Folder entries are counted too, so the bar reaches 100 on the last
                        ' entry. Worked example: 37 of 150 entries gives 24.67, which CInt rounds
                        ' to 25. The count never exceeds the total, so the value stays within
                        ' 0..100.
                        ProgressBar1.Value = CInt((iEntryCount / iEntryTotal) * 100)
                    Next
                End Using
            End If
        Catch ex As Exception
            ' Every exception, including an entry outside the folder, ends extraction here.
            ' Entries already written stay on disk.
            msg = "There was a problem extracting the files." & vbCrLf & ex.Message
        Finally
            'Reset the cursor
            Cursor.Current = Cursors.Default
        End Try
        Return msg
    End Function
    '
    'Resolves the output path of an archive entry and makes sure it lies within the base folder
    Private Function EntryTargetPath(baseFolder As String, entryName As String) As String
        ' GetFullPath resolves ".." and "." segments, so the containment check below runs on the
        ' final path rather than on the raw entry name.
        Dim basePath As String = Path.GetFullPath(baseFolder)
        If Not basePath.EndsWith(Path.DirectorySeparatorChar.ToString()) Then
            basePath &= Path.DirectorySeparatorChar
        End If
        Dim targetPath As String = Path.GetFullPath(Path.Combine(basePath, entryName))
        ' Appending the trailing separator keeps the prefix test from accepting a sibling folder.
        ' With base "C:\App", the entry "..\App2\x.dll" resolves to "C:\App2\x.dll", which starts
        ' with "C:\App" but not with "C:\App\". The IOException is caught in ExtractFiles and
        ' becomes the returned error message.
        If Not targetPath.StartsWith(basePath, StringComparison.OrdinalIgnoreCase) Then
            Throw New IOException("The archive entry '" & entryName & "' lies outside the extraction folder.")
        End If
        Return targetPath
    End Function
    '
    'Method for handling hitting the Next / Finish buttons
    Private Sub btnNext_Click(sender As Object, e As EventArgs) Handles btnNext.Click
        btnNext.Text = "Next >>"
        ' The Next text is reset before each step, so only the steps that set "Finish" or "Close"
        ' change it again.
        btnNext.Visible = True  'necessary as sometimes the button is hidden on confirmation page - re-show it for next steps.
        '
        'take action based on which step we are moving from
        Select Case mStep
            Case "Start"
                '
                'User has pressed Start button, so begin the process
                '
                'Extract the installation files from the zip file
                Dim extractmsg As String = ""
                extractmsg = ExtractFiles()
                lblExtractMessage.Visible = False
                ProgressBar1.Visible = False
                ' On failure Next is hidden and mStep stays "Start". The message is the only
                ' outcome and there is no retry from this form.
                If Len(extractmsg) = 0 Then
                    'If nothing was returned from extract process, we are OK to continue
                    ProgressBar1.Visible = False
                    btnNext.Enabled = False
                    Step1_InstallUpgrade1.Visible = True
                    ' Every page is placed at the same point and size, and only one page is made
                    ' visible at a time.
                    Step1_InstallUpgrade1.Location = New Point(10, 10) 'this is top -left corner of page
                    Step1_InstallUpgrade1.Size = New Size(600, 250)
                    PictureBox1.Visible = False
                    mStep = "Step1_InstallUpgrade"
                Else
                    lblMessage.Visible = True
                    lblMessage.Text = extractmsg
                    btnNext.Visible = False
                End If
                Exit Sub
            Case "Step1_InstallUpgrade"
                Step1_InstallUpgrade1.Visible = False
                Step2_SelectElements1.Visible = True
                Step2_SelectElements1.Location = New Point(10, 10)
                Step2_SelectElements1.Size = New Size(600, 250)
                mStep = "Step2_SelectElements"
                btnBack.Visible = True
                ' With nothing selected, Next stays disabled and the step ends here before any
                ' later handling.
                If GlobalVariables.DoDatabase = False AndAlso GlobalVariables.DoGUI = False Then
                    'Dont let the user go any further!
                    btnNext.Enabled = False
                    Exit Sub
                End If
            Case "Step2_SelectElements"
                ' These three blocks cover the three valid combinations. With neither element
                ' chosen, none matches and mStep stays unchanged.
                If GlobalVariables.DoDatabase = True And GlobalVariables.DoGUI = True Then
                    'go to database step next
                    Step2_SelectElements1.Visible = False
                    Step3_Database1.Visible = True
                    Step3_Database1.Location = New Point(10, 10)
                    Step3_Database1.Size = New Size(600, 250)
                    mStep = "Step3_Database"
                    btnNext.Enabled = False
                End If
                If GlobalVariables.DoDatabase = True And GlobalVariables.DoGUI = False Then
                    'go to database step next
                    Step2_SelectElements1.Visible = False
                    Step3_Database1.Visible = True
                    Step3_Database1.Location = New Point(10, 10)
                    Step3_Database1.Size = New Size(600, 250)
                    mStep = "Step3_Database"
                    btnNext.Enabled = False
                End If
                If GlobalVariables.DoGUI = True And GlobalVariables.DoDatabase = False Then
                    'Go to gui step next
                    Step2_SelectElements1.Visible = False
                    Step3_GUI1.Visible = True
                    Step3_GUI1.Location = New Point(10, 10)
                    Step3_GUI1.Size = New Size(600, 250)
                    mStep = "Step3_GUI"
                End If
            Case "Step3_Database"
                '
                'Is a fresh install, so check that folder is OK and create folder if need be
                '
                Dim msg As String = ""
                '
                'Check the folder location for the database
                Dim foldermsg As String = ""
                Dim foldervalidmsg As String = ""
                ' This reads the DBAlreadyExists value stored before this page's checkbox is
                ' copied in below. When it is True, both folder checks are skipped and both
                ' messages stay empty.
                If GlobalVariables.DBAlreadyExists = False Then
                    '
                    'Validate folder path
                    foldervalidmsg = ValidateStep.ValidateFolderPath(Step3_Database1.txtDBFolderLocation.Text)
                    '
                    'Check if DB folder exists and if not, attempt to create it
                    If GlobalVariables.CreateDBFolder Then
                        foldermsg = ValidateStep.CreateFolderIfNotExists(Step3_Database1.txtDBFolderLocation.Text)
                    End If
                End If
                ' A folder creation error is reported ahead of a path validation error. Values are
                ' only saved when both messages are empty.
                If Len(foldermsg) = 0 Then
                    If Len(foldervalidmsg) = 0 Then
                        '
                        'It's OK to pitch in, save the vars
                        GlobalVariables.DatabaseFolder = Trim(Step3_Database1.txtDBFolderLocation.Text)
                        GlobalVariables.DatabaseName = Trim(Step3_Database1.txtDatabase.Text)
                        GlobalVariables.ServerName = Trim(Step3_Database1.txtServer.Text)
                        ' The user name and password are stored untrimmed, unlike the folder,
                        ' database and server names.
                        GlobalVariables.DBUsername = Step3_Database1.txtUserName.Text
                        GlobalVariables.DBPassword = Step3_Database1.txtPassword.Text
                        GlobalVariables.DBWinAuth = Step3_Database1.chkWinAuth.Checked
                        GlobalVariables.Timeout = Step3_Database1.txttimeout.Text
                        GlobalVariables.DBAlreadyExists = Step3_Database1.chkEmptyDBalreadyexists.Checked
                        '
                        'Only continue if the connection string is valid
                        If GlobalVariables.ValidSQLConnectionString Then
                            '
                            'Connection string OK, so go to next step
                            '
                            'Which screen to go to next?
                            If GlobalVariables.DoGUI = True Then
                                '
                                'DB done, do GUI 
                                Step3_Database1.Visible = False
                                Step3_GUI1.Visible = True
                                Step3_GUI1.Location = New Point(10, 10)
                                Step3_GUI1.Size = New Size(600, 250)
                                mStep = "Step3_GUI"
                            Else
                                'only DB done - show confirm page as last step
                                Step3_Database1.Visible = False
                                Step4_Confirm1.Visible = True
                                Step4_Confirm1.Location = New Point(10, 10)
                                Step4_Confirm1.Size = New Size(600, 250)
                                mStep = "Step4_Confirm"
                                Step4_Confirm1.ShowConfirmation()
                                btnNext.Text = "Finish"
                            End If
                        End If
                    Else
                        'Folder path validation not passed
                        msg = foldervalidmsg
                        MsgBox(msg)
                    End If
                Else
                    'Folder creation failed
                    msg = foldermsg
                    MsgBox(msg)
                End If
            Case "Step3_GUI"
                Dim foldermsg As String = ""
                Dim foldervalidmsg As String = ""
                '
                'Check if GUI folder exists and if not, attempt to create it
                foldermsg = ValidateStep.CreateFolderIfNotExists(Step3_GUI1.txtGUIFolderLocation.Text)
                '
                'Validate folder path
                foldervalidmsg = ValidateStep.ValidateFolderPath(Step3_GUI1.txtGUIFolderLocation.Text)
                If Len(foldermsg) = 0 Then
                    If Len(foldervalidmsg) = 0 Then
                        '
                        'Folder path is OK, so save global var that holds the folder path 
                        GlobalVariables.GUIFolder = Step3_GUI1.txtGUIFolderLocation.Text
                        '
                        'Go to last step
                        Step3_GUI1.Visible = False
                        Step4_Confirm1.Visible = True
                        Step4_Confirm1.Location = New Point(10, 10)
                        Step4_Confirm1.Size = New Size(600, 250)
                        mStep = "Step4_Confirm"
                        Step4_Confirm1.ShowConfirmation()
                        btnNext.Text = "Finish"
                    Else
                        'Folder path validation not passed
                        MsgBox(foldervalidmsg)
                    End If
                Else
                    'Folder creation failed
                    MsgBox(foldermsg)
                End If
            Case "Step4_Confirm"
                ' Back is hidden from here on, so once installs start the earlier pages cannot be
                ' revisited.
                btnBack.Visible = False
                Step4_Confirm1.Visible = False
                Step5_Finish1.Visible = True
                Step5_Finish1.Location = New Point(10, 10)
                Step5_Finish1.Size = New Size(600, 250)
                mStep = "Step5_Finish"
                '
                'Do the installations
                If (GlobalVariables.DoGUI = True) And (GlobalVariables.StopInstall = False) Then Step5_Finish1.InstallGUI()
                If (GlobalVariables.DoDatabase = True) And (GlobalVariables.StopInstall = False) Then Step5_Finish1.InstallDB()
                '
                'Cleanup - delete temp files etc
                Step5_Finish1.CleanUp()
                btnNext.Text = "Close"
            Case "Step5_Finish"
                Application.Exit()
        End Select
    End Sub
    '
    'Method for handling hitting the Back Button
    Private Sub btnBack_Click(sender As Object, e As EventArgs) Handles btnBack.Click
        ' The button is shown on entry, but the Step2 branch hides it again on the first page.
        btnBack.Visible = True  'Always show this button as user can go from step 1 - > 2
        btnNext.Text = "Next >>"
        btnNext.Visible = True  'necessary as sometimes the button is hidden on confirmation page - re-show it for next steps.
        '
        'take action based on which step we are moving from
        Select Case mStep
            Case "Step4_Confirm"
                ' The Back path mirrors the forward path. With both elements chosen, confirmation
                ' was reached from the GUI page, so Back returns there.
                If GlobalVariables.DoDatabase = True And GlobalVariables.DoGUI = True Then
                    Step4_Confirm1.Visible = False
                    Step3_GUI1.Visible = True
                    Step3_GUI1.Location = New Point(10, 10)
                    Step3_GUI1.Size = New Size(600, 250)
                    mStep = "Step3_GUI"
                End If
                If GlobalVariables.DoDatabase = True And GlobalVariables.DoGUI = False Then
                    Step4_Confirm1.Visible = False
                    Step3_Database1.Visible = True
                    Step3_Database1.Location = New Point(10, 10)
                    Step3_Database1.Size = New Size(600, 250)
                    mStep = "Step3_Database"
                End If
                If GlobalVariables.DoGUI = True And GlobalVariables.DoDatabase = False Then
                    Step4_Confirm1.Visible = False
                    Step3_GUI1.Visible = True
                    Step3_GUI1.Location = New Point(10, 10)
                    Step3_GUI1.Size = New Size(600, 250)
                    mStep = "Step3_GUI"
                    Exit Sub
                End If
            Case "Step3_GUI"
                If GlobalVariables.DoDatabase = True Then
                    Step3_GUI1.Visible = False
                    Step3_Database1.Visible = True
                    Step3_Database1.Location = New Point(10, 10)
                    Step3_Database1.Size = New Size(600, 250)
                    mStep = "Step3_Database"
                Else
                    Step3_GUI1.Visible = False
                    Step2_SelectElements1.Visible = True
                    Step2_SelectElements1.Location = New Point(10, 10)
                    Step2_SelectElements1.Size = New Size(600, 250)
                    mStep = "Step2_SelectElements"
                End If
            Case "Step3_Database"
                Step3_Database1.Visible = False
                Step2_SelectElements1.Visible = True
                Step2_SelectElements1.Location = New Point(10, 10)
                Step2_SelectElements1.Size = New Size(600, 250)
                mStep = "Step2_SelectElements"
                ' A choice was already made on the selection page, so Next is enabled when
                ' returning to it.
                btnNext.Enabled = True
            Case "Step2_SelectElements"
                Step2_SelectElements1.Visible = False
                Step1_InstallUpgrade1.Visible = True
                Step1_InstallUpgrade1.Location = New Point(10, 10)
                Step1_InstallUpgrade1.Size = New Size(600, 250)
                mStep = "Step1_InstallUpgrade"
                btnBack.Visible = False
                ' On the first page Next is enabled only in "Install" mode. Otherwise it keeps its
                ' current state.
                If GlobalVariables.InstallMode = "Install" Then
                    btnNext.Enabled = True
                End If
        End Select
    End Sub
End Class
