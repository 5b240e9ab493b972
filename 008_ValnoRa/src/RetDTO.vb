''' <summary>
''' Carries an outcome flag, technical and user-facing messages, and an ID.
''' </summary>
Public Class RetDTO
    Public Success As Boolean
    Public ErrMsg As String
    Public FriendlyMsg As String
    Public ReturnID As Integer
End Class
