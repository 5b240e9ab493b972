' Finds rows of an import table whose key columns repeat, and returns one row per repeated key
' while advancing the form's progress bar. GetTableDuplicates picks the key columns from ImportID
' and groups the input rows on them with a LINQ query. It copies every row of each group of two or
' more into a string-typed result table, then reduces that table to distinct rows. It writes to
' lblProgressBar and ProgressBar1 as it runs, so it must be called where those controls can be
' updated.
Imports System.Data.SqlClient
Imports System.Drawing.Imaging
Imports System.Text.RegularExpressions

Partial Public Class ImportData
    Inherits Form

    ''' <summary>
    ''' Returns a new table whose columns depend on ImportID: 1, 2, 3, 4, 6, 14, 15, 16, 17 or 19.
    ''' Any other ID returns a table with no columns and no rows, and the progress bar is not moved.
    ''' Column 0 of the input is never part of a key, so rows that differ only there count as
    ''' duplicates.
    ''' </summary>
    Public Function GetTableDuplicates(table As DataTable, ImportID As Integer) As DataTable

        ' Width of the progress band this method fills: the bar starts from 60 and can climb by up
        ' to 20.
        Dim ProgrValue As Integer = 20
        Dim ProgrValueCalc As Integer = 0
        Dim Progresscount As Integer = 0
        Dim recordcount As Integer

        ' If reading the row count throws, 20000 is used instead, so later divisions still have a
        ' non-zero divisor. With zero rows no group passes the Count > 1 filter, so the division
        ' is never reached.
        Try
            recordcount = table.Rows.Count()

        Catch ex As Exception
            recordcount = 20000

        End Try

        lblProgressBar.Text = "Checking Duplicates."

        Dim DuplicateCheck As New DataTable

        Dim drR As DataRow = Nothing

        ' Every case follows the same pattern: add string columns, group, copy the grouped rows,
        ' then keep distinct rows. The result's column order must match the Item indexes written
        ' below.
        Select Case ImportID

            Case 1 ' Tutorials

                DuplicateCheck.Columns.Add(New DataColumn("AcademicYearID", GetType(System.String)))
                DuplicateCheck.Columns.Add(New DataColumn("StudentRef", GetType(System.String)))

                ' Keys are compared as boxed objects through Equals, so values match only when
                ' both type and value agree. DBNull values match each other, so rows with both
                ' keys empty are also grouped as duplicates.
                Dim groupDuplicates = From r As DataRow In table.AsEnumerable() Group By One = r(1), Two = r(2) Into Rowgroup = Group Where Rowgroup.Count > 1
                                      Select Rows = Rowgroup

                For Each rows In groupDuplicates
                    ' Each row of a duplicate group is copied, so a key shared by three rows adds
                    ' three identical rows here. These are collapsed later by the distinct step.
                    For Each ProfInvite In rows

                        drR = DuplicateCheck.NewRow
                        ' ToString turns DBNull into an empty string, so the result never holds
                        ' DBNull in the columns a case fills.
                        drR.Item(0) = ProfInvite.Item(1).ToString
                        drR.Item(1) = ProfInvite.Item(2).ToString

                        DuplicateCheck.Rows.Add(drR)
                    Next
                    ' Progress advances once per duplicate group, not once per input row.
                    Progresscount += 1
                    Try
                        ' The division is floating-point and the result is rounded when stored in
                        ' the Integer. For example, 100 rows and 5 groups give 60 + 0.2 * 5 = 61.
                        ' Any error from setting the bar, such as a value outside its range, is
                        ' swallowed so the check carries on.
                        ProgrValueCalc = 60 + (ProgrValue / recordcount) * Progresscount
                        ProgressBar1.Value = ProgrValueCalc
                    Catch ex As Exception

                    End Try

                Next

                ' ToTable(True, ...) builds a new table holding only distinct rows over the listed
                ' columns, leaving one row per repeated key.
                DuplicateCheck = DuplicateCheck.DefaultView.ToTable(True, "AcademicYearID", "StudentRef")

            Case 2 ' M3  Learning Aims

                DuplicateCheck.Columns.Add(New DataColumn("AcademicYearID", GetType(System.String)))
                DuplicateCheck.Columns.Add(New DataColumn("StudentRef", GetType(System.String)))
                DuplicateCheck.Columns.Add(New DataColumn("LearningAimRef", GetType(System.String)))
                DuplicateCheck.Columns.Add(New DataColumn("CourseCode", GetType(System.String)))
                DuplicateCheck.Columns.Add(New DataColumn("CompletionID", GetType(System.String)))
                DuplicateCheck.Columns.Add(New DataColumn("StartDate", GetType(System.String)))


                ' Six input columns form the key: 1 to 5 and 7. Column 6 is left out, so rows that
                ' differ only in column 6 are still duplicates.
                Dim groupDuplicates = From r As DataRow In table.AsEnumerable() Group By One = r(1), Two = r(2), Three = r(3), Four = r(4), Five = r(5), Seven = r(7) Into Rowgroup = Group Where Rowgroup.Count > 1
                                      Select Rows = Rowgroup

                For Each rows In groupDuplicates
                    For Each ProfInvite In rows

                        drR = DuplicateCheck.NewRow
                        drR.Item(0) = ProfInvite.Item(1).ToString
                        drR.Item(1) = ProfInvite.Item(2).ToString
                        drR.Item(2) = ProfInvite.Item(3).ToString
                        drR.Item(3) = ProfInvite.Item(4).ToString
                        drR.Item(4) = ProfInvite.Item(5).ToString
                        ' The sixth result column is taken from input column 7, not column 6, in
                        ' line with the grouping key above.
                        drR.Item(5) = ProfInvite.Item(7).ToString

                        DuplicateCheck.Rows.Add(drR)
                    Next

                    Progresscount += 1
                    Try
                        ProgrValueCalc = 60 + (ProgrValue / recordcount) * Progresscount
                        ProgressBar1.Value = ProgrValueCalc
                    Catch ex As Exception

                    End Try

                Next

                ' All six copied columns are listed, so distinct rows here correspond one-to-one
                ' with the duplicate keys.
                DuplicateCheck = DuplicateCheck.DefaultView.ToTable(True, "AcademicYearID", "StudentRef", "LearningAimRef", "CourseCode", "CompletionID", "StartDate")

            Case 3 ' Registration

                DuplicateCheck.Columns.Add(New DataColumn("AcademicYearID", GetType(System.String)))
                DuplicateCheck.Columns.Add(New DataColumn("StudentRef", GetType(System.String)))
                DuplicateCheck.Columns.Add(New DataColumn("LearningAimRef", GetType(System.String)))

                ' Only the third key is uppercased, so it matches regardless of case, while
                ' columns 1 and 2 must match exactly.
                Dim groupDuplicates = From r As DataRow In table.AsEnumerable() Group By One = r(1), Two = r(2), Three = r(3).ToString.ToUpper Into Rowgroup = Group Where Rowgroup.Count > 1
                                      Select Rows = Rowgroup

                For Each rows In groupDuplicates
                    For Each ProfInvite In rows

                        drR = DuplicateCheck.NewRow
                        drR.Item(0) = ProfInvite.Item(1).ToString
                        drR.Item(1) = ProfInvite.Item(2).ToString
                        ' The original casing of column 3 is copied, not the uppercased key. For
                        ' example, "ab1" and "AB1" under the same first two keys form one group,
                        ' but they survive the distinct step as two rows.
                        drR.Item(2) = ProfInvite.Item(3).ToString

                        DuplicateCheck.Rows.Add(drR)
                    Next
                    Progresscount += 1
                    Try
                        ProgrValueCalc = 60 + (ProgrValue / recordcount) * Progresscount
                        ProgressBar1.Value = ProgrValueCalc
                    Catch ex As Exception

                    End Try

                Next

                DuplicateCheck = DuplicateCheck.DefaultView.ToTable(True, "AcademicYearID", "StudentRef", "LearningAimRef")

            Case 4 ' Qualifications 
                DuplicateCheck.Columns.Add(New DataColumn("AcademicYearID", GetType(System.String)))
                DuplicateCheck.Columns.Add(New DataColumn("CourseCode", GetType(System.String))) ' CourseCode

                ' The key is input columns 1 and 2, the same columns as case 1. Here the second
                ' result column is named CourseCode.
                Dim groupDuplicates = From r As DataRow In table.AsEnumerable() Group By One = r(1), Two = r(2) Into Rowgroup = Group Where Rowgroup.Count > 1
                                      Select Rows = Rowgroup

                For Each rows In groupDuplicates
                    For Each ProfInvite In rows

                        drR = DuplicateCheck.NewRow
                        drR.Item(0) = ProfInvite.Item(1).ToString
                        drR.Item(1) = ProfInvite.Item(2).ToString

                        DuplicateCheck.Rows.Add(drR)
                    Next
                    Progresscount += 1
                    Try
                        ProgrValueCalc = 60 + (ProgrValue / recordcount) * Progresscount
                        ProgressBar1.Value = ProgrValueCalc
                    Catch ex As Exception

                    End Try

                Next

                DuplicateCheck = DuplicateCheck.DefaultView.ToTable(True, "AcademicYearID", "CourseCode")

            Case 6 ' Classes - Move Students to Class

                DuplicateCheck.Columns.Add(New DataColumn("AcademicYearID", GetType(System.String)))
                DuplicateCheck.Columns.Add(New DataColumn("StudentID", GetType(System.String)))
                DuplicateCheck.Columns.Add(New DataColumn("CourseID", GetType(System.String)))


                ' This three-column key on input columns 1, 2 and 3 is repeated unchanged in cases
                ' 17 and 19; only the result column names differ.
                Dim groupDuplicates = From r As DataRow In table.AsEnumerable() Group By One = r(1), Two = r(2), Three = r(3) Into Rowgroup = Group Where Rowgroup.Count > 1
                                      Select Rows = Rowgroup

                For Each rows In groupDuplicates
                    For Each ProfInvite In rows

                        drR = DuplicateCheck.NewRow
                        drR.Item(0) = ProfInvite.Item(1).ToString
                        drR.Item(1) = ProfInvite.Item(2).ToString
                        drR.Item(2) = ProfInvite.Item(3).ToString

                        DuplicateCheck.Rows.Add(drR)
                    Next

                    Progresscount += 1
                    Try
                        ProgrValueCalc = 60 + (ProgrValue / recordcount) * Progresscount
                        ProgressBar1.Value = ProgrValueCalc
                    Catch ex As Exception

                    End Try

                Next

                DuplicateCheck = DuplicateCheck.DefaultView.ToTable(True, "AcademicYearID", "StudentID", "CourseID")

            Case 14

                DuplicateCheck.Columns.Add(New DataColumn("AcademicYearID", GetType(System.String)))
                DuplicateCheck.Columns.Add(New DataColumn("StudentRef", GetType(System.String)))

                ' Same key and result columns as case 1.
                Dim groupDuplicates = From r As DataRow In table.AsEnumerable() Group By One = r(1), Two = r(2) Into Rowgroup = Group Where Rowgroup.Count > 1
                                      Select Rows = Rowgroup

                For Each rows In groupDuplicates
                    For Each ProfInvite In rows

                        drR = DuplicateCheck.NewRow
                        drR.Item(0) = ProfInvite.Item(1).ToString
                        drR.Item(1) = ProfInvite.Item(2).ToString

                        DuplicateCheck.Rows.Add(drR)
                    Next
                    Progresscount += 1
                    Try
                        ProgrValueCalc = 60 + (ProgrValue / recordcount) * Progresscount
                        ProgressBar1.Value = ProgrValueCalc
                    Catch ex As Exception

                    End Try

                Next

                DuplicateCheck = DuplicateCheck.DefaultView.ToTable(True, "AcademicYearID", "StudentRef")

            Case 15

                ' Case 15 runs two separate checks on the same result table. Column 1 is checked
                ' on its own first, then column 2 on its own.
                DuplicateCheck.Columns.Add(New DataColumn("StaffCode", GetType(System.String)))

                ' Lowercasing makes the column 1 match ignore case. For example, "AB" and "ab"
                ' form one group, and both spellings are copied as they appear.
                Dim groupDuplicates = From r As DataRow In table.AsEnumerable() Group By One = r(1).ToString.ToLower Into Rowgroup = Group Where Rowgroup.Count > 1
                                      Select Rows = Rowgroup


                For Each rows In groupDuplicates
                    For Each ProfInvite In rows

                        drR = DuplicateCheck.NewRow
                        drR.Item(0) = ProfInvite.Item(1).ToString

                        DuplicateCheck.Rows.Add(drR)
                    Next
                    Progresscount += 1
                    Try
                        ProgrValueCalc = 60 + (ProgrValue / recordcount) * Progresscount
                        ProgressBar1.Value = ProgrValueCalc
                    Catch ex As Exception

                    End Try

                Next


                ' The UserName column is added after the first pass has filled rows. Those rows
                ' hold DBNull in UserName, and rows from the second pass hold DBNull in StaffCode.
                DuplicateCheck.Columns.Add(New DataColumn("UserName", GetType(System.String)))


                ' A repeat in column 2 is found independently of column 1, so a row can appear in
                ' both passes.
                Dim groupDuplicatesUser = From r As DataRow In table.AsEnumerable() Group By One = r(2).ToString.ToLower Into Rowgroup = Group Where Rowgroup.Count > 1
                                          Select Rows = Rowgroup

                For Each rows In groupDuplicatesUser
                    For Each ProfInvite In rows

                        drR = DuplicateCheck.NewRow
                        ' Only Item(1) is set, so StaffCode stays DBNull for user name duplicates.
                        drR.Item(1) = ProfInvite.Item(2).ToString

                        DuplicateCheck.Rows.Add(drR)
                    Next
                    ' Both passes add to the same counter, so the bar can pass the single-pass
                    ' range but still stays at or below 80.
                    Progresscount += 1
                    Try
                        ProgrValueCalc = 60 + (ProgrValue / recordcount) * Progresscount
                        ProgressBar1.Value = ProgrValueCalc
                    Catch ex As Exception

                    End Try

                Next

                ' Distinct over both columns keeps the two kinds of duplicate apart, because each
                ' row has DBNull in the other column.
                DuplicateCheck = DuplicateCheck.DefaultView.ToTable(True, "StaffCode", "UserName")

            Case 16

                DuplicateCheck.Columns.Add(New DataColumn("AcademicYearID", GetType(System.String)))
                DuplicateCheck.Columns.Add(New DataColumn("UserName", GetType(System.String)))

                ' Column 2 is skipped: the key is input columns 1 and 3, so rows differing only in
                ' column 2 are duplicates.
                Dim groupDuplicates = From r As DataRow In table.AsEnumerable() Group By One = r(1), Two = r(3) Into Rowgroup = Group Where Rowgroup.Count > 1
                                      Select Rows = Rowgroup

                For Each rows In groupDuplicates
                    For Each ProfInvite In rows

                        drR = DuplicateCheck.NewRow
                        drR.Item(0) = ProfInvite.Item(1).ToString
                        ' Input column 3 goes into the second result column, matching the key used
                        ' above.
                        drR.Item(1) = ProfInvite.Item(3).ToString

                        DuplicateCheck.Rows.Add(drR)
                    Next
                    Progresscount += 1
                    Try
                        ProgrValueCalc = 60 + (ProgrValue / recordcount) * Progresscount
                        ProgressBar1.Value = ProgrValueCalc
                    Catch ex As Exception

                    End Try

                Next

                DuplicateCheck = DuplicateCheck.DefaultView.ToTable(True, "AcademicYearID", "UserName")

            Case 17

                DuplicateCheck.Columns.Add(New DataColumn("AcademicYearID", GetType(System.String)))
                DuplicateCheck.Columns.Add(New DataColumn("StaffCode", GetType(System.String)))
                DuplicateCheck.Columns.Add(New DataColumn("TeachingGroupCode", GetType(System.String)))

                ' Same grouping as case 6. The copied values go into StaffCode and
                ' TeachingGroupCode.
                Dim groupDuplicates = From r As DataRow In table.AsEnumerable() Group By One = r(1), Two = r(2), Three = r(3) Into Rowgroup = Group Where Rowgroup.Count > 1
                                      Select Rows = Rowgroup

                For Each rows In groupDuplicates
                    For Each ProfInvite In rows

                        drR = DuplicateCheck.NewRow
                        drR.Item(0) = ProfInvite.Item(1).ToString
                        drR.Item(1) = ProfInvite.Item(2).ToString
                        drR.Item(2) = ProfInvite.Item(3).ToString

                        DuplicateCheck.Rows.Add(drR)
                    Next
                    Progresscount += 1
                    Try
                        ProgrValueCalc = 60 + (ProgrValue / recordcount) * Progresscount
                        ProgressBar1.Value = ProgrValueCalc
                    Catch ex As Exception

                    End Try

                Next

                DuplicateCheck = DuplicateCheck.DefaultView.ToTable(True, "AcademicYearID", "StaffCode", "TeachingGroupCode")

            Case 19

                DuplicateCheck.Columns.Add(New DataColumn("AcademicYearID", GetType(System.String)))
                DuplicateCheck.Columns.Add(New DataColumn("StudentRef", GetType(System.String)))
                DuplicateCheck.Columns.Add(New DataColumn("CourseCode", GetType(System.String)))

                ' Same grouping as case 6. The copied values go into StudentRef and CourseCode.
                Dim groupDuplicates = From r As DataRow In table.AsEnumerable() Group By One = r(1), Two = r(2), Three = r(3) Into Rowgroup = Group Where Rowgroup.Count > 1
                                      Select Rows = Rowgroup

                For Each rows In groupDuplicates
                    For Each ProfInvite In rows

                        drR = DuplicateCheck.NewRow
                        drR.Item(0) = ProfInvite.Item(1).ToString
                        drR.Item(1) = ProfInvite.Item(2).ToString
                        drR.Item(2) = ProfInvite.Item(3).ToString

                        DuplicateCheck.Rows.Add(drR)
                    Next
                    Progresscount += 1
                    Try
                        ProgrValueCalc = 60 + (ProgrValue / recordcount) * Progresscount
                        ProgressBar1.Value = ProgrValueCalc
                    Catch ex As Exception

                    End Try

                Next

                DuplicateCheck = DuplicateCheck.DefaultView.ToTable(True, "AcademicYearID", "StudentRef", "CourseCode")

        End Select

        ' The returned table is always a fresh one, either built here or created by ToTable. The
        ' input table is only read and never changed.
        Return DuplicateCheck

    End Function

End Class
