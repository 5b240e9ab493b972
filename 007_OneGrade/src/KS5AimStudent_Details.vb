''' <summary>
''' A form for one KS5Aim record, chosen on the parent KS5AimStudent grid, that lets the user search
''' Student records and link a student to the record or unlink one. Load, Back and Next read the
''' parent grid's selected row and record ID into ID. BindData then fills the name boxes, and
''' IsStudentAssigned switches between the search group and the assigned-student label. A search
''' binds ExtendedDataGridView1. Selecting a row there stores the student ID and loads that
''' student's enrolments, and btnAssignStudentRef writes the link, records an audit entry and
''' patches the parent grid's cells directly. The parent form is re-enabled whenever this form
''' closes.
''' </summary>
Public Class KS5AimStudent_Details
    ''' <summary>
    ''' Set only by ExtendedGridSelectionChanged, so it stays 0 until a search result row is
    ''' selected; both the assign handler and RecordAudit read it.
    ''' </summary>
    Dim m_ExtendedDataGridSelectedValue As Integer = 0 'to hold selected ID
    ''' <summary>
    ''' Row index in the parent grid, re-read just before each UpdateValue call so cell edits land
    ''' on the row selected there at that moment.
    ''' </summary>
    Dim SelectedRowIndex As Integer
    ''' <summary>
    ''' The KS5Aim record ID that every query and update on this form filters on; it changes only on
    ''' Load, Back and Next.
    ''' </summary>
    Dim ID As Integer
    ''' <summary>
    ''' StudentID held by the record before an assignment, captured in btnAssignStudentRef_Click so
    ''' RecordAudit can describe the old value.
    ''' </summary>
    Dim m_OldID As String

    ''' <summary>
    ''' The form takes its record from the parent grid's current selection, so a row must be
    ''' selected there first; CInt throws on a non-numeric SelectedRecordID and the Catch reports
    ''' it.
    ''' </summary>
    Private Sub L3VAStudent_Details_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        Try
            SelectedRowIndex = KS5AimStudent.ExtendedDataGridView1.SelectedRowIndex
            ID = CInt(KS5AimStudent.ExtendedDataGridView1.SelectedRecordID)
            Call BindData()
            Call IsStudentAssigned()
            txtForenames.Focus()
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub


    ''' <summary>
    ''' A non-empty StudentRef hides the search group and shows the unassign button and info label.
    ''' An empty one, or a query failure swallowed by the empty Catch, shows the search group
    ''' instead.
    ''' </summary>
    Private Sub IsStudentAssigned()
        Dim sStudentRef As String = ""
        Try
            sStudentRef = SQLData.GetSingleSQLStringValue("SELECT StudentRef FROM vKS5AimStudent WHERE ID = " & ID.ToString)
        Catch ex As Exception

        End Try
        ' Len returns 0 for Nothing as well as for an empty string, so both count as unassigned.
        If Len(sStudentRef) > 0 Then
            GroupBox1.Visible = False
            lblStudentInformation.Visible = True
            btnUnAssign.Visible = True
            lblStudentInformation.Text = "This record is assigned to StudentRef " & sStudentRef.ToString
        Else
            GroupBox1.Visible = True
            lblStudentInformation.Visible = False
            btnUnAssign.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Clears both StudentID and StudentID_PrevAcYr, so the record is unlinked whichever column
    ''' held the student.
    ''' </summary>
    Private Sub btnUnAssign_Click(sender As System.Object, e As System.EventArgs) Handles btnUnAssign.Click
        Try
            Dim oConnStr As New DBConnectionString
            Dim sConnStr As String = oConnStr.DatabaseConnectionString

            Dim sStudentRef As String = ""
            ' Fetched only to name the student in the confirmation prompt.
            sStudentRef = SQLData.GetSingleSQLStringValue("SELECT StudentRef FROM vKS5AimStudent WHERE ID = " & ID.ToString)

            If MsgBox("Do you wish to UnAssign the StudentRef " & sStudentRef & " from the record?", vbQuestion + vbYesNo, "Update KS5Aim record?") = vbYes Then
                ' When ConnectionOK is False nothing is written and no message is shown.
                If oConnStr.ConnectionOK Then
                    Try

                        Using cnnUpdateKS5Aim As New SqlClient.SqlConnection(sConnStr)
                            Using cmdUpdateKS5Aim As New SqlClient.SqlCommand("UPDATE KS5Aim SET StudentID = NULL, StudentID_PrevAcYr = NULL " &
                                                                            "WHERE ID = @ID", cnnUpdateKS5Aim)

                                ' The record ID goes in as a typed Int parameter rather than being
                                ' joined into the SQL text.
                                cmdUpdateKS5Aim.Parameters.Add("@ID", SqlDbType.Int)
                                cmdUpdateKS5Aim.Parameters("@ID").Value = ID

                                cmdUpdateKS5Aim.CommandType = CommandType.Text
                                cnnUpdateKS5Aim.Open()
                                cmdUpdateKS5Aim.ExecuteNonQuery()
                                cnnUpdateKS5Aim.Close()
                            End Using
                        End Using

                        ' Shows the result label for four seconds; TimerDisplay_Tick hides it
                        ' again.
                        TimerDisplay.Interval = 4000
                        lblSaveInfo.Text = "Student UnAssigned Successfully"
                        lblSaveInfo.Visible = True
                        TimerDisplay.Enabled = True

                        ' The parent grid's cells are edited in place rather than rebound, so the
                        ' parent shows the blank StudentRef without querying again.
                        SelectedRowIndex = KS5AimStudent.ExtendedDataGridView1.SelectedRowIndex
                        KS5AimStudent.ExtendedDataGridView1.UpdateValue(SelectedRowIndex, "StudentRef", "")
                        KS5AimStudent.ExtendedDataGridView1.UpdateValue(SelectedRowIndex, "StudentRefAcYr", "")

                        Call IsStudentAssigned()

                    Catch ex As Exception
                        ErrMsgbox.Show(ex.Message, ex.StackTrace)
                    Finally
                        oConnStr = Nothing
                    End Try
                End If
            End If
            ' Runs whether or not the user confirmed, so the form's state always matches the
            ' database; after a successful unassign it runs a second time.
            Call IsStudentAssigned()

        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try

    End Sub

    ''' <summary>
    ''' The Closing handler also re-enables the parent, so this line and that one cover both the
    ''' Close button and other ways of closing.
    ''' </summary>
    Private Sub btnClose_Click(sender As System.Object, e As System.EventArgs) Handles btnClose.Click
        Try
            KS5AimStudent.Enabled = True
            Me.Close()

        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Closing also fires for the title-bar close button, which never goes through btnClose_Click.
    ''' </summary>
    Private Sub KS5AimStudent_Details_Closing(sender As System.Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        Try
            KS5AimStudent.Enabled = True
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' On the primary screen the form's top-left corner is held at no less than (30, 45); dragging
    ''' it to (10, 100), for example, puts it back at (30, 100).
    ''' </summary>
    Private Sub KS5AimStudent_Details_Move(sender As Object, e As System.EventArgs) Handles Me.Move
        Try
            ' The screen is chosen by where Main.TabControl1 sits; on any other screen the
            ' position is left alone.
            If System.Windows.Forms.Screen.FromControl(Main.TabControl1).Primary Then
                Dim Xpos As Integer = Me.Location.X
                Dim Ypos As Integer = Me.Location.Y

                If Xpos < 30 Then Xpos = 30
                If Ypos < 45 Then Ypos = 45

                Me.Location = New Point(Xpos, Ypos)

            End If
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub


    ''' <summary>
    ''' Moves the parent's selection, so this form follows the parent grid. It also hides the search
    ''' results and enrolments, which belonged to the previous record.
    ''' </summary>
    Private Sub btnBack_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnBack.Click

        Try

            'move back a record 
            KS5AimStudent.ExtendedDataGridView1.MoveBackRecord(True)
            'get the ID etc
            SelectedRowIndex = KS5AimStudent.ExtendedDataGridView1.SelectedRowIndex
            ID = CInt(KS5AimStudent.ExtendedDataGridView1.SelectedRecordID)
            Call BindData()
            ExtendedDataGridView1.Visible = False
            lblStudentEnrolment.Visible = False
            DetailsDataGrid2.Visible = False
            btnAssignStudentRef.Visible = False

            Call IsStudentAssigned()

        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try

    End Sub

    ''' <summary>
    ''' Mirrors btnBack_Click in the other direction; the two handlers must be kept in step.
    ''' </summary>
    Private Sub btnNext_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnNext.Click
        Try

            'Move up one record
            KS5AimStudent.ExtendedDataGridView1.MoveNextRecord(True)
            SelectedRowIndex = KS5AimStudent.ExtendedDataGridView1.SelectedRowIndex
            ID = CInt(KS5AimStudent.ExtendedDataGridView1.SelectedRecordID)
            Call BindData()
            ExtendedDataGridView1.Visible = False
            lblStudentEnrolment.Visible = False
            DetailsDataGrid2.Visible = False
            btnAssignStudentRef.Visible = False

            Call IsStudentAssigned()

        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try

    End Sub

    ''' <summary>
    ''' Three separate lookups pre-fill the search boxes from the record. Any failure is swallowed
    ''' by the empty Catch, and the boxes then end up blank. The view's column is Forename, while
    ''' the search filters Student on Forenames.
    ''' </summary>
    Private Sub BindData()
        Dim sForename As String = ""
        Dim sSurname As String = ""
        Dim sGender As String = ""

        Try
            sForename = SQLData.GetSingleSQLStringValue("Select Distinct Forename FROM vKS5AimStudent WHERE ID = " & ID)
            sSurname = SQLData.GetSingleSQLStringValue("Select Distinct Surname FROM vKS5AimStudent WHERE ID = " & ID)
            sGender = SQLData.GetSingleSQLStringValue("Select Distinct Gender FROM vKS5AimStudent WHERE ID = " & ID)
        Catch ex As Exception

        End Try
        txtForenames.Text = Trim(sForename)
        txtSurname.Text = Trim(sSurname)
        txtGender.Text = Trim(sGender)

        txtForenames.Focus()
        ' Pressing Enter in the text boxes then runs the search.
        AcceptButton = btnSearch

    End Sub

    ''' <summary>
    ''' Builds a filter for the Student source from the record's academic year and the three text
    ''' boxes; with ID 0 or below nothing happens.
    ''' </summary>
    Private Sub btnSearch_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSearch.Click
        Try
            If ID > 0 Then
                Dim sWhereClause As String = ""
                Dim savcYr As String = SQLData.GetSingleSQLStringValue("Select Distinct AcademicYearID FROM vKS5AimStudent WHERE ID = " & ID.ToString)


                ' The subquery selects every year whose [ORDER] is at or below that of the
                ' record's year, so earlier years are searched as well as the record's own.
                If chkAllAcYears.Checked = True Then
                    sWhereClause = "AcademicYearID IN (SELECT AcademicYearID FROM AcademicYear WHERE [ORDER] <= (SELECT [ORDER] FROM AcademicYear WHERE AcademicYearID = '" & savcYr.Replace("'", "''") & "')) "
                Else
                    sWhereClause = "AcademicYearID = '" & savcYr.Replace("'", "''") & "'"
                End If


                ' The year clause always comes first, so each name filter can begin with AND.
                ' Apostrophes in the surname become % wildcards: O'Neil is matched as LIKE
                ' '%O%Neil%'.
                If Not String.IsNullOrWhiteSpace(txtSurname.Text) Then
                    Dim surname As String = Trim(txtSurname.Text)
                    sWhereClause = sWhereClause & "AND Surname LIKE '%" & surname.Replace("'", "%") & "%' "
                End If
                If Not String.IsNullOrWhiteSpace(txtForenames.Text) Then
                    ' Here, and for gender, apostrophes are doubled so they are matched literally.
                    sWhereClause = sWhereClause & "AND Forenames LIKE '%" & Trim(txtForenames.Text).Replace("'", "''") & "%' "
                End If

                If Not String.IsNullOrWhiteSpace(txtGender.Text) Then
                    sWhereClause = sWhereClause & "AND Gender LIKE '%" & Trim(txtGender.Text).Replace("'", "''") & "%' "
                End If
                Dim oDSCS As New DataSourceColumnSpecification


                ' The grid builds its query from DataSource, ColumnArrayList and WhereClause, so
                ' all three are set before BindGrid.
                ExtendedDataGridView1.DataSource = "Student"
                ExtendedDataGridView1.ColumnArrayList = oDSCS.vStudent_L3VAStudent_DetailsColumnList
                ExtendedDataGridView1.WhereClause = sWhereClause
                ExtendedDataGridView1.BindGrid()
                ExtendedDataGridView1.Visible = True
                ' The enrolment grid and the assign button appear only when the search returns
                ' rows.
                If ExtendedDataGridView1.RowCount > 0 Then
                    lblStudentEnrolment.Visible = True
                    DetailsDataGrid2.Visible = True
                    btnAssignStudentRef.Visible = True
                Else
                    lblStudentEnrolment.Visible = False
                    DetailsDataGrid2.Visible = False
                    btnAssignStudentRef.Visible = False
                End If

            End If
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub


    ''' <summary>
    ''' Raised when a search result row is selected. SelectedID is a Student ID: it is kept for
    ''' assignment and used to filter vEnrolment.
    ''' </summary>
    Private Sub ExtendedGridSelectionChanged(ByVal SelectedID As Integer) Handles ExtendedDataGridView1.ExtendedGridSelectionChanged
        Try
            Dim oDSCS As New DataSourceColumnSpecification

            DetailsDataGrid2.DataSource = "vEnrolment"
            DetailsDataGrid2.ColumnArrayList = oDSCS.vEnrolment_L3VAStudent_DetailsColumnList
            m_ExtendedDataGridSelectedValue = SelectedID
            DetailsDataGrid2.WhereClause = "StudentID = " & SelectedID
            DetailsDataGrid2.BindGrid()

        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    Private Sub btnAssignStudentRef_Click(sender As Object, e As EventArgs) Handles btnAssignStudentRef.Click
        Try

            ' If no result row has been selected, this is 0.
            Dim StudentID As Integer = CInt(m_ExtendedDataGridSelectedValue)
            Dim StudentRef As String = SQLData.GetSingleSQLStringValue("SELECT StudentRef FROM Student WHERE ID = " & StudentID.ToString)

            Try
                ' Errors are swallowed here, leaving m_OldID as it was before.
                m_OldID = SQLData.GetSingleSQLStringValue("SELECT StudentID FROM vKS5AimStudent WHERE ID = " & ID.ToString)

            Catch ex As Exception

            End Try

            ' Comparing the record's year with the student's year decides which KS5Aim column
            ' receives the link.
            Dim sAcYear_Record As String = SQLData.GetSingleSQLStringValue("SELECT DISTINCT AcademicYearID FROM vKS5AimStudent WHERE ID = " & ID.ToString)
            Dim sAcYear_Student As String = SQLData.GetSingleSQLStringValue("SELECT AcademicYearID FROM Student WHERE ID = " & StudentID.ToString)

            Dim sQualNumber As String = SQLData.GetSingleSQLStringValue("SELECT QualificationNumber FROM KS5Aim WHERE ID = " & ID.ToString)

            'Does a KS5Aim record exist which has the StudentID assigned AND the same Qualification Number? IF so it means a student cannot be assigned
            Dim sExisting_StudentID As String = SQLData.GetSingleSQLStringValue("SELECT StudentID FROM KS5Aim WHERE StudentID = " & Trim(StudentID.ToString) & " AND QualificationNumber = '" & Trim(sQualNumber.ToString).Replace("'", "''") & "'")
            ' Checks the prior-year column too. A student already linked through either column to
            ' any KS5Aim record with the same QualificationNumber is refused, and that includes
            ' this record.
            Dim sExisting_StudentID_prevAcYear As String = SQLData.GetSingleSQLStringValue("SELECT StudentID_PrevAcYr FROM KS5Aim WHERE StudentID_PrevAcYr = " & Trim(StudentID.ToString) & " AND QualificationNumber = '" & Trim(sQualNumber.ToString).Replace("'", "''") & "'")

            Dim ConnValues As New DBConnectionString

            Dim sConnStr As String = ConnValues.DatabaseConnectionString

            ' Assignment goes ahead only when neither check finds an existing link.
            If Len(sExisting_StudentID) = 0 And Len(sExisting_StudentID_prevAcYear) = 0 Then
                If MsgBox("Do you wish to assign the record with the selected student: " & vbCrLf & Trim(StudentRef.ToString) & "?", vbQuestion + vbYesNo, "Update KS5Aim record?") = vbYes Then
                    If ConnValues.ConnectionOK Then
                        Try

                            Using cnnUpdateStudent As New SqlClient.SqlConnection(sConnStr)
                                ' Equal year strings write the student to StudentID and clear
                                ' StudentID_PrevAcYr. Differing years write it to
                                ' StudentID_PrevAcYr and clear StudentID, so only one column ever
                                ' holds the link.
                                If sAcYear_Record = sAcYear_Student Then
                                    Using cmdUpdateKS5Aim As New SqlClient.SqlCommand("UPDATE KS5Aim " &
                                                                                       "SET StudentID = @StudentID, " &
                                                                                       "StudentID_PrevAcYr = NULL " &
                                                                                       "FROM KS5Aim WHERE ID = @ID", cnnUpdateStudent)

                                        cmdUpdateKS5Aim.Parameters.Add("@StudentID", SqlDbType.Int)
                                        cmdUpdateKS5Aim.Parameters("@StudentID").Value = StudentID

                                        cmdUpdateKS5Aim.Parameters.Add("@ID", SqlDbType.Int)
                                        cmdUpdateKS5Aim.Parameters("@ID").Value = ID

                                        cmdUpdateKS5Aim.CommandType = CommandType.Text
                                        cnnUpdateStudent.Open()
                                        cmdUpdateKS5Aim.ExecuteNonQuery()
                                        cnnUpdateStudent.Close()
                                    End Using
                                Else
                                    Using cmdUpdateKS5Aim As New SqlClient.SqlCommand("UPDATE KS5Aim " &
                                                                                       "SET StudentID_PrevAcYr = @StudentID, " &
                                                                                       "StudentID = NULL " &
                                                                                       "FROM KS5Aim WHERE ID = @ID", cnnUpdateStudent)

                                        cmdUpdateKS5Aim.Parameters.Add("@StudentID", SqlDbType.Int)
                                        cmdUpdateKS5Aim.Parameters("@StudentID").Value = StudentID

                                        cmdUpdateKS5Aim.Parameters.Add("@ID", SqlDbType.Int)
                                        cmdUpdateKS5Aim.Parameters("@ID").Value = ID

                                        cmdUpdateKS5Aim.CommandType = CommandType.Text
                                        cnnUpdateStudent.Open()
                                        cmdUpdateKS5Aim.ExecuteNonQuery()
                                        cnnUpdateStudent.Close()
                                    End Using
                                End If
                            End Using

                            ' Runs after the update is written. RecordAudit reads m_OldID set
                            ' above and swallows its own errors, so a failed audit leaves the
                            ' update in place and shows nothing.
                            Call RecordAudit()

                            'Need to update the values in the grid
                            TimerDisplay.Interval = 4000
                            lblSaveInfo.Text = "Student Assigned Successfully"
                            lblSaveInfo.Visible = True
                            TimerDisplay.Enabled = True

                            SelectedRowIndex = KS5AimStudent.ExtendedDataGridView1.SelectedRowIndex
                            ' StudentRefAcYr gets the student's year, which in the prior-year case
                            ' differs from the record's own year.
                            KS5AimStudent.ExtendedDataGridView1.UpdateValue(SelectedRowIndex, "StudentRef", StudentRef.ToString)
                            KS5AimStudent.ExtendedDataGridView1.UpdateValue(SelectedRowIndex, "StudentRefAcYr", sAcYear_Student.ToString)
                            Call IsStudentAssigned()

                            ' On success the search results are hidden, since the record is now
                            ' shown as assigned.
                            ExtendedDataGridView1.Visible = False
                            lblStudentEnrolment.Visible = False
                            DetailsDataGrid2.Visible = False
                            btnAssignStudentRef.Visible = False


                        Catch ex As Exception
                            ErrMsgbox.Show(ex.Message, ex.StackTrace)
                        Finally
                            ConnValues = Nothing
                        End Try
                    End If
                End If
            Else
                ' Reached when either duplicate check found a link, before any prompt is shown.
                MsgBox("The selected Student " & Trim(StudentRef.ToString) & " has already been assigned to a KS5Aim Student record for the Qualification, so cannot be assigned to another.", vbOKOnly, "KS5Aim")
            End If
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Created in code and declared WithEvents so the Handles clause on TimerDisplay_Tick can bind
    ''' to it.
    ''' </summary>
    Friend WithEvents TimerDisplay As System.Windows.Forms.Timer = New Timer

    ''' <summary>
    ''' Disabling on the first tick makes the timer one-shot for each message.
    ''' </summary>
    Private Sub TimerDisplay_Tick(sender As Object, e As EventArgs) Handles TimerDisplay.Tick
        TimerDisplay.Enabled = False
        lblSaveInfo.Visible = False
    End Sub

    ''' <summary>
    ''' Builds readable descriptions of the record and of the old and new students, then writes one
    ''' UPDATE audit entry for KS5Aim.StudentID. Any error is silently ignored.
    ''' </summary>
    Private Sub RecordAudit()
        Try

            Dim StudentID As Integer = CInt(m_ExtendedDataGridSelectedValue)
            Dim StudentRef As String = SQLData.GetSingleSQLStringValue("SELECT StudentRef FROM Student WHERE ID = " & StudentID.ToString)

            ' Reads the parent's selected record rather than ID; the two agree as long as the
            ' parent's selection has not moved since this form loaded it.
            Dim AuditRecordID As Integer = CInt(KS5AimStudent.ExtendedDataGridView1.SelectedRecordID)
            ' Each column is wrapped in ISNULL so a single NULL does not turn the whole
            ' concatenated description into NULL.
            Dim AuditAcYr As String = SQLData.GetSingleSQLStringValue("SELECT ISNULL(AcademicYearID,'') + ', ' + ISNULL(Forename,'') + ' ' + ISNULL(Surname,'') + ' ' + ISNULL(Gender,'') + ', ' + ISNULL(QualificationNumber,'') FROM KS5Aim WHERE ID = " & AuditRecordID.ToString)

            Dim AuditDescription As String = ""
            Dim AuditNewVal As String = ""
            ' An Integer's text is never blank, so the Else lookup runs even when StudentID is 0.
            If String.IsNullOrWhiteSpace(StudentID.ToString) Then
                AuditNewVal = ""
            Else
                AuditNewVal = SQLData.GetSingleSQLStringValue("SELECT ISNULL(AcademicYearID,'') + ', ' + ISNULL(StudentRef,'') + ', ' + ISNULL(Forenames,'') + ' ' + ISNULL(Surname,'') FROM Student WHERE ID = " & StudentID.ToString)
            End If

            Dim AuditOldVal As String

            ' A blank m_OldID, meaning the record had no student before, gives an empty old
            ' description.
            If String.IsNullOrWhiteSpace(m_OldID.ToString) Then
                AuditOldVal = ""
            Else
                AuditOldVal = SQLData.GetSingleSQLStringValue("SELECT ISNULL(AcademicYearID,'') + ', ' + ISNULL(StudentRef,'') + ', ' + ISNULL(Forenames,'') + ' ' + ISNULL(Surname,'') FROM Student WHERE ID = " & m_OldID.ToString)
            End If

            AuditTrail.WriteToAuditTrail("UPDATE", "KS5Aim", AuditRecordID, AuditAcYr, "StudentID", m_OldID.ToString, StudentID.ToString,
                                         AuditOldVal, AuditNewVal)
        Catch ex As Exception

        End Try
    End Sub


End Class
