' Shows the detail of one estimated/actual value-added record chosen in the parent analysis grid.
' It covers the student's entry (QOE) points, a national entry-versus-exit points line chart with
' the student's entry points marked, the qualification's grade-points scheme and an editable copy
' of the stored points. Load and the Back/Next buttons resolve the parent grid's selected record
' ID to an EnrolmentID and StudentID, then run the same refresh chain; CalculateTotalQOE must run
' before PopulateOtherData and PopulateEditablePointsTab because it fills the class-level points
' fields, flags and text boxes they read. The year that decides the displayed points scale comes
' from the parent form's combo box, while the chart year comes from this form's own combo box.
' That combo's change handler redraws only the chart, qualification details and grades. Saving
' writes the edited points straight to StudentEntryLearningAimPoints and does not refresh the
' displayed values.
Imports System.ComponentModel

Public Class Est_Act_VAAnalysis_Details
    Private m_ExtendedDataGridSelectedValue As Integer = 0
    Private SelectedRowIndex As Integer
    ''' <summary>
    ''' ID of the EstActVA row being shown, taken from the parent grid's selected record; the
    ''' enrolment, cohort and frozen-year lookups all start from it.
    ''' </summary>
    Private EstActVAID As Integer
    ''' <summary>
    ''' Enrolment of the shown record, looked up from EstActVAID; qualification, CA learning aim, VA
    ''' type and national-data year are all read through it.
    ''' </summary>
    Private EnrolmentID As Integer
    ''' <summary>
    ''' Entry points for all qualifications and for GCSEs only on the older points scale, set by
    ''' CalculateTotalQOE and read by PopulateOtherData to place the chart marker. Assigning Nothing
    ''' to a Decimal gives 0, so 0 here means no usable value, and the marker is drawn only for
    ''' values above 0.
    ''' </summary>
    Private decQOEAll As Decimal = Nothing
    Private decQOEGCSE As Decimal = Nothing

    ''' <summary>
    ''' Same two values on the scale computed from the Pointsfrom1718 columns; PopulateOtherData
    ''' uses them when the chart year number is 2017 or later.
    ''' </summary>
    Private decQOEAll_from1718 As Decimal = Nothing
    Private decQOEGCSE_from1718 As Decimal = Nothing
    ''' <summary>
    ''' A single strip line reused for every record: PopulateOtherData repositions it and adds it to
    ''' the X axis only if it is not already there, and Back/Next remove it before redrawing.
    ''' </summary>
    Private stripline As New DataVisualization.Charting.StripLine
    ''' <summary>
    ''' Year number of the academic year selected on the parent form, set in CalculateTotalQOE; 2018
    ''' or later selects the Pointsfrom1718 figures for display and for the editable tab's reference
    ''' grid and averages.
    ''' </summary>
    Private AcYrNo As Integer = 0
    ''' <summary>
    ''' ID of the student's StudentEntryLearningAimPoints row as text; a non-empty value is the test
    ''' for whether stored (imported or edited) points exist.
    ''' </summary>
    Private StudentPointsRecord As String = ""
    Private StudentID As Integer = 0
    ''' <summary>
    ''' True when the GCSE figure shown came from the stored points rather than being calculated
    ''' from the entry learning aims; PopulateOtherData then converts the stored value with a
    ''' database function for older chart years.
    ''' </summary>
    Private IsSELAP As Boolean = False
    ''' <summary>
    ''' Copy of AcYrNo kept for PopulateOtherData, which checks it together with the chart year to
    ''' decide whether stored points need converting to the older scale.
    ''' </summary>
    Private EstActVA_AcYrNo As Integer = 0
    ''' <summary>
    ''' Averages returned by sp_QOEPointsAverage_ByLearningAimAcYr for the student, two per scale;
    ''' they are overwritten only when the procedure returns exactly one row.
    ''' </summary>
    Private strQOEPointsfrom1718 As String = ""
    Private strQOEPointsGCSEOnlyfrom1718 As String = ""
    Private strQOEPoints As String = ""
    Private strQOEPointsGCSEOnly As String = ""
    ''' <summary>
    ''' Timer that hides the save confirmation label four seconds after a successful save and then
    ''' stops itself.
    ''' </summary>
    Friend WithEvents FormTimerDisplay As New Timer

    ''' <summary>
    ''' Builds the whole screen for the record selected in the parent grid. The order matters:
    ''' BindData sets StudentID and the QOE fields, Load_cboAcademicYearID must fill and preselect
    ''' the year combo before the chart methods read its SelectedValue, and
    ''' PopulateEditablePointsTab copies the QOE text boxes that CalculateTotalQOE filled. Any
    ''' exception stops the remaining steps and is shown in the error dialog.
    ''' </summary>
    Private Sub L3VAStudent_Details_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try

            SelectedRowIndex = Est_Act_VAAnalysis.ExtendedDataGridView1.SelectedRowIndex
            EstActVAID = Est_Act_VAAnalysis.ExtendedDataGridView1.SelectedRecordID

            ' The parent grid only supplies the EstActVA ID, so the enrolment is resolved here;
            ' every later lookup keys off EnrolmentID.
            EnrolmentID = SQLData.GetSingleSQLIntegerValue("SELECT EnrolmentID FROM EstActVA WHERE EstActVA.ID = " & EstActVAID.ToString)

            Call BindData()
            Call Load_cboAcademicYearID()
            Call ShowHideGraph()
            Call PopulateandConfigureChart()
            Call PopulateOtherData()
            Call PopulateGrades()


            ' The change handler is attached only after the combo has been bound and preselected,
            ' so setting its DataSource and SelectedValue during load does not trigger a redraw.
            ' From here on, each year change redraws the chart, qualification details and grades.
            AddHandler Me.cboAcademicYearID.SelectedIndexChanged, AddressOf Me.cboAcademicYearID_SelectedIndexChanged

            Call PopulateEditablePointsTab()
        Catch excep As Exception
            ErrMsgbox.Show(excep.Message, excep.StackTrace)

        End Try
    End Sub

    ''' <summary>
    ''' Switches the layout on whether the enrolment has an L3VA qualification: QualificationID 0
    ''' means a CA record, which gets the CA national data grid instead of the chart and year
    ''' selector. PopulateandConfigureChart, PopulateOtherData and PopulateGrades run afterwards and
    ''' may change visibility and Label6 again, so this only sets the starting state.
    ''' </summary>
    Private Sub ShowHideGraph()
        Try

            Dim QualificationID As Integer = SQLData.GetSingleSQLIntegerValue("SELECT QualificationID FROM Enrolment WHERE ID = " & EnrolmentID.ToString)

            If QualificationID = 0 Then
                Label6.Text = "No graph can be shown because this a CA (Completion-Attainment) Record."
                cboAcademicYearID.Visible = False
                Chart1.Visible = False
                Label4.Visible = False
                Label5.Visible = False
                txtNoDisplayMessage.Visible = False
                DetailsDataGrid1.Visible = True
                txtDescription.Visible = False
                txtWholeQualID.Visible = False
            Else
                Label6.Text = "Show the Value Added Graph based on values published for Academic Year"
                cboAcademicYearID.Visible = True
                Chart1.Visible = True
                Label4.Visible = True
                Label5.Visible = True
                txtNoDisplayMessage.Visible = True
                DetailsDataGrid1.Visible = False
                txtDescription.Visible = True
                txtWholeQualID.Visible = True
            End If
        Catch excep As Exception
            ErrMsgbox.Show(excep.Message, excep.StackTrace)

        End Try
    End Sub
    ''' <summary>
    ''' Preselects the year combo with the record's most recent national data year. It is used on
    ''' Back/Next, where the change handler is already attached, so a changed selection also
    ''' triggers a redraw. A blank year leaves the current selection as it is.
    ''' </summary>
    Private Sub SelectMostRecentNationalDataYearforGraph()
        Dim MostRecentNationalDataYear As String = SQLData.GetSingleSQLStringValue("SELECT MostRecentNationalDataYear FROM EstActVA WHERE EnrolmentID = " & EnrolmentID.ToString)

        If Not String.IsNullOrWhiteSpace(MostRecentNationalDataYear) Then
            cboAcademicYearID.SelectedValue = MostRecentNationalDataYear


        End If

    End Sub
    ''' <summary>
    ''' Binds the student's QOE summary grid, titles the form with the student's reference and name,
    ''' then recalculates the QOE points. StudentID is set here and read by CalculateTotalQOE,
    ''' PopulateEditablePointsTab, the averages procedure and Save, so this must run first on every
    ''' record change.
    ''' </summary>
    Private Sub BindData()
        Try

            Dim ColumnSpecification As New DataSourceColumnSpecification()

            ExtendedDataGridView1.DataSource = "vStudentQOESummary"
            ExtendedDataGridView1.ColumnArrayList = ColumnSpecification.vStudentQOESummaryColumnList
            StudentID = SQLData.GetSingleSQLIntegerValue("SELECT StudentID FROM vEnrolment WHERE vEnrolment.ID = " & EnrolmentID.ToString)
            ' Filters the summary to the current student; StudentID is an integer, so the clause
            ' is built by concatenation.
            ExtendedDataGridView1.WhereClause = "StudentID = " & StudentID
            ExtendedDataGridView1.BindGrid()


            ' ISNULL on each part stops one missing name piece from making the whole SQL
            ' concatenation NULL.
            Dim StudentName As String = SQLData.GetSingleSQLStringValue("Select ISNULL(StudentRef,'') + ' ' + ISNULL(Forenames,'') + ' ' + ISNULL(Surname,'') FROM Student WHERE ID = " & StudentID.ToString)
            Me.Text = "Details - " & StudentName

            ' Cleared only when the summary has rows; on the normal path CalculateTotalQOE below
            ' overwrites both boxes in every branch anyway.
            If ExtendedDataGridView1.RowCount > 0 Then
                txtQOEAll.Text = ""
                txtQOEGCSE.Text = ""

            End If
            Call CalculateTotalQOE(StudentID)

        Catch excep As Exception
            ErrMsgbox.Show(excep.Message, excep.StackTrace)

        End Try
    End Sub
    ''' <summary>
    ''' Works out the student's entry points four ways, GCSE-only and all qualifications, each on
    ''' the older Points and the newer Pointsfrom1718 scale. It then chooses between these
    ''' calculated figures and the stored (imported or edited) ones according to system setting flag
    ''' 5 and whether a stored points row exists. It fills the two display boxes, the info labels,
    ''' IsSELAP and the four decQOE fields. The string "9999" serves throughout as a not-available
    ''' marker and is blanked from the boxes at the end.
    ''' </summary>
    Private Sub CalculateTotalQOE(ByVal StudentID As Integer)

        ' Each total starts at the 9999 marker; the locals are strings, so decimal results become
        ' text on assignment and are later compared with 9999 as numbers.
        Dim Ttl_QOEPointsGCSEOnly As String = "9999"
        Dim Ttl_QOEPointsAll As String = "9999"
        Dim Ttl_QOEPointsGCSEOnlyfrom1718 As String = "9999"
        Dim Ttl_QOEPointsAllfrom1718 As String = "9999"
        ' The year comes from the parent form's combo, not this form's, so the displayed scale
        ' follows the analysis screen while the chart follows the local selection.
        Dim cboacademicyear As String = Est_Act_VAAnalysis.cboAcademicYearID.SelectedValue.ToString
        AcYrNo = SQLData.GetSingleSQLIntegerValue("SELECT AcademicYear.AcademicYearNo FROM AcademicYear WHERE AcademicYear.AcademicYearID = '" & Replace(cboacademicyear.ToString, "'", "''") & "'")
        EstActVA_AcYrNo = AcYrNo
        StudentPointsRecord = SQLData.GetSingleSQLStringValue("SELECT ID FROM StudentEntryLearningAimPoints WHERE StudentID = " & StudentID.ToString)
        ' Flag 5 is read as an integer and converted to text; "-1" means stored points take
        ' precedence over points calculated from the entry learning aims.
        Dim QOESystemSettingValue As String = SQLData.GetSingleSQLIntegerValue("SELECT Value FROM SystemSettingFlag WHERE ID = 5")

        If QOESystemSettingValue = "-1" Then
            lblQOESystemSettingInfo.Text = "Use Imported, pre-calculated QOE Points in preference to Student Quals on Entry."
        Else
            lblQOESystemSettingInfo.Text = "Use Points Calculated from Student Quals on Entry in preference to Imported / Edited QOE Points."
        End If

        ' Flag 9 only changes the explanatory label in this form.
        If CStr(SQLData.GetSingleSQLIntegerValue("SELECT Value FROM SystemSettingFlag WHERE ID = 9")) = "-1" Then
            lblQOESystemSettingInfo2.Text = "QOE Points Import - Imported points overwrite edited points."
        Else
            lblQOESystemSettingInfo2.Text = "QOE Points Import - Imported points do not overwrite edited points."
        End If

        ' Reset on each call so the previous record's value cannot carry over; only the branches
        ' that show stored GCSE points set it back to True.
        IsSELAP = False
        Dim sum_QOEPointsGCSEOnly As String = ""
        Dim sum_QOEPointsAll As String = ""
        Dim sum_QOEPointsUpdated As String = ""

        ' Stored values are fetched only when a points row exists; otherwise all three stay empty
        ' strings, which the selection below treats as no stored value.
        If Len(StudentPointsRecord) > 0 Then
            sum_QOEPointsGCSEOnly = SQLData.GetSingleSQLStringValue("SELECT QOEPointsGCSEOnly FROM StudentEntryLearningAimPoints WHERE StudentID = " & StudentID.ToString)
            sum_QOEPointsAll = SQLData.GetSingleSQLStringValue("SELECT QOEPointsAll FROM StudentEntryLearningAimPoints WHERE StudentID = " & StudentID.ToString)
            sum_QOEPointsUpdated = SQLData.GetSingleSQLIntegerValue("SELECT QOEPointsUpdated FROM StudentEntryLearningAimPoints WHERE StudentID = " & StudentID.ToString)
        End If

        lblPointsEditedWithinOneGrade.Visible = False

        ' The edited-points label shows only when QOEPointsUpdated reads back as -1.
        If sum_QOEPointsUpdated = "-1" Then
            lblPointsEditedWithinOneGrade.Visible = True
            lblPointsEditedWithinOneGrade.Text = "Points have been edited within OneGrade"
        End If

        lblPointsInfo.Visible = False

        Try
            ' Average GCSE entry points on the older scale. The student's entry aims are matched
            ' to graded rows by grade and restricted to GCSE types, then total points are divided
            ' by total volume to two decimals. For example, points 78 over volume 2 give 39.00,
            ' and a total volume of 0 gives 0. A failure in the query or the CDec conversion
            ' leaves the 9999 marker.
            Ttl_QOEPointsGCSEOnly = CDec(SQLData.GetSingleSQLStringValue("
                                                    SELECT 
                                            CASE Sum(ELATG.Volume) WHEN 0 THEN 0 ELSE CAST(SUM(ELATG.Points)/SUM(ELATG.Volume) AS DECIMAL(19,2)) END AS QOEPointsGCSEOnly
                                           FROM 
                                            EntryLearningAimTypeGrade ELATG
                                            INNER JOIN EntryLearningAimType ELAT
                                            ON ELATG.EntryLearningAimTypeID = ELAT.ID
                                             INNER JOIN EntryLearningAim ELA
                                             ON ELAT.ID = ELA.EntryLearningAimTypeID
                                              INNER JOIN vStudentEntryLearningAim SELA
                                              ON SELA.EntryLearningAimRef = ELA.EntryLearningAimRef
                                               INNER JOIN Student S
                                               ON S.ID = SELA.StudentID
                                           AND ELATG.Grade = SELA.Grade
                                           AND ELAT.GCSE = 1 --GCSE
                                           AND S.ID = " & StudentID.ToString))
        Catch
            Ttl_QOEPointsGCSEOnly = 9999
        End Try

        Try
            ' Same GCSE average, using the Pointsfrom1718 column instead of Points.
            Ttl_QOEPointsGCSEOnlyfrom1718 = CDec(SQLData.GetSingleSQLStringValue("
                                                    SELECT 
                                            CASE Sum(ELATG.Volume) WHEN 0 THEN 0 ELSE CAST(SUM(ELATG.Pointsfrom1718)/SUM(ELATG.Volume) AS DECIMAL(19,2)) END AS QOEPointsGCSEOnly
                                           FROM 
                                            EntryLearningAimTypeGrade ELATG
                                            INNER JOIN EntryLearningAimType ELAT
                                            ON ELATG.EntryLearningAimTypeID = ELAT.ID
                                             INNER JOIN EntryLearningAim ELA
                                             ON ELAT.ID = ELA.EntryLearningAimTypeID
                                              INNER JOIN vStudentEntryLearningAim SELA
                                              ON SELA.EntryLearningAimRef = ELA.EntryLearningAimRef
                                               INNER JOIN Student S
                                               ON S.ID = SELA.StudentID
                                           AND ELATG.Grade = SELA.Grade
                                           AND ELAT.GCSE = 1 --GCSE
                                           AND S.ID = " & StudentID.ToString))
        Catch
            Ttl_QOEPointsGCSEOnlyfrom1718 = 9999
        End Try

        ' Chooses the GCSE display value. For parent years numbered 2018 or later the calculated
        ' candidate is the Pointsfrom1718 figure, otherwise the Points figure. With a stored row,
        ' flag 5 at -1 forces the stored value; otherwise the calculated one is used unless it is
        ' 9999, and then stored points are the fallback. Without a stored row the calculated
        ' figure is shown even if it is 9999, which is blanked later. Every branch that shows
        ' stored points sets IsSELAP and shows lblPointsInfo.
        If AcYrNo >= 2018 Then
            If Len(StudentPointsRecord) > 0 Then
                If QOESystemSettingValue = "-1" Then
                    txtQOEGCSE.Text = sum_QOEPointsGCSEOnly.ToString
                    lblPointsInfo.Visible = True
                    lblEditPointsInfo.Text = "Points from Import / Edited directly are being used (System Setting says use Points rather than use calculated points from QOE)"
                    IsSELAP = True
                ElseIf Len(Ttl_QOEPointsGCSEOnlyfrom1718.ToString) > 0 And Ttl_QOEPointsGCSEOnlyfrom1718 <> 9999 Then
                    txtQOEGCSE.Text = Ttl_QOEPointsGCSEOnlyfrom1718.ToString
                    lblEditPointsInfo.Text = "Calculated Points from QOE are used"
                Else
                    txtQOEGCSE.Text = sum_QOEPointsGCSEOnly.ToString
                    lblPointsInfo.Visible = True
                    lblEditPointsInfo.Text = "Points from Import / Edited directly are being used"
                    IsSELAP = True
                End If

            Else
                txtQOEGCSE.Text = Ttl_QOEPointsGCSEOnlyfrom1718.ToString
                lblEditPointsInfo.Text = "Calculated Points from QOE are used"
            End If
        ElseIf Len(StudentPointsRecord) > 0 Then
            If QOESystemSettingValue = "-1" Then
                txtQOEGCSE.Text = sum_QOEPointsGCSEOnly.ToString
                lblPointsInfo.Visible = True
                lblEditPointsInfo.Text = "Points from Import / Edited directly are being used (System Setting says use Points rather than use calculated points from QOE)"
                IsSELAP = True
            ElseIf Len(Ttl_QOEPointsGCSEOnly.ToString) > 0 And Ttl_QOEPointsGCSEOnly <> 9999 Then
                txtQOEGCSE.Text = Ttl_QOEPointsGCSEOnly.ToString
                lblEditPointsInfo.Text = "Calculated Points from QOE are used"
            Else
                txtQOEGCSE.Text = sum_QOEPointsGCSEOnly.ToString
                lblPointsInfo.Visible = True
                lblEditPointsInfo.Text = "Points from Import / Edited directly are being used"
                IsSELAP = True
            End If


        Else
            txtQOEGCSE.Text = Ttl_QOEPointsGCSEOnly.ToString
            lblEditPointsInfo.Text = "Calculated Points from QOE are used"
            IsSELAP = False
        End If

        Try
            ' All-qualification average on the older scale: the same query as the GCSE one but
            ' without the GCSE type filter.
            Ttl_QOEPointsAll = CDec(SQLData.GetSingleSQLStringValue("
                                                    SELECT 
                                            CASE Sum(ELATG.Volume) WHEN 0 THEN 0 ELSE CAST(SUM(ELATG.Points)/SUM(ELATG.Volume) AS DECIMAL(19,2)) END AS QOEPointsGCSEOnly
                                           FROM 
                                            EntryLearningAimTypeGrade ELATG
                                            INNER JOIN EntryLearningAimType ELAT
                                            ON ELATG.EntryLearningAimTypeID = ELAT.ID
                                             INNER JOIN EntryLearningAim ELA
                                             ON ELAT.ID = ELA.EntryLearningAimTypeID
                                              INNER JOIN vStudentEntryLearningAim SELA
                                              ON SELA.EntryLearningAimRef = ELA.EntryLearningAimRef
                                               INNER JOIN Student S
                                               ON S.ID = SELA.StudentID
                                           AND ELATG.Grade = SELA.Grade
                                           AND S.ID = " & StudentID.ToString))
        Catch
            Ttl_QOEPointsAll = 9999
        End Try

        Try
            ' All-qualification average on the Pointsfrom1718 scale.
            Ttl_QOEPointsAllfrom1718 = CDec(SQLData.GetSingleSQLStringValue("
                                                    SELECT 
                                            CASE Sum(ELATG.Volume) WHEN 0 THEN 0 ELSE CAST(SUM(ELATG.Pointsfrom1718)/SUM(ELATG.Volume) AS DECIMAL(19,2)) END AS QOEPointsGCSEOnly
                                           FROM 
                                            EntryLearningAimTypeGrade ELATG
                                            INNER JOIN EntryLearningAimType ELAT
                                            ON ELATG.EntryLearningAimTypeID = ELAT.ID
                                             INNER JOIN EntryLearningAim ELA
                                             ON ELAT.ID = ELA.EntryLearningAimTypeID
                                              INNER JOIN vStudentEntryLearningAim SELA
                                              ON SELA.EntryLearningAimRef = ELA.EntryLearningAimRef
                                               INNER JOIN Student S
                                               ON S.ID = SELA.StudentID
                                           AND ELATG.Grade = SELA.Grade
                                           AND S.ID = " & StudentID.ToString))
        Catch
            Ttl_QOEPointsAllfrom1718 = 9999
        End Try


        ' Chooses the all-qualification display value by the same rules as the GCSE one but leaves
        ' IsSELAP and lblEditPointsInfo alone, so those reflect the GCSE choice only;
        ' lblPointsInfo is switched on here only for years numbered 2018 or later.
        If AcYrNo >= 2018 Then

            If Len(StudentPointsRecord) > 0 Then
                If QOESystemSettingValue = "-1" Then
                    txtQOEAll.Text = sum_QOEPointsAll.ToString
                    lblPointsInfo.Visible = True
                ElseIf Len(Ttl_QOEPointsAllfrom1718.ToString) > 0 And Ttl_QOEPointsAllfrom1718 <> 9999 Then
                    txtQOEAll.Text = Ttl_QOEPointsAllfrom1718.ToString

                Else
                    txtQOEAll.Text = sum_QOEPointsAll.ToString
                    lblPointsInfo.Visible = True
                End If
            Else
                txtQOEAll.Text = Ttl_QOEPointsAllfrom1718.ToString

            End If

        Else


            If Len(StudentPointsRecord) > 0 Then
                If QOESystemSettingValue = "-1" Then
                    txtQOEAll.Text = sum_QOEPointsAll.ToString
                ElseIf Len(Ttl_QOEPointsAll.ToString) > 0 And Ttl_QOEPointsAll <> 9999 Then
                    txtQOEAll.Text = Ttl_QOEPointsAll.ToString

                Else
                    txtQOEAll.Text = sum_QOEPointsAll.ToString
                End If
            Else
                txtQOEAll.Text = Ttl_QOEPointsAll.ToString

            End If
        End If

        'Get the All and GCSE Points to be used for Estimated, Actual and Comparison value added

        Try
            ' The decQOE fields feed the chart marker and do not depend on the parent year.
            ' decQOEAll always takes the older-scale calculation and decQOEAll_from1718 the newer
            ' one, each with the same stored-versus-calculated precedence as the display. For
            ' example, with a stored row, flag 5 at 0, a calculation of 42.50 and stored "40", the
            ' result is 42.50; had the calculation failed (9999) it would be 40. A conversion
            ' error is swallowed, leaving fields not yet assigned at their earlier values.
            If Len(StudentPointsRecord) > 0 Then
                If QOESystemSettingValue = "-1" Then
                    If Len(sum_QOEPointsAll) > 0 Then
                        decQOEAll = CDec(sum_QOEPointsAll)
                    Else
                        decQOEAll = Nothing
                    End If
                ElseIf (Len(Ttl_QOEPointsAll) > 0) And (Ttl_QOEPointsAll <> 9999) Then
                    decQOEAll = CDec(Ttl_QOEPointsAll)
                ElseIf Len(sum_QOEPointsAll) > 0 Then
                    decQOEAll = CDec(sum_QOEPointsAll)
                Else
                    decQOEAll = Nothing
                End If
            ElseIf (Len(Ttl_QOEPointsAll) > 0) And (Ttl_QOEPointsAll <> 9999) Then
                decQOEAll = CDec(Ttl_QOEPointsAll)
            Else
                decQOEAll = Nothing
            End If

            If Len(StudentPointsRecord) > 0 Then
                If QOESystemSettingValue = "-1" Then
                    If Len(sum_QOEPointsAll) > 0 Then
                        decQOEAll_from1718 = CDec(sum_QOEPointsAll)
                    Else
                        decQOEAll_from1718 = Nothing
                    End If
                ElseIf (Len(Ttl_QOEPointsAllfrom1718) > 0) And (Ttl_QOEPointsAllfrom1718 <> 9999) Then
                    decQOEAll_from1718 = CDec(Ttl_QOEPointsAllfrom1718)
                ElseIf Len(sum_QOEPointsAll) > 0 Then
                    decQOEAll_from1718 = CDec(sum_QOEPointsAll)
                Else
                    decQOEAll_from1718 = Nothing
                End If
            ElseIf (Len(Ttl_QOEPointsAllfrom1718) > 0) And (Ttl_QOEPointsAllfrom1718 <> 9999) Then
                decQOEAll_from1718 = CDec(Ttl_QOEPointsAllfrom1718)
            Else
                decQOEAll_from1718 = Nothing
            End If

        Catch excep As Exception

        End Try

        ' GCSE counterparts of the fields above, with the same precedence: decQOEGCSE uses the
        ' older scale and decQOEGCSE_from1718 the newer one.
        Try
            If Len(StudentPointsRecord) > 0 Then
                If QOESystemSettingValue = "-1" Then
                    If Len(sum_QOEPointsGCSEOnly) > 0 Then
                        decQOEGCSE = CDec(sum_QOEPointsGCSEOnly)
                    Else
                        decQOEGCSE = Nothing
                    End If
                ElseIf (Len(Ttl_QOEPointsGCSEOnly) > 0) And (Ttl_QOEPointsGCSEOnly <> 9999) Then
                    decQOEGCSE = CDec(Ttl_QOEPointsGCSEOnly)
                ElseIf Len(sum_QOEPointsGCSEOnly) > 0 Then
                    decQOEGCSE = CDec(sum_QOEPointsGCSEOnly)
                Else
                    decQOEGCSE = Nothing
                End If
            ElseIf (Len(Ttl_QOEPointsGCSEOnly) > 0) And (Ttl_QOEPointsGCSEOnly <> 9999) Then
                decQOEGCSE = CDec(Ttl_QOEPointsGCSEOnly)
            Else
                decQOEGCSE = Nothing
            End If

            If Len(StudentPointsRecord) > 0 Then
                If QOESystemSettingValue = "-1" Then
                    If Len(sum_QOEPointsGCSEOnly) > 0 Then
                        decQOEGCSE_from1718 = CDec(sum_QOEPointsGCSEOnly)
                    Else
                        decQOEGCSE_from1718 = Nothing
                    End If
                ElseIf (Len(Ttl_QOEPointsGCSEOnlyfrom1718) > 0) And (Ttl_QOEPointsGCSEOnlyfrom1718 <> 9999) Then
                    decQOEGCSE_from1718 = CDec(Ttl_QOEPointsGCSEOnlyfrom1718)
                ElseIf Len(sum_QOEPointsGCSEOnly) > 0 Then
                    decQOEGCSE_from1718 = CDec(sum_QOEPointsGCSEOnly)
                Else
                    decQOEGCSE_from1718 = Nothing
                End If
            ElseIf (Len(Ttl_QOEPointsGCSEOnlyfrom1718) > 0) And (Ttl_QOEPointsGCSEOnlyfrom1718 <> 9999) Then
                decQOEGCSE_from1718 = CDec(Ttl_QOEPointsGCSEOnlyfrom1718)
            Else
                decQOEGCSE_from1718 = Nothing
            End If
            ' Any box still holding the 9999 marker is emptied so it is not displayed. The Info
            ' boxes are checked too, but PopulateEditablePointsTab overwrites them with copies of
            ' the main boxes after this runs.
            If txtQOEGCSE.Text.ToString = "9999" Then
                txtQOEGCSE.Text = ""
            End If
            If txtQOEAll.Text.ToString = "9999" Then
                txtQOEAll.Text = ""
            End If
            If txtQOEGCSEInfo.Text.ToString = "9999" Then
                txtQOEGCSEInfo.Text = ""
            End If
            If txtQOEAllInfo.Text.ToString = "9999" Then
                txtQOEAllInfo.Text = ""
            End If
        Catch excep As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Re-enables the parent form before closing; the Closing handler does the same, so closing by
    ''' other means also restores it.
    ''' </summary>
    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Try
            'Enable the Parent Form
            Est_Act_VAAnalysis.Enabled = True
            Me.Close()
        Catch excep As Exception
            ErrMsgbox.Show(excep.Message, excep.StackTrace)

        End Try

    End Sub
    ''' <summary>
    ''' Runs however the form is closed, including the window's close box, so the parent analysis
    ''' form is re-enabled in every case that reaches this handler.
    ''' </summary>
    Private Sub Est_Act_VAAnalysis_Details_Closing(ByVal sender As Object, ByVal e As CancelEventArgs) Handles Me.Closing
        Try
            'Enable the Parent Form
            Est_Act_VAAnalysis.Enabled = True
        Catch excep As Exception
            ErrMsgbox.Show(excep.Message, excep.StackTrace)

        End Try
    End Sub
    ''' <summary>
    ''' Keeps the form at least 30 pixels from the left and 45 from the top while the main form's
    ''' tab control is on the primary screen. For example, dragging to (10, 20) moves it to (30,
    ''' 45). The screen is judged from Main.TabControl1, not from this form. Setting Location raises
    ''' Move again, but that pass finds the coordinates already in range.
    ''' </summary>
    Private Sub Est_Act_VAAnalysis_Details_Move(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Move
        Try

            'Keep the form clear of the main form's tabs on the primary screen
            Dim ScreenLocation As System.Windows.Forms.Screen = System.Windows.Forms.Screen.FromControl(Main.TabControl1)
            If ScreenLocation.Primary = True Then
                With Me.Location
                    Dim x As Integer = .X
                    Dim y As Integer = .Y
                    If x < 30 Then x = 30
                    If y < 45 Then y = 45
                    Me.Location = New Point(x, y)
                End With
            End If

        Catch excep As Exception
            ErrMsgbox.Show(excep.Message, excep.StackTrace)

        End Try
    End Sub

    ''' <summary>
    ''' Steps the parent grid back one record and rebuilds this form for it. The button stays
    ''' disabled while this runs so repeated clicks cannot start overlapping refreshes, and Finally
    ''' re-enables it even after an error.
    ''' </summary>
    Private Sub btnBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBack.Click
        Try
            btnBack.Enabled = False
            'Call the Parent Form Method to Move to the previous record
            Est_Act_VAAnalysis.ExtendedDataGridView1.MoveBackRecord(True)
            ' The selection is re-read after the move because the parent grid decides which record
            ' is now current.
            SelectedRowIndex = Est_Act_VAAnalysis.ExtendedDataGridView1.SelectedRowIndex
            EstActVAID = Est_Act_VAAnalysis.ExtendedDataGridView1.SelectedRecordID
            EnrolmentID = SQLData.GetSingleSQLIntegerValue("SELECT EnrolmentID FROM EstActVA WHERE EstActVA.ID = " & EstActVAID.ToString)
            Call BindData()
            ' Setting the year may raise SelectedIndexChanged and redraw once for the new record;
            ' the explicit calls below are still needed because an unchanged year raises no event.
            Call SelectMostRecentNationalDataYearforGraph()
            ' The strip line is created with the field, so this check passes; removing it stops
            ' the previous student's marker from staying on the chart when the new record gets
            ' none.
            If Not IsNothing(stripline) Then Me.Chart1.ChartAreas.Item(0).AxisX.StripLines.Remove(stripline)

            Call ShowHideGraph()
            Call PopulateandConfigureChart()
            Call PopulateOtherData()
            Call PopulateGrades()
            Call PopulateEditablePointsTab()
        Catch excep As Exception
            ErrMsgbox.Show(excep.Message, excep.StackTrace)

        Finally
            btnBack.Enabled = True

        End Try
    End Sub
    ''' <summary>
    ''' Mirror of btnBack_Click that moves forward; the same order of refresh steps applies.
    ''' </summary>
    Private Sub btnNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNext.Click
        Try
            btnNext.Enabled = False
            'Call the Parent Form Method to Move to the next record
            Est_Act_VAAnalysis.ExtendedDataGridView1.MoveNextRecord(True)
            SelectedRowIndex = Est_Act_VAAnalysis.ExtendedDataGridView1.SelectedRowIndex
            EstActVAID = Est_Act_VAAnalysis.ExtendedDataGridView1.SelectedRecordID
            EnrolmentID = SQLData.GetSingleSQLIntegerValue("SELECT EnrolmentID FROM EstActVA WHERE EstActVA.ID = " & EstActVAID.ToString)
            Call BindData()
            Call SelectMostRecentNationalDataYearforGraph()
            If Not IsNothing(stripline) Then Me.Chart1.ChartAreas.Item(0).AxisX.StripLines.Remove(stripline)
            Call ShowHideGraph()

            Call PopulateandConfigureChart()
            Call PopulateOtherData()
            Call PopulateGrades()
            Call PopulateEditablePointsTab()
        Catch excep As Exception
            ErrMsgbox.Show(excep.Message, excep.StackTrace)

        Finally
            btnNext.Enabled = True

        End Try
    End Sub

    ''' <summary>
    ''' Draws the national entry-versus-exit points line for the enrolment's qualification in the
    ''' year chosen in this form's combo. A QualificationAcYr row for that qualification and year is
    ''' required. Without one, including CA records with QualificationID 0, the chart and case/band
    ''' fields are hidden and the no-display message shows only for L3VA qualifications. The
    ''' student's marker is added separately by PopulateOtherData.
    ''' </summary>
    Private Sub PopulateandConfigureChart()

        ' Needs a selected year, so Load_cboAcademicYearID must have bound the combo before this
        ' first runs.
        Dim AcademicYearID As String = cboAcademicYearID.SelectedValue.ToString
        Dim QualificationAcYrID As Integer = 0
        Dim QualificationID As Integer = 0


        QualificationID = SQLData.GetSingleSQLIntegerValue("SELECT QualificationID FROM Enrolment WHERE ID = " & EnrolmentID.ToString)
        ' The year ID is text, so quotes are doubled before it is placed in the SQL literal.
        QualificationAcYrID = SQLData.GetSingleSQLIntegerValue("SELECT ID FROM QualificationAcYr WHERE QualificationID = " & QualificationID.ToString & " AND AcademicYearID = '" & Replace(AcademicYearID.ToString, "'", "''") & "'")
        Dim AcademicYearNo As Integer = SQLData.GetSingleSQLIntegerValue("SELECT AcademicYearNo FROM AcademicYear WHERE AcademicYearID = '" & Replace(AcademicYearID.ToString, "'", "''") & "'")

        If QualificationAcYrID > 0 Then
            Chart1.Visible = True
            txtNoDisplayMessage.Visible = False
            Label4.Visible = True
            Label5.Visible = True
            txtCases.Visible = True
            txtBands.Visible = True

            'Clear any previous data
            For Each chartSeries As DataVisualization.Charting.Series In Chart1.Series
                ' Every series is emptied before refilling, so points from the previous record or
                ' year are not kept alongside the new ones.
                chartSeries.Points.Clear()
            Next
            'Populate data for Chart
            Dim dt_Lines As System.Data.DataTable = FillDatatable(QualificationAcYrID)
            Dim YValue As Double = 0

            ' Both coordinates are rounded to one decimal place with midpoints away from zero, so
            ' 3.45 becomes 3.5 and 3.44 becomes 3.4. YValue tracks the largest rounded exit value
            ' to set the top of the Y axis, although the comparison uses the unrounded value. With
            ' no rows it stays 0.
            For Each row In dt_Lines.Rows
                Me.Chart1.Series.Item(0).Points.AddXY(CDbl(Decimal.Round(CDec(row(0)), 1, MidpointRounding.AwayFromZero)), CDbl(Decimal.Round(CDec(row(1)), 1, MidpointRounding.AwayFromZero)))
                If row(1) > YValue Then YValue = CDbl(Decimal.Round(CDec(row(1)), 1, MidpointRounding.AwayFromZero))
            Next

            Me.Chart1.ChartAreas.Item(0).AxisX.RoundAxisValues()
            Me.Chart1.ChartAreas.Item(0).AxisX.MajorGrid.LineDashStyle = DataVisualization.Charting.ChartDashStyle.Dot
            Me.Chart1.ChartAreas.Item(0).AxisY.MajorGrid.LineDashStyle = DataVisualization.Charting.ChartDashStyle.Dot
            Me.Chart1.ChartAreas.Item(0).AxisX.LineColor = Color.DarkSlateBlue
            Me.Chart1.ChartAreas.Item(0).AxisY.LineColor = Color.DarkSlateBlue
            ' The X range follows the points scale: years numbered 2017 or later plot on 0 to 10
            ' and earlier years on 0 to 80, matching the strip widths set in PopulateOtherData.
            If AcademicYearNo >= 2017 Then
                Me.Chart1.ChartAreas.Item(0).AxisX.Maximum = 10
            Else
                Me.Chart1.ChartAreas.Item(0).AxisX.Maximum = 80
            End If

            Me.Chart1.ChartAreas.Item(0).AxisX.Minimum = 0
            Me.Chart1.ChartAreas.Item(0).AxisX.Title = "Entry Points"
            Me.Chart1.ChartAreas.Item(0).AxisY.Maximum = YValue
            Me.Chart1.ChartAreas.Item(0).AxisY.Minimum = 0
            Me.Chart1.ChartAreas.Item(0).AxisY.Title = "Exit Points"
            Me.Chart1.ChartAreas.Item(0).BackColor = Color.Azure
            ' Styling is applied through the series named "Series1", while the points were added
            ' through index 0.
            Dim srs As DataVisualization.Charting.Series = Chart1.Series("Series1")
            srs.IsVisibleInLegend = False
            srs.Color = Color.DarkSlateBlue
            ' Hover text shows each point's X and Y values through the chart's keywords.
            Me.Chart1.Series.Item(0).ToolTip = "#VALX, #VALY"
        Else
            ' DetailsDataGrid1 is hidden here; PopulateOtherData shows it again with CA national
            ' data when the enrolment has a CA learning aim.
            Chart1.Visible = False
            DetailsDataGrid1.Visible = False
            'Show a message if a chart is not available
            If QualificationID > 0 Then
                txtNoDisplayMessage.Visible = True
                DetailsDataGrid1.Visible = False

            End If
            Label4.Visible = False
            Label5.Visible = False
            txtCases.Visible = False
            txtBands.Visible = False

        End If


    End Sub
    ''' <summary>
    ''' Returns the national line points for one QualificationAcYr, ordered by XYPoint so the line
    ''' is drawn point to point in sequence. The ID is passed as a typed parameter. If the
    ''' connection check fails the table comes back empty; a query error is shown in the error
    ''' dialog and whatever was filled is returned.
    ''' </summary>
    Private Function FillDatatable(ByVal QualificationAcYrID As Integer) As System.Data.DataTable
        Dim dtResult As New DataTable
        Dim dolconn As New DBConnectionString
        Dim ConnString As String = dolconn.DatabaseConnectionString

        If dolconn.ConnectionOK Then
            Try

                Using connection As New System.Data.SqlClient.SqlConnection(ConnString)
                    Using command As New System.Data.SqlClient.SqlCommand _
                        ("SELECT XValue, YValue FROM NationalLinesLookup_Normalised WHERE QualificationAcYrID = @QualificationAcYrID ORDER BY XYPoint", connection)
                        command.Parameters.Add("@QualificationAcYrID", SqlDbType.Int)
                        command.Parameters("@QualificationAcYrID").Value = QualificationAcYrID
                        command.CommandType = CommandType.Text
                        Using adapter As New System.Data.SqlClient.SqlDataAdapter(command)
                            Using (dtResult)
                                adapter.Fill(dtResult)
                            End Using
                        End Using
                    End Using
                End Using

            Catch excep As Exception
                ErrMsgbox.Show(excep.Message, excep.StackTrace)

            End Try

        End If
        Return dtResult

    End Function
    ''' <summary>
    ''' Fills the qualification details and places the student's entry-points marker on the chart
    ''' for the combo's year. With no national data for that year it instead shows the CA national
    ''' data grid for the enrolment's CA learning aim. It depends on CalculateTotalQOE having set
    ''' the decQOE fields, IsSELAP and EstActVA_AcYrNo. Every exception is swallowed silently, and
    ''' the steps after the failure, such as the frozen-year note, are skipped.
    ''' </summary>
    Private Sub PopulateOtherData()
        Try

            Dim AcademicYearID As String = cboAcademicYearID.SelectedValue.ToString
            Dim AcademicYearNo As Integer = SQLData.GetSingleSQLIntegerValue("SELECT AcademicYear.AcademicYearNo FROM AcademicYear WHERE AcademicYear.AcademicYearID = '" & Replace(AcademicYearID.ToString, "'", "''") & "'")
            Dim QualificationID As Integer = SQLData.GetSingleSQLIntegerValue("SELECT QualificationID FROM Enrolment WHERE ID = " & EnrolmentID.ToString)
            Dim QualificationAcYrID As Integer = SQLData.GetSingleSQLIntegerValue("SELECT ID FROM QualificationAcYr WHERE QualificationID = " & QualificationID.ToString & " And AcademicYearID = '" & Replace(AcademicYearID.ToString, "'", "''") & "'")

            If QualificationAcYrID > 0 Then
                DetailsDataGrid1.Visible = False
                Me.txtWholeQualID.Text = ""
                Me.txtDescription.Text = ""
                Me.txtCases.Text = ""
                Me.txtBands.Text = ""

                ' If several NationalLinesLookup rows match, each overwrites the boxes, so the
                ' last row read is the one shown.
                Dim dt_QualInfo As System.Data.DataTable = SQLData.GetSQLDataTable("SELECT Q.WholeQualID, Q.QualificationDescription, N.NumberOfCases, N.NumberOfBands FROM NationalLinesLookup N INNER JOIN QualificationAcYr QAY ON N.QualificationAcYrID = QAY.ID INNER JOIN QualificationLookup Q ON Q.ID = QAY.QualificationID WHERE N.QualificationAcYrID = " & QualificationAcYrID)
                For Each row In dt_QualInfo.Rows
                    Me.txtWholeQualID.Text = row.itemarray(0).ToString
                    Me.txtDescription.Text = row.itemarray(1).ToString
                    Me.txtCases.Text = row.itemarray(2).ToString
                    Me.txtBands.Text = row.itemarray(3).ToString
                Next

                Dim Universal_Avg_points As Decimal = Nothing
                Dim CohortID As Integer = 0
                ' Cohorts 1 and 2 are marked with GCSE-only points; all other cohorts use
                ' all-qualification points.
                CohortID = SQLData.GetSingleSQLIntegerValue("SELECT CohortID FROM QualificationLookup INNER JOIN Enrolment ON QualificationLookup.ID = Enrolment.QualificationID WHERE Enrolment.ID = " & EnrolmentID.ToString)

                If CohortID = 1 Or CohortID = 2 Then

                    ' Chart years numbered 2017 or later use the Pointsfrom1718 figure. For an
                    ' older chart year, when the record's own year is after 2017 and stored points
                    ' are in use, the stored value is converted to the older scale by the database
                    ' function fn_ConvertNewQOEPointstoOldQOEPoints. Otherwise the older-scale
                    ' figure is used as it is.
                    If AcademicYearNo >= 2017 Then
                        Universal_Avg_points = decQOEGCSE_from1718
                    ElseIf (EstActVA_AcYrNo > 2017) And (IsSELAP = True) Then
                        Universal_Avg_points = CDec(SQLData.GetSingleSQLStringValue("SELECT CAST(dbo.fn_ConvertNewQOEPointstoOldQOEPoints(" & decQOEGCSE.ToString & ") AS DECIMAL(19,2))"))
                    Else
                        Universal_Avg_points = decQOEGCSE
                    End If
                Else
                    If AcademicYearNo >= 2017 Then
                        Universal_Avg_points = decQOEAll_from1718
                    ElseIf (EstActVA_AcYrNo > 2017) And (IsSELAP = True) Then
                        Universal_Avg_points = CDec(SQLData.GetSingleSQLStringValue("SELECT CAST(dbo.fn_ConvertNewQOEPointstoOldQOEPoints(" & decQOEAll.ToString & ") AS DECIMAL(19,2))"))
                    Else
                        Universal_Avg_points = decQOEAll
                    End If
                End If

                ' A value of 0 (no value) draws no marker. Interval 0 makes a single strip
                ' starting at the entry-points value, with width 0.2 or 1 to suit the 0 to 10 or 0
                ' to 80 axis. For example, 5.6 on a chart year numbered 2019 shades 5.6 to 5.8.
                If Universal_Avg_points > 0 Then
                    stripline.Interval = 0
                    stripline.IntervalOffset = Universal_Avg_points
                    If AcademicYearNo >= 2017 Then

                        stripline.StripWidth = 0.2
                    Else
                        stripline.StripWidth = 1
                    End If

                    stripline.BackColor = Color.Yellow
                    stripline.ToolTip = "Entry Points = " & Universal_Avg_points
                    ' Contains stops the shared strip line being added a second time when the year
                    ' changes.
                    If Not Me.Chart1.ChartAreas.Item(0).AxisX.StripLines.Contains(stripline) Then Me.Chart1.ChartAreas.Item(0).AxisX.StripLines.Add(stripline)
                End If

            Else
                'No available national data for the selected academic year (QualificationAcYr does not exist) - show the CA national data for the learning aim if there is one
                Dim LearningAimRef As String = SQLData.GetSingleSQLStringValue("Select CA_LearningAimRef FROM Enrolment WHERE ID = " & EnrolmentID.ToString)
                ' Only enrolments with a CA learning aim get the CA national grid; otherwise
                ' nothing is shown in its place.
                If Len(LearningAimRef) > 0 Then
                    Dim DataSpec As New DataSourceColumnSpecification()
                    DetailsDataGrid1.Visible = True
                    DetailsDataGrid1.DataSource = "vLearningAim_CA_National"
                    DetailsDataGrid1.ColumnArrayList = DataSpec.vLearningAim_CA_National_EstActColumnList
                    ' The reference is text, so quotes are doubled before it goes into the filter
                    ' literal.
                    DetailsDataGrid1.WhereClause = "LearningAimRef = '" & Replace(LearningAimRef, "'", "''") & "'"
                    DetailsDataGrid1.BindGrid()
                End If

            End If
            ' The note is cleared first so a record without a frozen year does not keep the
            ' previous record's note.
            LblFrozenYear.Text = ""
            Dim TargetFrozenAcademicYearID As String = SQLData.GetSingleSQLStringValue("Select TargetFrozenAcademicYearID FROM EstActVA WHERE ID = " & EstActVAID.ToString)
            If Len(TargetFrozenAcademicYearID) > 0 Then
                LblFrozenYear.Text = "Note: Target Grades taken from the record frozen in " & TargetFrozenAcademicYearID.ToString
            End If

        Catch
        End Try

    End Sub
    ''' <summary>
    ''' Fills the year combo from AcademicYear in its [Order] sequence and preselects the record's
    ''' most recent national data year when it has one. It is called only from Load, before the
    ''' change handler is attached, so neither the binding nor the preselection triggers a redraw;
    ''' Back/Next reselect through SelectMostRecentNationalDataYearforGraph instead.
    ''' </summary>
    Private Sub Load_cboAcademicYearID()
        Dim dolconn As New DBConnectionString
        Dim ConnString As String = dolconn.DatabaseConnectionString

        If dolconn.ConnectionOK Then
            Try

                Dim SQL As String = "SELECT AcademicYearID FROM AcademicYear ORDER BY [Order] "
                Using connection As New System.Data.SqlClient.SqlConnection(ConnString)
                    connection.Open()
                    Using command As New System.Data.SqlClient.SqlCommand(SQL, connection)
                        Dim reader As System.Data.SqlClient.SqlDataReader = command.ExecuteReader()
                        Dim dt As New System.Data.DataTable()
                        dt.Load(reader)
                        'Bind the Academic Year List to the ComboBox
                        Me.cboAcademicYearID.ValueMember = "AcademicYearID"
                        Me.cboAcademicYearID.DisplayMember = "AcademicYearID"
                        Me.cboAcademicYearID.DataSource = dt

                    End Using
                End Using

                Dim MostRecentNationalDataYear As String = SQLData.GetSingleSQLStringValue("SELECT MostRecentNationalDataYear FROM EstActVA WHERE EnrolmentID = " & EnrolmentID.ToString)
                If Not String.IsNullOrWhiteSpace(MostRecentNationalDataYear) Then
                    cboAcademicYearID.SelectedValue = MostRecentNationalDataYear

                End If

            Catch excep As Exception
                ErrMsgbox.Show("There was a problem connecting to the SQL Server Database." & vbCrLf & excep.Message, excep.StackTrace)

            Finally

            End Try

        End If
    End Sub


    ''' <summary>
    ''' Redraws only the parts that depend on this combo's year; the QOE totals and the editable tab
    ''' follow the parent form's year and are not recalculated.
    ''' </summary>
    Private Sub cboAcademicYearID_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Call PopulateandConfigureChart()
        Call PopulateOtherData()
        Call PopulateGrades()
    End Sub

    ''' <summary>
    ''' Chooses which grade-points scheme DetailsDataGrid4 shows, testing in order: a CA
    ''' qualification type linked directly to the enrolment's CA learning aim, an L3VA
    ''' qualification, a CA type mapped through the CA College Generic view, then the Ofqual VA type
    ''' Graded, Pass Only or NoGrade. The first match sets the labels and grid filter, and its
    ''' Label6 text replaces the one from ShowHideGraph. With no match the grid is hidden and left
    ''' unbound. Errors are swallowed silently.
    ''' </summary>
    Private Sub PopulateGrades()
        Try
            Dim QualificationID As Integer = SQLData.GetSingleSQLIntegerValue("SELECT QualificationID FROM Enrolment WHERE ID = " & EnrolmentID.ToString)
            Dim QualCodeID As Integer = SQLData.GetSingleSQLIntegerValue("SELECT QualificationCodeID FROM QualificationLookup WHERE ID = " & QualificationID.ToString)
            Dim QualCodeSize As String = SQLData.GetSingleSQLStringValue("SELECT Size FROM QualificationCodeLookup WHERE ID = " & QualCodeID.ToString)
            Dim QualCode As String = SQLData.GetSingleSQLStringValue("SELECT QualificationCode FROM QualificationCodeGradeLookup WHERE QualificationCodeID = " & QualCodeID.ToString)

            Dim CA_LearningAimRef As String = SQLData.GetSingleSQLStringValue("SELECT CA_LearningAimRef FROM Enrolment WHERE ID = " & EnrolmentID.ToString)
            ' The CA lookups chain from the learning aim reference to a CA qualification type and
            ' then to its description and size; a zero type ID means the CA branch below does not
            ' match.
            Dim CAQualTypeID As Integer = SQLData.GetSingleSQLIntegerValue("SELECT CA_QualTypeID FROM CA_LearningAimQualType WHERE LearningAimRef = '" & Replace(CA_LearningAimRef.ToString, "'", "''") & "'")
            Dim CARecord As String = SQLData.GetSingleSQLStringValue("SELECT QualTypeDescription FROM CA_QualType WHERE ID = " & CAQualTypeID.ToString)
            Dim CASize As String = SQLData.GetSingleSQLStringValue("SELECT Size FROM CA_QualType WHERE ID = " & CAQualTypeID.ToString)

            ' The mapped CA type is used only when the enrolment has neither a direct CA type nor
            ' an L3VA qualification.
            Dim MappedCAQualTypeID As Integer = SQLData.GetSingleSQLIntegerValue("SELECT CA_QualTypeID FROM vLearningAimCA WHERE LearningAimRef = '" & Replace(CA_LearningAimRef.ToString, "'", "''") & "' AND Info = 'CA College Generic'")
            Dim MappedCARecord As String = SQLData.GetSingleSQLStringValue("SELECT QualTypeDescription FROM CA_QualType WHERE ID = " & MappedCAQualTypeID & "")
            Dim MappedCASize As String = SQLData.GetSingleSQLStringValue("SELECT Size FROM vLearningAimCA WHERE LearningAimRef = '" & Replace(CA_LearningAimRef.ToString, "'", "''") & "' AND Info = 'CA College Generic'")

            Dim Ofqual_LearningAimRef As String = SQLData.GetSingleSQLStringValue("SELECT LearningAimRef FROM Enrolment WHERE ID = " & EnrolmentID.ToString)
            Dim VAType As String = SQLData.GetSingleSQLStringValue("SELECT VAType FROM vEnrolment WHERE ID = " & EnrolmentID.ToString)
            Dim OfqualGradingScheme As String = SQLData.GetSingleSQLStringValue("SELECT GradingScale FROM ofqual WHERE QualificationNumber = '" & Replace(Ofqual_LearningAimRef.ToString, "'", "''") & "'")
            Dim Cohort As String = SQLData.GetSingleSQLStringValue("SELECT Cohort FROM EstActVA WHERE EstActVA.ID = " & EstActVAID.ToString)
            Dim AvgPointsInfo As String = ""
            ' Tech Cert cohorts add a note to the CA labels that average points use the L2 scale.
            If Cohort = "Tech Cert" Then
                AvgPointsInfo = "This is a Tech Cert Qualification so the Avg Points uses the L2 Points scale. "
            End If
            Dim ColumnSpecification As New DataSourceColumnSpecification()
            ' The direct CA type is tested before QualificationID, so an enrolment that has both
            ' is shown as CA.
            If CAQualTypeID > 0 Then
                DetailsDataGrid4.Visible = True
                DetailsDataGrid4.DataSource = "vCA_QualType_Grade_Reference"
                DetailsDataGrid4.ColumnArrayList = ColumnSpecification.vCA_QualType_Grade_GradePointsOnly_ReferenceColumnList
                DetailsDataGrid4.WhereClause = "CA_QualTypeID = " & CAQualTypeID
                Label6.Text = "No graph can be shown because this is a CA (Completion-Attainment) Record." & vbCrLf & AvgPointsInfo
                lblQualificationType.Text = "The Completion-Attainment Qualification Type is: "
                txtQualificationType.Text = CARecord
                txtSize.Text = "Size: " & CASize
                lblMappingInfo.Text = "(For Grade Mapping, use the CA Qual Type Grade screen (remember to resummarise after any grade mapping))"
            ElseIf QualificationID > 0 Then
                DetailsDataGrid4.Visible = True
                DetailsDataGrid4.DataSource = "vQualificationGradePoints"
                DetailsDataGrid4.ColumnArrayList = ColumnSpecification.vQualificationGradePointsColumnList
                DetailsDataGrid4.WhereClause = "ID = " & QualificationID
                lblQualificationType.Text = "The L3VA Qualification Code is: "
                txtQualificationType.Text = QualCode
                txtSize.Text = "Size: " & QualCodeSize
                lblMappingInfo.Text = "(For Grade Mapping, use the Qualification Code Grade screen (remember to resummarise after any grade mapping))"
            ElseIf MappedCAQualTypeID > 0 Then
                DetailsDataGrid4.Visible = True
                DetailsDataGrid4.DataSource = "vCA_QualType_Grade_Reference"
                DetailsDataGrid4.ColumnArrayList = ColumnSpecification.vCA_QualType_Grade_GradePointsOnly_ReferenceColumnList
                DetailsDataGrid4.WhereClause = "CA_QualTypeID = " & MappedCAQualTypeID
                Label6.Text = "No graph can be shown because this is mapped to a CA (Completion-Attainment) Record." & vbCrLf & AvgPointsInfo & vbCrLf & "The 'Avg Points' is calculated from the College Generic Headline figures supplied."
                lblQualificationType.Text = "The Completion-Attainment Qualification Type is: "
                txtQualificationType.Text = MappedCARecord
                txtSize.Text = "Size: " & MappedCASize
                lblMappingInfo.Text = "(For Grade Mapping, use the CA Qual Type Grade screen (remember to resummarise after any grade mapping))"
            ElseIf VAType = "Graded" Then
                DetailsDataGrid4.Visible = True
                DetailsDataGrid4.DataSource = "vGradingScheme_PassOnly_Graded_NoGrade"
                DetailsDataGrid4.ColumnArrayList = ColumnSpecification.vGradingScheme_PassOnly_Graded_NoGradeColumnList
                ' Graded schemes are also filtered by the Ofqual grading scale; Pass Only and
                ' NoGrade are filtered by VA type alone.
                DetailsDataGrid4.WhereClause = "VAType = '" & Replace(VAType, "'", "''") & "' AND OfqualGradingScheme = '" & Replace(OfqualGradingScheme, "'", "''") & "' "
                Label6.Text = "This Qualification is neither an L3VA (Value Added) or CA (Completion Attainment) so no national data is available. " & vbCrLf & "This qualification has a grading scale shown below (from the ofqual register)." & vbCrLf & "This grading scale is used to record In Year Progress."
                lblQualificationType.Text = "Graded Qualification Type." & vbCrLf & "This is not a Completion-Attainment or Value Added Qualification, but a Grading Scheme can be found in the Ofqual Register."
                txtQualificationType.Text = ""
                txtSize.Text = ""
                lblMappingInfo.Text = ""
                DetailsDataGrid1.Visible = False
            ElseIf VAType = "Pass Only" Then
                DetailsDataGrid4.Visible = True
                DetailsDataGrid4.DataSource = "vGradingScheme_PassOnly_Graded_NoGrade"
                DetailsDataGrid4.ColumnArrayList = ColumnSpecification.vGradingScheme_PassOnly_Graded_NoGradeColumnList
                DetailsDataGrid4.WhereClause = "VAType = '" & Replace(VAType, "'", "''") & "'"
                Label6.Text = "This Qualification is neither an L3VA (Value Added) or CA (Completion Attainment) so no national data is available. " & vbCrLf & "This qualification is a Pass Only qualification (as specified on the ofqual register)." & vbCrLf & "This grading scale is used to record In Year Progress." & vbCrLf & "The grades and points for this type of qualification can be set using the 'Pass / Fail Quals - Grades and Points' screen"
                lblQualificationType.Text = "Pass Only Qualification Type." & vbCrLf & "This is not a Completion-Attainment or Value Added Qualification, it has a Pass / Fail Grading Scheme in the Ofqual Register."
                txtQualificationType.Text = ""
                txtSize.Text = ""
                lblMappingInfo.Text = ""
                DetailsDataGrid1.Visible = False

            ElseIf VAType = "NoGrade" Then
                DetailsDataGrid4.Visible = True
                DetailsDataGrid4.DataSource = "vGradingScheme_PassOnly_Graded_NoGrade"
                DetailsDataGrid4.ColumnArrayList = ColumnSpecification.vGradingScheme_PassOnly_Graded_NoGradeColumnList
                DetailsDataGrid4.WhereClause = "VAType = '" & Replace(VAType, "'", "''") & "'"
                Label6.Text = "This Qualification is neither an L3VA (Value Added) or CA (Completion Attainment) so no national data is available. " & vbCrLf & "This qualification is Does not have a grading scheme specified on the ofqual register." & vbCrLf & "This grading scale is used to record In Year Progress." & vbCrLf & "The grades and points for this type of qualification can be set using the 'No Grade Quals - Grades and Points' screen"
                lblQualificationType.Text = "NoGrade Qualification Type." & vbCrLf & "This is not a Completion-Attainment or Value Added Qualification and has No Grading Scheme in the Ofqual Register."
                txtQualificationType.Text = ""
                txtSize.Text = ""
                lblMappingInfo.Text = ""
                DetailsDataGrid1.Visible = False

            Else
                DetailsDataGrid4.Visible = False

            End If
            ' Binds only when one of the branches above configured the grid, sorted by grade
            ' number; the condition repeats those branch tests.
            If CAQualTypeID > 0 Or QualificationID > 0 Or MappedCAQualTypeID > 0 Or VAType = "Graded" Or VAType = "Pass Only" Or VAType = "NoGrade" Then
                DetailsDataGrid4.DefaultSortOrder = "GradeNo ASC"
                DetailsDataGrid4.BindGrid()
            End If

        Catch excep As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Fills the editable points tab. It copies the displayed QOE values, binds the GCSE
    ''' grade-points reference grid for the parent year's scale, loads the raw stored points into
    ''' the editable boxes and shows the student's averages from the stored procedure. It must
    ''' follow CalculateTotalQOE, whose AcYrNo and text boxes it reads.
    ''' </summary>
    Private Sub PopulateEditablePointsTab()
        lblSaveInfo.Visible = False
        ' The Info boxes mirror the values chosen for display, while the editable boxes below hold
        ' the stored points, which may differ from them.
        txtQOEAllInfo.Text = txtQOEAll.Text
        txtQOEGCSEInfo.Text = txtQOEGCSE.Text

        Dim ColumnSpecification As New DataSourceColumnSpecification

        ' Parent years numbered 2018 or later show the Pointsfrom1718 grade table; both tables use
        ' the same column list.
        If AcYrNo >= 2018 Then
            DetailsDataGrid5.DataSource = "vGCSEGradesPointsfrom1718"
            DetailsDataGrid5.ColumnArrayList = ColumnSpecification.EntryPointsGradesColumnList

        Else
            DetailsDataGrid5.DataSource = "vGCSEGradesPoints"
            DetailsDataGrid5.ColumnArrayList = ColumnSpecification.EntryPointsGradesColumnList

        End If

        DetailsDataGrid5.DefaultSortOrder = "Points DESC"
        DetailsDataGrid5.BindGrid()

        ' Raw stored values, empty when the student has no stored points row; saving with both
        ' boxes empty deletes that row.
        Dim QOEPointsGCSEOnly As String = SQLData.GetSingleSQLStringValue("SELECT QOEPointsGCSEOnly FROM StudentEntryLearningAimPoints WHERE StudentID = " & StudentID.ToString)
        Dim QOEPointsAll As String = SQLData.GetSingleSQLStringValue("SELECT QOEPointsAll FROM StudentEntryLearningAimPoints WHERE StudentID = " & StudentID.ToString)

        txtQOEAllEditable.Text = QOEPointsAll
        txtQOEGCSEEditable.Text = QOEPointsGCSEOnly


        Dim AvgPointsOnly As String = ""
        Dim AvgPointsGCSEOnly As String = ""
        ' The procedure refreshes the four strQOE fields, and only the pair for the parent year's
        ' scale is shown.
        Call LoadQOEAveragePointsfromSP()
        If AcYrNo >= 2018 Then
            AvgPointsOnly = strQOEPointsfrom1718
            AvgPointsGCSEOnly = strQOEPointsGCSEOnlyfrom1718
        Else
            AvgPointsOnly = strQOEPoints
            AvgPointsGCSEOnly = strQOEPointsGCSEOnly
        End If

        txtAvgQOEAll.Text = AvgPointsOnly
        txtAvgQOEGCSE.Text = AvgPointsGCSEOnly

    End Sub
    ''' <summary>
    ''' Runs sp_QOEPointsAverage_ByLearningAimAcYr for the current student and copies four averages
    ''' from its result. Only a single-row result is used. With no rows, several rows or a failed
    ''' connection check, the fields keep the values from the previous call; errors are reported in
    ''' the error dialog.
    ''' </summary>
    Private Sub LoadQOEAveragePointsfromSP()
        Dim dolconn As New DBConnectionString
        Dim ConnString As String = dolconn.DatabaseConnectionString

        If dolconn.ConnectionOK Then
            Try
                Dim dtAverages As New DataTable
                ' StudentID is an integer, so it is concatenated into the EXEC text rather than
                ' passed as a parameter.
                Dim SQL As String = "EXEC sp_QOEPointsAverage_ByLearningAimAcYr " & StudentID.ToString

                Using connection As New System.Data.SqlClient.SqlConnection(ConnString)
                    connection.Open()
                    Using command As New System.Data.SqlClient.SqlCommand(SQL, connection)
                        Dim reader As System.Data.SqlClient.SqlDataReader = command.ExecuteReader()
                        dtAverages.Load(reader)
                    End Using
                End Using
                If dtAverages.Rows.Count = 1 Then

                    strQOEPointsfrom1718 = dtAverages.Rows(0)("QOEPointsfrom1718").ToString
                    strQOEPointsGCSEOnlyfrom1718 = dtAverages.Rows(0)("QOEPointsGCSEOnlyfrom1718").ToString
                    strQOEPoints = dtAverages.Rows(0)("QOEPoints").ToString
                    strQOEPointsGCSEOnly = dtAverages.Rows(0)("QOEPointsGCSEOnly").ToString
                End If
            Catch excep As Exception
                ErrMsgbox.Show("There was a problem connecting to the SQL Server Database." & vbCrLf & excep.Message, excep.StackTrace)

            Finally

            End Try

        End If
    End Sub

    ''' <summary>
    ''' Saves the edited points. Each box must be empty or numeric, otherwise a message is shown and
    ''' nothing is written. If both boxes are empty the student's stored points row is deleted;
    ''' otherwise the row is updated or inserted and marked as edited. The displayed figures are not
    ''' recalculated here, and the confirmation tells the user to re-summarise.
    ''' </summary>
    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        Dim bolpassdatacheck As Boolean = False
        If Len(txtQOEGCSEEditable.Text) = 0 Or IsNumeric(txtQOEGCSEEditable.Text) Then
            If Len(txtQOEAllEditable.Text) = 0 Or IsNumeric(txtQOEAllEditable.Text) Then
                'and do not save the record if any non numeric data has been filled in.
                bolpassdatacheck = True
            End If
        End If

        'Check Connection to ONEGrade database.

        Dim dolconn As New DBConnectionString
        Dim ConnString As String = dolconn.DatabaseConnectionString
        Dim SQL As String = ""
        If bolpassdatacheck = True Then
            If dolconn.ConnectionOK Then

                Try
                    Using connection As New System.Data.SqlClient.SqlConnection(ConnString)
                        ' Clearing both boxes removes the stored row, so this form falls back to
                        ' calculated points the next time it loads the student.
                        If Len(txtQOEGCSEEditable.Text) = 0 And Len(txtQOEAllEditable.Text) = 0 Then
                            SQL = "DELETE StudentEntryLearningAimPoints FROM StudentEntryLearningAimPoints WHERE StudentEntryLearningAimPoints.StudentID = @StudentID"
                        Else
                            ' Update-or-insert in one batch: the UPDATE changes an existing row
                            ' and also resets QOEAvgUpdated to 0, and the INSERT adds a row only
                            ' when none exists for the student, so this statement never adds a
                            ' second row.
                            SQL = "UPDATE StudentEntryLearningAimPoints 
                                                    SET QOEPointsGCSEOnly = @QOEPointsGCSEOnly, QOEPointsAll = @QOEPointsAll, QOEPointsUpdated = 1, QOEAvgUpdated = 0 WHERE StudentID = @StudentID
                                                    INSERT StudentEntryLearningAimPoints (StudentID, QOEpointsGCSEOnly, QOEPointsAll, QOEPointsUpdated) 
                                                    SELECT StudentID = @StudentID, QOEPointsGCSEOnly = @QOEPointsGCSEOnly, QOEPointsAll = @QOEPointsAll, QOEPointsUpdated = 1
                                                    WHERE NOT EXISTS 
                                                    (SELECT StudentEntryLearningAimPoints.StudentID FROM StudentEntryLearningAimPoints WHERE StudentEntryLearningAimPoints.StudentID = @StudentID)"


                        End If
                        Using command As New System.Data.SqlClient.SqlCommand(SQL, connection)
                            command.Parameters.Add("@StudentID", SqlDbType.Int)
                            command.Parameters("@StudentID").Value = StudentID
                            command.Parameters.Add("@QOEPointsGCSEOnly", SqlDbType.Decimal)
                            ' An empty box is stored as NULL; otherwise the text goes in as a
                            ' decimal parameter, so "42.5" saves 42.5 and a blank GCSE box stays
                            ' NULL.
                            command.Parameters("@QOEPointsGCSEOnly").Value = IIf(Len(txtQOEGCSEEditable.Text) > 0, txtQOEGCSEEditable.Text, DBNull.Value)
                            command.Parameters.Add("@QOEPointsAll", SqlDbType.Decimal)
                            command.Parameters("@QOEPointsAll").Value = IIf(Len(txtQOEAllEditable.Text) > 0, txtQOEAllEditable.Text, DBNull.Value)

                            command.CommandType = CommandType.Text
                            connection.Open()
                            command.ExecuteNonQuery()
                            connection.Close()
                        End Using
                    End Using
                    ' The confirmation shows for 4000 ms; the timer's tick then hides it and stops
                    ' the timer.
                    FormTimerDisplay.Interval = 4000
                    lblSaveInfo.Visible = True
                    lblSaveInfo.Text = "Saved Successfully. Please Re-Summarise from the main screen for the changes to take effect."
                    FormTimerDisplay.Enabled = True


                Catch excep As Exception
                    ErrMsgbox.Show("There was a problem saving the data to the database." & vbCrLf & excep.Message, excep.StackTrace)

                Finally
                    dolconn = Nothing
                End Try
            End If 'Connection OK
        Else
            ' When validation fails an information box is shown and nothing is saved.
            MsgBox("A non-numeric value has been entered, so QOE Points cannot be saved.", MsgBoxStyle.OkCancel Or MsgBoxStyle.Information)

        End If

    End Sub

    ''' <summary>
    ''' Opens the System Settings flags form in a main-window tab so that flags 5 and 9, which are
    ''' described on this screen, can be changed.
    ''' </summary>
    Private Sub btnSystemSettings_Click(sender As Object, e As EventArgs) Handles btnSystemSettings.Click
        Dim IDValue As Form = New Form

        IDValue = SystemSettingFlag
        Main.OpenFormInTab(IDValue, "System Settings - Flags")
        IDValue = Nothing
    End Sub
    ''' <summary>
    ''' Disabling the timer on its first tick means it fires only once per save.
    ''' </summary>
    Private Sub FormTimerDisplay_Tick(sender As Object, e As EventArgs) Handles FormTimerDisplay.Tick
        FormTimerDisplay.Enabled = False
        lblSaveInfo.Visible = False
    End Sub
End Class
