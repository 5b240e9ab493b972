Imports System.ComponentModel

Partial Public Class Main
    Inherits System.Windows.Forms.Form

#Region "Open Reference Forms via Menu"
    ''' <summary>
    ''' Every handler in this region follows one pattern: take the screen named on the right, and
    ''' hand it with a title string to OpenFormInTab.
    ''' </summary>
    Private Sub CAQualTypeToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CAQualTypeToolStripMenuItem.Click
        ' Form1 is typed as Form, so the screen assigned on the next line must be a Form or derive
        ' from one, and OpenFormInTab receives it through that base type.
        Dim Form1 As New Form
        ' CAQualType is read here as a value, not constructed, so repeated clicks pass whatever
        ' object that name yields at the moment of the click.
        Form1 = CAQualType
        ' This handler does no check of its own for a tab already showing this screen before it
        ' makes the call.
        OpenFormInTab(Form1, "CA Qual Type")
        ' Clearing the local variable drops only this method's reference; the screen itself is not
        ' closed or disposed here.
        Form1 = Nothing
    End Sub
    Private Sub CAQualTypeGradeToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CAQualTypeGradeToolStripMenuItem.Click
        Dim Form1 As New Form
        ' The title is the screen name with spaces added, as in the CAQualType handler above.
        Form1 = CAQualTypeGrade
        OpenFormInTab(Form1, "CA Qual Type Grade")
        Form1 = Nothing
    End Sub
    Private Sub CANationalToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CANationalToolStripMenuItem.Click
        Dim Form1 As New Form
        Form1 = CANational
        OpenFormInTab(Form1, "CA National")
        Form1 = Nothing
    End Sub
    Private Sub CollegeHeadlineFiguresToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CollegeHeadlineFiguresToolStripMenuItem.Click
        Dim Form1 As New Form
        ' CollegeHeadlineFiguresToolStripMenuItem opens CollegeGenericTarget, and the title
        ' follows the screen name rather than the menu item's name.
        Form1 = CollegeGenericTarget
        OpenFormInTab(Form1, "College Generic Target")
        Form1 = Nothing
    End Sub
    Private Sub UngradedQualsGradesAndPointsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles UngradedQualsGradesAndPointsToolStripMenuItem.Click
        Dim Form1 As New Form
        Form1 = UngradedQualifications_PointsGrades
        ' The title says Pass / Fail while the menu and screen names say Ungraded, so a search for
        ' this screen should try both wordings.
        OpenFormInTab(Form1, "Pass / Fail Qualifications Points Grades")
        Form1 = Nothing
    End Sub
    Private Sub NoGradeProgressionGradesAndPointsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles NoGradeProgressionGradesAndPointsToolStripMenuItem.Click
        Dim Form1 As New Form
        ' GradingScheme_NoGrade is a sibling of GradingScheme_Ofqual, which the next handler opens
        ' under its own menu item.
        Form1 = GradingScheme_NoGrade
        OpenFormInTab(Form1, "NoGrade Progression Points and Grades")
        Form1 = Nothing
    End Sub
    Private Sub OfqualGradingSchemesToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles OfqualGradingSchemesToolStripMenuItem.Click
        Dim Form1 As New Form
        Form1 = GradingScheme_Ofqual
        OpenFormInTab(Form1, "Ofqual Grading Schemes")
        Form1 = Nothing
    End Sub
    Private Sub InYearGradeEffortToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles InYearGradeEffortToolStripMenuItem.Click
        Dim Form1 As New Form
        ' InYearGradeEffort is a separate screen from InYear and InYearGradeSettings, which other
        ' handlers below open.
        Form1 = InYearGradeEffort
        OpenFormInTab(Form1, "InYear Grade - Effort")
        Form1 = Nothing
    End Sub
    Private Sub L3VANationalProgressToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles L3VANationalProgressToolStripMenuItem.Click
        Dim Form1 As New Form
        ' The L3VA menu item opens a screen named only NationalProgress, and the title leaves out
        ' the L3VA part as well.
        Form1 = NationalProgress
        OpenFormInTab(Form1, "National Progress")
        Form1 = Nothing
    End Sub
    Private Sub EntryLearningAimTypeToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles EntryLearningAimTypeToolStripMenuItem.Click
        Dim Form1 As New Form
        Form1 = EntryLearningAimType
        OpenFormInTab(Form1, "Entry Learning Aim Type")
        Form1 = Nothing
    End Sub
    Private Sub EntryLearningAimTypeGradeToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles EntryLearningAimTypeGradeToolStripMenuItem.Click
        Dim Form1 As New Form
        ' This grade screen pairs with EntryLearningAimType above; each has its own menu item and
        ' title.
        Form1 = EntryLearningAimTypeGrade
        OpenFormInTab(Form1, "Entry Learning Aim Type Grade")
        Form1 = Nothing
    End Sub
    Private Sub StudentToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles StudentToolStripMenuItem.Click
        Dim Form1 As New Form
        ' StudentToolStripMenuItem opens Student, while StudentToolStripMenuItem1 further down
        ' opens EngMatStudent; the trailing 1 is the only difference in the item names.
        Form1 = Student
        OpenFormInTab(Form1, "Imported Student Data")
        Form1 = Nothing
    End Sub
    ''' <summary>
    ''' Bound to EnrolmentMappingToolStripMenuItem, whatever the method name says; it opens the
    ''' Enrolment screen.
    ''' </summary>
    Private Sub EnrolmentToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles EnrolmentMappingToolStripMenuItem.Click
        Dim Form1 As New Form
        ' The Enrolment screen opens here, while EnrolmentToolStripMenuItem1 further down opens
        ' EngMatEnrolment.
        Form1 = Enrolment
        OpenFormInTab(Form1, "Imported Enrolment Data")
        Form1 = Nothing
    End Sub
    Private Sub QualificationLearningAimMappingToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles QualificationLearningAimMappingToolStripMenuItem.Click
        Dim Form1 As New Form
        Form1 = QualificationLearningAimMapping
        OpenFormInTab(Form1, "Qualification - Learning Aim Mapping")
        Form1 = Nothing
    End Sub
    Private Sub EnrolmentGradeMappingToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles EnrolmentGradeMappingToolStripMenuItem.Click
        Dim Form1 As New Form
        ' The menu item is named EnrolmentGradeMapping, but the screen carries the Qualification
        ' prefix; its CA counterpart is opened two handlers further down.
        Form1 = QualificationEnrolmentGradeMapping
        OpenFormInTab(Form1, "Qualification Enrolment Grade Mapping")
        Form1 = Nothing
    End Sub
    Private Sub CALearningAimMappingToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CALearningAimMappingToolStripMenuItem.Click
        Dim Form1 As New Form
        ' The CA mapping screens use an underscore after CA (CA_LearningAimMapping,
        ' CA_LearningAimEnrolmentGradeMapping), unlike CAQualType and CANational.
        Form1 = CA_LearningAimMapping
        OpenFormInTab(Form1, "CA Learning Aim Mapping")
        Form1 = Nothing
    End Sub
    Private Sub CAEnrolmentGradeMappingToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CAEnrolmentGradeMappingToolStripMenuItem.Click
        Dim Form1 As New Form
        ' CAEnrolmentGradeMappingToolStripMenuItem leads to CA_LearningAimEnrolmentGradeMapping,
        ' whose title keeps the full Learning Aim wording.
        Form1 = CA_LearningAimEnrolmentGradeMapping
        OpenFormInTab(Form1, "CA Learning Aim Enrolment Grade Mapping")
        Form1 = Nothing
    End Sub
    Private Sub NewMappingFacilityToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles NewMappingFacilityToolStripMenuItem.Click
        Dim Form1 As New Form
        ' NewMappingFacilityToolStripMenuItem opens VAMapping, titled Value Added Mapping, so
        ' neither the menu name nor the screen name matches the title.
        Form1 = VAMapping
        OpenFormInTab(Form1, "Value Added Mapping")
        Form1 = Nothing
    End Sub
    Private Sub QualsOnEntryToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles QualsOnEntryToolStripMenuItem.Click
        Dim Form1 As New Form
        ' StudentQOE is one of several Quals On Entry screens: StudentQOEByQual next,
        ' StudentQOEPoints via ToolStripMenuItem1, and EngMatStudentQOE in the English/Maths
        ' group.
        Form1 = StudentQOE
        OpenFormInTab(Form1, "Imported Quals On Entry Data")
        Form1 = Nothing
    End Sub
    Private Sub QualsOnEntryByQualMappingToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles QualsOnEntryByQualMappingToolStripMenuItem.Click
        Dim Form1 As New Form
        Form1 = StudentQOEByQual
        OpenFormInTab(Form1, "Imported Quals On Entry Data By Qual")
        Form1 = Nothing
    End Sub
    Private Sub FreezeTargetGradesToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles FreezeTargetGradesToolStripMenuItem.Click
        Dim Form1 As New Form
        ' The menu item is plural (FreezeTargetGrades), while the screen and the title are
        ' singular.
        Form1 = FreezeTargetGrade
        OpenFormInTab(Form1, "Freeze Target Grade")
        Form1 = Nothing
    End Sub
    ''' <summary>
    ''' Two menu items are bound here, so both open the same Course screen.
    ''' </summary>
    Private Sub CourseToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CourseToolStripMenuItem.Click, CourseToolStripMenuItem1.Click
        Dim Form1 As New Form
        Form1 = Course
        ' The title uses the Imported prefix, like the titles for the Student, Enrolment and Quals
        ' On Entry screens above.
        OpenFormInTab(Form1, "Imported Course Data")
        Form1 = Nothing
    End Sub
    Private Sub L3VAStudentToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles L3VAStudentToolStripMenuItem.Click
        Dim Form1 As New Form
        Form1 = L3VAStudent
        OpenFormInTab(Form1, "Imported L3 VA Student Data")
        Form1 = Nothing
    End Sub
    Private Sub L3VAStudentMappingInformationToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles L3VAStudentMappingInformationToolStripMenuItem.Click
        Dim Form1 As New Form
        ' This mapping screen is distinct from L3VAStudent opened just above, even though both
        ' menu item names begin with L3VAStudent.
        Form1 = L3VAStudentMappingInformation
        OpenFormInTab(Form1, "L3 VA Student Mapping Information")
        Form1 = Nothing
    End Sub
    Private Sub KS5AimStudentMappingToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles KS5AimStudentMappingToolStripMenuItem.Click
        Dim Form1 As New Form
        ' KS5AimStudentMappingToolStripMenuItem opens KS5AimStudent, and the title describes
        ' imported data, not a mapping.
        Form1 = KS5AimStudent
        OpenFormInTab(Form1, "Imported KS5Aim Student Data")
        Form1 = Nothing
    End Sub
    Private Sub AuditTrailToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles AuditTrailToolStripMenuItem.Click
        Dim Form1 As New Form
        ' AuditTrailToolStripMenuItem opens MappingAuditTrail; the title drops the Mapping part.
        Form1 = MappingAuditTrail
        OpenFormInTab(Form1, "Audit Trail")
        Form1 = Nothing
    End Sub
    Private Sub InYearGradesToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles InYearGradesToolStripMenuItem.Click
        Dim Form1 As New Form
        ' InYear opens here, while InYearGradesToolStripMenuItem1 further down opens EngMatInYear;
        ' only the trailing 1 separates the two item names.
        Form1 = InYear
        OpenFormInTab(Form1, "In Year Grades")
        Form1 = Nothing
    End Sub
    ''' <summary>
    ''' The generically named ToolStripMenuItem1 is the entry for the StudentQOEPoints screen.
    ''' </summary>
    Private Sub ToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem1.Click
        Dim Form1 As New Form
        Form1 = StudentQOEPoints
        ' The title has no Imported prefix, unlike the other two Quals On Entry screens above.
        OpenFormInTab(Form1, "Quals On Entry Points")
        Form1 = Nothing
    End Sub
    Private Sub TablesCheckingProgressionToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles TablesCheckingProgressionToolStripMenuItem.Click
        Dim Form1 As New Form
        Form1 = TablesCheckingProgression
        OpenFormInTab(Form1, "Tables Checking Progression")
        Form1 = Nothing
    End Sub
    Private Sub KS5PupStudentToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles KS5PupStudentToolStripMenuItem.Click
        Dim Form1 As New Form
        Form1 = KS5PupStudent
        ' This title is the bare screen name with no spaces, and so are the next two.
        OpenFormInTab(Form1, "KS5PupStudent")
        Form1 = Nothing
    End Sub
    Private Sub StudentAttendanceByRegisterToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles StudentAttendanceByRegisterToolStripMenuItem.Click
        Dim Form1 As New Form
        Form1 = StudentAttendanceByRegister
        OpenFormInTab(Form1, "StudentAttendanceByRegister")
        Form1 = Nothing
    End Sub
    Private Sub StudentAttendanceByCourseToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles StudentAttendanceByCourseToolStripMenuItem.Click
        Dim Form1 As New Form
        Form1 = StudentAttendanceByCourse
        OpenFormInTab(Form1, "StudentAttendanceByCourse")
        Form1 = Nothing
    End Sub
    ''' <summary>
    ''' Bound to ImportDataToolStripMenuItem; the similarly named handler further down serves the
    ''' English/Maths import item instead.
    ''' </summary>
    Private Sub ImportToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ImportDataToolStripMenuItem.Click
        Dim Form1 As New Form
        ' ImportData is the general import screen; EngMatImportData, DeltaImportData and
        ' CombinedImportData are opened by separate handlers below.
        Form1 = ImportData
        OpenFormInTab(Form1, "Import")
        Form1 = Nothing
    End Sub
    ''' <summary>
    ''' Both import history menu items are bound here, despite the method name, and open the same
    ''' ImportHistory screen.
    ''' </summary>
    Private Sub DataMappingToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ImportHistory2ToolStripMenuItem.Click, ImportHistoryToolStripMenuItem.Click
        Dim Form1 As New Form
        Form1 = ImportHistory
        OpenFormInTab(Form1, "Import History")
        Form1 = Nothing
    End Sub
    ''' <summary>
    ''' Two menu items are bound here, so both open the same ProcessCSV screen.
    ''' </summary>
    Private Sub CSVToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CSVToolStripMenuItem.Click, FormatCsvFileToolStripMenuItem.Click
        Dim Form1 As New Form
        Form1 = ProcessCSV
        ' The title matches the FormatCsvFile menu item's wording, though CSVToolStripMenuItem
        ' opens the same screen.
        OpenFormInTab(Form1, "Format csv File")
        Form1 = Nothing
    End Sub
    Private Sub DatabaseConfigurationToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles DatabaseConfigurationToolStripMenuItem.Click
        Dim Form1 As New Form
        ' DatabaseConfigurationToolStripMenuItem opens DatabaseConnectionSettings, and the title
        ' follows the screen name.
        Form1 = DatabaseConnectionSettings
        OpenFormInTab(Form1, "Database Connection Settings")
        Form1 = Nothing
    End Sub
    Private Sub UserAccountsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles UserAccountsToolStripMenuItem.Click
        Dim Form1 As New Form
        ' UserAccountsToolStripMenuItem opens SystemUserAccount, while
        ' UserAccountsToolStripMenuItem1 further down opens a different screen, UserAccount.
        Form1 = SystemUserAccount
        OpenFormInTab(Form1, "System User Account")
        Form1 = Nothing
    End Sub
    Private Sub UserDefinedFieldsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles UserDefinedFieldsToolStripMenuItem.Click
        Dim Form1 As New Form
        Form1 = UserDefinedFields
        OpenFormInTab(Form1, "User Defined Fields")
        Form1 = Nothing
    End Sub
    Private Sub SystemSettingsFlagsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SystemSettingsFlagsToolStripMenuItem.Click
        Dim Form1 As New Form
        ' Plural menu names lead to singular screen names here and in the next handler:
        ' SystemSettingFlag and SystemSettingValue.
        Form1 = SystemSettingFlag
        OpenFormInTab(Form1, "System Settings - Flags")
        Form1 = Nothing
    End Sub
    Private Sub SystemSettingsValuesToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SystemSettingsValuesToolStripMenuItem.Click
        Dim Form1 As New Form
        Form1 = SystemSettingValue
        OpenFormInTab(Form1, "System Settings - Values")
        Form1 = Nothing
    End Sub
    Private Sub LicenceKeyToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles LicenceKeyToolStripMenuItem.Click
        Dim Form1 As New Form
        ' LicenceKeyToolStripMenuItem opens SystemLicenceKey, titled only Licence Key.
        Form1 = SystemLicenceKey
        OpenFormInTab(Form1, "Licence Key")
        Form1 = Nothing
    End Sub
    Private Sub UserAccountsToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles UserAccountsToolStripMenuItem1.Click
        Dim Form1 As New Form
        ' UserAccount, titled User Account, is not the SystemUserAccount screen that the similarly
        ' named menu item above opens.
        Form1 = UserAccount
        OpenFormInTab(Form1, "User Account")
        Form1 = Nothing
    End Sub
    Private Sub StaffAccountsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles StaffAccountsToolStripMenuItem.Click
        Dim Form1 As New Form
        Form1 = StaffAccount
        OpenFormInTab(Form1, "Staff Account")
        Form1 = Nothing
    End Sub
    Private Sub StudentAccountsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles StudentAccountsToolStripMenuItem.Click
        Dim Form1 As New Form
        Form1 = StudentAccount
        OpenFormInTab(Form1, "Student Account")
        Form1 = Nothing
    End Sub
    Private Sub PermissionGroupsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles PermissionGroupsToolStripMenuItem.Click
        Dim Form1 As New Form
        Form1 = PermissionGroup
        OpenFormInTab(Form1, "Permission Group")
        Form1 = Nothing
    End Sub
    Private Sub InYearGradeWebSettingsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles InYearGradeWebSettingsToolStripMenuItem.Click
        Dim Form1 As New Form
        ' InYearGradeWebSettingsToolStripMenuItem opens InYearGradeSettings; neither the screen
        ' name nor the title contains Web.
        Form1 = InYearGradeSettings
        OpenFormInTab(Form1, "InYear Grade Settings")
        Form1 = Nothing
    End Sub
    Private Sub EncryptPasswordTextToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles EncryptPasswordTextToolStripMenuItem.Click
        Dim Form1 As New Form
        ' EncryptPasswordTextToolStripMenuItem opens EncryptText, and the title drops Password.
        Form1 = EncryptText
        OpenFormInTab(Form1, "Encrypt Text")
        Form1 = Nothing
    End Sub
    Private Sub DataManagementToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles DataManagementToolStripMenuItem.Click
        Dim Form1 As New Form
        Form1 = DataManagement
        OpenFormInTab(Form1, "Data Management")
        Form1 = Nothing
    End Sub
    Private Sub MarkbookDataTransferToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles MarkbookDataTransferToolStripMenuItem.Click
        Dim Form1 As New Form
        Form1 = MarkbookDataTransfer
        OpenFormInTab(Form1, "Markbook Data Transfer")
        Form1 = Nothing
    End Sub
    Private Sub OneGradePlusErrorLogToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles OneGradePlusErrorLogToolStripMenuItem.Click
        Dim Form1 As New Form
        ' The screen is OGPErrorLog, and the title uses the same short form instead of the menu
        ' item's longer name.
        Form1 = OGPErrorLog
        OpenFormInTab(Form1, "OGP Error Log")
        Form1 = Nothing
    End Sub
    ''' <summary>
    ''' Form2ToolStripMenuItem is the entry for the L3VAAnalysis screen.
    ''' </summary>
    Private Sub Form2ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles Form2ToolStripMenuItem.Click
        Dim Form1 As New Form
        Form1 = L3VAAnalysis
        ' L3VAAnalysis is the base of several analysis screens; L3VAAnalysisCA and
        ' L3VAAnalysisAllGrouping are opened by the next handlers.
        OpenFormInTab(Form1, "L3VA Analysis")
        Form1 = Nothing
    End Sub
    Private Sub CAVAStudentAnalysisToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CAVAStudentAnalysisToolStripMenuItem.Click
        Dim Form1 As New Form
        ' CAVAStudentAnalysisToolStripMenuItem opens L3VAAnalysisCA, titled just CA Analysis.
        Form1 = L3VAAnalysisCA
        OpenFormInTab(Form1, "CA Analysis")
        Form1 = Nothing
    End Sub
    Private Sub EstimatedVsActualAnalysisToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles EstimatedVsActualAnalysisToolStripMenuItem.Click
        Dim Form1 As New Form
        Form1 = Est_Act_VAAnalysis
        OpenFormInTab(Form1, "Estimated vs Actual Analysis")
        Form1 = Nothing
    End Sub
    Private Sub EstActVAGroupingToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles EstActVAGroupingToolStripMenuItem.Click
        Dim Form1 As New Form
        ' EstActVAGroupingToolStripMenuItem opens L3VAAnalysisAllGrouping, not Est_Act_VAAnalysis
        ' from the handler above, even though the two titles differ only by Grouped.
        Form1 = L3VAAnalysisAllGrouping
        OpenFormInTab(Form1, "Estimated vs Actual Analysis Grouped")
        Form1 = Nothing
    End Sub
    ''' <summary>
    ''' Bound to ImportDataEMToolStripMenuItem and opens EngMatImportData, not the general
    ''' ImportData screen.
    ''' </summary>
    Private Sub ImportDataToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles ImportDataEMToolStripMenuItem.Click
        Dim Form1 As New Form
        Form1 = EngMatImportData
        OpenFormInTab(Form1, "Import English/Maths Data")
        Form1 = Nothing
    End Sub
    Private Sub StudentToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles StudentToolStripMenuItem1.Click
        Dim Form1 As New Form
        ' From here to the Delta handlers, each item opens a screen with the EngMat prefix, and
        ' the titles use English/Maths.
        Form1 = EngMatStudent
        OpenFormInTab(Form1, "English/Maths Students")
        Form1 = Nothing
    End Sub
    Private Sub EnrolmentToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles EnrolmentToolStripMenuItem1.Click
        Dim Form1 As New Form
        Form1 = EngMatEnrolment
        OpenFormInTab(Form1, "English/Maths Enrolments")
        Form1 = Nothing
    End Sub
    Private Sub StudentQualsOnEntryToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles StudentQualsOnEntryToolStripMenuItem.Click
        Dim Form1 As New Form
        Form1 = EngMatStudentQOE
        OpenFormInTab(Form1, "English/Maths Student Quals on Entry")
        Form1 = Nothing
    End Sub
    Private Sub StudentQualsOnEntryByQualToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles StudentQualsOnEntryByQualToolStripMenuItem.Click
        Dim Form1 As New Form
        ' The screen name ends in ByQualandGrade, but the title says only By Qual.
        Form1 = EngMatStudentQOEByQualandGrade
        OpenFormInTab(Form1, "English/Maths Student Quals on Entry By Qual")
        Form1 = Nothing
    End Sub
    Private Sub InYearAnalysisStudentToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles InYearAnalysisStudentToolStripMenuItem.Click
        Dim Form1 As New Form
        Form1 = EngMatInYearAnalysis
        ' The student title starts with In Year, while the enrolment variant below is titled
        ' without it.
        OpenFormInTab(Form1, "In Year English/Maths Analysis - Student")
        Form1 = Nothing
    End Sub
    Private Sub DfE3YrAnalysisToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles DfE3YrAnalysisToolStripMenuItem.Click
        Dim Form1 As New Form
        Form1 = EngMatDfE3YrAnalysis
        OpenFormInTab(Form1, "English/Maths DfE 3 Year Analysis")
        Form1 = Nothing
    End Sub
    Private Sub InYearAnalysisEnrolmentToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles InYearAnalysisEnrolmentToolStripMenuItem.Click
        Dim Form1 As New Form
        Form1 = EngMatInYearAnalysisEnrolment
        OpenFormInTab(Form1, "English/Maths Analysis - Enrolment")
        Form1 = Nothing
    End Sub
    Private Sub DfEDataKS5PupToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles DfEDataKS5PupToolStripMenuItem.Click
        Dim Form1 As New Form
        ' EngMatKS5Pup is separate from KS5PupStudent, which is opened from its own menu item
        ' above.
        Form1 = EngMatKS5Pup
        OpenFormInTab(Form1, "English/Maths DfE Data - KS5 Pup")
        Form1 = Nothing
    End Sub


    Private Sub InYearGradesToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles InYearGradesToolStripMenuItem1.Click
        Dim Form1 As New Form
        Form1 = EngMatInYear
        OpenFormInTab(Form1, "English/Maths In Year Grades")
        Form1 = Nothing
    End Sub
    Private Sub LearningAimBaseToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles LearningAimBaseToolStripMenuItem.Click
        Dim Form1 As New Form
        ' The four reference-data handlers that follow pair Base and Progress screens, each with a
        ' Grades variant, and all of their titles start with English/Maths DfE Reference Data.
        Form1 = EngMatBase
        OpenFormInTab(Form1, "English/Maths DfE Reference Data - Base Learning Aims")
        Form1 = Nothing
    End Sub
    Private Sub LearningAimProgressToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles LearningAimProgressToolStripMenuItem.Click
        Dim Form1 As New Form
        Form1 = EngMatProgress
        OpenFormInTab(Form1, "English/Maths DfE Reference Data - Progress Learning Aims")
        Form1 = Nothing
    End Sub

    Private Sub LearningAimGradeBaseToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles LearningAimGradeBaseToolStripMenuItem.Click
        Dim Form1 As New Form
        ' LearningAimGradeBaseToolStripMenuItem leads to EngMatBaseGrades, and the title appends
        ' -Grades to the Base title.
        Form1 = EngMatBaseGrades
        OpenFormInTab(Form1, "English/Maths DfE Reference Data - Base Learning Aims-Grades")
        Form1 = Nothing
    End Sub
    Private Sub LearningAimGradeProgressToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles LearningAimGradeProgressToolStripMenuItem.Click
        Dim Form1 As New Form
        Form1 = EngMatProgressGrades
        OpenFormInTab(Form1, "English/Maths DfE Reference Data - Progress Learning Aims-Grades")
        Form1 = Nothing
    End Sub
    Private Sub DeltaCategoryToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles DeltaCategoryToolStripMenuItem.Click
        Dim Form1 As New Form
        ' The Delta group starts here; each of its screens carries the Delta prefix in both its
        ' name and its title.
        Form1 = DeltaCategory
        OpenFormInTab(Form1, "Delta Category")
        Form1 = Nothing
    End Sub
    Private Sub DeltaCategoryBandingToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles DeltaCategoryBandingToolStripMenuItem.Click
        Dim Form1 As New Form
        Form1 = DeltaCategoryBanding
        OpenFormInTab(Form1, "Delta Category Banding")
        Form1 = Nothing
    End Sub
    Private Sub DeltaAcademicYearStartDateToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles DeltaAcademicYearStartDateToolStripMenuItem.Click
        Dim Form1 As New Form
        ' DeltaAcademicYearStartDateToolStripMenuItem opens DeltaAcYrWeek1StartDate, and the title
        ' uses the menu item's wording.
        Form1 = DeltaAcYrWeek1StartDate
        OpenFormInTab(Form1, "Delta Category AcademicYear Start Date")
        Form1 = Nothing
    End Sub
    Private Sub ImportDLToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ImportDLToolStripMenuItem.Click
        Dim Form1 As New Form
        ' ImportDLToolStripMenuItem opens DeltaImportData, titled Delta Import Data.
        Form1 = DeltaImportData
        OpenFormInTab(Form1, "Delta Import Data")
        Form1 = Nothing
    End Sub
    Private Sub DeltaStudentInfoFlagDefinitionToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles DeltaStudentInfoFlagDefinitionToolStripMenuItem.Click
        Dim Form1 As New Form
        ' The menu item is named InfoFlagDefinition, while the screen and the title spell out
        ' Information.
        Form1 = DeltaStudentInformationFlagDefinition
        OpenFormInTab(Form1, "Delta Student Information Flag Definition")
        Form1 = Nothing
    End Sub
    Private Sub DeltaStudentValuesToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles DeltaStudentValuesToolStripMenuItem.Click
        Dim Form1 As New Form
        Form1 = DeltaStudentValue
        OpenFormInTab(Form1, "Delta Student Value")
        Form1 = Nothing
    End Sub
    Private Sub DeltaEnrolmentInformationToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles DeltaEnrolmentInformationToolStripMenuItem.Click
        Dim Form1 As New Form
        Form1 = DeltaEnrolmentInformation
        OpenFormInTab(Form1, "Delta Enrolment Information")
        Form1 = Nothing
    End Sub
    Private Sub DeltaStudentInterventionsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles DeltaStudentInterventionsToolStripMenuItem.Click
        Dim Form1 As New Form
        Form1 = DeltaStudentIntervention
        OpenFormInTab(Form1, "Delta Student Intervention")
        Form1 = Nothing
    End Sub
    Private Sub DeltaStudentInformationFlagsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles DeltaStudentInformationFlagsToolStripMenuItem.Click
        Dim Form1 As New Form
        ' The flags screen is DeltaStudentInformationFlag, separate from the flag definition
        ' screen opened above.
        Form1 = DeltaStudentInformationFlag
        OpenFormInTab(Form1, "Delta Student Information Flag")
        Form1 = Nothing
    End Sub

    Private Sub CombinedImportToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CombinedImportToolStripMenuItem.Click
        Dim Form1 As New Form
        ' CombinedImportData is a separate screen from ImportData, EngMatImportData and
        ' DeltaImportData.
        Form1 = CombinedImportData
        OpenFormInTab(Form1, "Combined Import")
        Form1 = Nothing
    End Sub

    Private Sub JobScheduleToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles JobScheduleToolStripMenuItem.Click
        Dim Form1 As New Form
        ' JobSchedule is the last screen in this region, titled Job Schedule.
        Form1 = JobSchedule
        OpenFormInTab(Form1, "Job Schedule")
        Form1 = Nothing
    End Sub

