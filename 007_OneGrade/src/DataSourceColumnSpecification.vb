' Supplies fixed column specifications for a set of statistics grids and a student list. Each one
' is exposed as a read-only property whose getter calls a private builder. Every builder creates a
' list of empty inner lists with a For loop, then fills each inner list with exactly five strings
' in the same order: a field name, a number written as text, a lowercase .NET type name, a
' caption, and a "True" or "False" flag. The members share no state, and each read runs the
' builder again, so every caller gets a new, independent list. The outer index alone sets column
' order.
Partial Public Class DataSourceColumnSpecification


#Region "STATS - QOE Summary"

    ''' <summary>
    ''' The builder runs again on every read, so a caller that adds, removes or edits entries
    ''' changes only its own copy. Caching the result in a field would make such edits visible to
    ''' every later reader.
    ''' </summary>
    Public ReadOnly Property Stats_QOESummaryColumnList() As List(Of List(Of String))
        Get
            Return Stats_QOESummaryColumnArrayList()
        End Get
    End Property

    ''' <summary>
    ''' Returns twelve entries, indexes 0 to 11: an ID entry, a VAType string entry, then ten int32
    ''' counts. Within each inner list, position 0 is the field name, 1 the number, 2 the type, 3
    ''' the caption and 4 the flag. A consumer finds each item by position, so inserting a value
    ''' into one entry shifts every later item in it.
    ''' </summary>
    Private Function Stats_QOESummaryColumnArrayList() As List(Of List(Of String))
        Dim columnList As New List(Of List(Of String))

        ' The bound is inclusive, so 0 To 11 creates 12 inner lists, one for each index filled
        ' below. Adding columnList(12) without raising the bound to 12 makes the indexer throw
        ' ArgumentOutOfRangeException. Raising the bound without filling the new slot leaves an
        ' empty inner list in the returned result.
        For index = 0 To 11
            columnList.Add(New List(Of String))
        Next

        ' Entry 0 is the same in every builder here: name ID, number "1", type int32, caption ID.
        ' It is also the only entry anywhere in these lists with the flag "False"; every other
        ' entry carries "True".
        columnList(0).Add("ID")
        columnList(0).Add("1")
        ' Type names are written in lowercase. An ordinal, case-sensitive comparison against
        ' Type.FullName, which gives "System.Int32", would therefore not match.
        columnList(0).Add("system.int32")
        columnList(0).Add("ID")
        columnList(0).Add("False")

        ' VAType has number 40 in this list. Other lists give the same field 20, 30 or 50, so the
        ' number belongs to the list, not to the field name.
        columnList(1).Add("VAType")
        columnList(1).Add("40")
        columnList(1).Add("system.string")
        columnList(1).Add("VA Type")
        columnList(1).Add("True")

        columnList(2).Add("CountofDistinctStudents")
        columnList(2).Add("40")
        columnList(2).Add("system.int32")
        columnList(2).Add("Number of Students")
        columnList(2).Add("True")

        columnList(3).Add("CountHasQOE")
        columnList(3).Add("50")
        columnList(3).Add("system.int32")
        columnList(3).Add("Number with QOE")
        columnList(3).Add("True")

        ' The three CountHas entries share the number 50 with every count that follows, so only ID
        ' and VAType differ from 50 in this list.
        columnList(4).Add("CountHasQOEPts")
        columnList(4).Add("50")
        columnList(4).Add("system.int32")
        columnList(4).Add("Number with QOE Pts")
        columnList(4).Add("True")

        columnList(5).Add("CountHasQOEHasPts")
        columnList(5).Add("50")
        columnList(5).Add("system.int32")
        columnList(5).Add("Number with QOE or QOE Pts")
        columnList(5).Add("True")

        columnList(6).Add("CountNumGCSEQOE")
        columnList(6).Add("50")
        columnList(6).Add("system.int32")
        columnList(6).Add("Number of GCSE QOE")
        columnList(6).Add("True")

        columnList(7).Add("CountNumMappedGCSEQOE")
        columnList(7).Add("50")
        columnList(7).Add("system.int32")
        columnList(7).Add("Number of Mapped GCSE QOE")
        columnList(7).Add("True")

        columnList(8).Add("CountNumUnmappedGCSEQOE")
        columnList(8).Add("50")
        columnList(8).Add("system.int32")
        columnList(8).Add("Number of Unmapped GCSE QOE")
        columnList(8).Add("True")

        columnList(9).Add("CountNumAllQOE")
        columnList(9).Add("50")
        columnList(9).Add("system.int32")
        columnList(9).Add("Number of All QOE")
        columnList(9).Add("True")

        columnList(10).Add("CountNumMappedAllQOE")
        columnList(10).Add("50")
        columnList(10).Add("system.int32")
        columnList(10).Add("Number of Mapped All QOE")
        columnList(10).Add("True")

        columnList(11).Add("CountNumUnmappedAllQOE")
        columnList(11).Add("50")
        columnList(11).Add("system.int32")
        columnList(11).Add("Number of Unmapped All QOE")
        columnList(11).Add("True")

        Return columnList
    End Function


#End Region

#Region "STATS - QOE Detail"

    ''' <summary>
    ''' Runs the builder again on each read and returns a new 19-entry list that belongs to the
    ''' caller.
    ''' </summary>
    Public ReadOnly Property Stats_QOEDetailColumnList() As List(Of List(Of String))
        Get
            Return Stats_QOEDetailColumnArrayList()
        End Get
    End Property

    ''' <summary>
    ''' Returns nineteen entries, indexes 0 to 18. Identity and course text fields sit at 1 to 9,
    ''' the three Has fields at 10 to 12, and six int32 counts at 13 to 18. The count names drop the
    ''' Count prefix used by the summary list, for example NumGCSEQOE here against CountNumGCSEQOE
    ''' there, so the two specifications cannot stand in for each other.
    ''' </summary>
    Private Function Stats_QOEDetailColumnArrayList() As List(Of List(Of String))
        Dim columnList As New List(Of List(Of String))

        ' 0 To 18 yields 19 inner lists; keep the bound equal to the last index filled below.
        For index = 0 To 18
            columnList.Add(New List(Of String))
        Next

        columnList(0).Add("ID")
        columnList(0).Add("1")
        columnList(0).Add("system.int32")
        columnList(0).Add("ID")
        columnList(0).Add("False")

        columnList(1).Add("StudentRef")
        columnList(1).Add("50")
        columnList(1).Add("system.string")
        columnList(1).Add("Student Ref")
        columnList(1).Add("True")

        columnList(2).Add("Surname")
        columnList(2).Add("50")
        columnList(2).Add("system.string")
        columnList(2).Add("Surname")
        columnList(2).Add("True")

        columnList(3).Add("Forenames")
        columnList(3).Add("50")
        columnList(3).Add("system.string")
        columnList(3).Add("Forenames")
        columnList(3).Add("True")


        ' LearningAimRef follows the three name fields at index 4, and VAType moves to index 8,
        ' unlike the summary list where VAType sits at index 1.
        columnList(4).Add("LearningAimRef")
        columnList(4).Add("50")
        columnList(4).Add("system.string")
        columnList(4).Add("Learning Aim")
        columnList(4).Add("True")

        columnList(5).Add("LearningAimRefTitle")
        ' Title fields use 100, against 50 for most other entries in this list.
        columnList(5).Add("100")
        columnList(5).Add("system.string")
        columnList(5).Add("Learning Aim Title")
        columnList(5).Add("True")

        columnList(6).Add("CourseCode")
        columnList(6).Add("50")
        columnList(6).Add("system.string")
        columnList(6).Add("Course Code")
        columnList(6).Add("True")

        columnList(7).Add("Title")
        columnList(7).Add("100")
        columnList(7).Add("system.string")
        columnList(7).Add("Course Title")
        columnList(7).Add("True")

        columnList(8).Add("VAType")
        columnList(8).Add("50")
        columnList(8).Add("system.string")
        columnList(8).Add("VA Type")
        columnList(8).Add("True")

        columnList(9).Add("NotionalNVQLevel")
        columnList(9).Add("50")
        columnList(9).Add("system.string")
        columnList(9).Add("NVQ Level")
        columnList(9).Add("True")


        ' HasQOE, HasQOEPts and HasQOEHasPts are declared as system.string, not the system.boolean
        ' used for FreeSchoolMeal in the student list. Their type therefore differs from the int32
        ' counts built from the same idea in the summary list.
        columnList(10).Add("HasQOE")
        columnList(10).Add("50")
        columnList(10).Add("system.string")
        columnList(10).Add("Has QOE")
        columnList(10).Add("True")

        columnList(11).Add("HasQOEPts")
        columnList(11).Add("50")
        columnList(11).Add("system.string")
        columnList(11).Add("Has QOE Pts")
        columnList(11).Add("True")

        columnList(12).Add("HasQOEHasPts")
        columnList(12).Add("50")
        columnList(12).Add("system.string")
        columnList(12).Add("Has QOE or QOE Pts")
        columnList(12).Add("True")

        ' The six counts from here to index 18 mirror, in the same order, the six counts at
        ' indexes 6 to 11 of the QOE summary list.
        columnList(13).Add("NumGCSEQOE")
        columnList(13).Add("50")
        columnList(13).Add("system.int32")
        columnList(13).Add("Number of GCSE QOE")
        columnList(13).Add("True")

        columnList(14).Add("NumMappedGCSEQOE")
        columnList(14).Add("50")
        columnList(14).Add("system.int32")
        columnList(14).Add("Number of Mapped GCSE QOE")
        columnList(14).Add("True")

        columnList(15).Add("NumUnmappedGCSEQOE")
        columnList(15).Add("50")
        columnList(15).Add("system.int32")
        columnList(15).Add("Number of Unmapped GCSE QOE")
        columnList(15).Add("True")

        columnList(16).Add("NumAllQOE")
        columnList(16).Add("50")
        columnList(16).Add("system.int32")
        columnList(16).Add("Number of All QOE")
        columnList(16).Add("True")

        columnList(17).Add("NumMappedAllQOE")
        columnList(17).Add("50")
        columnList(17).Add("system.int32")
        columnList(17).Add("Number of Mapped All QOE")
        columnList(17).Add("True")

        columnList(18).Add("NumUnmappedAllQOE")
        columnList(18).Add("50")
        columnList(18).Add("system.int32")
        columnList(18).Add("Number of Unmapped All QOE")
        columnList(18).Add("True")

        Return columnList
    End Function

#End Region


#Region "STATS - Enrolment Summary"

    ''' <summary>
    ''' Builds a new three-entry list on each read.
    ''' </summary>
    Public ReadOnly Property Stats_EnrolmentSummaryColumnList() As List(Of List(Of String))
        Get
            Return Stats_EnrolmentSummaryColumnArrayList()
        End Get
    End Property

    ''' <summary>
    ''' The shortest list here, with three entries: ID, VAType with number 20, and the int32
    ''' SumEnrols.
    ''' </summary>
    Private Function Stats_EnrolmentSummaryColumnArrayList() As List(Of List(Of String))
        Dim columnList As New List(Of List(Of String))

        ' 0 To 2 gives three inner lists for indexes 0, 1 and 2.
        For index = 0 To 2
            columnList.Add(New List(Of String))
        Next

        columnList(0).Add("ID")
        columnList(0).Add("1")
        columnList(0).Add("system.int32")
        columnList(0).Add("ID")
        columnList(0).Add("False")

        columnList(1).Add("VAType")
        columnList(1).Add("20")
        columnList(1).Add("system.string")
        columnList(1).Add("VA Type")
        columnList(1).Add("True")

        columnList(2).Add("SumEnrols")
        columnList(2).Add("50")
        columnList(2).Add("system.int32")
        columnList(2).Add("Number of Enrolments")
        columnList(2).Add("True")


        Return columnList
    End Function

