Public Class CAQualType_Details

    ''' <summary>
    ''' Row index and record ID of the grid selection on CAQualType. Back and Next reset both after
    ''' moving, so LoadData always matches the selected grid row.
    ''' </summary>
    Private SelectedRowIndex As Integer
    Private ID As Integer
    ''' <summary>
    ''' Last value read from the database. HasDataChanged compares the text box with it, so only
    ''' LoadData should assign it.
    ''' </summary>
    Private intGradeBoundaryInflation As Integer = 0
    Private intID As Integer = 0
    Private m_DataSaved As Boolean = False

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Private Sub Details_Load(sender As Object, e As EventArgs) Handles Me.Load

        Try
            ' Reads the selection from the parent form's default instance, so CAQualType must have
            ' a row selected before this dialog loads.
            SelectedRowIndex = CAQualType.ExtendedDataGridView1.SelectedRowIndex
            ID = CAQualType.ExtendedDataGridView1.SelectedRecordID

            'Load the details entry form and display the appropriate data
            LoadData(ID)

            Me.Show()
            txtGradeBoundaryInflation.Focus()

        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try

    End Sub

    ''' <summary>
    ''' Query results are written to the form fields only when intID is positive.
    ''' </summary>
    Private Sub LoadData(ByVal ID As Integer)

        'Clear the values of the previous record before reading this one
        intGradeBoundaryInflation = 0
        intID = 0

        'Database and SQL
        Dim myDBConnection As New DBConnectionString
        Dim myConnectionString As String = myDBConnection.DatabaseConnectionString
        Dim mySQL As String

        If myDBConnection.ConnectionOK Then

            Try
                'DataObject to access the SQL server
                Using connection As New SqlClient.SqlConnection(myConnectionString)

                    'SQL statement
                    mySQL = "SELECT * FROM CA_QualType WHERE ID = @ID"

                    'DataObject to access the Database using SQL queries
                    Using command As New SqlClient.SqlCommand(mySQL, connection)

                        'Add the parameters for the SelectCommand.
                        command.Parameters.Add("@ID", SqlDbType.Int) ' Add the input parameter and set its properties.
                        command.Parameters("@ID").Value = ID         ' Add the parameter value.
                        command.CommandType = CommandType.Text

                        'Open the connection to the database
                        connection.Open()

                        'Used to retrieve the results of a query
                        Dim reader As SqlClient.SqlDataReader

                        'Execute the select command
                        reader = command.ExecuteReader()

                        'Read the data returned into the relevant object variables
                        Do While reader.Read()
                            ' With Option Strict Off these cast implicitly. A NULL column throws,
                            ' and the Catch below reports it. If several rows match, the last one
                            ' read wins.
                            intGradeBoundaryInflation = reader("GradeBoundaryInflation")
                            intID = reader("ID")
                        Loop

                        'Close the database connection
                        connection.Close()

                    End Using
                End Using
            Catch ex As Exception
                ErrMsgbox.Show("The record could not be read from the database." + vbCrLf + ex.Message, ex.StackTrace)
            Finally
            End Try

        End If


        If intID > 0 Then
            txtGradeBoundaryInflation.Text = intGradeBoundaryInflation
            ' Read again because Back and Next may have moved the grid selection. The display text
            ' comes from the grid row rather than the query.
            SelectedRowIndex = CAQualType.ExtendedDataGridView1.SelectedRowIndex
            Dim strText As String = CAQualType.ExtendedDataGridView1.SelectedCellValue(SelectedRowIndex, "QualTypeCode") & " - " & CAQualType.ExtendedDataGridView1.SelectedCellValue(SelectedRowIndex, "QualTypeDescription")
            txtCA_QualType.Text = strText
        Else
            txtGradeBoundaryInflation.Text = ""
        End If

    End Sub

    ''' <summary>
    ''' Returns an empty string when the text is valid. DataAction_Update treats any other value as
    ''' the message to show.
    ''' </summary>
    Private Function ValidateData() As String

        Dim strMsg As String = ""

        If String.IsNullOrWhiteSpace(txtGradeBoundaryInflation.Text) Then
            strMsg = "You must enter a numeric value (a whole number) for Grade Boundary Inflation."
            Return strMsg
        ElseIf Not IsNumeric(txtGradeBoundaryInflation.Text) Then
            strMsg = "You must enter a numeric value (a whole number) for Grade Boundary Inflation."
            Return strMsg
        ElseIf txtGradeBoundaryInflation.Text <> Int(txtGradeBoundaryInflation.Text) Then
            strMsg = "You must enter a whole number for Grade Boundary Inflation (decimals are not allowed)."
            Return strMsg
        End If

        'No problems were identified
        Return strMsg

    End Function

    ''' <summary>
    ''' Invalid text also counts as a change, so closing with "abc" in the box still asks for
    ''' confirmation.
    ''' </summary>
    Private Function HasDataChanged() As Boolean

        HasDataChanged = False

        If String.IsNullOrWhiteSpace(txtGradeBoundaryInflation.Text) Then
            Return True
        ElseIf Not IsNumeric(txtGradeBoundaryInflation.Text) Then
            Return True
        ElseIf txtGradeBoundaryInflation.Text <> Int(txtGradeBoundaryInflation.Text) Then
            Return True
        ElseIf intGradeBoundaryInflation <> CDbl(txtGradeBoundaryInflation.Text) Then
            Return True
        End If

        'No changes have been made
        Return False

    End Function

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click

        Try
            Me.Close()
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try

    End Sub

    ''' <summary>
    ''' Every path that lets the form close re-enables CAQualType. Answering No cancels the close
    ''' and leaves the parent disabled.
    ''' </summary>
    Private Sub Details_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing

        Try
            'Make sure the user wishes to lose the changes (if any)
            If Not m_DataSaved Then
                If HasDataChanged() Then
                    If MsgBox("Are you sure you wish to close?", _
                              MsgBoxStyle.Question + MsgBoxStyle.YesNo) = _
                              MsgBoxResult.Yes Then
                        'Code to close form (default)
                        CAQualType.Enabled = True
                    Else
                        'Cancel the event so that the form remains open
                        e.Cancel = True
                    End If
                Else
                    CAQualType.Enabled = True
                End If
            Else
                CAQualType.Enabled = True
            End If
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try

    End Sub

    Private Sub CAQualType_Details_Move(sender As Object, e As EventArgs) Handles Me.Move

        Try
            'Stop dialog boxes being moved off the primary monitor
            If Screen.FromControl(Main.TabControl1).Primary = True Then
                Dim X As Integer = Me.Location.X
                Dim Y As Integer = Me.Location.Y
                If X < 30 Then
                    X = 30
                End If
                If Y < 45 Then
                    Y = 45
                End If
                ' Assigning Location raises Move again, but the coordinates are already clamped,
                ' so nothing changes the second time.
                Me.Location = New System.Drawing.Point(X, Y)
            End If
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try

    End Sub

    Private Sub btnBack_Click(sender As Object, e As EventArgs) Handles btnBack.Click

        Try
            'Record the current record ordinal within the CAQualType entity
            '(It might be currently displayed in the grid to allow the user to select one, So may not be the same as the record ID)
            Dim intOrdinalID As Integer = CAQualType.ExtendedDataGridView1.GetRowIndex(ID)

            'Perform the data save operation
            Dim intResult As Integer = DataAction_Update()

            'Do nothing if the changes could not be saved
            If intResult <> Enums.DataAction_Update.NoUpdate_NoContinue Then
                ' Result 4 means nothing changed, so the grid just moves. Result 3 also shows the
                ' saved message on this dialog, which stays open.
                Select Case intResult
                    Case Enums.DataAction_Update.NoUpdate_Continue
                        'Move to the previous record in the grid
                        CAQualType.ExtendedDataGridView1.MoveBackRecord(True)
                    Case Enums.DataAction_Update.Update_Continue
                        'ID of THIS record may have changed if the qualification type is changed,
                        'so make sure that the record is displayed in the grid and on screen
                        TimerDisplay.Interval = 4000
                        lblSaveInfo.Text = "The record was saved successfully"
                        lblSaveInfo.Visible = True
                        TimerDisplay.Enabled = True
                        CAQualType.ExtendedDataGridView1.RefreshRow(intOrdinalID)
                        ' If the saved record now sits before its old position, MoveBackRecord is
                        ' called with False. Otherwise it is called with True.
                        If CAQualType.ExtendedDataGridView1.GetRowIndex(ID) < intOrdinalID Then
                            CAQualType.ExtendedDataGridView1.MoveBackRecord(False)
                        Else
                            CAQualType.ExtendedDataGridView1.MoveBackRecord(True)
                        End If

                        SelectedRowIndex = CAQualType.ExtendedDataGridView1.SelectedRowIndex
                End Select

                ID = CAQualType.ExtendedDataGridView1.SelectedRecordID
                'Load the details entry form and display the appropriate data
                LoadData(ID)
            End If
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try

    End Sub

    Private Sub btnNext_Click(sender As Object, e As EventArgs) Handles btnNext.Click

        Try
            'Record the current record ordinal within the CAQualType entity
            '(It might be currently displayed in the grid, so may not be the same as the record ID)
            Dim intOrdinalID As Integer = CAQualType.ExtendedDataGridView1.GetRowIndex(ID)

            'Perform the data save operation
            Dim intResult As Integer = DataAction_Update()

            'Do nothing if the changes could not be saved
            If intResult <> Enums.DataAction_Update.NoUpdate_NoContinue Then
                Select Case intResult
                    Case Enums.DataAction_Update.NoUpdate_Continue
                        'Move to the next record in the grid
                        CAQualType.ExtendedDataGridView1.MoveNextRecord(True)
                    Case Enums.DataAction_Update.Update_Continue
                        'ID of THIS record may have changed if the qualification type is changed,
                        'so make sure that the record is displayed in the grid and on screen
                        TimerDisplay.Interval = 4000
                        lblSaveInfo.Text = "The record was saved successfully"
                        lblSaveInfo.Visible = True
                        TimerDisplay.Enabled = True
                        CAQualType.ExtendedDataGridView1.RefreshRow(intOrdinalID)
                        ' Mirror of Back: MoveNextRecord gets False when the saved record moved
                        ' further down the grid.
                        If CAQualType.ExtendedDataGridView1.GetRowIndex(ID) > intOrdinalID Then
                            CAQualType.ExtendedDataGridView1.MoveNextRecord(False)
                        Else
                            CAQualType.ExtendedDataGridView1.MoveNextRecord(True)
                        End If

                        SelectedRowIndex = CAQualType.ExtendedDataGridView1.SelectedRowIndex
                End Select

                ID = CAQualType.ExtendedDataGridView1.SelectedRecordID
                'Load the details entry form and display the appropriate data
                LoadData(ID)
            End If
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try

    End Sub

    ''' <summary>
    ''' The caller must validate the text first, because the conversion of the text box value to
    ''' Integer happens outside the Try.
    ''' </summary>
    Private Function UpdateData(ByVal ID As Integer) As Boolean

        'Return False if a problem was encountered
        UpdateData = True

        'Temporary variables - these are only used to check the validity of the data
        'No object variables can be used until the data has been checked (and is known to exist)
        Dim intGradeBoundaryInflation As Integer

        'Get the data from the form
        intGradeBoundaryInflation = txtGradeBoundaryInflation.Text

        'Database and SQL
        Dim myDBConnection As New DBConnectionString
        Dim myConnectionString As String = myDBConnection.DatabaseConnectionString
        Dim mySQL As String

        If myDBConnection.ConnectionOK Then

            Try
                'DataObject to access the SQL server
                Using connection As New SqlClient.SqlConnection(myConnectionString)

                    'SQL statement
                    mySQL = "UPDATE CA_QualType " & _
                             "SET GradeBoundaryInflation = @Value " & _
                             "WHERE ID = @ID"

                    'DataObject to access the Database using SQL queries
                    Using command As New SqlClient.SqlCommand(mySQL, connection)

                        'Add the parameters for the UpdateCommand.
                        command.Parameters.Add("@ID", SqlDbType.Int) ' Add the input parameter and set its properties.
                        command.Parameters("@ID").Value = ID         ' Add the parameter value.
                        command.Parameters.Add("@Value", SqlDbType.Int) ' Add the input parameter and set its properties.
                        command.Parameters("@Value").Value = intGradeBoundaryInflation         ' Add the parameter value.
                        command.CommandType = CommandType.Text

                        'Open the connection to the database
                        connection.Open()

                        'Execute the update command
                        command.ExecuteNonQuery()

                        'Close the database connection
                        connection.Close()

                    End Using
                End Using

            Catch ex As Exception
                'Failed in known way so make sure the user knows and then exit
                'this function with a return value of False (meaning failure to update data)
                ErrMsgbox.Show("There was a problem saving the data to the database." & vbCrLf & ex.Message, ex.StackTrace)
                ' False is returned when the database call throws or the connection check fails.
                UpdateData = False
                Exit Function
            Finally
            End Try

        Else
            UpdateData = False
        End If

    End Function

    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click

        Try
            'Save the changed data to the database (if any)
            If SaveData() Then
                CAQualType.Enabled = True
                m_DataSaved = True
                Me.Close()
            Else
                ' Keeps the close prompt active after a failed validation.
                m_DataSaved = False
            End If

        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try

    End Sub

    Private Function SaveData() As Boolean

        'Return False if a problem was encountered
        SaveData = False

        Dim intResult As Integer = DataAction_Update()

        ' Both "updated" and "no changes" count as success, so Save & Close also closes an
        ' unchanged record. Result 1 keeps the form open.
        If intResult = Enums.DataAction_Update.Update_Continue Or intResult = Enums.DataAction_Update.NoUpdate_Continue Then
            SaveData = True

            'Show the save message on the main grid form
            If intResult = Enums.DataAction_Update.Update_Continue Then
                ' The message goes on the parent's label because this dialog closes straight
                ' after. The parent's timer hides it after 4000 ms.
                MainFormTimerDisplay.Interval = 4000
                CAQualType.lblSaveInfo.Text = "The record was saved successfully"
                CAQualType.lblSaveInfo.Visible = True
                MainFormTimerDisplay.Enabled = True
            End If

            'Turn off the next and save buttons if the user deleted the last record in the grid
            If CAQualType.ExtendedDataGridView1.RowCount = 0 Then
                btnBack.Enabled = False
                btnNext.Enabled = False
                btnSave.Enabled = False
            End If

        Else
            SaveData = False
        End If

    End Function

    ''' <summary>
    ''' Returns 1 when the text is invalid, 3 after an update and 4 when nothing changed. Code 2 is
    ''' never returned here.
    ''' </summary>
    Private Function DataAction_Update() As Integer

        '1 = unable to save the changes
        '2 = unable to create a new record
        '3 = record updated successfully
        '4 = no changes detected (data not saved)
        DataAction_Update = Enums.DataAction_Update.NoUpdate_Continue

        'Make sure that the data is valid
        If ValidateData() = "" Then

            'Update the record in the database (if necessary)
            If HasDataChanged() Then
                If Not UpdateData(ID) Then
                    Return Enums.DataAction_Update.NoUpdate_NoContinue
                End If
                ' The grid is reselected by record ID after refreshing so SelectedRecordID still
                ' points at this record when Back or Next read it.
                CAQualType.ExtendedDataGridView1.RefreshGrid()
                CAQualType.ExtendedDataGridView1.SelectRecord(ID)

                'Return code
                DataAction_Update = Enums.DataAction_Update.Update_Continue

                'Turn off the next and save buttons if the user deleted the last record in the grid
                If CAQualType.ExtendedDataGridView1.RowCount = 0 Then
                    btnBack.Enabled = False
                    btnNext.Enabled = False
                    btnSave.Enabled = False
                End If

            End If

        Else
            ' ValidateData reads only the text box, so this second call returns the same message
            ' that failed the check.
            MsgBox(ValidateData())
            DataAction_Update = Enums.DataAction_Update.NoUpdate_NoContinue
        End If

    End Function

    'Cette procédure traite le message de minuterie
    Friend WithEvents TimerDisplay As New System.Windows.Forms.Timer
    ''' <summary>
    ''' Turning the timer off on the first tick makes it fire once per save message.
    ''' </summary>
    Private Sub TimerDisplay_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TimerDisplay.Tick
        'Stop allowing this event to run
        TimerDisplay.Enabled = False
        'Clear the text from the label and make it invisible
        lblSaveInfo.Visible = False
    End Sub

    'Cette procédure traite le message de minuterie de la fenetre principale
    Friend WithEvents MainFormTimerDisplay As New System.Windows.Forms.Timer
    Private Sub MainFormTimerDisplay_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles MainFormTimerDisplay.Tick
        'Stop allowing this event to run
        MainFormTimerDisplay.Enabled = False
        'Clear the text from the label and make it invisible
        CAQualType.lblSaveInfo.Visible = False
    End Sub

End Class
