Partial Public Class DataSourceColumnSpecification

    ''' <summary>
    ''' Builds the column list for the entry learning aim view by qualification details. The outer
    ''' list is indexed by column position. Each inner list holds exactly five strings in the order
    ''' Name, Size, Type, Header, then the True/False flag under the MOE heading, so the five Adds
    ''' on each line must keep that order.
    ''' </summary>
    Private Function vEngMatStudentEntryLearningAim_ByQualDetailsColumnArrayList() As List(Of List(Of String))
        ' ColumnList starts with Count 0, so every slot must be created by the loop below before
        ' any ColumnList(n).Add runs. Indexing a List(Of T) at or past its Count throws; it does
        ' not grow the list.
        Dim ColumnList As New List(Of List(Of String))
        ' The loop bound must equal the highest column index used below. 0 To 9 makes ten empty
        ' lists, one for each of columns 0 to 9. If a column is added without raising the bound,
        ' ColumnList(10) throws ArgumentOutOfRangeException. If the bound is raised without
        ' filling the new slot, that slot stays an empty inner list.
        For iIdx As Integer = 0 To 9
            ' Each pass adds a separate new inner list, so the ten slots share no instance and an
            ' Add on column 3 cannot land in column 4. After the loop, Count is 10 and each slot
            ' holds zero strings until its line below fills it.
            ColumnList.Add(New List(Of String))
        Next

        '--Index--                                                                           ----Name----              --Size--     ---Type----                           ---Header---                   --MOE--
        ColumnList(0).Add("ID") : ColumnList(0).Add("1") : ColumnList(0).Add("system.int32") : ColumnList(0).Add("ID") : ColumnList(0).Add("False")
        ' Size, type and flag are stored as strings like the name and header. "25",
        ' "system.string" and "False" reach callers as text, not as a number, a type or a Boolean.
        ColumnList(1).Add("AcademicYearID") : ColumnList(1).Add("25") : ColumnList(1).Add("system.string") : ColumnList(1).Add("Academic Year ID") : ColumnList(1).Add("False")
        ' StudentRef is the first column here whose flag is "True". ID and AcademicYearID before
        ' it both carry "False", so the flag varies per column and cannot be assumed from
        ' position.
        ColumnList(2).Add("StudentRef") : ColumnList(2).Add("25") : ColumnList(2).Add("system.string") : ColumnList(2).Add("Student Ref") : ColumnList(2).Add("True")
        ' Surname and Forenames use size "30", wider than the "25" of the reference columns, so
        ' each column carries its own width rather than one shared value.
        ColumnList(3).Add("Surname") : ColumnList(3).Add("30") : ColumnList(3).Add("system.string") : ColumnList(3).Add("Surname") : ColumnList(3).Add("True")
        ColumnList(4).Add("Forenames") : ColumnList(4).Add("30") : ColumnList(4).Add("system.string") : ColumnList(4).Add("Forenames") : ColumnList(4).Add("True")
        ' Name and header differ here. The name is EntryLearningAimRef, but the header drops
        ' "Entry" and reads "Learning Aim Ref", so searching the header text for the name finds
        ' nothing.
        ColumnList(5).Add("EntryLearningAimRef") : ColumnList(5).Add("25") : ColumnList(5).Add("system.string") : ColumnList(5).Add("Learning Aim Ref") : ColumnList(5).Add("True")
        ' LearningAimRefTitle has the widest size in this list, "40", and its header is shortened
        ' to the single word "Title".
        ColumnList(6).Add("LearningAimRefTitle") : ColumnList(6).Add("40") : ColumnList(6).Add("system.string") : ColumnList(6).Add("Title") : ColumnList(6).Add("True")
        ' Grade and MappedGrade are both typed "system.string" with size "20", so grades are
        ' carried as text here. CappedPoints below is the one numeric grade-related column.
        ColumnList(7).Add("Grade") : ColumnList(7).Add("20") : ColumnList(7).Add("system.string") : ColumnList(7).Add("Grade") : ColumnList(7).Add("True")
        ColumnList(8).Add("MappedGrade") : ColumnList(8).Add("20") : ColumnList(8).Add("system.string") : ColumnList(8).Add("Mapped Grade") : ColumnList(8).Add("True")
        ' CappedPoints is the only "system.decimal" column in this list. Column 0 is
        ' "system.int32" and columns 1 to 8 are all "system.string". Its index, 9, is the highest
        ' used, which is why the loop above runs 0 To 9.
        ColumnList(9).Add("CappedPoints") : ColumnList(9).Add("20") : ColumnList(9).Add("system.decimal") : ColumnList(9).Add("Capped Points") : ColumnList(9).Add("True")


        ' A new list is built on every call, so each caller gets its own lists and changes made to
        ' one do not appear in later calls.
        Return ColumnList
    End Function

    ''' <summary>
    ''' Each Get runs the builder again, so every read rebuilds all 105 inner lists.
    ''' </summary>
    Public ReadOnly Property EngMat_Maths_InYearColumnList As List(Of List(Of String))
        Get
            ' The builder's result is passed straight through. A caller that edits the returned
            ' lists changes only that result, and the next Get starts again from the full set of
            ' columns.
            Return EngMat_Maths_InYearColumnArrayList()
        End Get
    End Property
    ''' <summary>
    ''' Builds the column list behind EngMat_Maths_InYearColumnList in the same five-string layout
    ''' as the shorter builder: Name, Size, Type, Header and the MOE flag, with one inner list for
    ''' each index from 0 to 104.
    ''' </summary>
    Private Function EngMat_Maths_InYearColumnArrayList() As List(Of List(Of String))
        ' As in the shorter builder, a new outer list is made on each call, so no two callers or
        ' reads ever share these inner lists.
        Dim ColumnList As New List(Of List(Of String))
        ' 0 To 104 gives 105 slots, matching indices 0 to 104 below. The same rule applies as in
        ' the shorter list: the bound and the highest index used must move together when columns
        ' are added or removed.
        For iIdx As Integer = 0 To 104
            ' Each pass creates a distinct empty inner list. After 105 passes, slots 0 to 104
            ' exist, and each is filled by exactly one line below.
            ColumnList.Add(New List(Of String))
        Next

        '--Index--                                                                           ----Name----              --Size--     ---Type----                           ---Header---                   --MOE--
        ColumnList(0).Add("ID") : ColumnList(0).Add("1") : ColumnList(0).Add("system.int32") : ColumnList(0).Add("ID") : ColumnList(0).Add("False")
        ' EngMatType at index 1 has no counterpart in the shorter list, so every later column sits
        ' one index higher there. For example, AcademicYearID is 1 in the shorter list but 2 here,
        ' and its flag is "False" there but "True" here. Indexes cannot be shared between the two
        ' lists.
        ColumnList(1).Add("EngMatType") : ColumnList(1).Add("25") : ColumnList(1).Add("system.string") : ColumnList(1).Add("Type") : ColumnList(1).Add("True")
        ColumnList(2).Add("AcademicYearID") : ColumnList(2).Add("25") : ColumnList(2).Add("system.string") : ColumnList(2).Add("Academic Year ID") : ColumnList(2).Add("True")
        ' AcademicYearNo is "system.int32", while AcademicYearID beside it is "system.string".
        ' Like the ID columns at 0, 11 and 26, it carries the flag "False".
        ColumnList(3).Add("AcademicYearNo") : ColumnList(3).Add("25") : ColumnList(3).Add("system.int32") : ColumnList(3).Add("Academic Year No") : ColumnList(3).Add("False")
        ColumnList(4).Add("StudentRef") : ColumnList(4).Add("25") : ColumnList(4).Add("system.string") : ColumnList(4).Add("Student Ref") : ColumnList(4).Add("True")
        ColumnList(5).Add("Surname") : ColumnList(5).Add("30") : ColumnList(5).Add("system.string") : ColumnList(5).Add("Surname") : ColumnList(5).Add("True")
        ColumnList(6).Add("Forenames") : ColumnList(6).Add("30") : ColumnList(6).Add("system.string") : ColumnList(6).Add("Forenames") : ColumnList(6).Add("True")
        ' Gender has size "15", the smallest size in this list apart from ID's "1".
        ColumnList(7).Add("Gender") : ColumnList(7).Add("15") : ColumnList(7).Add("system.string") : ColumnList(7).Add("Gender") : ColumnList(7).Add("True")
        ' DOB is typed "system.datetime". Its size "25" is still text, like every other size in
        ' the list.
        ColumnList(8).Add("DOB") : ColumnList(8).Add("25") : ColumnList(8).Add("system.datetime") : ColumnList(8).Add("DOB") : ColumnList(8).Add("True")
        ' AgeOn31Aug is "system.int32". Its header inserts spaces but keeps "31Aug" joined as it
        ' appears in the name.
        ColumnList(9).Add("AgeOn31Aug") : ColumnList(9).Add("30") : ColumnList(9).Add("system.int32") : ColumnList(9).Add("Age On 31Aug") : ColumnList(9).Add("True")
        ColumnList(10).Add("CurrentYear") : ColumnList(10).Add("15") : ColumnList(10).Add("system.string") : ColumnList(10).Add("Current Year") : ColumnList(10).Add("True")
        ' Ethnicity uses an ID, Code, Definition triple at 11, 12 and 13. The int32 ID is flagged
        ' "False", while the code and definition strings are flagged "True". The LLDD triple at 26
        ' to 28 repeats this exact pattern.
        ColumnList(11).Add("EthnicityID") : ColumnList(11).Add("25") : ColumnList(11).Add("system.int32") : ColumnList(11).Add("EthnicityID") : ColumnList(11).Add("False")
        ColumnList(12).Add("EthnicityCode") : ColumnList(12).Add("25") : ColumnList(12).Add("system.string") : ColumnList(12).Add("Ethnicity Code") : ColumnList(12).Add("True")
        ColumnList(13).Add("EthnicityDefinition") : ColumnList(13).Add("25") : ColumnList(13).Add("system.string") : ColumnList(13).Add("Ethnicity Definition") : ColumnList(13).Add("True")
        ColumnList(14).Add("TutorGroupCode") : ColumnList(14).Add("25") : ColumnList(14).Add("system.string") : ColumnList(14).Add("Tutor Group") : ColumnList(14).Add("True")
        ' Columns 15 to 22 hold StudentUserDefinedString1 to 8, and each header is identical to
        ' its name. The index is 14 plus the number, so StudentUserDefinedString5 sits at 19.
        ColumnList(15).Add("StudentUserDefinedString1") : ColumnList(15).Add("25") : ColumnList(15).Add("system.string") : ColumnList(15).Add("StudentUserDefinedString1") : ColumnList(15).Add("True")
        ColumnList(16).Add("StudentUserDefinedString2") : ColumnList(16).Add("25") : ColumnList(16).Add("system.string") : ColumnList(16).Add("StudentUserDefinedString2") : ColumnList(16).Add("True")
        ColumnList(17).Add("StudentUserDefinedString3") : ColumnList(17).Add("25") : ColumnList(17).Add("system.string") : ColumnList(17).Add("StudentUserDefinedString3") : ColumnList(17).Add("True")
        ColumnList(18).Add("StudentUserDefinedString4") : ColumnList(18).Add("25") : ColumnList(18).Add("system.string") : ColumnList(18).Add("StudentUserDefinedString4") : ColumnList(18).Add("True")
        ColumnList(19).Add("StudentUserDefinedString5") : ColumnList(19).Add("25") : ColumnList(19).Add("system.string") : ColumnList(19).Add("StudentUserDefinedString5") : ColumnList(19).Add("True")
        ColumnList(20).Add("StudentUserDefinedString6") : ColumnList(20).Add("25") : ColumnList(20).Add("system.string") : ColumnList(20).Add("StudentUserDefinedString6") : ColumnList(20).Add("True")
        ColumnList(21).Add("StudentUserDefinedString7") : ColumnList(21).Add("25") : ColumnList(21).Add("system.string") : ColumnList(21).Add("StudentUserDefinedString7") : ColumnList(21).Add("True")
        ColumnList(22).Add("StudentUserDefinedString8") : ColumnList(22).Add("25") : ColumnList(22).Add("system.string") : ColumnList(22).Add("StudentUserDefinedString8") : ColumnList(22).Add("True")
        ' The user-defined numbers at 23 and 24 are "system.decimal". The first has no "1" suffix
        ' and the second ends in "2", so a name built by appending a number would miss index 23.
        ColumnList(23).Add("StudentUserDefinedNumber") : ColumnList(23).Add("25") : ColumnList(23).Add("system.decimal") : ColumnList(23).Add("StudentUserDefinedNumber") : ColumnList(23).Add("True")
        ColumnList(24).Add("StudentUserDefinedNumber2") : ColumnList(24).Add("25") : ColumnList(24).Add("system.decimal") : ColumnList(24).Add("StudentUserDefinedNumber2") : ColumnList(24).Add("True")
        ' StudentUserDefinedDate at 25 is the second "system.datetime" column after DOB, and it
        ' closes the user-defined block that runs from 15 to 25.
        ColumnList(25).Add("StudentUserDefinedDate") : ColumnList(25).Add("25") : ColumnList(25).Add("system.datetime") : ColumnList(25).Add("StudentUserDefinedDate") : ColumnList(25).Add("True")
        ' This ID, Code, Definition triple at 26 to 28 mirrors ethnicity at 11 to 13. The int32 ID
        ' is flagged "False", and the two string columns are flagged "True".
        ColumnList(26).Add("LLDDandHealthProblemID") : ColumnList(26).Add("25") : ColumnList(26).Add("system.int32") : ColumnList(26).Add("LLDD and Health Problem ID") : ColumnList(26).Add("False")
        ColumnList(27).Add("LLDDandHealthProblemCode") : ColumnList(27).Add("25") : ColumnList(27).Add("system.string") : ColumnList(27).Add("LLDD and Health Problem Code") : ColumnList(27).Add("True")
        ColumnList(28).Add("LLDDandHealthProblemDefinition") : ColumnList(28).Add("25") : ColumnList(28).Add("system.string") : ColumnList(28).Add("LLDD and Health Problem Definition") : ColumnList(28).Add("True")
        ' Columns 29 to 32 are the only "system.boolean" columns in either list. Their "True" flag
        ' is a separate string from the type, so it says nothing about the column's values.
        ColumnList(29).Add("FreeSchoolMeal") : ColumnList(29).Add("25") : ColumnList(29).Add("system.boolean") : ColumnList(29).Add("Free School Meal") : ColumnList(29).Add("True")
        ColumnList(30).Add("Exempt_DiffDisab") : ColumnList(30).Add("25") : ColumnList(30).Add("system.boolean") : ColumnList(30).Add("Exempt DiffDisab") : ColumnList(30).Add("True")
        ColumnList(31).Add("Exempt_Overseas") : ColumnList(31).Add("25") : ColumnList(31).Add("system.boolean") : ColumnList(31).Add("Exempt Overseas") : ColumnList(31).Add("True")
        ColumnList(32).Add("Exempt_LessThan150Hrs") : ColumnList(32).Add("25") : ColumnList(32).Add("system.boolean") : ColumnList(32).Add("Exempt LessThan150Hrs") : ColumnList(32).Add("True")
        ' PriorAttainment_KS4 starts the block of decimal point columns, with size "20". The
        ' name's underscore becomes a space in the header.
        ColumnList(33).Add("PriorAttainment_KS4") : ColumnList(33).Add("20") : ColumnList(33).Add("system.decimal") : ColumnList(33).Add("Prior Attainment KS4") : ColumnList(33).Add("True")
        ' QOE is flagged "False", unlike the point columns beside it, and its header "QOE Pts"
        ' adds a word that is not in the name.
        ColumnList(34).Add("QOE") : ColumnList(34).Add("20") : ColumnList(34).Add("system.decimal") : ColumnList(34).Add("QOE Pts") : ColumnList(34).Add("False")
        ColumnList(35).Add("StartPoints") : ColumnList(35).Add("15") : ColumnList(35).Add("system.decimal") : ColumnList(35).Add("Start Points") : ColumnList(35).Add("True")
        ' InitialStart has the same header, "Start Points", as StartPoints above. Header text
        ' therefore does not identify a column uniquely, and only Name does.
        ColumnList(36).Add("InitialStart") : ColumnList(36).Add("15") : ColumnList(36).Add("system.decimal") : ColumnList(36).Add("Start Points") : ColumnList(36).Add("True")
        ' StartQOE_HighestGrade is "system.string", not decimal like the point columns before it,
        ' so the grade is kept as text.
        ColumnList(37).Add("StartQOE_HighestGrade") : ColumnList(37).Add("15") : ColumnList(37).Add("system.string") : ColumnList(37).Add("QOE Start Grade") : ColumnList(37).Add("True")
        ' From here on, most Cumulative columns reuse the header of the column before them. For
        ' example, CumulativeStartQOE_HighestGrade and StartQOE_HighestGrade both show "QOE Start
        ' Grade", and CumulativeProgress and Progress both show "Progress Points".
        ColumnList(38).Add("CumulativeStartQOE_HighestGrade") : ColumnList(38).Add("15") : ColumnList(38).Add("system.string") : ColumnList(38).Add("QOE Start Grade") : ColumnList(38).Add("True")
        ' StartQOE_HighestQualType and its Cumulative twin at 40 form another pair that shares the
        ' header "QOE Start QualType". In each such pair here, the Cumulative column directly
        ' follows its base column.
        ColumnList(39).Add("StartQOE_HighestQualType") : ColumnList(39).Add("15") : ColumnList(39).Add("system.string") : ColumnList(39).Add("QOE Start QualType") : ColumnList(39).Add("True")
        ColumnList(40).Add("CumulativeStartQOE_HighestQualType") : ColumnList(40).Add("15") : ColumnList(40).Add("system.string") : ColumnList(40).Add("QOE Start QualType") : ColumnList(40).Add("True")
        ' StartInfo and CumulativeStartInfo at 41 and 42 are strings of size "25" and share the
        ' header "Start Info", so only the names tell them apart.
        ColumnList(41).Add("StartInfo") : ColumnList(41).Add("25") : ColumnList(41).Add("system.string") : ColumnList(41).Add("Start Info") : ColumnList(41).Add("True")
        ColumnList(42).Add("CumulativeStartInfo") : ColumnList(42).Add("25") : ColumnList(42).Add("system.string") : ColumnList(42).Add("Start Info") : ColumnList(42).Add("True")
        ' Enr_MaxPts has no Cumulative twin, and its header "Max Avail Pts" does not follow its
        ' name. Lookups must use the name.
        ColumnList(43).Add("Enr_MaxPts") : ColumnList(43).Add("20") : ColumnList(43).Add("system.decimal") : ColumnList(43).Add("Max Avail Pts") : ColumnList(43).Add("True")
        ' MaxPotentialProgress at 44 and CumulativeMaxPotentialProgress at 45 are both decimal
        ' with size "20" and share one header.
        ColumnList(44).Add("MaxPotentialProgress") : ColumnList(44).Add("20") : ColumnList(44).Add("system.decimal") : ColumnList(44).Add("Max Potential Progress") : ColumnList(44).Add("True")
        ColumnList(45).Add("CumulativeMaxPotentialProgress") : ColumnList(45).Add("20") : ColumnList(45).Add("system.decimal") : ColumnList(45).Add("Max Potential Progress") : ColumnList(45).Add("True")
        ' Enr and IsEnrolled are both flagged "False". IsEnrolled is typed "system.string" rather
        ' than "system.boolean", unlike columns 29 to 32.
        ColumnList(46).Add("Enr") : ColumnList(46).Add("20") : ColumnList(46).Add("system.decimal") : ColumnList(46).Add("Enrol Pts") : ColumnList(46).Add("False")
        ColumnList(47).Add("IsEnrolled") : ColumnList(47).Add("15") : ColumnList(47).Add("system.string") : ColumnList(47).Add("Is Enrolled") : ColumnList(47).Add("False")
        ' Columns 48 to 52 are the count columns: "system.int32", size "15", flagged "True".
        ' WDNumDays at 51 puts "Num" after "WD" in its name but before it in its header.
        ColumnList(48).Add("NumCont") : ColumnList(48).Add("15") : ColumnList(48).Add("system.int32") : ColumnList(48).Add("Num Cont") : ColumnList(48).Add("True")
        ColumnList(49).Add("NumComp") : ColumnList(49).Add("15") : ColumnList(49).Add("system.int32") : ColumnList(49).Add("Num Comp") : ColumnList(49).Add("True")
        ColumnList(50).Add("NumWD") : ColumnList(50).Add("15") : ColumnList(50).Add("system.int32") : ColumnList(50).Add("Num WD") : ColumnList(50).Add("True")
        ColumnList(51).Add("WDNumDays") : ColumnList(51).Add("15") : ColumnList(51).Add("system.int32") : ColumnList(51).Add("Num WD Days") : ColumnList(51).Add("True")
        ColumnList(52).Add("NumApproved") : ColumnList(52).Add("15") : ColumnList(52).Add("system.int32") : ColumnList(52).Add("Num Approved") : ColumnList(52).Add("True")
        ' EndPoints is a single decimal column with no Cumulative twin. The pairs resume at 54.
        ColumnList(53).Add("EndPoints") : ColumnList(53).Add("15") : ColumnList(53).Add("system.decimal") : ColumnList(53).Add("End Points") : ColumnList(53).Add("True")
        ' Progress at 54 and CumulativeProgress at 55 share the header "Progress Points".
        ColumnList(54).Add("Progress") : ColumnList(54).Add("15") : ColumnList(54).Add("system.decimal") : ColumnList(54).Add("Progress Points") : ColumnList(54).Add("True")
        ColumnList(55).Add("CumulativeProgress") : ColumnList(55).Add("15") : ColumnList(55).Add("system.decimal") : ColumnList(55).Add("Progress Points") : ColumnList(55).Add("True")
        ' CappedProgress at 56 and CumulativeCappedProgress at 57 share the header "Capped
        ' Progress Points", in the same base-then-Cumulative order.
        ColumnList(56).Add("CappedProgress") : ColumnList(56).Add("15") : ColumnList(56).Add("system.decimal") : ColumnList(56).Add("Capped Progress Points") : ColumnList(56).Add("True")
        ColumnList(57).Add("CumulativeCappedProgress") : ColumnList(57).Add("15") : ColumnList(57).Add("system.decimal") : ColumnList(57).Add("Capped Progress Points") : ColumnList(57).Add("True")
        ' CurrentAcademicYear is a string and CurrentAcademicYearNo is an int32, matching the
        ' types of AcademicYearID at 2 and AcademicYearNo at 3. Both current-year columns are
        ' flagged "False".
        ColumnList(58).Add("CurrentAcademicYear") : ColumnList(58).Add("15") : ColumnList(58).Add("system.string") : ColumnList(58).Add("Current Academic Year") : ColumnList(58).Add("False")
        ColumnList(59).Add("CurrentAcademicYearNo") : ColumnList(59).Add("15") : ColumnList(59).Add("system.int32") : ColumnList(59).Add("Current Academic Year No") : ColumnList(59).Add("False")
        ' The in-year figures come in triples of Points, Progress and Cumulative Progress for
        ' periods 1 to 12, starting at index 60. Period n starts at 60 + 3 × (n − 1). For example,
        ' period 5 sits at 72, 73 and 74, and period 12 ends at 95. Inserting a column anywhere
        ' before 96 shifts every later index.
        ColumnList(60).Add("IYPoints1") : ColumnList(60).Add("15") : ColumnList(60).Add("system.decimal") : ColumnList(60).Add("IY Points 1") : ColumnList(60).Add("True")
        ' Going the other way, an index i from 60 to 95 belongs to period (i − 60) \ 3 + 1, and (i
        ' − 60) Mod 3 gives Points (0), Progress (1) or Cumulative (2). For example, 88 gives 28 \
        ' 3 + 1 = 10 and 28 Mod 3 = 1, which is IYProgress10.
        ColumnList(61).Add("IYProgress1") : ColumnList(61).Add("15") : ColumnList(61).Add("system.decimal") : ColumnList(61).Add("IY Progress 1") : ColumnList(61).Add("True")
        ' Within each period, the Progress and Cumulative Progress columns share one header, here
        ' "IY Progress 1", so the header cannot tell 61 from 62.
        ColumnList(62).Add("CumulativeIYProgress1") : ColumnList(62).Add("15") : ColumnList(62).Add("system.decimal") : ColumnList(62).Add("IY Progress 1") : ColumnList(62).Add("True")
        ColumnList(63).Add("IYPoints2") : ColumnList(63).Add("15") : ColumnList(63).Add("system.decimal") : ColumnList(63).Add("IY Points 2") : ColumnList(63).Add("True")
        ColumnList(64).Add("IYProgress2") : ColumnList(64).Add("15") : ColumnList(64).Add("system.decimal") : ColumnList(64).Add("IY Progress 2") : ColumnList(64).Add("True")
        ColumnList(65).Add("CumulativeIYProgress2") : ColumnList(65).Add("15") : ColumnList(65).Add("system.decimal") : ColumnList(65).Add("IY Progress 2") : ColumnList(65).Add("True")
        ' Period 3 starts at 60 + 3 × 2 = 66. Each triple uses size "15", type "system.decimal"
        ' and the flag "True".
        ColumnList(66).Add("IYPoints3") : ColumnList(66).Add("15") : ColumnList(66).Add("system.decimal") : ColumnList(66).Add("IY Points 3") : ColumnList(66).Add("True")
        ColumnList(67).Add("IYProgress3") : ColumnList(67).Add("15") : ColumnList(67).Add("system.decimal") : ColumnList(67).Add("IY Progress 3") : ColumnList(67).Add("True")
        ColumnList(68).Add("CumulativeIYProgress3") : ColumnList(68).Add("15") : ColumnList(68).Add("system.decimal") : ColumnList(68).Add("IY Progress 3") : ColumnList(68).Add("True")
        ColumnList(69).Add("IYPoints4") : ColumnList(69).Add("15") : ColumnList(69).Add("system.decimal") : ColumnList(69).Add("IY Points 4") : ColumnList(69).Add("True")
        ColumnList(70).Add("IYProgress4") : ColumnList(70).Add("15") : ColumnList(70).Add("system.decimal") : ColumnList(70).Add("IY Progress 4") : ColumnList(70).Add("True")
        ColumnList(71).Add("CumulativeIYProgress4") : ColumnList(71).Add("15") : ColumnList(71).Add("system.decimal") : ColumnList(71).Add("IY Progress 4") : ColumnList(71).Add("True")
        ColumnList(72).Add("IYPoints5") : ColumnList(72).Add("15") : ColumnList(72).Add("system.decimal") : ColumnList(72).Add("IY Points 5") : ColumnList(72).Add("True")
        ColumnList(73).Add("IYProgress5") : ColumnList(73).Add("15") : ColumnList(73).Add("system.decimal") : ColumnList(73).Add("IY Progress 5") : ColumnList(73).Add("True")
        ColumnList(74).Add("CumulativeIYProgress5") : ColumnList(74).Add("15") : ColumnList(74).Add("system.decimal") : ColumnList(74).Add("IY Progress 5") : ColumnList(74).Add("True")
        ColumnList(75).Add("IYPoints6") : ColumnList(75).Add("15") : ColumnList(75).Add("system.decimal") : ColumnList(75).Add("IY Points 6") : ColumnList(75).Add("True")
        ColumnList(76).Add("IYProgress6") : ColumnList(76).Add("15") : ColumnList(76).Add("system.decimal") : ColumnList(76).Add("IY Progress 6") : ColumnList(76).Add("True")
        ColumnList(77).Add("CumulativeIYProgress6") : ColumnList(77).Add("15") : ColumnList(77).Add("system.decimal") : ColumnList(77).Add("IY Progress 6") : ColumnList(77).Add("True")
        ' Period 7 starts at 60 + 3 × 6 = 78, so IYPoints7, IYProgress7 and CumulativeIYProgress7
        ' sit at 78, 79 and 80.
        ColumnList(78).Add("IYPoints7") : ColumnList(78).Add("15") : ColumnList(78).Add("system.decimal") : ColumnList(78).Add("IY Points 7") : ColumnList(78).Add("True")
        ColumnList(79).Add("IYProgress7") : ColumnList(79).Add("15") : ColumnList(79).Add("system.decimal") : ColumnList(79).Add("IY Progress 7") : ColumnList(79).Add("True")
        ColumnList(80).Add("CumulativeIYProgress7") : ColumnList(80).Add("15") : ColumnList(80).Add("system.decimal") : ColumnList(80).Add("IY Progress 7") : ColumnList(80).Add("True")
        ColumnList(81).Add("IYPoints8") : ColumnList(81).Add("15") : ColumnList(81).Add("system.decimal") : ColumnList(81).Add("IY Points 8") : ColumnList(81).Add("True")
        ColumnList(82).Add("IYProgress8") : ColumnList(82).Add("15") : ColumnList(82).Add("system.decimal") : ColumnList(82).Add("IY Progress 8") : ColumnList(82).Add("True")
        ColumnList(83).Add("CumulativeIYProgress8") : ColumnList(83).Add("15") : ColumnList(83).Add("system.decimal") : ColumnList(83).Add("IY Progress 8") : ColumnList(83).Add("True")
        ColumnList(84).Add("IYPoints9") : ColumnList(84).Add("15") : ColumnList(84).Add("system.decimal") : ColumnList(84).Add("IY Points 9") : ColumnList(84).Add("True")
        ColumnList(85).Add("IYProgress9") : ColumnList(85).Add("15") : ColumnList(85).Add("system.decimal") : ColumnList(85).Add("IY Progress 9") : ColumnList(85).Add("True")
        ColumnList(86).Add("CumulativeIYProgress9") : ColumnList(86).Add("15") : ColumnList(86).Add("system.decimal") : ColumnList(86).Add("IY Progress 9") : ColumnList(86).Add("True")
        ' From period 10 on, the period number has two digits, but only the names and headers
        ' change; the index rule stays 60 + 3 × (n − 1), giving 87 here.
        ColumnList(87).Add("IYPoints10") : ColumnList(87).Add("15") : ColumnList(87).Add("system.decimal") : ColumnList(87).Add("IY Points 10") : ColumnList(87).Add("True")
        ColumnList(88).Add("IYProgress10") : ColumnList(88).Add("15") : ColumnList(88).Add("system.decimal") : ColumnList(88).Add("IY Progress 10") : ColumnList(88).Add("True")
        ColumnList(89).Add("CumulativeIYProgress10") : ColumnList(89).Add("15") : ColumnList(89).Add("system.decimal") : ColumnList(89).Add("IY Progress 10") : ColumnList(89).Add("True")
        ColumnList(90).Add("IYPoints11") : ColumnList(90).Add("15") : ColumnList(90).Add("system.decimal") : ColumnList(90).Add("IY Points 11") : ColumnList(90).Add("True")
        ColumnList(91).Add("IYProgress11") : ColumnList(91).Add("15") : ColumnList(91).Add("system.decimal") : ColumnList(91).Add("IY Progress 11") : ColumnList(91).Add("True")
        ColumnList(92).Add("CumulativeIYProgress11") : ColumnList(92).Add("15") : ColumnList(92).Add("system.decimal") : ColumnList(92).Add("IY Progress 11") : ColumnList(92).Add("True")
        ' Period 12 starts at 60 + 3 × 11 = 93. It is the last numbered period, and the MostRecent
        ' triple follows directly at 96.
        ColumnList(93).Add("IYPoints12") : ColumnList(93).Add("15") : ColumnList(93).Add("system.decimal") : ColumnList(93).Add("IY Points 12") : ColumnList(93).Add("True")
        ColumnList(94).Add("IYProgress12") : ColumnList(94).Add("15") : ColumnList(94).Add("system.decimal") : ColumnList(94).Add("IY Progress 12") : ColumnList(94).Add("True")
        ColumnList(95).Add("CumulativeIYProgress12") : ColumnList(95).Add("15") : ColumnList(95).Add("system.decimal") : ColumnList(95).Add("IY Progress 12") : ColumnList(95).Add("True")
        ' The MostRecent triple keeps the same Points, Progress, Cumulative Progress order as the
        ' numbered periods, at 96, 97 and 98.
        ColumnList(96).Add("IYPointsMostRecent") : ColumnList(96).Add("15") : ColumnList(96).Add("system.decimal") : ColumnList(96).Add("IY Points Most Recent") : ColumnList(96).Add("True")
        ' IYProgressMostRecent and CumulativeIYProgressMostRecent share the header "IY Progress
        ' Most Recent", as the numbered periods do.
        ColumnList(97).Add("IYProgressMostRecent") : ColumnList(97).Add("15") : ColumnList(97).Add("system.decimal") : ColumnList(97).Add("IY Progress Most Recent") : ColumnList(97).Add("True")
        ColumnList(98).Add("CumulativeIYProgressMostRecent") : ColumnList(98).Add("15") : ColumnList(98).Add("system.decimal") : ColumnList(98).Add("IY Progress Most Recent") : ColumnList(98).Add("True")
        ' Columns 99 to 104 form the DfE3Yr block. Its size is "20" throughout, and it mixes
        ' decimal point columns with string columns at 100 and 101.
        ColumnList(99).Add("DfE3Yr_Progress") : ColumnList(99).Add("20") : ColumnList(99).Add("system.decimal") : ColumnList(99).Add("DfE 3Yr Progress") : ColumnList(99).Add("True")
        ' DfE3Yr_Progress_Year is "system.string", not int32 like AcademicYearNo, so the year here
        ' is carried as text.
        ColumnList(100).Add("DfE3Yr_Progress_Year") : ColumnList(100).Add("20") : ColumnList(100).Add("system.string") : ColumnList(100).Add("DfE 3Yr Progress Year") : ColumnList(100).Add("True")
        ' This name starts with "DFE3Yr", with a capital F and E, while its neighbours use
        ' "DfE3Yr". A case-sensitive match on the name must use this exact spelling.
        ColumnList(101).Add("DFE3Yr_Progress_StudentInMeasure") : ColumnList(101).Add("20") : ColumnList(101).Add("system.string") : ColumnList(101).Add("DfE 3Yr In Measure?") : ColumnList(101).Add("True")
        ' College_vs_DfE_Progress is decimal. Its header capitalises "vs" no differently from the
        ' name and only swaps the underscores for spaces.
        ColumnList(102).Add("College_vs_DfE_Progress") : ColumnList(102).Add("20") : ColumnList(102).Add("system.decimal") : ColumnList(102).Add("College vs DfE Progress") : ColumnList(102).Add("True")
        ColumnList(103).Add("DfE3Yr_BaselinePoints") : ColumnList(103).Add("20") : ColumnList(103).Add("system.decimal") : ColumnList(103).Add("DfE Baseline Points") : ColumnList(103).Add("True")
        ' DfE3Yr_HighestPoints at 104 is the highest index used, so it must stay equal to the
        ' loop's upper bound of 104. Appending a column means raising both together.
        ColumnList(104).Add("DfE3Yr_HighestPoints") : ColumnList(104).Add("20") : ColumnList(104).Add("system.decimal") : ColumnList(104).Add("DfE Highest Points") : ColumnList(104).Add("True")

        ' The returned list holds 105 inner lists, each with exactly five strings, and no
        ' reference to it is kept here.
        Return ColumnList
    End Function
    ''' <summary>
    ''' Nothing is stored between reads; each Get calls EngMat_English_InYearColumnArrayList again.
    ''' </summary>
    Public ReadOnly Property EngMat_English_InYearColumnList As List(Of List(Of String))
        Get
            ' The value is whatever EngMat_English_InYearColumnArrayList returns on this read. The
            ' property has no field of its own, so a caller that needs the same instance twice
            ' must keep the first result rather than read again.
            Return EngMat_English_InYearColumnArrayList()
        End Get
    End Property
End Class
