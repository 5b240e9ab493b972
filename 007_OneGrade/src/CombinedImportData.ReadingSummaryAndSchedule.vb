Imports System.IO

Partial Public Class CombinedImportData
    Inherits System.Windows.Forms.Form

    Private Function GetAcademicYears() As List(Of String)
        'let the combining begin!!!

        Dim CombineDS As New DataSet
        'new datatable for the combine table
        Dim CombineDS_Table As Data.DataTable
        Dim acYearIDList As List(Of String)

        ' VA data wins whenever it has rows, and EM is used only when VA is empty. With both
        ' empty, CombineDS_Table stays Nothing and Tables.Add throws.
        If m_VAdtDataSource.Rows.Count > 0 Then
            'if we have values in the VA datatable
            CombineDS_Table = m_VAdtDataSource.Copy()

        ElseIf m_EMdtDataSource.Rows.Count > 0 Then
            'Or if we have values in the EM datatable
            CombineDS_Table = m_EMdtDataSource.Copy()

        End If

        'Add table to DataSet
        CombineDS.Tables.Add(CombineDS_Table)

        'Look at the combinedimport table AcademicYearID field only
        Dim uniqueIDs = From row In CombineDS.Tables(0)
                        Select row.Field(Of String)("AcademicYearID")
                        Distinct


        ' AcademicYearID must exist as a string column. A null value gives Nothing in the list.
        acYearIDList = uniqueIDs.ToList
        'Release the Datatable 
        CombineDS_Table = Nothing
        Return acYearIDList

        'Store a list of distinct acyearID
        'return list of string so that it can be inserted into the Import table column LastImportedAcYrIDs
    End Function


    Private Sub UpdateImportTableAcYearIDs(ByVal strAcYrs As String, ByVal intImportID As Integer)
        'If GetCombinedVAandEMData true, then update the Import table with the AcademicYearIDs 

        'Connection string set to GradeBook
        Dim conStr = New DBConnectionString
        Dim connStr = conStr.DatabaseConnectionString
        Using SQLconn As New SqlClient.SqlConnection(connStr)
            SQLconn.Open()

            ' Open sits outside the Try, so a failed connection reaches the caller while a failed
            ' update is reported here. A Nothing strAcYrs is written as an empty string.
            Try
                Using cmd As New SqlClient.SqlCommand("UPDATE Import SET LastImportedAcYrIDs = @AcYrs WHERE ID = " & intImportID, SQLconn)
                    cmd.Parameters.AddWithValue("@AcYrs", If(strAcYrs, ""))
                    cmd.CommandTimeout = conStr.Timeout
                    cmd.CommandType = CommandType.Text
                    cmd.ExecuteNonQuery()
                End Using

            Catch ex As Exception
                ErrMsgbox.Show("The academic years could not be saved to the Import table." & vbNewLine & ex.Message, ex.StackTrace)
            End Try

        End Using
    End Sub

    Private Sub SetUpDataGridViewTooltip()
        ''This code finds the text (!) and removes it from the text displayed in the datagrid cell.
        ''The text which follows the (!) is set as the tooltip.

        For Each row As DataGridViewRow In DataGridView1.Rows

            For colIndex As Integer = 0 To DataGridView1.ColumnCount - 1
                ' Value must not be Nothing here, since ToString is called on it directly. DBNull
                ' reads as empty and is left alone. After the rewrite below the marker is gone, so
                ' running this again does not flag the cell again.
                If IIf(String.IsNullOrWhiteSpace(row.Cells(colIndex).Value.ToString),
                    "", Trim(row.Cells(colIndex).Value.ToString)).Contains("(!)") Then

                    row.Cells(colIndex).Style.BackColor = Drawing.Color.Red
                    row.Cells(colIndex).Style.ForeColor = Drawing.Color.White

                    ' 1. Get location of (!)
                    Dim locationOfString = InStr(1, Trim(Trim(CType(row.Cells(colIndex).Value(), String))).ToUpper, "(!)", CompareMethod.Text) + 3

                    ' 2. Get everything after (!)
                    Dim TooltipText = (Mid(Trim(row.Cells(colIndex).Value).ToString, locationOfString))
                    ' 3. Get everything before (!)
                    Dim DataText = Trim(Mid(Trim(row.Cells(colIndex).Value).ToString, 1, locationOfString - 4))

                    row.Cells(colIndex).ToolTipText = TooltipText
                    ' datagrid text
                    row.Cells(colIndex).Value = DataText
                End If

            Next colIndex
        Next
    End Sub

    Private Sub datagridview1_CellMouseDown(sender As Object, e As DataGridViewCellMouseEventArgs) Handles DataGridView1.CellMouseDown
        Try
            ' A row or column index of -1 means a header was clicked, and headers get neither the
            ' menu nor the tooltip.
            If e.Button = MouseButtons.Right AndAlso e.ColumnIndex >= 0 And e.RowIndex >= 0 Then
                DataGridView1.ClearSelection()
                DataGridView1.CurrentCell = DataGridView1.Rows(e.RowIndex).Cells(e.ColumnIndex)
                dgviewcell = DataGridView1.CurrentCell
                DataGridView1.Rows(e.RowIndex).Cells(e.ColumnIndex).Selected = True

                ' A Copy item is added on every right-click. Close_ContextmenuStrip clears the
                ' items when the menu closes, so the menu holds at most one Copy.
                SetUpCopyRClickMenu()

            End If
            If e.Button = MouseButtons.Left AndAlso e.ColumnIndex >= 0 And e.RowIndex >= 0 Then
                ' A left click shows that cell's problem text, which SetUpDataGridViewTooltip
                ' stored as the tooltip. Cells without a marker show an empty tip.
                ViewFilter(DataGridView1.Rows(e.RowIndex).Cells(e.ColumnIndex).ToolTipText)

            End If


        Catch ex As Exception

        End Try
    End Sub

    Private m_ViewFilterTip As ToolTip

    Private Sub ViewFilter(ByVal strTooltiptext)

        If m_ViewFilterTip IsNot Nothing Then m_ViewFilterTip.Dispose()
        Dim Msg As New ToolTip
        m_ViewFilterTip = Msg
        Msg.ToolTipTitle = "Field Problem:"
        Msg.UseFading = True
        Msg.UseAnimation = True
        Msg.IsBalloon = False


        ' Each click makes a new ToolTip that shows at the grid for 5 seconds.
        Msg.Show(strTooltiptext, DataGridView1, 5000)

    End Sub


    Private Sub SetUpCopyRClickMenu()

        Dim tbitemc As New ToolStripButton
        tbitemc.Text = "Copy"
        tbitemc.AutoSize = False
        tbitemc.Width = 50
        tbitemc.TextAlign = ContentAlignment.MiddleLeft
        ContextMenuStrip1.Items.Add(tbitemc)

        AddHandler tbitemc.Click, Sub(Sendertb As Object, eventargstb As EventArgs)
                                      CopyText()
                                  End Sub
    End Sub

    Private Sub CopyText()
        Try
            Clipboard.SetText(dgviewcell.Value.ToString())
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try

    End Sub

    Private Sub Close_ContextmenuStrip(sender As Object, e As ToolStripDropDownClosingEventArgs) Handles ContextMenuStrip1.Closing
        'This procecure closes the ContextmenuStrip but then removes all the items from it which 
        'in previous code were added so that new menu items could be added
        Try
            ' Without this clear, each right-click would add another Copy entry.
            ContextMenuStrip1.Items.Clear()
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)

        End Try

    End Sub

    Private Function ReadCSVFile(strFilePathandName As String, AcademicYearIDcsv As String, ImportSpec As List(Of List(Of String))) As System.Data.DataTable


        Dim ProgBardec As Integer = 20
        Dim progBar As Integer = 0
        Dim NumberOfLines As Integer
        Dim numColumns As Integer


        Try
            NumberOfLines = File.ReadAllLines(strFilePathandName).Length

        Catch ex As Exception
            ' If the file can't be read here, 20000 is used as the line count, and only the
            ' progress bar uses it.
            NumberOfLines = 20000
        End Try


        'Read csv file into a DataTable


        Me.lblProgressBar.Text = "Reading File."

        numColumns = ImportSpec.Count - 1


        Dim counter As Integer
        counter = 1
        Dim skippedLines As Integer = 0

        Dim MyDataTable As Data.DataTable
        Dim MyDataColumn As Data.DataColumn
        Dim MyDataRow As Data.DataRow

        Using csvParser As New Microsoft.VisualBasic.FileIO.TextFieldParser(strFilePathandName)

        'Add MyDataColumn by Giving it’s Data Type and ColumnName

        csvParser.TextFieldType = FileIO.FieldType.Delimited
        csvParser.SetDelimiters(",")

        Dim linesOfText As String()
        MyDataTable = Nothing

        ' A line that ReadFields can't parse, or that fails while its row is filled, is skipped by
        ' the Catch and counted for a warning after the loop. It leaves no row and no counter
        ' step. An empty file leaves MyDataTable as Nothing, and that is what's returned.
        While Not csvParser.EndOfData

            'read in a line
            Try
                linesOfText = csvParser.ReadFields

                If Not linesOfText Is Nothing Then


                    If MyDataTable Is Nothing Then
                        MyDataTable = New DataTable("TextFileTable")

                        'create the column information for the DataTable
                        MyDataColumn = New DataColumn

                        ' ID holds the line counter as text and is read-only once rows are added.
                        MyDataColumn.DataType = System.Type.GetType("System.String")
                        MyDataColumn.ColumnName = "ID"
                        MyDataColumn.Caption = "ID"
                        MyDataColumn.ReadOnly = True
                        MyDataColumn.Unique = False
                        MyDataTable.Columns.Add(MyDataColumn)

                        'This is to account for the check box at the start of each row for Education
                        numColumns = linesOfText.GetUpperBound(0)

                        ' The column count comes from the first line read, not from ImportSpec.
                        ' Imports 7 and 5 get one more column than that line has fields, because
                        ' AcademicYearID is filled from AcademicYearIDcsv.
                        If ImportID = 7 Or ImportID = 5 Then
                            numColumns = numColumns + 1
                        End If

                        For columnIndex = 0 To numColumns
                            MyDataColumn = New DataColumn

                            MyDataColumn.DataType = System.Type.GetType("System.String")

                            MyDataColumn.ColumnName = ImportSpec(columnIndex + 1)(0)
                            MyDataColumn.Caption = ImportSpec(columnIndex + 1)(0)

                            ' Each imported field may hold at most 5000 characters.
                            MyDataColumn.MaxLength = 5000
                            MyDataColumn.ReadOnly = False
                            MyDataColumn.Unique = False

                            MyDataTable.Columns.Add(MyDataColumn)

                        Next
                    End If


                    MyDataRow = MyDataTable.NewRow
                    MyDataRow("ID") = counter

                    If ImportID = 7 Or ImportID = 5 Then
                        MyDataRow("AcademicYearID") = AcademicYearIDcsv
                    End If

                    'This is to account for the check box at the start of each row
                    numColumns = linesOfText.GetUpperBound(0)

                    ' For imports 7 and 5 the file's fields start at spec entry 2 instead of entry
                    ' 1. A line with more fields than the table has columns throws here. The
                    ' Catch below then skips and counts that line, and counter does not move on.
                    For i = 0 To numColumns

                        If ImportID = 7 Or ImportID = 5 Then
                            MyDataRow(ImportSpec(i + 2)(0)) = linesOfText(i).ToString
                        Else
                            MyDataRow(ImportSpec(i + 1)(0)) = linesOfText(i).ToString
                        End If
                    Next

                    'DO NOT READ IN SECOND LINE OF BAD DATA FOR ALPS AND FFT
                    If (ImportID = 7 Or ImportID = 5) And counter = 1 Then
                    Else
                        MyDataTable.Rows.Add(MyDataRow)
                    End If

                    'Add one to counter
                    counter = counter + 1

                    'Code to display the progress bar.
                    Try
                        ' Moves the bar from 20 towards 40 across the file. With 1,000 lines,
                        ' counter 500 gives 20 + (20 / 1000) * 500 = 30. A value past the bar's
                        ' Maximum throws and is ignored here.
                        progBar = 20 + (ProgBardec / NumberOfLines) * counter
                        ProgressBar1.Value = progBar

                    Catch ex As Exception

                    End Try

                End If

            Catch
                skippedLines = skippedLines + 1

            End Try

        End While

        If skippedLines > 0 Then
            MsgBox(skippedLines & " line(s) of the file could not be read and were not imported.", MsgBoxStyle.Exclamation, GlobalVariables.ApplicationName)
        End If

        ' Remove throws if a column isn't in the table, so the spec for import 5 must define both
        ' names.
        If ImportID = 5 AndAlso MyDataTable IsNot Nothing Then
            'Delete FORVUSID and LAESTAB columns for FFT
            MyDataTable.Columns.Remove("FORVUSID")
            MyDataTable.Columns.Remove("Laestab")
        End If

        csvParser.Dispose()
        Return MyDataTable
        End Using

        'Dont read in second row for ALPS data

    End Function


    Private Sub ImgInformation_Click(sender As Object, e As EventArgs) Handles ImgInformation.Click
        Dim strinfo As String = ""
        Dim strpath As String = ""
        strinfo = "If the importer reports any errors with the number of " & vbCrLf & "columns, open the csv file in Notepad and remove any " & vbCrLf & "extra characters from the end of the file " & vbCrLf & "(e.g. hard return, spaces)." & vbCrLf & "Then save the file and attempt the import again."
        MsgBox(strpath & strinfo, MsgBoxStyle.Information, GlobalVariables.ApplicationName)

    End Sub

    Private Sub btnSystemSettings_Click(sender As Object, e As EventArgs) Handles btnSystemSettings.Click
        Dim frm As New Form
        frm = SystemSettingFlag
        Main.OpenFormInTab(frm, "System Settings - Flags")
        frm = Nothing
    End Sub

