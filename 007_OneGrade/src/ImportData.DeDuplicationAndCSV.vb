' Removes repeated records from the form's loaded import table mdt, and reads comma-separated
' files into tables for import. DeDuplicateImportData shows a table of duplicated keys in the
' grid. If the user agrees, it deletes every later copy of each key from mdt, using a key layout
' chosen by ImportID. It then asks GetTableDuplicates for a fresh duplicate list from mdt and
' repeats until that list comes back empty, so mdt must already hold the imported rows when it is
' called. ReadCSVFile builds a string table from a file, naming its columns from ImportSpec and
' moving the progress bar as it reads; ImportID 5 and 7 get a skipped first record and an extra
' leading AcademicYearID column.
Partial Public Class ImportData
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns True only when the user pressed OK and the passes finished without an exception. It
    ''' returns False for an ImportID outside the handled set, an empty dupdt, a cancel or any
    ''' failure. dupdt must hold the key values of duplicated records in its leading columns, in the
    ''' order each case reads them. The same table object is shown in the grid and later cleared.
    ''' </summary>
    Public Function DeDuplicateImportData(dupdt As DataTable, ImportID As Integer) As Boolean

        ' False is the default result; only the end of a case's removal pass sets True.
        DeDuplicateImportData = False

        Try
            'This routine will detect duplicate records in the datasource
            'And offer to remove them, leaving the first copy of each record in place
            'Let's start with the admissions table (ImportID = 1)

            If ImportID = 1 Or ImportID = 2 Or ImportID = 3 Or ImportID = 4 Or ImportID = 6 Or ImportID = 14 Or ImportID = 15 Or ImportID = 16 Or ImportID = 17 Or ImportID = 19 Then
                ' With no duplicate rows there is no prompt and the result stays False, the same
                ' value a cancel gives.
                If dupdt.Rows.Count > 0 Then        ' duplicate Records were found by the GetTableDuplicates procedure
                    ' The grid is bound to the table object that is cleared after the first pass,
                    ' so the grid empties once de-duplication has run.
                    DataGridView1.DataSource = dupdt
                    DataGridView1.Visible = True
                    UpdateRowcount()
                    lblImportInformation.Visible = True
                    lblImportInformation.Text = "There are duplicated records in the datasource.  Please see below for details."
                    lblImportInformation.ForeColor = Color.DarkRed
                    ' Only OK proceeds; closing the box returns Cancel and takes the Else branch.
                    If MsgBox("The import found some duplicated records.  To remove the duplicated records (where a record has a duplicate, the first record will be kept) and continue, press OK, else press Cancel.", vbInformation + vbOKCancel) = MsgBoxResult.Ok Then

                        ' fileduplicates becomes True only when a fresh check of mdt finds no
                        ' duplicates. The loop has no pass limit: it ends only on an empty check
                        ' result or when an exception leaves the Try.
                        Dim fileduplicates As Boolean = False
                        While fileduplicates = False
                            lblImportInformation.Text = "De-duplicating.  This may take a few minutes."
                            lblImportInformation.ForeColor = Color.DarkGreen
                            ' The wait cursor is set on each pass and put back only after the loop
                            ' ends or in the Catch.
                            Cursor.Current = Cursors.WaitCursor
                            ' Each case reads dupdt's key values from index 0 and matches them
                            ' against mdt columns from index 1 onward, so mdt's column 0 is never
                            ' part of a key.
                            Select Case ImportID
                                ' Keys are dupdt columns 0 and 1, matched against mdt columns 1
                                ' and 2 as exact strings, so a difference in case or spacing makes
                                ' two rows distinct.
                                Case 1      'AdmissionsCommon
                                    ' duplicate data was found, select it to remove the duplicate data
                                    Dim stuid As String = ""
                                    Dim autid As String = ""
                                    Dim mdtRow As Integer = 0
                                    Dim firstoccurrance As Boolean = False
                                    Dim dupRow As Integer = 0
                                    For dupRow = 0 To dupdt.Rows.Count - 1 Step +1
                                        stuid = dupdt.Rows(dupRow).Item(0).ToString
                                        autid = dupdt.Rows(dupRow).Item(1).ToString
                                        ' The flag is reset for each duplicate key. The first
                                        ' matching row in mdt order survives and every later match
                                        ' is removed.
                                        firstoccurrance = False
                                        ' The For bound is fixed when the loop starts, but
                                        ' RemoveAt shrinks mdt. The check below compares the index
                                        ' with the current last row and leaves the loop there,
                                        ' which keeps the index inside the table. After a removal
                                        ' the index steps back one, so the row that slid into the
                                        ' freed slot is tested next. Example: keys A, A, B with
                                        ' duplicate key A. Row 0 sets the flag. Row 1 is removed
                                        ' and the index returns to 0. The loop then reaches row 1
                                        ' (B), now the last row, and exits.
                                        For mdtRow = 0 To mdt.Rows.Count - 1 Step +1
                                            If mdt.Rows.Item(mdtRow).Item(1).ToString = stuid And mdt.Rows.Item(mdtRow).Item(2).ToString = autid And firstoccurrance = False Then
                                                firstoccurrance = True
                                            ElseIf mdt.Rows.Item(mdtRow).Item(1).ToString = stuid And mdt.Rows.Item(mdtRow).Item(2).ToString = autid And firstoccurrance = True Then
                                                mdt.Rows.RemoveAt(mdtRow)
                                                mdtRow = mdtRow - 1
                                            End If
                                            ' This test runs after the row has been examined, so
                                            ' the last row is still checked before the exit. A
                                            ' one-row mdt exits after that row.
                                            If mdtRow = mdt.Rows.Count - 1 Then
                                                Exit For
                                            End If
                                        Next
                                    Next
                                    ' True is set after the pass however many rows were removed;
                                    ' if a later step throws, the Catch turns it back to False.
                                    DeDuplicateImportData = True

                                ' Six-part key: dupdt columns 0 to 4 match mdt columns 1 to 5, and
                                ' dupdt column 5 matches mdt column 7. mdt column 6 plays no part.
                                Case 2      'AchievementsCommon
                                    ' duplicate data was found, remove the duplicate data
                                    Dim StudentRef As String = ""
                                    Dim AYID As String = ""
                                    Dim SRID As String = ""
                                    Dim SDATE As String = ""
                                    Dim TpIn As String = ""
                                    Dim DDaw As String = ""
                                    Dim mdtRow As Integer = 0
                                    Dim firstOccur As Boolean = False
                                    Dim dupRow As Integer = 0
                                    For dupRow = 0 To dupdt.Rows.Count - 1 Step +1
                                        StudentRef = dupdt.Rows(dupRow).Item(0).ToString
                                        AYID = dupdt.Rows(dupRow).Item(1).ToString
                                        SRID = dupdt.Rows(dupRow).Item(2).ToString
                                        SDATE = dupdt.Rows(dupRow).Item(3).ToString
                                        TpIn = dupdt.Rows(dupRow).Item(4).ToString
                                        ' Removing the midnight time text lets a value that was
                                        ' turned into text with a time part match the same date
                                        ' held without one. The same stripping is applied to mdt
                                        ' column 7 below, so both sides are compared in one form.
                                        ' Times other than midnight are left in place and still
                                        ' compare unequal.
                                        DDaw = Replace(dupdt.Rows(dupRow).Item(5).ToString, " 00:00:00", "")
                                        firstOccur = False
                                        For mdtRow = 0 To mdt.Rows.Count - 1 Step +1
                                            If mdt.Rows.Item(mdtRow).Item(1).ToString = StudentRef And
                                mdt.Rows.Item(mdtRow).Item(2).ToString = AYID And
                                mdt.Rows.Item(mdtRow).Item(3).ToString = SRID And
                                mdt.Rows.Item(mdtRow).Item(4).ToString = SDATE And
                                mdt.Rows.Item(mdtRow).Item(5).ToString = TpIn And
                                Replace(mdt.Rows.Item(mdtRow).Item(7).ToString, " 00:00:00", "") = DDaw And
                                firstOccur = False Then
                                                firstOccur = True
                                            ElseIf mdt.Rows.Item(mdtRow).Item(1).ToString = StudentRef And
                                mdt.Rows.Item(mdtRow).Item(2).ToString = AYID And
                                mdt.Rows.Item(mdtRow).Item(3).ToString = SRID And
                                mdt.Rows.Item(mdtRow).Item(4).ToString = SDATE And
                                mdt.Rows.Item(mdtRow).Item(5).ToString = TpIn And
                                Replace(mdt.Rows.Item(mdtRow).Item(7).ToString, " 00:00:00", "") = DDaw And
                                firstOccur = True Then
                                                mdt.Rows.RemoveAt(mdtRow)
                                                mdtRow = mdtRow - 1
                                            End If
                                            If mdtRow = mdt.Rows.Count - 1 Then
                                                Exit For
                                            End If
                                        Next
                                    Next
                                    DeDuplicateImportData = True

                                ' The key is dupdt columns 0 to 2 matched against mdt columns 1 to
                                ' 3, with the third part upper-cased on both sides so differing
                                ' case counts as one value. Unlike the other cases, the survivor
                                ' is chosen by the award date in mdt column 6, and only ties fall
                                ' back to keeping the first row.
                                Case 3      'Applicant Qualifications & Scores
                                    ' duplicate data was found, keep the record with the latest award date and remove the rest

                                    Dim qAcademicYearID As String = ""
                                    Dim qStudentRef As String = ""
                                    Dim qLearningAimRef As String = ""
                                    Dim qRow As Integer = 0
                                    Dim qFirstFound As Boolean = False
                                    Dim latestDate As Date
                                    Dim dupRow As Integer = 0
                                    For dupRow = 0 To dupdt.Rows.Count - 1 Step +1
                                        qAcademicYearID = dupdt.Rows(dupRow).Item(0).ToString
                                        qStudentRef = dupdt.Rows(dupRow).Item(1).ToString
                                        qLearningAimRef = dupdt.Rows(dupRow).Item(2).ToString.ToUpper
                                        qFirstFound = False
                                        ' mdtCount is taken before any removal. The collection
                                        ' loop below removes nothing, so this fixed range stays
                                        ' valid there.
                                        Dim mdtCount As Integer = mdt.Rows.Count
                                        ' A new table for each key holds the award dates of the
                                        ' rows matching that key. Its DateAwarded column is typed
                                        ' DateTime, so the maximum below is found by date, not by
                                        ' text order.
                                        Dim dateTable As New DataTable
                                        dateTable.Columns.Add(New DataColumn("AcademicYearID", GetType(String)))
                                        dateTable.Columns.Add(New DataColumn("StudentRef", GetType(String)))
                                        dateTable.Columns.Add(New DataColumn("LearningAimRef", GetType(String)))
                                        dateTable.Columns.Add(New DataColumn("DateAwarded", GetType(DateTime)))

                                        'Collect the award dates of the matching records
                                        For qRow = 0 To mdtCount - 1 Step +1
                                            ' qFirstFound stays False for this whole loop, so that
                                            ' clause never excludes a row, and every matching row
                                            ' adds its date.
                                            If mdt.Rows.Item(qRow).Item(1).ToString = qAcademicYearID And
                                                mdt.Rows.Item(qRow).Item(2).ToString = qStudentRef And
                                                mdt.Rows.Item(qRow).Item(3).ToString.ToUpper = qLearningAimRef And
                                                qFirstFound = False Then
                                                Dim dateRow As DataRow = dateTable.NewRow
                                                dateRow(0) = qAcademicYearID
                                                dateRow(1) = qStudentRef
                                                dateRow(2) = qLearningAimRef.ToUpper
                                                ' A blank or whitespace-only award date is stored as
                                                ' the fixed early date in the literal, so it ranks
                                                ' below any real date. Other text is converted to
                                                ' DateTime by the column; text that is not a date
                                                ' throws and ends the routine through the Catch.
                                                dateRow(3) = IIf(Len(LTrim(mdt.Rows.Item(qRow).Item(6).ToString)) = 0, "01/01/1900 00:00:00", mdt.Rows.Item(qRow).Item(6).ToString)
                                                dateTable.Rows.Add(dateRow)
                                            End If
                                        Next

                                        'Find the latest award date
                                        Dim dateIndex As Integer = 0
                                        ' The first collected date seeds the maximum, and the scan
                                        ' replaces it only with a strictly later one. Example:
                                        ' dates D2, blank and D3, with D3 the latest, give
                                        ' latestDate = D3.
                                        If dateTable.Rows.Count > 0 Then
                                            latestDate = CDate(dateTable.Rows(0).Item(3))
                                            For dateIndex = 0 To dateTable.Rows.Count - 1 Step +1
                                                If dateTable.Rows(dateIndex).Item(3) > latestDate Then
                                                    latestDate = CDate(dateTable.Rows(dateIndex).Item(3))
                                                End If
                                            Next
                                        End If

                                        ' latestDate equals the literal only when every matching
                                        ' row had a blank date or carried that exact date. No date
                                        ' can then pick a survivor, so the plain keep-first rule
                                        ' applies.
                                        If latestDate = CDate("01/01/1900 00:00:00") Then
                                            'No award dates, keep the first record
                                            For qRow = 0 To mdtCount - 1 Step +1
                                                If mdt.Rows.Item(qRow).Item(1).ToString = qAcademicYearID And
                                                    mdt.Rows.Item(qRow).Item(2).ToString = qStudentRef And
                                                    mdt.Rows.Item(qRow).Item(3).ToString.ToUpper = qLearningAimRef And
                                                    qFirstFound = False Then
                                                    qFirstFound = True
                                                ElseIf mdt.Rows.Item(qRow).Item(1).ToString = qAcademicYearID And
                                                    mdt.Rows.Item(qRow).Item(2).ToString = qStudentRef And
                                                    mdt.Rows.Item(qRow).Item(3).ToString.ToUpper = qLearningAimRef And
                                                    qFirstFound = True Then
                                                    mdt.Rows.RemoveAt(qRow)
                                                    qRow = qRow - 1
                                                End If
                                                If qRow = mdt.Rows.Count - 1 Then
                                                    Exit For
                                                End If
                                            Next
                                        Else
                                            'Remove the records that were not awarded on the latest date
                                            For qRow = 0 To mdtCount - 1 Step +1
                                                ' OrElse stops before CDate when the text is not a
                                                ' date, so a blank or malformed value leads to
                                                ' removal instead of a conversion error.
                                                If mdt.Rows.Item(qRow).Item(1).ToString = qAcademicYearID And
                                                    mdt.Rows.Item(qRow).Item(2).ToString = qStudentRef And
                                                    mdt.Rows.Item(qRow).Item(3).ToString.ToUpper = qLearningAimRef And
                                                    (Not IsDate(mdt.Rows.Item(qRow).Item(6).ToString) OrElse CDate(mdt.Rows.Item(qRow).Item(6).ToString) <> latestDate) Then
                                                    mdt.Rows.RemoveAt(qRow)
                                                    qRow = qRow - 1
                                                End If
                                                If qRow = mdt.Rows.Count - 1 Then
                                                    Exit For
                                                End If
                                            Next

                                            'Then keep the first of the remaining records
                                            mdtCount = mdt.Rows.Count
                                            For qRow = 0 To mdtCount - 1 Step +1
                                                If mdt.Rows.Item(qRow).Item(1).ToString = qAcademicYearID And
                                                    mdt.Rows.Item(qRow).Item(2).ToString = qStudentRef And
                                                    mdt.Rows.Item(qRow).Item(3).ToString.ToUpper = qLearningAimRef And
                                                    qFirstFound = False Then
                                                    qFirstFound = True
                                                ElseIf mdt.Rows.Item(qRow).Item(1).ToString = qAcademicYearID And
                                                    mdt.Rows.Item(qRow).Item(2).ToString = qStudentRef And
                                                    mdt.Rows.Item(qRow).Item(3).ToString.ToUpper = qLearningAimRef And
                                                    qFirstFound = True Then
                                                    mdt.Rows.RemoveAt(qRow)
                                                    qRow = qRow - 1
                                                End If
                                                If qRow = mdt.Rows.Count - 1 Then
                                                    Exit For
                                                End If
                                            Next
                                        End If
                                    Next
                                    DeDuplicateImportData = True

                                ' Two-part key: dupdt columns 0 and 1 against mdt columns 1 and 2,
                                ' using the same keep-first pass as the first case.
                                Case 4      'Applicant experience & Employment
                                    ' duplicate data was found, remove the duplicate data

                                    Dim firstKey As String = ""
                                    Dim secondKey As String = ""
                                    Dim mdtRow As Integer = 0
                                    Dim firstFound As Boolean = False
                                    Dim dupRow As Integer = 0
                                    For dupRow = 0 To dupdt.Rows.Count - 1 Step +1
                                        firstKey = dupdt.Rows(dupRow).Item(0).ToString
                                        secondKey = dupdt.Rows(dupRow).Item(1).ToString
                                        firstFound = False
                                        For mdtRow = 0 To mdt.Rows.Count - 1 Step +1
                                            If mdt.Rows.Item(mdtRow).Item(1).ToString = firstKey And
                                                mdt.Rows.Item(mdtRow).Item(2).ToString = secondKey And
                                                firstFound = False Then
                                                firstFound = True
                                            ElseIf mdt.Rows.Item(mdtRow).Item(1).ToString = firstKey And
                                                mdt.Rows.Item(mdtRow).Item(2).ToString = secondKey And
                                                firstFound = True Then
                                                mdt.Rows.RemoveAt(mdtRow)
                                                mdtRow = mdtRow - 1
                                            End If
                                            If mdtRow = mdt.Rows.Count - 1 Then
                                                Exit For
                                            End If
                                        Next
                                    Next
                                    DeDuplicateImportData = True

                                ' Three-part key: dupdt columns 0 to 2 against mdt columns 1 to 3,
                                ' using the same keep-first pass.
                                Case 6      'Achievements (Awarded)
                                    ' duplicate data was found, remove the duplicate data

                                    Dim firstKey As String = ""
                                    Dim secondKey As String = ""
                                    Dim thirdKey As String = ""
                                    Dim mdtRow As Integer = 0
                                    Dim firstFound As Boolean = False
                                    Dim dupRow As Integer = 0
                                    For dupRow = 0 To dupdt.Rows.Count - 1 Step +1
                                        firstKey = dupdt.Rows(dupRow).Item(0).ToString
                                        secondKey = dupdt.Rows(dupRow).Item(1).ToString
                                        thirdKey = dupdt.Rows(dupRow).Item(2).ToString
                                        firstFound = False
                                        For mdtRow = 0 To mdt.Rows.Count - 1 Step +1
                                            If mdt.Rows.Item(mdtRow).Item(1).ToString = firstKey And
                        mdt.Rows.Item(mdtRow).Item(2).ToString = secondKey And
                        mdt.Rows.Item(mdtRow).Item(3).ToString = thirdKey And
                        firstFound = False Then
                                                firstFound = True
                                            ElseIf mdt.Rows.Item(mdtRow).Item(1).ToString = firstKey And
                        mdt.Rows.Item(mdtRow).Item(2).ToString = secondKey And
                        mdt.Rows.Item(mdtRow).Item(3).ToString = thirdKey And
                        firstFound = True Then
                                                mdt.Rows.RemoveAt(mdtRow)
                                                mdtRow = mdtRow - 1
                                            End If
                                            If mdtRow = mdt.Rows.Count - 1 Then
                                                Exit For
                                            End If
                                        Next
                                    Next

                                    DeDuplicateImportData = True

                                ' Same two-column key and keep-first pass as the first case: dupdt
                                ' columns 0 and 1 against mdt columns 1 and 2.
                                Case 14     'Student Qualification achievements (ReportQualachv)

                                    'So values are (STU | RAI)

                                    Dim firstKey As String = ""
                                    Dim secondKey As String = ""

                                    Dim mdtRow As Integer = 0
                                    Dim firstFound As Boolean = False

                                    Dim dupRow As Integer = 0

                                    For dupRow = 0 To dupdt.Rows.Count - 1
                                        firstKey = dupdt.Rows(dupRow).Item(0).ToString
                                        secondKey = dupdt.Rows(dupRow).Item(1).ToString
                                        firstFound = False
                                        For mdtRow = 0 To mdt.Rows.Count - 1   'Loop through the mdt version of the world
                                            If mdt.Rows.Item(mdtRow).Item(1).ToString = firstKey And mdt.Rows.Item(mdtRow).Item(2).ToString = secondKey And firstFound = False Then
                                                firstFound = True    'We found a duplicate, so set the flag to detect another one
                                            ElseIf mdt.Rows.Item(mdtRow).Item(1).ToString = firstKey And mdt.Rows.Item(mdtRow).Item(2).ToString = secondKey And firstFound = True Then
                                                'We found another duplicate, the first was skipped so REMOVE this one
                                                mdt.Rows.RemoveAt(mdtRow)
                                                mdtRow = mdtRow - 1
                                            End If
                                            If mdtRow = mdt.Rows.Count - 1 Then
                                                'We have reached the end of the data to check
                                                'so exit out of this dupRow loop and and proceed to the next firstKey
                                                Exit For
                                            End If
                                        Next
                                    Next
                                    DeDuplicateImportData = True
                                    '==================== End Student Qual detection

                                Case 15     'Student Modules (ReportStumoduleresult)

                                    'All values are (STU | MRN)
                                    'We remove the case and ensure key fields are filled (just in case)

                                    Dim firstKey As String = ""
                                    Dim secondKey As String = ""

                                    Dim mdtRow As Integer = 0
                                    Dim firstFound As Boolean = False

                                    ' This case runs two separate single-column passes rather than
                                    ' one pass on a combined key.
                                    Dim dupRow As Integer = 0

                                    'Step 1 - Deal with instance when STUMODULERESULT is entered more than ONCE for an AIM

                                    For dupRow = 0 To dupdt.Rows.Count - 1
                                        ' Step one uses dupdt column 0 as a key on its own,
                                        ' matched against mdt column 1 with both sides
                                        ' lower-cased. Every later row sharing that value is
                                        ' removed, whatever its other columns hold. Example: rows
                                        ' (S, M1) and (S, M2) reduce to (S, M1).
                                        firstKey = dupdt.Rows(dupRow).Item(0).ToString.ToLower
                                        firstFound = False
                                        Dim mdtCount = mdt.Rows.Count
                                        ' Empty keys are skipped, so rows with a blank value in
                                        ' this column are never merged with each other.
                                        If Len(firstKey) > 0 Then
                                            For mdtRow = 0 To mdtCount - 1   'Loop through the mdt version of the world
                                                If mdt.Rows.Item(mdtRow).Item(1).ToString.ToLower = firstKey And firstFound = False Then
                                                    'Found duplicate
                                                    firstFound = True
                                                ElseIf mdt.Rows.Item(mdtRow).Item(1).ToString.ToLower = firstKey And firstFound = True Then
                                                    'Found a sceond duplicate
                                                    mdt.Rows.RemoveAt(mdtRow)
                                                    mdtRow = mdtRow - 1
                                                End If

                                                If mdtRow = mdt.Rows.Count - 1 Then
                                                    Exit For
                                                End If

                                            Next
                                        End If
                                    Next

                                    'Step2 - Deal with situation where someone may be trying to load more than one
                                    'MinResult for a given MODULE_NAME.  We are only loading one!

                                    firstFound = False
                                    ' Step two repeats the pass with dupdt column 1 against mdt
                                    ' column 2, on the table already reduced by step one. A row
                                    ' can therefore be removed by either column, and each value of
                                    ' either column listed in dupdt is left on at most one row.
                                    For dupRow = 0 To dupdt.Rows.Count - 1
                                        secondKey = dupdt.Rows(dupRow).Item(1).ToString.ToLower
                                        firstFound = False
                                        Dim mdtCount = mdt.Rows.Count
                                        If Len(secondKey) > 0 Then
                                            For mdtRow = 0 To mdtCount - 1   'Loop through the mdt version of the world
                                                If mdt.Rows.Item(mdtRow).Item(2).ToString.ToLower = secondKey And firstFound = False Then
                                                    'Found duplicate
                                                    firstFound = True
                                                ElseIf mdt.Rows.Item(mdtRow).Item(2).ToString.ToLower = secondKey And firstFound = True Then
                                                    'Found a sceond duplicate
                                                    mdt.Rows.RemoveAt(mdtRow)
                                                    mdtRow = mdtRow - 1
                                                End If

                                                If mdtRow = mdt.Rows.Count - 1 Then
                                                    Exit For
                                                End If

                                            Next
                                        End If
                                    Next

                                    DeDuplicateImportData = True

                                ' Two-part key, matched against mdt columns 1 and 3, so rows that
                                ' differ only in mdt column 2 are still treated as copies.
                                Case 16      'StaffQualificationTable
                                    ' duplicate data was found, remove the duplicate data

                                    Dim firstKey As String = ""
                                    Dim secondKey As String = ""
                                    Dim mdtRow As Integer = 0
                                    Dim firstFound As Boolean = False
                                    Dim dupRow As Integer = 0
                                    For dupRow = 0 To dupdt.Rows.Count - 1 Step +1
                                        firstKey = dupdt.Rows(dupRow).Item(0).ToString
                                        secondKey = dupdt.Rows(dupRow).Item(1).ToString
                                        firstFound = False
                                        For mdtRow = 0 To mdt.Rows.Count - 1 Step +1
                                            If mdt.Rows.Item(mdtRow).Item(1).ToString = firstKey And
            mdt.Rows.Item(mdtRow).Item(3).ToString = secondKey And
            firstFound = False Then
                                                firstFound = True
                                            ElseIf mdt.Rows.Item(mdtRow).Item(1).ToString = firstKey And
            mdt.Rows.Item(mdtRow).Item(3).ToString = secondKey And
            firstFound = True Then
                                                mdt.Rows.RemoveAt(mdtRow)
                                                mdtRow = mdtRow - 1
                                            End If
                                            If mdtRow = mdt.Rows.Count - 1 Then
                                                Exit For
                                            End If
                                        Next
                                    Next
                                    DeDuplicateImportData = True

                            ' Three-part key: dupdt columns 0 to 2 against mdt columns 1 to 3,
                            ' using the same keep-first pass.
                            Case 17     'Staff Replacement
                                ' duplicate data was found, remove the duplicate data

                                Dim firstKey As String = ""
                                Dim secondKey As String = ""
                                Dim thirdKey As String = ""
                                Dim mdtRow As Integer = 0
                                Dim firstFound As Boolean = False
                                Dim dupRow As Integer = 0
                                For dupRow = 0 To dupdt.Rows.Count - 1 Step +1
                                    firstKey = dupdt.Rows(dupRow).Item(0).ToString
                                    secondKey = dupdt.Rows(dupRow).Item(1).ToString
                                    thirdKey = dupdt.Rows(dupRow).Item(2).ToString
                                    firstFound = False
                                    For mdtRow = 0 To mdt.Rows.Count - 1 Step +1
                                        If mdt.Rows.Item(mdtRow).Item(1).ToString = firstKey And
                    mdt.Rows.Item(mdtRow).Item(2).ToString = secondKey And
                    mdt.Rows.Item(mdtRow).Item(3).ToString = thirdKey And
                    firstFound = False Then
                                            firstFound = True
                                        ElseIf mdt.Rows.Item(mdtRow).Item(1).ToString = firstKey And
                    mdt.Rows.Item(mdtRow).Item(2).ToString = secondKey And
                    mdt.Rows.Item(mdtRow).Item(3).ToString = thirdKey And
                    firstFound = True Then
                                            mdt.Rows.RemoveAt(mdtRow)
                                            mdtRow = mdtRow - 1
                                        End If
                                        If mdtRow = mdt.Rows.Count - 1 Then
                                            Exit For
                                        End If
                                    Next
                                Next
                                DeDuplicateImportData = True

                            ' Three-part key: dupdt columns 0 to 2 against mdt columns 1 to 3,
                            ' using the same keep-first pass.
                            Case 19     'StudentCourse
                                ' duplicate data was found, remove the duplicate data

                                Dim firstKey As String = ""
                                Dim secondKey As String = ""
                                Dim thirdKey As String = ""
                                Dim mdtRow As Integer = 0
                                Dim firstFound As Boolean = False
                                Dim dupRow As Integer = 0
                                For dupRow = 0 To dupdt.Rows.Count - 1 Step +1
                                    firstKey = dupdt.Rows(dupRow).Item(0).ToString
                                    secondKey = dupdt.Rows(dupRow).Item(1).ToString
                                    thirdKey = dupdt.Rows(dupRow).Item(2).ToString
                                    firstFound = False

                                    For mdtRow = 0 To mdt.Rows.Count - 1 Step +1

                                        If mdt.Rows.Item(mdtRow).Item(1).ToString = firstKey And
                                mdt.Rows.Item(mdtRow).Item(2).ToString = secondKey And
                                mdt.Rows.Item(mdtRow).Item(3).ToString = thirdKey And
                                firstFound = False Then
                                            firstFound = True
                                        ElseIf mdt.Rows.Item(mdtRow).Item(1).ToString = firstKey And
                                mdt.Rows.Item(mdtRow).Item(2).ToString = secondKey And
                                mdt.Rows.Item(mdtRow).Item(3).ToString = thirdKey And
                                firstFound = True Then
                                            mdt.Rows.RemoveAt(mdtRow)
                                            mdtRow = mdtRow - 1
                                        End If
                                        If mdtRow = mdt.Rows.Count - 1 Then
                                            Exit For
                                        End If
                                    Next
                                Next
                                DeDuplicateImportData = True
                            End Select
                            ' Clearing empties the caller's table object, and the grid bound to
                            ' it, before dupdt is pointed at the new check result.
                            dupdt.Rows.Clear()
                            ' The fresh check runs on the reduced mdt. If duplicates are still
                            ' reported, the next pass uses the new list's keys.
                            dupdt = GetTableDuplicates(mdt, ImportID)
                            If dupdt.Rows.Count > 0 Then
                                fileduplicates = False
                            Else
                                fileduplicates = True
                            End If

                        End While
                        ' Reached only after a check that found no duplicates, so the result is
                        ' True at this point.
                        Cursor.Current = Cursors.Default
                    Else 'User Clicked Cancel
                        ' Cancel leaves mdt as it was.
                        DeDuplicateImportData = False
                    End If
                End If
            End If

        Catch ex As Exception
            ' Any exception ends the routine here. The wait cursor is reset, and the function
            ' returns False, even after a finished pass. Rows removed before the failure stay
            ' removed.
            Cursor.Current = Cursors.Default
            DeDuplicateImportData = False
        End Try
    End Function

    ''' <summary>
    ''' Reads a comma-separated file into a table of string columns. An ID column comes first, and
    ''' the rest are named from ImportSpec entries starting at index 1. A record that fails to parse
    ''' or to fit the table throws. If the file yields no records, the result is Nothing.
    ''' </summary>
    Private Function ReadCSVFile(strFilePathandName As String, AcademicYearIDcsv As String, ImportSpec As List(Of List(Of String))) As DataTable

        ' Progress starts at 20 and rises toward 40 through the update near the end of the loop.
        Dim intProgress As Integer = 0
        Dim intProgressCount As Integer = 20
        Dim TotalRowCount As Integer
        Dim uptocolumn As Integer
        Dim rowcounter As Integer

        'Work out row count
        Try
            ' ReadAllLines loads the whole file once just to count lines, blank ones included, for
            ' scaling progress. If that fails, 20000 is used instead so the division still has a
            ' divisor; the parser below opens the file again on its own.
            TotalRowCount = IO.File.ReadAllLines(strFilePathandName).Length
        Catch ex As Exception
            TotalRowCount = 20000
        End Try
        lblProgressBar.Text = "Reading File."


        Dim intColumns As Integer = ImportSpec.Count - 1


        ' rowcounter numbers every record that ReadFields returns, including a skipped first
        ' record.
        rowcounter = 1

        ' TextFieldParser keeps a quoted comma inside one field, skips blank lines and reports a
        ' record it cannot split by throwing.
        Dim MyReader As New Microsoft.VisualBasic.FileIO.TextFieldParser(strFilePathandName)
        MyReader.TextFieldType = FileIO.FieldType.Delimited
        MyReader.SetDelimiters(",")
        Dim dt As DataTable = Nothing
        While Not MyReader.EndOfData
            Try
                Dim currentRow As String() = MyReader.ReadFields
                ' A Nothing result adds no row and does not advance the counter.
                If currentRow IsNot Nothing Then
                    ' Initialization  
                    If dt Is Nothing Then
                        dt = New DataTable("TextFileTable")
                        'create the ID column first
                        Dim dcID As DataColumn = New DataColumn
                        dcID.DataType = System.Type.GetType("System.String")
                        dcID.ColumnName = "ID"
                        dcID.Caption = "ID"

                        dcID.ReadOnly = True
                        dcID.Unique = False
                        dt.Columns.Add(dcID)

                        ' GetUpperBound(0) is the last field index, so a record of N fields gives
                        ' N named columns after ID.
                        uptocolumn = currentRow.GetUpperBound(0)

                        ' ImportID is read from outside this function, not passed in, and it also
                        ' decides the header skip and the column removal below.
                        If ImportID = 7 Or ImportID = 5 Then
                            ' Example: a first record of 4 fields gives upper bound 3, raised to
                            ' 4, so columns are named from ImportSpec entries 1 to 5. The extra
                            ' column is needed because data fields are written from entry 2
                            ' onward.
                            uptocolumn = uptocolumn + 1 'this is to account as the FS table needs a lead column
                        End If

                        'Create Table headers based on field ObjectName for each row
                        For i = 0 To uptocolumn
                            Dim dc As DataColumn = New DataColumn
                            dc.DataType = System.Type.GetType("System.String")
                            ' ImportSpec needs an entry for every column made here. A missing
                            ' entry throws, and the outer Catch closes the reader and rethrows.
                            dc.ColumnName = ImportSpec(i + 1)(0)
                            dc.Caption = ImportSpec(i + 1)(0)
                            ' A field longer than 5000 characters throws when assigned, and the
                            ' Catch below passes that on to the caller.
                            dc.MaxLength = 5000
                            dc.ReadOnly = False
                            dc.Unique = False
                            dt.Columns.Add(dc)
                        Next
                    End If
                    Dim dr As DataRow = dt.NewRow
                    ' IDs count every record read, starting at 1. For ImportID 5 and 7 the header
                    ' record uses 1, so data rows start at 2.
                    dr("ID") = rowcounter
                    If ImportID = 7 Or ImportID = 5 Then
                        ' A column named AcademicYearID must exist among those made from
                        ' ImportSpec. The first record also receives the value but is not added.
                        dr("AcademicYearID") = AcademicYearIDcsv
                    End If
                    'This needs to add the data in the same order as the datatable column headings are specified

                    uptocolumn = currentRow.GetUpperBound(0)
                    For i = 0 To uptocolumn

                        ' The +2 offset puts each field one column past the one that holds
                        ' AcademicYearID. Example: field 0 goes to the column named by
                        ' ImportSpec(2).
                        If ImportID = 7 Or ImportID = 5 Then
                            'this is to account as the FS table needs a lead column
                            dr(ImportSpec(i + 2)(0)) = CStr(currentRow(i)).ToString
                        Else
                            ' Field i lands in the column named by ImportSpec(i + 1), the same
                            ' order in which the columns were made.
                            dr(ImportSpec(i + 1)(0)) = CStr(currentRow(i)).ToString
                        End If

                    Next

                    'Now add the row data
                    If Not ((ImportID = 7 Or ImportID = 5) And rowcounter = 1) Then
                        'Don't add the first row as it will be full of ObjectName
                        dt.Rows.Add(dr)
                    End If

                    ' The counter advances for every record, the skipped first record included, so
                    ' an ID follows the record's position among non-blank records.
                    rowcounter = rowcounter + 1

                    Try
                        ' The bar advances by about 20 units over the whole file. Example: a
                        ' 1000-line file at record 500 gives 20 + (20 / 1000) * 500 = 30. A value
                        ' the bar rejects, or a failed conversion, is dropped by the empty Catch,
                        ' so progress never stops the read.
                        intProgress = CInt(20 + ((intProgressCount / TotalRowCount) * rowcounter))
                        ProgressBar1.Value = intProgress
                    Catch ex As Exception

                    End Try

                End If

            Catch ex As Exception
                ' The reader is closed before the same exception is rethrown. Throw with no
                ' argument keeps the original stack. This covers parse errors, unknown column
                ' names, missing ImportSpec entries and fields over the length limit.
                MyReader.Dispose()
                Throw
            End Try

        End While
        ' Normal end of data; the reader is closed here before the result is adjusted.
        MyReader.Dispose()
        ' Columns.Remove by name throws when the column is missing, so ImportID 5 needs both
        ' FORVUSID and Laestab among the columns made from ImportSpec. This runs outside the Try,
        ' after the reader is closed.
        If ImportID = 5 AndAlso dt IsNot Nothing Then
            dt.Columns.Remove("FORVUSID")
            dt.Columns.Remove("Laestab")
        End If
        ' The result is Nothing when the file had no records. For ImportID 5 or 7, a file with
        ' only its first record gives a table with columns and no rows.
        Return dt

    End Function

End Class
