''' <summary>
''' Import IDs that GetTableDuplicates (VA side) checks. Each value is the numbered Import ID
''' that DeDuplicateImportData handles with the same key layout.
''' </summary>
Public Enum ImportFile
    StudentReg = 1
    StudentLearnerDev = 2
    StudentCourse = 3
    CourseIDVerify = 4
    StaffIDMatch = 15
    StaffIDCreate = 16
    ExtendGroupStaff = 17
    IntervMisAll = 27
    IntervMisCourse = 28
    IntervAction = 29
    RemAll = 30
    AchieveAll = 34
    AchieveCourse = 35
    RoomInfo = 36
End Enum

''' <summary>
''' Import IDs that GetEMTableDuplicates (EM side) checks. Each value is the numbered Import ID
''' that DeDuplicateEMImportData handles with the same key layout.
''' </summary>
Public Enum tImportJob
    LearningAims_Replace = 4
    AttendanceSummary_Replace = 9
    Enrolments_Replace = 10
    ExternalQualifications_Replace = 11
    Students_Replace = 12
    Staff_UpdateUserNames = 15
    Staff_ReplaceTutors = 16
    TeacherGroupTeachers_Replace = 18
    Other_Errors = 20
    StudentDeltas_UpdateTakesPlace = 27
    StudentDeltas_UpdateTakesPlaceInSubject = 28
    Interventions_UpdateTakesPlace = 29
    StudentDeltas_DeleteTakesPlacesUntied = 30
    StaffRegisterGroups_Replace = 34
    UserShortContactDetails_UpdateCustom = 35
    UserContactDetails_UpdateCustom = 36
End Enum
