''' <summary>
''' Shows an ErrMessagebox modally, centred on screen, then disposes it; any exception is swallowed.
''' </summary>
Public Class ErrMsgbox

    Public Shared Sub Show(Message As String, StackTrace As String)
        Try
            Using frm As New ErrMessagebox(Message, StackTrace)
                frm.StartPosition = FormStartPosition.CenterScreen
                If Not IsNothing(frm) Then
                    frm.ShowDialog()
                End If
            End Using
        Catch ex As Exception

        End Try
    End Sub
End Class
