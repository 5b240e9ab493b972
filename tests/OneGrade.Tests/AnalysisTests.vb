' Analysis and QOE points screens, opened with no database server (their lists then stay empty).
Public Class AnalysisTests
    Inherits SettingsFileKept

    ' Opening a grouping list that already has a choice, and closing it again, keeps that choice.
    <Theory>
    <InlineData(GetType(L3VAAnalysis))>
    <InlineData(GetType(L3VAAnalysisCA))>
    Sub ReopeningAGroupingListKeepsItsChoice(screen As Type)
        OneGradeTests.WriteSettings()
        Dim kept As Object = Nothing
        OneGradeTests.RunUi(Sub()
                                Using f = CType(Activator.CreateInstance(screen), Form)
                                    f.Show()
                                    Dim cbo = CType(f.Controls.Find("cboGrouping1", True)(0), ComboBox)
                                    cbo.SelectedItem = "Gender"
                                    GetType(ComboBox).GetMethod("OnDropDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(cbo, {EventArgs.Empty})
                                    kept = cbo.SelectedItem
                                End Using
                            End Sub)
        Assert.Equal("Gender", kept)
    End Sub

    ' With no year to generate for, the button asks for one instead of failing.
    <Fact>
    Sub GenerateAveragePointsWithNoYearAsksForOne()
        OneGradeTests.WriteSettings()
        Dim shown = OneGradeTests.RunUi(Sub()
                                            Using f As New StudentQOEPoints
                                                f.Show()
                                                CType(f.Controls.Find("btnGenerateAvgPoints", True)(0), Button).PerformClick()
                                            End Using
                                        End Sub)
        Assert.Contains("Please select an Academic Year from the list.", shown)
    End Sub
End Class
