' Maintains one Delta_Category row: it creates a new row or edits an existing one, reading and
' writing the table with parameterized SqlCommand objects. It is opened from the DeltaCategory
' form, which supplies the mode (new or edit) and, when editing, the selected record from its
' grid. LoadData copies the row into the baseline fields and then into the controls, so
' HasDataChanged has something to compare against only after a load. Saving goes through
' ValidateData and then InsertData or UpdateData, refreshes the parent grid and shows a timed
' message. Back and Next save pending edits through DataAction_Update before moving the parent
' grid's selection and reloading, and closing re-enables the parent in edit mode.
Imports System.Data.SqlClient

Public Class DeltaCategory_Details

    Dim m_ExtendedDataGridSelectedValue As Integer = 0
    Dim SelectedRowIndex As Integer
    ''' <summary>
    ''' Key of the record being edited. It is taken from the parent grid's selection, or set by
    ''' InsertData after a new row is written; 0 means no record yet.
    ''' </summary>
    Dim ID As Integer
    ''' <summary>
    ''' Baseline values as last read by LoadData. HasDataChanged compares the controls against
    ''' these, and the defaults match the values a new record starts with.
    ''' </summary>
    Dim strSystemName As String = ""
    Dim strDisplayName As String = ""
    Dim strShortDisplayName As String = ""
    Dim decWeighting As Decimal = 1
    Dim intTaperDays As Integer = 0
    Dim intOrderBy As Integer = 0
    Dim blnIsActive As Boolean = True
    Dim blnIsFixed As Boolean = False
    Dim blnIsExternalDataSource As Boolean = True
    Dim blnContributeToStudentScore As Boolean = False
    ''' <summary>
    ''' ID read back from the database by LoadData. A value above 0 lets the controls be filled, and
    ''' it is the key used to filter the bandings grid.
    ''' </summary>
    Dim intID As Integer = 0
    ''' <summary>
    ''' Set once in the Load handler to INSERT or UPDATE, and used by SaveData and btnSaveandClose
    ''' to choose the insert or update path.
    ''' </summary>
    Dim DataAction As Integer
    ''' <summary>
    ''' Set just before a successful Save and Close so the Closing handler skips the unsaved-changes
    ''' prompt.
    ''' </summary>
    Private m_DataSaved As Boolean = False
    ''' <summary>
    ''' Out-flag of UpdateData, read by DataAction_Update straight after the call.
    ''' </summary>
    Private m_UpdateFailed As Boolean = False
    ''' <summary>
    ''' One-shot timer that hides this form's save message.
    ''' </summary>
    Friend WithEvents TimerDisplay As New Timer
    ''' <summary>
    ''' One-shot timer that hides the parent DeltaCategory form's save message after an insert or a
    ''' Save and Close.
    ''' </summary>
    Friend WithEvents MainFormTimerDisplay As New Timer

    ''' <summary>
    ''' Binds the bandings grid to the banding view for the loaded category, highest Score first,
    ''' then highest Max.
    ''' </summary>
    Private Sub LoadDeltaCategoryBandingsGrid()
        Try
            Dim objDataSourceColumnSpecification As New DataSourceColumnSpecification

            grdDeltaCategoryBandings.DataSource = "vDelta_Category_Banding"
            grdDeltaCategoryBandings.ColumnArrayList = objDataSourceColumnSpecification.vDeltaCategoryBandingColumnList
            grdDeltaCategoryBandings.DefaultSortOrder = "Score DESC, Max DESC"
            grdDeltaCategoryBandings.ParentGridForm = Me
            grdDeltaCategoryBandings.BorderStyle = BorderStyle.None
            ' Filters by intID, the key LoadData read, so a category with ID 7 shows only rows
            ' where DeltaCategoryID = 7. Before any load this is 0.
            grdDeltaCategoryBandings.WhereClause = "DeltaCategoryID = " & intID

            Dim DeltaCategoryBandingColumnsToHide() As String = {}
            Dim DeltaCategoryBandingColumnsToHideArray() As String = {"DisplayName"}

            ' Appends each name to the array in turn, so with the one entry listed the
            ' hidden-column array ends as {"DisplayName"}.
            For Each item As String In DeltaCategoryBandingColumnsToHideArray
                DeltaCategoryBandingColumnsToHide = DeltaCategoryBandingColumnsToHide.Concat(New String() {item}).ToArray
            Next
            grdDeltaCategoryBandings.ColumnsToHide = DeltaCategoryBandingColumnsToHide
            grdDeltaCategoryBandings.BindGrid()
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    Private Sub DeltaCategory_Details_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' Shows the form before the record loads, so any error box from the loading steps
            ' appears over a visible form.
            Me.Show()
            If DeltaCategory.FormMode = Enums.FormMode.NewForm Then
                DataAction = Enums.DataAction.INSERT
                ' A new record has no key yet, so the bandings buttons, which filter on the
                ' category ID, stay off until it has been saved.
                btnMaintainBandings.Enabled = False
                btnRefreshBandingsDataGrid.Enabled = False
                chkIsActive.Checked = True
                chkIsFixed.Checked = False
                chkIsExternalDataSource.Checked = True
                chkIsFixed.Enabled = False
                chkIsExternalDataSource.Enabled = False
                chkContributeToStudentScore.Enabled = False
                ' Back and Next step through the parent grid, which has no position for an unsaved
                ' record.
                btnBack.Visible = False
                btnNext.Visible = False
                txtSystemName.Focus()
            Else
                DataAction = Enums.DataAction.UPDATE
                ' Edit mode reads the record from the parent grid's current selection, then loads
                ' it. The two lock-down calls read the loaded text, so they must follow LoadData.
                SelectedRowIndex = DeltaCategory.ExtendedDataGridView1.SelectedRowIndex
                ID = DeltaCategory.ExtendedDataGridView1.SelectedRecordID
                LoadData(ID)
                IsRecordASystemValue()
                IsRecordAnInternalDataSource()
                btnCancel.Focus()
            End If
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Re-reads the key from the parent grid and queries IsFixed for that row, then sets which
    ''' controls can be edited. System Name and Is Fixed stay locked in both branches, and the other
    ''' fields stay open.
    ''' </summary>
    Private Sub IsRecordASystemValue()
        Try
            ID = DeltaCategory.ExtendedDataGridView1.SelectedRecordID
            Dim intIsFixed As Integer = SQLData.GetSingleSQLIntegerValue("SELECT IsFixed FROM Delta_Category WHERE ID = " + ID.ToString)

            If intIsFixed = 0 Then
                txtSystemName.Enabled = False
                txtShortDisplayName.Enabled = True
                txtDisplayName.Enabled = True
                txtWeighting.Enabled = True
                txtOrderBy.Enabled = True
                chkIsActive.Enabled = True
                chkIsFixed.Enabled = False
                chkIsExternalDataSource.Enabled = True
                chkContributeToStudentScore.Enabled = True
            Else
                txtSystemName.Enabled = False
                txtShortDisplayName.Enabled = True
                txtDisplayName.Enabled = True
                txtWeighting.Enabled = True
                txtOrderBy.Enabled = True
                chkIsActive.Enabled = True
                chkIsFixed.Enabled = False
                chkIsExternalDataSource.Enabled = True
                chkContributeToStudentScore.Enabled = True
            End If
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub
    ''' <summary>
    ''' Is External Data Source can be toggled only when the loaded System Name is "Progress",
    ''' "EmployabilitySkills" or "WorkOutstanding". For any other name the check box is locked. It
    ''' reads the text box, so it must run after LoadData has filled it.
    ''' </summary>
    Private Sub IsRecordAnInternalDataSource()
        Try
            Dim strSelectedSystem As String = txtSystemName.Text
            Select Case strSelectedSystem
                Case "Progress", "EmployabilitySkills", "WorkOutstanding"
                    chkIsExternalDataSource.Enabled = True
                Case Else
                    chkIsExternalDataSource.Enabled = False
            End Select
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub
    ''' <summary>
    ''' Returns True when any compared control differs from the baseline fields. Numbers are
    ''' compared as text, so a stored weighting of 1.50 shown as "1.50" counts as changed if the
    ''' user retypes it as "1.5".
    ''' </summary>
    Private Function HasDataChanged() As Boolean
        Dim bolChanged As Boolean = False

        If strSystemName <> txtSystemName.Text.ToString Then
            bolChanged = True
        End If

        If strDisplayName <> txtDisplayName.Text.ToString Then
            bolChanged = True
        End If

        If strShortDisplayName <> txtShortDisplayName.Text.ToString Then
            bolChanged = True
        End If

        If CStr(decWeighting) <> txtWeighting.Text.ToString Then
            bolChanged = True
        End If

        If CStr(intOrderBy) <> txtOrderBy.Text.ToString Then
            bolChanged = True
        End If
        If blnIsActive <> chkIsActive.Checked Then
            bolChanged = True
        End If

        If blnIsFixed <> chkIsFixed.Checked Then
            bolChanged = True
        End If

        If blnIsExternalDataSource <> chkIsExternalDataSource.Checked Then
            bolChanged = True
        End If

        If blnContributeToStudentScore <> chkContributeToStudentScore.Checked Then
            bolChanged = True
        End If
        Return bolChanged
    End Function
    ''' <summary>
    ''' Returns an empty string when the input passes. Callers treat any other text as failure and
    ''' show it in a message box.
    ''' </summary>
    Private Function ValidateData() As String
        Dim strValidationError As String = ""

        If String.IsNullOrWhiteSpace(txtSystemName.Text.ToString) Then
            strValidationError = "A System Name must be entered."
        End If

        ' The length limits are 50 characters for System Name, 100 for Display Name and 12 for
        ' Short Name.
        If Len(txtSystemName.Text.ToString) > 50 Then
            strValidationError = "The System Name is longer than 50 characters."
        End If

        If String.IsNullOrWhiteSpace(txtDisplayName.Text.ToString) Then
            strValidationError = "A Display Name must be entered."
        End If

        If Len(txtDisplayName.Text.ToString) > 100 Then
            strValidationError = "The Display Name is longer than 100 characters."
        End If

        If String.IsNullOrWhiteSpace(txtShortDisplayName.Text.ToString) Then
            strValidationError = "A Short Name must be entered."
        End If

        If Len(txtShortDisplayName.Text.ToString) > 12 Then
            strValidationError = "The Short Name is longer than 12 characters."
        End If

        If String.IsNullOrWhiteSpace(txtWeighting.Text.ToString) Then
            ' The numeric checks append their messages with CR/LF, so several can show at once. A
            ' blank Weighting fails both checks, giving "must be entered" and "must be numeric" on
            ' two lines.
            strValidationError += "The Weighting must be entered." & Chr(13) & Chr(10)
        End If

        If Not IsNumeric(txtWeighting.Text) Then
            strValidationError += "The Weighting must be numeric." & Chr(13) & Chr(10)
        End If

        If String.IsNullOrWhiteSpace(txtOrderBy.Text.ToString) Then
            strValidationError += "The Order By must be entered." & Chr(13) & Chr(10)
        End If

        If Not IsNumeric(txtOrderBy.Text) Then
            strValidationError += "The Order By must be numeric." & Chr(13) & Chr(10)
        End If

        If Not (chkIsActive.Checked Or chkIsActive.Checked = False) Then
            strValidationError = "Is Active must be checked or unchecked"
        End If

        If Not (chkIsFixed.Checked Or chkIsFixed.Checked = False) Then
            strValidationError = "Is Fixed must be checked or unchecked"
        End If

        If Not (chkIsExternalDataSource.Checked Or chkIsExternalDataSource.Checked = False) Then
            strValidationError = "Is External DataSource must be checked or unchecked"
        End If

        If Not (chkContributeToStudentScore.Checked Or chkContributeToStudentScore.Checked = False) Then
            strValidationError = "Contribute to Student Score must be checked or unchecked"
        End If

        Return strValidationError
    End Function
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Try
            Me.Close()
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Asks for confirmation only when nothing was saved and HasDataChanged reports edits.
    ''' Answering No sets e.Cancel and keeps the form open. Every path that lets the form close
    ''' re-enables the parent form and returns it to edit mode.
    ''' </summary>
    Private Sub Details_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Try
            If m_DataSaved = False Then
                If HasDataChanged() Then
                    If MsgBox("Are you sure you wish to close?", (MsgBoxStyle.Question + MsgBoxStyle.YesNo)) = MsgBoxResult.Yes Then
                        DeltaCategory.Enabled = True
                        DeltaCategory.FormMode = Enums.FormMode.EditForm
                    Else
                        e.Cancel = True
                    End If
                Else
                    DeltaCategory.Enabled = True
                    DeltaCategory.FormMode = Enums.FormMode.EditForm
                End If
            Else
                DeltaCategory.Enabled = True
                DeltaCategory.FormMode = Enums.FormMode.EditForm
            End If
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub


    ''' <summary>
    ''' While the main tab control is on the primary screen, keeps the form's top-left corner at x
    ''' 30 or more and y 45 or more. A move to (10, 60) becomes (30, 60). Setting Location raises
    ''' Move again, but then the values are already within range and nothing changes.
    ''' </summary>
    Private Sub DeltaCategory_Details_Move(sender As Object, e As EventArgs) Handles Me.Move
        Try
            If Screen.FromControl(Main.TabControl1).Primary Then
                Dim new_x As Integer = Me.Location.X
                Dim new_y As Integer = Me.Location.Y
                If new_x < 30 Then new_x = 30
                If new_y < 45 Then new_y = 45
                Me.Location = New Point(new_x, new_y)
            End If
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    Private Sub btnBack_Click(sender As Object, e As EventArgs) Handles btnBack.Click
        Try
            ' Takes the record's grid row before saving, because the refresh inside
            ' DataAction_Update can re-sort the grid and shift the row.
            Dim intGridRowIndex As Integer = DeltaCategory.ExtendedDataGridView1.GetRowIndex(ID)
            Dim retval As Integer = DataAction_Update()
            ' On 1 nothing is moved or reloaded, so the edits stay on the form.
            If retval = Enums.DataAction_Update.NoUpdate_NoContinue Then
                Exit Sub
            ElseIf retval = Enums.DataAction_Update.Update_Continue Then
                TimerDisplay.Interval = 4000
                lblSaveInfo.Text = "The record was saved successfully"
                lblSaveInfo.Visible = True
                TimerDisplay.Enabled = True

                ' After the row is refreshed, which way to step depends on whether the saved
                ' record's new index is earlier than before. A record that was row 5 and is now
                ' row 3 calls MoveBackRecord(False); otherwise MoveBackRecord(True) is called.
                DeltaCategory.ExtendedDataGridView1.RefreshRow(intGridRowIndex)
                If DeltaCategory.ExtendedDataGridView1.GetRowIndex(ID) < intGridRowIndex Then
                    DeltaCategory.ExtendedDataGridView1.MoveBackRecord(False)
                Else
                    DeltaCategory.ExtendedDataGridView1.MoveBackRecord(True)
                End If
                SelectedRowIndex = DeltaCategory.ExtendedDataGridView1.SelectedRowIndex
            ElseIf retval = Enums.DataAction_Update.NoUpdate_Continue Then
                DeltaCategory.ExtendedDataGridView1.MoveBackRecord(True)
            End If
            ' After a save or an unchanged step, the form reloads from whichever record the parent
            ' grid now has selected.
            ID = DeltaCategory.ExtendedDataGridView1.SelectedRecordID
            LoadData(ID)
            IsRecordASystemValue()
            IsRecordAnInternalDataSource()
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub


    Private Sub btnNext_Click(sender As Object, e As EventArgs) Handles btnNext.Click
        Try
            ' Mirrors btnBack_Click. Here MoveNextRecord(False) is chosen when the saved record's
            ' index grew: row 3 moving to row 5 takes that branch.
            Dim intGridRowIndex As Integer = DeltaCategory.ExtendedDataGridView1.GetRowIndex(ID)
            Dim retval As Integer = DataAction_Update()
            ' On 1 nothing is moved or reloaded, so the edits stay on the form.
            If retval = Enums.DataAction_Update.NoUpdate_NoContinue Then
                Exit Sub
            ElseIf retval = Enums.DataAction_Update.Update_Continue Then
                TimerDisplay.Interval = 4000
                lblSaveInfo.Text = "The record was saved successfully"
                lblSaveInfo.Visible = True
                TimerDisplay.Enabled = True

                DeltaCategory.ExtendedDataGridView1.RefreshRow(intGridRowIndex)
                If DeltaCategory.ExtendedDataGridView1.GetRowIndex(ID) > intGridRowIndex Then
                    DeltaCategory.ExtendedDataGridView1.MoveNextRecord(False)
                Else
                    DeltaCategory.ExtendedDataGridView1.MoveNextRecord(True)
                End If
                SelectedRowIndex = DeltaCategory.ExtendedDataGridView1.SelectedRowIndex
            ElseIf retval = Enums.DataAction_Update.NoUpdate_Continue Then
                DeltaCategory.ExtendedDataGridView1.MoveNextRecord(True)
            End If
            ID = DeltaCategory.ExtendedDataGridView1.SelectedRecordID
            LoadData(ID)
            IsRecordASystemValue()
            IsRecordAnInternalDataSource()
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Inserts the form's values under a key computed here and returns that key. It returns 0 on an
    ''' insert error, and if the connection check fails it returns the current ID unchanged, which
    ''' on a new form is 0. SaveData treats any value of 0 or less as not saved.
    ''' </summary>
    Private Function InsertData() As Integer
        Try
            ' The new key is the table's highest ID plus one, so a maximum of 12 gives 13.
            Dim NewId As Integer = SQLData.GetSingleSQLIntegerValue("SELECT MAX(ID) + 1 FROM Delta_Category")

            Dim objDatabaseConnectionString As New DBConnectionString
            Dim strConnectionString As String = objDatabaseConnectionString.DatabaseConnectionString
            If objDatabaseConnectionString.ConnectionOK Then
                Try
                    Using objConnection As New SqlConnection(strConnectionString)
                        Using objCommand As New SqlCommand("INSERT Delta_Category (ID, SystemName, DisplayName, ShortDisplayName, Weighting, TaperDays, IsActive, IsFixed, IsExternalDataSource, OrderBy, ContributeToStudentScore) VALUES (@ID, @SystemName, @DisplayName, @ShortDisplayName, @Weighting, @TaperDays, @IsActive, @IsFixed, @IsExternalDataSource, @OrderBy, @ContributeToStudentScore)", objConnection)
                            objCommand.Parameters.Add("@ID", SqlDbType.Int)
                            objCommand.Parameters("@ID").Value = NewId

                            objCommand.Parameters.Add("@SystemName", SqlDbType.VarChar)
                            objCommand.Parameters("@SystemName").Value = txtSystemName.Text.ToString

                            objCommand.Parameters.Add("@DisplayName", SqlDbType.VarChar)
                            objCommand.Parameters("@DisplayName").Value = txtDisplayName.Text.ToString

                            objCommand.Parameters.Add("@ShortDisplayName", SqlDbType.VarChar)
                            objCommand.Parameters("@ShortDisplayName").Value = txtShortDisplayName.Text.ToString

                            objCommand.Parameters.Add("@Weighting", SqlDbType.Decimal)
                            ' The weighting, taper-days and order texts go into typed parameters
                            ' and are converted when the command runs. ValidateData checks that
                            ' weighting and order are numeric, and a text that fails conversion
                            ' falls to the Catch below.
                            objCommand.Parameters("@Weighting").Value = txtWeighting.Text

                            objCommand.Parameters.Add("@TaperDays", SqlDbType.Int)
                            objCommand.Parameters("@TaperDays").Value = txtTaperDays.Text

                            objCommand.Parameters.Add("@IsActive", SqlDbType.Bit)
                            objCommand.Parameters("@IsActive").Value = chkIsActive.Checked

                            objCommand.Parameters.Add("@IsFixed", SqlDbType.Bit)
                            objCommand.Parameters("@IsFixed").Value = chkIsFixed.Checked

                            objCommand.Parameters.Add("@IsExternalDataSource", SqlDbType.Bit)
                            objCommand.Parameters("@IsExternalDataSource").Value = chkIsExternalDataSource.Checked

                            objCommand.Parameters.Add("@OrderBy", SqlDbType.Int)
                            objCommand.Parameters("@OrderBy").Value = txtOrderBy.Text

                            objCommand.Parameters.Add("@ContributeToStudentScore", SqlDbType.Bit)
                            objCommand.Parameters("@ContributeToStudentScore").Value = chkContributeToStudentScore.Checked

                            objCommand.CommandType = CommandType.Text
                            objConnection.Open()
                            ' ExecuteNonQuery returns the number of rows affected. When that is
                            ' above 0 and NewId is positive, ID becomes the new key: 1 row with
                            ' NewId 13 gives ID 13.
                            ID = objCommand.ExecuteNonQuery()
                            If ID > 0 AndAlso NewId > 0 Then ID = NewId
                            objConnection.Close()
                        End Using
                    End Using
                Catch ex As Exception
                    ErrMsgbox.Show("There was a problem saving the data to the database." & Chr(13) & Chr(10) & ex.Message, ex.StackTrace)
                    ' Zero tells SaveData the insert failed.
                    ID = 0
                Finally
                End Try
            End If
        Catch ex As Exception
            ErrMsgbox.Show("There was a problem saving the data to the database." & Chr(13) & Chr(10) & ex.Message, ex.StackTrace)
        End Try
        Return ID
    End Function

    ''' <summary>
    ''' Updates the row with key ID from the controls. The ID parameter hides the field of the same
    ''' name inside this method.
    ''' </summary>
    Private Sub UpdateData(ID As Integer)
        ' Cleared first so a failure from an earlier call does not block this one. Both an
        ' exception and a failed connection check set it to True.
        m_UpdateFailed = False
        Dim objDatabaseConnectionString As New DBConnectionString
        Dim strConnectionString As String = objDatabaseConnectionString.DatabaseConnectionString
        If objDatabaseConnectionString.ConnectionOK Then
            Try
                Using objConnection As New SqlConnection(strConnectionString)
                    Using objCommand As New SqlCommand("UPDATE Delta_Category SET SystemName = @SystemName, DisplayName = @DisplayName, ShortDisplayName = @ShortDisplayName, Weighting = @Weighting, TaperDays = @TaperDays, IsActive = @IsActive, IsFixed = @IsFixed, IsExternalDataSource = @IsExternalDataSource, OrderBy = @OrderBy, ContributeToStudentScore = @ContributeToStudentScore WHERE ID = @ID", objConnection)
                        objCommand.Parameters.Add("@ID", SqlDbType.Int)
                        objCommand.Parameters("@ID").Value = ID

                        objCommand.Parameters.Add("@SystemName", SqlDbType.VarChar)
                        objCommand.Parameters("@SystemName").Value = txtSystemName.Text.ToString

                        objCommand.Parameters.Add("@DisplayName", SqlDbType.VarChar)
                        objCommand.Parameters("@DisplayName").Value = txtDisplayName.Text.ToString

                        objCommand.Parameters.Add("@ShortDisplayName", SqlDbType.VarChar)
                        objCommand.Parameters("@ShortDisplayName").Value = txtShortDisplayName.Text.ToString

                        objCommand.Parameters.Add("@Weighting", SqlDbType.Decimal)
                        objCommand.Parameters("@Weighting").Value = txtWeighting.Text

                        objCommand.Parameters.Add("@TaperDays", SqlDbType.Int)
                        objCommand.Parameters("@TaperDays").Value = txtTaperDays.Text

                        objCommand.Parameters.Add("@IsActive", SqlDbType.Bit)
                        objCommand.Parameters("@IsActive").Value = chkIsActive.Checked

                        objCommand.Parameters.Add("@IsFixed", SqlDbType.Bit)
                        objCommand.Parameters("@IsFixed").Value = chkIsFixed.Checked

                        objCommand.Parameters.Add("@IsExternalDataSource", SqlDbType.Bit)
                        objCommand.Parameters("@IsExternalDataSource").Value = chkIsExternalDataSource.Checked

                        objCommand.Parameters.Add("@OrderBy", SqlDbType.Int)
                        objCommand.Parameters("@OrderBy").Value = txtOrderBy.Text

                        objCommand.Parameters.Add("@ContributeToStudentScore", SqlDbType.Bit)
                        objCommand.Parameters("@ContributeToStudentScore").Value = chkContributeToStudentScore.Checked

                        objCommand.CommandType = CommandType.Text
                        objConnection.Open()
                        objCommand.ExecuteNonQuery()
                        objConnection.Close()
                    End Using
                End Using
            Catch ex As Exception
                m_UpdateFailed = True
                ErrMsgbox.Show("There was a problem saving the data to the database." & Chr(13) & Chr(10) & ex.Message, ex.StackTrace)
            Finally
            End Try
        Else
            m_UpdateFailed = True
        End If
    End Sub

    ''' <summary>
    ''' Reads the row with key ID into the baseline fields, then copies them into the controls when
    ''' a row with a positive ID was read. If the reader returns more than one row, the last row
    ''' read wins.
    ''' </summary>
    Private Sub LoadData(ID As Integer)
        Dim objDatabaseConnectionString As New DBConnectionString
        Dim strConnectionString As String = objDatabaseConnectionString.DatabaseConnectionString
        If objDatabaseConnectionString.ConnectionOK Then
            Try
                Using objConnection As New SqlConnection(strConnectionString)
                    Using objCommand As New SqlCommand("SELECT * FROM Delta_Category WHERE ID = @ID", objConnection)
                        objCommand.Parameters.Add("@ID", SqlDbType.Int)
                        objCommand.Parameters("@ID").Value = ID
                        objCommand.CommandType = CommandType.Text
                        objConnection.Open()
                        Dim objSQLDataReader As SqlDataReader = objCommand.ExecuteReader()
                        While objSQLDataReader.Read

                            strSystemName = objSQLDataReader("SystemName").ToString
                            strDisplayName = objSQLDataReader("DisplayName").ToString
                            strShortDisplayName = objSQLDataReader("ShortDisplayName").ToString
                            ' These values are cast straight from the reader, so a NULL in any of
                            ' these columns throws here and is reported by the Catch below.
                            decWeighting = objSQLDataReader("Weighting")
                            intTaperDays = objSQLDataReader("TaperDays")
                            blnIsActive = objSQLDataReader("IsActive")
                            blnIsFixed = objSQLDataReader("IsFixed")
                            blnIsExternalDataSource = objSQLDataReader("IsExternalDataSource")
                            intOrderBy = objSQLDataReader("OrderBy")
                            blnContributeToStudentScore = objSQLDataReader("ContributeToStudentScore")
                            intID = objSQLDataReader("ID")
                        End While
                        objConnection.Close()
                    End Using
                End Using
            Catch ex As Exception
                ErrMsgbox.Show("The record could not be read from the database." & Chr(13) & Chr(10) & ex.Message, ex.StackTrace)
            Finally
            End Try
        End If
        ' intID is not cleared at the start of this method, so when no row matches it keeps the
        ' value from the previous load.
        If intID > 0 Then
            ' A name that is empty or only whitespace is shown as an empty box.
            txtSystemName.Text = IIf(String.IsNullOrWhiteSpace(strSystemName), "", strSystemName)
            txtDisplayName.Text = IIf(String.IsNullOrWhiteSpace(strDisplayName), "", strDisplayName)
            txtShortDisplayName.Text = IIf(String.IsNullOrWhiteSpace(strShortDisplayName), "", strShortDisplayName)
            txtWeighting.Text = decWeighting
            txtTaperDays.Text = intTaperDays
            chkIsActive.Checked = blnIsActive
            chkIsFixed.Checked = blnIsFixed
            chkIsExternalDataSource.Checked = blnIsExternalDataSource
            txtOrderBy.Text = intOrderBy
            chkContributeToStudentScore.Checked = blnContributeToStudentScore
            ' Must come after intID is set, because the bandings grid filters on it.
            LoadDeltaCategoryBandingsGrid()
        End If
    End Sub

    ''' <summary>
    ''' On a successful save the parent form is re-enabled and put back in edit mode. After an
    ''' insert the controls are reset to the new-record defaults. m_DataSaved is set before Close so
    ''' the Closing handler does not ask again. A failed save keeps the form open.
    ''' </summary>
    Private Sub btnSaveandClose_Click(sender As Object, e As EventArgs) Handles btnSaveandClose.Click
        Try

            If SaveData() Then
                DeltaCategory.Enabled = True
                DeltaCategory.FormMode = Enums.FormMode.EditForm
                If DataAction = Enums.DataAction.INSERT Then
                    txtSystemName.Text = ""
                    txtDisplayName.Text = ""
                    txtShortDisplayName.Text = ""
                    txtWeighting.Text = 1
                    txtTaperDays.Text = 0
                    chkIsActive.Checked = True
                    chkIsFixed.Checked = False
                    chkIsExternalDataSource.Checked = True
                    txtOrderBy.Text = 0
                    chkContributeToStudentScore.Checked = False
                End If
                m_DataSaved = True
                Me.Close()
            Else
                m_DataSaved = False
            End If
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Returns True when the record was written, or, when editing, when nothing had changed. The
    ''' insert path validates, inserts, refreshes the parent grid, selects the new row there and
    ''' flashes the parent's message. The edit path delegates to DataAction_Update.
    ''' </summary>
    Private Function SaveData() As Boolean
        Dim bolDataSaved As Boolean = False
        Select Case DataAction
            Case Enums.DataAction.INSERT
                If ValidateData() = "" Then
                    ID = InsertData()
                    If ID > 0 Then
                        DeltaCategory.ExtendedDataGridView1.RefreshGrid()
                        DeltaCategory.ExtendedDataGridView1.SelectRecord(ID)
                        bolDataSaved = True
                        MainFormTimerDisplay.Interval = 4000
                        DeltaCategory.lblSaveInfo.Text = "The record was saved successfully"
                        DeltaCategory.lblSaveInfo.Visible = True
                        MainFormTimerDisplay.Enabled = True
                    End If
                Else
                    ' ValidateData runs a second time here only to get the message text.
                    MsgBox(ValidateData)
                End If
            Case Enums.DataAction.UPDATE
                Dim retval As Integer = DataAction_Update()
                ' NoUpdate_Continue also counts as saved, so Save and Close on an unchanged record
                ' closes without writing anything.
                If retval = Enums.DataAction_Update.Update_Continue Or retval = Enums.DataAction_Update.NoUpdate_Continue Then
                    bolDataSaved = True
                    If retval = Enums.DataAction_Update.Update_Continue Then
                        MainFormTimerDisplay.Interval = 4000
                        DeltaCategory.lblSaveInfo.Text = "The record was saved successfully"
                        DeltaCategory.lblSaveInfo.Visible = True
                        MainFormTimerDisplay.Enabled = True
                    End If
                Else
                    bolDataSaved = False
                End If
        End Select
        ' If the parent grid is empty after the save, Back, Next and Save and Close are turned
        ' off, since there is no row to step to or save.
        If DeltaCategory.ExtendedDataGridView1.RowCount = 0 Then
            btnBack.Enabled = False
            btnNext.Enabled = False
            btnSaveandClose.Enabled = False
        End If
        Return bolDataSaved
    End Function
    Private Function DataAction_Update() As Integer
        'Return values:
        '1 - error - don't save or move
        '3 - saved and moved back or forward
        '4 - moved back or forward but no changes to save

        Dim retval As Integer = Enums.DataAction_Update.NoUpdate_Continue

        ' Any validation message stops the save and the move. Valid input with no changes returns
        ' NoUpdate_Continue without touching the database.
        If ValidateData() = "" Then
            If HasDataChanged() Then
                UpdateData(ID)
                ' A failed update returns before the grid is refreshed, so the user's edits stay
                ' on the form.
                If m_UpdateFailed Then Return Enums.DataAction_Update.NoUpdate_NoContinue
                ' Refreshes the parent grid and reselects the same key, because the edited values
                ' can change the record's place in the sort order.
                DeltaCategory.ExtendedDataGridView1.RefreshGrid()
                DeltaCategory.ExtendedDataGridView1.SelectRecord(ID)
                retval = Enums.DataAction_Update.Update_Continue
                If DeltaCategory.ExtendedDataGridView1.RowCount = 0 Then
                    btnBack.Enabled = False
                    btnNext.Enabled = False
                    btnSaveandClose.Enabled = False
                End If
            End If
        Else
            MsgBox(ValidateData)
            retval = Enums.DataAction_Update.NoUpdate_NoContinue
        End If

        Return retval

    End Function

    ''' <summary>
    ''' Hides this form's save message on the first tick, about 4 seconds after a save, and stops
    ''' the timer so it fires only once.
    ''' </summary>
    Private Sub TimerDisplay_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerDisplay.Tick
        TimerDisplay.Enabled = False
        lblSaveInfo.Visible = False
    End Sub

    ''' <summary>
    ''' The same one-shot hide, but for the parent form's message.
    ''' </summary>
    Private Sub MainFormTimerDisplay_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MainFormTimerDisplay.Tick
        MainFormTimerDisplay.Enabled = False
        DeltaCategory.lblSaveInfo.Visible = False
    End Sub

    ''' <summary>
    ''' Opens the banding form in a main-form tab, filtered to this category, and passes it the
    ''' category ID for display. Nothing happens if that form's details form is already open.
    ''' </summary>
    Private Sub btnMaintainBandings_Click(sender As Object, e As EventArgs) Handles btnMaintainBandings.Click
        Try
            Dim objForm As New Form
            objForm = DeltaCategoryBanding
            If Not FormHandler.IsDetailsFormOpen(objForm.Name & "_Details", sender) Then
                Main.OpenFormInTab(objForm, "Delta Category Banding")
                Dim FilterArray As New ArrayList
                FilterArray.Add("DeltaCategoryID = " & ID.ToString)
                DeltaCategoryBanding.ApplyDefaultFiltertoGrid(FilterArray)
                DeltaCategoryBanding.ShowDeltaCategoryName(ID)
                objForm = Nothing
            End If
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub


    ''' <summary>
    ''' Reloads the bandings grid with the current intID filter, for example after bandings were
    ''' edited in the other tab.
    ''' </summary>
    Private Sub btnRefreshJobDataGrid_Click(sender As Object, e As EventArgs) Handles btnRefreshBandingsDataGrid.Click
        LoadDeltaCategoryBandingsGrid()
    End Sub


End Class
