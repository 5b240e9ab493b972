' Shows the enrolments and qualification-on-entry points of the student selected in the
' EngMatStudent grid, in two grids on this form. On load, GetVariables reads the selected record's
' ID from that parent grid and looks up the title, student reference and academic year. Both bind
' methods then filter their grid by those values, so they must run after GetVariables. The
' checkboxes widen a grid to every academic year. Back and Next move the parent grid's selection
' and repeat the same sequence. Closing re-enables the parent form.
Imports System.ComponentModel

Public Class EngMatStudent_Details

#Region " Global Variables "


    Private m_ExtendedDataGridSelectedValue As Integer = 0
    Dim SelectedRowIndex As Integer
    ''' <summary>
    ''' Filled by GetVariables and read by both bind methods to build their filters. Both are empty
    ''' until the form has loaded.
    ''' </summary>
    Dim m_StrStudentRef As String = ""
    Dim m_StrAcYr As String = ""
#End Region


#Region " Constructor"

    Public Sub New()

        ' This call is required by the Windows Form Designer.

        InitializeComponent()

    End Sub

#End Region

#Region " Form Events "


    ''' <summary>
    ''' GetVariables runs before the binds, because both filters depend on the reference and year it
    ''' sets.
    ''' </summary>
    Private Sub EngMatInYearAnalysis_Details_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            SelectedRowIndex = EngMatStudent.ExtendedDataGridView1.SelectedRowIndex
            GetVariables()
            BindDataEnrolments()
            BindDataQOE()

        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    Private Sub GetVariables()
        Dim RecordID As Integer = EngMatStudent.ExtendedDataGridView1.SelectedRecordID
        ' ISNULL wraps each part so that one null column does not null the whole concatenation.
        ' For example, reference "A1", a null forename and surname "Smith" give "A1  Smith".
        Dim TitleString As String = SQLData.GetSingleSQLStringValue("SELECT ISNULL(StudentRef,'') + ' ' + ISNULL(Forenames,'') + ' ' + ISNULL(Surname,'') FROM vEngMatStudent WHERE ID = " & RecordID.ToString)

        Me.Text = "English / Maths InYear Analysis Details - " & TitleString

        m_StrStudentRef = SQLData.GetSingleSQLStringValue("SELECT ISNULL(StudentRef,'') FROM vEngMatStudent WHERE ID = " & RecordID.ToString)
        ' The same ID is queried three times, once for the title and once for each stored value.
        m_StrAcYr = SQLData.GetSingleSQLStringValue("SELECT ISNULL(AcademicYearID,'') FROM vEngMatStudent WHERE ID = " & RecordID.ToString)
    End Sub


    Private Sub chkShowAllEnrolments_CheckedChanged(sender As Object, e As EventArgs) Handles chkShowAllEnrolments.CheckedChanged
        BindDataEnrolments()
    End Sub

    Private Sub chkShowAllQOE_CheckedChanged(sender As Object, e As EventArgs) Handles chkShowAllQOE.CheckedChanged
        BindDataQOE()
    End Sub

    Private Sub BindDataEnrolments()
        Try
            Dim CS As New DataSourceColumnSpecification

            ' Checked lists every year for the student; unchecked also restricts to the selected
            ' record's year. Single quotes are doubled so a value such as O'Neil becomes O''Neil
            ' inside the SQL string literal.
            If chkShowAllEnrolments.Checked Then
                ExtendedDataGridView1.WhereClause = " StudentRef = '" & Replace(m_StrStudentRef, "'", "''") & "'"
            Else
                ExtendedDataGridView1.WhereClause = " StudentRef = '" & Replace(m_StrStudentRef, "'", "''") & "' AND AcademicYearID = '" & Replace(m_StrAcYr, "'", "''") & "'"
            End If

            ExtendedDataGridView1.DataSource = "vEngMatEnrolmentShownOnDetailsForm"
            ExtendedDataGridView1.ParentGridForm = Me
            ExtendedDataGridView1.HeaderFontSize = 6.5D
            ExtendedDataGridView1.ShowFooter = False
            ExtendedDataGridView1.BorderStyle = BorderStyle.None
            ExtendedDataGridView1.ColumnArrayList = CS.vEngMatEnrolmentShownOnDetailsFormColumnList
            ExtendedDataGridView1.DefaultSortOrder = "AcademicYearID DESC"

            ' BindGrid comes last, after the filter, source, columns and sort order are all set.
            ExtendedDataGridView1.BindGrid()
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    Private Sub BindDataQOE()
        Try
            Dim CS As New DataSourceColumnSpecification

            ' Uses the same filter rules as the enrolments grid, but its own checkbox, so the two
            ' grids can show different year ranges.
            If chkShowAllQOE.Checked Then
                ExtendedDataGridView2.WhereClause = " StudentRef = '" & Replace(m_StrStudentRef, "'", "''") & "'"
            Else
                ExtendedDataGridView2.WhereClause = " StudentRef = '" & Replace(m_StrStudentRef, "'", "''") & "' AND AcademicYearID = '" & Replace(m_StrAcYr, "'", "''") & "'"
            End If

            ExtendedDataGridView2.DataSource = "vEngMatQOEPoints"
            ExtendedDataGridView2.ParentGridForm = Me
            ExtendedDataGridView2.ColorCells = False
            ExtendedDataGridView2.HeaderFontSize = 6.5D
            ExtendedDataGridView2.ShowFooter = False
            ExtendedDataGridView2.BorderStyle = BorderStyle.None
            ExtendedDataGridView2.ColumnArrayList = CS.vEngMatQOEPointsColumnList
            ' Sorts the newest year first, then by type within each year.
            ExtendedDataGridView2.DefaultSortOrder = "AcademicYearID DESC, EngMatType ASC"

            ExtendedDataGridView2.BindGrid()
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Try
            ' The Closing handler also re-enables the parent, so closing through any route
            ' restores it.
            EngMatStudent.Enabled = True
            Me.Close()
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    Private Sub EngMatStudent_Details_Closing(ByVal sender As Object, ByVal e As CancelEventArgs) Handles Me.Closing
        Try
            ' Runs on every close, including the title-bar close button.
            EngMatStudent.Enabled = True
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    Private Sub EngMatStudent_Details_Move(sender As Object, e As System.EventArgs) Handles MyBase.Move
        Try
            Dim x As Integer
            Dim y As Integer
            ' Clamping only applies when the main tab control is on the primary screen. For
            ' example, moving to (10, 20) snaps to (30, 45). Setting Location raises Move again,
            ' but the values are then in range and stay unchanged.
            If Screen.FromControl(Main.TabControl1).Primary Then
                x = Me.Location.X
                y = Me.Location.Y

                If x < 30 Then
                    x = 30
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
            ' Moves the parent grid back one record, then reloads the title, filters and both
            ' grids for it.
            EngMatStudent.ExtendedDataGridView1.MoveBackRecord(True)
            SelectedRowIndex = EngMatStudent.ExtendedDataGridView1.SelectedRowIndex
            GetVariables()
            BindDataEnrolments()
            BindDataQOE()
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    Private Sub btnNext_Click(sender As Object, e As EventArgs) Handles btnNext.Click
        Try
            ' Mirrors Back, but moves forward one record in the parent grid.
            EngMatStudent.ExtendedDataGridView1.MoveNextRecord(True)
            SelectedRowIndex = EngMatStudent.ExtendedDataGridView1.SelectedRowIndex
            GetVariables()
            BindDataEnrolments()
            BindDataQOE()
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

#End Region


End Class
