' Finds rows in an imported DataTable that share the same key values and returns one row for each
' such key, using a different key for each import type. The import type picks the result columns,
' which source columns (by position) form the key, and which key fields ignore letter case. Each
' branch groups the source rows, keeps groups of two or more rows, and copies every row of those
' groups into the result. It then removes repeated rows with DataView.ToTable. Source column 0 is
' never read, and the late-bound `i(n)` calls on `Object` rely on Option Strict being off.
Partial Public Module JobExecution

    ''' <summary>
    ''' Source columns are read by position only, so `table` must have the column layout each import
    ''' type expects. An out-of-range index throws. An empty `table` yields an empty result that
    ''' still has that branch's columns.
    ''' </summary>
    Public Function GetEMTableDuplicates(table As DataTable, ImportID As Integer) As DataTable

        ' Each handled branch replaces this table with the distinct copy built at its end. An
        ' import type with no branch gets this empty table, with no columns, back unchanged.
        Dim res As New DataTable()

        Dim res_ROW As DataRow
        Select Case ImportID
            Case tImportJob.EngMatStudent
                res.Columns.Add(New DataColumn("AcademicYearID", GetType(String)))
                res.Columns.Add(New DataColumn("StudentRef", GetType(String)))

                ' Anonymous-type `Key` fields make rows group by the Equals of every key value, so
                ' year and StudentRef must both match exactly. `Where(g.Count > 1)` keeps only
                ' keys seen at least twice. The `From … Select rows` wrapper just walks those
                ' groups.
                For Each gr As Object In From rows In table.AsEnumerable().GroupBy(Function(r) New With {Key .AcademicYearID = r(1), Key .StudentRef = r(2)}).Where(Function(g) g.Count > 1).ToList() Select rows
                    ' Every row of a duplicate group is copied, so a key seen three times adds
                    ' three identical rows here before the distinct step collapses them.
                    For Each i As Object In gr
                        res_ROW = res.NewRow
                        ' `ToString` writes a DBNull cell as an empty string, so the result's
                        ' string columns hold text rather than nulls.
                        res_ROW(0) = i(1).ToString
                        res_ROW(1) = i(2).ToString
                        res.Rows.Add(res_ROW)
                    Next
                Next

                ' `ToTable(True, …)` keeps one row per distinct pair. For example, rows (2, "S1"),
                ' (2, "S1"), (2, "S1") give a single row (2, "S1").
                res = res.DefaultView.ToTable(True, "AcademicYearID", "StudentRef")
            Case tImportJob.EngMatEnrolment
                res.Columns.Add(New DataColumn("AcademicYearID", GetType(String)))
                res.Columns.Add(New DataColumn("StudentRef", GetType(String)))
                res.Columns.Add(New DataColumn("LearningAimRef", GetType(String)))
                res.Columns.Add(New DataColumn("CourseCode", GetType(String)))
                res.Columns.Add(New DataColumn("CompletionID", GetType(String)))
                res.Columns.Add(New DataColumn("StartDate", GetType(String)))
                res.Columns.Add(New DataColumn("ActualEndDate", GetType(String)))

                ' StartDate and ActualEndDate come from source positions 8 and 10, so positions 6,
                ' 7 and 9 do not take part. Every key field is compared exactly, without case
                ' folding.
                For Each gr As Object In From rows In table.AsEnumerable().GroupBy(Function(r) New With {Key .AcademicYearID = r(1), Key .StudentRef = r(2), Key .LearningAimRef = r(3), Key .CourseCode = r(4), Key .CompletionID = r(5), Key .StartDate = r(8), Key .ActualEndDate = r(10)}).Where(Function(g) g.Count > 1).ToList() Select rows
                    For Each i As Object In gr
                        res_ROW = res.NewRow
                        res_ROW(0) = i(1).ToString
                        res_ROW(1) = i(2).ToString
                        res_ROW(2) = i(3).ToString
                        res_ROW(3) = i(4).ToString
                        res_ROW(4) = i(5).ToString
                        ' Source positions 8 and 10 are packed into result positions 5 and 6, so
                        ' the result column order differs from the source layout.
                        res_ROW(5) = i(8).ToString
                        res_ROW(6) = i(10).ToString
                        res.Rows.Add(res_ROW)
                    Next
                Next

                res = res.DefaultView.ToTable(True, "AcademicYearID", "StudentRef", "LearningAimRef", "CourseCode", "CompletionID", "StartDate", "ActualEndDate")
            Case tImportJob.EngMatQualsOnEntry
                res.Columns.Add(New DataColumn("AcademicYearID", GetType(String)))
                res.Columns.Add(New DataColumn("StudentRef", GetType(String)))
                res.Columns.Add(New DataColumn("LearningAimRef", GetType(String)))
                res.Columns.Add(New DataColumn("Description", GetType(String)))
                res.Columns.Add(New DataColumn("Grade", GetType(String)))
                ' DateAwarded is the only DateTime result column, so the cell assigned below must
                ' be a DateTime or DBNull.
                res.Columns.Add(New DataColumn("DateAwarded", GetType(DateTime)))

                ' LearningAimRef, Description and Grade are upper-cased before comparison, so "a"
                ' and "A" match. Year, StudentRef and DateAwarded compare raw, so a DateTime cell
                ' and a string holding the same date do not match.
                For Each gr As Object In From rows In table.AsEnumerable().GroupBy(Function(r) New With {Key .AcademicYearID = r(1), Key .StudentRef = r(2), Key .LearningAimRef = r(3).ToString.ToUpper, Key .Description = r(4).ToString.ToUpper, Key .Grade = r(5).ToString.ToUpper, Key .DateAwarded = r(6)}).Where(Function(g) g.Count > 1).ToList() Select rows
                    For Each i As Object In gr
                        res_ROW = res.NewRow
                        res_ROW(0) = i(1).ToString
                        res_ROW(1) = i(2).ToString
                        res_ROW(2) = i(3).ToString
                        res_ROW(3) = i(4).ToString
                        res_ROW(4) = i(5).ToString
                        Dim dateAwarded As DateTime
                        ' A DateTime cell is kept as is. Otherwise its text is parsed with the
                        ' current culture, and text that does not parse becomes DBNull. For
                        ' example, "n/a" or a DBNull cell (text "") both store DBNull.
                        res_ROW(5) = If(TypeOf i(6) Is DateTime, i(6), If(DateTime.TryParse(i(6).ToString, dateAwarded), CObj(dateAwarded), DBNull.Value))
                        res.Rows.Add(res_ROW)
                    Next
                Next

                ' The key was case-folded but the copied values were not. Rows with Grade "a" and
                ' "A" group together, yet both survive here as two distinct rows.
                res = res.DefaultView.ToTable(True, "AcademicYearID", "StudentRef", "LearningAimRef", "Description", "Grade", "DateAwarded")
            Case tImportJob.Course
                res.Columns.Add(New DataColumn("AcademicYearID", GetType(String)))
                res.Columns.Add(New DataColumn("CourseCode", GetType(String)))
                ' Course codes compare exactly here, unlike the upper-cased keys used by the later
                ' import types.
                For Each gr As Object In From rows In table.AsEnumerable().GroupBy(Function(r) New With {Key .AcademicYearID = r(1), Key .CourseCode = r(2)}).Where(Function(g) g.Count > 1).ToList() Select rows
                    For Each i As Object In gr
                        res_ROW = res.NewRow
                        res_ROW(0) = i(1).ToString
                        res_ROW(1) = i(2).ToString
                        res.Rows.Add(res_ROW)
                    Next
                Next

                res = res.DefaultView.ToTable(True, "AcademicYearID", "CourseCode")
            Case tImportJob.StaffUser

                ' UserNames
                res.Columns.Add(New DataColumn("StaffCode", GetType(String)))
                ' StaffCode duplicates are found regardless of case because of `ToLower`. At this
                ' point the result has only the StaffCode column.
                For Each gr As Object In From rows In table.AsEnumerable().GroupBy(Function(r) New With {Key .StaffCode = r(1).ToString.ToLower()}).Where(Function(g) g.Count > 1).ToList() Select rows
                    For Each i As Object In gr
                        res_ROW = res.NewRow
                        res_ROW(0) = i(1).ToString
                        res.Rows.Add(res_ROW)
                    Next
                Next

                ' Adding this column after the first pass leaves UserName as DBNull in every
                ' StaffCode row. The second pass needs it to exist, because it writes to index 1.
                res.Columns.Add(New DataColumn("UserName", GetType(String)))
                ' UserName is read from source position 2 and compared case-insensitively,
                ' independently of StaffCode.
                For Each gr As Object In From rows In table.AsEnumerable().GroupBy(Function(r) New With {Key .UserName = r(2).ToString.ToLower}).Where(Function(g) g.Count > 1).ToList() Select rows
                    For Each i As Object In gr
                        res_ROW = res.NewRow
                        ' StaffCode stays DBNull in these rows. After the distinct step the result
                        ' therefore holds (code, null) rows for duplicate codes and (null, name)
                        ' rows for duplicate user names.
                        res_ROW(1) = i(2).ToString
                        res.Rows.Add(res_ROW)
                    Next
                Next

                ' for a better user I refactored the query to return unique results for both StaffCode and UserName
                res = res.DefaultView.ToTable(True, "StaffCode", "UserName")

            Case tImportJob.StudentUser
                res.Columns.Add(New DataColumn("AcademicYearID", GetType(String)))
                res.Columns.Add(New DataColumn("UserName", GetType(String)))

                ' UserName comes from source position 3. Position 2 is skipped, and both key
                ' fields compare exactly.
                For Each gr As Object In From rows In table.AsEnumerable().GroupBy(Function(r) New With {Key .AcademicYearID = r(1), Key .UserName = r(3)}).Where(Function(g) g.Count > 1).ToList() Select rows
                    For Each i As Object In gr
                        res_ROW = res.NewRow
                        res_ROW(0) = i(1).ToString
                        res_ROW(1) = i(3).ToString
                        res.Rows.Add(res_ROW)
                    Next
                Next

                ' for a better user I refactored the query to return unique results for both AcademicYearID and UserName
                res = res.DefaultView.ToTable(True, "AcademicYearID", "UserName")

            Case tImportJob.EngMatStaffTeachingGroup
                res.Columns.Add(New DataColumn("AcademicYearID", GetType(String)))
                res.Columns.Add(New DataColumn("StaffCode", GetType(String)))
                res.Columns.Add(New DataColumn("TeachingGroupCode", GetType(String)))

                ' All three fields compare exactly. A pair of rows differing only in case is not
                ' reported.
                For Each gr As Object In From rows In table.AsEnumerable().GroupBy(Function(r) New With {Key .AcademicYearID = r(1), Key .StaffCode = r(2), Key .TeachingGroupCode = r(3)}).Where(Function(g) g.Count > 1).ToList() Select rows
                    For Each i As Object In gr
                        res_ROW = res.NewRow
                        res_ROW(0) = i(1).ToString
                        res_ROW(1) = i(2).ToString
                        res_ROW(2) = i(3).ToString
                        res.Rows.Add(res_ROW)
                    Next
                Next

                ' for a better user I refactored the query to return unique results for the full set of information in the view.
                res = res.DefaultView.ToTable(True, "AcademicYearID", "StaffCode", "TeachingGroupCode")
            Case tImportJob.DeltaStudentValue

                res.Columns.Add(New DataColumn("AcademicYearID", GetType(String)))
                res.Columns.Add(New DataColumn("StudentRef", GetType(String)))
                res.Columns.Add(New DataColumn("DeltaCategoryName", GetType(String)))

                ' StudentRef and DeltaCategoryName match regardless of case, while the year
                ' compares raw. Source columns beyond position 3 are ignored, so rows differing
                ' only there count as duplicates.
                For Each gr As Object In From rows In table.AsEnumerable().GroupBy(Function(r) New With {Key .AcademicYearID = r(1), Key .StudentRef = r(2).ToString.ToUpper, Key .DeltaCategoryName = r(3).ToString.ToUpper}).Where(Function(g) g.Count > 1).ToList() Select rows
                    For Each i As Object In gr
                        res_ROW = res.NewRow
                        res_ROW(0) = i(1).ToString
                        res_ROW(1) = i(2).ToString
                        res_ROW(2) = i(3).ToString
                        res.Rows.Add(res_ROW)
                    Next
                Next

                ' duplicate rows can come through, the full set of information in the view will contain DeltaTriggerBand which we ignore.
                res = res.DefaultView.ToTable(True, "AcademicYearID", "StudentRef", "DeltaCategoryName")
            Case tImportJob.DeltaEnrolmentInfo

                res.Columns.Add(New DataColumn("AcademicYearID", GetType(String)))
                res.Columns.Add(New DataColumn("StudentRef", GetType(String)))
                res.Columns.Add(New DataColumn("CourseCode", GetType(String)))
                res.Columns.Add(New DataColumn("DeltaCategoryName", GetType(String)))

                ' Same rule as the student values, with CourseCode added at position 3 and also
                ' compared without case.
                For Each gr As Object In From rows In table.AsEnumerable().GroupBy(Function(r) New With {Key .AcademicYearID = r(1), Key .StudentRef = r(2).ToString.ToUpper, Key .CourseCode = r(3).ToString.ToUpper, Key .DeltaCategoryName = r(4).ToString.ToUpper}).Where(Function(g) g.Count > 1).ToList() Select rows
                    For Each i As Object In gr
                        res_ROW = res.NewRow
                        res_ROW(0) = i(1).ToString
                        res_ROW(1) = i(2).ToString
                        res_ROW(2) = i(3).ToString
                        res_ROW(3) = i(4).ToString
                        res.Rows.Add(res_ROW)
                    Next
                Next

                ' duplicate rows can come through, the full set of information in the view will contain DeltaTriggerBand which we ignore.
                res = res.DefaultView.ToTable(True, "AcademicYearID", "StudentRef", "CourseCode", "DeltaCategoryName")
            Case tImportJob.DeltaStudentIntervention

                res.Columns.Add(New DataColumn("AcademicYearID", GetType(String)))
                res.Columns.Add(New DataColumn("StudentRef", GetType(String)))
                res.Columns.Add(New DataColumn("CourseCode", GetType(String)))
                res.Columns.Add(New DataColumn("InterventionDate", GetType(String)))
                res.Columns.Add(New DataColumn("Information", GetType(String)))

                ' InterventionDate is compared raw, while the three text fields are upper-cased.
                ' Two rows match only if their date cells are equal objects.
                For Each gr As Object In From rows In table.AsEnumerable().GroupBy(Function(r) New With {Key .AcademicYearID = r(1), Key .StudentRef = r(2).ToString.ToUpper, Key .CourseCode = r(3).ToString.ToUpper, Key .InterventionDate = r(4), Key .Information = r(5).ToString.ToUpper}).Where(Function(g) g.Count > 1).ToList() Select rows
                    For Each i As Object In gr
                        res_ROW = res.NewRow
                        res_ROW(0) = i(1).ToString
                        res_ROW(1) = i(2).ToString
                        res_ROW(2) = i(3).ToString
                        ' A DateTime cell becomes text in the current culture's format, because
                        ' the result column is a string.
                        res_ROW(3) = i(4).ToString
                        res_ROW(4) = i(5).ToString
                        res.Rows.Add(res_ROW)
                    Next
                Next
                ' Distinct over the original, non-upper-cased values, so case variants of one key
                ' stay as separate rows.
                res = res.DefaultView.ToTable(True, "AcademicYearID", "StudentRef", "CourseCode", "InterventionDate", "Information")

            Case tImportJob.DeltaStudentInfoFlag
                res.Columns.Add(New DataColumn("AcademicYearID", GetType(String)))
                res.Columns.Add(New DataColumn("StudentRef", GetType(String)))

                ' Only year and case-insensitive StudentRef form the key, so any two flag rows for
                ' the same student and year are reported.
                For Each gr As Object In From rows In table.AsEnumerable().GroupBy(Function(r) New With {Key .AcademicYearID = r(1), Key .StudentRef = r(2).ToString.ToUpper}).Where(Function(g) g.Count > 1).ToList() Select rows
                    For Each i As Object In gr
                        res_ROW = res.NewRow
                        res_ROW(0) = i(1).ToString
                        res_ROW(1) = i(2).ToString
                        res.Rows.Add(res_ROW)
                    Next
                Next

                res = res.DefaultView.ToTable(True, "AcademicYearID", "StudentRef")

            Case tImportJob.ILPAttendanceByRegister
                res.Columns.Add(New DataColumn("AcademicYearID", GetType(String)))
                res.Columns.Add(New DataColumn("StudentRef", GetType(String)))
                res.Columns.Add(New DataColumn("RegisterDescription", GetType(String)))

                ' RegisterDescription is upper-cased for grouping, so descriptions differing only
                ' in case count as the same register.
                For Each gr As Object In From rows In table.AsEnumerable().GroupBy(Function(r) New With {Key .AcademicYearID = r(1), Key .StudentRef = r(2).ToString.ToUpper, Key .RegisterDescription = r(3).ToString.ToUpper}).Where(Function(g) g.Count > 1).ToList() Select rows
                    For Each i As Object In gr
                        res_ROW = res.NewRow
                        res_ROW(0) = i(1).ToString
                        res_ROW(1) = i(2).ToString
                        res_ROW(2) = i(3).ToString
                        res.Rows.Add(res_ROW)
                    Next
                Next

                res = res.DefaultView.ToTable(True, "AcademicYearID", "StudentRef", "RegisterDescription")

            Case tImportJob.ILPAttendanceByCourse
                res.Columns.Add(New DataColumn("AcademicYearID", GetType(String)))
                res.Columns.Add(New DataColumn("StudentRef", GetType(String)))
                res.Columns.Add(New DataColumn("CourseCode", GetType(String)))
                ' Same pattern as the register import, with the course code at position 3 in place
                ' of the register description.
                For Each gr As Object In From rows In table.AsEnumerable().GroupBy(Function(r) New With {Key .AcademicYearID = r(1), Key .StudentRef = r(2).ToString.ToUpper, Key .CourseCode = r(3).ToString.ToUpper}).Where(Function(g) g.Count > 1).ToList() Select rows
                    For Each i As Object In gr
                        res_ROW = res.NewRow
                        res_ROW(0) = i(1).ToString
                        res_ROW(1) = i(2).ToString
                        res_ROW(2) = i(3).ToString
                        res.Rows.Add(res_ROW)
                    Next
                Next
                res = res.DefaultView.ToTable(True, "AcademicYearID", "StudentRef", "CourseCode")

            Case tImportJob.StudentImage
                res.Columns.Add(New DataColumn("AcademicYearID", GetType(String)))
                res.Columns.Add(New DataColumn("StudentRef", GetType(String)))

                ' One row per year and student is expected, and StudentRef is compared without
                ' case.
                For Each gr As Object In From rows In table.AsEnumerable().GroupBy(Function(r) New With {Key .AcademicYearID = r(1), Key .StudentRef = r(2).ToString.ToUpper}).Where(Function(g) g.Count > 1).ToList() Select rows
                    For Each i As Object In gr
                        res_ROW = res.NewRow
                        res_ROW(0) = i(1).ToString
                        res_ROW(1) = i(2).ToString
                        res.Rows.Add(res_ROW)
                    Next
                Next

                res = res.DefaultView.ToTable(True, "AcademicYearID", "StudentRef")

            ' These import types, and any value not listed, get the empty, column-less table back,
            ' so callers see no duplicates for them.
            Case tImportJob.EngMatInYearGrade
                'Do nothing
            Case tImportJob.EngMatPersonalTargetGrade
                'Do nothing
            Case Else
                'Do nothing
        End Select
        ' The returned table is a fresh copy from `ToTable` for every handled type. It is never
        ' `table` itself.
        Return res
    End Function

End Module
