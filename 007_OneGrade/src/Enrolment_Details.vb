' Shows and edits the qualification, CA learning aim and grade mappings for the enrolment selected
' in the Enrolment form's grid, and steps through that grid with Back and Next. Each load or
' navigation step reads the enrolment ID from Enrolment.ExtendedDataGridView1.SelectedRecordID,
' runs single-value queries through SQLData and rebinds the local grids and text boxes. BindData
' has to run before BindCAGrid because it fills m_size and m_DC, which the CA filter reads.
' SetScope runs last so that its button visibility is the one that stands. Each assign button runs
' one parameterised INSERT or UPDATE against a mapping table, then calls EnrolmentMapping stored
' procedures, and on success refreshes the parent grid and repeats the rebind sequence. A one-shot
' timer hides the success labels twelve seconds later.
Imports System.Data.SqlClient
Imports System.ComponentModel

Public Class Enrolment_Details
    Dim m_ExtendedDataGridSelectedValue As Integer = 0
    ''' <summary>
    ''' Copy of the parent grid's selected row index. It is taken before each RefreshGrid so that
    ''' SelectRowIndexAfterDelete can put the highlight back at the same position once the refreshed
    ''' row list is loaded.
    ''' </summary>
    Dim SelectedRowIndex As Integer
    ''' <summary>
    ''' Last list mode chosen with the radio buttons (1, 2 or 3). It stays 0 until a radio button is
    ''' checked. Back, Next and the assign buttons pass it to PrepareGrid so the qualification list
    ''' keeps its mode when another enrolment is shown.
    ''' </summary>
    Dim m_SearchType As Integer
    ''' <summary>
    ''' QualificationID that the enrolment held just before an assignment.
    ''' btnAssignQualification_Click stores it and RecordAudit reads it back as the old value for
    ''' the audit entry.
    ''' </summary>
    Dim m_OldID As String
    Dim m_CAType As String
    ''' <summary>
    ''' Size of the displayed learning aim as a number. BindData sets it, and it is 0 when the value
    ''' is blank or cannot be converted. BindCAGrid adds it to the filter when chkCASize is ticked.
    ''' </summary>
    Dim m_size As Decimal
    ''' <summary>
    ''' DC code of the displayed learning aim. BindData sets it and BindCAGrid matches it when
    ''' ChkCADC is ticked. It is escaped before it goes into the filter text.
    ''' </summary>
    Dim m_DC As String
    ''' <summary>
    ''' The radio buttons are wired up only after InitializeComponent, because the designer creates
    ''' the control fields there. An AddHandler on a control that is still Nothing would throw. All
    ''' three buttons share one handler.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        Try
            AddHandler rb1.CheckedChanged, AddressOf rb_ImportCheckChanged
            AddHandler rb2.CheckedChanged, AddressOf rb_ImportCheckChanged
            AddHandler rb3.CheckedChanged, AddressOf rb_ImportCheckChanged
            GroupBox2.Focus()
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub
    ''' <summary>
    ''' The order matters here. BindData fills m_size and m_DC before BindCAGrid builds its filter
    ''' from them. LoadGrade and LoadGradeCA set button visibility from grade row counts, and
    ''' SetScope then overrides that visibility from the mapping state.
    ''' </summary>
    Private Sub Enrolment_Details_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            ' The form is opened for whatever row the Enrolment grid has selected. Every later
            ' lookup in this form re-reads SelectedRecordID, so changing the parent selection
            ' changes what all the refresh methods show.
            SelectedRowIndex = Enrolment.ExtendedDataGridView1.SelectedRowIndex 'this allows the previously selected row to be highlighted in the grid 
            BindData()
            BindEnrolmentDetailsGrid() 'show details for all other enrolments for the selected student
            LoadGrade() 'adds grades to the appropriate grade population box for the matched Qualification
            BindCAGrid()
            LoadGradeCA() 'adds grades to the grade population box for the mapped CA Learning Aim
            ' SetScope makes all four assign buttons visible and then hides some of them for each
            ' mapping case. For that reason it has to come after the grade loaders, or their
            ' row-count choice would be lost.
            SetScope()
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub
    ''' <summary>
    ''' Chooses the starting tab, the assign buttons shown and the scope label from three enrolment
    ''' values: VAScope, the WholeQualID text and the CA learning aim text. The four If blocks test
    ''' the emptiness of the two mapping texts, so exactly one of them matches. When neither mapping
    ''' exists, only the tab can change and all four buttons stay visible.
    ''' </summary>
    Private Sub SetScope()
        Try
            Dim EnrolmentID As Integer = Enrolment.ExtendedDataGridView1.SelectedRecordID
            ' ISNULL turns a missing scope into an empty string. An empty scope later removes the
            ' "within scope for" prefix from the label and leaves the tab unchanged.
            Dim L3VAScope As String = SQLData.GetSingleSQLStringValue("SELECT ISNULL(VAScope,'') FROM vEnrolment WHERE ID = " & EnrolmentID.ToString)
            Dim WholeQual As String = SQLData.GetSingleSQLStringValue("SELECT ISNULL(WholeQualID,'') + ' - ' + ISNULL(QualificationDescription,'') FROM vEnrolment WHERE ID = " & EnrolmentID.ToString)
            ' When both columns are NULL, the concatenation comes back as the bare separator " -
            ' ", which is reset to empty. If only one side is NULL the text, for example "ABC123 -
            ' ", is not empty and counts as a mapping.
            If WholeQual = " - " Then
                WholeQual = ""
            End If
            Dim CALearningAimRef As String = SQLData.GetSingleSQLStringValue("SELECT ISNULL(CA_LearningAimRef,'') + ' - ' + ISNULL(CA_LearningAimRefTitle,'') FROM vEnrolment WHERE ID = " & EnrolmentID.ToString)
            If CALearningAimRef = " - " Then
                CALearningAimRef = ""
            End If
            Dim ScopeMsg As String = ""
            btnAssignQualification.Visible = True
            btnAssignGrade.Visible = True
            btnAssignCALearningAim.Visible = True
            btnAssignGradeCA.Visible = True
            ' Green is the default. Only the conflicting case below turns the label red.
            lblVAScope.ForeColor = Color.DarkGreen
            ' The enrolment is mapped both ways. All four assign buttons are hidden so nothing
            ' more can be mapped until one of the mappings is removed elsewhere, and the message
            ' is shown in red.
            If Len(CALearningAimRef) > 0 And Len(WholeQual) > 0 Then
                TabControl1.SelectedIndex = 0
                btnAssignQualification.Visible = False
                btnAssignGrade.Visible = False
                btnAssignCALearningAim.Visible = False
                btnAssignGradeCA.Visible = False
                ScopeMsg = "Enrolment is mapped to L3VA and CA - it should be one or the other."
                lblVAScope.ForeColor = Color.Red
            End If
            ' Only the CA mapping exists, so the CA tab (index 1) is selected and only the CA
            ' buttons remain.
            If Len(CALearningAimRef) > 0 And Len(WholeQual) = 0 Then
                TabControl1.SelectedIndex = 1
                btnAssignQualification.Visible = False
                btnAssignGrade.Visible = False
                btnAssignCALearningAim.Visible = True
                btnAssignGradeCA.Visible = True
                ScopeMsg = "Enrolment is mapped to CA"
            End If
            ' Only the WholeQualID mapping exists, so the first tab is selected and only the
            ' qualification and grade buttons remain.
            If Len(CALearningAimRef) = 0 And Len(WholeQual) > 0 Then
                TabControl1.SelectedIndex = 0
                btnAssignCALearningAim.Visible = False
                btnAssignGradeCA.Visible = False
                btnAssignQualification.Visible = True
                btnAssignGrade.Visible = True
                ScopeMsg = "Enrolment is mapped to L3VA"
            End If
            ' With no mapping, the tab follows the listed scope: "CA" opens tab 1, and any other
            ' non-empty scope opens tab 0. An empty scope leaves the tab where it was.
            If Len(CALearningAimRef) = 0 And Len(WholeQual) = 0 Then 'no mapping
                If Len(L3VAScope) > 0 Then
                    If L3VAScope = "CA" Then
                        TabControl1.SelectedIndex = 1
                    Else
                        TabControl1.SelectedIndex = 0
                    End If
                End If
            End If
            ' Example: a scope of "CA" with a CA-only mapping gives "(This Learning Aim is listed
            ' as being within scope for: CA).  Enrolment is mapped to CA". With an empty scope,
            ' only the mapping message is left.
            lblVAScope.Text = "(This Learning Aim is listed as being within scope for: " & L3VAScope & ").  "
            If Len(L3VAScope) < 1 Then
                lblVAScope.Text = ""
            End If
            lblVAScope.Text = lblVAScope.Text & ScopeMsg
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub
    ''' <summary>
    ''' Shared handler for rb1, rb2 and rb3. It records the chosen mode in m_SearchType and rebuilds
    ''' the qualification list for that mode.
    ''' </summary>
    Private Sub rb_ImportCheckChanged(sender As Object, e As EventArgs)
        Try
            ' CheckedChanged fires for the button being unchecked as well as for the one being
            ' checked. This guard lets only the newly checked button's event run PrepareGrid, so
            ' the grid is bound once per switch.
            If DirectCast(sender, RadioButton).Checked Then
                If rb1.Checked Then
                    m_SearchType = 1
                    PrepareGrid(1)
                End If
                If rb2.Checked Then
                    m_SearchType = 2
                    PrepareGrid(2)
                End If
                If rb3.Checked Then
                    m_SearchType = 3
                    PrepareGrid(3)
                End If
            End If
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub
    ''' <summary>
    ''' Lists every enrolment of the same student. The enrolment's StudentID is used as the filter
    ''' for vEnrolment. The method has no Try of its own, so a failed lookup raises into the
    ''' caller's Try block.
    ''' </summary>
    Private Sub BindEnrolmentDetailsGrid()
        Dim ColumnSpec As New DataSourceColumnSpecification
        DetailsDataGrid2.DataSource = "vEnrolment"
        DetailsDataGrid2.ColumnArrayList = ColumnSpec.vEnrolment_L3VAStudent_DetailsColumnList
        Dim EnrolmentID As Integer = Enrolment.ExtendedDataGridView1.SelectedRecordID
        Dim StudentID As Integer = SQLData.GetSingleSQLIntegerValue("SELECT StudentID FROM vEnrolment WHERE ID = " & EnrolmentID.ToString)
        DetailsDataGrid2.WhereClause = "StudentID = " & StudentID
        DetailsDataGrid2.BindGrid()
    End Sub


    ''' <summary>
    ''' Ticking or unticking the size filter rebinds the CA list using the current m_size.
    ''' </summary>
    Private Sub chkCASize_CheckedChanged(sender As Object, e As EventArgs) Handles chkCASize.CheckedChanged
        BindCAGrid()
    End Sub

    ''' <summary>
    ''' Ticking or unticking the DC filter rebinds the CA list using the current m_DC.
    ''' </summary>
    Private Sub chkCADC_CheckChanged(sender As Object, e As EventArgs) Handles ChkCADC.CheckedChanged
        BindCAGrid()
    End Sub
    ''' <summary>
    ''' Builds the filter for the national CA learning aim list. Each part is written with a leading
    ''' "AND", and the first four characters are then cut off the joined text. The scope condition
    ''' always comes first and is never empty, so the cut always removes that leading "AND ".
    ''' </summary>
    Private Sub BindCAGrid()
        Try
            Dim SizeString As String = ""
            Dim DCString As String = ""
            Dim WhereString As String = ""
            Dim FullWhereString As String = ""
            ' The scope condition is always present. It limits the list to CA aims that have an
            ' academic-year scope row.
            Dim DateString As String = "AND CA_LearningAimAcYr_ScopeID IS NOT NULL "
            If chkCASize.Checked Then
                SizeString = "AND Size = " & m_size
            Else
                SizeString = ""
            End If
            If ChkCADC.Checked Then
                DCString = "AND DC = '" & EscapeSqlLiteral(m_DC) & "'"
            Else
                DCString = ""
            End If
            WhereString = DateString & SizeString & DCString
            If Len(WhereString) > 0 Then
                ' Example: with only the size box ticked and m_size = 3, "AND
                ' CA_LearningAimAcYr_ScopeID IS NOT NULL AND Size = 3" becomes
                ' "CA_LearningAimAcYr_ScopeID IS NOT NULL AND Size = 3".
                FullWhereString = WhereString.Substring(4, Len(WhereString) - 4)
            End If
            Dim ColumnSpec As New DataSourceColumnSpecification
            ExtendedDataGridView2.DataSource = "vLearningAim_CA_National"
            ExtendedDataGridView2.ColumnArrayList = ColumnSpec.vLearningAim_CA_National_EnrolMappingColumnList
            ExtendedDataGridView2.WhereClause = FullWhereString
            ExtendedDataGridView2.BindGrid()
            ' ClearFilter is called after binding so that any user filter left on the grid from
            ' the previous binding does not hide rows of the new list.
            ExtendedDataGridView2.ClearFilter()
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub
    ''' <summary>
    ''' Fills the header text boxes and the form title for the current enrolment, then stores m_size
    ''' and m_DC for the CA filter. Each value comes from its own single-value query keyed by the
    ''' enrolment ID, or by the enrolment's LearningAimRef for the vLearningAim columns.
    ''' </summary>
    Private Sub BindData()
        Try
            Dim EnrolmentID As Integer = Enrolment.ExtendedDataGridView1.SelectedRecordID
            Dim strLearningAim As String = SQLData.GetSingleSQLStringValue("SELECT ISNULL(LearningAimRef,'') + ' - ' + ISNULL(LearningAimRefTitle,'') FROM vEnrolment WHERE ID = " & EnrolmentID.ToString)
            txtCurrentLearningAim.Text = strLearningAim
            Dim strMapQual As String = SQLData.GetSingleSQLStringValue("SELECT ISNULL(WholeQualID,'') + ' - ' + ISNULL(QualificationDescription,'') FROM vEnrolment WHERE ID = " & EnrolmentID.ToString)
            If strMapQual = " - " Then
                strMapQual = ""
            End If
            Dim CALearningAimRef As String = SQLData.GetSingleSQLStringValue("SELECT ISNULL(CA_LearningAimRef,'') + ' - ' + ISNULL(CA_LearningAimRefTitle,'') FROM vEnrolment WHERE ID = " & EnrolmentID.ToString)
            If CALearningAimRef = " - " Then
                CALearningAimRef = ""
            End If
            ' When both mappings exist, the mapping box shows a warning instead of a mapping, and
            ' the alert image is shown.
            If Len(CALearningAimRef) > 0 And Len(strMapQual) > 0 Then
                txtMapQualification.Text = "The Enrolment is mapped to a WholeQualID (L3VA) and a CA_LearningAim (CA). Remove one of the mappings using the mapping screen."
                ImgAlert.Visible = True
            Else
                ' At most one of the two texts is non-empty here, so the box shows whichever
                ' mapping exists, or nothing. Example: "ABC123 - Some Qualification" & "" gives
                ' the qualification text.
                txtMapQualification.Text = strMapQual & CALearningAimRef
                ImgAlert.Visible = False
            End If
            Dim strName As String = SQLData.GetSingleSQLStringValue("SELECT ISNULL(StudentRef,'') + ' ' + ISNULL(Forenames,'') + ' ' + ISNULL(Surname,'') FROM vEnrolment WHERE ID = " & EnrolmentID.ToString)
            Me.Text = "Enrolment Details - " & strName
            ' The course code is used only in the caption of the course-restriction check box.
            ' btnAssignQualification_Click reads the CourseID again itself.
            Dim courseCode As String = SQLData.GetSingleSQLStringValue("SELECT Course.CourseCode FROM Course INNER JOIN Enrolment ON Course.ID = Enrolment.CourseID WHERE Enrolment.ID = " & EnrolmentID.ToString)
            chkAssignCourse.Text = "Only assign to Course " & courseCode & "?"

            Dim strLearningAimRef As String = SQLData.GetSingleSQLStringValue("SELECT LearningAimRef FROM vEnrolment WHERE ID = " & EnrolmentID.ToString)
            ' These vLearningAim lookups match on LearningAimRef as quoted text, so the ref is
            ' passed through EscapeSqlLiteral to double any single quote inside it.
            Dim strAB As String = SQLData.GetSingleSQLStringValue("SELECT ABAcronym + ' - ' + AB FROM vLearningAim WHERE LearningAimRef = '" & EscapeSqlLiteral(strLearningAimRef) & "'")
            Dim strDC As String = SQLData.GetSingleSQLStringValue("SELECT DC + ' - ' + DCName + ' - ' + DC_Type FROM vLearningAim WHERE LearningAimRef = '" & EscapeSqlLiteral(strLearningAimRef) & "'")
            Dim strSize As String = SQLData.GetSingleSQLStringValue("SELECT CAST(Size AS VARCHAR) + ' - ' + SizeEquivalence FROM vLearningAim WHERE LearningAimRef = '" & EscapeSqlLiteral(strLearningAimRef) & "'")
            Dim strGradeRange As String = SQLData.GetSingleSQLStringValue("SELECT GradeRange FROM vLearningAim WHERE LearningAimRef = '" & EscapeSqlLiteral(strLearningAimRef) & "'")
            Dim strOfqualGradingScale As String = SQLData.GetSingleSQLStringValue("SELECT OfqualGradingScale FROM vEnrolment WHERE vEnrolment.ID =" & EnrolmentID.ToString)
            Dim decOfqualGLH As String = SQLData.GetSingleSQLStringValue("SELECT OfqualGLH FROM vEnrolment WHERE vEnrolment.ID =" & EnrolmentID.ToString)
            Dim decOfqualGSize As String = SQLData.GetSingleSQLStringValue("SELECT OfqualSize FROM vEnrolment WHERE vEnrolment.ID =" & EnrolmentID.ToString)
            txtAB.Text = strAB
            txtDC.Text = strDC
            txtSize.Text = strSize
            txtGradeRange.Text = strGradeRange
            txtOfqualGradeScale.Text = strOfqualGradingScale
            ' GLH and size are joined for display only. Both are kept as strings, so a missing
            ' value shows as an empty side of " - ".
            txtOfqualGLHSize.Text = decOfqualGLH & " - " & decOfqualGSize
            'set the size and DC field class variables from the displayed learning aim
            Dim strSize_Var As String = SQLData.GetSingleSQLStringValue("SELECT CAST(Size AS VARCHAR) FROM vLearningAim WHERE LearningAimRef = '" & EscapeSqlLiteral(strLearningAimRef) & "'")
            ' m_size is reset first, so a blank or non-numeric size (for which the empty Catch
            ' swallows the CDec failure) leaves 0 rather than the previous enrolment's size.
            m_size = 0
            If Len(strSize_Var) > 0 Then 'avoids null variable
                Try
                    m_size = CDec(strSize_Var)
                Catch
                End Try
            End If
            ' m_DC is read on its own, without the name and type text shown in txtDC, so that it
            ' can be compared directly with the DC column in BindCAGrid.
            m_DC = SQLData.GetSingleSQLStringValue("SELECT DC FROM vLearningAim WHERE LearningAimRef = '" & EscapeSqlLiteral(strLearningAimRef) & "'")

        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub
    ''' <summary>
    ''' Rebuilds the qualification list area for one mode. Mode 2 lists the qualifications linked to
    ''' the enrolment's learning aim, mode 1 switches to a free-text search, and mode 3 lists the
    ''' qualifications in the student's L3VAStudent rows. Any other value, such as the initial 0,
    ''' only applies the common reset below.
    ''' </summary>
    Private Sub PrepareGrid(ByVal SearchType As Integer)
        Try
            Dim EnrolmentID As Integer = Enrolment.ExtendedDataGridView1.SelectedRecordID

            ' Common reset for every mode. The grid is shown and the search controls are hidden.
            ' Example: Next pressed before any radio button has been chosen calls PrepareGrid(0),
            ' which leaves the grid visible with whatever it last held.
            ExtendedDataGridView1.Visible = True
            btnSearch.Visible = False
            lblQualificationName.Visible = False
            If EnrolmentID > 0 Then
                Dim LearningAimRef As String = SQLData.GetSingleSQLStringValue("SELECT LearningAimRef FROM vEnrolment WHERE ID = " & EnrolmentID.ToString)
                Dim strAcYr As String = SQLData.GetSingleSQLStringValue("SELECT AcademicYearID FROM vEnrolment WHERE ID = " & EnrolmentID.ToString)
                ' GetSingleSQLIntegerValue returns an Integer that is converted to text here. It
                ' is only used to build the mode 3 filter.
                Dim StudentID As String = SQLData.GetSingleSQLIntegerValue("SELECT StudentID FROM vEnrolment WHERE ID = " & EnrolmentID.ToString)
                ' Mode 2 binds vEnrolment_QualificationLAim and shows the assign controls, since a
                ' list can be picked from straight away.
                If SearchType = 2 Then
                    txtQualification.Visible = False
                    btnSearch.Visible = False

                    Dim ColumnSpec As New DataSourceColumnSpecification
                    ExtendedDataGridView1.DataSource = "vEnrolment_QualificationLAim"
                    ExtendedDataGridView1.ColumnArrayList = ColumnSpec.vEnrolment_QualificationLAimColumnList
                    ' Rows for the enrolment's academic year, and rows with no year for the same
                    ' ref, are both accepted. Example: ref R1 in year Y lists rows with (R1, Y)
                    ' and rows with (R1, NULL), but not rows with (R1, another year).
                    ExtendedDataGridView1.WhereClause = "(LearningAimRef = '" & EscapeSqlLiteral(LearningAimRef) & "' AND AcademicYearID = '" & EscapeSqlLiteral(strAcYr) & "') OR (LearningAimRef = '" & EscapeSqlLiteral(LearningAimRef) & "' AND AcademicYearID IS NULL)"
                    ExtendedDataGridView1.BindGrid()
                    ExtendedDataGridView1.ClearFilter()
                    txtQualification.Visible = False
                    btnSearch.Visible = False
                    lblQualificationName.Visible = True
                    lblQualificationName.Text = "Select one of the Qualifications below:"
                    btnAssignQualification.Visible = True
                    ImgInformationAssign.Visible = True
                    chkAssignCourse.Visible = True
                    lblStudentEnrolment.Visible = True

                End If
                ' Mode 1 hides the grid and the assign controls until btnSearch_Click has bound a
                ' result list.
                If SearchType = 1 Then
                    ExtendedDataGridView1.Visible = False
                    lblStudentEnrolment.Visible = False
                    txtQualification.Text = ""
                    btnAssignQualification.Visible = False
                    chkAssignCourse.Visible = False
                    txtQualification.Visible = True
                    btnSearch.Visible = True
                    lblQualificationName.Text = "Qualification" & Chr(13) & Chr(10) & "Name"
                    lblQualificationName.Visible = True
                    ImgInformationAssign.Visible = False
                    txtQualification.Focus()
                    ' Makes Enter in the search box press btnSearch. Modes 2 and 3 do not reset
                    ' AcceptButton, so it stays on btnSearch after mode 1 has been used once.
                    Me.AcceptButton = btnSearch

                End If
                ' Mode 3 filters vEnrolment_L3VAStudent by the student and reuses the mode 2
                ' column list.
                If SearchType = 3 Then

                    txtQualification.Visible = False
                    btnSearch.Visible = False

                    Dim ColumnSpec As New DataSourceColumnSpecification
                    ExtendedDataGridView1.DataSource = "vEnrolment_L3VAStudent"
                    ExtendedDataGridView1.ColumnArrayList = ColumnSpec.vEnrolment_QualificationLAimColumnList
                    ExtendedDataGridView1.WhereClause = "StudentID = " & StudentID.ToString
                    ExtendedDataGridView1.BindGrid()
                    ExtendedDataGridView1.ClearFilter()
                    txtQualification.Visible = False
                    btnSearch.Visible = False
                    lblQualificationName.Visible = True
                    lblQualificationName.Text = "Select one of the Qualifications below:"
                    btnAssignQualification.Visible = True
                    ImgInformationAssign.Visible = True
                    chkAssignCourse.Visible = True
                    lblStudentEnrolment.Visible = True
                End If
            Else
                ' No selected enrolment (an ID of 0 or less): the qualification group and the
                ' student's enrolment grid are hidden, whatever mode was asked for.
                GroupBox1.Visible = False
                DetailsDataGrid2.Visible = False
            End If
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub
    ''' <summary>
    ''' Re-enables the Enrolment form before closing this form.
    ''' </summary>
    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Try
            Enrolment.Enabled = True
            Me.Close()
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Re-enables the Enrolment form on every close path, including the title bar close button, so
    ''' the parent does not stay disabled.
    ''' </summary>
    Private Sub Enrolment_Details_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        Try
            Enrolment.Enabled = True
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' When the screen holding Main.TabControl1 is the primary screen, this form is kept at least
    ''' 30 pixels from the left and 45 from the top. Example: a drag to (10, 100) is moved back to
    ''' (30, 100). Setting Location raises Move again, but the second pass finds the values already
    ''' in range and changes nothing.
    ''' </summary>
    Private Sub Enrolment_Details_Move(sender As Object, e As EventArgs) Handles Me.Move
        Try
            If System.Windows.Forms.Screen.FromControl(Main.TabControl1).Primary = True Then
                Dim x As Integer = Me.Location.X
                Dim y As Integer = Me.Location.Y
                If x < 30 Then x = 30
                If y < 45 Then y = 45
                Me.Location = New Point(x, y)
            End If
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Moves the parent grid one record back, then repeats the load sequence for the new enrolment.
    ''' PrepareGrid(m_SearchType) is added so that the qualification list keeps its chosen mode.
    ''' </summary>
    Private Sub btnBack_Click(sender As Object, e As EventArgs) Handles btnBack.Click
        Try
            Enrolment.ExtendedDataGridView1.MoveBackRecord(True)
            SelectedRowIndex = Enrolment.ExtendedDataGridView1.SelectedRowIndex 'this allows the previously selected row to be highlighted in the grid 
            BindData()
            PrepareGrid(m_SearchType)
            BindEnrolmentDetailsGrid()
            LoadGrade()
            chkAssignCourse.Checked = False  'reset this so that it isn't persisted to the next record
            BindCAGrid()
            LoadGradeCA()
            SetScope()
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub
    ''' <summary>
    ''' Same sequence as btnBack_Click but one record forward. Any refresh step added to one of the
    ''' two handlers has to be added to the other as well.
    ''' </summary>
    Private Sub btnNext_Click(sender As Object, e As EventArgs) Handles btnNext.Click
        Try
            Enrolment.ExtendedDataGridView1.MoveNextRecord(True)
            SelectedRowIndex = Enrolment.ExtendedDataGridView1.SelectedRowIndex 'this allows the previously selected row to be highlighted in the grid 
            BindData()
            PrepareGrid(m_SearchType)
            BindEnrolmentDetailsGrid()
            LoadGrade()
            chkAssignCourse.Checked = False  'reset this so that it isn't persisted to the next record
            BindCAGrid()
            LoadGradeCA()
            SetScope()
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub
    ''' <summary>
    ''' Maps the enrolment's learning aim to the CA learning aim selected in ExtendedDataGridView2.
    ''' The mapping is written to CA_LearningAimMappingCollege, and two stored procedures then apply
    ''' it to enrolments and to their grades. The mapping is keyed by learning aim, so per the
    ''' prompt it affects every enrolment with that aim and not only the displayed one.
    ''' </summary>
    Private Sub btnAssignCALearningAim_Click(sender As Object, e As EventArgs) Handles btnAssignCALearningAim.Click
        Try
            Dim CA_SelectedRecordID As Integer = ExtendedDataGridView2.SelectedRecordID
            Dim CA_LearningAimRef As String = SQLData.GetSingleSQLStringValue("SELECT LearningAimRef FROM vLearningAim_CA_National WHERE ID = " & CA_SelectedRecordID.ToString)
            Dim EnrolmentID As Integer = Enrolment.ExtendedDataGridView1.SelectedRecordID
            Dim LearningAimRef As String = SQLData.GetSingleSQLStringValue("SELECT LearningAimRef FROM vEnrolment WHERE ID = " & EnrolmentID.ToString)
            Dim AcYrID As String = SQLData.GetSingleSQLStringValue("SELECT AcademicYearID FROM vEnrolment WHERE ID = " & EnrolmentID.ToString)
            ' SelectedRecordID is 0 or less when no CA row is selected. In that case the lookup
            ' above returns nothing useful and the user is asked to select a row.
            If CA_SelectedRecordID > 0 Then 'Checks that a record is selected
                Dim DBConnectionClass As New DBConnectionString
                Dim MyConnection As String = DBConnectionClass.DatabaseConnectionString
                Dim response As MsgBoxResult = MsgBox("Do you wish to update all Enrolment records to be associated with the CA Learning Aim:  " & Chr(13) & Chr(10) & CA_LearningAimRef & "?", MsgBoxStyle.YesNo + MsgBoxStyle.Question, "Map CA Learning Aim?")
                ' The mapping is written only after a Yes answer and only if DBConnectionString
                ' reports a working connection. A No answer, or a failed connection, does nothing.
                If response = MsgBoxResult.Yes AndAlso DBConnectionClass.ConnectionOK Then    ' User clicked Yes. 'Then maps the CA_LearningAim to the enrolment record and updates the grade
                    Try
                        Using MySQLconnection As New SqlClient.SqlConnection(MyConnection)
                            Dim MySQLcommand As SqlCommand = New SqlCommand("", MySQLconnection)
                            ' If a college mapping row already exists for this learning aim, the
                            ' lookup returns the same ref and the row is updated in place.
                            ' Otherwise a new row is inserted.
                            Dim strMap As String = SQLData.GetSingleSQLStringValue("SELECT LearningAimRef FROM CA_LearningAimMappingCollege WHERE LearningAimRef = '" & EscapeSqlLiteral(LearningAimRef) & "'")
                            If strMap = LearningAimRef.ToString Then
                                MySQLcommand = New SqlCommand("UPDATE CA_LearningAimMappingCollege SET CA_LearningAimRef = @CA_LearningAimRef, CreatedBy = @CreatedBy, CreatedDate = GetDate() WHERE LearningAimRef = @LearningAimRef", MySQLconnection)
                            Else
                                ' The NOT EXISTS clause stops a second identical (CA ref, learning
                                ' aim) row from being inserted if one appears between the lookup
                                ' and this statement.
                                MySQLcommand = New SqlCommand("INSERT CA_LearningAimMappingCollege (CA_LearningAimRef, LearningAimRef, CreatedBy, CreatedDate) SELECT @CA_LearningAimRef, @LearningAimRef, @CreatedBy, GetDate() WHERE NOT EXISTS (SELECT ID FROM CA_LearningAimMappingCollege WHERE CA_LearningAimRef = @CA_LearningAimRef AND LearningAimRef = @LearningAimRef)", MySQLconnection)
                            End If
                            Using MySQLcommand
                                With MySQLcommand
                                    .Parameters.Add("@CA_LearningAimRef", SqlDbType.VarChar)
                                    .Parameters("@CA_LearningAimRef").Value = CA_LearningAimRef
                                    .Parameters.Add("@LearningAimRef", SqlDbType.VarChar)
                                    .Parameters("@LearningAimRef").Value = LearningAimRef
                                    .Parameters.Add("@CreatedBy", SqlDbType.VarChar)
                                    .Parameters("@CreatedBy").Value = GlobalVariables.SystemUserName
                                    .CommandType = CommandType.Text
                                    MySQLconnection.Open()        'OneGrade - updates the CA_LearningAimRef on the CA_LearningAimMapping table
                                    MySQLcommand.ExecuteNonQuery()
                                    MySQLconnection.Close()
                                End With
                            End Using
                        End Using
                        ' The second procedure runs only if the first returned an empty error
                        ' string. A non-empty string from either is shown, and the success refresh
                        ' is skipped.
                        Dim strError As String = EnrolmentMapping.Run_sp_MapEnrolmentWithCA_LearningAim(AcYrID) 'This calls the procedure that maps based on the CA_LearningAimRef and AcademicYearID
                        'NOTE - PROCEDURE UPDATES GRADE USING sp_MapEnrolmentGrade_forCA_LearningAimRef
                        If Len(strError) = 0 Then
                            strError = EnrolmentMapping.Run_sp_MapEnrolmentGrade_forCA_LearningAimRef(CA_LearningAimRef)
                        End If
                        If Len(strError) > 0 Then
                            ErrMsgbox.Show(strError, strError)
                        Else
                            TimerDisplay.Interval = 12000
                            lblSaveInfoCA.Text = "CA LearningAimRef Assigned Successfully"
                            lblSaveInfoCA.Visible = True
                            TimerDisplay.Enabled = True
                            ' The parent grid is refreshed and its position restored before this
                            ' form rebinds, because BindData and the other loaders read the
                            ' parent's SelectedRecordID, which may now point to a different
                            ' enrolment.
                            SelectedRowIndex = Enrolment.ExtendedDataGridView1.SelectedRowIndex
                            Enrolment.ExtendedDataGridView1.RefreshGrid()
                            Enrolment.ExtendedDataGridView1.SelectRowIndexAfterDelete(SelectedRowIndex)
                            BindData()
                            PrepareGrid(m_SearchType)
                            BindEnrolmentDetailsGrid()
                            LoadGradeCA()
                            BindCAGrid()
                            ' If the refreshed parent grid has no rows left, there is no enrolment
                            ' to show. The editing areas and navigation buttons are disabled so
                            ' that nothing acts on a missing selection.
                            If Enrolment.ExtendedDataGridView1.RowCount = 0 Then
                                GroupBoxCA.Enabled = False
                                GroupBox1.Enabled = False
                                Panel1.Enabled = False
                                btnNext.Enabled = False
                                btnBack.Enabled = False
                            End If
                        End If
                    Catch ex As Exception
                        ErrMsgbox.Show(ex.Message, ex.StackTrace)
                    Finally
                        ' Only the local reference is released. The connection itself was closed
                        ' and disposed by the Using blocks.
                        DBConnectionClass = Nothing
                    End Try

                End If
            Else
                ' Reached when no CA learning aim row is selected in the list.
                MsgBox("Please Select a CA Learning Aim to map to the enrolment Learning Aim.")
            End If
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub
    ''' <summary>
    ''' Fills the CA grade list. The CA qualification type is looked up first through the
    ''' enrolment's mapped CA learning aim, and then through its own learning aim. The grades of
    ''' that type are listed in GradeNo order, and the current and original grades are shown beside
    ''' them.
    ''' </summary>
    Private Sub LoadGradeCA()
        Try 'to populate the combo box with the Grades for the Qualification mapped to the CA LearningAim
            Dim EnrolmentID As Integer = Enrolment.ExtendedDataGridView1.SelectedRecordID
            Dim mappedLearningAim As String = SQLData.GetSingleSQLStringValue("SELECT CA_LearningAimRef FROM Enrolment WHERE ID = " & EnrolmentID.ToString)
            'The next line looks for a grade list from a mapped Learningaim
            Dim CA_QualTypeID As Integer = SQLData.GetSingleSQLIntegerValue("SELECT CA_QualTypeID FROM CA_LearningAimQualType WHERE LearningAimRef = '" & EscapeSqlLiteral(mappedLearningAim) & "'")
            ' GetSingleSQLIntegerValue gives 0 when the mapped ref has no qualification type (or
            ' there is no mapped ref), so 0 is the signal to try the enrolment's own learning aim
            ' in vLearningAimCA.
            If CA_QualTypeID = 0 Then
                'if there isn't a mapped Learningaim, the next line looks for a grade list from a matched learning aim
                Dim ownLearningAim As String = SQLData.GetSingleSQLStringValue("SELECT LearningAimRef FROM vEnrolment WHERE ID = " & EnrolmentID.ToString)
                CA_QualTypeID = SQLData.GetSingleSQLIntegerValue("SELECT CA_QualTypeID FROM vLearningAimCA WHERE LearningAimRef = '" & EscapeSqlLiteral(ownLearningAim) & "'")
            End If
            Dim ColumnSpec As New DataSourceColumnSpecification
            DetailsDataGrid1.DataSource = "vCA_QualTypeGrade"
            DetailsDataGrid1.ColumnArrayList = ColumnSpec.vCA_QualTypeGradeColumnList
            ' Filters vCA_QualTypeGrade on the type ID that was found, which is 0 when neither
            ' lookup matched.
            DetailsDataGrid1.WhereClause = "ID = " & CA_QualTypeID
            DetailsDataGrid1.DefaultSortOrder = "GradeNo ASC"
            DetailsDataGrid1.BindGrid()
            Dim EnrolmentGrade As String = SQLData.GetSingleSQLStringValue("SELECT Grade FROM Enrolment WHERE ID = " & EnrolmentID.ToString)
            txtEnrolmentGradeCA.Text = EnrolmentGrade
            Dim OriginalGrade As String = SQLData.GetSingleSQLStringValue("SELECT OriginalGrade FROM Enrolment WHERE ID = " & EnrolmentID.ToString)
            txtOriginalEnrolmentGradeCA.Text = OriginalGrade 'the OriginalGrade field holds the 'final grade' from the DfE DataReturn
            ' The CA grade assign button is shown only when there is at least one grade to pick.
            ' SetScope can still change this afterwards.
            If DetailsDataGrid1.RowCount() > 0 Then 'hides button if there are no grades
                btnAssignGradeCA.Visible = True
            Else : btnAssignGradeCA.Visible = False
            End If
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Records that the enrolment's original grade maps to the grade selected in DetailsDataGrid1
    ''' for its CA learning aim. The mapping is stored in CA_LearningAimEnrolmentGradeMapping, keyed
    ''' by (CA_LearningAimRef, OriginalGrade), and the CA grade procedure then applies it.
    ''' </summary>
    Private Sub btnAssignGradeCA_Click(sender As Object, e As EventArgs) Handles btnAssignGradeCA.Click
        Try
            ' The new grade is taken from the selected row of the CA grade list, so a row has to
            ' be selected before the button is pressed.
            Dim strNewGrade As String = DetailsDataGrid1.GetValue(DetailsDataGrid1.SelectedRowIndex, "Grade")
            Dim EnrolmentID As Integer = Enrolment.ExtendedDataGridView1.SelectedRecordID
            Dim CA_LearningAimRef As String = SQLData.GetSingleSQLStringValue("SELECT CA_LearningAimRef FROM Enrolment WHERE ID = " & EnrolmentID.ToString)
            ' Without a mapped CA learning aim there is no key for the grade mapping, so the
            ' handler returns without telling the user.
            If CA_LearningAimRef = "" Then 'there is no mapped LearningAimRef so don't update the grade mapping
                Exit Sub
            End If
            Dim strOldGrade As String = SQLData.GetSingleSQLStringValue("SELECT OriginalGrade FROM Enrolment WHERE ID = " & EnrolmentID.ToString) 'old grade is the final grade provided on the Dataimport
            ' Without an original grade there is nothing to map from, so the handler also returns
            ' silently here.
            If strOldGrade = "" Then 'there is no OriginalGrade so don't update the grade mapping
                Exit Sub
            End If
            Dim DBConnectionClass As New DBConnectionString
            Dim MyConnection As String = DBConnectionClass.DatabaseConnectionString
            Dim response As MsgBoxResult = MsgBox("Do you wish to Map the Original Grade: " & strOldGrade & " to the Selected Grade: " & strNewGrade & " for all Enrolment records with this Mapped Learning Aim: '" & CA_LearningAimRef & "' ?", MsgBoxStyle.YesNo + MsgBoxStyle.Question, "Map Enrolment grades?")

            ' The IsNullOrWhiteSpace test repeats the earlier check, so a ref made only of spaces
            ' also skips the write.
            If response = MsgBoxResult.Yes AndAlso DBConnectionClass.ConnectionOK And Not String.IsNullOrWhiteSpace(CA_LearningAimRef) Then    ' User clicked Yes. 'Then Records reason for reassign and then Opens DB connection

                Dim nouptext As String = ""

                ' Checks for an existing mapping for the same ref and original grade. If there is
                ' one, the insert below adds nothing, and the user is told that the grade is
                ' already mapped instead of seeing the success text.
                Dim intNewGradeID As Integer = SQLData.GetSingleSQLIntegerValue("SELECT ID FROM CA_LearningAimEnrolmentGradeMapping WHERE CA_LearningAimRef = '" & EscapeSqlLiteral(CA_LearningAimRef) & "' AND OriginalGrade = '" & EscapeSqlLiteral(strOldGrade) & "'")
                If intNewGradeID > 0 Then
                    nouptext = "Grade is already mapped for the CA Learning Aim." & Chr(13) & Chr(10) & "See the Enrol Grade Mapping screen (CA)."

                End If
                Try
                    'New code added to trigger same stored procedure as used in the nightly batch update
                    Using MySQLconnection As New SqlClient.SqlConnection(MyConnection)
                        ' Example: the first mapping of original grade X to Y for a ref inserts
                        ' (ref, X, Y). A later attempt to map X to Z for the same ref inserts
                        ' nothing, because the pair (ref, X) already exists.
                        Using MySQLcommand As New SqlCommand("INSERT CA_LearningAimEnrolmentGradeMapping(CA_LearningAimRef, OriginalGrade, NewGrade) SELECT @CA_LearningAimRef, @OriginalGrade, @NewGrade WHERE NOT EXISTS (SELECT ID FROM CA_LearningAimEnrolmentGradeMapping WHERE CA_LearningAimRef = @CA_LearningAimRef AND OriginalGrade = @OriginalGrade) ", MySQLconnection)
                            With MySQLcommand
                                .Parameters.Add("@NewGrade", SqlDbType.VarChar)
                                .Parameters("@NewGrade").Value = strNewGrade
                                .Parameters.Add("@OriginalGrade", SqlDbType.VarChar)
                                .Parameters("@OriginalGrade").Value = strOldGrade
                                .Parameters.Add("@CA_LearningAimRef", SqlDbType.VarChar)
                                .Parameters("@CA_LearningAimRef").Value = CA_LearningAimRef
                                .CommandType = CommandType.Text
                                MySQLconnection.Open()        'OneGrade - updates the Grade mapping tables
                                MySQLcommand.ExecuteNonQuery()
                                MySQLconnection.Close()
                            End With
                        End Using
                    End Using
                    ' The procedure runs whether or not a row was inserted, so enrolments are
                    ' brought into line with whatever mapping is stored.
                    Dim strError As String = EnrolmentMapping.Run_sp_MapEnrolmentGrade_forCA_LearningAimRef(CA_LearningAimRef) 'This calls the procedure that maps based on the CA_LearningAimRef
                    If Len(strError) > 0 Then
                        ErrMsgbox.Show(strError, strError)
                    Else
                        TimerDisplay.Interval = 12000
                        ' The "already mapped" text replaces the success text but is shown in the
                        ' same timed label.
                        If Len(nouptext) > 0 Then
                            lblSaveInfoGradeCA.Text = nouptext
                        Else : lblSaveInfoGradeCA.Text = "Grade Updated Successfully"
                        End If
                        lblSaveInfoGradeCA.Visible = True
                        TimerDisplay.Enabled = True
                        SelectedRowIndex = Enrolment.ExtendedDataGridView1.SelectedRowIndex
                        Enrolment.ExtendedDataGridView1.RefreshGrid()
                        Enrolment.ExtendedDataGridView1.SelectRowIndexAfterDelete(SelectedRowIndex)
                        BindData()
                        PrepareGrid(m_SearchType)
                        BindEnrolmentDetailsGrid()
                        LoadGradeCA()
                        LoadGrade()
                        chkAssignCourse.Checked = False
                        ' When the parent grid is empty, Panel2 and GroupBoxCA are disabled along
                        ' with the other controls.
                        If Enrolment.ExtendedDataGridView1.RowCount = 0 Then
                            GroupBox1.Enabled = False
                            GroupBoxCA.Enabled = False
                            Panel1.Enabled = False
                            Panel2.Enabled = False
                            btnNext.Enabled = False
                            btnBack.Enabled = False
                        End If
                    End If
                Catch ex As Exception
                    ErrMsgbox.Show(ex.Message, ex.StackTrace)
                Finally
                    DBConnectionClass = Nothing
                End Try
            End If
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub
    ''' <summary>
    ''' Binds the whole qualification lookup view to the search box text, matched anywhere in
    ''' QualificationDescription. A blank box leaves the where clause empty.
    ''' </summary>
    Private Sub btnSearch_Click(sender As Object, e As EventArgs) Handles btnSearch.Click
        Try
            Dim SearchQual As String = ""
            ' Single quotes in the typed text are doubled so that they stay inside the LIKE
            ' literal. Example: a'b becomes '%a''b%'.
            If Not String.IsNullOrWhiteSpace(txtQualification.Text) Then SearchQual += "QualificationDescription LIKE '%" & txtQualification.Text.Replace("'", "''") & "%' "
            Dim ColumnSpec As New DataSourceColumnSpecification
            ExtendedDataGridView1.DataSource = "vQualificationLookup_EnrolSearch"
            ExtendedDataGridView1.ColumnArrayList = ColumnSpec.vQualificationLookup_EnrolmentDetailsColumnList
            ExtendedDataGridView1.WhereClause = SearchQual
            ExtendedDataGridView1.BindGrid()
            ExtendedDataGridView1.ClearFilter()
            ExtendedDataGridView1.Visible = True
            lblStudentEnrolment.Visible = True
            btnAssignQualification.Visible = True
            chkAssignCourse.Visible = True
            ImgInformationAssign.Visible = True
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub
    ''' <summary>
    ''' Maps the enrolment's learning aim, or the pair of learning aim and course when
    ''' chkAssignCourse is ticked, to the qualification selected in ExtendedDataGridView1. It writes
    ''' to the college-level or course-level mapping table and then runs the qualification mapping
    ''' and grade procedures for the enrolment's academic year.
    ''' </summary>
    Private Sub btnAssignQualification_Click(sender As Object, e As EventArgs) Handles btnAssignQualification.Click
        Try
            Dim QualificationID As Integer = ExtendedDataGridView1.SelectedRecordID
            Dim EnrolmentID As Integer = Enrolment.ExtendedDataGridView1.SelectedRecordID
            Dim QualificationName As String = SQLData.GetSingleSQLStringValue("SELECT QualificationDescription FROM QualificationLookup WHERE ID = " & QualificationID.ToString)
            Dim courseCode As String = SQLData.GetSingleSQLStringValue("SELECT Course.CourseCode FROM Course INNER JOIN Enrolment ON Course.ID = Enrolment.CourseID WHERE Enrolment.ID = " & EnrolmentID.ToString)
            Dim LearningAimRef As String = SQLData.GetSingleSQLStringValue("SELECT LearningAimRef FROM vEnrolment WHERE ID = " & EnrolmentID.ToString)
            Dim strAcYr As String = SQLData.GetSingleSQLStringValue("SELECT AcademicYearID FROM vEnrolment WHERE ID = " & EnrolmentID.ToString)
            Dim CourseID As Integer = 0
            If chkAssignCourse.Checked Then
                ' CourseID stays 0 unless the course check box is ticked. The course-level
                ' statements below need both the tick and a non-zero CourseID.
                CourseID = SQLData.GetSingleSQLIntegerValue("SELECT CourseID FROM Enrolment WHERE Enrolment.ID = " & EnrolmentID.ToString)
            End If
            Try
                ' The enrolment's current QualificationID is saved for RecordAudit before anything
                ' changes. A lookup failure is ignored and leaves the previous value.
                m_OldID = SQLData.GetSingleSQLStringValue("SELECT QualificationID FROM Enrolment WHERE ID = " & EnrolmentID.ToString)
            Catch ex As Exception
            End Try

            Dim extMsgBox As String = ""
            If chkAssignCourse.Checked And CourseID > 0 Then
                extMsgBox = Chr(13) & Chr(10) & " and Course: " & courseCode
            End If
            ' A non-empty mappedQualID means that a college mapping already exists at the chosen
            ' level (learning aim only, or learning aim with course). It decides UPDATE versus
            ' INSERT below.
            Dim mappedQualID As String = ""
            If Not chkAssignCourse.Checked Then
                mappedQualID = SQLData.GetSingleSQLStringValue("SELECT WholeQualID FROM QualificationLookup QL INNER JOIN QualificationLearningAimCollege QLAC ON QL.ID = QLAC.QualificationID AND QLAC.LearningAimRef = '" & EscapeSqlLiteral(LearningAimRef) & "'")
            Else
                mappedQualID = SQLData.GetSingleSQLStringValue("SELECT WholeQualID FROM QualificationLookup QL INNER JOIN QualificationLearningAimCourseCollege QLACC ON QL.ID = QLACC.QualificationID AND QLACC.LearningAimRef = '" & EscapeSqlLiteral(LearningAimRef) & "' AND QLACC.CourseID = " & CourseID.ToString)
            End If
            ' A SelectedRecordID of 0 or less means that no qualification row is selected.
            If QualificationID > 0 Then 'Checks that a record is selected
                Dim DBConnectionClass As New DBConnectionString
                Dim MyConnection As String = DBConnectionClass.DatabaseConnectionString
                Dim response As MsgBoxResult = MsgBox("Do you wish to update all Enrolment records to be associated with the Qualification:  " & Chr(13) & Chr(10) & QualificationName & extMsgBox & "?", MsgBoxStyle.YesNo + MsgBoxStyle.Question, "Map WholeQualID?")
                If response = MsgBoxResult.Yes AndAlso DBConnectionClass.ConnectionOK Then    ' User clicked Yes. 'Then Records reason for reassign and then Opens DB connection
                    Try 'assigns the Qualification to the appropriate learningaim to the Enrolment
                        Dim noupdatemsg As String = ""
                        ' For learning-aim-only mapping, an imported row in
                        ' QualificationLearningAim makes the INSERT below add nothing. The user is
                        ' told why, instead of seeing the success text.
                        If Not chkAssignCourse.Checked Then
                            Dim intReturn As Integer = SQLData.GetSingleSQLIntegerValue("SELECT QualificationID FROM QualificationLearningAim WHERE LearningAimRef = '" & EscapeSqlLiteral(LearningAimRef) & "'")
                            If intReturn > 0 Then 'there is an imported mapped qual - no record will be added to the DB
                                noupdatemsg = "The LearningAim is already mapped. (See the Qualification-LearningAim Mapping screen) " & Chr(13) & Chr(10) & "If all mappings are DfE only, then Map the Qualification (WholeQualID) AND the Course (tick the checkbox alongside the Assign button)."
                            End If
                        End If

                        'OneGrade - Both bit to determine if visible and bit for update
                        Using MySQLconnection As New SqlClient.SqlConnection(MyConnection)
                            Dim MySQLcommand As SqlCommand = New SqlCommand("", MySQLconnection)
                            ' Four statements are possible: update or insert, at course level or
                            ' at learning aim level. Each UPDATE replaces the qualification on the
                            ' existing mapping. Each INSERT adds a row only when none exists for
                            ' its key.
                            If chkAssignCourse.Checked And CourseID > 0 Then 'checks that the course level mapping exists
                                If Len(mappedQualID) > 0 Then
                                    MySQLcommand = New SqlCommand("UPDATE QualificationLearningAimCourseCollege SET QualificationID = @QualificationID, CreatedBy = @CreatedBy, CreatedDate = GetDate() WHERE LearningAimRef = @LearningAimRef AND CourseID = @CourseID", MySQLconnection)
                                Else
                                    MySQLcommand = New SqlCommand("INSERT QualificationLearningAimCourseCollege(QualificationID, LearningAimRef, CourseID, CreatedBy, CreatedDate) SELECT @QualificationID, @LearningAimRef, @CourseID, @CreatedBy, GetDate() WHERE NOT EXISTS (SELECT ID FROM QualificationLearningAimCourseCollege WHERE LearningAimRef = @LearningAimRef AND CourseID = @CourseID) ", MySQLconnection)
                                End If
                            Else
                                If Len(mappedQualID) > 0 Then
                                    MySQLcommand = New SqlCommand("UPDATE QualificationLearningAimCollege SET QualificationID = @QualificationID, CreatedBy = @CreatedBy, CreatedDate = GetDate() WHERE LearningAimRef = @LearningAimRef", MySQLconnection)
                                Else
                                    ' Besides the duplicate check, this insert is also skipped
                                    ' when the learning aim already has an imported mapping in
                                    ' QualificationLearningAim. This matches the noupdatemsg test
                                    ' above.
                                    MySQLcommand = New SqlCommand("INSERT QualificationLearningAimCollege(QualificationID, LearningAimRef, CreatedBy, CreatedDate) SELECT @QualificationID, @LearningAimRef, @CreatedBy, GetDate() WHERE NOT EXISTS (SELECT ID FROM QualificationLearningAimCollege WHERE QualificationID = @QualificationID AND LearningAimRef = @LearningAimRef) AND NOT EXISTS (SELECT ID FROM QualificationLearningAim WHERE LearningAimRef = @LearningAimRef) ", MySQLconnection)
                                End If
                            End If
                            Using MySQLcommand
                                With MySQLcommand
                                    .Parameters.Add("@QualificationID", SqlDbType.Int)
                                    .Parameters("@QualificationID").Value = QualificationID
                                    .Parameters.Add("@LearningAimRef", SqlDbType.VarChar)
                                    .Parameters("@LearningAimRef").Value = LearningAimRef
                                    ' @CourseID is added only when the course-level statement was
                                    ' chosen, using the same condition, so the parameters always
                                    ' match the placeholders in the SQL text.
                                    If chkAssignCourse.Checked And CourseID > 0 Then 'checks that the course level mapping exists
                                        .Parameters.Add("@CourseID", SqlDbType.Int)
                                        .Parameters("@CourseID").Value = CourseID
                                    End If
                                    .Parameters.Add("@CreatedBy", SqlDbType.VarChar)
                                    .Parameters("@CreatedBy").Value = GlobalVariables.SystemUserName
                                    .CommandType = CommandType.Text
                                    MySQLconnection.Open()        'OneGrade - updates the QualificationID on the Enrolment table
                                    MySQLcommand.ExecuteNonQuery()
                                    MySQLconnection.Close()
                                End With
                            End Using
                        End Using
                        ' The grade procedure for the qualification runs only if the mapping
                        ' procedure returned no error text.
                        Dim strError As String = EnrolmentMapping.Run_sp_MapEnrolmentWithQualID(strAcYr) 'This calls the procedure that maps based on the QualificationID, CourseCode and AcademicYearID
                        ' NOTE - this procedure calls sp_MapEnrolmentGrade_forQualIdAndCourseCode so don't need to call that auto grade mapping function here
                        If Len(strError) = 0 Then
                            strError = EnrolmentMapping.Run_sp_MapEnrolmentGrade_forQualID(QualificationID)
                        End If
                        If Len(strError) > 0 Then
                            ErrMsgbox.Show(strError, strError)
                        Else
                            ' When the mapping was already imported, an information box is shown
                            ' in place of the timed label, and the form is not refreshed.
                            If Len(noupdatemsg) > 0 Then
                                MessageBox.Show(noupdatemsg, "OneGrade", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Else
                                'lblSaveInfo is the text displayed to confirm the record assignment or update
                                TimerDisplay.Interval = 12000
                                lblSaveInfo.Text = "Qualification Assigned Successfully"
                                lblSaveInfo.Visible = True
                                TimerDisplay.Enabled = True
                                ' selects the next record in the grid so that refreshing the grid after the update causes the replaced record to disappear
                                SelectedRowIndex = Enrolment.ExtendedDataGridView1.SelectedRowIndex
                                Enrolment.ExtendedDataGridView1.RefreshGrid()
                                Enrolment.ExtendedDataGridView1.SelectRowIndexAfterDelete(SelectedRowIndex)
                                BindData()
                                PrepareGrid(m_SearchType)
                                BindEnrolmentDetailsGrid()
                                LoadGrade()
                                chkAssignCourse.Checked = False
                                ' When the parent grid has no rows left, all editing panels and
                                ' the navigation buttons are disabled.
                                If Enrolment.ExtendedDataGridView1.RowCount = 0 Then
                                    GroupBox1.Enabled = False
                                    GroupBoxCA.Enabled = False
                                    Panel1.Enabled = False
                                    Panel2.Enabled = False
                                    btnNext.Enabled = False
                                    btnBack.Enabled = False
                                End If
                            End If
                        End If
                    Catch ex As Exception
                        ErrMsgbox.Show(ex.Message, ex.StackTrace)
                    Finally
                        DBConnectionClass = Nothing
                    End Try
                End If
            Else
                MsgBox("Please Select a Qualification to map to the enrolment Learning Aim.")
            End If
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Help text for the three list modes chosen with the radio buttons.
    ''' </summary>
    Private Sub ImgInformation_Click(sender As Object, e As EventArgs) Handles ImgInformation.Click
        Try
            MsgBox("Show Mapped Qualifications:" & Chr(13) & Chr(10) & "A list of the Qualifications related to the Learning Aim Ref supplied by the DfE." & Chr(13) & Chr(10) & Chr(13) & Chr(10) & "Show L3VA Quals for Student:" & Chr(13) & Chr(10) & "A list of the Qualifications that appear in the imported L3VAStudent data for the Student." & Chr(13) & Chr(10) & Chr(13) & Chr(10) & "Show All:" & Chr(13) & Chr(10) & "Search the entire list of available Qualifications.  Search the title by using a keyword (no wildcard (*) necessary).", MsgBoxStyle.Information, GlobalVariables.ApplicationName)
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub
    ''' <summary>
    ''' Help text for the assign qualification button and the course check box.
    ''' </summary>
    Private Sub ImgInformationAssign_Click(sender As Object, e As EventArgs) Handles ImgInformationAssign.Click
        Try
            MsgBox("Assign Qualification button:" & Chr(13) & Chr(10) & "When a Qualification is selected from the list above, press the button to assign the Qualification to the Learning Aim." & Chr(13) & Chr(10) & Chr(13) & Chr(10) & "Note that all enrolments with the Learning Aim will be updated with the Qualification selected." & Chr(13) & Chr(10) & "All mapped Learning Aims are displayed on the Qualification - Learning Aim Mapping screen." & Chr(13) & Chr(10) & "A Learning Aim may only be mapped to a single Qualification." & Chr(13) & Chr(10) & "A mapped Qualification will overwrite the DfE Qualification mappings." & Chr(13) & Chr(10) & "You may map Qualifications to combinations of Learning Aims and Course Codes" & Chr(13) & Chr(10) & "These are displayed on the Qualification - Learning Aim Mapping screen." & Chr(13) & Chr(10) & "A Learning Aim plus Course may only be mapped to a single Qualification.", MsgBoxStyle.Information, GlobalVariables.ApplicationName)
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' One-shot timer shared by all four save labels. Each success path sets a 12000 ms interval
    ''' (12 seconds) and enables it.
    ''' </summary>
    Friend WithEvents TimerDisplay As New Timer

    ''' <summary>
    ''' Disables itself on the first tick so it fires once, then hides every save label, whichever
    ''' of them was shown.
    ''' </summary>
    Private Sub TimerDisplay_Tick(sender As Object, e As EventArgs) Handles TimerDisplay.Tick
        Try
            TimerDisplay.Enabled = False
            lblSaveInfo.Visible = False
            lblSaveInfoCA.Visible = False
            lblSaveInfoGrade.Visible = False
            lblSaveInfoGradeCA.Visible = False
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Writes an audit entry for a change of QualificationID on the current enrolment. The old ID
    ''' comes from m_OldID and the new ID from the selected qualification, and the WholeQualID of
    ''' each is looked up for display. Any exception is swallowed, so a failed audit write never
    ''' interrupts the user.
    ''' </summary>
    Private Sub RecordAudit()
        Try
            Dim QualificationID As Integer = ExtendedDataGridView1.SelectedRecordID
            Dim EnrolmentID As Integer = Enrolment.ExtendedDataGridView1.SelectedRecordID
            Dim EnrolmentName As String = SQLData.GetSingleSQLStringValue("SELECT ISNULL(AcademicYearID,'') + ', ' + ISNULL(LearningAimRef,'') + ' - ' + ISNULL(LearningAimRefTitle,'') + ' - ' + ISNULL(CAST(StartDate AS VARCHAR(12)),'') FROM vEnrolment WHERE ID = " & EnrolmentID.ToString)
            Dim StudentName As String = SQLData.GetSingleSQLStringValue("SELECT ISNULL(StudentRef,'') + ', ' + ISNULL(Forenames,'') + ' ' + ISNULL(Surname,'') FROM vEnrolment WHERE ID = " & EnrolmentID.ToString)
            Dim NewQual As String = ""
            ' An Integer's ToString always gives digits, so NewQual always comes from the lookup,
            ' including for ID 0.
            If String.IsNullOrWhiteSpace(QualificationID.ToString) Then
                NewQual = ""
            Else
                NewQual = SQLData.GetSingleSQLStringValue("SELECT WholeQualID FROM QualificationLookup WHERE ID = " & QualificationID.ToString)
            End If
            Dim OldQual As String = ""
            If String.IsNullOrWhiteSpace(m_OldID.ToString) Then
                OldQual = ""
            Else
                OldQual = SQLData.GetSingleSQLStringValue("SELECT WholeQualID FROM QualificationLookup WHERE ID = " & m_OldID.ToString)
            End If
            ' The raw IDs and their WholeQualID texts are both passed, along with the student and
            ' enrolment description built above.
            AuditTrail.WriteToAuditTrail("UPDATE", "Enrolment", EnrolmentID, StudentName & " " & EnrolmentName, "QualificationID", m_OldID.ToString, QualificationID.ToString, OldQual, NewQual)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Fills the qualification grade list for the enrolment's QualificationID in GradeNo order and
    ''' shows the current and original grades. It has no Try, so a failure raises to the caller.
    ''' </summary>
    Private Sub LoadGrade()
        Dim EnrolmentID As Integer = Enrolment.ExtendedDataGridView1.SelectedRecordID
        Dim QualificationID As Integer = SQLData.GetSingleSQLIntegerValue("SELECT QualificationID FROM Enrolment WHERE ID = " & EnrolmentID.ToString)
        Dim ColumnSpec As New DataSourceColumnSpecification
        DetailsDataGrid4.DataSource = "vQualificationGrade"
        DetailsDataGrid4.ColumnArrayList = ColumnSpec.vQualificationGradeColumnList
        ' An enrolment with no qualification gives 0 here, and the filter becomes "ID = 0".
        DetailsDataGrid4.WhereClause = "ID = " & QualificationID
        DetailsDataGrid4.DefaultSortOrder = "GradeNo ASC"
        DetailsDataGrid4.BindGrid()
        Dim EnrolmentGrade As String = SQLData.GetSingleSQLStringValue("SELECT Grade FROM Enrolment WHERE ID = " & EnrolmentID.ToString)
        txtEnrolmentGrade.Text = EnrolmentGrade
        Dim OriginalGrade As String = SQLData.GetSingleSQLStringValue("SELECT OriginalGrade FROM Enrolment WHERE ID = " & EnrolmentID.ToString)
        txtOriginalEnrolmentGrade.Text = OriginalGrade
        ' The grade assign button is shown only when grades were listed. SetScope may change this
        ' afterwards during load and navigation.
        If DetailsDataGrid4.RowCount() > 0 Then
            btnAssignGrade.Visible = True
        Else : btnAssignGrade.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Records that the enrolment's original grade maps to the grade selected in DetailsDataGrid4
    ''' for its qualification. The mapping is stored in QualificationEnrolmentGradeMapping, keyed by
    ''' (QualificationID, OriginalGrade), and the grade procedure for that qualification is then
    ''' run.
    ''' </summary>
    Private Sub btnAssignGrade_Click(sender As Object, e As EventArgs) Handles btnAssignGrade.Click
        Try
            Dim NewGrade As String = DetailsDataGrid4.GetValue(DetailsDataGrid4.SelectedRowIndex, "Grade")
            Dim EnrolmentID As Integer = Enrolment.ExtendedDataGridView1.SelectedRecordID
            Dim WholeQualID As String = SQLData.GetSingleSQLStringValue("SELECT WholeQualID FROM vEnrolment WHERE ID = " & EnrolmentID.ToString)
            ' Without a WholeQualID there is no qualification to key the grade mapping on, so the
            ' handler returns silently.
            If WholeQualID.ToString = "" Then
                Exit Sub
            End If
            ' The ID is found from WholeQualID because vEnrolment exposes the text code here. The
            ' string result is converted implicitly to Integer.
            Dim QualificationID As Integer = SQLData.GetSingleSQLStringValue("SELECT ID FROM QualificationLookup WHERE WholeQualID = '" & EscapeSqlLiteral(WholeQualID) & "'") 'LearningAim doesn't have the ID
            Dim OldGrade As String = SQLData.GetSingleSQLStringValue("SELECT OriginalGrade FROM Enrolment WHERE ID = " & EnrolmentID.ToString)
            ' Without an original grade there is nothing to map from, so the handler returns
            ' silently.
            If OldGrade = "" Then
                Exit Sub
            End If
            Dim DBConnectionClass As New DBConnectionString
            Dim MyConnection As String = DBConnectionClass.DatabaseConnectionString
            Dim response As MsgBoxResult = MsgBox("Do you wish to Map the Original Grade: " & OldGrade & " to the Selected Grade: " & NewGrade & " for all Enrolment records with this Qualification: " & WholeQualID & " ?", MsgBoxStyle.YesNo + MsgBoxStyle.Question, "Map Enrolment grades?")

            If response = MsgBoxResult.Yes AndAlso DBConnectionClass.ConnectionOK And Not String.IsNullOrWhiteSpace(WholeQualID) Then    ' User clicked Yes. 'Then Records reason for reassign and then Opens DB connection
                Dim nouptext As String = ""
                ' A match means that a mapping for this qualification and original grade already
                ' exists. The insert below then adds nothing, and the label reports that the grade
                ' is already mapped.
                Dim intNewGradeID As Integer = SQLData.GetSingleSQLIntegerValue("SELECT QualificationID FROM QualificationEnrolmentGradeMapping WHERE QualificationID = " & QualificationID.ToString & " AND OriginalGrade = '" & EscapeSqlLiteral(OldGrade) & "'")
                If intNewGradeID > 0 Then
                    nouptext = "Grade is already mapped for QualID." & Chr(13) & Chr(10) & "See the Enrol Grade Mapping screen."
                End If
                Try
                    'New code added to trigger same stored procedure as used in the nightly batch update
                    Using MySQLconnection As New SqlClient.SqlConnection(MyConnection)
                        ' The insert adds a row only when no row exists for the (QualificationID,
                        ' OriginalGrade) pair, so the first chosen new grade for that pair is the
                        ' one kept.
                        Using MySQLcommand As New SqlCommand("INSERT QualificationEnrolmentGradeMapping(QualificationID, OriginalGrade, NewGrade) SELECT @QualificationID, @OriginalGrade, @NewGrade WHERE NOT EXISTS (SELECT ID FROM QualificationEnrolmentGradeMapping WHERE QualificationID = @QualificationID AND OriginalGrade = @OriginalGrade) ", MySQLconnection)
                            With MySQLcommand
                                .Parameters.Add("@NewGrade", SqlDbType.VarChar)
                                .Parameters("@NewGrade").Value = NewGrade
                                .Parameters.Add("@OriginalGrade", SqlDbType.VarChar)
                                .Parameters("@OriginalGrade").Value = OldGrade
                                .Parameters.Add("@QualificationID", SqlDbType.Int)
                                .Parameters("@QualificationID").Value = QualificationID
                                .CommandType = CommandType.Text
                                MySQLconnection.Open()        'OneGrade - updates the Grade mapping tables
                                MySQLcommand.ExecuteNonQuery()
                                MySQLconnection.Close()
                            End With
                        End Using
                    End Using
                    ' The procedure runs even when nothing was inserted, so enrolments follow
                    ' whatever mapping is stored.
                    Dim strError As String = EnrolmentMapping.Run_sp_MapEnrolmentGrade_forQualID(QualificationID) 'This calls the procedure that maps based on the QualID
                    If Len(strError) > 0 Then
                        ErrMsgbox.Show(strError, strError)
                    Else
                        TimerDisplay.Interval = 12000
                        If Len(nouptext) > 0 Then
                            lblSaveInfoGrade.Text = nouptext
                        Else : lblSaveInfoGrade.Text = "Grade Updated Successfully"
                        End If
                        lblSaveInfoGrade.Visible = True
                        TimerDisplay.Enabled = True
                        SelectedRowIndex = Enrolment.ExtendedDataGridView1.SelectedRowIndex
                        Enrolment.ExtendedDataGridView1.RefreshGrid()
                        Enrolment.ExtendedDataGridView1.SelectRowIndexAfterDelete(SelectedRowIndex)
                        BindData()
                        PrepareGrid(m_SearchType)
                        BindEnrolmentDetailsGrid()
                        LoadGrade()
                        chkAssignCourse.Checked = False
                        ' Unlike the CA paths, this path disables only GroupBox1, Panel1 and the
                        ' navigation buttons when the parent grid is empty.
                        If Enrolment.ExtendedDataGridView1.RowCount = 0 Then
                            GroupBox1.Enabled = False
                            Panel1.Enabled = False
                            btnNext.Enabled = False
                            btnBack.Enabled = False
                        End If
                    End If
                Catch ex As Exception
                    ErrMsgbox.Show(ex.Message, ex.StackTrace)
                Finally
                    DBConnectionClass = Nothing
                End Try
            End If
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub
    ''' <summary>
    ''' Doubles each single quote so that a value stays inside a quoted SQL literal. Nothing becomes
    ''' an empty string. Example: a'b becomes a''b.
    ''' </summary>
    Private Shared Function EscapeSqlLiteral(ByVal value As String) As String
        If value Is Nothing Then
            Return ""
        End If
        Return value.Replace("'", "''")
    End Function
    ''' <summary>
    ''' Writes two audit entries for the current enrolment: one for the grade change and one for the
    ''' NoUpdateGradeOnImport flag. Exceptions are swallowed so the caller carries on.
    ''' </summary>
    Private Sub RecordGradeAudit(ByVal OldGrade As String, ByVal NewGrade As String, ByVal OldChk As String, ByVal NewChk As Boolean)
        Dim chkBool As Boolean = True
        Try
            Dim EnrolmentID As Integer = Enrolment.ExtendedDataGridView1.SelectedRecordID
            Dim EnrolmentName As String = SQLData.GetSingleSQLStringValue("SELECT ISNULL(AcademicYearID,'') + ', ' + ISNULL(LearningAimRef,'') + ' - ' + ISNULL(LearningAimRefTitle,'') + ' - ' + ISNULL(CAST(StartDate AS VARCHAR(12)),'') FROM vEnrolment WHERE ID = " & EnrolmentID.ToString)
            Dim StudentName As String = SQLData.GetSingleSQLStringValue("SELECT ISNULL(StudentRef,'') + ', ' + ISNULL(Forenames,'') + ' ' + ISNULL(Surname,'') FROM vEnrolment WHERE ID = " & EnrolmentID.ToString)

            Dim NewChkString As String = ""
            ' For True, the first case matches. For False, Case chkBool (which is True) does not
            ' match and Case False does, so the result is always "True" or "False".
            Select Case NewChk
                Case True
                    NewChkString = "True"
                Case chkBool
                    NewChkString = "True"
                Case False
                    NewChkString = "False"
            End Select
            ' Both entries use the same student and enrolment description and leave the last two
            ' fields empty.
            AuditTrail.WriteToAuditTrail("UPDATE", "Enrolment", EnrolmentID, StudentName & " " & EnrolmentName, "Grade", OldGrade, NewGrade, "", "")
            AuditTrail.WriteToAuditTrail("UPDATE", "Enrolment", EnrolmentID, StudentName & " " & EnrolmentName, "NoUpdateGradeOnImport", OldChk, NewChkString, "", "")
        Catch
        End Try
    End Sub

End Class
