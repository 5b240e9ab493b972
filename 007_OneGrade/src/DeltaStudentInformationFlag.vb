' Shows rows of the view vDelta_Student_InformationFlag in an ExtendedDataGridView, filtered to
' the academic year picked in cboAcademicYearID, with the eighteen StudentFlagValue columns given
' labels from Delta_Student_InformationFlag_Definition. The constructor fills the year combo and
' selects the current year, then reads the eighteen labels into the fields, then binds the grid.
' LoadGrid reads the combo selection and the label fields at bind time.
' ColumnHeaderReplacementTextArrayList turns each label into a header pair. FieldsToHide hides
' each column whose label came back empty. Committing a new year in the combo runs LoadGrid again
' with the same labels.
Imports System.Data.SqlClient

Public Class DeltaStudentInformationFlag

    ''' <summary>
    ''' Each field holds the header label for the matching StudentFlagValue column. It starts as an
    ''' empty string, so FieldsToHide hides that column until GetUDFs has put a non-empty label in
    ''' it.
    ''' </summary>
    Private StudentFlagValue1 As String = ""
    Private StudentFlagValue2 As String = ""
    Private StudentFlagValue3 As String = ""
    Private StudentFlagValue4 As String = ""
    Private StudentFlagValue5 As String = ""
    Private StudentFlagValue6 As String = ""
    Private StudentFlagValue7 As String = ""
    Private StudentFlagValue8 As String = ""
    Private StudentFlagValue9 As String = ""
    Private StudentFlagValue10 As String = ""
    Private StudentFlagValue11 As String = ""
    Private StudentFlagValue12 As String = ""
    Private StudentFlagValue13 As String = ""
    Private StudentFlagValue14 As String = ""
    Private StudentFlagValue15 As String = ""
    Private StudentFlagValue16 As String = ""
    Private StudentFlagValue17 As String = ""
    Private StudentFlagValue18 As String = ""

    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()
        ' The order matters. The combo must be filled before LoadGrid reads its SelectedValue.
        ' GetUDFs must run before LoadGrid, because the header pairs and the hidden-column list
        ' are built from the fields during the bind.
        Load_cboAcademicYearID()
        GetUDFs()
        LoadGrid()
        ' Add any initialization after the InitializeComponent() call.
    End Sub

    Private Sub LoadGrid()
        Dim sWhereClause As String = ""

        ' The combo has no selected value when the year query failed, when the connection check
        ' was false, or when it returned no rows. In that case the grid gets no filter and shows
        ' every academic year.
        If IsNothing(cboAcademicYearID.SelectedValue) Then
            sWhereClause = ""
        Else
            ' Single quotes are doubled before the value is wrapped in quotes. For example, a
            ' value of Y'1 becomes 'Y''1', and the clause becomes AcademicYearID = 'Y''1'.
            sWhereClause = "'" & cboAcademicYearID.SelectedValue.ToString.Replace("'", "''") & "'"
        End If

        Try
            Dim DSCS As New DataSourceColumnSpecification
            ' The grid is given the view's name as a string, not a data object. The column list
            ' and sort order below are set alongside it before BindGrid is called.
            ExtendedDataGridView1.DataSource = "vDelta_Student_InformationFlag"
            ExtendedDataGridView1.ColumnArrayList = DSCS.vDelta_StudentInformationFlagColumnList
            ExtendedDataGridView1.DefaultSortOrder = "ID ASC"
            ' The header pairs are rebuilt from the label fields on every call. Labels read once
            ' by GetUDFs are reused on each year change.
            ExtendedDataGridView1.ReplacementHeaderTextColumnArrayList = ColumnHeaderReplacementTextArrayList()

            If Len(sWhereClause) = 0 Then
                ExtendedDataGridView1.WhereClause = ""
            Else
                ' The leading space is kept exactly as the grid receives it; the clause has no
                ' WHERE keyword.
                ExtendedDataGridView1.WhereClause = " AcademicYearID = " & sWhereClause
            End If

            ' The list of hidden columns is also worked out again on each bind, from the same
            ' label fields.
            ExtendedDataGridView1.ColumnsToHide = FieldsToHide()
            ExtendedDataGridView1.ParentGridForm = Me
            ExtendedDataGridView1.BorderStyle = BorderStyle.None
            ' BindGrid comes last, so every property set above is in place when the grid loads.
            ExtendedDataGridView1.BindGrid()
        Catch ex As Exception
            ' Any failure while setting up or binding is shown in a message box and not rethrown.
            ' The constructor therefore goes on, and the form still opens.
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    Private Sub Load_cboAcademicYearID()
        Dim conn As New DBConnectionString
        Dim strConnString As String = conn.DatabaseConnectionString
        ' When the connection check is false, the combo is left without a data source. LoadGrid
        ' then finds no selected value and binds without a year filter.
        If conn.ConnectionOK = True Then 'Connect

            Try
                Dim strSQL As String
                ' Only years with Visible = 1 are listed, in the order of the Order column. That
                ' column name is bracketed because ORDER is a SQL keyword.
                strSQL = "SELECT AcademicYearID " _
                    & "FROM AcademicYear " _
                    & "WHERE Visible = 1 " _
                    & "ORDER BY [Order] "

                Using CN As New SqlClient.SqlConnection(strConnString)
                    CN.Open()
                    Using CMD As New SqlClient.SqlCommand(strSQL, CN)
                        Dim rdr As SqlDataReader = CMD.ExecuteReader
                        Dim dt As New DataTable()
                        dt.Load(rdr)
                        ' ValueMember and DisplayMember both point at AcademicYearID, so the text
                        ' shown is the same as the value used in LoadGrid's filter.
                        cboAcademicYearID.ValueMember = "AcademicYearID"
                        cboAcademicYearID.DisplayMember = "AcademicYearID"
                        cboAcademicYearID.DataSource = dt
                    End Using
                End Using

                ' The database function works out the current academic year from the server's
                ' GetDate(). A blank result leaves in place whatever selection the binding above
                ' produced.
                Dim CurrentAcademicYearID As String = SQLData.GetSingleSQLStringValue("SELECT dbo.GetAcademicYearFromDate(GetDate())")
                If Not String.IsNullOrWhiteSpace(CurrentAcademicYearID) Then
                    ' Setting SelectedValue from code does not raise SelectionChangeCommitted. The
                    ' first grid load therefore comes only from the constructor's call to
                    ' LoadGrid.
                    cboAcademicYearID.SelectedValue = CurrentAcademicYearID
                End If

            Catch ex As Exception
                ' Connection and query errors are reported in a message box and then swallowed.
                ' The combo stays as far as it got, and construction goes on to GetUDFs and
                ' LoadGrid.
                ErrMsgbox.Show("There was a problem connecting to the SQL Server Database." & vbCrLf _
                               & "" & ex.Message, ex.StackTrace)
            Finally
                'NOTE: Leave code here even if not used as the finally statement is here for
                ' future code changes.
            End Try

        End If 'Connect

    End Sub

    ''' <summary>
    ''' SelectionChangeCommitted fires only when the user commits a choice, so each pick of a year
    ''' rebinds the grid once with the new filter.
    ''' </summary>
    Private Sub cboAcademicYearID_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboAcademicYearID.SelectionChangeCommitted
        Try
            ' The wait cursor covers the rebind. The Finally block puts the default cursor back
            ' even if LoadGrid throws.
            Cursor.Current = Cursors.WaitCursor
            LoadGrid()
        Catch ex As Exception
        Finally
            Cursor.Current = Cursors.Default
        End Try
    End Sub

    Private Sub GetUDFs()
        ' Each query returns DisplayName, or SystemName when DisplayName is NULL or empty. For
        ' example, a row with DisplayName NULL gives the label StudentFlagValue1. Rows with
        ' IsVisible other than 1 are filtered out, so a hidden definition returns no label at all.
        StudentFlagValue1 = SQLData.GetSingleSQLStringValue("SELECT (CASE WHEN ISNULL(DisplayName,'') = '' THEN SystemName ELSE DisplayName END) FROM Delta_Student_InformationFlag_Definition WHERE SystemName = 'StudentFlagValue1' AND IsVisible = 1")
        StudentFlagValue2 = SQLData.GetSingleSQLStringValue("SELECT (CASE WHEN ISNULL(DisplayName,'') = '' THEN SystemName ELSE DisplayName END) FROM Delta_Student_InformationFlag_Definition WHERE SystemName = 'StudentFlagValue2' AND IsVisible = 1")
        StudentFlagValue3 = SQLData.GetSingleSQLStringValue("SELECT (CASE WHEN ISNULL(DisplayName,'') = '' THEN SystemName ELSE DisplayName END) FROM Delta_Student_InformationFlag_Definition WHERE SystemName = 'StudentFlagValue3' AND IsVisible = 1")
        StudentFlagValue4 = SQLData.GetSingleSQLStringValue("SELECT (CASE WHEN ISNULL(DisplayName,'') = '' THEN SystemName ELSE DisplayName END) FROM Delta_Student_InformationFlag_Definition WHERE SystemName = 'StudentFlagValue4' AND IsVisible = 1")
        StudentFlagValue5 = SQLData.GetSingleSQLStringValue("SELECT (CASE WHEN ISNULL(DisplayName,'') = '' THEN SystemName ELSE DisplayName END) FROM Delta_Student_InformationFlag_Definition WHERE SystemName = 'StudentFlagValue5' AND IsVisible = 1")
        StudentFlagValue6 = SQLData.GetSingleSQLStringValue("SELECT (CASE WHEN ISNULL(DisplayName,'') = '' THEN SystemName ELSE DisplayName END) FROM Delta_Student_InformationFlag_Definition WHERE SystemName = 'StudentFlagValue6' AND IsVisible = 1")
        StudentFlagValue7 = SQLData.GetSingleSQLStringValue("SELECT (CASE WHEN ISNULL(DisplayName,'') = '' THEN SystemName ELSE DisplayName END) FROM Delta_Student_InformationFlag_Definition WHERE SystemName = 'StudentFlagValue7' AND IsVisible = 1")
        StudentFlagValue8 = SQLData.GetSingleSQLStringValue("SELECT (CASE WHEN ISNULL(DisplayName,'') = '' THEN SystemName ELSE DisplayName END) FROM Delta_Student_InformationFlag_Definition WHERE SystemName = 'StudentFlagValue8' AND IsVisible = 1")
        StudentFlagValue9 = SQLData.GetSingleSQLStringValue("SELECT (CASE WHEN ISNULL(DisplayName,'') = '' THEN SystemName ELSE DisplayName END) FROM Delta_Student_InformationFlag_Definition WHERE SystemName = 'StudentFlagValue9' AND IsVisible = 1")
        StudentFlagValue10 = SQLData.GetSingleSQLStringValue("SELECT (CASE WHEN ISNULL(DisplayName,'') = '' THEN SystemName ELSE DisplayName END) FROM Delta_Student_InformationFlag_Definition WHERE SystemName = 'StudentFlagValue10' AND IsVisible = 1")
        StudentFlagValue11 = SQLData.GetSingleSQLStringValue("SELECT (CASE WHEN ISNULL(DisplayName,'') = '' THEN SystemName ELSE DisplayName END) FROM Delta_Student_InformationFlag_Definition WHERE SystemName = 'StudentFlagValue11' AND IsVisible = 1")
        StudentFlagValue12 = SQLData.GetSingleSQLStringValue("SELECT (CASE WHEN ISNULL(DisplayName,'') = '' THEN SystemName ELSE DisplayName END) FROM Delta_Student_InformationFlag_Definition WHERE SystemName = 'StudentFlagValue12' AND IsVisible = 1")
        StudentFlagValue13 = SQLData.GetSingleSQLStringValue("SELECT (CASE WHEN ISNULL(DisplayName,'') = '' THEN SystemName ELSE DisplayName END) FROM Delta_Student_InformationFlag_Definition WHERE SystemName = 'StudentFlagValue13' AND IsVisible = 1")
        StudentFlagValue14 = SQLData.GetSingleSQLStringValue("SELECT (CASE WHEN ISNULL(DisplayName,'') = '' THEN SystemName ELSE DisplayName END) FROM Delta_Student_InformationFlag_Definition WHERE SystemName = 'StudentFlagValue14' AND IsVisible = 1")
        StudentFlagValue15 = SQLData.GetSingleSQLStringValue("SELECT (CASE WHEN ISNULL(DisplayName,'') = '' THEN SystemName ELSE DisplayName END) FROM Delta_Student_InformationFlag_Definition WHERE SystemName = 'StudentFlagValue15' AND IsVisible = 1")
        StudentFlagValue16 = SQLData.GetSingleSQLStringValue("SELECT (CASE WHEN ISNULL(DisplayName,'') = '' THEN SystemName ELSE DisplayName END) FROM Delta_Student_InformationFlag_Definition WHERE SystemName = 'StudentFlagValue16' AND IsVisible = 1")
        StudentFlagValue17 = SQLData.GetSingleSQLStringValue("SELECT (CASE WHEN ISNULL(DisplayName,'') = '' THEN SystemName ELSE DisplayName END) FROM Delta_Student_InformationFlag_Definition WHERE SystemName = 'StudentFlagValue17' AND IsVisible = 1")
        StudentFlagValue18 = SQLData.GetSingleSQLStringValue("SELECT (CASE WHEN ISNULL(DisplayName,'') = '' THEN SystemName ELSE DisplayName END) FROM Delta_Student_InformationFlag_Definition WHERE SystemName = 'StudentFlagValue18' AND IsVisible = 1")
    End Sub

    ''' <summary>
    ''' Builds one two-item list per flag column: the column name first, then the header text. Index
    ''' i holds the pair for StudentFlagValue(i+1).
    ''' </summary>
    Private Function ColumnHeaderReplacementTextArrayList() As List(Of List(Of String))
        ' Each of the eighteen inner lists starts empty. The Add calls below then fill each one
        ' with exactly two strings, in the order name and then label.
        Dim ColHeaderRepTextArrayList As New List(Of List(Of String)) From {
            New List(Of String)(New String() {}),
            New List(Of String)(New String() {}),
            New List(Of String)(New String() {}),
            New List(Of String)(New String() {}),
            New List(Of String)(New String() {}),
            New List(Of String)(New String() {}),
            New List(Of String)(New String() {}),
            New List(Of String)(New String() {}),
            New List(Of String)(New String() {}),
            New List(Of String)(New String() {}),
            New List(Of String)(New String() {}),
            New List(Of String)(New String() {}),
            New List(Of String)(New String() {}),
            New List(Of String)(New String() {}),
            New List(Of String)(New String() {}),
            New List(Of String)(New String() {}),
            New List(Of String)(New String() {}),
            New List(Of String)(New String() {})}

        ' For example, if StudentFlagValue1 holds "Medical", this entry becomes
        ' {"StudentFlagValue1", "Medical"}.
        ColHeaderRepTextArrayList(0).Add("StudentFlagValue1")
        ColHeaderRepTextArrayList(0).Add(StudentFlagValue1)
        ColHeaderRepTextArrayList(1).Add("StudentFlagValue2")
        ColHeaderRepTextArrayList(1).Add(StudentFlagValue2)
        ColHeaderRepTextArrayList(2).Add("StudentFlagValue3")
        ColHeaderRepTextArrayList(2).Add(StudentFlagValue3)
        ColHeaderRepTextArrayList(3).Add("StudentFlagValue4")
        ColHeaderRepTextArrayList(3).Add(StudentFlagValue4)
        ColHeaderRepTextArrayList(4).Add("StudentFlagValue5")
        ColHeaderRepTextArrayList(4).Add(StudentFlagValue5)
        ColHeaderRepTextArrayList(5).Add("StudentFlagValue6")
        ColHeaderRepTextArrayList(5).Add(StudentFlagValue6)
        ColHeaderRepTextArrayList(6).Add("StudentFlagValue7")
        ColHeaderRepTextArrayList(6).Add(StudentFlagValue7)
        ColHeaderRepTextArrayList(7).Add("StudentFlagValue8")
        ColHeaderRepTextArrayList(7).Add(StudentFlagValue8)
        ColHeaderRepTextArrayList(8).Add("StudentFlagValue9")
        ColHeaderRepTextArrayList(8).Add(StudentFlagValue9)
        ColHeaderRepTextArrayList(9).Add("StudentFlagValue10")
        ColHeaderRepTextArrayList(9).Add(StudentFlagValue10)
        ColHeaderRepTextArrayList(10).Add("StudentFlagValue11")
        ColHeaderRepTextArrayList(10).Add(StudentFlagValue11)
        ColHeaderRepTextArrayList(11).Add("StudentFlagValue12")
        ColHeaderRepTextArrayList(11).Add(StudentFlagValue12)
        ColHeaderRepTextArrayList(12).Add("StudentFlagValue13")
        ColHeaderRepTextArrayList(12).Add(StudentFlagValue13)
        ColHeaderRepTextArrayList(13).Add("StudentFlagValue14")
        ColHeaderRepTextArrayList(13).Add(StudentFlagValue14)
        ColHeaderRepTextArrayList(14).Add("StudentFlagValue15")
        ColHeaderRepTextArrayList(14).Add(StudentFlagValue15)
        ColHeaderRepTextArrayList(15).Add("StudentFlagValue16")
        ColHeaderRepTextArrayList(15).Add(StudentFlagValue16)
        ColHeaderRepTextArrayList(16).Add("StudentFlagValue17")
        ColHeaderRepTextArrayList(16).Add(StudentFlagValue17)
        ColHeaderRepTextArrayList(17).Add("StudentFlagValue18")
        ColHeaderRepTextArrayList(17).Add(StudentFlagValue18)

        Return ColHeaderRepTextArrayList
    End Function

    ''' <summary>
    ''' Returns the column names whose labels are empty, in column order from 1 to 18. The grid uses
    ''' this list to hide columns that have no visible definition.
    ''' </summary>
    Private Function FieldsToHide() As String()
        ' Declaring the array with an upper bound of -1 makes a zero-length array. When no label
        ' is empty, the function returns an empty array rather than Nothing.
        Dim StrArray(-1) As String

        ' Len returns 0 both for an empty string and for Nothing, so a missing label hides its
        ' column either way.
        If Len(StudentFlagValue1) = 0 Then
            ' Concat followed by ToArray builds a new array one item longer each time. For
            ' example, if only labels 3 and 7 are empty, the result is {"StudentFlagValue3",
            ' "StudentFlagValue7"}.
            StrArray = StrArray.Concat(New String() {"StudentFlagValue1"}).ToArray
        End If

        If Len(StudentFlagValue2) = 0 Then
            StrArray = StrArray.Concat(New String() {"StudentFlagValue2"}).ToArray
        End If

        If Len(StudentFlagValue3) = 0 Then
            StrArray = StrArray.Concat(New String() {"StudentFlagValue3"}).ToArray
        End If

        If Len(StudentFlagValue4) = 0 Then
            StrArray = StrArray.Concat(New String() {"StudentFlagValue4"}).ToArray
        End If

        If Len(StudentFlagValue5) = 0 Then
            StrArray = StrArray.Concat(New String() {"StudentFlagValue5"}).ToArray
        End If

        If Len(StudentFlagValue6) = 0 Then
            StrArray = StrArray.Concat(New String() {"StudentFlagValue6"}).ToArray
        End If

        If Len(StudentFlagValue7) = 0 Then
            StrArray = StrArray.Concat(New String() {"StudentFlagValue7"}).ToArray
        End If

        If Len(StudentFlagValue8) = 0 Then
            StrArray = StrArray.Concat(New String() {"StudentFlagValue8"}).ToArray
        End If

        If Len(StudentFlagValue9) = 0 Then
            StrArray = StrArray.Concat(New String() {"StudentFlagValue9"}).ToArray
        End If

        If Len(StudentFlagValue10) = 0 Then
            StrArray = StrArray.Concat(New String() {"StudentFlagValue10"}).ToArray
        End If

        If Len(StudentFlagValue11) = 0 Then
            StrArray = StrArray.Concat(New String() {"StudentFlagValue11"}).ToArray
        End If

        If Len(StudentFlagValue12) = 0 Then
            StrArray = StrArray.Concat(New String() {"StudentFlagValue12"}).ToArray
        End If

        If Len(StudentFlagValue13) = 0 Then
            StrArray = StrArray.Concat(New String() {"StudentFlagValue13"}).ToArray
        End If

        If Len(StudentFlagValue14) = 0 Then
            StrArray = StrArray.Concat(New String() {"StudentFlagValue14"}).ToArray
        End If

        If Len(StudentFlagValue15) = 0 Then
            StrArray = StrArray.Concat(New String() {"StudentFlagValue15"}).ToArray
        End If

        If Len(StudentFlagValue16) = 0 Then
            StrArray = StrArray.Concat(New String() {"StudentFlagValue16"}).ToArray
        End If

        If Len(StudentFlagValue17) = 0 Then
            StrArray = StrArray.Concat(New String() {"StudentFlagValue17"}).ToArray
        End If

        If Len(StudentFlagValue18) = 0 Then
            StrArray = StrArray.Concat(New String() {"StudentFlagValue18"}).ToArray
        End If

        ' The array always lists the empty-labelled columns in column order, since the checks run
        ' from 1 to 18 and each one appends to the end.
        Return StrArray
    End Function

End Class
