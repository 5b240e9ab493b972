' Event handlers for the Eng/Mat import form. They show import help, open the settings and
' import-details forms in tabs, and run the Eng/Mat summary. The summary button reads a tooltip
' message and display time from system settings. It then checks the Import table for recorded
' academic years, calls SummariseEM to run the summary procedure, and on a reply beginning
' "SUCCESS:" refreshes the label through LoadSummaryTime. PopulateOGPTables runs a separate
' procedure for one academic year.
Imports System.Data.SqlClient
Partial Public Class EngMatImportData
    Inherits System.Windows.Forms.Form

    Private Sub ImgInformation_Click(sender As Object, e As EventArgs) Handles ImgInformation.Click
        Dim p1 As String = ""
        Dim p2 As String = ""
        p1 = "If the importer reports any errors with the number of " & vbNewLine _
            & "columns, open the csv file in Notepad and remove any " & vbNewLine _
            & "extra characters from the end of the file " & vbNewLine _
            & "(e.g. hard return, spaces)." & vbNewLine _
            & "Then save the file and attempt the import again."
        ' p2 is still empty here, so the message box shows only the p1 text.
        MsgBox(p2 & p1, MsgBoxStyle.Information, ApplicationName)

    End Sub

    Private Sub btnSystemSettings_Click(sender As Object, e As EventArgs) Handles btnSystemSettings.Click
        Dim FormToOpen As New Form
        ' Main.OpenFormInTab receives the project's default SystemSettingFlag instance, not the
        ' New Form created above.
        FormToOpen = SystemSettingFlag

        Main.OpenFormInTab(FormToOpen, "System Settings - Flags")

        FormToOpen = Nothing
    End Sub

    ''' <summary>
    ''' Returns the procedure's single scalar reply, or an empty string if the command fails after
    ''' the connection opens. The caller treats that empty string as a failure because it does not
    ''' start with "SUCCESS:".
    ''' </summary>
    Private Function SummariseEM() As String
        Dim ImportSummary As String = ""

        Dim DBConnection As New DBConnectionString()
        Dim ConnectionString As String = DBConnection.DatabaseConnectionString

        Using cn As New SqlConnection(ConnectionString)
            ' Open sits outside the Try, so a connection failure escapes this function and is
            ' reported by btnSummarise_Click's own handler.
            cn.Open()
            Try
                Cursor.Current = Cursors.WaitCursor
                Using sqlCmd As New SqlCommand("EXEC sp_EngMat_Run_Populate_Summary_Tables", cn)
                    sqlCmd.CommandTimeout = DBConnection.Timeout
                    sqlCmd.CommandType = System.Data.CommandType.Text
                    ' The first column of the first result row becomes the reply string that the
                    ' caller checks for its prefix.
                    ImportSummary = sqlCmd.ExecuteScalar()
                End Using

            Catch ex As Exception
                ErrMsgbox.Show("There was a problem Populating the Summary data table" & vbCrLf _
                               & ex.Message, ex.StackTrace)
            Finally
                ' Restores the cursor whether the procedure succeeded or threw.
                Cursor.Current = Cursors.Default
            End Try
        End Using

        Return ImportSummary

    End Function

    Private Sub PopulateOGPTables(ByVal strAcYrID As Object)

        Dim DBConnection As New DBConnectionString()
        Dim ConnectionString As String = DBConnection.DatabaseConnectionString

        Using cn As New SqlConnection(ConnectionString)
            cn.Open()
            Try
                Cursor.Current = Cursors.WaitCursor
                Using sqlCmd As New SqlCommand("EXEC sp_WebPlus_Populate_OGP_Tables_After_Import @AcYrID", cn)
                    ' Prefixing "" turns a Nothing year into an empty string, so the parameter
                    ' always gets a string value.
                    sqlCmd.Parameters.AddWithValue("@AcYrID", CStr("" & strAcYrID))
                    sqlCmd.CommandTimeout = DBConnection.Timeout
                    sqlCmd.CommandType = System.Data.CommandType.Text
                    sqlCmd.ExecuteNonQuery()
                End Using


            Catch ex As Exception
                ErrMsgbox.Show("There was a problem Populating the OGP Tables " & strAcYrID & vbCrLf _
                               & ex.Message, ex.StackTrace)
            Finally
                Cursor.Current = Cursors.Default
            End Try
        End Using
    End Sub

    Private Sub LoadSummaryTime()
        Dim strDate As String = ""
        strDate = SQLData.GetSingleSQLStringValue("SELECT CAST(EngMat AS VARCHAR(25)) FROM SummaryTablePopulateTime")
        ' Len returns 0 for both Nothing and "", so a missing row or a null time shows the
        ' placeholder text.
        If Len(strDate) < 1 Then
            strDate = "(No summary created yet)"
        Else
            strDate = "Last Updated:" & strDate
        End If
        LblSummariseData.Text = strDate
    End Sub

    ''' <summary>
    ''' Runs the English/Maths summary once an Eng/Mat Student, Enrolment or QOE import has recorded
    ''' its academic years, then shows the new summary time (as CombinedImportData's Eng/Maths button).
    ''' </summary>
    Private Async Sub btnSummarise_Click(sender As Object, e As EventArgs) Handles btnSummarise.Click
        Try
            Dim Message As String = GetSingleSQLStringValue("SELECT COALESCE(SystemSettingValue, DefaultValue) FROM SystemSettingValue WHERE SystemSettingID = 75")
            Dim TimeoutSecs As Integer = GetSingleSQLIntegerValue("SELECT COALESCE(SystemSettingValue, DefaultValue) FROM SystemSettingValue WHERE SystemSettingID = 76")
            If TimeoutSecs > 0 Then
                ' Shows the tooltip 1.5 button heights above the button, for the setting's seconds
                ' converted to milliseconds. For example, 5 seconds on a 20-pixel button gives y =
                ' -30 and 5000 ms.
                ToolTipSummarise.Show(Message, btnSummarise, 0, -btnSummarise.Height * 1.5, TimeoutSecs * 1000)
            End If
            ' Yields to the message loop briefly so the tooltip can paint before the blocking
            ' database calls below run on the UI thread.
            Await Task.Delay(50)

            ' Only the presence of a non-empty year list is tested; the years themselves are not
            ' passed to SummariseEM.
            Dim AcademicYrs As String = GetSingleSQLStringValue("SELECT TOP(1) LastImportedAcYrIDs FROM Import WHERE ImportName IN ('EngMatEnrolment', 'EngMatStudent', 'EngMatQOE') AND LEN(ISNULL(LastImportedAcYrIDs,'')) > 0")
            If Len(AcademicYrs) > 0 Then
                Dim RetStr As String = SummariseEM()
                ' InStr returns 1 only when the reply starts with "SUCCESS:". An empty reply gives
                ' 0, so it takes the error branch.
                If InStr(1, RetStr, "SUCCESS:") <> 1 Then
                    ErrMsgbox.Show("There was a problem Populating the Summary data table" & vbCrLf & RetStr, RetStr)
                Else
                    LoadSummaryTime()
                End If
            Else
                MsgBox("Cannot Summarise Data until a Student, Enrolment or QOE Import has been successful", vbInformation, "OneGrade")
            End If
        Catch ex As Exception
            ErrMsgbox.Show("There was a problem determining the Academic Years to Summarise." & vbCrLf & ex.Message, ex.StackTrace)
        End Try
    End Sub

    Private Sub btnDetails_Click(sender As Object, e As EventArgs) Handles btnDetails.Click
        Try
            Dim FormToOpen As New Form
            FormToOpen = ImportLatestInformation

            Main.OpenFormInTab(FormToOpen, "Import Latest Information")

            Dim myArray As New ArrayList
            ' The filter string is handed to the details grid after the form is opened, limiting
            ' it to Eng/Mat (EM) import rows.
            myArray.Add("ImportType = 'EM'")
            ImportLatestInformation.ApplyDefaultFiltertoGrid(myArray)
            ImportLatestInformation.ShowInformation("Eng/Mat Import")

            FormToOpen = Nothing

        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try

    End Sub
End Class
