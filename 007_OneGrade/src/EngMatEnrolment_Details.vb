' Shows the English/Maths enrolment picked in the EngMatEnrolment main grid, with the student's
' learning aim, enrolment grade, mapped grade and a grid of QOE points rows, and lets the user map
' or unmap that enrolment grade. Mapping writes the enrolment grade into one of ten AltGrade
' columns of the EngMatLearningAimProgress row for the learning aim and a chosen grade. Removing
' the mapping clears every such column still holding it. BindData must run first, because it sets
' m_StrLearningAim, which both combo loaders and both save handlers read. SelectedRowIndex ties
' this form to one row of the main grid, and Back/Next move that row and rebind. The two timers
' hide the confirmation labels after a short delay and reload the details.
Imports System.ComponentModel
Imports System.Data.SqlClient

Public Class EngMatEnrolment_Details
    Private m_ExtendedDataGridSelectedValue As Integer = 0
    ''' <summary>
    ''' Row index in the main grid for the record on show, set on load and by Back/Next. It is used
    ''' to read the row's EngMatType and to write the new MappedGrade back into that same row.
    ''' </summary>
    Private SelectedRowIndex As Integer
    Private m_StrLearningAim As String = ""
    Private m_StrEngMatType As String = ""
    ''' <summary>
    ''' One-shot timers: each is enabled after a save or a removal, and its Tick handler disables it
    ''' again on the first tick.
    ''' </summary>
    Friend WithEvents TimerDisplay As New Timer
    Friend WithEvents TimerDisplay2 As New Timer

    Private Sub Enrolment_Details_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            ' SelectedRowIndex has to be captured before BindDataQOE runs, because that method
            ' reads the EngMatType cell through it.
            SelectedRowIndex = EngMatEnrolment.ExtendedDataGridView1.SelectedRowIndex
            m_StrEngMatType = EngMatEnrolment.ExtendedDataGridView1.SelectedCellValue(SelectedRowIndex, "EngMatType").ToString

            BindData()
            BindDataQOE()

        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Fills the header and text boxes from vEngMatEnrolment, using one single-value query per
    ''' field keyed by the main grid's SelectedRecordID. It decides whether the mapping panel and
    ''' the remove button are shown.
    ''' </summary>
    Private Sub BindData()
        Try
            ' The save and remove handlers disable this button, so each rebind turns it back on.
            btnMapGrade.Enabled = True
            ' The mapping panel starts hidden and is shown below only when the record has no
            ' mapped grade yet.
            GroupBox1.Visible = False

            Dim recID As Integer = EngMatEnrolment.ExtendedDataGridView1.SelectedRecordID

            Dim studentname As String = GetSingleSQLStringValue("SELECT ISNULL(StudentRef,'') + ' ' + ISNULL(Forenames,'') + ' ' + ISNULL(Surname,'') FROM vEngMatEnrolment WHERE ID = " & recID.ToString)
            Me.Text = "English / Maths Enrolment Details - " & studentname
            m_StrLearningAim = GetSingleSQLStringValue("SELECT LearningAimRef FROM vEngMatEnrolment WHERE ID = " & recID.ToString)

            Dim curLearningAim As String = GetSingleSQLStringValue("SELECT ISNULL(LearningAimRef,'') + ' - ' + ISNULL(LearningAimRefTitle,'') FROM vEngMatEnrolment WHERE ID = " & recID.ToString)
            txtCurrentLearningAim.Text = curLearningAim

            Dim curEnrolGrade As String = GetSingleSQLStringValue("SELECT ISNULL(EnrolmentGrade,'') FROM vEngMatEnrolment WHERE ID = " & recID.ToString)
            txtEnrolmentGrade.Text = curEnrolGrade

            Dim curMappedGrade As String = GetSingleSQLStringValue("SELECT ISNULL(MappedGrade,'') FROM vEngMatEnrolment WHERE ID = " & recID.ToString)
            txtMappedGrade.Text = curMappedGrade

            ' The grade combo is loaded only in the unmapped case. Binding it also fills the
            ' location combo through its SelectedIndexChanged handler.
            If String.IsNullOrWhiteSpace(curMappedGrade) Then
                GroupBox1.Visible = True
                Load_cboSelectMappedGrade()
            End If

            ' The remove button is hidden when both grades match ignoring case, which includes
            ' both being empty, or when nothing is mapped. For example, enrolment "4" with mapped
            ' "C" shows it, while "c" with "C" hides it.
            If curMappedGrade.ToUpper = curEnrolGrade.ToUpper Then
                btnRemoveMapping.Visible = False
            Else
                If Len(curMappedGrade) = 0 Then
                    btnRemoveMapping.Visible = False
                Else
                    btnRemoveMapping.Visible = True
                End If
            End If

        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Toggling the box rebinds the QOE grid with or without the academic-year filter.
    ''' </summary>
    Private Sub chkShowAllQOE_CheckedChanged(sender As Object, e As EventArgs) Handles chkShowAllQOE.CheckedChanged
        BindDataQOE()
    End Sub

    ''' <summary>
    ''' Looks up the student behind the enrolment through EngMatStudentID, then that student's
    ''' StudentRef and AcademicYearID. It then binds vEngMatQOEPoints rows for the same student and
    ''' EngMatType.
    ''' </summary>
    Private Sub BindDataQOE()
        Try
            Dim recID As Integer = EngMatEnrolment.ExtendedDataGridView1.SelectedRecordID

            ' The query result is a string converted to Integer here, so a non-numeric or empty
            ' result throws and is reported by the Catch below.
            Dim studentID As Integer = GetSingleSQLStringValue("SELECT EngMatStudentID FROM EngMatEnrolment WHERE ID = " & recID.ToString)
            Dim studentRef As String = GetSingleSQLStringValue("SELECT ISNULL(StudentRef,'') FROM vEngMatStudent WHERE ID = " & studentID.ToString)
            Dim openAcadYear As String = GetSingleSQLStringValue("SELECT ISNULL(AcademicYearID,'') FROM vEngMatStudent WHERE ID = " & studentID.ToString)
            ' EngMatType is re-read on every call because Back/Next change SelectedRowIndex.
            m_StrEngMatType = EngMatEnrolment.ExtendedDataGridView1.SelectedCellValue(SelectedRowIndex, "EngMatType").ToString


            Dim mySpecification As New DataSourceColumnSpecification
            ' When checked, the filter covers all academic years, and otherwise only the student's
            ' AcademicYearID. Quotes are doubled so a value such as O'Neil stays one literal
            ' (O''Neil) inside the clause.
            If chkShowAllQOE.Checked = True Then
                ExtendedDataGridView2.WhereClause = " StudentRef = '" & Replace(studentRef, "'", "''") & "' AND EngMatType = '" & Replace(m_StrEngMatType, "'", "''") & "'"
            Else
                ExtendedDataGridView2.WhereClause = " StudentRef = '" & Replace(studentRef, "'", "''") & "' AND AcademicYearID = '" & Replace(openAcadYear, "'", "''") & "' AND EngMatType = '" & Replace(m_StrEngMatType, "'", "''") & "'"
            End If

            ' The grid's source, columns, look and sort are all assigned here, and BindGrid is
            ' called last with these settings and the WhereClause above.
            ExtendedDataGridView2.DataSource = "vEngMatQOEPoints"
            ExtendedDataGridView2.ParentGridForm = Me
            ExtendedDataGridView2.ColorCells = False
            ExtendedDataGridView2.HeaderFontSize = 6.5D
            ExtendedDataGridView2.ShowFooter = False
            ExtendedDataGridView2.BorderStyle = BorderStyle.None
            ExtendedDataGridView2.ColumnArrayList = mySpecification.vEngMatQOEPointsColumnList
            ExtendedDataGridView2.DefaultSortOrder = "AcademicYearID DESC, EngMatType ASC"
            ExtendedDataGridView2.BindGrid()

        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Fills the grade combo with every grade of the current learning aim. The value is the Grade,
    ''' and the text is the grade with its points in brackets, e.g. "C (45)".
    ''' </summary>
    Private Sub Load_cboSelectMappedGrade()

        Dim DBNewConnectionString As New DBConnectionString
        Dim connetionString As String = DBNewConnectionString.DatabaseConnectionString
        ' When the connection check fails, the method returns without touching the combo.
        If DBNewConnectionString.ConnectionOK = False Then Exit Sub

        Try
            ' Which points column is shown depends on the SystemSettingFlag row with ID 22. A
            ' Value of 1 selects CappedPoints_from1920, and any other value selects CappedPoints.
            Dim sql As String = "SELECT Grade, ISNULL(Grade,'') + ' (' + (CASE WHEN (SELECT [Value] FROM SystemSettingFlag WHERE ID = 22) = 1 THEN CAST(CappedPoints_from1920 AS VARCHAR) ELSE CAST(CappedPoints AS VARCHAR) END) + ')' AS GradeDescription FROM EngMatLearningAimProgress WHERE LearningAimRef = @LearningAimRef"

            Using connection As New SqlConnection(connetionString)
                connection.Open()
                Using command As New SqlCommand(sql, connection)
                    command.Parameters.Add("@LearningAimRef", SqlDbType.VarChar)
                    ' If m_StrLearningAim is Nothing, an empty string is sent, which matches no
                    ' ordinary LearningAimRef.
                    command.Parameters("@LearningAimRef").Value = If(m_StrLearningAim, "")
                    Dim reader As SqlDataReader = command.ExecuteReader()
                    Dim mapGrade As New DataTable
                    mapGrade.Load(reader)

                    ' ValueMember and DisplayMember are set before DataSource. When binding
                    ' selects the first row and raises SelectedIndexChanged, SelectedValue is then
                    ' already the Grade string that Load_cboAltGradeSaveLocation needs.
                    cboSelectMappedGrade.ValueMember = "Grade"
                    cboSelectMappedGrade.DisplayMember = "GradeDescription"
                    cboSelectMappedGrade.DataSource = mapGrade

                End Using
            End Using

        Catch ex As Exception
            ErrMsgbox.Show("There was a problem connecting to the SQL Server Database." & vbCrLf & ex.Message, ex.StackTrace)
        Finally
        End Try
    End Sub


    ''' <summary>
    ''' Each grade chosen reloads the list of AltGrade slots for that grade.
    ''' </summary>
    Private Sub cboSelectMappedGrade_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboSelectMappedGrade.SelectedIndexChanged
        Load_cboAltGradeSaveLocation()
    End Sub

    ''' <summary>
    ''' Builds ten choices, one for each AltGrade1 to AltGrade10 column of the progress row matching
    ''' the learning aim and the selected grade. The value is the column name, and the text shows
    ''' the slot's current content.
    ''' </summary>
    Private Sub Load_cboAltGradeSaveLocation()

        Dim DBNewConnectionString As New DBConnectionString
        Dim connetionString As String = DBNewConnectionString.DatabaseConnectionString
        If DBNewConnectionString.ConnectionOK = False Then Exit Sub

        Try

            ' When a slot is NULL, concatenating it gives NULL, so ISNULL falls back to " -
            ' [available]". AltGrade3 = 'B' reads "Alternative Grade 03 - mapped to grade (B)".
            ' The zero-padded numbers make the ORDER BY put 10 after 09. If no progress row
            ' matches, the list comes back empty.
            Dim sql As String = "  SELECT 'AltGrade1' AS AltGrade, 'Alternative Grade 01 ' + ISNULL('- mapped to grade (' + AltGrade1 + ')' ,' - [available]') AS AltGradeDescription
                                            FROM EngMatLearningAimProgress 
                                            WHERE LearningAimRef = @LearningAimRef AND Grade = @Grade
                                            UNION 
                                            SELECT 'AltGrade2', 'Alternative Grade 02 ' + ISNULL('- mapped to grade (' + AltGrade2 + ')' ,' - [available]')
                                            FROM EngMatLearningAimProgress 
                                            WHERE LearningAimRef = @LearningAimRef AND Grade = @Grade
                                            UNION 
                                            SELECT 'AltGrade3', 'Alternative Grade 03 ' + ISNULL('- mapped to grade (' + AltGrade3 + ')' ,' - [available]')
                                            FROM EngMatLearningAimProgress 
                                            WHERE LearningAimRef = @LearningAimRef AND Grade = @Grade
                                            UNION 
                                            SELECT 'AltGrade4', 'Alternative Grade 04 ' + ISNULL('- mapped to grade (' + AltGrade4 + ')' ,' - [available]')
                                            FROM EngMatLearningAimProgress 
                                            WHERE LearningAimRef = @LearningAimRef AND Grade = @Grade
                                            UNION 
                                            SELECT 'AltGrade5', 'Alternative Grade 05 ' + ISNULL('- mapped to grade (' + AltGrade5 + ')' ,' - [available]')
                                            FROM EngMatLearningAimProgress 
                                            WHERE LearningAimRef = @LearningAimRef AND Grade = @Grade
                                            UNION 
                                            SELECT 'AltGrade6', 'Alternative Grade 06 ' + ISNULL('- mapped to grade (' + AltGrade6 + ')' ,' - [available]')
                                            FROM EngMatLearningAimProgress 
                                            WHERE LearningAimRef = @LearningAimRef AND Grade = @Grade
                                            UNION 
                                            SELECT 'AltGrade7', 'Alternative Grade 07 ' + ISNULL('- mapped to grade (' + AltGrade7 + ')' ,' - [available]')
                                            FROM EngMatLearningAimProgress 
                                            WHERE LearningAimRef = @LearningAimRef AND Grade = @Grade
                                            UNION 
                                            SELECT 'AltGrade8', 'Alternative Grade 08 ' + ISNULL('- mapped to grade (' + AltGrade8 + ')' ,' - [available]')
                                            FROM EngMatLearningAimProgress 
                                            WHERE LearningAimRef = @LearningAimRef AND Grade = @Grade
                                            UNION 
                                            SELECT 'AltGrade9', 'Alternative Grade 09 ' + ISNULL('- mapped to grade (' + AltGrade9 + ')' ,' - [available]')
                                            FROM EngMatLearningAimProgress 
                                            WHERE LearningAimRef = @LearningAimRef AND Grade = @Grade
                                            UNION 
                                            SELECT 'AltGrade10', 'Alternative Grade 10 ' + ISNULL('- mapped to grade (' + AltGrade10 + ')' ,' - [available]')
                                            FROM EngMatLearningAimProgress 
                                            WHERE LearningAimRef = @LearningAimRef AND Grade = @Grade
                                            ORDER BY AltGradeDescription
                                        "
            ' Relies on ValueMember being set on the grade combo before its DataSource, so this
            ' yields the Grade text.
            Dim selectedGrade As String = cboSelectMappedGrade.SelectedValue.ToString

            Using connection As New SqlConnection(connetionString)
                connection.Open()
                Using command As New SqlCommand(sql, connection)
                    command.Parameters.Add("@LearningAimRef", SqlDbType.VarChar)
                    command.Parameters("@LearningAimRef").Value = If(m_StrLearningAim, "")
                    command.Parameters.Add("@Grade", SqlDbType.VarChar)
                    command.Parameters("@Grade").Value = selectedGrade
                    Dim reader As SqlDataReader = command.ExecuteReader()
                    Dim mapGrade As New DataTable
                    mapGrade.Load(reader)

                    ' Same order as the grade combo: the members are set first, then DataSource.
                    cboAltGradeSaveLocation.ValueMember = "AltGrade"
                    cboAltGradeSaveLocation.DisplayMember = "AltGradeDescription"
                    cboAltGradeSaveLocation.DataSource = mapGrade

                End Using
            End Using

        Catch ex As Exception
            ErrMsgbox.Show("There was a problem connecting to the SQL Server Database." & vbCrLf & ex.Message, ex.StackTrace)
        Finally
        End Try
    End Sub


    ''' <summary>
    ''' Writes the enrolment grade into the chosen AltGrade column of the chosen grade's progress
    ''' row, after the user confirms.
    ''' </summary>
    Private Sub btnMapGrade_Click(sender As Object, e As EventArgs) Handles btnMapGrade.Click
        ' Both combos must have items and selections; otherwise the click does nothing.
        If cboSelectMappedGrade.Items.Count <= 0 Then Exit Sub
        If cboAltGradeSaveLocation.Items.Count <= 0 Then Exit Sub
        If IsNothing(cboSelectMappedGrade.SelectedValue) Then Exit Sub
        If IsNothing(cboAltGradeSaveLocation.SelectedValue) Then Exit Sub

        If MsgBox("Are you sure you wish to map the Enrolment grade?", CType(MsgBoxStyle.Question + MsgBoxStyle.YesNo, MsgBoxStyle)) <> MsgBoxResult.Yes Then
            Exit Sub
        End If

        Dim DBNewConnectionString As New DBConnectionString
        Dim connetionString As String = DBNewConnectionString.DatabaseConnectionString
        If DBNewConnectionString.ConnectionOK = False Then Exit Sub

        Try

            Using sqlConn As New SqlConnection(connetionString)
                ' The column to set comes from the location combo value, one of AltGrade1 to
                ' AltGrade10 from the query above, because a column name cannot be passed as a
                ' parameter. A slot already showing a mapping is overwritten. Example: enrolment
                ' "4", grade "C", slot AltGrade2 sets AltGrade2 = '4' on the (aim, 'C') row.
                Using myUpdateCommand As New SqlCommand("UPDATE EngMatLearningAimProgress SET " & cboAltGradeSaveLocation.SelectedValue.ToString & " = @EnrolmentGrade WHERE LearningAimRef = @LearningAimRef AND Grade = @MappedGrade", sqlConn)
                    myUpdateCommand.Parameters.Add("@EnrolmentGrade", SqlDbType.VarChar)
                    myUpdateCommand.Parameters("@EnrolmentGrade").Value = txtEnrolmentGrade.Text.ToString
                    myUpdateCommand.Parameters.Add("@LearningAimRef", SqlDbType.VarChar)
                    myUpdateCommand.Parameters("@LearningAimRef").Value = m_StrLearningAim.ToString
                    myUpdateCommand.Parameters.Add("@MappedGrade", SqlDbType.VarChar)
                    myUpdateCommand.Parameters("@MappedGrade").Value = cboSelectMappedGrade.SelectedValue.ToString
                    myUpdateCommand.CommandType = CommandType.Text
                    sqlConn.Open()
                    myUpdateCommand.ExecuteNonQuery()
                    sqlConn.Close()
                End Using
            End Using

            ' The confirmation stays for 2.5 seconds. TimerDisplay_Tick then hides it and rebinds,
            ' which picks up the new mapped grade.
            TimerDisplay.Interval = 2500
            lblSaveInfo.Text = "The Grade Mapping was saved successfully." & vbCrLf & "You may need to refresh the main screen to see all changes."
            lblSaveInfo.Visible = True
            TimerDisplay.Enabled = True

            ' Blocks a second save until the rebind after the tick enables the button again.
            btnMapGrade.Enabled = False
            ' Writes the chosen grade into the main grid's MappedGrade cell for this row, so the
            ' list shows it without a full reload.
            EngMatEnrolment.ExtendedDataGridView1.UpdateValue(SelectedRowIndex, "MappedGrade", cboSelectMappedGrade.SelectedValue.ToString)


        Catch ex As Exception
            ErrMsgbox.Show("There was a problem saving the data to the database." & vbCrLf & ex.Message, ex.StackTrace)
        Finally
        End Try

    End Sub

    ''' <summary>
    ''' Clears the enrolment grade from every AltGrade column that holds it on the progress row for
    ''' the learning aim and the current mapped grade. Slots holding other grades are left as they
    ''' are.
    ''' </summary>
    Private Sub btnRemoveMapping_Click(sender As Object, e As EventArgs) Handles btnRemoveMapping.Click
        ' With no mapped grade there is nothing to remove, so the handler returns before asking.
        If String.IsNullOrWhiteSpace(txtMappedGrade.Text.ToString) = True Then Exit Sub
        If MsgBox("Are you sure you wish to remove the mapping to the Enrolment grade?", CType(MsgBoxStyle.Question + MsgBoxStyle.YesNo, MsgBoxStyle)) <> MsgBoxResult.Yes Then
            Exit Sub
        End If

        Dim DBNewConnectionString As New DBConnectionString
        Dim connetionString As String = DBNewConnectionString.DatabaseConnectionString
        If DBNewConnectionString.ConnectionOK = False Then Exit Sub

        Try

            Using sqlConn As New SqlConnection(connetionString)
                ' Ten separate UPDATEs run in one batch, one per AltGrade column. Each only nulls
                ' its column when that column equals @EnrolmentGrade, so the same grade in several
                ' slots is cleared from all of them.
                Using myUpdateCommand As New SqlCommand("
                                    UPDATE EngMatLearningAimProgress SET AltGrade1 = NULL WHERE LearningAimRef = @LearningAimRef AND Grade = @MappedGrade AND AltGrade1 = @EnrolmentGrade
                                    UPDATE EngMatLearningAimProgress SET AltGrade2 = NULL WHERE LearningAimRef = @LearningAimRef AND Grade = @MappedGrade AND AltGrade2 = @EnrolmentGrade
                                    UPDATE EngMatLearningAimProgress SET AltGrade3 = NULL WHERE LearningAimRef = @LearningAimRef AND Grade = @MappedGrade AND AltGrade3 = @EnrolmentGrade
                                    UPDATE EngMatLearningAimProgress SET AltGrade4 = NULL WHERE LearningAimRef = @LearningAimRef AND Grade = @MappedGrade AND AltGrade4 = @EnrolmentGrade
                                    UPDATE EngMatLearningAimProgress SET AltGrade5 = NULL WHERE LearningAimRef = @LearningAimRef AND Grade = @MappedGrade AND AltGrade5 = @EnrolmentGrade
                                    UPDATE EngMatLearningAimProgress SET AltGrade6 = NULL WHERE LearningAimRef = @LearningAimRef AND Grade = @MappedGrade AND AltGrade6 = @EnrolmentGrade
                                    UPDATE EngMatLearningAimProgress SET AltGrade7 = NULL WHERE LearningAimRef = @LearningAimRef AND Grade = @MappedGrade AND AltGrade7 = @EnrolmentGrade
                                    UPDATE EngMatLearningAimProgress SET AltGrade8 = NULL WHERE LearningAimRef = @LearningAimRef AND Grade = @MappedGrade AND AltGrade8 = @EnrolmentGrade
                                    UPDATE EngMatLearningAimProgress SET AltGrade9 = NULL WHERE LearningAimRef = @LearningAimRef AND Grade = @MappedGrade AND AltGrade9 = @EnrolmentGrade
                                    UPDATE EngMatLearningAimProgress SET AltGrade10 = NULL WHERE LearningAimRef = @LearningAimRef AND Grade = @MappedGrade AND AltGrade10 = @EnrolmentGrade
                                                        ", sqlConn)
                    myUpdateCommand.Parameters.Add("@EnrolmentGrade", SqlDbType.VarChar)
                    myUpdateCommand.Parameters("@EnrolmentGrade").Value = txtEnrolmentGrade.Text.ToString
                    myUpdateCommand.Parameters.Add("@LearningAimRef", SqlDbType.VarChar)
                    myUpdateCommand.Parameters("@LearningAimRef").Value = m_StrLearningAim.ToString
                    myUpdateCommand.Parameters.Add("@MappedGrade", SqlDbType.VarChar)
                    myUpdateCommand.Parameters("@MappedGrade").Value = txtMappedGrade.Text.ToString
                    myUpdateCommand.CommandType = CommandType.Text
                    sqlConn.Open()
                    myUpdateCommand.ExecuteNonQuery()
                    sqlConn.Close()
                End Using
            End Using

            ' The label disappears after 2.5 seconds, when TimerDisplay2_Tick reloads the details
            ' and shows the mapping panel again if the mapped grade is now empty.
            TimerDisplay2.Interval = 2500
            lblRemoveMappingInfo.Text = "The Grade Mapping was removed successfully.  You may need to refresh the main screen to see all changes."

            lblRemoveMappingInfo.Visible = True
            TimerDisplay2.Enabled = True

            btnMapGrade.Enabled = False
            ' Blanks MappedGrade in the main grid row to match the database change.
            EngMatEnrolment.ExtendedDataGridView1.UpdateValue(SelectedRowIndex, "MappedGrade", "")

        Catch ex As Exception
            ErrMsgbox.Show("There was a problem saving the data to the database." & vbCrLf & ex.Message, ex.StackTrace)
        Finally
        End Try

    End Sub

    ''' <summary>
    ''' Re-enables the EngMatEnrolment form before closing.
    ''' </summary>
    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Try
            EngMatEnrolment.Enabled = True
            Me.Close()
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Closing by any route, including the title bar, re-enables the EngMatEnrolment form too.
    ''' </summary>
    Private Sub EngMatEnrolment_Details_Closing(ByVal sender As Object, ByVal e As CancelEventArgs) Handles Me.Closing
        Try
            EngMatEnrolment.Enabled = True
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' On the primary screen, as judged by the screen holding Main.TabControl1, the form is kept at
    ''' least 30 px from the left and 45 px from the top. For example, (10, 100) becomes (30, 100).
    ''' </summary>
    Private Sub EngMatEnrolment_Details_Move(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Move
        Try
            Dim currentScreen = Screen.FromControl(Main.TabControl1)
            If currentScreen.Primary Then
                Dim x = Me.Location.X
                Dim y = Me.Location.Y
                If x < 30 Then
                    x = 30
                End If
                If y < 45 Then
                    y = 45
                End If
                ' Setting Location raises Move again, but the point is already within bounds, so
                ' the second pass changes nothing.
                Me.Location = New Point(x, y)
            End If
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try

    End Sub

    ''' <summary>
    ''' Moves the main grid's selection back one record, then refreshes SelectedRowIndex before
    ''' rebinding, because BindDataQOE reads it.
    ''' </summary>
    Private Sub btnBack_Click(sender As Object, e As EventArgs) Handles btnBack.Click
        Try
            EngMatEnrolment.ExtendedDataGridView1.MoveBackRecord(True)
            SelectedRowIndex = EngMatEnrolment.ExtendedDataGridView1.SelectedRowIndex

            BindData()
            BindDataQOE()

            ' Clears the text shown in both combos after the rebind.
            cboSelectMappedGrade.Text = ""
            cboAltGradeSaveLocation.Text = ""

        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try

    End Sub

    ''' <summary>
    ''' Same sequence as Back, one record forward.
    ''' </summary>
    Private Sub btnNext_Click(sender As Object, e As EventArgs) Handles btnNext.Click
        Try
            EngMatEnrolment.ExtendedDataGridView1.MoveNextRecord(True)
            SelectedRowIndex = EngMatEnrolment.ExtendedDataGridView1.SelectedRowIndex

            BindData()
            BindDataQOE()

            cboSelectMappedGrade.Text = ""
            cboAltGradeSaveLocation.Text = ""

        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try

    End Sub

    ''' <summary>
    ''' Disabling the timer first makes the tick one-shot. BindData then shows the mapping panel
    ''' again only if the reloaded mapped grade is empty.
    ''' </summary>
    Private Sub TimerDisplay_Tick(sender As Object, e As EventArgs) Handles TimerDisplay.Tick
        Try
            TimerDisplay.Enabled = False
            lblSaveInfo.Visible = False
            GroupBox1.Visible = False

            BindData()

        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' BindData hides the panel at its start and sets its visibility again from the reloaded mapped
    ''' grade, so that value decides what stays on screen.
    ''' </summary>
    Private Sub TimerDisplay2_Tick(sender As Object, e As EventArgs) Handles TimerDisplay2.Tick
        Try
            TimerDisplay2.Enabled = False
            lblRemoveMappingInfo.Visible = False
            GroupBox1.Visible = True

            BindData()

        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub
End Class
