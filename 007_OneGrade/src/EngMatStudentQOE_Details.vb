''' <summary>
''' Shows one student's English and maths entry record, the one selected in the grid on the
''' EngMatStudentQOE form, and lets the user map that record's grade into one of ten
''' alternative-grade slots of a row in EngMatLearningAimBase, or clear that mapping. On load and
''' after each Back or Next move, BindData reads the selected record ID from the parent grid, fills
''' the text boxes from vEngMatStudentEntryLearningAim and stores the learning aim reference in
''' m_StrLearningAim, which every later query and update uses. When the record has no mapped grade,
''' the mapping group is shown and the first combo is filled with the aim's grades. Choosing a grade
''' fills the second combo with the ten slots for that grade. A save or a removal writes to the base
''' table, pushes the new MappedGrade into the parent grid row at SelectedRowIndex, and starts a
''' timer whose tick hides the message and rebinds. EngMatStudentQOE is re-enabled whenever this
''' form closes.
''' </summary>
Public Class EngMatStudentQOE_Details

    Private m_ExtendedDataGridSelectedValue As Integer = 0
    ''' <summary>
    ''' Row index in the parent grid, captured on load and after each Back or Next, so UpdateValue
    ''' writes to the same row this form is showing.
    ''' </summary>
    Private SelectedRowIndex As Integer
    Private m_StrLearningAim As String = ""

    Private Sub Enrolment_Details_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            ' The row index is captured before BindData so that later grid updates go to this row.
            SelectedRowIndex = EngMatStudentQOE.ExtendedDataGridView1.SelectedRowIndex
            BindData()
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    Private Sub BindData()
        Try
            ' A successful save disables this button; rebinding after the timer tick or on
            ' navigation makes it usable again.
            btnMapGrade.Enabled = True
            ' Hidden by default; it is shown again below only when the record has no mapped grade.
            GroupBox1.Visible = False

            ' SelectedRecordID is the key into vEngMatStudentEntryLearningAim, and each read below
            ' fetches a single value for that ID.
            Dim SelectedRowID As Integer = EngMatStudentQOE.ExtendedDataGridView1.SelectedRecordID

            ' ISNULL on each part stops one missing part from making the whole name NULL; a null
            ' Forenames still gives the reference and surname with a double space between them.
            Dim m_studentname As String = SQLData.GetSingleSQLStringValue("SELECT ISNULL(StudentRef,'') + ' ' + ISNULL(Forenames,'') + ' ' + ISNULL(Surname,'') FROM vEngMatStudentEntryLearningAim WHERE ID = " & SelectedRowID.ToString)
            Me.Text = "English / Maths Student QOE Details - " & m_studentname

            ' Stored for the grade lookups and the updates; the lookups send an empty string in
            ' its place if this comes back as Nothing.
            m_StrLearningAim = SQLData.GetSingleSQLStringValue("SELECT EntryLearningAimRef FROM vEngMatStudentEntryLearningAim WHERE ID = " & SelectedRowID.ToString)

            Dim currentLA As String = SQLData.GetSingleSQLStringValue("SELECT ISNULL(EntryLearningAimRef,'') + ' - ' + ISNULL(LearningAimRefTitle,'') FROM vEngMatStudentEntryLearningAim WHERE ID = " & SelectedRowID.ToString)
            txtCurrentLearningAim.Text = currentLA

            Dim currentGrade As String = SQLData.GetSingleSQLStringValue("SELECT ISNULL(Grade,'') FROM vEngMatStudentEntryLearningAim WHERE ID = " & SelectedRowID.ToString)
            txtGrade.Text = currentGrade

            Dim currentMappedGrade As String = SQLData.GetSingleSQLStringValue("SELECT ISNULL(MappedGrade,'') FROM vEngMatStudentEntryLearningAim WHERE ID = " & SelectedRowID.ToString)
            txtMappedGrade.Text = currentMappedGrade

            ' With no mapping yet, the mapping controls are shown and the grade choices are
            ' loaded; a record that already has a mapped grade only offers removal.
            If String.IsNullOrWhiteSpace(currentMappedGrade) Then
                GroupBox1.Visible = True

                Call Load_cboSelectMappedGrade()
            End If

            ' Remove is hidden when the mapped grade equals the grade ignoring case, for example
            ' grade "c" and mapped grade "C", and also when there is no mapping; in every other
            ' case it is shown.
            If currentMappedGrade.ToUpper = currentGrade.ToUpper Then
                btnRemoveMapping.Visible = False

            ElseIf Len(currentMappedGrade) = 0 Then
                btnRemoveMapping.Visible = False

            Else
                btnRemoveMapping.Visible = True

            End If

        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Fills cboSelectMappedGrade with each grade row of the current learning aim in
    ''' EngMatLearningAimBase, keeping Grade as the value and showing the grade followed by its
    ''' capped points in brackets.
    ''' </summary>
    Private Sub Load_cboSelectMappedGrade()
        'Grade options for the current LearningAimRef:

        Dim db As New DBConnectionString
        Dim connstr As String = db.DatabaseConnectionString()
        ' When the connection check fails, the method does nothing and the combo keeps whatever it
        ' held before.
        If db.ConnectionOK = False Then

        Else
            Try
                ' CappedPoints is cast to text so it can be joined to the grade; in SQL Server a
                ' NULL CappedPoints makes the whole description NULL.
                Dim sql As String = "SELECT Grade, ISNULL(Grade,'') + ' (' + CAST(CappedPoints AS VARCHAR) + ')' AS GradeDescription FROM EngMatLearningAimBase WHERE LearningAimRef = @LearningAimRef"

                Using connection As New SqlClient.SqlConnection(connstr)
                    connection.Open()

                    Using cmd As New SqlClient.SqlCommand(sql, connection)
                        cmd.Parameters.Add("@LearningAimRef", SqlDbType.VarChar)
                        ' Falls back to an empty string when the reference is Nothing.
                        cmd.Parameters("@LearningAimRef").Value = If(m_StrLearningAim, "")

                        Dim rdr As SqlClient.SqlDataReader = cmd.ExecuteReader
                        Dim dt As New DataTable
                        ' DataTable.Load reads every row from the reader, so the combo keeps its
                        ' data after the connection is disposed.
                        dt.Load(rdr)

                        cboSelectMappedGrade.ValueMember = "Grade"
                        cboSelectMappedGrade.DisplayMember = "GradeDescription"

                        ' The value and display members are set before DataSource so the first
                        ' bound row already shows its description; binding a table that has rows
                        ' selects one and raises SelectedIndexChanged, which loads the slot combo.
                        cboSelectMappedGrade.DataSource = dt
                    End Using
                End Using

            Catch ex As Exception
                ErrMsgbox.Show("There was a problem connecting to the SQL Server Database." & vbNewLine & ex.Message, ex.StackTrace)

            Finally

            End Try
        End If
    End Sub

    Private Sub cboSelectMappedGrade_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboSelectMappedGrade.SelectedIndexChanged
        ' Every change of the chosen grade reloads the ten slots for that grade.
        Call Load_cboAltGradeSaveLocation()
    End Sub

    ''' <summary>
    ''' Produces one row for each of the columns AltGrade1 to AltGrade10 on the base row that
    ''' matches the aim and the chosen grade. Each row's value is the column name, which the save
    ''' later uses as the column to update. The description shows the slot's current grade, or
    ''' "[available]" when the column is NULL, because joining text to NULL gives NULL and ISNULL
    ''' then substitutes the fallback. For example, an AltGrade3 that holds "D" is shown as
    ''' "Alternative Grade 03 - mapped to grade (D)".
    ''' </summary>
    Private Sub Load_cboAltGradeSaveLocation()
        ' Use the SelectedValue of cboSelectMappedGrade to find the potential Alt Grades Save locations within the LA record in the Base table.

        Dim db As New DBConnectionString
        Dim connstr As String = db.DatabaseConnectionString()
        If db.ConnectionOK = False Then

        Else
            Try
                ' The slot numbers are zero-padded, so ordering by the description lists the slots
                ' in order from 01 to 10, and UNION removes any identical rows.
                Dim sql As String = "  SELECT 'AltGrade1' AS AltGrade, 'Alternative Grade 01 ' + ISNULL('- mapped to grade (' + AltGrade1 + ')' ,' - [available]') AS AltGradeDescription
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

                Using connection As New SqlClient.SqlConnection(connstr)
                    connection.Open()

                    Using cmd As New SqlClient.SqlCommand(sql, connection)
                        cmd.Parameters.Add("@LearningAimRef", SqlDbType.VarChar)
                        cmd.Parameters("@LearningAimRef").Value = If(m_StrLearningAim, "")

                        cmd.Parameters.Add("@Grade", SqlDbType.VarChar)
                        ' Takes the grade chosen in the first combo; with nothing selected,
                        ' SelectedValue is Nothing, ToString throws, and the Catch below shows the
                        ' error.
                        cmd.Parameters("@Grade").Value = cboSelectMappedGrade.SelectedValue.ToString

                        Dim rdr As SqlClient.SqlDataReader = cmd.ExecuteReader
                        Dim dt As New DataTable
                        dt.Load(rdr)

                        cboAltGradeSaveLocation.ValueMember = "AltGrade"
                        cboAltGradeSaveLocation.DisplayMember = "AltGradeDescription"

                        ' Same binding order as the grade combo: the members are set first, then
                        ' the DataSource.
                        cboAltGradeSaveLocation.DataSource = dt
                    End Using
                End Using


            Catch ex As Exception
                ErrMsgbox.Show("There was a problem connecting to the SQL Server Database." & vbNewLine & ex.Message, ex.StackTrace)

            Finally

            End Try
        End If
    End Sub

    Private Sub btnMapGrade_Click(sender As Object, e As EventArgs) Handles btnMapGrade.Click
        ' Saving needs both combos to be populated and to have a selection; otherwise the click
        ' does nothing.
        If cboSelectMappedGrade.Items.Count > 0 AndAlso cboAltGradeSaveLocation.Items.Count > 0 AndAlso Not IsNothing(cboSelectMappedGrade.SelectedValue) AndAlso Not IsNothing(cboAltGradeSaveLocation.SelectedValue) Then
            Dim result = MsgBox("Are you sure you wish to map the grade?", MsgBoxStyle.Question + MsgBoxStyle.YesNo)
            If result = MsgBoxResult.Yes Then
                Dim db As New DBConnectionString
                Dim connstr As String = db.DatabaseConnectionString()
                If db.ConnectionOK = False Then

                Else
                    Try

                        ' The SET column is the slot name taken from the second combo's value. The
                        ' WHERE clause picks the aim's row for the grade chosen in the first
                        ' combo, and that slot receives the student's own grade. For example,
                        ' student grade "X", chosen grade "C" and slot AltGrade2 set AltGrade2 =
                        ' "X" on the row whose Grade is "C".
                        Using connection As New SqlClient.SqlConnection(connstr)
                            ' Create the Command and Parameter objects.
                            Using command As New SqlClient.SqlCommand("UPDATE EngMatLearningAimBase SET " & cboAltGradeSaveLocation.SelectedValue.ToString & " = @Grade WHERE LearningAimRef = @LearningAimRef AND Grade = @MappedGrade", connection)
                                ' Add Parameters to the Command.
                                command.Parameters.Add("@Grade", SqlDbType.VarChar)
                                ' txtGrade holds the record's own grade as loaded by BindData.
                                command.Parameters("@Grade").Value = txtGrade.Text.ToString

                                command.Parameters.Add("@LearningAimRef", SqlDbType.VarChar)
                                command.Parameters("@LearningAimRef").Value = m_StrLearningAim.ToString

                                command.Parameters.Add("@MappedGrade", SqlDbType.VarChar)
                                command.Parameters("@MappedGrade").Value = cboSelectMappedGrade.SelectedValue.ToString

                                command.CommandType = CommandType.Text
                                ' Execute the Command.
                                connection.Open()
                                ' Any value already in the chosen slot is overwritten; if no row
                                ' matches, nothing changes and no error is raised.
                                command.ExecuteNonQuery()
                                connection.Close()
                            End Using
                        End Using

                        '' turn timer on
                        TimerDisplay.Interval = 2500
                        ' TimerDisplay is set to 2.5 seconds, and its tick hides this message and
                        ' the mapping group and then rebinds from the database.
                        lblSaveInfo.Text = "The Grade Mapping was saved successfully." & vbNewLine & "You may need to refresh the main screen to see all changes."
                        lblSaveInfo.Visible = True

                        '' start Timer
                        TimerDisplay.Enabled = True
                        ' The button stays disabled until the tick's BindData enables it again,
                        ' which stops the same mapping from being saved twice in the meantime; the
                        ' parent grid row then gets the chosen grade as its MappedGrade without a
                        ' reload.
                        btnMapGrade.Enabled = False

                        '' update value shown in GridView
                        EngMatStudentQOE.ExtendedDataGridView1.UpdateValue(SelectedRowIndex, "MappedGrade", cboSelectMappedGrade.SelectedValue.ToString)


                    Catch ex As Exception
                        ErrMsgbox.Show("There was a problem saving the data to the database." & vbNewLine & ex.Message, ex.StackTrace)
                    Finally
                    End Try
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Clears each of the ten slots that holds the student's grade on the aim's row for the mapped
    ''' grade, running all ten UPDATE statements as one batch in a single command. For example, with
    ''' mapped grade "C" and grade "X", an AltGrade2 of "X" on row "C" becomes NULL and the other
    ''' slots are left as they are.
    ''' </summary>
    Private Sub btnRemoveMapping_Click(sender As Object, e As EventArgs) Handles btnRemoveMapping.Click
        ' There is nothing to remove when no mapped grade is shown.
        If Not String.IsNullOrWhiteSpace(txtMappedGrade.Text.ToString) Then
            Dim result = MsgBox("Are you sure you wish to remove the mapping to the grade?", MsgBoxStyle.Question + MsgBoxStyle.YesNo)
            If result = MsgBoxResult.Yes Then
                Dim db As New DBConnectionString
                Dim connstr As String = db.DatabaseConnectionString()
                If db.ConnectionOK = False Then

                Else
                    Try

                        ' Each UPDATE in the batch tests its own column against @Grade, so only
                        ' the slots that hold the student's grade are cleared, whichever they are.
                        Using connection As New SqlClient.SqlConnection(connstr)

                            ' Create the Command and Parameter objects.
                            Using command As New SqlClient.SqlCommand("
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
                                                        ", connection)

                                ' Add Parameters to the Command.
                                command.Parameters.Add("@Grade", SqlDbType.VarChar)
                                command.Parameters("@Grade").Value = txtGrade.Text.ToString

                                command.Parameters.Add("@LearningAimRef", SqlDbType.VarChar)
                                command.Parameters("@LearningAimRef").Value = m_StrLearningAim.ToString

                                command.Parameters.Add("@MappedGrade", SqlDbType.VarChar)
                                ' The mapped grade comes from the text box here, not from the
                                ' combo, because removal is only offered when a mapping exists,
                                ' and in that case BindData does not load the combo.
                                command.Parameters("@MappedGrade").Value = txtMappedGrade.Text.ToString

                                command.CommandType = CommandType.Text
                                ' Execute the Command.
                                connection.Open()
                                command.ExecuteNonQuery()
                                connection.Close()
                            End Using
                        End Using

                        '' turn timer2 on
                        TimerDisplay2.Interval = 2500
                        ' TimerDisplay2 runs for 2.5 seconds, and its tick hides this message,
                        ' shows the mapping group and rebinds.
                        lblRemoveMappingInfo.Text = "The Grade Mapping was removed successfully.  You may need to refresh the main screen to see all changes."
                        lblRemoveMappingInfo.Visible = True

                        '' start Timer2
                        TimerDisplay2.Enabled = True
                        ' Mapping stays disabled until the tick rebinds; the parent grid row's
                        ' MappedGrade is then blanked to match the removal.
                        btnMapGrade.Enabled = False

                        '' update value shown in GridView
                        EngMatStudentQOE.ExtendedDataGridView1.UpdateValue(SelectedRowIndex, "MappedGrade", "")

                    Catch ex As Exception
                        ErrMsgbox.Show("There was a problem saving the data to the database." & vbNewLine & ex.Message, ex.StackTrace)
                    Finally
                    End Try
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' The parent form is re-enabled before this form closes; the Closing handler does the same
    ''' thing as well.
    ''' </summary>
    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Try

            EngMatStudentQOE.Enabled = True
            Me.Close()

        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Runs on every way of closing, including the window's own close box, so EngMatStudentQOE is
    ''' always re-enabled.
    ''' </summary>
    Private Sub EngMatStudentQOE_Details_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        Try
            EngMatStudentQOE.Enabled = True

        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    Private Sub EngMatStudentQOE_Details_Move(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Move
        Try
            'on the Primary Screen keep the form away from the top and left edges
            If Screen.FromControl(Main.TabControl1).Primary Then

                Dim currentX As Integer = Me.Location.X
                Dim currentY As Integer = Me.Location.Y

                If currentX < 30 Then currentX = 30
                If currentY < 45 Then currentY = 45

                Me.Location = New Point(currentX, currentY)

            End If


        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    Private Sub btnBack_Click(sender As Object, e As EventArgs) Handles btnBack.Click
        Try
            ' Moves the parent grid's selection back one record, then reads the row index again
            ' and rebinds so the form follows the selection.
            EngMatStudentQOE.ExtendedDataGridView1.MoveBackRecord(True)

            SelectedRowIndex = EngMatStudentQOE.ExtendedDataGridView1.SelectedRowIndex
            ' BindData reloads the grade combo only when the new record has no mapping, so both
            ' combo texts are blanked afterwards to drop any choice left over from the previous
            ' record.
            BindData()

            ' blank the comboboxes
            cboSelectMappedGrade.Text = ""
            cboAltGradeSaveLocation.Text = ""

        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    Private Sub btnNext_Click(sender As Object, e As EventArgs) Handles btnNext.Click
        Try
            ' Same order as Back: move the selection, capture the new row index, rebind, then
            ' blank both combos.
            EngMatStudentQOE.ExtendedDataGridView1.MoveNextRecord(True)

            SelectedRowIndex = EngMatStudentQOE.ExtendedDataGridView1.SelectedRowIndex
            BindData()

            ' blank the comboboxes
            cboSelectMappedGrade.Text = ""
            cboAltGradeSaveLocation.Text = ""

        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Both timers are created here with WithEvents so their Handles clauses bind Tick;
    ''' TimerDisplay follows a save and TimerDisplay2 follows a removal.
    ''' </summary>
    Friend WithEvents TimerDisplay As New System.Windows.Forms.Timer
    Friend WithEvents TimerDisplay2 As New System.Windows.Forms.Timer

    Private Sub TimerDisplay_Tick(sender As Object, e As EventArgs) Handles TimerDisplay.Tick
        Try
            ' Disabling the timer first makes it fire only once per save.
            TimerDisplay.Enabled = False
            lblSaveInfo.Visible = False
            ' BindData also hides the group, and shows it again only if the view still has no
            ' mapped grade for this record.
            GroupBox1.Visible = False
            BindData()

        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    Private Sub TimerDisplay2_Tick(sender As Object, e As EventArgs) Handles TimerDisplay2.Tick
        Try
            ' Disabling the timer first makes it fire only once per removal.
            TimerDisplay2.Enabled = False
            lblRemoveMappingInfo.Visible = False
            ' BindData hides the group again as its first step, so the group ends up visible only
            ' if the view now shows no mapped grade for the record.
            GroupBox1.Visible = True
            BindData()

        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

End Class
