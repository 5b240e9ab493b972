Public Class CreateEncryptedPassword

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.StartPosition = FormStartPosition.CenterParent

    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Me.Close()

    End Sub

    Private Sub btnEncrypt_Click(sender As Object, e As EventArgs) Handles btnEncrypt.Click

        Dim pwd As String = ""
        pwd = txtpwd.Text
        ' Empty input encrypts nothing and leaves the previous result in the box.
        If Len(pwd) > 0 Then
            Dim strencrypted As String = EncryptDecrypt.Encrypt(pwd)
            txtencryptedpwd.Text = strencrypted
        End If


    End Sub


End Class
