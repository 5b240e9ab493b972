Imports System.Data.SqlClient
Imports ValnoRa

Partial Public Class ExtendedDataGridView
    Inherits System.Windows.Forms.UserControl

    'User control properties and procedures
    'ShowFilterList handles both filters and sort orders

#Region "properties"

    Property DataSource() As String
        Get
            Return mDataSource
        End Get
        Set(ByVal value As String)
            mDataSource = value
        End Set
    End Property

    Property DataSourceType() As String
        Get
            Return mDataSourceType
        End Get
        Set(ByVal value As String)
            mDataSourceType = value
        End Set
    End Property


    Property ColumnArrayList() As List(Of List(Of String))
        Get
            Return mcolumnarraylist
        End Get
        Set(ByVal value As List(Of List(Of String)))
            mcolumnarraylist = value
        End Set
    End Property

    Property ReplacementHeaderTextColumnArrayList() As List(Of List(Of String))
        Get
            Return mReplacementHeaderTextcolumnarraylist
        End Get
        Set(ByVal value As List(Of List(Of String)))
            mReplacementHeaderTextcolumnarraylist = value
        End Set
    End Property

    'ShowFilterList handles both filters and sort orders

    ReadOnly Property ShowFilterList() As String
        Get
            Dim temp As String = ""
            For Each item In filterlistarray
                temp += item & vbNewLine
            Next
            ' Both lists must be set before this is read; a Nothing list throws. Output looks like
            ' "f1" & vbNewLine & vbNewLine & "SortOrder: s1" & vbNewLine.
            If sortorderarray.Count > 0 Then
                temp += vbNewLine & "SortOrder: "
            End If
            For Each item In sortorderarray
                temp += item & vbNewLine
            Next
            Return temp
        End Get
    End Property

    Property DetailsForm As String
        Get
            Return mDetailsForm
        End Get
        Set(ByVal value As String)
            mDetailsForm = value
        End Set

    End Property

    Property ParentGridForm As Form
        Get
            Return mParentGridForm
        End Get

        Set(ByVal value As Form)
            mParentGridForm = value
        End Set
    End Property

    ReadOnly Property SelectedRecordID() As Integer
        Get
            'column[1] always contains the recordID
            Try
                If Not mDetailsForm Is Nothing Then
                    ' With a details form, column 0 holds the button, so the ID is taken from
                    ' column 1.
                    Return DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(1).Value
                Else
                    'if no Details form/button then probably first column is ID column
                    Return DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(0).Value
                End If
            Catch ex As Exception
                ' With no current row, CurrentRow is Nothing and the access throws, so 0 is
                ' returned. A caller cannot tell this from a record whose ID is 0.
                Return 0
            End Try
        End Get
    End Property

    ReadOnly Property SelectedRowIndex() As Integer
        Get
            Try
                Return DataGridView1.CurrentRow.Index
            Catch ex As Exception
                Return 0
            End Try
        End Get
    End Property

    ReadOnly Property GetRowIndex(ID As Integer) As Integer
        Get
            Dim iRow As Integer
            Try
                For iRow = 0 To DataGridView1.RowCount - 1 Step 1
                    ' The grid must have a column named "ID".
                    If ID = DataGridView1.Rows(iRow).Cells("ID").Value Then Exit For
                Next
                ' If no row matches, the loop ends with iRow equal to RowCount, one past the last
                ' row.
                Return iRow
            Catch ex As Exception
                Return 0
            End Try
        End Get
    End Property

    ReadOnly Property SelectedCellValue(RowIndex As Integer, ColumnName As String) As String
        Get
            Try
                Return DataGridView1.Rows(RowIndex).Cells(ColumnName).Value.ToString
            Catch ex As Exception
                Return ""
            End Try
        End Get
    End Property

    ReadOnly Property RowCount() As Integer
        Get
            Try
                RowCount = DataGridView1.Rows.Count
            Catch ex As Exception
                Return 0
            End Try
        End Get
    End Property

    Property WhereClause() As String
        Get
            Return mWhereClause
        End Get
        Set(ByVal value As String)
            mWhereClause = value
        End Set
    End Property

    Property DefaultSortOrder() As String
        Get
            Return mDefaultSortOrder
        End Get
        Set(ByVal value As String)
            mDefaultSortOrder = value
        End Set
    End Property

    Property ShowFooter() As Boolean
        Get
            Return mShowFooter
        End Get
        Set(ByVal value As Boolean)
            mShowFooter = value
        End Set
    End Property

    Property FooterFields() As String
        Get
            Return mFooterFields
        End Get
        Set(ByVal value As String)
            mFooterFields = value
        End Set
    End Property

    Property FrozenColumns() As Integer
        Get
            Return mFrozenColumns
        End Get
        Set(ByVal value As Integer)
            mFrozenColumns = value
        End Set
    End Property

    Property HeaderFontSize() As Decimal
        Get
            Return mHeaderFontSize
        End Get
        Set(ByVal value As Decimal)
            mHeaderFontSize = value
        End Set
    End Property

    Property ColorCells() As Boolean
        Get
            Return mColorCells
        End Get
        Set(ByVal value As Boolean)
            mColorCells = value
        End Set
    End Property


    Property ColumnsToHide As String()
        Get
            Return mColumnsToHide
        End Get
        Set(ByVal value As String())
            mColumnsToHide = value
        End Set
    End Property

    Property ColumnsToIncludeinSQLbutNotDisplay As String()
        Get
            Return mColumnsToIncludeinSQLbutNotDisplay
        End Get
        Set(ByVal value As String())
            mColumnsToIncludeinSQLbutNotDisplay = value
        End Set
    End Property


    Property RetainFilterFields As Boolean
        Get
            If mRetainFilterFields Then
                Return mRetainFilterFields
            Else
                Return False
            End If
        End Get
        Set(ByVal value As Boolean)
            mRetainFilterFields = value
        End Set
    End Property

    ReadOnly Property ColumnArrayListName As String
        Get
            Return mColumnArrayListName
        End Get
    End Property

    Property DataViewName As String
        Get
            Return mDataViewName
        End Get
        Set(ByVal value As String)
            mDataViewName = value
        End Set
    End Property


    Property ShowOrigAdj As Boolean
        Get
            Return mShowOrigAdj
        End Get
        Set(ByVal value As Boolean)
            mShowOrigAdj = value
        End Set
    End Property

    Property ShowNationalColourCoding As Boolean
        Get
            Return mShowNationalColourCoding
        End Get
        Set(ByVal value As Boolean)
            mShowNationalColourCoding = value
        End Set
    End Property


