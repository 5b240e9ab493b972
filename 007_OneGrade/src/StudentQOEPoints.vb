' A Windows Forms screen that lists student learning-aim points from the view
' vStudentEntryLearningAimPoints. It lets the user delete one record, delete every record for an
' academic year, or run a stored procedure that fills missing points with averages for a chosen
' year. The constructor sets up the grid and fills two year drop-downs. Each database method
' builds its own connection from DBConnectionString and does nothing unless ConnectionOK is true.
' A successful change shows lblSaveInfo, starts TimerDisplay to hide it after 4000 ms, and
' refreshes the grid.
Imports System.Data.SqlClient

Public Class StudentQOEPoints

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()
        Try
            ' The wait cursor covers grid binding and both combo loads, and the Finally block
            ' restores it even if any of them throws.
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
            Dim DSCSpec As New DataSourceColumnSpecification
            ' The view name, column list, sort order and parent form are all assigned before
            ' BindGrid, so the grid binds with the complete configuration.
            Me.ExtendedDataGridView1.DataSource = "vStudentEntryLearningAimPoints"
            Me.ExtendedDataGridView1.ColumnArrayList = DSCSpec.vStudentEntryLearningAimPointsColumnList
            Me.ExtendedDataGridView1.DefaultSortOrder = "AcademicYearID DESC, Surname, Forenames, DOB "
            Me.ExtendedDataGridView1.ParentGridForm = Me
            Me.ExtendedDataGridView1.BorderStyle = BorderStyle.None

            Me.ExtendedDataGridView1.BindGrid()

            ' The first list holds only years that already have points rows (joined through
            ' Student). The second holds years present in EstActVA, which is the source used for
            ' generation.
            Load_cboAcademicYearID()
            Load_cboAcademicYearID_Generate()

        Catch ex As Exception
            ' A failure here is reported and swallowed, so the form still opens, possibly with an
            ' empty grid or empty lists.
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        Finally
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        End Try

    End Sub

    Private Sub DrawRect(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        Using myPen As New System.Drawing.Pen(System.Drawing.Color.Black, 3)
            ' The rectangle is fixed at 800 by 800 from the top-left corner and is redrawn on
            ' every Paint. It does not follow the form's actual size.
            Dim bounds As Rectangle = New Rectangle(0, 0, 800, 800)

            e.Graphics.DrawRectangle(myPen, bounds)
        End Using
    End Sub


    Private Sub btnDelete_Click(sender As Object, e As EventArgs) Handles btnDelete.Click
        Try
            ' The row position is captured before deleting so SelectRowIndexAfterDelete can
            ' reselect a nearby row once the grid has been refreshed.
            Dim RowIndex As Integer = ExtendedDataGridView1.SelectedRowIndex
            Dim RecID As Integer = ExtendedDataGridView1.SelectedRecordID

            ' The description is fetched before the ID check, so the lookup also runs when no
            ' valid record is selected. It is only used in the confirmation text.
            Dim RecDescrip As String = SQLData.GetSingleSQLStringValue("SELECT ISNULL(Forenames,'') + ', ' + ISNULL(Surname,'') + ' - ' + ISNULL(StudentRef,'') FROM vStudentEntryLearningAimPoints WHERE ID = " & RecID.ToString)

            ' Only a positive record ID continues to the prompt. Zero or negative IDs fall through
            ' silently.
            If (Not RecID <= 0) Then
                If MsgBox("Are you sure you want to delete this record (" & RecDescrip & ")?",
                          vbQuestion Or MsgBoxStyle.OkCancel,
                          "Delete?") = MsgBoxResult.Ok Then
                    ' The grid is refreshed only when DeleteRecord reports success. On failure the
                    ' error has already been shown inside DeleteRecord.
                    If DeleteRecord(RecID) Then
                        Me.TimerDisplay.Interval = 4000
                        Me.lblSaveInfo.Text = "The record was deleted successfully"
                        Me.lblSaveInfo.Visible = True
                        Me.TimerDisplay.Enabled = True
                        Me.ExtendedDataGridView1.RefreshGrid()
                        ExtendedDataGridView1.SelectRowIndexAfterDelete(RowIndex)
                    End If
                End If
            End If
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Returns True when the DELETE runs without an exception. The affected row count is not
    ''' examined, so an ID with no matching row still yields True. Returns False without a message
    ''' when ConnectionOK is false.
    ''' </summary>
    Private Function DeleteRecord(ID As Integer) As Boolean
        Dim blnSuccessfulDelete As Boolean = False

        Dim SQL As String
        Dim dbConnectionString As String

        Dim dbConnectionStringObj As New DBConnectionString
        dbConnectionString = dbConnectionStringObj.DatabaseConnectionString

        If dbConnectionStringObj.ConnectionOK Then
            Try

                SQL = "DELETE FROM StudentEntryLearningAimPoints WHERE ID = @ID"

                Using cn As New SqlClient.SqlConnection(dbConnectionString)
                    Using cmd As New SqlClient.SqlCommand(SQL, cn)
                        ' The ID is passed as a typed Int parameter rather than concatenated into
                        ' the SQL text.
                        cmd.Parameters.Add("@ID", SqlDbType.Int)
                        cmd.Parameters("@ID").Value = ID
                        cmd.CommandType = CommandType.Text
                        cn.Open()
                        cmd.ExecuteNonQuery()
                        cn.Close()

                    End Using
                End Using

                ' This is reached only if opening the connection and executing the command both
                ' succeeded.
                blnSuccessfulDelete = True

            Catch ex As Exception
                ErrMsgbox.Show("There was a problem removing the record.  " & vbCrLf _
                               & ex.Message, ex.StackTrace)
            Finally
            End Try
        End If

        Return blnSuccessfulDelete

    End Function

    ''' <summary>
    ''' Fills the deletion year list with each distinct Student.AcademicYearID that has at least one
    ''' StudentEntryLearningAimPoints row, in ascending order. It is called again after generation
    ''' because new points rows can add years.
    ''' </summary>
    Private Sub Load_cboAcademicYearID()
        Dim SQL As String
        Dim dbConnectionString As String

        Dim dbConnectionStringObj As New DBConnectionString
        dbConnectionString = dbConnectionStringObj.DatabaseConnectionString

        If dbConnectionStringObj.ConnectionOK Then
            Try
                SQL = "SELECT DISTINCT Student.AcademicYearID " _
                    & "FROM Student " _
                    & "INNER JOIN StudentEntryLearningAimPoints ON Student.ID = StudentEntryLearningAimPoints.StudentID " _
                    & "ORDER BY Student.AcademicYearID "

                Using cn As New SqlClient.SqlConnection(dbConnectionString)
                    cn.Open()
                    Using cmd As New SqlClient.SqlCommand(SQL, cn)

                        Dim dr As SqlClient.SqlDataReader = cmd.ExecuteReader
                        Dim dt As New DataTable
                        ' The reader is loaded fully into a DataTable, so the combo binds to
                        ' in-memory data that stays valid after the connection closes.
                        dt.Load(dr)

                        Me.cboAcademicYearID.ValueMember = "AcademicYearID"
                        Me.cboAcademicYearID.DisplayMember = "AcademicYearID"
                        ' ValueMember and DisplayMember are set before DataSource so the combo
                        ' binds straight to the AcademicYearID column.
                        Me.cboAcademicYearID.DataSource = dt

                    End Using
                End Using


            Catch ex As Exception
                ErrMsgbox.Show("There was a problem connecting to the SQL Server Database." & vbNewLine & ex.Message, ex.StackTrace)
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Same pattern as Load_cboAcademicYearID, but the years come from EstActVA. Generation can
    ''' therefore target a year that has no points rows yet.
    ''' </summary>
    Private Sub Load_cboAcademicYearID_Generate()
        Dim SQL As String
        Dim dbConnectionString As String

        Dim dbConnectionStringObj As New DBConnectionString
        dbConnectionString = dbConnectionStringObj.DatabaseConnectionString

        If dbConnectionStringObj.ConnectionOK Then
            Try
                SQL = "SELECT DISTINCT EstActVA.AcademicYearID " _
                    & "FROM EstActVA " _
                    & "ORDER BY EstActVA.AcademicYearID "

                Using cn As New SqlClient.SqlConnection(dbConnectionString)
                    cn.Open()
                    Using cmd As New SqlClient.SqlCommand(SQL, cn)

                        Dim dr As SqlClient.SqlDataReader = cmd.ExecuteReader
                        Dim dt As New DataTable
                        dt.Load(dr)

                        Me.cboAcademicYearID_Generate.ValueMember = "AcademicYearID"
                        Me.cboAcademicYearID_Generate.DisplayMember = "AcademicYearID"
                        Me.cboAcademicYearID_Generate.DataSource = dt

                    End Using
                End Using


            Catch ex As Exception
                ErrMsgbox.Show("There was a problem connecting to the SQL Server Database." & vbNewLine & ex.Message, ex.StackTrace)
            End Try
        End If

    End Sub


    ''' <summary>
    ''' One timer is shared by every success message. Each success path sets Interval to 4000 and
    ''' enables it; the Tick handler disables it and hides the label.
    ''' </summary>
    Friend WithEvents TimerDisplay As New Timer
    Private Sub TimerDisplay_Tick(sender As Object, e As EventArgs) Handles TimerDisplay.Tick
        'Remove Information message after countdown time reached:
        Me.TimerDisplay.Enabled = False
        Me.lblSaveInfo.Visible = False
    End Sub

    Private Sub btnDeleteByYear_Click(sender As Object, e As EventArgs) Handles btnDeleteByYear.Click

        ' GetSelectedAcYrID returns an error message rather than the year. An empty string means
        ' the selection is usable.
        If Len(GetSelectedAcYrID) = 0 Then
            If MsgBox("Are you sure you want to delete all records for the selected Academic Year (" & cboAcademicYearID.SelectedValue & ")?",
                      vbQuestion Or MsgBoxStyle.OkCancel,
                      "Delete?") = MsgBoxResult.Ok Then
                ' SelectedValue is passed to a String parameter. The year then goes to SQL as a
                ' VarChar and is matched against Student.AcademicYearID.
                If DeleteRecordsForAcademicYear(cboAcademicYearID.SelectedValue) Then
                    'Set up timer to display message after screen is refreshed:
                    Me.TimerDisplay.Interval = 4000
                    Me.lblSaveInfo.Text = "The records were deleted successfully"
                    Me.lblSaveInfo.Visible = True
                    Me.TimerDisplay.Enabled = True
                    ' Neither combo list is reloaded here, so a year whose rows were all deleted
                    ' remains selectable until the form is reopened or generation reloads it.
                    Me.ExtendedDataGridView1.RefreshGrid()
                End If
            End If
        Else
            MsgBox(GetSelectedAcYrID, MsgBoxStyle.Information, "Delete")
        End If

    End Sub

    ''' <summary>
    ''' Rejects both a missing selection and a value that is empty or only whitespace, and returns
    ''' the same prompt text for either case.
    ''' </summary>
    Private Function GetSelectedAcYrID() As String
        Dim strErr As String = ""

        If IsNothing(cboAcademicYearID.SelectedValue) Then
            strErr = strErr & "Please select an Academic Year from the list."
        ElseIf String.IsNullOrWhiteSpace(cboAcademicYearID.SelectedValue.ToString) Then 'May return true if just spaces present
            strErr = strErr & "Please select an Academic Year from the list."
        End If

        GetSelectedAcYrID = strErr

    End Function

    ''' <summary>
    ''' Same success rules as DeleteRecord: True means the command raised no exception, not that any
    ''' rows were removed.
    ''' </summary>
    Private Function DeleteRecordsForAcademicYear(AcademicYearID As String) As Boolean
        Dim blnSuccessfulDelete As Boolean = False

        Dim SQL As String
        Dim dbConnectionString As String

        Dim dbConnectionStringObj As New DBConnectionString
        dbConnectionString = dbConnectionStringObj.DatabaseConnectionString

        If dbConnectionStringObj.ConnectionOK Then
            Try

                ' This is T-SQL's DELETE with a FROM join. Only StudentEntryLearningAimPoints rows
                ' are removed, namely those whose student is in the given year; Student rows are
                ' untouched.
                SQL = "DELETE StudentEntryLearningAimPoints " _
                    & "FROM StudentEntryLearningAimPoints " _
                    & "INNER JOIN Student ON StudentEntryLearningAimPoints.StudentID = Student.ID " _
                    & "WHERE Student.AcademicYearID = @AcademicYearID"

                Using cn As New SqlClient.SqlConnection(dbConnectionString)
                    Using cmd As New SqlClient.SqlCommand(SQL, cn)
                        cmd.Parameters.Add("@AcademicYearID", SqlDbType.VarChar)
                        cmd.Parameters("@AcademicYearID").Value = AcademicYearID
                        cmd.CommandType = CommandType.Text
                        cn.Open()
                        cmd.ExecuteNonQuery()
                        cn.Close()

                    End Using
                End Using

                blnSuccessfulDelete = True

            Catch ex As Exception
                ErrMsgbox.Show("There was a problem removing the record.  " & vbCrLf _
                               & ex.Message, ex.StackTrace)
            Finally
            End Try
        End If

        Return blnSuccessfulDelete

    End Function

    ''' <summary>
    ''' The year check here only tests for Nothing.
    ''' Run_sp_Populate_StudentEntryLearningAimPoints_Avg reports failures as returned text rather
    ''' than by throwing, so strError decides which outcome is shown.
    ''' </summary>
    Private Sub btnGenerateAvgPoints_Click(sender As Object, e As EventArgs) Handles btnGenerateAvgPoints.Click
        Dim strError As String = ""

        If IsNothing(cboAcademicYearID_Generate.SelectedValue) Then
            MsgBox("Please select an Academic Year from the list.", MsgBoxStyle.Information, "Generate Average QOE")
            Exit Sub
        End If

        If MsgBox("For students with no QOE Points, this will generate QOE Points for students based upon the average " _
                  & "Imported QOE / QOE Points scores of other students.  Average QOE Points will be calculated based on " _
                  & "other students QOE scores sharing the same Learning Aims appearing in the Estimated vs Actual screen.  " _
                  & "Therefore, please ensure that the Summary has been run recently.  Re-run the Summary when this process has " _
                  & "completed.  This may take a few minutes." & vbNewLine & vbNewLine _
                  & "Generate QOE Points for Academic Year " & cboAcademicYearID_Generate.SelectedValue.ToString & "?",
                          vbInformation Or MsgBoxStyle.OkCancel,
                          "Generate Average QOE") = MsgBoxResult.Ok Then
            Try
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
                strError = Run_sp_Populate_StudentEntryLearningAimPoints_Avg(cboAcademicYearID_Generate.SelectedValue)
                ' A non-empty result is the stored-procedure error text built in the callee,
                ' including the stack trace.
                If Len(strError) > 0 Then MsgBox(strError, MsgBoxStyle.Critical, "Generate Average QOE")

            Catch ex As Exception
                ErrMsgbox.Show(strError & vbNewLine & ex.Message, ex.StackTrace)
                ' Setting strError here means the Finally block will not show the success message
                ' after an unexpected exception.
                strError = ex.Message
            Finally
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
                If Len(strError) = 0 Then
                    'Set up timer to display message after screen is refreshed:
                    Me.TimerDisplay.Interval = 4000
                    Me.lblSaveInfo.Text = "The records were created successfully"
                    Me.lblSaveInfo.Visible = True
                    Me.TimerDisplay.Enabled = True
                End If
                ' The grid is refreshed whether or not generation succeeded.
                Me.ExtendedDataGridView1.RefreshGrid()

                ' Only the deletion list is reloaded, since newly generated rows can introduce a
                ' year that list did not contain. The generation list comes from EstActVA, which
                ' this process does not write to.
                Load_cboAcademicYearID()

            End Try
        End If


    End Sub

    ''' <summary>
    ''' Returns an empty string on success and a message otherwise. Returns an empty string without
    ''' running anything when ConnectionOK is false, and the caller then reports success.
    ''' </summary>
    Private Function Run_sp_Populate_StudentEntryLearningAimPoints_Avg(AcademicYearID As String) As String
        Dim strErr As String = ""

        Dim SQL As String
        Dim dbConnectionString As String

        Dim dbConnectionStringObj As New DBConnectionString
        dbConnectionString = dbConnectionStringObj.DatabaseConnectionString

        If dbConnectionStringObj.ConnectionOK Then
            Try
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

                ' The procedure runs as CommandType.Text with a named parameter, so the year is
                ' still sent as a typed parameter.
                SQL = "EXEC sp_Populate_StudentEntryLearningAimPoints_Avg @AcademicYearID"

                Using cn As New SqlClient.SqlConnection(dbConnectionString)
                    Using cmd As New SqlClient.SqlCommand(SQL, cn)
                        cmd.Parameters.Add("@AcademicYearID", SqlDbType.VarChar)
                        cmd.Parameters("@AcademicYearID").Value = AcademicYearID
                        cmd.CommandType = CommandType.Text
                        ' The timeout comes from the connection settings instead of the command
                        ' default, because the confirmation text warns the run may take a few
                        ' minutes.
                        cmd.CommandTimeout = dbConnectionStringObj.Timeout

                        cn.Open()
                        cmd.ExecuteNonQuery()
                        cn.Close()

                    End Using
                End Using

            Catch ex As Exception
                ' The exception is turned into text rather than rethrown, so the caller's Catch
                ' block is not triggered by database errors.
                strErr = "Problem Generating Average QOE Points (sp_Populate_StudentEntryLearningAimPoints_Avg): " & vbCrLf & ex.Message & vbCrLf & ex.StackTrace
            Finally
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
                dbConnectionStringObj = Nothing
            End Try
        End If

        Return strErr

    End Function

End Class
