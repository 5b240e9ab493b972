''' <summary>
''' Runs a numbered job through JobExecution.DoJob and turns its string reply into a RetDTO. It
''' first checks the arguments and asks DAL.CheckJobExists whether the job exists. The leading word
''' of the reply decides the outcome: an ERROR prefix means failure, while a SUCCESS prefix or any
''' other text means success. CheckJobExists does only the argument and existence checks, so a
''' caller can test a job without running it.
''' </summary>
Public Class ImportJob

    Public Shared Function ExecuteJob(ByVal connectionString As String, ByVal jobID As Integer, ByVal jobTimeoutSeconds As Integer, ByVal allowWinAuthJobs As Boolean) As RetDTO
        Dim result As New RetDTO()
        If String.IsNullOrEmpty(connectionString) Then
            result.Success = False
            result.FriendlyMsg = "Cannot ExecuteJob"
            result.ErrMsg = "ConnectionString is Missing"
        ElseIf jobID <= 0 Then
            result.Success = False
            result.FriendlyMsg = "Cannot ExecuteJob"
            result.ErrMsg = "JobID is Missing"
        Else
            ' The job runs only when this check succeeds; otherwise the check's messages are
            ' passed straight back.
            Dim checkResult As RetDTO = DAL.CheckJobExists(connectionString, jobID, jobTimeoutSeconds)
            If checkResult.Success Then
                Dim jobResult As String = JobExecution.DoJob(jobID, connectionString, jobTimeoutSeconds, allowWinAuthJobs)
                ' Prefixes are matched case-insensitively through ToUpper, but Substring cuts the
                ' original text, so "Error: disk full" gives ErrMsg " disk full" with its leading
                ' space kept.
                If jobResult.ToUpper().StartsWith("ERROR") Then
                    result.Success = False
                    result.FriendlyMsg = "An Error occurred executing Job ID=" & jobID.ToString()
                    If jobResult.ToUpper().StartsWith("ERROR:") Then
                        result.ErrMsg = jobResult.Substring(6)
                    Else
                        result.ErrMsg = jobResult.Substring(5)
                    End If
                ElseIf jobResult.ToUpper().StartsWith("SUCCESS") Then
                    result.Success = True
                    If jobResult.ToUpper().StartsWith("SUCCESS:") Then
                        result.FriendlyMsg = jobResult.Substring(8)
                    Else
                        result.FriendlyMsg = jobResult.Substring(7)
                    End If
                Else
                    ' Text with neither prefix is still reported as success and shown unchanged.
                    result.Success = True
                    result.FriendlyMsg = jobResult
                End If
            Else
                result.Success = False
                result.FriendlyMsg = checkResult.FriendlyMsg
                result.ErrMsg = checkResult.ErrMsg
            End If
        End If
        Return result
    End Function

    Public Shared Function CheckJobExists(ByVal connectionString As String, ByVal jobID As Integer, ByVal jobTimeoutSeconds As Integer) As RetDTO
        Dim result As New RetDTO()
        If String.IsNullOrEmpty(connectionString) Then
            result.Success = False
            result.FriendlyMsg = "Cannot ExecuteJob"
            result.ErrMsg = "ConnectionString is Missing"
        ElseIf jobID <= 0 Then
            result.Success = False
            ' Unlike ExecuteJob, a bad ID puts the reason in FriendlyMsg and leaves ErrMsg empty.
            result.FriendlyMsg = "JobID is Missing"
            result.ErrMsg = ""
        Else
            Dim checkResult As RetDTO = DAL.CheckJobExists(connectionString, jobID, jobTimeoutSeconds)
            If checkResult.Success Then
                ' Only Success is set here; FriendlyMsg and ErrMsg keep their unset defaults.
                result.Success = True
            Else
                result.Success = False
                result.FriendlyMsg = checkResult.FriendlyMsg
                result.ErrMsg = checkResult.ErrMsg
            End If
        End If
        Return result
    End Function

End Class