#Region "Summaries"
    Private Function SummariseEstActVA(strAcYrID) As String
        'Run in System setting when combine import ahs imported and when the summarise button is clicked by the user.
        Dim strErrs As String = ""


        Dim conStr = New DBConnectionString
        Dim connStr = conStr.DatabaseConnectionString

        Using SQLconn As New SqlClient.SqlConnection(connStr)
            ' Open is outside the Try, so a connection failure reaches the caller instead of the
            ' ERROR text.
            SQLconn.Open()

            Try
                Cursor.Current = Cursors.WaitCursor
                'Azure facility 
                Using cmd As New SqlClient.SqlCommand("EXEC sp_populate_EstActVA @AcYrID", SQLconn)
                    cmd.Parameters.AddWithValue("@AcYrID", "" & strAcYrID)
                    cmd.CommandTimeout = conStr.Timeout
                    cmd.CommandType = CommandType.Text
                    ' The procedure's scalar result is treated as error text, and anything longer
                    ' than one character goes back to the caller. With no result row strErrs
                    ' becomes Nothing, which Len counts as 0. An exception here comes back in the
                    ' return value prefixed "ERROR:" rather than being shown.
                    strErrs = cmd.ExecuteScalar
                End Using
                If Len(strErrs) > 1 Then
                    Return strErrs
                End If
            Catch ex As Exception
                strErrs = "ERROR:There was a problem Populating the Summary data table" & strAcYrID & vbCrLf & ex.Message & vbCrLf & ex.StackTrace
            Finally
                ' Restored in Finally so the wait cursor clears even when the procedure fails.
                Cursor.Current = Cursors.Default
            End Try

        End Using
        Return strErrs

    End Function
    Private Function SummariseEM() As String

        Dim strErrs As String = ""

        'Connection string set to GradeBook
        Dim conStr = New DBConnectionString
        Dim connStr = conStr.DatabaseConnectionString

        Using SQLconn As New SqlClient.SqlConnection(connStr)
            SQLconn.Open()

            Try
                Cursor.Current = Cursors.WaitCursor
                'Azure 
                Using cmd As New SqlClient.SqlCommand("EXEC sp_EngMat_Run_Populate_Summary_Tables", SQLconn)
                    cmd.CommandTimeout = conStr.Timeout
                    cmd.CommandType = CommandType.Text
                    strErrs = cmd.ExecuteScalar
                End Using
                If Len(strErrs) > 1 Then
                    Return strErrs
                End If
            Catch ex As Exception
                ' Unlike SummariseEstActVA, an exception here is shown in a dialog and an empty
                ' string is returned.
                ErrMsgbox.Show("There was a problem Populating the Summary data table" & vbCrLf & ex.Message, ex.StackTrace)
            Finally
                Cursor.Current = Cursors.Default
            End Try

        End Using
        Return strErrs

    End Function
    Private Sub LoadSummaryTime()

        'Select value from the summary populate time table.

        Dim strResult As String = ""

        strResult = SQLData.GetSingleSQLStringValue("SELECT CAST(EstActVA AS VARCHAR(17)) FROM SummaryTablePopulateTime")
        ' Len treats Nothing as 0, so a null or missing time shows "Not yet created."
        If Len(strResult) < 1 Then
            LblSummariseData.Text = "Not yet created."
        Else
            LblSummariseData.Text = strResult
        End If
    End Sub
    Private Sub LoadSummaryTimeEM()
        'set text value to time from the summary populate time table

        Dim strResult As String = ""

        strResult = SQLData.GetSingleSQLStringValue("SELECT CAST(EngMat AS VARCHAR(17)) FROM SummaryTablePopulateTime")
        If Len(strResult) < 1 Then
            LblSummariseDataEM.Text = "Not yet created."
        Else
            LblSummariseDataEM.Text = strResult
        End If

    End Sub
