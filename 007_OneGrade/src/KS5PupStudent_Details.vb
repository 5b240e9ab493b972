''' <summary>
''' Shows one KS5Pup record chosen in the KS5PupStudent grid and lets the user link it to a row of
''' the Student table by StudentRef, or remove that link. On load, and after Back or Next, the
''' record ID is read from the parent grid, BindData fills the text boxes from vKS5Pup, and
''' IsStudentAssigned switches between the search group and the "assigned" label. Search fills this
''' form's own grid, and its selection event stores the chosen Student ID for the assign button.
''' Assign and unassign update KS5Pup by ID, then write the new StudentRef into the parent grid row
''' so the list matches without a reload.
''' </summary>
Public Class KS5PupStudent_Details
    ''' <summary>
    ''' ID of the Student row last selected in the search grid. It stays 0 until the grid raises a
    ''' selection and is not reset by a new search or by moving to another record.
    ''' </summary>
    Dim m_ExtendedDataGridSelectedValue As Integer = 0
    Dim SelectedRowIndex As Integer
    ''' <summary>
    ''' KS5Pup record ID taken from the parent grid. Every lookup and update in this form is keyed
    ''' on it.
    ''' </summary>
    Dim ID As Integer
    Dim m_OldID As String

    Private Sub L3VAStudent_Details_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            ' The index and ID must be read before BindData and IsStudentAssigned, because both
            ' query by ID.
            SelectedRowIndex = KS5PupStudent.ExtendedDataGridView1.SelectedRowIndex
            ID = KS5PupStudent.ExtendedDataGridView1.SelectedRecordID


            Call BindData()
            Call IsStudentAssigned()
            txtForenames.Focus()

        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub
    Private Sub IsStudentAssigned()
        Dim StudentRef As String = ""

        Try
            'check if a matching record exists

            StudentRef = SQLData.GetSingleSQLStringValue("SELECT StudentRef FROM vKS5Pup WHERE ID = " & ID.ToString)

        Catch ex As Exception

        End Try

        'if there is already a record then do not display the data entry part
        If Len(StudentRef) > 0 Then
            ' A non-empty StudentRef hides the search group and shows the label and unassign
            ' button. For example, StudentRef "S123" gives "This record is assigned to StudentRef
            ' S123". A failed lookup leaves StudentRef empty, so the search group is shown
            ' instead.
            GroupBox1.Visible = False
            lblStudentInformation.Visible = True
            btnUnAssign.Visible = True

            lblStudentInformation.Text = "This record is assigned to StudentRef " & StudentRef.ToString
        Else
            GroupBox1.Visible = True
            lblStudentInformation.Visible = False
            btnUnAssign.Visible = False
        End If
    End Sub


    Private Sub btnUnAssign_Click(sender As Object, e As EventArgs) Handles btnUnAssign.Click
        Try
            Dim DBCS As DBConnectionString = New DBConnectionString
            Dim ConnectionString As String = DBCS.DatabaseConnectionString
            Dim StudentRef As String = ""


            ' The current StudentRef is read only so the confirmation prompt can name it. The
            ' update itself sets the column to NULL by the parameterised ID.
            StudentRef = SQLData.GetSingleSQLStringValue("SELECT StudentRef FROM vKS5Pup WHERE ID = " & ID.ToString)

            If MsgBox("Do you wish to UnAssign the StudentRef " & StudentRef & " from the record?", vbQuestion + vbYesNo, "Update KS5Pup record?") = vbYes Then
                ' When ConnectionOK is false nothing is written and no message is shown.
                If DBCS.ConnectionOK Then
                    Try
                        Using dbCon As New SqlClient.SqlConnection(ConnectionString)
                            Using cmd As New SqlClient.SqlCommand("UPDATE KS5Pup SET StudentRef = NULL WHERE ID = @ID", dbCon)

                                cmd.Parameters.Add("@ID", SqlDbType.Int)
                                cmd.Parameters("@ID").Value = ID

                                cmd.CommandType = Data.CommandType.Text
                                dbCon.Open()
                                cmd.ExecuteNonQuery()
                                dbCon.Close()

                            End Using
                        End Using

                        ' The status label stays visible for 4000 ms, then TimerDisplay_Tick hides
                        ' it.
                        TimerDisplay.Interval = 4000
                        lblSaveInfo.Text = "Student " & "UnAssigned Successfully"
                        lblSaveInfo.Visible = True
                        TimerDisplay.Enabled = True

                        ' The row index is read again just before UpdateValue so the blank
                        ' StudentRef goes to the row now selected in the parent grid.
                        SelectedRowIndex = KS5PupStudent.ExtendedDataGridView1.SelectedRowIndex
                        KS5PupStudent.ExtendedDataGridView1.UpdateValue(SelectedRowIndex, "StudentRef", "")

                        Call IsStudentAssigned()

                    Catch ex As Exception
                        ErrMsgbox.Show(ex.Message, ex.StackTrace)
                    Finally
                        DBCS = Nothing
                    End Try

                End If
            End If

            ' Runs whether the user answered yes or no. After a successful unassign,
            ' IsStudentAssigned therefore runs twice.
            Call IsStudentAssigned()

        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Try
            ' Re-enables the parent form before closing. The Closing handler does the same, which
            ' covers closing by other means such as the title bar.
            KS5PupStudent.Enabled = True
            Me.Close()
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    Private Sub KS5PupStudent_Details_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        Try
            KS5PupStudent.Enabled = True

        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    Private Sub KS5PupStudent_Details_Move(sender As Object, e As System.EventArgs) Handles Me.Move

        Try
            ' Applies only while the screen holding Main.TabControl1 is the primary screen. The
            ' left edge is kept at 30 or more and the top at 45 or more. For example, dragging to
            ' (10, 100) snaps to (30, 100). Setting Location raises Move again, but the values are
            ' then in range, so nothing changes a second time.
            If Screen.FromControl(Main.TabControl1).Primary Then
                Dim xloc As Integer = Me.Location.X
                Dim yLoc As Integer = Me.Location.Y

                If xloc < 30 Then xloc = 30
                If yLoc < 45 Then yLoc = 45

                Me.Location = New Drawing.Point(xloc, yLoc)
            End If
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try

    End Sub


    Private Sub btnBack_Click(sender As Object, e As EventArgs) Handles btnBack.Click
        Try
            ' Steps the parent grid back one record, then takes its new index and ID and rebinds.
            ' The search grid and assign button are hidden so a result found for the previous
            ' record is not assigned to this one.
            KS5PupStudent.ExtendedDataGridView1.MoveBackRecord(True)
            SelectedRowIndex = KS5PupStudent.ExtendedDataGridView1.SelectedRowIndex
            ID = KS5PupStudent.ExtendedDataGridView1.SelectedRecordID
            Call BindData()

            ExtendedDataGridView1.Visible = False
            btnAssignStudentRef.Visible = False

            Call IsStudentAssigned()


        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try

    End Sub

    Private Sub btnNext_Click(sender As Object, e As EventArgs) Handles btnNext.Click
        Try
            ' Same as Back, but moves the parent grid forward one record.
            KS5PupStudent.ExtendedDataGridView1.MoveNextRecord(True)
            SelectedRowIndex = KS5PupStudent.ExtendedDataGridView1.SelectedRowIndex
            ID = KS5PupStudent.ExtendedDataGridView1.SelectedRecordID
            Call BindData()

            ExtendedDataGridView1.Visible = False
            btnAssignStudentRef.Visible = False


            Call IsStudentAssigned()


        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try

    End Sub

    Private Sub BindData()
        Dim Forename As String = ""
        Dim Surname As String = ""
        Dim Gender As String = ""
        Dim DOB As String = ""

        ' Four separate single-value queries against vKS5Pup. If one throws, the later ones are
        ' skipped and their boxes stay blank, while values already read are kept. No error is
        ' shown.
        Try
            Forename = SQLData.GetSingleSQLStringValue("Select Distinct Forename FROM vKS5Pup WHERE ID = " & ID)
            Surname = SQLData.GetSingleSQLStringValue("Select Distinct Surname FROM vKS5Pup WHERE ID = " & ID)
            Gender = SQLData.GetSingleSQLStringValue("Select Distinct Gender FROM vKS5Pup WHERE ID = " & ID)
            DOB = SQLData.GetSingleSQLStringValue("Select Distinct DateOfBirth FROM vKS5Pup WHERE ID = " & ID)

        Catch ex As Exception

        End Try

        txtForenames.Text = Trim(Forename)
        txtSurname.Text = Trim(Surname)
        txtGender.Text = Trim(Gender)
        txtDOB.Text = Trim(DOB)

        Me.txtForenames.Focus()
        ' Enter pressed in any text box now runs the student search.
        Me.AcceptButton = btnSearch

    End Sub

    Private Sub btnSearch_Click(sender As Object, e As EventArgs) Handles btnSearch.Click
        Try
            ' Only searches when a KS5Pup record is loaded (ID greater than 0).
            If ID > 0 Then
                ' "1 = 1 " lets each filter be appended with a leading AND, whichever boxes are
                ' filled. A filter is added only for a box that is not blank.
                Dim strWhereClause As String = "1 = 1 "
                If Not String.IsNullOrWhiteSpace(txtSurname.Text) Then
                    Dim Surname As String = Trim(txtSurname.Text)
                    ' Each filter is a contains-match with % on both sides. Single quotes become %
                    ' so they act as wildcards instead of ending the literal. For example, surname
                    ' "O'Neil" with the other boxes blank gives "1 = 1 AND Surname LIKE '%O%Neil%'
                    ' ".
                    strWhereClause = strWhereClause & "AND Surname LIKE '%" & Surname.Replace("'", "%") & "%' "
                End If
                If Not String.IsNullOrWhiteSpace(txtForenames.Text) Then
                    strWhereClause = strWhereClause & "AND Forenames LIKE '%" & Trim(txtForenames.Text).Replace("'", "%") & "%' "
                End If
                If Not String.IsNullOrWhiteSpace(txtGender.Text) Then
                    strWhereClause = strWhereClause & "AND Gender LIKE '%" & Trim(txtGender.Text).Replace("'", "%") & "%' "
                End If

                Dim SDCS As DataSourceColumnSpecification = New DataSourceColumnSpecification

                ExtendedDataGridView1.DataSource = "Student"
                ExtendedDataGridView1.ColumnArrayList = SDCS.vStudent_L3VAStudent_DetailsColumnList
                ExtendedDataGridView1.WhereClause = strWhereClause
                ExtendedDataGridView1.BindGrid()

                ExtendedDataGridView1.Visible = True

                ' Assigning is offered only when the search returned at least one row.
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


    ''' <summary>
    ''' Raised by the search grid with the record ID of the row the user picked.
    ''' </summary>
    Private Sub ExtendedGridSelectionChanged(SelectedID As Integer) Handles ExtendedDataGridView1.ExtendedGridSelectionChanged
        Try
            'Row has been selected so capture the record id for this record.
            m_ExtendedDataGridSelectedValue = SelectedID

        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub


    Private Sub btnAssignStudentRef_Click(sender As Object, e As EventArgs) Handles btnAssignStudentRef.Click
        Try
            Dim StudentID As Integer = m_ExtendedDataGridSelectedValue
            Dim StudentRef As String = ""
            Dim ExistingKS5PupID As String
            Dim ChosenAcademicYearID As String

            ' Looks up the chosen student's StudentRef and this KS5Pup record's academic year.
            StudentRef = SQLData.GetSingleSQLStringValue("SELECT StudentRef FROM Student WHERE ID = " & StudentID.ToString)

            ChosenAcademicYearID = SQLData.GetSingleSQLStringValue("SELECT AcademicYearID FROM KS5Pup WHERE ID = " & ID.ToString)
            ' Checks whether any KS5Pup row in the same academic year already holds that
            ' StudentRef. Quotes are doubled here because this is an exact match, not a LIKE. An
            ' empty result allows the assignment; otherwise the message below is shown and nothing
            ' is written. This keeps a StudentRef to one KS5Pup record per academic year.
            ExistingKS5PupID = SQLData.GetSingleSQLStringValue("SELECT StudentRef FROM KS5Pup WHERE StudentRef = '" & Trim(StudentRef.ToString).Replace("'", "''") & "' AND AcademicYearID = '" & Trim(ChosenAcademicYearID.ToString).Replace("'", "''") & "'")

            Dim DBCS As DBConnectionString = New DBConnectionString
            Dim ConnectionString As String = DBCS.DatabaseConnectionString
            If (Len(ExistingKS5PupID) = 0) Then

                If MsgBox("Do you wish to assign the record with the selected student: " & Chr(13) & Chr(10) & Trim(StudentRef.ToString) & "?", vbQuestion + vbYesNo, "Update KS5Pup record?") = vbYes Then
                    If DBCS.ConnectionOK Then
                        Try
                            Using dbCon As New SqlClient.SqlConnection(ConnectionString)
                                ' Both values go in as parameters. StudentRef is sent as VarChar
                                ' and the record ID as Int.
                                Using cmd As New SqlClient.SqlCommand("UPDATE KS5Pup SET StudentRef = @StudentRef FROM KS5Pup WHERE ID = @ID", dbCon)
                                    cmd.Parameters.Add("@StudentRef", SqlDbType.VarChar)
                                    cmd.Parameters("@StudentRef").Value = StudentRef


                                    cmd.Parameters.Add("@ID", SqlDbType.Int)
                                    cmd.Parameters("@ID").Value = ID


                                    cmd.CommandType = Data.CommandType.Text
                                    dbCon.Open()
                                    cmd.ExecuteNonQuery()
                                    dbCon.Close()

                                End Using
                            End Using

                            TimerDisplay.Interval = 4000
                            lblSaveInfo.Text = "Student " & "Assigned Successfully"
                            lblSaveInfo.Visible = True
                            TimerDisplay.Enabled = True

                            ' Writes the new StudentRef into the parent grid's selected row. The
                            ' search results are then hidden, and IsStudentAssigned switches the
                            ' form to its assigned view.
                            SelectedRowIndex = KS5PupStudent.ExtendedDataGridView1.SelectedRowIndex
                            KS5PupStudent.ExtendedDataGridView1.UpdateValue(SelectedRowIndex, "StudentRef", StudentRef.ToString)
                            ExtendedDataGridView1.Visible = False
                            btnAssignStudentRef.Visible = False

                            Call IsStudentAssigned()


                        Catch ex As Exception
                            ErrMsgbox.Show(ex.Message, ex.StackTrace)
                        Finally
                            DBCS = Nothing
                        End Try

                    End If
                End If

            Else
                MsgBox("The selected Student " & Trim(StudentRef.ToString) & " has already been assigned to a KS5Pup Student record for the AcademicYear, so cannot be assigned to another.", vbOKOnly, "KS5Pup")
            End If
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Acts as a one-shot timer: Tick disables it and hides the status label, and each save enables
    ''' it again.
    ''' </summary>
    Friend WithEvents TimerDisplay As New Timer
    Private Sub TimerDisplay_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerDisplay.Tick
        TimerDisplay.Enabled = False
        lblSaveInfo.Visible = False
    End Sub

End Class
