' Shows and edits the twelve point grades of one EngMatInYearGrade record picked in the
' EngMatInYear main grid, next to a grid of that student's available grades for the same course.
' On load, and after each Back or Next move, the row index and record ID are read from the main
' grid. LoadData then puts each grade into both a snapshot field and its text box, and
' BindDetailsGrid rebinds the lower grid. Save, Back and Next all go through DataAction_Update,
' which runs ValidateData, compares snapshots with text boxes through HasDataChanged, and has
' UpdateData write only the changed points and push them into the main grid's row. The main form's
' point check boxes decide which grade boxes are visible, and closing this form re-enables the
' main form.
Option Explicit On
Option Strict On

Imports System.Data

''' <summary>
''' Works directly against the EngMatInYear form's grid, labels and check boxes, so that form must
''' hold the selection this form opens on.
''' </summary>
Public Class EngMatInYear_Details

#Region "Form Variables"
    'Form variables
    Private SelectedRowIndex As Integer
    Private blnSystemSettingFlag As Boolean = False
    Private strSettingName As String = ""

    ''' <summary>
    ''' Snapshot of Point1_Grade as last read by LoadData. The twelve snapshots are the baseline
    ''' that HasDataChanged and UpdateData compare against, and they are refreshed only when
    ''' LoadData runs again.
    ''' </summary>
    Private strPoint1Grade As String = ""
    Private strPoint2Grade As String = ""
    Private strPoint3Grade As String = ""
    Private strPoint4Grade As String = ""
    Private strPoint5Grade As String = ""
    Private strPoint6Grade As String = ""
    Private strPoint7Grade As String = ""
    Private strPoint8Grade As String = ""
    Private strPoint9Grade As String = ""
    Private strPoint10Grade As String = ""
    Private strPoint11Grade As String = ""
    Private strPoint12Grade As String = ""

    ''' <summary>
    ''' Key of the EngMatInYearGrade row being edited, taken from the main grid's SelectedRecordID;
    ''' every query and UPDATE in this form filters on it.
    ''' </summary>
    Private ID As Integer = 0

    ''' <summary>
    ''' Set True only by btnSave after SaveData succeeds. UpdateData does not refresh the snapshots
    ''' after writing, so HasDataChanged would still report changes; this flag is what lets
    ''' Details_Closing skip its prompt after a save.
    ''' </summary>
    Private m_DataSaved As Boolean = False

#End Region