#End Region

#Region "STATS - Enrolment Grouped by Learning Aim"

    ''' <summary>
    ''' The property name lacks the sp_ prefix carried by the builder it calls, so a rename must
    ''' touch both names.
    ''' </summary>
    Public ReadOnly Property Stats_EnrolmentsGroupedByLearningAimColumnList() As List(Of List(Of String))
        Get
            Return sp_Stats_EnrolmentsGroupedByLearningAimColumnArrayList()
        End Get
    End Property

    ''' <summary>
    ''' Returns eight entries: ID, CountEnrols, learning aim reference and title, course code and
    ''' title, VAType and NotionalNVQLevel. This content matches the Unmapped and College Generic
    ''' builders string for string. Each builder holds its own copy, so changing one does not change
    ''' the others.
    ''' </summary>
    Private Function sp_Stats_EnrolmentsGroupedByLearningAimColumnArrayList() As List(Of List(Of String))
        Dim columnList As New List(Of List(Of String))

        ' 0 To 7 gives eight inner lists for indexes 0 to 7.
        For index = 0 To 7
            columnList.Add(New List(Of String))
        Next

        columnList(0).Add("ID")
        columnList(0).Add("1")
        columnList(0).Add("system.int32")
        columnList(0).Add("ID")
        columnList(0).Add("False")

        columnList(1).Add("CountEnrols")
        columnList(1).Add("50")
        columnList(1).Add("system.int32")
        columnList(1).Add("Number of Enrolments")
        columnList(1).Add("True")

        columnList(2).Add("LearningAimRef")
        columnList(2).Add("35")
        columnList(2).Add("system.string")
        columnList(2).Add("Learning Aim")
        columnList(2).Add("True")

        ' This list uses LearningAimRefTitle and NotionalNVQLevel. The grade and in-year builders
        ' use LearningAimTitle and NVQLevel under the same captions, so field names cannot be
        ' copied between the two groups without checking.
        columnList(3).Add("LearningAimRefTitle")
        columnList(3).Add("100")
        columnList(3).Add("system.string")
        columnList(3).Add("Learning Aim Title")
        columnList(3).Add("True")

        columnList(4).Add("CourseCode")
        columnList(4).Add("35")
        columnList(4).Add("system.string")
        columnList(4).Add("Course Code")
        columnList(4).Add("True")

        columnList(5).Add("CourseTitle")
        columnList(5).Add("100")
        columnList(5).Add("system.string")
        columnList(5).Add("Course Title")
        columnList(5).Add("True")

        columnList(6).Add("VAType")
        columnList(6).Add("20")
        columnList(6).Add("system.string")
        columnList(6).Add("VA Type")
        columnList(6).Add("True")

        columnList(7).Add("NotionalNVQLevel")
        columnList(7).Add("20")
        columnList(7).Add("system.string")
        columnList(7).Add("NVQ Level")
        columnList(7).Add("True")


        Return columnList
    End Function

