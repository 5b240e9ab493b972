' Turns free-form filter text for one grid column into a filter expression string. There is one
' function each for numeric, boolean and date columns. Each function puts dgviewcolumnname on the
' left of every comparison it builds, and returns an empty string when nothing matches or when
' parsing throws. The tests inside a function run one after another and do not stop at the first
' match, so a later match overwrites an earlier result. The OR step runs last and therefore wins
' whenever the text contains OR.
Imports ValnoRa
Imports System.Data.SqlClient
Imports System.Web

Partial Public Class ExtendedDataGridView
    Inherits UserControl

    ''' <summary>
    ''' Builds a numeric filter from operators such as &lt;&gt;, &lt;, &lt;=, &gt;, &gt;=, from IS
    ''' NULL / IS BLANK, from BETWEEN, from IN / NOT IN lists, and from OR-joined pieces.
    ''' </summary>
    Private Function Filtertext_Numeric(ByVal Filtertext As String) As String

        Dim ColumnFilter As String = ""
        Try
            ' A plain number short-circuits every other test and is inserted untrimmed, so "42"
            ' gives "col = 42".
            If IsNumeric(Trim(Filtertext)) Then
                ColumnFilter = String.Format(dgviewcolumnname & " = {0}", Filtertext)
            Else
                ' Substring(0, 2) throws when the trimmed text is shorter than two characters, so
                ' a non-numeric single character such as "x" ends in the Catch and returns "".
                If Trim(Filtertext).Substring(0, 2) Like "<>" Then
                    If IsNumeric(Trim(Filtertext).Substring(2, Len(Trim(Filtertext)) - 2)) Then
                        ' The operator text is kept as typed with no space added, so "<>5" gives
                        ' "(col<>5 OR col IS NULL)"; rows with no value also pass.
                        ColumnFilter = "(" & String.Format(dgviewcolumnname & Filtertext) & " OR " & String.Format(dgviewcolumnname & " IS NULL)")
                    End If

                End If
                ' The "<>" exclusion keeps not-equal text out of this branch even though it starts
                ' with "<".
                If Trim(Filtertext).Substring(0, 1) Like "<" And Trim(Filtertext).ToUpper.Contains("<>") = False Then
                    ' "<=10" gives "col <= 10". If the part after "<=" is not numeric, the
                    ' single-character test sees "=..." and also fails, so the earlier value
                    ' stands.
                    If (Trim(Filtertext).Substring(0, 2) Like "<=") And IsNumeric(Trim(Filtertext).Substring(2, Len(Trim(Filtertext)) - 2)) Then
                        ColumnFilter = String.Format(dgviewcolumnname & " <= {0}", Trim(Filtertext).Substring(2, Len(Trim(Filtertext)) - 2))
                    Else
                        If IsNumeric(Trim(Filtertext).Substring(1, Len(Trim(Filtertext)) - 1)) Then
                            ColumnFilter = String.Format(dgviewcolumnname & " < {0}", Trim(Filtertext).Substring(1, Len(Trim(Filtertext)) - 1))
                        End If
                    End If
                End If

                ' Mirrors the "<" branch: ">=3" gives "col >= 3" and ">3" gives "col > 3".
                If Trim(Filtertext).Substring(0, 1) Like ">" And Trim(Filtertext).ToUpper.Contains("<>") = False Then
                    If (Trim(Filtertext).Substring(0, 2) Like ">=") And IsNumeric(Trim(Filtertext).Substring(2, Len(Trim(Filtertext)) - 2)) Then
                        ColumnFilter = String.Format(dgviewcolumnname & " >= {0}", Trim(Filtertext).Substring(2, Len(Trim(Filtertext)) - 2))
                    Else
                        If IsNumeric(Trim(Filtertext).Substring(1, Len(Trim(Filtertext)) - 1)) Then
                            ColumnFilter = String.Format(dgviewcolumnname & " > {0}", Trim(Filtertext).Substring(1, Len(Trim(Filtertext)) - 1))
                        End If
                    End If
                End If
                ' Only an exact match after trimming counts, and case is ignored through ToUpper.
                If Trim(Filtertext).ToUpper = "IS NULL" Or Trim(Filtertext).ToUpper = "IS BLANK" Then
                    ColumnFilter = String.Format(dgviewcolumnname & " IS NULL")
                End If
                If Trim(Filtertext).ToUpper = "IS NOT NULL" Or Trim(Filtertext).ToUpper = "IS NOT BLANK" Then
                    ColumnFilter = String.Format(dgviewcolumnname & " IS NOT NULL")
                End If

                If Trim(Filtertext).ToUpper.Contains("BETWEEN") Then
                    Dim startindex, endindex As Integer
                    ' InStr is 1-based. For "BETWEEN 5 AND 10", BETWEEN sits at 1, so the start is
                    ' 8; AND sits at 11, so the end is 10. Mid(text, 8, 2) is " 5", which trims to
                    ' "5".
                    startindex = InStr(1, Trim(Filtertext).ToUpper, "BETWEEN", CompareMethod.Text) + 7
                    endindex = InStr(1, Trim(Filtertext).ToUpper, "AND", CompareMethod.Text) - 1
                    Dim num1, num2 As String
                    num1 = ""
                    If endindex > startindex Then
                        num1 = Trim(Mid(Trim(Filtertext), startindex, endindex - startindex))
                    End If
                    ' The second bound runs from just after AND to the end. In the example this is
                    ' Mid(text, 14, 3) = " 10", which trims to "10".
                    startindex = InStr(1, Trim(Filtertext).ToUpper, "AND", CompareMethod.Text) + 3
                    endindex = Len(Trim(Filtertext)) + 1
                    num2 = ""
                    If endindex > startindex Then
                        num2 = Trim(Mid(Trim(Filtertext), startindex, endindex - startindex))
                    End If

                    ' If either bound is empty or not numeric, the previous result is kept.
                    ' Otherwise "BETWEEN 5 AND 10" gives "(col >= 5 AND col <= 10)".
                    If IsNumeric(num1) And IsNumeric(num2) Then
                        ColumnFilter = "(" & String.Format(dgviewcolumnname & " >= {0}", num1) + " AND " + String.Format(dgviewcolumnname & " <= {0}", num2) & ")"

                    End If
                End If

                ' The test looks for the letters IN anywhere together with both parentheses. The
                ' upper-cased text is then appended after the column name without further checks.
                If (Trim(Filtertext).ToUpper.Contains("IN") And Trim(Filtertext).ToUpper.Contains("(") And Trim(Filtertext).ToUpper.Contains(")")) Then
                    If (Trim(Filtertext).ToUpper.Contains("NOT IN")) Then
                        ' "not in (1,2)" gives "(col NOT IN (1,2) OR col IS NULL)".
                        ColumnFilter = "(" & String.Format(dgviewcolumnname & " " & Trim(Filtertext).ToUpper) & " OR " & String.Format(dgviewcolumnname & " IS NULL)")
                    Else
                        ColumnFilter = String.Format(dgviewcolumnname & " " & Trim(Filtertext).ToUpper)
                    End If

                End If

                ' This step runs after every other branch and replaces ColumnFilter with its
                ' parenthesised group. "5 OR 7" gives "(col = 5 OR col = 7)".
                If Trim(Filtertext).ToUpper.Contains("OR") Then

                    Dim ORstringarr() As String

                    ' The separator is matched case-insensitively. The pieces are already
                    ' upper-case and are not trimmed, so they must match the keywords exactly.
                    ORstringarr = Split(Trim(Filtertext).ToUpper, " OR ", , vbTextCompare)
                    ' Split always returns at least one element, so the group is always opened
                    ' here. Text with OR but no " OR " yields one piece, for example "(col = X)".
                    If ORstringarr.Length > 0 Then
                        ColumnFilter = "("
                    End If
                    For i = 0 To ORstringarr.Length - 1
                        If (ORstringarr(i).ToUpper = "IS NULL") Or (ORstringarr(i).ToUpper = "IS BLANK") Then
                            ColumnFilter = ColumnFilter & String.Format(dgviewcolumnname & " IS NULL ") & " OR "
                        ElseIf (ORstringarr(i).ToUpper = "IS NOT NULL") Or (ORstringarr(i).ToUpper = "IS NOT BLANK") Then
                            ColumnFilter = ColumnFilter & String.Format(dgviewcolumnname & " IS NOT NULL ") & " OR "

                        Else
                            ' Operator pieces are appended after the column name and a space, so
                            ' "<=3" becomes "col <=3".
                            If Mid(Trim(ORstringarr(i)), 1, 2) = ">=" Then            'Checking the operator >=
                                ColumnFilter = ColumnFilter & String.Format(dgviewcolumnname & " {0}", ORstringarr(i)) & " OR "
                            ElseIf Mid(Trim(ORstringarr(i)), 1, 2) = "<=" Then        ' Checking the operator <=
                                ColumnFilter = ColumnFilter & String.Format(dgviewcolumnname & " {0}", ORstringarr(i)) & " OR "
                            ElseIf Mid(Trim(ORstringarr(i)), 1, 2) = "<>" Then
                                ColumnFilter = ColumnFilter & String.Format(dgviewcolumnname & " {0}", ORstringarr(i)) & " OR "
                            ElseIf Mid(Trim(ORstringarr(i)), 1, 1) = ">" Then
                                ColumnFilter = ColumnFilter & String.Format(dgviewcolumnname & " {0}", ORstringarr(i)) & " OR "
                            ElseIf Mid(Trim(ORstringarr(i)), 1, 1) = "<" Then
                                ColumnFilter = ColumnFilter & String.Format(dgviewcolumnname & " {0}", ORstringarr(i)) & " OR "
                            ElseIf Trim(ORstringarr(i)).Contains("(") Then
                                ColumnFilter = ColumnFilter & String.Format(dgviewcolumnname & " {0}", Trim(ORstringarr(i))) & " OR "
                            Else
                                ' Any other piece becomes an equality test.
                                ColumnFilter = ColumnFilter & String.Format(dgviewcolumnname & " = {0}", ORstringarr(i)) & " OR "
                            End If

                        End If

                    Next
                    ' Drops the trailing " OR " (four characters) left by the last piece.
                    If Len(ColumnFilter) > 0 Then
                        ColumnFilter = Mid(ColumnFilter, 1, Len(ColumnFilter) - 4)
                    End If
                    If Len(ColumnFilter) > 0 Then
                        ColumnFilter = ColumnFilter & ")"
                    End If
                End If

            End If
        Catch ex As Exception

            ' Any exception during parsing yields an empty filter.
            ColumnFilter = ""
        End Try
        Return ColumnFilter
    End Function
    ''' <summary>
    ''' Builds an equality test against True or False from text containing TRUE, FALSE, 1 or 0.
    ''' </summary>
    Private Function FilterText_Boolean(ByVal FilterText As String) As String

        Dim ColumnFilter As String = ""
        Try
            If Trim(FilterText).ToUpper.Contains("TRUE") Or Trim(FilterText).ToUpper.Contains("1") Then
                ColumnFilter = String.Format(dgviewcolumnname & " = {0}", "True")
            End If

            ' This test runs after the True test and overwrites it, so "10", which contains both 1
            ' and 0, gives "col = False".
            If Trim(FilterText).ToUpper.Contains("FALSE") Or Trim(FilterText).ToUpper.Contains("0") Then
                ColumnFilter = String.Format(dgviewcolumnname & " = {0}", "False")
            End If
        Catch ex As Exception
            ColumnFilter = ""
        End Try
        Return ColumnFilter
    End Function

    ''' <summary>
    ''' Builds a date filter with the same grammar as the numeric version. Each date literal is
    ''' quoted and given a midnight time.
    ''' </summary>
    Private Function FilterText_Date(ByVal FilterText As String) As String
        Dim ColumnFilter As String = ""
        ' The time is appended to every date literal, so "= 'd 00:00:00'" compares against
        ' midnight of that day.
        Dim StartTime = " 00:00:00"
        Try
            If IsDate(FilterText) Then
                ' Unlike the numeric version, the IS NULL, BETWEEN, IN and OR steps below sit
                ' outside this Else. They therefore still run even when the whole text is a date.
                ColumnFilter = String.Format(dgviewcolumnname & " = '{0}'", FilterText & StartTime)
            Else
                ' As in the numeric version, text shorter than two characters that is not a date
                ' throws here and returns "".
                If Trim(FilterText).Substring(0, 2) Like "<>" Then
                    If IsDate(Trim(FilterText).Substring(2, Len(Trim(FilterText)) - 2)) Then
                        ' "<>d" gives "(col <> 'd 00:00:00' OR col IS NULL)", with the date
                        ' trimmed and quoted.
                        ColumnFilter = "(" & String.Format(dgviewcolumnname & " <> '{0}'", Trim(FilterText).Substring(2, Len(Trim(FilterText)) - 2) & StartTime) & " OR " & String.Format(dgviewcolumnname & " IS NULL)")
                    End If

                End If


                If Trim(FilterText).Substring(0, 1) Like "<" And Trim(FilterText).ToUpper.Contains("<>") = False Then
                    If (Trim(FilterText).Substring(0, 2) Like "<=") And IsDate(Trim(FilterText).Substring(2, Len(Trim(FilterText)) - 2)) Then
                        ' "<=d" gives "col <= 'd 00:00:00'". A bare "<d" falls through to the
                        ' single-character test.
                        ColumnFilter = String.Format(dgviewcolumnname & " <= '{0}'", Trim(FilterText).Substring(2, Len(Trim(FilterText)) - 2) & StartTime)
                    Else

                        If IsDate(Trim(FilterText).Substring(1, Len(Trim(FilterText)) - 1)) Then
                            ColumnFilter = String.Format(dgviewcolumnname & " < '{0}'", Trim(FilterText).Substring(1, Len(Trim(FilterText)) - 1) & StartTime)
                        End If
                    End If
                End If

                If Trim(FilterText).Substring(0, 1) Like ">" And Trim(FilterText).ToUpper.Contains("<>") = False Then
                    If (Trim(FilterText).Substring(0, 2) Like ">=") And IsDate(Trim(FilterText).Substring(2, Len(Trim(FilterText)) - 2)) Then
                        ColumnFilter = String.Format(dgviewcolumnname & " >= '{0}'", Trim(FilterText).Substring(2, Len(Trim(FilterText)) - 2) & StartTime)
                    Else
                        If IsDate(Trim(FilterText).Substring(1, Len(Trim(FilterText)) - 1)) Then
                            ColumnFilter = String.Format(dgviewcolumnname & " > '{0}'", Trim(FilterText).Substring(1, Len(Trim(FilterText)) - 1) & StartTime)
                        End If
                    End If
                End If

            End If

            ' These exact-match keyword tests run for every input, after the operator tests.
            If Trim(FilterText).ToUpper = "IS NULL" Or Trim(FilterText).ToUpper = "IS BLANK" Then
                ColumnFilter = String.Format(dgviewcolumnname & " IS NULL")
            End If
            If Trim(FilterText).ToUpper = "IS NOT NULL" Or Trim(FilterText).ToUpper = "IS NOT BLANK" Then
                ColumnFilter = String.Format(dgviewcolumnname & " IS NOT NULL")
            End If
            If Trim(FilterText).ToUpper.Contains("BETWEEN") Then
                Dim startindex, endindex As Integer
                ' Uses the same index arithmetic as the numeric BETWEEN, but both bounds must pass
                ' IsDate. Each bound is then quoted with the midnight suffix.
                startindex = InStr(1, Trim(FilterText).ToUpper, "BETWEEN", CompareMethod.Text) + 7
                endindex = InStr(1, Trim(FilterText).ToUpper, "AND", CompareMethod.Text) - 1
                Dim num1, num2 As String
                num1 = ""
                If endindex > startindex Then
                    num1 = Trim(Mid(Trim(FilterText), startindex, endindex - startindex))
                End If
                startindex = InStr(1, Trim(FilterText).ToUpper, "AND", CompareMethod.Text) + 3
                endindex = Len(Trim(FilterText)) + 1
                num2 = ""
                If endindex > startindex Then
                    num2 = Trim(Mid(Trim(FilterText), startindex, endindex - startindex))
                End If

                If IsDate(num1) And IsDate(num2) Then
                    ColumnFilter = "(" & String.Format(dgviewcolumnname & " >= '{0}'", num1 & StartTime) + " AND " + String.Format(dgviewcolumnname & " <= '{0}'", num2 & StartTime) & ")"
                End If

            End If
            If (Trim(FilterText).ToUpper.Contains("IN") And Trim(FilterText).ToUpper.Contains("(") And Trim(FilterText).ToUpper.Contains(")")) Then
                If (Trim(FilterText).ToUpper.Contains("NOT IN")) Then
                    ' Keeps the text up to and including the first "(", in its original case, for
                    ' example "col NOT IN (".
                    ColumnFilter = String.Format(dgviewcolumnname) & " " & Mid(Trim(FilterText), 1, InStr(Trim(FilterText), "(", CompareMethod.Binary))
                    Dim inarrstr() As String
                    ' Takes the text from just after "(" up to, but not including, the last
                    ' character, assuming that character is ")". The result is split on commas.
                    inarrstr = Split(Trim(Mid(Trim(FilterText), InStr(Trim(FilterText.ToUpper), "(", CompareMethod.Binary) + 1, Len(Trim(FilterText)) - InStr(Trim(FilterText.ToUpper), "(", CompareMethod.Binary) - 1)), ",", , vbTextCompare)
                    For i As Integer = 0 To inarrstr.Length - 1
                        If IsDate(Trim(inarrstr(i))) Then
                            ' Elements that are not dates are skipped. Kept elements are appended
                            ' untrimmed, each followed by the time, a closing quote and " , ".
                            ColumnFilter = ColumnFilter & "'" + inarrstr(i) + StartTime + "' , "
                        End If
                    Next
                    If Len(ColumnFilter) > 0 Then
                        ' Removes the three-character " , " after the last element and keeps its
                        ' closing quote.
                        ColumnFilter = Mid(ColumnFilter, 1, Len(ColumnFilter) - 3)
                    End If
                    ' For two dates d1 and d2 the result is "(col NOT IN ('d1 00:00:00', ' d2
                    ' 00:00:00') OR col IS NULL)".
                    ColumnFilter = "(" & ColumnFilter & ")" + " OR " & String.Format(dgviewcolumnname & " IS NULL)")
                Else
                    ColumnFilter = String.Format(dgviewcolumnname) & " " & Mid(Trim(FilterText), 1, InStr(Trim(FilterText), "(", CompareMethod.Binary))
                    Dim inarrstr() As String
                    inarrstr = Split(Trim(Mid(Trim(FilterText), InStr(Trim(FilterText.ToUpper), "(", CompareMethod.Binary) + 1, Len(Trim(FilterText)) - InStr(Trim(FilterText.ToUpper), "(", CompareMethod.Binary) - 1)), ",", , vbTextCompare)
                    For i As Integer = 0 To inarrstr.Length - 1
                        If IsDate(Trim(inarrstr(i))) Then
                            ColumnFilter = ColumnFilter & "'" + inarrstr(i) + StartTime + "' , "
                        End If
                    Next
                    If Len(ColumnFilter) > 0 Then
                        ColumnFilter = Mid(ColumnFilter, 1, Len(ColumnFilter) - 3)
                    End If
                    ' Closes the list of the plain IN form, giving "col IN ('d1 00:00:00', ...)".
                    ColumnFilter = ColumnFilter & ")"
                End If

            End If

            If Trim(FilterText).ToUpper.Contains("OR") Then
                Dim ORstringarr() As String

                ' As in the numeric version, this step replaces any earlier result with a
                ' parenthesised group.
                ORstringarr = Split(Trim(FilterText).ToUpper, " OR ", , vbTextCompare)
                If ORstringarr.Length > 0 Then
                    ColumnFilter = "("
                End If
                For i = 0 To ORstringarr.Length - 1
                    If (ORstringarr(i).ToUpper = "IS NULL") Or (ORstringarr(i).ToUpper = "IS BLANK") Then
                        ColumnFilter = ColumnFilter & String.Format(dgviewcolumnname & " IS NULL ") & " OR "
                    ElseIf (ORstringarr(i).ToUpper = "IS NOT NULL") Or (ORstringarr(i).ToUpper = "IS NOT BLANK") Then
                        ColumnFilter = ColumnFilter & String.Format(dgviewcolumnname & " IS NOT NULL ") & " OR "

                    Else
                        ' " " plus StartTime puts two spaces between the date and the time inside
                        ' the quotes.
                        If IsDate(ORstringarr(i)) Then
                            ColumnFilter = ColumnFilter & String.Format(dgviewcolumnname & " = '{0}'", ORstringarr(i) + " " + StartTime) + " OR "
                        Else
                            ' Pieces that are neither null keywords nor dates are dropped from the
                            ' group.
                            ColumnFilter = ColumnFilter + ""
                        End If

                    End If
                Next
                ' If no piece was kept, the string is only "(", and Mid with a length of -3
                ' throws. The Catch then returns "".
                If Len(ColumnFilter) > 0 Then
                    ColumnFilter = Mid(ColumnFilter, 1, Len(ColumnFilter) - 4)
                End If
                If Len(ColumnFilter) > 0 Then
                    ColumnFilter = ColumnFilter & ")"
                End If
            End If

        Catch ex As Exception
            ' Any exception during parsing yields an empty filter.
            ColumnFilter = ""
        End Try


        Return ColumnFilter
    End Function

End Class
