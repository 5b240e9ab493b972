' Summarises imported data once for each distinct academic year recorded by the Enrolment, Student
' and QOE imports. It first shows a configurable tooltip taken from system settings 75 and 76. It
' then collects the years, runs SummariseEstActVA for each one, and stops at the first failure.
' LoadSummaryTime runs only when every year has succeeded.
Imports System.Data.SqlClient
Imports System.IO
Imports System.Xml
Imports System.Linq

Partial Public Class ImportData
	Inherits System.Windows.Forms.Form

	Private Async Sub btnSummarise_Click(sender As Object, e As EventArgs) Handles btnSummarise.Click

		Dim SummaryMessage As String = ""
		Dim SummaryMessageDuration As Integer = 0

		SummaryMessage = SQLData.GetSingleSQLStringValue("SELECT COALESCE(SystemSettingValue, DefaultValue) FROM SystemSettingValue WHERE SystemSettingID = 75")
		SummaryMessageDuration = SQLData.GetSingleSQLIntegerValue("SELECT COALESCE(SystemSettingValue, DefaultValue) FROM SystemSettingValue WHERE SystemSettingID = 76")

		If SummaryMessageDuration > 0 Then

			' The duration setting is in seconds and the tooltip expects milliseconds. A duration
			' of 5 shows the tooltip for 5000 ms, and a button 30 pixels high places it 45 pixels
			' above the button.
			ToolTipSummarise.Show(SummaryMessage, btnSummarise, 0, -(btnSummarise.Height * 1.5), SummaryMessageDuration * 1000)

		End If

		' The short await yields to the UI thread so the tooltip is painted before the
		' long-running summary work starts.
		Await Task.Delay(50)

		Try

			Dim strListOfAcYrs As String = ""
			' Each non-empty LastImportedAcYrIDs value is prefixed with a comma, and STUFF removes
			' the first character. Values '3,4', '' and '4' give ",3,4,4", which becomes "3,4,4".
			strListOfAcYrs = SQLData.GetSingleSQLStringValue("SELECT
			STUFF(
			(SELECT 
				CASE WHEN LEN(AcYrs) = 0 THEN '' ELSE ',' END + AcYrs  
			FROM
				(
				SELECT 
					ISNULL(LastImportedAcYrIDs,'') AS AcYrs
				FROM Import
				WHERE ImportName IN ('Enrolment', 'Student', 'QOE')
				) ImportAcYrs
			FOR XML PATH('')
			) 
			,1,1,'')
		AS ListOfAcYrs")

			If Len(strListOfAcYrs) > 0 Then

				Dim ArrayOfStrings() As String = strListOfAcYrs.Split(",")

				Dim list1 As New List(Of String)

				Dim strHolder As String = ""

				For Each s As String In ArrayOfStrings
					strHolder = s
					list1.Add(strHolder)
				Next

				If list1.Count > 0 Then

					' Distinct turns "3,4,4" into 3 and 4, so each year is summarised once.
					Dim unique_list As List(Of String) = list1.Distinct.ToList()

					Dim strErrorHolder As String = ""

					For Each strAcademicYearID As String In unique_list

						strErrorHolder = SummariseEstActVA(strAcademicYearID)

						' Any result longer than one character that does not start with "SUCCESS:"
						' counts as a failure. It stops the remaining years and skips
						' LoadSummaryTime.
						If Len(strErrorHolder) > 1 AndAlso InStr(1, strErrorHolder, "SUCCESS:") <> 1 Then
							ErrMsgbox.Show("There was a problem Populating the Summary data table" & vbCrLf & strErrorHolder, strErrorHolder)
							Exit Try
						End If

					Next

					LoadSummaryTime()

				Else

					MsgBox("Cannot Summarise Data until a Student, Enrolment or QOE Import has been successful", vbOKOnly + vbInformation, "OneGrade")

					Exit Try

				End If

			Else

				MsgBox("Cannot Summarise Data until a Student, Enrolment or QOE Import has been successful", vbOKOnly + vbInformation, "OneGrade")

				Exit Try

			End If

		Catch ex As Exception
			ErrMsgbox.Show("There was a problem determining the Academic Years to Summarise." & vbCrLf & ex.Message, ex.StackTrace)
			Exit Try
		End Try


	End Sub


End Class
