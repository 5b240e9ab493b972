Partial Class Main
    Inherits System.Windows.Forms.Form

    Friend WithEvents ImportDataEMToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ImportHistoryToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CourseToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator11 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator17 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator18 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator19 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator20 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator21 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents CSVToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FormatCsvFileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents KS5PupStudentToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TablesCheckingProgressionToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator23 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents NoGradeProgressionGradesAndPointsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OfqualGradingSchemesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator22 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents InYearGradeWebSettingsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents UserAccountsToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents UserAccountsToolStripMenuItem1 As ToolStripMenuItem
    Friend WithEvents StaffAccountsToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents StudentAccountsToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents SystemSettingsValuesToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents LearningAimToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents NewMappingFacilityToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator24 As ToolStripSeparator
    Friend WithEvents ToolStripSeparator25 As ToolStripSeparator
    Friend WithEvents InYearGradeEffortToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator26 As ToolStripSeparator
    Friend WithEvents FreezeTargetGradesToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator27 As ToolStripSeparator
    Friend WithEvents L3VANationalProgressToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents DeltaToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents DeltaCategoryToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents DeltaCategoryBandingsToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents DeltaCategoryBandingToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents DeltaAcademicYearStartDateToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ImportDLToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents DeltaStudentInfoFlagDefinitionToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator28 As ToolStripSeparator
    Friend WithEvents ImportedDataToolStripMenuItem2 As ToolStripMenuItem
    Friend WithEvents DeltaStudentValuesToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents DeltaEnrolmentInformationToolStripMenuItem As ToolStripMenuItem
End Class
