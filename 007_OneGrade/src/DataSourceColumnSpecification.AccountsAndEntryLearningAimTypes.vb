Partial Public Class DataSourceColumnSpecification

    ''' <summary>
    ''' Builds the grouping column rows as eleven rows of five strings each, in a fixed order: field
    ''' name, width, type name, caption and a "True"/"False" visibility flag. Every value is text,
    ''' so whatever reads the list has to parse the width and the flag. The rows match those built
    ''' by KS5Aim_L2L3CAStudent_SPGroupingColumnArrayList, but the two lists are built separately,
    ''' so editing one leaves the other unchanged.
    ''' </summary>
    Private Function L3VAStudent_SPGroupingColumnArrayList() As List(Of List(Of String))
        Dim groupingColumnList As New List(Of List(Of String))
        ' The loop bound is inclusive, so 0 To 10 creates eleven empty rows for indexes 0 to 10. A
        ' row at index 11 needs this bound raised first; otherwise indexing it throws
        ' ArgumentOutOfRangeException.
        For i = 0 To 10
            groupingColumnList.Add(New List(Of String))
        Next i
        ' The ID column gets width "1" and visibility "False", so it stays in the list but is
        ' hidden. Every list in this class starts with the same ID row at index 0.
        groupingColumnList(0).Add("ID")
        ' Reading a row back means parsing slot by slot. For this row, slot 1 holds "1", which
        ' Integer.Parse turns into 1, and slot 4 holds "False", which Boolean.Parse turns into
        ' False.
        groupingColumnList(0).Add("1")
        ' Type names are written in lower case ("system.int32"), while .NET type full names are
        ' "System.Int32", so matching them against .NET type names needs a case-insensitive
        ' comparison.
        groupingColumnList(0).Add("system.int32")
        groupingColumnList(0).Add("ID")
        ' Hidden rows carry the text "False" and visible rows carry "True". None of the rows built
        ' here use any other flag text.
        groupingColumnList(0).Add("False")
        ' AcademicYearID is declared system.string even though its name ends in ID. So unlike the
        ' ID row above it, it is typed as text rather than as an integer.
        groupingColumnList(1).Add("AcademicYearID")
        ' Academic Year ID has width 15 here, while the student and grade-setting lists use 50 for
        ' the same field.
        groupingColumnList(1).Add("15")
        groupingColumnList(1).Add("system.string")
        groupingColumnList(1).Add("Academic Year ID")
        groupingColumnList(1).Add("True")
        ' Grouping1 to Grouping4 take indexes 2 to 5. All four are string columns of width 30
        ' whose captions equal their field names. GroupingN sits at index N + 1, so Grouping3 is
        ' at index 4.
        groupingColumnList(2).Add("Grouping1")
        groupingColumnList(2).Add("30")
        groupingColumnList(2).Add("system.string")
        groupingColumnList(2).Add("Grouping1")
        groupingColumnList(2).Add("True")
        groupingColumnList(3).Add("Grouping2")
        groupingColumnList(3).Add("30")
        groupingColumnList(3).Add("system.string")
        groupingColumnList(3).Add("Grouping2")
        groupingColumnList(3).Add("True")
        groupingColumnList(4).Add("Grouping3")
        groupingColumnList(4).Add("30")
        groupingColumnList(4).Add("system.string")
        groupingColumnList(4).Add("Grouping3")
        groupingColumnList(4).Add("True")
        groupingColumnList(5).Add("Grouping4")
        groupingColumnList(5).Add("30")
        groupingColumnList(5).Add("system.string")
        groupingColumnList(5).Add("Grouping4")
        groupingColumnList(5).Add("True")
        ' GroupingValueAddedScore, CountOfEnrol and CountOfStudent at indexes 6 to 8 use width
        ' "20". So do the hidden ESS and ES rows after them.
        groupingColumnList(6).Add("GroupingValueAddedScore")
        groupingColumnList(6).Add("20")
        groupingColumnList(6).Add("system.decimal")
        ' This caption differs from its field name by spaces, so a lookup by field name has to use
        ' slot 0 rather than slot 3.
        groupingColumnList(6).Add("Grouping ValueAdded Score")
        groupingColumnList(6).Add("True")
        groupingColumnList(7).Add("CountOfEnrol")
        groupingColumnList(7).Add("20")
        groupingColumnList(7).Add("system.int32")
        ' The caption "Count Of Enrolments" spells out the shortened field name CountOfEnrol. The
        ' two strings are not interchangeable when matching.
        groupingColumnList(7).Add("Count Of Enrolments")
        groupingColumnList(7).Add("True")
        groupingColumnList(8).Add("CountOfStudent")
        groupingColumnList(8).Add("20")
        groupingColumnList(8).Add("system.int32")
        ' The field CountOfStudent is captioned "Count Of Mapped Students", which adds a word that
        ' the field name does not contain.
        groupingColumnList(8).Add("Count Of Mapped Students")
        groupingColumnList(8).Add("True")
        '8/9
        groupingColumnList(9).Add("ESS")
        groupingColumnList(9).Add("20")
        groupingColumnList(9).Add("system.decimal")
        groupingColumnList(9).Add("ESS")
        ' ESS and ES are hidden decimal columns, while GroupingValueAddedScore, also decimal,
        ' stays visible.
        groupingColumnList(9).Add("False")
        '9/10
        groupingColumnList(10).Add("ES")
        groupingColumnList(10).Add("20")
        groupingColumnList(10).Add("system.decimal")
        groupingColumnList(10).Add("ES")
        groupingColumnList(10).Add("False")
        ' The list is created inside this call and returned without being stored anywhere, so the
        ' caller holds the only reference to it.
        Return groupingColumnList
    End Function

    ''' <summary>
    ''' Each read runs the builder again and returns a new list. A caller that changes the returned
    ''' rows does not affect later reads or other callers, and reading the property in a loop
    ''' rebuilds the list every time.
    ''' </summary>
    Public ReadOnly Property KS5Aim_L2L3CAStudent_SPGroupingColumnList() As List(Of List(Of String))
        Get
            ' The getter does no caching. It calls the private builder and hands back the result,
            ' so two reads return two distinct lists with equal contents.
            Return KS5Aim_L2L3CAStudent_SPGroupingColumnArrayList()
        End Get
    End Property

    ''' <summary>
    ''' Builds the same eleven rows, with the same five values in the same slots, as
    ''' L3VAStudent_SPGroupingColumnArrayList. Comparing the two lists row by row gives equal
    ''' strings at every position.
    ''' </summary>
    Private Function KS5Aim_L2L3CAStudent_SPGroupingColumnArrayList() As List(Of List(Of String))
        ' Rows are added empty first and filled by index afterwards, so every index used below
        ' must already exist when its Add runs.
        Dim groupingColumnList As New List(Of List(Of String))
        ' Eleven rows, indexes 0 to 10. The bound has to reach the highest index used below.
        For i = 0 To 10
            groupingColumnList.Add(New List(Of String))
        Next i
        groupingColumnList(0).Add("ID")
        groupingColumnList(0).Add("1")
        groupingColumnList(0).Add("system.int32")
        groupingColumnList(0).Add("ID")
        groupingColumnList(0).Add("False")
        groupingColumnList(1).Add("AcademicYearID")
        groupingColumnList(1).Add("15")
        groupingColumnList(1).Add("system.string")
        groupingColumnList(1).Add("Academic Year ID")
        groupingColumnList(1).Add("True")
        groupingColumnList(2).Add("Grouping1")
        groupingColumnList(2).Add("30")
        groupingColumnList(2).Add("system.string")
        groupingColumnList(2).Add("Grouping1")
        groupingColumnList(2).Add("True")
        groupingColumnList(3).Add("Grouping2")
        groupingColumnList(3).Add("30")
        groupingColumnList(3).Add("system.string")
        groupingColumnList(3).Add("Grouping2")
        groupingColumnList(3).Add("True")
        groupingColumnList(4).Add("Grouping3")
        groupingColumnList(4).Add("30")
        groupingColumnList(4).Add("system.string")
        groupingColumnList(4).Add("Grouping3")
        groupingColumnList(4).Add("True")
        groupingColumnList(5).Add("Grouping4")
        groupingColumnList(5).Add("30")
        groupingColumnList(5).Add("system.string")
        groupingColumnList(5).Add("Grouping4")
        groupingColumnList(5).Add("True")
        ' If a column is inserted before GroupingValueAddedScore, the loop bound must grow by one
        ' and every later index shifts. Any index-based read of ESS at 9 or ES at 10 would then
        ' pick up a different column.
        groupingColumnList(6).Add("GroupingValueAddedScore")
        groupingColumnList(6).Add("20")
        groupingColumnList(6).Add("system.decimal")
        groupingColumnList(6).Add("Grouping ValueAdded Score")
        groupingColumnList(6).Add("True")
        groupingColumnList(7).Add("CountOfEnrol")
        groupingColumnList(7).Add("20")
        groupingColumnList(7).Add("system.int32")
        groupingColumnList(7).Add("Count Of Enrolments")
        groupingColumnList(7).Add("True")
        groupingColumnList(8).Add("CountOfStudent")
        groupingColumnList(8).Add("20")
        groupingColumnList(8).Add("system.int32")
        groupingColumnList(8).Add("Count Of Mapped Students")
        groupingColumnList(8).Add("True")
        '8/9
        groupingColumnList(9).Add("ESS")
        groupingColumnList(9).Add("20")
        groupingColumnList(9).Add("system.decimal")
        groupingColumnList(9).Add("ESS")
        ' ESS and ES keep visibility "False" here as well, so both grouping lists hide the same
        ' two columns.
        groupingColumnList(9).Add("False")
        '9/10
        groupingColumnList(10).Add("ES")
        groupingColumnList(10).Add("20")
        groupingColumnList(10).Add("system.decimal")
        groupingColumnList(10).Add("ES")
        groupingColumnList(10).Add("False")
        Return groupingColumnList
    End Function

    ''' <summary>
    ''' Like the other properties here, this returns a freshly built list on every read.
    ''' </summary>
    Public ReadOnly Property vEntryLearningAimTypeGradeColumnList() As List(Of List(Of String))
        Get
            ' The builder is Private, so code outside the class reaches these nineteen rows only
            ' through this getter, which rebuilds them on each read.
            Return vEntryLearningAimTypeGradeColumnArrayList()
        End Get
    End Property

    ''' <summary>
    ''' Builds nineteen rows. Indexes 0 to 2 (ID, Title, GCSE) hold the same values as the first
    ''' three rows of EntryLearningAimTypeColumnArrayList, and IsObsolete at index 18 matches that
    ''' list's row 3.
    ''' </summary>
    Private Function vEntryLearningAimTypeGradeColumnArrayList() As List(Of List(Of String))
        Dim aimTypeGradeColumnList As New List(Of List(Of String))
        ' Nineteen rows, indexes 0 to 18. IsObsolete at 18 is the last row, so a new column needs
        ' this bound raised to 19.
        For i = 0 To 18
            aimTypeGradeColumnList.Add(New List(Of String))
        Next i
        '0
        aimTypeGradeColumnList(0).Add("ID")
        aimTypeGradeColumnList(0).Add("1")
        aimTypeGradeColumnList(0).Add("system.int32")
        aimTypeGradeColumnList(0).Add("ID")
        aimTypeGradeColumnList(0).Add("False")
        '1
        aimTypeGradeColumnList(1).Add("Title")
        ' Title's width "50" is the widest in this list. Grade at index 4, the only other string
        ' column, gets "20".
        aimTypeGradeColumnList(1).Add("50")
        aimTypeGradeColumnList(1).Add("system.string")
        aimTypeGradeColumnList(1).Add("Title")
        aimTypeGradeColumnList(1).Add("True")
        '2
        aimTypeGradeColumnList(2).Add("GCSE")
        aimTypeGradeColumnList(2).Add("10")
        ' GCSE is a boolean column with width "10", narrower than the "20" used for the numeric
        ' columns that follow it.
        aimTypeGradeColumnList(2).Add("system.boolean")
        aimTypeGradeColumnList(2).Add("GCSE")
        aimTypeGradeColumnList(2).Add("True")
        '3
        aimTypeGradeColumnList(3).Add("EntryLearningAimTypeID")
        ' EntryLearningAimTypeID is hidden with width "1", the same as ID, even though it sits
        ' between visible columns. Its place in the list is kept whether it is shown or not.
        aimTypeGradeColumnList(3).Add("1")
        aimTypeGradeColumnList(3).Add("system.int32")
        aimTypeGradeColumnList(3).Add("EntryLearningAimTypeID")
        aimTypeGradeColumnList(3).Add("False")
        '4
        aimTypeGradeColumnList(4).Add("Grade")
        aimTypeGradeColumnList(4).Add("20")
        aimTypeGradeColumnList(4).Add("system.string")
        aimTypeGradeColumnList(4).Add("Grade")
        aimTypeGradeColumnList(4).Add("True")
        '5
        aimTypeGradeColumnList(5).Add("Points")
        aimTypeGradeColumnList(5).Add("20")
        aimTypeGradeColumnList(5).Add("system.decimal")
        aimTypeGradeColumnList(5).Add("Points")
        aimTypeGradeColumnList(5).Add("True")
        '6
        aimTypeGradeColumnList(6).Add("Pointsfrom1718")
        aimTypeGradeColumnList(6).Add("20")
        aimTypeGradeColumnList(6).Add("system.decimal")
        aimTypeGradeColumnList(6).Add("Points from 1718")
        aimTypeGradeColumnList(6).Add("True")
        '7
        aimTypeGradeColumnList(7).Add("Volume")
        aimTypeGradeColumnList(7).Add("20")
        aimTypeGradeColumnList(7).Add("system.decimal")
        aimTypeGradeColumnList(7).Add("Volume")
        aimTypeGradeColumnList(7).Add("True")
        '8
        aimTypeGradeColumnList(8).Add("AltGrade1")
        aimTypeGradeColumnList(8).Add("20")
        aimTypeGradeColumnList(8).Add("system.decimal")
        aimTypeGradeColumnList(8).Add("Alt Grade1")
        aimTypeGradeColumnList(8).Add("True")
        '9
        aimTypeGradeColumnList(9).Add("AltGrade2")
        aimTypeGradeColumnList(9).Add("20")
        aimTypeGradeColumnList(9).Add("system.decimal")
        aimTypeGradeColumnList(9).Add("Alt Grade 2")
        aimTypeGradeColumnList(9).Add("True")
        '10
        aimTypeGradeColumnList(10).Add("AltGrade3")
        aimTypeGradeColumnList(10).Add("20")
        aimTypeGradeColumnList(10).Add("system.decimal")
        aimTypeGradeColumnList(10).Add("Alt Grade 3")
        aimTypeGradeColumnList(10).Add("True")
        '11
        aimTypeGradeColumnList(11).Add("AltGrade4")
        aimTypeGradeColumnList(11).Add("20")
        aimTypeGradeColumnList(11).Add("system.decimal")
        aimTypeGradeColumnList(11).Add("Alt Grade 4")
        aimTypeGradeColumnList(11).Add("True")
        '12
        aimTypeGradeColumnList(12).Add("AltGrade5")
        aimTypeGradeColumnList(12).Add("20")
        aimTypeGradeColumnList(12).Add("system.decimal")
        aimTypeGradeColumnList(12).Add("Alt Grade 5")
        aimTypeGradeColumnList(12).Add("True")
        '13
        aimTypeGradeColumnList(13).Add("AltGrade6")
        aimTypeGradeColumnList(13).Add("20")
        aimTypeGradeColumnList(13).Add("system.decimal")
        aimTypeGradeColumnList(13).Add("Alt Grade 6")
        aimTypeGradeColumnList(13).Add("True")
        '14
        aimTypeGradeColumnList(14).Add("AltGrade7")
        aimTypeGradeColumnList(14).Add("20")
        aimTypeGradeColumnList(14).Add("system.decimal")
        aimTypeGradeColumnList(14).Add("Alt Grade 7")
        aimTypeGradeColumnList(14).Add("True")
        '15
        aimTypeGradeColumnList(15).Add("AltGrade8")
        aimTypeGradeColumnList(15).Add("20")
        aimTypeGradeColumnList(15).Add("system.decimal")
        aimTypeGradeColumnList(15).Add("Alt Grade 8")
        aimTypeGradeColumnList(15).Add("True")
        '16
        aimTypeGradeColumnList(16).Add("AltGrade9")
        aimTypeGradeColumnList(16).Add("20")
        aimTypeGradeColumnList(16).Add("system.decimal")
        aimTypeGradeColumnList(16).Add("Alt Grade 9")
        aimTypeGradeColumnList(16).Add("True")
        '17
        aimTypeGradeColumnList(17).Add("AltGrade10")
        aimTypeGradeColumnList(17).Add("20")
        aimTypeGradeColumnList(17).Add("system.decimal")
        aimTypeGradeColumnList(17).Add("Alt Grade 10")
        aimTypeGradeColumnList(17).Add("True")
        '18
        aimTypeGradeColumnList(18).Add("IsObsolete")
        aimTypeGradeColumnList(18).Add("10")
        aimTypeGradeColumnList(18).Add("system.boolean")
        aimTypeGradeColumnList(18).Add("Is Obsolete")
        aimTypeGradeColumnList(18).Add("True")
        Return aimTypeGradeColumnList
    End Function

    ''' <summary>
    ''' Public entry to the five-row list. The private builder behind it runs again on every read,
    ''' so edits to a returned list are not seen by the next reader.
    ''' </summary>
    Public ReadOnly Property EntryLearningAimTypeColumnList() As List(Of List(Of String))
        Get
            Return EntryLearningAimTypeColumnArrayList()
        End Get
    End Property

    ''' <summary>
    ''' Holds ID, Title, GCSE, IsObsolete and IsSystem. The nineteen-row grade list repeats the
    ''' first four of these but has no IsSystem row.
    ''' </summary>
    Private Function EntryLearningAimTypeColumnArrayList() As List(Of List(Of String))
        ' The initializer creates exactly five empty rows, indexes 0 to 4. Here the row count
        ' comes from the number of New List(Of String) entries, not from a loop bound, so a sixth
        ' column needs a sixth entry.
        Dim entryLearningAimTypeGradeColumnList As New List(Of List(Of String)) From {
            New List(Of String),
            New List(Of String),
            New List(Of String),
            New List(Of String),
            New List(Of String)
        }
        '0
        entryLearningAimTypeGradeColumnList(0).Add("ID")
        entryLearningAimTypeGradeColumnList(0).Add("1")
        entryLearningAimTypeGradeColumnList(0).Add("system.int32")
        entryLearningAimTypeGradeColumnList(0).Add("ID")
        entryLearningAimTypeGradeColumnList(0).Add("False")
        '1
        entryLearningAimTypeGradeColumnList(1).Add("Title")
        entryLearningAimTypeGradeColumnList(1).Add("50")
        entryLearningAimTypeGradeColumnList(1).Add("system.string")
        entryLearningAimTypeGradeColumnList(1).Add("Title")
        entryLearningAimTypeGradeColumnList(1).Add("True")
        '2
        entryLearningAimTypeGradeColumnList(2).Add("GCSE")
        entryLearningAimTypeGradeColumnList(2).Add("10")
        entryLearningAimTypeGradeColumnList(2).Add("system.boolean")
        entryLearningAimTypeGradeColumnList(2).Add("GCSE")
        entryLearningAimTypeGradeColumnList(2).Add("True")
        '3
        entryLearningAimTypeGradeColumnList(3).Add("IsObsolete")
        entryLearningAimTypeGradeColumnList(3).Add("10")
        entryLearningAimTypeGradeColumnList(3).Add("system.boolean")
        entryLearningAimTypeGradeColumnList(3).Add("Is Obsolete")
        entryLearningAimTypeGradeColumnList(3).Add("True")
        '4
        entryLearningAimTypeGradeColumnList(4).Add("IsSystem")
        entryLearningAimTypeGradeColumnList(4).Add("10")
        entryLearningAimTypeGradeColumnList(4).Add("system.boolean")
        entryLearningAimTypeGradeColumnList(4).Add("Is System")
        entryLearningAimTypeGradeColumnList(4).Add("True")
        Return entryLearningAimTypeGradeColumnList
    End Function

    ''' <summary>
    ''' Reads of SystemUserAccountColumnList rebuild the five rows each time, in the same way as the
    ''' user, staff and student account properties below.
    ''' </summary>
    Public ReadOnly Property SystemUserAccountColumnList() As List(Of List(Of String))
        Get
            Return SystemUserAccountColumnArrayList()
        End Get
    End Property

    ''' <summary>
    ''' The first four rows (ID, UserName, Surname, Forenames) carry the same values as rows 0 to 3
    ''' of UserAccountColumnArrayList. Only row 4 differs: IsLocked here, EmailAddress there.
    ''' </summary>
    Private Function SystemUserAccountColumnArrayList() As List(Of List(Of String))
        ' Five rows, indexes 0 to 4, one per New List(Of String) entry.
        Dim systemUserColumnList As New List(Of List(Of String)) From {
            New List(Of String),
            New List(Of String),
            New List(Of String),
            New List(Of String),
            New List(Of String)
        }
        '1/1
        systemUserColumnList(0).Add("ID")
        systemUserColumnList(0).Add("1")
        systemUserColumnList(0).Add("system.int32")
        systemUserColumnList(0).Add("ID")
        systemUserColumnList(0).Add("False")
        '1/2
        systemUserColumnList(1).Add("UserName")
        ' UserName, Surname and Forenames are string columns of width "50" whose captions equal
        ' their field names.
        systemUserColumnList(1).Add("50")
        systemUserColumnList(1).Add("system.string")
        systemUserColumnList(1).Add("UserName")
        systemUserColumnList(1).Add("True")
        '1/3
        systemUserColumnList(2).Add("Surname")
        systemUserColumnList(2).Add("50")
        systemUserColumnList(2).Add("system.string")
        systemUserColumnList(2).Add("Surname")
        systemUserColumnList(2).Add("True")
        '1/4
        systemUserColumnList(3).Add("Forenames")
        systemUserColumnList(3).Add("50")
        systemUserColumnList(3).Add("system.string")
        systemUserColumnList(3).Add("Forenames")
        systemUserColumnList(3).Add("True")
        '1/5
        systemUserColumnList(4).Add("IsLocked")
        ' IsLocked is a boolean column with width "50", wider than the "10" used for boolean
        ' columns in the learning aim lists.
        systemUserColumnList(4).Add("50")
        systemUserColumnList(4).Add("system.boolean")
        systemUserColumnList(4).Add("Is Locked")
        systemUserColumnList(4).Add("True")
        Return systemUserColumnList
    End Function

    Public ReadOnly Property UserAccountColumnList() As List(Of List(Of String))
        Get
            Return UserAccountColumnArrayList()
        End Get
    End Property

    ''' <summary>
    ''' Builds ten rows. UserName is at index 1 here, while the staff list puts it at 3, after
    ''' StaffCode and UserID, so index-based code cannot share positions across these account lists.
    ''' </summary>
    Private Function UserAccountColumnArrayList() As List(Of List(Of String))
        Dim userColumnList As New List(Of List(Of String))
        ' Ten rows, indexes 0 to 9.
        For i = 0 To 9
            userColumnList.Add(New List(Of String))
        Next i
        ' The ID row carries the same five values as in the other lists: width "1", system.int32
        ' and hidden.
        userColumnList(0).Add("ID")
        userColumnList(0).Add("1")
        userColumnList(0).Add("system.int32")
        userColumnList(0).Add("ID")
        userColumnList(0).Add("False")
        userColumnList(1).Add("UserName")
        userColumnList(1).Add("50")
        userColumnList(1).Add("system.string")
        userColumnList(1).Add("UserName")
        userColumnList(1).Add("True")
        userColumnList(2).Add("Surname")
        userColumnList(2).Add("50")
        userColumnList(2).Add("system.string")
        userColumnList(2).Add("Surname")
        userColumnList(2).Add("True")
        userColumnList(3).Add("Forenames")
        userColumnList(3).Add("50")
        userColumnList(3).Add("system.string")
        userColumnList(3).Add("Forenames")
        userColumnList(3).Add("True")
        '1/4
        userColumnList(4).Add("EmailAddress")
        userColumnList(4).Add("50")
        userColumnList(4).Add("system.string")
        userColumnList(4).Add("Email Address")
        userColumnList(4).Add("True")

        '1/5
        userColumnList(5).Add("PermissionGroupNames")
        ' The field name PermissionGroupNames differs from its caption "Permission Group(s)". The
        ' first string is the field name and the fourth is what the grid header shows.
        userColumnList(5).Add("50")
        userColumnList(5).Add("system.string")
        userColumnList(5).Add("Permission Group(s)")
        userColumnList(5).Add("True")
        '1/6
        userColumnList(6).Add("PermissionGroupTypeName")
        userColumnList(6).Add("50")
        userColumnList(6).Add("system.string")
        userColumnList(6).Add("Permission Group Type")
        userColumnList(6).Add("True")
        '1/7
        userColumnList(7).Add("StaffCodes")
        userColumnList(7).Add("50")
        userColumnList(7).Add("system.string")
        userColumnList(7).Add("Staff Code(s)")
        userColumnList(7).Add("True")
        '1/8
        userColumnList(8).Add("Enabled")
        ' The field name is "Enabled" and the caption is "Is Enabled". Lookups by field name must
        ' use the first string, not the caption.
        userColumnList(8).Add("50")
        ' Enabled is the only boolean column in this list, and it uses width "50" like the string
        ' columns around it.
        userColumnList(8).Add("system.boolean")
        userColumnList(8).Add("Is Enabled")
        userColumnList(8).Add("True")
        '1/9
        userColumnList(9).Add("OAuthUserName")
        userColumnList(9).Add("50")
        userColumnList(9).Add("system.string")
        userColumnList(9).Add("OAuth UserName")
        userColumnList(9).Add("True")
        Return userColumnList
    End Function

    Public ReadOnly Property StaffAccountColumnList() As List(Of List(Of String))
        Get
            Return StaffAccountColumnArrayList()
        End Get
    End Property

    ''' <summary>
    ''' StaffCode at index 1 and the hidden UserID at 2 push UserName, Surname, Forenames and
    ''' EmailAddress two places later than in the user list. For example, UserName moves from 1 to
    ''' 3.
    ''' </summary>
    Private Function StaffAccountColumnArrayList() As List(Of List(Of String))
        Dim staffColumnList As New List(Of List(Of String))
        ' Eight rows, indexes 0 to 7.
        For i = 0 To 7
            staffColumnList.Add(New List(Of String))
        Next i
        '1/1
        staffColumnList(0).Add("ID")
        staffColumnList(0).Add("1")
        staffColumnList(0).Add("system.int32")
        staffColumnList(0).Add("ID")
        staffColumnList(0).Add("False")
        '1/2
        staffColumnList(1).Add("StaffCode")
        staffColumnList(1).Add("50")
        staffColumnList(1).Add("system.string")
        staffColumnList(1).Add("Staff Code")
        staffColumnList(1).Add("True")
        '1/2
        staffColumnList(2).Add("UserID")
        ' UserID is hidden like ID but keeps width "50" and is typed as system.string.
        staffColumnList(2).Add("50")
        staffColumnList(2).Add("system.string")
        staffColumnList(2).Add("UserID")
        staffColumnList(2).Add("False")

        '1/3
        staffColumnList(3).Add("UserName")
        staffColumnList(3).Add("50")
        staffColumnList(3).Add("system.string")
        staffColumnList(3).Add("UserName")
        staffColumnList(3).Add("True")
        '1/3
        staffColumnList(4).Add("Surname")
        staffColumnList(4).Add("50")
        staffColumnList(4).Add("system.string")
        staffColumnList(4).Add("Surname")
        staffColumnList(4).Add("True")
        '1/4
        staffColumnList(5).Add("Forenames")
        staffColumnList(5).Add("50")
        staffColumnList(5).Add("system.string")
        staffColumnList(5).Add("Forenames")
        staffColumnList(5).Add("True")
        '1/4
        staffColumnList(6).Add("EmailAddress")
        staffColumnList(6).Add("50")
        staffColumnList(6).Add("system.string")
        staffColumnList(6).Add("Email Address")
        staffColumnList(6).Add("True")
        '1/5
        staffColumnList(7).Add("Enabled")
        staffColumnList(7).Add("50")
        staffColumnList(7).Add("system.boolean")
        staffColumnList(7).Add("Is Enabled")
        staffColumnList(7).Add("True")
        Return staffColumnList
    End Function

    Public ReadOnly Property StudentAccountColumnList() As List(Of List(Of String))
        Get
            Return StudentAccountColumnArrayList()
        End Get
    End Property

    ''' <summary>
    ''' Builds ten rows. Every row except ID is visible, and every width except ID's is "50".
    ''' </summary>
    Private Function StudentAccountColumnArrayList() As List(Of List(Of String))
        Dim studentColumnList As New List(Of List(Of String))
        ' Ten rows, indexes 0 to 9.
        For i = 0 To 9
            studentColumnList.Add(New List(Of String))
        Next i
        '0
        studentColumnList(0).Add("ID")
        studentColumnList(0).Add("1")
        studentColumnList(0).Add("system.int32")
        studentColumnList(0).Add("ID")
        studentColumnList(0).Add("False")
        '1
        studentColumnList(1).Add("AcademicYearID")
        studentColumnList(1).Add("50")
        studentColumnList(1).Add("system.string")
        studentColumnList(1).Add("Academic Year ID")
        studentColumnList(1).Add("True")
        '2
        studentColumnList(2).Add("StudentRef")
        studentColumnList(2).Add("50")
        studentColumnList(2).Add("system.string")
        studentColumnList(2).Add("Student Ref")
        studentColumnList(2).Add("True")
        '3
        studentColumnList(3).Add("Surname")
        studentColumnList(3).Add("50")
        studentColumnList(3).Add("system.string")
        studentColumnList(3).Add("Surname")
        studentColumnList(3).Add("True")
        '4
        studentColumnList(4).Add("Forenames")
        studentColumnList(4).Add("50")
        studentColumnList(4).Add("system.string")
        studentColumnList(4).Add("Forenames")
        studentColumnList(4).Add("True")
        '5
        studentColumnList(5).Add("DOB")
        studentColumnList(5).Add("50")
        ' DOB is the only system.datetime column in these lists.
        studentColumnList(5).Add("system.datetime")
        studentColumnList(5).Add("DOB")
        studentColumnList(5).Add("True")
        '6
        studentColumnList(6).Add("UserName")
        studentColumnList(6).Add("50")
        studentColumnList(6).Add("system.string")
        studentColumnList(6).Add("UserName")
        studentColumnList(6).Add("True")
        '7
        studentColumnList(7).Add("PermissionGroupName")
        studentColumnList(7).Add("50")
        studentColumnList(7).Add("system.string")
        studentColumnList(7).Add("PermissionGroupName")
        studentColumnList(7).Add("True")
        '8
        studentColumnList(8).Add("VAStudent")
        studentColumnList(8).Add("50")
        ' VAStudent and EMStudent are typed as strings, not booleans.
        studentColumnList(8).Add("system.string")
        studentColumnList(8).Add("VAStudent")
        studentColumnList(8).Add("True")
        '9
        studentColumnList(9).Add("EMStudent")
        studentColumnList(9).Add("50")
        studentColumnList(9).Add("system.string")
        studentColumnList(9).Add("EMStudent")
        studentColumnList(9).Add("True")
        Return studentColumnList
    End Function

    Public ReadOnly Property InYearGradeSettingColumnList() As List(Of List(Of String))
        Get
            Return InYearGradeSettingColumnArrayList()
        End Get
    End Property

    ''' <summary>
    ''' Builds seven rows. Every column except the hidden ID is visible with width "50", including
    ''' the two boolean columns at the end.
    ''' </summary>
    Private Function InYearGradeSettingColumnArrayList() As List(Of List(Of String))
        Dim gradeSettingColumnList As New List(Of List(Of String))
        ' Seven rows, indexes 0 to 6.
        For i = 0 To 6
            gradeSettingColumnList.Add(New List(Of String))
        Next i
        '0
        gradeSettingColumnList(0).Add("ID")
        gradeSettingColumnList(0).Add("1")
        gradeSettingColumnList(0).Add("system.int32")
        gradeSettingColumnList(0).Add("ID")
        gradeSettingColumnList(0).Add("False")
        '1
        gradeSettingColumnList(1).Add("AcademicYearID")
        gradeSettingColumnList(1).Add("50")
        gradeSettingColumnList(1).Add("system.string")
        gradeSettingColumnList(1).Add("Academic Year ID")
        gradeSettingColumnList(1).Add("True")
        '2
        gradeSettingColumnList(2).Add("InYearGradeID")
        gradeSettingColumnList(2).Add("50")
        ' InYearGradeID is an int32 column shown to the user, unlike the hidden ID at index 0.
        gradeSettingColumnList(2).Add("system.int32")
        ' The caption "InYear Grade ID" keeps "InYear" as one word, so it does not simply split
        ' the field name at each capital letter.
        gradeSettingColumnList(2).Add("InYear Grade ID")
        gradeSettingColumnList(2).Add("True")

        '3
        gradeSettingColumnList(3).Add("DefaultDescription")
        gradeSettingColumnList(3).Add("50")
        gradeSettingColumnList(3).Add("system.string")
        gradeSettingColumnList(3).Add("Default Description")
        gradeSettingColumnList(3).Add("True")

        '4
        gradeSettingColumnList(4).Add("InYearGradeDescription")
        ' The field InYearGradeDescription is captioned just "Description", while
        ' DefaultDescription keeps "Default Description". Matching by caption would not find
        ' "InYearGradeDescription".
        gradeSettingColumnList(4).Add("50")
        gradeSettingColumnList(4).Add("system.string")
        gradeSettingColumnList(4).Add("Description")
        gradeSettingColumnList(4).Add("True")

        ' ShowByDefault and IsEditable take indexes 5 and 6, the last two the 0 To 6 bound allows.
        gradeSettingColumnList(5).Add("ShowByDefault")
        gradeSettingColumnList(5).Add("50")
        gradeSettingColumnList(5).Add("system.boolean")
        gradeSettingColumnList(5).Add("Show By Default")
        gradeSettingColumnList(5).Add("True")

        ' IsEditable's caption carries a bracketed note, so matching on the caption needs the full
        ' string including the brackets, while slot 0 is just "IsEditable".
        gradeSettingColumnList(6).Add("IsEditable")
        gradeSettingColumnList(6).Add("50")
        gradeSettingColumnList(6).Add("system.boolean")
        gradeSettingColumnList(6).Add("Is Editable (OneGradePlus only)")
        gradeSettingColumnList(6).Add("True")

        ' At this point each of the seven rows holds exactly five values.
        Return gradeSettingColumnList

    End Function

    ''' <summary>
    ''' As with the other properties, the getter returns whatever
    ''' sp_Student_Est_Act_VAColumnArrayList produces, calling it again on every read.
    ''' </summary>
    Public ReadOnly Property sp_Student_Est_Act_VAColumnList() As List(Of List(Of String))
        Get
            Return sp_Student_Est_Act_VAColumnArrayList()
        End Get
    End Property

End Class