#End Region

#Region "STATS - Enrolments Unmapped"

    ''' <summary>
    ''' Runs its builder on each read, as the other properties do.
    ''' </summary>
    Public ReadOnly Property Stats_EnrolmentsUnmappedColumnList() As List(Of List(Of String))
        Get
            Return sp_Stats_EnrolmentsUnmappedColumnArrayList()
        End Get
    End Property

    ''' <summary>
    ''' Returns the same eight entries, in the same order and with the same numbers, as the grouped
    ''' enrolment builder.
    ''' </summary>
    Private Function sp_Stats_EnrolmentsUnmappedColumnArrayList() As List(Of List(Of String))
        Dim columnList As New List(Of List(Of String))

        ' 0 To 7 gives eight inner lists, matching indexes 0 to 7 filled below.
        For index = 0 To 7
            columnList.Add(New List(Of String))
        Next

        columnList(0).Add("ID")
        columnList(0).Add("1")
        columnList(0).Add("system.int32")
        columnList(0).Add("ID")
        columnList(0).Add("False")

        columnList(1).Add("CountEnrols")
        columnList(1).Add("50")
        columnList(1).Add("system.int32")
        columnList(1).Add("Number of Enrolments")
        columnList(1).Add("True")

        columnList(2).Add("LearningAimRef")
        columnList(2).Add("35")
        columnList(2).Add("system.string")
        columnList(2).Add("Learning Aim")
        columnList(2).Add("True")

        columnList(3).Add("LearningAimRefTitle")
        columnList(3).Add("100")
        columnList(3).Add("system.string")
        columnList(3).Add("Learning Aim Title")
        columnList(3).Add("True")

        columnList(4).Add("CourseCode")
        columnList(4).Add("35")
        columnList(4).Add("system.string")
        columnList(4).Add("Course Code")
        columnList(4).Add("True")

        columnList(5).Add("CourseTitle")
        columnList(5).Add("100")
        columnList(5).Add("system.string")
        columnList(5).Add("Course Title")
        columnList(5).Add("True")

        columnList(6).Add("VAType")
        columnList(6).Add("20")
        columnList(6).Add("system.string")
        columnList(6).Add("VA Type")
        columnList(6).Add("True")

        columnList(7).Add("NotionalNVQLevel")
        columnList(7).Add("20")
        columnList(7).Add("system.string")
        columnList(7).Add("NVQ Level")
        columnList(7).Add("True")


        Return columnList
    End Function


#End Region


#Region "STATS - Enrolments College Generic"

    ''' <summary>
    ''' Returns a new eight-entry list on each read.
    ''' </summary>
    Public ReadOnly Property Stats_EnrolmentsCollegeGenericColumnList() As List(Of List(Of String))
        Get
            Return sp_Stats_EnrolmentsCollegeGenericColumnArrayList()
        End Get
    End Property

    ''' <summary>
    ''' Another copy of the eight-entry enrolment layout. An edit made here must be repeated in the
    ''' grouped and unmapped builders if the three lists are to stay alike.
    ''' </summary>
    Private Function sp_Stats_EnrolmentsCollegeGenericColumnArrayList() As List(Of List(Of String))
        Dim columnList As New List(Of List(Of String))

        ' The inclusive bound 7 yields eight inner lists.
        For index = 0 To 7
            columnList.Add(New List(Of String))
        Next

        columnList(0).Add("ID")
        columnList(0).Add("1")
        columnList(0).Add("system.int32")
        columnList(0).Add("ID")
        columnList(0).Add("False")

        columnList(1).Add("CountEnrols")
        columnList(1).Add("50")
        columnList(1).Add("system.int32")
        columnList(1).Add("Number of Enrolments")
        columnList(1).Add("True")

        columnList(2).Add("LearningAimRef")
        columnList(2).Add("35")
        columnList(2).Add("system.string")
        columnList(2).Add("Learning Aim")
        columnList(2).Add("True")

        columnList(3).Add("LearningAimRefTitle")
        columnList(3).Add("100")
        columnList(3).Add("system.string")
        columnList(3).Add("Learning Aim Title")
        columnList(3).Add("True")

        columnList(4).Add("CourseCode")
        columnList(4).Add("35")
        columnList(4).Add("system.string")
        columnList(4).Add("Course Code")
        columnList(4).Add("True")

        columnList(5).Add("CourseTitle")
        columnList(5).Add("100")
        columnList(5).Add("system.string")
        columnList(5).Add("Course Title")
        columnList(5).Add("True")

        columnList(6).Add("VAType")
        columnList(6).Add("20")
        columnList(6).Add("system.string")
        columnList(6).Add("VA Type")
        columnList(6).Add("True")

        columnList(7).Add("NotionalNVQLevel")
        columnList(7).Add("20")
        columnList(7).Add("system.string")
        columnList(7).Add("NVQ Level")
        columnList(7).Add("True")

        Return columnList
    End Function


