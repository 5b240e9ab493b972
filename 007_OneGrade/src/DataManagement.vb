' Holds a centred dialog that runs year-scoped maintenance against the SQL Server database for the
' academic year chosen in cboAcademicYearID, which the constructor fills from the visible
' AcademicYear rows. Three buttons check that a year is selected, ask for confirmation, then hand
' the year to a worker that deletes enrolment rows or runs the OGP population procedure. Each
' worker and its button share one status label and one timer: the label shows progress or a
' validation message, and the timer hides it again after four seconds. A fourth button shows
' orphaned in-year grades for the year in ExtendedDataGridView1.
Imports System.Data.SqlClient

Public Class DataManagement
    Sub New()
        InitializeComponent()
        StartPosition = FormStartPosition.CenterParent
        ' The list is loaded only after InitializeComponent has created the combo box, so every
        ' button handler can read SelectedValue from the first click.
        Load_cboAcademicYearID()
    End Sub

    Private Sub btnRepopulateOGP_Click(Sender As Object, e As EventArgs) Handles btnRepopulateOGP.Click
        Dim strValidationMessage As String = ""

        ' The ElseIf runs only when SelectedValue is not Nothing, so its ToString call cannot
        ' fail; an empty combo, for example after a failed load, takes the first branch.
        If (IsNothing(cboAcademicYearID.SelectedValue)) Then
            strValidationMessage = String.Concat(strValidationMessage, "Please select an Academic Year from the list.")
        ElseIf (String.IsNullOrWhiteSpace(cboAcademicYearID.SelectedValue.ToString)) Then
            strValidationMessage = String.Concat(strValidationMessage, "Please select an Academic Year from the list.")
        End If

        If Len(strValidationMessage) = 0 Then

            ' Only an OK answer starts the work; Cancel or closing the box leaves the data
            ' untouched and shows nothing.
            If MsgBox("Repopulate OGP tables for Academic Year " + cboAcademicYearID.SelectedValue.ToString(), MsgBoxStyle.OkCancel + MsgBoxStyle.Question, Title:="OneGrade") = vbOK Then

                PopulateOGPTables(cboAcademicYearID.SelectedValue.ToString())

            End If

        Else

            ' The same label and timer are used for the result of PopulateOGPTables, so a
            ' validation message and a later "OK" replace each other in one place.
            lblRepopulateOGPtables.Visible = True
            TimerDisplay3.Interval = 4000
            lblRepopulateOGPtables.Text = strValidationMessage
            TimerDisplay3.Enabled = True
        End If

    End Sub

    Private Sub btnRemoveEMEnrolment_Click(sender As Object, e As EventArgs) Handles btnRemoveEMEnrolment.Click
        Dim strValidationMessage As String = ""

        ' Uses the same validation as the OGP button, with the EM label and TimerDisplay2 for
        ' feedback.
        If (IsNothing(cboAcademicYearID.SelectedValue)) Then
            strValidationMessage = String.Concat(strValidationMessage, "Please select an Academic Year from the list.")
        ElseIf (String.IsNullOrWhiteSpace(cboAcademicYearID.SelectedValue.ToString)) Then
            strValidationMessage = String.Concat(strValidationMessage, "Please select an Academic Year from the list.")
        End If

        If Len(strValidationMessage) = 0 Then

            If MsgBox("Delete EM Enrolment data for Academic Year " + cboAcademicYearID.SelectedValue.ToString(), MsgBoxStyle.OkCancel + MsgBoxStyle.Question, Title:="OneGrade") = vbOK Then

                DeleteEMEnrolment(cboAcademicYearID.SelectedValue.ToString())

            End If

        Else

            lblEMDeleteEnrolmentInfo.Visible = True
            TimerDisplay2.Interval = 4000
            lblEMDeleteEnrolmentInfo.Text = strValidationMessage
            TimerDisplay2.Enabled = True
        End If

    End Sub

    Private Sub btnRemoveVAEnrolment_Click(sender As Object, e As EventArgs) Handles btnRemoveVAEnrolment.Click
        Dim strValidationMessage As String = ""

        ' Uses the same validation again, with the VA label and TimerDisplay1 for feedback.
        If (IsNothing(cboAcademicYearID.SelectedValue)) Then
            strValidationMessage = String.Concat(strValidationMessage, "Please select an Academic Year from the list.")
        ElseIf (String.IsNullOrWhiteSpace(cboAcademicYearID.SelectedValue.ToString)) Then
            strValidationMessage = String.Concat(strValidationMessage, "Please select an Academic Year from the list.")
        End If

        If Len(strValidationMessage) = 0 Then

            If MsgBox("Delete VA Enrolment data for Academic Year " + cboAcademicYearID.SelectedValue.ToString(), MsgBoxStyle.OkCancel + MsgBoxStyle.Question, Title:="OneGrade") = vbOK Then

                DeleteVAEnrolment(cboAcademicYearID.SelectedValue.ToString())

            End If

        Else

            lblVADeleteEnrolmentInfo.Visible = True
            TimerDisplay1.Interval = 4000
            lblVADeleteEnrolmentInfo.Text = strValidationMessage
            TimerDisplay1.Enabled = True
        End If


    End Sub

    Private Sub Load_cboAcademicYearID()
        'Purpose : Load new list of AcademicYearIDs and bind to cboAcademicYearID.
        'Date: 15/08/2019

        Dim dbcs As New DBConnectionString
        Dim strCon As String = dbcs.DatabaseConnectionString
        ' When the connection check fails, the method leaves with the combo unbound and shows no
        ' message, so the buttons then report that no year is selected.
        If dbcs.ConnectionOK = False Then
            Exit Sub
        Else
            Try
                Dim strSQL As String = "SELECT AcademicYearID FROM AcademicYear WHERE Visible = 1 ORDER BY [Order] "
                Dim strDefaultAcademicYearID As String = ""
                Dim dt As DataTable

                Using conn As New SqlConnection(strCon)
                    conn.Open()
                    Using command As New SqlCommand(strSQL, conn)
                        Dim reader As SqlDataReader = command.ExecuteReader()
                        dt = New DataTable()
                        dt.Load(reader)
                        ' ValueMember and DisplayMember are set before DataSource, so binding uses
                        ' the AcademicYearID column straight away for both the shown text and
                        ' SelectedValue.
                        cboAcademicYearID.ValueMember = "AcademicYearID"
                        cboAcademicYearID.DisplayMember = "AcademicYearID"
                        cboAcademicYearID.DataSource = dt
                    End Using
                End Using

                '  Default to the current Academic Year
                strDefaultAcademicYearID = SQLData.GetSingleSQLStringValue("SELECT dbo.GetAcademicYearFromDate(GetDate())")
                ' A blank result from the database function leaves the combo on whatever item
                ' binding selected first.
                If Not (String.IsNullOrWhiteSpace(strDefaultAcademicYearID)) Then
                    cboAcademicYearID.SelectedValue = strDefaultAcademicYearID
                End If
            Catch ex As Exception
                ' Query and connection errors are reported here and not passed on, so the
                ' constructor always finishes and the form still opens.
                ErrMsgbox.Show("There was a problem connecting to the SQL Server Database." + vbNewLine + ex.Message, ex.StackTrace)
            Finally

            End Try
        End If
    End Sub

    Private Sub DeleteVAEnrolment(ByVal strAcYrID As String)
        'Purpose : Delete VA Enrolment data for Academic Year.
        'Date: 15/08/2019


        Dim strExecSQL As String = ""

        ' DoEvents lets the label paint "Please wait..." before ExecuteNonQuery blocks the UI
        ' thread.
        lblVADeleteEnrolmentInfo.Visible = True
        lblVADeleteEnrolmentInfo.Text = "Please wait..."
        Application.DoEvents()

        Dim dbcs As New DBConnectionString
        Dim strCon As String = dbcs.DatabaseConnectionString

        Using conn As New SqlConnection(strCon)
            Try
                Cursor.Current = Cursors.WaitCursor
                conn.Open()

                ' Removes every Enrolment row whose AcademicYearID equals the passed year; the
                ' year is passed as a parameter, not spliced into the text.
                strExecSQL = "DELETE Enrolment FROM Enrolment WHERE AcademicYearID = @AcademicYearID"

                Using command As New SqlCommand(strExecSQL, conn)
                    ' The timeout comes from DBConnectionString, not the SqlCommand default,
                    ' because a large delete can run longer.
                    command.CommandTimeout = dbcs.Timeout
                    command.CommandType = CommandType.Text
                    command.Parameters.AddWithValue("@AcademicYearID", strAcYrID)
                    command.ExecuteNonQuery()
                End Using

                ' The timer starts only on success, so after an error the label keeps "Please
                ' wait..." until it is next changed.
                TimerDisplay1.Interval = 4000
                lblVADeleteEnrolmentInfo.Text = "OK"
                TimerDisplay1.Enabled = True

            Catch ex As Exception
                ErrMsgbox.Show("There was a problem Deleting the VA Enrolment data from Academic Year " + strAcYrID + vbNewLine + ex.Message, ex.StackTrace)
            Finally
                Cursor.Current = Cursors.Default
            End Try
        End Using

    End Sub

    Friend WithEvents TimerDisplay1 As New Timer
    ''' <summary>
    ''' Disabling the timer first makes each start give a single tick, which hides the label once.
    ''' </summary>
    Private Sub TimerDisplay1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerDisplay1.Tick
        TimerDisplay1.Enabled = False
        lblVADeleteEnrolmentInfo.Visible = False
    End Sub

    Private Sub DeleteEMEnrolment(ByVal strAcYrID As String)
        'Purpose : Delete EM Enrolment data for Academic Year.
        'Date: 15/08/2019


        Dim strExecSQL As String = ""

        lblEMDeleteEnrolmentInfo.Visible = True
        lblEMDeleteEnrolmentInfo.Text = "Please wait..."
        Application.DoEvents()

        Dim dbcs As New DBConnectionString
        Dim strCon As String = dbcs.DatabaseConnectionString

        Using conn As New SqlConnection(strCon)
            Try
                Cursor.Current = Cursors.WaitCursor
                conn.Open()

                ' Same flow as DeleteVAEnrolment, but the rows are removed from EngMatEnrolment.
                strExecSQL = "DELETE EngMatEnrolment FROM EngMatEnrolment WHERE AcademicYearID = @AcademicYearID"

                Using command As New SqlCommand(strExecSQL, conn)
                    command.CommandTimeout = dbcs.Timeout
                    command.CommandType = CommandType.Text
                    command.Parameters.AddWithValue("@AcademicYearID", strAcYrID)
                    command.ExecuteNonQuery()
                End Using

                TimerDisplay2.Interval = 4000
                lblEMDeleteEnrolmentInfo.Text = "OK"
                TimerDisplay2.Enabled = True

            Catch ex As Exception
                ErrMsgbox.Show("There was a problem Deleting the EM Enrolment data from Academic Year " + strAcYrID + vbNewLine + ex.Message, ex.StackTrace)
            Finally
                Cursor.Current = Cursors.Default
            End Try
        End Using

    End Sub

    Friend WithEvents TimerDisplay2 As New Timer
    ''' <summary>
    ''' Disables itself before hiding the EM label, so each start hides it once.
    ''' </summary>
    Private Sub TimerDisplay2_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerDisplay2.Tick
        TimerDisplay2.Enabled = False
        lblEMDeleteEnrolmentInfo.Visible = False
    End Sub

    Private Sub PopulateOGPTables(ByVal strAcYrID As String)
        'Purpose : Repopulate OGP tables for Academic Year.
        'Date: 15/08/2019


        Dim strExecSQL As String = ""

        lblRepopulateOGPtables.Visible = True
        lblRepopulateOGPtables.Text = "Please wait..."
        Application.DoEvents()

        Dim dbcs As New DBConnectionString
        Dim strCon As String = dbcs.DatabaseConnectionString

        Using conn As New SqlConnection(strCon)
            Try
                Cursor.Current = Cursors.WaitCursor
                conn.Open()

                ' The procedure runs through a text EXEC with the year bound as @AcademicYearID,
                ' which is why CommandType stays Text.
                strExecSQL = "EXEC sp_WebPlus_Populate_OGP_Tables_After_Import @AcademicYearID"

                Using command As New SqlCommand(strExecSQL, conn)
                    command.CommandTimeout = dbcs.Timeout
                    command.CommandType = CommandType.Text
                    command.Parameters.AddWithValue("@AcademicYearID", strAcYrID)
                    command.ExecuteNonQuery()
                End Using

                ' On success the label shows "OK" for 4000 ms, then TimerDisplay3_Tick hides it.
                TimerDisplay3.Interval = 4000
                lblRepopulateOGPtables.Text = "OK"
                TimerDisplay3.Enabled = True

            Catch ex As Exception
                ' The year is joined to the message so the error names the year that failed.
                ErrMsgbox.Show("There was a problem Populating the OGP Tables " + strAcYrID + vbNewLine + ex.Message, ex.StackTrace)
            Finally
                Cursor.Current = Cursors.Default
            End Try
        End Using

    End Sub

    Friend WithEvents TimerDisplay3 As New Timer
    ''' <summary>
    ''' Also hides validation messages from btnRepopulateOGP_Click, because both start this timer.
    ''' </summary>
    Private Sub TimerDisplay3_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerDisplay3.Tick
        TimerDisplay3.Enabled = False
        lblRepopulateOGPtables.Visible = False
    End Sub

    Private Sub btnShowOrphanedInYearGrades_Click(sender As Object, e As EventArgs) Handles btnShowOrphanedInYearGrades.Click

        ' With no year selected, ToString on a Nothing SelectedValue throws, and the Catch below
        ' shows that message.
        Try
            Dim AcYrID As String = ""
            ' Quotes inside the value are doubled and the whole value is wrapped in single quotes,
            ' so it reads as a T-SQL string literal; for example O'X becomes 'O''X'.
            AcYrID = "'" + cboAcademicYearID.SelectedValue.ToString.Replace("'", "''") + "'"
            Dim sds As New DataSourceColumnSpecification

            ' The grid is given the procedure name joined to the quoted year as one string, with
            ' DataSourceType telling it to treat that string as a stored procedure call.
            ExtendedDataGridView1.DataSource = "sp_OrphanedInYearGrades" + AcYrID
            ExtendedDataGridView1.DataSourceType = "Stored Procedure"
            ' The column list comes from DataSourceColumnSpecification, and the sort string below
            ' must name columns the procedure returns.
            ExtendedDataGridView1.ColumnArrayList = sds.OrphanedInYearGradesColumnList
            ExtendedDataGridView1.DefaultSortOrder = "InYearGradeType DESC, CourseCode ASC, Surname ASC, Forenames ASC"  '20/04/2021
            ExtendedDataGridView1.ParentGridForm = Me
            ExtendedDataGridView1.BorderStyle = Windows.Forms.BorderStyle.None
            ' BindGrid comes last so the grid binds with the source, columns, sort order and
            ' parent form set above.
            ExtendedDataGridView1.BindGrid()

        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub
End Class
