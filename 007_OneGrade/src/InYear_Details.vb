' Shows and edits up to twelve grade values for one InYearGrade record, chosen by the row selected
' in InYear's grid, which this form reads for its row index, record ID and display columns.
' LoadData fills each text box from the database and keeps a copy of each value in the
' strPointNGrade fields. Those copies are the baseline that HasDataChanged and UpdateData compare
' the boxes against. Save, Back and Next all go through DataAction_Update, which writes only the
' changed points, one UPDATE per point, and copies each write into InYear's grid row. Back and
' Next then move InYear's selection and reload, so the row index and ID must be re-read before
' LoadData runs again. Closing asks for confirmation only when unsaved edits exist, and re-enables
' InYear whenever the close goes ahead.
Imports System.ComponentModel
Imports System.Data.SqlClient

Public Class InYear_Details

#Region "Variables to hold form state and form record ID"

    ''' <summary>
    ''' Row index of the current record in InYear's grid. LoadData, BindDetailsGrid and the
    ''' UpdateValue calls in UpdateData all read that grid by this index, so it must always point at
    ''' the row whose key is held in ID.
    ''' </summary>
    Private SelectedRowIndex As Integer
    Private ID As Integer

#End Region

#Region "Variables holding values of database fields"
    Private blnSystemSettingFlag As Boolean = False
    Private strSettingName As String = ""
    ''' <summary>
    ''' Baseline for Point1, holding the value last read by LoadData. The fields that follow do the
    ''' same for points 2 to 12. A box counts as changed only when its text differs from its
    ''' baseline, and only LoadData resets the baselines.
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


    Private intID As Integer = 0
    'Indicates whether the record was saved 
    Private m_DataSaved As Boolean = False

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

    End Sub

#End Region

#Region "Form Load Code"

    ''' <summary>
    ''' Runs once, when the form opens. The selection is copied from InYear first because LoadData
    ''' and BindDetailsGrid both depend on SelectedRowIndex and ID. Any exception is reported
    ''' through ErrMsgbox and leaves the form open with whatever had been filled in by then.
    ''' </summary>
    Private Sub InYear_Details_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            ' The row index is read before LoadData because LoadData uses it to fetch the student
            ' and course columns from InYear's grid.
            SelectedRowIndex = InYear.ExtendedDataGridView1.SelectedRowIndex
            ID = InYear.ExtendedDataGridView1.SelectedRecordID

            LoadData(ID)
            BindDetailsGrid()
            ' Visibility is set only here, at load. Back and Next reload values but do not call
            ' this, so the set of visible points stays as it was when the form opened.
            showHidetxtFields()

            ' The form is shown and then focus is handed back to InYear.
            Me.Show()
            InYear.Focus()
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try

    End Sub

#End Region

