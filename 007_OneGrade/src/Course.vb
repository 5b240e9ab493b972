''' <summary>
''' Sets up a form whose grid lists Course rows, sorted by CourseCode descending. The constructor
''' first reads the names that users gave to the four UserDefinedString columns. It then gives the
''' grid a header-renaming table and a list of columns to hide, both built from those names, and
''' binds it. Any exception during setup is shown in a message box and not rethrown.
''' </summary>
Public Class Course
    Private UDFString1 As String
    Private UDFString2 As String
    Private UDFString3 As String
    Private UDFString4 As String

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Try

            ' Must run before the grid settings below, because both the header table and the hide
            ' list read the four fields it fills.
            GetUDFs()

            Dim ColumnArrayList As New DataSourceColumnSpecification
            Me.ExtendedDataGridView1.DataSource = "Course"
            Me.ExtendedDataGridView1.ColumnArrayList = ColumnArrayList.CourseColumnList
            Me.ExtendedDataGridView1.DefaultSortOrder = "CourseCode DESC"
            Me.ExtendedDataGridView1.ParentGridForm = Me
            Me.ExtendedDataGridView1.BorderStyle = BorderStyle.None
            Me.ExtendedDataGridView1.ReplacementHeaderTextColumnArrayList = ColumnHeaderReplacementTextArrayList()
            Me.ExtendedDataGridView1.ColumnsToHide = FieldsToHide()

            Me.ExtendedDataGridView1.BindGrid()

        Catch ex As Exception
            ' The form is still created after an error, so the grid may be left unbound.
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try

    End Sub

    Private Sub GetUDFs()

        UDFString1 = SQLData.GetSingleSQLStringValue("SELECT UserDefinedFields.UserDefinedName FROM UserDefinedFields WHERE TableName = 'Course' AND SystemName = 'UserDefinedString1'")
        UDFString2 = SQLData.GetSingleSQLStringValue("SELECT UserDefinedFields.UserDefinedName FROM UserDefinedFields WHERE TableName = 'Course' AND SystemName = 'UserDefinedString2'")
        UDFString3 = SQLData.GetSingleSQLStringValue("SELECT UserDefinedFields.UserDefinedName FROM UserDefinedFields WHERE TableName = 'Course' AND SystemName = 'UserDefinedString3'")
        UDFString4 = SQLData.GetSingleSQLStringValue("SELECT UserDefinedFields.UserDefinedName FROM UserDefinedFields WHERE TableName = 'Course' AND SystemName = 'UserDefinedString4'")

    End Sub

    Private Function ColumnHeaderReplacementTextArrayList() As List(Of List(Of String))

        Dim CHList As New List(Of List(Of String))({New List(Of String),
                                                    New List(Of String),
                                                    New List(Of String),
                                                    New List(Of String)})

        ' Each inner list is a pair: the column's system name, then the name to show in its
        ' header.
        CHList(0).Add("UserDefinedString1") : CHList(0).Add(UDFString1)
        CHList(1).Add("UserDefinedString2") : CHList(1).Add(UDFString2)
        CHList(2).Add("UserDefinedString3") : CHList(2).Add(UDFString3)
        CHList(3).Add("UserDefinedString4") : CHList(3).Add(UDFString4)

        Return CHList

    End Function

    Private Function FieldsToHide() As String()
        Dim Exclude As String() = {}
        ' Len returns 0 for Nothing as well as for an empty string, so either result hides the
        ' column. If only UDFString2 and UDFString4 are blank, the result is
        ' {"UserDefinedString2", "UserDefinedString4"}.
        If Len(UDFString1) = 0 Then Exclude = Exclude.Concat({"UserDefinedString1"}).ToArray
        If Len(UDFString2) = 0 Then Exclude = Exclude.Concat({"UserDefinedString2"}).ToArray
        If Len(UDFString3) = 0 Then Exclude = Exclude.Concat({"UserDefinedString3"}).ToArray
        If Len(UDFString4) = 0 Then Exclude = Exclude.Concat({"UserDefinedString4"}).ToArray

        Return Exclude
    End Function

End Class
