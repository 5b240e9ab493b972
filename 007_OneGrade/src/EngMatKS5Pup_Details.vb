' A details form for one EngMatKS5Pup record, whose ID and row index come from the selected row of
' the EngMatKS5Pup form's grid. It loads forename, surname and gender from vEngMatKS5Pup, then
' shows either the linked StudentRef with an unassign button or GroupBox1. The search fills this
' form's own grid from vEngMatStudent using those text boxes, and assigning writes the chosen
' student's StudentRef to the record. After an assign or unassign, the same StudentRef cell in the
' EngMatKS5Pup grid is updated so both forms agree. A timer hides the status label four seconds
' after each save.
Imports System.Data.SqlClient
Imports System.ComponentModel

Public Class EngMatKS5Pup_Details

    ''' <summary>
    ''' Filled only by the ExtendedGridSelectionChanged handler and read by the assign button, so it
    ''' stays 0 until a row in this form's grid has been selected.
    ''' </summary>
    Dim m_ExtendedDataGridSelectedValue As Integer = 0
    ''' <summary>
    ''' Row index in the EngMatKS5Pup grid, copied on load, Back, Next and unassign; assign uses it
    ''' to update that grid's StudentRef cell.
    ''' </summary>
    Dim SelectedRowIndex As Integer
    ''' <summary>
    ''' Key of the EngMatKS5Pup record being shown; every query and update on this form uses it.
    ''' </summary>
    Dim ID As Integer
    ''' <summary>
    ''' Set by the assign button to the StudentRef the record held before the assignment was
    ''' attempted.
    ''' </summary>
    Dim m_OldID As String

    ''' <summary>
    ''' ID must be read from the search grid before BindData and IsStudentAssigned run, because both
    ''' query by it.
    ''' </summary>
    Private Sub EngMatKS5Pup_Details_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try
            'Get Seleected Sample Row ID from the Search form
            SelectedRowIndex = EngMatKS5Pup.ExtendedDataGridView1.SelectedRowIndex
            ID = EngMatKS5Pup.ExtendedDataGridView1.SelectedRecordID

            BindData()
            IsStudentAssigned()
            txtForenames.Focus()
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Chooses between the "assigned" display and GroupBox1 from the record's current StudentRef. A
    ''' failed lookup is swallowed, so the record then shows as unassigned.
    ''' </summary>
    Private Sub IsStudentAssigned()
        Dim StudentRef As String = ""

        Try
            StudentRef = SQLData.GetSingleSQLStringValue("SELECT StudentRef FROM EngMatKS5Pup WHERE ID = " & ID.ToString)
        Catch ex As Exception

        End Try
        ' Len returns 0 for both an empty string and Nothing, so either result counts as
        ' unassigned.
        If Len(StudentRef) > 0 Then
            GroupBox1.Visible = False
            lblStudentInformation.Visible = True
            btnUnAssign.Visible = True
            lblStudentInformation.Text = "This student is assigned to StudentRef " & StudentRef.ToString
        Else
            GroupBox1.Visible = True
            lblStudentInformation.Visible = False
            btnUnAssign.Visible = False
        End If
    End Sub

    Private Sub btnUnAssign_Click(sender As Object, e As EventArgs) Handles btnUnAssign.Click
        Try

            Dim DBString As New DBConnectionString
            Dim ConnectionString As String = DBString.DatabaseConnectionString
            Dim StudentRef As String = ""

            ' Read again here so the confirmation message names the reference about to be cleared.
            StudentRef = SQLData.GetSingleSQLStringValue("SELECT StudentRef FROM EngMatKS5Pup WHERE ID = " & ID.ToString)

            If MsgBox("Do you wish to UnAssign the StudentRef " & StudentRef & " from the record?", vbQuestion + vbYesNo, "Update KS5Pup record?") = vbYes Then
                ' If ConnectionOK is False, the update is skipped with no message.
                If DBString.ConnectionOK Then
                    Try
                        Using MyConnection As New System.Data.SqlClient.SqlConnection(ConnectionString)
                            Using MyCommand As New System.Data.SqlClient.SqlCommand("UPDATE EngMatKS5Pup " _
                                                                             & "SET StudentRef = NULL " _
                                                                             & "WHERE ID = @ID", MyConnection)

                                MyCommand.Parameters.Add("@ID", SqlDbType.Int)
                                MyCommand.Parameters("@ID").Value = ID

                                MyCommand.CommandType = CommandType.Text

                                MyConnection.Open()
                                MyCommand.ExecuteNonQuery()
                                MyConnection.Close()

                            End Using
                        End Using

                        TimerDisplay.Interval = 4000
                        lblSaveInfo.Text = "Student UnAssigned Successfully"
                        lblSaveInfo.Visible = True
                        TimerDisplay.Enabled = True

                        ' The search grid row is re-read and its StudentRef cell blanked, so the
                        ' grid matches the database without being rebound.
                        SelectedRowIndex = EngMatKS5Pup.ExtendedDataGridView1.SelectedRowIndex
                        EngMatKS5Pup.ExtendedDataGridView1.UpdateValue(SelectedRowIndex, "StudentRef", "")
                        IsStudentAssigned()

                    Catch ex As Exception
                        ErrMsgbox.Show(ex.Message, ex.StackTrace)
                    Finally
                        DBString = Nothing
                    End Try

                End If
            End If
            ' Runs whether or not the user confirmed, so the display always reflects the database
            ' after the button is pressed.
            IsStudentAssigned()

        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Re-enables the EngMatKS5Pup form before this one closes.
    ''' </summary>
    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Try
            EngMatKS5Pup.Enabled = True
            Me.Close()
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Also re-enables EngMatKS5Pup here, so closing by any route, not only btnClose, leaves that
    ''' form usable.
    ''' </summary>
    Private Sub EngMatKS5Pup_Details_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        Try
            EngMatKS5Pup.Enabled = True
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' On the primary screen, the window is kept at least 30 pixels from the left and 45 from the
    ''' top; moving it to (10, 100) snaps it to (30, 100). Setting Location raises Move again, but
    ''' the values are then already in range, so nothing further changes.
    ''' </summary>
    Private Sub EngMatKS5Pup_Details_Move(sender As Object, e As EventArgs) Handles Me.Move
        Try
            If Screen.FromControl(Main.TabControl1).Primary = True Then
                Dim x As Integer = Me.Location.X
                Dim y As Integer = Me.Location.Y

                If x < 30 Then
                    x = 30
                End If
                If y < 45 Then
                    y = 45
                End If
                Me.Location = New Point(x, y)
            End If
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    Private Sub btnBack_Click(sender As Object, e As EventArgs) Handles btnBack.Click
        Try
            'Move record back in the Search form
            EngMatKS5Pup.ExtendedDataGridView1.MoveBackRecord(True)
            'Get Seleected Sample Row ID from the Search form
            SelectedRowIndex = EngMatKS5Pup.ExtendedDataGridView1.SelectedRowIndex
            ID = EngMatKS5Pup.ExtendedDataGridView1.SelectedRecordID

            BindData()
            IsStudentAssigned()

            ' Search results and the assign button belong to the previous record, so they are
            ' hidden after the record changes.
            ExtendedDataGridView1.Visible = False
            btnAssignStudentRef.Visible = False
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    Private Sub btnNext_Click(sender As Object, e As EventArgs) Handles btnNext.Click
        Try
            'Move record forward in the Search form
            EngMatKS5Pup.ExtendedDataGridView1.MoveNextRecord(True)
            'Get Seleected Sample Row ID from the Search form
            SelectedRowIndex = EngMatKS5Pup.ExtendedDataGridView1.SelectedRowIndex
            ID = EngMatKS5Pup.ExtendedDataGridView1.SelectedRecordID

            BindData()
            IsStudentAssigned()
            ' Same reset as Back: hides results left from the previous record.
            ExtendedDataGridView1.Visible = False
            btnAssignStudentRef.Visible = False
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Runs three single-value queries on vEngMatKS5Pup, one per field. Any failure is swallowed
    ''' and leaves the remaining fields blank.
    ''' </summary>
    Private Sub BindData()

        'Bind the controls to screen
        Dim Forename As String = ""
        Dim Surname As String = ""
        Dim Gender As String = ""

        Try
            Forename = SQLData.GetSingleSQLStringValue("Select Distinct Forename FROM vEngMatKS5Pup WHERE ID = " & ID)
            Surname = SQLData.GetSingleSQLStringValue("Select Distinct Surname FROM vEngMatKS5Pup WHERE ID = " & ID)
            Gender = SQLData.GetSingleSQLStringValue("Select Distinct Gender FROM vEngMatKS5Pup WHERE ID = " & ID)
        Catch ex As Exception
        End Try


        txtForenames.Text = Trim(Forename)
        txtSurname.Text = Trim(Surname)
        txtGender.Text = Trim(Gender)

        txtForenames.Focus()
        ' Makes Enter run the student search from any text box.
        Me.AcceptButton = btnSearch

    End Sub

    ''' <summary>
    ''' Builds a WHERE clause for the vEngMatStudent grid from the three text boxes. It runs only
    ''' when a record ID greater than 0 is loaded. For surname "Smith" and gender "F", the clause is
    ''' "1 = 1 AND Surname LIKE '%Smith%' AND Gender LIKE '%F%' ".
    ''' </summary>
    Private Sub btnSearch_Click(sender As Object, e As EventArgs) Handles btnSearch.Click
        Try
            ' Starting with "1 = 1 " lets each filter be appended with AND, whichever boxes are
            ' filled.
            Dim WhereClause As String = "1 = 1 "

            If ID > 0 Then

                If Not String.IsNullOrWhiteSpace(txtSurname.Text) Then
                    Dim StrName As String = Trim(txtSurname.Text)
                    ' In the surname, quotes become the % wildcard, so "O'Neil" matches as
                    ' '%O%Neil%'. The forename and gender filters double quotes instead.
                    WhereClause = WhereClause & "AND Surname LIKE " & "'%" & StrName.Replace("'", "%") & "%' "
                End If
                If Not String.IsNullOrWhiteSpace(txtForenames.Text) Then
                    WhereClause = WhereClause & "AND Forenames LIKE " & "'%" & Trim(txtForenames.Text).Replace("'", "''") & "%' "
                End If
                If Not String.IsNullOrWhiteSpace(txtGender.Text) Then
                    WhereClause = WhereClause & "AND Gender LIKE " & "'%" & Trim(txtGender.Text).Replace("'", "''") & "%' "
                End If

                Dim ColumnSpecification As New DataSourceColumnSpecification

                ExtendedDataGridView1.DataSource = "vEngMatStudent"
                ExtendedDataGridView1.ColumnArrayList = ColumnSpecification.EngMatStudentKS5PupSearch_DetailsColumnList
                ExtendedDataGridView1.WhereClause = WhereClause
                ExtendedDataGridView1.BindGrid()

                ExtendedDataGridView1.Visible = True
                ' Assigning is offered only when the search returned at least one student.
                If ExtendedDataGridView1.RowCount > 0 Then
                    btnAssignStudentRef.Visible = True
                Else
                    btnAssignStudentRef.Visible = False
                End If
            End If

        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    'Item selected in the Extended grid
    Private Sub ExtendedGridSelectionChanged(ByVal SelectedID As Integer) Handles ExtendedDataGridView1.ExtendedGridSelectionChanged
        Try
            'Store the selected Value
            m_ExtendedDataGridSelectedValue = SelectedID

        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try

    End Sub

    ''' <summary>
    ''' Looks up the selected student's StudentRef and refuses it if any EngMatKS5Pup record already
    ''' holds it. Otherwise, after the user confirms, it writes the StudentRef to this record.
    ''' </summary>
    Private Sub btnAssignStudentRef_Click(sender As Object, e As EventArgs) Handles btnAssignStudentRef.Click
        Try
            Dim StudentID As Integer = m_ExtendedDataGridSelectedValue

            'Get the Student Ref for the selected record from the Extended grid
            Dim StudentRef As String = SQLData.GetSingleSQLStringValue("SELECT StudentRef FROM EngMatStudent WHERE ID = " & StudentID.ToString)

            Try
                ' A failure here is ignored and does not stop the assignment.
                m_OldID = SQLData.GetSingleSQLStringValue("SELECT StudentRef FROM EngMatKS5Pup WHERE ID = " & ID.ToString)
            Catch ex As Exception

            End Try

            ' Check the StudentRef isn't already assigned to a record
            Dim dbStudRefCount As String = SQLData.GetSingleSQLStringValue("SELECT TOP(1) StudentRef FROM EngMatKS5Pup WHERE EngMatKS5Pup.StudentRef = '" & Replace(StudentRef, "'", "''") & "'")
            If Len(dbStudRefCount) = 0 Then

                Dim DBString As New DBConnectionString
                Dim ConnectionString As String = DBString.DatabaseConnectionString

                If MsgBox("Do you wish to assign the record with the selected student: " & vbCrLf _
                          & StudentRef & "?", vbQuestion + vbYesNo, "Update KS5Pup record?") = vbYes Then
                    If DBString.ConnectionOK Then
                        Try
                            Using MyConnection As New System.Data.SqlClient.SqlConnection(ConnectionString)
                                Using MyCommand As New System.Data.SqlClient.SqlCommand("UPDATE EngMatKS5Pup " _
                                                                             & "SET StudentRef = @StudentRef " _
                                                                             & "WHERE ID = @ID", MyConnection)
                                    ' Passed as a parameter, so quotes in the reference need no
                                    ' escaping here, unlike the check above.
                                    MyCommand.Parameters.Add("@StudentRef", SqlDbType.VarChar)
                                    MyCommand.Parameters("@StudentRef").Value = StudentRef

                                    MyCommand.Parameters.Add("@ID", SqlDbType.Int)
                                    MyCommand.Parameters("@ID").Value = ID

                                    MyCommand.CommandType = CommandType.Text

                                    MyConnection.Open()
                                    MyCommand.ExecuteNonQuery()
                                    MyConnection.Close()

                                End Using
                            End Using

                            TimerDisplay.Interval = 4000
                            lblSaveInfo.Text = "Student Assigned Successfully"
                            lblSaveInfo.Visible = True
                            TimerDisplay.Enabled = True

                            ' Uses the SelectedRowIndex stored on load, Back or Next to update the
                            ' matching row in the search grid.
                            EngMatKS5Pup.ExtendedDataGridView1.UpdateValue(SelectedRowIndex, "StudentRef", StudentRef.ToString)
                            ExtendedDataGridView1.Visible = False
                            btnAssignStudentRef.Visible = False
                            IsStudentAssigned()
                        Catch ex As Exception
                            ErrMsgbox.Show(ex.Message, ex.StackTrace)
                        Finally
                            DBString = Nothing
                        End Try
                    End If
                End If
            Else
                MsgBox("Cannot assign the selected Student." & vbCrLf & "The StudentRef is already assigned to another KS5Pup record", MsgBoxStyle.Information)
            End If

        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub


    ''' <summary>
    ''' Used as a one-shot timer: each save sets a 4000 ms interval and enables it, and the first
    ''' tick turns it off again.
    ''' </summary>
    Friend WithEvents TimerDisplay As New Timer
    ''' <summary>
    ''' Disables the timer before hiding the label, so the status message disappears once per save.
    ''' </summary>
    Private Sub TimerDisplay_Tick(sender As Object, e As EventArgs) Handles TimerDisplay.Tick
        TimerDisplay.Enabled = False
        lblSaveInfo.Visible = False
    End Sub


End Class
