' Lists the rows of the UngradedQualifications_PointsGrades table in a grid and lets the user add,
' delete or flag one row as the default target grade or the default inflated grade. The
' constructor sets up and binds the grid. Each button reads the selected record's ID from the
' grid, asks the user to confirm, then calls a private routine that opens its own SqlConnection
' and runs one parameterised command. When that routine reports success, the button shows a status
' label that TimerDisplay hides after four seconds, then refreshes the grid.
Imports System.Data.SqlClient

Public Class UngradedQualifications_PointsGrades

    ''' <summary>
    ''' Holds the mode value that btnNew_Click sets and the FormMode property exposes.
    ''' </summary>
    Private mFormMode As Integer
    Public Property FormMode() As Integer
        Get
            Return mFormMode
        End Get
        Set(ByVal value As Integer)
            mFormMode = value
        End Set
    End Property

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Try
            Dim DSC As New DataSourceColumnSpecification

            ' The grid gets its table name, column list, default sort and details form name before
            ' BindGrid is called, so binding uses these values.
            ExtendedDataGridView1.DataSource = "UnGradedQualifications_PointsGrades"
            ExtendedDataGridView1.ColumnArrayList = DSC.UnGradedQualifications_PointsGradesColumnList
            ExtendedDataGridView1.DefaultSortOrder = "GradeNo ASC"
            ExtendedDataGridView1.DetailsForm = "UngradedQualifications_PointsGrades_Details"

            ' Gives the grid a reference back to this form as its parent.
            ExtendedDataGridView1.ParentGridForm = Me

            ExtendedDataGridView1.BorderStyle = BorderStyle.None
            ExtendedDataGridView1.BindGrid()

        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    Private Sub btnNew_Click(sender As Object, e As EventArgs) Handles btnNew.Click
        Try
            ' The mode is set before OpenForm runs, so it is already NewForm when the details form
            ' is opened with Me passed in.
            mFormMode = Enums.FormMode.NewForm
            FormHandler.OpenForm(Me, "UngradedQualifications_PointsGrades_Details")
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    Private Sub btnDelete_Click(sender As Object, e As EventArgs) Handles btnDelete.Click
        Try
            Dim RowIndex As Integer
            Dim ID As Integer
            Dim Grade As String
            Dim DefaultGrade As String
            Dim InflatedGrade As String

            ' The row index is captured now so the selection can be restored near the same
            ' position after the grid is refreshed.
            RowIndex = ExtendedDataGridView1.SelectedRowIndex
            ID = ExtendedDataGridView1.SelectedRecordID
            Grade = SQLData.GetSingleSQLStringValue("SELECT Grade FROM UngradedQualifications_PointsGrades WHERE ID = " & ID.ToString)
            DefaultGrade = SQLData.GetSingleSQLStringValue("SELECT DefaultGrade FROM UngradedQualifications_PointsGrades WHERE ID = " & ID.ToString)
            InflatedGrade = SQLData.GetSingleSQLStringValue("SELECT InflatedGrade FROM UngradedQualifications_PointsGrades WHERE ID = " & ID.ToString)
            If ID > 0 Then
                Dim msg As String = "Are you sure you want to delete this record (" & Grade & ")?"
                ' The flags come back as strings, so a set bit column is matched by its text
                ' "True". A row flagged as the default or inflated grade cannot be deleted. The
                ' user must first move the flag to another row with one of the Default buttons.
                If DefaultGrade = "True" Or InflatedGrade = "True" Then
                    MsgBox("You cannot delete this grade (" & Grade & ") because it is the default target or inflated grade.  Set another grade to be the default before deleting this grade.", vbInformation, "Default Grade")
                ElseIf MsgBox(msg, vbOKCancel + vbQuestion, "Delete?") = vbOK Then
                    ' The grid is refreshed only when DeleteRecord returns True. On failure that
                    ' routine has already shown its own error message.
                    If DeleteRecord(ID) Then
                        TimerDisplay.Interval = 4000
                        lblSaveInfo.Text = "The record was deleted successfully"
                        lblSaveInfo.Visible = True
                        TimerDisplay.Enabled = True
                        ExtendedDataGridView1.RefreshGrid()
                        ExtendedDataGridView1.SelectRowIndexAfterDelete(RowIndex)
                    End If
                End If
            End If
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Returns False if the connection check fails or the command throws. Otherwise it returns
    ''' True, even when no row matched the ID and nothing was deleted.
    ''' </summary>
    Private Function DeleteRecord(ID As Integer) As Boolean
        Dim success As Boolean = False
        Dim dbs = New DBConnectionString
        Dim DatabaseConnectionString = dbs.DatabaseConnectionString

        ' When ConnectionOK is false, no command runs and success stays False.
        If dbs.ConnectionOK Then
            Try
                Using myConnection As New SqlConnection(DatabaseConnectionString)
                    Using myCommand As New SqlClient.SqlCommand("DELETE FROM UngradedQualifications_PointsGrades WHERE ID = @ID", myConnection)
                        myCommand.Parameters.Add("@ID", SqlDbType.Int)
                        myCommand.Parameters("@ID").Value = ID
                        myCommand.CommandType = CommandType.Text
                        myConnection.Open()
                        myCommand.ExecuteNonQuery()
                        myConnection.Close()
                    End Using
                End Using
                ' This line is reached only after ExecuteNonQuery has completed without an
                ' exception.
                success = True
            Catch ex As Exception
                ErrMsgbox.Show("There was a problem removing the record.  " & vbCrLf & ex.Message, ex.StackTrace)
            Finally

            End Try
        End If
        Return success
    End Function

    Private Sub btnDefaultTargetGrade_Click(sender As Object, e As EventArgs) Handles btnDefaultTargetGrade.Click
        Try
            Dim RowIndex As Integer
            Dim ID As Integer
            Dim Grade As String

            RowIndex = ExtendedDataGridView1.SelectedRowIndex
            ID = ExtendedDataGridView1.SelectedRecordID
            Grade = SQLData.GetSingleSQLStringValue("SELECT Grade FROM UngradedQualifications_PointsGrades WHERE ID = " & ID.ToString)
            If ID > 0 Then

                Dim msg As String = "Are you sure you want to set this grade (" & Grade & ") to be the default Target Grade?"
                If MsgBox(msg, vbOKCancel + vbQuestion, "Set Default?") = vbOK Then
                    ' The status label and refresh follow only when SetDefaultTargetGrade reports
                    ' success. Cancelling the prompt changes nothing.
                    If SetDefaultTargetGrade(ID) Then
                        TimerDisplay.Interval = 4000
                        lblSaveInfo.Text = "The record was updated successfully"
                        lblSaveInfo.Visible = True
                        TimerDisplay.Enabled = True
                        ExtendedDataGridView1.RefreshGrid()
                        ExtendedDataGridView1.SelectRowIndexAfterDelete(RowIndex)
                    End If
                End If
            End If
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    Private Function SetDefaultTargetGrade(ID As Integer) As Boolean
        Dim success As Boolean = False
        Dim dbs = New DBConnectionString
        Dim DatabaseConnectionString = dbs.DatabaseConnectionString

        If dbs.ConnectionOK Then
            Try
                Using myConnection As New SqlConnection(DatabaseConnectionString)
                    ' The batch first clears every row whose DefaultGrade is 1, then sets the
                    ' chosen row, which leaves at most one row flagged. For example, if row 3 is
                    ' flagged and the user picks row 7, the first statement clears row 3 and the
                    ' second sets row 7. If the order were reversed, the clear would also wipe the
                    ' row just set. If @ID matches no row, the result is that no row is flagged.
                    Using myCommand As New SqlClient.SqlCommand("UPDATE UngradedQualifications_PointsGrades SET DefaultGrade = 0 WHERE DefaultGrade = 1; UPDATE UngradedQualifications_PointsGrades SET DefaultGrade = 1 WHERE ID = @ID", myConnection)
                        myCommand.Parameters.Add("@ID", SqlDbType.Int)
                        myCommand.Parameters("@ID").Value = ID
                        myCommand.CommandType = CommandType.Text
                        myConnection.Open()
                        myCommand.ExecuteNonQuery()
                        myConnection.Close()
                    End Using
                End Using
                success = True
            Catch ex As Exception
                ErrMsgbox.Show("There was a problem updating the record.  " & vbCrLf & ex.Message, ex.StackTrace)
            Finally

            End Try
        End If
        Return success
    End Function

    Private Sub btnDefaultInflatedGrade_Click(sender As Object, e As EventArgs) Handles btnDefaultInflatedGrade.Click
        Try
            Dim RowIndex As Integer
            Dim ID As Integer
            Dim Grade As String

            RowIndex = ExtendedDataGridView1.SelectedRowIndex
            ID = ExtendedDataGridView1.SelectedRecordID
            ' The grade text is read only to show it in the confirmation prompt.
            Grade = SQLData.GetSingleSQLStringValue("SELECT Grade FROM UngradedQualifications_PointsGrades WHERE ID = " & ID.ToString)
            If ID > 0 Then

                Dim msg As String = "Are you sure you want to set this grade (" & Grade & ") to be the default Inflated Target Grade?"
                If MsgBox(msg, vbOKCancel + vbQuestion, "Set Default?") = vbOK Then
                    If SetDefaultInflatedTargetGrade(ID) Then
                        TimerDisplay.Interval = 4000
                        lblSaveInfo.Text = "The record was updated successfully"
                        lblSaveInfo.Visible = True
                        TimerDisplay.Enabled = True
                        ExtendedDataGridView1.RefreshGrid()
                        ExtendedDataGridView1.SelectRowIndexAfterDelete(RowIndex)
                    End If
                End If
            End If
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    Private Function SetDefaultInflatedTargetGrade(ID As Integer) As Boolean
        Dim success As Boolean = False
        Dim dbs = New DBConnectionString
        Dim DatabaseConnectionString = dbs.DatabaseConnectionString

        If dbs.ConnectionOK Then
            Try
                Using myConnection As New SqlConnection(DatabaseConnectionString)
                    ' This works the same way as the target grade batch, but on InflatedGrade: it
                    ' clears the existing flag, then sets the chosen row, so at most one row
                    ' carries it.
                    Using myCommand As New SqlClient.SqlCommand("UPDATE UngradedQualifications_PointsGrades SET InflatedGrade = 0 WHERE InflatedGrade = 1; UPDATE UngradedQualifications_PointsGrades SET InflatedGrade = 1 WHERE ID = @ID", myConnection)
                        myCommand.Parameters.Add("@ID", SqlDbType.Int)
                        myCommand.Parameters("@ID").Value = ID
                        myCommand.CommandType = CommandType.Text
                        myConnection.Open()
                        myCommand.ExecuteNonQuery()
                        myConnection.Close()
                    End Using
                End Using
                success = True
            Catch ex As Exception
                ErrMsgbox.Show("There was a problem updating the record.  " & vbCrLf & ex.Message, ex.StackTrace)
            Finally

            End Try
        End If
        Return success
    End Function

    ''' <summary>
    ''' After a successful action, each button sets the interval to 4000 ms, shows lblSaveInfo and
    ''' enables this timer, so the message stays up for about four seconds.
    ''' </summary>
    Friend WithEvents TimerDisplay As New Timer

    Private Sub TimerDisplay_Tick(sender As Object, e As EventArgs) Handles TimerDisplay.Tick
        ' The timer disables itself on its first tick, so it fires once per message and hides the
        ' label.
        TimerDisplay.Enabled = False
        lblSaveInfo.Visible = False
    End Sub

End Class
