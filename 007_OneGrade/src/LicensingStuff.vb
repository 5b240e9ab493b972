''' <summary>
''' Encodes and checks 14-character licence keys, and wraps the SQL Server queries the checks rely
''' on. LicenceKey holds a product code, a six-character organisation code and a four-digit MMYY
''' expiry. CreateLicencekey interleaves these, substitutes each character through MapChar and
''' appends two check characters. VerifyLicenceKey reverses the substitution with OriginalChar,
''' splits the key back into its parts and compares them with the properties set beforehand, writing
''' per-product flags into GlobalVariables as it goes. SQLData runs each query through
''' FillDatatable, which returns an empty table when DBConnectionString reports no usable
''' connection.
''' </summary>
Public Class LicenceKey
    Private mProduct As String
    Private mOrganisationCode As String
    ''' <summary>
    ''' Expiry as four digits, month then two-digit year (for example 0625); VerifyLicenceKey
    ''' overwrites it with the value decoded from the key.
    ''' </summary>
    Private mExpiry As String
    ''' <summary>
    ''' The encoded key text, which must be set through LicenceKeyCode before VerifyLicenceKey runs;
    ''' a Nothing key makes the first loop throw, and verification then returns False.
    ''' </summary>
    Private mLicenceKey As String
    ''' <summary>
    ''' Filled only when VerifyLicenceKey decodes the expiry successfully; otherwise it stays at
    ''' DateTime.MinValue.
    ''' </summary>
    Private mExpiryDate As DateTime
    Private mInvalidReasonText As String


    Public Property Product As String
        Get
            Return mProduct
        End Get
        Set(value As String)
            mProduct = value
        End Set

    End Property

    Public Property OrganisationCode As String
        Get
            Return mOrganisationCode
        End Get
        Set(value As String)
            mOrganisationCode = value
        End Set

    End Property
    Public Property Expiry As String
        Get
            Return mExpiry
        End Get
        Set(value As String)
            mExpiry = value
        End Set

    End Property

    Public Property LicenceKeyCode As String
        Get
            Return mLicenceKey
        End Get
        Set(value As String)
            mLicenceKey = value
        End Set

    End Property


    'these properties are returned after the licencekey has been verified
    Public ReadOnly Property ExpiryDate As DateTime
        Get
            Return mExpiryDate
        End Get
    End Property

    Public ReadOnly Property InvalidReasonText As String
        Get
            Return mInvalidReasonText
        End Get
    End Property

    ''' <summary>
    ''' Returns True when the key's product and organisation parts equal Product and
    ''' OrganisationCode, and its two check digits equal the last two digits of the character-code
    ''' sum of the first twelve decoded characters. Any exception is caught and gives False, such as
    ''' from a Nothing key or a non-numeric or impossible expiry. As side effects it sets the
    ''' product's LicenceOK flag on success, and the product's ImportDisabled flag when the decoded
    ''' expiry has passed.
    ''' </summary>
    Public Function VerifyLicenceKey() As Boolean
        Dim result As Boolean
        Dim i As Integer
        Dim licenceKeySection As String
        Dim productSection As String
        Dim expirySection As String
        Dim checkSection As String
        Dim verifyCheckSection As String

        Try
            result = True
            i = 0
            licenceKeySection = ""
            productSection = ""
            expirySection = ""
            checkSection = ""
            verifyCheckSection = ""

            ' OriginalChar returns an empty string for any character outside its table, lower case
            ' included. Such a character is dropped, so every later character shifts into a
            ' different section and then fails the comparisons below.
            For Each character As Char In mLicenceKey
                checkSection = checkSection & OriginalChar(character)
            Next

            ' Positions follow the order CreateLicencekey writes. Positions 0, 1, 4, 5, 9 and 10
            ' are the organisation code; 2, 6, 8 and 11 are the expiry; 3 and 7 are the product;
            ' 12 and 13 are the check digits. Characters past position 13 are ignored.
            For Each character As Char In checkSection
                If i = 0 Then
                    licenceKeySection = licenceKeySection & character
                End If
                If i = 1 Then
                    licenceKeySection = licenceKeySection & character
                End If
                If i = 2 Then
                    expirySection = expirySection & character
                End If
                If i = 3 Then
                    productSection = productSection & character
                End If
                If i = 4 Then
                    licenceKeySection = licenceKeySection & character
                End If
                If i = 5 Then
                    licenceKeySection = licenceKeySection & character
                End If
                If i = 6 Then
                    expirySection = expirySection & character
                End If
                If i = 7 Then
                    productSection = productSection & character
                End If
                If i = 8 Then
                    expirySection = expirySection & character
                End If
                If i = 9 Then
                    licenceKeySection = licenceKeySection & character
                End If
                If i = 10 Then
                    licenceKeySection = licenceKeySection & character
                End If
                If i = 11 Then
                    expirySection = expirySection & character
                End If
                If i = 12 Then
                    verifyCheckSection = verifyCheckSection & character
                End If
                If i = 13 Then
                    verifyCheckSection = verifyCheckSection & character
                End If

                i += 1
            Next

            ' Both comparisons need the caller to have set Product and OrganisationCode to the
            ' exact expected strings, and the organisation code must be six characters to match
            ' the six positions collected above.
            If productSection <> mProduct Then result = False
            If licenceKeySection <> mOrganisationCode Then result = False
            Dim lMonth As String
            Dim lYear As String
            Dim lLastDay As Integer
            Dim lExpiryDate As DateTime

            ' A non-numeric expiry section makes CInt throw, and the Catch below returns False.
            If Not IsNumeric(CInt(expirySection)) Then
                result = False
            Else
                ' The expiry is read as MMYY in the 2000s. For 0625, lMonth is 06 and lYear is
                ' 2025, DaysInMonth gives 30, and the parsed date is 30 June 2025 at 23:59, so the
                ' key covers the whole last day of its month. A month outside 01 to 12 makes
                ' DaysInMonth throw, and the key fails.
                lMonth = Mid(expirySection, 1, 2)
                lYear = "20" & Mid(expirySection, 3, 2)
                lLastDay = Date.DaysInMonth(lYear, lMonth)
                lExpiryDate = Date.ParseExact(lYear & lMonth & lLastDay.ToString() & "2359", "yyyyMMddHHmm", Nothing)
                mExpiryDate = lExpiryDate    'store it on the object for later use

                mExpiry = expirySection

                ' Passing the expiry switches off imports for VA, EM or DL through GlobalVariables
                ' rather than failing the key here; OP has no such flag.
                If Now > lExpiryDate Then
                    If productSection = "VA" Then
                        GlobalVariables.VAImportDisabled = True
                    End If
                    If productSection = "EM" Then
                        GlobalVariables.EMImportDisabled = True
                    End If
                    If productSection = "DL" Then
                        GlobalVariables.DLImportDisabled = True
                    End If
                    result = True
                End If
            End If


            'verify check section

            Dim checkTotalChar As Char

            Dim checkTotal As Integer = 0
            ' The sum uses the decoded characters, which matches CreateLicencekey summing the
            ' characters before substitution. Twelve characters from 0-9 and A-Z sum to at least
            ' 576, so the sum has at least three digits.
            For Each checkTotalChar In Mid(checkSection, 1, 12)
                checkTotal += Asc(checkTotalChar)
            Next


            ' Compares the decoded check digits with the last two digits of the sum; for example,
            ' a sum of 870 needs 70. The And keeps any earlier False.
            If verifyCheckSection.ToString = Mid(checkTotal.ToString, Len(checkTotal.ToString) - 1, 2).ToString And result = True Then
                result = True
            Else
                result = False
            End If

            ' Only a fully passing key sets its product's LicenceOK flag; this method only ever
            ' sets these flags to True.
            If result = True And productSection = "VA" Then
                GlobalVariables.VALicenceOK = True
            End If
            If result = True And productSection = "EM" Then
                GlobalVariables.EMLicenceOK = True
            End If
            If result = True And productSection = "DL" Then
                GlobalVariables.DLLicenceOK = True
            End If
            If result = True And productSection = "OP" Then
                GlobalVariables.OPLicenceOK = True
            End If
        Catch ex As Exception
            result = False
        End Try

        Return result
    End Function

    ''' <summary>
    ''' Builds a key from OrganisationCode, Expiry and Product in the same position order
    ''' VerifyLicenceKey reads, substituting each character through MapChar. The two check
    ''' characters are the last two digits of the sum of the unmapped characters' codes, also passed
    ''' through MapChar; for a sum of 870 they are the mappings of 7 and 0. Mid returns nothing for
    ''' positions past the end of a short input, so the key gets shorter and its later positions
    ''' shift.
    ''' </summary>
    Public Function CreateLicencekey() As String
        Dim licenceKey As String
        licenceKey = ""
        Dim checkTotal As Integer = 0
        Dim checkChar1 As String
        Dim checkChar2 As String

        Dim originalSection As String
        originalSection = Mid(mOrganisationCode, 1, 1) & Mid(mOrganisationCode, 2, 1) & Mid(mExpiry, 1, 1) & Mid(mProduct, 1, 1) & Mid(mOrganisationCode, 3, 1) & Mid(mOrganisationCode, 4, 1) & Mid(mExpiry, 2, 1) & Mid(mProduct, 2, 1) & Mid(mExpiry, 3, 1) & Mid(mOrganisationCode, 5, 1) & Mid(mOrganisationCode, 6, 1) & Mid(mExpiry, 4, 1)
        For Each checkChar As Char In originalSection
            licenceKey += MapChar(CStr(checkChar))
            checkTotal += Asc(checkChar)
            Console.Write(" " & CStr(checkTotal))
        Next

        ' A sum of one or two digits, which can only come from a very short input, is replaced by
        ' 11 so that two digits can be taken below.
        If Len(checkTotal.ToString) <= 2 Then
            checkTotal = 11
        End If

        checkChar1 = MapChar(Mid(checkTotal.ToString, Len(checkTotal.ToString) - 1, 1).ToString)
        checkChar2 = MapChar(Mid(checkTotal.ToString, Len(checkTotal.ToString), 1).ToString)


        licenceKey = licenceKey & checkChar1 & checkChar2

        Return licenceKey
    End Function

    ''' <summary>
    ''' Substitutes one character of 0-9 or A-Z for another. OriginalChar holds the inverse table,
    ''' so any change here must be mirrored there or existing keys stop verifying. Any other input
    ''' gives an empty string.
    ''' </summary>
    Private Function MapChar(ByVal OriginalChar As String) As String
        'random remapping of single characters into another single character

        Dim result As String = ""

        If OriginalChar = "1" Then result = "O"
        If OriginalChar = "2" Then result = "D"
        If OriginalChar = "3" Then result = "5"
        If OriginalChar = "4" Then result = "I"
        If OriginalChar = "5" Then result = "N"
        If OriginalChar = "6" Then result = "9"
        If OriginalChar = "7" Then result = "C"
        If OriginalChar = "8" Then result = "W"
        If OriginalChar = "9" Then result = "3"
        If OriginalChar = "0" Then result = "L"

        If OriginalChar = "A" Then result = "H"
        If OriginalChar = "B" Then result = "M"
        If OriginalChar = "C" Then result = "T"
        If OriginalChar = "D" Then result = "B"
        If OriginalChar = "E" Then result = "4"
        If OriginalChar = "F" Then result = "J"
        If OriginalChar = "G" Then result = "0"
        If OriginalChar = "H" Then result = "E"
        If OriginalChar = "I" Then result = "8"
        If OriginalChar = "J" Then result = "X"
        If OriginalChar = "K" Then result = "Q"
        If OriginalChar = "L" Then result = "7"
        If OriginalChar = "M" Then result = "Y"
        If OriginalChar = "N" Then result = "S"
        If OriginalChar = "O" Then result = "1"
        If OriginalChar = "P" Then result = "F"
        If OriginalChar = "Q" Then result = "R"
        If OriginalChar = "R" Then result = "K"
        If OriginalChar = "S" Then result = "V"
        If OriginalChar = "T" Then result = "A"
        If OriginalChar = "U" Then result = "Z"
        If OriginalChar = "V" Then result = "P"
        If OriginalChar = "W" Then result = "6"
        If OriginalChar = "X" Then result = "U"
        If OriginalChar = "Y" Then result = "2"
        If OriginalChar = "Z" Then result = "G"

        Return result
    End Function

    Private Function OriginalChar(ByVal MapChar As String) As String
        Dim result As String = ""

        If MapChar = "O" Then result = "1"
        If MapChar = "D" Then result = "2"
        If MapChar = "5" Then result = "3"
        If MapChar = "I" Then result = "4"
        If MapChar = "N" Then result = "5"
        If MapChar = "9" Then result = "6"
        If MapChar = "C" Then result = "7"
        If MapChar = "W" Then result = "8"
        If MapChar = "3" Then result = "9"
        If MapChar = "L" Then result = "0"

        If MapChar = "H" Then result = "A"
        If MapChar = "M" Then result = "B"
        If MapChar = "T" Then result = "C"
        If MapChar = "B" Then result = "D"
        If MapChar = "4" Then result = "E"
        If MapChar = "J" Then result = "F"
        If MapChar = "0" Then result = "G"
        If MapChar = "E" Then result = "H"
        If MapChar = "8" Then result = "I"
        If MapChar = "X" Then result = "J"
        If MapChar = "Q" Then result = "K"
        If MapChar = "7" Then result = "L"
        If MapChar = "Y" Then result = "M"
        If MapChar = "S" Then result = "N"
        If MapChar = "1" Then result = "O"
        If MapChar = "F" Then result = "P"
        If MapChar = "R" Then result = "Q"
        If MapChar = "K" Then result = "R"
        If MapChar = "V" Then result = "S"
        If MapChar = "A" Then result = "T"
        If MapChar = "Z" Then result = "U"
        If MapChar = "P" Then result = "V"
        If MapChar = "6" Then result = "W"
        If MapChar = "U" Then result = "X"
        If MapChar = "2" Then result = "Y"
        If MapChar = "G" Then result = "Z"

        Return result
    End Function

End Class

Public Class SQLData
    Public Shared Function GetSQLDataTable(ByVal SelectStr As String) As DataTable
        Return FillDatatable(SelectStr)
    End Function

    ''' <summary>
    ''' Returns the first column of the first row as an Integer. It gives 0 when there are no rows,
    ''' when the value is null or blank (DBNull converts to an empty string), or when it is not
    ''' numeric. A failed query also gives 0, because FillDatatable then returns an empty table.
    ''' </summary>
    Public Shared Function GetSingleSQLIntegerValue(ByVal SelectStr As String) As Integer
        Dim lDataTable As DataTable
        lDataTable = FillDatatable(SelectStr)

        Dim result As Integer

        If lDataTable.Rows.Count > 0 Then
            If String.IsNullOrWhiteSpace(lDataTable.Rows(0).ItemArray(0).ToString) Then
                result = 0
            Else
                If IsNumeric(lDataTable.Rows(0).ItemArray(0)) Then
                    result = lDataTable.Rows(0).ItemArray(0)
                Else
                    result = 0
                End If
            End If
        Else
            result = 0
        End If

        Return result
    End Function

    ''' <summary>
    ''' Follows the same rules as GetSingleSQLIntegerValue for text: no rows, a null value or a
    ''' whitespace-only value all give an empty string.
    ''' </summary>
    Public Shared Function GetSingleSQLStringValue(ByVal SelectStr As String) As String
        Dim lDataTable As DataTable
        lDataTable = FillDatatable(SelectStr)

        Dim result As String

        If lDataTable.Rows.Count > 0 Then
            If String.IsNullOrWhiteSpace(lDataTable.Rows(0).ItemArray(0).ToString) Then
                result = ""
            Else
                result = lDataTable.Rows(0).ItemArray(0)
            End If
        Else
            result = ""
        End If

        Return result
    End Function


    ''' <summary>
    ''' Runs SelectStr as plain text and returns the filled table; the adapter opens and closes the
    ''' connection itself. When DBConnectionString reports no connection, the query is skipped and
    ''' an empty table is returned. A failing query shows a message box instead of throwing, so
    ''' callers get no exception from here.
    ''' </summary>
    Private Shared Function FillDatatable(ByVal SelectStr As String) As DataTable
        Dim lDataTable As New DataTable
        Dim lDBConnect As DBConnectionString = New DBConnectionString()
        Dim lConnectionString As String = lDBConnect.DatabaseConnectionString
        If lDBConnect.ConnectionOK Then
            Try
                Using con = New System.Data.SqlClient.SqlConnection(lConnectionString)
                    Using cmd = New SqlClient.SqlCommand(SelectStr, con)
                        cmd.CommandType = System.Data.CommandType.Text

                        Using da As New System.Data.SqlClient.SqlDataAdapter(cmd)
                            Using lDataTable
                                da.Fill(lDataTable)
                            End Using
                        End Using

                    End Using
                End Using

            Catch ex As Exception
                MsgBox("There was a problem with the datasource.  " & ex.Message, MsgBoxStyle.Critical, "Problem loading from datasource")
            End Try
        End If
        Return lDataTable
    End Function

    ''' <summary>
    ''' Rebuilds every index of every table with a fill factor of 80, using the timeout from
    ''' DBConnectionString; sp_msforeachtable puts each table name in place of the ?. Returns OK on
    ''' success and also when no connection is available, since the command is then never run. Any
    ''' exception gives the permission message.
    ''' </summary>
    Public Shared Function ReIndexDatabase() As String
        Dim result As String
        result = "OK"

        Dim lDBConnect As DBConnectionString = New DBConnectionString()
        Dim lConnectionString As String = lDBConnect.DatabaseConnectionString

        If lDBConnect.ConnectionOK Then
            Try
                Using con = New Data.SqlClient.SqlConnection(lConnectionString)
                    con.Open()
                    Using com As New SqlClient.SqlCommand("Exec sp_msforeachtable 'SET QUOTED_IDENTIFIER ON; ALTER INDEX ALL ON ? REBUILD WITH (FILLFACTOR = 80)'", con)
                        com.CommandType = CommandType.Text
                        com.CommandTimeout = lDBConnect.Timeout

                        com.ExecuteNonQuery()
                    End Using

                End Using
            Catch e As Exception
                result = "Failed. DB connection user must have db_ddladmin permission."
            End Try
        End If

        Return result
    End Function
End Class
