Public Class User         'this object to contain general information about the user that is running this application

    Public Shared Function UserName() As String
        Return "Administrator"
    End Function


End Class
