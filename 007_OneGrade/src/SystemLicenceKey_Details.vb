Imports System.Data.SqlClient

Public Class SystemLicenceKey_Details
    ''' <summary>
    ''' strProduct through strLicenceKey hold the values as last loaded and are the baseline for
    ''' HasDataChanged. In add mode they stay "", so any entry counts as a change.
    ''' </summary>
    Private m_ExtendedDataGridSelectedValue As Integer = 0
    Private SelectedRowIndex As Integer
    Private ID As Integer
    Private strProduct As String = ""
    Private strOrganisationDescription As String = ""
    Private strOrganisationCode As String = ""
    Private strLicenceKey As String = ""
    Private intID As Integer = 0

    ''' <summary>
    ''' 1 = Add and 2 = Edit. Set in Details_Load from SystemLicenceKey.FormMode and used by
    ''' SaveData.
    ''' </summary>
    Private DataAction As Integer
    ''' <summary>
    ''' This is set only after a successful Save &amp; Close, so the Closing handler skips the
    ''' unsaved-changes prompt.
    ''' </summary>
    Private m_DataSaved As Boolean = False
    '-------------------------------------------------------------------------
    Private Sub Details_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        'Load the data stored in the database
        Try
            ' The form is shown first so the Focus calls below land on visible controls.
            Me.Show()
            Call Populate_cboProduct()

            ' These limits cap typed input. Both the code and key boxes also force upper case.
            txtOrganisationCode.MaxLength = 6
            txtLicenceKey.MaxLength = 14
            txtOrganisationDescription.MaxLength = 100

            ' FormMode is set by the list form before opening. Every close path that is allowed
            ' resets it to 2.
            If SystemLicenceKey.FormMode = 1 Then 'Add a new record
                DataAction = 1 'Set the action type to 1 = Add
                btnBack.Visible = False
                btnNext.Visible = False
                txtOrganisationDescription.Focus()
            Else
                DataAction = 2 'Set the action type to 2 = Edit
                btnAddAnother.Visible = False
                ' In edit mode the record to show is taken from the list form's grid selection.
                SelectedRowIndex = SystemLicenceKey.ExtendedDataGridView1.SelectedRowIndex
                ID = SystemLicenceKey.ExtendedDataGridView1.SelectedRecordID
                Call LoadData(ID)
                btnCancel.Focus()
            End If
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub
    '-------------------------------------------------------------------------

    Private Sub Populate_cboProduct()
        'Populate the cboProduct combobox with data
        Dim objDB As New DBConnectionString
        Dim DBConnection As String = objDB.DatabaseConnectionString
        ' If the connection is not usable, the product list is left empty and no message is shown.
        If objDB.ConnectionOK = False Then Exit Sub

        Dim strSQL As String
        strSQL = "SELECT SystemProduct.ProductCode, SystemProduct.ProductName " &
                 "FROM SystemProduct " &
                 "ORDER BY ProductName "
        Try
            Using sqlConnection As New SqlConnection(DBConnection)
                'open connection
                sqlConnection.Open()
                Using sqlCmd As New SqlCommand(strSQL, sqlConnection)
                    'get data
                    Dim dr As SqlDataReader
                    dr = sqlCmd.ExecuteReader()

                    'load data into data table
                    Dim dt As New DataTable
                    dt.Load(dr)

                    ' Specify the combobox values
                    cboProduct.ValueMember = "ProductCode"
                    cboProduct.DisplayMember = "ProductName"
                    ' ValueMember is set before DataSource, so SelectedValue yields ProductCode.
                    ' That is the value saved and compared elsewhere.
                    cboProduct.DataSource = dt
                End Using
            End Using
        Catch ex As Exception
            ErrMsgbox.Show("There was a problem connecting to the SQL Server Database to load the product list." & vbNewLine & ex.Message, ex.StackTrace)
        Finally

        End Try

    End Sub
    '-------------------------------------------------------------------------

    Private Function HasDataChanged() As Boolean
        'See if the data has changed from the original values
        HasDataChanged = False
        ' The stored product code is compared with the selected ProductCode. Other fields are
        ' compared as plain text.
        If strProduct <> cboProduct.SelectedValue Then
            HasDataChanged = True
        End If
        If Not strOrganisationDescription = txtOrganisationDescription.Text Then
            HasDataChanged = True
        End If
        If Not strOrganisationCode = txtOrganisationCode.Text Then
            HasDataChanged = True
        End If
        If Not strLicenceKey = txtLicenceKey.Text Then
            HasDataChanged = True
        End If

        Return HasDataChanged
    End Function
    '-------------------------------------------------------------------------
    Private Function ValidateData() As String
        'Check that all of the required data has been entered.
        'Return the error message.
        '""=no error
        ValidateData = ""

        ' Each check below overwrites ValidateData, so only the last failing check's message is
        ' shown. For example, a blank organisation code and a blank key give "You must enter a
        ' licence key."
        If IsNothing(cboProduct.SelectedValue) Then
            'Product must be selected
            ValidateData = "You must select a product."
        End If

        Dim sSQLProduct As String = ""
        Dim strProductID As String = ""

        ' In edit mode the record's own row is excluded, so re-saving a record with its own
        ' product does not count as a duplicate.
        If ID > 0 Then 'Existing ID
            ' The product code is placed inside a SQL string literal, so single quotes are doubled
            ' to keep the literal closed.
            sSQLProduct = SQLData.GetSingleSQLStringValue("SELECT ProductCode FROM SystemLicenceKey WHERE ProductCode = '" & cboProduct.SelectedValue.ToString().Replace("'", "''") & "' AND ID <> " & ID.ToString() & "")
        End If
        ' In add mode ID is 0, so any existing row for the product counts as a duplicate.
        If ID = 0 Then
            strProductID = SQLData.GetSingleSQLStringValue("SELECT ProductCode FROM SystemLicenceKey WHERE ProductCode = '" & cboProduct.SelectedValue.ToString().Replace("'", "''") & "'")
        End If

        If sSQLProduct = cboProduct.SelectedValue.ToString() Then
            'Product must not already have a licence key
            ValidateData = "A licence key already exists for the Product."
        End If

        If strProductID = cboProduct.SelectedValue.ToString() Then
            'Product must not already have a licence key
            ValidateData = "A licence key already exists for the Product."
        End If

        If String.IsNullOrWhiteSpace(txtOrganisationCode.Text) Then
            'Organisation code must be entered
            ValidateData = "You must select an Organisation Code."
        End If

        If String.IsNullOrWhiteSpace(txtLicenceKey.Text) Then
            'Licence key must be entered
            ValidateData = "You must enter a licence key."
        End If

        ' Validate the licence key against organisation code
        If ValidateData = "" Then
            ' The key is verified against the product and organisation code only when every
            ' earlier check has passed.
            Dim thisLicenceKey As New LicenceKey
            thisLicenceKey.Product = cboProduct.SelectedValue
            thisLicenceKey.OrganisationCode = txtOrganisationCode.Text
            thisLicenceKey.LicenceKeyCode = txtLicenceKey.Text
            If thisLicenceKey.VerifyLicenceKey = False Then
                ' InvalidReasonText is appended with no separator after the full stop.
                ValidateData = "The licence key is not valid." & thisLicenceKey.InvalidReasonText
            End If
        End If

        Return ValidateData
    End Function
    '-------------------------------------------------------------------------
    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancel.Click
        'Close the screen
        Try
            Me.Close()
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub
    '-------------------------------------------------------------------------
    Private Sub Details_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        'If data has changed, prompt to save
        Try
            If m_DataSaved = False Then
                If HasDataChanged() Then
                    ' 36 is the Yes/No buttons (4) plus the question icon (32). Answering No
                    ' cancels the close and leaves the list form disabled.
                    If MsgBox("Are you sure you wish to close?", 36) = MsgBoxResult.Yes Then
                        ' Every allowed close re-enables the list form and returns it to edit
                        ' mode.
                        SystemLicenceKey.Enabled = True
                        SystemLicenceKey.FormMode = 2
                    Else
                        e.Cancel = True
                    End If
                Else
                    SystemLicenceKey.Enabled = True
                    SystemLicenceKey.FormMode = 2
                End If
            Else
                SystemLicenceKey.Enabled = True
                SystemLicenceKey.FormMode = 2
            End If
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub
    '-------------------------------------------------------------------------
    Private Sub Sample_Details_Move(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Move
        'Snap the form to the edge of the tab control
        Try
            ' Snapping applies only on the primary screen. The top-left corner is held at no less
            ' than (30, 45), so a drop at (10, 100) becomes (30, 100).
            If Screen.FromControl(Main.TabControl1).Primary = True Then
                Dim tempX As Integer = Me.Location.X
                Dim tempY As Integer = Me.Location.Y
                If tempX < 30 Then tempX = 30
                If tempY < 45 Then tempY = 45
                Me.Location = New Point(tempX, tempY)
            End If
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub
    '-------------------------------------------------------------------------

    Private Sub btnBack_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnBack.Click
        '------------------------------------------------------
        'Show the previous record 
        '------------------------------------------------------
        Try
            ' This value is read before the save, so the comparison after RefreshRow uses the
            ' value from before the update.
            Dim currentID As Integer = SystemLicenceKey.ExtendedDataGridView1.GetRowIndex(ID)

            Dim DataUpdateResult As Integer
            ' A result of 1 exits before the grid moves, so the invalid values stay on screen for
            ' correction.
            DataUpdateResult = DataAction_Update()

            If DataUpdateResult = 1 Then
                'Validation error
                Exit Sub
            ElseIf DataUpdateResult = 3 Then
                ' The record was updated successfully
                'We have modified and saved a record
                TimerDisplay.Interval = 4000
                lblSaveInfo.Text = "The record was saved successfully"
                lblSaveInfo.Visible = True
                TimerDisplay.Enabled = True

                'We need to move the focus ONLY if the sort order has changed.

                SystemLicenceKey.ExtendedDataGridView1.RefreshRow(currentID)
                Dim newID As Integer = SystemLicenceKey.ExtendedDataGridView1.GetRowIndex(ID)
                ' The grid is moved differently depending on whether the record's row index
                ' went down after the refresh.
                If newID < currentID Then
                    SystemLicenceKey.ExtendedDataGridView1.MoveBackRecord(False)
                Else
                    SystemLicenceKey.ExtendedDataGridView1.MoveBackRecord()
                End If
                SelectedRowIndex = SystemLicenceKey.ExtendedDataGridView1.SelectedRowIndex
            ElseIf DataUpdateResult = 4 Then
                'No updates needed
                'We have not modified the record. Just move to the previous record
                SystemLicenceKey.ExtendedDataGridView1.MoveBackRecord()
            End If

            ' After any outcome other than 1, ID is re-read from the grid selection, so the form
            ' always shows the record the grid has selected.
            ID = SystemLicenceKey.ExtendedDataGridView1.SelectedRecordID
            LoadData(ID) 'Load the data for the currently selected row
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub
    '-------------------------------------------------------------------------
    Private Sub btnNext_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnNext.Click
        '------------------------------------------------------
        'Show the next record 
        '------------------------------------------------------
        Try
            Dim currentID As Integer = SystemLicenceKey.ExtendedDataGridView1.GetRowIndex(ID)

            Dim DataUpdateResult As Integer
            DataUpdateResult = DataAction_Update()

            If DataUpdateResult = 1 Then
                'Validation error
                Exit Sub
            ElseIf DataUpdateResult = 3 Then
                ' The record was updated successfully
                'We have modified and saved a record
                TimerDisplay.Interval = 4000
                lblSaveInfo.Text = "The record was saved successfully"
                lblSaveInfo.Visible = True
                TimerDisplay.Enabled = True

                'We need to move the focus ONLY if the sort order has changed.

                SystemLicenceKey.ExtendedDataGridView1.RefreshRow(currentID)
                Dim newID As Integer = SystemLicenceKey.ExtendedDataGridView1.GetRowIndex(ID)
                ' Mirror of the Back logic, checking whether the value went up.
                If newID > currentID Then
                    SystemLicenceKey.ExtendedDataGridView1.MoveNextRecord(False)
                Else
                    SystemLicenceKey.ExtendedDataGridView1.MoveNextRecord()
                End If
                SelectedRowIndex = SystemLicenceKey.ExtendedDataGridView1.SelectedRowIndex
            ElseIf DataUpdateResult = 4 Then
                'No updates needed
                'We have not modified the record. Just move to the next record
                SystemLicenceKey.ExtendedDataGridView1.MoveNextRecord()
            End If

            ID = SystemLicenceKey.ExtendedDataGridView1.SelectedRecordID
            LoadData(ID) 'Load the data for the currently selected row
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub
    '-------------------------------------------------------------------------
    Private Function InsertData() As Integer
        'Insert a newly created record into database and return the new ID record
        Dim objDB As New DBConnectionString
        Dim DBConnection As String = objDB.DatabaseConnectionString
        ' In add mode ID is still 0 until an insert succeeds, so returning it here makes SaveData
        ' treat the save as failed.
        If objDB.ConnectionOK = False Then Return ID

        Try
            Using SQLConnection As New SqlConnection(DBConnection)
                'open connection
                Using SQLCommand As New SqlCommand("INSERT SystemLicenceKey (ProductCode, OrganisationDescription, OrganisationCode, LicenceKey) " _
                                                   & "VALUES (@ProductCode, @OrganisationDescription, @OrganisationCode, @LicenceKey); SELECT SCOPE_IDENTITY()", SQLConnection)
                    SQLCommand.Parameters.Add("@ProductCode", SqlDbType.VarChar)
                    SQLCommand.Parameters.Item("@ProductCode").Value = cboProduct.SelectedValue

                    SQLCommand.Parameters.Add("@OrganisationDescription", SqlDbType.VarChar)
                    SQLCommand.Parameters.Item("@OrganisationDescription").Value = txtOrganisationDescription.Text

                    SQLCommand.Parameters.Add("@OrganisationCode", SqlDbType.VarChar)
                    SQLCommand.Parameters.Item("@OrganisationCode").Value = txtOrganisationCode.Text

                    SQLCommand.Parameters.Add("@LicenceKey", SqlDbType.VarChar)
                    SQLCommand.Parameters.Item("@LicenceKey").Value = txtLicenceKey.Text

                    SQLCommand.CommandType = CommandType.Text
                    SQLConnection.Open()
                    ID = SQLCommand.ExecuteScalar()
                    SQLConnection.Close()
                    ' This runs only after the write succeeded, because any exception jumps past
                    ' it.
                    MakeMainMenuAvailable()
                End Using
            End Using
        Catch ex As Exception
            ErrMsgbox.Show("There was a problem saving the data to the database." & vbNewLine & ex.Message, ex.StackTrace)
            ' Resetting ID to 0 signals failure to SaveData, which checks ID > 0.
            ID = 0
        End Try
        Return ID
    End Function
    '-------------------------------------------------------------------------
    Private Sub UpdateData(ByVal ID As Integer)
        ' Update an existing record in the database
        Dim objDB As New DBConnectionString
        Dim DBConnection As String = objDB.DatabaseConnectionString
        If objDB.ConnectionOK = False Then Exit Sub

        Try
            Using SQLConnection As New SqlConnection(DBConnection)
                'open connection
                Using SQLCommand As New SqlCommand("UPDATE SystemLicenceKey SET " _
                                                   & "ProductCode = @ProductCode, " _
                                                   & "OrganisationDescription = @OrganisationDescription, " _
                                                   & "OrganisationCode = @OrganisationCode, " _
                                                   & "LicenceKey = @LicenceKey " _
                                                   & "WHERE ID = @ID", SQLConnection)
                    SQLCommand.Parameters.Add("@ID", SqlDbType.Int)
                    SQLCommand.Parameters.Item("@ID").Value = ID

                    SQLCommand.Parameters.Add("@ProductCode", SqlDbType.VarChar)
                    SQLCommand.Parameters.Item("@ProductCode").Value = cboProduct.SelectedValue

                    SQLCommand.Parameters.Add("@OrganisationDescription", SqlDbType.VarChar)
                    SQLCommand.Parameters.Item("@OrganisationDescription").Value = txtOrganisationDescription.Text

                    SQLCommand.Parameters.Add("@OrganisationCode", SqlDbType.VarChar)
                    SQLCommand.Parameters.Item("@OrganisationCode").Value = txtOrganisationCode.Text

                    SQLCommand.Parameters.Add("@LicenceKey", SqlDbType.VarChar)
                    SQLCommand.Parameters.Item("@LicenceKey").Value = txtLicenceKey.Text

                    SQLCommand.CommandType = CommandType.Text
                    SQLConnection.Open()
                    ' If no row matches the ID, nothing is updated and no error is raised.
                    SQLCommand.ExecuteNonQuery()
                    SQLConnection.Close()
                    MakeMainMenuAvailable()
                End Using
            End Using
        Catch ex As Exception
            ErrMsgbox.Show("There was a problem saving the data to the database." & vbNewLine & ex.Message, ex.StackTrace)
        End Try

    End Sub
    '-------------------------------------------------------------------------
    Private Sub LoadData(ByVal ID As Integer)
        'Load the data stored in the database
        Dim objDB As New DBConnectionString
        Dim DBConnection As String = objDB.DatabaseConnectionString
        If objDB.ConnectionOK = False Then Exit Sub

        Try
            Using SQLConnection As New SqlConnection(DBConnection)
                'open connection
                Using SQLCommand As New SqlCommand("SELECT * FROM SystemLicenceKey WHERE ID = @ID", SQLConnection)
                    SQLCommand.Parameters.Add("@ID", SqlDbType.Int)
                    SQLCommand.Parameters.Item("@ID").Value = ID

                    SQLCommand.CommandType = CommandType.Text
                    SQLConnection.Open()

                    'get data
                    Dim dr As SqlDataReader
                    dr = SQLCommand.ExecuteReader()
                    'load data
                    While dr.Read
                        ' Only one row is expected because the query filters on ID. If none is
                        ' found, these fields and intID keep the values from the previous load.
                        strProduct = dr("ProductCode").ToString
                        strOrganisationDescription = dr("OrganisationDescription").ToString
                        strOrganisationCode = dr("OrganisationCode").ToString
                        strLicenceKey = dr("LicenceKey").ToString
                        intID = dr("ID")
                    End While
                    SQLConnection.Close()
                End Using
            End Using
        Catch ex As Exception
            ErrMsgbox.Show("The record could not be read from the database." & vbNewLine & ex.Message, ex.StackTrace)
        End Try

        ' The controls are only filled once a row with a positive ID has been read.
        If intID > 0 Then
            cboProduct.SelectedValue = strProduct
            txtOrganisationDescription.Text = strOrganisationDescription
            txtOrganisationCode.Text = strOrganisationCode
            txtLicenceKey.Text = strLicenceKey
        End If

    End Sub
    '-------------------------------------------------------------------------
    Private Sub btnSaveandClose_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSaveandClose.Click
        'Save and maintain the current record.
        Try
            ' On failure the form stays open and the entered values are kept.
            If SaveData() = True Then
                'Save was successful
                SystemLicenceKey.Enabled = True
                SystemLicenceKey.FormMode = 2
                If DataAction = 1 Then
                    'Add a new record
                    cboProduct.SelectedValue = ""
                    txtOrganisationDescription.Text = ""
                    txtOrganisationCode.Text = ""
                    txtLicenceKey.Text = ""
                Else
                    'Edit current record
                End If
                ' This must be set before Close so the Closing handler does not ask about unsaved
                ' changes.
                m_DataSaved = True
                Me.Close()
            Else
                'Save failed
                m_DataSaved = False
            End If
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try

    End Sub
    '-------------------------------------------------------------------------
    Private Function SaveData() As Boolean
        'Save the data and return true it successfully or false it not
        SaveData = False
        Select Case DataAction
            Case 1
                'Check Validation
                If ValidateData() = "" Then
                    ID = InsertData()
                    If ID > 0 Then
                        ' The grid is refreshed before the new ID is selected, so the new row
                        ' exists in the grid when it is selected.
                        SystemLicenceKey.ExtendedDataGridView1.RefreshGrid()
                        SystemLicenceKey.ExtendedDataGridView1.SelectRecord(ID)
                        SaveData = True
                        MainFormTimerDisplay.Interval = 4000
                        SystemLicenceKey.lblSaveInfo.Text = "The record was saved successfully"
                        SystemLicenceKey.lblSaveInfo.Visible = True
                        MainFormTimerDisplay.Enabled = True
                    End If
                Else
                    ' ValidateData runs a second time here to get the message, which repeats its
                    ' database queries.
                    MsgBox(ValidateData)
                End If
            Case 2
                'Edit an existing record
                Dim DataUpdateResult As Integer
                DataUpdateResult = DataAction_Update()
                ' Both 3 (updated) and 4 (unchanged) count as a successful save. Only 3 shows the
                ' saved message.
                If DataUpdateResult = 3 Or DataUpdateResult = 4 Then
                    SaveData = True
                    If DataUpdateResult = 3 Then
                        'The record was updated successfully
                        MainFormTimerDisplay.Interval = 4000
                        SystemLicenceKey.lblSaveInfo.Text = "The record was saved successfully"
                        SystemLicenceKey.lblSaveInfo.Visible = True
                        MainFormTimerDisplay.Enabled = True
                    End If
                Else
                    'Validation error (DataAction_Update will have shown it)
                    SaveData = False
                End If
        End Select

        ' With no rows left there is nothing to step through, so navigation is disabled.
        If SystemLicenceKey.ExtendedDataGridView1.RowCount = 0 Then
            btnBack.Enabled = False
            btnNext.Enabled = False
            btnAddAnother.Enabled = False
        End If

        If SaveData = True Then ' We saved a record
            ' LicenceKeyProblem is held as the text "True" or "False", not a Boolean. Any
            ' successful save clears it and re-enables the menu.
            If GlobalVariables.LicenceKeyProblem = "True" Then ' A licence key problem exists
                GlobalVariables.LicenceKeyProblem = "False" ' The licence key problem is now solved
                Main.MenuStrip1.Enabled = True ' Make the main menu available
            End If
        End If

        Return SaveData

    End Function
    '-------------------------------------------------------------------------
    Private Function DataAction_Update() As Integer
        'Returns action to take
        '1 = Validation error
        '3 = Record updated
        '4 = Data is unchanged so nothing to do

        DataAction_Update = 4 'Set the default value
        ' Validation runs before the change check, so even an unchanged record must pass
        ' validation before navigation or closing can go on.
        If ValidateData() = "" Then
            'Only update if the data has changed. 
            If HasDataChanged() Then
                ' The grid is refreshed and then reselected by ID, so the selection follows the
                ' record if its position changed.
                Call UpdateData(ID)
                SystemLicenceKey.ExtendedDataGridView1.RefreshGrid()
                SystemLicenceKey.ExtendedDataGridView1.SelectRecord(ID)
                DataAction_Update = -1
                DataAction_Update = 3
                If SystemLicenceKey.ExtendedDataGridView1.RowCount = 0 Then
                    btnBack.Enabled = False
                    btnNext.Enabled = False
                    btnSaveandClose.Enabled = False
                    btnAddAnother.Enabled = False
                End If
            End If
        Else
            MsgBox(ValidateData)
            DataAction_Update = 1
        End If

    End Function
    ''' <summary>
    ''' Both timers are one-shot and turn themselves off on the first tick. This one hides the label
    ''' on this form.
    ''' </summary>
    Friend WithEvents TimerDisplay As New Timer
    Private Sub TimerDisplay_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles TimerDisplay.Tick
        'Clear the save info
        TimerDisplay.Enabled = False 'Turn the timer off
        lblSaveInfo.Visible = False
    End Sub
    ''' <summary>
    ''' This one hides the saved message on the list form.
    ''' </summary>
    Friend WithEvents MainFormTimerDisplay As New Timer
    Private Sub MainFormTimerDisplay_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles MainFormTimerDisplay.Tick
        'Clear the save info
        MainFormTimerDisplay.Enabled = False 'Turn the timer off
        SystemLicenceKey.lblSaveInfo.Visible = False
    End Sub
    '-------------------------------------------------------------------------
    Private Sub MakeMainMenuAvailable()
        If Main.MenuStrip1.Enabled = False Then
            Main.MenuStrip1.Enabled = True 'Turn the main menu on
        End If

        If GlobalVariables.VALicenceOK = True Then ' VA Licence Key is OK
            Main.ReferenceDataToolStripMenuItem.Visible = True ' Make the VA reference data option visible
            Main.ImportedDataToolStripMenuItem.Visible = True ' Make the VA imported data option visible
            Main.ImportToolStripMenuItem.Visible = True ' Make the VA import option on the tool bar visible
            Main.ValueAddedToolStripMenuItem.Visible = True ' Make VA option visible
            ' Disable the import data option if VA import is disabled
            If GlobalVariables.VAImportDisabled = True Then
                ' Import options are only ever disabled here, never re-enabled.
                Main.ImportDataToolStripMenuItem.Enabled = False
            End If
        Else ' No VA licence key
            Main.ReferenceDataToolStripMenuItem.Visible = False ' Make the VA reference data option invisible
            Main.ImportedDataToolStripMenuItem.Visible = False ' Make the VA imported data option invisible
            Main.ImportToolStripMenuItem.Visible = False ' Make the VA import option on the tool bar invisible
            Main.ValueAddedToolStripMenuItem.Visible = False ' Make VA option on tool bar invisible
        End If

        If GlobalVariables.EMLicenceOK = True Then ' E&M Licence Key is OK
            Main.MathsEnglishToolStripMenuItem.Visible = True ' Make E&M option visible
            ' Disable the import data option if E&M import is disabled
            If GlobalVariables.EMImportDisabled = True Then
                Main.ImportDataEMToolStripMenuItem.Enabled = False
            End If
        Else
            Main.MathsEnglishToolStripMenuItem.Visible = False ' Make E&M option invisible
        End If

        If GlobalVariables.DLLicenceOK = True Then ' DL Licence Key is OK
            Main.DeltaToolStripMenuItem.Visible = True ' Make DL option visible
            If GlobalVariables.DLImportDisabled = True Then ' IF DL import is disabled
                Main.ImportDLToolStripMenuItem.Enabled = False ' Disable the import menu option for DL
            End If
        Else
            Main.DeltaToolStripMenuItem.Visible = False ' Make DL option invisible
        End If
    End Sub

End Class
