' Builds column specifications for tabular data sources covering student QOE data, qualification
' and enrolment views, and subject, cohort and qualification-code lookups. Each public read-only
' property calls a private builder function. The builder creates a fresh outer list, adds one
' empty inner list per column, and then fills each inner list with five strings in a fixed order:
' an identifier such as AcademicYearID, a number written as text, a lowercase .NET type name such
' as system.int32, a spaced label, and the text True or False. Nothing is cached or shared between
' calls, so every property read returns a new, independent structure. The five slots have no
' names, so an attribute is known only by its position, and reordering entries changes what every
' reader of the list sees.
Partial Public Class DataSourceColumnSpecification

    ''' <summary>
    ''' Builds the fifteen-column specification pairing student identity with QOE points and target
    ''' points and grades, with separate GCSE-only variants of each. It uses the same five-string
    ''' layout as the public lists. The function is private and no property in this class calls it,
    ''' so it is only reachable through other members of the partial class.
    ''' </summary>
    Private Function vStudentEnrolmentColumnArrayList() As List(Of List(Of String))
        Dim TempArray As New List(Of List(Of String))
        ' The loop creates inner lists 0 through 14, fifteen in total, before any are filled. The
        ' highest index used below must match the loop's upper bound. A bound of 13 would make
        ' TempArray(14) throw ArgumentOutOfRangeException, and a bound of 15 would leave a
        ' trailing empty inner list with no entries.
        For Counter As Integer = 0 To 14
            TempArray.Add(New List(Of String))
        Next

        ' Every column adds exactly five strings in the same order. A reader that takes the third
        ' entry as the type name, for example, depends on no column skipping or adding a slot.
        TempArray(0).Add("ID")
        TempArray(0).Add("1")
        TempArray(0).Add("system.int32")
        TempArray(0).Add("ID")
        TempArray(0).Add("False")

        TempArray(1).Add("StudentRef")
        TempArray(1).Add("12")
        TempArray(1).Add("system.string")
        TempArray(1).Add("Student Ref")
        TempArray(1).Add("True")

        TempArray(2).Add("AcademicYearID")
        TempArray(2).Add("12")
        TempArray(2).Add("system.string")
        TempArray(2).Add("Academic Year ID")
        TempArray(2).Add("True")

        TempArray(3).Add("Forenames")
        TempArray(3).Add("15")
        TempArray(3).Add("system.string")
        TempArray(3).Add("Forenames")
        TempArray(3).Add("True")

        TempArray(4).Add("Surname")
        TempArray(4).Add("15")
        TempArray(4).Add("system.string")
        TempArray(4).Add("Surname")
        TempArray(4).Add("True")

        ' The QOE and target columns are typed system.decimal, not system.int32, so fractional
        ' point values such as 42.5 can be held.
        TempArray(5).Add("QOEPoints")
        TempArray(5).Add("10")
        TempArray(5).Add("system.decimal")
        TempArray(5).Add("QOE Points")
        TempArray(5).Add("True")

        TempArray(6).Add("QOEPointsGCSEOnly")
        TempArray(6).Add("10")
        TempArray(6).Add("system.decimal")
        TempArray(6).Add("QOE Points GCSE Only")
        TempArray(6).Add("True")

        TempArray(7).Add("LearningAimRef")
        TempArray(7).Add("10")
        TempArray(7).Add("system.string")
        TempArray(7).Add("Learning Aim Ref")
        TempArray(7).Add("True")

        TempArray(8).Add("LearningAimTitle")
        TempArray(8).Add("20")
        TempArray(8).Add("system.string")
        TempArray(8).Add("Learning Aim Title")
        TempArray(8).Add("True")

        TempArray(9).Add("QualificationDescription")
        TempArray(9).Add("20")
        TempArray(9).Add("system.string")
        TempArray(9).Add("Qualification Description")
        TempArray(9).Add("True")

        TempArray(10).Add("TargetPoints")
        TempArray(10).Add("10")
        TempArray(10).Add("system.decimal")
        TempArray(10).Add("Target Points")
        TempArray(10).Add("True")

        TempArray(11).Add("TargetGrade")
        TempArray(11).Add("10")
        TempArray(11).Add("system.decimal")
        TempArray(11).Add("Target Grade")
        TempArray(11).Add("True")

        TempArray(12).Add("TargetPointsGCSEOnly")
        TempArray(12).Add("10")
        TempArray(12).Add("system.decimal")
        TempArray(12).Add("Target Points GCSE Only")
        TempArray(12).Add("True")

        TempArray(13).Add("TargetGradeGCSEOnly")
        TempArray(13).Add("10")
        TempArray(13).Add("system.decimal")
        TempArray(13).Add("Target Grade GCSE Only")
        TempArray(13).Add("True")

        ' StudentID follows the ID column's pattern of 1 as the numeric text, system.int32 as the
        ' type, and False as the final flag, unlike the descriptive columns above it, which all
        ' end in True.
        TempArray(14).Add("StudentID")
        TempArray(14).Add("1")
        TempArray(14).Add("system.int32")
        TempArray(14).Add("Student ID")
        TempArray(14).Add("False")

        Return TempArray

    End Function

    ''' <summary>
    ''' Each Get rebuilds the list by calling the builder. Two reads therefore return two separate
    ''' objects, and a caller may change one without affecting the other or any later read.
    ''' </summary>
    Public ReadOnly Property vStudentQOEColumnList() As List(Of List(Of String))
        Get
            Return vStudentQOEColumnArrayList()
        End Get
    End Property

    ''' <summary>
    ''' Builds eighteen columns describing one student's QOE entry: identity and demographics, the
    ''' entry learning aim and its type, original and current grade, award date, size, grading
    ''' scale, NVQ level, VA type and a 16-18 age flag.
    ''' </summary>
    Private Function vStudentQOEColumnArrayList() As List(Of List(Of String))
        Dim TempArray As New List(Of List(Of String))
        ' The range 0 To 17 yields eighteen inner lists, one for each index from 0 through 17
        ' filled below.
        For Counter As Integer = 0 To 17
            TempArray.Add(New List(Of String))
        Next

        TempArray(0).Add("ID")
        TempArray(0).Add("1")
        TempArray(0).Add("system.int32")
        TempArray(0).Add("ID")
        TempArray(0).Add("False")

        TempArray(1).Add("AcademicYearID")
        TempArray(1).Add("12")
        TempArray(1).Add("system.string")
        TempArray(1).Add("Academic Year ID")
        TempArray(1).Add("True")

        TempArray(2).Add("StudentRef")
        TempArray(2).Add("12")
        TempArray(2).Add("system.string")
        TempArray(2).Add("Student Ref")
        TempArray(2).Add("True")

        TempArray(3).Add("Surname")
        TempArray(3).Add("15")
        TempArray(3).Add("system.string")
        TempArray(3).Add("Surname")
        TempArray(3).Add("True")

        TempArray(4).Add("Forenames")
        TempArray(4).Add("15")
        TempArray(4).Add("system.string")
        TempArray(4).Add("Forenames")
        TempArray(4).Add("True")

        ' DOB and, further down, DateAwarded are the only system.datetime columns in this list, so
        ' these are the two entries whose values are expected to parse as dates rather than text.
        TempArray(5).Add("DOB")
        TempArray(5).Add("15")
        TempArray(5).Add("system.datetime")
        TempArray(5).Add("Date of Birth")
        TempArray(5).Add("True")

        TempArray(6).Add("Gender")
        TempArray(6).Add("10")
        TempArray(6).Add("system.string")
        TempArray(6).Add("Gender")
        TempArray(6).Add("True")

        TempArray(7).Add("EntryLearningAimRef")
        TempArray(7).Add("10")
        TempArray(7).Add("system.string")
        TempArray(7).Add("Entry Learning Aim Ref")
        TempArray(7).Add("True")

        TempArray(8).Add("Title")
        TempArray(8).Add("40")
        TempArray(8).Add("system.string")
        TempArray(8).Add("Title")
        TempArray(8).Add("True")

        ' OriginalGrade and Grade are kept as separate string columns, so a grade can be shown
        ' next to the value it was originally recorded with.
        TempArray(9).Add("OriginalGrade")
        TempArray(9).Add("10")
        TempArray(9).Add("system.string")
        TempArray(9).Add("Original Grade")
        TempArray(9).Add("True")

        TempArray(10).Add("Grade")
        TempArray(10).Add("10")
        TempArray(10).Add("system.string")
        TempArray(10).Add("Grade")
        TempArray(10).Add("True")

        TempArray(11).Add("DateAwarded")
        TempArray(11).Add("20")
        TempArray(11).Add("system.datetime")
        TempArray(11).Add("Date Awarded")
        TempArray(11).Add("True")

        TempArray(12).Add("EntryLearningAimTypeTitle")
        TempArray(12).Add("20")
        TempArray(12).Add("system.string")
        TempArray(12).Add("Entry Learning Aim Type Title")
        TempArray(12).Add("True")

        TempArray(13).Add("Size")
        TempArray(13).Add("20")
        TempArray(13).Add("system.decimal")
        TempArray(13).Add("Size")
        TempArray(13).Add("True")

        ' The identifier GradingScale is shown under the label Ofqual Grading Scale, so the
        ' identifier and the label differ here; code that looks a column up by its label will not
        ' find it under GradingScale.
        TempArray(14).Add("GradingScale")
        TempArray(14).Add("40")
        TempArray(14).Add("system.string")
        TempArray(14).Add("Ofqual Grading Scale")
        TempArray(14).Add("True")

        TempArray(15).Add("NotionalNVQLevel")
        TempArray(15).Add("20")
        TempArray(15).Add("system.string")
        TempArray(15).Add("NVQ Level")
        TempArray(15).Add("True")

        TempArray(16).Add("VAType")
        TempArray(16).Add("20")
        TempArray(16).Add("system.string")
        TempArray(16).Add("Student Enrolled on VA Type")
        TempArray(16).Add("True")

        ' Age1618 is the only system.boolean column in this list. Its label, Age1618?, keeps the
        ' identifier's form apart from the question mark.
        TempArray(17).Add("Age1618")
        TempArray(17).Add("20")
        TempArray(17).Add("system.boolean")
        TempArray(17).Add("Age1618?")
        TempArray(17).Add("True")

        Return TempArray
    End Function

    ''' <summary>
    ''' Like the other properties, this returns a newly built list on every read rather than a
    ''' stored instance.
    ''' </summary>
    Public ReadOnly Property vStudentQOEByQualColumnList() As List(Of List(Of String))
        Get
            Return vStudentQOEByQualColumnArrayList()
        End Get
    End Property

    ''' <summary>
    ''' Builds twelve columns for QOE data grouped by qualification and grade. The per-student
    ''' fields are replaced by the two counts CountOfStudents and CountOfStudents1618, and the
    ''' learning-aim, grade, size, grading-scale and NVQ-level columns are kept.
    ''' </summary>
    Private Function vStudentQOEByQualColumnArrayList() As List(Of List(Of String))
        Dim TempArray As New List(Of List(Of String))
        ' The range 0 To 11 gives twelve inner lists for indices 0 through 11.
        For Counter As Integer = 0 To 11
            TempArray.Add(New List(Of String))
        Next

        TempArray(0).Add("ID")
        TempArray(0).Add("1")
        TempArray(0).Add("system.int32")
        TempArray(0).Add("ID")
        TempArray(0).Add("False")

        TempArray(1).Add("AcademicYearID")
        TempArray(1).Add("12")
        TempArray(1).Add("system.string")
        TempArray(1).Add("Academic Year ID")
        TempArray(1).Add("True")

        TempArray(2).Add("EntryLearningAimRef")
        TempArray(2).Add("10")
        TempArray(2).Add("system.string")
        TempArray(2).Add("Entry Learning Aim Ref")
        TempArray(2).Add("True")

        TempArray(3).Add("Title")
        TempArray(3).Add("40")
        TempArray(3).Add("system.string")
        TempArray(3).Add("Title")
        TempArray(3).Add("True")

        TempArray(4).Add("EntryLearningAimTypeTitle")
        TempArray(4).Add("20")
        TempArray(4).Add("system.string")
        TempArray(4).Add("Entry Learning Aim Type Title")
        TempArray(4).Add("True")

        TempArray(5).Add("OriginalGrade")
        TempArray(5).Add("20")
        TempArray(5).Add("system.string")
        TempArray(5).Add("Original Grade")
        TempArray(5).Add("True")

        TempArray(6).Add("Grade")
        TempArray(6).Add("20")
        TempArray(6).Add("system.string")
        TempArray(6).Add("Grade")
        TempArray(6).Add("True")

        ' Both count columns use system.int32 because they hold whole numbers of students. The
        ' first keeps its identifier unchanged as its label, while the second uses the spaced
        ' label Count Of Students 16-18.
        TempArray(7).Add("CountOfStudents")
        TempArray(7).Add("12")
        TempArray(7).Add("system.int32")
        TempArray(7).Add("CountOfStudents")
        TempArray(7).Add("True")

        TempArray(8).Add("CountOfStudents1618")
        TempArray(8).Add("12")
        TempArray(8).Add("system.int32")
        TempArray(8).Add("Count Of Students 16-18")
        TempArray(8).Add("True")

        TempArray(9).Add("Size")
        TempArray(9).Add("20")
        TempArray(9).Add("system.decimal")
        TempArray(9).Add("Size")
        TempArray(9).Add("True")

        TempArray(10).Add("GradingScale")
        TempArray(10).Add("40")
        TempArray(10).Add("system.string")
        TempArray(10).Add("Ofqual Grading Scale")
        TempArray(10).Add("True")

        TempArray(11).Add("NotionalNVQLevel")
        TempArray(11).Add("20")
        TempArray(11).Add("system.string")
        TempArray(11).Add("NVQ Level")
        TempArray(11).Add("True")

        Return TempArray
    End Function

    ''' <summary>
    ''' Returns a freshly built summary specification on each read.
    ''' </summary>
    Public ReadOnly Property vStudentQOESummaryColumnList() As List(Of List(Of String))
        Get
            Return vStudentQOESummaryColumnArrayList()
        End Get
    End Property

    ''' <summary>
    ''' Builds fourteen columns for a per-entry QOE summary. Alongside grade and award date, it
    ''' holds Points, Pointsfrom1718 and Volume as decimals, plus text flag columns for whether the
    ''' entry is a GCSE and whether its qualification type and grade are mapped.
    ''' </summary>
    Private Function vStudentQOESummaryColumnArrayList() As List(Of List(Of String))
        Dim TempArray As New List(Of List(Of String))
        ' The range 0 To 13 gives fourteen inner lists, one for each index from 0 through 13.
        For Counter As Integer = 0 To 13
            TempArray.Add(New List(Of String))
        Next

        TempArray(0).Add("ID")
        TempArray(0).Add("1")
        TempArray(0).Add("system.int32")
        TempArray(0).Add("ID")
        TempArray(0).Add("False")

        TempArray(1).Add("AcademicYearID")
        TempArray(1).Add("20")
        TempArray(1).Add("system.string")
        TempArray(1).Add("Academic Year ID")
        TempArray(1).Add("True")

        TempArray(2).Add("EntryLearningAimRef")
        TempArray(2).Add("20")
        TempArray(2).Add("system.string")
        TempArray(2).Add("Entry Learning Aim Ref")
        TempArray(2).Add("True")

        TempArray(3).Add("Title")
        TempArray(3).Add("50")
        TempArray(3).Add("system.string")
        TempArray(3).Add("Title")
        TempArray(3).Add("True")

        TempArray(4).Add("Grade")
        TempArray(4).Add("20")
        TempArray(4).Add("system.string")
        TempArray(4).Add("Grade")
        TempArray(4).Add("True")

        TempArray(5).Add("DateAwarded")
        TempArray(5).Add("25")
        TempArray(5).Add("system.datetime")
        TempArray(5).Add("Date Awarded")
        TempArray(5).Add("True")

        TempArray(6).Add("Points")
        TempArray(6).Add("20")
        TempArray(6).Add("system.decimal")
        TempArray(6).Add("Points")
        TempArray(6).Add("True")

        ' Pointsfrom1718 is a second decimal points column kept beside Points, so both values are
        ' carried for the same row.
        TempArray(7).Add("Pointsfrom1718")
        TempArray(7).Add("20")
        TempArray(7).Add("system.decimal")
        TempArray(7).Add("Points from 1718")
        TempArray(7).Add("True")

        TempArray(8).Add("Volume")
        TempArray(8).Add("20")
        TempArray(8).Add("system.decimal")
        TempArray(8).Add("Volume")
        TempArray(8).Add("True")

        ' StudentID here has 20 as its numeric text but still ends in False, like ID. The numeric
        ' text and the final flag are therefore set independently per column rather than following
        ' one fixed pairing.
        TempArray(9).Add("StudentID")
        TempArray(9).Add("20")
        TempArray(9).Add("system.int32")
        TempArray(9).Add("StudentID")
        TempArray(9).Add("False")

        TempArray(10).Add("LearningAimType")
        TempArray(10).Add("30")
        TempArray(10).Add("system.string")
        TempArray(10).Add("LearningAim Type")
        TempArray(10).Add("True")

        ' GCSE, IsQualTypeMapped and IsGradeMapped are typed system.string, not system.boolean.
        ' Their values are carried as text even though the labels phrase them as yes/no questions.
        TempArray(11).Add("GCSE")
        TempArray(11).Add("20")
        TempArray(11).Add("system.string")
        TempArray(11).Add("Is GCSE?")
        TempArray(11).Add("True")

        TempArray(12).Add("IsQualTypeMapped")
        TempArray(12).Add("20")
        TempArray(12).Add("system.string")
        TempArray(12).Add("Qual Type Mapped?")
        TempArray(12).Add("True")

        TempArray(13).Add("IsGradeMapped")
        TempArray(13).Add("20")
        TempArray(13).Add("system.string")
        TempArray(13).Add("Grade Mapped?")
        TempArray(13).Add("True")

        Return TempArray
    End Function

    ''' <summary>
    ''' Returns a new three-column subject lookup specification on each read.
    ''' </summary>
    Public ReadOnly Property SubjectLookupColumnList() As List(Of List(Of String))
        Get
            Return SubjectLookupColumnArrayList()
        End Get
    End Property

    ''' <summary>
    ''' Builds the subject lookup columns: the integer ID, then SubjectCode and SubjectName.
    ''' </summary>
    Private Function SubjectLookupColumnArrayList() As List(Of List(Of String))
        ' A collection initializer supplies exactly three empty inner lists, matching indices 0 to
        ' 2 below. Adding a fourth column here means adding a fourth New List(Of String) to this
        ' initializer, or the new index will throw.
        Dim TempArray As New List(Of List(Of String)) From {New List(Of String), New List(Of String), New List(Of String)}

        TempArray(0).Add("ID")
        TempArray(0).Add("1")
        TempArray(0).Add("system.int32")
        TempArray(0).Add("ID")
        TempArray(0).Add("False")

        TempArray(1).Add("SubjectCode")
        TempArray(1).Add("20")
        TempArray(1).Add("system.string")
        TempArray(1).Add("Subject Code")
        TempArray(1).Add("True")

        TempArray(2).Add("SubjectName")
        TempArray(2).Add("50")
        TempArray(2).Add("system.string")
        TempArray(2).Add("Subject Name")
        TempArray(2).Add("True")

        Return TempArray
    End Function

    ''' <summary>
    ''' Returns a new three-column cohort lookup specification on each read.
    ''' </summary>
    Public ReadOnly Property CohortLookupColumnList() As List(Of List(Of String))
        Get
            Return CohortLookupColumnArrayList()
        End Get
    End Property

    ''' <summary>
    ''' Builds the cohort lookup columns, which mirror the subject lookup: an integer ID, then a
    ''' code and a name, with numeric text 20 and 50 respectively.
    ''' </summary>
    Private Function CohortLookupColumnArrayList() As List(Of List(Of String))
        ' Three inner lists are created up front for the three columns at indices 0, 1 and 2.
        Dim TempArray As New List(Of List(Of String)) From {New List(Of String), New List(Of String), New List(Of String)}

        TempArray(0).Add("ID")
        TempArray(0).Add("1")
        TempArray(0).Add("system.int32")
        TempArray(0).Add("ID")
        TempArray(0).Add("False")

        TempArray(1).Add("CohortCode")
        TempArray(1).Add("20")
        TempArray(1).Add("system.string")
        TempArray(1).Add("Cohort Code")
        TempArray(1).Add("True")

        TempArray(2).Add("CohortName")
        TempArray(2).Add("50")
        TempArray(2).Add("system.string")
        TempArray(2).Add("Cohort Name")
        TempArray(2).Add("True")

        Return TempArray
    End Function

    ''' <summary>
    ''' Returns a new five-column qualification-code lookup specification on each read.
    ''' </summary>
    Public ReadOnly Property QualificationCodeLookupColumnList() As List(Of List(Of String))
        Get
            Return QualificationCodeLookupColumnArrayList()
        End Get
    End Property

    ''' <summary>
    ''' Builds the qualification-code lookup columns: ID, code, description, a decimal Size and an
    ''' integer GradeBoundaryInflation.
    ''' </summary>
    Private Function QualificationCodeLookupColumnArrayList() As List(Of List(Of String))
        ' The initializer lists five empty inner lists, which must stay equal in number to the
        ' columns filled at indices 0 through 4.
        Dim TempArray As New List(Of List(Of String)) From {New List(Of String), New List(Of String), New List(Of String), New List(Of String), New List(Of String)}

        TempArray(0).Add("ID")
        TempArray(0).Add("1")
        TempArray(0).Add("system.int32")
        TempArray(0).Add("ID")
        TempArray(0).Add("False")

        TempArray(1).Add("QualificationCode")
        TempArray(1).Add("20")
        TempArray(1).Add("system.string")
        TempArray(1).Add("Qualification Code")
        TempArray(1).Add("True")

        TempArray(2).Add("QualificationCodeDescription")
        TempArray(2).Add("50")
        TempArray(2).Add("system.string")
        TempArray(2).Add("Code Description")
        TempArray(2).Add("True")

        TempArray(3).Add("Size")
        TempArray(3).Add("20")
        TempArray(3).Add("system.decimal")
        TempArray(3).Add("Size")
        TempArray(3).Add("True")

        ' GradeBoundaryInflation is typed system.int32, so only whole-number values fit its
        ' declared type, unlike the decimal Size column above it.
        TempArray(4).Add("GradeBoundaryInflation")
        TempArray(4).Add("30")
        TempArray(4).Add("system.int32")
        TempArray(4).Add("Grade Boundary Inflation")
        TempArray(4).Add("True")

        Return TempArray
    End Function

    ''' <summary>
    ''' Returns a new qualification lookup view specification on each read.
    ''' </summary>
    Public ReadOnly Property vQualificationLookupColumnList() As List(Of List(Of String))
        Get
            Return vQualificationLookupColumnArrayList()
        End Get
    End Property

    ''' <summary>
    ''' Builds thirteen columns that combine qualification, cohort, qualification-code and subject
    ''' details in one row. The columns are academic year, whole qualification ID, description,
    ''' cohort code and name, qualification code and description, size, subject code and name,
    ''' QualificationID and GradeRange.
    ''' </summary>
    Private Function vQualificationLookupColumnArrayList() As List(Of List(Of String))
        Dim TempArray As New List(Of List(Of String))
        ' The range 0 To 12 gives thirteen inner lists for indices 0 through 12.
        For Counter As Integer = 0 To 12
            TempArray.Add(New List(Of String))
        Next
        TempArray(0).Add("ID")
        TempArray(0).Add("1")
        TempArray(0).Add("system.int32")
        TempArray(0).Add("ID")
        TempArray(0).Add("False")

        TempArray(1).Add("AcademicYearID")
        TempArray(1).Add("20")
        TempArray(1).Add("system.string")
        TempArray(1).Add("Academic Year ID")
        TempArray(1).Add("True")

        TempArray(2).Add("WholeQualID")
        TempArray(2).Add("20")
        TempArray(2).Add("system.string")
        TempArray(2).Add("Whole Qual ID")
        TempArray(2).Add("True")

        TempArray(3).Add("QualificationDescription")
        TempArray(3).Add("50")
        TempArray(3).Add("system.string")
        TempArray(3).Add("Description")
        TempArray(3).Add("True")

        TempArray(4).Add("CohortCode")
        TempArray(4).Add("20")
        TempArray(4).Add("system.string")
        TempArray(4).Add("Cohort Code")
        TempArray(4).Add("True")

        TempArray(5).Add("CohortName")
        TempArray(5).Add("50")
        TempArray(5).Add("system.string")
        TempArray(5).Add("Cohort Name")
        TempArray(5).Add("True")

        TempArray(6).Add("QualificationCode")
        TempArray(6).Add("20")
        TempArray(6).Add("system.string")
        TempArray(6).Add("Qualification Code")
        TempArray(6).Add("True")

        TempArray(7).Add("QualificationCodeDescription")
        TempArray(7).Add("50")
        TempArray(7).Add("system.string")
        TempArray(7).Add("Code Description")
        TempArray(7).Add("True")

        TempArray(8).Add("Size")
        TempArray(8).Add("20")
        TempArray(8).Add("system.decimal")
        TempArray(8).Add("Size")
        TempArray(8).Add("True")

        TempArray(9).Add("SubjectCode")
        TempArray(9).Add("20")
        TempArray(9).Add("system.string")
        TempArray(9).Add("Subject Code")
        TempArray(9).Add("True")

        TempArray(10).Add("SubjectName")
        TempArray(10).Add("50")
        TempArray(10).Add("system.string")
        TempArray(10).Add("Subject Name")
        TempArray(10).Add("True")

        ' QualificationID shares the ID column's pattern of 1, system.int32 and False, and it sits
        ' among columns that all end in True.
        TempArray(11).Add("QualificationID")
        TempArray(11).Add("1")
        TempArray(11).Add("system.int32")
        TempArray(11).Add("QualificationID")
        TempArray(11).Add("False")

        TempArray(12).Add("GradeRange")
        TempArray(12).Add("50")
        TempArray(12).Add("system.string")
        TempArray(12).Add("Grade Range")
        TempArray(12).Add("True")

        Return TempArray
    End Function

    ''' <summary>
    ''' Returns a new enrolment-details variant of the qualification lookup on each read.
    ''' </summary>
    Public ReadOnly Property vQualificationLookup_EnrolmentDetailsColumnList() As List(Of List(Of String))
        Get
            Return vQualificationLookup_EnrolmentDetailsColumnArrayList()
        End Get
    End Property

    ''' <summary>
    ''' Builds twelve columns with the same identifiers as the qualification lookup, minus
    ''' AcademicYearID and QualificationID, plus LatestL3VANationalAcYr. Several columns that end in
    ''' True in that list end in False here, and some numeric texts differ, so the two
    ''' specifications are not interchangeable.
    ''' </summary>
    Private Function vQualificationLookup_EnrolmentDetailsColumnArrayList() As List(Of List(Of String))
        Dim TempArray As New List(Of List(Of String))
        ' The range 0 To 11 yields twelve inner lists, one per index from 0 through 11.
        For Counter As Integer = 0 To 11
            TempArray.Add(New List(Of String))
        Next

        TempArray(0).Add("ID")
        TempArray(0).Add("1")
        TempArray(0).Add("system.int32")
        TempArray(0).Add("ID")
        TempArray(0).Add("False")

        TempArray(1).Add("WholeQualID")
        TempArray(1).Add("20")
        TempArray(1).Add("system.string")
        TempArray(1).Add("Whole Qual ID")
        TempArray(1).Add("True")

        TempArray(2).Add("QualificationDescription")
        TempArray(2).Add("70")
        TempArray(2).Add("system.string")
        TempArray(2).Add("Description")
        TempArray(2).Add("True")

        ' CohortCode, QualificationCode, QualificationCodeDescription, SubjectCode and SubjectName
        ' end in False in this variant, while CohortName, Size and GradeRange end in True. The
        ' final flag therefore varies by column within the same list.
        TempArray(3).Add("CohortCode")
        TempArray(3).Add("20")
        TempArray(3).Add("system.string")
        TempArray(3).Add("Cohort Code")
        TempArray(3).Add("False")

        TempArray(4).Add("CohortName")
        TempArray(4).Add("12")
        TempArray(4).Add("system.string")
        TempArray(4).Add("Cohort Name")
        TempArray(4).Add("True")

        TempArray(5).Add("QualificationCode")
        TempArray(5).Add("20")
        TempArray(5).Add("system.string")
        TempArray(5).Add("Qualification Code")
        TempArray(5).Add("False")

        TempArray(6).Add("QualificationCodeDescription")
        TempArray(6).Add("50")
        TempArray(6).Add("system.string")
        TempArray(6).Add("Code Description")
        TempArray(6).Add("False")

        TempArray(7).Add("Size")
        TempArray(7).Add("10")
        TempArray(7).Add("system.decimal")
        TempArray(7).Add("Size")
        TempArray(7).Add("True")

        TempArray(8).Add("SubjectCode")
        TempArray(8).Add("20")
        TempArray(8).Add("system.string")
        TempArray(8).Add("Subject Code")
        TempArray(8).Add("False")

        TempArray(9).Add("SubjectName")
        TempArray(9).Add("50")
        TempArray(9).Add("system.string")
        TempArray(9).Add("Subject Name")
        TempArray(9).Add("False")

        ' GradeRange keeps its identifier but is labelled Subject Range here, whereas the
        ' qualification lookup labels the same identifier Grade Range.
        TempArray(10).Add("GradeRange")
        TempArray(10).Add("15")
        TempArray(10).Add("system.string")
        TempArray(10).Add("Subject Range")
        TempArray(10).Add("True")

        ' LatestL3VANationalAcYr is the one column not present in the qualification lookup. It is
        ' typed as text and labelled Latest National Data.
        TempArray(11).Add("LatestL3VANationalAcYr")
        TempArray(11).Add("10")
        TempArray(11).Add("system.string")
        TempArray(11).Add("Latest National Data")
        TempArray(11).Add("True")

        Return TempArray
    End Function

    ''' <summary>
    ''' Returns a new qualification-code grade lookup specification on each read.
    ''' </summary>
    Public ReadOnly Property vQualificationCodeGradeLookupColumnList() As List(Of List(Of String))
        Get
            Return vQualificationCodeGradeLookupColumnArrayList()
        End Get
    End Property

    ''' <summary>
    ''' Builds ten columns that map a qualification code and size to a grade, two alternative grade
    ''' spellings and a decimal Points value. QualNo and GradeNo follow at the end with 1 as numeric
    ''' text and False as the final flag.
    ''' </summary>
    Private Function vQualificationCodeGradeLookupColumnArrayList() As List(Of List(Of String))
        Dim TempArray As New List(Of List(Of String))
        ' The range 0 To 9 gives ten inner lists for indices 0 through 9.
        For Counter As Integer = 0 To 9
            TempArray.Add(New List(Of String))
        Next
        TempArray(0).Add("ID")
        TempArray(0).Add("1")
        TempArray(0).Add("system.int32")
        TempArray(0).Add("ID")
        TempArray(0).Add("False")

        TempArray(1).Add("QualificationCode")
        TempArray(1).Add("20")
        TempArray(1).Add("system.string")
        TempArray(1).Add("Qualification Code")
        TempArray(1).Add("True")

        TempArray(2).Add("QualificationCodeDescription")
        TempArray(2).Add("50")
        TempArray(2).Add("system.string")
        TempArray(2).Add("Code Description")
        TempArray(2).Add("True")

        TempArray(3).Add("Size")
        TempArray(3).Add("20")
        TempArray(3).Add("system.decimal")
        TempArray(3).Add("Size")
        TempArray(3).Add("True")

        TempArray(4).Add("Grade")
        TempArray(4).Add("30")
        TempArray(4).Add("system.string")
        TempArray(4).Add("Grade")
        TempArray(4).Add("True")

        ' AltGrade and AltGrade2 are separate string columns next to Grade, so a single row can
        ' carry up to three grade texts.
        TempArray(5).Add("AltGrade")
        TempArray(5).Add("30")
        TempArray(5).Add("system.string")
        TempArray(5).Add("Alternative Grade")
        TempArray(5).Add("True")

        TempArray(6).Add("AltGrade2")
        TempArray(6).Add("30")
        TempArray(6).Add("system.string")
        TempArray(6).Add("Alternative Grade 2")
        TempArray(6).Add("True")

        ' The type name from here on is written system.Decimal with a capital D, unlike the
        ' lowercase form in every other column. Any code that compares these type strings gets the
        ' same result for both forms only if the comparison ignores case.
        TempArray(7).Add("Points")
        TempArray(7).Add("30")
        TempArray(7).Add("system.Decimal")
        TempArray(7).Add("Points")
        TempArray(7).Add("True")

        TempArray(8).Add("QualNo")
        TempArray(8).Add("1")
        TempArray(8).Add("system.Decimal")
        TempArray(8).Add("Points")
        TempArray(8).Add("False")


        TempArray(9).Add("GradeNo")
        TempArray(9).Add("1")
        TempArray(9).Add("system.Decimal")
        TempArray(9).Add("Points")
        TempArray(9).Add("False")

        Return TempArray
    End Function


    ''' <summary>
    ''' Returns a new full enrolment specification on each read, so the forty-seven column lists are
    ''' rebuilt every time.
    ''' </summary>
    Public ReadOnly Property vEnrolmentColumnList() As List(Of List(Of String))
        Get
            Return vEnrolmentColumnArrayList()
        End Get
    End Property

    ''' <summary>
    ''' Builds forty-seven columns per enrolment. They cover student identity and demographics, the
    ''' learning aim and its level, start and end dates, completion and outcome IDs, course and
    ''' teaching group, the final grade, eight user-defined strings, two user-defined numbers, a
    ''' user-defined date, and VA, mapping and Ofqual size details.
    ''' </summary>
    Private Function vEnrolmentColumnArrayList() As List(Of List(Of String))
        Dim TempArray As New List(Of List(Of String))
        ' The range 0 To 46 gives forty-seven inner lists. The last filled index is 46, so adding
        ' a column means raising this bound together with the new index.
        For Counter As Integer = 0 To 46
            TempArray.Add(New List(Of String))
        Next

        TempArray(0).Add("ID")
        TempArray(0).Add("1")
        TempArray(0).Add("system.int32")
        TempArray(0).Add("ID")
        TempArray(0).Add("False")

        TempArray(1).Add("AcademicYearID")
        TempArray(1).Add("20")
        TempArray(1).Add("system.string")
        TempArray(1).Add("Academic Year ID")
        TempArray(1).Add("True")

        TempArray(2).Add("StudentRef")
        TempArray(2).Add("20")
        TempArray(2).Add("system.string")
        TempArray(2).Add("Student Ref")
        TempArray(2).Add("True")

        TempArray(3).Add("Surname")
        TempArray(3).Add("30")
        TempArray(3).Add("system.string")
        TempArray(3).Add("Surname")
        TempArray(3).Add("True")

        TempArray(4).Add("Forenames")
        TempArray(4).Add("30")
        TempArray(4).Add("system.string")
        TempArray(4).Add("Forenames")
        TempArray(4).Add("True")

        TempArray(5).Add("DOB")
        TempArray(5).Add("20")
        TempArray(5).Add("system.datetime")
        TempArray(5).Add("DOB")
        TempArray(5).Add("True")

        TempArray(6).Add("Gender")
        TempArray(6).Add("15")
        TempArray(6).Add("system.string")
        TempArray(6).Add("Gender")
        TempArray(6).Add("True")

        TempArray(7).Add("LearningAimRef")
        TempArray(7).Add("20")
        TempArray(7).Add("system.string")
        TempArray(7).Add("Learning Aim Ref")
        TempArray(7).Add("True")

        TempArray(8).Add("LearningAimRefTitle")
        TempArray(8).Add("50")
        TempArray(8).Add("system.string")
        TempArray(8).Add("Title")
        TempArray(8).Add("True")

        TempArray(9).Add("NotionalNVQLevel")
        TempArray(9).Add("10")
        TempArray(9).Add("system.string")
        TempArray(9).Add("Level")
        TempArray(9).Add("True")

        TempArray(10).Add("StartDate")
        TempArray(10).Add("20")
        TempArray(10).Add("system.datetime")
        TempArray(10).Add("Start Date")
        TempArray(10).Add("True")

        TempArray(11).Add("PlannedEndDate")
        TempArray(11).Add("20")
        TempArray(11).Add("system.datetime")
        TempArray(11).Add("Planned End Date")
        TempArray(11).Add("True")

        TempArray(12).Add("ActualEndDate")
        TempArray(12).Add("20")
        TempArray(12).Add("system.datetime")
        TempArray(12).Add("Actual End Date")
        TempArray(12).Add("True")

        ' CompletionID and OutcomeID are typed system.int32, so their values are numeric codes
        ' rather than descriptive text.
        TempArray(13).Add("CompletionID")
        TempArray(13).Add("20")
        TempArray(13).Add("system.int32")
        TempArray(13).Add("Completion ID")
        TempArray(13).Add("True")

        TempArray(14).Add("OutcomeID")
        TempArray(14).Add("20")
        TempArray(14).Add("system.int32")
        TempArray(14).Add("Outcome ID")
        TempArray(14).Add("True")

        TempArray(15).Add("CourseCode")
        TempArray(15).Add("20")
        TempArray(15).Add("system.string")
        TempArray(15).Add("Course Code")
        TempArray(15).Add("True")

        ' The identifier Title here is labelled Course Title, while LearningAimRefTitle above is
        ' labelled plain Title. The same label therefore belongs to a different identifier in this
        ' list than in the QOE lists.
        TempArray(16).Add("Title")
        TempArray(16).Add("30")
        TempArray(16).Add("system.string")
        TempArray(16).Add("Course Title")
        TempArray(16).Add("True")

        TempArray(17).Add("EnrolmentGrade")
        TempArray(17).Add("15")
        TempArray(17).Add("system.string")
        TempArray(17).Add("Enrolment (Final) Grade")
        TempArray(17).Add("True")

        ' The user-defined columns do not appear in index order by number. Strings 1 to 4, then
        ' the number and the date, come before strings 5 to 8 and the second number, so their
        ' index positions cannot be derived from their numeric suffixes.
        TempArray(18).Add("UserDefinedString1")
        TempArray(18).Add("15")
        TempArray(18).Add("system.string")
        TempArray(18).Add("UserDefinedString1")
        TempArray(18).Add("True")

        TempArray(19).Add("UserDefinedString2")
        TempArray(19).Add("15")
        TempArray(19).Add("system.string")
        TempArray(19).Add("UserDefinedString2")
        TempArray(19).Add("True")

        TempArray(20).Add("UserDefinedString3")
        TempArray(20).Add("15")
        TempArray(20).Add("system.string")
        TempArray(20).Add("UserDefinedString3")
        TempArray(20).Add("True")

        TempArray(21).Add("UserDefinedString4")
        TempArray(21).Add("15")
        TempArray(21).Add("system.string")
        TempArray(21).Add("UserDefinedString4")
        TempArray(21).Add("True")

        TempArray(22).Add("UserDefinedNumber")
        TempArray(22).Add("15")
        TempArray(22).Add("system.decimal")
        TempArray(22).Add("UserDefinedNumber")
        TempArray(22).Add("True")

        TempArray(23).Add("UserDefinedDate")
        TempArray(23).Add("15")
        TempArray(23).Add("system.datetime")
        TempArray(23).Add("UserDefinedDate")
        TempArray(23).Add("True")

        TempArray(24).Add("UserDefinedString5")
        TempArray(24).Add("15")
        TempArray(24).Add("system.string")
        TempArray(24).Add("UserDefinedString5")
        TempArray(24).Add("True")

        TempArray(25).Add("UserDefinedString6")
        TempArray(25).Add("15")
        TempArray(25).Add("system.string")
        TempArray(25).Add("UserDefinedString6")
        TempArray(25).Add("True")

        TempArray(26).Add("UserDefinedString7")
        TempArray(26).Add("15")
        TempArray(26).Add("system.string")
        TempArray(26).Add("UserDefinedString7")
        TempArray(26).Add("True")

        TempArray(27).Add("UserDefinedString8")
        TempArray(27).Add("15")
        TempArray(27).Add("system.string")
        TempArray(27).Add("UserDefinedString8")
        TempArray(27).Add("True")

        TempArray(28).Add("UserDefinedNumber2")
        TempArray(28).Add("15")
        TempArray(28).Add("system.decimal")
        TempArray(28).Add("UserDefinedNumber2")
        TempArray(28).Add("True")

        TempArray(29).Add("TeachingGroupCode")
        TempArray(29).Add("15")
        TempArray(29).Add("system.string")
        TempArray(29).Add("Teaching Group Code")
        TempArray(29).Add("True")

        TempArray(30).Add("TeachingGroupTitle")
        TempArray(30).Add("30")
        TempArray(30).Add("system.string")
        TempArray(30).Add("Teaching Group Title")
        TempArray(30).Add("True")

        ' StudentID follows the ID column's pattern of 1, system.int32 and False, which sets it
        ' apart from the surrounding descriptive columns that end in True.
        TempArray(31).Add("StudentID")
        TempArray(31).Add("1")
        TempArray(31).Add("system.int32")
        TempArray(31).Add("Student ID")
        TempArray(31).Add("False")

        TempArray(32).Add("WholeQualID")
        TempArray(32).Add("25")
        TempArray(32).Add("system.string")
        TempArray(32).Add("Whole Qual ID (L3VA)")
        TempArray(32).Add("True")

        ' LookupGrade and NoUpdateGradeOnImport both end in False, as ID and StudentID do, while
        ' the columns around them end in True.
        TempArray(33).Add("LookupGrade")
        TempArray(33).Add("25")
        TempArray(33).Add("system.string")
        TempArray(33).Add("LookupGrade")
        TempArray(33).Add("False")

        ' NoUpdateGradeOnImport is the only system.boolean column in this list. Its label, Import
        ' will not update Grade, states what a true value means.
        TempArray(34).Add("NoUpdateGradeOnImport")
        TempArray(34).Add("20")
        TempArray(34).Add("system.boolean")
        TempArray(34).Add("Import will not update Grade")
        TempArray(34).Add("False")

        TempArray(35).Add("CA_LearningAimRef")
        TempArray(35).Add("25")
        TempArray(35).Add("system.string")
        TempArray(35).Add("CA Mapped Learning Aim")
        TempArray(35).Add("True")

        TempArray(36).Add("VAScope")
        TempArray(36).Add("20")
        TempArray(36).Add("system.string")
        TempArray(36).Add("VA")
        TempArray(36).Add("True")

        ' WDNumDaysAfterStart and AgeOn31Aug are typed system.int32, so both hold whole-number
        ' counts.
        TempArray(37).Add("WDNumDaysAfterStart")
        TempArray(37).Add("20")
        TempArray(37).Add("system.int32")
        TempArray(37).Add("WD Num Days After Start")
        TempArray(37).Add("True")

        TempArray(38).Add("AgeOn31Aug")
        TempArray(38).Add("20")
        TempArray(38).Add("system.int32")
        TempArray(38).Add("Age On 31 Aug")
        TempArray(38).Add("True")

        TempArray(39).Add("EnrolLAimInScope")
        TempArray(39).Add("20")
        TempArray(39).Add("system.string")
        TempArray(39).Add("Enrol LAim In Scope")
        TempArray(39).Add("True")

        TempArray(40).Add("Size")
        TempArray(40).Add("20")
        TempArray(40).Add("system.decimal")
        TempArray(40).Add("Size")
        TempArray(40).Add("True")

        TempArray(41).Add("IsGraded")
        TempArray(41).Add("20")
        TempArray(41).Add("system.string")
        TempArray(41).Add("Is Graded?")
        TempArray(41).Add("True")

        TempArray(42).Add("VAType")
        TempArray(42).Add("20")
        TempArray(42).Add("system.string")
        TempArray(42).Add("VA Type")
        TempArray(42).Add("True")


        TempArray(43).Add("MappingInfo")
        TempArray(43).Add("20")
        TempArray(43).Add("system.string")
        TempArray(43).Add("Map Info")
        TempArray(43).Add("True")

        TempArray(44).Add("OfqualGradingScale")
        TempArray(44).Add("20")
        TempArray(44).Add("system.string")
        TempArray(44).Add("Ofqual Grading Scale")
        TempArray(44).Add("True")

        ' OfqualGLH is an integer column, while OfqualSize after it is decimal. They follow
        ' OfqualGradingScale and sit at indices 44 to 46, the last three positions created by the
        ' loop.
        TempArray(45).Add("OfqualGLH")
        TempArray(45).Add("20")
        TempArray(45).Add("system.int32")
        TempArray(45).Add("Ofqual GLH")
        TempArray(45).Add("True")


        TempArray(46).Add("OfqualSize")
        TempArray(46).Add("20")
        TempArray(46).Add("system.decimal")
        TempArray(46).Add("Ofqual Size")
        TempArray(46).Add("True")


        Return TempArray
    End Function

    ''' <summary>
    ''' Returns whatever vEnrolment_GroupedByCourseColumnArrayList builds, calling it again on every
    ''' read like the other properties in this class.
    ''' </summary>
    Public ReadOnly Property vEnrolment_GroupedByCourseColumnList() As List(Of List(Of String))
        Get
            Return vEnrolment_GroupedByCourseColumnArrayList()
        End Get
    End Property


End Class
