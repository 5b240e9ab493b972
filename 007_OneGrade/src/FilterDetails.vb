' Presents a dialog for reviewing, trimming, saving and applying filter and sort expressions for
' one data view, storing named saved views in System_SavedView with their filter rows in
' System_SavedView_Filter and numbered sort rows in System_SavedView_Sort. The constructor copies
' the caller's lists into private ArrayLists, shows them, and binds cboSavedView to the saved
' views whose DataViewName matches. Selecting a saved view reads its filters, sorts and
' description back into the "selected" controls. An apply button fills the public Selected*
' properties, sets FilterDetails_Apply and closes, and the Closing handler turns that flag into
' FilterDetails_Cancel for the caller. The helpers that run SqlCommands each build a connection
' string from DBConnectionString and skip the command when ConnectionOK is false.
Imports System.Data.SqlClient

Public Class FilterDetails

    ''' <summary>
    ''' Private copies of the caller's filter and sort lists. Removals, saving and "apply current"
    ''' all work on these, so the ArrayList objects the caller passed in are not changed.
    ''' </summary>
    Private m_FilterListArray As New ArrayList
    Private m_SortOrderArray As New ArrayList

    Private m_DataViewName As String
    ''' <summary>
    ''' Set by SaveView to the ID returned by the new System_SavedView insert, or 0 when that insert
    ''' failed. It gates whether the filter and sort rows are written.
    ''' </summary>
    Private m_SavedViewID As Integer

    ''' <summary>
    ''' Shows the incoming lists, binds the saved-view list and, when a view ends up selected, shows
    ''' that view's details. It then copies the lists into the private fields before filling the
    ''' remove combo, so the combo mirrors the list that btnRemoveFilterItem edits. Any exception is
    ''' reported and the form is left partly set up.
    ''' </summary>
    Public Sub New(ParentForm As Form, DataViewName As String, ColumnArrayList As String, FilterListArray As ArrayList, SortOrderArray As ArrayList)
        Try
            ' This call is required by the designer.
            InitializeComponent()

            ShowFilter(FilterListArray, SortOrderArray)

            Load_cboSavedView(DataViewName)
            If Not IsNothing(cboSavedView.SelectedValue) Then
                ShowSelectedFilterSort()
            End If

            ' Each item is added to the form's own ArrayList, so later removals affect only
            ' m_FilterListArray and not the caller's list.
            For Each item In FilterListArray
                m_FilterListArray.Add(item)
            Next

            For Each item In SortOrderArray
                m_SortOrderArray.Add(item)
            Next

            ' Kept for later reloads of cboSavedView and as the DataViewName written when a view
            ' is saved.
            m_DataViewName = DataViewName

            ' If Screen is Risk Est_Act Then Activate Set As Default + Clear Buttons
            If ParentForm.Name = "Est_Act_VAAnalysis" Then
                btnSetAsDefault.Visible = True
                btnClearDefault.Visible = True
            End If

            ' Appends rather than replaces items, so it is called once, after the filter list has
            ' been copied.
            Load_cboRemoveFilterSection(m_FilterListArray)

        Catch ex As Exception
            ErrMsgbox.Show("There was a problem opening the Filter Details screen." & vbCrLf & ex.Message, ex.StackTrace)
        End Try
    End Sub
    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Try
            ' The Closing handler assigns this flag again from FilterDetails_Apply. That flag is
            ' still False on this path, so the result stays True.
            FilterDetails_Cancel = True

            Me.Close()
        Catch ex As Exception
            ErrMsgbox.Show("There was a problem closing the Filter Details screen." & vbCrLf & ex.Message, ex.StackTrace)
        End Try

    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs)

    End Sub
    ''' <summary>
    ''' Joins each entry followed by CRLF. For example, "A = 1" and "B &gt; 2" become "A = 1\r\nB
    ''' &gt; 2\r\n". An empty list leaves the label blank. The form's fields are not touched.
    ''' </summary>
    Private Sub ShowFilter(FilterListArray As ArrayList, SortOrderArray As ArrayList)
        Dim FilterString As String = ""
        Dim SortString As String = ""

        ' Create FilterString
        If FilterListArray.Count > 0 Then
            For Each FilterItem In FilterListArray
                FilterString += FilterItem & vbCrLf
            Next
        End If
        lblCurrentFilter.Text = FilterString

        ' Create Sort Order string
        If SortOrderArray.Count > 0 Then
            For Each SortItem In SortOrderArray
                SortString += SortItem & vbCrLf
            Next
        End If

        lblCurrentSort.Text = SortString
    End Sub

    Private Sub btnSaveView_Click(sender As Object, e As EventArgs) Handles btnSaveView.Click
        ' Saving current filter
        Try
            ' Trim makes a whitespace-only name count as empty, so "   " gets the prompt instead
            ' of a save.
            If Len(Trim(txtName.Text)) > 0 Then
                If SaveView() Then
                    ' After a successful save the button stays disabled so the same lists are not
                    ' saved again. The reload makes the new view appear in cboSavedView.
                    btnSaveView.Enabled = False
                    Load_cboSavedView(m_DataViewName)
                End If
            Else
                MsgBox("Please enter a name for the Saved Filter")
            End If
        Catch ex As Exception
            ErrMsgbox.Show("There was a problem Saving the Filter." & vbCrLf & ex.Message, ex.StackTrace)
        End Try

    End Sub

    Private Sub btnDeleteView_Click(sender As Object, e As EventArgs) Handles btnDeleteView.Click
        Dim CanDelete As Boolean = False

        Try
            ' SelectedItem is a row of the bound table, and index 1 is its Name column, which may
            ' carry the " (Default)" suffix. Any view whose name contains "[System]" is refused
            ' before the confirmation prompt.
            If cboSavedView.SelectedItem(1).ToString.Contains("[System]") Then
                MsgBox("You cannot delete a System Filter", MsgBoxStyle.Information, "OneGrade")
            Else
                If MsgBox("Delete the selected Saved Filter?", MsgBoxStyle.YesNo, "OneGrade") = MsgBoxResult.Yes Then
                    ' Check if user has selected a saved view
                    If IsNothing(cboSavedView.SelectedValue) Then
                        CanDelete = False
                    Else
                        ' A value that is present but blank also counts as no selection, so
                        ' nothing is deleted.
                        If String.IsNullOrWhiteSpace(cboSavedView.SelectedValue.ToString) Then
                            CanDelete = False
                        Else
                            CanDelete = True
                        End If
                    End If

                    If CanDelete Then
                        ' The sort rows and filter rows keyed by SavedViewID are removed before
                        ' the System_SavedView row itself. The list is then reloaded so the
                        ' deleted view disappears.
                        RemoveSortOrderList(cboSavedView.SelectedValue)
                        RemoveFilterList(cboSavedView.SelectedValue)
                        DeleteSavedView(cboSavedView.SelectedValue)
                        Load_cboSavedView(m_DataViewName)
                    End If
                End If
            End If
        Catch ex As Exception
            ErrMsgbox.Show("There was a problem deleting the Saved Filter." & vbCrLf & ex.Message, ex.StackTrace)
        End Try

    End Sub
    ''' <summary>
    ''' Writes a new saved view from txtName, txtDescription and the private lists. It returns False
    ''' when the name is already used for this data view or when any insert fails. An existing view
    ''' is never overwritten: a duplicate name only shows a message.
    ''' </summary>
    Private Function SaveView() As Boolean
        Dim SaveOK As Boolean = True
        Dim ID As Integer

        ' Single quotes are doubled before being placed inside the literals, so a name such as
        ' O'Neil becomes 'O''Neil'. Names are unique only within one DataViewName. A result of 0
        ' is taken to mean no view with this name exists.
        Dim SavedViewID As Integer = SQLData.GetSingleSQLIntegerValue("SELECT ID FROM System_SavedView WHERE Name = '" & Replace(txtName.Text, "'", "''") & "' AND DataViewName = '" & Replace(m_DataViewName, "'", "''") & "'")
        Dim databaseconnection As New DBConnectionString
        Dim constr As String = databaseconnection.DatabaseConnectionString

        ' Save the List of Columns
        If SavedViewID = 0 Then
            ' Add ID to System_SavedView table
            If databaseconnection.ConnectionOK Then
                Try
                    'Add values into SQL server database 
                    Using con As New SqlConnection(constr)
                        ' The INSERT and SELECT SCOPE_IDENTITY() run in one batch, so
                        ' ExecuteScalar returns the identity of the row just inserted. That value
                        ' is converted to Integer when assigned to ID.
                        Using cmd As New SqlCommand("INSERT System_SavedView (Name, DataViewName, DataViewDescription) VALUES (@Name, @DataViewName, @DataViewDescription); SELECT SCOPE_IDENTITY()", con)

                            cmd.Parameters.Add("@Name", SqlDbType.VarChar)
                            cmd.Parameters("@Name").Value = txtName.Text
                            cmd.Parameters.Add("@DataViewName", SqlDbType.VarChar)
                            cmd.Parameters("@DataViewName").Value = m_DataViewName
                            cmd.Parameters.Add("@DataViewDescription", SqlDbType.VarChar)
                            cmd.Parameters("@DataViewDescription").Value = txtDescription.Text

                            cmd.CommandType = CommandType.Text

                            con.Open()
                            ID = cmd.ExecuteScalar()
                            con.Close()

                        End Using
                    End Using
                Catch ex As Exception
                    SaveOK = False
                    ErrMsgbox.Show("There was a problem saving the data (System_SavedView) to the database." & vbCrLf & ex.Message, ex.StackTrace)
                    ' Resetting ID to 0 makes the filter and sort steps below skip, because both
                    ' require m_SavedViewID > 0.
                    ID = 0
                Finally
                    databaseconnection = Nothing
                End Try
            End If

            ' Save the list of Filter Items
            m_SavedViewID = ID
            ' Old filter rows under this ID are cleared before the inserts. A failed item makes
            ' the result False, but the loop still tries the remaining items.
            If m_FilterListArray.Count > 0 And m_SavedViewID > 0 Then
                If RemoveFilterList(ID) Then
                    For Each item In m_FilterListArray
                        If Not SaveFilterList(ID, item) Then
                            SaveOK = False
                        End If
                    Next
                End If
            End If

            ' Save the list of Sort Order items
            Dim OrderNo As Integer = 1
            ' OrderNo numbers the sort items by list position. For example, items "Name", "Date
            ' DESC" and "ID" are stored with Order 1, 2 and 3, and Load_SortString reads them back
            ' in that sequence.
            If m_SortOrderArray.Count > 0 And m_SavedViewID > 0 Then
                If RemoveSortOrderList(ID) Then
                    For Each item In m_SortOrderArray
                        If Not SaveSortOrderList(ID, item, OrderNo) Then
                            SaveOK = False
                        End If
                        OrderNo += 1
                    Next
                End If
            End If
        Else
            ' Nothing is written in this case, and the False result keeps btnSaveView enabled so
            ' another name can be tried.
            MsgBox("The Saved Filter name already exists")
            SaveOK = False
        End If

        Return SaveOK

    End Function

    ''' <summary>
    ''' Deletes every System_SavedView_Filter row for the given view. RemoveOK starts True, and only
    ''' a caught exception sets it to False.
    ''' </summary>
    Private Function RemoveFilterList(SavedViewID As Integer) As Boolean
        Dim RemoveOK As Boolean = True

        Dim databaseconnection As New DBConnectionString
        Dim constr As String = databaseconnection.DatabaseConnectionString

        If databaseconnection.ConnectionOK Then
            Try
                Using con As New SqlConnection(constr)
                    Using cmd As New SqlCommand("DELETE FROM System_SavedView_Filter WHERE SavedViewID = @SavedViewID", con)
                        cmd.Parameters.Add("@SavedViewID", SqlDbType.Int)
                        cmd.Parameters("@SavedViewID").Value = SavedViewID

                        cmd.CommandType = CommandType.Text

                        con.Open()
                        cmd.ExecuteNonQuery()
                        con.Close()
                    End Using
                End Using

            Catch ex As Exception
                RemoveOK = False
                ErrMsgbox.Show("There was a problem removing the existing Filter." & vbCrLf & ex.Message, ex.StackTrace)
            Finally
            End Try

        End If

        Return RemoveOK

    End Function

    ''' <summary>
    ''' Inserts one filter expression for a view. It returns False only when the insert throws. The
    ''' returned identity is read but not passed back.
    ''' </summary>
    Private Function SaveFilterList(SavedViewID As Integer, item As String) As Boolean
        Dim SaveOK As Boolean = True
        Dim ID As Integer

        ' Only expressions containing a LIKE literal are rewritten, and every "*" in them becomes
        ' the SQL wildcard "%". For example, Name LIKE 'Ab*' is stored as Name LIKE 'Ab%'.
        If item.Contains("LIKE '") Then
            item = Replace(item, "*", "%")
        End If

        ' Add Filter to System_SavedView_Filter
        Dim databaseconnection As New DBConnectionString
        Dim constr As String = databaseconnection.DatabaseConnectionString

        If databaseconnection.ConnectionOK Then
            Try
                'Add values into SQL server database 
                Using con As New SqlConnection(constr)
                    Using cmd As New SqlCommand("INSERT System_SavedView_Filter (SavedViewID, Expression) VALUES (@SavedViewID, @Expression); SELECT SCOPE_IDENTITY()", con)

                        cmd.Parameters.Add("@SavedViewID", SqlDbType.Int)
                        cmd.Parameters("@SavedViewID").Value = SavedViewID
                        cmd.Parameters.Add("@Expression", SqlDbType.VarChar)
                        cmd.Parameters("@Expression").Value = item

                        cmd.CommandType = CommandType.Text

                        con.Open()
                        ID = cmd.ExecuteScalar()
                        con.Close()

                    End Using
                End Using
            Catch ex As Exception
                SaveOK = False
                ErrMsgbox.Show("There was a problem saving the Filter to the database." & vbCrLf & ex.Message, ex.StackTrace)
                ID = 0
            Finally
            End Try
        End If

        Return SaveOK
    End Function

    ''' <summary>
    ''' Deletes every System_SavedView_Sort row for the given view. RemoveOK starts True, and only a
    ''' caught exception sets it to False.
    ''' </summary>
    Private Function RemoveSortOrderList(SavedViewID As Integer) As Boolean
        Dim RemoveOK As Boolean = True
        Dim databaseconnection As New DBConnectionString
        Dim constr As String = databaseconnection.DatabaseConnectionString

        If databaseconnection.ConnectionOK Then
            Try
                Using con As New SqlConnection(constr)
                    Using cmd As New SqlCommand("DELETE FROM System_SavedView_Sort WHERE SavedViewID = @SavedViewID", con)
                        cmd.Parameters.Add("@SavedViewID", SqlDbType.Int)
                        cmd.Parameters("@SavedViewID").Value = SavedViewID

                        cmd.CommandType = CommandType.Text

                        con.Open()
                        cmd.ExecuteNonQuery()
                        con.Close()
                    End Using

                End Using

            Catch ex As Exception
                RemoveOK = False
                ErrMsgbox.Show("There was a problem removing the existing Sort Order." & vbCrLf & ex.Message, ex.StackTrace)
            Finally
            End Try

        End If

        Return RemoveOK

    End Function
    ''' <summary>
    ''' Inserts one sort expression with its position. The column name Order is bracketed because
    ''' ORDER is a reserved word in T-SQL.
    ''' </summary>
    Private Function SaveSortOrderList(SavedViewID As Integer, item As String, OrderNo As Integer) As Boolean
        Dim SaveOK As Boolean = True
        Dim ID As Integer

        ' Add Sort Criteria to System_SavedView_Sort
        Dim databaseconnection As New DBConnectionString
        Dim constr As String = databaseconnection.DatabaseConnectionString

        If databaseconnection.ConnectionOK Then
            Try
                'Add values into SQL server database 
                Using con As New SqlConnection(constr)
                    Using cmd As New SqlCommand("INSERT System_SavedView_Sort (SavedViewID, Expression, [Order]) VALUES (@SavedViewID, @Expression, @Order); SELECT SCOPE_IDENTITY()", con)

                        cmd.Parameters.Add("@SavedViewID", SqlDbType.Int)
                        cmd.Parameters("@SavedViewID").Value = SavedViewID
                        cmd.Parameters.Add("@Expression", SqlDbType.VarChar)
                        cmd.Parameters("@Expression").Value = item
                        cmd.Parameters.Add("@Order", SqlDbType.Int)
                        cmd.Parameters("@Order").Value = OrderNo

                        cmd.CommandType = CommandType.Text

                        con.Open()
                        ID = cmd.ExecuteScalar()
                        con.Close()

                    End Using
                End Using
            Catch ex As Exception
                SaveOK = False
                ErrMsgbox.Show("There was a problem saving the Sort Order to the database." & vbCrLf & ex.Message, ex.StackTrace)
                ID = 0
            Finally
            End Try
        End If

        Return SaveOK
    End Function

    ''' <summary>
    ''' Removes only the System_SavedView row. btnDeleteView_Click clears the filter and sort rows
    ''' for the same ID before calling this.
    ''' </summary>
    Private Function DeleteSavedView(SavedViewID As Integer) As Boolean
        Dim DeleteOK As Boolean = True
        Dim databaseconnection As New DBConnectionString
        Dim constr As String = databaseconnection.DatabaseConnectionString

        If databaseconnection.ConnectionOK Then
            Try
                Using con As New SqlConnection(constr)
                    Using cmd As New SqlCommand("DELETE FROM System_SavedView WHERE ID = @SavedViewID", con)
                        cmd.Parameters.Add("@SavedViewID", SqlDbType.Int)
                        cmd.Parameters("@SavedViewID").Value = SavedViewID

                        cmd.CommandType = CommandType.Text

                        con.Open()
                        cmd.ExecuteNonQuery()
                        con.Close()
                    End Using

                End Using

            Catch ex As Exception
                DeleteOK = False
                ErrMsgbox.Show("There was a problem removing the Filter from the database (System_SavedView)." & vbCrLf & ex.Message, ex.StackTrace)
            Finally
            End Try

        End If

        Return DeleteOK

    End Function
    Private Sub Load_cboRemoveFilterSection(cboFilterListArray As ArrayList)

        For Each item As String In cboFilterListArray
            cboRemoveFilterSection.Items.Add(item)
        Next
    End Sub

    ''' <summary>
    ''' Takes the text chosen in cboRemoveFilterSection and drops matching entries from the combo
    ''' and from m_FilterListArray, then redraws the current-filter labels. ArrayList.Remove drops
    ''' only the first equal entry. When nothing matches, both lists stay as they were.
    ''' </summary>
    Private Sub btnRemoveFilterItem_Click(sender As Object, e As EventArgs) Handles btnRemoveFilterItem.Click
        Dim RemoveText As String = ""
        RemoveText = cboRemoveFilterSection.SelectedItem
        For Each item As String In m_FilterListArray
            If item = RemoveText Then
                cboRemoveFilterSection.Items.Remove(item)
                cboRemoveFilterSection.Text = ""
            End If
        Next
        m_FilterListArray.Remove(RemoveText)
        ShowFilter(m_FilterListArray, m_SortOrderArray)
    End Sub

    ''' <summary>
    ''' Hands back the form's own edited lists, so any filter items removed in this dialog are left
    ''' out. SelectedFilterName is set to empty here, whereas btnApplyView fills it with the saved
    ''' view's name.
    ''' </summary>
    Private Sub btnApplyCurrentFilter_Click(sender As Object, e As EventArgs) Handles btnApplyCurrentFilter.Click

        Try


            ' return current arraylists to parent form
            SelectedFilterArray = m_FilterListArray
            SelectedSortArray = m_SortOrderArray
            SelectedFilterName = ""

            FilterDetails_Apply = True

            Me.Close()

        Catch ex As Exception
            ErrMsgbox.Show("There was a problem applying the filter." & vbCrLf & ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Rebinds cboSavedView to the saved views for a data view, with ID as the value and the name
    ''' as the display text. It is called by the constructor and after each save, delete,
    ''' set-default and clear-default. Errors are reported and the previous binding stays in place.
    ''' </summary>
    Private Sub Load_cboSavedView(DataViewName As String)
        ' Load from System_SavedView
        Dim databaseconnection As New DBConnectionString
        Dim constr As String = databaseconnection.DatabaseConnectionString

        If databaseconnection.ConnectionOK Then
            Try

                ' The CASE adds " (Default)" to the name of a flagged view. For example, "Weekly"
                ' with DefaultView = 1 shows as "Weekly (Default)". Rows with ID 0 or below are
                ' excluded, and the list is sorted by name.
                Dim sqltext As String = "SELECT ID, Name + (CASE WHEN DefaultView = 1 THEN ' (Default)' ELSE '' END) AS Name  FROM System_SavedView WHERE DataViewName = @DataViewName AND ID > 0 ORDER BY [Name] "

                'Load data 
                Using con As New SqlConnection(constr)
                    con.Open()
                    Using cmd As New SqlCommand(sqltext, con)
                        cmd.Parameters.Add("@DataViewName", SqlDbType.VarChar)
                        cmd.Parameters("@DataViewName").Value = DataViewName

                        ' The reader is loaded fully into a DataTable before binding. ValueMember
                        ' and DisplayMember are set before DataSource, so SelectedValue yields the
                        ' ID column as soon as the table is bound.
                        Dim reader As SqlDataReader = cmd.ExecuteReader()
                        Dim table As New DataTable()
                        table.Load(reader)
                        ' Specify ValueMember (underlying value) and DisplayMember (text) in combo box.
                        cboSavedView.ValueMember = "ID"
                        cboSavedView.DisplayMember = "Name"

                        ' Populate cboSavedView with data.
                        cboSavedView.DataSource = table
                    End Using
                End Using
            Catch ex As Exception
                ErrMsgbox.Show("There was a problem loading the list of Filters." & vbCrLf & ex.Message, ex.StackTrace)
            Finally

            End Try
        End If
    End Sub

    ''' <summary>
    ''' Fills the "selected" labels and the description box from the database for whichever view is
    ''' currently chosen. It runs three separate reads keyed on the same SelectedValue. With no
    ''' selection, the controls keep their previous text.
    ''' </summary>
    Public Sub ShowSelectedFilterSort()
        ' Retrieve the Selected Saved View ID number from the Dropdown list
        ' Retrieve the Filter List from the Database
        ' Retrieve the Sort Order List
        ' Display in the text boxes
        If Not IsNothing(cboSavedView.SelectedValue) Then
            Dim FilterList As ArrayList = Load_FilterArray(cboSavedView.SelectedValue)
            Dim SortList As ArrayList = Load_SortString(cboSavedView.SelectedValue)
            Dim Description As String = Load_DataViewDescription(cboSavedView.SelectedValue)

            Dim FilterString As String = ""
            Dim SortString As String = ""


            If FilterList.Count > 0 Then
                For Each item In FilterList
                    FilterString += item & vbCrLf
                Next
            End If

            If SortList.Count > 0 Then
                For Each item In SortList
                    SortString += item & vbCrLf
                Next
            End If

            lblSelectedFilter.Text = FilterString
            lblSelectedSort.Text = SortString
            txtSelectedDescription.Text = Description
        End If

    End Sub

    ''' <summary>
    ''' Runs on every change of the selected view, including those caused when Load_cboSavedView
    ''' rebinds the list, so the detail controls track the combo.
    ''' </summary>
    Private Sub cboSavedView_SelectedValueChanged(sender As Object, e As EventArgs) Handles cboSavedView.SelectedValueChanged
        Try
            ShowSelectedFilterSort()
        Catch ex As Exception
            ErrMsgbox.Show("There was a problem retrieving the Filter / Sort list from the Database." & vbCrLf & ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Output properties read by the caller after the dialog closes. They stay Nothing unless one
    ''' of the apply buttons ran.
    ''' </summary>
    Public Property SelectedFilterArray As ArrayList

    Public Property SelectedSortArray As ArrayList

    Public Property SelectedFilterName As String

    ''' <summary>
    ''' Starts False and is set again by the Closing handler on every close, so callers get True
    ''' unless an apply button closed the form.
    ''' </summary>
    Public Property FilterDetails_Cancel As Boolean = False

    ''' <summary>
    ''' Loads the chosen view's filters and sorts fresh from the database instead of using the lists
    ''' shown on the form. It returns them through the Selected* properties, then closes. Without a
    ''' selection it only prompts.
    ''' </summary>
    Private Sub btnApplyView_Click(sender As Object, e As EventArgs) Handles btnApplyView.Click
        Dim SelectedFilterList As ArrayList

        ' Retrieve the arraylist for the selected saved view
        ' Store in the properties
        Try

            If Not IsNothing(cboSavedView.SelectedValue) Then
                SelectedFilterList = Load_FilterArray(cboSavedView.SelectedValue)
                Dim SelectedSortList As ArrayList = Load_SortString(cboSavedView.SelectedValue)

                ' return the selected arraylist to the parent form
                SelectedFilterArray = SelectedFilterList
                SelectedSortArray = SelectedSortList
                ' Index 1 is the displayed Name column, so a default view's name is returned with
                ' its " (Default)" suffix.
                SelectedFilterName = cboSavedView.SelectedItem(1)

                FilterDetails_Apply = True

                Me.Close()
            Else
                MsgBox("Please Select a Saved View from the drop down list.")
            End If

        Catch ex As Exception
            ErrMsgbox.Show("There was a problem retrieving the Filter / Sort list from the Database." & vbCrLf & ex.Message, ex.StackTrace)
        End Try

    End Sub
    ''' <summary>
    ''' Returns the Expression column of every filter row for a view. The query has no ORDER BY, so
    ''' rows come back in whatever order the server returns. On error or a failed connection check,
    ''' the returned list is empty.
    ''' </summary>
    Private Function Load_FilterArray(SavedViewID As String) As ArrayList
        Dim FilterList As New ArrayList

        Dim databaseconnection As New DBConnectionString
        Dim constr As String = databaseconnection.DatabaseConnectionString

        If databaseconnection.ConnectionOK Then
            Try
                Dim sqltext As String = "SELECT ID, Expression FROM System_SavedView_Filter WHERE SavedViewID = @SavedViewID "

                'Load data 
                Using con As New SqlConnection(constr)
                    con.Open()
                    Using cmd As New SqlCommand(sqltext, con)
                        cmd.Parameters.Add("@SavedViewID", SqlDbType.Int)
                        cmd.Parameters("@SavedViewID").Value = SavedViewID

                        Dim reader As SqlDataReader = cmd.ExecuteReader()
                        Dim table As New DataTable()
                        table.Load(reader)
                        If table.Rows.Count > 0 Then
                            For Each item In table.Rows
                                ' Column index 1 is Expression, because the query selects ID
                                ' first.
                                FilterList.Add(item.itemarray(1).ToString)
                            Next
                        End If
                    End Using
                End Using
            Catch ex As Exception
                ErrMsgbox.Show("There was a problem retrieving the Filter List from the database." & vbCrLf & ex.Message, ex.StackTrace)
            Finally
            End Try
        End If

        Return FilterList
    End Function

    ''' <summary>
    ''' Returns the sort expressions for a view ordered by their stored [Order] value, which
    ''' restores the sequence SaveView numbered. On error or a failed connection check, the returned
    ''' list is empty.
    ''' </summary>
    Private Function Load_SortString(SavedViewID As String) As ArrayList
        Dim SortList As New ArrayList

        Dim databaseconnection As New DBConnectionString
        Dim constr As String = databaseconnection.DatabaseConnectionString

        If databaseconnection.ConnectionOK Then
            Try
                Dim sqltext As String = "SELECT ID, Expression FROM System_SavedView_Sort WHERE SavedViewID = @SavedViewID Order by [Order] "

                'Load data 
                Using con As New SqlConnection(constr)
                    con.Open()
                    Using cmd As New SqlCommand(sqltext, con)
                        cmd.Parameters.Add("@SavedViewID", SqlDbType.Int)
                        cmd.Parameters("@SavedViewID").Value = SavedViewID

                        Dim reader As SqlDataReader = cmd.ExecuteReader()
                        Dim table As New DataTable()
                        table.Load(reader)
                        If table.Rows.Count > 0 Then
                            For Each item In table.Rows
                                SortList.Add(item.itemarray(1).ToString)
                            Next
                        End If

                    End Using
                End Using
            Catch ex As Exception
                ErrMsgbox.Show("There was a problem retrieving the Sort List from the database." & vbCrLf & ex.Message, ex.StackTrace)
            Finally
            End Try
        End If

        Return SortList
    End Function

    Private Function Load_DataViewDescription(SavedViewID As String) As String
        Dim Description As String = ""
        Try
            ' Val reads the leading number of the value, so "12" becomes 12, and text with no
            ' leading digits becomes 0. The query therefore receives a plain integer literal.
            Description = SQLData.GetSingleSQLStringValue("SELECT DataViewDescription FROM System_SavedView WHERE ID = " & CInt(Val(SavedViewID)) & " ")
        Catch ex As Exception
            ErrMsgbox.Show("There was a problem retrieving the Description from the database." & vbCrLf & ex.Message, ex.StackTrace)
        End Try
        Return Description
    End Function

    ''' <summary>
    ''' Set True only by the two apply buttons just before Close, so the Closing handler can tell an
    ''' apply from any other way of closing.
    ''' </summary>
    Private FilterDetails_Apply As Boolean = False

    ''' <summary>
    ''' Converts the apply flag into FilterDetails_Cancel: True for the Cancel button, the window's
    ''' close box or any other close, and False only after an apply.
    ''' </summary>
    Private Sub FilterDetails_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        Try
            If FilterDetails_Apply Then
                FilterDetails_Cancel = False
            Else
                FilterDetails_Cancel = True
            End If
        Catch ex As Exception
            ErrMsgbox.Show("There was a problem closing the Filter Details screen." & vbCrLf & ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Marks the selected saved view as the default for its data view after confirmation. The flag
    ''' named CanDelete here only records whether a non-blank view is selected.
    ''' </summary>
    Private Sub btnSetAsDefault_Click(sender As Object, e As EventArgs) Handles btnSetAsDefault.Click
        Dim CanDelete As Boolean = False

        Try
            If MsgBox("Set the selected View to be the Default Filter?" & vbCrLf & "This Filter will be applied by default to the screen.", MsgBoxStyle.YesNo, "OneGrade") = MsgBoxResult.Yes Then
                ' Check if user has selected a saved view
                If IsNothing(cboSavedView.SelectedValue) Then
                    CanDelete = False
                Else
                    If String.IsNullOrWhiteSpace(cboSavedView.SelectedValue.ToString) Then
                        CanDelete = False
                    Else
                        CanDelete = True
                    End If
                End If

                If CanDelete Then
                    ' The ID is captured before the reload because rebinding the combo resets its
                    ' selection. Assigning it back afterwards reselects the same view.
                    Dim CurrentID As Integer = cboSavedView.SelectedValue
                    If SetFilterAsDefault(cboSavedView.SelectedValue) Then
                        Load_cboSavedView(m_DataViewName)
                        cboSavedView.SelectedValue = CurrentID
                    End If

                End If
            End If

        Catch ex As Exception
            ErrMsgbox.Show("There was a problem setting the selected filter to the default." & vbCrLf & ex.Message, ex.StackTrace)
        End Try

    End Sub

    ''' <summary>
    ''' Makes one view the default within its data view in two steps on one connection, reopened for
    ''' each command. First all views with the same DataViewName are set to 0, then the chosen ID is
    ''' set to 1. For example, with views 4 (default) and 7 and ID 7 chosen, 4 ends at 0 and 7 at 1.
    ''' </summary>
    Private Function SetFilterAsDefault(SavedViewID As Integer) As Boolean
        Dim SetOK As Boolean = True
        Dim tmpDataViewName As String = ""

        ' The data view name is read from the chosen row itself, so the reset covers every view
        ' stored under that row's DataViewName.
        tmpDataViewName = SQLData.GetSingleSQLStringValue("SELECT DataViewName FROM System_SavedView WHERE ID = " & SavedViewID)

        Dim databaseconnection As New DBConnectionString
        Dim constr As String = databaseconnection.DatabaseConnectionString

        If databaseconnection.ConnectionOK Then
            Try
                Using con As New SqlConnection(constr)
                    Using cmd As New SqlCommand("UPDATE System_SavedView SET DefaultView = 0 FROM System_SavedView WHERE DataViewName = @DataViewName", con)
                        cmd.Parameters.Add("@DataViewName", SqlDbType.VarChar)
                        cmd.Parameters("@DataViewName").Value = tmpDataViewName

                        cmd.CommandType = CommandType.Text

                        con.Open()
                        cmd.ExecuteNonQuery()
                        con.Close()
                    End Using
                    Using cmd As New SqlCommand("UPDATE System_SavedView SET DefaultView = 1 FROM System_SavedView WHERE ID = @SavedViewID", con)
                        cmd.Parameters.Add("@SavedViewID", SqlDbType.Int)
                        cmd.Parameters("@SavedViewID").Value = SavedViewID

                        cmd.CommandType = CommandType.Text

                        con.Open()
                        cmd.ExecuteNonQuery()
                        con.Close()
                    End Using

                End Using

            Catch ex As Exception
                SetOK = False
                ErrMsgbox.Show("There was a problem setting the selected filter to the default (System_SavedView)." & vbCrLf & ex.Message, ex.StackTrace)
            Finally
            End Try

        End If

        Return SetOK

    End Function

    ''' <summary>
    ''' Clears DefaultView on every view sharing the given view's DataViewName, not just the
    ''' selected one. For example, if view 7 is selected but view 4 is the default, view 4 is
    ''' cleared as well.
    ''' </summary>
    Private Function SetFilterClearDefault(SavedViewID As Integer) As Boolean
        Dim SetOK As Boolean = True
        Dim tmpDataViewName As String = ""

        tmpDataViewName = SQLData.GetSingleSQLStringValue("SELECT DataViewName FROM System_SavedView WHERE ID = " & SavedViewID)

        Dim databaseconnection As New DBConnectionString
        Dim constr As String = databaseconnection.DatabaseConnectionString

        If databaseconnection.ConnectionOK Then
            Try
                Using con As New SqlConnection(constr)
                    Using cmd As New SqlCommand("UPDATE System_SavedView SET DefaultView = 0 FROM System_SavedView WHERE DataViewName = @DataViewName", con)
                        cmd.Parameters.Add("@DataViewName", SqlDbType.VarChar)
                        cmd.Parameters("@DataViewName").Value = tmpDataViewName

                        cmd.CommandType = CommandType.Text

                        con.Open()
                        cmd.ExecuteNonQuery()
                        con.Close()
                    End Using

                End Using

            Catch ex As Exception
                SetOK = False
                ErrMsgbox.Show("There was a problem clearing the Filter default setting (System_SavedView)." & vbCrLf & ex.Message, ex.StackTrace)
            Finally
            End Try

        End If

        Return SetOK

    End Function

    ''' <summary>
    ''' Asks for confirmation, then clears the default for the selected view's data view. It reloads
    ''' the list and reselects the same ID, so only the " (Default)" suffix disappears from the
    ''' display.
    ''' </summary>
    Private Sub btnClearDefault_Click(sender As Object, e As EventArgs) Handles btnClearDefault.Click
        Dim CanDelete As Boolean = False

        Try
            If MsgBox("Clear the Filter Default?", MsgBoxStyle.YesNo, "OneGrade") = MsgBoxResult.Yes Then
                ' Check if user has selected a saved view
                If IsNothing(cboSavedView.SelectedValue) Then
                    CanDelete = False
                Else
                    If String.IsNullOrWhiteSpace(cboSavedView.SelectedValue.ToString) Then
                        CanDelete = False
                    Else
                        CanDelete = True
                    End If
                End If

                If CanDelete Then
                    ' Captured before the reload because rebinding cboSavedView resets its
                    ' selection.
                    Dim CurrentID As Integer = cboSavedView.SelectedValue
                    If SetFilterClearDefault(cboSavedView.SelectedValue) Then
                        Load_cboSavedView(m_DataViewName)
                        cboSavedView.SelectedValue = CurrentID
                    End If

                End If
            End If

        Catch ex As Exception
            ErrMsgbox.Show("There was a problem clearing the default setting." & vbCrLf & ex.Message, ex.StackTrace)
        End Try

    End Sub

End Class
