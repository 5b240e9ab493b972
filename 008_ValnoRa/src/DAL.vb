Imports System.Data.SqlClient

''' <summary>
''' Database checks made before a job runs. Failures go in the returned RetDTO, not in exceptions.
''' </summary>
Friend Class DAL

    ''' <summary>
    ''' Counts Job rows with this ID, giving up after timeoutSeconds, and sets Success only when the
    ''' count is above zero.
    ''' </summary>
    Public Shared Function CheckJobExists(ByVal connectionString As String, ByVal jobID As Integer, ByVal timeoutSeconds As Integer) As RetDTO
        Dim result As New RetDTO()
        Try
            Using SQLConn As New SqlConnection(connectionString)
                Using SQLcomm As New SqlCommand("SELECT COUNT(*) FROM Job WHERE ID = @ID", SQLConn)
                    SQLcomm.Parameters.Add("@ID", SqlDbType.Int).Value = jobID
                    SQLcomm.CommandTimeout = timeoutSeconds
                    SQLConn.Open()
                    result.Success = CInt(SQLcomm.ExecuteScalar()) > 0
                End Using
            End Using
            ' A missing job leaves ErrMsg empty, while a failed check below fills it with the
            ' exception text, so callers can tell the two apart.
            If Not result.Success Then
                result.FriendlyMsg = "Job ID=" & jobID.ToString() & " does not exist"
                result.ErrMsg = ""
            End If
        Catch ex As Exception
            ' Any connection, timeout or query error lands here.
            result.Success = False
            result.FriendlyMsg = "Cannot check Job ID=" & jobID.ToString()
            result.ErrMsg = ex.Message
        End Try
        Return result
    End Function

End Class
