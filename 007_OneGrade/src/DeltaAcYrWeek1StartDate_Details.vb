Imports System.Data.SqlClient

Public Class DeltaAcYrWeek1StartDate_Details
    Private m_ExtendedDataGridSelectedValue As Integer = 0
    Private SelectedRowIndex As Integer
    Private ID As Integer
    ''' <summary>
    ''' Create mode never calls LoadData, so on close HasDataChanged compares the picker against
    ''' this default of Today.
    ''' </summary>
    Private dtStartDate As Nullable(Of Date) = Today
    Private strAcademicYearID As String = ""
    Private intID As Integer = 0
    Private DataAction As Integer
    Private m_DataSaved As Boolean = False
    Private m_UpdateFailed As Boolean = False

    Private Sub DeltaAcYrWeek1StartDate_Details_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Try

            Show()

            ' Get the action TO be performed - EDIT OR CREATE
            If DeltaAcYrWeek1StartDate.FormMode = Enums.FormMode.NewForm Then
                ' This is a create action
                DataAction = Enums.DataAction.INSERT

                ' Disable the move buttons
                btnBack.Visible = False
                ' Create mode has no grid record to step through, so the move buttons are hidden.
                btnNext.Visible = False

                ' Focus on the first control
                txtStartDate.Focus()
            Else
                ' This is an edit action
                DataAction = Enums.DataAction.UPDATE

                '###########################################################################################
                ' Find the row that is selected on the DataGridView
                ' Load the record into the form controls
                ' Add a function call to each of the other controls on the form that have a lookup
                ' Put the code into the UpdateDetails subroutine
                '###########################################################################################

                ' Grab the slected row INDEX from the parent datagridview control
                SelectedRowIndex = DeltaAcYrWeek1StartDate.ExtendedDataGridView1.SelectedRowIndex

                ' Grab the slected row RECORD ID from the parent datagridview control
                ID = DeltaAcYrWeek1StartDate.ExtendedDataGridView1.SelectedRecordID

                ' The form shows the record whose ID the parent grid has selected. UpdateData
                ' later writes back to this same ID.
                LoadData(ID)

                ' Focus on the first control
                btnCancel.Focus()

            End If

        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    Private Function HasDataChanged() As Boolean

        ' This function will return a boolean value based upon whether any of the data
        ' displayed on the userform has changed compared with the values currently saved in the database

        Dim m_HasDataChanged As Boolean = False


        ' ################################################################################
        ' Add code to test if the new value is different from the value already saved
        ' in the database.  
        '#################################################################################

        If IsNothing(dtStartDate) Then
            ' When no date is stored, a ticked picker counts as a change. An unticked picker
            ' counts as no change.
            If txtStartDate.Checked = True Then
                If Len(txtStartDate.Value.ToString) > 0 Then
                    m_HasDataChanged = True
                End If
            End If
        Else
            ' Formatting both sides as dd/MM/yyyy drops the time of day, so only the calendar date
            ' is compared. For example, a stored 09:00 and a picker value of 14:30 on the same day
            ' count as unchanged.
            If CDate(dtStartDate.Value.ToString("dd/MM/yyyy", System.Globalization.CultureInfo.InvariantCulture)) <> CDate(txtStartDate.Value.ToString("dd/MM/yyyy", System.Globalization.CultureInfo.InvariantCulture)) Then
                m_HasDataChanged = True
            End If

            ' Unticking the picker over a stored date counts as a change, even though the
            ' displayed date may still match.
            If txtStartDate.Checked = False Then
                m_HasDataChanged = True
            End If
        End If

        Return m_HasDataChanged

    End Function

    ''' <summary>
    ''' An empty return string means every rule passed. Any other text is the list of messages that
    ''' MsgBox shows.
    ''' </summary>
    Private Function ValidateData() As String

        ' This function will check that all required fields contain data where appropriate and that
        ' any other validation rules are met.
        ' Any error messages will be collated into m_ErrMessage
        ' A blank message indicates that all required fields have been entered.


        Dim m_ErrMessage As String = ""

        If String.IsNullOrWhiteSpace(txtStartDate.Value.ToString) Then m_ErrMessage &= "A Start Date must be entered." & vbNewLine
        txtStartDate.Focus()
        ' This is the check that rejects a cleared or unticked picker. Because of it,
        ' DataAction_Update only reaches UpdateData with a ticked picker.
        If txtStartDate.Checked = False Then m_ErrMessage &= "A Start Date must be entered." & vbNewLine
        txtStartDate.Focus()

        Return m_ErrMessage

    End Function

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click

        Try

            Close()

        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try

    End Sub

    ''' <summary>
    ''' Every path that lets the close go ahead re-enables the parent and sets its FormMode back to
    ''' 2. If the user answers No, the close is cancelled and the parent stays disabled.
    ''' </summary>
    Private Sub Details_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing

        Try
            ' This routine will test if there are un-saved data changes.  If there are, the user will be 
            ' prompted to either confirm the loss of data, or cancel the close operation.

            If m_DataSaved = False Then

                ' The data has NOT been saved
                ' So test if the data has actually been changed

                If HasDataChanged() = True Then

                    ' The data has been changed
                    ' Ask if the user wishes to exit without saving

                    If MsgBox("Are you sure you wish to close?", vbYesNo + vbQuestion) = vbYes Then
                        ' Save was not actioned and the Yes button was clicked
                        ' Enable the parent form
                        ' Set the AllowClose variable to True
                        DeltaAcYrWeek1StartDate.Enabled = True
                        DeltaAcYrWeek1StartDate.FormMode = Enums.FormMode.EditForm
                    Else
                        ' Save was not actioned and the No button was clicked
                        e.Cancel = True
                    End If


                Else
                    ' The data has NOT been changed

                    ' Enable the parent form
                    ' Set the AllowClose variable to True
                    DeltaAcYrWeek1StartDate.Enabled = True
                    DeltaAcYrWeek1StartDate.FormMode = Enums.FormMode.EditForm

                End If
            Else
                ' The data has been saved

                ' Enable the parent form
                ' Set the AllowClose variable to True
                DeltaAcYrWeek1StartDate.Enabled = True
                DeltaAcYrWeek1StartDate.FormMode = Enums.FormMode.EditForm

            End If

        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try

    End Sub
    ''' <summary>
    ''' The clamp only applies when the main window's tab control is on the primary screen. For
    ''' example, a drag to (10, 100) snaps to (30, 100).
    ''' </summary>
    Private Sub DeltaAcYrWeek1StartDate_Details_Move(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Move
        ' Restrict the user from moving the userform off the visible screen
        ' OR
        ' If running over two monitors, restrict the userform from being moved off the primary screen

        Dim X As Integer
        Dim Y As Integer

        Try

            If Screen.FromControl(Main.TabControl1).Primary = True Then
                X = Me.Location.X
                Y = Me.Location.Y

                If X < 30 Then X = 30
                If Y < 45 Then Y = 45

                ' Setting Location raises Move again. The second pass finds X and Y already in
                ' range and sets the same point, so the handler does not keep moving the form.
                Me.Location = New Point(X, Y)
            End If

        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try

    End Sub

    ''' <summary>
    ''' The grid position is captured before saving, because the refresh inside DataAction_Update
    ''' can re-sort the rows and move the record.
    ''' </summary>
    Private Sub btnBack_Click(sender As Object, e As EventArgs) Handles btnBack.Click

        ' #######################################################################################
        ' Change the form reference to the current form - DeltaAcYrWeek1StartDate
        '########################################################################################

        Try
            ' Save the details if required
            Dim intCurrentRowID As Integer = DeltaAcYrWeek1StartDate.ExtendedDataGridView1.GetRowIndex(ID)

            ' Save the record if it has been changed
            Select Case DataAction_Update()

                ' Stay on the current record so the user can correct the validation errors.
                Case Enums.DataAction_Update.NoUpdate_NoContinue
                    ' Validation errors - do not continue
                    Exit Sub
                Case Enums.DataAction_Update.Update_Continue
                    ' Data saved successfully
                    ' Display Save Data Info
                    TimerDisplay.Interval = 4000
                    lblSaveInfo.Text = "The record was saved successfully"
                    lblSaveInfo.Visible = True
                    TimerDisplay.Enabled = True

                    ' Refresh the gridview row to display the newly saved data
                    DeltaAcYrWeek1StartDate.ExtendedDataGridView1.RefreshRow(intCurrentRowID)

                    'If the main data sort has changed, need to find the correct row to return to
                    If DeltaAcYrWeek1StartDate.ExtendedDataGridView1.GetRowIndex(ID) < intCurrentRowID Then
                        DeltaAcYrWeek1StartDate.ExtendedDataGridView1.MoveBackRecord(False)
                    Else
                        DeltaAcYrWeek1StartDate.ExtendedDataGridView1.MoveBackRecord(True)
                    End If

                    ' Grab the slected row INDEX from the parent datagridview control
                    SelectedRowIndex = DeltaAcYrWeek1StartDate.ExtendedDataGridView1.SelectedRowIndex

                Case Enums.DataAction_Update.NoUpdate_Continue
                    ' No action was necessary
                    ' Move to previous row
                    DeltaAcYrWeek1StartDate.ExtendedDataGridView1.MoveBackRecord(True)
            End Select

            ' Grab the slected row RECORD ID from the parent datagridview control
            ID = DeltaAcYrWeek1StartDate.ExtendedDataGridView1.SelectedRecordID

            ' Load the previous row data
            LoadData(ID)

        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try

    End Sub

    ''' <summary>
    ''' Mirrors btnBack_Click, with the position comparison reversed for moving forward.
    ''' </summary>
    Private Sub btnNext_Click(sender As Object, e As EventArgs) Handles btnNext.Click

        ' #######################################################################################
        ' Change the form reference to the current form - DeltaAcYrWeek1StartDate
        '########################################################################################
        Try
            ' Save the details if required
            Dim intCurrentRowID As Integer = DeltaAcYrWeek1StartDate.ExtendedDataGridView1.GetRowIndex(ID)

            ' Save the record if it has been changed
            Select Case DataAction_Update()

                Case Enums.DataAction_Update.NoUpdate_NoContinue
                    ' Validation errors - do not continue
                    Exit Sub
                Case Enums.DataAction_Update.Update_Continue
                    ' Data saved successfully
                    ' Display Save Data Info
                    TimerDisplay.Interval = 4000
                    lblSaveInfo.Text = "The record was saved successfully"
                    lblSaveInfo.Visible = True
                    TimerDisplay.Enabled = True

                    ' Refresh the gridview row to display the newly saved data
                    DeltaAcYrWeek1StartDate.ExtendedDataGridView1.RefreshRow(intCurrentRowID)

                    'If the main data sort has changed, need to find the correct row to return to
                    If DeltaAcYrWeek1StartDate.ExtendedDataGridView1.GetRowIndex(ID) > intCurrentRowID Then
                        DeltaAcYrWeek1StartDate.ExtendedDataGridView1.MoveNextRecord(False)
                    Else
                        DeltaAcYrWeek1StartDate.ExtendedDataGridView1.MoveNextRecord(True)
                    End If

                    ' Grab the slected row INDEX from the parent datagridview control
                    SelectedRowIndex = DeltaAcYrWeek1StartDate.ExtendedDataGridView1.SelectedRowIndex

                Case Enums.DataAction_Update.NoUpdate_Continue
                    ' No action was necessary
                    ' Move to next row
                    DeltaAcYrWeek1StartDate.ExtendedDataGridView1.MoveNextRecord(True)
            End Select

            ' Grab the slected row RECORD ID from the parent datagridview control
            ID = DeltaAcYrWeek1StartDate.ExtendedDataGridView1.SelectedRecordID

            ' Load the next row data
            LoadData(ID)

        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Only StartDate is written; AcademicYearID is shown but never updated. Errors are shown here
    ''' and not rethrown; a failed write sets m_UpdateFailed so the caller does not return 3.
    ''' </summary>
    Private Sub UpdateData(ID As Integer)

        ' Change the form reference to the current form - DeltaAcYrWeek1StartDate

        Dim DBConnString As New DBConnectionString

        Dim ConnString As String = DBConnString.DatabaseConnectionString

        m_UpdateFailed = False

        ' When ConnectionOK is False, nothing is written and this method shows no message.
        If DBConnString.ConnectionOK = True Then

            Try

                Using objConnection As New SqlConnection(ConnString)


                    Using selectCmd As New SqlCommand("UPDATE Delta_AcYrWeek1StartDate SET StartDate = @StartDate WHERE ID = @ID", objConnection)

                        'ID - The query parameters

                        'ID
                        selectCmd.Parameters.Add("@ID", SqlDbType.Int)
                        selectCmd.Parameters("@ID").Value = ID

                        'StartDate
                        selectCmd.Parameters.Add("@StartDate", SqlDbType.DateTime)
                        ' The time of day is dropped, so only the date is stored. An unticked
                        ' picker writes NULL.
                        selectCmd.Parameters("@StartDate").Value = IIf(txtStartDate.Checked = True, CDate(txtStartDate.Value.ToString("dd/MM/yyyy", System.Globalization.CultureInfo.InvariantCulture)), DBNull.Value)

                        selectCmd.CommandType = CommandType.Text

                        objConnection.Open()
                        selectCmd.ExecuteNonQuery()
                        objConnection.Close()

                    End Using
                End Using
            Catch ex As Exception
                m_UpdateFailed = True
                ErrMsgbox.Show("There was a problem saving the data to the database." & vbNewLine & ex.Message, ex.StackTrace)
            Finally

            End Try
        Else
            m_UpdateFailed = True
        End If

    End Sub

    ''' <summary>
    ''' The fields are not reset before reading. If no row matches ID, they keep the values of the
    ''' previously loaded record. On the first load with no match, intID stays 0 and the controls
    ''' are left untouched.
    ''' </summary>
    Private Sub LoadData(ID As Integer)

        '####################################################################################################
        ' Change the form reference to the current form - DeltaAcYrWeek1StartDate
        '####################################################################################################

        Dim DBConnString As New DBConnectionString

        Dim ConnString As String = DBConnString.DatabaseConnectionString

        If DBConnString.ConnectionOK = True Then

            Try

                Using objConnection As New SqlConnection(ConnString)

                    Using selectCmd As New SqlCommand("SELECT * FROM Delta_AcYrWeek1StartDate WHERE ID = @ID", objConnection)

                        ' Add the query parameters
                        selectCmd.Parameters.Add("@ID", SqlDbType.Int)
                        selectCmd.Parameters("@ID").Value = ID

                        selectCmd.CommandType = CommandType.Text

                        objConnection.Open()
                        Dim dr As SqlDataReader = selectCmd.ExecuteReader()
                        While dr.Read()

                            strAcademicYearID = CStr(dr("AcademicYearID"))
                            ' DBNull.ToString gives an empty string, so a NULL StartDate becomes
                            ' Nothing here.
                            dtStartDate = IIf(dr("StartDate").ToString = "", Nothing, (dr("StartDate")))

                            intID = CInt(dr("ID"))

                        End While

                        objConnection.Close()
                    End Using
                End Using
            Catch ex As Exception
                ErrMsgbox.Show("The record could not be read from the database." & vbNewLine & ex.Message, ex.StackTrace)
            Finally

            End Try

        End If


        ' Display the data
        If intID > 0 Then

            If Not IsNothing(dtStartDate) Then
                txtStartDate.Value = dtStartDate.Value
                txtStartDate.Checked = True
                ' Format is not reset here. After a blank record it stays Custom, and this
                ' CustomFormat makes it display as a date again.
                txtStartDate.CustomFormat = "dd/MM/yyyy"
            Else
                ' A single-space custom format makes the picker show blank. The ValueChanged
                ' handler restores dd/MM/yyyy once the user picks a date.
                txtStartDate.CustomFormat = " "
                txtStartDate.Format = DateTimePickerFormat.Custom
                txtStartDate.Checked = False
            End If

            If String.IsNullOrWhiteSpace(strAcademicYearID) Then
                txtAcademicYearID.Text = ""
            Else
                txtAcademicYearID.Text = strAcademicYearID
            End If

        End If

    End Sub

    ''' <summary>
    ''' SaveData only returns True in edit mode, so in create mode this button never closes the
    ''' form.
    ''' </summary>
    Private Sub btnSaveandClose_Click(sender As Object, e As EventArgs) Handles btnSaveandClose.Click

        Try

            ' #######################################################################################
            ' Use the correct form reference - DeltaAcYrWeek1StartDate
            '########################################################################################

            ' Save the record
            If SaveData() = True Then
                ' Data was saved successfully

                ' Enable the parent form
                ' Set the AllowClose variable to True
                DeltaAcYrWeek1StartDate.Enabled = True
                DeltaAcYrWeek1StartDate.FormMode = Enums.FormMode.EditForm

                'Clear the details for quick entry

                If DataAction = Enums.DataAction.INSERT Then
                    txtAcademicYearID.Text = ""
                    txtStartDate.Value = Today
                End If

                ' Set the DataSaved variable to True
                m_DataSaved = True

                ' m_DataSaved is set before Close so the Closing handler skips the unsaved-changes
                ' prompt.
                Close()
            Else
                ' Data was not saved succcessfully
                m_DataSaved = False
                Exit Sub
            End If

        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try

    End Sub

    ''' <summary>
    ''' An unchanged record (4) counts as saved, so Save &amp; Close still closes. The message goes
    ''' to the parent's label and timer because this form is about to close.
    ''' </summary>
    Private Function SaveData() As Boolean

        Dim m_Saved As Boolean = False

        Select Case DataAction

            Case Enums.DataAction.UPDATE
                ' Details - Save Record Changes

                'Call the function to establish User Action

                Select Case DataAction_Update()

                    Case Enums.DataAction_Update.NoUpdate_NoContinue
                        ' The data did not pass the validation checks
                        m_Saved = False
                    Case Enums.DataAction_Update.Update_Continue
                        ' Data Saved Successfully
                        m_Saved = True

                        MainFormTimerDisplay.Interval = 4000
                        DeltaAcYrWeek1StartDate.lblSaveInfo.Text = "The record was saved successfully"
                        DeltaAcYrWeek1StartDate.lblSaveInfo.Visible = True
                        MainFormTimerDisplay.Enabled = True

                    Case Enums.DataAction_Update.NoUpdate_Continue
                        ' Data did not need to be saved
                        m_Saved = True

                End Select

        End Select

        'Disable Buttons if there are no rows in the table
        If DeltaAcYrWeek1StartDate.ExtendedDataGridView1.RowCount = 0 Then
            btnBack.Enabled = False
            btnNext.Enabled = False
            btnSaveandClose.Enabled = False
        End If

        Return m_Saved

    End Function

    ''' <summary>
    ''' Returns 1 when validation or the update fails, 3 when an update was run, and 4 when the data is valid but
    ''' unchanged. The Back, Next and SaveData cases all depend on these three values.
    ''' </summary>
    Private Function DataAction_Update() As Integer
        ' Establish What To Do With The Data - UPDATE
        Dim m_SaveMode As Integer = Enums.DataAction_Update.NoUpdate_Continue

        'check data is valid
        If ValidateData() = "" Then
            If HasDataChanged() Then
                ' Data Valid And Has Changed - Save Data
                UpdateData(ID)
                If m_UpdateFailed Then Return Enums.DataAction_Update.NoUpdate_NoContinue
                'Force DataGridView to update
                DeltaAcYrWeek1StartDate.ExtendedDataGridView1.RefreshGrid()

                'Refocus the row selection on the saved record
                DeltaAcYrWeek1StartDate.ExtendedDataGridView1.SelectRecord(ID)


                ' Set Mode - Data Saved
                m_SaveMode = Enums.DataAction_Update.Update_Continue

                'Disable Buttons if there are no rows in the table
                If DeltaAcYrWeek1StartDate.ExtendedDataGridView1.RowCount = 0 Then
                    btnBack.Enabled = False
                    btnNext.Enabled = False
                    btnSaveandClose.Enabled = False
                End If
            End If
        Else
            ' Data Invalid - Display Validation Errors
            MsgBox(ValidateData())

            ' Set Mode - Validation Errors
            m_SaveMode = Enums.DataAction_Update.NoUpdate_NoContinue
        End If

        Return m_SaveMode

    End Function

    '##### CONTROL SPECIFIC CODE #####

    Friend WithEvents TimerDisplay As New System.Windows.Forms.Timer
    ''' <summary>
    ''' The handler disables the timer on its first tick, so the save message shows once for the
    ''' 4000 ms interval and then hides.
    ''' </summary>
    Private Sub TimerDisplay_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TimerDisplay.Tick
        TimerDisplay.Enabled = False
        lblSaveInfo.Visible = False
    End Sub
    Friend WithEvents MainFormTimerDisplay As New System.Windows.Forms.Timer
    Private Sub MainFormTimerDisplay_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles MainFormTimerDisplay.Tick
        MainFormTimerDisplay.Enabled = False
        DeltaAcYrWeek1StartDate.lblSaveInfo.Visible = False
    End Sub

    ''' <summary>
    ''' Blanking and unticking the picker makes HasDataChanged report a change when a date is
    ''' stored. ValidateData will then refuse to save it.
    ''' </summary>
    Private Sub btnClearStartDate_Click(sender As Object, e As EventArgs) Handles btnClearStartDate.Click
        txtStartDate.CustomFormat = " "
        txtStartDate.Format = DateTimePickerFormat.Custom
        txtStartDate.Checked = False
    End Sub

    Private Sub txtStartDate_ValueChanged(sender As Object, e As EventArgs) Handles txtStartDate.ValueChanged
        txtStartDate.CustomFormat = "dd/MM/yyyy"
    End Sub
End Class
