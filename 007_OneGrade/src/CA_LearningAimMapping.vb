Imports ValnoRa

Public Class CA_LearningAimMapping

    Private mFormMode As Integer

    Property FormMode() As Integer
        Get
            Return mFormMode
        End Get
        Set(Value As Integer)
            mFormMode = Value
        End Set
    End Property

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        Try

            Dim dscs As New DataSourceColumnSpecification

            Me.ExtendedDataGridView1.DataSource = "vCA_LearningAimMapping"
            'not all of the columns are required to appear in the grid; so we need a column list as an arraylist
            Me.ExtendedDataGridView1.ColumnArrayList = dscs.vCA_LearningAimMappingColumnList
            Me.ExtendedDataGridView1.DefaultSortOrder = "MappingType ASC, CA_LearningAimRef ASC"
            Me.ExtendedDataGridView1.ParentGridForm = Me
            Me.ExtendedDataGridView1.BorderStyle = BorderStyle.None

            Me.ExtendedDataGridView1.BindGrid()

        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try

    End Sub

    Private Sub btnDelete_Click(sender As Object, e As EventArgs) Handles btnDelete.Click

        Try
            Dim RowIndex As Integer = Me.ExtendedDataGridView1.SelectedRowIndex
            Dim ID As Integer = Me.ExtendedDataGridView1.SelectedRecordID
            ' The view draws rows from more than one table, so TableName and TableID say where the
            ' selected row really lives.
            Dim TableName As String = Me.ExtendedDataGridView1.SelectedCellValue(RowIndex, "TableName")
            Dim TableID As Integer = Me.ExtendedDataGridView1.SelectedCellValue(RowIndex, "TableID")
            Dim CA_LearningAimRef As String = Me.ExtendedDataGridView1.SelectedCellValue(RowIndex, "CA_LearningAimRef")
            Dim LearningAimRef As String = Me.ExtendedDataGridView1.SelectedCellValue(RowIndex, "LearningAimRef")

            ' Only positive IDs go on. Otherwise the click does nothing.
            If ID > 0 Then

                ' Rows sourced from vLearningAim_CA_National are refused, so only the other
                ' mapping tables reach the delete.
                If TableName = "vLearningAim_CA_National" Then
                    MsgBox("You cannot remove a DfE Mapping.", MsgBoxStyle.Exclamation, "OneGrade")
                Else

                    If MsgBox("Are you sure you want to delete this record (" & CA_LearningAimRef & ", " & LearningAimRef & ") - " & TableName & "?" & vbNewLine & _
                              "This CA_LearningAimRef will be removed from all related enrolment records for all Academic Years to which it is mapped.", MsgBoxStyle.OkCancel + MsgBoxStyle.Question, "Delete?") = MsgBoxResult.Ok Then

                        ' The delete targets the row's own table and its TableID. The grid's ID is
                        ' used only for the check above.
                        If (DeleteRecord(TableID, TableName)) Then  'executes delete as a parameterised sql command

                            'We need to select the appropriate (Latest) linking record that involves the CA_LearningAimRef and merely revalidate the CA_LearningAimRef field value.
                            'In doing so, the correct CA_LearningAimRef field value will be reset and that CA_LearningAimRef will be associated to a qualification based on
                            'current QualificationMapping realtionships.  If there is no link, an empty value will be set for the CA_LearningAimRef field against Enrolment records
                            'that are assigned the CA_LearningAimRef that just got unmapped.

                            'SO - following the deletion of an existing CA_LearningAim link, all of the enrolment records having the CA_LearningAimRef for all Academic Years
                            'need to be revalidated.
                            'We firstly need to reset the grades associated to the enrolment records for the unmapped qual to the original grade..
                            '   Do this by selecting the Enrolment records and setting the Grade field to the OriginalGrade.
                            'Then we'll call sp_Run_MapEnrolmentwithCA_LearningAim_forallAcYrs

                            Me.TimerDisplay.Interval = 4000
                            Me.lblSaveInfo.Text = "The record was deleted successfully"
                            Me.lblSaveInfo.Visible = True
                            ' Enabling starts the 4000 ms countdown, after which the tick hides
                            ' the label.
                            Me.TimerDisplay.Enabled = True


                            'Adjust Enrolments
                            'Need to now search for all the records that reference the
                            'CA_LearningAim codes and reset grades / revalidate the CA_LearningAim field values.

                            Dim failMsg As String = ""
                            ' The mapping procedure runs only if the grade reset succeeded. If the
                            ' reset failed, failMsg stays empty, so only the reset error is shown,
                            ' and the delete already made is not undone.
                            If (ResetEnrolmentGrades(CA_LearningAimRef)) Then
                                failMsg = EnrolmentMapping.Run_sp_Run_MapEnrolmentwithCA_LearningAim_forallAcYrs()
                            End If

                            If Len(failMsg) > 0 Then
                                ErrMsgbox.Show(failMsg, failMsg)
                            End If

                            ' The grid is reloaded first, so RowIndex, taken before the delete, is
                            ' applied to the list without the removed row.
                            Me.ExtendedDataGridView1.RefreshGrid()
                            Me.ExtendedDataGridView1.SelectRowIndexAfterDelete(RowIndex)

                            If FormHandler.IsFormOpen(Enrolment) Then
                                If Not FormHandler.IsFormOpen(Enrolment_Details) Then 'so form is open and no record has been added
                                    'this is important to avoid row movement when a record is stored
                                    'so to avoid this, call RefreshGrid() unless this event is raised by a record save
                                    Enrolment.GridRefresh()
                                End If
                            End If

                        End If
                    End If
                End If
            End If

        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try

    End Sub


    Private Function DeleteRecord(ByVal TableID As Integer, ByVal TableName As String) As Boolean


        Dim blnSuccess As Boolean = False


        Dim myDBConnectionString As New DBConnectionString
        Dim myString As String = myDBConnectionString.DatabaseConnectionString

        If myDBConnectionString.ConnectionOK Then
            ' The check below accepts a bare name or one schema-qualified name. For example
            ' "dbo.MapTable" passes, while brackets, spaces or a third part fail. On failure False
            ' is returned before any connection is opened.
            Dim myConnection As SqlClient.SqlConnection

            'the table name cannot be passed as a parameter, so only plain identifiers are accepted
            If TableName Is Nothing OrElse Not System.Text.RegularExpressions.Regex.IsMatch(TableName, "^[A-Za-z0-9_]+(\.[A-Za-z0-9_]+)?$") Then
                ErrMsgbox.Show("There was a problem removing the record.  " & vbNewLine & vbNewLine & "Invalid table name.", "")
                Return blnSuccess
            End If

            Try

                myConnection = New SqlClient.SqlConnection(myString)

                Using myConnection
                    Using myDeleteCommand As New SqlClient.SqlCommand("DELETE FROM " & TableName & " WHERE ID = @TableID", myConnection)

                        myDeleteCommand.Parameters.Add("@TableID", SqlDbType.Int)
                        myDeleteCommand.Parameters("@TableID").Value = TableID

                        myDeleteCommand.CommandType = CommandType.Text

                        'open connection
                        myConnection.Open()

                        myDeleteCommand.ExecuteNonQuery()

                        'close connection
                        myConnection.Close()

                    End Using
                End Using


                ' True once ExecuteNonQuery returns, whether or not a row was removed.
                blnSuccess = True

            Catch ex As Exception
                ErrMsgbox.Show("There was a problem removing the record.  " & vbNewLine & vbNewLine & ex.Message, ex.StackTrace)
            Finally

            End Try

        End If

        Return blnSuccess

    End Function

    Private Function ResetEnrolmentGrades(ByVal CA_LearningAimRef As String) As Boolean


        Dim blnSuccess As Boolean = False

        Dim myDBConnectionString As New DBConnectionString
        Dim myString As String = myDBConnectionString.DatabaseConnectionString

        ' When the connection check fails, False is returned without a message, and the mapping
        ' procedure is then skipped.
        If myDBConnectionString.ConnectionOK Then
            Dim myConnection As SqlClient.SqlConnection

            Try

                myConnection = New SqlClient.SqlConnection(myString)

                Using myConnection

                    ' Every enrolment carrying this ref is reset, across all academic years. This
                    ' must run before the mapping procedure, which can clear or change
                    ' CA_LearningAimRef, after which these rows could no longer be found by the
                    ' old ref.
                    Using myUpdateCommand As New SqlClient.SqlCommand("UPDATE Enrolment SET Grade = OriginalGrade WHERE Enrolment.CA_LearningAimRef = @CA_LearningAimRef", myConnection)

                        myUpdateCommand.Parameters.Add("@CA_LearningAimRef", SqlDbType.VarChar)

                        myUpdateCommand.Parameters("@CA_LearningAimRef").Value = CA_LearningAimRef

                        myUpdateCommand.CommandType = CommandType.Text

                        'open connection
                        myConnection.Open()

                        myUpdateCommand.ExecuteNonQuery()

                        'close connection
                        myConnection.Close()

                    End Using
                End Using
                ' This is set even when no enrolment matched, so a ref with no enrolments still
                ' lets the mapping procedure run.
                blnSuccess = True

            Catch ex As Exception
                ErrMsgbox.Show("There was a problem resetting the Enrolment grades.  " & vbNewLine & vbNewLine & ex.Message, ex.StackTrace)
            Finally

            End Try

        End If

        Return blnSuccess

    End Function

    Friend WithEvents TimerDisplay As New System.Windows.Forms.Timer
    Private Sub TimerDisplay_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TimerDisplay.Tick

        ' Disabling on the first tick makes the timer fire once per delete.
        Me.TimerDisplay.Enabled = False
        Me.lblSaveInfo.Visible = False

    End Sub

End Class
