' The Eng/Mat and Delta import screens and the Markbook transfer, run as a user does with no database: CSV files
' are read and checked here, and a step that needs SQL Server reaches it and reports its own failure.
Public Class EngMatDeltaImportTests
    Inherits SettingsFileKept
    ReadOnly csv As String = Path.GetTempFileName()

    Overrides Sub Dispose()
        MyBase.Dispose()
        File.Delete(csv)
    End Sub

    Shared Function Find(Of T As Control)(f As Form, name As String) As T
        Return CType(f.Controls.Find(name, True)(0), T)
    End Function

    ''' <summary>Gives the named year combo one academic year, as the screen's own load would from the database.</summary>
    Shared Sub OfferOneYear(f As Form, comboName As String)
        Dim years As New DataTable
        years.Columns.Add("AcademicYearID")
        years.Rows.Add("18/19")
        Dim combo = Find(Of ComboBox)(f, comboName)
        combo.ValueMember = "AcademicYearID"
        combo.DataSource = years
    End Sub

    Shared Sub Click(b As Control)
        GetType(Control).GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(b, {EventArgs.Empty})
    End Sub

    ' A CSV whose header has an unclosed quote: the column check reports it in the grid instead of failing the import.
    ' An empty file reports its missing columns the same way, in the KS5 Pupil import and the others.
    <Theory>
    <InlineData(GetType(EngMatImportData), "rbStudent", """StudentRef,Surname" & vbCrLf & "A1,Smith" & vbCrLf)>
    <InlineData(GetType(DeltaImportData), "rbEnrolmentInformation", """StudentRef,Value" & vbCrLf & "A1,1" & vbCrLf)>
    <InlineData(GetType(ImportData), "rbStudent", """StudentRef,Surname" & vbCrLf & "A1,Smith" & vbCrLf)>
    <InlineData(GetType(EngMatImportData), "rbKS5Pup", "")>
    <InlineData(GetType(EngMatImportData), "rbStudent", "")>
    <InlineData(GetType(DeltaImportData), "rbEnrolmentInformation", "")>
    Sub ImportOfABadCsvShowsItsColumnReport(screen As Type, import As String, content As String)
        OneGradeTests.WriteSettings()
        File.WriteAllText(csv, content)
        Dim info As String = Nothing, gridRows As Integer = -1
        Dim shown = OneGradeTests.RunUi(Sub()
                                            Using f = CType(Activator.CreateInstance(screen), Form)
                                                f.Show()
                                                OfferOneYear(f, "cboAcademicYearIDcsv")
                                                Find(Of RadioButton)(f, import).Checked = True
                                                Find(Of RadioButton)(f, "rbCSV").Checked = True
                                                Find(Of TextBox)(f, "txtFilePathplusFile").Text = csv
                                                Click(Find(Of Button)(f, "btnImportData"))
                                                info = Find(Of Label)(f, "lblImportInformation").Text
                                                gridRows = Find(Of DataGridView)(f, "DataGridView1").Rows.Count
                                            End Using
                                        End Sub)
        Assert.DoesNotContain(shown, Function(s) s IsNot Nothing AndAlso s.StartsWith("There was a problem"))
        Assert.StartsWith("The number of Columns in the selected datasource is incorrect", info)
        Assert.Equal(1, gridRows)
    End Sub

    ' A spreadsheet that no provider can open: each import screen's xls read shows its error and returns no table.
    <Theory>
    <InlineData(GetType(DeltaImportData))>
    <InlineData(GetType(ImportData))>
    <InlineData(GetType(EngMatImportData))>
    Sub XlsReadThatNoProviderOpensStopsAfterItsMessage(screen As Type)
        OneGradeTests.WriteSettings()
        Dim result As Object = "not run"
        Dim shown = OneGradeTests.RunUi(Sub()
                                            Using f = CType(Activator.CreateInstance(screen), Form)
                                                result = screen.GetMethod("ReadXLSFile", BindingFlags.NonPublic Or BindingFlags.Instance).
                                                    Invoke(f, {csv & ".xls", "18/19", New List(Of List(Of String)) From {New List(Of String) From {"ID", "System.Int32", "10", "False"}}})
                                            End Using
                                        End Sub)
        Assert.Contains(shown, Function(s) s IsNot Nothing AndAlso s.StartsWith("There was a problem connecting to and reading from the Excel spreadsheet"))
        Assert.Null(result)
    End Sub

    ' A record that a CSV read can't take once the column check has passed (here a value over 5000 characters; in the
    ' KS5 Pupil reads, whose check counts only the header, also a malformed or longer record) goes on to the screen's
    ' error box instead of being left out of the import without notice.
    <Theory>
    <InlineData(GetType(EngMatImportData), "rbStudent", "ReadCSVFile")>
    <InlineData(GetType(EngMatImportData), "rbKS5Pup", "ReadCSVFile_KS5Pup")>
    <InlineData(GetType(ImportData), "rbStudent", "ReadCSVFile")>
    <InlineData(GetType(ImportData), "rbKS5Pup", "ReadCSVFile_KS5Pup")>
    <InlineData(GetType(DeltaImportData), "rbEnrolmentInformation", "ReadCSVFile")>
    <InlineData(GetType(DeltaImportData), "rbEnrolmentInformation", "ReadCSVFile_KS5Pup")>
    Sub CsvReadPassesOnARecordItCannotTake(screen As Type, import As String, reader As String)
        OneGradeTests.WriteSettings()
        File.WriteAllText(csv, "StudentRef,Surname" & vbCrLf & "A1," & New String("x"c, 5001) & vbCrLf)
        Dim spec As New List(Of List(Of String)) From {New List(Of String) From {"ID"}, New List(Of String) From {"StudentRef"}, New List(Of String) From {"Surname"}}
        Dim failure As Exception = Nothing
        OneGradeTests.RunUi(Sub()
                                Using f = CType(Activator.CreateInstance(screen), Form)
                                    Find(Of RadioButton)(f, import).Checked = True
                                    Try
                                        screen.GetMethod(reader, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f, {csv, "18/19", spec})
                                    Catch ex As TargetInvocationException
                                        failure = ex.InnerException
                                    End Try
                                End Using
                            End Sub)
        Assert.IsAssignableFrom(Of ArgumentException)(failure)
    End Sub

    ' With no year chosen the transfer asks for one; with a year and no database, its first step shows its own error.
    <Fact>
    Sub MarkbookTransferAsksForAYearAndReportsAFailedConnection()
        OneGradeTests.WriteSettings()
        Dim shown = OneGradeTests.RunUi(Sub()
                                            Using f As New MarkbookDataTransfer
                                                f.Show()
                                                Find(Of TextBox)(f, "txtServerDB").Text = "MKBK.Markbook"
                                                Click(Find(Of Button)(f, "btnTransfer"))
                                                OfferOneYear(f, "cboAcademicYearID")
                                                Click(Find(Of Button)(f, "btnTransfer"))
                                            End Using
                                        End Sub)
        Assert.Contains(shown, Function(s) s IsNot Nothing AndAlso s.StartsWith("Please select an AcademicYear"))
        Assert.Contains(shown, Function(s) s IsNot Nothing AndAlso s.StartsWith("There was a problem executing sp_MarkbookDataTransfer_0"))
    End Sub
End Class
