' Lists Delta category score bands in a grid bound to vDelta_Category_Banding, and lets the user
' add a band through a details form, delete the selected band, and rerun the score recalculation
' procedure for a chosen academic year. The constructor configures and binds the grid, then fills
' the academic-year combo box that the recalculate button later reads. Delete and recalculate both
' report success in lblSaveInfo, and TimerDisplay hides it after four seconds.
' ShowDeltaCategoryName stores a category ID and shows a banner with a clear-filter button, and
' every way of clearing the grid filter resets the ID to 0 and hides that button.
Imports System.Data.SqlClient
Public Class DeltaCategoryBanding

    'Note that with respect to form modes, the following numbers apply:
    'New:  1
    'Edit: 2
    'View: 3
    Private mFormMode As Integer
    ''' <summary>
    ''' Category the screen is focused on, with 0 meaning none; ShowDeltaCategoryName sets it, and
    ''' ClearFilter and the grid's filter-cleared events reset it.
    ''' </summary>
    Private mDeltaCategoryID As Integer
    ''' <summary>
    ''' One-shot timer that only hides lblSaveInfo: each success message enables it with a 4000 ms
    ''' interval, and the first Tick disables it again.
    ''' </summary>
    Friend WithEvents TimerDisplay As New System.Windows.Forms.Timer

    Public Property FormMode As Integer
        Get
            Return mFormMode
        End Get
        Set(value As Integer)
            mFormMode = value
        End Set
    End Property

    Public Property DeltaCategoryID As Integer
        Get
            Return mDeltaCategoryID
        End Get
        Set(value As Integer)
            mDeltaCategoryID = value
        End Set
    End Property

    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.

        Try
            Dim SelectColumns As New DataSourceColumnSpecification

            ExtendedDataGridView1.DataSource = "vDelta_Category_Banding"
            ExtendedDataGridView1.ColumnArrayList = SelectColumns.vDeltaCategoryBandingColumnList
            ' Groups rows by category and lists the highest Score first within each category.
            ExtendedDataGridView1.DefaultSortOrder = "DeltaCategoryID ASC, Score DESC"
            ' The details form is named by string, the same name btnNew_Click passes to
            ' FormHandler.OpenForm.
            ExtendedDataGridView1.DetailsForm = "DeltaCategoryBanding_Details"
            ExtendedDataGridView1.ParentGridForm = Me
            ExtendedDataGridView1.BorderStyle = BorderStyle.None
            ExtendedDataGridView1.BindGrid()

            ' Load_cboAcademicYearID catches its own errors, so a database problem there shows its
            ' own message rather than reaching the Catch below.
            Load_cboAcademicYearID()
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        Finally
        End Try

    End Sub

    ''' <summary>
    ''' Fills the combo with the distinct AcademicYearID values in Delta_Student_Stat, then
    ''' preselects the year the server function returns for the current server date. If ConnectionOK
    ''' is false, the combo stays empty and no message is shown.
    ''' </summary>
    Private Sub Load_cboAcademicYearID()

        Dim AcademicYearID As String
        Dim Connection As New DBConnectionString
        Dim ConnString As String = Connection.DatabaseConnectionString

        If Connection.ConnectionOK Then
            Try
                Dim SQLString As String = "SELECT DISTINCT AcademicYearID FROM Delta_Student_Stat "
                Using conn As New SqlConnection(ConnString)
                    conn.Open()
                    Using command As New SqlCommand(SQLString, conn)
                        Dim reader As SqlDataReader = command.ExecuteReader

                        Dim dt As New DataTable
                        ' Load reads the whole result into the DataTable before the Using blocks
                        ' close the connection, so the table stays usable as the DataSource
                        ' afterwards.
                        dt.Load(reader)

                        cboAcademicYearID.ValueMember = "AcademicYearID"
                        cboAcademicYearID.DisplayMember = "AcademicYearID"
                        cboAcademicYearID.DataSource = dt

                    End Using
                End Using
                'Then get the Current AcademicYearID and set it as the SelectedValue
                AcademicYearID = SQLData.GetSingleSQLStringValue("SELECT dbo.GetAcademicYearFromDate(GetDate())")
                ' An empty or whitespace result skips the assignment and leaves whatever item the
                ' data binding selected.
                If Not String.IsNullOrWhiteSpace(AcademicYearID) Then
                    cboAcademicYearID.SelectedValue = AcademicYearID
                End If
            Catch ex As Exception
                ErrMsgbox.Show("There was a problem connecting to the SQL Server Database." & vbNewLine & ex.Message, ex.StackTrace)
            End Try
        End If
    End Sub

    Private Sub btnNew_Click(sender As Object, e As EventArgs) Handles btnNew.Click
        Try

            ' The mode is set before OpenForm runs, so it is already in place when the details
            ' form opens with this form passed as Me.
            mFormMode = Enums.ScreenMode.Insert
            Call FormHandler.OpenForm(Me, "DeltaCategoryBanding_Details")

        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        Finally
        End Try
    End Sub

    Private Sub btnDelete_Click(sender As Object, e As EventArgs) Handles btnDelete.Click
        Try
            Dim RowIndex As Integer = ExtendedDataGridView1.SelectedRowIndex 'Keep track of the row # in the data grid that's getting deleted so the row that's selected next can be highlighted after the delete

            Dim DeleteID As Integer = ExtendedDataGridView1.SelectedRecordID
            ' Builds the label for the confirmation prompt, e.g. DisplayName "Reading",
            ' DeltaScoreName "Low", Score 3 gives "Reading - Low 3". COALESCE turns a missing
            ' score name into "", so the label becomes "Reading -  3" instead of NULL.
            Dim DeleteString As String = SQLData.GetSingleSQLStringValue("SELECT DisplayName + ' - ' + COALESCE(DeltaScoreName, '') + ' ' + CAST(Score AS VARCHAR) FROM vDelta_Category_Banding WHERE ID = " & DeleteID.ToString)

            ' Only a positive ID goes on to the prompt; otherwise the click does nothing and shows
            ' no message.
            If DeleteID > 0 Then
                If MsgBox("Are you sure you want to delete this record (" & DeleteString & ")?", MsgBoxStyle.Question + MsgBoxStyle.OkCancel, "Delete?") = MsgBoxResult.Ok Then
                    ' DeleteRecord shows its own error and returns False on failure, so the grid
                    ' is then neither refreshed nor reselected.
                    If DeleteRecord(DeleteID) Then
                        'Display the record was deleted message for 4 seconds (4000 milliseconds)
                        TimerDisplay.Interval = 4000
                        lblSaveInfo.Text = "The record was deleted successfully"
                        lblSaveInfo.Visible = True
                        'Start the timer so the save indicator will be visible for MessageDisplayTime length of time
                        TimerDisplay.Enabled = True

                        Me.ExtendedDataGridView1.RefreshGrid()
                        ' Uses the index saved before the delete to highlight the next row after
                        ' the refresh.
                        ExtendedDataGridView1.SelectRowIndexAfterDelete(RowIndex)
                    End If
                End If
            End If
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        Finally
        End Try

    End Sub

    ''' <summary>
    ''' Deletes one Delta_Category_Banding row using a parameterized ID. It returns True whenever
    ''' ExecuteNonQuery completes without an exception, even if no row matched. It returns False
    ''' silently when ConnectionOK is false, and False with a message when the command fails.
    ''' </summary>
    Private Function DeleteRecord(ID As Integer) As Boolean

        Dim blnDelete As Boolean = False
        Dim Connection As New DBConnectionString
        Dim ConnString As String = Connection.DatabaseConnectionString

        If Connection.ConnectionOK Then
            Try
                Using conn As New SqlConnection(ConnString)
                    Using command As New SqlCommand("DELETE Delta_Category_Banding WHERE ID = @ID", conn)
                        command.Parameters.Add("@ID", SqlDbType.Int)
                        command.Parameters("@ID").Value = ID
                        command.CommandType = CommandType.Text
                        conn.Open()
                        command.ExecuteNonQuery()
                        conn.Close()
                    End Using
                End Using
                blnDelete = True
            Catch ex As Exception
                ErrMsgbox.Show("There was a problem removing the record.  " & vbNewLine & ex.Message, ex.StackTrace)
            Finally
            End Try
        End If
        Return blnDelete

    End Function

    Private Sub TimerDisplay_Tick(sender As Object, e As EventArgs) Handles TimerDisplay.Tick
        ' The timer is disabled first so the label hides once per message rather than on every
        ' interval.
        TimerDisplay.Enabled = False
        lblSaveInfo.Visible = False
    End Sub

    Public Sub ApplyDefaultFiltertoGrid(filterarray As ArrayList)

        'Need to Clear the datagrid because the SQL string needs to be applied again to get rid of the schooldata record filter as well
        ExtendedDataGridView1.Refresh()
        ' The steps run in order: clear the current filter, load the supplied filter array as the
        ' default, then apply it.
        ExtendedDataGridView1.ClearFilter()
        ExtendedDataGridView1.DefaultFilter(filterarray)
        ExtendedDataGridView1.ApplyFilter()

    End Sub

    Public Sub ShowDeltaCategoryName(DeltaCategoryID As Integer)
        ' ISNULL keeps one missing name from nulling the whole string, e.g. SystemName "KS2" with
        ' a NULL DisplayName gives "KS2 - ()".
        Dim DeltaCategoryName As String = SQLData.GetSingleSQLStringValue("SELECT ISNULL(SystemName,'') + ' - (' + ISNULL(DisplayName,'') + ')' FROM Delta_Category WHERE ID = " & DeltaCategoryID.ToString)
        txtDeltaCategoryName.Visible = True
        txtDeltaCategoryName.Text = "This screen was opened from Delta Category Details: " & vbNewLine & DeltaCategoryName
        ' This only records the ID and shows the banner; the grid is filtered separately, for
        ' example through ApplyDefaultFiltertoGrid.
        mDeltaCategoryID = DeltaCategoryID
        btnClearFilter.Visible = True
    End Sub

    ''' <summary>
    ''' Resets the ID through the property, clears the grid filter and the banner text, and hides
    ''' the clear button. txtDeltaCategoryName stays visible, just empty.
    ''' </summary>
    Private Sub ClearFilter()
        DeltaCategoryID = 0
        ExtendedDataGridView1.ClearFilter()
        txtDeltaCategoryName.Text = ""
        btnClearFilter.Visible = False
        ExtendedDataGridView1.Focus()
    End Sub

    Private Sub btnClearFilter_Click(sender As Object, e As EventArgs) Handles btnClearFilter.Click
        Call ClearFilter()
    End Sub

    ''' <summary>
    ''' Handles both the filter-cleared and the last-filter-removed events with the same reset
    ''' ClearFilter does, minus the grid call, so the banner and ID stay in step however the filter
    ''' goes away.
    ''' </summary>
    Private Sub ExtendedGridFilterCleared() Handles ExtendedDataGridView1.ExtendedGridFilterCleared, ExtendedDataGridView1.ExtendedGridLastFilterRemoved
        Try
            DeltaCategoryID = 0
            txtDeltaCategoryName.Text = ""
            btnClearFilter.Visible = False
            ExtendedDataGridView1.Focus()
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        Finally
        End Try
    End Sub

    Private Sub btnRecalculate_Click(sender As Object, e As EventArgs) Handles btnRecalculate.Click
        Dim ErrorString As String = ""

        ' With no year selected, the click does nothing.
        If Not IsNothing(cboAcademicYearID.SelectedValue) Then
            If MsgBox("The Delta Scores will now be recalculated for Academic Year " & cboAcademicYearID.SelectedValue.ToString & ".This may take a few minutes." & vbNewLine & vbNewLine & "Continue?", MsgBoxStyle.Information + MsgBoxStyle.OkCancel, "Recalculate Delta Scores") = MsgBoxResult.Ok Then
                Try
                    Cursor.Current = Cursors.WaitCursor


                    ' The year goes to the procedure as text, matching the VarChar parameter.
                    ErrorString = Run_sp_WebPlus_Delta_Student_Stat__Delta_Student_Score_Recalculate(CStr(cboAcademicYearID.SelectedValue))
                    ' The returned text already contains any stack trace, so it is shown with an
                    ' empty second argument.
                    If ErrorString <> "" Then
                        ErrMsgbox.Show(ErrorString, "")
                    End If

                Catch ex As Exception
                    ErrMsgbox.Show(ErrorString & vbNewLine & ex.Message, ex.StackTrace)
                Finally
                    Cursor.Current = Cursors.Default
                    ' The success message depends only on ErrorString being empty after the call.
                    If ErrorString = "" Then
                        'Display the recalculated message for 4 seconds (4000 milliseconds)
                        TimerDisplay.Interval = 4000
                        lblSaveInfo.Text = "Delta Scores were recalculated successfully"
                        lblSaveInfo.Visible = True
                        'Start the timer so the save indicator will be visible for MessageDisplayTime length of time
                        TimerDisplay.Enabled = True
                    End If
                End Try
            End If
        End If
    End Sub

    ''' <summary>
    ''' Runs the recalculation procedure for one academic year. It returns "" on success and a
    ''' message when ConnectionOK is false. Any exception is caught and returned as text with its stack
    ''' trace, so callers get a message instead of an exception.
    ''' </summary>
    Private Function Run_sp_WebPlus_Delta_Student_Stat__Delta_Student_Score_Recalculate(ByVal AcademicYearID As String) As String

        ' Starting at "" makes an empty return value the success signal the caller tests.
        Dim ErrorString As String = ""
        Dim Connection As New DBConnectionString
        Dim ConnString As String = Connection.DatabaseConnectionString

        If Connection.ConnectionOK Then
            Try

                Cursor.Current = Cursors.WaitCursor

                Using conn As New SqlConnection(ConnString)
                    Using command As New SqlCommand("EXEC sp_WebPlus_Delta_Student_Stat__Delta_Student_Score_Recalculate @AcademicYearID", conn)
                        command.Parameters.Add("@AcademicYearID", SqlDbType.VarChar)
                        command.Parameters("@AcademicYearID").Value = AcademicYearID
                        command.CommandType = CommandType.Text
                        ' The timeout comes from DBConnectionString instead of SqlCommand's
                        ' default, since the prompt warns that the run can take minutes.
                        command.CommandTimeout = CInt(Connection.Timeout)
                        conn.Open()
                        command.ExecuteNonQuery()
                        conn.Close()
                    End Using
                End Using
            Catch ex As Exception
                ErrorString = "Problem Recalculating Delta Scores (sp_WebPlus_Delta_Student_Stat__Delta_Student_Score_Recalculate): " & vbNewLine & ex.Message & vbNewLine & ex.StackTrace
            Finally
                Cursor.Current = Cursors.Default
                Connection = Nothing
            End Try
        Else
            ' Distinct text for an unavailable connection, so the caller still gets a non-empty
            ' result and skips the success message.
            ErrorString = "Problem Recalculating Delta Scores (sp_WebPlus_Delta_Student_Stat__Delta_Student_Score_Recalculate): " & vbNewLine & "The database connection is not available."
        End If
        Return ErrorString

    End Function


End Class
