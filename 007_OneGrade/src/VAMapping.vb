' Lists enrolments grouped by course for one academic year and lets the user rerun the enrolment
' mapping procedures. The constructor fills the year combo from visible AcademicYear rows and
' preselects the current year before binding the grid. Changing the combo text rebinds the grid
' with a year where clause, then reapplies the unmapped checkbox filter. The sync button runs five
' mapping procedures in order and stops at the first one that returns an error message. Public
' methods let callers set the year or replace the grid filter.
Imports System.Web
Imports System.Data.SqlClient
Public Class VAMapping
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.Load_cboAcademicYearID()
        Try
            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
            ' Runs after the combo is filled because LoadGrid reads its SelectedValue; with no
            ' selection the grid binds across all years.
            Me.LoadGrid()
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        Finally
            System.Windows.Forms.Cursor.Current = Cursors.Default
        End Try
    End Sub

    Private Sub Load_cboAcademicYearID()
        Dim ConnectionString As String
        Dim DBConnectionString = New DBConnectionString()
        ConnectionString = DBConnectionString.DatabaseConnectionString

        ' When the connection check fails, nothing is shown and the combo stays empty.
        If DBConnectionString.ConnectionOK = True Then

            Try
                Dim commandText As String = "SELECT AcademicYearID FROM AcademicYear WHERE Visible = 1 ORDER BY [Order] "
                Dim selText As String
                Using DBConnection As New SqlConnection(ConnectionString)

                    DBConnection.Open()

                    Using cmd As SqlCommand = New SqlCommand(commandText, DBConnection)

                        Dim sqlReader As SqlDataReader = cmd.ExecuteReader()
                        Dim table As New DataTable
                        ' Copies the reader rows into a DataTable so the combo keeps its data
                        ' after the connection is closed.
                        table.Load(sqlReader)

                        With cboAcademicYearID
                            .ValueMember = "AcademicYearID"
                            .DisplayMember = "AcademicYearID"
                            .DataSource = table
                        End With

                    End Using

                End Using

                ' Selects the year that the database function returns for today's date; a null or
                ' blank result keeps the combo's default selection.
                selText = SQLData.GetSingleSQLStringValue("SELECT dbo.GetAcademicYearFromDate(GetDate())")
                If Not String.IsNullOrWhiteSpace(selText) Then
                    Me.cboAcademicYearID.SelectedValue = selText
                End If

            Catch ex As Exception
                ErrMsgbox.Show("There was a problem connecting to the SQL Server Database." & vbCrLf & ex.Message, ex.StackTrace)
            Finally
            End Try
        End If
    End Sub

    Public Sub GridRefresh()
        Me.ExtendedDataGridView1.RefreshGrid()
    End Sub

    ''' <summary>
    ''' Fires on every text change, including typing, so each change rebinds the grid; exceptions
    ''' here are swallowed with no message.
    ''' </summary>
    Private Sub cboAcademicYearID_TextChanged(sender As Object, e As EventArgs) Handles cboAcademicYearID.TextChanged
        Try
            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
            Me.LoadGrid()
            ' Reapplied after the rebind so the unmapped checkbox still restricts the newly bound
            ' rows.
            Me.ApplyCheckboxFilter()
        Catch ex As Exception

        Finally
            System.Windows.Forms.Cursor.Current = Cursors.Default
        End Try
    End Sub

    Private Sub LoadGrid()
        Try

            Dim selText As String = ""
            If IsNothing(cboAcademicYearID.SelectedValue) Then
                selText = ""
            Else
                ' Builds a quoted SQL literal and doubles any single quote, so a value O'X becomes
                ' 'O''X'.
                selText = "'" & Replace(cboAcademicYearID.SelectedValue.ToString, "'", "''") & "'"
            End If
            Dim dsc As New DataSourceColumnSpecification
            Me.ExtendedDataGridView1.DataSource = "vEnrolment_GroupedByCourse"
            Me.ExtendedDataGridView1.ColumnArrayList = dsc.vEnrolment_GroupedByCourseColumnList
            Me.ExtendedDataGridView1.DefaultSortOrder = "AcademicYearID DESC, LearningAimRef ASC, CourseCode ASC"
            Me.ExtendedDataGridView1.DetailsForm = "VAMapping_Details"
            ' An empty selText means no year restriction, and every year's rows are shown.
            If Len(selText) = 0 Then
                Me.ExtendedDataGridView1.WhereClause = ""
            Else
                Me.ExtendedDataGridView1.WhereClause = " AcademicYearID = " & selText
            End If
            Me.ExtendedDataGridView1.ParentGridForm = Me
            Me.ExtendedDataGridView1.BorderStyle = BorderStyle.None
            Me.ExtendedDataGridView1.RetainFilterFields = True
            Me.ExtendedDataGridView1.BindGrid()
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    Private Sub chkShowUnmapped_CheckedChanged(sender As Object, e As EventArgs) Handles chkShowUnmapped.CheckedChanged
        Me.ApplyCheckboxFilter()
    End Sub
    Private Sub ApplyCheckboxFilter()
        Try
            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
            Dim mArray As New ArrayList  'array to hold the where filters
            If Me.chkShowUnmapped.Checked Then
                ' Unmapped rows are those where both WholeQualID and CA_LearningAimRef are empty
                ' strings.
                mArray.Add("WholeQualID = ''")
                mArray.Add("CA_LearningAimRef = ''")
            Else

            End If
            ' The filter is cleared first; when the box is unchecked, an empty list is passed,
            ' which leaves only the cleared state.
            Me.ExtendedDataGridView1.ClearFilter()
            Me.ExtendedDataGridView1.DefaultFilter(mArray)
            Me.ExtendedDataGridView1.ApplyFilter()
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        Finally
            Cursor.Current = Cursors.Default
        End Try
    End Sub

    Private Sub btnSynchroniseMappings_Click(sender As Object, e As EventArgs) Handles btnSynchroniseMappings.Click
        Try
            System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
            Dim ErrMsg As String = ""
            ' Each later procedure runs only if every earlier one returned an empty string.
            ErrMsg = EnrolmentMapping.Run_sp_Run_MapEnrolmentwithQualID_forallAcYrs()
            If Len(ErrMsg) = 0 Then
                ErrMsg = EnrolmentMapping.Run_sp_Run_MapEnrolmentwithGrade_forallAcYrs
            End If
            If Len(ErrMsg) = 0 Then
                ErrMsg = EnrolmentMapping.Run_sp_Run_MapEnrolmentwithCA_LearningAim_forallAcYrs()
            End If
            If Len(ErrMsg) = 0 Then
                ErrMsg = EnrolmentMapping.Run_sp_Run_MapEnrolmentwithGradeCA_forallAcYrs()
            End If
            If Len(ErrMsg) = 0 Then
                ErrMsg = EnrolmentMapping.Run_sp_PopulateEnrolment_VAScope()
            End If
            ' The grid is refreshed even after a failure, so mappings from the steps that
            ' succeeded become visible.
            Me.GridRefresh()
            If Len(ErrMsg) > 0 Then ErrMsgbox.Show(ErrMsg, ErrMsg)
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        Finally
            System.Windows.Forms.Cursor.Current = Cursors.Default
        End Try
    End Sub

    Private Sub cboAcademicYearID_KeyDown(sender As Object, e As KeyEventArgs) Handles cboAcademicYearID.KeyDown
    End Sub

    ''' <summary>
    ''' Follows the same clear, set and apply sequence as ApplyCheckboxFilter but uses the caller's
    ''' list, with no cursor change or error handling, so exceptions reach the caller.
    ''' </summary>
    Public Sub ApplyDefaultFiltertoGrid(filterarray As ArrayList)

        Me.ExtendedDataGridView1.Refresh()
        Me.ExtendedDataGridView1.ClearFilter()
        Me.ExtendedDataGridView1.DefaultFilter(filterarray)
        Me.ExtendedDataGridView1.ApplyFilter()

    End Sub

    Public Sub SetAcademicYear(AcademicYearID As String)

        ' A new value that changes the combo text raises TextChanged, which rebinds the grid for
        ' that year.
        Me.cboAcademicYearID.SelectedValue = AcademicYearID

    End Sub
End Class
