' Shows the Delta_Category table in a grid and lets the user recalculate Delta Scores for one
' academic year. The constructor sets up and binds the grid, then fills the year combo box from
' the distinct years in Delta_Student_Stat and preselects the year a database function returns for
' today. The recalculate button asks for confirmation and runs the stored procedure through a
' wrapper that returns error text rather than throwing. An empty string from the wrapper counts as
' success and shows a label that a timer hides four seconds later. ApplyDefaultFiltertoGrid and
' ShowInformation let a caller narrow the grid and say where the screen was opened from, and the
' clear-filter button undoes both.
Imports System.Data.SqlClient

Public Class DeltaCategory
    ''' <summary>
    ''' The constructor sets this to the EditForm value of Enums.FormMode, and the FormMode property
    ''' reads and writes it.
    ''' </summary>
    Private mFormMode As Integer   '1=Insert, 2=Update

    Public Property FormMode As Integer
        Get
            Return mFormMode
        End Get
        Set(value As Integer)
            mFormMode = value
        End Set
    End Property

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()


        Try
            Dim DeltaCategoryDataSourceColumnSpecification As New DataSourceColumnSpecification()

            'Setup the Grid
            ExtendedDataGridView1.DataSource = "Delta_Category"
            ExtendedDataGridView1.ColumnArrayList = DeltaCategoryDataSourceColumnSpecification.DeltaCategoryColumnList
            ExtendedDataGridView1.DefaultSortOrder = "ID ASC"
            ExtendedDataGridView1.DetailsForm = "DeltaCategory_Details"
            ExtendedDataGridView1.ParentGridForm = Me
            ExtendedDataGridView1.BorderStyle = BorderStyle.None
            ExtendedDataGridView1.BindGrid()

            Load_cboAcademicYearID()

            mFormMode = Enums.FormMode.EditForm

        Catch ex As Exception

            ErrMsgbox.Show(ex.Message, ex.StackTrace)

        End Try

    End Sub

    ''' <summary>
    ''' If ConnectionOK is false, the combo box stays empty and no message is shown.
    ''' </summary>
    Private Sub Load_cboAcademicYearID()
        Dim objDBCS As DBConnectionString = New DBConnectionString

        Dim strConnString As String = objDBCS.DatabaseConnectionString

        If objDBCS.ConnectionOK = True Then
            Try
                ' DISTINCT gives one entry per year, and with no ORDER BY the list keeps whatever
                ' order the server returns.
                Dim cmdString As String = "SELECT DISTINCT AcademicYearID FROM Delta_Student_Stat "

                'Populate year combobox

                Using sqlconn As New SqlConnection(strConnString)
                    sqlconn.Open()
                    Using sqlcmd As New SqlCommand(cmdString, sqlconn)
                        Dim sdr As SqlDataReader
                        sdr = sqlcmd.ExecuteReader()

                        Dim YearIDtable As New DataTable
                        ' Loading every row into a DataTable lets the combo box stay bound after
                        ' the reader and connection are disposed.
                        YearIDtable.Load(sdr)

                        cboAcademicYearID.ValueMember = "AcademicYearID"
                        cboAcademicYearID.DisplayMember = "AcademicYearID"
                        cboAcademicYearID.DataSource = YearIDtable
                    End Using
                End Using

                ' The default comes from a database function applied to the server's current date,
                ' not the client clock.
                Dim DefaultAcademicYear As String = SQLData.GetSingleSQLStringValue("SELECT dbo.GetAcademicYearFromDate(GetDate())")

                ' A blank or null result leaves the selection as the data binding set it.
                If Not String.IsNullOrWhiteSpace(DefaultAcademicYear) Then
                    cboAcademicYearID.SelectedValue = DefaultAcademicYear
                End If


            Catch ex As Exception

                ErrMsgbox.Show("There was a problem connecting to the SQL Server Database." & vbCrLf & ex.Message, ex.StackTrace)

            End Try
        End If


    End Sub


    ''' <summary>
    ''' The existing filter is cleared before the caller's defaults are applied, so filters from an
    ''' earlier call do not stack up.
    ''' </summary>
    Public Sub ApplyDefaultFiltertoGrid(filterarray As ArrayList)
        'This is being implemented for Link Table Editing.
        ExtendedDataGridView1.Refresh()
        ExtendedDataGridView1.ClearFilter()
        ExtendedDataGridView1.DefaultFilter(filterarray)
        ExtendedDataGridView1.ApplyFilter()

    End Sub

    ''' <summary>
    ''' Revealing the clear-filter button gives the user a way to undo a filter applied by
    ''' ApplyDefaultFiltertoGrid.
    ''' </summary>
    Public Sub ShowInformation(Info As String)

        txtInfo.Visible = True
        txtInfo.Text = "This screen was opened from: " & Info
        btnClearFilter.Visible = True

    End Sub

    ''' <summary>
    ''' The filter is removed and the text blanked, but txtInfo itself stays visible.
    ''' </summary>
    Private Sub ClearFilter()
        ExtendedDataGridView1.ClearFilter()
        txtInfo.Text = ""
        btnClearFilter.Visible = False
        ExtendedDataGridView1.Focus()

    End Sub

    Private Sub btnClearFilter_Click(sender As Object, e As EventArgs) Handles btnClearFilter.Click
        ClearFilter()
    End Sub
    ''' <summary>
    ''' The Tick handler disables the timer, so each time it is enabled the label is hidden exactly
    ''' once.
    ''' </summary>
    Friend WithEvents TimerDisplay As New Timer
    Private Sub TimerDisplay_Tick(sender As Object, e As EventArgs) Handles TimerDisplay.Tick
        TimerDisplay.Enabled = False
        lblSaveInfo.Visible = False
    End Sub

    Private Sub btnRecalculate_Click(sender As Object, e As EventArgs) Handles btnRecalculate.Click

        Dim msg As String = ""
        Dim recalculated As Boolean = False

        ' With no year selected, the click does nothing.
        If IsNothing(cboAcademicYearID.SelectedValue) Then
        Else

            Dim Response As Integer = MsgBox("The Delta Scores will now be recalculated for Academic Year " & cboAcademicYearID.SelectedValue.ToString() & "." &
                                             "This may take a few minutes." & vbCrLf & vbCrLf & "Continue?",
                                             MsgBoxStyle.OkCancel Or MsgBoxStyle.Information, "Recalculate Delta Scores")
            Select Case Response
                Case vbOK
                    Try
                        Cursor.Current = Cursors.WaitCursor

                        ' An empty string means the procedure ran without error; any other value
                        ' is an error message to display.
                        msg = Run_sp_WebPlus_Delta_Student_Stat__Delta_Student_Score_Recalculate(cboAcademicYearID.SelectedValue)

                        If msg = "" Then
                            recalculated = True
                        Else
                            ErrMsgbox.Show(msg, "")
                        End If

                    Catch ex As Exception

                        ErrMsgbox.Show(msg & vbCrLf & ex.Message, ex.StackTrace)

                    Finally

                        Cursor.Current = Cursors.Default

                        ' The timer is enabled last, so the label is hidden 4000 ms after it
                        ' appears.
                        If recalculated Then
                            TimerDisplay.Interval = 4000 'milliseconds
                            lblSaveInfo.Text = "The Delta Scores were recalculated successfully"
                            lblSaveInfo.Visible = True
                            TimerDisplay.Enabled = True
                        End If

                    End Try
                Case vbCancel
                    Exit Sub
            End Select


        End If

    End Sub
    ''' <summary>
    ''' Returns an empty string on success. If the connection check fails or the command throws, it
    ''' returns an error message instead, so callers test the result rather than catching
    ''' exceptions.
    ''' </summary>
    Private Function Run_sp_WebPlus_Delta_Student_Stat__Delta_Student_Score_Recalculate(ByVal AcademicYearID As String) As String
        Dim msg As String = ""
        Dim objDBCS As DBConnectionString = New DBConnectionString

        Dim strConnString As String = objDBCS.DatabaseConnectionString

        If objDBCS.ConnectionOK = True Then
            Try
                Cursor.Current = Cursors.WaitCursor

                Using sqlconn As New SqlConnection(strConnString)
                    ' The year is passed as a VarChar parameter rather than joined into the EXEC
                    ' text.
                    Using sqlcmd As New SqlCommand("EXEC sp_WebPlus_Delta_Student_Stat__Delta_Student_Score_Recalculate @AcademicYearID", sqlconn)
                        sqlcmd.Parameters.Add("@AcademicYearID", SqlDbType.VarChar)
                        sqlcmd.Parameters("@AcademicYearID").Value = AcademicYearID

                        sqlcmd.CommandType = CommandType.Text
                        ' The timeout comes from the connection settings, because the run can take
                        ' minutes, as the confirmation prompt warns.
                        sqlcmd.CommandTimeout = objDBCS.Timeout
                        sqlconn.Open()
                        sqlcmd.ExecuteNonQuery()
                        sqlconn.Close()
                    End Using
                End Using

            Catch ex As Exception

                ' The stack trace is part of the message, which is why the caller shows it with an
                ' empty trace argument.
                msg = "Problem Recalculating Delta Scores (sp_WebPlus_Delta_Student_Stat__Delta_Student_Score_Recalculate): " & vbCrLf & ex.Message & vbCrLf & ex.StackTrace

            Finally

                Cursor.Current = Cursors.Default

                objDBCS = Nothing

            End Try

        Else
            msg = "There was a problem connecting to the SQL Server Database."
        End If

        Return msg
    End Function
End Class
