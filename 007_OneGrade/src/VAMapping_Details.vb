''' <summary>
''' Shows and edits the value-added mapping of the learning aim selected in the VAMapping form's
''' grid, and moves between that grid's records with Back and Next. LoadInformation reads the parent
''' row and database lookups into the m_ fields. LoadQualGrid and LoadGradeGrid then bind the
''' candidate-qualification grid and the enrolment-grade grid from those fields, so they must run
''' after it. Assign and unassign handlers insert or delete a college mapping row, run
''' EnrolmentMapping procedures to push the change to enrolments, and write the result back into the
''' parent grid row at SelectedRowIndex.
''' </summary>
Public Class VAMapping_Details
    ''' <summary>
    ''' SelectedRowIndex is the row of VAMapping.ExtendedDataGridView1 this form shows. Every read
    ''' of the parent row and every UpdateValue write-back uses it, so it must be refreshed whenever
    ''' the parent selection moves.
    ''' </summary>
    Private SelectedRowIndex, ID, intID As Integer

    ''' <summary>
    ''' Parsed from vLearningAim.Size in LoadInformation. It is not reset for each record, so a
    ''' blank or unparseable size leaves the previous record's value here.
    ''' </summary>
    Private m_size As Decimal
    Private m_DC As String
    ''' <summary>
    ''' WholeQualID of the aim's L3VA mapping: the college-wide one, or the course-specific one when
    ''' no college-wide one exists. btnUnAssign and the tooltip look up the mapping row by it.
    ''' </summary>
    Private m_strMapQualificationL3VA As String = ""
    ''' <summary>
    ''' CA_LearningAimRef from the college CA mapping, also set after a CA assign; used to find the
    ''' row to delete and its creator for the tooltip.
    ''' </summary>
    Private m_strMapQualificationCA As String = ""
    Private m_strLearningAimRef As String = ""
    ''' <summary>
    ''' Course.ID for the parent row's course code in the selected academic year, or 0 when none
    ''' matches; it keys the course-specific L3VA mapping. The field below holds the course code
    ''' itself.
    ''' </summary>
    Private m_intMapCourseL3VA As Integer = 0
    Private m_strMapCourseL3VA As String = ""
    ''' <summary>
    ''' Name of the table holding the mapping currently shown: CA_LearningAimMappingCollege,
    ''' QualificationLearningAimCollege or QualificationLearningAimCourseCollege. btnUnAssign and
    ''' btnUnassignTooltipInfo choose their queries by it, and DeleteRecord splices it into the
    ''' DELETE. It stays empty until a mapping is found or assigned.
    ''' </summary>
    Private m_strMappingTable As String = ""
    Private m_strAcademicYearID As String = ""
    ''' <summary>
    ''' True when the aim has a college CA mapping together with an L3VA mapping, the case flagged
    ''' by ImgAlert.
    ''' </summary>
    Private m_blnMappedtoL3VA_and_CA As Boolean = False
    ''' <summary>
    ''' The two grade-mapping keys. A QualificationID above 0 routes grade work to the qualification
    ''' tables, and a non-empty CA ref routes it to the CA tables. When both are set, the CA
    ''' statements replace the qualification ones in btnAssignGrade.
    ''' </summary>
    Private m_EnrolmentQualificationID As Integer = 0
    Private m_EnrolmentCA_LearningAimRef As String = ""
    ''' <summary>
    ''' One ToolTip instance serves both btnSuggestGradeRange and btnUnAssign, so reloading a record
    ''' updates text on the same component instead of creating another.
    ''' </summary>
    Private ReadOnly m_ToolTip As New ToolTip

    Private Sub Details_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            ' The parent selection must be copied before LoadInformation, which reads every parent
            ' cell through SelectedRowIndex. The grids load after it because LoadGradeGrid filters
            ' on the academic year and aim that LoadInformation sets.
            SelectedRowIndex = VAMapping.ExtendedDataGridView1.SelectedRowIndex
            ID = VAMapping.ExtendedDataGridView1.SelectedRecordID
            LoadInformation()
            LoadQualGrid()
            LoadGradeGrid()
            Me.Show()
            Me.ExtendedDataGridView1.BorderStyle = BorderStyle.FixedSingle
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Fills the information boxes, the mapping text, the panels and every m_ field for the
    ''' parent's selected row. LoadGradeGrid, btnUnAssign, btnAssignQualification and the tooltip
    ''' all read the fields it sets, so it runs first on each load, move and unassign.
    ''' </summary>
    Private Sub LoadInformation()
        Try
            ' The aim reference, title and course code come from the parent grid row, not from the
            ' database, so the form reflects whatever that row holds, including values written
            ' back earlier by UpdateValue.
            Dim strLearningAimRef As String = VAMapping.ExtendedDataGridView1.SelectedCellValue(SelectedRowIndex, "LearningAimRef").ToString
            m_strLearningAimRef = strLearningAimRef
            Dim strLearningAimRefTitle As String = VAMapping.ExtendedDataGridView1.SelectedCellValue(SelectedRowIndex, "LearningAimRefTitle").ToString
            Dim strCourseCode As String = VAMapping.ExtendedDataGridView1.SelectedCellValue(SelectedRowIndex, "CourseCode").ToString
            m_strMapCourseL3VA = strCourseCode
            chkAssignCourse.Text = "Only assign to Course " & strCourseCode & "? (L3VA only)"
            Me.txtCurrentLearningAim.Text = strLearningAimRef & " - " & strLearningAimRefTitle

            ' Get additional information for display
            m_strAcademicYearID = VAMapping.cboAcademicYearID.SelectedValue.ToString
            ' Each display line is a separate scalar query on vLearningAim. When the aim has no
            ' row there, GetStringValue returns an empty string and the text box is left blank.
            Dim strABDisplayField As String = GetStringValue("SELECT ABAcronym + ' - ' + AB FROM vLearningAim WHERE LearningAimRef = @LearningAimRef", TextParameter("@LearningAimRef", strLearningAimRef))
            Dim strDCDisplayField As String = GetStringValue("SELECT DC + ' - ' + DCName + ' - ' + DC_Type FROM vLearningAim WHERE LearningAimRef = @LearningAimRef", TextParameter("@LearningAimRef", strLearningAimRef))
            Dim strsizeEquivalance As String = GetStringValue("SELECT CAST(Size AS VARCHAR) + ' - ' + SizeEquivalence FROM vLearningAim WHERE LearningAimRef = @LearningAimRef", TextParameter("@LearningAimRef", strLearningAimRef))
            Dim strGradeRange As String = GetStringValue("SELECT GradeRange FROM vLearningAim WHERE LearningAimRef = @LearningAimRef", TextParameter("@LearningAimRef", strLearningAimRef))
            Dim strOfqualGradeScale As String = VAMapping.ExtendedDataGridView1.SelectedCellValue(SelectedRowIndex, "OfqualGradingScale").ToString
            Dim strOfqualGLH As String = VAMapping.ExtendedDataGridView1.SelectedCellValue(SelectedRowIndex, "OfqualGLH").ToString
            Dim strOfqualSize As String = VAMapping.ExtendedDataGridView1.SelectedCellValue(SelectedRowIndex, "OfqualSize").ToString
            txtAB.Text = strABDisplayField
            txtDC.Text = strDCDisplayField
            txtSize.Text = strsizeEquivalance
            txtGradeRange.Text = strGradeRange
            txtOfqualGradeScale.Text = strOfqualGradeScale
            ' GLH and size are joined with a dash; for example, 120 and 10 display as "120 - 10".
            txtOfqualGLHSize.Text = strOfqualGLH & " - " & strOfqualSize

            ' Get size and DC for checking of balancing qualification mapping VA Type CA
            Dim strsize As String = GetStringValue("SELECT CAST(Size AS VARCHAR) FROM vLearningAim WHERE LearningAimRef = @LearningAimRef", TextParameter("@LearningAimRef", strLearningAimRef))
            ' A missing size has length 0 and skips the parse. A failing CDec is swallowed, so
            ' m_size keeps whatever value it held before.
            If Len(strsize) > 0 Then
                Try
                    m_size = CDec(strsize)
                Catch ex As Exception

                End Try
            End If
            m_DC = GetStringValue("SELECT DC FROM vLearningAim WHERE LearningAimRef = @LearningAimRef", TextParameter("@LearningAimRef", strLearningAimRef))

            ' TOP(1) picks one course when several share the code in the year. 0 comes back when
            ' none match, and the course-specific lookup below then finds nothing.
            Dim intMapCourseL3VA As Integer = GetIntegerValue("SELECT TOP(1) ID AS CourseID FROM Course WHERE AcademicYearID = @AcademicYearID AND CourseCode = @CourseCode", TextParameter("@AcademicYearID", m_strAcademicYearID), TextParameter("@CourseCode", strCourseCode))
            m_intMapCourseL3VA = intMapCourseL3VA
            Dim LearningAimRefCA As String
            Dim CA_LearningAimRefTitle As String
            Dim L3VA_WholeQualID As String
            Dim L3VAWholeQualIDCourse As String
            Dim QualDescription As String
            Dim L3VA_LearningAimRefCA As String
            Dim L3VA_WholeQualIDCA As String
            LearningAimRefCA = ""
            CA_LearningAimRefTitle = ""
            L3VA_WholeQualID = ""
            L3VAWholeQualIDCourse = ""
            QualDescription = ""
            ' Get existing mappings where the Enrolment.LearningAimRef is mapped to a LearningAim Ref
            ' Get any existing mapping specific to a strCourseCode for the L2ID
            LearningAimRefCA = GetStringValue("SELECT ISNULL(CA_LearningAimRef,'') FROM CA_LearningAimMappingCollege WHERE LearningAimRef = @LearningAimRef", TextParameter("@LearningAimRef", strLearningAimRef))
            m_strMapQualificationCA = LearningAimRefCA
            L3VA_WholeQualID = GetStringValue("SELECT ISNULL(Q.WholeQualID,'') FROM QualificationLearningAimCollege QAC INNER JOIN QualificationLookup Q ON Q.ID = QAC.QualificationID WHERE QAC.LearningAimRef = @LearningAimRef", TextParameter("@LearningAimRef", strLearningAimRef))
            m_strMapQualificationL3VA = L3VA_WholeQualID
            L3VAWholeQualIDCourse = GetStringValue("SELECT ISNULL(Q.WholeQualID,'') FROM QualificationLearningAimCourseCollege QACC INNER JOIN QualificationLookup Q ON Q.ID = QACC.QualificationID WHERE QACC.LearningAimRef = @LearningAimRef AND QACC.CourseID = @CourseID", TextParameter("@LearningAimRef", strLearningAimRef), IntegerParameter("@CourseID", intMapCourseL3VA))
            ' The course-specific WholeQualID is used only when no college-wide one exists. For
            ' example, an empty college-wide mapping plus a course mapping leaves
            ' m_strMapQualificationL3VA holding the course one.
            If Len(L3VA_WholeQualID) = 0 Then m_strMapQualificationL3VA = L3VAWholeQualIDCourse

            ' get mapping info - CA_LearningAim - this mapping is done for all academic years whether a learner is enrolled or not.
            L3VA_LearningAimRefCA = GetStringValue("SELECT ISNULL(CA_LearningAimRef,'') FROM vEnrolment_GroupedByCourse WHERE LearningAimRef = @LearningAimRef", TextParameter("@LearningAimRef", strLearningAimRef))
            L3VA_WholeQualIDCA = GetStringValue("SELECT ISNULL(WholeQualID,'') FROM vEnrolment_GroupedByCourse WHERE LearningAimRef = @LearningAimRef", TextParameter("@LearningAimRef", strLearningAimRef))

            ' Later lookups overwrite earlier ones. QualDescription ends with the description for
            ' L3VA_WholeQualIDCA if set, else the course-specific one, else the college-wide one,
            ' and the enrolment-level CA title wins over the college CA title. For example,
            ' college-wide Q1 with enrolment-level Q2 shows Q1's code beside Q2's description.
            If Len(LearningAimRefCA) > 0 Then CA_LearningAimRefTitle = GetStringValue("SELECT ISNULL(LearningAimRefTitle,'') FROM LearningAim WHERE LearningAimRef = @LearningAimRef", TextParameter("@LearningAimRef", LearningAimRefCA))
            If Len(L3VA_WholeQualID) > 0 Then QualDescription = GetStringValue("SELECT ISNULL(QualificationDescription,'') FROM QualificationLookup WHERE WholeQualID = @WholeQualID", TextParameter("@WholeQualID", L3VA_WholeQualID))
            If Len(L3VAWholeQualIDCourse) > 0 Then QualDescription = GetStringValue("SELECT ISNULL(QualificationDescription,'') FROM QualificationLookup WHERE WholeQualID = @WholeQualID", TextParameter("@WholeQualID", L3VAWholeQualIDCourse))
            If Len(L3VA_LearningAimRefCA) > 0 Then CA_LearningAimRefTitle = GetStringValue("SELECT ISNULL(LearningAimRefTitle,'') FROM LearningAim WHERE LearningAimRef = @LearningAimRef", TextParameter("@LearningAimRef", L3VA_LearningAimRefCA))
            If Len(L3VA_WholeQualIDCA) > 0 Then QualDescription = GetStringValue("SELECT ISNULL(QualificationDescription,'') FROM QualificationLookup WHERE WholeQualID = @WholeQualID", TextParameter("@WholeQualID", L3VA_WholeQualIDCA))
            ' Cleared first so that a record with no mapping at all shows an empty box rather than
            ' the previous record's text.
            Me.txtMapQualification.Text = ""

            ' When several college mappings exist, the priority is CA first, then college-wide
            ' L3VA, then course L3VA. m_strMappingTable records which one is shown, and that is
            ' the row unassign will delete.
            If Len(LearningAimRefCA) > 0 Or Len(L3VA_WholeQualID) > 0 Or Len(L3VAWholeQualIDCourse) > 0 Then
                If Len(LearningAimRefCA) > 0 Then
                    m_strMappingTable = "CA_LearningAimMappingCollege"
                    Me.txtMapQualification.Text = LearningAimRefCA & " - " & CA_LearningAimRefTitle
                    btnUnAssign.Visible = True
                ElseIf Len(L3VA_WholeQualID) > 0 Then
                    m_strMappingTable = "QualificationLearningAimCollege"
                    Me.txtMapQualification.Text = L3VA_WholeQualID & " - " & QualDescription
                    btnUnAssign.Visible = True
                ElseIf Len(L3VAWholeQualIDCourse) > 0 Then
                    m_strMappingTable = "QualificationLearningAimCourseCollege"
                    Me.txtMapQualification.Text = L3VAWholeQualIDCourse & " - " & QualDescription & " (" & m_strMapCourseL3VA & ")"
                    btnUnAssign.Visible = True
                Else
                    btnUnAssign.Visible = False
                End If
                ' If the LearningAim is mapped to a CA_LearningAim and an L3VA Qual then an Alert symbol icon is displayed and a warning
                ' is given that only one method should be used to fund the learning aim.  

                If Len(LearningAimRefCA) > 0 And (Len(L3VA_WholeQualID) > 0 Or Len(L3VAWholeQualIDCourse) > 0) Then
                    Me.txtMapQualification.Text = "The LearningAim Is mapped To WholeQualID " & m_strMapQualificationL3VA & " (L3VA) And a CA_LearningAim " & m_strMapQualificationCA & " (CA).  It is advisable to remove  mappings and reassign."
                    ImgAlert.Visible = True
                    m_blnMappedtoL3VA_and_CA = True
                Else
                    ImgAlert.Visible = False
                    m_blnMappedtoL3VA_and_CA = False
                End If
            Else
                ' With no college mapping, the enrolment-level mapping is shown as text only, and
                ' a WholeQualID overwrites a CA ref when both exist. The unassign button stays
                ' hidden because there is no college row to delete.
                If Len(L3VA_LearningAimRefCA) > 0 Then Me.txtMapQualification.Text = L3VA_LearningAimRefCA & " - " & CA_LearningAimRefTitle
                If Len(L3VA_WholeQualIDCA) > 0 Then Me.txtMapQualification.Text = L3VA_WholeQualIDCA & " - " & QualDescription
                btnUnAssign.Visible = False
            End If
            ' The assign panel is hidden whenever a college mapping exists, so another mapping can
            ' be added only after unassigning. The tooltip call needs m_strMappingTable and the
            ' m_strMapQualification fields, which are already set above.
            If Len(LearningAimRefCA) > 0 Or Len(L3VA_WholeQualID) > 0 Or Len(L3VAWholeQualIDCourse) > 0 Then
                Panel_QualMapping.Visible = False
                ' add mapping information to tooltip
                btnUnassignTooltipInfo()
            Else
                Panel_QualMapping.Visible = True
            End If

            ' The scope label names the parent row's VAScope value in green, and is blanked when
            ' that cell is empty.
            Dim strEnrolmentWithinVA_Scope As String = VAMapping.ExtendedDataGridView1.SelectedCellValue(SelectedRowIndex, "VAScope").ToString
            Me.lblVAScope.ForeColor = Color.DarkGreen
            Me.lblVAScope.Text = "(This Learning Aim is listed as being within scope for: " & strEnrolmentWithinVA_Scope & ").  "
            If Len(strEnrolmentWithinVA_Scope) < 1 Then Me.lblVAScope.Text = ""
            Me.lblVAScope.Text = Me.lblVAScope.Text

            ' For Grade mapping
            If Len(L3VAWholeQualIDCourse) > 0 Then
                m_EnrolmentQualificationID = GetIntegerValue("SELECT TOP(1) ISNULL(QualificationID,0) FROM QualificationLearningAimCourseCollege QACC WHERE QACC.LearningAimRef = @LearningAimRef AND QACC.CourseID = @CourseID", TextParameter("@LearningAimRef", strLearningAimRef), IntegerParameter("@CourseID", intMapCourseL3VA))
            Else
                m_EnrolmentQualificationID = GetIntegerValue("SELECT TOP(1) ISNULL(QualificationID,0) FROM Enrolment WHERE AcademicYearID = @AcademicYearID AND LearningAimRef = @LearningAimRef", TextParameter("@AcademicYearID", m_strAcademicYearID), TextParameter("@LearningAimRef", m_strLearningAimRef))
            End If

            ' This is the first enrolment row's CA ref for the year and aim. Together with
            ' m_EnrolmentQualificationID, it decides in LoadGradeGrid whether grade mapping is
            ' offered.
            m_EnrolmentCA_LearningAimRef = GetStringValue("SELECT TOP(1) ISNULL(CA_LearningAimRef,'') FROM Enrolment WHERE AcademicYearID = @AcademicYearID AND LearningAimRef = @LearningAimRef", TextParameter("@AcademicYearID", m_strAcademicYearID), TextParameter("@LearningAimRef", m_strLearningAimRef))

            ' Add tooltip info
            Dim newToolTip As ToolTip = m_ToolTip
            ' Set again on every load; SetToolTip replaces any earlier text for the same control.
            newToolTip.SetToolTip(Me.btnSuggestGradeRange, "By looking at the Ofqual Grade Scale for this Learning Aim, this will apply a filter to display records in the grid with suggested grade ranges.")

        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

#Region "VA Mapping grids"
    ''' <summary>
    ''' Binds the list of qualifications the aim can be mapped to. btnSuggestGradeRange calls this
    ''' again after setting DefaultFilter, so the grid rebinds with that filter.
    ''' </summary>
    Private Sub LoadQualGrid()
        Try
            Dim aColumnSpecifications As New DataSourceColumnSpecification

            ExtendedDataGridView1.DataSource = "vVAMapping_ListofQualsAvailabletoMapto"
            ExtendedDataGridView1.ColumnArrayList = aColumnSpecifications.vVAMapping_ListofQualsAvailabletoMaptoColumnList
            ExtendedDataGridView1.DetailsForm = "VAMapping_Details_Qualification_Details"
            ExtendedDataGridView1.ParentGridForm = Me
            ExtendedDataGridView1.BorderStyle = BorderStyle.None

            ExtendedDataGridView1.HeaderFontSize = 6.5
            ExtendedDataGridView1.BindGrid()
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Binds the enrolment grades for the current year and aim, then loads the target-grade combo.
    ''' Finally it shows the grade panel when the enrolment has either a qualification or a CA ref.
    ''' </summary>
    Private Sub LoadGradeGrid()
        Try
            Dim aColumnSpecifications As New DataSourceColumnSpecification

            ExtendedDataGridView2.DataSource = "vVAMapping_ListofEnrolmentGrades"
            ExtendedDataGridView2.ColumnArrayList = aColumnSpecifications.vVAMapping_ListofEnrolmentGradesColumnList
            ' WhereClause takes raw SQL text, so the values are embedded as quoted literals
            ' through SqlStringLiteral, which doubles single quotes. For example, aim ref AB'1
            ' becomes 'AB''1'.
            ExtendedDataGridView2.WhereClause = "AcademicYearID = " & SqlStringLiteral(m_strAcademicYearID) & " AND LearningAimRef = " & SqlStringLiteral(m_strLearningAimRef)
            ExtendedDataGridView2.DefaultSortOrder = "AcademicYearID DESC, OriginalGrade ASC"
            ExtendedDataGridView2.ParentGridForm = Me
            ExtendedDataGridView2.BorderStyle = BorderStyle.FixedSingle

            ExtendedDataGridView2.ColorCells = True
            ExtendedDataGridView2.BindGrid()

            ' Load grade combo if EnrolmentQual or EnrolmentCA_LearningAimRef
            LoadGradecbo()

            ' The panel shows when at least one key is set, but LoadGradecbo rebinds the combo
            ' only when exactly one is. With both set, the panel shows and the combo keeps its
            ' previous contents.
            If Len(m_EnrolmentCA_LearningAimRef) > 0 Or m_EnrolmentQualificationID > 0 Then
                pnlGradeMapping.Visible = True
                lblInfo_NonVACA.Visible = False
            Else
                pnlGradeMapping.Visible = False
                lblInfo_NonVACA.Visible = True
            End If
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Fills cboGrade with the grade scale of the enrolment's qualification or CA aim. blnError
    ''' ends True only when exactly one of the two keys is set: with both set the second test makes
    ''' it False, and with neither set the third does.
    ''' </summary>
    Private Sub LoadGradecbo()
        Dim blnError As Boolean = True
        If m_EnrolmentQualificationID > 0 Or Len(m_EnrolmentCA_LearningAimRef) > 0 Then
            blnError = True
        End If
        If m_EnrolmentQualificationID > 0 And Len(m_EnrolmentCA_LearningAimRef) > 0 Then
            blnError = False
        End If
        If m_EnrolmentQualificationID = 0 And Len(m_EnrolmentCA_LearningAimRef) = 0 Then
            blnError = False
        End If

        If blnError Then
            Dim objCS As New DBConnectionString
            Dim strconn As String = objCS.DatabaseConnectionString

            If objCS.ConnectionOK Then
                Try
                    ' Define Grade Sql statement
                    Dim strGradeSQL As String = ""
                    ' The qualification query embeds the integer ID and orders by GradeNo.
                    ' GradeDescription joins Grade with AltGrade and AltGrade2, adding commas only
                    ' where those are non-empty, so Grade P with AltGrade Pass gives "P, Pass".
                    If m_EnrolmentQualificationID > 0 Then
                        strGradeSQL = "SELECT QCG.Grade + CASE WHEN LEN(AltGrade)>0 THEN ', ' ELSE '' END + isnull(AltGrade,'') + CASE WHEN LEN(AltGrade2)>0 THEN ', ' ELSE '' END + isnull(AltGrade2,'') AS GradeDescription, QCG.Grade AS Grade FROM QualificationCodeGradeLookup QCG INNER JOIN QualificationLookup Q ON QCG.QualificationCodeID = Q.QualificationCodeID WHERE Q.ID = " & m_EnrolmentQualificationID & " ORDER BY QCG.GradeNo ASC"
                    End If
                    ' When the CA ref is set, this query replaces the qualification one. The
                    ' @CA_LearningAimRef parameter is added in either case, and the qualification
                    ' query does not reference it.
                    If Len(m_EnrolmentCA_LearningAimRef) > 0 Then
                        strGradeSQL = "SELECT QTG.Grade + CASE WHEN LEN(AltGrade)>0 THEN ', ' ELSE '' END + isnull(AltGrade,'') + CASE WHEN LEN(AltGrade2)>0 THEN ', ' ELSE '' END + isnull(AltGrade2,'') AS GradeDescription, QTG.Grade AS Grade FROM CA_QualType_Grade QTG INNER JOIN CA_LearningAimQualType LAQT ON LAQT.CA_QualTypeID = QTG.CA_QualTypeID WHERE LAQT.LearningAimRef = @CA_LearningAimRef ORDER BY QTG.GradeNo ASC"
                    End If
                    Using conn As New SqlClient.SqlConnection(strconn)
                        conn.Open()
                        Using command As New SqlClient.SqlCommand(strGradeSQL, conn)
                            command.Parameters.AddWithValue("@CA_LearningAimRef", If(m_EnrolmentCA_LearningAimRef, ""))
                            Dim reader As SqlClient.SqlDataReader = command.ExecuteReader()
                            Dim dt = New DataTable
                            dt.Load(reader)
                            'Fill cbo
                            cboGrade.ValueMember = "Grade"
                            cboGrade.DisplayMember = "GradeDescription"
                            cboGrade.DataSource = dt
                        End Using
                    End Using
                Catch ex As Exception
                    ' Display error message if we can't connect
                    ErrMsgbox.Show("There was a problem connecting to the SQL Server Database." & vbNewLine & ex.Message, ex.StackTrace)
                Finally
                End Try
            End If
        End If
    End Sub

    ''' <summary>
    ''' Records a rule that maps an original enrolment grade to a new grade for the current
    ''' qualification or CA aim. It then runs the matching EnrolmentMapping procedure to apply the
    ''' rule to enrolments.
    ''' </summary>
    Private Sub btnAssignGrade_Click(sender As Object, e As EventArgs) Handles btnAssignGrade.Click
        Try
            ' SelectedValue is the combo's Grade column and is Nothing when nothing is selected,
            ' which the check below catches. The original grade comes from the selected row of the
            ' grade grid.
            Dim strNewGrade As String = cboGrade.SelectedValue
            Dim strOriginalGrade As String = ExtendedDataGridView2.SelectedCellValue(ExtendedDataGridView2.SelectedRowIndex, "OriginalGrade")
            Dim strInsertSql As String = ""
            Dim strGradeMapping As String = ""
            ' The target table and the label for the confirmation are chosen before validation; if
            ' both keys are set, the CA statement overwrites the qualification one. NOT EXISTS
            ' turns the insert into a no-op when a rule for that original grade already exists.
            If m_EnrolmentQualificationID > 0 Then
                strGradeMapping = SQLData.GetSingleSQLStringValue("SELECT WholeQualID FROM QualificationLookup WHERE ID = " & m_EnrolmentQualificationID & "") & ""
                strInsertSql = "INSERT QualificationEnrolmentGradeMapping(QualificationID, OriginalGrade, NewGrade) " & _
                               "SELECT @QualificationID, @OriginalGrade, @NewGrade " & _
                               "WHERE NOT EXISTS (SELECT ID FROM QualificationEnrolmentGradeMapping WHERE QualificationID = @QualificationID AND OriginalGrade = @OriginalGrade)"
            End If
            If Len(m_EnrolmentCA_LearningAimRef) > 0 Then
                strGradeMapping = m_EnrolmentCA_LearningAimRef
                strInsertSql = "INSERT CA_LearningAimEnrolmentGradeMapping(CA_LearningAimRef, OriginalGrade, NewGrade) " & _
                               "SELECT @CA_LearningAimRef, @OriginalGrade, @NewGrade " & _
                               "WHERE NOT EXISTS (SELECT ID FROM CA_LearningAimEnrolmentGradeMapping WHERE CA_LearningAimRef = @CA_LearningAimRef AND OriginalGrade = @OriginalGrade)"
            End If
            ' Or evaluates both sides. An empty original grade or no combo selection stops here,
            ' before any database write.
            If IsNothing(strNewGrade) Or strOriginalGrade = "" Then
                MsgBox("You must select a grade from the list and a grade to map it to from the drop down list.", vbInformation, GlobalVariables.ApplicationName)
                Exit Sub
            End If

            Dim objCS As New DBConnectionString
            Dim strconn As String = objCS.DatabaseConnectionString
            If (MsgBox("Do you wish to Map the original grade: " & strOriginalGrade & " to the selected grade: " & strNewGrade & " for all Enrolment records mapped to: '" & strGradeMapping & "' ?", vbQuestion + vbYesNo, "Map Enrolment grades?") = MsgBoxResult.Yes) Then
                Dim strMsg As String = ""
                Dim blnRecordExists As Boolean = False
                ' This pre-check only sets the message shown afterwards. The insert still runs,
                ' and its NOT EXISTS clause leaves the existing rule unchanged.
                If m_EnrolmentQualificationID > 0 Then
                    If GetIntegerValue("SELECT QualificationID FROM QualificationEnrolmentGradeMapping WHERE QualificationID = @QualificationID AND OriginalGrade = @OriginalGrade", IntegerParameter("@QualificationID", m_EnrolmentQualificationID), TextParameter("@OriginalGrade", strOriginalGrade)) > 0 Then blnRecordExists = True
                End If
                If Len(m_EnrolmentCA_LearningAimRef) > 0 Then
                    If Len(GetStringValue("SELECT CA_LearningAimRef FROM CA_LearningAimEnrolmentGradeMapping WHERE CA_LearningAimRef = @CA_LearningAimRef AND OriginalGrade = @OriginalGrade", TextParameter("@CA_LearningAimRef", m_EnrolmentCA_LearningAimRef), TextParameter("@OriginalGrade", strOriginalGrade))) > 0 Then blnRecordExists = True
                End If

                If blnRecordExists Then strMsg = "Could not map the grade.  It is already mapped." & vbNewLine & "See the Enrolment Grade Mapping screen."

                If objCS.ConnectionOK Then
                    Try
                        ' Execute insert statement
                        Using conn As New SqlClient.SqlConnection(strconn)
                            Using command As New SqlClient.SqlCommand(strInsertSql, conn)
                                ' All four parameters are added whichever statement was chosen.
                                ' Each INSERT references only its own subset, and the unused ones
                                ' are ignored.
                                command.Parameters.Add("@NewGrade", SqlDbType.VarChar)
                                command.Parameters("@NewGrade").Value = strNewGrade
                                command.Parameters.Add("@OriginalGrade", SqlDbType.VarChar)
                                command.Parameters("@OriginalGrade").Value = strOriginalGrade

                                command.Parameters.Add("@CA_LearningAimRef", SqlDbType.VarChar)
                                command.Parameters("@CA_LearningAimRef").Value = m_EnrolmentCA_LearningAimRef

                                command.Parameters.Add("@QualificationID", SqlDbType.Int)
                                command.Parameters("@QualificationID").Value = m_EnrolmentQualificationID
                                command.CommandType = CommandType.Text
                                conn.Open()
                                command.ExecuteNonQuery()
                                conn.Close()
                            End Using
                        End Using
                        ' Run sp to post mapping for Enrolment.WholeQualID
                        Dim strError As String = ""
                        ' The grade procedure runs even when the rule already existed. When both
                        ' keys are set, the CA procedure runs second and its result replaces
                        ' strError.
                        If m_EnrolmentQualificationID > 0 Then
                            strError = EnrolmentMapping.Run_sp_MapEnrolmentGrade_forQualID(m_EnrolmentQualificationID)
                        End If
                        If Len(m_EnrolmentCA_LearningAimRef) > 0 Then
                            strError = EnrolmentMapping.Run_sp_MapEnrolmentGrade_forCA_LearningAimRef(m_EnrolmentCA_LearningAimRef)
                        End If
                        If Len(strError) > 0 Then
                            ErrMsgbox.Show(strError, strError)
                            Exit Sub
                        Else
                            ' update display information
                            TimerDisplayGrade.Interval = 12000
                            If Len(strMsg) > 0 Then
                                lblSaveGradeInfo.Text = strMsg
                            Else
                                lblSaveGradeInfo.Text = "Grade Mapped Successfully"
                                ExtendedDataGridView2.RefreshGrid()
                            End If
                            lblSaveGradeInfo.Visible = True
                            TimerDisplayGrade.Enabled = True
                        End If
                    Catch ex As Exception
                        ErrMsgbox.Show(ex.Message, ex.StackTrace)
                    Finally
                        objCS = Nothing
                    End Try
                End If
            End If
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub


#End Region

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Try
            Me.Close()
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Re-enables the VAMapping form when this one closes, whether through btnClose or the window's
    ''' own close box.
    ''' </summary>
    Private Sub Details_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        Try
            VAMapping.Enabled = True
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Keeps the form's top-left corner at least 30 pixels from the left and 45 from the top, but
    ''' only when the screen showing Main.TabControl1 is the primary screen. For example, a move to
    ''' (10, 100) is reset to (30, 100). The Move event this raises finds the values already in
    ''' range.
    ''' </summary>
    Private Sub VAMapping_Details_Move(sender As Object, e As EventArgs) Handles Me.Move
        Try
            If Screen.FromControl(Main.TabControl1).Primary = True Then
                Dim maxWidth As Integer = Me.Location.X
                Dim maxHeight As Integer = Me.Location.Y
                If maxWidth < 30 Then maxWidth = 30
                If maxHeight < 45 Then maxHeight = 45
                Me.Location = New Point(maxWidth, maxHeight)
            End If
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Steps the parent grid back one record, then reloads in the same order as the Load handler,
    ''' because both grids depend on fields that LoadInformation sets.
    ''' </summary>
    Private Sub btnBack_Click(sender As Object, e As EventArgs) Handles btnBack.Click
        Try
            Cursor.Current = Cursors.WaitCursor
            btnBack.Enabled = False
            VAMapping.ExtendedDataGridView1.MoveBackRecord(True)
            SelectedRowIndex = VAMapping.ExtendedDataGridView1.SelectedRowIndex
            ID = VAMapping.ExtendedDataGridView1.SelectedRecordID
            LoadInformation()
            LoadQualGrid()
            LoadGradeGrid()
            btnBack.Enabled = True
            Cursor.Current = Cursors.Default
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Same as btnBack_Click, but moves the parent grid forward one record.
    ''' </summary>
    Private Sub btnNext_Click(sender As Object, e As EventArgs) Handles btnNext.Click
        Try
            Cursor.Current = Cursors.WaitCursor
            btnNext.Enabled = False
            VAMapping.ExtendedDataGridView1.MoveNextRecord(True)
            SelectedRowIndex = VAMapping.ExtendedDataGridView1.SelectedRowIndex
            ID = VAMapping.ExtendedDataGridView1.SelectedRecordID
            LoadInformation()
            LoadQualGrid()
            LoadGradeGrid()
            btnNext.Enabled = True
            Cursor.Current = Cursors.Default
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Hides lblSaveInfo after the interval set by the assign or unassign handler (4 or 12
    ''' seconds). The Tick handler disables the timer, so it fires once per message.
    ''' </summary>
    Friend WithEvents TimerDisplay As Timer = New Timer
    Private Sub TimerDisplay_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles TimerDisplay.Tick
        TimerDisplay.Enabled = False
        lblSaveInfo.Visible = False
    End Sub

    ''' <summary>
    ''' Hides the grade-save label once, 12 seconds after btnAssignGrade starts it.
    ''' </summary>
    Friend WithEvents TimerDisplayGrade As Timer = New Timer
    Private Sub TimerDisplayGrade_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles TimerDisplayGrade.Tick
        TimerDisplayGrade.Enabled = False
        lblSaveGradeInfo.Visible = False
    End Sub

    ''' <summary>
    ''' Deletes the college mapping row named by m_strMappingTable and reapplies mappings to
    ''' enrolments for all academic years. It then updates the parent grid row and reloads this
    ''' form's information.
    ''' </summary>
    Private Sub btnUnAssign_Click(sender As Object, e As EventArgs) Handles btnUnAssign.Click
        Dim strQualificationName As String = ""
        Dim intTableID As Integer = 0
        ' set  table to be deleted from
        Select Case m_strMappingTable
            Case "CA_LearningAimMappingCollege"
                strQualificationName = m_strMapQualificationCA
                intTableID = GetIntegerValue("SELECT ID FROM CA_LearningAimMappingCollege WHERE LearningAimRef = @LearningAimRef AND CA_LearningAimRef = @CA_LearningAimRef", TextParameter("@LearningAimRef", m_strLearningAimRef), TextParameter("@CA_LearningAimRef", m_strMapQualificationCA))
            Case "QualificationLearningAimCollege"
                strQualificationName = m_strMapQualificationL3VA
                intTableID = GetIntegerValue("SELECT QAC.ID FROM QualificationLearningAimCollege QAC INNER JOIN QualificationLookup Q ON Q.ID = QAC.QualificationID WHERE Q.WholeQualID = @WholeQualID AND LearningAimRef = @LearningAimRef", TextParameter("@WholeQualID", m_strMapQualificationL3VA), TextParameter("@LearningAimRef", m_strLearningAimRef))
            Case "QualificationLearningAimCourseCollege"
                strQualificationName = m_strMapQualificationL3VA & " - " & m_strMapCourseL3VA
                intTableID = GetIntegerValue("SELECT QACC.ID FROM QualificationLearningAimCourseCollege QACC INNER JOIN QualificationLookup Q ON Q.ID = QACC.QualificationID WHERE Q.WholeQualID = @WholeQualID AND LearningAimRef = @LearningAimRef AND CourseID = @CourseID", TextParameter("@WholeQualID", m_strMapQualificationL3VA), TextParameter("@LearningAimRef", m_strLearningAimRef), IntegerParameter("@CourseID", m_intMapCourseL3VA))
        End Select
        Try

            Dim strMsg As String = "Are you sure you want to remove this mapping record (Enrolment LearningAim: " & m_strLearningAimRef & " Mapped to: " & strQualificationName & ") ?" & vbNewLine
            Dim blnDeleted As Boolean = False
            If (MsgBox(strMsg, vbQuestion + vbYesNo, "Remove Mapping?") = MsgBoxResult.Yes) Then
                ' DeleteRecord returns True whenever the DELETE runs without an exception, even if
                ' no row matched the ID.
                blnDeleted = DeleteRecord(intTableID, m_strMappingTable)
                ' update display information
                If blnDeleted Then
                    ' Run sp to post mapping for L3VA and CA mapping
                    Dim strError As String = ""
                    ' The procedure for the removed mapping kind re-posts mappings across all
                    ' years. Its errors are shown, but the parent grid cells are still cleared
                    ' afterwards.
                    Select Case m_strMappingTable
                        Case "CA_LearningAimMappingCollege"
                            strError = EnrolmentMapping.Run_sp_Run_MapEnrolmentwithCA_LearningAim_forallAcYrs()
                            If Len(strError) > 0 Then
                                ErrMsgbox.Show(strError, strError)
                            End If
                            VAMapping.ExtendedDataGridView1.UpdateValue(SelectedRowIndex, "CA_LearningAimRef", "")
                            VAMapping.ExtendedDataGridView1.UpdateValue(SelectedRowIndex, "IsQualMapped", "N")
                            VAMapping.ExtendedDataGridView1.UpdateValue(SelectedRowIndex, "IsQualMappedManually", "N")
                        Case "QualificationLearningAimCollege", "QualificationLearningAimCourseCollege"
                            strError = EnrolmentMapping.Run_sp_Run_MapEnrolmentwithQualID_forallAcYrs()
                            If Len(strError) > 0 Then
                                ErrMsgbox.Show(strError, strError)
                            End If
                            VAMapping.ExtendedDataGridView1.UpdateValue(SelectedRowIndex, "WholeQualID", "")
                            VAMapping.ExtendedDataGridView1.UpdateValue(SelectedRowIndex, "IsQualMapped", "N")
                            VAMapping.ExtendedDataGridView1.UpdateValue(SelectedRowIndex, "IsQualMappedManually", "N")
                    End Select

                    ' The confirmation label is shown for 4 seconds.
                    TimerDisplay.Interval = 4000
                    Me.lblSaveInfo.Text = "The record was unassigned successfully"
                    Me.lblSaveInfo.Visible = True
                    TimerDisplay.Enabled = True
                    btnUnAssign.Visible = False
                    Me.Panel_QualMapping.Visible = True
                    Me.txtMapQualification.Text = ""
                    ' Reload Enrolment_Info
                    LoadInformation()
                    ' Check that enrolment Learning Aim can be mapped
                    Dim LearningAimRefCA As String = GetStringValue("SELECT ISNULL(CA_LearningAimRef,'') FROM vEnrolment_GroupedByCourse WHERE LearningAimRef = @LearningAimRef", TextParameter("@LearningAimRef", m_strLearningAimRef))
                    Dim L3VA_WholeQualID As String = GetStringValue("SELECT ISNULL(WholeQualID,'') FROM vEnrolment_GroupedByCourse WHERE LearningAimRef = @LearningAimRef", TextParameter("@LearningAimRef", m_strLearningAimRef))

                    VAMapping.ExtendedDataGridView1.UpdateValue(SelectedRowIndex, "CA_LearningAimRef", LearningAimRefCA)
                    VAMapping.ExtendedDataGridView1.UpdateValue(SelectedRowIndex, "WholeQualID", L3VA_WholeQualID)
                    If Len(LearningAimRefCA) > 0 Or Len(L3VA_WholeQualID) > 0 Then
                        VAMapping.ExtendedDataGridView1.UpdateValue(SelectedRowIndex, "IsQualMapped", "Y")
                    End If
                End If
            End If
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Deletes one row by ID from the named table. The table name is concatenated into the SQL, so
    ''' callers pass only the three names that btnUnAssign selects; the ID is sent as a parameter.
    ''' Returns False, after showing the error, when ConnectionOK is False or the command throws.
    ''' </summary>
    Private Function DeleteRecord(ByVal TableID As Integer, ByVal TableName As String) As Boolean
        '''' Inputs: TableID - the ID of the record to be deleted from the Table
        Dim blnReturn As Boolean = False
        Dim objCS As New DBConnectionString
        Dim strconn As String = objCS.DatabaseConnectionString
        If objCS.ConnectionOK Then
            Try
                ' Define delete sql
                Dim strDeleteSql As String
                strDeleteSql = "DELETE FROM " & TableName & " WHERE ID = @TableID"
                Using conn As New SqlClient.SqlConnection(strconn)
                    Using command As New SqlClient.SqlCommand(strDeleteSql, conn)
                        command.Parameters.Add("@TableID", SqlDbType.Int)
                        command.Parameters("@TableID").Value = TableID
                        command.CommandType = CommandType.Text
                        conn.Open()
                        command.ExecuteNonQuery()
                        conn.Close()
                    End Using
                End Using

                blnReturn = True
            Catch ex As Exception
                ErrMsgbox.Show("There was a problem removing the record.  " & vbNewLine & vbNewLine & ex.Message, ex.StackTrace)
            Finally
            End Try
        End If
        Return blnReturn
    End Function

    ''' <summary>
    ''' Inserts a college mapping from the current learning aim to the qualification selected in the
    ''' candidate grid, either as L3VA (college-wide or for this course) or as CA. It then runs the
    ''' EnrolmentMapping procedures and updates the parent grid and the display.
    ''' </summary>
    Private Sub btnAssignQualification_Click(sender As Object, e As EventArgs) Handles btnAssignQualification.Click
        Try
            Dim strSelectedQualification_VAType As String = Me.ExtendedDataGridView1.SelectedCellValue(Me.ExtendedDataGridView1.SelectedRowIndex, "VAType").ToString

            Dim strSelectedQualification_QualificationDescription As String = Me.ExtendedDataGridView1.SelectedCellValue(Me.ExtendedDataGridView1.SelectedRowIndex, "QualificationDescription").ToString
            Dim strSelectedQualification_QualCode As String = Me.ExtendedDataGridView1.SelectedCellValue(Me.ExtendedDataGridView1.SelectedRowIndex, "QualCode").ToString
            ' A non-zero ID here means the aim already has a row in QualificationLearningAim. The
            ' college-wide L3VA insert below skips itself in that case, so an L3VA assign then
            ' requires the course checkbox.
            Dim intEnrolmentQualID As Integer = GetIntegerValue("SELECT ID FROM QualificationLearningAim WHERE LearningAimRef = @LearningAimRef", TextParameter("@LearningAimRef", m_strLearningAimRef))

            Dim strCourseAdd As String = ""
            If strSelectedQualification_VAType = "L3VA" Then
                If chkAssignCourse.Checked = True Then
                    strCourseAdd = " (Course" & m_strMapCourseL3VA & ")"
                End If
            End If
            ' The parent row's own WholeQualID and CA_LearningAimRef prevent mixing kinds. An aim
            ' carrying a CA ref cannot take an L3VA mapping, and one carrying a WholeQualID cannot
            ' take a CA one.
            If strSelectedQualification_VAType = "L3VA" And Len(VAMapping.ExtendedDataGridView1.SelectedCellValue(SelectedRowIndex, "CA_LearningAimRef").ToString) > 0 Then
                MsgBox("A CA Qualification cannot be mapped to an L3VA Qualification.")
                Exit Sub
            End If
            If strSelectedQualification_VAType = "CA" And Len(VAMapping.ExtendedDataGridView1.SelectedCellValue(SelectedRowIndex, "WholeQualID").ToString) > 0 Then
                MsgBox("An L3VA Qualification cannot be mapped to a CA Qualification.")
                Exit Sub
            End If

            Dim objCS As New DBConnectionString
            Dim strconn As String = objCS.DatabaseConnectionString
            If (MsgBox("Do you wish to map LearningAim '" & m_strLearningAimRef & "' to: " & vbNewLine & strSelectedQualification_QualCode & strCourseAdd & "?", vbQuestion + vbYesNo, "Continue?") = MsgBoxResult.Yes) Then
                If strSelectedQualification_VAType = "L3VA" Then
                    If intEnrolmentQualID > 0 And chkAssignCourse.Checked = False Then
                        MsgBox("The LearningAim must be mapped to a L3VA WholeQualID and Course.  Please tick the Assign Course checkbox to continue mapping.")
                        Exit Sub
                    End If

                    ' 0 is returned when the code is not in QualificationLookup, and that 0 is
                    ' then inserted as the QualificationID.
                    Dim intQualID As Integer = GetIntegerValue("SELECT ID FROM QualificationLookup WHERE WholeQualID = @WholeQualID", TextParameter("@WholeQualID", strSelectedQualification_QualCode))
                    Dim intMapCourseL3VA As Integer = 0
                    ' The course ID is read again for the current year rather than reusing
                    ' m_intMapCourseL3VA. When no course matches it stays 0, and the college-wide
                    ' insert is used even with the checkbox ticked.
                    If chkAssignCourse.Checked And Len(m_strMapCourseL3VA) > 0 Then
                        intMapCourseL3VA = GetIntegerValue("SELECT ID FROM Course WHERE CourseCode = @CourseCode AND AcademicYearID = @AcademicYearID", TextParameter("@CourseCode", m_strMapCourseL3VA), TextParameter("@AcademicYearID", m_strAcademicYearID))
                    End If
                    If objCS.ConnectionOK Then
                        Try
                            Using conn As New SqlClient.SqlConnection(strconn)
                                Dim cmd As New SqlClient.SqlCommand("", conn)
                                ' The course insert skips when the aim already has any
                                ' qualification for that course. The college-wide insert skips
                                ' when this exact pair exists or the aim is in
                                ' QualificationLearningAim. In either skip ExecuteNonQuery inserts
                                ' nothing and raises no error, so the success path still follows.
                                If chkAssignCourse.Checked And intMapCourseL3VA > 0 Then
                                    cmd = New SqlClient.SqlCommand("INSERT QualificationLearningAimCourseCollege(QualificationID, LearningAimRef, CourseID, CreatedBy, CreatedDate) " &
                                               "SELECT @QualificationID, @LearningAimRef, @CourseID, @CreatedBy, GetDate() WHERE NOT EXISTS (SELECT ID FROM QualificationLearningAimCourseCollege WHERE LearningAimRef = @LearningAimRef AND CourseID = @CourseID) ", conn)
                                    m_strMappingTable = "QualificationLearningAimCourseCollege"
                                Else
                                    cmd = New SqlClient.SqlCommand("INSERT QualificationLearningAimCollege(QualificationID, LearningAimRef, CreatedBy, CreatedDate) " &
                                               "SELECT @QualificationID, @LearningAimRef, @CreatedBy, GetDate() WHERE NOT EXISTS (SELECT ID FROM QualificationLearningAimCollege WHERE QualificationID = @QualificationID AND LearningAimRef = @LearningAimRef) " & _
                                               "AND NOT EXISTS (SELECT ID FROM QualificationLearningAim WHERE LearningAimRef = @LearningAimRef) ", conn)
                                    m_strMappingTable = "QualificationLearningAimCollege"
                                End If
                                Using command As SqlClient.SqlCommand = cmd
                                    command.Parameters.Add("@QualificationID", SqlDbType.Int)
                                    command.Parameters("@QualificationID").Value = intQualID
                                    command.Parameters.Add("@LearningAimRef", SqlDbType.VarChar)
                                    command.Parameters("@LearningAimRef").Value = m_strLearningAimRef
                                    command.Parameters.Add("@CreatedBy", SqlDbType.VarChar)
                                    command.Parameters("@CreatedBy").Value = GlobalVariables.SystemUserName
                                    ' @CourseID is added only for the course insert, the one
                                    ' statement that references it.
                                    If chkAssignCourse.Checked And intMapCourseL3VA > 0 Then
                                        command.Parameters.Add("@CourseID", SqlDbType.Int)
                                        command.Parameters("@CourseID").Value = intMapCourseL3VA
                                    End If
                                    command.CommandType = CommandType.Text
                                    conn.Open()
                                    command.ExecuteNonQuery()
                                    conn.Close()
                                End Using
                            End Using
                            ' The display and parent-grid updates run after the insert but before
                            ' the procedures, so they remain even if a procedure reports an error
                            ' below.
                            m_strMapQualificationL3VA = strSelectedQualification_QualCode
                            If intMapCourseL3VA > 0 Then
                                Me.txtMapQualification.Text = strSelectedQualification_QualCode & " - " & strSelectedQualification_QualificationDescription & " (" & m_strMapCourseL3VA & ")"
                            Else
                                Me.txtMapQualification.Text = strSelectedQualification_QualCode & " - " & strSelectedQualification_QualificationDescription
                            End If

                            btnUnAssign.Visible = True
                            VAMapping.ExtendedDataGridView1.UpdateValue(SelectedRowIndex, "WholeQualID", strSelectedQualification_QualCode)
                            VAMapping.ExtendedDataGridView1.UpdateValue(SelectedRowIndex, "IsQualMapped", "Y")
                            VAMapping.ExtendedDataGridView1.UpdateValue(SelectedRowIndex, "IsQualMappedManually", "Y")
                            VAMapping.ExtendedDataGridView1.UpdateValue(SelectedRowIndex, "VAType", "L3VA")
                            VAMapping.ExtendedDataGridView1.Select()
                        Catch ex As Exception
                            ErrMsgbox.Show(ex.Message, ex.StackTrace)
                            Exit Sub
                        Finally
                            objCS = Nothing
                        End Try
                    End If
                    ' Run sp to post mapping for Enrolment.WholeQualID
                    Dim strError As String = EnrolmentMapping.Run_sp_MapEnrolmentWithQualID(m_strAcademicYearID)
                    If Len(strError) = 0 Then strError = EnrolmentMapping.Run_sp_MapEnrolmentGrade_forQualID(intQualID)

                    If Len(strError) > 0 Then
                        ErrMsgbox.Show(strError, strError)
                        Exit Sub
                    Else
                        ' update display information
                        TimerDisplay.Interval = 12000
                        Me.lblSaveInfo.Text = "Qualification Assigned Successfully"
                        Me.lblSaveInfo.Visible = True
                        TimerDisplay.Enabled = True
                        Me.Panel_QualMapping.Visible = False
                        btnUnAssign.Visible = True
                        Me.ExtendedDataGridView1.ClearFilter()
                    End If

                Else
                    ' A VAType other than L3VA or CA does nothing after the confirmation.
                    If strSelectedQualification_VAType = "CA" Then
                        If objCS.ConnectionOK Then
                            Try
                                Using conn As New SqlClient.SqlConnection(strconn)
                                    Dim cmd As New SqlClient.SqlCommand("", conn)
                                    ' The CA insert skips only an identical CA ref and aim pair,
                                    ' so the same aim with a different CA ref is inserted as
                                    ' another row.
                                    cmd = New SqlClient.SqlCommand("INSERT CA_LearningAimMappingCollege (CA_LearningAimRef, LearningAimRef, CreatedBy, CreatedDate) " &
                                                                   "SELECT @CA_LearningAimRef, @LearningAimRef, @CreatedBy, GetDate() " &
                                                                   "WHERE NOT EXISTS (SELECT ID FROM CA_LearningAimMappingCollege WHERE CA_LearningAimRef = @CA_LearningAimRef AND LearningAimRef = @LearningAimRef)", conn)
                                    m_strMappingTable = "CA_LearningAimMappingCollege"
                                    Using command As SqlClient.SqlCommand = cmd
                                        command.Parameters.Add("@CA_LearningAimRef", SqlDbType.VarChar)
                                        command.Parameters("@CA_LearningAimRef").Value = strSelectedQualification_QualCode
                                        command.Parameters.Add("@LearningAimRef", SqlDbType.VarChar)
                                        command.Parameters("@LearningAimRef").Value = m_strLearningAimRef
                                        command.Parameters.Add("@CreatedBy", SqlDbType.VarChar)
                                        command.Parameters("@CreatedBy").Value = GlobalVariables.SystemUserName
                                        command.CommandType = CommandType.Text
                                        conn.Open()
                                        command.ExecuteNonQuery()
                                        conn.Close()
                                    End Using
                                End Using
                                m_strMapQualificationCA = strSelectedQualification_QualCode
                                Me.txtMapQualification.Text = strSelectedQualification_QualCode & " - " & strSelectedQualification_QualificationDescription
                                btnUnAssign.Visible = True
                                VAMapping.ExtendedDataGridView1.UpdateValue(SelectedRowIndex, "CA_LearningAimRef", strSelectedQualification_QualCode)
                                VAMapping.ExtendedDataGridView1.UpdateValue(SelectedRowIndex, "IsQualMapped", "Y")
                                VAMapping.ExtendedDataGridView1.UpdateValue(SelectedRowIndex, "IsQualMappedManually", "Y")
                                VAMapping.ExtendedDataGridView1.UpdateValue(SelectedRowIndex, "VAType", "CA")
                                VAMapping.ExtendedDataGridView1.Select()
                            Catch ex As Exception
                                ErrMsgbox.Show(ex.Message, ex.StackTrace)
                                Exit Sub
                            Finally
                                objCS = Nothing
                            End Try
                        End If
                        ' Run sp to post mapping for CA LearningAimRef
                        Dim strError As String = EnrolmentMapping.Run_sp_MapEnrolmentWithCA_LearningAim(m_strAcademicYearID)
                        If Len(strError) = 0 Then strError = EnrolmentMapping.Run_sp_MapEnrolmentGrade_forCA_LearningAimRef(strSelectedQualification_QualCode)

                        If Len(strError) > 0 Then
                            ErrMsgbox.Show(strError, strError)
                            Exit Sub
                        Else
                            ' update display information
                            TimerDisplay.Interval = 12000
                            Me.lblSaveInfo.Text = "CA LearningAimRef Assigned Successfully"
                            Me.lblSaveInfo.Visible = True
                            TimerDisplay.Enabled = True
                            Me.Panel_QualMapping.Visible = False
                            btnUnAssign.Visible = True
                            Me.ExtendedDataGridView1.ClearFilter()
                        End If
                    End If
                End If
                ' By this point m_strMappingTable and the m_strMapQualification field for the
                ' chosen kind are set, and the tooltip queries need both.
                If btnUnAssign.Visible = True Then
                    ' add mapping information to tooltip
                    btnUnassignTooltipInfo()
                End If
            End If
        Catch ex As Exception
            ErrMsgbox.Show("There was a problem assigning the Qualification." & vbNewLine & vbNewLine & ex.Message, ex.StackTrace)
        End Try
    End Sub

    Private Sub ImgInformationAssign_Click(sender As Object, e As EventArgs) Handles ImgInformationAssign.Click
        Try
            MsgBox("Assign Qualification button:" & vbNewLine & "When a Qualification is selected from the list above, press the button to assign the Qualification to the Enrolment Learning Aim." & vbNewLine & vbNewLine &
                   "All mapped Enrolment Learning Aims are displayed on the Qualification - Learning Aim Mapping / CA Learning Aim Mapping screens." & vbNewLine & "You may map Qualifications to combinations of Learning Aims and Course Codes for L3VA only.", vbInformation, GlobalVariables.ApplicationName)
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    Private Sub ImgMappingInfo_Click(sender As Object, e As EventArgs) Handles ImgMappingInfo.Click
        Try
            MsgBox("To select a suitable mapping, first filter for the same size and level as your enrolment learning aim." & vbNewLine & vbNewLine &
                   "Then search for those with the same range of grades." & vbNewLine &
                   "Finally, where possible, search for a similar subject.", vbInformation, GlobalVariables.ApplicationName)
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Asks spVAMapping_SuggestGradeRange for grade ranges that match the Ofqual scale, then
    ''' filters the candidate grid to them. Each value is quoted and followed by a comma, and the
    ''' last comma is trimmed, so rows P and M become " 'P', 'M'" and give GradeRange IN ( 'P',
    ''' 'M'). With no rows, the grid is left as it was.
    ''' </summary>
    Private Sub btnSuggestGradeRange_Click(sender As Object, e As EventArgs) Handles btnSuggestGradeRange.Click
        Cursor.Current = Cursors.WaitCursor
        Try
            Dim dtSuggestedGradeRange As DataTable = GetSuggestedGradeRange()

            Dim strGradeRange As String = ""
            If dtSuggestedGradeRange.Rows.Count > 0 Then
                Dim intRowCount As Integer = dtSuggestedGradeRange.Rows.Count
                Dim i As Integer = 0
                For i = 0 To intRowCount - 1
                    strGradeRange = strGradeRange & " " & SqlStringLiteral(dtSuggestedGradeRange.Rows(i)(0).ToString) & ","
                Next
                If Len(strGradeRange) > 0 Then strGradeRange = Mid(strGradeRange, 1, Len(strGradeRange) - 1)
            End If

            If Len(strGradeRange) > 0 Then
                ' Apply filter for the suggested grade ranges
                Dim alFilterFields As New ArrayList
                alFilterFields.Add("GradeRange IN (" & strGradeRange & ")")
                ExtendedDataGridView1.DefaultFilter(alFilterFields)
                LoadQualGrid()
            End If
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        Finally
            Cursor.Current = Cursors.Default
        End Try
    End Sub


    Private Function GetSuggestedGradeRange() As DataTable
        Dim dt As New DataTable
        Try

            Dim strSQL As String
            strSQL = "EXEC spVAMapping_SuggestGradeRange @GradeScale"

            Dim objCS As New DBConnectionString
            Dim strconn As String = objCS.DatabaseConnectionString
            If objCS.ConnectionOK Then
                Using conn As New SqlClient.SqlConnection(strconn)
                    Using command As New SqlClient.SqlCommand(strSQL, conn)
                        command.CommandType = CommandType.Text
                        command.Parameters.AddWithValue("@GradeScale", txtOfqualGradeScale.Text.ToString)
                        Using adapter As New SqlClient.SqlDataAdapter(command)
                            Using dt
                                adapter.Fill(dt)
                            End Using
                        End Using
                    End Using
                End Using
            End If
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
        Return dt
    End Function

    ''' <summary>
    ''' Shows the same suggestions one per line with an explanation, without applying any filter.
    ''' </summary>
    Private Sub GradeRangeInfo_Click(sender As Object, e As EventArgs) Handles GradeRangeInfo.Click
        Try
            Dim dtSuggestedGradeRange As DataTable = GetSuggestedGradeRange()

            Dim strGradeRange As String = ""
            If dtSuggestedGradeRange.Rows.Count > 0 Then
                Dim intRowCount As Integer = dtSuggestedGradeRange.Rows.Count
                Dim i As Integer = 0
                For i = 0 To intRowCount - 1
                    strGradeRange = strGradeRange & dtSuggestedGradeRange.Rows(i)(0).ToString & vbNewLine
                Next
                If Len(strGradeRange) > 0 Then strGradeRange = Mid(strGradeRange, 1, Len(strGradeRange) - 1)
            End If
            MsgBox("Using the Ofqual Grading Scale, the suggested Grade Ranges are: " & vbNewLine & strGradeRange & vbNewLine &
                   "Pressing the button will apply a filter (over-riding any existing filter) for these grade ranges.  Then you will need to filter for size and equivalence to find a suitable mapping.", vbInformation, GlobalVariables.ApplicationName)
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Sets the unassign button's tooltip to who created the shown mapping and when, querying the
    ''' table named in m_strMappingTable by the same keys btnUnAssign uses. Empty results become
    ''' n/a, and any error is swallowed so the tooltip keeps its earlier text. CreatedDate is turned
    ''' into text with ToString, so its format follows the current culture.
    ''' </summary>
    Private Sub btnUnassignTooltipInfo()
        If Len(m_strMappingTable) > 0 Then
            Try
                Dim strCreatedBy As String = ""
                Dim strCreatedDate As String = ""

                ' set  table to be deleted from
                Select Case m_strMappingTable
                    Case "CA_LearningAimMappingCollege"
                        strCreatedBy = GetStringValue("SELECT CreatedBy FROM CA_LearningAimMappingCollege WHERE LearningAimRef = @LearningAimRef AND CA_LearningAimRef = @CA_LearningAimRef", TextParameter("@LearningAimRef", m_strLearningAimRef), TextParameter("@CA_LearningAimRef", m_strMapQualificationCA))
                        strCreatedDate = GetStringValue("SELECT CreatedDate FROM CA_LearningAimMappingCollege WHERE LearningAimRef = @LearningAimRef AND CA_LearningAimRef = @CA_LearningAimRef", TextParameter("@LearningAimRef", m_strLearningAimRef), TextParameter("@CA_LearningAimRef", m_strMapQualificationCA))
                    Case "QualificationLearningAimCollege"
                        strCreatedBy = GetStringValue("SELECT CreatedBy FROM QualificationLearningAimCollege QAC INNER JOIN QualificationLookup Q ON Q.ID = QAC.QualificationID WHERE Q.WholeQualID = @WholeQualID AND LearningAimRef = @LearningAimRef", TextParameter("@WholeQualID", m_strMapQualificationL3VA), TextParameter("@LearningAimRef", m_strLearningAimRef))
                        strCreatedDate = GetStringValue("SELECT CreatedDate FROM QualificationLearningAimCollege QAC INNER JOIN QualificationLookup Q ON Q.ID = QAC.QualificationID WHERE Q.WholeQualID = @WholeQualID AND LearningAimRef = @LearningAimRef", TextParameter("@WholeQualID", m_strMapQualificationL3VA), TextParameter("@LearningAimRef", m_strLearningAimRef))
                    Case "QualificationLearningAimCourseCollege"
                        strCreatedBy = GetStringValue("SELECT CreatedBy FROM QualificationLearningAimCourseCollege QACC INNER JOIN QualificationLookup Q ON Q.ID = QACC.QualificationID WHERE Q.WholeQualID = @WholeQualID AND LearningAimRef = @LearningAimRef AND CourseID = @CourseID", TextParameter("@WholeQualID", m_strMapQualificationL3VA), TextParameter("@LearningAimRef", m_strLearningAimRef), IntegerParameter("@CourseID", m_intMapCourseL3VA))
                        strCreatedDate = GetStringValue("SELECT CreatedDate FROM QualificationLearningAimCourseCollege QACC INNER JOIN QualificationLookup Q ON Q.ID = QACC.QualificationID WHERE Q.WholeQualID = @WholeQualID AND LearningAimRef = @LearningAimRef AND CourseID = @CourseID", TextParameter("@WholeQualID", m_strMapQualificationL3VA), TextParameter("@LearningAimRef", m_strLearningAimRef), IntegerParameter("@CourseID", m_intMapCourseL3VA))
                End Select

                If strCreatedBy = "" Then strCreatedBy = "n/a"
                If strCreatedDate = "" Then strCreatedDate = "n/a"
                ' Add info to ToolTip
                Dim newToolTip As ToolTip = m_ToolTip
                newToolTip.SetToolTip(Me.btnUnAssign, "Mapping created by: " & strCreatedBy & vbNewLine & "Created Date: " & strCreatedDate)
            Catch ex As Exception

            End Try
        End If
    End Sub

    ''' <summary>
    ''' Builds a VarChar parameter and sends Nothing as an empty string, so queries compare against
    ''' '' rather than NULL. A new SqlParameter is built for each call because a parameter object
    ''' can belong to only one command's collection.
    ''' </summary>
    Private Function TextParameter(ByVal name As String, ByVal value As String) As SqlClient.SqlParameter
        Dim parameter As New SqlClient.SqlParameter(name, SqlDbType.VarChar)
        parameter.Value = If(value, "")
        Return parameter
    End Function

    Private Function IntegerParameter(ByVal name As String, ByVal value As Integer) As SqlClient.SqlParameter
        Dim parameter As New SqlClient.SqlParameter(name, SqlDbType.Int)
        parameter.Value = value
        Return parameter
    End Function

    ''' <summary>
    ''' Quotes text for embedding in SQL by doubling single quotes, and turns Nothing into ''. For
    ''' example, AB'12 becomes 'AB''12'.
    ''' </summary>
    Private Function SqlStringLiteral(ByVal value As String) As String
        Return "'" & If(value, "").Replace("'", "''") & "'"
    End Function

    ''' <summary>
    ''' Runs a query and returns the first column of the first row. Nothing comes back for no rows,
    ''' for a False ConnectionOK, or for an exception (after showing it), so callers cannot tell
    ''' these cases apart.
    ''' </summary>
    Private Function GetScalarValue(ByVal strSQL As String, ByVal ParamArray parameters() As SqlClient.SqlParameter) As Object
        Dim objCS As New DBConnectionString
        Dim strconn As String = objCS.DatabaseConnectionString
        If Not objCS.ConnectionOK Then Return Nothing
        Try
            Using conn As New SqlClient.SqlConnection(strconn)
                Using command As New SqlClient.SqlCommand(strSQL, conn)
                    command.CommandType = CommandType.Text
                    command.Parameters.AddRange(parameters)
                    conn.Open()
                    Return command.ExecuteScalar()
                End Using
            End Using
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Maps Nothing and DBNull to an empty string. The Len tests in LoadInformation rely on this to
    ''' treat missing rows, NULLs and failures alike as not mapped.
    ''' </summary>
    Private Function GetStringValue(ByVal strSQL As String, ByVal ParamArray parameters() As SqlClient.SqlParameter) As String
        Dim value As Object = GetScalarValue(strSQL, parameters)
        If value Is Nothing OrElse IsDBNull(value) Then Return ""
        Return value.ToString
    End Function

    ''' <summary>
    ''' Maps Nothing and DBNull to 0. CInt on any other value, such as a non-numeric string, throws
    ''' to the caller's handler.
    ''' </summary>
    Private Function GetIntegerValue(ByVal strSQL As String, ByVal ParamArray parameters() As SqlClient.SqlParameter) As Integer
        Dim value As Object = GetScalarValue(strSQL, parameters)
        If value Is Nothing OrElse IsDBNull(value) Then Return 0
        Return CInt(value)
    End Function

End Class
