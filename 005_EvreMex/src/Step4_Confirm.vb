''' <summary>
''' Fills the confirmation labels from shared settings: the database label appears only when
''' DoDatabase is set, and mentions DatabaseFolder only if DBAlreadyExists is false; the client
''' label appears only when DoGUI is set. Labels are only ever made visible here, never hidden.
''' </summary>
Public Class Step4_Confirm

    Public Sub ShowConfirmation()
        Dim FolderText As String = ""

        'SQL Database
        If DoDatabase Then
            lblSQL.Visible = True
            If (Not DBAlreadyExists) Then
                FolderText = "The database files shall be installed to " + DatabaseFolder + "."
            End If
            lblSQL.Text = "The database shall be installed on the SQL Server " + ServerName + "." & vbNewLine & "The database name is " & DatabaseName & "." & vbNewLine + FolderText
        End If

        'Client GUI
        If DoGUI Then
            lblGUI.Visible = True
            lblGUI.Text = "The Client Application shall be installed on this PC in " + GUIFolder + "."
        End If

    End Sub

End Class
