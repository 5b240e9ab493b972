Partial Public Module JobExecution

    ''' <summary>
    ''' Removes repeat rows from the staged import table for ImportID and keeps the first row of
    ''' each duplicate key. dupdt holds one row per duplicated key, with its columns in that import
    ''' type's key order. Key column k of dupdt is compared with column k+1 of the staged row unless
    ''' a case maps the columns differently. The function returns True once any listed case has
    ''' finished a pass. It returns False for unlisted types, for an empty dupdt, or when an
    ''' exception is raised before the first pass ends.
    ''' </summary>
    Public Function DeDuplicateEMImportData(ByVal dupdt As DataTable, ByVal ImportID As Integer) As Boolean
        ' bResult is set to True only at the end of a listed case, after its For loop over dupdt
        ' has finished, and no later line sets it back to False. Every path that skips the While
        ' loop, or that throws before the first case ends, returns the initial False.
        Dim bResult As Boolean = False
        ' The Try covers every step, including the DataRow.Item lookups by column position.
        ' Suppose a staged table has fewer columns than the running case reads, for example fewer
        ' than 11 for type 10, which reads column 10. The lookup then raises an exception that
        ' ends the pass and skips the Clear and the recount below.
        Try

            ' Only these import types are deduplicated. Any other ImportID returns False and
            ' leaves both tables untouched.
            If ImportID = 9 Or ImportID = 10 Or ImportID = 11 Or ImportID = 12 _
             Or ImportID = 4 _
                 Or ImportID = 15 _
                 Or ImportID = 16 _
                 Or ImportID = 18 _
                 Or ImportID = 20 _
                 Or ImportID = 27 _
                 Or ImportID = 28 _
                 Or ImportID = 29 _
                 Or ImportID = 30 _
                 Or ImportID = 34 _
                 Or ImportID = 35 _
                 Or ImportID = 36 Then

                ' With no duplicate keys there is nothing to remove, so the result stays False.
                If dupdt.Rows.Count > 0 Then


                    ' i is shared by all cases. Each case sets it to 0 and its For assigns it
                    ' again, so no value carries over from one pass or case to the next.
                    Dim i As Integer = 0
                    ' bCompleted changes only at the bottom of the loop, from the fresh
                    ' GetTableDuplicates result. Passes therefore keep running for as long as that
                    ' call keeps returning rows.
                    Dim bCompleted As Boolean = False

                    ' Each pass removes repeats for the keys in dupdt and then asks
                    ' GetTableDuplicates again. The loop ends only when that returns no rows.
                    While bCompleted = False

                        ' ImportID does not change inside the loop, so every pass of one call runs
                        ' the same case. The case decides the key columns, how they are normalised
                        ' and which table loses rows. The code after End Select is shared by all
                        ' of them.
                        Select Case ImportID

                            ' Import type 9: EmpNbr and JrNbr are matched against staged columns 1
                            ' and 2, exactly and case-sensitively.
                            Case 9

                                ' EmpNbr and JrNbr hold the current key. Every key field and
                                ' staged value is turned into text with ToString, so matching is
                                ' by string equality and never by typed value.
                                Dim EmpNbr As String = ""
                                Dim JrNbr As String = ""
                                ' recnt is the staged row index. The body moves it back after a
                                ' removal, which VB allows for a For counter.
                                Dim recnt As Integer = 0


                                ' blnindexfound records that the row to keep has been seen in this
                                ' scan. Only matching rows after it are removed.
                                Dim blnindexfound As Boolean = False
                                i = 0

                                ' Each dupdt row is one key. If a key is listed twice, the second
                                ' scan finds a single match and removes nothing.
                                For i = 0 To dupdt.Rows.Count - 1
                                    ' The key is read from dupdt by position, column 0 then column
                                    ' 1. A dupdt with fewer than two columns throws here, and the
                                    ' Catch ends the work.
                                    EmpNbr = dupdt.Rows(i).Item(0).ToString
                                    JrNbr = dupdt.Rows(i).Item(1).ToString
                                    ' The flag is reset for each key, so the first matching row in
                                    ' table order is the one kept.
                                    blnindexfound = False
                                    ' The For bound is taken once, from the row count before this
                                    ' key's scan. An empty staged table gives a bound of -1, so
                                    ' the body never runs.
                                    For recnt = 0 To _emImportData.Rows.Count - 1
                                        ' VB And evaluates every operand, so both columns are read
                                        ' on every row even when the first already differs. The
                                        ' first row, in table order, whose two fields both equal
                                        ' the key is the one kept.
                                        If _emImportData.Rows(recnt).Item(1).ToString = EmpNbr And _emImportData.Rows(recnt).Item(2).ToString = JrNbr And Not blnindexfound Then
                                            ' No bound check is needed in this branch. The flag is
                                            ' set before any removal for this key, so the table
                                            ' still has the row count the For bound was taken
                                            ' from.
                                            blnindexfound = True
                                        Else
                                            ' A row reaching this test has either failed the key
                                            ' or come after the kept row. With the flag set, a
                                            ' full match here can only be a later copy.
                                            If _emImportData.Rows(recnt).Item(1).ToString = EmpNbr And _emImportData.Rows(recnt).Item(2).ToString = JrNbr And blnindexfound Then
                                                ' Removing a row shifts later rows down by one.
                                                ' Stepping the index back makes Next revisit this
                                                ' position, which now holds the following row.
                                                _emImportData.Rows.RemoveAt(recnt)
                                                ' A removal happens only after the kept row was seen
                                                ' at a smaller index, so recnt is at least 1 and the
                                                ' decrement never goes below 0. Example: the kept
                                                ' row is at 2 and a copy is at 3. Removing 3 sets
                                                ' recnt to 2, and Next moves to 3, which now holds
                                                ' the row that was at 4.
                                                recnt = recnt - 1
                                            End If
                                            ' The For bound was fixed before any removal, so
                                            ' without this exit the index would run past the
                                            ' shrunken table. Example: with 5 rows, removing the
                                            ' row at index 4 leaves 4 rows and index 3, which
                                            ' equals Count - 1, so the scan stops.
                                            If recnt = _emImportData.Rows.Count - 1 Then
                                                ' A removal lowers both recnt and Count by one, so
                                                ' the gap between them closes only on Next, and this
                                                ' test is met before recnt can pass the last row. A
                                                ' non-matching last row also ends the scan here,
                                                ' just as the For bound would.
                                                Exit For
                                            End If

                                        End If

                                    Next
                                Next

                                ' True records that a pass ran. A later pass that throws does not
                                ' reset it.
                                bResult = True

                            ' Import type 10 uses a seven-field key. dupdt columns 5 and 6 are
                            ' compared with staged columns 8 and 10, not 6 and 7.
                            Case 10

                                ' These hold the seven key fields of the current dupdt row, read
                                ' from dupdt columns 0 to 6 in that order.
                                Dim jbEmpNbr As String = ""
                                Dim jbAffUnit As String = ""
                                Dim jbJobAcc As String = ""
                                Dim jbOrgSite As String = ""
                                Dim jbOrgDept As String = ""
                                Dim jbEff As String = ""
                                Dim jbExp As String = ""
                                Dim recf As Integer = 0


                                ' denblFlag is cleared for each key and set by the first staged
                                ' row that matches all seven fields.
                                Dim denblFlag As Boolean = False
                                i = 0

                                ' Every key in dupdt is scanned against the same staged table,
                                ' which may already have lost rows to earlier keys of this pass.
                                ' The order of dupdt rows does not decide which staged row
                                ' survives; for each key the survivor is the first match in table
                                ' order.
                                For i = 0 To dupdt.Rows.Count - 1
                                    jbEmpNbr = dupdt.Rows(i).Item(0).ToString
                                    jbAffUnit = dupdt.Rows(i).Item(1).ToString
                                    jbJobAcc = dupdt.Rows(i).Item(2).ToString
                                    jbOrgSite = dupdt.Rows(i).Item(3).ToString
                                    jbOrgDept = dupdt.Rows(i).Item(4).ToString
                                    ' A trailing " 00:00:00" is stripped so a value printed with a
                                    ' midnight time matches the same value without it. For
                                    ' example, "X 00:00:00" compares as "X". Any other time part
                                    ' is kept and must match exactly.
                                    jbEff = Replace(dupdt.Rows(i).Item(5).ToString, " 00:00:00", "")
                                    ' The expiry key gets the same normalisation as the effective
                                    ' key. The staged columns get it too at comparison time, so
                                    ' both sides of each date test are alike.
                                    jbExp = Replace(dupdt.Rows(i).Item(6).ToString, " 00:00:00", "")
                                    denblFlag = False

                                    ' Staged column 0 and columns 6, 7 and 9 are never read for
                                    ' type 10. Rows that differ only in those columns count as
                                    ' repeats of the kept row.
                                    For recf = 0 To _emImportData.Rows.Count - 1


                                        ' All seven fields must match. Columns 1 to 5 are compared
                                        ' as they stand, and columns 8 and 10 are compared after
                                        ' the midnight text is removed from both sides.
                                        If _emImportData.Rows(recf).Item(1).ToString = jbEmpNbr _
                                        And _emImportData.Rows(recf).Item(2).ToString = jbAffUnit _
                                         And _emImportData.Rows(recf).Item(3).ToString = jbJobAcc _
                                         And _emImportData.Rows(recf).Item(4).ToString = jbOrgSite _
                                         And _emImportData.Rows(recf).Item(5).ToString = jbOrgDept _
                                         And Replace(_emImportData.Rows(recf).Item(8).ToString, " 00:00:00", "") = jbEff _
                                         And Replace(_emImportData.Rows(recf).Item(10).ToString, " 00:00:00", "") = jbExp _
                                         And Not denblFlag Then
                                            denblFlag = True

                                        Else

                                            ' This repeats the test above with the flag reversed.
                                            ' Both copies must list the same columns and the same
                                            ' normalisation, or the kept row and the removed rows
                                            ' would be chosen by different rules.
                                            If _emImportData.Rows(recf).Item(1).ToString = jbEmpNbr _
                                                  And _emImportData.Rows(recf).Item(2).ToString = jbAffUnit _
                                                   And _emImportData.Rows(recf).Item(3).ToString = jbJobAcc _
                                               And _emImportData.Rows(recf).Item(4).ToString = jbOrgSite _
                                               And _emImportData.Rows(recf).Item(5).ToString = jbOrgDept _
                                               And Replace(_emImportData.Rows(recf).Item(8).ToString, " 00:00:00", "") = jbEff _
                                         And Replace(_emImportData.Rows(recf).Item(10).ToString, " 00:00:00", "") = jbExp _
                                                 And denblFlag Then
                                                ' After RemoveAt, the same index holds the next row.
                                                ' The decrement below and the Next that follows
                                                ' bring the scan back to it.
                                                _emImportData.Rows.RemoveAt(recf)
                                                recf = recf - 1
                                            End If
                                            ' This is the same bound check as in type 9. It sits
                                            ' in the Else branch, so it runs for every row after
                                            ' the kept one, matched or not, and stops at the
                                            ' current last row however many rows were removed.
                                            If recf = _emImportData.Rows.Count - 1 Then
                                                Exit For
                                            End If
                                        End If

                                    Next
                                Next

                                bResult = True

                            ' Import type 11: employee number and extension code compare exactly.
                            ' The three type and code fields ignore case, and the date in staged
                            ' column 6 drops a midnight time part.
                            Case 11

                                ' The six key fields come from dupdt columns 0 to 5 and are
                                ' matched against staged columns 1 to 6.
                                Dim paEmpNbr As String = ""
                                Dim paExtCode As String = ""
                                Dim paEmpTyp As String = ""
                                Dim paUserTyp As String = ""
                                Dim paOvJbCode As String = ""
                                Dim paEff As String = ""
                                Dim recd As Integer = 0


                                ' pextFlag is cleared for each key and set by the first staged row
                                ' that matches all six fields.
                                Dim pextFlag As Boolean = False
                                i = 0

                                For i = 0 To dupdt.Rows.Count - 1

                                    paEmpNbr = dupdt.Rows(i).Item(0).ToString
                                    paExtCode = dupdt.Rows(i).Item(1).ToString
                                    paEmpTyp = dupdt.Rows(i).Item(2).ToString
                                    paUserTyp = dupdt.Rows(i).Item(3).ToString
                                    paOvJbCode = dupdt.Rows(i).Item(4).ToString
                                    ' Only the date field is normalised when it is read. The three
                                    ' type and code fields are upper-cased at comparison time on
                                    ' both sides, and the first two fields are used as they stand.
                                    paEff = Replace(dupdt.Rows(i).Item(5).ToString, " 00:00:00", "")
                                    pextFlag = False


                                    For recd = 0 To _emImportData.Rows.Count - 1
                                        ' String.ToUpper uses the current culture, so which
                                        ' letters count as equal can depend on the culture the job
                                        ' runs under. Example: a key of "ab" matches a staged "AB"
                                        ' in any of columns 3 to 5.
                                        If _emImportData.Rows(recd).Item(1).ToString = paEmpNbr _
                                           And _emImportData.Rows(recd).Item(2).ToString = paExtCode _
                                         And _emImportData.Rows(recd).Item(3).ToString.ToUpper = paEmpTyp.ToUpper _
                                         And _emImportData.Rows(recd).Item(4).ToString.ToUpper = paUserTyp.ToUpper _
                                         And _emImportData.Rows(recd).Item(5).ToString.ToUpper = paOvJbCode.ToUpper _
                                         And Replace(_emImportData.Rows(recd).Item(6).ToString, " 00:00:00", "") = paEff _
                                         And Not pextFlag Then
                                            pextFlag = True
                                        Else
                                            If _emImportData.Rows(recd).Item(1).ToString = paEmpNbr _
                                              And _emImportData.Rows(recd).Item(2).ToString = paExtCode _
                                         And _emImportData.Rows(recd).Item(3).ToString.ToUpper = paEmpTyp.ToUpper _
                                           And _emImportData.Rows(recd).Item(4).ToString.ToUpper = paUserTyp.ToUpper _
                                         And _emImportData.Rows(recd).Item(5).ToString.ToUpper = paOvJbCode.ToUpper _
                                         And Replace(_emImportData.Rows(recd).Item(6).ToString, " 00:00:00", "") = paEff _
                                         And pextFlag Then
                                                ' The removed row was a later copy of this key. The
                                                ' row kept by the flag stays at its smaller index.
                                                _emImportData.Rows.RemoveAt(recd)
                                                recd = recd - 1
                                            End If


                                            ' The kept row is met before any removal, so skipping
                                            ' this check for it never lets the index pass the
                                            ' shrunken table.
                                            If recd = _emImportData.Rows.Count - 1 Then
                                                Exit For
                                            End If
                                        End If

                                    Next
                                Next

                                bResult = True


                            ' Import type 12: pcEmpNbr, pcAssgnID and pcExtCode are matched
                            ' against staged columns 1 to 3, exactly.
                            Case 12

                                ' Three key fields are taken from dupdt columns 0 to 2 and
                                ' compared as text with staged columns 1 to 3, with no
                                ' upper-casing or Replace.
                                Dim pcEmpNbr As String = ""
                                Dim pcAssgnID As String = ""
                                Dim pcExtCode As String = ""
                                Dim reca As Integer = 0
                                Dim pEffFlag As Boolean = False

                                i = 0

                                For i = 0 To dupdt.Rows.Count - 1
                                    pcEmpNbr = dupdt.Rows(i).Item(0).ToString
                                    pcAssgnID = dupdt.Rows(i).Item(1).ToString
                                    pcExtCode = dupdt.Rows(i).Item(2).ToString
                                    pEffFlag = False
                                    ' The bound is the staged row count at the start of this key's
                                    ' scan. Rows removed by earlier keys of the same pass are
                                    ' already gone by then.
                                    For reca = 0 To _emImportData.Rows.Count - 1
                                        ' A row is the kept one or a copy only when all three
                                        ' fields equal the key. A row that matches just two of
                                        ' them is left alone by this key.
                                        If _emImportData.Rows(reca).Item(1).ToString = pcEmpNbr _
                                        And _emImportData.Rows(reca).Item(2).ToString = pcAssgnID _
                                        And _emImportData.Rows(reca).Item(3).ToString = pcExtCode _
                                        And Not pEffFlag Then
                                            pEffFlag = True
                                        Else
                                            If _emImportData.Rows(reca).Item(1).ToString = pcEmpNbr _
                                                And _emImportData.Rows(reca).Item(2).ToString = pcAssgnID _
                                                  And _emImportData.Rows(reca).Item(3).ToString = pcExtCode _
                                                And pEffFlag Then
                                                ' After the removal, the next row moves into this
                                                ' index, and the decrement makes it the next row
                                                ' examined.
                                                _emImportData.Rows.RemoveAt(reca)
                                                reca = reca - 1
                                            End If
                                            If reca = _emImportData.Rows.Count - 1 Then
                                                Exit For
                                            End If
                                        End If

                                    Next
                                Next

                                bResult = True

                            ' Import type 4: empNbr and ssnbr are matched against staged columns 1
                            ' and 2, exactly.
                            Case 4

                                ' Two key fields are taken from dupdt columns 0 and 1 and compared
                                ' as text with staged columns 1 and 2.
                                Dim empNbr As String = ""
                                Dim ssnbr As String = ""
                                Dim recy As Integer = 0
                                Dim nbClnFound As Boolean = False

                                i = 0

                                For i = 0 To dupdt.Rows.Count - 1
                                    empNbr = dupdt.Rows(i).Item(0).ToString
                                    ssnbr = dupdt.Rows(i).Item(1).ToString
                                    nbClnFound = False
                                    For recy = 0 To _emImportData.Rows.Count - 1
                                        ' No trimming, upper-casing or date normalisation is
                                        ' applied in this case. The text in both fields must be
                                        ' equal for a row to count as this key.
                                        If _emImportData.Rows(recy).Item(1).ToString = empNbr And _emImportData.Rows(recy).Item(2).ToString = ssnbr And Not nbClnFound Then
                                            nbClnFound = True
                                        Else
                                            If _emImportData.Rows(recy).Item(1).ToString = empNbr And _emImportData.Rows(recy).Item(2).ToString = ssnbr And nbClnFound Then
                                                _emImportData.Rows.RemoveAt(recy)
                                                recy = recy - 1
                                            End If
                                            If recy = _emImportData.Rows.Count - 1 Then
                                                Exit For
                                            End If
                                        End If

                                    Next
                                Next

                                bResult = True


                            ' Import type 15 runs two separate passes: one on phone type (staged
                            ' column 1) and one on phone value (staged column 2), both compared
                            ' lower-cased. Neither pass includes the employee number, so the
                            ' result keeps one staged row per phone type and one per phone value
                            ' across the whole table.
                            Case 15
                                ' phoneType and phoneValue are lower-cased keys for two
                                ' independent passes. nnbClnFound serves both passes and is
                                ' cleared for each key.
                                Dim phoneType As String = ""
                                Dim phoneValue As String = ""
                                Dim recy As Integer = 0
                                Dim nnbClnFound As Boolean = False


                                i = 0

                                ' The first pass reads only dupdt column 0 of each row. Column 1
                                ' is left for the second pass below.
                                For i = 0 To dupdt.Rows.Count - 1
                                    ' ToLower is applied to both the key and each staged value, so
                                    ' the comparison ignores letter case. For example, "Home" and
                                    ' "HOME" are the same phone type.
                                    phoneType = dupdt.Rows(i).Item(0).ToString.ToLower
                                    nnbClnFound = False
                                    ' numbrows is captured before the scan and used as the bound.
                                    ' The Exit For below stops the scan once removals shrink the
                                    ' table.
                                    Dim numbrows As Integer = _emImportData.Rows.Count
                                    ' An empty key is skipped, so rows with a blank phone type are
                                    ' never removed by this pass.
                                    If Len(phoneType) > 0 Then
                                        ' Example: numbrows is 6, the kept row is at 1 and copies
                                        ' are at 3 and 5. Removing 3 leaves 5 rows and index 2,
                                        ' and Next reaches 3, the old row 4, which does not match.
                                        ' Next then reaches 4, the old row 5, which is removed.
                                        ' That leaves 4 rows and index 3, equal to Count - 1, so
                                        ' the scan exits.
                                        For recy = 0 To numbrows - 1
                                            ' Only staged column 1 is read in this pass, so the
                                            ' phone value in column 2 has no effect on which row
                                            ' is kept.
                                            If _emImportData.Rows(recy).Item(1).ToString.ToLower = phoneType And Not nnbClnFound Then
                                                nnbClnFound = True
                                            Else
                                                If _emImportData.Rows(recy).Item(1).ToString.ToLower = phoneType And nnbClnFound Then
                                                    ' Only rows after the kept one can reach this
                                                    ' removal, so the first row with this phone type
                                                    ' survives the first pass.
                                                    _emImportData.Rows.RemoveAt(recy)
                                                    recy = recy - 1
                                                End If
                                                If recy = _emImportData.Rows.Count - 1 Then
                                                    Exit For
                                                End If
                                            End If

                                        Next
                                    End If
                                Next

                                ' The second pass works on the table as the first pass left it. A
                                ' row kept there can still be removed here for a repeated phone
                                ' value.
                                nnbClnFound = False

                                ' dupdt is not refreshed between the two passes. The phone value
                                ' keys therefore come from the same rows that supplied the phone
                                ' type keys.
                                For i = 0 To dupdt.Rows.Count - 1
                                    phoneValue = dupdt.Rows(i).Item(1).ToString.ToLower
                                    nnbClnFound = False
                                    ' numbrows is taken again for each key, so it reflects rows
                                    ' removed by the first pass and by earlier keys of this pass.
                                    Dim numbrows As Integer = _emImportData.Rows.Count
                                    ' As in the first pass, an empty phone value is skipped, and
                                    ' rows with a blank value are left in place.
                                    If Len(phoneValue) > 0 Then
                                        For recy = 0 To numbrows - 1
                                            ' Staged column 2 is compared lower-cased with the
                                            ' key. The first matching row in current table order
                                            ' is kept, whichever row the type pass kept.
                                            If _emImportData.Rows(recy).Item(2).ToString.ToLower = phoneValue And Not nnbClnFound Then
                                                nnbClnFound = True
                                            Else
                                                If _emImportData.Rows(recy).Item(2).ToString.ToLower = phoneValue And nnbClnFound Then
                                                    _emImportData.Rows.RemoveAt(recy)
                                                    recy = recy - 1
                                                End If
                                                If recy = _emImportData.Rows.Count - 1 Then
                                                    Exit For
                                                End If
                                            End If

                                        Next
                                    End If
                                Next

                                bResult = True

                            ' Import type 16: ptyEmpNbr is matched against staged column 1 and
                            ' ptyPayID against staged column 3. Column 2 is not part of the key.
                            Case 16

                                ' ptyEmpNbr and ptyPayID come from dupdt columns 0 and 1.
                                Dim ptyEmpNbr As String = ""
                                Dim ptyPayID As String = ""
                                Dim recx As Integer = 0
                                Dim ptyFlag As Boolean = False

                                i = 0

                                For i = 0 To dupdt.Rows.Count - 1
                                    ptyEmpNbr = dupdt.Rows(i).Item(0).ToString
                                    ptyPayID = dupdt.Rows(i).Item(1).ToString
                                    ptyFlag = False
                                    ' ptyFlag is cleared just before this scan, so each key keeps
                                    ' its own first match.
                                    For recx = 0 To _emImportData.Rows.Count - 1
                                        ' dupdt column 1 is compared with staged column 3, so this
                                        ' case departs from the rule that key column k maps to
                                        ' staged column k+1.
                                        If _emImportData.Rows(recx).Item(1).ToString = ptyEmpNbr And _emImportData.Rows(recx).Item(3).ToString = ptyPayID And Not ptyFlag Then
                                            ptyFlag = True
                                        Else
                                            If _emImportData.Rows(recx).Item(1).ToString = ptyEmpNbr And _emImportData.Rows(recx).Item(3).ToString = ptyPayID And ptyFlag Then
                                                _emImportData.Rows.RemoveAt(recx)
                                                recx = recx - 1
                                            End If
                                            If recx = _emImportData.Rows.Count - 1 Then
                                                Exit For
                                            End If
                                        End If

                                    Next
                                Next

                                bResult = True

                            ' Import type 18: idEmpNbr, idIdType and idIdValue are matched against
                            ' staged columns 1 to 3, exactly.
                            Case 18

                                ' Three key fields are taken from dupdt columns 0 to 2 and matched
                                ' against staged columns 1 to 3, with no normalisation.
                                Dim idEmpNbr As String = ""
                                Dim idIdType As String = ""
                                Dim idIdValue As String = ""
                                Dim recw As Integer = 0
                                Dim idFlag As Boolean = False

                                i = 0

                                For i = 0 To dupdt.Rows.Count - 1
                                    idEmpNbr = dupdt.Rows(i).Item(0).ToString
                                    idIdType = dupdt.Rows(i).Item(1).ToString
                                    idIdValue = dupdt.Rows(i).Item(2).ToString
                                    idFlag = False
                                    For recw = 0 To _emImportData.Rows.Count - 1
                                        ' All three must match for a row to be kept or removed. A
                                        ' row that matches only the first two is left alone by
                                        ' this key.
                                        If _emImportData.Rows(recw).Item(1).ToString = idEmpNbr And _emImportData.Rows(recw).Item(2).ToString = idIdType And _emImportData.Rows(recw).Item(3).ToString = idIdValue And Not idFlag Then
                                            idFlag = True
                                        Else
                                            If _emImportData.Rows(recw).Item(1).ToString = idEmpNbr And _emImportData.Rows(recw).Item(2).ToString = idIdType And _emImportData.Rows(recw).Item(3).ToString = idIdValue And idFlag Then
                                                _emImportData.Rows.RemoveAt(recw)
                                                recw = recw - 1
                                            End If
                                            If recw = _emImportData.Rows.Count - 1 Then
                                                Exit For
                                            End If
                                        End If

                                    Next
                                Next

                                bResult = True

                            ' Import type 20: addEmpNbr, addAddType and addZip are matched against
                            ' staged columns 1 to 3, exactly.
                            Case 20

                                ' Three key fields are taken from dupdt columns 0 to 2. addZip is
                                ' compared as text, so "01234" and "1234" are different keys.
                                Dim addEmpNbr As String = ""
                                Dim addAddType As String = ""
                                Dim addZip As String = ""
                                Dim recv As Integer = 0
                                Dim addFlag As Boolean = False

                                i = 0

                                For i = 0 To dupdt.Rows.Count - 1
                                    addEmpNbr = dupdt.Rows(i).Item(0).ToString
                                    addAddType = dupdt.Rows(i).Item(1).ToString
                                    addZip = dupdt.Rows(i).Item(2).ToString
                                    addFlag = False
                                    For recv = 0 To _emImportData.Rows.Count - 1
                                        ' A row is kept or removed only when all three columns
                                        ' equal the key.
                                        If _emImportData.Rows(recv).Item(1).ToString = addEmpNbr And _emImportData.Rows(recv).Item(2).ToString = addAddType And _emImportData.Rows(recv).Item(3).ToString = addZip And Not addFlag Then
                                            addFlag = True
                                        Else
                                            If _emImportData.Rows(recv).Item(1).ToString = addEmpNbr And _emImportData.Rows(recv).Item(2).ToString = addAddType And _emImportData.Rows(recv).Item(3).ToString = addZip And addFlag Then
                                                _emImportData.Rows.RemoveAt(recv)
                                                recv = recv - 1
                                            End If
                                            If recv = _emImportData.Rows.Count - 1 Then
                                                Exit For
                                            End If
                                        End If

                                    Next
                                Next

                                bResult = True

                            ' Types 27 to 36 remove rows from _importTable rather than
                            ' _emImportData. Type 27: gaEmpNbr compares exactly, while gaSupOrgCd
                            ' and gaOrgType ignore case.
                            Case 27


                                ' The key comes from dupdt columns 0 to 2 as in the other cases;
                                ' only the target table changes.
                                Dim gaEmpNbr As String = ""
                                Dim gaSupOrgCd As String = ""
                                Dim gaOrgType As String = ""
                                Dim recu As Integer = 0
                                Dim gaFlag As Boolean = False

                                i = 0

                                For i = 0 To dupdt.Rows.Count - 1
                                    gaEmpNbr = dupdt.Rows(i).Item(0).ToString
                                    gaSupOrgCd = dupdt.Rows(i).Item(1).ToString
                                    gaOrgType = dupdt.Rows(i).Item(2).ToString
                                    gaFlag = False
                                    ' Both the bound and every read use _importTable.
                                    ' _emImportData is neither read nor changed in this case.
                                    For recu = 0 To _importTable.Rows.Count - 1
                                        ' Upper-casing both sides makes "abc" and "ABC" equal in
                                        ' columns 2 and 3. Column 1 is compared as it stands.
                                        If _importTable.Rows(recu).Item(1).ToString = gaEmpNbr _
                                            And _importTable.Rows(recu).Item(2).ToString.ToUpper = gaSupOrgCd.ToUpper _
                                                And _importTable.Rows(recu).Item(3).ToString.ToUpper = gaOrgType.ToUpper _
                                                And Not gaFlag Then
                                            gaFlag = True
                                        Else
                                            If _importTable.Rows(recu).Item(1).ToString = gaEmpNbr _
                                            And _importTable.Rows(recu).Item(2).ToString.ToUpper = gaSupOrgCd.ToUpper _
                                            And _importTable.Rows(recu).Item(3).ToString.ToUpper = gaOrgType.ToUpper _
                                            And gaFlag Then
                                                ' The removed row is a later copy. The first match
                                                ' in _importTable's order stays.
                                                _importTable.Rows.RemoveAt(recu)
                                                recu = recu - 1
                                            End If
                                            ' The bound check counts _importTable rows, because
                                            ' that is the table shrinking here.
                                            If recu = _importTable.Rows.Count - 1 Then
                                                Exit For
                                            End If
                                        End If

                                    Next
                                Next

                                bResult = True

                            ' Type 28: reEmpPos compares exactly against staged column 1. The
                            ' other three fields, in staged columns 2 to 4, ignore case.
                            Case 28

                                ' Four key fields are taken from dupdt columns 0 to 3 and matched
                                ' against _importTable columns 1 to 4.
                                Dim reEmpPos As String = ""
                                Dim reSupOrgCd As String = ""
                                Dim reReptType As String = ""
                                Dim reRptPos As String = ""
                                Dim recu As Integer = 0
                                Dim reFlag As Boolean = False

                                i = 0

                                For i = 0 To dupdt.Rows.Count - 1
                                    reEmpPos = dupdt.Rows(i).Item(0).ToString
                                    reSupOrgCd = dupdt.Rows(i).Item(1).ToString
                                    reReptType = dupdt.Rows(i).Item(2).ToString
                                    reRptPos = dupdt.Rows(i).Item(3).ToString
                                    reFlag = False
                                    For recu = 0 To _importTable.Rows.Count - 1
                                        ' Columns 2 to 4 are upper-cased on both sides before
                                        ' comparing; column 1 is not.
                                        If _importTable.Rows(recu).Item(1).ToString = reEmpPos _
                                        And _importTable.Rows(recu).Item(2).ToString.ToUpper = reSupOrgCd.ToUpper _
                                        And _importTable.Rows(recu).Item(3).ToString.ToUpper = reReptType.ToUpper _
                                        And _importTable.Rows(recu).Item(4).ToString.ToUpper = reRptPos.ToUpper _
                                                And Not reFlag Then
                                            reFlag = True
                                        Else
                                            If _importTable.Rows(recu).Item(1).ToString = reEmpPos _
                                            And _importTable.Rows(recu).Item(2).ToString.ToUpper = reSupOrgCd.ToUpper _
                                            And _importTable.Rows(recu).Item(3).ToString.ToUpper = reReptType.ToUpper _
                                            And _importTable.Rows(recu).Item(4).ToString.ToUpper = reRptPos.ToUpper _
                                            And reFlag Then
                                                ' Rows removed for one key are gone before the next
                                                ' dupdt key is scanned in this pass.
                                                _importTable.Rows.RemoveAt(recu)
                                                recu = recu - 1
                                            End If
                                            If recu = _importTable.Rows.Count - 1 Then
                                                Exit For
                                            End If
                                        End If

                                    Next
                                Next

                                bResult = True

                            ' Type 29: staged column 4 drops a midnight time part and is then
                            ' compared exactly. Columns 2, 3 and 5 ignore case, and column 1
                            ' compares exactly.
                            Case 29

                                ' Five key fields from dupdt columns 0 to 4 map to _importTable
                                ' columns 1 to 5.
                                Dim raEmpPos As String = ""
                                Dim raSupOrgCd As String = ""
                                Dim raReptType As String = ""
                                Dim raRptNbr As String = ""
                                Dim raRelTyp As String = ""
                                Dim recu As Integer = 0
                                Dim raFlag As Boolean = False

                                i = 0

                                For i = 0 To dupdt.Rows.Count - 1
                                    raEmpPos = dupdt.Rows(i).Item(0).ToString
                                    raSupOrgCd = dupdt.Rows(i).Item(1).ToString
                                    raReptType = dupdt.Rows(i).Item(2).ToString
                                    ' raRptNbr is the only field of this case with the midnight
                                    ' text removed. The same Replace is applied to staged column 4
                                    ' at comparison time.
                                    raRptNbr = Replace(dupdt.Rows(i).Item(3).ToString, " 00:00:00", "")
                                    raRelTyp = dupdt.Rows(i).Item(4).ToString
                                    raFlag = False
                                    For recu = 0 To _importTable.Rows.Count - 1
                                        ' Column 4 gets Replace but not ToUpper, while columns 2,
                                        ' 3 and 5 get ToUpper but not Replace.
                                        If _importTable.Rows(recu).Item(1).ToString = raEmpPos _
                                        And _importTable.Rows(recu).Item(2).ToString.ToUpper = raSupOrgCd.ToUpper _
                                        And _importTable.Rows(recu).Item(3).ToString.ToUpper = raReptType.ToUpper _
                                        And Replace(_importTable.Rows(recu).Item(4).ToString, " 00:00:00", "") = raRptNbr _
                                        And _importTable.Rows(recu).Item(5).ToString.ToUpper = raRelTyp.ToUpper _
                                                And Not raFlag Then
                                            raFlag = True
                                        Else
                                            If _importTable.Rows(recu).Item(1).ToString = raEmpPos _
                                            And _importTable.Rows(recu).Item(2).ToString.ToUpper = raSupOrgCd.ToUpper _
                                            And _importTable.Rows(recu).Item(3).ToString.ToUpper = raReptType.ToUpper _
                                            And Replace(_importTable.Rows(recu).Item(4).ToString, " 00:00:00", "") = raRptNbr _
                                            And _importTable.Rows(recu).Item(5).ToString.ToUpper = raRelTyp.ToUpper _
                                                    And raFlag Then
                                                _importTable.Rows.RemoveAt(recu)
                                                recu = recu - 1
                                            End If
                                            If recu = _importTable.Rows.Count - 1 Then
                                                Exit For
                                            End If
                                        End If

                                    Next
                                Next

                                bResult = True

                            ' Type 30: sinEmpNbr compares exactly, and sinSpecIM ignores case.
                            Case 30

                                ' Two key fields are taken from dupdt columns 0 and 1 and matched
                                ' against _importTable columns 1 and 2.
                                Dim sinEmpNbr As String = ""
                                Dim sinSpecIM As String = ""
                                Dim recu As Integer = 0
                                Dim sinFlag As Boolean = False

                                i = 0

                                For i = 0 To dupdt.Rows.Count - 1
                                    sinEmpNbr = dupdt.Rows(i).Item(0).ToString
                                    sinSpecIM = dupdt.Rows(i).Item(1).ToString
                                    sinFlag = False
                                    For recu = 0 To _importTable.Rows.Count - 1
                                        ' sinSpecIM and staged column 2 are both upper-cased, so
                                        ' they compare equal whenever they differ only in letter
                                        ' case.
                                        If _importTable.Rows(recu).Item(1).ToString = sinEmpNbr _
                                            And _importTable.Rows(recu).Item(2).ToString.ToUpper = sinSpecIM.ToUpper _
                                            And Not sinFlag Then
                                            sinFlag = True
                                        Else
                                            If _importTable.Rows(recu).Item(1).ToString = sinEmpNbr _
                                                And _importTable.Rows(recu).Item(2).ToString.ToUpper = sinSpecIM.ToUpper _
                                                And sinFlag Then
                                                _importTable.Rows.RemoveAt(recu)
                                                recu = recu - 1
                                            End If
                                            If recu = _importTable.Rows.Count - 1 Then
                                                Exit For
                                            End If
                                        End If

                                    Next
                                Next

                                bResult = True

                            ' Type 34: raEmpNbr compares exactly, while raRlTyp and raRelMailKey
                            ' ignore case.
                            Case 34

                                ' These variables are declared inside this Case block. They are
                                ' separate from the similarly named variables of type 29, which is
                                ' why raFlag can be declared in both.
                                Dim raEmpNbr As String = ""
                                Dim raRlTyp As String = ""
                                Dim raRelMailKey As String = ""
                                Dim recu As Integer = 0
                                Dim raFlag As Boolean = False

                                i = 0

                                For i = 0 To dupdt.Rows.Count - 1
                                    raEmpNbr = dupdt.Rows(i).Item(0).ToString
                                    raRlTyp = dupdt.Rows(i).Item(1).ToString
                                    raRelMailKey = dupdt.Rows(i).Item(2).ToString
                                    raFlag = False
                                    For recu = 0 To _importTable.Rows.Count - 1
                                        ' Columns 2 and 3 are upper-cased on both sides; column 1
                                        ' is compared as it stands.
                                        If _importTable.Rows(recu).Item(1).ToString = raEmpNbr _
                                            And _importTable.Rows(recu).Item(2).ToString.ToUpper = raRlTyp.ToUpper _
                                            And _importTable.Rows(recu).Item(3).ToString.ToUpper = raRelMailKey.ToUpper _
                                            And Not raFlag Then
                                            raFlag = True
                                        Else
                                            If _importTable.Rows(recu).Item(1).ToString = raEmpNbr _
                                                  And _importTable.Rows(recu).Item(2).ToString.ToUpper = raRlTyp.ToUpper _
                                                  And _importTable.Rows(recu).Item(3).ToString.ToUpper = raRelMailKey.ToUpper _
                                                  And raFlag Then
                                                _importTable.Rows.RemoveAt(recu)
                                                recu = recu - 1
                                            End If
                                            If recu = _importTable.Rows.Count - 1 Then
                                                Exit For
                                            End If
                                        End If

                                    Next
                                Next

                                bResult = True

                            ' Type 35: emEmpNbr compares exactly, while emType and emValue ignore
                            ' case.
                            Case 35

                                ' Three key fields are taken from dupdt columns 0 to 2 and matched
                                ' against _importTable columns 1 to 3.
                                Dim emEmpNbr As String = ""
                                Dim emType As String = ""
                                Dim emValue As String = ""
                                Dim recu As Integer = 0
                                Dim emFlag As Boolean = False

                                i = 0

                                For i = 0 To dupdt.Rows.Count - 1
                                    emEmpNbr = dupdt.Rows(i).Item(0).ToString
                                    emType = dupdt.Rows(i).Item(1).ToString
                                    emValue = dupdt.Rows(i).Item(2).ToString
                                    emFlag = False
                                    For recu = 0 To _importTable.Rows.Count - 1
                                        ' The first row matching all three fields is kept. Later
                                        ' matches are removed as the scan reaches them.
                                        If _importTable.Rows(recu).Item(1).ToString = emEmpNbr _
                                            And _importTable.Rows(recu).Item(2).ToString.ToUpper = emType.ToUpper _
                                            And _importTable.Rows(recu).Item(3).ToString.ToUpper = emValue.ToUpper _
                                                And Not emFlag Then
                                            emFlag = True
                                        Else
                                            If _importTable.Rows(recu).Item(1).ToString = emEmpNbr _
                                                      And _importTable.Rows(recu).Item(2).ToString.ToUpper = emType.ToUpper _
                                                      And _importTable.Rows(recu).Item(3).ToString.ToUpper = emValue.ToUpper _
                                                      And emFlag Then
                                                _importTable.Rows.RemoveAt(recu)
                                                recu = recu - 1
                                            End If
                                            If recu = _importTable.Rows.Count - 1 Then
                                                Exit For
                                            End If
                                        End If

                                    Next
                                Next

                                bResult = True

                            ' Type 36: peEmpNbr and peEmailKey both compare exactly and
                            ' case-sensitively.
                            Case 36

                                ' Two key fields are taken from dupdt columns 0 and 1 and matched
                                ' against _importTable columns 1 and 2, with no upper-casing or
                                ' Replace.
                                Dim peEmpNbr As String = ""
                                Dim peEmailKey As String = ""
                                Dim recp As Integer = 0
                                Dim peFlag As Boolean = False

                                i = 0

                                For i = 0 To dupdt.Rows.Count - 1
                                    peEmpNbr = dupdt.Rows(i).Item(0).ToString
                                    peEmailKey = dupdt.Rows(i).Item(1).ToString

                                    peFlag = False
                                    For recp = 0 To _importTable.Rows.Count - 1
                                        ' Unlike types 27 to 35, neither field is upper-cased
                                        ' here.
                                        If _importTable.Rows(recp).Item(1).ToString = peEmpNbr _
                                            And _importTable.Rows(recp).Item(2).ToString = peEmailKey _
                                                And Not peFlag Then
                                            peFlag = True
                                        Else
                                            If _importTable.Rows(recp).Item(1).ToString = peEmpNbr _
                                                              And _importTable.Rows(recp).Item(2).ToString = peEmailKey _
                                                                And peFlag Then
                                                _importTable.Rows.RemoveAt(recp)
                                                recp = recp - 1
                                            End If
                                            If recp = _importTable.Rows.Count - 1 Then
                                                Exit For
                                            End If
                                        End If

                                    Next
                                Next

                                bResult = True


                            Case 5

                            Case 6

                            Case 7

                            Case 8

                            Case 13


                            Case 14

                            Case 17

                            Case 19


                            Case 31

                            Case 32


                            Case 33


                        End Select
                        ' dupdt refers to the caller's DataTable object, so clearing it also
                        ' empties the caller's table. The local variable is then pointed at a new
                        ' result.
                        dupdt.Rows.Clear()

                        ' Duplicates are recomputed after each pass, so only rows still left in
                        ' the table count.
                        dupdt = GetTableDuplicates(_emImportData, ImportID)

                        ' The refreshed dupdt becomes the key list for the next pass, which runs
                        ' the same case because ImportID is unchanged.
                        If dupdt.Rows.Count > 0 Then
                            bCompleted = False
                        Else
                            ' This is the only normal exit from the While. The value returned is
                            ' then the True set by the case.
                            bCompleted = True
                        End If


                    End While


                End If

            End If


        Catch ex As Exception


        End Try

        ' Any exception is caught and ends the work. The value returned is whatever bResult held
        ' at that moment.
        Return bResult

    End Function


End Module
