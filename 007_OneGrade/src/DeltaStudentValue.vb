' Shows a grid of student delta values filtered by academic year and delta category. The
' constructor fills both combo boxes from SQL Server, preselects the academic year returned for
' the current date and the first category, then binds the grid. Each committed combo change
' rebuilds the filter and rebinds. LoadGrid only builds a WHERE clause from the current
' selections; the ExtendedDataGridView does the querying.
Imports System.Data.SqlClient
Imports ValnoRa

Public Class DeltaStudentValue

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Both combos must be filled and preselected before LoadGrid, so that the first binding is
        ' already filtered.
        Load_cboAcademicYearID()

        Load_cboDeltaCategoryID()

        LoadGrid()

    End Sub

    Private Sub LoadGrid()

        ' An empty clause means no filter. For example, year "Y1" with category 3 gives "
        ' AcademicYearID = 'Y1' AND  DeltaCategoryID = '3'".
        Dim strWhereClause As String = ""

        If IsNothing(cboAcademicYearID.SelectedValue) Then

            strWhereClause = ""

        Else

            ' Single quotes are doubled so that a quote inside the value stays inside the SQL
            ' literal.
            strWhereClause = " AcademicYearID = '" & cboAcademicYearID.SelectedValue.ToString.Replace("'", "''") & "'"

        End If

        If IsNothing(cboDeltaCategoryID.SelectedValue) Then
        Else


            ' AND is added only after a year condition, so a category alone gives a clause with no
            ' leading AND.
            If Len(strWhereClause) > 0 Then
                strWhereClause = strWhereClause & " AND "
            End If

            strWhereClause = strWhereClause & " DeltaCategoryID = '" & cboDeltaCategoryID.SelectedValue.ToString.Replace("'", "''") & "'"
        End If


        ' bind data to the grid
        Try
            Dim DSCS As New DataSourceColumnSpecification

            ' DataSource is a view name, not data. The column list, sort order and where clause
            ' must all be set before BindGrid uses them.
            ExtendedDataGridView1.DataSource = "vDelta_Student_Value"
            ExtendedDataGridView1.ColumnArrayList = DSCS.vDelta_Student_ValueColumnList

            ExtendedDataGridView1.DefaultSortOrder = "WeekNumber, SystemName, Surname, Forenames ASC"
            ExtendedDataGridView1.WhereClause = strWhereClause
            ExtendedDataGridView1.ParentGridForm = Me
            ExtendedDataGridView1.BorderStyle = BorderStyle.None
            ExtendedDataGridView1.BindGrid()


        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try

    End Sub

    Private Sub Load_cboAcademicYearID()

        Dim objDBConnectionString As DBConnectionString = New DBConnectionString()
        Dim strSqlDBConnectionString As String = objDBConnectionString.DatabaseConnectionString

        ' If the connection check fails, the combo stays empty and LoadGrid then adds no year
        ' condition.
        If objDBConnectionString.ConnectionOK = True Then


            Try

                Dim strsqlSELECTAcademicYearID As String = "SELECT AcademicYearID FROM AcademicYear WHERE Visible = 1 ORDER BY [Order] "

                Using sqlConn As New SqlConnection(strSqlDBConnectionString)
                    sqlConn.Open()
                    Using sqlCmd As New SqlCommand(strsqlSELECTAcademicYearID, sqlConn)
                        Dim reader = sqlCmd.ExecuteReader()

                        Dim dt As New DataTable()
                        dt.Load(reader)
                        ' The members are set before DataSource so the binding uses AcademicYearID
                        ' from the start. Binding also selects the first row, which stays selected
                        ' if no current year is found below.
                        cboAcademicYearID.ValueMember = "AcademicYearID"
                        cboAcademicYearID.DisplayMember = "AcademicYearID"
                        cboAcademicYearID.DataSource = dt
                    End Using
                End Using

                Dim strActiveAcademicYearID As String

                ' The database function maps today's date to an academic year. A blank result
                ' leaves the first listed year selected.
                strActiveAcademicYearID = SQLData.GetSingleSQLStringValue("SELECT dbo.GetAcademicYearFromDate(GetDate())")


                If String.IsNullOrWhiteSpace(strActiveAcademicYearID) = False Then
                    cboAcademicYearID.SelectedValue = strActiveAcademicYearID
                End If

            Catch ex As Exception
                ErrMsgbox.Show("There was a problem connecting to the SQL Server Database to load Academic Year." & vbCrLf & ex.Message, ex.StackTrace)
            Finally

            End Try

        End If


    End Sub

    Private Sub cboAcademicYearID_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles cboAcademicYearID.SelectionChangeCommitted
        Try

            ' Finally restores the cursor even if LoadGrid throws. LoadGrid shows its own binding
            ' errors.
            Cursor.Current = Cursors.WaitCursor

            LoadGrid()

        Catch ex As Exception

        Finally
            Cursor.Current = Cursors.Default
        End Try
    End Sub

    Private Sub Load_cboDeltaCategoryID()

        Dim objDBConnectionString As DBConnectionString = New DBConnectionString()
        Dim strSqlDBConnectionString As String = objDBConnectionString.DatabaseConnectionString

        If objDBConnectionString.ConnectionOK = True Then


            Try

                Dim strsqlSELECTDeltaCategoryID As String = "SELECT ID, DisplayName FROM Delta_Category ORDER BY [OrderBy] "

                Using sqlConn As New SqlConnection(strSqlDBConnectionString)
                    sqlConn.Open()
                    Using sqlCmd As New SqlCommand(strsqlSELECTDeltaCategoryID, sqlConn)
                        Dim reader = sqlCmd.ExecuteReader()

                        Dim dt As New DataTable()
                        dt.Load(reader)

                        ' The filter compares the category ID, while users see DisplayName.
                        cboDeltaCategoryID.ValueMember = "ID"
                        cboDeltaCategoryID.DisplayMember = "DisplayName"
                        cboDeltaCategoryID.DataSource = dt

                    End Using
                End Using

                Dim strActiveCategoryID As String

                ' This picks the same row the list already shows first, since both queries order
                ' by OrderBy.
                strActiveCategoryID = SQLData.GetSingleSQLStringValue("SELECT TOP(1) ID FROM Delta_Category ORDER BY [OrderBy]")

                If String.IsNullOrWhiteSpace(strActiveCategoryID) = False Then
                    cboDeltaCategoryID.SelectedValue = strActiveCategoryID
                End If

            Catch ex As Exception
                ErrMsgbox.Show("There was a problem connecting to the SQL Server Database to load Delta Category." & vbCrLf & ex.Message, ex.StackTrace)
            Finally

            End Try

        End If

    End Sub

    Private Sub cboDeltaCategoryID_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles cboDeltaCategoryID.SelectionChangeCommitted
        Try

            ' Same pattern as the academic-year handler: wait cursor, rebind, then restore the
            ' cursor in Finally.
            Cursor.Current = Cursors.WaitCursor

            LoadGrid()

        Catch ex As Exception

        Finally
            Cursor.Current = Cursors.Default
        End Try
    End Sub

End Class
