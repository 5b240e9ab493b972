' Shows one entry learning aim picked in the StudentQOEByQual grid, lets the user assign an entry
' learning aim type to it, and lets the user map the row's original grade into one of ten
' alternative-grade columns of a grade that belongs to that type. PrePareScreen reads the selected
' row from the parent grid, fills the type combo and selects the stored type, unlocks editing
' unless the aim's Source is "System", binds the lower grid of matching student rows, and then
' LoadGradeMapping decides which grade-mapping controls appear. EntryLearningAimRef,
' AcademicYearID, OriginalGrade and SelectedRowIndex are copied from the parent grid and then read
' by every later query and write-back, so PrePareScreen has to run before any save or mapping
' action. Assigning a type writes EntryLearningAim and then records an audit entry with the old
' and new type titles. Mapping and unmapping update EntryLearningAimTypeGrade and copy the
' resulting mapped grade into the parent grid's row.
#Region "Imports"

Imports System.Data.SqlClient

#End Region 'Imports

Public Class StudentQOEByQual_Details

#Region "Declarations"

    Dim m_ExtendedDataGridSelectedValue As Integer = 0
    ''' <summary>
    ''' Row index in the parent grid. btnAssign and the mapping handlers use it to write changed
    ''' values back into that same row.
    ''' </summary>
    Private SelectedRowIndex As Integer
    ''' <summary>
    ''' Record ID of the parent grid's selected row. A value of zero or less means nothing is
    ''' selected, and PrePareScreen then hides the assign controls.
    ''' </summary>
    Private ID As Integer
    ''' <summary>
    ''' Set by LoadData to the aim's stored type, or 0 when there is none. Several methods declare a
    ''' local with the same name that hides this field.
    ''' </summary>
    Private EntryLearningAimTypeID As Integer
    Private EntryLearningAimRef As String
    ''' <summary>
    ''' AcademicYearID and OriginalGrade are set only in BindQOEDetailsGrid. They filter the lower
    ''' grid and the mapped-grade lookup in LoadGradeInfo.
    ''' </summary>
    Private AcademicYearID As String
    Private OriginalGrade As String
    ''' <summary>
    ''' Holds the aim's Source column. The value "System" locks the type combo and hides the assign
    ''' button.
    ''' </summary>
    Private Source As String = ""
    Private intID As Integer = 0
    Private m_DataSaved As Boolean = False
    ''' <summary>
    ''' Type ID the aim had just before a save, read as a string. RecordAudit uses it to pick INSERT
    ''' or UPDATE and to look up the old type title.
    ''' </summary>
    Private m_OldID As String = ""

#End Region 'Declarations

