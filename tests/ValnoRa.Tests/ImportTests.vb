Imports System.Globalization
Imports System.IO
Imports System.Reflection
Imports System.Threading
Imports ValnoRa
Imports Xunit

Public Class ImportTests

    ''' <summary>
    ''' Nothing listens on localhost here. The one-second timeout makes each query fail quickly
    ''' instead of waiting for the default.
    ''' </summary>
    Private Const NoServer As String = "Server=localhost;Database=OneGrade;User ID=sa;Password=x;Connect Timeout=1"

    ' The import source is normally loaded from the Import row; without a database the test sets
    ' the same module fields that LoadConnectionSourceDetails fills, then runs the public steps.
    Private Shared Sub SetCsvSource(path As String, spec As List(Of List(Of String)))
        ' These are private Shared fields of the module, so values set by one test stay for the
        ' next unless overwritten.
        SetModuleField("m_strImportSource", "CSV")
        SetModuleField("m_strCSVFilePathandName", path)
        SetModuleField("m_ImportLib_ImportSpec", spec)
    End Sub

    Private Shared Function ImportTable() As DataTable
        ' The module keeps its working table in a private Shared field, so reflection is the only
        ' way to read the tidied rows.
        Return CType(GetType(ImportJob).Assembly.GetType("ValnoRa.JobExecution").GetField("_importTable", BindingFlags.NonPublic Or BindingFlags.Static).GetValue(Nothing), DataTable)
    End Function

    <Theory>
    <InlineData("2425,S1,,05/03/2025 10:00:00,  note  " & vbCrLf & "2425,S2,C1,20/01/2025,", 0)>
    <InlineData("2425,S1,C1,2025-13-45,x" & vbCrLf & "2425,,C1,20/01/2025,", 2)>
    Public Sub CsvImportIsReadCheckedAndTidied(csv As String, errorRows As Integer)
        ' A day-first culture, so day/month dates parse. In the second case the date has month 13
        ' and the second row lacks StudentRef, giving two error rows: row 0 flagged on its date,
        ' row 1 on the required field.
        Thread.CurrentThread.CurrentCulture = New CultureInfo("en-GB")
        Dim file = Path.GetTempFileName()
        IO.File.WriteAllText(file, csv)
        SetCsvSource(file, New ImportSpecification().DeltaStudentInterventionImportColumnList)

        ' No header line is expected, so two CSV lines give two rows.
        Dim dt = JobExecution.P_ReadDataSource()
        Assert.Equal(2, dt.Rows.Count)
        Dim errors = JobExecution.P_IdentifyErrorFields(dt)
        Assert.Equal(errorRows, errors.Rows.Count)
        If errorRows > 0 Then
            Assert.Contains("(!)Date Field", errors.Rows(0)("InterventionDate").ToString())
            Assert.Contains("(!)Required Field (String field)", errors.Rows(1)("StudentRef").ToString())
        Else
            ' An empty return means tidying succeeded. It drops the time from the date, puts "n/a"
            ' in a blank course code and trims spaces from the information text.
            Assert.Equal("", JobExecution.P_TidyUpData(29))
            Dim tidy = ImportTable()
            Assert.Equal("05/03/2025", tidy.Rows(0)("InterventionDate"))
            Assert.Equal("n/a", tidy.Rows(0)("CourseCode"))
            Assert.Equal("note", tidy.Rows(0)("Information"))
        End If
    End Sub

    <Fact>
    Public Sub ColumnCountCheckReportsAMalformedFirstLine()
        Dim file = Path.GetTempFileName()
        ' An unmatched opening quote makes the first line unreadable, so the column-count check
        ' reports it as malformed instead of counting columns.
        IO.File.WriteAllText(file, """2425,S1,C1,20/01/2025,x")
        SetCsvSource(file, New ImportSpecification().DeltaStudentInterventionImportColumnList)
        Assert.Equal("Malformed Row", JobExecution.P_dtError_ColumnCount().Rows.Cast(Of DataRow).Single()("ExpectedColumns"))
    End Sub

    <Fact>
    Public Sub TidyTurnsLowerCaseYIntoTrue()
        Thread.CurrentThread.CurrentCulture = New CultureInfo("en-GB")
        Dim file = Path.GetTempFileName()
        IO.File.WriteAllText(file, "2425,S1,Smith,Ann,01/09/2008,WBRI,,F,y")
        SetCsvSource(file, New ImportSpecification().StudentImportColumnList)
        JobExecution.P_ReadDataSource()
        Assert.Equal("", JobExecution.P_TidyUpData(1))
        ' The lower-case y in the last column is stored as "True".
        Assert.Equal("True", ImportTable().Rows(0)("FreeSchoolMeal"))
    End Sub

    <Fact>
    Public Sub DeltaValuesCheckRefusesDataWithNoYears()
        ' The table has the year column but no rows, so no year can match.
        Dim noRows As New DataTable
        noRows.Columns.Add("AcademicYearID")
        SetModuleField("_importTable", noRows)
        SetModuleField("m_strDBConnectionString", NoServer)
        Assert.Contains("does not match", JobExecution.P_CheckDeltaStudentValuesImportAcYrValidity(27))
    End Sub

    Private Shared Sub SetModuleField(name As String, value As Object)
        GetType(ImportJob).Assembly.GetType("ValnoRa.JobExecution").GetField(name, BindingFlags.NonPublic Or BindingFlags.Static).SetValue(Nothing, value)
    End Sub

    ''' <summary>
    ''' Builds rows that share year, student and aim and differ only in DateAwarded. IDs run 1 to n
    ''' in the order the dates are given.
    ''' </summary>
    Private Shared Function ResultsTable(ParamArray awarded As Object()) As DataTable
        Dim t As New DataTable
        For Each name In {"ID", "AcademicYearID", "StudentRef", "LearningAimRef", "Description", "Grade", "DateAwarded"}
            t.Columns.Add(name)
        Next
        For i = 0 To awarded.Length - 1
            t.Rows.Add(CStr(i + 1), "2021", "S1", "A1", "Maths", "B", awarded(i))
        Next
        Return t
    End Function

    <Fact>
    Public Sub ResultsDeDuplicationKeepsTheLatestAwardHoweverItsDateIsWritten()
        Thread.CurrentThread.CurrentCulture = New CultureInfo("en-GB")
        ' The dates use single-digit day/month without leading zeros. The second award is later,
        ' so de-duplication must keep ID 2.
        SetModuleField("_importTable", ResultsTable("1/9/2020", "15/7/2021"))
        SetModuleField("m_ImportLib_VAImportID", 3)
        Assert.Equal("2", JobExecution.P_VA_DeDuplicate(JobExecution.P_GetVADuplicates()).Rows.Cast(Of DataRow).Single()("ID"))

        SetModuleField("_emImportData", ResultsTable(DBNull.Value, DBNull.Value))
        SetModuleField("m_ImportLib_EMImportID", 11)
        ' Two rows with no award date still come back as one duplicate row.
        Assert.Equal(1, JobExecution.P_GetEMDuplicates().Rows.Count)
    End Sub

    <Fact>
    Public Sub StudentImageDeDuplicationEndsWhenARefIsWrittenInTwoCases()
        Dim images As New DataTable
        For Each name In {"ID", "AcademicYearID", "StudentRef", "StudentImage"}
            images.Columns.Add(name)
        Next
        images.Rows.Add("1", "2021", "ab12", DBNull.Value)
        images.Rows.Add("2", "2021", "AB12", DBNull.Value)
        SetModuleField("_importTable", images)
        SetModuleField("m_ImportLib_VAImportID", 36)
        ' Run on a task with a ten-second wait, so a loop that never ends fails the test instead
        ' of hanging the run. The two refs differ only in case, and the row with ID 1 is kept.
        Dim run = Tasks.Task.Run(Function() JobExecution.P_VA_DeDuplicate(JobExecution.P_GetVADuplicates()))
        Assert.True(run.Wait(10000))
        Assert.Equal("1", run.Result.Rows.Cast(Of DataRow).Single()("ID"))
    End Sub

    <Fact>
    Public Sub CombinedImportStepsReportAQueryThatFails()
        Dim years As New DataTable
        years.Columns.Add("AcademicYearID")
        SetModuleField("_importTable", years)
        SetModuleField("m_strDBConnectionString", NoServer)
        SetModuleField("m_ImportLib_VAImportID", 6)
        SetModuleField("m_ImportLib_EMImportID", 6)
        SetModuleField("m_ImportLib_ImportSpecVA", New ImportSpecification().InYearGradeImportColumnList)
        ' A failed query must come back as a non-empty message, not as an exception.
        Assert.NotEqual("", JobExecution.P_TransfertoStronglyTypedTable())

        SetModuleField("m_ImportLib_VAImportID", 1)
        SetModuleField("m_ImportLib_EMImportID", 9)
        Assert.NotEqual("", JobExecution.P_SplitCombinedImportsintoEM_VA(21))
    End Sub

    <Fact>
    Public Sub DecryptOfPlainTextThrows()
        ' Text that was never encrypted cannot be decrypted and must raise an exception.
        Assert.ThrowsAny(Of Exception)(Function() EncryptDecrypt.Decrypt("secret", "<passphrase>"))
    End Sub

    <Fact>
    Public Sub DoJobReportsAJobItCannotLoad()
        ' A month-first culture: the job must fail on loading, not on a date-locale check.
        Thread.CurrentThread.CurrentCulture = New CultureInfo("en-US")
        Dim result = JobExecution.DoJob(1, NoServer, 1, False)
        Assert.StartsWith("ERROR:", result)
        Assert.DoesNotContain("date locale", result)
    End Sub

    <Theory>
    <InlineData("", 1, "ConnectionString is Missing")>
    <InlineData(NoServer, 0, "JobID is Missing")>
    <InlineData(NoServer, 1, "Cannot check Job ID=1")>
    Public Sub ExecuteJobReportsFailureInRetDTO(cs As String, jobID As Integer, message As String)
        ' One case each: no connection string, job ID 0, and a server that cannot be reached. Each
        ' failure is reported in the returned object.
        Dim result = ImportJob.ExecuteJob(cs, jobID, 1, False)
        Assert.False(result.Success)
        Assert.Contains(message, result.ErrMsg & result.FriendlyMsg)
    End Sub

End Class
