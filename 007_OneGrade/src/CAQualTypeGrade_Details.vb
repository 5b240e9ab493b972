Imports System.Data.SqlClient
Imports System.ComponentModel

''' <summary>
''' This is the edit dialog for one CA_QualType_Grade record. Only AltGrade2 can be changed, and it
''' steps through the records selected in CAQualTypeGrade's grid.
''' </summary>
Public Class CAQualTypeGrade_Details

    Private SelectedRowIndex As Integer

    Private ID As Integer
    ''' <summary>
    ''' This is the AltGrade2 value as last loaded, and it is the baseline for HasDataChanged.
    ''' </summary>
    Private strAltGrade2 As String = ""
    Private intID As Integer = 0
    Private m_DataSaved As Boolean = False

    Private Sub Details_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            SelectedRowIndex = CAQualTypeGrade.ExtendedDataGridView1.SelectedRowIndex
            ID = CAQualTypeGrade.ExtendedDataGridView1.SelectedRecordID
            LoadData(ID)

            ' Focus only succeeds on a visible control, and the form is not yet shown during Load.
            Me.Show()
            txtAlternativeGrade2.Focus()

        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    Private Sub LoadData(ID As Integer)
        Dim DBstr As New DBConnectionString
        Dim strConnectionString As String = DBstr.DatabaseConnectionString

        Dim sqlDataReader As SqlDataReader

        If DBstr.ConnectionOK Then
            Try
                'Connect to the database
                Using sqlConnection As New SqlConnection(strConnectionString)
                    Using sqlCommand As New SqlCommand("SELECT * FROM CA_QualType_Grade WHERE ID = @ID", sqlConnection)

                        sqlCommand.Parameters.Add("@ID", SqlDbType.Int)
                        sqlCommand.Parameters("@ID").Value = ID

                        'Set the query type
                        sqlCommand.CommandType = CommandType.Text

                        'Open the connection
                        sqlConnection.Open()

                        'Load the data
                        sqlDataReader = sqlCommand.ExecuteReader
                        ' If several rows are returned, the values kept come from the last one.
                        Do While sqlDataReader.Read

                            ' A NULL AltGrade2 is DBNull, whose ToString is an empty string. It
                            ' therefore compares equal to an empty text box.
                            strAltGrade2 = sqlDataReader.Item("AltGrade2").ToString
                            intID = CInt(sqlDataReader.Item("ID"))

                        Loop

                        'Close the connection
                        sqlConnection.Close()
                    End Using
                End Using

            Catch ex As Exception
                ErrMsgbox.Show("The record could not be read from the database." & vbNewLine & ex.Message, ex.StackTrace)
            Finally

            End Try
        End If

        ' The text boxes are filled only after a row with a positive ID has been read.
        If intID > 0 Then
            txtAlternativeGrade2.Text = strAltGrade2

            ' The selection is read again because Back and Next move it before calling this.
            SelectedRowIndex = CAQualTypeGrade.ExtendedDataGridView1.SelectedRowIndex

            Dim strQualTypeCode As String = CAQualTypeGrade.ExtendedDataGridView1.SelectedCellValue(SelectedRowIndex, "QualTypeCode")
            Dim strQualTypeDescription As String = CAQualTypeGrade.ExtendedDataGridView1.SelectedCellValue(SelectedRowIndex, "QualTypeDescription")
            Dim strGrade As String = CAQualTypeGrade.ExtendedDataGridView1.SelectedCellValue(SelectedRowIndex, "Grade")
            ' The heading comes from the grid row, not from the database read. For example, code
            ' "AB", description "Maths" and grade "C" give "AB - Maths - C".
            txtQualificationCode_Grade.Text = strQualTypeCode & " - " & strQualTypeDescription & " - " & strGrade
        End If

    End Sub

    Private Function ValidateData() As String
        Dim strValid As String = ""

        ' Over 20 characters fails. For example, 21 characters is rejected and 20 is accepted. An
        ' empty value passes.
        If Len(txtAlternativeGrade2.Text) > 20 Then
            strValid = "The Grade cannot exceed 20 characters."
        End If

        Return strValid
    End Function

    Private Function HasDataChanged() As Boolean
        Dim blnDataChanged As Boolean = False

        'Check for changed values
        If strAltGrade2 <> txtAlternativeGrade2.Text Then
            blnDataChanged = True
        End If

        Return blnDataChanged
    End Function

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Try
            Me.Close()
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    Private Sub Details_Closing(sender As Object, e As CancelEventArgs) Handles MyBase.Closing
        Try
            'Close the Form and enable the main form 
            If Not m_DataSaved Then
                If HasDataChanged() Then
                    If MsgBox("Are you sure you wish to close?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question) = MsgBoxResult.Yes Then
                        CAQualTypeGrade.Enabled = True
                    Else
                        e.Cancel = True
                    End If
                Else
                    CAQualTypeGrade.Enabled = True
                End If
            Else
                CAQualTypeGrade.Enabled = True
            End If
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    Private Sub CAQualTypeGrade_Details_Move(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Move
        Try
            ' The clamp applies only when the screen holding Main.TabControl1 is the primary one.
            ' It keeps the form at least 30 pixels from the left and 45 from the top.
            If Screen.FromControl(Main.TabControl1).Primary Then
                'form is on primary screen
                Dim LocX As Integer = Me.Location.X
                Dim LocY As Integer = Me.Location.Y
                If LocX < 30 Then
                    LocX = 30
                End If
                If LocY < 45 Then
                    LocY = 45
                End If
                ' Setting Location raises Move again, but that pass finds both values already in
                ' range.
                Me.Location = New Point(LocX, LocY)

            End If
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    Private Sub btnBack_Click(sender As Object, e As EventArgs) Handles btnBack.Click
        Try
            'Save changes and move back one record
            Dim iRow As Integer = CAQualTypeGrade.ExtendedDataGridView1.GetRowIndex(ID)

            Select Case DataAction_Update()
                ' The form stays on the current record so the invalid text can be corrected.
                Case Enums.DataAction_Update.NoUpdate_NoContinue
                    'Validation error
                    Exit Sub
                Case Enums.DataAction_Update.Update_Continue
                    'Save
                    TimerDisplay.Interval = 4000
                    lblSaveInfo.Text = "The record was saved successfully"
                    lblSaveInfo.Visible = True
                    TimerDisplay.Enabled = True

                    'Refresh the data after an update so any replacement strings take affect then select the current record
                    CAQualTypeGrade.ExtendedDataGridView1.RefreshRow(iRow)

                    'Set the active record then set the previous record
                    If CAQualTypeGrade.ExtendedDataGridView1.GetRowIndex(ID) < iRow Then
                        CAQualTypeGrade.ExtendedDataGridView1.MoveBackRecord(False)
                    Else
                        CAQualTypeGrade.ExtendedDataGridView1.MoveBackRecord(True)
                    End If

                    SelectedRowIndex = CAQualTypeGrade.ExtendedDataGridView1.SelectedRowIndex
                Case Enums.DataAction_Update.NoUpdate_Continue
                    'No data to save
                    CAQualTypeGrade.ExtendedDataGridView1.MoveBackRecord(True)
            End Select

            ' This runs after both a save and a no-change move, so the form always shows the newly
            ' selected record.
            ID = CAQualTypeGrade.ExtendedDataGridView1.SelectedRecordID
            LoadData(ID)

        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub
    Private Sub btnNext_Click(sender As Object, e As EventArgs) Handles btnNext.Click
        Try
            'Save changes and move to the next record
            Dim iRow As Integer = CAQualTypeGrade.ExtendedDataGridView1.GetRowIndex(ID)

            Select Case DataAction_Update()
                ' The form stays on the current record so the invalid text can be corrected.
                Case Enums.DataAction_Update.NoUpdate_NoContinue
                    'Validation error
                    Exit Sub
                Case Enums.DataAction_Update.Update_Continue
                    'Save
                    TimerDisplay.Interval = 4000
                    lblSaveInfo.Text = "The record was saved successfully"
                    lblSaveInfo.Visible = True
                    TimerDisplay.Enabled = True

                    'Refresh the data after an update so any replacement strings take affect then select the current record
                    CAQualTypeGrade.ExtendedDataGridView1.RefreshRow(iRow)

                    'Set the active record then set the next record
                    If CAQualTypeGrade.ExtendedDataGridView1.GetRowIndex(ID) > iRow Then
                        CAQualTypeGrade.ExtendedDataGridView1.MoveNextRecord(False)
                    Else
                        CAQualTypeGrade.ExtendedDataGridView1.MoveNextRecord(True)
                    End If

                    SelectedRowIndex = CAQualTypeGrade.ExtendedDataGridView1.SelectedRowIndex

                Case Enums.DataAction_Update.NoUpdate_Continue
                    'No data to save
                    CAQualTypeGrade.ExtendedDataGridView1.MoveNextRecord(True)
            End Select

            ' This runs after both a save and a no-change move, so the form always shows the newly
            ' selected record.
            ID = CAQualTypeGrade.ExtendedDataGridView1.SelectedRecordID
            LoadData(ID)

        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    Private Function UpdateData(ByVal ID As Integer) As Boolean
        Dim blnSuccess As Boolean = True

        Dim DBstr As New DBConnectionString
        Dim strConnectionString As String = DBstr.DatabaseConnectionString

        If DBstr.ConnectionOK Then
            Try
                'Connect to the database
                Using sqlConnection As New SqlConnection(strConnectionString)
                    ' The ID comes from the grid selection at load or navigation time, not from
                    ' the row that was read. The text box length is capped at 20 characters by
                    ' ValidateData before this runs.
                    Using sqlCommand As New SqlCommand("UPDATE CA_QualType_Grade SET AltGrade2 = @Value WHERE ID = @ID", sqlConnection)

                        sqlCommand.Parameters.Add("@ID", SqlDbType.Int)
                        sqlCommand.Parameters("@ID").Value = ID

                        sqlCommand.Parameters.Add("@Value", SqlDbType.VarChar)
                        sqlCommand.Parameters("@Value").Value = txtAlternativeGrade2.Text.ToString

                        'Set the query type
                        sqlCommand.CommandType = CommandType.Text

                        'Open the connection
                        sqlConnection.Open()

                        'Update the data
                        sqlCommand.ExecuteNonQuery()

                        'Close the connection
                        sqlConnection.Close()
                    End Using
                End Using

            Catch ex As Exception
                ErrMsgbox.Show("There was a problem saving the data to the database." & vbNewLine & ex.Message, ex.StackTrace)
                blnSuccess = False
            Finally

            End Try
        Else
            blnSuccess = False
        End If

        Return blnSuccess
    End Function

    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        Try
            If SaveData() Then
                'Enable the main form and close the Data Entry Form
                CAQualTypeGrade.Enabled = True
                ' This is set before Close so that Details_Closing skips the unsaved-changes
                ' prompt.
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
        Dim blnSuccess As Boolean = False
        Dim intResult As Integer = DataAction_Update()

        ' Both 3 and 4 count as success, so closing with no change still succeeds.
        If intResult = Enums.DataAction_Update.Update_Continue Or intResult = Enums.DataAction_Update.NoUpdate_Continue Then
            'Saved without errors or there are no records, so flag this as a success
            blnSuccess = True
            If intResult = Enums.DataAction_Update.Update_Continue Then
                ' The message goes on the main form's label because this form is about to close.
                ' 4000 ms is four seconds.
                MainFormTimerDisplay.Interval = 4000
                CAQualTypeGrade.lblSaveInfo.Text = "The record was saved successfully"
                CAQualTypeGrade.lblSaveInfo.Visible = True
                MainFormTimerDisplay.Enabled = True

            End If
            'Check if the row count is 0
            If CAQualTypeGrade.ExtendedDataGridView1.RowCount = 0 Then

                'If no more records disable the moveback, next and save buttons
                btnBack.Enabled = False
                btnNext.Enabled = False
                btnSave.Enabled = False
            End If
        Else
            'Some other issue (i.e. validation error)
            blnSuccess = False
        End If

        Return blnSuccess
    End Function

    ''' <summary>
    ''' Returns 1 when validation or the save fails and a message has been shown, 3 when a change was written
    ''' and the grid refreshed, and 4 when nothing changed. Callers branch on these exact values.
    ''' </summary>
    Private Function DataAction_Update() As Integer
        'Updates the current record
        Dim intReturn As Integer = Enums.DataAction_Update.NoUpdate_Continue

        ' An empty string from ValidateData means the input is valid.
        If ValidateData() = "" Then
            If HasDataChanged() Then
                'Save changes
                If Not UpdateData(ID) Then
                    Return Enums.DataAction_Update.NoUpdate_NoContinue
                End If

                'Refresh the current record so any changed data is visible
                CAQualTypeGrade.ExtendedDataGridView1.RefreshGrid()
                CAQualTypeGrade.ExtendedDataGridView1.SelectRecord(ID)


                'Return success code
                intReturn = Enums.DataAction_Update.Update_Continue

                'Check if the row count is 0
                If CAQualTypeGrade.ExtendedDataGridView1.RowCount = 0 Then

                    'If no more records disable the moveback, next and save buttons
                    btnBack.Enabled = False
                    btnNext.Enabled = False
                    btnSave.Enabled = False
                End If

            End If
        Else
            'Show validation error
            MsgBox(ValidateData())
            intReturn = Enums.DataAction_Update.NoUpdate_NoContinue
        End If

        Return intReturn

    End Function


    Friend WithEvents TimerDisplay As New System.Windows.Forms.Timer
    Private Sub TimerDisplay_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TimerDisplay.Tick

        'Display the save message for a couple of seconds
        TimerDisplay.Enabled = False
        lblSaveInfo.Visible = False
    End Sub
    Friend WithEvents MainFormTimerDisplay As New System.Windows.Forms.Timer
    Private Sub MainFormTimerDisplay_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles MainFormTimerDisplay.Tick

        'Display the save message for a couple of seconds
        MainFormTimerDisplay.Enabled = False
        CAQualTypeGrade.lblSaveInfo.Visible = False
    End Sub

End Class