#End Region

#Region "STATS - Enrolment Grade Summary"

    ''' <summary>
    ''' Builds a new seven-entry list on each read.
    ''' </summary>
    Public ReadOnly Property Stats_EnrolmentGradeSummaryColumnList() As List(Of List(Of String))
        Get
            Return Stats_EnrolmentGradeSummaryColumnArrayList()
        End Get
    End Property

    ''' <summary>
    ''' Seven entries, 0 to 6: ID, VAType, then five int32 counts of enrolments: all, with grades,
    ''' with mapped grades, with unmapped grades and with missing grades. The first three entries
    ''' match the Enrolment Summary list exactly, so this list extends that layout by four counts.
    ''' </summary>
    Private Function Stats_EnrolmentGradeSummaryColumnArrayList() As List(Of List(Of String))
        Dim columnList As New List(Of List(Of String))

        ' 0 To 6 creates seven inner lists.
        For index = 0 To 6
            columnList.Add(New List(Of String))
        Next

        columnList(0).Add("ID")
        columnList(0).Add("1")
        columnList(0).Add("system.int32")
        columnList(0).Add("ID")
        columnList(0).Add("False")

        columnList(1).Add("VAType")
        columnList(1).Add("20")
        columnList(1).Add("system.string")
        columnList(1).Add("VA Type")
        columnList(1).Add("True")

        columnList(2).Add("SumEnrols")
        columnList(2).Add("50")
        columnList(2).Add("system.int32")
        columnList(2).Add("Number of Enrolments")
        columnList(2).Add("True")

        columnList(3).Add("HasGradeCountEnrols")
        columnList(3).Add("50")
        columnList(3).Add("system.int32")
        columnList(3).Add("Number of Enrolments with Grades")
        columnList(3).Add("True")

        columnList(4).Add("MappedGradeCountEnrols")
        columnList(4).Add("50")
        columnList(4).Add("system.int32")
        columnList(4).Add("Number of Enrolments with Mapped Grades")
        columnList(4).Add("True")

        columnList(5).Add("UnMappedGradeCountEnrols")
        columnList(5).Add("50")
        columnList(5).Add("system.int32")
        columnList(5).Add("Number of Enrolments with UnMapped Grades")
        columnList(5).Add("True")

        columnList(6).Add("MissingGradeCountEnrols")
        columnList(6).Add("50")
        columnList(6).Add("system.int32")
        columnList(6).Add("Number of Enrolments with Missing Grades")
        columnList(6).Add("True")

        Return columnList
    End Function

