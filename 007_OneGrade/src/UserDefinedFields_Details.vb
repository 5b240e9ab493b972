' A details form for renaming one record of the UserDefinedFields table, opened from the grid on
' the UserDefinedFields form. On load it reads the grid's selected record ID and row index, and
' LoadData fills the text boxes and caches the stored values in fields that later steps compare
' against. Save, Back and Next all call DataAction_Update, which runs ValidateData, then
' HasDataChanged, then UpdateData. UpdateData also copies the new name into WebPlusTableColumn
' headings for three system fields. Closing re-enables the parent form unless the user keeps
' unsaved edits open, and two timers hide the success labels after 4 seconds.
Imports System.ComponentModel
Imports System.Data.SqlClient

Public Class UserDefinedFields_Details
    Private m_ExtendedDataGridSelectedValue As Integer = 0
    ''' <summary>
    ''' Grid row of the record being edited; btnSave_Click writes the new name back into this row,
    ''' and Back and Next refresh it after they move.
    ''' </summary>
    Private SelectedRowIndex As Integer
    ''' <summary>
    ''' Primary key of the shown record, taken from the grid's selection; every query and update in
    ''' the form uses it.
    ''' </summary>
    Private ID As Integer
    Private Source As String = ""

    ''' <summary>
    ''' Values as last read by LoadData. HasDataChanged compares against strUserDefinedName, and
    ''' UpdateData uses the system and table names to choose which WebPlusTableColumn headings to
    ''' update.
    ''' </summary>
    Private strUserDefinedName As String = ""
    Private strSystemName As String = ""
    Private strTableName As String = ""
    ''' <summary>
    ''' Stays 0 when no record was found or the connection failed, which makes LoadData blank the
    ''' text boxes.
    ''' </summary>
    Private intID As Integer = 0

    ''' <summary>
    ''' Set only by a successful save, just before the form closes, so Details_Closing does not ask
    ''' about discarding changes.
    ''' </summary>
    Private m_DataSaved As Boolean = False

    Private Sub UserDefinedFields_Details_Load(sender As Object,
                                                   e As System.EventArgs) Handles MyBase.Load

        Try
            'This gets the selected row index when the screen opened
            SelectedRowIndex = UserDefinedFields.ExtendedDataGridView1.SelectedRowIndex
            ID = UserDefinedFields.ExtendedDataGridView1.SelectedRecordID

            LoadData(ID)
            ' The form is shown before Focus is called, because a control that is not yet visible
            ' cannot take focus.
            Me.Show()
            txtUserDefinedName.Focus()
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try

    End Sub

    Private Sub LoadData(ID As Integer)

        ' The cached values are cleared first, so a missing record or a failed read leaves intID
        ' at 0 instead of the previous record's data.
        strUserDefinedName = ""
        strSystemName = ""
        strTableName = ""
        intID = 0

        'Create new instance of DBConnectionString class
        Dim objDBconstr As New DBConnectionString
        Dim strConstr As String = objDBconstr.DatabaseConnectionString

        If objDBconstr.ConnectionOK Then

            Try

                Using sqlConnection As New SqlConnection(strConstr)

                    Using sqlCommand As New SqlCommand("SELECT * FROM UserDefinedFields WHERE ID = @ID",
                                                          sqlConnection)

                        sqlCommand.Parameters.Add("@ID", SqlDbType.Int)
                        sqlCommand.Parameters("@ID").Value = ID
                        sqlCommand.CommandType = CommandType.Text

                        sqlConnection.Open()
                        Dim reader As SqlDataReader = sqlCommand.ExecuteReader

                        ' If more than one row matches, the values of the last row read are kept.
                        While reader.Read

                            strUserDefinedName = reader("UserDefinedName").ToString()
                            strSystemName = reader("SystemName").ToString()
                            strTableName = reader("TableName").ToString()
                            intID = reader("ID")

                        End While

                        sqlConnection.Close()
                    End Using
                End Using
            Catch exError As Exception
                'Handle exceptions
                ErrMsgbox.Show("The record could not be read from the database." & vbCrLf &
                              exError.Message, exError.StackTrace)
            Finally
            End Try
        End If

        ' The system name is shown with its table in brackets, for example "NationalTargetGrade
        ' (n/a)". Whitespace-only parts show as empty, so a blank table name gives
        ' "NationalTargetGrade ()".
        If intID > 0 Then
            txtUserDefinedName.Text = IIf(String.IsNullOrWhiteSpace(strUserDefinedName), "", strUserDefinedName)
            txtSystemName.Text = IIf(String.IsNullOrWhiteSpace(strSystemName), "", strSystemName) &
                                    " (" _
                                    & IIf(String.IsNullOrWhiteSpace(strTableName), "", strTableName) & ")"
        Else
            txtUserDefinedName.Text = ""
            txtSystemName.Text = ""
        End If

    End Sub

    ''' <summary>
    ''' Returns an empty string when the name is acceptable, otherwise the message to show. A name
    ''' over 100 characters is rejected. A name found on a different ID is rejected as a duplicate.
    ''' An empty name is always accepted, so the field can be cleared.
    ''' </summary>
    Private Function ValidateData() As String

        'Validate data.  If problem found set strValidateDataResult to a response string.  Return it to the calling procedure.
        Dim strValidateDataResult As String = ""

        If Len(txtUserDefinedName.Text) > 100 Then
            strValidateDataResult = "The User Defined Name cannot exeed 100 characters."
        End If

        'Check the User Defined Name is not used by another.

        'You must test the following two vars to see if equal to strSectionName.text.  The code does not work without doing this

        'See if User Defined Name in this record
        Dim testDuplicateID_UserDefinedName_equals As String = SQLData.GetSingleSQLStringValue(
            "SELECT UserDefinedFields.UserDefinedName FROM UserDefinedFields " &
            "WHERE UserDefinedName = '" & txtUserDefinedName.Text.ToString.Replace("'", "''") & "' " &
            "AND ID = " & ID.ToString & "")

        'See if User Defined Name in other records
        Dim testDuplicateID_UserDefinedName_is_Not_equals As String = SQLData.GetSingleSQLStringValue(
        "SELECT UserDefinedFields.UserDefinedName FROM UserDefinedFields " &
            "WHERE UserDefinedName = '" & txtUserDefinedName.Text.ToString.Replace("'", "''") & "' " &
            "AND ID <> " & ID.ToString & "")

        'The user may want them all empty
        If Me.txtUserDefinedName.Text.ToString = "" Then
            strValidateDataResult = ""
        Else
            If testDuplicateID_UserDefinedName_equals = Me.txtUserDefinedName.Text.ToString Then
                strValidateDataResult = ""
            End If

            ' Example: editing ID 3 to "Grade" while ID 7 already holds "Grade" makes the second
            ' query return "Grade", which equals the text, so the duplicate message is returned.
            If testDuplicateID_UserDefinedName_is_Not_equals = Me.txtUserDefinedName.Text.ToString Then
                strValidateDataResult = "The User Defined Name is already used.  It must be unique."
            End If
        End If

        Return (strValidateDataResult)
    End Function

    ''' <summary>
    ''' Only the user-defined name is compared, because it is the only field this form saves. A
    ''' change made only in letter case still counts as a change.
    ''' </summary>
    Private Function HasDataChanged() As Boolean

        'Checks if data has changed.  Returns True or False
        Dim blnHasDataChanged As Boolean = False

        If strUserDefinedName <> txtUserDefinedName.Text.ToString Then
            blnHasDataChanged = True
        End If

        Return (blnHasDataChanged)
    End Function

    Private Sub btnCancel_Click(sender As Object,
                                    e As EventArgs) Handles btnCancel.Click

        Try
            Me.Close()

        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)

        End Try
    End Sub

    ''' <summary>
    ''' Every path that lets the close go ahead re-enables the UserDefinedFields form. Only the user
    ''' answering No, with unsaved changes, cancels the close.
    ''' </summary>
    Private Sub Details_Closing(sender As Object,
                                    e As CancelEventArgs) Handles MyBase.Closing

        Try

            If Not m_DataSaved Then

                If HasDataChanged() Then

                    If MsgBox("Are you sure you wish to close?", vbQuestion + vbYesNo) = vbYes Then
                        UserDefinedFields.Enabled = True
                    Else
                        e.Cancel = True
                    End If


                Else
                    UserDefinedFields.Enabled = True
                End If

            Else 'data was saved
                UserDefinedFields.Enabled = True
            End If

        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' While the screen holding Main.TabControl1 is the primary screen, the form's top-left corner
    ''' is kept at x of at least 30 and y of at least 45. For example, dragging it to (10, 100)
    ''' snaps it to (30, 100).
    ''' </summary>
    Private Sub UserDefinedFields_Details_Move(sender As Object,
                                        e As EventArgs) Handles Me.Move
        Try

            If Screen.FromControl(Main.TabControl1).Primary = True Then

                Dim x As Integer = Me.Location.X
                Dim y As Integer = Me.Location.Y

                If x < 30 Then
                    x = 30
                End If

                If y < 45 Then
                    y = 45
                End If

                Me.Location = New Point(x, y)
            End If

        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Saves any change, then moves the grid selection back one record and loads it. The row index
    ''' is read before saving because a rename can change the row's position once the row is
    ''' refreshed.
    ''' </summary>
    Private Sub btnBack_Click(sender As Object,
                                  e As EventArgs) Handles btnBack.Click

        Try

            'Find the index of the current row
            Dim currentRowIndex As Integer = UserDefinedFields.ExtendedDataGridView1.GetRowIndex(ID)

            Select Case DataAction_Update()

                ' On a failed validation or save, the selection is not moved, so the reload below
                ' shows the same record again.
                Case ActionResult.InvalidData, ActionResult.NoSaveNeeded

                Case ActionResult.DataSaved

                    Me.TimerDisplay.Interval = 4000
                    Me.lblSaveInfo.Text = "The record was saved successfully"
                    Me.lblSaveInfo.Visible = True
                    Me.TimerDisplay.Enabled = True

                    UserDefinedFields.ExtendedDataGridView1.RefreshRow(currentRowIndex)
                    ' Example: if a row at index 5 sits at index 2 after the refresh, it moved up,
                    ' so False is passed; otherwise True is passed.
                    If UserDefinedFields.ExtendedDataGridView1.GetRowIndex(ID) < currentRowIndex Then
                        UserDefinedFields.ExtendedDataGridView1.MoveBackRecord(False)
                    Else
                        UserDefinedFields.ExtendedDataGridView1.MoveBackRecord(True)
                    End If
                    SelectedRowIndex = UserDefinedFields.ExtendedDataGridView1.SelectedRowIndex

                ' DataAction_Update returns DataCancelled when nothing changed, so this is the
                ' usual path for plain navigation.
                Case ActionResult.DataCancelled
                    UserDefinedFields.ExtendedDataGridView1.MoveBackRecord(True)

            End Select

            ' Whatever the outcome, ID is taken again from the grid's selection and the form
            ' reloaded, which also refreshes the cached values that HasDataChanged uses.
            ID = UserDefinedFields.ExtendedDataGridView1.SelectedRecordID
            LoadData(ID)

        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)

        End Try
    End Sub

    ''' <summary>
    ''' Mirrors btnBack_Click, moving forward instead. False is passed only when the saved row now
    ''' sits after its old index.
    ''' </summary>
    Private Sub btnNext_Click(sender As Object,
                                  e As EventArgs) Handles btnNext.Click

        Try

            'Find the index of the current row
            Dim currentRowIndex As Integer = UserDefinedFields.ExtendedDataGridView1.GetRowIndex(ID)

            Select Case DataAction_Update()

                Case ActionResult.InvalidData, ActionResult.NoSaveNeeded

                Case ActionResult.DataSaved

                    Me.TimerDisplay.Interval = 4000
                    Me.lblSaveInfo.Text = "The record was saved successfully"
                    Me.lblSaveInfo.Visible = True
                    Me.TimerDisplay.Enabled = True

                    UserDefinedFields.ExtendedDataGridView1.RefreshRow(currentRowIndex)
                    If UserDefinedFields.ExtendedDataGridView1.GetRowIndex(ID) > currentRowIndex Then
                        UserDefinedFields.ExtendedDataGridView1.MoveNextRecord(False)
                    Else
                        UserDefinedFields.ExtendedDataGridView1.MoveNextRecord(True)
                    End If
                    SelectedRowIndex = UserDefinedFields.ExtendedDataGridView1.SelectedRowIndex

                Case ActionResult.DataCancelled
                    UserDefinedFields.ExtendedDataGridView1.MoveNextRecord(True)

            End Select

            ID = UserDefinedFields.ExtendedDataGridView1.SelectedRecordID
            LoadData(ID)

        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)

        End Try
    End Sub

    ''' <summary>
    ''' Returns True only when the connection check passes and the UPDATE runs without an exception;
    ''' an UPDATE that matches no rows still returns True. The WebPlusTableColumn updates run only
    ''' after a successful save, and their failures do not change the result.
    ''' </summary>
    Private Function UpdateData(ByVal ID As Integer) As Boolean

        Dim blnUpdateResponse As Boolean = False

        'Create new instance of DBConnectionString class
        Dim objDBconstr As New DBConnectionString
        Dim strConstr As String = objDBconstr.DatabaseConnectionString

        If objDBconstr.ConnectionOK Then

            Try

                Using sqlConnection As New SqlConnection(strConstr)

                    Using sqlCommand As New SqlCommand("UPDATE UserDefinedFields SET " &
                                                             "UserDefinedName = @UserDefinedName " &
                                                       "WHERE ID = @ID",
                                                       sqlConnection)
                        sqlCommand.Parameters.Add("@ID", SqlDbType.Int)
                        sqlCommand.Parameters("@ID").Value = ID

                        sqlCommand.Parameters.Add("@UserDefinedName", SqlDbType.VarChar)
                        sqlCommand.Parameters("@UserDefinedName").Value = txtUserDefinedName.Text.ToString

                        sqlCommand.CommandType = CommandType.Text

                        sqlConnection.Open()
                        sqlCommand.ExecuteNonQuery()
                        blnUpdateResponse = True
                        sqlConnection.Close()
                    End Using
                End Using

            Catch exError As Exception
                'Handle exceptions
                ErrMsgbox.Show("There was a problem saving the data to the UserDefinedFields table." & vbCrLf &
                              exError.Message, exError.StackTrace)
                blnUpdateResponse = False
            Finally


            End Try

        End If

        'Save field in WebPlusTableColumn table
        If Not blnUpdateResponse Then Return (blnUpdateResponse)

        ' strSystemName and strTableName come from the last LoadData call, so they describe the
        ' record whose ID is being saved.
        If strSystemName = "NationalTargetGrade" And strTableName = "n/a" Then
            UpdateWebPlusTableColumn("VASTUDENT", "NTG", txtUserDefinedName.Text.ToString)
        End If

        If strSystemName = "InflatedTargetGrade" And strTableName = "n/a" Then
            UpdateWebPlusTableColumn("VASTUDENT", "NTGplus", txtUserDefinedName.Text.ToString)
        End If

        ' The personal target grade heading is kept in step on both the VASTUDENT and EMSTUDENT
        ' grids.
        If strSystemName = "PersonalTargetGrade" And strTableName = "n/a" Then
            UpdateWebPlusTableColumn("VASTUDENT", "PTGGradeOb", txtUserDefinedName.Text.ToString)
            UpdateWebPlusTableColumn("EMSTUDENT", "PTGGradeOb", txtUserDefinedName.Text.ToString)
        End If

        Return (blnUpdateResponse)

    End Function

    ''' <summary>
    ''' Sets the heading of one column of one grid in WebPlusTableColumn. The IF EXISTS guard makes
    ''' this a silent no-op on databases that lack that table.
    ''' </summary>
    Private Sub UpdateWebPlusTableColumn(ByVal strGridName As String,
                                         ByVal strColumnName As String,
                                         ByVal strColumnHeading As String)

        'Create new instance of DBConnectionString class
        Dim objDBconstr As New DBConnectionString
        Dim strConstr As String = objDBconstr.DatabaseConnectionString

        If objDBconstr.ConnectionOK Then

            Try

                Using sqlConnection As New SqlConnection(strConstr)

                    Using sqlCommand As New SqlCommand("IF EXISTS (SELECT * FROM INFORMATION_SCHEMA.TABLES WHERE TABLE_NAME = 'WebPlusTableColumn')
                                                  BEGIN
                                                    UPDATE WebPlusTableColumn SET ColumnHeading = @ColumnHeading WHERE GridName = @GridName AND ColumnName = @ColumnName
                                                  END",
                                                       sqlConnection)

                        sqlCommand.Parameters.Add("@GridName", SqlDbType.VarChar)
                        sqlCommand.Parameters("@GridName").Value = strGridName

                        sqlCommand.Parameters.Add("@ColumnName", SqlDbType.VarChar)
                        sqlCommand.Parameters("@ColumnName").Value = strColumnName

                        sqlCommand.Parameters.Add("@ColumnHeading", SqlDbType.VarChar)
                        sqlCommand.Parameters("@ColumnHeading").Value = strColumnHeading

                        sqlCommand.CommandType = CommandType.Text

                        sqlConnection.Open()
                        sqlCommand.ExecuteNonQuery()
                        sqlConnection.Close()
                    End Using
                End Using

            Catch exError As Exception
                'Handle exceptions
                ErrMsgbox.Show("There was a problem saving the data to the WebPlusTableColumn table." & vbCrLf &
                              exError.Message, exError.StackTrace)
            Finally


            End Try

        End If

    End Sub

    ''' <summary>
    ''' SaveData also returns True when nothing changed, so both a save and an unchanged record
    ''' close the form.
    ''' </summary>
    Private Sub btnSave_Click(sender As Object,
                                  e As EventArgs) Handles btnSave.Click

        Try

            If SaveData() Then

                UserDefinedFields.Enabled = True
                ' The new name is written straight into the grid cell, so the list shows it
                ' without reloading.
                UserDefinedFields.ExtendedDataGridView1.UpdateValue(SelectedRowIndex, "UserDefinedName", txtUserDefinedName.Text)
                ' This must be set before Me.Close, because Close raises Details_Closing, which
                ' reads this flag.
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
    ''' True when the record was saved or needed no save, False when validation or the update
    ''' failed. The success message goes on the parent form's label because this form closes right
    ''' after a save.
    ''' </summary>
    Private Function SaveData() As Boolean

        SaveData = False

        Dim intActionResult As Integer = DataAction_Update()

        Select Case intActionResult

            Case ActionResult.DataSaved, ActionResult.DataCancelled
                SaveData = True
                If intActionResult = ActionResult.DataSaved Then

                    Me.MainFormTimerDisplay.Interval = 4000
                    UserDefinedFields.lblSaveInfo.Text = "The record was saved successfully"
                    UserDefinedFields.lblSaveInfo.Visible = True
                    Me.MainFormTimerDisplay.Enabled = True
                End If
                ' With an empty grid there is nothing to move to or save, so the navigation and
                ' save buttons are turned off.
                If UserDefinedFields.ExtendedDataGridView1.RowCount = 0 Then
                    btnBack.Enabled = False
                    btnNext.Enabled = False
                    btnSave.Enabled = False
                End If

            Case Else
                SaveData = False

        End Select

    End Function

    ''' <summary>
    ''' The result starts as DataCancelled, which stands for "nothing to save" when the name is
    ''' valid but unchanged. A failed update is reported as InvalidData, the same as a failed
    ''' validation.
    ''' </summary>
    Private Function DataAction_Update() As ActionResult

        Dim intActionResult As Integer = ActionResult.DataCancelled


        If ValidateData() = "" Then

            If HasDataChanged() Then

                If UpdateData(ID) Then
                    intActionResult = ActionResult.DataSaved
                Else
                    intActionResult = ActionResult.InvalidData
                End If

                If UserDefinedFields.ExtendedDataGridView1.RowCount = 0 Then
                    btnBack.Enabled = False
                    btnNext.Enabled = False
                    btnSave.Enabled = False
                End If

            End If

        Else

            ' ValidateData is called again to get the message, which repeats both duplicate
            ' lookups.
            MsgBox(ValidateData())
            intActionResult = ActionResult.InvalidData

        End If


        Return (intActionResult)

    End Function

    'Display user message code
    Friend WithEvents TimerDisplay As New System.Windows.Forms.Timer
    ''' <summary>
    ''' Turning the timer off in its own Tick makes it fire once, hiding the label 4 seconds after
    ''' it was shown.
    ''' </summary>
    Private Sub TimerDisplay_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerDisplay.Tick

        Me.TimerDisplay.Enabled = False
        Me.lblSaveInfo.Visible = False

    End Sub

    'Display user message code in the main screen.
    Friend WithEvents MainFormTimerDisplay As New System.Windows.Forms.Timer
    ''' <summary>
    ''' Hides the parent form's save message; only SaveData starts this timer.
    ''' </summary>
    Private Sub MainFormTimerDisplay_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MainFormTimerDisplay.Tick

        Me.MainFormTimerDisplay.Enabled = False
        UserDefinedFields.lblSaveInfo.Visible = False

    End Sub

    ''' <summary>
    ''' DataAction_Update returns one of these; callers choose whether to move, reload or close
    ''' based on the value.
    ''' </summary>
    Private Enum ActionResult
        InvalidData = 1
        NoSaveNeeded = 2
        DataSaved = 3
        DataCancelled = 4
    End Enum

End Class
