' Removes repeated rows from the shared import table _importTable in place, keeping the first row
' of each duplicate key, for the import kinds picked by ImportID. The caller passes dupdt, where
' each row holds one duplicate key with its parts in columns 0, 1, 2 and so on. Each Select branch
' compares those parts with fixed columns of _importTable, usually shifted up by one, since column
' 0 of _importTable is never compared. After each pass GetTableDuplicates is run on the trimmed
' table, and the passes repeat until it returns no rows. The Results branch first keeps only rows
' carrying the latest award date and then removes any remaining repeats.
Imports System.IO
Imports System.Data
Imports System.Data.SqlClient

Partial Public Module JobExecution

    ''' <summary>
    ''' Delete duplicate rows from data file
    ''' </summary>
    Public Function DeDuplicateImportData(dupdt As DataTable, ImportID As Integer) As Boolean
        ' CompleteDeDupe becomes True when any branch finishes a pass. It stays False for an
        ' unlisted ID or an empty dupdt, and any exception sets it back to False.
        Dim CompleteDeDupe As Boolean = False
        ' Any exception ends the work at once, and the function returns False, even after a
        ' finished pass. _importTable keeps whatever removals were already made.
        Try
            ' Each of these 17 IDs has its own branch below with its own key columns, and only
            ' they reach the While loop. Any other ID goes straight to the Return.
            If ImportID = 1 Or ImportID = 2 Or ImportID = 3 Or ImportID = 4 Or ImportID = 6 Or ImportID = 14 Or ImportID = 15 _
                Or ImportID = 16 Or ImportID = 17 Or ImportID = 19 Or ImportID = 27 Or ImportID = 28 Or ImportID = 29 Or ImportID = 30 _
                Or ImportID = 34 Or ImportID = 35 Or ImportID = 36 Then

                ' A Nothing dupdt throws here and the call returns False. An empty dupdt skips the
                ' loop, so GetTableDuplicates is never called and any repeats it did not list stay
                ' in _importTable.
                If dupdt.Rows.Count > 0 Then
                    ' allResolved is set only at the bottom of each pass, from the row count of
                    ' the fresh GetTableDuplicates result, so one pass always runs before the
                    ' first check.
                    Dim allResolved As Boolean = False
                    ' k is shared by every branch. Each For over dupdt sets it again from 0, so
                    ' its value after a pass carries no meaning.
                    Dim k As Integer = 0
                    While allResolved = False
                        ' Visual Basic Select Case runs one branch only and never falls through to
                        ' the next Case.
                        Select Case ImportID
                            Case 1   'Course
                                Dim dupcode As String = ""
                                Dim duptitle As String = ""
                                Dim j As Integer = 0
                                Dim addedDup As Boolean = False
                                ' Course key: dupdt columns 0 and 1 (code, title) against
                                ' _importTable columns 1 and 2, matched exactly and
                                ' case-sensitively. Rows (A1, Maths), (A1, Maths), (A1, Maths)
                                ' keep the first and lose the other two.
                                For k = 0 To dupdt.Rows.Count - 1
                                    ' ToString turns a DBNull cell into an empty string, so empty
                                    ' cells on both sides compare equal rather than throwing.
                                    dupcode = dupdt.Rows(k).Item(0).ToString()
                                    duptitle = dupdt.Rows(k).Item(1).ToString()
                                    ' addedDup is reset for each key, so the first row matching
                                    ' this key is the keeper, wherever it sits in the table.
                                    addedDup = False
                                    ' The For bound is worked out once, from the row count before
                                    ' the scan. Rows removed inside the loop shorten the table but
                                    ' not the bound, hence the j - 1 step and the exit test below.
                                    For j = 0 To _importTable.Rows.Count - 1
                                        ' The first matching row only sets addedDup and is never
                                        ' removed. Every later match fails this test because
                                        ' addedDup is now True, and it drops into the Else branch.
                                        If _importTable.Rows(j).Item(1).ToString() = dupcode And _importTable.Rows(j).Item(2).ToString() = duptitle And addedDup = False Then
                                            addedDup = True
                                        Else
                                            If _importTable.Rows(j).Item(1).ToString() = dupcode And _importTable.Rows(j).Item(2).ToString() = duptitle And addedDup = True Then
                                                ' RemoveAt shifts every later row up one place, so
                                                ' the row that was at j + 1 is now at j.
                                                _importTable.Rows.RemoveAt(j)
                                                ' Stepping back one means the Next brings j back to
                                                ' the same index, so the row that just moved up is
                                                ' checked. For example, with 5 rows and a removal at
                                                ' j = 2, j becomes 1, then 2 again, now holding the
                                                ' old row 3.
                                                j = j - 1
                                            End If
                                            ' The loop bound stays at the starting count, so this
                                            ' test ends the scan once j reaches the current last
                                            ' row. With 5 rows the bound is 4; removing row 4 at j
                                            ' = 4 gives j = 3 and a count of 4, so 3 = 3 exits.
                                            ' The test runs only on the Else side.
                                            If j = _importTable.Rows.Count - 1 Then
                                                Exit For
                                            End If
                                        End If
                                    Next
                                Next
                                ' This is set once every key in dupdt has been handled. The While
                                ' still repeats the pass if GetTableDuplicates finds more.
                                CompleteDeDupe = True
                            ' Qualification key has six parts. dupdt columns 0 to 4 match
                            ' _importTable columns 1 to 5, and dupdt column 5 matches _importTable
                            ' column 7. Column 6 of _importTable is not part of the key, so rows
                            ' differing only there count as repeats.
                            Case 2   'Qualification
                                Dim dquinid As String = ""
                                Dim dcrid As String = ""
                                Dim dlearnref As String = ""
                                Dim dqualtype As String = ""
                                Dim dlicensenum As String = ""
                                Dim dgraded As String = ""
                                Dim j As Integer = 0
                                Dim addedDup As Boolean = False
                                For k = 0 To dupdt.Rows.Count - 1
                                    dquinid = dupdt.Rows(k).Item(0).ToString()
                                    dcrid = dupdt.Rows(k).Item(1).ToString()
                                    dlearnref = dupdt.Rows(k).Item(2).ToString()
                                    dqualtype = dupdt.Rows(k).Item(3).ToString()
                                    dlicensenum = dupdt.Rows(k).Item(4).ToString()
                                    ' Only the exact text " 00:00:00" is stripped, so "01/09/2020
                                    ' 00:00:00" and "01/09/2020" compare equal. A date with any
                                    ' other time keeps its time and must match it exactly.
                                    dgraded = Replace(dupdt.Rows(k).Item(5).ToString(), " 00:00:00", "")
                                    addedDup = False
                                    For j = 0 To _importTable.Rows.Count - 1
                                        ' All six parts must match, and each is compared
                                        ' case-sensitively as text. The date side of _importTable
                                        ' gets the same suffix strip as dupdt, so both spellings
                                        ' line up.
                                        If _importTable.Rows(j).Item(1).ToString() = dquinid And _importTable.Rows(j).Item(2).ToString() = dcrid And _importTable.Rows(j).Item(3).ToString() = dlearnref And _importTable.Rows(j).Item(4).ToString() = dqualtype And _importTable.Rows(j).Item(5).ToString() = dlicensenum And Replace(_importTable.Rows(j).Item(7).ToString(), " 00:00:00", "") = dgraded And addedDup = False Then
                                            addedDup = True
                                        Else
                                            If _importTable.Rows(j).Item(1).ToString() = dquinid And _importTable.Rows(j).Item(2).ToString() = dcrid And _importTable.Rows(j).Item(3).ToString() = dlearnref And _importTable.Rows(j).Item(4).ToString() = dqualtype And _importTable.Rows(j).Item(5).ToString() = dlicensenum And Replace(_importTable.Rows(j).Item(7).ToString(), " 00:00:00", "") = dgraded And addedDup = True Then
                                                _importTable.Rows.RemoveAt(j)
                                                j = j - 1
                                            End If
                                            If j = _importTable.Rows.Count - 1 Then
                                                Exit For
                                            End If
                                        End If
                                    Next
                                Next
                                CompleteDeDupe = True
                            ' Results key has three parts: dupdt columns 0, 1 and 2 against
                            ' _importTable columns 1, 2 and 3. Among rows sharing a key, the one
                            ' with the latest award date (column 6) survives, not simply the
                            ' first.
                            Case 3   'Results
                                Dim derquincode As String = ""
                                Dim derstudentincode As String = ""
                                Dim derlearnrefcode As String = ""
                                Dim j As Integer = 0
                                Dim addedDup As Boolean = False
                                For k = 0 To dupdt.Rows.Count - 1
                                    derquincode = dupdt.Rows(k).Item(0).ToString()
                                    derstudentincode = dupdt.Rows(k).Item(1).ToString()
                                    ' The learning aim ref is upper-cased here and on the
                                    ' _importTable side at each test, so "abc1" and "ABC1" are one
                                    ' key. The other two parts stay case-sensitive.
                                    derlearnrefcode = dupdt.Rows(k).Item(2).ToString().ToUpper
                                    addedDup = False
                                    ' dtcount is the row count before any removal for this key. It
                                    ' bounds the gathering loop and the keep-first pass, and is
                                    ' read again only in the date branch.
                                    Dim dtcount As Integer = _importTable.Rows.Count
                                    ' rdt is a fresh scratch table for each key, holding one row
                                    ' per matching _importTable row. Only its DateAwarded column
                                    ' is read again, to find the greatest date, and it is never
                                    ' written back.
                                    Dim rdt As New DataTable()
                                    Dim rdr As DataRow
                                    rdt.Columns.Add(New DataColumn("AcademicYearID", GetType(String)))
                                    rdt.Columns.Add(New DataColumn("StudentRef", GetType(String)))
                                    rdt.Columns.Add(New DataColumn("LearningAimRef", GetType(String)))
                                    rdt.Columns.Add(New DataColumn("DateAwarded", GetType(DateTime)))
                                    ' If no row matches the key, latestdt keeps the default Date
                                    ' value. That value differs from the placeholder, but the Else
                                    ' branch then finds no matching row, so nothing is removed.
                                    Dim latestdt As Date
                                    ' addedDup is still False for the whole of this loop, so the
                                    ' test simply picks every row matching the key. Nothing is
                                    ' removed here.
                                    For j = 0 To dtcount - 1
                                        If _importTable.Rows(j).Item(1).ToString() = derquincode And _importTable.Rows(j).Item(2).ToString() = derstudentincode And _importTable.Rows(j).Item(3).ToString().ToUpper() = derlearnrefcode And addedDup = False Then
                                            rdr = rdt.NewRow
                                            rdr.Item(0) = derquincode
                                            rdr.Item(1) = derstudentincode
                                            rdr.Item(2) = derlearnrefcode.ToUpper
                                            ' A blank or all-space date becomes the 1900
                                            ' placeholder, so blank rows rank below any later real
                                            ' date. Storing the text in the DateTime column
                                            ' converts it, and text that can't convert throws,
                                            ' ending the call with False.
                                            rdr.Item(3) = IIf(Len(LTrim(_importTable.Rows(j).Item(6).ToString())) = 0, "01/01/1900 00:00:00", _importTable.Rows(j).Item(6).ToString())
                                            rdt.Rows.Add(rdr)
                                        End If
                                    Next
                                    Dim rr As Integer
                                    rr = 0
                                    ' With at least one match, latestdt is set from rdt. With
                                    ' none, it keeps its default, as noted above.
                                    If rdt.Rows.Count > 0 Then
                                        ' The scan is seeded with the first matching row's date,
                                        ' so a single match gives that row's own date.
                                        latestdt = rdt.Rows(0).Item(3)
                                        For rr = 0 To rdt.Rows.Count - 1
                                            ' latestdt ends up holding the greatest DateAwarded
                                            ' among the matching rows. For example, rows dated
                                            ' blank, 01/09/2020 and 15/07/2021 give 15/07/2021.
                                            If rdt.Rows(rr).Item(3) > latestdt Then
                                                latestdt = rdt.Rows(rr).Item(3)
                                            End If
                                        Next
                                    End If
                                    ' The string is converted to a Date for this comparison. It is
                                    ' True when no matching row has a date later than the
                                    ' placeholder, as when all are blank; there is then no date to
                                    ' prefer, so the plain keep-first pass runs.
                                    If latestdt = "01/01/1900 00:00:00" Then
                                        ' No row has been removed since dtcount was read, so here
                                        ' it still equals the current row count.
                                        For j = 0 To dtcount - 1
                                            If _importTable.Rows(j).Item(1).ToString() = derquincode And _importTable.Rows(j).Item(2).ToString() = derstudentincode And _importTable.Rows(j).Item(3).ToString().ToUpper() = derlearnrefcode And addedDup = False Then
                                                addedDup = True
                                            Else
                                                If _importTable.Rows(j).Item(1).ToString() = derquincode And _importTable.Rows(j).Item(2).ToString() = derstudentincode And _importTable.Rows(j).Item(3).ToString().ToUpper() = derlearnrefcode And addedDup = True Then
                                                    _importTable.Rows.RemoveAt(j)
                                                    j = j - 1
                                                End If
                                                If j = _importTable.Rows.Count - 1 Then
                                                    Exit For
                                                End If
                                            End If
                                        Next
                                    Else
                                        ' The date branch runs in two passes. The first removes
                                        ' matching rows not on latestdt, and the second keeps the
                                        ' first survivor and removes any other that shares the
                                        ' same latest date.
                                        For j = 0 To dtcount - 1
                                            If _importTable.Rows(j).Item(1).ToString() = derquincode And _importTable.Rows(j).Item(2).ToString() = derstudentincode And _importTable.Rows(j).Item(3).ToString().ToUpper() = derlearnrefcode Then
                                                ' The match is on the date value, read from column 6
                                                ' under the current culture, so any spelling of the
                                                ' chosen date is kept. A blank date counts as a
                                                ' different date and the row is removed. With
                                                ' 15/07/2021 chosen, rows
                                                ' dated blank or 01/09/2020 are removed.
                                                If Len(LTrim(_importTable.Rows(j).Item(6).ToString())) = 0 OrElse CDate(_importTable.Rows(j).Item(6).ToString()) <> latestdt Then
                                                    ' Unlike the keep-first passes, this removal does
                                                    ' not spare the first match, so a row earlier in the
                                                    ' table with an older date is dropped.
                                                    _importTable.Rows.RemoveAt(j)
                                                    j = j - 1
                                                End If
                                            End If
                                            ' Here the exit test runs on every row, not only on
                                            ' the Else side, and with the same fixed-bound
                                            ' reasoning as in the Course branch.
                                            If j = _importTable.Rows.Count - 1 Then
                                                Exit For
                                            End If
                                        Next
                                        ' The count is read again because the previous pass
                                        ' removed rows. For example, 4 matching rows with two on
                                        ' the latest date leave 2 after the first pass; this pass
                                        ' keeps the first of them and removes the other.
                                        dtcount = _importTable.Rows.Count
                                        For j = 0 To dtcount - 1
                                            ' addedDup is still False from the reset for this key,
                                            ' since the gathering loop and the date pass never set
                                            ' it, so the first survivor becomes the keeper.
                                            If _importTable.Rows(j).Item(1).ToString() = derquincode And _importTable.Rows(j).Item(2).ToString() = derstudentincode And _importTable.Rows(j).Item(3).ToString().ToUpper() = derlearnrefcode And addedDup = False Then
                                                addedDup = True
                                            Else
                                                If _importTable.Rows(j).Item(1).ToString() = derquincode And _importTable.Rows(j).Item(2).ToString() = derstudentincode And _importTable.Rows(j).Item(3).ToString().ToUpper() = derlearnrefcode And addedDup = True Then
                                                    _importTable.Rows.RemoveAt(j)
                                                    j = j - 1
                                                End If
                                                If j = _importTable.Rows.Count - 1 Then
                                                    Exit For
                                                End If
                                            End If
                                        Next
                                    End If
                                Next
                                CompleteDeDupe = True
                            ' Delivery key: dupdt columns 0 and 1 against _importTable columns 1
                            ' and 2, matched exactly and case-sensitively, keeping the first row
                            ' of each key.
                            Case 4   'Delivery --
                                Dim dlquincode As String = ""
                                Dim dlstudentincode As String = ""
                                Dim j As Integer = 0
                                Dim addedDup As Boolean = False
                                For k = 0 To dupdt.Rows.Count - 1
                                    dlquincode = dupdt.Rows(k).Item(0).ToString()
                                    dlstudentincode = dupdt.Rows(k).Item(1).ToString()
                                    addedDup = False
                                    For j = 0 To _importTable.Rows.Count - 1
                                        If _importTable.Rows(j).Item(1).ToString() = dlquincode And _importTable.Rows(j).Item(2).ToString() = dlstudentincode And addedDup = False Then
                                            addedDup = True
                                        Else
                                            If _importTable.Rows(j).Item(1).ToString() = dlquincode And _importTable.Rows(j).Item(2).ToString() = dlstudentincode And addedDup = True Then
                                                _importTable.Rows.RemoveAt(j)
                                                j = j - 1
                                            End If
                                            If j = _importTable.Rows.Count - 1 Then
                                                Exit For
                                            End If
                                        End If
                                    Next
                                Next
                                CompleteDeDupe = True
                            Case 5
                            ' Learner support key: dupdt columns 0, 1 and 2 against _importTable
                            ' columns 1, 2 and 3, all three matched exactly as text.
                            Case 6
                                'Learner Support
                                Dim lsAcYr As String = ""
                                Dim lsStuRef As String = ""
                                Dim lsType As String = ""

                                Dim j As Integer = 0
                                Dim addedDup As Boolean = False
                                For k = 0 To dupdt.Rows.Count - 1
                                    lsAcYr = dupdt.Rows(k).Item(0).ToString()
                                    lsStuRef = dupdt.Rows(k).Item(1).ToString()
                                    lsType = dupdt.Rows(k).Item(2).ToString()

                                    addedDup = False
                                    For j = 0 To _importTable.Rows.Count - 1
                                        If _importTable.Rows(j).Item(1).ToString() = lsAcYr And _importTable.Rows(j).Item(2).ToString() = lsStuRef And _importTable.Rows(j).Item(3).ToString() = lsType And addedDup = False Then
                                            addedDup = True
                                        Else
                                            If _importTable.Rows(j).Item(1).ToString() = lsAcYr And _importTable.Rows(j).Item(2).ToString() = lsStuRef And _importTable.Rows(j).Item(3).ToString() = lsType And addedDup = True Then
                                                _importTable.Rows.RemoveAt(j)
                                                j = j - 1
                                            End If
                                            If j = _importTable.Rows.Count - 1 Then
                                                Exit For
                                            End If
                                        End If
                                    Next
                                Next
                                CompleteDeDupe = True
                            Case 7
                            Case 8
                            Case 9
                            Case 10
                            Case 11
                            Case 12
                            Case 13
                            ' Destination key: dupdt columns 0 and 1 against _importTable columns
                            ' 1 and 2. Rows sharing both values are repeats whatever their other
                            ' columns hold.
                            Case 14
                                'Destination
                                Dim destAcYr As String = ""
                                Dim destStuRef As String = ""

                                Dim j As Integer = 0
                                Dim addedDup As Boolean = False
                                For k = 0 To dupdt.Rows.Count - 1
                                    destAcYr = dupdt.Rows(k).Item(0).ToString()
                                    destStuRef = dupdt.Rows(k).Item(1).ToString()


                                    addedDup = False
                                    For j = 0 To _importTable.Rows.Count - 1
                                        If _importTable.Rows(j).Item(1).ToString() = destAcYr And _importTable.Rows(j).Item(2).ToString() = destStuRef And addedDup = False Then
                                            addedDup = True
                                        Else
                                            If _importTable.Rows(j).Item(1).ToString() = destAcYr And _importTable.Rows(j).Item(2).ToString() = destStuRef And addedDup = True Then
                                                _importTable.Rows.RemoveAt(j)
                                                j = j - 1
                                            End If
                                            If j = _importTable.Rows.Count - 1 Then
                                                Exit For
                                            End If
                                        End If
                                    Next
                                Next
                                CompleteDeDupe = True
                            ' Two independent single-column passes. The first matches dupdt column
                            ' 0 against _importTable column 1, and the second matches dupdt column
                            ' 1 against _importTable column 2, both ignoring case through ToLower.
                            ' A row repeating either value after an earlier row is removed.
                            Case 15
                                'AddLearner
                                Dim j As Integer = 0
                                Dim addedDup As Boolean = False
                                Dim dtcount As Integer
                                Dim lnrcode As String = ""
                                Dim locapp As String = ""
                                For k = 0 To dupdt.Rows.Count - 1
                                    lnrcode = dupdt.Rows(k).Item(0).ToString().ToLower
                                    addedDup = False
                                    dtcount = _importTable.Rows.Count
                                    ' Blank keys are skipped, so this pass never removes rows with
                                    ' an empty column 1, however many there are.
                                    If Len(lnrcode) > 0 Then
                                        ' dtcount was read just before this key's scan, so the
                                        ' bound reflects removals made for earlier keys.
                                        For j = 0 To dtcount - 1
                                            If _importTable.Rows(j).Item(1).ToString().ToLower = lnrcode And addedDup = False Then
                                                addedDup = True
                                            Else
                                                If _importTable.Rows(j).Item(1).ToString().ToLower = lnrcode And addedDup = True Then
                                                    _importTable.Rows.RemoveAt(j)
                                                    j = j - 1
                                                End If
                                                If j = _importTable.Rows.Count - 1 Then
                                                    Exit For
                                                End If
                                            End If
                                        Next
                                    End If
                                Next
                                addedDup = False
                                ' The second pass starts only after the first has handled every
                                ' key, so it works on the table already trimmed by column 1. A row
                                ' kept there can still be removed here if its column 2 value
                                ' repeats.
                                For k = 0 To dupdt.Rows.Count - 1
                                    locapp = dupdt.Rows(k).Item(1).ToString().ToLower
                                    addedDup = False
                                    dtcount = _importTable.Rows.Count
                                    ' As in the first pass, a blank value is never treated as a
                                    ' key, so rows with an empty column 2 survive this pass.
                                    If Len(locapp) > 0 Then
                                        For j = 0 To dtcount - 1
                                            If _importTable.Rows(j).Item(2).ToString().ToLower = locapp And addedDup = False Then
                                                addedDup = True
                                            Else
                                                If _importTable.Rows(j).Item(2).ToString().ToLower = locapp And addedDup = True Then
                                                    _importTable.Rows.RemoveAt(j)
                                                    j = j - 1
                                                End If
                                                If j = _importTable.Rows.Count - 1 Then
                                                    Exit For
                                                End If
                                            End If
                                        Next
                                    End If
                                Next

                                CompleteDeDupe = True
                            ' Alternate key: dupdt columns 0 and 1 against _importTable columns 1
                            ' and 3. Column 2 is skipped, so rows differing only there count as
                            ' repeats and only the first is kept.
                            Case 16
                                'Learner's alternate key
                                Dim j As Integer = 0
                                Dim addedDup As Boolean = False
                                Dim laAlternateKey As String = ""
                                Dim laLearnerKey As String = ""
                                For k = 0 To dupdt.Rows.Count - 1
                                    laAlternateKey = dupdt.Rows(k).Item(0).ToString
                                    laLearnerKey = dupdt.Rows(k).Item(1).ToString
                                    addedDup = False
                                    For j = 0 To _importTable.Rows.Count - 1
                                        If _importTable.Rows(j).Item(1).ToString() = laAlternateKey And _importTable.Rows(j).Item(3).ToString() = laLearnerKey And addedDup = False Then
                                            addedDup = True
                                        Else
                                            If _importTable.Rows(j).Item(1).ToString() = laAlternateKey And _importTable.Rows(j).Item(3).ToString() = laLearnerKey And addedDup = True Then
                                                _importTable.Rows.RemoveAt(j)
                                                j = j - 1
                                            End If
                                            If j = _importTable.Rows.Count - 1 Then
                                                Exit For
                                            End If
                                        End If
                                    Next
                                Next
                                CompleteDeDupe = True
                            ' Destination and progression key: dupdt columns 0, 1 and 2 against
                            ' _importTable columns 1, 2 and 3, all compared exactly and
                            ' case-sensitively.
                            Case 17
                                'Learner's destination and progression
                                Dim j As Integer = 0
                                Dim addedDup As Boolean = False
                                Dim laAcademicYear As String = ""
                                Dim laLearnerKey As String = ""
                                Dim laDestinationCode As String = ""
                                For k = 0 To dupdt.Rows.Count - 1
                                    laAcademicYear = dupdt.Rows(k).Item(0).ToString
                                    laLearnerKey = dupdt.Rows(k).Item(1).ToString
                                    laDestinationCode = dupdt.Rows(k).Item(2).ToString
                                    addedDup = False
                                    For j = 0 To _importTable.Rows.Count - 1
                                        If _importTable.Rows(j).Item(1).ToString() = laAcademicYear And _importTable.Rows(j).Item(2).ToString() = laLearnerKey And _importTable.Rows(j).Item(3).ToString() = laDestinationCode And addedDup = False Then
                                            addedDup = True
                                        Else
                                            If _importTable.Rows(j).Item(1).ToString() = laAcademicYear And _importTable.Rows(j).Item(2).ToString() = laLearnerKey And _importTable.Rows(j).Item(3).ToString() = laDestinationCode And addedDup = True Then
                                                _importTable.Rows.RemoveAt(j)
                                                j = j - 1
                                            End If
                                            If j = _importTable.Rows.Count - 1 Then
                                                Exit For
                                            End If
                                        End If
                                    Next
                                Next
                                CompleteDeDupe = True
                            Case 18
                                Exit Select
                            ' Support earnings key: dupdt columns 0, 1 and 2 against _importTable
                            ' columns 1, 2 and 3, matched exactly, with the first row of each key
                            ' kept.
                            Case 19
                                'Learner's support earnings info
                                Dim j As Integer = 0
                                Dim addedDup As Boolean = False
                                Dim laAcademicYear As String = ""
                                Dim laLearnerKey As String = ""
                                Dim laLearnSuppType As String = ""
                                For k = 0 To dupdt.Rows.Count - 1
                                    laAcademicYear = dupdt.Rows(k).Item(0).ToString
                                    laLearnerKey = dupdt.Rows(k).Item(1).ToString
                                    laLearnSuppType = dupdt.Rows(k).Item(2).ToString
                                    addedDup = False
                                    For j = 0 To _importTable.Rows.Count - 1
                                        If _importTable.Rows(j).Item(1).ToString() = laAcademicYear And _importTable.Rows(j).Item(2).ToString() = laLearnerKey And _importTable.Rows(j).Item(3).ToString() = laLearnSuppType And addedDup = False Then
                                            addedDup = True
                                        Else
                                            If _importTable.Rows(j).Item(1).ToString() = laAcademicYear And _importTable.Rows(j).Item(2).ToString() = laLearnerKey And _importTable.Rows(j).Item(3).ToString() = laLearnSuppType And addedDup = True Then
                                                _importTable.Rows.RemoveAt(j)
                                                j = j - 1
                                            End If
                                            If j = _importTable.Rows.Count - 1 Then
                                                Exit For
                                            End If
                                        End If
                                    Next
                                Next
                                CompleteDeDupe = True
                            Case 20
                                Exit Select
                            Case 21
                                Exit Select
                            Case 22
                                Exit Select
                            Case 23
                                Exit Select
                            Case 24
                                Exit Select
                            Case 25
                                Exit Select
                            Case 26
                                Exit Select
                            ' Entitlement key: the academic year is compared exactly, while the
                            ' other two parts are upper-cased on both sides, so "ab12" and "AB12"
                            ' match.
                            Case 27
                                'Apprenticeship entitlement
                                Dim j As Integer = 0
                                Dim addedDup As Boolean = False
                                Dim fwAcademicYear As String = ""
                                Dim fwLearnerKey As String = ""
                                Dim fwFWConKey As String = ""
                                For k = 0 To dupdt.Rows.Count - 1
                                    fwAcademicYear = dupdt.Rows(k).Item(0).ToString
                                    fwLearnerKey = dupdt.Rows(k).Item(1).ToString
                                    fwFWConKey = dupdt.Rows(k).Item(2).ToString
                                    addedDup = False
                                    For j = 0 To _importTable.Rows.Count - 1
                                        If _importTable.Rows(j).Item(1).ToString() = fwAcademicYear And _importTable.Rows(j).Item(2).ToString().ToUpper() = fwLearnerKey.ToUpper() And _importTable.Rows(j).Item(3).ToString().ToUpper() = fwFWConKey.ToUpper() And addedDup = False Then
                                            addedDup = True
                                        Else
                                            If _importTable.Rows(j).Item(1).ToString() = fwAcademicYear And _importTable.Rows(j).Item(2).ToString().ToUpper() = fwLearnerKey.ToUpper() And _importTable.Rows(j).Item(3).ToString().ToUpper() = fwFWConKey.ToUpper() And addedDup = True Then
                                                _importTable.Rows.RemoveAt(j)
                                                j = j - 1
                                            End If
                                            If j = _importTable.Rows.Count - 1 Then
                                                Exit For
                                            End If
                                        End If
                                    Next
                                Next
                                CompleteDeDupe = True
                                ' Exit Select only leaves the Select. Control then goes on to
                                ' clear dupdt and recount, as for the branches without it.
                                Exit Select
                            ' Current apprenticeship key has four parts: dupdt columns 0 to 3
                            ' against _importTable columns 1 to 4. The year is compared exactly
                            ' and the other three parts ignore case.
                            Case 28
                                'Learner's current apprenticeship
                                Dim j As Integer = 0
                                Dim addedDup As Boolean = False
                                Dim fwAcademicYear As String = ""
                                Dim fwLearnerKey As String = ""
                                Dim fwFWConKey As String = ""
                                Dim fwFwLearnKey As String = ""
                                For k = 0 To dupdt.Rows.Count - 1
                                    fwAcademicYear = dupdt.Rows(k).Item(0).ToString
                                    fwLearnerKey = dupdt.Rows(k).Item(1).ToString
                                    fwFWConKey = dupdt.Rows(k).Item(2).ToString
                                    fwFwLearnKey = dupdt.Rows(k).Item(3).ToString
                                    addedDup = False
                                    For j = 0 To _importTable.Rows.Count - 1
                                        If _importTable.Rows(j).Item(1).ToString() = fwAcademicYear And _importTable.Rows(j).Item(2).ToString().ToUpper() = fwLearnerKey.ToUpper() And _importTable.Rows(j).Item(3).ToString().ToUpper() = fwFWConKey.ToUpper() And _importTable.Rows(j).Item(4).ToString().ToUpper() = fwFwLearnKey.ToUpper() And addedDup = False Then
                                            addedDup = True
                                        Else
                                            If _importTable.Rows(j).Item(1).ToString() = fwAcademicYear And _importTable.Rows(j).Item(2).ToString().ToUpper() = fwLearnerKey.ToUpper() And _importTable.Rows(j).Item(3).ToString().ToUpper() = fwFWConKey.ToUpper() And _importTable.Rows(j).Item(4).ToString().ToUpper() = fwFwLearnKey.ToUpper() And addedDup = True Then
                                                _importTable.Rows.RemoveAt(j)
                                                j = j - 1
                                            End If
                                            If j = _importTable.Rows.Count - 1 Then
                                                Exit For
                                            End If
                                        End If
                                    Next
                                Next
                                CompleteDeDupe = True
                                Exit Select
                            ' Five-part key: dupdt columns 0 to 4 against _importTable columns 1
                            ' to 5. The price is compared as upper-cased text, not as a number, so
                            ' "100" and "100.00" are different keys.
                            Case 29
                                'Learner's current apprenticeship
                                Dim j As Integer = 0
                                Dim addedDup As Boolean = False
                                Dim fwAcademicYear As String = ""
                                Dim fwLearnerKey As String = ""
                                Dim fwFWConKey As String = ""
                                Dim fwStartDate As String = ""
                                Dim fwCurrentPrice As String = ""
                                For k = 0 To dupdt.Rows.Count - 1
                                    fwAcademicYear = dupdt.Rows(k).Item(0).ToString
                                    fwLearnerKey = dupdt.Rows(k).Item(1).ToString
                                    fwFWConKey = dupdt.Rows(k).Item(2).ToString
                                    ' The midnight suffix is stripped from the start date here and
                                    ' on the _importTable side, so "01/09/2020 00:00:00" matches
                                    ' "01/09/2020".
                                    fwStartDate = Replace(dupdt.Rows(k).Item(3).ToString(), " 00:00:00", "")
                                    fwCurrentPrice = dupdt.Rows(k).Item(4).ToString
                                    addedDup = False
                                    For j = 0 To _importTable.Rows.Count - 1
                                        If _importTable.Rows(j).Item(1).ToString() = fwAcademicYear And _importTable.Rows(j).Item(2).ToString().ToUpper() = fwLearnerKey.ToUpper() And _importTable.Rows(j).Item(3).ToString().ToUpper() = fwFWConKey.ToUpper() And Replace(_importTable.Rows(j).Item(4).ToString(), " 00:00:00", "") = fwStartDate And _importTable.Rows(j).Item(5).ToString().ToUpper() = fwCurrentPrice.ToUpper() And addedDup = False Then
                                            addedDup = True
                                        Else
                                            If _importTable.Rows(j).Item(1).ToString() = fwAcademicYear And _importTable.Rows(j).Item(2).ToString().ToUpper() = fwLearnerKey.ToUpper() And _importTable.Rows(j).Item(3).ToString().ToUpper() = fwFWConKey.ToUpper() And Replace(_importTable.Rows(j).Item(4).ToString(), " 00:00:00", "") = fwStartDate And _importTable.Rows(j).Item(5).ToString().ToUpper() = fwCurrentPrice.ToUpper() And addedDup = True Then
                                                _importTable.Rows.RemoveAt(j)
                                                j = j - 1
                                            End If
                                            If j = _importTable.Rows.Count - 1 Then
                                                Exit For
                                            End If
                                        End If
                                    Next
                                Next
                                CompleteDeDupe = True
                                Exit Select
                            ' Vocational qualification key: dupdt columns 0 and 1 against
                            ' _importTable columns 1 and 2. The year is compared exactly and the
                            ' learner key ignores case.
                            Case 30
                                'Vocationally related quals
                                Dim j As Integer = 0
                                Dim addedDup As Boolean = False
                                Dim fwAcademicYear As String = ""
                                Dim fwLearnerKey As String = ""
                                For k = 0 To dupdt.Rows.Count - 1
                                    fwAcademicYear = dupdt.Rows(k).Item(0).ToString
                                    fwLearnerKey = dupdt.Rows(k).Item(1).ToString
                                    addedDup = False
                                    For j = 0 To _importTable.Rows.Count - 1
                                        If _importTable.Rows(j).Item(1).ToString() = fwAcademicYear And _importTable.Rows(j).Item(2).ToString().ToUpper() = fwLearnerKey.ToUpper() And addedDup = False Then
                                            addedDup = True
                                        Else
                                            If _importTable.Rows(j).Item(1).ToString() = fwAcademicYear And _importTable.Rows(j).Item(2).ToString().ToUpper() = fwLearnerKey.ToUpper() And addedDup = True Then
                                                _importTable.Rows.RemoveAt(j)
                                                j = j - 1
                                            End If
                                            If j = _importTable.Rows.Count - 1 Then
                                                Exit For
                                            End If
                                        End If
                                    Next
                                Next
                                CompleteDeDupe = True
                                Exit Select
                            Case 31
                            Case 32
                            Case 33
                            ' Episode key: dupdt columns 0, 1 and 2 against _importTable columns
                            ' 1, 2 and 3. The year is compared exactly and the other two parts
                            ' ignore case.
                            Case 34
                                'learner episodes
                                Dim j As Integer = 0
                                Dim addedDup As Boolean = False
                                Dim fwAcademicYear As String = ""
                                Dim fwLearnerKey As String = ""
                                Dim fwEAKey As String = ""
                                For k = 0 To dupdt.Rows.Count - 1
                                    fwAcademicYear = dupdt.Rows(k).Item(0).ToString
                                    fwLearnerKey = dupdt.Rows(k).Item(1).ToString
                                    fwEAKey = dupdt.Rows(k).Item(2).ToString
                                    addedDup = False
                                    For j = 0 To _importTable.Rows.Count - 1
                                        If _importTable.Rows(j).Item(1).ToString() = fwAcademicYear And _importTable.Rows(j).Item(2).ToString().ToUpper() = fwLearnerKey.ToUpper() And _importTable.Rows(j).Item(3).ToString().ToUpper() = fwEAKey.ToUpper() And addedDup = False Then
                                            addedDup = True
                                        Else
                                            If _importTable.Rows(j).Item(1).ToString() = fwAcademicYear And _importTable.Rows(j).Item(2).ToString().ToUpper() = fwLearnerKey.ToUpper() And _importTable.Rows(j).Item(3).ToString().ToUpper() = fwEAKey.ToUpper() And addedDup = True Then
                                                _importTable.Rows.RemoveAt(j)
                                                j = j - 1
                                            End If
                                            If j = _importTable.Rows.Count - 1 Then
                                                Exit For
                                            End If
                                        End If
                                    Next
                                Next
                                CompleteDeDupe = True
                                Exit Select
                            ' Interruption key: the same three-part layout and case rules as the
                            ' episode branch, applied to this import's columns 1 to 3.
                            Case 35
                                'learner interruptions
                                Dim j As Integer = 0
                                Dim addedDup As Boolean = False
                                Dim fwAcademicYear As String = ""
                                Dim fwLearnerKey As String = ""
                                Dim fwEAKey As String = ""
                                For k = 0 To dupdt.Rows.Count - 1
                                    fwAcademicYear = dupdt.Rows(k).Item(0).ToString
                                    fwLearnerKey = dupdt.Rows(k).Item(1).ToString
                                    fwEAKey = dupdt.Rows(k).Item(2).ToString
                                    addedDup = False
                                    For j = 0 To _importTable.Rows.Count - 1
                                        If _importTable.Rows(j).Item(1).ToString() = fwAcademicYear And _importTable.Rows(j).Item(2).ToString().ToUpper() = fwLearnerKey.ToUpper() And _importTable.Rows(j).Item(3).ToString().ToUpper() = fwEAKey.ToUpper() And addedDup = False Then
                                            addedDup = True
                                        Else
                                            If _importTable.Rows(j).Item(1).ToString() = fwAcademicYear And _importTable.Rows(j).Item(2).ToString().ToUpper() = fwLearnerKey.ToUpper() And _importTable.Rows(j).Item(3).ToString().ToUpper() = fwEAKey.ToUpper() And addedDup = True Then
                                                _importTable.Rows.RemoveAt(j)
                                                j = j - 1
                                            End If
                                            If j = _importTable.Rows.Count - 1 Then
                                                Exit For
                                            End If
                                        End If
                                    Next
                                Next
                                CompleteDeDupe = True
                                Exit Select
                            ' Learning outcome key: dupdt columns 0 and 1 against _importTable
                            ' columns 1 and 2, keeping the first row for each year and learner
                            ' pair.
                            Case 36
                                'Learning Outcomes
                                Dim j As Integer = 0
                                Dim addedDup As Boolean = False
                                Dim fwAcademicYear As String = ""
                                Dim fwLearnerKey As String = ""
                                For k = 0 To dupdt.Rows.Count - 1
                                    fwAcademicYear = dupdt.Rows(k).Item(0).ToString
                                    fwLearnerKey = dupdt.Rows(k).Item(1).ToString
                                    addedDup = False
                                    For j = 0 To _importTable.Rows.Count - 1
                                        ' The learner key is upper-cased on both sides, as
                                        ' GetTableDuplicates groups it, so ab12 and AB12 are one key.
                                        If _importTable.Rows(j).Item(1).ToString() = fwAcademicYear And _importTable.Rows(j).Item(2).ToString().ToUpper() = fwLearnerKey.ToUpper() And addedDup = False Then
                                            addedDup = True
                                        Else
                                            If _importTable.Rows(j).Item(1).ToString() = fwAcademicYear And _importTable.Rows(j).Item(2).ToString().ToUpper() = fwLearnerKey.ToUpper() And addedDup = True Then
                                                _importTable.Rows.RemoveAt(j)
                                                j = j - 1
                                            End If
                                            If j = _importTable.Rows.Count - 1 Then
                                                Exit For
                                            End If
                                        End If
                                    Next
                                Next
                                CompleteDeDupe = True
                                Exit Select
                            Case 37
                            Case 38
                            Case 39

                            Case Else
                        End Select
                        ' DataTable is a reference type, so Clear empties the caller's table
                        ' object too. The next line only rebinds the local dupdt, and the caller
                        ' keeps the now-empty original.
                        dupdt.Rows.Clear()
                        ' The duplicate list is rebuilt from the trimmed _importTable, so the
                        ' While ends only when this returns a table with no rows.
                        dupdt = GetTableDuplicates(_importTable, ImportID)
                        If dupdt.Rows.Count > 0 Then
                            allResolved = False
                        Else
                            allResolved = True
                        End If
                    End While

                End If
            End If
        Catch ex As Exception
            ' No removal is undone here: rows already taken out of _importTable stay out, while
            ' the result reports False.
            CompleteDeDupe = False
        End Try
        ' True means a branch finished its pass for the last time round the loop without an
        ' exception, and False covers the unlisted, empty and failed cases.
        Return CompleteDeDupe
    End Function
End Module
