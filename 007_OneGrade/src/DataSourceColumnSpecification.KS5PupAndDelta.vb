Partial Public Class DataSourceColumnSpecification


    ''' <summary>
    ''' Builds a column layout as an outer list of entries, one per column, in display order. Each
    ''' entry always holds five strings in a fixed order: field name, display width, .NET type name,
    ''' caption, then the editable/nullable flag. Everything is text, so the width and the flag are
    ''' the string forms of an integer and a Boolean.
    ''' </summary>
    Private Function EngMatvInYearGradeColumnArrayList() As List(Of List(Of String))
        ' The outer list starts with Count 0 and is not pre-sized, so nothing can be written by
        ' index until the loop below has appended the empty entries.
        Dim lstCols As New List(Of List(Of String))

        ' The loop creates exactly 48 empty entries, indices 0 to 47, before any is filled. The
        ' indexer below throws ArgumentOutOfRangeException for any index past the last one
        ' created, so this upper bound must change whenever a column is added or removed.
        For i = 0 To 47
            ' Each index gets its own new inner list, so the five Add calls aimed at one index
            ' never touch another column. The order of those five calls is the only thing that
            ' gives each string position its meaning.
            lstCols.Add(New List(Of String))
        Next

        ' ID gets width 1 and flag "False", while the data columns in this layout all carry
        ' "True". Every layout in this class opens with the same ID entry.
        lstCols(0).Add("ID")
        lstCols(0).Add("1")
        ' Type names are lower-case forms of .NET full type names such as System.Int32. They equal
        ' those names only when compared without regard to case.
        lstCols(0).Add("system.int32")
        ' The caption repeats the field name here. Elsewhere the two differ, as at index 9, where
        ' PersonalTargetGrade is shown as "Personal Target Grade". Code must read position 0 for
        ' the field name and position 3 for the caption, and not treat the two as interchangeable.
        lstCols(0).Add("ID")
        ' The flag sits at position 4 of each entry. Boolean.Parse reads "True" and "False"
        ' without regard to case, so parsing this entry gives False.
        lstCols(0).Add("False")

        lstCols(1).Add("AcademicYearID")
        ' Widths are decimal digit strings. Integer.Parse("15") gives 15, while ID's "1" gives 1.
        lstCols(1).Add("15")
        ' AcademicYearID is declared as system.string, while ID and DeltaCategoryID are
        ' system.int32. The type must be read from position 2 of each entry, not guessed from
        ' whether a name ends in ID.
        lstCols(1).Add("system.string")
        lstCols(1).Add("AcademicYearID")
        lstCols(1).Add("True")

        lstCols(2).Add("StudentRef")
        lstCols(2).Add("20")
        lstCols(2).Add("system.string")
        lstCols(2).Add("StudentRef")
        lstCols(2).Add("True")

        lstCols(3).Add("Surname")
        ' At 30, Surname is the widest column in this layout. Every other data column here is 10,
        ' 15 or 20.
        lstCols(3).Add("30")
        lstCols(3).Add("system.string")
        lstCols(3).Add("Surname")
        lstCols(3).Add("True")

        lstCols(4).Add("Forenames")
        lstCols(4).Add("20")
        lstCols(4).Add("system.string")
        lstCols(4).Add("Forenames")
        lstCols(4).Add("True")

        lstCols(5).Add("Gender")
        lstCols(5).Add("10")
        lstCols(5).Add("system.string")
        lstCols(5).Add("Gender")
        lstCols(5).Add("True")

        lstCols(6).Add("DOB")
        lstCols(6).Add("10")
        ' In this layout only ID and DOB are not system.string: ID is system.int32 and DOB is
        ' system.datetime.
        lstCols(6).Add("system.datetime")
        lstCols(6).Add("DOB")
        lstCols(6).Add("True")

        lstCols(7).Add("CourseCode")
        lstCols(7).Add("10")
        lstCols(7).Add("system.string")
        lstCols(7).Add("CourseCode")
        lstCols(7).Add("True")

        lstCols(8).Add("CourseTitle")
        lstCols(8).Add("20")
        lstCols(8).Add("system.string")
        lstCols(8).Add("CourseTitle")
        lstCols(8).Add("True")

        lstCols(9).Add("PersonalTargetGrade")
        lstCols(9).Add("20")
        lstCols(9).Add("system.string")
        lstCols(9).Add("Personal Target Grade")
        lstCols(9).Add("True")

        lstCols(10).Add("EnrolmentMatch")
        ' The caption ends in a question mark, as do the Valid and Updated captions in the point
        ' block below.
        lstCols(10).Add("10")
        lstCols(10).Add("system.string")
        lstCols(10).Add("Matching Enrolment?")
        lstCols(10).Add("True")

        ' The twelve points form one block of three entries each, always Grade then Valid then
        ' Updated, starting at index 11. Point n's Grade sits at 11 + 3 × (n − 1), so Point1 is at
        ' 11, Point4 at 20 and Point12 at 44. Its Valid and Updated entries are at the next two
        ' indices.
        lstCols(11).Add("Point1_Grade")
        ' Each point column, whether Grade, Valid or Updated, has width 10, type system.string and
        ' flag "True". Only the field name and the caption change from one point to the next.
        lstCols(11).Add("10")
        lstCols(11).Add("system.string")
        lstCols(11).Add("Point1 Grade")
        lstCols(11).Add("True")

        ' Point1's Valid entry is at 11 + 3 × 0 + 1 = 12.
        lstCols(12).Add("Point1_Valid")
        lstCols(12).Add("10")
        lstCols(12).Add("system.string")
        lstCols(12).Add("Point1 Valid?")
        lstCols(12).Add("True")

        ' Point1's Updated entry is at 11 + 3 × 0 + 2 = 13. The next index, 14, starts Point2.
        lstCols(13).Add("Point1_Updated")
        lstCols(13).Add("10")
        lstCols(13).Add("system.string")
        lstCols(13).Add("Point1 Updated?")
        lstCols(13).Add("True")

        lstCols(14).Add("Point2_Grade")
        lstCols(14).Add("10")
        lstCols(14).Add("system.string")
        lstCols(14).Add("Point2 Grade")
        lstCols(14).Add("True")

        lstCols(15).Add("Point2_Valid")
        lstCols(15).Add("10")
        lstCols(15).Add("system.string")
        lstCols(15).Add("Point2 Valid?")
        lstCols(15).Add("True")

        lstCols(16).Add("Point2_Updated")
        lstCols(16).Add("10")
        lstCols(16).Add("system.string")
        lstCols(16).Add("Point2 Updated?")
        lstCols(16).Add("True")

        lstCols(17).Add("Point3_Grade")
        lstCols(17).Add("10")
        lstCols(17).Add("system.string")
        lstCols(17).Add("Point3 Grade")
        lstCols(17).Add("True")

        lstCols(18).Add("Point3_Valid")
        lstCols(18).Add("10")
        lstCols(18).Add("system.string")
        lstCols(18).Add("Point3 Valid?")
        lstCols(18).Add("True")

        lstCols(19).Add("Point3_Updated")
        lstCols(19).Add("10")
        lstCols(19).Add("system.string")
        lstCols(19).Add("Point3 Updated?")
        lstCols(19).Add("True")

        lstCols(20).Add("Point4_Grade")
        lstCols(20).Add("10")
        lstCols(20).Add("system.string")
        lstCols(20).Add("Point4 Grade")
        lstCols(20).Add("True")

        lstCols(21).Add("Point4_Valid")
        lstCols(21).Add("10")
        lstCols(21).Add("system.string")
        lstCols(21).Add("Point4 Valid?")
        lstCols(21).Add("True")

        lstCols(22).Add("Point4_Updated")
        lstCols(22).Add("10")
        lstCols(22).Add("system.string")
        lstCols(22).Add("Point4 Updated?")
        lstCols(22).Add("True")

        ' Point5 starts at 11 + 3 × 4 = 23, so its Valid entry is at 24 and its Updated entry at
        ' 25.
        lstCols(23).Add("Point5_Grade")
        lstCols(23).Add("10")
        lstCols(23).Add("system.string")
        lstCols(23).Add("Point5_Grade")
        lstCols(23).Add("True")

        lstCols(24).Add("Point5_Valid")
        lstCols(24).Add("10")
        lstCols(24).Add("system.string")
        lstCols(24).Add("Point5 Valid?")
        lstCols(24).Add("True")

        lstCols(25).Add("Point5_Updated")
        lstCols(25).Add("10")
        lstCols(25).Add("system.string")
        lstCols(25).Add("Point5 Updated?")
        lstCols(25).Add("True")

        lstCols(26).Add("Point6_Grade")
        lstCols(26).Add("10")
        lstCols(26).Add("system.string")
        lstCols(26).Add("Point6 Grade")
        lstCols(26).Add("True")

        lstCols(27).Add("Point6_Valid")
        lstCols(27).Add("10")
        lstCols(27).Add("system.string")
        lstCols(27).Add("Point6 Valid?")
        lstCols(27).Add("True")

        lstCols(28).Add("Point6_Updated")
        lstCols(28).Add("10")
        lstCols(28).Add("system.string")
        lstCols(28).Add("Point6 Updated?")
        lstCols(28).Add("True")

        lstCols(29).Add("Point7_Grade")
        lstCols(29).Add("10")
        lstCols(29).Add("system.string")
        lstCols(29).Add("Point7 Grade")
        lstCols(29).Add("True")

        lstCols(30).Add("Point7_Valid")
        lstCols(30).Add("10")
        lstCols(30).Add("system.string")
        lstCols(30).Add("Point7 Valid?")
        lstCols(30).Add("True")

        lstCols(31).Add("Point7_Updated")
        lstCols(31).Add("10")
        lstCols(31).Add("system.string")
        lstCols(31).Add("Point7 Updated?")
        lstCols(31).Add("True")

        lstCols(32).Add("Point8_Grade")
        lstCols(32).Add("10")
        lstCols(32).Add("system.string")
        lstCols(32).Add("Point8 Grade")
        lstCols(32).Add("True")

        lstCols(33).Add("Point8_Valid")
        lstCols(33).Add("10")
        lstCols(33).Add("system.string")
        lstCols(33).Add("Point8 Valid?")
        lstCols(33).Add("True")

        lstCols(34).Add("Point8_Updated")
        lstCols(34).Add("10")
        lstCols(34).Add("system.string")
        lstCols(34).Add("Point8 Updated?")
        lstCols(34).Add("True")

        ' Point9 starts at 11 + 3 × 8 = 35, and its three entries fill 35, 36 and 37.
        lstCols(35).Add("Point9_Grade")
        lstCols(35).Add("10")
        lstCols(35).Add("system.string")
        lstCols(35).Add("Point9 Grade")
        lstCols(35).Add("True")

        lstCols(36).Add("Point9_Valid")
        lstCols(36).Add("10")
        lstCols(36).Add("system.string")
        lstCols(36).Add("Point9 Valid?")
        lstCols(36).Add("True")

        lstCols(37).Add("Point9_Updated")
        lstCols(37).Add("10")
        lstCols(37).Add("system.string")
        lstCols(37).Add("Point9 Updated?")
        lstCols(37).Add("True")

        lstCols(38).Add("Point10_Grade")
        lstCols(38).Add("10")
        lstCols(38).Add("system.string")
        lstCols(38).Add("Point10 Grade")
        lstCols(38).Add("True")

        lstCols(39).Add("Point10_Valid")
        lstCols(39).Add("10")
        lstCols(39).Add("system.string")
        lstCols(39).Add("Point10 Valid?")
        lstCols(39).Add("True")

        lstCols(40).Add("Point10_Updated")
        lstCols(40).Add("10")
        lstCols(40).Add("system.string")
        lstCols(40).Add("Point10 Updated?")
        lstCols(40).Add("True")

        lstCols(41).Add("Point11_Grade")
        lstCols(41).Add("10")
        lstCols(41).Add("system.string")
        lstCols(41).Add("Point11 Grade")
        lstCols(41).Add("True")

        lstCols(42).Add("Point11_Valid")
        lstCols(42).Add("10")
        lstCols(42).Add("system.string")
        lstCols(42).Add("Point11 Valid?")
        lstCols(42).Add("True")

        lstCols(43).Add("Point11_Updated")
        lstCols(43).Add("10")
        lstCols(43).Add("system.string")
        lstCols(43).Add("Point11 Updated?")
        lstCols(43).Add("True")

        lstCols(44).Add("Point12_Grade")
        lstCols(44).Add("10")
        lstCols(44).Add("system.string")
        lstCols(44).Add("Point12 Grade")
        lstCols(44).Add("True")

        lstCols(45).Add("Point12_Valid")
        lstCols(45).Add("10")
        lstCols(45).Add("system.string")
        lstCols(45).Add("Point12 Valid?")
        lstCols(45).Add("True")

        ' Point12_Updated at 44 + 2 = 46 is the last index of the point block. The block runs from
        ' 11 to 46, which is 36 entries.
        lstCols(46).Add("Point12_Updated")
        lstCols(46).Add("10")
        lstCols(46).Add("system.string")
        lstCols(46).Add("Point12 Updated?")
        lstCols(46).Add("True")

        ' LearningAimRef comes right after the point block. That is why the loop runs to 47: 11
        ' leading columns plus 12 × 3 point columns plus this one gives 48 entries.
        lstCols(47).Add("LearningAimRef")
        ' Width 10 here. The progression layout lists LearningAimRef at index 13 with width 15 and
        ' the caption "Learning Aim", so the same field name carries different settings in
        ' different layouts.
        lstCols(47).Add("10")
        lstCols(47).Add("system.string")
        lstCols(47).Add("Learning Aim Ref")
        lstCols(47).Add("True")

        ' The list comes back exactly as built. Each of its 48 entries holds five strings, so
        ' reading positions 0 to 4 of any entry stays within range.
        Return lstCols
    End Function

    ''' <summary>
    ''' Each read runs the builder again, so every caller gets a fresh list. Changes made to a
    ''' returned list do not carry over to the next read, and reading this inside a loop rebuilds
    ''' all 25 entries each time.
    ''' </summary>
    Public ReadOnly Property sp_KS5PupTablescheckingProgressionColumnList As List(Of List(Of String))
        Get
            Return sp_KS5PupTablescheckingProgressionColumnArrayList()
        End Get
    End Property
    ''' <summary>
    ''' Lays out 25 columns, indices 0 to 24, in the same five-string entry form.
    ''' </summary>
    Private Function sp_KS5PupTablescheckingProgressionColumnArrayList() As List(Of List(Of String))
        ' Same pattern as the grade layout: an empty outer list, filled first with empty entries
        ' and then by index.
        Dim lstCols As New List(Of List(Of String))

        ' The upper bound 24 must equal the last index filled below. A lower bound makes the
        ' indexer throw, and a higher one leaves empty entries at the end of the list.
        For i = 0 To 24
            ' 25 empty entries are appended here, one for each column filled below.
            lstCols.Add(New List(Of String))
        Next

        lstCols(0).Add("ID")
        lstCols(0).Add("1")
        lstCols(0).Add("system.int32")
        lstCols(0).Add("ID")
        lstCols(0).Add("False")

        lstCols(1).Add("AcademicYearID")
        lstCols(1).Add("15")
        lstCols(1).Add("system.string")
        ' This caption is not a spaced-out copy of the field name. "L3VA / KS5Aim Academic Year
        ' ID" cannot be turned back into AcademicYearID by removing spaces.
        lstCols(1).Add("L3VA / KS5Aim Academic Year ID")
        lstCols(1).Add("True")

        ' Source and ForvusIndex come before StudentRef. As a result, StudentRef is at index 4
        ' here, at 2 in the in-year grade layout and at 26 in the vKS5Pup layout.
        lstCols(2).Add("Source")
        lstCols(2).Add("20")
        lstCols(2).Add("system.string")
        lstCols(2).Add("Source")
        lstCols(2).Add("True")

        lstCols(3).Add("ForvusIndex")
        lstCols(3).Add("20")
        lstCols(3).Add("system.string")
        lstCols(3).Add("Forvus Index")
        lstCols(3).Add("True")

        lstCols(4).Add("StudentRef")
        lstCols(4).Add("20")
        lstCols(4).Add("system.string")
        lstCols(4).Add("StudentRef")
        lstCols(4).Add("True")

        lstCols(5).Add("Surname")
        lstCols(5).Add("30")
        lstCols(5).Add("system.string")
        lstCols(5).Add("Surname")
        lstCols(5).Add("True")

        lstCols(6).Add("Forename")
        ' This layout uses the field name Forename, as does vKS5Pup. The in-year grade and Delta
        ' layouts use Forenames, so field names have to be copied exactly for each layout.
        lstCols(6).Add("30")
        lstCols(6).Add("system.string")
        lstCols(6).Add("Forename")
        lstCols(6).Add("True")

        lstCols(7).Add("Gender")
        lstCols(7).Add("15")
        lstCols(7).Add("system.string")
        lstCols(7).Add("Gender")
        lstCols(7).Add("True")

        ' DateofBirth has a lower-case "of", while vKS5Pup uses DateOfBirth and the grade layout
        ' uses DOB. A comparison that respects case treats the first two as different names.
        lstCols(8).Add("DateofBirth")
        lstCols(8).Add("25")
        lstCols(8).Add("system.datetime")
        lstCols(8).Add("Date of Birth")
        lstCols(8).Add("True")

        lstCols(9).Add("Age")
        lstCols(9).Add("15")
        ' Age is system.int32 with width 15. AgeOn31Aug at index 23 is system.string.
        lstCols(9).Add("system.int32")
        lstCols(9).Add("Age")
        lstCols(9).Add("True")

        lstCols(10).Add("TotalEntries")
        lstCols(10).Add("20")
        ' TotalEntries and TotalPoints, at indices 10 and 11, are the only system.decimal columns
        ' in this layout.
        lstCols(10).Add("system.decimal")
        lstCols(10).Add("TotalEntries")
        lstCols(10).Add("True")

        lstCols(11).Add("TotalPoints")
        lstCols(11).Add("30")
        lstCols(11).Add("system.decimal")
        lstCols(11).Add("TotalPoints")
        lstCols(11).Add("True")

        lstCols(12).Add("EnrolAcYr")
        lstCols(12).Add("15")
        lstCols(12).Add("system.string")
        lstCols(12).Add("Enrolment Academic Year")
        lstCols(12).Add("True")

        lstCols(13).Add("LearningAimRef")
        lstCols(13).Add("15")
        lstCols(13).Add("system.string")
        lstCols(13).Add("Learning Aim")
        lstCols(13).Add("True")

        lstCols(14).Add("QualificationDescription")
        ' At 70, QualificationDescription is the widest column in this layout. The next widest are
        ' Surname, Forename and TotalPoints at 30.
        lstCols(14).Add("70")
        lstCols(14).Add("system.string")
        lstCols(14).Add("Qualification Description")
        lstCols(14).Add("True")

        ' StartDate, PlannedEndDate and ActualEndDate are declared system.string. DateofBirth at
        ' index 8 is system.datetime, so a consumer that maps type names gives these three string
        ' columns.
        lstCols(15).Add("StartDate")
        lstCols(15).Add("20")
        lstCols(15).Add("system.string")
        lstCols(15).Add("Start Date")
        lstCols(15).Add("True")

        lstCols(16).Add("PlannedEndDate")
        lstCols(16).Add("20")
        lstCols(16).Add("system.string")
        lstCols(16).Add("Planned End Date")
        lstCols(16).Add("True")


        lstCols(17).Add("ActualEndDate")
        lstCols(17).Add("20")
        lstCols(17).Add("system.string")
        lstCols(17).Add("Actual End Date")
        lstCols(17).Add("True")

        lstCols(18).Add("CompletionID")
        lstCols(18).Add("15")
        ' CompletionID is system.string here. The enrolment information layout holds a completion
        ' ID as OverallCompletionID, typed system.int32.
        lstCols(18).Add("system.string")
        lstCols(18).Add("CompletionID")
        lstCols(18).Add("True")

        lstCols(19).Add("CompletionStatus")
        lstCols(19).Add("20")
        lstCols(19).Add("system.string")
        lstCols(19).Add("Completion Status")
        lstCols(19).Add("True")

        lstCols(20).Add("WDNumDaysAfterStart")
        lstCols(20).Add("20")
        lstCols(20).Add("system.string")
        lstCols(20).Add("WD Num Days After Start")
        lstCols(20).Add("True")

        lstCols(21).Add("EnrolQualification")
        lstCols(21).Add("20")
        lstCols(21).Add("system.string")
        ' This caption bears no simple relation to the field name EnrolQualification. Only
        ' position 0 links the entry to its data field.
        lstCols(21).Add("L3VA WholeQualID (App Gen / A Level)")
        lstCols(21).Add("True")

        lstCols(22).Add("VAType")
        lstCols(22).Add("15")
        lstCols(22).Add("system.string")
        lstCols(22).Add("VA Type")
        lstCols(22).Add("True")


        lstCols(23).Add("AgeOn31Aug")
        lstCols(23).Add("15")
        lstCols(23).Add("system.string")
        lstCols(23).Add("Age On 31Aug")
        lstCols(23).Add("True")

        ' Index 24 is the last one filled, which matches the loop bound of 24 above.
        lstCols(24).Add("EnrolLAImInScope")
        lstCols(24).Add("20")
        lstCols(24).Add("system.string")
        lstCols(24).Add("Enrol LAIm In Scope")
        lstCols(24).Add("True")

        Return lstCols
    End Function
    ''' <summary>
    ''' Like the other properties shown here, this returns a newly built list on each read rather
    ''' than a shared one.
    ''' </summary>
    Public ReadOnly Property vKS5PupColumnList As List(Of List(Of String))
        Get
            Return vKS5PupColumnArrayList()
        End Get
    End Property
    ''' <summary>
    ''' Lays out 27 columns, indices 0 to 26. Indices 8 to 25 hold six groups of three: a student
    ''' entry, a total entries entry and a total point score entry. Group k (counting from 0) starts
    ''' at 8 + 3 × k, so the tech level group (k = 2) starts at 14 and the level 2 vocational group
    ''' (k = 5) starts at 23.
    ''' </summary>
    Private Function vKS5PupColumnArrayList() As List(Of List(Of String))
        ' The builder starts with an empty outer list, like the others.
        Dim lstCols As New List(Of List(Of String))

        ' 27 entries here: 8 leading columns, plus 6 × 3 group columns, plus StudentRef.
        For i = 0 To 26
            ' 27 empty entries are appended, indices 0 to 26.
            lstCols.Add(New List(Of String))
        Next

        lstCols(0).Add("ID")
        lstCols(0).Add("1")
        lstCols(0).Add("system.int32")
        lstCols(0).Add("ID")
        lstCols(0).Add("False")

        lstCols(1).Add("AcademicYearID")
        lstCols(1).Add("15")
        lstCols(1).Add("system.string")
        lstCols(1).Add("L3VA / KS5Aim Academic Year ID")
        lstCols(1).Add("True")

        ' ForvusIndex is at index 2 here but at 3 in the progression layout, because this layout
        ' has no Source column before it.
        lstCols(2).Add("ForvusIndex")
        lstCols(2).Add("20")
        lstCols(2).Add("system.string")
        lstCols(2).Add("Forvus Index")
        lstCols(2).Add("True")

        lstCols(3).Add("Surname")
        ' Surname is 20 wide here. It is 30 in the in-year grade and progression layouts and 50 in
        ' the Delta layouts.
        lstCols(3).Add("20")
        lstCols(3).Add("system.string")
        lstCols(3).Add("Surname")
        lstCols(3).Add("True")

        lstCols(4).Add("Forename")
        lstCols(4).Add("30")
        lstCols(4).Add("system.string")
        lstCols(4).Add("Forename")
        lstCols(4).Add("True")

        lstCols(5).Add("Gender")
        lstCols(5).Add("15")
        lstCols(5).Add("system.string")
        lstCols(5).Add("Gender")
        lstCols(5).Add("True")

        lstCols(6).Add("DateOfBirth")
        lstCols(6).Add("20")
        lstCols(6).Add("system.datetime")
        ' The caption repeats the field name DateOfBirth with no spaces. The progression layout
        ' shows "Date of Birth".
        lstCols(6).Add("DateOfBirth")
        lstCols(6).Add("True")

        lstCols(7).Add("Age")
        lstCols(7).Add("15")
        lstCols(7).Add("system.int32")
        lstCols(7).Add("Age")
        lstCols(7).Add("True")

        lstCols(8).Add("Alevelstudent")
        ' The student column of each group is typed system.decimal, not system.boolean, so its
        ' values are read as numbers.
        lstCols(8).Add("20")
        lstCols(8).Add("system.decimal")
        lstCols(8).Add("A level student")
        lstCols(8).Add("True")

        lstCols(9).Add("TotalentriesinAlevels")
        lstCols(9).Add("20")
        lstCols(9).Add("system.decimal")
        lstCols(9).Add("Total entries in A levels")
        lstCols(9).Add("True")

        lstCols(10).Add("TotalpointscoreinAlevels")
        lstCols(10).Add("20")
        ' Within each group of three, the student and total-entries columns are system.decimal and
        ' the total-point-score column is system.string. The third column of every group therefore
        ' differs in type from the first two.
        lstCols(10).Add("system.string")
        lstCols(10).Add("Total point score in A levels")
        lstCols(10).Add("True")

        ' Group k = 1 starts at 8 + 3 × 1 = 11 and fills 11, 12 and 13.
        lstCols(11).Add("Academicstudent")
        lstCols(11).Add("20")
        lstCols(11).Add("system.decimal")
        lstCols(11).Add("Academic student")
        lstCols(11).Add("True")

        lstCols(12).Add("Totalentriesinacademicqualifications")
        lstCols(12).Add("20")
        lstCols(12).Add("system.decimal")
        lstCols(12).Add("Total entries in academic qualifications")
        lstCols(12).Add("True")

        lstCols(13).Add("Totalpointscoreinacademicqualifications")
        lstCols(13).Add("20")
        lstCols(13).Add("system.string")
        lstCols(13).Add("Total point score in academic qualifications")
        lstCols(13).Add("True")

        lstCols(14).Add("Techlevelstudent")
        lstCols(14).Add("20")
        lstCols(14).Add("system.decimal")
        lstCols(14).Add("Tech level student")
        lstCols(14).Add("True")

        lstCols(15).Add("Totalentriesintechlevels")
        lstCols(15).Add("20")
        lstCols(15).Add("system.decimal")
        lstCols(15).Add("Total entries in tech levels")
        lstCols(15).Add("True")

        lstCols(16).Add("Totalpointscoreintechlevels")
        lstCols(16).Add("20")
        lstCols(16).Add("system.string")
        lstCols(16).Add("Total point score in tech levels")
        lstCols(16).Add("True")

        ' Group k = 3 starts at 8 + 3 × 3 = 17.
        lstCols(17).Add("Appliedgeneralstudent")
        lstCols(17).Add("20")
        lstCols(17).Add("system.decimal")
        lstCols(17).Add("Applied general student")
        lstCols(17).Add("True")

        lstCols(18).Add("Totalentriesinappliedgeneralqualifications")
        lstCols(18).Add("20")
        lstCols(18).Add("system.decimal")
        lstCols(18).Add("Total entries in applied general qualifications")
        lstCols(18).Add("True")

        lstCols(19).Add("Totalpointscoreinappliedgeneralqualifications")
        lstCols(19).Add("20")
        lstCols(19).Add("system.string")
        lstCols(19).Add("Total point score in applied general qualifications")
        lstCols(19).Add("True")

        ' Group k = 4 starts at 8 + 3 × 4 = 20, and its point-score column is at 22.
        lstCols(20).Add("Technicalcertificatestudent")
        lstCols(20).Add("20")
        lstCols(20).Add("system.decimal")
        lstCols(20).Add("Technical certificate student")
        lstCols(20).Add("True")

        lstCols(21).Add("Totalentriesintechnicalcertificates")
        lstCols(21).Add("20")
        lstCols(21).Add("system.decimal")
        lstCols(21).Add("Total entries in technical certificates")
        lstCols(21).Add("True")

        lstCols(22).Add("Totalpointscoreintechnicalcertificates")
        lstCols(22).Add("20")
        lstCols(22).Add("system.string")
        lstCols(22).Add("Total point score in technical certificates")
        lstCols(22).Add("True")

        lstCols(23).Add("Level2vocationalstudent")
        lstCols(23).Add("20")
        lstCols(23).Add("system.decimal")
        lstCols(23).Add("Level2 vocational student")
        lstCols(23).Add("True")

        lstCols(24).Add("Totalentriesinlevel2vocationalqualifications")
        lstCols(24).Add("20")
        lstCols(24).Add("system.decimal")
        lstCols(24).Add("Total entries in level2 vocational qualifications")
        lstCols(24).Add("True")

        ' 23 + 2 = 25 closes the last group. Every column from 8 to 25 has width 20.
        lstCols(25).Add("Totalpointscoreinlevel2vocationalqualifications")
        lstCols(25).Add("20")
        lstCols(25).Add("system.string")
        lstCols(25).Add("Total point score in level2 vocational qualifications")
        lstCols(25).Add("True")

        ' In this layout StudentRef is the last entry, at index 26. Code that finds it by position
        ' must not assume the place it takes in the other layouts.
        lstCols(26).Add("StudentRef")
        lstCols(26).Add("20")
        lstCols(26).Add("system.string")
        lstCols(26).Add("StudentRef")
        lstCols(26).Add("True")
        ' Returns 27 entries, each holding five strings.
        Return lstCols

    End Function


    ''' <summary>
    ''' Each read calls DeltaCategoryColumnArrayList, so the caller gets a newly built 11-entry list
    ''' every time. Changes made to one result are not seen by later reads.
    ''' </summary>
    Public ReadOnly Property DeltaCategoryColumnList As List(Of List(Of String))
        Get
            Return DeltaCategoryColumnArrayList()
        End Get
    End Property
    ''' <summary>
    ''' Lays out 11 columns, indices 0 to 10.
    ''' </summary>
    Private Function DeltaCategoryColumnArrayList() As List(Of List(Of String))
        ' Built the same way: an empty list, then placeholder entries, then fills by index.
        Dim lstCols As New List(Of List(Of String))

        ' The upper bound 10 matches the last index used below.
        For i = 0 To 10
            lstCols.Add(New List(Of String))
        Next
        lstCols(0).Add("ID")
        lstCols(0).Add("1")
        lstCols(0).Add("system.int32")
        lstCols(0).Add("ID")
        lstCols(0).Add("False")

        lstCols(1).Add("SystemName")
        ' SystemName is 30 wide and DisplayName at index 2 is 50. ShortDisplayName returns to 30.
        lstCols(1).Add("30")
        lstCols(1).Add("system.string")
        lstCols(1).Add("System Name")
        lstCols(1).Add("True")

        lstCols(2).Add("DisplayName")
        lstCols(2).Add("50")
        lstCols(2).Add("system.string")
        lstCols(2).Add("Display Name")
        lstCols(2).Add("True")

        lstCols(3).Add("ShortDisplayName")
        lstCols(3).Add("30")
        lstCols(3).Add("system.string")
        lstCols(3).Add("Short Display Name")
        lstCols(3).Add("True")

        lstCols(4).Add("Weighting")
        lstCols(4).Add("20")
        ' Weighting is system.decimal, the only decimal column in this layout.
        lstCols(4).Add("system.decimal")
        lstCols(4).Add("Weighting")
        lstCols(4).Add("True")

        ' Apart from ID, TaperDays is the only column in this layout whose flag is "False".
        lstCols(5).Add("TaperDays")
        lstCols(5).Add("20")
        ' TaperDays and OrderBy are the two system.int32 data columns here.
        lstCols(5).Add("system.int32")
        lstCols(5).Add("Taper Days")
        lstCols(5).Add("False")
        '. Non nullable

        lstCols(6).Add("IsActive")
        lstCols(6).Add("20")
        ' Indices 6 to 9 are the four system.boolean columns. Their "True" flag is the fifth
        ' string of the entry, not their data type.
        lstCols(6).Add("system.boolean")
        lstCols(6).Add("Is Active?")
        lstCols(6).Add("True")

        lstCols(7).Add("IsFixed")
        lstCols(7).Add("20")
        lstCols(7).Add("system.boolean")
        lstCols(7).Add("Is Fixed?")
        lstCols(7).Add("True")

        lstCols(8).Add("IsExternalDataSource")
        ' IsExternalDataSource and ContributeToStudentScore are 40 wide, while IsActive and
        ' IsFixed are 20.
        lstCols(8).Add("40")
        lstCols(8).Add("system.boolean")
        lstCols(8).Add("Is External DataSource?")
        lstCols(8).Add("True")

        lstCols(9).Add("ContributeToStudentScore")
        lstCols(9).Add("40")
        lstCols(9).Add("system.boolean")
        lstCols(9).Add("Contribute to Student Score?")
        lstCols(9).Add("True")

        lstCols(10).Add("OrderBy")
        ' OrderBy is 40 wide and is the last entry, at index 10.
        lstCols(10).Add("40")
        lstCols(10).Add("system.int32")
        lstCols(10).Add("Order By (Order Displayed in OneGradePlus)")
        lstCols(10).Add("True")

        Return lstCols
    End Function

    ''' <summary>
    ''' Each read rebuilds the seven-entry banding layout by calling its builder.
    ''' </summary>
    Public ReadOnly Property vDeltaCategoryBandingColumnList As List(Of List(Of String))
        Get
            Return vDeltaCategoryBandingColumnArrayList()
        End Get
    End Property
    ''' <summary>
    ''' Lays out 7 columns, indices 0 to 6. The first two, ID and DeltaCategoryID, both have width 1
    ''' and flag "False".
    ''' </summary>
    Private Function vDeltaCategoryBandingColumnArrayList() As List(Of List(Of String))
        Dim lstCols As New List(Of List(Of String))

        ' The upper bound 6 matches the last index filled, Max.
        For i = 0 To 6
            lstCols.Add(New List(Of String))
        Next
        lstCols(0).Add("ID")
        lstCols(0).Add("1")
        lstCols(0).Add("system.int32")
        lstCols(0).Add("ID")
        lstCols(0).Add("False")


        ' DeltaCategoryID copies ID's width of 1 and "False" flag. This sets it apart from the
        ' remaining columns, which carry "True".
        lstCols(1).Add("DeltaCategoryID")
        lstCols(1).Add("1")
        lstCols(1).Add("system.int32")
        lstCols(1).Add("DeltaCategoryID")
        lstCols(1).Add("False")

        lstCols(2).Add("DisplayName")
        lstCols(2).Add("50")
        lstCols(2).Add("system.string")
        lstCols(2).Add("Display Name")
        lstCols(2).Add("True")

        lstCols(3).Add("Score")
        lstCols(3).Add("20")
        lstCols(3).Add("system.int32")
        ' The field is named Score, but its caption reads "Delta Score". Lookups go by position 0.
        lstCols(3).Add("Delta Score")
        lstCols(3).Add("True")

        lstCols(4).Add("DeltaScoreName")
        lstCols(4).Add("20")
        lstCols(4).Add("system.string")
        lstCols(4).Add("Delta Score Name")
        lstCols(4).Add("True")

        ' Min and Max are both system.decimal, so the two bounds of a row share one numeric type.
        lstCols(5).Add("Min")
        lstCols(5).Add("20")
        lstCols(5).Add("system.decimal")
        lstCols(5).Add("Min Value")
        lstCols(5).Add("True")

        lstCols(6).Add("Max")
        lstCols(6).Add("20")
        lstCols(6).Add("system.decimal")
        lstCols(6).Add("Max Value")
        lstCols(6).Add("True")

        Return lstCols
    End Function


    ''' <summary>
    ''' Each read rebuilds the three-entry layout.
    ''' </summary>
    Public ReadOnly Property DeltaAcYrWeek1StartDateColumnList As List(Of List(Of String))
        Get
            Return DeltaAcYrWeek1StartDateColumnArrayList()
        End Get
    End Property
    ''' <summary>
    ''' Lays out 3 columns, indices 0 to 2.
    ''' </summary>
    Private Function DeltaAcYrWeek1StartDateColumnArrayList() As List(Of List(Of String))
        Dim lstCols As New List(Of List(Of String))

        ' The upper bound 2 matches the last index used below.
        For i = 0 To 2
            lstCols.Add(New List(Of String))
        Next
        lstCols(0).Add("ID")
        lstCols(0).Add("1")
        lstCols(0).Add("system.int32")
        lstCols(0).Add("ID")
        lstCols(0).Add("False")


        lstCols(1).Add("AcademicYearID")
        ' Both data columns here are 50 wide. AcademicYearID stays system.string, as in the other
        ' layouts.
        lstCols(1).Add("50")
        lstCols(1).Add("system.string")
        lstCols(1).Add("Academic Year ID")
        lstCols(1).Add("True")

        lstCols(2).Add("StartDate")
        lstCols(2).Add("50")
        ' StartDate is system.datetime here, but system.string in the progression layout. The same
        ' field name can carry a different type in each layout.
        lstCols(2).Add("system.datetime")
        lstCols(2).Add("Start Date")
        lstCols(2).Add("True")


        Return lstCols
    End Function


    ''' <summary>
    ''' Each read rebuilds the five-entry flag-definition layout.
    ''' </summary>
    Public ReadOnly Property DeltaStudentInformationFlagDefinitionColumnList As List(Of List(Of String))
        Get
            Return DeltaStudentInformationFlagDefinitionColumnArrayList()
        End Get
    End Property
    ''' <summary>
    ''' Lays out 5 columns, indices 0 to 4. Apart from ID, every column here uses width 50.
    ''' </summary>
    Private Function DeltaStudentInformationFlagDefinitionColumnArrayList() As List(Of List(Of String))
        Dim lstCols As New List(Of List(Of String))

        ' The upper bound 4 matches the last index filled, IsVisible.
        For i = 0 To 4
            lstCols.Add(New List(Of String))
        Next

        lstCols(0).Add("ID")
        lstCols(0).Add("1")
        lstCols(0).Add("system.int32")
        lstCols(0).Add("ID")
        lstCols(0).Add("False")

        lstCols(1).Add("SystemName")
        lstCols(1).Add("50")
        lstCols(1).Add("system.string")
        lstCols(1).Add("System Name")
        lstCols(1).Add("True")

        ' ShortDisplayName comes before DisplayName here. DeltaCategory has the reverse order,
        ' with DisplayName at 2 and ShortDisplayName at 3, so code must not find these fields by a
        ' fixed index across layouts.
        lstCols(2).Add("ShortDisplayName")
        lstCols(2).Add("50")
        lstCols(2).Add("system.string")
        lstCols(2).Add("Short Display Name")
        lstCols(2).Add("True")

        lstCols(3).Add("DisplayName")
        lstCols(3).Add("50")
        lstCols(3).Add("system.string")
        lstCols(3).Add("Display Name")
        lstCols(3).Add("True")

        lstCols(4).Add("IsVisible")
        lstCols(4).Add("50")
        lstCols(4).Add("system.boolean")
        ' The caption for IsVisible is "Is Active", with no question mark. DeltaCategory's
        ' IsActive uses "Is Active?".
        lstCols(4).Add("Is Active")
        lstCols(4).Add("True")

        Return lstCols

    End Function


    ''' <summary>
    ''' Each read rebuilds the nine-entry student value layout.
    ''' </summary>
    Public ReadOnly Property vDelta_Student_ValueColumnList As List(Of List(Of String))
        Get
            Return vDelta_Student_ValueColumnArrayList()
        End Get
    End Property
    ''' <summary>
    ''' Lays out 9 columns, indices 0 to 8. Each row pairs a student and week with a category name
    ''' and its decimal Value.
    ''' </summary>
    Private Function vDelta_Student_ValueColumnArrayList() As List(Of List(Of String))
        Dim lstCols As New List(Of List(Of String))

        ' The upper bound 8 matches the last index used below.
        For i = 0 To 8
            lstCols.Add(New List(Of String))
        Next

        lstCols(0).Add("ID")
        lstCols(0).Add("1")
        lstCols(0).Add("system.int32")
        lstCols(0).Add("ID")
        lstCols(0).Add("False")

        lstCols(1).Add("AcademicYearID")
        lstCols(1).Add("50")
        lstCols(1).Add("system.string")
        lstCols(1).Add("AcademicYearID")
        lstCols(1).Add("True")

        lstCols(2).Add("WeekNumber")
        lstCols(2).Add("50")
        ' WeekNumber is system.int32, while AcademicYearID before it is system.string.
        lstCols(2).Add("system.int32")
        lstCols(2).Add("WeekNumber")
        lstCols(2).Add("True")

        lstCols(3).Add("StudentRef")
        lstCols(3).Add("50")
        lstCols(3).Add("system.string")
        lstCols(3).Add("StudentRef")
        lstCols(3).Add("True")

        lstCols(4).Add("Surname")
        lstCols(4).Add("50")
        lstCols(4).Add("system.string")
        lstCols(4).Add("Surname")
        lstCols(4).Add("True")

        lstCols(5).Add("Forenames")
        lstCols(5).Add("50")
        lstCols(5).Add("system.string")
        lstCols(5).Add("Forenames")
        lstCols(5).Add("True")

        lstCols(6).Add("SystemName")
        ' SystemName and DisplayName sit at 6 and 7, after the student columns. Here they are both
        ' 50 wide, whereas DeltaCategory gives them 30 and 50.
        lstCols(6).Add("50")
        lstCols(6).Add("system.string")
        lstCols(6).Add("System Name")
        lstCols(6).Add("True")

        lstCols(7).Add("DisplayName")
        lstCols(7).Add("50")
        lstCols(7).Add("system.string")
        lstCols(7).Add("Display Name")
        lstCols(7).Add("True")

        lstCols(8).Add("Value")
        lstCols(8).Add("50")
        ' Value is system.decimal and is the last entry, at index 8, matching the loop bound.
        lstCols(8).Add("system.decimal")
        lstCols(8).Add("Value")
        lstCols(8).Add("True")


        Return lstCols
    End Function


    ''' <summary>
    ''' Each read rebuilds the twelve-entry enrolment information layout.
    ''' </summary>
    Public ReadOnly Property vDelta_Enrolment_InformationColumnList As List(Of List(Of String))
        Get
            Return vDelta_Enrolment_InformationColumnArrayList()
        End Get
    End Property
    ''' <summary>
    ''' Lays out 12 columns, indices 0 to 11. Imported_Date is the last entry, at index 11.
    ''' </summary>
    Private Function vDelta_Enrolment_InformationColumnArrayList() As List(Of List(Of String))
        Dim lstCols As New List(Of List(Of String))

        ' The upper bound 11 matches the last index used below.
        For i = 0 To 11
            lstCols.Add(New List(Of String))
        Next

        lstCols(0).Add("ID")
        lstCols(0).Add("1")
        lstCols(0).Add("system.int32")
        lstCols(0).Add("ID")
        lstCols(0).Add("False")

        lstCols(1).Add("AcademicYearID")
        lstCols(1).Add("50")
        lstCols(1).Add("system.string")
        lstCols(1).Add("AcademicYearID")
        lstCols(1).Add("True")

        lstCols(2).Add("StudentRef")
        lstCols(2).Add("50")
        lstCols(2).Add("system.string")
        lstCols(2).Add("StudentRef")
        lstCols(2).Add("True")

        lstCols(3).Add("Surname")
        lstCols(3).Add("50")
        lstCols(3).Add("system.string")
        lstCols(3).Add("Surname")
        lstCols(3).Add("True")

        lstCols(4).Add("Forenames")
        lstCols(4).Add("50")
        lstCols(4).Add("system.string")
        lstCols(4).Add("Forenames")
        lstCols(4).Add("True")

        lstCols(5).Add("CourseCode")
        lstCols(5).Add("50")
        lstCols(5).Add("system.string")
        ' The caption here is "Course Code" with a space. The in-year grade layout shows
        ' "CourseCode".
        lstCols(5).Add("Course Code")
        lstCols(5).Add("True")

        ' The field name here is OverallCompletionID while its caption is CompletionID. Lookups
        ' must use the first entry, the field name, and not the caption.
        lstCols(6).Add("OverallCompletionID")
        lstCols(6).Add("50")
        lstCols(6).Add("system.int32")
        lstCols(6).Add("CompletionID")
        lstCols(6).Add("True")


        lstCols(7).Add("CompletionName")
        lstCols(7).Add("50")
        lstCols(7).Add("system.string")
        lstCols(7).Add("CompletionName")
        lstCols(7).Add("True")

        lstCols(8).Add("DeltaCategoryName")
        ' Apart from ID, each non-Information column in this layout is 50 wide.
        lstCols(8).Add("50")
        lstCols(8).Add("system.string")
        lstCols(8).Add("Delta Category Name")
        lstCols(8).Add("True")

        lstCols(9).Add("Value")
        lstCols(9).Add("50")
        ' Value is system.decimal, the same type it has in the student value layout.
        lstCols(9).Add("system.decimal")
        lstCols(9).Add("Value")
        lstCols(9).Add("True")

        ' Information is given width 200, four times the 50 used by the other data columns in this
        ' layout.
        lstCols(10).Add("Information")
        lstCols(10).Add("200")
        lstCols(10).Add("system.string")
        lstCols(10).Add("Information")
        lstCols(10).Add("True")

        lstCols(11).Add("Imported_Date")
        lstCols(11).Add("50")
        lstCols(11).Add("system.datetime")
        lstCols(11).Add("Imported Date")
        lstCols(11).Add("True")
        ' Returns 12 entries, indices 0 to 11.
        Return lstCols
    End Function


    ''' <summary>
    ''' Each read rebuilds the nine-entry intervention layout.
    ''' </summary>
    Public ReadOnly Property vDelta_StudentInterventionColumnList As List(Of List(Of String))
        Get
            Return vDelta_StudentInterventionColumnArrayList()
        End Get
    End Property
    ''' <summary>
    ''' Lays out 9 columns, indices 0 to 8. It shares its first six columns, ID through CourseCode,
    ''' with the enrolment information layout. Information and Imported_Date come at indices 7 and 8
    ''' instead of 10 and 11.
    ''' </summary>
    Private Function vDelta_StudentInterventionColumnArrayList() As List(Of List(Of String))
        Dim lstCols As New List(Of List(Of String))

        ' The upper bound 8 matches the last index used below.
        For i = 0 To 8
            lstCols.Add(New List(Of String))
        Next

        lstCols(0).Add("ID")
        lstCols(0).Add("1")
        lstCols(0).Add("system.int32")
        lstCols(0).Add("ID")
        lstCols(0).Add("False")

        lstCols(1).Add("AcademicYearID")
        lstCols(1).Add("50")
        lstCols(1).Add("system.string")
        lstCols(1).Add("AcademicYearID")
        lstCols(1).Add("True")

        lstCols(2).Add("StudentRef")
        lstCols(2).Add("50")
        lstCols(2).Add("system.string")
        lstCols(2).Add("StudentRef")
        lstCols(2).Add("True")

        lstCols(3).Add("Surname")
        lstCols(3).Add("50")
        lstCols(3).Add("system.string")
        lstCols(3).Add("Surname")
        lstCols(3).Add("True")

        lstCols(4).Add("Forenames")
        lstCols(4).Add("50")
        lstCols(4).Add("system.string")
        lstCols(4).Add("Forenames")
        lstCols(4).Add("True")

        lstCols(5).Add("CourseCode")
        lstCols(5).Add("50")
        lstCols(5).Add("system.string")
        lstCols(5).Add("Course Code")
        lstCols(5).Add("True")


        lstCols(6).Add("InterventionDate")
        lstCols(6).Add("50")
        ' InterventionDate takes index 6, the place that OverallCompletionID holds in the
        ' enrolment information layout. The two layouts diverge from this index on.
        lstCols(6).Add("system.datetime")
        lstCols(6).Add("Intervention Date")
        lstCols(6).Add("True")

        ' Information again gets width 200, against 50 for the other data columns in this layout.
        lstCols(7).Add("Information")
        lstCols(7).Add("200")
        lstCols(7).Add("system.string")
        lstCols(7).Add("Information")
        lstCols(7).Add("True")
        lstCols(8).Add("Imported_Date")
        ' Imported_Date at index 8 is the last entry, matching the loop bound of 8.
        lstCols(8).Add("50")
        lstCols(8).Add("system.datetime")
        lstCols(8).Add("Imported Date")
        lstCols(8).Add("True")

        ' Returns nine entries, each holding five strings.
        Return lstCols
    End Function

    ''' <summary>
    ''' Like the other properties, this getter calls its builder again on every read.
    ''' </summary>
    Public ReadOnly Property vDelta_StudentInformationFlagColumnList As List(Of List(Of String))
        Get
            Return vDelta_StudentInformationFlagColumnArrayList()
        End Get
    End Property
End Class
