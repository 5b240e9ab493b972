Imports System.Data.SqlClient

' The Import Data screen's checks of a read file run here without a database, on the screen as the program makes it
' (en-GB, as the import screens need).
Public Class ImportDataTests
    Inherits SettingsFileKept

    ''' <summary>
    ''' Writes the settings file, then sets en-GB on the thread RunUi uses before the screen is
    ''' made. A date such as 12/03/2020 then reads as day 12 of March. The screen is never shown.
    ''' </summary>
    Shared Sub OnImportScreen(act As Action(Of ImportData))
        OneGradeTests.WriteSettings()
        OneGradeTests.RunUi(Sub()
                                Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("en-GB")
                                Using f As New ImportData
                                    act(f)
                                End Using
                            End Sub)
    End Sub

    ''' <summary>
    ''' Finds a private or public instance method by name. Any exception it throws comes back
    ''' wrapped in TargetInvocationException.
    ''' </summary>
    Shared Function Run(f As ImportData, name As String, ParamArray args As Object()) As Object
        Return GetType(ImportData).GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance).Invoke(f, args)
    End Function

    ''' <summary>
    ''' Every column is typed String, so values keep their spacing and padding as a file would give
    ''' them. A Nothing in a row is stored as DBNull.
    ''' </summary>
    Shared Function Table(columns As String(), ParamArray rows As String()()) As DataTable
        Dim dt As New DataTable
        For Each c In columns
            dt.Columns.Add(c, GetType(String))
        Next
        For Each r In rows
            dt.Rows.Add(r)
        Next
        Return dt
    End Function

    <Fact>
    Sub DateWithLeadingSpaceAndTimePassesTheFieldCheckAndKeepsItsDay()
        ' Each field spec lists a column name, a .NET type name, a size and a True/False flag.
        Dim spec As New List(Of List(Of String)) From {New List(Of String) From {"ID", "System.Int32", "10", "False"},
                                                       New List(Of String) From {"DateAwarded", "System.DateTime", "20", "True"}}
        ' The date has a leading space and a time part. Both must pass the field check, and
        ' RemoveTimeFromDate must then leave just "12/03/2020".
        Dim dt = Table({"ID", "DateAwarded"}, {"1", " 12/03/2020 00:00:00"})
        Dim errors As DataTable = Nothing, kept As String = Nothing
        OnImportScreen(Sub(f)
                           errors = CType(Run(f, "IdentifyDataFieldErrors", dt, spec), DataTable)
                           ' mdt is set to the same table the check used, so RemoveTimeFromDate
                           ' changes dt in place and the kept value is read from dt.
                           GetType(ImportData).GetField("mdt", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(f, dt)
                           Run(f, "RemoveTimeFromDate", spec)
                           kept = dt.Rows(0)(1).ToString()
                       End Sub)
        Assert.Equal(0, errors.Rows.Count)
        Assert.Equal("12/03/2020", kept)
    End Sub

    ' Import 3 keeps, of the rows sharing year, student and aim, the one awarded last; dates as a file may write them.
    <Fact>
    Sub DeDuplicationKeepsTheLatestAwardWhateverTheDatePadding()
        ' Worked example: rows 1 and 2 share year 2020 and student S1, and their aims differ only
        ' by case ("AIM1" and "aim1"). Row 2, awarded 2/9/2021, is later than row 1's 1/9/2020, so
        ' row 1 goes. Row 3, for S2, has no duplicate, leaving IDs 2 and 3.
        Dim mdt = Table({"ID", "AcademicYearID", "StudentRef", "LearningAimRef", "Grade", "Points", "DateAwarded"},
                        {"1", "2020", "S1", "AIM1", "B", "", "1/9/2020"}, {"2", "2020", "S1", "aim1", "A", "", "2/9/2021"},
                        {"3", "2020", "S2", "AIM1", "C", "", "1/9/2020"})
        OnImportScreen(Sub(f)
                           GetType(ImportData).GetField("mdt", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(f, mdt)
                           ' GetTableDuplicates finds the groups for import 3, and
                           ' DeDuplicateImportData removes rows from mdt. mdt is the same table
                           ' the assertion reads.
                           f.DeDuplicateImportData(f.GetTableDuplicates(mdt, 3), 3)
                       End Sub)
        Assert.Equal({"2", "3"}, mdt.AsEnumerable().Select(Function(r) r(0).ToString()))
    End Sub

    ' An enrolment row without a teaching group is left out of the group check, which still reports a group under two courses.
    <Fact>
    Sub GroupCheckSkipsRowsWithoutAGroup()
        ' G1 appears under both C1 and C2, so it must be reported. The third row's group is
        ' Nothing, stored as DBNull, and must be skipped without failing the check.
        Dim enrolments = Table({"AcademicYearID", "CourseCode", "TeachingGroupCode"},
                               {"2020", "C1", "G1"}, {"2020", "C2", "G1"}, {"2020", "C3", Nothing})
        Dim stopped As Boolean, text As String = Nothing
        OnImportScreen(Sub(f)
                           Run(f, "CheckTGDoesNotBelongtoMoreThanOneCourse", enrolments)
                           ' The check's outcome is read from two private fields rather than a
                           ' return value.
                           stopped = CBool(GetType(ImportData).GetField("m_bln_CheckGroups_StopImport", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f))
                           text = CStr(GetType(ImportData).GetField("m_str_CheckGroups_ReturnText", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f))
                       End Sub)
        Assert.True(stopped)
        Assert.StartsWith("There was a problem with the data being imported.", text)
    End Sub

    ' The SQL Server source's settings reach the connection as entered, a password with ; = and " and a timeout of 12.5,
    ' on the Import Data screen and on the Combined Import screen.
    <Theory>
    <InlineData(GetType(ImportData), "SQLConnString")>
    <InlineData(GetType(CombinedImportData), "SQLConnectionString")>
    Sub SqlServerSourceSettingsReachTheConnectionAsEntered(screen As Type, member As String)
        Dim conn As String = Nothing
        OneGradeTests.WriteSettings()
        OneGradeTests.RunUi(Sub()
                                Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("en-GB")
                                Using f As Form = CType(Activator.CreateInstance(screen), Form)
                                    ' Each pair gives a control name before its first "=" and a
                                    ' value after it. Taking the value with Substring after the
                                    ' first "=" keeps the "=" inside the password.
                                    For Each pair In {"txtServer=localhost", "txtDatabase=OneGrade", "txtUserName=importer", "txtPassword=p;w=1""x", "txttimeout=12.5"}
                                        f.Controls.Find(pair.Split("="c)(0), True)(0).Text = pair.Substring(pair.IndexOf("="c) + 1)
                                    Next
                                    ' Windows authentication is turned off so that the user name
                                    ' and password go into the connection.
                                    CType(f.Controls.Find("chkWinAuth", True)(0), CheckBox).Checked = False
                                    ' InvokeMethod and GetProperty are combined, so the same call
                                    ' reads the connection string whether the screen exposes it as
                                    ' a method or as a property.
                                    conn = CStr(screen.InvokeMember(member, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance Or
                                                                    BindingFlags.InvokeMethod Or BindingFlags.GetProperty, Nothing, f, Nothing))
                                End Using
                            End Sub)
        ' The connection string is parsed back with SqlConnectionStringBuilder. If the password's
        ' ";" and quote were not escaped, the parsed password would differ from the one entered.
        Dim b As New SqlConnectionStringBuilder(conn)
        Assert.Equal({"localhost", "importer", "p;w=1""x"}, {b.DataSource, b.UserID, b.Password})
        ' The 12.5 typed into the timeout box must reach the connection as a timeout of 12.
        Assert.Equal(12, b.ConnectTimeout)
    End Sub

    ' The Combined Import screen's Student Image import takes its data from SQL Server alone; another import type picked
    ' after it offers CSV and Folder again.
    <Fact>
    Sub CombinedImportOffersCsvAndFolderAgainAfterStudentImage()
        Dim enabled As Boolean() = Nothing
        OneGradeTests.WriteSettings()
        OneGradeTests.RunUi(Sub()
                                Using f As New CombinedImportData
                                    f.Show()
                                    ' Student Image is picked first, then the SQL Server source,
                                    ' then another import type, Student. All three sources must
                                    ' then be enabled.
                                    EngMatDeltaImportTests.Find(Of RadioButton)(f, "rbStudentImage").Checked = True
                                    EngMatDeltaImportTests.Find(Of RadioButton)(f, "rbSQLServer").Checked = True
                                    EngMatDeltaImportTests.Find(Of RadioButton)(f, "rbStudent").Checked = True
                                    enabled = {"rbCSV", "rbSQLServer", "rbFolder"}.Select(Function(n) EngMatDeltaImportTests.Find(Of RadioButton)(f, n).Enabled).ToArray()
                                End Using
                            End Sub)
        Assert.Equal({True, True, True}, enabled)
    End Sub

    ' An empty CSV, in the KS5 Pupil import and the others, reports its missing columns in the grid instead of failing;
    ' a spreadsheet that no provider opens shows its one error box, then the same report.
    <Theory>
    <InlineData("rbKS5Pup", "rbCSV", 0)>
    <InlineData("rbStudent", "rbCSV", 0)>
    <InlineData("rbStudent", "rbXLS", 1)>
    Sub EmptyOrUnreadableFileShowsItsColumnReport(import As String, source As String, errorBoxes As Integer)
        ' GetTempFileName creates an empty file, which serves as both the CSV path and the
        ' spreadsheet path.
        Dim csv = Path.GetTempFileName(), info As String = Nothing, gridRows As Integer = -1
        OneGradeTests.WriteSettings()
        Dim shown = OneGradeTests.RunUi(Sub()
                                            Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("en-GB")
                                            Using f As New ImportData
                                                f.Show()
                                                ' An academic year is offered and picked, so the
                                                ' import gets past its year check and reaches the
                                                ' file.
                                                EngMatDeltaImportTests.OfferOneYear(f, "cboAcademicYearID")
                                                EngMatDeltaImportTests.Find(Of RadioButton)(f, import).Checked = True
                                                EngMatDeltaImportTests.Find(Of RadioButton)(f, source).Checked = True
                                                EngMatDeltaImportTests.Find(Of TextBox)(f, "txtFilePathplusFile").Text = csv
                                                EngMatDeltaImportTests.Find(Of TextBox)(f, "txtXLSFilePathplusFile").Text = csv
                                                EngMatDeltaImportTests.Click(EngMatDeltaImportTests.Find(Of Button)(f, "btnImportData"))
                                                info = EngMatDeltaImportTests.Find(Of Label)(f, "lblImportInformation").Text
                                                gridRows = EngMatDeltaImportTests.Find(Of DataGridView)(f, "DataGridView1").Rows.Count
                                            End Using
                                        End Sub)
        File.Delete(csv)
        ' Only boxes starting "There was a problem" are counted: none for an empty CSV, one for
        ' the unreadable spreadsheet.
        Assert.Equal(errorBoxes, shown.Where(Function(s) s IsNot Nothing AndAlso s.StartsWith("There was a problem")).Count())
        Assert.StartsWith("The number of Columns in the selected datasource is incorrect", info)
        Assert.Equal(1, gridRows)
    End Sub
End Class
