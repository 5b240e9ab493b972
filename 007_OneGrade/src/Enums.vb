''' <summary>
''' Groups enumerations for form modes, qualification search filters, insert and update actions, and
''' save-or-continue outcomes; every member has an explicit value starting at 1, so a default of 0
''' matches no named member.
''' </summary>
Public Class Enums
    Public Enum FormMode
        NewForm = 1
        EditForm = 2
    End Enum
    Public Enum QualificationMapping
        SearchAll = 1
        SearchMapped = 2
        SearchL3VA = 3
    End Enum

    Public Enum DataAction
        INSERT = 1
        UPDATE = 2
    End Enum
    Public Enum DataAction_Update
        NoUpdate_NoContinue = 1
        Update_NoContinue = 2
        Update_Continue = 3
        NoUpdate_Continue = 4
    End Enum
    Public Enum ScreenMode
        Insert = 1
    End Enum
    Public Enum SQLDataAction
        SQLInsert = 1
        SQLUpdate = 2
    End Enum
    ''' <summary>
    ''' Numbering skips 2, so a value of 2 cast to this type matches no named member.
    ''' </summary>
    Public Enum DataActionResults
        Save_Cancel = 1
        Save_Continue = 3
        NoSave_Continue = 4
    End Enum
End Class
