' Shows the rows of the vDelta_Student_Intervention view in a grid, filtered by an academic year
' chosen in a combo box. The constructor loads the visible academic years and preselects the
' current one. Only after that does it bind the grid, whose WhereClause comes from the combo's
' SelectedValue. Each time the user commits another year, the grid is bound again with the new
' filter.
Imports System.Data.SqlClient
Public Class DeltaStudentIntervention

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()
        Load_cboAcademicYearID()
        ' The order matters: LoadGrid needs the combo populated. If the connection failed,
        ' SelectedValue is Nothing and no year filter is applied.
        LoadGrid()

    End Sub

    Private Sub LoadGrid()

        Dim sWhereClause As String = ""

        If (IsNothing(cboAcademicYearID.SelectedValue)) Then
            sWhereClause = ""
        Else
            ' Embedded single quotes are doubled so the value stays one SQL string literal, e.g.
            ' A'B becomes 'A''B'.
            sWhereClause = "'" & cboAcademicYearID.SelectedValue.ToString().Replace("'", "''") & "'"
        End If

        Try
            Dim dscs As New DataSourceColumnSpecification

            Me.ExtendedDataGridView1.DataSource = "vDelta_Student_Intervention"
            Me.ExtendedDataGridView1.ColumnArrayList = dscs.vDelta_StudentInterventionColumnList
            Me.ExtendedDataGridView1.DefaultSortOrder = "ID ASC"
            If Len(sWhereClause) = 0 Then
                Me.ExtendedDataGridView1.WhereClause = ""
            Else
                ' With a year selected the clause reads " AcademicYearID = '<value>'", which the
                ' grid applies when BindGrid runs.
                Me.ExtendedDataGridView1.WhereClause = " AcademicYearID = " & sWhereClause
            End If

            Me.ExtendedDataGridView1.ParentGridForm = Me
            Me.ExtendedDataGridView1.BorderStyle = BorderStyle.None
            Me.ExtendedDataGridView1.BindGrid()

        Catch Ex As Exception

            Call ErrMsgbox.Show(Ex.Message, Ex.StackTrace)

        End Try

    End Sub

    Private Sub Load_cboAcademicYearID()

        Dim DBConnectionString As New DBConnectionString

        Dim con As String = DBConnectionString.DatabaseConnectionString
        ' When the connection check fails, the combo stays empty and no error is shown.
        If DBConnectionString.ConnectionOK = True Then

            Try

                ' Hidden years are excluded, and rows are sorted by the [Order] column.
                Dim strSQL As String = "SELECT AcademicYearID FROM AcademicYear WHERE Visible = 1 ORDER BY [Order] "

                Using scnGetData As SqlConnection = New SqlConnection(con)
                    scnGetData.Open()

                    Using cmdGetData As SqlCommand = New SqlCommand(strSQL, scnGetData)
                        Dim dtrwGetData As SqlDataReader = cmdGetData.ExecuteReader()

                        Dim dt As DataTable = New DataTable()
                        dt.Load(dtrwGetData)

                        cboAcademicYearID.ValueMember = "AcademicYearID"
                        cboAcademicYearID.DisplayMember = "AcademicYearID"
                        cboAcademicYearID.DataSource = dt
                    End Using
                End Using

                ' The year is taken from a database function for the current server date. It is
                ' applied only when the result is not blank.
                Dim sYear As String = SQLData.GetSingleSQLStringValue("SELECT dbo.GetAcademicYearFromDate(GetDate())")
                If Not String.IsNullOrWhiteSpace(sYear) Then
                    cboAcademicYearID.SelectedValue = sYear
                End If

            Catch Ex As Exception

                Call ErrMsgbox.Show("There was a problem connecting to the SQL Server Database." & vbCrLf & Ex.Message, Ex.StackTrace)

            Finally


            End Try

        End If

    End Sub

    ''' <summary>
    ''' This event is raised only by user action, so programmatic selection during construction does
    ''' not reload the grid.
    ''' </summary>
    Private Sub cboAcademicYearID_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles cboAcademicYearID.SelectionChangeCommitted

        Try
            Cursor.Current = Cursors.WaitCursor

            Call LoadGrid()

        Catch ex As Exception


        Finally

            ' The default cursor is restored in Finally, whether or not LoadGrid succeeded.
            Cursor.Current = Cursors.Default

        End Try

    End Sub
End Class
