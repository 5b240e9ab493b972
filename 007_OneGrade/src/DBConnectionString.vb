' Builds a SQL Server connection string from an XML settings file under the common application
' data folder, and can test that string by opening a connection. Each public property that needs
' the string calls ReadDatabaseConnectionInfo again, so the file is re-read on every access and
' edits to it take effect without a restart. That reader decrypts the stored password through
' EncryptDecrypt.Decrypt. As a side effect it records the database name and timeout, which
' DatabaseName and Timeout then report. Those two stay at an empty string and 0 until a
' string-building property has been read.
Imports System.Xml
Imports System.IO
Imports System.Data.SqlClient

Public Class DBConnectionString
    Private mDatabaseName As String = ""
    Private mTimeout As Integer = 0

    Public ReadOnly Property DatabaseConnectionString() As String
        Get
            Return ReadDatabaseConnectionInfo()
        End Get
    End Property

    ''' <summary>
    ''' Re-reads the file and tries a real connection, so each access costs a file read and a
    ''' network round trip.
    ''' </summary>
    Public ReadOnly Property ConnectionOK() As Boolean
        Get
            Return IsConnectionOK(ReadDatabaseConnectionInfo())
        End Get
    End Property

    Public ReadOnly Property ConnectionOK_with_5secTimeout() As Boolean
        Get
            ' Passes 5 as the override, so the tested string carries Connect Timeout=5 whatever
            ' the file says.
            Return IsConnectionOK(ReadDatabaseConnectionInfo(5))
        End Get
    End Property

    Public ReadOnly Property DatabaseName() As String
        Get
            Return mDatabaseName
        End Get
    End Property

    Public ReadOnly Property Timeout() As String
        Get
            ' Converts the integer field to text on return; it reads 0 when the stored timeout was
            ' not a whole number.
            Return (mTimeout)
        End Get
    End Property

    ''' <summary>
    ''' Returns the connection string, or an empty string when the file cannot be loaded or a
    ''' required element is missing; a positive intTimeoutOverride replaces the file's timeout,
    ''' while 0 or less keeps it.
    ''' </summary>
    Private Function ReadDatabaseConnectionInfo(Optional ByVal intTimeoutOverride As Integer = 0) As String
        ' Holds True and serves only as the Case value below, so the first branch matches a
        ' trusted-connection flag of true.
        Dim bExitLoop As Boolean = True
        Dim strResult As String = ""
        Dim strDataBasePassword As String = ""
        Dim strTimeout As String = ""
        Dim collServerName, collDataBaseName, collTrustedConnection, collUserName, collPassword, collTimeOut As IEnumerable(Of String)

        ' Read Settings values from Database Connectivity xml file, to host all string info used in database connection
        Try
            ' The path is
            ' CommonApplicationData\ZalreRex\<ApplicationName>\DataBaseConnection.xml.
            ' Descendants matches elements at any depth, and only the first match of each name
            ' is used below.
            Dim xDoc As XDocument = XDocument.Load(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\ZalreRex\" & GlobalVariables.ApplicationName & "\DataBaseConnection.xml")
            collServerName = From t In xDoc.Descendants("servername") Select t.Value
            collDataBaseName = From t In xDoc.Descendants("databasename") Select t.Value
            collTrustedConnection = From t In xDoc.Descendants("trustedconnection") Select t.Value
            collUserName = From t In xDoc.Descendants("username") Select t.Value
            collPassword = From t In xDoc.Descendants("password") Select t.Value
            collTimeOut = From t In xDoc.Descendants("timeout") Select t.Value

            If intTimeoutOverride > 0 Then
                strTimeout = intTimeoutOverride
            Else
                ' Without an override, the first timeout element is required; if there is none,
                ' this throws and the catch below ends the application.
                strTimeout = collTimeOut(0).ToString
            End If

        Catch ex As Exception
            MsgBox("The Database Configuration Information could not be read." & vbNewLine &
                    "The DataBaseConnection.xml file is not readable or may be corrupt." & vbNewLine &
                    ex.Message)

            ' Asks the application to close, then returns the empty string so callers still get a
            ' value.
            Application.Exit()
            Return strResult
        End Try

        ' Decrypt database Password from Collection
        Try
            ' If decryption fails, the stored text is used as-is, so a plain-text password in the
            ' file still works; if no password element exists, the password stays empty.
            strDataBasePassword = EncryptDecrypt.Decrypt(collPassword(0).ToString, "<passphrase>")
        Catch ex As Exception
            If collPassword.Any() Then strDataBasePassword = collPassword(0).ToString
        End Try

        ' Build connection string from collections
        Try
            mDatabaseName = collDataBaseName(0).ToString
            Try
                ' A non-numeric timeout leaves the field at 0, but the raw text is still written
                ' into the connection string below.
                mTimeout = CInt(strTimeout)
            Catch ex As Exception
                mTimeout = 0
            End Try


            ' A value that cannot convert to Boolean throws and lands in the outer catch.
            Select Case CBool(collTrustedConnection(0))
                Case bExitLoop
                    If collServerName(0).Split(CChar(".")).Length - 1 >= 3 Then
                        strResult = "Data Source = " & collServerName(0).ToString & ";" _
                                                        & "Network Library=DBMSSOCN;" _
                                                        & "Initial Catalog = " & collDataBaseName(0).ToString & ";" _
                                                        & "Trusted_Connection=True;" _
                                                        & "Connect Timeout=" & strTimeout.ToString & ""
                    Else
                        strResult = "Server=" & collServerName(0).ToString & ";" _
                                                        & "Database=" & collDataBaseName(0).ToString & ";" _
                                                        & "Trusted_Connection=True;" _
                                                        & "Connect Timeout=" & strTimeout.ToString & ""
                    End If
                Case Else
                    If collServerName(0).Split(CChar(".")).Length - 1 >= 3 Then
                        ' Wraps the password in double quotes and doubles any inner quote, so ab"c
                        ' becomes "ab""c" and a semicolon in the password cannot end the value.
                        strResult = "Data Source = " & collServerName(0).ToString & ";" _
                                                        & "Network Library=DBMSSOCN;" _
                                                        & "Initial Catalog = " & collDataBaseName(0).ToString & ";" _
                                                        & "User ID=" & collUserName(0).ToString & ";" _
                                                        & "Password=""" & strDataBasePassword.Replace("""", """""") & """;" _
                                                        & "Connect Timeout=" & strTimeout.ToString & ""
                    Else
                        strResult = "Server=" & collServerName(0).ToString & ";" _
                                                        & "Database=" & collDataBaseName(0).ToString & ";" _
                                                        & "User Id=" & collUserName(0).ToString & ";" _
                                                        & "Password=""" & strDataBasePassword.Replace("""", """""") & """;" _
                                                        & "Connect Timeout=" & strTimeout.ToString & ""
                    End If
            End Select
            Return strResult
        Catch ex As Exception
            ' A missing server, database, trusted-connection or user element lands here; the
            ' message points to the settings screen and the empty string is returned at the end.
            MsgBox("The Database Configuration Information could not be read." & vbNewLine &
                    "Please open the Database Connection Settings screen to set and test the connection." & vbNewLine &
                    ex.Message)
        End Try
        Return strResult
    End Function


    ''' <summary>
    ''' Reports whether a connection opens with the given string; any exception from Open, including
    ''' one caused by an empty string, yields False.
    ''' </summary>
    Private Function IsConnectionOK(ByVal strConnection) As Boolean
        Dim blnResult As Boolean = False
        Dim sqlconn As New SqlConnection

        ' A freshly created connection is closed, so this check passes each time.
        If sqlconn.State = ConnectionState.Closed Then
            sqlconn.ConnectionString = strConnection

            Try
                sqlconn.Open()
                blnResult = True
                sqlconn.Close()
            Catch ex As Exception
                blnResult = False
            End Try
        End If
        Return blnResult

    End Function

End Class