#End Region

#Region "Public methods"


    Private Sub ExtendedDataGridView_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        'Set GridView to Double Buffered to avoid flicker when scrolling
        Dim MB As New GridViewDoubleBuffer()
        MB.MakeGridViewDoubleBuffered(DataGridView1)
        ' The limit is read once per load, not on every rebinding.
        Set_mGridColour_FooterLimit()

    End Sub

    Private Sub Set_mGridColour_FooterLimit()
        'moved from DataGridView1_DataBindingComplete
        mGridColour_FooterLimit = 0    'initialise
        Dim GridColour_FooterLimit As Integer = 0
        Dim TempStr As String
        Try
            'SystemSettingValueID = 3 used to round to whole numbers in Grid Colour coding
            TempStr = SQLData.GetSingleSQLStringValue("SELECT COALESCE(SystemSettingValue, DefaultValue) FROM SystemSettingValue WHERE SystemSettingID = 3")
            ' CInt rounds, so "10.6" becomes 11. A failed query, an empty value or non-numeric
            ' text all leave the limit at 0.
            GridColour_FooterLimit = CInt(TempStr)
            mGridColour_FooterLimit = GridColour_FooterLimit
        Catch ex As Exception
            mGridColour_FooterLimit = 0
        End Try
    End Sub


    Public Sub BindGrid()

        'List 0 fieldName
        'List 1 Width(if 0 then last column stretch is applied), preceding list's width MUST be > 0 
        'List 2 datatype
        'List 3 Column Header Text (on more than 1 row, set Text to "~"" to get word wrap column)
        'List 4 Column visibilty
        'List 5 column alignment

        Try
            If Not IsNothing(mDataSource) Then
                Try
                    'Clear the column header before we bind the datasource, columns are bound with different data types for different datasources
                    If Not IsNothing(DataGridView1.Columns) = True Then
                        DataGridView1.Columns.Clear()
                    End If
                Catch ex As Exception

                End Try

                'Removing previous datasource should fix problem of extra columns
                DataGridView1.DataSource = Nothing

                Dim dbConnection As New DBConnectionString
                Dim strConn As String = dbConnection.DatabaseConnectionString

                If dbConnection.ConnectionOK = True Then

                    Try

                        Using sconn As New SqlConnection(strConn)

                            Using scmd As New SqlCommand(SQLSELECTString(mDataSource), sconn)

                                scmd.CommandType = CommandType.Text
                                scmd.CommandTimeout = dbConnection.Timeout

                                Using sAdapter As New SqlDataAdapter(scmd)

                                    Using odt As New DataTable()

                                        sAdapter.Fill(odt)

                                        'Avoid auto generating columns so they are added going forwards only once
                                        DataGridView1.AutoGenerateColumns = False

                                        SetGridHeaders()

                                        SetColumnFormat()

                                        'add edit button when needed
                                        If Not mDetailsForm Is Nothing Then
                                            AddButtontoEachRow()
                                        End If

                                        ' dt_mem is assigned before ApplyFilter so later filtering
                                        ' works on the table just loaded.
                                        dt_mem = odt    'to allow later grid filtering

                                        ApplyFilter()

                                        'Update row count
                                        UpdateRowcount()

                                    End Using

                                End Using

                            End Using

                        End Using

                        'DataGridView  Styling Properties
                        DataGridView1.RowHeadersWidth = 25
                        DataGridView1.RowsDefaultCellStyle.BackColor = Color.White
                        DataGridView1.AlternatingRowsDefaultCellStyle.BackColor = Color.Azure
                        DataGridView1.GridColor = Color.LightGray

                        'Handling frozen columns
                        If mFrozenColumns > 0 Then
                            ' Freezing a DataGridView column also freezes every column to its
                            ' left, so FrozenColumns = 2 keeps columns 0 to 2 fixed. The index
                            ' must be below the column count, or the outer catch reports it.
                            DataGridView1.Columns(mFrozenColumns).Frozen = True
                        End If

                    Catch ex As Exception
                        ErrMsgbox.Show("There was a problem with binding the datasource." & vbCrLf & ex.Message, ex.StackTrace)
                    End Try
                End If


            End If



        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try

    End Sub

