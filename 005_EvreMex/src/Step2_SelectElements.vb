''' <summary>
''' Copies each checkbox state into the shared DoGUI and DoDatabase flags, then enables Main's Next
''' button only while at least one flag is True, so clearing both boxes disables Next again.
''' </summary>
Public Class Step2_SelectElements
    Private Sub chkClient_CheckedChanged(sender As Object, e As EventArgs) Handles chkClient.CheckedChanged
        DoGUI = chkClient.Checked
        If DoGUI Or DoDatabase Then
            Main.btnNext.Enabled = True
        Else
            Main.btnNext.Enabled = False
        End If
    End Sub

    Private Sub chkDatabase_CheckedChanged(sender As Object, e As EventArgs) Handles chkDatabase.CheckedChanged
        DoDatabase = chkDatabase.Checked
        If DoGUI Or DoDatabase Then
            Main.btnNext.Enabled = True
        Else
            Main.btnNext.Enabled = False
        End If
    End Sub
End Class
