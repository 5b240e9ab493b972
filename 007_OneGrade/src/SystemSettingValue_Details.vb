' Provides a details form for editing one row of the SystemSettingValue table, opened over the
' grid on the SystemSettingValue form. On load it reads the grid's selected record ID and fills
' the text boxes from the database. It also keeps the loaded value in fields so later edits can be
' compared against it. Save, Back and Next all go through DataAction_Update, which validates,
' checks for a change, writes only the value column, and then refreshes and reselects the grid row
' before any move. Closing re-enables the parent form, first asking the user to confirm if an
' unsaved change would be lost.
Option Explicit On

Imports Microsoft.VisualBasic
Imports System.Data.SqlClient

Public Class SystemSettingValue_Details

#Region " Class Level Variables "

    ''' <summary>
    ''' Grid row index, taken on load and taken again after a saved move.
    ''' </summary>
    Private SelectedRowIndex As Integer                     ' The row index of currently selected row.
    ''' <summary>
    ''' Record ID of the row being shown. It is passed to LoadData and UpdateData, and used to find
    ''' the row's grid position before and after a save.
    ''' </summary>
    Private ID As Integer                                   ' The ID of currently selected row.

    ' Table specific
    Private strValue As String = ""
    ''' <summary>
    ''' These fields hold the columns of the last record read by LoadData. strValue, declared just
    ''' above, is the baseline HasDataChanged compares the Value box against.
    ''' </summary>
    Private strDefaultValue As String = ""
    Private strName As String = ""
    Private strDescription As String = ""

    ''' <summary>
    ''' SystemSettingID of the last row read. It starts at 0, and LoadData fills the controls only
    ''' when it is above 0. It is not reset before each read. The value 2 turns on the OGP warning
    ''' and the OGP repopulation.
    ''' </summary>
    Private intID As Integer = 0

    ''' <summary>
    ''' Set True only after a successful Save button press, so the Closing handler skips the
    ''' unsaved-change prompt.
    ''' </summary>
    Private m_DataSaved As Boolean = False

#End Region

