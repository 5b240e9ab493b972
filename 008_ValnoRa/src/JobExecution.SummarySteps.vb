' Public entry points that run summary, population and validation steps over imported academic
' years and report the outcome as a message string rather than by exception. The summarise and
' populate routines get the years from GetDistinctListofImportedAcademicYears and call the
' per-year routine for each one. Any exception is caught and turned into a prefixed message.
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions
Imports System.Reflection
Imports System.Security.Cryptography

Partial Public Module JobExecution

    Public Function P_SummariseforLatestAcademicYears(ByVal SummaryType As String) As String
        Dim result As String = ""
        Try
            If SummaryType = "EM" Then
                result = SummariseEMData()
            ElseIf SummaryType = "VA" Then
                If GetDistinctListofImportedAcademicYears().Count > 0 Then
                    ' Each year overwrites result, so only the last year's message is returned. A
                    ' SummaryType other than EM or VA returns an empty string.
                    For Each AcYrID As String In GetDistinctListofImportedAcademicYears()
                        result = SummariseEstActVA(AcYrID)
                    Next
                Else
                    result = "Cannot Summarise Data until a Student, Enrolment or QOE Import has been successful."
                End If

            End If

        Catch ex As Exception
            ' The problem line goes before any message already produced, so text from years
            ' already finished is kept.
            result = "There was a problem determining the Academic Years to Summarise." & vbNewLine & result
        End Try

        Return result
    End Function

    Public Function P_PopulateOGPforLatestAcademicYears() As String
        Dim result As String = ""
        Try
            'Try population for  all Imported Academic Years
            If GetDistinctListofImportedAcademicYears().Count > 0 Then
                For Each AcYrID As String In GetDistinctListofImportedAcademicYears()
                    ' As with VA summaries, only the message from the last year processed
                    ' survives.
                    result = PopulateOGPTables(AcYrID)
                Next
            Else
                result = "Cannot populate OneGradePlus data until a Student, Enrolment or QOE Import has been successful."
            End If

        Catch ex As Exception
            result = "There was a problem determining the Academic Years to Summarise OGP Data." & vbNewLine & result
        End Try

        Return result
    End Function

    Public Function P_CheckDeltaStudentValuesImportAcYrValidity(ByVal ImportID As Integer) As String
        Dim Result As String = ""
        If ImportID = 27 Then
            Dim Acyrs As List(Of String) = GetEnrolmentAcademicYears()
            GetValue_AcYrWeekNum()
            If Acyrs.Count > 1 Then
                ' Both checks can fail together and build a two-line message. An empty result
                ' means no problem was found, which is also what every other ImportID gets.
                Result = Result & "Data in the Student Values import must be for a single Academic Year." & vbNewLine
            End If
            ' A multi-year import is compared using its first year only; one with no years matches none.
            If Acyrs.Count = 0 OrElse Acyrs(0).ToString <> m_strDeltaValueAcademicYearID Then
                Result = Result & "The Academic Year in the Import data does not match the Academic Year selected for the Student Values Import."
            End If
        End If
        Return Result
    End Function

    Public Function P_SummariseDelta() As String
        Return SummariseDelta()
    End Function

End Module
