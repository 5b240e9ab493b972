' Stand-in for the COM library IWshRuntimeLibrary (Windows Script Host, WScript.Shell), which is not to be had here:
' CreateShortcut gives a shortcut whose Save writes its target and icon to the shortcut file as plain text.
Imports System.IO

Public Class WshShell
    Public Function CreateShortcut(PathLink As String) As Object
        Return New IWshShortcut With {.FullName = PathLink}
    End Function
End Class

Public Class IWshShortcut
    Public Property FullName As String
    Public Property TargetPath As String = ""
    Public Property IconLocation As String = ""

    Public Sub Save()
        File.WriteAllText(FullName, "TargetPath=" & TargetPath & vbCrLf & "IconLocation=" & IconLocation & vbCrLf)
    End Sub
End Class
