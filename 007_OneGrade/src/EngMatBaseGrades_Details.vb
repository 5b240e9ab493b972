' Shows and edits the alternative grade mappings for the row currently selected in the
' EngMatBaseGrades grid. BindData copies that row's cells into the text boxes, then fills the slot
' combo from EngMatLearningAimBase. Picking a slot loads its stored grade, and the map button
' checks that the grade is free, writes it and pushes the value back into the grid. A timer then
' clears the save message and rebinds. The learning aim and grade fields set in BindData are the
' key for every later query, so BindData must run before any other handler.
Option Explicit On
Option Infer Off

Imports System.ComponentModel
Imports System.Data.SqlClient

Public Class EngMatBaseGrades_Details


    ''' <summary>
    ''' Row index in the EngMatBaseGrades grid. BindData sets it, and the save handler uses it to
    ''' write the new value back into the grid cell.
    ''' </summary>
    Dim m_ExtendedDataGridSelectedValue As Integer = 0
    Dim SelectedRowIndex As Integer
    ''' <summary>
    ''' The learning aim and the grade together pick out one EngMatLearningAimBase row. Every query
    ''' and the update filter on this pair.
    ''' </summary>
    Dim m_StrLearningAim As String = ""
    Dim m_strGrade As String = ""
    ''' <summary>
    ''' One-shot timer that hides the save message and rebinds after a save. Its Tick handler
    ''' disables it again, so it fires once per save.
    ''' </summary>
    Friend WithEvents TimerDisplay As New Timer()

    ''' <summary>
    ''' Load only rebinds. The record shown always follows the grid selection at the moment the form
    ''' opens.
    ''' </summary>
    Private Sub Enrolment_Details_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            BindData()

        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)

        End Try
    End Sub

    ''' <summary>
    ''' Reads the selected grid row, fills the display boxes, re-enables the map button and reloads
    ''' the slot combo. Back, Next and the timer call it again to refresh the form after navigation
    ''' or a save.
    ''' </summary>
    Private Sub BindData()
        Try

            'Set focus to Current row Index
            SelectedRowIndex = EngMatBaseGrades.ExtendedDataGridView1.SelectedRowIndex

            'Return LearningAim from selectedrowIndex
            m_StrLearningAim = EngMatBaseGrades.ExtendedDataGridView1.SelectedCellValue(SelectedRowIndex, "LearningAimRef")
            Dim _LearningAimDescription As String = EngMatBaseGrades.ExtendedDataGridView1.SelectedCellValue(SelectedRowIndex, "Description")
            Dim _MatEngType As String = EngMatBaseGrades.ExtendedDataGridView1.SelectedCellValue(SelectedRowIndex, "EngMatType")
            Dim _CappedPoints As String = EngMatBaseGrades.ExtendedDataGridView1.SelectedCellValue(SelectedRowIndex, "CappedPoints")
            Dim _CappedPoints_from1920 As String = EngMatBaseGrades.ExtendedDataGridView1.SelectedCellValue(SelectedRowIndex, "CappedPoints_from1920")


            ' txtGrade must be filled before Load_cboAltGradeSaveLocation runs, because that query
            ' reads its @Grade value from txtGrade rather than from m_strGrade.
            m_strGrade = EngMatBaseGrades.ExtendedDataGridView1.SelectedCellValue(SelectedRowIndex, "Grade")

            txtCurrentLearningAim.Text = m_StrLearningAim & " " & _LearningAimDescription
            txtGrade.Text = m_strGrade
            txtCappedPoints.Text = _CappedPoints
            txtCappedPoints_from1920.Text = _CappedPoints_from1920
            txtEngMatType.Text = _MatEngType


            btnMapGrade.Enabled = True
            GroupBox1.Visible = True
            Load_cboAltGradeSaveLocation()

        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)

        End Try

    End Sub
    ''' <summary>
    ''' Builds one combo entry for each of the ten AltGrade columns of the current base row. The
    ''' value is the column name and the text shows the mapping or marks the slot as free. Nothing
    ''' is loaded when DBConnectionString reports no connection.
    ''' </summary>
    Private Sub Load_cboAltGradeSaveLocation()


        Dim MyConnObject As New DBConnectionString
        Dim StrConn As String = MyConnObject.DatabaseConnectionString
        If MyConnObject.ConnectionOK = True Then

            Try
                ' When AltGradeN is NULL, the concatenation inside ISNULL yields NULL, so the
                ' fallback is used. For example, NULL AltGrade3 gives 'Alternative Grade 03  -
                ' [available]' and 'B' gives 'Alternative Grade 03 - mapped to grade (B)'. The
                ' zero-padded slot numbers let ORDER BY on text keep the order 01..10. If no base
                ' row matches, the table is empty.
                Dim _CommandText As String = "  SELECT 'AltGrade1' AS AltGrade, 'Alternative Grade 01 ' + ISNULL('- mapped to grade (' + AltGrade1 + ')' ,' - [available]') AS AltGradeDescription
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

                Using sqlConnection1 As New SqlConnection(StrConn)

                    sqlConnection1.Open()
                    Using cmd As New SqlCommand(_CommandText, sqlConnection1)

                        cmd.Parameters.Add("@LearningAimRef", SqlDbType.VarChar)
                        ' A Nothing learning aim becomes an empty string, so the parameter always
                        ' carries a value.
                        cmd.Parameters("@LearningAimRef").Value = If(m_StrLearningAim, "")
                        cmd.Parameters.Add("@Grade", SqlDbType.VarChar)
                        cmd.Parameters("@Grade").Value = txtGrade.Text.ToString

                        Dim sqlDR As SqlDataReader = cmd.ExecuteReader

                        Dim mytable As New DataTable
                        mytable.Load(sqlDR)
                        ' The members are set before DataSource. Binding raises
                        ' SelectedIndexChanged, and SelectedValue must already be the AltGrade
                        ' column name when it does.
                        cboAltGradeSaveLocation.ValueMember = "AltGrade"
                        cboAltGradeSaveLocation.DisplayMember = "AltGradeDescription"
                        cboAltGradeSaveLocation.DataSource = mytable

                    End Using
                End Using
            Catch ex As Exception
                ErrMsgbox.Show("There was a problem connecting to the SQL Server Database." & Environment.NewLine & ex.Message, ex.StackTrace)

            Finally

            End Try

        End If


    End Sub

    ''' <summary>
    ''' Shows the grade stored in the chosen slot so it can be edited. An unmapped slot shows an
    ''' empty box because of ISNULL.
    ''' </summary>
    Private Sub cboAltGradeSaveLocation_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboAltGradeSaveLocation.SelectedIndexChanged
        If IsNothing(cboAltGradeSaveLocation.SelectedValue) Then
            txtAltGrade.Text = ""
            Exit Sub
        End If
        ' SelectedValue is one of the AltGrade1..AltGrade10 names from the combo query. It is
        ' placed into the SQL as the column to read, and the quotes in the key values are doubled
        ' to stay valid literals.
        txtAltGrade.Text = SQLData.GetSingleSQLStringValue("SELECT ISNULL(" & cboAltGradeSaveLocation.SelectedValue.ToString & ",'')  FROM EngMatLearningAimBase WHERE LearningAimRef = '" + Replace(m_StrLearningAim, "'", "''") + "' AND Grade = '" + Replace(m_strGrade, "'", "''") + "'")

    End Sub

    ''' <summary>
    ''' Saves txtAltGrade into the chosen slot column of the current base row. An empty box stores
    ''' NULL, which frees the slot.
    ''' </summary>
    Private Sub btnMapGrade_Click(sender As Object, e As EventArgs) Handles btnMapGrade.Click

        'Check the alt grade entered hasn't already been mapped for this LA
        If SQLData.GetSingleSQLIntegerValue("SELECT TOP(1) (CASE WHEN Count(Grade) = 0 THEN 0 ELSE 1 END) AS IsMappedGradeUsed FROM vEngMatLearningAimBase_AllGrades" &
                                " WHERE Grade = '" + Replace(txtAltGrade.Text.ToString, "'", "''") + "' AND learningaimref = '" + Replace(m_StrLearningAim.ToString, "'", "''") + "'") = 0 Then


            ' AndAlso stops at the first false test. The confirmation box only appears when the
            ' combo has items and a selected slot.
            If cboAltGradeSaveLocation.Items.Count > 0 AndAlso Not IsNothing(cboAltGradeSaveLocation.SelectedValue) AndAlso MsgBox("Are you sure you wish to change the Alternate Grade - " & cboAltGradeSaveLocation.Text.ToString & " to " & txtAltGrade.Text.ToString & "?", MsgBoxStyle.Question + MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then

                Dim MyConnObject As New DBConnectionString
                Dim StrConn As String = MyConnObject.DatabaseConnectionString
                If MyConnObject.ConnectionOK = True Then

                    Try

                        Using connection As New SqlConnection(StrConn)
                            ' The slot column name comes from the combo value. The CASE turns an
                            ' empty entry into NULL, so the combo query shows that slot as
                            ' '[available]' again.
                            Using command As New SqlCommand("UPDATE EngMatLearningAimBase" _
                                                            & " SET " + cboAltGradeSaveLocation.SelectedValue.ToString + " = (CASE WHEN @AltGrade = '' THEN NULL ELSE @AltGrade END)" _
                                                            & " WHERE LearningAimRef = @LearningAimRef AND Grade = @Grade", connection)


                                command.Parameters.Add("@Grade", SqlDbType.VarChar)
                                command.Parameters("@Grade").Value = txtGrade.Text.ToString
                                command.Parameters.Add("@LearningAimRef", SqlDbType.VarChar)
                                command.Parameters("@LearningAimRef").Value = m_StrLearningAim.ToString
                                command.Parameters.Add("@AltGrade", SqlDbType.VarChar)
                                command.Parameters("@AltGrade").Value = txtAltGrade.Text.ToString

                                command.CommandType = CommandType.Text

                                connection.Open()
                                command.ExecuteNonQuery()
                                connection.Close()
                            End Using

                        End Using

                        ' After 2.5 seconds the Tick handler rebinds, which refreshes the slot
                        ' descriptions and re-enables btnMapGrade. The button stays disabled until
                        ' then, so the same edit cannot be saved twice.
                        TimerDisplay.Interval = 2500
                        lblSaveInfo.Text = "The Grade Mapping was saved successfully." & vbNewLine & "You may need to refresh the main screen to see all changes."
                        lblSaveInfo.Visible = True
                        TimerDisplay.Enabled = True
                        btnMapGrade.Enabled = False


                        ' Writes the new value into the grid cell whose column matches the slot
                        ' name, so the main grid shows the change without a reload.
                        EngMatBaseGrades.ExtendedDataGridView1.UpdateValue(SelectedRowIndex, cboAltGradeSaveLocation.SelectedValue.ToString, txtAltGrade.Text.ToString)

                    Catch ex As Exception
                        ErrMsgbox.Show("There was a problem saving the data to the database." & Environment.NewLine & ex.Message, ex.StackTrace)

                    Finally

                    End Try

                End If

            End If

        Else
            MsgBox("The Alternative Grade you are trying to enter has already been mapped to a Grade for this Learning Aim.", MsgBoxStyle.Information)

        End If

    End Sub

    ''' <summary>
    ''' The parent form is disabled while this form is open. Closing re-enables it here and again in
    ''' the Closing handler.
    ''' </summary>
    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Try

            'Reenable form
            EngMatBaseGrades.Enabled = True

            Me.Close()

        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)

        End Try
    End Sub

    ''' <summary>
    ''' Also runs when the form is closed by other means than the close button, so the parent grid
    ''' form is re-enabled in every case.
    ''' </summary>
    Private Sub EngMatBaseGrades_Details_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        Try

            'Reenable form
            EngMatBaseGrades.Enabled = True


        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)

        End Try
    End Sub

    ''' <summary>
    ''' When the main tab control is on the primary screen, this keeps the form's top-left corner at
    ''' least 30 pixels from the left and 45 from the top. Setting Location raises Move again, but
    ''' the second pass finds both values in range.
    ''' </summary>
    Private Sub EngMatBaseGrades_Details_Move(sender As Object, e As EventArgs) Handles Me.Move
        Try
            If (Screen.FromControl(Main.TabControl1).Primary) Then
                Dim xLoc As Integer = Location.X
                Dim yLoc As Integer = Location.Y
                If (xLoc < 30) Then xLoc = 30
                If (yLoc < 45) Then yLoc = 45
                Me.Location = New Point(xLoc, yLoc)
            End If
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)

        End Try
    End Sub


    ''' <summary>
    ''' Moves the grid selection back one row and shows it. BindData reads SelectedRowIndex again
    ''' from the EngMatBaseGrades grid, replacing the value assigned just before it.
    ''' </summary>
    Private Sub btnBack_Click(sender As Object, e As EventArgs) Handles btnBack.Click
        Try
            'Move the selected data grid row up by 1
            EngMatBaseGrades.ExtendedDataGridView1.MoveBackRecord(True)
            'Return focus to Current row Index
            SelectedRowIndex = EngMatStudentQOE.ExtendedDataGridView1.SelectedRowIndex
            'Bind data to current record
            BindData()
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)

        End Try
    End Sub

    ''' <summary>
    ''' Moves the grid selection forward one row and shows it, following the same order as the back
    ''' button.
    ''' </summary>
    Private Sub btnNext_Click(sender As Object, e As EventArgs) Handles btnNext.Click
        Try
            'Move the selected data grid row down by 1
            EngMatBaseGrades.ExtendedDataGridView1.MoveNextRecord(True)
            'Return focus to Current row Index
            SelectedRowIndex = EngMatStudentQOE.ExtendedDataGridView1.SelectedRowIndex
            'Bind data to current record
            BindData()
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)

        End Try
    End Sub

    ''' <summary>
    ''' The timer is switched off first so it fires only once. BindData then shows the saved mapping
    ''' and re-enables the map button.
    ''' </summary>
    Private Sub TimerDisplay_Tick(sender As Object, e As EventArgs) Handles TimerDisplay.Tick
        Try
            TimerDisplay.Enabled = False
            BindData()
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)

        End Try
    End Sub


End Class
