' Lists scheduled import jobs in a grid and reports the latest poll that the import service
' recorded in the JobPoll table. The constructor configures and binds the grid, then fills the two
' poll labels, and Refresh repeats both label updates before reloading the grid. The queue and
' test-email buttons run nothing directly. Each writes a flag, either ReRunNextPoll on the job row
' or a YES system setting, and the prompts tell the user the service acts on it later.
' GetPollInformation and GetPollStatus each query the same PollDetails value separately.
#Region "Imports"

Imports System.Data.SqlClient

#End Region

Public Class JobSchedule

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

        'display
        Dim DS As New DataSourceColumnSpecification()
        ' The grid reads vJobSchedule with the column list from DataSourceColumnSpecification,
        ' sorts by ID and uses JobSchedule_Details for record details. All of these are assigned
        ' before BindGrid is called.
        Me.ExtendedDataGridView1.DataSource = "vJobSchedule"
        Me.ExtendedDataGridView1.ColumnArrayList = DS.JobScheduleColumnList
        Me.ExtendedDataGridView1.DefaultSortOrder = "ID ASC"
        Me.ExtendedDataGridView1.DetailsForm = "JobSchedule_Details"
        Me.ExtendedDataGridView1.ParentGridForm = Me
        Me.ExtendedDataGridView1.BorderStyle = BorderStyle.None
        ExtendedDataGridView1.BindGrid()

        ' The poll text goes in one label, and GetPollStatus then sets the separate status label.
        Me.lblPollInformation.Text = GetPollInformation()
        GetPollStatus()

        ' Only the first 23 characters of the label act as the link, and its LinkData is the
        ' address that lblImportSpecs_LinkClicked opens.
        lblImportSpecs.Links.Add(0, 23, "https://www.producthelp.example/wp-content/uploads/2026/06/OneGrade-Combined-Import-And-Scheduler-Guide.pdf")

        LoadTooltips()

    End Sub

    ''' <summary>
    ''' Returns the poll details with a caption in front, or an empty string when nothing comes
    ''' back, so the label stays blank instead of showing a bare caption.
    ''' </summary>
    Private Function GetPollInformation() As String
        '-----------------------------------------------------------------------------------------------------------------------
        Dim PollInfo As String = ""

        PollInfo = SQLData.GetSingleSQLStringValue("SELECT PollDetails FROM JobPoll WHERE Name = 'OneGradeImportService'")

        ' Len counts Nothing as zero, so a null result also takes the empty branch.
        If Len(PollInfo) > 0 Then
            PollInfo = "Latest Service Poll Information: " & PollInfo
        Else
            PollInfo = ""
        End If

        GetPollInformation = PollInfo
    End Function

    Private Sub GetPollStatus()
        '-----------------------------------------------------------------------------------------------------------------------
        Try

            Dim LatestDateAndTime As String = ""
            Dim LatestPoll As String
            LatestPoll = SQLData.GetSingleSQLStringValue("SELECT PollDetails FROM JobPoll WHERE Name = 'OneGradeImportService'")
            ' In VB a Nothing string also compares equal to "", so a missing JobPoll row takes
            ' this branch too.
            If LatestPoll = "" Then
                lblServiceRunning.Text = "No Service Found"
                lblServiceRunning.ForeColor = Color.Black
            Else
                ' Takes the 19 characters that start at index 18 and parses them with CDate, then
                ' formats them in the current culture. Text shorter than 37 characters, or text
                ' that will not parse, throws and lands in the Catch, which blanks the label in
                ' dark red. For example, a 30-character value throws because 18 + 19 = 37.
                Dim LatestTime As String = CDate(LatestPoll.ToString.Substring(18, 19)).ToString
                LatestDateAndTime = "Latest Response: " & LatestTime
                lblServiceRunning.Text = LatestDateAndTime
                lblServiceRunning.ForeColor = Color.DarkGreen
            End If

        Catch ex As Exception
            lblServiceRunning.Text = ""
            lblServiceRunning.ForeColor = Color.DarkRed
        End Try

    End Sub

    ''' <summary>
    ''' Refreshes in the same order as the constructor: poll text, then status label, then grid
    ''' data.
    ''' </summary>
    Private Sub btnRefresh_Click(sender As Object, e As EventArgs) Handles btnRefresh.Click
        Me.lblPollInformation.Text = GetPollInformation()
        GetPollStatus()
        ExtendedDataGridView1.RefreshGrid()
    End Sub

    ''' <summary>
    ''' Queues the selected job only if its Enabled column converts to True and the user confirms.
    ''' It flags the row and does not run the job here.
    ''' </summary>
    Private Sub btnAddJobToQueue_Click(sender As Object, e As EventArgs) Handles btnAddJobToQueue.Click

        Dim JobName As String = ""

        ' JobName is used only in the messages, while the update is keyed on SelectedRecordID.
        JobName = ExtendedDataGridView1.SelectedCellValue(ExtendedDataGridView1.SelectedRowIndex, "JobName")

        If CBool(SQLData.GetSingleSQLStringValue("SELECT Enabled From JobSchedule WHERE ID = " & ExtendedDataGridView1.SelectedRecordID & "")) Then

            If MsgBox("Add the Selected Job:" & vbCrLf & "'" & JobName & "'" & " to the Queue?" & vbCrLf & "(The Job will run next time the Service is polled.)", vbQuestion + vbOKCancel, "OneGrade") = vbOK Then
                'Run Proc

                Dim dbconstring As New DBConnectionString
                Dim connectionString = dbconstring.DatabaseConnectionString
                Using conn As SqlConnection = New SqlConnection(connectionString)
                    conn.Open()
                    Try
                        Cursor.Current = Cursors.WaitCursor

                        ' Flag the job to run again at the next poll
                        Using cmd As SqlCommand = New SqlCommand("UPDATE JobSchedule SET ReRunNextPoll = 1 WHERE ID = @ID", conn) With {.CommandType = CommandType.Text, .CommandTimeout = CInt(dbconstring.Timeout)}
                            ' The ID is passed as a parameter, and only the ReRunNextPoll column
                            ' is set.
                            cmd.Parameters.AddWithValue("@ID", ExtendedDataGridView1.SelectedRecordID)
                            cmd.ExecuteNonQuery()
                        End Using

                        ' rebind the grid
                        Me.ExtendedDataGridView1.RefreshGrid()


                    Catch ex As Exception
                        ' Errors from the update or the refresh are shown with their stack trace,
                        ' and Using still disposes the connection.
                        ErrMsgbox.Show("There was a problem adding Job:" & vbCrLf & JobName & "to the Queue." & vbCrLf & ex.Message, ex.StackTrace)
                    Finally
                        ' The cursor is restored whether the update succeeded or failed.
                        Cursor.Current = Cursors.Default
                    End Try

                End Using

            Else
                ' Cancelling leaves the row unchanged.
                Exit Sub
            End If

        Else
            MsgBox("The Selected Job:" & vbCrLf & "'" & JobName & "'" & " must be enabled before it is added to the Queue.", vbInformation, "OneGrade")
        End If

    End Sub

    ''' <summary>
    ''' The recipient address is read only for the prompt. The email is requested by setting
    ''' ImportServiceSendTestEmail to YES.
    ''' </summary>
    Private Sub btnSendTestEmail_Click(sender As Object, e As EventArgs) Handles btnSendTestEmail.Click

        Dim EmailAddress As String = ""

        EmailAddress = SQLData.GetSingleSQLStringValue("SELECT SystemSettingValue FROM SystemSettingValue WHERE SystemSettingName = 'ImportServiceEmailToAddress'")

        If MsgBox("Send a test email to " & EmailAddress & " via the Import Service?" & vbCrLf & "(Email Settings are configured on the System Setting Values screen)" & vbCrLf & "Please wait a few minutes for the email to arrive.", vbQuestion + vbOKCancel, "OneGrade") = vbOK Then

            'Run Proc
            Dim dbconstring As New DBConnectionString
            Dim connectionString = dbconstring.DatabaseConnectionString
            Using conn As SqlConnection = New SqlConnection(connectionString)
                conn.Open()
                Try
                    Cursor.Current = Cursors.WaitCursor

                    ' Send a Test Email
                    Using cmd As SqlCommand = New SqlCommand("UPDATE SystemSettingValue SET SystemSettingValue.SystemSettingValue = 'YES' " & _
                                                              "WHERE SystemSettingName = 'ImportServiceSendTestEmail' ", conn) _
                                                              With {.CommandType = CommandType.Text, _
                                                                    .CommandTimeout = CInt(dbconstring.Timeout)}

                        ' Updates every row with that setting name, and if no such row exists
                        ' nothing changes and no error is raised.
                        cmd.ExecuteNonQuery()

                    End Using

                Catch ex As Exception
                    ErrMsgbox.Show("There was a problem setting the ImportServiceSendTestEmail value to YES." & vbCrLf & ex.Message, ex.StackTrace)
                Finally
                    Cursor.Current = Cursors.Default
                End Try
            End Using

        Else
            'action cancelled
        End If

    End Sub

    Private Sub LoadTooltips()
        '-----------------------------------------------------------------------------------------------------------------------
        Dim ToolTip10 As String = "Import Specifications and Job Scheduling Information."
        ' The balloon fades and stays up for 8000 ms, which is 8 seconds, and only the link label
        ' gets a tooltip.
        Const tooltip_display_time_ms As Integer = 8000
        Dim Tips1 As New ToolTip()
        Tips1.IsBalloon = True
        Tips1.UseFading = True
        Tips1.AutoPopDelay = tooltip_display_time_ms
        Tips1.SetToolTip(lblImportSpecs, ToolTip10)

    End Sub

    Private Sub lblImportSpecs_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lblImportSpecs.LinkClicked
        ' Process.Start passes the link data to the shell, so the system's default handler for
        ' that address opens it.
        Process.Start(e.Link.LinkData.ToString())
    End Sub

End Class
