''' <summary>
''' This class holds the column specification for each import file. Every public property returns a
''' list with one row per column, in file order. Each row holds exactly four strings: the column
''' name, the namespace-qualified .NET type name, the maximum length as a whole number, and "True"
''' or "False" for whether the column is required. All four are text, so the length converts with
''' Integer.Parse and the flag with Boolean.Parse. The type names are core types, so Type.GetType
''' resolves them without an assembly name.
''' </summary>
Public Class ImportSpecification

    ''' <summary>
    ''' Each read runs the builder again, so callers get a new outer list and new inner lists every
    ''' time. Changes made to one result never show up in another. Caching the result avoids
    ''' rebuilding the rows when it is read inside a loop.
    ''' </summary>
    Public ReadOnly Property StudentImportColumnList As List(Of List(Of String))
        Get
            ' The getter keeps nothing between reads and the class has no fields, so two
            ' ImportSpecification instances return equal content. A caller that sorts, trims or
            ' edits the returned rows changes only its own copy. For example, element 2 of the
            ' result is the four-item list StudentRef, System.String, 20, True, and it comes back
            ' unchanged on the next read even if a caller cleared it.
            Return StudentImportColumnArrayList()
        End Get
    End Property

    ''' <summary>
    ''' This builds the student layout, 22 columns at indices 0 to 21. The first 22 rows of the
    ''' English and maths student layout and of the combined student layout match this list row for
    ''' row. A change to any shared column here needs the same change in both of those to keep the
    ''' positions aligned.
    ''' </summary>
    Private Function StudentImportColumnArrayList() As List(Of List(Of String))
        ' The outer list is pre-filled with exactly 22 empty rows, one for each arr(n) below.
        ' Adding a column means adding another New List(Of String) here too. An index past the
        ' last pre-filled row throws ArgumentOutOfRangeException, and a pre-filled row that is
        ' never filled stays empty instead of holding four items.
        Dim arr As New List(Of List(Of String))({New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String)
                                             })

        ' add fields
        arr(0).Add("ID")
        ' System.Int32 holds whole numbers from -2147483648 to 2147483647, so an ID of 2147483648
        ' or a value like 12.5 does not fit this type. The ID row is the same in every layout of
        ' the class: name ID, type System.Int32, length entry 0 and required True, always at index
        ' 0.
        arr(0).Add("System.Int32")
        arr(0).Add("0")
        ' Boolean.Parse accepts True and False in any letter case, so "True" here and "true" would
        ' give the same result. The parse throws FormatException on anything else, such as "Yes"
        ' or an empty string. That is why each row's fourth entry is written as exactly one of
        ' those two words.
        arr(0).Add("True")

        ' In every layout except the staff user layout, ID is the first row and AcademicYearID the
        ' second. ID is always a required Int32 and AcademicYearID a required string of up to 5
        ' characters.
        arr(1).Add("AcademicYearID")
        arr(1).Add("System.String")
        ' Integer.Parse("5") gives 5, so an AcademicYearID of six characters is over the limit.
        ' Every layout in the class that has AcademicYearID gives it length 5 and required True.
        ' One rule for this column therefore serves all of those layouts.
        arr(1).Add("5")
        arr(1).Add("True")

        ' StudentRef allows 20 characters here and in most layouts. The QOE points layout allows
        ' 24.
        arr(2).Add("StudentRef")
        arr(2).Add("System.String")
        arr(2).Add("20")
        ' StudentRef is required in every layout of the class that carries it. Together with ID
        ' and AcademicYearID, it makes up the three required leading columns that the
        ' student-keyed layouts share at indices 0, 1 and 2.
        arr(2).Add("True")

        ' Surname comes before Forenames only in this layout, the English and maths student layout
        ' and the combined student layout. The two L3VA layouts and both user layouts put
        ' Forenames first. A positional reader therefore cannot use one index for either name
        ' across those groups. For example, Surname is at 3 here but at 5 in the staff user layout
        ' and at 6 in the student user layout.
        arr(3).Add("Surname")
        arr(3).Add("System.String")
        arr(3).Add("100")
        arr(3).Add("False")

        arr(4).Add("Forenames")
        arr(4).Add("System.String")
        arr(4).Add("100")
        arr(4).Add("False")

        arr(5).Add("DOB")
        ' For DateTime rows the length entry here is "0", and Integer.Parse gives 0. A check that
        ' compares text length with this figure would have to look at the type entry first.
        ' Otherwise a date would be measured against a limit of zero characters.
        arr(5).Add("System.DateTime")
        arr(5).Add("0")
        arr(5).Add("False")

        arr(6).Add("Ethnicity")
        arr(6).Add("System.String")
        ' Ethnicity and LLDDandHealthProblemCode are both text capped at 2 characters. A
        ' three-character code such as 123 exceeds the limit. Because they are strings, not
        ' numbers, a value like 05 keeps its leading zero.
        arr(6).Add("2")
        arr(6).Add("False")

        arr(7).Add("LLDDandHealthProblemCode")
        arr(7).Add("System.String")
        arr(7).Add("2")
        arr(7).Add("False")

        arr(8).Add("Gender")
        arr(8).Add("System.String")
        ' Gender allows one character here and in both L3VA layouts, but 50 in the KS5 aim and
        ' pupil layouts. A value such as Male therefore fits only the KS5 layouts, while M fits
        ' all of them.
        arr(8).Add("1")
        arr(8).Add("False")

        ' FreeSchoolMeal is the only required column in this layout after StudentRef.
        arr(9).Add("FreeSchoolMeal")
        arr(9).Add("System.Boolean")
        ' The type is System.Boolean but the length entry is "5". The exemption Booleans in the
        ' English and maths student layout use "1". Any check that relies on the length figure for
        ' Boolean columns sees different numbers from layout to layout, so it should go by the
        ' type entry.
        arr(9).Add("5")
        arr(9).Add("True")

        arr(10).Add("TutorGroupCode")
        arr(10).Add("System.String")
        ' TutorGroupCode shares its 50-character limit with CourseCode and TeachingGroupCode
        ' throughout the class. It is optional here, so an empty tutor group still meets the
        ' layout.
        arr(10).Add("50")
        arr(10).Add("False")

        arr(11).Add("UserDefinedString1")
        ' UserDefinedString1 to 8 take up to 255 characters each and are optional in every layout
        ' that has them. The course layout carries only 1 to 4, at indices 4 to 7. The student,
        ' enrolment, English and maths and combined layouts carry all eight.
        arr(11).Add("System.String")
        arr(11).Add("255")
        arr(11).Add("False")

        arr(12).Add("UserDefinedString2")
        arr(12).Add("System.String")
        arr(12).Add("255")
        arr(12).Add("False")

        arr(13).Add("UserDefinedString3")
        arr(13).Add("System.String")
        arr(13).Add("255")
        arr(13).Add("False")

        arr(14).Add("UserDefinedString4")
        arr(14).Add("System.String")
        arr(14).Add("255")
        arr(14).Add("False")

        ' Numeric and date rows still carry a length entry, so every row keeps four items. For the
        ' same type the figure differs between layouts: Decimal rows use "1" here but "0" in the
        ' KS5 aim lists.
        arr(15).Add("UserDefinedNumber")
        arr(15).Add("System.Decimal")
        arr(15).Add("1")
        arr(15).Add("False")

        arr(16).Add("UserDefinedDate")
        arr(16).Add("System.DateTime")
        arr(16).Add("0")
        arr(16).Add("False")

        ' UserDefinedString5 comes after UserDefinedNumber and UserDefinedDate, not straight after
        ' UserDefinedString4. A reader that works by position must follow this order, not the
        ' numeric suffixes.
        arr(17).Add("UserDefinedString5")
        arr(17).Add("System.String")
        arr(17).Add("255")
        arr(17).Add("False")

        arr(18).Add("UserDefinedString6")
        arr(18).Add("System.String")
        arr(18).Add("255")
        arr(18).Add("False")

        arr(19).Add("UserDefinedString7")
        arr(19).Add("System.String")
        arr(19).Add("255")
        arr(19).Add("False")

        arr(20).Add("UserDefinedString8")
        arr(20).Add("System.String")
        arr(20).Add("255")
        arr(20).Add("False")

        arr(21).Add("UserDefinedNumber2")
        ' UserDefinedNumber2 closes the shared block at index 21. The English and maths student
        ' layout and the combined student layout go on from index 22 with their three exemption
        ' columns. A column added here at index 22 would therefore sit where those layouts hold
        ' Exempt_DiffDisab, unless both of them move in step.
        arr(21).Add("System.Decimal")
        arr(21).Add("1")
        arr(21).Add("False")

        ' The returned list is neither wrapped nor read-only, so a caller can add or remove rows.
        ' That affects only the list from this call, because the next read of the property builds
        ' a fresh set of 22 rows.
        Return arr

    End Function

    Public ReadOnly Property EnrolmentImportColumnList As List(Of List(Of String))
        Get
            ' Reading EnrolmentImportColumnList twice, say once for Count and once to index into
            ' it, builds all 24 rows twice. Assigning the result to a local variable first means
            ' one build per use.
            Return EnrolmentImportColumnArrayList()
        End Get
    End Property

    ''' <summary>
    ''' This builds the enrolment layout, 24 columns at indices 0 to 23. The combined enrolment
    ''' layout is identical, row for row. The English and maths enrolment layout has the same names
    ''' in a different order.
    ''' </summary>
    Private Function EnrolmentImportColumnArrayList() As List(Of List(Of String))
        ' There must be exactly 24 pre-filled rows, matching indices 0 to 23 below.
        Dim arr As New List(Of List(Of String))({New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String)
                                             })
        ' The enrolment layout starts with the same three required rows as the student layout, ID,
        ' AcademicYearID and StudentRef at 0 to 2. From index 3 it goes its own way with
        ' LearningAimRef.
        arr(0).Add("ID")
        arr(0).Add("System.Int32")
        arr(0).Add("0")
        arr(0).Add("True")

        arr(1).Add("AcademicYearID")
        arr(1).Add("System.String")
        arr(1).Add("5")
        arr(1).Add("True")

        arr(2).Add("StudentRef")
        arr(2).Add("System.String")
        arr(2).Add("20")
        arr(2).Add("True")

        ' LearningAimRef is required and limited to 8 characters in every layout that carries it.
        arr(3).Add("LearningAimRef")
        arr(3).Add("System.String")
        ' Integer.Parse("8") gives 8, so a nine-character value such as ABCDEFGHI exceeds this
        ' limit. The qualification unit and qualification expiry layouts at the end of the class
        ' use the same 8 and True for LearningAimRef.
        arr(3).Add("8")
        arr(3).Add("True")

        arr(4).Add("CourseCode")
        arr(4).Add("System.String")
        arr(4).Add("50")
        ' CourseCode is optional in the enrolment, combined enrolment, English and maths
        ' enrolment, delta enrolment information and delta intervention layouts. It is required in
        ' the course, in-year grade, both personal target grade and attendance-by-course layouts.
        ' A blank course code is therefore accepted only by the first group.
        arr(4).Add("False")

        arr(5).Add("CompletionID")
        arr(5).Add("System.Int32")
        ' CompletionID is an optional Int32. A value such as 2 fits the type, a value such as A
        ' does not, and an empty cell is allowed because the flag is False. Its length entry of 1
        ' matches OutcomeID, while ID and Age use 0, so the length figure does not separate one
        ' integer column from another.
        arr(5).Add("1")
        arr(5).Add("False")

        arr(6).Add("Grade")
        arr(6).Add("System.String")
        ' Grade here is an optional string of up to 20 characters, the same as in the QOE, English
        ' and maths QOE and in-year grade layouts. The combined QOE layout allows 50.
        arr(6).Add("20")
        arr(6).Add("False")

        ' StartDate is the only required date in this layout. PlannedEndDate and ActualEndDate may
        ' be empty.
        arr(7).Add("StartDate")
        arr(7).Add("System.DateTime")
        arr(7).Add("0")
        arr(7).Add("True")

        arr(8).Add("PlannedEndDate")
        arr(8).Add("System.DateTime")
        arr(8).Add("0")
        arr(8).Add("False")

        arr(9).Add("ActualEndDate")
        arr(9).Add("System.DateTime")
        arr(9).Add("0")
        arr(9).Add("False")

        ' UserDefinedString1 is at index 10 here, at 11 in the student and English and maths
        ' enrolment layouts, and at 4 in the course layout. The same name maps to a different
        ' position depending on which list is in use.
        arr(10).Add("UserDefinedString1")
        arr(10).Add("System.String")
        arr(10).Add("255")
        arr(10).Add("False")

        arr(11).Add("UserDefinedString2")
        arr(11).Add("System.String")
        arr(11).Add("255")
        arr(11).Add("False")

        arr(12).Add("UserDefinedString3")
        arr(12).Add("System.String")
        arr(12).Add("255")
        arr(12).Add("False")

        arr(13).Add("UserDefinedString4")
        arr(13).Add("System.String")
        arr(13).Add("255")
        arr(13).Add("False")

        ' The user-defined block in this layout keeps the same internal order as in the student
        ' layout: String1 to 4, Number, Date, String5 to 8, Number2. Only the starting index
        ' differs, 10 here against 11 there, so each position in the block is exactly one lower
        ' than in the student layout.
        arr(14).Add("UserDefinedNumber")
        arr(14).Add("System.Decimal")
        arr(14).Add("1")
        arr(14).Add("False")

        arr(15).Add("UserDefinedDate")
        arr(15).Add("System.DateTime")
        arr(15).Add("0")
        arr(15).Add("False")

        arr(16).Add("UserDefinedString5")
        arr(16).Add("System.String")
        arr(16).Add("255")
        arr(16).Add("False")

        arr(17).Add("UserDefinedString6")
        arr(17).Add("System.String")
        arr(17).Add("255")
        arr(17).Add("False")

        arr(18).Add("UserDefinedString7")
        arr(18).Add("System.String")
        arr(18).Add("255")
        arr(18).Add("False")

        arr(19).Add("UserDefinedString8")
        arr(19).Add("System.String")
        arr(19).Add("255")
        arr(19).Add("False")

        arr(20).Add("UserDefinedNumber2")
        arr(20).Add("System.Decimal")
        arr(20).Add("1")
        arr(20).Add("False")

        arr(21).Add("TeachingGroupCode")
        ' TeachingGroupCode is optional here and in both other enrolment layouts, but required in
        ' both staff teaching group layouts. An enrolment row with no teaching group still meets
        ' this layout, while a staff teaching group row without one does not.
        arr(21).Add("System.String")
        arr(21).Add("50")
        arr(21).Add("False")

        arr(22).Add("TeachingGroupTitle")
        arr(22).Add("System.String")
        arr(22).Add("255")
        arr(22).Add("False")

        ' OutcomeID is last here. The English and maths enrolment layout puts it at index 6,
        ' straight after CompletionID.
        arr(23).Add("OutcomeID")
        arr(23).Add("System.Int32")
        arr(23).Add("1")
        arr(23).Add("False")

        ' The result has 24 rows with indices 0 to 23, each holding four strings. The combined
        ' enrolment builder returns the same content, so comparing the two results element by
        ' element shows every row equal.
        Return arr

    End Function

    Public ReadOnly Property QOEImportColumnList As List(Of List(Of String))
        Get
            ' The QOE list is rebuilt on each read, like every property here. Holding the result
            ' in a variable keeps the seven rows stable across a loop.
            Return QOEImportColumnArrayList()
        End Get
    End Property

    ''' <summary>
    ''' This builds the QOE layout, 7 columns. The English and maths QOE layout and the combined QOE
    ''' layout use the same names in the same order. They differ only in that the English and maths
    ''' layout requires Grade and DateAwarded, and the combined layout allows Grade up to 50
    ''' characters rather than 20.
    ''' </summary>
    Private Function QOEImportColumnArrayList() As List(Of List(Of String))
        ' Seven empty lists go into the List constructor as an array, so Count is already 7 before
        ' any Add. The rows are then filled by index 0 to 6. The array length and the highest
        ' index used must agree, or an index throws ArgumentOutOfRangeException or a row stays
        ' empty.
        Dim arr As New List(Of List(Of String))({New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String)
                                             })
        arr(0).Add("ID")
        arr(0).Add("System.Int32")
        arr(0).Add("0")
        arr(0).Add("True")

        arr(1).Add("AcademicYearID")
        arr(1).Add("System.String")
        arr(1).Add("5")
        arr(1).Add("True")

        arr(2).Add("StudentRef")
        arr(2).Add("System.String")
        arr(2).Add("20")
        arr(2).Add("True")

        arr(3).Add("LearningAimRef")
        arr(3).Add("System.String")
        arr(3).Add("8")
        arr(3).Add("True")

        arr(4).Add("Description")
        arr(4).Add("System.String")
        ' Description allows 150 characters, the same limit as CourseTitle in the course layout
        ' and Title and PermissionGroupName in the user layouts. It is optional in all three QOE
        ' layouts.
        arr(4).Add("150")
        arr(4).Add("False")

        arr(5).Add("Grade")
        arr(5).Add("System.String")
        arr(5).Add("20")
        ' Grade is optional here. A grade of 21 characters exceeds this row's 20 but still fits
        ' the combined QOE layout's 50. The same text can therefore pass one QOE layout and fail
        ' another.
        arr(5).Add("False")

        arr(6).Add("DateAwarded")
        arr(6).Add("System.DateTime")
        arr(6).Add("0")
        ' DateAwarded is an optional DateTime here and in the combined QOE layout, so an empty
        ' date meets both. The English and maths QOE layout marks it True.
        arr(6).Add("False")

        Return arr

    End Function

    Public ReadOnly Property CourseImportColumnList As List(Of List(Of String))
        Get
            ' Each read of CourseImportColumnList returns a new list of eight rows. Editing one
            ' result leaves later reads untouched.
            Return CourseImportColumnArrayList()
        End Get
    End Property

    ''' <summary>
    ''' This builds the course layout, 8 columns. CourseCode is required here, while the enrolment
    ''' layouts leave it optional.
    ''' </summary>
    Private Function CourseImportColumnArrayList() As List(Of List(Of String))
        ' Eight empty rows are pre-built to match indices 0 to 7 below. Adding a column to the
        ' course layout means adding both another New List(Of String) here and another arr(n)
        ' block.
        Dim arr As New List(Of List(Of String))({New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String)
                                             })
        arr(0).Add("ID")
        arr(0).Add("System.Int32")
        arr(0).Add("0")
        arr(0).Add("True")

        arr(1).Add("AcademicYearID")
        arr(1).Add("System.String")
        arr(1).Add("5")
        arr(1).Add("True")

        arr(2).Add("CourseCode")
        arr(2).Add("System.String")
        arr(2).Add("50")
        ' CourseCode sits at index 2 in this layout, where the student-keyed layouts put
        ' StudentRef. A reader that takes index 2 as a student reference would get a course code
        ' here. The row is required, so every course row must supply it.
        arr(2).Add("True")

        arr(3).Add("CourseTitle")
        arr(3).Add("System.String")
        arr(3).Add("150")
        ' CourseTitle is the only named field in this layout besides CourseCode. It is optional,
        ' so a course row can carry just ID, AcademicYearID and CourseCode, with the title and
        ' user-defined strings left empty.
        arr(3).Add("False")

        arr(4).Add("UserDefinedString1")
        arr(4).Add("System.String")
        arr(4).Add("255")
        arr(4).Add("False")

        arr(5).Add("UserDefinedString2")
        arr(5).Add("System.String")
        arr(5).Add("255")
        arr(5).Add("False")

        arr(6).Add("UserDefinedString3")
        arr(6).Add("System.String")
        arr(6).Add("255")
        arr(6).Add("False")

        arr(7).Add("UserDefinedString4")
        arr(7).Add("System.String")
        arr(7).Add("255")
        arr(7).Add("False")

        Return arr

    End Function

    Public ReadOnly Property L3VAStudentColumnList As List(Of List(Of String))
        Get
            ' The getter calls L3VAStudentImportColumnArrayList, while the property name ends in
            ' ColumnList without Import. Both names have to be used as written when calling or
            ' changing them.
            Return L3VAStudentImportColumnArrayList()
        End Get
    End Property

    ''' <summary>
    ''' This builds the L3VA layout, 16 columns at indices 0 to 15. It has no StudentRef column, and
    ''' Forenames comes before Surname, the reverse of the student layout.
    ''' </summary>
    Private Function L3VAStudentImportColumnArrayList() As List(Of List(Of String))
        ' Sixteen empty rows are created up front for indices 0 to 15. The later layout from 1718
        ' builds its own 19 rows rather than extending this list, so edits to one builder do not
        ' carry over to the other.
        Dim arr As New List(Of List(Of String))({New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String)
                                             })

        arr(0).Add("ID")
        arr(0).Add("System.Int32")
        arr(0).Add("0")
        arr(0).Add("True")

        arr(1).Add("AcademicYearID")
        arr(1).Add("System.String")
        arr(1).Add("5")
        arr(1).Add("True")

        arr(2).Add("Forenames")
        arr(2).Add("System.String")
        arr(2).Add("100")
        ' Only ID and AcademicYearID are required in this layout. Every other column, including
        ' both names, may be empty, so a row with just those two values still meets the
        ' specification.
        arr(2).Add("False")

        arr(3).Add("Surname")
        arr(3).Add("System.String")
        arr(3).Add("100")
        arr(3).Add("False")

        arr(4).Add("Gender")
        arr(4).Add("System.String")
        ' Gender here allows one character, as in the student layout, so a value like F fits and
        ' Female does not.
        arr(4).Add("1")
        arr(4).Add("False")

        arr(5).Add("QualificationCode")
        arr(5).Add("System.String")
        ' QualificationCode allows 100 characters, while the separate Qualification column at
        ' index 15 allows only 20. The two are distinct columns with different limits, so a value
        ' that fits one may not fit the other.
        arr(5).Add("100")
        arr(5).Add("False")

        arr(6).Add("QualificationName")
        arr(6).Add("System.String")
        arr(6).Add("255")
        arr(6).Add("False")

        arr(7).Add("SubjectCode")
        arr(7).Add("System.String")
        arr(7).Add("100")
        arr(7).Add("False")

        arr(8).Add("SubjectName")
        arr(8).Add("System.String")
        arr(8).Add("255")
        arr(8).Add("False")

        ' Size, PriorAttainment and the points and score columns are Decimal. Values read into
        ' them go through a decimal conversion rather than being kept as text.
        arr(9).Add("Size")
        ' Size, PriorAttainment, EstimatedPoints, ActualPoints and ValueAddedScore are all
        ' System.Decimal with length entry 1. A value such as 1.5 or -0.25 fits the type, and a
        ' non-numeric value such as N/A does not.
        arr(9).Add("System.Decimal")
        arr(9).Add("1")
        arr(9).Add("False")

        arr(10).Add("Cohort")
        arr(10).Add("System.String")
        ' Cohort is text up to 100 characters, not a number. A cohort label like 2019 is therefore
        ' held as a string and keeps any leading zeros or letters.
        arr(10).Add("100")
        arr(10).Add("False")

        arr(11).Add("PriorAttainment")
        arr(11).Add("System.Decimal")
        arr(11).Add("1")
        arr(11).Add("False")

        arr(12).Add("EstimatedPoints")
        arr(12).Add("System.Decimal")
        arr(12).Add("1")
        arr(12).Add("False")

        arr(13).Add("ActualPoints")
        arr(13).Add("System.Decimal")
        arr(13).Add("1")
        arr(13).Add("False")

        arr(14).Add("ValueAddedScore")
        arr(14).Add("System.Decimal")
        arr(14).Add("1")
        arr(14).Add("False")

        arr(15).Add("Qualification")
        arr(15).Add("System.String")
        arr(15).Add("20")
        ' Qualification closes the shared block at index 15. In the layout from 1718 the extra
        ' columns begin straight after it, at index 16.
        arr(15).Add("False")

        ' The return value has 16 rows. Code that handles both L3VA layouts can iterate to Count -
        ' 1 and never reach the three later columns here.
        Return arr

    End Function

    Public ReadOnly Property L3VAStudentColumnListfrom1718 As List(Of List(Of String))
        Get
            ' The name ends in from1718, with a lower-case f, while the KS5 aim property ends in
            ' From1819 with a capital F. Calls have to match each spelling exactly.
            Return L3VAStudentImportColumnArrayListfrom1718()
        End Get
    End Property

    ''' <summary>
    ''' The L3VA layout from 1718 has 19 columns. Indices 0 to 15 are identical, row for row, to the
    ''' L3VA layout. DisadvantagedStatus, FORVUSID and Laestab are appended at 16–18, so a reader
    ''' that stops at index 15 still finds the same values in the same places.
    ''' </summary>
    Private Function L3VAStudentImportColumnArrayListfrom1718() As List(Of List(Of String))
        ' Nineteen empty rows are passed in for indices 0 to 18. That is three more than the
        ' earlier L3VA builder, one for each appended column.
        Dim arr As New List(Of List(Of String))({New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String)
                                             })

        arr(0).Add("ID")
        arr(0).Add("System.Int32")
        arr(0).Add("0")
        arr(0).Add("True")

        arr(1).Add("AcademicYearID")
        arr(1).Add("System.String")
        arr(1).Add("5")
        arr(1).Add("True")

        arr(2).Add("Forenames")
        arr(2).Add("System.String")
        arr(2).Add("100")
        arr(2).Add("False")

        arr(3).Add("Surname")
        arr(3).Add("System.String")
        arr(3).Add("100")
        arr(3).Add("False")

        arr(4).Add("Gender")
        arr(4).Add("System.String")
        arr(4).Add("1")
        arr(4).Add("False")

        arr(5).Add("QualificationCode")
        arr(5).Add("System.String")
        arr(5).Add("100")
        arr(5).Add("False")

        arr(6).Add("QualificationName")
        arr(6).Add("System.String")
        arr(6).Add("255")
        arr(6).Add("False")

        arr(7).Add("SubjectCode")
        arr(7).Add("System.String")
        arr(7).Add("100")
        arr(7).Add("False")

        arr(8).Add("SubjectName")
        arr(8).Add("System.String")
        arr(8).Add("255")
        arr(8).Add("False")

        arr(9).Add("Size")
        arr(9).Add("System.Decimal")
        arr(9).Add("1")
        arr(9).Add("False")

        arr(10).Add("Cohort")
        arr(10).Add("System.String")
        arr(10).Add("100")
        arr(10).Add("False")

        arr(11).Add("PriorAttainment")
        arr(11).Add("System.Decimal")
        arr(11).Add("1")
        arr(11).Add("False")

        arr(12).Add("EstimatedPoints")
        arr(12).Add("System.Decimal")
        arr(12).Add("1")
        arr(12).Add("False")

        arr(13).Add("ActualPoints")
        arr(13).Add("System.Decimal")
        arr(13).Add("1")
        arr(13).Add("False")

        arr(14).Add("ValueAddedScore")
        arr(14).Add("System.Decimal")
        arr(14).Add("1")
        arr(14).Add("False")

        arr(15).Add("Qualification")
        arr(15).Add("System.String")
        arr(15).Add("20")
        arr(15).Add("False")

        ' The three columns from here on exist only in the layout from 1718. They sit after every
        ' column shared with the earlier L3VA layout.
        arr(16).Add("DisadvantagedStatus")
        arr(16).Add("System.String")
        ' DisadvantagedStatus is a one-character string, not a Boolean. A value such as Y fits the
        ' type as plain text.
        arr(16).Add("1")
        arr(16).Add("False")

        arr(17).Add("FORVUSID")
        arr(17).Add("System.String")
        ' FORVUSID allows 20 characters here. The KS5 layouts carry a similar identifier under the
        ' names ForvusIndex and "Forvus index", each with a limit of 50. The names differ in
        ' spelling and case, so a lookup by name has to use the form for the layout at hand.
        arr(17).Add("20")
        arr(17).Add("False")

        arr(18).Add("Laestab")
        arr(18).Add("System.String")
        ' Laestab is an optional string of up to 20 characters. Held as text, a value with leading
        ' zeros stays as written.
        arr(18).Add("20")
        arr(18).Add("False")

        Return arr

    End Function

    Public ReadOnly Property InYearGradeImportColumnList As List(Of List(Of String))
        Get
            ' Each call builds a fresh five-row in-year grade list.
            Return InYearGradeImportColumnArrayList()
        End Get
    End Property

    ''' <summary>
    ''' This builds the in-year grade layout, 5 columns. Every column is required, so a row missing
    ''' CourseCode or Grade does not meet this specification.
    ''' </summary>
    Private Function InYearGradeImportColumnArrayList() As List(Of List(Of String))
        ' Five empty rows are pre-built for indices 0 to 4, all of which are filled below with a
        ' required flag of True.
        Dim arr As New List(Of List(Of String))({New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String)
                                             })
        arr(0).Add("ID")
        arr(0).Add("System.Int32")
        arr(0).Add("0")
        arr(0).Add("True")

        arr(1).Add("AcademicYearID")
        arr(1).Add("System.String")
        arr(1).Add("5")
        arr(1).Add("True")

        arr(2).Add("StudentRef")
        arr(2).Add("System.String")
        arr(2).Add("20")
        arr(2).Add("True")

        arr(3).Add("CourseCode")
        arr(3).Add("System.String")
        arr(3).Add("50")
        ' CourseCode is required here, unlike in the enrolment layouts. An in-year grade row must
        ' name its course, and it is the column at index 3 that ties the grade to that course.
        arr(3).Add("True")

        arr(4).Add("Grade")
        arr(4).Add("System.String")
        arr(4).Add("20")
        ' With this row also True, the in-year grade layout has five required columns out of five.
        ' An empty cell in any column leaves a row short of the specification.
        arr(4).Add("True")

        Return arr

    End Function

    Public ReadOnly Property KS5AimImportColumnList As List(Of List(Of String))
        Get
            ' Each call returns a new 37-row KS5 aim list. The layout from 1819 has its own
            ' property, so choosing the wrong one shifts every column from index 27 onward.
            Return KS5AimImportColumnArrayList()
        End Get
    End Property

    ''' <summary>
    ''' The KS5 aim layout has 37 columns, indices 0 to 36. Column names here are single words, with
    ''' no spaces, unlike the KS5 pupil layouts.
    ''' </summary>
    Private Function KS5AimImportColumnArrayList() As List(Of List(Of String))
        ' Unlike most builders in the class, this one starts with an empty list and fills it in a
        ' loop instead of passing an array of empty rows to the constructor. The result is the
        ' same: Count equals the number of pre-built rows before any field is added.
        Dim arr As New List(Of List(Of String))()
        ' The loop bounds are inclusive, so 0 To 36 adds 37 empty rows. If a column is added or
        ' removed, this bound must move with the highest arr index used below. A row that is
        ' created but never filled has a count of zero instead of four.
        For f = 0 To 36
            ' Each pass of the loop creates a separate inner list. Adding the same list object 37
            ' times would make every index point to one shared row, and all the Add calls below
            ' would pile into that single list.
            arr.Add(New List(Of String))
        Next

        arr(0).Add("ID")
        arr(0).Add("System.Int32")
        arr(0).Add("0")
        arr(0).Add("True")

        arr(1).Add("AcademicYearID")
        arr(1).Add("System.String")
        arr(1).Add("5")
        arr(1).Add("True")

        arr(2).Add("DfENumber")
        arr(2).Add("System.String")
        ' DfENumber, URN and UKPRN are optional strings of up to 50 characters. None of the
        ' identifier columns in this layout is required; only ID and AcademicYearID carry True.
        arr(2).Add("50")
        arr(2).Add("False")

        arr(3).Add("URN")
        arr(3).Add("System.String")
        arr(3).Add("50")
        arr(3).Add("False")

        arr(4).Add("UKPRN")
        arr(4).Add("System.String")
        arr(4).Add("50")
        arr(4).Add("False")

        ' The school, provider and learner identifiers are typed as strings of up to 50
        ' characters. Digits are therefore kept as written, and leading zeros are not lost to a
        ' number conversion.
        arr(5).Add("DfENumberWhereTheAimWasRecorded")
        arr(5).Add("System.String")
        arr(5).Add("50")
        arr(5).Add("False")

        arr(6).Add("ULN")
        arr(6).Add("System.String")
        arr(6).Add("50")
        arr(6).Add("False")

        arr(7).Add("CandidateNumber")
        arr(7).Add("System.String")
        arr(7).Add("50")
        arr(7).Add("False")

        arr(8).Add("ForvusIndex")
        arr(8).Add("System.String")
        arr(8).Add("50")
        arr(8).Add("False")

        arr(9).Add("Surname")
        arr(9).Add("System.String")
        arr(9).Add("100")
        arr(9).Add("False")

        arr(10).Add("Forename")
        arr(10).Add("System.String")
        arr(10).Add("100")
        arr(10).Add("False")

        arr(11).Add("Gender")
        arr(11).Add("System.String")
        arr(11).Add("50")
        ' Gender allows 50 characters in this layout, against one in the student layouts. A full
        ' word such as Female fits here.
        arr(11).Add("False")

        arr(12).Add("DateOfBirth")
        arr(12).Add("System.DateTime")
        ' DateOfBirth is a single word here. The KS5 pupil layouts use "Date of birth" with spaces
        ' and the student layouts use DOB, so three spellings cover the same kind of value.
        arr(12).Add("0")
        arr(12).Add("False")

        arr(13).Add("Age")
        arr(13).Add("System.Int32")
        ' Age is an Int32 with length entry 0. A value such as 17 fits, and a fractional value
        ' such as 17.5 does not fit the type.
        arr(13).Add("0")
        arr(13).Add("False")

        arr(14).Add("QualificationNumber")
        arr(14).Add("System.String")
        arr(14).Add("50")
        arr(14).Add("False")

        arr(15).Add("DescriptionOfSubject")
        arr(15).Add("System.String")
        arr(15).Add("255")
        arr(15).Add("False")

        arr(16).Add("Aim_Type")
        arr(16).Add("System.String")
        ' Aim_Type contains an underscore, which is unusual among the single-word names of this
        ' layout. A lookup by name must include it.
        arr(16).Add("50")
        arr(16).Add("False")

        arr(17).Add("AchievementStatusOfLearningAim")
        arr(17).Add("System.String")
        arr(17).Add("50")
        arr(17).Add("False")

        ' The "has a result" and "doesn't have a result" pairs are typed Int32, not Boolean. Any
        ' value read into them goes through an integer conversion.
        arr(18).Add("TechLevelLearningAimHasAresult")
        arr(18).Add("System.Int32")
        arr(18).Add("0")
        arr(18).Add("False")

        ' This row and the previous one are a pair of optional Int32 columns for the tech level
        ' aim. The previous name is spelled HasAresult with a lower-case r, while index 25 is
        ' spelled HasAResult. A case-sensitive match must use each spelling exactly as written.
        arr(19).Add("TechLevelLearningAimDoesntHaveAResult")
        arr(19).Add("System.Int32")
        arr(19).Add("0")
        arr(19).Add("False")

        arr(20).Add("SizeInALevelsOfATechLevelSubjectForCompletionAndAttainmentMeasure")
        arr(20).Add("System.Decimal")
        arr(20).Add("0")
        arr(20).Add("False")

        arr(21).Add("GradeStructureOfATechLlevelSubjectForCompletionAndAttainmentMeasure")
        ' The grade structure columns are strings of up to 255 characters, while the size, points,
        ' average and difference columns around them are Decimal. The type entry, not the position
        ' within a block, decides which conversion a value needs.
        arr(21).Add("System.String")
        arr(21).Add("255")
        arr(21).Add("False")

        ' TechLevelPointsAchieved, the national average and the difference follow in that order at
        ' indices 22, 23 and 24. Every tech level block in both KS5 aim layouts keeps the same
        ' order and the same indices.
        arr(22).Add("TechLevelPointsAchieved")
        arr(22).Add("System.Decimal")
        arr(22).Add("0")
        arr(22).Add("False")

        arr(23).Add("NationalAverageForThisTechLevelSubject")
        arr(23).Add("System.Decimal")
        arr(23).Add("0")
        arr(23).Add("False")

        arr(24).Add("DifferenceFromNationalAverageForThisTechLevelSubject")
        arr(24).Add("System.Decimal")
        arr(24).Add("0")
        arr(24).Add("False")

        ' The Level2VocationalOrTechCert has-a-result and no-result pair sits at 25 and 26 in both
        ' KS5 aim layouts. It is the last pair whose index is the same in both.
        arr(25).Add("Level2VocationalOrTechCertLearningAimHasAResult")
        arr(25).Add("System.Int32")
        arr(25).Add("0")
        arr(25).Add("False")

        arr(26).Add("Level2VocationalOrTechCertLearningAimDoesntHaveAResult")
        arr(26).Add("System.Int32")
        arr(26).Add("0")
        arr(26).Add("False")

        ' Indices 27 to 31 are the Level2VocationalOrTechCert detail block. The layout from 1819
        ' has no such block, and its TechCert block starts at this index instead.
        arr(27).Add("SizeInGCSEsOfALevel2VocationalOrTechCertForCompletionAndAttainmentMeasure")
        arr(27).Add("System.Decimal")
        arr(27).Add("0")
        arr(27).Add("False")

        ' In this layout every column name from index 27 to 31 contains
        ' Level2VocationalOrTechCert. The layout from 1819 has no column with that name past index
        ' 26.
        arr(28).Add("GradeStructureOfALevel2VocationalOrTechCertSubjectForCompletionAndAttainmentMeasure")
        arr(28).Add("System.String")
        arr(28).Add("255")
        arr(28).Add("False")

        arr(29).Add("Level2VocationalOrTechCertPointsAchieved")
        arr(29).Add("System.Decimal")
        arr(29).Add("0")
        arr(29).Add("False")

        arr(30).Add("NationalAverageForThisLevel2VocationalOrTechCertSubject")
        arr(30).Add("System.Decimal")
        arr(30).Add("0")
        arr(30).Add("False")

        arr(31).Add("DifferenceFromNationalAverageForThisLevel2VocationalOrTechCertSubjectSubject")
        arr(31).Add("System.Decimal")
        arr(31).Add("0")
        arr(31).Add("False")

        ' The TechCert block starts at index 32 here but at index 27 in the layout from 1819.
        arr(32).Add("SizeInGCSEsOfATechCertSubjectForCompletionAndAttainmentMeasure")
        arr(32).Add("System.Decimal")
        arr(32).Add("0")
        arr(32).Add("False")

        arr(33).Add("GradeStructureOfATechCertSubjectForCompletionAndAttainmentMeasure")
        arr(33).Add("System.String")
        arr(33).Add("255")
        arr(33).Add("False")

        arr(34).Add("TechCertPointsAchieved")
        arr(34).Add("System.Decimal")
        arr(34).Add("0")
        arr(34).Add("False")

        arr(35).Add("NationalAverageForThisTechCertSubject")
        arr(35).Add("System.Decimal")
        arr(35).Add("0")
        arr(35).Add("False")

        arr(36).Add("DifferenceFromNationalAverageForThisTechCertSubjectSubject")
        arr(36).Add("System.Decimal")
        arr(36).Add("0")
        arr(36).Add("False")

        ' The result has 37 rows, and its highest index, 36, equals the loop's upper bound.
        Return arr

    End Function

    Public ReadOnly Property KS5AimImportColumnListFrom1819 As List(Of List(Of String))
        Get
            Return KS5AimImportColumnArrayListFrom1819()
        End Get
    End Property

    Private Function KS5AimImportColumnArrayListFrom1819() As List(Of List(Of String))
        ' The layout from 1819 has 32 columns, indices 0 to 31. Indices 0 to 26 carry the same
        ' names, types and lengths as the earlier layout. The five Level2VocationalOrTechCert
        ' size, grade structure, points, national average and difference columns are absent. As a
        ' result the TechCert block moves from indices 32–36 to 27–31, so one fixed index cannot
        ' serve both layouts past index 26.
        Dim arr As New List(Of List(Of String))()
        ' The loop bounds are inclusive, so 0 To 31 adds 32 rows. This bound has to equal the
        ' highest arr index used below, or an index throws ArgumentOutOfRangeException or a row is
        ' left with no items.
        For f = 0 To 31
            ' As in the older builder, each pass adds a new list, so every index owns its own row
            ' of four strings.
            arr.Add(New List(Of String))
        Next

        arr(0).Add("ID")
        arr(0).Add("System.Int32")
        arr(0).Add("0")
        arr(0).Add("True")

        arr(1).Add("AcademicYearID")
        arr(1).Add("System.String")
        arr(1).Add("5")
        arr(1).Add("True")

        arr(2).Add("DfENumber")
        arr(2).Add("System.String")
        arr(2).Add("50")
        arr(2).Add("False")

        arr(3).Add("URN")
        arr(3).Add("System.String")
        arr(3).Add("50")
        arr(3).Add("False")

        arr(4).Add("UKPRN")
        arr(4).Add("System.String")
        arr(4).Add("50")
        arr(4).Add("False")

        arr(5).Add("DfENumberWhereTheAimWasRecorded")
        arr(5).Add("System.String")
        arr(5).Add("50")
        arr(5).Add("False")

        arr(6).Add("ULN")
        arr(6).Add("System.String")
        arr(6).Add("50")
        arr(6).Add("False")

        arr(7).Add("CandidateNumber")
        arr(7).Add("System.String")
        arr(7).Add("50")
        arr(7).Add("False")

        arr(8).Add("ForvusIndex")
        arr(8).Add("System.String")
        arr(8).Add("50")
        arr(8).Add("False")

        arr(9).Add("Surname")
        arr(9).Add("System.String")
        arr(9).Add("100")
        arr(9).Add("False")

        arr(10).Add("Forename")
        arr(10).Add("System.String")
        arr(10).Add("100")
        arr(10).Add("False")

        arr(11).Add("Gender")
        arr(11).Add("System.String")
        arr(11).Add("50")
        arr(11).Add("False")

        arr(12).Add("DateOfBirth")
        arr(12).Add("System.DateTime")
        arr(12).Add("0")
        arr(12).Add("False")

        arr(13).Add("Age")
        arr(13).Add("System.Int32")
        arr(13).Add("0")
        arr(13).Add("False")

        arr(14).Add("QualificationNumber")
        arr(14).Add("System.String")
        arr(14).Add("50")
        arr(14).Add("False")

        arr(15).Add("DescriptionOfSubject")
        arr(15).Add("System.String")
        arr(15).Add("255")
        arr(15).Add("False")

        arr(16).Add("Aim_Type")
        arr(16).Add("System.String")
        arr(16).Add("50")
        arr(16).Add("False")

        arr(17).Add("AchievementStatusOfLearningAim")
        arr(17).Add("System.String")
        arr(17).Add("50")
        arr(17).Add("False")

        arr(18).Add("TechLevelLearningAimHasAresult")
        arr(18).Add("System.Int32")
        arr(18).Add("0")
        arr(18).Add("False")

        arr(19).Add("TechLevelLearningAimDoesntHaveAResult")
        arr(19).Add("System.Int32")
        arr(19).Add("0")
        arr(19).Add("False")

        arr(20).Add("SizeInALevelsOfATechLevelSubjectForCompletionAndAttainmentMeasure")
        arr(20).Add("System.Decimal")
        arr(20).Add("0")
        arr(20).Add("False")

        arr(21).Add("GradeStructureOfATechLlevelSubjectForCompletionAndAttainmentMeasure")
        arr(21).Add("System.String")
        arr(21).Add("255")
        arr(21).Add("False")

        arr(22).Add("TechLevelPointsAchieved")
        arr(22).Add("System.Decimal")
        arr(22).Add("0")
        arr(22).Add("False")

        arr(23).Add("NationalAverageForThisTechLevelSubject")
        arr(23).Add("System.Decimal")
        arr(23).Add("0")
        arr(23).Add("False")

        arr(24).Add("DifferenceFromNationalAverageForThisTechLevelSubject")
        arr(24).Add("System.Decimal")
        arr(24).Add("0")
        arr(24).Add("False")

        arr(25).Add("Level2VocationalOrTechCertLearningAimHasAResult")
        arr(25).Add("System.Int32")
        arr(25).Add("0")
        arr(25).Add("False")

        arr(26).Add("Level2VocationalOrTechCertLearningAimDoesntHaveAResult")
        arr(26).Add("System.Int32")
        arr(26).Add("0")
        arr(26).Add("False")

        ' In the older KS5 aim layout this column sits at index 32 rather than 27.
        arr(27).Add("SizeInGCSEsOfATechCertSubjectForCompletionAndAttainmentMeasure")
        arr(27).Add("System.Decimal")
        arr(27).Add("0")
        arr(27).Add("False")

        arr(28).Add("GradeStructureOfATechCertSubjectForCompletionAndAttainmentMeasure")
        arr(28).Add("System.String")
        arr(28).Add("255")
        arr(28).Add("False")

        arr(29).Add("TechCertPointsAchieved")
        arr(29).Add("System.Decimal")
        arr(29).Add("0")
        arr(29).Add("False")

        arr(30).Add("NationalAverageForThisTechCertSubject")
        arr(30).Add("System.Decimal")
        arr(30).Add("0")
        arr(30).Add("False")

        arr(31).Add("DifferenceFromNationalAverageForThisTechCertSubjectSubject")
        arr(31).Add("System.Decimal")
        arr(31).Add("0")
        arr(31).Add("False")

        ' Thirty-two rows are returned. A reader that handles both KS5 aim layouts can tell them
        ' apart by Count, 37 against 32, before it uses any index above 26.
        Return arr

    End Function

    Public ReadOnly Property KS5PupImportColumnList As List(Of List(Of String))
        Get
            ' Each read returns a new 26-row KS5 pupil list.
            Return KS5PupImportColumnArrayList()
        End Get
    End Property

    ''' <summary>
    ''' The KS5 pupil layout has 26 columns, indices 0 to 25. Several names contain spaces and are
    ''' in sentence case, such as "Forvus index" and "Date of birth". A name match has to reproduce
    ''' the spaces exactly. "Forename" here is singular, unlike "Forenames" in the student layouts.
    ''' </summary>
    Private Function KS5PupImportColumnArrayList() As List(Of List(Of String))
        ' The list starts empty and is sized by the loop below instead of by an array of empty
        ' rows.
        Dim arr As New List(Of List(Of String))()
        ' The loop bounds are inclusive, so 0 To 25 adds 26 rows. Keep this bound equal to the
        ' highest arr index below.
        For f = 0 To 25
            arr.Add(New List(Of String))
        Next

        arr(0).Add("ID")
        arr(0).Add("System.Int32")
        arr(0).Add("0")
        arr(0).Add("True")

        arr(1).Add("AcademicYearID")
        arr(1).Add("System.String")
        arr(1).Add("5")
        arr(1).Add("True")

        ' "Forvus index" has a space and a lower-case i. The KS5 aim layouts use ForvusIndex and
        ' the L3VA layout from 1718 uses FORVUSID. A name match must use this layout's exact
        ' spelling.
        arr(2).Add("Forvus index")
        arr(2).Add("System.String")
        arr(2).Add("50")
        arr(2).Add("False")

        ' Surname and Forename are required in the KS5 pupil layouts, although both are optional
        ' in the student layout.
        arr(3).Add("Surname")
        arr(3).Add("System.String")
        arr(3).Add("100")
        arr(3).Add("True")

        arr(4).Add("Forename")
        arr(4).Add("System.String")
        ' Forename allows 199 characters here, nearly twice the 100 allowed for Surname in the
        ' same layout and for Forenames elsewhere. Integer.Parse("199") gives 199, so a
        ' 200-character forename exceeds the limit.
        arr(4).Add("199")
        arr(4).Add("True")

        arr(5).Add("Gender")
        arr(5).Add("System.String")
        ' Gender here has the 50-character limit of the KS5 aim layouts, not the single character
        ' of the student layout.
        arr(5).Add("50")
        arr(5).Add("False")

        arr(6).Add("Date of birth")
        arr(6).Add("System.DateTime")
        arr(6).Add("0")
        ' "Date of birth" is a DateTime with length entry 0. The name, with its spaces and
        ' lower-case letters, must be matched exactly.
        arr(6).Add("False")

        arr(7).Add("Age")
        arr(7).Add("System.Int32")
        arr(7).Add("0")
        arr(7).Add("False")

        ' From here to index 25 the columns repeat in groups of three. Each group is a
        ' one-character "student" indicator followed by its entry count and point score, both
        ' Decimal. A new qualification group has to add all three rows to keep that pattern.
        arr(8).Add("A level student")
        arr(8).Add("System.String")
        ' The student indicator is a one-character string, not a Boolean. A value such as Y fits
        ' it as text. If the type were System.Boolean, Boolean.Parse would reject Y and accept
        ' only True or False.
        arr(8).Add("1")
        arr(8).Add("False")

        arr(9).Add("Total entries in A levels")
        ' The entry totals are Decimal, not Int32, so a value such as 2.5 fits. An integer type
        ' would not accept it.
        arr(9).Add("System.Decimal")
        arr(9).Add("1")
        arr(9).Add("False")

        arr(10).Add("Total point score in A levels")
        arr(10).Add("System.Decimal")
        arr(10).Add("1")
        arr(10).Add("False")

        ' The groups start at index 8 + 3k, with k counting from 0: A level at 8, academic at 11,
        ' tech level at 14, applied general at 17, technical certificate at 20 and level 2
        ' vocational at 23. Within each group the indicator comes first, then the entries total,
        ' then the point score.
        arr(11).Add("Academic student")
        arr(11).Add("System.String")
        arr(11).Add("1")
        arr(11).Add("False")

        arr(12).Add("Total entries in academic qualifications")
        arr(12).Add("System.Decimal")
        arr(12).Add("1")
        arr(12).Add("False")

        arr(13).Add("Total point score in academic qualifications")
        arr(13).Add("System.Decimal")
        arr(13).Add("1")
        arr(13).Add("False")

        arr(14).Add("Tech level student")
        arr(14).Add("System.String")
        arr(14).Add("1")
        arr(14).Add("False")

        arr(15).Add("Total entries in tech levels")
        arr(15).Add("System.Decimal")
        arr(15).Add("1")
        arr(15).Add("False")

        arr(16).Add("Total point score in tech levels")
        arr(16).Add("System.Decimal")
        arr(16).Add("1")
        arr(16).Add("False")

        arr(17).Add("Applied general student")
        arr(17).Add("System.String")
        arr(17).Add("1")
        arr(17).Add("False")

        arr(18).Add("Total entries in applied general qualifications")
        arr(18).Add("System.Decimal")
        arr(18).Add("1")
        arr(18).Add("False")

        arr(19).Add("Total point score in applied general qualifications")
        arr(19).Add("System.Decimal")
        arr(19).Add("1")
        arr(19).Add("False")

        ' With k = 4, 8 + 3 × 4 gives 20, the technical certificate indicator. Its entries and
        ' point score follow at 21 and 22.
        arr(20).Add("Technical certificate student")
        arr(20).Add("System.String")
        arr(20).Add("1")
        arr(20).Add("False")

        arr(21).Add("Total entries in technical certificates")
        arr(21).Add("System.Decimal")
        arr(21).Add("1")
        arr(21).Add("False")

        arr(22).Add("Total point score in technical certificates")
        arr(22).Add("System.Decimal")
        arr(22).Add("1")
        arr(22).Add("False")

        arr(23).Add("Level 2 vocational student")
        arr(23).Add("System.String")
        arr(23).Add("1")
        arr(23).Add("False")

        arr(24).Add("Total entries in level 2 vocational qualifications")
        arr(24).Add("System.Decimal")
        arr(24).Add("1")
        arr(24).Add("False")

        arr(25).Add("Total point score in level 2 vocational qualifications")
        arr(25).Add("System.Decimal")
        arr(25).Add("1")
        arr(25).Add("False")

        ' The last group ends at 23 + 2 = 25, which matches the loop's upper bound of 25 and gives
        ' 26 rows.
        Return arr

    End Function

    ''' <summary>
    ''' A new list is built on every read, as with every property in this class.
    ''' </summary>
    Public ReadOnly Property QOEPointsImportColumnList As List(Of List(Of String))
        Get
            Return QOEPointsImportColumnArrayList()
        End Get
    End Property

    ''' <summary>
    ''' The QOE points layout has 5 columns. StudentRef allows 24 characters here, against 20 in the
    ''' other student-keyed layouts. A reference that fits here can still exceed the limit
    ''' elsewhere.
    ''' </summary>
    Private Function QOEPointsImportColumnArrayList() As List(Of List(Of String))
        ' Five empty rows are pre-built for indices 0 to 4.
        Dim arr As New List(Of List(Of String))({New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String)
                                             })
        arr(0).Add("ID")
        arr(0).Add("System.Int32")
        arr(0).Add("0")
        arr(0).Add("True")

        arr(1).Add("AcademicYearID")
        arr(1).Add("System.String")
        arr(1).Add("5")
        arr(1).Add("True")

        arr(2).Add("StudentRef")
        arr(2).Add("System.String")
        arr(2).Add("24")
        arr(2).Add("True")

        arr(3).Add("QOEPoints")
        ' QOEPoints and QOEPointsGCSEOnly are optional Decimals with length entry 1. A value such
        ' as 52.5 fits, and an empty cell is allowed.
        arr(3).Add("System.Decimal")
        arr(3).Add("1")
        arr(3).Add("False")

        arr(4).Add("QOEPointsGCSEOnly")
        arr(4).Add("System.Decimal")
        arr(4).Add("1")
        arr(4).Add("False")

        Return arr

    End Function

    Public ReadOnly Property StaffUserImportColumnList As List(Of List(Of String))
        Get
            ' Each read returns a new nine-row staff user list.
            Return StaffUserImportColumnArrayList()
        End Get
    End Property

    ''' <summary>
    ''' The staff user layout is the one list without AcademicYearID. StaffCode takes index 1, so
    ''' code that expects AcademicYearID at index 1 in every layout reads the wrong column here.
    ''' </summary>
    Private Function StaffUserImportColumnArrayList() As List(Of List(Of String))
        ' Nine empty rows are pre-built for indices 0 to 8. This layout has no AcademicYearID, so
        ' it is one row shorter than a staff layout that carried one would be.
        Dim arr As New List(Of List(Of String))({New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String)
                                             })
        arr(0).Add("ID")
        arr(0).Add("System.Int32")
        arr(0).Add("0")
        arr(0).Add("True")

        ' StaffCode allows 24 characters here, the same as in both staff teaching group layouts.
        arr(1).Add("StaffCode")
        arr(1).Add("System.String")
        ' StaffCode is required and allows 24 characters. The same name, limit and flag appear at
        ' index 2 in both staff teaching group layouts, one place later than here.
        arr(1).Add("24")
        arr(1).Add("True")

        ' UserName is required in both user layouts, so an account row cannot omit it.
        arr(2).Add("UserName")
        arr(2).Add("System.String")
        arr(2).Add("50")
        arr(2).Add("True")

        arr(3).Add("Title")
        ' Title allows 150 characters and is optional in both user layouts.
        arr(3).Add("System.String")
        arr(3).Add("150")
        arr(3).Add("False")

        arr(4).Add("Forenames")
        arr(4).Add("System.String")
        arr(4).Add("100")
        arr(4).Add("False")

        arr(5).Add("Surname")
        arr(5).Add("System.String")
        arr(5).Add("100")
        arr(5).Add("False")

        arr(6).Add("EmailAddress")
        ' EmailAddress is plain text up to 100 characters. Nothing in its row describes a format,
        ' only the type, the limit and the optional flag.
        arr(6).Add("System.String")
        arr(6).Add("100")
        arr(6).Add("False")

        arr(7).Add("MobileTelephone")
        arr(7).Add("System.String")
        ' MobileTelephone is a string of up to 15 characters, so a leading zero or a plus sign
        ' stays part of the value. Sixteen characters exceed the limit.
        arr(7).Add("15")
        arr(7).Add("False")

        arr(8).Add("OAuthUserName")
        arr(8).Add("System.String")
        ' OAuthUserName allows 255 characters and is optional. It closes the staff user layout at
        ' index 8.
        arr(8).Add("255")
        arr(8).Add("False")

        Return arr

    End Function

    Public ReadOnly Property StudentUserImportColumnList As List(Of List(Of String))
        Get
            ' Each read returns a new 11-row student user list.
            Return StudentUserImportColumnArrayList()
        End Get
    End Property

    ''' <summary>
    ''' The student user layout has 11 columns. It has the staff user columns from UserName onward,
    ''' shifted up by one. AcademicYearID and StudentRef come first in place of StaffCode, and
    ''' PermissionGroupName is added at the end.
    ''' </summary>
    Private Function StudentUserImportColumnArrayList() As List(Of List(Of String))
        ' Eleven empty rows are pre-built for indices 0 to 10, two more than the staff user
        ' layout.
        Dim arr As New List(Of List(Of String))({New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String)
                                             })
        arr(0).Add("ID")
        arr(0).Add("System.Int32")
        arr(0).Add("0")
        arr(0).Add("True")

        arr(1).Add("AcademicYearID")
        arr(1).Add("System.String")
        arr(1).Add("5")
        arr(1).Add("True")

        arr(2).Add("StudentRef")
        arr(2).Add("System.String")
        arr(2).Add("20")
        arr(2).Add("True")

        ' UserName is at index 3 here and at 2 in the staff user layout. Each later shared column
        ' is likewise one place further on; OAuthUserName, for example, is at 9 here and 8 there.
        arr(3).Add("UserName")
        arr(3).Add("System.String")
        arr(3).Add("50")
        arr(3).Add("True")

        arr(4).Add("Title")
        arr(4).Add("System.String")
        arr(4).Add("150")
        arr(4).Add("False")

        arr(5).Add("Forenames")
        arr(5).Add("System.String")
        arr(5).Add("100")
        arr(5).Add("False")

        arr(6).Add("Surname")
        arr(6).Add("System.String")
        arr(6).Add("100")
        arr(6).Add("False")

        arr(7).Add("EmailAddress")
        arr(7).Add("System.String")
        arr(7).Add("100")
        arr(7).Add("False")

        arr(8).Add("MobileTelephone")
        arr(8).Add("System.String")
        arr(8).Add("15")
        arr(8).Add("False")

        arr(9).Add("OAuthUserName")
        arr(9).Add("System.String")
        arr(9).Add("255")
        arr(9).Add("False")

        ' PermissionGroupName appears only in the student user layout and is optional.
        arr(10).Add("PermissionGroupName")
        arr(10).Add("System.String")
        arr(10).Add("150")
        arr(10).Add("False")

        Return arr

    End Function

    Public ReadOnly Property StaffTeachingGroupImportColumnList As List(Of List(Of String))
        Get
            ' Each call returns a new four-row staff teaching group list.
            Return StaffTeachingGroupImportColumnArrayList()
        End Get
    End Property

    Private Function StaffTeachingGroupImportColumnArrayList() As List(Of List(Of String))
        ' This builds the staff teaching group layout, 4 columns, all required. The English and
        ' maths staff teaching group layout is identical, row for row.
        Dim arr As New List(Of List(Of String))({New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String)
                                             })

        ' All four rows in this layout carry True. A staff teaching group row with any empty
        ' column does not meet the specification.
        arr(0).Add("ID")
        arr(0).Add("System.Int32")
        arr(0).Add("0")
        arr(0).Add("True")

        arr(1).Add("AcademicYearID")
        arr(1).Add("System.String")
        arr(1).Add("5")
        arr(1).Add("True")

        arr(2).Add("StaffCode")
        arr(2).Add("System.String")
        arr(2).Add("24")
        arr(2).Add("True")

        arr(3).Add("TeachingGroupCode")
        arr(3).Add("System.String")
        arr(3).Add("50")
        ' TeachingGroupCode is required here but optional in every enrolment layout, with the same
        ' 50-character limit in both places.
        arr(3).Add("True")

        Return arr

    End Function

    Public ReadOnly Property PersonalTargetGradeImportColumnList As List(Of List(Of String))
        Get
            ' Each call returns a new five-row personal target grade list.
            Return PersonalTargetGradeImportColumnArrayList()
        End Get
    End Property

    Private Function PersonalTargetGradeImportColumnArrayList() As List(Of List(Of String))
        ' This builds the personal target grade layout, 5 columns, all required. The English and
        ' maths version is identical, row for row.
        Dim arr As New List(Of List(Of String))({New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String)
                                             })

        arr(0).Add("ID")
        arr(0).Add("System.Int32")
        arr(0).Add("0")
        arr(0).Add("True")

        arr(1).Add("AcademicYearID")
        arr(1).Add("System.String")
        arr(1).Add("5")
        arr(1).Add("True")

        arr(2).Add("StudentRef")
        arr(2).Add("System.String")
        arr(2).Add("20")
        arr(2).Add("True")

        arr(3).Add("CourseCode")
        arr(3).Add("System.String")
        arr(3).Add("50")
        arr(3).Add("True")

        arr(4).Add("PersonalTargetGrade")
        arr(4).Add("System.String")
        ' PersonalTargetGrade allows 255 characters, much more than the 20 for Grade in the
        ' enrolment and QOE layouts. It is required, so every row must supply a target.
        arr(4).Add("255")
        arr(4).Add("True")

        Return arr

    End Function

    Public ReadOnly Property EngMatStudentImportColumnList As List(Of List(Of String))
        Get
            ' Each read returns a new 25-row list. Its first 22 rows match
            ' StudentImportColumnList.
            Return EngMatStudentImportColumnArrayList()
        End Get
    End Property

    Private Function EngMatStudentImportColumnArrayList() As List(Of List(Of String))
        ' This builds the English and maths student layout, 25 columns. Rows 0 to 21 repeat the
        ' student layout. The three exemption columns follow at 22–24. The combined student layout
        ' is identical, row for row.
        Dim arr As New List(Of List(Of String))({New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String)
                                             })

        ' add fields
        arr(0).Add("ID")
        ' ID here is the same required Int32 row, at index 0, as in every other layout of the
        ' class.
        arr(0).Add("System.Int32")
        arr(0).Add("0")
        arr(0).Add("True")

        arr(1).Add("AcademicYearID")
        arr(1).Add("System.String")
        arr(1).Add("5")
        arr(1).Add("True")

        arr(2).Add("StudentRef")
        arr(2).Add("System.String")
        arr(2).Add("20")
        arr(2).Add("True")

        arr(3).Add("Surname")
        arr(3).Add("System.String")
        arr(3).Add("100")
        arr(3).Add("False")

        arr(4).Add("Forenames")
        arr(4).Add("System.String")
        arr(4).Add("100")
        arr(4).Add("False")

        arr(5).Add("DOB")
        arr(5).Add("System.DateTime")
        arr(5).Add("0")
        arr(5).Add("False")

        arr(6).Add("Ethnicity")
        arr(6).Add("System.String")
        arr(6).Add("2")
        arr(6).Add("False")

        arr(7).Add("LLDDandHealthProblemCode")
        arr(7).Add("System.String")
        arr(7).Add("2")
        arr(7).Add("False")

        arr(8).Add("Gender")
        arr(8).Add("System.String")
        arr(8).Add("1")
        arr(8).Add("False")

        arr(9).Add("FreeSchoolMeal")
        arr(9).Add("System.Boolean")
        ' FreeSchoolMeal keeps the Boolean type, length entry 5 and required flag of the student
        ' layout, so the shared rows stay aligned.
        arr(9).Add("5")
        arr(9).Add("True")

        arr(10).Add("TutorGroupCode")
        arr(10).Add("System.String")
        arr(10).Add("50")
        arr(10).Add("False")

        arr(11).Add("UserDefinedString1")
        arr(11).Add("System.String")
        arr(11).Add("255")
        arr(11).Add("False")

        arr(12).Add("UserDefinedString2")
        arr(12).Add("System.String")
        arr(12).Add("255")
        arr(12).Add("False")

        arr(13).Add("UserDefinedString3")
        arr(13).Add("System.String")
        arr(13).Add("255")
        arr(13).Add("False")

        arr(14).Add("UserDefinedString4")
        arr(14).Add("System.String")
        arr(14).Add("255")
        arr(14).Add("False")

        arr(15).Add("UserDefinedNumber")
        arr(15).Add("System.Decimal")
        arr(15).Add("1")
        arr(15).Add("False")

        arr(16).Add("UserDefinedDate")
        arr(16).Add("System.DateTime")
        arr(16).Add("0")
        arr(16).Add("False")

        arr(17).Add("UserDefinedString5")
        arr(17).Add("System.String")
        arr(17).Add("255")
        arr(17).Add("False")

        arr(18).Add("UserDefinedString6")
        arr(18).Add("System.String")
        arr(18).Add("255")
        arr(18).Add("False")

        arr(19).Add("UserDefinedString7")
        arr(19).Add("System.String")
        arr(19).Add("255")
        arr(19).Add("False")

        arr(20).Add("UserDefinedString8")
        arr(20).Add("System.String")
        arr(20).Add("255")
        arr(20).Add("False")

        arr(21).Add("UserDefinedNumber2")
        arr(21).Add("System.Decimal")
        arr(21).Add("1")
        arr(21).Add("False")

        ' The three exemption columns are required Booleans. A file in this layout must supply
        ' them, even though the plain student layout has no such columns.
        arr(22).Add("Exempt_DiffDisab")
        arr(22).Add("System.Boolean")
        ' The exemption rows use length entry 1, while FreeSchoolMeal, also a Boolean, uses 5. The
        ' length figure for Boolean columns differs within this one layout.
        arr(22).Add("1")
        arr(22).Add("True")

        arr(23).Add("Exempt_Overseas")
        arr(23).Add("System.Boolean")
        arr(23).Add("1")
        arr(23).Add("True")

        arr(24).Add("Exempt_Lessthan150hours")
        arr(24).Add("System.Boolean")
        arr(24).Add("1")
        arr(24).Add("True")

        Return arr

    End Function

    Public ReadOnly Property EngMatEnrolmentImportColumnList As List(Of List(Of String))
        Get
            ' Each read returns a new 24-row list. Its names match the enrolment layout, but
            ' several of them sit at different indices.
            Return EngMatEnrolmentImportColumnArrayList()
        End Get
    End Property

    ''' <summary>
    ''' The English and maths enrolment layout has the same 24 column names as the enrolment layout,
    ''' but in a different order. OutcomeID is at index 6, so Grade through UserDefinedNumber2 move
    ''' up by one. TeachingGroupCode and TeachingGroupTitle end at 22–23. A reader that works by
    ''' position needs separate indices for the two layouts.
    ''' </summary>
    Private Function EngMatEnrolmentImportColumnArrayList() As List(Of List(Of String))
        ' Twenty-four empty rows are pre-built for indices 0 to 23, the same count as in the
        ' enrolment builder.
        Dim arr As New List(Of List(Of String))({New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String)
                                             })
        arr(0).Add("ID")
        arr(0).Add("System.Int32")
        arr(0).Add("0")
        arr(0).Add("True")

        arr(1).Add("AcademicYearID")
        arr(1).Add("System.String")
        arr(1).Add("5")
        arr(1).Add("True")

        arr(2).Add("StudentRef")
        arr(2).Add("System.String")
        arr(2).Add("20")
        arr(2).Add("True")

        arr(3).Add("LearningAimRef")
        arr(3).Add("System.String")
        arr(3).Add("8")
        arr(3).Add("True")

        arr(4).Add("CourseCode")
        arr(4).Add("System.String")
        arr(4).Add("50")
        arr(4).Add("False")

        arr(5).Add("CompletionID")
        arr(5).Add("System.Int32")
        arr(5).Add("1")
        arr(5).Add("False")

        ' OutcomeID is at index 6 here but last, at index 23, in the enrolment and combined
        ' enrolment layouts.
        arr(6).Add("OutcomeID")
        arr(6).Add("System.Int32")
        arr(6).Add("1")
        arr(6).Add("False")

        arr(7).Add("Grade")
        ' Grade is at 7 here and at 6 in the enrolment layout. StartDate moves from 7 to 8 in the
        ' same way, so enrolment indices used on this layout would read Grade where StartDate was
        ' expected.
        arr(7).Add("System.String")
        arr(7).Add("20")
        arr(7).Add("False")

        arr(8).Add("StartDate")
        arr(8).Add("System.DateTime")
        arr(8).Add("0")
        ' StartDate stays required in this layout, at index 8 instead of 7.
        arr(8).Add("True")

        arr(9).Add("PlannedEndDate")
        arr(9).Add("System.DateTime")
        arr(9).Add("0")
        arr(9).Add("False")

        arr(10).Add("ActualEndDate")
        arr(10).Add("System.DateTime")
        arr(10).Add("0")
        arr(10).Add("False")

        arr(11).Add("UserDefinedString1")
        arr(11).Add("System.String")
        arr(11).Add("255")
        arr(11).Add("False")

        arr(12).Add("UserDefinedString2")
        arr(12).Add("System.String")
        arr(12).Add("255")
        arr(12).Add("False")

        arr(13).Add("UserDefinedString3")
        arr(13).Add("System.String")
        arr(13).Add("255")
        arr(13).Add("False")

        arr(14).Add("UserDefinedString4")
        arr(14).Add("System.String")
        arr(14).Add("255")
        arr(14).Add("False")

        arr(15).Add("UserDefinedNumber")
        arr(15).Add("System.Decimal")
        arr(15).Add("1")
        arr(15).Add("False")

        arr(16).Add("UserDefinedDate")
        arr(16).Add("System.DateTime")
        arr(16).Add("0")
        arr(16).Add("False")

        arr(17).Add("UserDefinedString5")
        arr(17).Add("System.String")
        arr(17).Add("255")
        arr(17).Add("False")

        arr(18).Add("UserDefinedString6")
        arr(18).Add("System.String")
        arr(18).Add("255")
        arr(18).Add("False")

        arr(19).Add("UserDefinedString7")
        arr(19).Add("System.String")
        arr(19).Add("255")
        arr(19).Add("False")

        arr(20).Add("UserDefinedString8")
        arr(20).Add("System.String")
        arr(20).Add("255")
        arr(20).Add("False")

        arr(21).Add("UserDefinedNumber2")
        arr(21).Add("System.Decimal")
        arr(21).Add("1")
        arr(21).Add("False")

        arr(22).Add("TeachingGroupCode")
        arr(22).Add("System.String")
        arr(22).Add("50")
        arr(22).Add("False")

        arr(23).Add("TeachingGroupTitle")
        arr(23).Add("System.String")
        arr(23).Add("255")
        ' TeachingGroupTitle ends this layout at index 23, where the enrolment layout has
        ' OutcomeID.
        arr(23).Add("False")

        Return arr

    End Function

    Public ReadOnly Property EngMatQOEImportColumnList As List(Of List(Of String))
        Get
            ' Each read returns a new seven-row English and maths QOE list.
            Return EngMatQOEImportColumnArrayList()
        End Get
    End Property

    Private Function EngMatQOEImportColumnArrayList() As List(Of List(Of String))
        ' This builds the English and maths QOE layout, 7 columns, in the same order as the QOE
        ' layout.
        Dim arr As New List(Of List(Of String))({New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String)
                                             })
        arr(0).Add("ID")
        arr(0).Add("System.Int32")
        arr(0).Add("0")
        arr(0).Add("True")

        arr(1).Add("AcademicYearID")
        arr(1).Add("System.String")
        arr(1).Add("5")
        arr(1).Add("True")

        arr(2).Add("StudentRef")
        arr(2).Add("System.String")
        arr(2).Add("20")
        arr(2).Add("True")

        arr(3).Add("LearningAimRef")
        arr(3).Add("System.String")
        arr(3).Add("8")
        arr(3).Add("True")

        arr(4).Add("Description")
        arr(4).Add("System.String")
        arr(4).Add("150")
        arr(4).Add("False")

        ' Grade and DateAwarded are required here but optional in the QOE and combined QOE
        ' layouts.
        arr(5).Add("Grade")
        arr(5).Add("System.String")
        arr(5).Add("20")
        arr(5).Add("True")

        arr(6).Add("DateAwarded")
        arr(6).Add("System.DateTime")
        arr(6).Add("0")
        arr(6).Add("True")

        Return arr

    End Function

    Public ReadOnly Property EngMatKS5PupImportColumnList As List(Of List(Of String))
        Get
            ' Each read returns a new 14-row list.
            Return EngMatKS5PupImportColumnArrayList()
        End Get
    End Property

    Private Function EngMatKS5PupImportColumnArrayList() As List(Of List(Of String))
        ' This builds the English and maths KS5 pupil layout, 14 columns. Indices 0 to 7 match the
        ' KS5 pupil layout, including the names with spaces and the 199-character Forename.
        Dim arr As New List(Of List(Of String))({New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String)
                                             })

        ' Indices 0 to 7 repeat the KS5 pupil rows, so both lists are the same up to Age.
        arr(0).Add("ID")
        arr(0).Add("System.Int32")
        arr(0).Add("0")
        arr(0).Add("True")

        arr(1).Add("AcademicYearID")
        arr(1).Add("System.String")
        arr(1).Add("5")
        arr(1).Add("True")

        arr(2).Add("Forvus index")
        arr(2).Add("System.String")
        arr(2).Add("50")
        arr(2).Add("False")

        arr(3).Add("Surname")
        arr(3).Add("System.String")
        arr(3).Add("100")
        arr(3).Add("True")

        arr(4).Add("Forename")
        arr(4).Add("System.String")
        arr(4).Add("199")
        arr(4).Add("True")

        arr(5).Add("Gender")
        arr(5).Add("System.String")
        arr(5).Add("50")
        arr(5).Add("False")

        arr(6).Add("Date of birth")
        arr(6).Add("System.DateTime")
        arr(6).Add("0")
        arr(6).Add("False")

        arr(7).Add("Age")
        arr(7).Add("System.Int32")
        arr(7).Add("0")
        arr(7).Add("False")

        ' Each subject block is an inclusion indicator, a Decimal progress figure and an exemption
        ' indicator, with English first and maths second. The indicators are one-character
        ' strings, not Booleans.
        arr(8).Add("Student in English progress measure")
        arr(8).Add("System.String")
        arr(8).Add("1")
        arr(8).Add("False")

        arr(9).Add("Progress made in English")
        ' The progress figure is a Decimal with length entry 0, while the KS5 pupil totals use 1.
        ' A value such as -0.5 or 1.25 fits the type.
        arr(9).Add("System.Decimal")
        arr(9).Add("0")
        arr(9).Add("False")

        arr(10).Add("Student exempt from English progress measure")
        ' The exemption indicator, like the inclusion indicator, is a one-character string. A
        ' value such as Y is accepted as text.
        arr(10).Add("System.String")
        arr(10).Add("1")
        arr(10).Add("False")

        arr(11).Add("Student in maths progress measure")
        ' The maths block starts at 11: the English block takes 8 to 10, and 8 + 3 = 11. Maths
        ' progress and the maths exemption follow at 12 and 13.
        arr(11).Add("System.String")
        arr(11).Add("1")
        arr(11).Add("False")

        arr(12).Add("Progress made in maths")
        arr(12).Add("System.Decimal")
        arr(12).Add("0")
        arr(12).Add("False")

        arr(13).Add("Student exempt from maths progress measure")
        arr(13).Add("System.String")
        arr(13).Add("1")
        arr(13).Add("False")

        ' The result has 14 rows, 8 shared columns plus two blocks of 3.
        Return arr

    End Function

    Public ReadOnly Property EngMatKS5PupWithStartEndImportColumnList As List(Of List(Of String))
        Get
            ' Each read returns a new 18-row list.
            Return EngMatKS5PupWithStartEndImportColumnArrayList()
        End Get
    End Property

    ''' <summary>
    ''' This is the pupil layout with start and end points, 18 columns. It matches
    ''' EngMatKS5PupWithStartEnd... no: it matches the English and maths pupil layout up to index 9.
    ''' After that it inserts a baseline and a highest-points column for English at 10–11 and for
    ''' maths at 15–16. As a result, every later column sits at a different index than in
    ''' EngMatKS5PupImportColumnArrayList. For example, the English exemption is at 12 here but at
    ''' 10 there.
    ''' </summary>
    Private Function EngMatKS5PupWithStartEndImportColumnArrayList() As List(Of List(Of String))
        ' Eighteen empty rows are pre-built for indices 0 to 17, four more than the English and
        ' maths pupil builder, one for each baseline or highest-points column.
        Dim arr As New List(Of List(Of String))({New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String)
                                             })

        arr(0).Add("ID")
        arr(0).Add("System.Int32")
        arr(0).Add("0")
        arr(0).Add("True")

        arr(1).Add("AcademicYearID")
        arr(1).Add("System.String")
        arr(1).Add("5")
        arr(1).Add("True")

        arr(2).Add("Forvus index")
        arr(2).Add("System.String")
        arr(2).Add("50")
        arr(2).Add("False")

        arr(3).Add("Surname")
        arr(3).Add("System.String")
        arr(3).Add("100")
        arr(3).Add("True")

        arr(4).Add("Forename")
        arr(4).Add("System.String")
        arr(4).Add("199")
        arr(4).Add("True")

        arr(5).Add("Gender")
        arr(5).Add("System.String")
        arr(5).Add("50")
        arr(5).Add("False")

        arr(6).Add("Date of birth")
        arr(6).Add("System.DateTime")
        arr(6).Add("0")
        arr(6).Add("False")

        arr(7).Add("Age")
        arr(7).Add("System.Int32")
        arr(7).Add("0")
        arr(7).Add("False")

        arr(8).Add("Student in English progress measure")
        arr(8).Add("System.String")
        arr(8).Add("1")
        arr(8).Add("False")

        arr(9).Add("Progress made in English")
        arr(9).Add("System.Decimal")
        arr(9).Add("0")
        arr(9).Add("False")

        arr(10).Add("Baseline points for English progress measure")
        ' Baseline and highest-points columns are Decimals with length entry 0, like the progress
        ' figures next to them.
        arr(10).Add("System.Decimal")
        arr(10).Add("0")
        arr(10).Add("False")

        arr(11).Add("Highest points in English")
        arr(11).Add("System.Decimal")
        arr(11).Add("0")
        arr(11).Add("False")

        arr(12).Add("Student exempt from English progress measure")
        ' The English exemption is at 12 here. Two English columns, baseline and highest points,
        ' come before it, so 10 + 2 = 12.
        arr(12).Add("System.String")
        arr(12).Add("1")
        arr(12).Add("False")

        ' The maths inclusion indicator is at 13 here, against 11 in the English and maths pupil
        ' layout, a shift of 2. The maths exemption moves from 13 to 17, a shift of 4, because two
        ' more maths columns come before it.
        arr(13).Add("Student in maths progress measure")
        arr(13).Add("System.String")
        arr(13).Add("1")
        arr(13).Add("False")

        arr(14).Add("Progress made in maths")
        arr(14).Add("System.Decimal")
        arr(14).Add("0")
        arr(14).Add("False")

        ' "Maths" has a capital M here and in the next row, while the neighbouring names use a
        ' lower-case "maths". A case-sensitive name lookup has to use each spelling exactly as
        ' written.
        arr(15).Add("Baseline points for Maths progress measure")
        arr(15).Add("System.Decimal")
        arr(15).Add("0")
        arr(15).Add("False")

        arr(16).Add("Highest points in Maths")
        arr(16).Add("System.Decimal")
        arr(16).Add("0")
        arr(16).Add("False")

        arr(17).Add("Student exempt from maths progress measure")
        arr(17).Add("System.String")
        arr(17).Add("1")
        arr(17).Add("False")

        Return arr

    End Function

    Public ReadOnly Property EngMatStaffTeachingGroupImportColumnList As List(Of List(Of String))
        Get
            ' Each read returns a new four-row list whose rows equal those of
            ' StaffTeachingGroupImportColumnList.
            Return EngMatStaffTeachingGroupImportColumnArrayList()
        End Get
    End Property

    Private Function EngMatStaffTeachingGroupImportColumnArrayList() As List(Of List(Of String))
        ' This builds the English and maths staff teaching group layout, the same 4 required
        ' columns as the staff teaching group layout.
        Dim arr As New List(Of List(Of String))({New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String)
                                             })

        arr(0).Add("ID")
        arr(0).Add("System.Int32")
        arr(0).Add("0")
        arr(0).Add("True")

        arr(1).Add("AcademicYearID")
        arr(1).Add("System.String")
        arr(1).Add("5")
        arr(1).Add("True")

        arr(2).Add("StaffCode")
        arr(2).Add("System.String")
        arr(2).Add("24")
        arr(2).Add("True")

        arr(3).Add("TeachingGroupCode")
        arr(3).Add("System.String")
        arr(3).Add("50")
        arr(3).Add("True")

        Return arr

    End Function

    Public ReadOnly Property EngMatPersonalTargetGradeImportColumnList As List(Of List(Of String))
        Get
            ' Each read returns a new five-row list whose rows equal those of
            ' PersonalTargetGradeImportColumnList.
            Return EngMatPersonalTargetGradeImportColumnArrayList()
        End Get
    End Property

    Private Function EngMatPersonalTargetGradeImportColumnArrayList() As List(Of List(Of String))
        ' This builds the English and maths personal target grade layout, the same 5 required
        ' columns as the personal target grade layout.
        Dim arr As New List(Of List(Of String))({New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String)
                                             })

        arr(0).Add("ID")
        arr(0).Add("System.Int32")
        arr(0).Add("0")
        arr(0).Add("True")

        arr(1).Add("AcademicYearID")
        arr(1).Add("System.String")
        arr(1).Add("5")
        arr(1).Add("True")

        arr(2).Add("StudentRef")
        arr(2).Add("System.String")
        arr(2).Add("20")
        arr(2).Add("True")

        arr(3).Add("CourseCode")
        arr(3).Add("System.String")
        arr(3).Add("50")
        arr(3).Add("True")

        arr(4).Add("PersonalTargetGrade")
        arr(4).Add("System.String")
        arr(4).Add("255")
        arr(4).Add("True")

        Return arr

    End Function

    Public ReadOnly Property StudentCombinedImportColumnList As List(Of List(Of String))
        Get
            ' Each read returns a new 25-row combined student list.
            Return StudentCombinedImportColumnArrayList()
        End Get
    End Property

    Private Function StudentCombinedImportColumnArrayList() As List(Of List(Of String))
        ' This builds the combined student layout. Its 25 rows match the English and maths student
        ' layout exactly, so both lists change together.
        Dim arr As New List(Of List(Of String))({New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String)
                                             })

        ' add fields
        arr(0).Add("ID")
        arr(0).Add("System.Int32")
        arr(0).Add("0")
        arr(0).Add("True")

        arr(1).Add("AcademicYearID")
        arr(1).Add("System.String")
        arr(1).Add("5")
        arr(1).Add("True")

        arr(2).Add("StudentRef")
        arr(2).Add("System.String")
        arr(2).Add("20")
        arr(2).Add("True")

        arr(3).Add("Surname")
        arr(3).Add("System.String")
        arr(3).Add("100")
        arr(3).Add("False")

        arr(4).Add("Forenames")
        arr(4).Add("System.String")
        arr(4).Add("100")
        arr(4).Add("False")

        arr(5).Add("DOB")
        arr(5).Add("System.DateTime")
        arr(5).Add("0")
        arr(5).Add("False")

        arr(6).Add("Ethnicity")
        arr(6).Add("System.String")
        arr(6).Add("2")
        arr(6).Add("False")

        arr(7).Add("LLDDandHealthProblemCode")
        arr(7).Add("System.String")
        arr(7).Add("2")
        arr(7).Add("False")

        arr(8).Add("Gender")
        arr(8).Add("System.String")
        arr(8).Add("1")
        arr(8).Add("False")

        arr(9).Add("FreeSchoolMeal")
        arr(9).Add("System.Boolean")
        arr(9).Add("5")
        ' FreeSchoolMeal stays a required Boolean with length entry 5, the same as in both other
        ' student layouts.
        arr(9).Add("True")

        arr(10).Add("TutorGroupCode")
        arr(10).Add("System.String")
        arr(10).Add("50")
        arr(10).Add("False")

        arr(11).Add("UserDefinedString1")
        arr(11).Add("System.String")
        arr(11).Add("255")
        arr(11).Add("False")

        arr(12).Add("UserDefinedString2")
        arr(12).Add("System.String")
        arr(12).Add("255")
        arr(12).Add("False")

        arr(13).Add("UserDefinedString3")
        arr(13).Add("System.String")
        arr(13).Add("255")
        arr(13).Add("False")

        arr(14).Add("UserDefinedString4")
        arr(14).Add("System.String")
        arr(14).Add("255")
        arr(14).Add("False")

        arr(15).Add("UserDefinedNumber")
        arr(15).Add("System.Decimal")
        arr(15).Add("1")
        arr(15).Add("False")

        arr(16).Add("UserDefinedDate")
        arr(16).Add("System.DateTime")
        arr(16).Add("0")
        arr(16).Add("False")

        arr(17).Add("UserDefinedString5")
        arr(17).Add("System.String")
        arr(17).Add("255")
        arr(17).Add("False")

        arr(18).Add("UserDefinedString6")
        arr(18).Add("System.String")
        arr(18).Add("255")
        arr(18).Add("False")

        arr(19).Add("UserDefinedString7")
        arr(19).Add("System.String")
        arr(19).Add("255")
        arr(19).Add("False")

        arr(20).Add("UserDefinedString8")
        arr(20).Add("System.String")
        arr(20).Add("255")
        arr(20).Add("False")

        arr(21).Add("UserDefinedNumber2")
        arr(21).Add("System.Decimal")
        arr(21).Add("1")
        arr(21).Add("False")

        arr(22).Add("Exempt_DiffDisab")
        arr(22).Add("System.Boolean")
        arr(22).Add("1")
        ' The three exemption rows here match the English and maths student layout in name, type,
        ' length entry and required flag.
        arr(22).Add("True")

        arr(23).Add("Exempt_Overseas")
        arr(23).Add("System.Boolean")
        arr(23).Add("1")
        arr(23).Add("True")

        arr(24).Add("Exempt_Lessthan150hours")
        arr(24).Add("System.Boolean")
        arr(24).Add("1")
        arr(24).Add("True")

        Return arr

    End Function

    Public ReadOnly Property EnrolmentCombinedImportColumnList As List(Of List(Of String))
        Get
            ' Each read returns a new 24-row combined enrolment list.
            Return EnrolmentCombinedImportColumnArrayList()
        End Get
    End Property

    Private Function EnrolmentCombinedImportColumnArrayList() As List(Of List(Of String))
        ' This builds the combined enrolment layout. Its 24 rows match the enrolment layout
        ' exactly, including OutcomeID at index 23.
        Dim arr As New List(Of List(Of String))({New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String)
                                             })
        arr(0).Add("ID")
        arr(0).Add("System.Int32")
        arr(0).Add("0")
        arr(0).Add("True")

        arr(1).Add("AcademicYearID")
        arr(1).Add("System.String")
        arr(1).Add("5")
        arr(1).Add("True")

        arr(2).Add("StudentRef")
        arr(2).Add("System.String")
        arr(2).Add("20")
        arr(2).Add("True")

        arr(3).Add("LearningAimRef")
        arr(3).Add("System.String")
        arr(3).Add("8")
        arr(3).Add("True")

        arr(4).Add("CourseCode")
        arr(4).Add("System.String")
        arr(4).Add("50")
        arr(4).Add("False")

        arr(5).Add("CompletionID")
        arr(5).Add("System.Int32")
        arr(5).Add("1")
        arr(5).Add("False")

        arr(6).Add("Grade")
        arr(6).Add("System.String")
        arr(6).Add("20")
        arr(6).Add("False")

        arr(7).Add("StartDate")
        arr(7).Add("System.DateTime")
        arr(7).Add("0")
        arr(7).Add("True")

        arr(8).Add("PlannedEndDate")
        arr(8).Add("System.DateTime")
        arr(8).Add("0")
        arr(8).Add("False")

        arr(9).Add("ActualEndDate")
        arr(9).Add("System.DateTime")
        arr(9).Add("0")
        arr(9).Add("False")

        arr(10).Add("UserDefinedString1")
        arr(10).Add("System.String")
        arr(10).Add("255")
        arr(10).Add("False")

        arr(11).Add("UserDefinedString2")
        arr(11).Add("System.String")
        arr(11).Add("255")
        arr(11).Add("False")

        arr(12).Add("UserDefinedString3")
        arr(12).Add("System.String")
        arr(12).Add("255")
        arr(12).Add("False")

        arr(13).Add("UserDefinedString4")
        arr(13).Add("System.String")
        arr(13).Add("255")
        arr(13).Add("False")

        arr(14).Add("UserDefinedNumber")
        arr(14).Add("System.Decimal")
        arr(14).Add("1")
        arr(14).Add("False")

        arr(15).Add("UserDefinedDate")
        arr(15).Add("System.DateTime")
        arr(15).Add("0")
        arr(15).Add("False")

        arr(16).Add("UserDefinedString5")
        arr(16).Add("System.String")
        arr(16).Add("255")
        arr(16).Add("False")

        arr(17).Add("UserDefinedString6")
        arr(17).Add("System.String")
        arr(17).Add("255")
        arr(17).Add("False")

        arr(18).Add("UserDefinedString7")
        arr(18).Add("System.String")
        arr(18).Add("255")
        arr(18).Add("False")

        arr(19).Add("UserDefinedString8")
        arr(19).Add("System.String")
        arr(19).Add("255")
        arr(19).Add("False")

        arr(20).Add("UserDefinedNumber2")
        arr(20).Add("System.Decimal")
        arr(20).Add("1")
        arr(20).Add("False")

        arr(21).Add("TeachingGroupCode")
        arr(21).Add("System.String")
        arr(21).Add("50")
        arr(21).Add("False")

        arr(22).Add("TeachingGroupTitle")
        arr(22).Add("System.String")
        arr(22).Add("255")
        arr(22).Add("False")

        arr(23).Add("OutcomeID")
        arr(23).Add("System.Int32")
        arr(23).Add("1")
        arr(23).Add("False")

        Return arr

    End Function

    Public ReadOnly Property QOECombinedImportColumnList As List(Of List(Of String))
        Get
            ' Each read returns a new seven-row combined QOE list.
            Return QOECombinedImportColumnArrayList()
        End Get
    End Property

    Private Function QOECombinedImportColumnArrayList() As List(Of List(Of String))
        ' This builds the combined QOE layout, the QOE columns with Grade widened to 50
        ' characters.
        Dim arr As New List(Of List(Of String))({New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String)
                                             })
        arr(0).Add("ID")
        arr(0).Add("System.Int32")
        arr(0).Add("0")
        arr(0).Add("True")

        arr(1).Add("AcademicYearID")
        arr(1).Add("System.String")
        arr(1).Add("5")
        arr(1).Add("True")

        arr(2).Add("StudentRef")
        arr(2).Add("System.String")
        arr(2).Add("20")
        arr(2).Add("True")

        arr(3).Add("LearningAimRef")
        arr(3).Add("System.String")
        arr(3).Add("8")
        arr(3).Add("True")

        arr(4).Add("Description")
        arr(4).Add("System.String")
        arr(4).Add("150")
        arr(4).Add("False")

        ' Grade allows 50 characters here against 20 in the other QOE layouts. A grade accepted by
        ' this layout may not fit the others.
        arr(5).Add("Grade")
        arr(5).Add("System.String")
        arr(5).Add("50")
        arr(5).Add("False")

        arr(6).Add("DateAwarded")
        arr(6).Add("System.DateTime")
        arr(6).Add("0")
        arr(6).Add("False")

        Return arr

    End Function
    Public ReadOnly Property DeltaStudentValueImportColumnList As List(Of List(Of String))
        Get
            ' Each read returns a new five-row delta student value list.
            Return DeltaStudentValueImportColumnArrayList()
        End Get
    End Property

    Private Function DeltaStudentValueImportColumnArrayList() As List(Of List(Of String))
        ' This builds the delta student value layout, 5 columns, all required. Value is a Decimal.
        Dim arr As New List(Of List(Of String))({New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String)
                                             })
        arr(0).Add("ID")
        arr(0).Add("System.Int32")
        arr(0).Add("0")
        arr(0).Add("True")

        arr(1).Add("AcademicYearID")
        arr(1).Add("System.String")
        arr(1).Add("5")
        arr(1).Add("True")

        arr(2).Add("StudentRef")
        arr(2).Add("System.String")
        arr(2).Add("20")
        arr(2).Add("True")

        arr(3).Add("DeltaCategoryName")
        arr(3).Add("System.String")
        arr(3).Add("50")
        ' DeltaCategoryName is a required string of up to 50 characters. The same row appears at
        ' index 4 in the delta enrolment information layout, one place later than here.
        arr(3).Add("True")

        arr(4).Add("Value")
        arr(4).Add("System.Decimal")
        ' Value is a required Decimal, so an empty cell does not meet this layout. A value such as
        ' 3.75 fits the type.
        arr(4).Add("1")
        arr(4).Add("True")

        Return arr

    End Function
    Public ReadOnly Property DeltaEnrolmentInformationImportColumnList As List(Of List(Of String))
        Get
            ' Each read returns a new seven-row list.
            Return DeltaEnrolmentInformationImportColumnArrayList()
        End Get
    End Property

    Private Function DeltaEnrolmentInformationImportColumnArrayList() As List(Of List(Of String))
        ' This builds the delta enrolment information layout, 7 columns. CourseCode and Value are
        ' optional here, although Value is required in the delta student value layout. Information
        ' allows up to 1500 characters.
        Dim arr As New List(Of List(Of String))({New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String)
                                             })
        arr(0).Add("ID")
        arr(0).Add("System.Int32")
        arr(0).Add("0")
        arr(0).Add("True")

        arr(1).Add("AcademicYearID")
        arr(1).Add("System.String")
        arr(1).Add("5")
        arr(1).Add("True")

        arr(2).Add("StudentRef")
        arr(2).Add("System.String")
        arr(2).Add("20")
        arr(2).Add("True")

        arr(3).Add("CourseCode")
        arr(3).Add("System.String")
        arr(3).Add("50")
        arr(3).Add("False")

        arr(4).Add("DeltaCategoryName")
        arr(4).Add("System.String")
        arr(4).Add("50")
        ' DeltaCategoryName is at index 4 here because CourseCode takes index 3. In the delta
        ' student value layout it sits at 3.
        arr(4).Add("True")

        arr(5).Add("Value")
        arr(5).Add("System.Decimal")
        arr(5).Add("1")
        arr(5).Add("False")

        arr(6).Add("Information")
        arr(6).Add("System.String")
        ' Information allows 1500 characters, the same as in the delta intervention layout.
        ' Integer.Parse("1500") gives 1500.
        arr(6).Add("1500")
        arr(6).Add("False")

        Return arr

    End Function
    Public ReadOnly Property DeltaStudentInterventionImportColumnList As List(Of List(Of String))
        Get
            ' Each read returns a new six-row intervention list.
            Return DeltaStudentInterventionImportColumnArrayList()
        End Get
    End Property

    Private Function DeltaStudentInterventionImportColumnArrayList() As List(Of List(Of String))
        ' This builds the delta student intervention layout, 6 columns. InterventionDate is
        ' required. CourseCode and Information are optional.
        Dim arr As New List(Of List(Of String))({New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String)
                                             })
        arr(0).Add("ID")
        arr(0).Add("System.Int32")
        arr(0).Add("0")
        arr(0).Add("True")

        arr(1).Add("AcademicYearID")
        arr(1).Add("System.String")
        arr(1).Add("5")
        arr(1).Add("True")

        arr(2).Add("StudentRef")
        arr(2).Add("System.String")
        arr(2).Add("20")
        arr(2).Add("True")

        arr(3).Add("CourseCode")
        arr(3).Add("System.String")
        arr(3).Add("50")
        arr(3).Add("False")

        arr(4).Add("InterventionDate")
        arr(4).Add("System.DateTime")
        ' The length entry here is 1, while every other DateTime row in the class uses 0. The type
        ' entry, not the length figure, is what marks this column as a date.
        arr(4).Add("1")
        arr(4).Add("True")

        arr(5).Add("Information")
        arr(5).Add("System.String")
        arr(5).Add("1500")
        arr(5).Add("False")

        Return arr

    End Function
    Public ReadOnly Property DeltaStudentInformationFlagImportColumnList As List(Of List(Of String))
        Get
            ' Each read returns a new 21-row flag list.
            Return DeltaStudentInformationFlagImportColumnArrayList()
        End Get
    End Property

    ''' <summary>
    ''' The student flag layout has 21 rows, indices 0 to 20. StudentFlagValue1 to 12 are Boolean.
    ''' StudentFlagValue13 to 18 are strings of up to 50 characters.
    ''' </summary>
    Private Function DeltaStudentInformationFlagImportColumnArrayList() As List(Of List(Of String))
        ' Twenty-one empty rows are pre-built for indices 0 to 20. Flag n sits at index n + 2, so
        ' StudentFlagValue1 is at 3 and StudentFlagValue18 is at 20.
        Dim arr As New List(Of List(Of String))({New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String),
                                                 New List(Of String)
                                             })
        arr(0).Add("ID")
        arr(0).Add("System.Int32")
        arr(0).Add("0")
        arr(0).Add("True")

        arr(1).Add("AcademicYearID")
        arr(1).Add("System.String")
        arr(1).Add("5")
        arr(1).Add("True")

        arr(2).Add("StudentRef")
        arr(2).Add("System.String")
        arr(2).Add("20")
        arr(2).Add("True")

        arr(3).Add("StudentFlagValue1")
        arr(3).Add("System.Boolean")
        ' Flags 1 to 12 are optional Booleans with length entry 1. A value must be True or False,
        ' in any letter case, to pass Boolean.Parse.
        arr(3).Add("1")
        arr(3).Add("False")

        arr(4).Add("StudentFlagValue2")
        arr(4).Add("System.Boolean")
        arr(4).Add("1")
        arr(4).Add("False")

        arr(5).Add("StudentFlagValue3")
        arr(5).Add("System.Boolean")
        arr(5).Add("1")
        arr(5).Add("False")

        arr(6).Add("StudentFlagValue4")
        arr(6).Add("System.Boolean")
        arr(6).Add("1")
        arr(6).Add("False")

        arr(7).Add("StudentFlagValue5")
        arr(7).Add("System.Boolean")
        arr(7).Add("1")
        arr(7).Add("False")

        arr(8).Add("StudentFlagValue6")
        arr(8).Add("System.Boolean")
        arr(8).Add("1")
        arr(8).Add("False")

        arr(9).Add("StudentFlagValue7")
        arr(9).Add("System.Boolean")
        arr(9).Add("1")
        arr(9).Add("False")

        arr(10).Add("StudentFlagValue8")
        arr(10).Add("System.Boolean")
        arr(10).Add("1")
        arr(10).Add("False")

        arr(11).Add("StudentFlagValue9")
        arr(11).Add("System.Boolean")
        arr(11).Add("1")
        arr(11).Add("False")

        arr(12).Add("StudentFlagValue10")
        arr(12).Add("System.Boolean")
        arr(12).Add("1")
        arr(12).Add("False")

        arr(13).Add("StudentFlagValue11")
        arr(13).Add("System.Boolean")
        arr(13).Add("1")
        arr(13).Add("False")

        arr(14).Add("StudentFlagValue12")
        arr(14).Add("System.Boolean")
        arr(14).Add("1")
        arr(14).Add("False")

        ' From this row on the type changes to String. The numeric suffix alone does not tell a
        ' reader which conversion to apply, so look up the type entry for each flag.
        arr(15).Add("StudentFlagValue13")
        arr(15).Add("System.String")
        ' Flags 13 to 18 are optional strings of up to 50 characters, so a value such as Y fits
        ' here even though Boolean.Parse would reject it.
        arr(15).Add("50")
        arr(15).Add("False")

        arr(16).Add("StudentFlagValue14")
        arr(16).Add("System.String")
        arr(16).Add("50")
        arr(16).Add("False")

        arr(17).Add("StudentFlagValue15")
        arr(17).Add("System.String")
        arr(17).Add("50")
        arr(17).Add("False")

        arr(18).Add("StudentFlagValue16")
        arr(18).Add("System.String")
        arr(18).Add("50")
        arr(18).Add("False")

        arr(19).Add("StudentFlagValue17")
        arr(19).Add("System.String")
        arr(19).Add("50")
        arr(19).Add("False")

        arr(20).Add("StudentFlagValue18")
        arr(20).Add("System.String")
        arr(20).Add("50")
        arr(20).Add("False")

        ' The result has 21 rows, 3 leading columns plus 18 flags.
        Return arr

    End Function
    Public ReadOnly Property StudentAttendanceByRegisterImportColumnList As List(Of List(Of String))
        Get
            ' Each read returns a new 11-row attendance-by-register list.
            Return StudentAttendanceByRegisterImportColumnArrayList()
        End Get
    End Property

    Private Function StudentAttendanceByRegisterImportColumnArrayList() As List(Of List(Of String))
        ' This builds the attendance-by-register layout. The loop adds 11 rows, because 0 To 10 is
        ' inclusive.
        Dim arr As New List(Of List(Of String))()
        ' As elsewhere, each pass adds a separate inner list, so each index owns its own row.
        For f = 0 To 10
            arr.Add(New List(Of String))
        Next
        arr(0).Add("ID")
        arr(0).Add("System.Int32")
        arr(0).Add("0")
        arr(0).Add("True")

        arr(1).Add("AcademicYearID")
        arr(1).Add("System.String")
        arr(1).Add("5")
        arr(1).Add("True")

        arr(2).Add("StudentRef")
        arr(2).Add("System.String")
        arr(2).Add("20")
        arr(2).Add("True")

        ' RegisterDescription is required and allows 255 characters. It is the only required
        ' column after StudentRef.
        arr(3).Add("RegisterDescription")
        arr(3).Add("System.String")
        arr(3).Add("255")
        arr(3).Add("True")

        ' The attendance counts are Int32. Only RecentAttendancePercent is Decimal.
        arr(4).Add("PossibleAttendance")
        arr(4).Add("System.Int32")
        ' PossibleAttendance, NumAttended, NumAuthorisedAbsence and NumLate are optional Int32
        ' values with length entry 0. A count such as 120 fits, and a value such as 12.5 does not
        ' fit the type.
        arr(4).Add("0")
        arr(4).Add("False")

        arr(5).Add("NumAttended")
        arr(5).Add("System.Int32")
        arr(5).Add("0")
        arr(5).Add("False")

        arr(6).Add("NumAuthorisedAbsence")
        arr(6).Add("System.Int32")
        arr(6).Add("0")
        arr(6).Add("False")

        arr(7).Add("NumLate")
        arr(7).Add("System.Int32")
        arr(7).Add("0")
        arr(7).Add("False")

        arr(8).Add("RecentAttendancePercent")
        arr(8).Add("System.Decimal")
        ' RecentAttendancePercent is a Decimal, so a value such as 93.5 fits where an Int32 would
        ' not.
        arr(8).Add("1")
        arr(8).Add("False")

        arr(9).Add("LastAttendedDate")
        arr(9).Add("System.DateTime")
        ' LastAttendedDate and LastExpectedDate are optional DateTimes and close both attendance
        ' layouts, at 9 and 10 here and at 6 and 7 in the attendance-by-course layout.
        arr(9).Add("0")
        arr(9).Add("False")

        arr(10).Add("LastExpectedDate")
        arr(10).Add("System.DateTime")
        arr(10).Add("0")
        arr(10).Add("False")

        Return arr

    End Function
    Public ReadOnly Property StudentAttendanceByCourseCodeImportColumnList As List(Of List(Of String))
        Get
            ' Each read returns a new eight-row attendance-by-course list.
            Return StudentAttendanceByCourseCodeImportColumnArrayList()
        End Get
    End Property

    Private Function StudentAttendanceByCourseCodeImportColumnArrayList() As List(Of List(Of String))
        ' This builds the attendance-by-course layout. The loop adds 8 rows, because 0 To 7 is
        ' inclusive. CourseCode is required here.
        Dim arr As New List(Of List(Of String))()
        ' The loop's upper bound of 7 matches the highest index used below, arr(7).
        For f = 0 To 7
            arr.Add(New List(Of String))
        Next
        arr(0).Add("ID")
        arr(0).Add("System.Int32")
        arr(0).Add("0")
        arr(0).Add("True")

        arr(1).Add("AcademicYearID")
        arr(1).Add("System.String")
        arr(1).Add("5")
        arr(1).Add("True")

        arr(2).Add("StudentRef")
        arr(2).Add("System.String")
        arr(2).Add("20")
        arr(2).Add("True")

        arr(3).Add("CourseCode")
        arr(3).Add("System.String")
        arr(3).Add("50")
        arr(3).Add("True")

        arr(4).Add("AverageAttendance")
        ' AverageAttendance and AveragePunctuality are optional Decimals with length entry 1, so
        ' values such as 88.25 fit.
        arr(4).Add("System.Decimal")
        arr(4).Add("1")
        arr(4).Add("False")

        arr(5).Add("AveragePunctuality")
        arr(5).Add("System.Decimal")
        arr(5).Add("1")
        arr(5).Add("False")

        arr(6).Add("LastAttendedDate")
        arr(6).Add("System.DateTime")
        arr(6).Add("0")
        arr(6).Add("False")

        arr(7).Add("LastExpectedDate")
        arr(7).Add("System.DateTime")
        arr(7).Add("0")
        arr(7).Add("False")

        Return arr

    End Function
    Public ReadOnly Property StudentImageImportColumnList As List(Of List(Of String))
        Get
            ' Each read returns a new four-row student image list.
            Return StudentImageImportColumnArrayList()
        End Get
    End Property

    Private Function StudentImageImportColumnArrayList() As List(Of List(Of String))
        ' This builds the student image layout. The loop adds 4 rows, because 0 To 3 is inclusive.
        Dim arr As New List(Of List(Of String))()
        ' The loop's upper bound of 3 matches the last row used below, arr(3).
        For f = 0 To 3
            arr.Add(New List(Of String))
        Next
        arr(0).Add("ID")
        arr(0).Add("System.Int32")
        arr(0).Add("0")
        arr(0).Add("True")

        arr(1).Add("AcademicYearID")
        arr(1).Add("System.String")
        arr(1).Add("5")
        arr(1).Add("True")

        arr(2).Add("StudentRef")
        arr(2).Add("System.String")
        arr(2).Add("20")
        arr(2).Add("True")

        ' StudentImage is an optional string of up to 5000 characters, the longest limit in any
        ' layout.
        arr(3).Add("StudentImage")
        arr(3).Add("System.String")
        ' Integer.Parse("5000") gives 5000, so a value of 5001 characters exceeds the limit.
        arr(3).Add("5000")
        arr(3).Add("False")

        Return arr

    End Function

    ''' <summary>
    ''' Unit (Import ID 31), qualification unit (32) and Ofqual certification end date (33) layouts,
    ''' in the same four-string row form as the lists above.
    ''' </summary>
    Public ReadOnly Property UnitImportColumnList As List(Of List(Of String))
        Get
            ' The rows come from collection initializers, so the list size follows from the items
            ' written and there are no pre-built rows to keep in step. This layout, like the next
            ' two and the staff user layout, has no AcademicYearID, so index 1 holds UnitRef here.
            Return New List(Of List(Of String)) From {
                New List(Of String) From {"ID", "System.Int32", "0", "True"},
                New List(Of String) From {"UnitRef", "System.String", "20", "True"},
                New List(Of String) From {"UnitTitle", "System.String", "255", "True"}}
        End Get
    End Property

    Public ReadOnly Property QualificationUnitImportColumnList As List(Of List(Of String))
        Get
            ' UnitRef keeps its 20-character limit and required flag from the unit layout, and
            ' LearningAimRef keeps its 8 and True from the other layouts. Index 1 here is
            ' LearningAimRef and index 2 is UnitRef.
            Return New List(Of List(Of String)) From {
                New List(Of String) From {"ID", "System.Int32", "0", "True"},
                New List(Of String) From {"LearningAimRef", "System.String", "8", "True"},
                New List(Of String) From {"UnitRef", "System.String", "20", "True"}}
        End Get
    End Property

    Public ReadOnly Property QualificationExpiryImportColumnList As List(Of List(Of String))
        Get
            ' CertificationEndDate is a required DateTime with length entry 0, so a row without it
            ' does not meet this layout. Each of these three properties builds its new list
            ' directly in the getter, with no private builder behind it.
            Return New List(Of List(Of String)) From {
                New List(Of String) From {"ID", "System.Int32", "0", "True"},
                New List(Of String) From {"LearningAimRef", "System.String", "8", "True"},
                New List(Of String) From {"CertificationEndDate", "System.DateTime", "0", "True"}}
        End Get
    End Property

End Class
