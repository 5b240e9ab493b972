Partial Public Class DataSourceColumnSpecification
    ''' <summary>
    ''' Builds the column layout for the student estimated/actual value-added view as 170 entries,
    ''' one per column, in the order listed. Each entry holds exactly five strings in a fixed order:
    ''' field name, display width, type name, caption, and "True" or "False" for whether the column
    ''' is shown. Width and the shown flag are stored as text, not as numbers or Booleans.
    ''' </summary>
    Private Function sp_Student_Est_Act_VAColumnArrayList() As List(Of List(Of String))
        Dim x As New List(Of List(Of String))
        ' The loop creates slots 0 to 169 inclusive, which is 170 empty lists. A new column needs
        ' this upper bound raised as well. Writing to x(170) with the bound unchanged throws
        ' ArgumentOutOfRangeException. Raising the bound without adding a matching block leaves an
        ' entry with no values at all.
        For i = 0 To 169
            x.Add(New List(Of String))
        Next


        ' ID is hidden and has width 1. Blank and EnrolmentID use the same pair of values further
        ' down.
        x(0).Add("ID")
        x(0).Add("1")
        ' Type names are written in lower case as "system." followed by the type throughout:
        ' int32, string, decimal, datetime and boolean. New entries should keep that exact
        ' spelling to match the rest of the list.
        x(0).Add("system.int32")
        x(0).Add("ID")
        x(0).Add("False")

        ' The academic year ID is typed as string here, unlike ID and QualificationID, which are
        ' int32. StudentAcYrID, TargetFrozenAcademicYearID and MostRecentNationalDataYear also use
        ' the string form.
        x(1).Add("AcademicYearID")
        x(1).Add("25")
        x(1).Add("system.string")
        x(1).Add("Academic Year ID")
        x(1).Add("False")


        x(2).Add("StudentRef")
        x(2).Add("25")
        x(2).Add("system.string")
        x(2).Add("Student Ref")
        x(2).Add("True")

        x(3).Add("Surname")
        x(3).Add("30")
        x(3).Add("system.string")
        x(3).Add("Surname")
        x(3).Add("True")


        x(4).Add("Forenames")
        x(4).Add("30")
        x(4).Add("system.string")
        x(4).Add("Forenames")
        x(4).Add("True")


        x(5).Add("LearningAimRef")
        x(5).Add("25")
        x(5).Add("system.string")
        x(5).Add("Learning Aim Ref")
        x(5).Add("True")


        x(6).Add("LearningAimTitle")
        x(6).Add("40")
        x(6).Add("system.string")
        x(6).Add("Learning Aim Title")
        x(6).Add("True")


        x(7).Add("NVQLevel")
        x(7).Add("8")
        x(7).Add("system.string")
        x(7).Add("NVQ Level")
        x(7).Add("True")


        x(8).Add("QualificationDescription")
        x(8).Add("40")
        x(8).Add("system.string")
        x(8).Add("Qualification Description")
        x(8).Add("True")


        x(9).Add("WholeQualID")
        x(9).Add("25")
        x(9).Add("system.string")
        x(9).Add("Whole Qual ID")
        x(9).Add("True")


        x(10).Add("CA_LearningAimTitle")
        x(10).Add("40")
        x(10).Add("system.string")
        x(10).Add("CA Learning Aim Title")
        x(10).Add("True")

        x(11).Add("CA_LearningAimRef")
        x(11).Add("25")
        x(11).Add("system.string")
        x(11).Add("CA Learning Aim Ref")
        x(11).Add("True")


        x(12).Add("Size")
        x(12).Add("12")
        x(12).Add("system.decimal")
        x(12).Add("Size")
        x(12).Add("True")


        x(13).Add("QualificationID")
        x(13).Add("20")
        x(13).Add("system.int32")
        x(13).Add("QualificationID")
        x(13).Add("False")


        ' The caption need not match the field name: Duration is captioned "AcYrs Spanned". The
        ' first value is the field and the fourth is only the caption.
        x(14).Add("Duration")
        x(14).Add("12")
        x(14).Add("system.int32")
        x(14).Add("AcYrs Spanned")
        x(14).Add("True")


        x(15).Add("Cohort")
        x(15).Add("20")
        x(15).Add("system.string")
        x(15).Add("Cohort")
        x(15).Add("True")


        x(16).Add("AB")
        x(16).Add("12")
        x(16).Add("system.string")
        x(16).Add("AB")
        x(16).Add("True")


        x(17).Add("ABAcronym")
        x(17).Add("20")
        x(17).Add("system.string")
        x(17).Add("AB Acronym")
        x(17).Add("True")


        x(18).Add("DC")
        x(18).Add("12")
        x(18).Add("system.string")
        x(18).Add("DC")
        x(18).Add("True")


        x(19).Add("DCName")
        x(19).Add("20")
        x(19).Add("system.string")
        x(19).Add("DC Name")
        x(19).Add("True")


        x(20).Add("DCType")
        x(20).Add("12")
        x(20).Add("system.string")
        x(20).Add("DC Type")
        x(20).Add("True")


        x(21).Add("GradeRange")
        x(21).Add("20")
        x(21).Add("system.string")
        x(21).Add("Grade Range")
        x(21).Add("True")


        x(22).Add("VA_Type")
        x(22).Add("20")
        x(22).Add("system.string")
        x(22).Add("VA Type")
        x(22).Add("True")

        x(23).Add("StartDate")
        x(23).Add("20")
        x(23).Add("system.datetime")
        x(23).Add("Start Date")
        x(23).Add("True")

        x(24).Add("PlannedEndDate")
        x(24).Add("20")
        x(24).Add("system.datetime")
        x(24).Add("Planned End Date")
        x(24).Add("True")

        x(25).Add("ActualEndDate")
        x(25).Add("20")
        x(25).Add("system.datetime")
        x(25).Add("Actual End Date")
        x(25).Add("True")


        x(26).Add("CompletionID")
        x(26).Add("10")
        x(26).Add("system.int32")
        x(26).Add("Compltn ID")
        x(26).Add("True")


        x(27).Add("CompletionDescription")
        x(27).Add("15")
        x(27).Add("system.string")
        x(27).Add("Compltn Desc")
        x(27).Add("True")


        x(28).Add("OutcomeID")
        x(28).Add("20")
        x(28).Add("system.int32")
        x(28).Add("Outcome ID")
        x(28).Add("True")


        x(29).Add("OutcomeDescription")
        x(29).Add("20")
        x(29).Add("system.string")
        x(29).Add("Outcome Description")
        x(29).Add("True")

        x(30).Add("WDNumDaysAfterStart")
        x(30).Add("20")
        x(30).Add("system.int32")
        x(30).Add("NumDays WD After Start")
        x(30).Add("True")

        x(31).Add("IsGraded")
        x(31).Add("12")
        x(31).Add("system.string")
        x(31).Add("Is Graded")
        x(31).Add("True")

        ' The user-defined columns come in fixed series. There are eight enrolment strings, two
        ' numbers and a date (29 entries from 32 to 42, wait: 8 + 2 + 1 = 11 entries, 32 to 42).
        ' Course strings take four entries (45 to 48). Student fields repeat the enrolment
        ' pattern, 8 + 2 + 1 = 11 entries (58 to 68). The first number in each series has no "1"
        ' suffix while the second ends in "Number2"; names must be kept exactly as they are.
        x(32).Add("EnrolmentUserDefinedString1")
        x(32).Add("20")
        x(32).Add("system.string")
        x(32).Add("EnrolmentUserDefinedString1")
        x(32).Add("True")

        x(33).Add("EnrolmentUserDefinedString2")
        x(33).Add("20")
        x(33).Add("system.string")
        x(33).Add("EnrolmentUserDefinedString2")
        x(33).Add("True")

        x(34).Add("EnrolmentUserDefinedString3")
        x(34).Add("20")
        x(34).Add("system.string")
        x(34).Add("EnrolmentUserDefinedString3")
        x(34).Add("True")

        x(35).Add("EnrolmentUserDefinedString4")
        x(35).Add("20")
        x(35).Add("system.string")
        x(35).Add("EnrolmentUserDefinedString4")
        x(35).Add("True")

        x(36).Add("EnrolmentUserDefinedString5")
        x(36).Add("20")
        x(36).Add("system.string")
        x(36).Add("EnrolmentUserDefinedString5")
        x(36).Add("True")

        x(37).Add("EnrolmentUserDefinedString6")
        x(37).Add("20")
        x(37).Add("system.string")
        x(37).Add("EnrolmentUserDefinedString6")
        x(37).Add("True")

        x(38).Add("EnrolmentUserDefinedString7")
        x(38).Add("20")
        x(38).Add("system.string")
        x(38).Add("EnrolmentUserDefinedString7")
        x(38).Add("True")

        x(39).Add("EnrolmentUserDefinedString8")
        x(39).Add("20")
        x(39).Add("system.string")
        x(39).Add("EnrolmentUserDefinedString8")
        x(39).Add("True")

        x(40).Add("EnrolmentUserDefinedNumber")
        x(40).Add("20")
        x(40).Add("system.decimal")
        x(40).Add("EnrolmentUserDefinedNumber")
        x(40).Add("True")

        x(41).Add("EnrolmentUserDefinedNumber2")
        x(41).Add("20")
        x(41).Add("system.decimal")
        x(41).Add("EnrolmentUserDefinedNumber2")
        x(41).Add("True")

        x(42).Add("EnrolmentUserDefinedDate")
        x(42).Add("20")
        x(42).Add("system.datetime")
        x(42).Add("EnrolmentUserDefinedDate")
        x(42).Add("True")

        x(43).Add("CourseCode")
        x(43).Add("20")
        x(43).Add("system.string")
        x(43).Add("Course Code")
        x(43).Add("True")

        x(44).Add("CourseTitle")
        x(44).Add("20")
        x(44).Add("system.string")
        x(44).Add("Course Title")
        x(44).Add("True")

        x(45).Add("CourseUserDefinedString1")
        x(45).Add("20")
        x(45).Add("system.string")
        x(45).Add("CourseUserDefinedString1")
        x(45).Add("True")

        x(46).Add("CourseUserDefinedString2")
        x(46).Add("20")
        x(46).Add("system.string")
        x(46).Add("CourseUserDefinedString2")
        x(46).Add("True")

        x(47).Add("CourseUserDefinedString3")
        x(47).Add("20")
        x(47).Add("system.string")
        x(47).Add("CourseUserDefinedString3")
        x(47).Add("True")

        x(48).Add("CourseUserDefinedString4")
        x(48).Add("20")
        x(48).Add("system.string")
        x(48).Add("CourseUserDefinedString4")
        x(48).Add("True")

        x(49).Add("TeachingGroupCode")
        x(49).Add("20")
        x(49).Add("system.string")
        x(49).Add("Teaching Group Code")
        x(49).Add("True")

        x(50).Add("TeachingGroupTitle")
        x(50).Add("30")
        x(50).Add("system.string")
        x(50).Add("Teaching Group Title")
        x(50).Add("True")

        x(51).Add("StudentAcYrID")
        x(51).Add("12")
        x(51).Add("system.string")
        x(51).Add("Student AcYr")
        x(51).Add("True")

        x(52).Add("DOB")
        x(52).Add("20")
        x(52).Add("system.datetime")
        x(52).Add("DOB")
        x(52).Add("True")

        x(53).Add("AgeOn31Aug")
        x(53).Add("15")
        x(53).Add("system.int32")
        x(53).Add("Age On 31 Aug")
        x(53).Add("True")

        x(54).Add("EthnicityCode")
        x(54).Add("20")
        x(54).Add("system.string")
        x(54).Add("Ethnicity Code")
        x(54).Add("True")

        x(55).Add("EthnicityDefinition")
        x(55).Add("20")
        x(55).Add("system.string")
        x(55).Add("Ethnicity Definition")
        x(55).Add("True")

        x(56).Add("Gender")
        x(56).Add("20")
        x(56).Add("system.string")
        x(56).Add("Gender")
        x(56).Add("True")

        x(57).Add("TutorGroupCode")
        x(57).Add("20")
        x(57).Add("system.string")
        x(57).Add("Tutor Group Code")
        x(57).Add("True")

        x(58).Add("StudentUserDefinedString1")
        x(58).Add("20")
        x(58).Add("system.string")
        x(58).Add("StudentUserDefinedString1")
        x(58).Add("True")

        x(59).Add("StudentUserDefinedString2")
        x(59).Add("20")
        x(59).Add("system.string")
        x(59).Add("StudentUserDefinedString2")
        x(59).Add("True")

        x(60).Add("StudentUserDefinedString3")
        x(60).Add("20")
        x(60).Add("system.string")
        x(60).Add("StudentUserDefinedString3")
        x(60).Add("True")

        x(61).Add("StudentUserDefinedString4")
        x(61).Add("20")
        x(61).Add("system.string")
        x(61).Add("StudentUserDefinedString4")
        x(61).Add("True")

        x(62).Add("StudentUserDefinedString5")
        x(62).Add("20")
        x(62).Add("system.string")
        x(62).Add("StudentUserDefinedString5")
        x(62).Add("True")

        x(63).Add("StudentUserDefinedString6")
        x(63).Add("20")
        x(63).Add("system.string")
        x(63).Add("StudentUserDefinedString6")
        x(63).Add("True")

        x(64).Add("StudentUserDefinedString7")
        x(64).Add("20")
        x(64).Add("system.string")
        x(64).Add("StudentUserDefinedString7")
        x(64).Add("True")

        x(65).Add("StudentUserDefinedString8")
        x(65).Add("20")
        x(65).Add("system.string")
        x(65).Add("StudentUserDefinedString8")
        x(65).Add("True")

        x(66).Add("StudentUserDefinedNumber")
        x(66).Add("20")
        x(66).Add("system.decimal")
        x(66).Add("StudentUserDefinedNumber")
        x(66).Add("True")

        x(67).Add("StudentUserDefinedNumber2")
        x(67).Add("20")
        x(67).Add("system.decimal")
        x(67).Add("StudentUserDefinedNumber2")
        x(67).Add("True")

        x(68).Add("StudentUserDefinedDate")
        x(68).Add("20")
        x(68).Add("system.datetime")
        x(68).Add("StudentUserDefinedDate")
        x(68).Add("True")

        x(69).Add("LLDDandHealthProblemCode")
        x(69).Add("20")
        x(69).Add("system.string")
        x(69).Add("LLDD and Health Problem Code")
        x(69).Add("True")

        x(70).Add("LLDDandHealthProblemDefinition")
        x(70).Add("20")
        x(70).Add("system.string")
        x(70).Add("LLDD and Health Problem Definition")
        x(70).Add("True")

        ' FreeSchoolMeal is the only column typed system.boolean.
        x(71).Add("FreeSchoolMeal")
        x(71).Add("20")
        x(71).Add("system.boolean")
        x(71).Add("Free School Meal")
        x(71).Add("True")

        x(72).Add("CA_QualTypeDescription")
        x(72).Add("20")
        x(72).Add("system.string")
        x(72).Add("CA Qual Type")
        x(72).Add("True")

        x(73).Add("InScope")
        x(73).Add("20")
        x(73).Add("system.string")
        x(73).Add("In Scope")
        x(73).Add("True")

        x(74).Add("CollegeMapped")
        x(74).Add("20")
        x(74).Add("system.string")
        x(74).Add("CollegeMapped")
        x(74).Add("True")

        ' QOE points come as College and Final pairs. Each pair has an all-results figure and a
        ' GCSE-only figure.
        x(75).Add("QOEPoints_College")
        x(75).Add("20")
        x(75).Add("system.decimal")
        x(75).Add("QOE-All (College)")
        x(75).Add("True")

        x(76).Add("QOEPoints_GCSE_College")
        x(76).Add("20")
        x(76).Add("system.decimal")
        x(76).Add("QOE- GCSE (College)")
        x(76).Add("True")

        x(77).Add("QOEPoints_Final")
        x(77).Add("20")
        x(77).Add("system.decimal")
        x(77).Add("QOE-All (Final)")
        x(77).Add("True")

        x(78).Add("QOEPoints_GCSE_Final")
        x(78).Add("20")
        x(78).Add("system.decimal")
        x(78).Add("QOE- GCSE (Final)")
        x(78).Add("True")

        x(79).Add("PersonalTargetGrade")
        x(79).Add("20")
        x(79).Add("system.string")
        x(79).Add("Personal Target Grade")
        x(79).Add("True")

        ' Each estimated year has three columns: Points (decimal), then Grade and GradeInflated
        ' (both string). The years run AcYrMin3, AcYrMin2, AcYrMin1, which is 3 × 3 = 9 entries
        ' (80 to 88). MostRecentCollegeEstPoints sits at 89, before the AcYr triple at 90 to 92.
        x(80).Add("EstPoints_AcYrMin3")
        x(80).Add("20")
        x(80).Add("system.decimal")
        x(80).Add("EstPoints_AcYrMin3")
        x(80).Add("True")

        x(81).Add("EstGrade_AcYrMin3")
        x(81).Add("20")
        x(81).Add("system.string")
        x(81).Add("EstGrade_AcYrMin3")
        x(81).Add("True")

        x(82).Add("EstGradeInflated_AcYrMin3")
        x(82).Add("20")
        x(82).Add("system.string")
        x(82).Add("EstGradeInflated_AcYrMin3")
        x(82).Add("True")

        x(83).Add("EstPoints_AcYrMin2")
        x(83).Add("20")
        x(83).Add("system.decimal")
        x(83).Add("EstPoints_AcYrMin2")
        x(83).Add("True")

        x(84).Add("EstGrade_AcYrMin2")
        x(84).Add("20")
        x(84).Add("system.string")
        x(84).Add("EstGrade_AcYrMin2")
        x(84).Add("True")

        x(85).Add("EstGradeInflated_AcYrMin2")
        x(85).Add("20")
        x(85).Add("system.string")
        x(85).Add("EstGradeInflated_AcYrMin2")
        x(85).Add("True")

        x(86).Add("EstPoints_AcYrMin1")
        x(86).Add("20")
        x(86).Add("system.decimal")
        x(86).Add("EstPoints_AcYrMin1")
        x(86).Add("True")

        x(87).Add("EstGrade_AcYrMin1")
        x(87).Add("20")
        x(87).Add("system.string")
        x(87).Add("EstGrade_AcYrMin1")
        x(87).Add("True")

        x(88).Add("EstGradeInflated_AcYrMin1")
        x(88).Add("20")
        x(88).Add("system.string")
        x(88).Add("EstGradeInflated_AcYrMin1")
        x(88).Add("True")


        x(89).Add("MostRecentCollegeEstPoints")
        x(89).Add("20")
        x(89).Add("system.decimal")
        x(89).Add("Recent Est Points (Target Pts)")
        x(89).Add("True")

        x(90).Add("EstPoints_AcYr")
        x(90).Add("20")
        x(90).Add("system.decimal")
        x(90).Add("EstPoints_AcYr")
        x(90).Add("True")

        x(91).Add("EstGrade_AcYr")
        x(91).Add("20")
        x(91).Add("system.string")
        x(91).Add("EstGrade_AcYr")
        x(91).Add("True")

        x(92).Add("EstGradeInflated_AcYr")
        x(92).Add("20")
        x(92).Add("system.string")
        x(92).Add("EstGradeInflated_AcYr")
        x(92).Add("True")

        x(93).Add("EstPoints_L3VAStu")
        x(93).Add("20")
        x(93).Add("system.decimal")
        x(93).Add("EstPoints_L3VAStu")
        x(93).Add("True")

        x(94).Add("EstGrade_L3VAStu")
        x(94).Add("20")
        x(94).Add("system.string")
        x(94).Add("EstGrade_L3VAStu")
        x(94).Add("True")

        x(95).Add("ActPoints_L3VAStu")
        x(95).Add("20")
        x(95).Add("system.decimal")
        x(95).Add("ActPoints_L3VAStu")
        x(95).Add("True")

        x(96).Add("ActGrade_L3VAStu")
        x(96).Add("20")
        x(96).Add("system.string")
        x(96).Add("ActGrade_L3VAStu")
        x(96).Add("True")

        ' HighlightPurple is a hidden string column. HighlightYellow at 101 is the same.
        x(97).Add("HighlightPurple")
        x(97).Add("20")
        x(97).Add("system.string")
        x(97).Add("Highlight Purple")
        x(97).Add("False")

        ' Value-added scores are set against three baselines: Orig, Adj and MostRecent. The same
        ' three suffixes repeat for Point1 to Point4, the latest in-year point and the enrolment
        ' grade.
        x(98).Add("VAScore_vs_Orig")
        x(98).Add("20")
        x(98).Add("system.decimal")
        x(98).Add("VA vs Orig")
        x(98).Add("True")

        x(99).Add("VAScore_vs_Adj")
        x(99).Add("20")
        x(99).Add("system.decimal")
        x(99).Add("VA vs Adj")
        x(99).Add("True")

        x(100).Add("VAScore_vs_MostRecent")
        x(100).Add("20")
        x(100).Add("system.decimal")
        x(100).Add("VA vs Recent")
        x(100).Add("True")

        x(101).Add("HighlightYellow")
        x(101).Add("20")
        x(101).Add("system.string")
        x(101).Add("Highlight Yellow")
        x(101).Add("False")

        x(102).Add("VAScore_L3VAStu")
        x(102).Add("20")
        x(102).Add("system.decimal")
        x(102).Add("VAScore_L3VAStu")
        x(102).Add("True")

        x(103).Add("MostRecentCollegeEstGrade")
        x(103).Add("20")
        x(103).Add("system.string")
        x(103).Add("Recent Est Grade (Target Grade)")
        x(103).Add("True")

        x(104).Add("MostRecentCollegeEstGradeInflated")
        x(104).Add("20")
        x(104).Add("system.string")
        x(104).Add("Recent Est G+ (Target Grade+)")
        x(104).Add("True")

        ' Blank is hidden with width 1, like ID and EnrolmentID.
        x(105).Add("Blank")
        x(105).Add("1")
        x(105).Add("system.string")
        x(105).Add("Blank")
        x(105).Add("False")

        ' Point1 to Point4 each have five columns: Grade, Points, vs Orig, vs Adj and vs
        ' MostRecent. That is 4 × 5 = 20 entries, at indices 106 to 125. Point5 to Point12 have
        ' three each, which is 8 × 3 = 24 entries, at 126 to 149. Adding or removing one
        ' comparison for any point shifts every later index by one.
        x(106).Add("Point1_Grade")
        x(106).Add("16")
        x(106).Add("system.string")
        x(106).Add("Point1 Grade")
        x(106).Add("True")

        x(107).Add("Point1_Points")
        x(107).Add("16")
        x(107).Add("system.decimal")
        x(107).Add("Point1 Points")
        x(107).Add("True")

        x(108).Add("Point1_vs_Orig")
        x(108).Add("16")
        x(108).Add("system.decimal")
        x(108).Add("Point1 vs Orig")
        x(108).Add("True")

        x(109).Add("Point1_vs_Adj")
        x(109).Add("16")
        x(109).Add("system.decimal")
        x(109).Add("Point1 vs Adj")
        x(109).Add("True")

        x(110).Add("Point1_vs_MostRecent")
        x(110).Add("16")
        x(110).Add("system.decimal")
        x(110).Add("Point1 vs Recent")
        x(110).Add("True")

        x(111).Add("Point2_Grade")
        x(111).Add("16")
        x(111).Add("system.string")
        x(111).Add("Point2 Grade")
        x(111).Add("True")

        x(112).Add("Point2_Points")
        x(112).Add("16")
        x(112).Add("system.decimal")
        x(112).Add("Point2 Points")
        x(112).Add("True")

        x(113).Add("Point2_vs_Orig")
        x(113).Add("16")
        x(113).Add("system.decimal")
        x(113).Add("Point2 vs Orig")
        x(113).Add("True")

        x(114).Add("Point2_vs_Adj")
        x(114).Add("16")
        x(114).Add("system.decimal")
        x(114).Add("Point2 vs Adj")
        x(114).Add("True")

        x(115).Add("Point2_vs_MostRecent")
        x(115).Add("16")
        x(115).Add("system.decimal")
        x(115).Add("Point2 vs Recent")
        x(115).Add("True")

        x(116).Add("Point3_Grade")
        x(116).Add("16")
        x(116).Add("system.string")
        x(116).Add("Point3 Grade")
        x(116).Add("True")

        x(117).Add("Point3_Points")
        x(117).Add("16")
        x(117).Add("system.decimal")
        x(117).Add("Point3 Points")
        x(117).Add("True")

        x(118).Add("Point3_vs_Orig")
        x(118).Add("16")
        x(118).Add("system.decimal")
        x(118).Add("Point3 vs Orig")
        x(118).Add("True")

        x(119).Add("Point3_vs_Adj")
        x(119).Add("16")
        x(119).Add("system.decimal")
        x(119).Add("Point3 vs Adj")
        x(119).Add("True")

        x(120).Add("Point3_vs_MostRecent")
        x(120).Add("16")
        x(120).Add("system.decimal")
        x(120).Add("Point3 vs Recent")
        x(120).Add("True")

        x(121).Add("Point4_Grade")
        x(121).Add("16")
        x(121).Add("system.string")
        x(121).Add("Point4 Grade")
        x(121).Add("True")

        x(122).Add("Point4_Points")
        x(122).Add("16")
        x(122).Add("system.decimal")
        x(122).Add("Point4 Points")
        x(122).Add("True")

        x(123).Add("Point4_vs_Orig")
        x(123).Add("16")
        x(123).Add("system.decimal")
        x(123).Add("Point4 vs Orig")
        x(123).Add("True")

        x(124).Add("Point4_vs_Adj")
        x(124).Add("16")
        x(124).Add("system.decimal")
        x(124).Add("Point4 vs Adj")
        x(124).Add("True")

        x(125).Add("Point4_vs_MostRecent")
        x(125).Add("16")
        x(125).Add("system.decimal")
        x(125).Add("Point4 vs Recent")
        x(125).Add("True")

        ' From Point5 onward, the vs Orig and vs Adj columns are absent. The three-column pattern
        ' holds up to Point12.
        x(126).Add("Point5_Grade")
        x(126).Add("16")
        x(126).Add("system.string")
        x(126).Add("Point5 Grade")
        x(126).Add("True")

        x(127).Add("Point5_Points")
        x(127).Add("16")
        x(127).Add("system.decimal")
        x(127).Add("Point5 Points")
        x(127).Add("True")

        x(128).Add("Point5_vs_MostRecent")
        x(128).Add("16")
        x(128).Add("system.decimal")
        x(128).Add("Point5 vs Recent")
        x(128).Add("True")

        x(129).Add("Point6_Grade")
        x(129).Add("16")
        x(129).Add("system.string")
        x(129).Add("Point6 Grade")
        x(129).Add("True")

        x(130).Add("Point6_Points")
        x(130).Add("16")
        x(130).Add("system.decimal")
        x(130).Add("Point6 Points")
        x(130).Add("True")

        x(131).Add("Point6_vs_MostRecent")
        x(131).Add("16")
        x(131).Add("system.decimal")
        x(131).Add("Point6 vs Recent")
        x(131).Add("True")

        x(132).Add("Point7_Grade")
        x(132).Add("16")
        x(132).Add("system.string")
        x(132).Add("Point7 Grade")
        x(132).Add("True")

        x(133).Add("Point7_Points")
        x(133).Add("16")
        x(133).Add("system.decimal")
        x(133).Add("Point7 Points")
        x(133).Add("True")

        x(134).Add("Point7_vs_MostRecent")
        x(134).Add("16")
        x(134).Add("system.decimal")
        x(134).Add("Point7 vs Recent")
        x(134).Add("True")

        x(135).Add("Point8_Grade")
        x(135).Add("16")
        x(135).Add("system.string")
        x(135).Add("Point8 Grade")
        x(135).Add("True")

        x(136).Add("Point8_Points")
        x(136).Add("16")
        x(136).Add("system.decimal")
        x(136).Add("Point8 Points")
        x(136).Add("True")

        x(137).Add("Point8_vs_MostRecent")
        x(137).Add("16")
        x(137).Add("system.decimal")
        x(137).Add("Point8 vs Recent")
        x(137).Add("True")

        x(138).Add("Point9_Grade")
        x(138).Add("16")
        x(138).Add("system.string")
        x(138).Add("Point9 Grade")
        x(138).Add("True")

        x(139).Add("Point9_Points")
        x(139).Add("16")
        x(139).Add("system.decimal")
        x(139).Add("Point9 Points")
        x(139).Add("True")

        x(140).Add("Point9_vs_MostRecent")
        x(140).Add("16")
        x(140).Add("system.decimal")
        x(140).Add("Point9 vs Recent")
        x(140).Add("True")

        x(141).Add("Point10_Grade")
        x(141).Add("16")
        x(141).Add("system.string")
        x(141).Add("Point10 Grade")
        x(141).Add("True")

        x(142).Add("Point10_Points")
        x(142).Add("16")
        x(142).Add("system.decimal")
        x(142).Add("Point10 Points")
        x(142).Add("True")

        x(143).Add("Point10_vs_MostRecent")
        x(143).Add("16")
        x(143).Add("system.decimal")
        x(143).Add("Point10 vs Recent")
        x(143).Add("True")

        x(144).Add("Point11_Grade")
        x(144).Add("16")
        x(144).Add("system.string")
        x(144).Add("Point11 Grade")
        x(144).Add("True")

        x(145).Add("Point11_Points")
        x(145).Add("16")
        x(145).Add("system.decimal")
        x(145).Add("Point11 Points")
        x(145).Add("True")

        x(146).Add("Point11_vs_MostRecent")
        x(146).Add("16")
        x(146).Add("system.decimal")
        x(146).Add("Point11 vs Recent")
        x(146).Add("True")

        x(147).Add("Point12_Grade")
        x(147).Add("16")
        x(147).Add("system.string")
        x(147).Add("Point12 Grade")
        x(147).Add("True")

        x(148).Add("Point12_Points")
        x(148).Add("16")
        x(148).Add("system.decimal")
        x(148).Add("Point12 Points")
        x(148).Add("True")

        x(149).Add("Point12_vs_MostRecent")
        x(149).Add("16")
        x(149).Add("system.decimal")
        x(149).Add("Point12 vs Recent")
        x(149).Add("True")

        ' The latest in-year block repeats Orig and Adj and adds vs RecentTarget. Its national
        ' banding column at 155 is a string, not a decimal. IYMostRecentPoint at 156 is a string
        ' too.
        x(150).Add("IYMostRecentGrade")
        x(150).Add("16")
        x(150).Add("system.string")
        x(150).Add("Latest IY Grade")
        x(150).Add("True")


        x(151).Add("IYMostRecentPoints")
        x(151).Add("16")
        x(151).Add("system.decimal")
        x(151).Add("Latest IY Points")
        x(151).Add("True")


        x(152).Add("IYMostRecent_vs_Orig")
        x(152).Add("16")
        x(152).Add("system.decimal")
        x(152).Add("Latest IY vs Orig")
        x(152).Add("True")

        x(153).Add("IYMostRecent_vs_Adj")
        x(153).Add("16")
        x(153).Add("system.decimal")
        x(153).Add("Latest IY vs Adj")
        x(153).Add("True")

        x(154).Add("IYMostRecent_vs_RecentTarget")
        x(154).Add("16")
        x(154).Add("system.decimal")
        x(154).Add("Latest IY vs Recent (Target)")
        x(154).Add("True")

        x(155).Add("IYMostRecent_vs_RecentTarget_NationalBanding")
        x(155).Add("16")
        x(155).Add("system.string")
        x(155).Add("Latest IY vs Recent vs Nat")
        x(155).Add("True")

        x(156).Add("IYMostRecentPoint")
        x(156).Add("16")
        x(156).Add("system.string")
        x(156).Add("Latest IY")
        x(156).Add("True")

        ' The enrolment (final) block follows the same order as the in-year block: grade, points,
        ' then the comparisons. It adds vs AcYr at 161 and ends with a string national banding at
        ' 163.
        x(157).Add("EnrolmentGrade")
        x(157).Add("20")
        x(157).Add("system.string")
        x(157).Add("Enrol (Final) Grade")
        x(157).Add("True")

        x(158).Add("EnrolmentPoints")
        x(158).Add("20")
        x(158).Add("system.decimal")
        x(158).Add("Enrol (Final) Pts")
        x(158).Add("True")

        x(159).Add("EnrolmentGradeVAScore_vs_Orig")
        x(159).Add("20")
        x(159).Add("system.decimal")
        x(159).Add("Enrol (Final) VA vs Orig")
        x(159).Add("True")

        x(160).Add("EnrolmentGradeVAScore_vs_Adj")
        x(160).Add("20")
        x(160).Add("system.decimal")
        x(160).Add("Enrol (Final) VA vs Adj")
        x(160).Add("True")

        ' This caption repeats the raw field name, unlike the captions of its neighbours in this
        ' block.
        x(161).Add("EnrolmentGradeVAScore_vs_AcYr")
        x(161).Add("20")
        x(161).Add("system.decimal")
        x(161).Add("EnrolmentGradeVAScore_vs_AcYr")
        x(161).Add("True")

        x(162).Add("EnrolmentGradeVAScore_vs_MostRecent")
        x(162).Add("20")
        x(162).Add("system.decimal")
        x(162).Add("Enrol (Final) VA vs Recent")
        x(162).Add("True")

        x(163).Add("EnrolmentGradeVAScore_vs_MostRecent_NationalBanding")
        x(163).Add("20")
        x(163).Add("system.string")
        x(163).Add("Enrol VA vs Recent vs Nat")
        x(163).Add("True")

        ' EnrolmentID is hidden with width 1, like ID at index 0.
        x(164).Add("EnrolmentID")
        x(164).Add("1")
        x(164).Add("system.int32")
        x(164).Add("EnrolmentID")
        x(164).Add("False")

        x(165).Add("MappingInfo")
        x(165).Add("20")
        x(165).Add("system.string")
        x(165).Add("Map Info")
        x(165).Add("True")

        x(166).Add("TargetFrozenAcademicYearID")
        x(166).Add("20")
        x(166).Add("system.string")
        x(166).Add("Target Frozen AcYr")
        x(166).Add("True")

        x(167).Add("CountOfMappedQOE")
        x(167).Add("15")
        x(167).Add("system.int32")
        x(167).Add("Count of Mapped QOE")
        x(167).Add("True")

        x(168).Add("CollegeStructure")
        x(168).Add("30")
        x(168).Add("system.string")
        x(168).Add("College Structure")
        x(168).Add("True")


        x(169).Add("MostRecentNationalDataYear")
        x(169).Add("12")
        x(169).Add("system.string")
        x(169).Add("National Data AcYr")
        x(169).Add("True")


        ' Every index from 0 to 169 has been filled with its five values by this point. The
        ' entries come back in the same order as the columns are listed.
        Return x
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
