Partial Class Main
    Inherits System.Windows.Forms.Form

    Friend WithEvents ToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents ReferenceDataToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents SubjectToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents CohortToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents QualificationCodeToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents QualificationToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents QualificationCodeGradeToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ImportedDataToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ImportToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ImportDataToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ImportHistory2ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents SystemMaintenanceToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents DatabaseConfigurationToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents StudentToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents EnrolmentToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents QualsOnEntryToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents CourseToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents L3VAStudentToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ValueAddedToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents Form2ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents EntryLearningAimToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents EntryLearningAimTypeToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents EntryLearningAimTypeGradeToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As ToolStripSeparator
    Friend WithEvents QualsOnEntryByQualMappingToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents EstimatedVsActualAnalysisToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents L3VAStudentMappingInformationToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents UserDefinedFieldsToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents SystemSettingsFlagsToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents LicenceKeyToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents AcademicYearToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents HomeToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As ToolStripSeparator
    Friend WithEvents AuditTrailToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents EnrolmentMappingToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents QualificationLearningAimMappingToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents EnrolmentGradeMappingToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator3 As ToolStripSeparator
    Friend WithEvents ToolStripSeparator4 As ToolStripSeparator
End Class
