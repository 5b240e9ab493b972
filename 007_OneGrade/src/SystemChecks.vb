''' <summary>
''' Runs the start-up checks on licence keys, on application against database version and on
''' database type, each returning a message that is empty when the check passes. All reads go
''' through SQLData's single-value helpers, which return 0 or an empty string instead of failing. A
''' missing row therefore shows up as an empty key or a zero version rather than an exception.
''' LicenceCheck also sets the per-product licence and import flags in GlobalVariables through
''' LicenceKey.VerifyLicenceKey.
''' </summary>
Public Class SystemChecks
    ''' <summary>
    ''' Reads the VA, EM and DL keys and organisation codes from SystemLicenceKey, and asks for a
    ''' key only when all three are empty. Each non-empty key is verified separately and its failure
    ''' message is appended, so several failures come back in one string. An OP key is not read
    ''' here.
    ''' </summary>
    Public Shared Function LicenceCheck() As String
        Dim result As String
        result = ""

        Try
            'check VA licence
            Dim licenceString As String
            Dim organisationString As String
            Dim productString As String

            licenceString = SQLData.GetSingleSQLStringValue("SELECT LicenceKey FROM SystemLicenceKey WHERE ProductCode = 'VA'")
            organisationString = SQLData.GetSingleSQLStringValue("SELECT OrganisationCode FROM SystemLicenceKey WHERE ProductCode = 'VA'")
            productString = "VA"

            'check EM licence
            Dim licenceString2 As String
            Dim organisationString2 As String
            Dim productString2 As String

            licenceString2 = SQLData.GetSingleSQLStringValue("SELECT LicenceKey FROM SystemLicenceKey WHERE ProductCode = 'EM'")
            organisationString2 = SQLData.GetSingleSQLStringValue("SELECT OrganisationCode FROM SystemLicenceKey WHERE ProductCode = 'EM'")
            productString2 = "EM"

            'check DL licence
            Dim licenceString3 As String
            Dim organisationString3 As String
            Dim productString3 As String

            licenceString3 = SQLData.GetSingleSQLStringValue("SELECT LicenceKey FROM SystemLicenceKey WHERE ProductCode = 'DL'")
            organisationString3 = SQLData.GetSingleSQLStringValue("SELECT OrganisationCode FROM SystemLicenceKey WHERE ProductCode = 'DL'")
            productString3 = "DL"


            If Len(licenceString) = 0 And Len(licenceString2) = 0 And Len(licenceString3) = 0 Then
                result = "Please enter a Licence Key." & vbNewLine & "Details can be entered on the Licence Key screen."
            Else
                ' Product and organisation must be set before VerifyLicenceKey, since it compares
                ' the decoded key with them.
                Dim lLicence As LicenceKey = New LicenceKey
                lLicence.LicenceKeyCode = licenceString
                lLicence.OrganisationCode = organisationString
                lLicence.Product = productString
                If Len(licenceString) > 0 Then
                    If Not lLicence.VerifyLicenceKey() Then
                        ' InvalidReasonText is used when it holds text; otherwise a fixed message
                        ' names the product.
                        If Len(lLicence.InvalidReasonText) > 0 Then
                            result = lLicence.InvalidReasonText
                        Else
                            result = "The VA Licence Key is invalid." & vbNewLine & "Please use the Licence Key screen to correct it."
                        End If

                    End If
                End If

                Dim lLicence2 As LicenceKey = New LicenceKey
                lLicence2.LicenceKeyCode = licenceString2
                lLicence2.OrganisationCode = organisationString2
                lLicence2.Product = productString2
                If Len(licenceString2) > 0 Then
                    If Not lLicence2.VerifyLicenceKey() Then
                        If Len(lLicence2.InvalidReasonText) > 0 Then
                            result = result & lLicence2.InvalidReasonText
                        Else
                            result = result & "The EM Licence Key is invalid." & vbNewLine & "Please use the Licence Key screen to correct it."
                        End If
                    End If
                End If

                Dim lLicence3 As LicenceKey = New LicenceKey
                lLicence3.LicenceKeyCode = licenceString3
                lLicence3.OrganisationCode = organisationString3
                lLicence3.Product = productString3
                If Len(licenceString3) > 0 Then
                    If Not lLicence3.VerifyLicenceKey() Then
                        If Len(lLicence3.InvalidReasonText) > 0 Then
                            result = result & lLicence3.InvalidReasonText
                        Else
                            result = result & "The DL Licence Key is invalid." & vbNewLine & "Please use the Licence Key screen to correct it."
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            result = "There was a problem reading the Licence Key(s)." & vbNewLine & ex.Message
        End Try

        Return result
    End Function


    Public Shared Function VersionCheck() As String
        Dim result As String
        result = ""

        Try
            Dim DBMAjor As Integer
            Dim DBMinor As Integer
            Dim DBBuild As Integer
            Dim DBRevision As Integer

            DBMAjor = SQLData.GetSingleSQLIntegerValue("SELECT TOP(1) Major FROM SystemVersion")
            DBMinor = SQLData.GetSingleSQLIntegerValue("SELECT TOP(1) Minor FROM SystemVersion")
            DBBuild = SQLData.GetSingleSQLIntegerValue("SELECT TOP(1) Build FROM SystemVersion")
            DBRevision = SQLData.GetSingleSQLIntegerValue("SELECT TOP(1) Revision FROM SystemVersion")

            Dim DBVersion As New Version(DBMAjor, DBMinor, DBBuild)     'ignore the Revision

            ' An application version string that Version cannot parse throws, and the Catch
            ' reports it.
            Dim APPVersion As New Version(Application.ProductVersion.ToString)
            Dim APPVersion2 As New Version(APPVersion.Major, APPVersion.Minor, APPVersion.Build)

            Select Case DBVersion.CompareTo(APPVersion2)
                Case 0   'same
                    result = ""

                Case 1  'dbVersion is higher
                    result = "The Application Version (" & APPVersion.ToString & ") is lower than the Database Version." & vbNewLine & "Please update the Application to version " & DBVersion.ToString

                Case -1 'dbVersion is lower
                    result = "The Database Version (" & DBVersion.ToString & ") is lower than the Application Version." & vbNewLine & "Please update the Database to version " & APPVersion.ToString

            End Select
        Catch ex As Exception
            result = "There was a problem reading the Version Numbers of the System." & vbNewLine & ex.Message
        End Try

        Return result
    End Function

    Public Shared Function DatabaseCheck() As String
        Dim result As String
        result = ""

        'checks that the user is connected to the correct type of database (OneGrade)
        Try
            Dim lProductCode As String
            ' The table is looked up in INFORMATION_SCHEMA first, so the SystemProduct query runs
            ' only when the table exists; querying a missing table would raise FillDatatable's
            ' message box.
            lProductCode = SQLData.GetSingleSQLStringValue("SELECT TABLE_NAME FROM INFORMATION_SCHEMA.TABLES WHERE TABLE_TYPE='BASE TABLE' AND TABLE_NAME = 'SystemProduct'")

            If String.IsNullOrWhiteSpace(lProductCode) Then
                result = "Please ensure that you are connected to a " & GlobalVariables.ApplicationName & " database."
            End If

            ' The database counts as the right type only when SystemProduct also holds a VA row.
            If Len(result) = 0 Then
                lProductCode = SQLData.GetSingleSQLStringValue("SELECT ProductCode FROM SystemProduct WHERE ProductCode = 'VA'")
                If String.IsNullOrWhiteSpace(lProductCode) Then
                    result = "Please ensure that you are connected to a " & GlobalVariables.ApplicationName & " database."
                End If
            End If
        Catch ex As Exception
            result = "There was a problem detecting the database.  Please ensure you are connected to a " & GlobalVariables.ApplicationName & " database." & vbNewLine & ex.Message
        End Try

        Return result
    End Function

    Public Shared Function DBVersion() As String

        Dim result As String

        Try
            Dim DBMAjor As Integer
            Dim DBMinor As Integer
            Dim DBBuild As Integer
            Dim DBRevision As Integer

            DBMAjor = SQLData.GetSingleSQLIntegerValue("SELECT TOP(1) Major FROM SystemVersion")
            DBMinor = SQLData.GetSingleSQLIntegerValue("SELECT TOP(1) Minor FROM SystemVersion")
            DBBuild = SQLData.GetSingleSQLIntegerValue("SELECT TOP(1) Build FROM SystemVersion")
            DBRevision = SQLData.GetSingleSQLIntegerValue("SELECT TOP(1) Revision FROM SystemVersion")

            Dim lDBVersion As New Version(DBMAjor, DBMinor, DBBuild, DBRevision)
            result = lDBVersion.ToString
        Catch ex As Exception
            result = ""
        End Try
        Return result
    End Function


    ''' <summary>
    ''' Normalises the application's product version through Version, returning an empty string when
    ''' it cannot be parsed.
    ''' </summary>
    Public Shared Function GUIVersion() As String
        Dim result As String

        Try
            Dim APPVersion As New Version(Application.ProductVersion.ToString)
            result = APPVersion.ToString
        Catch ex As Exception
            result = ""
        End Try
        Return result
    End Function

End Class
