Partial Public Class DataSourceColumnSpecification
    Private Function EstActVA_GroupingColumnArrayList() As List(Of List(Of String))

        Dim retArray As New List(Of List(Of String))

        For i As Integer = 0 To 263
            retArray.Add(New List(Of String))
        Next

        retArray(0).Add("ID") 'INDEX
        retArray(0).Add("1") 'SIZE
        retArray(0).Add("system.int32") 'DATA TYPE 
        retArray(0).Add("ID") 'SOURCE COLUMN NAME 
        retArray(0).Add("False") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(1).Add("AcademicYearID") 'INDEX
        retArray(1).Add("20") 'SIZE
        retArray(1).Add("system.string") 'DATA TYPE
        retArray(1).Add("Academic Year") 'SOURCE COLUMN NAME
        retArray(1).Add("True") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(2).Add("VA_Type") 'INDEX
        retArray(2).Add("20") 'SIZE
        retArray(2).Add("system.string") 'DATA TYPE
        retArray(2).Add("VA Type") 'SOURCE COLUMN NAME 
        retArray(2).Add("True") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(3).Add("Cohort") 'INDEX
        retArray(3).Add("20") 'SIZE
        retArray(3).Add("system.string") 'DATA TYPE 
        retArray(3).Add("Cohort") 'SOURCE COLUMN NAME 
        retArray(3).Add("True") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(4).Add("QualificationType") 'INDEX
        retArray(4).Add("30") 'SIZE
        retArray(4).Add("system.string") 'DATA TYPE 
        retArray(4).Add("Qualification Type") 'SOURCE COLUMN NAME 
        retArray(4).Add("True") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(5).Add("Grouping1") 'INDEX
        retArray(5).Add("30") 'SIZE
        retArray(5).Add("system.string") 'DATA TYPE 
        retArray(5).Add("Grouping1") 'SOURCE COLUMN NAME 
        retArray(5).Add("True") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(6).Add("Grouping2") 'INDEX
        retArray(6).Add("30") 'SIZE
        retArray(6).Add("system.string") 'DATA TYPE 
        retArray(6).Add("Grouping2") 'SOURCE COLUMN NAME 
        retArray(6).Add("True") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(7).Add("Grouping3") 'INDEX
        retArray(7).Add("30") 'SIZE
        retArray(7).Add("system.string") 'DATA TYPE 
        retArray(7).Add("Grouping3") 'SOURCE COLUMN NAME 
        retArray(7).Add("True") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(8).Add("Grouping4") 'INDEX
        retArray(8).Add("30") 'SIZE
        retArray(8).Add("system.string") 'DATA TYPE 
        retArray(8).Add("Grouping4") 'SOURCE COLUMN NAME 
        retArray(8).Add("True") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(9).Add("CountOfEnrol") 'INDEX
        retArray(9).Add("15") 'SIZE
        retArray(9).Add("system.int32") 'DATA TYPE 
        retArray(9).Add("Num Enrols") 'SOURCE COLUMN NAME 
        retArray(9).Add("True") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(10).Add("CountOfStudent") 'INDEX
        retArray(10).Add("15") 'SIZE
        retArray(10).Add("system.int32") 'DATA TYPE 
        retArray(10).Add("Num Students") 'SOURCE COLUMN NAME 
        retArray(10).Add("True") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(11).Add("GroupingQOEPoints_College") 'INDEX
        retArray(11).Add("20") 'SIZE
        retArray(11).Add("system.decimal") 'DATA TYPE 
        retArray(11).Add("QOE - All (College)") 'SOURCE COLUMN NAME 
        retArray(11).Add("True") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(12).Add("GroupingQOEPoints_College_Dividend") 'INDEX
        retArray(12).Add("20") 'SIZE
        retArray(12).Add("system.decimal") 'DATA TYPE 
        retArray(12).Add("GroupingQOEPoints_College_Dividend") 'SOURCE COLUMN NAME 
        retArray(12).Add("False") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(13).Add("GroupingQOEPoints_College_Divisor") 'INDEX
        retArray(13).Add("20") 'SIZE
        retArray(13).Add("system.int32") 'DATA TYPE 
        retArray(13).Add("GroupingQOEPoints_College_Divisor") 'SOURCE COLUMN NAME 
        retArray(13).Add("False") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(14).Add("GroupingQOEPoints_GCSE_College") 'INDEX
        retArray(14).Add("20") 'SIZE
        retArray(14).Add("system.decimal") 'DATA TYPE 
        retArray(14).Add("QOE - GCSE (College)") 'SOURCE COLUMN NAME 
        retArray(14).Add("True") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(15).Add("GroupingQOEPoints_GCSE_College_Dividend") 'INDEX
        retArray(15).Add("20") 'SIZE
        retArray(15).Add("system.decimal") 'DATA TYPE 
        retArray(15).Add("GroupingQOEPoints_GCSE_College_Dividend") 'SOURCE COLUMN NAME 
        retArray(15).Add("False") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(16).Add("GroupingQOEPoints_GCSE_College_Divisor") 'INDEX
        retArray(16).Add("20") 'SIZE
        retArray(16).Add("system.int32") 'DATA TYPE 
        retArray(16).Add("GroupingQOEPoints_GCSE_College_Divisor") 'SOURCE COLUMN NAME 
        retArray(16).Add("False") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(17).Add("CountofEnrolsWithQOE_All") 'INDEX
        retArray(17).Add("20") 'SIZE
        retArray(17).Add("system.int32") 'DATA TYPE 
        retArray(17).Add("Num Enrols With QOE (All)") 'SOURCE COLUMN NAME 
        retArray(17).Add("True") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(18).Add("CountofEnrolsWithQOE_GCSE") 'INDEX
        retArray(18).Add("20") 'SIZE
        retArray(18).Add("system.int32") 'DATA TYPE 
        retArray(18).Add("Num Enrols With QOE (GCSE)") 'SOURCE COLUMN NAME 
        retArray(18).Add("True") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(19).Add("GroupingQOEPoints_Final") 'INDEX
        retArray(19).Add("20") 'SIZE
        retArray(19).Add("system.decimal") 'DATA TYPE 
        retArray(19).Add("QOE - All (Final)") 'SOURCE COLUMN NAME 
        retArray(19).Add("True") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(20).Add("GroupingQOEPoints_Final_Dividend") 'INDEX
        retArray(20).Add("20") 'SIZE
        retArray(20).Add("system.decimal") 'DATA TYPE 
        retArray(20).Add("GroupingQOEPoints_Final_Dividend") 'SOURCE COLUMN NAME 
        retArray(20).Add("False") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(21).Add("GroupingQOEPoints_Final_Divisor") 'INDEX
        retArray(21).Add("20") 'SIZE
        retArray(21).Add("system.int32") 'DATA TYPE 
        retArray(21).Add("GroupingQOEPoints_Final_Divisor") 'SOURCE COLUMN NAME 
        retArray(21).Add("False") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(22).Add("GroupingQOEPoints_GCSE_Final") 'INDEX
        retArray(22).Add("20") 'SIZE
        retArray(22).Add("system.decimal") 'DATA TYPE 
        retArray(22).Add("QOE - GCSE (Final)") 'SOURCE COLUMN NAME 
        retArray(22).Add("True") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(23).Add("GroupingQOEPoints_GCSE_Final_Dividend") 'INDEX
        retArray(23).Add("20") 'SIZE
        retArray(23).Add("system.decimal") 'DATA TYPE 
        retArray(23).Add("GroupingQOEPoints_GCSE_Final_Dividend") 'SOURCE COLUMN NAME 
        retArray(23).Add("False") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(24).Add("GroupingQOEPoints_GCSE_Final_Divisor") 'INDEX
        retArray(24).Add("20") 'SIZE
        retArray(24).Add("system.int32") 'DATA TYPE 
        retArray(24).Add("GroupingQOEPoints_GCSE_Final_Divisor") 'SOURCE COLUMN NAME 
        retArray(24).Add("False") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(25).Add("GroupingEstPoints_AcYrMin3") 'INDEX
        retArray(25).Add("20") 'SIZE
        retArray(25).Add("system.decimal") 'DATA TYPE 
        retArray(25).Add("GroupingEstPoints_AcYrMin3") 'SOURCE COLUMN NAME 
        retArray(25).Add("True") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(26).Add("GroupingEstPoints_AcYrMin3_Dividend") 'INDEX
        retArray(26).Add("20") 'SIZE
        retArray(26).Add("system.decimal") 'DATA TYPE 
        retArray(26).Add("GroupingEstPoints_AcYrMin3_Dividend") 'SOURCE COLUMN NAME 
        retArray(26).Add("False") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(27).Add("GroupingEstPoints_AcYrMin3_Divisor") 'INDEX
        retArray(27).Add("20") 'SIZE
        retArray(27).Add("system.int32") 'DATA TYPE 
        retArray(27).Add("GroupingEstPoints_AcYrMin3_Divisor") 'SOURCE COLUMN NAME 
        retArray(27).Add("False") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(28).Add("GroupingEstGrade_AcYrMin3") 'INDEX
        retArray(28).Add("20") 'SIZE
        retArray(28).Add("system.string") 'DATA TYPE 
        retArray(28).Add("GroupingEstGrade_AcYrMin3") 'SOURCE COLUMN NAME 
        retArray(28).Add("True") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(29).Add("GroupingEstPoints_AcYrMin2") 'INDEX
        retArray(29).Add("20") 'SIZE
        retArray(29).Add("system.decimal") 'DATA TYPE 
        retArray(29).Add("GroupingEstPoints_AcYrMin2") 'SOURCE COLUMN NAME 
        retArray(29).Add("True") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(30).Add("GroupingEstPoints_AcYrMin2_Dividend") 'INDEX
        retArray(30).Add("20") 'SIZE
        retArray(30).Add("system.decimal") 'DATA TYPE 
        retArray(30).Add("GroupingEstPoints_AcYrMin2_Dividend") 'SOURCE COLUMN NAME 
        retArray(30).Add("False") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(31).Add("GroupingEstPoints_AcYrMin2_Divisor") 'INDEX
        retArray(31).Add("20") 'SIZE
        retArray(31).Add("system.int32") 'DATA TYPE 
        retArray(31).Add("GroupingEstPoints_AcYrMin2_Divisor") 'SOURCE COLUMN NAME 
        retArray(31).Add("False") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(32).Add("GroupingEstGrade_AcYrMin2") 'INDEX
        retArray(32).Add("20") 'SIZE
        retArray(32).Add("system.string") 'DATA TYPE 
        retArray(32).Add("GroupingEstGrade_AcYrMin2") 'SOURCE COLUMN NAME 
        retArray(32).Add("True") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(33).Add("GroupingEstPoints_AcYrMin1") 'INDEX
        retArray(33).Add("20") 'SIZE
        retArray(33).Add("system.decimal") 'DATA TYPE 
        retArray(33).Add("GroupingEstPoints_AcYrMin1") 'SOURCE COLUMN NAME 
        retArray(33).Add("True") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(34).Add("GroupingEstPoints_AcYrMin1_Dividend") 'INDEX
        retArray(34).Add("20") 'SIZE
        retArray(34).Add("system.decimal") 'DATA TYPE 
        retArray(34).Add("GroupingEstPoints_AcYrMin1_Dividend") 'SOURCE COLUMN NAME 
        retArray(34).Add("False") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(35).Add("GroupingEstPoints_AcYrMin1_Divisor") 'INDEX
        retArray(35).Add("20") 'SIZE
        retArray(35).Add("system.int32") 'DATA TYPE 
        retArray(35).Add("GroupingEstPoints_AcYrMin1_Divisor") 'SOURCE COLUMN NAME 
        retArray(35).Add("False") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(36).Add("GroupingEstGrade_AcYrMin1") 'INDEX
        retArray(36).Add("20") 'SIZE
        retArray(36).Add("system.string") 'DATA TYPE 
        retArray(36).Add("GroupingEstGrade_AcYrMin1") 'SOURCE COLUMN NAME 
        retArray(36).Add("True") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(37).Add("GroupingMostRecentCollegeEstPoints") 'INDEX
        retArray(37).Add("20") 'SIZE
        retArray(37).Add("system.decimal") 'DATA TYPE 
        retArray(37).Add("Recent Est Points (Target Points)") 'SOURCE COLUMN NAME 
        retArray(37).Add("True") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(38).Add("GroupingMostRecentCollegeEstPoints_Dividend") 'INDEX
        retArray(38).Add("20") 'SIZE
        retArray(38).Add("system.decimal") 'DATA TYPE 
        retArray(38).Add("GroupingMostRecentCollegeEstPoints_Dividend") 'SOURCE COLUMN NAME 
        retArray(38).Add("False") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(39).Add("GroupingMostRecentCollegeEstPoints_Divisor") 'INDEX
        retArray(39).Add("20") 'SIZE
        retArray(39).Add("system.int32") 'DATA TYPE 
        retArray(39).Add("GroupingMostRecentCollegeEstPoints_Divisor") 'SOURCE COLUMN NAME 
        retArray(39).Add("False") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(40).Add("GroupingMostRecentCollegeEstGrade") 'INDEX
        retArray(40).Add("20") 'SIZE
        retArray(40).Add("system.string") 'DATA TYPE
        retArray(40).Add("Recent Est Grade (Target Grade)") 'SOURCE COLUMN NAME
        retArray(40).Add("True") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS

        retArray(41).Add("GroupingEstPoints_AcYr") 'INDEX
        retArray(41).Add("20") 'SIZE
        retArray(41).Add("system.decimal") 'DATA TYPE
        retArray(41).Add("GroupingEstPoints_AcYr") 'SOURCE COLUMN NAME
        retArray(41).Add("True") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS

        retArray(42).Add("GroupingEstPoints_AcYr_Dividend") 'INDEX
        retArray(42).Add("20") 'SIZE
        retArray(42).Add("system.decimal") 'DATA TYPE
        retArray(42).Add("GroupingEstPoints_AcYr_Dividend") 'SOURCE COLUMN NAME
        retArray(42).Add("False") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS

        retArray(43).Add("GroupingEstPoints_AcYr_Divisor") 'INDEX
        retArray(43).Add("20") 'SIZE
        retArray(43).Add("system.decimal") 'DATA TYPE
        retArray(43).Add("GroupingEstPoints_AcYr_Divisor") 'SOURCE COLUMN NAME
        retArray(43).Add("False") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS

        retArray(44).Add("GroupingEstGrade_AcYr") 'INDEX
        retArray(44).Add("20") 'SIZE
        retArray(44).Add("system.string") 'DATA TYPE
        retArray(44).Add("GroupingEstGrade_AcYr") 'SOURCE COLUMN NAME
        retArray(44).Add("True") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS

        retArray(45).Add("GroupingEstPoints_L3VAStu") 'INDEX
        retArray(45).Add("20") 'SIZE
        retArray(45).Add("system.decimal") 'DATA TYPE
        retArray(45).Add("GroupingEstPoints_L3VAStu") 'SOURCE COLUMN NAME
        retArray(45).Add("True") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS

        retArray(46).Add("GroupingEstPoints_L3VAStu_Dividend") 'INDEX
        retArray(46).Add("20") 'SIZE
        retArray(46).Add("system.decimal") 'DATA TYPE
        retArray(46).Add("GroupingEstPoints_L3VAStu_Dividend") 'SOURCE COLUMN NAME
        retArray(46).Add("False") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS

        retArray(47).Add("GroupingEstPoints_L3VAStu_Divisor") 'INDEX
        retArray(47).Add("20") 'SIZE
        retArray(47).Add("system.int32") 'DATA TYPE
        retArray(47).Add("GroupingEstPoints_L3VAStu_Divisor") 'SOURCE COLUMN NAME
        retArray(47).Add("False") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS

        retArray(48).Add("GroupingEstGrade_L3VAStu") 'INDEX
        retArray(48).Add("20") 'SIZE
        retArray(48).Add("system.string") 'DATA TYPE
        retArray(48).Add("GroupingEstGrade_L3VAStu") 'SOURCE COLUMN NAME
        retArray(48).Add("True") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS

        retArray(49).Add("GroupingActPoints_L3VAStu") 'INDEX
        retArray(49).Add("20") 'SIZE
        retArray(49).Add("system.decimal") 'DATA TYPE
        retArray(49).Add("GroupingActPoints_L3VAStu") 'SOURCE COLUMN NAME
        retArray(49).Add("True") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS

        retArray(50).Add("GroupingActPoints_L3VAStu_Dividend") 'INDEX
        retArray(50).Add("20") 'SIZE
        retArray(50).Add("system.decimal") 'DATA TYPE
        retArray(50).Add("GroupingActPoints_L3VAStu_Dividend") 'SOURCE COLUMN NAME
        retArray(50).Add("False") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS

        retArray(51).Add("GroupingActPoints_L3VAStu_Divisor") 'INDEX
        retArray(51).Add("20") 'SIZE
        retArray(51).Add("system.int32") 'DATA TYPE
        retArray(51).Add("GroupingActPoints_L3VAStu_Divisor") 'SOURCE COLUMN NAME
        retArray(51).Add("False") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS

        retArray(52).Add("GroupingActGrade_L3VAStu") 'INDEX
        retArray(52).Add("20") 'SIZE
        retArray(52).Add("system.string") 'DATA TYPE
        retArray(52).Add("GroupingActGrade_L3VAStu") 'SOURCE COLUMN NAME
        retArray(52).Add("True") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS

        retArray(53).Add("GroupingVAScore_vs_Orig") 'INDEX
        retArray(53).Add("20") 'SIZE
        retArray(53).Add("system.decimal") 'DATA TYPE 
        retArray(53).Add("VA vs Orig") 'SOURCE COLUMN NAME
        retArray(53).Add("True") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(54).Add("GroupingVAScore_vs_Orig_Dividend") 'INDEX
        retArray(54).Add("20") 'SIZE
        retArray(54).Add("system.decimal") 'DATA TYPE
        retArray(54).Add("GroupingVAScore_vs_Orig_Dividend") 'SOURCE COLUMN NAME
        retArray(54).Add("False") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(55).Add("GroupingVAScore_vs_Orig_Divisor") 'INDEX
        retArray(55).Add("20") 'SIZE
        retArray(55).Add("system.int32") 'DATA TYPE
        retArray(55).Add("GroupingVAScore_vs_Orig_Divisor") 'SOURCE COLUMN NAME
        retArray(55).Add("False") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 


        retArray(56).Add("GroupingVAScore_vs_Adj") 'INDEX
        retArray(56).Add("20") 'SIZE
        retArray(56).Add("system.decimal") 'DATA TYPE
        retArray(56).Add("VA vs Adj") 'SOURCE COLUMN NAME
        retArray(56).Add("True") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS

        retArray(57).Add("GroupingVAScore_vs_Adj_Dividend") 'INDEX
        retArray(57).Add("20") 'SIZE
        retArray(57).Add("system.decimal") 'DATA TYPE
        retArray(57).Add("GroupingVAScore_vs_Adj_Dividend") 'SOURCE COLUMN NAME
        retArray(57).Add("False") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(58).Add("GroupingVAScore_vs_Adj_Divisor") 'INDEX
        retArray(58).Add("20") 'SIZE
        retArray(58).Add("system.decimal") 'DATA TYPE
        retArray(58).Add("GroupingVAScore_vs_Adj_Divisor") 'SOURCE COLUMN NAME
        retArray(58).Add("False") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(59).Add("GroupingVAScore_vs_MostRecent") 'INDEX
        retArray(59).Add("20") 'SIZE
        retArray(59).Add("system.decimal") 'DATA TYPE
        retArray(59).Add("VA vs Recent") 'SOURCE COLUMN NAME
        retArray(59).Add("True") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS

        retArray(60).Add("GroupingVAScore_vs_MostRecent_Dividend") 'INDEX
        retArray(60).Add("20") 'SIZE
        retArray(60).Add("system.decimal") 'DATA TYPE
        retArray(60).Add("GroupingVAScore_vs_MostRecent_Dividend") 'SOURCE COLUMN NAME
        retArray(60).Add("False") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS

        retArray(61).Add("GroupingVAScore_vs_MostRecent_Divisor") 'INDEX
        retArray(61).Add("20") 'SIZE
        retArray(61).Add("system.decimal") 'DATA TYPE
        retArray(61).Add("GroupingVAScore_vs_MostRecent_Divisor") 'SOURCE COLUMN NAME
        retArray(61).Add("False") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS

        retArray(62).Add("GroupingVAScore_L3VAStu") 'INDEX
        retArray(62).Add("20") 'SIZE
        retArray(62).Add("system.decimal") 'DATA TYPE
        retArray(62).Add("GroupingVAScore_L3VAStu") 'SOURCE COLUMN NAME
        retArray(62).Add("True") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS

        retArray(63).Add("GroupingVAScore_L3VAStu_Dividend") 'INDEX
        retArray(63).Add("20") 'SIZE
        retArray(63).Add("system.decimal") 'DATA TYPE
        retArray(63).Add("GroupingVAScore_L3VAStu_Dividend") 'SOURCE COLUMN NAME
        retArray(63).Add("False") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS

        retArray(64).Add("GroupingVAScore_L3VAStu_Divisor") 'INDEX
        retArray(64).Add("20") 'SIZE
        retArray(64).Add("system.int32") 'DATA TYPE
        retArray(64).Add("GroupingVAScore_L3VAStu_Divisor") 'SOURCE COLUMN NAME
        retArray(64).Add("False") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS

        retArray(65).Add("CountofEnrolsWithDfEVA") 'INDEX
        retArray(65).Add("20") 'SIZE
        retArray(65).Add("system.int32") 'DATA TYPE 
        retArray(65).Add("Num Enrols With DfE VA") 'SOURCE COLUMN NAME 
        retArray(65).Add("True") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(66).Add("CountofIYEnrolPoint1") 'INDEX
        retArray(66).Add("15") 'SIZE
        retArray(66).Add("system.int32") 'DATA TYPE 
        retArray(66).Add("Point1 Num IY Enrols") 'SOURCE COLUMN NAME 
        retArray(66).Add("True") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(67).Add("GroupingPoint1Grade") 'INDEX
        retArray(67).Add("20") 'SIZE
        retArray(67).Add("system.string") 'DATA TYPE 
        retArray(67).Add("Point1 IY Grade") 'SOURCE COLUMN NAME 
        retArray(67).Add("True") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(68).Add("GroupingPoint1Points") 'INDEX
        retArray(68).Add("20") 'SIZE
        retArray(68).Add("system.decimal") 'DATA TYPE 
        retArray(68).Add("Point1 IY Points") 'SOURCE COLUMN NAME 
        retArray(68).Add("True") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(69).Add("GroupingPoint1Points_Dividend") 'INDEX
        retArray(69).Add("20") 'SIZE
        retArray(69).Add("system.decimal") 'DATA TYPE 
        retArray(69).Add("GroupingPoint1Points_Dividend") 'SOURCE COLUMN NAME 
        retArray(69).Add("False") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(70).Add("GroupingPoint1Points_Divisor") 'INDEX
        retArray(70).Add("20") 'SIZE
        retArray(70).Add("system.decimal") 'DATA TYPE 
        retArray(70).Add("GroupingPoint1Points_Divisor") 'SOURCE COLUMN NAME 
        retArray(70).Add("False") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(71).Add("GroupingPoint1GradeNo") 'INDEX
        retArray(71).Add("20") 'SIZE
        retArray(71).Add("system.int32") 'DATA TYPE 
        retArray(71).Add("GroupingPoint1GradeNo") 'SOURCE COLUMN NAME 
        retArray(71).Add("False") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(72).Add("GroupingPoint1_vs_RecentTarget") 'INDEX
        retArray(72).Add("20") 'SIZE
        retArray(72).Add("system.decimal") 'DATA TYPE 
        retArray(72).Add("Point1 IY vs Recent") 'SOURCE COLUMN NAME 
        retArray(72).Add("True") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(73).Add("IY1VA_STDEVP") 'INDEX
        retArray(73).Add("20") 'SIZE
        retArray(73).Add("system.decimal") 'DATA TYPE 
        retArray(73).Add("Point1 IY vs Recent SD") 'SOURCE COLUMN NAME 
        retArray(73).Add("True") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(74).Add("GroupingPoint1_vs_RecentTarget_Dividend") 'INDEX
        retArray(74).Add("20") 'SIZE
        retArray(74).Add("system.decimal") 'DATA TYPE 
        retArray(74).Add("GroupingPoint1_vs_RecentTarget_Dividend") 'SOURCE COLUMN NAME 
        retArray(74).Add("False") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(75).Add("GroupingPoint1_vs_RecentTarget_Divisor") 'INDEX
        retArray(75).Add("20") 'SIZE
        retArray(75).Add("system.int32") 'DATA TYPE 
        retArray(75).Add("GroupingPoint1_vs_RecentTarget_Divisor") 'SOURCE COLUMN NAME 
        retArray(75).Add("False") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(76).Add("GroupingIYPoint1AboveEstGradeNo") 'INDEX
        retArray(76).Add("20") 'SIZE
        retArray(76).Add("system.int32") 'DATA TYPE 
        retArray(76).Add("Point1 IY Above Recent Est Grade") 'SOURCE COLUMN NAME 
        retArray(76).Add("True") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(77).Add("GroupingIYPoint1BelowEstGradeNo") 'INDEX
        retArray(77).Add("20") 'SIZE
        retArray(77).Add("system.int32") 'DATA TYPE 
        retArray(77).Add("Point1 IY Below Recent Est Grade") 'SOURCE COLUMN NAME 
        retArray(77).Add("True") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(78).Add("GroupingIYPoint1EqualEstGradeNo") 'INDEX
        retArray(78).Add("20") 'SIZE
        retArray(78).Add("system.int32") 'DATA TYPE 
        retArray(78).Add("Point1 IY Equal Recent Est Grade") 'SOURCE COLUMN NAME 
        retArray(78).Add("True") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(79).Add("CountofIYEnrolPoint2") 'INDEX
        retArray(79).Add("15") 'SIZE
        retArray(79).Add("system.int32") 'DATA TYPE 
        retArray(79).Add("Point2 Num IY Enrols") 'SOURCE COLUMN NAME 
        retArray(79).Add("True") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(80).Add("GroupingPoint2Grade") 'INDEX
        retArray(80).Add("20") 'SIZE
        retArray(80).Add("system.string") 'DATA TYPE 
        retArray(80).Add("Point2 IY Grade") 'SOURCE COLUMN NAME 
        retArray(80).Add("True") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(81).Add("GroupingPoint2Points") 'INDEX
        retArray(81).Add("20") 'SIZE
        retArray(81).Add("system.decimal") 'DATA TYPE 
        retArray(81).Add("Point2 IY Points") 'SOURCE COLUMN NAME 
        retArray(81).Add("True") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(82).Add("GroupingPoint2Points_Dividend") 'INDEX
        retArray(82).Add("20") 'SIZE
        retArray(82).Add("system.decimal") 'DATA TYPE 
        retArray(82).Add("GroupingPoint2Points_Dividend") 'SOURCE COLUMN NAME 
        retArray(82).Add("False") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(83).Add("GroupingPoint2Points_Divisor") 'INDEX
        retArray(83).Add("20") 'SIZE
        retArray(83).Add("system.decimal") 'DATA TYPE 
        retArray(83).Add("GroupingPoint2Points_Divisor") 'SOURCE COLUMN NAME 
        retArray(83).Add("False") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(84).Add("GroupingPoint2GradeNo") 'INDEX
        retArray(84).Add("20") 'SIZE
        retArray(84).Add("system.int32") 'DATA TYPE 
        retArray(84).Add("GroupingPoint2GradeNo") 'SOURCE COLUMN NAME 
        retArray(84).Add("False") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(85).Add("GroupingPoint2_vs_RecentTarget") 'INDEX
        retArray(85).Add("20") 'SIZE
        retArray(85).Add("system.decimal") 'DATA TYPE 
        retArray(85).Add("Point2 IY vs Recent") 'SOURCE COLUMN NAME 
        retArray(85).Add("True") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(86).Add("IY2VA_STDEVP") 'INDEX
        retArray(86).Add("20") 'SIZE
        retArray(86).Add("system.decimal") 'DATA TYPE 
        retArray(86).Add("Point2 IY vs Recent SD") 'SOURCE COLUMN NAME 
        retArray(86).Add("True") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(87).Add("GroupingPoint2_vs_RecentTarget_Dividend") 'INDEX
        retArray(87).Add("20") 'SIZE
        retArray(87).Add("system.decimal") 'DATA TYPE 
        retArray(87).Add("GroupingPoint2_vs_RecentTarget_Dividend") 'SOURCE COLUMN NAME 
        retArray(87).Add("False") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(88).Add("GroupingPoint2_vs_RecentTarget_Divisor") 'INDEX
        retArray(88).Add("20") 'SIZE
        retArray(88).Add("system.int32") 'DATA TYPE 
        retArray(88).Add("GroupingPoint2_vs_RecentTarget_Divisor") 'SOURCE COLUMN NAME 
        retArray(88).Add("False") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(89).Add("GroupingIYPoint2AboveEstGradeNo") 'INDEX
        retArray(89).Add("20") 'SIZE
        retArray(89).Add("system.int32") 'DATA TYPE 
        retArray(89).Add("Point2 IY Above Recent Est Grade") 'SOURCE COLUMN NAME 
        retArray(89).Add("True") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(90).Add("GroupingIYPoint2BelowEstGradeNo") 'INDEX
        retArray(90).Add("20") 'SIZE
        retArray(90).Add("system.int32") 'DATA TYPE 
        retArray(90).Add("Point2 IY Below Recent Est Grade") 'SOURCE COLUMN NAME 
        retArray(90).Add("True") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(91).Add("GroupingIYPoint2EqualEstGradeNo") 'INDEX
        retArray(91).Add("20") 'SIZE
        retArray(91).Add("system.int32") 'DATA TYPE 
        retArray(91).Add("Point2 IY Equal Recent Est Grade") 'SOURCE COLUMN NAME 
        retArray(91).Add("True") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(92).Add("CountofIYEnrolPoint3") 'INDEX
        retArray(92).Add("15") 'SIZE
        retArray(92).Add("system.int32") 'DATA TYPE 
        retArray(92).Add("Point3 Num IY Enrols") 'SOURCE COLUMN NAME 
        retArray(92).Add("True") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(93).Add("GroupingPoint3Grade") 'INDEX
        retArray(93).Add("20") 'SIZE
        retArray(93).Add("system.string") 'DATA TYPE 
        retArray(93).Add("Point3 IY Grade") 'SOURCE COLUMN NAME 
        retArray(93).Add("True") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(94).Add("GroupingPoint3Points") 'INDEX
        retArray(94).Add("20") 'SIZE
        retArray(94).Add("system.decimal") 'DATA TYPE 
        retArray(94).Add("Point3 IY Points") 'SOURCE COLUMN NAME 
        retArray(94).Add("True") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(95).Add("GroupingPoint3Points_Dividend") 'INDEX
        retArray(95).Add("20") 'SIZE
        retArray(95).Add("system.decimal") 'DATA TYPE 
        retArray(95).Add("GroupingPoint3Points_Dividend") 'SOURCE COLUMN NAME 
        retArray(95).Add("False") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(96).Add("GroupingPoint3Points_Divisor") 'INDEX
        retArray(96).Add("20") 'SIZE
        retArray(96).Add("system.decimal") 'DATA TYPE 
        retArray(96).Add("GroupingPoint3Points_Divisor") 'SOURCE COLUMN NAME 
        retArray(96).Add("False") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(97).Add("GroupingPoint3GradeNo") 'INDEX
        retArray(97).Add("20") 'SIZE
        retArray(97).Add("system.int32") 'DATA TYPE 
        retArray(97).Add("GroupingPoint3GradeNo") 'SOURCE COLUMN NAME 
        retArray(97).Add("False") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(98).Add("GroupingPoint3_vs_RecentTarget") 'INDEX
        retArray(98).Add("20") 'SIZE
        retArray(98).Add("system.decimal") 'DATA TYPE 
        retArray(98).Add("Point3 IY vs Recent") 'SOURCE COLUMN NAME 
        retArray(98).Add("True") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(99).Add("IY3VA_STDEVP") 'INDEX
        retArray(99).Add("20") 'SIZE
        retArray(99).Add("system.decimal") 'DATA TYPE 
        retArray(99).Add("Point3 IY vs Recent SD") 'SOURCE COLUMN NAME 
        retArray(99).Add("True") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(100).Add("GroupingPoint3_vs_RecentTarget_Dividend") 'INDEX
        retArray(100).Add("20") 'SIZE
        retArray(100).Add("system.decimal") 'DATA TYPE 
        retArray(100).Add("GroupingPoint3_vs_RecentTarget_Dividend") 'SOURCE COLUMN NAME 
        retArray(100).Add("False") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(101).Add("GroupingPoint3_vs_RecentTarget_Divisor") 'INDEX
        retArray(101).Add("20") 'SIZE
        retArray(101).Add("system.int32") 'DATA TYPE 
        retArray(101).Add("GroupingPoint3_vs_RecentTarget_Divisor") 'SOURCE COLUMN NAME 
        retArray(101).Add("False") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(102).Add("GroupingIYPoint3AboveEstGradeNo") 'INDEX
        retArray(102).Add("20") 'SIZE
        retArray(102).Add("system.int32") 'DATA TYPE 
        retArray(102).Add("Point3 IY Above Recent Est Grade") 'SOURCE COLUMN NAME 
        retArray(102).Add("True") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(103).Add("GroupingIYPoint3BelowEstGradeNo") 'INDEX
        retArray(103).Add("20") 'SIZE
        retArray(103).Add("system.int32") 'DATA TYPE 
        retArray(103).Add("Point3 IY Below Recent Est Grade") 'SOURCE COLUMN NAME 
        retArray(103).Add("True") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(104).Add("GroupingIYPoint3EqualEstGradeNo") 'INDEX
        retArray(104).Add("20") 'SIZE
        retArray(104).Add("system.int32") 'DATA TYPE 
        retArray(104).Add("Point3 IY Equal Recent Est Grade") 'SOURCE COLUMN NAME 
        retArray(104).Add("True") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(105).Add("CountofIYEnrolPoint4") 'INDEX
        retArray(105).Add("15") 'SIZE
        retArray(105).Add("system.int32") 'DATA TYPE 
        retArray(105).Add("Point4 Num IY Enrols") 'SOURCE COLUMN NAME 
        retArray(105).Add("True") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(106).Add("GroupingPoint4Grade") 'INDEX
        retArray(106).Add("20") 'SIZE
        retArray(106).Add("system.string") 'DATA TYPE 
        retArray(106).Add("Point4 IY Grade") 'SOURCE COLUMN NAME 
        retArray(106).Add("True") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(107).Add("GroupingPoint4Points") 'INDEX
        retArray(107).Add("20") 'SIZE
        retArray(107).Add("system.decimal") 'DATA TYPE 
        retArray(107).Add("Point4 IY Points") 'SOURCE COLUMN NAME 
        retArray(107).Add("True") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(108).Add("GroupingPoint4Points_Dividend") 'INDEX
        retArray(108).Add("20") 'SIZE
        retArray(108).Add("system.decimal") 'DATA TYPE 
        retArray(108).Add("GroupingPoint4Points_Dividend") 'SOURCE COLUMN NAME 
        retArray(108).Add("False") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(109).Add("GroupingPoint4Points_Divisor") 'INDEX
        retArray(109).Add("20") 'SIZE
        retArray(109).Add("system.decimal") 'DATA TYPE 
        retArray(109).Add("GroupingPoint4Points_Divisor") 'SOURCE COLUMN NAME 
        retArray(109).Add("False") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(110).Add("GroupingPoint4GradeNo") 'INDEX
        retArray(110).Add("20") 'SIZE
        retArray(110).Add("system.int32") 'DATA TYPE 
        retArray(110).Add("GroupingPoint4GradeNo") 'SOURCE COLUMN NAME 
        retArray(110).Add("False") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(111).Add("GroupingPoint4_vs_RecentTarget") 'INDEX
        retArray(111).Add("20") 'SIZE
        retArray(111).Add("system.decimal") 'DATA TYPE 
        retArray(111).Add("Point4 IY vs Recent") 'SOURCE COLUMN NAME 
        retArray(111).Add("True") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(112).Add("IY4VA_STDEVP") 'INDEX
        retArray(112).Add("20") 'SIZE
        retArray(112).Add("system.decimal") 'DATA TYPE 
        retArray(112).Add("Point4 IY vs Recent SD") 'SOURCE COLUMN NAME 
        retArray(112).Add("True") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(113).Add("GroupingPoint4_vs_RecentTarget_Dividend") 'INDEX
        retArray(113).Add("20") 'SIZE
        retArray(113).Add("system.decimal") 'DATA TYPE 
        retArray(113).Add("GroupingPoint4_vs_RecentTarget_Dividend") 'SOURCE COLUMN NAME 
        retArray(113).Add("False") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(114).Add("GroupingPoint4_vs_RecentTarget_Divisor") 'INDEX
        retArray(114).Add("20") 'SIZE
        retArray(114).Add("system.int32") 'DATA TYPE 
        retArray(114).Add("GroupingPoint4_vs_RecentTarget_Divisor") 'SOURCE COLUMN NAME 
        retArray(114).Add("False") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(115).Add("GroupingIYPoint4AboveEstGradeNo") 'INDEX
        retArray(115).Add("20") 'SIZE
        retArray(115).Add("system.int32") 'DATA TYPE 
        retArray(115).Add("Point4 IY Above Recent Est Grade") 'SOURCE COLUMN NAME 
        retArray(115).Add("True") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(116).Add("GroupingIYPoint4BelowEstGradeNo") 'INDEX
        retArray(116).Add("20") 'SIZE
        retArray(116).Add("system.int32") 'DATA TYPE 
        retArray(116).Add("Point4 IY Below Recent Est Grade") 'SOURCE COLUMN NAME 
        retArray(116).Add("True") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(117).Add("GroupingIYPoint4EqualEstGradeNo") 'INDEX
        retArray(117).Add("20") 'SIZE
        retArray(117).Add("system.int32") 'DATA TYPE 
        retArray(117).Add("Point4 IY Equal Recent Est Grade") 'SOURCE COLUMN NAME 
        retArray(117).Add("True") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(118).Add("CountofIYEnrolPoint5") 'INDEX
        retArray(118).Add("15") 'SIZE
        retArray(118).Add("system.int32") 'DATA TYPE 
        retArray(118).Add("Point5 Num IY Enrols") 'SOURCE COLUMN NAME 
        retArray(118).Add("True") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(119).Add("GroupingPoint5Grade") 'INDEX
        retArray(119).Add("20") 'SIZE
        retArray(119).Add("system.string") 'DATA TYPE 
        retArray(119).Add("Point5 IY Grade") 'SOURCE COLUMN NAME 
        retArray(119).Add("True") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(120).Add("GroupingPoint5Points") 'INDEX
        retArray(120).Add("20") 'SIZE
        retArray(120).Add("system.decimal") 'DATA TYPE 
        retArray(120).Add("Point5 IY Points") 'SOURCE COLUMN NAME 
        retArray(120).Add("True") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(121).Add("GroupingPoint5Points_Dividend") 'INDEX
        retArray(121).Add("20") 'SIZE
        retArray(121).Add("system.decimal") 'DATA TYPE 
        retArray(121).Add("GroupingPoint5Points_Dividend") 'SOURCE COLUMN NAME 
        retArray(121).Add("False") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(122).Add("GroupingPoint5Points_Divisor") 'INDEX
        retArray(122).Add("20") 'SIZE
        retArray(122).Add("system.decimal") 'DATA TYPE 
        retArray(122).Add("GroupingPoint5Points_Divisor") 'SOURCE COLUMN NAME 
        retArray(122).Add("False") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(123).Add("GroupingPoint5GradeNo") 'INDEX
        retArray(123).Add("20") 'SIZE
        retArray(123).Add("system.int32") 'DATA TYPE 
        retArray(123).Add("GroupingPoint5GradeNo") 'SOURCE COLUMN NAME 
        retArray(123).Add("False") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(124).Add("GroupingPoint5_vs_RecentTarget") 'INDEX
        retArray(124).Add("20") 'SIZE
        retArray(124).Add("system.decimal") 'DATA TYPE 
        retArray(124).Add("Point5 IY vs Recent") 'SOURCE COLUMN NAME 
        retArray(124).Add("True") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(125).Add("IY5VA_STDEVP") 'INDEX
        retArray(125).Add("20") 'SIZE
        retArray(125).Add("system.decimal") 'DATA TYPE 
        retArray(125).Add("Point5 IY vs Recent SD") 'SOURCE COLUMN NAME 
        retArray(125).Add("True") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(126).Add("GroupingPoint5_vs_RecentTarget_Dividend") 'INDEX
        retArray(126).Add("20") 'SIZE
        retArray(126).Add("system.decimal") 'DATA TYPE 
        retArray(126).Add("GroupingPoint5_vs_RecentTarget_Dividend") 'SOURCE COLUMN NAME 
        retArray(126).Add("False") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(127).Add("GroupingPoint5_vs_RecentTarget_Divisor") 'INDEX
        retArray(127).Add("20") 'SIZE
        retArray(127).Add("system.int32") 'DATA TYPE 
        retArray(127).Add("GroupingPoint5_vs_RecentTarget_Divisor") 'SOURCE COLUMN NAME 
        retArray(127).Add("False") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(128).Add("GroupingIYPoint5AboveEstGradeNo") 'INDEX
        retArray(128).Add("20") 'SIZE
        retArray(128).Add("system.int32") 'DATA TYPE 
        retArray(128).Add("Point5 IY Above Recent Est Grade") 'SOURCE COLUMN NAME 
        retArray(128).Add("True") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(129).Add("GroupingIYPoint5BelowEstGradeNo") 'INDEX
        retArray(129).Add("20") 'SIZE
        retArray(129).Add("system.int32") 'DATA TYPE 
        retArray(129).Add("Point5 IY Below Recent Est Grade") 'SOURCE COLUMN NAME 
        retArray(129).Add("True") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(130).Add("GroupingIYPoint5EqualEstGradeNo") 'INDEX
        retArray(130).Add("20") 'SIZE
        retArray(130).Add("system.int32") 'DATA TYPE 
        retArray(130).Add("Point5 IY Equal Recent Est Grade") 'SOURCE COLUMN NAME 
        retArray(130).Add("True") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(131).Add("CountofIYEnrolPoint6") 'INDEX
        retArray(131).Add("15") 'SIZE
        retArray(131).Add("system.int32") 'DATA TYPE 
        retArray(131).Add("Point6 Num IY Enrols") 'SOURCE COLUMN NAME 
        retArray(131).Add("True") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(132).Add("GroupingPoint6Grade") 'INDEX
        retArray(132).Add("20") 'SIZE
        retArray(132).Add("system.string") 'DATA TYPE 
        retArray(132).Add("Point6 IY Grade") 'SOURCE COLUMN NAME 
        retArray(132).Add("True") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(133).Add("GroupingPoint6Points") 'INDEX
        retArray(133).Add("20") 'SIZE
        retArray(133).Add("system.decimal") 'DATA TYPE 
        retArray(133).Add("Point6 IY Points") 'SOURCE COLUMN NAME 
        retArray(133).Add("True") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(134).Add("GroupingPoint6Points_Dividend") 'INDEX
        retArray(134).Add("20") 'SIZE
        retArray(134).Add("system.decimal") 'DATA TYPE 
        retArray(134).Add("GroupingPoint6Points_Dividend") 'SOURCE COLUMN NAME 
        retArray(134).Add("False") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(135).Add("GroupingPoint6Points_Divisor") 'INDEX
        retArray(135).Add("20") 'SIZE
        retArray(135).Add("system.decimal") 'DATA TYPE 
        retArray(135).Add("GroupingPoint6Points_Divisor") 'SOURCE COLUMN NAME 
        retArray(135).Add("False") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(136).Add("GroupingPoint6GradeNo") 'INDEX
        retArray(136).Add("20") 'SIZE
        retArray(136).Add("system.int32") 'DATA TYPE 
        retArray(136).Add("GroupingPoint6GradeNo") 'SOURCE COLUMN NAME 
        retArray(136).Add("False") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(137).Add("GroupingPoint6_vs_RecentTarget") 'INDEX
        retArray(137).Add("20") 'SIZE
        retArray(137).Add("system.decimal") 'DATA TYPE 
        retArray(137).Add("Point6 IY vs Recent") 'SOURCE COLUMN NAME 
        retArray(137).Add("True") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(138).Add("IY6VA_STDEVP") 'INDEX
        retArray(138).Add("20") 'SIZE
        retArray(138).Add("system.decimal") 'DATA TYPE 
        retArray(138).Add("Point6 IY vs Recent SD") 'SOURCE COLUMN NAME 
        retArray(138).Add("True") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(139).Add("GroupingPoint6_vs_RecentTarget_Dividend") 'INDEX
        retArray(139).Add("20") 'SIZE
        retArray(139).Add("system.decimal") 'DATA TYPE 
        retArray(139).Add("GroupingPoint6_vs_RecentTarget_Dividend") 'SOURCE COLUMN NAME 
        retArray(139).Add("False") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(140).Add("GroupingPoint6_vs_RecentTarget_Divisor") 'INDEX
        retArray(140).Add("20") 'SIZE
        retArray(140).Add("system.int32") 'DATA TYPE 
        retArray(140).Add("GroupingPoint6_vs_RecentTarget_Divisor") 'SOURCE COLUMN NAME 
        retArray(140).Add("False") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(141).Add("GroupingIYPoint6AboveEstGradeNo") 'INDEX
        retArray(141).Add("20") 'SIZE
        retArray(141).Add("system.int32") 'DATA TYPE 
        retArray(141).Add("Point6 IY Above Recent Est Grade") 'SOURCE COLUMN NAME 
        retArray(141).Add("True") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(142).Add("GroupingIYPoint6BelowEstGradeNo") 'INDEX
        retArray(142).Add("20") 'SIZE
        retArray(142).Add("system.int32") 'DATA TYPE 
        retArray(142).Add("Point6 IY Below Recent Est Grade") 'SOURCE COLUMN NAME 
        retArray(142).Add("True") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(143).Add("GroupingIYPoint6EqualEstGradeNo") 'INDEX
        retArray(143).Add("20") 'SIZE
        retArray(143).Add("system.int32") 'DATA TYPE 
        retArray(143).Add("Point6 IY Equal Recent Est Grade") 'SOURCE COLUMN NAME 
        retArray(143).Add("True") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(144).Add("CountofIYEnrolPoint7") 'INDEX
        retArray(144).Add("15") 'SIZE
        retArray(144).Add("system.int32") 'DATA TYPE 
        retArray(144).Add("Point7 Num IY Enrols") 'SOURCE COLUMN NAME 
        retArray(144).Add("True") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(145).Add("GroupingPoint7Grade") 'INDEX
        retArray(145).Add("20") 'SIZE
        retArray(145).Add("system.string") 'DATA TYPE 
        retArray(145).Add("Point7 IY Grade") 'SOURCE COLUMN NAME 
        retArray(145).Add("True") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(146).Add("GroupingPoint7Points") 'INDEX
        retArray(146).Add("20") 'SIZE
        retArray(146).Add("system.decimal") 'DATA TYPE 
        retArray(146).Add("Point7 IY Points") 'SOURCE COLUMN NAME 
        retArray(146).Add("True") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(147).Add("GroupingPoint7Points_Dividend") 'INDEX
        retArray(147).Add("20") 'SIZE
        retArray(147).Add("system.decimal") 'DATA TYPE 
        retArray(147).Add("GroupingPoint7Points_Dividend") 'SOURCE COLUMN NAME 
        retArray(147).Add("False") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(148).Add("GroupingPoint7Points_Divisor") 'INDEX
        retArray(148).Add("20") 'SIZE
        retArray(148).Add("system.decimal") 'DATA TYPE 
        retArray(148).Add("GroupingPoint7Points_Divisor") 'SOURCE COLUMN NAME 
        retArray(148).Add("False") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(149).Add("GroupingPoint7GradeNo") 'INDEX
        retArray(149).Add("20") 'SIZE
        retArray(149).Add("system.int32") 'DATA TYPE 
        retArray(149).Add("GroupingPoint7GradeNo") 'SOURCE COLUMN NAME 
        retArray(149).Add("False") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(150).Add("GroupingPoint7_vs_RecentTarget") 'INDEX
        retArray(150).Add("20") 'SIZE
        retArray(150).Add("system.decimal") 'DATA TYPE 
        retArray(150).Add("Point7 IY vs Recent") 'SOURCE COLUMN NAME 
        retArray(150).Add("True") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(151).Add("IY7VA_STDEVP") 'INDEX
        retArray(151).Add("20") 'SIZE
        retArray(151).Add("system.decimal") 'DATA TYPE 
        retArray(151).Add("Point7 IY vs Recent SD") 'SOURCE COLUMN NAME 
        retArray(151).Add("True") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(152).Add("GroupingPoint7_vs_RecentTarget_Dividend") 'INDEX
        retArray(152).Add("20") 'SIZE
        retArray(152).Add("system.decimal") 'DATA TYPE 
        retArray(152).Add("GroupingPoint7_vs_RecentTarget_Dividend") 'SOURCE COLUMN NAME 
        retArray(152).Add("False") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(153).Add("GroupingPoint7_vs_RecentTarget_Divisor") 'INDEX
        retArray(153).Add("20") 'SIZE
        retArray(153).Add("system.int32") 'DATA TYPE 
        retArray(153).Add("GroupingPoint7_vs_RecentTarget_Divisor") 'SOURCE COLUMN NAME 
        retArray(153).Add("False") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(154).Add("GroupingIYPoint7AboveEstGradeNo") 'INDEX
        retArray(154).Add("20") 'SIZE
        retArray(154).Add("system.int32") 'DATA TYPE 
        retArray(154).Add("Point7 IY Above Recent Est Grade") 'SOURCE COLUMN NAME 
        retArray(154).Add("True") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(155).Add("GroupingIYPoint7BelowEstGradeNo") 'INDEX
        retArray(155).Add("20") 'SIZE
        retArray(155).Add("system.int32") 'DATA TYPE 
        retArray(155).Add("Point7 IY Below Recent Est Grade") 'SOURCE COLUMN NAME 
        retArray(155).Add("True") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(156).Add("GroupingIYPoint7EqualEstGradeNo") 'INDEX
        retArray(156).Add("20") 'SIZE
        retArray(156).Add("system.int32") 'DATA TYPE 
        retArray(156).Add("Point7 IY Equal Recent Est Grade") 'SOURCE COLUMN NAME 
        retArray(156).Add("True") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(157).Add("CountofIYEnrolPoint8") 'INDEX
        retArray(157).Add("15") 'SIZE
        retArray(157).Add("system.int32") 'DATA TYPE 
        retArray(157).Add("Point8 Num IY Enrols") 'SOURCE COLUMN NAME 
        retArray(157).Add("True") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(158).Add("GroupingPoint8Grade") 'INDEX
        retArray(158).Add("20") 'SIZE
        retArray(158).Add("system.string") 'DATA TYPE 
        retArray(158).Add("Point8 IY Grade") 'SOURCE COLUMN NAME 
        retArray(158).Add("True") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(159).Add("GroupingPoint8Points") 'INDEX
        retArray(159).Add("20") 'SIZE
        retArray(159).Add("system.decimal") 'DATA TYPE 
        retArray(159).Add("Point8 IY Points") 'SOURCE COLUMN NAME 
        retArray(159).Add("True") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(160).Add("GroupingPoint8Points_Dividend") 'INDEX
        retArray(160).Add("20") 'SIZE
        retArray(160).Add("system.decimal") 'DATA TYPE 
        retArray(160).Add("GroupingPoint8Points_Dividend") 'SOURCE COLUMN NAME 
        retArray(160).Add("False") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(161).Add("GroupingPoint8Points_Divisor") 'INDEX
        retArray(161).Add("20") 'SIZE
        retArray(161).Add("system.decimal") 'DATA TYPE 
        retArray(161).Add("GroupingPoint8Points_Divisor") 'SOURCE COLUMN NAME 
        retArray(161).Add("False") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(162).Add("GroupingPoint8GradeNo") 'INDEX
        retArray(162).Add("20") 'SIZE
        retArray(162).Add("system.int32") 'DATA TYPE 
        retArray(162).Add("GroupingPoint8GradeNo") 'SOURCE COLUMN NAME 
        retArray(162).Add("False") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(163).Add("GroupingPoint8_vs_RecentTarget") 'INDEX
        retArray(163).Add("20") 'SIZE
        retArray(163).Add("system.decimal") 'DATA TYPE 
        retArray(163).Add("Point8 IY vs Recent") 'SOURCE COLUMN NAME 
        retArray(163).Add("True") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(164).Add("IY8VA_STDEVP") 'INDEX
        retArray(164).Add("20") 'SIZE
        retArray(164).Add("system.decimal") 'DATA TYPE 
        retArray(164).Add("Point8 IY vs Recent SD") 'SOURCE COLUMN NAME 
        retArray(164).Add("True") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(165).Add("GroupingPoint8_vs_RecentTarget_Dividend") 'INDEX
        retArray(165).Add("20") 'SIZE
        retArray(165).Add("system.decimal") 'DATA TYPE 
        retArray(165).Add("GroupingPoint8_vs_RecentTarget_Dividend") 'SOURCE COLUMN NAME 
        retArray(165).Add("False") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(166).Add("GroupingPoint8_vs_RecentTarget_Divisor") 'INDEX
        retArray(166).Add("20") 'SIZE
        retArray(166).Add("system.int32") 'DATA TYPE 
        retArray(166).Add("GroupingPoint8_vs_RecentTarget_Divisor") 'SOURCE COLUMN NAME 
        retArray(166).Add("False") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(167).Add("GroupingIYPoint8AboveEstGradeNo") 'INDEX
        retArray(167).Add("20") 'SIZE
        retArray(167).Add("system.int32") 'DATA TYPE 
        retArray(167).Add("Point8 IY Above Recent Est Grade") 'SOURCE COLUMN NAME 
        retArray(167).Add("True") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(168).Add("GroupingIYPoint8BelowEstGradeNo") 'INDEX
        retArray(168).Add("20") 'SIZE
        retArray(168).Add("system.int32") 'DATA TYPE 
        retArray(168).Add("Point8 IY Below Recent Est Grade") 'SOURCE COLUMN NAME 
        retArray(168).Add("True") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(169).Add("GroupingIYPoint8EqualEstGradeNo") 'INDEX
        retArray(169).Add("20") 'SIZE
        retArray(169).Add("system.int32") 'DATA TYPE 
        retArray(169).Add("Point8 IY Equal Recent Est Grade") 'SOURCE COLUMN NAME 
        retArray(169).Add("True") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(170).Add("CountofIYEnrolPoint9") 'INDEX
        retArray(170).Add("15") 'SIZE
        retArray(170).Add("system.int32") 'DATA TYPE 
        retArray(170).Add("Point9 Num IY Enrols") 'SOURCE COLUMN NAME 
        retArray(170).Add("True") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(171).Add("GroupingPoint9Grade") 'INDEX
        retArray(171).Add("20") 'SIZE
        retArray(171).Add("system.string") 'DATA TYPE 
        retArray(171).Add("Point9 IY Grade") 'SOURCE COLUMN NAME 
        retArray(171).Add("True") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(172).Add("GroupingPoint9Points") 'INDEX
        retArray(172).Add("20") 'SIZE
        retArray(172).Add("system.decimal") 'DATA TYPE 
        retArray(172).Add("Point9 IY Points") 'SOURCE COLUMN NAME 
        retArray(172).Add("True") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(173).Add("GroupingPoint9Points_Dividend") 'INDEX
        retArray(173).Add("20") 'SIZE
        retArray(173).Add("system.decimal") 'DATA TYPE 
        retArray(173).Add("GroupingPoint9Points_Dividend") 'SOURCE COLUMN NAME 
        retArray(173).Add("False") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(174).Add("GroupingPoint9Points_Divisor") 'INDEX
        retArray(174).Add("20") 'SIZE
        retArray(174).Add("system.decimal") 'DATA TYPE 
        retArray(174).Add("GroupingPoint9Points_Divisor") 'SOURCE COLUMN NAME 
        retArray(174).Add("False") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(175).Add("GroupingPoint9GradeNo") 'INDEX
        retArray(175).Add("20") 'SIZE
        retArray(175).Add("system.int32") 'DATA TYPE 
        retArray(175).Add("GroupingPoint9GradeNo") 'SOURCE COLUMN NAME 
        retArray(175).Add("False") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(176).Add("GroupingPoint9_vs_RecentTarget") 'INDEX
        retArray(176).Add("20") 'SIZE
        retArray(176).Add("system.decimal") 'DATA TYPE 
        retArray(176).Add("Point9 IY vs Recent") 'SOURCE COLUMN NAME 
        retArray(176).Add("True") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(177).Add("IY9VA_STDEVP") 'INDEX
        retArray(177).Add("20") 'SIZE
        retArray(177).Add("system.decimal") 'DATA TYPE 
        retArray(177).Add("Point9 IY vs Recent SD") 'SOURCE COLUMN NAME 
        retArray(177).Add("True") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(178).Add("GroupingPoint9_vs_RecentTarget_Dividend") 'INDEX
        retArray(178).Add("20") 'SIZE
        retArray(178).Add("system.decimal") 'DATA TYPE 
        retArray(178).Add("GroupingPoint9_vs_RecentTarget_Dividend") 'SOURCE COLUMN NAME 
        retArray(178).Add("False") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(179).Add("GroupingPoint9_vs_RecentTarget_Divisor") 'INDEX
        retArray(179).Add("20") 'SIZE
        retArray(179).Add("system.int32") 'DATA TYPE 
        retArray(179).Add("GroupingPoint9_vs_RecentTarget_Divisor") 'SOURCE COLUMN NAME 
        retArray(179).Add("False") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(180).Add("GroupingIYPoint9AboveEstGradeNo") 'INDEX
        retArray(180).Add("20") 'SIZE
        retArray(180).Add("system.int32") 'DATA TYPE 
        retArray(180).Add("Point9 IY Above Recent Est Grade") 'SOURCE COLUMN NAME 
        retArray(180).Add("True") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(181).Add("GroupingIYPoint9BelowEstGradeNo") 'INDEX
        retArray(181).Add("20") 'SIZE
        retArray(181).Add("system.int32") 'DATA TYPE 
        retArray(181).Add("Point9 IY Below Recent Est Grade") 'SOURCE COLUMN NAME 
        retArray(181).Add("True") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(182).Add("GroupingIYPoint9EqualEstGradeNo") 'INDEX
        retArray(182).Add("20") 'SIZE
        retArray(182).Add("system.int32") 'DATA TYPE 
        retArray(182).Add("Point9 IY Equal Recent Est Grade") 'SOURCE COLUMN NAME 
        retArray(182).Add("True") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(183).Add("CountofIYEnrolPoint10") 'INDEX
        retArray(183).Add("15") 'SIZE
        retArray(183).Add("system.int32") 'DATA TYPE 
        retArray(183).Add("Point10 Num IY Enrols") 'SOURCE COLUMN NAME 
        retArray(183).Add("True") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(184).Add("GroupingPoint10Grade") 'INDEX
        retArray(184).Add("20") 'SIZE
        retArray(184).Add("system.string") 'DATA TYPE 
        retArray(184).Add("Point10 IY Grade") 'SOURCE COLUMN NAME 
        retArray(184).Add("True") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(185).Add("GroupingPoint10Points") 'INDEX
        retArray(185).Add("20") 'SIZE
        retArray(185).Add("system.decimal") 'DATA TYPE 
        retArray(185).Add("Point10 IY Points") 'SOURCE COLUMN NAME 
        retArray(185).Add("True") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(186).Add("GroupingPoint10Points_Dividend") 'INDEX
        retArray(186).Add("20") 'SIZE
        retArray(186).Add("system.decimal") 'DATA TYPE 
        retArray(186).Add("GroupingPoint10Points_Dividend") 'SOURCE COLUMN NAME 
        retArray(186).Add("False") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(187).Add("GroupingPoint10Points_Divisor") 'INDEX
        retArray(187).Add("20") 'SIZE
        retArray(187).Add("system.decimal") 'DATA TYPE 
        retArray(187).Add("GroupingPoint10Points_Divisor") 'SOURCE COLUMN NAME 
        retArray(187).Add("False") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(188).Add("GroupingPoint10GradeNo") 'INDEX
        retArray(188).Add("20") 'SIZE
        retArray(188).Add("system.int32") 'DATA TYPE 
        retArray(188).Add("GroupingPoint10GradeNo") 'SOURCE COLUMN NAME 
        retArray(188).Add("False") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(189).Add("GroupingPoint10_vs_RecentTarget") 'INDEX
        retArray(189).Add("20") 'SIZE
        retArray(189).Add("system.decimal") 'DATA TYPE 
        retArray(189).Add("Point10 IY vs Recent") 'SOURCE COLUMN NAME 
        retArray(189).Add("True") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(190).Add("IY10VA_STDEVP") 'INDEX
        retArray(190).Add("20") 'SIZE
        retArray(190).Add("system.decimal") 'DATA TYPE 
        retArray(190).Add("Point10 IY vs Recent SD") 'SOURCE COLUMN NAME 
        retArray(190).Add("True") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(191).Add("GroupingPoint10_vs_RecentTarget_Dividend") 'INDEX
        retArray(191).Add("20") 'SIZE
        retArray(191).Add("system.decimal") 'DATA TYPE 
        retArray(191).Add("GroupingPoint10_vs_RecentTarget_Dividend") 'SOURCE COLUMN NAME 
        retArray(191).Add("False") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(192).Add("GroupingPoint10_vs_RecentTarget_Divisor") 'INDEX
        retArray(192).Add("20") 'SIZE
        retArray(192).Add("system.int32") 'DATA TYPE 
        retArray(192).Add("GroupingPoint10_vs_RecentTarget_Divisor") 'SOURCE COLUMN NAME 
        retArray(192).Add("False") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(193).Add("GroupingIYPoint10AboveEstGradeNo") 'INDEX
        retArray(193).Add("20") 'SIZE
        retArray(193).Add("system.int32") 'DATA TYPE 
        retArray(193).Add("Point10 IY Above Recent Est Grade") 'SOURCE COLUMN NAME 
        retArray(193).Add("True") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(194).Add("GroupingIYPoint10BelowEstGradeNo") 'INDEX
        retArray(194).Add("20") 'SIZE
        retArray(194).Add("system.int32") 'DATA TYPE 
        retArray(194).Add("Point10 IY Below Recent Est Grade") 'SOURCE COLUMN NAME 
        retArray(194).Add("True") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(195).Add("GroupingIYPoint10EqualEstGradeNo") 'INDEX
        retArray(195).Add("20") 'SIZE
        retArray(195).Add("system.int32") 'DATA TYPE 
        retArray(195).Add("Point10 IY Equal Recent Est Grade") 'SOURCE COLUMN NAME 
        retArray(195).Add("True") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(196).Add("CountofIYEnrolPoint11") 'INDEX
        retArray(196).Add("15") 'SIZE
        retArray(196).Add("system.int32") 'DATA TYPE 
        retArray(196).Add("Point11 Num IY Enrols") 'SOURCE COLUMN NAME 
        retArray(196).Add("True") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(197).Add("GroupingPoint11Grade") 'INDEX
        retArray(197).Add("20") 'SIZE
        retArray(197).Add("system.string") 'DATA TYPE 
        retArray(197).Add("Point11 IY Grade") 'SOURCE COLUMN NAME 
        retArray(197).Add("True") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(198).Add("GroupingPoint11Points") 'INDEX
        retArray(198).Add("20") 'SIZE
        retArray(198).Add("system.decimal") 'DATA TYPE 
        retArray(198).Add("Point11 IY Points") 'SOURCE COLUMN NAME 
        retArray(198).Add("True") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(199).Add("GroupingPoint11Points_Dividend") 'INDEX
        retArray(199).Add("20") 'SIZE
        retArray(199).Add("system.decimal") 'DATA TYPE 
        retArray(199).Add("GroupingPoint11Points_Dividend") 'SOURCE COLUMN NAME 
        retArray(199).Add("False") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(200).Add("GroupingPoint11Points_Divisor") 'INDEX
        retArray(200).Add("20") 'SIZE
        retArray(200).Add("system.decimal") 'DATA TYPE 
        retArray(200).Add("GroupingPoint11Points_Divisor") 'SOURCE COLUMN NAME 
        retArray(200).Add("False") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(201).Add("GroupingPoint11GradeNo") 'INDEX
        retArray(201).Add("20") 'SIZE
        retArray(201).Add("system.int32") 'DATA TYPE 
        retArray(201).Add("GroupingPoint11GradeNo") 'SOURCE COLUMN NAME 
        retArray(201).Add("False") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(202).Add("GroupingPoint11_vs_RecentTarget") 'INDEX
        retArray(202).Add("20") 'SIZE
        retArray(202).Add("system.decimal") 'DATA TYPE 
        retArray(202).Add("Point11 IY vs Recent") 'SOURCE COLUMN NAME 
        retArray(202).Add("True") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(203).Add("IY11VA_STDEVP") 'INDEX
        retArray(203).Add("20") 'SIZE
        retArray(203).Add("system.decimal") 'DATA TYPE 
        retArray(203).Add("Point11 IY vs Recent SD") 'SOURCE COLUMN NAME 
        retArray(203).Add("True") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(204).Add("GroupingPoint11_vs_RecentTarget_Dividend") 'INDEX
        retArray(204).Add("20") 'SIZE
        retArray(204).Add("system.decimal") 'DATA TYPE 
        retArray(204).Add("GroupingPoint11_vs_RecentTarget_Dividend") 'SOURCE COLUMN NAME 
        retArray(204).Add("False") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(205).Add("GroupingPoint11_vs_RecentTarget_Divisor") 'INDEX
        retArray(205).Add("20") 'SIZE
        retArray(205).Add("system.int32") 'DATA TYPE 
        retArray(205).Add("GroupingPoint11_vs_RecentTarget_Divisor") 'SOURCE COLUMN NAME 
        retArray(205).Add("False") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(206).Add("GroupingIYPoint11AboveEstGradeNo") 'INDEX
        retArray(206).Add("20") 'SIZE
        retArray(206).Add("system.int32") 'DATA TYPE 
        retArray(206).Add("Point11 IY Above Recent Est Grade") 'SOURCE COLUMN NAME 
        retArray(206).Add("True") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(207).Add("GroupingIYPoint11BelowEstGradeNo") 'INDEX
        retArray(207).Add("20") 'SIZE
        retArray(207).Add("system.int32") 'DATA TYPE 
        retArray(207).Add("Point11 IY Below Recent Est Grade") 'SOURCE COLUMN NAME 
        retArray(207).Add("True") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(208).Add("GroupingIYPoint11EqualEstGradeNo") 'INDEX
        retArray(208).Add("20") 'SIZE
        retArray(208).Add("system.int32") 'DATA TYPE 
        retArray(208).Add("Point11 IY Equal Recent Est Grade") 'SOURCE COLUMN NAME 
        retArray(208).Add("True") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(209).Add("CountofIYEnrolPoint12") 'INDEX
        retArray(209).Add("15") 'SIZE
        retArray(209).Add("system.int32") 'DATA TYPE 
        retArray(209).Add("Point12 Num IY Enrols") 'SOURCE COLUMN NAME 
        retArray(209).Add("True") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(210).Add("GroupingPoint12Grade") 'INDEX
        retArray(210).Add("20") 'SIZE
        retArray(210).Add("system.string") 'DATA TYPE 
        retArray(210).Add("Point12 IY Grade") 'SOURCE COLUMN NAME 
        retArray(210).Add("True") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(211).Add("GroupingPoint12Points") 'INDEX
        retArray(211).Add("20") 'SIZE
        retArray(211).Add("system.decimal") 'DATA TYPE 
        retArray(211).Add("Point12 IY Points") 'SOURCE COLUMN NAME 
        retArray(211).Add("True") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(212).Add("GroupingPoint12Points_Dividend") 'INDEX
        retArray(212).Add("20") 'SIZE
        retArray(212).Add("system.decimal") 'DATA TYPE 
        retArray(212).Add("GroupingPoint12Points_Dividend") 'SOURCE COLUMN NAME 
        retArray(212).Add("False") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(213).Add("GroupingPoint12Points_Divisor") 'INDEX
        retArray(213).Add("20") 'SIZE
        retArray(213).Add("system.decimal") 'DATA TYPE 
        retArray(213).Add("GroupingPoint12Points_Divisor") 'SOURCE COLUMN NAME 
        retArray(213).Add("False") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(214).Add("GroupingPoint12GradeNo") 'INDEX
        retArray(214).Add("20") 'SIZE
        retArray(214).Add("system.int32") 'DATA TYPE 
        retArray(214).Add("GroupingPoint12GradeNo") 'SOURCE COLUMN NAME 
        retArray(214).Add("False") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(215).Add("GroupingPoint12_vs_RecentTarget") 'INDEX
        retArray(215).Add("20") 'SIZE
        retArray(215).Add("system.decimal") 'DATA TYPE 
        retArray(215).Add("Point12 IY vs Recent") 'SOURCE COLUMN NAME 
        retArray(215).Add("True") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(216).Add("IY12VA_STDEVP") 'INDEX
        retArray(216).Add("20") 'SIZE
        retArray(216).Add("system.decimal") 'DATA TYPE 
        retArray(216).Add("Point12 IY vs Recent SD") 'SOURCE COLUMN NAME 
        retArray(216).Add("True") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(217).Add("GroupingPoint12_vs_RecentTarget_Dividend") 'INDEX
        retArray(217).Add("20") 'SIZE
        retArray(217).Add("system.decimal") 'DATA TYPE 
        retArray(217).Add("GroupingPoint12_vs_RecentTarget_Dividend") 'SOURCE COLUMN NAME 
        retArray(217).Add("False") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(218).Add("GroupingPoint12_vs_RecentTarget_Divisor") 'INDEX
        retArray(218).Add("20") 'SIZE
        retArray(218).Add("system.int32") 'DATA TYPE 
        retArray(218).Add("GroupingPoint12_vs_RecentTarget_Divisor") 'SOURCE COLUMN NAME 
        retArray(218).Add("False") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(219).Add("GroupingIYPoint12AboveEstGradeNo") 'INDEX
        retArray(219).Add("20") 'SIZE
        retArray(219).Add("system.int32") 'DATA TYPE 
        retArray(219).Add("Point12 IY Above Recent Est Grade") 'SOURCE COLUMN NAME 
        retArray(219).Add("True") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(220).Add("GroupingIYPoint12BelowEstGradeNo") 'INDEX
        retArray(220).Add("20") 'SIZE
        retArray(220).Add("system.int32") 'DATA TYPE 
        retArray(220).Add("Point12 IY Below Recent Est Grade") 'SOURCE COLUMN NAME 
        retArray(220).Add("True") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(221).Add("GroupingIYPoint12EqualEstGradeNo") 'INDEX
        retArray(221).Add("20") 'SIZE
        retArray(221).Add("system.int32") 'DATA TYPE 
        retArray(221).Add("Point12 IY Equal Recent Est Grade") 'SOURCE COLUMN NAME 
        retArray(221).Add("True") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(222).Add("CountofIYEnrol") 'INDEX
        retArray(222).Add("15") 'SIZE
        retArray(222).Add("system.int32") 'DATA TYPE 
        retArray(222).Add("Num IY Enrols") 'SOURCE COLUMN NAME 
        retArray(222).Add("True") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(223).Add("GroupingIYMostRecentGrade") 'INDEX
        retArray(223).Add("20") 'SIZE
        retArray(223).Add("system.string") 'DATA TYPE 
        retArray(223).Add("Latest IY Grade") 'SOURCE COLUMN NAME 
        retArray(223).Add("True") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(224).Add("GroupingIYMostRecentPoints") 'INDEX
        retArray(224).Add("20") 'SIZE
        retArray(224).Add("system.decimal") 'DATA TYPE 
        retArray(224).Add("Latest IY Points") 'SOURCE COLUMN NAME 
        retArray(224).Add("True") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(225).Add("GroupingIYMostRecentPoints_Dividend") 'INDEX
        retArray(225).Add("20") 'SIZE
        retArray(225).Add("system.decimal") 'DATA TYPE 
        retArray(225).Add("GroupingIYMostRecentPoints_Dividend") 'SOURCE COLUMN NAME 
        retArray(225).Add("False") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(226).Add("GroupingIYMostRecentPoints_Divisor") 'INDEX
        retArray(226).Add("20") 'SIZE
        retArray(226).Add("system.decimal") 'DATA TYPE 
        retArray(226).Add("GroupingIYMostRecentPoints_Divisor") 'SOURCE COLUMN NAME 
        retArray(226).Add("False") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(227).Add("GroupingIYMostRecent_vs_Orig") 'INDEX
        retArray(227).Add("20") 'SIZE
        retArray(227).Add("system.decimal") 'DATA TYPE 
        retArray(227).Add("Latest IY vs Orig") 'SOURCE COLUMN NAME 
        retArray(227).Add("True") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(228).Add("GroupingIYMostRecent_vs_Orig_Dividend") 'INDEX
        retArray(228).Add("20") 'SIZE
        retArray(228).Add("system.decimal") 'DATA TYPE 
        retArray(228).Add("GroupingIYMostRecent_vs_Orig_Dividend") 'SOURCE COLUMN NAME 
        retArray(228).Add("False") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(229).Add("GroupingIYMostRecent_vs_Orig_Divisor") 'INDEX
        retArray(229).Add("20") 'SIZE
        retArray(229).Add("system.decimal") 'DATA TYPE 
        retArray(229).Add("GroupingIYMostRecent_vs_Orig_Divisor") 'SOURCE COLUMN NAME 
        retArray(229).Add("False") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(230).Add("GroupingIYMostRecent_vs_Adj") 'INDEX
        retArray(230).Add("20") 'SIZE
        retArray(230).Add("system.decimal") 'DATA TYPE 
        retArray(230).Add("Latest IY vs Adj") 'SOURCE COLUMN NAME 
        retArray(230).Add("True") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(231).Add("GroupingIYMostRecent_vs_Adj_Dividend") 'INDEX
        retArray(231).Add("20") 'SIZE
        retArray(231).Add("system.decimal") 'DATA TYPE 
        retArray(231).Add("GroupingIYMostRecent_vs_Adj_Dividend") 'SOURCE COLUMN NAME 
        retArray(231).Add("False") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(232).Add("GroupingIYMostRecent_vs_Adj_Divisor") 'INDEX
        retArray(232).Add("20") 'SIZE
        retArray(232).Add("system.decimal") 'DATA TYPE 
        retArray(232).Add("GroupingIYMostRecent_vs_Adj_Divisor") 'SOURCE COLUMN NAME 
        retArray(232).Add("False") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(233).Add("GroupingIYMostRecentGradeNo") 'INDEX
        retArray(233).Add("20") 'SIZE
        retArray(233).Add("system.int32") 'DATA TYPE 
        retArray(233).Add("GroupingIYMostRecentGradeNo") 'SOURCE COLUMN NAME 
        retArray(233).Add("False") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(234).Add("GroupingIYMostRecent_vs_RecentTarget") 'INDEX
        retArray(234).Add("20") 'SIZE
        retArray(234).Add("system.decimal") 'DATA TYPE
        retArray(234).Add("Latest IY vs Recent (Target)") 'SOURCE COLUMN NAME
        retArray(234).Add("True") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS

        retArray(235).Add("GroupingIYMostRecent_vs_RecentTarget_NationalBanding") 'INDEX
        retArray(235).Add("20") 'SIZE
        retArray(235).Add("system.string") 'DATA TYPE 
        retArray(235).Add("Latest IY vs Recent vs Nat") 'SOURCE COLUMN NAME 
        retArray(235).Add("True") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(236).Add("IYMostRecentVA_STDEVP") 'INDEX
        retArray(236).Add("20") 'SIZE
        retArray(236).Add("system.decimal") 'DATA TYPE
        retArray(236).Add("Latest IY vs Recent SD") 'SOURCE COLUMN NAME
        retArray(236).Add("True") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS

        retArray(237).Add("GroupingIYMostRecent_vs_RecentTarget_Dividend") 'INDEX
        retArray(237).Add("20") 'SIZE
        retArray(237).Add("system.decimal") 'DATA TYPE 
        retArray(237).Add("GroupingIYMostRecent_vs_RecentTarget_Dividend") 'SOURCE COLUMN NAME 
        retArray(237).Add("False") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(238).Add("GroupingIYMostRecent_vs_RecentTarget_Divisor") 'INDEX
        retArray(238).Add("20") 'SIZE
        retArray(238).Add("system.int32") 'DATA TYPE 
        retArray(238).Add("GroupingIYMostRecent_vs_RecentTarget_Divisor") 'SOURCE COLUMN NAME 
        retArray(238).Add("False") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(239).Add("GroupingIYMostRecentAboveEstGradeNo") 'INDEX
        retArray(239).Add("20") 'SIZE
        retArray(239).Add("system.int32") 'DATA TYPE 
        retArray(239).Add("Latest IY Above Recent Est (Target) Grade") 'SOURCE COLUMN NAME 
        retArray(239).Add("True") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(240).Add("GroupingIYMostRecentBelowEstGradeNo") 'INDEX
        retArray(240).Add("20") 'SIZE
        retArray(240).Add("system.int32") 'DATA TYPE 
        retArray(240).Add("Latest IY Below Recent Est (Target) Grade") 'SOURCE COLUMN NAME 
        retArray(240).Add("True") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(241).Add("GroupingIYMostRecentEqualEstGradeNo") 'INDEX
        retArray(241).Add("20") 'SIZE
        retArray(241).Add("system.int32") 'DATA TYPE 
        retArray(241).Add("Latest IY Equal Recent Est (Target) Grade") 'SOURCE COLUMN NAME 
        retArray(241).Add("True") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(242).Add("GroupingEnrolmentGrade") 'INDEX
        retArray(242).Add("20") 'SIZE
        retArray(242).Add("system.string") 'DATA TYPE 
        retArray(242).Add("Enrol (Final) Grade") 'SOURCE COLUMN NAME 
        retArray(242).Add("True") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(243).Add("GroupingEnrolmentPoints") 'INDEX
        retArray(243).Add("20") 'SIZE
        retArray(243).Add("system.decimal") 'DATA TYPE 
        retArray(243).Add("Enrol (Final) Points") 'SOURCE COLUMN NAME 
        retArray(243).Add("True") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(244).Add("GroupingEnrolmentPoints_Dividend") 'INDEX
        retArray(244).Add("20") 'SIZE
        retArray(244).Add("system.decimal") 'DATA TYPE 
        retArray(244).Add("GroupingEnrolmentPoints_Dividend") 'SOURCE COLUMN NAME 
        retArray(244).Add("False") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(245).Add("GroupingEnrolmentPoints_Divisor") 'INDEX
        retArray(245).Add("20") 'SIZE
        retArray(245).Add("system.int32") 'DATA TYPE 
        retArray(245).Add("GroupingEnrolmentPoints_Divisor") 'SOURCE COLUMN NAME 
        retArray(245).Add("False") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(246).Add("CountofEnrolsWithEnrolmentPoints") 'INDEX
        retArray(246).Add("20") 'SIZE
        retArray(246).Add("system.int32") 'DATA TYPE 
        retArray(246).Add("Num Enrols With Enrol (Final) pts") 'SOURCE COLUMN NAME 
        retArray(246).Add("True") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(247).Add("GroupingEnrolmentGradeVAScore_vs_Orig") 'INDEX
        retArray(247).Add("20") 'SIZE
        retArray(247).Add("system.decimal") 'DATA TYPE 
        retArray(247).Add("Enrol VA vs Orig") 'SOURCE COLUMN NAME 
        retArray(247).Add("True") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(248).Add("GroupingEnrolmentGradeVAScore_vs_Orig_Dividend") 'INDEX
        retArray(248).Add("20") 'SIZE
        retArray(248).Add("system.decimal") 'DATA TYPE 
        retArray(248).Add("GroupingEnrolmentGradeVAScore_vs_Orig_Dividend") 'SOURCE COLUMN NAME 
        retArray(248).Add("False") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(249).Add("GroupingEnrolmentGradeVAScore_vs_Orig_Divisor") 'INDEX
        retArray(249).Add("20") 'SIZE
        retArray(249).Add("system.decimal") 'DATA TYPE 
        retArray(249).Add("GroupingEnrolmentGradeVAScore_vs_Orig_Divisor") 'SOURCE COLUMN NAME 
        retArray(249).Add("False") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(250).Add("GroupingEnrolmentGradeVAScore_vs_Adj") 'INDEX
        retArray(250).Add("20") 'SIZE
        retArray(250).Add("system.decimal") 'DATA TYPE 
        retArray(250).Add("Enrol (Final) VA vs Adj") 'SOURCE COLUMN NAME 
        retArray(250).Add("True") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(251).Add("GroupingEnrolmentGradeVAScore_vs_Adj_Dividend") 'INDEX
        retArray(251).Add("20") 'SIZE
        retArray(251).Add("system.decimal") 'DATA TYPE 
        retArray(251).Add("GroupingEnrolmentGradeVAScore_vs_Adj_Dividend") 'SOURCE COLUMN NAME 
        retArray(251).Add("False") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(252).Add("GroupingEnrolmentGradeVAScore_vs_Adj_Divisor") 'INDEX
        retArray(252).Add("20") 'SIZE
        retArray(252).Add("system.decimal") 'DATA TYPE 
        retArray(252).Add("GroupingEnrolmentGradeVAScore_vs_Adj_Divisor") 'SOURCE COLUMN NAME 
        retArray(252).Add("False") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(253).Add("GroupingEnrolmentGradeVAScore_vs_AcYr") 'INDEX
        retArray(253).Add("20") 'SIZE
        retArray(253).Add("system.decimal") 'DATA TYPE 
        retArray(253).Add("GroupingEnrolmentGradeVAScore_vs_AcYr") 'SOURCE COLUMN NAME 
        retArray(253).Add("True") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(254).Add("GroupingEnrolmentGradeVAScore_vs_AcYr_Dividend") 'INDEX
        retArray(254).Add("20") 'SIZE
        retArray(254).Add("system.decimal") 'DATA TYPE 
        retArray(254).Add("GroupingEnrolmentGradeVAScore_vs_AcYr_Dividend") 'SOURCE COLUMN NAME 
        retArray(254).Add("False") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(255).Add("GroupingEnrolmentGradeVAScore_vs_AcYr_Divisor") 'INDEX
        retArray(255).Add("20") 'SIZE
        retArray(255).Add("system.decimal") 'DATA TYPE 
        retArray(255).Add("GroupingEnrolmentGradeVAScore_vs_AcYr_Divisor") 'SOURCE COLUMN NAME 
        retArray(255).Add("False") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(256).Add("GroupingEnrolmentGradeVAScore_vs_MostRecent") 'INDEX
        retArray(256).Add("20") 'SIZE
        retArray(256).Add("system.decimal") 'DATA TYPE 
        retArray(256).Add("Enrol (Final) VA vs Recent") 'SOURCE COLUMN NAME 
        retArray(256).Add("True") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(257).Add("GroupingEnrolmentGradeVAScore_vs_MostRecent_NationalBanding") 'INDEX
        retArray(257).Add("20") 'SIZE
        retArray(257).Add("system.string") 'DATA TYPE 
        retArray(257).Add("Enrol VA vs Recent vs Nat") 'SOURCE COLUMN NAME 
        retArray(257).Add("True") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(258).Add("GroupingEnrolmentGradeVAScore_vs_MostRecent_Dividend") 'INDEX
        retArray(258).Add("20") 'SIZE
        retArray(258).Add("system.decimal") 'DATA TYPE 
        retArray(258).Add("GroupingEnrolmentGradeVAScore_vs_MostRecent_Dividend") 'SOURCE COLUMN NAME 
        retArray(258).Add("False") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(259).Add("GroupingEnrolmentGradeVAScore_vs_MostRecent_Divisor") 'INDEX
        retArray(259).Add("20") 'SIZE
        retArray(259).Add("system.decimal") 'DATA TYPE 
        retArray(259).Add("GroupingEnrolmentGradeVAScore_vs_MostRecent_Divisor") 'SOURCE COLUMN NAME 
        retArray(259).Add("False") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(260).Add("EnrolmentGradeVA_MostRecent_STDEVP") 'INDEX
        retArray(260).Add("20") 'SIZE
        retArray(260).Add("system.decimal") 'DATA TYPE
        retArray(260).Add("Enrol VA vs Recent SD") 'SOURCE COLUMN NAME
        retArray(260).Add("True") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS

        retArray(261).Add("GroupingEnrolmentAboveEstGradeNo") 'INDEX
        retArray(261).Add("20") 'SIZE
        retArray(261).Add("system.decimal") 'DATA TYPE 
        retArray(261).Add("Enrol (Final) Grade Above Recent Est (Target) Grade") 'SOURCE COLUMN NAME 
        retArray(261).Add("True") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(262).Add("GroupingEnrolmentBelowEstGradeNo") 'INDEX
        retArray(262).Add("20") 'SIZE
        retArray(262).Add("system.decimal") 'DATA TYPE 
        retArray(262).Add("Enrol (Final) Grade Below Recent Est (Target) Grade") 'SOURCE COLUMN NAME 
        retArray(262).Add("True") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        retArray(263).Add("GroupingEnrolmentEqualEstGradeNo") 'INDEX
        retArray(263).Add("20") 'SIZE
        retArray(263).Add("system.decimal") 'DATA TYPE 
        retArray(263).Add("Enrol (Final) Grade Equal Recent Est (Target) Grade") 'SOURCE COLUMN NAME 
        retArray(263).Add("True") 'COLUMN AVAILABLE FOR GENERAL ANALYSIS 

        Return retArray

    End Function

End Class
