''' <summary>
''' Edits the link between one student record, picked in the StudentAccount grid, and a student-type
''' user account plus its permission group, one record at a time. LoadData reads the record by ID
''' into fields that hold both the current and the original user and group IDs. Loadcbo and
''' LoadcboPermissionGroup then fill the two combo boxes, and each selection is set again after its
''' list is bound. Back, Next and Save and Close all go through DataAction_Update. It compares the
''' combos with the originals, asks before reusing a user already linked to another student in the
''' same academic year, writes the change through InsertDeleteStudentUser and copies the new names
''' into the grid row. Navigation then moves the StudentAccount grid and reloads this form from the
''' newly selected record ID, and closing re-enables StudentAccount in edit mode.
''' </summary>
Public Class StudentAccount_Details
    Private m_ExtendedDataGridSelectedValue As Integer = 0
    ''' <summary>
    ''' Grid row index that DataAction_Update writes the new user and group names into; it is taken
    ''' from the StudentAccount grid on load and after every move.
    ''' </summary>
    Private SelectedRowIndex As Integer
    ''' <summary>
    ''' Record ID from the StudentAccount grid, used as the key into vStudentUserInformation; a
    ''' value of 0 or less after a move disables Back, Next and Save and Close.
    ''' </summary>
    Private ID As Integer
    Private strUserName As String = ""
    Private strPermissionGroup As String = ""
    Private strSurname As String = ""
    Private strForenames As String = ""
    Private strDOB As String = ""
    ''' <summary>
    ''' OriginalUserID and OriginalPermissionGroupID hold the values as read by LoadData;
    ''' HasDataChanged compares the combos against them, so they are set only when a record is
    ''' loaded.
    ''' </summary>
    Private OriginalUserID As Integer = 0
    Private UserID As Integer = 0
    Private OriginalPermissionGroupID As Integer = 0
    Private PermissionGroupID As Integer = 0
    ''' <summary>
    ''' StudentRef and AcademicYearID together find the Student row that every save statement and
    ''' the duplicate-user check act on.
    ''' </summary>
    Private StudentRef As String = ""
    Private AcademicYearID As String = ""
    ''' <summary>
    ''' Only Enums.DataAction.UPDATE is ever assigned, so SaveData's Select Case has just that
    ''' branch.
    ''' </summary>
    Private DataAction As Integer
    ''' <summary>
    ''' Set by Save and Close just before Close so the Closing handler skips the unsaved-changes
    ''' prompt.
    ''' </summary>
    Private m_DataSaved As Boolean = False
    ''' <summary>
    ''' Reset at the start of each InsertDeleteStudentUser and set when the write fails or
    ''' ConnectionOK is false; DataAction_Update reads it to return NoUpdate_NoContinue.
    ''' </summary>
    Private m_StudentUserSaveFailed As Boolean = False
    ''' <summary>
    ''' Hides this form's lblSaveInfo after the 4000 ms set by Back and Next.
    ''' </summary>
    Friend WithEvents TimerDisplay As New Timer
    ''' <summary>
    ''' Hides the StudentAccount form's lblSaveInfo; SaveData uses it because this form closes right
    ''' after a save and could not keep showing its own label.
    ''' </summary>
    Friend WithEvents MainFormTimerDisplay As New Timer

    Private Sub Details_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try

            ' Showing the form first lets it appear before the database reads below.
            Show()
            DataAction = Enums.DataAction.UPDATE
            SelectedRowIndex = StudentAccount.ExtendedDataGridView1.SelectedRowIndex
            ID = StudentAccount.ExtendedDataGridView1.SelectedRecordID
            ' LoadData must run before Loadcbo, because Loadcbo filters the user list with UserID,
            ' which LoadData sets from the record.
            LoadData()
            btnCancel.Focus()

            ' Binding a new DataSource replaces the selection LoadData made, so each combo's value
            ' is set again right after it is loaded; DBNull.Value is used when the record has no
            ' user or group (ID 0).
            Loadcbo()
            If UserID > 0 Then
                cboUserName.SelectedValue = UserID
            Else
                cboUserName.SelectedValue = DBNull.Value
            End If
            LoadcboPermissionGroup()
            If PermissionGroupID > 0 Then
                cboPermissionGroup.SelectedValue = PermissionGroupID
            Else
                cboPermissionGroup.SelectedValue = DBNull.Value
            End If

        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try

    End Sub
    Private Sub Loadcbo()
        Dim DBC As New DBConnectionString
        Dim connectionString As String = DBC.DatabaseConnectionString

        Try
            Cursor.Current = Cursors.WaitCursor
            ' Lists enabled users of permission group type 2, leaving out any user already linked
            ' to a student of the academic year chosen on StudentAccount, except @UserID, so the
            ' record's own user stays selectable. Example: user 15, linked to another student this
            ' year, is hidden, while the current user 12 remains.
            Dim sqlstring As String = "SELECT UserID, UserName FROM [User] WHERE PermissionGroupTypeID = 2 AND [User].Enabled = 1 AND UserID NOT IN (SELECT UserID FROM StudentUser INNER JOIN Student ON StudentUser.StudentID = Student.ID WHERE StudentUser.UserID <> @UserID AND Student.AcademicYearID = @AcademicYearID) "
            Using connection = New System.Data.SqlClient.SqlConnection(connectionString)
                connection.Open()
                Using command = New SqlClient.SqlCommand(sqlstring, connection)
                    command.Parameters.Add("@UserID", SqlDbType.Int)
                    command.Parameters("@UserID").Value = UserID
                    command.Parameters.Add("@AcademicYearID", SqlDbType.VarChar)
                    ' Joining onto an empty string turns a Nothing SelectedValue into an empty
                    ' string rather than passing Nothing as the parameter value.
                    command.Parameters("@AcademicYearID").Value = "" & StudentAccount.cboAcademicYearID.SelectedValue
                    Dim rdr = command.ExecuteReader
                    Dim dt As New DataTable
                    dt.Load(rdr)
                    ' The combo binds to UserID and shows UserName; DataAction_Update later reads
                    ' column 1 of the selected row as the user name, so the column order of the
                    ' query matters.
                    cboUserName.ValueMember = "UserID"
                    cboUserName.DisplayMember = "UserName"
                    cboUserName.DataSource = dt
                    cboUserName.Enabled = True
                    connection.Close()
                End Using
            End Using
        Catch ex As Exception
            ' On any failure the error is shown and the combo keeps whatever list it had before.
            ErrMsgbox.Show("There was a problem connecting to the SQL Server Database." & vbNewLine & ex.Message, ex.StackTrace)
        Finally
            Cursor.Current = Cursors.Default
        End Try
    End Sub
    Private Sub LoadcboPermissionGroup()
        Dim DBC As New DBConnectionString
        Dim connectionString As String = DBC.DatabaseConnectionString
        Try
            Cursor.Current = Cursors.WaitCursor
            ' The UNION adds the record's current group by ID even when it is inactive or of
            ' another type, so an existing assignment can still be shown. UNION drops the
            ' duplicate when that group is also in the first set, and ORDER BY sorts the combined
            ' rows by name.
            Dim sqlstring = "SELECT PermissionGroupID, PermissionGroupName FROM PermissionGroup WHERE PermissionGroupTypeID = 2 AND PermissionGroup.IsActive = 1 UNION " _
                & "SELECT PermissionGroupID, PermissionGroupName FROM PermissionGroup WHERE PermissionGroupID = @PermissionGroupID ORDER BY PermissionGroupName "
            Using connection = New System.Data.SqlClient.SqlConnection(connectionString)
                connection.Open()
                Using command = New SqlClient.SqlCommand(sqlstring, connection)
                    command.Parameters.Add("@PermissionGroupID", SqlDbType.Int)
                    ' Must be the value from LoadData, which is why LoadcboPermissionGroup is
                    ' called after LoadData.
                    command.Parameters("@PermissionGroupID").Value = PermissionGroupID
                    Dim rdr = command.ExecuteReader
                    Dim dt As New DataTable
                    dt.Load(rdr)
                    cboPermissionGroup.ValueMember = "PermissionGroupID"
                    cboPermissionGroup.DisplayMember = "PermissionGroupName"
                    cboPermissionGroup.DataSource = dt
                    cboPermissionGroup.Enabled = True
                    connection.Close()
                End Using
            End Using
        Catch ex As Exception
            ErrMsgbox.Show("There was a problem connecting to the SQL Server Database." & vbNewLine & ex.Message, ex.StackTrace)
        Finally
            Cursor.Current = Cursors.Default
        End Try
    End Sub
    ''' <summary>
    ''' Returns True if either combo differs from the value read by LoadData, with a Nothing
    ''' selection counted as 0. Example: OriginalUserID 12 with the combo set to 15 gives True; an
    ''' unchanged user and group gives False.
    ''' </summary>
    Private Function HasDataChanged() As Boolean
        Dim bRet As Boolean = False
        If (IIf(IsNothing(cboUserName.SelectedValue), 0, cboUserName.SelectedValue) <> OriginalUserID) _
            Then
            bRet = True
        End If
        If (IIf(IsNothing(cboPermissionGroup.SelectedValue), 0, cboPermissionGroup.SelectedValue) <> OriginalPermissionGroupID) _
            Then
            bRet = True
        End If

        Return bRet
    End Function
    ''' <summary>
    ''' DataAction_Update shows any non-empty result as a message and stops the save; this returns
    ''' an empty string, so every call passes the check.
    ''' </summary>
    Private Function ValidateData() As String
        Return ""
    End Function
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Try
            Close()
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Runs for every close, including Cancel and the Close in Save and Close. Unless a save just
    ''' closed the form, changed combos bring up a Yes/No prompt; No sets e.Cancel and the form
    ''' stays open, while every path that lets the close go ahead re-enables StudentAccount and puts
    ''' it back into EditForm mode.
    ''' </summary>
    Private Sub Details_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Try
            If Not m_DataSaved Then
                If HasDataChanged() Then
                    If MsgBox("Are you sure you wish to close?", MsgBoxStyle.Question + vbYesNo) = MsgBoxResult.Yes Then
                        StudentAccount.Enabled = True
                        StudentAccount.FormMode = Enums.FormMode.EditForm
                    Else
                        e.Cancel = True
                    End If
                Else
                    StudentAccount.Enabled = True
                    StudentAccount.FormMode = Enums.FormMode.EditForm
                End If
            Else
                StudentAccount.Enabled = True
                StudentAccount.FormMode = Enums.FormMode.EditForm
            End If
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Only when the main tab control is on the primary screen, the form is kept at least 30 pixels
    ''' from the left and 45 from the top. Example: a drag to (10, 100) is moved to (30, 100); the
    ''' Move raised by that assignment finds the point already in range and sets the same location.
    ''' </summary>
    Private Sub StudentAccount_Details_Move(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Move
        Try
            If Screen.FromControl(Main.TabControl1).Primary Then
                Dim xx As Integer = Location.X
                Dim Yy As Integer = Location.Y
                If xx < 30 Then
                    xx = 30
                End If
                If Yy < 45 Then
                    Yy = 45
                End If
                Location = New Point(xx, Yy)
            End If

        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    Private Sub btnBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBack.Click
        Try
            Dim RowID As Integer
            ' RowID is read before the update so that, after RefreshRow, it can be compared with
            ' GetRowIndex(ID) to choose the argument for MoveBackRecord.
            RowID = StudentAccount.ExtendedDataGridView1.GetRowIndex(ID)
            ' Any change is saved before moving; NoUpdate_NoContinue, from a failed save or a
            ' declined duplicate-user prompt, leaves the form on the current record.
            Dim retVal As Integer = DataAction_Update()
            If retVal <> Enums.DataAction_Update.NoUpdate_NoContinue Then
                If retVal = Enums.DataAction_Update.Update_Continue Then
                    TimerDisplay.Interval = 4000
                    lblSaveInfo.Text = "The record was saved successfully"
                    lblSaveInfo.Visible = True
                    TimerDisplay.Enabled = True
                    StudentAccount.ExtendedDataGridView1.RefreshRow(RowID)
                    ' RefreshRow can put the saved record at a different row index. If its new
                    ' index is below the old one, for example RowID 5 becoming 3, MoveBackRecord
                    ' gets False; otherwise it gets True.
                    If StudentAccount.ExtendedDataGridView1.GetRowIndex(ID) < RowID Then
                        StudentAccount.ExtendedDataGridView1.MoveBackRecord(False)
                    Else
                        StudentAccount.ExtendedDataGridView1.MoveBackRecord(True)
                    End If
                    SelectedRowIndex = StudentAccount.ExtendedDataGridView1.SelectedRowIndex
                ElseIf retVal = Enums.DataAction_Update.NoUpdate_Continue Then
                    StudentAccount.ExtendedDataGridView1.MoveBackRecord(True)
                    SelectedRowIndex = StudentAccount.ExtendedDataGridView1.SelectedRowIndex
                End If
                ' The newly selected record is reloaded in the same order as Details_Load: record,
                ' user list filtered by the new UserID, then group list, selecting each value
                ' again after binding.
                ID = StudentAccount.ExtendedDataGridView1.SelectedRecordID
                If ID > 0 Then
                    LoadData()
                    Loadcbo()
                    If UserID > 0 Then
                        cboUserName.SelectedValue = UserID
                    Else
                        cboUserName.SelectedValue = DBNull.Value
                    End If
                    LoadcboPermissionGroup()
                    If PermissionGroupID > 0 Then
                        cboPermissionGroup.SelectedValue = PermissionGroupID
                    Else
                        cboPermissionGroup.SelectedValue = DBNull.Value
                    End If
                Else
                    ' With no record selected there is nothing to edit, so navigation and saving
                    ' are turned off.
                    btnBack.Enabled = False
                    btnNext.Enabled = False
                    btnSaveandClose.Enabled = False
                End If

            End If
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    Private Sub btnNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNext.Click
        Try
            Dim RowID As Integer
            RowID = StudentAccount.ExtendedDataGridView1.GetRowIndex(ID)
            Dim retVal As Integer = DataAction_Update()
            If retVal <> Enums.DataAction_Update.NoUpdate_NoContinue Then
                If retVal = Enums.DataAction_Update.Update_Continue Then
                    TimerDisplay.Interval = 4000
                    lblSaveInfo.Text = "The record was saved successfully"
                    lblSaveInfo.Visible = True
                    TimerDisplay.Enabled = True
                    StudentAccount.ExtendedDataGridView1.RefreshRow(RowID)
                    ' Mirror of Back: a saved record whose row index went up, for example RowID 5
                    ' becoming 8, gives MoveNextRecord(False); otherwise it gives True.
                    If StudentAccount.ExtendedDataGridView1.GetRowIndex(ID) > RowID Then
                        StudentAccount.ExtendedDataGridView1.MoveNextRecord(False)
                    Else
                        StudentAccount.ExtendedDataGridView1.MoveNextRecord(True)
                    End If
                    SelectedRowIndex = StudentAccount.ExtendedDataGridView1.SelectedRowIndex
                ElseIf retVal = Enums.DataAction_Update.NoUpdate_Continue Then
                    StudentAccount.ExtendedDataGridView1.MoveNextRecord(True)
                    SelectedRowIndex = StudentAccount.ExtendedDataGridView1.SelectedRowIndex
                End If
                ID = StudentAccount.ExtendedDataGridView1.SelectedRecordID
                If ID > 0 Then
                    LoadData()
                    Loadcbo()
                    If UserID > 0 Then
                        cboUserName.SelectedValue = UserID
                    Else
                        cboUserName.SelectedValue = DBNull.Value
                    End If
                    LoadcboPermissionGroup()
                    If PermissionGroupID > 0 Then
                        cboPermissionGroup.SelectedValue = PermissionGroupID
                    Else
                        cboPermissionGroup.SelectedValue = DBNull.Value
                    End If
                Else
                    btnBack.Enabled = False
                    btnNext.Enabled = False
                    btnSaveandClose.Enabled = False
                End If

            End If
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try

    End Sub
    ''' <summary>
    ''' Writes the link between the student, found by StudentRef and AcademicYearID, and the chosen
    ''' user. Both batches run in a transaction whose CATCH block rolls back and rethrows, so
    ''' SQL errors inside the batch reach the Catch below, which also sees connection and
    ''' command failures and sets m_StudentUserSaveFailed.
    ''' </summary>
    Private Sub InsertDeleteStudentUser()
        m_StudentUserSaveFailed = False
        ' ################################
        ' ## Insert or Update StudentUser data into the database ##
        ' ################################

        Dim DBC As New DBConnectionString
        Dim connectionString As String = DBC.DatabaseConnectionString
        Dim stSQL As String = ""
        ' A chosen user takes the update-and-insert batch; no user takes the delete batch, which
        ' removes the link held by the original user.
        If cboUserName.SelectedValue > 0 Then
            ' The UPDATE moves the student's existing link from @OriginalUserID to the new user
            ' and group, and the INSERT then adds a link only if none exists for the new user.
            ' Example: original 12 and new 15 updates the row to 15, so the INSERT finds it and
            ' adds nothing; with no original link (0) the UPDATE finds no row holding 0 and the
            ' INSERT creates the row.
            stSQL = "BEGIN TRY
                            BEGIN TRANSACTION
                                UPDATE StudentUser SET StudentUser.UserID = @UserID, StudentUser.PermissionGroupID = @PermissionGroupID FROM StudentUser INNER JOIN Student ON StudentUser.StudentID = Student.ID WHERE Student.AcademicYearID = @AcademicYearID AND StudentUser.UserID = @OriginalUserID AND Student.StudentRef = @StudentRef 
                                --UPDATE EngMatStudentUser SET EngMatStudentUser.UserID = @UserID, EngMatStudentUser.PermissionGroupID = @PermissionGroupID FROM EngMatStudentUser INNER JOIN EngMatStudent ON EngMatStudentUser.EngMatStudentID = EngMatStudent.ID WHERE EngMatStudent.AcademicYearID = @AcademicYearID AND EngMatStudentUser.UserID = @OriginalUserID AND EngMatStudent.StudentRef = @StudentRef 

                                INSERT StudentUser (StudentID, UserID, CreatedBy, CreatedDate, PermissionGroupID) SELECT Student.ID, @UserID, @CreatedBy, @CreatedDate, @PermissionGroupID FROM Student WHERE Student.AcademicYearID = @AcademicYearID AND Student.StudentRef = @StudentRef AND NOT EXISTS (SELECT StudentUser.StudentID FROM StudentUser WHERE StudentUser.StudentID = Student.ID AND StudentUser.UserID = @UserID)
                                --INSERT EngMatStudentUser (EngMatStudentID, UserID, CreatedBy, CreatedDate, PermissionGroupID) SELECT EngMatStudent.ID, @UserID, @CreatedBy, @CreatedDate, @PermissionGroupID FROM EngMatStudent WHERE EngMatStudent.AcademicYearID = @AcademicYearID AND EngMatStudent.StudentRef = @StudentRef AND NOT EXISTS (SELECT EngMatStudentUser.EngMatStudentID FROM EngMatStudentUser WHERE EngMatStudentUser.EngMatStudentID = EngMatStudent.ID AND EngMatStudentUser.UserID = @UserID)
                             COMMIT
                        END TRY
                        BEGIN CATCH

                            IF @@TRANCOUNT > 0
                                ROLLBACK;
                            THROW;
                        END CATCH"
        Else
            ' Removes only the link row held by the original user for this student and year; rows
            ' for other users are kept.
            stSQL = "BEGIN TRY
                            BEGIN TRANSACTION 
                                DELETE StudentUser FROM StudentUser INNER JOIN Student ON StudentUser.StudentID = Student.ID WHERE Student.AcademicYearID = @AcademicYearID AND Student.StudentRef = @StudentRef AND StudentUser.UserID = @OriginalUserID
                                --DELETE EngMatStudentUser FROM EngMatStudentUser INNER JOIN EngMatStudent ON EngMatStudentUser.EngMatStudentID = EngMatStudent.ID WHERE EngMatStudent.AcademicYearID = @AcademicYearID AND EngMatStudent.StudentRef = @StudentRef AND EngMatStudentUser.UserID = @OriginalUserID
                            COMMIT
                        END TRY
                        BEGIN CATCH

                            IF @@TRANCOUNT > 0
                                ROLLBACK;
                            THROW;
                        END CATCH"
        End If

        ' When ConnectionOK is false, nothing is written, no message is shown and the save counts
        ' as failed.
        If DBC.ConnectionOK Then
            Try
                Using connection As New SqlClient.SqlConnection(connectionString)
                    Using command As New SqlClient.SqlCommand(stSQL, connection)
                        command.Parameters.Add("@StudentRef", SqlDbType.VarChar)
                        command.Parameters("@StudentRef").Value = StudentRef
                        command.Parameters.Add("@AcademicYearID", SqlDbType.VarChar)
                        command.Parameters("@AcademicYearID").Value = AcademicYearID
                        command.Parameters.Add("@UserID", SqlDbType.Int)
                        ' IIf evaluates both branches, but both are plain values here, so a
                        ' Nothing selection is passed as DBNull.
                        command.Parameters("@UserID").Value = IIf(IsNothing(cboUserName.SelectedValue), DBNull.Value, cboUserName.SelectedValue)
                        command.Parameters.Add("@OriginalUserID", SqlDbType.Int)
                        command.Parameters("@OriginalUserID").Value = UserID
                        command.Parameters.Add("@PermissionGroupID", SqlDbType.Int)
                        command.Parameters("@PermissionGroupID").Value = IIf(IsNothing(cboPermissionGroup.SelectedValue), DBNull.Value, cboPermissionGroup.SelectedValue)
                        command.Parameters.Add("@CreatedBy", SqlDbType.VarChar)
                        ' CreatedBy and CreatedDate are used only by the INSERT; the UPDATE leaves
                        ' an existing row's creation details as they were.
                        command.Parameters("@CreatedBy").Value = SystemUserName
                        command.Parameters.Add("@CreatedDate", SqlDbType.DateTime)
                        command.Parameters("@CreatedDate").Value = Now()
                        command.Parameters.Add("@OriginalPermissionGroupID", SqlDbType.Int)
                        command.Parameters("@OriginalPermissionGroupID").Value = PermissionGroupID
                        command.CommandType = CommandType.Text
                        connection.Open()
                        command.ExecuteNonQuery()
                        connection.Close()
                    End Using
                End Using
            Catch ex As Exception
                m_StudentUserSaveFailed = True
                ErrMsgbox.Show("There was a problem saving the StudentUser data to the database." & vbNewLine & ex.Message, ex.StackTrace)
            Finally

            End Try
        Else
            m_StudentUserSaveFailed = True
        End If
    End Sub
    ''' <summary>
    ''' Reads one record from vStudentUserInformation by ID into the fields, then shows them. If the
    ''' query returns several rows the last one read wins; if it returns none, or ConnectionOK is
    ''' false, the fields keep the previous record's values.
    ''' </summary>
    Private Sub LoadData()
        Dim DBC As New DBConnectionString
        Dim connectionString As String = DBC.DatabaseConnectionString
        If DBC.ConnectionOK Then
            Try
                Using connection As New SqlClient.SqlConnection(connectionString)
                    Using command As New SqlClient.SqlCommand("SELECT StudentRef, AcademicYearID, Surname, Forenames, DOB, UserName, UserID, PermissionGroupID FROM [vStudentUserInformation] WHERE ID = @ID", connection)
                        command.Parameters.Add("@ID", SqlDbType.Int)
                        command.Parameters("@ID").Value = ID
                        command.CommandType = CommandType.Text
                        connection.Open()
                        Dim reader As SqlClient.SqlDataReader = command.ExecuteReader()
                        While reader.Read
                            StudentRef = reader("StudentRef").ToString
                            AcademicYearID = reader("AcademicYearID").ToString
                            strSurname = reader("Surname").ToString
                            strForenames = reader("Forenames").ToString
                            strDOB = reader("DOB").ToString
                            strUserName = reader("UserName").ToString
                            ' A DBNull or non-numeric UserID becomes 0, which later means no user;
                            ' current and original are set from the same value, so HasDataChanged
                            ' starts out False.
                            UserID = IIf(IsNumeric(reader("UserID")), reader("UserID"), 0)
                            OriginalUserID = IIf(IsNumeric(reader("UserID")), reader("UserID"), 0)
                            PermissionGroupID = IIf(IsNumeric(reader("PermissionGroupID")), reader("PermissionGroupID"), 0)
                            OriginalPermissionGroupID = IIf(IsNumeric(reader("PermissionGroupID")), reader("PermissionGroupID"), 0)
                        End While
                        connection.Close()
                    End Using
                End Using
            Catch ex As Exception
                ErrMsgbox.Show("The record could not be read from the database." & vbNewLine & ex.Message, ex.StackTrace)
            Finally
            End Try
        End If
        ' Text boxes and combos are filled only for a real record; the combos may still hold the
        ' previous list at this point, which is why callers select again after reloading them.
        If ID > 0 Then
            txtStudentRef.Text = IIf(String.IsNullOrWhiteSpace(StudentRef), "", StudentRef)
            txtAcademicYearID.Text = IIf(String.IsNullOrWhiteSpace(AcademicYearID), "", AcademicYearID)
            txtSurname.Text = IIf(String.IsNullOrWhiteSpace(strSurname), "", strSurname)
            txtForeNames.Text = IIf(String.IsNullOrWhiteSpace(strForenames), "", strForenames)
            txtDOB.Text = IIf(String.IsNullOrWhiteSpace(strDOB), "", strDOB)
            If UserID > 0 Then
                cboUserName.SelectedValue = UserID
            Else
                cboUserName.SelectedValue = DBNull.Value
            End If
            If PermissionGroupID > 0 Then
                cboPermissionGroup.SelectedValue = PermissionGroupID
            Else
                cboPermissionGroup.SelectedValue = DBNull.Value

            End If
        End If
    End Sub


    ''' <summary>
    ''' m_DataSaved is set before Me.Close so the Closing handler skips its prompt; on failure the
    ''' form stays open with the changes still in the combos.
    ''' </summary>
    Private Sub btnSaveandClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSaveandClose.Click
        Try
            If (SaveData()) Then
                StudentAccount.Enabled = True
                StudentAccount.FormMode = Enums.FormMode.EditForm
                m_DataSaved = True
                Me.Close()
            Else
                m_DataSaved = False
            End If
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try

    End Sub
    Private Function SaveData() As Boolean
        SaveData = False
        ' A chosen user needs a permission group, while no user with no group is allowed. And
        ' evaluates both sides, which here are just two IsNothing checks.
        If Not IsNothing(cboUserName.SelectedItem) And IsNothing(cboPermissionGroup.SelectedItem) Then
            MsgBox("Please ensure a PermissionGroup is selected.", vbOKOnly, "OneGrade")
            Exit Function
        End If
        Dim RetVal As Integer
        ' Success covers both a saved change and no change at all; only the saved case shows the
        ' message on StudentAccount, timed by MainFormTimerDisplay because this form is about to
        ' close.
        Select Case DataAction
            Case Enums.DataAction.UPDATE
                RetVal = DataAction_Update()
                If RetVal = Enums.DataAction_Update.Update_Continue Or RetVal = Enums.DataAction_Update.NoUpdate_Continue Then
                    SaveData = True
                    If RetVal = Enums.DataAction_Update.Update_Continue Then
                        MainFormTimerDisplay.Interval = 4000
                        StudentAccount.lblSaveInfo.Text = "The record was saved successfully"
                        StudentAccount.lblSaveInfo.Visible = True
                        MainFormTimerDisplay.Enabled = True
                    End If
                Else
                    SaveData = False
                End If
        End Select

        ' After a save the grid can hold no rows, in which case the buttons are disabled.
        If StudentAccount.ExtendedDataGridView1.RowCount = 0 Then
            btnBack.Enabled = False
            btnNext.Enabled = False
            btnSaveandClose.Enabled = False
        End If
    End Function
    ''' <summary>
    ''' Returns 1 when ValidateData gives a message or the change is not saved, 4 when nothing
    ''' changed, and 3 once a change was saved. Back, Next and SaveData all treat 3 and 4 as clear
    ''' to move on.
    ''' </summary>
    Private Function DataAction_Update() As Integer
        DataAction_Update = Enums.DataAction_Update.NoUpdate_Continue
        Dim fixmessage = ValidateData()
        If fixmessage = ("") Then
            If (HasDataChanged()) Then ' If No changes have been made to the Data, Then it is No longer necessary to update the Database.             
                ' Counts links of the chosen user to other students (another StudentRef) in the
                ' same academic year; quotes are doubled because the values are joined into the
                ' SQL text. Example: user 15 linked to one other student gives 1 and a prompt; an
                ' unselected user is tested as 0.
                Dim TestUserName As Integer = IIf(IsNothing(cboUserName.SelectedValue), 0, cboUserName.SelectedValue)
                Dim CheckUserName = SQLData.GetSingleSQLIntegerValue("SELECT Count(StudentUser.StudentUserID) FROM StudentUser INNER JOIN Student ON StudentUser.StudentID = Student.ID WHERE Student.AcademicYearID = '" & AcademicYearID.Replace("'", "''") & "' AND UserID = " & TestUserName & " AND Student.StudentRef <> '" & StudentRef.Replace("'", "''") & "'")
                Dim SaveToGrid As Boolean = True
                If CheckUserName > 0 Then
                    If MsgBox("This username is attached to a different student in this AcademicYear - Continue?", MsgBoxStyle.YesNo, "Username") = MsgBoxResult.Yes Then
                        'Save to database and update grid
                        InsertDeleteStudentUser()
                    Else
                        SaveToGrid = False
                        Return Enums.DataAction_Update.NoUpdate_NoContinue
                    End If
                Else
                    'Save to database and update grid
                    InsertDeleteStudentUser()
                End If
                ' A failed write returns here before the grid is touched, so the grid does not
                ' show a change the database did not take.
                If m_StudentUserSaveFailed Then
                    Return Enums.DataAction_Update.NoUpdate_NoContinue
                End If

                ' SaveToGrid is set False only on the path that has already returned, so this
                ' block runs after every completed write.
                If SaveToGrid Then
                    Dim UserName As String = ""
                    If IsNothing(cboUserName.SelectedValue) Then
                        UserName = ""
                    Else
                        ' Index 1 is the second column of the bound row, UserName from Loadcbo;
                        ' for the group combo below it is PermissionGroupName.
                        UserName = cboUserName.SelectedItem(1)
                    End If
                    StudentAccount.ExtendedDataGridView1.UpdateValue(SelectedRowIndex, "UserName", UserName)
                    Dim PermissionGroupName As String = ""
                    If IsNothing(cboPermissionGroup.SelectedValue) Then
                        PermissionGroupName = ""
                    Else
                        PermissionGroupName = cboPermissionGroup.SelectedItem(1)
                    End If
                    StudentAccount.ExtendedDataGridView1.UpdateValue(SelectedRowIndex, "PermissionGroupName", PermissionGroupName)
                    ' Removing the user also blanks the group shown in the grid, matching the
                    ' DELETE that drops the whole link row, and the grid is redrawn.
                    If UserName = "" Then
                        StudentAccount.ExtendedDataGridView1.UpdateValue(SelectedRowIndex, "PermissionGroupName", "")
                        StudentAccount.ExtendedDataGridView1.RefreshGrid()
                    End If

                End If
                ' Reached only after a save that went through; with no change the function keeps
                ' the NoUpdate_Continue set at its start.
                DataAction_Update = Enums.DataAction_Update.Update_Continue
                If StudentAccount.ExtendedDataGridView1.RowCount = 0 Then
                    btnBack.Enabled = False
                    btnNext.Enabled = False
                    btnSaveandClose.Enabled = False
                End If
            End If
        Else
            MsgBox(ValidateData())
            DataAction_Update = Enums.DataAction_Update.NoUpdate_NoContinue
        End If

    End Function

    ''' <summary>
    ''' The timer is switched off before the label is hidden, so the message stays for one interval
    ''' and Tick does not fire again.
    ''' </summary>
    Private Sub TimerDisplay_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerDisplay.Tick
        TimerDisplay.Enabled = False
        lblSaveInfo.Visible = False
    End Sub

    ''' <summary>
    ''' Same one-shot pattern for the StudentAccount label after Save and Close.
    ''' </summary>
    Private Sub MainFormTimerDisplay_Tick(sender As Object, e As EventArgs) Handles MainFormTimerDisplay.Tick
        MainFormTimerDisplay.Enabled = False
        StudentAccount.lblSaveInfo.Visible = False
    End Sub

End Class
