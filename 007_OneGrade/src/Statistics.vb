' Builds a statistics screen that summarises qualifications on entry, enrolment mapping, enrolment
' grades and in-year grades for one academic year, and lets the user jump from a selected row to
' the screen where it can be mapped. The constructor fills the academic-year and in-year-point
' combos from the database. The Populate button then reloads, for each ticked section, a summary
' grid and its detail grids. Each grid gets a stored-procedure call string built from the chosen
' year, a report-type number and the four completion-status checkboxes. Each detail grid's
' selection handler caches the key values of the chosen row in fields of its own, and the matching
' Open button later reads those fields to filter StudentQOE, VAMapping or InYear. So a grid must
' be loaded and a row selected before its Open button has a key to pass, and every grid loader
' reads the year combo, so that combo must already hold a value.
Option Explicit On

Imports System.Data.SqlClient

Public Class Statistics
    ''' <summary>
    ''' Row index of the most recent selection in whichever grid raised it; all selection handlers
    ''' overwrite this one shared field, so it only ever reflects the last grid clicked.
    ''' </summary>
    Private SelectedRowIndex As Integer
    ''' <summary>
    ''' StudentRef of the row last selected in QOEDetail, read by btnOpenQOEScreen_Click to filter
    ''' StudentQOE.
    ''' </summary>
    Private mStudentRef As String
    ''' <summary>
    ''' ID of the QOEDetail row last handled; starting at 0 means a first selection that reports ID
    ''' 0 is treated as unchanged and caches nothing.
    ''' </summary>
    Private mLastSelectedStudentID As Integer = 0
    ''' <summary>
    ''' Each detail grid has a cached LearningAimRef plus a last-selected ID, set together in that
    ''' grid's selection handler and read only by that grid's Open button.
    ''' </summary>
    Private mLearningAimRef_EnrGrpByLA As String
    Private mLastSelected_EnrolmentsGroupedByLearningAim_ID As Integer = 0
    Private mLearningAimRef_EnrUnmapped As String
    Private mLastSelected_EnrolmentsUnmapped_ID As Integer = 0
    Private mLearningAimRef_EnrCollegeGeneric As String
    Private mLastSelected_EnrolmentsCollegeGeneric_ID As Integer = 0
    Private mLearningAimRef_EnrGradesGrpByLA As String
    Private mLastSelected_EnrolmentGradesGroupedByLearningAim_ID As Integer = 0
    Private mLearningAimRef_EnrGradesNotMapped As String
    Private mLastSelected_EnrolmentGradesNotMapped_ID As Integer = 0
    ''' <summary>
    ''' The in-year grouped grid caches both CourseCode and InYearPoint, because its Open button
    ''' filters InYear by course and also tells it which point to show.
    ''' </summary>
    Private mCourseCode_InYearGradeGrpByCourse As String
    Private mLastSelected_InYearGroupedByCourse_ID As Integer = 0
    Private mInYearPoint_InYearGradeGrpByCourse As String

    ''' <summary>
    ''' The in-year unmapped grid caches three values (course, point and grade) so its Open button
    ''' can filter InYear down to the exact grade column and value.
    ''' </summary>
    Private mCourseCode_InYearGradesNotMapped As String
    Private mInYearPoint_InYearGradesNotMapped As String
    Private mGrade_InYearGradesNotMapped As String
    Private mLastSelected_InYearGradesNotMapped_ID As Integer = 0

    ''' <summary>
    ''' Both combos are filled here, before the user can press Populate, because every grid loader
    ''' reads cboAcademicYearID and the in-year loaders also read cboInYearPoint.
    ''' </summary>
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Try
            ' Each loader has its own Try, so this outer Catch only sees errors raised outside
            ' those blocks; a failed load leaves that combo empty rather than stopping the form.
            Me.Load_cboAcademicYearID()
            Me.Load_cboInYearPoint()
        Catch ex As Exception
            Call ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try

    End Sub
    ''' <summary>
    ''' Fills the academic-year combo with the visible years in their stored order, then tries to
    ''' preselect the year the database reports as current.
    ''' </summary>
    Private Sub Load_cboAcademicYearID()

        ' When ConnectionOK is False nothing is queried and no message is shown, so the combo
        ' stays empty.
        Dim mDBConnectionString As New DBConnectionString
        Dim mConnectionString As String = mDBConnectionString.DatabaseConnectionString

        If mDBConnectionString.ConnectionOK Then

            Try
                Dim strSelect As String = "SELECT AcademicYearID FROM AcademicYear WHERE Visible = 1 ORDER BY [Order] "

                Using sqlConnection As New SqlConnection(mConnectionString)

                    sqlConnection.Open()
                    Using sqlCommand As SqlCommand = New SqlCommand(strSelect, sqlConnection)
                        ' DataTable.Load reads the whole result set from the reader, so the table
                        ' is complete before the connection is closed at End Using.
                        Dim sqlDataReader As SqlDataReader = sqlCommand.ExecuteReader
                        Dim DataTable As System.Data.DataTable = New System.Data.DataTable
                        DataTable.Load(sqlDataReader)
                        ' Value and display members are set before DataSource so the combo binds
                        ' to the AcademicYearID column as soon as the table is attached.
                        Me.cboAcademicYearID.ValueMember = "AcademicYearID"
                        Me.cboAcademicYearID.DisplayMember = "AcademicYearID"
                        Me.cboAcademicYearID.DataSource = DataTable
                    End Using
                End Using

                ' The current year comes from the server-side function dbo.GetAcademicYearFromDate
                ' applied to the server's GetDate(), not from the client clock.
                Dim mCurrentAcademicYearID As String = SQLData.GetSingleSQLStringValue("SELECT dbo.GetAcademicYearFromDate(GetDate())")
                ' If the function returns nothing usable, the combo keeps the first bound row,
                ' which is the lowest [Order] among visible years.
                If Not String.IsNullOrWhiteSpace(mCurrentAcademicYearID) Then
                    Me.cboAcademicYearID.SelectedValue = mCurrentAcademicYearID
                End If

            Catch ex As Exception
                ' Errors from the combo query and the current-year lookup both land here, shown as
                ' a database connection problem with the underlying message appended.
                Call ErrMsgbox.Show("There was a problem connecting to the SQL Server Database." & vbNewLine & ex.Message, ex.StackTrace)
            Finally

            End Try
        End If
    End Sub
    ''' <summary>
    ''' Loads the per-student qualifications-on-entry grid by giving the extended grid a call string
    ''' for sp_Stats_QOE with report type 0 (detail), then asking it to bind.
    ''' </summary>
    Private Sub LoadQOEDetailsGrid()
        Try
            ' A fresh DataSourceColumnSpecification is created on each load; only its
            ' Stats_QOEDetailColumnList is used, to tell the grid which columns to show.
            Dim mDataSourceColumnSpecification As New DataSourceColumnSpecification


            Dim sCmd As String = ""
            ' Single quotes in the year are doubled before it is wrapped in quotes, so a year
            ' value Y becomes the first argument 'Y' even if it contains an apostrophe.
            sCmd = "'" & Me.cboAcademicYearID.SelectedValue.ToString.Replace("'", "''") & "'"
            ' The second argument picks the report shape; the same procedure serves
            ' LoadQOESummaryGrid with 1.
            sCmd = sCmd & "," & 0 'report type 0:detail 1:summary
            ' Booleans concatenate as the words True or False, so with Continuing and Withdrawn
            ' ticked the tail is ,True,False,True,False.
            sCmd = sCmd & "," & Me.ChkContinuing.Checked &
                "," & Me.chkComplete.Checked &
                "," & Me.chkWithdrawn.Checked &
                "," & Me.chkOthers.Checked

            ' The procedure name is joined directly to the argument list, giving for example
            ' sp_Stats_QOE'Y',0,True,False,True,False; the grid receives this whole string as its
            ' data source.
            Me.QOEDetail.DataSource = "sp_Stats_QOE" & sCmd

            ' DataSourceType, column list, default sort and parent form are all set before
            ' BindGrid, since BindGrid is the call that uses them.
            Me.QOEDetail.DataSourceType = "Stored Procedure"
            Me.QOEDetail.ColumnArrayList = mDataSourceColumnSpecification.Stats_QOEDetailColumnList
            Me.QOEDetail.DefaultSortOrder = "ID ASC"
            ' ParentGridForm links the grid back to this form, the same way for every grid here.
            Me.QOEDetail.ParentGridForm = Me

            Me.QOEDetail.BorderStyle = BorderStyle.None
            ' BindGrid is called last, after every property above has been assigned.
            Me.QOEDetail.BindGrid()

        Catch ex As Exception
            Call ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub
    ''' <summary>
    ''' Loads the qualifications-on-entry summary by calling the same procedure as
    ''' LoadQOEDetailsGrid with report type 1 and the summary column list.
    ''' </summary>
    Private Sub LoadQOESummaryGrid()
        Try
            Dim mDataSourceColumnSpecification As New DataSourceColumnSpecification


            Dim sCmd As String = ""
            sCmd = "'" & Me.cboAcademicYearID.SelectedValue.ToString.Replace("'", "''") & "'"
            sCmd = sCmd & "," & 1 'report type 0:detail 1:summary
            sCmd = sCmd & "," & Me.ChkContinuing.Checked &
                "," & Me.chkComplete.Checked &
                "," & Me.chkWithdrawn.Checked &
                "," & Me.chkOthers.Checked

            ' Example result: sp_Stats_QOE'Y',1,True,True,False,False when Continuing and Complete
            ' are ticked.
            Me.QOESummary.DataSource = "sp_Stats_QOE" & sCmd

            Me.QOESummary.DataSourceType = "Stored Procedure"
            Me.QOESummary.ColumnArrayList = mDataSourceColumnSpecification.Stats_QOESummaryColumnList
            Me.QOESummary.DefaultSortOrder = "ID ASC"
            Me.QOESummary.ParentGridForm = Me

            Me.QOESummary.BorderStyle = BorderStyle.None
            Me.QOESummary.BindGrid()

        Catch ex As Exception
            Call ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub
    ''' <summary>
    ''' Reloads only the sections whose checkbox is ticked; within each section the summary grid is
    ''' loaded first, then its detail grids.
    ''' </summary>
    Private Sub btnPopulateGrid_Click(sender As Object, e As EventArgs) Handles btnPopulateGrid.Click
        Try
            ' The wait cursor is restored in Finally, so it resets even if a loader throws past
            ' its own handler.
            Cursor.Current = Cursors.WaitCursor
            If Me.chkSummariseQualsOnEntry.Checked Then
                ' Each loader catches and reports its own errors, so one failing grid does not
                ' stop the grids after it from loading.
                Me.LoadQOESummaryGrid()
                Me.LoadQOEDetailsGrid()
            End If
            If Me.chkSummariseEnrolments.Checked Then
                Me.LoadEnrolmentSummaryGrid()
                Me.LoadEnrolmentsGroupedByLearningAimGrid()
                Me.LoadEnrolmentsUnmappedGrid()
                Me.LoadEnrolmentsCollegeGenericGrid()
            End If
            If Me.chkSummariseEnrolmentGrades.Checked Then
                Me.LoadEnrolmentGradeSummaryGrid()
                Me.LoadEnrolmentGradesGroupedByLearningAimGrid()
                Me.LoadEnrolmentGradesUnmappedGrid()
            End If
            ' The in-year section is the only one whose loaders also read cboInYearPoint.
            If Me.chkSummariseInYearGrades.Checked Then
                Me.LoadInYearGradeSummaryGrid()
                Me.LoadInYearGradesGroupedByLearningAimGrid()
                Me.LoadInYearGradesNotMappedGrid()
            End If
        Catch ex As Exception
            Call ErrMsgbox.Show(ex.Message, ex.StackTrace)
        Finally
            Cursor.Current = Cursors.Default
        End Try
    End Sub
    ''' <summary>
    ''' Caches the StudentRef of the selected QOEDetail row so btnOpenQOEScreen_Click can filter
    ''' StudentQOE to that student.
    ''' </summary>
    Private Sub ExtendedDataGridView2_ExtendedGridSelectionChanged(SelectedID As Integer) Handles QOEDetail.ExtendedGridSelectionChanged
        Try
            ' The cell is only re-read when the reported ID differs from the last one, so repeated
            ' events for the same row do nothing.
            If Not mLastSelectedStudentID = SelectedID Then
                mLastSelectedStudentID = SelectedID
                SelectedRowIndex = Me.QOEDetail.SelectedRowIndex
                ' The row index is read from the grid at the moment of the event and used to fetch
                ' the StudentRef cell from that row.
                mStudentRef = Me.QOEDetail.SelectedCellValue(SelectedRowIndex, "StudentRef").ToString

            End If
        Catch ex As Exception
            Call ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub
    ''' <summary>
    ''' Opens StudentQOE in a tab filtered to the student last selected in QOEDetail, for the year
    ''' chosen here.
    ''' </summary>
    Private Sub btnOpenQOEScreen_Click(sender As Object, e As EventArgs) Handles btnOpenQOEScreen.Click
        Try
            ' With an empty QOEDetail the button does nothing, since no row can have been
            ' selected.
            If Me.QOEDetail.RowCount > 0 Then
                Cursor.Current = Cursors.WaitCursor
                Dim mForm As New Form
                ' mForm ends up pointing at the StudentQOE form instance, whose Name is used to
                ' build the key checked below.
                mForm = StudentQOE
                ' The key is the form's Name plus _Details together with the pressed button; only
                ' when that check returns False is the form opened and filtered.
                If Not FormHandler.IsDetailsFormOpen(mForm.Name & "_Details", CType(sender, Button)) Then
                    Main.OpenFormInTab(mForm, "Imported Quals On Entry Data")
                    Dim mSelectedItems As ArrayList = New ArrayList
                    ' The filter is a single condition such as StudentRef = 'AB''1' for a
                    ' StudentRef of AB'1, with quotes doubled as in the grid loaders.
                    mSelectedItems.Add("StudentRef = '" & mStudentRef.ToString.Replace("'", "''") & "'")
                    ' The year is set on the target form before the filter list is applied, the
                    ' same order used by every Open button here.
                    StudentQOE.SetAcademicYear(cboAcademicYearID.SelectedValue.ToString)
                    StudentQOE.ApplyDefaultFiltertoGrid(mSelectedItems)
                End If
                mForm = Nothing
            End If
        Catch ex As Exception
            Call ErrMsgbox.Show(ex.Message, ex.StackTrace)
        Finally
            Cursor.Current = Cursors.Default
        End Try
    End Sub
    ''' <summary>
    ''' Loads the enrolment-mapping summary grid from sp_Stats_EnrolmentMapping with type 1; the
    ''' three detail grids below use the same procedure with types 0, 2 and 3.
    ''' </summary>
    Private Sub LoadEnrolmentSummaryGrid()
        Try
            Dim mDataSourceColumnSpecification As New DataSourceColumnSpecification


            Dim sCmd As String = ""
            sCmd = "'" & Me.cboAcademicYearID.SelectedValue.ToString.Replace("'", "''") & "'"
            sCmd = sCmd & "," & 1 'report type 0:detail 1:summary
            sCmd = sCmd & "," & Me.ChkContinuing.Checked &
                "," & Me.chkComplete.Checked &
                "," & Me.chkWithdrawn.Checked &
                "," & Me.chkOthers.Checked

            ' Example result: sp_Stats_EnrolmentMapping'Y',1,False,True,False,True when Complete
            ' and Others are ticked.
            Me.EnrolmentSummary.DataSource = "sp_Stats_EnrolmentMapping" & sCmd

            Me.EnrolmentSummary.DataSourceType = "Stored Procedure"
            Me.EnrolmentSummary.ColumnArrayList = mDataSourceColumnSpecification.Stats_EnrolmentSummaryColumnList
            Me.EnrolmentSummary.DefaultSortOrder = "ID ASC"
            Me.EnrolmentSummary.ParentGridForm = Me

            Me.EnrolmentSummary.BorderStyle = BorderStyle.None
            Me.EnrolmentSummary.BindGrid()

        Catch ex As Exception
            Call ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub
    ''' <summary>
    ''' Loads enrolments grouped by learning aim, type 0 of sp_Stats_EnrolmentMapping, which is the
    ''' grid whose selection feeds btnOpenEnrolmentMapping.
    ''' </summary>
    Private Sub LoadEnrolmentsGroupedByLearningAimGrid()
        Try
            Dim mDataSourceColumnSpecification As New DataSourceColumnSpecification


            Dim sCmd As String = ""
            sCmd = "'" & Me.cboAcademicYearID.SelectedValue.ToString.Replace("'", "''") & "'"
            ' Only this type argument and the column list differ between the four enrolment grids;
            ' the year and checkbox arguments are built identically.
            sCmd = sCmd & "," & 0 'type 0:Enrolments grouped by Learning Aim 1:Summary 2:EnrolmentsUnmapped 3:EnrolmentsCollegeGeneric
            sCmd = sCmd & "," & Me.ChkContinuing.Checked &
                "," & Me.chkComplete.Checked &
                "," & Me.chkWithdrawn.Checked &
                "," & Me.chkOthers.Checked

            Me.EnrolmentsGroupedByLearningAim.DataSource = "sp_Stats_EnrolmentMapping" & sCmd

            Me.EnrolmentsGroupedByLearningAim.DataSourceType = "Stored Procedure"
            Me.EnrolmentsGroupedByLearningAim.ColumnArrayList = mDataSourceColumnSpecification.Stats_EnrolmentsGroupedByLearningAimColumnList
            Me.EnrolmentsGroupedByLearningAim.DefaultSortOrder = "ID ASC"
            Me.EnrolmentsGroupedByLearningAim.ParentGridForm = Me

            Me.EnrolmentsGroupedByLearningAim.BorderStyle = BorderStyle.None
            Me.EnrolmentsGroupedByLearningAim.BindGrid()

        Catch ex As Exception
            Call ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub
    ''' <summary>
    ''' Loads the unmapped enrolments, type 2 of sp_Stats_EnrolmentMapping, feeding
    ''' btnOpenEnrolmentMapping2.
    ''' </summary>
    Private Sub LoadEnrolmentsUnmappedGrid()
        Try
            Dim mDataSourceColumnSpecification As New DataSourceColumnSpecification


            Dim sCmd As String = ""
            sCmd = "'" & Me.cboAcademicYearID.SelectedValue.ToString.Replace("'", "''") & "'"
            sCmd = sCmd & "," & 2 'type 0:Enrolments grouped by Learning Aim 1:Summary 2:EnrolmentsUnmapped 3:EnrolmentsCollegeGeneric
            sCmd = sCmd & "," & Me.ChkContinuing.Checked &
                "," & Me.chkComplete.Checked &
                "," & Me.chkWithdrawn.Checked &
                "," & Me.chkOthers.Checked

            Me.EnrolmentsUnmapped.DataSource = "sp_Stats_EnrolmentMapping" & sCmd

            Me.EnrolmentsUnmapped.DataSourceType = "Stored Procedure"
            Me.EnrolmentsUnmapped.ColumnArrayList = mDataSourceColumnSpecification.Stats_EnrolmentsUnmappedColumnList
            Me.EnrolmentsUnmapped.DefaultSortOrder = "ID ASC"
            Me.EnrolmentsUnmapped.ParentGridForm = Me

            Me.EnrolmentsUnmapped.BorderStyle = BorderStyle.None
            Me.EnrolmentsUnmapped.BindGrid()

        Catch ex As Exception
            Call ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub
    ''' <summary>
    ''' Loads the college-generic enrolments, type 3 of sp_Stats_EnrolmentMapping, feeding
    ''' btnOpenEnrolmentMapping3.
    ''' </summary>
    Private Sub LoadEnrolmentsCollegeGenericGrid()
        Try
            Dim mDataSourceColumnSpecification As New DataSourceColumnSpecification


            Dim sCmd As String = ""
            sCmd = "'" & Me.cboAcademicYearID.SelectedValue.ToString.Replace("'", "''") & "'"
            sCmd = sCmd & "," & 3 'type 0:Enrolments grouped by Learning Aim 1:Summary 2:EnrolmentsUnmapped 3:EnrolmentsCollegeGeneric
            sCmd = sCmd & "," & Me.ChkContinuing.Checked &
                "," & Me.chkComplete.Checked &
                "," & Me.chkWithdrawn.Checked &
                "," & Me.chkOthers.Checked

            Me.EnrolmentsCollegeGeneric.DataSource = "sp_Stats_EnrolmentMapping" & sCmd

            Me.EnrolmentsCollegeGeneric.DataSourceType = "Stored Procedure"
            Me.EnrolmentsCollegeGeneric.ColumnArrayList = mDataSourceColumnSpecification.Stats_EnrolmentsCollegeGenericColumnList
            Me.EnrolmentsCollegeGeneric.DefaultSortOrder = "ID ASC"
            Me.EnrolmentsCollegeGeneric.ParentGridForm = Me

            Me.EnrolmentsCollegeGeneric.BorderStyle = BorderStyle.None
            Me.EnrolmentsCollegeGeneric.BindGrid()

        Catch ex As Exception
            Call ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub
    ''' <summary>
    ''' Caches the LearningAimRef of the selected row in the grouped-by-learning-aim grid, only when
    ''' its ID differs from the last one handled.
    ''' </summary>
    Private Sub EnrolmentsGroupedByLearningAim_ExtendedGridSelectionChanged(SelectedID As Integer) Handles EnrolmentsGroupedByLearningAim.ExtendedGridSelectionChanged
        Try
            If Not mLastSelected_EnrolmentsGroupedByLearningAim_ID = SelectedID Then
                mLastSelected_EnrolmentsGroupedByLearningAim_ID = SelectedID
                SelectedRowIndex = Me.EnrolmentsGroupedByLearningAim.SelectedRowIndex
                ' The value goes into a field used only by btnOpenEnrolmentMapping_Click, so
                ' selections in other grids cannot change it.
                mLearningAimRef_EnrGrpByLA = Me.EnrolmentsGroupedByLearningAim.SelectedCellValue(SelectedRowIndex, "LearningAimRef").ToString
            End If
        Catch ex As Exception
            Call ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub
    ''' <summary>
    ''' Opens VAMapping in a tab filtered to the learning aim last selected in the grouped
    ''' enrolments grid, for the chosen year.
    ''' </summary>
    Private Sub btnOpenEnrolmentMapping_Click(sender As Object, e As EventArgs) Handles btnOpenEnrolmentMapping.Click
        Try
            If Me.EnrolmentsGroupedByLearningAim.RowCount > 0 Then
                Cursor.Current = Cursors.WaitCursor
                Dim mForm As New Form
                mForm = VAMapping
                If Not FormHandler.IsDetailsFormOpen(mForm.Name & "_Details", CType(sender, Button)) Then
                    Main.OpenFormInTab(mForm, "Value Added Mapping")
                    Dim mSelectedItems As ArrayList = New ArrayList
                    ' The filter is a single LearningAimRef equality with single quotes doubled,
                    ' for example LearningAimRef = 'X1' for aim X1.
                    mSelectedItems.Add("LearningAimRef = '" & mLearningAimRef_EnrGrpByLA.ToString.Replace("'", "''") & "'")
                    VAMapping.SetAcademicYear(cboAcademicYearID.SelectedValue.ToString)
                    VAMapping.ApplyDefaultFiltertoGrid(mSelectedItems)
                End If
                mForm = Nothing
            End If
        Catch ex As Exception
            Call ErrMsgbox.Show(ex.Message, ex.StackTrace)
        Finally
            Cursor.Current = Cursors.Default
        End Try
    End Sub
    ''' <summary>
    ''' Caches the LearningAimRef of the selected unmapped-enrolment row for
    ''' btnOpenEnrolmentMapping2_Click.
    ''' </summary>
    Private Sub EnrolmentsUnmapped_ExtendedGridSelectionChanged(SelectedID As Integer) Handles EnrolmentsUnmapped.ExtendedGridSelectionChanged
        Try
            If Not mLastSelected_EnrolmentsUnmapped_ID = SelectedID Then
                mLastSelected_EnrolmentsUnmapped_ID = SelectedID
                SelectedRowIndex = Me.EnrolmentsUnmapped.SelectedRowIndex
                mLearningAimRef_EnrUnmapped = Me.EnrolmentsUnmapped.SelectedCellValue(SelectedRowIndex, "LearningAimRef").ToString
            End If
        Catch ex As Exception
            Call ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub
    ''' <summary>
    ''' Same flow as btnOpenEnrolmentMapping_Click but gated on the unmapped grid having rows and
    ''' filtered by that grid's cached learning aim.
    ''' </summary>
    Private Sub btnOpenEnrolmentMapping2_Click(sender As Object, e As EventArgs) Handles btnOpenEnrolmentMapping2.Click
        Try
            If Me.EnrolmentsUnmapped.RowCount > 0 Then
                Cursor.Current = Cursors.WaitCursor
                Dim mForm As New Form
                mForm = VAMapping
                If Not FormHandler.IsDetailsFormOpen(mForm.Name & "_Details", CType(sender, Button)) Then
                    Main.OpenFormInTab(mForm, "Value Added Mapping")
                    Dim mSelectedItems As ArrayList = New ArrayList
                    mSelectedItems.Add("LearningAimRef = '" & mLearningAimRef_EnrUnmapped.ToString.Replace("'", "''") & "'")
                    VAMapping.SetAcademicYear(cboAcademicYearID.SelectedValue.ToString)
                    VAMapping.ApplyDefaultFiltertoGrid(mSelectedItems)
                End If
                mForm = Nothing
            End If
        Catch ex As Exception
            Call ErrMsgbox.Show(ex.Message, ex.StackTrace)
        Finally
            Cursor.Current = Cursors.Default
        End Try
    End Sub
    ''' <summary>
    ''' Caches the LearningAimRef of the selected college-generic row for
    ''' btnOpenEnrolmentMapping3_Click.
    ''' </summary>
    Private Sub EnrolmentsCollegeGeneric_ExtendedGridSelectionChanged(SelectedID As Integer) Handles EnrolmentsCollegeGeneric.ExtendedGridSelectionChanged
        Try
            If Not mLastSelected_EnrolmentsCollegeGeneric_ID = SelectedID Then
                mLastSelected_EnrolmentsCollegeGeneric_ID = SelectedID
                SelectedRowIndex = Me.EnrolmentsCollegeGeneric.SelectedRowIndex
                mLearningAimRef_EnrCollegeGeneric = Me.EnrolmentsCollegeGeneric.SelectedCellValue(SelectedRowIndex, "LearningAimRef").ToString
            End If
        Catch ex As Exception
            Call ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub
    ''' <summary>
    ''' Same flow as the other VAMapping buttons, using the college-generic grid's row count and
    ''' cached learning aim.
    ''' </summary>
    Private Sub btnOpenEnrolmentMapping3_Click(sender As Object, e As EventArgs) Handles btnOpenEnrolmentMapping3.Click
        Try
            If Me.EnrolmentsCollegeGeneric.RowCount > 0 Then
                Cursor.Current = Cursors.WaitCursor
                Dim mForm As New Form
                mForm = VAMapping
                If Not FormHandler.IsDetailsFormOpen(mForm.Name & "_Details", CType(sender, Button)) Then
                    Main.OpenFormInTab(mForm, "Value Added Mapping")
                    Dim mSelectedItems As ArrayList = New ArrayList
                    mSelectedItems.Add("LearningAimRef = '" & mLearningAimRef_EnrCollegeGeneric.ToString.Replace("'", "''") & "'")
                    VAMapping.SetAcademicYear(cboAcademicYearID.SelectedValue.ToString)
                    VAMapping.ApplyDefaultFiltertoGrid(mSelectedItems)
                End If
                mForm = Nothing
            End If
        Catch ex As Exception
            Call ErrMsgbox.Show(ex.Message, ex.StackTrace)
        Finally
            Cursor.Current = Cursors.Default
        End Try
    End Sub
    ''' <summary>
    ''' Loads the enrolment-grade summary from sp_Stats_EnrolmentGrade with type 1; the grouped and
    ''' unmapped grade grids use types 0 and 2.
    ''' </summary>
    Private Sub LoadEnrolmentGradeSummaryGrid()
        Try
            Dim mDataSourceColumnSpecification As New DataSourceColumnSpecification


            Dim sCmd As String = ""
            sCmd = "'" & Me.cboAcademicYearID.SelectedValue.ToString.Replace("'", "''") & "'"
            sCmd = sCmd & "," & 1 'type 0:Grades grouped by Learning Aim 1:Summary 2:Unmapped
            sCmd = sCmd & "," & Me.ChkContinuing.Checked &
                "," & Me.chkComplete.Checked &
                "," & Me.chkWithdrawn.Checked &
                "," & Me.chkOthers.Checked

            ' Example result: sp_Stats_EnrolmentGrade'Y',1,True,True,True,True when all four
            ' statuses are ticked.
            Me.EnrolmentGradeSummary.DataSource = "sp_Stats_EnrolmentGrade" & sCmd

            Me.EnrolmentGradeSummary.DataSourceType = "Stored Procedure"
            Me.EnrolmentGradeSummary.ColumnArrayList = mDataSourceColumnSpecification.Stats_EnrolmentGradeSummaryColumnList
            Me.EnrolmentGradeSummary.DefaultSortOrder = "ID ASC"
            Me.EnrolmentGradeSummary.ParentGridForm = Me

            Me.EnrolmentGradeSummary.BorderStyle = BorderStyle.None
            Me.EnrolmentGradeSummary.BindGrid()

        Catch ex As Exception
            Call ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub
    ''' <summary>
    ''' Loads enrolment grades grouped by learning aim, type 0, feeding
    ''' btnOpenEnrolmentGradeMapping.
    ''' </summary>
    Private Sub LoadEnrolmentGradesGroupedByLearningAimGrid()
        Try
            Dim mDataSourceColumnSpecification As New DataSourceColumnSpecification


            Dim sCmd As String = ""
            sCmd = "'" & Me.cboAcademicYearID.SelectedValue.ToString.Replace("'", "''") & "'"
            sCmd = sCmd & "," & 0 'type 0:Grades grouped by Learning Aim 1:Summary 2:Unmapped
            sCmd = sCmd & "," & Me.ChkContinuing.Checked &
                "," & Me.chkComplete.Checked &
                "," & Me.chkWithdrawn.Checked &
                "," & Me.chkOthers.Checked

            Me.EnrolmentGradesGroupedByLearningAim.DataSource = "sp_Stats_EnrolmentGrade" & sCmd

            Me.EnrolmentGradesGroupedByLearningAim.DataSourceType = "Stored Procedure"
            Me.EnrolmentGradesGroupedByLearningAim.ColumnArrayList = mDataSourceColumnSpecification.Stats_EnrolmentGradesGroupedByLearningAimColumnList
            Me.EnrolmentGradesGroupedByLearningAim.DefaultSortOrder = "ID ASC"
            Me.EnrolmentGradesGroupedByLearningAim.ParentGridForm = Me

            Me.EnrolmentGradesGroupedByLearningAim.BorderStyle = BorderStyle.None
            Me.EnrolmentGradesGroupedByLearningAim.BindGrid()

        Catch ex As Exception
            Call ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub
    ''' <summary>
    ''' Loads enrolment grades not mapped, type 2, into the EnrolmentGradesNotMapped grid that feeds
    ''' btnOpenEnrolmentGradeMapping2.
    ''' </summary>
    Private Sub LoadEnrolmentGradesUnmappedGrid()
        Try
            Dim mDataSourceColumnSpecification As New DataSourceColumnSpecification


            Dim sCmd As String = ""
            sCmd = "'" & Me.cboAcademicYearID.SelectedValue.ToString.Replace("'", "''") & "'"
            sCmd = sCmd & "," & 2 'type 0:Grades grouped by Learning Aim 1:Summary 2:Unmapped
            sCmd = sCmd & "," & Me.ChkContinuing.Checked &
                "," & Me.chkComplete.Checked &
                "," & Me.chkWithdrawn.Checked &
                "," & Me.chkOthers.Checked

            Me.EnrolmentGradesNotMapped.DataSource = "sp_Stats_EnrolmentGrade" & sCmd

            Me.EnrolmentGradesNotMapped.DataSourceType = "Stored Procedure"
            Me.EnrolmentGradesNotMapped.ColumnArrayList = mDataSourceColumnSpecification.Stats_EnrolmentGradesUnmappedColumnList
            Me.EnrolmentGradesNotMapped.DefaultSortOrder = "ID ASC"
            Me.EnrolmentGradesNotMapped.ParentGridForm = Me

            Me.EnrolmentGradesNotMapped.BorderStyle = BorderStyle.None
            Me.EnrolmentGradesNotMapped.BindGrid()

        Catch ex As Exception
            Call ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub
    ''' <summary>
    ''' Caches the LearningAimRef of the selected grouped-grade row for
    ''' btnOpenEnrolmentGradeMapping_Click.
    ''' </summary>
    Private Sub EnrolmentGradesGroupedByLearningAim_ExtendedGridSelectionChanged(SelectedID As Integer) Handles EnrolmentGradesGroupedByLearningAim.ExtendedGridSelectionChanged
        Try
            If Not mLastSelected_EnrolmentGradesGroupedByLearningAim_ID = SelectedID Then
                mLastSelected_EnrolmentGradesGroupedByLearningAim_ID = SelectedID
                SelectedRowIndex = Me.EnrolmentGradesGroupedByLearningAim.SelectedRowIndex
                mLearningAimRef_EnrGradesGrpByLA = Me.EnrolmentGradesGroupedByLearningAim.SelectedCellValue(SelectedRowIndex, "LearningAimRef").ToString
            End If
        Catch ex As Exception
            Call ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub
    ''' <summary>
    ''' Grade rows also open VAMapping, filtered by learning aim exactly as the enrolment buttons
    ''' are; only the source grid and cached field differ.
    ''' </summary>
    Private Sub btnOpenEnrolmentGradeMapping_Click(sender As Object, e As EventArgs) Handles btnOpenEnrolmentGradeMapping.Click
        Try
            If Me.EnrolmentGradesGroupedByLearningAim.RowCount > 0 Then
                Cursor.Current = Cursors.WaitCursor
                Dim mForm As New Form
                mForm = VAMapping
                If Not FormHandler.IsDetailsFormOpen(mForm.Name & "_Details", CType(sender, Button)) Then
                    Main.OpenFormInTab(mForm, "Value Added Mapping")
                    Dim mSelectedItems As ArrayList = New ArrayList
                    mSelectedItems.Add("LearningAimRef = '" & mLearningAimRef_EnrGradesGrpByLA.ToString.Replace("'", "''") & "'")
                    VAMapping.SetAcademicYear(cboAcademicYearID.SelectedValue.ToString)
                    VAMapping.ApplyDefaultFiltertoGrid(mSelectedItems)
                End If
                mForm = Nothing
            End If
        Catch ex As Exception
            Call ErrMsgbox.Show(ex.Message, ex.StackTrace)
        Finally
            Cursor.Current = Cursors.Default
        End Try
    End Sub
    ''' <summary>
    ''' Caches the LearningAimRef of the selected unmapped-grade row for
    ''' btnOpenEnrolmentGradeMapping2_Click.
    ''' </summary>
    Private Sub EnrolmentGradesNotMapped_ExtendedGridSelectionChanged(SelectedID As Integer) Handles EnrolmentGradesNotMapped.ExtendedGridSelectionChanged
        Try
            If Not mLastSelected_EnrolmentGradesNotMapped_ID = SelectedID Then
                mLastSelected_EnrolmentGradesNotMapped_ID = SelectedID
                SelectedRowIndex = Me.EnrolmentGradesNotMapped.SelectedRowIndex
                mLearningAimRef_EnrGradesNotMapped = Me.EnrolmentGradesNotMapped.SelectedCellValue(SelectedRowIndex, "LearningAimRef").ToString

            End If
        Catch ex As Exception
            Call ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub
    ''' <summary>
    ''' Opens VAMapping filtered to the learning aim cached from EnrolmentGradesNotMapped, for the
    ''' chosen year.
    ''' </summary>
    Private Sub btnOpenEnrolmentGradeMapping2_Click(sender As Object, e As EventArgs) Handles btnOpenEnrolmentGradeMapping2.Click
        Try
            If Me.EnrolmentGradesNotMapped.RowCount > 0 Then
                Cursor.Current = Cursors.WaitCursor
                Dim mForm As New Form
                mForm = VAMapping
                If Not FormHandler.IsDetailsFormOpen(mForm.Name & "_Details", CType(sender, Button)) Then
                    Main.OpenFormInTab(mForm, "Value Added Mapping")
                    Dim mSelectedItems As ArrayList = New ArrayList
                    mSelectedItems.Add("LearningAimRef = '" & mLearningAimRef_EnrGradesNotMapped.ToString.Replace("'", "''") & "'")
                    VAMapping.SetAcademicYear(cboAcademicYearID.SelectedValue.ToString)
                    VAMapping.ApplyDefaultFiltertoGrid(mSelectedItems)
                End If
                mForm = Nothing
            End If
        Catch ex As Exception
            Call ErrMsgbox.Show(ex.Message, ex.StackTrace)
        Finally
            Cursor.Current = Cursors.Default
        End Try
    End Sub
    ''' <summary>
    ''' Fills the in-year point combo with points 1 to 12, shown as Point1 to Point12, then selects
    ''' point 1.
    ''' </summary>
    Private Sub Load_cboInYearPoint()

        Dim mDBConnectionString As New DBConnectionString
        Dim mConnectionString As String = mDBConnectionString.DatabaseConnectionString

        If mDBConnectionString.ConnectionOK Then

            Try
                ' The list is built entirely from literal values in the query rather than read
                ' from a table, yet it still runs through a database connection, so it needs
                ' ConnectionOK like the year combo.
                Dim strSelect As String = "SELECT 1 AS InYearPoint, 'Point1' AS InYearPointDescription " &
                "UNION SELECT 2, 'Point2' " &
                "UNION SELECT 3, 'Point3' " &
                "UNION SELECT 4, 'Point4' " &
                "UNION SELECT 5, 'Point5' " &
                "UNION SELECT 6, 'Point6' " &
                "UNION SELECT 7, 'Point7' " &
                "UNION SELECT 8, 'Point8' " &
                "UNION SELECT 9, 'Point9' " &
                "UNION SELECT 10, 'Point10' " &
                "UNION SELECT 11, 'Point11' " &
                "UNION SELECT 12, 'Point12'"

                Using sqlConnection As New SqlConnection(mConnectionString)

                    sqlConnection.Open()
                    Using sqlCommand As SqlCommand = New SqlCommand(strSelect, sqlConnection)
                        Dim sqlDataReader As SqlDataReader = sqlCommand.ExecuteReader
                        Dim DataTable As System.Data.DataTable = New System.Data.DataTable
                        DataTable.Load(sqlDataReader)
                        ' The bound value is the integer InYearPoint, which the in-year loaders
                        ' append unquoted as their second procedure argument.
                        Me.cboInYearPoint.ValueMember = "InYearPoint"
                        Me.cboInYearPoint.DisplayMember = "InYearPointDescription"
                        Me.cboInYearPoint.DataSource = DataTable
                    End Using
                End Using

                ' The integer 1 is converted to the string "1" for the whitespace check, so the
                ' selection is always made and point 1 is chosen after every load.
                Dim mCurrentInYearPointID As Integer = 1
                If Not String.IsNullOrWhiteSpace(mCurrentInYearPointID) Then
                    Me.cboInYearPoint.SelectedValue = mCurrentInYearPointID
                End If

            Catch ex As Exception
                Call ErrMsgbox.Show("There was a problem connecting to the SQL Server Database." & vbNewLine & ex.Message, ex.StackTrace)
            Finally

            End Try
        End If
    End Sub
    ''' <summary>
    ''' Loads the in-year grade summary from sp_Stats_InYearGrade; unlike the other procedures it
    ''' takes the selected in-year point as an extra second argument.
    ''' </summary>
    Private Sub LoadInYearGradeSummaryGrid()
        Try
            Dim mDataSourceColumnSpecification As New DataSourceColumnSpecification


            Dim sCmd As String = ""
            sCmd = "'" & Me.cboAcademicYearID.SelectedValue.ToString.Replace("'", "''") & "'"
            ' The point is inserted before the type, so point 4 with type 1 gives a call such as
            ' sp_Stats_InYearGrade'Y',4,1,True,False,False,False.
            sCmd = sCmd & "," & cboInYearPoint.SelectedValue.ToString
            sCmd = sCmd & "," & 1 'type 0:Grades grouped by Course and Learning Aim 1:Summary 2:Unmapped
            sCmd = sCmd & "," & Me.ChkContinuing.Checked &
                "," & Me.chkComplete.Checked &
                "," & Me.chkWithdrawn.Checked &
                "," & Me.chkOthers.Checked

            Me.InYearGradeSummary.DataSource = "sp_Stats_InYearGrade" & sCmd

            Me.InYearGradeSummary.DataSourceType = "Stored Procedure"
            Me.InYearGradeSummary.ColumnArrayList = mDataSourceColumnSpecification.Stats_InYearGradeSummaryColumnList
            Me.InYearGradeSummary.DefaultSortOrder = "ID ASC"
            Me.InYearGradeSummary.ParentGridForm = Me

            Me.InYearGradeSummary.BorderStyle = BorderStyle.None
            Me.InYearGradeSummary.BindGrid()

        Catch ex As Exception
            Call ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub
    ''' <summary>
    ''' Loads in-year grades grouped by course, type 0, into the InYearGradesGroupedByLearningAim
    ''' grid that feeds btnOpenInYearGradeMapping.
    ''' </summary>
    Private Sub LoadInYearGradesGroupedByLearningAimGrid()
        Try
            Dim mDataSourceColumnSpecification As New DataSourceColumnSpecification


            Dim sCmd As String = ""
            sCmd = "'" & Me.cboAcademicYearID.SelectedValue.ToString.Replace("'", "''") & "'"
            sCmd = sCmd & "," & cboInYearPoint.SelectedValue.ToString
            sCmd = sCmd & "," & 0 'type 0:Grades grouped by Learning Aim 1:Summary 2:Unmapped
            sCmd = sCmd & "," & Me.ChkContinuing.Checked &
                "," & Me.chkComplete.Checked &
                "," & Me.chkWithdrawn.Checked &
                "," & Me.chkOthers.Checked

            Me.InYearGradesGroupedByLearningAim.DataSource = "sp_Stats_InYearGrade" & sCmd

            Me.InYearGradesGroupedByLearningAim.DataSourceType = "Stored Procedure"
            Me.InYearGradesGroupedByLearningAim.ColumnArrayList = mDataSourceColumnSpecification.Stats_InYearGradesGroupedByLearningAimColumnList
            Me.InYearGradesGroupedByLearningAim.DefaultSortOrder = "ID ASC"
            Me.InYearGradesGroupedByLearningAim.ParentGridForm = Me

            Me.InYearGradesGroupedByLearningAim.BorderStyle = BorderStyle.None
            Me.InYearGradesGroupedByLearningAim.BindGrid()

        Catch ex As Exception
            Call ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub
    ''' <summary>
    ''' Loads in-year grades not mapped, type 2, feeding btnOpenInYearGradeMapping2.
    ''' </summary>
    Private Sub LoadInYearGradesNotMappedGrid()
        Try
            Dim mDataSourceColumnSpecification As New DataSourceColumnSpecification


            Dim sCmd As String = ""
            sCmd = "'" & Me.cboAcademicYearID.SelectedValue.ToString.Replace("'", "''") & "'"
            sCmd = sCmd & "," & cboInYearPoint.SelectedValue.ToString
            sCmd = sCmd & "," & 2 'type 0:Grades grouped by Learning Aim 1:Summary 2:Unmapped
            sCmd = sCmd & "," & Me.ChkContinuing.Checked &
                "," & Me.chkComplete.Checked &
                "," & Me.chkWithdrawn.Checked &
                "," & Me.chkOthers.Checked

            Me.InYearGradesNotMapped.DataSource = "sp_Stats_InYearGrade" & sCmd

            Me.InYearGradesNotMapped.DataSourceType = "Stored Procedure"
            Me.InYearGradesNotMapped.ColumnArrayList = mDataSourceColumnSpecification.Stats_InYearGradesUnmappedColumnList
            Me.InYearGradesNotMapped.DefaultSortOrder = "ID ASC"
            Me.InYearGradesNotMapped.ParentGridForm = Me

            Me.InYearGradesNotMapped.BorderStyle = BorderStyle.None
            Me.InYearGradesNotMapped.BindGrid()

        Catch ex As Exception
            Call ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub
    ''' <summary>
    ''' Caches CourseCode and InYearPoint from the selected grouped in-year row; the point comes
    ''' from the row itself, not from the combo.
    ''' </summary>
    Private Sub InYearGradesGroupedByLearningAim_ExtendedGridSelectionChanged(SelectedID As Integer) Handles InYearGradesGroupedByLearningAim.ExtendedGridSelectionChanged
        Try
            If Not mLastSelected_InYearGroupedByCourse_ID = SelectedID Then
                mLastSelected_InYearGroupedByCourse_ID = SelectedID
                SelectedRowIndex = Me.InYearGradesGroupedByLearningAim.SelectedRowIndex

                ' Both cells come from the same row index, so the course and point cached here
                ' always belong to one row.
                mCourseCode_InYearGradeGrpByCourse = Me.InYearGradesGroupedByLearningAim.SelectedCellValue(SelectedRowIndex, "CourseCode").ToString
                mInYearPoint_InYearGradeGrpByCourse = Me.InYearGradesGroupedByLearningAim.SelectedCellValue(SelectedRowIndex, "InYearPoint").ToString
            End If
        Catch ex As Exception
            Call ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub
    ''' <summary>
    ''' Opens InYear filtered to the cached course and the ticked completion statuses, then tells it
    ''' which in-year point to show.
    ''' </summary>
    Private Sub btnOpenInYearGradeMapping_Click(sender As Object, e As EventArgs) Handles btnOpenInYearGradeMapping.Click
        Try
            If Me.InYearGradesGroupedByLearningAim.RowCount > 0 Then
                Cursor.Current = Cursors.WaitCursor
                Dim mForm As New Form
                mForm = InYear
                If Not FormHandler.IsDetailsFormOpen(mForm.Name & "_Details", CType(sender, Button)) Then
                    Main.OpenFormInTab(mForm, "In Year Grades")
                    Dim mSelectedItems As ArrayList = New ArrayList
                    ' The four checkboxes are turned into CompletionID values here: Continuing 1,
                    ' Complete 2, Withdrawn 3, Others 4, 5 and 6.
                    Dim sClause As String = ""
                    If Me.ChkContinuing.Checked Then
                        sClause = sClause & "1,"
                    End If
                    If Me.chkComplete.Checked Then
                        sClause = sClause & "2,"
                    End If
                    If Me.chkWithdrawn.Checked Then
                        sClause = sClause & "3,"
                    End If
                    If Me.chkOthers.Checked Then
                        sClause = sClause & "4,5,6,"
                    End If
                    ' Substring drops the trailing comma, so Continuing and Others give
                    ' CompletionID IN (1,4,5,6); with nothing ticked no completion condition is
                    ' added at all.
                    If Len(sClause) > 0 Then
                        mSelectedItems.Add("CompletionID IN (" & sClause.Substring(0, Len(sClause) - 1) & ")")
                    End If

                    ' The course condition is always added, after any completion condition, with
                    ' single quotes doubled.
                    mSelectedItems.Add("CourseCode = '" & mCourseCode_InYearGradeGrpByCourse.ToString.Replace("'", "''") & "'")

                    InYear.SetAcademicYear(cboAcademicYearID.SelectedValue.ToString)
                    ' The point passed is the cached row value, for example 3, and it is set
                    ' before the filter list is applied.
                    InYear.SetCheckbox_and_show(mInYearPoint_InYearGradeGrpByCourse)
                    InYear.ApplyDefaultFiltertoGrid(mSelectedItems)
                End If
                mForm = Nothing
            End If
        Catch ex As Exception
            Call ErrMsgbox.Show(ex.Message, ex.StackTrace)
        Finally
            Cursor.Current = Cursors.Default
        End Try
    End Sub
    ''' <summary>
    ''' Caches CourseCode, InYearPoint and Grade from the selected unmapped in-year row, all read
    ''' from the same row index.
    ''' </summary>
    Private Sub InYearGradesNotMapped_ExtendedGridSelectionChanged(SelectedID As Integer) Handles InYearGradesNotMapped.ExtendedGridSelectionChanged
        Try
            If Not mLastSelected_InYearGradesNotMapped_ID = SelectedID Then
                mLastSelected_InYearGradesNotMapped_ID = SelectedID
                SelectedRowIndex = Me.InYearGradesNotMapped.SelectedRowIndex
                mCourseCode_InYearGradesNotMapped = Me.InYearGradesNotMapped.SelectedCellValue(SelectedRowIndex, "CourseCode").ToString
                mInYearPoint_InYearGradesNotMapped = Me.InYearGradesNotMapped.SelectedCellValue(SelectedRowIndex, "InYearPoint").ToString
                mGrade_InYearGradesNotMapped = Me.InYearGradesNotMapped.SelectedCellValue(SelectedRowIndex, "Grade").ToString
            End If
        Catch ex As Exception
            Call ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub
    ''' <summary>
    ''' Opens InYear filtered to the cached course, completion statuses and the exact grade at the
    ''' cached point.
    ''' </summary>
    Private Sub btnOpenInYearGradeMapping2_Click(sender As Object, e As EventArgs) Handles btnOpenInYearGradeMapping2.Click
        Try
            If Me.InYearGradesNotMapped.RowCount > 0 Then
                Cursor.Current = Cursors.WaitCursor
                Dim mForm As New Form
                mForm = InYear
                If Not FormHandler.IsDetailsFormOpen(mForm.Name & "_Details", CType(sender, Button)) Then
                    Main.OpenFormInTab(mForm, "In Year Grades")
                    Dim mSelectedItems As ArrayList = New ArrayList
                    ' The completion clause is built the same way as in
                    ' btnOpenInYearGradeMapping_Click, so the two mappings of checkboxes to IDs
                    ' must stay in step.
                    Dim sClause As String = ""
                    If Me.ChkContinuing.Checked Then
                        sClause = sClause & "1,"
                    End If
                    If Me.chkComplete.Checked Then
                        sClause = sClause & "2,"
                    End If
                    If Me.chkWithdrawn.Checked Then
                        sClause = sClause & "3,"
                    End If
                    If Me.chkOthers.Checked Then
                        sClause = sClause & "4,5,6,"
                    End If
                    If Len(sClause) > 0 Then
                        mSelectedItems.Add("CompletionID IN (" & sClause.Substring(0, Len(sClause) - 1) & ")")
                    End If

                    mSelectedItems.Add("CourseCode = '" & mCourseCode_InYearGradesNotMapped.ToString.Replace("'", "''") & "'")
                    ' The column name is formed from the point value, so point 3 and grade B give
                    ' 3_Grade = 'B'; only the grade has its quotes doubled.
                    mSelectedItems.Add(mInYearPoint_InYearGradesNotMapped & "_Grade = '" & mGrade_InYearGradesNotMapped.ToString.Replace("'", "''") & "'")

                    InYear.SetAcademicYear(cboAcademicYearID.SelectedValue.ToString)
                    ' SetCheckbox_and_show receives the same point used to build the grade column
                    ' name above.
                    InYear.SetCheckbox_and_show(mInYearPoint_InYearGradesNotMapped)
                    InYear.ApplyDefaultFiltertoGrid(mSelectedItems)
                End If
                mForm = Nothing
            End If
        Catch ex As Exception
            Call ErrMsgbox.Show(ex.Message, ex.StackTrace)
        Finally
            Cursor.Current = Cursors.Default
        End Try
    End Sub

End Class
