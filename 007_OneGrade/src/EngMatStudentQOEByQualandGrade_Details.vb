' Shows the details for one row selected in the main form's grid: the learning aim and its entry
' grade, any mapped grade, and a grid of matching student entries. It also lets the user write the
' entry grade into one of ten alternative-grade columns on another grade's row, or clear it again.
' Load, Back and Next each take the main grid's selected row index first, then call BindData to
' fill the text boxes and mapping controls, then BindQOEDetailsGrid to bind the lower grid.
' Picking a target grade reloads the list of alternative-grade slots. Saving or removing updates
' EngMatLearningAimBase, writes the new value into the main grid row, and starts a timer that
' hides the message and rebinds after 2.5 seconds.
Option Explicit On
Option Strict On
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports System.Windows.Forms.DataVisualization.Charting

Public Class EngMatStudentQOEByQualandGrade_Details

    Private m_ExtendedDataGridSelectedValue As Integer = 0
    ''' <summary>
    ''' Row index in the main form's grid, captured on load and after Back/Next. Every read of the
    ''' main grid and every UpdateValue call uses it, so it must be refreshed before BindData runs.
    ''' </summary>
    Private SelectedRowIndex As Integer
    Private m_StrLearningAim As String = ""

    ''' <summary>
    ''' The order matters: the row index must come first, and BindData must set m_StrLearningAim
    ''' before BindQOEDetailsGrid builds its filter from it.
    ''' </summary>
    Private Sub Details_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            SelectedRowIndex = EngMatStudentQOEByQualandGrade.ExtendedDataGridView1.SelectedRowIndex

            BindData()

            BindQOEDetailsGrid()

        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Reads the aim, title and entry grade from the selected main-grid row, then looks up any
    ''' mapped grade. That result decides whether the mapping group and the remove button are shown.
    ''' It also re-enables btnMapGrade, which the save handlers disable.
    ''' </summary>
    Private Sub BindData()
        Try
            'Enable Grade Mapping Button
            btnMapGrade.Enabled = True

            ' Hidden first, so it is shown again only when the lookup below finds no mapped grade.
            GroupBox1.Visible = False

            'Get the currently selected record LearningAim
            m_StrLearningAim = EngMatStudentQOEByQualandGrade.ExtendedDataGridView1.SelectedCellValue(SelectedRowIndex, "EntryLearningAimRef")

            Dim StrLAtitle As String = EngMatStudentQOEByQualandGrade.ExtendedDataGridView1.SelectedCellValue(SelectedRowIndex, "Title")

            'Set the Main Form's Text to display the Enrolment LearningAimRef that is currently displayed
            Me.Text = "English / Maths Student QOE Details - " & m_StrLearningAim & " " & StrLAtitle

            txtCurrentLearningAim.Text = m_StrLearningAim & " " & StrLAtitle

            'Get the Entry Grade value
            Dim StrEntryGrade As String = EngMatStudentQOEByQualandGrade.ExtendedDataGridView1.SelectedCellValue(SelectedRowIndex, "Grade")
            txtGrade.Text = StrEntryGrade

            'Check if the Entry Grade has been mapped to an alternative grade.
            Dim StrMappedGrade As String = SQLData.GetSingleSQLStringValue("SELECT MappedGrade FROM vEngMatLearningAimBase_AllGrades WHERE LearningAimRef = '" & Replace(m_StrLearningAim, "'", "''") & "' AND Grade = '" & Replace(StrEntryGrade, "'", "''") & "'")

            ' btnRemoveMapping later passes this text as @MappedGrade, so it must hold the grade
            ' whose row carries the mapping.
            txtMappedGrade.Text = StrMappedGrade

            'Only if the EntryGrade is not mapped to an alternative grade then show the grade mapping controls
            If String.IsNullOrWhiteSpace(StrMappedGrade) Then

                'Show the mapping Controls
                GroupBox1.Visible = True

                'Load cboSelectMappedGrade
                Load_cboSelectMappedGrade()

            End If

            'Only show the remove mapping button if there is a mapped grade and the mapped grade is not the same as the Enrolment grade
            If StrMappedGrade.ToUpper = StrEntryGrade.ToUpper Then

                ' The comparison ignores case, so an entry grade of "c" and a mapped grade of "C"
                ' count as the same, and the remove button stays hidden.
                btnRemoveMapping.Visible = False

            Else

                If Len(StrMappedGrade) = 0 Then

                    ' The grades differ but nothing is mapped, so there is nothing to remove.
                    btnRemoveMapping.Visible = False

                Else

                    ' A real mapping exists, e.g. entry "4" mapped to "5", so removal is offered.
                    ' The mapping group stays hidden in this case.
                    btnRemoveMapping.Visible = True

                End If

            End If

        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try

    End Sub

    ''' <summary>
    ''' Points the lower grid at the vEngMatStudentEntryLearningAim view with its column list, then
    ''' filters it to rows for this aim and the selected row's academic year.
    ''' </summary>
    Private Sub BindQOEDetailsGrid()

        Dim dsc As DataSourceColumnSpecification = New DataSourceColumnSpecification()

        ExtendedDataGridView1.DataSource = "vEngMatStudentEntryLearningAim"
        ExtendedDataGridView1.ColumnArrayList = dsc.vEngMatStudentEntryLearningAim_ByQualDetailsColumnList

        'Get the currently selected record ID
        Dim LngID As Integer = EngMatStudentQOEByQualandGrade.ExtendedDataGridView1.SelectedRecordID

        ' When the main grid reports no selected record (ID 0 or less), the grid is configured but
        ' BindGrid is not called.
        If LngID > 0 Then

            ' Held as a string because the value is compared as a quoted literal in the filter
            ' below.
            Dim IntAcademicYearID As String = ""

            IntAcademicYearID = EngMatStudentQOEByQualandGrade.ExtendedDataGridView1.SelectedCellValue(SelectedRowIndex, "AcademicYearID")

            ' Single quotes are doubled in both values so that neither can end the SQL string
            ' literal early.
            ExtendedDataGridView1.WhereClause = "EntryLearningAimRef = '" & Replace(m_StrLearningAim, "'", "''") & "' AND AcademicYearID = '" & Replace(IntAcademicYearID, "'", "''") & "'"

            ExtendedDataGridView1.BindGrid()

        End If

    End Sub

    ''' <summary>
    ''' Fills the target-grade combo with every grade row for this aim, shown as "Grade (points)",
    ''' e.g. "B (40)". SystemSettingFlag ID 22 picks the points column: a value of 1 uses
    ''' CappedPoints_from1920, and anything else uses CappedPoints.
    ''' </summary>
    Private Sub Load_cboSelectMappedGrade()

        ' Create Connection to Database
        Dim dbConnectionString As New DBConnectionString
        Dim cs As String = dbConnectionString.DatabaseConnectionString
        ' If the connection check fails, the combo is left as it was and no message is shown.
        If dbConnectionString.ConnectionOK Then

            Try

                Dim StrSQL As String = "SELECT Grade, ISNULL(Grade,'') + ' (' + (CASE WHEN (SELECT [Value] FROM SystemSettingFlag WHERE ID = 22) = 1 THEN CAST(CappedPoints_from1920 AS VARCHAR) ELSE CAST(CappedPoints AS VARCHAR) END) + ')' AS GradeDescription FROM EngMatLearningAimBase WHERE LearningAimRef = @LearningAimRef"

                Using con As New SqlConnection(cs)
                    con.Open()
                    Using cmd As New SqlCommand(StrSQL, con)
                        cmd.Parameters.Add("@LearningAimRef", SqlDbType.VarChar)
                        ' An empty string is passed when the aim field is Nothing, so the
                        ' parameter is never null.
                        cmd.Parameters("@LearningAimRef").Value = If(m_StrLearningAim, "")
                        Dim myReader As SqlDataReader = cmd.ExecuteReader()
                        Dim table As DataTable = New DataTable()
                        table.Load(myReader)
                        cboSelectMappedGrade.ValueMember = "Grade"
                        cboSelectMappedGrade.DisplayMember = "GradeDescription"
                        ' DataSource is assigned last, so the value and display members are
                        ' already set when the combo selects its first row. That selection raises
                        ' SelectedIndexChanged, which loads the slot list.
                        cboSelectMappedGrade.DataSource = table
                    End Using
                End Using

            Catch ex As System.Exception
                ErrMsgbox.Show("There was a problem connecting to the SQL Server Database." & vbNewLine & ex.Message, ex.StackTrace)
            Finally

            End Try

        End If

    End Sub

    ''' <summary>
    ''' Each change of target grade rebuilds the slot list for the newly chosen grade's row.
    ''' </summary>
    Private Sub cboSelectMappedGrade_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboSelectMappedGrade.SelectedIndexChanged

        Load_cboAltGradeSaveLocation()

    End Sub

    ''' <summary>
    ''' Returns ten rows, AltGrade1 to AltGrade10, for the row matching the aim and the chosen
    ''' grade. Each description shows what the slot holds, e.g. "Alternative Grade 03 - mapped to
    ''' grade (D)", or "[available]" when the column is NULL. Sorting by description keeps 10 after
    ''' 09 thanks to the two-digit numbers. If no row matches, the list is empty.
    ''' </summary>
    Private Sub Load_cboAltGradeSaveLocation()

        ' Create Connection to Database
        Dim dbConnectionString As New DBConnectionString
        Dim cs As String = dbConnectionString.DatabaseConnectionString
        If dbConnectionString.ConnectionOK Then

            Try

                Dim StrSQL As String = "  SELECT 'AltGrade1' AS AltGrade, 'Alternative Grade 01 ' + ISNULL('- mapped to grade (' + AltGrade1 + ')' ,' - [available]') AS AltGradeDescription
                                            FROM EngMatLearningAimBase
                                            WHERE LearningAimRef = @LearningAimRef AND Grade = @Grade
                                            UNION 
                                            SELECT 'AltGrade2', 'Alternative Grade 02 ' + ISNULL('- mapped to grade (' + AltGrade2 + ')' ,' - [available]')
                                            FROM EngMatLearningAimBase 
                                            WHERE LearningAimRef = @LearningAimRef AND Grade = @Grade
                                            UNION 
                                            SELECT 'AltGrade3', 'Alternative Grade 03 ' + ISNULL('- mapped to grade (' + AltGrade3 + ')' ,' - [available]')
                                            FROM EngMatLearningAimBase 
                                            WHERE LearningAimRef = @LearningAimRef AND Grade = @Grade
                                            UNION 
                                            SELECT 'AltGrade4', 'Alternative Grade 04 ' + ISNULL('- mapped to grade (' + AltGrade4 + ')' ,' - [available]')
                                            FROM EngMatLearningAimBase 
                                            WHERE LearningAimRef = @LearningAimRef AND Grade = @Grade
                                            UNION 
                                            SELECT 'AltGrade5', 'Alternative Grade 05 ' + ISNULL('- mapped to grade (' + AltGrade5 + ')' ,' - [available]')
                                            FROM EngMatLearningAimBase 
                                            WHERE LearningAimRef = @LearningAimRef AND Grade = @Grade
                                            UNION 
                                            SELECT 'AltGrade6', 'Alternative Grade 06 ' + ISNULL('- mapped to grade (' + AltGrade6 + ')' ,' - [available]')
                                            FROM EngMatLearningAimBase 
                                            WHERE LearningAimRef = @LearningAimRef AND Grade = @Grade
                                            UNION 
                                            SELECT 'AltGrade7', 'Alternative Grade 07 ' + ISNULL('- mapped to grade (' + AltGrade7 + ')' ,' - [available]')
                                            FROM EngMatLearningAimBase 
                                            WHERE LearningAimRef = @LearningAimRef AND Grade = @Grade
                                            UNION 
                                            SELECT 'AltGrade8', 'Alternative Grade 08 ' + ISNULL('- mapped to grade (' + AltGrade8 + ')' ,' - [available]')
                                            FROM EngMatLearningAimBase 
                                            WHERE LearningAimRef = @LearningAimRef AND Grade = @Grade
                                            UNION 
                                            SELECT 'AltGrade9', 'Alternative Grade 09 ' + ISNULL('- mapped to grade (' + AltGrade9 + ')' ,' - [available]')
                                            FROM EngMatLearningAimBase 
                                            WHERE LearningAimRef = @LearningAimRef AND Grade = @Grade
                                            UNION 
                                            SELECT 'AltGrade10', 'Alternative Grade 10 ' + ISNULL('- mapped to grade (' + AltGrade10 + ')' ,' - [available]')
                                            FROM EngMatLearningAimBase 
                                            WHERE LearningAimRef = @LearningAimRef AND Grade = @Grade
                                            ORDER BY AltGradeDescription
                                        "

                Using con As New SqlConnection(cs)
                    con.Open()
                    Using cmd As New SqlCommand(StrSQL, con)

                        cmd.Parameters.Add("@LearningAimRef", SqlDbType.VarChar)
                        cmd.Parameters("@LearningAimRef").Value = If(m_StrLearningAim, "")

                        cmd.Parameters.Add("@Grade", SqlDbType.VarChar)
                        ' The grade combo's current value selects the row; if it has no selection,
                        ' the resulting exception is caught and shown below.
                        cmd.Parameters("@Grade").Value = cboSelectMappedGrade.SelectedValue.ToString()

                        Dim myReader As SqlDataReader = cmd.ExecuteReader()
                        Dim table As DataTable = New DataTable()
                        table.Load(myReader)
                        cboAltGradeSaveLocation.ValueMember = "AltGrade"
                        cboAltGradeSaveLocation.DisplayMember = "AltGradeDescription"
                        cboAltGradeSaveLocation.DataSource = table

                    End Using
                End Using

            Catch ex As System.Exception
                ErrMsgbox.Show("There was a problem connecting to the SQL Server Database." & vbNewLine & ex.Message, ex.StackTrace)
            Finally

            End Try

        End If

    End Sub

    ''' <summary>
    ''' Writes the entry grade into the chosen AltGrade column on the chosen target grade's row.
    ''' When either combo is empty or has no selection, the click does nothing.
    ''' </summary>
    Private Sub btnMapGrade_Click(sender As Object, e As EventArgs) Handles btnMapGrade.Click

        If cboSelectMappedGrade.Items.Count > 0 AndAlso cboAltGradeSaveLocation.Items.Count > 0 AndAlso Not IsNothing(cboSelectMappedGrade.SelectedValue) AndAlso Not IsNothing(cboAltGradeSaveLocation.SelectedValue) Then

            If (MsgBox("Are you sure you wish to map the grade?", vbQuestion Or vbYesNo)) = vbYes Then

                'Then Update the database:
                ' Create Connection to Database
                Dim dbConnectionString As New DBConnectionString
                Dim cs As String = dbConnectionString.DatabaseConnectionString
                If dbConnectionString.ConnectionOK Then

                    Try

                        Using con As New SqlConnection(cs)

                            ' A column name cannot be a SQL parameter, so it is concatenated from
                            ' the slot combo's value, which comes from the ten names listed by the
                            ' slot query. Example: entry "C", target "B", slot AltGrade2 sets
                            ' AltGrade2 = 'C' on the row for this aim and grade B.
                            Using updateCmd As New SqlCommand("UPDATE EngMatLearningAimBase SET " & cboAltGradeSaveLocation.SelectedValue.ToString() & " = @Grade WHERE LearningAimRef = @LearningAimRef AND Grade = @MappedGrade", con)

                                updateCmd.Parameters.Add("@Grade", SqlDbType.VarChar)
                                updateCmd.Parameters("@Grade").Value = txtGrade.Text.ToString

                                updateCmd.Parameters.Add("@LearningAimRef", SqlDbType.VarChar)
                                updateCmd.Parameters("@LearningAimRef").Value = m_StrLearningAim.ToString

                                updateCmd.Parameters.Add("@MappedGrade", SqlDbType.VarChar)
                                updateCmd.Parameters("@MappedGrade").Value = cboSelectMappedGrade.SelectedValue.ToString()

                                updateCmd.CommandType = CommandType.Text
                                ' The connection is opened only after all three parameters are
                                ' set. Dispose from Using would also close it, so the explicit
                                ' Close is not required for cleanup.
                                con.Open()
                                updateCmd.ExecuteNonQuery()
                                con.Close()

                            End Using

                        End Using

                        ' The save message stays for 2.5 seconds. The tick then hides the group
                        ' and reruns BindData, which shows the mapping controls again only if the
                        ' entry grade is still unmapped.
                        TimerDisplay.Interval = 2500

                        lblSaveInfo.Text = "The Grade Mapping was saved successfully." & vbCrLf & "You may need to refresh the main screen to see all changes."
                        lblSaveInfo.Visible = True
                        ' The main grid cell is updated in the Try block after the save, so if the
                        ' update throws, the main grid is not changed.
                        TimerDisplay.Enabled = True

                        'Disable grade mapping button so that user can't accidently click the button again
                        btnMapGrade.Enabled = False

                        'Update the ExtendedDataGridView - send selected record row number, column name and new value to be used.
                        EngMatStudentQOEByQualandGrade.ExtendedDataGridView1.UpdateValue(SelectedRowIndex, "MappedGrade", cboSelectMappedGrade.SelectedValue.ToString())

                    Catch ex As System.Exception
                        ErrMsgbox.Show("There was a problem saving the data to the database." & vbNewLine & ex.Message, ex.StackTrace)
                    Finally
                        'Nothing required.
                    End Try

                End If

            End If

        End If

    End Sub

    ''' <summary>
    ''' Clears the mapping from every AltGrade column on the mapped grade's row that holds this
    ''' entry grade. It needs a non-empty txtMappedGrade to know which row to change.
    ''' </summary>
    Private Sub btnRemoveMapping_Click(sender As Object, e As EventArgs) Handles btnRemoveMapping.Click

        If Not String.IsNullOrWhiteSpace(txtMappedGrade.Text.ToString()) Then

            If (MsgBox("Are you sure you wish to remove the mapping to the grade?", vbQuestion Or vbYesNo)) = vbYes Then

                'Then Update the database:
                ' Create Connection to Database
                Dim dbConnectionString As New DBConnectionString
                Dim cs As String = dbConnectionString.DatabaseConnectionString
                If dbConnectionString.ConnectionOK Then

                    Try

                        ' The batch runs ten UPDATE statements in one round trip, one per slot.
                        ' Only a slot equal to the entry grade is set to NULL, so slots holding
                        ' other grades are kept. Example: entry "C", mapped "B", with AltGrade2 =
                        ' 'C' on row B, clears AltGrade2; any other slot on that row that also
                        ' holds 'C' is cleared too.
                        Using con As New SqlConnection(cs)

                            Using updateCmd As New SqlCommand("
                                    UPDATE EngMatLearningAimBase SET AltGrade1 = NULL WHERE LearningAimRef = @LearningAimRef AND Grade = @MappedGrade AND AltGrade1 = @Grade
                                    UPDATE EngMatLearningAimBase SET AltGrade2 = NULL WHERE LearningAimRef = @LearningAimRef AND Grade = @MappedGrade AND AltGrade2 = @Grade
                                    UPDATE EngMatLearningAimBase SET AltGrade3 = NULL WHERE LearningAimRef = @LearningAimRef AND Grade = @MappedGrade AND AltGrade3 = @Grade
                                    UPDATE EngMatLearningAimBase SET AltGrade4 = NULL WHERE LearningAimRef = @LearningAimRef AND Grade = @MappedGrade AND AltGrade4 = @Grade
                                    UPDATE EngMatLearningAimBase SET AltGrade5 = NULL WHERE LearningAimRef = @LearningAimRef AND Grade = @MappedGrade AND AltGrade5 = @Grade
                                    UPDATE EngMatLearningAimBase SET AltGrade6 = NULL WHERE LearningAimRef = @LearningAimRef AND Grade = @MappedGrade AND AltGrade6 = @Grade
                                    UPDATE EngMatLearningAimBase SET AltGrade7 = NULL WHERE LearningAimRef = @LearningAimRef AND Grade = @MappedGrade AND AltGrade7 = @Grade
                                    UPDATE EngMatLearningAimBase SET AltGrade8 = NULL WHERE LearningAimRef = @LearningAimRef AND Grade = @MappedGrade AND AltGrade8 = @Grade
                                    UPDATE EngMatLearningAimBase SET AltGrade9 = NULL WHERE LearningAimRef = @LearningAimRef AND Grade = @MappedGrade AND AltGrade9 = @Grade
                                    UPDATE EngMatLearningAimBase SET AltGrade10 = NULL WHERE LearningAimRef = @LearningAimRef AND Grade = @MappedGrade AND AltGrade10 = @Grade
                                                        ", con)

                                updateCmd.Parameters.Add("@Grade", SqlDbType.VarChar)
                                updateCmd.Parameters("@Grade").Value = txtGrade.Text.ToString

                                updateCmd.Parameters.Add("@LearningAimRef", SqlDbType.VarChar)
                                updateCmd.Parameters("@LearningAimRef").Value = m_StrLearningAim.ToString

                                updateCmd.Parameters.Add("@MappedGrade", SqlDbType.VarChar)
                                ' The row key comes from the text box filled by BindData, not from
                                ' the target-grade combo.
                                updateCmd.Parameters("@MappedGrade").Value = txtMappedGrade.Text.ToString()

                                updateCmd.CommandType = CommandType.Text
                                con.Open()
                                updateCmd.ExecuteNonQuery()
                                con.Close()

                            End Using

                        End Using

                        ' Uses its own timer and label, so a remove message and a save message are
                        ' timed separately.
                        TimerDisplay2.Interval = 2500

                        lblRemoveMappingInfo.Text = "The Grade Mapping was removed successfully.  You may need to refresh the main screen to see all changes."
                        lblRemoveMappingInfo.Visible = True
                        ' btnMapGrade is disabled next; BindData on the tick re-enables it, and
                        ' this tick also shows the mapping group again.
                        TimerDisplay2.Enabled = True

                        'Disable grade mapping button so that user can't accidently click the button again
                        btnMapGrade.Enabled = False

                        'Update the ExtendedDataGridView - send selected record row number, column name and new value to be used.
                        EngMatStudentQOEByQualandGrade.ExtendedDataGridView1.UpdateValue(SelectedRowIndex, "MappedGrade", "")

                    Catch ex As System.Exception
                        ErrMsgbox.Show("There was a problem saving the data to the database." & vbNewLine & ex.Message, ex.StackTrace)
                    Finally
                        'Nothing required.
                    End Try

                End If

            End If

        End If

    End Sub

    ''' <summary>
    ''' Re-enables the main form before closing. The Closing handler below does the same, so closing
    ''' from the title bar restores it too.
    ''' </summary>
    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click

        Try
            'Re Enable the main form
            EngMatStudentQOEByQualandGrade.Enabled = True
            'Close this form
            Me.Close()
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try

    End Sub

    ''' <summary>
    ''' Runs on every close path, including btnClose, so the main form is always re-enabled when
    ''' this form closes.
    ''' </summary>
    Private Sub EngMatStudentQOEByQualandGrade_Details_Closing(sender As Object, e As CancelEventArgs) Handles MyBase.Closing

        Try
            'Re Enable the main form
            EngMatStudentQOEByQualandGrade.Enabled = True
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try

    End Sub

    ''' <summary>
    ''' When the screen holding Main.TabControl1 is the primary one, the form's top-left corner is
    ''' kept at no less than (30, 45). Example: dragging to (10, 100) snaps to (30, 100). Only the
    ''' lower bounds are checked. Setting Location here can raise Move again, but the point is
    ''' already in range, so nothing changes the second time.
    ''' </summary>
    Private Sub EngMatStudentQOEByQualandGrade_Details_Move(sender As Object, e As EventArgs) Handles MyBase.Move

        Try
            'Ensure that the user can't drag the form to the SECOND Screen / Monitor if the primary Main Screen is maximised.
            If Screen.FromControl(Main.TabControl1).Primary Then
                Dim locationX As Integer = MyBase.Location.X
                Dim locationY As Integer = MyBase.Location.Y


                If locationX < 30 Then
                    locationX = 30
                End If

                If locationY < 45 Then
                    locationY = 45
                End If

                MyBase.Location = New Point(locationX, locationY)
            End If

        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try

    End Sub

    ''' <summary>
    ''' Steps the main grid back one record and rebinds in the same order as Load. The slot list is
    ''' cleared afterwards, so a save needs the user to pick a target grade again, which reloads the
    ''' slots for the new aim.
    ''' </summary>
    Private Sub btnBack_Click(sender As Object, e As EventArgs) Handles btnBack.Click
        Try
            EngMatStudentQOEByQualandGrade.ExtendedDataGridView1.MoveBackRecord(True)

            SelectedRowIndex = EngMatStudentQOEByQualandGrade.ExtendedDataGridView1.SelectedRowIndex

            BindData()

            BindQOEDetailsGrid()

            'Reset Alt grade combo box when record changes
            cboSelectMappedGrade.Text = ""

            cboAltGradeSaveLocation.Text = ""
            cboAltGradeSaveLocation.DataSource = Nothing

        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Same as btnBack but steps forward: new row index, then BindData, then the details grid, then
    ''' the combos are reset.
    ''' </summary>
    Private Sub btnNext_Click(sender As Object, e As EventArgs) Handles btnNext.Click
        Try
            EngMatStudentQOEByQualandGrade.ExtendedDataGridView1.MoveNextRecord(True)

            SelectedRowIndex = EngMatStudentQOEByQualandGrade.ExtendedDataGridView1.SelectedRowIndex

            BindData()

            BindQOEDetailsGrid()

            'Reset Alt grade combo box when record changes
            cboSelectMappedGrade.Text = ""

            cboAltGradeSaveLocation.Text = ""
            cboAltGradeSaveLocation.DataSource = Nothing

        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' One-shot: the timer disables itself first, so the rebind runs once for each save.
    ''' </summary>
    Private Sub TimerDisplay_Tick(sender As Object, e As EventArgs) Handles TimerDisplay.Tick

        Try
            'Disable Timer
            TimerDisplay.Enabled = False

            'Hide Save Message
            lblSaveInfo.Visible = False

            GroupBox1.Visible = False

            BindData()

            BindQOEDetailsGrid()

        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try

    End Sub

    ''' <summary>
    ''' Unlike TimerDisplay_Tick, this shows the mapping group and does not rebind the details grid.
    ''' </summary>
    Private Sub TimerDisplay2_Tick(sender As Object, e As EventArgs) Handles TimerDisplay2.Tick

        Try
            'Disable Timer
            TimerDisplay2.Enabled = False

            'Hide Save Message
            lblRemoveMappingInfo.Visible = False

            GroupBox1.Visible = True

            BindData()

        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try

    End Sub

    ''' <summary>
    ''' The timers are created in code, and WithEvents lets the Tick handlers attach through
    ''' Handles. Interval is set before each Enabled = True.
    ''' </summary>
    Friend WithEvents TimerDisplay As New System.Windows.Forms.Timer
    Friend WithEvents TimerDisplay2 As New System.Windows.Forms.Timer
End Class