#End Region


#Region "Event Handlers"

    Private Sub DataGridView1_DataBindingComplete(sender As Object, e As Windows.Forms.DataGridViewBindingCompleteEventArgs) Handles DataGridView1.DataBindingComplete
        Try

            ' Leaves no row highlighted after each bind.
            DataGridView1.ClearSelection()
            'Set Row Count
            UpdateRowcount()

        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try

    End Sub

#End Region

#Region "Private functions"
    ''' <summary>
    ''' Build the SQL select string using the values from the CSV array
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function SQLSELECTString(ByVal strDatasource As String) As String
        Dim sqlselect As String
        Dim i As Integer
        Dim temp As String

        'if procedure name start with Exec
        If mDataSourceType = "Stored Procedure" Then
            ' A stored procedure call ignores the column list, hidden columns, retained filter
            ' fields and WhereClause.
            sqlselect = "EXEC " & strDatasource
        Else
            ' Loop through the columns and add them to the SELECT string
            i = 0
            temp = ""

            sqlselect = "SELECT "
            Dim j As Integer = 0
            Dim skip As Boolean = False

            For i = 0 To ColumnArrayList.Count - 1
                'Skip columns
                If IsNothing(ColumnsToHide) = False Then
                    For j = 0 To ColumnsToHide.Count - 1
                        If ColumnArrayList(i)(0) = ColumnsToHide(j) Then
                            skip = True
                        End If
                    Next
                End If
                If skip = False Then
                    ' The type text "System.String", in any casing, gets the string treatment. The
                    ' column is re-aliased under its own name so DataPropertyName still binds,
                    ' NULL arrives as "" and trailing blanks are trimmed.
                    If String.Equals(ColumnArrayList(i)(2), "System.String", StringComparison.OrdinalIgnoreCase) Then
                        temp = "ISNULL(RTRIM(" & ColumnArrayList(i)(0) & "),'') AS " & ColumnArrayList(i)(0) & ", "
                    Else
                        temp = ColumnArrayList(i)(0) & ", "
                    End If
                    sqlselect = sqlselect & temp
                End If
                skip = False
            Next

            'Get the list of filter fields to be included in SQL
            If mRetainFilterFields Then
                Dim filterColumn As String = ""
                If Not filterlistarray Is Nothing Then
                    If filterlistarray.Count > 0 Then
                        For Each filterItem As String In filterlistarray
                            ' Each filter item must contain a space: the field is the text before
                            ' the first space with "(" removed, e.g. "(Surname LIKE 'A%')" gives
                            ' "Surname". With no space InStr returns 0 and Substring is given
                            ' length -1, which throws.
                            filterColumn = filterItem.Substring(0, InStr(filterItem, " ") - 1)
                            sqlselect += Replace(filterColumn, "(", "") & ", "
                        Next
                    End If
                End If
                Dim sortorderColumn As String = ""
                If Not sortorderarray Is Nothing Then
                    If sortorderarray.Count > 0 Then
                        For Each sortorderitem As String In sortorderarray
                            ' Sort items keep the text before the first space, e.g. "Surname DESC"
                            ' gives "Surname". A bracket is not stripped here.
                            sortorderColumn = sortorderitem.Substring(0, InStr(sortorderitem, " ") - 1)
                            sqlselect += sortorderColumn & ", "
                        Next
                    End If
                End If

            End If

            If Len(sqlselect) > 0 Then
                ' Drops the trailing ", " left by the last added field. This relies on at least
                ' one field having been added.
                sqlselect = Mid(sqlselect, 1, Len(sqlselect) - 2)
            End If

            ' Then add the FROM part of the SELECT string
            sqlselect = sqlselect & " FROM " & strDatasource

            'Add the WHERE filter clause if required
            sqlselect = sqlselect & " WHERE 1=1 "
            ' Len of Nothing is 0, so an unset WhereClause adds nothing.
            If Len(mWhereClause) > 0 Then
                sqlselect += " AND " & mWhereClause
            End If


        End If
        SQLSELECTString = sqlselect
    End Function

    ''' <summary>
    ''' Set grid Header text per the values field specified in columnarraylist(3), can be over several lines
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetGridHeaders()
        'set the header text for each of the gridview columns
        Dim i = 0
        Dim i2 = 0
        ' Creates one unbound text column per list row. Column order follows ColumnArrayList, and
        ' the ID reads in SelectedRecordID depend on that order.
        DataGridView1.ColumnCount = ColumnArrayList.Count

        If mDetailsForm Is Nothing Then
            ' Without a details form there is no button column, so column 0 is hidden here.
            DataGridView1.Columns(0).Visible = False
        Else
            DataGridView1.Columns(0).Name = "Details"
            DataGridView1.Columns(0).HeaderText = ""
            DataGridView1.Columns(0).Width = 20
        End If

        For i = 0 To ColumnArrayList.Count - 1
            ' This also renames column 0 after ColumnArrayList(0)(0), replacing the "Details" name
            ' set above. Row 0 of the list therefore governs the first column in both cases.
            DataGridView1.Columns(i).Name = ColumnArrayList(i)(0)
            DataGridView1.Columns(i).DataPropertyName = ColumnArrayList(i)(0)
        Next

        'to handle the word wraps showing the header text to several lines
        For i = 0 To ColumnArrayList.Count - 1


            ' Formatting is applied only when List 4 is exactly "True". The assignment further
            ' down converts List 4 to Boolean, so it must read as True or False.
            If ColumnArrayList(i)(4) = "True" Then

                'Handling columns to hide
                Dim hidecolumn As Boolean = True

                If Not mColumnsToHide Is Nothing Then
                    If mColumnsToHide.Length > 0 Then
                        For Each sColumn As String In mColumnsToHide
                            ' hidecolumn stays True only when the column is not listed in
                            ' mColumnsToHide. Only such columns get width, type and header text
                            ' from the list.
                            If sColumn = DataGridView1.Columns(i).Name Then
                                hidecolumn = False
                                Exit For
                            End If
                        Next
                    End If
                End If

                If hidecolumn = True Then
                    'Dont assign a Frozen column with fill weighting
                    If mFrozenColumns = 0 Then
                        DataGridView1.Columns(i).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
                        DataGridView1.Columns(i).FillWeight = CSng(ColumnArrayList(i)(1))
                    Else
                        DataGridView1.Columns(i).Width = CInt(ColumnArrayList(i)(1))
                    End If
                    DataGridView1.Columns(i).ValueType = Type.GetType(ColumnArrayList(i)(2))
                    DataGridView1.Columns(i).HeaderText = ColumnArrayList(i)(3)

                    'Handling Header FontSize
                    If mHeaderFontSize > 0 Then
                        ' The font applies to all headers, so it is the same on every pass.
                        DataGridView1.ColumnHeadersDefaultCellStyle.Font = New Font("Microsoft Sans Serif", mHeaderFontSize)
                    End If

                    'Handling Header Text Replacements, contained within the GridControl definition - for replacing whole column text and not just a pattern

                    If Not ReplacementHeaderTextColumnArrayList Is Nothing Then

                        For i2 = 0 To ReplacementHeaderTextColumnArrayList.Count - 1
                            ' Matching is on the whole header text and uses the already replaced
                            ' text, so entries A to B then B to C leave the header as C.
                            If DataGridView1.Columns(i).HeaderText = ReplacementHeaderTextColumnArrayList(i2)(0) Then
                                DataGridView1.Columns(i).HeaderText = ReplacementHeaderTextColumnArrayList(i2)(1)
                            End If
                        Next
                    End If

                End If
            End If
            ' This resets visibility for every column from List 4, including column 0 after it was
            ' hidden above.
            DataGridView1.Columns(i).Visible = ColumnArrayList(i)(4)
        Next

        'Handle the ColumnsToHide array to manipulate what columns are displayed from the SQL command itself, not based upon the ArrayList
        If Not mColumnsToHide Is Nothing Then
            If mColumnsToHide.Length > 0 Then
                For Each sColumn As String In mColumnsToHide
                    ' Every name must match a created column; an unknown name throws and BindGrid
                    ' reports it.
                    DataGridView1.Columns(sColumn).Visible = False
                Next
            End If
        End If

        'Handle the ColumnsToIncludeinSQLbutNotDisplay array to hide columns otherwise included for other purposes (eg FullName for the SQL "Full Name" column
        If Not mColumnsToIncludeinSQLbutNotDisplay Is Nothing Then
            If mColumnsToIncludeinSQLbutNotDisplay.Length > 0 Then
                For Each sColumn As String In mColumnsToIncludeinSQLbutNotDisplay
                    ' Same rule: names must be fields in ColumnArrayList, or the lookup throws.
                    DataGridView1.Columns(sColumn).Visible = False
                Next
            End If
        End If

    End Sub

#End Region

End Class
