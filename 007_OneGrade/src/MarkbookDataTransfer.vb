' Runs a Windows form that calls a fixed sequence of stored procedures to transfer markbook data
' for one academic year into OneGrade, using the selected year and a Server.Database name the user
' types, and that can also delete markbook data for a year. Construction binds the academic-year
' combo, then fills a grid with per-course counts of markbook entries for the selected year and
' labels listing the years that hold any or transferred markbook data. The transfer and delete
' actions refresh those same two views after they succeed. The transfer clears the temporary
' transfer tables, runs the populate and duplicate-removal procedures, clears the temporary tables
' again, and stops at the first step that reports failure; only a fully successful run is written
' to ImportHistory. The combo's SelectedValue is the shared state every year-specific query reads,
' and each stored-procedure call opens its own connection and takes its timeout from
' DBConnectionString.
Imports System.Data.SqlClient
Imports ValnoRa
Public Class MarkbookDataTransfer


    ''' <summary>
    ''' Centres the form on its parent and fills every view before it is first shown, so it opens
    ''' already showing data for the year that Load_cboAcademicYearID selected.
    ''' </summary>
    Public Sub New()

        '  InitializeComponent() procedure contains the required design-time code
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        Me.StartPosition = FormStartPosition.CenterParent

        ' Order matters: ShowCurrentMarkbook reads the combo's SelectedValue, so the combo must be
        ' bound and set first. Setting SelectedValue in code does not raise
        ' SelectionChangeCommitted, so the grid has to be filled by this explicit call rather than
        ' by the event handler.
        Load_cboAcademicYearID()
        ShowCurrentMarkbook()
        DisplayAcYearsWithMKBKData()

    End Sub

    ''' <summary>
    ''' Binds the combo to the visible academic years, then tries to select the year that contains
    ''' today's date, as returned by the database function dbo.GetAcademicYearFromDate.
    ''' </summary>
    Private Sub Load_cboAcademicYearID()
        'Get the Academic Years Populated

        ' Instantiate our String object for the OneGrade Database Connection

        Dim objDBConnStr As DBConnectionString = New DBConnectionString
        Dim strConnection As String = objDBConnStr.DatabaseConnectionString

        ' When the connection check fails nothing is bound and SelectedValue stays Nothing, so
        ' ShowCurrentMarkbook then runs its query with an empty year string.
        If objDBConnStr.ConnectionOK Then
            Try

                ' Only rows flagged Visible = 1 are offered, sorted by the table's own [Order]
                ' column; Order is bracketed because it is a T-SQL reserved word.
                Dim sql As String = "SELECT AcademicYearID FROM AcademicYear WHERE Visible = 1 ORDER BY [Order] "
                Dim strCorrectAcademicYear As String
                ' Instantiate the db Connection object and put it in the using block to auto Dispose()
                Using SqlDBConn As New SqlClient.SqlConnection(strConnection)

                    ' Open the db connection
                    SqlDBConn.Open()

                    Using sqlCommand As New SqlCommand(sql, SqlDBConn)
                        Dim reader As SqlDataReader = sqlCommand.ExecuteReader()
                        Dim dt As New DataTable()
                        dt.Load(reader)
                        ' Both members are AcademicYearID, so the year ID is what the user sees
                        ' and also what every other method reads back through SelectedValue.
                        cboAcademicYearID.ValueMember = "AcademicYearID"
                        cboAcademicYearID.DisplayMember = "AcademicYearID"
                        ' Binding a DataSource selects its first row, and that row stays selected
                        ' if the lookup below returns no year.
                        cboAcademicYearID.DataSource = dt
                    End Using
                End Using

                'Select the Academic Year of today's date
                strCorrectAcademicYear = SQLData.GetSingleSQLStringValue("SELECT dbo.GetAcademicYearFromDate(GetDate())")

                ' A blank or whitespace result leaves the first-row default in place.
                If Not String.IsNullOrWhiteSpace(strCorrectAcademicYear) Then
                    cboAcademicYearID.SelectedValue = strCorrectAcademicYear
                End If

            Catch ex As Exception
                ' One message reports any failure here, including a failure in the current-year
                ' lookup that runs after the combo has already been bound.
                ErrMsgbox.Show("There was a problem connecting to the SQL Server Database." + vbNewLine + ex.Message, ex.StackTrace)

            Finally

            End Try
        End If


    End Sub

    ''' <summary>
    ''' SelectionChangeCommitted is raised only by user changes in the UI, not by SelectedValue
    ''' assignments in code, so this reloads the grid only when the user picks another year.
    ''' </summary>
    Private Sub cboAcademicYearID_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles cboAcademicYearID.SelectionChangeCommitted
        Try
            'Change Cursor to an hour-glass type
            Cursor.Current = Cursors.WaitCursor

            ShowCurrentMarkbook()

        Catch ex As Exception
        Finally
            'Set cursor back to Default
            Cursor.Current = Cursors.Default
        End Try

    End Sub

    ''' <summary>
    ''' Fills DataGridView1 with one row per course of the selected year, together with the number
    ''' of OGP_EnrolmentElement rows linked to that course through OGP_Element, then updates the
    ''' row-count label.
    ''' </summary>
    Private Sub ShowCurrentMarkbook()
        ' Declared outside the Try so that the grid is still rebound after a failed query; if the
        ' failure came before Fill added rows, the grid shows an empty table.
        Dim dt As New DataTable()
        Dim objDBConnStr As New DBConnectionString
        Dim strConnection As String = objDBConnStr.DatabaseConnectionString
        Try

            Using sqlDBConn As New SqlConnection(strConnection)
                ' The inner joins drop any course that has no OGP_Element rows or no enrolment
                ' rows under them, so a course only appears with a count of at least 1. Grouping
                ' on code, year and title gives one row per distinct combination.
                Using cmd As New SqlCommand("SELECT 
	                                            Course.AcademicYearID,
	                                            Course.CourseCode,
	                                            Course.Title,
	                                            Count(OGP_EnrolmentElement.ID) AS [Count Of Markbook Entries]
                                            FROM
	                                            OGP_EnrolmentElement
	                                            INNER JOIN OGP_Element ON OGP_EnrolmentElement.OGP_ElementID = OGP_Element.ID
	                                            INNER JOIN Course ON OGP_Element.CourseID = Course.ID
                                            WHERE 
	                                            Course.AcademicYearID = @AcademicYearID
                                            GROUP BY
	                                            Course.CourseCode, Course.AcademicYearID, Course.Title", sqlDBConn)

                    cmd.CommandType = CommandType.Text

                    ' The command timeout comes from DBConnectionString, as it does for every
                    ' stored-procedure call in this form.
                    cmd.CommandTimeout = objDBConnStr.Timeout

                    cmd.Parameters.Add("@AcademicYearID", SqlDbType.VarChar)
                    ' Convert.ToString turns a Nothing selection into an empty string, so the
                    ' parameter always holds a string value.
                    cmd.Parameters("@AcademicYearID").Value = Convert.ToString(cboAcademicYearID.SelectedValue)

                    ' The connection is never opened explicitly; SqlDataAdapter.Fill opens a
                    ' closed connection itself and closes it again when it is done.
                    Using da As New SqlDataAdapter(cmd)

                        Using dt

                            da.Fill(dt)

                        End Using
                    End Using
                End Using
            End Using

        Catch ex As Exception
            ErrMsgbox.Show("There was an Error returning data." + vbNewLine + ex.Message, ex.StackTrace)
        End Try

        DataGridView1.DataSource = dt
        DataGridView1.Visible = True

        'Display number of rows in the DataGridView
        UpdateRowcount()

    End Sub
    ''' <summary>
    ''' Writes the grid's row count to lblRowCount: a count of 1 gives "1 row", 12 gives "12 rows",
    ''' and 0 gives an empty label rather than "0 rows".
    ''' </summary>
    Private Sub UpdateRowcount()
        Dim strRowCount As String = ""
        Try
            Dim intRowCount = DataGridView1.RowCount
            If intRowCount = 1 Then
                strRowCount = intRowCount & " row"
            ElseIf intRowCount = 0 Then
                strRowCount = ""
            Else
                strRowCount = intRowCount & " rows"
            End If
        Catch ex As Exception
            strRowCount = ""
        Finally
            ' Set in Finally so the label is always rewritten; it is cleared if reading RowCount
            ' failed.
            lblRowCount.Text = strRowCount
        End Try

    End Sub

    ''' <summary>
    ''' Fills two labels with comma-separated lists of the academic years found in OGP_Element rows.
    ''' One list is limited to rows whose UpdatedBy is 'DataTransfer'; the other covers every row.
    ''' </summary>
    Private Sub DisplayAcYearsWithMKBKData()
        'List AcYears that have Markbook rows that have been transferred
        'State whether table is not empty
        Try
            Dim strListOfAcYrsWithMkBkDataTransferred As String = ""
            Dim strListOfAcYrsWithMkBkData As String = ""

            'Get Academic Years within transferred Markbook Data
            strListOfAcYrsWithMkBkDataTransferred = SQLData.GetSingleSQLStringValue("SELECT STUFF(( SELECT DISTINCT ',' + Course.AcademicYearID FROM OGP_Element INNER JOIN Course ON OGP_Element.CourseID = Course.ID WHERE OGP_Element.UpdatedBy = 'DataTransfer' FOR XML PATH('') ),1,1,'') AS ListOfAcYrsWithTransferredData")

            'Get Academic Years with Markbook Data
            strListOfAcYrsWithMkBkData = SQLData.GetSingleSQLStringValue("SELECT STUFF(( SELECT DISTINCT ',' + Course.AcademicYearID FROM OGP_Element INNER JOIN Course ON OGP_Element.CourseID = Course.ID FOR XML PATH('') ),1,1,'') AS ListOfAcYrsWithTransferredData")

            ' Each list is built in SQL: FOR XML PATH('') joins ',' + AcademicYearID over the
            ' distinct years in no guaranteed order, so years Y1 and Y2 give ',Y1,Y2', and
            ' STUFF(...,1,1,'') deletes the leading comma to give 'Y1,Y2'. With no matching rows
            ' the SQL result is NULL. If the helper passes that back as Nothing, Length throws
            ' here and the Catch blanks both labels.
            If strListOfAcYrsWithMkBkDataTransferred.Length > 0 Then
                lblAcYrsTransferredMkBkData.Text = "AcYrs with OneGrade Markbook Data that has been transferred: " & strListOfAcYrsWithMkBkDataTransferred
            Else
                lblAcYrsTransferredMkBkData.Text = ""
            End If

            ' The second list ignores UpdatedBy, so it holds every year in the first list plus any
            ' year whose rows carry some other UpdatedBy value.
            If strListOfAcYrsWithMkBkData.Length > 0 Then
                lblAcYrsAnyMkBkData.Text = "AcYrs with any OneGrade Markbook Data: " & strListOfAcYrsWithMkBkData
            Else
                lblAcYrsAnyMkBkData.Text = ""
            End If

        Catch ex As Exception
            ' A failure in either lookup blanks both labels, so neither list is ever shown beside
            ' a stale copy of the other.
            lblAcYrsTransferredMkBkData.Text = ""
            lblAcYrsAnyMkBkData.Text = ""

        End Try


    End Sub

    ''' <summary>
    ''' Runs the whole transfer for the selected year after the user confirms; the chain of calls in
    ''' the If below is the only place the steps are put in order.
    ''' </summary>
    Private Sub btnTransfer_Click(sender As Object, e As EventArgs) Handles btnTransfer.Click

        Dim strSelectedAcYrID As String = Convert.ToString(cboAcademicYearID.SelectedValue)
        Dim strServer_DB As String = txtServerDB.Text
        ' Only emptiness is checked here. The Server.Database text goes to the procedures as a
        ' parameter value exactly as typed, without the bracketing that btnTest applies.
        If strSelectedAcYrID.Length > 0 And strServer_DB.Length > 0 Then
            If MsgBox("Do you wish to proceed with the Data Transfer?" & vbNewLine & "(It may take several minutes)", vbQuestion + vbYesNo, "OneGrade Markbook Data Transfer") = vbYes Then

                'Execute Stored Procedures in Sequence

                If ExecuteSP0(strSelectedAcYrID) AndAlso ExecuteSP1(strSelectedAcYrID, strServer_DB) AndAlso ExecuteSP2(strSelectedAcYrID, strServer_DB) AndAlso ExecuteSP3(strSelectedAcYrID, strServer_DB) AndAlso ExecuteSP3a(strSelectedAcYrID, strServer_DB) AndAlso ExecuteSP4(strSelectedAcYrID) AndAlso ExecuteSP0(strSelectedAcYrID) Then

                    ' Reached only when every step returned True. The chain clears the temporary
                    ' transfer tables (SP0), then runs elements, group allocations, enrolment
                    ' elements, duplicate removal and the OGP table load in that order, then
                    ' clears the temporary tables again. AndAlso stops at the first step that
                    ' returns False; that step has already shown its own message, and no refresh,
                    ' history row or completion message follows. No client-side transaction spans
                    ' the steps, so nothing here undoes work done by earlier steps.
                    DisplayAcYearsWithMKBKData()
                    ShowCurrentMarkbook()

                    'Record in ImportHistory 
                    RecordImportHistory()

                    ' RecordImportHistory reports its own errors and returns no result, so this
                    ' message appears even if the history row could not be saved.
                    MsgBox("Transfer Completed.", vbInformation, "OneGrade Markbook Data Transfer")
                End If

            End If
        Else
            MsgBox("Please select an AcademicYear and enter a valid Server.Database.", MsgBoxStyle.Information, Title:="OneGrade")
        End If
    End Sub

    ''' <summary>
    ''' Calls the procedure that empties the TempMarkbookDataTransfer tables for one year; the
    ''' transfer chain uses it both first and last. Like the other ExecuteSP functions, it opens its
    ''' own connection and returns True when the command runs without an exception, or shows the
    ''' error and returns False.
    ''' </summary>
    Private Function ExecuteSP0(strAcYrID As String) As Boolean
        'Empty TempMarkbookDataTransfer tables
        Dim noError As Boolean = True

        Dim objDBConnStr As DBConnectionString = New DBConnectionString
        Dim strConnection As String = objDBConnStr.DatabaseConnectionString

        Using SqlDBConn As New SqlClient.SqlConnection(strConnection)

            ' Open sits inside the Try, so a connection failure is also reported and turned into
            ' False instead of escaping to the click handler.
            Try
                ' Open the db connection
                SqlDBConn.Open()
                'Change Cursor to an hour-glass type
                Cursor.Current = Cursors.WaitCursor

                ' Instantiate DB command for the Stored Procedure, add Parameters and execute the command

                Using sqlClientSPDropTables As New System.Data.SqlClient.SqlCommand("EXEC sp_MarkbookDataTransfer_0_Delete_From_TempMarkbookDataTransfer_Tables @AcademicYearID", SqlDBConn)

                    sqlClientSPDropTables.CommandTimeout = objDBConnStr.Timeout

                    ' Add the Parameters to the stored Procedure
                    sqlClientSPDropTables.Parameters.Add("@AcademicYearID", SqlDbType.VarChar)
                    sqlClientSPDropTables.Parameters("@AcademicYearID").Value = strAcYrID

                    ' With CommandType.Text, the values are bound to the @-names inside the EXEC
                    ' text, and EXEC hands them to the procedure by position, so the order in that
                    ' text must follow the procedure's parameter order.
                    sqlClientSPDropTables.CommandType = CommandType.Text

                    ' The wait cursor set above covers this call, which can run up to the
                    ' configured timeout; Finally restores the default cursor whether the call
                    ' succeeds or fails.
                    sqlClientSPDropTables.ExecuteNonQuery()
                End Using

            Catch ex As Exception
                noError = False
                ErrMsgbox.Show("There was a problem executing sp_MarkbookDataTransfer_0_Delete_From_TempMarkbookDataTransfer_Tables " & strAcYrID & vbNewLine + ex.Message, ex.StackTrace)

            Finally
                'Set cursor back to Default
                Cursor.Current = Cursors.Default

            End Try
        End Using

        Return noError

    End Function

    ''' <summary>
    ''' Second step: runs the element-population procedure with the year and then the
    ''' Server.Database text, in that positional order; it uses the same connection, error and
    ''' return pattern as ExecuteSP0.
    ''' </summary>
    Private Function ExecuteSP1(strAcYrID As String, strServer_DB As String) As Boolean
        'PopulateElements
        Dim noError As Boolean = True

        Dim objDBConnStr As DBConnectionString = New DBConnectionString
        Dim strConnection As String = objDBConnStr.DatabaseConnectionString

        Using SqlDBConn As New SqlClient.SqlConnection(strConnection)

            Try
                ' Open the db connection
                SqlDBConn.Open()
                'Change Cursor to an hour-glass type
                Cursor.Current = Cursors.WaitCursor

                ' Instantiate DB command for the Stored Procedure, add Parameters and execute the command

                Using sqlClientSPPopulateElements As New System.Data.SqlClient.SqlCommand("EXEC sp_MarkbookDataTransfer_1_PopulateElements @AcademicYearID, @Server_DB", SqlDBConn)

                    sqlClientSPPopulateElements.CommandTimeout = objDBConnStr.Timeout

                    ' Add the Parameters to the stored Procedure
                    sqlClientSPPopulateElements.Parameters.Add("@AcademicYearID", SqlDbType.VarChar)
                    sqlClientSPPopulateElements.Parameters("@AcademicYearID").Value = strAcYrID
                    sqlClientSPPopulateElements.Parameters.Add("@Server_DB", SqlDbType.VarChar)
                    sqlClientSPPopulateElements.Parameters("@Server_DB").Value = strServer_DB

                    sqlClientSPPopulateElements.CommandType = CommandType.Text

                    sqlClientSPPopulateElements.ExecuteNonQuery()
                End Using

            Catch ex As Exception
                noError = False
                ErrMsgbox.Show("There was a problem executing sp_MarkbookDataTransfer_1_PopulateElements " & strAcYrID & " " & strServer_DB & vbNewLine + ex.Message, ex.StackTrace)

            Finally
                'Set cursor back to Default
                Cursor.Current = Cursors.Default

            End Try
        End Using

        Return noError

    End Function

    ''' <summary>
    ''' Third step: group-allocation population, with the same two positional arguments and the same
    ''' pattern.
    ''' </summary>
    Private Function ExecuteSP2(strAcYrID As String, strServer_DB As String) As Boolean
        'PopulateGroupAllocations
        Dim noError As Boolean = True

        Dim objDBConnStr As DBConnectionString = New DBConnectionString
        Dim strConnection As String = objDBConnStr.DatabaseConnectionString

        Using SqlDBConn As New SqlClient.SqlConnection(strConnection)

            Try
                ' Open the db connection
                SqlDBConn.Open()
                'Change Cursor to an hour-glass type
                Cursor.Current = Cursors.WaitCursor

                ' Instantiate DB command for the Stored Procedure, add Parameters and execute the command

                Using sqlClientSPPopulateGroupAllocations As New System.Data.SqlClient.SqlCommand("EXEC sp_MarkbookDataTransfer_2_PopulateGroupAllocations @AcademicYearID, @Server_DB", SqlDBConn)

                    sqlClientSPPopulateGroupAllocations.CommandTimeout = objDBConnStr.Timeout

                    ' Add the Parameters to the stored Procedure
                    sqlClientSPPopulateGroupAllocations.Parameters.Add("@AcademicYearID", SqlDbType.VarChar)
                    sqlClientSPPopulateGroupAllocations.Parameters("@AcademicYearID").Value = strAcYrID
                    sqlClientSPPopulateGroupAllocations.Parameters.Add("@Server_DB", SqlDbType.VarChar)
                    sqlClientSPPopulateGroupAllocations.Parameters("@Server_DB").Value = strServer_DB

                    sqlClientSPPopulateGroupAllocations.CommandType = CommandType.Text

                    sqlClientSPPopulateGroupAllocations.ExecuteNonQuery()
                End Using

            Catch ex As Exception
                noError = False
                ErrMsgbox.Show("There was a problem executing sp_MarkbookDataTransfer_2_PopulateGroupAllocations " & strAcYrID & " " & strServer_DB & vbNewLine + ex.Message, ex.StackTrace)

            Finally
                'Set cursor back to Default
                Cursor.Current = Cursors.Default

            End Try
        End Using

        Return noError

    End Function

    ''' <summary>
    ''' Fourth step: enrolment-element population, which the chain runs only after elements and
    ''' group allocations have succeeded.
    ''' </summary>
    Private Function ExecuteSP3(strAcYrID As String, strServer_DB As String) As Boolean
        'PopulateEnrolmentElements
        Dim noError As Boolean = True

        Dim objDBConnStr As DBConnectionString = New DBConnectionString
        Dim strConnection As String = objDBConnStr.DatabaseConnectionString

        Using SqlDBConn As New SqlClient.SqlConnection(strConnection)

            Try
                ' Open the db connection
                SqlDBConn.Open()
                'Change Cursor to an hour-glass type
                Cursor.Current = Cursors.WaitCursor

                ' Instantiate DB command for the Stored Procedure, add Parameters and execute the command

                Using sqlClientSPPopulateEnrolmentElements As New System.Data.SqlClient.SqlCommand("EXEC sp_MarkbookDataTransfer_3_PopulateEnrolmentElements @AcademicYearID, @Server_DB", SqlDBConn)

                    sqlClientSPPopulateEnrolmentElements.CommandTimeout = objDBConnStr.Timeout

                    ' Add the Parameters to the stored Procedure
                    sqlClientSPPopulateEnrolmentElements.Parameters.Add("@AcademicYearID", SqlDbType.VarChar)
                    sqlClientSPPopulateEnrolmentElements.Parameters("@AcademicYearID").Value = strAcYrID
                    sqlClientSPPopulateEnrolmentElements.Parameters.Add("@Server_DB", SqlDbType.VarChar)
                    sqlClientSPPopulateEnrolmentElements.Parameters("@Server_DB").Value = strServer_DB

                    sqlClientSPPopulateEnrolmentElements.CommandType = CommandType.Text

                    sqlClientSPPopulateEnrolmentElements.ExecuteNonQuery()
                End Using

            Catch ex As Exception
                noError = False
                ErrMsgbox.Show("There was a problem executing sp_MarkbookDataTransfer_3_PopulateEnrolmentElements " & strAcYrID & " " & strServer_DB & vbNewLine + ex.Message, ex.StackTrace)

            Finally
                'Set cursor back to Default
                Cursor.Current = Cursors.Default

            End Try
        End Using

        Return noError

    End Function

    ''' <summary>
    ''' Fifth step: duplicate-element removal, run after the enrolment elements are in place and
    ''' before the OGP tables are loaded.
    ''' </summary>
    Private Function ExecuteSP3a(strAcYrID As String, strServer_DB As String) As Boolean
        'RemoveDuplicateElements
        Dim noError As Boolean = True

        Dim objDBConnStr As DBConnectionString = New DBConnectionString
        Dim strConnection As String = objDBConnStr.DatabaseConnectionString

        Using SqlDBConn As New SqlClient.SqlConnection(strConnection)

            Try
                ' Open the db connection
                SqlDBConn.Open()
                'Change Cursor to an hour-glass type
                Cursor.Current = Cursors.WaitCursor

                ' Instantiate DB command for the Stored Procedure, add Parameters and execute the command

                Using sqlClientSPRemoveDuplicates As New System.Data.SqlClient.SqlCommand("EXEC sp_MarkbookDataTransfer_3a_RemoveDuplicateElements @AcademicYearID, @Server_DB", SqlDBConn)

                    sqlClientSPRemoveDuplicates.CommandTimeout = objDBConnStr.Timeout

                    ' Add the Parameters to the stored Procedure
                    sqlClientSPRemoveDuplicates.Parameters.Add("@AcademicYearID", SqlDbType.VarChar)
                    sqlClientSPRemoveDuplicates.Parameters("@AcademicYearID").Value = strAcYrID
                    sqlClientSPRemoveDuplicates.Parameters.Add("@Server_DB", SqlDbType.VarChar)
                    sqlClientSPRemoveDuplicates.Parameters("@Server_DB").Value = strServer_DB

                    sqlClientSPRemoveDuplicates.CommandType = CommandType.Text

                    sqlClientSPRemoveDuplicates.ExecuteNonQuery()
                End Using

            Catch ex As Exception
                noError = False
                ErrMsgbox.Show("There was a problem executing sp_MarkbookDataTransfer_3a_RemoveDuplicateElements " & strAcYrID & " " & strServer_DB & vbNewLine + ex.Message, ex.StackTrace)

            Finally
                'Set cursor back to Default
                Cursor.Current = Cursors.Default

            End Try
        End Using

        Return noError

    End Function

    ''' <summary>
    ''' Sixth step: loads the OGP tables and takes only the year, not the Server.Database text;
    ''' after it, the chain calls ExecuteSP0 once more.
    ''' </summary>
    Private Function ExecuteSP4(strAcYrID As String) As Boolean
        'PopulateOGPTables
        Dim noError As Boolean = True

        Dim objDBConnStr As DBConnectionString = New DBConnectionString
        Dim strConnection As String = objDBConnStr.DatabaseConnectionString

        Using SqlDBConn As New SqlClient.SqlConnection(strConnection)

            Try
                ' Open the db connection
                SqlDBConn.Open()
                'Change Cursor to an hour-glass type
                Cursor.Current = Cursors.WaitCursor

                ' Instantiate DB command for the Stored Procedure, add Parameters and execute the command

                Using sqlClientSPPopulateOGPTables As New System.Data.SqlClient.SqlCommand("EXEC sp_MarkbookDataTransfer_4_PopulateOGPTables @AcademicYearID", SqlDBConn)

                    sqlClientSPPopulateOGPTables.CommandTimeout = objDBConnStr.Timeout

                    ' Add the Parameters to the stored Procedure
                    sqlClientSPPopulateOGPTables.Parameters.Add("@AcademicYearID", SqlDbType.VarChar)
                    sqlClientSPPopulateOGPTables.Parameters("@AcademicYearID").Value = strAcYrID

                    sqlClientSPPopulateOGPTables.CommandType = CommandType.Text

                    sqlClientSPPopulateOGPTables.ExecuteNonQuery()
                End Using

            Catch ex As Exception
                noError = False
                ErrMsgbox.Show("There was a problem executing sp_MarkbookDataTransfer_4_PopulateOGPTables " & strAcYrID & vbNewLine + ex.Message, ex.StackTrace)

            Finally
                'Set cursor back to Default
                Cursor.Current = Cursors.Default

            End Try
        End Using

        Return noError

    End Function

    ''' <summary>
    ''' After confirmation, deletes all OGP markbook data for the selected year through one stored
    ''' procedure, and refreshes both views if that succeeds.
    ''' </summary>
    Private Sub btnDeleteAllMarkbookData_Click(sender As Object, e As EventArgs) Handles btnDeleteAllMarkbookData.Click
        ' SelectedValue is assigned straight to a String; with nothing selected this is Nothing,
        ' and the prompt then shows no year.
        Dim strSelectedAcYrID As String = cboAcademicYearID.SelectedValue

        If MsgBox("Do you want to delete ALL markbook data for Academic Year " & strSelectedAcYrID & "?", vbQuestion + vbYesNo, "OneGrade") = vbYes Then

            Dim objDBConnStr As DBConnectionString = New DBConnectionString
            Dim strConnection As String = objDBConnStr.DatabaseConnectionString

            Using SqlDBConn As New SqlClient.SqlConnection(strConnection)

                ' Open the db connection
                SqlDBConn.Open()

                Try
                    'Change Cursor to an hour-glass type
                    Cursor.Current = Cursors.WaitCursor

                    ' Instantiate DB command for the Stored Procedure, add Parameters and execute the command

                    Using sqlClientSPDeleteMkBkData As New System.Data.SqlClient.SqlCommand("EXEC sp_MarkbookDataTransfer_Delete_From_OGPMarkbook_Tables @AcademicYearID", SqlDBConn)

                        sqlClientSPDeleteMkBkData.CommandTimeout = objDBConnStr.Timeout

                        ' Add the Parameters to the stored Procedure
                        sqlClientSPDeleteMkBkData.Parameters.Add("@AcademicYearID", SqlDbType.VarChar)
                        sqlClientSPDeleteMkBkData.Parameters("@AcademicYearID").Value = strSelectedAcYrID

                        sqlClientSPDeleteMkBkData.CommandType = CommandType.Text

                        sqlClientSPDeleteMkBkData.ExecuteNonQuery()

                    End Using

                    ' The views are refreshed only after ExecuteNonQuery returns. On an error the
                    ' Catch shows the message, and the grid and labels keep their earlier
                    ' contents.
                    DisplayAcYearsWithMKBKData()
                    ShowCurrentMarkbook()

                Catch ex As Exception
                    ErrMsgbox.Show("There was a problem executing sp_MarkbookDataTransfer_Delete_From_OGPMarkbook_Tables " & strSelectedAcYrID & vbNewLine + ex.Message, ex.StackTrace)

                Finally
                    'Set cursor back to Default
                    Cursor.Current = Cursors.Default

                End Try
            End Using

        End If

    End Sub

    ''' <summary>
    ''' Same flow as the delete-all handler, but it calls the procedure that removes transferred
    ''' data only.
    ''' </summary>
    Private Sub btnDeleteTransferredMarkbookData_Click(sender As Object, e As EventArgs) Handles btnDeleteTransferredMarkbookData.Click
        Dim strSelectedAcYrID As String = cboAcademicYearID.SelectedValue

        If MsgBox("Do you want to delete Transferred markbook data for Academic Year " & strSelectedAcYrID & "?", vbQuestion + vbYesNo, "OneGrade") = vbYes Then

            Dim objDBConnStr As DBConnectionString = New DBConnectionString
            Dim strConnection As String = objDBConnStr.DatabaseConnectionString

            Using SqlDBConn As New SqlClient.SqlConnection(strConnection)

                ' Open the db connection
                SqlDBConn.Open()

                Try
                    'Change Cursor to an hour-glass type
                    Cursor.Current = Cursors.WaitCursor

                    ' Instantiate DB command for the Stored Procedure, add Parameters and execute the command

                    Using sqlClientSPDeleteMkBkData As New System.Data.SqlClient.SqlCommand("EXEC sp_MarkbookDataTransfer_DeleteTransferredData_From_OGPMarkbook_Tables @AcademicYearID", SqlDBConn)

                        sqlClientSPDeleteMkBkData.CommandTimeout = objDBConnStr.Timeout

                        ' Add the Parameters to the stored Procedure
                        sqlClientSPDeleteMkBkData.Parameters.Add("@AcademicYearID", SqlDbType.VarChar)
                        sqlClientSPDeleteMkBkData.Parameters("@AcademicYearID").Value = strSelectedAcYrID

                        sqlClientSPDeleteMkBkData.CommandType = CommandType.Text

                        sqlClientSPDeleteMkBkData.ExecuteNonQuery()

                    End Using

                    DisplayAcYearsWithMKBKData()
                    ShowCurrentMarkbook()

                Catch ex As Exception
                    ErrMsgbox.Show("There was a problem executing sp_MarkbookDataTransfer_DeleteTransferredData_From_OGPMarkbook_Tables " & strSelectedAcYrID & vbNewLine + ex.Message, ex.StackTrace)

                Finally
                    'Set cursor back to Default
                    Cursor.Current = Cursors.Default

                End Try
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Same flow again, calling the procedure that removes transferred data other than user-edited
    ''' rows; the confirmation prompt is split over three lines.
    ''' </summary>
    Private Sub btnDeleteTransferredMarkbookDataExceptUserData_Click(sender As Object, e As EventArgs) Handles btnDeleteTransferredMarkbookDataExceptUserData.Click
        Dim strSelectedAcYrID As String = cboAcademicYearID.SelectedValue

        If MsgBox("Do you want to delete Transferred markbook data" + vbNewLine + " EXCEPT for User edited data " + vbNewLine + "for Academic Year " & strSelectedAcYrID & "?", vbQuestion + vbYesNo, "OneGrade") = vbYes Then

            Dim objDBConnStr As DBConnectionString = New DBConnectionString
            Dim strConnection As String = objDBConnStr.DatabaseConnectionString

            Using SqlDBConn As New SqlClient.SqlConnection(strConnection)

                ' Open the db connection
                SqlDBConn.Open()

                Try
                    'Change Cursor to an hour-glass type
                    Cursor.Current = Cursors.WaitCursor

                    ' Instantiate DB command for the Stored Procedure, add Parameters and execute the command

                    Using sqlClientSPDeleteMkBkData As New System.Data.SqlClient.SqlCommand("EXEC sp_MarkbookDataTransfer_DeleteNonEditedData_From_OGPMarkbook_Tables @AcademicYearID", SqlDBConn)

                        sqlClientSPDeleteMkBkData.CommandTimeout = objDBConnStr.Timeout

                        ' Add the Parameters to the stored Procedure
                        sqlClientSPDeleteMkBkData.Parameters.Add("@AcademicYearID", SqlDbType.VarChar)
                        sqlClientSPDeleteMkBkData.Parameters("@AcademicYearID").Value = strSelectedAcYrID

                        sqlClientSPDeleteMkBkData.CommandType = CommandType.Text

                        sqlClientSPDeleteMkBkData.ExecuteNonQuery()

                    End Using

                    DisplayAcYearsWithMKBKData()
                    ShowCurrentMarkbook()

                Catch ex As Exception
                    ErrMsgbox.Show("There was a problem executing sp_MarkbookDataTransfer_DeleteNonEditedData_From_OGPMarkbook_Tables " & strSelectedAcYrID & vbNewLine + ex.Message, ex.StackTrace)

                Finally
                    'Set cursor back to Default
                    Cursor.Current = Cursors.Default

                End Try
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Adds one ImportHistory row for a completed transfer. Nothing is written if the connection
    ''' check fails, and a save error is shown but not passed back to the caller.
    ''' </summary>
    Private Sub RecordImportHistory()
        'Create a record of the Transfer in the ImportHistory Table

        Dim objDBConnStr As DBConnectionString = New DBConnectionString
        Dim strConnection As String = objDBConnStr.DatabaseConnectionString
        If objDBConnStr.ConnectionOK Then
            Try

                Using sqlDBConn As SqlClient.SqlConnection = New SqlClient.SqlConnection(strConnection)
                    ' ImportDate comes from the server's GetDate(), and the source and name are
                    ' fixed literals; only the user and the details vary.
                    Using sqlCommand As SqlCommand = New SqlCommand("INSERT ImportHistory ([ImportDate], [ImportBy], [ImportSource], [ImportName], [ImportDetails])
                                                SELECT GetDate(), @ImportBy, 'SQL', 'MarkbookDataTransfer', @ImportDetails ", sqlDBConn)

                        sqlCommand.Parameters.Add("@ImportBy", SqlDbType.VarChar)
                        sqlCommand.Parameters("@ImportBy").Value = GlobalVariables.SystemUserName
                        sqlCommand.Parameters.Add("@ImportDetails", SqlDbType.VarChar)
                        ' The details are 'PM to OG ' followed by the year currently selected in
                        ' the combo.
                        sqlCommand.Parameters("@ImportDetails").Value = "PM to OG " & cboAcademicYearID.SelectedValue
                        sqlCommand.CommandType = CommandType.Text

                        ' The connection is opened only after both parameters are set, and it is
                        ' closed explicitly before the Using blocks dispose it.
                        sqlDBConn.Open()
                        sqlCommand.ExecuteNonQuery()
                        sqlDBConn.Close()
                    End Using
                End Using

            Catch ex As Exception
                ErrMsgbox.Show("There was a problem saving the Import History to the database." & vbNewLine & ex.Message, ex.StackTrace)

            Finally
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Checks the entered Server.Database by reading one UnitID from its Unit table through the
    ''' current connection, after QuoteMultiPartName has bracketed each part.
    ''' </summary>
    Private Sub btnTest_Click(sender As Object, e As EventArgs) Handles btnTest.Click
        Dim strServerDB As String = QuoteMultiPartName(txtServerDB.Text)
        If strServerDB Is Nothing Then
            MsgBox("Please enter a valid Server.Database.", MsgBoxStyle.Information, Title:="OneGrade")
            Exit Sub
        End If
        ' For example, 'Srv.Db.' becomes '[Srv].[Db].', so the query reads '[Srv].[Db]..Unit', a
        ' four-part name with the default schema. 'Srv.Db' would become '[Srv].[Db].Unit', which
        ' SQL Server reads as database.schema.table.
        Dim sqlTest As String = "SELECT TOP(1) U.UnitID FROM " & strServerDB & ".Unit U"

        Dim intTest As Integer = SQLData.GetSingleSQLIntegerValue(sqlTest)


        ' Only a positive UnitID counts as success; any other result shows no message here.
        If intTest > 0 Then
            MsgBox("Test Successful", vbInformation, "OneGrade DataTransfer Test")
        End If


    End Sub

    ''' <summary>
    ''' Turns a dotted multi-part name into one with every non-empty part in square brackets, or
    ''' returns Nothing when the text cannot be parsed. For example, '[My]]Srv] . Db' gives
    ''' '[My]]Srv].[Db]', while '[a]b' and 'Srv.[Db' both give Nothing. Empty parts stay empty, so
    ''' 'Srv..Db' keeps its double dot, and empty input returns an empty string.
    ''' </summary>
    Private Shared Function QuoteMultiPartName(strName As String) As String
        'Split a [Server].Database.dbo style name into its parts and bracket each part
        Dim text As String = If(strName, "").Trim()
        ' Collects each part, already bracketed and escaped, in input order.
        Dim parts As New System.Collections.Generic.List(Of String)
        Dim i As Integer = 0
        Do
            ' Whitespace before each part is skipped, so spaces after a dot are ignored.
            While i < text.Length AndAlso Char.IsWhiteSpace(text(i))
                i += 1
            End While
            ' A part that starts with '[' is read as a bracketed identifier, in which ']]' stands
            ' for one literal ']' and the first single ']' ends the part.
            If i < text.Length AndAlso text(i) = "["c Then
                Dim name As New System.Text.StringBuilder()
                Dim closed As Boolean = False
                i += 1
                While i < text.Length
                    If text(i) = "]"c Then
                        If i + 1 < text.Length AndAlso text(i + 1) = "]"c Then
                            name.Append("]"c)
                            i += 2
                        Else
                            closed = True
                            i += 1
                            Exit While
                        End If
                    Else
                        name.Append(text(i))
                        i += 1
                    End If
                End While
                ' Reaching the end of the text before a closing ']' means the input is malformed.
                If Not closed Then Return Nothing
                ' The unescaped name is escaped again, so 'My]Srv' goes back to '[My]]Srv]'.
                parts.Add("[" & name.ToString().Replace("]", "]]") & "]")
                ' Spaces between the closing ']' and the next dot are allowed.
                While i < text.Length AndAlso Char.IsWhiteSpace(text(i))
                    i += 1
                End While
            Else
                ' An unbracketed part runs up to the next dot or the end of the text, and is then
                ' trimmed.
                Dim start As Integer = i
                While i < text.Length AndAlso text(i) <> "."c
                    i += 1
                End While
                Dim name As String = text.Substring(start, i - start).Trim()
                ' A bracket inside an unbracketed part, such as 'S[r', causes the whole name to be
                ' rejected.
                If name.IndexOfAny(New Char() {"["c, "]"c}) >= 0 Then Return Nothing
                ' An empty part adds an empty string, which keeps the dot positions for names such
                ' as 'Srv.Db..'.
                parts.Add(If(name.Length = 0, "", "[" & name & "]"))
            End If
            ' The loop ends only at the end of the text; after each part, the next character must
            ' be the dot separator or the name is rejected.
            If i >= text.Length Then Exit Do
            If text(i) <> "."c Then Return Nothing
            i += 1
        Loop
        ' The parts are joined back together with dots.
        Return String.Join(".", parts)
    End Function

End Class
