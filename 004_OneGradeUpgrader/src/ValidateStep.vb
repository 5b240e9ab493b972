' Checks an install folder path and makes sure the folder exists, returning an empty string on
' success or a message for the user, so a caller can stop on any non-empty result.
Imports System.IO

Public Class ValidateStep

    Public Shared Function ValidateFolderPath(FolderPath As String) As String
        Dim Message As String = ""

        If String.IsNullOrWhiteSpace(FolderPath) Then
            Message = "Please enter a valid folder location."
        End If

        Return Message

    End Function

    Public Shared Function CreateFolderIfNotExists(FolderPath As String) As String
        Dim Message As String = ""

        Try
            If Not Directory.Exists(FolderPath) Then
                ' The folder is created only if the user answers Yes; declining returns a message
                ' instead.
                If MsgBox("The folder does not yet exist.  Create?", MsgBoxStyle.Exclamation + MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                    Directory.CreateDirectory(FolderPath)
                Else
                    Message = "If the Folder is not created, you cannot continue the installation."
                End If
            End If
        Catch ex As Exception
            ' Any exception from the existence check or the creation is reported with its own
            ' text.
            Message = "The folder could not be created." & vbNewLine & ex.Message
        End Try

        Return Message

    End Function

End Class
