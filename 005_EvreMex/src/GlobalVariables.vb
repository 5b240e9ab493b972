''' <summary>
''' Keeps the installer's settings as shared properties, so any code in the program reads and writes
''' one copy without passing objects around. They cover setup choices, database connection details,
''' target folders and a flag to halt installation. By default the database and GUI steps are off,
''' folder creation is on, and installation is not stopped.
''' </summary>
Public Class GlobalVariables

    'Setup Information
    Public Shared Property ApplicationName As String = "OneGrade"
    Public Shared Property ZipArchiveName As String = "OneGrade_1_0_0_0"
    Public Shared Property InstallMode As String = ""
    Public Shared Property DoDatabase As Boolean = False
    Public Shared Property DoGUI As Boolean = False

    'Database information
    Public Shared Property ValidSQLConnectionString As Boolean
    Public Shared Property DatabaseName As String
    Public Shared Property ServerName As String
    Public Shared Property DBUsername As String
    Public Shared Property DBPassword As String
    Public Shared Property DBWinAuth As Boolean
    Public Shared Property Timeout As String

    'Folder Information
    Public Shared Property DatabaseFolder As String
    Public Shared Property GUIFolder As String
    Public Shared Property DBAlreadyExists As Boolean
    Public Shared Property CreateDBFolder As Boolean = True

    'Error Handling
    Public Shared Property StopInstall As Boolean = False

End Class
