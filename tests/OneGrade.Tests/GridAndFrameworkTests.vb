Imports System.Data

' The grid's typed filters, its target-grade export, the CSV tidier and the connection settings, run without a
' database: the grid gets its rows as BindGrid would leave them (dt_mem), then goes the way a user's entry does.
Public Class GridAndFrameworkTests
    Inherits SettingsFileKept

    ''' <summary>
    ''' Looks up a private instance field of ExtendedDataGridView by name, so the tests can set the
    ''' grid's internal state directly instead of binding it to a database; a misspelt name gives
    ''' Nothing, and the SetValue call on it then throws.
    ''' </summary>
    Shared Function Member(name As String) As FieldInfo
        Return GetType(ExtendedDataGridView).GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance)
    End Function

    ''' <summary>Shows a grid holding table, as BindGrid leaves it, and runs act on it.</summary>
    Shared Function WithGrid(table As DataTable, act As Action(Of ExtendedDataGridView, DataGridView)) As List(Of String)
        OneGradeTests.WriteSettings()
        Return OneGradeTests.RunUi(Sub()
                                       Using f As New Form, g As New ExtendedDataGridView With {.Dock = DockStyle.Fill}
                                           f.Controls.Add(g)
                                           f.Show()
                                           ' Each column gets a five-entry spec built from the
                                           ' table itself: its name, a fixed "50", its type's full
                                           ' name, its name again and "True". This keeps the spec
                                           ' in line with dt_mem's columns whatever table a test
                                           ' passes.
                                           g.ColumnArrayList = table.Columns.Cast(Of DataColumn).Select(Function(c) New List(Of String) From {c.ColumnName, "50", c.DataType.FullName, c.ColumnName, "True"}).ToList()
                                           ' The table is put straight into dt_mem, and
                                           ' ApplyFilter then fills the visible grid from it
                                           ' before act runs; TypeFilter depends on this because
                                           ' it reads the grid's first row.
                                           Member("dt_mem").SetValue(g, table)
                                           g.ApplyFilter()
                                           ' The inner grid is found by its control name,
                                           ' searching all nested controls, and is passed to act
                                           ' next to the wrapper.
                                           act(g, CType(g.Controls.Find("DataGridView1", True)(0), DataGridView))
                                       End Using
                                   End Sub)
    End Function

    ' A filter typed into the grid's menu box for a column, ended with Enter.
    Shared Sub TypeFilter(g As ExtendedDataGridView, grid As DataGridView, column As String, text As String)
        ' These two fields stand for the column and cell the filter menu was opened on.
        ' checkforRtn then gets a new TextBox holding the filter text and an Enter key, as if the
        ' user had typed it.
        Member("dgviewcolumnname").SetValue(g, column)
        Member("dgviewcell").SetValue(g, grid.Rows(0).Cells(column))
        GetType(ExtendedDataGridView).GetMethod("checkforRtn", BindingFlags.NonPublic Or BindingFlags.Instance).
            Invoke(g, {New TextBox With {.Text = text}, New KeyEventArgs(Keys.Enter)})
    End Sub

    <Fact>
    Sub TypedFiltersCombineWithEachOther()
        Dim t As New DataTable
        t.Columns.Add("ID", GetType(Integer)) : t.Columns.Add("Mark", GetType(Integer)) : t.Columns.Add("Name", GetType(String))
        ' Worked example: "IN (1,2) OR 5" on Mark keeps marks 1, 2 and 5, which is three rows; the
        ' row with a null Mark drops out. "[IS BLANK]" on Name then applies on top and keeps only
        ' the row with mark 2 and an empty name, giving counts 3 then 1.
        For Each r In {({1, 1, "a"}), ({2, 2, ""}), ({3, 5, "b"}), ({4, 7, ""}), ({5, DBNull.Value, DBNull.Value})}
            t.Rows.Add(r)
        Next
        Dim counts As New List(Of Integer)
        Dim shown = WithGrid(t, Sub(g, grid)
                                    TypeFilter(g, grid, "Mark", "IN (1,2) OR 5")
                                    counts.Add(grid.RowCount)
                                    TypeFilter(g, grid, "Name", "[IS BLANK]")
                                    counts.Add(grid.RowCount)
                                End Sub)
        ' No message box may have been shown while the filters ran.
        Assert.Empty(shown)
        Assert.Equal({3, 1}, counts)
    End Sub

    ' Text columns of a screen's list reach the grid's query as trimmed text, a missing value as ''.
    <Theory>
    <InlineData("vDeltaCategoryBandingColumnList", "DeltaScoreName")>
    <InlineData("EstActVA_GroupingColumnList", "GroupingEstGrade_AcYr")>
    Sub GridQueryReadsATextColumnAsText(list As String, column As String)
        Dim sql As String = Nothing
        OneGradeTests.RunUi(Sub()
                                Using g As New ExtendedDataGridView
                                    ' The named column list is read from a new
                                    ' DataSourceColumnSpecification, and the private
                                    ' SQLSELECTString is called with "v" as the source name.
                                    g.ColumnArrayList = CType(GetType(DataSourceColumnSpecification).GetProperty(list).GetValue(New DataSourceColumnSpecification), List(Of List(Of String)))
                                    sql = CStr(GetType(ExtendedDataGridView).GetMethod("SQLSELECTString", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(g, {"v"}))
                                End Using
                            End Sub)
        ' The trailing comma makes the match end exactly at the alias.
        Assert.Contains("ISNULL(RTRIM(" & column & "),'') AS " & column & ",", sql)
    End Sub

    <Fact>
    Sub TargetGradeExportRemovesOnlyTheSecondCopyOfEachStudentCourse()
        Dim t As New DataTable
        For Each c In {"ID", "StudentRef", "CourseCode", "TG1", "TG2"}
            t.Columns.Add(c, GetType(String))
        Next
        ' Rows 1 and 3 repeat student S1 on course C1, and rows 2 and 4 repeat S2 on C2. The
        ' expected output therefore has one line per pair, in first-seen order, with the two grade
        ' columns placed among empty fields.
        For Each r In {({"1", "S1", "C1", "A", "B"}), ({"2", "S2", "C2", "C", "D"}), ({"3", "S1", "C1", "A", "B"}), ({"4", "S2", "C2", "C", "D"})}
            t.Rows.Add(r)
        Next
        Dim written As String = Nothing
        WithGrid(t, Sub(g, grid)
                        Try
                            g.ExporttoCSV_TargetGrades("TG1", "TG2")
                        Catch ex As ComponentModel.Win32Exception ' no Notepad.exe to show the file here
                        End Try
                        ' The export is read back from its fixed path under the local application
                        ' data folder.
                        written = File.ReadAllText(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "ZalreRex", "OneGrade", "csvexport.csv"))
                    End Sub)
        ' Double quotes in the written file are swapped for single ones before comparing.
        Assert.Equal("'S1','C1','','','A','B',''" & Environment.NewLine & "'S2','C2','','','C','D',''", written.Replace("""", "'"))
    End Sub

    <Fact>
    Sub ProcessedCsvKeepsAQuoteInsideAField()
        Dim source = Path.Combine(Path.GetTempPath(), "grid_marks.csv")
        ' The middle field is written in CSV form, with its inner quotes doubled; reading the
        ' formatted file back must undo the doubling and give say "hi".
        File.WriteAllText(source, "S1,""say """"hi"""""",5" & Environment.NewLine)
        OneGradeTests.RunUi(Sub()
                                Using f As New ProcessCSV
                                    GetType(ProcessCSV).GetMethod("ReadFilecsv", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f, {source})
                                End Using
                            End Sub)
        ' The tidied copy is written next to the source in the temp folder, with "_formatted"
        ' added to its name.
        Using p As New Microsoft.VisualBasic.FileIO.TextFieldParser(Path.Combine(Path.GetTempPath(), "grid_marks_formatted.csv")) With {.Delimiters = {","}, .HasFieldsEnclosedInQuotes = True}
            Assert.Equal({"S1", "say ""hi""", "5"}, p.ReadFields())
        End Using
    End Sub

    <Fact>
    Sub TrustedConnectionWithNoPasswordElementReadsTheSettings()
        ' The settings file has a trusted connection and no password element; the expected string
        ' carries no user or password part.
        Directory.CreateDirectory(Path.GetDirectoryName(XmlPath))
        File.WriteAllText(XmlPath, "<databaseconnectioninfo><servername>localhost</servername><databasename>OneGrade</databasename>" &
                          "<trustedconnection>True</trustedconnection><timeout>10</timeout></databaseconnectioninfo>")
        Assert.Equal("Server=localhost;Database=OneGrade;Trusted_Connection=True;Connect Timeout=10", New DBConnectionString().DatabaseConnectionString)
    End Sub
End Class
