' Lists in-year grade effort records in ExtendedDataGridView1 and handles creating and deleting
' them. The constructor points the grid at the "InYearGradeEffort" source, sets its column list,
' default sort and details form, binds it, and then shows whether a system setting flag is on. New
' stores the form mode and opens the details form. Delete asks for confirmation, runs a
' parameterised DELETE, then refreshes the grid, reselects near the old row and shows a message
' that the timer hides after four seconds.
Imports System.Data.SqlClient
Public Class InYearGradeEffort

    ''' <summary>
    ''' Mode the details form is opened in; within this class only btnNew_Click assigns it.
    ''' </summary>
    Private mFormMode As Int32

    Public Property FormMode() As Int32
        Get
            Return mFormMode
        End Get
        Set(ByVal Value As Int32)
            mFormMode = Value
        End Set
    End Property
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

        Try
            Dim myColumnSpecification As DataSourceColumnSpecification

            ' The data source is a SQL table or view or user defined table valued function (UDTVF)
            Me.ExtendedDataGridView1.DataSource = "InYearGradeEffort"

            myColumnSpecification = New DataSourceColumnSpecification()
            Me.ExtendedDataGridView1.ColumnArrayList = myColumnSpecification.InYearGradeEffortColumnList
            Me.ExtendedDataGridView1.DefaultSortOrder = "OrderBy ASC"
            Me.ExtendedDataGridView1.DetailsForm = "InYearGradeEffort_Details"
            Me.ExtendedDataGridView1.ParentGridForm = Me
            Me.ExtendedDataGridView1.BorderStyle = BorderStyle.None
            ' BindGrid comes last, so source, columns, sort and details form are all set before
            ' data loads.
            Me.ExtendedDataGridView1.BindGrid()

            ' Runs after binding; any failure inside is swallowed there, so the label keeps its
            ' designer text.
            ShowEffortWebSysytemSetting()
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        Finally

        End Try

    End Sub

    Private Sub ShowEffortWebSysytemSetting()
        Try
            'NB This line has hard-coded 24 as the ID for the setting flag
            If CBool(SQLData.GetSingleSQLStringValue("Select [Value] FROM SystemSettingFlag WHERE [ID] = 24")) Then
                lblShowEffortWeb.Text = "The System Setting 'Show InYear Effort Grades in Web' is currently ON"
            Else
                lblShowEffortWeb.Text = "The System Setting 'Show InYear Effort Grades in Web' is currently OFF"
            End If

        Catch ex As Exception

        End Try
    End Sub
    Private Sub btnNew_Click(sender As Object, e As EventArgs) Handles btnNew.Click
        Try
            ' Stored before OpenForm, so the mode is already NewForm when the details form opens.
            mFormMode = Enums.FormMode.NewForm
            FormHandler.OpenForm(Me, "InYearGradeEffort_Details")
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        Finally

        End Try

    End Sub
    Private Sub btnDelete_Click(sender As Object, e As EventArgs) Handles btnDelete.Click
        Try

            ' Captured before deleting so selection can return near this position after the
            ' refresh.
            Dim myCurrentSelectedRowIndex As Int32 = Me.ExtendedDataGridView1.SelectedRowIndex
            Dim myID As Integer = Me.ExtendedDataGridView1.SelectedRecordID
            Dim myDescription As String = SQLData.GetSingleSQLStringValue("SELECT Description FROM InYearGradeEffort WHERE ID = " & myID.ToString())
            ' An ID of zero or less skips both the prompt and the delete.
            If myID > 0 Then
                If MsgBox("Are you sure you want to delete this record (" & myDescription & ")?", MsgBoxStyle.Question Or MsgBoxStyle.OkCancel, "Delete?") = MsgBoxResult.Ok Then
                    If DeleteRecord(myID) Then
                        ' The message stays for 4000 ms; TimerDisplay_Tick then hides it.
                        TimerDisplay.Interval = 4000
                        lblSaveInfo.Text = "The record was deleted successfully"
                        lblSaveInfo.Visible = True
                        TimerDisplay.Enabled = True
                        Me.ExtendedDataGridView1.RefreshGrid()
                        ' Reselection uses the index saved before the row was removed.
                        Me.ExtendedDataGridView1.SelectRowIndexAfterDelete(myCurrentSelectedRowIndex)
                    End If
                End If
            End If
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        Finally

        End Try
    End Sub
    Private Function DeleteRecord(ID As Integer) As Boolean
        Dim myReturnValue As Boolean = False
        Dim myDBConnectionString As New DBConnectionString
        Dim myConnection As String = myDBConnectionString.DatabaseConnectionString
        ' When the connection check fails, no command runs and False is returned without any
        ' message.
        If myDBConnectionString.ConnectionOK Then
            Try
                Using sqlConn As New SqlClient.SqlConnection(myConnection)
                    Using sqlComm As New SqlClient.SqlCommand("DELETE FROM InYearGradeEffort WHERE ID = @ID", sqlConn)
                        sqlComm.Parameters.Add("@ID", SqlDbType.Int)
                        sqlComm.Parameters("@ID").Value = ID
                        sqlComm.CommandType = Data.CommandType.Text
                        sqlConn.Open()
                        sqlComm.ExecuteNonQuery()
                        sqlConn.Close()
                    End Using
                End Using
                ' Reached only when no exception was raised; a DELETE that matches no row still
                ' returns True.
                myReturnValue = True
            Catch ex As Exception
                Dim myMsg As String = ""
                ' A foreign-key conflict is detected by matching the server message text, which
                ' adds a hint to use the obsolete flag instead.
                If ex.Message.ToString.IndexOf("The DELETE statement conflicted with the REFERENCE constraint") >= 0 Then
                    myMsg = "This record is referenced by data in another table and cannot be deleted.  Set the obsolete flag to True instead." & vbCrLf
                End If
                ErrMsgbox.Show("There was a problem removing the record.  " & vbCrLf & myMsg & ex.Message, ex.StackTrace)
            Finally

            End Try
        End If
        Return myReturnValue

    End Function
    Friend WithEvents TimerDisplay As New Timer

    ''' <summary>
    ''' The timer disables itself on its first tick, so each delete shows and hides the label once.
    ''' </summary>
    Private Sub TimerDisplay_Tick(sender As Object, e As EventArgs) Handles TimerDisplay.Tick
        Me.TimerDisplay.Enabled = False
        Me.lblSaveInfo.Visible = False
    End Sub

End Class
