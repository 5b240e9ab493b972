Imports System.Data.SqlClient
Imports ValnoRa   ' A Reference to this project has been added, which contains OneGradeImportClass and SupportingClasses

Public Class DeltaStudentInformationFlagDefinition_Details
    Private m_ExtendedDataGridSelectedValue As Integer = 0
    Private SelectedRowIndex As Integer
    Dim ID As Integer

    ''' <summary>
    ''' Values as last loaded from the database. HasDataChanged compares the controls against these.
    ''' In Create mode they stay empty and False, so any entry counts as a change.
    ''' </summary>
    Private strSystemName As String = ""
    Private strShortDisplayName As String = ""
    Private strDisplayName As String = ""
    Private blnIsVisible As Boolean = False
    Private intID As Integer = 0

    Dim DataAction As Integer
    Dim m_DataSaved As Boolean = False
    Private m_UpdateFailed As Boolean = False

    Private Sub DeltaStudentInformationFlagDefinition_Details_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Try
            ' The form is shown first because Focus has no effect on a control that is not yet
            ' visible.
            Me.Show()

            ' DataAction 1 is create and 2 is edit. SaveData acts only on 2.
            If DeltaStudentInformationFlagDefinition.FormMode = FormModes.Create Then

                DataAction = Enums.DataAction.INSERT

                btnBack.Visible = False
                btnNext.Visible = False
                txtDisplayName.Focus()
            Else
                DataAction = Enums.DataAction.UPDATE

                ' ID is the record key used by LoadData and UpdateData. It is not the grid row
                ' index.
                SelectedRowIndex = DeltaStudentInformationFlagDefinition.ExtendedDataGridView1.SelectedRowIndex
                ID = DeltaStudentInformationFlagDefinition.ExtendedDataGridView1.SelectedRecordID

                LoadData(ID)
                txtDisplayName.Focus()
            End If


        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    ' See if the contents of the form differ from the data in the record being modified.
    Private Function HasDataChanged() As Boolean
        Dim blnDataChanged As Boolean = False

        ' Compare each of the contents of the controls against the values originally loaded from the database.
        If strSystemName <> txtSystemName.Text.ToString Then blnDataChanged = True
        If strDisplayName <> txtDisplayName.Text.ToString Then blnDataChanged = True
        If strShortDisplayName <> txtShortDisplayName.Text.ToString Then blnDataChanged = True
        If blnIsVisible <> chkIsVisible.Checked Then blnDataChanged = True

        Return blnDataChanged
    End Function

    ''' <summary>
    ''' Returns an empty string when the input is valid, otherwise one message. Each later check
    ''' overwrites strMsg, so only the last failing rule is reported. For example, an over-long
    ''' Display Name and an over-long Short Name together show only the Short Name message.
    ''' </summary>
    Private Function ValidateData() As String

        Dim strMsg As String = ""

        ' Make sure the user has entered something in all the required fields.
        If String.IsNullOrWhiteSpace(txtSystemName.Text.ToString) Then

            strMsg = "A System Name must be entered."

        End If

        If Len(txtSystemName.Text.ToString) > 50 Then

            strMsg = "The System Name is longer than 50 characters."

        End If

        If Len(txtDisplayName.Text.ToString) > 100 Then

            strMsg = "The Display Name is longer than 100 characters."

        End If

        If Len(txtShortDisplayName.Text.ToString) > 12 Then

            strMsg = "The Short Name is longer than 12 characters."

        End If
        If chkIsVisible.Checked = False AndAlso chkIsVisible.Checked = True Then

            strMsg = "Is Visible must be checked or unchecked"

        End If

        Return strMsg
    End Function

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click

        Try
            Me.Close()
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    Private Sub Details_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        Try

            ' Every path that lets the form close re-enables the list form and returns it to
            ' Browse. Cancelling the close leaves the list form as it was. Escape reaches here
            ' too, because btnCancel is the form's CancelButton.
            If m_DataSaved = False Then   'If the user has already clicked the saveandclose btn, and the system is closing the frm, this code should be skipped.
                ' If the data on the screen differs from the original data on the screen if it was being edited, verify with the operator that they wish to exit.

                If Me.HasDataChanged Then
                    If MsgBox("Are you sure you wish to close?", MsgBoxStyle.YesNo + MsgBoxStyle.Question) = MsgBoxResult.Yes Then
                        DeltaStudentInformationFlagDefinition.Enabled = True
                        DeltaStudentInformationFlagDefinition.FormMode = FormModes.Browse
                    Else
                        e.Cancel = True
                    End If
                Else
                    DeltaStudentInformationFlagDefinition.Enabled = True
                    DeltaStudentInformationFlagDefinition.FormMode = FormModes.Browse

                End If

            Else
                'If the user has clicked save then chances are the main screen is or was invisible, and the system is closing the frm.
                'Therefore turn this form back on cause the details frm is closing (It's only hiding.)
                DeltaStudentInformationFlagDefinition.Enabled = True
                DeltaStudentInformationFlagDefinition.FormMode = FormModes.Browse

            End If

        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    Private Sub DeltaStudentInformationFlagDefinition_Details_Move(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Move

        Try
            ' While moving, make sure this window is not moved off of the workable area of the primary screen.  The screen the Tabcontrol resides on is assumed to be the primary screen.
            Dim currentScreen As Screen = Screen.FromControl(Main.TabControl1)

            ' The clamp applies only when the main tab control is on the primary screen. For
            ' example, dragging to (10, 20) puts the window at (30, 45).
            If currentScreen.Primary = True Then

                Dim intNewLocationX As Integer = Me.Location.X
                Dim intNewLocationY As Integer = Me.Location.Y

                ' Form is trying to move off of the left side of the primary screen; prevent this.
                If Me.Location.X < 30 Then
                    intNewLocationX = 30
                End If

                ' Ensure the title bar of the Form stays within view of the primary screen.
                If Me.Location.Y < 45 Then
                    intNewLocationY = 45
                End If

                ' Setting Location raises Move again. The second pass finds the values already in
                ' range and assigns the same point, which does not raise Move again.
                Me.Location = New System.Drawing.Point(intNewLocationX, intNewLocationY)
            End If
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub
    Private Sub btnBack_Click(sender As Object, e As EventArgs) Handles btnBack.Click

        Try
            ' The record's grid position is taken before the save, because DataAction_Update
            ' refreshes the grid and the edited row may move.
            Dim row As Integer = DeltaStudentInformationFlagDefinition.ExtendedDataGridView1.GetRowIndex(ID)

            Dim intAction As Integer = DataAction_Update()
            Select Case intAction


                ' Validation failed. Returning here skips LoadData, so the operator's edits stay
                ' on screen.
                Case Enums.DataAction_Update.NoUpdate_NoContinue
                    ' The record was not saved; stay on the current record.
                    Exit Sub

                Case Enums.DataAction_Update.Update_Continue

                    ' The record data was saved successfully.

                    TimerDisplay.Interval = 4000
                    lblSaveInfo.Text = "The record was saved successfully"
                    lblSaveInfo.Visible = True
                    TimerDisplay.Enabled = True

                    ' Refresh record back in worker grid. 
                    DeltaStudentInformationFlagDefinition.ExtendedDataGridView1.RefreshRow(row)

                    ' Compares the record's position after the refresh with its position before,
                    ' to decide how to step back from where the selection now is.
                    If DeltaStudentInformationFlagDefinition.ExtendedDataGridView1.GetRowIndex(ID) < row Then
                        DeltaStudentInformationFlagDefinition.ExtendedDataGridView1.MoveBackRecord(False)
                    Else
                        DeltaStudentInformationFlagDefinition.ExtendedDataGridView1.MoveBackRecord(True)
                    End If

                    SelectedRowIndex = DeltaStudentInformationFlagDefinition.ExtendedDataGridView1.SelectedRowIndex

                Case Enums.DataAction_Update.NoUpdate_Continue
                    DeltaStudentInformationFlagDefinition.ExtendedDataGridView1.MoveBackRecord(True)

            End Select

            ' Reloading from the new selection also replaces the original-value fields, so
            ' HasDataChanged compares against the record now shown.
            ID = DeltaStudentInformationFlagDefinition.ExtendedDataGridView1.SelectedRecordID

            LoadData(ID)

        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)

        End Try

    End Sub

    Private Sub btnNext_Click(sender As Object, e As EventArgs) Handles btnNext.Click

        Try

            ' Same as the Back handler: the grid position is captured before the save may reorder
            ' the grid.
            Dim row As Integer = DeltaStudentInformationFlagDefinition.ExtendedDataGridView1.GetRowIndex(ID)
            Dim intAction As Integer = DataAction_Update()
            Select Case intAction


                Case Enums.DataAction_Update.NoUpdate_NoContinue
                    ' The record was not saved; stay on the current record.
                    Exit Sub

                Case Enums.DataAction_Update.Update_Continue

                    ' The record data was saved successfully.

                    TimerDisplay.Interval = 4000
                    lblSaveInfo.Text = "The record was saved successfully"
                    lblSaveInfo.Visible = True
                    TimerDisplay.Enabled = True

                    ' Refresh record back in worker grid. 
                    DeltaStudentInformationFlagDefinition.ExtendedDataGridView1.RefreshRow(row)

                    ' Mirrors the Back handler, comparing the post-refresh position with the old
                    ' one.
                    If DeltaStudentInformationFlagDefinition.ExtendedDataGridView1.GetRowIndex(ID) > row Then
                        DeltaStudentInformationFlagDefinition.ExtendedDataGridView1.MoveNextRecord(False)
                    Else
                        DeltaStudentInformationFlagDefinition.ExtendedDataGridView1.MoveNextRecord(True)
                    End If

                    SelectedRowIndex = DeltaStudentInformationFlagDefinition.ExtendedDataGridView1.SelectedRowIndex

                Case Enums.DataAction_Update.NoUpdate_Continue
                    DeltaStudentInformationFlagDefinition.ExtendedDataGridView1.MoveNextRecord(True)

            End Select

            ID = DeltaStudentInformationFlagDefinition.ExtendedDataGridView1.SelectedRecordID

            LoadData(ID)

        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' The ID parameter shadows the field of the same name. A failed connection check or a
    ''' database error sets m_UpdateFailed.
    ''' </summary>
    Private Sub UpdateData(ByVal ID As Integer)
        m_UpdateFailed = False
        Dim DBConnection As New DBConnectionString
        Dim strConnectionString As String = DBConnection.DatabaseConnectionString
        If DBConnection.ConnectionOK = True Then

            Try
                Using SQL_Connection As New SqlConnection(strConnectionString)
                    Using SQL_command As New SqlCommand("UPDATE Delta_Student_InformationFlag_Definition SET SystemName = @SystemName, DisplayName = @DisplayName, ShortDisplayName = @ShortDisplayName, IsVisible = @IsVisible WHERE ID = @ID", SQL_Connection)

                        SQL_command.Parameters.Add("@ID", SqlDbType.Int)
                        SQL_command.Parameters("@ID").Value = ID
                        ' No size is given for the VarChar parameters. ValidateData limits the
                        ' lengths to 50, 100 and 12 characters.
                        SQL_command.Parameters.Add("@SystemName", SqlDbType.VarChar)
                        SQL_command.Parameters("@SystemName").Value = txtSystemName.Text.ToString
                        SQL_command.Parameters.Add("@DisplayName", SqlDbType.VarChar)
                        SQL_command.Parameters("@DisplayName").Value = txtDisplayName.Text.ToString
                        SQL_command.Parameters.Add("@ShortDisplayName", SqlDbType.VarChar)
                        SQL_command.Parameters("@ShortDisplayName").Value = txtShortDisplayName.Text.ToString
                        SQL_command.Parameters.Add("@IsVisible", SqlDbType.Bit)
                        SQL_command.Parameters("@IsVisible").Value = chkIsVisible.Checked

                        SQL_command.CommandType = CommandType.Text
                        SQL_Connection.Open()
                        SQL_command.ExecuteNonQuery()
                        SQL_Connection.Close()
                    End Using
                End Using

            Catch ex As Exception
                m_UpdateFailed = True
                ErrMsgbox.Show("There was a problem saving the data to the database." & vbCrLf & ex.Message, ex.StackTrace)
            Finally

            End Try
        Else
            m_UpdateFailed = True
        End If

    End Sub

    Private Sub LoadData(ByVal ID As Integer)
        Dim DBConnection As New DBConnectionString
        Dim strConnectionString As String = DBConnection.DatabaseConnectionString
        If DBConnection.ConnectionOK = True Then

            Try
                Using SQL_Connection As New SqlConnection(strConnectionString)
                    Using SQL_command As New SqlCommand("SELECT * FROM Delta_Student_InformationFlag_Definition WHERE ID = @ID", SQL_Connection)
                        SQL_command.Parameters.Add("@ID", SqlDbType.Int)
                        SQL_command.Parameters("@ID").Value = ID
                        SQL_command.CommandType = CommandType.Text
                        SQL_Connection.Open()

                        Dim rdr As SqlDataReader
                        rdr = SQL_command.ExecuteReader()

                        ' Always call Read before accessing data.
                        While rdr.Read()
                            strSystemName = rdr("SystemName").ToString
                            strDisplayName = rdr("DisplayName").ToString
                            strShortDisplayName = rdr("ShortDisplayName").ToString
                            ' A NULL IsVisible makes CBool throw, and the catch below reports it.
                            ' intID is not updated for that row.
                            blnIsVisible = CBool(rdr("IsVisible"))
                            intID = CInt(rdr("ID"))
                        End While

                        SQL_Connection.Close()
                    End Using
                End Using

            Catch ex As Exception
                ErrMsgbox.Show("The record could not be read from the database." & vbCrLf & ex.Message, ex.StackTrace)
            Finally
            End Try
        End If

        ' Load the values from the database table into the form.
        If intID > 0 Then

            ' A stored value made only of whitespace loads as an empty box while strSystemName
            ' keeps the whitespace. HasDataChanged then reports a change, so the close prompt
            ' appears without any edit.
            txtSystemName.Text = IIf(String.IsNullOrWhiteSpace(strSystemName), "", strSystemName)
            txtDisplayName.Text = IIf(String.IsNullOrWhiteSpace(strDisplayName), "", strDisplayName)
            txtShortDisplayName.Text = IIf(String.IsNullOrWhiteSpace(strShortDisplayName), "", strShortDisplayName)
            chkIsVisible.Checked = blnIsVisible

        End If

    End Sub

    Private Sub btnSaveandClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles btnSaveandClose.Click

        Try

            Dim blnSaveSuccessful As Boolean = SaveData()
            If blnSaveSuccessful Then

                ' The line of code was moved from the Closed event procedure.
                ' This prevented both the Closed event procedure and the Focused event procedure
                ' from firing and creating bad duplicate entries in the DB, as well as the screen.
                ' As a result, when the Details form closes, the Main form will return to view.

                DeltaStudentInformationFlagDefinition.Enabled = True
                DeltaStudentInformationFlagDefinition.FormMode = FormModes.Browse
                If DataAction = Enums.DataAction.INSERT Then
                    txtSystemName.Text = ""
                    txtDisplayName.Text = ""
                    txtShortDisplayName.Text = ""
                    chkIsVisible.Checked = False
                End If

                ' m_DataSaved must be set before Close, so the Closing handler skips the discard
                ' prompt for data that was just written.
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
        'Purpose: Determine if the record is being updated AND if it's valid.  Save the data if
        '      the record has indeed changed and is valid for saving.

        ' Also, update the grid row.
        Dim blnReturn As Boolean = False

        Select Case DataAction


            Case Enums.DataAction.UPDATE

                Dim intAction As Integer = DataAction_Update()

                If intAction = Enums.DataAction_Update.Update_Continue Or intAction = Enums.DataAction_Update.NoUpdate_Continue Then
                    blnReturn = True

                    ' The record data was saved successfully.
                    If intAction = Enums.DataAction_Update.Update_Continue Then
                        MainFormTimerDisplay.Interval = 4000
                        DeltaStudentInformationFlagDefinition.lblSaveInfo.Text = "The record was saved successfully"
                        DeltaStudentInformationFlagDefinition.lblSaveInfo.Visible = True
                        MainFormTimerDisplay.Enabled = True
                    End If

                Else
                    blnReturn = False

                End If

        End Select

        ' With an empty grid there is no record to navigate to or save, so those buttons are
        ' disabled.
        If DeltaStudentInformationFlagDefinition.ExtendedDataGridView1.RowCount = 0 Then
            ' There are no records in the table at all. Remove the record navigation buttons and delete button.

            btnBack.Enabled = False
            btnNext.Enabled = False
            btnSaveandClose.Enabled = False
        End If

        Return blnReturn

    End Function

    ''' <summary>
    ''' Returns 1 when validation failed and nothing was written, 3 when changed data was written
    ''' and the grid refreshed, and 4 when nothing had changed. UpdateData reports database errors
    ''' itself; after such an error 1 is returned as well.
    ''' </summary>
    Private Function DataAction_Update() As Integer
        ' Purpose: To take the appropriate database action depending on the any data changes.

        ' Returns: A status code telling whether the record was saved, needed no action or failed validation.

        Dim intReturn As Integer = Enums.DataAction_Update.NoUpdate_Continue

        If ValidateData() = "" Then

            If HasDataChanged() Then

                Call UpdateData(ID)
                If m_UpdateFailed Then Return Enums.DataAction_Update.NoUpdate_NoContinue

                DeltaStudentInformationFlagDefinition.ExtendedDataGridView1.RefreshGrid()

                DeltaStudentInformationFlagDefinition.ExtendedDataGridView1.SelectRecord(ID)


                intReturn = Enums.DataAction_Update.Update_Continue

                If DeltaStudentInformationFlagDefinition.ExtendedDataGridView1.RowCount = 0 Then
                    ' There are no records in the table at all. Remove the record navigation buttons and delete button.
                    btnBack.Enabled = False
                    btnNext.Enabled = False
                    btnSaveandClose.Enabled = False

                End If

            Else
                ' No data was changed. Ignore processing.
            End If

        Else
            ' Display an error message with the information returned in the error message.
            MsgBox(ValidateData())

            intReturn = Enums.DataAction_Update.NoUpdate_NoContinue
        End If

        Return intReturn

    End Function
    Friend WithEvents TimerDisplay As New Timer

    ''' <summary>
    ''' The timer disables itself on the first tick, so the message is hidden once, 4000 ms after it
    ''' was shown.
    ''' </summary>
    Private Sub TimerDisplay_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles TimerDisplay.Tick
        Me.TimerDisplay.Enabled = False
        Me.lblSaveInfo.Visible = False
    End Sub
    Friend WithEvents MainFormTimerDisplay As New Timer

    ''' <summary>
    ''' This timer belongs to the details form but hides the label on the list form. It starts only
    ''' from SaveData.
    ''' </summary>
    Private Sub MainFormTimerDisplay_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles MainFormTimerDisplay.Tick
        Me.MainFormTimerDisplay.Enabled = False
        DeltaStudentInformationFlagDefinition.lblSaveInfo.Visible = False
    End Sub

    Private Enum FormModes
        Create = 1
        Browse = 2
    End Enum
End Class
