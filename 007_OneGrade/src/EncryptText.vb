''' <summary>
''' Form that sends the password box's text to EncryptDecrypt.Encrypt and shows the result, with a
''' second button that toggles masking of the password box.
''' </summary>
Public Class EncryptText
    Private Sub btnEncryptText_Click(sender As Object, e As EventArgs) Handles btnEncryptText.Click
        txtEncryptedPassword.Text = EncryptDecrypt.Encrypt(txtPassword.Text.ToString)
    End Sub

    Private Sub btnViewText_Click(sender As Object, e As EventArgs) Handles btnViewText.Click
        ' The button caption follows the mask state: "Hide Text" while characters show, "View
        ' Text" while masked.
        If txtPassword.UseSystemPasswordChar = True Then
            txtPassword.UseSystemPasswordChar = False
            txtPassword.PasswordChar = ""
            btnViewText.Text = "Hide Text"
        Else
            txtPassword.UseSystemPasswordChar = True
            txtPassword.PasswordChar = "*"
            btnViewText.Text = "View Text"
        End If
    End Sub
End Class
