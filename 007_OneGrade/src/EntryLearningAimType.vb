''' <summary>
''' Lists EntryLearningAimType records in an ExtendedDataGridView, sorted by title, and lets the
''' user add or delete them. The New button sets FormMode to NewForm and opens the details form
''' through FormHandler. Delete reads the selected row's ID, title and IsSystem flag and asks the
''' user to confirm. It then calls DeleteRecord, shows a status label for four seconds via
''' TimerDisplay, refreshes the grid and reselects a nearby row.
''' </summary>
Public Class EntryLearningAimType

    'Public properties
    Private mFormMode As Integer
    ''' <summary>
    ''' Holds the screen's mode. btnNew_Click sets it to NewForm, and other code can read it through
    ''' this property.
    ''' </summary>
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
                .DataSource = "EntryLearningAimType"
                .ColumnArrayList = DSC.EntryLearningAimTypeColumnList
                .DefaultSortOrder = "Title ASC"
                .DetailsForm = "EntryLearningAimType_Details"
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
            ' This is set before OpenForm, so FormMode already reads NewForm while the details
            ' form opens.
            mFormMode = Enums.FormMode.NewForm
            FormHandler.OpenForm(Me, "EntryLearningAimType_Details")
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub


    Private Sub btnDelete_Click(sender As Object, e As EventArgs) Handles btnDelete.Click
        Try
            'Get the record ID
            Dim mRowIndex As Integer = Me.ExtendedDataGridView1.SelectedRowIndex
            ' SelectedRowIndex is read above, before any refresh, so that
            ' SelectRowIndexAfterDelete can later pick a row near the deleted one.
            Dim mID As Integer = Me.ExtendedDataGridView1.SelectedRecordID
            Dim mTitle As String = SQLData.GetSingleSQLStringValue("SELECT Title FROM EntryLearningAimType WHERE ID = " & mID.ToString)
            Dim mIsSystem As Integer = SQLData.GetSingleSQLIntegerValue("SELECT IsSystem FROM EntryLearningAimType WHERE ID = " & mID.ToString)
            'Validate and confirm
            If mID > 0 Then
                ' Any nonzero IsSystem value marks a built-in row and is refused. An ID of zero or
                ' less skips everything with no message.
                If mIsSystem = 0 Then
                    If MsgBox("Are you sure you want to delete this record (" & mTitle & ")?", MsgBoxStyle.Question + MsgBoxStyle.OkCancel, "Delete?") = MsgBoxResult.Ok Then
                        ' The grid is refreshed only when DeleteRecord returns True. On failure
                        ' DeleteRecord has already shown its own error, and the grid stays as it
                        ' was.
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
                Else
                    MsgBox("This is a System Value and cannot be deleted.", MsgBoxStyle.Information, "System Value")
                End If
            End If
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    Private Function DeleteRecord(ByVal ID As Integer) As Boolean
        ' Starts False, so the function returns False both when ConnectionOK is not True and when
        ' the delete throws.
        DeleteRecord = False
        Dim mDataLayer As New DBConnectionString
        Dim mConnectionString As String = mDataLayer.DatabaseConnectionString
        If mDataLayer.ConnectionOK = True Then
            Try
                Using mConnection As New SqlClient.SqlConnection(mConnectionString)
                    Using sqlCommand As New SqlClient.SqlCommand("DELETE EntryLearningAimType WHERE ID = @ID", mConnection)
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
                ' Any exception from opening or deleting lands here. The message names linked
                ' Grades or Entry Learning Aims as likely causes, and the result stays False.
                ErrMsgbox.Show("There was a problem removing the record.  " & vbNewLine & "There may be Grades associated with the Entry Learning Aim Type " & vbNewLine & "or it may be associated to an Entry Learning Aim." & vbNewLine & ex.Message, ex.StackTrace)
            Finally
            End Try
        End If
    End Function

    ''' <summary>
    ''' Works as a one-shot timer: the 4000 ms Interval set after a delete fires Tick once, and the
    ''' handler disables the timer and hides the label.
    ''' </summary>
    Friend WithEvents TimerDisplay As New Timer
    Private Sub TimerDisplay_Tick(sender As Object, e As EventArgs) Handles TimerDisplay.Tick
        'Turn off the timer and the label
        Me.TimerDisplay.Enabled = False
        Me.lblSaveInfo.Visible = False
    End Sub

End Class