#End Region

#Region "STATS - Enrolment Grades Grouped by Learning Aim"

    ''' <summary>
    ''' Returns a new twelve-entry list on each read.
    ''' </summary>
    Public ReadOnly Property Stats_EnrolmentGradesGroupedByLearningAimColumnList() As List(Of List(Of String))
        Get
            Return sp_Stats_EnrolmentGradesGroupedByLearningAimColumnArrayList()
        End Get
    End Property

    ''' <summary>
    ''' Twelve entries. The five counts come first at indexes 1 to 5 and the descriptive fields
    ''' follow at 6 to 11. This reverses the grouped enrolment list, where a single count at 1
    ''' precedes the text fields. The caption at index 5 spells out "Number of Enrolments" while its
    ''' neighbours use "Number Enrols".
    ''' </summary>
    Private Function sp_Stats_EnrolmentGradesGroupedByLearningAimColumnArrayList() As List(Of List(Of String))
        Dim columnList As New List(Of List(Of String))


        ' 0 To 11 creates twelve inner lists for indexes 0 to 11.
        For index = 0 To 11
            columnList.Add(New List(Of String))
        Next

        columnList(0).Add("ID")
        columnList(0).Add("1")
        columnList(0).Add("system.int32")
        columnList(0).Add("ID")
        columnList(0).Add("False")

        columnList(1).Add("CountEnrols")
        columnList(1).Add("50")
        columnList(1).Add("system.int32")
        columnList(1).Add("Number Enrols")
        columnList(1).Add("True")

        columnList(2).Add("HasGradeCountEnrols")
        columnList(2).Add("50")
        columnList(2).Add("system.int32")
        columnList(2).Add("Number Enrols with Grades")
        columnList(2).Add("True")

        columnList(3).Add("MappedGradeCountEnrols")
        columnList(3).Add("50")
        columnList(3).Add("system.int32")
        columnList(3).Add("Number Enrols with Mapped Grades")
        columnList(3).Add("True")

        columnList(4).Add("UnMappedGradeCountEnrols")
        columnList(4).Add("50")
        columnList(4).Add("system.int32")
        columnList(4).Add("Number Enrols with UnMapped Grades")
        columnList(4).Add("True")

        columnList(5).Add("MissingGradeCountEnrols")
        columnList(5).Add("50")
        columnList(5).Add("system.int32")
        columnList(5).Add("Number of Enrolments with Missing Grades")
        columnList(5).Add("True")

        columnList(6).Add("LearningAimRef")
        columnList(6).Add("35")
        columnList(6).Add("system.string")
        columnList(6).Add("Learning Aim")
        columnList(6).Add("True")

        columnList(7).Add("LearningAimTitle")
        columnList(7).Add("100")
        columnList(7).Add("system.string")
        columnList(7).Add("Learning Aim Title")
        columnList(7).Add("True")

        columnList(8).Add("CourseCode")
        columnList(8).Add("35")
        columnList(8).Add("system.string")
        columnList(8).Add("Course Code")
        columnList(8).Add("True")

        columnList(9).Add("CourseTitle")
        columnList(9).Add("100")
        columnList(9).Add("system.string")
        columnList(9).Add("Course Title")
        columnList(9).Add("True")

        columnList(10).Add("VAType")
        columnList(10).Add("20")
        columnList(10).Add("system.string")
        columnList(10).Add("VA Type")
        columnList(10).Add("True")

        columnList(11).Add("NVQLevel")
        columnList(11).Add("20")
        columnList(11).Add("system.string")
        columnList(11).Add("NVQ Level")
        columnList(11).Add("True")


        Return columnList
    End Function

#End Region

#Region "STATS - Enrolment Grades Unmapped"

    ''' <summary>
    ''' Returns a new nine-entry list on each read.
    ''' </summary>
    Public ReadOnly Property Stats_EnrolmentGradesUnmappedColumnList() As List(Of List(Of String))
        Get
            Return sp_Stats_EnrolmentGradesUnmappedColumnArrayList()
        End Get
    End Property

    ''' <summary>
    ''' Nine entries, 0 to 8. The count is named CountofEnrols with a lowercase o, not the
    ''' CountEnrols used by the grouped lists. The last entry, EnrolmentGrade, holds the grade text
    ''' itself.
    ''' </summary>
    Private Function sp_Stats_EnrolmentGradesUnmappedColumnArrayList() As List(Of List(Of String))
        Dim columnList As New List(Of List(Of String))

        ' 0 To 8 yields nine inner lists; index 8 is the EnrolmentGrade entry.
        For index = 0 To 8
            columnList.Add(New List(Of String))
        Next

        columnList(0).Add("ID")
        columnList(0).Add("1")
        columnList(0).Add("system.int32")
        columnList(0).Add("ID")
        columnList(0).Add("False")

        columnList(1).Add("CountofEnrols")
        columnList(1).Add("50")
        columnList(1).Add("system.int32")
        columnList(1).Add("Number of Enrolments")
        columnList(1).Add("True")

        columnList(2).Add("LearningAimRef")
        columnList(2).Add("35")
        columnList(2).Add("system.string")
        columnList(2).Add("Learning Aim")
        columnList(2).Add("True")

        columnList(3).Add("LearningAimTitle")
        columnList(3).Add("100")
        columnList(3).Add("system.string")
        columnList(3).Add("Learning Aim Title")
        columnList(3).Add("True")

        columnList(4).Add("CourseCode")
        columnList(4).Add("35")
        columnList(4).Add("system.string")
        columnList(4).Add("Course Code")
        columnList(4).Add("True")

        columnList(5).Add("CourseTitle")
        columnList(5).Add("100")
        columnList(5).Add("system.string")
        columnList(5).Add("Course Title")
        columnList(5).Add("True")

        columnList(6).Add("VAType")
        columnList(6).Add("20")
        columnList(6).Add("system.string")
        columnList(6).Add("VA Type")
        columnList(6).Add("True")

        columnList(7).Add("NVQLevel")
        columnList(7).Add("20")
        columnList(7).Add("system.string")
        columnList(7).Add("NVQ Level")
        columnList(7).Add("True")

        ' This is the only entry in the enrolment grade lists that carries the grade as a value
        ' rather than a count.
        columnList(8).Add("EnrolmentGrade")
        columnList(8).Add("20")
        columnList(8).Add("system.string")
        columnList(8).Add("Enrolment Grade")
        columnList(8).Add("True")

        Return columnList
    End Function
#End Region


#Region "STATS - InYearGrade Summary"

    ''' <summary>
    ''' Returns a new seven-entry list on each read.
    ''' </summary>
    Public ReadOnly Property Stats_InYearGradeSummaryColumnList() As List(Of List(Of String))
        Get
            Return Stats_InYearGradeSummaryColumnArrayList()
        End Get
    End Property

    ''' <summary>
    ''' Seven entries. InYearPoint at index 1 is int32 and comes before VAType. CountEnrols is
    ''' followed by three int32 sums for mapped, unmapped and missing enrolments.
    ''' </summary>
    Private Function Stats_InYearGradeSummaryColumnArrayList() As List(Of List(Of String))
        Dim columnList As New List(Of List(Of String))

        ' 0 To 6 creates seven inner lists for indexes 0 to 6.
        For index = 0 To 6
            columnList.Add(New List(Of String))
        Next

        columnList(0).Add("ID")
        columnList(0).Add("1")
        columnList(0).Add("system.int32")
        columnList(0).Add("ID")
        columnList(0).Add("False")

        columnList(1).Add("InYearPoint")
        columnList(1).Add("50")
        columnList(1).Add("system.int32")
        columnList(1).Add("InYear Point")
        columnList(1).Add("True")

        columnList(2).Add("VAType")
        columnList(2).Add("50")
        columnList(2).Add("system.string")
        columnList(2).Add("VA Type")
        columnList(2).Add("True")

        columnList(3).Add("CountEnrols")
        columnList(3).Add("50")
        columnList(3).Add("system.int32")
        columnList(3).Add("Number of Enrolments")
        columnList(3).Add("True")

        columnList(4).Add("SumMapped")
        columnList(4).Add("50")
        columnList(4).Add("system.int32")
        columnList(4).Add("Num Enrols Mapped")
        columnList(4).Add("True")

        columnList(5).Add("SumUnMapped")
        columnList(5).Add("50")
        columnList(5).Add("system.int32")
        columnList(5).Add("Num Enrols Unmapped")
        columnList(5).Add("True")

        columnList(6).Add("SumMissing")
        columnList(6).Add("50")
        columnList(6).Add("system.int32")
        columnList(6).Add("Num Enrols Missing")
        columnList(6).Add("True")
        Return columnList
    End Function

