Imports System.ComponentModel
Imports System.Data.SqlClient
Imports ValnoRa

''' <summary>
''' Detail form for the L3VAStudent row selected on the parent L3VAStudent form. It shows that row's
''' names, gender and qualification, searches the Student table for a matching person, and links or
''' unlinks the chosen student through the StudentID and StudentID_PrevAcYr columns. The ID field
''' ties every query on the form to one L3VAStudent row.
''' </summary>
Public Class L3VAStudent_Details

    ''' <summary>
    ''' Student ID from the row last selected in the search grid. ExtendedGridSelectionChanged sets
    ''' it, and btnAssignStudentRef_Click and RecordAudit read it. It stays 0 until a selection
    ''' event has fired.
    ''' </summary>
    Private m_ExtendedDataGridSelectedValue As Integer = 0
    ''' <summary>
    ''' Row index in the parent form's grid. It is re-read before each update so the parent grid can
    ''' be patched or reselected at the right row.
    ''' </summary>
    Private SelectedRowIndex As Integer
    ''' <summary>
    ''' Key of the L3VAStudent row being shown. Load, Back and Next set it from the parent grid.
    ''' Every lookup and update on this form filters on it, so it must be set before BindData or
    ''' IsStudentAssigned runs.
    ''' </summary>
    Private ID As Integer
    ''' <summary>
    ''' StudentID the L3VAStudent row held before an assignment. It is captured just before the
    ''' update so RecordAudit can log both the old and the new value.
    ''' </summary>
    Private m_OldID As String

    ''' <summary>
    ''' Picks up the parent grid's current selection, fills the name boxes, sets the assigned or
    ''' unassigned layout, and loads the qualification.
    ''' </summary>
    Private Sub L3VAStudent_Details_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try

            ' Both values must come from the parent grid before BindData and IsStudentAssigned
            ' run, because those queries use ID.
            SelectedRowIndex = L3VAStudent.ExtendedDataGridView1.SelectedRowIndex
            ID = L3VAStudent.ExtendedDataGridView1.SelectedRecordID

            BindData()
            IsStudentAssigned()

            ' Only load fills the qualification box. BindData, which Back and Next call, fills
            ' only the name and gender boxes.
            txtQualification.Text = SQLData.GetSingleSQLStringValue("Select Qualification " &
                                                                    "FROM vL3VAStudent " &
                                                                    "WHERE ID = " & ID)
            txtForenames.Focus()

        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Switches the form between two layouts. A non-empty StudentRef in the view means the row is
    ''' linked: the search group box is hidden, and the label and Unassign button are shown. An
    ''' empty StudentRef does the reverse. Lookup errors are swallowed, leaving StudentRef empty, so
    ''' a failed query shows the row as unassigned.
    ''' </summary>
    Private Sub IsStudentAssigned()
        Dim StudentRef As String = ""
        Try
            StudentRef = SQLData.GetSingleSQLStringValue("SELECT StudentRef FROM vL3VAStudent WHERE ID = " & ID.ToString())
        Catch ex As Exception

        End Try

        ' Len returns 0 for Nothing as well as for an empty string, so a NULL result also takes
        ' the unassigned branch.
        If Len(StudentRef) > 0 Then
            GroupBox1.Visible = False
            lblStudentInformation.Visible = True
            btnUnAssign.Visible = True
            lblStudentInformation.Text = "This record is assigned to StudentRef " & StudentRef.ToString
        Else
            GroupBox1.Visible = True
            lblStudentInformation.Visible = False
            btnUnAssign.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' After a Yes confirmation, clears both link columns on the current row. It then patches the
    ''' parent grid's cells in place instead of re-querying, and flashes a success message. If the
    ''' answer is No, or ConnectionOK is False, nothing is written and no message appears.
    ''' </summary>
    Private Sub btnUnAssign_Click(sender As Object, e As EventArgs) Handles btnUnAssign.Click
        Try
            ' DBConnectionString supplies both the connection string and the ConnectionOK flag
            ' checked before writing.
            Dim ConnectionString As DBConnectionString = New DBConnectionString()
            Dim DatabaseConnectionString As String = ConnectionString.DatabaseConnectionString

            Dim StudentRef As String = ""

            ' This value is fetched only for the wording of the confirmation prompt.
            StudentRef = SQLData.GetSingleSQLStringValue("SELECT StudentRef FROM vL3VAStudent WHERE ID = " & ID.ToString())

            Dim res = MsgBox("Do you wish to UnAssign the StudentRef " & StudentRef & " from the record?", vbYesNo + vbQuestion, "Update L3VA Student record?")

            If res = MsgBoxResult.Yes Then
                If ConnectionString.ConnectionOK = True Then
                    Try
                        Using SQLConnection = New SqlConnection(DatabaseConnectionString)
                            ' Both columns are set to NULL because an assignment fills one or the
                            ' other, depending on whether the academic years match (see
                            ' btnAssignStudentRef_Click).
                            Using SQLCommand = New SqlCommand("UPDATE L3VAStudent " &
                                                              "SET StudentID = NULL, StudentID_PrevAcYr = NULL " &
                                                              "WHERE ID = @ID", SQLConnection)

                                SQLCommand.Parameters.Add("@ID", SqlDbType.Int)
                                SQLCommand.Parameters("@ID").Value = ID
                                SQLCommand.CommandType = CommandType.Text
                                SQLConnection.Open()
                                SQLCommand.ExecuteNonQuery()
                                SQLConnection.Close()
                            End Using
                        End Using

                        ' The label stays up for 4000 ms. TimerDisplay_Tick then hides it and
                        ' stops the timer.
                        TimerDisplay.Interval = 4000
                        lblSaveInfo.Text = "Student UnAssigned Successfully"
                        lblSaveInfo.Visible = True
                        TimerDisplay.Enabled = True

                        ' The parent selection is re-read here so the cell updates below hit the
                        ' row currently selected there.
                        SelectedRowIndex = L3VAStudent.ExtendedDataGridView1.SelectedRowIndex

                        ' The parent grid is updated in memory only. The column names "StudentRef"
                        ' and "StudentAcYr" must match that grid's columns, or the display goes
                        ' stale until it is next bound.
                        L3VAStudent.ExtendedDataGridView1.UpdateValue(SelectedRowIndex, "StudentRef", "")
                        L3VAStudent.ExtendedDataGridView1.UpdateValue(SelectedRowIndex, "StudentAcYr", "")

                        ' Re-checks the database, which now shows the search group box again.
                        IsStudentAssigned()

                    Catch ex As Exception
                        ErrMsgbox.Show(ex.Message, ex.StackTrace)
                    Finally
                        ' This only drops the local reference. The connection itself is closed by
                        ' the Using blocks.
                        ConnectionString = Nothing
                    End Try
                End If
            End If

            ' Runs whatever the user answered, so the layout always matches the database. After a
            ' successful unassign it runs a second time.
            IsStudentAssigned()

        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Re-enables the parent form before closing. The parent is evidently disabled while this form
    ''' is open, since both close paths turn it back on.
    ''' </summary>
    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Try
            L3VAStudent.Enabled = True
            Me.Close()
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Covers closing through the title bar or Alt+F4. After btnClose the parent is simply enabled
    ''' a second time.
    ''' </summary>
    Private Sub L3VAStudent_Details_Closing(sender As Object, e As CancelEventArgs) Handles MyBase.Closing
        Try
            L3VAStudent.Enabled = True
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Keeps the form's top-left corner at no less than (30, 45) while the main tab control is on
    ''' the primary screen. For example, a drag to (10, 100) is moved to (30, 100). Setting Location
    ''' raises Move again, but that second pass finds the values in range and leaves them.
    ''' </summary>
    Private Sub L3VAStudent_Details_Move(sender As Object, e As EventArgs) Handles MyBase.Move
        Try
            If Screen.FromControl(Main.TabControl1).Primary Then
                Dim X As Integer = Me.Location.X
                Dim Y As Integer = Me.Location.Y
                If X < 30 Then X = 30
                If Y < 45 Then Y = 45
                Me.Location = New Point(X, Y)
            End If
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Steps the parent grid back one row, reloads ID from it, and rebinds the name boxes.
    ''' </summary>
    Private Sub btnBack_Click(sender As Object, e As EventArgs) Handles btnBack.Click
        Try

            L3VAStudent.ExtendedDataGridView1.MoveBackRecord(True)
            SelectedRowIndex = L3VAStudent.ExtendedDataGridView1.SelectedRowIndex
            ID = L3VAStudent.ExtendedDataGridView1.SelectedRecordID
            BindData()

            ' The search results and enrolments belonged to the previous record. Hiding them, and
            ' the assign button, keeps a stale student from being linked to the newly shown row.
            ExtendedDataGridView1.Visible = False
            lblStudentEnrolment.Visible = False
            DetailsDataGrid2.Visible = False
            btnAssignStudentRef.Visible = False

            IsStudentAssigned()

        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Same as btnBack_Click, but steps the parent grid forward.
    ''' </summary>
    Private Sub btnNext_Click(sender As Object, e As EventArgs) Handles btnNext.Click
        Try
            ' After the move, the row index and record ID are read back from the parent grid, so
            ' this form follows wherever that grid lands.
            L3VAStudent.ExtendedDataGridView1.MoveNextRecord(True)
            SelectedRowIndex = L3VAStudent.ExtendedDataGridView1.SelectedRowIndex
            ID = L3VAStudent.ExtendedDataGridView1.SelectedRecordID
            BindData()

            ExtendedDataGridView1.Visible = False
            lblStudentEnrolment.Visible = False
            DetailsDataGrid2.Visible = False
            btnAssignStudentRef.Visible = False

            IsStudentAssigned()

        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Fills the forename, surname and gender boxes with three separate single-value lookups. A
    ''' lookup failure leaves the boxes empty instead of raising an error. The values are trimmed so
    ''' padding does not end up in the LIKE filters built by btnSearch_Click.
    ''' </summary>
    Private Sub BindData()
        Dim Forenames As String = ""
        Dim Surname As String = ""
        Dim gender As String = ""

        Try
            Forenames = SQLData.GetSingleSQLStringValue("Select Distinct Forenames " &
                                                            "FROM vL3VAStudent " &
                                                            "WHERE ID = " & ID)
            Surname = SQLData.GetSingleSQLStringValue("Select Distinct Surname " &
                                                        "FROM vL3VAStudent " &
                                                        "WHERE ID = " & ID)
            gender = SQLData.GetSingleSQLStringValue("Select Distinct Gender " &
                                                        "FROM vL3VAStudent " &
                                                        "WHERE ID = " & ID)
        Catch ex As Exception

        End Try

        txtForenames.Text = Trim(Forenames)
        txtSurname.Text = Trim(Surname)
        txtGender.Text = Trim(gender)
        txtForenames.Focus()

        ' Pressing Enter in the edited name boxes then runs the student search.
        Me.AcceptButton = btnSearch

    End Sub

    ''' <summary>
    ''' Searches the Student table for candidates to link, and does nothing unless ID is positive.
    ''' The filter always restricts by academic year and adds LIKE filters for any surname or
    ''' forenames typed. The grid's visibility and the enrolment panel depend on whether any rows
    ''' come back.
    ''' </summary>
    Private Sub btnSearch_Click(sender As Object, e As EventArgs) Handles btnSearch.Click
        Try
            If ID > 0 Then

                Dim Where As String = ""
                ' The L3VA row's academic year is the anchor for the year filter below.
                Dim AcademicYearID As String = SQLData.GetSingleSQLStringValue("Select Distinct AcademicYearID " &
                                                                                "FROM vL3VAStudent " &
                                                                                "WHERE ID = " & ID.ToString)

                ' When checked, the search covers the L3VA row's year and every year whose [ORDER]
                ' is not greater. For example, if that year's ORDER is 5, years with ORDER 1 to 5
                ' are searched. Otherwise only the exact year is searched.
                If chkAllAcYears.Checked Then

                    'Show all students in or earlier than the selected Academic Year for the person selected from the L3VA list
                    Where = "AcademicYearID IN (SELECT AcademicYearID FROM AcademicYear WHERE [ORDER] <= (SELECT [ORDER] FROM AcademicYear WHERE AcademicYearID = '" & AcademicYearID & "')) "

                Else
                    Where = "AcademicYearID = '" & AcademicYearID & "'"
                End If

                If Not String.IsNullOrWhiteSpace(txtSurname.Text) Then
                    Dim txt As String = Trim(txtSurname.Text)
                    ' Apostrophes in the surname become the % wildcard, so O'Neil is searched as
                    ' LIKE '%O%Neil%'.
                    Where = Where & "AND Surname LIKE '%" & txt.Replace("'", "%") & "%' "
                End If

                If Not String.IsNullOrWhiteSpace(txtForenames.Text) Then
                    ' Apostrophes in the forenames are doubled instead, so D'Arcy is matched
                    ' literally.
                    Where = Where & "AND Forenames LIKE '%" & Trim(txtForenames.Text).Replace("'", "''") & "%' "
                End If

                ' The grid's data source, column list and WhereClause must all be set before
                ' BindGrid reads them.
                Dim dcs As New DataSourceColumnSpecification

                ExtendedDataGridView1.DataSource = "Student"
                ExtendedDataGridView1.ColumnArrayList = dcs.vStudent_L3VAStudent_DetailsColumnList
                ExtendedDataGridView1.WhereClause = Where
                ExtendedDataGridView1.BindGrid()
                ExtendedDataGridView1.Visible = True

                ' The enrolment grid and the assign button appear only when at least one candidate
                ' was found.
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
    ''' Records the chosen candidate's Student ID, which is what the assign button will use. It also
    ''' loads that student's enrolments from vEnrolment into the lower grid so the user can confirm
    ''' the match.
    ''' </summary>
    Private Sub ExtendedGridSelectionChanged(ByVal SelectedID As Integer) Handles ExtendedDataGridView1.ExtendedGridSelectionChanged
        Try

            Dim dcs As New DataSourceColumnSpecification

            DetailsDataGrid2.DataSource = "vEnrolment"
            DetailsDataGrid2.ColumnArrayList = dcs.vEnrolment_L3VAStudent_DetailsColumnList
            m_ExtendedDataGridSelectedValue = SelectedID

            DetailsDataGrid2.WhereClause = "StudentID = " & SelectedID
            DetailsDataGrid2.BindGrid()

        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Links the selected student to the current L3VAStudent row. The link is refused if that
    ''' student is already linked to any L3VAStudent row with the same qualification, in either link
    ''' column. If the academic years of the two rows match, the link goes into StudentID. Otherwise
    ''' it goes into StudentID_PrevAcYr, and the other column is set to NULL. The checkbox extends
    ''' the update to every same-person row in that year.
    ''' </summary>
    Private Sub btnAssignStudentRef_Click(sender As Object, e As EventArgs) Handles btnAssignStudentRef.Click
        Try
            ' This is 0 if no row has been selected in the search grid since the form opened.
            Dim StudentID As Integer = m_ExtendedDataGridSelectedValue
            Dim StudentRef As String = SQLData.GetSingleSQLStringValue("SELECT StudentRef " &
                                                                        "FROM Student " &
                                                                        "WHERE ID = " & StudentID.ToString)

            Try
                ' The previous link is captured for the audit entry. If the lookup fails, m_OldID
                ' keeps whatever it held before.
                m_OldID = SQLData.GetSingleSQLStringValue("SELECT StudentID " &
                                                                        "FROM L3VAStudent " &
                                                                        "WHERE ID = " & ID.ToString)
            Catch ex As Exception

            End Try


            Dim l3vaAcademicYearID As String = SQLData.GetSingleSQLStringValue("SELECT DISTINCT AcademicYearID " &
                                                                        "FROM vL3VAStudent " &
                                                                        "WHERE ID = " & ID.ToString)

            Dim StudentAcademicYearID As String = SQLData.GetSingleSQLStringValue("SELECT AcademicYearID " &
                                                                        "FROM Student " &
                                                                        "WHERE ID = " & StudentID.ToString)

            Dim L3VAQualification As String = SQLData.GetSingleSQLStringValue("SELECT Qualification " &
                                                                        "FROM vL3VAStudent " &
                                                                        "WHERE ID = " & ID.ToString)

            ' Looks for any row already linked through the current-year column for this
            ' qualification. This includes the current row, so re-linking the same student to it
            ' is also refused.
            Dim l3vaID As String = SQLData.GetSingleSQLStringValue("SELECT StudentID " &
                                                                            "FROM L3VAStudent " &
                                                                            "WHERE StudentID = " & Trim(StudentID.ToString) & " AND Qualification = '" & Trim(L3VAQualification.ToString).Replace("'", "''") & "'")

            ' The same check for the previous-year column.
            Dim l3vaStudentID_PrevAcYr As String = SQLData.GetSingleSQLStringValue("SELECT StudentID_PrevAcYr " &
                                                                            "FROM L3VAStudent " &
                                                                            "WHERE StudentID_PrevAcYr = " & Trim(StudentID.ToString) & " AND Qualification = '" & Trim(L3VAQualification.ToString).Replace("'", "''") & "'")

            Dim ConnectionString As DBConnectionString = New DBConnectionString()
            Dim DatabaseConnectionString As String = ConnectionString.DatabaseConnectionString

            ' Both lookups coming back empty means the student is free for this qualification, so
            ' the assignment may go ahead.
            If Len(l3vaID) = 0 And Len(l3vaStudentID_PrevAcYr) = 0 Then

                Dim res = MsgBox("Do you wish to assign the record with the selected student:  " & vbCrLf & Trim(StudentRef.ToString) & "?", vbYesNo + vbQuestion, "Update L3VAStudent record?")

                If res = MsgBoxResult.Yes Then
                    If ConnectionString.ConnectionOK = True Then
                        Try

                            Using SQLConnection = New SqlConnection(DatabaseConnectionString)
                                ' The year IDs are compared as strings. Equal years give a
                                ' current-year link; different years give a previous-year link.
                                If l3vaAcademicYearID = StudentAcademicYearID Then
                                    If chkAssignAllRecsForStudent.Checked = True Then
                                        ' The subquery T takes the current row's year, surname,
                                        ' forenames and gender. The join then selects every
                                        ' L3VAStudent row in that year with equal values. ISNULL
                                        ' maps NULL to a single quote on both sides, so two NULL
                                        ' genders count as equal. Qualification is not part of the
                                        ' join, so the person's rows for all qualifications in
                                        ' that year are updated.
                                        Using SQLCommand = New SqlCommand("UPDATE L3VAStudent SET StudentID = @StudentID, StudentID_PrevAcYr = NULL 
                                                                    FROM L3VAStudent 
                                                                    WHERE ID IN
			                                                                    (	SELECT ID 
				                                                                    FROM L3VAStudent 
				                                                                    INNER JOIN (SELECT AcademicYearID, Surname, Forenames, Gender FROM L3VAStudent WHERE AcademicYearID = @AcademicYearID_L3VAStudent AND ID = @ID) T
				                                                                    ON ISNULL(L3VAStudent.Surname,'''') = ISNULL(T.Surname,'''') AND ISNULL(L3VAStudent.Forenames,'''') = ISNULL(T.Forenames,'''') AND ISNULL(L3VAStudent.Gender,'''') = ISNULL(T.Gender,'''') AND L3VAStudent.AcademicYearID = T.AcademicYearID
			                                                                    )",
                                                                              SQLConnection)

                                            SQLCommand.Parameters.Add("@StudentID", SqlDbType.Int)
                                            SQLCommand.Parameters("@StudentID").Value = StudentID
                                            SQLCommand.Parameters.Add("@AcademicYearID_L3VAStudent", SqlDbType.VarChar)
                                            SQLCommand.Parameters("@AcademicYearID_L3VAStudent").Value = l3vaAcademicYearID
                                            SQLCommand.Parameters.Add("@ID", SqlDbType.Int)
                                            SQLCommand.Parameters("@ID").Value = ID
                                            SQLCommand.CommandType = CommandType.Text
                                            SQLConnection.Open()
                                            SQLCommand.ExecuteNonQuery()
                                            SQLConnection.Close()
                                        End Using

                                    Else

                                        ' Only the current row is linked in this branch.
                                        Using SQLCommand = New SqlCommand("UPDATE L3VAStudent SET StudentID = @StudentID, StudentID_PrevAcYr = NULL FROM L3VAStudent WHERE ID = @ID", SQLConnection)
                                            SQLCommand.Parameters.Add("@StudentID", SqlDbType.Int)
                                            SQLCommand.Parameters("@StudentID").Value = StudentID
                                            SQLCommand.Parameters.Add("@ID", SqlDbType.Int)
                                            SQLCommand.Parameters("@ID").Value = ID
                                            SQLCommand.CommandType = CommandType.Text
                                            SQLConnection.Open()
                                            SQLCommand.ExecuteNonQuery()
                                            SQLConnection.Close()
                                        End Using

                                    End If

                                Else

                                    ' Mirrors the grouped update above, but writes the student
                                    ' into StudentID_PrevAcYr and clears StudentID.
                                    If chkAssignAllRecsForStudent.Checked = True Then
                                        Using SQLCommand = New SqlCommand("UPDATE L3VAStudent SET StudentID = NULL, StudentID_PrevAcYr = @StudentID 
                                                                    FROM L3VAStudent 
                                                                    WHERE ID IN
			                                                                    (	SELECT ID 
				                                                                    FROM L3VAStudent 
				                                                                    INNER JOIN (SELECT AcademicYearID, Surname, Forenames, Gender FROM L3VAStudent WHERE AcademicYearID = @AcademicYearID_L3VAStudent AND ID = @ID) T
				                                                                    ON ISNULL(L3VAStudent.Surname,'''') = ISNULL(T.Surname,'''') AND ISNULL(L3VAStudent.Forenames,'''') = ISNULL(T.Forenames,'''') AND ISNULL(L3VAStudent.Gender,'''') = ISNULL(T.Gender,'''') AND L3VAStudent.AcademicYearID = T.AcademicYearID
			                                                                    )",
                                                                              SQLConnection)

                                            SQLCommand.Parameters.Add("@StudentID", SqlDbType.Int)
                                            SQLCommand.Parameters("@StudentID").Value = StudentID
                                            SQLCommand.Parameters.Add("@AcademicYearID_L3VAStudent", SqlDbType.VarChar)
                                            SQLCommand.Parameters("@AcademicYearID_L3VAStudent").Value = l3vaAcademicYearID
                                            SQLCommand.Parameters.Add("@ID", SqlDbType.Int)
                                            SQLCommand.Parameters("@ID").Value = ID
                                            SQLCommand.CommandType = CommandType.Text
                                            SQLConnection.Open()
                                            SQLCommand.ExecuteNonQuery()
                                            SQLConnection.Close()
                                        End Using

                                    Else

                                        ' Single-row previous-year link.
                                        Using SQLCommand = New SqlCommand("UPDATE L3VAStudent SET StudentID_PrevAcYr = @StudentID, StudentID = NULL FROM L3VAStudent WHERE ID = @ID", SQLConnection)
                                            SQLCommand.Parameters.Add("@StudentID", SqlDbType.Int)
                                            SQLCommand.Parameters("@StudentID").Value = StudentID
                                            SQLCommand.Parameters.Add("@ID", SqlDbType.Int)
                                            SQLCommand.Parameters("@ID").Value = ID
                                            SQLCommand.CommandType = CommandType.Text
                                            SQLConnection.Open()
                                            SQLCommand.ExecuteNonQuery()
                                            SQLConnection.Close()
                                        End Using

                                    End If

                                End If


                            End Using

                            ' Must run before RefreshGrid, because RecordAudit reads the parent
                            ' grid's SelectedRecordID, which the rebind resets.
                            RecordAudit()

                            TimerDisplay.Interval = 4000
                            lblSaveInfo.Text = "Student Assigned Successfully"
                            lblSaveInfo.Visible = True
                            TimerDisplay.Enabled = True

                            '(get the selected Row Index before the data grid changes 
                            'and it gets changed to - 1 by the databind during RefreshGrid())
                            SelectedRowIndex = L3VAStudent.ExtendedDataGridView1.SelectedRowIndex

                            ' A full rebind is needed here, unlike in unassign, because the
                            ' grouped update may have changed several rows.
                            L3VAStudent.ExtendedDataGridView1.RefreshGrid()
                            ' Reselects the row index saved above so the parent grid stays on the
                            ' same position.
                            L3VAStudent.ExtendedDataGridView1.SelectRowIndexAfterDelete(SelectedRowIndex)

                            ' Hides the search panel so the same candidate cannot be applied again
                            ' by accident.
                            ExtendedDataGridView1.Visible = False
                            lblStudentEnrolment.Visible = False
                            DetailsDataGrid2.Visible = False
                            btnAssignStudentRef.Visible = False

                            IsStudentAssigned()

                        Catch ex As Exception
                            ErrMsgbox.Show(ex.Message, ex.StackTrace)
                        Finally
                            ConnectionString = Nothing
                        End Try
                    End If
                End If
            Else
                ' Reached when either duplicate check found a link for this student and
                ' qualification.
                MsgBox("The selected Student " & Trim(StudentRef.ToString) & " has already been assigned to an L3VA Student record for the Qualification, so cannot be assigned to another.", vbOKOnly, "L3VA Student")
            End If
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Hides the save message after its interval. It acts once per enable, because the tick handler
    ''' switches it off.
    ''' </summary>
    Friend WithEvents TimerDisplay As New Timer

    Private Sub TimerDisplay_Tick(sender As Object, e As EventArgs) Handles TimerDisplay.Tick
        TimerDisplay.Enabled = False
        lblSaveInfo.Visible = False
    End Sub

    ''' <summary>
    ''' Writes one UPDATE entry for the StudentID field, giving the old and new IDs with readable
    ''' descriptions of the L3VA row and of both students. Any error is swallowed, so a failed audit
    ''' never undoes or reports on the update that has already run.
    ''' </summary>
    Private Sub RecordAudit()
        Try

            Dim StudentID As Integer = m_ExtendedDataGridSelectedValue
            Dim StudentDescription As String = SQLData.GetSingleSQLStringValue("SELECT StudentRef FROM Student WHERE ID = " & StudentID.ToString)
            ' The parent grid's selected record is used here, which is why this method must run
            ' before that grid is refreshed.
            Dim L3VAStudentID As Integer = L3VAStudent.ExtendedDataGridView1.SelectedRecordID
            ' Builds text of the form "year, forenames surname gender, qualification". ISNULL
            ' keeps one NULL column from blanking the whole string.
            Dim L3VAStudentDescription As String = SQLData.GetSingleSQLStringValue("SELECT ISNULL(AcademicYearID,'') + ', ' + ISNULL(Forenames,'') + ' ' + ISNULL(Surname,'') + ' ' + ISNULL(Gender,'') + ', ' + ISNULL(Qualification,'') FROM L3VAStudent WHERE ID = " & L3VAStudentID.ToString)

            Dim newStudent As String = ""
            If String.IsNullOrWhiteSpace(StudentID.ToString) Then
                newStudent = ""
            Else
                newStudent = SQLData.GetSingleSQLStringValue("SELECT ISNULL(AcademicYearID,'') + ', ' + ISNULL(StudentRef,'') + ', ' + ISNULL(Forenames,'') + ' ' + ISNULL(Surname,'') FROM Student WHERE ID = " & StudentID.ToString)
            End If

            Dim oldStudent As String

            ' An empty previous link gives an empty description for the old student.
            If String.IsNullOrWhiteSpace(m_OldID.ToString) Then
                oldStudent = ""
            Else
                oldStudent = SQLData.GetSingleSQLStringValue("SELECT ISNULL(AcademicYearID,'') + ', ' + ISNULL(StudentRef,'') + ', ' + ISNULL(Forenames,'') + ' ' + ISNULL(Surname,'') FROM Student WHERE ID = " & m_OldID.ToString)
            End If

            ' The old value is the StudentID captured before the update. The new value is the ID
            ' selected in the search grid, even when the link was actually written to
            ' StudentID_PrevAcYr.
            AuditTrail.WriteToAuditTrail("UPDATE", "L3VAStudent", L3VAStudentID, L3VAStudentDescription, "StudentID", m_OldID.ToString, StudentID.ToString, oldStudent, newStudent)
        Catch ex As Exception

        End Try
    End Sub
End Class
