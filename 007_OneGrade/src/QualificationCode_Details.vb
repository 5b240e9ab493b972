Public Class QualificationCode_Details
    ''' <summary>
    ''' Refreshed from the grid after each move, because re-sorting after a save can change the row
    ''' position.
    ''' </summary>
    Private SelectedRowIndex As Integer
    Private ID As Integer
    Private intGradeBoundaryInflation As Integer = 0
    Private intID As Integer = 0
    Private m_DataSaved As Boolean = False
    Friend WithEvents TimerDisplay As New Windows.Forms.Timer
    Friend WithEvents MainFormTimerDisplay As New Windows.Forms.Timer 'timer that we will use

    Private Sub Details_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' The dialog depends on QualificationCode's grid having a selected record when it
            ' opens.
            SelectedRowIndex = QualificationCode.ExtendedDataGridView1.SelectedRowIndex
            ID = QualificationCode.ExtendedDataGridView1.SelectedRecordID
            LoadData(ID)

            ' The form is shown first because a control on a form that is not yet visible cannot
            ' take the focus.
            Me.Show()
            txtGradeBoundaryInflation.Focus()
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    Private Sub LoadData(ID As Integer)
        'populate the form with the 
        'information for the selected row

        'Don't read data until after the form is initialized. The subroutine 
        'is called by the load event. 
        Dim DBConnectionString As New DBConnectionString
        Dim connectionstring As String = DBConnectionString.DatabaseConnectionString

        intGradeBoundaryInflation = 0
        intID = 0

        If DBConnectionString.ConnectionOK Then
            Try
                Using connection As New SqlClient.SqlConnection(connectionstring)
                    ' The ID is passed as a typed parameter, not joined into the SQL text.
                    Using myCommand As New SqlClient.SqlCommand("SELECT * FROM QualificationCodeLookup WHERE ID = @ID", connection)
                        'Populate the parameter
                        myCommand.Parameters.Add("@ID", SqlDbType.Int)
                        myCommand.Parameters("@ID").Value = ID

                        'Set the command type to "text"
                        myCommand.CommandType = CommandType.Text

                        'Open the database
                        connection.Open()

                        'Execute the command
                        Dim myReader As SqlClient.SqlDataReader = myCommand.ExecuteReader

                        'Loop through the results and populate the user variables
                        While myReader.Read()
                            ' If several rows were returned, the last one read wins.
                            intGradeBoundaryInflation = CType(myReader("GradeBoundaryInflation"), Integer)
                            intID = CType(myReader("ID"), Integer)
                        End While

                        'Close connection to database
                        connection.Close()
                    End Using
                End Using
            Catch ex As Exception
                ErrMsgbox.Show("The record could not be read from the database." & vbCrLf & ex.Message, ex.StackTrace)
            Finally
            End Try
        End If

        ' The controls are filled only when a row with a positive ID was read; otherwise the box shows
        ' the reset value and the heading is cleared.
        If intID > 0 Then
            'The record was found. Populate the form.
            txtGradeBoundaryInflation.Text = CType(intGradeBoundaryInflation, String)

            ' The description comes from the grid's selected row, not from the database row, so
            ' the grid selection must already point at ID when this runs.
            SelectedRowIndex = QualificationCode.ExtendedDataGridView1.SelectedRowIndex
            txtQualificationCode.Text = QualificationCode.ExtendedDataGridView1.SelectedCellValue(SelectedRowIndex, "QualificationCode") & " - " & QualificationCode.ExtendedDataGridView1.SelectedCellValue(SelectedRowIndex, "QualificationCodeDescription")
        Else
            txtGradeBoundaryInflation.Text = CType(intGradeBoundaryInflation, String)
            txtQualificationCode.Text = ""
        End If
    End Sub

    ''' <summary>
    ''' Returns "" when the input is valid, otherwise the message to show. Callers test the result
    ''' against "".
    ''' </summary>
    Private Function ValidateData() As String

        ValidateData = ""

        'Validate
        If String.IsNullOrWhiteSpace(txtGradeBoundaryInflation.Text) Then
            ValidateData = "You must enter a numeric value (a whole number) for Grade Boundary Inflation."
        Else
            If Not IsNumeric(txtGradeBoundaryInflation.Text) Then
                ValidateData = "You must enter a numeric value (a whole number) for Grade Boundary Inflation."
            Else
                ' Rejects fractional input such as "7.5" because Int gives 7 and the two differ;
                ' "7" passes.
                If txtGradeBoundaryInflation.Text <> Int(txtGradeBoundaryInflation.Text) Then
                    ValidateData = "You must enter a whole number for Grade Boundary Inflation (decimals are not allowed)."
                End If
            End If
        End If
    End Function

    Private Function HasDataChanged() As Boolean
        'Check to see whether the data has changed
        Dim DataChanged As Boolean = False

        If String.IsNullOrWhiteSpace(txtGradeBoundaryInflation.Text) Then
            DataChanged = True
        Else
            If Not IsNumeric(txtGradeBoundaryInflation.Text) Then
                DataChanged = True
            Else
                If txtGradeBoundaryInflation.Text <> Int(txtGradeBoundaryInflation.Text) Then
                    DataChanged = True
                Else
                    ' Empty, non-numeric or fractional text also counts as a change, so closing
                    ' with invalid input always asks first. Only a valid whole number equal to the
                    ' loaded value counts as unchanged.
                    If intGradeBoundaryInflation <> CInt(txtGradeBoundaryInflation.Text) Then
                        DataChanged = True
                    End If
                End If
            End If
        End If

        HasDataChanged = DataChanged

    End Function

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Try
            Me.Close()
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    Private Sub Details_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Try
            ' Every path that lets the form close re-enables QualificationCode; only a "No" answer
            ' cancels the close.
            If m_DataSaved = False Then
                If HasDataChanged() = True Then
                    'The data has changed. Prompt whether to cancel.
                    If MsgBox("Are you sure you wish to close?", MsgBoxStyle.YesNo + MsgBoxStyle.Question) = vbYes Then
                        '"Yes" response. Close. We need to re-enable the parent form
                        'because it will not re-enable automatically if we cancel on
                        'a child form
                        QualificationCode.Enabled = True
                    Else
                        'Stop the form from closing; the user may wish to save
                        'the data.
                        e.Cancel = True
                    End If
                Else
                    'Data has not changed so the form can close. Re-enable the
                    'parent form prior to closing.
                    QualificationCode.Enabled = True
                End If
            Else
                'Data has been saved. Re-enable the parent form so that it
                'will be enabled when the focus returns. This prevents  
                'the parent form from being unusable until the user clicks on it.
                QualificationCode.Enabled = True
            End If
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub
    Private Sub QualificationCode_Details_Move(sender As Object, e As EventArgs) Handles Me.Move
        'Don't let the dialog be moved to the left of the 1st screen: we don't want
        'to encourage users to put the product on two screens.
        Try
            ' The clamp applies only while Main.TabControl1 is on the primary screen. Moving to
            ' (10, 100) snaps to (30, 100). Setting Location raises Move again, but the values are
            ' then in range, so the second pass changes nothing and the handler does not loop.
            If Screen.FromControl(Main.TabControl1).Primary = True Then
                Dim intLeft As Integer = Me.Location.X
                Dim intTop As Integer = Me.Location.Y

                If intLeft < 30 Then intLeft = 30
                If intTop < 45 Then intTop = 45
                Me.Location = New System.Drawing.Point(intLeft, intTop)
            End If
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub
    Private Sub btnBack_Click(sender As Object, e As EventArgs) Handles btnBack.Click
        Try
            'allow a row can be updated
            Dim intRowIndex As Integer = QualificationCode.ExtendedDataGridView1.GetRowIndex(ID)

            Select Case DataAction_Update()
                ' A validation message has already been shown, so the user stays on the current
                ' record to correct it.
                Case UpdateReturnCode.SaveError
                    Exit Sub

                Case UpdateReturnCode.DataChangedRecordSaved_Exited
                    'The record was saved
                    TimerDisplay.Interval = 4000
                    lblSaveInfo.Text = "The record was saved successfully"
                    lblSaveInfo.Visible = True
                    TimerDisplay.Enabled = True

                    'Refresh the grid datasource and update the effected row only
                    QualificationCode.ExtendedDataGridView1.RefreshRow(intRowIndex)

                    'Find if record has moved to higher or lower in the grid
                    'Record at the current intRowIndex will be the next row after the one just edited.
                    'We need to move to the next record after that.
                    'If the user selects to sort by clicking on the header, the ID will return to an earlier
                    'vaue than the intRowIndex
                    If QualificationCode.ExtendedDataGridView1.GetRowIndex(ID) < intRowIndex Then
                        'The record has moved down in the grid
                        QualificationCode.ExtendedDataGridView1.MoveBackRecord(False)
                    Else
                        'The record has moved up. This will be because another record was moved up to fill the space left
                        QualificationCode.ExtendedDataGridView1.MoveBackRecord(True)
                    End If

                    'Update properties
                    SelectedRowIndex = QualificationCode.ExtendedDataGridView1.SelectedRowIndex

                ' Nothing was written, so the grid is not refreshed before moving.
                Case UpdateReturnCode.DataNotChangedNoRecordSaved
                    QualificationCode.ExtendedDataGridView1.MoveBackRecord(True)

            End Select

            'Re-populate the form with the data from the selected row
            ID = QualificationCode.ExtendedDataGridView1.SelectedRecordID

            LoadData(ID)
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub
    Private Sub btnNext_Click(sender As Object, e As EventArgs) Handles btnNext.Click
        Try
            'allow a row can be updated
            Dim intRowIndex As Integer = QualificationCode.ExtendedDataGridView1.GetRowIndex(ID)

            Select Case DataAction_Update()
                Case UpdateReturnCode.SaveError
                    Exit Sub

                Case UpdateReturnCode.DataChangedRecordSaved_Exited
                    'The record was saved
                    TimerDisplay.Interval = 4000
                    lblSaveInfo.Text = "The record was saved successfully"
                    lblSaveInfo.Visible = True
                    TimerDisplay.Enabled = True

                    'Refresh the grid datasource and update the effected row only
                    QualificationCode.ExtendedDataGridView1.RefreshRow(intRowIndex)

                    'Find if record has moved to higher or lower in the grid
                    'Record at the current intRowIndex will be the next row after the one just edited.
                    'We need to move to the next record after that.
                    'If the user selects to sort by clicking on the header, the ID will return to an earlier
                    'vaue than the intRowIndex
                    If QualificationCode.ExtendedDataGridView1.GetRowIndex(ID) > intRowIndex Then
                        'The record has moved down in the grid
                        QualificationCode.ExtendedDataGridView1.MoveNextRecord(False)
                    Else
                        'The record has moved up. This will be because another record was moved up to fill the space left
                        QualificationCode.ExtendedDataGridView1.MoveNextRecord(True)
                    End If

                    'Update properties
                    SelectedRowIndex = QualificationCode.ExtendedDataGridView1.SelectedRowIndex

                Case UpdateReturnCode.DataNotChangedNoRecordSaved
                    QualificationCode.ExtendedDataGridView1.MoveNextRecord(True)

            End Select

            'Re-populate the form with the data from the selected row
            ID = QualificationCode.ExtendedDataGridView1.SelectedRecordID

            LoadData(ID)
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub
    ''' <summary>
    ''' Returns False when the connection check fails or an exception is raised while writing.
    ''' </summary>
    Private Function UpdateData(ID As Integer) As Boolean
        Dim result As Boolean = True

        Dim DBConnectionString As New DBConnectionString
        Dim connectionstring As String = DBConnectionString.DatabaseConnectionString

        If DBConnectionString.ConnectionOK Then
            'Write the data to the database table
            Try
                Using connection As New SqlClient.SqlConnection(connectionstring)
                    Using myCommand As New SqlClient.SqlCommand("UPDATE QualificationCodeLookup SET GradeBoundaryInflation = @Value WHERE ID = @ID", connection)
                        'Populate the parameters
                        myCommand.Parameters.Add("@ID", SqlDbType.Int)
                        myCommand.Parameters("@ID").Value = ID

                        myCommand.Parameters.Add("@Value", SqlDbType.Int)
                        ' This relies on ValidateData having accepted the text as a whole number
                        ' first.
                        myCommand.Parameters("@Value").Value = CInt(txtGradeBoundaryInflation.Text)

                        'Set the command type to "text"
                        myCommand.CommandType = CommandType.Text

                        'Open the database
                        connection.Open()

                        'Execute the command
                        myCommand.ExecuteNonQuery()

                        'Close connection to database
                        connection.Close()
                    End Using
                End Using
            Catch ex As Exception
                ErrMsgbox.Show("There was a problem saving the data to the database." & vbCrLf & ex.Message, ex.StackTrace)
                result = False
            Finally
            End Try
        Else
            result = False
        End If
        UpdateData = result
    End Function
    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        Try
            If SaveData() Then
                'Data saved successfully. Close the details form.
                QualificationCode.Enabled = True
                ' Set before Close so the Closing handler skips the prompt.
                ' intGradeBoundaryInflation still holds the value loaded before the save, so
                ' without this flag HasDataChanged would report a change and ask.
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
        'returns true is success
        Dim result As Boolean = False
        ' This both validates and writes, so SaveData must not call UpdateData again.
        Dim intActionType As Integer = DataAction_Update()

        ' Both let Save & Close proceed.
        If intActionType = UpdateReturnCode.DataChangedRecordSaved_Exited Or intActionType = UpdateReturnCode.DataNotChangedNoRecordSaved Then
            result = True

            If intActionType = UpdateReturnCode.DataChangedRecordSaved_Exited Then
                'Display information message indicating the record was saved successfully.
                MainFormTimerDisplay.Interval = 4000
                QualificationCode.lblSaveInfo.Text = "The record was saved successfully"
                QualificationCode.lblSaveInfo.Visible = True
                MainFormTimerDisplay.Enabled = True
            End If

            'if 0 records present, then prevent Back, Next, Update buttons
            If QualificationCode.ExtendedDataGridView1.RowCount = 0 Then
                btnBack.Enabled = False
                btnNext.Enabled = False
                btnSave.Enabled = False

            End If
        Else
            result = False
        End If

        SaveData = result
    End Function
    Private Enum UpdateReturnCode
        OnEntryError = -1
        SaveError = 1
        DataChangedRecordSaved_Exited = 3
        DataNotChangedNoRecordSaved = 4

    End Enum
    ''' <summary>
    ''' Validates, then writes only when the value differs from the loaded one. Returns an
    ''' UpdateReturnCode value as an Integer.
    ''' </summary>
    Private Function DataAction_Update() As Integer

        DataAction_Update = UpdateReturnCode.DataNotChangedNoRecordSaved

        ' ValidateData is called a second time below to get the message text, so it must have no
        ' side effects.
        If ValidateData() = "" Then
            If HasDataChanged() Then
                'The data has changed. Update the data.
                If Not UpdateData(ID) Then
                    DataAction_Update = UpdateReturnCode.SaveError
                    Exit Function
                End If

                'Refresh the datagridview
                QualificationCode.ExtendedDataGridView1.RefreshGrid()

                'Reset the currency manager and update the grid
                QualificationCode.ExtendedDataGridView1.SelectRecord(ID)

                DataAction_Update = UpdateReturnCode.DataChangedRecordSaved_Exited

                'if 0 records present, then prevent Back, Next, Update buttons
                If QualificationCode.ExtendedDataGridView1.RowCount = 0 Then
                    btnBack.Enabled = False
                    btnNext.Enabled = False
                    btnSave.Enabled = False

                End If
            End If
        Else
            'Data error
            MsgBox(ValidateData())
            DataAction_Update = UpdateReturnCode.SaveError
        End If
    End Function

    Private Sub TimerDisplay_Tick(sender As Object, e As EventArgs) Handles TimerDisplay.Tick
        ' Disabling the timer inside its own tick makes it fire once per save.
        TimerDisplay.Enabled = False
        lblSaveInfo.Visible = False
    End Sub

    Private Sub MainFormTimerDisplay_Tick(sender As Object, e As EventArgs) Handles MainFormTimerDisplay.Tick
        MainFormTimerDisplay.Enabled = False
        QualificationCode.lblSaveInfo.Visible = False
    End Sub
End Class
