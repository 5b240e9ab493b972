''' <summary>
''' Pre-fills the install folder box with a default path on load and lets the user replace it
''' through a folder picker; cancelling the picker keeps the current text.
''' </summary>
Public Class Step3_GUI

    Private Sub Step3_GUI_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        txtGUIFolderLocation.Text = "C:\Program Files (x86)\ZalreRex\OneGrade"
    End Sub

    Private Sub btnSelectLocation_Click(sender As Object, e As EventArgs) Handles btnSelectLocation.Click
        'Select location for GUI installation
        Dim fdlg As New FolderBrowserDialog()

        If fdlg.ShowDialog() = DialogResult.OK Then
            txtGUIFolderLocation.Text = fdlg.SelectedPath
        End If
    End Sub
End Class
