' Edits the AltGrade2 value of one QualificationCodeGradeLookup row, picked from the grid on the
' QualificationCodeGrade list form, and can step Back or Next through that grid. LoadData reads
' the row into a snapshot field and the text box. DataAction_Update validates, compares the text
' with that snapshot and writes it with UpdateData. The Back, Next and Save handlers each act on
' its result code. The list form is re-enabled whenever this form closes, unless the user cancels
' the close.
Imports System.Data
Imports System.Data.SqlClient

Public Class QualificationCodeGrade_Details
    Private SelectedRowIndex As Integer
    Private ID As Integer

    ''' <summary>
    ''' Snapshot of AltGrade2 as last read by LoadData. HasDataChanged compares the text box against
    ''' it, so it must be refreshed after every record change.
    ''' </summary>
    Private strAltGrade2 As String = ""
    ''' <summary>
    ''' Set only when a row is read. If a later query returns no row, it and strAltGrade2 keep the
    ''' previous record's values.
    ''' </summary>
    Private intID As Integer = 0
    ''' <summary>
    ''' Set only by a successful Save. It lets Details_Closing skip the unsaved-changes prompt.
    ''' </summary>
    Private m_DataSaved As Boolean = False

    Private Sub Details_Load(sender As Object, e As EventArgs) Handles Me.Load

        Try
            ' The row index and record ID come from the list form's grid, so that grid must have a
            ' selected row before this form loads.
            SelectedRowIndex = QualificationCodeGrade.ExtendedDataGridView1.SelectedRowIndex
            ID = QualificationCodeGrade.ExtendedDataGridView1.SelectedRecordID
            LoadData(ID)
            ' Showing the form first gives the text box a visible control to take focus.
            Me.Show()
            txtAlternativeGrade2.Focus()
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Reads one row by ID into strAltGrade2 and intID. Any failure to read shows a message and
    ''' leaves both fields as they were. No query runs when ConnectionOK is False.
    ''' </summary>
    Private Sub LoadData(ID As Integer)
        Dim DBClass As New DBConnectionString
        Dim strSQLConnectionString As String = DBClass.DatabaseConnectionString

        If DBClass.ConnectionOK = True Then
            Try
                Using conn As New SqlConnection(strSQLConnectionString)
                    Using cmd As New SqlCommand("SELECT * FROM QualificationCodeGradeLookup WHERE ID = @ID", conn)
                        cmd.Parameters.Add("@ID", SqlDbType.Int)
                        cmd.Parameters("@ID").Value = ID

                        cmd.CommandType = CommandType.Text
                        conn.Open()
                        Dim sqlReader As SqlDataReader = cmd.ExecuteReader
                        ' ID is the lookup key, so at most one row is expected; if several came
                        ' back, the last one would win.
                        While sqlReader.Read
                            strAltGrade2 = sqlReader.Item("AltGrade2").ToString
                            intID = CInt(sqlReader.Item("ID"))
                        End While
                        conn.Close()
                    End Using
                End Using
            Catch ex As Exception
                ErrMsgbox.Show("The record could not be read from the database." & vbCrLf &
                                   ex.Message, ex.StackTrace)
            Finally

            End Try
        End If
        ' The descriptive heading is built from the grid's current row rather than from the
        ' database. For example, code "ABC", description "Maths" and grade "B" give "ABC - Maths -
        ' B".
        If intID > 0 Then
            txtAlternativeGrade2.Text = strAltGrade2
            SelectedRowIndex = QualificationCodeGrade.ExtendedDataGridView1.SelectedRowIndex
            Dim QualificationCode As String = QualificationCodeGrade.ExtendedDataGridView1.SelectedCellValue(SelectedRowIndex, "QualificationCode")
            Dim QualificationCodeDesc As String = QualificationCodeGrade.ExtendedDataGridView1.SelectedCellValue(SelectedRowIndex, "QualificationCodeDescription")
            Dim Grade As String = QualificationCodeGrade.ExtendedDataGridView1.SelectedCellValue(SelectedRowIndex, "Grade")
            txtQualificationCode_Grade.Text = QualificationCode & " - " & QualificationCodeDesc & " - " & Grade
        End If

    End Sub

    ''' <summary>
    ''' Returns an empty string when the input is acceptable, otherwise the message to show. A
    ''' 21-character grade fails; 20 characters pass.
    ''' </summary>
    Private Function ValidateData() As String
        Dim strError As String = ""

        If Len(txtAlternativeGrade2.Text) > 20 Then
            strError = "The Grade cannot exceed 20 characters."
        End If

        Return strError
    End Function

    ''' <summary>
    ''' True only when the text box differs from the value loaded from the database. An edit that
    ''' restores the original text counts as unchanged.
    ''' </summary>
    Private Function HasDataChanged() As Boolean

        HasDataChanged = False

        If strAltGrade2 <> txtAlternativeGrade2.Text Then
            HasDataChanged = True
        End If

        Return HasDataChanged
    End Function

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Try
            Me.Close()
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Every path except a "No" answer re-enables the list form. A "No" sets e.Cancel, so this form
    ''' stays open and the list form stays disabled.
    ''' </summary>
    Private Sub Details_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing

        Try
            If Not m_DataSaved Then
                If HasDataChanged() Then
                    If MsgBox("Are you sure you wish to close?", MsgBoxStyle.Question + vbYesNo) = vbYes Then
                        QualificationCodeGrade.Enabled = True
                    Else
                        e.Cancel = True
                    End If
                Else
                    QualificationCodeGrade.Enabled = True
                End If
            Else
                QualificationCodeGrade.Enabled = True
            End If
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try

    End Sub

    ''' <summary>
    ''' Only while Main.TabControl1 is on the primary screen, the form is held at least 30 pixels
    ''' from the left and 45 from the top. For example, dragging it to (10, 100) puts it back at
    ''' (30, 100).
    ''' </summary>
    Private Sub QualificationCodeGrade_Details_Move(sender As Object, e As EventArgs) Handles Me.Move
        Try
            Dim CurrentScreen As Screen = Screen.FromControl(Main.TabControl1)
            If CurrentScreen.Primary = True Then
                Dim TmpLeft As Integer = Me.Location.X
                Dim TmpTop As Integer = Me.Location.Y
                If TmpLeft < 30 Then TmpLeft = 30
                If TmpTop < 45 Then TmpTop = 45
                Me.Location = New System.Drawing.Point(TmpLeft, TmpTop)
            End If
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    Private Sub btnBack_Click(sender As Object, e As EventArgs) Handles btnBack.Click
        Try
            ' The edited record's row index is taken before saving, because the refresh inside
            ' DataAction_Update can move that record to another row.
            Dim CurrentRowIndexBeforeUpdate As Integer = QualificationCodeGrade.ExtendedDataGridView1.GetRowIndex(ID)

            Dim intSaveResult = DataAction_Update()

            ' A failed validation or write leaves the form on the current record with nothing
            ' reloaded.
            If intSaveResult <> Enums.DataAction_Update.NoUpdate_NoContinue Then
                If intSaveResult = Enums.DataAction_Update.Update_Continue Then
                    TimerDisplay.Interval = 4000
                    lblSaveInfo.Text = "The record was saved successfully"
                    lblSaveInfo.Visible = True
                    TimerDisplay.Enabled = True
                    QualificationCodeGrade.ExtendedDataGridView1.RefreshRow(CurrentRowIndexBeforeUpdate)
                    ' The flag passed to MoveBackRecord depends on whether the saved record now
                    ' sits above its old row. For example, a record at row 5 that moves to row 3
                    ' after the refresh gives 3 < 5, so False is passed.
                    If QualificationCodeGrade.ExtendedDataGridView1.GetRowIndex(ID) < CurrentRowIndexBeforeUpdate Then
                        QualificationCodeGrade.ExtendedDataGridView1.MoveBackRecord(False)
                    Else
                        QualificationCodeGrade.ExtendedDataGridView1.MoveBackRecord(True)
                    End If
                    SelectedRowIndex = QualificationCodeGrade.ExtendedDataGridView1.SelectedRowIndex
                ElseIf intSaveResult = Enums.DataAction_Update.NoUpdate_Continue Then
                    QualificationCodeGrade.ExtendedDataGridView1.MoveBackRecord(True)
                End If

                ' Whatever the move, the grid's newly selected record becomes the one being
                ' edited, and its data replaces the snapshot.
                ID = QualificationCodeGrade.ExtendedDataGridView1.SelectedRecordID
                LoadData(ID)
            End If
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    Private Sub btnNext_Click(sender As Object, e As EventArgs) Handles btnNext.Click

        Try
            Dim CurrentRowIndexBeforeUpdate As Integer = QualificationCodeGrade.ExtendedDataGridView1.GetRowIndex(ID)

            Dim intSaveResult = DataAction_Update()

            If intSaveResult <> Enums.DataAction_Update.NoUpdate_NoContinue Then
                If intSaveResult = Enums.DataAction_Update.Update_Continue Then
                    TimerDisplay.Interval = 4000
                    lblSaveInfo.Text = "The record was saved successfully"
                    lblSaveInfo.Visible = True
                    TimerDisplay.Enabled = True
                    QualificationCodeGrade.ExtendedDataGridView1.RefreshRow(CurrentRowIndexBeforeUpdate)
                    ' Mirrors btnBack_Click. If the saved record now sits below its old row, for
                    ' example row 5 moving to row 7, False is passed to MoveNextRecord.
                    If QualificationCodeGrade.ExtendedDataGridView1.GetRowIndex(ID) > CurrentRowIndexBeforeUpdate Then
                        QualificationCodeGrade.ExtendedDataGridView1.MoveNextRecord(False)
                    Else
                        QualificationCodeGrade.ExtendedDataGridView1.MoveNextRecord(True)
                    End If
                    SelectedRowIndex = QualificationCodeGrade.ExtendedDataGridView1.SelectedRowIndex
                ElseIf intSaveResult = Enums.DataAction_Update.NoUpdate_Continue Then
                    QualificationCodeGrade.ExtendedDataGridView1.MoveNextRecord(True)
                End If

                ID = QualificationCodeGrade.ExtendedDataGridView1.SelectedRecordID
                LoadData(ID)
            End If
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Returns False either when ConnectionOK is False, with no message, or when the write throws,
    ''' after showing the error. Otherwise it returns True, whether or not any row matched the ID.
    ''' </summary>
    Private Function UpdateData(ID As Integer) As Boolean

        Dim blnReturn As Boolean = True

        Dim DBClass As New DBConnectionString
        Dim strSQLConnectionString As String = DBClass.DatabaseConnectionString

        If DBClass.ConnectionOK = True Then
            Try
                Using conn As New SqlConnection(strSQLConnectionString)
                    Using cmd As New SqlCommand("UPDATE QualificationCodeGradeLookup SET AltGrade2 = @Value WHERE ID = @ID", conn)
                        cmd.Parameters.Add("@ID", SqlDbType.Int)
                        cmd.Parameters("@ID").Value = ID

                        cmd.Parameters.Add("@Value", SqlDbType.VarChar)
                        cmd.Parameters("@Value").Value = txtAlternativeGrade2.Text.ToString()

                        cmd.CommandType = CommandType.Text
                        conn.Open()
                        cmd.ExecuteNonQuery()
                        conn.Close()
                    End Using
                End Using
            Catch ex As Exception
                ErrMsgbox.Show("There was a problem saving the data to the database." & vbCrLf & ex.Message, ex.StackTrace)
                blnReturn = False
            Finally

            End Try
        Else
            blnReturn = False
        End If

        Return blnReturn

    End Function

    ''' <summary>
    ''' On success, the list form is re-enabled and m_DataSaved is set before Close, so
    ''' Details_Closing does not prompt about the change just saved.
    ''' </summary>
    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click

        Try
            If SaveData() Then
                QualificationCodeGrade.Enabled = True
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
    ''' Counts as success both when a change was written and when there was nothing to write. Only a
    ''' failed validation or write returns False and keeps the form open.
    ''' </summary>
    Private Function SaveData() As Boolean
        Dim blnSuccess As Boolean = False

        Dim intSaveResult As Integer = DataAction_Update()

        If intSaveResult = Enums.DataAction_Update.Update_Continue Or intSaveResult = Enums.DataAction_Update.NoUpdate_Continue Then
            blnSuccess = True
            If intSaveResult = Enums.DataAction_Update.Update_Continue Then
                ' The confirmation goes on the list form's label, because this form is about to
                ' close. MainFormTimerDisplay hides it after 4000 ms.
                MainFormTimerDisplay.Interval = 4000
                QualificationCodeGrade.lblSaveInfo.Text = "The record was saved successfully"
                QualificationCodeGrade.lblSaveInfo.Visible = True
                MainFormTimerDisplay.Enabled = True
            End If

            If QualificationCodeGrade.ExtendedDataGridView1.RowCount = 0 Then
                btnBack.Enabled = False
                btnNext.Enabled = False
                btnSave.Enabled = False
            End If
        Else
            blnSuccess = False
        End If

        Return blnSuccess
    End Function

    ''' <summary>
    ''' Return codes: 1 means validation or the update failed and nothing was written, 3 means the text differed
    ''' and an update was issued, and 4 means nothing had changed. The Back, Next and Save handlers
    ''' all branch on these values.
    ''' </summary>
    Private Function DataAction_Update() As Integer
        Dim intReturnCode As Integer = Enums.DataAction_Update.NoUpdate_Continue

        ' The validation message is worked out a second time for the message box when validation
        ' fails.
        If ValidateData() = "" Then
            If HasDataChanged() = True Then
                If UpdateData(ID) = False Then
                    Return Enums.DataAction_Update.NoUpdate_NoContinue
                End If
                ' The grid is reloaded so it shows the new value, and the edited record is
                ' selected again. The Back and Next handlers rely on this when they compare row
                ' indexes afterwards.
                QualificationCodeGrade.ExtendedDataGridView1.RefreshGrid()
                QualificationCodeGrade.ExtendedDataGridView1.SelectRecord(ID)
                intReturnCode = Enums.DataAction_Update.Update_Continue
                If QualificationCodeGrade.ExtendedDataGridView1.RowCount = 0 Then
                    btnBack.Enabled = False
                    btnNext.Enabled = False
                    btnSave.Enabled = False
                End If
            End If
        Else
            MsgBox(ValidateData())
            intReturnCode = Enums.DataAction_Update.NoUpdate_NoContinue
        End If

        Return intReturnCode
    End Function

    ''' <summary>
    ''' Hides this form's save confirmation once. The Tick handler turns the timer off, so it fires
    ''' once per save.
    ''' </summary>
    Friend WithEvents TimerDisplay As New Timer
    Private Sub TimerDisplay_Tick(sender As Object, e As EventArgs) Handles TimerDisplay.Tick
        TimerDisplay.Enabled = False
        lblSaveInfo.Visible = False
    End Sub

    ''' <summary>
    ''' Hides the list form's save confirmation after a save through btnSave, and also turns itself
    ''' off on its first tick.
    ''' </summary>
    Friend WithEvents MainFormTimerDisplay As New Timer
    Private Sub MainFormTimerDisplay_Tick(sender As Object, e As EventArgs) Handles MainFormTimerDisplay.Tick
        MainFormTimerDisplay.Enabled = False
        QualificationCodeGrade.lblSaveInfo.Visible = False
    End Sub

End Class
