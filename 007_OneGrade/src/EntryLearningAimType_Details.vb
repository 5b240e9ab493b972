' A detail form for adding or editing one EntryLearningAimType row, opened from the
' EntryLearningAimType grid form, whose FormMode decides at load whether it inserts or updates. In
' edit mode, LoadData reads the row into baseline fields and the controls, and HasDataChanged
' compares the controls against that baseline. ValidateData is a gate before InsertData or
' UpdateData. Back and Next save through DataAction_Update before moving the grid selection and
' reloading the newly selected ID. Closing re-enables the grid form and resets its FormMode to
' EditForm, asking first when unsaved changes exist and m_DataSaved is False.
Imports System.Data.SqlClient
Public Class EntryLearningAimType_Details
    Private m_ExtendedDataGridSelectedValue As Integer = 0
    Private SelectedRowIndex As Integer
    ''' <summary>
    ''' Key of the record being edited, or of the last inserted one; set at load, by InsertData and
    ''' after each Back/Next move, and passed to UpdateData.
    ''' </summary>
    Private ID As Integer
    ''' <summary>
    ''' Baseline values from LoadData that HasDataChanged compares against; in new mode they keep
    ''' their defaults of "", False and False.
    ''' </summary>
    Private strTitle As String = ""
    Private blnGCSE As Boolean = False
    Private blnIsObsolete As Boolean = False
    ''' <summary>
    ''' ID read from the last row LoadData returned; LoadData fills the controls only while this is
    ''' above zero.
    ''' </summary>
    Private intID As Integer = 0
    ''' <summary>
    ''' Fixed at load to INSERT for a new form or UPDATE otherwise; SaveData branches on it.
    ''' </summary>
    Private DataAction As Integer
    ''' <summary>
    ''' Set by UpdateData and read by DataAction_Update right after the call, so the two must stay
    ''' paired.
    ''' </summary>
    Private m_UpdateOK As Boolean = False

    Private Sub EntryLearningAimType_Details_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        Try
            ' The form is shown first so the Focus calls below act on visible controls.
            Me.Show()
            If EntryLearningAimType.FormMode = Enums.FormMode.NewForm Then
                DataAction = Enums.DataAction.INSERT
                btnBack.Visible = False
                btnNext.Visible = False
                txtTitle.Focus()
            Else
                DataAction = Enums.DataAction.UPDATE
                btnAddAnother.Visible = False
                ' Edit mode takes the record from the grid's current selection, loads it, then
                ' locks the controls if it is a system record.
                SelectedRowIndex = EntryLearningAimType.ExtendedDataGridView1.SelectedRowIndex
                ID = EntryLearningAimType.ExtendedDataGridView1.SelectedRecordID
                LoadData(ID)
                IsRecordASystemValue()
                btnCancel.Focus()
            End If
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    Private Sub IsRecordASystemValue()
        'Check if the record is a system record, if so, do not allow it to be updated
        Try
            ID = EntryLearningAimType.ExtendedDataGridView1.SelectedRecordID
            ' An IsSystem value of 0 leaves the fields editable; any other value locks the title
            ' and both check boxes. The save buttons stay enabled, but a locked record cannot
            ' change, so DataAction_Update returns NoUpdate_Continue and writes nothing.
            If SQLData.GetSingleSQLIntegerValue("SELECT IsSystem FROM EntryLearningAimType WHERE ID = " + ID.ToString) = 0 Then
                'This is not a system record
                txtTitle.Enabled = True
                chkGCSE.Enabled = True
                chkIsObsolete.Enabled = True
            Else
                'This is a system record
                txtTitle.Enabled = False
                chkGCSE.Enabled = False
                chkIsObsolete.Enabled = False
            End If
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Any single difference counts. In new mode, typing "Maths" gives "Maths" &lt;&gt; "", so
    ''' closing without saving prompts the user.
    ''' </summary>
    Private Function HasDataChanged() As Boolean
        Dim blnHasBeenUpdated As Boolean = False

        If strTitle <> txtTitle.Text.ToString Then blnHasBeenUpdated = True
        If blnGCSE <> chkGCSE.Checked Then blnHasBeenUpdated = True
        If blnIsObsolete <> chkIsObsolete.Checked Then blnHasBeenUpdated = True

        Return blnHasBeenUpdated
    End Function

    ''' <summary>
    ''' Checks run in order and each failure overwrites ErrMsg, so only the last failing message is
    ''' returned; an empty string means valid.
    ''' </summary>
    Private Function ValidateData() As String
        Dim ErrMsg As String = ""

        If String.IsNullOrWhiteSpace(txtTitle.Text.ToString) Then ErrMsg = "A Title must be entered."
        If Len(txtTitle.Text.ToString) > 100 Then ErrMsg = "The Title is longer than 100 characters."
        If chkGCSE.Checked = False And chkGCSE.Checked <> Nothing Then ErrMsg = "GCSE must be checked or unchecked"
        If chkIsObsolete.Checked = False And chkIsObsolete.Checked <> Nothing Then ErrMsg = "Obsolete must be checked or unchecked"

        Return ErrMsg
    End Function

    Private Sub btnCancel_Click(sender As System.Object, e As System.EventArgs) Handles btnCancel.Click
        Try
            Me.Close()
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Set to True only after a successful Save and Close, just before Me.Close, so the Closing
    ''' handler skips the unsaved-change prompt.
    ''' </summary>
    Private m_DataSaved As Boolean = False
    Private Sub Details_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Try
            ' Every path that lets the form close re-enables the grid form and puts it back in
            ' EditForm mode; only a No answer cancels the close and leaves the grid form
            ' untouched.
            If m_DataSaved = False Then
                'Data has not been saved, so see if it has changed then ask user
                If HasDataChanged() Then
                    'The record has changed!  Close Anyway?
                    If MsgBox("Are you sure you wish to close?", MsgBoxStyle.Question + MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                        EntryLearningAimType.Enabled = True
                        EntryLearningAimType.FormMode = Enums.FormMode.EditForm
                    Else
                        e.Cancel = True
                    End If
                Else
                    'No change so close the form
                    EntryLearningAimType.Enabled = True
                    EntryLearningAimType.FormMode = Enums.FormMode.EditForm
                End If
            Else
                'Data has been saved, so close
                EntryLearningAimType.Enabled = True
                EntryLearningAimType.FormMode = Enums.FormMode.EditForm
            End If
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    Private Sub EntryLearningAimType_Details_Move(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Move
        Try
            ' The clamp applies only when the main tab control sits on the primary screen.
            ' Dropping the form at (10, 60) moves it to (30, 60). Setting Location can raise Move
            ' again, but that pass finds both values in range.
            If Screen.FromControl(Main.TabControl1).Primary = True Then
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

    Private Sub btnBack_Click(sender As System.Object, e As System.EventArgs) Handles btnBack.Click
        Try
            ' The row index is captured before saving because the save refreshes the grid, and the
            ' edited record may be sorted to a different row.
            Dim PreviousPosition As Integer = EntryLearningAimType.ExtendedDataGridView1.GetRowIndex(ID)
            Dim result As Integer = DataAction_Update()

            Select Case result
                ' Validation or the save failed and the message is already shown, so no move is made here.
                Case Enums.DataAction_Update.NoUpdate_NoContinue
                    Exit Sub
                Case Enums.DataAction_Update.Update_Continue
                    TimerDisplay.Interval = 4000
                    lblSaveInfo.Text = "The record was saved successfully"
                    lblSaveInfo.Visible = True
                    TimerDisplay.Enabled = True
                    EntryLearningAimType.ExtendedDataGridView1.RefreshRow(PreviousPosition)
                    ' Example: the record was at row 5 and after the save it sorts to row 2, so 2
                    ' < 5 and MoveBackRecord is called with False; if it stays at 5 or moves
                    ' later, True is passed.
                    If EntryLearningAimType.ExtendedDataGridView1.GetRowIndex(ID) < PreviousPosition Then
                        EntryLearningAimType.ExtendedDataGridView1.MoveBackRecord(False)
                    Else
                        EntryLearningAimType.ExtendedDataGridView1.MoveBackRecord(True)
                    End If
                    SelectedRowIndex = EntryLearningAimType.ExtendedDataGridView1.SelectedRowIndex
                Case Enums.DataAction_Update.NoUpdate_Continue
                    EntryLearningAimType.ExtendedDataGridView1.MoveBackRecord(True)
            End Select
            ' On every path that moves, the newly selected record is reloaded, and its
            ' system-record lock is checked again.
            ID = EntryLearningAimType.ExtendedDataGridView1.SelectedRecordID
            LoadData(ID)
            IsRecordASystemValue()
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    Private Sub btnNext_Click(sender As System.Object, e As System.EventArgs) Handles btnNext.Click
        Try
            Dim PreviousPosition As Integer = EntryLearningAimType.ExtendedDataGridView1.GetRowIndex(ID)
            ' Same save-then-move sequence as Back. A NoUpdate_NoContinue result leaves the form
            ' on the current record with its unsaved edits.
            Dim result As Integer = DataAction_Update()

            Select Case result
                Case Enums.DataAction_Update.NoUpdate_NoContinue
                    Exit Sub
                Case Enums.DataAction_Update.Update_Continue
                    TimerDisplay.Interval = 4000
                    lblSaveInfo.Text = "The record was saved successfully"
                    lblSaveInfo.Visible = True
                    TimerDisplay.Enabled = True
                    EntryLearningAimType.ExtendedDataGridView1.RefreshRow(PreviousPosition)
                    ' This mirrors the Back test. A record that sorts from row 2 to row 6 after
                    ' saving (6 > 2) gives MoveNextRecord(False); otherwise True.
                    If EntryLearningAimType.ExtendedDataGridView1.GetRowIndex(ID) > PreviousPosition Then
                        EntryLearningAimType.ExtendedDataGridView1.MoveNextRecord(False)
                    Else
                        EntryLearningAimType.ExtendedDataGridView1.MoveNextRecord(True)
                    End If
                    SelectedRowIndex = EntryLearningAimType.ExtendedDataGridView1.SelectedRowIndex
                Case Enums.DataAction_Update.NoUpdate_Continue
                    EntryLearningAimType.ExtendedDataGridView1.MoveNextRecord(True)
            End Select
            ID = EntryLearningAimType.ExtendedDataGridView1.SelectedRecordID
            LoadData(ID)
            IsRecordASystemValue()
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the new row's identity from SCOPE_IDENTITY, or 0 when the connection check fails or
    ''' the insert throws. Callers treat ID &gt; 0 as success. It also assigns the form-level ID.
    ''' </summary>
    Private Function InsertData() As Integer
        Dim DBCon As New DBConnectionString()
        Dim connection As String = DBCon.DatabaseConnectionString
        If DBCon.ConnectionOK Then
            Try
                Using SQLConn As New SqlConnection(connection)
                    Using SQLComm As New SqlCommand("INSERT EntryLearningAimType " & _
                                       "(Title, GCSE, IsObsolete) " & _
                                        "VALUES (@Title, @GCSE, @IsObsolete); " & _
                                        "SELECT SCOPE_IDENTITY()", SQLConn)
                        SQLComm.Parameters.Add("@Title", SqlDbType.VarChar)
                        SQLComm.Parameters("@Title").Value = txtTitle.Text.ToString

                        SQLComm.Parameters.Add("@GCSE", SqlDbType.Bit)
                        SQLComm.Parameters("@GCSE").Value = chkGCSE.Checked

                        SQLComm.Parameters.Add("@IsObsolete", SqlDbType.Bit)
                        SQLComm.Parameters("@IsObsolete").Value = chkIsObsolete.Checked

                        SQLComm.CommandType = Data.CommandType.Text
                        SQLConn.Open()
                        ' SCOPE_IDENTITY comes back as a decimal and is converted implicitly to
                        ' Integer here.
                        ID = SQLComm.ExecuteScalar()   'Returns the ID of the record we have just inserted
                        SQLConn.Close()
                    End Using
                End Using
            Catch ex As Exception
                ErrMsgbox.Show("There was a problem saving the data to the database." & vbCrLf & ex.Message, ex.StackTrace)
                ID = 0
            Finally
                'Nothing
            End Try
        Else
            ID = 0
        End If
        Return ID
    End Function

    ''' <summary>
    ''' The ID parameter shadows the form field. m_UpdateOK is cleared first, so a failed connection
    ''' check or an exception both leave it False.
    ''' </summary>
    Private Sub UpdateData(ByVal ID As Integer)
        m_UpdateOK = False
        Dim DBCon As New DBConnectionString()
        Dim connection As String = DBCon.DatabaseConnectionString
        If DBCon.ConnectionOK Then
            Try
                Using SQLConn As New SqlConnection(connection)
                    Using SQLComm As New SqlCommand("UPDATE EntryLearningAimType " & _
                                       "SET Title = @Title, GCSE = @GCSE, IsObsolete = @IsObsolete " & _
                                       "WHERE ID = @ID", SQLConn)
                        SQLComm.Parameters.Add("@ID", SqlDbType.Int)
                        SQLComm.Parameters("@ID").Value = ID

                        SQLComm.Parameters.Add("@Title", SqlDbType.VarChar)
                        SQLComm.Parameters("@Title").Value = txtTitle.Text.ToString

                        SQLComm.Parameters.Add("@GCSE", SqlDbType.Bit)
                        SQLComm.Parameters("@GCSE").Value = chkGCSE.Checked

                        SQLComm.Parameters.Add("@IsObsolete", SqlDbType.Bit)
                        SQLComm.Parameters("@IsObsolete").Value = chkIsObsolete.Checked

                        SQLComm.CommandType = Data.CommandType.Text
                        SQLConn.Open()
                        SQLComm.ExecuteNonQuery()
                        ' Set only after ExecuteNonQuery returns without throwing.
                        m_UpdateOK = True
                        SQLConn.Close()
                    End Using
                End Using
            Catch ex As Exception
                ErrMsgbox.Show("There was a problem saving the data to the database." & vbCrLf & ex.Message, ex.StackTrace)
            Finally
                'Nothing
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Fills the baseline fields first and copies them to the controls only afterwards.
    ''' HasDataChanged is therefore False right after a load.
    ''' </summary>
    Private Sub LoadData(ByVal ID As Integer)
        Dim DBCon As New DBConnectionString()
        Dim connection As String = DBCon.DatabaseConnectionString
        If DBCon.ConnectionOK Then
            Try
                Using SQLConn As New SqlConnection(connection)
                    Using SQLComm As New SqlCommand("SELECT * FROM EntryLearningAimType WHERE ID = @ID", SQLConn)
                        SQLComm.Parameters.Add("@ID", SqlDbType.Int)
                        SQLComm.Parameters("@ID").Value = ID
                        SQLComm.CommandType = Data.CommandType.Text
                        Dim SQLDR As SqlDataReader
                        SQLConn.Open()
                        SQLDR = SQLComm.ExecuteReader()
                        While SQLDR.Read
                            strTitle = SQLDR.Item("Title").ToString
                            blnGCSE = SQLDR.Item("GCSE")
                            blnIsObsolete = SQLDR.Item("IsObsolete")
                            intID = SQLDR.Item("ID")
                        End While
                        SQLConn.Close()
                    End Using
                End Using
            Catch ex As Exception
                ErrMsgbox.Show("The record could not be read from the database." & vbCrLf & ex.Message, ex.StackTrace)
            Finally
                'Nothing
            End Try
        End If
        ' If the read fails before any row has been seen, intID can still be 0 and the controls
        ' are left as they were.
        If intID > 0 Then
            chkGCSE.Checked = blnGCSE
            chkIsObsolete.Checked = blnIsObsolete
            ' A title that is empty or only whitespace is shown as an empty box.
            txtTitle.Text = IIf(String.IsNullOrWhiteSpace(strTitle), "", strTitle)
        End If
    End Sub

    Private Sub btnSaveandClose_Click(sender As System.Object, e As System.EventArgs) Handles btnSaveandClose.Click
        Try
            ' m_DataSaved must be set before Me.Close, so the Closing handler takes the "saved"
            ' branch without prompting.
            If SaveData() = True Then
                EntryLearningAimType.Enabled = True
                EntryLearningAimType.FormMode = Enums.FormMode.EditForm
                ' After an insert, the cleared controls match the new-mode baseline of "", False
                ' and False.
                If DataAction = Enums.DataAction.INSERT Then
                    'Clear controls ready for next entry
                    txtTitle.Text = ""
                    chkGCSE.Checked = False
                    chkIsObsolete.Checked = False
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
    ''' Stays open for repeated entry. Each successful insert refreshes the grid, selects the new
    ''' row, clears the inputs and shows the saved label for 4000 ms through TimerDisplay. On a
    ''' validation failure ValidateData runs again to get the message.
    ''' </summary>
    Private Sub btnAddAnother_Click(sender As System.Object, e As System.EventArgs) Handles btnAddAnother.Click
        Try
            If ValidateData() = "" Then
                ID = InsertData()

                If ID > 0 Then
                    EntryLearningAimType.ExtendedDataGridView1.RefreshGrid()
                    EntryLearningAimType.ExtendedDataGridView1.SelectRecord(ID)
                    'Clear controls ready for next entry
                    txtTitle.Text = ""
                    chkGCSE.Checked = False
                    chkIsObsolete.Checked = False
                    TimerDisplay.Interval = 4000
                    lblSaveInfo.Text = "The record was saved successfully"
                    lblSaveInfo.Visible = True
                    TimerDisplay.Enabled = True
                End If
            Else
                MsgBox(ValidateData)
            End If
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Returns True when the record was inserted, or when the update path reports Update_Continue
    ''' or NoUpdate_Continue. The saved message goes on the grid form's label because this form
    ''' closes on success.
    ''' </summary>
    Private Function SaveData() As Boolean
        Dim blnDataSaved As Boolean = False
        Select Case DataAction
            Case Enums.DataAction.INSERT
                If ValidateData() = "" Then
                    ID = InsertData()
                    If ID > 0 Then
                        EntryLearningAimType.ExtendedDataGridView1.RefreshGrid()
                        EntryLearningAimType.ExtendedDataGridView1.SelectRecord(ID)
                        blnDataSaved = True
                        MainFormTimerDisplay.Interval = 4000
                        EntryLearningAimType.lblSaveInfo.Text = "The record was saved successfully"
                        EntryLearningAimType.lblSaveInfo.Visible = True
                        MainFormTimerDisplay.Enabled = True
                    End If
                Else
                    MsgBox(ValidateData)
                End If
            Case Enums.DataAction.UPDATE
                Dim result As Integer = DataAction_Update()
                If result = Enums.DataAction_Update.Update_Continue Or result = Enums.DataAction_Update.NoUpdate_Continue Then
                    blnDataSaved = True
                    If result = Enums.DataAction_Update.Update_Continue Then
                        MainFormTimerDisplay.Interval = 4000
                        EntryLearningAimType.lblSaveInfo.Text = "The record was saved successfully"
                        EntryLearningAimType.lblSaveInfo.Visible = True
                        MainFormTimerDisplay.Enabled = True
                    End If
                Else
                    blnDataSaved = False
                End If
        End Select

        ' An empty grid leaves nothing to navigate or save, so all four action buttons are
        ' disabled.
        If EntryLearningAimType.ExtendedDataGridView1.RowCount = 0 Then
            btnBack.Enabled = False
            btnNext.Enabled = False
            btnSaveandClose.Enabled = False
            btnAddAnother.Enabled = False
        End If

        Return blnDataSaved
    End Function

    ''' <summary>
    ''' Returns 1 when validation or the update fails and the message has been shown, 3 when the record changed
    ''' and UpdateData was called, and 4 when it is valid but unchanged, so nothing is written.
    ''' </summary>
    Private Function DataAction_Update() As Integer
        ' Defaults to NoUpdate_Continue, so a valid but unchanged record writes nothing and still
        ' lets callers move on or close.
        Dim result As Integer = Enums.DataAction_Update.NoUpdate_Continue
        If ValidateData() = "" Then
            If HasDataChanged() Then
                UpdateData(ID)
                If Not m_UpdateOK Then Return Enums.DataAction_Update.NoUpdate_NoContinue
                ' The grid is refreshed and the record reselected so the grid's SelectedRecordID
                ' points back at the edited row after the reload.
                EntryLearningAimType.ExtendedDataGridView1.RefreshGrid()
                EntryLearningAimType.ExtendedDataGridView1.SelectRecord(ID)
                result = Enums.DataAction_Update.Update_Continue

                If EntryLearningAimType.ExtendedDataGridView1.RowCount = 0 Then
                    btnBack.Enabled = False
                    btnNext.Enabled = False
                    btnSaveandClose.Enabled = False
                    btnAddAnother.Enabled = False
                End If
            End If
        Else
            MsgBox(ValidateData)
            result = Enums.DataAction_Update.NoUpdate_NoContinue
        End If
        Return result
    End Function

    ''' <summary>
    ''' A one-shot timer: callers set Interval to 4000 and enable it, and the first Tick disables it
    ''' and hides this form's saved label.
    ''' </summary>
    Friend WithEvents TimerDisplay As New System.Windows.Forms.Timer
    Private Sub TimerDisplay_Tick(sender As Object, e As EventArgs) Handles TimerDisplay.Tick
        TimerDisplay.Enabled = False
        lblSaveInfo.Visible = False
    End Sub

    ''' <summary>
    ''' Same one-shot pattern for the label on the grid form, used by SaveData because this form is
    ''' closing.
    ''' </summary>
    Friend WithEvents MainFormTimerDisplay As New System.Windows.Forms.Timer
    Private Sub MainFormTimerDisplay_Tick(sender As Object, e As EventArgs) Handles MainFormTimerDisplay.Tick
        MainFormTimerDisplay.Enabled = False
        EntryLearningAimType.lblSaveInfo.Visible = False
    End Sub

End Class