#End Region

#Region "STATS - InYearGrade Grouped by Learning Aim"

    ''' <summary>
    ''' Returns a new twelve-entry list on each read.
    ''' </summary>
    Public ReadOnly Property Stats_InYearGradesGroupedByLearningAimColumnList() As List(Of List(Of String))
        Get
            Return sp_Stats_InYearGradesGroupedByLearningAimColumnArrayList()
        End Get
    End Property

    ''' <summary>
    ''' Twelve entries. Its numbers are 30, 40 and 80 where the enrolment grade lists use 20, 35 and
    ''' 100, and its three Sum counts sit at the end, indexes 9 to 11. The two caption spellings
    ''' "UnMapped" here and "Unmapped" in the summary list belong to the same field, SumUnMapped.
    ''' </summary>
    Private Function sp_Stats_InYearGradesGroupedByLearningAimColumnArrayList() As List(Of List(Of String))
        Dim columnList As New List(Of List(Of String))

        ' 0 To 11 creates twelve inner lists.
        For index = 0 To 11
            columnList.Add(New List(Of String))
        Next

        columnList(0).Add("ID")
        columnList(0).Add("1")
        columnList(0).Add("system.int32")
        columnList(0).Add("ID")
        columnList(0).Add("False")

        columnList(1).Add("InYearPoint")
        columnList(1).Add("50")
        columnList(1).Add("system.int32")
        columnList(1).Add("InYear Point")
        columnList(1).Add("True")

        columnList(2).Add("CountEnrols")
        columnList(2).Add("30")
        columnList(2).Add("system.int32")
        columnList(2).Add("Number Enrols")
        columnList(2).Add("True")

        columnList(3).Add("LearningAimRef")
        columnList(3).Add("40")
        columnList(3).Add("system.string")
        columnList(3).Add("Learning Aim")
        columnList(3).Add("True")

        columnList(4).Add("LearningAimTitle")
        columnList(4).Add("80")
        columnList(4).Add("system.string")
        columnList(4).Add("Learning Aim Title")
        columnList(4).Add("True")

        columnList(5).Add("CourseCode")
        columnList(5).Add("40")
        columnList(5).Add("system.string")
        columnList(5).Add("Course Code")
        columnList(5).Add("True")

        columnList(6).Add("CourseTitle")
        columnList(6).Add("80")
        columnList(6).Add("system.string")
        columnList(6).Add("Course Title")
        columnList(6).Add("True")

        columnList(7).Add("VAType")
        columnList(7).Add("30")
        columnList(7).Add("system.string")
        columnList(7).Add("VA Type")
        columnList(7).Add("True")

        columnList(8).Add("NVQLevel")
        columnList(8).Add("30")
        columnList(8).Add("system.string")
        columnList(8).Add("NVQ Level")
        columnList(8).Add("True")

        columnList(9).Add("SumMapped")
        columnList(9).Add("50")
        columnList(9).Add("system.int32")
        columnList(9).Add("Num Enrols Mapped")
        columnList(9).Add("True")

        columnList(10).Add("SumUnMapped")
        columnList(10).Add("50")
        columnList(10).Add("system.int32")
        columnList(10).Add("Num Enrols UnMapped")
        columnList(10).Add("True")

        columnList(11).Add("SumMissing")
        columnList(11).Add("50")
        columnList(11).Add("system.int32")
        columnList(11).Add("Num Enrols Missing")
        columnList(11).Add("True")


        Return columnList
    End Function

