' The upgrade wizard's host form is not in the repo: this one hosts its database page (Step3_Database) and the
' Next button that page enables. The later steps of the upgrade are not in the repo and are not written.
Public Class Main
    Inherits Form

    Friend btnNext As New Button With {.Name = "btnNext", .Text = "Next >>", .Enabled = False, .Location = New Point(538, 276)}
    Friend Step3_Database1 As New Step3_Database With {.Location = New Point(10, 10), .Size = New Size(600, 250)}

    Public Sub New()
        Text = "OneGrade Upgrader v" & GlobalVariables.VersionNumber
        ClientSize = New Size(647, 324)
        Controls.AddRange({Step3_Database1, btnNext})
    End Sub
End Class
