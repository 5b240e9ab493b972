' Finds academic year and teaching group pairs that appear with more than one course code in an
' imported table. The TeachingGroupCode column is normalised and every column is then made
' read-only. Distinct year, course and group triples are sorted and copied into an intermediate
' table. These are grouped by year and group, and every triple from a group of two or more is
' copied into the result with a fixed source label.
Partial Public Module JobExecution

    Function IdentifyGroupsWithMultipleCourses(table As DataTable) As DataTable

        ' Blank out any teaching group name that holds only spaces and make every column read-only

        Dim i As Integer = 0
        Dim j As Integer = 0

        For Each col As DataColumn In table.Columns

            If col.ColumnName = "TeachingGroupCode" Then
                table.Columns(i).ReadOnly = False
                For j = 0 To table.Rows.Count - 1
                    ' LTrim strips leading spaces, so a value of only spaces measures zero. DBNull
                    ' also gives an empty string through ToString, so the later Length test never
                    ' meets Nothing.
                    If Len(LTrim(table.Rows(j)(i).ToString)) = 0 Then
                        table.Rows(j)(i) = ""
                    End If
                Next
            End If
            ' This runs for every column, not just the group column, so the caller's table stays
            ' locked after the call.
            table.Columns(i).ReadOnly = True
            i += 1
        Next

        ' Collect the distinct year, course and teaching group combinations
        ' provided in the data

        Dim query =
            From r In table
            Where r.Field(Of String)("TeachingGroupCode").Length > 1
            Select AcademicYearID = r.Field(Of String)("AcademicYearID"),
                   CourseCode = r.Field(Of String)("CourseCode"),
                   TeachingGroupCode = r.Field(Of String)("TeachingGroupCode")
        ' Sorting by year and then group keeps all courses of one group next to each other in the
        ' output.
        Dim distinct = From r In query.Distinct Order By r.AcademicYearID, r.TeachingGroupCode

        Dim table2 As New DataTable
        table2.Columns.Add("AcademicYearID", GetType(String))
        table2.Columns.Add("CourseCode", GetType(String))
        table2.Columns.Add("TeachingGroupCode", GetType(String))

        Dim r2 As DataRow
        For Each f In distinct
            If f.TeachingGroupCode.ToString <> "" Then
                r2 = table2.NewRow
                r2("AcademicYearID") = f.AcademicYearID
                r2("CourseCode") = f.CourseCode
                r2("TeachingGroupCode") = f.TeachingGroupCode
                table2.Rows.Add(r2)
            End If
        Next

        Dim k = 0
        Dim table3 As New DataTable
        table3.Columns.Add(New DataColumn("AcademicYearID", GetType(String)))
        table3.Columns.Add(New DataColumn("CourseCode", GetType(String)))
        table3.Columns.Add(New DataColumn("TeachingGroupCode", GetType(String)))
        table3.Columns.Add(New DataColumn("Source", GetType(String)))
        Dim row As DataRow

        ' Keep the year and teaching group combinations that are linked to
        ' more than one course and list all of their rows

        Dim groupedRows = From rows In table2.AsEnumerable.GroupBy(Function(r) New With {Key .Key0 = r(0), Key .Key2 = r(2)}).Where(Function(gr) gr.Count > 1).ToList
                          Select rows
        ' Because triples are already distinct, Count > 1 means the group has at least two
        ' courses. For example, year Y and group G1 with courses C1 and C2 yields two result rows.
        For Each gr As Object In groupedRows
            For Each x As Object In gr
                row = table3.NewRow()
                row(0) = x(0).ToString
                row(1) = x(1).ToString
                row(2) = x(2).ToString
                row(3) = "from import dataset"
                table3.Rows.Add(row)
            Next
            k += 1
        Next

        ' When no group spans several courses, the table comes back with its four columns and no
        ' rows.
        Return table3

    End Function

End Module
