''' <summary>
''' Lists grades for each Entry Learning Aim Type from the vEntryLearningAimTypeGrade view and lets
''' the user add or delete them. The New button sets FormMode to NewForm and opens the details form
''' through FormHandler. Delete confirms using a "Title - Grade" caption and then calls DeleteRecord
''' against the underlying table. On success it shows a status label for four seconds via
''' TimerDisplay, refreshes the grid and reselects a nearby row.
''' </summary>
Public Class EntryLearningAimTypeGrade

    'Public properties
    Private mFormMode As Integer
    Public Property FormMode() As Integer
        Get
            FormMode = mFormMode
        End Get
        Set(value As Integer)
            mFormMode = value
        End Set
    End Property

    'Forms delcarations 
    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Try
            Dim DSC As New DataSourceColumnSpecification

            With Me.ExtendedDataGridView1
                .DataSource = "vEntryLearningAimTypeGrade"
                .ColumnArrayList = DSC.vEntryLearningAimTypeGradeColumnList
                ' Rows are grouped by Title alphabetically, and within one title the highest
                ' Points come first, so 8 appears before 6.
                .DefaultSortOrder = "Title ASC, Points DESC"
                .DetailsForm = "EntryLearningAimTypeGrade_Details"
                .ParentGridForm = Me
                .BorderStyle = BorderStyle.None
                .BindGrid()
            End With
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    Private Sub btnNew_Click(sender As Object, e As EventArgs) Handles btnNew.Click
        Try
            mFormMode = Enums.FormMode.NewForm
            FormHandler.OpenForm(Me, "EntryLearningAimTypeGrade_Details")
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub


    Private Sub btnDelete_Click(sender As Object, e As EventArgs) Handles btnDelete.Click
        Try
            'Get the record ID
            Dim mRowIndex As Integer = Me.ExtendedDataGridView1.SelectedRowIndex
            Dim mID As Integer = Me.ExtendedDataGridView1.SelectedRecordID
            ' The caption joins title and grade with a dash, so title Maths with grade A shows as
            ' "Maths - A".
            Dim mTitle As String = SQLData.GetSingleSQLStringValue("SELECT Title + ' - ' + Grade FROM vEntryLearningAimTypeGrade WHERE ID = " & mID.ToString)
            'Validate and confirm
            If mID > 0 Then
                ' Unlike the type screen, there is no IsSystem check here. Only the user's OK lets
                ' the delete proceed, and an ID of zero or less does nothing.
                If MsgBox("Are you sure you want to delete this record (" & mTitle & ")?", MsgBoxStyle.Question + MsgBoxStyle.OkCancel, "Delete?") = MsgBoxResult.Ok Then
                    If DeleteRecord(mID) Then
                        'Set the timer to display the save label for 4 seconds and then, refresh the datagridview
                        TimerDisplay.Interval = 4000
                        Me.lblSaveInfo.Text = "The record was deleted successfully"
                        Me.lblSaveInfo.Visible = True
                        TimerDisplay.Enabled = True
                        Me.ExtendedDataGridView1.RefreshGrid()
                        Me.ExtendedDataGridView1.SelectRowIndexAfterDelete(mRowIndex)
                    End If
                End If
            End If
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    Private Function DeleteRecord(ByVal ID As Integer) As Boolean
        ' Stays False when ConnectionOK is not True or the delete throws, so the caller then
        ' leaves the grid untouched.
        DeleteRecord = False
        Dim mDataLayer As New DBConnectionString
        Dim mConnectionString As String = mDataLayer.DatabaseConnectionString
        If mDataLayer.ConnectionOK = True Then
            Try
                Using mConnection As New SqlClient.SqlConnection(mConnectionString)
                    ' Deletes from the EntryLearningAimTypeGrade table rather than the view the
                    ' grid reads, matching on the same ID.
                    Using sqlCommand As New SqlClient.SqlCommand("DELETE EntryLearningAimTypeGrade WHERE ID = @ID", mConnection)
                        sqlCommand.Parameters.Add("@ID", SqlDbType.Int)
                        sqlCommand.Parameters("@ID").Value = ID
                        sqlCommand.CommandType = CommandType.Text
                        mConnection.Open()
                        sqlCommand.ExecuteNonQuery()
                        mConnection.Close()
                    End Using
                End Using
                DeleteRecord = True
            Catch ex As Exception
                ' Writes the current method's name to the console before the message box, as a
                ' trace of where the failure came from.
                Console.Write(System.Reflection.MethodBase.GetCurrentMethod())
                ErrMsgbox.Show("There was a problem removing the record.  " & vbNewLine & ex.Message, ex.StackTrace)
            Finally
            End Try
        End If
    End Function

    ''' <summary>
    ''' The Tick handler disables the timer on its first tick, so the label shown after a delete
    ''' hides after a single 4000 ms interval.
    ''' </summary>
    Friend WithEvents TimerDisplay As New Timer
    Private Sub TimerDisplay_Tick(sender As Object, e As EventArgs) Handles TimerDisplay.Tick
        'Turn off the timer and the label
        Me.TimerDisplay.Enabled = False
        Me.lblSaveInfo.Visible = False
    End Sub

End Class
