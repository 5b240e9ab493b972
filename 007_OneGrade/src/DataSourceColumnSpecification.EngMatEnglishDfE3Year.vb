' Builds the column layout for a three-year English/Maths progress report as a list of per-column
' string lists, one per output column, indexed 0 to 67. Each inner list holds five strings in a
' fixed order: internal name, width, data type name, display name, and a "True"/"False" show flag.
' The public property rebuilds the whole layout on every read by calling the private builder, so
' callers get a new outer list each time and changing it does not affect later reads. The second
' property passes through to another builder in the same way.
Option Strict Off
Partial Public Class DataSourceColumnSpecification

#Region "English/Math Column List Structure"


    ''' <summary>
    ''' Read-only accessor with no cached field behind it, so each Get runs the full builder again
    ''' and allocates 68 new inner lists plus their strings.
    ''' </summary>
    Public ReadOnly Property EngMat_English_DfE_3_YearColumnList As List(Of List(Of String))
        Get
            Return EngMat_English_DfE_3_YearColumnArrayList()
        End Get
    End Property


    ''' <summary>
    ''' Each column is filled by position, so the order of the outer list is the column order. A
    ''' caller that reads slot 2 of an inner list always gets the data type, and slot 4 the show
    ''' flag.
    ''' </summary>
    Private Function EngMat_English_DfE_3_YearColumnArrayList() As List(Of List(Of String))
        ' The outer list starts empty; indexed writes such as columnsList(5).Add only work once
        ' the loop below has created every inner list.
        Dim columnsList As New List(Of List(Of String))
        ' The bound is inclusive, so 0 To 67 creates 68 lists. Adding a column at index 68 without
        ' raising this bound would throw ArgumentOutOfRangeException at columnsList(68).
        For index = 0 To 67
            ' Every slot gets its own empty list so that each column's five values can be appended
            ' in order with Add.
            columnsList.Add(New List(Of String)())
        Next

        'Internal Name, Width, DataType, (External Name), ShowOnReport, (Description)
        columnsList(0).Add("ID")
        ' Width is stored as text, like every other value, so that all inner lists are List(Of
        ' String). For example, "1" here and "25" for the next column.
        columnsList(0).Add("1")
        ' Type names are .NET full type names written mostly in lower case. All columns carry the
        ' same text form, such as "system.int32", "system.string", "system.decimal",
        ' "system.datetime" and "system.boolean".
        columnsList(0).Add("system.int32")
        columnsList(0).Add("ID")
        ' A fifth value of "False" sets the ShowOnReport slot off, so the ID value is carried in
        ' the layout but not shown. Other key and ordinal columns below, such as index 3, 11, 12
        ' and 27, do the same.
        columnsList(0).Add("False")

        ' Display names may differ from internal names. Here "EngMatType" is shown as "Type".
        columnsList(1).Add("EngMatType")
        columnsList(1).Add("25")
        columnsList(1).Add("system.string")
        columnsList(1).Add("Type")
        columnsList(1).Add("True")

        columnsList(2).Add("AcademicYearID")
        columnsList(2).Add("25")
        columnsList(2).Add("system.string")
        columnsList(2).Add("Academic Year ID")
        columnsList(2).Add("True")

        ' The numeric year ordinal sits next to its text form at index 2 but is hidden, so it can
        ' be used for ordering without appearing on the report.
        columnsList(3).Add("AcademicYearNo")
        columnsList(3).Add("25")
        columnsList(3).Add("system.int32")
        columnsList(3).Add("Academic Year No")
        columnsList(3).Add("False")

        columnsList(4).Add("StudentRef")
        columnsList(4).Add("25")
        columnsList(4).Add("system.string")
        columnsList(4).Add("Student Ref")
        columnsList(4).Add("True")

        columnsList(5).Add("Surname")
        columnsList(5).Add("30")
        columnsList(5).Add("system.string")
        columnsList(5).Add("Surname")
        columnsList(5).Add("True")

        columnsList(6).Add("Forenames")
        columnsList(6).Add("30")
        columnsList(6).Add("system.string")
        columnsList(6).Add("Forenames")
        columnsList(6).Add("True")

        columnsList(7).Add("Gender")
        columnsList(7).Add("15")
        columnsList(7).Add("system.string")
        columnsList(7).Add("Gender")
        columnsList(7).Add("True")

        columnsList(8).Add("DOB")
        columnsList(8).Add("25")
        columnsList(8).Add("system.datetime")
        columnsList(8).Add("DOB")
        columnsList(8).Add("True")

        ' Age is typed as an integer, while the display name keeps the cut-off date in its text.
        columnsList(9).Add("AgeOn31Aug")
        columnsList(9).Add("30")
        columnsList(9).Add("system.int32")
        columnsList(9).Add("Age On 31Aug")
        columnsList(9).Add("True")

        columnsList(10).Add("CurrentYear")
        columnsList(10).Add("15")
        columnsList(10).Add("system.string")
        columnsList(10).Add("Current Year")
        columnsList(10).Add("True")

        ' Current year follows the same pairing as academic year: a visible string at index 10 and
        ' a hidden int32 ordinal here.
        columnsList(11).Add("CurrentYearNo")
        columnsList(11).Add("15")
        columnsList(11).Add("system.int32")
        columnsList(11).Add("Current Year No")
        columnsList(11).Add("False")

        ' Ethnicity is described by three columns: a hidden numeric ID, then a visible code and a
        ' visible definition.
        columnsList(12).Add("EthnicityID")
        columnsList(12).Add("25")
        columnsList(12).Add("system.int32")
        columnsList(12).Add("EthnicityID")
        columnsList(12).Add("False")

        columnsList(13).Add("EthnicityCode")
        columnsList(13).Add("25")
        columnsList(13).Add("system.string")
        columnsList(13).Add("Ethnicity Code")
        columnsList(13).Add("True")

        columnsList(14).Add("EthnicityDefinition")
        columnsList(14).Add("25")
        columnsList(14).Add("system.string")
        columnsList(14).Add("Ethnicity Definition")
        columnsList(14).Add("True")

        columnsList(15).Add("TutorGroupCode")
        columnsList(15).Add("25")
        columnsList(15).Add("system.string")
        columnsList(15).Add("Tutor Group")
        columnsList(15).Add("True")

        '09.03.2020 Add User Defined Sting x 8 and Number X 2
        columnsList(16).Add("StudentUserDefinedString1")
        ' These user-defined columns occupy indices 16 to 26. Their display names equal their
        ' internal names, and all of them are shown.
        columnsList(16).Add("25")
        columnsList(16).Add("system.string")
        columnsList(16).Add("StudentUserDefinedString1")
        columnsList(16).Add("True")

        columnsList(17).Add("StudentUserDefinedString2")
        columnsList(17).Add("25")
        columnsList(17).Add("system.string")
        columnsList(17).Add("StudentUserDefinedString2")
        columnsList(17).Add("True")

        columnsList(18).Add("StudentUserDefinedString3")
        columnsList(18).Add("25")
        columnsList(18).Add("system.string")
        columnsList(18).Add("StudentUserDefinedString3")
        columnsList(18).Add("True")

        columnsList(19).Add("StudentUserDefinedString4")
        columnsList(19).Add("25")
        columnsList(19).Add("system.string")
        columnsList(19).Add("StudentUserDefinedString4")
        columnsList(19).Add("True")

        columnsList(20).Add("StudentUserDefinedString5")
        columnsList(20).Add("25")
        columnsList(20).Add("system.string")
        columnsList(20).Add("StudentUserDefinedString5")
        columnsList(20).Add("True")

        columnsList(21).Add("StudentUserDefinedString6")
        columnsList(21).Add("25")
        columnsList(21).Add("system.string")
        columnsList(21).Add("StudentUserDefinedString6")
        columnsList(21).Add("True")

        columnsList(22).Add("StudentUserDefinedString7")
        columnsList(22).Add("25")
        columnsList(22).Add("system.string")
        columnsList(22).Add("StudentUserDefinedString7")
        columnsList(22).Add("True")

        columnsList(23).Add("StudentUserDefinedString8")
        columnsList(23).Add("25")
        columnsList(23).Add("system.string")
        columnsList(23).Add("StudentUserDefinedString8")
        columnsList(23).Add("True")

        ' The two user-defined numbers are decimals, not integers, so fractional values keep their
        ' precision.
        columnsList(24).Add("StudentUserDefinedNumber")
        columnsList(24).Add("25")
        columnsList(24).Add("system.decimal")
        columnsList(24).Add("StudentUserDefinedNumber")
        columnsList(24).Add("True")

        columnsList(25).Add("StudentUserDefinedNumber2")
        columnsList(25).Add("25")
        columnsList(25).Add("system.decimal")
        columnsList(25).Add("StudentUserDefinedNumber2")
        columnsList(25).Add("True")

        columnsList(26).Add("StudentUserDefinedDate")
        columnsList(26).Add("25")
        columnsList(26).Add("system.datetime")
        columnsList(26).Add("StudentUserDefinedDate")
        columnsList(26).Add("True")

        ' The learning difficulty and health problem group repeats the ethnicity pattern: a hidden
        ' int32 ID at 27, then a visible code at 28 and a visible definition at 29.
        columnsList(27).Add("LLDDandHealthProblemID")
        columnsList(27).Add("25")
        columnsList(27).Add("system.int32")
        columnsList(27).Add("LLDD and Health Problem ID")
        columnsList(27).Add("False")

        columnsList(28).Add("LLDDandHealthProblemCode")
        columnsList(28).Add("25")
        columnsList(28).Add("system.string")
        columnsList(28).Add("LLDD and Health Problem Code")
        columnsList(28).Add("True")

        columnsList(29).Add("LLDDandHealthProblemDefinition")
        columnsList(29).Add("25")
        columnsList(29).Add("system.string")
        columnsList(29).Add("LLDD and Health Problem Definition")
        columnsList(29).Add("True")

        ' Indices 30 to 33 are boolean flags. The three exemption columns share an "Exempt_"
        ' prefix, and index 31 is shown under a different label from its internal name.
        columnsList(30).Add("FreeSchoolMeal")
        columnsList(30).Add("25")
        columnsList(30).Add("system.boolean")
        columnsList(30).Add("Free School Meal")
        columnsList(30).Add("True")

        columnsList(31).Add("Exempt_DiffDisab")
        columnsList(31).Add("25")
        columnsList(31).Add("system.boolean")
        columnsList(31).Add("Exempt SEN")
        columnsList(31).Add("True")

        columnsList(32).Add("Exempt_Overseas")
        columnsList(32).Add("25")
        columnsList(32).Add("system.boolean")
        columnsList(32).Add("Exempt Overseas")
        columnsList(32).Add("True")

        columnsList(33).Add("Exempt_LessThan150Hrs")
        columnsList(33).Add("25")
        columnsList(33).Add("system.boolean")
        columnsList(33).Add("Exempt LessThan150Hrs")
        columnsList(33).Add("True")

        ' Enrolment flags are typed as strings rather than booleans, unlike the flags at 30 to 33,
        ' and use a narrower width of 20.
        columnsList(34).Add("IsEnrolled")
        columnsList(34).Add("20")
        columnsList(34).Add("system.string")
        columnsList(34).Add("Is Enrolled?")
        columnsList(34).Add("True")

        ' Each of the three year blocks holds seven columns in the same order: enrolled flag,
        ' academic year, start points, end points, progress, capped progress and info text. Year 1
        ' spans 35 to 41, year 2 spans 42 to 48 and year 3 spans 49 to 55, so each block starts 7
        ' after the previous one. For example, Yr2 end points is at 38 + 7 = 45.
        columnsList(35).Add("Yr1_Age16_IsEnrolled")
        columnsList(35).Add("20")
        columnsList(35).Add("system.string")
        columnsList(35).Add("Yr1 Age16 Is Enrolled?")
        columnsList(35).Add("True")

        ' The year-1 academic year ID is shown under a shorter "AcYr" label that includes the age.
        columnsList(36).Add("Yr1_AcademicYearID")
        columnsList(36).Add("20")
        columnsList(36).Add("system.string")
        columnsList(36).Add("Yr1 Age16 AcYr")
        columnsList(36).Add("True")

        columnsList(37).Add("Yr1_Start")
        columnsList(37).Add("20")
        columnsList(37).Add("system.decimal")
        columnsList(37).Add("Yr1 Start Pts")
        columnsList(37).Add("True")

        columnsList(38).Add("Yr1_End")
        columnsList(38).Add("20")
        columnsList(38).Add("system.decimal")
        columnsList(38).Add("Yr1 End Pts")
        columnsList(38).Add("True")

        ' Progress and capped progress are kept as separate decimal columns, so both the raw value
        ' and the capped value reach the report.
        columnsList(39).Add("Yr1_Age16_Progress")
        columnsList(39).Add("20")
        columnsList(39).Add("system.decimal")
        columnsList(39).Add("Yr1 Age16 Progress Pts")
        columnsList(39).Add("True")

        columnsList(40).Add("CappedYr1_Age16_Progress")
        columnsList(40).Add("20")
        columnsList(40).Add("system.decimal")
        columnsList(40).Add("Yr1 Age16 Capped Progress Pts")
        columnsList(40).Add("True")

        ' The info column closes the year-1 block. Its type text uses "system.String" with a
        ' capital S, as does the same column in the other two blocks.
        columnsList(41).Add("Yr1_Age16_Progress_Info")
        columnsList(41).Add("20")
        columnsList(41).Add("system.String")
        columnsList(41).Add("Yr1 Age16 Progress Info")
        columnsList(41).Add("True")

        ' The year-2 block starts here with the same seven-column shape as year 1, with age 17 in
        ' its display names.
        columnsList(42).Add("Yr2_Age17_IsEnrolled")
        columnsList(42).Add("20")
        columnsList(42).Add("system.string")
        columnsList(42).Add("Yr2 Age17 Is Enrolled?")
        columnsList(42).Add("True")

        columnsList(43).Add("Yr2_AcademicYearID")
        columnsList(43).Add("20")
        columnsList(43).Add("system.string")
        columnsList(43).Add("Yr2 Age17 AcYr")
        columnsList(43).Add("True")

        columnsList(44).Add("Yr2_Start")
        columnsList(44).Add("20")
        columnsList(44).Add("system.decimal")
        columnsList(44).Add("Yr2 Start Pts")
        columnsList(44).Add("True")

        columnsList(45).Add("Yr2_End")
        columnsList(45).Add("20")
        columnsList(45).Add("system.decimal")
        columnsList(45).Add("Yr2 End Pts")
        columnsList(45).Add("True")

        columnsList(46).Add("Yr2_Age17_Progress")
        columnsList(46).Add("20")
        columnsList(46).Add("system.decimal")
        columnsList(46).Add("Yr2 Age17 Progress Pts")
        columnsList(46).Add("True")

        columnsList(47).Add("CappedYr2_Age17_Progress")
        columnsList(47).Add("20")
        columnsList(47).Add("system.decimal")
        columnsList(47).Add("Yr2 Age17 Capped Progress Pts")
        columnsList(47).Add("True")

        columnsList(48).Add("Yr2_Age17_Progress_Info")
        columnsList(48).Add("20")
        columnsList(48).Add("system.String")
        columnsList(48).Add("Yr2 Age17 Progress Info")
        columnsList(48).Add("True")

        ' The year-3 block starts here, again with seven columns, with age 18 in its display
        ' names.
        columnsList(49).Add("Yr3_Age18_IsEnrolled")
        columnsList(49).Add("20")
        columnsList(49).Add("system.string")
        columnsList(49).Add("Yr3 Age18 Is Enrolled?")
        columnsList(49).Add("True")

        columnsList(50).Add("Yr3_AcademicYearID")
        columnsList(50).Add("20")
        columnsList(50).Add("system.string")
        columnsList(50).Add("Yr3 Age18 AcYr")
        columnsList(50).Add("True")

        columnsList(51).Add("Yr3_Start")
        columnsList(51).Add("20")
        columnsList(51).Add("system.decimal")
        columnsList(51).Add("Yr3 Start Pts")
        columnsList(51).Add("True")

        columnsList(52).Add("Yr3_End")
        columnsList(52).Add("20")
        columnsList(52).Add("system.decimal")
        columnsList(52).Add("Yr3 End Pts")
        columnsList(52).Add("True")

        columnsList(53).Add("Yr3_Age18_Progress")
        columnsList(53).Add("20")
        columnsList(53).Add("system.decimal")
        columnsList(53).Add("Yr3 Age18 Progress Pts")
        columnsList(53).Add("True")

        columnsList(54).Add("CappedYr3_Age18_Progress")
        columnsList(54).Add("20")
        columnsList(54).Add("system.decimal")
        columnsList(54).Add("Yr3 Age18 Capped Progress Pts")
        columnsList(54).Add("True")

        columnsList(55).Add("Yr3_Age18_Progress_Info")
        columnsList(55).Add("20")
        columnsList(55).Add("system.String")
        columnsList(55).Add("Yr3 Age18 Progress Info")
        columnsList(55).Add("True")

        ' The overall progress figures follow the per-year blocks as a raw and capped pair,
        ' matching the per-year progress pairs.
        columnsList(56).Add("OverallProgress")
        columnsList(56).Add("20")
        columnsList(56).Add("system.decimal")
        columnsList(56).Add("Overall Progress")
        columnsList(56).Add("True")

        columnsList(57).Add("CappedOverallProgress")
        columnsList(57).Add("20")
        columnsList(57).Add("system.decimal")
        columnsList(57).Add("Capped Overall Progress")
        columnsList(57).Add("True")

        ' The claim text is hidden. The expected claim year that follows is shown and uses a wider
        ' width of 30.
        columnsList(58).Add("Claim")
        columnsList(58).Add("15")
        columnsList(58).Add("system.string")
        columnsList(58).Add("Claim Text")
        columnsList(58).Add("False")
        columnsList(59).Add("ClaimYear")
        columnsList(59).Add("30")
        columnsList(59).Add("system.string")
        columnsList(59).Add("Expected Claim Year")
        columnsList(59).Add("True")
        ' The internal name "AcademicYearNo" is also used at index 3. This entry has width 15
        ' where that one has 25, and both are hidden.
        columnsList(60).Add("AcademicYearNo")
        columnsList(60).Add("15")
        columnsList(60).Add("system.int32")
        columnsList(60).Add("Academic Year No")
        columnsList(60).Add("False")
        ' The current academic year ordinal is hidden, like the other int32 year numbers in this
        ' layout.
        columnsList(61).Add("CurrentAcademicYearNo")
        columnsList(61).Add("15")
        columnsList(61).Add("system.int32")
        columnsList(61).Add("Current Academic Year No")
        columnsList(61).Add("False")

        ' Indices 62 to 67 hold the DfE three-year measure: progress, the year it applies to,
        ' whether the student is in the measure, a college-versus-DfE comparison, and the baseline
        ' and highest points.
        columnsList(62).Add("DfE3Yr_Progress")
        columnsList(62).Add("15")
        columnsList(62).Add("system.decimal")
        columnsList(62).Add("DfE 3Yr Progress")
        columnsList(62).Add("True")
        columnsList(63).Add("DfE3Yr_Progress_Year")
        columnsList(63).Add("15")
        columnsList(63).Add("system.string")
        columnsList(63).Add("DfE3Yr Progress Year")
        columnsList(63).Add("True")
        ' The internal name here starts with "DFE" in capitals while its neighbours use "DfE", so
        ' any code matching on names must use the exact text shown.
        columnsList(64).Add("DFE3Yr_Progress_StudentInMeasure")
        columnsList(64).Add("20")
        columnsList(64).Add("system.string")
        columnsList(64).Add("DfE 3Yr In Measure?")
        columnsList(64).Add("True")
        columnsList(65).Add("College_vs_DfE_Progress")
        columnsList(65).Add("20")
        columnsList(65).Add("system.decimal")
        columnsList(65).Add("College vs DfE Progress")
        columnsList(65).Add("True")
        ' The baseline and highest points are decimals, like the other points columns.
        columnsList(66).Add("DfE3Yr_BaselinePoints")
        columnsList(66).Add("20")
        columnsList(66).Add("system.decimal")
        columnsList(66).Add("DfE Baseline Points")
        columnsList(66).Add("True")
        ' Index 67 is the last slot the loop creates. A further column needs both a new index 68
        ' here and a loop bound of 68.
        columnsList(67).Add("DfE3Yr_HighestPoints")
        columnsList(67).Add("20")
        columnsList(67).Add("system.decimal")
        columnsList(67).Add("DfE Highest Points")
        columnsList(67).Add("True")


        ' The returned list is the only reference to this build, because the property does not
        ' store it.
        Return columnsList


    End Function



    ''' <summary>
    ''' Read-only accessor for the in-year enrolment layout. Like the property above, it returns
    ''' whatever the builder it calls produces on each read.
    ''' </summary>
    Public ReadOnly Property EngMat_Enrolment_InYearColumnList As List(Of List(Of String))
        Get
            Return EngMat_Enrolment_InYearColumnArrayList()
        End Get
    End Property


#End Region

End Class
