''' <summary>
''' Shows student rows in a grid whose user-defined columns take their headers from names configured
''' for the Student table. The constructor first loads each configured name into a field, then
''' builds the header-replacement pairs and the hide list from those fields, so GetUDFs must run
''' before either helper. Columns whose configured name is empty are hidden, and rows sort by
''' academic year descending, then by name and reference. Any error during setup is shown in a
''' message box, and the wait cursor is restored.
''' </summary>
Public Class Student

#Region " Declarations "

    ''' <summary>
    ''' Display names for the user-defined columns, filled by GetUDFs. All are strings, including
    ''' the number and date ones, because each holds a header label, not a value.
    ''' </summary>
    Private UDFString1 As String
    Private UDFString2 As String
    Private UDFString3 As String
    Private UDFString4 As String

    Private UDFNumber As String
    Private UDFDate As String

    Private UDFString5 As String
    Private UDFString6 As String
    Private UDFString7 As String
    Private UDFString8 As String
    Private UDFNumber2 As String

#End Region

#Region " Constructors "

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

        Try

            Cursor.Current = Cursors.WaitCursor

            ' Must come before ColumnHeaderReplacementTextArrayList and FieldsToHide, which both
            ' read the fields it fills; called later, they would see only Nothing.
            Call GetUDFs()

            Dim DSColumns As New DataSourceColumnSpecification

            ExtendedDataGridView1.DataSource = "Student"
            ExtendedDataGridView1.ColumnArrayList = DSColumns.StudentColumnList
            ExtendedDataGridView1.ReplacementHeaderTextColumnArrayList = ColumnHeaderReplacementTextArrayList()
            ExtendedDataGridView1.BorderStyle = BorderStyle.None
            ExtendedDataGridView1.ColumnsToHide = FieldsToHide()
            ' Sort keys apply in order: newest academic year first, then alphabetical by surname
            ' and forenames, with StudentRef breaking ties between same-named students.
            ExtendedDataGridView1.DefaultSortOrder = "AcademicYearID DESC, Surname ASC, Forenames ASC, StudentRef ASC"
            ExtendedDataGridView1.BindGrid()

        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        Finally
            Cursor.Current = Cursors.Default
        End Try

    End Sub

#End Region

