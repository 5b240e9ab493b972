' Defines, as one part of DataSourceColumnSpecification, fixed column descriptions held as nested
' string lists, one set per data set: frozen target grades, national progress bands, English and
' maths enrolments, students, entry learning aims and a grading-scheme table. Each public
' read-only property calls a private builder. The builder first creates a set number of empty
' inner lists, then fills each one with exactly five strings in a fixed order: column name, a
' numeric string, a lowercase .NET type name, a human-readable label and a "True"/"False" required
' flag. Nothing is cached or shared between calls, so every property read runs its builder again
' and returns new lists. A caller can therefore change what it gets back without affecting later
' reads. Columns come back in index order, so the position of an entry in the outer list is the
' position of that column in the set.
Imports System.Data.SqlClient

Imports System
Imports System.Windows.Forms


Partial Public Class DataSourceColumnSpecification


    ''' <summary>
    ''' Builds the six-entry description for the grading-scheme table. Only Grade and Points are
    ''' flagged as required; ID, GradeNo, VAType and OfqualGradingScheme carry "False". It follows
    ''' the same five-string layout as the public builders below, so any code that reads one set by
    ''' position can read this one too.
    ''' </summary>
    Private Function vGradingScheme_PassOnly_Graded_NoGradeColumnArrayList() As System.Collections.Generic.List(Of System.Collections.Generic.List(Of String))
        ' The outer list holds one inner list per column. It starts empty, and the loop below
        ' gives it its slots before any index is used.
        Dim vArrayList = New System.Collections.Generic.List(Of System.Collections.Generic.List(Of String))

        ' The loop creates six empty inner lists, at indexes 0 to 5, before the indexed Add calls
        ' run, because indexing an empty List throws. The upper bound must equal the highest index
        ' filled below. If a seventh column is written as vArrayList(6) without raising the bound
        ' to 6, that access throws ArgumentOutOfRangeException. If the bound is raised without
        ' filling the new slot, an empty inner list is returned with no name or type.
        For i As Integer = 0 To 5
            vArrayList.Add(New System.Collections.Generic.List(Of String))
        Next

        ' Every entry is built from five Adds in this order: name, numeric string, type name,
        ' label, required flag. Position is the only thing that tells these fields apart, so
        ' reordering the Adds silently swaps meanings, for example making "1" read as the type.
        vArrayList(0).Add("ID")
        vArrayList(0).Add("1")
        vArrayList(0).Add("system.int32")
        vArrayList(0).Add("ID")
        vArrayList(0).Add("False") ' required

        ' Grade is typed system.string, not numeric, so a grade value is kept as text. The numeric
        ' string here is "10" where the ID entry uses "1".
        vArrayList(1).Add("Grade")
        vArrayList(1).Add("10")
        vArrayList(1).Add("system.string")
        vArrayList(1).Add("Grade")
        vArrayList(1).Add("True") ' required

        ' Points is the only decimal column in this set. Its label is the same as its name.
        vArrayList(2).Add("Points")
        vArrayList(2).Add("10")
        vArrayList(2).Add("system.decimal")
        vArrayList(2).Add("Points")
        vArrayList(2).Add("True") ' required

        vArrayList(3).Add("GradeNo")
        vArrayList(3).Add("1")
        vArrayList(3).Add("system.int32")
        vArrayList(3).Add("GradeNo")
        vArrayList(3).Add("False") ' required

        vArrayList(4).Add("VAType")
        vArrayList(4).Add("1")
        vArrayList(4).Add("system.string")
        vArrayList(4).Add("VAType")
        vArrayList(4).Add("False") ' required

        vArrayList(5).Add("OfqualGradingScheme")
        vArrayList(5).Add("1")
        vArrayList(5).Add("system.string")
        vArrayList(5).Add("OfqualGradingScheme")
        vArrayList(5).Add("False") ' required

        ' The caller receives the freshly built list. Nothing else keeps a reference to it, so
        ' changes made by the caller stay local to that call.
        Return vArrayList
    End Function

    ''' <summary>
    ''' Each read of this property runs the builder again and returns a new 21-entry list, never a
    ''' cached one. Reading it in a loop therefore rebuilds the whole set on every pass.
    ''' </summary>
    Public ReadOnly Property vFreezeTargetGradeForFutureYearsColumnList As System.Collections.Generic.List(Of System.Collections.Generic.List(Of String))
        Get
            Return vFreezeTargetGradeForFutureYearsColumnArrayList()
        End Get
    End Property

    ''' <summary>
    ''' Describes 21 columns for the frozen-target-grade data, in a fixed order. ID comes first,
    ''' then student and learning-aim details, course and teaching group, two target grades, and the
    ''' IsFrozen flag last.
    ''' </summary>
    Private Function vFreezeTargetGradeForFutureYearsColumnArrayList() As System.Collections.Generic.List(Of System.Collections.Generic.List(Of String))
        Dim vArrayList = New System.Collections.Generic.List(Of System.Collections.Generic.List(Of String))

        ' Bounds 0 to 20 give exactly 21 slots, which must match the last filled index,
        ' vArrayList(20). Adding a column means raising this bound by one together with the new
        ' index.
        For i As Integer = 0 To 20
            vArrayList.Add(New System.Collections.Generic.List(Of String))
        Next

        ' ID is the only entry in this set flagged "False". It is also the only one whose numeric
        ' string is "1"; every other entry here is required.
        vArrayList(0).Add("ID")
        vArrayList(0).Add("1")
        vArrayList(0).Add("system.int32")
        vArrayList(0).Add("ID")
        vArrayList(0).Add("False") ' required

        ' AcademicYearID is typed system.string in this set, not as a number. Its label adds
        ' spaces, so code matching columns must choose between the name in slot 0 and the label in
        ' slot 3.
        vArrayList(1).Add("AcademicYearID")
        vArrayList(1).Add("10")
        vArrayList(1).Add("system.string")
        vArrayList(1).Add("Academic Year ID")
        vArrayList(1).Add("True") ' required

        vArrayList(2).Add("StudentRef")
        vArrayList(2).Add("10")
        vArrayList(2).Add("system.string")
        vArrayList(2).Add("StudentRef")
        vArrayList(2).Add("True") ' required

        vArrayList(3).Add("Surname")
        vArrayList(3).Add("10")
        vArrayList(3).Add("system.string")
        vArrayList(3).Add("Surname")
        vArrayList(3).Add("True") ' required

        vArrayList(4).Add("Forenames")
        vArrayList(4).Add("10")
        vArrayList(4).Add("system.string")
        vArrayList(4).Add("Forenames")
        vArrayList(4).Add("True") ' required

        ' DOB and the three date columns at indexes 10 to 12 are the system.datetime entries in
        ' this set. All other entries except ID are strings.
        vArrayList(5).Add("DOB")
        vArrayList(5).Add("10")
        vArrayList(5).Add("system.datetime")
        vArrayList(5).Add("DOB")
        vArrayList(5).Add("True") ' required

        vArrayList(6).Add("LearningAimRef")
        vArrayList(6).Add("10")
        vArrayList(6).Add("system.string")
        vArrayList(6).Add("Learning Aim")
        vArrayList(6).Add("True") ' required

        ' LearningAimTitle and CourseTitle use "30" and TeachingGroupCode uses "15". Cohort uses
        ' "13" and the inflated grade uses "12". These are the only entries in this set whose
        ' numeric string differs from "10", apart from ID.
        vArrayList(7).Add("LearningAimTitle")
        vArrayList(7).Add("30")
        vArrayList(7).Add("system.string")
        vArrayList(7).Add("LearningAimTitle")
        vArrayList(7).Add("True") ' required

        vArrayList(8).Add("NVQLevel")
        vArrayList(8).Add("10")
        vArrayList(8).Add("system.string")
        vArrayList(8).Add("NVQLevel")
        vArrayList(8).Add("True") ' required

        ' CompletionID is typed system.string here, while the enrolment sets below type the same
        ' column name as system.int32. The type belongs to each set separately and is not shared
        ' by name.
        vArrayList(9).Add("CompletionID")
        vArrayList(9).Add("10")
        vArrayList(9).Add("system.string")
        vArrayList(9).Add("CompletionID")
        vArrayList(9).Add("True") ' required

        vArrayList(10).Add("StartDate")
        vArrayList(10).Add("10")
        vArrayList(10).Add("system.datetime")
        vArrayList(10).Add("Start Date")
        vArrayList(10).Add("True") ' required

        vArrayList(11).Add("PlannedEndDate")
        vArrayList(11).Add("10")
        vArrayList(11).Add("system.datetime")
        vArrayList(11).Add("Planned End Date")
        vArrayList(11).Add("True") ' required

        vArrayList(12).Add("ActualEndDate")
        vArrayList(12).Add("10")
        vArrayList(12).Add("system.datetime")
        vArrayList(12).Add("Actual End Date")
        vArrayList(12).Add("True") ' required

        ' The column name is VA_Type with an underscore, unlike VAType in the grading-scheme set.
        ' Lookups by name must use the exact spelling of the set they target.
        vArrayList(13).Add("VA_Type")
        vArrayList(13).Add("10")
        vArrayList(13).Add("system.string")
        vArrayList(13).Add("VA Type")
        vArrayList(13).Add("True") ' required

        vArrayList(14).Add("Cohort")
        vArrayList(14).Add("13")
        vArrayList(14).Add("system.string")
        vArrayList(14).Add("Cohort")
        vArrayList(14).Add("True") ' required

        vArrayList(15).Add("CourseCode")
        vArrayList(15).Add("10")
        vArrayList(15).Add("system.string")
        vArrayList(15).Add("CourseCode")
        vArrayList(15).Add("True") ' required

        vArrayList(16).Add("CourseTitle")
        vArrayList(16).Add("30")
        vArrayList(16).Add("system.string")
        vArrayList(16).Add("Course Title")
        vArrayList(16).Add("True") ' required

        vArrayList(17).Add("TeachingGroupCode")
        vArrayList(17).Add("15")
        vArrayList(17).Add("system.string")
        vArrayList(17).Add("Teaching Group Code")
        vArrayList(17).Add("True") ' required

        ' The name MostRecentCollegeEstGrade is shown as "Target Grade". Here the label is not a
        ' spaced form of the name, so a search for "Target Grade" must look in slot 3, not slot 0.
        vArrayList(18).Add("MostRecentCollegeEstGrade")
        vArrayList(18).Add("10")
        vArrayList(18).Add("system.string")
        vArrayList(18).Add("Target Grade")
        vArrayList(18).Add("True") ' required

        ' The inflated grade's label is "Target Grade+". It differs from the previous entry's
        ' label only by the trailing plus sign, so a label match must compare the whole string,
        ' not a prefix.
        vArrayList(19).Add("MostRecentCollegeEstGradeInflated")
        vArrayList(19).Add("12")
        vArrayList(19).Add("system.string")
        vArrayList(19).Add("Target Grade+")
        vArrayList(19).Add("True") ' required

        ' IsFrozen is described as system.string, not as a boolean type, so its values are handled
        ' as text under this description.
        vArrayList(20).Add("IsFrozen")
        vArrayList(20).Add("10")
        vArrayList(20).Add("system.string")
        vArrayList(20).Add("IsFrozen?")
        vArrayList(20).Add("True") ' required

        ' Returns all 21 filled entries. None of them is left empty, because the indexes 0 to 20
        ' used above match the loop bound exactly.
        Return vArrayList
    End Function

    ''' <summary>
    ''' Rebuilds the seven-entry national-progress description on every read. Two reads give equal
    ''' content but different list objects.
    ''' </summary>
    Public ReadOnly Property NationalProgressColumnList As System.Collections.Generic.List(Of System.Collections.Generic.List(Of String))
        Get
            Return NationalProgressColumnArrayList()
        End Get
    End Property

    ''' <summary>
    ''' Describes seven band columns. They are ID, then year, cohort name, short and long band
    ''' descriptions, and the lower and upper limits.
    ''' </summary>
    Private Function NationalProgressColumnArrayList() As System.Collections.Generic.List(Of System.Collections.Generic.List(Of String))
        Dim vArrayList = New System.Collections.Generic.List(Of System.Collections.Generic.List(Of String))

        ' Bounds 0 to 6 give seven slots, matching the last index, vArrayList(6).
        For i As Integer = 0 To 6
            vArrayList.Add(New System.Collections.Generic.List(Of String))
        Next

        vArrayList(0).Add("ID")
        vArrayList(0).Add("1")
        vArrayList(0).Add("system.int32")
        vArrayList(0).Add("ID")
        vArrayList(0).Add("False") ' required

        ' Every entry after ID in this set uses "50" as its numeric string, while ID keeps "1",
        ' the same as in the other sets.
        vArrayList(1).Add("AcademicYearID")
        vArrayList(1).Add("50")
        vArrayList(1).Add("system.string")
        vArrayList(1).Add("Academic Year ID")
        vArrayList(1).Add("True") ' required

        vArrayList(2).Add("CohortName")
        vArrayList(2).Add("50")
        vArrayList(2).Add("system.string")
        vArrayList(2).Add("Cohort Name")
        vArrayList(2).Add("True") ' required

        vArrayList(3).Add("BandDescription")
        vArrayList(3).Add("50")
        vArrayList(3).Add("system.string")
        vArrayList(3).Add("Band Description")
        vArrayList(3).Add("True") ' required

        ' The label here is kept exactly as written in slot 3. Any code that matches on labels has
        ' to use this spelling for this column.
        vArrayList(4).Add("BandLongDescription")
        vArrayList(4).Add("50")
        vArrayList(4).Add("system.string")
        vArrayList(4).Add("Band Long Descripiton")
        vArrayList(4).Add("True") ' required

        ' LowerLimit and UpperLimit are the only system.decimal entries in this set. All the other
        ' required columns are strings.
        vArrayList(5).Add("LowerLimit")
        vArrayList(5).Add("50")
        vArrayList(5).Add("system.decimal")
        vArrayList(5).Add("Lower Limit")
        vArrayList(5).Add("True") ' required

        vArrayList(6).Add("UpperLimit")
        vArrayList(6).Add("50")
        vArrayList(6).Add("system.decimal")
        vArrayList(6).Add("Upper Limit")
        vArrayList(6).Add("True") ' required


        ' Returns seven filled entries. ID is the only one flagged "False".
        Return vArrayList
    End Function

    ''' <summary>
    ''' Each read rebuilds the 39-entry enrolment description, the largest set in this part of the
    ''' class.
    ''' </summary>
    Public ReadOnly Property vEngMatEnrolmentColumnList As System.Collections.Generic.List(Of System.Collections.Generic.List(Of String))
        Get
            Return vEngMatEnrolmentColumnArrayList()
        End Get
    End Property

    ''' <summary>
    ''' Describes 39 enrolment columns. They cover student identity, learning aim, dates, completion
    ''' and outcome codes with their texts, course, final grade, user-defined fields, teaching
    ''' group, link ID, points, mapped grade, validity, approval, QOE count and type.
    ''' </summary>
    Private Function vEngMatEnrolmentColumnArrayList() As System.Collections.Generic.List(Of System.Collections.Generic.List(Of String))
        Dim vArrayList = New System.Collections.Generic.List(Of System.Collections.Generic.List(Of String))

        ' Bounds 0 to 38 give 39 slots. For example, vArrayList(38) is the last one filled, for
        ' EngMatType, so the two figures must change together.
        For i As Integer = 0 To 38
            vArrayList.Add(New System.Collections.Generic.List(Of String))
        Next

        ' ID again leads the set with "1" and "False", the same as in every other set here.
        vArrayList(0).Add("ID")
        vArrayList(0).Add("1")
        vArrayList(0).Add("system.int32")
        vArrayList(0).Add("ID")
        vArrayList(0).Add("False") ' required

        vArrayList(1).Add("AcademicYearID")
        vArrayList(1).Add("20")
        vArrayList(1).Add("system.string")
        vArrayList(1).Add("Academic Year ID")
        vArrayList(1).Add("True") ' required

        ' StudentRef, Surname and Forenames use "20", "30" and "30". Gender uses "15" and the
        ' title uses "50". Most other entries in this set use "20".
        vArrayList(2).Add("StudentRef")
        vArrayList(2).Add("20")
        vArrayList(2).Add("system.string")
        vArrayList(2).Add("Student Ref")
        vArrayList(2).Add("True") ' required

        vArrayList(3).Add("Surname")
        vArrayList(3).Add("30")
        vArrayList(3).Add("system.string")
        vArrayList(3).Add("Surname")
        vArrayList(3).Add("True") ' required

        vArrayList(4).Add("Forenames")
        vArrayList(4).Add("30")
        vArrayList(4).Add("system.string")
        vArrayList(4).Add("Forenames")
        vArrayList(4).Add("True") ' required

        vArrayList(5).Add("DOB")
        vArrayList(5).Add("20")
        vArrayList(5).Add("system.datetime")
        vArrayList(5).Add("DOB")
        vArrayList(5).Add("True") ' required

        vArrayList(6).Add("Gender")
        vArrayList(6).Add("15")
        vArrayList(6).Add("system.string")
        vArrayList(6).Add("Gender")
        vArrayList(6).Add("True") ' required

        vArrayList(7).Add("LearningAimRef")
        vArrayList(7).Add("20")
        vArrayList(7).Add("system.string")
        vArrayList(7).Add("Learning Aim Ref")
        vArrayList(7).Add("True") ' required

        ' The name LearningAimRefTitle is shown simply as "Title", and NotionalNVQLevel as
        ' "Level". The short labels say nothing of the column names behind them.
        vArrayList(8).Add("LearningAimRefTitle")
        vArrayList(8).Add("50")
        vArrayList(8).Add("system.string")
        vArrayList(8).Add("Title")
        vArrayList(8).Add("True") ' required

        vArrayList(9).Add("NotionalNVQLevel")
        vArrayList(9).Add("10")
        vArrayList(9).Add("system.string")
        vArrayList(9).Add("Level")
        vArrayList(9).Add("True") ' required

        vArrayList(10).Add("StartDate")
        vArrayList(10).Add("20")
        vArrayList(10).Add("system.datetime")
        vArrayList(10).Add("Start Date")
        vArrayList(10).Add("True") ' required

        vArrayList(11).Add("PlannedEndDate")
        vArrayList(11).Add("20")
        vArrayList(11).Add("system.datetime")
        vArrayList(11).Add("Planned End Date")
        vArrayList(11).Add("True") ' required

        vArrayList(12).Add("ActualEndDate")
        vArrayList(12).Add("20")
        vArrayList(12).Add("system.datetime")
        vArrayList(12).Add("Actual End Date")
        vArrayList(12).Add("True") ' required

        ' Completion and outcome each come as a system.int32 ID followed by a system.string text
        ' column, kept as adjacent pairs at indexes 13/14 and 15/16.
        vArrayList(13).Add("CompletionID")
        vArrayList(13).Add("20")
        vArrayList(13).Add("system.int32")
        vArrayList(13).Add("Completion ID")
        vArrayList(13).Add("True") ' required

        vArrayList(14).Add("CompletionStatus")
        vArrayList(14).Add("20")
        vArrayList(14).Add("system.string")
        vArrayList(14).Add("Completion Status")
        vArrayList(14).Add("True") ' required

        vArrayList(15).Add("OutcomeID")
        vArrayList(15).Add("20")
        vArrayList(15).Add("system.int32")
        vArrayList(15).Add("Outcome ID")
        vArrayList(15).Add("True") ' required

        vArrayList(16).Add("OutcomeDescription")
        vArrayList(16).Add("20")
        vArrayList(16).Add("system.string")
        vArrayList(16).Add("Outcome Desc")
        vArrayList(16).Add("True") ' required

        vArrayList(17).Add("CourseCode")
        vArrayList(17).Add("20")
        vArrayList(17).Add("system.string")
        vArrayList(17).Add("Course Code")
        vArrayList(17).Add("True") ' required

        ' The label "Enrolment (Final) Grade" differs from the "Enrolment Grade" used for the same
        ' column in the details-form set, so labels are specific to each set.
        vArrayList(18).Add("EnrolmentGrade")
        vArrayList(18).Add("20")
        vArrayList(18).Add("system.string")
        vArrayList(18).Add("Enrolment (Final) Grade")
        vArrayList(18).Add("True") ' required

        ' The user-defined columns are not in number order. Strings 1 to 4, then the number and
        ' date, then strings 5 to 8, then Number2 fill indexes 19 to 29. Their index order, not
        ' their names, sets their position.
        vArrayList(19).Add("UserDefinedString1")
        vArrayList(19).Add("20")
        vArrayList(19).Add("system.string")
        vArrayList(19).Add("UserDefinedString1")
        vArrayList(19).Add("True") ' required

        vArrayList(20).Add("UserDefinedString2")
        vArrayList(20).Add("20")
        vArrayList(20).Add("system.string")
        vArrayList(20).Add("UserDefinedString2")
        vArrayList(20).Add("True") ' required

        vArrayList(21).Add("UserDefinedString3")
        vArrayList(21).Add("20")
        vArrayList(21).Add("system.string")
        vArrayList(21).Add("UserDefinedString3")
        vArrayList(21).Add("True") ' required

        vArrayList(22).Add("UserDefinedString4")
        vArrayList(22).Add("20")
        vArrayList(22).Add("system.string")
        vArrayList(22).Add("UserDefinedString4")
        vArrayList(22).Add("True") ' required

        ' UserDefinedNumber and UserDefinedNumber2 are system.decimal, and UserDefinedDate is
        ' system.datetime. The remaining user-defined fields are strings.
        vArrayList(23).Add("UserDefinedNumber")
        vArrayList(23).Add("20")
        vArrayList(23).Add("system.decimal")
        vArrayList(23).Add("UserDefinedNumber")
        vArrayList(23).Add("True") ' required

        vArrayList(24).Add("UserDefinedDate")
        vArrayList(24).Add("20")
        vArrayList(24).Add("system.datetime")
        vArrayList(24).Add("UserDefinedDate")
        vArrayList(24).Add("True") ' required

        vArrayList(25).Add("UserDefinedString5")
        vArrayList(25).Add("20")
        vArrayList(25).Add("system.string")
        vArrayList(25).Add("UserDefinedString5")
        vArrayList(25).Add("True") ' required

        vArrayList(26).Add("UserDefinedString6")
        vArrayList(26).Add("20")
        vArrayList(26).Add("system.string")
        vArrayList(26).Add("UserDefinedString6")
        vArrayList(26).Add("True") ' required

        vArrayList(27).Add("UserDefinedString7")
        vArrayList(27).Add("20")
        vArrayList(27).Add("system.string")
        vArrayList(27).Add("UserDefinedString7")
        vArrayList(27).Add("True") ' required

        vArrayList(28).Add("UserDefinedString8")
        vArrayList(28).Add("20")
        vArrayList(28).Add("system.string")
        vArrayList(28).Add("UserDefinedString8")
        vArrayList(28).Add("True") ' required

        vArrayList(29).Add("UserDefinedNumber2")
        vArrayList(29).Add("20")
        vArrayList(29).Add("system.decimal")
        vArrayList(29).Add("UserDefinedNumber2")
        vArrayList(29).Add("True") ' required

        vArrayList(30).Add("TeachingGroupCode")
        vArrayList(30).Add("20")
        vArrayList(30).Add("system.string")
        vArrayList(30).Add("Teaching Group Code")
        vArrayList(30).Add("True") ' required

        vArrayList(31).Add("TeachingGroupTitle")
        vArrayList(31).Add("30")
        vArrayList(31).Add("system.string")
        vArrayList(31).Add("Teaching Group Title")
        vArrayList(31).Add("True") ' required

        ' EngMatStudentID and ValidGrade are the only columns in this set besides ID flagged
        ' "False". Every other column is marked required.
        vArrayList(32).Add("EngMatStudentID")
        vArrayList(32).Add("20")
        vArrayList(32).Add("system.int32")
        vArrayList(32).Add("EngMatStudentID")
        vArrayList(32).Add("False") ' required

        ' CappedPoints is system.decimal, while CountofQOE at index 37 is system.int32, so points
        ' may hold fractions where the count cannot.
        vArrayList(33).Add("CappedPoints")
        vArrayList(33).Add("20")
        vArrayList(33).Add("system.decimal")
        vArrayList(33).Add("Capped Points")
        vArrayList(33).Add("True") ' required

        vArrayList(34).Add("MappedGrade")
        vArrayList(34).Add("20")
        vArrayList(34).Add("system.string")
        vArrayList(34).Add("Mapped Grade")
        vArrayList(34).Add("True") ' required

        vArrayList(35).Add("ValidGrade")
        vArrayList(35).Add("20")
        vArrayList(35).Add("system.string")
        vArrayList(35).Add("ValidGrade")
        vArrayList(35).Add("False") ' required

        ' Approved is typed as a string and labelled "Approved?", the same as in the details-form
        ' set below.
        vArrayList(36).Add("Approved")
        vArrayList(36).Add("20")
        vArrayList(36).Add("system.string")
        vArrayList(36).Add("Approved?")
        vArrayList(36).Add("True") ' required

        vArrayList(37).Add("CountofQOE")
        vArrayList(37).Add("20")
        vArrayList(37).Add("system.int32")
        vArrayList(37).Add("Count of QOE")
        vArrayList(37).Add("True") ' required

        vArrayList(38).Add("EngMatType")
        vArrayList(38).Add("20")
        vArrayList(38).Add("system.string")
        vArrayList(38).Add("Eng Mat Type")
        vArrayList(38).Add("True") ' required


        ' Returns all 39 entries, with none left empty.
        Return vArrayList
    End Function


    ''' <summary>
    ''' Rebuilds, on each read, the 19-entry column set whose name marks it for the details form.
    ''' </summary>
    Public ReadOnly Property vEngMatEnrolmentShownOnDetailsFormColumnList As System.Collections.Generic.List(Of System.Collections.Generic.List(Of String))
        Get
            Return vEngMatEnrolmentShownOnDetailsFormColumnArrayList()
        End Get
    End Property

    ''' <summary>
    ''' The 19 columns are a reordered selection of enrolment columns. Student name, DOB, Gender,
    ''' the user-defined fields and the counts are left out, and CourseTitle is added.
    ''' </summary>
    Private Function vEngMatEnrolmentShownOnDetailsFormColumnArrayList() As System.Collections.Generic.List(Of System.Collections.Generic.List(Of String))
        Dim vArrayList = New System.Collections.Generic.List(Of System.Collections.Generic.List(Of String))

        ' Bounds 0 to 18 give 19 slots, matching vArrayList(18) for EngMatType.
        For i As Integer = 0 To 18
            vArrayList.Add(New System.Collections.Generic.List(Of String))
        Next

        ' ID keeps "1" and "False" here. All 18 columns after it carry "True".
        vArrayList(0).Add("ID")
        vArrayList(0).Add("1")
        vArrayList(0).Add("system.int32")
        vArrayList(0).Add("ID")
        vArrayList(0).Add("False") ' required

        vArrayList(1).Add("AcademicYearID")
        vArrayList(1).Add("20")
        vArrayList(1).Add("system.string")
        vArrayList(1).Add("Academic Year ID")
        vArrayList(1).Add("True") ' required

        ' LearningAimRef sits at index 2 here but at index 7 in the full enrolment set. Code that
        ' reads columns by index must use the index of the set it was given.
        vArrayList(2).Add("LearningAimRef")
        vArrayList(2).Add("20")
        vArrayList(2).Add("system.string")
        vArrayList(2).Add("Learning Aim Ref")
        vArrayList(2).Add("True") ' required

        vArrayList(3).Add("LearningAimRefTitle")
        vArrayList(3).Add("50")
        vArrayList(3).Add("system.string")
        vArrayList(3).Add("Title")
        vArrayList(3).Add("True") ' required

        vArrayList(4).Add("NotionalNVQLevel")
        vArrayList(4).Add("10")
        vArrayList(4).Add("system.string")
        vArrayList(4).Add("Level")
        vArrayList(4).Add("True") ' required

        vArrayList(5).Add("StartDate")
        vArrayList(5).Add("20")
        vArrayList(5).Add("system.datetime")
        vArrayList(5).Add("Start Date")
        vArrayList(5).Add("True") ' required

        vArrayList(6).Add("PlannedEndDate")
        vArrayList(6).Add("20")
        vArrayList(6).Add("system.datetime")
        vArrayList(6).Add("Planned End Date")
        vArrayList(6).Add("True") ' required

        vArrayList(7).Add("ActualEndDate")
        vArrayList(7).Add("20")
        vArrayList(7).Add("system.datetime")
        vArrayList(7).Add("Actual End Date")
        vArrayList(7).Add("True") ' required

        vArrayList(8).Add("CompletionID")
        vArrayList(8).Add("20")
        vArrayList(8).Add("system.int32")
        vArrayList(8).Add("Completion ID")
        vArrayList(8).Add("True") ' required

        vArrayList(9).Add("CompletionStatus")
        vArrayList(9).Add("20")
        vArrayList(9).Add("system.string")
        vArrayList(9).Add("Completion Status")
        vArrayList(9).Add("True") ' required

        vArrayList(10).Add("OutcomeID")
        vArrayList(10).Add("20")
        vArrayList(10).Add("system.int32")
        vArrayList(10).Add("Outcome ID")
        vArrayList(10).Add("True") ' required

        vArrayList(11).Add("OutcomeDescription")
        vArrayList(11).Add("20")
        vArrayList(11).Add("system.string")
        vArrayList(11).Add("Outcome Desc")
        vArrayList(11).Add("True") ' required

        vArrayList(12).Add("CourseCode")
        vArrayList(12).Add("20")
        vArrayList(12).Add("system.string")
        vArrayList(12).Add("Course Code")
        vArrayList(12).Add("True") ' required

        ' CourseTitle, with "30", appears in this set but not in the 39-entry enrolment set above.
        vArrayList(13).Add("CourseTitle")
        vArrayList(13).Add("30")
        vArrayList(13).Add("system.string")
        vArrayList(13).Add("Course Title")
        vArrayList(13).Add("True") ' required

        ' The same column name carries the shorter label "Enrolment Grade" here, so the label
        ' shown depends on which set is used.
        vArrayList(14).Add("EnrolmentGrade")
        vArrayList(14).Add("20")
        vArrayList(14).Add("system.string")
        vArrayList(14).Add("Enrolment Grade")
        vArrayList(14).Add("True") ' required

        ' MappedGrade comes before CappedPoints here, the reverse of their order in the full
        ' enrolment set.
        vArrayList(15).Add("MappedGrade")
        vArrayList(15).Add("20")
        vArrayList(15).Add("system.string")
        vArrayList(15).Add("Mapped Grade")
        vArrayList(15).Add("True") ' required

        vArrayList(16).Add("CappedPoints")
        vArrayList(16).Add("20")
        vArrayList(16).Add("system.decimal")
        vArrayList(16).Add("Capped Points")
        vArrayList(16).Add("True") ' required

        vArrayList(17).Add("Approved")
        vArrayList(17).Add("20")
        vArrayList(17).Add("system.string")
        vArrayList(17).Add("Approved?")
        vArrayList(17).Add("True") ' required

        ' EngMatType uses "30" here but "20" in the full enrolment set. The numeric string is
        ' defined per set, even for the same column.
        vArrayList(18).Add("EngMatType")
        vArrayList(18).Add("30")
        vArrayList(18).Add("system.string")
        vArrayList(18).Add("Eng Mat Type")
        vArrayList(18).Add("True") ' required

        ' Returns the 19 filled entries.
        Return vArrayList
    End Function


    ''' <summary>
    ''' Each read returns a new 24-entry description for entry learning aims.
    ''' </summary>
    Public ReadOnly Property vEngMatStudentEntryLearningAimColumnList As System.Collections.Generic.List(Of System.Collections.Generic.List(Of String))
        Get
            Return vEngMatStudentEntryLearningAimColumnArrayList()
        End Get
    End Property

    ''' <summary>
    ''' Describes 24 columns. They are student identity, then the entry learning aim with its title
    ''' and level, grade, description and award date, then user-defined fields, the student link ID,
    ''' points, mapped grade, validity and scope.
    ''' </summary>
    Private Function vEngMatStudentEntryLearningAimColumnArrayList() As System.Collections.Generic.List(Of System.Collections.Generic.List(Of String))
        Dim vArrayList = New System.Collections.Generic.List(Of System.Collections.Generic.List(Of String))

        ' Bounds 0 to 23 give 24 slots, matching the last index used, vArrayList(23).
        For i As Integer = 0 To 23
            vArrayList.Add(New System.Collections.Generic.List(Of String))
        Next

        vArrayList(0).Add("ID")
        vArrayList(0).Add("1")
        vArrayList(0).Add("system.int32")
        vArrayList(0).Add("ID")
        vArrayList(0).Add("False") ' required

        vArrayList(1).Add("AcademicYearID")
        vArrayList(1).Add("20")
        vArrayList(1).Add("system.string")
        vArrayList(1).Add("Academic Year ID")
        vArrayList(1).Add("True") ' required

        vArrayList(2).Add("StudentRef")
        vArrayList(2).Add("20")
        vArrayList(2).Add("system.string")
        vArrayList(2).Add("Student Ref")
        vArrayList(2).Add("True") ' required

        vArrayList(3).Add("Surname")
        vArrayList(3).Add("30")
        vArrayList(3).Add("system.string")
        vArrayList(3).Add("Surname")
        vArrayList(3).Add("True") ' required

        vArrayList(4).Add("Forenames")
        vArrayList(4).Add("30")
        vArrayList(4).Add("system.string")
        vArrayList(4).Add("Forenames")
        vArrayList(4).Add("True") ' required

        vArrayList(5).Add("DOB")
        vArrayList(5).Add("20")
        vArrayList(5).Add("system.datetime")
        vArrayList(5).Add("DOB")
        vArrayList(5).Add("True") ' required

        vArrayList(6).Add("Gender")
        vArrayList(6).Add("15")
        vArrayList(6).Add("system.string")
        vArrayList(6).Add("Gender")
        vArrayList(6).Add("True") ' required

        ' The aim column is named EntryLearningAimRef in this set rather than LearningAimRef,
        ' while the title column keeps the name LearningAimRefTitle.
        vArrayList(7).Add("EntryLearningAimRef")
        vArrayList(7).Add("20")
        vArrayList(7).Add("system.string")
        vArrayList(7).Add("Entry Learning Aim Ref")
        vArrayList(7).Add("True") ' required

        vArrayList(8).Add("LearningAimRefTitle")
        vArrayList(8).Add("50")
        vArrayList(8).Add("system.string")
        vArrayList(8).Add("Title")
        vArrayList(8).Add("True") ' required

        vArrayList(9).Add("NotionalNVQLevel")
        vArrayList(9).Add("10")
        vArrayList(9).Add("system.string")
        vArrayList(9).Add("Level")
        vArrayList(9).Add("True") ' required

        ' Grade is a string with "20", and Description is a string with "50".
        vArrayList(10).Add("Grade")
        vArrayList(10).Add("20")
        vArrayList(10).Add("system.string")
        vArrayList(10).Add("Grade")
        vArrayList(10).Add("True") ' required

        vArrayList(11).Add("Description")
        vArrayList(11).Add("50")
        vArrayList(11).Add("system.string")
        vArrayList(11).Add("Description")
        vArrayList(11).Add("True") ' required

        ' DateAwarded and UserDefinedDate are the datetime columns after DOB in this set.
        vArrayList(12).Add("DateAwarded")
        vArrayList(12).Add("20")
        vArrayList(12).Add("system.datetime")
        vArrayList(12).Add("Date Awarded")
        vArrayList(12).Add("True") ' required

        ' This set has only strings 1 to 4, the number and the date among the user-defined fields,
        ' at indexes 13 to 18. There are no strings 5 to 8 and no Number2.
        vArrayList(13).Add("UserDefinedString1")
        vArrayList(13).Add("20")
        vArrayList(13).Add("system.string")
        vArrayList(13).Add("UserDefinedString1")
        vArrayList(13).Add("True") ' required

        vArrayList(14).Add("UserDefinedString2")
        vArrayList(14).Add("20")
        vArrayList(14).Add("system.string")
        vArrayList(14).Add("UserDefinedString2")
        vArrayList(14).Add("True") ' required

        vArrayList(15).Add("UserDefinedString3")
        vArrayList(15).Add("20")
        vArrayList(15).Add("system.string")
        vArrayList(15).Add("UserDefinedString3")
        vArrayList(15).Add("True") ' required

        vArrayList(16).Add("UserDefinedString4")
        vArrayList(16).Add("20")
        vArrayList(16).Add("system.string")
        vArrayList(16).Add("UserDefinedString4")
        vArrayList(16).Add("True") ' required

        vArrayList(17).Add("UserDefinedNumber")
        vArrayList(17).Add("20")
        vArrayList(17).Add("system.decimal")
        vArrayList(17).Add("UserDefinedNumber")
        vArrayList(17).Add("True") ' required

        vArrayList(18).Add("UserDefinedDate")
        vArrayList(18).Add("20")
        vArrayList(18).Add("system.datetime")
        vArrayList(18).Add("UserDefinedDate")
        vArrayList(18).Add("True") ' required

        ' EngMatStudentID and ValidGrade carry "False" here, the same as in the enrolment set. ID
        ' is the only other column flagged "False".
        vArrayList(19).Add("EngMatStudentID")
        vArrayList(19).Add("20")
        vArrayList(19).Add("system.int32")
        vArrayList(19).Add("EngMatStudentID")
        vArrayList(19).Add("False") ' required

        vArrayList(20).Add("CappedPoints")
        vArrayList(20).Add("20")
        vArrayList(20).Add("system.decimal")
        vArrayList(20).Add("Capped Points")
        vArrayList(20).Add("True") ' required

        vArrayList(21).Add("MappedGrade")
        vArrayList(21).Add("20")
        vArrayList(21).Add("system.string")
        vArrayList(21).Add("Mapped Grade")
        vArrayList(21).Add("True") ' required

        vArrayList(22).Add("ValidGrade")
        vArrayList(22).Add("20")
        vArrayList(22).Add("system.string")
        vArrayList(22).Add("ValidGrade")
        vArrayList(22).Add("False") ' required

        ' InScope is a string labelled "In Scope?". It is the last entry, so its index matches the
        ' loop bound.
        vArrayList(23).Add("InScope")
        vArrayList(23).Add("20")
        vArrayList(23).Add("system.string")
        vArrayList(23).Add("In Scope?")
        vArrayList(23).Add("True") ' required

        ' Returns the 24 filled entries.
        Return vArrayList
    End Function


    ''' <summary>
    ''' Each read rebuilds the 28-entry student description.
    ''' </summary>
    Public ReadOnly Property vEngMatStudentColumnList As System.Collections.Generic.List(Of System.Collections.Generic.List(Of String))
        Get
            Return vEngMatStudentColumnArrayList()
        End Get
    End Property

    ''' <summary>
    ''' Describes 28 student columns. They are identity, demographic and tutor-group fields,
    ''' user-defined fields, and six per-subject counts and maximum points for maths and English.
    ''' </summary>
    Private Function vEngMatStudentColumnArrayList() As System.Collections.Generic.List(Of System.Collections.Generic.List(Of String))
        Dim vArrayList = New System.Collections.Generic.List(Of System.Collections.Generic.List(Of String))

        ' Bounds 0 to 27 give 28 slots, matching vArrayList(27) for MaxPointsQOEEnglish.
        For i As Integer = 0 To 27
            vArrayList.Add(New System.Collections.Generic.List(Of String))
        Next

        vArrayList(0).Add("ID")
        vArrayList(0).Add("1")
        vArrayList(0).Add("system.int32")
        vArrayList(0).Add("ID")
        vArrayList(0).Add("False") ' required

        vArrayList(1).Add("AcademicYearID")
        vArrayList(1).Add("20")
        vArrayList(1).Add("system.string")
        vArrayList(1).Add("Academic Year ID")
        vArrayList(1).Add("True") ' required

        vArrayList(2).Add("StudentRef")
        vArrayList(2).Add("20")
        vArrayList(2).Add("system.string")
        vArrayList(2).Add("Student Ref")
        vArrayList(2).Add("True") ' required

        vArrayList(3).Add("Surname")
        vArrayList(3).Add("30")
        vArrayList(3).Add("system.string")
        vArrayList(3).Add("Surname")
        vArrayList(3).Add("True") ' required

        vArrayList(4).Add("Forenames")
        vArrayList(4).Add("30")
        vArrayList(4).Add("system.string")
        vArrayList(4).Add("Forenames")
        vArrayList(4).Add("True") ' required

        vArrayList(5).Add("DOB")
        vArrayList(5).Add("20")
        vArrayList(5).Add("system.datetime")
        vArrayList(5).Add("DOB")
        vArrayList(5).Add("True") ' required

        vArrayList(6).Add("Gender")
        vArrayList(6).Add("15")
        vArrayList(6).Add("system.string")
        vArrayList(6).Add("Gender")
        vArrayList(6).Add("True") ' required

        ' Ethnicity, LLDDandHealthProblem, TutorGroupCode and FreeSchoolMeal are all strings with
        ' "20". FreeSchoolMeal's label is the same as its name.
        vArrayList(7).Add("Ethnicity")
        vArrayList(7).Add("20")
        vArrayList(7).Add("system.string")
        vArrayList(7).Add("Ethnicity")
        vArrayList(7).Add("True") ' required

        vArrayList(8).Add("LLDDandHealthProblem")
        vArrayList(8).Add("20")
        vArrayList(8).Add("system.string")
        vArrayList(8).Add("LLDD and Health Problem")
        vArrayList(8).Add("True") ' required

        vArrayList(9).Add("TutorGroupCode")
        vArrayList(9).Add("20")
        vArrayList(9).Add("system.string")
        vArrayList(9).Add("Tutor Group Code")
        vArrayList(9).Add("True") ' required

        vArrayList(10).Add("FreeSchoolMeal")
        vArrayList(10).Add("20")
        vArrayList(10).Add("system.string")
        vArrayList(10).Add("FreeSchoolMeal")
        vArrayList(10).Add("True") ' required

        ' The user-defined fields follow the same order as in the enrolment set, at indexes 11 to
        ' 21 instead of 19 to 29.
        vArrayList(11).Add("UserDefinedString1")
        vArrayList(11).Add("20")
        vArrayList(11).Add("system.string")
        vArrayList(11).Add("UserDefinedString1")
        vArrayList(11).Add("True") ' required

        vArrayList(12).Add("UserDefinedString2")
        vArrayList(12).Add("20")
        vArrayList(12).Add("system.string")
        vArrayList(12).Add("UserDefinedString2")
        vArrayList(12).Add("True") ' required

        vArrayList(13).Add("UserDefinedString3")
        vArrayList(13).Add("20")
        vArrayList(13).Add("system.string")
        vArrayList(13).Add("UserDefinedString3")
        vArrayList(13).Add("True") ' required

        vArrayList(14).Add("UserDefinedString4")
        vArrayList(14).Add("20")
        vArrayList(14).Add("system.string")
        vArrayList(14).Add("UserDefinedString4")
        vArrayList(14).Add("True") ' required

        vArrayList(15).Add("UserDefinedNumber")
        vArrayList(15).Add("20")
        vArrayList(15).Add("system.decimal")
        vArrayList(15).Add("UserDefinedNumber")
        vArrayList(15).Add("True") ' required

        vArrayList(16).Add("UserDefinedDate")
        vArrayList(16).Add("20")
        vArrayList(16).Add("system.datetime")
        vArrayList(16).Add("UserDefinedDate")
        vArrayList(16).Add("True") ' required

        vArrayList(17).Add("UserDefinedString5")
        vArrayList(17).Add("20")
        vArrayList(17).Add("system.string")
        vArrayList(17).Add("UserDefinedString5")
        vArrayList(17).Add("True") ' required

        vArrayList(18).Add("UserDefinedString6")
        vArrayList(18).Add("20")
        vArrayList(18).Add("system.string")
        vArrayList(18).Add("UserDefinedString6")
        vArrayList(18).Add("True") ' required

        vArrayList(19).Add("UserDefinedString7")
        vArrayList(19).Add("20")
        vArrayList(19).Add("system.string")
        vArrayList(19).Add("UserDefinedString7")
        vArrayList(19).Add("True") ' required

        vArrayList(20).Add("UserDefinedString8")
        vArrayList(20).Add("20")
        vArrayList(20).Add("system.string")
        vArrayList(20).Add("UserDefinedString8")
        vArrayList(20).Add("True") ' required

        vArrayList(21).Add("UserDefinedNumber2")
        vArrayList(21).Add("20")
        vArrayList(21).Add("system.decimal")
        vArrayList(21).Add("UserDefinedNumber2")
        vArrayList(21).Add("True") ' required

        ' The six count and points columns at the end all use "15" and are typed system.int32.
        ' Maths comes first at indexes 22 to 24, then English at 25 to 27.
        vArrayList(22).Add("CountofEnrolmentMaths")
        vArrayList(22).Add("15")
        vArrayList(22).Add("system.int32")
        vArrayList(22).Add("Num Approved Enrol Maths")
        vArrayList(22).Add("True") ' required

        vArrayList(23).Add("CountofQOEMaths")
        vArrayList(23).Add("15")
        vArrayList(23).Add("system.int32")
        vArrayList(23).Add("Num Approved QOE Maths")
        vArrayList(23).Add("True") ' required

        ' The maximum QOE points are typed system.int32 here, while CappedPoints in the other sets
        ' is system.decimal. Values described by this entry are therefore whole numbers.
        vArrayList(24).Add("MaxPointsQOEMaths")
        vArrayList(24).Add("15")
        vArrayList(24).Add("system.int32")
        vArrayList(24).Add("Max QOE Points Maths")
        vArrayList(24).Add("True") ' required

        vArrayList(25).Add("CountofEnrolmentEnglish")
        vArrayList(25).Add("15")
        vArrayList(25).Add("system.int32")
        vArrayList(25).Add("Num Approved Enrol English")
        vArrayList(25).Add("True") ' required

        vArrayList(26).Add("CountofQOEEnglish")
        vArrayList(26).Add("15")
        vArrayList(26).Add("system.int32")
        vArrayList(26).Add("Num Approved QOE English")
        vArrayList(26).Add("True") ' required

        vArrayList(27).Add("MaxPointsQOEEnglish")
        vArrayList(27).Add("15")
        vArrayList(27).Add("system.int32")
        vArrayList(27).Add("Max QOE Points English")
        vArrayList(27).Add("True") ' required

        ' Returns the 28 filled entries. ID is the only one flagged "False".
        Return vArrayList
    End Function

    ''' <summary>
    ''' Rebuilds, on each read, the ten-entry summary of entry learning aims grouped by
    ''' qualification and grade.
    ''' </summary>
    Public ReadOnly Property vEngMatStudentEntryLearningAimByQualandGradeColumnList As System.Collections.Generic.List(Of System.Collections.Generic.List(Of String))
        Get
            Return vEngMatStudentEntryLearningAimByQualandGradeColumnArrayList()
        End Get
    End Property

    ''' <summary>
    ''' Describes ten columns. They are ID, year, entry aim and its title, grade, mapped grade,
    ''' capped points, validity, a student count and scope.
    ''' </summary>
    Private Function vEngMatStudentEntryLearningAimByQualandGradeColumnArrayList() As System.Collections.Generic.List(Of System.Collections.Generic.List(Of String))
        Dim vArrayList = New System.Collections.Generic.List(Of System.Collections.Generic.List(Of String))

        ' Bounds 0 to 9 give ten slots, matching the last index used, vArrayList(9).
        For i As Integer = 0 To 9
            vArrayList.Add(New System.Collections.Generic.List(Of String))
        Next

        vArrayList(0).Add("ID")
        vArrayList(0).Add("1")
        vArrayList(0).Add("system.int32")
        vArrayList(0).Add("ID")
        vArrayList(0).Add("False") ' required

        vArrayList(1).Add("AcademicYearID")
        vArrayList(1).Add("20")
        vArrayList(1).Add("system.string")
        vArrayList(1).Add("Academic Year ID")
        vArrayList(1).Add("True") ' required

        ' The label here equals the column name without spaces. The per-student set uses "Entry
        ' Learning Aim Ref" as the label for the same name.
        vArrayList(2).Add("EntryLearningAimRef")
        vArrayList(2).Add("20")
        vArrayList(2).Add("system.string")
        vArrayList(2).Add("EntryLearningAimRef")
        vArrayList(2).Add("True") ' required

        vArrayList(3).Add("Title")
        vArrayList(3).Add("50")
        vArrayList(3).Add("system.string")
        vArrayList(3).Add("Title")
        vArrayList(3).Add("True") ' required

        ' Grade uses "30" in this set, while MappedGrade uses "20" and the later columns use "15".
        vArrayList(4).Add("Grade")
        vArrayList(4).Add("30")
        vArrayList(4).Add("system.string")
        vArrayList(4).Add("Grade")
        vArrayList(4).Add("True") ' required

        vArrayList(5).Add("MappedGrade")
        vArrayList(5).Add("20")
        vArrayList(5).Add("system.string")
        vArrayList(5).Add("Mapped Grade")
        vArrayList(5).Add("True") ' required

        vArrayList(6).Add("CappedPoints")
        vArrayList(6).Add("15")
        vArrayList(6).Add("system.decimal")
        vArrayList(6).Add("Capped Points")
        vArrayList(6).Add("True") ' required

        ' ValidGrade is the only column after ID flagged "False" here, the same rule as in the
        ' other sets that contain it.
        vArrayList(7).Add("ValidGrade")
        vArrayList(7).Add("15")
        vArrayList(7).Add("system.string")
        vArrayList(7).Add("ValidGrade")
        vArrayList(7).Add("False") ' required

        ' CountOfStudents is system.int32. It is the only count column in this set.
        vArrayList(8).Add("CountOfStudents")
        vArrayList(8).Add("15")
        vArrayList(8).Add("system.int32")
        vArrayList(8).Add("Count of Students")
        vArrayList(8).Add("True") ' required

        vArrayList(9).Add("InScope")
        vArrayList(9).Add("15")
        vArrayList(9).Add("system.string")
        vArrayList(9).Add("In Scope?")
        vArrayList(9).Add("True") ' required
        ' Returns the ten filled entries.
        Return vArrayList
    End Function


    ''' <summary>
    ''' The Get calls vEngMatStudentEntryLearningAim_ByQualDetailsColumnArrayList on every read and
    ''' returns its result directly, in the same way as the other properties here.
    ''' </summary>
    Public ReadOnly Property vEngMatStudentEntryLearningAim_ByQualDetailsColumnList As System.Collections.Generic.List(Of System.Collections.Generic.List(Of String))
        Get
            Return vEngMatStudentEntryLearningAim_ByQualDetailsColumnArrayList()
        End Get
    End Property


End Class
