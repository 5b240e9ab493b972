' Hosts the main window's tabbed workspace: child forms are embedded as borderless tab pages, each
' tab title used once, and the menu items open reference-data screens into those tabs. The
' constructor runs a fixed startup sequence. It picks the settings, licence or home tab from the
' logon flags and hides or greys menus per licence. It then prefixes stored passwords with an
' "ENCRYPTED:" marker in the connection XML and two tables. One shared Close item and a remembered
' screen position let closing act on the right-clicked tab, and changing tabs swaps which
' "_Details" companion window is visible.
Imports System.Data.SqlClient
Imports System.Runtime.InteropServices
Imports System.Xml

Partial Class Main
    Inherits System.Windows.Forms.Form

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Try
            StartUp()
            ' The flags are compared as the text "True", not as Booleans; any other value,
            ' including empty, counts as no problem.
            If GlobalVariables.DBConnectProblemOnLogon = "True" Then
                ' The menu stays disabled so the user can only work in the settings tab until the
                ' connection is fixed.
                MenuStrip1.Enabled = False
                Dim t As New Form
                t = DatabaseConnectionSettings
                OpenFormInTab(t, "Database Connection Settings")
                t = Nothing
            End If
            ' Both problems can be flagged at once, in which case two tabs open and the licence
            ' tab, added last, ends up selected.
            If GlobalVariables.LicenceKeyProblem = "True" Then
                MenuStrip1.Enabled = False
                Dim t As New Form
                t = SystemLicenceKey
                OpenFormInTab(t, "Licence Keys")
                t = Nothing
            End If

            ' Home opens only when neither problem tab was opened above.
            If GlobalVariables.DBConnectProblemOnLogon <> "True" And GlobalVariables.LicenceKeyProblem <> "True" Then
                MenuStrip1.Enabled = True
                Dim t As New Form
                t = Home
                OpenFormInTab(t, "Home")
                t = Nothing
            End If


            ' Without the licence, four menus are hidden entirely; with it, only the import item
            ' is greyed out when imports are disabled.
            If GlobalVariables.VALicenceOK Then
                If GlobalVariables.VAImportDisabled Then

                    ImportDataToolStripMenuItem.Enabled = False

                End If

            Else
                ReferenceDataToolStripMenuItem.Visible = False
                ImportedDataToolStripMenuItem.Visible = False
                ImportToolStripMenuItem.Visible = False
                ValueAddedToolStripMenuItem.Visible = False
            End If
            If GlobalVariables.EMLicenceOK Then
                If GlobalVariables.EMImportDisabled Then

                    ImportDataEMToolStripMenuItem.Enabled = False

                End If

            Else
                MathsEnglishToolStripMenuItem.Visible = False
            End If
            If GlobalVariables.DLLicenceOK Then
                If GlobalVariables.DLImportDisabled Then

                    ImportDLToolStripMenuItem.Enabled = False

                End If

            Else
                DeltaToolStripMenuItem.Visible = False
            End If

            '************************ DO THIS STRAIGHT AFTER THE LOGIN FORM IS LAUNCHED *********************

            '********************** FORCE ALL PASSWORDS ENCRYPTED *******************
            If GlobalVariables.DBConnectProblemOnLogon <> "True" Then
                Try


                    Dim xd As New XmlDocument
                    ' The settings file lives under the machine-wide application data folder, in a
                    ' subfolder named after the application.
                    xd.Load(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\ZalreRex\" & GlobalVariables.ApplicationName & "\DataBaseConnection.xml")
                    Dim strPassword As String = xd.SelectSingleNode("databaseconnectioninfo/password").InnerText
                    ' The check is case-insensitive because of ToUpper, so "encrypted:abc" is left
                    ' alone; "abc" becomes "ENCRYPTED:abc" and the file is rewritten only in that
                    ' case.
                    If Not strPassword.ToUpper.StartsWith("ENCRYPTED:") Then
                        xd.SelectSingleNode("databaseconnectioninfo/password").InnerText = "ENCRYPTED:" & strPassword
                        '< we only want to read the file and encrypt the password file if the code runs
                        xd.Save(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\ZalreRex\" & GlobalVariables.ApplicationName & "\DataBaseConnection.xml")
                    End If


                Catch ex As Exception

                End Try

                ' Each step builds its own DBConnectionString and runs only if that instance
                ' reports ConnectionOK.
                Dim strConnectionString As String
                Dim ostrDatabaseInfo As New DBConnectionString

                strConnectionString = ostrDatabaseInfo.DatabaseConnectionString
                If ostrDatabaseInfo.ConnectionOK = True Then
                    Try

                        Using cnConnection As New SqlConnection(strConnectionString)

                            ' Only rows with a non-empty password that lacks the marker change, so
                            ' rerunning is harmless. For example 'abc' becomes 'ENCRYPTED:abc',
                            ' while NULL, '' and ' ENCRYPTED:x' stay as they are, the last because
                            ' LTRIM drops leading spaces before the check.
                            Using cmdCommand As New SqlCommand("UPDATE Import SET [Password] = 'ENCRYPTED:' + [Password] WHERE LEN(ISNULL([Password],'')) > 0 AND LEFT(LTRIM([Password]),10) <> 'ENCRYPTED:'", cnConnection)
                                cmdCommand.CommandType = CommandType.Text
                                cnConnection.Open()

                                cmdCommand.ExecuteNonQuery()
                                cnConnection.Close()
                            End Using
                        End Using
                    Catch ex As Exception

                    Finally

                    End Try
                End If

                ' Ensure user passwords are encrypted in table

                Dim strUserConnectionString As String
                Dim ostrUserDatabaseInfo As New DBConnectionString
                strUserConnectionString = ostrUserDatabaseInfo.DatabaseConnectionString
                If ostrUserDatabaseInfo.ConnectionOK = True Then
                    Try

                        Using cnConnection As New SqlConnection(strUserConnectionString)

                            ' Same marking rule as the Import update, applied to the User table.
                            Using cmdCommand As New SqlCommand("UPDATE [User] SET [Password] = 'ENCRYPTED:' + [Password] WHERE LEN(ISNULL([Password],'')) > 0 AND LEFT(LTRIM([Password]),10) <> 'ENCRYPTED:'", cnConnection)
                                cmdCommand.CommandType = CommandType.Text
                                cnConnection.Open()

                                cmdCommand.ExecuteNonQuery()
                                cnConnection.Close()
                            End Using
                        End Using
                    Catch ex As Exception

                    Finally

                    End Try
                End If
            End If
        Catch ex As Exception
            ' Any failure in the startup sequence outside the inner handlers ends the remaining
            ' steps and is shown to the user.
            ErrMsgbox.Show(ex.Message, ex.StackTrace)

        End Try
    End Sub

    Private Sub StartUp()
        ' Creates a Login form and sets it to open centred on screen.
        Dim ologin As New Login
        ologin.StartPosition = FormStartPosition.CenterScreen
    End Sub

    ''' <summary>
    ''' Embeds a form as a borderless, docked child of a new tab titled NametoShow. If a tab with
    ''' that exact title already exists, that tab is selected instead and the passed form is not
    ''' added.
    ''' </summary>
    Sub OpenFormInTab(ByVal childform As Form, ByVal NametoShow As String)
        'Code to avoid adding the a tabpage with the same name.
        'So that it opens the tabpage with that name
        Try
            Dim OkToAdd As Boolean = True

            ' Late-bound access to tp.text relies on each item being a TabPage; matching is by
            ' exact, case-sensitive title.
            For Each tp In TabControl1.TabPages
                If tp.text = NametoShow Then
                    OkToAdd = False
                End If
            Next

            If OkToAdd Then
                Dim TabPage As New TabPage()
                TabPage.Text = NametoShow
                childform.FormBorderStyle = Windows.Forms.FormBorderStyle.None
                TabControl1.TabPages.Add(TabPage)
                ' TopLevel must be False before a form can sit inside another control; docking
                ' fills the tab page.
                childform.TopLevel = False
                childform.Dock = DockStyle.Fill
                childform.Show()
                TabPage.Controls.Add(childform)
                ' Only clears the local parameter; the form stays alive as the tab page's first
                ' control, which the Close handler later reads as Controls(0).
                childform = Nothing
                TabControl1.SelectedTab = TabPage
            Else
                Try
                    For Each tp In TabControl1.TabPages
                        If tp.Text = NametoShow Then
                            TabControl1.SelectedTab = tp
                        End If
                    Next
                Catch ex As Exception

                End Try

            End If
        Catch ex As Exception
            ErrMsgbox.Show("There was a problem opening the screen" & vbNewLine & ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Draws each tab's title in black, or dark slate blue for the selected tab. The event only
    ''' fires when the tab control is set to an owner-draw mode.
    ''' </summary>
    Private Sub TabControl1_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles TabControl1.DrawItem
        Try
            Dim tc As TabControl = CType(sender, TabControl)
            Dim g As Graphics = e.Graphics
            Dim tf As Font = tc.Font
            Dim tb As New SolidBrush(Color.Black)
            Dim rf As RectangleF = tc.GetTabRect(e.Index)

            If tc.SelectedIndex = e.Index Then
                tb = New SolidBrush(Color.DarkSlateBlue)
            End If

            g.DrawString(tc.TabPages(e.Index).Text, tf, tb, rf)
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' One Close item is reused across every context menu; its click handler closes the tab under
    ''' lastclickpos.
    ''' </summary>
    Private WithEvents toolStripItem1 As New ToolStripMenuItem()
    Private lastclickpos As New Point
    Private lastcms As ContextMenuStrip

    ''' <summary>
    ''' Every click builds a fresh menu around the shared item, but the menu is shown only for the
    ''' right button.
    ''' </summary>
    Private Sub tabControl1_MouseClick(sender As Object, e As MouseEventArgs) Handles TabControl1.MouseClick

        Try
            toolStripItem1.Text = "Close"

            Dim cms As New ContextMenuStrip()

            ' The shared item leaves the last menu before that menu is disposed, as disposing a
            ' menu disposes the items it still holds.
            If lastcms IsNot Nothing Then
                lastcms.Items.Remove(toolStripItem1)
                lastcms.Dispose()
            End If
            cms.Items.Add(toolStripItem1)
            lastcms = cms
            If e.Button = MouseButtons.Right Then
                ' Stored in screen coordinates because the Close click arrives later, possibly
                ' after the mouse has moved, and is converted back with PointToClient.
                lastclickpos = Cursor.Position
                cms.Show(TabControl1, e.Location)
            End If
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try

    End Sub

    ''' <summary>
    ''' Closes the tab whose header contains the last right-click point, provided
    ''' FormHandler.CloseForm agrees for the form hosted in that tab.
    ''' </summary>
    Private Sub toolStripItem1_Click(sender As Object, args As EventArgs) Handles toolStripItem1.Click

        Try
            ' Walks backwards so that RemoveAt does not shift the indices of tabs still to be
            ' checked.
            For i As Integer = TabControl1.TabCount - 1 To 0 Step -1

                Dim tabrect As Rectangle = TabControl1.GetTabRect(i)
                If tabrect.Contains(TabControl1.PointToClient(lastclickpos)) Then

                    ' The tab is removed only when CloseForm returns True, so a form can refuse to
                    ' close and keep its tab.
                    If FormHandler.CloseForm(TabControl1.TabPages(i).Controls(0)) Then
                        TabControl1.TabPages.RemoveAt(i)
                    End If

                End If
            Next

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Keeps only the selected tab's companion window visible. Every open form whose name contains
    ''' "_Details" is hidden, then the one named after the selected tab's hosted form plus
    ''' "_Details" is shown and raised. For example, a tab hosting a form named "Subject" shows
    ''' "Subject_Details".
    ''' </summary>
    Private Sub TabControl1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles TabControl1.SelectedIndexChanged
        Try
            If TabControl1.TabPages.Count > 0 Then
                Try
                    Dim s As String = ""
                    Dim cnt As Integer = 0
                    For cnt = 0 To My.Application.OpenForms.Count - 1
                        If (My.Application.OpenForms.Item(cnt).Name.Contains("_Details")) Then
                            My.Application.OpenForms.Item(cnt).Visible = False
                        End If
                    Next
                    ' sender.selectedindex is late-bound, so it depends on sender being the tab
                    ' control.
                    Dim myTag = TabControl1.TabPages.Item(sender.selectedindex)

                    ' Assumes the tab page holds a form as its first control, as OpenFormInTab
                    ' sets up; an empty page throws and is caught by the inner handler.
                    s = myTag.Controls(0).Name

                    cnt = 0
                    For cnt = 0 To My.Application.OpenForms.Count - 1
                        If (My.Application.OpenForms.Item(cnt).Name = s & "_Details") Then
                            My.Application.OpenForms.Item(cnt).Visible = True
                            ' Win32 ShowWindow with command 1 shows the window in its normal
                            ' state, and BringWindowToTop then raises it above other windows.
                            ShowWindow(My.Application.OpenForms.Item(cnt).Handle, 1)
                            BringWindowToTop(My.Application.OpenForms.Item(cnt).Handle)
                        End If
                    Next
                Catch ex As Exception

                End Try
            End If
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try

    End Sub


    '***************** FORM BASED COMMANDS ****************
#Region "FormBasedCommands"

    Private Sub HomeToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HomeToolStripMenuItem.Click
        Dim t As New Form
        ' A form's name as a value is its default instance, so reopening Home after its tab was
        ' closed gets whatever instance that default currently holds.
        t = Home
        OpenFormInTab(t, "Home")
        t = Nothing
    End Sub


    Private Sub SubjectToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SubjectToolStripMenuItem.Click
        Dim t As New Form
        t = Subject
        OpenFormInTab(t, "Subject")
        t = Nothing
    End Sub

    Private Sub CohortToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CohortToolStripMenuItem.Click
        Dim t As New Form
        t = Cohort
        OpenFormInTab(t, "Cohort")
        t = Nothing
    End Sub

    Private Sub QualificationCodeToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles QualificationCodeToolStripMenuItem.Click
        Dim t As New Form
        t = QualificationCode
        OpenFormInTab(t, "Qualification Code")
        t = Nothing
    End Sub

    Private Sub QualificationToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles QualificationToolStripMenuItem.Click
        Dim t As New Form
        t = Qualification
        OpenFormInTab(t, "Qualification")
        t = Nothing
    End Sub

    Private Sub QualificationCodeGradeToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles QualificationCodeGradeToolStripMenuItem.Click
        Dim t As New Form
        t = QualificationCodeGrade
        OpenFormInTab(t, "Qualification Code Grade")
        t = Nothing
    End Sub


    Private Sub AcademicYearToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AcademicYearToolStripMenuItem.Click
        Dim t As New Form
        t = AcademicYear
        OpenFormInTab(t, "Academic Year")
        t = Nothing
    End Sub

    Private Sub LearningAimToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LearningAimToolStripMenuItem.Click
        Dim t As New Form
        t = LearningAim
        OpenFormInTab(t, "Learning Aim")
        t = Nothing
    End Sub

    Private Sub LearningAimScopeToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LearningAimScopeToolStripMenuItem.Click
        Dim t As New Form
        t = LearningAimScope
        ' The title "LearningAim Scope" differs in spacing from the menu name, and OpenFormInTab
        ' matches on this exact text.
        OpenFormInTab(t, "LearningAim Scope")
        t = Nothing
    End Sub

#End Region

End Class
