''' <summary>
''' Gives each student import column a fixed number, counting from one, not zero.
''' </summary>
Public Class ImporterReference
    Public Enum StudentImportColumns
        AcademicYearID = 1
        StudentID = 2
        Surname = 3
        Forenames = 4
        DOB = 5
        Gender = 6
        WalkstoCollege = 7
    End Enum
End Class
