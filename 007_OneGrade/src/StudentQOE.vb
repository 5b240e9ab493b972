' Displays rows from the vStudentQOE view in a grid, limited to the academic year picked in a
' combo box and optionally narrowed to rows lacking an aim type title or grade. The constructor
' fills the combo from visible AcademicYear rows and preselects the current year before it binds
' the grid, so the first load already carries a year filter. A year change rebinds the grid with a
' new where clause and then reapplies the checkbox filter. Public methods let other forms push a
' filter list or choose the year.
Imports System.Data.SqlClient

Public Class StudentQOE
    Sub New()
        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Try
            Cursor.Current = Cursors.WaitCursor
            Load_cboAcademicYearID()
            LoadGrid()
        Catch ex As Exception
            ErrMsgbox.Show("There was a problem loading the grid." & vbNewLine & ex.Message, ex.StackTrace)

        Finally
            Cursor.Current = Cursors.Default
        End Try
    End Sub

    Private Sub LoadGrid()
        Dim academicyear As String
        Dim wc As String
        ' With no selection the year stays empty, which later yields an empty where clause and so
        ' shows every year.
        If IsNothing(cboAcademicYearID.SelectedValue) Then
            academicyear = ""
        Else
            ' Single quotes are doubled so the value forms one SQL string literal, e.g. O'X
            ' becomes 'O''X'.
            academicyear = "'" & cboAcademicYearID.SelectedValue.ToString.Replace("'", "''") & "'"
        End If

        Dim dscs As New DataSourceColumnSpecification
        With ExtendedDataGridView1
            .DataSource = "vStudentQOE"
            .ColumnArrayList = dscs.vStudentQOEColumnList
            .DefaultSortOrder = "AcademicYearID DESC, Surname ASC, Forenames ASC, Title DESC"
            .DetailsForm = "StudentQOE_Details"
            ' An empty where clause leaves the view unfiltered by year.
            If Len(academicyear) = 0 Then
                wc = ""
            Else
                wc = " AcademicYearID = " & academicyear
            End If
            .WhereClause = wc
            .ParentGridForm = Me
            .BorderStyle = BorderStyle.None
            .BindGrid()
        End With
    End Sub

    Private Sub chkShowUnmapped_CheckedChanged(sender As Object, e As EventArgs) Handles chkShowUnmapped.CheckedChanged
        ApplyCheckboxFilter()
    End Sub
    Private Sub ApplyCheckboxFilter()
        Dim filterarray As New ArrayList

        ' The list stays empty when unchecked, so clearing and applying it removes the unmapped
        ' restriction.
        If chkShowUnmapped.Checked Then filterarray.Add("(EntryLearningAimTypeTitle = '' OR Grade = '')")

        ' Clear first so the new default filter replaces the old one instead of adding to it.
        ExtendedDataGridView1.ClearFilter()
        ExtendedDataGridView1.DefaultFilter(filterarray)
        ExtendedDataGridView1.ApplyFilter()

    End Sub
    Private Sub cboAcademicYearID_TextChanged(sender As Object, e As EventArgs) Handles cboAcademicYearID.TextChanged
        Try
            Cursor.Current = Cursors.WaitCursor
            LoadGrid()
            ' The checkbox filter is reapplied after rebinding so the checkbox state and grid
            ' contents keep matching.
            ApplyCheckboxFilter()
        Catch ex As Exception
            ErrMsgbox.Show("There was a problem loading the grid." & vbNewLine & ex.Message, ex.StackTrace)

        Finally
            Cursor.Current = Cursors.Default
        End Try
    End Sub
    Private Sub Load_cboAcademicYearID()

        Dim dbcs As New DBConnectionString
        Dim ConnString As String = dbcs.DatabaseConnectionString
        ' When the connection check fails the combo stays empty and the grid loads all years.
        If dbcs.ConnectionOK = False Then

        Else

            Try
                Dim sql As String = "SELECT AcademicYearID FROM AcademicYear WHERE Visible = 1 ORDER BY [Order] "
                Using conn As New SqlConnection(ConnString)
                    conn.Open()
                    Using command As New SqlCommand(sql, conn)
                        Dim reader As SqlDataReader = command.ExecuteReader
                        Dim tbl As New DataTable
                        ' The reader is fully loaded into a table before it is bound, so the combo
                        ' does not depend on an open reader.
                        tbl.Load(reader)
                        cboAcademicYearID.ValueMember = "AcademicYearID"
                        cboAcademicYearID.DisplayMember = "AcademicYearID"
                        cboAcademicYearID.DataSource = tbl
                    End Using
                End Using

                Dim currentyear As String = SQLData.GetSingleSQLStringValue("SELECT dbo.GetAcademicYearFromDate(GetDate())")
                ' A blank result keeps the combo's default selection rather than assigning an
                ' empty value.
                If Not String.IsNullOrWhiteSpace(currentyear) Then
                    cboAcademicYearID.SelectedValue = currentyear
                End If

            Catch ex As Exception
                ErrMsgbox.Show("There was a problem connecting to the SQL Server Database." & vbNewLine & ex.Message, ex.StackTrace)

            Finally

            End Try

        End If

    End Sub

    Public Sub ApplyDefaultFiltertoGrid(filterarray As ArrayList)

        ' Refresh runs before the filter steps, which then use the same clear, set, apply order as
        ' the checkbox handler.
        ExtendedDataGridView1.Refresh()
        ExtendedDataGridView1.ClearFilter()
        ExtendedDataGridView1.DefaultFilter(filterarray)
        ExtendedDataGridView1.ApplyFilter()
    End Sub
    Public Sub SetAcademicYear(AcademicYearID As String)
        ' Selecting by value means the argument must match an AcademicYearID in the combo's bound
        ' table.
        cboAcademicYearID.SelectedValue = AcademicYearID
    End Sub

End Class
