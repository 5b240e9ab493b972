Partial Public Class DataSourceColumnSpecification
    ''' <summary>
    ''' Builds the column layout for the student estimated/actual value-added view as 170 entries,
    ''' one per column, in the order listed. Each entry holds exactly five strings in a fixed order:
    ''' field name, display width, type name, caption, and "True" or "False" for whether the column
    ''' is shown. Width and the shown flag are stored as text, not as numbers or Booleans.
    ''' </summary>
    Private Function sp_Student_Est_Act_VAColumnArrayList() As List(Of List(Of String))
        ' The outer list is filled by position, not by name, so each literal index below is the
        ' column's place in the returned layout. If two blocks write to the same index, that slot
        ' ends up with ten strings in a row and the skipped slot stays empty. Inserting a column
        ' in the middle therefore means renumbering every later columnList(n) literal by one.
        Dim columnList As New List(Of List(Of String))
        ' The loop creates slots 0 to 169 inclusive, which is 170 empty lists. A new column needs
        ' this upper bound raised as well. Writing to columnList(170) with the bound unchanged throws
        ' ArgumentOutOfRangeException. Raising the bound without adding a matching block leaves an
        ' entry with no values at all.
        For i = 0 To 169
            ' Each pass creates its own inner list, so Add on columnList(i) only grows slot i. The
            ' blocks below then append the five values to these pre-made slots rather than adding
            ' new entries to the outer list. That is why the slots must exist before any block
            ' runs.
            columnList.Add(New List(Of String))
        Next


        ' ID is hidden and has width 1. Blank and EnrolmentID use the same pair of values further
        ' down.
        columnList(0).Add("ID")
        ' The width is text. Any code that needs it as a number has to convert it, for example "1"
        ' to 1 or "25" to 25. A width that is not a valid number would only show up at that
        ' conversion, not here.
        columnList(0).Add("1")
        ' Type names are written in lower case as "system." followed by the type throughout:
        ' int32, string, decimal, datetime and boolean. New entries should keep that exact
        ' spelling to match the rest of the list.
        columnList(0).Add("system.int32")
        ' For ID the caption matches the field name exactly. Since the column is hidden, the
        ' caption is not what users normally see.
        columnList(0).Add("ID")
        columnList(0).Add("False")

        ' The academic year ID is typed as string here, unlike ID and QualificationID, which are
        ' int32. StudentAcYrID, TargetFrozenAcademicYearID and MostRecentNationalDataYear also use
        ' the string form.
        columnList(1).Add("AcademicYearID")
        columnList(1).Add("25")
        ' Within each entry the positions are fixed: index 0 is the field, 1 the width, 2 the
        ' type, 3 the caption and 4 the shown flag. So entry(2) here is "system.string". Swapping
        ' two Add lines inside a block moves a value into the wrong role without any error.
        columnList(1).Add("system.string")
        columnList(1).Add("Academic Year ID")
        columnList(1).Add("False")


        ' StudentRef at index 2 is the first column with "True". Indices 0 and 1 are both hidden,
        ' so the first visible column is the third entry in the list.
        columnList(2).Add("StudentRef")
        columnList(2).Add("25")
        columnList(2).Add("system.string")
        columnList(2).Add("Student Ref")
        columnList(2).Add("True")

        ' Surname and Forenames share width 30. Together with StudentRef just before them, they
        ' form the student identity at the start of the shown columns.
        columnList(3).Add("Surname")
        columnList(3).Add("30")
        columnList(3).Add("system.string")
        columnList(3).Add("Surname")
        columnList(3).Add("True")


        columnList(4).Add("Forenames")
        columnList(4).Add("30")
        columnList(4).Add("system.string")
        columnList(4).Add("Forenames")
        columnList(4).Add("True")


        ' The main learning aim is listed reference first, then title at 6. The CA pair at 10 and
        ' 11 uses the opposite order, title then reference.
        columnList(5).Add("LearningAimRef")
        columnList(5).Add("25")
        columnList(5).Add("system.string")
        columnList(5).Add("Learning Aim Ref")
        columnList(5).Add("True")


        ' Width 40 is the widest used. It appears only for LearningAimTitle,
        ' QualificationDescription and CA_LearningAimTitle.
        columnList(6).Add("LearningAimTitle")
        columnList(6).Add("40")
        columnList(6).Add("system.string")
        columnList(6).Add("Learning Aim Title")
        columnList(6).Add("True")


        ' NVQLevel has width 8, the narrowest of the shown columns, and is typed string even
        ' though it holds a level.
        columnList(7).Add("NVQLevel")
        columnList(7).Add("8")
        columnList(7).Add("system.string")
        columnList(7).Add("NVQ Level")
        columnList(7).Add("True")


        columnList(8).Add("QualificationDescription")
        columnList(8).Add("40")
        columnList(8).Add("system.string")
        columnList(8).Add("Qualification Description")
        columnList(8).Add("True")


        columnList(9).Add("WholeQualID")
        columnList(9).Add("25")
        columnList(9).Add("system.string")
        columnList(9).Add("Whole Qual ID")
        columnList(9).Add("True")


        ' CA_LearningAimTitle comes before CA_LearningAimRef, the reverse of LearningAimRef at 5
        ' and LearningAimTitle at 6. Code that pairs these columns by position has to take that
        ' into account.
        columnList(10).Add("CA_LearningAimTitle")
        columnList(10).Add("40")
        columnList(10).Add("system.string")
        columnList(10).Add("CA Learning Aim Title")
        columnList(10).Add("True")

        columnList(11).Add("CA_LearningAimRef")
        columnList(11).Add("25")
        columnList(11).Add("system.string")
        columnList(11).Add("CA Learning Aim Ref")
        columnList(11).Add("True")


        ' Size is a decimal with width 12. It shares that width with Duration and the short code
        ' columns further down.
        columnList(12).Add("Size")
        columnList(12).Add("12")
        columnList(12).Add("system.decimal")
        columnList(12).Add("Size")
        columnList(12).Add("True")


        ' QualificationID is hidden and int32. Its caption keeps the field name without a space,
        ' unlike most shown captions.
        columnList(13).Add("QualificationID")
        columnList(13).Add("20")
        columnList(13).Add("system.int32")
        columnList(13).Add("QualificationID")
        columnList(13).Add("False")


        ' The caption need not match the field name: Duration is captioned "AcYrs Spanned". The
        ' first value is the field and the fourth is only the caption.
        columnList(14).Add("Duration")
        columnList(14).Add("12")
        columnList(14).Add("system.int32")
        columnList(14).Add("AcYrs Spanned")
        columnList(14).Add("True")


        columnList(15).Add("Cohort")
        columnList(15).Add("20")
        columnList(15).Add("system.string")
        columnList(15).Add("Cohort")
        columnList(15).Add("True")


        ' The awarding-body and DC columns alternate widths. A short code column such as AB, DC or
        ' DCType has width 12, and the longer descriptive partner such as ABAcronym or DCName has
        ' width 20.
        columnList(16).Add("AB")
        columnList(16).Add("12")
        columnList(16).Add("system.string")
        columnList(16).Add("AB")
        columnList(16).Add("True")


        columnList(17).Add("ABAcronym")
        columnList(17).Add("20")
        columnList(17).Add("system.string")
        columnList(17).Add("AB Acronym")
        columnList(17).Add("True")


        columnList(18).Add("DC")
        columnList(18).Add("12")
        columnList(18).Add("system.string")
        columnList(18).Add("DC")
        columnList(18).Add("True")


        columnList(19).Add("DCName")
        columnList(19).Add("20")
        columnList(19).Add("system.string")
        columnList(19).Add("DC Name")
        columnList(19).Add("True")


        columnList(20).Add("DCType")
        columnList(20).Add("12")
        columnList(20).Add("system.string")
        columnList(20).Add("DC Type")
        columnList(20).Add("True")


        ' GradeRange and VA_Type are both strings of width 20. They close the qualification
        ' descriptors before the date columns start at 23.
        columnList(21).Add("GradeRange")
        columnList(21).Add("20")
        columnList(21).Add("system.string")
        columnList(21).Add("Grade Range")
        columnList(21).Add("True")


        columnList(22).Add("VA_Type")
        columnList(22).Add("20")
        columnList(22).Add("system.string")
        columnList(22).Add("VA Type")
        columnList(22).Add("True")

        ' Indices 23 to 25 hold three datetime columns for start, planned end and actual end.
        ' Besides these, only 42, 52 and 68 are datetime.
        columnList(23).Add("StartDate")
        columnList(23).Add("20")
        columnList(23).Add("system.datetime")
        columnList(23).Add("Start Date")
        columnList(23).Add("True")

        columnList(24).Add("PlannedEndDate")
        columnList(24).Add("20")
        columnList(24).Add("system.datetime")
        columnList(24).Add("Planned End Date")
        columnList(24).Add("True")

        columnList(25).Add("ActualEndDate")
        columnList(25).Add("20")
        columnList(25).Add("system.datetime")
        columnList(25).Add("Actual End Date")
        columnList(25).Add("True")


        ' CompletionID is int32 with width 10, the only column of that width. Its description at
        ' 27 is a string with width 15. Both captions shorten Completion to "Compltn".
        columnList(26).Add("CompletionID")
        columnList(26).Add("10")
        columnList(26).Add("system.int32")
        columnList(26).Add("Compltn ID")
        columnList(26).Add("True")


        columnList(27).Add("CompletionDescription")
        columnList(27).Add("15")
        columnList(27).Add("system.string")
        columnList(27).Add("Compltn Desc")
        columnList(27).Add("True")


        ' Outcome has the same code-then-description pairing as Completion: int32 at 28, string at
        ' 29. Both use width 20.
        columnList(28).Add("OutcomeID")
        columnList(28).Add("20")
        columnList(28).Add("system.int32")
        columnList(28).Add("Outcome ID")
        columnList(28).Add("True")


        columnList(29).Add("OutcomeDescription")
        columnList(29).Add("20")
        columnList(29).Add("system.string")
        columnList(29).Add("Outcome Description")
        columnList(29).Add("True")

        ' WDNumDaysAfterStart is int32, and its caption reorders the words of the field name.
        columnList(30).Add("WDNumDaysAfterStart")
        columnList(30).Add("20")
        columnList(30).Add("system.int32")
        columnList(30).Add("NumDays WD After Start")
        columnList(30).Add("True")

        ' IsGraded is typed string, not boolean, so its values are passed on as text.
        columnList(31).Add("IsGraded")
        columnList(31).Add("12")
        columnList(31).Add("system.string")
        columnList(31).Add("Is Graded")
        columnList(31).Add("True")

        ' The user-defined columns come in fixed series. There are eight enrolment strings, two
        ' numbers and a date (29 entries from 32 to 42, wait: 8 + 2 + 1 = 11 entries, 32 to 42).
        ' Course strings take four entries (45 to 48). Student fields repeat the enrolment
        ' pattern, 8 + 2 + 1 = 11 entries (58 to 68). The first number in each series has no "1"
        ' suffix while the second ends in "Number2"; names must be kept exactly as they are.
        columnList(32).Add("EnrolmentUserDefinedString1")
        ' In the user-defined series the caption repeats the field name verbatim, with no added
        ' spaces. This holds for all eleven enrolment entries, the four course entries and the
        ' eleven student entries.
        columnList(32).Add("20")
        columnList(32).Add("system.string")
        columnList(32).Add("EnrolmentUserDefinedString1")
        columnList(32).Add("True")

        columnList(33).Add("EnrolmentUserDefinedString2")
        columnList(33).Add("20")
        columnList(33).Add("system.string")
        columnList(33).Add("EnrolmentUserDefinedString2")
        columnList(33).Add("True")

        columnList(34).Add("EnrolmentUserDefinedString3")
        columnList(34).Add("20")
        columnList(34).Add("system.string")
        columnList(34).Add("EnrolmentUserDefinedString3")
        columnList(34).Add("True")

        columnList(35).Add("EnrolmentUserDefinedString4")
        columnList(35).Add("20")
        columnList(35).Add("system.string")
        columnList(35).Add("EnrolmentUserDefinedString4")
        columnList(35).Add("True")

        columnList(36).Add("EnrolmentUserDefinedString5")
        columnList(36).Add("20")
        columnList(36).Add("system.string")
        columnList(36).Add("EnrolmentUserDefinedString5")
        columnList(36).Add("True")

        columnList(37).Add("EnrolmentUserDefinedString6")
        columnList(37).Add("20")
        columnList(37).Add("system.string")
        columnList(37).Add("EnrolmentUserDefinedString6")
        columnList(37).Add("True")

        columnList(38).Add("EnrolmentUserDefinedString7")
        columnList(38).Add("20")
        columnList(38).Add("system.string")
        columnList(38).Add("EnrolmentUserDefinedString7")
        columnList(38).Add("True")

        columnList(39).Add("EnrolmentUserDefinedString8")
        columnList(39).Add("20")
        columnList(39).Add("system.string")
        columnList(39).Add("EnrolmentUserDefinedString8")
        columnList(39).Add("True")

        ' The two numeric user-defined fields are decimal, not int32. The same applies to the
        ' student pair at 66 and 67.
        columnList(40).Add("EnrolmentUserDefinedNumber")
        columnList(40).Add("20")
        columnList(40).Add("system.decimal")
        columnList(40).Add("EnrolmentUserDefinedNumber")
        columnList(40).Add("True")

        columnList(41).Add("EnrolmentUserDefinedNumber2")
        columnList(41).Add("20")
        columnList(41).Add("system.decimal")
        columnList(41).Add("EnrolmentUserDefinedNumber2")
        columnList(41).Add("True")

        columnList(42).Add("EnrolmentUserDefinedDate")
        columnList(42).Add("20")
        columnList(42).Add("system.datetime")
        columnList(42).Add("EnrolmentUserDefinedDate")
        columnList(42).Add("True")

        ' CourseCode and CourseTitle at 43 and 44 sit between the enrolment series and the course
        ' series. That is why the course user-defined strings start at 45 rather than 43.
        columnList(43).Add("CourseCode")
        columnList(43).Add("20")
        columnList(43).Add("system.string")
        columnList(43).Add("Course Code")
        columnList(43).Add("True")

        columnList(44).Add("CourseTitle")
        columnList(44).Add("20")
        columnList(44).Add("system.string")
        columnList(44).Add("Course Title")
        columnList(44).Add("True")

        columnList(45).Add("CourseUserDefinedString1")
        columnList(45).Add("20")
        columnList(45).Add("system.string")
        columnList(45).Add("CourseUserDefinedString1")
        columnList(45).Add("True")

        columnList(46).Add("CourseUserDefinedString2")
        columnList(46).Add("20")
        columnList(46).Add("system.string")
        columnList(46).Add("CourseUserDefinedString2")
        columnList(46).Add("True")

        columnList(47).Add("CourseUserDefinedString3")
        columnList(47).Add("20")
        columnList(47).Add("system.string")
        columnList(47).Add("CourseUserDefinedString3")
        columnList(47).Add("True")

        columnList(48).Add("CourseUserDefinedString4")
        columnList(48).Add("20")
        columnList(48).Add("system.string")
        columnList(48).Add("CourseUserDefinedString4")
        columnList(48).Add("True")

        ' TeachingGroupTitle at 50 is wider than TeachingGroupCode at 49, 30 against 20.
        columnList(49).Add("TeachingGroupCode")
        columnList(49).Add("20")
        columnList(49).Add("system.string")
        columnList(49).Add("Teaching Group Code")
        columnList(49).Add("True")

        columnList(50).Add("TeachingGroupTitle")
        columnList(50).Add("30")
        columnList(50).Add("system.string")
        columnList(50).Add("Teaching Group Title")
        columnList(50).Add("True")

        ' The caption for StudentAcYrID drops the "ID" and reads "Student AcYr".
        columnList(51).Add("StudentAcYrID")
        columnList(51).Add("12")
        columnList(51).Add("system.string")
        columnList(51).Add("Student AcYr")
        columnList(51).Add("True")

        ' DOB is a datetime column. AgeOn31Aug at 53 is a separate int32 column of width 15, not
        ' derived here from DOB.
        columnList(52).Add("DOB")
        columnList(52).Add("20")
        columnList(52).Add("system.datetime")
        columnList(52).Add("DOB")
        columnList(52).Add("True")

        columnList(53).Add("AgeOn31Aug")
        columnList(53).Add("15")
        columnList(53).Add("system.int32")
        columnList(53).Add("Age On 31 Aug")
        columnList(53).Add("True")

        ' From 54 to 57 the student descriptors are strings of width 20, with ethnicity as code
        ' then definition. TutorGroupCode at 57 comes directly before the student user-defined
        ' series at 58.
        columnList(54).Add("EthnicityCode")
        columnList(54).Add("20")
        columnList(54).Add("system.string")
        columnList(54).Add("Ethnicity Code")
        columnList(54).Add("True")

        columnList(55).Add("EthnicityDefinition")
        columnList(55).Add("20")
        columnList(55).Add("system.string")
        columnList(55).Add("Ethnicity Definition")
        columnList(55).Add("True")

        columnList(56).Add("Gender")
        columnList(56).Add("20")
        columnList(56).Add("system.string")
        columnList(56).Add("Gender")
        columnList(56).Add("True")

        columnList(57).Add("TutorGroupCode")
        columnList(57).Add("20")
        columnList(57).Add("system.string")
        columnList(57).Add("Tutor Group Code")
        columnList(57).Add("True")

        columnList(58).Add("StudentUserDefinedString1")
        columnList(58).Add("20")
        columnList(58).Add("system.string")
        columnList(58).Add("StudentUserDefinedString1")
        columnList(58).Add("True")

        columnList(59).Add("StudentUserDefinedString2")
        columnList(59).Add("20")
        columnList(59).Add("system.string")
        columnList(59).Add("StudentUserDefinedString2")
        columnList(59).Add("True")

        columnList(60).Add("StudentUserDefinedString3")
        columnList(60).Add("20")
        columnList(60).Add("system.string")
        columnList(60).Add("StudentUserDefinedString3")
        columnList(60).Add("True")

        columnList(61).Add("StudentUserDefinedString4")
        columnList(61).Add("20")
        columnList(61).Add("system.string")
        columnList(61).Add("StudentUserDefinedString4")
        columnList(61).Add("True")

        columnList(62).Add("StudentUserDefinedString5")
        columnList(62).Add("20")
        columnList(62).Add("system.string")
        columnList(62).Add("StudentUserDefinedString5")
        columnList(62).Add("True")

        columnList(63).Add("StudentUserDefinedString6")
        columnList(63).Add("20")
        columnList(63).Add("system.string")
        columnList(63).Add("StudentUserDefinedString6")
        columnList(63).Add("True")

        columnList(64).Add("StudentUserDefinedString7")
        columnList(64).Add("20")
        columnList(64).Add("system.string")
        columnList(64).Add("StudentUserDefinedString7")
        columnList(64).Add("True")

        columnList(65).Add("StudentUserDefinedString8")
        columnList(65).Add("20")
        columnList(65).Add("system.string")
        columnList(65).Add("StudentUserDefinedString8")
        columnList(65).Add("True")

        columnList(66).Add("StudentUserDefinedNumber")
        columnList(66).Add("20")
        columnList(66).Add("system.decimal")
        columnList(66).Add("StudentUserDefinedNumber")
        columnList(66).Add("True")

        columnList(67).Add("StudentUserDefinedNumber2")
        columnList(67).Add("20")
        columnList(67).Add("system.decimal")
        columnList(67).Add("StudentUserDefinedNumber2")
        columnList(67).Add("True")

        columnList(68).Add("StudentUserDefinedDate")
        columnList(68).Add("20")
        columnList(68).Add("system.datetime")
        columnList(68).Add("StudentUserDefinedDate")
        columnList(68).Add("True")

        ' The LLDD pair follows the code-then-definition order used for ethnicity at 54 and 55.
        columnList(69).Add("LLDDandHealthProblemCode")
        columnList(69).Add("20")
        columnList(69).Add("system.string")
        columnList(69).Add("LLDD and Health Problem Code")
        columnList(69).Add("True")

        columnList(70).Add("LLDDandHealthProblemDefinition")
        columnList(70).Add("20")
        columnList(70).Add("system.string")
        columnList(70).Add("LLDD and Health Problem Definition")
        columnList(70).Add("True")

        ' FreeSchoolMeal is the only column typed system.boolean.
        columnList(71).Add("FreeSchoolMeal")
        columnList(71).Add("20")
        columnList(71).Add("system.boolean")
        columnList(71).Add("Free School Meal")
        columnList(71).Add("True")

        ' The CA_QualTypeDescription caption shortens the field to "CA Qual Type".
        columnList(72).Add("CA_QualTypeDescription")
        columnList(72).Add("20")
        columnList(72).Add("system.string")
        columnList(72).Add("CA Qual Type")
        columnList(72).Add("True")

        ' InScope is a string, not boolean. CollegeMapped at 74 keeps its field name as caption
        ' without a space.
        columnList(73).Add("InScope")
        columnList(73).Add("20")
        columnList(73).Add("system.string")
        columnList(73).Add("In Scope")
        columnList(73).Add("True")

        columnList(74).Add("CollegeMapped")
        columnList(74).Add("20")
        columnList(74).Add("system.string")
        columnList(74).Add("CollegeMapped")
        columnList(74).Add("True")

        ' QOE points come as College and Final pairs. Each pair has an all-results figure and a
        ' GCSE-only figure.
        columnList(75).Add("QOEPoints_College")
        columnList(75).Add("20")
        columnList(75).Add("system.decimal")
        columnList(75).Add("QOE-All (College)")
        columnList(75).Add("True")

        columnList(76).Add("QOEPoints_GCSE_College")
        columnList(76).Add("20")
        columnList(76).Add("system.decimal")
        columnList(76).Add("QOE- GCSE (College)")
        columnList(76).Add("True")

        columnList(77).Add("QOEPoints_Final")
        columnList(77).Add("20")
        columnList(77).Add("system.decimal")
        columnList(77).Add("QOE-All (Final)")
        columnList(77).Add("True")

        columnList(78).Add("QOEPoints_GCSE_Final")
        columnList(78).Add("20")
        columnList(78).Add("system.decimal")
        columnList(78).Add("QOE- GCSE (Final)")
        columnList(78).Add("True")

        ' PersonalTargetGrade is a string and sits just before the estimated-points series.
        columnList(79).Add("PersonalTargetGrade")
        columnList(79).Add("20")
        columnList(79).Add("system.string")
        columnList(79).Add("Personal Target Grade")
        columnList(79).Add("True")

        ' Each estimated year has three columns: Points (decimal), then Grade and GradeInflated
        ' (both string). The years run AcYrMin3, AcYrMin2, AcYrMin1, which is 3 × 3 = 9 entries
        ' (80 to 88). MostRecentCollegeEstPoints sits at 89, before the AcYr triple at 90 to 92.
        columnList(80).Add("EstPoints_AcYrMin3")
        columnList(80).Add("20")
        columnList(80).Add("system.decimal")
        columnList(80).Add("EstPoints_AcYrMin3")
        columnList(80).Add("True")

        columnList(81).Add("EstGrade_AcYrMin3")
        columnList(81).Add("20")
        columnList(81).Add("system.string")
        columnList(81).Add("EstGrade_AcYrMin3")
        columnList(81).Add("True")

        columnList(82).Add("EstGradeInflated_AcYrMin3")
        columnList(82).Add("20")
        columnList(82).Add("system.string")
        columnList(82).Add("EstGradeInflated_AcYrMin3")
        columnList(82).Add("True")

        columnList(83).Add("EstPoints_AcYrMin2")
        columnList(83).Add("20")
        columnList(83).Add("system.decimal")
        columnList(83).Add("EstPoints_AcYrMin2")
        columnList(83).Add("True")

        columnList(84).Add("EstGrade_AcYrMin2")
        columnList(84).Add("20")
        columnList(84).Add("system.string")
        columnList(84).Add("EstGrade_AcYrMin2")
        columnList(84).Add("True")

        columnList(85).Add("EstGradeInflated_AcYrMin2")
        columnList(85).Add("20")
        columnList(85).Add("system.string")
        columnList(85).Add("EstGradeInflated_AcYrMin2")
        columnList(85).Add("True")

        columnList(86).Add("EstPoints_AcYrMin1")
        columnList(86).Add("20")
        columnList(86).Add("system.decimal")
        columnList(86).Add("EstPoints_AcYrMin1")
        columnList(86).Add("True")

        columnList(87).Add("EstGrade_AcYrMin1")
        columnList(87).Add("20")
        columnList(87).Add("system.string")
        columnList(87).Add("EstGrade_AcYrMin1")
        columnList(87).Add("True")

        columnList(88).Add("EstGradeInflated_AcYrMin1")
        columnList(88).Add("20")
        columnList(88).Add("system.string")
        columnList(88).Add("EstGradeInflated_AcYrMin1")
        columnList(88).Add("True")


        ' MostRecentCollegeEstPoints is at 89, but its grade and inflated grade are at 103 and
        ' 104, far from it. Moving one of these three does not move the others.
        columnList(89).Add("MostRecentCollegeEstPoints")
        columnList(89).Add("20")
        columnList(89).Add("system.decimal")
        columnList(89).Add("Recent Est Points (Target Pts)")
        columnList(89).Add("True")

        ' The current-year triple at 90 to 92 keeps the Points, Grade, GradeInflated order of the
        ' earlier years. This puts the four estimate triples in the order AcYrMin3, AcYrMin2,
        ' AcYrMin1, AcYr.
        columnList(90).Add("EstPoints_AcYr")
        columnList(90).Add("20")
        columnList(90).Add("system.decimal")
        columnList(90).Add("EstPoints_AcYr")
        columnList(90).Add("True")

        columnList(91).Add("EstGrade_AcYr")
        columnList(91).Add("20")
        columnList(91).Add("system.string")
        columnList(91).Add("EstGrade_AcYr")
        columnList(91).Add("True")

        columnList(92).Add("EstGradeInflated_AcYr")
        columnList(92).Add("20")
        columnList(92).Add("system.string")
        columnList(92).Add("EstGradeInflated_AcYr")
        columnList(92).Add("True")

        ' Indices 93 to 96 are two pairs: estimated points and grade, then actual points and
        ' grade, each with points as decimal and grade as string. The matching score,
        ' VAScore_L3VAStu, is not next to them but at 102.
        columnList(93).Add("EstPoints_L3VAStu")
        columnList(93).Add("20")
        columnList(93).Add("system.decimal")
        columnList(93).Add("EstPoints_L3VAStu")
        columnList(93).Add("True")

        columnList(94).Add("EstGrade_L3VAStu")
        columnList(94).Add("20")
        columnList(94).Add("system.string")
        columnList(94).Add("EstGrade_L3VAStu")
        columnList(94).Add("True")

        columnList(95).Add("ActPoints_L3VAStu")
        columnList(95).Add("20")
        columnList(95).Add("system.decimal")
        columnList(95).Add("ActPoints_L3VAStu")
        columnList(95).Add("True")

        columnList(96).Add("ActGrade_L3VAStu")
        columnList(96).Add("20")
        columnList(96).Add("system.string")
        columnList(96).Add("ActGrade_L3VAStu")
        columnList(96).Add("True")

        ' HighlightPurple is a hidden string column. HighlightYellow at 101 is the same.
        columnList(97).Add("HighlightPurple")
        ' Hidden entries still need all five values, since each slot is read by position like any
        ' other.
        columnList(97).Add("20")
        columnList(97).Add("system.string")
        columnList(97).Add("Highlight Purple")
        columnList(97).Add("False")

        ' Value-added scores are set against three baselines: Orig, Adj and MostRecent. The same
        ' three suffixes repeat for Point1 to Point4, the latest in-year point and the enrolment
        ' grade.
        columnList(98).Add("VAScore_vs_Orig")
        ' The three VA scores are decimal with width 20. The MostRecent caption is shortened to
        ' "Recent", as in the Point and IY blocks.
        columnList(98).Add("20")
        columnList(98).Add("system.decimal")
        columnList(98).Add("VA vs Orig")
        columnList(98).Add("True")

        columnList(99).Add("VAScore_vs_Adj")
        columnList(99).Add("20")
        columnList(99).Add("system.decimal")
        columnList(99).Add("VA vs Adj")
        columnList(99).Add("True")

        columnList(100).Add("VAScore_vs_MostRecent")
        columnList(100).Add("20")
        columnList(100).Add("system.decimal")
        columnList(100).Add("VA vs Recent")
        columnList(100).Add("True")

        columnList(101).Add("HighlightYellow")
        columnList(101).Add("20")
        columnList(101).Add("system.string")
        columnList(101).Add("Highlight Yellow")
        columnList(101).Add("False")

        columnList(102).Add("VAScore_L3VAStu")
        columnList(102).Add("20")
        columnList(102).Add("system.decimal")
        columnList(102).Add("VAScore_L3VAStu")
        columnList(102).Add("True")

        ' This is the grade partner of MostRecentCollegeEstPoints at 89. The inflated version at
        ' 104 has a caption with "G+".
        columnList(103).Add("MostRecentCollegeEstGrade")
        columnList(103).Add("20")
        columnList(103).Add("system.string")
        columnList(103).Add("Recent Est Grade (Target Grade)")
        columnList(103).Add("True")

        columnList(104).Add("MostRecentCollegeEstGradeInflated")
        columnList(104).Add("20")
        columnList(104).Add("system.string")
        columnList(104).Add("Recent Est G+ (Target Grade+)")
        columnList(104).Add("True")

        ' Blank is hidden with width 1, like ID and EnrolmentID.
        columnList(105).Add("Blank")
        columnList(105).Add("1")
        columnList(105).Add("system.string")
        columnList(105).Add("Blank")
        columnList(105).Add("False")

        ' Point1 to Point4 each have five columns: Grade, Points, vs Orig, vs Adj and vs
        ' MostRecent. That is 4 × 5 = 20 entries, at indices 106 to 125. Point5 to Point12 have
        ' three each, which is 8 × 3 = 24 entries, at 126 to 149. Adding or removing one
        ' comparison for any point shifts every later index by one.
        columnList(106).Add("Point1_Grade")
        ' All entries from 106 to 156 use width 16, while the blocks on either side use 20. For
        ' Point1 to Point4 the Grade column is at 106 + 5 × (n − 1). For example, Point3 gives 106
        ' + 10 = 116.
        columnList(106).Add("16")
        columnList(106).Add("system.string")
        columnList(106).Add("Point1 Grade")
        columnList(106).Add("True")

        columnList(107).Add("Point1_Points")
        columnList(107).Add("16")
        columnList(107).Add("system.decimal")
        columnList(107).Add("Point1 Points")
        columnList(107).Add("True")

        columnList(108).Add("Point1_vs_Orig")
        columnList(108).Add("16")
        columnList(108).Add("system.decimal")
        columnList(108).Add("Point1 vs Orig")
        columnList(108).Add("True")

        columnList(109).Add("Point1_vs_Adj")
        columnList(109).Add("16")
        columnList(109).Add("system.decimal")
        columnList(109).Add("Point1 vs Adj")
        columnList(109).Add("True")

        columnList(110).Add("Point1_vs_MostRecent")
        columnList(110).Add("16")
        columnList(110).Add("system.decimal")
        columnList(110).Add("Point1 vs Recent")
        columnList(110).Add("True")

        columnList(111).Add("Point2_Grade")
        columnList(111).Add("16")
        columnList(111).Add("system.string")
        columnList(111).Add("Point2 Grade")
        columnList(111).Add("True")

        columnList(112).Add("Point2_Points")
        columnList(112).Add("16")
        columnList(112).Add("system.decimal")
        columnList(112).Add("Point2 Points")
        columnList(112).Add("True")

        columnList(113).Add("Point2_vs_Orig")
        columnList(113).Add("16")
        columnList(113).Add("system.decimal")
        columnList(113).Add("Point2 vs Orig")
        columnList(113).Add("True")

        columnList(114).Add("Point2_vs_Adj")
        columnList(114).Add("16")
        columnList(114).Add("system.decimal")
        columnList(114).Add("Point2 vs Adj")
        columnList(114).Add("True")

        columnList(115).Add("Point2_vs_MostRecent")
        columnList(115).Add("16")
        columnList(115).Add("system.decimal")
        columnList(115).Add("Point2 vs Recent")
        columnList(115).Add("True")

        columnList(116).Add("Point3_Grade")
        columnList(116).Add("16")
        columnList(116).Add("system.string")
        columnList(116).Add("Point3 Grade")
        columnList(116).Add("True")

        columnList(117).Add("Point3_Points")
        columnList(117).Add("16")
        columnList(117).Add("system.decimal")
        columnList(117).Add("Point3 Points")
        columnList(117).Add("True")

        columnList(118).Add("Point3_vs_Orig")
        columnList(118).Add("16")
        columnList(118).Add("system.decimal")
        columnList(118).Add("Point3 vs Orig")
        columnList(118).Add("True")

        columnList(119).Add("Point3_vs_Adj")
        columnList(119).Add("16")
        columnList(119).Add("system.decimal")
        columnList(119).Add("Point3 vs Adj")
        columnList(119).Add("True")

        columnList(120).Add("Point3_vs_MostRecent")
        columnList(120).Add("16")
        columnList(120).Add("system.decimal")
        columnList(120).Add("Point3 vs Recent")
        columnList(120).Add("True")

        columnList(121).Add("Point4_Grade")
        columnList(121).Add("16")
        columnList(121).Add("system.string")
        columnList(121).Add("Point4 Grade")
        columnList(121).Add("True")

        columnList(122).Add("Point4_Points")
        columnList(122).Add("16")
        columnList(122).Add("system.decimal")
        columnList(122).Add("Point4 Points")
        columnList(122).Add("True")

        columnList(123).Add("Point4_vs_Orig")
        columnList(123).Add("16")
        columnList(123).Add("system.decimal")
        columnList(123).Add("Point4 vs Orig")
        columnList(123).Add("True")

        columnList(124).Add("Point4_vs_Adj")
        columnList(124).Add("16")
        columnList(124).Add("system.decimal")
        columnList(124).Add("Point4 vs Adj")
        columnList(124).Add("True")

        columnList(125).Add("Point4_vs_MostRecent")
        columnList(125).Add("16")
        columnList(125).Add("system.decimal")
        columnList(125).Add("Point4 vs Recent")
        columnList(125).Add("True")

        ' From Point5 onward, the vs Orig and vs Adj columns are absent. The three-column pattern
        ' holds up to Point12.
        columnList(126).Add("Point5_Grade")
        ' For Point5 to Point12 the Grade column is at 126 + 3 × (n − 5). For example, Point9
        ' gives 126 + 12 = 138, with Points at 139 and vs MostRecent at 140.
        columnList(126).Add("16")
        columnList(126).Add("system.string")
        columnList(126).Add("Point5 Grade")
        columnList(126).Add("True")

        columnList(127).Add("Point5_Points")
        columnList(127).Add("16")
        columnList(127).Add("system.decimal")
        columnList(127).Add("Point5 Points")
        columnList(127).Add("True")

        ' As in Point1 to Point4, the vs MostRecent field is captioned "vs Recent".
        columnList(128).Add("Point5_vs_MostRecent")
        columnList(128).Add("16")
        columnList(128).Add("system.decimal")
        columnList(128).Add("Point5 vs Recent")
        columnList(128).Add("True")

        columnList(129).Add("Point6_Grade")
        columnList(129).Add("16")
        columnList(129).Add("system.string")
        columnList(129).Add("Point6 Grade")
        columnList(129).Add("True")

        columnList(130).Add("Point6_Points")
        columnList(130).Add("16")
        columnList(130).Add("system.decimal")
        columnList(130).Add("Point6 Points")
        columnList(130).Add("True")

        columnList(131).Add("Point6_vs_MostRecent")
        columnList(131).Add("16")
        columnList(131).Add("system.decimal")
        columnList(131).Add("Point6 vs Recent")
        columnList(131).Add("True")

        columnList(132).Add("Point7_Grade")
        columnList(132).Add("16")
        columnList(132).Add("system.string")
        columnList(132).Add("Point7 Grade")
        columnList(132).Add("True")

        columnList(133).Add("Point7_Points")
        columnList(133).Add("16")
        columnList(133).Add("system.decimal")
        columnList(133).Add("Point7 Points")
        columnList(133).Add("True")

        columnList(134).Add("Point7_vs_MostRecent")
        columnList(134).Add("16")
        columnList(134).Add("system.decimal")
        columnList(134).Add("Point7 vs Recent")
        columnList(134).Add("True")

        columnList(135).Add("Point8_Grade")
        columnList(135).Add("16")
        columnList(135).Add("system.string")
        columnList(135).Add("Point8 Grade")
        columnList(135).Add("True")

        columnList(136).Add("Point8_Points")
        columnList(136).Add("16")
        columnList(136).Add("system.decimal")
        columnList(136).Add("Point8 Points")
        columnList(136).Add("True")

        columnList(137).Add("Point8_vs_MostRecent")
        columnList(137).Add("16")
        columnList(137).Add("system.decimal")
        columnList(137).Add("Point8 vs Recent")
        columnList(137).Add("True")

        columnList(138).Add("Point9_Grade")
        columnList(138).Add("16")
        columnList(138).Add("system.string")
        columnList(138).Add("Point9 Grade")
        columnList(138).Add("True")

        columnList(139).Add("Point9_Points")
        columnList(139).Add("16")
        columnList(139).Add("system.decimal")
        columnList(139).Add("Point9 Points")
        columnList(139).Add("True")

        columnList(140).Add("Point9_vs_MostRecent")
        columnList(140).Add("16")
        columnList(140).Add("system.decimal")
        columnList(140).Add("Point9 vs Recent")
        columnList(140).Add("True")

        columnList(141).Add("Point10_Grade")
        columnList(141).Add("16")
        columnList(141).Add("system.string")
        columnList(141).Add("Point10 Grade")
        columnList(141).Add("True")

        columnList(142).Add("Point10_Points")
        columnList(142).Add("16")
        columnList(142).Add("system.decimal")
        columnList(142).Add("Point10 Points")
        columnList(142).Add("True")

        columnList(143).Add("Point10_vs_MostRecent")
        columnList(143).Add("16")
        columnList(143).Add("system.decimal")
        columnList(143).Add("Point10 vs Recent")
        columnList(143).Add("True")

        columnList(144).Add("Point11_Grade")
        columnList(144).Add("16")
        columnList(144).Add("system.string")
        columnList(144).Add("Point11 Grade")
        columnList(144).Add("True")

        columnList(145).Add("Point11_Points")
        columnList(145).Add("16")
        columnList(145).Add("system.decimal")
        columnList(145).Add("Point11 Points")
        columnList(145).Add("True")

        columnList(146).Add("Point11_vs_MostRecent")
        columnList(146).Add("16")
        columnList(146).Add("system.decimal")
        columnList(146).Add("Point11 vs Recent")
        columnList(146).Add("True")

        columnList(147).Add("Point12_Grade")
        columnList(147).Add("16")
        columnList(147).Add("system.string")
        columnList(147).Add("Point12 Grade")
        columnList(147).Add("True")

        columnList(148).Add("Point12_Points")
        columnList(148).Add("16")
        columnList(148).Add("system.decimal")
        columnList(148).Add("Point12 Points")
        columnList(148).Add("True")

        ' Point12_vs_MostRecent at 149 closes the point series. The next index, 150, begins the
        ' in-year block.
        columnList(149).Add("Point12_vs_MostRecent")
        columnList(149).Add("16")
        columnList(149).Add("system.decimal")
        columnList(149).Add("Point12 vs Recent")
        columnList(149).Add("True")

        ' The latest in-year block repeats Orig and Adj and adds vs RecentTarget. Its national
        ' banding column at 155 is a string, not a decimal. IYMostRecentPoint at 156 is a string
        ' too.
        columnList(150).Add("IYMostRecentGrade")
        ' The in-year block takes seven entries, 150 to 156, with width 16 like the Point blocks.
        ' Grade is listed before points, the reverse of the estimated series at 80 to 92.
        columnList(150).Add("16")
        columnList(150).Add("system.string")
        columnList(150).Add("Latest IY Grade")
        columnList(150).Add("True")


        columnList(151).Add("IYMostRecentPoints")
        columnList(151).Add("16")
        columnList(151).Add("system.decimal")
        columnList(151).Add("Latest IY Points")
        columnList(151).Add("True")


        columnList(152).Add("IYMostRecent_vs_Orig")
        columnList(152).Add("16")
        columnList(152).Add("system.decimal")
        columnList(152).Add("Latest IY vs Orig")
        columnList(152).Add("True")

        columnList(153).Add("IYMostRecent_vs_Adj")
        columnList(153).Add("16")
        columnList(153).Add("system.decimal")
        columnList(153).Add("Latest IY vs Adj")
        columnList(153).Add("True")

        ' The field ends in RecentTarget, while the Point blocks use MostRecent. The caption adds
        ' "(Target)" to show the difference.
        columnList(154).Add("IYMostRecent_vs_RecentTarget")
        columnList(154).Add("16")
        columnList(154).Add("system.decimal")
        columnList(154).Add("Latest IY vs Recent (Target)")
        columnList(154).Add("True")

        columnList(155).Add("IYMostRecent_vs_RecentTarget_NationalBanding")
        columnList(155).Add("16")
        columnList(155).Add("system.string")
        columnList(155).Add("Latest IY vs Recent vs Nat")
        columnList(155).Add("True")

        ' IYMostRecentPoint is a different field from IYMostRecentPoints at 151. It differs by one
        ' letter and is typed string, not decimal.
        columnList(156).Add("IYMostRecentPoint")
        columnList(156).Add("16")
        columnList(156).Add("system.string")
        columnList(156).Add("Latest IY")
        columnList(156).Add("True")

        ' The enrolment (final) block follows the same order as the in-year block: grade, points,
        ' then the comparisons. It adds vs AcYr at 161 and ends with a string national banding at
        ' 163.
        columnList(157).Add("EnrolmentGrade")
        ' The enrolment block takes seven entries, 157 to 163, and returns to width 20. Captions
        ' carry "Enrol (Final)" and the scores use the VAScore naming, not the vs naming of the
        ' Point blocks.
        columnList(157).Add("20")
        columnList(157).Add("system.string")
        columnList(157).Add("Enrol (Final) Grade")
        columnList(157).Add("True")

        columnList(158).Add("EnrolmentPoints")
        columnList(158).Add("20")
        columnList(158).Add("system.decimal")
        columnList(158).Add("Enrol (Final) Pts")
        columnList(158).Add("True")

        columnList(159).Add("EnrolmentGradeVAScore_vs_Orig")
        columnList(159).Add("20")
        columnList(159).Add("system.decimal")
        columnList(159).Add("Enrol (Final) VA vs Orig")
        columnList(159).Add("True")

        columnList(160).Add("EnrolmentGradeVAScore_vs_Adj")
        columnList(160).Add("20")
        columnList(160).Add("system.decimal")
        columnList(160).Add("Enrol (Final) VA vs Adj")
        columnList(160).Add("True")

        ' This caption repeats the raw field name, unlike the captions of its neighbours in this
        ' block.
        columnList(161).Add("EnrolmentGradeVAScore_vs_AcYr")
        columnList(161).Add("20")
        columnList(161).Add("system.decimal")
        columnList(161).Add("EnrolmentGradeVAScore_vs_AcYr")
        columnList(161).Add("True")

        columnList(162).Add("EnrolmentGradeVAScore_vs_MostRecent")
        columnList(162).Add("20")
        columnList(162).Add("system.decimal")
        columnList(162).Add("Enrol (Final) VA vs Recent")
        columnList(162).Add("True")

        ' This is the longest field name in the list, and its caption is shortened to "Enrol VA vs
        ' Recent vs Nat".
        columnList(163).Add("EnrolmentGradeVAScore_vs_MostRecent_NationalBanding")
        columnList(163).Add("20")
        columnList(163).Add("system.string")
        columnList(163).Add("Enrol VA vs Recent vs Nat")
        columnList(163).Add("True")

        ' EnrolmentID is hidden with width 1, like ID at index 0.
        columnList(164).Add("EnrolmentID")
        columnList(164).Add("1")
        columnList(164).Add("system.int32")
        columnList(164).Add("EnrolmentID")
        columnList(164).Add("False")

        ' MappingInfo is a shown string column of width 20, captioned "Map Info".
        columnList(165).Add("MappingInfo")
        columnList(165).Add("20")
        columnList(165).Add("system.string")
        columnList(165).Add("Map Info")
        columnList(165).Add("True")

        ' TargetFrozenAcademicYearID is a string, like the other academic year IDs in this list.
        columnList(166).Add("TargetFrozenAcademicYearID")
        columnList(166).Add("20")
        columnList(166).Add("system.string")
        columnList(166).Add("Target Frozen AcYr")
        columnList(166).Add("True")

        ' CountOfMappedQOE is int32 with width 15, the same width as AgeOn31Aug.
        columnList(167).Add("CountOfMappedQOE")
        columnList(167).Add("15")
        columnList(167).Add("system.int32")
        columnList(167).Add("Count of Mapped QOE")
        columnList(167).Add("True")

        columnList(168).Add("CollegeStructure")
        columnList(168).Add("30")
        columnList(168).Add("system.string")
        columnList(168).Add("College Structure")
        columnList(168).Add("True")


        ' MostRecentNationalDataYear fills index 169, the last slot the loop made. A column added
        ' after it needs the loop bound raised to 170.
        columnList(169).Add("MostRecentNationalDataYear")
        columnList(169).Add("12")
        columnList(169).Add("system.string")
        columnList(169).Add("National Data AcYr")
        columnList(169).Add("True")


        ' Every index from 0 to 169 has been filled with its five values by this point. The
        ' entries come back in the same order as the columns are listed.
        Return columnList
    End Function

    ''' <summary>
    ''' Returns the mapping-information columns by calling
    ''' vL3VAStudent_Mapping_InformationColumnArrayList. That is a different builder from
    ''' sp_Student_Est_Act_VAColumnArrayList above. The call is made on every Get, and the property
    ''' keeps no copy of its own.
    ''' </summary>
    Public ReadOnly Property vL3VAStudent_Mapping_InformationColumnList() As List(Of List(Of String))
        Get
            Return vL3VAStudent_Mapping_InformationColumnArrayList()
        End Get
    End Property

End Class
