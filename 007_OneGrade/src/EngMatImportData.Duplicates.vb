' Finds repeated key values in an import table before it is loaded. For each supported import
' type, it groups the source rows on a fixed set of column positions and keeps only the groups
' with more than one member. It returns the key values of those groups as a string table, plus a
' typed date column for type 11. Every case ends by taking a distinct copy, so each duplicated key
' appears once in the result. While it scans, it writes to the form's progress label and moves the
' progress bar within a band that starts at 60.
Imports System.Data.OleDb
Imports System.Web

Partial Public Class EngMatImportData
    Inherits Form


    ''' <summary>
    ''' Returns a table with no rows when nothing repeats, and a table with no columns when ImportID
    ''' matches no case. No key ever uses source column 0; keys start at position 1.
    ''' </summary>
    Function GetTableDuplicates(table As DataTable, ImportID As Integer) As DataTable
        'Check if there are duplicate records in the import file
        Dim startpoint As Integer = 20 '60 + Startpoint = ProgressBar startpoint
        Dim Percent As Integer = 0
        Dim countrows As Integer = 0
        Dim maxrows As Integer
        Try
            ' maxrows only scales the progress bar. If reading the count throws, 20000 is used so
            ' the division below still has a divisor.
            maxrows = table.Rows.Count
        Catch ex As Exception
            maxrows = 20000
        End Try

        lblProgressBar.Text = "Checking Duplicates."

        'Create Table columns, which will be compared for duplicates
        Dim dt As New DataTable
        ' Each case follows the same steps: define the output columns, group on chosen source
        ' positions, copy every member of each repeated group, then take a distinct copy.
        Select Case ImportID
            Case 9

                dt.Columns.Add(New DataColumn("AcademicYearID", GetType(String)))
                dt.Columns.Add(New DataColumn("StudentRef", GetType(String)))


                ' Anonymous types with Key fields compare by value. Rows land in one group when
                ' the boxed values in columns 1 and 2 are Equal, so strings match exactly,
                ' including letter case, and DBNull cells group with each other.
                Dim groupDuplicateData = table.AsEnumerable.GroupBy(Function(r) New With {Key .Key1 = r(1), Key .Key2 = r(2)})
                ' A group with a single row is unique and is dropped. ToList runs the grouping
                ' once, before the loops.
                Dim duplicateDataRecords = groupDuplicateData.Where(Function(gr) gr.Count > 1).ToList()
                ' Identity query over the same list; iterating it just walks the repeated groups.
                Dim countgroups = From rows In duplicateDataRecords Select rows

                ' The loop variables are Object, so the group members and their indexers are
                ' resolved late-bound. Each member is a source DataRow.
                For Each grouprow As Object In countgroups
                    ' Every member is copied, so a key seen three times adds three identical rows
                    ' here. The distinct step removes the extras.
                    For Each row As Object In grouprow
                        Dim newduplicatedatarow As DataRow = dt.NewRow
                        newduplicatedatarow(0) = row(1).ToString
                        newduplicatedatarow(1) = row(2).ToString
                        dt.Rows.Add(newduplicatedatarow)
                    Next
                    ' Counts groups, not rows, so the bar advances once per repeated key.
                    countrows += 1

                    ' Any exception from setting Value, such as one outside the bar's range, is
                    ' swallowed, and the scan goes on.
                    Try
                        ' Example: with maxrows 1000 and 50 groups done, 20 / 1000 * 50 = 1, so
                        ' the bar shows 61. A group holds at least two rows, so one pass has at
                        ' most maxrows / 2 groups and reaches at most 70.
                        Percent = CInt(60 + ((startpoint / maxrows) * countrows))
                        ProgressBar1.Value = Percent
                    Catch ex As Exception

                    End Try

                Next

                ' ToTable with True keeps only distinct combinations of the named columns,
                ' collapsing the repeated copies to one row per key.
                dt = dt.DefaultView.ToTable(True, "AcademicYearID", "StudentRef")

            Case 10

                dt.Columns.Add(New DataColumn("AcademicYearID", GetType(String)))
                dt.Columns.Add(New DataColumn("StudentRef", GetType(String)))
                dt.Columns.Add(New DataColumn("LearningAimRef", GetType(String)))
                dt.Columns.Add(New DataColumn("CourseCode", GetType(String)))
                dt.Columns.Add(New DataColumn("CompletionID", GetType(String)))
                dt.Columns.Add(New DataColumn("StartDate", GetType(String)))
                dt.Columns.Add(New DataColumn("ActualEndDate", GetType(String)))


                ' Seven source positions form the key: 1 to 5, 8 and 10. Rows that differ only in
                ' other columns, such as 6, 7 or 9, still count as duplicates.
                Dim groupDuplicateData = table.AsEnumerable.GroupBy(Function(r) New With {Key .Key1 = r(1), Key .Key2 = r(2), Key .Key3 = r(3), Key .Key4 = r(4), Key .Key5 = r(5), Key .Key6 = r(8), Key .Key7 = r(10)})
                Dim duplicateDataRecords = groupDuplicateData.Where(Function(gr) gr.Count > 1).ToList()
                Dim countgroups = From rows In duplicateDataRecords Select rows

                For Each grouprow As Object In countgroups
                    For Each row As Object In grouprow
                        Dim newduplicatedatarow As DataRow = dt.NewRow
                        ' Source positions map in order to the seven output columns; positions 8
                        ' and 10 become StartDate and ActualEndDate.
                        newduplicatedatarow(0) = row(1).ToString
                        newduplicatedatarow(1) = row(2).ToString
                        newduplicatedatarow(2) = row(3).ToString
                        newduplicatedatarow(3) = row(4).ToString
                        newduplicatedatarow(4) = row(5).ToString
                        newduplicatedatarow(5) = row(8).ToString
                        newduplicatedatarow(6) = row(10).ToString
                        dt.Rows.Add(newduplicatedatarow)
                    Next
                    countrows += 1

                    Try
                        Percent = CInt(60 + ((startpoint / maxrows) * countrows))
                        ProgressBar1.Value = Percent
                    Catch ex As Exception

                    End Try

                Next

                '*****************************    remove duplicates   *********************************
                dt = dt.DefaultView.ToTable(True, "AcademicYearID", "StudentRef", "LearningAimRef", "CourseCode", "CompletionID", "StartDate", "ActualEndDate")

            Case 11
                dt.Columns.Add(New DataColumn("AcademicYearID", GetType(String)))
                dt.Columns.Add(New DataColumn("StudentRef", GetType(String)))
                dt.Columns.Add(New DataColumn("LearningAimRef", GetType(String)))
                dt.Columns.Add(New DataColumn("Description", GetType(String)))
                dt.Columns.Add(New DataColumn("Grade", GetType(String)))
                ' Non-blank values assigned to this column must convert to DateTime, because the
                ' source is copied in as text. A blank cell is stored as DBNull.
                dt.Columns.Add(New DataColumn("DateAwarded", GetType(DateTime)))

                ' Columns 3, 4 and 5 are uppercased for the key, so values differing only in
                ' letter case match. Columns 1, 2 and 6 are compared exactly.
                Dim groupDuplicateData = table.AsEnumerable.GroupBy(Function(r) New With {Key .Key1 = r(1), Key .Key2 = r(2), Key .Key3 = r(3).ToString.ToUpper, Key .Key4 = r(4).ToString.ToUpper, Key .Key5 = r(5).ToString.ToUpper, Key .Key6 = r(6)})
                Dim duplicateDataRecords = groupDuplicateData.Where(Function(gr) gr.Count > 1).ToList()
                Dim countgroups = From rows In duplicateDataRecords Select rows

                For Each grouprow As Object In countgroups
                    For Each row As Object In grouprow
                        Dim newduplicatedatarow As DataRow = dt.NewRow
                        ' The copied text keeps its original casing, even though the key ignored
                        ' case.
                        newduplicatedatarow(0) = row(1).ToString
                        newduplicatedatarow(1) = row(2).ToString
                        newduplicatedatarow(2) = row(3).ToString
                        newduplicatedatarow(3) = row(4).ToString
                        newduplicatedatarow(4) = row(5).ToString
                        Dim awardedText As String = row(6).ToString
                        ' CObj gives both branches type Object, so DBNull and text share one If.
                        ' Whitespace-only dates become DBNull like empty ones. Those cells formed
                        ' separate groups in the raw key, but they now yield equal rows for the
                        ' distinct step.
                        newduplicatedatarow(5) = If(String.IsNullOrWhiteSpace(awardedText), CObj(DBNull.Value), awardedText)
                        dt.Rows.Add(newduplicatedatarow)
                    Next
                    countrows += 1

                    Try
                        Percent = CInt(60 + ((startpoint / maxrows) * countrows))
                        ProgressBar1.Value = Percent
                    Catch ex As Exception

                    End Try

                Next

                '*****************************    remove duplicates   *********************************
                dt = dt.DefaultView.ToTable(True, "AcademicYearID", "StudentRef", "LearningAimRef", "Description", "Grade", "DateAwarded")

            Case 4
                dt.Columns.Add(New DataColumn("AcademicYearID", GetType(String)))
                dt.Columns.Add(New DataColumn("CourseCode", GetType(String)))

                ' Same shape as type 9, but the second key column is read as a course code.
                Dim groupDuplicateData = table.AsEnumerable.GroupBy(Function(r) New With {Key .Key1 = r(1), Key .Key2 = r(2)})
                Dim duplicateDataRecords = groupDuplicateData.Where(Function(gr) gr.Count > 1).ToList()
                Dim countgroups = From rows In duplicateDataRecords Select rows

                For Each grouprow As Object In countgroups
                    For Each row As Object In grouprow
                        Dim newduplicatedatarow As DataRow = dt.NewRow
                        newduplicatedatarow(0) = row(1).ToString
                        newduplicatedatarow(1) = row(2).ToString
                        dt.Rows.Add(newduplicatedatarow)
                    Next
                    countrows += 1

                    Try
                        Percent = CInt(60 + ((startpoint / maxrows) * countrows))
                        ProgressBar1.Value = Percent
                    Catch ex As Exception

                    End Try

                Next


                dt = dt.DefaultView.ToTable(True, "AcademicYearID", "CourseCode")

            Case 12
                dt.Columns.Add(New DataColumn("AcademicYearID", GetType(String)))
                dt.Columns.Add(New DataColumn("StudentID", GetType(String)))
                dt.Columns.Add(New DataColumn("CourseID", GetType(String)))

                ' Three-column exact key on positions 1 to 3.
                Dim groupDuplicateData = table.AsEnumerable.GroupBy(Function(r) New With {Key .Key1 = r(1), Key .Key2 = r(2), Key .Key3 = r(3)})
                Dim duplicateDataRecords = groupDuplicateData.Where(Function(gr) gr.Count > 1).ToList()
                Dim countgroups = From rows In duplicateDataRecords Select rows

                For Each grouprow As Object In countgroups
                    For Each row As Object In grouprow
                        Dim newduplicatedatarow As DataRow = dt.NewRow
                        newduplicatedatarow(0) = row(1).ToString
                        newduplicatedatarow(1) = row(2).ToString
                        newduplicatedatarow(2) = row(3).ToString
                        dt.Rows.Add(newduplicatedatarow)
                    Next
                    countrows += 1

                    Try
                        Percent = CInt(60 + ((startpoint / maxrows) * countrows))
                        ProgressBar1.Value = Percent
                    Catch ex As Exception

                    End Try

                Next


                dt = dt.DefaultView.ToTable(True, "AcademicYearID", "StudentID", "CourseID")

            Case 15
                dt.Columns.Add(New DataColumn("StaffCode", GetType(String)))

                Dim groupDuplicateData = table.AsEnumerable.GroupBy(Function(r) New With {Key .Key1 = r(1).ToString.ToLower})
                Dim duplicateDataRecords = groupDuplicateData.Where(Function(gr) gr.Count > 1).ToList()
                Dim countgroups = From rows In duplicateDataRecords Select rows

                For Each grouprow As Object In countgroups
                    For Each row As Object In grouprow
                        Dim newduplicatedatarow As DataRow = dt.NewRow
                        newduplicatedatarow(0) = row(1).ToString
                        dt.Rows.Add(newduplicatedatarow)
                    Next
                    countrows += 1

                    Try
                        Percent = CInt(60 + ((startpoint / maxrows) * countrows))
                        ProgressBar1.Value = Percent
                    Catch ex As Exception

                    End Try

                Next

                ' This column is added after the first pass, so the staff-code rows already in dt
                ' get DBNull for UserName.
                dt.Columns.Add(New DataColumn("UserName", GetType(String)))

                ' Second, independent pass: usernames in column 2 are checked on their own,
                ' case-insensitively, whatever the staff code is.
                Dim groupDuplicateData2 = table.AsEnumerable.GroupBy(Function(r) New With {Key .Key1 = r(2).ToString.ToLower})
                Dim duplicateDataRecords2 = groupDuplicateData2.Where(Function(gr) gr.Count > 1).ToList()
                Dim countgroups2 = From rows In duplicateDataRecords2 Select rows

                For Each grouprow As Object In countgroups2
                    For Each row As Object In grouprow
                        Dim newduplicatedatarow As DataRow = dt.NewRow
                        ' Only the UserName cell is filled, leaving StaffCode as DBNull. Each
                        ' output row therefore carries either a repeated staff code or a repeated
                        ' username, never both.
                        newduplicatedatarow(1) = row(2).ToString
                        dt.Rows.Add(newduplicatedatarow)
                    Next
                    ' countrows is not reset between the two passes, so the bar keeps climbing.
                    ' Both passes together can take it as high as 80.
                    countrows += 1

                    Try
                        Percent = CInt(60 + ((startpoint / maxrows) * countrows))
                        ProgressBar1.Value = Percent
                    Catch ex As Exception

                    End Try

                Next

                ' Distinct over both columns keeps one row per repeated staff code, with null
                ' username, and one per repeated username, with null staff code.
                dt = dt.DefaultView.ToTable(True, "StaffCode", "UserName")

            Case 16
                dt.Columns.Add(New DataColumn("AcademicYearID", GetType(String)))
                dt.Columns.Add(New DataColumn("UserName", GetType(String)))

                ' The key uses positions 1 and 3 and skips position 2, so rows that differ only in
                ' column 2 still count as duplicates.
                Dim groupDuplicateData = table.AsEnumerable.GroupBy(Function(r) New With {Key .Key1 = r(1), Key .Key3 = r(3)})
                Dim duplicateDataRecords = groupDuplicateData.Where(Function(gr) gr.Count > 1).ToList()
                Dim countgroups = From rows In duplicateDataRecords Select rows

                For Each grouprow As Object In countgroups
                    For Each row As Object In grouprow
                        Dim newduplicatedatarow As DataRow = dt.NewRow
                        newduplicatedatarow(0) = row(1).ToString
                        ' Position 3 supplies the UserName output column.
                        newduplicatedatarow(1) = row(3).ToString
                        dt.Rows.Add(newduplicatedatarow)
                    Next
                    countrows += 1

                    Try
                        Percent = CInt(60 + ((startpoint / maxrows) * countrows))
                        ProgressBar1.Value = Percent
                    Catch ex As Exception

                    End Try

                Next

                dt = dt.DefaultView.ToTable(True, "AcademicYearID", "UserName")

            Case 18
                dt.Columns.Add(New DataColumn("AcademicYearID", GetType(String)))
                dt.Columns.Add(New DataColumn("StaffCode", GetType(String)))
                dt.Columns.Add(New DataColumn("TeachingGroupCode", GetType(String)))

                ' Exact match on positions 1 to 3, read as year, staff code and teaching group
                ' code.
                Dim groupDuplicateData = table.AsEnumerable.GroupBy(Function(r) New With {Key .Key1 = r(1), Key .Key2 = r(2), Key .Key3 = r(3)})
                Dim duplicateDataRecords = groupDuplicateData.Where(Function(gr) gr.Count > 1).ToList()
                Dim countgroups = From rows In duplicateDataRecords Select rows

                For Each grouprow As Object In countgroups
                    For Each row As Object In grouprow
                        Dim newduplicatedatarow As DataRow = dt.NewRow
                        newduplicatedatarow(0) = row(1).ToString
                        newduplicatedatarow(1) = row(2).ToString
                        newduplicatedatarow(2) = row(3).ToString
                        dt.Rows.Add(newduplicatedatarow)
                    Next
                    countrows += 1

                    Try
                        Percent = CInt(60 + ((startpoint / maxrows) * countrows))
                        ProgressBar1.Value = Percent
                    Catch ex As Exception

                    End Try

                Next

                dt = dt.DefaultView.ToTable(True, "AcademicYearID", "StaffCode", "TeachingGroupCode")

            Case 20
                dt.Columns.Add(New DataColumn("AcademicYearID", GetType(String)))
                dt.Columns.Add(New DataColumn("StudentRef", GetType(String)))
                dt.Columns.Add(New DataColumn("CourseCode", GetType(String)))

                ' Exact match on positions 1 to 3, read as year, student reference and course
                ' code.
                Dim groupDuplicateData = table.AsEnumerable.GroupBy(Function(r) New With {Key .Key1 = r(1), Key .Key2 = r(2), Key .Key3 = r(3)})
                Dim duplicateDataRecords = groupDuplicateData.Where(Function(gr) gr.Count > 1).ToList()
                Dim countgroups = From rows In duplicateDataRecords Select rows

                For Each grouprow As Object In countgroups
                    For Each row As Object In grouprow
                        Dim newduplicatedatarow As DataRow = dt.NewRow
                        newduplicatedatarow(0) = row(1).ToString
                        newduplicatedatarow(1) = row(2).ToString
                        newduplicatedatarow(2) = row(3).ToString
                        dt.Rows.Add(newduplicatedatarow)
                    Next
                    countrows += 1

                    Try
                        Percent = CInt(60 + ((startpoint / maxrows) * countrows))
                        ProgressBar1.Value = Percent
                    Catch ex As Exception

                    End Try

                Next

                dt = dt.DefaultView.ToTable(True, "AcademicYearID", "StudentRef", "CourseCode")

        End Select

        ' Also reached for an unmatched ImportID, in which case dt is still the empty table
        ' created before the Select.
        Return dt

    End Function

End Class
