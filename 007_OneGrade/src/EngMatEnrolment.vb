''' <summary>
''' Shows English/Maths enrolment rows from the vEngMatEnrolment view in an ExtendedDataGridView,
''' replacing user-defined column headers with the names configured for them and hiding those
''' columns that have no configured name. The constructor calls GetUDFs first, because
''' ColumnHeaderReplacementTextArrayList and FieldsToHide both read the UDF fields that GetUDFs
''' fills. The invalid-grades checkbox rebuilds the grid's where clause to narrow the rows to those
''' with ValidGrade 'Red' and rebinds the grid. A label reports which English/Maths points scheme a
''' system setting flag selects, and GridRefresh exposes the grid's refresh as a public method.
''' </summary>
Public Class EngMatEnrolment

    ' Stores Field Names for User Defined fields
    Dim UDFString1 As String
    Dim UDFString2 As String
    Dim UDFString3 As String
    Dim UDFString4 As String
    ''' <summary>
    ''' Like the other UDF fields, this holds the display name configured for a column rather than a
    ''' value, which is why it is a String even though the column is numeric.
    ''' </summary>
    Dim UDFNumber As String
    Dim UDFDate As String
    Dim UDFString5 As String
    Dim UDFString6 As String
    Dim UDFString7 As String
    Dim UDFString8 As String
    Dim UDFNumber2 As String

    '====================================================================================================================================
    ''' <summary>
    ''' Initialise the Enrolments Form
    ''' </summary>
    '''<remarks></remarks>
    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

        Try
            ' Load UDFs
            GetUDFs()

            ' Supplies the column list for the view that the grid shows.
            Dim dscs As New DataSourceColumnSpecification

            ExtendedDataGridView1.DataSource = "vEngMatEnrolment"
            ExtendedDataGridView1.ColumnArrayList = dscs.vEngMatEnrolmentColumnList                                                             ' Determines the columns to show in the grid and the sequence in which to display
            ExtendedDataGridView1.ReplacementHeaderTextColumnArrayList = ColumnHeaderReplacementTextArrayList()     ' Replacement header text for some fields
            ExtendedDataGridView1.DetailsForm = "EngMatEnrolment_Details"
            ExtendedDataGridView1.ParentGridForm = Me
            ExtendedDataGridView1.BorderStyle = BorderStyle.None
            ' Any user-defined column whose configured name came back empty is left out of the
            ' grid.
            ExtendedDataGridView1.ColumnsToHide = FieldsToHide()
            ' Newest academic year comes first, then learners by name, with StudentRef and aim
            ' title breaking ties between identical names.
            ExtendedDataGridView1.DefaultSortOrder = "AcademicYearID DESC, Surname ASC, Forenames ASC, StudentRef ASC, LearningAimRefTitle ASC"
            ExtendedDataGridView1.ColorCells = True
            ' Binding comes after every property above is set, so the first load already uses the
            ' columns, headers, hidden fields and sort order.
            ExtendedDataGridView1.BindGrid()

            LoadInformationLabel()

        Catch ex As Exception
            ' Any failure during setup, including the UDF lookups, is reported here, and the form
            ' still opens, possibly with the grid only partly configured.
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub
    Public Sub GridRefresh()
        ExtendedDataGridView1.RefreshGrid()
    End Sub
    Private Sub LoadInformationLabel()
        Try
            ' The returned string is converted implicitly to Boolean, so "True" or a nonzero
            ' number selects the new scheme. If the conversion or query fails, the empty Catch
            ' leaves the label with its designer text.
            Dim UseNewPoints As Boolean = SQLData.GetSingleSQLStringValue("SELECT [Value] FROM SystemSettingFlag WHERE [ID] = 22")

            If UseNewPoints Then
                lblSystemSetting_PointsInfo.Text = "The Summary is using the new English/Maths Points scheme from 19/20 onwards (System Setting)"
            Else
                lblSystemSetting_PointsInfo.Text = "The Summary is using the old English/Maths Points scheme prior to 19/20 (System Setting)"

            End If
        Catch ex As Exception

        End Try
    End Sub
    '====================================================================================================================================
    Private Sub chkShowUnmapped_CheckedChanged(sender As Object, e As EventArgs)

        ' Reuses the same filter routine, which reads only ChkShowInvalidGrades, so this
        ' checkbox's own state does not change the clause.
        ApplyCheckboxFilter()

    End Sub
    '====================================================================================================================================
    Private Sub ChkShowInvalidGrades_CheckedChanged(sender As Object, e As EventArgs) Handles ChkShowInvalidGrades.CheckedChanged
        ApplyCheckboxFilter()
    End Sub

    Private Sub ApplyCheckboxFilter()
        Try
            ' Starting from "1=1" lets each condition be appended with " AND " unconditionally.
            ' For example, checked gives "1=1 AND ValidGrade = 'Red'", while unchecked leaves
            ' "1=1", which keeps every row.
            Dim wc As String = "1=1"

            If ChkShowInvalidGrades.Checked Then
                wc = wc & " AND " & "ValidGrade = 'Red'"
            Else
                wc = wc & ""
            End If

            ExtendedDataGridView1.WhereClause = wc
            ' The grid's filter is cleared before the grid rebinds with the new where clause and
            ' refreshes.
            ExtendedDataGridView1.ClearFilter()
            ExtendedDataGridView1.BindGrid()
            ExtendedDataGridView1.RefreshGrid()
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub
    '====================================================================================================================================
    Private Sub GetUDFs()
        ' Each lookup fetches the name configured for one Enrolment user-defined column. An empty
        ' result later both blanks that column's replacement header and hides the column through
        ' FieldsToHide.
        UDFString1 = SQLData.GetSingleSQLStringValue("SELECT UserDefinedFields.UserDefinedName FROM UserDefinedFields WHERE TableName = 'Enrolment' AND SystemName = 'UserDefinedString1'")
        UDFString2 = SQLData.GetSingleSQLStringValue("SELECT UserDefinedFields.UserDefinedName FROM UserDefinedFields WHERE TableName = 'Enrolment' AND SystemName = 'UserDefinedString2'")
        UDFString3 = SQLData.GetSingleSQLStringValue("SELECT UserDefinedFields.UserDefinedName FROM UserDefinedFields WHERE TableName = 'Enrolment' AND SystemName = 'UserDefinedString3'")
        UDFString4 = SQLData.GetSingleSQLStringValue("SELECT UserDefinedFields.UserDefinedName FROM UserDefinedFields WHERE TableName = 'Enrolment' AND SystemName = 'UserDefinedString4'")
        UDFNumber = SQLData.GetSingleSQLStringValue("SELECT UserDefinedFields.UserDefinedName FROM UserDefinedFields WHERE TableName = 'Enrolment' AND SystemName = 'UserDefinedNumber'")
        UDFDate = SQLData.GetSingleSQLStringValue("SELECT UserDefinedFields.UserDefinedName FROM UserDefinedFields WHERE TableName = 'Enrolment' AND SystemName = 'UserDefinedDate'")

        UDFString5 = SQLData.GetSingleSQLStringValue("SELECT UserDefinedFields.UserDefinedName FROM UserDefinedFields WHERE TableName = 'Enrolment' AND SystemName = 'UserDefinedString5'")
        UDFString6 = SQLData.GetSingleSQLStringValue("SELECT UserDefinedFields.UserDefinedName FROM UserDefinedFields WHERE TableName = 'Enrolment' AND SystemName = 'UserDefinedString6'")
        UDFString7 = SQLData.GetSingleSQLStringValue("SELECT UserDefinedFields.UserDefinedName FROM UserDefinedFields WHERE TableName = 'Enrolment' AND SystemName = 'UserDefinedString7'")
        UDFString8 = SQLData.GetSingleSQLStringValue("SELECT UserDefinedFields.UserDefinedName FROM UserDefinedFields WHERE TableName = 'Enrolment' AND SystemName = 'UserDefinedString8'")
        UDFNumber2 = SQLData.GetSingleSQLStringValue("SELECT UserDefinedFields.UserDefinedName FROM UserDefinedFields WHERE TableName = 'Enrolment' AND SystemName = 'UserDefinedNumber2'")
    End Sub
    '====================================================================================================================================
    Private Function ColumnHeaderReplacementTextArrayList() As List(Of List(Of String))
        ' There are eleven inner lists, one per user-defined column, and each becomes a two-item
        ' pair of the column's system name and its display name.
        Dim arrayList As New List(Of List(Of String)) From {New List(Of String), New List(Of String), New List(Of String), New List(Of String), New List(Of String), New List(Of String), New List(Of String), New List(Of String), New List(Of String), New List(Of String), New List(Of String)}

        ' For example, if UDFString1 were "Tutor Group", pair 0 becomes {"UserDefinedString1",
        ' "Tutor Group"}, and the grid shows that text as the header.
        arrayList(0).Add("UserDefinedString1")
        arrayList(0).Add(UDFString1)
        arrayList(1).Add("UserDefinedString2")
        arrayList(1).Add(UDFString2)
        arrayList(2).Add("UserDefinedString3")
        arrayList(2).Add(UDFString3)
        arrayList(3).Add("UserDefinedString4")
        arrayList(3).Add(UDFString4)
        arrayList(4).Add("UserDefinedNumber")
        arrayList(4).Add(UDFNumber)
        arrayList(5).Add("UserDefinedDate")
        arrayList(5).Add(UDFDate)
        arrayList(6).Add("UserDefinedString5")
        arrayList(6).Add(UDFString5)
        arrayList(7).Add("UserDefinedString6")
        arrayList(7).Add(UDFString6)
        arrayList(8).Add("UserDefinedString7")
        arrayList(8).Add(UDFString7)
        arrayList(9).Add("UserDefinedString8")
        arrayList(9).Add(UDFString8)
        arrayList(10).Add("UserDefinedNumber2")
        arrayList(10).Add(UDFNumber2)

        Return arrayList
    End Function
    '====================================================================================================================================
    Private Function FieldsToHide() As String()
        ' Function to stop unused fields being displayed

        Dim hideFields As String() = {}

        ' Len returns 0 for both Nothing and "", so a column is hidden whether its lookup found no
        ' row value or an empty name.
        If Len(UDFString1) = 0 Then
            ' Concat followed by ToArray builds a new array on each match, so the column names
            ' keep the order in which the checks run.
            hideFields = hideFields.Concat(New String() {"UserDefinedString1"}).ToArray
        End If
        If Len(UDFString2) = 0 Then
            hideFields = hideFields.Concat(New String() {"UserDefinedString2"}).ToArray
        End If
        If Len(UDFString3) = 0 Then
            hideFields = hideFields.Concat(New String() {"UserDefinedString3"}).ToArray
        End If
        If Len(UDFString4) = 0 Then
            hideFields = hideFields.Concat(New String() {"UserDefinedString4"}).ToArray
        End If
        If Len(UDFNumber) = 0 Then
            hideFields = hideFields.Concat(New String() {"UserDefinedNumber"}).ToArray
        End If
        If Len(UDFDate) = 0 Then
            hideFields = hideFields.Concat(New String() {"UserDefinedDate"}).ToArray
        End If
        If Len(UDFString5) = 0 Then
            hideFields = hideFields.Concat(New String() {"UserDefinedString5"}).ToArray
        End If
        If Len(UDFString6) = 0 Then
            hideFields = hideFields.Concat(New String() {"UserDefinedString6"}).ToArray
        End If
        If Len(UDFString7) = 0 Then
            hideFields = hideFields.Concat(New String() {"UserDefinedString7"}).ToArray
        End If
        If Len(UDFString8) = 0 Then
            hideFields = hideFields.Concat(New String() {"UserDefinedString8"}).ToArray
        End If
        If Len(UDFNumber2) = 0 Then
            hideFields = hideFields.Concat(New String() {"UserDefinedNumber2"}).ToArray
        End If

        ' When every column has a name, this is an empty array and nothing is hidden. If only
        ' UDFDate and UDFNumber2 are unnamed, the result is {"UserDefinedDate",
        ' "UserDefinedNumber2"}.
        Return hideFields
    End Function
    '====================================================================================================================================
End Class