#End Region

#Region "STATS - InYearGrade Unmapped"

    ''' <summary>
    ''' Returns a new eleven-entry list on each read.
    ''' </summary>
    Public ReadOnly Property Stats_InYearGradesUnmappedColumnList() As List(Of List(Of String))
        Get
            Return sp_Stats_InYearGradesUnmappedColumnArrayList()
        End Get
    End Property

    ''' <summary>
    ''' Eleven entries, 0 to 10. It has the same opening fields as the grouped in-year list but ends
    ''' with the Grade and SuggestedGrades string entries instead of the three Sum counts.
    ''' CountofEnrols has number 20, the smallest count number in the in-year lists.
    ''' </summary>
    Private Function sp_Stats_InYearGradesUnmappedColumnArrayList() As List(Of List(Of String))
        Dim columnList As New List(Of List(Of String))

        ' 0 To 10 gives eleven inner lists; adding a column at index 11 also needs the bound
        ' raised to 11.
        For index = 0 To 10
            columnList.Add(New List(Of String))
        Next

        columnList(0).Add("ID")
        columnList(0).Add("1")
        columnList(0).Add("system.int32")
        columnList(0).Add("ID")
        columnList(0).Add("False")

        columnList(1).Add("InYearPoint")
        columnList(1).Add("30")
        columnList(1).Add("system.int32")
        columnList(1).Add("InYear Point")
        columnList(1).Add("True")

        columnList(2).Add("CountofEnrols")
        columnList(2).Add("20")
        columnList(2).Add("system.int32")
        columnList(2).Add("Number Enrols")
        columnList(2).Add("True")

        columnList(3).Add("LearningAimRef")
        columnList(3).Add("30")
        columnList(3).Add("system.string")
        columnList(3).Add("Learning Aim")
        columnList(3).Add("True")

        columnList(4).Add("LearningAimTitle")
        columnList(4).Add("80")
        columnList(4).Add("system.string")
        columnList(4).Add("Learning Aim Title")
        columnList(4).Add("True")

        columnList(5).Add("CourseCode")
        columnList(5).Add("30")
        columnList(5).Add("system.string")
        columnList(5).Add("Course Code")
        columnList(5).Add("True")

        columnList(6).Add("CourseTitle")
        columnList(6).Add("80")
        columnList(6).Add("system.string")
        columnList(6).Add("Course Title")
        columnList(6).Add("True")

        columnList(7).Add("VAType")
        columnList(7).Add("30")
        columnList(7).Add("system.string")
        columnList(7).Add("VA Type")
        columnList(7).Add("True")

        columnList(8).Add("NVQLevel")
        columnList(8).Add("20")
        columnList(8).Add("system.string")
        columnList(8).Add("NVQ Level")
        columnList(8).Add("True")

        columnList(9).Add("Grade")
        columnList(9).Add("30")
        columnList(9).Add("system.string")
        columnList(9).Add("Grade")
        columnList(9).Add("True")

        ' SuggestedGrades uses 75, the largest number in this list after the two title fields at
        ' 80.
        columnList(10).Add("SuggestedGrades")
        columnList(10).Add("75")
        columnList(10).Add("system.string")
        columnList(10).Add("Suggested Grades")
        columnList(10).Add("True")

        Return columnList
    End Function
