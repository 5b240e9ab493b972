''' <summary>
''' Stores "Install" or "Upgrade" in the shared GlobalVariables.InstallMode whenever either radio
''' button changes, then enables Main's Next button so the chosen mode can be carried forward.
''' </summary>
Public Class Step1_InstallUpgrade


    Private Sub rbInstall_CheckedChanged(sender As Object, e As EventArgs) Handles rbInstall.CheckedChanged
        GlobalVariables.InstallMode = "Install"
        Main.btnNext.Enabled = True
    End Sub

    Private Sub rbUpgrade_CheckedChanged(sender As Object, e As EventArgs) Handles rbUpgrade.CheckedChanged
        GlobalVariables.InstallMode = "Upgrade"
        Main.btnNext.Enabled = True
    End Sub
End Class
