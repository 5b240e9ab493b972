' Lists user accounts in a grid bound to the vUserInformation view, and offers three actions: add
' a user, delete the selected user with its dependent rows, and bulk-fill OAuth user names from
' email addresses. The constructor configures the extended grid and binds it. The delete button
' reads the selected ID from the grid, asks for confirmation and calls DeleteRecord. After a
' successful delete it shows a status label for a few seconds and refreshes the grid. Database
' errors are caught and shown in a message box rather than passed to the caller.
Imports System.Windows.Forms
Imports System.Data.SqlClient


Public Class UserAccount
    Private mFormMode As Integer
    ''' <summary>
    ''' btnNew sets this value to Enums.FormMode.NewForm just before it opens the details form.
    ''' </summary>
    Public Property FormMode() As Integer
        Get
            Return mFormMode
        End Get
        Set(
            ByVal value As Integer)
            mFormMode = value
        End Set
    End Property
    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()

        ' Every grid setting is assigned before BindGrid, which is the last step, so the first
        ' binding already uses the view, the column list, the sort order and the details form
        ' name.
        Try
            Dim objDSC As New DataSourceColumnSpecification
            ExtendedDataGridView1.DataSource = "vUserInformation"
            ExtendedDataGridView1.ColumnArrayList = objDSC.UserAccountColumnList
            ExtendedDataGridView1.DefaultSortOrder = "UserName ASC"
            ExtendedDataGridView1.DetailsForm = "UserAccount_Details"
            ExtendedDataGridView1.ParentGridForm = Me
            ExtendedDataGridView1.BorderStyle = BorderStyle.None
            ExtendedDataGridView1.BindGrid()

        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    Private Sub btnNew_Click(sender As Object, e As EventArgs) Handles btnNew.Click
        Try
            mFormMode = Enums.FormMode.NewForm
            FormHandler.OpenForm(Me, "UserAccount_Details")

        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    Private Sub btnDelete_Click(sender As Object, e As EventArgs) Handles btnDelete.Click
        Try
            Dim EGRAdminSelectedRowIndex As Integer
            Dim EGRAdminSelectedRecordID As Integer

            ' The row index is saved before the delete so that the selection can be placed back
            ' near the same position once the grid has been refreshed.
            EGRAdminSelectedRowIndex = ExtendedDataGridView1.SelectedRowIndex
            EGRAdminSelectedRecordID = ExtendedDataGridView1.SelectedRecordID

            ' The user name fetched here is used only in the confirmation prompt. This lookup runs
            ' before the ID check below.
            Dim FirstName As String = SQLData.GetSingleSQLStringValue("SELECT UserName FROM [User] WHERE UserID = " & EGRAdminSelectedRecordID.ToString)

            ' Only a positive ID goes on to the prompt. With an ID of 0 the click does nothing and
            ' shows no message.
            If (EGRAdminSelectedRecordID > 0) Then
                If MsgBox("Are you sure you want to delete this record '" & FirstName & "' ?", vbQuestion + vbOKCancel, "Delete?") = MsgBoxResult.Ok Then
                    If (DeleteRecord(EGRAdminSelectedRecordID) = True) Then
                        ' The label stays visible for 4000 ms, and then TimerDisplay_Tick hides
                        ' it.
                        TimerDisplay.Interval = 4000
                        lblSaveInfo.Text = "The record was deleted successfully"
                        lblSaveInfo.Visible = True
                        TimerDisplay.Enabled = True

                        ExtendedDataGridView1.RefreshGrid()
                        ExtendedDataGridView1.SelectRowIndexAfterDelete(EGRAdminSelectedRowIndex)
                    End If
                End If

            End If
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    Private Function DeleteRecord(ByVal UserID As Integer) As Boolean
        ' The function returns False when the connection check fails or when any exception is
        ' caught. It returns True only after the command has run without throwing.
        Dim flgDeleteOK As Boolean = False
        Dim dbc As New DBConnectionString
        Dim myConnection As String = dbc.DatabaseConnectionString

        If (dbc.ConnectionOK = True) Then
            Try
                Using conn As New SqlConnection(myConnection)
                    ' All rows in StudentUser, EngMatStudentUser, PermissionGroupUser and
                    ' UserLogin for this UserID are deleted, and Staff rows are unlinked by
                    ' setting UserID to NULL, before the User row itself is removed last. The
                    ' whole batch runs in one transaction. On any error, CATCH rolls back and
                    ' THROW re-raises the error, so ExecuteNonQuery throws and the catch below
                    ' reports it.
                    Using DeleteCommand As SqlCommand = New SqlCommand("BEGIN TRY
                                                    BEGIN TRANSACTION 
		                                                DELETE StudentUser FROM StudentUser WHERE StudentUser.UserID = @UserID
		                                                DELETE EngMatStudentUser FROM EngMatStudentUser WHERE EngMatStudentUser.UserID = @UserID
		                                                DELETE PermissionGroupUser FROM PermissionGroupUser WHERE UserID = @UserID
		                                                UPDATE [Staff] SET UserID = NULL WHERE UserID = @UserID
                                                        DELETE UserLogin FROM UserLogin WHERE UserID = @UserID
		                                                DELETE [User] FROM [User] WHERE UserID = @UserID
                                                     COMMIT
                                                END TRY
                                                BEGIN CATCH

                                                    IF @@TRANCOUNT > 0
                                                        ROLLBACK;
                                                    THROW;
                                                END CATCH", conn)

                        ' The ID is passed as a typed parameter rather than joined into the SQL
                        ' text.
                        DeleteCommand.Parameters.Add("@UserID", SqlDbType.Int)
                        DeleteCommand.Parameters("@UserID").Value = UserID
                        DeleteCommand.CommandType = CommandType.Text

                        conn.Open()
                        DeleteCommand.ExecuteNonQuery()
                        conn.Close()
                    End Using
                End Using
                ' This line is also reached when no rows matched, so deleting an ID that no longer
                ' exists still counts as success.
                flgDeleteOK = True
            Catch ex As Exception
                ErrMsgbox.Show("There was a problem removing the record.  " & vbCrLf & ex.Message, ex.StackTrace)
            Finally
            End Try
        End If
        Return flgDeleteOK
    End Function

    Private Sub buttonCopyEmailtoOAuthUserName_Click(sender As Object, e As EventArgs) Handles buttonCopyEmailtoOAuthUserName.Click
        If MsgBox("Are you sure you want to copy the EmailAddress to the OAuthUserName?", vbQuestion + vbOKCancel, "Copy?") = MsgBoxResult.Ok Then
            CopyEmailAddresstoOAuthUserName()
            ' The grid is refreshed even if the copy failed, because the copy reports its own
            ' errors and does not throw.
            ExtendedDataGridView1.RefreshGrid()
        End If
    End Sub

    Private Sub CopyEmailAddresstoOAuthUserName()
        Dim dbc As New DBConnectionString
        Dim myConnection As String = dbc.DatabaseConnectionString

        If (dbc.ConnectionOK = True) Then
            Try
                Using conn As New SqlConnection(myConnection)
                    ' The first statement clears OAuthUserName for every user. For each non-empty
                    ' EmailAddress, the second statement then copies the address only to the row
                    ' with the highest UserID. For example, if users 3 and 7 share one address,
                    ' user 7 gets it and user 3 is left NULL.
                    Using CopyEmailCommand As SqlCommand = New SqlCommand("
                                                UPDATE [User] SET [User].OAuthUserName = NULL

                                                UPDATE [User] SET [User].OAuthUserName = t.EmailAddress
                                                FROM
                                                    (
                                                        SELECT ROW_NUMBER() OVER (PARTITION BY EmailAddress ORDER BY UserID DESC) AS RowNumber, UserID, EmailAddress
                                                        FROM [User]
                                                        WHERE len(ISNULL(EmailAddress,'')) > 0 
                                                    ) t
                                                INNER JOIN [User] ON t.UserID = [User].UserID
                                                WHERE t.RowNumber = 1
                                                ", conn)
                        CopyEmailCommand.CommandType = CommandType.Text

                        conn.Open()
                        CopyEmailCommand.ExecuteNonQuery()
                        conn.Close()
                    End Using
                End Using
            Catch ex As Exception
                ErrMsgbox.Show("There was a problem copying EmailAddress to OAuthUserName.  " & vbCrLf & ex.Message, ex.StackTrace)
            Finally
            End Try
        End If
    End Sub

    Friend WithEvents TimerDisplay As New Timer
    Private Sub TimerDisplay_Tick(Sender As Object, e As EventArgs) Handles TimerDisplay.Tick
        ' The timer is disabled first, so each status message is hidden only once.
        TimerDisplay.Enabled = False
        lblSaveInfo.Visible = False
    End Sub
End Class