#End Region

    'https://stackoverflow.com/questions/5639725/how-to-maximize-a-winform-in-the-vs-form-designer
    Private Sub Main_MaximumSizeChanged(sender As Object, e As EventArgs) Handles Me.Resize
        ' Runs on every Resize of Main, not only on maximise. An exception reported by the Catch
        ' stops the loop, so detail forms later in OpenForms are left where they were.
        Try
            Dim currentScreen As Screen = Screen.FromControl(TabControl1)

            Dim i As Integer = 0
            ' Scans every open form in the application, not just those inside TabControl1. Only
            ' forms whose Name contains "_Details" are moved, and the match is case-sensitive.
            For i = 0 To My.Application.OpenForms.Count - 1 Step 1
                ' Name is the form's control name, not its window caption, so changing the Text of
                ' a detail form does not affect whether it matches here.
                If My.Application.OpenForms.Item(i).Name.Contains("_Details") Then
                    ' The border size is the outer size minus the client size, so frame and title
                    ' bar are left out of the free space. Example: Width 1200 with
                    ' ClientSize.Width 1184 gives a border of 16.
                    Dim borderWidth As Integer = Width - ClientSize.Width
                    ' Main's Height minus this border is just ClientSize.Height, so the free space
                    ' below works out to Main's client size minus the detail form's size. Both
                    ' border values depend only on Main, so every pass of the loop computes the
                    ' same numbers.
                    Dim borderHeight As Integer = Height - ClientSize.Height
                    ' Free space is Main's size minus its border minus the detail form's size.
                    ' Example: 1200 - 16 - 600 = 584 across, and 800 - 39 - 400 = 361 down.
                    Dim widthLeft As Integer = Me.Width - borderWidth - My.Application.OpenForms.Item(i).Width
                    ' A detail form taller than Main's client area gives a negative value; for
                    ' example, a client height of 761 with a form 900 high gives -139.
                    Dim HeightLeft As Integer = Me.Height - borderHeight - My.Application.OpenForms.Item(i).Height
                    ' "/" divides as Double and the result is rounded into the Integer, with
                    ' halves going to the even number. So 584 / 2 gives 292, and 361 / 2 = 180.5
                    ' gives 180.
                    Dim centreX As Integer = widthLeft / 2
                    ' Halving the free space puts equal gaps on both sides within Main's client
                    ' size before the floors apply. With HeightLeft at -139, the division gives
                    ' -69.5, which rounds to the even number -70, and the floor on the next lines
                    ' then raises it.
                    Dim centreY As Integer = HeightLeft / 2
                    ' A detail form larger than Main's client area makes the free space negative.
                    ' The floor of 30 across and 45 down keeps its top-left corner from going
                    ' above or left of these offsets.
                    If centreX < 30 Then centreX = 30
                    ' Each floor applies to one axis only, so a form too wide but short enough
                    ' keeps its vertical centring. For example, widthLeft -200 gives centreX -100,
                    ' which becomes 30, while centreY stays unchanged.
                    If centreY < 45 Then centreY = 45

                    ' Manual start position makes Location count for a form that has not been
                    ' shown yet; otherwise its StartPosition would replace the point when it
                    ' appears.
                    My.Application.OpenForms.Item(i).StartPosition = FormStartPosition.Manual
                    ' The point comes from Main's size alone; Main's own Location is not added to
                    ' it.
                    My.Application.OpenForms.Item(i).Location = New Point(centreX, centreY)
                    ' Each matching form is brought forward in turn, so when several match, the
                    ' last one in OpenForms order ends up active.
                    My.Application.OpenForms.Item(i).Activate()
                End If
            Next i
        Catch ex As Exception
            ' The message and stack trace go in as separate arguments. Resize is raised many times
            ' while the window is dragged, so an error that recurs reaches this call on each
            ' event.
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Handles the Closing event, whose CancelEventArgs gives no close reason. Every way of closing
    ''' Main goes through the same per-tab check.
    ''' </summary>
    Private Sub Main_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        ' The Catch at the end is empty, so a failing CloseForm call or page removal is not
        ' reported anywhere.
        Try
            Dim ctr As Integer = 0
            ' The flag starts False, so with no tabs open the loop runs from -1 to 0 with step -1,
            ' never enters its body, and Main closes.
            Dim DoNotRemoveTabPage As Boolean = False

            ' Walks the tabs from last to first so that RemoveAt(ctr) only shifts pages that have
            ' already been visited. Counting upwards would skip the page that slides into the
            ' removed index.
            For ctr = TabControl1.TabCount - 1 To 0 Step -1
                ' Selects the tab before asking it to close, so the page being asked is the one on
                ' view while CloseForm runs.
                TabControl1.SelectTab(ctr)

                ' Treats the first control on each page as the screen it hosts. A page with no
                ' controls makes Controls(0) throw, and the empty Catch below then lets Main close
                ' without setting e.Cancel.
                If CloseForm(TabControl1.TabPages(ctr).Controls(0)) Then
                    ' The page is taken out of TabControl1's collection; removing it from the
                    ' collection does not itself dispose the page.
                    TabControl1.TabPages.RemoveAt(ctr)
                Else
                    ' The flag records the refusal for the check after the loop, because Exit For
                    ' leaves nothing else behind to show that a tab said no.
                    DoNotRemoveTabPage = True
                    ' Stops at the first refusal. Tabs at lower indices are never asked, and tabs
                    ' already removed stay removed even though the close is then cancelled.
                    Exit For
                End If
            Next

            ' Cancel is set only when a tab refused. Any exception in the loop skips this line, so
            ' the window still closes.
            If DoNotRemoveTabPage Then
                ' Main stays open with the refusing tab selected, since SelectTab ran for it, and
                ' every tab at a lower index stays in place, never asked.
                e.Cancel = True
            End If
        Catch ex As Exception

        End Try
    End Sub

End Class
