''' <summary>
''' Import IDs that GetTableDuplicates (VA side) checks. Each value is the numbered Import ID
''' that DeDuplicateImportData handles with the same key layout.
''' </summary>
Public Enum ImportFile
    Student = 1
    Enrolment = 2
    QualsOnEntry = 3
    Course = 4
    StaffUser = 15
    StudentUser = 16
    StaffTeachingGroup = 17
    DeltaStudentValue = 27
    DeltaEnrolmentInfo = 28
    DeltaStudentIntervention = 29
    DeltaStudentInfoFlag = 30
    ILPAttendanceByRegister = 34
    ILPAttendanceByCourse = 35
    StudentImage = 36
End Enum

''' <summary>
''' Import IDs that GetEMTableDuplicates (EM side) checks. Each value is the numbered Import ID
''' that DeDuplicateEMImportData handles with the same key layout.
''' </summary>
Public Enum tImportJob
    Course = 4
    EngMatStudent = 9
    EngMatEnrolment = 10
    EngMatQualsOnEntry = 11
    EngMatInYearGrade = 12
    StaffUser = 15
    StudentUser = 16
    EngMatStaffTeachingGroup = 18
    EngMatPersonalTargetGrade = 20
    DeltaStudentValue = 27
    DeltaEnrolmentInfo = 28
    DeltaStudentIntervention = 29
    DeltaStudentInfoFlag = 30
    ILPAttendanceByRegister = 34
    ILPAttendanceByCourse = 35
    StudentImage = 36
End Enum