#Region " Form Events "

    ''' <summary>
    ''' The record to show comes from the parent grid's current selection, so a row must be selected
    ''' there when this form opens. After showing itself, the form hands focus back to the parent.
    ''' </summary>
    Private Sub SystemSettingFlag_Details_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Populate controls etc...
        Try
            SelectedRowIndex = SystemSettingValue.ExtendedDataGridView1.SelectedRowIndex
            ID = SystemSettingValue.ExtendedDataGridView1.SelectedRecordID
            LoadData(ID)
            Me.Show()
            SystemSettingValue.Focus()
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Runs the query by SystemSettingID and copies each returned row into the fields, so if
    ''' several rows matched, the last one would win. A connection or read failure is reported, and
    ''' execution still reaches the control update below with whatever the fields already held.
    ''' </summary>
    Private Sub LoadData(ByVal ID As Integer)
        ' Put specific code here to load data into controls as required.

        Dim objDBConnectionString As New DBConnectionString
        Dim strConnString As String = objDBConnectionString.DatabaseConnectionString
        ' If the connection check fails, the query is skipped without a message and the controls
        ' are filled from the existing fields.
        If objDBConnectionString.ConnectionOK Then
            Try
                Using objConnection As New SqlConnection(strConnString)
                    Using cmd As New SqlCommand("SELECT * FROM SystemSettingValue WHERE SystemSettingID = @ID", objConnection)
                        cmd.Parameters.Add("@ID", SqlDbType.Int)
                        cmd.Parameters("@ID").Value = ID
                        cmd.CommandType = CommandType.Text

                        objConnection.Open()
                        Dim r As SqlDataReader = cmd.ExecuteReader
                        While r.Read

                            strValue = r.Item("SystemSettingValue").ToString
                            strName = r.Item("SystemSettingName").ToString
                            strDescription = r.Item("SystemSettingDescription").ToString
                            strDefaultValue = r.Item("DefaultValue").ToString
                            intID = CType(r.Item("SystemSettingID"), Integer)

                        End While
                        objConnection.Close()
                    End Using
                End Using

            Catch ex As Exception
                ErrMsgbox.Show("The record could not be read from the database." & vbNewLine & ex.Message, ex.StackTrace)
            Finally
            End Try
        End If

        ' The info label is hidden first so a warning shown for one record does not stay visible
        ' after Back or Next loads a different record.
        lblInfo.Visible = False
        If intID > 0 Then
            txtValue.Text = strValue
            txtName.Text = strName
            txtDescription.Text = strDescription
            txtDefaultValue.Text = strDefaultValue


            ' Both operands of And are always evaluated. Setting 2 with the licence flag gets a
            ' warning because UpdateData runs the OGP stored procedure when that setting is saved.
            If intID = 2 And OPLicenceOK Then
                lblInfo.Visible = True
                lblInfo.Text = "After Changing this setting, system processing may take a couple of minutes."
            End If

        End If

    End Sub

    ''' <summary>
    ''' Returns an empty string when the data is valid, otherwise a message; callers treat "" as
    ''' success. A later check overwrites an earlier message, so only one message comes back. For
    ''' example, a 9000-character value for "College Structure UDF" without either marker returns
    ''' only the marker message.
    ''' </summary>
    Private Function ValidateData() As String
        ' Put specific code here to validate data as required.

        Dim intLenValue As Integer
        Dim strErrMsg As String

        strErrMsg = ""

        intLenValue = Len(txtValue.Text)

        If intLenValue > 8000 Then
            strErrMsg = "The Value must be 8000 characters or less."
        End If

        Dim blnHasRequiredStrings As Boolean = True
        ' Content rules apply only to the setting named "College Structure UDF". An empty value,
        ' or one containing either marker, passes. Contains is case-sensitive, so
        ' "course|userdefinedstring" fails.
        If txtName.Text = "College Structure UDF" Then
            blnHasRequiredStrings = False
            If txtValue.Text = "" Then
                blnHasRequiredStrings = True
            End If
            If txtValue.Text.Contains("Course|UserDefinedString") Then
                blnHasRequiredStrings = True
            End If
            If txtValue.Text.Contains("Enrolment|UserDefinedString") Then
                blnHasRequiredStrings = True
            End If
        End If

        If Not blnHasRequiredStrings Then
            strErrMsg = "The Value must contain:" & vbNewLine &
                        "Course|UserDefinedString" & vbNewLine &
                        "or" & vbNewLine &
                        "Enrolment|UserDefinedString"
        End If

        Return strErrMsg

    End Function

    ''' <summary>
    ''' Only the Value box is compared, because UpdateData writes only that column. Edits to the
    ''' other boxes therefore never count as a change.
    ''' </summary>
    Private Function HasDataChanged() As Boolean
        ' Put specific code here to determine if any of data for the current record has changed
        ' by comparing values loaded from database and values in controls.
        Dim blnDataChanged As Boolean = False

        If strValue <> txtValue.Text Then
            blnDataChanged = True
        End If

        Return blnDataChanged
    End Function

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Try
            Me.Close()
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Every path except the user answering No re-enables the parent form. Setting e.Cancel keeps
    ''' this form open and leaves the parent disabled.
    ''' </summary>
    Private Sub Details_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' Details form is being closed.
        Try
            If Not m_DataSaved Then
                If HasDataChanged() Then
                    If MsgBox("Are you sure you wish to close?", MsgBoxStyle.Question + MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                        ' OK
                        SystemSettingValue.Enabled = True
                    Else
                        e.Cancel = True
                    End If
                Else
                    ' OK
                    SystemSettingValue.Enabled = True
                End If
            Else
                ' OK
                SystemSettingValue.Enabled = True
            End If

        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' While the form is on the primary screen, its top-left corner is clamped to at least (30,
    ''' 45). For example, dragging it to (10, 100) puts it at (30, 100). Setting Location raises
    ''' Move again, but the values are then already in range.
    ''' </summary>
    Private Sub SystemSettingValue_Details_Move(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Move
        Try
            If Screen.FromControl(Main.TabControl1).Primary Then
                Dim x As Integer = Me.Location.X
                Dim y As Integer = Me.Location.Y
                If x < 30 Then x = 30
                If y < 45 Then y = 45
                Me.Location = New System.Drawing.Point(x, y)
            End If
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    Private Sub btnBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBack.Click
        Try
            ' The position is captured before saving because the save refreshes the grid, and
            ' re-sorting can move the record to another row.
            Dim intCurRecPosition As Integer = SystemSettingValue.ExtendedDataGridView1.GetRowIndex(ID)

            Dim intToDo As Integer
            intToDo = DataAction_Update() ' Save data before moving back

            ' This code means validation or the save failed. The form stays on the current record
            ' with the edits still in the boxes.
            If intToDo = Enums.DataAction_Update.NoUpdate_NoContinue Then
                '   Data has invalid entry
                ' Do not move and do not save
            Else

                If intToDo = Enums.DataAction_Update.Update_Continue Then
                    '   Valid entry and has changed and has edited in this form
                    '   so want to update field in grid so that it is visible if changed
                    TimerDisplay.Interval = 4000
                    lblSaveInfo.Text = "The record was saved successfully"
                    lblSaveInfo.Visible = True
                    TimerDisplay.Enabled = True

                    ' Refreshes the row at its old position.
                    SystemSettingValue.ExtendedDataGridView1.RefreshRow(intCurRecPosition)

                    ' The flag passed to MoveBackRecord depends on whether the saved record now
                    ' sits above its old row. For example, if it moved from row 5 to row 2, the
                    ' flag is False.
                    If SystemSettingValue.ExtendedDataGridView1.GetRowIndex(ID) < intCurRecPosition Then
                        SystemSettingValue.ExtendedDataGridView1.MoveBackRecord(False)
                    Else
                        SystemSettingValue.ExtendedDataGridView1.MoveBackRecord(True)
                    End If
                    SelectedRowIndex = SystemSettingValue.ExtendedDataGridView1.SelectedRowIndex

                ElseIf intToDo = Enums.DataAction_Update.NoUpdate_Continue Then
                    ' no change so if resorting grid show previous record
                    SystemSettingValue.ExtendedDataGridView1.MoveBackRecord(True)
                End If

                ' Load new record
                ID = SystemSettingValue.ExtendedDataGridView1.SelectedRecordID
                ' Reloading also resets strValue, so change detection compares against the newly
                ' shown record.
                LoadData(ID)
            End If

        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    Private Sub btnNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNext.Click
        Try
            ' The position is captured before the save for the same reason as in btnBack_Click.
            Dim intCurRecPosition As Integer = SystemSettingValue.ExtendedDataGridView1.GetRowIndex(ID)

            Dim intToDo As Integer
            intToDo = DataAction_Update() ' Save data before moving next

            If intToDo = Enums.DataAction_Update.NoUpdate_NoContinue Then
                '   Data has invalid entry
                ' Do not move and do not save
            Else

                If intToDo = Enums.DataAction_Update.Update_Continue Then
                    '   Valid entry and has changed and has edited in this form
                    '   so want to update field in grid so that it is visible if changed
                    TimerDisplay.Interval = 4000
                    lblSaveInfo.Text = "The record was saved successfully"
                    lblSaveInfo.Visible = True
                    TimerDisplay.Enabled = True

                    SystemSettingValue.ExtendedDataGridView1.RefreshRow(intCurRecPosition)

                    ' The mirror of the Back case. For example, if the record moved from row 2 to
                    ' row 5 after the re-sort, the flag passed is False.
                    If SystemSettingValue.ExtendedDataGridView1.GetRowIndex(ID) > intCurRecPosition Then
                        SystemSettingValue.ExtendedDataGridView1.MoveNextRecord(False)
                    Else
                        SystemSettingValue.ExtendedDataGridView1.MoveNextRecord(True)
                    End If
                    SelectedRowIndex = SystemSettingValue.ExtendedDataGridView1.SelectedRowIndex

                ElseIf intToDo = Enums.DataAction_Update.NoUpdate_Continue Then
                    ' no change so if resorting grid show next record
                    SystemSettingValue.ExtendedDataGridView1.MoveNextRecord(True)
                End If

                ' Load new record
                ID = SystemSettingValue.ExtendedDataGridView1.SelectedRecordID
                LoadData(ID)
            End If
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Returns False when the connection check fails or when anything inside the Try throws. The
    ''' value is committed before the OGP step. PopulateOGPTables reports its own stored-procedure
    ''' errors, so those do not change this result.
    ''' </summary>
    Private Function UpdateData(ByVal ID As Integer) As Boolean
        Dim blnUpdateOK As Boolean = True

        Dim objDBConnectionString As New DBConnectionString
        Dim strConnString As String = objDBConnectionString.DatabaseConnectionString
        If objDBConnectionString.ConnectionOK Then
            Try
                Using objConnection As New SqlConnection(strConnString)
                    Using cmd As New SqlCommand("UPDATE SystemSettingValue SET SystemSettingValue = @SystemSettingValue WHERE SystemSettingID = @ID", objConnection)
                        cmd.Parameters.Add("@ID", SqlDbType.Int)
                        cmd.Parameters("@ID").Value = ID
                        ' No size is given, so the length is taken from the value. ValidateData
                        ' caps the value at 8000 characters, which is the largest non-MAX varchar
                        ' in SQL Server.
                        cmd.Parameters.Add("@SystemSettingValue", SqlDbType.VarChar)
                        cmd.Parameters("@SystemSettingValue").Value = txtValue.Text

                        cmd.CommandType = CommandType.Text

                        objConnection.Open()
                        cmd.ExecuteNonQuery()
                        objConnection.Close()
                    End Using
                End Using

                ' intID comes from the last LoadData call, which loaded this same ID.
                If intID = 2 And OPLicenceOK Then
                    Dim strCurrentAcademicYearID = SQLData.GetSingleSQLStringValue("SELECT dbo.GetAcademicYearFromDate(GetDate())")
                    ' The repopulation is skipped when the academic-year lookup returns nothing or
                    ' only whitespace.
                    If Not String.IsNullOrWhiteSpace(strCurrentAcademicYearID) Then
                        PopulateOGPTables(strCurrentAcademicYearID)
                    End If
                End If

            Catch ex As Exception
                ErrMsgbox.Show("There was a problem saving the data to the database." & vbNewLine & ex.Message, ex.StackTrace)
                blnUpdateOK = False
            Finally
            End Try
        Else
            blnUpdateOK = False
        End If

        Return blnUpdateOK

    End Function

    ''' <summary>
    ''' The parameter has no declared type, and AddWithValue infers the SQL type from the runtime
    ''' value, here a string. The connection is opened outside the Try, so a failure to open reaches
    ''' UpdateData's handler instead of the message below.
    ''' </summary>
    Private Sub PopulateOGPTables(strAcYrID)
        ' Updates OGP tables.

        Dim objDBConnectionString As New DBConnectionString
        Dim strConnString As String = objDBConnectionString.DatabaseConnectionString

        Using objConnection As New SqlConnection(strConnString)
            objConnection.Open()

            Try
                ' Show hourglass cursor while updating
                Cursor.Current = Cursors.WaitCursor
                Using cmd As New SqlCommand("EXEC sp_WebPlus_Populate_OGP_Tables_After_Import @AcYrID", objConnection)
                    cmd.Parameters.AddWithValue("@AcYrID", strAcYrID)
                    ' The timeout comes from the connection settings and is in seconds.
                    cmd.CommandTimeout = CType(objDBConnectionString.Timeout, Integer)   ' value is in seconds - may take some time.
                    cmd.CommandType = CommandType.Text
                    cmd.ExecuteNonQuery()
                End Using

            Catch ex As Exception
                ErrMsgbox.Show("There was a problem Populating the OGP Tables " & strAcYrID & vbNewLine & _
                                    ex.Message, ex.StackTrace)

            Finally
                ' The cursor is restored even when the procedure fails.
                Cursor.Current = Cursors.Default
            End Try
        End Using
    End Sub

#End Region

#Region " Save Data "

    ''' <summary>
    ''' m_DataSaved is set before Close so the Closing handler does not prompt. On failure the form
    ''' stays open.
    ''' </summary>
    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        ' Save data from screen controls into database table
        Try
            If SaveData() Then
                ' Save was successful
                SystemSettingValue.Enabled = True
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
    ''' Update_Continue and NoUpdate_Continue both count as success, so pressing Save with no change
    ''' simply closes the form. The saved message goes on the parent's label with its own timer
    ''' because this form closes straight afterwards.
    ''' </summary>
    Private Function SaveData() As Boolean
        Dim blnOK As Boolean = False

        Dim i As Integer = DataAction_Update()
        If i = Enums.DataAction_Update.Update_Continue Or i = Enums.DataAction_Update.NoUpdate_Continue Then
            ' OK
            blnOK = True

            If i = Enums.DataAction_Update.Update_Continue Then
                ' The interval is 4000 ms, so the parent's save label shows for 4 seconds.
                MainFormTimerDisplay.Interval = 4000
                SystemSettingValue.lblSaveInfo.Text = "The record was saved successfully"
                SystemSettingValue.lblSaveInfo.Visible = True
                MainFormTimerDisplay.Enabled = True
            End If

            ' If the last row has been deleted then the row count = 0.  
            ' Therefore disable Save button if row count = 0
            If SystemSettingValue.ExtendedDataGridView1.RowCount = 0 Then
                btnBack.Enabled = False
                btnNext.Enabled = False
                btnSave.Enabled = False
            End If

        Else
            ' Save failed
            blnOK = False
        End If

        Return blnOK

    End Function

    ''' <summary>
    ''' This is the single save path for Save, Back and Next, and it always validates before
    ''' checking for changes. On a failed validation, ValidateData runs a second time to get the
    ''' message to show.
    ''' </summary>
    Private Function DataAction_Update() As Integer
        ' Returns: 1 if there was a validation problem or the update failed, and did not save data.
        ' Returns: 3 if data saved ok.
        ' Returns: 4 if no changes thus no save required.

        Dim intReturnCode As Integer = Enums.DataAction_Update.NoUpdate_Continue
        If ValidateData() = "" Then
            If HasDataChanged() Then
                ' An early return here leaves the grid untouched, so the caller does not move.
                If Not UpdateData(ID) Then Return Enums.DataAction_Update.NoUpdate_NoContinue

                SystemSettingValue.ExtendedDataGridView1.RefreshGrid()   ' Mustn't put this code in UpdateData() function
                ' Reselecting keeps the saved record selected after the refresh re-sorts the grid.
                ' Back and Next move relative to that selection.
                SystemSettingValue.ExtendedDataGridView1.SelectRecord(ID)

                intReturnCode = Enums.DataAction_Update.Update_Continue

                ' If the last row has been deleted then the row count = 0.  
                ' Therefore disable Save button if row count = 0
                If SystemSettingValue.ExtendedDataGridView1.RowCount = 0 Then
                    btnBack.Enabled = False
                    btnNext.Enabled = False
                    btnSave.Enabled = False
                End If
            End If

        Else
            ' Data validation failed so exit sub
            MsgBox(ValidateData())
            intReturnCode = Enums.DataAction_Update.NoUpdate_NoContinue
        End If

        Return intReturnCode

    End Function

    ''' <summary>
    ''' Hides this form's save label after its interval.
    ''' </summary>
    Friend WithEvents TimerDisplay As New Timer

    ''' <summary>
    ''' Disabling the timer first makes it fire once per save.
    ''' </summary>
    Private Sub TimerDisplay_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerDisplay.Tick
        TimerDisplay.Enabled = False
        lblSaveInfo.Visible = False
    End Sub

    ''' <summary>
    ''' Hides the parent form's save label after a save made from the Save button.
    ''' </summary>
    Friend WithEvents MainFormTimerDisplay As New Timer

    Private Sub MainFormTimerDisplay_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MainFormTimerDisplay.Tick
        ' Like TimerDisplay, this timer disables itself so it fires once.
        MainFormTimerDisplay.Enabled = False
        SystemSettingValue.lblSaveInfo.Visible = False
    End Sub

#End Region

End Class
