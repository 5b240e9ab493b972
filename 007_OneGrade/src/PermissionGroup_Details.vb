' Edits one permission group record in a details window opened over the PermissionGroup list form,
' in insert or update mode as chosen from PermissionGroup.FormMode at load. LoadData reads a row
' into private fields and then into the controls, and those fields stay as the baseline that
' HasDataChanged compares the controls against. Saves go through ValidateData and then either
' InsertData or DataAction_Update with UpdateData, after which the list grid is refreshed and the
' saved record reselected. Back and Next save the current record before stepping the grid and
' loading the next one. The Closing handler re-enables the list form and asks before discarding
' changes.
Imports System.Data.SqlClient
Imports System.ComponentModel

Public Class PermissionGroup_Details

    Private m_ExtendedDataGridSelectedValue As Integer = 0
    Private SelectedRowIndex As Integer
    ''' <summary>
    ''' Key of the record being edited. It is set from the grid selection in update mode and by
    ''' InsertData after an insert, and it is passed to LoadData and UpdateData.
    ''' </summary>
    Private PermissionGroupID As Integer
    ''' <summary>
    ''' These are the values last read by LoadData and the baseline HasDataChanged compares with the
    ''' controls. In insert mode nothing is loaded, so the baseline stays an empty name, active, and
    ''' type 0.
    ''' </summary>
    Private strPermissionGroupName As String = ""
    Private blnIsActive As Boolean = True
    ''' <summary>
    ''' When True, LoadData and the load handler disable the name, type and active controls.
    ''' </summary>
    Private blnIsSystem As Boolean = False
    Private PermissionGroupTypeID As Integer = 0
    ''' <summary>
    ''' Key read back by LoadData. The controls are only filled when it is positive, and it keeps
    ''' its value from one load to the next.
    ''' </summary>
    Private intID As Integer = 0
    ''' <summary>
    ''' Set once at load from PermissionGroup.FormMode; SaveData branches on it to insert or update.
    ''' </summary>
    Private DataAction As Integer 'New, Update
    ''' <summary>
    ''' Set just before Close after a successful Save and Close, so the Closing handler skips its
    ''' discard prompt.
    ''' </summary>
    Private m_DataSaved As Boolean = False
    ''' <summary>
    ''' Result flag of the latest UpdateData call. It is cleared at the start of that call and read
    ''' by DataAction_Update straight after it.
    ''' </summary>
    Private m_UpdateFailed As Boolean = False

    Private Sub InYearGradeEffort_Details_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try
            ' Showing the form first lets the Focus calls below take effect, since a hidden
            ' control cannot take focus.
            Me.Show()

            txtPermissionGroupName.Enabled = True
            cboPermissionGroupType.enabled = True
            chkIsActive.Enabled = True

            ' In insert mode the navigation buttons are hidden and Active is ticked and locked, so
            ' a new group always starts active.
            If PermissionGroup.FormMode = Enums.FormMode.NewForm Then 'Insert
                DataAction = Enums.DataAction.INSERT
                btnBack.Visible = False
                btnNext.Visible = False
                chkIsActive.Checked = True
                chkIsActive.Enabled = False
                txtPermissionGroupName.Focus()
                Loadcbo()
            Else 'Update
                DataAction = Enums.DataAction.UPDATE
                btnAddAnother.Visible = False

                SelectedRowIndex = PermissionGroup.ExtendedDataGridView1.SelectedRowIndex
                ' Loadcbo must run before LoadData. LoadData sets
                ' cboPermissionGroupType.SelectedValue, and that only finds an item once the
                ' DataTable is bound.
                Loadcbo()
                PermissionGroupID = PermissionGroup.ExtendedDataGridView1.SelectedRecordID
                LoadData(PermissionGroupID)

                'Check do we enable/disable some fields
                If blnIsSystem Then
                    txtPermissionGroupName.Enabled = False
                    cboPermissionGroupType.enabled = False
                    chkIsActive.Enabled = False
                Else
                    ' For a non-system record only Active is re-enabled here, because LoadData has
                    ' already set the enabled state of all three controls.
                    chkIsActive.Enabled = True
                End If

                btnCancel.Focus()

            End If
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Binds the type combo to every row of PermissionGroupType, with the ID as the value and the
    ''' name as the display text. Finally restores the normal cursor whether or not the query fails,
    ''' and a failure only shows an error box.
    ''' </summary>
    Private Sub Loadcbo()

        Dim DBCS As New DBConnectionString
        Dim strDatabaseConnectionString As String = DBCS.DatabaseConnectionString

        Try
            Windows.Forms.Cursor.Current = Cursors.WaitCursor

            Dim strSql As String
            strSql = "SELECT PermissionGroupTypeID, PermissionGroupTypeName FROM PermissionGroupType "

            Using con As New SqlConnection(strDatabaseConnectionString)
                con.Open()
                Using cmd As New SqlCommand(strSql, con)
                    Dim reader As SqlDataReader = cmd.ExecuteReader()
                    Dim dt As New DataTable
                    dt.Load(reader)

                    ' ValueMember and DisplayMember are set before DataSource so the binding uses
                    ' the right columns from the start.
                    cboPermissionGroupType.ValueMember = "PermissionGroupTypeID"
                    cboPermissionGroupType.DisplayMember = "PermissionGroupTypeName"
                    cboPermissionGroupType.DataSource = dt
                    cboPermissionGroupType.Enabled = True
                    con.Close()
                End Using
            End Using

        Catch ex As Exception
            ErrMsgbox.Show("There was a problem connecting to the SQL Server Database." & vbCrLf & ex.Message, ex.StackTrace)
        Finally
            Windows.Forms.Cursor.Current = Cursors.Default
        End Try

    End Sub

    ''' <summary>
    ''' Compares each editable control with the baseline fields and returns True if any differs. A
    ''' missing combo selection counts as type 0. With a stored type of 7 and nothing selected, the
    ''' result is True. A new record with no name typed, Active ticked and nothing selected matches
    ''' the baseline ("", True, 0) and counts as unchanged.
    ''' </summary>
    Private Function HasDataChanged() As Boolean

        Dim blnOutcome As Boolean = False

        'Check each field on the screen to check for changes
        If strPermissionGroupName <> txtPermissionGroupName.Text.ToString() Then
            blnOutcome = True
        End If
        If blnIsActive <> chkIsActive.Checked Then
            blnOutcome = True
        End If
        If PermissionGroupTypeID <> IIf(IsNothing(cboPermissionGroupType.SelectedValue), 0, cboPermissionGroupType.SelectedValue) Then
            blnOutcome = True
        End If

        Return blnOutcome

    End Function

    ''' <summary>
    ''' Returns an empty string when the input is acceptable, otherwise one message. The checks run
    ''' in order, and a later failing check replaces an earlier message. So a blank name with no
    ''' type selected reports only the type message. Callers treat only the empty string as valid.
    ''' </summary>
    Private Function ValidateData() As String
        Dim strError As String = ""
        If String.IsNullOrWhiteSpace(txtPermissionGroupName.Text.ToString()) Then
            strError = "A Permission Group Name must be entered."
        End If
        ' Len counts the characters of the text, so 150 characters pass and 151 fail.
        If Len(txtPermissionGroupName.Text.ToString()) > 150 Then
            strError = "The Grade is longer than 150 characters."
        End If
        If chkIsActive.Checked = False And chkIsActive.Checked = True Then
            strError = "The Checkbox must be ticked or unticked."
        End If
        If IsNothing(cboPermissionGroupType.SelectedValue) Then
            strError = "You must select whether this User Account is for Staff or a Student."
        End If

        Return strError
    End Function

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        ' Close raises the Closing handler, which decides whether unsaved edits stop the form from
        ' closing.
        Try
            Close()
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Every path that lets the form close re-enables the list form and sets its mode back to
    ''' EditForm. Only a No answer to the prompt cancels the close. The prompt appears only when
    ''' nothing was saved through Save and Close and HasDataChanged finds an edit.
    ''' </summary>
    Private Sub Details_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        Try

            If m_DataSaved = False Then
                If HasDataChanged() Then
                    ' Adding vbYesNo and vbQuestion combines the button and icon flags into one
                    ' style.
                    If MsgBox("Are you sure you wish to close?", CType(vbYesNo + vbQuestion, MsgBoxStyle)) = vbYes Then
                        'Enable all fields in main form 
                        PermissionGroup.Enabled = True
                        PermissionGroup.FormMode = Enums.FormMode.EditForm
                    Else 'Don't continue to close this form
                        e.Cancel = True
                    End If
                Else
                    'Enable all fields in main form
                    PermissionGroup.Enabled = True
                    PermissionGroup.FormMode = Enums.FormMode.EditForm
                End If
            Else
                'Enable all fields in main form
                PermissionGroup.Enabled = True
                PermissionGroup.FormMode = Enums.FormMode.EditForm
            End If

        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Keeps the window at least 30 pixels from the left and 45 from the top while the screen
    ''' holding Main.TabControl1 is the primary screen. For example, a drag to (10, 100) is moved to
    ''' (30, 100). The screen test looks at that control on Main, not at this form.
    ''' </summary>
    Private Sub PermissionGroup_Details_Move(sender As Object, e As EventArgs) Handles Me.Move
        Try
            'Check if this form is not being dragged off to the second screen
            If Screen.FromControl(Main.TabControl1).Primary = True Then
                Dim X = Location.X
                Dim Y = Location.Y


                If X < 30 Then
                    X = 30
                End If
                If Y < 45 Then
                    Y = 45
                End If

                Location = New Point(X, Y)
            End If

        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Saves the current record through DataAction_Update, then steps the grid back one record and
    ''' loads it. The row index is taken before saving because the save refreshes the grid, and the
    ''' refresh can place the record on another row. For example, if a record at row 5 lands on row
    ''' 2, then 2 &lt; 5 and MoveBackRecord gets False; otherwise it gets True.
    ''' </summary>
    Private Sub btnBack_Click(sender As Object, e As EventArgs) Handles btnBack.Click
        Try
            'First save highlighted record
            Dim IntSelectedrow As Integer
            IntSelectedrow = PermissionGroup.ExtendedDataGridView1.GetRowIndex(PermissionGroupID)

            Dim intsave As Integer
            intsave = DataAction_Update()
            ' NoUpdate_NoContinue means validation or the update failed, so the form stays on the
            ' current record.
            If intsave = Enums.DataAction_Update.NoUpdate_NoContinue Then
                'Don't close the screen and exit
            Else 'Save OK
                If intsave = Enums.DataAction_Update.Update_Continue Then
                    'Display Save Info
                    TimerDisplay.Interval = 4000
                    lblSaveInfo.Text = "The record was saved successfully"
                    lblSaveInfo.Visible = True
                    TimerDisplay.Enabled = True

                    ' RefreshRow uses the row index captured before the save and refresh.
                    PermissionGroup.ExtendedDataGridView1.RefreshRow(IntSelectedrow)

                    'Save was updated
                    If PermissionGroup.ExtendedDataGridView1.GetRowIndex(PermissionGroupID) < IntSelectedrow Then
                        PermissionGroup.ExtendedDataGridView1.MoveBackRecord(False)
                    Else
                        PermissionGroup.ExtendedDataGridView1.MoveBackRecord(True)
                    End If

                    SelectedRowIndex = PermissionGroup.ExtendedDataGridView1.SelectedRowIndex
                ElseIf intsave = Enums.DataAction_Update.NoUpdate_Continue Then
                    PermissionGroup.ExtendedDataGridView1.MoveBackRecord(True)
                End If

                ' The record now selected in the grid becomes the one edited here. LoadData resets
                ' the baseline fields for it, so later change checks compare against that record.
                PermissionGroupID = PermissionGroup.ExtendedDataGridView1.SelectedRecordID
                LoadData(PermissionGroupID)

            End If
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Mirrors btnBack_Click going forward, comparing with greater-than. For example, a record at
    ''' row 2 that lands on row 5 after the refresh gives MoveNextRecord(False), and any other case
    ''' passes True.
    ''' </summary>
    Private Sub btnNext_Click(sender As Object, e As EventArgs) Handles btnNext.Click
        Try
            'First save highlighted record
            Dim IntSelectedrow As Integer
            IntSelectedrow = PermissionGroup.ExtendedDataGridView1.GetRowIndex(PermissionGroupID)

            Dim intsave As Integer
            intsave = DataAction_Update()
            If intsave = Enums.DataAction_Update.NoUpdate_NoContinue Then
                'Don't close the screen and exit
            Else 'Save OK
                If intsave = Enums.DataAction_Update.Update_Continue Then
                    'Display Save Info
                    TimerDisplay.Interval = 4000
                    lblSaveInfo.Text = "The record was saved successfully"
                    lblSaveInfo.Visible = True
                    TimerDisplay.Enabled = True

                    PermissionGroup.ExtendedDataGridView1.RefreshRow(IntSelectedrow)

                    'Save was updated
                    If PermissionGroup.ExtendedDataGridView1.GetRowIndex(PermissionGroupID) > IntSelectedrow Then
                        PermissionGroup.ExtendedDataGridView1.MoveNextRecord(False)
                    Else
                        PermissionGroup.ExtendedDataGridView1.MoveNextRecord(True)
                    End If

                    SelectedRowIndex = PermissionGroup.ExtendedDataGridView1.SelectedRowIndex
                ElseIf intsave = Enums.DataAction_Update.NoUpdate_Continue Then
                    PermissionGroup.ExtendedDataGridView1.MoveNextRecord(True)
                End If

                PermissionGroupID = PermissionGroup.ExtendedDataGridView1.SelectedRecordID
                LoadData(PermissionGroupID)

            End If
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Inserts a row from the control values and returns the new key from SELECT SCOPE_IDENTITY()
    ''' in the same batch, also storing it in PermissionGroupID. An exception shows an error box and
    ''' yields 0. Callers treat 0 as a failed insert, because they only continue when the key is
    ''' positive.
    ''' </summary>
    Private Function InsertData() As Integer

        Dim DBCS As New DBConnectionString
        Dim strDatabaseConnectionString As String = DBCS.DatabaseConnectionString
        If DBCS.ConnectionOK Then
            Try

                Using con As New SqlConnection(strDatabaseConnectionString)
                    Using cmd As New SqlCommand("INSERT PermissionGroup (PermissionGroupName, PermissionGroupTypeID, IsActive, IsSystem, CreatedBy, CreatedDate) VALUES (@PermissionGroupName, @PermissionGroupTypeID, @IsActive, @IsSystem, @CreatedBy, @CreatedDate); SELECT SCOPE_IDENTITY()", con)
                        'Create Parameters for objects where the Datatype is not text
                        cmd.Parameters.Add("@PermissionGroupName", SqlDbType.VarChar)
                        cmd.Parameters("@PermissionGroupName").Value = txtPermissionGroupName.Text.ToString()
                        cmd.Parameters.Add("@PermissionGroupTypeID", SqlDbType.Int)
                        cmd.Parameters("@PermissionGroupTypeID").Value = cboPermissionGroupType.SelectedValue
                        cmd.Parameters.Add("@IsActive", SqlDbType.Bit)
                        cmd.Parameters("@IsActive").Value = chkIsActive.Checked
                        cmd.Parameters.Add("@IsSystem", SqlDbType.Bit)
                        ' IsSystem is taken from chkIsSystem, which LoadData fills from the loaded
                        ' record.
                        cmd.Parameters("@IsSystem").Value = chkIsSystem.Checked
                        cmd.Parameters.Add("@CreatedBy", SqlDbType.VarChar)
                        ' CreatedBy and CreatedDate record the current system user name and the
                        ' local time from Now.
                        cmd.Parameters("@CreatedBy").Value = GlobalVariables.SystemUserName
                        cmd.Parameters.Add("@CreatedDate", SqlDbType.DateTime)
                        cmd.Parameters("@CreatedDate").Value = Now
                        cmd.CommandType = CommandType.Text
                        con.Open()
                        ' ExecuteScalar returns the identity as a numeric object, and CInt
                        ' converts it to the Integer key.
                        PermissionGroupID = CInt(cmd.ExecuteScalar)
                        con.Close()
                    End Using
                End Using

            Catch ex As Exception
                ErrMsgbox.Show("There was a problem saving the data to the database." & vbCrLf & ex.Message, ex.StackTrace)
                PermissionGroupID = 0
            Finally
            End Try

        Else
            PermissionGroupID = 0
        End If

        ' When ConnectionOK is false no insert runs, and 0 is returned.
        Return PermissionGroupID

    End Function

    ''' <summary>
    ''' Writes the control values over the row with the given key, a parameter that hides the field
    ''' of the same name, and stamps LastModifiedBy and LastModifiedDate. It returns nothing.
    ''' Instead, m_UpdateFailed is cleared first and set when the connection check fails or the
    ''' command throws, so the flag describes this call only.
    ''' </summary>
    Private Sub UpdateData(ByVal PermissionGroupID As Integer)

        m_UpdateFailed = False

        Dim DBCS As New DBConnectionString
        Dim strDatabaseConnectionString As String = DBCS.DatabaseConnectionString
        If DBCS.ConnectionOK Then
            Try
                Using con As New SqlConnection(strDatabaseConnectionString)
                    Using cmd As New SqlCommand("UPDATE PermissionGroup SET PermissionGroupName = @PermissionGroupName, PermissionGroupTypeID = @PermissionGroupTypeID, IsActive = @IsActive, IsSystem = @IsSystem, LastModifiedBy = @LastModifiedBy, LastModifiedDate = @LastModifiedDate WHERE PermissionGroupID = @PermissionGroupID", con)
                        'Create Parameters for objects where the Datatype is not text
                        cmd.Parameters.Add("@PermissionGroupID", SqlDbType.Int)
                        cmd.Parameters("@PermissionGroupID").Value = PermissionGroupID
                        cmd.Parameters.Add("@PermissionGroupName", SqlDbType.VarChar)
                        cmd.Parameters("@PermissionGroupName").Value = txtPermissionGroupName.Text.ToString()
                        cmd.Parameters.Add("@PermissionGroupTypeID", SqlDbType.Int)
                        cmd.Parameters("@PermissionGroupTypeID").Value = cboPermissionGroupType.SelectedValue
                        cmd.Parameters.Add("@IsActive", SqlDbType.Bit)
                        cmd.Parameters("@IsActive").Value = chkIsActive.Checked
                        cmd.Parameters.Add("@IsSystem", SqlDbType.Bit)
                        cmd.Parameters("@IsSystem").Value = chkIsSystem.Checked
                        cmd.Parameters.Add("@LastModifiedBy", SqlDbType.VarChar)
                        cmd.Parameters("@LastModifiedBy").Value = GlobalVariables.SystemUserName
                        cmd.Parameters.Add("@LastModifiedDate", SqlDbType.DateTime)
                        cmd.Parameters("@LastModifiedDate").Value = Now
                        cmd.CommandType = CommandType.Text
                        con.Open()
                        cmd.ExecuteNonQuery()
                        con.Close()
                    End Using
                End Using

            Catch ex As Exception
                ErrMsgbox.Show("There was a problem saving the data to the database." & vbCrLf & ex.Message, ex.StackTrace)
                m_UpdateFailed = True
            Finally
            End Try

        Else
            m_UpdateFailed = True
        End If

    End Sub

    ''' <summary>
    ''' Reads the record with the given key into the baseline fields, then copies them into the
    ''' controls when intID is positive. It then enables or disables the editable controls by
    ''' blnIsSystem, even when no row was read, using the value from the last successful read. A
    ''' read error only shows a message, and a failed connection check runs no query.
    ''' </summary>
    Private Sub LoadData(ByVal PermissionGroupID As Integer)

        Dim DBCS As New DBConnectionString
        Dim strDatabaseConnectionString As String = DBCS.DatabaseConnectionString
        If DBCS.ConnectionOK Then
            Try
                Using con As New SqlConnection(strDatabaseConnectionString)
                    Using cmd As New SqlCommand("SELECT * FROM PermissionGroup WHERE PermissionGroupID = @PermissionGroupID", con)
                        'Create Parameters for objects where the Datatype is not text
                        cmd.Parameters.Add("@PermissionGroupID", SqlDbType.Int)
                        cmd.Parameters("@PermissionGroupID").Value = PermissionGroupID
                        cmd.CommandType = CommandType.Text
                        con.Open()
                        Dim sdr As SqlDataReader = cmd.ExecuteReader()
                        While sdr.Read
                            strPermissionGroupName = sdr("PermissionGroupName").ToString()
                            ' A PermissionGroupTypeID that is not numeric, such as a database
                            ' null, is stored as 0.
                            PermissionGroupTypeID = IIf(IsNumeric(sdr("PermissionGroupTypeID")), sdr("PermissionGroupTypeID"), 0)
                            blnIsActive = sdr("IsActive")
                            blnIsSystem = sdr("IsSystem")
                            intID = sdr("PermissionGroupID")
                        End While
                        con.Close()
                    End Using
                End Using

            Catch ex As Exception
                ErrMsgbox.Show("The record could not be read from the database." & vbCrLf & ex.Message, ex.StackTrace)
            Finally
            End Try
        End If

        'Called Data to the fields on screen
        If intID > 0 Then
            ' A name that is empty or only whitespace is shown as an empty box.
            txtPermissionGroupName.Text = IIf(String.IsNullOrWhiteSpace(strPermissionGroupName) = True, "", strPermissionGroupName)
            chkIsActive.Checked = blnIsActive
            chkIsSystem.Checked = blnIsSystem
            cboPermissionGroupType.selectedvalue = PermissionGroupTypeID
        End If

        'Check do we enable/disable some fields
        If blnIsSystem Then
            txtPermissionGroupName.Enabled = False
            cboPermissionGroupType.Enabled = False
            chkIsActive.Enabled = False
        Else
            txtPermissionGroupName.Enabled = True
            cboPermissionGroupType.Enabled = True
            chkIsActive.Enabled = True
        End If

    End Sub

    ''' <summary>
    ''' On a successful save the list form is re-enabled and m_DataSaved is set before Close, so the
    ''' Closing handler closes without asking. A failed save leaves the form open with the flag
    ''' False.
    ''' </summary>
    Private Sub btnSaveandClose_Click(sender As Object, e As EventArgs) Handles btnSaveandClose.Click
        Try

            If SaveData() Then
                'Enable all fields in main form
                PermissionGroup.Enabled = True
                PermissionGroup.FormMode = Enums.FormMode.EditForm
                'Clear Fields if the form is in Add Mode 
                If DataAction = Enums.DataAction.INSERT Then
                    txtPermissionGroupName.Text = ""
                    chkIsActive.Checked = True
                End If
                m_DataSaved = True
                Close()
            Else
                m_DataSaved = False
            End If

        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Inserts the current values and keeps the form open for another entry. On success the grid is
    ''' refreshed, the new record selected, the name cleared and Active ticked again, while the type
    ''' selection is kept. The confirmation uses this form's own label and timer because this form
    ''' stays visible.
    ''' </summary>
    Private Sub btnAddAnother_Click(sender As Object, e As EventArgs) Handles btnAddAnother.Click
        Try
            If ValidateData() = "" Then
                'Save the record
                PermissionGroupID = InsertData()
                If PermissionGroupID > 0 Then
                    'Reload the Datagrid to refresh the records
                    PermissionGroup.ExtendedDataGridView1.RefreshGrid()
                    'Select the record that was saved
                    PermissionGroup.ExtendedDataGridView1.SelectRecord(PermissionGroupID)
                    'Clear Fields
                    txtPermissionGroupName.Text = ""
                    chkIsActive.Checked = True

                    TimerDisplay.Interval = 4000
                    lblSaveInfo.Text = "The record was saved successfully"
                    lblSaveInfo.Visible = True
                    TimerDisplay.Enabled = True

                End If
            Else
                ' ValidateData runs a second time to get the message text for the box.
                MsgBox(ValidateData())
            End If

        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Returns True when the record may be left: after a successful insert, or in update mode when
    ''' the update succeeded or nothing had changed. The confirmation goes to the label on
    ''' PermissionGroup through MainFormTimerDisplay, because Save and Close then closes this form.
    ''' </summary>
    Private Function SaveData() As Boolean
        Dim blnSaveOK As Boolean = False
        Select Case DataAction
            Case Enums.DataAction.INSERT 'Insert
                If ValidateData() = "" Then
                    'Save the record
                    PermissionGroupID = InsertData()
                    If PermissionGroupID > 0 Then
                        'Reload the Datagrid to refresh the records
                        PermissionGroup.ExtendedDataGridView1.RefreshGrid()
                        'Select the record that was saved
                        PermissionGroup.ExtendedDataGridView1.SelectRecord(PermissionGroupID)

                        blnSaveOK = True

                        MainFormTimerDisplay.Interval = 4000
                        PermissionGroup.lblSaveInfo.Text = "The record was saved successfully"
                        PermissionGroup.lblSaveInfo.Visible = True
                        MainFormTimerDisplay.Enabled = True

                    End If
                Else
                    MsgBox(ValidateData())
                End If
            Case Enums.DataAction.UPDATE 'Update
                'Update record
                Dim intsave As Integer
                intsave = DataAction_Update()
                If intsave = Enums.DataAction_Update.Update_Continue Or intsave = Enums.DataAction_Update.NoUpdate_Continue Then
                    blnSaveOK = True
                    If intsave = Enums.DataAction_Update.Update_Continue Then

                        MainFormTimerDisplay.Interval = 4000
                        PermissionGroup.lblSaveInfo.Text = "The record was saved successfully"
                        PermissionGroup.lblSaveInfo.Visible = True
                        MainFormTimerDisplay.Enabled = True
                    End If
                Else
                    blnSaveOK = False

                End If
        End Select

        ' With no rows left in the grid, the navigation, add and save buttons are disabled.
        If PermissionGroup.ExtendedDataGridView1.RowCount = 0 Then
            btnBack.enabled = False
            btnNext.enabled = False
            btnAddAnother.enabled = False
            btnSaveandClose.enabled = False
        End If

        Return blnSaveOK

    End Function

    ''' <summary>
    ''' Returns one of three Enums.DataAction_Update outcomes. NoUpdate_Continue means the input is
    ''' valid but unchanged, so no database call is made. Update_Continue follows a successful
    ''' update. NoUpdate_NoContinue means validation failed, with the message shown, or UpdateData
    ''' set m_UpdateFailed. After an attempted update the grid is refreshed and the record
    ''' reselected, even when the update failed.
    ''' </summary>
    Private Function DataAction_Update() As Integer

        Dim intOutcome As Integer = Enums.DataAction_Update.NoUpdate_Continue
        'Save the record
        If ValidateData() = "" Then
            If HasDataChanged() Then
                ' UpdateData shows its own database errors and returns nothing, so 3 is returned
                ' once the update has been attempted, or 1 if it failed.
                UpdateData(PermissionGroupID)
                'Reload the Datagrid to refresh the records
                PermissionGroup.ExtendedDataGridView1.RefreshGrid()
                'Select the record that was saved
                PermissionGroup.ExtendedDataGridView1.SelectRecord(PermissionGroupID)

                intOutcome = Enums.DataAction_Update.Update_Continue
                If m_UpdateFailed Then intOutcome = Enums.DataAction_Update.NoUpdate_NoContinue

                If PermissionGroup.ExtendedDataGridView1.RowCount = 0 Then
                    btnBack.enabled = False
                    btnNext.enabled = False
                    btnAddAnother.enabled = False
                    btnSaveandClose.enabled = False
                End If

            End If
        Else
            MsgBox(ValidateData())
            intOutcome = Enums.DataAction_Update.NoUpdate_NoContinue
        End If

        ' Assigning to the function name sets the value the function returns.
        DataAction_Update = intOutcome

    End Function

    ''' <summary>
    ''' One-shot timer. Each save sets a 4000 ms interval, which is 4 seconds, and enables it. The
    ''' tick disables the timer and hides the save message on this form.
    ''' </summary>
    Friend WithEvents TimerDisplay As System.Windows.Forms.Timer = New System.Windows.Forms.Timer
    Private Sub TimerDisplay_Tick(sender As Object, e As EventArgs) Handles TimerDisplay.Tick
        TimerDisplay.Enabled = False
        lblSaveInfo.Visible = False
    End Sub

    ''' <summary>
    ''' Same one-shot pattern as TimerDisplay, but it hides the save message that SaveData shows on
    ''' PermissionGroup.
    ''' </summary>
    Friend WithEvents MainFormTimerDisplay As System.Windows.Forms.Timer = New System.Windows.Forms.Timer
    Private Sub MainFormTimerDisplay_Tick(sender As Object, e As EventArgs) Handles MainFormTimerDisplay.Tick
        MainFormTimerDisplay.Enabled = False
        PermissionGroup.lblSaveInfo.Visible = False
    End Sub
End Class
