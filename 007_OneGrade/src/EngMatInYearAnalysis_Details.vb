''' <summary>
''' Shows details for the record currently selected in the EngMatInYearAnalysis form's grid: a
''' caption with the student's name, a note on any recorded GCSE start grade, and two grids of
''' enrolment points and QOE points. On load, and after Back or Next moves the parent grid's
''' selection, GetVariables reads the selected record ID and the parent's academic year and subject
''' filter into the private fields. Only after that do the two BindData methods build their grid
''' filters from those fields. Each checkbox rebinds one grid, widening it from the chosen academic
''' year to all years. Closing the form re-enables the parent form.
''' </summary>
Public Class EngMatInYearAnalysis_Details

    Private m_ExtendedDataGridSelectedValue As Integer = 0
    Private SelectedRowIndex As Integer

    ''' <summary>
    ''' Filled by GetVariables and read by both grid filters, so GetVariables must run before either
    ''' BindData method.
    ''' </summary>
    Private m_StrStudentRef As String = ""

    Private m_StrAcYr As String = ""
    Private m_StrEngMatType As String = ""

    Private m_StartPointsInfo As String = ""

    ''' <summary>
    ''' Errors from any of the three steps are caught here, so a failed lookup leaves the form open
    ''' with whatever was already set.
    ''' </summary>
    Private Sub EngMatInYearAnalysis_Details_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try
            SelectedRowIndex = EngMatInYearAnalysis.ExtendedDataGridView1.SelectedRowIndex
            Call GetVariables()
            Call BindDataEnrolments()
            Call BindDataQOE()

        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    Private Sub GetVariables()
        Dim IntID As Integer = EngMatInYearAnalysis.ExtendedDataGridView1.SelectedRecordID

        ' The caption and the StudentRef come from the same view row, matched by the record ID
        ' selected in the parent grid.
        Dim strStudentName As String = SQLData.GetSingleSQLStringValue("SELECT ISNULL(StudentRef,'') + ' ' + ISNULL(Forenames,'') + ' ' + ISNULL(Surname,'') FROM vEngMatEnrolment WHERE EngMatStudentID = " & IntID.ToString)
        Me.Text = "English / Maths InYear Analysis Details - " & strStudentName

        m_StrStudentRef = SQLData.GetSingleSQLStringValue("SELECT ISNULL(StudentRef,'') FROM vEngMatEnrolment WHERE EngMatStudentID = " & IntID.ToString)

        ' These are the same academic year and subject type that filter the parent grid, so the
        ' detail grids match what the user is viewing there.
        m_StrAcYr = EngMatInYearAnalysis.cboAcademicYearID.SelectedValue.ToString
        m_StrEngMatType = EngMatInYearAnalysis.cboEngMat.SelectedValue.ToString

        Dim strStartPointsInfo As String = ""

        ' Any value other than exactly "Maths" reads the English table.
        If m_StrEngMatType = "Maths" Then
            strStartPointsInfo = SQLData.GetSingleSQLStringValue("SELECT ISNULL(OGHighestPreviousGCSEGrade,'') + ' (' + CAST(OGHighestPreviousGCSEPoints AS VARCHAR) + ' points) ' + ISNULL(OGHighestPreviousGCSEGradeSavedBy,'') + ' ' + ISNULL(CONVERT(VARCHAR, OGHighestPreviousGCSEGradeSavedWhen,103),'') FROM EngMat_Maths_InYear WHERE ID = " & IntID.ToString)
        Else
            strStartPointsInfo = SQLData.GetSingleSQLStringValue("SELECT ISNULL(OGHighestPreviousGCSEGrade,'') + ' (' + CAST(OGHighestPreviousGCSEPoints AS VARCHAR) + ' points) ' + ISNULL(OGHighestPreviousGCSEGradeSavedBy,'') + ' ' + ISNULL(CONVERT(VARCHAR, OGHighestPreviousGCSEGradeSavedWhen,103),'') FROM EngMat_English_InYear WHERE ID = " & IntID.ToString)
        End If

        ' The text is trimmed before its length is checked, so a result of only spaces counts as
        ' empty and clears the label.
        If Len(Trim(strStartPointsInfo)) > 0 Then
            ' CR LF puts the grade details on a second line under the notice.
            lblStartPointsInfo.Text = "A GCSE Start Grade has been entered in the Web App.  This over-rides any QOE shown above." & Chr(13) & Chr(10) & "GCSE Grade: " & strStartPointsInfo
        Else
            lblStartPointsInfo.Text = ""
        End If

    End Sub

    Private Sub BindDataEnrolments()

        Try

            Dim SourceColumnSpecification As New DataSourceColumnSpecification

            Me.ExtendedDataGridView1.DataSource = "vEngMatEnrolmentPoints"

            ' When checked, the AcademicYearID condition is left out, so every year for this
            ' student and subject is listed.
            If chkShowAllEnrolments.Checked = True Then
                ' Replace doubles each single quote, so a value such as O'Neil stays inside its
                ' SQL string literal.
                Me.ExtendedDataGridView1.WhereClause = " StudentRef = '" & Replace(m_StrStudentRef, "'", "''") & "' AND EngMatType = '" & Replace(m_StrEngMatType, "'", "''") & "'"
            Else
                Me.ExtendedDataGridView1.WhereClause = " StudentRef = '" & Replace(m_StrStudentRef, "'", "''") & "' AND AcademicYearID = '" & Replace(m_StrAcYr, "'", "''") & "' AND EngMatType = '" & Replace(m_StrEngMatType, "'", "''") & "'"
            End If

            Me.ExtendedDataGridView1.ParentGridForm = Me

            Me.ExtendedDataGridView1.HeaderFontSize = 6.5D
            Me.ExtendedDataGridView1.ShowFooter = False
            Me.ExtendedDataGridView1.BorderStyle = BorderStyle.None
            Me.ExtendedDataGridView1.ColumnArrayList = SourceColumnSpecification.vEngMatEnrolmentPointsColumnList

            ' Newest academic year first, then subject type.
            Me.ExtendedDataGridView1.DefaultSortOrder = "AcademicYearID DESC, EngMatType ASC"

            ' BindGrid is called last so that it uses the source, filter, columns and sort set
            ' above.
            Me.ExtendedDataGridView1.BindGrid()

        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try

    End Sub

    Private Sub BindDataQOE()

        Try

            Dim SourceColumnSpecification As New DataSourceColumnSpecification

            Me.ExtendedDataGridView2.DataSource = "vEngMatQOEPoints"

            ' Same filter choice as the enrolment grid, but driven by the QOE checkbox.
            If chkShowAllQOE.Checked = True Then
                Me.ExtendedDataGridView2.WhereClause = " StudentRef = '" & Replace(m_StrStudentRef, "'", "''") & "' AND EngMatType = '" & Replace(m_StrEngMatType, "'", "''") & "'"
            Else
                Me.ExtendedDataGridView2.WhereClause = " StudentRef = '" & Replace(m_StrStudentRef, "'", "''") & "' AND AcademicYearID = '" & Replace(m_StrAcYr, "'", "''") & "' AND EngMatType = '" & Replace(m_StrEngMatType, "'", "''") & "'"
            End If

            Me.ExtendedDataGridView2.ParentGridForm = Me

            Me.ExtendedDataGridView2.ColorCells = False

            Me.ExtendedDataGridView2.HeaderFontSize = 6.5D
            Me.ExtendedDataGridView2.ShowFooter = False
            Me.ExtendedDataGridView2.BorderStyle = BorderStyle.None
            Me.ExtendedDataGridView2.ColumnArrayList = SourceColumnSpecification.vEngMatQOEPointsColumnList

            Me.ExtendedDataGridView2.DefaultSortOrder = "AcademicYearID DESC, EngMatType ASC"

            Me.ExtendedDataGridView2.BindGrid()

        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try

    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Try
            ' The Closing handler also re-enables the parent, so closing by the title bar restores
            ' it too.
            EngMatInYearAnalysis.Enabled = True

            Me.Close()
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    Private Sub EngMatInYearAnalysis_Details_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        Try
            EngMatInYearAnalysis.Enabled = True

        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    Private Sub EngMatInYearAnalysis_Details_Move(sender As Object, e As EventArgs) Handles Me.Move
        Try
            ' Clamping applies only when the main tab control is on the primary screen, so the
            ' form can still be placed anywhere on other monitors.
            If System.Windows.Forms.Screen.FromControl(Main.TabControl1).Primary Then

                Dim x As Integer = Me.Location.X
                Dim y As Integer = Me.Location.Y

                ' E.g. dragging to (10, 200) snaps to (30, 200), and (100, 20) snaps to (100, 45).
                ' Setting Location again leaves values already in range unchanged.
                If x < 30 Then                          'Prevent the form from going off to the left
                    x = 30                              'A bit of a fiddle - but otherwise the user cannot get the form back
                End If

                If y < 45 Then
                    y = 45
                End If

                Me.Location = New Point(x, y)

            End If

        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub


    Private Sub btnBack_Click(sender As Object, e As EventArgs) Handles btnBack.Click
        Try
            ' Moves the parent grid's selection, then reloads everything, because GetVariables
            ' reads the newly selected record ID from that grid.
            EngMatInYearAnalysis.ExtendedDataGridView1.MoveBackRecord(True)

            SelectedRowIndex = EngMatInYearAnalysis.ExtendedDataGridView1.SelectedRowIndex

            Call GetVariables()
            Call BindDataEnrolments()
            Call BindDataQOE()

        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    Private Sub btnNext_Click(sender As Object, e As EventArgs) Handles btnNext.Click
        Try
            EngMatInYearAnalysis.ExtendedDataGridView1.MoveNextRecord(True)

            SelectedRowIndex = EngMatInYearAnalysis.ExtendedDataGridView1.SelectedRowIndex

            Call GetVariables()
            Call BindDataEnrolments()
            Call BindDataQOE()
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Only the grid whose checkbox changed is rebound. The student, year and type fields are kept
    ''' as they are.
    ''' </summary>
    Private Sub chkShowAllQOE_CheckedChanged(sender As Object, e As EventArgs) Handles chkShowAllQOE.CheckedChanged
        Call BindDataQOE()
    End Sub

    Private Sub chkShowAllEnrolments_CheckedChanged(sender As Object, e As EventArgs) Handles chkShowAllEnrolments.CheckedChanged
        Call BindDataEnrolments()
    End Sub

End Class
