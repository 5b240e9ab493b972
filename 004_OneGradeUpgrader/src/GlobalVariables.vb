Public Class GlobalVariables
    Public Shared Property ApplicationName As String = "OneGrade"
    Public Shared Property MajorVersion As Integer = 1
    Public Shared Property MinorVersion As Integer = 42
    Public Shared Property BuildVersion As Integer = 1
    Public Shared Property RevisionVersion As Integer = 0
    ''' <summary>
    ''' Computed once when the class is first used, from the version values declared above it.
    ''' Changing a version part later does not update this. Moving it above them would read zeros.
    ''' With the defaults it is "OneGrade_1_42_1_0".
    ''' </summary>
    Public Shared Property ZipArchiveName As String = "OneGrade_" & GlobalVariables.MajorVersion.ToString() & "_" & GlobalVariables.MinorVersion.ToString() & "_" & GlobalVariables.BuildVersion & "_" & GlobalVariables.RevisionVersion.ToString()
    Public Shared Property VersionNumber As String = GlobalVariables.MajorVersion.ToString() & "." & _
                                                     GlobalVariables.MinorVersion.ToString() & "." & _
                                                     GlobalVariables.BuildVersion & "." & _
                                                     GlobalVariables.RevisionVersion.ToString()
    Public Shared Property InstallMode As String = ""

    ''' <summary>
    ''' Both flags start False, so nothing is installed unless the caller sets them.
    ''' </summary>
    Public Shared Property DoDatabase As Boolean = False  'Are we doing the database part ?
    Public Shared Property DoGUI As Boolean = False  'Are we doing the GUI part ?


    Public Shared Property ValidSQLConnectionString As Boolean

    Public Shared Property DatabaseName As String          'Database name 
    Public Shared Property ServerName As String             'Database server name
    Public Shared Property DBUsername As String             'database username
    Public Shared Property DBPassword As String             'database password
    Public Shared Property DBWinAuth As Boolean             'database authentication 
    Public Shared Property Timeout As String                'connection timeout 


    Public Shared Property DatabaseFolder As String         ' path where database files should be deployed to
    Public Shared Property GUIFolder As String              ' path for were the gui should be deplyed to


    Public Shared Property DBAlreadyExists As Boolean       'flag indicating if database already exists
    Public Shared Property CreateDBFolder As Boolean = True

    Public Shared Property StopInstall As Boolean = False   'flag whether the installer should install after version dependencies have been checked

End Class
