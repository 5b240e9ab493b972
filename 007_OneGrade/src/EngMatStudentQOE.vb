''' <summary>
''' A form that lists students' English and Maths learning aims in a grid, renaming or hiding the
''' six user-defined Student columns according to the names configured for them in
''' UserDefinedFields. The constructor must call GetUDFs before building the header replacements and
''' hidden-column list, because both read the name fields it fills. A label reports which points
''' scheme a system setting flag selects. Ticking the invalid-grades box rebuilds the grid's where
''' clause and rebinds it.
''' </summary>
Public Class EngMatStudentQOE

	''' <summary>
	''' Each of these six fields holds the configured display name for one user-defined Student
	''' column. An empty or missing name means that column is hidden.
	''' </summary>
	Dim UDFString1 As String
	Dim UDFString2 As String
	Dim UDFString3 As String
	Dim UDFString4 As String
	Dim UDFNumber As String
	Dim UDFDate As String

	Public Sub New()

		' This call is required by the designer.
		InitializeComponent()
		' Any failure during setup is only reported in a message box, so the form can still open
		' with a partly configured grid.
		Try
			' Add any initialization after the InitializeComponent() call.
			GetUDFs()
			Dim Sources As New DataSourceColumnSpecification
			ExtendedDataGridView1.DataSource = "vEngMatStudentEntryLearningAim"
			ExtendedDataGridView1.ColumnArrayList = Sources.vEngMatStudentEntryLearningAimColumnList
			ExtendedDataGridView1.ReplacementHeaderTextColumnArrayList = ColumnHeaderReplacementTextArrayList()
			ExtendedDataGridView1.DetailsForm = "EngMatStudentQOE_Details"
			ExtendedDataGridView1.ParentGridForm = Me
			ExtendedDataGridView1.BorderStyle = BorderStyle.None
			ExtendedDataGridView1.ColumnsToHide = FieldsToHide()
			' Rows are sorted by newest academic year first, then alphabetically by student and
			' aim.
			ExtendedDataGridView1.DefaultSortOrder = "AcademicYearID DESC, Surname ASC, Forenames ASC, StudentRef ASC, LearningAimRefTitle ASC"
			ExtendedDataGridView1.ColorCells = True
			' Binding comes after every grid property is set, so the first load uses them.
			ExtendedDataGridView1.BindGrid()
			LoadInformationLabel()
		Catch ex As Exception
			ErrMsgbox.Show(ex.Message, ex.StackTrace)
		End Try
	End Sub
	Public Sub GridRefresh()
		ExtendedDataGridView1.RefreshGrid()
	End Sub

	Private Sub LoadInformationLabel()
		Try
			' The flag text is converted to Boolean. If the value is null or cannot be converted,
			' the exception is swallowed and the label keeps its designer text.
			If CType(GetSingleSQLStringValue("SELECT [Value] FROM SystemSettingFlag WHERE [ID] = 22"), Boolean) = True Then
				lblSystemSetting_PointsInfo.Text = "The Summary is using the new English/Maths Points scheme from 19/20 onwards (System Setting)"
			Else
				lblSystemSetting_PointsInfo.Text = "The Summary is using the old English/Maths Points scheme prior to 19/20 (System Setting)"
			End If
		Catch ex As Exception
		End Try
	End Sub

	Private Sub chkShowUnmapped_CheckedChanged(sender As Object, e As EventArgs)
		ApplyCheckboxFilter()
	End Sub
	Private Sub ChkShowInvalidGrades_CheckedChanged(sender As Object, e As EventArgs) Handles ChkShowInvalidGrades.CheckedChanged
		ApplyCheckboxFilter()
	End Sub
	Private Sub ApplyCheckboxFilter()
		Try
			' The "1=1" base always holds, so conditions can be appended with AND. With the box
			' unchecked, no rows are excluded. With it checked, the clause becomes "1=1 AND
			' ValidGrade = 'Red'".
			Dim CheckFilter As String = "1=1"
			If Me.ChkShowInvalidGrades.Checked Then
				CheckFilter &= " AND ValidGrade = 'Red'"
			Else
				CheckFilter &= ""
			End If
			Me.ExtendedDataGridView1.WhereClause = CheckFilter
			Me.ExtendedDataGridView1.ClearFilter()
			Me.ExtendedDataGridView1.BindGrid()
			Me.ExtendedDataGridView1.RefreshGrid()
		Catch ex As Exception
			ErrMsgbox.Show(ex.Message, ex.StackTrace)
		End Try
	End Sub
	''' <summary>
	''' Each query returns the display name configured for one user-defined column. Len treats a
	''' Nothing result as length 0, so FieldsToHide hides that column.
	''' </summary>
	Private Sub GetUDFs()
		UDFString1 = GetSingleSQLStringValue("SELECT UserDefinedFields.UserDefinedName FROM UserDefinedFields WHERE TableName = 'Student' AND SystemName = 'UserDefinedString1'")
		UDFString2 = GetSingleSQLStringValue("SELECT UserDefinedFields.UserDefinedName FROM UserDefinedFields WHERE TableName = 'Student' AND SystemName = 'UserDefinedString2'")
		UDFString3 = GetSingleSQLStringValue("SELECT UserDefinedFields.UserDefinedName FROM UserDefinedFields WHERE TableName = 'Student' AND SystemName = 'UserDefinedString3'")
		UDFString4 = GetSingleSQLStringValue("SELECT UserDefinedFields.UserDefinedName FROM UserDefinedFields WHERE TableName = 'Student' AND SystemName = 'UserDefinedString4'")
		UDFNumber = GetSingleSQLStringValue("SELECT UserDefinedFields.UserDefinedName FROM UserDefinedFields WHERE TableName = 'Student' AND SystemName = 'UserDefinedNumber'")
		UDFDate = GetSingleSQLStringValue("SELECT UserDefinedFields.UserDefinedName FROM UserDefinedFields WHERE TableName = 'Student' AND SystemName = 'UserDefinedDate'")
	End Sub
	''' <summary>
	''' Each inner list is a pair: the grid's column name first, then its replacement header. For
	''' example, item 0 is {"UserDefinedString1", UDFString1}. The order within each pair must stay
	''' fixed.
	''' </summary>
	Private Function ColumnHeaderReplacementTextArrayList() As List(Of List(Of String))
		Dim ArrayList As New List(Of List(Of String)) From {New List(Of String),
															 New List(Of String),
															 New List(Of String),
															 New List(Of String),
															 New List(Of String),
															 New List(Of String)}
		ArrayList(0).Add("UserDefinedString1")
		ArrayList(0).Add(UDFString1)
		ArrayList(1).Add("UserDefinedString2")
		ArrayList(1).Add(UDFString2)
		ArrayList(2).Add("UserDefinedString3")
		ArrayList(2).Add(UDFString3)
		ArrayList(3).Add("UserDefinedString4")
		ArrayList(3).Add(UDFString4)
		ArrayList(4).Add("UserDefinedNumber")
		ArrayList(4).Add(UDFNumber)
		ArrayList(5).Add("UserDefinedDate")
		ArrayList(5).Add(UDFDate)
		Return ArrayList
	End Function

	Private Function FieldsToHide() As String()
		Dim StringLength As Integer
		' The array starts empty (upper bound -1). A column is appended only when its configured
		' name has length 0. If only UDFString2 and UDFDate are empty, the result is
		' {"UserDefinedString2", "UserDefinedDate"}.
		Dim HiddenFields(-1) As String
		StringLength = (Len(UDFString1))
		If (StringLength = 0) Then
			HiddenFields = HiddenFields.Concat(New String() {"UserDefinedString1"}).ToArray
		End If
		StringLength = (Len(UDFString2))
		If (StringLength = 0) Then
			HiddenFields = HiddenFields.Concat(New String() {"UserDefinedString2"}).ToArray
		End If
		StringLength = (Len(UDFString3))
		If (StringLength = 0) Then
			HiddenFields = HiddenFields.Concat(New String() {"UserDefinedString3"}).ToArray
		End If
		StringLength = (Len(UDFString4))
		If (StringLength = 0) Then
			HiddenFields = HiddenFields.Concat(New String() {"UserDefinedString4"}).ToArray
		End If
		StringLength = (Len(UDFNumber))
		If (StringLength = 0) Then
			HiddenFields = HiddenFields.Concat(New String() {"UserDefinedNumber"}).ToArray
		End If
		StringLength = (Len(UDFDate))
		If (StringLength = 0) Then
			HiddenFields = HiddenFields.Concat(New String() {"UserDefinedDate"}).ToArray
		End If
		Return HiddenFields
	End Function

End Class
