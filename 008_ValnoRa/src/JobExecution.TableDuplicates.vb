' Finds rows in an imported DataTable that share the same key values and reports each repeated key
' once. GetTableDuplicates picks the key columns from the import type, groups the source rows by
' those column positions, and keeps only groups with more than one member. It copies the key
' values of every row in those groups, as strings, into a new table. That table is then reduced to
' distinct rows, so the caller gets one row per repeated key rather than one per offending source
' row.
Partial Public Module JobExecution
#Region "Duplicates"
    ''' <summary>
    ''' Returns a new table whose string columns are named for the key fields of the chosen import
    ''' type; the source table is only read. Keys are taken by column position starting at index 1,
    ''' so the source columns must follow the layout each case assumes; index 0 is never part of a
    ''' key.
    ''' </summary>
    Public Function GetTableDuplicates(table As DataTable, ImportID As Integer) As DataTable
        ' Incremented once per duplicate group found, but it is not returned or written into the
        ' result table.
        Dim TotalDuplicates As Integer = 0
        ' Gets its columns only inside a Case, so an ImportID that matches no Case returns a table
        ' with no columns and no rows.
        Dim temp As New DataTable
        Dim dr As DataRow
        Select Case ImportID
            Case ImportFile.Student
                temp.Columns.Add(New DataColumn("AcademicYearID", GetType(System.String)))
                temp.Columns.Add(New DataColumn("StudentRef", GetType(System.String)))
                ' Anonymous-type keys compare each field with Object.Equals, so values must match
                ' exactly, including case and boxed type: the string "1" and the integer 1 are
                ' different keys, and so are DBNull and an empty string. Only groups with two or
                ' more rows survive the Where filter.
                Dim tableGr = table.AsEnumerable().GroupBy(Function(r) New With {Key .Key1 = r(1), Key .Key2 = r(2)}).Where(Function(gr) gr.Count > 1).ToList().Select(Function(rows) rows)
                For Each tg In tableGr
                    ' Adds one output row per member of the group, so a key repeated three times
                    ' first yields three identical rows.
                    For Each g In tg
                        dr = temp.NewRow
                        dr(0) = g(1).ToString()
                        dr(1) = g(2).ToString()
                        temp.Rows.Add(dr)
                    Next
                    TotalDuplicates += 1
                Next
                ' Distinct on all columns collapses identical rows. For example, three source rows
                ' with year "2021" and ref "S1" give three temp rows and end as one row here.
                temp = temp.DefaultView.ToTable(True, "AcademicYearID", "StudentRef")
            Case ImportFile.Enrolment
                temp.Columns.Add(New DataColumn("AcademicYearID", GetType(System.String)))
                temp.Columns.Add(New DataColumn("StudentRef", GetType(System.String)))
                temp.Columns.Add(New DataColumn("LearningAimRef", GetType(System.String)))
                temp.Columns.Add(New DataColumn("CourseCode", GetType(System.String)))
                temp.Columns.Add(New DataColumn("CompletionID", GetType(System.String)))
                temp.Columns.Add(New DataColumn("StartDate", GetType(System.String)))
                ' The key uses positions 1 to 5 and 7 but skips 6, so two enrolments that differ
                ' only in column 6 still count as duplicates. StartDate is read from position 7.
                Dim tableGr = table.AsEnumerable().GroupBy(Function(r) New With {Key .Key1 = r(1), Key .Key2 = r(2), Key .Key3 = r(3), Key .Key4 = r(4), Key .Key5 = r(5), Key .Key6 = r(7)}).Where(Function(gr) gr.Count > 1).ToList().Select(Function(rows) rows)
                For Each tg In tableGr
                    For Each g In tg
                        dr = temp.NewRow
                        dr(0) = g(1).ToString()
                        dr(1) = g(2).ToString()
                        dr(2) = g(3).ToString()
                        dr(3) = g(4).ToString()
                        dr(4) = g(5).ToString()
                        ' Position 7 feeds StartDate, matching the last grouping key.
                        dr(5) = g(7).ToString()
                        temp.Rows.Add(dr)
                    Next
                    TotalDuplicates += 1
                Next
                ' Each distinct row is one duplicated enrolment key across all six fields.
                temp = temp.DefaultView.ToTable(True, "AcademicYearID", "StudentRef", "LearningAimRef", "CourseCode", "CompletionID", "StartDate")
            Case ImportFile.QualsOnEntry
                temp.Columns.Add(New DataColumn("AcademicYearID", GetType(System.String)))
                temp.Columns.Add(New DataColumn("StudentRef", GetType(System.String)))
                temp.Columns.Add(New DataColumn("LearningAimRef", GetType(System.String)))
                ' Only the third key is upper-cased, so "abc1" and "ABC1" fall in the same group.
                ' DBNull.ToString gives an empty string, so a null aim and an empty aim group
                ' together here.
                Dim tableGr = table.AsEnumerable().GroupBy(Function(r) New With {Key .Key1 = r(1), Key .Key2 = r(2), Key .Key3 = r(3).ToString().ToUpper()}).Where(Function(gr) gr.Count > 1).ToList().Select(Function(rows) rows)
                For Each tg In tableGr
                    For Each g In tg
                        dr = temp.NewRow
                        dr(0) = g(1).ToString()
                        dr(1) = g(2).ToString()
                        ' The original text is copied, not the upper-cased key, so one
                        ' case-insensitive group can hold differently cased values.
                        dr(2) = g(3).ToString()
                        temp.Rows.Add(dr)
                    Next
                    TotalDuplicates += 1
                Next
                ' Because the distinct step compares the copied original text, rows from one group
                ' that differ only in case stay separate. For example, "abc1" and "ABC1" give two
                ' result rows.
                temp = temp.DefaultView.ToTable(True, "AcademicYearID", "StudentRef", "LearningAimRef")
            Case ImportFile.Course
                temp.Columns.Add(New DataColumn("AcademicYearID", GetType(System.String)))
                temp.Columns.Add(New DataColumn("CourseCode", GetType(System.String)))
                Dim tableGr = table.AsEnumerable().GroupBy(Function(r) New With {Key .Key1 = r(1), Key .Key2 = r(2)}).Where(Function(gr) gr.Count > 1).ToList().Select(Function(rows) rows)
                For Each tg In tableGr
                    For Each g In tg
                        dr = temp.NewRow
                        dr(0) = g(1).ToString()
                        dr(1) = g(2).ToString()
                        temp.Rows.Add(dr)
                    Next
                    TotalDuplicates += 1
                Next
                temp = temp.DefaultView.ToTable(True, "AcademicYearID", "CourseCode")


            Case ImportFile.StaffUser
                temp.Columns.Add(New DataColumn("StaffCode", GetType(System.String)))
                ' Staff codes are compared lower-cased and on their own, without the year or other
                ' columns.
                Dim tableGr = table.AsEnumerable().GroupBy(Function(r) New With {Key .Key1 = r(1).ToString().ToLower()}).Where(Function(gr) gr.Count > 1).ToList().Select(Function(rows) rows)
                For Each tg In tableGr
                    For Each g In tg
                        dr = temp.NewRow
                        ' Only StaffCode is set; UserName does not exist yet.
                        dr(0) = g(1).ToString()
                        temp.Rows.Add(dr)
                    Next
                    TotalDuplicates += 1
                Next

                ' Added after the first pass, so rows already in temp get a null UserName. The
                ' second check is independent of the first.
                temp.Columns.Add(New DataColumn("UserName", GetType(System.String)))
                ' A second, separate grouping on position 2, lower-cased. A row can appear in both
                ' passes if its code and its user name are both repeated.
                Dim tableGr1 = table.AsEnumerable().GroupBy(Function(r) New With {Key .Key1 = r(2).ToString().ToLower()}).Where(Function(gr) gr.Count > 1).ToList().Select(Function(rows) rows)
                For Each tg In tableGr1
                    For Each g In tg
                        dr = temp.NewRow
                        ' Only UserName is filled, so these rows carry a null StaffCode.
                        dr(1) = g(2).ToString()
                        temp.Rows.Add(dr)
                    Next
                    TotalDuplicates += 1
                Next
                ' The result mixes two row shapes: a StaffCode with a null UserName, and a null
                ' StaffCode with a UserName. Distinct keeps one of each repeated value.
                temp = temp.DefaultView.ToTable(True, "StaffCode", "UserName")

            Case ImportFile.StudentUser
                temp.Columns.Add(New DataColumn("AcademicYearID", GetType(System.String)))
                temp.Columns.Add(New DataColumn("UserName", GetType(System.String)))
                ' The key is positions 1 and 3; position 2 is not compared, and position 3 is
                ' matched exactly, including case.
                Dim tableGr = table.AsEnumerable().GroupBy(Function(r) New With {Key .Key1 = r(1), Key .Key2 = r(3)}).Where(Function(gr) gr.Count > 1).ToList().Select(Function(rows) rows)
                For Each tg In tableGr
                    For Each g In tg
                        dr = temp.NewRow
                        dr(0) = g(1).ToString()
                        ' UserName comes from position 3, matching the second key field.
                        dr(1) = g(3).ToString()
                        temp.Rows.Add(dr)
                    Next
                    TotalDuplicates += 1
                Next
                temp = temp.DefaultView.ToTable(True, "AcademicYearID", "UserName")

            Case ImportFile.StaffTeachingGroup
                temp.Columns.Add(New DataColumn("AcademicYearID", GetType(System.String)))
                temp.Columns.Add(New DataColumn("StaffCode", GetType(System.String)))
                temp.Columns.Add(New DataColumn("TeachingGroupCode", GetType(System.String)))
                ' All three keys are matched exactly, so staff or group codes that differ only in
                ' case are not treated as duplicates.
                Dim tableGr = table.AsEnumerable().GroupBy(Function(r) New With {Key .Key1 = r(1), Key .Key2 = r(2), Key .Key3 = r(3)}).Where(Function(gr) gr.Count > 1).ToList().Select(Function(rows) rows)
                For Each tg In tableGr
                    For Each g In tg
                        dr = temp.NewRow
                        dr(0) = g(1).ToString()
                        dr(1) = g(2).ToString()
                        dr(2) = g(3).ToString()
                        temp.Rows.Add(dr)
                    Next
                    TotalDuplicates += 1
                Next
                temp = temp.DefaultView.ToTable(True, "AcademicYearID", "StaffCode", "TeachingGroupCode")

            Case ImportFile.DeltaStudentValue
                temp.Columns.Add(New DataColumn("AcademicYearID", GetType(System.String)))
                temp.Columns.Add(New DataColumn("StudentRef", GetType(System.String)))
                temp.Columns.Add(New DataColumn("DeltaCategoryName", GetType(System.String)))
                ' The year is matched exactly, while StudentRef and the category name are compared
                ' upper-cased.
                Dim tableGr = table.AsEnumerable().GroupBy(Function(r) New With {Key .Key1 = r(1), Key .Key2 = r(2).ToString().ToUpper(), Key .Key3 = r(3).ToString().ToUpper()}).Where(Function(gr) gr.Count > 1).ToList().Select(Function(rows) rows)
                For Each tg In tableGr
                    For Each g In tg
                        dr = temp.NewRow
                        dr(0) = g(1).ToString()
                        dr(1) = g(2).ToString()
                        dr(2) = g(3).ToString()
                        temp.Rows.Add(dr)
                    Next
                    TotalDuplicates += 1
                Next
                temp = temp.DefaultView.ToTable(True, "AcademicYearID", "StudentRef", "DeltaCategoryName")

            Case ImportFile.DeltaEnrolmentInfo
                temp.Columns.Add(New DataColumn("AcademicYearID", GetType(System.String)))
                temp.Columns.Add(New DataColumn("StudentRef", GetType(System.String)))
                temp.Columns.Add(New DataColumn("CourseCode", GetType(System.String)))
                temp.Columns.Add(New DataColumn("DeltaCategoryName", GetType(System.String)))
                ' All fields except the year are upper-cased, so a null and an empty value in
                ' those positions produce the same key.
                Dim tableGr = table.AsEnumerable().GroupBy(Function(r) New With {Key .Key1 = r(1), Key .Key2 = r(2).ToString().ToUpper(), Key .Key3 = r(3).ToString().ToUpper(), Key .Key4 = r(4).ToString().ToUpper()}).Where(Function(gr) gr.Count > 1).ToList().Select(Function(rows) rows)
                For Each tg In tableGr
                    For Each g In tg
                        dr = temp.NewRow
                        dr(0) = g(1).ToString()
                        dr(1) = g(2).ToString()
                        dr(2) = g(3).ToString()
                        dr(3) = g(4).ToString()
                        temp.Rows.Add(dr)
                    Next
                    TotalDuplicates += 1
                Next
                temp = temp.DefaultView.ToTable(True, "AcademicYearID", "StudentRef", "CourseCode", "DeltaCategoryName")

            Case ImportFile.DeltaStudentIntervention
                temp.Columns.Add(New DataColumn("AcademicYearID", GetType(System.String)))
                temp.Columns.Add(New DataColumn("StudentRef", GetType(System.String)))
                temp.Columns.Add(New DataColumn("CourseCode", GetType(System.String)))
                temp.Columns.Add(New DataColumn("InterventionDate", GetType(System.String)))
                temp.Columns.Add(New DataColumn("Information", GetType(System.String)))
                ' The fourth key, the intervention date, stays a raw object while the three text
                ' keys are upper-cased. Two rows match only if their date values are equal as
                ' objects.
                Dim tableGr = table.AsEnumerable().GroupBy(Function(r) New With {Key .Key1 = r(1), Key .Key2 = r(2).ToString().ToUpper(), Key .Key3 = r(3).ToString().ToUpper(), Key .Key4 = r(4), Key .Key5 = r(5).ToString().ToUpper()}).Where(Function(gr) gr.Count > 1).ToList().Select(Function(rows) rows)
                For Each tg In tableGr
                    For Each g In tg
                        dr = temp.NewRow
                        dr(0) = g(1).ToString()
                        dr(1) = g(2).ToString()
                        dr(2) = g(3).ToString()
                        ' The date is written with its default ToString form, which is the text
                        ' the distinct step compares.
                        dr(3) = g(4).ToString()
                        dr(4) = g(5).ToString()
                        temp.Rows.Add(dr)
                    Next
                    TotalDuplicates += 1
                Next
                temp = temp.DefaultView.ToTable(True, "AcademicYearID", "StudentRef", "CourseCode", "InterventionDate", "Information")

            Case ImportFile.DeltaStudentInfoFlag '30
                temp.Columns.Add(New DataColumn("AcademicYearID", GetType(System.String)))
                temp.Columns.Add(New DataColumn("StudentRef", GetType(System.String)))
                ' The year is matched exactly and StudentRef ignoring case.
                Dim tableGr = table.AsEnumerable().GroupBy(Function(r) New With {Key .Key1 = r(1), Key .Key2 = r(2).ToString().ToUpper()}).Where(Function(gr) gr.Count > 1).ToList().Select(Function(rows) rows)
                For Each tg In tableGr
                    For Each g In tg
                        dr = temp.NewRow
                        dr(0) = g(1).ToString()
                        dr(1) = g(2).ToString()
                        temp.Rows.Add(dr)
                    Next
                    TotalDuplicates += 1
                Next
                temp = temp.DefaultView.ToTable(True, "AcademicYearID", "StudentRef")

            Case ImportFile.ILPAttendanceByRegister '34
                temp.Columns.Add(New DataColumn("AcademicYearID", GetType(System.String)))
                temp.Columns.Add(New DataColumn("StudentRef", GetType(System.String)))
                temp.Columns.Add(New DataColumn("RegisterDescription", GetType(System.String)))
                ' StudentRef and RegisterDescription are compared upper-cased; the year is not.
                Dim tableGr = table.AsEnumerable().GroupBy(Function(r) New With {Key .Key1 = r(1), Key .Key2 = r(2).ToString().ToUpper(), Key .Key3 = r(3).ToString().ToUpper()}).Where(Function(gr) gr.Count > 1).ToList().Select(Function(rows) rows)
                For Each tg In tableGr
                    For Each g In tg
                        dr = temp.NewRow
                        dr(0) = g(1).ToString()
                        dr(1) = g(2).ToString()
                        dr(2) = g(3).ToString()
                        temp.Rows.Add(dr)
                    Next
                    TotalDuplicates += 1
                Next
                temp = temp.DefaultView.ToTable(True, "AcademicYearID", "StudentRef", "RegisterDescription")

            Case ImportFile.ILPAttendanceByCourse '35
                temp.Columns.Add(New DataColumn("AcademicYearID", GetType(System.String)))
                temp.Columns.Add(New DataColumn("StudentRef", GetType(System.String)))
                temp.Columns.Add(New DataColumn("CourseCode", GetType(System.String)))
                ' StudentRef and CourseCode are compared upper-cased; the year is matched exactly.
                Dim tableGr = table.AsEnumerable().GroupBy(Function(r) New With {Key .Key1 = r(1), Key .Key2 = r(2).ToString().ToUpper(), Key .Key3 = r(3).ToString().ToUpper()}).Where(Function(gr) gr.Count > 1).ToList().Select(Function(rows) rows)
                For Each tg In tableGr
                    For Each g In tg
                        dr = temp.NewRow
                        dr(0) = g(1).ToString()
                        dr(1) = g(2).ToString()
                        dr(2) = g(3).ToString()
                        temp.Rows.Add(dr)
                    Next
                    TotalDuplicates += 1
                Next
                temp = temp.DefaultView.ToTable(True, "AcademicYearID", "StudentRef", "CourseCode")

            Case ImportFile.StudentImage
                temp.Columns.Add(New DataColumn("AcademicYearID", GetType(System.String)))
                temp.Columns.Add(New DataColumn("StudentRef", GetType(System.String)))
                ' Same key rule as the info-flag case: exact year, case-insensitive StudentRef.
                Dim tableGr = table.AsEnumerable().GroupBy(Function(r) New With {Key .Key1 = r(1), Key .Key2 = r(2).ToString().ToUpper()}).Where(Function(gr) gr.Count > 1).ToList().Select(Function(rows) rows)
                For Each tg In tableGr
                    For Each g In tg
                        dr = temp.NewRow
                        dr(0) = g(1).ToString()
                        dr(1) = g(2).ToString()
                        temp.Rows.Add(dr)
                    Next
                    TotalDuplicates += 1
                Next
                ' As in other case-insensitive branches, refs that differ only in case stay as
                ' separate rows here.
                temp = temp.DefaultView.ToTable(True, "AcademicYearID", "StudentRef")


        End Select
        ' A table with columns but no rows means that no duplicates were found for a recognised
        ' import type.
        Return temp
    End Function
#End Region


End Module
