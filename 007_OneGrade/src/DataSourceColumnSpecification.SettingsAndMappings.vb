' Builds fixed column descriptions for a set of tabular sources. Each source has a private builder
' function, and most have a read-only property that simply calls it. A description is a list of
' entries, and each entry is a five-string list: column name, a number held as text, a lowercase
' .NET type name, a display caption, and "True" or "False". Nothing is cached, so every property
' read builds new lists that callers may change without affecting other readers. Each builder
' defined here puts an "ID" entry (system.int32, "1", "False") at index 0, and entries stay in the
' order they are added.
Partial Public Class DataSourceColumnSpecification

    ''' <summary>
    ''' Returns 13 entries for vL3VAStudent_Mapping_Information. The loop first creates empty slots,
    ''' and the entries are then filled by index. The loop bound and the highest index written must
    ''' therefore match. Adding a 14th column means raising the bound to 13 as well; otherwise
    ''' returnList(13) throws ArgumentOutOfRangeException.
    ''' </summary>
    Private Function vL3VAStudent_Mapping_InformationColumnArrayList() As List(Of List(Of String))
        Dim returnList As New List(Of List(Of String))
        Dim i As Integer = 0
        ' The condition uses <=, so it runs for i = 0 through 12: thirteen passes, giving indices
        ' 0..12. The slot count is always the bound plus one.
        Do While i <= 12
            returnList.Add(New List(Of String))
            i += 1
        Loop

        ' Entry layout used throughout: item 0 is the column name, 1 a number as text, 2 the
        ' lowercase type name, 3 the caption, and 4 the flag text. Turning items 1 and 4 into
        ' values needs Integer.Parse and Boolean.Parse or their equivalents. "system.int32"
        ' differs in case from Type.FullName "System.Int32", so matching it to a Type needs a
        ' case-insensitive comparison.
        returnList(0).Add("ID")
        returnList(0).Add("1")
        returnList(0).Add("system.int32")
        returnList(0).Add("ID")
        returnList(0).Add("False")

        returnList(1).Add("AcademicYearID")
        returnList(1).Add("15")
        returnList(1).Add("system.string")
        returnList(1).Add("Academic Year")
        returnList(1).Add("True")

        returnList(2).Add("Forenames")
        returnList(2).Add("20")
        returnList(2).Add("system.string")
        returnList(2).Add("Forenames")
        returnList(2).Add("True")

        returnList(3).Add("Surname")
        returnList(3).Add("20")
        returnList(3).Add("system.string")
        returnList(3).Add("Surname")
        returnList(3).Add("True")

        returnList(4).Add("Gender")
        returnList(4).Add("10")
        returnList(4).Add("system.string")
        returnList(4).Add("Gender")
        returnList(4).Add("True")

        ' QualificationName at index 5 and Qualification at index 8 are separate entries with
        ' separate captions. A lookup by name must use the exact string, because neither name is a
        ' prefix match the other can stand in for.
        returnList(5).Add("QualificationName")
        returnList(5).Add("30")
        returnList(5).Add("system.string")
        returnList(5).Add("Qualification Name")
        returnList(5).Add("True")

        returnList(6).Add("SubjectName")
        returnList(6).Add("20")
        returnList(6).Add("system.string")
        returnList(6).Add("Subject Name")
        returnList(6).Add("True")

        returnList(7).Add("Cohort")
        returnList(7).Add("20")
        returnList(7).Add("system.string")
        returnList(7).Add("Cohort")
        returnList(7).Add("True")

        returnList(8).Add("Qualification")
        returnList(8).Add("20")
        returnList(8).Add("system.string")
        returnList(8).Add("Qualification")
        returnList(8).Add("True")

        returnList(9).Add("LearningAimRef")
        returnList(9).Add("20")
        returnList(9).Add("system.string")
        returnList(9).Add("Learning Aim Ref")
        returnList(9).Add("True")

        returnList(10).Add("LearningAimRefTitle")
        returnList(10).Add("30")
        returnList(10).Add("system.string")
        returnList(10).Add("Learning Aim Ref Title")
        returnList(10).Add("True")

        returnList(11).Add("Information")
        returnList(11).Add("40")
        returnList(11).Add("system.string")
        returnList(11).Add("Information")
        returnList(11).Add("True")

        ' StudentID is the only entry here besides ID that breaks the string/"True" pattern. It
        ' copies ID's "1", system.int32 and "False" exactly, so any code that singles out ID by
        ' those values would pick this entry too.
        returnList(12).Add("StudentID")
        returnList(12).Add("1")
        returnList(12).Add("system.int32")
        returnList(12).Add("StudentID")
        returnList(12).Add("False")

        Return returnList
    End Function

    ''' <summary>
    ''' Each read calls the builder and returns a new four-entry list. Two reads give different
    ''' objects, so comparing them by reference returns False.
    ''' </summary>
    ReadOnly Property UserDefinedFieldsColumnList As List(Of List(Of String))
        Get
            Return UserDefinedFieldsColumnArrayList()
        End Get
    End Property

    ''' <summary>
    ''' Four entries: ID plus three string columns with flag "True". The From initializer holds
    ''' exactly four empty inner lists, and that count caps the indices used below. Writing to
    ''' returnList(4) would throw unless a fifth New List(Of String) is added to the initializer.
    ''' </summary>
    Private Function UserDefinedFieldsColumnArrayList() As List(Of List(Of String))
        Dim returnList As New List(Of List(Of String)) From {New List(Of String), New List(Of String), New List(Of String), New List(Of String)}

        returnList(0).Add("ID")
        returnList(0).Add("1")
        returnList(0).Add("system.int32")
        returnList(0).Add("ID")
        returnList(0).Add("False")

        ' The name here is SystemName while the caption reads "System Field Name". Names and
        ' captions are not derived from each other, so changing one never updates the other.
        returnList(1).Add("SystemName")
        returnList(1).Add("20")
        returnList(1).Add("system.string")
        returnList(1).Add("System Field Name")
        returnList(1).Add("True")

        returnList(2).Add("TableName")
        returnList(2).Add("20")
        returnList(2).Add("system.string")
        returnList(2).Add("Table Name")
        returnList(2).Add("True")

        returnList(3).Add("UserDefinedName")
        returnList(3).Add("20")
        returnList(3).Add("system.string")
        returnList(3).Add("User Defined Name")
        returnList(3).Add("True")

        Return returnList
    End Function

    ''' <summary>
    ''' Returns a fresh four-entry description on each read. Nothing is stored between calls.
    ''' </summary>
    ReadOnly Property SystemSettingFlagColumnList As List(Of List(Of String))
        Get
            Return SystemSettingFlagColumnArrayList()
        End Get
    End Property

    ''' <summary>
    ''' Same four-slot From pattern as UserDefinedFieldsColumnArrayList. The difference is that
    ''' index 2 is a boolean column rather than a string.
    ''' </summary>
    Private Function SystemSettingFlagColumnArrayList() As List(Of List(Of String))
        Dim returnList As New List(Of List(Of String)) From {New List(Of String), New List(Of String), New List(Of String), New List(Of String)}

        returnList(0).Add("ID")
        returnList(0).Add("1")
        returnList(0).Add("system.int32")
        returnList(0).Add("ID")
        returnList(0).Add("False")

        returnList(1).Add("SettingName")
        returnList(1).Add("20")
        returnList(1).Add("system.string")
        returnList(1).Add("Setting Name")
        returnList(1).Add("True")

        ' This is the only system.boolean entry in this builder. Its number is still "20", like
        ' the string columns beside it, so the second item is set per column and does not follow
        ' from the type.
        returnList(2).Add("Value")
        returnList(2).Add("20")
        returnList(2).Add("system.boolean")
        returnList(2).Add("Value")
        returnList(2).Add("True")

        returnList(3).Add("Category")
        returnList(3).Add("20")
        returnList(3).Add("system.string")
        returnList(3).Add("Category")
        returnList(3).Add("True")

        Return returnList
    End Function

    ''' <summary>
    ''' Each read builds a new five-entry description through
    ''' vSystemSettingValue_WinGUIColumnArrayList.
    ''' </summary>
    ReadOnly Property vSystemSettingValue_WinGUIColumnList As List(Of List(Of String))
        Get
            Return vSystemSettingValue_WinGUIColumnArrayList()
        End Get
    End Property

    ''' <summary>
    ''' Five slots are created by the From initializer, matching indices 0..4 below. Every column
    ''' after ID is system.string with flag "True".
    ''' </summary>
    Private Function vSystemSettingValue_WinGUIColumnArrayList() As List(Of List(Of String))
        Dim returnList As New List(Of List(Of String)) From {New List(Of String), New List(Of String), New List(Of String), New List(Of String), New List(Of String)}

        returnList(0).Add("ID")
        returnList(0).Add("1")
        returnList(0).Add("system.int32")
        returnList(0).Add("ID")
        returnList(0).Add("False")

        returnList(1).Add("SystemSettingName")
        returnList(1).Add("20")
        returnList(1).Add("system.string")
        returnList(1).Add("System Setting Name")
        returnList(1).Add("True")

        returnList(2).Add("SystemSettingDescription")
        returnList(2).Add("30")
        returnList(2).Add("system.string")
        returnList(2).Add("System Setting Description")
        returnList(2).Add("True")

        ' DefaultValue and SystemSettingValue are both described as system.string. Code that goes
        ' by this type will therefore treat either value as text, whatever the setting holds.
        returnList(3).Add("DefaultValue")
        returnList(3).Add("20")
        returnList(3).Add("system.string")
        returnList(3).Add("Default Value")
        returnList(3).Add("True")

        returnList(4).Add("SystemSettingValue")
        returnList(4).Add("30")
        returnList(4).Add("system.string")
        returnList(4).Add("System Setting Value")
        returnList(4).Add("True")

        Return returnList
    End Function

    ''' <summary>
    ''' Returns the six-entry description from vSystemLicenceKeyColumnArrayList. As with the other
    ''' properties, a new list is produced on every read.
    ''' </summary>
    ReadOnly Property vSystemLicenceKeyColumnList As List(Of List(Of String))
        Get
            Dim returnList As New List(Of List(Of String))
            returnList = vSystemLicenceKeyColumnArrayList()
            Return returnList
        End Get
    End Property

    ''' <summary>
    ''' Six entries. Indices 2 through 5 all carry "50", the largest number used in this builder.
    ''' </summary>
    Private Function vSystemLicenceKeyColumnArrayList() As List(Of List(Of String))
        Dim returnList As New List(Of List(Of String)) From {New List(Of String), New List(Of String), New List(Of String), New List(Of String), New List(Of String), New List(Of String)}

        returnList(0).Add("ID")
        returnList(0).Add("1")
        returnList(0).Add("system.int32")
        returnList(0).Add("ID")
        returnList(0).Add("False")

        ' ProductCode is the first string-typed entry in this file with flag "False". That shows
        ' the flag is chosen per column and is not tied to ID rows or to int32.
        returnList(1).Add("ProductCode")
        returnList(1).Add("20")
        returnList(1).Add("system.string")
        returnList(1).Add("Product Code")
        returnList(1).Add("False")

        returnList(2).Add("ProductName")
        returnList(2).Add("50")
        returnList(2).Add("system.string")
        returnList(2).Add("Product Name")
        returnList(2).Add("True")

        returnList(3).Add("OrganisationDescription")
        returnList(3).Add("50")
        returnList(3).Add("system.string")
        returnList(3).Add("Organisation Description")
        returnList(3).Add("True")

        returnList(4).Add("OrganisationCode")
        returnList(4).Add("50")
        returnList(4).Add("system.string")
        returnList(4).Add("Organisation Code")
        returnList(4).Add("True")

        returnList(5).Add("LicenceKey")
        returnList(5).Add("50")
        returnList(5).Add("system.string")
        returnList(5).Add("LicenceKey")
        returnList(5).Add("True")

        Return returnList
    End Function

    ''' <summary>
    ''' Each read returns a new description from AcademicYearColumnArrayList.
    ''' </summary>
    ReadOnly Property AcademicYearColumnList As List(Of List(Of String))
        Get
            Return AcademicYearColumnArrayList()
        End Get
    End Property

    ''' <summary>
    ''' Five entries. Every entry after ID carries "50" as its number, while the types vary (string,
    ''' int32, int32, boolean). Here too the number does not track the type.
    ''' </summary>
    Private Function AcademicYearColumnArrayList() As List(Of List(Of String))
        Dim returnList As New List(Of List(Of String)) From {New List(Of String), New List(Of String), New List(Of String), New List(Of String), New List(Of String)}

        returnList(0).Add("ID")
        returnList(0).Add("1")
        returnList(0).Add("system.int32")
        returnList(0).Add("ID")
        returnList(0).Add("False")

        returnList(1).Add("AcademicYearID")
        returnList(1).Add("50")
        returnList(1).Add("system.string")
        returnList(1).Add("Academic Year ID")
        returnList(1).Add("True")

        ' The name keeps square brackets, unlike every other entry, because ORDER is a reserved
        ' word in SQL. Code that compares this name with a plain column name sees "[Order]", not
        ' "Order". The caption is the unbracketed form.
        returnList(2).Add("[Order]")
        returnList(2).Add("50")
        returnList(2).Add("system.int32")
        returnList(2).Add("Order")
        returnList(2).Add("False")

        ' Being int32 does not imply "False". AcademicYearNo is int32 with "True", while [Order],
        ' also int32, is "False".
        returnList(3).Add("AcademicYearNo")
        returnList(3).Add("50")
        returnList(3).Add("system.int32")
        returnList(3).Add("Academic Year Number")
        returnList(3).Add("True")

        ' Visible is typed system.boolean. Its flag "True" is a separate item from whatever value
        ' the column holds.
        returnList(4).Add("Visible")
        returnList(4).Add("50")
        returnList(4).Add("system.boolean")
        returnList(4).Add("Visible")
        returnList(4).Add("True")

        Return returnList
    End Function

    ''' <summary>
    ''' Each read builds a new ten-entry description via vStudentQOE_ByQualDetailsColumnArrayList.
    ''' </summary>
    ReadOnly Property vStudentQOE_ByQualDetailsColumnList As List(Of List(Of String))
        Get
            Return vStudentQOE_ByQualDetailsColumnArrayList()
        End Get
    End Property

    ''' <summary>
    ''' The loop creates the slots for this builder. Ten entries are written, at indices 0..9.
    ''' </summary>
    Private Function vStudentQOE_ByQualDetailsColumnArrayList() As List(Of List(Of String))
        Dim returnList As New List(Of List(Of String))
        Dim i As Integer = 0
        ' With the bound at 9 and <=, the loop makes ten slots. A column added at index 10 needs
        ' the bound raised to 10.
        Do While i <= 9
            returnList.Add(New List(Of String))
            i += 1
        Loop

        returnList(0).Add("ID")
        returnList(0).Add("1")
        returnList(0).Add("system.int32")
        returnList(0).Add("ID")
        returnList(0).Add("False")

        ' The same column name can carry a different flag in a different source. AcademicYearID is
        ' "False" here but "True" in vL3VAStudent_Mapping_InformationColumnArrayList and
        ' AcademicYearColumnArrayList. The flag belongs to each description, not to the name.
        returnList(1).Add("AcademicYearID")
        returnList(1).Add("25")
        returnList(1).Add("system.string")
        returnList(1).Add("Academic Year ID")
        returnList(1).Add("False")

        returnList(2).Add("StudentRef")
        returnList(2).Add("25")
        returnList(2).Add("system.string")
        returnList(2).Add("Student Ref")
        returnList(2).Add("True")

        returnList(3).Add("Surname")
        returnList(3).Add("30")
        returnList(3).Add("system.string")
        returnList(3).Add("Surname")
        returnList(3).Add("True")

        returnList(4).Add("Forenames")
        returnList(4).Add("30")
        returnList(4).Add("system.string")
        returnList(4).Add("Forenames")
        returnList(4).Add("True")

        ' The name EntryLearningAimRef is shown under the caption "Learning Aim Ref", which other
        ' builders use for a column named LearningAimRef. Captions are therefore not unique keys
        ' across sources.
        returnList(5).Add("EntryLearningAimRef")
        returnList(5).Add("25")
        returnList(5).Add("system.string")
        returnList(5).Add("Learning Aim Ref")
        returnList(5).Add("True")

        returnList(6).Add("Title")
        returnList(6).Add("40")
        returnList(6).Add("system.string")
        returnList(6).Add("Title")
        returnList(6).Add("True")

        returnList(7).Add("OriginalGrade")
        returnList(7).Add("20")
        returnList(7).Add("system.string")
        returnList(7).Add("Original Grade")
        returnList(7).Add("True")

        returnList(8).Add("Grade")
        returnList(8).Add("20")
        returnList(8).Add("system.string")
        returnList(8).Add("Grade")
        returnList(8).Add("True")

        ' IsGradeMapped is described as system.string, not system.boolean. Its values are to be
        ' read as text under this description.
        returnList(9).Add("IsGradeMapped")
        returnList(9).Add("20")
        returnList(9).Add("system.string")
        returnList(9).Add("Is Grade Mapped")
        returnList(9).Add("True")

        Return returnList
    End Function

    ''' <summary>
    ''' Returns a new twelve-entry description on every read.
    ''' </summary>
    ReadOnly Property AuditTrailColumnList As List(Of List(Of String))
        Get
            Return AuditTrailColumnArrayList()
        End Get
    End Property

    ''' <summary>
    ''' Twelve slots (i = 0..11) are created first and then filled by index, so the bound and the
    ''' last index written must change together.
    ''' </summary>
    Private Function AuditTrailColumnArrayList() As List(Of List(Of String))
        Dim returnList As New List(Of List(Of String))

        Dim i As Integer = 0
        Do While i <= 11
            returnList.Add(New List(Of String))
            i += 1
        Loop


        returnList(0).Add("ID")
        returnList(0).Add("1")
        returnList(0).Add("system.int32")
        returnList(0).Add("ID")
        returnList(0).Add("False")

        ' AuditDate is the first system.datetime entry in this file. Code that builds typed
        ' columns from these descriptions must handle this type name alongside int32, string,
        ' boolean and decimal.
        returnList(1).Add("AuditDate")
        returnList(1).Add("30")
        returnList(1).Add("system.datetime")
        returnList(1).Add("Audit Date")
        returnList(1).Add("True")

        returnList(2).Add("AuditBy")
        returnList(2).Add("40")
        returnList(2).Add("system.string")
        returnList(2).Add("Audit By")
        returnList(2).Add("True")

        returnList(3).Add("AuditChange")
        returnList(3).Add("25")
        returnList(3).Add("system.string")
        returnList(3).Add("Audit Change")
        returnList(3).Add("True")

        returnList(4).Add("TableName")
        returnList(4).Add("40")
        returnList(4).Add("system.string")
        returnList(4).Add("Table Name")
        returnList(4).Add("True")

        returnList(5).Add("RowID")
        returnList(5).Add("20")
        returnList(5).Add("system.string")
        returnList(5).Add("Row ID")
        returnList(5).Add("True")

        ' RowDescription carries "70", the largest number in this builder. Numbers vary per column
        ' even among string entries.
        returnList(6).Add("RowDescription")
        returnList(6).Add("70")
        returnList(6).Add("system.string")
        returnList(6).Add("Row Description")
        returnList(6).Add("True")

        returnList(7).Add("FieldName")
        returnList(7).Add("40")
        returnList(7).Add("system.string")
        returnList(7).Add("Field Name")
        returnList(7).Add("True")

        ' OldValue/NewValue and OldValueDescription/NewValueDescription sit as adjacent pairs at
        ' indices 8–9 and 10–11. Inserting a column between them shifts every later index by one.
        returnList(8).Add("OldValue")
        returnList(8).Add("30")
        returnList(8).Add("system.string")
        returnList(8).Add("Old Value")
        returnList(8).Add("True")

        returnList(9).Add("NewValue")
        returnList(9).Add("30")
        returnList(9).Add("system.string")
        returnList(9).Add("NewValue")
        returnList(9).Add("True")

        returnList(10).Add("OldValueDescription")
        returnList(10).Add("50")
        returnList(10).Add("system.string")
        returnList(10).Add("Old Value Description")
        returnList(10).Add("True")

        returnList(11).Add("NewValueDescription")
        returnList(11).Add("50")
        returnList(11).Add("system.string")
        returnList(11).Add("New Value Description")
        returnList(11).Add("True")

        Return returnList
    End Function

    ''' <summary>
    ''' Each read returns a new three-entry description from vQualificationGradeColumnArrayList.
    ''' </summary>
    ReadOnly Property vQualificationGradeColumnList As List(Of List(Of String))
        Get
            Return vQualificationGradeColumnArrayList()
        End Get
    End Property

    ''' <summary>
    ''' Three slots: ID, Grade, and GradeNo. GradeNo is int32 with "False", like ID.
    ''' </summary>
    Private Function vQualificationGradeColumnArrayList() As List(Of List(Of String))
        Dim returnList As New List(Of List(Of String)) From {New List(Of String), New List(Of String), New List(Of String)}

        returnList(0).Add("ID")
        returnList(0).Add("1")
        returnList(0).Add("system.int32")
        returnList(0).Add("ID")
        returnList(0).Add("False")

        returnList(1).Add("Grade")
        returnList(1).Add("10")
        returnList(1).Add("system.string")
        returnList(1).Add("Grade")
        returnList(1).Add("True")

        returnList(2).Add("GradeNo")
        returnList(2).Add("10")
        returnList(2).Add("system.int32")
        returnList(2).Add("GradeNo")
        returnList(2).Add("False")

        Return returnList
    End Function

    ''' <summary>
    ''' Returns a new four-entry description on each read.
    ''' </summary>
    ReadOnly Property vQualificationGradePointsColumnList As List(Of List(Of String))
        Get
            Return vQualificationGradePointsColumnArrayList()
        End Get
    End Property

    ''' <summary>
    ''' Same layout as vQualificationGradeColumnArrayList, except Points is inserted at index 2.
    ''' That pushes GradeNo from index 2 to index 3, so index positions cannot be shared between the
    ''' two descriptions.
    ''' </summary>
    Private Function vQualificationGradePointsColumnArrayList() As List(Of List(Of String))
        Dim returnList As New List(Of List(Of String)) From {New List(Of String), New List(Of String), New List(Of String), New List(Of String)}

        returnList(0).Add("ID")
        returnList(0).Add("1")
        returnList(0).Add("system.int32")
        returnList(0).Add("ID")
        returnList(0).Add("False")

        returnList(1).Add("Grade")
        returnList(1).Add("10")
        returnList(1).Add("system.string")
        returnList(1).Add("Grade")
        returnList(1).Add("True")

        ' Points is system.decimal. It is the only decimal entry among the grade descriptions.
        returnList(2).Add("Points")
        returnList(2).Add("10")
        returnList(2).Add("system.decimal")
        returnList(2).Add("Points")
        returnList(2).Add("True")

        returnList(3).Add("GradeNo")
        returnList(3).Add("10")
        returnList(3).Add("system.int32")
        returnList(3).Add("GradeNo")
        returnList(3).Add("False")

        Return returnList
    End Function

    ''' <summary>
    ''' Each read builds a new fifteen-entry description through
    ''' vQualificationLearningAimMappingColumnArrayList.
    ''' </summary>
    ReadOnly Property vQualificationLearningAimMappingColumnList As List(Of List(Of String))
        Get
            Return vQualificationLearningAimMappingColumnArrayList()
        End Get
    End Property

    ''' <summary>
    ''' The From initializer lists fifteen empty inner lists, one for each index 0..14 used below.
    ''' Adding or removing an entry means changing that count by hand.
    ''' </summary>
    Private Function vQualificationLearningAimMappingColumnArrayList() As List(Of List(Of String))
        Dim returnList As New List(Of List(Of String)) From {New List(Of String), New List(Of String), New List(Of String), New List(Of String), New List(Of String), New List(Of String), New List(Of String), New List(Of String), New List(Of String), New List(Of String), New List(Of String), New List(Of String), New List(Of String), New List(Of String), New List(Of String)}

        returnList(0).Add("ID")
        returnList(0).Add("1")
        returnList(0).Add("system.int32")
        returnList(0).Add("ID")
        returnList(0).Add("False")

        returnList(1).Add("WholeQualID")
        returnList(1).Add("20")
        returnList(1).Add("system.string")
        returnList(1).Add("WholeQualID")
        returnList(1).Add("True")

        returnList(2).Add("QualificationDescription")
        returnList(2).Add("50")
        returnList(2).Add("system.string")
        returnList(2).Add("Qualification Description")
        returnList(2).Add("True")

        returnList(3).Add("LearningAimRef")
        returnList(3).Add("20")
        returnList(3).Add("system.string")
        returnList(3).Add("Learning Aim Ref")
        returnList(3).Add("True")

        returnList(4).Add("LearningAimRefTitle")
        returnList(4).Add("50")
        returnList(4).Add("system.string")
        returnList(4).Add("Learning Aim Ref Title")
        returnList(4).Add("True")

        returnList(5).Add("NotionalNVQLevel")
        returnList(5).Add("20")
        returnList(5).Add("system.string")
        returnList(5).Add("Notional NVQ Level")
        returnList(5).Add("True")

        returnList(6).Add("AwardBodyCode")
        returnList(6).Add("20")
        returnList(6).Add("system.string")
        returnList(6).Add("Award Body Code")
        returnList(6).Add("True")

        returnList(7).Add("CourseCode")
        returnList(7).Add("30")
        returnList(7).Add("system.string")
        returnList(7).Add("Course Code")
        returnList(7).Add("True")

        returnList(8).Add("CourseTitle")
        returnList(8).Add("50")
        returnList(8).Add("system.string")
        returnList(8).Add("Course Title")
        returnList(8).Add("True")

        returnList(9).Add("CourseAcYr")
        returnList(9).Add("30")
        returnList(9).Add("system.string")
        returnList(9).Add("Course Academic Year")
        returnList(9).Add("True")

        returnList(10).Add("MappingType")
        returnList(10).Add("30")
        returnList(10).Add("system.string")
        returnList(10).Add("Mapping Type")
        returnList(10).Add("True")

        ' TableName is "False" here while it is "True" in UserDefinedFieldsColumnArrayList and
        ' AuditTrailColumnArrayList. The flag again depends on the description, not the name.
        returnList(11).Add("TableName")
        returnList(11).Add("30")
        returnList(11).Add("system.string")
        returnList(11).Add("Table Name")
        returnList(11).Add("False")

        ' TableID repeats ID's pattern exactly: "1", system.int32 and "False".
        returnList(12).Add("TableID")
        returnList(12).Add("1")
        returnList(12).Add("system.int32")
        returnList(12).Add("TableID")
        returnList(12).Add("False")

        returnList(13).Add("CreatedBy")
        returnList(13).Add("20")
        returnList(13).Add("system.string")
        returnList(13).Add("Created By")
        returnList(13).Add("True")

        ' CreatedDate is the last entry and is system.datetime. The trailing block MappingType,
        ' TableName, TableID, CreatedBy, CreatedDate sits at indices 10–14 here but at 7–11 in the
        ' CA mapping description.
        returnList(14).Add("CreatedDate")
        returnList(14).Add("20")
        returnList(14).Add("system.datetime")
        returnList(14).Add("Created Date")
        returnList(14).Add("True")

        Return returnList
    End Function


    ''' <summary>
    ''' The getter calls vCA_LearningAimMappingMappingColumnArrayList, whose name repeats "Mapping".
    ''' Searching for the builder by this property's name alone will not find it.
    ''' </summary>
    ReadOnly Property vCA_LearningAimMappingColumnList As List(Of List(Of String))
        Get
            Return vCA_LearningAimMappingMappingColumnArrayList()
        End Get
    End Property

    ''' <summary>
    ''' Twelve entries, with slots created by a twelve-item From initializer for indices 0..11. From
    ''' index 5 onward the columns match the second half of
    ''' vQualificationLearningAimMappingColumnArrayList, but three places earlier.
    ''' </summary>
    Private Function vCA_LearningAimMappingMappingColumnArrayList() As List(Of List(Of String))
        Dim returnList As New List(Of List(Of String)) From {New List(Of String), New List(Of String), New List(Of String), New List(Of String), New List(Of String), New List(Of String), New List(Of String), New List(Of String), New List(Of String), New List(Of String), New List(Of String), New List(Of String)}

        returnList(0).Add("ID")
        returnList(0).Add("1")
        returnList(0).Add("system.int32")
        returnList(0).Add("ID")
        returnList(0).Add("False")

        ' The name and caption are both "CA_LearningAimRef", with no space added. Captions are
        ' copied exactly as written.
        returnList(1).Add("CA_LearningAimRef")
        returnList(1).Add("20")
        returnList(1).Add("system.string")
        returnList(1).Add("CA_LearningAimRef")
        returnList(1).Add("True")

        returnList(2).Add("LearningAimRefTitle")
        returnList(2).Add("50")
        returnList(2).Add("system.string")
        returnList(2).Add("LearningAim Description")
        returnList(2).Add("True")

        returnList(3).Add("EnrolLearningAimRef")
        returnList(3).Add("20")
        returnList(3).Add("system.string")
        returnList(3).Add("Enrol Learning Aim Ref")
        returnList(3).Add("True")

        returnList(4).Add("EnrolLearningAimRefTitle")
        returnList(4).Add("50")
        returnList(4).Add("system.string")
        returnList(4).Add("Enrol Learning Aim Title")
        returnList(4).Add("True")

        returnList(5).Add("NotionalNVQLevel")
        returnList(5).Add("20")
        returnList(5).Add("system.string")
        returnList(5).Add("Notional NVQ Level")
        returnList(5).Add("True")

        returnList(6).Add("AwardBodyCode")
        returnList(6).Add("20")
        returnList(6).Add("system.string")
        returnList(6).Add("Award Body Code")
        returnList(6).Add("True")

        returnList(7).Add("MappingType")
        returnList(7).Add("30")
        returnList(7).Add("system.string")
        returnList(7).Add("Mapping Type")
        returnList(7).Add("True")

        returnList(8).Add("TableName")
        returnList(8).Add("30")
        returnList(8).Add("system.string")
        returnList(8).Add("Table Name")
        returnList(8).Add("False")

        ' TableID keeps ID's "1", int32, "False" pattern, matching the same entry in the
        ' qualification mapping description.
        returnList(9).Add("TableID")
        returnList(9).Add("1")
        returnList(9).Add("system.int32")
        returnList(9).Add("TableID")
        returnList(9).Add("False")

        returnList(10).Add("CreatedBy")
        returnList(10).Add("20")
        returnList(10).Add("system.string")
        returnList(10).Add("Created By")
        returnList(10).Add("True")

        returnList(11).Add("CreatedDate")
        returnList(11).Add("20")
        returnList(11).Add("system.datetime")
        returnList(11).Add("Created Date")
        returnList(11).Add("True")

        Return returnList
    End Function

    ''' <summary>
    ''' Each read returns a new five-entry description.
    ''' </summary>
    ReadOnly Property vQualificationEnrolmentGradeMappingColumnList As List(Of List(Of String))
        Get
            Return vQualificationEnrolmentGradeMappingColumnArrayList()
        End Get
    End Property

    ''' <summary>
    ''' Five entries. Index 1 is the source's identifier column, and indices 3 and 4 hold
    ''' OriginalGrade and NewGrade.
    ''' </summary>
    Private Function vQualificationEnrolmentGradeMappingColumnArrayList() As List(Of List(Of String))
        Dim returnList As New List(Of List(Of String)) From {New List(Of String), New List(Of String), New List(Of String), New List(Of String), New List(Of String)}

        returnList(0).Add("ID")
        returnList(0).Add("1")
        returnList(0).Add("system.int32")
        returnList(0).Add("ID")
        returnList(0).Add("False")

        returnList(1).Add("WholeQualID")
        returnList(1).Add("40")
        returnList(1).Add("system.string")
        returnList(1).Add("WholeQualID")
        returnList(1).Add("True")

        returnList(2).Add("QualificationDescription")
        ' "200" is the largest number in this file and is set only on the description columns of
        ' the two enrolment grade mapping builders.
        returnList(2).Add("200")
        returnList(2).Add("system.string")
        returnList(2).Add("Qualification Description")
        returnList(2).Add("True")

        returnList(3).Add("OriginalGrade")
        returnList(3).Add("40")
        returnList(3).Add("system.string")
        returnList(3).Add("Original Grade")
        returnList(3).Add("True")

        returnList(4).Add("NewGrade")
        returnList(4).Add("40")
        returnList(4).Add("system.string")
        returnList(4).Add("New Grade")
        returnList(4).Add("True")

        Return returnList
    End Function

    ''' <summary>
    ''' Returns a new five-entry description from
    ''' vCA_LearningAimEnrolmentGradeMappingColumnArrayList.
    ''' </summary>
    ReadOnly Property vCA_LearningAimEnrolmentGradeMappingColumnList As List(Of List(Of String))
        Get
            Return vCA_LearningAimEnrolmentGradeMappingColumnArrayList()
        End Get
    End Property

    ''' <summary>
    ''' Same positions as vQualificationEnrolmentGradeMappingColumnArrayList: ID, key, description
    ''' ("200"), OriginalGrade, NewGrade. Only the names and captions at indices 1 and 2 differ, so
    ''' index-based code can serve both.
    ''' </summary>
    Private Function vCA_LearningAimEnrolmentGradeMappingColumnArrayList() As List(Of List(Of String))
        Dim returnList As New List(Of List(Of String)) From {New List(Of String), New List(Of String), New List(Of String), New List(Of String), New List(Of String)}

        returnList(0).Add("ID")
        returnList(0).Add("1")
        returnList(0).Add("system.int32")
        returnList(0).Add("ID")
        returnList(0).Add("False")

        ' Here the name CA_LearningAimRef is captioned "LearningAimRef". The mapping description
        ' above shows the same name under the caption "CA_LearningAimRef".
        returnList(1).Add("CA_LearningAimRef")
        returnList(1).Add("40")
        returnList(1).Add("system.string")
        returnList(1).Add("LearningAimRef")
        returnList(1).Add("True")

        returnList(2).Add("LearningAimRefTitle")
        returnList(2).Add("200")
        returnList(2).Add("system.string")
        returnList(2).Add("LearningAimRef Title")
        returnList(2).Add("True")

        returnList(3).Add("OriginalGrade")
        returnList(3).Add("40")
        returnList(3).Add("system.string")
        returnList(3).Add("Original Grade")
        returnList(3).Add("True")

        returnList(4).Add("NewGrade")
        returnList(4).Add("40")
        returnList(4).Add("system.string")
        returnList(4).Add("New Grade")
        returnList(4).Add("True")

        Return returnList
    End Function

    ''' <summary>
    ''' Each read builds a new sixteen-entry description.
    ''' </summary>
    ReadOnly Property vLearningAim_CA_NationalColumnList As List(Of List(Of String))
        Get
            Return vLearningAim_CA_NationalColumnArrayList()
        End Get
    End Property

    ''' <summary>
    ''' Sixteen slots are created by the loop below and filled at indices 0..15.
    ''' </summary>
    Private Function vLearningAim_CA_NationalColumnArrayList() As List(Of List(Of String))
        Dim returnList As New List(Of List(Of String))

        Dim i As Integer = 0
        ' The bound 15 with <= gives sixteen passes, i = 0..15. This is the largest slot count in
        ' this file.
        Do While i <= 15
            returnList.Add(New List(Of String))
            i += 1
        Loop


        returnList(0).Add("ID")
        returnList(0).Add("1")
        returnList(0).Add("system.int32")
        returnList(0).Add("ID")
        returnList(0).Add("False")

        returnList(1).Add("AcademicYearID")
        returnList(1).Add("8")
        returnList(1).Add("system.string")
        returnList(1).Add("Academic Year ID")
        returnList(1).Add("True")

        returnList(2).Add("LearningAimRef")
        returnList(2).Add("12")
        returnList(2).Add("system.string")
        returnList(2).Add("Learning Aim Ref")
        returnList(2).Add("True")

        returnList(3).Add("LearningAimRefTitle")
        returnList(3).Add("25")
        returnList(3).Add("system.string")
        returnList(3).Add("Learning Aim Ref Title")
        returnList(3).Add("True")

        returnList(4).Add("CA_QualificationCode")
        returnList(4).Add("12")
        returnList(4).Add("system.string")
        returnList(4).Add("CA Qualification Code")
        returnList(4).Add("True")

        returnList(5).Add("QualificationCodeName")
        returnList(5).Add("25")
        returnList(5).Add("system.string")
        returnList(5).Add("Qualification Code Name")
        returnList(5).Add("True")

        ' Size is system.decimal while SizeEquivalence next to it is string. The caption "Equiv"
        ' is shortened, so captions cannot be rebuilt from names.
        returnList(6).Add("Size")
        returnList(6).Add("8")
        returnList(6).Add("system.decimal")
        returnList(6).Add("Size")
        returnList(6).Add("True")

        returnList(7).Add("SizeEquivalence")
        returnList(7).Add("10")
        returnList(7).Add("system.string")
        returnList(7).Add("Equiv")
        returnList(7).Add("True")

        returnList(8).Add("AB")
        returnList(8).Add("8")
        returnList(8).Add("system.string")
        returnList(8).Add("AB")
        returnList(8).Add("True")

        returnList(9).Add("DC")
        returnList(9).Add("8")
        returnList(9).Add("system.string")
        returnList(9).Add("DC")
        returnList(9).Add("True")

        returnList(10).Add("GradeRange")
        returnList(10).Add("20")
        returnList(10).Add("system.string")
        returnList(10).Add("Grade Range")
        returnList(10).Add("True")

        returnList(11).Add("Type")
        returnList(11).Add("10")
        returnList(11).Add("system.string")
        returnList(11).Add("Type")
        returnList(11).Add("True")


        ' AverageAttainment is decimal, but AvgGrade at index 13 is string. A numeric average and
        ' its grade text are described as different types.
        returnList(12).Add("AverageAttainment")
        returnList(12).Add("10")
        returnList(12).Add("system.decimal")
        returnList(12).Add("Average Attainment")
        returnList(12).Add("True")

        returnList(13).Add("AvgGrade")
        returnList(13).Add("10")
        returnList(13).Add("system.string")
        returnList(13).Add("Average Grade")
        returnList(13).Add("True")

        returnList(14).Add("QualTypeCode")
        returnList(14).Add("10")
        returnList(14).Add("system.string")
        returnList(14).Add("Qual Type Code")
        returnList(14).Add("True")

        returnList(15).Add("Info")
        returnList(15).Add("20")
        returnList(15).Add("system.string")
        returnList(15).Add("Info")
        returnList(15).Add("True")

        Return returnList
    End Function

    ''' <summary>
    ''' Returns a new twelve-entry description on each read.
    ''' </summary>
    ReadOnly Property vLearningAim_CA_National_EnrolMappingColumnList As List(Of List(Of String))
        Get
            Return vLearningAim_CA_National_EnrolMappingColumnArrayList()
        End Get
    End Property

    ''' <summary>
    ''' Twelve entries taken from vLearningAim_CA_NationalColumnArrayList without
    ''' LearningAimRefTitle, AverageAttainment, QualTypeCode and Info. Positions therefore shift:
    ''' for example, CA_QualificationCode is index 4 there but 3 here. Index constants must not be
    ''' reused between the two.
    ''' </summary>
    Private Function vLearningAim_CA_National_EnrolMappingColumnArrayList() As List(Of List(Of String))
        Dim returnList As New List(Of List(Of String))

        Dim i As Integer = 0
        Do While i <= 11
            returnList.Add(New List(Of String))
            i += 1
        Loop


        returnList(0).Add("ID")
        returnList(0).Add("1")
        returnList(0).Add("system.int32")
        returnList(0).Add("ID")
        returnList(0).Add("False")

        returnList(1).Add("AcademicYearID")
        returnList(1).Add("8")
        returnList(1).Add("system.string")
        returnList(1).Add("Academic Year ID")
        returnList(1).Add("True")

        returnList(2).Add("LearningAimRef")
        returnList(2).Add("12")
        returnList(2).Add("system.string")
        returnList(2).Add("Learning Aim Ref")
        returnList(2).Add("True")

        returnList(3).Add("CA_QualificationCode")
        returnList(3).Add("12")
        returnList(3).Add("system.string")
        returnList(3).Add("CA Qualification Code")
        returnList(3).Add("True")

        returnList(4).Add("QualificationCodeName")
        returnList(4).Add("25")
        returnList(4).Add("system.string")
        returnList(4).Add("Qualification Code Name")
        returnList(4).Add("True")

        returnList(5).Add("Size")
        returnList(5).Add("8")
        returnList(5).Add("system.decimal")
        returnList(5).Add("Size")
        returnList(5).Add("True")

        returnList(6).Add("SizeEquivalence")
        returnList(6).Add("10")
        returnList(6).Add("system.string")
        returnList(6).Add("Equiv")
        returnList(6).Add("True")

        returnList(7).Add("AB")
        returnList(7).Add("8")
        returnList(7).Add("system.string")
        returnList(7).Add("AB")
        returnList(7).Add("True")

        returnList(8).Add("DC")
        returnList(8).Add("8")
        returnList(8).Add("system.string")
        returnList(8).Add("DC")
        returnList(8).Add("True")

        ' GradeRange carries "16" here but "20" in the national description. The same column can
        ' have different numbers in different sources.
        returnList(9).Add("GradeRange")
        returnList(9).Add("16")
        returnList(9).Add("system.string")
        returnList(9).Add("Grade Range")
        returnList(9).Add("True")

        returnList(10).Add("Type")
        returnList(10).Add("10")
        returnList(10).Add("system.string")
        returnList(10).Add("Type")
        returnList(10).Add("True")

        ' AvgGrade uses "8" and the caption "Avg Grade" here, versus "10" and "Average Grade" in
        ' the national description.
        returnList(11).Add("AvgGrade")
        returnList(11).Add("8")
        returnList(11).Add("system.string")
        returnList(11).Add("Avg Grade")
        returnList(11).Add("True")

        Return returnList
    End Function

    ''' <summary>
    ''' Each read returns whatever vLearningAim_CA_National_EstActColumnArrayList builds, with
    ''' nothing cached between calls.
    ''' </summary>
    ReadOnly Property vLearningAim_CA_National_EstActColumnList As List(Of List(Of String))
        Get
            Return vLearningAim_CA_National_EstActColumnArrayList()
        End Get
    End Property

End Class
