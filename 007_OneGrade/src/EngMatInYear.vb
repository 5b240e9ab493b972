
''' <summary>
''' Lists the rows of the view vEngMatInYearGrade for one academic year in an ExtendedDataGridView.
''' The constructor fills the year combo box from visible AcademicYear rows and preselects the year
''' the server reports for today's date. Clicking Show runs ShowData, which builds a list of columns
''' to hide from the twelve point checkboxes, filters on the selected year, configures the grid and
''' then binds it. ShowData reads cboAcademicYearID.SelectedValue, so it depends on the combo box
''' having been loaded first. Failures are reported through ErrMsgbox and are not rethrown.
''' </summary>
Public Class EngMatInYear
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Load_cboAcademicYearID()
    End Sub

    Private Sub btnShow_Click(sender As Object, e As EventArgs) Handles btnShow.Click
        Try
            ' ShowData catches its own exceptions, so this handler only wraps the call a second
            ' time.
            Call ShowData()
        Catch ex As Exception
            Call ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try

    End Sub

    Private Sub Load_cboAcademicYearID()
        Dim DBConnectionStringobject As New DBConnectionString
        Dim sConnectionString As String = DBConnectionStringobject.DatabaseConnectionString
        ' Without a working connection the method returns early and leaves the combo box unbound
        ' and empty.
        If Not DBConnectionStringobject.ConnectionOK Then Return
        Try
            ' Order is a reserved word in SQL, so the column name is bracketed; only rows with
            ' Visible = 1 are offered.
            Dim sSQL As String = "SELECT AcademicYearID FROM AcademicYear WHERE Visible = 1 ORDER BY [Order] "
            Using SQLcon As New SqlClient.SqlConnection(sConnectionString)
                SQLcon.Open()
                Using command As New SqlClient.SqlCommand(sSQL, SQLcon)
                    Dim dr As SqlClient.SqlDataReader = command.ExecuteReader
                    Dim dt As New DataTable
                    ' Loading the reader into a DataTable copies all rows, so the binding still
                    ' works after the Using blocks close the reader's connection.
                    dt.Load(dr)
                    ' The value and the displayed text are both the ID column, so the user sees
                    ' the raw AcademicYearID.
                    cboAcademicYearID.ValueMember = "AcademicYearID"
                    cboAcademicYearID.DisplayMember = "AcademicYearID"
                    cboAcademicYearID.DataSource = dt
                End Using
            End Using

            ' The server's GetAcademicYearFromDate function maps today's date to a year; a blank
            ' result keeps the default selection.
            Dim sAcadYear As String = SQLData.GetSingleSQLStringValue("SELECT dbo.GetAcademicYearFromDate(GetDate())")
            If Not String.IsNullOrWhiteSpace(sAcadYear) Then
                cboAcademicYearID.SelectedValue = sAcadYear
            End If
        Catch ex As Exception
            ' Any failure while loading years is reported as a connection problem, with the
            ' underlying message added after it.
            Call ErrMsgbox.Show("There was a problem connecting to the SQL Server Database." & vbCrLf & ex.Message, ex.StackTrace)
        Finally
        End Try
    End Sub

    Private Sub ShowData()

        Try
            Dim oDataSourceColumnSpecification As New DataSourceColumnSpecification

            ' Each point contributes three grid columns: its grade, its valid flag and its updated
            ' value.
            Dim point1 As String() = {"Point1_Grade", "Point1_Valid", "Point1_Updated"}
            Dim point2 As String() = {"Point2_Grade", "Point2_Valid", "Point2_Updated"}
            Dim point3 As String() = {"Point3_Grade", "Point3_Valid", "Point3_Updated"}
            Dim point4 As String() = {"Point4_Grade", "Point4_Valid", "Point4_Updated"}
            Dim point5 As String() = {"Point5_Grade", "Point5_Valid", "Point5_Updated"}
            Dim point6 As String() = {"Point6_Grade", "Point6_Valid", "Point6_Updated"}
            Dim point7 As String() = {"Point7_Grade", "Point7_Valid", "Point7_Updated"}
            Dim point8 As String() = {"Point8_Grade", "Point8_Valid", "Point8_Updated"}
            Dim point9 As String() = {"Point9_Grade", "Point9_Valid", "Point9_Updated"}
            Dim point10 As String() = {"Point10_Grade", "Point10_Valid", "Point10_Updated"}
            Dim point11 As String() = {"Point11_Grade", "Point11_Valid", "Point11_Updated"}
            Dim point12 As String() = {"Point12_Grade", "Point12_Valid", "Point12_Updated"}

            ' This starts empty, and each unchecked point appends its three columns in order. For
            ' example, with only chkPoint1 and chkPoint2 ticked, points 3 to 12 are unchecked and
            ' the array holds 10 × 3 = 30 column names.
            Dim columnarray As String() = {}

            If chkPoint1.Checked = False Then
                For Each column As String In point1
                    columnarray = columnarray.Concat(New String() {column}).ToArray()
                Next
            End If
            If chkPoint2.Checked = False Then
                For Each column As String In point2
                    columnarray = columnarray.Concat(New String() {column}).ToArray()
                Next
            End If
            If chkPoint3.Checked = False Then
                For Each column As String In point3
                    columnarray = columnarray.Concat(New String() {column}).ToArray()
                Next
            End If
            If chkPoint4.Checked = False Then
                For Each column As String In point4
                    columnarray = columnarray.Concat(New String() {column}).ToArray()
                Next
            End If
            If chkPoint5.Checked = False Then
                For Each column As String In point5
                    columnarray = columnarray.Concat(New String() {column}).ToArray()
                Next
            End If
            If chkPoint6.Checked = False Then
                For Each column As String In point6
                    columnarray = columnarray.Concat(New String() {column}).ToArray()
                Next
            End If
            If chkPoint7.Checked = False Then
                For Each column As String In point7
                    columnarray = columnarray.Concat(New String() {column}).ToArray()
                Next
            End If
            If chkPoint8.Checked = False Then
                For Each column As String In point8
                    columnarray = columnarray.Concat(New String() {column}).ToArray()
                Next
            End If
            If chkPoint9.Checked = False Then
                For Each column As String In point9
                    columnarray = columnarray.Concat(New String() {column}).ToArray()
                Next
            End If
            If chkPoint10.Checked = False Then
                For Each column As String In point10
                    columnarray = columnarray.Concat(New String() {column}).ToArray()
                Next
            End If
            If chkPoint11.Checked = False Then
                For Each column As String In point11
                    columnarray = columnarray.Concat(New String() {column}).ToArray()
                Next
            End If
            If chkPoint12.Checked = False Then
                For Each column As String In point12
                    columnarray = columnarray.Concat(New String() {column}).ToArray()
                Next
            End If

            ' The grid reads the hide list when BindGrid runs at the end of this method.
            ExtendedDataGridView1.ColumnsToHide = columnarray

            'Append the filter on AcademicYearID
            Dim sAcademicYearIDfilter As String = ""
            ' Doubling single quotes keeps the value inside the SQL literal, so X'Y becomes
            ' 'X''Y'.
            sAcademicYearIDfilter = "'" & cboAcademicYearID.SelectedValue.ToString.Replace("'", "''") & "'"

            ' This restricts the view to the one year chosen in the combo box.
            ExtendedDataGridView1.WhereClause = " AcademicYearID = " & sAcademicYearIDfilter
            ExtendedDataGridView1.DataSource = "vEngMatInYearGrade"
            ExtendedDataGridView1.ColumnArrayList = oDataSourceColumnSpecification.EngMatvInYearGradeColumnList
            ' The filter fixes a single year, so in practice rows are ordered by Surname, then
            ' Forenames, then DOB.
            ExtendedDataGridView1.DefaultSortOrder = "AcademicYearID DESC, Surname, Forenames, DOB"
            ExtendedDataGridView1.DetailsForm = "EngMatInYear_Details"
            ExtendedDataGridView1.ParentGridForm = Me
            ExtendedDataGridView1.BorderStyle = BorderStyle.None
            ' BindGrid is called last so that every property set above is in place when the grid
            ' loads.
            ExtendedDataGridView1.BindGrid()
        Catch ex As Exception
            Call ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

End Class
