''' <summary>
''' Shows the grade mappings from the vQualificationEnrolmentGradeMapping view in an
''' ExtendedDataGridView and lets the user delete the selected mapping. A delete goes through
''' several steps in order: read the selected row, look up the qualification's ID, confirm with the
''' user, delete the row by ID, re-run the grade mapping for that qualification, then refresh this
''' grid and, in some cases, the Enrolment grid. TimerDisplay shows the success label briefly and
''' then hides it.
''' </summary>
Public Class QualificationEnrolmentGradeMapping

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

            Me.ExtendedDataGridView1.DataSource = "vQualificationEnrolmentGradeMapping"
            'not all of the columns are required to appear in the grid; so we need a column list as an arraylist
            Me.ExtendedDataGridView1.ColumnArrayList = dscs.vQualificationEnrolmentGradeMappingColumnList
            Me.ExtendedDataGridView1.DefaultSortOrder = "WholeQualID ASC, OriginalGrade ASC"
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
            Dim WholeQualID As String = Me.ExtendedDataGridView1.SelectedCellValue(RowIndex, "WholeQualID")
            Dim NewGrade As String = Me.ExtendedDataGridView1.SelectedCellValue(RowIndex, "NewGrade")
            Dim OldGrade As String = Me.ExtendedDataGridView1.SelectedCellValue(RowIndex, "OriginalGrade")

            ' Single quotes are doubled so that a WholeQualID containing an apostrophe stays one
            ' SQL literal, e.g. O'Level becomes 'O''Level'. The ID is looked up before the delete
            ' so that it can be passed to the remapping step afterwards.
            Dim mQualID As Integer = SQLData.GetSingleSQLIntegerValue("SELECT ID FROM QualificationLookup WHERE WholeQualID = '" & Replace(WholeQualID, "'", "''") & "'")


            ' If the selected record ID is not positive, no dialog is shown and nothing is
            ' deleted.
            If ID > 0 Then
                If MsgBox("Are you sure you want to delete this record (" & WholeQualID & " - " & OldGrade & "  - " & NewGrade & ") ?" & vbNewLine & _
                          "All Enrolment records mapped to this Qualification whose original grade was equal to the OldGrade and whose current grade is equal to the New grade will have their grades set to their original grade.", MsgBoxStyle.OkCancel + MsgBoxStyle.Question, "Delete?") = MsgBoxResult.Ok Then

                    ' If DeleteRecord returns False, the remapping and refresh steps below are
                    ' skipped, so the enrolment grades are left untouched.
                    If (DeleteRecord(ID)) Then  'executes delete as a parameterised sql command

                        ' The label stays visible for 4000 ms. TimerDisplay_Tick then hides it and
                        ' stops the timer, so the message shows once for each delete.
                        Me.TimerDisplay.Interval = 4000
                        Me.lblSaveInfo.Text = "The record was deleted successfully"
                        Me.lblSaveInfo.Visible = True
                        Me.TimerDisplay.Enabled = True

                        'Need to now search for all the records that reference the
                        'QualID and the old and new grade, and reset those grades to the original grade
                        Dim failMsg As String = ""
                        ' The grade mapping is re-run for the whole qualification rather than for
                        ' only the deleted grade pair. An empty string means success; any text is
                        ' shown as the error.
                        failMsg = EnrolmentMapping.Run_sp_MapEnrolmentGrade_forQualID(mQualID)

                        If Len(failMsg) > 0 Then
                            ErrMsgbox.Show(failMsg, failMsg)
                        End If

                        Me.ExtendedDataGridView1.RefreshGrid()
                        ' RowIndex was captured before the delete, so the selection moves to a
                        ' nearby row in the refreshed grid.
                        Me.ExtendedDataGridView1.SelectRowIndexAfterDelete(RowIndex)

                        ' The Enrolment grid is refreshed only when Enrolment is open and
                        ' Enrolment_Details is not.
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

        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try

    End Sub

    ''' <summary>
    ''' Returns True only if the delete command ran without an exception. A delete that matches no
    ''' row still returns True.
    ''' </summary>
    Private Function DeleteRecord(ByVal ID As Integer) As Boolean


        Dim blnSuccess As Boolean = False

        Dim myDBConnectionString As New DBConnectionString
        Dim myString As String = myDBConnectionString.DatabaseConnectionString

        ' When ConnectionOK is False, this returns False without showing any message.
        If myDBConnectionString.ConnectionOK Then
            Dim myConnection As SqlClient.SqlConnection

            Try

                myConnection = New SqlClient.SqlConnection(myString)

                Using myConnection
                    Using myDeleteCommand As New SqlClient.SqlCommand("DELETE FROM QualificationEnrolmentGradeMapping WHERE ID = @ID", myConnection)

                        myDeleteCommand.Parameters.Add("@ID", SqlDbType.Int)
                        myDeleteCommand.Parameters("@ID").Value = ID

                        myDeleteCommand.CommandType = CommandType.Text

                        'open connection
                        myConnection.Open()

                        myDeleteCommand.ExecuteNonQuery()

                        'close connection
                        myConnection.Close()

                    End Using
                End Using

                ' This is reached only after both Using blocks have finished, so the connection
                ' has already been disposed.
                blnSuccess = True

            Catch ex As Exception
                ErrMsgbox.Show("There was a problem removing the record.  " & vbNewLine & vbNewLine & ex.Message, ex.StackTrace)
            Finally

            End Try

        End If

        Return blnSuccess

    End Function

    ''' <summary>
    ''' The timer belongs to this form instance. Its Tick handler disables it, so each delete gives
    ''' one tick.
    ''' </summary>
    Friend WithEvents TimerDisplay As New System.Windows.Forms.Timer
    Private Sub TimerDisplay_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TimerDisplay.Tick

        Me.TimerDisplay.Enabled = False
        Me.lblSaveInfo.Visible = False

    End Sub

End Class
