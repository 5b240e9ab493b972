' Shows the details of the record selected in L3VAStudentMappingInformation's grid and lets the
' user attach a qualification to one of that student's enrolments. Load, Back and Next read the
' parent grid's selected row index and record ID, and BindData then fills the qualification and
' student text boxes and this form's enrolment grid. Assigning sets the selected enrolment's
' QualificationID to the QualificationLookup row matching the parent row's "Qualification" cell.
' It then writes an audit entry, briefly shows a confirmation label, refreshes the parent grid and
' rebinds. SelectedRowIndex, ID, StudentID and m_OldID carry state between these steps, and the
' parent form is re-enabled when this one closes.
Imports System.ComponentModel
Imports System.Data.SqlClient

Public Class L3VAStudentMappingInformation_Details
    Dim m_ExtendedDataGridSelectedValue As Integer = 0
    ''' <summary>
    ''' Row index in the parent grid; BindData and both assignment steps read cells of this row, so
    ''' it must be set before they run.
    ''' </summary>
    Dim SelectedRowIndex As Integer
    ''' <summary>
    ''' Record ID of the parent row, used to query vL3VAStudent and to reselect the row after the
    ''' parent grid is refreshed.
    ''' </summary>
    Dim ID As Integer
    ''' <summary>
    ''' Set by BindData from the parent row's StudentID cell; the assign step reuses it for the
    ''' student name.
    ''' </summary>
    Dim StudentID As Integer
    ''' <summary>
    ''' QualificationID the enrolment had before the update, read by the assign step and consumed by
    ''' RecordAudit.
    ''' </summary>
    Dim m_OldID As String
    ''' <summary>
    ''' One-shot timer that hides lblSaveInfo after the interval the assign step gives it.
    ''' </summary>
    Friend WithEvents TimerDisplay As New Timer

    Private Sub L3VAStudent_Details_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            ' The parent's selection is read before BindData because BindData works from
            ' SelectedRowIndex and ID.
            SelectedRowIndex = L3VAStudentMappingInformation.ExtendedDataGridView1.SelectedRowIndex
            ID = L3VAStudentMappingInformation.ExtendedDataGridView1.SelectedRecordID
            BindData()
            ExtendedDataGridView1.Focus()
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Try
            ' The parent form is re-enabled here and again in Closing, so it also comes back when
            ' the window is closed another way.
            L3VAStudentMappingInformation.Enabled = True
            Me.Close()
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    Private Sub L3VAStudentMappingInformation_Details_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        Try
            L3VAStudentMappingInformation.Enabled = True
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    Private Sub L3VAStudentMappingInformation_Details_Move(sender As Object, e As EventArgs) Handles Me.Move
        Try
            ' On the primary screen the window's top-left corner is kept at least at (30,45); for
            ' example, dragging it to (10,100) places it at (30,100).
            If Screen.FromControl(Main.TabControl1).Primary Then
                Dim xPos As Integer = Me.Location.X
                Dim yPos As Integer = Me.Location.Y
                If xPos < 30 Then xPos = 30
                If yPos < 45 Then yPos = 45
                Me.Location = New Point(xPos, yPos)
            End If
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    Private Sub btnBack_Click(sender As Object, e As EventArgs) Handles btnBack.Click
        Try
            ' Moving the parent grid changes its selection, so the index and ID are read again
            ' before rebinding to show the new row.
            L3VAStudentMappingInformation.ExtendedDataGridView1.MoveBackRecord(True)
            SelectedRowIndex = L3VAStudentMappingInformation.ExtendedDataGridView1.SelectedRowIndex
            ID = L3VAStudentMappingInformation.ExtendedDataGridView1.SelectedRecordID
            BindData()
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    Private Sub btnNext_Click(sender As Object, e As EventArgs) Handles btnNext.Click
        Try
            L3VAStudentMappingInformation.ExtendedDataGridView1.MoveNextRecord(True)
            SelectedRowIndex = L3VAStudentMappingInformation.ExtendedDataGridView1.SelectedRowIndex
            ID = L3VAStudentMappingInformation.ExtendedDataGridView1.SelectedRecordID
            BindData()
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    Private Sub BindData()
        Dim CurrentQual As String = ""
        Dim Student As String = ""
        ' An empty StudentID cell means the parent row has no student, so the details group is
        ' hidden and the information label is shown instead.
        If Len(L3VAStudentMappingInformation.ExtendedDataGridView1.SelectedCellValue(SelectedRowIndex, "StudentID")) > 0 Then
            GroupBox1.Visible = True
            lblStudentMappingInformation.Visible = False
            StudentID = L3VAStudentMappingInformation.ExtendedDataGridView1.SelectedCellValue(SelectedRowIndex, "StudentID")
            ' Lookup failures are ignored and leave the text boxes blank.
            Try
                ' ISNULL on each part stops one null column from turning the whole concatenated
                ' text into NULL.
                CurrentQual = SQLData.GetSingleSQLStringValue("Select ISNULL(Qualification,'') + ' ' + ISNULL(QualificationName,'') + ' ' + ISNULL(SubjectName,'') + ' ' + ISNULL(Cohort,'') FROM vL3VAStudent WHERE ID = " & ID) 'Qualification
                Student = SQLData.GetSingleSQLStringValue("SELECT ISNULL(Forenames,'') + ' ' + ISNULL(Surname,'') + ' ' + '(' + ISNULL(StudentRef,'') + ')' FROM Student WHERE ID = " & StudentID.ToString)
            Catch ex As Exception
                'Do Nothing
            End Try
            txtCurrentQualification.Text = CurrentQual
            txtStudentName.Text = Student
            'Setup Grid
            Dim WhereClause As String
            WhereClause = ""
            ' The enrolment grid is limited to this student's rows in vEnrolment.
            WhereClause = "StudentID = " & StudentID.ToString
            Dim ADSC As New DataSourceColumnSpecification
            ExtendedDataGridView1.DataSource = "vEnrolment"
            'ColumnArraylist
            ExtendedDataGridView1.ColumnArrayList = ADSC.vEnrolment_L3VAStudent_DetailsColumnList
            'Where Clause
            ExtendedDataGridView1.WhereClause = WhereClause
            ExtendedDataGridView1.BindGrid()
            ExtendedDataGridView1.Visible = True
            ' The assign button is offered only when the student has at least one enrolment to
            ' assign to.
            If ExtendedDataGridView1.RowCount > 0 Then
                btnAssignLearningAim.Visible = True
                lblNoRecsInformation.Visible = False
            Else
                btnAssignLearningAim.Visible = False
                lblNoRecsInformation.Visible = True
            End If
        Else
            GroupBox1.Visible = False
            lblStudentMappingInformation.Visible = True
            lblStudentMappingInformation.BringToFront()
        End If

    End Sub

    Private Sub btnAssignLearningAim_Click(sender As Object, e As EventArgs) Handles btnAssignLearningAim.Click
        Try
            'Get Enrolment ID
            Dim EnrolmentID As Integer
            ' The target enrolment is the row selected in this form's grid, not in the parent
            ' grid.
            EnrolmentID = ExtendedDataGridView1.SelectedRecordID
            'Get old ID value
            Try
                ' The current QualificationID is captured before the update so RecordAudit can log
                ' the old value.
                m_OldID = SQLData.GetSingleSQLStringValue("SELECT QualificationID FROM Enrolment WHERE ID = " & EnrolmentID.ToString)
            Catch ex As Exception
                ' no old value
            End Try

            Dim StudentRef As String = SQLData.GetSingleSQLStringValue("SELECT ISNULL(Forenames,'') + ' ' + ISNULL(Surname,'') + ' ' + '(' + ISNULL(StudentRef,'') + ')' FROM Student WHERE ID = " & StudentID.ToString)
            Dim WhereToSelect As String
            WhereToSelect = ""
            ' Builds the confirmation text as the student's name and ref, followed by " - " and
            ' the enrolment's learning aim ref and title.
            WhereToSelect = StudentRef & " - " & SQLData.GetSingleSQLStringValue("SELECT ISNULL(LearningAimRef,'') + ' ' + ISNULL(LearningAimRefTitle,'') FROM vEnrolment WHERE vEnrolment.ID = " & EnrolmentID.ToString)

            Dim CohortString As String
            CohortString = ""
            ' The parent row's "Qualification" text is matched against
            ' QualificationLookup.WholeQualID, with single quotes doubled so a value like O'X
            ' becomes 'O''X' in the query.
            CohortString = L3VAStudentMappingInformation.ExtendedDataGridView1.SelectedCellValue(SelectedRowIndex, "Qualification")


            Dim WholeQualID As Integer
            WholeQualID = SQLData.GetSingleSQLIntegerValue("SELECT ID FROM QualificationLookup WHERE WholeQualID = '" & Replace(CohortString, "'", "''") & "'")

            Dim DB As New DBConnectionString
            Dim ADOconnstring As String = DB.DatabaseConnectionString
            'Ask the user to confirm the assignment
            If MsgBox("Do you wish to assign the Qualifiction with the selected Enrolment: " & vbCrLf & WhereToSelect & "?", MsgBoxStyle.YesNo + MsgBoxStyle.Question, "Update Enrolment record?") = MsgBoxResult.Yes Then
                ' When the connection check fails, nothing is updated and no message is shown.
                If DB.ConnectionOK Then
                    Try
                        Using Connection As New SqlConnection(ADOconnstring)
                            ' Both values are passed as integer parameters rather than joined into
                            ' the SQL text.
                            Using UpdateCommand As New SqlCommand("UPDATE Enrolment SET QualificationID = @QualificationID FROM Enrolment WHERE ID = @EnrolmentID", Connection)
                                UpdateCommand.Parameters.Add("@QualificationID", SqlDbType.Int)
                                UpdateCommand.Parameters("@QualificationID").Value = WholeQualID
                                UpdateCommand.Parameters.Add("@EnrolmentID", SqlDbType.Int)
                                UpdateCommand.Parameters("@EnrolmentID").Value = EnrolmentID
                                UpdateCommand.CommandType = CommandType.Text
                                Connection.Open()
                                UpdateCommand.ExecuteNonQuery()
                                Connection.Close()
                            End Using
                        End Using
                        'Record audit values
                        RecordAudit()
                        'Show save confirmation on screen
                        TimerDisplay.Interval = 4000
                        lblSaveInfo.Text = "Enrolment Assigned Successfully"
                        lblSaveInfo.Visible = True
                        TimerDisplay.Enabled = True

                        ' The parent grid is refreshed so the changed row shows, then reselected
                        ' by ID because a refresh can change which row is current.
                        L3VAStudentMappingInformation.ExtendedDataGridView1.RefreshGrid()
                        L3VAStudentMappingInformation.ExtendedDataGridView1.SelectRecord(ID)

                        SelectedRowIndex = L3VAStudentMappingInformation.ExtendedDataGridView1.SelectedRowIndex
                        ID = L3VAStudentMappingInformation.ExtendedDataGridView1.SelectedRecordID
                        BindData()

                    Catch ex As Exception
                        ErrMsgbox.Show(ex.Message, ex.StackTrace)
                    Finally
                        DB = Nothing
                    End Try
                End If
            End If
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    Private Sub TimerDisplay_Tick(sender As Object, e As EventArgs) Handles TimerDisplay.Tick
        ' Disabling on the first tick makes the label disappear once per save.
        TimerDisplay.Enabled = False
        lblSaveInfo.Visible = False
    End Sub

    ''' <summary>
    ''' Builds readable descriptions of the updated enrolment and passes them, with old and new IDs,
    ''' to AuditTrail; any error is ignored so an audit failure does not affect the saved update.
    ''' </summary>
    Private Sub RecordAudit()
        Try
            'Work out audit values
            'Get Enrolment ID
            Dim EnrolmentID As Integer
            Dim NewID As Integer
            Dim NewIDValue As String
            Dim OldIDValue As String
            EnrolmentID = ExtendedDataGridView1.SelectedRecordID

            Dim WhereToSelect As String
            WhereToSelect = ""
            ' The description is academic year, aim ref, aim title and start date, with start date
            ' cast to text so the concatenation works.
            WhereToSelect = SQLData.GetSingleSQLStringValue("SELECT ISNULL(AcademicYearID,'') + ', ' + ISNULL(LearningAimRef,'') + ' - ' + ISNULL(LearningAimRefTitle,'') + ' - ' + ISNULL(CAST(StartDate AS VARCHAR(12)),'') FROM vEnrolment WHERE ID = " & EnrolmentID.ToString)
            Dim StudentRefWhereToSelect As String
            StudentRefWhereToSelect = ""
            StudentRefWhereToSelect = SQLData.GetSingleSQLStringValue("SELECT ISNULL(StudentRef,'') + ', ' + ISNULL(Forenames,'') + ' ' + ISNULL(Surname,'') FROM vEnrolment WHERE ID = " & EnrolmentID.ToString)

            Dim CohortString As String
            CohortString = ""
            CohortString = L3VAStudentMappingInformation.ExtendedDataGridView1.SelectedCellValue(SelectedRowIndex, "Qualification")

            ' The new ID is looked up again in the same way as in the assign step, so both use the
            ' same QualificationLookup row.
            NewID = SQLData.GetSingleSQLIntegerValue("SELECT ID FROM QualificationLookup WHERE WholeQualID = '" & Replace(CohortString, "'", "''") & "'")
            NewIDValue = CohortString
            ' An empty old value means no qualification was set before, so the old readable value
            ' stays blank rather than being looked up.
            If String.IsNullOrWhiteSpace(m_OldID.ToString) Then
                'First use of field, so no previous value
                OldIDValue = ""
            Else
                OldIDValue = SQLData.GetSingleSQLStringValue("SELECT WholeQualID FROM QualificationLookup WHERE ID = " & m_OldID.ToString)
            End If

            ' Logs both raw IDs and their WholeQualID texts so the entry reads without further
            ' lookups.
            AuditTrail.WriteToAuditTrail("UPDATE", "Enrolment", EnrolmentID, StudentRefWhereToSelect & " " & WhereToSelect, "QualificationID", m_OldID.ToString, NewID, OldIDValue, NewIDValue)
        Catch
            'Do Nothing
        End Try
    End Sub

End Class
