' Edits one Staff record in a details form opened from the StaffAccount list, either creating a
' row or updating the row selected in that list's grid. On load, the parent's FormMode picks
' insert or update. In update mode LoadData copies the row into private original-value fields and
' the text boxes, and Loadcbo fills the user drop-down. HasDataChanged compares those originals
' with the controls, ValidateData checks lengths, and InsertData or UpdateData write the row.
' Save, Back, Next and Add Another all route through these, then patch or refresh the parent grid
' and show a timed saved message; closing re-enables the parent list.
Imports OneGrade
Imports System.Data.SqlClient

Namespace Global.OneGrade
Public Class StaffAccount_Details
    Private m_ExtendedDataGridSelectedValue As Integer = 0
    ''' <summary>
    ''' Grid row index of the record being edited; DataAction_Update writes the edited values back
    ''' into this row of the parent grid.
    ''' </summary>
    Private SelectedRowIndex As Integer
    ''' <summary>
    ''' StaffID of the record on screen. InsertData sets it to the new key, or to 0 when the insert
    ''' fails.
    ''' </summary>
    Private ID As Integer
    ''' <summary>
    ''' Values as last read by LoadData, kept so HasDataChanged can tell whether the controls differ
    ''' from the stored row. In insert mode they stay empty, False and 0.
    ''' </summary>
    Private strStaffCode As String = ""
    Private strSurname As String = ""
    Private strForenames As String = ""
    Private blnEnabled As Boolean = False
    Private strEmailAddress As String = ""
    ''' <summary>
    ''' StaffID read back by LoadData; LoadData copies values into the controls only when this is
    ''' above 0.
    ''' </summary>
    Private intID As Integer = 0
    ''' <summary>
    ''' Linked user of the loaded record, or 0 when the column is null. Loadcbo uses it to keep that
    ''' user in the drop-down.
    ''' </summary>
    Private intUserID As Integer = 0

    ''' <summary>
    ''' Set once on load to INSERT or UPDATE and read by SaveData and the Save and Close handler to
    ''' pick the path.
    ''' </summary>
    Private DataAction As Integer

    ''' <summary>
    ''' Set only after a successful Save and Close, so the Closing handler skips its unsaved-changes
    ''' prompt.
    ''' </summary>
    Private m_DataSaved As Boolean = False

    Private Sub EntryLearningAimType_Details_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            Me.Show()

            ' In new mode Back and Next are hidden because there is no saved row to move from. In
            ' edit mode Add Another is hidden and the record comes from the parent grid's current
            ' selection.
            If StaffAccount.FormMode = Enums.FormMode.NewForm Then
                DataAction = Enums.DataAction.INSERT 'Insert
                btnBack.Visible = False
                btnNext.Visible = False
                txtStaffCode.Focus()

            Else
                DataAction = Enums.DataAction.UPDATE 'Update
                btnAddAnother.Visible = False
                SelectedRowIndex = StaffAccount.ExtendedDataGridView1.SelectedRowIndex
                ID = StaffAccount.ExtendedDataGridView1.SelectedRecordID
                ' LoadData must run before Loadcbo, because Loadcbo needs intUserID to add the
                ' record's own user to the list.
                LoadData(ID)
                btnCancel.Focus()
            End If

            Loadcbo()
            ' In insert mode intUserID is still 0, so the drop-down starts with no user selected.
            If intUserID > 0 Then
                cboUserID.SelectedValue = intUserID
            Else
                cboUserID.SelectedValue = DBNull.Value
            End If

        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try

    End Sub

    ''' <summary>
    ''' Fills the user drop-down with enabled users whose PermissionGroupTypeID is 1 and who are not
    ''' yet linked to any Staff, StudentUser or EngMatStudentUser row. The record's current user
    ''' would be excluded by its own Staff link, so it is added back through a UNION.
    ''' </summary>
    Private Sub Loadcbo()
        Dim MyDBConnection As New DBConnectionString
        Dim ConnectionStr As String = MyDBConnection.DatabaseConnectionString
        Try
            Cursor.Current = Cursors.WaitCursor

            ' Looked up only to supply the display text for the UNION row. When intUserID is 0
            ' this returns nothing, and the parameter below falls back to an empty string.
            Dim strUserName As String = SQLData.GetSingleSQLStringValue("SELECT UserName FROM [User] WHERE UserID = " & intUserID.ToString)
            Dim strSQL As String = "SELECT [User].UserID, [User].Username FROM [User] WHERE [User].PermissionGroupTypeID = 1 AND [User].UserID Not IN (SELECT Staff.UserID FROM Staff WHERE Staff.UserID = [User].UserID) AND [User].UserID Not IN (SELECT StudentUser.UserID FROM StudentUser WHERE StudentUser.UserID = [User].UserID) AND [User].UserID Not IN (SELECT EngMatStudentUser.UserID FROM EngMatStudentUser WHERE EngMatStudentUser.UserID = [User].UserID) AND [User].Enabled = 1 "
            Dim strAnd As String = ""
            ' Example: with intUserID 7 the query ends with " UNION SELECT 7 , @UserName ORDER BY
            ' [User].Username ". The ORDER BY then sorts the combined result, so the current user
            ' appears in alphabetical place.
            If intUserID > 0 Then
                strAnd = " UNION SELECT " & intUserID.ToString & " , @UserName"
            End If
            strSQL &= strAnd & " ORDER BY [User].Username "


            Using connection As New SqlConnection(ConnectionStr)
                connection.Open()
                Using cmd As New SqlCommand(strSQL, connection)
                    ' The parameter is always added, even when the query text does not reference
                    ' it because no UNION was appended.
                    cmd.Parameters.AddWithValue("@UserName", If(strUserName, ""))
                    Dim rdr As SqlDataReader = cmd.ExecuteReader()

                    Dim dt As New DataTable
                    dt.Load(rdr)
                    ' SelectedValue is the UserID and the shown text is the user name.
                    ' DataAction_Update later reads the name from column 1 of the selected item.
                    cboUserID.ValueMember = "UserID"
                    cboUserID.DisplayMember = "UserName"
                    cboUserID.DataSource = dt
                    cboUserID.Enabled = True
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
    ''' Checks every editable field against its loaded original and returns True if any differ. When
    ''' nothing is selected in the drop-down, a value of 0 is compared with intUserID.
    ''' </summary>
    Private Function HasDataChanged() As Boolean
        Dim blnHasDataChanged As Boolean = False

        If strStaffCode <> txtStaffCode.Text.ToString Then
            blnHasDataChanged = True
        End If
        If strSurname <> txtSurname.Text.ToString Then
            blnHasDataChanged = True
        End If
        If strForenames <> txtForeNames.Text.ToString Then
            blnHasDataChanged = True
        End If
        If strEmailAddress <> txtEmailAddress.Text.ToString Then
            blnHasDataChanged = True
        End If
        If blnEnabled <> chkEnabled.Checked Then
            blnHasDataChanged = True
        End If

        If intUserID <> IIf(IsNothing(cboUserID.SelectedValue), 0, cboUserID.SelectedValue) Then
            blnHasDataChanged = True
        End If

        'Return the result
        Return blnHasDataChanged
    End Function

    ''' <summary>
    ''' Returns an empty string when the lengths fit and otherwise one message. The checks overwrite
    ''' each other, so when several fields are too long only the last one found is reported.
    ''' Example: a 60-character staff code and a 120-character email give only the email message.
    ''' </summary>
    Private Function ValidateData() As String
        Dim strMessage As String = ""

        If Len(txtStaffCode.Text.ToString) > 50 Then
            strMessage = "The UserName Is longer than 50 characters."
        End If
        If Len(txtSurname.Text.ToString) > 100 Then
            strMessage = "The Surname is longer than 100 characters."
        End If
        If Len(txtForeNames.Text.ToString) > 100 Then
            strMessage = "The Forenames is longer than 100 characters."
        End If
        If Len(txtEmailAddress.Text.ToString) > 100 Then
            strMessage = "The Email Address is longer than 100 characters."
        End If
        If Not chkEnabled.Checked And chkEnabled.Checked = True Then
            strMessage = "Enabled must be checked Or unchecked"
        End If

        'Return whether the data is valid
        Return strMessage
    End Function

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Try
            Me.Close()
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Asks for confirmation only when nothing was saved through Save and Close and HasDataChanged
    ''' sees edits. Answering No cancels the close, which leaves the parent list disabled. Every
    ''' path that lets the form close re-enables the parent and puts it back in EditForm mode.
    ''' </summary>
    Private Sub Details_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Try
            If Not m_DataSaved Then
                ' In insert mode the originals are empty and False, so any typed text counts as a
                ' change. So does a ticked Enabled box, such as the one left after Add Another
                ' resets the form.
                If HasDataChanged() Then
                    If MsgBox("Are you sure you wish to close?", MsgBoxStyle.Question + MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                        StaffAccount.Enabled = True
                        StaffAccount.FormMode = Enums.FormMode.EditForm
                    Else
                        e.Cancel = True
                    End If
                Else
                    StaffAccount.Enabled = True
                    StaffAccount.FormMode = Enums.FormMode.EditForm
                End If
            Else
                StaffAccount.Enabled = True
                StaffAccount.FormMode = Enums.FormMode.EditForm
            End If
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    Private Sub StaffAccount_Details_Move(sender As Object, e As EventArgs) Handles Me.Move
        Try
            ' The offsets keep the form's top-left corner at or beyond (30, 45) on the main
            ' window's monitor. Example: dragging it to (10, 20) snaps it to (30, 45).
            If Screen.FromControl(Main.TabControl1).Primary Then
                'The form is displayed on the primary monitor, which means that we can reposition it within the
                'programme area, or the Process Modules area, because they are both on the same monitor
                Dim iLeft As Integer = Me.Location.X
                Dim iTop As Integer = Me.Location.Y
                If iLeft < 30 Then iLeft = 30
                If iTop < 45 Then iTop = 45
                Me.Location = New Point(iLeft, iTop)
            Else
                'Have to allow the form to be positioned anywhere
            End If
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Saves pending edits through DataAction_Update, then moves the parent grid to the previous
    ''' record and loads it. The grid position is taken before the update because refreshing the
    ''' saved row can change where it sits.
    ''' </summary>
    Private Sub btnBack_Click(sender As Object, e As EventArgs) Handles btnBack.Click
        Try
            Dim CurrentPosition As Integer = StaffAccount.ExtendedDataGridView1.GetRowIndex(ID)
            Dim DataAction_Update_Result As Integer = DataAction_Update()
            ' A validation failure (1) or a failed update (2) keeps the form on the current record
            ' with its edits. Every other result reaches the reload below.
            If DataAction_Update_Result <> Enums.DataAction_Update.NoUpdate_NoContinue And DataAction_Update_Result <> Enums.DataAction_Update.Update_NoContinue Then
                If DataAction_Update_Result = Enums.DataAction_Update.Update_Continue Then
                    TimerDisplay.Interval = 4000
                    lblSaveInfo.Text = "The record was saved successfully"
                    lblSaveInfo.Visible = True
                    TimerDisplay.Enabled = True
                    StaffAccount.ExtendedDataGridView1.RefreshRow(CurrentPosition)
                    ' After RefreshRow the saved record may have moved. Example: edited at index 5
                    ' and now at index 2, it moved back, so MoveBackRecord is called with False.
                    ' Otherwise it is called with True.
                    If StaffAccount.ExtendedDataGridView1.GetRowIndex(ID) < CurrentPosition Then
                        StaffAccount.ExtendedDataGridView1.MoveBackRecord(False)
                    Else
                        StaffAccount.ExtendedDataGridView1.MoveBackRecord(True)
                    End If
                    SelectedRowIndex = StaffAccount.ExtendedDataGridView1.SelectedRowIndex
                ElseIf DataAction_Update_Result = Enums.DataAction_Update.NoUpdate_Continue Then
                    ' Nothing changed, so the grid did not reorder and the move goes back from the
                    ' current row.
                    StaffAccount.ExtendedDataGridView1.MoveBackRecord(True)
                End If
                ID = StaffAccount.ExtendedDataGridView1.SelectedRecordID
                ' A selected ID of 0 or less means no record is selected, so navigation and saving
                ' are switched off rather than loading an empty row.
                If ID > 0 Then
                    LoadData(ID)
                    ' The drop-down is rebuilt for each record so that record's own user is
                    ' included through the UNION.
                    Loadcbo()
                    If intUserID > 0 Then
                        cboUserID.SelectedValue = intUserID
                    Else
                        cboUserID.SelectedValue = DBNull.Value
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
    ''' Mirrors btnBack_Click in the other direction. A save that leaves the record at a higher
    ''' index after RefreshRow calls MoveNextRecord with False; any other save, or an unchanged
    ''' record, calls it with True.
    ''' </summary>
    Private Sub btnNext_Click(sender As Object, e As EventArgs) Handles btnNext.Click
        Try
            Dim CurrentPosition As Integer = StaffAccount.ExtendedDataGridView1.GetRowIndex(ID)
            Dim DataAction_Update_Result As Integer = DataAction_Update()
            ' Validation failure or a failed update keeps the current record and its edits on
            ' screen.
            If DataAction_Update_Result <> Enums.DataAction_Update.NoUpdate_NoContinue And DataAction_Update_Result <> Enums.DataAction_Update.Update_NoContinue Then
                If DataAction_Update_Result = Enums.DataAction_Update.Update_Continue Then
                    TimerDisplay.Interval = 4000
                    lblSaveInfo.Text = "The record was saved successfully"
                    lblSaveInfo.Visible = True
                    TimerDisplay.Enabled = True
                    StaffAccount.ExtendedDataGridView1.RefreshRow(CurrentPosition)
                    If StaffAccount.ExtendedDataGridView1.GetRowIndex(ID) > CurrentPosition Then
                        StaffAccount.ExtendedDataGridView1.MoveNextRecord(False)
                    Else
                        StaffAccount.ExtendedDataGridView1.MoveNextRecord(True)
                    End If
                    SelectedRowIndex = StaffAccount.ExtendedDataGridView1.SelectedRowIndex
                ElseIf DataAction_Update_Result = Enums.DataAction_Update.NoUpdate_Continue Then
                    StaffAccount.ExtendedDataGridView1.MoveNextRecord(True)
                End If
                ID = StaffAccount.ExtendedDataGridView1.SelectedRecordID
                If ID > 0 Then
                    LoadData(ID)
                    Loadcbo()
                    If intUserID > 0 Then
                        cboUserID.SelectedValue = intUserID
                    Else
                        cboUserID.SelectedValue = DBNull.Value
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
    ''' Inserts a Staff row from the controls and returns the new StaffID from SCOPE_IDENTITY, also
    ''' storing it in the form's ID field. It returns 0 when the connection check fails or the
    ''' command throws, so callers treat any value above 0 as success.
    ''' </summary>
    Private Function InsertData() As Integer
        Dim MyDBConnection As New DBConnectionString
        Dim ConnectionStr As String = MyDBConnection.DatabaseConnectionString
        If MyDBConnection.ConnectionOK Then
            Try
                Using connection As New SqlConnection(ConnectionStr)
                    ' Title is always written as an empty string; the form has no control for it.
                    Using cmd As New SqlCommand("INSERT Staff (StaffCode, UserID, Title, Surname, Forenames, EmailAddress, Enabled, CreatedBy, CreatedDate) " & _
                                                "VALUES (@StaffCode, @UserID, '', @Surname, @Forenames, @EmailAddress, @Enabled, @CreatedBy, @CreatedDate); " & _
                                                "SELECT SCOPE_IDENTITY()", connection)
                        cmd.Parameters.Add("@StaffCode", SqlDbType.VarChar)
                        cmd.Parameters("@StaffCode").Value = txtStaffCode.Text.ToString
                        cmd.Parameters.Add("@UserID", SqlDbType.Int)
                        ' A drop-down with nothing selected stores a null UserID.
                        cmd.Parameters("@UserID").Value = IIf(IsNothing(cboUserID.SelectedValue), DBNull.Value, cboUserID.SelectedValue)
                        cmd.Parameters.Add("@Surname", SqlDbType.VarChar)
                        ' Blank or whitespace-only text is stored as an empty string rather than
                        ' the spaces typed.
                        cmd.Parameters("@Surname").Value = IIf(String.IsNullOrWhiteSpace(txtSurname.Text.ToString), "", txtSurname.Text.ToString)
                        cmd.Parameters.Add("@Forenames", SqlDbType.VarChar)
                        cmd.Parameters("@Forenames").Value = IIf(String.IsNullOrWhiteSpace(txtForeNames.Text.ToString), "", txtForeNames.Text.ToString)
                        cmd.Parameters.Add("@EmailAddress", SqlDbType.VarChar)
                        cmd.Parameters("@EmailAddress").Value = IIf(String.IsNullOrWhiteSpace(txtEmailAddress.Text.ToString), "", txtEmailAddress.Text.ToString)
                        cmd.Parameters.Add("@Enabled", SqlDbType.Bit)
                        cmd.Parameters("@Enabled").Value = chkEnabled.Checked
                        cmd.Parameters.Add("@CreatedBy", SqlDbType.VarChar)
                        cmd.Parameters("@CreatedBy").Value = GlobalVariables.SystemUserName
                        cmd.Parameters.Add("@CreatedDate", SqlDbType.DateTime)
                        cmd.Parameters("@CreatedDate").Value = Now

                        cmd.CommandType = CommandType.Text
                        connection.Open()

                        ' SCOPE_IDENTITY returns a decimal, so CInt is needed to turn it into the
                        ' integer key.
                        ID = CInt(cmd.ExecuteScalar)

                        connection.Close()
                    End Using
                End Using
            Catch ex As Exception
                ErrMsgbox.Show("There was a problem saving the data to the database." & vbNewLine & ex.Message, ex.StackTrace)
                ID = 0
            Finally

            End Try
        Else
            ID = 0
        End If

        Return ID

    End Function

    ''' <summary>
    ''' Writes the controls over the Staff row with this StaffID and stamps LastModifiedBy and
    ''' LastModifiedDate. The parameter shadows the form's ID field. It returns False if the
    ''' connection check fails or the command throws. Unlike InsertData, text is written exactly as
    ''' typed.
    ''' </summary>
    Private Function UpdateData(ByVal ID As Integer) As Boolean
        Dim blnResult As Boolean = True

        Dim MyDBConnection As New DBConnectionString
        Dim ConnectionStr As String = MyDBConnection.DatabaseConnectionString
        If MyDBConnection.ConnectionOK Then
            Try
                Using connection As New SqlConnection(ConnectionStr)
                    Using cmd As New SqlCommand("UPDATE Staff SET StaffCode = @StaffCode, Surname = @Surname, Forenames = @Forenames, EmailAddress = @EmailAddress, Enabled = @Enabled, UserID = @UserID, LastModifiedBy = @LastModifiedBy, LastModifiedDate = @LastModifiedDate WHERE StaffID = @ID", connection)
                        cmd.Parameters.Add("@ID", SqlDbType.Int)
                        cmd.Parameters("@ID").Value = ID
                        cmd.Parameters.Add("@StaffCode", SqlDbType.VarChar)
                        cmd.Parameters("@StaffCode").Value = txtStaffCode.Text.ToString
                        cmd.Parameters.Add("@Surname", SqlDbType.VarChar)
                        cmd.Parameters("@Surname").Value = txtSurname.Text.ToString
                        cmd.Parameters.Add("@Forenames", SqlDbType.VarChar)
                        cmd.Parameters("@Forenames").Value = txtForeNames.Text.ToString
                        cmd.Parameters.Add("@EmailAddress", SqlDbType.VarChar)
                        cmd.Parameters("@EmailAddress").Value = txtEmailAddress.Text.ToString
                        cmd.Parameters.Add("@UserID", SqlDbType.Int)
                        cmd.Parameters("@UserID").Value = IIf(IsNothing(cboUserID.SelectedValue), DBNull.Value, cboUserID.SelectedValue)
                        cmd.Parameters.Add("@Enabled", SqlDbType.Bit)
                        cmd.Parameters("@Enabled").Value = chkEnabled.Checked
                        cmd.Parameters.Add("@LastModifiedBy", SqlDbType.VarChar)
                        cmd.Parameters("@LastModifiedBy").Value = GlobalVariables.SystemUserName
                        cmd.Parameters.Add("@LastModifiedDate", SqlDbType.DateTime)
                        cmd.Parameters("@LastModifiedDate").Value = Now

                        cmd.CommandType = CommandType.Text

                        connection.Open()
                        cmd.ExecuteNonQuery()
                        connection.Close()
                    End Using
                End Using

            Catch ex As Exception
                ErrMsgbox.Show("There was a problem saving the data to the database." & vbNewLine & ex.Message, ex.StackTrace)
                blnResult = False
            Finally

            End Try
        Else
            blnResult = False
        End If

        Return blnResult
    End Function


    ''' <summary>
    ''' Reads the Staff row into the original-value fields, then copies them into the controls.
    ''' These fields are assigned only inside the read loop, so when no row matches they keep
    ''' whatever values they held before. A null UserID becomes 0 because IsNumeric is False for
    ''' DBNull.
    ''' </summary>
    Private Sub LoadData(ByVal ID As Integer)
        Dim MyDBConnection As New DBConnectionString
        Dim ConnectionStr As String = MyDBConnection.DatabaseConnectionString
        If MyDBConnection.ConnectionOK Then
            Try
                Using connection As New SqlConnection(ConnectionStr)
                    Using cmd As New SqlCommand("SELECT * FROM Staff WHERE StaffID = @ID", connection)
                        cmd.Parameters.Add("@ID", SqlDbType.Int)
                        cmd.Parameters("@ID").Value = ID

                        cmd.CommandType = CommandType.Text
                        connection.Open()
                        Dim reader As SqlDataReader = cmd.ExecuteReader()
                        While reader.Read()
                            strStaffCode = reader("StaffCode").ToString
                            strSurname = reader("Surname").ToString
                            strForenames = reader("Forenames").ToString
                            strEmailAddress = reader("EmailAddress").ToString
                            blnEnabled = CBool(reader("Enabled"))
                            intID = CInt(reader("StaffID"))
                            intUserID = CInt(IIf(IsNumeric(reader("UserID")), reader("UserID"), 0))
                        End While

                        connection.Close()
                    End Using
                End Using

            Catch ex As Exception
                ErrMsgbox.Show("The record could not be read from the database." & vbNewLine & ex.Message, ex.StackTrace)
            Finally

            End Try
        End If

        ' A whitespace-only stored value is shown as an empty text box, while the original field
        ' keeps the spaces. HasDataChanged will then report that field as changed.
        If intID > 0 Then
            chkEnabled.Checked = blnEnabled
            txtStaffCode.Text = IIf(String.IsNullOrWhiteSpace(strStaffCode), "", strStaffCode)
            txtSurname.Text = IIf(String.IsNullOrWhiteSpace(strSurname), "", strSurname)
            txtForeNames.Text = IIf(String.IsNullOrWhiteSpace(strForenames), "", strForenames)
            txtEmailAddress.Text = IIf(String.IsNullOrWhiteSpace(strEmailAddress), "", strEmailAddress)
        End If

    End Sub

    ''' <summary>
    ''' On a successful SaveData this re-enables the parent and marks the form saved before closing,
    ''' so the Closing handler does not prompt. On failure the form stays open with its edits.
    ''' </summary>
    Private Sub btnSaveandClose_Click(sender As Object, e As EventArgs) Handles btnSaveandClose.Click
        Try
            If SaveData() Then
                StaffAccount.Enabled = True
                StaffAccount.FormMode = Enums.FormMode.EditForm

                If DataAction = Enums.DataAction.INSERT Then
                    'Clear the Form ready for more data, when inserting.
                    txtStaffCode.Text = ""
                    txtSurname.Text = ""
                    txtForeNames.Text = ""
                    txtEmailAddress.Text = ""
                    chkEnabled.Checked = True
                End If

                m_DataSaved = True
                Me.Close()
            Else
                m_DataSaved = False
            End If

        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Inserts the current entry without closing. It then refreshes the parent grid, selects the
    ''' new row and resets the controls for the next entry, with Enabled ticked. On a validation
    ''' failure the message is built a second time to show it.
    ''' </summary>
    Private Sub btnAddAnother_Click(sender As Object, e As EventArgs) Handles btnAddAnother.Click
        Try
            If ValidateData() = "" Then
                ID = InsertData()

                If ID > 0 Then
                    StaffAccount.ExtendedDataGridView1.RefreshGrid()
                    StaffAccount.ExtendedDataGridView1.SelectRecord(ID)

                    txtStaffCode.Text = ""
                    txtSurname.Text = ""
                    txtForeNames.Text = ""
                    txtEmailAddress.Text = ""
                    chkEnabled.Checked = True
                    ' The list is read again without the user just linked, and nothing is selected.
                    Loadcbo()
                    ' intUserID is still 0 in insert mode, so no UNION row is added and the user
                    ' just linked is now excluded by its Staff row.
                    cboUserID.SelectedValue = DBNull.Value

                    ' The saved message shows on this form's label for 4 seconds until
                    ' TimerDisplay_Tick hides it.
                    TimerDisplay.Interval = 4000
                    lblSaveInfo.Text = "The record was saved successfully"
                    lblSaveInfo.Visible = True
                    TimerDisplay.Enabled = True

                End If
            Else
                MsgBox(ValidateData())
            End If

        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Returns True when the record is stored or needs no update. For an insert, success means
    ''' InsertData returned an ID above 0. For an update, both Update_Continue and NoUpdate_Continue
    ''' count as success.
    ''' </summary>
    Private Function SaveData() As Boolean
        Dim blnSuccess As Boolean = False

        Select Case DataAction
            Case Enums.DataAction.INSERT
                If ValidateData() = "" Then
                    ID = InsertData()
                    If ID > 0 Then
                        StaffAccount.ExtendedDataGridView1.RefreshGrid()
                        StaffAccount.ExtendedDataGridView1.SelectRecord(ID)
                        blnSuccess = True

                        ' The message goes on the parent's label with its own timer, because this
                        ' form closes straight after a successful save.
                        MainFormTimerDisplay.Interval = 4000
                        StaffAccount.lblSaveInfo.Text = "The record was saved successfully"
                        StaffAccount.lblSaveInfo.Visible = True
                        MainFormTimerDisplay.Enabled = True
                    End If
                Else
                    MsgBox(ValidateData())
                End If
            Case Enums.DataAction.UPDATE
                Dim DataAction_Update_Result As Integer = DataAction_Update()
                If DataAction_Update_Result = Enums.DataAction_Update.Update_Continue Or DataAction_Update_Result = Enums.DataAction_Update.NoUpdate_Continue Then
                    blnSuccess = True
                    If DataAction_Update_Result = Enums.DataAction_Update.Update_Continue Then
                        MainFormTimerDisplay.Interval = 4000
                        StaffAccount.lblSaveInfo.Text = "The record was saved successfully"
                        StaffAccount.lblSaveInfo.Visible = True
                        MainFormTimerDisplay.Enabled = True
                    End If
                Else
                    blnSuccess = False
                End If
        End Select

        ' An empty parent grid leaves nothing to navigate or save, so the buttons are disabled.
        If StaffAccount.ExtendedDataGridView1.RowCount = 0 Then
            btnBack.Enabled = False
            btnNext.Enabled = False
            btnSaveandClose.Enabled = False
            btnAddAnother.Enabled = False
        End If

        Return blnSuccess

    End Function

    ''' <summary>
    ''' Validates, then saves only if something changed. It returns NoUpdate_NoContinue on a
    ''' validation failure, Update_NoContinue when UpdateData fails, Update_Continue after a save,
    ''' and NoUpdate_Continue when nothing changed. Callers branch on these values.
    ''' </summary>
    Private Function DataAction_Update() As Integer
        Dim intResult As Integer = Enums.DataAction_Update.NoUpdate_Continue

        If ValidateData() = "" Then
            If HasDataChanged() Then
                If UpdateData(ID) Then
                    ' The parent grid row is patched cell by cell from the controls instead of
                    ' being read again from the database.
                    StaffAccount.ExtendedDataGridView1.UpdateValue(SelectedRowIndex, "StaffCode", txtStaffCode.Text)
                    StaffAccount.ExtendedDataGridView1.UpdateValue(SelectedRowIndex, "Surname", txtSurname.Text)
                    StaffAccount.ExtendedDataGridView1.UpdateValue(SelectedRowIndex, "Forenames", txtForeNames.Text)
                    StaffAccount.ExtendedDataGridView1.UpdateValue(SelectedRowIndex, "EmailAddress", txtEmailAddress.Text)
                    ' CStr of the check box gives "True" or "False" for the Enabled cell.
                    StaffAccount.ExtendedDataGridView1.UpdateValue(SelectedRowIndex, "Enabled", CStr(chkEnabled.Checked))
                    Dim strUserName As String = ""
                    If IsNothing(cboUserID.SelectedValue) Then
                        strUserName = ""
                    Else
                        ' Column 1 of the selected row from Loadcbo's query is the user name,
                        ' shown in the grid's UserName column.
                        strUserName = cboUserID.SelectedItem(1)
                    End If
                    StaffAccount.ExtendedDataGridView1.UpdateValue(SelectedRowIndex, "UserName", strUserName)
                    intResult = Enums.DataAction_Update.Update_Continue
                    If StaffAccount.ExtendedDataGridView1.RowCount = 0 Then
                        btnBack.Enabled = False
                        btnNext.Enabled = False
                        btnSaveandClose.Enabled = False
                        btnAddAnother.Enabled = False
                    End If
                Else
                    intResult = Enums.DataAction_Update.Update_NoContinue
                End If
            End If
        Else
            MsgBox(ValidateData())
            intResult = Enums.DataAction_Update.NoUpdate_NoContinue
        End If

        Return intResult

    End Function

    ''' <summary>
    ''' TimerDisplay hides this form's saved message and MainFormTimerDisplay hides the parent's.
    ''' Each one turns itself off on its first tick, so the message shows once for the set interval.
    ''' </summary>
    Friend WithEvents TimerDisplay As New Timer
    Friend WithEvents MainFormTimerDisplay As New Timer

    Private Sub TimerDisplay_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles TimerDisplay.Tick
        TimerDisplay.Enabled = False
        lblSaveInfo.Visible = False
    End Sub

    Private Sub MainFormTimerDisplay_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles MainFormTimerDisplay.Tick
        MainFormTimerDisplay.Enabled = False
        StaffAccount.lblSaveInfo.Visible = False
    End Sub


End Class
End Namespace