#Region "Load and Save Data Code"

    ''' <summary>
    ''' Each point's text box and label are shown only while the matching check box on InYear is
    ''' ticked. Hiding a box does not clear it. LoadData still fills it and HasDataChanged still
    ''' compares it, so a hidden point keeps its loaded value and its baseline.
    ''' </summary>
    Private Sub showHidetxtFields()
        With InYear
            Me.txtPoint1Grade.Visible = .chkPoint1.Checked
            Me.lblPoint1.Visible = .chkPoint1.Checked
            Me.txtPoint2Grade.Visible = .chkPoint2.Checked
            Me.lblPoint2.Visible = .chkPoint2.Checked
            Me.txtPoint3Grade.Visible = .chkPoint3.Checked
            Me.lblPoint3.Visible = .chkPoint3.Checked
            Me.txtPoint4Grade.Visible = .chkPoint4.Checked
            Me.lblPoint4.Visible = .chkPoint4.Checked
            Me.txtPoint5Grade.Visible = .chkPoint5.Checked
            Me.lblPoint5.Visible = .chkPoint5.Checked
            Me.txtPoint6Grade.Visible = .chkPoint6.Checked
            Me.lblPoint6.Visible = .chkPoint6.Checked
            Me.txtPoint7Grade.Visible = .chkPoint7.Checked
            Me.lblPoint7.Visible = .chkPoint7.Checked
            Me.txtPoint8Grade.Visible = .chkPoint8.Checked
            Me.lblPoint8.Visible = .chkPoint8.Checked
            Me.txtPoint9Grade.Visible = .chkPoint9.Checked
            Me.lblPoint9.Visible = .chkPoint9.Checked
            Me.txtPoint10Grade.Visible = .chkPoint10.Checked
            Me.lblPoint10.Visible = .chkPoint10.Checked
            Me.txtPoint11Grade.Visible = .chkPoint11.Checked
            Me.lblPoint11.Visible = .chkPoint11.Checked
            Me.txtPoint12Grade.Visible = .chkPoint12.Checked
            Me.lblPoint12.Visible = .chkPoint12.Checked
        End With
    End Sub

    ''' <summary>
    ''' Fills the header boxes from InYear's grid row and each grade box from the database. The
    ''' baseline field is set first and the box is then given the same value, so HasDataChanged
    ''' returns False straight after a load. The ID argument hides the field of the same name, but
    ''' every caller passes that field in.
    ''' </summary>
    Private Sub LoadData(ByVal ID As Integer)

        With InYear
            ' Joins three grid columns into one display line. For example, StudentRef 1001,
            ' Forenames "A" and Surname "B" give "1001 - A B". The course line below works the
            ' same way: CourseCode, then " - ", then CourseTitle.
            txtStudent.Text = .ExtendedDataGridView1.SelectedCellValue(SelectedRowIndex, "StudentRef") & " - " & _
                                .ExtendedDataGridView1.SelectedCellValue(SelectedRowIndex, "Forenames") & " " & _
                                .ExtendedDataGridView1.SelectedCellValue(SelectedRowIndex, "Surname")
            txtCourse.Text = .ExtendedDataGridView1.SelectedCellValue(SelectedRowIndex, "CourseCode") & " - " & _
                                .ExtendedDataGridView1.SelectedCellValue(SelectedRowIndex, "CourseTitle")

        End With

        ' Twelve separate single-value queries are run against the same row, one per grade column.
        ' Each result becomes both the baseline and the box text, keeping the two equal until the
        ' user types.
        strPoint1Grade = SQLData.GetSingleSQLStringValue("SELECT Point1_Grade FROM InYearGrade WHERE ID = " & ID)
        txtPoint1Grade.Text = strPoint1Grade
        strPoint2Grade = SQLData.GetSingleSQLStringValue("SELECT Point2_Grade FROM InYearGrade WHERE ID = " & ID)
        txtPoint2Grade.Text = strPoint2Grade
        strPoint3Grade = SQLData.GetSingleSQLStringValue("SELECT Point3_Grade FROM InYearGrade WHERE ID = " & ID)
        txtPoint3Grade.Text = strPoint3Grade
        strPoint4Grade = SQLData.GetSingleSQLStringValue("SELECT Point4_Grade FROM InYearGrade WHERE ID = " & ID)
        txtPoint4Grade.Text = strPoint4Grade
        strPoint5Grade = SQLData.GetSingleSQLStringValue("SELECT Point5_Grade FROM InYearGrade WHERE ID = " & ID)
        txtPoint5Grade.Text = strPoint5Grade
        strPoint6Grade = SQLData.GetSingleSQLStringValue("SELECT Point6_Grade FROM InYearGrade WHERE ID = " & ID)
        txtPoint6Grade.Text = strPoint6Grade
        strPoint7Grade = SQLData.GetSingleSQLStringValue("SELECT Point7_Grade FROM InYearGrade WHERE ID = " & ID)
        txtPoint7Grade.Text = strPoint7Grade
        strPoint8Grade = SQLData.GetSingleSQLStringValue("SELECT Point8_Grade FROM InYearGrade WHERE ID = " & ID)
        txtPoint8Grade.Text = strPoint8Grade
        strPoint9Grade = SQLData.GetSingleSQLStringValue("SELECT Point9_Grade FROM InYearGrade WHERE ID = " & ID)
        txtPoint9Grade.Text = strPoint9Grade
        strPoint10Grade = SQLData.GetSingleSQLStringValue("SELECT Point10_Grade FROM InYearGrade WHERE ID = " & ID)
        txtPoint10Grade.Text = strPoint10Grade
        strPoint11Grade = SQLData.GetSingleSQLStringValue("SELECT Point11_Grade FROM InYearGrade WHERE ID = " & ID)
        txtPoint11Grade.Text = strPoint11Grade
        strPoint12Grade = SQLData.GetSingleSQLStringValue("SELECT Point12_Grade FROM InYearGrade WHERE ID = " & ID)
        txtPoint12Grade.Text = strPoint12Grade

    End Sub

    ''' <summary>
    ''' Chooses which rows of vInYear_AvailableGrades to show for the current record. Only the first
    ''' usable source applies, in this order: QualificationID, then CA_LearningAimRef, then VAType
    ''' "Graded" together with a LearningAimRef, then VAType "Pass Only" or "NoGrade". When ID is
    ''' not above zero, only the data source, column list and label are set, and the grid's
    ''' visibility is left as it was.
    ''' </summary>
    Private Sub BindDetailsGrid()
        Dim dscs As New DataSourceColumnSpecification
        ' The data source and column list are set before the where clause and BindGrid further
        ' down, so the bind uses this view and these columns.
        Me.ExtendedDataGridView1.DataSource = "vInYear_AvailableGrades"
        Me.ExtendedDataGridView1.ColumnArrayList = dscs.vInYear_AvailableGradesColumnList

        ' All values taken from InYear's grid are held as strings here. The QualificationID value
        ' is converted to an integer only when it is placed in the filter.
        Dim intVarQual As String = "" : Dim strQualId As String = "" : Dim strVAType As String = "" : Dim strLearningAimRef As String = "" : Dim strWhereClauseValue As String = ""

        'Set required fields for choosing the correct available grades for display
        lblAllowableGrades.Text = "Available Grades"

        ' Example: with QualificationID blank and CA_LearningAimRef set to AB'1, the second branch
        ' builds CA_LearningAimRef = 'AB''1'. Each single quote in the text is doubled so it stays
        ' inside the SQL string literal.
        If ID > 0 Then
            intVarQual = InYear.ExtendedDataGridView1.SelectedCellValue(SelectedRowIndex, "QualificationID")
            strQualId = InYear.ExtendedDataGridView1.SelectedCellValue(SelectedRowIndex, "CA_LearningAimRef")
            strVAType = InYear.ExtendedDataGridView1.SelectedCellValue(SelectedRowIndex, "VAType")
            strLearningAimRef = InYear.ExtendedDataGridView1.SelectedCellValue(SelectedRowIndex, "LearningAimRef")

            If Not String.IsNullOrWhiteSpace(intVarQual) Then
                ' The value is converted with CInt, so a non-numeric, non-blank value throws here.
                ' BindDetailsGrid has no Try of its own, so the exception goes to the caller's
                ' handler.
                strWhereClauseValue = "QualificationID = " & CInt(intVarQual)
            ElseIf Not String.IsNullOrWhiteSpace(strQualId) Then
                strWhereClauseValue = "CA_LearningAimRef = '" & strQualId.Replace("'", "''") & "'"
            ElseIf Not String.IsNullOrWhiteSpace(strVAType) And strVAType = "Graded" And Not String.IsNullOrWhiteSpace(strLearningAimRef) Then
                strWhereClauseValue = "VAType = '" & strVAType & "' AND LearningAimRef = '" & strLearningAimRef.Replace("'", "''") & "'"
            ElseIf Not String.IsNullOrWhiteSpace(strVAType) And (strVAType = "Pass Only" Or strVAType = "NoGrade") Then
                strWhereClauseValue = "VAType = '" & strVAType & "'"
            Else
                ' No grading source was found. The message replaces the label text, and
                ' strWhereClauseValue stays empty so the grid is hidden below.
                lblAllowableGrades.Text = "Cannot display any allowable grades - Course not linked to a grading scheme"
            End If

            ' With no filter the grid is hidden and not rebound, so the grades of the record shown
            ' before are not left visible next to this record.
            If strWhereClauseValue = "" Then
                ExtendedDataGridView1.Visible = False
                Exit Sub
            Else
                ' The grid is shown again because an earlier record may have hidden it. The where
                ' clause must be set before BindGrid reads it.
                ExtendedDataGridView1.Visible = True
                Me.ExtendedDataGridView1.WhereClause = strWhereClauseValue
                Me.ExtendedDataGridView1.BindGrid()
            End If

        End If
    End Sub