#Region " Methods - Private "

    ''' <summary>
    ''' Runs one single-value lookup per user-defined column, eleven queries in all, each matching
    ''' the Student table and the column's system name. The result becomes that column's header
    ''' label.
    ''' </summary>
    Private Sub GetUDFs()

        UDFString1 = SQLData.GetSingleSQLStringValue("SELECT UserDefinedFields.UserDefinedName FROM UserDefinedFields WHERE TableName = 'Student' AND SystemName = 'UserDefinedString1'")
        UDFString2 = SQLData.GetSingleSQLStringValue("SELECT UserDefinedFields.UserDefinedName FROM UserDefinedFields WHERE TableName = 'Student' AND SystemName = 'UserDefinedString2'")
        UDFString3 = SQLData.GetSingleSQLStringValue("SELECT UserDefinedFields.UserDefinedName FROM UserDefinedFields WHERE TableName = 'Student' AND SystemName = 'UserDefinedString3'")
        UDFString4 = SQLData.GetSingleSQLStringValue("SELECT UserDefinedFields.UserDefinedName FROM UserDefinedFields WHERE TableName = 'Student' AND SystemName = 'UserDefinedString4'")

        UDFNumber = SQLData.GetSingleSQLStringValue("SELECT UserDefinedFields.UserDefinedName FROM UserDefinedFields WHERE TableName = 'Student' AND SystemName = 'UserDefinedNumber'")

        UDFDate = SQLData.GetSingleSQLStringValue("SELECT UserDefinedFields.UserDefinedName FROM UserDefinedFields WHERE TableName = 'Student' AND SystemName = 'UserDefinedDate'")

        UDFString5 = SQLData.GetSingleSQLStringValue("SELECT UserDefinedFields.UserDefinedName FROM UserDefinedFields WHERE TableName = 'Student' AND SystemName = 'UserDefinedString5'")
        UDFString6 = SQLData.GetSingleSQLStringValue("SELECT UserDefinedFields.UserDefinedName FROM UserDefinedFields WHERE TableName = 'Student' AND SystemName = 'UserDefinedString6'")
        UDFString7 = SQLData.GetSingleSQLStringValue("SELECT UserDefinedFields.UserDefinedName FROM UserDefinedFields WHERE TableName = 'Student' AND SystemName = 'UserDefinedString7'")
        UDFString8 = SQLData.GetSingleSQLStringValue("SELECT UserDefinedFields.UserDefinedName FROM UserDefinedFields WHERE TableName = 'Student' AND SystemName = 'UserDefinedString8'")

        UDFNumber2 = SQLData.GetSingleSQLStringValue("SELECT UserDefinedFields.UserDefinedName FROM UserDefinedFields WHERE TableName = 'Student' AND SystemName = 'UserDefinedNumber2'")

    End Sub

    ''' <summary>
    ''' Pairs every user-defined column with its configured label; for example, retVal(4) becomes
    ''' {"UserDefinedNumber", UDFNumber}. Index order matches the field order, and a pair's second
    ''' item may be empty or Nothing when no label is set.
    ''' </summary>
    Private Function ColumnHeaderReplacementTextArrayList() As List(Of List(Of String))

        ' Each item in the main list contains a pair of values describing a column in the grid...
        ' The datasource column name, and the replacement header text.

        Dim retVal As List(Of List(Of String)) = New List(Of List(Of String))() From
        {
            New List(Of String)(),
            New List(Of String)(),
            New List(Of String)(),
            New List(Of String)(),
            New List(Of String)(),
            New List(Of String)(),
            New List(Of String)(),
            New List(Of String)(),
            New List(Of String)(),
            New List(Of String)(),
            New List(Of String)()
        }

        retVal(0).Add("UserDefinedString1")
        retVal(0).Add(UDFString1)

        retVal(1).Add("UserDefinedString2")
        retVal(1).Add(UDFString2)

        retVal(2).Add("UserDefinedString3")
        retVal(2).Add(UDFString3)

        retVal(3).Add("UserDefinedString4")
        retVal(3).Add(UDFString4)

        retVal(4).Add("UserDefinedNumber")
        retVal(4).Add(UDFNumber)

        retVal(5).Add("UserDefinedDate")
        retVal(5).Add(UDFDate)

        retVal(6).Add("UserDefinedString5")
        retVal(6).Add(UDFString5)

        retVal(7).Add("UserDefinedString6")
        retVal(7).Add(UDFString6)

        retVal(8).Add("UserDefinedString7")
        retVal(8).Add(UDFString7)

        retVal(9).Add("UserDefinedString8")
        retVal(9).Add(UDFString8)

        retVal(10).Add("UserDefinedNumber2")
        retVal(10).Add(UDFNumber2)

        Return retVal

    End Function

    ''' <summary>
    ''' Lists the columns with no configured label so the grid hides them. VB's Len returns 0 for
    ''' Nothing as well as for an empty string, so both cases hide the column. For example, if only
    ''' UDFString1 and UDFDate are blank, the result is {"UserDefinedString1", "UserDefinedDate"}.
    ''' </summary>
    Private Function FieldsToHide() As String()

        Dim retVal() As String = {}

        ' Each Concat builds a new array one element longer, and the order of the checks sets the
        ' order of names in the result.
        If Len(UDFString1) = 0 Then retVal = retVal.Concat({"UserDefinedString1"}).ToArray
        If Len(UDFString2) = 0 Then retVal = retVal.Concat({"UserDefinedString2"}).ToArray
        If Len(UDFString3) = 0 Then retVal = retVal.Concat({"UserDefinedString3"}).ToArray
        If Len(UDFString4) = 0 Then retVal = retVal.Concat({"UserDefinedString4"}).ToArray
        If Len(UDFNumber) = 0 Then retVal = retVal.Concat({"UserDefinedNumber"}).ToArray
        If Len(UDFDate) = 0 Then retVal = retVal.Concat({"UserDefinedDate"}).ToArray
        If Len(UDFString5) = 0 Then retVal = retVal.Concat({"UserDefinedString5"}).ToArray
        If Len(UDFString6) = 0 Then retVal = retVal.Concat({"UserDefinedString6"}).ToArray
        If Len(UDFString7) = 0 Then retVal = retVal.Concat({"UserDefinedString7"}).ToArray
        If Len(UDFString8) = 0 Then retVal = retVal.Concat({"UserDefinedString8"}).ToArray
        If Len(UDFNumber2) = 0 Then retVal = retVal.Concat({"UserDefinedNumber2"}).ToArray

        Return retVal

    End Function

#End Region

End Class
