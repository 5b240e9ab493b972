Imports System.Globalization

' Settings and account detail forms, run as the program opens them; with no SQL Server here their connection check fails.
Public Class SettingsAndAccountFormTests
    Inherits SettingsFileKept

    ''' <summary>The program's own instance of a form, as its code names it (My.Forms), on the calling thread.</summary>
    Shared Function DefaultForm(name As String) As Form
        Dim forms = GetType(Main).Assembly.GetType("OneGrade.My.MyProject").GetProperty("Forms", BindingFlags.NonPublic Or BindingFlags.Static).GetValue(Nothing)
        Return CType(forms.GetType().GetProperty(name).GetValue(forms), Form)
    End Function

    ' The database out of reach at a save: the form stays open with the change and the list tells of no save.
    <Fact>
    Sub SavingAChangedFlagWithNoDatabaseKeepsTheFormOpenAndClaimsNoSave()
        OneGradeTests.WriteSettings()
        Dim stillOpen As Boolean, listMessage As String = Nothing
        OneGradeTests.RunUi(Sub()
                                Using f As New SystemSettingFlag_Details
                                    f.Show()
                                    CType(f.Controls.Find("chkSystemSettingFlag", True)(0), CheckBox).Checked = True
                                    CType(f.Controls.Find("btnSave", True)(0), Button).PerformClick()
                                    stillOpen = f.Visible
                                    listMessage = DefaultForm("SystemSettingFlag").Controls.Find("lblSaveInfo", True)(0).Text
                                End Using
                            End Sub)
        Assert.True(stillOpen)
        Assert.NotEqual("The record was saved successfully", listMessage)
    End Sub

    ' A stored password that can't be decrypted (here one kept as plain text) leaves the box blank; closing untouched asks nothing.
    <Theory>
    <InlineData(GetType(SystemUserAccount_Details))>
    <InlineData(GetType(UserAccount_Details))>
    Sub UndecryptablePasswordLeftBlankIsNoChange(formType As Type)
        OneGradeTests.WriteSettings()
        Dim shown = OneGradeTests.RunUi(Sub()
                                            Using f As Form = Activator.CreateInstance(formType)
                                                f.Show()
                                                Dim field = Function(name As String) formType.GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance)
                                                field("strPassword").SetValue(f, "secret!") ' as LoadData's read leaves the record
                                                field("intID").SetValue(f, 1)
                                                formType.GetMethod("LoadData", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f, {1})
                                                f.Close()
                                            End Using
                                        End Sub)
        Assert.Contains(shown, Function(s) s IsNot Nothing AndAlso s.StartsWith("The password could not be retrived"))
        Assert.DoesNotContain("Are you sure you wish to close?", shown)
    End Sub

    ' A month-first culture (en-US) with start and end days after the 12th: closing compares the dates and asks.
    <Fact>
    Sub JobScheduleDatesAfterTheTwelfthAreComparedOnAMonthFirstCulture()
        OneGradeTests.WriteSettings()
        Dim shown = OneGradeTests.RunUi(Sub()
                                            Threading.Thread.CurrentThread.CurrentCulture = New CultureInfo("en-US")
                                            Using f As New JobSchedule_Details
                                                f.Show()
                                                CType(f.Controls.Find("txtStartDate", True)(0), DateTimePicker).Value = New Date(2001, 1, 25)
                                                CType(f.Controls.Find("txtEndDate", True)(0), DateTimePicker).Value = New Date(2002, 1, 25)
                                                f.Close()
                                            End Using
                                        End Sub)
        Assert.Contains("Are you sure you wish to close?", shown)
    End Sub

    ' Closing the new-grade form with words in Points must give the list back, whatever the comparison makes of them.
    <Fact>
    Sub ClosingANewUngradedGradeWithTextInPointsReEnablesTheList()
        OneGradeTests.WriteSettings()
        Dim listEnabled As Boolean = False
        OneGradeTests.RunUi(Sub()
                                Dim list = DefaultForm("UngradedQualifications_PointsGrades")
                                list.Show()
                                CType(list.Controls.Find("btnNew", True)(0), Button).PerformClick()
                                Dim f = DefaultForm("UngradedQualifications_PointsGrades_Details")
                                f.Controls.Find("txtPoints", True)(0).Text = "two"
                                f.Close()
                                listEnabled = list.Enabled
                            End Sub)
        Assert.True(listEnabled)
    End Sub
End Class