#End Region

#Region "Validation Code"
    'Test for the whether the data entered on the form meets the validation rules
    Private Function ValidateData() As String
        ' An empty string means the data is valid. Any other text is shown in a message box by
        ' DataAction_Update and stops the save. This form returns empty text, so checks to be
        ' added here must return a message to block saving.
        Return ""

    End Function

    'Test whether the data has been altered on the form from what the database was originally set to
    Private Function HasDataChanged() As Boolean
        ' Compares all twelve boxes with their baselines without stopping at the first difference,
        ' and returns True if any differs. Comparison is exact text. For example, a baseline of
        ' "P" and a box holding "P " count as changed, while an untouched empty box matches an
        ' empty baseline.
        Dim blnFlagChanged As Boolean = False

        'Check for change to field values

        If strPoint1Grade <> txtPoint1Grade.Text Then
            blnFlagChanged = True
        End If
        If strPoint2Grade <> txtPoint2Grade.Text Then
            blnFlagChanged = True
        End If
        If strPoint3Grade <> txtPoint3Grade.Text Then
            blnFlagChanged = True
        End If
        If strPoint4Grade <> txtPoint4Grade.Text Then
            blnFlagChanged = True
        End If
        If strPoint5Grade <> txtPoint5Grade.Text Then
            blnFlagChanged = True
        End If
        If strPoint6Grade <> txtPoint6Grade.Text Then
            blnFlagChanged = True
        End If
        If strPoint7Grade <> txtPoint7Grade.Text Then
            blnFlagChanged = True
        End If
        If strPoint8Grade <> txtPoint8Grade.Text Then
            blnFlagChanged = True
        End If
        If strPoint9Grade <> txtPoint9Grade.Text Then
            blnFlagChanged = True
        End If
        If strPoint10Grade <> txtPoint10Grade.Text Then
            blnFlagChanged = True
        End If
        If strPoint11Grade <> txtPoint11Grade.Text Then
            blnFlagChanged = True
        End If
        If strPoint12Grade <> txtPoint12Grade.Text Then
            blnFlagChanged = True
        End If

        Return blnFlagChanged

    End Function