#End Region

#Region "Education Form"
    Private Sub btnDetails_Click(sender As Object, e As EventArgs) Handles btnDetails.Click
        'I Need to open the form from the main form, not within this function otherwise
        'it will try to open it twice.

        Try
            Dim frm As New Form
            frm = ImportLatestInformation

            Main.OpenFormInTab(frm, "Import Latest Information")
            Dim strFilterList As New ArrayList()
            ' Limits the information grid to combined import entries.
            strFilterList.Add("CombinedImport = 'Combined'")
            ImportLatestInformation.ApplyDefaultFiltertoGrid(strFilterList)
            ImportLatestInformation.ShowInformation("Combined Import")
            frm = Nothing
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)

        End Try

    End Sub
#End Region

    Private Sub LoadSchedule(ByVal intImportID As Integer)
        'Get the properties the scheduler needs to execute a job
        Dim startTime As DateTime
        ' intScheduleID stays 0 unless a row is read. At 0 the controls are left as they are, so
        ' these defaults never reach the screen.
        Dim intScheduleID As Integer = 0
        Dim startDate As Nullable(Of DateTime) = Today
        Dim endDate As Nullable(Of DateTime) = DateAdd(DateInterval.Year, 1, Today)
        Dim intJobID As Integer
        Dim enabled As Boolean = False
        Dim mon As Boolean = False
        Dim tues As Boolean = False
        Dim wed As Boolean = False
        Dim thurs As Boolean = False
        Dim fri As Boolean = False
        Dim sat As Boolean = False
        Dim sun As Boolean = False


        'Connection string set to GradeBook
        Dim conStr = New DBConnectionString
        Dim connStr = conStr.DatabaseConnectionString

        If conStr.ConnectionOK Then

            Try
                Using DBconn As New SqlClient.SqlConnection(connStr)
                    'The schedule of the import job
                    Using cmd As New SqlClient.SqlCommand("SELECT JobSchedule.* FROM JobSchedule INNER JOIN Job ON JobSchedule.JobID = Job.ID WHERE Job.JobTypeRefID = @ImportID AND Job.JobType = 'Import'", DBconn)
                        cmd.Parameters.Add("@ImportID", SqlDbType.Int)
                        cmd.Parameters.Item("@ImportID").Value = intImportID
                        cmd.CommandType = CommandType.Text
                        DBconn.Open()
                        Dim reader As SqlClient.SqlDataReader = cmd.ExecuteReader()
                        ' If more than one schedule row matches, the last one read is what's
                        ' shown. StartExecution supplies both the start date and the start time.
                        While reader.Read()
                            startDate = reader("StartExecution")
                            ' A null StopExecution becomes Nothing, which blanks the end-date
                            ' picker below.
                            endDate = IIf(reader("StopExecution").ToString = "", Nothing, reader("StopExecution"))
                            startTime = reader("StartExecution")
                            intJobID = reader("JobID")
                            enabled = reader("Enabled")
                            mon = reader("ExecuteMonday")
                            tues = reader("ExecuteTuesday")
                            wed = reader("ExecuteWednesday")
                            thurs = reader("ExecuteThursday")
                            fri = reader("ExecuteFriday")
                            sat = reader("ExecuteSaturday")
                            sun = reader("ExecuteSunday")
                            intScheduleID = reader("ID")
                        End While
                        DBconn.Close()
                    End Using
                End Using
            Catch ex As Exception
                ErrMsgbox.Show("The settings could Not be read from the database." & vbNewLine & ex.Message, ex.StackTrace)
            Finally

            End Try

        End If

        'Display the schedule settings on the screen
        If intScheduleID > 0 Then
            txtStartDate.Text = startDate.Value
            If Not IsNothing(endDate) Then 'Check for nothing
                txtEndDate.Value = endDate.Value
                txtEndDate.Checked = True
                txtEndDate.CustomFormat = "dd/MM/yyyy"
            Else
                ' A single-space custom format shows the picker empty. txtEndDate_ValueChanged
                ' brings the date format back once a date is picked.
                txtEndDate.CustomFormat = " "
                txtEndDate.Format = DateTimePickerFormat.Custom
                txtEndDate.Checked = False
            End If
            txtStartTime.Text = startTime.ToShortTimeString
            ChkEnabled.Checked = enabled

            chkMonday.Checked = mon
            chkTuesday.Checked = tues
            chkWednesday.Checked = wed
            chkThursday.Checked = thurs
            chkFriday.Checked = fri
            chkSaturday.Checked = sat
            chkSunday.Checked = sun

        End If
    End Sub

    Private Sub btnSaveSchedule_Click(sender As Object, e As EventArgs) Handles btnSaveSchedule.Click
        Dim strSQL As String
        Dim intImportID = GetImport()
        strSQL = "SELECT WinAuth FROM Import WHERE ID = " & intImportID.ToString
        ' Non-zero WinAuth means integrated security. The scheduled service can't run a job that
        ' way, so saving is refused.
        If SQLData.GetSingleSQLIntegerValue(strSQL) <> 0 Then  'Integrated
            MsgBox("Windows Authentication cannot be used by the Import service to execute a scheduled job.", MsgBoxStyle.Information, "OneGrade")
        Else
            SaveSchedule(intImportID)
        End If

    End Sub

    Private Sub SaveSchedule(ByVal intImportID As Integer)

        'Save the properties required for the schedule to be executed at an interval
        If intImportID > 0 Then

            'Connection string set to GradeBook
            Dim conStr = New DBConnectionString
            Dim connStr = conStr.DatabaseConnectionString

            If conStr.ConnectionOK Then

                ' The UPDATE touches every schedule row whose job is an Import with this reference
                ' ID.
                Dim blnSaved As Boolean = False
                Try
                    Using DBconn As New SqlClient.SqlConnection(connStr)
                        'The schedule of the import job

                        Using cmd As New SqlClient.SqlCommand("UPDATE JobSchedule SET 
                                                                StartExecution = @StartExecution, StopExecution = @StopExecution, ExecuteSunday = @ExecuteSunday,
                                                                ExecuteMonday = @ExecuteMonday, ExecuteTuesday = @ExecuteTuesday, ExecuteWednesday = @ExecuteWednesday,
                                                                ExecuteThursday = @ExecuteThursday, ExecuteFriday = @ExecuteFriday, ExecuteSaturday = @ExecuteSaturday,
                                                                Enabled = @Enabled 
                                                        FROM JobSchedule INNER JOIN Job ON JobSchedule.JobID = Job.ID WHERE Job.JobTypeRefID = @ID AND Job.JobType = 'Import'", DBconn)

                            Dim StartDate As DateTime = txtStartDate.Text
                            Dim startTime As DateTime = txtStartTime.Text

                            cmd.Parameters.Add("@ID", SqlDbType.Int)
                            cmd.Parameters.Item("@ID").Value = ImportID

                            cmd.Parameters.Add("@StartExecution", SqlDbType.DateTime)
                            ' The date comes from the start-date picker and the time of day from
                            ' the time picker. A start date with time 06:30 is stored as that day
                            ' at 06:30.
                            cmd.Parameters.Item("@StartExecution").Value = StartDate.Date.Add(startTime.TimeOfDay)

                            cmd.Parameters.Add("@StopExecution", SqlDbType.DateTime)
                            ' The end date is stored at midnight. An unchecked picker stores NULL,
                            ' meaning no stop date.
                            cmd.Parameters.Item("@StopExecution").Value = IIf(txtEndDate.Checked, txtEndDate.Value.Date, DBNull.Value)

                            cmd.Parameters.Add("@ExecuteSunday", SqlDbType.Bit)
                            cmd.Parameters.Item("@ExecuteSunday").Value = chkSunday.Checked

                            cmd.Parameters.Add("@ExecuteMonday", SqlDbType.Bit)
                            cmd.Parameters.Item("@ExecuteMonday").Value = chkMonday.Checked

                            cmd.Parameters.Add("@ExecuteTuesday", SqlDbType.Bit)
                            cmd.Parameters.Item("@ExecuteTuesday").Value = chkTuesday.Checked

                            cmd.Parameters.Add("@ExecuteWednesday", SqlDbType.Bit)
                            cmd.Parameters.Item("@ExecuteWednesday").Value = chkWednesday.Checked

                            cmd.Parameters.Add("@ExecuteThursday", SqlDbType.Bit)
                            cmd.Parameters.Item("@ExecuteThursday").Value = chkThursday.Checked

                            cmd.Parameters.Add("@ExecuteFriday", SqlDbType.Bit)
                            cmd.Parameters.Item("@ExecuteFriday").Value = chkFriday.Checked

                            cmd.Parameters.Add("@ExecuteSaturday", SqlDbType.Bit)
                            cmd.Parameters.Item("@ExecuteSaturday").Value = chkSaturday.Checked

                            cmd.Parameters.Add("@Enabled", SqlDbType.Bit)
                            cmd.Parameters.Item("@Enabled").Value = ChkEnabled.Checked

                            cmd.CommandType = CommandType.Text
                            DBconn.Open()
                            cmd.ExecuteNonQuery()
                            blnSaved = True

                            DBconn.Close()
                        End Using

                    End Using
                Catch ex As Exception
                    ErrMsgbox.Show("The settings could Not be Saved to the database." & vbNewLine & ex.Message, ex.StackTrace)
                Finally
                    ' The label shows once for 5 seconds, then the Tick handler hides it and turns
                    ' the timer off.
                    If blnSaved Then
                        TimerDisplay.Interval = 5000
                        lblSaveInformation.Text = "Saved successfully"
                        lblSaveInformation.Visible = True
                        TimerDisplay.Enabled = True
                    End If
                End Try
            End If
        End If
    End Sub

    Private Sub TimerDisplay_Tick(sender As Object, e As EventArgs) Handles TimerDisplay.Tick
        ' Turning the timer off first makes the tick fire only once per save.
        TimerDisplay.Enabled = False
        lblSaveInformation.Visible = False
    End Sub

    Private Sub txtEndDate_ValueChanged(sender As Object, e As EventArgs) Handles txtEndDate.ValueChanged
        ' Restores a visible format after LoadSchedule blanked the picker with " ".
        txtEndDate.CustomFormat = "dd/MM/yyyy"

    End Sub

    Private Sub LoadTooltips()
        Dim toolTip1 As New ToolTip()

        toolTip1.IsBalloon = True
        toolTip1.UseFading = True
        toolTip1.AutoPopDelay = 8000

        Dim strImportSpecification As String = "Import Specifications and Job Scheduling Information."

        toolTip1.SetToolTip(lblImportSpecs, strImportSpecification)

    End Sub

    Private Sub lblImportSpecs_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lblImportSpecs.LinkClicked
        'This opens the page held in the link data.
        System.Diagnostics.Process.Start(e.Link.LinkData.ToString)
        Exit Sub
    End Sub

End Class
