' An error dialog shows a message and, behind a toggle link, a details box that can be copied to
' the clipboard. The details hold the time, application and database versions, message and stack
' trace. ErrMsgbox creates it and shows it modally.
Imports System.Windows.Forms

Public Class ErrMessagebox

    Public Sub New(Message As String, StackTrace As String)
        ' Any exception while filling the form is swallowed, so fields after the failing step stay
        ' unset.
        Try
            InitializeComponent()


            Me.Text = GlobalVariables.ApplicationName
            txtMessage.Text = Message
            ' With no stack trace the details link is hidden, but the details text is still
            ' filled.
            If Len(StackTrace) < 1 Then
                llMoreDetails.Visible = False
            End If
            txtMoreDetails.Text = Date.Now.ToString + vbNewLine +
                "Application Version: " + SystemChecks.GUIVersion() + vbNewLine +
                "Database Version: " + SystemChecks.DBVersion() + vbNewLine +
                Message + vbNewLine + StackTrace
            btnOK.Select()

        Catch ex As Exception

        End Try


    End Sub
    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        Me.Close()
        Me.Dispose()
    End Sub


    Private Sub llMoreDetails_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles llMoreDetails.LinkClicked
        ' The link's text holds the expanded state, and any text other than "More Details..."
        ' takes the collapse branch. The form grows or shrinks by 150, which matches the details
        ' box height.
        If llMoreDetails.Text = "More Details..." Then
            txtMoreDetails.Visible = True
            txtMoreDetails.Height = 150
            llMoreDetails.Text = "Less Details..."
            Me.Height = Me.Height + 150
            btnCopy.Visible = True
        Else
            txtMoreDetails.Visible = False
            txtMoreDetails.Height = 0
            llMoreDetails.Text = "More Details..."
            Me.Height = Me.Height - 150
            btnCopy.Visible = False
        End If

    End Sub

    Private Sub btnCopy_Click(sender As Object, e As EventArgs) Handles btnCopy.Click
        Clipboard.SetText(txtMoreDetails.Text.ToString)
    End Sub
End Class
