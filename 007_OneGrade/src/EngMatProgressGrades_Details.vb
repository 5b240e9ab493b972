' Shows the row selected in the EngMatProgressGrades grid in detail and lets the user edit that
' row's ten alternative grade slots and its DisplayInWeb flag in the EngMatLearningAimProgress
' table. Load calls BindData, which copies the row's cells into fields and text boxes and then
' fills the slot combo from the database. Picking a slot shows its current value, and the Map and
' Save buttons write to the database and push the new value back into the grid cell. The fields
' m_StrLearningAim and m_strGrade, together with txtGrade, pick the table row in every query. A
' shared timer hides the save messages and binds the row again.
Imports System.ComponentModel
Imports System.Data.SqlClient
Public Class EngMatProgressGrades_Details

    Private m_ExtendedDataGridSelectedValue As Integer = 0
    ''' <summary>
    ''' Index of the row in the main grid; BindData sets it, and both save handlers use it to write
    ''' their new value back into that grid row.
    ''' </summary>
    Private SelectedRowIndex As Integer
    ''' <summary>
    ''' Learning aim reference of the current row; with the grade it picks the
    ''' EngMatLearningAimProgress row in every query and update.
    ''' </summary>
    Private m_StrLearningAim As String = ""
    Private m_strGrade As String = ""
    ''' <summary>
    ''' DisplayInWeb value as read from the grid, before the user changes the check box.
    ''' </summary>
    Private m_blnDisplayInWeb As Boolean

    Private Sub Enrolment_Details_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            Me.BindData()
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Reads the currently selected grid row each time it runs, so the back, next and timer
    ''' handlers can call it to refresh the whole form.
    ''' </summary>
    Private Sub BindData()
        Try
            SelectedRowIndex = EngMatProgressGrades.ExtendedDataGridView1.SelectedRowIndex
            m_StrLearningAim = EngMatProgressGrades.ExtendedDataGridView1.SelectedCellValue(SelectedRowIndex, "LearningAimRef")
            Dim strLearningAimDesc As String = EngMatProgressGrades.ExtendedDataGridView1.SelectedCellValue(SelectedRowIndex, "Description")
            Dim strEngMatType As String = EngMatProgressGrades.ExtendedDataGridView1.SelectedCellValue(SelectedRowIndex, "EngMatType")
            Dim strCappedPoints As String = EngMatProgressGrades.ExtendedDataGridView1.SelectedCellValue(SelectedRowIndex, "CappedPoints")
            Dim strCappedPoints_from1920 As String = EngMatProgressGrades.ExtendedDataGridView1.SelectedCellValue(SelectedRowIndex, "CappedPoints_from1920")
            m_strGrade = EngMatProgressGrades.ExtendedDataGridView1.SelectedCellValue(SelectedRowIndex, "Grade")
            ' The grid cell is converted with CType, so a cell text that is not a valid Boolean
            ' throws and ends up in the Catch below.
            m_blnDisplayInWeb = CType(EngMatProgressGrades.ExtendedDataGridView1.SelectedCellValue(SelectedRowIndex, "DisplayInWeb"), Boolean)
            chkDisplayInWeb.Checked = m_blnDisplayInWeb
            txtCurrentLearningAim.Text = m_StrLearningAim & " " & strLearningAimDesc
            txtGrade.Text = m_strGrade
            txtCappedPoints.Text = strCappedPoints
            txtCappedPoints_from1920.Text = strCappedPoints_from1920
            txtEngMatType.Text = strEngMatType


            ' The save handlers disable their buttons after a save, and the timer calls this
            ' method again, so the buttons come back about 2.5 seconds later.
            Me.btnMapGrade.Enabled = True
            Me.btnSaveDisplayInWeb.Enabled = True
            GroupBox1.Visible = True
            ' Must run after txtGrade is set, because the lookup query reads its grade parameter
            ' from txtGrade.Text.
            Load_cboAltGradeSaveLocation()
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    Private Sub Load_cboAltGradeSaveLocation()
        Dim conString As DBConnectionString = New DBConnectionString
        Dim sqlConString = conString.DatabaseConnectionString

        If conString.ConnectionOK Then
            Try
                ' Builds one row per slot, AltGrade1 to AltGrade10, for the current aim and grade.
                ' If a slot is NULL, the concatenation gives NULL and ISNULL shows ' -
                ' [available]'; if AltGrade3 holds 'B', the text is 'Alternative Grade 03 - mapped
                ' to grade (B)'. The zero-padded numbers make the text ORDER BY list 01 to 10 in
                ' order. If no row matches, the combo is left empty.
                Dim sqlSelect As String = "  SELECT 'AltGrade1' AS AltGrade, 'Alternative Grade 01 ' + ISNULL('- mapped to grade (' + AltGrade1 + ')' ,' - [available]') AS AltGradeDescription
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

                Using sqlConnection As New SqlConnection(sqlConString)
                    sqlConnection.Open()
                    Using cmdlookup As SqlCommand = New SqlCommand(sqlSelect, sqlConnection)
                        cmdlookup.Parameters.Add("@LearningAimRef", SqlDbType.VarChar)
                        ' The If operator turns a Nothing field into an empty string before it is
                        ' sent as the parameter value.
                        cmdlookup.Parameters("@LearningAimRef").Value = If(Me.m_StrLearningAim, "")
                        cmdlookup.Parameters.Add("@Grade", SqlDbType.VarChar)
                        cmdlookup.Parameters("@Grade").Value = txtGrade.Text.ToString
                        Dim lookupAdapter As SqlDataReader = cmdlookup.ExecuteReader()
                        Dim lookupTable As DataTable = New DataTable
                        lookupTable.Load(lookupAdapter)
                        ' ValueMember holds the slot's column name, such as 'AltGrade4', which
                        ' later handlers put straight into SQL as a column name. It is set before
                        ' DataSource, so the binding already uses it when the list is filled.
                        Me.cboAltGradeSaveLocation.ValueMember = "AltGrade"
                        Me.cboAltGradeSaveLocation.DisplayMember = "AltGradeDescription"
                        Me.cboAltGradeSaveLocation.DataSource = lookupTable
                    End Using
                End Using
            Catch ex As Exception
                ErrMsgbox.Show("There was a problem connecting to the SQL Server Database." & vbNewLine & ex.Message, ex.StackTrace)
            Finally

            End Try
        End If

    End Sub

    ''' <summary>
    ''' Shows what the chosen slot column holds for this aim and grade, using ISNULL so an empty
    ''' slot comes back as ''. The column name comes from the combo value; the literal values have
    ''' single quotes doubled.
    ''' </summary>
    Private Sub cboAltGradeSaveLocation_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboAltGradeSaveLocation.SelectedIndexChanged
        txtAltGrade.Text = SQLData.GetSingleSQLStringValue("SELECT ISNULL(" & cboAltGradeSaveLocation.SelectedValue.ToString & ",'') " &
                                                                " FROM EngMatLearningAimProgress WHERE LearningAimRef = '" & Replace(m_StrLearningAim, "'", "''") & "' AND Grade = '" & Replace(m_strGrade, "'", "''") & "'")
    End Sub

    ''' <summary>
    ''' Saves txtAltGrade into the slot column chosen in the combo, but only if that grade is not
    ''' already used for this learning aim.
    ''' </summary>
    Private Sub btnMapGrade_Click(sender As Object, e As EventArgs) Handles btnMapGrade.Click
        ' Gives 1 when vEngMatLearningAimProgress_AllGrades already has the proposed grade for
        ' this aim, and 0 otherwise. For example, entering 'C' when 'C' is already listed for the
        ' aim gives 1 and shows the message below.
        Dim blnMappedAltGradeUsed As Integer = SQLData.GetSingleSQLIntegerValue("SELECT TOP(1) (CASE WHEN Count(Grade) = 0 THEN 0 ELSE 1 END) AS IsMappedGradeUsed" &
                                                                        " FROM vEngMatLearningAimProgress_AllGrades" &
                                                                        " WHERE Grade = '" & Replace(txtAltGrade.Text.ToString, "'", "''") & "'" &
                                                                        " AND learningaimref = '" & Replace(m_StrLearningAim.ToString, "'", "''") & "'")

        If blnMappedAltGradeUsed = 0 Then

            ' Guards against an empty lookup, where there is no slot to write to.
            If cboAltGradeSaveLocation.Items.Count > 0 AndAlso Not IsNothing(cboAltGradeSaveLocation.SelectedValue) Then
                If MsgBox("Are you sure you wish to change the Alternate Grade - " & cboAltGradeSaveLocation.Text.ToString & " to " & txtAltGrade.Text.ToString & "?", MsgBoxStyle.YesNo + MsgBoxStyle.Question) = vbYes Then
                    Dim conString As DBConnectionString = New DBConnectionString
                    Dim sqlConString = conString.DatabaseConnectionString

                    If conString.ConnectionOK Then
                        Try
                            Using sqlConnection As New SqlConnection(sqlConString)
                                ' The SET column is the combo's AltGradeN value. An empty
                                ' txtAltGrade is stored as NULL, which makes the slot show as
                                ' '[available]' the next time the combo loads.
                                Using sqlCommand = New SqlCommand("UPDATE EngMatLearningAimProgress SET " & cboAltGradeSaveLocation.SelectedValue.ToString & " = (CASE WHEN @AltGrade = '' THEN NULL ELSE @AltGrade END) WHERE LearningAimRef = @LearningAimRef AND Grade = @Grade", sqlConnection)
                                    sqlCommand.Parameters.Add("@Grade", SqlDbType.VarChar)
                                    sqlCommand.Parameters("@Grade").Value = txtGrade.Text.ToString
                                    sqlCommand.Parameters.Add("@LearningAimRef", SqlDbType.VarChar)
                                    sqlCommand.Parameters("@LearningAimRef").Value = Me.m_StrLearningAim.ToString
                                    sqlCommand.Parameters.Add("@AltGrade", SqlDbType.VarChar)
                                    sqlCommand.Parameters("@AltGrade").Value = txtAltGrade.Text.ToString

                                    sqlCommand.CommandType = CommandType.Text
                                    sqlConnection.Open()
                                    sqlCommand.ExecuteNonQuery()
                                    sqlConnection.Close()
                                End Using
                            End Using
                            ' Shows the message for 2.5 seconds; the Tick handler hides it and
                            ' binds the row again.
                            TimerDisplay.Interval = 2500
                            lblSaveInfo.Text = "The Grade Mapping was saved successfully." & vbNewLine & "You may need to refresh the main screen" & vbNewLine & "to see all changes."
                            lblSaveInfo.Visible = True
                            TimerDisplay.Enabled = True
                            btnMapGrade.Enabled = False
                            ' The grid column has the same name as the database slot column, so
                            ' the grid matches the saved value without reloading the main screen.
                            EngMatProgressGrades.ExtendedDataGridView1.UpdateValue(SelectedRowIndex, cboAltGradeSaveLocation.SelectedValue.ToString, txtAltGrade.Text.ToString)
                        Catch ex As Exception
                            ErrMsgbox.Show("There was a problem saving the data to the database." & vbNewLine & ex.Message, ex.StackTrace)
                        Finally

                        End Try
                    End If
                End If
            End If
        Else
            MsgBox("The Alternative Grade you are trying to enter has already been mapped to a Grade for this Learning Aim.", vbInformation)
        End If
    End Sub

    ''' <summary>
    ''' Enables the main form again before closing; the Closing handler does the same for other ways
    ''' of closing the form.
    ''' </summary>
    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Try
            EngMatProgressGrades.Enabled = True
            Me.Close()
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Runs however the form is closed, so the main form is always enabled again when this form
    ''' goes away.
    ''' </summary>
    Private Sub EngMatProgressGrades_Details_Closing(sender As Object, e As CancelEventArgs) Handles MyBase.Closing
        Try
            EngMatProgressGrades.Enabled = True
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' On the primary screen, keeps the form's top-left corner at least at (30, 45); moved to (10,
    ''' 100), it is set to (30, 100). Setting Location raises Move again, but the values are already
    ''' in range, so this does not repeat.
    ''' </summary>
    Private Sub EngMatProgressGrades_Details_Move(sender As Object, e As EventArgs) Handles MyBase.Move
        Try
            If Screen.FromControl(Main.TabControl1).Primary = True Then
                Dim Location_x As Integer = Me.Location.X
                Dim Location_y As Integer = Me.Location.Y
                If Location_x < 30 Then Location_x = 30
                If Location_y < 45 Then Location_y = 45
                Me.Location = New System.Drawing.Point(Location_x, Location_y)
            End If
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Moves the main grid's selection back one row; BindData then reads the new selection itself
    ''' and fills the form with that row.
    ''' </summary>
    Private Sub btnBack_Click(sender As Object, e As EventArgs) Handles btnBack.Click
        Try
            EngMatProgressGrades.ExtendedDataGridView1.MoveBackRecord(True)
            SelectedRowIndex = EngMatStudentQOE.ExtendedDataGridView1.SelectedRowIndex
            Me.BindData()
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Moves the main grid's selection forward one row, then binds the form again from the new
    ''' selection.
    ''' </summary>
    Private Sub btnNext_Click(sender As Object, e As EventArgs) Handles btnNext.Click
        Try
            EngMatProgressGrades.ExtendedDataGridView1.MoveNextRecord(True)
            SelectedRowIndex = EngMatStudentQOE.ExtendedDataGridView1.SelectedRowIndex
            Me.BindData()
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Shared by both save handlers. Tick turns the timer off first, so each save gives a single
    ''' tick.
    ''' </summary>
    Friend WithEvents TimerDisplay As New Timer()
    Private Sub TimerDisplay_Tick(sender As Object, e As EventArgs) Handles TimerDisplay.Tick
        Try
            Me.TimerDisplay.Enabled = False
            lblSaveInfoDisplayInWeb.Visible = False
            lblSaveInfo.Visible = False
            Me.BindData()
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Saves only the DisplayInWeb flag for the current aim and grade, as a Bit parameter taken
    ''' from the check box.
    ''' </summary>
    Private Sub btnSaveDisplayInWeb_Click(sender As Object, e As EventArgs) Handles btnSaveDisplayInWeb.Click
        Dim conString As DBConnectionString = New DBConnectionString
        Dim sqlConString = conString.DatabaseConnectionString

        If conString.ConnectionOK Then
            Try
                Using sqlConnection As New SqlConnection(sqlConString)
                    Using sqlCommand = New SqlCommand("UPDATE EngMatLearningAimProgress SET DisplayInWeb = @DisplayInWeb WHERE LearningAimRef = @LearningAimRef AND Grade = @Grade", sqlConnection)
                        sqlCommand.Parameters.Add("@Grade", SqlDbType.VarChar)
                        sqlCommand.Parameters("@Grade").Value = txtGrade.Text.ToString
                        sqlCommand.Parameters.Add("@LearningAimRef", SqlDbType.VarChar)
                        sqlCommand.Parameters("@LearningAimRef").Value = Me.m_StrLearningAim.ToString
                        sqlCommand.Parameters.Add("@DisplayInWeb", SqlDbType.Bit)
                        sqlCommand.Parameters("@DisplayInWeb").Value = chkDisplayInWeb.Checked

                        sqlCommand.CommandType = CommandType.Text
                        sqlConnection.Open()
                        sqlCommand.ExecuteNonQuery()
                        sqlConnection.Close()
                    End Using
                End Using
                TimerDisplay.Interval = 2500
                lblSaveInfoDisplayInWeb.Text = "Saved successfully."
                lblSaveInfoDisplayInWeb.Visible = True
                TimerDisplay.Enabled = True
                btnSaveDisplayInWeb.Enabled = False
                ' The grid gets 'True' or 'False' as text, which BindData turns back into a
                ' Boolean through CType.
                EngMatProgressGrades.ExtendedDataGridView1.UpdateValue(SelectedRowIndex, "DisplayInWeb", chkDisplayInWeb.Checked.ToString)
            Catch ex As Exception
                ErrMsgbox.Show("There was a problem saving the data to the database." & vbNewLine & ex.Message, ex.StackTrace)
            Finally

            End Try
        End If
    End Sub
End Class