#Region "Details Form Load and Closing Events"
    ''' <summary>
    ''' Loads the record selected in the main grid. Any exception is reported through ErrMsgbox
    ''' instead of stopping the form.
    ''' </summary>
    Private Sub EngMatInYear_Details_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        Try
            Me.SelectedRowIndex = EngMatInYear.ExtendedDataGridView1.SelectedRowIndex
            ' The ID comes from the main grid's selection rather than being passed in, so this
            ' form always opens on the row selected in EngMatInYear.
            Me.ID = EngMatInYear.ExtendedDataGridView1.SelectedRecordID

            ' LoadData relies on SelectedRowIndex as set just above, and BindDetailsGrid on the ID
            ' field, so these two lines must follow those assignments.
            LoadData(ID)
            Me.BindDetailsGrid()
            showHidetxtFields()

            ' Shows this form, then hands focus back to the main form.
            Me.Show()
            EngMatInYear.Focus()

        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub
    ''' <summary>
    ''' Mirrors the main form's twelve point check boxes: each unchecked box hides the matching
    ''' grade text box and label. Hiding a box does not stop HasDataChanged or UpdateData from
    ''' comparing and writing that point. This runs only on load, so ticking boxes on the main form
    ''' later has no effect here until the form is opened again.
    ''' </summary>
    Private Sub showHidetxtFields()
        Me.txtPoint1Grade.Visible = EngMatInYear.chkPoint1.Checked
        Me.lblPoint1.Visible = EngMatInYear.chkPoint1.Checked

        Me.txtPoint2Grade.Visible = EngMatInYear.chkPoint2.Checked
        Me.lblPoint2.Visible = EngMatInYear.chkPoint2.Checked

        Me.txtPoint3Grade.Visible = EngMatInYear.chkPoint3.Checked
        Me.lblPoint3.Visible = EngMatInYear.chkPoint3.Checked

        Me.txtPoint4Grade.Visible = EngMatInYear.chkPoint4.Checked
        Me.lblPoint4.Visible = EngMatInYear.chkPoint4.Checked

        Me.txtPoint5Grade.Visible = EngMatInYear.chkPoint5.Checked
        Me.lblPoint5.Visible = EngMatInYear.chkPoint5.Checked

        Me.txtPoint6Grade.Visible = EngMatInYear.chkPoint6.Checked
        Me.lblPoint6.Visible = EngMatInYear.chkPoint6.Checked

        Me.txtPoint7Grade.Visible = EngMatInYear.chkPoint7.Checked
        Me.lblPoint7.Visible = EngMatInYear.chkPoint7.Checked

        Me.txtPoint8Grade.Visible = EngMatInYear.chkPoint8.Checked
        Me.lblPoint8.Visible = EngMatInYear.chkPoint8.Checked

        Me.txtPoint9Grade.Visible = EngMatInYear.chkPoint9.Checked
        Me.lblPoint9.Visible = EngMatInYear.chkPoint9.Checked

        Me.txtPoint10Grade.Visible = EngMatInYear.chkPoint10.Checked
        Me.lblPoint10.Visible = EngMatInYear.chkPoint10.Checked

        Me.txtPoint11Grade.Visible = EngMatInYear.chkPoint11.Checked
        Me.lblPoint11.Visible = EngMatInYear.chkPoint11.Checked

        Me.txtPoint12Grade.Visible = EngMatInYear.chkPoint12.Checked
        Me.lblPoint12.Visible = EngMatInYear.chkPoint12.Checked
    End Sub
    ''' <summary>
    ''' The ID parameter shadows the field of the same name, and every caller passes that field.
    ''' Each of the twelve grades is fetched with its own single-value query.
    ''' </summary>
    Private Sub LoadData(ByVal ID As Integer)
        ' Builds "StudentRef - Forenames Surname" from the selected main-grid row; for example, a
        ' StudentRef of 1001 gives "1001 - " followed by the forename and surname cells.
        Me.txtStudent.Text = EngMatInYear.ExtendedDataGridView1.SelectedCellValue(SelectedRowIndex, "StudentRef") & " - " & EngMatInYear.ExtendedDataGridView1.SelectedCellValue(SelectedRowIndex, "Forenames") & " " & EngMatInYear.ExtendedDataGridView1.SelectedCellValue(SelectedRowIndex, "Surname")
        Me.txtCourse.Text = EngMatInYear.ExtendedDataGridView1.SelectedCellValue(SelectedRowIndex, "CourseCode") & " - " & EngMatInYear.ExtendedDataGridView1.SelectedCellValue(SelectedRowIndex, "CourseTitle")

        ' Putting the same value in the snapshot field and the text box makes the two equal, so
        ' HasDataChanged reports no change until the user edits a box.
        Me.strPoint1Grade = SQLData.GetSingleSQLStringValue("SELECT Point1_Grade FROM EngMatInYearGrade WHERE ID = " & ID)
        Me.txtPoint1Grade.Text = Me.strPoint1Grade

        Me.strPoint2Grade = SQLData.GetSingleSQLStringValue("SELECT Point2_Grade FROM EngMatInYearGrade WHERE ID = " & ID)
        Me.txtPoint2Grade.Text = Me.strPoint2Grade

        Me.strPoint3Grade = SQLData.GetSingleSQLStringValue("SELECT Point3_Grade FROM EngMatInYearGrade WHERE ID = " & ID)
        Me.txtPoint3Grade.Text = Me.strPoint3Grade

        Me.strPoint4Grade = SQLData.GetSingleSQLStringValue("SELECT Point4_Grade FROM EngMatInYearGrade WHERE ID = " & ID)
        Me.txtPoint4Grade.Text = Me.strPoint4Grade

        Me.strPoint5Grade = SQLData.GetSingleSQLStringValue("SELECT Point5_Grade FROM EngMatInYearGrade WHERE ID = " & ID)
        Me.txtPoint5Grade.Text = Me.strPoint5Grade

        Me.strPoint6Grade = SQLData.GetSingleSQLStringValue("SELECT Point6_Grade FROM EngMatInYearGrade WHERE ID = " & ID)
        Me.txtPoint6Grade.Text = Me.strPoint6Grade

        Me.strPoint7Grade = SQLData.GetSingleSQLStringValue("SELECT Point7_Grade FROM EngMatInYearGrade WHERE ID = " & ID)
        Me.txtPoint7Grade.Text = Me.strPoint7Grade

        Me.strPoint8Grade = SQLData.GetSingleSQLStringValue("SELECT Point8_Grade FROM EngMatInYearGrade WHERE ID = " & ID)
        Me.txtPoint8Grade.Text = Me.strPoint8Grade

        Me.strPoint9Grade = SQLData.GetSingleSQLStringValue("SELECT Point9_Grade FROM EngMatInYearGrade WHERE ID = " & ID)
        Me.txtPoint9Grade.Text = Me.strPoint9Grade

        Me.strPoint10Grade = SQLData.GetSingleSQLStringValue("SELECT Point10_Grade FROM EngMatInYearGrade WHERE ID = " & ID)
        Me.txtPoint10Grade.Text = Me.strPoint10Grade

        Me.strPoint11Grade = SQLData.GetSingleSQLStringValue("SELECT Point11_Grade FROM EngMatInYearGrade WHERE ID = " & ID)
        Me.txtPoint11Grade.Text = Me.strPoint11Grade

        Me.strPoint12Grade = SQLData.GetSingleSQLStringValue("SELECT Point12_Grade FROM EngMatInYearGrade WHERE ID = " & ID)
        Me.txtPoint12Grade.Text = Me.strPoint12Grade

    End Sub
    ''' <summary>
    ''' Rebinds the available-grades grid for the current record's student and course. It works out
    ''' the columns to hide from the two local check boxes first, then sets the data source, column
    ''' list, filter and sort before calling BindGrid.
    ''' </summary>
    Private Sub BindDetailsGrid()
        'Define a variable to capture the where clause
        Dim WhereClause As String = ""
        'Create an instance of the DataSourceColumnSpecification class
        Dim DataSourceColumnSpecification As DataSourceColumnSpecification
        'Define the alternate grade columns that may be hidden
        Dim arrColumnsToHide = New String() {"AltGrade1", "AltGrade2", "AltGrade3", "AltGrade4", "AltGrade5"}
        Dim arrColumnsToHide6_10 = New String() {"AltGrade6", "AltGrade7", "AltGrade8", "AltGrade9", "AltGrade10"}
        ' Starts empty and grows by one name per hidden column; if both check boxes are ticked it
        ' stays empty and every AltGrade column is shown.
        Dim combinedArr As String() = New String() {}

        ' Example: with chkShow1_5 unchecked and chkShow6_10 checked, combinedArr ends as
        ' AltGrade1 to AltGrade5, so only the first five alternates are hidden; with both
        ' unchecked, all ten are hidden.
        If Me.chkShow1_5.Checked = False Then
            For Each colToHide In arrColumnsToHide
                combinedArr = combinedArr.Concat(New String() {colToHide}).ToArray()
            Next
        End If
        If Me.chkShow6_10.Checked = False Then
            For Each colToHide In arrColumnsToHide6_10
                combinedArr = combinedArr.Concat(New String() {colToHide}).ToArray()
            Next
        End If
        ' Assigned before BindGrid below so that the hiding applies to the new binding.
        Me.ExtendedDataGridView1.ColumnsToHide = combinedArr

        '**************************************************************************************************************************
        'Available grades grid
        DataSourceColumnSpecification = New DataSourceColumnSpecification
        ' The data source and column list are set again on every bind, with the list taken from a
        ' new DataSourceColumnSpecification.
        Me.ExtendedDataGridView1.DataSource = "vEngMatInYear_AvailableGrades"
        Me.ExtendedDataGridView1.ColumnArrayList = DataSourceColumnSpecification.vEngMatInYearAvailableGradesColumnList

        ' The student and course keys are read from the edited record itself, and CInt(CStr(...))
        ' turns each result into an Integer under Option Strict. Both lookups run even when ID is
        ' not positive.
        Dim intStudentID As Integer = CInt(CStr(SQLData.GetSingleSQLIntegerValue("SELECT EngMatStudentID  FROM EngMatInYearGrade WHERE ID = " & ID)))
        Dim intCourseID As Integer = CInt(CStr(SQLData.GetSingleSQLIntegerValue("SELECT CourseID  FROM EngMatInYearGrade WHERE ID = " & ID)))
        WhereClause = ""
        ' Only a positive ID gets a filter and a bind; otherwise the grid keeps whatever it showed
        ' before. Example: CourseID 7 and EngMatStudentID 42 give the filter "CourseID = 7 AND
        ' EngMatStudentID = 42", with rows listed from the highest CappedPoints down.
        If ID > 0 Then
            WhereClause = "CourseID = " & intCourseID & " AND EngMatStudentID = " & intStudentID
            Me.ExtendedDataGridView1.DefaultSortOrder = "CappedPoints DESC"
            Me.ExtendedDataGridView1.WhereClause = WhereClause
            ' BindGrid uses the WhereClause and DefaultSortOrder set just before it.
            Me.ExtendedDataGridView1.BindGrid()
        End If

    End Sub

    ''' <summary>
    ''' Rebinds the whole grid, including its lookup queries, each time the box is toggled, because
    ''' the list of hidden columns is rebuilt only inside BindDetailsGrid.
    ''' </summary>
    Private Sub chkShow1_5_CheckedChanged(sender As Object, e As EventArgs) Handles chkShow1_5.CheckedChanged
        BindDetailsGrid()
    End Sub

    Private Sub chkShow6_10_CheckedChanged(sender As Object, e As EventArgs) Handles chkShow6_10.CheckedChanged
        BindDetailsGrid()
    End Sub

    ''' <summary>
    ''' An empty string means the data passes; any other text is shown by DataAction_Update and
    ''' blocks the save. This returns an empty string, so every edit is treated as valid.
    ''' </summary>
    Private Function ValidateData() As String
        Return ""
    End Function
    ''' <summary>
    ''' Compares each of the twelve snapshots with its text box using VB string inequality. Under
    ''' the default Option Compare Binary this is case-sensitive, so changing "b" to "B" or adding a
    ''' space counts as a change. Hidden boxes are compared too, and all twelve are checked even
    ''' after a change is found.
    ''' </summary>
    Private Function HasDataChanged() As Boolean
        Dim foundChanges As Boolean = False
        If strPoint1Grade <> Me.txtPoint1Grade.Text Then
            foundChanges = True
        End If
        If strPoint2Grade <> Me.txtPoint2Grade.Text Then
            foundChanges = True
        End If
        If strPoint3Grade <> Me.txtPoint3Grade.Text Then
            foundChanges = True
        End If
        If strPoint4Grade <> Me.txtPoint4Grade.Text Then
            foundChanges = True
        End If
        If strPoint5Grade <> Me.txtPoint5Grade.Text Then
            foundChanges = True
        End If
        If strPoint6Grade <> Me.txtPoint6Grade.Text Then
            foundChanges = True
        End If
        If strPoint7Grade <> Me.txtPoint7Grade.Text Then
            foundChanges = True
        End If
        If strPoint8Grade <> Me.txtPoint8Grade.Text Then
            foundChanges = True
        End If
        If strPoint9Grade <> Me.txtPoint9Grade.Text Then
            foundChanges = True
        End If
        If strPoint10Grade <> Me.txtPoint10Grade.Text Then
            foundChanges = True
        End If
        If strPoint11Grade <> Me.txtPoint11Grade.Text Then
            foundChanges = True
        End If
        If strPoint12Grade <> Me.txtPoint12Grade.Text Then
            foundChanges = True
        End If
        Return foundChanges
    End Function
    ''' <summary>
    ''' Closing goes through Details_Closing, so unsaved edits still trigger the prompt.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Try
            Me.Close()
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub
    ''' <summary>
    ''' Handles every close, including Cancel and the close after Save. The prompt appears only when
    ''' nothing was saved through btnSave and at least one grade box differs from its snapshot.
    ''' Answering No cancels the close; every other path re-enables EngMatInYear.
    ''' </summary>
    Private Sub Details_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        'Called when the form is closed
        Try
            ' m_DataSaved is tested first, so a completed save closes the form without comparing
            ' any boxes.
            If m_DataSaved = False Then
                If HasDataChanged() = True Then
                    If MsgBox("Are you sure you wish to close?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question) = MsgBoxResult.Yes Then

                        EngMatInYear.Enabled = True
                    Else
                        ' Cancelling keeps this form open with its edits, and the main form's
                        ' Enabled state is left unchanged on this path.
                        e.Cancel = True
                    End If
                Else
                    EngMatInYear.Enabled = True
                End If
            Else
                EngMatInYear.Enabled = True
            End If
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub
    Private Sub EngMatInYear_Details_Move(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Move
        'Ensure the details form is not displayed off screen
        Dim posX, posY As Integer
        Try
            'Only perform for primary monitor
            If Screen.FromControl(Main.TabControl1).Primary Then
                posX = Location.X
                posY = Location.Y
                If posX < 30 Then posX = 30
                If posY < 45 Then posY = 45
                ' Values already inside the limits are assigned back unchanged.
                Location = New System.Drawing.Point(posX, posY)
            End If
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub
#End Region

#Region "Navigation Form Events"
    ''' <summary>
    ''' Saves pending edits, then moves the main grid back one record and reloads this form from it.
    ''' A result of 1 from DataAction_Update exits before any move, leaving the edits on screen.
    ''' </summary>
    Private Sub btnBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBack.Click
        'Navigate to the previous record within the details form
        Try

            ' Row index of the current record before saving. It is used to refresh that row and to
            ' tell whether the record has shifted after the refresh.
            Dim orig_RowIndex As Integer = EngMatInYear.ExtendedDataGridView1.GetRowIndex(Me.ID)
            ' UpdateData writes to the row at SelectedRowIndex, so the save lands on the record
            ' this form loaded, before the grid moves.
            Select Case DataAction_Update()
                Case Enums.DataAction_Update.NoUpdate_NoContinue
                    'Invalid data
                    Exit Sub
                Case Enums.DataAction_Update.Update_Continue
                    'Valid data - updated successfully
                    'Refresh the row in the main grid
                    Me.TimerDisplay.Interval = 4000
                    Me.lblSaveInfo.Text = "The record was saved successfully"
                    Me.lblSaveInfo.Visible = True
                    Me.TimerDisplay.Enabled = True

                    ' After RefreshRow, GetRowIndex is called again and compared with
                    ' orig_RowIndex. If the record now sits at or before its old row,
                    ' MoveBackRecord gets False; otherwise it gets True.
                    EngMatInYear.ExtendedDataGridView1.RefreshRow(orig_RowIndex)
                    'Move the main display grid focus to reflect the change made on the details form
                    If EngMatInYear.ExtendedDataGridView1.GetRowIndex(Me.ID) <= orig_RowIndex Then
                        'Moving backward
                        EngMatInYear.ExtendedDataGridView1.MoveBackRecord(False)
                    Else
                        'Moving forward
                        EngMatInYear.ExtendedDataGridView1.MoveBackRecord(True)
                    End If
                    'Update the class values with the focus of the main grid
                    Me.SelectedRowIndex = EngMatInYear.ExtendedDataGridView1.SelectedRowIndex

                ' Result 4: no grade differs from its snapshot, so nothing is written and the grid
                ' moves straight back.
                Case Enums.DataAction_Update.NoUpdate_Continue
                    'Data not changed - navigate to the previous record in the main display
                    EngMatInYear.ExtendedDataGridView1.MoveBackRecord(True)
            End Select
            'Update the class values with the focus of the main grid
            Me.SelectedRowIndex = EngMatInYear.ExtendedDataGridView1.SelectedRowIndex
            ' Reading the index and ID again after the move is what points LoadData and
            ' BindDetailsGrid at the new record. LoadData also resets the snapshots, so
            ' HasDataChanged starts clean for that record.
            Me.ID = EngMatInYear.ExtendedDataGridView1.SelectedRecordID

            LoadData(ID)
            Me.BindDetailsGrid()

        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub
    ''' <summary>
    ''' Mirrors btnBack_Click but uses MoveNextRecord. After a save, its argument is False when the
    ''' refreshed record now sits after its old row, and True otherwise.
    ''' </summary>
    Private Sub btnNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNext.Click
        'Navigate to the next record within the details form
        Try
            Dim orig_RowIndex As Integer = EngMatInYear.ExtendedDataGridView1.GetRowIndex(Me.ID)

            ' For result 1 nothing is saved, the grid does not move and the edits stay on screen.
            Select Case DataAction_Update()
                Case Enums.DataAction_Update.NoUpdate_NoContinue
                    'Invalid data
                    Exit Sub
                Case Enums.DataAction_Update.Update_Continue
                    'Valid data - updated successfully
                    'Refresh the row in the main grid
                    Me.TimerDisplay.Interval = 4000
                    Me.lblSaveInfo.Text = "The record was saved successfully"
                    Me.lblSaveInfo.Visible = True
                    Me.TimerDisplay.Enabled = True

                    ' Refreshes the row index taken before the save, not the current selection.
                    EngMatInYear.ExtendedDataGridView1.RefreshRow(orig_RowIndex)
                    'Move the main display grid focus to reflect the change made on the details form
                    If EngMatInYear.ExtendedDataGridView1.GetRowIndex(Me.ID) > orig_RowIndex Then
                        'Moving forward
                        EngMatInYear.ExtendedDataGridView1.MoveNextRecord(False)
                    Else
                        'Moving backward
                        EngMatInYear.ExtendedDataGridView1.MoveNextRecord(True)
                    End If
                    'Update the class values with the focus of the main grid
                    Me.SelectedRowIndex = EngMatInYear.ExtendedDataGridView1.SelectedRowIndex

                ' Result 4: nothing changed, so the grid moves forward without writing.
                Case Enums.DataAction_Update.NoUpdate_Continue
                    'Data not changed - navigate to the next record in the main display
                    EngMatInYear.ExtendedDataGridView1.MoveNextRecord(True)
            End Select

            'Update the class values with the focus of the main grid
            Me.SelectedRowIndex = EngMatInYear.ExtendedDataGridView1.SelectedRowIndex
            ' Same reload as in btnBack_Click: the new row index and ID drive LoadData and
            ' BindDetailsGrid.
            Me.ID = EngMatInYear.ExtendedDataGridView1.SelectedRecordID

            LoadData(ID)

            Me.BindDetailsGrid()


        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try

    End Sub
    ''' <summary>
    ''' Writes each changed point with its own UPDATE and connection, so the twelve writes are
    ''' independent. A failed connection check or write on one point sets the result to False (a
    ''' write error is also shown), but the later points are still tried. Unchanged points are never written, so their _Updated flags
    ''' are left alone.
    ''' </summary>
    Private Function UpdateData(ID As Integer) As Boolean
        'Update the form's data to the database for the given ID
        'Return True if update successful; otherwise, return False
        Dim blnDataUpdated As Boolean = True

        ' Point 1. The box is compared with the snapshot, not with the database, so the write
        ' happens whenever the box differs from the value LoadData read.
        If Me.strPoint1Grade <> Me.txtPoint1Grade.Text Then
            ' A new DBConnectionString is created for each point. ConnectionOK being False marks
            ' the result as failed without any message, and the remaining points are still tried.
            Dim cts As DBConnectionString = New DBConnectionString
            Dim conStr As String = cts.DatabaseConnectionString
            If cts.ConnectionOK = True Then
                Try

                    ' Using disposes the command and connection even if ExecuteNonQuery throws;
                    ' the explicit Close is reached only on success.
                    Using con As SqlClient.SqlConnection = New SqlClient.SqlConnection(conStr)
                        Using cmd As SqlClient.SqlCommand = New SqlClient.SqlCommand("UPDATE EngMatInYearGrade SET Point1_Grade = @Value, Point1_Grade_Updated = 1 WHERE ID = @ID", con)
                            'Add the record ID
                            cmd.Parameters.Add("@ID", SqlDbType.Int)
                            ' The record key and the text are sent as parameters, the text as
                            ' VarChar exactly as typed, so an empty box writes an empty string.
                            cmd.Parameters("@ID").Value = ID
                            'Add the new value
                            cmd.Parameters.Add("@Value", SqlDbType.VarChar)
                            cmd.Parameters("@Value").Value = Me.txtPoint1Grade.Text

                            cmd.CommandType = CommandType.Text
                            con.Open()
                            ' One statement sets both the grade and its _Updated column to 1, so a
                            ' write never changes one without the other.
                            cmd.ExecuteNonQuery()
                            con.Close()
                        End Using
                    End Using
                    'Update the value on the display grid
                    'Update the classArrayList with the new value
                    EngMatInYear.ExtendedDataGridView1.UpdateValue(Me.SelectedRowIndex, "Point1_Grade", Me.txtPoint1Grade.Text.ToString)
                    EngMatInYear.ExtendedDataGridView1.UpdateValue(Me.SelectedRowIndex, "Point1_Grade_Updated", "Y")
                Catch ex As Exception
                    ' Each failure is reported on its own, so several failed points produce
                    ' several messages.
                    ErrMsgbox.Show("There was a problem saving the data to the database." & vbCrLf & ex.Message, ex.StackTrace)
                    blnDataUpdated = False
                Finally

                End Try
            Else
                ' Reached when ConnectionOK is False: there is no write, no grid update and no
                ' message for this point.
                blnDataUpdated = False
            End If
        End If

        ' Point 2 follows the same compare, write and grid update as point 1.
        If Me.strPoint2Grade <> Me.txtPoint2Grade.Text Then
            Dim cts As DBConnectionString = New DBConnectionString
            Dim conStr As String = cts.DatabaseConnectionString
            If cts.ConnectionOK = True Then
                Try

                    Using con As SqlClient.SqlConnection = New SqlClient.SqlConnection(conStr)
                        Using cmd As SqlClient.SqlCommand = New SqlClient.SqlCommand("UPDATE EngMatInYearGrade SET Point2_Grade = @Value, Point2_Grade_Updated = 1 WHERE ID = @ID", con)
                            'Add the record ID
                            cmd.Parameters.Add("@ID", SqlDbType.Int)
                            cmd.Parameters("@ID").Value = ID
                            'Add the new value
                            cmd.Parameters.Add("@Value", SqlDbType.VarChar)
                            cmd.Parameters("@Value").Value = Me.txtPoint2Grade.Text

                            cmd.CommandType = CommandType.Text
                            con.Open()
                            cmd.ExecuteNonQuery()
                            con.Close()
                        End Using
                    End Using
                    'Update the value on the display grid
                    'Update the classArrayList with the new value
                    EngMatInYear.ExtendedDataGridView1.UpdateValue(Me.SelectedRowIndex, "Point2_Grade", Me.txtPoint2Grade.Text.ToString)
                    EngMatInYear.ExtendedDataGridView1.UpdateValue(Me.SelectedRowIndex, "Point2_Grade_Updated", "Y")

                Catch ex As Exception
                    ErrMsgbox.Show("There was a problem saving the data to the database." & vbCrLf & ex.Message, ex.StackTrace)
                    blnDataUpdated = False
                Finally

                End Try
            Else
                blnDataUpdated = False
            End If
        End If

        ' Point 3 uses the same steps, against Point3_Grade and Point3_Grade_Updated.
        If Me.strPoint3Grade <> Me.txtPoint3Grade.Text Then
            Dim cts As DBConnectionString = New DBConnectionString
            Dim conStr As String = cts.DatabaseConnectionString
            If cts.ConnectionOK = True Then
                Try

                    Using con As SqlClient.SqlConnection = New SqlClient.SqlConnection(conStr)
                        Using cmd As SqlClient.SqlCommand = New SqlClient.SqlCommand("UPDATE EngMatInYearGrade SET Point3_Grade = @Value, Point3_Grade_Updated = 1 WHERE ID = @ID", con)
                            'Add the record ID
                            cmd.Parameters.Add("@ID", SqlDbType.Int)
                            cmd.Parameters("@ID").Value = ID
                            'Add the new value
                            cmd.Parameters.Add("@Value", SqlDbType.VarChar)
                            cmd.Parameters("@Value").Value = Me.txtPoint3Grade.Text

                            cmd.CommandType = CommandType.Text
                            con.Open()
                            cmd.ExecuteNonQuery()
                            con.Close()
                        End Using
                    End Using
                    'Update the value on the display grid
                    'Update the classArrayList with the new value
                    EngMatInYear.ExtendedDataGridView1.UpdateValue(Me.SelectedRowIndex, "Point3_Grade", Me.txtPoint3Grade.Text.ToString)
                    EngMatInYear.ExtendedDataGridView1.UpdateValue(Me.SelectedRowIndex, "Point3_Grade_Updated", "Y")

                Catch ex As Exception
                    ErrMsgbox.Show("There was a problem saving the data to the database." & vbCrLf & ex.Message, ex.StackTrace)
                    blnDataUpdated = False
                Finally

                End Try
            Else
                blnDataUpdated = False
            End If
        End If

        If Me.strPoint4Grade <> Me.txtPoint4Grade.Text Then
            Dim cts As DBConnectionString = New DBConnectionString
            Dim conStr As String = cts.DatabaseConnectionString
            If cts.ConnectionOK = True Then
                Try

                    Using con As SqlClient.SqlConnection = New SqlClient.SqlConnection(conStr)
                        Using cmd As SqlClient.SqlCommand = New SqlClient.SqlCommand("UPDATE EngMatInYearGrade SET Point4_Grade = @Value, Point4_Grade_Updated = 1 WHERE ID = @ID", con)
                            'Add the record ID
                            cmd.Parameters.Add("@ID", SqlDbType.Int)
                            cmd.Parameters("@ID").Value = ID
                            'Add the new value
                            cmd.Parameters.Add("@Value", SqlDbType.VarChar)
                            cmd.Parameters("@Value").Value = Me.txtPoint4Grade.Text

                            cmd.CommandType = CommandType.Text
                            con.Open()
                            cmd.ExecuteNonQuery()
                            con.Close()
                        End Using
                    End Using
                    'Update the value on the display grid
                    'Update the classArrayList with the new value
                    EngMatInYear.ExtendedDataGridView1.UpdateValue(Me.SelectedRowIndex, "Point4_Grade", Me.txtPoint4Grade.Text.ToString)
                    EngMatInYear.ExtendedDataGridView1.UpdateValue(Me.SelectedRowIndex, "Point4_Grade_Updated", "Y")

                Catch ex As Exception
                    ErrMsgbox.Show("There was a problem saving the data to the database." & vbCrLf & ex.Message, ex.StackTrace)
                    blnDataUpdated = False
                Finally

                End Try
            Else
                blnDataUpdated = False
            End If
        End If

        ' Point 5 uses the same steps; each point's failure is independent of the ones before it.
        If Me.strPoint5Grade <> Me.txtPoint5Grade.Text Then
            Dim cts As DBConnectionString = New DBConnectionString
            Dim conStr As String = cts.DatabaseConnectionString
            If cts.ConnectionOK = True Then
                Try

                    Using con As SqlClient.SqlConnection = New SqlClient.SqlConnection(conStr)
                        Using cmd As SqlClient.SqlCommand = New SqlClient.SqlCommand("UPDATE EngMatInYearGrade SET Point5_Grade = @Value, Point5_Grade_Updated = 1 WHERE ID = @ID", con)
                            'Add the record ID
                            cmd.Parameters.Add("@ID", SqlDbType.Int)
                            cmd.Parameters("@ID").Value = ID
                            'Add the new value
                            cmd.Parameters.Add("@Value", SqlDbType.VarChar)
                            cmd.Parameters("@Value").Value = Me.txtPoint5Grade.Text

                            cmd.CommandType = CommandType.Text
                            con.Open()
                            cmd.ExecuteNonQuery()
                            con.Close()
                        End Using
                    End Using
                    'Update the value on the display grid
                    'Update the classArrayList with the new value
                    EngMatInYear.ExtendedDataGridView1.UpdateValue(Me.SelectedRowIndex, "Point5_Grade", Me.txtPoint5Grade.Text.ToString)
                    EngMatInYear.ExtendedDataGridView1.UpdateValue(Me.SelectedRowIndex, "Point5_Grade_Updated", "Y")

                Catch ex As Exception
                    ErrMsgbox.Show("There was a problem saving the data to the database." & vbCrLf & ex.Message, ex.StackTrace)
                    blnDataUpdated = False
                Finally

                End Try
            Else
                blnDataUpdated = False
            End If
        End If

        If Me.strPoint6Grade <> Me.txtPoint6Grade.Text Then
            Dim cts As DBConnectionString = New DBConnectionString
            Dim conStr As String = cts.DatabaseConnectionString
            If cts.ConnectionOK = True Then
                Try

                    Using con As SqlClient.SqlConnection = New SqlClient.SqlConnection(conStr)
                        Using cmd As SqlClient.SqlCommand = New SqlClient.SqlCommand("UPDATE EngMatInYearGrade SET Point6_Grade = @Value, Point6_Grade_Updated = 1 WHERE ID = @ID", con)
                            'Add the record ID
                            cmd.Parameters.Add("@ID", SqlDbType.Int)
                            cmd.Parameters("@ID").Value = ID
                            'Add the new value
                            cmd.Parameters.Add("@Value", SqlDbType.VarChar)
                            cmd.Parameters("@Value").Value = Me.txtPoint6Grade.Text

                            cmd.CommandType = CommandType.Text
                            con.Open()
                            cmd.ExecuteNonQuery()
                            con.Close()
                        End Using
                    End Using
                    'Update the value on the display grid
                    'Update the classArrayList with the new value
                    EngMatInYear.ExtendedDataGridView1.UpdateValue(Me.SelectedRowIndex, "Point6_Grade", Me.txtPoint6Grade.Text.ToString)
                    EngMatInYear.ExtendedDataGridView1.UpdateValue(Me.SelectedRowIndex, "Point6_Grade_Updated", "Y")

                Catch ex As Exception
                    ErrMsgbox.Show("There was a problem saving the data to the database." & vbCrLf & ex.Message, ex.StackTrace)
                    blnDataUpdated = False
                Finally

                End Try
            Else
                blnDataUpdated = False
            End If
        End If

        If Me.strPoint7Grade <> Me.txtPoint7Grade.Text Then
            Dim cts As DBConnectionString = New DBConnectionString
            Dim conStr As String = cts.DatabaseConnectionString
            If cts.ConnectionOK = True Then
                Try

                    Using con As SqlClient.SqlConnection = New SqlClient.SqlConnection(conStr)
                        Using cmd As SqlClient.SqlCommand = New SqlClient.SqlCommand("UPDATE EngMatInYearGrade SET Point7_Grade = @Value, Point7_Grade_Updated = 1 WHERE ID = @ID", con)
                            'Add the record ID
                            cmd.Parameters.Add("@ID", SqlDbType.Int)
                            cmd.Parameters("@ID").Value = ID
                            'Add the new value
                            cmd.Parameters.Add("@Value", SqlDbType.VarChar)
                            cmd.Parameters("@Value").Value = Me.txtPoint7Grade.Text

                            cmd.CommandType = CommandType.Text
                            con.Open()
                            cmd.ExecuteNonQuery()
                            con.Close()
                        End Using
                    End Using
                    'Update the value on the display grid
                    'Update the classArrayList with the new value
                    EngMatInYear.ExtendedDataGridView1.UpdateValue(Me.SelectedRowIndex, "Point7_Grade", Me.txtPoint7Grade.Text.ToString)
                    EngMatInYear.ExtendedDataGridView1.UpdateValue(Me.SelectedRowIndex, "Point7_Grade_Updated", "Y")

                Catch ex As Exception
                    ErrMsgbox.Show("There was a problem saving the data to the database." & vbCrLf & ex.Message, ex.StackTrace)
                    blnDataUpdated = False
                Finally

                End Try
            Else
                blnDataUpdated = False
            End If
        End If

        ' Point 8 uses the same steps, with its own connection.
        If Me.strPoint8Grade <> Me.txtPoint8Grade.Text Then
            Dim cts As DBConnectionString = New DBConnectionString
            Dim conStr As String = cts.DatabaseConnectionString
            If cts.ConnectionOK = True Then
                Try

                    Using con As SqlClient.SqlConnection = New SqlClient.SqlConnection(conStr)
                        Using cmd As SqlClient.SqlCommand = New SqlClient.SqlCommand("UPDATE EngMatInYearGrade SET Point8_Grade = @Value, Point8_Grade_Updated = 1 WHERE ID = @ID", con)
                            'Add the record ID
                            cmd.Parameters.Add("@ID", SqlDbType.Int)
                            cmd.Parameters("@ID").Value = ID
                            'Add the new value
                            cmd.Parameters.Add("@Value", SqlDbType.VarChar)
                            cmd.Parameters("@Value").Value = Me.txtPoint8Grade.Text

                            cmd.CommandType = CommandType.Text
                            con.Open()
                            cmd.ExecuteNonQuery()
                            con.Close()
                        End Using
                    End Using
                    'Update the value on the display grid
                    'Update the classArrayList with the new value
                    EngMatInYear.ExtendedDataGridView1.UpdateValue(Me.SelectedRowIndex, "Point8_Grade", Me.txtPoint8Grade.Text.ToString)
                    EngMatInYear.ExtendedDataGridView1.UpdateValue(Me.SelectedRowIndex, "Point8_Grade_Updated", "Y")

                Catch ex As Exception
                    ErrMsgbox.Show("There was a problem saving the data to the database." & vbCrLf & ex.Message, ex.StackTrace)
                    blnDataUpdated = False
                Finally

                End Try
            Else
                blnDataUpdated = False
            End If
        End If

        If Me.strPoint9Grade <> Me.txtPoint9Grade.Text Then
            Dim cts As DBConnectionString = New DBConnectionString
            Dim conStr As String = cts.DatabaseConnectionString
            If cts.ConnectionOK = True Then
                Try

                    Using con As SqlClient.SqlConnection = New SqlClient.SqlConnection(conStr)
                        Using cmd As SqlClient.SqlCommand = New SqlClient.SqlCommand("UPDATE EngMatInYearGrade SET Point9_Grade = @Value, Point9_Grade_Updated = 1 WHERE ID = @ID", con)
                            'Add the record ID
                            cmd.Parameters.Add("@ID", SqlDbType.Int)
                            cmd.Parameters("@ID").Value = ID
                            'Add the new value
                            cmd.Parameters.Add("@Value", SqlDbType.VarChar)
                            cmd.Parameters("@Value").Value = Me.txtPoint9Grade.Text

                            cmd.CommandType = CommandType.Text
                            con.Open()
                            cmd.ExecuteNonQuery()
                            con.Close()
                        End Using
                    End Using
                    'Update the value on the display grid
                    'Update the classArrayList with the new value
                    EngMatInYear.ExtendedDataGridView1.UpdateValue(Me.SelectedRowIndex, "Point9_Grade", Me.txtPoint9Grade.Text.ToString)
                    EngMatInYear.ExtendedDataGridView1.UpdateValue(Me.SelectedRowIndex, "Point9_Grade_Updated", "Y")

                Catch ex As Exception
                    ErrMsgbox.Show("There was a problem saving the data to the database." & vbCrLf & ex.Message, ex.StackTrace)
                    blnDataUpdated = False
                Finally

                End Try
            Else
                blnDataUpdated = False
            End If
        End If

        If Me.strPoint10Grade <> Me.txtPoint10Grade.Text Then
            Dim cts As DBConnectionString = New DBConnectionString
            Dim conStr As String = cts.DatabaseConnectionString
            If cts.ConnectionOK = True Then
                Try

                    Using con As SqlClient.SqlConnection = New SqlClient.SqlConnection(conStr)
                        Using cmd As SqlClient.SqlCommand = New SqlClient.SqlCommand("UPDATE EngMatInYearGrade SET Point10_Grade = @Value, Point10_Grade_Updated = 1 WHERE ID = @ID", con)
                            'Add the record ID
                            cmd.Parameters.Add("@ID", SqlDbType.Int)
                            cmd.Parameters("@ID").Value = ID
                            'Add the new value
                            cmd.Parameters.Add("@Value", SqlDbType.VarChar)
                            cmd.Parameters("@Value").Value = Me.txtPoint10Grade.Text

                            cmd.CommandType = CommandType.Text
                            con.Open()
                            cmd.ExecuteNonQuery()
                            con.Close()
                        End Using
                    End Using
                    'Update the value on the display grid
                    'Update the classArrayList with the new value
                    EngMatInYear.ExtendedDataGridView1.UpdateValue(Me.SelectedRowIndex, "Point10_Grade", Me.txtPoint10Grade.Text.ToString)
                    EngMatInYear.ExtendedDataGridView1.UpdateValue(Me.SelectedRowIndex, "Point10_Grade_Updated", "Y")

                Catch ex As Exception
                    ErrMsgbox.Show("There was a problem saving the data to the database." & vbCrLf & ex.Message, ex.StackTrace)
                    blnDataUpdated = False
                Finally

                End Try
            Else
                blnDataUpdated = False
            End If
        End If

        If Me.strPoint11Grade <> Me.txtPoint11Grade.Text Then
            Dim cts As DBConnectionString = New DBConnectionString
            Dim conStr As String = cts.DatabaseConnectionString
            If cts.ConnectionOK = True Then
                Try

                    Using con As SqlClient.SqlConnection = New SqlClient.SqlConnection(conStr)
                        Using cmd As SqlClient.SqlCommand = New SqlClient.SqlCommand("UPDATE EngMatInYearGrade SET Point11_Grade = @Value, Point11_Grade_Updated = 1 WHERE ID = @ID", con)
                            'Add the record ID
                            cmd.Parameters.Add("@ID", SqlDbType.Int)
                            cmd.Parameters("@ID").Value = ID
                            'Add the new value
                            cmd.Parameters.Add("@Value", SqlDbType.VarChar)
                            cmd.Parameters("@Value").Value = Me.txtPoint11Grade.Text

                            cmd.CommandType = CommandType.Text
                            con.Open()
                            cmd.ExecuteNonQuery()
                            con.Close()
                        End Using
                    End Using
                    'Update the value on the display grid
                    'Update the classArrayList with the new value
                    EngMatInYear.ExtendedDataGridView1.UpdateValue(Me.SelectedRowIndex, "Point11_Grade", Me.txtPoint11Grade.Text.ToString)
                    EngMatInYear.ExtendedDataGridView1.UpdateValue(Me.SelectedRowIndex, "Point11_Grade_Updated", "Y")

                Catch ex As Exception
                    ErrMsgbox.Show("There was a problem saving the data to the database." & vbCrLf & ex.Message, ex.StackTrace)
                    blnDataUpdated = False
                Finally

                End Try
            Else
                blnDataUpdated = False
            End If
        End If

        ' Point 12 is the last of the twelve independent writes.
        If Me.strPoint12Grade <> Me.txtPoint12Grade.Text Then
            Dim cts As DBConnectionString = New DBConnectionString
            Dim conStr As String = cts.DatabaseConnectionString
            If cts.ConnectionOK = True Then
                Try

                    Using con As SqlClient.SqlConnection = New SqlClient.SqlConnection(conStr)
                        Using cmd As SqlClient.SqlCommand = New SqlClient.SqlCommand("UPDATE EngMatInYearGrade SET Point12_Grade = @Value, Point12_Grade_Updated = 1 WHERE ID = @ID", con)
                            'Add the record ID
                            cmd.Parameters.Add("@ID", SqlDbType.Int)
                            cmd.Parameters("@ID").Value = ID
                            'Add the new value
                            cmd.Parameters.Add("@Value", SqlDbType.VarChar)
                            cmd.Parameters("@Value").Value = Me.txtPoint12Grade.Text

                            cmd.CommandType = CommandType.Text
                            con.Open()
                            cmd.ExecuteNonQuery()
                            con.Close()
                        End Using
                    End Using
                    'Update the value on the display grid
                    'Update the classArrayList with the new value
                    EngMatInYear.ExtendedDataGridView1.UpdateValue(Me.SelectedRowIndex, "Point12_Grade", Me.txtPoint12Grade.Text.ToString)
                    EngMatInYear.ExtendedDataGridView1.UpdateValue(Me.SelectedRowIndex, "Point12_Grade_Updated", "Y")

                Catch ex As Exception
                    ErrMsgbox.Show("There was a problem saving the data to the database." & vbCrLf & ex.Message, ex.StackTrace)
                    blnDataUpdated = False
                Finally

                End Try
            Else
                blnDataUpdated = False
            End If
        End If


        ' True only if every changed point was written; also True when no point differs, though
        ' DataAction_Update calls this only after HasDataChanged has found a change.
        Return blnDataUpdated
    End Function
#End Region

#Region "Data Save Events"
    ''' <summary>
    ''' Closes the form only when SaveData reports success. m_DataSaved is set before Close so that
    ''' Details_Closing skips its prompt; on failure the form stays open with the edits.
    ''' </summary>
    Private Sub btnSave_Click(sender As System.Object, e As System.EventArgs) Handles btnSave.Click
        'Save the data changes in the form
        Try
            If SaveData() Then
                EngMatInYear.Enabled = True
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
    ''' Treats both "written" (3) and "nothing to write" (4) as success. Only result 3 shows the
    ''' save message, and it goes on the main form's label because this form closes right after.
    ''' </summary>
    Private Function SaveData() As Boolean
        Dim DataSaved As Boolean = False
        Dim UpdateResult As Integer = DataAction_Update()

        If UpdateResult = Enums.DataAction_Update.Update_Continue Or UpdateResult = Enums.DataAction_Update.NoUpdate_Continue Then
            'Data is either updated or has not changed
            DataSaved = True
            If UpdateResult = Enums.DataAction_Update.Update_Continue Then
                'Record updated successfully
                Me.MainFormTimerDisplay.Interval = 4000
                EngMatInYear.lblSaveInfo.Text = "The record was saved successfully"
                EngMatInYear.lblSaveInfo.Visible = True
                Me.MainFormTimerDisplay.Enabled = True
            End If
        Else
            ' Result 1: either the validation message was shown or at least one write failed, so
            ' btnSave keeps the form open.
            DataSaved = False
        End If
        Return DataSaved
    End Function
#End Region

#Region "Data Update Function"
    ''' <summary>
    ''' Returns 1 when ValidateData gives a message or a write fails, 3 when changes were found and
    ''' written, and 4 when nothing changed. The callers switch on these exact numbers.
    ''' </summary>
    Private Function DataAction_Update() As Integer
        'Update the existing record and return values dependent on outcome of update
        ' 1 = data not valid or not saved
        ' 3 = data updated
        ' 4 = data not changed

        'Local variable to capture return value
        Dim ReturnValue As Integer = Enums.DataAction_Update.NoUpdate_Continue
        ' Until a branch below changes it, ReturnValue stays at 4, which is what is returned when
        ' validation passes and HasDataChanged is False. ValidateData is called a second time in
        ' the else branch to get the message for display.
        If Me.ValidateData = "" Then
            'Test if the data changed
            If Me.HasDataChanged Then
                'Update the item
                ' 1 is returned when any write fails, and 3 when every write succeeds.
                ReturnValue = Enums.DataAction_Update.NoUpdate_NoContinue
                If Me.UpdateData(Me.ID) Then
                    ReturnValue = Enums.DataAction_Update.Update_Continue    'Record updated
                End If
            End If
        Else
            'Data not valid
            'Display warning
            MsgBox(Me.ValidateData)
            'End the update process
            ReturnValue = Enums.DataAction_Update.NoUpdate_NoContinue
        End If
        Return ReturnValue
    End Function
#End Region

#Region "Form Variables"
    ''' <summary>
    ''' Timer for this form's own save label; Back and Next set its interval to 4000 ms and enable
    ''' it after each successful save.
    ''' </summary>
    Friend WithEvents TimerDisplay As New System.Windows.Forms.Timer
    ''' <summary>
    ''' Turns itself off on the first tick, so the label is hidden once, about four seconds after it
    ''' was shown.
    ''' </summary>
    Private Sub TimerDisplay_Tick(sender As System.Object, e As System.EventArgs) Handles TimerDisplay.Tick
        Me.TimerDisplay.Enabled = False
        Me.lblSaveInfo.Visible = False
    End Sub

    ''' <summary>
    ''' A separate timer so that the main form's save label can be hidden independently of this
    ''' form's label.
    ''' </summary>
    Friend WithEvents MainFormTimerDisplay As New System.Windows.Forms.Timer
    ''' <summary>
    ''' Turns itself off and hides EngMatInYear's save label once.
    ''' </summary>
    Private Sub MainFormTimerDisplay_Tick(sender As System.Object, e As System.EventArgs) Handles MainFormTimerDisplay.Tick
        Me.MainFormTimerDisplay.Enabled = False
        EngMatInYear.lblSaveInfo.Visible = False
    End Sub

#End Region


End Class
