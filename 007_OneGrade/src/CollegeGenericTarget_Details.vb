Imports System.Data.SqlClient
Imports System.ComponentModel

''' <summary>
''' Details dialog for one CA_GenericCollege_National row. It reads and moves the selection of
''' CollegeGenericTarget.ExtendedDataGridView1 and saves back to the same table.
''' </summary>
Public Class CollegeGenericTarget_Details
    'This details form is based on masterRecord_Details view
    'But handles Next And Back events without telling datagridview to 
    'select the row below/above selected row
    'dataGridView simply selects the appropriate row!

    'Form level vars shared by methods below
    Private SelectedRowIndex As Integer
    Private ID As Integer
    Private decLevel2 As Decimal
    Private decLevel3 As Decimal
    Private intID As Integer = 0
    Private m_DataSaved As Boolean = False

    Private Sub Details_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'When this details form is called from the MAIN form that has datagridview
        'we are leaving a row open to create a new record. When that row is left open 
        'This form loads you want the focus to be on the first data field box
        Try
            ' The record to show is whatever the grid has selected when the form opens.
            SelectedRowIndex = CollegeGenericTarget.ExtendedDataGridView1.SelectedRowIndex
            ID = CollegeGenericTarget.ExtendedDataGridView1.SelectedRecordID

            LoadData(ID)
            Me.Show()
            ' Focus goes to the first editable field. The academic year box is read-only.
            Me.txtLevel2.Focus()
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    Private Sub LoadData(ID As Integer)
        intID = 0
        decLevel2 = 0
        decLevel3 = 0

        Dim objDBConnectionString As New DBConnectionString 'declare an object, call the instance method which handles this error
        Dim ConnectionString As String = objDBConnectionString.DatabaseConnectionString() 'passes the connection string back to here 
        If objDBConnectionString.ConnectionOK Then 'Assuming the connection string was created without a geniune error . . . 
            Try
                'Now we deal with actual data retrieval
                Using conn As SqlConnection = New SqlConnection(ConnectionString)
                    Using cmd As SqlCommand = New SqlCommand("SELECT * FROM CA_GenericCollege_National WHERE ID = @ID", conn)

                        cmd.Parameters.Add("@ID", SqlDbType.Int)
                        cmd.Parameters("@ID").Value = ID
                        cmd.CommandType = CommandType.Text
                        conn.Open()
                        Dim dr As SqlDataReader = cmd.ExecuteReader()


                        While dr.Read()
                            'every row will have each of these fields
                            If Len(dr("Level2").ToString) > 0 Then decLevel2 = dr("Level2") Else decLevel2 = 0
                            If Len(dr("Level3").ToString) > 0 Then decLevel3 = dr("Level3") Else decLevel3 = 0
                            intID = dr("ID")

                        End While
                        conn.Close()
                    End Using
                End Using
            Catch ex As Exception
                ErrMsgbox.Show("The record could not be read from the database." & vbNewLine & ex.Message, ex.StackTrace)
            Finally

            End Try
        End If 'Connection string check

        ' intID and the figures are reset above, so the boxes show zeros when no row is read.
        txtLevel2.Text = decLevel2
        txtLevel3.Text = decLevel3
        If intID > 0 Then

            'In case the grid that called this form is filtered 
            'And has few records in it.
            SelectedRowIndex = CollegeGenericTarget.ExtendedDataGridView1.SelectedRowIndex
            Dim strAcademicYearID As String
            ' The academic year is taken from the grid row, not from the queried record.
            strAcademicYearID = CollegeGenericTarget.ExtendedDataGridView1.SelectedCellValue(SelectedRowIndex, "AcademicYearID")
            txtAcademicYearID.Text = strAcademicYearID
        End If

    End Sub

    ''' <summary>
    ''' Returns "" when both boxes are valid. A blank box passes and is saved as NULL. When both
    ''' boxes are invalid, only the Level3 message is returned.
    ''' </summary>
    Private Function ValidateData() As String
        Dim msg As String = ""
        If Not IsNumeric(txtLevel2.Text) And Len(txtLevel2.Text) > 0 Then
            msg = "The Level2 Headlline figure should be numeric."
        End If

        If Not IsNumeric(txtLevel3.Text) And Len(txtLevel3.Text) > 0 Then
            msg = "The Level3 Headlline figure should be numeric."
        End If

        ValidateData = msg
    End Function

    Private Function HasDataChanged() As Boolean
        'Here I compare contents of text boxes with the values 
        'that this form was loaded with
        Dim bolDataChanged As Boolean = False
        ' This compares text, not numbers. A loaded 12.50 against a typed 12.5 counts as a change
        ' and triggers a save and the mapping run.
        If decLevel2.ToString <> txtLevel2.Text.ToString Then bolDataChanged = True
        If decLevel3.ToString <> txtLevel3.Text.ToString Then bolDataChanged = True

        HasDataChanged = bolDataChanged

    End Function
    Private Sub btnCancel_Click(sender As System.Object, e As System.EventArgs) Handles btnCancel.Click
        Try
            Me.Close()
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' The user is asked to confirm only when the figures differ from those loaded and Save &amp;
    ''' Close has not succeeded. Closing always re-enables CollegeGenericTarget unless the user
    ''' answers No.
    ''' </summary>
    Private Sub Details_Closing(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        'Prompt to save/close/cancel only if someone has changed data
        'If they've saved the data, they have the opportunity to NEXT/BACK without
        'clicking the save button again. If data on display is unchanged, then close form
        'without prompting to save
        Try

            If Not m_DataSaved Then
                If HasDataChanged() = True Then
                    'verify. if choose cancel, set e.cancel = true
                    Dim answer As Integer = MsgBox("Are you sure you wish to close?", MsgBoxStyle.YesNo + MsgBoxStyle.Question)
                    If answer = MsgBoxResult.Yes Then
                        CollegeGenericTarget.Enabled = True
                    Else
                        e.Cancel = True
                    End If
                Else
                    CollegeGenericTarget.Enabled = True
                End If
            Else
                CollegeGenericTarget.Enabled = True
            End If
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub


    ''' <summary>
    ''' On the primary screen, this keeps the form's top-left corner at least 30 px from the left
    ''' and 45 px from the top.
    ''' </summary>
    Private Sub CollegeGenericTarget_Details_Move(sender As System.Object, e As System.EventArgs) Handles Me.Move
        Try
            If System.Windows.Forms.Screen.FromControl(Main.TabControl1).Primary Then
                Dim bolMove_X As Integer = Me.Location.X
                Dim bolMove_Y As Integer = Me.Location.Y
                If bolMove_X < 30 Then bolMove_X = 30
                If bolMove_Y < 45 Then bolMove_Y = 45
                Me.Location = New Point(bolMove_X, bolMove_Y)
            End If
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try

    End Sub

    Private Sub btnBack_Click(sender As System.Object, e As System.EventArgs) Handles btnBack.Click
        Try
            SelectedRowIndex = CollegeGenericTarget.ExtendedDataGridView1.SelectedRowIndex
            Dim iRow As Integer = CollegeGenericTarget.ExtendedDataGridView1.GetRowIndex(ID)

            Dim resultNumber As Integer
            ' Saves any valid changes before stepping, so moving never loses an accepted edit.
            resultNumber = DataAction_Update()
            If resultNumber = Enums.DataAction_Update.NoUpdate_NoContinue Then
                Exit Sub
            ElseIf resultNumber = Enums.DataAction_Update.Update_Continue Then 'Data saved successfully
                'start the TimerDisplay to control how long the message shows for
                TimerDisplay.Interval = 4000
                lblSaveInfo.Text = "The record was saved successfully"
                lblSaveInfo.Visible = True
                TimerDisplay.Enabled = True

                CollegeGenericTarget.ExtendedDataGridView1.RefreshRow(iRow)

                ' After the refresh the record may stand on another row. The flag passed to
                ' MoveBackRecord depends on whether its row is now above the old one.
                If CollegeGenericTarget.ExtendedDataGridView1.GetRowIndex(ID) < iRow Then
                    CollegeGenericTarget.ExtendedDataGridView1.MoveBackRecord(False)
                Else
                    CollegeGenericTarget.ExtendedDataGridView1.MoveBackRecord(True)
                End If
                SelectedRowIndex = CollegeGenericTarget.ExtendedDataGridView1.SelectedRowIndex
            ElseIf resultNumber = Enums.DataAction_Update.NoUpdate_Continue Then 'Form saved in earlier click, but datagrid updated
                ' Nothing was saved, so the grid is unchanged and can step straight back.
                CollegeGenericTarget.ExtendedDataGridView1.MoveBackRecord(True)
            End If 'handling datavalidation checks
            ' The dialog reloads from whatever row the grid now has selected.
            ID = CollegeGenericTarget.ExtendedDataGridView1.SelectedRecordID
            LoadData(ID)
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    Private Sub btnNext_Click(sender As System.Object, e As System.EventArgs) Handles btnNext.Click
        Try
            SelectedRowIndex = CollegeGenericTarget.ExtendedDataGridView1.SelectedRowIndex
            Dim iRow As Integer = CollegeGenericTarget.ExtendedDataGridView1.GetRowIndex(ID)
            Dim resultNumber As Integer
            resultNumber = DataAction_Update()

            If resultNumber = Enums.DataAction_Update.NoUpdate_NoContinue Then
                Exit Sub
            ElseIf resultNumber = Enums.DataAction_Update.Update_Continue Then 'Data saved successfully
                'start the TimerDisplay to control how long the message shows for
                TimerDisplay.Interval = 4000
                lblSaveInfo.Text = "The record was saved successfully"
                lblSaveInfo.Visible = True
                TimerDisplay.Enabled = True

                CollegeGenericTarget.ExtendedDataGridView1.RefreshRow(iRow)

                ' Same check as in btnBack_Click, reversed. The flag for MoveNextRecord depends on
                ' whether the record's row is now below the old one.
                If CollegeGenericTarget.ExtendedDataGridView1.GetRowIndex(ID) > iRow Then
                    CollegeGenericTarget.ExtendedDataGridView1.MoveNextRecord(False)
                Else
                    CollegeGenericTarget.ExtendedDataGridView1.MoveNextRecord(True)
                End If
                SelectedRowIndex = CollegeGenericTarget.ExtendedDataGridView1.SelectedRowIndex
            ElseIf resultNumber = Enums.DataAction_Update.NoUpdate_Continue Then 'Form saved in earlier click, but datagrid updated
                CollegeGenericTarget.ExtendedDataGridView1.MoveNextRecord(True)
            End If 'handling datavalidation checks
            ID = CollegeGenericTarget.ExtendedDataGridView1.SelectedRecordID
            LoadData(ID)
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try

    End Sub

    ''' <summary>
    ''' Returns True unless the connection string check fails or the command throws. CDec parses with the current culture.
    ''' </summary>
    Private Function UpdateData(ID As Integer) As Boolean
        UpdateData = True 'assume success
        'ID is the record number of the record we are updating
        Dim objDBConnectionString As New DBConnectionString 'declare an object, call the instance method which handles this error
        Dim ConnectionString As String = objDBConnectionString.DatabaseConnectionString() 'passes the connection string back to here 
        If objDBConnectionString.ConnectionOK Then 'Assuming the connection string was created without a geniune error . . . 
            Try
                'Now on to actual data manipulation
                Using conn As SqlConnection = New SqlConnection(ConnectionString)
                    Using cmd As SqlCommand = New SqlCommand("UPDATE CA_GenericCollege_National SET Level2 = @ValueL2, Level3 = @ValueL3 WHERE ID = @ID", conn)

                        cmd.Parameters.Add("@ID", SqlDbType.Int)
                        cmd.Parameters("@ID").Value = ID

                        cmd.Parameters.Add("@ValueL2", SqlDbType.Decimal)
                        ' An empty box writes NULL, which LoadData later shows as 0.
                        If txtLevel2.Text = "" Then
                            cmd.Parameters("@ValueL2").Value = DBNull.Value
                        Else
                            cmd.Parameters("@ValueL2").Value = CDec(txtLevel2.Text)
                        End If

                        cmd.Parameters.Add("@ValueL3", SqlDbType.Decimal)
                        If txtLevel3.Text = "" Then
                            cmd.Parameters("@ValueL3").Value = DBNull.Value
                        Else
                            cmd.Parameters("@ValueL3").Value = CDec(txtLevel3.Text)
                        End If

                        cmd.CommandType = CommandType.Text
                        conn.Open()
                        cmd.ExecuteNonQuery()
                        conn.Close()
                    End Using
                End Using

            Catch ex As Exception
                ErrMsgbox.Show("There was a problem saving the data to the database." & vbNewLine & ex.Message, ex.StackTrace)
                UpdateData = False
            Finally

            End Try

        Else
            UpdateData = False
        End If
    End Function
    Private Sub btnSave_Click(sender As System.Object, e As System.EventArgs) Handles btnSave.Click
        Try
            If SaveData() Then
                CollegeGenericTarget.Enabled = True
                ' Setting this stops Details_Closing from asking again when Close runs next.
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
    ''' Returns True for results 3 and 4, so Save &amp; Close also closes when nothing was edited.
    ''' </summary>
    Private Function SaveData() As Boolean
        SaveData = False 'failure is assumed
        Dim intResult As Integer = DataAction_Update()
        If intResult = Enums.DataAction_Update.Update_Continue Or intResult = Enums.DataAction_Update.NoUpdate_Continue Then
            SaveData = True
            If intResult = Enums.DataAction_Update.Update_Continue Then
                'start the TimerDisplay to control how long the message shows for
                MainFormTimerDisplay.Interval = 4000
                CollegeGenericTarget.lblSaveInfo.Text = "The record was saved successfully"
                CollegeGenericTarget.lblSaveInfo.Visible = True
                MainFormTimerDisplay.Enabled = True
            End If
            'Disable the navigation buttons if there are no records in the
            'datagrid of the main form
            If CollegeGenericTarget.ExtendedDataGridView1.RowCount = 0 Then
                btnBack.Enabled = False
                btnNext.Enabled = False
                btnSave.Enabled = False
            End If
        Else
            SaveData = False ' if there was no datachange or there was a data validation issue
            'in both cases I prefer to stay on the details form
        End If
    End Function

    ''' <summary>
    ''' Returns 1 when validation or the save fails, 3 when the row was saved, and 4 when input is valid but
    ''' unchanged. The function starts at 4, so "nothing changed" counts as already saved.
    ''' </summary>
    Private Function DataAction_Update() As Integer
        DataAction_Update = Enums.DataAction_Update.NoUpdate_Continue 'Already saved in an earlier event
        '1 =  Cancel (Go back to datagrid view), 
        '2 = Save and close, 
        '3 = Save (data was saved successfully)
        '4 = Data was already saved, no data change 
        If ValidateData() = "" Then
            'No validation issues
            If HasDataChanged() Then
                ' Mapping and grid refresh run only after the UPDATE, so the procedures and the
                ' reloaded grid see the new figures.
                If Not UpdateData(ID) Then Return Enums.DataAction_Update.NoUpdate_NoContinue
                MapEnrolmentsWithCALearningAims()
                CollegeGenericTarget.ExtendedDataGridView1.RefreshGrid()
                ' RefreshGrid reloads the rows, so the edited record is selected again by ID. Its
                ' row index can now differ from SelectedRowIndex.
                CollegeGenericTarget.ExtendedDataGridView1.SelectRecord(ID)
                DataAction_Update = Enums.DataAction_Update.Update_Continue
                'Disable the navigation buttons if there are no records in the
                'datagrid of the main form
                If CollegeGenericTarget.ExtendedDataGridView1.RowCount = 0 Then
                    btnBack.Enabled = False
                    btnNext.Enabled = False
                    btnSave.Enabled = False
                End If
            End If
        Else
            MsgBox(ValidateData())
            DataAction_Update = Enums.DataAction_Update.NoUpdate_NoContinue
        End If

    End Function

    ''' <summary>
    ''' Runs the four mapping procedures in order: QualID, grade sheet, CA learning aim, then
    ''' CA_GradeID. Each runs only while all earlier ones returned an empty message. The first
    ''' message stops the chain and is shown.
    ''' </summary>
    Private Sub MapEnrolmentsWithCALearningAims()

        'Here, we run stored procedures to map the enrolments with the appropriate CA learning aim.
        Dim errmessages As String = ""

        If Len(errmessages) = 0 Then errmessages = EnrolmentMapping.Run_sp_Run_MapEnrolmentwithQualID_forallAcYrs
        'Now we map the enrolments with grades
        'First we look at those where the grades sheet has to be checked as the qualid is not sufficient
        If Len(errmessages) = 0 Then errmessages = EnrolmentMapping.Run_sp_Run_MapEnrolmentwithGrade_forallAcYrs
        'Now we look at those where the qualid is sufficient
        If Len(errmessages) = 0 Then errmessages = EnrolmentMapping.Run_sp_Run_MapEnrolmentwithCA_LearningAim_forallAcYrs
        'Make sure all linked enrolments have CA_GradeID set as well
        If Len(errmessages) = 0 Then errmessages = EnrolmentMapping.Run_sp_Run_MapEnrolmentwithGradeCA_forallAcYrs

        If Len(errmessages) > 0 Then ErrMsgbox.Show(errmessages, errmessages)

    End Sub

    Friend WithEvents TimerDisplay As New Timer
    ''' <summary>
    ''' Disabling first makes each save message hide once, rather than on every interval.
    ''' </summary>
    Private Sub TimerDisplay_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TimerDisplay.Tick
        TimerDisplay.Enabled = False
        lblSaveInfo.Visible = False
    End Sub

    Friend WithEvents MainFormTimerDisplay As New Timer
    Private Sub MainFormTimerDisplay_Tick(sender As Object, e As EventArgs) Handles MainFormTimerDisplay.Tick
        MainFormTimerDisplay.Enabled = False
        CollegeGenericTarget.lblSaveInfo.Visible = False
    End Sub
End Class
