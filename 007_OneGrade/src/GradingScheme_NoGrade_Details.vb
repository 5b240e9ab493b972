Imports System.Data.SqlClient
''' <summary>
''' Edit window for one GradingScheme_NoGrade row. Whether it inserts or edits is read from
''' GradingScheme_NoGrade.FormMode when the form loads.
''' </summary>
Public Class GradingScheme_NoGrade_Details

    Private m_ExtendedDataGridSelectedValue As Integer = 0
    Private SelectedRowIndex As Integer
    Private ID As Integer

    Private strGrade As String = ""
    ''' <summary>
    ''' These fields hold the values as last loaded. HasDataChanged compares the form against them.
    ''' "= Nothing" leaves 0 or False, so in insert mode the baseline is an empty form.
    ''' </summary>
    Private decPoints As Decimal = Nothing
    Private intGradeNo As Integer = Nothing
    Private strDescription As String = ""
    Private blnObsolete As Boolean = Nothing
    Private intID As Integer = Nothing

    Private DataAction As Integer
    Private m_DataSaved As Boolean = False

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub GradingScheme_NoGrade_Details_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' Shown first so the Focus calls below can take effect, because a control that is not
            ' yet visible cannot receive focus.
            Me.Show()
            If GradingScheme_NoGrade.FormMode = popFormMode.InsertMode Then
                DataAction = popFormMode.InsertMode
                btnBack.Visible = False
                btnNext.Visible = False
                txtDescription.Focus()
            Else
                DataAction = popFormMode.ViewMode
                btnAddAnother.Visible = False

                ' The record to edit is whichever row is selected in the parent grid when the form
                ' opens.
                SelectedRowIndex = GradingScheme_NoGrade.ExtendedDataGridView1.SelectedRowIndex
                ID = GradingScheme_NoGrade.ExtendedDataGridView1.SelectedRecordID

                LoadData(ID)
                'set the default
                btnCancel.Focus()
            End If
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try

    End Sub

    Private Function HasDataChanged() As Boolean
        'v1.16 Function checks if the data is the same as when the form was opened - does not go to database.
        'returns TRUE is something has changed and FALSE if no data is changed.

        Dim blnDataChanged As Boolean = False

        If strGrade <> txtGrade.Text.ToString Then
            blnDataChanged = True
        End If

        ' An empty box counts as 0, so clearing a field whose stored value is 0 is not a change.
        ' The text is compared numerically, so "2.50" against a stored 2.5 is also not a change.
        If Len(txtPoints.Text) > 0 AndAlso Not IsNumeric(txtPoints.Text) Then
            blnDataChanged = True
        ElseIf decPoints <> IIf(Len(txtPoints.Text) = 0, 0, txtPoints.Text) Then
            blnDataChanged = True
        End If

        If Len(txtGradeNo.Text) > 0 AndAlso Not IsNumeric(txtGradeNo.Text) Then
            blnDataChanged = True
        ElseIf intGradeNo <> IIf(Len(txtGradeNo.Text) = 0, 0, txtGradeNo.Text) Then
            blnDataChanged = True
        End If

        If strDescription <> txtDescription.Text.ToString Then
            blnDataChanged = True
        End If

        If blnObsolete <> chkObsolete.Checked Then
            blnDataChanged = True
        End If

        Return blnDataChanged

    End Function

    ''' <summary>
    ''' Checks run in order and each failure overwrites the message, so only the last failing check
    ''' is reported. Example: an empty Points box fails both checks and reports "The Points must be
    ''' numeric."
    ''' </summary>
    Private Function ValidateData() As String
        Dim error_message As String = ""

        If String.IsNullOrWhiteSpace(txtDescription.Text.ToString()) Then
            error_message = "A Description must be entered."
        End If

        ' The 100 and 20 character limits here are the only length checks made before Description
        ' and Grade are written to the database.
        If Len(txtDescription.Text.ToString) > 100 Then
            error_message = "The Description is longer than 100 characters."
        End If

        If String.IsNullOrWhiteSpace(txtGrade.Text.ToString()) Then
            error_message = "A Grade must be entered."
        End If

        If Len(txtGrade.Text.ToString) > 20 Then
            error_message = "The Grade is longer than 20 characters."
        End If

        If String.IsNullOrWhiteSpace(txtPoints.Text.ToString()) Then
            error_message = "Points must be entered."
        End If

        If Not IsNumeric(txtPoints.Text) Then
            error_message = "The Points must be numeric."
        End If

        If String.IsNullOrWhiteSpace(txtGradeNo.Text.ToString()) Then
            error_message = "GradeNo must be entered." & vbCrLf & "The lowest Grade must have the highest GradeNo"
        End If

        Dim s As String = txtGradeNo.Text
        Dim result As Integer = 1
        ' TryParse also fails on empty text and on values such as "3.0". Because this check runs
        ' after the empty check, an empty GradeNo reports "The GradeNo must be an integer."
        If Integer.TryParse(s, result) = False Then
            error_message = "The GradeNo must be an integer."
        End If

        If chkObsolete.Checked = False And chkObsolete.Checked = True Then
            error_message = "The Obsolete Checkbox must be ticked or unticked."
        End If
        Return error_message

    End Function

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Try
            Me.Close()
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    Private Sub Details_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        'v1.16 ask the user to confirm that they wish to cancel and close the form.

        Try
            ' Every path that lets the form close re-enables the parent and returns it to
            ' ViewMode. Setting e.Cancel keeps this form open and leaves the parent disabled.
            If m_DataSaved = False Then
                ' The user is asked to confirm only when unsaved edits differ from the loaded
                ' values.
                If HasDataChanged() Then
                    If (MsgBox("Are you sure you wish to close?", MsgBoxStyle.Question + MsgBoxStyle.YesNo) = MsgBoxResult.Yes) Then
                        GradingScheme_NoGrade.Enabled = True
                        GradingScheme_NoGrade.FormMode = popFormMode.ViewMode
                    Else
                        e.Cancel = True
                    End If
                Else
                    GradingScheme_NoGrade.Enabled = True
                    GradingScheme_NoGrade.FormMode = popFormMode.ViewMode
                End If
            Else
                GradingScheme_NoGrade.Enabled = True
                GradingScheme_NoGrade.FormMode = popFormMode.ViewMode
            End If
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    Private Sub GradingScheme_NoGrade_Details_Move(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Move
        Try
            'v1.16 This code is needed to prevent users moving the form off the left hand side or the top of the main screen.
            If Screen.FromControl(Main.TabControl1).Primary = True Then
                ' This runs only when the screen showing Main.TabControl1 is the primary screen.
                ' The form is kept at least 30 pixels from the left and 45 from the top.
                Dim X = Me.Location.X
                Dim Y = Me.Location.Y
                If X < 30 Then X = 30
                If Y < 45 Then Y = 45
                Me.Location = New Point(X, Y)
            End If
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    Private Sub btnBack_Click(sender As Object, e As EventArgs) Handles btnBack.Click
        'v1.11e move to previous record if the current record is not being edited.
        Try
            ' The row position is captured before the save, because DataAction_Update refreshes
            ' the grid and reselects the record, which can move it.
            Dim intRowIndex As Integer = GradingScheme_NoGrade.ExtendedDataGridView1.GetRowIndex(ID)
            Dim intResult As Integer = DataAction_Update()

            ' The method exits before LoadData so the invalid edits stay on screen for correction.
            If intResult = DataActionResult.ValidationFailed Then
                'data validation failed so return to the form to edit the data
                Exit Sub
            ElseIf intResult = DataActionResult.Successful Then
                TimerDisplay.Interval = 4000
                lblSaveInfo.Text = "The record was saved successfully"
                lblSaveInfo.Visible = True
                TimerDisplay.Enabled = True
                'data was saved successfully so refresh the row and highlight it in the grid
                GradingScheme_NoGrade.ExtendedDataGridView1.RefreshRow(intRowIndex)
                'if backbutton is clicked we want to show the previous row selected
                If GradingScheme_NoGrade.ExtendedDataGridView1.GetRowIndex(ID) < intRowIndex Then
                    GradingScheme_NoGrade.ExtendedDataGridView1.MoveBackRecord(False)
                Else
                    GradingScheme_NoGrade.ExtendedDataGridView1.MoveBackRecord(True)
                End If
                SelectedRowIndex = GradingScheme_NoGrade.ExtendedDataGridView1.SelectedRowIndex
            ElseIf intResult = DataActionResult.NoChanges Then
                'no data changed so move on to the previous row
                GradingScheme_NoGrade.ExtendedDataGridView1.MoveBackRecord(True)
            End If

            ' The form reloads from the grid's new selection. This also resets the HasDataChanged
            ' baseline to the record now shown.
            ID = GradingScheme_NoGrade.ExtendedDataGridView1.SelectedRecordID
            LoadData(ID)

        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    Private Sub btnNext_Click(sender As Object, e As EventArgs) Handles btnNext.Click
        'v1.11e move to next record if the current record is not being edited.
        Try
            ' The row position is captured before the save, because DataAction_Update refreshes
            ' the grid and reselects the record, which can move it.
            Dim intRowIndex As Integer = GradingScheme_NoGrade.ExtendedDataGridView1.GetRowIndex(ID)
            Dim intResult As Integer = DataAction_Update()

            If intResult = DataActionResult.ValidationFailed Then
                'data validation failed so return to the form to edit the data
                Exit Sub
            ElseIf intResult = DataActionResult.Successful Then
                TimerDisplay.Interval = 4000
                lblSaveInfo.Text = "The record was saved successfully"
                lblSaveInfo.Visible = True
                TimerDisplay.Enabled = True
                'data was saved successfully so refresh the row and highlight it in the grid
                GradingScheme_NoGrade.ExtendedDataGridView1.RefreshRow(intRowIndex)
                'if next button is clicked we want to show the next row selected
                If GradingScheme_NoGrade.ExtendedDataGridView1.GetRowIndex(ID) > intRowIndex Then
                    GradingScheme_NoGrade.ExtendedDataGridView1.MoveNextRecord(False)
                Else
                    GradingScheme_NoGrade.ExtendedDataGridView1.MoveNextRecord(True)
                End If
                SelectedRowIndex = GradingScheme_NoGrade.ExtendedDataGridView1.SelectedRowIndex
            ElseIf intResult = DataActionResult.NoChanges Then
                'no data changed so move on to the next row
                GradingScheme_NoGrade.ExtendedDataGridView1.MoveNextRecord(True)
            End If

            ID = GradingScheme_NoGrade.ExtendedDataGridView1.SelectedRecordID
            LoadData(ID)

        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the new record's ID. Callers treat an ID greater than 0 as a successful insert.
    ''' </summary>
    Private Function InsertData() As Integer

        Dim DBconnection As DBConnectionString
        Dim strConnString As String

        DBconnection = New DBConnectionString()
        strConnString = DBconnection.DatabaseConnectionString

        If DBconnection.ConnectionOK Then

            Try
                Using conn As New SqlConnection(strConnString)
                    Using cmd As New SqlCommand("INSERT GradingScheme_NoGrade (Description, Grade, Points, GradeNo, Obsolete) VALUES (@description, @Grade, @Points, @GradeNo, @Obsolete); SELECT SCOPE_IDENTITY()", conn)

                        cmd.Parameters.Add("@Grade", SqlDbType.VarChar)
                        cmd.Parameters("@Grade").Value = txtGrade.Text.ToString

                        cmd.Parameters.Add("@Points", SqlDbType.Decimal)
                        ' The text is passed as is and converted to the parameter types when the
                        ' command runs. ValidateData has already checked it is numeric and an
                        ' integer.
                        cmd.Parameters("@Points").Value = txtPoints.Text

                        cmd.Parameters.Add("@GradeNo", SqlDbType.Int)
                        cmd.Parameters("@GradeNo").Value = txtGradeNo.Text

                        cmd.Parameters.Add("@Description", SqlDbType.VarChar)
                        cmd.Parameters("@Description").Value = txtDescription.Text

                        cmd.Parameters.Add("@Obsolete", SqlDbType.Bit)
                        cmd.Parameters("@Obsolete").Value = chkObsolete.Checked

                        cmd.CommandType = CommandType.Text
                        conn.Open()
                        'get the ID of the newly inserted record
                        ID = cmd.ExecuteScalar()
                        conn.Close()
                    End Using
                End Using

            Catch ex As Exception
                ErrMsgbox.Show("There was a problem saving the data to the database." & vbNewLine & ex.Message, ex.StackTrace)
                ' A failed insert returns 0 so callers do not select a record or report success.
                ID = 0
            Finally

            End Try

        End If

        Return ID

    End Function

    Private Sub UpdateData(ByVal ID As Integer)

        Dim DBconnection As DBConnectionString
        Dim strConnString As String
        DBconnection = New DBConnectionString()
        strConnString = DBconnection.DatabaseConnectionString

        If DBconnection.ConnectionOK Then
            Try
                Using conn As New SqlConnection(strConnString)
                    Using cmd As New SqlCommand("UPDATE GradingScheme_NoGrade SET Description = @Description, Grade = @Grade, Points = @Points, GradeNo = @GradeNo, Obsolete = @Obsolete WHERE ID = @ID", conn)

                        cmd.Parameters.Add("@ID", SqlDbType.Int)
                        cmd.Parameters("@ID").Value = ID

                        cmd.Parameters.Add("@Grade", SqlDbType.VarChar)
                        cmd.Parameters("@Grade").Value = txtGrade.Text.ToString

                        cmd.Parameters.Add("@Points", SqlDbType.Decimal)
                        cmd.Parameters("@Points").Value = txtPoints.Text

                        cmd.Parameters.Add("@GradeNo", SqlDbType.Int)
                        cmd.Parameters("@GradeNo").Value = txtGradeNo.Text

                        cmd.Parameters.Add("@Description", SqlDbType.VarChar)
                        cmd.Parameters("@Description").Value = txtDescription.Text

                        cmd.Parameters.Add("@Obsolete", SqlDbType.Bit)
                        cmd.Parameters("@Obsolete").Value = chkObsolete.Checked

                        cmd.CommandType = CommandType.Text
                        conn.Open()
                        cmd.ExecuteNonQuery()
                        conn.Close()
                    End Using
                End Using

            Catch ex As Exception
                ErrMsgbox.Show("There was a problem saving the data to the database." & vbNewLine & ex.Message, ex.StackTrace)
                Throw
            Finally

            End Try
        End If
    End Sub

    Private Sub LoadData(ByVal ID As Integer)

        Dim DBconnection As DBConnectionString
        Dim strConnString As String

        DBconnection = New DBConnectionString()
        strConnString = DBconnection.DatabaseConnectionString

        If DBconnection.ConnectionOK Then
            Try
                Using conn As New SqlConnection(strConnString)
                    Using cmd As New SqlCommand("SELECT * FROM GradingScheme_NoGrade WHERE ID = @ID", conn)

                        cmd.Parameters.Add("@ID", SqlDbType.Int)
                        cmd.Parameters("@ID").Value = ID

                        cmd.CommandType = CommandType.Text
                        conn.Open()

                        Dim dr As SqlDataReader = cmd.ExecuteReader()
                        ' ID is the lookup key, so at most one row is expected. If several rows
                        ' are read, the last one's values remain.
                        While dr.Read()
                            strDescription = dr("Description").ToString
                            strGrade = dr("Grade").ToString
                            decPoints = dr("Points")
                            intGradeNo = dr("GradeNo")
                            blnObsolete = dr("Obsolete")
                            intID = dr("ID")
                        End While
                        conn.Close()
                    End Using
                End Using

            Catch ex As Exception
                ErrMsgbox.Show("The record could not be read from the database." & vbNewLine & ex.Message, ex.StackTrace)
            Finally

            End Try
        End If

        ' The boxes are filled only after a row has been read, because intID starts at 0.
        If intID > 0 Then
            txtGrade.Text = IIf(String.IsNullOrWhiteSpace(strGrade), "", strGrade)
            txtPoints.Text = decPoints
            txtGradeNo.Text = intGradeNo
            txtDescription.Text = strDescription
            chkObsolete.Checked = blnObsolete
        End If

    End Sub

    Private Sub btnSaveandClose_Click(sender As Object, e As EventArgs) Handles btnSaveandClose.Click
        'v1.15 Fixed bug that was popping up an annoying message.
        Try
            If SaveData() = True Then
                'save was successful so refresh the grid
                GradingScheme_NoGrade.Enabled = True
                GradingScheme_NoGrade.FormMode = popFormMode.ViewMode
                ' In insert mode the boxes are cleared so they match the empty baseline. Either
                ' this or m_DataSaved is enough to stop Closing from asking for confirmation.
                If DataAction = popFormMode.InsertMode Then
                    txtDescription.Text = ""
                    txtGrade.Text = ""
                    txtPoints.Text = ""
                    txtGradeNo.Text = ""
                    chkObsolete.Checked = False
                End If
                ' This must be set before Me.Close, because the Closing handler checks it to skip
                ' the confirmation prompt.
                m_DataSaved = True
                Me.Close()
            Else
                m_DataSaved = False
            End If

        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try

    End Sub

    Private Sub btnAddAnother_Click(sender As Object, e As EventArgs) Handles btnAddAnother.Click
        'v1.11e add functionality to add another record to the grid.
        Try
            ' After a successful insert the boxes are cleared for the next record, but the
            ' Obsolete box keeps its state. The form stays in insert mode.
            If ValidateData() = "" Then
                'save the record
                ID = InsertData()
                If ID > 0 Then
                    'refresh the ExtendedDataGridView
                    'reset the form to allow another record to be added.
                    GradingScheme_NoGrade.ExtendedDataGridView1.RefreshGrid()
                    GradingScheme_NoGrade.ExtendedDataGridView1.SelectRecord(ID)
                    txtDescription.Text = ""
                    txtGrade.Text = ""
                    txtPoints.Text = ""
                    txtGradeNo.Text = ""
                    TimerDisplay.Interval = 4000
                    lblSaveInfo.Text = "The record was saved successfully"
                    lblSaveInfo.Visible = True
                    TimerDisplay.Enabled = True
                End If
            Else
                'inform the user that the data is invalid.
                MsgBox(ValidateData())
            End If

        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try

    End Sub

    ''' <summary>
    ''' Returns True when the form may close. In ViewMode, NoChanges also counts as success, so Save
    ''' &amp; Close closes without writing.
    ''' </summary>
    Private Function SaveData() As Boolean

        Dim boolResult As Boolean = False
        'save data based on the DataAction value
        Select Case DataAction
            Case popFormMode.InsertMode
                'insert new record and return the ID
                If ValidateData() = "" Then
                    'save the record
                    ID = InsertData()
                    If ID > 0 Then
                        'refresh the form and moves to new record on the grid
                        GradingScheme_NoGrade.ExtendedDataGridView1.RefreshGrid()
                        GradingScheme_NoGrade.ExtendedDataGridView1.SelectRecord(ID)
                        boolResult = True
                        'v1.11e add functionality to display a label with a message
                        MainFormTimerDisplay.Interval = 4000
                        GradingScheme_NoGrade.lblSaveInfo.Text = "The record was saved successfully"
                        GradingScheme_NoGrade.lblSaveInfo.Visible = True
                        MainFormTimerDisplay.Enabled = True
                    End If
                Else
                    'inform the user that the data is invalid.
                    MsgBox(ValidateData())
                End If

            Case popFormMode.ViewMode
                'update the existing record with ID
                Dim intResult As Integer = DataAction_Update()
                If intResult = DataActionResult.Successful Or intResult = DataActionResult.NoChanges Then
                    boolResult = True
                    If intResult = DataActionResult.Successful Then
                        'v1.11e add functionality to display a label with a message
                        MainFormTimerDisplay.Interval = 4000
                        GradingScheme_NoGrade.lblSaveInfo.Text = "The record was saved successfully"
                        GradingScheme_NoGrade.lblSaveInfo.Visible = True
                        MainFormTimerDisplay.Enabled = True
                    End If
                Else
                    boolResult = False
                End If

        End Select

        'disable back, next and addanother buttons if the last record is deleted as there will no longer be any records to navigate to.
        If GradingScheme_NoGrade.ExtendedDataGridView1.RowCount = 0 Then
            btnBack.Enabled = False
            btnNext.Enabled = False
            btnAddAnother.Enabled = False
            btnSaveandClose.Enabled = False
        End If

        Return boolResult

    End Function

    ''' <summary>
    ''' Saves only when the data validates and differs from the loaded values. It returns a
    ''' DataActionResult value: Successful, ValidationFailed or NoChanges.
    ''' </summary>
    Private Function DataAction_Update() As Integer
        'v1.11f Added this function to update the record if data changes without the user clicking the save button.
        'Returns Successful if the record is saved, ValidationFailed if data validation failed or NoChanges if no data changes detected.
        Dim intResult As Integer = DataActionResult.NoChanges
        If ValidateData() = "" Then
            If HasDataChanged() Then
                'save the record
                UpdateData(ID)
                'refresh the form and highlights the record in the grid
                GradingScheme_NoGrade.ExtendedDataGridView1.RefreshGrid()
                GradingScheme_NoGrade.ExtendedDataGridView1.SelectRecord(ID)
                intResult = DataActionResult.Successful
                'disable back, next and addanother buttons if the last record is deleted as there will no longer be any records to navigate to.
                If GradingScheme_NoGrade.ExtendedDataGridView1.RowCount = 0 Then
                    btnBack.Enabled = False
                    btnNext.Enabled = False
                    btnAddAnother.Enabled = False
                    btnSaveandClose.Enabled = False
                End If
            End If
        Else
            'inform the user that the data is invalid.
            MsgBox(ValidateData())
            intResult = DataActionResult.ValidationFailed
        End If
        Return intResult
    End Function

    Friend WithEvents TimerDisplay As Timer = New System.Windows.Forms.Timer

    Private Sub TimerDisplay_Tick(sender As Object, e As EventArgs) Handles TimerDisplay.Tick
        'hide the lblSaveInfo
        TimerDisplay.Enabled = False
        lblSaveInfo.Visible = False
    End Sub

    Friend WithEvents MainFormTimerDisplay As Timer = New System.Windows.Forms.Timer

    Private Sub MainFormTimerDisplay_Tick(sender As Object, e As EventArgs) Handles MainFormTimerDisplay.Tick
        'hide the lblSaveInfo
        MainFormTimerDisplay.Enabled = False
        GradingScheme_NoGrade.lblSaveInfo.Visible = False
    End Sub
    Private Enum popFormMode
        InsertMode = 1
        ViewMode = 2
    End Enum
    Private Enum DataActionResult
        ValidationFailed = 1
        Successful = 3
        NoChanges = 4
    End Enum
End Class
