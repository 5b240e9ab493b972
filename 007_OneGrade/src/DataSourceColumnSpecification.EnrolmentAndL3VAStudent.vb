' Builds column specifications for a set of data views, with each view's columns returned as a
' list of per-column string lists. Each public read-only property calls its matching private
' builder and returns the result. The builder creates the outer list with a fixed number of empty
' inner lists, fills each inner list with five strings in a fixed order (column name, size,
' lowercase type name, caption, True/False display flag), and returns it. Nothing is cached or
' held in a field, so every property read yields a new structure that the caller may change
' without affecting later reads. The slot count must be set before filling, because columns are
' addressed by index rather than appended.
Partial Public Class DataSourceColumnSpecification

    ''' <summary>
    ''' List of columns in tvStudent_VA_Enrolment_GroupedByCourse
    ''' </summary>
    ''' <returns></returns>
    Private Function vEnrolment_GroupedByCourseColumnArrayList() As List(Of List(Of String))

        ''<summary>Create new generic list</summary>
        Dim ColumnArraylist As New List(Of List(Of String))

        ''<summary>Loop thru array list and add new generic list items so it can sub-fill the array</summary>
        For iListinsert = 0 To 20
            ' The loop bound is inclusive, so 0 To 20 creates 21 empty inner lists, one for each
            ' index from 0 through 20 used below. Adding a column at index 21 without raising the
            ' bound would throw ArgumentOutOfRangeException, and lowering the bound would fail the
            ' same way on the last entries.
            ColumnArraylist.Add(New List(Of String))
        Next

        ''<remarks>add columns to list</remarks>
        ColumnArraylist(0).Add("ID")
        ' Every inner list in this file receives its five values in this same order, so reordering
        ' the Add calls for one column would change the meaning of its values for anything that
        ' reads them by position.
        ColumnArraylist(0).Add("1")                            ''Column size
        ColumnArraylist(0).Add("system.int32")                 ''Column var type
        ColumnArraylist(0).Add("ID")                           ''Display name
        ColumnArraylist(0).Add("False")                        'Display in the temptable

        ' The first value is the source column name and the fourth is the caption; for this column
        ' they differ only in spacing.
        ColumnArraylist(1).Add("AcademicYearID")
        ColumnArraylist(1).Add("20")
        ColumnArraylist(1).Add("system.string")
        ColumnArraylist(1).Add("Academic Year ID")
        ColumnArraylist(1).Add("True")

        ColumnArraylist(2).Add("LearningAimRef")
        ColumnArraylist(2).Add("20")
        ColumnArraylist(2).Add("system.string")
        ColumnArraylist(2).Add("Learning Aim Ref")
        ColumnArraylist(2).Add("True")

        ' The caption Title belongs to LearningAimRefTitle, while the column actually named Title,
        ' at index 6, is captioned Course Title, so names and captions must not be mixed up when
        ' matching columns.
        ColumnArraylist(3).Add("LearningAimRefTitle")
        ColumnArraylist(3).Add("50")
        ColumnArraylist(3).Add("system.string")
        ColumnArraylist(3).Add("Title")
        ColumnArraylist(3).Add("True")

        ColumnArraylist(4).Add("NotionalNVQLevel")
        ColumnArraylist(4).Add("10")
        ColumnArraylist(4).Add("system.string")
        ColumnArraylist(4).Add("Level")
        ColumnArraylist(4).Add("True")

        ColumnArraylist(5).Add("CourseCode")
        ColumnArraylist(5).Add("20")
        ColumnArraylist(5).Add("system.string")
        ColumnArraylist(5).Add("Course Code")
        ColumnArraylist(5).Add("True")

        ColumnArraylist(6).Add("Title")
        ColumnArraylist(6).Add("30")
        ColumnArraylist(6).Add("system.string")
        ColumnArraylist(6).Add("Course Title")
        ColumnArraylist(6).Add("True")

        ColumnArraylist(7).Add("WholeQualID")
        ColumnArraylist(7).Add("25")
        ColumnArraylist(7).Add("system.string")
        ColumnArraylist(7).Add("Whole Qual ID (L3VA)")
        ColumnArraylist(7).Add("True")

        ' CA_LearningAimRef and WholeQualID, just above, are both sized 25, which is wider than
        ' the other code columns here, all sized 20.
        ColumnArraylist(8).Add("CA_LearningAimRef")
        ColumnArraylist(8).Add("25")
        ColumnArraylist(8).Add("system.string")
        ColumnArraylist(8).Add("CA Mapped Learning Aim")
        ColumnArraylist(8).Add("True")

        ColumnArraylist(9).Add("VAScope")
        ColumnArraylist(9).Add("20")
        ColumnArraylist(9).Add("system.string")
        ColumnArraylist(9).Add("VA")
        ColumnArraylist(9).Add("True")

        ColumnArraylist(10).Add("EnrolLAimInScope")
        ColumnArraylist(10).Add("20")
        ColumnArraylist(10).Add("system.string")
        ColumnArraylist(10).Add("Enrol LAim In Scope")
        ColumnArraylist(10).Add("True")

        ' Size is typed system.decimal, so it can hold fractional values, unlike the integer-typed
        ' ID. Type names are written in lowercase throughout this file, and whatever reads them
        ' sees them in that form.
        ColumnArraylist(11).Add("Size")
        ColumnArraylist(11).Add("20")
        ColumnArraylist(11).Add("system.decimal")
        ColumnArraylist(11).Add("Size")
        ColumnArraylist(11).Add("True")

        ' The three mapping-status columns at indexes 12 to 14 are strings, each sized 20, and
        ' their captions are phrased as questions.
        ColumnArraylist(12).Add("IsQualMapped")
        ColumnArraylist(12).Add("20")
        ColumnArraylist(12).Add("system.string")
        ColumnArraylist(12).Add("Is Mapped?")
        ColumnArraylist(12).Add("True")

        ColumnArraylist(13).Add("IsQualMappedManually")
        ColumnArraylist(13).Add("20")
        ColumnArraylist(13).Add("system.string")
        ColumnArraylist(13).Add("Is Mapped Manually?")
        ColumnArraylist(13).Add("True")

        ColumnArraylist(14).Add("AllGradesMapped")
        ColumnArraylist(14).Add("20")
        ColumnArraylist(14).Add("system.string")
        ColumnArraylist(14).Add("Are all Grades Mapped?")
        ColumnArraylist(14).Add("True")

        ColumnArraylist(15).Add("VAType")
        ColumnArraylist(15).Add("20")
        ColumnArraylist(15).Add("system.string")
        ColumnArraylist(15).Add("VA Type")
        ColumnArraylist(15).Add("True")

        ColumnArraylist(16).Add("MappingInfo")
        ColumnArraylist(16).Add("20")
        ColumnArraylist(16).Add("system.string")
        ColumnArraylist(16).Add("Map Info")
        ColumnArraylist(16).Add("True")

        ColumnArraylist(17).Add("OfqualGradingScale")
        ColumnArraylist(17).Add("20")
        ColumnArraylist(17).Add("system.string")
        ColumnArraylist(17).Add("Ofqual Grading Scale")
        ColumnArraylist(17).Add("True")

        ' OfqualGLH is typed system.int32, while OfqualSize next to it is system.decimal, the same
        ' type as Size at index 11.
        ColumnArraylist(18).Add("OfqualGLH")
        ColumnArraylist(18).Add("20")
        ColumnArraylist(18).Add("system.int32")
        ColumnArraylist(18).Add("Ofqual GLH")
        ColumnArraylist(18).Add("True")

        ColumnArraylist(19).Add("OfqualSize")
        ColumnArraylist(19).Add("20")
        ColumnArraylist(19).Add("system.decimal")
        ColumnArraylist(19).Add("Ofqual Size")
        ColumnArraylist(19).Add("True")

        ' NumEnrol is the last entry, at index 20, which equals the loop's upper bound, so adding
        ' a column here needs both a new index and a raised bound.
        ColumnArraylist(20).Add("NumEnrol")
        ColumnArraylist(20).Add("20")
        ColumnArraylist(20).Add("system.int32")
        ColumnArraylist(20).Add("Num Enrols")
        ColumnArraylist(20).Add("True")

        ' Returns 21 inner lists of five strings each, built fresh on this call and not kept
        ' anywhere.
        Return ColumnArraylist
    End Function

    ''' <summary>
    ''' List of columns in VA Mapping List of quals available to map to column list with addition of average grade
    ''' </summary>
    ''' <returns></returns>
    Public ReadOnly Property vVAMapping_ListofQualsAvailabletoMaptoColumnList() As List(Of List(Of String))
        Get
            ' Each read of the property runs the builder again, so two reads return separate lists
            ' and a change to one does not show in the other.
            Return vVAMapping_ListofQualsAvailabletoMaptoColumnArrayList()
        End Get

    End Property
    ''' <summary>
    ''' Builds the 15-entry specification, indexes 0 through 14, for qualifications available for
    ''' mapping, ending with an average-grade column at 13 and a case-count column at 14.
    ''' </summary>
    Private Function vVAMapping_ListofQualsAvailabletoMaptoColumnArrayList() As List(Of List(Of String))

        ''<summary>Create new generic list</summary>
        Dim ColumnArraylist As New List(Of List(Of String))

        ''<summary>Loop thru array list and add new generic list items so it can sub-fill the array</summary>
        For iListinsert = 0 To 14
            ' 0 To 14 is inclusive, giving exactly 15 slots for the indexes filled below.
            ColumnArraylist.Add(New List(Of String))
        Next

        ''<remarks>add columns to list</remarks>
        ColumnArraylist(0).Add("ID")
        ColumnArraylist(0).Add("1")                            ''Column size
        ColumnArraylist(0).Add("system.int32")                 ''Column var type
        ColumnArraylist(0).Add("ID")                           ''Display name
        ColumnArraylist(0).Add("False")                        'Display in the temptable

        ColumnArraylist(1).Add("VAType")
        ColumnArraylist(1).Add("10")
        ColumnArraylist(1).Add("system.string")
        ColumnArraylist(1).Add("VA Type")
        ColumnArraylist(1).Add("True")

        ColumnArraylist(2).Add("NVQLevel")
        ColumnArraylist(2).Add("10")
        ColumnArraylist(2).Add("system.string")
        ColumnArraylist(2).Add("NVQ Level")
        ColumnArraylist(2).Add("True")

        ColumnArraylist(3).Add("QualCode")
        ColumnArraylist(3).Add("20")
        ColumnArraylist(3).Add("system.string")
        ColumnArraylist(3).Add("Qual Code")
        ColumnArraylist(3).Add("True")

        ColumnArraylist(4).Add("QualificationDescription")
        ColumnArraylist(4).Add("40")
        ColumnArraylist(4).Add("system.string")
        ColumnArraylist(4).Add("Description")
        ColumnArraylist(4).Add("True")

        ColumnArraylist(5).Add("Size")
        ColumnArraylist(5).Add("10")
        ColumnArraylist(5).Add("system.decimal")
        ColumnArraylist(5).Add("Size")
        ColumnArraylist(5).Add("True")

        ColumnArraylist(6).Add("Equivalence")
        ColumnArraylist(6).Add("10")
        ColumnArraylist(6).Add("system.string")
        ' The caption contains a hyphen followed by a space, and it is stored exactly as written.
        ColumnArraylist(6).Add("Equiv- alence")
        ColumnArraylist(6).Add("True")

        ' DC holds the code and DCName at index 8 holds its name; both are strings, sized 10 and
        ' 20.
        ColumnArraylist(7).Add("DC")
        ColumnArraylist(7).Add("10")
        ColumnArraylist(7).Add("system.string")
        ColumnArraylist(7).Add("DC")
        ColumnArraylist(7).Add("True")

        ColumnArraylist(8).Add("DCName")
        ColumnArraylist(8).Add("20")
        ColumnArraylist(8).Add("system.string")
        ColumnArraylist(8).Add("DC Name")
        ColumnArraylist(8).Add("True")

        ' Two grade-range columns are kept: GradeRange, captioned Grade Range, and
        ' GradeRange_Long, captioned Grades. Both are 30 wide and both are shown.
        ColumnArraylist(9).Add("GradeRange")
        ColumnArraylist(9).Add("30")
        ColumnArraylist(9).Add("system.string")
        ColumnArraylist(9).Add("Grade Range")
        ColumnArraylist(9).Add("True")

        ColumnArraylist(10).Add("GradeRange_Long")
        ColumnArraylist(10).Add("30")
        ColumnArraylist(10).Add("system.string")
        ColumnArraylist(10).Add("Grades")
        ColumnArraylist(10).Add("True")

        ColumnArraylist(11).Add("CohortName")
        ColumnArraylist(11).Add("20")
        ColumnArraylist(11).Add("system.string")
        ColumnArraylist(11).Add("Cohort Name")
        ColumnArraylist(11).Add("True")

        ColumnArraylist(12).Add("LatestNationalDataAcYr")
        ColumnArraylist(12).Add("12")
        ColumnArraylist(12).Add("system.string")
        ColumnArraylist(12).Add("Latest Data")
        ColumnArraylist(12).Add("True")

        ' Apart from ID, AverageGrade is the only integer-typed column in this specification, and
        ' users see it under the caption CA Avg Grade.
        ColumnArraylist(13).Add("AverageGrade")
        ColumnArraylist(13).Add("12")
        ColumnArraylist(13).Add("system.int32")
        ColumnArraylist(13).Add("CA Avg Grade")
        ColumnArraylist(13).Add("True")

        ' LatestNationalDataAcYr_NoCases is typed system.string even though its caption is Num
        ' Cases, so its values are carried as text.
        ColumnArraylist(14).Add("LatestNationalDataAcYr_NoCases")
        ColumnArraylist(14).Add("12")
        ColumnArraylist(14).Add("system.string")
        ColumnArraylist(14).Add("Num Cases")
        ColumnArraylist(14).Add("True")

        ' Returns 15 inner lists; every index from 0 to 14 has been filled.
        Return ColumnArraylist
    End Function

    ''' <summary>
    ''' List of columns in VA Mapping List of Grades associated with Enrolments (not qualification data)
    ''' </summary>
    ''' <returns></returns>
    Public ReadOnly Property vVAMapping_ListofEnrolmentGradesColumnList() As List(Of List(Of String))
        Get
            ' Returns a newly built list on every access, with no caching.
            Return vVAMapping_ListofEnrolmentGradesColumnArrayList()
        End Get

    End Property
    ''' <summary>
    ''' Builds the eight-column specification, indexes 0 through 7, for grades taken from enrolments
    ''' rather than from qualification data.
    ''' </summary>
    Private Function vVAMapping_ListofEnrolmentGradesColumnArrayList() As List(Of List(Of String))

        ''<summary>Create new generic list</summary>
        Dim ColumnArraylist As New List(Of List(Of String))

        ''<summary>Loop thru array list and add new generic list items so it can sub-fill the array</summary>
        For iListinsert = 0 To 7
            ' 0 To 7 yields eight slots, the last of which is index 7, used for VAType.
            ColumnArraylist.Add(New List(Of String))
        Next

        ''<remarks>add columns to list</remarks>
        ColumnArraylist(0).Add("ID")
        ColumnArraylist(0).Add("1")                            ''Column size
        ColumnArraylist(0).Add("system.int32")                 ''Column var type
        ColumnArraylist(0).Add("ID")                           ''Display name
        ColumnArraylist(0).Add("False")                        'Display in the temptable

        ColumnArraylist(1).Add("AcademicYearID")
        ColumnArraylist(1).Add("10")
        ColumnArraylist(1).Add("system.string")
        ColumnArraylist(1).Add("Academic Year")
        ColumnArraylist(1).Add("True")

        ColumnArraylist(2).Add("LearningAimRef")
        ColumnArraylist(2).Add("20")
        ColumnArraylist(2).Add("system.string")
        ColumnArraylist(2).Add("Learning Aim Ref")
        ColumnArraylist(2).Add("True")

        ' EnrolmentGrade and OriginalGrade, at index 6, are separate columns, and both use their
        ' field names unchanged as captions.
        ColumnArraylist(3).Add("EnrolmentGrade")
        ColumnArraylist(3).Add("15")
        ColumnArraylist(3).Add("system.string")
        ColumnArraylist(3).Add("EnrolmentGrade")
        ColumnArraylist(3).Add("True")

        ' CountOfEnrolmentGrade is declared as system.string, so by this specification it is text
        ' rather than a number.
        ColumnArraylist(4).Add("CountOfEnrolmentGrade")
        ColumnArraylist(4).Add("15")
        ColumnArraylist(4).Add("system.string")
        ColumnArraylist(4).Add("Count Of Enrolment Grade")
        ColumnArraylist(4).Add("True")

        ' LookupGrade is shown under the caption Valid?, so here the name and the caption differ
        ' in wording, not only in spacing.
        ColumnArraylist(5).Add("LookupGrade")
        ColumnArraylist(5).Add("10")
        ColumnArraylist(5).Add("system.string")
        ColumnArraylist(5).Add("Valid?")
        ColumnArraylist(5).Add("True")

        ColumnArraylist(6).Add("OriginalGrade")
        ColumnArraylist(6).Add("15")
        ColumnArraylist(6).Add("system.string")
        ColumnArraylist(6).Add("OriginalGrade")
        ColumnArraylist(6).Add("True")

        ColumnArraylist(7).Add("VAType")
        ColumnArraylist(7).Add("20")
        ColumnArraylist(7).Add("system.string")
        ColumnArraylist(7).Add("VA Type")
        ColumnArraylist(7).Add("True")

        ' Returns eight inner lists of five strings each.
        Return ColumnArraylist
    End Function

    ''' <summary>
    ''' List of columns in tvEnrolment_QualificationLAim
    ''' </summary>
    ''' <returns></returns>
    Public ReadOnly Property vEnrolment_QualificationLAimColumnList() As List(Of List(Of String))
        Get
            ' Builds a new seven-column list on each read of this property.
            Return vEnrolment_QualificationLAimColumnArrayList()
        End Get

    End Property
    ''' <summary>
    ''' Builds the seven-column specification for qualification learning aims, sizing the outer list
    ''' with a collection initializer instead of a loop. The initializer must hold one New List(Of
    ''' String) for each index used, so its seven items cover indexes 0 through 6.
    ''' </summary>
    Private Function vEnrolment_QualificationLAimColumnArrayList() As List(Of List(Of String))

        ''<summary>Create new generic list</summary>
        Dim ColumnArraylist As New List(Of List(Of String)) From {
            New List(Of String),
            New List(Of String),
            New List(Of String),
            New List(Of String),
            New List(Of String),
            New List(Of String),
            New List(Of String)
        }  '7

        ''<remarks>add columns to list</remarks>
        ColumnArraylist(0).Add("ID")
        ColumnArraylist(0).Add("1")                            ''Column size
        ColumnArraylist(0).Add("system.int32")                 ''Column var type
        ColumnArraylist(0).Add("ID")                           ''Display name
        ColumnArraylist(0).Add("False")                        'Display in the temptable

        ColumnArraylist(1).Add("WholeQualID")
        ColumnArraylist(1).Add("20")
        ColumnArraylist(1).Add("system.string")
        ColumnArraylist(1).Add("Whole Qual ID")
        ColumnArraylist(1).Add("True")

        ColumnArraylist(2).Add("QualificationDescription")
        ColumnArraylist(2).Add("70")
        ColumnArraylist(2).Add("system.string")
        ColumnArraylist(2).Add("Qualification Description")
        ColumnArraylist(2).Add("True")

        ColumnArraylist(3).Add("CohortName")
        ColumnArraylist(3).Add("12")
        ColumnArraylist(3).Add("system.string")
        ColumnArraylist(3).Add("Cohort Name")
        ColumnArraylist(3).Add("True")

        ColumnArraylist(4).Add("Size")
        ColumnArraylist(4).Add("10")
        ColumnArraylist(4).Add("system.decimal")
        ColumnArraylist(4).Add("Size")
        ColumnArraylist(4).Add("True")

        ' AcademicYearID is flagged False, so it stays in the specification but is not shown, and
        ' its caption is the raw field name.
        ColumnArraylist(5).Add("AcademicYearID")
        ColumnArraylist(5).Add("10")
        ColumnArraylist(5).Add("system.string")
        ColumnArraylist(5).Add("AcademicYearID")
        ColumnArraylist(5).Add("False")

        ' LatestL3VANationalAcYr is captioned Latest National Data and takes the last slot, index
        ' 6.
        ColumnArraylist(6).Add("LatestL3VANationalAcYr")
        ColumnArraylist(6).Add("10")
        ColumnArraylist(6).Add("system.string")
        ColumnArraylist(6).Add("Latest National Data")
        ColumnArraylist(6).Add("True")

        ' Returns seven inner lists.
        Return ColumnArraylist
    End Function

    ''' <summary>
    ''' List of columns in tvCourse_Grouping
    ''' </summary>
    ''' <returns></returns>
    Public ReadOnly Property CourseColumnList() As List(Of List(Of String))
        Get
            ' Rebuilds the course column list on each read.
            Return CourseColumnArrayList()
        End Get

    End Property
    ''' <summary>
    ''' Builds an eight-column specification for course grouping, where the eight initializer items
    ''' make indexes 0 through 7 valid.
    ''' </summary>
    Private Function CourseColumnArrayList() As List(Of List(Of String))

        ''<summary>Create new generic list</summary>
        Dim ColumnArraylist As New List(Of List(Of String)) From {
            New List(Of String),
            New List(Of String),
            New List(Of String),
            New List(Of String),
            New List(Of String),
            New List(Of String),
            New List(Of String),
            New List(Of String)
        }   '8

        ''<remarks>add columns to list</remarks>
        ColumnArraylist(0).Add("ID")
        ColumnArraylist(0).Add("1")                            ''Column size
        ColumnArraylist(0).Add("system.int32")                 ''Column var type
        ColumnArraylist(0).Add("ID")                           ''Display name
        ColumnArraylist(0).Add("False")                        'Display in the temptable

        ColumnArraylist(1).Add("AcademicYearID")
        ColumnArraylist(1).Add("15")
        ColumnArraylist(1).Add("system.string")
        ColumnArraylist(1).Add("Academic Year ID")
        ColumnArraylist(1).Add("True")

        ColumnArraylist(2).Add("CourseCode")
        ColumnArraylist(2).Add("15")
        ColumnArraylist(2).Add("system.string")
        ColumnArraylist(2).Add("Course Code")
        ColumnArraylist(2).Add("True")

        ColumnArraylist(3).Add("Title")
        ColumnArraylist(3).Add("30")
        ColumnArraylist(3).Add("system.string")
        ColumnArraylist(3).Add("Title")
        ColumnArraylist(3).Add("True")

        ' The four UserDefinedString columns at indexes 4 to 7 share size 30 and the string type,
        ' use their field names as captions, and are all shown.
        ColumnArraylist(4).Add("UserDefinedString1")
        ColumnArraylist(4).Add("30")
        ColumnArraylist(4).Add("system.string")
        ColumnArraylist(4).Add("UserDefinedString1")
        ColumnArraylist(4).Add("True")

        ColumnArraylist(5).Add("UserDefinedString2")
        ColumnArraylist(5).Add("30")
        ColumnArraylist(5).Add("system.string")
        ColumnArraylist(5).Add("UserDefinedString2")
        ColumnArraylist(5).Add("True")

        ColumnArraylist(6).Add("UserDefinedString3")
        ColumnArraylist(6).Add("30")
        ColumnArraylist(6).Add("system.string")
        ColumnArraylist(6).Add("UserDefinedString3")
        ColumnArraylist(6).Add("True")

        ColumnArraylist(7).Add("UserDefinedString4")
        ColumnArraylist(7).Add("30")
        ColumnArraylist(7).Add("system.string")
        ColumnArraylist(7).Add("UserDefinedString4")
        ColumnArraylist(7).Add("True")

        ' Returns the eight course column entries.
        Return ColumnArraylist
    End Function


    ''' <summary>
    ''' List of columns in tvL3VAStudent
    ''' </summary>
    ''' <returns></returns>
    Public ReadOnly Property vL3VAStudentColumnList() As List(Of List(Of String))
        Get
            ' Every access returns a newly built 30-entry student list.
            Return vL3VAStudentColumnArrayList()
        End Get

    End Property
    ''' <summary>
    ''' Builds the 30-column student specification, which holds each score twice: a 2dp-suffixed
    ''' version that is shown (indexes 11 to 16) and an unsuffixed version that is hidden (indexes
    ''' 23 to 28). Each pair shares the same caption, so only one column with each caption is
    ''' visible.
    ''' </summary>
    Private Function vL3VAStudentColumnArrayList() As List(Of List(Of String))

        ''<summary>Create new generic list</summary>
        Dim ColumnArraylist As New List(Of List(Of String))

        ''<summary>Loop thru array list and add new generic list items so it can sub-fill the array</summary>
        For iListinsert = 0 To 29
            ' 0 To 29 gives 30 slots, the last of which is index 29, used for StudentAcYr.
            ColumnArraylist.Add(New List(Of String))
        Next

        ''<remarks>add columns to list</remarks>
        ColumnArraylist(0).Add("ID")
        ColumnArraylist(0).Add("1")                            ''Column size
        ColumnArraylist(0).Add("system.int32")                 ''Column var type
        ColumnArraylist(0).Add("ID")                           ''Display name
        ColumnArraylist(0).Add("False")                        'Display in the temptable

        ColumnArraylist(1).Add("AcademicYearID")
        ColumnArraylist(1).Add("15")
        ColumnArraylist(1).Add("system.string")
        ColumnArraylist(1).Add("Academic Year ID")
        ColumnArraylist(1).Add("True")

        ColumnArraylist(2).Add("Forenames")
        ColumnArraylist(2).Add("20")
        ColumnArraylist(2).Add("system.string")
        ColumnArraylist(2).Add("Forenames")
        ColumnArraylist(2).Add("True")

        ColumnArraylist(3).Add("Surname")
        ColumnArraylist(3).Add("20")
        ColumnArraylist(3).Add("system.string")
        ColumnArraylist(3).Add("Surname")
        ColumnArraylist(3).Add("True")

        ColumnArraylist(4).Add("Gender")
        ColumnArraylist(4).Add("10")
        ColumnArraylist(4).Add("system.string")
        ColumnArraylist(4).Add("Gender")
        ColumnArraylist(4).Add("True")

        ColumnArraylist(5).Add("QualificationCode")
        ColumnArraylist(5).Add("20")
        ColumnArraylist(5).Add("system.string")
        ColumnArraylist(5).Add("Qualification Code")
        ColumnArraylist(5).Add("True")

        ColumnArraylist(6).Add("QualificationName")
        ColumnArraylist(6).Add("30")
        ColumnArraylist(6).Add("system.string")
        ColumnArraylist(6).Add("Qualification Name")
        ColumnArraylist(6).Add("True")

        ColumnArraylist(7).Add("SubjectCode")
        ColumnArraylist(7).Add("15")
        ColumnArraylist(7).Add("system.string")
        ColumnArraylist(7).Add("Subject Code")
        ColumnArraylist(7).Add("True")

        ColumnArraylist(8).Add("SubjectName")
        ColumnArraylist(8).Add("20")
        ColumnArraylist(8).Add("system.string")
        ColumnArraylist(8).Add("Subject Name")
        ColumnArraylist(8).Add("True")

        ColumnArraylist(9).Add("Size")
        ColumnArraylist(9).Add("10")
        ColumnArraylist(9).Add("system.decimal")
        ColumnArraylist(9).Add("Size")
        ColumnArraylist(9).Add("True")

        ColumnArraylist(10).Add("Cohort")
        ColumnArraylist(10).Add("10")
        ColumnArraylist(10).Add("system.string")
        ColumnArraylist(10).Add("Cohort")
        ColumnArraylist(10).Add("True")

        ' Changing the caption of one of these visible 2dp columns but not its hidden twin below,
        ' or flipping the flags of a pair, would break the one-visible-per-caption pairing, for
        ' example putting two columns captioned Prior Attainment on display.
        ColumnArraylist(11).Add("PriorAttainment2dp")
        ColumnArraylist(11).Add("10")
        ColumnArraylist(11).Add("system.decimal")
        ColumnArraylist(11).Add("Prior Attainment")
        ColumnArraylist(11).Add("True")

        ColumnArraylist(12).Add("PriorAttainmentGCSEOnly2dp")
        ColumnArraylist(12).Add("10")
        ColumnArraylist(12).Add("system.decimal")
        ColumnArraylist(12).Add("Prior Attainment GCSE Only")
        ColumnArraylist(12).Add("True")

        ColumnArraylist(13).Add("PriorAttainmentAll2dp")
        ColumnArraylist(13).Add("10")
        ColumnArraylist(13).Add("system.decimal")
        ColumnArraylist(13).Add("Prior Attainment All QOE")
        ColumnArraylist(13).Add("True")

        ColumnArraylist(14).Add("EstimatedPoints2dp")
        ColumnArraylist(14).Add("10")
        ColumnArraylist(14).Add("system.decimal")
        ColumnArraylist(14).Add("Estimated Points")
        ColumnArraylist(14).Add("True")

        ColumnArraylist(15).Add("ActualPoints2dp")
        ColumnArraylist(15).Add("10")
        ColumnArraylist(15).Add("system.decimal")
        ColumnArraylist(15).Add("Actual Points")
        ColumnArraylist(15).Add("True")

        ColumnArraylist(16).Add("ValueAddedScore2dp")
        ColumnArraylist(16).Add("10")
        ColumnArraylist(16).Add("system.decimal")
        ColumnArraylist(16).Add("Value Added Score")
        ColumnArraylist(16).Add("True")

        ColumnArraylist(17).Add("DisadvantagedStatus")
        ColumnArraylist(17).Add("10")
        ColumnArraylist(17).Add("system.string")
        ColumnArraylist(17).Add("Disadvantaged Status")
        ColumnArraylist(17).Add("True")

        ColumnArraylist(18).Add("Qualification")
        ColumnArraylist(18).Add("10")
        ColumnArraylist(18).Add("system.string")
        ColumnArraylist(18).Add("Qualification")
        ColumnArraylist(18).Add("True")

        ColumnArraylist(19).Add("StudentRef")
        ColumnArraylist(19).Add("10")
        ColumnArraylist(19).Add("system.string")
        ColumnArraylist(19).Add("Student Ref")
        ColumnArraylist(19).Add("True")

        ' StudentID is an int32 and hidden, whereas StudentRef at index 19 is a string and shown.
        ColumnArraylist(20).Add("StudentID")
        ColumnArraylist(20).Add("10")
        ColumnArraylist(20).Add("system.int32")
        ColumnArraylist(20).Add("Student ID")
        ColumnArraylist(20).Add("False")

        ' ES and ESS are hidden decimals whose captions repeat their names unchanged.
        ColumnArraylist(21).Add("ES")
        ColumnArraylist(21).Add("10")
        ColumnArraylist(21).Add("system.decimal")
        ColumnArraylist(21).Add("ES")
        ColumnArraylist(21).Add("False")

        ColumnArraylist(22).Add("ESS")
        ColumnArraylist(22).Add("10")
        ColumnArraylist(22).Add("system.decimal")
        ColumnArraylist(22).Add("ESS")
        ColumnArraylist(22).Add("False")

        ' From here to index 28, each column is the unsuffixed counterpart of a visible 2dp column
        ' above and is flagged False.
        ColumnArraylist(23).Add("PriorAttainment")
        ColumnArraylist(23).Add("10")
        ColumnArraylist(23).Add("system.decimal")
        ColumnArraylist(23).Add("Prior Attainment")
        ColumnArraylist(23).Add("False")

        ColumnArraylist(24).Add("PriorAttainmentGCSEOnly")
        ColumnArraylist(24).Add("10")
        ColumnArraylist(24).Add("system.decimal")
        ColumnArraylist(24).Add("Prior Attainment GCSE Only")
        ColumnArraylist(24).Add("False")

        ColumnArraylist(25).Add("PriorAttainmentAll")
        ColumnArraylist(25).Add("10")
        ColumnArraylist(25).Add("system.decimal")
        ColumnArraylist(25).Add("Prior Attainment All QOE")
        ColumnArraylist(25).Add("False")

        ColumnArraylist(26).Add("EstimatedPoints")
        ColumnArraylist(26).Add("10")
        ColumnArraylist(26).Add("system.decimal")
        ColumnArraylist(26).Add("Estimated Points")
        ColumnArraylist(26).Add("False")

        ColumnArraylist(27).Add("ActualPoints")
        ColumnArraylist(27).Add("10")
        ColumnArraylist(27).Add("system.decimal")
        ColumnArraylist(27).Add("Actual Points")
        ColumnArraylist(27).Add("False")

        ColumnArraylist(28).Add("ValueAddedScore")
        ColumnArraylist(28).Add("10")
        ColumnArraylist(28).Add("system.decimal")
        ColumnArraylist(28).Add("Value Added Score")
        ColumnArraylist(28).Add("False")

        ' StudentAcYr is the last entry and is visible under the caption Student Ref Ac Yr, so a
        ' shown column follows the hidden block.
        ColumnArraylist(29).Add("StudentAcYr")
        ColumnArraylist(29).Add("10")
        ColumnArraylist(29).Add("system.string")
        ColumnArraylist(29).Add("Student Ref Ac Yr")
        ColumnArraylist(29).Add("True")


        ' Returns 30 inner lists.
        Return ColumnArraylist
    End Function

    ''' <summary>
    ''' List of columns in tvL3VAStudent_Analysis
    ''' </summary>
    ''' <returns></returns>
    Public ReadOnly Property vL3VAStudent_AnalysisColumnList() As List(Of List(Of String))
        Get
            ' Builds the analysis list anew on every read.
            Return vL3VAStudent_AnalysisColumnArrayList()
        End Get

    End Property
    ''' <summary>
    ''' Builds a 28-column analysis specification that holds the same kinds of columns as the
    ''' student list in a different order: the visible 2dp scores come first, at indexes 1 to 6, and
    ''' the hidden unsuffixed scores sit at 17 to 22. Sizes here run from 10 to 150, a wider spread
    ''' than in the other specifications.
    ''' </summary>
    Private Function vL3VAStudent_AnalysisColumnArrayList() As List(Of List(Of String))

        ''<summary>Create new generic list</summary>
        Dim ColumnArraylist As New List(Of List(Of String))

        ''<summary>Loop thru array list and add new generic list items so it can sub-fill the array</summary>
        For iListinsert = 0 To 27
            ' 0 To 27 gives 28 slots, for indexes 0 through 27.
            ColumnArraylist.Add(New List(Of String))
        Next

        ''<remarks>add columns to list</remarks>
        ColumnArraylist(0).Add("ID")
        ColumnArraylist(0).Add("1")                            ''Column size
        ColumnArraylist(0).Add("system.int32")                 ''Column var type
        ColumnArraylist(0).Add("ID")                           ''Display name
        ColumnArraylist(0).Add("False")                        'Display in the temptable

        ColumnArraylist(1).Add("PriorAttainment2dp")
        ColumnArraylist(1).Add("60")
        ColumnArraylist(1).Add("system.decimal")
        ColumnArraylist(1).Add("Prior Attainment")
        ColumnArraylist(1).Add("True")

        ColumnArraylist(2).Add("PriorAttainmentGCSEOnly2dp")
        ColumnArraylist(2).Add("60")
        ColumnArraylist(2).Add("system.decimal")
        ColumnArraylist(2).Add("Prior Attainment GCSE Only")
        ColumnArraylist(2).Add("True")

        ColumnArraylist(3).Add("PriorAttainmentAll2dp")
        ColumnArraylist(3).Add("60")
        ColumnArraylist(3).Add("system.decimal")
        ColumnArraylist(3).Add("Prior Attainment All QOE")
        ColumnArraylist(3).Add("True")

        ColumnArraylist(4).Add("EstimatedPoints2dp")
        ColumnArraylist(4).Add("60")
        ColumnArraylist(4).Add("system.decimal")
        ColumnArraylist(4).Add("Estimated Points")
        ColumnArraylist(4).Add("True")

        ColumnArraylist(5).Add("ActualPoints2dp")
        ColumnArraylist(5).Add("60")
        ColumnArraylist(5).Add("system.decimal")
        ColumnArraylist(5).Add("Actual Points")
        ColumnArraylist(5).Add("True")

        ColumnArraylist(6).Add("ValueAddedScore2dp")
        ColumnArraylist(6).Add("60")
        ColumnArraylist(6).Add("system.decimal")
        ColumnArraylist(6).Add("Value Added Score")
        ColumnArraylist(6).Add("True")

        ColumnArraylist(7).Add("AcademicYearID")
        ColumnArraylist(7).Add("60")
        ColumnArraylist(7).Add("system.string")
        ColumnArraylist(7).Add("Academic Year ID")
        ColumnArraylist(7).Add("True")

        ColumnArraylist(8).Add("Forenames")
        ' Forenames, Surname, QualificationName and SubjectName are sized from 100 to 150, the
        ' largest values in the file, while the hidden columns stay at 10.
        ColumnArraylist(8).Add("100")
        ColumnArraylist(8).Add("system.string")
        ColumnArraylist(8).Add("Forenames")
        ColumnArraylist(8).Add("True")

        ColumnArraylist(9).Add("Surname")
        ColumnArraylist(9).Add("100")
        ColumnArraylist(9).Add("system.string")
        ColumnArraylist(9).Add("Surname")
        ColumnArraylist(9).Add("True")

        ColumnArraylist(10).Add("Gender")
        ColumnArraylist(10).Add("50")
        ColumnArraylist(10).Add("system.string")
        ColumnArraylist(10).Add("Gender")
        ColumnArraylist(10).Add("True")

        ColumnArraylist(11).Add("QualificationCode")
        ColumnArraylist(11).Add("75")
        ColumnArraylist(11).Add("system.string")
        ColumnArraylist(11).Add("Qualification Code")
        ColumnArraylist(11).Add("True")

        ColumnArraylist(12).Add("QualificationName")
        ColumnArraylist(12).Add("130")
        ColumnArraylist(12).Add("system.string")
        ColumnArraylist(12).Add("Qualification Name")
        ColumnArraylist(12).Add("True")

        ColumnArraylist(13).Add("SubjectCode")
        ColumnArraylist(13).Add("50")
        ColumnArraylist(13).Add("system.string")
        ColumnArraylist(13).Add("Subject Code")
        ColumnArraylist(13).Add("True")

        ColumnArraylist(14).Add("SubjectName")
        ColumnArraylist(14).Add("150")
        ColumnArraylist(14).Add("system.string")
        ColumnArraylist(14).Add("Subject Name")
        ColumnArraylist(14).Add("True")

        ColumnArraylist(15).Add("Size")
        ColumnArraylist(15).Add("40")
        ColumnArraylist(15).Add("system.decimal")
        ColumnArraylist(15).Add("Size")
        ColumnArraylist(15).Add("True")

        ColumnArraylist(16).Add("Cohort")
        ColumnArraylist(16).Add("60")
        ColumnArraylist(16).Add("system.string")
        ColumnArraylist(16).Add("Cohort")
        ColumnArraylist(16).Add("True")

        ColumnArraylist(17).Add("PriorAttainment")
        ColumnArraylist(17).Add("10")
        ColumnArraylist(17).Add("system.decimal")
        ColumnArraylist(17).Add("Prior Attainment")
        ColumnArraylist(17).Add("False")

        ColumnArraylist(18).Add("PriorAttainmentGCSEOnly")
        ColumnArraylist(18).Add("10")
        ColumnArraylist(18).Add("system.decimal")
        ColumnArraylist(18).Add("Prior Attainment GCSE Only")
        ColumnArraylist(18).Add("False")

        ColumnArraylist(19).Add("PriorAttainmentAll")
        ColumnArraylist(19).Add("10")
        ColumnArraylist(19).Add("system.decimal")
        ColumnArraylist(19).Add("Prior Attainment All QOE")
        ColumnArraylist(19).Add("False")

        ColumnArraylist(20).Add("EstimatedPoints")
        ColumnArraylist(20).Add("10")
        ColumnArraylist(20).Add("system.decimal")
        ColumnArraylist(20).Add("Estimated Points")
        ColumnArraylist(20).Add("False")

        ColumnArraylist(21).Add("ActualPoints")
        ColumnArraylist(21).Add("10")
        ColumnArraylist(21).Add("system.decimal")
        ColumnArraylist(21).Add("Actual Points")
        ColumnArraylist(21).Add("False")

        ColumnArraylist(22).Add("ValueAddedScore")
        ColumnArraylist(22).Add("10")
        ColumnArraylist(22).Add("system.decimal")
        ' The caption on this hidden column is ValueAddedScore with no spaces, so it does not
        ' exactly match Value Added Score on the visible column at index 6, unlike the other
        ' hidden and visible pairs.
        ColumnArraylist(22).Add("ValueAddedScore")
        ColumnArraylist(22).Add("False")

        ' The Qualification column is captioned Whole Qual ID here, whereas the student list shows
        ' the same field under the caption Qualification.
        ColumnArraylist(23).Add("Qualification")
        ColumnArraylist(23).Add("90")
        ColumnArraylist(23).Add("system.string")
        ColumnArraylist(23).Add("Whole Qual ID")
        ColumnArraylist(23).Add("True")

        ColumnArraylist(24).Add("StudentRef")
        ColumnArraylist(24).Add("100")
        ColumnArraylist(24).Add("system.string")
        ColumnArraylist(24).Add("Student Ref")
        ColumnArraylist(24).Add("True")

        ColumnArraylist(25).Add("StudentID")
        ColumnArraylist(25).Add("10")
        ColumnArraylist(25).Add("system.int32")
        ColumnArraylist(25).Add("Student ID")
        ColumnArraylist(25).Add("False")

        ColumnArraylist(26).Add("ES")
        ColumnArraylist(26).Add("10")
        ColumnArraylist(26).Add("system.decimal")
        ColumnArraylist(26).Add("ES")
        ColumnArraylist(26).Add("False")

        ColumnArraylist(27).Add("ESS")
        ColumnArraylist(27).Add("10")
        ColumnArraylist(27).Add("system.decimal")
        ColumnArraylist(27).Add("ESS")
        ColumnArraylist(27).Add("False")

        ' Returns 28 inner lists.
        Return ColumnArraylist
    End Function

    ''' <summary>
    ''' List of columns in  DataSource_ImportHistory
    ''' </summary>
    ''' <returns></returns>
    Public ReadOnly Property vImportHistoryColumnList() As List(Of List(Of String))
        Get
            ' Rebuilds the import-history list on each read.
            Return vImportHistoryColumnArrayList()
        End Get

    End Property
    ''' <summary>
    ''' Builds the six-column import-history specification, where the six initializer items cover
    ''' indexes 0 through 5.
    ''' </summary>
    Private Function vImportHistoryColumnArrayList() As List(Of List(Of String))

        ''<summary>Create new generic list</summary>
        Dim ColumnArraylist As New List(Of List(Of String)) From {
            New List(Of String),
            New List(Of String),
            New List(Of String),
            New List(Of String),
            New List(Of String),
            New List(Of String)
        }

        ''<remarks>add columns to list</remarks>
        ColumnArraylist(0).Add("ID")
        ColumnArraylist(0).Add("1")                            ''Column size
        ColumnArraylist(0).Add("system.int32")                 ''Column var type
        ColumnArraylist(0).Add("ID")                           ''Display name
        ColumnArraylist(0).Add("False")                        'Display in the temptable

        ' ImportDate is the first column in this file typed system.datetime; the other columns in
        ' this list are ID and strings.
        ColumnArraylist(1).Add("ImportDate")
        ColumnArraylist(1).Add("15")
        ColumnArraylist(1).Add("system.datetime")
        ColumnArraylist(1).Add("Import Date")
        ColumnArraylist(1).Add("True")

        ColumnArraylist(2).Add("ImportBy")
        ColumnArraylist(2).Add("15")
        ColumnArraylist(2).Add("system.string")
        ColumnArraylist(2).Add("Import By")
        ColumnArraylist(2).Add("True")

        ColumnArraylist(3).Add("ImportSource")
        ColumnArraylist(3).Add("15")
        ColumnArraylist(3).Add("system.string")
        ColumnArraylist(3).Add("Import Source")
        ColumnArraylist(3).Add("True")

        ColumnArraylist(4).Add("ImportName")
        ColumnArraylist(4).Add("20")
        ColumnArraylist(4).Add("system.string")
        ColumnArraylist(4).Add("Import Name")
        ColumnArraylist(4).Add("True")

        ColumnArraylist(5).Add("ImportDetails")
        ColumnArraylist(5).Add("30")
        ColumnArraylist(5).Add("system.string")
        ColumnArraylist(5).Add("Import Details")
        ColumnArraylist(5).Add("True")

        ' Returns six inner lists.
        Return ColumnArraylist
    End Function

    ''' <summary>
    ''' List of columns in tvEnrolment_L3VAStudent Details
    ''' </summary>
    ''' <returns></returns>
    Public ReadOnly Property vEnrolment_L3VAStudent_DetailsColumnList() As List(Of List(Of String))
        Get
            ' Returns a freshly built seven-column enrolment details list on every read.
            Return vEnrolment_L3VAStudent_DetailsColumnArrayList()
        End Get

    End Property
    ''' <summary>
    ''' Builds seven entries for enrolment details, where the seven initializer items cover indexes
    ''' 0 to 6.
    ''' </summary>
    Private Function vEnrolment_L3VAStudent_DetailsColumnArrayList() As List(Of List(Of String))

        ''<summary>Create new generic list</summary>
        Dim ColumnArraylist As New List(Of List(Of String)) From {
            New List(Of String),
            New List(Of String),
            New List(Of String),
            New List(Of String),
            New List(Of String),
            New List(Of String),
            New List(Of String)
        }

        ''<remarks>add columns to list</remarks>
        ColumnArraylist(0).Add("ID")
        ColumnArraylist(0).Add("1")                            ''Column size
        ColumnArraylist(0).Add("system.int32")                 ''Column var type
        ColumnArraylist(0).Add("ID")                           ''Display name
        ColumnArraylist(0).Add("False")                        'Display in the temptable

        ColumnArraylist(1).Add("AcademicYearID")
        ColumnArraylist(1).Add("10")
        ColumnArraylist(1).Add("system.string")
        ColumnArraylist(1).Add("Academic Year")
        ColumnArraylist(1).Add("True")

        ColumnArraylist(2).Add("LearningAimRef")
        ColumnArraylist(2).Add("15")
        ColumnArraylist(2).Add("system.string")
        ColumnArraylist(2).Add("Learning Aim Ref")
        ColumnArraylist(2).Add("True")

        ColumnArraylist(3).Add("LearningAimRefTitle")
        ColumnArraylist(3).Add("30")
        ColumnArraylist(3).Add("system.string")
        ColumnArraylist(3).Add("Learning Aim Title")
        ColumnArraylist(3).Add("True")

        ' StartDate is typed system.datetime and sized 12.
        ColumnArraylist(4).Add("StartDate")
        ColumnArraylist(4).Add("12")
        ColumnArraylist(4).Add("system.datetime")
        ColumnArraylist(4).Add("Start Date")
        ColumnArraylist(4).Add("True")

        ' WholeQualID is captioned Qualification here, while the qualification learning-aim list
        ' captions the same field Whole Qual ID.
        ColumnArraylist(5).Add("WholeQualID")
        ColumnArraylist(5).Add("15")
        ColumnArraylist(5).Add("system.string")
        ColumnArraylist(5).Add("Qualification")
        ColumnArraylist(5).Add("True")

        ' StudentID has the same shape as ID: size 1, int32 type and hidden.
        ColumnArraylist(6).Add("StudentID")
        ColumnArraylist(6).Add("1")
        ColumnArraylist(6).Add("system.int32")
        ColumnArraylist(6).Add("Student ID")
        ColumnArraylist(6).Add("False")

        ' Returns seven inner lists.
        Return ColumnArraylist
    End Function

    ''' <summary>
    ''' List of columns in tvEnrolment_L3VAStudent Details
    ''' </summary>
    ''' <returns></returns>
    Public ReadOnly Property vStudent_L3VAStudent_DetailsColumnList() As List(Of List(Of String))
        Get
            ' Each read builds a new six-column list of student fields.
            Return vStudent_L3VAStudent_DetailsColumnArrayList()
        End Get

    End Property
    ''' <summary>
    ''' Builds the six-column student details specification, where the six initializer items cover
    ''' indexes 0 to 5.
    ''' </summary>
    Private Function vStudent_L3VAStudent_DetailsColumnArrayList() As List(Of List(Of String))

        ''<summary>Create new generic list</summary>
        Dim ColumnArraylist As New List(Of List(Of String)) From {
            New List(Of String),
            New List(Of String),
            New List(Of String),
            New List(Of String),
            New List(Of String),
            New List(Of String)
        }

        ''<remarks>add columns to list</remarks>
        ColumnArraylist(0).Add("ID")
        ColumnArraylist(0).Add("1")                            ''Column size
        ColumnArraylist(0).Add("system.int32")                 ''Column var type
        ColumnArraylist(0).Add("ID")                           ''Display name
        ColumnArraylist(0).Add("False")                        'Display in the temptable

        ColumnArraylist(1).Add("AcademicYearID")
        ColumnArraylist(1).Add("15")
        ColumnArraylist(1).Add("system.string")
        ColumnArraylist(1).Add("Academic Year")
        ColumnArraylist(1).Add("True")

        ' StudentRef is visible here and sized 20, while in the student list it is sized 10.
        ColumnArraylist(2).Add("StudentRef")
        ColumnArraylist(2).Add("20")
        ColumnArraylist(2).Add("system.string")
        ColumnArraylist(2).Add("Student Ref")
        ColumnArraylist(2).Add("True")

        ColumnArraylist(3).Add("Forenames")
        ColumnArraylist(3).Add("30")
        ColumnArraylist(3).Add("system.string")
        ColumnArraylist(3).Add("Forenames")
        ColumnArraylist(3).Add("True")

        ColumnArraylist(4).Add("Surname")
        ColumnArraylist(4).Add("30")
        ColumnArraylist(4).Add("system.string")
        ColumnArraylist(4).Add("Surname")
        ColumnArraylist(4).Add("True")

        ColumnArraylist(5).Add("Gender")
        ColumnArraylist(5).Add("10")
        ColumnArraylist(5).Add("system.string")
        ColumnArraylist(5).Add("Gender")
        ColumnArraylist(5).Add("True")

        ' Returns six inner lists.
        Return ColumnArraylist
    End Function
    ''' <summary>
    ''' List of columns to be displayed in the Student L3VA mapping temptable
    ''' </summary>
    ''' <returns></returns>
    Public ReadOnly Property L3VAStudent_MappingColumnList() As List(Of List(Of String))
        Get
            ' Builds a new mapping list on each read.
            Return L3VAStudent_MappingColumnArrayList()
        End Get

    End Property
    ''' <summary>
    ''' Builds the seven-column student mapping specification. Its first entry is named QualID
    ''' rather than ID, with the same size 1, int32 type and hidden flag, so its key column has a
    ''' different name from the first column of every other list in this file.
    ''' </summary>
    Private Function L3VAStudent_MappingColumnArrayList() As List(Of List(Of String))

        ''<summary>Create new generic list</summary>
        Dim ColumnArraylist As New List(Of List(Of String)) From {
            New List(Of String),
            New List(Of String),
            New List(Of String),
            New List(Of String),
            New List(Of String),
            New List(Of String),
            New List(Of String)
        }

        ''<remarks>add columns to list</remarks>
        ColumnArraylist(0).Add("QualID")
        ColumnArraylist(0).Add("1")                            ''Column size
        ColumnArraylist(0).Add("system.int32")                 ''Column var type
        ColumnArraylist(0).Add("QualID")                           ''Display name
        ColumnArraylist(0).Add("False")                        'Display in the temptable

        ColumnArraylist(1).Add("AcademicYearID")
        ColumnArraylist(1).Add("15")
        ColumnArraylist(1).Add("system.string")
        ColumnArraylist(1).Add("Academic Year")
        ColumnArraylist(1).Add("True")

        ColumnArraylist(2).Add("Forenames")
        ColumnArraylist(2).Add("20")
        ColumnArraylist(2).Add("system.string")
        ColumnArraylist(2).Add("Forenames")
        ColumnArraylist(2).Add("True")

        ColumnArraylist(3).Add("Surname")
        ColumnArraylist(3).Add("20")
        ColumnArraylist(3).Add("system.string")
        ColumnArraylist(3).Add("Surname")
        ColumnArraylist(3).Add("True")

        ColumnArraylist(4).Add("Gender")
        ColumnArraylist(4).Add("15")
        ColumnArraylist(4).Add("system.string")
        ColumnArraylist(4).Add("Gender")
        ColumnArraylist(4).Add("True")

        ColumnArraylist(5).Add("Qualification")
        ColumnArraylist(5).Add("30")
        ColumnArraylist(5).Add("system.string")
        ColumnArraylist(5).Add("Qualification")
        ColumnArraylist(5).Add("True")

        ' QualSubjectName has the shortest caption in this list, Name, and is its widest column at
        ' 40.
        ColumnArraylist(6).Add("QualSubjectName")
        ColumnArraylist(6).Add("40")
        ColumnArraylist(6).Add("system.string")
        ColumnArraylist(6).Add("Name")
        ColumnArraylist(6).Add("True")


        ' Returns seven inner lists.
        Return ColumnArraylist
    End Function

    ''' <summary>
    ''' List of columns in tvL3VAStudent_SPGrouping
    ''' </summary>
    ''' <returns></returns>
    Public ReadOnly Property L3VAStudent_SPGroupingColumnList() As List(Of List(Of String))
        Get
            ' Delegates to L3VAStudent_SPGroupingColumnArrayList and returns its result unchanged.
            Return L3VAStudent_SPGroupingColumnArrayList()
        End Get

    End Property

End Class
