Imports System.Data.SqlClient

''' <summary>
''' A dialog that edits the three alternative grades of one GradingScheme_Ofqual row. It disables
''' nothing itself, but re-enables the main form when it closes.
''' </summary>
Public Class GradingScheme_Ofqual_Details
    Private SelectedRowIndex As Integer
    Private ID As Integer
    '
    Private GradingScheme As String = ""
    Private Grade As String = ""
    Private AltGrade1 As String = ""
    Private AltGrade2 As String = ""
    Private AltGrade3 As String = ""
    '
    Private intID As Integer = 0 'Used to determone if this is an exising or new record.
    Private m_DataSaved As Boolean = False 'Used to flag if the data was saved when closing 
    '
    Private Sub Details_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            'Get the selected primary key of the datagride row selected in the main form
            SelectedRowIndex = GradingScheme_Ofqual.ExtendedDataGridView1.SelectedRowIndex
            ' The record ID is read from the main form's grid selection, so a row must be selected
            ' before this dialog opens.
            ID = GradingScheme_Ofqual.ExtendedDataGridView1.SelectedRecordID
            'Populates the form with data from the table
            LoadData(ID)
            ' Show is called first because a form that is not yet visible cannot take focus, so
            ' Focus would have no effect.
            Show()
            txtAltGrade1.Focus()
            '
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub
    '
    Private Sub LoadData(ID As Integer)
        '
        'Get the connection string
        Dim dBConnectionString As New DBConnectionString
        Dim dbConnection As String = dBConnectionString.DatabaseConnectionString
        If dBConnectionString.ConnectionOK = True Then
            '
            Try
                '
                'Read record from database
                '
                Using conn As New SqlClient.SqlConnection(dbConnection)
                    ' The ID is passed as a parameter, not joined into the SQL text.
                    Using selectCmd = New SqlCommand("SELECT * FROM GradingScheme_Ofqual WHERE ID = @ID", conn)
                        selectCmd.Parameters.Add("@ID", SqlDbType.Int)
                        selectCmd.Parameters("@ID").Value = ID
                        selectCmd.CommandType = CommandType.Text
                        conn.Open()
                        Dim drdr As SqlClient.SqlDataReader = selectCmd.ExecuteReader
                        'Load the fields from the record just read
                        While drdr.Read()
                            GradingScheme = drdr("OfqualGradingScheme")
                            Grade = drdr("Grade")
                            ' A NULL column becomes "", so an untouched empty box matches it and
                            ' does not count as a change.
                            AltGrade1 = IIf(IsDBNull(drdr("AltGrade1")), "", drdr("AltGrade1"))
                            AltGrade2 = IIf(IsDBNull(drdr("AltGrade2")), "", drdr("AltGrade2"))
                            AltGrade3 = IIf(IsDBNull(drdr("AltGrade3")), "", drdr("AltGrade3"))
                            intID = drdr("ID") 'Captures the primary key
                        End While
                        'Close the connection
                        conn.Close()
                        '
                    End Using
                End Using
            Catch ex As Exception
                ErrMsgbox.Show("The record could not be read from the database." & vbCrLf & ex.Message, ex.StackTrace)
            Finally
                'Nothing to do
            End Try
        End If
        '
        If intID > 0 Then
            'Populate controls with data
            txtGrade.Text = Grade
            txtAltGrade1.Text = AltGrade1
            txtAltGrade2.Text = AltGrade2
            txtAltGrade3.Text = AltGrade3
            txtGradingScheme.Text = GradingScheme
        End If
        '
    End Sub
    '
    Private Function ValidateData() As String
        '
        'Validates data typed into fields in the "Details" form
        'Returns an empty string if all is OK.
        '
        Dim strOutput As String = ""
        '
        If Len(txtAltGrade1.Text) > 20 Then
            ' Each check overwrites strOutput, so when several fields are too long only the
            ' highest-numbered one is reported. An empty box has Len 0 and passes.
            strOutput = "The AltGrade1 must be 20 characters of less."
        End If
        If Len(txtAltGrade2.Text) > 20 Then
            strOutput = "The AltGrade2 must be 20 characters of less."
        End If
        If Len(txtAltGrade3.Text) > 20 Then
            strOutput = "The AltGrade3 must be 20 characters of less."
        End If
        '
        ValidateData = strOutput
        '
    End Function
    '
    Private Function HasDataChanged() As Boolean
        '
        'Determine if data entered in fields are different from what was in those fields when the "Details" form was first loaded
        '
        Dim blnChanged As Boolean = False
        ' Only the three editable fields are compared, against the values captured by LoadData.
        ' Grade and grading scheme are read-only and never saved.
        If txtAltGrade1.Text <> AltGrade1 Then
            blnChanged = True
        End If
        If txtAltGrade2.Text <> AltGrade2 Then
            blnChanged = True
        End If
        If txtAltGrade3.Text <> AltGrade3 Then
            blnChanged = True
        End If
        '
        HasDataChanged = blnChanged
        '
    End Function
    '
    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        '
        'Attempt to close the form. If data has changed the form closing runs a check before closing
        '
        Try
            ' btnCancel is also the form's CancelButton, so Escape lands here too. Close raises
            ' Closing, where unsaved edits are checked.
            Me.Close()
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
        '
    End Sub
    '
    Private Sub Details_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        '
        'Can the data on the details form be saved?
        'Triggered when the cancel button perofrms me.close
        '
        Try
            ' Every path that lets the close go ahead re-enables the main form. Setting e.Cancel
            ' leaves it disabled while this dialog stays open.
            If m_DataSaved = False Then
                If Me.HasDataChanged = True Then
                    If MsgBox("Are you sure you wish to close?", vbQuestion + vbYesNo) = vbYes Then
                        GradingScheme_Ofqual.Enabled = True
                    Else
                        e.Cancel = True
                    End If
                Else
                    GradingScheme_Ofqual.Enabled = True
                End If
            Else
                GradingScheme_Ofqual.Enabled = True
            End If
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
        '
    End Sub
    '
    Private Sub GradingScheme_Ofqual_Details_Move(sender As Object, e As EventArgs) Handles MyBase.Move
        '
        'Ajusts the position so the form cannot be moved to view the main form information.
        '
        Try
            'Getting the target screen
            Dim screen As System.Windows.Forms.Screen =
                System.Windows.Forms.Screen.FromControl(Main.TabControl1)
            ' The clamp applies only when the main tab control is on the primary screen. For
            ' example, dragging to (10, 100) snaps the form to (30, 100).
            If screen.Primary = True Then 'Primary screen - the one with the staus bar and clock
                Dim intX As Integer = Me.Location.X
                Dim intY As Integer = Me.Location.Y
                If intX < 30 Then
                    intX = 30
                End If
                If intY < 45 Then
                    intY = 45
                End If
                'Keeps the form away from the top left corner of the screen.
                Me.Location = New System.Drawing.Point(intX, intY)
            End If
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
        '
    End Sub
    '
    Private Sub btnBack_Click(sender As Object, e As EventArgs) Handles btnBack.Click
        '
        'Save and move to previous record
        '
        Try
            ' The position is taken before saving because saving refreshes the grid and may
            ' re-sort it; comparing it with the position afterwards decides which argument
            ' MoveBackRecord gets.
            Dim originalSortIndex As Integer = GradingScheme_Ofqual.ExtendedDataGridView1.GetRowIndex(ID)
            Select Case DataAction_Update()
                Case Enums.DataAction_Update.NoUpdate_NoContinue 'An error occurred. Do nothing.
                    ' Exit Try skips the reload below, so a failed validation leaves the user's
                    ' edits in the boxes and stays on the same record.
                    Exit Try
                Case Enums.DataAction_Update.Update_Continue 'Data was saved
                    'Display the message
                    TimerDisplay.Interval = 4000
                    lblSaveInfo.Text = "The record was saved successfully"
                    lblSaveInfo.Visible = True
                    TimerDisplay.Enabled = True
                    'Updates the row in the underlying datasource
                    GradingScheme_Ofqual.ExtendedDataGridView1.RefreshRow(originalSortIndex)
                    'Moves the record based on the order the record appears in the datagridview based on sorting.
                    If GradingScheme_Ofqual.ExtendedDataGridView1.GetRowIndex(ID) < originalSortIndex Then
                        GradingScheme_Ofqual.ExtendedDataGridView1.MoveBackRecord(False)
                    Else
                        GradingScheme_Ofqual.ExtendedDataGridView1.MoveBackRecord(True)
                    End If
                    SelectedRowIndex = GradingScheme_Ofqual.ExtendedDataGridView1.SelectedRowIndex
                ' Nothing was saved, so the grid order is unchanged and the move needs no position
                ' check.
                Case Enums.DataAction_Update.NoUpdate_Continue 'No data was changed and is null
                    'Move record
                    GradingScheme_Ofqual.ExtendedDataGridView1.MoveBackRecord(True)
            End Select
            ' LoadData also replaces the stored AltGrade values, so HasDataChanged compares
            ' against the newly shown record rather than the one just left.
            ID = GradingScheme_Ofqual.ExtendedDataGridView1.SelectedRecordID
            LoadData(ID)
            '
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
        '
    End Sub
    '
    Private Sub btnNext_Click(sender As Object, e As EventArgs) Handles btnNext.Click
        '
        'Save and move to next record
        '
        Try
            'Get row index before data is changed
            Dim originalSortIndex As Integer = GradingScheme_Ofqual.ExtendedDataGridView1.GetRowIndex(ID)
            Select Case DataAction_Update()
                Case Enums.DataAction_Update.NoUpdate_NoContinue 'An error occurred. Do nothing.
                    Exit Try
                Case Enums.DataAction_Update.Update_Continue 'Data was saved
                    'Display the message
                    TimerDisplay.Interval = 4000
                    lblSaveInfo.Text = "The record was saved successfully"
                    lblSaveInfo.Visible = True
                    TimerDisplay.Enabled = True
                    'Updates the row in the underlying datasource
                    GradingScheme_Ofqual.ExtendedDataGridView1.RefreshRow(originalSortIndex)
                    'Moves the record based on the order the record appears in the datagridview based on sorting.
                    If GradingScheme_Ofqual.ExtendedDataGridView1.GetRowIndex(ID) > originalSortIndex Then
                        GradingScheme_Ofqual.ExtendedDataGridView1.MoveNextRecord(False)
                    Else
                        GradingScheme_Ofqual.ExtendedDataGridView1.MoveNextRecord(True)
                    End If
                    SelectedRowIndex = GradingScheme_Ofqual.ExtendedDataGridView1.SelectedRowIndex
                Case Enums.DataAction_Update.NoUpdate_Continue 'No data was changed and is null
                    'Move record
                    GradingScheme_Ofqual.ExtendedDataGridView1.MoveNextRecord(True)
            End Select
            ID = GradingScheme_Ofqual.ExtendedDataGridView1.SelectedRecordID
            LoadData(ID)
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
        '
    End Sub
    '
    Private Function UpdateData(ID As Integer) As Boolean
        '
        'Updates the record
        '
        Dim blnOK As Boolean = True
        '
        'Get the connection string
        '
        Dim dBConnectionString As New DBConnectionString
        Dim dbConnection As String = dBConnectionString.DatabaseConnectionString
        If dBConnectionString.ConnectionOK = True Then
            '
            Try
                Using conn As New SqlClient.SqlConnection(dbConnection)
                    Using updateCmd = New SqlCommand("UPDATE GradingScheme_Ofqual SET " _
                        & "AltGrade1 = @AltGrade1, " _
                        & "AltGrade2 = @AltGrade2, " _
                        & "AltGrade3 = @AltGrade3 WHERE ID = @ID", conn)
                        updateCmd.Parameters.Add("@ID", SqlDbType.Int)
                        updateCmd.Parameters("@ID").Value = ID
                        ' The 20-character limit in ValidateData is the only length check applied
                        ' before these values are written.
                        updateCmd.Parameters.Add("@AltGrade1", SqlDbType.VarChar)
                        updateCmd.Parameters("@AltGrade1").Value = txtAltGrade1.Text.ToString
                        updateCmd.Parameters.Add("@AltGrade2", SqlDbType.VarChar)
                        updateCmd.Parameters("@AltGrade2").Value = txtAltGrade2.Text.ToString
                        updateCmd.Parameters.Add("@AltGrade3", SqlDbType.VarChar)
                        updateCmd.Parameters("@AltGrade3").Value = txtAltGrade3.Text.ToString
                        updateCmd.CommandType = CommandType.Text
                        conn.Open()
                        updateCmd.ExecuteNonQuery()
                        conn.Close()
                    End Using
                End Using
            Catch ex As Exception
                ErrMsgbox.Show("There was a problem saving the data to the database." & vbCrLf & ex.Message, ex.StackTrace)
                blnOK = False
            Finally
                'Nothing to do
            End Try
        Else
            blnOK = False
        End If
        '
        UpdateData = blnOK
        '
    End Function
    '
    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        '
        'Checks that data can be saved and then closes the Details form.
        '
        Try
            If SaveData() = True Then
                GradingScheme_Ofqual.Enabled = True
                ' This must be set before Me.Close, because the Closing handler reads it to skip
                ' the unsaved-changes prompt.
                m_DataSaved = True
                Me.Close()
            Else
                m_DataSaved = False
            End If
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
        '
    End Sub
    '
    Private Function SaveData() As Boolean
        '
        'Can the data on the details form be saved?
        '
        Dim blnCanBeSaved As Boolean = False 'Default action is NOT to save the data
        Dim intAction As Integer = DataAction_Update()
        ' Code 4 counts as success, so Save & Close with nothing changed just closes without
        ' writing.
        If intAction = Enums.DataAction_Update.Update_Continue Or intAction = Enums.DataAction_Update.NoUpdate_Continue Then   '3 = must save ; 4 = No change/empty so do nothing
            'Data has been saved
            blnCanBeSaved = True
            If intAction = Enums.DataAction_Update.Update_Continue Then
                ' The message goes on the main form's label because this dialog closes straight
                ' away. The main-form timer hides it after 4000 ms.
                MainFormTimerDisplay.Interval = 4000
                GradingScheme_Ofqual.lblSaveInfo.Text = "The record was saved successfully"
                GradingScheme_Ofqual.lblSaveInfo.Visible = True
                MainFormTimerDisplay.Enabled = True
            End If
            ' With no rows left in the grid there is nothing to move to or save, so the buttons
            ' are disabled.
            If GradingScheme_Ofqual.ExtendedDataGridView1.RowCount = 0 Then
                btnBack.Enabled = False
                btnNext.Enabled = False
                btnSave.Enabled = False
            End If
        Else  '1 = Error or no save action was run
            blnCanBeSaved = False
        End If
        '
        SaveData = blnCanBeSaved
        '
    End Function
    '
    Private Function DataAction_Update() As Integer
        '
        'Checks entered data and saves it if aproporiate
        '
        'Return codes 
        '1 : There was an error
        '3 : The existing row was updated successfully in the database
        '4 : No data was changed so there was nothing to do
        '
        Dim intReturn As Integer = Enums.DataAction_Update.NoUpdate_Continue   'Return value - Default is return 4 : No data changed. No update action taken
        'Is the existing or new data valid
        If ValidateData() = "" Then
            'Data is valid so save it
            If HasDataChanged() = True Then   'Changed record so update
                If UpdateData(ID) = False Then
                    Return Enums.DataAction_Update.NoUpdate_NoContinue
                End If
                'Update the main grid's data source so that the saved record is incorporated into the datasource 
                GradingScheme_Ofqual.ExtendedDataGridView1.RefreshGrid()
                ' RefreshGrid reloads the grid's data, so the edited record is selected again by
                ' ID afterwards.
                GradingScheme_Ofqual.ExtendedDataGridView1.SelectRecord(ID)
                'Data has been changed and saved
                intReturn = Enums.DataAction_Update.Update_Continue
                If GradingScheme_Ofqual.ExtendedDataGridView1.RowCount = 0 Then
                    btnBack.Enabled = False
                    btnNext.Enabled = False
                    btnSave.Enabled = False
                End If
            End If
        Else
            'Data is invalid so display error message
            MsgBox(ValidateData)
            intReturn = Enums.DataAction_Update.NoUpdate_NoContinue
        End If
        '
        DataAction_Update = intReturn
        '
    End Function
    '
    Friend WithEvents TimerDisplay As New Timer()
    Private Sub TimerDisplay_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TimerDisplay.Tick
        ' The timer is disabled first so each save message causes only one tick.
        TimerDisplay.Enabled = False
        lblSaveInfo.Visible = False
    End Sub
    '
    Friend WithEvents MainFormTimerDisplay As New Timer()
    Private Sub MainFormTimerDisplay_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles MainFormTimerDisplay.Tick
        MainFormTimerDisplay.Enabled = False
        GradingScheme_Ofqual.lblSaveInfo.Visible = False
    End Sub
End Class
