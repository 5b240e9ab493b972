' Runs the two Summarise buttons, which rebuild summary data for academic years that earlier
' imports recorded. Each handler first reads a message and a display time from system settings and
' shows a timed tooltip. It then reads a comma list of year IDs from the Import rows for its own
' import names. The standard handler calls SummariseEstActVA once per distinct year and stops at
' the first failure. The EngMat handler uses the year list only as a check that data exists, then
' calls SummariseEM once. Each handler refreshes its summary time only after success.
Imports System.data.sqlclient
Imports OneGrade.ErrMsgbox

Partial Public Class CombinedImportData
	Inherits System.Windows.Forms.Form


	Private Async Sub btnSummarise_Click(sender As Object, e As EventArgs) Handles btnSummarise.Click
		Try
			Dim DBGradeToShow As String = "", TimeoutSecs As Integer = 0
			DBGradeToShow = GetSingleSQLStringValue("SELECT COALESCE(SystemSettingValue, DefaultValue) FROM SystemSettingValue WHERE SystemSettingID = 75")
			TimeoutSecs = GetSingleSQLIntegerValue("SELECT COALESCE(SystemSettingValue, DefaultValue) FROM SystemSettingValue WHERE SystemSettingID = 76")
			If TimeoutSecs > 0 Then
				' The setting with ID 76 is taken as seconds, so a value of 5 gives 5000 ms. The
				' negative Y offset of one and a half button heights places the tooltip above the
				' button.
				ToolTipSummarise.Show(DBGradeToShow, btnSummarise, 0, -btnSummarise.Height * 1.5, TimeoutSecs * 1000)
			End If

			' Awaiting returns control to the message loop long enough for the tooltip to paint
			' before the database calls below block the UI thread.
			Await Task.Delay(50)

			Dim AcademicYrs As String = ""
			' FOR XML PATH('') joins the distinct values, putting a comma before each non-empty
			' one, and STUFF removes the first character. For example, rows '1,2' and '3' give
			' ',1,2,3' and then '1,2,3'.
			AcademicYrs = GetSingleSQLStringValue("SELECT
			STUFF(
			(SELECT 
				CASE WHEN LEN(AcYrs) = 0 THEN '' ELSE ',' END + AcYrs  
			FROM
				(
				SELECT DISTINCT
					ISNULL(LastImportedAcYrIDs,'') AS AcYrs
				FROM Import
				WHERE ImportName IN ('Enrolment', 'Student', 'QOE')
				) ImportAcYrs
			FOR XML PATH('')
			) 
			,1,1,'')
		AS ListOfAcYrs")

			If Len(AcademicYrs) > 0 Then
				Dim strSplit() As String = AcademicYrs.Split(",")
				Dim ListAcYrs As New List(Of String)
				Dim strAcYr As String = ""
				For Each strAcYr In strSplit
					ListAcYrs.Add(strAcYr)
				Next
				If ListAcYrs.Count > 0 Then
					' Different import rows can list the same year, so "1,2,2" becomes 1 and 2
					' here, and each year is summarised once.
					Dim DistinctAcYr = ListAcYrs.Distinct().ToList
					Dim RetStr As String = ""
					For Each AcYr In DistinctAcYr
						RetStr = SummariseEstActVA(AcYr)
						' Only a result that begins with "SUCCESS:" at position 1 counts as
						' success. Any other text is shown, and the remaining years are skipped.
						If InStr(1, RetStr, "SUCCESS:") <> 1 Then
							ErrMsgbox.Show("There was a problem Populating the Summary data table" & vbCrLf &
										   RetStr, RetStr)
							Exit Sub
						End If
					Next

					' This is reached only when every year succeeded.
					LoadSummaryTime()
				Else
					MsgBox("Cannot Summarise Data until a Student, Enrolment or QOE Import has been successful", vbInformation, "OneGrade")
				End If
			Else
				MsgBox("Cannot Summarise Data until a Student, Enrolment or QOE Import has been successful", vbInformation, "OneGrade")
			End If
		Catch ex As Exception
			ErrMsgbox.Show("There was a problem determining the Academic Years to Summarise." & vbCrLf & ex.Message, ex.StackTrace)
		End Try
	End Sub

	Private Async Sub btnSummariseEM_Click(sender As Object, e As EventArgs) Handles btnSummariseEM.Click
		Try
			Dim DBGradeToShow As String = "", TimeoutSecs As Integer = 0
			DBGradeToShow = GetSingleSQLStringValue("SELECT COALESCE(SystemSettingValue, DefaultValue) FROM SystemSettingValue WHERE SystemSettingID = 75")
			TimeoutSecs = GetSingleSQLIntegerValue("SELECT COALESCE(SystemSettingValue, DefaultValue) FROM SystemSettingValue WHERE SystemSettingID = 76")
			If TimeoutSecs > 0 Then
				ToolTipSummarise.Show(DBGradeToShow, btnSummariseEM, 0, -btnSummarise.Height * 1.5, TimeoutSecs * 1000)
			End If

			Await Task.Delay(50)

			Dim AcademicYrs As String = ""
			AcademicYrs = GetSingleSQLStringValue("SELECT
			STUFF(
			(SELECT 
				CASE WHEN LEN(AcYrs) = 0 THEN '' ELSE ',' END + AcYrs  
			FROM
				(
				SELECT DISTINCT
					ISNULL(LastImportedAcYrIDs,'') AS AcYrs
				FROM Import
				WHERE ImportName IN ('EngMatEnrolment', 'EngMatStudent', 'EngMatQOE')
				) ImportAcYrs
			FOR XML PATH('')
			) 
			,1,1,'')
		AS ListOfAcYrs")

			If Len(AcademicYrs) > 0 Then
				Dim strSplit() As String = AcademicYrs.Split(",")
				Dim ListAcYrs As New List(Of String)
				Dim strAcYr As String = ""
				For Each strAcYr In strSplit
					ListAcYrs.Add(strAcYr)
				Next
				If ListAcYrs.Count > 0 Then
					Dim RetStr As String = ""
					' SummariseEM takes no year, so the list above only decides whether to run it
					' at all.
					RetStr = SummariseEM()
					If InStr(1, RetStr, "SUCCESS:") <> 1 Then
						ErrMsgbox.Show("There was a problem Populating the Summary data table" & vbCrLf &
										   RetStr, RetStr)
					Else
						LoadSummaryTimeEM()
					End If
				Else
					MsgBox("Cannot Summarise Data until a Student, Enrolment or QOE Import has been successful", vbInformation, "OneGrade")
				End If
			Else
				MsgBox("Cannot Summarise Data until a Student, Enrolment or QOE Import has been successful", vbInformation, "OneGrade")
			End If
		Catch ex As Exception
			ErrMsgbox.Show("There was a problem determining the Academic Years to Summarise." & vbCrLf & ex.Message, ex.StackTrace)
		End Try
	End Sub

End Class
