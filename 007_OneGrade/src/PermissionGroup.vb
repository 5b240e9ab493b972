' A form that lists permission groups in a grid bound to the vPermissionGroup view and lets the
' user open a details form for a new group or delete the selected one. The constructor configures
' and binds the grid. The New button sets FormMode before opening "PermissionGroup_Details".
' Delete reads the selected row's name and system flag, refuses system groups, asks for
' confirmation, calls DeleteRecord, refreshes the grid and shows a message that TimerDisplay
' hides.
Imports System.Windows.Forms
Public Class PermissionGroup
    Private mFormMode As Integer
    ''' <summary>
    ''' btnNew sets this to the NewForm value before opening the details form, so the property
    ''' exposes the mode that form was opened for.
    ''' </summary>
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

        Try

            Dim DataSourceColSpecs As New DataSourceColumnSpecification
            ExtendedDataGridView1.DataSource = "vPermissionGroup"
            ExtendedDataGridView1.ColumnArrayList = DataSourceColSpecs.PermissionGroupColumnList
            ' System groups come first because IsSystem 1 sorts before 0 in descending order;
            ' within each group rows are ordered by name.
            ExtendedDataGridView1.DefaultSortOrder = "IsSystem DESC, PermissionGroupName ASC"
            ExtendedDataGridView1.DetailsForm = "PermissionGroup_Details"
            ExtendedDataGridView1.ParentGridForm = Me
            ExtendedDataGridView1.BorderStyle = BorderStyle.None
            ' BindGrid is called only after every grid setting above is assigned, so the first
            ' load already uses this view, column list and sort.
            ExtendedDataGridView1.BindGrid()

        Catch ex As Exception
            ErrMsgBox.Show(ex.Message, ex.StackTrace)
        Finally

        End Try
    End Sub

    Private Sub btnNew_Click(sender As Object, e As EventArgs) Handles btnNew.Click
        Try
            mFormMode = Enums.FormMode.NewForm
            FormHandler.OpenForm(Me, "PermissionGroup_Details")

        Catch ex As Exception
            ErrMsgBox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    Private Sub btnDelete_Click(sender As Object, e As EventArgs) Handles btnDelete.Click
        Try
            ' The row index is kept so that after RefreshGrid the selection can be placed relative
            ' to the deleted row's position.
            Dim SelIndex As Integer = ExtendedDataGridView1.SelectedRowIndex
            Dim SelRecordID As Integer = ExtendedDataGridView1.SelectedRecordID
            Dim permissionFlagName As String = SQLData.GetSingleSQLStringValue("SELECT PermissionGroupName FROM vPermissionGroup WHERE ID = " & SelRecordID.ToString)
            ' The integer result converts to Boolean, so any nonzero IsSystem value marks the
            ' record as a system value.
            Dim isSystem As Boolean = SQLData.GetSingleSQLIntegerValue("SELECT IsSystem FROM vPermissionGroup WHERE ID = " & SelRecordID.ToString) 'Cannot delete/edit system values

            ' A record ID of zero or less is treated as no selection, and no prompt or delete
            ' follows.
            If SelRecordID > 0 Then
                If isSystem = False Then
                    Dim deleteResult As MsgBoxResult = MsgBox("Are you sure you want to delete this record (" & permissionFlagName & ")?", MsgBoxStyle.Question + MsgBoxStyle.OkCancel, "Delete?")
                    If deleteResult = MsgBoxResult.Ok Then
                        If DeleteRecord(SelRecordID) = True Then
                            ' The success label stays visible for 4000 ms until TimerDisplay_Tick
                            ' hides it.
                            TimerDisplay.Interval = 4000
                            lblSaveInfo.Text = "The record was deleted successfully"
                            lblSaveInfo.Visible = True
                            TimerDisplay.Enabled = True

                            ExtendedDataGridView1.RefreshGrid()
                            ExtendedDataGridView1.SelectRowIndexAfterDelete(SelIndex)
                        End If

                    End If
                Else
                    MsgBox("This is a System Value and cannot be deleted", MsgBoxStyle.Information, "OneGrade")
                End If
            End If

        Catch ex As Exception
            ErrMsgBox.Show(ex.Message, ex.StackTrace)
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Returns True only when the DELETE runs without throwing. It returns False when the
    ''' connection check fails, or after showing the error when an exception occurs. The row is
    ''' matched on PermissionGroupID, using the ID taken from the grid.
    ''' </summary>
    Private Function DeleteRecord(ByVal ID As Integer) As Boolean
        Dim WasUpdated As Boolean = False

        ' Get a connection string
        Dim oneCon As New DBConnectionString
        Dim ConnectionString As String = oneCon.DatabaseConnectionString
        If oneCon.ConnectionOK = True Then

            Try
                Using OneCn As New SqlClient.SqlConnection(ConnectionString)
                    Using OneCmd As New SqlClient.SqlCommand("DELETE FROM PermissionGroup WHERE PermissionGroupID = @ID", OneCn)
                        OneCmd.Parameters.Add("@ID", SqlDbType.Int)
                        OneCmd.Parameters("@ID").Value = ID

                        OneCmd.CommandType = CommandType.Text
                        OneCn.Open()
                        OneCmd.ExecuteNonQuery()
                        OneCn.Close()
                    End Using
                End Using
                WasUpdated = True

            Catch exp As Exception
                Dim errStr As String = ""
                ' A foreign key violation is recognised by SQL Server's message text and adds a
                ' hint to mark the record obsolete instead.
                If exp.Message.ToString.IndexOf("The DELETE statement conflicted with the REFERENCE constraint") >= 0 Then
                    errStr = "This record is referenced by data in another table and cannot be deleted.  Set the obsolete flag to True instead." & vbCrLf
                End If
                ErrMsgBox.Show("There was a problem removing the record.  " & vbCrLf & errStr & exp.Message, exp.StackTrace)
            Finally

            End Try

        End If

        Return WasUpdated
    End Function

    Friend WithEvents TimerDisplay As Timer = New Timer
    Private Sub TimerDisplay_Tick(sender As Object, e As EventArgs) Handles TimerDisplay.Tick
        ' Disabling the timer makes each message hide after one tick instead of repeating.
        TimerDisplay.Enabled = False
        Me.lblSaveInfo.Visible = False
    End Sub
End Class
