' Edits one row of the EntryLearningAimTypeGrade table in a detail form opened from the
' EntryLearningAimTypeGrade list form. That form's FormMode decides on load whether a new row is
' being inserted or the grid's selected row is being edited. LoadData copies the stored row into
' private fields and into the controls; HasDataChanged later compares the two, and ValidateData
' gates every write. Insert goes through InsertData, while Edit goes through DataAction_Update,
' which calls UpdateData and returns an outcome from the FormMode enum that the Back, Next and
' Save handlers act on. After each write the list form's grid is refreshed and re-selected, and
' closing re-enables the list form and returns it to Edit mode.
Option Explicit On
Public Class EntryLearningAimTypeGrade_Details
    Private m_ExtendedDataGridSelectedValue As Integer = 0
    Private SelectedRowIndex As Integer
    ''' <summary>
    ''' ID of the record on show. It is read from the grid on load and after each Back/Next move,
    ''' set by InsertData to the new key (0 on failure), and used by UpdateData and by the type
    ''' combo's query.
    ''' </summary>
    Private ID As Integer
    ''' <summary>
    ''' EntryLearningAimTypeID through AltGrade10 hold the values last read by LoadData, which is
    ''' the only code that sets them. HasDataChanged compares them with the controls to decide
    ''' whether a save or a close prompt is needed.
    ''' </summary>
    Private EntryLearningAimTypeID As Integer
    Private strGrade As String = ""
    Private Points As Decimal
    Private Pointsfrom1718 As Decimal
    Private Volume As Decimal
    Private blnIsObsolete As Boolean = False
    Private AltGrade1 As String = ""
    Private AltGrade2 As String = ""
    Private AltGrade3 As String = ""
    Private AltGrade4 As String = ""
    Private AltGrade5 As String = ""
    Private AltGrade6 As String = ""
    Private AltGrade7 As String = ""
    Private AltGrade8 As String = ""
    Private AltGrade9 As String = ""
    Private AltGrade10 As String = ""
    ''' <summary>
    ''' Set from the ID column of the row LoadData read; LoadData copies the fields into the
    ''' controls only while this is above 0.
    ''' </summary>
    Private intID As Integer = 0
    ''' <summary>
    ''' Insert or Edit, fixed on load. SaveData branches on it, and btnSaveandClose clears the
    ''' inputs only when it is Insert.
    ''' </summary>
    Private DataAction As Integer
    ''' <summary>
    ''' Set True just before Save &amp; Close closes the form, so Details_Closing lets the form go
    ''' without checking for unsaved changes.
    ''' </summary>
    Private m_DataSaved As Boolean = False
    ''' <summary>
    ''' Set True by UpdateData when the UPDATE throws. DataAction_Update clears it before each call
    ''' and reads it afterwards, because UpdateData returns nothing.
    ''' </summary>
    Private m_UpdateFailed As Boolean = False
    ''' <summary>
    ''' Sets the form up for the mode chosen on the list form; any exception during setup is
    ''' reported through ErrMsgbox.
    ''' </summary>
    Private Sub EntryLearningAimTypeGrade_Details_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            Show()
            If EntryLearningAimTypeGrade.FormMode = FormMode.Insert Then
                DataAction = FormMode.Insert
                ' No record exists yet in insert mode, so there is nothing to move back or forward
                ' from.
                btnBack.Visible = False
                btnNext.Visible = False
                ' Called with no argument, so the list holds only the non-obsolete types.
                Load_cboEntryLearningAimTypeID()
                cboEntryLearningAimTypeID.Focus()
            Else
                DataAction = FormMode.Edit
                btnAddAnother.Visible = False
                ' Edit mode takes its record from the list form's current grid selection.
                SelectedRowIndex = EntryLearningAimTypeGrade.ExtendedDataGridView1.SelectedRowIndex
                ID = EntryLearningAimTypeGrade.ExtendedDataGridView1.SelectedRecordID
                ' The combo is bound before LoadData runs, because LoadData selects the stored
                ' type through SelectedValue, which needs the list to exist already. Passing the
                ' ID also brings in the record's own type when that type is obsolete.
                Load_cboEntryLearningAimTypeID(ID)
                LoadData(ID)

                btnCancel.Focus()
            End If
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Binds the type combo to every non-obsolete type and, when editing, to the type already on
    ''' the grade record even if that type is now obsolete, so an existing record can still show its
    ''' type. Nothing is loaded when ConnectionOK is False.
    ''' </summary>
    Private Sub Load_cboEntryLearningAimTypeID(Optional EntryLearningAimTypeID As Integer = 0)
        Dim oConnectionString As New DBConnectionString()
        Dim myConnString As String = oConnectionString.DatabaseConnectionString

        If oConnectionString.ConnectionOK = True Then

            Dim strWhere_EntryLearningAimType As String = ""
            ' The UNION branch is added only when the ID field is positive. In edit mode Load sets
            ' that field just before this call, so the branch is present and @GradeID carries the
            ' same record ID. The branch returns the type only when it is obsolete, because
            ' non-obsolete types already come from the main SELECT.
            If ID > 0 Then
                strWhere_EntryLearningAimType = " UNION SELECT E.ID, Title + CASE GCSE WHEN 1 THEN ' (GCSE)' ELSE '' END AS Description FROM EntryLearningAimType E INNER JOIN EntryLearningAimTypeGrade EG ON E.ID = EG.EntryLearningAimTypeID WHERE E.IsObsolete = 1 AND EG.ID = @GradeID "
            End If

            ' Description appends ' (GCSE)' when the GCSE column is 1, so a type titled 'Maths'
            ' with GCSE 1 shows as 'Maths (GCSE)'. The list is sorted by that text.
            Dim strSql_EntryLearningAimType As String = "SELECT ID, Title + CASE GCSE WHEN 1 THEN ' (GCSE)' ELSE '' END AS Description" & " FROM EntryLearningAimType" & " WHERE IsObsolete = 0 " & strWhere_EntryLearningAimType & " ORDER BY Description"


            Try
                Using myConnection As New SqlClient.SqlConnection(myConnString)
                    myConnection.Open()
                    Using myCommand As New SqlClient.SqlCommand(strSql_EntryLearningAimType, myConnection)
                        ' @GradeID is always added, even when the UNION branch is absent and the
                        ' statement does not refer to it.
                        myCommand.Parameters.Add("@GradeID", SqlDbType.Int).Value = EntryLearningAimTypeID
                        Dim myReader As SqlClient.SqlDataReader = myCommand.ExecuteReader
                        Dim myDataTable As New DataTable
                        myDataTable.Load(myReader)
                        ' With ID as the value member, SelectedValue gives the type ID, and so
                        ' does SelectedItem(0), the first column of the bound row.
                        cboEntryLearningAimTypeID.ValueMember = "ID"
                        cboEntryLearningAimTypeID.DisplayMember = "Description"
                        cboEntryLearningAimTypeID.DataSource = myDataTable
                        myConnection.Close()
                    End Using
                End Using
            Catch ex As Exception
                ' A failure shows the message and leaves the combo without a list, but the form
                ' stays open.
                ErrMsgbox.Show("There was a problem loading the Type." & vbNewLine & ex.Message, ex.StackTrace)
            Finally
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Returns True when any control differs from the values LoadData last stored. Numbers are
    ''' compared as text, so typing '12.5' where the loaded Points read '12.50' counts as a change
    ''' even though the two values are equal. SelectedItem is a row of the bound table, and index 0
    ''' is its ID column.
    ''' </summary>
    Private Function HasDataChanged() As Boolean
        Dim blnHasDataChanged As Boolean = False

        If EntryLearningAimTypeID <> cboEntryLearningAimTypeID.SelectedItem(0) Then blnHasDataChanged = True
        If Not strGrade = txtGrade.Text.ToString Then blnHasDataChanged = True
        If Not Points.ToString = txtPoints.Text.ToString Then blnHasDataChanged = True
        If Not Pointsfrom1718.ToString = txtPointsfrom1718.Text.ToString Then blnHasDataChanged = True
        If Not Volume.ToString = txtVolume.Text.ToString Then blnHasDataChanged = True
        If Not blnIsObsolete = chkIsObsolete.Checked Then blnHasDataChanged = True
        If Not AltGrade1 = txtAltGrade1.Text.ToString Then blnHasDataChanged = True
        If Not AltGrade2 = txtAltGrade2.Text.ToString Then blnHasDataChanged = True
        If Not AltGrade3 = txtAltGrade3.Text.ToString Then blnHasDataChanged = True
        If Not AltGrade4 = txtAltGrade4.Text.ToString Then blnHasDataChanged = True
        If Not AltGrade5 = txtAltGrade5.Text.ToString Then blnHasDataChanged = True
        If Not AltGrade6 = txtAltGrade6.Text.ToString Then blnHasDataChanged = True
        If Not AltGrade7 = txtAltGrade7.Text.ToString Then blnHasDataChanged = True
        If Not AltGrade8 = txtAltGrade8.Text.ToString Then blnHasDataChanged = True
        If Not AltGrade9 = txtAltGrade9.Text.ToString Then blnHasDataChanged = True
        If Not AltGrade10 = txtAltGrade10.Text.ToString Then blnHasDataChanged = True

        Return blnHasDataChanged
    End Function

    ''' <summary>
    ''' Returns an empty string when the input is acceptable, otherwise a single message. Every
    ''' check runs and each failure overwrites the one before, so only the last failing check in
    ''' this order is reported. For example, an empty Points box first sets 'You must enter
    ''' Points.', then IsNumeric('') fails and replaces it with 'Points must be numeric.'. Callers
    ''' treat any non-empty result as blocking and show it with MsgBox.
    ''' </summary>
    Private Function ValidateData() As String
        ValidateData = ""

        If IsNothing(cboEntryLearningAimTypeID.SelectedItem) Then
            ValidateData = "A Type must be selected."
        End If
        If String.IsNullOrWhiteSpace(txtGrade.Text.ToString) Then
            ValidateData = "You must enter a grade."
        End If
        ' Grade may be at most 20 characters, and each AltGrade further down at most 50.
        If Len(txtGrade.Text.ToString) > 20 Then
            ValidateData = "The Grade is longer than 20 characters."
        End If

        If String.IsNullOrWhiteSpace(txtPoints.Text.ToString) Then
            ValidateData = "You must enter Points."
        End If
        If Not IsNumeric(txtPoints.Text) Then
            ValidateData = "Points must be numeric."
        End If

        If String.IsNullOrWhiteSpace(txtPointsfrom1718.Text.ToString) Then
            ValidateData = "You must enter Points from 1718."
        End If
        If Not IsNumeric(txtPointsfrom1718.Text) Then
            ValidateData = "Points from 1718 must be numeric."
        End If

        If String.IsNullOrWhiteSpace(txtVolume.Text.ToString) Then
            ValidateData = "You must enter Volume."
        End If
        If Not IsNumeric(txtVolume.Text) Then
            ValidateData = "Volume must be numeric."
        End If
        ' Volume must be positive, not just numeric. Both '0' and '-1' pass IsNumeric but then
        ' fail here with 'Volume must be greater than 0.'.
        If IsNumeric(txtVolume.Text) Then
            If CDbl(txtVolume.Text) <= 0 Then
                ValidateData = "Volume must be greater than 0."
            End If
        End If
        If Len(txtAltGrade1.Text.ToString) > 50 Then
            ValidateData = "The AltGrade1 is longer than 50 characters."
        End If
        If Len(txtAltGrade2.Text.ToString) > 50 Then
            ValidateData = "The AltGrade2 is longer than 50 characters."
        End If
        If Len(txtAltGrade3.Text.ToString) > 50 Then
            ValidateData = "The AltGrade3 is longer than 50 characters."
        End If
        If Len(txtAltGrade4.Text.ToString) > 50 Then
            ValidateData = "The AltGrade4 is longer than 50 characters."
        End If
        If Len(txtAltGrade5.Text.ToString) > 50 Then
            ValidateData = "The AltGrade5 is longer than 50 characters."
        End If
        If Len(txtAltGrade6.Text.ToString) > 50 Then
            ValidateData = "The AltGrade6 is longer than 50 characters."
        End If
        If Len(txtAltGrade7.Text.ToString) > 50 Then
            ValidateData = "The AltGrade7 is longer than 50 characters."
        End If
        If Len(txtAltGrade8.Text.ToString) > 50 Then
            ValidateData = "The AltGrade8 is longer than 50 characters."
        End If
        If Len(txtAltGrade9.Text.ToString) > 50 Then
            ValidateData = "The AltGrade9 is longer than 50 characters."
        End If
        If Len(txtAltGrade10.Text.ToString) > 50 Then
            ValidateData = "The AltGrade10 is longer than 50 characters."
        End If

        If chkIsObsolete.Checked = True And chkIsObsolete.Checked = False Then
            ValidateData = "Obsolete must be checked or unchecked"
        End If
    End Function
    ''' <summary>
    ''' Closing goes through Details_Closing, which may ask for confirmation first.
    ''' </summary>
    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Try
            Me.Close()
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Closes without asking when the record was just saved or nothing differs from what was
    ''' loaded. Otherwise it asks, and answering No cancels the close. Every path that lets the form
    ''' close re-enables the list form and puts it back into Edit mode.
    ''' </summary>
    Private Sub Details_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Try
            If Not m_DataSaved Then
                If HasDataChanged() Then
                    If MsgBox("Are you sure you wish to close?", MsgBoxStyle.YesNo + MsgBoxStyle.Question) = MsgBoxResult.Yes Then
                        EntryLearningAimTypeGrade.Enabled = True
                        EntryLearningAimTypeGrade.FormMode = FormMode.Edit
                    Else
                        e.Cancel = True
                    End If
                Else
                    EntryLearningAimTypeGrade.Enabled = True
                    EntryLearningAimTypeGrade.FormMode = FormMode.Edit
                End If
            Else
                EntryLearningAimTypeGrade.Enabled = True
                EntryLearningAimTypeGrade.FormMode = FormMode.Edit
            End If
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try

    End Sub

    ''' <summary>
    ''' Keeps the form at least 30 pixels from the left and 45 from the top while the screen holding
    ''' Main.TabControl1 is the primary one. A drag to (10, 100), for example, is pulled back to
    ''' (30, 100). Any further Move raised by this assignment finds both values already in range and
    ''' keeps them.
    ''' </summary>
    Private Sub EntryLearningAimTypeGrade_Details_Move(sender As Object, e As EventArgs) Handles Me.Move
        Try
            If Screen.FromControl(Main.TabControl1).Primary Then
                Dim intPosX As Integer = Location.X
                Dim intPosY As Integer = Location.Y
                If intPosX < 30 Then intPosX = 30
                If intPosY < 45 Then intPosY = 45
                Location = New Point(intPosX, intPosY)
            End If
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub
    ''' <summary>
    ''' Saves the current record if it changed, then moves the list form's grid back one record and
    ''' loads the record it lands on. On Cancel, meaning a validation or update failure, the handler
    ''' returns at once, so the form keeps the current record and the user's input.
    ''' </summary>
    Private Sub btnBack_Click(sender As Object, e As EventArgs) Handles btnBack.Click
        Try
            ' Taken before DataAction_Update, which refreshes the grid, so it can be compared with
            ' GetRowIndex(ID) afterwards to choose the kind of move.
            Dim intRow As Integer = EntryLearningAimTypeGrade.ExtendedDataGridView1.GetRowIndex(ID)
            Dim intReturnValue As Integer

            intReturnValue = DataAction_Update()
            If intReturnValue = FormMode.Cancel Then
                Exit Sub
            ElseIf intReturnValue = FormMode.SaveSuccessful Then
                ' The success notice uses this form's own label for 4000 ms, and TimerDisplay_Tick
                ' hides it.
                TimerDisplay.Interval = 4000
                lblSaveInfo.Text = "The record was saved successfully"

                lblSaveInfo.Visible = True
                TimerDisplay.Enabled = True
                ' RefreshRow uses the row index taken before the save.
                EntryLearningAimTypeGrade.ExtendedDataGridView1.RefreshRow(intRow)

                ' After the refresh the saved record may sort to a different row. If it now sits
                ' above its old row, MoveBackRecord gets False; otherwise it gets True. For
                ' example, with intRow 5 and the record now at row 3, the False branch runs.
                If EntryLearningAimTypeGrade.ExtendedDataGridView1.GetRowIndex(ID) < intRow Then
                    EntryLearningAimTypeGrade.ExtendedDataGridView1.MoveBackRecord(False)
                Else
                    EntryLearningAimTypeGrade.ExtendedDataGridView1.MoveBackRecord(True)
                End If
                SelectedRowIndex = EntryLearningAimTypeGrade.ExtendedDataGridView1.SelectedRowIndex
            ElseIf intReturnValue = FormMode.SaveUnsuccessful Then
                ' SaveUnsuccessful means nothing changed, so there is no row to refresh before
                ' moving back.
                EntryLearningAimTypeGrade.ExtendedDataGridView1.MoveBackRecord(True)
            End If
            ' This runs for every outcome except Cancel, so the form reloads whichever record the
            ' grid now selects.
            ID = EntryLearningAimTypeGrade.ExtendedDataGridView1.SelectedRecordID
            LoadData(ID)
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Works like btnBack_Click but forward: it saves if anything changed, moves the grid to the
    ''' next record and loads it, or stays on the current record on Cancel.
    ''' </summary>
    Private Sub btnNext_Click(sender As Object, e As EventArgs) Handles btnNext.Click
        Try
            ' Taken before DataAction_Update, which refreshes the grid, so it can be compared with
            ' GetRowIndex(ID) afterwards to choose the kind of move.
            Dim intRow As Integer = EntryLearningAimTypeGrade.ExtendedDataGridView1.GetRowIndex(ID)
            Dim intReturnValue As Integer

            intReturnValue = DataAction_Update()
            If intReturnValue = FormMode.Cancel Then
                Exit Sub
            ElseIf intReturnValue = FormMode.SaveSuccessful Then
                TimerDisplay.Interval = 4000
                lblSaveInfo.Text = "The record was saved successfully"

                lblSaveInfo.Visible = True
                TimerDisplay.Enabled = True
                EntryLearningAimTypeGrade.ExtendedDataGridView1.RefreshRow(intRow)

                ' Here the test is reversed. If the saved record now sorts below its old row (for
                ' example intRow 5 and a new index of 8), MoveNextRecord gets False; otherwise it
                ' gets True.
                If EntryLearningAimTypeGrade.ExtendedDataGridView1.GetRowIndex(ID) > intRow Then
                    EntryLearningAimTypeGrade.ExtendedDataGridView1.MoveNextRecord(False)
                Else
                    EntryLearningAimTypeGrade.ExtendedDataGridView1.MoveNextRecord(True)
                End If
                SelectedRowIndex = EntryLearningAimTypeGrade.ExtendedDataGridView1.SelectedRowIndex
            ElseIf intReturnValue = FormMode.SaveUnsuccessful Then
                EntryLearningAimTypeGrade.ExtendedDataGridView1.MoveNextRecord(True)
            End If
            ' This runs for every outcome except Cancel, so the form reloads whichever record the
            ' grid now selects.
            ID = EntryLearningAimTypeGrade.ExtendedDataGridView1.SelectedRecordID
            LoadData(ID)
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Inserts a new row from the controls and returns its new ID from SCOPE_IDENTITY, which the
    ''' same batch selects right after the INSERT. The ID field is reset to 0 first, so the result
    ''' is 0 when the connection check fails or the INSERT throws; callers treat only a value above
    ''' 0 as saved.
    ''' </summary>
    Private Function InsertData() As Integer
        InsertData = 0
        ID = 0

        Dim oConnectionString As New DBConnectionString()
        Dim myConnString As String = oConnectionString.DatabaseConnectionString

        If oConnectionString.ConnectionOK = True Then

            Dim strSql As String = "INSERT EntryLearningAimTypeGrade" & " (EntryLearningAimTypeID, Grade, Points, Volume, IsObsolete, Pointsfrom1718, AltGrade1, AltGrade2, AltGrade3, AltGrade4, AltGrade5, AltGrade6, AltGrade7, AltGrade8, AltGrade9, AltGrade10)" & " VALUES (@LearningAimTypeID, @Grade, @Points, @Volume, @IsObsolete, @Pointsfrom1718, @AltGrade1, @AltGrade2, @AltGrade3, @AltGrade4, @AltGrade5, @AltGrade6, @AltGrade7, @AltGrade8, @AltGrade9, @AltGrade10); " & "SELECT SCOPE_IDENTITY()"
            Try
                Using myConnection As New SqlClient.SqlConnection(myConnString)
                    Using myCommand As New SqlClient.SqlCommand(strSql, myConnection)
                        myCommand.Parameters.Add("@LearningAimTypeID", SqlDbType.Int)
                        ' SelectedValue is the type ID because of the combo's ValueMember.
                        myCommand.Parameters("@LearningAimTypeID").Value = cboEntryLearningAimTypeID.SelectedValue
                        myCommand.Parameters.Add("@Grade", SqlDbType.VarChar)
                        myCommand.Parameters("@Grade").Value = txtGrade.Text.ToString
                        myCommand.Parameters.Add("@Points", SqlDbType.Decimal)
                        ' The three Decimal parameters receive the box text, and SqlClient
                        ' converts it when the command runs; ValidateData has already checked that
                        ' it is numeric.
                        myCommand.Parameters("@Points").Value = txtPoints.Text
                        myCommand.Parameters.Add("@Pointsfrom1718", SqlDbType.Decimal)
                        myCommand.Parameters("@Pointsfrom1718").Value = txtPointsfrom1718.Text
                        myCommand.Parameters.Add("@Volume", SqlDbType.Decimal)
                        myCommand.Parameters("@Volume").Value = txtVolume.Text
                        myCommand.Parameters.Add("@IsObsolete", SqlDbType.Bit)
                        myCommand.Parameters("@IsObsolete").Value = chkIsObsolete.Checked
                        myCommand.Parameters.Add("@AltGrade1", SqlDbType.VarChar)
                        ' A blank or whitespace-only AltGrade is stored as NULL, and LoadData
                        ' turns NULL back into an empty string.
                        myCommand.Parameters("@AltGrade1").Value = IIf(String.IsNullOrWhiteSpace(txtAltGrade1.Text.ToString), DBNull.Value, txtAltGrade1.Text.ToString)
                        myCommand.Parameters.Add("@AltGrade2", SqlDbType.VarChar)
                        myCommand.Parameters("@AltGrade2").Value = IIf(String.IsNullOrWhiteSpace(txtAltGrade2.Text.ToString), DBNull.Value, txtAltGrade2.Text.ToString)
                        myCommand.Parameters.Add("@AltGrade3", SqlDbType.VarChar)
                        myCommand.Parameters("@AltGrade3").Value = IIf(String.IsNullOrWhiteSpace(txtAltGrade3.Text.ToString), DBNull.Value, txtAltGrade3.Text.ToString)
                        myCommand.Parameters.Add("@AltGrade4", SqlDbType.VarChar)
                        myCommand.Parameters("@AltGrade4").Value = IIf(String.IsNullOrWhiteSpace(txtAltGrade4.Text.ToString), DBNull.Value, txtAltGrade4.Text.ToString)
                        myCommand.Parameters.Add("@AltGrade5", SqlDbType.VarChar)
                        myCommand.Parameters("@AltGrade5").Value = IIf(String.IsNullOrWhiteSpace(txtAltGrade5.Text.ToString), DBNull.Value, txtAltGrade5.Text.ToString)
                        myCommand.Parameters.Add("@AltGrade6", SqlDbType.VarChar)
                        myCommand.Parameters("@AltGrade6").Value = IIf(String.IsNullOrWhiteSpace(txtAltGrade6.Text.ToString), DBNull.Value, txtAltGrade6.Text.ToString)
                        myCommand.Parameters.Add("@AltGrade7", SqlDbType.VarChar)
                        myCommand.Parameters("@AltGrade7").Value = IIf(String.IsNullOrWhiteSpace(txtAltGrade7.Text.ToString), DBNull.Value, txtAltGrade7.Text.ToString)
                        myCommand.Parameters.Add("@AltGrade8", SqlDbType.VarChar)
                        myCommand.Parameters("@AltGrade8").Value = IIf(String.IsNullOrWhiteSpace(txtAltGrade8.Text.ToString), DBNull.Value, txtAltGrade8.Text.ToString)
                        myCommand.Parameters.Add("@AltGrade9", SqlDbType.VarChar)
                        myCommand.Parameters("@AltGrade9").Value = IIf(String.IsNullOrWhiteSpace(txtAltGrade9.Text.ToString), DBNull.Value, txtAltGrade9.Text.ToString)
                        myCommand.Parameters.Add("@AltGrade10", SqlDbType.VarChar)
                        myCommand.Parameters("@AltGrade10").Value = IIf(String.IsNullOrWhiteSpace(txtAltGrade10.Text.ToString), DBNull.Value, txtAltGrade10.Text.ToString)

                        myCommand.CommandType = CommandType.Text
                        myConnection.Open()
                        ' SCOPE_IDENTITY comes back as a numeric object and is converted
                        ' implicitly to Integer when it is assigned to ID.
                        ID = myCommand.ExecuteScalar
                        myConnection.Close()
                    End Using

                End Using
            Catch ex As Exception
                ErrMsgbox.Show("There was a problem saving the data to the database." & vbNewLine & ex.Message, ex.StackTrace)
                ID = 0
            Finally

            End Try
        End If
        Return ID
    End Function

    ''' <summary>
    ''' Writes every control value over the row with the given ID; the parameter shadows the ID
    ''' field. The method returns nothing. On an exception it shows the message and sets
    ''' m_UpdateFailed, which DataAction_Update reads. Parameters are converted as in InsertData,
    ''' including NULL for blank AltGrades.
    ''' </summary>
    Private Sub UpdateData(ByVal ID As Integer)
        Dim oConnectionString As New DBConnectionString()
        Dim myConnString As String = oConnectionString.DatabaseConnectionString

        If oConnectionString.ConnectionOK = True Then

            Dim strSql As String = "UPDATE EntryLearningAimTypeGrade" & " SET EntryLearningAimTypeID = @EntryLearningAimTypeID, Grade = @Grade, Points = @Points, Volume = @Volume, IsObsolete = @IsObsolete, Pointsfrom1718 = @Pointsfrom1718, AltGrade1 = @AltGrade1, AltGrade2 = @AltGrade2, AltGrade3 = @AltGrade3, AltGrade4 = @AltGrade4, AltGrade5 = @AltGrade5, AltGrade6 = @AltGrade6, AltGrade7 = @AltGrade7, AltGrade8 = @AltGrade8, AltGrade9 = @AltGrade9, AltGrade10 = @AltGrade10" & " WHERE ID = @ID"

            Try
                Using myConnection As New SqlClient.SqlConnection(myConnString)
                    Using myCommand As New SqlClient.SqlCommand(strSql, myConnection)
                        myCommand.Parameters.Add("@ID", SqlDbType.Int)
                        myCommand.Parameters("@ID").Value = ID
                        myCommand.Parameters.Add("@EntryLearningAimTypeID", SqlDbType.Int)
                        myCommand.Parameters("@EntryLearningAimTypeID").Value = cboEntryLearningAimTypeID.SelectedValue
                        myCommand.Parameters.Add("@Grade", SqlDbType.VarChar)
                        myCommand.Parameters("@Grade").Value = txtGrade.Text.ToString
                        myCommand.Parameters.Add("@Points", SqlDbType.Decimal)
                        myCommand.Parameters("@Points").Value = txtPoints.Text
                        myCommand.Parameters.Add("@Pointsfrom1718", SqlDbType.Decimal)
                        myCommand.Parameters("@Pointsfrom1718").Value = txtPointsfrom1718.Text
                        myCommand.Parameters.Add("@Volume", SqlDbType.Decimal)
                        myCommand.Parameters("@Volume").Value = txtVolume.Text
                        myCommand.Parameters.Add("@IsObsolete", SqlDbType.Bit)
                        myCommand.Parameters("@IsObsolete").Value = chkIsObsolete.Checked
                        myCommand.Parameters.Add("@AltGrade1", SqlDbType.VarChar)
                        myCommand.Parameters("@AltGrade1").Value = IIf(String.IsNullOrWhiteSpace(txtAltGrade1.Text.ToString), DBNull.Value, txtAltGrade1.Text.ToString)
                        myCommand.Parameters.Add("@AltGrade2", SqlDbType.VarChar)
                        myCommand.Parameters("@AltGrade2").Value = IIf(String.IsNullOrWhiteSpace(txtAltGrade2.Text.ToString), DBNull.Value, txtAltGrade2.Text.ToString)
                        myCommand.Parameters.Add("@AltGrade3", SqlDbType.VarChar)
                        myCommand.Parameters("@AltGrade3").Value = IIf(String.IsNullOrWhiteSpace(txtAltGrade3.Text.ToString), DBNull.Value, txtAltGrade3.Text.ToString)
                        myCommand.Parameters.Add("@AltGrade4", SqlDbType.VarChar)
                        myCommand.Parameters("@AltGrade4").Value = IIf(String.IsNullOrWhiteSpace(txtAltGrade4.Text.ToString), DBNull.Value, txtAltGrade4.Text.ToString)
                        myCommand.Parameters.Add("@AltGrade5", SqlDbType.VarChar)
                        myCommand.Parameters("@AltGrade5").Value = IIf(String.IsNullOrWhiteSpace(txtAltGrade5.Text.ToString), DBNull.Value, txtAltGrade5.Text.ToString)
                        myCommand.Parameters.Add("@AltGrade6", SqlDbType.VarChar)
                        myCommand.Parameters("@AltGrade6").Value = IIf(String.IsNullOrWhiteSpace(txtAltGrade6.Text.ToString), DBNull.Value, txtAltGrade6.Text.ToString)
                        myCommand.Parameters.Add("@AltGrade7", SqlDbType.VarChar)
                        myCommand.Parameters("@AltGrade7").Value = IIf(String.IsNullOrWhiteSpace(txtAltGrade7.Text.ToString), DBNull.Value, txtAltGrade7.Text.ToString)
                        myCommand.Parameters.Add("@AltGrade8", SqlDbType.VarChar)
                        myCommand.Parameters("@AltGrade8").Value = IIf(String.IsNullOrWhiteSpace(txtAltGrade8.Text.ToString), DBNull.Value, txtAltGrade8.Text.ToString)
                        myCommand.Parameters.Add("@AltGrade9", SqlDbType.VarChar)
                        myCommand.Parameters("@AltGrade9").Value = IIf(String.IsNullOrWhiteSpace(txtAltGrade9.Text.ToString), DBNull.Value, txtAltGrade9.Text.ToString)
                        myCommand.Parameters.Add("@AltGrade10", SqlDbType.VarChar)
                        myCommand.Parameters("@AltGrade10").Value = IIf(String.IsNullOrWhiteSpace(txtAltGrade10.Text.ToString), DBNull.Value, txtAltGrade10.Text.ToString)

                        myCommand.CommandType = CommandType.Text
                        myConnection.Open()
                        myCommand.ExecuteNonQuery()
                        myConnection.Close()
                    End Using
                End Using
            Catch ex As Exception
                ErrMsgbox.Show("There was a problem saving the data to the database." & vbNewLine & ex.Message, ex.StackTrace)
                m_UpdateFailed = True
            Finally
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Reads the row with the given ID into the snapshot fields, then copies them to the controls
    ''' when intID is above 0. HasDataChanged compares against these fields, which is why the Load,
    ''' Back and Next handlers call this after changing the displayed record.
    ''' </summary>
    Private Sub LoadData(ByVal ID As Integer)
        Dim oConnectionString As New DBConnectionString()
        Dim myConnString As String = oConnectionString.DatabaseConnectionString

        If oConnectionString.ConnectionOK = True Then

            Dim strSql As String = "SELECT *" & " FROM EntryLearningAimTypeGrade" & " WHERE ID = @ID"
            Try
                Using myConnection As New SqlClient.SqlConnection(myConnString)
                    Using myCommand As New SqlClient.SqlCommand(strSql, myConnection)
                        myCommand.Parameters.Add("@ID", SqlDbType.Int)
                        myCommand.Parameters("@ID").Value = ID
                        myCommand.CommandType = CommandType.Text
                        myConnection.Open()
                        Dim myReader As SqlClient.SqlDataReader = myCommand.ExecuteReader()
                        ' With no matching row the loop body never runs, and the fields keep the
                        ' values they already held.
                        While myReader.Read()
                            EntryLearningAimTypeID = CInt(myReader("EntryLearningAimTypeID"))
                            strGrade = myReader("Grade").ToString
                            Points = CDec(myReader("Points"))
                            Volume = CDec(myReader("Volume"))
                            blnIsObsolete = CBool(myReader("IsObsolete"))
                            ' A NULL Pointsfrom1718 prints as an empty string and is loaded as 0.
                            ' Points and Volume are converted directly.
                            Pointsfrom1718 = IIf(myReader("Pointsfrom1718").ToString = "", 0, myReader("Pointsfrom1718"))
                            ' NULL AltGrades become empty strings, which matches the empty boxes.
                            AltGrade1 = myReader("AltGrade1").ToString
                            AltGrade2 = myReader("AltGrade2").ToString
                            AltGrade3 = myReader("AltGrade3").ToString
                            AltGrade4 = myReader("AltGrade4").ToString
                            AltGrade5 = myReader("AltGrade5").ToString
                            AltGrade6 = myReader("AltGrade6").ToString
                            AltGrade7 = myReader("AltGrade7").ToString
                            AltGrade8 = myReader("AltGrade8").ToString
                            AltGrade9 = myReader("AltGrade9").ToString
                            AltGrade10 = myReader("AltGrade10").ToString
                            intID = CInt(myReader("ID"))
                        End While
                        myConnection.Close()
                    End Using
                End Using
            Catch ex As Exception
                ErrMsgbox.Show("The record could not be read from the database." & vbNewLine & ex.Message, ex.StackTrace)
            Finally
            End Try
        End If
        If intID > 0 Then
            ' Selecting by value needs the combo already bound, which the Load handler ensures by
            ' loading the combo before calling this method.
            cboEntryLearningAimTypeID.SelectedValue = EntryLearningAimTypeID
            txtGrade.Text = IIf(String.IsNullOrWhiteSpace(strGrade), "", strGrade)
            ' A Decimal's text is never blank, so these boxes receive the number's text, the same
            ' text that HasDataChanged compares against later.
            txtPoints.Text = IIf(String.IsNullOrWhiteSpace(Points), "", Points)
            txtPointsfrom1718.Text = IIf(String.IsNullOrWhiteSpace(Pointsfrom1718), "", Pointsfrom1718)
            txtVolume.Text = IIf(String.IsNullOrWhiteSpace(Volume), "", Volume)
            chkIsObsolete.Checked = blnIsObsolete
            txtAltGrade1.Text = AltGrade1
            txtAltGrade2.Text = AltGrade2
            txtAltGrade3.Text = AltGrade3
            txtAltGrade4.Text = AltGrade4
            txtAltGrade5.Text = AltGrade5
            txtAltGrade6.Text = AltGrade6
            txtAltGrade7.Text = AltGrade7
            txtAltGrade8.Text = AltGrade8
            txtAltGrade9.Text = AltGrade9
            txtAltGrade10.Text = AltGrade10
        End If
    End Sub

    ''' <summary>
    ''' Saves through SaveData. Only on success does it re-enable the list form, set that form back
    ''' to Edit mode and close this one; on failure the form stays open with the input as typed.
    ''' </summary>
    Private Sub btnSaveandClose_Click(sender As Object, e As EventArgs) Handles btnSaveandClose.Click
        Try
            If SaveData() Then
                EntryLearningAimTypeGrade.Enabled = True
                EntryLearningAimTypeGrade.FormMode = FormMode.Edit

                If DataAction = FormMode.Insert Then
                    cboEntryLearningAimTypeID.SelectedIndex = 0
                    txtGrade.Text = ""
                    txtPoints.Text = ""
                    txtPointsfrom1718.Text = ""
                    txtVolume.Text = ""
                    chkIsObsolete.Checked = False
                    txtAltGrade1.Text = ""
                    txtAltGrade2.Text = ""
                    txtAltGrade3.Text = ""
                    txtAltGrade4.Text = ""
                    txtAltGrade5.Text = ""
                    txtAltGrade6.Text = ""
                    txtAltGrade7.Text = ""
                    txtAltGrade8.Text = ""
                    txtAltGrade9.Text = ""
                    txtAltGrade10.Text = ""
                End If
                ' Set before Close so that Details_Closing closes without the unsaved-changes
                ' check.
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
    ''' Insert-only path that keeps the form open. It validates, inserts, refreshes the list form's
    ''' grid and selects the new record there, then clears the inputs for the next entry. The
    ''' success notice uses this form's label and TimerDisplay, whereas SaveData uses the list
    ''' form's label because this form is about to close. When InsertData returns 0 the inputs are
    ''' left as they were.
    ''' </summary>
    Private Sub btnAddAnother_Click(sender As Object, e As EventArgs) Handles btnAddAnother.Click
        Try
            If ValidateData() = "" Then
                'No validation errors
                ID = InsertData()
                If ID > 0 Then
                    EntryLearningAimTypeGrade.ExtendedDataGridView1.RefreshGrid()
                    EntryLearningAimTypeGrade.ExtendedDataGridView1.SelectRecord(ID)
                    ' SelectedIndex 0 is the first type in Description order.
                    cboEntryLearningAimTypeID.SelectedIndex = 0
                    txtGrade.Text = ""
                    txtPoints.Text = ""
                    txtPointsfrom1718.Text = ""
                    txtVolume.Text = ""
                    chkIsObsolete.Checked = False
                    txtAltGrade1.Text = ""
                    txtAltGrade2.Text = ""
                    txtAltGrade3.Text = ""
                    txtAltGrade4.Text = ""
                    txtAltGrade5.Text = ""
                    txtAltGrade6.Text = ""
                    txtAltGrade7.Text = ""
                    txtAltGrade8.Text = ""
                    txtAltGrade9.Text = ""
                    txtAltGrade10.Text = ""
                    TimerDisplay.Interval = 4000
                    lblSaveInfo.Text = "The record was saved successfully"

                    lblSaveInfo.Visible = True
                    TimerDisplay.Enabled = True
                End If
            Else
                'Validation errors
                MsgBox(ValidateData)
            End If
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Returns True when the form may close. Insert mode validates and inserts, and succeeds only
    ''' when InsertData returns an ID above 0. Edit mode passes the work to DataAction_Update.
    ''' Success notices go on the list form's label, and MainFormTimerDisplay hides them after 4000
    ''' ms.
    ''' </summary>
    Private Function SaveData() As Boolean
        SaveData = False

        Select Case DataAction
            Case FormMode.Insert
                If ValidateData() = "" Then
                    'No validation errors
                    ID = InsertData()
                    If ID > 0 Then
                        EntryLearningAimTypeGrade.ExtendedDataGridView1.RefreshGrid()
                        EntryLearningAimTypeGrade.ExtendedDataGridView1.SelectRecord(ID)
                        SaveData = True

                        MainFormTimerDisplay.Interval = 4000
                        EntryLearningAimTypeGrade.lblSaveInfo.Text = "The record was saved successfully"

                        EntryLearningAimTypeGrade.lblSaveInfo.Visible = True
                        MainFormTimerDisplay.Enabled = True
                    End If
                Else
                    'Validation errors
                    MsgBox(ValidateData)
                End If
            Case FormMode.Edit
                Dim intReturnValue As Integer = DataAction_Update()
                Select Case intReturnValue
                    ' An unchanged record counts as saved, so Save & Close still closes. Only a
                    ' validation or update failure (Cancel) keeps the form open.
                    Case FormMode.SaveSuccessful, FormMode.SaveUnsuccessful
                        SaveData = True
                        If intReturnValue = FormMode.SaveSuccessful Then
                            MainFormTimerDisplay.Interval = 4000
                            EntryLearningAimTypeGrade.lblSaveInfo.Text = "The record was saved successfully"

                            EntryLearningAimTypeGrade.lblSaveInfo.Visible = True
                            MainFormTimerDisplay.Enabled = True
                        End If
                    Case Else
                        SaveData = False
                End Select
        End Select
        ' Runs after either branch, whatever the result. With no rows in the grid there is nothing
        ' to move to, so Back, Next and both save buttons are disabled and Cancel stays available.
        If EntryLearningAimTypeGrade.ExtendedDataGridView1.RowCount = 0 Then
            btnBack.Enabled = False
            btnNext.Enabled = False
            btnSaveandClose.Enabled = False
            btnAddAnother.Enabled = False
        End If
    End Function

    ''' <summary>
    ''' Returns Cancel when validation or the update fails, after showing the message. Returns SaveSuccessful
    ''' after an update. Returns SaveUnsuccessful when nothing differs from the loaded record, so in
    ''' practice it means "no save needed".
    ''' </summary>
    Private Function DataAction_Update() As Integer
        ' This default stays in place only when validation passes and nothing has changed.
        DataAction_Update = FormMode.SaveUnsuccessful

        If ValidateData() = "" Then
            If HasDataChanged() = True Then
                ' Cleared first because UpdateData only ever sets it to True.
                m_UpdateFailed = False
                UpdateData(ID)
                If m_UpdateFailed Then Return FormMode.Cancel
                ' Refreshing and re-selecting makes the grid show the saved values. btnBack_Click
                ' and btnNext_Click then compare the record's new row index with its old one.
                EntryLearningAimTypeGrade.ExtendedDataGridView1.RefreshGrid()
                EntryLearningAimTypeGrade.ExtendedDataGridView1.SelectRecord(ID)
                DataAction_Update = FormMode.SaveSuccessful
                If EntryLearningAimTypeGrade.ExtendedDataGridView1.RowCount = 0 Then
                    btnBack.Enabled = False
                    btnNext.Enabled = False
                    btnSaveandClose.Enabled = False
                    btnAddAnother.Enabled = False
                End If
            Else
                'Nothing has changed, so no save required
            End If
        Else
            MsgBox(ValidateData)
            DataAction_Update = FormMode.Cancel
        End If
    End Function
    ''' <summary>
    ''' One-shot timer for this form's save notice: callers set Interval to 4000 and enable it, and
    ''' the tick disables it before hiding lblSaveInfo.
    ''' </summary>
    Friend WithEvents TimerDisplay As New Timer
    Private Sub TimerDisplay_Tick(sender As Object, e As EventArgs) Handles TimerDisplay.Tick
        TimerDisplay.Enabled = False
        lblSaveInfo.Visible = False
    End Sub
    ''' <summary>
    ''' The same one-shot pattern for the list form's save notice, which SaveData shows just before
    ''' this form closes.
    ''' </summary>
    Friend WithEvents MainFormTimerDisplay As New Timer
    Private Sub MainFormTimerDisplay_Tick(sender As Object, e As EventArgs) Handles MainFormTimerDisplay.Tick
        MainFormTimerDisplay.Enabled = False
        EntryLearningAimTypeGrade.lblSaveInfo.Visible = False
    End Sub

    ''' <summary>
    ''' Insert and Edit are the form's modes, held in DataAction. SaveSuccessful, SaveUnsuccessful
    ''' and Cancel are the outcomes DataAction_Update returns to the Back, Next and Save handlers.
    ''' </summary>
    Private Enum FormMode
        Insert = 1
        Edit = 2
        SaveSuccessful = 3
        SaveUnsuccessful = 4
        Cancel = 5
    End Enum
End Class