#End Region
#Region "Close Form Code"
    ''' <summary>
    ''' Close raises Closing, and Details_Closing decides there whether to prompt, so Cancel has no
    ''' change check of its own.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click

        Try
            Me.Close()
        Catch ex As System.Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try

    End Sub

    ''' <summary>
    ''' Whenever the close is allowed to finish, InYear is set back to Enabled. When the user
    ''' answers No, e.Cancel keeps this form open and InYear is left as it is. After a successful
    ''' save, m_DataSaved makes the close go straight through.
    ''' </summary>
    Private Sub Details_Closing(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing

        Try

            ' The change check runs only when the form is not being closed by a successful Save.
            If Not m_DataSaved Then
                If HasDataChanged() Then
                    'Confirm close
                    If MsgBox("Are you sure you wish to close?", MsgBoxStyle.Question + MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                        InYear.Enabled = True
                    Else
                        ' Cancelling the close keeps the edited, unsaved values on screen.
                        e.Cancel = True
                    End If
                Else
                    InYear.Enabled = True
                End If
            Else
                InYear.Enabled = True
            End If

        Catch ex As System.Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try


    End Sub
#End Region
    ''' <summary>
    ''' Only when the screen that holds Main.TabControl1 is the primary screen, the form's top-left
    ''' corner is kept at or beyond (30, 45). For example, a drag to (10, 60) is moved to (30, 60),
    ''' and a drag to (100, 20) is moved to (100, 45).
    ''' </summary>
    Private Sub InYear_Details_Move(sender As System.Object, e As System.EventArgs) Handles Me.Move
        Try
            'Check to see if on main screen
            If Screen.FromControl(Main.TabControl1).Primary Then
                Dim x As Integer = Me.Location.X
                Dim y As Integer = Me.Location.Y
                'Check to see if form has been moved over a title bar
                If x < 30 Then x = 30
                If y < 45 Then y = 45
                Me.Location = New System.Drawing.Point(x, y)
            End If

        Catch ex As System.Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try

    End Sub
    ''' <summary>
    ''' Saves any edits and then steps InYear's selection back by one record. intOriginalID holds
    ''' the grid row index of the current key, not a record key. It is compared after the save to
    ''' see whether the saved row moved in the grid's order, and the MoveBackRecord argument depends
    ''' on that.
    ''' </summary>
    Private Sub btnBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBack.Click
        Try

            ' The row index is captured before the save, because RefreshRow can reorder the grid
            ' and change where this key sits.
            Dim intOriginalID As Integer = InYear.ExtendedDataGridView1.GetRowIndex(ID)
            ' Any failure returns NoUpdate_NoContinue, and the case below then leaves the record
            ' and its edits as they are.
            Dim intReturn As Integer = DataAction_Update()

            ' DataAction_Update returns 1 (validation or save failed), 3 (changes written) or 4 (nothing
            ' to write). Only 3 and 4 move the record.
            Select Case intReturn
                Case Enums.DataAction_Update.NoUpdate_NoContinue
                    'Do nothing; keep the current record and its edits on screen
                    Exit Sub
                Case Enums.DataAction_Update.Update_Continue
                    'Set Info label and show
                    TimerDisplay.Interval = 4000
                    lblSaveInfo.Text = "The record was saved successfully"
                    lblSaveInfo.Visible = True
                    TimerDisplay.Enabled = True
                    'If the record was updated then refresh the datagrid
                    InYear.ExtendedDataGridView1.RefreshRow(intOriginalID)
                    'Check to see if this update has changed the sort order of the record and hence move the record position accordingly
                    If InYear.ExtendedDataGridView1.GetRowIndex(ID) < intOriginalID Then
                        'For previous record, move up one
                        InYear.ExtendedDataGridView1.MoveBackRecord(False)
                    Else
                        InYear.ExtendedDataGridView1.MoveBackRecord(True)
                    End If
                    SelectedRowIndex = InYear.ExtendedDataGridView1.SelectedRowIndex
                Case Enums.DataAction_Update.NoUpdate_Continue
                    'If not updated then just move to the previous record 
                    InYear.ExtendedDataGridView1.MoveBackRecord(True)
            End Select
            ' After 3 or 4, the row index and ID are re-read from InYear's grid and the
            ' record reloaded. LoadData resets the baseline, so the next comparison is against the
            ' record now shown.
            SelectedRowIndex = InYear.ExtendedDataGridView1.SelectedRowIndex
            ' ID must be re-read after the move. If it were not, LoadData and later saves would
            ' still target the record just left.
            ID = InYear.ExtendedDataGridView1.SelectedRecordID
            LoadData(ID)
            BindDetailsGrid()

        Catch ex As System.Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)

        End Try
    End Sub
    ''' <summary>
    ''' Mirrors btnBack_Click with the comparison reversed. For example, a record at row 5 whose
    ''' save moves it to row 8 gives a new index above 5, so MoveNextRecord gets False. If it stays
    ''' at row 5 or moves up, it gets True.
    ''' </summary>
    Private Sub btnNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNext.Click
        Try

            ' As in Back, this is the row index taken before the save, used to refresh that row
            ' and to detect a change of position.
            Dim intOriginalID As Integer = InYear.ExtendedDataGridView1.GetRowIndex(ID)
            Dim intReturn As Integer = DataAction_Update()

            Select Case intReturn
                Case Enums.DataAction_Update.NoUpdate_NoContinue
                    'Do nothing; keep the current record and its edits on screen
                    Exit Sub
                Case Enums.DataAction_Update.Update_Continue
                    'Set Info label and show
                    TimerDisplay.Interval = 4000
                    lblSaveInfo.Text = "The record was saved successfully"
                    lblSaveInfo.Visible = True
                    TimerDisplay.Enabled = True
                    'If the record was updated then refresh the datagrid
                    InYear.ExtendedDataGridView1.RefreshRow(intOriginalID)
                    'Check to see if this update has changed the sort order of the record and hence move the record position accordingly
                    If InYear.ExtendedDataGridView1.GetRowIndex(ID) > intOriginalID Then
                        ' The argument is chosen by whether the saved row moved to a higher index.
                        InYear.ExtendedDataGridView1.MoveNextRecord(False)
                    Else
                        InYear.ExtendedDataGridView1.MoveNextRecord(True)
                    End If
                    SelectedRowIndex = InYear.ExtendedDataGridView1.SelectedRowIndex
                Case Enums.DataAction_Update.NoUpdate_Continue
                    'If not updated then just move to the next record 
                    InYear.ExtendedDataGridView1.MoveNextRecord(True)
            End Select
            ' As in Back, the record is reloaded after 3 or 4 so the boxes and baseline
            ' match the new current row.
            SelectedRowIndex = InYear.ExtendedDataGridView1.SelectedRowIndex
            ' The key is re-read so that LoadData, BindDetailsGrid and the next save all act on
            ' the newly selected record.
            ID = InYear.ExtendedDataGridView1.SelectedRecordID
            LoadData(ID)
            BindDetailsGrid()

        Catch ex As System.Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)

        End Try
    End Sub

#Region "Save Data Update/New Records Code"
    'Update the data to the database
    Private Function UpdateData(ByVal ID As Integer) As Boolean

        ' Each point whose box differs from its baseline is written on its own: a fresh
        ' DBConnectionString, a new connection, one parameterised UPDATE that sets the grade and
        ' its PointN_Grade_Updated flag to 1, then the same value copied into InYear's grid row. A
        ' failure on one point does not stop the others, so some points may be saved and others
        ' not. The method returns True only if every attempted point succeeded, or if none was
        ' attempted. The baselines are not changed here.
        Dim blnReturn As Boolean = True

        ' Unchanged points are skipped, so their columns and Updated flags in the database are not
        ' touched.
        If strPoint1Grade <> txtPoint1Grade.Text Then
            'Populate database connection variables
            Dim dbConnectionString As New DBConnectionString
            Dim strConnectionstring As String = dbConnectionString.DatabaseConnectionString

            ' If ConnectionOK is false this point is not written and the result becomes False.
            ' This method shows no message for that case.
            If dbConnectionString.ConnectionOK Then
                Try
                    'Open the database connection and save the details
                    Using DBConn As New SqlConnection(strConnectionstring)

                        ' The grade text and the key go in as parameters, so quotes in a grade
                        ' need no escaping. The Updated flag is set in the same statement as the
                        ' grade.
                        Using SaveUpdateInYearGrade As New SqlCommand("UPDATE InYearGrade SET Point1_Grade = @Value, Point1_Grade_Updated = 1 WHERE ID = @ID", DBConn)
                            SaveUpdateInYearGrade.Parameters.Add("@ID", SqlDbType.Int)
                            SaveUpdateInYearGrade.Parameters("@ID").Value = ID
                            SaveUpdateInYearGrade.Parameters.Add("@Value", SqlDbType.VarChar)
                            SaveUpdateInYearGrade.Parameters("@Value").Value = txtPoint1Grade.Text
                            SaveUpdateInYearGrade.CommandType = CommandType.Text
                            ' The Using blocks dispose the command and connection even if
                            ' ExecuteNonQuery throws.
                            DBConn.Open()
                            SaveUpdateInYearGrade.ExecuteNonQuery()
                            DBConn.Close()
                        End Using

                    End Using
                    ' The grid copy runs only after ExecuteNonQuery returns, so a failed write
                    ' leaves InYear's row unchanged. In the grid the Updated flag is stored as
                    ' "Y", while the database gets 1.
                    InYear.ExtendedDataGridView1.UpdateValue(SelectedRowIndex, "Point1_Grade", txtPoint1Grade.Text.ToString)
                    InYear.ExtendedDataGridView1.UpdateValue(SelectedRowIndex, "Point1_Grade_Updated", "Y")
                Catch ex As Exception
                    ' The error is reported and recorded in the result, and the remaining points
                    ' are still attempted.
                    ErrMsgbox.Show("There was a problem saving the data to the database." & vbNewLine & ex.Message, ex.StackTrace)
                    blnReturn = False
                Finally
                End Try
            Else
                blnReturn = False
            End If

        End If
        ' Point 2 follows the same steps as point 1 against its own columns, and points 3 to 12
        ' below do the same.
        If strPoint2Grade <> txtPoint2Grade.Text Then
            'Populate the database connection variables
            Dim dbConnectionString As New DBConnectionString
            Dim strConnectionstring As String = dbConnectionString.DatabaseConnectionString

            If dbConnectionString.ConnectionOK Then
                Try
                    'Open the database connection and save the details
                    Using DBConn As New SqlConnection(strConnectionstring)

                        Using SaveUpdateInYearGrade As New SqlCommand("UPDATE InYearGrade SET Point2_Grade = @Value, Point2_Grade_Updated = 1 WHERE ID = @ID", DBConn)
                            SaveUpdateInYearGrade.Parameters.Add("@ID", SqlDbType.Int)
                            SaveUpdateInYearGrade.Parameters("@ID").Value = ID
                            SaveUpdateInYearGrade.Parameters.Add("@Value", SqlDbType.VarChar)
                            SaveUpdateInYearGrade.Parameters("@Value").Value = txtPoint2Grade.Text
                            SaveUpdateInYearGrade.CommandType = CommandType.Text
                            DBConn.Open()
                            SaveUpdateInYearGrade.ExecuteNonQuery()
                            DBConn.Close()
                        End Using

                    End Using
                    InYear.ExtendedDataGridView1.UpdateValue(SelectedRowIndex, "Point2_Grade", txtPoint2Grade.Text.ToString)
                    InYear.ExtendedDataGridView1.UpdateValue(SelectedRowIndex, "Point2_Grade_Updated", "Y")
                Catch ex As Exception
                    ErrMsgbox.Show("There was a problem saving the data to the database." & vbNewLine & ex.Message, ex.StackTrace)
                    blnReturn = False
                Finally
                End Try
            Else
                blnReturn = False
            End If

        End If
        If strPoint3Grade <> txtPoint3Grade.Text Then
            'Populate the database connection variables
            Dim dbConnectionString As New DBConnectionString
            Dim strConnectionstring As String = dbConnectionString.DatabaseConnectionString

            If dbConnectionString.ConnectionOK Then
                Try
                    'Open the database connection and save the details
                    Using DBConn As New SqlConnection(strConnectionstring)

                        Using SaveUpdateInYearGrade As New SqlCommand("UPDATE InYearGrade SET Point3_Grade = @Value, Point3_Grade_Updated = 1 WHERE ID = @ID", DBConn)
                            SaveUpdateInYearGrade.Parameters.Add("@ID", SqlDbType.Int)
                            SaveUpdateInYearGrade.Parameters("@ID").Value = ID
                            SaveUpdateInYearGrade.Parameters.Add("@Value", SqlDbType.VarChar)
                            SaveUpdateInYearGrade.Parameters("@Value").Value = txtPoint3Grade.Text
                            SaveUpdateInYearGrade.CommandType = CommandType.Text
                            DBConn.Open()
                            SaveUpdateInYearGrade.ExecuteNonQuery()
                            DBConn.Close()
                        End Using

                    End Using
                    InYear.ExtendedDataGridView1.UpdateValue(SelectedRowIndex, "Point3_Grade", txtPoint3Grade.Text.ToString)
                    InYear.ExtendedDataGridView1.UpdateValue(SelectedRowIndex, "Point3_Grade_Updated", "Y")
                Catch ex As Exception
                    ErrMsgbox.Show("There was a problem saving the data to the database." & vbNewLine & ex.Message, ex.StackTrace)
                    blnReturn = False
                Finally
                End Try
            Else
                blnReturn = False
            End If

        End If
        If strPoint4Grade <> txtPoint4Grade.Text Then
            'Populate the database connection variables
            Dim dbConnectionString As New DBConnectionString
            Dim strConnectionstring As String = dbConnectionString.DatabaseConnectionString

            If dbConnectionString.ConnectionOK Then
                Try
                    'Open the database connection and save the details
                    Using DBConn As New SqlConnection(strConnectionstring)

                        Using SaveUpdateInYearGrade As New SqlCommand("UPDATE InYearGrade SET Point4_Grade = @Value, Point4_Grade_Updated = 1 WHERE ID = @ID", DBConn)
                            SaveUpdateInYearGrade.Parameters.Add("@ID", SqlDbType.Int)
                            SaveUpdateInYearGrade.Parameters("@ID").Value = ID
                            SaveUpdateInYearGrade.Parameters.Add("@Value", SqlDbType.VarChar)
                            SaveUpdateInYearGrade.Parameters("@Value").Value = txtPoint4Grade.Text
                            SaveUpdateInYearGrade.CommandType = CommandType.Text
                            DBConn.Open()
                            SaveUpdateInYearGrade.ExecuteNonQuery()
                            DBConn.Close()
                        End Using

                    End Using
                    InYear.ExtendedDataGridView1.UpdateValue(SelectedRowIndex, "Point4_Grade", txtPoint4Grade.Text.ToString)
                    InYear.ExtendedDataGridView1.UpdateValue(SelectedRowIndex, "Point4_Grade_Updated", "Y")
                Catch ex As Exception
                    ErrMsgbox.Show("There was a problem saving the data to the database." & vbNewLine & ex.Message, ex.StackTrace)
                    blnReturn = False
                Finally
                End Try
            Else
                blnReturn = False
            End If

        End If
        If strPoint5Grade <> txtPoint5Grade.Text Then
            'Populate the database connection variables
            Dim dbConnectionString As New DBConnectionString
            Dim strConnectionstring As String = dbConnectionString.DatabaseConnectionString

            If dbConnectionString.ConnectionOK Then
                Try
                    'Open the database connection and save the details
                    Using DBConn As New SqlConnection(strConnectionstring)
                        Using SaveUpdateInYearGrade As New SqlCommand("UPDATE InYearGrade SET Point5_Grade = @Value, Point5_Grade_Updated = 1 WHERE ID = @ID", DBConn)
                            SaveUpdateInYearGrade.Parameters.Add("@ID", SqlDbType.Int)
                            SaveUpdateInYearGrade.Parameters("@ID").Value = ID
                            SaveUpdateInYearGrade.Parameters.Add("@Value", SqlDbType.VarChar)
                            SaveUpdateInYearGrade.Parameters("@Value").Value = txtPoint5Grade.Text
                            SaveUpdateInYearGrade.CommandType = CommandType.Text
                            DBConn.Open()
                            SaveUpdateInYearGrade.ExecuteNonQuery()
                            DBConn.Close()
                        End Using
                    End Using
                    InYear.ExtendedDataGridView1.UpdateValue(SelectedRowIndex, "Point5_Grade", txtPoint5Grade.Text.ToString)
                    InYear.ExtendedDataGridView1.UpdateValue(SelectedRowIndex, "Point5_Grade_Updated", "Y")
                Catch ex As Exception
                    ErrMsgbox.Show("There was a problem saving the data to the database." & vbNewLine & ex.Message, ex.StackTrace)
                    blnReturn = False
                Finally
                End Try
            Else
                blnReturn = False
            End If

        End If
        If strPoint6Grade <> txtPoint6Grade.Text Then
            'Populate the database connection variables
            Dim dbConnectionString As New DBConnectionString
            Dim strConnectionstring As String = dbConnectionString.DatabaseConnectionString

            If dbConnectionString.ConnectionOK Then
                Try
                    'Open the database connection and save the details
                    Using DBConn As New SqlConnection(strConnectionstring)
                        Using SaveUpdateInYearGrade As New SqlCommand("UPDATE InYearGrade SET Point6_Grade = @Value, Point6_Grade_Updated = 1 WHERE ID = @ID", DBConn)
                            SaveUpdateInYearGrade.Parameters.Add("@ID", SqlDbType.Int)
                            SaveUpdateInYearGrade.Parameters("@ID").Value = ID
                            SaveUpdateInYearGrade.Parameters.Add("@Value", SqlDbType.VarChar)
                            SaveUpdateInYearGrade.Parameters("@Value").Value = txtPoint6Grade.Text
                            SaveUpdateInYearGrade.CommandType = CommandType.Text
                            DBConn.Open()
                            SaveUpdateInYearGrade.ExecuteNonQuery()
                            DBConn.Close()
                        End Using
                    End Using
                    InYear.ExtendedDataGridView1.UpdateValue(SelectedRowIndex, "Point6_Grade", txtPoint6Grade.Text.ToString)
                    InYear.ExtendedDataGridView1.UpdateValue(SelectedRowIndex, "Point6_Grade_Updated", "Y")
                Catch ex As Exception
                    ErrMsgbox.Show("There was a problem saving the data to the database." & vbNewLine & ex.Message, ex.StackTrace)
                    blnReturn = False
                Finally
                End Try
            Else
                blnReturn = False
            End If

        End If
        If strPoint7Grade <> txtPoint7Grade.Text Then
            'Populate the database connection variables
            Dim dbConnectionString As New DBConnectionString
            Dim strConnectionstring As String = dbConnectionString.DatabaseConnectionString

            If dbConnectionString.ConnectionOK Then
                Try
                    'Open the database connection and save the details
                    Using DBConn As New SqlConnection(strConnectionstring)
                        Using SaveUpdateInYearGrade As New SqlCommand("UPDATE InYearGrade SET Point7_Grade = @Value, Point7_Grade_Updated = 1 WHERE ID = @ID", DBConn)
                            SaveUpdateInYearGrade.Parameters.Add("@ID", SqlDbType.Int)
                            SaveUpdateInYearGrade.Parameters("@ID").Value = ID
                            SaveUpdateInYearGrade.Parameters.Add("@Value", SqlDbType.VarChar)
                            SaveUpdateInYearGrade.Parameters("@Value").Value = txtPoint7Grade.Text
                            SaveUpdateInYearGrade.CommandType = CommandType.Text
                            DBConn.Open()
                            SaveUpdateInYearGrade.ExecuteNonQuery()
                            DBConn.Close()
                        End Using
                    End Using
                    InYear.ExtendedDataGridView1.UpdateValue(SelectedRowIndex, "Point7_Grade", txtPoint7Grade.Text.ToString)
                    InYear.ExtendedDataGridView1.UpdateValue(SelectedRowIndex, "Point7_Grade_Updated", "Y")
                Catch ex As Exception
                    ErrMsgbox.Show("There was a problem saving the data to the database." & vbNewLine & ex.Message, ex.StackTrace)
                    blnReturn = False
                Finally
                End Try
            Else
                blnReturn = False
            End If

        End If
        If strPoint8Grade <> txtPoint8Grade.Text Then
            'Populate the database connection variables
            Dim dbConnectionString As New DBConnectionString
            Dim strConnectionstring As String = dbConnectionString.DatabaseConnectionString

            If dbConnectionString.ConnectionOK Then
                Try
                    'Open the database connection and save the details
                    Using DBConn As New SqlConnection(strConnectionstring)
                        Using SaveUpdateInYearGrade As New SqlCommand("UPDATE InYearGrade SET Point8_Grade = @Value, Point8_Grade_Updated = 1 WHERE ID = @ID", DBConn)
                            SaveUpdateInYearGrade.Parameters.Add("@ID", SqlDbType.Int)
                            SaveUpdateInYearGrade.Parameters("@ID").Value = ID
                            SaveUpdateInYearGrade.Parameters.Add("@Value", SqlDbType.VarChar)
                            SaveUpdateInYearGrade.Parameters("@Value").Value = txtPoint8Grade.Text
                            SaveUpdateInYearGrade.CommandType = CommandType.Text
                            DBConn.Open()
                            SaveUpdateInYearGrade.ExecuteNonQuery()
                            DBConn.Close()
                        End Using
                    End Using
                    InYear.ExtendedDataGridView1.UpdateValue(SelectedRowIndex, "Point8_Grade", txtPoint8Grade.Text.ToString)
                    InYear.ExtendedDataGridView1.UpdateValue(SelectedRowIndex, "Point8_Grade_Updated", "Y")
                Catch ex As Exception
                    ErrMsgbox.Show("There was a problem saving the data to the database." & vbNewLine & ex.Message, ex.StackTrace)
                    blnReturn = False
                Finally
                End Try
            Else
                blnReturn = False
            End If

        End If
        If strPoint9Grade <> txtPoint9Grade.Text Then
            'Populate the database connection variables
            Dim dbConnectionString As New DBConnectionString
            Dim strConnectionstring As String = dbConnectionString.DatabaseConnectionString

            If dbConnectionString.ConnectionOK Then
                Try
                    'Open the database connection and save the details
                    Using DBConn As New SqlConnection(strConnectionstring)
                        Using SaveUpdateInYearGrade As New SqlCommand("UPDATE InYearGrade SET Point9_Grade = @Value, Point9_Grade_Updated = 1 WHERE ID = @ID", DBConn)
                            SaveUpdateInYearGrade.Parameters.Add("@ID", SqlDbType.Int)
                            SaveUpdateInYearGrade.Parameters("@ID").Value = ID
                            SaveUpdateInYearGrade.Parameters.Add("@Value", SqlDbType.VarChar)
                            SaveUpdateInYearGrade.Parameters("@Value").Value = txtPoint9Grade.Text
                            SaveUpdateInYearGrade.CommandType = CommandType.Text
                            DBConn.Open()
                            SaveUpdateInYearGrade.ExecuteNonQuery()
                            DBConn.Close()
                        End Using
                    End Using
                    InYear.ExtendedDataGridView1.UpdateValue(SelectedRowIndex, "Point9_Grade", txtPoint9Grade.Text.ToString)
                    InYear.ExtendedDataGridView1.UpdateValue(SelectedRowIndex, "Point9_Grade_Updated", "Y")
                Catch ex As Exception
                    ErrMsgbox.Show("There was a problem saving the data to the database." & vbNewLine & ex.Message, ex.StackTrace)
                    blnReturn = False
                Finally
                End Try
            Else
                blnReturn = False
            End If

        End If
        If strPoint10Grade <> txtPoint10Grade.Text Then
            'Populate the database connection variables
            Dim dbConnectionString As New DBConnectionString
            Dim strConnectionstring As String = dbConnectionString.DatabaseConnectionString

            If dbConnectionString.ConnectionOK Then
                Try
                    'Open the database connection and save the details
                    Using DBConn As New SqlConnection(strConnectionstring)
                        Using SaveUpdateInYearGrade As New SqlCommand("UPDATE InYearGrade SET Point10_Grade = @Value, Point10_Grade_Updated = 1 WHERE ID = @ID", DBConn)
                            SaveUpdateInYearGrade.Parameters.Add("@ID", SqlDbType.Int)
                            SaveUpdateInYearGrade.Parameters("@ID").Value = ID
                            SaveUpdateInYearGrade.Parameters.Add("@Value", SqlDbType.VarChar)
                            SaveUpdateInYearGrade.Parameters("@Value").Value = txtPoint10Grade.Text
                            SaveUpdateInYearGrade.CommandType = CommandType.Text
                            DBConn.Open()
                            SaveUpdateInYearGrade.ExecuteNonQuery()
                            DBConn.Close()
                        End Using
                    End Using
                    InYear.ExtendedDataGridView1.UpdateValue(SelectedRowIndex, "Point10_Grade", txtPoint10Grade.Text.ToString)
                    InYear.ExtendedDataGridView1.UpdateValue(SelectedRowIndex, "Point10_Grade_Updated", "Y")
                Catch ex As Exception
                    ErrMsgbox.Show("There was a problem saving the data to the database." & vbNewLine & ex.Message, ex.StackTrace)
                    blnReturn = False
                Finally
                End Try
            Else
                blnReturn = False
            End If

        End If
        If strPoint11Grade <> txtPoint11Grade.Text Then
            'Populate the database connection variables
            Dim dbConnectionString As New DBConnectionString
            Dim strConnectionstring As String = dbConnectionString.DatabaseConnectionString

            If dbConnectionString.ConnectionOK Then
                Try
                    'Open the database connection and save the details
                    Using DBConn As New SqlConnection(strConnectionstring)
                        Using SaveUpdateInYearGrade As New SqlCommand("UPDATE InYearGrade SET Point11_Grade = @Value, Point11_Grade_Updated = 1 WHERE ID = @ID", DBConn)
                            SaveUpdateInYearGrade.Parameters.Add("@ID", SqlDbType.Int)
                            SaveUpdateInYearGrade.Parameters("@ID").Value = ID
                            SaveUpdateInYearGrade.Parameters.Add("@Value", SqlDbType.VarChar)
                            SaveUpdateInYearGrade.Parameters("@Value").Value = txtPoint11Grade.Text
                            SaveUpdateInYearGrade.CommandType = CommandType.Text
                            DBConn.Open()
                            SaveUpdateInYearGrade.ExecuteNonQuery()
                            DBConn.Close()
                        End Using
                    End Using
                    InYear.ExtendedDataGridView1.UpdateValue(SelectedRowIndex, "Point11_Grade", txtPoint11Grade.Text.ToString)
                    InYear.ExtendedDataGridView1.UpdateValue(SelectedRowIndex, "Point11_Grade_Updated", "Y")
                Catch ex As Exception
                    ErrMsgbox.Show("There was a problem saving the data to the database." & vbNewLine & ex.Message, ex.StackTrace)
                    blnReturn = False
                Finally
                End Try
            Else
                blnReturn = False
            End If

        End If
        If strPoint12Grade <> txtPoint12Grade.Text Then
            'Populate the database connection variables
            Dim dbConnectionString As New DBConnectionString
            Dim strConnectionstring As String = dbConnectionString.DatabaseConnectionString

            If dbConnectionString.ConnectionOK Then
                Try
                    'Open the database connection and save the details
                    Using DBConn As New SqlConnection(strConnectionstring)
                        Using SaveUpdateInYearGrade As New SqlCommand("UPDATE InYearGrade SET Point12_Grade = @Value, Point12_Grade_Updated = 1 WHERE ID = @ID", DBConn)
                            SaveUpdateInYearGrade.Parameters.Add("@ID", SqlDbType.Int)
                            SaveUpdateInYearGrade.Parameters("@ID").Value = ID
                            SaveUpdateInYearGrade.Parameters.Add("@Value", SqlDbType.VarChar)
                            SaveUpdateInYearGrade.Parameters("@Value").Value = txtPoint12Grade.Text
                            SaveUpdateInYearGrade.CommandType = CommandType.Text
                            DBConn.Open()
                            SaveUpdateInYearGrade.ExecuteNonQuery()
                            DBConn.Close()
                        End Using
                    End Using
                    InYear.ExtendedDataGridView1.UpdateValue(SelectedRowIndex, "Point12_Grade", txtPoint12Grade.Text.ToString)
                    InYear.ExtendedDataGridView1.UpdateValue(SelectedRowIndex, "Point12_Grade_Updated", "Y")
                Catch ex As Exception
                    ErrMsgbox.Show("There was a problem saving the data to the database." & vbNewLine & ex.Message, ex.StackTrace)
                    blnReturn = False
                Finally
                End Try
            Else
                blnReturn = False
            End If

        End If
        ' Only a False set by a failed or skipped write can get here as False.
        Return blnReturn
    End Function

#End Region

#Region "Save Data and Close Form Code"
    ''' <summary>
    ''' On success, m_DataSaved is set before Close so Details_Closing skips the prompt. On failure
    ''' the form stays open with the user's edits and the error messages already shown.
    ''' </summary>
    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        Try

            If SaveData() Then
                InYear.Enabled = True
                ' This must come before Me.Close(), because Closing reads it at once.
                m_DataSaved = True
                Me.Close()
            Else
                m_DataSaved = False
            End If
        Catch ex As System.Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Reduces DataAction_Update's result to a Boolean. Update_Continue and NoUpdate_Continue give
    ''' True, so an unchanged record also counts as saved and the form can close. Only an actual
    ''' write shows the success message, on InYear's own label, which MainFormTimerDisplay hides
    ''' after four seconds.
    ''' </summary>
    Private Function SaveData() As Boolean

        Dim blnReturn As Boolean = False
        Dim intReturn As Integer = DataAction_Update()

        ' Example: 3 (written) and 4 (nothing to write) both set True, and 1 (failed) falls to the
        ' Else branch.
        If intReturn = Enums.DataAction_Update.Update_Continue Or intReturn = Enums.DataAction_Update.NoUpdate_Continue Then
            blnReturn = True
            If intReturn = Enums.DataAction_Update.Update_Continue Then
                'Set Info label and show
                MainFormTimerDisplay.Interval = 4000
                InYear.lblSaveInfo.Text = "The record was saved successfully"
                InYear.lblSaveInfo.Visible = True
                MainFormTimerDisplay.Enabled = True
            End If
            ' With no rows left in InYear's grid there is nothing to move to or save, so all three
            ' buttons are disabled.
            If InYear.ExtendedDataGridView1.RowCount = 0 Then
                btnBack.Enabled = False
                btnNext.Enabled = False
                btnSave.Enabled = False
            End If
        Else
            blnReturn = False
        End If

        Return blnReturn

    End Function

    'Update the data to the database
    Private Function DataAction_Update() As Integer
        'Validate (refer to functions for each form screen or GradeFunctions if applicable)
        Dim intReturn As Integer = Enums.DataAction_Update.NoUpdate_Continue

        ' The result starts as NoUpdate_Continue, which covers data that is valid but unchanged.
        ' Changed data is written by UpdateData using the form's ID. If any single point fails,
        ' the whole result is NoUpdate_NoContinue even when other points were written, so Back,
        ' Next and Save all stay on the current record.
        If ValidateData() = "" Then
            'Validation passed then update 
            If HasDataChanged() = True Then
                ' UpdateData writes only the boxes that differ from their baselines, so the result
                ' reflects just those points.
                Dim blnUpdated As Boolean = UpdateData(ID)
                intReturn = If(blnUpdated, Enums.DataAction_Update.Update_Continue, Enums.DataAction_Update.NoUpdate_NoContinue)
                ' The same empty-grid check as in SaveData, also applied on the Back and Next
                ' paths.
                If InYear.ExtendedDataGridView1.RowCount = 0 Then
                    btnBack.Enabled = False
                    btnNext.Enabled = False
                    btnSave.Enabled = False
                End If
            Else
                'Do nothing
            End If
        Else
            'Validation failed so just display why
            MsgBox(ValidateData)
            ' Validation failure blocks the save without any database access and keeps the form on
            ' the current record.
            intReturn = Enums.DataAction_Update.NoUpdate_NoContinue
        End If

        'Returns 3 if changes were saved, 4 if there was nothing to update, 1 if validation or saving failed
        Return intReturn
    End Function

#End Region

#Region "Form Timer and Code to display Save Information to the User"

    ''' <summary>
    ''' A one-shot timer for this form's save message. Its Tick disables it and hides lblSaveInfo.
    ''' Back and Next set a four-second interval and enable it after each save.
    ''' </summary>
    Friend WithEvents TimerDisplay As New Timer
    ''' <summary>
    ''' The timer turns itself off first, so the label is hidden once per save and is not shown
    ''' again.
    ''' </summary>
    Private Sub TimerDisplay_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TimerDisplay.Tick
        TimerDisplay.Enabled = False
        lblSaveInfo.Visible = False
    End Sub

#End Region
#Region "Main Form Timer and Code to display Save Information to the User"

    ''' <summary>
    ''' Same pattern as TimerDisplay, but it hides the label on InYear that SaveData shows when Save
    ''' writes changes.
    ''' </summary>
    Friend WithEvents MainFormTimerDisplay As New Timer
    ''' <summary>
    ''' The timer is disabled so the hide runs only once for each message.
    ''' </summary>
    Private Sub MainFormTimerDisplay_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles MainFormTimerDisplay.Tick
        MainFormTimerDisplay.Enabled = False
        InYear.lblSaveInfo.Visible = False
    End Sub

#End Region

End Class