#End Region

    ''' <summary>
    ''' Builds a new 21-entry student list on each read.
    ''' </summary>
    Public ReadOnly Property StudentColumnList() As List(Of List(Of String))
        Get
            Return StudentColumnArrayList()
        End Get
    End Property

    ''' <summary>
    ''' Twenty-one entries, 0 to 20. This list has the widest range of types: string, int32,
    ''' datetime, boolean and decimal. Its numbers are small, 8 to 15, apart from 1 for ID, compared
    ''' with 20 to 100 in the statistics lists.
    ''' </summary>
    Private Function StudentColumnArrayList() As List(Of List(Of String))
        Dim columnList As New List(Of List(Of String))

        ' 0 To 20 gives 21 inner lists. A new column goes at index 21 with the bound raised to 21.
        For index = 0 To 20
            columnList.Add(New List(Of String))
        Next

        columnList(0).Add("ID")
        columnList(0).Add("1")
        columnList(0).Add("system.int32")
        columnList(0).Add("ID")
        columnList(0).Add("False")

        columnList(1).Add("StudentRef")
        columnList(1).Add("12")
        columnList(1).Add("system.string")
        columnList(1).Add("Student Ref")
        columnList(1).Add("True")

        ' AcademicYearID is typed as system.string even though its name ends in ID, unlike
        ' EthnicityID, which is int32.
        columnList(2).Add("AcademicYearID")
        columnList(2).Add("12")
        columnList(2).Add("system.string")
        columnList(2).Add("Academic Year ID")
        columnList(2).Add("True")

        columnList(3).Add("Surname")
        columnList(3).Add("15")
        columnList(3).Add("system.string")
        columnList(3).Add("Surname")
        columnList(3).Add("True")

        columnList(4).Add("Forenames")
        columnList(4).Add("15")
        columnList(4).Add("system.string")
        columnList(4).Add("Forenames")
        columnList(4).Add("True")

        ' DOB and UserDefinedDate are the two system.datetime entries in this list.
        columnList(5).Add("DOB")
        columnList(5).Add("12")
        columnList(5).Add("system.datetime")
        columnList(5).Add("Date of Birth")
        columnList(5).Add("True")

        columnList(6).Add("EthnicityID")
        columnList(6).Add("10")
        columnList(6).Add("system.int32")
        columnList(6).Add("Ethnic Group ID")
        columnList(6).Add("True")

        columnList(7).Add("Gender")
        columnList(7).Add("8")
        columnList(7).Add("system.string")
        columnList(7).Add("Gender")
        columnList(7).Add("True")

        ' FreeSchoolMeal is the only system.boolean entry in any list here, and it shares the
        ' smallest number, 8, with Gender.
        columnList(8).Add("FreeSchoolMeal")
        columnList(8).Add("8")
        columnList(8).Add("system.boolean")
        columnList(8).Add("Free School Meal")
        columnList(8).Add("True")

        columnList(9).Add("TutorGroupCode")
        columnList(9).Add("15")
        columnList(9).Add("system.string")
        columnList(9).Add("Tutor Group Code")
        columnList(9).Add("True")

        ' The user-defined fields use their field name unchanged as the caption, where other
        ' entries use spaced words.
        columnList(10).Add("UserDefinedString1")
        columnList(10).Add("15")
        columnList(10).Add("system.string")
        columnList(10).Add("UserDefinedString1")
        columnList(10).Add("True")

        columnList(11).Add("UserDefinedString2")
        columnList(11).Add("15")
        columnList(11).Add("system.string")
        columnList(11).Add("UserDefinedString2")
        columnList(11).Add("True")

        columnList(12).Add("UserDefinedString3")
        columnList(12).Add("15")
        columnList(12).Add("system.string")
        columnList(12).Add("UserDefinedString3")
        columnList(12).Add("True")

        columnList(13).Add("UserDefinedString4")
        columnList(13).Add("15")
        columnList(13).Add("system.string")
        columnList(13).Add("UserDefinedString4")
        columnList(13).Add("True")

        ' UserDefinedNumber and UserDefinedNumber2 are the only system.decimal entries in any list
        ' here.
        columnList(14).Add("UserDefinedNumber")
        columnList(14).Add("15")
        columnList(14).Add("system.decimal")
        columnList(14).Add("UserDefinedNumber")
        columnList(14).Add("True")

        columnList(15).Add("UserDefinedDate")
        columnList(15).Add("15")
        columnList(15).Add("system.datetime")
        columnList(15).Add("UserDefinedDate")
        columnList(15).Add("True")

        ' UserDefinedString5 to 8 and UserDefinedNumber2 come after UserDefinedDate. Column order
        ' follows the index, not the numbering inside the names.
        columnList(16).Add("UserDefinedString5")
        columnList(16).Add("15")
        columnList(16).Add("system.string")
        columnList(16).Add("UserDefinedString5")
        columnList(16).Add("True")

        columnList(17).Add("UserDefinedString6")
        columnList(17).Add("15")
        columnList(17).Add("system.string")
        columnList(17).Add("UserDefinedString6")
        columnList(17).Add("True")

        columnList(18).Add("UserDefinedString7")
        columnList(18).Add("15")
        columnList(18).Add("system.string")
        columnList(18).Add("UserDefinedString7")
        columnList(18).Add("True")

        columnList(19).Add("UserDefinedString8")
        columnList(19).Add("15")
        columnList(19).Add("system.string")
        columnList(19).Add("UserDefinedString8")
        columnList(19).Add("True")

        columnList(20).Add("UserDefinedNumber2")
        columnList(20).Add("15")
        columnList(20).Add("system.decimal")
        columnList(20).Add("UserDefinedNumber2")
        columnList(20).Add("True")

        Return columnList
    End Function

    ''' <summary>
    ''' Like the other properties, it calls its builder on each read and returns that result
    ''' directly, with no caching.
    ''' </summary>
    Public ReadOnly Property vStudentEnrolmentColumnList() As List(Of List(Of String))
        Get
            Return vStudentEnrolmentColumnArrayList()
        End Get
    End Property


End Class
