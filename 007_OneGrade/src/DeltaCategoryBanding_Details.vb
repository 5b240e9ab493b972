Imports System.ComponentModel
Imports System.Data.SqlClient

Public Class DeltaCategoryBanding_Details

    Private m_ExtendedDataGridSelectedValue As Integer = 0 'Used if the datasource has a default value
    Private SelectedRowIndex As Integer
    Private ID As Integer
    Private intDeltaCategoryBanding As Integer 'This is the Delta_Category_Banding ID 
    Private intScore As Integer = 0
    Private decMin As Decimal = CDec(0)
    Private decMax As Decimal = CDec(100)
    Private strDeltaScoreName As String = "" 'Its the name of the delta_category_banding
    Private intID As Integer = 0
    Private DataAction As Integer 'If 1 Insert the record else update
    Private m_DataSaved As Boolean = False
    Private m_UpdateSaved As Boolean = False 'True once UpdateData has written the record

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent() 'Initialise Components

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    ''' <summary>
    ''' Used to setup the form by loading combo boxes and grids etc. 
    ''' </summary>
    Private Sub DeltaCategoryBanding_Details_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' The form is made visible before the combo is loaded and focus is set, because Focus has
        ' no effect on a control whose form is not yet shown.
        Try
            Show()
            'Load combo boxes
            Load_cboCategoryBanding()
            'Find out if this is an update or insert
            If DeltaCategoryBanding.FormMode = OneGrade.Enums.ScreenMode.Insert Then
                'Insert - hide the back and next button
                DataAction = Enums.SQLDataAction.SQLInsert
                btnBack.Visible = False
                btnNext.Visible = False
                ' Pre-selects the category the parent screen is working on, so a new banding
                ' defaults to it.
                If DeltaCategoryBanding.DeltaCategoryID > 0 Then
                    cboDeltaCategory.SelectedValue = DeltaCategoryBanding.DeltaCategoryID
                Else
                    cboDeltaCategory.SelectedValue = 0
                End If
                cboDeltaCategory.Focus()
            Else
                'Update
                'Hide the add another button
                DataAction = Enums.SQLDataAction.SQLUpdate
                btnAddAnother.Visible = False
                ' The record to edit is whatever is selected in the parent grid; its row position
                ' and ID are both read from there.
                SelectedRowIndex = DeltaCategoryBanding.ExtendedDataGridView1.SelectedRowIndex
                ID = DeltaCategoryBanding.ExtendedDataGridView1.SelectedRecordID
                'Load data into the controls
                LoadData(ID)
                btnCancel.Focus()
            End If
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace) ' An error occurred, show it and the stack trace
        End Try
    End Sub


    ''' <summary>
    ''' loads a combobox using data from the SQL server database 
    ''' </summary>
    Private Sub Load_cboCategoryBanding()
        Dim objDBConnectionString As New DBConnectionString
        Dim DBConnect As String = objDBConnectionString.DatabaseConnectionString

        ' If the connection check fails, the combo keeps its previous items and no message is
        ' shown.
        If objDBConnectionString.ConnectionOK Then
            Try
                Dim SelectStr As String = ""
                ' New bandings may only use active categories, while editing loads every category
                ' so a banding on an inactive category still shows its category.
                If DeltaCategoryBanding.FormMode = Enums.ScreenMode.Insert Then
                    'load only active ones
                    SelectStr = "SELECT Delta_Category.ID, CAST(Delta_Category.ID AS varchar) + ' ' + ISNULL([DisplayName],'') AS DisplayName FROM Delta_Category WHERE IsActive = 1 ORDER BY Delta_Category.[ID]"
                Else
                    'load all
                    SelectStr = "SELECT Delta_Category.ID, CAST(Delta_Category.ID AS varchar) + ' ' + ISNULL([DisplayName],'') AS DisplayName FROM Delta_Category ORDER BY Delta_Category.[ID]"
                End If

                Using conn As New SqlConnection(DBConnect)
                    conn.Open()
                    Using cmd As New SqlCommand(SelectStr, conn)

                        Dim DR As SqlDataReader = cmd.ExecuteReader
                        Dim dt As New DataTable
                        dt.Load(DR)
                        ' Value and display members are set before DataSource so the new list
                        ' binds with them.
                        cboDeltaCategory.ValueMember = "ID"
                        cboDeltaCategory.DisplayMember = "DisplayName"
                        cboDeltaCategory.DataSource = dt
                        ' The drop-down is 1.75 times the box width, e.g. 282 + 282 * 0.75 =
                        ' 493.5, which CInt rounds to 494.
                        cboDeltaCategory.DropDownWidth = CInt(cboDeltaCategory.Width + cboDeltaCategory.Width * 0.75)

                    End Using
                End Using
            Catch ex As Exception
                ErrMsgbox.Show("There was a problem connecting to the SQL Server Database." & vbCrLf & ex.Message, ex.StackTrace) ' An error occurred, show it and the stack trace
            Finally

            End Try
        End If

    End Sub

    ''' <summary>
    ''' Checks if any data has changed on the user form by comparing it to the property values
    ''' </summary>
    ''' <returns></returns>
    Private Function HasDataChanged() As Boolean
        ' Each stored value is turned into text and compared with the box as typed, so "2.50"
        ' against a stored 2.5 ("2.5") counts as a change.
        HasDataChanged = False
        If IsNothing(cboDeltaCategory.SelectedValue) = False Then
            Dim DeltaCategory As Integer = CInt(cboDeltaCategory.SelectedValue)
            If DeltaCategory <> intDeltaCategoryBanding Then
                HasDataChanged = True
            End If
        End If

        ' On a fresh insert form the boxes are empty while the fields hold 0, 0 and 100, so this
        ' reports a change and closing asks for confirmation.
        If CStr(intScore) <> txtScore.Text.ToString Then
            HasDataChanged = True
        End If

        If CStr(decMin) <> txtMin.Text.ToString Then
            HasDataChanged = True
        End If

        If CStr(decMax) <> txtMax.Text.ToString Then
            HasDataChanged = True
        End If

        If strDeltaScoreName <> txtDeltaScoreName.Text.ToString Then
            HasDataChanged = True
        End If

        Return HasDataChanged


    End Function

    ''' <summary>
    ''' Validate the user input. If invalid create an error message to show the user
    ''' </summary>
    ''' <returns>Error message string. Its blank if no errors were found</returns>
    Private Function ValidateData() As String

        ' All problems are gathered into one message rather than stopping at the first, so an
        ' empty box gives both the "entered" and the "numeric" line.
        ValidateData = "" ' no errors yet
        'Validate here

        If IsNothing(cboDeltaCategory.SelectedValue) Then
            ValidateData = ValidateData & "A Delta Category must be selected." & vbCrLf
        End If
        cboDeltaCategory.Focus()

        If String.IsNullOrWhiteSpace(txtScore.Text.ToString) Then
            ValidateData = ValidateData & "The Score must be entered." & vbCrLf
        End If

        If IsNumeric(txtScore.Text) = False Then
            ValidateData = ValidateData & "The Score must be numeric." & vbCrLf
        End If

        If String.IsNullOrWhiteSpace(txtMax.Text.ToString) Then
            ValidateData = ValidateData & "The Maximum Value must be entered." & vbCrLf
        End If

        If IsNumeric(txtMax.Text) = False Then
            ValidateData = ValidateData & "The Maximum Value must be numeric." & vbCrLf
        End If

        If String.IsNullOrWhiteSpace(txtMin.Text.ToString) Then
            ValidateData = ValidateData & "The Minimum Value must be entered." & vbCrLf
        End If

        If IsNumeric(txtMin.Text) = False Then
            ValidateData = ValidateData & "The Minimum Value must be numeric." & vbCrLf
        End If

        ' The 50-character limit matches the "(50 chars)" hint beside the box.
        If Len(txtDeltaScoreName.Text.ToString) > 50 Then
            ValidateData = ValidateData & "The Delta score name must be 50 characters or less." & vbCrLf
        End If

        Return ValidateData

    End Function

    ''' <summary>
    ''' Close the form and clean up 
    ''' </summary>
    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Try
            Close() 'Close the form
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace) ' An error occurred, show it and the stack trace
        End Try
    End Sub

    ''' <summary>
    ''' If there are any changes, ask the user to confirm the form close
    ''' Also set the main form to enabled 
    ''' </summary>
    Private Sub Details_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        Try
            ' After Save & Close has saved, m_DataSaved skips the prompt. Every path that lets the
            ' form close re-enables the parent and sets its FormMode to 2; only the "No" answer
            ' leaves the parent disabled.
            If m_DataSaved = False Then
                If HasDataChanged() Then
                    Dim Response As MsgBoxResult = MsgBox("Are you sure you wish to close?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question)
                    If Response = MsgBoxResult.Yes Then
                        DeltaCategoryBanding.Enabled = True
                        DeltaCategoryBanding.FormMode = 2
                    Else
                        ' Cancelling the close keeps the form and its unsaved input open.
                        e.Cancel = True 'Stop closing
                    End If
                Else
                    DeltaCategoryBanding.Enabled = True
                    DeltaCategoryBanding.FormMode = 2
                End If
            Else
                DeltaCategoryBanding.Enabled = True
                DeltaCategoryBanding.FormMode = 2
            End If
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace) ' An error occurred, show it and the stack trace
        End Try
    End Sub

    Private Sub DeltaCategoryBanding_Details_Move(sender As Object, e As EventArgs) Handles Me.Move
        Try
            ' The position is only clamped when the main tab control is on the primary screen.
            ' Example: dragging to (10, 20) puts the form at (30, 45).
            If Screen.FromControl(Main.TabControl1).Primary Then
                Dim formXPos As Integer = Me.Location.X
                Dim formYPos As Integer = Me.Location.Y

                If formXPos < 30 Then formXPos = 30
                If formYPos < 45 Then formYPos = 45
                ' Reassigning Location raises Move again, but the second pass finds both values
                ' already in range and changes nothing.
                Me.Location = New Point(formXPos, formYPos)
            End If
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace) ' An error occurred, show it and the stack trace
        End Try
    End Sub

    Private Sub btnBack_Click(sender As Object, e As EventArgs) Handles btnBack.Click
        Dim DataActionResult As Integer
        Try
            ' The row position is taken before the save, because the refresh that follows an
            ' update can reorder rows; comparing old and new positions chooses the argument passed
            ' to MoveBackRecord.
            Dim intRowIndexPre As Integer = DeltaCategoryBanding.ExtendedDataGridView1.GetRowIndex(ID)

            DataActionResult = DataAction_Update() 'Update
            ' Invalid input has already been reported, so the form stays on the current record.
            If DataActionResult = Enums.DataActionResults.Save_Cancel Then
                Exit Sub
            ElseIf DataActionResult = Enums.DataActionResults.Save_Continue Then
                'The save was successful
                TimerDisplay.Interval = 4000
                lblSaveInfo.Text = "The record was saved successfully"
                lblSaveInfo.Visible = True
                TimerDisplay.Enabled = True

                'get the data to the main form list
                DeltaCategoryBanding.ExtendedDataGridView1.RefreshRow(intRowIndexPre)

                If DeltaCategoryBanding.ExtendedDataGridView1.GetRowIndex(ID) < intRowIndexPre Then 'Back one
                    DeltaCategoryBanding.ExtendedDataGridView1.MoveBackRecord(False)
                Else
                    DeltaCategoryBanding.ExtendedDataGridView1.MoveBackRecord(True)
                End If
                SelectedRowIndex = DeltaCategoryBanding.ExtendedDataGridView1.SelectedRowIndex

            ElseIf DataActionResult = Enums.DataActionResults.NoSave_Continue Then
                ' Nothing changed, so no refresh is needed before moving.
                DeltaCategoryBanding.ExtendedDataGridView1.MoveBackRecord(True)
            End If

            ' The ID is re-read after any move so the controls always show the record now selected
            ' in the parent grid.
            ID = DeltaCategoryBanding.ExtendedDataGridView1.SelectedRecordID
            LoadData(ID)

        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace) ' An error occurred, show it and the stack trace
        End Try

    End Sub


    Private Sub btnNext_Click(sender As Object, e As EventArgs) Handles btnNext.Click
        Dim DataActionResult As Integer
        Try
            ' Same as Back: the position before the save is compared with the position after the
            ' refresh to choose the MoveNextRecord argument.
            Dim intRowIndexPre As Integer = DeltaCategoryBanding.ExtendedDataGridView1.GetRowIndex(ID)

            DataActionResult = DataAction_Update() 'Update
            If DataActionResult = Enums.DataActionResults.Save_Cancel Then 'Means we failed to finish
                Exit Sub
            ElseIf DataActionResult = Enums.DataActionResults.Save_Continue Then
                'The save was successful
                TimerDisplay.Interval = 4000
                lblSaveInfo.Text = "The record was saved successfully"
                lblSaveInfo.Visible = True
                TimerDisplay.Enabled = True

                'get the data to the main form list
                DeltaCategoryBanding.ExtendedDataGridView1.RefreshRow(intRowIndexPre)
                If DeltaCategoryBanding.ExtendedDataGridView1.GetRowIndex(ID) > intRowIndexPre Then 'Next 1
                    DeltaCategoryBanding.ExtendedDataGridView1.MoveNextRecord(False)
                Else
                    DeltaCategoryBanding.ExtendedDataGridView1.MoveNextRecord(True)
                End If
                SelectedRowIndex = DeltaCategoryBanding.ExtendedDataGridView1.SelectedRowIndex

            ElseIf DataActionResult = Enums.DataActionResults.NoSave_Continue Then
                DeltaCategoryBanding.ExtendedDataGridView1.MoveNextRecord(True)
            End If
            ID = DeltaCategoryBanding.ExtendedDataGridView1.SelectedRecordID
            LoadData(ID)

        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace) ' An error occurred, show it and the stack trace
        End Try
    End Sub

    ''' <summary>
    ''' Insert the data into the database, it assumes the data is validated 
    ''' </summary>
    ''' <returns>Returns the id of the inserted record.
    ''' If the insert fails, returns 0
    ''' </returns>
    Private Function InsertData() As Integer
        Dim intNewID As Integer
        ID = 0
        'Create the next key
        Try
            intNewID = SQLData.GetSingleSQLIntegerValue("SELECT MAX(ID) + 1 FROM Delta_Category")

            Dim objDBConnectionString As New DBConnectionString
            Dim DBConnect As String = objDBConnectionString.DatabaseConnectionString
            If objDBConnectionString.ConnectionOK Then
                Try
                    Using conn As New SqlConnection(DBConnect)
                        ' SCOPE_IDENTITY returns the identity generated by this INSERT in the same
                        ' batch, so ExecuteScalar yields the new banding's ID.
                        Using cmd As New SqlCommand("INSERT Delta_Category_Banding (DeltaCategoryID, Min, Max, Score, DeltaScoreName) VALUES (@DeltaCategoryID, @Min, @Max, @Score, @DeltaScoreName); SELECT SCOPE_IDENTITY()", conn)
                            cmd.Parameters.Add("@DeltaCategoryID", SqlDbType.Int)
                            ' A missing or blank selection is stored as NULL rather than sent as
                            ' text.
                            If IsNothing(cboDeltaCategory.SelectedValue) Then
                                cmd.Parameters("@DeltaCategoryID").Value = DBNull.Value
                            Else
                                'Check if the SelectValue is a blank or not
                                If cboDeltaCategory.SelectedValue.ToString = "" Then
                                    cmd.Parameters("@DeltaCategoryID").Value = DBNull.Value
                                Else
                                    cmd.Parameters("@DeltaCategoryID").Value = cboDeltaCategory.SelectedValue
                                End If
                            End If

                            cmd.Parameters.Add("@Min", SqlDbType.Decimal)
                            ' The text is passed as is; SqlClient converts it to the parameter
                            ' type when the command runs, and a value it cannot convert raises an
                            ' error caught below.
                            cmd.Parameters("@Min").Value = txtMin.Text

                            cmd.Parameters.Add("@Max", SqlDbType.Decimal)
                            cmd.Parameters("@Max").Value = txtMax.Text

                            cmd.Parameters.Add("@Score", SqlDbType.Int)
                            cmd.Parameters("@Score").Value = txtScore.Text

                            cmd.Parameters.Add("@DeltaScoreName", SqlDbType.VarChar)
                            ' An empty name is stored as NULL; LoadData turns NULL back into "",
                            ' so a saved empty name compares equal in HasDataChanged.
                            cmd.Parameters("@DeltaScoreName").Value = IIf(txtDeltaScoreName.Text.ToString = "", DBNull.Value, txtDeltaScoreName.Text.ToString)

                            cmd.CommandType = CommandType.Text
                            conn.Open()
                            ID = CInt(cmd.ExecuteScalar)
                            conn.Close()
                        End Using
                    End Using
                Catch ex As Exception
                    ErrMsgbox.Show("There was a problem saving the data to the database." & vbCrLf & ex.Message, ex.StackTrace)
                    ' 0 tells callers the insert failed; they only refresh the grid when the ID is
                    ' above 0.
                    ID = 0
                Finally

                End Try
            End If
        Catch ex As Exception
            ErrMsgbox.Show("There was a problem saving the data to the database." & vbCrLf & ex.Message, ex.StackTrace)
        End Try
        Return ID
    End Function

    ''' <summary>
    ''' Update the data into the database given an ID, it assumes the data is validated 
    ''' </summary>
    Private Sub UpdateData(ByVal ID As Integer)
        m_UpdateSaved = False


        Dim objDBConnectionString As New DBConnectionString
        Dim DBConnect As String = objDBConnectionString.DatabaseConnectionString
        If objDBConnectionString.ConnectionOK Then
            Try
                Using conn As New SqlConnection(DBConnect)
                    Using cmd As New SqlCommand("UPDATE Delta_Category_Banding SET DeltaCategoryID = @DeltaCategoryID, Min = @Min, Max = @Max, Score = @Score, DeltaScoreName = @DeltaScoreName WHERE ID = @ID", conn)
                        cmd.Parameters.Add("@ID", SqlDbType.Int)
                        cmd.Parameters("@ID").Value = ID

                        cmd.Parameters.Add("@DeltaCategoryID", SqlDbType.Int)
                        If IsNothing(cboDeltaCategory.SelectedValue) Then
                            cmd.Parameters("@DeltaCategoryID").Value = DBNull.Value
                        Else
                            'Check if the SelectValue is a blank or not
                            If cboDeltaCategory.SelectedValue.ToString = "" Then
                                cmd.Parameters("@DeltaCategoryID").Value = DBNull.Value
                            Else
                                cmd.Parameters("@DeltaCategoryID").Value = cboDeltaCategory.SelectedValue
                            End If
                        End If

                        cmd.Parameters.Add("@Min", SqlDbType.Decimal)
                        cmd.Parameters("@Min").Value = txtMin.Text

                        cmd.Parameters.Add("@Max", SqlDbType.Decimal)
                        cmd.Parameters("@Max").Value = txtMax.Text

                        cmd.Parameters.Add("@Score", SqlDbType.Int)
                        cmd.Parameters("@Score").Value = txtScore.Text

                        cmd.Parameters.Add("@DeltaScoreName", SqlDbType.VarChar)
                        cmd.Parameters("@DeltaScoreName").Value = IIf(txtDeltaScoreName.Text.ToString = "", DBNull.Value, txtDeltaScoreName.Text.ToString)

                        cmd.CommandType = CommandType.Text
                        conn.Open()
                        cmd.ExecuteNonQuery()
                        m_UpdateSaved = True
                        conn.Close()
                    End Using
                End Using
            Catch ex As Exception
                ErrMsgbox.Show("There was a problem saving the data to the database." & vbCrLf & ex.Message, ex.StackTrace)
            Finally
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Load the data on the user interface from the Database given a record ID
    ''' </summary>
    ''' <param name="ID">Record identifier</param>
    Private Sub LoadData(ByVal ID As Integer)

        Dim objDBConnectionString As New DBConnectionString
        Dim DBConnect As String = objDBConnectionString.DatabaseConnectionString
        If objDBConnectionString.ConnectionOK Then
            Try
                Using conn As New SqlConnection(DBConnect)
                    ' ID is the key, so at most one row is expected; if several came back, the
                    ' last would win.
                    Using cmd As New SqlCommand("SELECT * FROM Delta_Category_Banding WHERE ID = @ID", conn)
                        cmd.Parameters.Add("@ID", SqlDbType.Int)
                        cmd.Parameters("@ID").Value = ID
                        cmd.CommandType = CommandType.Text
                        conn.Open()
                        Dim dr As SqlDataReader = cmd.ExecuteReader
                        While dr.Read()
                            ' DeltaCategoryID, Score, Min and Max must be non-null here, since
                            ' CInt and CDec on DBNull throw and the record is then reported as
                            ' unreadable.
                            intDeltaCategoryBanding = CInt(dr.Item("DeltaCategoryID"))
                            intScore = CInt(dr.Item("Score"))
                            decMin = CDec(dr.Item("Min"))
                            decMax = CDec(dr.Item("Max"))
                            intID = CInt(dr.Item("ID"))
                            strDeltaScoreName = dr.Item("DeltaScoreName").ToString
                        End While
                        conn.Close()

                    End Using
                End Using

            Catch ex As Exception
                ErrMsgbox.Show("The record could not be read from the database." & vbCrLf & ex.Message, ex.StackTrace)
            Finally
            End Try
        End If

        ' Controls are only filled once a row has been read into intID; while intID is still 0
        ' they keep their current contents.
        If intID > 0 Then
            cboDeltaCategory.SelectedValue = intDeltaCategoryBanding
            txtScore.Text = CStr(intScore)
            txtMin.Text = CStr(decMin)
            txtMax.Text = CStr(decMax)
            If String.IsNullOrWhiteSpace(strDeltaScoreName) Then
                txtDeltaScoreName.Text = ""
            Else
                txtDeltaScoreName.Text = strDeltaScoreName
            End If
        End If

    End Sub

    ''' <summary>
    ''' Check if the insert/update was success full, 
    ''' if so it goes back to the main form 
    ''' else it stays on the form with the user messaged 
    ''' </summary>
    Private Sub btnSaveandClose_Click(sender As Object, e As EventArgs) Handles btnSaveandClose.Click
        Try

            If SaveData() Then
                DeltaCategoryBanding.Enabled = True
                DeltaCategoryBanding.FormMode = 2
                If DataAction = Enums.SQLDataAction.SQLInsert Then
                    txtMin.Text = CStr(CDbl(0))
                    txtMax.Text = CStr(CDbl(100))
                    txtScore.Text = CStr(0)
                End If
                ' Set before Close so the Closing handler skips the unsaved-changes prompt.
                m_DataSaved = True
                Close()
            Else
                ' On a failed save the form stays open with the user's input intact.
                m_DataSaved = False
            End If

        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace) ' An error occurred, show it and the stack trace
        End Try
    End Sub

    ''' <summary>
    ''' If successful it inserts, refreshes the underlying grid on the previous form and selects the current record 
    ''' else it stays on the form with the user messaged 
    ''' </summary>
    Private Sub btnAddAnother_Click(sender As Object, e As EventArgs) Handles btnAddAnother.Click
        Try
            If ValidateData() = "" Then
                ' Category and name are kept after the insert so several bands for one category
                ' can be entered in a row.
                ID = InsertData() 'Insert
                If ID > 0 Then
                    DeltaCategoryBanding.ExtendedDataGridView1.RefreshGrid()
                    ' The grid is refreshed first so the new ID exists in it before it is
                    ' selected.
                    DeltaCategoryBanding.ExtendedDataGridView1.SelectRecord(ID)

                    ' The reset values 0, 100 and 0 give the same text as the fields' defaults, so
                    ' an untouched reset form with an empty name reports no change.
                    txtMin.Text = CStr(CDbl(0))
                    txtMax.Text = CStr(CDbl(100))
                    txtScore.Text = CStr(0)

                    ' The confirmation label is shown for 4000 ms, i.e. 4 seconds, then hidden by
                    ' the timer tick.
                    TimerDisplay.Interval = 4000
                    lblSaveInfo.Text = "The record was saved successfully"
                    lblSaveInfo.Visible = True
                    TimerDisplay.Enabled = True
                    cboDeltaCategory.Focus()
                End If
            Else
                MsgBox(ValidateData())
            End If
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace) ' An error occurred, show it and the stack trace
        End Try
    End Sub

    ''' <summary>
    ''' Save either updates the database by calling datatable_update() or inserts into the database by calling datatableInsert()
    ''' depends on the DataAction field ( 1 insert, 2 update )
    ''' Note that the form keeps the focus on the window
    ''' </summary>
    ''' <returns>true if save is successful else false</returns>
    Private Function SaveData() As Boolean
        SaveData = False
        Select Case DataAction
            Case Enums.SQLDataAction.SQLInsert
                If ValidateData() = "" Then
                    ID = InsertData() 'Insert
                    If ID > 0 Then 'The save was successful
                        DeltaCategoryBanding.ExtendedDataGridView1.RefreshGrid()
                        DeltaCategoryBanding.ExtendedDataGridView1.SelectRecord(ID)

                        SaveData = True

                        'Effectively call Enums.DataActionResults.Save_Continue
                        MainFormTimerDisplay.Interval = 4000
                        DeltaCategoryBanding.lblSaveInfo.Text = "The record was saved successfully"
                        DeltaCategoryBanding.lblSaveInfo.Visible = True
                        MainFormTimerDisplay.Enabled = True
                    End If
                Else
                    MsgBox(ValidateData())
                End If
            Case Enums.SQLDataAction.SQLUpdate
                Dim DataActionResult As Integer

                DataActionResult = DataAction_Update()
                ' An unchanged record counts as a successful save, so Save & Close on an edit with
                ' no changes simply closes.
                If DataActionResult = Enums.DataActionResults.Save_Continue Or DataActionResult = Enums.DataActionResults.NoSave_Continue Then
                    SaveData = True
                    If DataActionResult = Enums.DataActionResults.Save_Continue Then
                        'The save was successful
                        'Effectively call Enums.DataActionResults.Save_Continue
                        MainFormTimerDisplay.Interval = 4000
                        DeltaCategoryBanding.lblSaveInfo.Text = "The record was saved successfully"
                        DeltaCategoryBanding.lblSaveInfo.Visible = True
                        MainFormTimerDisplay.Enabled = True
                    End If
                Else
                    SaveData = False
                End If
        End Select

        ' Once the parent grid has no rows, navigation and saving are disabled; only Cancel stays
        ' usable.
        If DeltaCategoryBanding.ExtendedDataGridView1.RowCount = 0 Then
            btnBack.Enabled = False
            btnNext.Enabled = False
            btnSaveandClose.Enabled = False
            btnAddAnother.Enabled = False
        End If

    End Function


    ''' <summary>
    ''' If the data has been changed validate, if successful update, refreshes the underlying grid on the previous form and selects the current record 
    ''' else stay on the form and message the user, 
    ''' or if there has been no change do nothing
    ''' </summary>
    ''' <returns>1 Stay on the form and message the user
    '''          3 save successful
    '''          4 no data to be saved
    ''' </returns>
    Private Function DataAction_Update() As Integer
        ' Valid but unchanged input returns NoSave_Continue without touching the database.
        Dim Result As Integer = Enums.DataActionResults.NoSave_Continue
        If ValidateData() = "" Then
            If HasDataChanged() Then
                UpdateData(ID) 'Update 
                If m_UpdateSaved = False Then
                    Return Enums.DataActionResults.Save_Cancel
                End If
                ' Refreshing and then reselecting by ID keeps the parent selection on the edited
                ' record even if its row moves.
                DeltaCategoryBanding.ExtendedDataGridView1.RefreshGrid()
                DeltaCategoryBanding.ExtendedDataGridView1.SelectRecord(ID)
                Result = Enums.DataActionResults.Save_Continue
                If DeltaCategoryBanding.ExtendedDataGridView1.RowCount = 0 Then
                    btnBack.Enabled = False
                    btnNext.Enabled = False
                    btnSaveandClose.Enabled = False
                    btnAddAnother.Enabled = False
                End If
            End If
        Else
            ' ValidateData runs again to build the text shown to the user.
            MsgBox(ValidateData())
            Result = Enums.DataActionResults.Save_Cancel
        End If
        Return Result
    End Function 'DataActionUpdate


    Friend WithEvents TimerDisplay As New Timer

    Private Sub TimerDisplay_Tick(sender As Object, e As EventArgs) Handles TimerDisplay.Tick
        ' Disabling the timer in its own tick makes it fire once per save.
        TimerDisplay.Enabled = False
        lblSaveInfo.Visible = False
    End Sub

    Friend WithEvents MainFormTimerDisplay As New Timer

    Private Sub MainFormTimerDisplay_Tick(sender As Object, e As EventArgs) Handles MainFormTimerDisplay.Tick
        MainFormTimerDisplay.Enabled = False
        ' This timer hides the label on the parent screen, which is shown after a save from this
        ' form.
        DeltaCategoryBanding.lblSaveInfo.Visible = False
    End Sub

    Private Sub btnDeltaCategoryRefresh_Click(sender As Object, e As EventArgs) Handles btnDeltaCategoryRefresh.Click
        Try
            ' Rebinding replaces the list, so the selection may not stay on the previous category.
            Load_cboCategoryBanding()
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace) ' An error occurred, show it and the stack trace
        End Try
    End Sub

    Private Sub btnDeltaCategory_Click(sender As Object, e As EventArgs) Handles btnDeltaCategory.Click
        Try
            Dim Screen As New Form
            Screen = DeltaCategory

            'Check if Details Screen is already open.  If not, open and filter the screen.
            If Not FormHandler.IsDetailsFormOpen(Screen.Name & "_Details", sender) Then

                'Open Screen 
                Main.OpenFormInTab(Screen, "Delta Category")

                'Get ID
                Dim ID As Integer = 0
                ' A missing or blank selection means no category, so the screen opens unfiltered.
                If IsNothing(cboDeltaCategory.SelectedValue) Then
                    ID = 0
                ElseIf cboDeltaCategory.SelectedValue.ToString = "" Then
                    ID = 0
                Else
                    ID = CInt(cboDeltaCategory.SelectedValue)
                End If

                'Filter Screen
                Dim AL As New ArrayList
                If ID > 0 Then
                    ' The filter is a plain expression such as "ID = 7", applied only for a real
                    ' category ID.
                    AL.Add("ID = " & ID.ToString)
                    DeltaCategory.ApplyDefaultFiltertoGrid(AL)
                    DeltaCategory.ShowInformation("DeltaCategoryBanding")
                End If
            End If

            Screen = Nothing

        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace) ' An error occurred, show it and the stack trace
        End Try
    End Sub
End Class
