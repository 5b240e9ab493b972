' Builds column specifications for several English and maths grade, learning aim and student
' views, with each column held as a list of five strings. Each private builder first creates the
' right number of empty inner lists and then fills them by index with a field name, a numeric
' string, a lowercase .NET type name, a human-readable label and a True or False flag. Public
' read-only properties expose the builders. Because each Get calls its builder afresh, every read
' returns a newly built list that a caller can change without affecting later reads. Position in
' the outer list is the only column order the builders define, so entries are addressed by index.
Imports System.Windows.Forms.DataVisualization.Charting

Partial Public Class DataSourceColumnSpecification

    ''' <summary>
    ''' Private builder for a sixteen-column specification, reachable only from members of
    ''' DataSourceColumnSpecification.
    ''' </summary>
    Private Function vEngMatQOEPointsColumnArrayList() As List(Of List(Of String))

        ' The outer list starts empty, so any Item(n) call below would throw
        ' ArgumentOutOfRangeException until the loop has added an inner list for n.
        Dim list As New List(Of List(Of String))
        ' 0 To 15 runs sixteen times and creates indexes 0 through 15, and the last assignment
        ' below writes Item(15). Adding a column means raising this bound to the new highest
        ' index. Raising it without filling the new slot would leave an empty inner list in the
        ' result.
        For i = 0 To 15 '0 to +1 last column index denoted by value
            'the main data grid isn't read only, so if these won't be updated by the user in the grid they should be represented here as read only
            list.Add(New List(Of String))
        Next

        ' Every inner list gets its entries in a fixed order: field name, numeric string, type
        ' name, label, flag. Code that reads entries by position depends on that order, so a new
        ' column must add all five in the same sequence.
        list.Item(0).Add("ID")
        ' ID is the only column in this builder whose second entry is 1; the others use 20, except
        ' LearningAimRefTitle at 60.
        list.Item(0).Add("1")
        list.Item(0).Add("system.int32")
        list.Item(0).Add("ID")
        ' Flags are stored as text rather than Boolean; "True" and "False" are the spellings
        ' Boolean.Parse accepts if a consumer converts them.
        list.Item(0).Add("False")

        list.Item(1).Add("AcademicYearID")
        list.Item(1).Add("20")
        list.Item(1).Add("system.string")
        list.Item(1).Add("Academic Year ID")
        list.Item(1).Add("True")

        list.Item(2).Add("CurrentYear")
        list.Item(2).Add("20")
        list.Item(2).Add("system.string")
        list.Item(2).Add("Year")
        list.Item(2).Add("True")

        list.Item(3).Add("EntryLearningAimRef")
        list.Item(3).Add("20")
        list.Item(3).Add("system.string")
        list.Item(3).Add("Learning Aim Ref")
        list.Item(3).Add("True")

        ' EngMatStudentID is typed system.int32 yet shares the label Student Ref with the
        ' system.string StudentRef column at index 5, so the label alone does not identify a
        ' column.
        list.Item(4).Add("EngMatStudentID")
        list.Item(4).Add("20")
        list.Item(4).Add("system.int32")
        list.Item(4).Add("Student Ref")
        list.Item(4).Add("False")

        list.Item(5).Add("StudentRef")
        list.Item(5).Add("20")
        list.Item(5).Add("system.string")
        list.Item(5).Add("Student Ref")
        list.Item(5).Add("False")

        list.Item(6).Add("LearningAimRefTitle")
        list.Item(6).Add("60")
        list.Item(6).Add("system.string")
        list.Item(6).Add("Learning Aim Ref Title")
        list.Item(6).Add("True")

        list.Item(7).Add("Grade")
        list.Item(7).Add("20")
        list.Item(7).Add("system.string")
        list.Item(7).Add("Grade")
        list.Item(7).Add("True")

        list.Item(8).Add("MappedGrade")
        list.Item(8).Add("20")
        list.Item(8).Add("system.string")
        list.Item(8).Add("Mapped Grade")
        list.Item(8).Add("True")

        ' CappedPoints is the only system.decimal column in this builder.
        list.Item(9).Add("CappedPoints")
        list.Item(9).Add("20")
        list.Item(9).Add("system.decimal")
        list.Item(9).Add("Capped Points")
        list.Item(9).Add("True")

        list.Item(10).Add("EngMatType")
        list.Item(10).Add("20")
        list.Item(10).Add("system.string")
        list.Item(10).Add("Type")
        list.Item(10).Add("False")

        ' DateAwarded is the only system.datetime column in this builder.
        list.Item(11).Add("DateAwarded")
        list.Item(11).Add("20")
        list.Item(11).Add("system.datetime")
        list.Item(11).Add("Date Awarded")
        list.Item(11).Add("True")

        ' AwardedAcademicYearNo is system.int32 and flagged False, while AwardedAcademicYearID at
        ' index 13 is a system.string column flagged True.
        list.Item(12).Add("AwardedAcademicYearNo")
        list.Item(12).Add("20")
        list.Item(12).Add("system.int32")
        list.Item(12).Add("AwardedAcademicYearNo")
        list.Item(12).Add("False")

        list.Item(13).Add("AwardedAcademicYearID")
        list.Item(13).Add("20")
        list.Item(13).Add("system.string")
        list.Item(13).Add("Awarded Academic Year")
        list.Item(13).Add("True")

        list.Item(14).Add("PriorAttainment_AwardedYr")
        list.Item(14).Add("20")
        list.Item(14).Add("system.string")
        list.Item(14).Add("PriorAttainment Awarded Year")
        list.Item(14).Add("True")

        ' EngMatType already appears at index 10. This entry shares its field name and type but
        ' has a different label and a True flag where index 10 has False, so only position
        ' separates the two.
        list.Item(15).Add("EngMatType")
        list.Item(15).Add("20")
        list.Item(15).Add("system.string")
        list.Item(15).Add("Eng Mat Type")
        list.Item(15).Add("True")

        ' Each call builds a new instance, and nothing here keeps a reference to it, so changes
        ' made by the caller affect only the list it received.
        Return list
    End Function


    ''' <summary>
    ''' Builds a 23-column specification of student records in which English and maths progress
    ''' columns appear as two blocks in the same order.
    ''' </summary>
    Private Function vEngMatKS5PupColumnArrayList() As List(Of List(Of String))

        Dim list As New List(Of List(Of String))
        ' 0 To 22 yields 23 inner lists, and the final assignment writes Item(22), so the bound
        ' must match the highest index used.
        For i = 0 To 22 '0 to +1 last column index denoted by value
            'the main data grid isn't read only, so if these won't be updated by the user in the grid they should be represented here as read only
            list.Add(New List(Of String))
        Next

        ' As in every builder here, the ID column comes first, with second value 1 and flag False.
        list.Item(0).Add("ID")
        list.Item(0).Add("1")
        list.Item(0).Add("system.int32")
        list.Item(0).Add("ID")
        list.Item(0).Add("False")

        list.Item(1).Add("AcademicYearID")
        list.Item(1).Add("20")
        list.Item(1).Add("system.string")
        list.Item(1).Add("Academic Year ID")
        list.Item(1).Add("True")

        list.Item(2).Add("ForvusIndex")
        list.Item(2).Add("20")
        list.Item(2).Add("system.string")
        list.Item(2).Add("Forvus Index")
        list.Item(2).Add("True")

        list.Item(3).Add("Surname")
        list.Item(3).Add("20")
        list.Item(3).Add("system.string")
        list.Item(3).Add("Surname")
        list.Item(3).Add("True")

        list.Item(4).Add("Forename")
        list.Item(4).Add("20")
        list.Item(4).Add("system.string")
        list.Item(4).Add("Forename")
        list.Item(4).Add("True")

        list.Item(5).Add("Gender")
        list.Item(5).Add("20")
        list.Item(5).Add("system.string")
        list.Item(5).Add("Gender")
        list.Item(5).Add("True")

        list.Item(6).Add("DateOfBirth")
        list.Item(6).Add("20")
        list.Item(6).Add("system.datetime")
        list.Item(6).Add("Date Of Birth")
        list.Item(6).Add("True")

        ' Age is system.int32 and sits beside DateOfBirth, which is system.datetime; the
        ' specification lists both as separate columns.
        list.Item(7).Add("Age")
        list.Item(7).Add("20")
        list.Item(7).Add("system.int32")
        list.Item(7).Add("Age")
        list.Item(7).Add("True")

        ' English columns occupy indexes 8 through 14 and maths columns 15 through 21, in the same
        ' sequence: in-measure, progress, baseline, highest points, exempt, capped progress, claim
        ' year. Index n in the English block therefore matches index n + 7 in the maths block; for
        ' example, English_CappedProgress is at 13 and Maths_CappedProgress is at 20.
        list.Item(8).Add("StudentinEnglishprogressmeasure")
        list.Item(8).Add("20")
        list.Item(8).Add("system.string")
        list.Item(8).Add("Student in English progress measure")
        list.Item(8).Add("True")

        ' The progress, baseline, highest-points and capped progress columns are system.decimal,
        ' while the in-measure, exempt and claim year columns are system.string.
        list.Item(9).Add("ProgressmadeinEnglish")
        list.Item(9).Add("20")
        list.Item(9).Add("system.decimal")
        list.Item(9).Add("Progress made in English")
        list.Item(9).Add("True")

        list.Item(10).Add("BaselinepointsforEnglishprogressmeasure")
        list.Item(10).Add("20")
        list.Item(10).Add("system.decimal")
        list.Item(10).Add("Baseline points for English progress measure")
        list.Item(10).Add("True")

        list.Item(11).Add("HighestpointsinEnglish")
        list.Item(11).Add("20")
        list.Item(11).Add("system.decimal")
        list.Item(11).Add("Highest points in English")
        list.Item(11).Add("True")

        list.Item(12).Add("StudentexemptfromEnglishprogressmeasure")
        list.Item(12).Add("20")
        list.Item(12).Add("system.string")
        list.Item(12).Add("Student exempt from English progress measure")
        list.Item(12).Add("True")

        list.Item(13).Add("English_CappedProgress")
        list.Item(13).Add("20")
        list.Item(13).Add("system.decimal")
        list.Item(13).Add("English Progress (from Summary)")
        list.Item(13).Add("True")

        list.Item(14).Add("English_ClaimYear")
        list.Item(14).Add("20")
        list.Item(14).Add("system.string")
        list.Item(14).Add("English Expected Claim Year (from Summary)")
        list.Item(14).Add("True")

        list.Item(15).Add("StudentinMathsprogressmeasure")
        list.Item(15).Add("20")
        list.Item(15).Add("system.string")
        list.Item(15).Add("Student in Maths progress measure")
        list.Item(15).Add("True")

        list.Item(16).Add("ProgressmadeinMaths")
        list.Item(16).Add("20")
        list.Item(16).Add("system.decimal")
        list.Item(16).Add("Progress made in Maths")
        list.Item(16).Add("True")

        list.Item(17).Add("BaselinepointsforMathsprogressmeasure")
        list.Item(17).Add("20")
        list.Item(17).Add("system.decimal")
        list.Item(17).Add("Baseline points for Maths progress measure")
        list.Item(17).Add("True")

        list.Item(18).Add("HighestpointsinMaths")
        list.Item(18).Add("20")
        list.Item(18).Add("system.decimal")
        list.Item(18).Add("Highest points in Maths")
        list.Item(18).Add("True")

        list.Item(19).Add("StudentexemptfromMathsprogressmeasure")
        list.Item(19).Add("20")
        list.Item(19).Add("system.string")
        list.Item(19).Add("Student exempt from Maths progress measure")
        list.Item(19).Add("True")

        list.Item(20).Add("Maths_CappedProgress")
        list.Item(20).Add("20")
        list.Item(20).Add("system.decimal")
        list.Item(20).Add("Maths Progress (from Summary)")
        list.Item(20).Add("True")

        list.Item(21).Add("Maths_ClaimYear")
        list.Item(21).Add("20")
        list.Item(21).Add("system.string")
        list.Item(21).Add("Maths Expected Claim Year (from Summary)")
        list.Item(21).Add("True")

        ' StudentRef is appended last rather than placed next to the name fields, so code that
        ' reads it by index must use 22.
        list.Item(22).Add("StudentRef")
        list.Item(22).Add("20")
        list.Item(22).Add("system.string")
        list.Item(22).Add("StudentRef")
        list.Item(22).Add("True")

        Return list
    End Function
    ''' <summary>
    ''' Each Get calls the builder, so every read allocates and fills a fresh 23-entry list, and a
    ''' caller reading it in a loop rebuilds it each time.
    ''' </summary>
    Public ReadOnly Property vEngMatKS5PupColumnList As List(Of List(Of String))
        Get
            Return vEngMatKS5PupColumnArrayList()
        End Get
    End Property

    ''' <summary>
    ''' Builds the seven-column student search detail specification. Unlike the other builders, it
    ''' creates its inner lists with a collection initializer instead of a loop.
    ''' </summary>
    Private Function EngMatStudentKS5PupSearch_DetailsColumnArrayList() As List(Of List(Of String))

        ' The seven New List(Of String) entries give indexes 0 through 6, matching the highest
        ' Item index used below, so adding a column requires adding another entry here.
        Dim list As New List(Of List(Of String)) From {
            New List(Of String),
            New List(Of String),
            New List(Of String),
            New List(Of String),
            New List(Of String),
            New List(Of String),
            New List(Of String)
        }

        list.Item(0).Add("ID")
        list.Item(0).Add("1")
        list.Item(0).Add("system.int32")
        list.Item(0).Add("ID")
        list.Item(0).Add("False")

        list.Item(1).Add("AcademicYearID")
        ' Second values in this builder vary by column (15, 20, 30 and 10) instead of mostly
        ' repeating 20.
        list.Item(1).Add("15")
        list.Item(1).Add("system.string")
        list.Item(1).Add("Academic Year")
        list.Item(1).Add("True")

        list.Item(2).Add("StudentRef")
        list.Item(2).Add("20")
        list.Item(2).Add("system.string")
        list.Item(2).Add("Student Ref")
        list.Item(2).Add("True")

        ' This specification names the column Forenames, while the KS5 pupil specification uses
        ' Forename, so the two cannot be matched by field name.
        list.Item(3).Add("Forenames")
        list.Item(3).Add("30")
        list.Item(3).Add("system.string")
        list.Item(3).Add("Forenames")
        list.Item(3).Add("True")

        list.Item(4).Add("Surname")
        list.Item(4).Add("30")
        list.Item(4).Add("system.string")
        list.Item(4).Add("Surname")
        list.Item(4).Add("True")

        list.Item(5).Add("Gender")
        list.Item(5).Add("10")
        list.Item(5).Add("system.string")
        list.Item(5).Add("Gender")
        list.Item(5).Add("True")

        ' DOB is system.datetime, the only column here besides ID that is not system.string.
        list.Item(6).Add("DOB")
        list.Item(6).Add("20")
        list.Item(6).Add("system.datetime")
        list.Item(6).Add("DOB")
        list.Item(6).Add("True")

        Return list
    End Function

    ''' <summary>
    ''' Returns a newly built seven-column list on each read.
    ''' </summary>
    Public ReadOnly Property EngMatStudentKS5PupSearch_DetailsColumnList As List(Of List(Of String))
        Get
            Return EngMatStudentKS5PupSearch_DetailsColumnArrayList()
        End Get
    End Property

    ''' <summary>
    ''' Builds a four-column learning aim specification with reference, title and type after the ID.
    ''' </summary>
    Private Function vEngMatDistinctLearningAimBaseColumnArrayList() As List(Of List(Of String))

        '   Creates a column list to which
        '   represents the fields in the tables:
        '        vEngMatDistinctLearningAimBase


        Dim list As New List(Of List(Of String))
        ' 0 To 3 gives four inner lists, indexes 0 to 3, matching the four columns filled below.
        For i = 0 To 3 '0 to +1 last column index denoted by value
            'the main data grid isn't read only, so if these won't be updated by the user in the grid they should be represented here as read only
            list.Add(New List(Of String))
        Next

        list.Item(0).Add("ID")
        list.Item(0).Add("1")
        list.Item(0).Add("system.int32")
        list.Item(0).Add("ID")
        list.Item(0).Add("False")

        list.Item(1).Add("LearningAimRef")
        list.Item(1).Add("20")
        list.Item(1).Add("system.string")
        list.Item(1).Add("LearningAimRef")
        list.Item(1).Add("True")

        list.Item(2).Add("LearningAimTitle")
        ' LearningAimTitle uses 40 as its second value, the only column in this builder not using
        ' 1 or 20.
        list.Item(2).Add("40")
        list.Item(2).Add("system.string")
        list.Item(2).Add("LearningAimTitle")
        list.Item(2).Add("True")

        list.Item(3).Add("EngMatType")
        list.Item(3).Add("20")
        list.Item(3).Add("system.string")
        list.Item(3).Add("EngMatType")
        list.Item(3).Add("True")

        Return list

    End Function

    ''' <summary>
    ''' Each read rebuilds the four-column list.
    ''' </summary>
    Public ReadOnly Property vEngMatDistinctLearningAimBaseColumnList As List(Of List(Of String))
        Get
            Return vEngMatDistinctLearningAimBaseColumnArrayList()
        End Get
    End Property


    ''' <summary>
    ''' Builds the progress counterpart of the distinct learning aim specification. It adds
    ''' AcademicYearID at index 1 and Approved at the end, which moves LearningAimRef,
    ''' LearningAimTitle and EngMatType one position later than in the base version.
    ''' </summary>
    Private Function vEngMatDistinctLearningAimProgressColumnArrayList() As List(Of List(Of String))

        Dim list As New List(Of List(Of String))
        ' 0 To 5 creates six inner lists for indexes 0 through 5.
        For i = 0 To 5 '0 to +1 last column index denoted by value
            'the main data grid isn't read only, so if these won't be updated by the user in the grid they should be represented here as read only
            list.Add(New List(Of String))
        Next

        list.Item(0).Add("ID")
        list.Item(0).Add("1")
        list.Item(0).Add("system.int32")
        list.Item(0).Add("ID")
        list.Item(0).Add("False")

        list.Item(1).Add("AcademicYearID")
        list.Item(1).Add("20")
        list.Item(1).Add("system.string")
        list.Item(1).Add("Academic Year ID")
        list.Item(1).Add("True")

        list.Item(2).Add("LearningAimRef")
        list.Item(2).Add("20")
        list.Item(2).Add("system.string")
        list.Item(2).Add("LearningAimRef")
        list.Item(2).Add("True")

        list.Item(3).Add("LearningAimTitle")
        list.Item(3).Add("40")
        list.Item(3).Add("system.string")
        list.Item(3).Add("LearningAimTitle")
        list.Item(3).Add("True")

        list.Item(4).Add("EngMatType")
        list.Item(4).Add("20")
        list.Item(4).Add("system.string")
        list.Item(4).Add("EngMatType")
        list.Item(4).Add("True")

        ' Approved is declared system.string, whereas DisplayInWeb in the progress grade reference
        ' is declared system.boolean.
        list.Item(5).Add("Approved")
        list.Item(5).Add("20")
        list.Item(5).Add("system.string")
        list.Item(5).Add("Approved")
        list.Item(5).Add("True")

        Return list

    End Function

    ''' <summary>
    ''' Every read returns a freshly built six-entry list.
    ''' </summary>
    Public ReadOnly Property vEngMatDistinctLearningAimProgressColumnList As List(Of List(Of String))
        Get
            Return vEngMatDistinctLearningAimProgressColumnArrayList()
        End Get
    End Property

    ''' <summary>
    ''' Builds the seventeen-column base grade reference: grade and points columns followed by ten
    ''' alternative grade columns.
    ''' </summary>
    Private Function vEngMatLearningAimBaseGrades_ReferenceColumnArrayList() As List(Of List(Of String))

        '   Creates a column list to which
        '   represents the fields in the tables:
        '        vEngMatLearningAimBaseGrades_Reference


        Dim list As New List(Of List(Of String))
        ' 0 To 16 yields seventeen lists. AltGrade1 through AltGrade10 fill indexes 7 to 16, so
        ' AltGradeN sits at index N + 6.
        For i = 0 To 16 '0 to +1 last column index denoted by value
            'the main data grid isn't read only, so if these won't be updated by the user in the grid they should be represented here as read only
            list.Add(New List(Of String))
        Next

        list.Item(0).Add("ID")
        list.Item(0).Add("1")
        list.Item(0).Add("system.int32")
        list.Item(0).Add("ID")
        list.Item(0).Add("False")

        list.Item(1).Add("LearningAimRef")
        list.Item(1).Add("20")
        list.Item(1).Add("system.string")
        list.Item(1).Add("LearningAimRef")
        list.Item(1).Add("True")

        list.Item(2).Add("Description")
        list.Item(2).Add("40")
        list.Item(2).Add("system.string")
        list.Item(2).Add("Description")
        list.Item(2).Add("True")

        list.Item(3).Add("Grade")
        list.Item(3).Add("20")
        list.Item(3).Add("system.string")
        list.Item(3).Add("Grade")
        list.Item(3).Add("True")

        ' CappedPoints and CappedPoints_from1920 are both system.decimal and sit side by side at
        ' indexes 4 and 5.
        list.Item(4).Add("CappedPoints")
        list.Item(4).Add("20")
        list.Item(4).Add("system.decimal")
        list.Item(4).Add("Capped Points")
        list.Item(4).Add("True")

        list.Item(5).Add("CappedPoints_from1920")
        list.Item(5).Add("20")
        list.Item(5).Add("system.decimal")
        list.Item(5).Add("Capped Points from 19/20")
        list.Item(5).Add("True")

        list.Item(6).Add("EngMatType")
        list.Item(6).Add("20")
        list.Item(6).Add("system.string")
        list.Item(6).Add("EngMatType")
        list.Item(6).Add("True")

        ' The ten alternative grade columns are all system.string with second value 20 and flag
        ' True, and they differ only in the number in their name and label.
        list.Item(7).Add("AltGrade1")
        list.Item(7).Add("20")
        list.Item(7).Add("system.string")
        list.Item(7).Add("Alt Grade 1")
        list.Item(7).Add("True")

        list.Item(8).Add("AltGrade2")
        list.Item(8).Add("20")
        list.Item(8).Add("system.string")
        list.Item(8).Add("Alt Grade 2")
        list.Item(8).Add("True")

        list.Item(9).Add("AltGrade3")
        list.Item(9).Add("20")
        list.Item(9).Add("system.string")
        list.Item(9).Add("Alt Grade 3")
        list.Item(9).Add("True")

        list.Item(10).Add("AltGrade4")
        list.Item(10).Add("20")
        list.Item(10).Add("system.string")
        list.Item(10).Add("Alt Grade 4")
        list.Item(10).Add("True")

        list.Item(11).Add("AltGrade5")
        list.Item(11).Add("20")
        list.Item(11).Add("system.string")
        list.Item(11).Add("Alt Grade 5")
        list.Item(11).Add("True")

        list.Item(12).Add("AltGrade6")
        list.Item(12).Add("20")
        list.Item(12).Add("system.string")
        list.Item(12).Add("Alt Grade 6")
        list.Item(12).Add("True")

        list.Item(13).Add("AltGrade7")
        list.Item(13).Add("20")
        list.Item(13).Add("system.string")
        list.Item(13).Add("Alt Grade 7")
        list.Item(13).Add("True")

        list.Item(14).Add("AltGrade8")
        list.Item(14).Add("20")
        list.Item(14).Add("system.string")
        list.Item(14).Add("Alt Grade 8")
        list.Item(14).Add("True")

        list.Item(15).Add("AltGrade9")
        list.Item(15).Add("20")
        list.Item(15).Add("system.string")
        list.Item(15).Add("Alt Grade 9")
        list.Item(15).Add("True")

        list.Item(16).Add("AltGrade10")
        list.Item(16).Add("20")
        list.Item(16).Add("system.string")
        list.Item(16).Add("Alt Grade 10")
        list.Item(16).Add("True")

        Return list

    End Function

    ''' <summary>
    ''' Rebuilds the seventeen-column list on each read.
    ''' </summary>
    Public ReadOnly Property vEngMatLearningAimBaseGrades_ReferenceColumnList As List(Of List(Of String))
        Get
            Return vEngMatLearningAimBaseGrades_ReferenceColumnArrayList()
        End Get
    End Property

    ''' <summary>
    ''' Builds the thirty-column progress grade reference: the base grade columns plus DisplayInWeb,
    ''' ten alternative grades and one Approved column per year code.
    ''' </summary>
    Private Function vEngMatLearningAimProgressGrades_ReferenceColumnArrayList() As List(Of List(Of String))

        '   Creates a column list to which
        '   represents the fields in the tables:
        '        vEngMatLearningAimProgressGrades_Reference


        Dim list As New List(Of List(Of String))
        ' 0 To 29 creates thirty lists. Eight leading columns fill 0 to 7, AltGrade1 to AltGrade10
        ' fill 8 to 17, and twelve Approved columns fill 18 to 29, giving 8 + 10 + 12 = 30.
        For i = 0 To 29 '0 to +1 last column index denoted by value
            'the main data grid isn't read only, so if these won't be updated by the user in the grid they should be represented here as read only
            list.Add(New List(Of String))
        Next

        list.Item(0).Add("ID")
        list.Item(0).Add("1")
        list.Item(0).Add("system.int32")
        list.Item(0).Add("ID")
        list.Item(0).Add("False")

        list.Item(1).Add("LearningAimRef")
        list.Item(1).Add("20")
        list.Item(1).Add("system.string")
        list.Item(1).Add("Learning Aim Ref")
        list.Item(1).Add("True")

        list.Item(2).Add("Description")
        ' Description uses 60 here, where the base grade reference uses 40.
        list.Item(2).Add("60")
        list.Item(2).Add("system.string")
        list.Item(2).Add("Description")
        list.Item(2).Add("True")

        list.Item(3).Add("Grade")
        list.Item(3).Add("20")
        list.Item(3).Add("system.string")
        list.Item(3).Add("Grade")
        list.Item(3).Add("True")

        list.Item(4).Add("CappedPoints")
        list.Item(4).Add("20")
        list.Item(4).Add("system.decimal")
        list.Item(4).Add("Capped Points")
        list.Item(4).Add("True")

        list.Item(5).Add("CappedPoints_from1920")
        list.Item(5).Add("20")
        list.Item(5).Add("system.decimal")
        list.Item(5).Add("Capped Points from 19/20")
        list.Item(5).Add("True")

        list.Item(6).Add("EngMatType")
        list.Item(6).Add("20")
        list.Item(6).Add("system.string")
        list.Item(6).Add("EngMat Type")
        list.Item(6).Add("True")

        ' DisplayInWeb is the only system.boolean column among these builders. Placing it at index
        ' 7 moves each AltGradeN to index N + 7, one later than in the base reference.
        list.Item(7).Add("DisplayInWeb")
        list.Item(7).Add("20")
        list.Item(7).Add("system.boolean")
        list.Item(7).Add("Display In Web")
        list.Item(7).Add("True")

        list.Item(8).Add("AltGrade1")
        list.Item(8).Add("20")
        list.Item(8).Add("system.string")
        list.Item(8).Add("Alt Grade 1")
        list.Item(8).Add("True")

        list.Item(9).Add("AltGrade2")
        list.Item(9).Add("20")
        list.Item(9).Add("system.string")
        list.Item(9).Add("Alt Grade 2")
        list.Item(9).Add("True")

        list.Item(10).Add("AltGrade3")
        list.Item(10).Add("20")
        list.Item(10).Add("system.string")
        list.Item(10).Add("Alt Grade 3")
        list.Item(10).Add("True")

        list.Item(11).Add("AltGrade4")
        list.Item(11).Add("20")
        list.Item(11).Add("system.string")
        list.Item(11).Add("Alt Grade 4")
        list.Item(11).Add("True")

        list.Item(12).Add("AltGrade5")
        list.Item(12).Add("20")
        list.Item(12).Add("system.string")
        list.Item(12).Add("Alt Grade 5")
        list.Item(12).Add("True")

        list.Item(13).Add("AltGrade6")
        list.Item(13).Add("20")
        list.Item(13).Add("system.string")
        list.Item(13).Add("Alt Grade 6")
        list.Item(13).Add("True")

        list.Item(14).Add("AltGrade7")
        list.Item(14).Add("20")
        list.Item(14).Add("system.string")
        list.Item(14).Add("Alt Grade 7")
        list.Item(14).Add("True")

        list.Item(15).Add("AltGrade8")
        list.Item(15).Add("20")
        list.Item(15).Add("system.string")
        list.Item(15).Add("Alt Grade 8")
        list.Item(15).Add("True")

        list.Item(16).Add("AltGrade9")
        list.Item(16).Add("20")
        list.Item(16).Add("system.string")
        list.Item(16).Add("Alt Grade 9")
        list.Item(16).Add("True")

        list.Item(17).Add("AltGrade10")
        list.Item(17).Add("20")
        list.Item(17).Add("system.string")
        list.Item(17).Add("Alt Grade 10")
        list.Item(17).Add("True")

        ' Approved1516 carries False in the flag position, while each later Approved column
        ' carries True.
        list.Item(18).Add("Approved1516")
        list.Item(18).Add("20")
        list.Item(18).Add("system.string")
        list.Item(18).Add("1516 Approved")
        list.Item(18).Add("False")

        ' Approved columns run in year-code order, one per index, ending with Approved2627 at 29.
        ' A further year column appended after it would need the loop bound raised to 30.
        list.Item(19).Add("Approved1617")
        list.Item(19).Add("20")
        list.Item(19).Add("system.string")
        list.Item(19).Add("1617 Approved")
        list.Item(19).Add("True")

        list.Item(20).Add("Approved1718")
        list.Item(20).Add("20")
        list.Item(20).Add("system.string")
        list.Item(20).Add("1718 Approved")
        list.Item(20).Add("True")

        list.Item(21).Add("Approved1819")
        list.Item(21).Add("20")
        list.Item(21).Add("system.string")
        list.Item(21).Add("1819 Approved")
        list.Item(21).Add("True")

        list.Item(22).Add("Approved1920")
        list.Item(22).Add("20")
        list.Item(22).Add("system.string")
        list.Item(22).Add("1920 Approved")
        list.Item(22).Add("True")

        list.Item(23).Add("Approved2021")
        list.Item(23).Add("20")
        list.Item(23).Add("system.string")
        list.Item(23).Add("2021 Approved")
        list.Item(23).Add("True")

        list.Item(24).Add("Approved2122")
        list.Item(24).Add("20")
        list.Item(24).Add("system.string")
        list.Item(24).Add("2122 Approved")
        list.Item(24).Add("True")

        list.Item(25).Add("Approved2223")
        list.Item(25).Add("20")
        list.Item(25).Add("system.string")
        list.Item(25).Add("2223 Approved")
        list.Item(25).Add("True")

        list.Item(26).Add("Approved2324")
        list.Item(26).Add("20")
        list.Item(26).Add("system.string")
        list.Item(26).Add("2324 Approved")
        list.Item(26).Add("True")

        list.Item(27).Add("Approved2425")
        list.Item(27).Add("20")
        list.Item(27).Add("system.string")
        list.Item(27).Add("2425 Approved")
        list.Item(27).Add("True")

        list.Item(28).Add("Approved2526")
        list.Item(28).Add("20")
        list.Item(28).Add("system.string")
        list.Item(28).Add("2526 Approved")
        list.Item(28).Add("True")

        list.Item(29).Add("Approved2627")
        list.Item(29).Add("20")
        list.Item(29).Add("system.string")
        list.Item(29).Add("2627 Approved")
        list.Item(29).Add("True")

        Return list

    End Function

    ''' <summary>
    ''' Each read rebuilds the thirty-entry list.
    ''' </summary>
    Public ReadOnly Property vEngMatLearningAimProgressGrades_ReferenceColumnList As List(Of List(Of String))
        Get
            Return vEngMatLearningAimProgressGrades_ReferenceColumnArrayList()
        End Get
    End Property

    ''' <summary>
    ''' Builds the nineteen-column specification of in-year grades, combining student and course IDs
    ''' with completion, grade, points and ten alternative grade columns.
    ''' </summary>
    Private Function vEngMatInYearAvailableGradesColumnArrayList() As List(Of List(Of String))


        Dim list As New List(Of List(Of String))
        ' 0 To 18 produces nineteen lists. With nine leading columns at 0 to 8, AltGradeN sits at
        ' index N + 8, so AltGrade10 is at 18.
        For i = 0 To 18 '0 to +1 last column index denoted by value
            'the main data grid isn't read only, so if these won't be updated by the user in the grid they should be represented here as read only
            list.Add(New List(Of String))
        Next

        list.Item(0).Add("ID")
        list.Item(0).Add("1")
        list.Item(0).Add("system.int32")
        list.Item(0).Add("ID")
        list.Item(0).Add("False")

        ' EngMatStudentID and CourseID are system.int32 with flag False, like the ID column, while
        ' the descriptive columns carry True.
        list.Item(1).Add("EngMatStudentID")
        list.Item(1).Add("15")
        list.Item(1).Add("system.int32")
        list.Item(1).Add("EngMatStudentID")
        list.Item(1).Add("False")

        list.Item(2).Add("LearningAimRef")
        list.Item(2).Add("20")
        list.Item(2).Add("system.string")
        list.Item(2).Add("Learning Aim Ref")
        list.Item(2).Add("True")

        list.Item(3).Add("Description")
        list.Item(3).Add("50")
        list.Item(3).Add("system.string")
        list.Item(3).Add("Description")
        list.Item(3).Add("True")

        list.Item(4).Add("CourseID")
        list.Item(4).Add("20")
        list.Item(4).Add("system.int32")
        list.Item(4).Add("CourseID")
        list.Item(4).Add("False")

        list.Item(5).Add("Completion")
        list.Item(5).Add("20")
        list.Item(5).Add("system.string")
        list.Item(5).Add("Completion")
        list.Item(5).Add("True")

        list.Item(6).Add("Grade")
        ' Second values here are smaller than in the reference builders: Grade uses 10, and the
        ' points and alternative grade columns use 15.
        list.Item(6).Add("10")
        list.Item(6).Add("system.string")
        list.Item(6).Add("Grade")
        list.Item(6).Add("True")

        list.Item(7).Add("CappedPoints")
        list.Item(7).Add("15")
        list.Item(7).Add("system.decimal")
        list.Item(7).Add("Capped Points")
        list.Item(7).Add("True")

        list.Item(8).Add("CappedPoints_from1920")
        list.Item(8).Add("15")
        list.Item(8).Add("system.decimal")
        list.Item(8).Add("Capped Points from 1920")
        list.Item(8).Add("True")

        list.Item(9).Add("AltGrade1")
        list.Item(9).Add("15")
        list.Item(9).Add("system.string")
        list.Item(9).Add("Alt Grade 1")
        list.Item(9).Add("True")

        list.Item(10).Add("AltGrade2")
        list.Item(10).Add("15")
        list.Item(10).Add("system.string")
        list.Item(10).Add("Alt Grade 2")
        list.Item(10).Add("True")

        list.Item(11).Add("AltGrade3")
        list.Item(11).Add("15")
        list.Item(11).Add("system.string")
        list.Item(11).Add("Alt Grade 3")
        list.Item(11).Add("True")

        list.Item(12).Add("AltGrade4")
        list.Item(12).Add("15")
        list.Item(12).Add("system.string")
        list.Item(12).Add("Alt Grade 4")
        list.Item(12).Add("True")

        list.Item(13).Add("AltGrade5")
        list.Item(13).Add("15")
        list.Item(13).Add("system.string")
        list.Item(13).Add("Alt Grade 5")
        list.Item(13).Add("True")

        list.Item(14).Add("AltGrade6")
        list.Item(14).Add("15")
        list.Item(14).Add("system.string")
        list.Item(14).Add("Alt Grade 6")
        list.Item(14).Add("True")

        list.Item(15).Add("AltGrade7")
        list.Item(15).Add("15")
        list.Item(15).Add("system.string")
        list.Item(15).Add("Alt Grade 7")
        list.Item(15).Add("True")

        list.Item(16).Add("AltGrade8")
        list.Item(16).Add("15")
        list.Item(16).Add("system.string")
        list.Item(16).Add("Alt Grade 8")
        list.Item(16).Add("True")

        list.Item(17).Add("AltGrade9")
        list.Item(17).Add("15")
        list.Item(17).Add("system.string")
        list.Item(17).Add("Alt Grade 9")
        list.Item(17).Add("True")

        list.Item(18).Add("AltGrade10")
        list.Item(18).Add("15")
        list.Item(18).Add("system.string")
        list.Item(18).Add("Alt Grade 10")
        list.Item(18).Add("True")

        Return list

    End Function

    ''' <summary>
    ''' Each read rebuilds the nineteen-entry list.
    ''' </summary>
    Public ReadOnly Property vEngMatInYearAvailableGradesColumnList As List(Of List(Of String))
        Get
            Return vEngMatInYearAvailableGradesColumnArrayList()
        End Get
    End Property

    ''' <summary>
    ''' Passes through whatever EngMatvInYearGradeColumnArrayList returns, with no caching in the
    ''' property, so that function runs on every read.
    ''' </summary>
    Public ReadOnly Property EngMatvInYearGradeColumnList As List(Of List(Of String))
        Get
            Return EngMatvInYearGradeColumnArrayList()
        End Get
    End Property

End Class