#Region " Form Events Code "

    ''' <summary>
    ''' The screen is filled before Show, and focus is set after it, because WinForms only moves
    ''' focus to a control that is visible.
    ''' </summary>
    Private Sub EntryLearningAimTypeGrade_Details_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        Try
            PrePareScreen()
            Me.Show()

            cboEntryLearningAimTypeID.Focus()

        Catch ex As Exception
            ' Errors are shown in the shared error box together with the stack trace and are not
            ' rethrown, so the form still opens.
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Order matters here. The combo gets its list before LoadData sets SelectedValue, since there
    ''' is nothing to select in an unbound combo. BindQOEDetailsGrid sets AcademicYearID and
    ''' OriginalGrade before LoadGradeMapping reads them.
    ''' </summary>
    Private Sub PrePareScreen()
        SelectedRowIndex = StudentQOEByQual.ExtendedDataGridView1.SelectedRowIndex
        ID = StudentQOEByQual.ExtendedDataGridView1.SelectedRecordID
        If ID > 0 Then

            EntryLearningAimRef = StudentQOEByQual.ExtendedDataGridView1.SelectedCellValue(SelectedRowIndex, "EntryLearningAimRef")

            ' The reference is passed so that an obsolete type already linked to this aim stays in
            ' the list and can still be shown as selected.
            Load_cboEntryLearningAimTypeID(EntryLearningAimRef)

            LoadData(EntryLearningAimRef)

            Source = SQLData.GetSingleSQLStringValue("SELECT Source FROM EntryLearningAim E WHERE E.EntryLearningAimRef = '" + Replace(EntryLearningAimRef.ToString, "'", "''") + "'")

            If Source = "System" Then
                cboEntryLearningAimTypeID.Enabled = False
            Else
                cboEntryLearningAimTypeID.Enabled = True
            End If
            ' Example: with Source "System" the combo is disabled, lblInformation shows, and
            ' btnAssign and lblInformation2 are hidden. Any other Source, including an empty one,
            ' gives the reverse.
            lblInformation.Visible = Not cboEntryLearningAimTypeID.Enabled
            btnAssign.Visible = cboEntryLearningAimTypeID.Enabled
            lblInformation2.Visible = cboEntryLearningAimTypeID.Enabled

            ' The caption is built as "reference - title", using the Title cell of the same parent
            ' row.
            Dim Title As String = EntryLearningAimRef + " - " + StudentQOEByQual.ExtendedDataGridView1.SelectedCellValue(SelectedRowIndex, "Title")
            txtCurrentLearningAim.Text = Title

            BindQOEDetailsGrid()

        Else
            ' With no selected record only the assign controls are hidden. The combo, caption and
            ' lower grid keep whatever the last record left in them.
            btnAssign.Visible = False
            lblInformation2.Visible = False

        End If

        ' This runs in both branches, so with no selected record the mapping controls are worked
        ' out from the field values left by the previous record.
        LoadGradeMapping()

    End Sub

    ''' <summary>
    ''' Binds the lower grid to the vStudentQOE view, showing rows that share the selected row's
    ''' reference, academic year and original grade. The local ID re-reads the parent selection and
    ''' hides the field.
    ''' </summary>
    Private Sub BindQOEDetailsGrid()

        Dim ColumnSpec As New DataSourceColumnSpecification
        ExtendedDataGridView1.DataSource = "vStudentQOE"
        ExtendedDataGridView1.ColumnArrayList = ColumnSpec.vStudentQOE_ByQualDetailsColumnList

        Dim ID As Integer = StudentQOEByQual.ExtendedDataGridView1.SelectedRecordID

        SelectedRowIndex = StudentQOEByQual.ExtendedDataGridView1.SelectedRowIndex

        If ID > 0 Then
            EntryLearningAimRef = StudentQOEByQual.ExtendedDataGridView1.SelectedCellValue(SelectedRowIndex, "EntryLearningAimRef")
            AcademicYearID = StudentQOEByQual.ExtendedDataGridView1.SelectedCellValue(SelectedRowIndex, "AcademicYearID")
            OriginalGrade = StudentQOEByQual.ExtendedDataGridView1.SelectedCellValue(SelectedRowIndex, "OriginalGrade")


            ' Single quotes are doubled inside each value so that it stays inside its SQL string
            ' literal.
            ExtendedDataGridView1.WhereClause = "EntryLearningAimRef = '" + Replace(EntryLearningAimRef, "'", "''") + "' AND AcademicYearID = '" + Replace(AcademicYearID, "'", "''") + "'AND OriginalGrade = '" + Replace(OriginalGrade, "'", "''") + "'"
            ExtendedDataGridView1.BindGrid()

        End If

    End Sub

    ''' <summary>
    ''' Fills the type combo with every type whose IsObsolete is 0. When a reference is given, a
    ''' UNION adds any obsolete type linked to that reference. The UNION also drops duplicate rows.
    ''' Example: a type titled Maths with GCSE = 1 is listed as "Maths (GCSE)".
    ''' </summary>
    Private Sub Load_cboEntryLearningAimTypeID(Optional EntryLearningAimRef As String = "")
        Dim m_ConnectionString As New DBConnectionString
        Dim ConnectionString = m_ConnectionString.DatabaseConnectionString
        ' If the connection is not available the method returns silently, and the combo keeps its
        ' previous list.
        If Not m_ConnectionString.ConnectionOK Then Exit Sub

        Try
            Dim AdditionalQuery As String = ""
            If Len(EntryLearningAimRef) > 0 Then
                AdditionalQuery = " UNION " +
                                "Select E.ID, Title + Case GCSE When 1 Then ' (GCSE)' ELSE '' END AS Description
                                FROM EntryLearningAimType E INNER JOIN EntryLearningAim EL ON E.ID = EL.EntryLearningAimTypeID
                                WHERE E.IsObsolete = 1 AND EL.EntryLearningAimRef = @EntryLearningAimRef"
            End If

            ' The ORDER BY sorts the combined result of the UNION, so obsolete types are sorted in
            ' among the active ones by description.
            Dim strQuery As String = "SELECT ID, Title + CASE GCSE WHEN 1 THEN ' (GCSE)' ELSE '' END AS Description FROM EntryLearningAimType WHERE IsObsolete = 0 " + AdditionalQuery + " ORDER BY Description"

            Using SQLConnection As New SqlConnection(ConnectionString)
                SQLConnection.Open()
                Using SQLCommand As New SqlCommand(strQuery, SQLConnection)
                    ' The parameter is added only when the UNION text that refers to it is part of
                    ' the query.
                    If Len(EntryLearningAimRef) > 0 Then
                        SQLCommand.Parameters.Add("@EntryLearningAimRef", SqlDbType.VarChar)
                        SQLCommand.Parameters("@EntryLearningAimRef").Value = EntryLearningAimRef
                    End If

                    Dim reader As SqlDataReader = SQLCommand.ExecuteReader()
                    Dim dt As New DataTable
                    dt.Load(reader)

                    cboEntryLearningAimTypeID.ValueMember = "ID"
                    cboEntryLearningAimTypeID.DisplayMember = "Description"
                    cboEntryLearningAimTypeID.DataSource = dt
                    SQLConnection.Close()

                End Using
            End Using

        Catch ex As Exception
            ErrMsgbox.Show("There was a problem loading the Type." + vbCrLf + ex.Message, ex.StackTrace)
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Returns an empty string, which btnAssign treats as valid input, so every assign goes
    ''' straight to UpdateData.
    ''' </summary>
    Private Function ValidateData() As String

        ValidateData = ""

    End Function

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Try
            Me.Close()
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Closing the form re-enables the parent StudentQOEByQual form.
    ''' </summary>
    Private Sub Details_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        Try
            StudentQOEByQual.Enabled = True
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Only on the primary screen of the main tab control, the form is kept at least 30 pixels from
    ''' the left and 45 from the top. Example: a move to (10, 100) becomes (30, 100). Setting
    ''' Location raises Move again, but that second pass finds the values already in range and
    ''' changes nothing.
    ''' </summary>
    Private Sub StudentQOEByQual_Details_Move(sender As Object, e As EventArgs) Handles Me.Move
        Try
            With Screen.FromControl(Main.TabControl1)
                If .Primary = True Then
                    Dim xPos As Integer = Me.Location.X
                    Dim yPos As Integer = Me.Location.Y
                    If xPos < 30 Then xPos = 30
                    If yPos < 45 Then yPos = 45
                    Me.Location = New Point(xPos, yPos)
                End If
            End With
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' The parent grid's selection moves back one record, and then the whole screen is rebuilt from
    ''' the new selection.
    ''' </summary>
    Private Sub btnBack_Click(sender As Object, e As EventArgs) Handles btnBack.Click
        Try
            StudentQOEByQual.ExtendedDataGridView1.MoveBackRecord(True)
            PrePareScreen()
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' The parent grid's selection moves forward one record, and then the whole screen is rebuilt
    ''' from the new selection.
    ''' </summary>
    Private Sub btnNext_Click(sender As Object, e As EventArgs) Handles btnNext.Click
        Try
            StudentQOEByQual.ExtendedDataGridView1.MoveNextRecord(True)
            PrePareScreen()
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

