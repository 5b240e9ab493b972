' Supplies column layouts for displayed data, each as an outer list of columns in which every
' column is a list of five strings: name, width, lowercase type name, header and a "True" or
' "False" visibility flag. Each public read-only property delegates to a private builder that
' creates a new outer list, pre-sizes it with one empty inner list per column, then fills each
' inner list by index. The position of an inner list is its column order, and every builder shown
' puts a hidden int32 ID column at index 0. Builders allocate new lists on every call and share no
' state, so they can be called in any order. Callers can also edit a returned list without
' affecting later reads.
Partial Public Class DataSourceColumnSpecification


    ''' <summary>
    ''' Builds eight columns: the hidden ID, then academic year, qualification code, qualification
    ''' code name, size, size equivalence, average points and average grade. The layout follows the
    ''' same five-string pattern as the builders exposed through properties.
    ''' </summary>
    Private Function vLearningAim_CA_National_EstActColumnArrayList() As List(Of List(Of String))
        Dim returnListOfList As New List(Of List(Of String))()
        ' The For bound is inclusive, so 0 To 7 adds eight empty inner lists at indices 0 to 7.
        ' Adding a ninth column means raising the bound to 8, or the first Item(8).Add below
        ' throws ArgumentOutOfRangeException.
        For i = 0 To 7
            returnListOfList.Add(New List(Of String))
        Next

        ' Every inner list gets exactly five Adds, in the order name, width, type, header,
        ' visible. Reading by position shifts or loses a value if any Add is dropped or reordered.
        returnListOfList.Item(0).Add("ID")
        returnListOfList.Item(0).Add("1")
        ' Type names are written in lowercase here, although the property comments list them
        ' capitalised. New entries should use the same lowercase spelling as the rest of these
        ' builders so all entries are written alike.
        returnListOfList.Item(0).Add("system.int32")
        returnListOfList.Item(0).Add("ID")
        ' The visibility flag is the text "False" or "True", not a Boolean value. ID is always
        ' kept hidden with a nominal width of "1".
        returnListOfList.Item(0).Add("False")


        ' Academic year is a string column of width 8 here. That is narrower than the width 10
        ' used in the scope layouts and the 15 used in the student-aim layouts for the same column
        ' name.
        returnListOfList.Item(1).Add("AcademicYearID")
        returnListOfList.Item(1).Add("8")
        returnListOfList.Item(1).Add("system.string")
        returnListOfList.Item(1).Add("Academic Year ID")
        returnListOfList.Item(1).Add("True")

        ' The qualification code is 12 wide and its name 25 wide. These are the only widths of 12
        ' and 25 in this builder; the rest are 8 or 10.
        returnListOfList.Item(2).Add("CA_QualificationCode")
        returnListOfList.Item(2).Add("12")
        returnListOfList.Item(2).Add("system.string")
        returnListOfList.Item(2).Add("Qualification Code")
        returnListOfList.Item(2).Add("True")

        returnListOfList.Item(3).Add("QualificationCodeName")
        returnListOfList.Item(3).Add("25")
        returnListOfList.Item(3).Add("system.string")
        returnListOfList.Item(3).Add("Qualification Code Name")
        returnListOfList.Item(3).Add("True")

        ' Size is typed decimal, while SizeEquivalence at index 5 is a string, so the two columns
        ' expect different underlying types despite their similar names.
        returnListOfList.Item(4).Add("Size")
        returnListOfList.Item(4).Add("8")
        returnListOfList.Item(4).Add("system.decimal")
        returnListOfList.Item(4).Add("Size")
        returnListOfList.Item(4).Add("True")

        returnListOfList.Item(5).Add("SizeEquivalence")
        returnListOfList.Item(5).Add("10")
        returnListOfList.Item(5).Add("system.string")
        ' The header "Equiv" is much shorter than the column name. The header is the displayed
        ' text and is set separately from the name, so either can change without touching the
        ' other.
        returnListOfList.Item(5).Add("Equiv")
        returnListOfList.Item(5).Add("True")

        ' Average points is numeric (decimal), while the matching average grade at index 7 is
        ' text.
        returnListOfList.Item(6).Add("AvgPoints")
        returnListOfList.Item(6).Add("10")
        returnListOfList.Item(6).Add("system.decimal")
        returnListOfList.Item(6).Add("Avg Points")
        returnListOfList.Item(6).Add("True")

        returnListOfList.Item(7).Add("AvgGrade")
        returnListOfList.Item(7).Add("10")
        returnListOfList.Item(7).Add("system.string")
        returnListOfList.Item(7).Add("Avg Grade")
        returnListOfList.Item(7).Add("True")


        ' Returns the filled list: eight inner lists of five strings each, in column order.
        Return returnListOfList
    End Function

    ''' <summary>
    ''' Read-only entry point for the qualification-type grade layout. Each read calls the builder
    ''' below, so it returns a new three-column list every time rather than a shared one.
    ''' </summary>
    Public ReadOnly Property vCA_QualTypeGradeColumnList() As List(Of List(Of String))
        'The outer List cosists of a list of Columns 
        'Each Column consists of a List(Of String) containing the following:
        '[0] - Column Name
        '[1] - Column Width
        '[2] - Column Data Type (i.e. the data type of the underlying data). This can be:
        ' - System.Boolean
        ' - System.Char
        ' - System.SByte
        ' - System.Int16
        ' - System.Int32
        ' - System.Int64
        ' - System.Byte
        ' - System.UInt16 
        ' - System.UInt32
        ' - System.UInt64
        ' - System.Single
        ' - System.Double
        ' - System.Decimal
        ' - System.DateTime
        ' - System.String
        '[3] - Column Header (i.e. what is displayed to the user) - This can be set to a Bank if it is not to be displayed 
        '[4] - Is Column Visible

        'IF THIS PROCEDURE IS CHANGED THEN YOU MUST ALSO MAKE THE SAME CHANGE TO THE FUNCTION vCA_QualTypeGradeColumnArrayList()
        Get
            Return vCA_QualTypeGradeColumnArrayList()
        End Get
    End Property

    ''' <summary>
    ''' Builds three columns: the hidden ID, a visible Grade text column and a hidden GradeNo
    ''' integer.
    ''' </summary>
    Private Function vCA_QualTypeGradeColumnArrayList() As List(Of List(Of String))
        ' The collection initializer creates exactly three empty inner lists. That count must
        ' equal the highest Item index used below plus one, here 2 + 1 = 3.
        Dim returnListOfList As New List(Of List(Of String)) From {
            New List(Of String),
            New List(Of String),
            New List(Of String)
        }

        returnListOfList.Item(0).Add("ID")
        returnListOfList.Item(0).Add("1")
        returnListOfList.Item(0).Add("system.int32")
        returnListOfList.Item(0).Add("ID")
        returnListOfList.Item(0).Add("False")

        ' Grade is the only visible column in this layout, so it is the only one a user sees.
        returnListOfList.Item(1).Add("Grade")
        returnListOfList.Item(1).Add("10")
        returnListOfList.Item(1).Add("system.string")
        returnListOfList.Item(1).Add("Grade")
        returnListOfList.Item(1).Add("True")

        ' GradeNo is an int32 kept hidden, so it travels with the data but is not shown. The same
        ' name, type and visibility appear in both other grade layouts.
        returnListOfList.Item(2).Add("GradeNo")
        returnListOfList.Item(2).Add("10")
        returnListOfList.Item(2).Add("system.int32")
        returnListOfList.Item(2).Add("GradeNo")
        returnListOfList.Item(2).Add("False")

        Return returnListOfList
    End Function


    ''' <summary>
    ''' Exposes the nine-column learning aim scope layout by calling its builder on each read, so
    ''' each caller gets its own lists.
    ''' </summary>
    Public ReadOnly Property vLearningAim_ScopeColumnList() As List(Of List(Of String))
        'The outer List cosists of a list of Columns 
        'Each Column consists of a List(Of String) containing the following:
        '[0] - Column Name
        '[1] - Column Width
        '[2] - Column Data Type (i.e. the data type of the underlying data). This can be:
        ' - System.Boolean
        ' - System.Char
        ' - System.SByte
        ' - System.Int16
        ' - System.Int32
        ' - System.Int64
        ' - System.Byte
        ' - System.UInt16 
        ' - System.UInt32
        ' - System.UInt64
        ' - System.Single
        ' - System.Double
        ' - System.Decimal
        ' - System.DateTime
        ' - System.String
        '[3] - Column Header (i.e. what is displayed to the user) - This can be set to a Bank if it is not to be displayed 
        '[4] - Is Column Visible

        'IF THIS PROCEDURE IS CHANGED THEN YOU MUST ALSO MAKE THE SAME CHANGE TO THE FUNCTION vLearningAim_ScopeColumnArrayList()
        Get
            Return vLearningAim_ScopeColumnArrayList()
        End Get
    End Property

    ''' <summary>
    ''' Builds nine columns: the hidden ID, then academic year, learning aim reference and title,
    ''' NVQ level, code, name, type and awarding body code. All nine are typed string and all but ID
    ''' are visible.
    ''' </summary>
    Private Function vLearningAim_ScopeColumnArrayList() As List(Of List(Of String))
        ' Nine New List entries give indices 0 to 8. Inserting a column in the middle means adding
        ' an entry here and shifting every later Item index by one.
        Dim returnListOfList As New List(Of List(Of String)) From {
            New List(Of String),
            New List(Of String),
            New List(Of String),
            New List(Of String),
            New List(Of String),
            New List(Of String),
            New List(Of String),
            New List(Of String),
            New List(Of String)
        }

        returnListOfList.Item(0).Add("ID")
        returnListOfList.Item(0).Add("1")
        returnListOfList.Item(0).Add("system.int32")
        returnListOfList.Item(0).Add("ID")
        returnListOfList.Item(0).Add("False")

        ' The academic year here is 10 wide, the same as in the academic-year-only layout that
        ' follows.
        returnListOfList.Item(1).Add("AcademicYearID")
        returnListOfList.Item(1).Add("10")
        returnListOfList.Item(1).Add("system.string")
        returnListOfList.Item(1).Add("Academic Year ID")
        returnListOfList.Item(1).Add("True")

        ' LearningAimRef and LearningAimRefTitle use their column names unchanged as headers,
        ' unlike the spaced "Academic Year ID" header above.
        returnListOfList.Item(2).Add("LearningAimRef")
        returnListOfList.Item(2).Add("10")
        returnListOfList.Item(2).Add("system.string")
        returnListOfList.Item(2).Add("LearningAimRef")
        returnListOfList.Item(2).Add("True")

        returnListOfList.Item(3).Add("LearningAimRefTitle")
        returnListOfList.Item(3).Add("20")
        returnListOfList.Item(3).Add("system.string")
        returnListOfList.Item(3).Add("LearningAimRefTitle")
        returnListOfList.Item(3).Add("True")

        returnListOfList.Item(4).Add("NVQLevel")
        returnListOfList.Item(4).Add("10")
        returnListOfList.Item(4).Add("system.string")
        returnListOfList.Item(4).Add("NVQ Level")
        returnListOfList.Item(4).Add("True")

        ' Code, Name, Type and AwardBodyCode all take width 20, the widest in this layout
        ' alongside the title.
        returnListOfList.Item(5).Add("Code")
        returnListOfList.Item(5).Add("20")
        returnListOfList.Item(5).Add("system.string")
        returnListOfList.Item(5).Add("Code")
        returnListOfList.Item(5).Add("True")

        returnListOfList.Item(6).Add("Name")
        returnListOfList.Item(6).Add("20")
        returnListOfList.Item(6).Add("system.string")
        returnListOfList.Item(6).Add("Name")
        returnListOfList.Item(6).Add("True")

        returnListOfList.Item(7).Add("Type")
        returnListOfList.Item(7).Add("20")
        returnListOfList.Item(7).Add("system.string")
        returnListOfList.Item(7).Add("Type")
        returnListOfList.Item(7).Add("True")

        returnListOfList.Item(8).Add("AwardBodyCode")
        returnListOfList.Item(8).Add("20")
        returnListOfList.Item(8).Add("system.string")
        returnListOfList.Item(8).Add("Award Body Code")
        returnListOfList.Item(8).Add("True")

        Return returnListOfList
    End Function

    ''' <summary>
    ''' Exposes a two-column layout holding only the hidden ID and the academic year. It is a prefix
    ''' of the scope layout above, with identical entries at indices 0 and 1.
    ''' </summary>
    Public ReadOnly Property vLearningAim_ScopeAcYearOnlyColumnList() As List(Of List(Of String))
        'The outer List cosists of a list of Columns 
        'Each Column consists of a List(Of String) containing the following:
        '[0] - Column Name
        '[1] - Column Width
        '[2] - Column Data Type (i.e. the data type of the underlying data). This can be:
        ' - System.Boolean
        ' - System.Char
        ' - System.SByte
        ' - System.Int16
        ' - System.Int32
        ' - System.Int64
        ' - System.Byte
        ' - System.UInt16 
        ' - System.UInt32
        ' - System.UInt64
        ' - System.Single
        ' - System.Double
        ' - System.Decimal
        ' - System.DateTime
        ' - System.String
        '[3] - Column Header (i.e. what is displayed to the user) - This can be set to a Bank if it is not to be displayed 
        '[4] - Is Column Visible

        'IF THIS PROCEDURE IS CHANGED THEN YOU MUST ALSO MAKE THE SAME CHANGE TO THE FUNCTION vLearningAim_ScopeAcYearOnlyColumnArrayList()
        Get
            Return vLearningAim_ScopeAcYearOnlyColumnArrayList()
        End Get
    End Property


    ''' <summary>
    ''' Builds the two-column academic-year-only layout. Its first two entries match indices 0 and 1
    ''' of vLearningAim_ScopeColumnArrayList, so a width or header change to one should be mirrored
    ''' in the other.
    ''' </summary>
    Private Function vLearningAim_ScopeAcYearOnlyColumnArrayList() As List(Of List(Of String))
        ' Two initializer entries give indices 0 and 1; any third column needs a third entry here.
        Dim returnListOfList As New List(Of List(Of String)) From {
            New List(Of String),
            New List(Of String)
        }

        returnListOfList.Item(0).Add("ID")
        returnListOfList.Item(0).Add("1")
        returnListOfList.Item(0).Add("system.int32")
        returnListOfList.Item(0).Add("ID")
        returnListOfList.Item(0).Add("False")

        returnListOfList.Item(1).Add("AcademicYearID")
        returnListOfList.Item(1).Add("10")
        returnListOfList.Item(1).Add("system.string")
        returnListOfList.Item(1).Add("Academic Year ID")
        returnListOfList.Item(1).Add("True")

        Return returnListOfList
    End Function


    ''' <summary>
    ''' Exposes the six-column qualification type layout, built anew by its builder on each read.
    ''' </summary>
    Public ReadOnly Property CA_QualTypeColumnList() As List(Of List(Of String))
        'The outer List cosists of a list of Columns 
        'Each Column consists of a List(Of String) containing the following:
        '[0] - Column Name
        '[1] - Column Width
        '[2] - Column Data Type (i.e. the data type of the underlying data). This can be:
        ' - System.Boolean
        ' - System.Char
        ' - System.SByte
        ' - System.Int16
        ' - System.Int32
        ' - System.Int64
        ' - System.Byte
        ' - System.UInt16 
        ' - System.UInt32
        ' - System.UInt64
        ' - System.Single
        ' - System.Double
        ' - System.Decimal
        ' - System.DateTime
        ' - System.String
        '[3] - Column Header (i.e. what is displayed to the user) - This can be set to a Bank if it is not to be displayed 
        '[4] - Is Column Visible

        'IF THIS PROCEDURE IS CHANGED THEN YOU MUST ALSO MAKE THE SAME CHANGE TO THE FUNCTION CA_QualTypeColumnArrayList()
        Get
            Return CA_QualTypeColumnArrayList()
        End Get
    End Property

    ''' <summary>
    ''' Builds six columns: the hidden ID, then code, description and size equivalence as strings,
    ''' then size and grade boundary inflation as decimals. All headers equal the column names.
    ''' </summary>
    Private Function CA_QualTypeColumnArrayList() As List(Of List(Of String))
        ' Six initializer entries give indices 0 to 5, matching the last Item(5) below.
        Dim returnListOfList As New List(Of List(Of String)) From {
            New List(Of String),
            New List(Of String),
            New List(Of String),
            New List(Of String),
            New List(Of String),
            New List(Of String)
        }

        returnListOfList.Item(0).Add("ID")
        returnListOfList.Item(0).Add("1")
        returnListOfList.Item(0).Add("system.int32")
        returnListOfList.Item(0).Add("ID")
        returnListOfList.Item(0).Add("False")

        ' The first four data columns share names, widths and types with indices 1 to 4 of
        ' vCA_QualType_Grade_ReferenceColumnArrayList. Only the headers differ: here they are
        ' unspaced.
        returnListOfList.Item(1).Add("QualTypeCode")
        returnListOfList.Item(1).Add("10")
        returnListOfList.Item(1).Add("system.string")
        returnListOfList.Item(1).Add("QualTypeCode")
        returnListOfList.Item(1).Add("True")

        returnListOfList.Item(2).Add("QualTypeDescription")
        returnListOfList.Item(2).Add("10")
        returnListOfList.Item(2).Add("system.string")
        returnListOfList.Item(2).Add("QualTypeDescription")
        returnListOfList.Item(2).Add("True")

        returnListOfList.Item(3).Add("SizeEquivalence")
        returnListOfList.Item(3).Add("10")
        returnListOfList.Item(3).Add("system.string")
        returnListOfList.Item(3).Add("SizeEquivalence")
        returnListOfList.Item(3).Add("True")

        ' Size and GradeBoundaryInflation are the numeric columns here, both decimal and both 10
        ' wide.
        returnListOfList.Item(4).Add("Size")
        returnListOfList.Item(4).Add("10")
        returnListOfList.Item(4).Add("system.decimal")
        returnListOfList.Item(4).Add("Size")
        returnListOfList.Item(4).Add("True")

        ' GradeBoundaryInflation has no counterpart in the grade reference layout, which otherwise
        ' repeats this layout's columns before adding per-grade ones.
        returnListOfList.Item(5).Add("GradeBoundaryInflation")
        returnListOfList.Item(5).Add("10")
        returnListOfList.Item(5).Add("system.decimal")
        returnListOfList.Item(5).Add("GradeBoundaryInflation")
        returnListOfList.Item(5).Add("True")

        Return returnListOfList
    End Function

    ''' <summary>
    ''' Exposes the eleven-column grade reference layout, which combines qualification type fields
    ''' with per-grade fields.
    ''' </summary>
    Public ReadOnly Property vCA_QualType_Grade_ReferenceColumnList() As List(Of List(Of String))
        'The outer List cosists of a list of Columns 
        'Each Column consists of a List(Of String) containing the following:
        '[0] - Column Name
        '[1] - Column Width
        '[2] - Column Data Type (i.e. the data type of the underlying data). This can be:
        ' - System.Boolean
        ' - System.Char
        ' - System.SByte
        ' - System.Int16
        ' - System.Int32
        ' - System.Int64
        ' - System.Byte
        ' - System.UInt16 
        ' - System.UInt32
        ' - System.UInt64
        ' - System.Single
        ' - System.Double
        ' - System.Decimal
        ' - System.DateTime
        ' - System.String
        '[3] - Column Header (i.e. what is displayed to the user) - This can be set to a Bank if it is not to be displayed 
        '[4] - Is Column Visible

        'IF THIS PROCEDURE IS CHANGED THEN YOU MUST ALSO MAKE THE SAME CHANGE TO THE FUNCTION vCA_QualType_Grade_ReferenceColumnArrayList()
        Get
            Return vCA_QualType_Grade_ReferenceColumnArrayList()
        End Get
    End Property

    ''' <summary>
    ''' Builds eleven columns: the hidden ID, qualification type code, description, size equivalence
    ''' and size, then grade, two alternative grades, points, a hidden GradeNo and L2 points. Every
    ''' width except ID's is 10.
    ''' </summary>
    Private Function vCA_QualType_Grade_ReferenceColumnArrayList() As List(Of List(Of String))
        Dim returnListOfList As New List(Of List(Of String))
        ' 0 To 10 inclusive yields eleven inner lists, matching the highest index used below,
        ' Item(10) for CAL2Points.
        For i = 0 To 10
            returnListOfList.Add(New List(Of String))
        Next

        returnListOfList.Item(0).Add("ID")
        returnListOfList.Item(0).Add("1")
        returnListOfList.Item(0).Add("system.int32")
        returnListOfList.Item(0).Add("ID")
        returnListOfList.Item(0).Add("False")

        ' Headers from here on are spaced, for example "Qual Type Code", while the same columns in
        ' CA_QualTypeColumnArrayList use the raw names.
        returnListOfList.Item(1).Add("QualTypeCode")
        returnListOfList.Item(1).Add("10")
        returnListOfList.Item(1).Add("system.string")
        returnListOfList.Item(1).Add("Qual Type Code")
        returnListOfList.Item(1).Add("True")

        returnListOfList.Item(2).Add("QualTypeDescription")
        returnListOfList.Item(2).Add("10")
        returnListOfList.Item(2).Add("system.string")
        returnListOfList.Item(2).Add("Qual Type Description")
        returnListOfList.Item(2).Add("True")

        returnListOfList.Item(3).Add("SizeEquivalence")
        returnListOfList.Item(3).Add("10")
        returnListOfList.Item(3).Add("system.string")
        returnListOfList.Item(3).Add("Size Equivalence")
        returnListOfList.Item(3).Add("True")

        returnListOfList.Item(4).Add("Size")
        returnListOfList.Item(4).Add("10")
        returnListOfList.Item(4).Add("system.decimal")
        returnListOfList.Item(4).Add("Size")
        returnListOfList.Item(4).Add("True")

        returnListOfList.Item(5).Add("Grade")
        returnListOfList.Item(5).Add("10")
        returnListOfList.Item(5).Add("system.string")
        returnListOfList.Item(5).Add("Grade")
        returnListOfList.Item(5).Add("True")


        ' AltGrade and AltGrade2 are separate string columns with their own headers. Adding a
        ' third alternative would need a new index and a raised loop bound.
        returnListOfList.Item(6).Add("AltGrade")
        returnListOfList.Item(6).Add("10")
        returnListOfList.Item(6).Add("system.string")
        returnListOfList.Item(6).Add("Alternative Grade")
        returnListOfList.Item(6).Add("True")

        returnListOfList.Item(7).Add("AltGrade2")
        returnListOfList.Item(7).Add("10")
        returnListOfList.Item(7).Add("system.string")
        returnListOfList.Item(7).Add("Alternative Grade 2")
        returnListOfList.Item(7).Add("True")

        ' Points and CAL2Points at index 10 are distinct decimal columns, displayed as "Points"
        ' and "L2 Points".
        returnListOfList.Item(8).Add("Points")
        returnListOfList.Item(8).Add("10")
        returnListOfList.Item(8).Add("system.decimal")
        returnListOfList.Item(8).Add("Points")
        returnListOfList.Item(8).Add("True")

        ' GradeNo stays hidden here, as in the other two grade layouts. Since it is int32 in all
        ' three, a consumer gets the same type whichever grade layout it uses.
        returnListOfList.Item(9).Add("GradeNo")
        returnListOfList.Item(9).Add("10")
        returnListOfList.Item(9).Add("system.int32")
        returnListOfList.Item(9).Add("GradeNo")
        returnListOfList.Item(9).Add("False")

        returnListOfList.Item(10).Add("CAL2Points")
        returnListOfList.Item(10).Add("10")
        returnListOfList.Item(10).Add("system.decimal")
        returnListOfList.Item(10).Add("L2 Points")
        returnListOfList.Item(10).Add("True")

        Return returnListOfList
    End Function


    ''' <summary>
    ''' Exposes a six-column grade points layout that keeps grade, points and L2 points but not the
    ''' qualification type code, description or size fields.
    ''' </summary>
    Public ReadOnly Property vCA_QualType_Grade_GradePointsOnly_ReferenceColumnList() As List(Of List(Of String))
        'The outer List cosists of a list of Columns 
        'Each Column consists of a List(Of String) containing the following:
        '[0] - Column Name
        '[1] - Column Width
        '[2] - Column Data Type (i.e. the data type of the underlying data). This can be:
        ' - System.Boolean
        ' - System.Char
        ' - System.SByte
        ' - System.Int16
        ' - System.Int32
        ' - System.Int64
        ' - System.Byte
        ' - System.UInt16 
        ' - System.UInt32
        ' - System.UInt64
        ' - System.Single
        ' - System.Double
        ' - System.Decimal
        ' - System.DateTime
        ' - System.String
        '[3] - Column Header (i.e. what is displayed to the user) - This can be set to a Bank if it is not to be displayed 
        '[4] - Is Column Visible

        'IF THIS PROCEDURE IS CHANGED THEN YOU MUST ALSO MAKE THE SAME CHANGE TO THE FUNCTION vCA_QualType_Grade_GradePointsOnly_ReferenceColumnArrayList()
        Get
            Return vCA_QualType_Grade_GradePointsOnly_ReferenceColumnArrayList()
        End Get
    End Property


    ''' <summary>
    ''' Builds six columns: the hidden ID, a hidden qualification type ID, grade, points, a hidden
    ''' GradeNo and L2 points. Three of the six are hidden, so only grade, points and L2 points
    ''' display.
    ''' </summary>
    Private Function vCA_QualType_Grade_GradePointsOnly_ReferenceColumnArrayList() As List(Of List(Of String))

        ' Six initializer entries give indices 0 to 5, matching Item(5) for CAL2Points.
        Dim returnListOfList As New List(Of List(Of String)) From {
            New List(Of String),
            New List(Of String),
            New List(Of String),
            New List(Of String),
            New List(Of String),
            New List(Of String)
        }

        returnListOfList.Item(0).Add("ID")
        returnListOfList.Item(0).Add("1")
        returnListOfList.Item(0).Add("system.int32")
        returnListOfList.Item(0).Add("ID")
        returnListOfList.Item(0).Add("False")

        ' CA_QualTypeID is declared as a string rather than int32 like the ID column, and it is
        ' hidden, so its header "Qual Type ID" never appears.
        returnListOfList.Item(1).Add("CA_QualTypeID")
        returnListOfList.Item(1).Add("10")
        returnListOfList.Item(1).Add("system.string")
        returnListOfList.Item(1).Add("Qual Type ID")
        returnListOfList.Item(1).Add("False")

        returnListOfList.Item(2).Add("Grade")
        returnListOfList.Item(2).Add("10")
        returnListOfList.Item(2).Add("system.string")
        returnListOfList.Item(2).Add("Grade")
        returnListOfList.Item(2).Add("True")

        returnListOfList.Item(3).Add("Points")
        returnListOfList.Item(3).Add("10")
        returnListOfList.Item(3).Add("system.decimal")
        returnListOfList.Item(3).Add("Points")
        returnListOfList.Item(3).Add("True")

        returnListOfList.Item(4).Add("GradeNo")
        returnListOfList.Item(4).Add("10")
        returnListOfList.Item(4).Add("system.int32")
        returnListOfList.Item(4).Add("GradeNo")
        returnListOfList.Item(4).Add("False")

        ' CAL2Points keeps the same name, type and "L2 Points" header as index 10 of the grade
        ' reference layout, so both grade layouts show L2 points the same way.
        returnListOfList.Item(5).Add("CAL2Points")
        returnListOfList.Item(5).Add("10")
        returnListOfList.Item(5).Add("system.decimal")
        returnListOfList.Item(5).Add("L2 Points")
        returnListOfList.Item(5).Add("True")

        Return returnListOfList
    End Function


    ''' <summary>
    ''' Exposes the nineteen-column tech level layout, whose rows carry a learner's name, gender,
    ''' birth date and age with qualification, result and points columns.
    ''' </summary>
    Public ReadOnly Property vKS5Aim_TechLevelColumnList() As List(Of List(Of String))

        'IF THIS PROCEDURE IS CHANGED THEN YOU MUST ALSO MAKE THE SAME CHANGE TO THE FUNCTION vKS5Aim_TechLevelColumnArrayList()
        Get
            Return vKS5Aim_TechLevelColumnArrayList()
        End Get
    End Property

    ''' <summary>
    ''' Builds nineteen columns: the hidden ID, academic year, personal details, qualification
    ''' number and subject, status, two result columns, size, grade range, points, national average,
    ''' difference, and hidden ES and ESS decimals.
    ''' </summary>
    Private Function vKS5Aim_TechLevelColumnArrayList() As List(Of List(Of String))
        Dim returnListOfList As New List(Of List(Of String))
        ' 0 To 18 yields nineteen inner lists at indices 0 to 18, matching Item(18) for ESS at the
        ' end.
        For i = 0 To 18
            returnListOfList.Add(New List(Of String))
        Next

        returnListOfList.Item(0).Add("ID")
        returnListOfList.Item(0).Add("1")
        returnListOfList.Item(0).Add("system.int32")
        returnListOfList.Item(0).Add("ID")
        returnListOfList.Item(0).Add("False")

        ' Academic year is 15 wide in all the student-aim layouts, wider than in the scope and
        ' qualification layouts.
        returnListOfList.Item(1).Add("AcademicYearID")

        returnListOfList.Item(1).Add("15")
        returnListOfList.Item(1).Add("system.string")
        returnListOfList.Item(1).Add("Academic Year ID")
        returnListOfList.Item(1).Add("True")

        ' The column is named Forename but headed "Forenames". The name and header are separate
        ' strings, so changing one does not change the other.
        returnListOfList.Item(2).Add("Forename")
        returnListOfList.Item(2).Add("20")
        returnListOfList.Item(2).Add("system.string")
        returnListOfList.Item(2).Add("Forenames")
        returnListOfList.Item(2).Add("True")

        returnListOfList.Item(3).Add("Surname")
        returnListOfList.Item(3).Add("20")
        returnListOfList.Item(3).Add("system.string")
        returnListOfList.Item(3).Add("Surname")
        returnListOfList.Item(3).Add("True")

        returnListOfList.Item(4).Add("Gender")
        returnListOfList.Item(4).Add("10")
        returnListOfList.Item(4).Add("system.string")
        returnListOfList.Item(4).Add("Gender")
        returnListOfList.Item(4).Add("True")

        ' DateOfBirth is the only datetime column in this builder. Age beside it is int32, with
        ' widths 20 and 10 respectively.
        returnListOfList.Item(5).Add("DateOfBirth")
        returnListOfList.Item(5).Add("20")
        returnListOfList.Item(5).Add("system.datetime")
        returnListOfList.Item(5).Add("Date Of Birth")
        returnListOfList.Item(5).Add("True")


        returnListOfList.Item(6).Add("Age")
        returnListOfList.Item(6).Add("10")
        returnListOfList.Item(6).Add("system.int32")
        returnListOfList.Item(6).Add("Age")
        returnListOfList.Item(6).Add("True")

        returnListOfList.Item(7).Add("QualificationNumber")
        returnListOfList.Item(7).Add("20")
        returnListOfList.Item(7).Add("system.string")
        returnListOfList.Item(7).Add("Qualification Number")
        returnListOfList.Item(7).Add("True")


        ' DescriptionOfSubject is the widest column here, at 30; every other column except ID,
        ' Gender and Age is 20.
        returnListOfList.Item(8).Add("DescriptionOfSubject")
        returnListOfList.Item(8).Add("30")
        returnListOfList.Item(8).Add("system.string")
        returnListOfList.Item(8).Add("Description of Subject")
        returnListOfList.Item(8).Add("True")


        ' The column named Status is headed "Achievement Status". The student builder further down
        ' uses the name AchievementStatusOfLearningAim under the same header.
        returnListOfList.Item(9).Add("Status")
        returnListOfList.Item(9).Add("20")
        returnListOfList.Item(9).Add("system.string")
        returnListOfList.Item(9).Add("Achievement Status")
        returnListOfList.Item(9).Add("True")

        ' HasResult and NoResult are typed string, not Boolean. They are the only two columns
        ' where this layout differs from the tech certificate and L2 vocational other layouts,
        ' which name them L2VocOrTechCertHasResult and L2VocOrTechCertNoResult under the same
        ' headers.
        returnListOfList.Item(10).Add("HasResult")
        returnListOfList.Item(10).Add("20")
        returnListOfList.Item(10).Add("system.string")
        returnListOfList.Item(10).Add("Has Result")
        returnListOfList.Item(10).Add("True")

        returnListOfList.Item(11).Add("NoResult")
        returnListOfList.Item(11).Add("20")
        returnListOfList.Item(11).Add("system.string")
        returnListOfList.Item(11).Add("No Result")
        returnListOfList.Item(11).Add("True")

        returnListOfList.Item(12).Add("Size")
        returnListOfList.Item(12).Add("20")
        returnListOfList.Item(12).Add("system.decimal")
        returnListOfList.Item(12).Add("Size")
        returnListOfList.Item(12).Add("True")

        returnListOfList.Item(13).Add("GradeRange")
        returnListOfList.Item(13).Add("20")
        returnListOfList.Item(13).Add("system.string")
        returnListOfList.Item(13).Add("Grade Range")
        returnListOfList.Item(13).Add("True")

        ' Points, NationalAvg and Diff are visible decimals here, whereas
        ' vKS5AimStudentColumnArrayList carries the same three names hidden.
        returnListOfList.Item(14).Add("Points")
        returnListOfList.Item(14).Add("20")
        returnListOfList.Item(14).Add("system.decimal")
        returnListOfList.Item(14).Add("Points")
        returnListOfList.Item(14).Add("True")

        returnListOfList.Item(15).Add("NationalAvg")
        returnListOfList.Item(15).Add("20")
        returnListOfList.Item(15).Add("system.decimal")
        returnListOfList.Item(15).Add("National Avg")
        returnListOfList.Item(15).Add("True")

        ' The column named Diff is headed "Difference".
        returnListOfList.Item(16).Add("Diff")
        returnListOfList.Item(16).Add("20")
        returnListOfList.Item(16).Add("system.decimal")
        returnListOfList.Item(16).Add("Difference")
        returnListOfList.Item(16).Add("True")

        ' ES and ESS close the list as hidden decimals, so they are carried in the layout but not
        ' displayed; the same holds in every layout here that has them.
        returnListOfList.Item(17).Add("ES")
        returnListOfList.Item(17).Add("20")
        returnListOfList.Item(17).Add("system.decimal")
        returnListOfList.Item(17).Add("ES")
        returnListOfList.Item(17).Add("False")

        returnListOfList.Item(18).Add("ESS")
        returnListOfList.Item(18).Add("20")
        returnListOfList.Item(18).Add("system.decimal")
        returnListOfList.Item(18).Add("ESS")
        returnListOfList.Item(18).Add("False")

        Return returnListOfList
    End Function

    ''' <summary>
    ''' Exposes the tech certificate layout. Its nineteen columns match the tech level layout except
    ''' for the column names at indices 10 and 11.
    ''' </summary>
    Public ReadOnly Property vKS5Aim_TechCertColumnList() As List(Of List(Of String))

        'IF THIS PROCEDURE IS CHANGED THEN YOU MUST ALSO MAKE THE SAME CHANGE TO THE FUNCTION vKS5Aim_TechCertColumnArrayList()
        Get
            Return vKS5Aim_TechCertColumnArrayList()
        End Get
    End Property

    ''' <summary>
    ''' Builds the same widths, types, headers and visibility as vKS5Aim_TechLevelColumnArrayList,
    ''' and entry for entry the same list as vKS5Aim_L2VocOtherColumnArrayList. A change meant for
    ''' all three must be made in each builder separately.
    ''' </summary>
    Private Function vKS5Aim_TechCertColumnArrayList() As List(Of List(Of String))
        Dim returnListOfList As New List(Of List(Of String))
        ' Same nineteen-list pre-sizing as the tech level builder; index 18 is the last used.
        For i = 0 To 18
            returnListOfList.Add(New List(Of String))
        Next

        returnListOfList.Item(0).Add("ID")
        returnListOfList.Item(0).Add("1")
        returnListOfList.Item(0).Add("system.int32")
        returnListOfList.Item(0).Add("ID")
        returnListOfList.Item(0).Add("False")

        returnListOfList.Item(1).Add("AcademicYearID")

        returnListOfList.Item(1).Add("15")
        returnListOfList.Item(1).Add("system.string")
        returnListOfList.Item(1).Add("Academic Year ID")
        returnListOfList.Item(1).Add("True")

        returnListOfList.Item(2).Add("Forename")
        returnListOfList.Item(2).Add("20")
        returnListOfList.Item(2).Add("system.string")
        returnListOfList.Item(2).Add("Forenames")
        returnListOfList.Item(2).Add("True")

        returnListOfList.Item(3).Add("Surname")
        returnListOfList.Item(3).Add("20")
        returnListOfList.Item(3).Add("system.string")
        returnListOfList.Item(3).Add("Surname")
        returnListOfList.Item(3).Add("True")

        returnListOfList.Item(4).Add("Gender")
        returnListOfList.Item(4).Add("10")
        returnListOfList.Item(4).Add("system.string")
        returnListOfList.Item(4).Add("Gender")
        returnListOfList.Item(4).Add("True")

        returnListOfList.Item(5).Add("DateOfBirth")
        returnListOfList.Item(5).Add("20")
        returnListOfList.Item(5).Add("system.datetime")
        returnListOfList.Item(5).Add("Date Of Birth")
        returnListOfList.Item(5).Add("True")


        returnListOfList.Item(6).Add("Age")
        returnListOfList.Item(6).Add("10")
        returnListOfList.Item(6).Add("system.int32")
        returnListOfList.Item(6).Add("Age")
        returnListOfList.Item(6).Add("True")

        returnListOfList.Item(7).Add("QualificationNumber")
        returnListOfList.Item(7).Add("20")
        returnListOfList.Item(7).Add("system.string")
        returnListOfList.Item(7).Add("Qualification Number")
        returnListOfList.Item(7).Add("True")


        returnListOfList.Item(8).Add("DescriptionOfSubject")
        returnListOfList.Item(8).Add("30")
        returnListOfList.Item(8).Add("system.string")
        returnListOfList.Item(8).Add("Description of Subject")
        returnListOfList.Item(8).Add("True")


        returnListOfList.Item(9).Add("Status")
        returnListOfList.Item(9).Add("20")
        returnListOfList.Item(9).Add("system.string")
        returnListOfList.Item(9).Add("Achievement Status")
        returnListOfList.Item(9).Add("True")

        ' The result column names carry the L2VocOrTechCert prefix while their headers stay "Has
        ' Result" and "No Result". The displayed text therefore matches the tech level layout, but
        ' the names read at index 0 differ.
        returnListOfList.Item(10).Add("L2VocOrTechCertHasResult")
        returnListOfList.Item(10).Add("20")
        returnListOfList.Item(10).Add("system.string")
        returnListOfList.Item(10).Add("Has Result")
        returnListOfList.Item(10).Add("True")

        returnListOfList.Item(11).Add("L2VocOrTechCertNoResult")
        returnListOfList.Item(11).Add("20")
        returnListOfList.Item(11).Add("system.string")
        returnListOfList.Item(11).Add("No Result")
        returnListOfList.Item(11).Add("True")

        returnListOfList.Item(12).Add("Size")
        returnListOfList.Item(12).Add("20")
        returnListOfList.Item(12).Add("system.decimal")
        returnListOfList.Item(12).Add("Size")
        returnListOfList.Item(12).Add("True")

        returnListOfList.Item(13).Add("GradeRange")
        returnListOfList.Item(13).Add("20")
        returnListOfList.Item(13).Add("system.string")
        returnListOfList.Item(13).Add("Grade Range")
        returnListOfList.Item(13).Add("True")

        returnListOfList.Item(14).Add("Points")
        returnListOfList.Item(14).Add("20")
        returnListOfList.Item(14).Add("system.decimal")
        returnListOfList.Item(14).Add("Points")
        returnListOfList.Item(14).Add("True")

        returnListOfList.Item(15).Add("NationalAvg")
        returnListOfList.Item(15).Add("20")
        returnListOfList.Item(15).Add("system.decimal")
        returnListOfList.Item(15).Add("National Avg")
        returnListOfList.Item(15).Add("True")

        returnListOfList.Item(16).Add("Diff")
        returnListOfList.Item(16).Add("20")
        returnListOfList.Item(16).Add("system.decimal")
        returnListOfList.Item(16).Add("Difference")
        returnListOfList.Item(16).Add("True")

        returnListOfList.Item(17).Add("ES")
        returnListOfList.Item(17).Add("20")
        returnListOfList.Item(17).Add("system.decimal")
        returnListOfList.Item(17).Add("ES")
        returnListOfList.Item(17).Add("False")

        returnListOfList.Item(18).Add("ESS")
        returnListOfList.Item(18).Add("20")
        returnListOfList.Item(18).Add("system.decimal")
        returnListOfList.Item(18).Add("ESS")
        returnListOfList.Item(18).Add("False")

        Return returnListOfList
    End Function

    ''' <summary>
    ''' Exposes the L2 vocational other layout, whose entries are identical to the tech certificate
    ''' layout.
    ''' </summary>
    Public ReadOnly Property vKS5Aim_L2VocOtherColumnList() As List(Of List(Of String))

        'IF THIS PROCEDURE IS CHANGED THEN YOU MUST ALSO MAKE THE SAME CHANGE TO THE FUNCTION vKS5Aim_L2VocOtherColumnArrayList()
        Get
            Return vKS5Aim_L2VocOtherColumnArrayList()
        End Get
    End Property

    ''' <summary>
    ''' Builds nineteen columns identical to those of vKS5Aim_TechCertColumnArrayList. The two are
    ''' separate builders, so editing one leaves the other unchanged.
    ''' </summary>
    Private Function vKS5Aim_L2VocOtherColumnArrayList() As List(Of List(Of String))
        Dim returnListOfList As New List(Of List(Of String))
        ' 0 To 18 inclusive yields nineteen inner lists, matching the final Item(18).
        For i = 0 To 18
            returnListOfList.Add(New List(Of String))
        Next

        returnListOfList.Item(0).Add("ID")
        returnListOfList.Item(0).Add("1")
        returnListOfList.Item(0).Add("system.int32")
        returnListOfList.Item(0).Add("ID")
        returnListOfList.Item(0).Add("False")

        returnListOfList.Item(1).Add("AcademicYearID")
        returnListOfList.Item(1).Add("15")
        returnListOfList.Item(1).Add("system.string")
        returnListOfList.Item(1).Add("Academic Year ID")
        returnListOfList.Item(1).Add("True")

        returnListOfList.Item(2).Add("Forename")
        returnListOfList.Item(2).Add("20")
        returnListOfList.Item(2).Add("system.string")
        returnListOfList.Item(2).Add("Forenames")
        returnListOfList.Item(2).Add("True")

        returnListOfList.Item(3).Add("Surname")
        returnListOfList.Item(3).Add("20")
        returnListOfList.Item(3).Add("system.string")
        returnListOfList.Item(3).Add("Surname")
        returnListOfList.Item(3).Add("True")

        returnListOfList.Item(4).Add("Gender")
        returnListOfList.Item(4).Add("10")
        returnListOfList.Item(4).Add("system.string")
        returnListOfList.Item(4).Add("Gender")
        returnListOfList.Item(4).Add("True")

        returnListOfList.Item(5).Add("DateOfBirth")
        returnListOfList.Item(5).Add("20")
        returnListOfList.Item(5).Add("system.datetime")
        returnListOfList.Item(5).Add("Date Of Birth")
        returnListOfList.Item(5).Add("True")


        returnListOfList.Item(6).Add("Age")
        returnListOfList.Item(6).Add("10")
        returnListOfList.Item(6).Add("system.int32")
        returnListOfList.Item(6).Add("Age")
        returnListOfList.Item(6).Add("True")

        returnListOfList.Item(7).Add("QualificationNumber")
        returnListOfList.Item(7).Add("20")
        returnListOfList.Item(7).Add("system.string")
        returnListOfList.Item(7).Add("Qualification Number")
        returnListOfList.Item(7).Add("True")


        returnListOfList.Item(8).Add("DescriptionOfSubject")
        returnListOfList.Item(8).Add("30")
        returnListOfList.Item(8).Add("system.string")
        returnListOfList.Item(8).Add("Description of Subject")
        returnListOfList.Item(8).Add("True")


        returnListOfList.Item(9).Add("Status")
        returnListOfList.Item(9).Add("20")
        returnListOfList.Item(9).Add("system.string")
        returnListOfList.Item(9).Add("Achievement Status")
        returnListOfList.Item(9).Add("True")

        ' These result column names match the tech certificate builder, not the tech level
        ' builder, which uses HasResult and NoResult.
        returnListOfList.Item(10).Add("L2VocOrTechCertHasResult")
        returnListOfList.Item(10).Add("20")
        returnListOfList.Item(10).Add("system.string")
        returnListOfList.Item(10).Add("Has Result")
        returnListOfList.Item(10).Add("True")

        returnListOfList.Item(11).Add("L2VocOrTechCertNoResult")
        returnListOfList.Item(11).Add("20")
        returnListOfList.Item(11).Add("system.string")
        returnListOfList.Item(11).Add("No Result")
        returnListOfList.Item(11).Add("True")

        returnListOfList.Item(12).Add("Size")
        returnListOfList.Item(12).Add("20")
        returnListOfList.Item(12).Add("system.decimal")
        returnListOfList.Item(12).Add("Size")
        returnListOfList.Item(12).Add("True")

        returnListOfList.Item(13).Add("GradeRange")
        returnListOfList.Item(13).Add("20")
        returnListOfList.Item(13).Add("system.string")
        returnListOfList.Item(13).Add("Grade Range")
        returnListOfList.Item(13).Add("True")

        returnListOfList.Item(14).Add("Points")
        returnListOfList.Item(14).Add("20")
        returnListOfList.Item(14).Add("system.decimal")
        returnListOfList.Item(14).Add("Points")
        returnListOfList.Item(14).Add("True")

        returnListOfList.Item(15).Add("NationalAvg")
        returnListOfList.Item(15).Add("20")
        returnListOfList.Item(15).Add("system.decimal")
        returnListOfList.Item(15).Add("National Avg")
        returnListOfList.Item(15).Add("True")

        returnListOfList.Item(16).Add("Diff")
        returnListOfList.Item(16).Add("20")
        returnListOfList.Item(16).Add("system.decimal")
        returnListOfList.Item(16).Add("Difference")
        returnListOfList.Item(16).Add("True")

        returnListOfList.Item(17).Add("ES")
        returnListOfList.Item(17).Add("20")
        returnListOfList.Item(17).Add("system.decimal")
        returnListOfList.Item(17).Add("ES")
        returnListOfList.Item(17).Add("False")

        returnListOfList.Item(18).Add("ESS")
        returnListOfList.Item(18).Add("20")
        returnListOfList.Item(18).Add("system.decimal")
        returnListOfList.Item(18).Add("ESS")
        returnListOfList.Item(18).Add("False")

        Return returnListOfList
    End Function

    ''' <summary>
    ''' Exposes the twenty-one-column per-student aim layout, which adds identifiers such as ULN,
    ''' candidate number and student reference to the personal and qualification columns.
    ''' </summary>
    Public ReadOnly Property vKS5AimStudentColumnList() As List(Of List(Of String))

        'IF THIS PROCEDURE IS CHANGED THEN YOU MUST ALSO MAKE THE SAME CHANGE TO THE FUNCTION vKS5AimStudentColumnArrayList()
        Get
            Return vKS5AimStudentColumnArrayList()
        End Get
    End Property

    ''' <summary>
    ''' Builds twenty-one columns. Unlike the tech level family, the numeric Diff, ES, ESS, Points
    ''' and NationalAvg columns here are all hidden, while the identifiers, StudentRefAcYr and Type
    ''' are visible.
    ''' </summary>
    Private Function vKS5AimStudentColumnArrayList() As List(Of List(Of String))
        'MIGHT BE SOME ISSUES JOINING Studentrefactivedetails and AimComponent when not all students have a key achievement rec for a qual 
        Dim returnListOfList As New List(Of List(Of String))
        ' 0 To 20 inclusive yields twenty-one inner lists, so the last column, Type, lands at
        ' Item(20).
        For i = 0 To 20
            returnListOfList.Add(New List(Of String))
        Next

        returnListOfList.Item(0).Add("ID")
        returnListOfList.Item(0).Add("1")
        returnListOfList.Item(0).Add("system.int32")
        returnListOfList.Item(0).Add("ID")
        returnListOfList.Item(0).Add("False")

        returnListOfList.Item(1).Add("AcademicYearID")

        returnListOfList.Item(1).Add("15")
        returnListOfList.Item(1).Add("system.string")
        returnListOfList.Item(1).Add("Academic Year ID")
        returnListOfList.Item(1).Add("True")

        ' ULN, CandidateNumber and ForvusIndex are all width-15 strings; ULN and ForvusIndex use
        ' their names unchanged as headers.
        returnListOfList.Item(2).Add("ULN")
        returnListOfList.Item(2).Add("15")
        returnListOfList.Item(2).Add("system.string")
        returnListOfList.Item(2).Add("ULN")
        returnListOfList.Item(2).Add("True")

        returnListOfList.Item(3).Add("CandidateNumber")
        returnListOfList.Item(3).Add("15")
        returnListOfList.Item(3).Add("system.string")
        returnListOfList.Item(3).Add("Candidate Number")
        returnListOfList.Item(3).Add("True")

        returnListOfList.Item(4).Add("ForvusIndex")
        returnListOfList.Item(4).Add("15")
        returnListOfList.Item(4).Add("system.string")
        returnListOfList.Item(4).Add("ForvusIndex")
        returnListOfList.Item(4).Add("True")

        ' Personal detail columns shift to indices 5 to 9 here, because three identifier columns
        ' come before them, unlike indices 2 to 6 in the tech level layouts.
        returnListOfList.Item(5).Add("Forename")
        returnListOfList.Item(5).Add("20")
        returnListOfList.Item(5).Add("system.string")
        returnListOfList.Item(5).Add("Forenames")
        returnListOfList.Item(5).Add("True")

        returnListOfList.Item(6).Add("Surname")
        returnListOfList.Item(6).Add("20")
        returnListOfList.Item(6).Add("system.string")
        returnListOfList.Item(6).Add("Surname")
        returnListOfList.Item(6).Add("True")

        returnListOfList.Item(7).Add("Gender")
        returnListOfList.Item(7).Add("10")
        returnListOfList.Item(7).Add("system.string")
        returnListOfList.Item(7).Add("Gender")
        returnListOfList.Item(7).Add("True")

        returnListOfList.Item(8).Add("DateOfBirth")
        returnListOfList.Item(8).Add("20")
        returnListOfList.Item(8).Add("system.datetime")
        returnListOfList.Item(8).Add("Date Of Birth")
        returnListOfList.Item(8).Add("True")

        returnListOfList.Item(9).Add("Age")
        returnListOfList.Item(9).Add("10")
        returnListOfList.Item(9).Add("system.int32")
        returnListOfList.Item(9).Add("Age")
        returnListOfList.Item(9).Add("True")


        returnListOfList.Item(10).Add("QualificationNumber")
        returnListOfList.Item(10).Add("20")
        returnListOfList.Item(10).Add("system.string")
        returnListOfList.Item(10).Add("Qualification Number")
        returnListOfList.Item(10).Add("True")


        returnListOfList.Item(11).Add("DescriptionOfSubject")
        returnListOfList.Item(11).Add("30")
        returnListOfList.Item(11).Add("system.string")
        returnListOfList.Item(11).Add("Description of Subject")
        returnListOfList.Item(11).Add("True")


        ' This achievement status column is named AchievementStatusOfLearningAim and is 30 wide.
        ' The tech level layouts use Status at width 20, though the header text is the same.
        returnListOfList.Item(12).Add("AchievementStatusOfLearningAim")
        returnListOfList.Item(12).Add("30")
        returnListOfList.Item(12).Add("system.string")
        returnListOfList.Item(12).Add("Achievement Status")
        returnListOfList.Item(12).Add("True")

        ' StudentRef comes after the qualification columns here. In
        ' vKS5Aim_L2L3CAStudentColumnArrayList it sits at index 2, straight after the academic
        ' year.
        returnListOfList.Item(13).Add("StudentRef")
        returnListOfList.Item(13).Add("20")
        returnListOfList.Item(13).Add("system.string")
        returnListOfList.Item(13).Add("Student Ref")
        returnListOfList.Item(13).Add("True")

        ' Diff is hidden here, although the tech level layouts show the same name under the same
        ' header.
        returnListOfList.Item(14).Add("Diff")
        returnListOfList.Item(14).Add("20")
        returnListOfList.Item(14).Add("system.decimal")
        returnListOfList.Item(14).Add("Difference")
        returnListOfList.Item(14).Add("False")

        returnListOfList.Item(15).Add("ES")
        returnListOfList.Item(15).Add("20")
        returnListOfList.Item(15).Add("system.decimal")
        returnListOfList.Item(15).Add("ES")
        returnListOfList.Item(15).Add("False")

        returnListOfList.Item(16).Add("ESS")
        returnListOfList.Item(16).Add("20")
        returnListOfList.Item(16).Add("system.decimal")
        returnListOfList.Item(16).Add("ESS")
        returnListOfList.Item(16).Add("False")

        ' Points is hidden, and NationalAvg at index 18 keeps its unspaced name as header, unlike
        ' the "National Avg" header used in the other student-aim layouts.
        returnListOfList.Item(17).Add("Points")
        returnListOfList.Item(17).Add("20")
        returnListOfList.Item(17).Add("system.decimal")
        returnListOfList.Item(17).Add("Points")
        returnListOfList.Item(17).Add("False")

        returnListOfList.Item(18).Add("NationalAvg")
        returnListOfList.Item(18).Add("20")
        returnListOfList.Item(18).Add("system.decimal")
        returnListOfList.Item(18).Add("NationalAvg")
        returnListOfList.Item(18).Add("False")

        ' StudentRefAcYr is visible and follows the hidden numeric block, so visible columns are
        ' not grouped at the start of this layout.
        returnListOfList.Item(19).Add("StudentRefAcYr")
        returnListOfList.Item(19).Add("20")
        returnListOfList.Item(19).Add("system.string")
        returnListOfList.Item(19).Add("Student Ref Ac Yr")
        returnListOfList.Item(19).Add("True")

        returnListOfList.Item(20).Add("Type")
        returnListOfList.Item(20).Add("20")
        returnListOfList.Item(20).Add("system.string")
        returnListOfList.Item(20).Add("Type")
        returnListOfList.Item(20).Add("True")

        Return returnListOfList
    End Function


    ''' <summary>
    ''' Exposes the nineteen-column student layout built by vKS5Aim_L2L3CAStudentColumnArrayList,
    ''' which mixes student references with grade range and points columns.
    ''' </summary>
    Public ReadOnly Property vKS5Aim_L2L3CAStudentColumnList() As List(Of List(Of String))


        'IF THIS PROCEDURE IS CHANGED THEN YOU MUST ALSO MAKE THE SAME CHANGE TO THE FUNCTION vKS5Aim_L2L3CAStudentColumnArrayList()
        Get
            Return vKS5Aim_L2L3CAStudentColumnArrayList()
        End Get
    End Property

    ''' <summary>
    ''' Builds nineteen columns in a different order from the tech level family. Student reference
    ''' is third, grade range follows status, ES and ESS sit at 12 and 13 before StudentRefAcYr and
    ''' Type, and points, national average and difference come last and are visible.
    ''' </summary>
    Private Function vKS5Aim_L2L3CAStudentColumnArrayList() As List(Of List(Of String))
        Dim returnListOfList As New List(Of List(Of String))
        ' 0 To 18 inclusive yields nineteen inner lists, matching Item(18) for Diff.
        For i = 0 To 18
            returnListOfList.Add(New List(Of String))
        Next

        returnListOfList.Item(0).Add("ID")
        returnListOfList.Item(0).Add("1")
        returnListOfList.Item(0).Add("system.int32")
        returnListOfList.Item(0).Add("ID")
        returnListOfList.Item(0).Add("False")

        returnListOfList.Item(1).Add("AcademicYearID")
        returnListOfList.Item(1).Add("15")
        returnListOfList.Item(1).Add("system.string")
        returnListOfList.Item(1).Add("Academic Year ID")
        returnListOfList.Item(1).Add("True")

        returnListOfList.Item(2).Add("StudentRef")
        returnListOfList.Item(2).Add("20")
        returnListOfList.Item(2).Add("system.string")
        returnListOfList.Item(2).Add("Student Ref")
        returnListOfList.Item(2).Add("True")

        returnListOfList.Item(3).Add("Forename")
        returnListOfList.Item(3).Add("20")
        returnListOfList.Item(3).Add("system.string")
        returnListOfList.Item(3).Add("Forenames")
        returnListOfList.Item(3).Add("True")

        returnListOfList.Item(4).Add("Surname")
        returnListOfList.Item(4).Add("20")
        returnListOfList.Item(4).Add("system.string")
        returnListOfList.Item(4).Add("Surname")
        returnListOfList.Item(4).Add("True")

        returnListOfList.Item(5).Add("Gender")
        returnListOfList.Item(5).Add("10")
        returnListOfList.Item(5).Add("system.string")
        returnListOfList.Item(5).Add("Gender")
        returnListOfList.Item(5).Add("True")

        returnListOfList.Item(6).Add("DateOfBirth")
        returnListOfList.Item(6).Add("20")
        returnListOfList.Item(6).Add("system.datetime")
        returnListOfList.Item(6).Add("Date Of Birth")
        returnListOfList.Item(6).Add("True")

        returnListOfList.Item(7).Add("Age")
        returnListOfList.Item(7).Add("10")
        returnListOfList.Item(7).Add("system.int32")
        returnListOfList.Item(7).Add("Age")
        returnListOfList.Item(7).Add("True")

        returnListOfList.Item(8).Add("QualificationNumber")
        returnListOfList.Item(8).Add("20")
        returnListOfList.Item(8).Add("system.string")
        returnListOfList.Item(8).Add("Qualification Number")
        returnListOfList.Item(8).Add("True")

        returnListOfList.Item(9).Add("DescriptionOfSubject")
        returnListOfList.Item(9).Add("30")
        returnListOfList.Item(9).Add("system.string")
        returnListOfList.Item(9).Add("Description of Subject")
        returnListOfList.Item(9).Add("True")

        ' Status and GradeRange are widened to 25 here, compared with 20 in the tech level
        ' layouts.
        returnListOfList.Item(10).Add("Status")
        returnListOfList.Item(10).Add("25")
        returnListOfList.Item(10).Add("system.string")
        returnListOfList.Item(10).Add("Achievement Status")
        returnListOfList.Item(10).Add("True")

        returnListOfList.Item(11).Add("GradeRange")
        returnListOfList.Item(11).Add("25")
        returnListOfList.Item(11).Add("system.string")
        returnListOfList.Item(11).Add("Grade Range")
        returnListOfList.Item(11).Add("True")

        ' ES and ESS remain hidden decimals, placed in the middle of this layout rather than at
        ' the end.
        returnListOfList.Item(12).Add("ES")
        returnListOfList.Item(12).Add("20")
        returnListOfList.Item(12).Add("system.decimal")
        returnListOfList.Item(12).Add("ES")
        returnListOfList.Item(12).Add("False")

        returnListOfList.Item(13).Add("ESS")
        returnListOfList.Item(13).Add("20")
        returnListOfList.Item(13).Add("system.decimal")
        returnListOfList.Item(13).Add("ESS")
        returnListOfList.Item(13).Add("False")

        returnListOfList.Item(14).Add("StudentRefAcYr")
        returnListOfList.Item(14).Add("20")
        returnListOfList.Item(14).Add("system.string")
        returnListOfList.Item(14).Add("Student Ref Ac Yr")
        returnListOfList.Item(14).Add("True")

        returnListOfList.Item(15).Add("Type")
        returnListOfList.Item(15).Add("20")
        returnListOfList.Item(15).Add("system.string")
        returnListOfList.Item(15).Add("Type")
        returnListOfList.Item(15).Add("True")

        ' Points is visible here, whereas the twenty-one-column student layout hides it.
        returnListOfList.Item(16).Add("Points")
        returnListOfList.Item(16).Add("20")
        returnListOfList.Item(16).Add("system.decimal")
        returnListOfList.Item(16).Add("Points")
        returnListOfList.Item(16).Add("True")

        returnListOfList.Item(17).Add("NationalAvg")
        returnListOfList.Item(17).Add("20")
        returnListOfList.Item(17).Add("system.decimal")
        returnListOfList.Item(17).Add("National Avg")
        returnListOfList.Item(17).Add("True")

        ' The header is stored exactly as written, including the hyphen and space, while the
        ' column name stays Diff.
        returnListOfList.Item(18).Add("Diff")
        returnListOfList.Item(18).Add("20")
        returnListOfList.Item(18).Add("system.decimal")
        returnListOfList.Item(18).Add("Diff- erence")
        returnListOfList.Item(18).Add("True")

        Return returnListOfList
    End Function

    ''' <summary>
    ''' Returns the result of vKS5Aim_TechCert_plus_L2VocOtherColumnArrayList. The columns, their
    ''' order, and whether each read gets a new list are all set by that function.
    ''' </summary>
    Public ReadOnly Property vKS5Aim_TechCert_plus_L2VocOtherColumnList() As List(Of List(Of String))
        Get
            Return vKS5Aim_TechCert_plus_L2VocOtherColumnArrayList()
        End Get
    End Property

End Class
