' Lists the rows of the GradingScheme_NoGrade table in an extended grid and lets the user add a
' row, delete one, or mark one as the default target grade. The button handlers read the selected
' row's ID from the grid and look up its Grade text for the confirmation message. They then call a
' private function that runs a parameterised command on a new SqlConnection. On success, the
' handler shows a status label, starts a timer that hides it after four seconds, refreshes the
' grid and reselects the earlier row position. Errors in every step are caught and shown through
' ErrMsgbox rather than passed on.
Imports System.Data.SqlClient

Public Class GradingScheme_NoGrade

    ''' <summary>
    ''' Backing value for FormMode; within this class only the New button sets it, to
    ''' Enums.FormMode.NewForm.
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

            ' All grid settings are assigned before BindGrid, so binding works with this table
            ' name, column list, sort order and details form name.
            ExtendedDataGridView1.DataSource = "GradingScheme_NoGrade"
            ExtendedDataGridView1.ColumnArrayList = DSC.GradingScheme_NoGradeColumnList
            ExtendedDataGridView1.DefaultSortOrder = "GradeNo ASC"
            ExtendedDataGridView1.DetailsForm = "GradingScheme_NoGrade_Details"
            ExtendedDataGridView1.ParentGridForm = Me
            ExtendedDataGridView1.BorderStyle = BorderStyle.None
            ExtendedDataGridView1.BindGrid()
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    Private Sub btnNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNew.Click
        Try
            ' The mode is stored before the details form opens, so it is already set when that
            ' form is created with this form passed to it.
            mFormMode = Enums.FormMode.NewForm  'add
            FormHandler.OpenForm(Me, "GradingScheme_NoGrade_Details")
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        Dim RowIndex As Integer
        Dim ID As Integer
        Dim RecordDescription, DefaultTargetGrade As String   'to display on messagebox

        Try
            RowIndex = ExtendedDataGridView1.SelectedRowIndex
            ID = ExtendedDataGridView1.SelectedRecordID
            ' Both lookups run before the ID check below; the Grade text is used only in the
            ' messages, and the DefaultTarget value only for the guard.
            RecordDescription = SQLData.GetSingleSQLStringValue("SELECT Grade FROM GradingScheme_NoGrade WHERE ID = " + ID.ToString())
            DefaultTargetGrade = SQLData.GetSingleSQLStringValue("SELECT DefaultTarget FROM GradingScheme_NoGrade WHERE ID = " + ID.ToString())

            ' An ID of zero or less means nothing is changed and no message is shown.
            If ID > 0 Then
                'Can't delete a default grade
                If DefaultTargetGrade = "True" Then
                    MsgBox("You cannot delete this grade (" + RecordDescription + ") because it is the default target grade.  Set another grade to be the default before deleting this grade.", vbOKOnly Or MsgBoxStyle.Information, "Default Target Grade")
                Else
                    If MsgBox("Are you sure you want to delete this record (" + RecordDescription + ")?", vbOKCancel Or MsgBoxStyle.Question, "Delete?") = vbOK Then
                        If DeleteRecord(ID) Then
                            TimerDisplay.Interval = 4000   'on binning of grid, the display timer is reset, so only continue for 4 seconds
                            lblSaveInfo.Text = "The record was deleted successfully"
                            lblSaveInfo.Visible = True
                            TimerDisplay.Enabled = True


                            ' The grid is refreshed only after a successful delete, and
                            ' SelectRowIndexAfterDelete then gets the index the removed row had.
                            ExtendedDataGridView1.RefreshGrid()
                            ExtendedDataGridView1.SelectRowIndexAfterDelete(RowIndex)
                        End If
                    End If
                End If
            End If


        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Returns True once the DELETE runs without an exception, whether or not a row matched. It
    ''' returns False when DBConnectionString reports no connection or the command throws; the error
    ''' is shown here, so callers only check the result.
    ''' </summary>
    Private Function DeleteRecord(ByVal ID As Integer) As Boolean


        Dim bDeletedOK As Boolean = False
        Dim DBC As New DBConnectionString
        Dim ConnectionString As String = DBC.DatabaseConnectionString

        If DBC.ConnectionOK Then

            Try
                ' The Using blocks dispose the command and connection even when ExecuteNonQuery
                ' throws; the explicit Close covers the normal path.
                Using connection As New SqlConnection(ConnectionString)
                    Using command As New SqlCommand("DELETE FROM GradingScheme_NoGrade WHERE ID = @ID", connection)
                        command.Parameters.Add("@ID", SqlDbType.Int)
                        command.Parameters("@ID").Value = ID
                        command.CommandType = System.Data.CommandType.Text

                        connection.Open()
                        command.ExecuteNonQuery()
                        connection.Close()
                    End Using
                End Using

                bDeletedOK = True

            Catch ex As Exception
                ErrMsgbox.Show("There was a problem removing the record.  " + vbCrLf + ex.Message, ex.StackTrace)
            Finally
            End Try

        End If
        Return bDeletedOK
    End Function

    Private Sub btnDefaultTargetGrade_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDefaultTargetGrade.Click
        Dim RowIndex As Integer
        Dim ID As Integer
        Dim RecordDescription As String   'to display on messagebox

        Try
            RowIndex = ExtendedDataGridView1.SelectedRowIndex
            ID = ExtendedDataGridView1.SelectedRecordID
            RecordDescription = SQLData.GetSingleSQLStringValue("SELECT Grade FROM GradingScheme_NoGrade WHERE ID = " + ID.ToString())

            If ID > 0 Then
                If MsgBox("Are you sure you want to set this grade (" + RecordDescription + ") to be the default Target Grade?", vbOKCancel Or MsgBoxStyle.Question, "Set Default?") = vbOK Then
                    ' Same success path as delete: status label, four-second timer, refresh, and
                    ' reselection of the former row index.
                    If SetDefaultTargetGrade(ID) Then
                        TimerDisplay.Interval = 4000   'on binning of grid, the display timer is reset, so only continue for 4 seconds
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

    ''' <summary>
    ''' Clears and sets the flag in one batch on one connection. For example, if row 3 is the
    ''' default and ID is 7, the first statement sets row 3 to 0 and the second sets row 7 to 1.
    ''' Success and failure are reported by the same rules as DeleteRecord.
    ''' </summary>
    Private Function SetDefaultTargetGrade(ByVal ID As Integer) As Boolean


        Dim bSetOK As Boolean = False
        Dim DBC As New DBConnectionString
        Dim ConnectionString As String = DBC.DatabaseConnectionString

        If DBC.ConnectionOK Then

            Try
                'First set all to false, and set the one selected to be true
                Using connection As New SqlConnection(ConnectionString)
                    Using command As New SqlCommand("UPDATE GradingScheme_NoGrade SET DefaultTarget = 0 WHERE DefaultTarget = 1; UPDATE GradingScheme_NoGrade SET DefaultTarget = 1 WHERE ID = @ID", connection)
                        command.Parameters.Add("@ID", SqlDbType.Int)
                        command.Parameters("@ID").Value = ID
                        command.CommandType = System.Data.CommandType.Text

                        connection.Open()
                        command.ExecuteNonQuery()
                        connection.Close()
                    End Using
                End Using

                bSetOK = True

            Catch ex As Exception
                ErrMsgbox.Show("There was a problem updating the record.  " + vbCrLf + ex.Message, ex.StackTrace)
            Finally
            End Try

        End If
        ' Assigning to the function name sets the return value, with the same effect as Return.
        SetDefaultTargetGrade = bSetOK
    End Function

    ''' <summary>
    ''' The timer runs once per use: each successful action sets its interval and enables it, and
    ''' the first Tick disables it and hides the status label.
    ''' </summary>
    Private WithEvents TimerDisplay As New Timer

    Private Sub TimerDisplay_Tick(sender As Object, e As EventArgs) Handles TimerDisplay.Tick
        TimerDisplay.Enabled = False
        lblSaveInfo.Visible = False
    End Sub
End Class
