' Shows the entry learning aim selected in the StudentQOE grid and lets the user assign an entry
' learning aim type to its reference. It also maps the student's original grade into one of ten
' alternative-grade columns of a type grade row. PrePareScreen reads the selected ID and row index
' from the parent grid, then fills the type combo, the current type, the lock state and the title,
' and ends with LoadGradeMapping. Every save and lookup reads the fields ID, SelectedRowIndex and
' EntryLearningAimRef, which PrePareScreen sets, so it must run before any button handler. Back,
' Next and Assign move or reselect the grid record and rerun it, while saves write changed values
' back into the grid row.
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports System.Windows.Forms

Public Class StudentQOE_Details

    Dim m_ExtendedDataGridSelectedValue As Integer = 0
    ''' <summary>
    ''' Grid row index captured when the screen is prepared. Assign and grade mapping use it to
    ''' write new values into the matching StudentQOE grid row, so it must stay in step with ID.
    ''' </summary>
    Dim SelectedRowIndex As Integer
    ''' <summary>
    ''' StudentEntryLearningAim ID of the record shown. Zero or less means no record is selected,
    ''' and PrePareScreen then skips every record lookup.
    ''' </summary>
    Dim ID As Integer

    ''' <summary>
    ''' Type ID read by LoadData. It is reset to 0 before each read, so a missing row, a null type
    ''' or a failed read all leave 0.
    ''' </summary>
    Dim EntryLearningAimTypeID As Integer
    ''' <summary>
    ''' Reference shared by every EntryLearningAim and LearningAim lookup on this form. It is only
    ''' reassigned when ID &gt; 0, so otherwise it keeps the value from the previous record.
    ''' </summary>
    Dim EntryLearningAimRef As String
    ''' <summary>
    ''' Source of the EntryLearningAim row. The value "System" locks the type combo so the
    ''' assignment cannot be edited here.
    ''' </summary>
    Dim Source As String = ""

    Dim intID As Integer = 0  'this is the key for the student
    Dim m_DataSaved As Boolean = False

    ''' <summary>
    ''' Type ID as it was before a save. UpdateData captures it and RecordAudit reads it to choose
    ''' between INSERT and UPDATE and to look up the old title.
    ''' </summary>
    Dim m_OldID As String = ""


    ''' <summary>
    ''' Fills every control before the form is shown. Focus is set after Show because a control can
    ''' only take focus once its form is visible.
    ''' </summary>
    Private Sub EntryLearningAimTypeGrade_Details_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            PrePareScreen()
            Me.Show()

            cboEntryLearningAimTypeID.Focus()
        Catch ex As Exception
            ' Any failure while preparing is reported with its message and stack trace, and the
            ' form stays open.
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    Private Sub PrePareScreen()

        ' The form has no record of its own; it reads the current selection from the StudentQOE
        ' grid each time the screen is prepared.
        SelectedRowIndex = StudentQOE.ExtendedDataGridView1.SelectedRowIndex
        ID = StudentQOE.ExtendedDataGridView1.SelectedRecordID


        If ID > 0 Then
            'Load Data

            EntryLearningAimRef = SQLData.GetSingleSQLStringValue("SELECT EntryLearningAimRef FROM StudentEntryLearningAim WHERE ID = " & ID.ToString)

            ' The combo must be bound before LoadData runs, because LoadData selects the current
            ' type by setting SelectedValue on this list.
            Load_cboEntryLearningAimTypeID(ID)

            LoadData(ID)

            ' Source is taken from the EntryLearningAim row joined on this student's reference.
            ' Any value other than "System", including the result for a missing row, leaves the
            ' combo editable.
            Source = SQLData.GetSingleSQLStringValue("SELECT Source FROM EntryLearningAim E INNER JOIN StudentEntryLearningAim SE ON E.EntryLearningAimRef = SE.EntryLearningAimRef AND SE.ID = " & ID.ToString)

            If Source = "System" Then
                cboEntryLearningAimTypeID.Enabled = False
            Else
                cboEntryLearningAimTypeID.Enabled = True
            End If
            ' The three visibility settings follow the combo's enabled state: the lock notice
            ' shows only when editing is blocked, and the assign button and second notice show
            ' only when it is allowed.
            lblInformation.Visible = Not cboEntryLearningAimTypeID.Enabled

            btnAssign.Visible = cboEntryLearningAimTypeID.Enabled


            lblInformation2.Visible = cboEntryLearningAimTypeID.Enabled


            ' ISNULL keeps the text from becoming null when one part is missing. For example, a
            ' reference "R1" with no title gives "R1 - ".
            Dim sTitle As String = SQLData.GetSingleSQLStringValue("SELECT ISNULL(EntryLearningAimRef,'') + ' - ' + ISNULL(Title,'') FROM vStudentQOE WHERE ID = " + ID.ToString)
            txtCurrentLearningAim.Text = sTitle


        Else
            ' With no record selected, assigning is hidden. The combo and the current-aim text are
            ' left as the previous record set them.
            btnAssign.Visible = False

            lblInformation2.Visible = False
        End If


        ' Runs in both branches, using ID and EntryLearningAimRef, and decides whether the grade
        ' mapping controls appear.
        LoadGradeMapping()


    End Sub

    ''' <summary>
    ''' Loads the active types into the combo. When an ID is given, the union also adds the obsolete
    ''' type already assigned to that student's reference, so an existing assignment can still be
    ''' shown and selected. UNION removes any duplicate row.
    ''' </summary>
    Private Sub Load_cboEntryLearningAimTypeID(Optional ByVal ID As Integer = 0)

        Dim dbConnectionString = New DBConnectionString
        Dim sCon As String = dbConnectionString.DatabaseConnectionString

        ' If the connection check fails, the combo keeps its previous list and no message is
        ' shown.
        If dbConnectionString.ConnectionOK Then

            Try
                Dim sFilter As String = ""

                If ID > 0 Then
                    sFilter = " UNION SELECT E.ID, Title + CASE GCSE WHEN 1 THEN ' (GCSE)' ELSE '' END AS Description
                                    FROM EntryLearningAimType E INNER Join EntryLearningAim EL ON E.ID = EL.EntryLearningAimTypeID
                                    INNER Join StudentEntryLearningAim SE ON EL.EntryLearningAimRef = SE.EntryLearningAimRef
                                    WHERE E.IsObsolete = 1 And SE.ID = " & ID.ToString
                End If
                ' Description appends " (GCSE)" when the GCSE flag is 1, so a title "Maths"
                ' becomes "Maths (GCSE)". The combined list is sorted by that text.
                Dim sSql As String = "Select ID, Title + CASE GCSE WHEN 1 THEN ' (GCSE)' ELSE '' END AS Description FROM EntryLearningAimType WHERE IsObsolete = 0 " & sFilter + " ORDER BY Description"

                Using connection As New SqlConnection(sCon)
                    connection.Open()

                    Using command As New SqlCommand(sSql, connection)
                        Dim readerA As SqlDataReader = command.ExecuteReader()
                        Dim dtA As New DataTable
                        dtA.Load(readerA)
                        ' Value and display members are set before DataSource so the binding uses
                        ' the ID and Description columns from the start.
                        cboEntryLearningAimTypeID.ValueMember = "ID"
                        cboEntryLearningAimTypeID.DisplayMember = "Description"
                        cboEntryLearningAimTypeID.DataSource = dtA

                        connection.Close()
                    End Using
                End Using


            Catch exp As Exception
                ' A read error is shown to the user; the combo keeps whatever it held before.
                ErrMsgbox.Show("There was a problem loading the Type." + vbNewLine & exp.Message, exp.StackTrace)
            Finally
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Returns an empty string. btnAssign_Click treats an empty result as passing and otherwise
    ''' shows the returned text as a message.
    ''' </summary>
    Private Function ValidateData() As String
        ValidateData = ""
    End Function


    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Try
            Me.Close()
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Re-enables the StudentQOE form whichever way this form closes, whether by the close button
    ''' or the window frame.
    ''' </summary>
    Private Sub Details_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        Try
            StudentQOE.Enabled = True
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub


    ''' <summary>
    ''' When Main.TabControl1 is on the primary screen, the form is kept at least 30 pixels from the
    ''' left and 45 from the top. For example, a move to (10, 100) snaps to (30, 100).
    ''' </summary>
    Private Sub StudentQOE_Details_Move(sender As Object, e As EventArgs) Handles Me.Move
        Try
            If System.Windows.Forms.Screen.FromControl(Main.TabControl1).Primary Then

                Dim x As Integer = Me.Location.X
                Dim y As Integer = Me.Location.Y

                If (x < 30) Then x = 30
                If (y < 45) Then y = 45

                Me.Location = New Point(x, y)


            End If

        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    Private Sub btnBack_Click(sender As Object, e As EventArgs) Handles btnBack.Click
        Try
            ' Moves the parent grid's selection back one record. PrePareScreen then rereads the ID
            ' and row index from the grid and reloads every control.
            StudentQOE.ExtendedDataGridView1.MoveBackRecord(True)
            PrePareScreen()
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    Private Sub btnNext_Click(sender As Object, e As EventArgs) Handles btnNext.Click
        Try

            ' Same as Back but forward. Reaching the end is handled by the grid's MoveNextRecord,
            ' not here.
            StudentQOE.ExtendedDataGridView1.MoveNextRecord(True)

            PrePareScreen()

        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub


    ''' <summary>
    ''' Saves the combo's type against this entry's ref and writes an audit entry. It returns False
    ''' when the save throws or the connection check fails.
    ''' </summary>
    Private Function UpdateData(ID As Integer) As Boolean


        ' Starts as True; only the exception path and a failed connection check set it to False.
        UpdateData = True

        Dim sCon As String

        Try
            ' Captures the type assigned before the write, for the audit entry. If this lookup
            ' throws, the error is ignored and m_OldID keeps the value it held before.
            m_OldID = SQLData.GetSingleSQLStringValue("SELECT EntryLearningAimTypeID FROM EntryLearningAim WHERE EntryLearningAimRef = '" & Replace(EntryLearningAimRef.ToString, "'", "''") & "'")

        Catch ex As Exception

        End Try

        Dim dbConnectionString = New DBConnectionString
        sCon = dbConnectionString.DatabaseConnectionString

        If dbConnectionString.ConnectionOK Then

            Try

                Using connection As New SqlConnection(sCon)

                    ' If a row for the reference exists, the type is changed only when its Source
                    ' is 'UserDefined', so System rows stay untouched. Otherwise a new
                    ' 'UserDefined' row is inserted from the student's record. The NOT EXISTS test
                    ' stops a second row for the same reference from being inserted.
                    Using command As New SqlCommand("IF EXISTS (SELECT EntryLearningAimRef FROM EntryLearningAim WHERE EntryLearningAimRef = @EntryLearningAimRef) 
                                                    UPDATE EntryLearningAim SET EntryLearningAim.EntryLearningAimTypeID = @EntryLearningAimTypeID
                                                    WHERE EntryLearningAimRef = @EntryLearningAimRef AND EntryLearningAim.[Source] = 'UserDefined'
                                                    ELSE
                                                    INSERT EntryLearningAim (EntryLearningAimRef, EntryLearningAimTypeID, [Source])
                                                    SELECT StudentEntryLearningAim.EntryLearningAimRef, @EntryLearningAimTypeID AS EntryLearningAimTypeID ,'UserDefined' AS [Source]
                                                    FROM StudentEntryLearningAim WHERE StudentEntryLearningAim.ID = @ID
                                                    AND NOT EXISTS (SELECT EntryLearningAim.EntryLearningAimRef 
			                                                    FROM EntryLearningAim 
			                                                    WHERE EntryLearningAim.EntryLearningAimRef = StudentEntryLearningAim.EntryLearningAimRef)", connection)

                        command.Parameters.Add("@ID", SqlDbType.Int)
                        command.Parameters("@ID").Value = ID

                        command.Parameters.Add("@EntryLearningAimTypeID", SqlDbType.Int)
                        ' With no selection, NULL is stored as the type. Both branches of IIf are
                        ' evaluated, which is harmless here because neither one throws.
                        command.Parameters("@EntryLearningAimTypeID").Value = IIf(IsNothing(cboEntryLearningAimTypeID.SelectedValue), DBNull.Value, cboEntryLearningAimTypeID.SelectedValue)


                        command.Parameters.Add("@EntryLearningAimRef", SqlDbType.VarChar)
                        ' The reference is sent as a parameter, so quotes in it need no doubling,
                        ' unlike the lookups built by concatenation.
                        command.Parameters("@EntryLearningAimRef").Value = EntryLearningAimRef

                        command.CommandType = CommandType.Text

                        connection.Open()
                        command.ExecuteNonQuery()
                        connection.Close()
                    End Using
                End Using


                ' Runs only after ExecuteNonQuery returns without throwing. An exception skips the
                ' audit and reports the save as failed.
                RecordAudit()

            Catch ex As Exception
                ErrMsgbox.Show("There was a problem saving the data to the database." + vbNewLine & ex.Message, ex.StackTrace)

                UpdateData = False
            Finally

            End Try
        Else
            UpdateData = False
        End If
        ' When the connection check fails, nothing is written and False is returned.
        Return UpdateData
    End Function


    Private Sub LoadData(ID As Integer)


        Dim sCon As String

        ' Resetting to 0 first means a missing join row, a null type or a read failure all select
        ' type 0.
        EntryLearningAimTypeID = 0

        Dim dbConnectionString = New DBConnectionString
        sCon = dbConnectionString.DatabaseConnectionString

        If dbConnectionString.ConnectionOK Then

            Try

                Using connection As New SqlConnection(sCon)

                    Using command As New SqlCommand("SELECT EntryLearningAim.EntryLearningAimTypeID FROM EntryLearningAim
                                                INNER JOIN StudentEntryLearningAim ON StudentEntryLearningAim.EntryLearningAimRef = EntryLearningAim.EntryLearningAimRef
                                                WHERE StudentEntryLearningAim.ID = @ID", connection)

                        command.Parameters.Add("@ID", SqlDbType.Int)
                        command.Parameters("@ID").Value = ID
                        command.CommandType = CommandType.Text


                        connection.Open()

                        Dim reader As SqlDataReader = command.ExecuteReader()

                        ' Data is accessible through the DataReader object here.
                        While reader.Read()

                            ' A null type turns into "" through ToString and is stored as 0. If
                            ' several rows come back, the last one read wins.
                            EntryLearningAimTypeID = IIf(reader("EntryLearningAimTypeID").ToString = "", 0, reader("EntryLearningAimTypeID"))

                        End While

                        connection.Close()
                    End Using
                End Using

            Catch ex As Exception
                ErrMsgbox.Show("The record could not be read from the database." + vbNewLine & ex.Message, ex.StackTrace)
            Finally
            End Try
        End If

        ' Runs even when the connection check failed, in which case it applies the 0 set above.
        cboEntryLearningAimTypeID.SelectedValue = EntryLearningAimTypeID

    End Sub


    Private Sub btnAssign_Click(sender As Object, e As EventArgs) Handles btnAssign.Click



        Try
            If ValidateData() = "" Then
                ' Saves against the form's current ID. Only a True result triggers the message and
                ' the grid refresh below.
                If UpdateData(ID) Then
                    ' The success message stays visible for 4 seconds, until TimerDisplay_Tick
                    ' hides it.
                    TimerDisplay.Interval = 4000

                    lblSaveInfo.Text = "Type Assigned Successfully.  You may need to refresh the main screen to see all changes."
                    lblSaveInfo.Visible = True
                    TimerDisplay.Enabled = True
                    ' With no type, the grid column is cleared. Otherwise it takes the second
                    ' column of the selected row, Description, including any " (GCSE)" suffix.
                    If cboEntryLearningAimTypeID.SelectedValue = Nothing Then
                        StudentQOE.ExtendedDataGridView1.UpdateValue(SelectedRowIndex, "EntryLearningAimTypeTitle", "")
                    Else
                        StudentQOE.ExtendedDataGridView1.UpdateValue(SelectedRowIndex, "EntryLearningAimTypeTitle", CStr(cboEntryLearningAimTypeID.SelectedItem(1)))
                    End If

                    ' Reselects the saved record in the grid and rereads its ID. PrePareScreen
                    ' then refreshes the lock state, since a new UserDefined row may now exist.
                    StudentQOE.ExtendedDataGridView1.SelectRecord(ID)
                    ID = StudentQOE.ExtendedDataGridView1.SelectedRecordID

                    PrePareScreen()


                End If
            Else
                ' ValidateData is evaluated a second time here to get the text it shows.
                MsgBox(ValidateData)
            End If
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try

    End Sub


    ''' <summary>
    ''' Drives the temporary assign message. Being a Windows Forms timer, its Tick runs on the UI
    ''' thread, so it can change labels directly.
    ''' </summary>
    Friend WithEvents TimerDisplay As New Timer
    Private Sub TimerDisplay_Tick(sender As Object, e As EventArgs) Handles TimerDisplay.Tick

        ' Turning the timer off on the first tick makes the message a one-shot display.
        TimerDisplay.Enabled = False
        lblSaveInfo.Visible = False

    End Sub

    Private Sub RecordAudit()
        Try
            ' If no type is selected, SelectedValue is Nothing and the new ID is logged as
            ' empty.
            Dim sNewID As String = If(cboEntryLearningAimTypeID.SelectedValue Is Nothing, "", cboEntryLearningAimTypeID.SelectedValue.ToString)
            ' The audit stores the aim's own title from LearningAim, found by reference with its
            ' quotes doubled.
            Dim sTitle As String = SQLData.GetSingleSQLStringValue("SELECT ISNULL(LearningAimRefTitle,'') FROM LearningAim WHERE LearningAimRef = '" & Replace(EntryLearningAimRef.ToString, "'", "''") & "'")
            Dim sNewTitle As String = ""
            ' The new type's title is looked up only when a type is selected; otherwise it is
            ' logged as empty.
            If String.IsNullOrWhiteSpace(sNewID.ToString) Then
                sNewTitle = ""
            Else
                sNewTitle = SQLData.GetSingleSQLStringValue("SELECT Title FROM EntryLearningAimType WHERE ID = " & sNewID.ToString)
            End If

            Dim sOldTitle As String
            ' The old title is found in the same way, from the ID captured before the write.
            If String.IsNullOrWhiteSpace(m_OldID.ToString) Then
                sOldTitle = ""
            Else
                sOldTitle = SQLData.GetSingleSQLStringValue("SELECT Title FROM EntryLearningAimType WHERE ID = " & m_OldID.ToString)
            End If

            ' An empty old ID means no type was assigned before, so the entry is logged as an
            ' INSERT with no field name. Otherwise it is an UPDATE of EntryLearningAimType, logged
            ' with both IDs and titles.
            If String.IsNullOrWhiteSpace(m_OldID) Then
                AuditTrail.WriteToAuditTrail("INSERT", "EntryLearningAim", EntryLearningAimRef, sTitle, "", m_OldID.ToString, sNewID.ToString, sOldTitle, sNewTitle)
            Else
                AuditTrail.WriteToAuditTrail("UPDATE", "EntryLearningAim", EntryLearningAimRef, sTitle, "EntryLearningAimType", m_OldID.ToString, sNewID.ToString, sOldTitle, sNewTitle)
            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' LoadGradeInfo must run first because it sets GroupBox1.Visible, which decides whether the
    ''' two mapping combos get loaded.
    ''' </summary>
    Private Sub LoadGradeMapping()
        LoadGradeInfo()

        If GroupBox1.Visible Then
            Load_cboSelectMappedGrade()
            Load_cboAltGradeSaveLocation()
        End If


    End Sub

    Private Sub LoadGradeInfo()
        ' The original grade and the mapped grade are both read from the view for the current ID,
        ' with ISNULL turning a null into "".
        Dim sText As String = SQLData.GetSingleSQLStringValue("SELECT ISNULL(OriginalGrade,'') FROM vStudentEntryLearningAim WHERE ID = " + ID.ToString)
        txtGrade.Text = sText

        Dim sMappedGrade As String = SQLData.GetSingleSQLStringValue("SELECT ISNULL(Grade,'') FROM vStudentEntryLearningAim  WHERE ID = " + ID.ToString)
        txtMappedGrade.Text = sMappedGrade

        ' The mapping controls depend on whether this reference currently has a type assigned in
        ' EntryLearningAim.
        Dim iEntryLearningAimTypeID As Integer = SQLData.GetSingleSQLIntegerValue("SELECT EntryLearningAimTypeID FROM EntryLearningAim WHERE EntryLearningAimRef = '" + Replace(EntryLearningAimRef, "'", "''") + "'")

        If iEntryLearningAimTypeID > 0 Then

            ' With a type but no mapped grade, the mapping group is offered. Once a mapped grade
            ' exists, only Remove is offered.
            If sMappedGrade = "" Then
                GroupBox1.Visible = True
                btnRemoveMapping.Visible = False
            Else
                GroupBox1.Visible = False
                btnRemoveMapping.Visible = True
            End If

            lblMappedGrade.Visible = True
            txtMappedGrade.Visible = True

            ' Remove is hidden when the mapped grade equals the original after trimming. For
            ' example, "B " and "B" match, so there is nothing to remove.
            If Trim(sMappedGrade) = Trim(sText) Then
                btnRemoveMapping.Visible = False
            End If
        Else
            ' Without a type, no mapping is possible, so every mapping control is hidden.
            GroupBox1.Visible = False
            lblMappedGrade.Visible = False
            txtMappedGrade.Visible = False
            btnRemoveMapping.Visible = False
        End If
    End Sub


    Private Sub Load_cboSelectMappedGrade()

        ' Lists the grades defined for the reference's current type. In each description the grade
        ' is followed by its points in brackets.
        Dim iEntryLearningAimTypeID As Integer = SQLData.GetSingleSQLIntegerValue("SELECT EntryLearningAimTypeID FROM EntryLearningAim WHERE EntryLearningAimRef = '" + Replace(EntryLearningAimRef, "'", "''") + "'")


        Dim dbConnectionString = New DBConnectionString
        Dim sCon As String = dbConnectionString.DatabaseConnectionString

        If dbConnectionString.ConnectionOK Then

            Try

                ' If Pointsfrom1718 is NULL, the concatenated description is NULL under SQL
                ' Server's default null handling, so that item shows blank text.
                Dim sSql As String = "SELECT Grade, ISNULL(Grade,'') + ' (' + CAST(Pointsfrom1718 AS VARCHAR) + ')' AS GradeDescription FROM EntryLearningAimTypeGrade WHERE EntryLearningAimTypeID = " & iEntryLearningAimTypeID

                Using connection As New SqlConnection(sCon)
                    connection.Open()

                    Using command As New SqlCommand(sSql, connection)
                        Dim readerA As SqlDataReader = command.ExecuteReader()
                        Dim dtA As New DataTable
                        dtA.Load(readerA)
                        ' The grade's own value is the combo value. Changing the selection runs
                        ' cboSelectMappedGrade_SelectedIndexChanged, which reloads the alternative
                        ' slots for that grade.
                        cboSelectMappedGrade.ValueMember = "Grade"
                        cboSelectMappedGrade.DisplayMember = "GradeDescription"
                        cboSelectMappedGrade.DataSource = dtA
                    End Using
                End Using


            Catch exp As Exception
                ErrMsgbox.Show("There was a problem connecting to the SQL Server Database." + vbNewLine & exp.Message, exp.StackTrace)
            Finally
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Keeps the alternative-slot list in step with the grade chosen, because each grade row has
    ''' its own ten slots.
    ''' </summary>
    Private Sub cboSelectMappedGrade_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboSelectMappedGrade.SelectedIndexChanged

        Load_cboAltGradeSaveLocation()

    End Sub

    Private Sub Load_cboAltGradeSaveLocation()

        ' Builds one entry per AltGrade1 to AltGrade10 column of the type grade row that matches
        ' the selected grade.
        Dim iEntryLearningAimTypeID As Integer = SQLData.GetSingleSQLIntegerValue("SELECT EntryLearningAimTypeID FROM EntryLearningAim WHERE EntryLearningAimRef = '" + Replace(EntryLearningAimRef, "'", "''") + "'")

        Dim dbConnectionString = New DBConnectionString
        Dim sCon As String = dbConnectionString.DatabaseConnectionString

        If dbConnectionString.ConnectionOK Then

            Try

                ' No selection becomes "", and quotes are doubled before the grade is placed in
                ' the SQL text.
                Dim sSQLMappedGrade As String = IIf(IsNothing(cboSelectMappedGrade.SelectedValue), "", cboSelectMappedGrade.SelectedValue)
                sSQLMappedGrade = Replace(sSQLMappedGrade, "'", "''")
                Dim sSql As String
                ' Each entry's value is the column name and its text shows the slot's content.
                ' When the column is NULL, the joined text is NULL and ISNULL replaces it. For
                ' example, AltGrade3 = 'C' gives "Alternative Grade 03 - mapped to grade (C)". The
                ' zero-padded numbers make the text sort run 01 to 10. No matching row gives an
                ' empty list.
                sSql = "  SELECT 'AltGrade1' AS AltGrade, 'Alternative Grade 01 ' + ISNULL('- mapped to grade (' + AltGrade1 + ')' ,' - [available]') AS AltGradeDescription
                                            FROM EntryLearningAimTypeGrade
                                            WHERE EntryLearningAimTypeID = " & iEntryLearningAimTypeID & " AND Grade = '" & sSQLMappedGrade & "'
                                            UNION 
                                            SELECT 'AltGrade2', 'Alternative Grade 02 ' + ISNULL('- mapped to grade (' + AltGrade2 + ')' ,' - [available]')
                                            FROM EntryLearningAimTypeGrade 
                                            WHERE EntryLearningAimTypeID = " & iEntryLearningAimTypeID & " AND Grade = '" & sSQLMappedGrade & "'
                                            UNION 
                                            SELECT 'AltGrade3', 'Alternative Grade 03 ' + ISNULL('- mapped to grade (' + AltGrade3 + ')' ,' - [available]')
                                            FROM EntryLearningAimTypeGrade 
                                            WHERE EntryLearningAimTypeID = " & iEntryLearningAimTypeID & " AND Grade = '" & sSQLMappedGrade & "'
                                            UNION 
                                            SELECT 'AltGrade4', 'Alternative Grade 04 ' + ISNULL('- mapped to grade (' + AltGrade4 + ')' ,' - [available]')
                                            FROM EntryLearningAimTypeGrade 
                                            WHERE EntryLearningAimTypeID = " & iEntryLearningAimTypeID & " AND Grade = '" & sSQLMappedGrade & "'
                                            UNION 
                                            SELECT 'AltGrade5', 'Alternative Grade 05 ' + ISNULL('- mapped to grade (' + AltGrade5 + ')' ,' - [available]')
                                            FROM EntryLearningAimTypeGrade 
                                            WHERE EntryLearningAimTypeID = " & iEntryLearningAimTypeID & " AND Grade = '" & sSQLMappedGrade & "'
                                            UNION 
                                            SELECT 'AltGrade6', 'Alternative Grade 06 ' + ISNULL('- mapped to grade (' + AltGrade6 + ')' ,' - [available]')
                                            FROM EntryLearningAimTypeGrade 
                                            WHERE EntryLearningAimTypeID = " & iEntryLearningAimTypeID & " AND Grade = '" & sSQLMappedGrade & "'
                                            UNION 
                                            SELECT 'AltGrade7', 'Alternative Grade 07 ' + ISNULL('- mapped to grade (' + AltGrade7 + ')' ,' - [available]')
                                            FROM EntryLearningAimTypeGrade 
                                            WHERE EntryLearningAimTypeID = " & iEntryLearningAimTypeID & " AND Grade = '" & sSQLMappedGrade & "'
                                            UNION 
                                            SELECT 'AltGrade8', 'Alternative Grade 08 ' + ISNULL('- mapped to grade (' + AltGrade8 + ')' ,' - [available]')
                                            FROM EntryLearningAimTypeGrade 
                                            WHERE EntryLearningAimTypeID = " & iEntryLearningAimTypeID & " AND Grade = '" & sSQLMappedGrade & "'
                                            UNION 
                                            SELECT 'AltGrade9', 'Alternative Grade 09 ' + ISNULL('- mapped to grade (' + AltGrade9 + ')' ,' - [available]')
                                            FROM EntryLearningAimTypeGrade 
                                            WHERE EntryLearningAimTypeID = " & iEntryLearningAimTypeID & " AND Grade = '" & sSQLMappedGrade & "'
                                            UNION 
                                            SELECT 'AltGrade10', 'Alternative Grade 10 ' + ISNULL('- mapped to grade (' + AltGrade10 + ')' ,' - [available]')
                                            FROM EntryLearningAimTypeGrade 
                                            WHERE EntryLearningAimTypeID = " & iEntryLearningAimTypeID & " AND Grade = '" & sSQLMappedGrade & "'
                                            ORDER BY AltGradeDescription
                                        "
                Using connection As New SqlConnection(sCon)
                    connection.Open()

                    Using command As New SqlCommand(sSql, connection)
                        Dim readerA As SqlDataReader = command.ExecuteReader()
                        Dim dtA As New DataTable
                        dtA.Load(readerA)
                        ' Value and display members are set before DataSource so the bound rows
                        ' are read by these column names.
                        cboAltGradeSaveLocation.ValueMember = "AltGrade"
                        cboAltGradeSaveLocation.DisplayMember = "AltGradeDescription"
                        cboAltGradeSaveLocation.DataSource = dtA
                    End Using
                End Using


            Catch exp As Exception
                ErrMsgbox.Show("There was a problem connecting to the SQL Server Database." + vbNewLine & exp.Message, exp.StackTrace)
            Finally
            End Try
        End If

    End Sub


    Private Sub btnMapGrade_Click(sender As Object, e As EventArgs) Handles btnMapGrade.Click

        ' Mapping needs the type ID, a chosen grade and a chosen slot, and runs only after the
        ' user confirms.
        Dim iEntryLearningAimTypeID As Integer = SQLData.GetSingleSQLIntegerValue("SELECT EntryLearningAimTypeID FROM EntryLearningAim WHERE EntryLearningAimRef = '" + Replace(EntryLearningAimRef, "'", "''") + "'")

        If cboSelectMappedGrade.Items.Count > 0 AndAlso cboAltGradeSaveLocation.Items.Count > 0 Then
            If Not IsNothing(cboSelectMappedGrade.SelectedValue) AndAlso Not IsNothing(cboAltGradeSaveLocation.SelectedValue) Then

                If MsgBox("Are you sure you wish to map the grade?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question) = MsgBoxResult.Yes Then

                    Dim dbConnectionString = New DBConnectionString
                    Dim sCon As String = dbConnectionString.DatabaseConnectionString

                    If dbConnectionString.ConnectionOK Then

                        Try

                            Using connection As New SqlConnection(sCon)
                                ' The column name is joined into the SQL because a parameter
                                ' cannot name a column. It comes from the combo's values, which
                                ' the query above limits to AltGrade1 to AltGrade10.
                                Using command As New SqlCommand("UPDATE EntryLearningAimTypeGrade SET " & cboAltGradeSaveLocation.SelectedValue.ToString & " = @Grade WHERE EntryLearningAimTypeID = @mEntryLearningAimTypeID AND Grade = @MappedGrade", connection)



                                    command.Parameters.Add("@Grade", SqlDbType.VarChar)
                                    ' The student's original grade is written into the chosen slot
                                    ' of the selected grade's row.
                                    command.Parameters("@Grade").Value = txtGrade.Text.ToString

                                    command.Parameters.Add("@mEntryLearningAimTypeID", SqlDbType.Int)
                                    command.Parameters("@mEntryLearningAimTypeID").Value = iEntryLearningAimTypeID

                                    command.Parameters.Add("@MappedGrade", SqlDbType.VarChar)
                                    command.Parameters("@MappedGrade").Value = cboSelectMappedGrade.SelectedValue.ToString

                                    command.CommandType = CommandType.Text
                                    connection.Open()

                                    command.ExecuteNonQuery()

                                    connection.Close()
                                End Using
                            End Using

                            ' The mapping message stays visible for 2.5 seconds, until
                            ' TimerDisplay2_Tick hides it.
                            TimerDisplay2.Interval = 2500

                            lblGradeMappingInfo.Text = "The Grade Mapping was saved successfully.  You may need to refresh the main screen to see all changes."

                            lblGradeMappingInfo.Visible = True
                            TimerDisplay2.Enabled = True

                            ' Rereads the grades so txtMappedGrade shows the new mapping before it
                            ' is copied into the grid's Grade column. The mapping combos are not
                            ' reloaded here.
                            LoadGradeInfo()

                            StudentQOE.ExtendedDataGridView1.UpdateValue(SelectedRowIndex, "Grade", txtMappedGrade.Text)


                        Catch exp As Exception
                            ErrMsgbox.Show("There was a problem saving the data to the database." + vbNewLine & exp.Message, exp.StackTrace)
                        Finally
                        End Try
                    End If
                End If
            End If
        End If


    End Sub

    Private Sub btnRemoveMapping_Click(sender As Object, e As EventArgs) Handles btnRemoveMapping.Click
        ' Removal needs a mapped grade on screen and runs only after the user confirms.
        Dim iEntryLearningAimTypeID As Integer = SQLData.GetSingleSQLIntegerValue("SELECT EntryLearningAimTypeID FROM EntryLearningAim WHERE EntryLearningAimRef = '" + Replace(EntryLearningAimRef, "'", "''") + "'")

        If Not String.IsNullOrWhiteSpace(txtMappedGrade.Text.ToString) Then

            If MsgBox("Are you sure you wish to remove the mapping to the grade?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question) = MsgBoxResult.Yes Then

                Dim dbConnectionString = New DBConnectionString
                Dim sCon As String = dbConnectionString.DatabaseConnectionString

                If dbConnectionString.ConnectionOK Then

                    Try

                        Using connection As New SqlConnection(sCon)
                            ' Ten statements, one per slot, each clearing that slot only when it
                            ' holds the original grade in the mapped grade's row. If the same
                            ' grade sits in several slots, all of them are cleared. For example,
                            ' mapped "B", original "B+" and AltGrade2 = 'B+' sets AltGrade2 to
                            ' NULL.
                            Using command As New SqlCommand("
                                    UPDATE EntryLearningAimTypeGrade SET AltGrade1 = NULL WHERE EntryLearningAimTypeID = @mEntryLearningAimTypeID AND Grade = @MappedGrade AND AltGrade1 = @Grade
                                    UPDATE EntryLearningAimTypeGrade SET AltGrade2 = NULL WHERE EntryLearningAimTypeID = @mEntryLearningAimTypeID AND Grade = @MappedGrade AND AltGrade2 = @Grade
                                    UPDATE EntryLearningAimTypeGrade SET AltGrade3 = NULL WHERE EntryLearningAimTypeID = @mEntryLearningAimTypeID AND Grade = @MappedGrade AND AltGrade3 = @Grade
                                    UPDATE EntryLearningAimTypeGrade SET AltGrade4 = NULL WHERE EntryLearningAimTypeID = @mEntryLearningAimTypeID AND Grade = @MappedGrade AND AltGrade4 = @Grade
                                    UPDATE EntryLearningAimTypeGrade SET AltGrade5 = NULL WHERE EntryLearningAimTypeID = @mEntryLearningAimTypeID AND Grade = @MappedGrade AND AltGrade5 = @Grade
                                    UPDATE EntryLearningAimTypeGrade SET AltGrade6 = NULL WHERE EntryLearningAimTypeID = @mEntryLearningAimTypeID AND Grade = @MappedGrade AND AltGrade6 = @Grade
                                    UPDATE EntryLearningAimTypeGrade SET AltGrade7 = NULL WHERE EntryLearningAimTypeID = @mEntryLearningAimTypeID AND Grade = @MappedGrade AND AltGrade7 = @Grade
                                    UPDATE EntryLearningAimTypeGrade SET AltGrade8 = NULL WHERE EntryLearningAimTypeID = @mEntryLearningAimTypeID AND Grade = @MappedGrade AND AltGrade8 = @Grade
                                    UPDATE EntryLearningAimTypeGrade SET AltGrade9 = NULL WHERE EntryLearningAimTypeID = @mEntryLearningAimTypeID AND Grade = @MappedGrade AND AltGrade9 = @Grade
                                    UPDATE EntryLearningAimTypeGrade SET AltGrade10 = NULL WHERE EntryLearningAimTypeID = @mEntryLearningAimTypeID AND Grade = @MappedGrade AND AltGrade10 = @Grade
                                                        ", connection)



                                command.Parameters.Add("@Grade", SqlDbType.VarChar)
                                command.Parameters("@Grade").Value = txtGrade.Text.ToString

                                command.Parameters.Add("@mEntryLearningAimTypeID", SqlDbType.Int)
                                command.Parameters("@mEntryLearningAimTypeID").Value = iEntryLearningAimTypeID

                                command.Parameters.Add("@MappedGrade", SqlDbType.VarChar)
                                ' The row to change is found by the mapped grade shown on screen,
                                ' not by a combo selection.
                                command.Parameters("@MappedGrade").Value = txtMappedGrade.Text.ToString

                                command.CommandType = CommandType.Text
                                connection.Open()

                                command.ExecuteNonQuery()

                                connection.Close()
                            End Using
                        End Using

                        TimerDisplay2.Interval = 2500

                        lblGradeMappingInfo.Text = "The Grade Mapping was removed successfully.  You may need to refresh the main screen to see all changes."

                        lblGradeMappingInfo.Visible = True
                        TimerDisplay2.Enabled = True

                        ' Full reload, because removing a mapping can switch the screen back to
                        ' showing the mapping group and its combos.
                        LoadGradeMapping()

                        ' The grid's Grade column takes the reloaded mapped grade, which may now
                        ' be empty.
                        StudentQOE.ExtendedDataGridView1.UpdateValue(SelectedRowIndex, "Grade", txtMappedGrade.Text)


                    Catch exp As Exception
                        ErrMsgbox.Show("There was a problem saving the data to the database." + vbNewLine & exp.Message, exp.StackTrace)
                    Finally
                    End Try
                End If
            End If
        End If

    End Sub


    ''' <summary>
    ''' A separate timer for the grade-mapping message, so it runs independently of the assign
    ''' message.
    ''' </summary>
    Friend WithEvents TimerDisplay2 As New Timer
    Private Sub TimerDisplay2_Tick(sender As Object, e As EventArgs) Handles TimerDisplay2.Tick
        Try
            ' Turning the timer off on the first tick makes the mapping message a one-shot
            ' display.
            TimerDisplay2.Enabled = False
            lblGradeMappingInfo.Visible = False
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try

    End Sub
End Class
