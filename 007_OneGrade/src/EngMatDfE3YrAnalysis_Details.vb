' Shows two grids of points, from vEngMatEnrolmentPoints and vEngMatQOEPoints, for the student
' currently selected in the EngMatDfE3YrAnalysis grid. Each grid is filtered by that student's
' reference and by the English/Maths type chosen on the parent form. Load, Back and Next all run
' the same sequence: read the parent's selection, resolve the reference and type in GetVariables,
' then rebind both grids. Close and Closing both re-enable the parent form. On the primary screen,
' Move keeps the form inside a top-left margin.
Imports System.ComponentModel

Public Class EngMatDfE3YrAnalysis_Details


    Private m_ExtendedDataGridSelectedValue As Integer = 0
    Private SelectedRowIndex As Integer
    Private m_StrStudentRef As String = ""
    Private m_StrAcYr As String = ""
    Private m_StrEngMatType As String = ""

    Private Sub EngMatInYearAnalysis_Details_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try

            SelectedRowIndex = EngMatDfE3YrAnalysis.ExtendedDataGridView1.SelectedRowIndex

            ' Must run before binding, because both WhereClause strings are built from
            ' m_StrStudentRef and m_StrEngMatType, which are set here.
            GetVariables()

            BindDataEnrolments()
            BindDataQOE()


        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try

    End Sub

    Private Sub GetVariables()


        ' Retrieve the student's name for caption
        Dim intStudentID As Integer = EngMatDfE3YrAnalysis.ExtendedDataGridView1.SelectedRecordID
        ' ISNULL around each part stops one null column from making the whole concatenation null,
        ' so the caption still shows whatever parts exist.
        Dim strStudentName As String = SQLData.GetSingleSQLStringValue("SELECT ISNULL(StudentRef,'') + ' ' + ISNULL(Forenames,'') + ' ' + ISNULL(Surname,'') FROM vEngMatStudent WHERE ID = " & intStudentID.ToString)
        Me.Text = "English / Maths 3Yr Analysis Details - " & strStudentName

        ' Get the student reference
        m_StrStudentRef = SQLData.GetSingleSQLStringValue("SELECT ISNULL(StudentRef,'') FROM vEngMatStudent WHERE ID = " & intStudentID.ToString)

        ' Get the Eng / Maths type
        m_StrEngMatType = EngMatDfE3YrAnalysis.cboEngMat.SelectedValue.ToString

    End Sub

    Private Sub BindDataEnrolments()

        Try

            Dim dscs As New DataSourceColumnSpecification

            ExtendedDataGridView1.DataSource = "vEngMatEnrolmentPoints"
            ' Doubling single quotes keeps a value such as AB'1 inside the SQL literal as 'AB''1',
            ' so the filter does not end early.
            ExtendedDataGridView1.WhereClause = " StudentRef = '" & Replace(m_StrStudentRef, "'", "''") & "' AND EngMatType = '" & Replace(m_StrEngMatType, "'", "''") & "'"
            ExtendedDataGridView1.ParentGridForm = Me
            ExtendedDataGridView1.HeaderFontSize = 6.5
            ExtendedDataGridView1.ShowFooter = False
            ExtendedDataGridView1.BorderStyle = BorderStyle.None
            ExtendedDataGridView1.ColumnArrayList = dscs.vEngMatEnrolmentPointsColumnList
            ' Lists the most recent academic year first, then types alphabetically within a year.
            ExtendedDataGridView1.DefaultSortOrder = "AcademicYearID DESC, EngMatType ASC"
            ' Called last so the grid binds with the data source, filter and columns already
            ' assigned above.
            ExtendedDataGridView1.BindGrid()

        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try


    End Sub

    Private Sub BindDataQOE()

        Try

            Dim dscs As New DataSourceColumnSpecification

            ExtendedDataGridView2.DataSource = "vEngMatQOEPoints"
            ' Uses the same filter as the enrolment grid, so both grids always describe the same
            ' student and type.
            ExtendedDataGridView2.WhereClause = " StudentRef = '" & Replace(m_StrStudentRef, "'", "''") & "' AND EngMatType = '" & Replace(m_StrEngMatType, "'", "''") & "'"
            ExtendedDataGridView2.ParentGridForm = Me
            ExtendedDataGridView2.ColorCells = False
            ExtendedDataGridView2.HeaderFontSize = 6.5
            ExtendedDataGridView2.ShowFooter = False
            ExtendedDataGridView2.BorderStyle = BorderStyle.None
            ExtendedDataGridView2.ColumnArrayList = dscs.vEngMatQOEPointsColumnList
            ExtendedDataGridView2.DefaultSortOrder = "AcademicYearID DESC, EngMatType ASC"
            ExtendedDataGridView2.BindGrid()

        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try

    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Try
            ' The Closing handler also re-enables the parent, so the parent ends up enabled
            ' whether the form closes through this button or any other way.
            EngMatDfE3YrAnalysis.Enabled = True
            Me.Close()
        Catch ex As Exception

            ErrMsgbox.Show(ex.Message, ex.StackTrace)

        End Try
    End Sub


    Private Sub EngMatDfE3YrAnalysis_Details_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        Try
            EngMatDfE3YrAnalysis.Enabled = True
        Catch ex As Exception

            ErrMsgbox.Show(ex.Message, ex.StackTrace)

        End Try

    End Sub

    Private Sub EngMatDfE3YrAnalysis_Details_Move(sender As Object, e As EventArgs) Handles Me.Move

        Try

            ' If main form is primary screen then constrain movement of child form
            If Screen.FromControl(Main.TabControl1).Primary = True Then
                Dim x As Integer = Me.Location.X
                Dim y As Integer = Me.Location.Y

                ' Sets only minimum bounds: dragging the form to (10, 200) moves it to (30, 200),
                ' while there is no upper limit on x or y.
                If x < 30 Then x = 30
                If y < 45 Then y = 45

                Me.Location = New Point(x, y)

            End If

        Catch ex As Exception

            ErrMsgbox.Show(ex.Message, ex.StackTrace)

        End Try

    End Sub

    Private Sub btnBack_Click(sender As Object, e As EventArgs) Handles btnBack.Click

        Try
            ' The parent's selection has to move first, because GetVariables reads
            ' SelectedRecordID from the parent grid to find the new student.
            EngMatDfE3YrAnalysis.ExtendedDataGridView1.MoveBackRecord(True)
            SelectedRowIndex = EngMatDfE3YrAnalysis.ExtendedDataGridView1.SelectedRowIndex

            GetVariables()

            BindDataEnrolments()
            BindDataQOE()

        Catch ex As Exception

            ErrMsgbox.Show(ex.Message, ex.StackTrace)

        End Try
    End Sub

    Private Sub btnNext_Click(sender As Object, e As EventArgs) Handles btnNext.Click

        Try

            ' Mirrors the Back handler; after the parent grid advances, the caption and both grids
            ' are rebuilt for the newly selected record.
            EngMatDfE3YrAnalysis.ExtendedDataGridView1.MoveNextRecord(True)
            SelectedRowIndex = EngMatDfE3YrAnalysis.ExtendedDataGridView1.SelectedRowIndex

            GetVariables()

            BindDataEnrolments()
            BindDataQOE()

        Catch ex As Exception

            ErrMsgbox.Show(ex.Message, ex.StackTrace)

        End Try

    End Sub
End Class
