Partial Class Main
    Inherits System.Windows.Forms.Form

    Friend WithEvents CALearningAimMappingToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents CAEnrolmentGradeMappingToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents LearningAimScopeToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents CAQualTypeToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents CAQualTypeGradeToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents CANationalToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator5 As ToolStripSeparator
    Friend WithEvents ToolStripSeparator7 As ToolStripSeparator
    Friend WithEvents ToolStripSeparator6 As ToolStripSeparator
    Friend WithEvents KS5AimStudentMappingToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents CAVAStudentAnalysisToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator8 As ToolStripSeparator
    Friend WithEvents CollegeHeadlineFiguresToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents EstActVAGroupingToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents MathsEnglishToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator9 As ToolStripSeparator
    Friend WithEvents InYearGradesToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator10 As ToolStripSeparator
    Friend WithEvents ToolStripMenuItem1 As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator14 As ToolStripSeparator
    Friend WithEvents ToolStripSeparator12 As ToolStripSeparator
    Friend WithEvents ToolStripSeparator13 As ToolStripSeparator
    Friend WithEvents UngradedQualsGradesAndPointsToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ReferenceDataToolStripMenuItem1 As ToolStripMenuItem
    Friend WithEvents LearningAimBaseToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents LearningAimProgressToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents LearningAimGradeBaseToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents LearningAimGradeProgressToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator15 As ToolStripSeparator
    Friend WithEvents ImportedDataToolStripMenuItem1 As ToolStripMenuItem
    Friend WithEvents StudentToolStripMenuItem1 As ToolStripMenuItem
    Friend WithEvents EnrolmentToolStripMenuItem1 As ToolStripMenuItem
    Friend WithEvents StudentQualsOnEntryToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents StudentQualsOnEntryByQualToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents DfEDataKS5PupToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator16 As ToolStripSeparator
    Friend WithEvents AnalysisToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents InYearAnalysisStudentToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents InYearAnalysisEnrolmentToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents DfE3YrAnalysisToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents InYearGradesToolStripMenuItem1 As ToolStripMenuItem
    Friend WithEvents ImportToolStripMenuItem1 As ToolStripMenuItem
End Class
