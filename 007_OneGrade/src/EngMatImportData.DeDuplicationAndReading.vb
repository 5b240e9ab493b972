' Removes duplicate rows from the form's mdt table for selected import types, and reads an import
' source, either a CSV file or a SQL Server table or view, into a DataTable whose columns are all
' strings named from ImportSpec. De-duplication takes a table of duplicated key values (dupdt),
' shows it in DataGridView1, and with the user's consent deletes every later copy of each key from
' mdt. It then asks GetTableDuplicates again and repeats until none are found. Both readers put a
' row-numbering ID column first, and they share the progress bar and label with the rest of the
' form. QuoteMultiPartName bracket-quotes the SQL source name before it is spliced into the query
' text.
Imports System.Data.SqlClient
Partial Public Class EngMatImportData
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Returns True only when the user accepted de-duplication and at least one pass finished. It
    ''' returns False for unlisted import IDs, an empty dupdt or a Cancel. Key values are read from
    ''' dupdt column j and compared with mdt column j+1, except where a case says otherwise, so mdt
    ''' column 0 is never compared.
    ''' </summary>
    Function DeDuplicateImportData(dupdt As DataTable, ImportID As Integer) As Boolean
        ' Default result, kept by every early exit below.
        DeDuplicateImportData = False

        Try
            '// only want to create dup lists for these import types
            If ImportID <> 9 And ImportID <> 10 And ImportID <> 11 _
            And ImportID <> 12 And ImportID <> 4 _
            And ImportID <> 15 And ImportID <> 16 _
            And ImportID <> 18 And ImportID <> 20 _
            Then
                ' For an unlisted import ID the function returns False without touching the grid
                ' or the label.
                Exit Function
            End If

            ' No duplicates means nothing to show and nothing to ask, so the result stays False.
            If dupdt.Rows.Count = 0 Then Exit Function

            ' The user sees the duplicated key values themselves, not the full mdt rows, before
            ' deciding.
            DataGridView1.DataSource = dupdt
            DataGridView1.Visible = True
            Call UpdateRowcount()
            lblImportInformation.Visible = True
            lblImportInformation.Text = "There are duplicated records in the datasource.  Please see below for details."
            lblImportInformation.ForeColor = Color.DarkRed

            Dim i As Integer = 0
            '// ask the user if they want to remove the duplicates
            If MsgBox("The import found some duplicated records.  To remove the duplicated records (where a record has a duplicate, the first record will be kept) and continue, press OK, else press Cancel.", MsgBoxStyle.Information + MsgBoxStyle.OkCancel) = MsgBoxResult.Ok Then

                lblImportInformation.Text = "De-duplicating.  This may take a few minutes"
                lblImportInformation.ForeColor = Color.DarkGreen
                ' The wait cursor is reset after the loop on success, or in the Catch on failure.
                Windows.Forms.Cursor.Current = Cursors.WaitCursor

                Dim recount As Boolean = False

                '// de-duplicating is a relatively time consuming thing, and several runthroughs can be required 
                '// as for each dt row, each record is checked.
                'BUT 1) not ALL records are checked: it stops checking when it finds a match (assuming loading info is the same for dup records, that's ok)
                'BUT BUT 2) each time it removes a dup, it changes the possible combination of records the next item in the data must be checked against
                'BUT BUT BUT 3) i executes ONCE per record to be monitored, k executes for every combination of records coming from dt.  This could get to be half the dataset (or more for more complex imports) x the number of records in the datasource.

                '// SoooOOoo as we remove a dup, in another run through that record might become a dup.
                'And again until no dups are found.  Dropping through rather than specifically coding for it.

                '// we need to do this repeatedly until all duplicates are removed, so sub this bit.
                Do Until recount = True

                    ' Each case holds one import layout's key fields. Every case uses the same
                    ' keep-first scan: the first mdt row matching a dupdt key sets paststart, and
                    ' each later match is deleted.
                    Select Case ImportID


                        Case 9 '//administrator Levels

                            Dim Fld1 As String = "" '//name
                            Dim Fld2 As String = "" '//Number
                            Dim k As Integer = 0
                            Dim paststart As Boolean = False
                            i = 0
                            ' Worked example: if key ("A","1") sits at mdt rows 2, 5 and 7, row 2
                            ' is kept. Row 5 is removed, and the old row 7 moves to index 6, where
                            ' it is found and removed on the next step.
                            For i = 0 To dupdt.Rows.Count - 1

                                Fld1 = dupdt.Rows(i)(0).ToString
                                Fld2 = dupdt.Rows(i)(1).ToString

                                paststart = False
                                ' VB evaluates the For upper bound once, so after deletions k
                                ' could run past the shrinking table. The check at the end of the
                                ' body stops the scan at the current last row.
                                For k = 0 To mdt.Rows.Count - 1
                                    If mdt.Rows(k)(1).ToString = Fld1 _
                                    And mdt.Rows(k)(2).ToString = Fld2 _
                                    And Not paststart Then
                                        paststart = True

                                    ElseIf mdt.Rows(k)(1).ToString = Fld1 _
                                    And mdt.Rows(k)(2).ToString = Fld2 _
                                    And paststart Then
                                        ' Stepping k back one makes the next iteration look at the
                                        ' row that slid into the deleted position, so adjacent
                                        ' duplicates are not skipped.
                                        mdt.Rows.RemoveAt(k)
                                        k = k - 1
                                    End If

                                    ' Exits as soon as the last existing row has been examined.
                                    ' This also covers the case where the row just deleted was the
                                    ' final one, leaving k equal to the new last index.
                                    If k = mdt.Rows.Count - 1 Then
                                        Exit For
                                    End If
                                Next
                            Next
                            DeDuplicateImportData = True

                        Case 10

                            Dim Fld1 As String = "" '// EstablishmentName
                            Dim Fld2 As String = "" '// EstablishmentNumber
                            Dim Fld3 As String = "" '// EstablishmentTypeName
                            Dim Fld4 As String = "" '// AdministratorLevelName
                            Dim Fld5 As String = "" '// AdministratorLevelNumber
                            Dim Fld6 As String = "" '// StartDate
                            Dim Fld7 As String = "" '// EndDate
                            Dim k As Integer = 0
                            Dim paststart As Boolean = False
                            i = 0
                            For i = 0 To dupdt.Rows.Count - 1

                                Fld1 = dupdt.Rows(i)(0).ToString
                                Fld2 = dupdt.Rows(i)(1).ToString
                                Fld3 = dupdt.Rows(i)(2).ToString
                                Fld4 = dupdt.Rows(i)(3).ToString
                                Fld5 = dupdt.Rows(i)(4).ToString
                                ' A date value that ends in " 00:00:00" compares equal to the same
                                ' text without a time part, so a DateTime-typed and a date-only
                                ' source match.
                                Fld6 = Replace(dupdt.Rows(i)(5).ToString, " 00:00:00", "") 'stripping the time data just in case
                                Fld7 = Replace(dupdt.Rows(i)(6).ToString, " 00:00:00", "") 'stripping the time data just in case

                                paststart = False
                                For k = 0 To mdt.Rows.Count - 1

                                    ' The dates sit at mdt columns 8 and 10, not 6 and 7. mdt
                                    ' columns 6, 7 and 9 play no part in the match.
                                    If mdt.Rows(k)(1).ToString = Fld1 _
                                        And mdt.Rows(k)(2).ToString = Fld2 _
                                        And mdt.Rows(k)(3).ToString = Fld3 _
                                        And mdt.Rows(k)(4).ToString = Fld4 _
                                        And mdt.Rows(k)(5).ToString = Fld5 _
                                        And Replace(mdt.Rows(k)(8).ToString, " 00:00:00", "") = Fld6 _
                                        And Replace(mdt.Rows(k)(10).ToString, " 00:00:00", "") = Fld7 _
                                        And Not paststart Then
                                        paststart = True

                                    ElseIf mdt.Rows(k)(1).ToString = Fld1 _
                                        And mdt.Rows(k)(2).ToString = Fld2 _
                                        And mdt.Rows(k)(3).ToString = Fld3 _
                                        And mdt.Rows(k)(4).ToString = Fld4 _
                                        And mdt.Rows(k)(5).ToString = Fld5 _
                                        And Replace(mdt.Rows(k)(8).ToString, " 00:00:00", "") = Fld6 _
                                        And Replace(mdt.Rows(k)(10).ToString, " 00:00:00", "") = Fld7 _
                                        And paststart Then
                                        mdt.Rows.RemoveAt(k)
                                        k = k - 1
                                    End If

                                    If k = mdt.Rows.Count - 1 Then
                                        Exit For
                                    End If
                                Next
                            Next
                            DeDuplicateImportData = True

                        Case 11 '//Admin Areas

                            Dim Fld1 As String = "" '//AdminiStratorLevelName
                            Dim Fld2 As String = "" '//AdministratorLevelNumber
                            Dim Fld3 As String = "" '//AdministratorAreaName
                            Dim Fld4 As String = "" '//AdministratorAreaNumber
                            Dim Fld5 As String = "" '//AdministratorAreaAbbreviation
                            Dim Fld6 As String = "" '// StartDate

                            Dim k As Integer = 0
                            Dim paststart As Boolean = False
                            i = 0
                            For i = 0 To dupdt.Rows.Count - 1

                                Fld1 = dupdt.Rows(i)(0).ToString
                                Fld2 = dupdt.Rows(i)(1).ToString
                                Fld3 = dupdt.Rows(i)(2).ToString
                                Fld4 = dupdt.Rows(i)(3).ToString
                                Fld5 = dupdt.Rows(i)(4).ToString
                                Fld6 = Replace(dupdt.Rows(i)(5).ToString, " 00:00:00", "") 'stripping the time data just in case

                                paststart = False
                                For k = 0 To mdt.Rows.Count - 1

                                    ' Only the area name, number and abbreviation (mdt columns 3
                                    ' to 5) compare without regard to case. The level fields and
                                    ' the start date must match exactly.
                                    If mdt.Rows(k)(1).ToString = Fld1 _
                                        And mdt.Rows(k)(2).ToString = Fld2 _
                                        And mdt.Rows(k)(3).ToString.ToUpper = Fld3.ToUpper _
                                        And mdt.Rows(k)(4).ToString.ToUpper = Fld4.ToUpper _
                                        And mdt.Rows(k)(5).ToString.ToUpper = Fld5.ToUpper _
                                        And Replace(mdt.Rows(k)(6).ToString, " 00:00:00", "") = Fld6 _
                                        And Not paststart Then
                                        paststart = True

                                    ElseIf mdt.Rows(k)(1).ToString = Fld1 _
                                        And mdt.Rows(k)(2).ToString = Fld2 _
                                        And mdt.Rows(k)(3).ToString.ToUpper = Fld3.ToUpper _
                                        And mdt.Rows(k)(4).ToString.ToUpper = Fld4.ToUpper _
                                        And mdt.Rows(k)(5).ToString.ToUpper = Fld5.ToUpper _
                                        And Replace(mdt.Rows(k)(6).ToString, " 00:00:00", "") = Fld6 _
                                       And paststart Then
                                        mdt.Rows.RemoveAt(k)
                                        k = k - 1
                                    End If

                                    If k = mdt.Rows.Count - 1 Then
                                        Exit For
                                    End If
                                Next
                            Next
                            DeDuplicateImportData = True

                        Case 4 '// establishemnt levels

                            Dim Fld1 As String = "" '//name
                            Dim Fld2 As String = "" '//Number
                            Dim k As Integer = 0
                            Dim paststart As Boolean = False
                            i = 0
                            For i = 0 To dupdt.Rows.Count - 1

                                Fld1 = dupdt.Rows(i)(0).ToString
                                Fld2 = dupdt.Rows(i)(1).ToString

                                paststart = False
                                For k = 0 To mdt.Rows.Count - 1
                                    ' Same two-key, case-sensitive match as case 9 against mdt
                                    ' columns 1 and 2.
                                    If mdt.Rows(k)(1).ToString = Fld1 _
                                        And mdt.Rows(k)(2).ToString = Fld2 _
                                        And Not paststart Then
                                        paststart = True

                                    ElseIf mdt.Rows(k)(1).ToString = Fld1 _
                                        And mdt.Rows(k)(2).ToString = Fld2 _
                                        And paststart Then
                                        mdt.Rows.RemoveAt(k)
                                        k = k - 1
                                    End If

                                    If k = mdt.Rows.Count - 1 Then
                                        Exit For
                                    End If
                                Next
                            Next
                            DeDuplicateImportData = True

                        Case 12 '// establishment types

                            Dim Fld1 As String = "" '//name
                            Dim Fld2 As String = "" '//Number
                            Dim Fld3 As String = "" '//Forvus ID
                            Dim k As Integer = 0
                            Dim paststart As Boolean = False
                            i = 0
                            For i = 0 To dupdt.Rows.Count - 1

                                Fld1 = dupdt.Rows(i)(0).ToString
                                Fld2 = dupdt.Rows(i)(1).ToString
                                Fld3 = dupdt.Rows(i)(2).ToString

                                paststart = False
                                For k = 0 To mdt.Rows.Count - 1
                                    ' Three keys must all match exactly. A row that differs in the
                                    ' third key is kept even when name and number repeat.
                                    If mdt.Rows(k)(1).ToString = Fld1 _
                                    And mdt.Rows(k)(2).ToString = Fld2 _
                                    And mdt.Rows(k)(3).ToString = Fld3 _
                                    And Not paststart Then
                                        paststart = True

                                    ElseIf mdt.Rows(k)(1).ToString = Fld1 _
                                   And mdt.Rows(k)(2).ToString = Fld2 _
                                   And mdt.Rows(k)(3).ToString = Fld3 _
                                    And paststart Then
                                        mdt.Rows.RemoveAt(k)
                                        k = k - 1
                                    End If

                                    If k = mdt.Rows.Count - 1 Then
                                        Exit For
                                    End If
                                Next
                            Next
                            DeDuplicateImportData = True

                        Case 15 '// English and Maths

                            Dim Fld1 As String = "" '//URN
                            Dim Fld2 As String = "" '//UCI
                            Dim k As Integer = 0
                            Dim paststart As Boolean = False
                            i = 0
                            For i = 0 To dupdt.Rows.Count - 1

                                ' First pass: URN alone, lower-cased, against mdt column 1. A
                                ' blank URN is skipped, so rows with no URN are never removed as
                                ' duplicates of each other.
                                Fld1 = dupdt.Rows(i)(0).ToString.ToLower

                                paststart = False
                                ' The row count is captured before deletions. The exit check below
                                ' keeps k inside the table as it shrinks.
                                Dim icount As Integer = mdt.Rows.Count

                                If Len(Fld1) > 0 Then
                                    For k = 0 To icount - 1
                                        If mdt.Rows(k)(1).ToString.ToLower = Fld1 _
                                        And Not paststart Then
                                            paststart = True

                                        ElseIf mdt.Rows(k)(1).ToString.ToLower = Fld1 _
                                       And paststart Then
                                            mdt.Rows.RemoveAt(k)
                                            k = k - 1
                                        End If

                                        If k = mdt.Rows.Count - 1 Then
                                            Exit For
                                        End If
                                    Next
                                End If
                            Next

                            paststart = False
                            i = 0
                            ' Second, separate pass on UCI (dupdt column 1 against mdt column 2).
                            ' A row kept by the URN pass can still be removed here if its UCI
                            ' repeats an earlier row's UCI.
                            For i = 0 To dupdt.Rows.Count - 1
                                Fld2 = dupdt.Rows(i)(1).ToString.ToLower
                                paststart = False
                                Dim icount As Integer = mdt.Rows.Count

                                If Len(Fld2) > 0 Then
                                    For k = 0 To icount - 1

                                        If mdt.Rows(k)(2).ToString.ToLower = Fld2 _
                                            And Not paststart Then
                                            paststart = True

                                        ElseIf mdt.Rows(k)(2).ToString.ToLower = Fld2 _
                                            And paststart Then
                                            mdt.Rows.RemoveAt(k)
                                            k = k - 1
                                        End If

                                        If k = mdt.Rows.Count - 1 Then
                                            Exit For
                                        End If
                                    Next
                                End If
                            Next
                            DeDuplicateImportData = True

                        Case 16 '// Staff Professional Status

                            Dim Fld1 As String = "" '//name
                            Dim Fld2 As String = "" '//abbrev
                            Dim k As Integer = 0
                            Dim paststart As Boolean = False
                            i = 0
                            For i = 0 To dupdt.Rows.Count - 1

                                Fld1 = dupdt.Rows(i)(0).ToString
                                Fld2 = dupdt.Rows(i)(1).ToString

                                paststart = False
                                For k = 0 To mdt.Rows.Count - 1
                                    ' The abbreviation is matched against mdt column 3, not column
                                    ' 2, so mdt column 2 is ignored for this import.
                                    If mdt.Rows(k)(1).ToString = Fld1 _
                                        And mdt.Rows(k)(3).ToString = Fld2 _
                                        And Not paststart Then
                                        paststart = True

                                    ElseIf mdt.Rows(k)(1).ToString = Fld1 _
                                        And mdt.Rows(k)(3).ToString = Fld2 _
                                        And paststart Then
                                        mdt.Rows.RemoveAt(k)
                                        k = k - 1
                                    End If

                                    If k = mdt.Rows.Count - 1 Then
                                        Exit For
                                    End If
                                Next
                            Next
                            DeDuplicateImportData = True

                        Case 18 '// Staff Details

                            Dim Fld1 As String = "" '//Name
                            Dim Fld2 As String = "" '//Number
                            Dim Fld3 As String = "" '//relationship
                            Dim k As Integer = 0
                            Dim paststart As Boolean = False
                            i = 0
                            For i = 0 To dupdt.Rows.Count - 1

                                Fld1 = dupdt.Rows(i)(0).ToString
                                Fld2 = dupdt.Rows(i)(1).ToString
                                Fld3 = dupdt.Rows(i)(2).ToString

                                paststart = False
                                For k = 0 To mdt.Rows.Count - 1
                                    ' Exact match on all three key fields in mdt columns 1 to 3.
                                    If mdt.Rows(k)(1).ToString = Fld1 _
                                        And mdt.Rows(k)(2).ToString = Fld2 _
                                        And mdt.Rows(k)(3).ToString = Fld3 _
                                    And Not paststart Then
                                        paststart = True

                                    ElseIf mdt.Rows(k)(1).ToString = Fld1 _
                                        And mdt.Rows(k)(2).ToString = Fld2 _
                                        And mdt.Rows(k)(3).ToString = Fld3 _
                                   And paststart Then
                                        mdt.Rows.RemoveAt(k)
                                        k = k - 1
                                    End If

                                    If k = mdt.Rows.Count - 1 Then
                                        Exit For
                                    End If
                                Next
                            Next
                            DeDuplicateImportData = True

                        Case 20 '//Staff Qualifications

                            Dim Fld1 As String = "" '//Name
                            Dim Fld2 As String = "" '//number
                            Dim Fld3 As String = "" '//Abbreviation

                            Dim k As Integer = 0
                            Dim paststart As Boolean = False
                            i = 0
                            For i = 0 To dupdt.Rows.Count - 1

                                Fld1 = dupdt.Rows(i)(0).ToString
                                Fld2 = dupdt.Rows(i)(1).ToString
                                Fld3 = dupdt.Rows(i)(2).ToString

                                paststart = False
                                For k = 0 To mdt.Rows.Count - 1
                                    ' Exact match on all three key fields in mdt columns 1 to 3,
                                    ' as for case 18.
                                    If mdt.Rows(k)(1).ToString = Fld1 _
                                        And mdt.Rows(k)(2).ToString = Fld2 _
                                        And mdt.Rows(k)(3).ToString = Fld3 _
                                        And Not paststart Then
                                        paststart = True

                                    ElseIf mdt.Rows(k)(1).ToString = Fld1 _
                                        And mdt.Rows(k)(2).ToString = Fld2 _
                                        And mdt.Rows(k)(3).ToString = Fld3 _
                                        And paststart Then
                                        mdt.Rows.RemoveAt(k)
                                        k = k - 1
                                    End If

                                    If k = mdt.Rows.Count - 1 Then
                                        Exit For
                                    End If
                                Next
                            Next
                            DeDuplicateImportData = True


                    End Select


                    ' Removing rows can change what counts as duplicated, so the duplicate list is
                    ' rebuilt from the current mdt. The loop ends only when GetTableDuplicates
                    ' returns no rows.
                    dupdt.Rows.Clear()
                    '// Unf there are dups, repeat.  otherwise exit.
                    dupdt = GetTableDuplicates(mdt, ImportID)
                    If dupdt.Rows.Count > 0 Then
                        recount = False
                    Else
                        recount = True
                    End If

                Loop

                Windows.Forms.Cursor.Current = Cursors.Default

            Else
                ' On Cancel, mdt is left untouched and the grid keeps showing the duplicates.
                DeDuplicateImportData = False

            End If

        Catch ex As Exception
            ' The exception is swallowed. The function returns whatever result was last assigned:
            ' False before the first pass completes, True after.
            Windows.Forms.Cursor.Current = Cursors.Default
        End Try
    End Function

    ''' <summary>
    ''' Opens, reads and inserts data from a CSV file to a 
    ''' DataTable/AcadReg
    ''' </summary>
    ''' <param name="strFilePathandName">Full path and name og csv file.</param>
    ''' <returns>A datatable containing the data</returns>
    ''' <remarks></remarks>
    Private Function ReadCSVFile(strFilePathandName As String,
                                 AcademicYearIDcsv As String,
                                 ImportSpec As List(Of List(Of String))) As DataTable

        ' The CSV read moves the progress bar from 20 to about 40 in proportion to records read.
        ' It returns a table with an ID column followed by one column per field, named from
        ' ImportSpec.
        Dim ProgressBarValue As Integer = 20 '// remaining progress to report on import
        Dim iProgressBarExisting As Integer = 0 ' existing progress on progress bar

        '// need to decide on how to display progress bar based on file length
        '// if PS only a few hundred lines, many thousand lines for long assessment files,
        '// part of the import is in the row insert (as each row loaded) so can use the total length
        Dim lngFileLength As Integer
        Try
            ' Reading every line only to count them gives the progress scale. The count includes
            ' the header line. If the read fails, 20000 lines are assumed so progress still
            ' advances.
            lngFileLength = System.IO.File.ReadAllLines(strFilePathandName).Length
        Catch ex As Exception
            lngFileLength = 20000 '// a default value
        End Try


        lblProgressBar.Text = "Reading File."


        Dim FieldsCount As Integer = ImportSpec.Count - 1

        '//  Build the DataTable that will be returned
        Dim dt As DataTable

        '// Opens the CSV file
        Dim lngStart As Integer = 1 '// skips the header row
        ' TextFieldParser splits on commas but keeps quoted fields that contain commas as one
        ' value.
        Dim mTextFileParser As New Microsoft.VisualBasic.FileIO.TextFieldParser(strFilePathandName)
        mTextFileParser.TextFieldType = FileIO.FieldType.Delimited
        mTextFileParser.SetDelimiters(",")
        dt = Nothing
        ' Any exception while handling one record closes the file and goes on to the caller, which
        ' shows it and stops the import.
        Do Until mTextFileParser.EndOfData
            Dim mNewRow As DataRow
            Dim strRowArray() As String
            Dim LowerBound As Integer
            Dim UpperBound As Integer
            Dim i, icolumncount As Integer

            Try
                '//  Read current, set value of each column in current row
                '//  into corresponding column in insertCMD()ataRow returned by
                '//  ParseNextLine
                strRowArray = mTextFileParser.ReadFields
                ' A Nothing record is skipped without advancing lngStart, so IDs stay consecutive
                ' over real records.
                If Not strRowArray Is Nothing Then

                    '//  Build DataTable
                    If dt Is Nothing Then

                        ' The table is built from the first record, so its field count fixes the
                        ' columns. A later record with more fields throws. One with fewer fields
                        ' leaves the remaining columns DBNull.
                        dt = New DataTable("TextFileTable")
                        ' The ID column holds the record's sequence number. It is never taken from
                        ' the file.
                        Dim mColumn As New DataColumn
                        With mColumn
                            .DataType = System.Type.GetType("System.String")
                            .ColumnName = "ID"
                            .Caption = "ID"
                            .ReadOnly = True
                            .Unique = False
                        End With
                        'Add the column to the table TextFileTable
                        dt.Columns.Add(mColumn)

                        ' GetUpperBound gives the field count minus one, so a 5-field first record
                        ' yields 4, and the loop below adds 5 columns.
                        UpperBound = strRowArray.GetUpperBound(0) ' should be the column count

                        ' Imports 7 and 5 get one extra column, for the AcademicYearID value that
                        ' the file does not contain.
                        If ImportID = 7 Or ImportID = 5 Then
                            UpperBound = UpperBound + 1
                        End If

                        icolumncount = UpperBound
                        ' LowerBound is never assigned, so it is 0. Column i takes its name from
                        ' ImportSpec(i + 1), leaving ImportSpec(0) unused here. Example: with 5
                        ' fields, ImportSpec(1) to ImportSpec(5) name the columns.
                        For i = LowerBound To icolumncount
                            ' Create new data column
                            Dim mColumn2 As New DataColumn
                            ' Use column class to define a column of data type String
                            With mColumn2
                                .DataType = System.Type.GetType("System.String")
                                .ColumnName = ImportSpec(i + 1)(0)
                                .Caption = ImportSpec(i + 1)(0)
                                .MaxLength = 5000
                                .ReadOnly = False
                                .Unique = False
                            End With
                            'Add the column to the table TextFileTable
                            dt.Columns.Add(mColumn2)
                        Next
                    End If

                    mNewRow = dt.NewRow

                    ' lngStart is the 1-based number of the current record, including the first
                    ' (header) record.
                    mNewRow("ID") = lngStart

                    If ImportID = 7 Or ImportID = 5 Then
                        ' For imports 7 and 5, ImportSpec(1) must be named AcademicYearID.
                        ' Otherwise this assignment throws on the first record.
                        mNewRow("AcademicYearID") = AcademicYearIDcsv
                    End If

                    ' Recomputed for each record, so a record's own field count decides how many
                    ' values are copied.
                    UpperBound = strRowArray.GetUpperBound(0)

                    icolumncount = UpperBound
                    For i = LowerBound To icolumncount
                        ' For imports 7 and 5, ImportSpec(1) is the AcademicYearID column, so file
                        ' field i maps to ImportSpec(i + 2) instead of ImportSpec(i + 1).
                        If ImportID = 7 Or ImportID = 5 Then
                            mNewRow(ImportSpec(i + 2)(0)) = strRowArray(i).ToString
                        Else
                            mNewRow(ImportSpec(i + 1)(0)) = strRowArray(i).ToString
                        End If
                    Next
                    '// for ks4 import , hardcode removal of first line (the line containing the field names)
                    If (ImportID = 7 Or ImportID = 5) And lngStart = 1 Then
                        '// don't add csv fieldnames to data table
                    Else
                        ' For imports 7 and 5, the first record is dropped but lngStart still
                        ' advances, so their first data row gets ID 2.
                        dt.Rows.Add(mNewRow)
                    End If
                    ' lngStart counts records read, whether or not they were added.
                    lngStart = lngStart + 1
                    ' Show progress
                    Try
                        '//what percent of the progress bar is remaining, and how many lines are we into reading this file?
                        iProgressBarExisting = 20 + (ProgressBarValue / lngFileLength * lngStart)

                        ' Example: for a 1000-line file at lngStart 500, 20 + 20 / 1000 * 500 =
                        ' 30. A value the bar rejects is ignored, so progress display never stops
                        ' the read.
                        ProgressBar1.Value = iProgressBarExisting
                    Catch ex As Exception

                    End Try

                End If
            Catch ex As Exception
                ' The file handle is released before the exception goes on to the caller. Throw
                ' without an argument keeps the original stack trace.
                mTextFileParser.Dispose()
                Throw
            End Try
        Loop

        mTextFileParser.Dispose()
        ' Import 5 drops two columns that have no database field. ImportSpec must name both, since
        ' DataColumnCollection.Remove throws for a name the table lacks.
        If ImportID = 5 Then

            '// remove fields that are not needed for import (these do not map to any field in the db)
            dt.Columns.Remove("FORVUSID")
            dt.Columns.Remove("Laestab")
        End If
        ' When the file holds no readable record, dt is never built and Nothing is returned.
        Return dt

    End Function

    ''' <summary>
    ''' Loads every row of a SQL Server table or view as text, numbers the rows from 1 in the
    ''' leading ID column and renames the first ImportSpec.Count columns to the spec's names. On any
    ''' error it shows a message and returns Nothing.
    ''' </summary>
    Private Function ReadSQLDataSource(strConnectionString As String,
                                       strDataSource As String,
                                       ImportSpec As List(Of List(Of String))) As DataTable


        Try
            Dim iProgressBarExisting As Integer = 0 ' existing progress on progress bar

            lblProgressBar.Text = "Reading Data from SQL Server."

            Dim dt As New DataTable
            ' The check and the connection use the form's SQLConnectionString, not the
            ' strConnectionString parameter. If the check fails, dt has no columns, so the
            ' renaming below throws and the Catch reports it.
            If IsConnectionOK(SQLConnectionString) Then
                Using SQLconn As New SqlConnection(SQLConnectionString)
                    ' ID = 0 adds a placeholder first column that the loop below overwrites. The
                    ' source name is bracket-quoted part by part, so it is treated as an object
                    ' name, not as SQL text.
                    Using SQLCmd As New SqlCommand("Select ID = 0, * FROM " & QuoteMultiPartName(strDataSource), SQLconn)
                        SQLCmd.CommandType = CommandType.Text
                        ' The timeout comes from SQLConnectionStringTimeout, not from the
                        ' command's default.
                        SQLCmd.CommandTimeout = SQLConnectionStringTimeout()
                        Using SQLAdapter As New SqlDataAdapter(SQLCmd)
                            Using dt '// was used as a strongly typeed table
                                ' The schema is loaded first so each column can be turned into an
                                ' editable string column before Fill. Values then load as text,
                                ' and ReadOnly is cleared so the ID values can be written below.
                                SQLAdapter.FillSchema(dt, SchemaType.Source)

                                Dim Column As DataColumn = New DataColumn()

                                For Each Column In dt.Columns
                                    Column.DataType = System.Type.GetType("System.String")
                                    Column.MaxLength = 5000
                                    Column.ReadOnly = False
                                Next

                                SQLAdapter.Fill(dt)
                            End Using
                        End Using
                    End Using
                End Using
            End If

            Dim lngID As Integer = 1
            Dim i As Integer = 0

            ' IDs run 1, 2, 3 in the order Fill returned the rows, replacing the 0 from the query.
            For i = 0 To dt.Rows.Count - 1
                dt.Rows(i)("ID") = lngID
                lngID = lngID + 1
            Next

            Dim colcount As Integer = ImportSpec.Count
            Dim x As Integer = 0
            ' Renaming goes through unique placeholder names first, because a DataTable rejects a
            ' rename to a name another column still holds. Example: source columns (ID, B, A) with
            ' spec names (ID, A, B) would clash on renaming column 1 to A directly. Columns past
            ' ImportSpec.Count keep their source names.
            For x = 0 To colcount - 1
                dt.Columns(x).ColumnName = "kwnclpag" & x.ToString
                dt.Columns(x).Caption = "kwnclpag" & x.ToString
            Next

            For x = 0 To colcount - 1
                dt.Columns(x).ColumnName = ImportSpec(x)(0)
                dt.Columns(x).Caption = ImportSpec(x)(0)
            Next

            ' The SQL read jumps straight to the 20 mark, since rows are not counted as they load.
            iProgressBarExisting = 20
            ProgressBar1.Value = iProgressBarExisting

            Return dt '// can't convert to a list of lists of strings (tried), as some fields are 100s or 1000s of characters long/might have html content, and we have to just leave it in the db for reading it from there

        Catch ex As Exception
            ' After the message, the function ends without a Return, so the caller gets Nothing.
            ErrMsgbox.Show("Error reading data.  Check that the SQL datasource is correctly returning data and no leading or training spaces exist for each field." & vbCrLf & ex.Message, ex.StackTrace)
        End Try
    End Function

    ''' <summary>
    ''' Splits a dotted name such as server.db.schema.table and re-quotes each part with
    ''' SqlCommandBuilder.QuoteIdentifier. Example: "dbo.[My]]Table]" becomes "[dbo].[My]]Table]". A
    ''' part already in brackets is unwrapped first, so it is not double-quoted.
    ''' </summary>
    Private Shared Function QuoteMultiPartName(name As String) As String
        Dim builder As New SqlCommandBuilder()
        Dim parts As New List(Of String)
        ' A Nothing name is treated as empty. That yields one empty part, and the result is an
        ' empty string.
        Dim text As String = If(name, "").Trim()
        Dim pos As Integer = 0
        Do
            While pos < text.Length AndAlso Char.IsWhiteSpace(text.Chars(pos))
                pos += 1
            End While
            Dim part As String
            ' A bracketed part runs to its closing bracket, so dots and spaces inside it belong to
            ' the name.
            If pos < text.Length AndAlso text.Chars(pos) = "["c Then
                Dim sb As New System.Text.StringBuilder()
                pos += 1
                Do
                    ' An opening bracket with no closing one is rejected instead of being quoted
                    ' as is.
                    If pos >= text.Length Then Throw New ArgumentException("Invalid data source name.")
                    If text.Chars(pos) = "]"c Then
                        ' Inside brackets, "]]" is an escaped single bracket. It is unescaped here
                        ' and re-escaped by QuoteIdentifier.
                        If pos + 1 < text.Length AndAlso text.Chars(pos + 1) = "]"c Then
                            sb.Append("]"c)
                            pos += 2
                        Else
                            pos += 1
                            Exit Do
                        End If
                    Else
                        sb.Append(text.Chars(pos))
                        pos += 1
                    End If
                Loop
                part = sb.ToString()
                While pos < text.Length AndAlso Char.IsWhiteSpace(text.Chars(pos))
                    pos += 1
                End While
                ' After a closing bracket, only whitespace and then a dot or the end of the text
                ' may follow. "[a]b" is rejected.
                If pos < text.Length AndAlso text.Chars(pos) <> "."c Then Throw New ArgumentException("Invalid data source name.")
            Else
                ' An unbracketed part runs to the next dot and is trimmed. Any bracket characters
                ' inside it become part of the name.
                Dim dot As Integer = text.IndexOf("."c, pos)
                If dot < 0 Then dot = text.Length
                part = text.Substring(pos, dot - pos).Trim()
                pos = dot
            End If
            ' An empty part stays empty rather than becoming "[]", so "db..t" keeps its
            ' default-schema form as "[db]..[t]".
            parts.Add(If(part.Length = 0, "", builder.QuoteIdentifier(part)))
            If pos >= text.Length Then Exit Do
            ' Skips the dot. A trailing dot therefore produces one more empty part on the next
            ' pass, so "a." returns "[a].".
            pos += 1
        Loop
        ' Parts are rejoined in their original order with single dots.
        Return String.Join(".", parts)
    End Function

End Class
