' Checks folder paths for the installer and returns "" when a path passes or a message otherwise,
' so callers test for an empty result. ValidateFolderPath only checks the text, while
' CreateFolderIfNotExists uses the disk and may prompt the user.
Imports System.IO

Public Class ValidateStep

    Public Shared Function ValidateFolderPath(ByVal FolderPath As String) As String

        Dim Message As String = ""

        ' Null, empty and spaces-only input all fail.
        If String.IsNullOrWhiteSpace(FolderPath) Then
            Message = "Please enter a valid folder location."
        End If

        Return Message

    End Function

    Public Shared Function CreateFolderIfNotExists(ByVal FolderPath As String) As String
        Dim Message As String = ""
        'check if the folder exists, ask to create
        Try
            ' An existing folder passes without a prompt.
            If Not (Directory.Exists(FolderPath)) Then
                If (MsgBox("The folder does not yet exist.  Create?", MsgBoxStyle.Exclamation + MsgBoxStyle.YesNo)) = MsgBoxResult.Yes Then
                    Directory.CreateDirectory(FolderPath)
                Else
                    ' Declining returns a message, so the caller can block progress.
                    Message = "If the Folder is not created, you cannot continue the installation."
                End If
            End If
        Catch ex As Exception
            ' Creation errors become a message instead of propagating.
            Message = "The folder could not be created." & vbCrLf & ex.Message
        End Try

        Return Message
    End Function

End Class
