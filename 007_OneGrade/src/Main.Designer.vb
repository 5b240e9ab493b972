Partial Class Main
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Main))
        Me.ToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.HomeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ReferenceDataToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SubjectToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CohortToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.QualificationCodeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.QualificationToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.QualificationCodeGradeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EntryLearningAimToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EntryLearningAimTypeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EntryLearningAimTypeGradeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.LearningAimToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.LearningAimScopeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator7 = New System.Windows.Forms.ToolStripSeparator()
        Me.CAQualTypeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CAQualTypeGradeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CANationalToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator()
        Me.AcademicYearToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator8 = New System.Windows.Forms.ToolStripSeparator()
        Me.CollegeHeadlineFiguresToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator13 = New System.Windows.Forms.ToolStripSeparator()
        Me.UngradedQualsGradesAndPointsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.NoGradeProgressionGradesAndPointsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OfqualGradingSchemesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator25 = New System.Windows.Forms.ToolStripSeparator()
        Me.InYearGradeEffortToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator27 = New System.Windows.Forms.ToolStripSeparator()
        Me.L3VANationalProgressToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ImportedDataToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.StudentToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CourseToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.EnrolmentToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EnrolmentMappingToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.NewMappingFacilityToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator24 = New System.Windows.Forms.ToolStripSeparator()
        Me.QualificationLearningAimMappingToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EnrolmentGradeMappingToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.CALearningAimMappingToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CAEnrolmentGradeMappingToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.QualsOnEntryToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.QualsOnEntryByQualMappingToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator26 = New System.Windows.Forms.ToolStripSeparator()
        Me.FreezeTargetGradesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator14 = New System.Windows.Forms.ToolStripSeparator()
        Me.L3VAStudentToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.L3VAStudentMappingInformationToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.InYearGradesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator10 = New System.Windows.Forms.ToolStripSeparator()
        Me.KS5AimStudentMappingToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator12 = New System.Windows.Forms.ToolStripSeparator()
        Me.KS5PupStudentToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TablesCheckingProgressionToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator23 = New System.Windows.Forms.ToolStripSeparator()
        Me.AuditTrailToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator33 = New System.Windows.Forms.ToolStripSeparator()
        Me.StudentAttendanceByRegisterToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ImportToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ImportDataToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ImportHistory2ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CSVToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SystemMaintenanceToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DatabaseConfigurationToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.UserAccountsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.UserAccountsToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.StaffAccountsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.StudentAccountsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator31 = New System.Windows.Forms.ToolStripSeparator()
        Me.PermissionGroupsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.UserDefinedFieldsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SystemSettingsFlagsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SystemSettingsValuesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.LicenceKeyToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator22 = New System.Windows.Forms.ToolStripSeparator()
        Me.InYearGradeWebSettingsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator29 = New System.Windows.Forms.ToolStripSeparator()
        Me.EncryptPasswordTextToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator32 = New System.Windows.Forms.ToolStripSeparator()
        Me.DataManagementToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OneGradePlusErrorLogToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator30 = New System.Windows.Forms.ToolStripSeparator()
        Me.MarkbookDataTransferToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ValueAddedToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Form2ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CAVAStudentAnalysisToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EstimatedVsActualAnalysisToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EstActVAGroupingToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MathsEnglishToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ImportToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ImportDataEMToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ImportHistoryToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FormatCsvFileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator9 = New System.Windows.Forms.ToolStripSeparator()
        Me.ReferenceDataToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.LearningAimBaseToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.LearningAimProgressToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator11 = New System.Windows.Forms.ToolStripSeparator()
        Me.LearningAimGradeBaseToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.LearningAimGradeProgressToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator15 = New System.Windows.Forms.ToolStripSeparator()
        Me.ImportedDataToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.StudentToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.EnrolmentToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator17 = New System.Windows.Forms.ToolStripSeparator()
        Me.CourseToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator18 = New System.Windows.Forms.ToolStripSeparator()
        Me.StudentQualsOnEntryToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.StudentQualsOnEntryByQualToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator19 = New System.Windows.Forms.ToolStripSeparator()
        Me.DfEDataKS5PupToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator20 = New System.Windows.Forms.ToolStripSeparator()
        Me.InYearGradesToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator16 = New System.Windows.Forms.ToolStripSeparator()
        Me.AnalysisToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.InYearAnalysisStudentToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.InYearAnalysisEnrolmentToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator21 = New System.Windows.Forms.ToolStripSeparator()
        Me.DfE3YrAnalysisToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DeltaToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DeltaCategoryToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DeltaCategoryBandingToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DeltaAcademicYearStartDateToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DeltaStudentInfoFlagDefinitionToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator28 = New System.Windows.Forms.ToolStripSeparator()
        Me.ImportDLToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ImportedDataToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.DeltaStudentValuesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DeltaEnrolmentInformationToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DeltaStudentInterventionsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DeltaStudentInformationFlagsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CombinedImportSchedulingToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CombinedImportToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.JobScheduleToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.StudentAttendanceByCourseToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        Me.TabControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControl1.Location = New System.Drawing.Point(0, 24)
        Me.TabControl1.Margin = New System.Windows.Forms.Padding(2)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(897, 429)
        Me.TabControl1.TabIndex = 11
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.HomeToolStripMenuItem, Me.ReferenceDataToolStripMenuItem, Me.ImportedDataToolStripMenuItem, Me.ImportToolStripMenuItem, Me.SystemMaintenanceToolStripMenuItem, Me.ValueAddedToolStripMenuItem, Me.MathsEnglishToolStripMenuItem, Me.DeltaToolStripMenuItem, Me.CombinedImportSchedulingToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(897, 24)
        Me.MenuStrip1.TabIndex = 13
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'HomeToolStripMenuItem
        '
        Me.HomeToolStripMenuItem.Name = "HomeToolStripMenuItem"
        Me.HomeToolStripMenuItem.Size = New System.Drawing.Size(52, 20)
        Me.HomeToolStripMenuItem.Text = "Home"
        '
        'ReferenceDataToolStripMenuItem
        '
        Me.ReferenceDataToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SubjectToolStripMenuItem, Me.CohortToolStripMenuItem, Me.QualificationCodeToolStripMenuItem, Me.QualificationToolStripMenuItem, Me.QualificationCodeGradeToolStripMenuItem, Me.EntryLearningAimToolStripMenuItem, Me.ToolStripSeparator5, Me.LearningAimToolStripMenuItem, Me.LearningAimScopeToolStripMenuItem, Me.ToolStripSeparator7, Me.CAQualTypeToolStripMenuItem, Me.CAQualTypeGradeToolStripMenuItem, Me.CANationalToolStripMenuItem, Me.ToolStripSeparator6, Me.AcademicYearToolStripMenuItem, Me.ToolStripSeparator8, Me.CollegeHeadlineFiguresToolStripMenuItem, Me.ToolStripSeparator13, Me.UngradedQualsGradesAndPointsToolStripMenuItem, Me.NoGradeProgressionGradesAndPointsToolStripMenuItem, Me.OfqualGradingSchemesToolStripMenuItem, Me.ToolStripSeparator25, Me.InYearGradeEffortToolStripMenuItem, Me.ToolStripSeparator27, Me.L3VANationalProgressToolStripMenuItem})
        Me.ReferenceDataToolStripMenuItem.Name = "ReferenceDataToolStripMenuItem"
        Me.ReferenceDataToolStripMenuItem.Size = New System.Drawing.Size(98, 20)
        Me.ReferenceDataToolStripMenuItem.Text = "Reference Data"
        '
        'SubjectToolStripMenuItem
        '
        Me.SubjectToolStripMenuItem.Name = "SubjectToolStripMenuItem"
        Me.SubjectToolStripMenuItem.Size = New System.Drawing.Size(292, 22)
        Me.SubjectToolStripMenuItem.Text = "Subject"
        '
        'CohortToolStripMenuItem
        '
        Me.CohortToolStripMenuItem.Name = "CohortToolStripMenuItem"
        Me.CohortToolStripMenuItem.Size = New System.Drawing.Size(292, 22)
        Me.CohortToolStripMenuItem.Text = "Cohort"
        '
        'QualificationCodeToolStripMenuItem
        '
        Me.QualificationCodeToolStripMenuItem.Name = "QualificationCodeToolStripMenuItem"
        Me.QualificationCodeToolStripMenuItem.Size = New System.Drawing.Size(292, 22)
        Me.QualificationCodeToolStripMenuItem.Text = "Qualification Code"
        '
        'QualificationToolStripMenuItem
        '
        Me.QualificationToolStripMenuItem.Name = "QualificationToolStripMenuItem"
        Me.QualificationToolStripMenuItem.Size = New System.Drawing.Size(292, 22)
        Me.QualificationToolStripMenuItem.Text = "Qualification"
        '
        'QualificationCodeGradeToolStripMenuItem
        '
        Me.QualificationCodeGradeToolStripMenuItem.Name = "QualificationCodeGradeToolStripMenuItem"
        Me.QualificationCodeGradeToolStripMenuItem.Size = New System.Drawing.Size(292, 22)
        Me.QualificationCodeGradeToolStripMenuItem.Text = "Qualification Code Grade"
        '
        'EntryLearningAimToolStripMenuItem
        '
        Me.EntryLearningAimToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.EntryLearningAimTypeToolStripMenuItem, Me.EntryLearningAimTypeGradeToolStripMenuItem})
        Me.EntryLearningAimToolStripMenuItem.Name = "EntryLearningAimToolStripMenuItem"
        Me.EntryLearningAimToolStripMenuItem.Size = New System.Drawing.Size(292, 22)
        Me.EntryLearningAimToolStripMenuItem.Text = "EntryLearningAim"
        '
        'EntryLearningAimTypeToolStripMenuItem
        '
        Me.EntryLearningAimTypeToolStripMenuItem.Name = "EntryLearningAimTypeToolStripMenuItem"
        Me.EntryLearningAimTypeToolStripMenuItem.Size = New System.Drawing.Size(224, 22)
        Me.EntryLearningAimTypeToolStripMenuItem.Text = "EntryLearningAimType"
        '
        'EntryLearningAimTypeGradeToolStripMenuItem
        '
        Me.EntryLearningAimTypeGradeToolStripMenuItem.Name = "EntryLearningAimTypeGradeToolStripMenuItem"
        Me.EntryLearningAimTypeGradeToolStripMenuItem.Size = New System.Drawing.Size(224, 22)
        Me.EntryLearningAimTypeGradeToolStripMenuItem.Text = "EntryLearningAimTypeGrade"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(289, 6)
        '
        'LearningAimToolStripMenuItem
        '
        Me.LearningAimToolStripMenuItem.Name = "LearningAimToolStripMenuItem"
        Me.LearningAimToolStripMenuItem.Size = New System.Drawing.Size(292, 22)
        Me.LearningAimToolStripMenuItem.Text = "Learning Aim"
        '
        'LearningAimScopeToolStripMenuItem
        '
        Me.LearningAimScopeToolStripMenuItem.Name = "LearningAimScopeToolStripMenuItem"
        Me.LearningAimScopeToolStripMenuItem.Size = New System.Drawing.Size(292, 22)
        Me.LearningAimScopeToolStripMenuItem.Text = "LearningAim Scope"
        '
        'ToolStripSeparator7
        '
        Me.ToolStripSeparator7.Name = "ToolStripSeparator7"
        Me.ToolStripSeparator7.Size = New System.Drawing.Size(289, 6)
        '
        'CAQualTypeToolStripMenuItem
        '
        Me.CAQualTypeToolStripMenuItem.Name = "CAQualTypeToolStripMenuItem"
        Me.CAQualTypeToolStripMenuItem.Size = New System.Drawing.Size(292, 22)
        Me.CAQualTypeToolStripMenuItem.Text = "CA Qual Type"
        '
        'CAQualTypeGradeToolStripMenuItem
        '
        Me.CAQualTypeGradeToolStripMenuItem.Name = "CAQualTypeGradeToolStripMenuItem"
        Me.CAQualTypeGradeToolStripMenuItem.Size = New System.Drawing.Size(292, 22)
        Me.CAQualTypeGradeToolStripMenuItem.Text = "CA Qual Type Grade"
        '
        'CANationalToolStripMenuItem
        '
        Me.CANationalToolStripMenuItem.Name = "CANationalToolStripMenuItem"
        Me.CANationalToolStripMenuItem.Size = New System.Drawing.Size(292, 22)
        Me.CANationalToolStripMenuItem.Text = "CA National"
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        Me.ToolStripSeparator6.Size = New System.Drawing.Size(289, 6)
        '
        'AcademicYearToolStripMenuItem
        '
        Me.AcademicYearToolStripMenuItem.Name = "AcademicYearToolStripMenuItem"
        Me.AcademicYearToolStripMenuItem.Size = New System.Drawing.Size(292, 22)
        Me.AcademicYearToolStripMenuItem.Text = "Academic Year"
        '
        'ToolStripSeparator8
        '
        Me.ToolStripSeparator8.Name = "ToolStripSeparator8"
        Me.ToolStripSeparator8.Size = New System.Drawing.Size(289, 6)
        '
        'CollegeHeadlineFiguresToolStripMenuItem
        '
        Me.CollegeHeadlineFiguresToolStripMenuItem.Name = "CollegeHeadlineFiguresToolStripMenuItem"
        Me.CollegeHeadlineFiguresToolStripMenuItem.Size = New System.Drawing.Size(292, 22)
        Me.CollegeHeadlineFiguresToolStripMenuItem.Text = "College Headline Figures"
        '
        'ToolStripSeparator13
        '
        Me.ToolStripSeparator13.Name = "ToolStripSeparator13"
        Me.ToolStripSeparator13.Size = New System.Drawing.Size(289, 6)
        '
        'UngradedQualsGradesAndPointsToolStripMenuItem
        '
        Me.UngradedQualsGradesAndPointsToolStripMenuItem.Name = "UngradedQualsGradesAndPointsToolStripMenuItem"
        Me.UngradedQualsGradesAndPointsToolStripMenuItem.Size = New System.Drawing.Size(292, 22)
        Me.UngradedQualsGradesAndPointsToolStripMenuItem.Text = "Pass / Fail Quals - Grades and Points"
        '
        'NoGradeProgressionGradesAndPointsToolStripMenuItem
        '
        Me.NoGradeProgressionGradesAndPointsToolStripMenuItem.Name = "NoGradeProgressionGradesAndPointsToolStripMenuItem"
        Me.NoGradeProgressionGradesAndPointsToolStripMenuItem.Size = New System.Drawing.Size(292, 22)
        Me.NoGradeProgressionGradesAndPointsToolStripMenuItem.Text = "NoGrade Progression - Grades and Points"
        '
        'OfqualGradingSchemesToolStripMenuItem
        '
        Me.OfqualGradingSchemesToolStripMenuItem.Name = "OfqualGradingSchemesToolStripMenuItem"
        Me.OfqualGradingSchemesToolStripMenuItem.Size = New System.Drawing.Size(292, 22)
        Me.OfqualGradingSchemesToolStripMenuItem.Text = "Ofqual Grading Schemes"
        '
        'ToolStripSeparator25
        '
        Me.ToolStripSeparator25.Name = "ToolStripSeparator25"
        Me.ToolStripSeparator25.Size = New System.Drawing.Size(289, 6)
        '
        'InYearGradeEffortToolStripMenuItem
        '
        Me.InYearGradeEffortToolStripMenuItem.Name = "InYearGradeEffortToolStripMenuItem"
        Me.InYearGradeEffortToolStripMenuItem.Size = New System.Drawing.Size(292, 22)
        Me.InYearGradeEffortToolStripMenuItem.Text = "InYear Grade - Effort"
        '
        'ToolStripSeparator27
        '
        Me.ToolStripSeparator27.Name = "ToolStripSeparator27"
        Me.ToolStripSeparator27.Size = New System.Drawing.Size(289, 6)
        '
        'L3VANationalProgressToolStripMenuItem
        '
        Me.L3VANationalProgressToolStripMenuItem.Name = "L3VANationalProgressToolStripMenuItem"
        Me.L3VANationalProgressToolStripMenuItem.Size = New System.Drawing.Size(292, 22)
        Me.L3VANationalProgressToolStripMenuItem.Text = "L3VA National Progress"
        '
        'ImportedDataToolStripMenuItem
        '
        Me.ImportedDataToolStripMenuItem.BackColor = System.Drawing.SystemColors.Control
        Me.ImportedDataToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.StudentToolStripMenuItem, Me.CourseToolStripMenuItem, Me.ToolStripSeparator1, Me.EnrolmentToolStripMenuItem, Me.QualsOnEntryToolStripMenuItem, Me.QualsOnEntryByQualMappingToolStripMenuItem, Me.ToolStripMenuItem1, Me.ToolStripSeparator26, Me.FreezeTargetGradesToolStripMenuItem, Me.ToolStripSeparator14, Me.L3VAStudentToolStripMenuItem, Me.L3VAStudentMappingInformationToolStripMenuItem, Me.ToolStripSeparator2, Me.InYearGradesToolStripMenuItem, Me.ToolStripSeparator10, Me.KS5AimStudentMappingToolStripMenuItem, Me.ToolStripSeparator12, Me.KS5PupStudentToolStripMenuItem, Me.TablesCheckingProgressionToolStripMenuItem, Me.ToolStripSeparator23, Me.AuditTrailToolStripMenuItem, Me.ToolStripSeparator33, Me.StudentAttendanceByRegisterToolStripMenuItem, Me.StudentAttendanceByCourseToolStripMenuItem})
        Me.ImportedDataToolStripMenuItem.Name = "ImportedDataToolStripMenuItem"
        Me.ImportedDataToolStripMenuItem.Size = New System.Drawing.Size(95, 20)
        Me.ImportedDataToolStripMenuItem.Text = "Imported Data"
        '
        'StudentToolStripMenuItem
        '
        Me.StudentToolStripMenuItem.Name = "StudentToolStripMenuItem"
        Me.StudentToolStripMenuItem.Size = New System.Drawing.Size(261, 22)
        Me.StudentToolStripMenuItem.Text = "Student"
        '
        'CourseToolStripMenuItem
        '
        Me.CourseToolStripMenuItem.Name = "CourseToolStripMenuItem"
        Me.CourseToolStripMenuItem.Size = New System.Drawing.Size(261, 22)
        Me.CourseToolStripMenuItem.Text = "Course"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(258, 6)
        '
        'EnrolmentToolStripMenuItem
        '
        Me.EnrolmentToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.EnrolmentMappingToolStripMenuItem, Me.ToolStripSeparator3, Me.NewMappingFacilityToolStripMenuItem, Me.ToolStripSeparator24, Me.QualificationLearningAimMappingToolStripMenuItem, Me.EnrolmentGradeMappingToolStripMenuItem, Me.ToolStripSeparator4, Me.CALearningAimMappingToolStripMenuItem, Me.CAEnrolmentGradeMappingToolStripMenuItem})
        Me.EnrolmentToolStripMenuItem.Name = "EnrolmentToolStripMenuItem"
        Me.EnrolmentToolStripMenuItem.Size = New System.Drawing.Size(261, 22)
        Me.EnrolmentToolStripMenuItem.Text = "Enrolment && Mapping"
        '
        'EnrolmentMappingToolStripMenuItem
        '
        Me.EnrolmentMappingToolStripMenuItem.Name = "EnrolmentMappingToolStripMenuItem"
        Me.EnrolmentMappingToolStripMenuItem.Size = New System.Drawing.Size(342, 22)
        Me.EnrolmentMappingToolStripMenuItem.Text = "Enrolment && Mapping"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(339, 6)
        '
        'NewMappingFacilityToolStripMenuItem
        '
        Me.NewMappingFacilityToolStripMenuItem.Name = "NewMappingFacilityToolStripMenuItem"
        Me.NewMappingFacilityToolStripMenuItem.Size = New System.Drawing.Size(342, 22)
        Me.NewMappingFacilityToolStripMenuItem.Text = "New Mapping Facility Grouped by Aim and Course"
        '
        'ToolStripSeparator24
        '
        Me.ToolStripSeparator24.Name = "ToolStripSeparator24"
        Me.ToolStripSeparator24.Size = New System.Drawing.Size(339, 6)
        '
        'QualificationLearningAimMappingToolStripMenuItem
        '
        Me.QualificationLearningAimMappingToolStripMenuItem.Name = "QualificationLearningAimMappingToolStripMenuItem"
        Me.QualificationLearningAimMappingToolStripMenuItem.Size = New System.Drawing.Size(342, 22)
        Me.QualificationLearningAimMappingToolStripMenuItem.Text = "Qualification - LearningAim Mapping"
        '
        'EnrolmentGradeMappingToolStripMenuItem
        '
        Me.EnrolmentGradeMappingToolStripMenuItem.Name = "EnrolmentGradeMappingToolStripMenuItem"
        Me.EnrolmentGradeMappingToolStripMenuItem.Size = New System.Drawing.Size(342, 22)
        Me.EnrolmentGradeMappingToolStripMenuItem.Text = "Enrolment (Final) Grade Mapping"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(339, 6)
        '
        'CALearningAimMappingToolStripMenuItem
        '
        Me.CALearningAimMappingToolStripMenuItem.Name = "CALearningAimMappingToolStripMenuItem"
        Me.CALearningAimMappingToolStripMenuItem.Size = New System.Drawing.Size(342, 22)
        Me.CALearningAimMappingToolStripMenuItem.Text = "CA Learning Aim Mapping"
        '
        'CAEnrolmentGradeMappingToolStripMenuItem
        '
        Me.CAEnrolmentGradeMappingToolStripMenuItem.Name = "CAEnrolmentGradeMappingToolStripMenuItem"
        Me.CAEnrolmentGradeMappingToolStripMenuItem.Size = New System.Drawing.Size(342, 22)
        Me.CAEnrolmentGradeMappingToolStripMenuItem.Text = "CA Enrolment (Final) Grade Mapping"
        '
        'QualsOnEntryToolStripMenuItem
        '
        Me.QualsOnEntryToolStripMenuItem.Name = "QualsOnEntryToolStripMenuItem"
        Me.QualsOnEntryToolStripMenuItem.Size = New System.Drawing.Size(261, 22)
        Me.QualsOnEntryToolStripMenuItem.Text = "Quals On Entry && Mapping"
        '
        'QualsOnEntryByQualMappingToolStripMenuItem
        '
        Me.QualsOnEntryByQualMappingToolStripMenuItem.Name = "QualsOnEntryByQualMappingToolStripMenuItem"
        Me.QualsOnEntryByQualMappingToolStripMenuItem.Size = New System.Drawing.Size(261, 22)
        Me.QualsOnEntryByQualMappingToolStripMenuItem.Text = "Quals On Entry By Qual && Mapping"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(261, 22)
        Me.ToolStripMenuItem1.Text = "Quals On Entry Points"
        '
        'ToolStripSeparator26
        '
        Me.ToolStripSeparator26.Name = "ToolStripSeparator26"
        Me.ToolStripSeparator26.Size = New System.Drawing.Size(258, 6)
        '
        'FreezeTargetGradesToolStripMenuItem
        '
        Me.FreezeTargetGradesToolStripMenuItem.Name = "FreezeTargetGradesToolStripMenuItem"
        Me.FreezeTargetGradesToolStripMenuItem.Size = New System.Drawing.Size(261, 22)
        Me.FreezeTargetGradesToolStripMenuItem.Text = "Freeze Target Grades"
        '
        'ToolStripSeparator14
        '
        Me.ToolStripSeparator14.Name = "ToolStripSeparator14"
        Me.ToolStripSeparator14.Size = New System.Drawing.Size(258, 6)
        '
        'L3VAStudentToolStripMenuItem
        '
        Me.L3VAStudentToolStripMenuItem.Name = "L3VAStudentToolStripMenuItem"
        Me.L3VAStudentToolStripMenuItem.Size = New System.Drawing.Size(261, 22)
        Me.L3VAStudentToolStripMenuItem.Text = "L3VA Student && Mapping"
        '
        'L3VAStudentMappingInformationToolStripMenuItem
        '
        Me.L3VAStudentMappingInformationToolStripMenuItem.Name = "L3VAStudentMappingInformationToolStripMenuItem"
        Me.L3VAStudentMappingInformationToolStripMenuItem.Size = New System.Drawing.Size(261, 22)
        Me.L3VAStudentMappingInformationToolStripMenuItem.Text = "L3VA Student Mapping Information"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(258, 6)
        '
        'InYearGradesToolStripMenuItem
        '
        Me.InYearGradesToolStripMenuItem.Name = "InYearGradesToolStripMenuItem"
        Me.InYearGradesToolStripMenuItem.Size = New System.Drawing.Size(261, 22)
        Me.InYearGradesToolStripMenuItem.Text = "In Year Grades"
        '
        'ToolStripSeparator10
        '
        Me.ToolStripSeparator10.Name = "ToolStripSeparator10"
        Me.ToolStripSeparator10.Size = New System.Drawing.Size(258, 6)
        '
        'KS5AimStudentMappingToolStripMenuItem
        '
        Me.KS5AimStudentMappingToolStripMenuItem.Name = "KS5AimStudentMappingToolStripMenuItem"
        Me.KS5AimStudentMappingToolStripMenuItem.Size = New System.Drawing.Size(261, 22)
        Me.KS5AimStudentMappingToolStripMenuItem.Text = "KS5Aim Student && Mapping"
        '
        'ToolStripSeparator12
        '
        Me.ToolStripSeparator12.Name = "ToolStripSeparator12"
        Me.ToolStripSeparator12.Size = New System.Drawing.Size(258, 6)
        '
        'KS5PupStudentToolStripMenuItem
        '
        Me.KS5PupStudentToolStripMenuItem.Name = "KS5PupStudentToolStripMenuItem"
        Me.KS5PupStudentToolStripMenuItem.Size = New System.Drawing.Size(261, 22)
        Me.KS5PupStudentToolStripMenuItem.Text = "KS5Pup Student"
        '
        'TablesCheckingProgressionToolStripMenuItem
        '
        Me.TablesCheckingProgressionToolStripMenuItem.Name = "TablesCheckingProgressionToolStripMenuItem"
        Me.TablesCheckingProgressionToolStripMenuItem.Size = New System.Drawing.Size(261, 22)
        Me.TablesCheckingProgressionToolStripMenuItem.Text = "Tables Checking Progression"
        '
        'ToolStripSeparator23
        '
        Me.ToolStripSeparator23.Name = "ToolStripSeparator23"
        Me.ToolStripSeparator23.Size = New System.Drawing.Size(258, 6)
        '
        'AuditTrailToolStripMenuItem
        '
        Me.AuditTrailToolStripMenuItem.Name = "AuditTrailToolStripMenuItem"
        Me.AuditTrailToolStripMenuItem.Size = New System.Drawing.Size(261, 22)
        Me.AuditTrailToolStripMenuItem.Text = "Audit Trail"
        '
        'ToolStripSeparator33
        '
        Me.ToolStripSeparator33.Name = "ToolStripSeparator33"
        Me.ToolStripSeparator33.Size = New System.Drawing.Size(258, 6)
        '
        'StudentAttendanceByRegisterToolStripMenuItem
        '
        Me.StudentAttendanceByRegisterToolStripMenuItem.Name = "StudentAttendanceByRegisterToolStripMenuItem"
        Me.StudentAttendanceByRegisterToolStripMenuItem.Size = New System.Drawing.Size(261, 22)
        Me.StudentAttendanceByRegisterToolStripMenuItem.Text = "Student Attendance By Register"
        '
        'ImportToolStripMenuItem
        '
        Me.ImportToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ImportDataToolStripMenuItem, Me.ImportHistory2ToolStripMenuItem, Me.CSVToolStripMenuItem})
        Me.ImportToolStripMenuItem.Name = "ImportToolStripMenuItem"
        Me.ImportToolStripMenuItem.Size = New System.Drawing.Size(55, 20)
        Me.ImportToolStripMenuItem.Text = "Import"
        '
        'ImportDataToolStripMenuItem
        '
        Me.ImportDataToolStripMenuItem.Name = "ImportDataToolStripMenuItem"
        Me.ImportDataToolStripMenuItem.Size = New System.Drawing.Size(153, 22)
        Me.ImportDataToolStripMenuItem.Text = "Import Data"
        '
        'ImportHistory2ToolStripMenuItem
        '
        Me.ImportHistory2ToolStripMenuItem.Name = "ImportHistory2ToolStripMenuItem"
        Me.ImportHistory2ToolStripMenuItem.Size = New System.Drawing.Size(153, 22)
        Me.ImportHistory2ToolStripMenuItem.Text = "Import History"
        '
        'CSVToolStripMenuItem
        '
        Me.CSVToolStripMenuItem.Name = "CSVToolStripMenuItem"
        Me.CSVToolStripMenuItem.Size = New System.Drawing.Size(153, 22)
        Me.CSVToolStripMenuItem.Text = "Format csv File"
        '
        'SystemMaintenanceToolStripMenuItem
        '
        Me.SystemMaintenanceToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.DatabaseConfigurationToolStripMenuItem, Me.UserAccountsToolStripMenuItem, Me.UserDefinedFieldsToolStripMenuItem, Me.SystemSettingsFlagsToolStripMenuItem, Me.SystemSettingsValuesToolStripMenuItem, Me.LicenceKeyToolStripMenuItem, Me.ToolStripSeparator22, Me.InYearGradeWebSettingsToolStripMenuItem, Me.ToolStripSeparator29, Me.EncryptPasswordTextToolStripMenuItem, Me.ToolStripSeparator32, Me.DataManagementToolStripMenuItem, Me.OneGradePlusErrorLogToolStripMenuItem, Me.ToolStripSeparator30, Me.MarkbookDataTransferToolStripMenuItem})
        Me.SystemMaintenanceToolStripMenuItem.Name = "SystemMaintenanceToolStripMenuItem"
        Me.SystemMaintenanceToolStripMenuItem.Size = New System.Drawing.Size(129, 20)
        Me.SystemMaintenanceToolStripMenuItem.Text = "System Maintenance"
        '
        'DatabaseConfigurationToolStripMenuItem
        '
        Me.DatabaseConfigurationToolStripMenuItem.Name = "DatabaseConfigurationToolStripMenuItem"
        Me.DatabaseConfigurationToolStripMenuItem.Size = New System.Drawing.Size(212, 22)
        Me.DatabaseConfigurationToolStripMenuItem.Text = "Database Connection"
        '
        'UserAccountsToolStripMenuItem
        '
        Me.UserAccountsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.UserAccountsToolStripMenuItem1, Me.StaffAccountsToolStripMenuItem, Me.StudentAccountsToolStripMenuItem, Me.ToolStripSeparator31, Me.PermissionGroupsToolStripMenuItem})
        Me.UserAccountsToolStripMenuItem.Name = "UserAccountsToolStripMenuItem"
        Me.UserAccountsToolStripMenuItem.Size = New System.Drawing.Size(212, 22)
        Me.UserAccountsToolStripMenuItem.Text = "User Accounts"
        '
        'UserAccountsToolStripMenuItem1
        '
        Me.UserAccountsToolStripMenuItem1.Name = "UserAccountsToolStripMenuItem1"
        Me.UserAccountsToolStripMenuItem1.Size = New System.Drawing.Size(173, 22)
        Me.UserAccountsToolStripMenuItem1.Text = "User Accounts"
        '
        'StaffAccountsToolStripMenuItem
        '
        Me.StaffAccountsToolStripMenuItem.Name = "StaffAccountsToolStripMenuItem"
        Me.StaffAccountsToolStripMenuItem.Size = New System.Drawing.Size(173, 22)
        Me.StaffAccountsToolStripMenuItem.Text = "Staff Accounts"
        '
        'StudentAccountsToolStripMenuItem
        '
        Me.StudentAccountsToolStripMenuItem.Name = "StudentAccountsToolStripMenuItem"
        Me.StudentAccountsToolStripMenuItem.Size = New System.Drawing.Size(173, 22)
        Me.StudentAccountsToolStripMenuItem.Text = "Student Accounts"
        '
        'ToolStripSeparator31
        '
        Me.ToolStripSeparator31.Name = "ToolStripSeparator31"
        Me.ToolStripSeparator31.Size = New System.Drawing.Size(170, 6)
        '
        'PermissionGroupsToolStripMenuItem
        '
        Me.PermissionGroupsToolStripMenuItem.Name = "PermissionGroupsToolStripMenuItem"
        Me.PermissionGroupsToolStripMenuItem.Size = New System.Drawing.Size(173, 22)
        Me.PermissionGroupsToolStripMenuItem.Text = "Permission Groups"
        '
        'UserDefinedFieldsToolStripMenuItem
        '
        Me.UserDefinedFieldsToolStripMenuItem.Name = "UserDefinedFieldsToolStripMenuItem"
        Me.UserDefinedFieldsToolStripMenuItem.Size = New System.Drawing.Size(212, 22)
        Me.UserDefinedFieldsToolStripMenuItem.Text = "User Defined Fields"
        '
        'SystemSettingsFlagsToolStripMenuItem
        '
        Me.SystemSettingsFlagsToolStripMenuItem.Name = "SystemSettingsFlagsToolStripMenuItem"
        Me.SystemSettingsFlagsToolStripMenuItem.Size = New System.Drawing.Size(212, 22)
        Me.SystemSettingsFlagsToolStripMenuItem.Text = "System Settings - Flags"
        '
        'SystemSettingsValuesToolStripMenuItem
        '
        Me.SystemSettingsValuesToolStripMenuItem.Name = "SystemSettingsValuesToolStripMenuItem"
        Me.SystemSettingsValuesToolStripMenuItem.Size = New System.Drawing.Size(212, 22)
        Me.SystemSettingsValuesToolStripMenuItem.Text = "System Settings - Values"
        '
        'LicenceKeyToolStripMenuItem
        '
        Me.LicenceKeyToolStripMenuItem.Name = "LicenceKeyToolStripMenuItem"
        Me.LicenceKeyToolStripMenuItem.Size = New System.Drawing.Size(212, 22)
        Me.LicenceKeyToolStripMenuItem.Text = "Licence Key"
        '
        'ToolStripSeparator22
        '
        Me.ToolStripSeparator22.Name = "ToolStripSeparator22"
        Me.ToolStripSeparator22.Size = New System.Drawing.Size(209, 6)
        '
        'InYearGradeWebSettingsToolStripMenuItem
        '
        Me.InYearGradeWebSettingsToolStripMenuItem.Name = "InYearGradeWebSettingsToolStripMenuItem"
        Me.InYearGradeWebSettingsToolStripMenuItem.Size = New System.Drawing.Size(212, 22)
        Me.InYearGradeWebSettingsToolStripMenuItem.Text = "InYear Grade Web Settings"
        '
        'ToolStripSeparator29
        '
        Me.ToolStripSeparator29.Name = "ToolStripSeparator29"
        Me.ToolStripSeparator29.Size = New System.Drawing.Size(209, 6)
        '
        'EncryptPasswordTextToolStripMenuItem
        '
        Me.EncryptPasswordTextToolStripMenuItem.Name = "EncryptPasswordTextToolStripMenuItem"
        Me.EncryptPasswordTextToolStripMenuItem.Size = New System.Drawing.Size(212, 22)
        Me.EncryptPasswordTextToolStripMenuItem.Text = "Encrypt Password Text"
        '
        'ToolStripSeparator32
        '
        Me.ToolStripSeparator32.Name = "ToolStripSeparator32"
        Me.ToolStripSeparator32.Size = New System.Drawing.Size(209, 6)
        '
        'DataManagementToolStripMenuItem
        '
        Me.DataManagementToolStripMenuItem.Name = "DataManagementToolStripMenuItem"
        Me.DataManagementToolStripMenuItem.Size = New System.Drawing.Size(212, 22)
        Me.DataManagementToolStripMenuItem.Text = "Data Management"
        '
        'OneGradePlusErrorLogToolStripMenuItem
        '
        Me.OneGradePlusErrorLogToolStripMenuItem.Name = "OneGradePlusErrorLogToolStripMenuItem"
        Me.OneGradePlusErrorLogToolStripMenuItem.Size = New System.Drawing.Size(212, 22)
        Me.OneGradePlusErrorLogToolStripMenuItem.Text = "OneGradePlus Error Log"
        '
        'ToolStripSeparator30
        '
        Me.ToolStripSeparator30.Name = "ToolStripSeparator30"
        Me.ToolStripSeparator30.Size = New System.Drawing.Size(209, 6)
        '
        'MarkbookDataTransferToolStripMenuItem
        '
        Me.MarkbookDataTransferToolStripMenuItem.Name = "MarkbookDataTransferToolStripMenuItem"
        Me.MarkbookDataTransferToolStripMenuItem.Size = New System.Drawing.Size(212, 22)
        Me.MarkbookDataTransferToolStripMenuItem.Text = "Markbook Data Transfer"
        '
        'ValueAddedToolStripMenuItem
        '
        Me.ValueAddedToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Form2ToolStripMenuItem, Me.CAVAStudentAnalysisToolStripMenuItem, Me.EstimatedVsActualAnalysisToolStripMenuItem, Me.EstActVAGroupingToolStripMenuItem})
        Me.ValueAddedToolStripMenuItem.Name = "ValueAddedToolStripMenuItem"
        Me.ValueAddedToolStripMenuItem.Size = New System.Drawing.Size(85, 20)
        Me.ValueAddedToolStripMenuItem.Text = "Value Added"
        '
        'Form2ToolStripMenuItem
        '
        Me.Form2ToolStripMenuItem.Name = "Form2ToolStripMenuItem"
        Me.Form2ToolStripMenuItem.Size = New System.Drawing.Size(272, 22)
        Me.Form2ToolStripMenuItem.Text = "L3VA Student Analysis"
        '
        'CAVAStudentAnalysisToolStripMenuItem
        '
        Me.CAVAStudentAnalysisToolStripMenuItem.Name = "CAVAStudentAnalysisToolStripMenuItem"
        Me.CAVAStudentAnalysisToolStripMenuItem.Size = New System.Drawing.Size(272, 22)
        Me.CAVAStudentAnalysisToolStripMenuItem.Text = "CA VA Student Analysis"
        '
        'EstimatedVsActualAnalysisToolStripMenuItem
        '
        Me.EstimatedVsActualAnalysisToolStripMenuItem.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold)
        Me.EstimatedVsActualAnalysisToolStripMenuItem.Name = "EstimatedVsActualAnalysisToolStripMenuItem"
        Me.EstimatedVsActualAnalysisToolStripMenuItem.Size = New System.Drawing.Size(272, 22)
        Me.EstimatedVsActualAnalysisToolStripMenuItem.Text = "Estimated vs Actual Analysis"
        '
        'EstActVAGroupingToolStripMenuItem
        '
        Me.EstActVAGroupingToolStripMenuItem.Name = "EstActVAGroupingToolStripMenuItem"
        Me.EstActVAGroupingToolStripMenuItem.Size = New System.Drawing.Size(272, 22)
        Me.EstActVAGroupingToolStripMenuItem.Text = "Estimated vs Actual Analysis Grouped"
        '
        'MathsEnglishToolStripMenuItem
        '
        Me.MathsEnglishToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ImportToolStripMenuItem1, Me.ToolStripSeparator9, Me.ReferenceDataToolStripMenuItem1, Me.ToolStripSeparator15, Me.ImportedDataToolStripMenuItem1, Me.ToolStripSeparator16, Me.AnalysisToolStripMenuItem})
        Me.MathsEnglishToolStripMenuItem.Name = "MathsEnglishToolStripMenuItem"
        Me.MathsEnglishToolStripMenuItem.Size = New System.Drawing.Size(101, 20)
        Me.MathsEnglishToolStripMenuItem.Text = "English / Maths"
        '
        'ImportToolStripMenuItem1
        '
        Me.ImportToolStripMenuItem1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ImportDataEMToolStripMenuItem, Me.ImportHistoryToolStripMenuItem, Me.FormatCsvFileToolStripMenuItem})
        Me.ImportToolStripMenuItem1.Name = "ImportToolStripMenuItem1"
        Me.ImportToolStripMenuItem1.Size = New System.Drawing.Size(153, 22)
        Me.ImportToolStripMenuItem1.Text = "Import"
        '
        'ImportDataEMToolStripMenuItem
        '
        Me.ImportDataEMToolStripMenuItem.Name = "ImportDataEMToolStripMenuItem"
        Me.ImportDataEMToolStripMenuItem.Size = New System.Drawing.Size(222, 22)
        Me.ImportDataEMToolStripMenuItem.Text = "Import English / Maths Data"
        '
        'ImportHistoryToolStripMenuItem
        '
        Me.ImportHistoryToolStripMenuItem.Name = "ImportHistoryToolStripMenuItem"
        Me.ImportHistoryToolStripMenuItem.Size = New System.Drawing.Size(222, 22)
        Me.ImportHistoryToolStripMenuItem.Text = "Import History"
        '
        'FormatCsvFileToolStripMenuItem
        '
        Me.FormatCsvFileToolStripMenuItem.Name = "FormatCsvFileToolStripMenuItem"
        Me.FormatCsvFileToolStripMenuItem.Size = New System.Drawing.Size(222, 22)
        Me.FormatCsvFileToolStripMenuItem.Text = "Format csv File"
        '
        'ToolStripSeparator9
        '
        Me.ToolStripSeparator9.Name = "ToolStripSeparator9"
        Me.ToolStripSeparator9.Size = New System.Drawing.Size(150, 6)
        '
        'ReferenceDataToolStripMenuItem1
        '
        Me.ReferenceDataToolStripMenuItem1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.LearningAimBaseToolStripMenuItem, Me.LearningAimProgressToolStripMenuItem, Me.ToolStripSeparator11, Me.LearningAimGradeBaseToolStripMenuItem, Me.LearningAimGradeProgressToolStripMenuItem})
        Me.ReferenceDataToolStripMenuItem1.Name = "ReferenceDataToolStripMenuItem1"
        Me.ReferenceDataToolStripMenuItem1.Size = New System.Drawing.Size(153, 22)
        Me.ReferenceDataToolStripMenuItem1.Text = "Reference Data"
        '
        'LearningAimBaseToolStripMenuItem
        '
        Me.LearningAimBaseToolStripMenuItem.Name = "LearningAimBaseToolStripMenuItem"
        Me.LearningAimBaseToolStripMenuItem.Size = New System.Drawing.Size(224, 22)
        Me.LearningAimBaseToolStripMenuItem.Text = "LearningAim Base"
        '
        'LearningAimProgressToolStripMenuItem
        '
        Me.LearningAimProgressToolStripMenuItem.Name = "LearningAimProgressToolStripMenuItem"
        Me.LearningAimProgressToolStripMenuItem.Size = New System.Drawing.Size(224, 22)
        Me.LearningAimProgressToolStripMenuItem.Text = "LearningAim Progress"
        '
        'ToolStripSeparator11
        '
        Me.ToolStripSeparator11.Name = "ToolStripSeparator11"
        Me.ToolStripSeparator11.Size = New System.Drawing.Size(221, 6)
        '
        'LearningAimGradeBaseToolStripMenuItem
        '
        Me.LearningAimGradeBaseToolStripMenuItem.Name = "LearningAimGradeBaseToolStripMenuItem"
        Me.LearningAimGradeBaseToolStripMenuItem.Size = New System.Drawing.Size(224, 22)
        Me.LearningAimGradeBaseToolStripMenuItem.Text = "LearningAim Grade Base"
        '
        'LearningAimGradeProgressToolStripMenuItem
        '
        Me.LearningAimGradeProgressToolStripMenuItem.Name = "LearningAimGradeProgressToolStripMenuItem"
        Me.LearningAimGradeProgressToolStripMenuItem.Size = New System.Drawing.Size(224, 22)
        Me.LearningAimGradeProgressToolStripMenuItem.Text = "LearningAim Grade Progress"
        '
        'ToolStripSeparator15
        '
        Me.ToolStripSeparator15.Name = "ToolStripSeparator15"
        Me.ToolStripSeparator15.Size = New System.Drawing.Size(150, 6)
        '
        'ImportedDataToolStripMenuItem1
        '
        Me.ImportedDataToolStripMenuItem1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.StudentToolStripMenuItem1, Me.EnrolmentToolStripMenuItem1, Me.ToolStripSeparator17, Me.CourseToolStripMenuItem1, Me.ToolStripSeparator18, Me.StudentQualsOnEntryToolStripMenuItem, Me.StudentQualsOnEntryByQualToolStripMenuItem, Me.ToolStripSeparator19, Me.DfEDataKS5PupToolStripMenuItem, Me.ToolStripSeparator20, Me.InYearGradesToolStripMenuItem1})
        Me.ImportedDataToolStripMenuItem1.Name = "ImportedDataToolStripMenuItem1"
        Me.ImportedDataToolStripMenuItem1.Size = New System.Drawing.Size(153, 22)
        Me.ImportedDataToolStripMenuItem1.Text = "Imported Data"
        '
        'StudentToolStripMenuItem1
        '
        Me.StudentToolStripMenuItem1.Name = "StudentToolStripMenuItem1"
        Me.StudentToolStripMenuItem1.Size = New System.Drawing.Size(241, 22)
        Me.StudentToolStripMenuItem1.Text = "Student"
        '
        'EnrolmentToolStripMenuItem1
        '
        Me.EnrolmentToolStripMenuItem1.Name = "EnrolmentToolStripMenuItem1"
        Me.EnrolmentToolStripMenuItem1.Size = New System.Drawing.Size(241, 22)
        Me.EnrolmentToolStripMenuItem1.Text = "Enrolment"
        '
        'ToolStripSeparator17
        '
        Me.ToolStripSeparator17.Name = "ToolStripSeparator17"
        Me.ToolStripSeparator17.Size = New System.Drawing.Size(238, 6)
        '
        'CourseToolStripMenuItem1
        '
        Me.CourseToolStripMenuItem1.Name = "CourseToolStripMenuItem1"
        Me.CourseToolStripMenuItem1.Size = New System.Drawing.Size(241, 22)
        Me.CourseToolStripMenuItem1.Text = "Course"
        '
        'ToolStripSeparator18
        '
        Me.ToolStripSeparator18.Name = "ToolStripSeparator18"
        Me.ToolStripSeparator18.Size = New System.Drawing.Size(238, 6)
        '
        'StudentQualsOnEntryToolStripMenuItem
        '
        Me.StudentQualsOnEntryToolStripMenuItem.Name = "StudentQualsOnEntryToolStripMenuItem"
        Me.StudentQualsOnEntryToolStripMenuItem.Size = New System.Drawing.Size(241, 22)
        Me.StudentQualsOnEntryToolStripMenuItem.Text = "Student Quals On Entry"
        '
        'StudentQualsOnEntryByQualToolStripMenuItem
        '
        Me.StudentQualsOnEntryByQualToolStripMenuItem.Name = "StudentQualsOnEntryByQualToolStripMenuItem"
        Me.StudentQualsOnEntryByQualToolStripMenuItem.Size = New System.Drawing.Size(241, 22)
        Me.StudentQualsOnEntryByQualToolStripMenuItem.Text = "Student Quals On Entry by Qual"
        '
        'ToolStripSeparator19
        '
        Me.ToolStripSeparator19.Name = "ToolStripSeparator19"
        Me.ToolStripSeparator19.Size = New System.Drawing.Size(238, 6)
        '
        'DfEDataKS5PupToolStripMenuItem
        '
        Me.DfEDataKS5PupToolStripMenuItem.Name = "DfEDataKS5PupToolStripMenuItem"
        Me.DfEDataKS5PupToolStripMenuItem.Size = New System.Drawing.Size(241, 22)
        Me.DfEDataKS5PupToolStripMenuItem.Text = "DfE data - KS5 Pup "
        '
        'ToolStripSeparator20
        '
        Me.ToolStripSeparator20.Name = "ToolStripSeparator20"
        Me.ToolStripSeparator20.Size = New System.Drawing.Size(238, 6)
        '
        'InYearGradesToolStripMenuItem1
        '
        Me.InYearGradesToolStripMenuItem1.Name = "InYearGradesToolStripMenuItem1"
        Me.InYearGradesToolStripMenuItem1.Size = New System.Drawing.Size(241, 22)
        Me.InYearGradesToolStripMenuItem1.Text = "InYear Grades"
        '
        'ToolStripSeparator16
        '
        Me.ToolStripSeparator16.Name = "ToolStripSeparator16"
        Me.ToolStripSeparator16.Size = New System.Drawing.Size(150, 6)
        '
        'AnalysisToolStripMenuItem
        '
        Me.AnalysisToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.InYearAnalysisStudentToolStripMenuItem, Me.InYearAnalysisEnrolmentToolStripMenuItem, Me.ToolStripSeparator21, Me.DfE3YrAnalysisToolStripMenuItem})
        Me.AnalysisToolStripMenuItem.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold)
        Me.AnalysisToolStripMenuItem.Name = "AnalysisToolStripMenuItem"
        Me.AnalysisToolStripMenuItem.Size = New System.Drawing.Size(153, 22)
        Me.AnalysisToolStripMenuItem.Text = "Analysis"
        '
        'InYearAnalysisStudentToolStripMenuItem
        '
        Me.InYearAnalysisStudentToolStripMenuItem.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.InYearAnalysisStudentToolStripMenuItem.Name = "InYearAnalysisStudentToolStripMenuItem"
        Me.InYearAnalysisStudentToolStripMenuItem.Size = New System.Drawing.Size(224, 22)
        Me.InYearAnalysisStudentToolStripMenuItem.Text = "InYear Analysis - Student"
        '
        'InYearAnalysisEnrolmentToolStripMenuItem
        '
        Me.InYearAnalysisEnrolmentToolStripMenuItem.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold)
        Me.InYearAnalysisEnrolmentToolStripMenuItem.Name = "InYearAnalysisEnrolmentToolStripMenuItem"
        Me.InYearAnalysisEnrolmentToolStripMenuItem.Size = New System.Drawing.Size(224, 22)
        Me.InYearAnalysisEnrolmentToolStripMenuItem.Text = "InYear Analysis - Enrolment"
        '
        'ToolStripSeparator21
        '
        Me.ToolStripSeparator21.Name = "ToolStripSeparator21"
        Me.ToolStripSeparator21.Size = New System.Drawing.Size(221, 6)
        '
        'DfE3YrAnalysisToolStripMenuItem
        '
        Me.DfE3YrAnalysisToolStripMenuItem.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.DfE3YrAnalysisToolStripMenuItem.Name = "DfE3YrAnalysisToolStripMenuItem"
        Me.DfE3YrAnalysisToolStripMenuItem.Size = New System.Drawing.Size(224, 22)
        Me.DfE3YrAnalysisToolStripMenuItem.Text = "DfE 3Yr Analysis"
        '
        'DeltaToolStripMenuItem
        '
        Me.DeltaToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.DeltaCategoryToolStripMenuItem, Me.DeltaCategoryBandingToolStripMenuItem, Me.DeltaAcademicYearStartDateToolStripMenuItem, Me.DeltaStudentInfoFlagDefinitionToolStripMenuItem, Me.ToolStripSeparator28, Me.ImportDLToolStripMenuItem, Me.ImportedDataToolStripMenuItem2})
        Me.DeltaToolStripMenuItem.Name = "DeltaToolStripMenuItem"
        Me.DeltaToolStripMenuItem.Size = New System.Drawing.Size(46, 20)
        Me.DeltaToolStripMenuItem.Text = "Delta"
        '
        'DeltaCategoryToolStripMenuItem
        '
        Me.DeltaCategoryToolStripMenuItem.Name = "DeltaCategoryToolStripMenuItem"
        Me.DeltaCategoryToolStripMenuItem.Size = New System.Drawing.Size(249, 22)
        Me.DeltaCategoryToolStripMenuItem.Text = "Delta Category"
        '
        'DeltaCategoryBandingToolStripMenuItem
        '
        Me.DeltaCategoryBandingToolStripMenuItem.Name = "DeltaCategoryBandingToolStripMenuItem"
        Me.DeltaCategoryBandingToolStripMenuItem.Size = New System.Drawing.Size(249, 22)
        Me.DeltaCategoryBandingToolStripMenuItem.Text = "Delta Category Banding"
        '
        'DeltaAcademicYearStartDateToolStripMenuItem
        '
        Me.DeltaAcademicYearStartDateToolStripMenuItem.Name = "DeltaAcademicYearStartDateToolStripMenuItem"
        Me.DeltaAcademicYearStartDateToolStripMenuItem.Size = New System.Drawing.Size(249, 22)
        Me.DeltaAcademicYearStartDateToolStripMenuItem.Text = "Delta AcademicYear Start Date"
        '
        'DeltaStudentInfoFlagDefinitionToolStripMenuItem
        '
        Me.DeltaStudentInfoFlagDefinitionToolStripMenuItem.Name = "DeltaStudentInfoFlagDefinitionToolStripMenuItem"
        Me.DeltaStudentInfoFlagDefinitionToolStripMenuItem.Size = New System.Drawing.Size(249, 22)
        Me.DeltaStudentInfoFlagDefinitionToolStripMenuItem.Text = "Delta Student Info Flag Definition"
        '
        'ToolStripSeparator28
        '
        Me.ToolStripSeparator28.Name = "ToolStripSeparator28"
        Me.ToolStripSeparator28.Size = New System.Drawing.Size(246, 6)
        '
        'ImportDLToolStripMenuItem
        '
        Me.ImportDLToolStripMenuItem.Name = "ImportDLToolStripMenuItem"
        Me.ImportDLToolStripMenuItem.Size = New System.Drawing.Size(249, 22)
        Me.ImportDLToolStripMenuItem.Text = "Import Data"
        '
        'ImportedDataToolStripMenuItem2
        '
        Me.ImportedDataToolStripMenuItem2.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.DeltaStudentValuesToolStripMenuItem, Me.DeltaEnrolmentInformationToolStripMenuItem, Me.DeltaStudentInterventionsToolStripMenuItem, Me.DeltaStudentInformationFlagsToolStripMenuItem})
        Me.ImportedDataToolStripMenuItem2.Name = "ImportedDataToolStripMenuItem2"
        Me.ImportedDataToolStripMenuItem2.Size = New System.Drawing.Size(249, 22)
        Me.ImportedDataToolStripMenuItem2.Text = "Imported Data"
        '
        'DeltaStudentValuesToolStripMenuItem
        '
        Me.DeltaStudentValuesToolStripMenuItem.Name = "DeltaStudentValuesToolStripMenuItem"
        Me.DeltaStudentValuesToolStripMenuItem.Size = New System.Drawing.Size(241, 22)
        Me.DeltaStudentValuesToolStripMenuItem.Text = "Delta Student Values"
        '
        'DeltaEnrolmentInformationToolStripMenuItem
        '
        Me.DeltaEnrolmentInformationToolStripMenuItem.Name = "DeltaEnrolmentInformationToolStripMenuItem"
        Me.DeltaEnrolmentInformationToolStripMenuItem.Size = New System.Drawing.Size(241, 22)
        Me.DeltaEnrolmentInformationToolStripMenuItem.Text = "Delta Enrolment Information"
        '
        'DeltaStudentInterventionsToolStripMenuItem
        '
        Me.DeltaStudentInterventionsToolStripMenuItem.Name = "DeltaStudentInterventionsToolStripMenuItem"
        Me.DeltaStudentInterventionsToolStripMenuItem.Size = New System.Drawing.Size(241, 22)
        Me.DeltaStudentInterventionsToolStripMenuItem.Text = "Delta Student Interventions"
        '
        'DeltaStudentInformationFlagsToolStripMenuItem
        '
        Me.DeltaStudentInformationFlagsToolStripMenuItem.Name = "DeltaStudentInformationFlagsToolStripMenuItem"
        Me.DeltaStudentInformationFlagsToolStripMenuItem.Size = New System.Drawing.Size(241, 22)
        Me.DeltaStudentInformationFlagsToolStripMenuItem.Text = "Delta Student Information Flags"
        '
        'CombinedImportSchedulingToolStripMenuItem
        '
        Me.CombinedImportSchedulingToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CombinedImportToolStripMenuItem, Me.JobScheduleToolStripMenuItem})
        Me.CombinedImportSchedulingToolStripMenuItem.Name = "CombinedImportSchedulingToolStripMenuItem"
        Me.CombinedImportSchedulingToolStripMenuItem.Size = New System.Drawing.Size(189, 20)
        Me.CombinedImportSchedulingToolStripMenuItem.Text = "Combined Import && Scheduling"
        '
        'CombinedImportToolStripMenuItem
        '
        Me.CombinedImportToolStripMenuItem.Name = "CombinedImportToolStripMenuItem"
        Me.CombinedImportToolStripMenuItem.Size = New System.Drawing.Size(169, 22)
        Me.CombinedImportToolStripMenuItem.Text = "Combined Import"
        '
        'JobScheduleToolStripMenuItem
        '
        Me.JobScheduleToolStripMenuItem.Name = "JobScheduleToolStripMenuItem"
        Me.JobScheduleToolStripMenuItem.Size = New System.Drawing.Size(169, 22)
        Me.JobScheduleToolStripMenuItem.Text = "Job Schedule"
        '
        'StudentAttendanceByCourseToolStripMenuItem
        '
        Me.StudentAttendanceByCourseToolStripMenuItem.Name = "StudentAttendanceByCourseToolStripMenuItem"
        Me.StudentAttendanceByCourseToolStripMenuItem.Size = New System.Drawing.Size(261, 22)
        Me.StudentAttendanceByCourseToolStripMenuItem.Text = "Student Attendance By Course"
        '
        'Main
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(897, 453)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.DoubleBuffered = True
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.IsMdiContainer = True
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Name = "Main"
        Me.Text = "OneGrade from ZalreRex Ltd."
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
