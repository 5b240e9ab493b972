' Details forms of the reference-data screens, opened as the program opens them (FormHandler.OpenForm on the
' screen's default instance), with the settings file pointed at this machine, which has no SQL Server.
Public Class ReferenceDataFormTests
    Implements IDisposable
    Shared ReadOnly XmlPath As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "ZalreRex", "OneGrade", "DataBaseConnection.xml")
    ReadOnly savedSettings As Byte() = If(File.Exists(XmlPath), File.ReadAllBytes(XmlPath), Nothing)

    Sub Dispose() Implements IDisposable.Dispose
        If savedSettings IsNot Nothing Then
            File.WriteAllBytes(XmlPath, savedSettings)
        ElseIf File.Exists(XmlPath) Then
            File.Delete(XmlPath)
        End If
    End Sub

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
End Class
