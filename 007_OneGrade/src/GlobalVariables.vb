''' <summary>
''' Shared so the whole application reads and writes one copy. Strings start empty and licence and
''' import flags start False until code sets them.
''' </summary>
Public Class GlobalVariables
    'MUST BE SHARED/STATIC OTHERWISE CAN'T ACCESS CONTENTS OF VARS
    'MUST BE Public OTHERWISE CAN'T ACCESS FROM ANOTHER MODULE

    ' Can be accessed anywhere just by adding 'GlobalVariables' infront i.e. GlobalVariables.Applicationname
    Public Shared Property ApplicationName() As String = "OneGrade"
    Public Shared Property SystemUserName() As String = ""
    Public Shared Property DBConnectProblemOnLogon() As String = ""
    Public Shared Property LicenceKeyProblem() As String = ""
    Public Shared Property VAImportDisabled As Boolean = False
    Public Shared Property EMImportDisabled As Boolean = False
    Public Shared Property VALicenceOK As Boolean = False
    Public Shared Property EMLicenceOK As Boolean = False
    Public Shared Property DLLicenceOK As Boolean = False
    Public Shared Property DLImportDisabled As Boolean = False
    Public Shared Property OPLicenceOK As Boolean = False
End Class
