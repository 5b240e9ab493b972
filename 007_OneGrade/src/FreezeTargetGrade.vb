''' <summary>
''' Lists student learning aims from the vFreezeTargetGradeForFutureYears view, filtered by an
''' academic year picked in a combo box, and lets the user mark or unmark them as frozen. The
''' constructor fills the year list first and then binds the grid, so the grid's first filter uses
''' the preselected year; a user change of year rebinds the grid. The Set and Un-Set buttons take a
''' table of year, student and aim rows from the grid, then insert or delete matching rows in
''' FreezeTargetGradeForFutureYears one at a time. After that they refresh the grid so the frozen
''' state shown is current.
''' </summary>
Public Class FreezeTargetGrade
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
            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
            ' Must run before LoadGrid, because LoadGrid builds its filter from
            ' cboAcademicYearID.SelectedValue, which only has a value once the year list is bound
            ' and the current year selected.
            Load_cboAcademicYearID()
            LoadGrid()
        Catch ex As Exception

        Finally
            System.Windows.Forms.Cursor.Current = Cursors.Default
        End Try
    End Sub


    Private Sub LoadGrid()
        Dim AcademicYearIDFilterCriteria As String = ""

        ' A null selection, as when no visible years came back, leaves the criteria empty, so the
        ' grid is bound with no WHERE clause and shows every year.
        If IsNothing(cboAcademicYearID.SelectedValue) Then
            AcademicYearIDFilterCriteria = ""
        Else
            ' The value is embedded as a quoted SQL literal, so single quotes are doubled; for
            ' example O'Neil becomes 'O''Neil'.
            AcademicYearIDFilterCriteria = "'" & cboAcademicYearID.SelectedValue.ToString.Replace("'", "''") & "'"
        End If

        Try
            'DataGrid
            Dim DSCS As New DataSourceColumnSpecification
            ExtendedDataGridView1.DataSource = "vFreezeTargetGradeForFutureYears"
            ExtendedDataGridView1.ColumnArrayList = DSCS.vFreezeTargetGradeForFutureYearsColumnList
            ' Empty criteria clears any earlier filter rather than leaving the previous year's
            ' WHERE clause in place.
            If Len(AcademicYearIDFilterCriteria) = 0 Then
                ExtendedDataGridView1.WhereClause = ""
            Else
                ExtendedDataGridView1.WhereClause = " AcademicYearID = " & AcademicYearIDFilterCriteria
            End If
            ExtendedDataGridView1.DefaultSortOrder = "AcademicYearID ASC, StudentRef ASC, LearningAimRef ASC"
            ExtendedDataGridView1.ParentGridForm = Me
            ExtendedDataGridView1.BorderStyle = BorderStyle.None

            ' Called after every property above is set, so the grid binds with this source, column
            ' list, filter and sort.
            ExtendedDataGridView1.BindGrid()
        Catch ex As Exception
            ErrMsgBox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    Private Sub btnSet_Click(sender As Object, e As EventArgs) Handles btnSet.Click
        Try
            ' Nothing is read or written unless the user answers OK.
            If MsgBox("Set All visible rows to IsFrozen = 'Y'?", vbOKCancel + vbQuestion, ApplicationName) = MsgBoxResult.Ok Then
                Cursor.Current = Cursors.WaitCursor
                Dim dt As New DataTable
                ' Rows are read by position, with column 0 as year, column 1 as student and column
                ' 2 as aim, so the grid must supply them in that order.
                dt = ExtendedDataGridView1.GetListofStudentLearningAimsToFreeze
                Insert_FreezeTargetGradeForFutureYears(dt)
                ' Rebinds so the grid shows the rows just written.
                ExtendedDataGridView1.RefreshGrid()
            End If
        Catch ex As Exception
            ErrMsgBox.Show(ex.Message, ex.StackTrace)
        Finally
            Cursor.Current = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Returns True only when every row was processed without an exception; an empty table returns
    ''' True with no database calls, and a failed connection check returns False with nothing done.
    ''' </summary>
    Private Function Insert_FreezeTargetGradeForFutureYears(ByVal dt As DataTable) As Boolean
        Dim ok As Boolean = False
        Dim AcademicYearID As String = ""
        Dim StudentRef As String = ""
        Dim LearningAimRef As String = ""

        Dim DBCS As New DBConnectionString
        Dim dbConnection As String = DBCS.DatabaseConnectionString
        If DBCS.ConnectionOK = False Then
        Else
            Try

                ' Each row opens and closes its own connection with no transaction, so an
                ' exception stops the loop with earlier rows already inserted and later rows
                ' untouched.
                For i As Integer = 0 To dt.Rows.Count - 1
                    AcademicYearID = dt.Rows(i).Item(0).ToString
                    StudentRef = dt.Rows(i).Item(1).ToString
                    LearningAimRef = dt.Rows(i).Item(2).ToString

                    Using conn As New System.Data.SqlClient.SqlConnection(dbConnection)
                        ' The NOT EXISTS guard skips a year, student and aim triple that is
                        ' already stored, so pressing Set twice on the same rows adds nothing the
                        ' second time.
                        Using comm As New System.Data.SqlClient.SqlCommand("INSERT FreezeTargetGradeForFutureYears (AcademicYearID, StudentRef, LearningAimRef) " &
                                                                        "SELECT AcademicYearID = @AcademicYearID, StudentRef = @StudentRef, LearningAimref = @LearningAimRef " &
                                                                        "WHERE NOT EXISTS (SELECT ID FROM FreezeTargetGradeForFutureYears F WHERE F.AcademicYearID = @AcademicYearID AND F.StudentRef = @StudentRef AND F.LearningAimRef = @LearningAimRef) ", conn)

                            ' Values go in as VarChar parameters, so they need no quoting, unlike
                            ' the year filter built in LoadGrid.
                            comm.Parameters.Add("@AcademicYearID", SqlDbType.VarChar)
                            comm.Parameters("@AcademicYearID").Value = AcademicYearID

                            comm.Parameters.Add("@StudentRef", SqlDbType.VarChar)
                            comm.Parameters("@StudentRef").Value = StudentRef

                            comm.Parameters.Add("@LearningAimRef", SqlDbType.VarChar)
                            comm.Parameters("@LearningAimRef").Value = LearningAimRef

                            comm.CommandType = CommandType.Text

                            conn.Open()
                            comm.ExecuteNonQuery()
                            conn.Close()

                        End Using
                    End Using
                Next

                ok = True

            Catch ex As Exception
                ' The error is shown here and ok stays False; the exception does not reach
                ' btnSet_Click.
                ErrMsgBox.Show("There was a problem inserting the record into FreezeTargetGradeForFutureYears." & Constants.vbCrLf & ex.Message, ex.StackTrace)
            Finally

            End Try
        End If

        Return ok

    End Function

    ''' <summary>
    ''' Mirrors btnSet_Click, using the same grid table but deleting instead of inserting.
    ''' </summary>
    Private Sub btnUnSet_Click(sender As Object, e As EventArgs) Handles btnUnSet.Click
        Try
            If MsgBox("Un-Set All visible rows to IsFrozen = 'N'?", vbOKCancel + vbQuestion, ApplicationName) = MsgBoxResult.Ok Then
                Cursor.Current = Cursors.WaitCursor
                Dim dt As New DataTable
                dt = ExtendedDataGridView1.GetListofStudentLearningAimsToFreeze
                Call UnSet(dt)
                ExtendedDataGridView1.RefreshGrid()
            End If
        Catch ex As Exception
            ErrMsgBox.Show(ex.Message, ex.StackTrace)
        Finally
            Cursor.Current = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Deletes every stored row matching each year, student and aim triple; a triple with no stored
    ''' row affects nothing, so repeating Un-Set is harmless. The return value follows the same
    ''' rules as Insert_FreezeTargetGradeForFutureYears.
    ''' </summary>
    Private Function UnSet(ByVal dt As DataTable) As Boolean
        Dim ok As Boolean = False
        Dim AcademicYearID As String = ""
        Dim StudentRef As String = ""
        Dim LearningAimRef As String = ""
        Dim DBCS As New DBConnectionString
        Dim dbConnection As String = DBCS.DatabaseConnectionString

        If DBCS.ConnectionOK = False Then
        Else
            Try

                ' As with inserts, each row runs on its own connection, so a failure partway
                ' leaves earlier deletions in place.
                For i As Integer = 0 To dt.Rows.Count - 1
                    AcademicYearID = dt.Rows(i).Item(0).ToString
                    StudentRef = dt.Rows(i).Item(1).ToString
                    LearningAimRef = dt.Rows(i).Item(2).ToString

                    Using conn As New System.Data.SqlClient.SqlConnection(dbConnection)
                        Using comm As New System.Data.SqlClient.SqlCommand("DELETE FROM FreezeTargetGradeForFutureYears WHERE AcademicYearID = @AcademicYearID AND StudentRef = @StudentRef AND LearningAimref = @LearningAimRef", conn)

                            comm.Parameters.Add("@AcademicYearID", SqlDbType.VarChar)
                            comm.Parameters("@AcademicYearID").Value = AcademicYearID

                            comm.Parameters.Add("@StudentRef", SqlDbType.VarChar)
                            comm.Parameters("@StudentRef").Value = StudentRef

                            comm.Parameters.Add("@LearningAimRef", SqlDbType.VarChar)
                            comm.Parameters("@LearningAimRef").Value = LearningAimRef

                            comm.CommandType = CommandType.Text

                            conn.Open()
                            comm.ExecuteNonQuery()
                            conn.Close()

                        End Using
                    End Using
                Next

                ok = True

            Catch ex As Exception
                ErrMsgBox.Show("There was a problem removing the record from FreezeTargetGradeForFutureYears." & Constants.vbCrLf & ex.Message, ex.StackTrace)
            Finally

            End Try
        End If

        Return ok

    End Function
    Private Sub Load_cboAcademicYearID()

        'we load the datasource directly
        Dim DBCS As New DBConnectionString
        Dim dbConnection As String = DBCS.DatabaseConnectionString

        If DBCS.ConnectionOK = False Then
        Else
            Try
                ' Only years flagged Visible are offered, ordered by the [Order] column rather
                ' than by the year value.
                Dim sqlstring As String = "SELECT AcademicYearID FROM AcademicYear WHERE Visible = 1 ORDER BY [Order] "
                Dim dt As New DataTable
                Using conn As New System.Data.SqlClient.SqlConnection(dbConnection)
                    conn.Open()
                    Using comm As New System.Data.SqlClient.SqlCommand(sqlstring, conn)
                        Dim reader As SqlClient.SqlDataReader = comm.ExecuteReader
                        dt.Load(reader)
                        ' ValueMember and DisplayMember are set before DataSource so the binding
                        ' picks up AcademicYearID for both the stored value and the shown text.
                        cboAcademicYearID.ValueMember = "AcademicYearID"
                        cboAcademicYearID.DisplayMember = "AcademicYearID"
                        cboAcademicYearID.DataSource = dt
                    End Using
                End Using

                ' The current academic year comes from a database function evaluated on the
                ' server's date, not the client clock.
                Dim cYear As String = SQLData.GetSingleSQLStringValue("SELECT dbo.GetAcademicYearFromDate(GetDate())")
                ' A blank result leaves whatever item the binding selected by default.
                If Not String.IsNullOrWhiteSpace(cYear) Then
                    cboAcademicYearID.SelectedValue = cYear
                End If
            Catch ex As Exception
                ErrMsgBox.Show("There was a problem connecting to the SQL Server Database." & Constants.vbCrLf & ex.Message, ex.StackTrace)
            Finally

            End Try
        End If
    End Sub

    ''' <summary>
    ''' SelectionChangeCommitted is raised only by user changes, so setting SelectedValue in
    ''' Load_cboAcademicYearID does not cause an extra LoadGrid during construction.
    ''' </summary>
    Private Sub cboAcademicYearID_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles cboAcademicYearID.SelectionChangeCommitted
        Try
            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
            'Repopulate DataGrid
            LoadGrid()
        Catch ex As Exception

        Finally
            System.Windows.Forms.Cursor.Current = Cursors.Default
        End Try
    End Sub

    Friend WithEvents TimerDisplay As New Timer
    ''' <summary>
    ''' Acts once per start: the first tick disables the timer and hides lblSaveInfo.
    ''' </summary>
    Private Sub TimerDisplay_Tick(sender As Object, e As EventArgs) Handles TimerDisplay.Tick
        TimerDisplay.Enabled = False
        lblSaveInfo.Visible = False
    End Sub

End Class
