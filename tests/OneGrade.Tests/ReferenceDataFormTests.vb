' Details forms of the reference-data screens, opened as the program opens them (FormHandler.OpenForm on the
' screen's default instance), with the settings file pointed at this machine, which has no SQL Server.
Public Class ReferenceDataFormTests
    Inherits SettingsFileKept

    ''' <summary>Opens the details form over its screen (both default instances of this thread); returns both.</summary>
    Shared Function OpenDetails(screen As String) As Form()
        Dim forms = GetType(Main).Assembly.GetType("OneGrade.My.MyProject").GetProperty("Forms", BindingFlags.NonPublic Or BindingFlags.Static).GetValue(Nothing)
        Dim parent As Form = CallByName(forms, screen, CallType.Get)
        parent.Show()
        GetType(Main).Assembly.GetType("OneGrade.FormHandler").GetMethod("OpenForm").Invoke(Nothing, {parent, screen & "_Details"})
        Return {parent, CallByName(forms, screen & "_Details", CallType.Get)}
    End Function

    ' Text the form can't compare with the loaded value must not break the close: the user is asked, and the
    ' screen below is enabled again.
    <Theory>
    <InlineData("CAQualType", "txtGradeBoundaryInflation", "99999999999")>
    <InlineData("GradingScheme_NoGrade", "txtPoints", "abc")>
    Sub ClosingWithTextThatIsNoValueReenablesTheScreen(screen As String, box As String, text As String)
        OneGradeTests.WriteSettings()
        Dim enabled As Boolean = False
        Dim shown = OneGradeTests.RunUi(Sub()
                                            Dim f = OpenDetails(screen)
                                            f(1).Controls.Find(box, True)(0).Text = text
                                            f(1).Close()
                                            enabled = f(0).Enabled
                                        End Sub)
        Assert.Contains("Are you sure you wish to close?", shown)
        Assert.True(enabled)
    End Sub

    ' With no database to write to, a changed record is not reported as saved and the form stays open.
    <Theory>
    <InlineData("AcademicYear", "chkVisible")>
    <InlineData("CAQualTypeGrade", "txtAlternativeGrade2")>
    <InlineData("EngMatInYear", "txtPoint1Grade")>
    Sub SaveOfAChangeThatCannotBeWrittenKeepsTheFormOpen(screen As String, box As String)
        OneGradeTests.WriteSettings()
        Dim open As Boolean = False, saved As Boolean = True
        OneGradeTests.RunUi(Sub()
                                Dim f = OpenDetails(screen)
                                Dim c = f(1).Controls.Find(box, True)(0)
                                If TypeOf c Is CheckBox Then CType(c, CheckBox).Checked = Not CType(c, CheckBox).Checked Else c.Text = "B"
                                CType(f(1).Controls.Find("btnSave", True)(0), Button).PerformClick()
                                open = f(1).Visible
                                saved = f(0).Controls.Find("lblSaveInfo", True)(0).Visible
                                f(1).Dispose()
                            End Sub)
        Assert.True(open)
        Assert.False(saved)
    End Sub
End Class
