''' <summary>
''' Shows student records in a grid bound to the vEngMatStudent view, where the eleven user-defined
''' student columns are relabelled or hidden to match their configured names. The constructor first
''' loads each configured name from UserDefinedFields into the private fields. Those same values
''' then feed both the header replacement pairs and the hide list, so GetUDFs must run before either
''' is built. Any setup error is shown through ErrMsgbox instead of escaping the constructor.
''' GridRefresh re-queries the already-configured grid.
''' </summary>
Public Class EngMatStudent

    ''' <summary>
    ''' Each field holds the display name configured for the matching user-defined student column.
    ''' An empty or Nothing value means the column is unused and will be hidden.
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

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        Try
            ' Must run first: ColumnHeaderReplacementTextArrayList and FieldsToHide below both
            ' read the fields it fills.
            GetUDFs()

            Dim dataSourceColumnSpecificationList As New DataSourceColumnSpecification
            ExtendedDataGridView1.DataSource = "vEngMatStudent"
            ExtendedDataGridView1.ColumnArrayList = dataSourceColumnSpecificationList.vEngMatStudentColumnList
            ExtendedDataGridView1.ReplacementHeaderTextColumnArrayList = ColumnHeaderReplacementTextArrayList()
            ExtendedDataGridView1.DetailsForm = "EngMatStudent_Details"
            ExtendedDataGridView1.ParentGridForm = Me
            ExtendedDataGridView1.BorderStyle = BorderStyle.None
            ' Columns whose user-defined name came back empty are dropped from view, so
            ' unconfigured fields never appear even though the view returns them.
            ExtendedDataGridView1.ColumnsToHide = FieldsToHide()

            ' Newest academic year first, then alphabetical by name, with StudentRef breaking ties
            ' between students of identical name.
            ExtendedDataGridView1.DefaultSortOrder = "AcademicYearID DESC, Surname ASC, Forenames ASC, StudentRef ASC"

            ExtendedDataGridView1.ColorCells = True
            ExtendedDataGridView1.BindGrid()
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try

    End Sub

    Public Sub GridRefresh()
        ExtendedDataGridView1.RefreshGrid()
    End Sub

    ''' <summary>
    ''' Issues one single-value query per user-defined column, keyed on TableName 'Student' and the
    ''' column's SystemName. A missing row leaves the field with whatever GetSingleSQLStringValue
    ''' returns, which FieldsToHide treats as unused if its length is 0.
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
    ''' Builds eleven two-item lists, each pairing a view column name with its configured display
    ''' name, for the grid to use as replacement header text. The index of each pair follows the
    ''' same order as the fields and GetUDFs.
    ''' </summary>
    Private Function ColumnHeaderReplacementTextArrayList() As List(Of List(Of String))

        Dim arryListReplacementHeaderTextList As New List(Of List(Of String)) From {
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
        }

        ' Item 0 is the column name as it comes from the view, and item 1 is the label to show
        ' instead; for example, ("UserDefinedString1", "House") would display that column as
        ' House.
        arryListReplacementHeaderTextList(0).Add("UserDefinedString1")
        arryListReplacementHeaderTextList(0).Add(UDFString1)

        arryListReplacementHeaderTextList(1).Add("UserDefinedString2")
        arryListReplacementHeaderTextList(1).Add(UDFString2)

        arryListReplacementHeaderTextList(2).Add("UserDefinedString3")
        arryListReplacementHeaderTextList(2).Add(UDFString3)

        arryListReplacementHeaderTextList(3).Add("UserDefinedString4")
        arryListReplacementHeaderTextList(3).Add(UDFString4)

        arryListReplacementHeaderTextList(4).Add("UserDefinedNumber")
        arryListReplacementHeaderTextList(4).Add(UDFNumber)

        arryListReplacementHeaderTextList(5).Add("UserDefinedDate")
        arryListReplacementHeaderTextList(5).Add(UDFDate)

        arryListReplacementHeaderTextList(6).Add("UserDefinedString5")
        arryListReplacementHeaderTextList(6).Add(UDFString5)

        arryListReplacementHeaderTextList(7).Add("UserDefinedString6")
        arryListReplacementHeaderTextList(7).Add(UDFString6)

        arryListReplacementHeaderTextList(8).Add("UserDefinedString7")
        arryListReplacementHeaderTextList(8).Add(UDFString7)

        arryListReplacementHeaderTextList(9).Add("UserDefinedString8")
        arryListReplacementHeaderTextList(9).Add(UDFString8)

        arryListReplacementHeaderTextList(10).Add("UserDefinedNumber2")
        arryListReplacementHeaderTextList(10).Add(UDFNumber2)

        ' Assigning to the function name sets the return value in VB.
        ColumnHeaderReplacementTextArrayList = arryListReplacementHeaderTextList

    End Function

    ''' <summary>
    ''' Collects the view column names whose configured label is empty. VB's Len returns 0 for
    ''' Nothing as well as for "", so a missing name also hides its column. If only UDFString1 and
    ''' UDFDate have names, the result holds the other nine names, in the order the checks run.
    ''' </summary>
    Private Function FieldsToHide() As String()
        Dim arrayListHideFilters() As String
        arrayListHideFilters = {}

        If Len(UDFString1) = 0 Then
            ' Concat plus ToArray builds a new array each time, growing the result by one name per
            ' unnamed field.
            arrayListHideFilters = arrayListHideFilters.Concat(New String() {"UserDefinedString1"}).ToArray
        End If
        If Len(UDFString2) = 0 Then
            arrayListHideFilters = arrayListHideFilters.Concat(New String() {"UserDefinedString2"}).ToArray
        End If
        If Len(UDFString3) = 0 Then
            arrayListHideFilters = arrayListHideFilters.Concat(New String() {"UserDefinedString3"}).ToArray
        End If
        If Len(UDFString4) = 0 Then
            arrayListHideFilters = arrayListHideFilters.Concat(New String() {"UserDefinedString4"}).ToArray
        End If
        If Len(UDFNumber) = 0 Then
            arrayListHideFilters = arrayListHideFilters.Concat(New String() {"UserDefinedNumber"}).ToArray
        End If
        If Len(UDFDate) = 0 Then
            arrayListHideFilters = arrayListHideFilters.Concat(New String() {"UserDefinedDate"}).ToArray
        End If
        If Len(UDFString5) = 0 Then
            arrayListHideFilters = arrayListHideFilters.Concat(New String() {"UserDefinedString5"}).ToArray
        End If
        If Len(UDFString6) = 0 Then
            arrayListHideFilters = arrayListHideFilters.Concat(New String() {"UserDefinedString6"}).ToArray
        End If
        If Len(UDFString7) = 0 Then
            arrayListHideFilters = arrayListHideFilters.Concat(New String() {"UserDefinedString7"}).ToArray
        End If
        If Len(UDFString8) = 0 Then
            arrayListHideFilters = arrayListHideFilters.Concat(New String() {"UserDefinedString8"}).ToArray
        End If
        If Len(UDFNumber2) = 0 Then
            arrayListHideFilters = arrayListHideFilters.Concat(New String() {"UserDefinedNumber2"}).ToArray
        End If

        Return arrayListHideFilters
    End Function
End Class
