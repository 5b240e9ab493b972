' Shows the English/Maths in-year details for the enrolment selected in the parent form's first
' grid. On load, and after each Back or Next step, GetVariables reads the selected record ID and
' the parent's year and type combo boxes into the form's fields. The two bind methods then rebuild
' their grids from those fields, so GetVariables must run first. Each grid is filtered by student
' and type, and also by academic year unless its "show all" box is ticked. The parent form is
' re-enabled when this form closes.
Imports System.ComponentModel
Public Class EngMatInYearAnalysisEnrolment_Details
    Private m_ExtendedDataGridSelectedValue As Integer = 0
    Private SelectedRowIndex As Integer
    ''' <summary>
    ''' These values are set by GetVariables and read by both bind methods to build their filters.
    ''' </summary>
    Private m_StrStudentRef As String = ""
    Private m_StrAcYr As String = ""
    Private m_StrEngMatType As String = ""

    Private Sub EngMatInYearAnalysis_Details_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            ' The load reads the parent grid's current selection, so the parent grid must have a
            ' row selected when this form opens.
            SelectedRowIndex = EngMatInYearAnalysisEnrolment.ExtendedDataGridView1.SelectedRowIndex

            GetVariables()
            BindDataEnrolments()
            BindDataQOE()

        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    Private Sub GetVariables()
        Dim EngMatEnrolmentID As Integer = EngMatInYearAnalysisEnrolment.ExtendedDataGridView1.SelectedRecordID
        ' ISNULL on each part means a missing forename or surname gives an empty piece, not a null
        ' for the whole caption.
        Dim StrStudent As String = SQLData.GetSingleSQLStringValue("SELECT ISNULL(StudentRef,'') + ' ' + ISNULL(Forenames,'') + ' ' + ISNULL(Surname,'') FROM vEngMatEnrolment WHERE ID = " + EngMatEnrolmentID.ToString)

        Me.Text = "English / Maths InYear Analysis Details - " & StrStudent

        ' Only the bare reference is kept for filtering, because the caption text also contains
        ' the names.
        m_StrStudentRef = SQLData.GetSingleSQLStringValue("SELECT ISNULL(StudentRef,'') FROM vEngMatEnrolment WHERE ID = " + EngMatEnrolmentID.ToString)
        ' GetVariables has no handler of its own, so an error here (such as an empty combo
        ' selection) goes up to the caller's catch and the grids are not rebound.
        m_StrAcYr = EngMatInYearAnalysisEnrolment.cboAcademicYearID.SelectedValue.ToString
        m_StrEngMatType = EngMatInYearAnalysisEnrolment.cboEngMat.SelectedValue.ToString

        ' Style 103 in CONVERT formats the saved date as dd/mm/yyyy, and the grade, points, user
        ' and date are joined into one display string.
        Dim StrGCSEGradeText As String = SQLData.GetSingleSQLStringValue("SELECT ISNULL(OGHighestPreviousGCSEGrade,'') + ' (' + CAST(OGHighestPreviousGCSEPoints AS VARCHAR) + ' points) ' + ISNULL(OGHighestPreviousGCSEGradeSavedBy,'') + ' ' + ISNULL(CONVERT(VARCHAR, OGHighestPreviousGCSEGradeSavedWhen,103),'') FROM EngMat_Enrolment_InYear WHERE ID = " + EngMatEnrolmentID.ToString)
        ' Text that is empty or only spaces counts as no web-app grade, and the label is cleared.
        If Len(Trim(StrGCSEGradeText)) > 0 Then
            lblStartPointsInfo.Text = "A GCSE Start Grade has been entered in the Web App.  This over-rides any QOE shown above." + vbCrLf +
                "GCSE Grade: " + StrGCSEGradeText
        Else
            lblStartPointsInfo.Text = ""
        End If

    End Sub

    Private Sub BindDataEnrolments()
        Try
            Dim dsc As New DataSourceColumnSpecification

            ExtendedDataGridView1.DataSource = "vEngMatEnrolmentPoints"
            If chkShowAllEnrolments.Checked = True Then
                ' Doubling each single quote keeps a value such as O'Neil inside the SQL literal
                ' as O''Neil.
                ExtendedDataGridView1.WhereClause = " StudentRef = '" & Replace(m_StrStudentRef, "'", "''") & "'" &
                                                    " AND EngMatType = '" & Replace(m_StrEngMatType, "'", "''") & "'"
            Else
                ' Unticked, the filter also limits rows to the year chosen on the parent form.
                ExtendedDataGridView1.WhereClause = " StudentRef = '" & Replace(m_StrStudentRef, "'", "''") & "'" &
                                                    " AND AcademicYearID = '" & Replace(m_StrAcYr, "'", "''") & "'" &
                                                    " AND EngMatType = '" & Replace(m_StrEngMatType, "'", "''") & "'"
            End If
            ExtendedDataGridView1.ParentGridForm = Me
            ExtendedDataGridView1.HeaderFontSize = 6.5
            ExtendedDataGridView1.ShowFooter = False
            ExtendedDataGridView1.BorderStyle = Windows.Forms.BorderStyle.None
            ExtendedDataGridView1.ColumnArrayList = dsc.vEngMatEnrolmentPointsColumnList
            ' Newest academic year comes first, then type alphabetically.
            ExtendedDataGridView1.DefaultSortOrder = "AcademicYearID DESC, EngMatType ASC"
            ' BindGrid runs last so it uses the source, filter, columns and sort set above.
            ExtendedDataGridView1.BindGrid()

        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    Private Sub BindDataQOE()
        Try
            Dim dsc As New DataSourceColumnSpecification

            ExtendedDataGridView2.DataSource = "vEngMatQOEPoints"
            If chkShowAllQOE.Checked = True Then
                ExtendedDataGridView2.WhereClause = " StudentRef = '" & Replace(m_StrStudentRef, "'", "''") & "'" &
                                                    " AND EngMatType = '" & Replace(m_StrEngMatType, "'", "''") & "'"
            Else
                ExtendedDataGridView2.WhereClause = " StudentRef = '" & Replace(m_StrStudentRef, "'", "''") & "'" &
                                                    " AND AcademicYearID = '" & Replace(m_StrAcYr, "'", "''") & "'" &
                                                    " AND EngMatType = '" & Replace(m_StrEngMatType, "'", "''") & "'"
            End If
            ExtendedDataGridView2.ParentGridForm = Me
            ' Unlike the enrolment grid, the QOE grid turns cell colouring off.
            ExtendedDataGridView2.ColorCells = False
            ExtendedDataGridView2.HeaderFontSize = 6.5
            ExtendedDataGridView2.ShowFooter = False
            ExtendedDataGridView2.BorderStyle = Windows.Forms.BorderStyle.None
            ExtendedDataGridView2.ColumnArrayList = dsc.vEngMatQOEPointsColumnList
            ExtendedDataGridView2.DefaultSortOrder = "AcademicYearID DESC, EngMatType ASC"
            ExtendedDataGridView2.BindGrid()

        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Try
            ' The parent is re-enabled here and again in the Closing handler, so it is restored
            ' however this form is closed.
            EngMatInYearAnalysisEnrolment.Enabled = True
            Me.Close()
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' This handler also runs when the window's close box is used, so the parent is never left
    ''' disabled.
    ''' </summary>
    Private Sub EngMatInYearAnalysisEnrolment_Details_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        Try
            EngMatInYearAnalysisEnrolment.Enabled = True
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    Private Sub EngMatInYearAnalysisEnrolment_Details_Move(sender As Object, e As EventArgs) Handles Me.Move
        Try
            ' Clamping applies only when the main tab control is on the primary screen. For
            ' example, a move to (10, 100) becomes (30, 100). Setting Location raises Move again,
            ' but the point is already in range, so it does not change again.
            If System.Windows.Forms.Screen.FromControl(Main.TabControl1).Primary Then
                Dim X As Integer = Location.X
                Dim Y As Integer = Location.Y

                If X < 30 Then
                    X = 30
                End If
                If Y < 45 Then
                    Y = 45
                End If

                Location = New System.Drawing.Point(X, Y)
            End If
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    Private Sub btnBack_Click(sender As Object, e As EventArgs) Handles btnBack.Click
        Try
            ' The parent grid moves its own selection back one record, and this form then reloads
            ' everything from the new selection.
            EngMatInYearAnalysisEnrolment.ExtendedDataGridView1.MoveBackRecord(True)
            SelectedRowIndex = EngMatInYearAnalysisEnrolment.ExtendedDataGridView1.SelectedRowIndex
            GetVariables()
            BindDataEnrolments()
            BindDataQOE()
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    Private Sub btnNext_Click(sender As Object, e As EventArgs) Handles btnNext.Click
        Try
            ' This is the same reload as Back, but the parent grid moves to its next record
            ' instead.
            EngMatInYearAnalysisEnrolment.ExtendedDataGridView1.MoveNextRecord(True)
            SelectedRowIndex = EngMatInYearAnalysisEnrolment.ExtendedDataGridView1.SelectedRowIndex
            GetVariables()
            BindDataEnrolments()
            BindDataQOE()
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    Private Sub chkShowAllQOE_CheckedChanged(sender As Object, e As EventArgs) Handles chkShowAllQOE.CheckedChanged
        ' Only the QOE grid is rebuilt, because the stored student, year and type are unchanged.
        BindDataQOE()
    End Sub

    Private Sub chkShowAllEnrolments_CheckedChanged(sender As Object, e As EventArgs) Handles chkShowAllEnrolments.CheckedChanged
        ' Only the enrolment grid is rebuilt, using the fields already stored.
        BindDataEnrolments()
    End Sub
End Class