#End Region 'Form Events Code

#Region "Save Data - Add New or Edit"

    ''' <summary>
    ''' Saves the chosen type. The old type ID is captured first for the audit. Then one batch
    ''' either updates the existing EntryLearningAim row or inserts a new one. Returns False when
    ''' the connection is unavailable or the save throws, and only a save that completes reaches
    ''' RecordAudit.
    ''' </summary>
    Private Function UpdateData(ID As Integer) As Boolean
        UpdateData = True

        Try
            ' Any failure in this lookup is ignored, and m_OldID then keeps whatever it held
            ' before.
            m_OldID = SQLData.GetSingleSQLStringValue("SELECT EntryLearningAimTypeID FROM EntryLearningAim WHERE EntryLearningAimRef = '" + Replace(EntryLearningAimRef.ToString, "'", "''") + "'")

        Catch exErr As Exception
        Finally
        End Try

        Dim m_ConnectionString As New DBConnectionString
        Dim ConnectionString = m_ConnectionString.DatabaseConnectionString
        If Not m_ConnectionString.ConnectionOK Then Return False

        Try
            Using SQLConnection As New SqlConnection(ConnectionString)
                ' The UPDATE only touches rows whose Source is 'UserDefined', so an existing
                ' 'System' row is left as it is while the command still succeeds. New rows are
                ' always inserted with Source 'UserDefined'.
                Using SQLCommand As New SqlCommand("IF EXISTS (SELECT EntryLearningAimRef FROM EntryLearningAim WHERE EntryLearningAimRef = @EntryLearningAimRef) 
                                                    UPDATE EntryLearningAim SET EntryLearningAim.EntryLearningAimTypeID = @EntryLearningAimTypeID
                                                    WHERE EntryLearningAimRef = @EntryLearningAimRef AND EntryLearningAim.[Source] = 'UserDefined'
                                                    ELSE
                                                    INSERT EntryLearningAim (EntryLearningAimRef, EntryLearningAimTypeID, [Source])
                                                    SELECT @EntryLearningAimRef, @EntryLearningAimTypeID AS EntryLearningAimTypeID ,'UserDefined' AS [Source]
                                                    WHERE NOT EXISTS (SELECT EntryLearningAim.EntryLearningAimRef 
                                                                        FROM EntryLearningAim 
                                                                        WHERE EntryLearningAim.EntryLearningAimRef = @EntryLearningAimRef)", SQLConnection)


                    SQLCommand.Parameters.Add("@ID", SqlDbType.Int)
                    SQLCommand.Parameters("@ID").Value = ID

                    SQLCommand.Parameters.Add("@EntryLearningAimTypeID", SqlDbType.Int)
                    ' When the combo has no selected value, NULL is saved as the type.
                    SQLCommand.Parameters("@EntryLearningAimTypeID").Value = IIf(IsNothing(cboEntryLearningAimTypeID.SelectedValue), DBNull.Value, cboEntryLearningAimTypeID.SelectedValue)

                    SQLCommand.Parameters.Add("@EntryLearningAimRef", SqlDbType.VarChar)
                    SQLCommand.Parameters("@EntryLearningAimRef").Value = EntryLearningAimRef

                    SQLCommand.CommandType = CommandType.Text
                    SQLConnection.Open()

                    SQLCommand.ExecuteNonQuery()

                    SQLConnection.Close()

                End Using
            End Using
            ' The audit runs after the write has executed. RecordAudit catches its own errors, so
            ' an audit problem does not turn the save result into False.
            Call RecordAudit()

        Catch ex As Exception
            ErrMsgbox.Show("There was a problem saving the data to the database." + vbCrLf + ex.Message, ex.StackTrace)
            UpdateData = False

        Finally

        End Try
        Return UpdateData
    End Function

    ''' <summary>
    ''' Reads the aim's stored type and selects it in the combo. The field is reset to 0 first, so a
    ''' missing row, a NULL value or a read error all leave 0. If more than one row comes back, the
    ''' last one read wins.
    ''' </summary>
    Private Sub LoadData(EntryLearningAimRef As String)

        EntryLearningAimTypeID = 0

        Dim m_ConnectionString As New DBConnectionString
        Dim ConnectionString = m_ConnectionString.DatabaseConnectionString
        If Not m_ConnectionString.ConnectionOK Then Exit Sub

        Try
            Using SQLConnection As New SqlConnection(ConnectionString)

                Using SQLCommand As New SqlCommand("SELECT EntryLearningAim.EntryLearningAimTypeID FROM EntryLearningAim WHERE EntryLearningAimRef = @EntryLearningAimRef", SQLConnection)

                    SQLCommand.Parameters.Add("@EntryLearningAimRef", SqlDbType.VarChar)
                    SQLCommand.Parameters("@EntryLearningAimRef").Value = EntryLearningAimRef


                    SQLCommand.CommandType = CommandType.Text
                    SQLConnection.Open()

                    Dim reader As SqlDataReader = SQLCommand.ExecuteReader

                    While reader.Read

                        ' A NULL column converts to an empty string here, which is stored as 0.
                        EntryLearningAimTypeID = IIf(reader("EntryLearningAimTypeID").ToString = "", 0, reader("EntryLearningAimTypeID"))

                    End While

                    SQLConnection.Close()
                End Using
            End Using

        Catch ex As Exception

            ErrMsgbox.Show("The record could not be read from the database." + vbCrLf + ex.Message, ex.StackTrace)

        Finally

        End Try


        ' This runs even after a failed read, so the combo is then set to 0.
        cboEntryLearningAimTypeID.SelectedValue = EntryLearningAimTypeID


    End Sub
#End Region 'Save Data - Add New or Edit

    ''' <summary>
    ''' After a successful save, a message shows for four seconds. If the parent grid can still
    ''' select the record, the record is reselected and its type title cell updated. Otherwise the
    ''' parent grid moves forward twice. The screen is then rebuilt from whichever row is selected.
    ''' </summary>
    Private Sub btnAssign_Click(sender As Object, e As EventArgs) Handles btnAssign.Click
        Try
            If ValidateData() = "" Then
                If UpdateData(ID) Then
                    Me.TimerDisplay.Interval = 4000
                    lblSaveInfo.Text = "Type Assigned Successfully"
                    lblSaveInfo.Visible = True
                    Me.TimerDisplay.Enabled = True

                    If StudentQOEByQual.ExtendedDataGridView1.CanRecordbeSelected(ID) Then
                        StudentQOEByQual.ExtendedDataGridView1.SelectRecord(ID)
                        ID = StudentQOEByQual.ExtendedDataGridView1.SelectedRecordID
                        If cboEntryLearningAimTypeID.SelectedValue = Nothing Then
                            StudentQOEByQual.ExtendedDataGridView1.UpdateValue(SelectedRowIndex, "EntryLearningAimTypeTitle", "")
                        Else
                            ' SelectedItem(1) is the Description column of the bound row, so the
                            ' parent cell gets the text including any " (GCSE)" suffix.
                            StudentQOEByQual.ExtendedDataGridView1.UpdateValue(SelectedRowIndex, "EntryLearningAimTypeTitle", cboEntryLearningAimTypeID.SelectedItem(1))
                        End If
                    Else
                        StudentQOEByQual.ExtendedDataGridView1.MoveNextRecord(True)
                        StudentQOEByQual.ExtendedDataGridView1.MoveNextRecord(True)
                    End If

                    PrePareScreen()

                End If

            Else
                MsgBox(ValidateData())

            End If
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

#Region "Timer"

    ''' <summary>
    ''' Hides the save message. It runs only once per save, because its Tick handler switches it
    ''' off.
    ''' </summary>
    Friend WithEvents TimerDisplay As New Windows.Forms.Timer

    Private Sub TimerDisplay_Tick(sender As Object, e As System.EventArgs) Handles TimerDisplay.Tick
        TimerDisplay.Enabled = False
        lblSaveInfo.Visible = False
    End Sub

#End Region

#Region "Audit Trail"

    ''' <summary>
    ''' Writes one audit entry for a type assignment. Old and new type IDs are turned into titles by
    ''' looking them up in EntryLearningAimType, and blank IDs give blank titles. A blank m_OldID is
    ''' logged as INSERT with no field name, and anything else as UPDATE of EntryLearningAimType.
    ''' </summary>
    Private Sub RecordAudit()
        Try
            Dim myLearningAimTypeID As String = Convert.ToString(cboEntryLearningAimTypeID.SelectedValue)
            Dim myLearningAimTitle As String = SQLData.GetSingleSQLStringValue("SELECT ISNULL(LearningAimRefTitle,'') FROM LearningAim WHERE LearningAimRef = '" + Replace(EntryLearningAimRef.ToString, "'", "''") + "'")
            Dim NewType As String = ""
            If String.IsNullOrWhiteSpace(myLearningAimTypeID.ToString) Then
                NewType = ""
            Else
                ' The ID is put into the query unquoted, because it is the combo's numeric value
                ' as text.
                NewType = SQLData.GetSingleSQLStringValue("SELECT Title FROM EntryLearningAimType WHERE ID = " + myLearningAimTypeID.ToString)
            End If

            Dim OldType As String = ""
            If String.IsNullOrWhiteSpace(m_OldID.ToString) Then
                OldType = ""
            Else
                OldType = SQLData.GetSingleSQLStringValue("SELECT Title FROM EntryLearningAimType WHERE ID = " + m_OldID.ToString)

            End If


            If String.IsNullOrWhiteSpace(m_OldID) Then
                AuditTrail.WriteToAuditTrail("INSERT", "EntryLearningAim", EntryLearningAimRef, myLearningAimTitle, "", m_OldID.ToString, myLearningAimTypeID.ToString, OldType, NewType)
            Else
                AuditTrail.WriteToAuditTrail("UPDATE", "EntryLearningAim", EntryLearningAimRef, myLearningAimTitle, "EntryLearningAimType", m_OldID.ToString, myLearningAimTypeID.ToString, OldType, NewType)

            End If
        Catch ex As Exception
            ErrMsgbox.Show("There was a problem recording the audit trail." + vbCrLf + ex.Message, ex.StackTrace)
        End Try

    End Sub

#End Region

#Region "Grade Mapping"

    ''' <summary>
    ''' LoadGradeInfo decides whether GroupBox1 is visible, so it must run first. The two mapping
    ''' combos are only filled when the group will be shown.
    ''' </summary>
    Private Sub LoadGradeMapping()

        LoadGradeInfo()

        If GroupBox1.Visible Then
            Load_cboSelectMappedGrade()

            'this is now the AltGrade save location, including the AltGradeX column name e.g. AltGrade1
            Load_cboAltGradeSaveLocation()

        End If

    End Sub

    ''' <summary>
    ''' Shows the original and mapped grades and sets which mapping controls are visible. If the aim
    ''' has a type and no mapped grade, the mapping group shows. If it has a type and a mapped
    ''' grade, the remove button shows instead, unless the two grades match after trimming. Example:
    ''' original "B " and mapped "B" hide both. With no type, all of these controls are hidden.
    ''' </summary>
    Private Sub LoadGradeInfo()
        txtGrade.Text = OriginalGrade

        ' The mapped grade is read from vStudentQOEByQual for the same academic year, reference
        ' and original grade that filter the lower grid.
        Dim MappedGrade As String = SQLData.GetSingleSQLStringValue("SELECT Grade FROM vStudentQOEByQual WHERE AcademicYearID = '" + Replace(AcademicYearID, "'", "''") + "' AND EntryLearningAimRef = '" + Replace(EntryLearningAimRef, "'", "''") + "' AND OriginalGrade = '" + Replace(OriginalGrade, "'", "''") + "'")

        txtMappedGrade.Text = MappedGrade

        Dim EntryLearningAimTypeID As Integer = SQLData.GetSingleSQLIntegerValue("SELECT EntryLearningAimTypeID FROM EntryLearningAim WHERE EntryLearningAimRef = '" + Replace(EntryLearningAimRef, "'", "''") + "'")

        If EntryLearningAimTypeID > 0 Then

            If MappedGrade = "" Then
                GroupBox1.Visible = True
                btnRemoveMapping.Visible = False
            Else
                GroupBox1.Visible = False
                btnRemoveMapping.Visible = True
            End If
            lblMappedGrade.Visible = True
            txtMappedGrade.Visible = True

            If Trim(MappedGrade) = Trim(OriginalGrade) Then
                btnRemoveMapping.Visible = False
            End If
        Else
            GroupBox1.Visible = False
            lblMappedGrade.Visible = False
            txtMappedGrade.Visible = False
            btnRemoveMapping.Visible = False
        End If

    End Sub

    ''' <summary>
    ''' Lists the grades defined for the aim's type, each shown as "Grade (points)". Example: Grade
    ''' A with Pointsfrom1718 = 48 is shown as "A (48)". The grade value itself is the combo value
    ''' that the mapping updates match on.
    ''' </summary>
    Private Sub Load_cboSelectMappedGrade()
        Dim EntryLearningAimTypeID As Integer = SQLData.GetSingleSQLIntegerValue("SELECT EntryLearningAimTypeID FROM EntryLearningAim WHERE EntryLearningAimRef = '" + Replace(EntryLearningAimRef, "'", "''") + "'")

        Dim m_ConnectionString As New DBConnectionString
        Dim ConnectionString = m_ConnectionString.DatabaseConnectionString
        If Not m_ConnectionString.ConnectionOK Then Exit Sub

        Try
            Dim strQuery As String = "SELECT Grade, ISNULL(Grade,'') + ' (' + CAST(Pointsfrom1718 AS VARCHAR) + ')' AS GradeDescription FROM EntryLearningAimTypeGrade WHERE EntryLearningAimTypeID = " + CStr(EntryLearningAimTypeID)

            Using SQLConnection As New SqlConnection(ConnectionString)
                SQLConnection.Open()
                Using SQLCommand As New SqlCommand(strQuery, SQLConnection)
                    Dim reader As SqlDataReader = SQLCommand.ExecuteReader()
                    Dim dt As New DataTable
                    dt.Load(reader)

                    cboSelectMappedGrade.ValueMember = "Grade"
                    cboSelectMappedGrade.DisplayMember = "GradeDescription"
                    cboSelectMappedGrade.DataSource = dt

                End Using
            End Using

        Catch ex As Exception
            ErrMsgbox.Show("There was a problem connecting to the SQL Server Database." + vbCrLf + ex.Message, ex.StackTrace)
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Changing the target grade reloads the list of slots. This event can also fire while the
    ''' grade list is being bound.
    ''' </summary>
    Private Sub cboSelectMappedGrade_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboSelectMappedGrade.SelectedIndexChanged
        Load_cboAltGradeSaveLocation()
    End Sub

    ''' <summary>
    ''' Builds one row for each of the ten AltGrade columns of the selected grade. The value is the
    ''' column name, and the text shows the column's current mapping or marks it as available.
    ''' ISNULL works because concatenating with a NULL column yields NULL. Example: AltGrade3 = 'C'
    ''' gives "Alternative Grade 03 - mapped to grade (C)". Two-digit numbers keep slot 10 sorted
    ''' after 09.
    ''' </summary>
    Private Sub Load_cboAltGradeSaveLocation()
        Dim EntryLearningAimTypeID As Integer = SQLData.GetSingleSQLIntegerValue("SELECT EntryLearningAimTypeID FROM EntryLearningAim WHERE EntryLearningAimRef = '" + Replace(EntryLearningAimRef, "'", "''") + "'")

        Dim m_ConnectionString As New DBConnectionString
        Dim ConnectionString = m_ConnectionString.DatabaseConnectionString
        If Not m_ConnectionString.ConnectionOK Then Exit Sub

        Try
            ' When no grade is selected, the parameter is an empty string.
            Dim SelectedMappedGrade As String = IIf(IsNothing(cboSelectMappedGrade.SelectedValue), "", cboSelectMappedGrade.SelectedValue)

            Dim strQuery As String = "  SELECT 'AltGrade1' AS AltGrade, 'Alternative Grade 01 ' + ISNULL('- mapped to grade (' + AltGrade1 + ')' ,' - [available]') AS AltGradeDescription
                                            FROM EntryLearningAimTypeGrade
                                            WHERE EntryLearningAimTypeID = " + CStr(EntryLearningAimTypeID) + " AND Grade = @SelectedMappedGrade
                                            UNION 
                                            SELECT 'AltGrade2', 'Alternative Grade 02 ' + ISNULL('- mapped to grade (' + AltGrade2 + ')' ,' - [available]')
                                            FROM EntryLearningAimTypeGrade 
                                            WHERE EntryLearningAimTypeID = " + CStr(EntryLearningAimTypeID) + " AND Grade = @SelectedMappedGrade
                                            UNION 
                                            SELECT 'AltGrade3', 'Alternative Grade 03 ' + ISNULL('- mapped to grade (' + AltGrade3 + ')' ,' - [available]')
                                            FROM EntryLearningAimTypeGrade 
                                            WHERE EntryLearningAimTypeID = " + CStr(EntryLearningAimTypeID) + " AND Grade = @SelectedMappedGrade
                                            UNION 
                                            SELECT 'AltGrade4', 'Alternative Grade 04 ' + ISNULL('- mapped to grade (' + AltGrade4 + ')' ,' - [available]')
                                            FROM EntryLearningAimTypeGrade 
                                            WHERE EntryLearningAimTypeID = " + CStr(EntryLearningAimTypeID) + " AND Grade = @SelectedMappedGrade
                                            UNION 
                                            SELECT 'AltGrade5', 'Alternative Grade 05 ' + ISNULL('- mapped to grade (' + AltGrade5 + ')' ,' - [available]')
                                            FROM EntryLearningAimTypeGrade 
                                            WHERE EntryLearningAimTypeID = " + CStr(EntryLearningAimTypeID) + " AND Grade = @SelectedMappedGrade
                                            UNION 
                                            SELECT 'AltGrade6', 'Alternative Grade 06 ' + ISNULL('- mapped to grade (' + AltGrade6 + ')' ,' - [available]')
                                            FROM EntryLearningAimTypeGrade 
                                            WHERE EntryLearningAimTypeID = " + CStr(EntryLearningAimTypeID) + " AND Grade = @SelectedMappedGrade
                                            UNION 
                                            SELECT 'AltGrade7', 'Alternative Grade 07 ' + ISNULL('- mapped to grade (' + AltGrade7 + ')' ,' - [available]')
                                            FROM EntryLearningAimTypeGrade 
                                            WHERE EntryLearningAimTypeID = " + CStr(EntryLearningAimTypeID) + " AND Grade = @SelectedMappedGrade
                                            UNION 
                                            SELECT 'AltGrade8', 'Alternative Grade 08 ' + ISNULL('- mapped to grade (' + AltGrade8 + ')' ,' - [available]')
                                            FROM EntryLearningAimTypeGrade 
                                            WHERE EntryLearningAimTypeID = " + CStr(EntryLearningAimTypeID) + " AND Grade = @SelectedMappedGrade
                                            UNION 
                                            SELECT 'AltGrade9', 'Alternative Grade 09 ' + ISNULL('- mapped to grade (' + AltGrade9 + ')' ,' - [available]')
                                            FROM EntryLearningAimTypeGrade 
                                            WHERE EntryLearningAimTypeID = " + CStr(EntryLearningAimTypeID) + " AND Grade = @SelectedMappedGrade
                                            UNION 
                                            SELECT 'AltGrade10', 'Alternative Grade 10 ' + ISNULL('- mapped to grade (' + AltGrade10 + ')' ,' - [available]')
                                            FROM EntryLearningAimTypeGrade 
                                            WHERE EntryLearningAimTypeID = " + CStr(EntryLearningAimTypeID) + " AND Grade = @SelectedMappedGrade
                                            ORDER BY AltGradeDescription
                                        "

            Using SQLConnection As New SqlConnection(ConnectionString)
                SQLConnection.Open()
                Using SQLCommand As New SqlCommand(strQuery, SQLConnection)
                    SQLCommand.Parameters.Add("@SelectedMappedGrade", SqlDbType.VarChar)
                    SQLCommand.Parameters("@SelectedMappedGrade").Value = SelectedMappedGrade

                    Dim reader As SqlDataReader = SQLCommand.ExecuteReader()
                    Dim dt As New DataTable
                    dt.Load(reader)

                    cboAltGradeSaveLocation.ValueMember = "AltGrade"
                    cboAltGradeSaveLocation.DisplayMember = "AltGradeDescription"
                    cboAltGradeSaveLocation.DataSource = dt
                End Using
            End Using

        Catch ex As Exception
            ErrMsgbox.Show("There was a problem connecting to the SQL Server Database." + vbCrLf + ex.Message, ex.StackTrace)
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Writes this row's original grade into the chosen AltGrade column of the chosen grade,
    ''' replacing any value already in that slot. The guard needs both combos to have items and a
    ''' selection. After the save, the grade info is reread, the new mapped grade is copied to the
    ''' parent row, and the lower grid is refreshed.
    ''' </summary>
    Private Sub btnMapGrade_Click(sender As Object, e As EventArgs) Handles btnMapGrade.Click
        Dim EntryLearningAimTypeID As Integer = SQLData.GetSingleSQLIntegerValue("SELECT EntryLearningAimTypeID FROM EntryLearningAim WHERE EntryLearningAimRef = '" + Replace(EntryLearningAimRef, "'", "''") + "'")

        If cboSelectMappedGrade.Items.Count > 0 AndAlso cboAltGradeSaveLocation.Items.Count > 0 AndAlso Not IsNothing(cboSelectMappedGrade.SelectedValue) AndAlso Not IsNothing(cboAltGradeSaveLocation.SelectedValue) Then
            If MsgBox("Are you sure you wish to map the grade?", vbYesNo + vbQuestion) = vbYes Then
                Dim m_ConnectionString As New DBConnectionString
                Dim ConnectionString = m_ConnectionString.DatabaseConnectionString
                If Not m_ConnectionString.ConnectionOK Then Exit Sub

                Try
                    Using SQLConnection As New SqlConnection(ConnectionString)
                        ' The column name cannot be a SQL parameter, so it is joined into the
                        ' text. Its value comes from the AltGrade1 to AltGrade10 literals returned
                        ' by Load_cboAltGradeSaveLocation.
                        Using SQLCommand As New SqlCommand("UPDATE EntryLearningAimTypeGrade SET " + cboAltGradeSaveLocation.SelectedValue.ToString + " = @Grade WHERE EntryLearningAimTypeID = @mEntryLearningAimTypeID AND Grade = @MappedGrade", SQLConnection)

                            SQLCommand.Parameters.Add("@Grade", SqlDbType.VarChar)
                            SQLCommand.Parameters("@Grade").Value = txtGrade.Text.ToString

                            SQLCommand.Parameters.Add("@mEntryLearningAimTypeID", SqlDbType.Int)
                            SQLCommand.Parameters("@mEntryLearningAimTypeID").Value = EntryLearningAimTypeID

                            SQLCommand.Parameters.Add("@MappedGrade", SqlDbType.VarChar)
                            SQLCommand.Parameters("@MappedGrade").Value = cboSelectMappedGrade.SelectedValue.ToString

                            SQLCommand.CommandType = CommandType.Text
                            SQLConnection.Open()

                            SQLCommand.ExecuteNonQuery()

                            SQLConnection.Close()

                        End Using
                    End Using

                    ' The success message stays visible for 2.5 seconds, until TimerDisplay2 hides
                    ' it.
                    Me.TimerDisplay2.Interval = 2500
                    lblGradeMappingInfo.Text = "The Grade Mapping was saved successfully." + vbCrLf + "You may need to refresh the main screen to see all changes."
                    lblGradeMappingInfo.Visible = True
                    Me.TimerDisplay2.Enabled = True

                    ' Only LoadGradeInfo is called here. It refreshes txtMappedGrade before that
                    ' value is copied to the parent grid, and it does not rebind the mapping
                    ' combos.
                    Call LoadGradeInfo()

                    StudentQOEByQual.ExtendedDataGridView1.UpdateValue(SelectedRowIndex, "Grade", txtMappedGrade.Text)

                    ExtendedDataGridView1.RefreshGrid()

                Catch ex As Exception
                    ErrMsgbox.Show("There was a problem saving the data to the database." + vbCrLf + ex.Message, ex.StackTrace)

                Finally

                End Try
            End If
        End If
    End Sub

    ''' <summary>
    ''' Clears every AltGrade slot of the mapped grade's row that holds this row's original grade,
    ''' using ten UPDATEs in one batch. Example: original D mapped to C through AltGrade2 sets only
    ''' AltGrade2 of grade C to NULL. It runs only when a mapped grade is shown.
    ''' </summary>
    Private Sub btnRemoveMapping_Click(sender As Object, e As EventArgs) Handles btnRemoveMapping.Click
        Dim EntryLearningAimTypeID As Integer = SQLData.GetSingleSQLIntegerValue("SELECT EntryLearningAimTypeID FROM EntryLearningAim WHERE EntryLearningAimRef = '" + Replace(EntryLearningAimRef, "'", "''") + "'")

        If Not String.IsNullOrWhiteSpace(txtMappedGrade.Text.ToString) Then
            If MsgBox("Are you sure you wish to remove the mapping to the grade?", vbYesNo + vbQuestion) = vbYes Then
                Dim m_ConnectionString As New DBConnectionString
                Dim ConnectionString = m_ConnectionString.DatabaseConnectionString
                If Not m_ConnectionString.ConnectionOK Then Exit Sub

                Try
                    Using SQLConnection As New SqlConnection(ConnectionString)
                        Using SQLCommand As New SqlCommand("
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
                                                        ", SQLConnection)

                            SQLCommand.Parameters.Add("@Grade", SqlDbType.VarChar)
                            SQLCommand.Parameters("@Grade").Value = txtGrade.Text.ToString

                            SQLCommand.Parameters.Add("@mEntryLearningAimTypeID", SqlDbType.Int)
                            SQLCommand.Parameters("@mEntryLearningAimTypeID").Value = EntryLearningAimTypeID

                            SQLCommand.Parameters.Add("@MappedGrade", SqlDbType.VarChar)
                            SQLCommand.Parameters("@MappedGrade").Value = txtMappedGrade.Text.ToString

                            SQLCommand.CommandType = CommandType.Text
                            SQLConnection.Open()

                            SQLCommand.ExecuteNonQuery()

                            SQLConnection.Close()

                        End Using
                    End Using

                    Me.TimerDisplay2.Interval = 2500
                    lblGradeMappingInfo.Text = "The Grade Mapping was removed successfully." + vbCrLf + "You may need to refresh the main screen to see all changes."
                    lblGradeMappingInfo.Visible = True
                    Me.TimerDisplay2.Enabled = True


                    ' The full LoadGradeMapping runs here because the mapping group may reappear
                    ' and then needs its combos filled.
                    Call LoadGradeMapping()

                    ' The parent row's Grade cell gets whatever mapped grade the view now returns,
                    ' which may be blank.
                    StudentQOEByQual.ExtendedDataGridView1.UpdateValue(SelectedRowIndex, "Grade", txtMappedGrade.Text)

                    ExtendedDataGridView1.RefreshGrid()

                Catch ex As Exception
                    ErrMsgbox.Show("There was a problem saving the data to the database." + vbCrLf + ex.Message, ex.StackTrace)

                Finally

                End Try
            End If
        End If

    End Sub

#End Region

#Region "Timer2"

    ''' <summary>
    ''' Hides the grade-mapping message. It runs only once per action, because its Tick handler
    ''' switches it off.
    ''' </summary>
    Friend WithEvents TimerDisplay2 As New Windows.Forms.Timer

    Private Sub TimerDisplay2_Tick(sender As Object, e As System.EventArgs) Handles TimerDisplay2.Tick
        Try
            TimerDisplay2.Enabled = False
            lblGradeMappingInfo.Visible = False
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

#End Region


End Class
