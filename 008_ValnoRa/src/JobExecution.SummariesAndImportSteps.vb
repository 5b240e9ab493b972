' Runs the database steps that follow an import: the summary and OGP population procedures, the
' delta statistics, a full index rebuild and arbitrary named procedures. It also loads the job
' definition and its source connection, and exposes the P_ import pipeline steps. All of these
' share the module's state. LoadJobType sets m_intJobTypeRefID, which LoadConnectionSourceDetails
' uses to set the source connection fields. P_ReadDataSource reads through those fields into
' _importTable, and later steps split, de-duplicate, transfer and copy _importTable and
' _emImportData. Most steps report failure as returned text rather than by throwing, and callers
' check that text.
Imports System.IO
Imports System.Data.SqlClient
Imports System.Data.Common
Imports System.Threading

Partial Public Module JobExecution

    ''' <summary>
    ''' Records, on each Import row, the distinct AcademicYearID values just loaded. The VA and EM
    ''' import IDs are checked separately, so one run can update two Import rows. An ID outside its
    ''' listed cases leaves its row untouched.
    ''' </summary>
    Private Sub UpdateImportTableWithLastImportedAcYrIDs(
                                    ByVal VAImportID As Integer,
                                    ByVal EMImportID As Integer)
        Dim dtUniqueAcYrIDs As DataTable
        ' Only the listed VA import IDs update their row; any other ID skips this block, and an
        ' empty _importTable skips the UPDATE.
        Select Case VAImportID
            Case 1, 2, 3, 4, 6, 14, 19, 27, 28, 29, 30, 34, 35, 36
                'the last imported academic year IDs are written to the Import table
                dtUniqueAcYrIDs = _importTable.DefaultView.ToTable(True, "AcademicYearID")
                If dtUniqueAcYrIDs.Rows.Count > 0 Then
                    Dim intRowCount1 As Integer = dtUniqueAcYrIDs.Rows.Count
                    Dim strLastImportedAcYrIDs As String = ""
                    For i As Integer = 0 To (intRowCount1 - 1)
                        strLastImportedAcYrIDs = strLastImportedAcYrIDs & dtUniqueAcYrIDs.Rows(i)(0).ToString() & ","
                    Next
                    ' Drops the trailing comma left by the loop, e.g. "5,6," becomes "5,6"; the
                    ' Rows.Count check above guarantees at least one value and comma.
                    strLastImportedAcYrIDs = strLastImportedAcYrIDs.Trim().Substring(0, strLastImportedAcYrIDs.Length - 1)
                    Using mySQLConn As New SqlConnection(m_strDBConnectionString)
                        mySQLConn.Open()
                        ' Errors from the UPDATE, from opening the connection or from building
                        ' the list all reach the caller.
                        Try
                            Using mySQLComm = New SqlCommand("UPDATE Import SET LastImportedAcYrIDs = @LastImportedAcYrIDs WHERE ID = @ID", mySQLConn)
                                mySQLComm.Parameters.AddWithValue("@LastImportedAcYrIDs", strLastImportedAcYrIDs)
                                mySQLComm.Parameters.AddWithValue("@ID", VAImportID)
                                mySQLComm.CommandType = CommandType.Text
                                mySQLComm.CommandTimeout = GetDataSourceTimeout()
                                mySQLComm.ExecuteNonQuery()
                            End Using
                        Catch ex As Exception
                            ' A bare Throw passes the original exception and stack trace on to
                            ' P_UpdateImportTableWithLastImportedAcYrIDs.
                            Throw
                        End Try
                    End Using
                End If
        End Select

        ' Same steps as the VA block, but reading _emImportData and writing the row whose ID is
        ' the EM import ID.
        Select Case EMImportID
            Case 9, 10, 11, 12, 20
                dtUniqueAcYrIDs = _emImportData.DefaultView.ToTable(True, "AcademicYearID")
                If dtUniqueAcYrIDs.Rows.Count > 0 Then
                    Dim intRowCount1 As Integer = dtUniqueAcYrIDs.Rows.Count
                    Dim strLastImportedAcYrIDs As String = ""
                    For i As Integer = 0 To (intRowCount1 - 1)
                        strLastImportedAcYrIDs = strLastImportedAcYrIDs & dtUniqueAcYrIDs.Rows(i)(0).ToString() & ","
                    Next
                    strLastImportedAcYrIDs = strLastImportedAcYrIDs.Trim().Substring(0, strLastImportedAcYrIDs.Length - 1)
                    Using mySQLConn As New SqlConnection(m_strDBConnectionString)
                        mySQLConn.Open()
                        Try
                            Using mySQLComm = New SqlCommand("UPDATE Import SET LastImportedAcYrIDs = @LastImportedAcYrIDs WHERE ID = @ID", mySQLConn)
                                mySQLComm.Parameters.AddWithValue("@LastImportedAcYrIDs", strLastImportedAcYrIDs)
                                mySQLComm.Parameters.AddWithValue("@ID", EMImportID)
                                mySQLComm.CommandType = CommandType.Text
                                mySQLComm.CommandTimeout = GetDataSourceTimeout()
                                mySQLComm.ExecuteNonQuery()
                            End Using
                        Catch ex As Exception
                            Throw
                        End Try
                    End Using
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Merges the LastImportedAcYrIDs lists of the named VA and EngMat imports into one list of
    ''' distinct year IDs; a missing or empty query result gives an empty list.
    ''' </summary>
    Private Function GetDistinctListofImportedAcademicYears() As List(Of String)
        Dim ListofImportedAcYrs As New List(Of String)
        Dim strConcatenatedAcYrs As String = ""
        ' FOR XML PATH('') joins each distinct stored list with a leading comma, and STUFF removes
        ' the first character. For example, rows "5,6" and "6" give ",5,6,6", which becomes
        ' "5,6,6".
        strConcatenatedAcYrs = GetSingleSQLStringValue("SELECT
			STUFF(
			(SELECT 
				CASE WHEN LEN(AcYrs) = 0 THEN '' ELSE ',' END + AcYrs  
			FROM
				(
				SELECT DISTINCT
					ISNULL(LastImportedAcYrIDs,'') AS AcYrs
				FROM Import
				WHERE ImportName IN ('Enrolment', 'Student', 'QOE', 'EngMatEnrolment', 'EngMatStudent', 'EngMatQOE', 'StaffTeachingGroup', 'EngMatStaffTeachingGroup')
				) ImportAcYrs
			FOR XML PATH('')
			) 
			,1,1,'')
		AS ListOfAcYrs")
        ' Len treats Nothing as zero, so a query that returns no value skips the split.
        If Len(strConcatenatedAcYrs) > 0 Then
            Dim Distinct_strArr As String() = strConcatenatedAcYrs.Split(New Char() {","c})
            Dim ConcatenatedAcYrsArr As New List(Of String)
            For Each s As String In Distinct_strArr
                ConcatenatedAcYrsArr.Add(s)
            Next
            If ConcatenatedAcYrsArr.Count > 0 Then
                ' The SQL DISTINCT only compares whole stored lists, so a year shared by two
                ' imports is repeated; Distinct here removes those repeats, e.g. "5,6,6" gives
                ' {"5","6"}.
                ListofImportedAcYrs = ConcatenatedAcYrsArr.Distinct().ToList()
            End If
        End If
        Return ListofImportedAcYrs
    End Function

    ''' <summary>
    ''' Runs sp_populate_EstActVA for one academic year and returns the scalar it produces, or text
    ''' starting "ERROR" if the command fails.
    ''' </summary>
    Private Function SummariseEstActVA(strAcYrID As Object) As String
        Dim strReturn As String = ""
        Dim intJobTimeout = GetDataSourceTimeout()

        Using mySQLConn As New SqlConnection(m_strDBConnectionString)
            ' Open sits outside the Try, so a connection failure is thrown to the caller rather
            ' than returned as ERROR text.
            mySQLConn.Open()
            Try
                Using mySQLComm = New SqlCommand("EXEC sp_populate_EstActVA @AcYrID", mySQLConn)
                    mySQLComm.Parameters.AddWithValue("@AcYrID", Convert.ToString(strAcYrID))
                    mySQLComm.CommandTimeout = intJobTimeout
                    mySQLComm.CommandType = CommandType.Text
                    ' The procedure's first result value becomes the returned status text; callers
                    ' receive whatever text the procedure reports.
                    strReturn = mySQLComm.ExecuteScalar()
                End Using
            Catch ex As Exception
                Dim JobTimeoutDetails As String = " JobTimeout=" & intJobTimeout.ToString() & ", "
                strReturn = "ERROR: There was a problem Populating the Summary data table" & strAcYrID & vbNewLine & JobTimeoutDetails & ex.Message & vbNewLine & ex.StackTrace
            End Try
        End Using
        Return strReturn
    End Function

    ''' <summary>
    ''' Runs the EngMat summary population with no parameters and returns its scalar result, or
    ''' ERROR text that includes the timeout used.
    ''' </summary>
    Private Function SummariseEMData() As String
        Dim strReturn As String = ""
        Dim intJobTimeout = GetDataSourceTimeout()
        ' Unlike SummariseEstActVA, the Try also covers opening the connection, so connection
        ' failures come back as ERROR text too.
        Try
            Using mySQLConn As New SqlConnection(m_strDBConnectionString)
                mySQLConn.Open()
                Using mySQLComm = New SqlCommand("EXEC sp_EngMat_Run_Populate_Summary_Tables", mySQLConn)
                    mySQLComm.CommandTimeout = intJobTimeout
                    mySQLComm.CommandType = CommandType.Text
                    strReturn = mySQLComm.ExecuteScalar()
                End Using
            End Using
        Catch ex As Exception
            Dim JobTimeoutDetails As String = " JobTimeout=" & intJobTimeout.ToString() & ", "
            strReturn = "ERROR: There was a problem Populating the Summary data table" & vbNewLine & JobTimeoutDetails & ex.Message & vbNewLine & ex.StackTrace
        End Try
        Return strReturn
    End Function

    ''' <summary>
    ''' Populates the OGP tables for one academic year; an empty string means success, since the
    ''' procedure's output is not read.
    ''' </summary>
    Private Function PopulateOGPTables(strAcYrID As Object) As String
        Dim strReturn As String = ""
        Dim intJobTimeout = GetDataSourceTimeout()
        Try
            Using mySQLConn As New SqlConnection(m_strDBConnectionString)
                mySQLConn.Open()
                Using mySQLComm = New SqlCommand("EXEC sp_WebPlus_Populate_OGP_Tables_After_Import @AcYrID", mySQLConn)
                    mySQLComm.Parameters.AddWithValue("@AcYrID", Convert.ToString(strAcYrID))
                    mySQLComm.CommandTimeout = intJobTimeout
                    mySQLComm.CommandType = CommandType.Text
                    mySQLComm.ExecuteNonQuery()
                End Using
            End Using
        Catch ex As Exception
            Dim JobTimeoutDetails As String = " JobTimeout=" & intJobTimeout.ToString() & ", "
            strReturn += "ERROR:There was a problem Populating the OGP Tables " & strAcYrID & vbNewLine & JobTimeoutDetails & ex.Message & ex.StackTrace
        End Try
        Return strReturn
    End Function

    ''' <summary>
    ''' Rebuilds every index on every table and returns "OK" on success or ERROR text on failure.
    ''' </summary>
    Private Function ReIndexDatabase() As String
        Dim strReturn As String = "OK"
        Dim intJobTimeout = GetDataSourceTimeout()
        'Re-index Database - requires db_ddladmin permission for DB_connection user
        Try
            Using mySQLConn As New SqlConnection(m_strDBConnectionString)
                mySQLConn.Open()
                ' sp_msforeachtable runs the statement once per user table, replacing ? with the
                ' table name. FILLFACTOR = 80 leaves about a fifth of each leaf page free.
                ' QUOTED_IDENTIFIER must be ON for ALTER INDEX on tables with filtered indexes or
                ' indexes on computed columns.
                Using mySQLComm = New SqlCommand("Exec sp_msforeachtable 'SET QUOTED_IDENTIFIER ON; ALTER INDEX ALL ON ? REBUILD WITH (FILLFACTOR = 80)'", mySQLConn)
                    mySQLComm.CommandType = CommandType.Text
                    mySQLComm.CommandTimeout = intJobTimeout
                    mySQLComm.ExecuteNonQuery()
                End Using
            End Using
        Catch ex As Exception
            Dim JobTimeoutDetails As String = " JobTimeout=" & intJobTimeout.ToString() & ", "
            strReturn = "ERROR:(DB connection user must have db_ddladmin permission)." & vbNewLine & JobTimeoutDetails & ex.Message & vbNewLine & ex.StackTrace
        End Try
        Return strReturn
    End Function

    ''' <summary>
    ''' Runs a procedure by name and turns its scalar result into status text. A missing connection
    ''' string or name returns ERROR text without touching the database.
    ''' </summary>
    Private Function ExecuteStoredProcedure(ByVal storedProcedureName As String) As String
        Dim strReturn As String = ""
        Dim intJobTimeout = GetDataSourceTimeout()
        If String.IsNullOrEmpty(m_strDBConnectionString) Then
            strReturn = "ERROR:ConnectionString is Missing"
        ElseIf String.IsNullOrEmpty(storedProcedureName) Then
            strReturn = "ERROR:StoredProcedureName is Missing"
        Else
            Try
                ' The name is placed directly after Exec, so the text may also carry arguments,
                ' e.g. "sp_X 1" runs "Exec sp_X 1".
                Dim strSQLstring As String = "Exec " & storedProcedureName
                Using mySQLConn As New SqlConnection(m_strDBConnectionString)
                    mySQLConn.Open()
                    Using mySQLComm As New SqlCommand(strSQLstring, mySQLConn)
                        mySQLComm.CommandType = CommandType.Text
                        mySQLComm.CommandTimeout = intJobTimeout
                        Dim returnValue As Object = mySQLComm.ExecuteScalar()
                        ' ExecuteScalar gives Nothing when the procedure returns no result set or
                        ' no rows, which is reported as an error.
                        If returnValue Is Nothing Then
                            strReturn = "ERROR:" & storedProcedureName & " did not return a value"
                        Else
                            strReturn = returnValue.ToString
                            ' An empty first value, including a database NULL, whose ToString is
                            ' empty, counts as success.
                            If strReturn = "" Then
                                strReturn = "SUCCESS:StoredProcedure Executed Successfully"
                            End If
                        End If
                    End Using
                End Using
            Catch ex As Exception
                Dim JobTimeoutDetails As String = " JobTimeout=" & intJobTimeout.ToString() & ", "
                strReturn = "ERROR:" & ex.Message & vbNewLine & JobTimeoutDetails & vbNewLine & ex.StackTrace
            End Try
        End If
        Return strReturn
    End Function

    ''' <summary>
    ''' Loads the job's type, its Import reference ID and its optional detail text into module
    ''' fields that LoadConnectionSourceDetails and later steps read.
    ''' </summary>
    Private Sub LoadJobType(ByVal JobID As Integer)
        Dim intResultCount As Integer = 0
        Try
            Using SQLConn As New SqlConnection(m_strDBConnectionString)
                Using SQLcomm As New SqlCommand("SELECT * FROM Job WHERE ID = @ID", SQLConn)
                    SQLcomm.Parameters.Add("@ID", SqlDbType.Int)
                    SQLcomm.Parameters("@ID").Value = JobID
                    SQLcomm.CommandType = CommandType.Text
                    SQLcomm.CommandTimeout = GetDataSourceTimeout()
                    SQLConn.Open()
                    Dim reader As SqlDataReader = SQLcomm.ExecuteReader()
                    ' m_strJobType and m_intJobTypeRefID are not cleared before this query. If no
                    ' Job row matches, they keep the previous job's values because the module is
                    ' shared state. A failed query is passed on to the caller.
                    While reader.Read()
                        m_strJobType = reader("JobType").ToString()
                        ' Reset for each row so that a NULL JobTypeRefID yields 0, which makes
                        ' LoadConnectionSourceDetails skip the source lookup.
                        m_intJobTypeRefID = 0
                        If Not IsDBNull(reader("JobTypeRefID")) Then
                            m_intJobTypeRefID = CInt(reader("JobTypeRefID"))
                        End If
                        intResultCount = CInt(reader("ID"))
                        m_strJobDetail = ""
                        ' JobDetail is read only when the Job query actually returned that column,
                        ' so databases whose Job table lacks it still load.
                        If HasColumn(reader, "JobDetail") Then
                            If Not IsDBNull(reader("JobDetail")) Then
                                m_strJobDetail = reader("JobDetail").ToString()
                            End If
                        End If
                    End While
                    SQLConn.Close()
                End Using
            End Using
        Catch ex As Exception
            intResultCount = 0
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Scans the reader's schema table, one row per result column, for an exact name match; it does
    ''' not need to read any data rows first.
    ''' </summary>
    Private Function HasColumn(Reader As DbDataReader, ColumnName As String) As Boolean
        For Each Row As DataRow In Reader.GetSchemaTable().Rows
            If Row("ColumnName").ToString() = ColumnName Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Uses m_intJobTypeRefID from LoadJobType, so it must run after that call. It reads the
    ''' matching Import row, then sets the source type, source connection string, data source name,
    ''' timeout and description fields used by P_ReadDataSource and P_dtError_ColumnCount.
    ''' </summary>
    Private Sub LoadConnectionSourceDetails(ByVal jobType As String, ByVal connectionTimeout As Integer)
        Dim blnWinAuth As Boolean = True
        Dim strConnectionSource As String = ""
        Dim strCSVFilePath As String = ""
        Dim strDBName As String = ""
        Dim strDBServer As String = ""
        Dim blnWinAuthenticationInUse As Boolean = False
        Dim strDBUsername As String = ""
        Dim strDBPasswordEncrypted As String = ""
        Dim intDataSourceTimeout As Integer = 0
        Dim strDataSource As String = ""
        Dim intSourceRefID As Integer = 0
        Dim strDBPassword As String = ""

        'Retrieve importRule associated with jobName
        If m_intJobTypeRefID > 0 Then
            ' With no reference ID, intSourceRefID stays 0 and every source field keeps its
            ' earlier value.
            Using SQLConn As New SqlConnection(m_strDBConnectionString)
                Using SQLcomm As New SqlCommand("SELECT * FROM Import WHERE ID = @ID", SQLConn)
                    SQLcomm.Parameters.Add("@ID", SqlDbType.Int)
                    SQLcomm.Parameters("@ID").Value = m_intJobTypeRefID
                    SQLcomm.CommandType = CommandType.Text
                    SQLcomm.CommandTimeout = GetDataSourceTimeout()
                    SQLConn.Open()
                    Dim reader As SqlDataReader = SQLcomm.ExecuteReader()
                    While reader.Read()
                        strConnectionSource = reader("ImportSource").ToString()
                        strCSVFilePath = reader("CSVFilePath").ToString()
                        strDBName = reader("DatabaseName").ToString()
                        strDBServer = reader("ServerName").ToString()
                        blnWinAuthenticationInUse = reader("WinAuth")
                        strDBUsername = reader("UserName").ToString()
                        strDBPasswordEncrypted = reader("Password").ToString()
                        ' An empty Timeout value becomes 0; otherwise the stored value is
                        ' converted to Integer.
                        intDataSourceTimeout = IIf(reader("Timeout").ToString() = "", 0, reader("Timeout"))
                        strDataSource = reader("DataSource").ToString()
                        ' Set only when a row is found, so intSourceRefID > 0 below means the
                        ' Import row exists.
                        intSourceRefID = reader("ID")
                    End While
                    SQLConn.Close()
                End Using
            End Using
        End If

        'Set Source database connection string
        If intSourceRefID > 0 Then
            ' SQL task and Execute jobs run against the main database, so their source fields are
            ' not changed.
            If jobType.ToUpper <> "SQLTASK" And jobType.ToUpper <> "SQL TASK" And jobType.ToUpper <> "EXECUTE" Then
                m_strImportSource = strConnectionSource
                m_blnWinAuth = blnWinAuthenticationInUse
                If m_strImportSource = "SQL" Then
                    If strDBPasswordEncrypted.ToUpper.StartsWith("ENCRYPTED:") Then
                        ' The prefix test ignores case, and the full stored value, prefix
                        ' included, is passed to Decrypt; values without the prefix are used as
                        ' plain text.
                        strDBPassword = EncryptDecrypt.Decrypt(strDBPasswordEncrypted, "YOUR_DECRYPTION_KEY")
                    Else
                        strDBPassword = strDBPasswordEncrypted
                    End If
                    If blnWinAuthenticationInUse Then
                        ' blnWinAuth is always True, so this branch runs whenever the Import row
                        ' asks for Windows authentication.
                        If blnWinAuthenticationInUse = blnWinAuth Then
                            'a fully qualified server name (e.g. when connecting via VPN) is reached over TCP/IP
                            Dim arr As String() = strDBServer.Split(New Char() {"."c})
                            If (arr.Length - 1) >= 3 Then
                                m_strDBConnectionStringSource = "Data Source = " & strDBServer & ";Network Library=DBMSSOCN;Initial Catalog = " & strDBName & ";Trusted_Connection=True;Connect Timeout=" & connectionTimeout & ""
                            Else
                                m_strDBConnectionStringSource = "Server=" & strDBServer & ";Database=" & strDBName & ";Trusted_Connection=True;Connect Timeout=" & connectionTimeout & ""
                            End If
                        End If
                    Else
                        'a fully qualified server name (e.g. when connecting via VPN) is reached over TCP/IP
                        Dim arr As String() = strDBServer.Split(New Char() {"."c})
                        If (arr.Length - 1) >= 3 Then
                            ' The password is wrapped in double quotes with inner quotes doubled,
                            ' so a password such as ab"c is written as "ab""c" and cannot end the
                            ' value early.
                            m_strDBConnectionStringSource = "Data Source = " & strDBServer & ";Network Library=DBMSSOCN;Initial Catalog = " & strDBName & ";User ID=" & strDBUsername & ";Password=""" & strDBPassword.Replace("""", """""") & """;Connect Timeout=" & connectionTimeout & ""
                        Else
                            m_strDBConnectionStringSource = "Server=" & strDBServer & ";Database=" & strDBName & ";User Id=" & strDBUsername & ";Password=""" & strDBPassword.Replace("""", """""") & """;Connect Timeout=" & connectionTimeout & ""
                        End If
                    End If
                    ' These fields are set only for SQL sources; a CSV import keeps whatever data
                    ' source and timeout were set before.
                    m_strDataSource = strDataSource
                    m_intDataSourceTimeout = intDataSourceTimeout
                    m_strImportDetails = "Server: " & strDBServer & " Database: " & strDBName & " DataSource: " & m_strDataSource

                ElseIf m_strImportSource = "CSV" Then
                    ' A blank or whitespace-only path is stored as an empty string.
                    m_strCSVFilePathandName = IIf(String.IsNullOrWhiteSpace(strCSVFilePath), "", strCSVFilePath)
                    m_strImportDetails = m_strCSVFilePathandName
                End If
            End If

        End If
    End Sub

    ''' <summary>
    ''' Looks up the academic year and week number for the current time and stores them for
    ''' SummariseDelta. It returns an empty string on success or ERROR text on failure.
    ''' </summary>
    Private Function GetValue_AcYrWeekNum() As String
        Dim strReturn As String = ""
        Dim strAcademicYearID As String = ""
        Dim intWeekNum As Integer = 0

        Try
            Using SQLConn As New SqlConnection(m_strDBConnectionString)
                Using SQLcomm As New SqlCommand("Select AcademicYearID, WeekNum FROM tfn_GetAcYrWeekNumfromDate(@ValueDate)", SQLConn)
                    SQLcomm.Parameters.Add("@ValueDate", SqlDbType.DateTime)
                    SQLcomm.Parameters("@ValueDate").Value = Date.Now
                    SQLcomm.CommandType = CommandType.Text
                    SQLcomm.CommandTimeout = GetDataSourceTimeout()
                    SQLConn.Open()
                    Dim reader As SqlDataReader = SQLcomm.ExecuteReader()
                    While reader.Read()
                        strAcademicYearID = reader("AcademicYearID").ToString()
                        intWeekNum = CInt(reader("WeekNum"))
                    End While
                    SQLConn.Close()
                End Using
            End Using
        Catch ex As Exception
            strReturn = "ERROR:GetValue_AcYrWeekNum" & vbNewLine & ex.Message & ex.StackTrace
        End Try

        ' These run even after an error, so a failed lookup leaves an empty year ID and week 0 in
        ' the module fields.
        m_strDeltaValueAcademicYearID = strAcademicYearID
        m_intDeltaValueWeekNum = intWeekNum
        Return strReturn
    End Function

    ''' <summary>
    ''' Builds the delta student statistics for the current academic year and week. It runs only
    ''' when the year and week lookup succeeded, and returns an empty string on success.
    ''' </summary>
    Private Function SummariseDelta() As String
        Dim strReturn As String = ""
        strReturn = GetValue_AcYrWeekNum()
        If Len(strReturn) = 0 Then
            Try
                Using mySQLConn As New SqlConnection(m_strDBConnectionString)
                    mySQLConn.Open()
                    ' ReIndexDatabase opens its own connection, and its returned status is not
                    ' checked, so the delta procedures run whether or not the rebuild succeeded.
                    ReIndexDatabase()
                    ' The three procedures run in order on one connection, and the first failure
                    ' stops the rest and is returned as ERROR text.
                    Using mySQLcomm = New SqlCommand("EXEC sp_WebPlus_Delta_Student_Stat_Populate @AcademicYearID, @WeekNum", mySQLConn)
                        mySQLcomm.Parameters.AddWithValue("@AcademicYearID", Convert.ToString(m_strDeltaValueAcademicYearID))
                        mySQLcomm.Parameters.AddWithValue("@WeekNum", m_intDeltaValueWeekNum)
                        mySQLcomm.CommandTimeout = GetDataSourceTimeout()
                        mySQLcomm.CommandType = CommandType.Text
                        mySQLcomm.ExecuteNonQuery()
                    End Using
                    Using mySQLcomm = New SqlCommand("EXEC sp_WebPlus_Delta_Student_Stat_Populate_Gaps @AcademicYearID", mySQLConn)
                        mySQLcomm.Parameters.AddWithValue("@AcademicYearID", Convert.ToString(m_strDeltaValueAcademicYearID))
                        mySQLcomm.CommandTimeout = GetDataSourceTimeout()
                        mySQLcomm.CommandType = CommandType.Text
                        mySQLcomm.ExecuteNonQuery()
                    End Using
                    Using mySQLcomm = New SqlCommand("EXEC sp_WebPlus_Delta_Student_Score_Populate @AcademicYearID, @WeekNum", mySQLConn)
                        mySQLcomm.Parameters.AddWithValue("@AcademicYearID", Convert.ToString(m_strDeltaValueAcademicYearID))
                        mySQLcomm.Parameters.AddWithValue("@WeekNum", m_intDeltaValueWeekNum)
                        mySQLcomm.CommandTimeout = GetDataSourceTimeout()
                        mySQLcomm.CommandType = CommandType.Text
                        mySQLcomm.ExecuteNonQuery()
                    End Using
                End Using
            Catch ex As Exception
                strReturn = "ERROR:" & vbNewLine & ex.Message & ex.StackTrace
            End Try
        End If
        Return strReturn
    End Function

    ''' <summary>
    ''' Checks that the source has enough columns for the import specification and returns a table
    ''' of column-count errors. Any source type other than SQL or CSV returns Nothing.
    ''' </summary>
    Public Function P_dtError_ColumnCount() As DataTable
        ' One less than the number of spec entries; for example, 12 entries pass 11.
        Dim ColumnCount As Integer = m_ImportLib_ImportSpec.Count - 1
        Dim dt As DataTable = Nothing
        'Check text file has enough columns of data starting in the column "columnCount"
        If m_strImportSource = "SQL" Then
            dt = CheckNumColumnsSQL(m_strDBConnectionStringSource, m_strDataSource, ColumnCount)
        ElseIf m_strImportSource = "CSV" Then
            dt = CheckNumColumnsCSV(m_strCSVFilePathandName, ColumnCount)
        End If
        Return dt
    End Function

    ''' <summary>
    ''' Reads the source chosen by LoadConnectionSourceDetails using the current import
    ''' specification.
    ''' </summary>
    Public Function P_ReadDataSource() As DataTable
        Dim dt As DataTable = Nothing
        If m_strImportSource = "SQL" Then
            dt = ReadSQLDataSource(m_strDBConnectionStringSource, m_strDataSource, m_ImportLib_ImportSpec, m_intJobTypeRefID)
        ElseIf m_strImportSource = "CSV" Then
            dt = ReadCSVFile(m_strCSVFilePathandName, m_ImportLib_ImportSpec)
        End If
        ' _importTable receives a separate copy, so the de-duplication and splitting steps that
        ' change it do not alter the returned table.
        _importTable = dt.Copy

        Return dt
    End Function

    ''' <summary>
    ''' Checks each field of dt against the current import specification and returns the fields in
    ''' error.
    ''' </summary>
    Public Function P_IdentifyErrorFields(ByVal dt As DataTable) As DataTable
        Return IdentifyDataFieldErrors(dt, m_ImportLib_ImportSpec)
    End Function

    ''' <summary>
    ''' Normalises the loaded data in place through the import specification, in a fixed order. For
    ''' import IDs 2, 10, 22, 28, 29 and 35 it also fills empty course codes and completion IDs. It
    ''' returns empty text on success or the error message with its stack trace.
    ''' </summary>
    Public Function P_TidyUpData(ByVal ImportID As Integer) As String
        Dim strReturn As String = ""
        Try
            RemoveTimeFromDate(m_ImportLib_ImportSpec)
            ReplaceEmptyStringWithNulls(m_ImportLib_ImportSpec)
            TrimStrings(m_ImportLib_ImportSpec)
            ReplaceBooleanValues(m_ImportLib_ImportSpec)
            If ImportID = 2 Or ImportID = 10 Or ImportID = 22 Or ImportID = 28 Or ImportID = 29 Or ImportID = 35 Then
                ReplaceNullCourseCodeWithna(m_ImportLib_ImportSpec)
                ReplaceNullCompletionIDWith1(m_ImportLib_ImportSpec)
            End If
        Catch ex As Exception
            strReturn = ex.Message & vbNewLine & ex.StackTrace
        End Try
        Return strReturn
    End Function

    ''' <summary>
    ''' Only import 22 is checked; every other import gets an empty DataTable with no columns, not
    ''' Nothing.
    ''' </summary>
    Public Function P_IdentifyTGDoesNotBelongtoMoreThanOneCourse(ByVal dt As DataTable, ByVal ImportID As Integer) As DataTable
        'Action: for all records with the same GroupID, check that each GroupID only has one distinct CourseID associated with it.
        'Result: If any GroupID has more than one CourseID associated with it, then add the GroupID to the list of errors
        Dim dtError As New DataTable
        If ImportID = 22 Then
            dtError = IdentifyGroupsWithMultipleCourses(dt)
        End If
        Return dtError
    End Function

    Public Function P_SplitCombinedImportsintoEM_VA(ByVal ImportID As Integer) As String
        Dim strReturn As String = ""
        Try
            ' Equal EM and VA import IDs mean the import has no separate EngMat part, so no EM
            ' dataset is built.
            If m_ImportLib_EMImportID <> m_ImportLib_VAImportID Then
                'create new EM dataset
                Split_Combined_Import_into_VA_EM(ImportID)
            End If
        Catch ex As Exception
            strReturn = ex.Message
        End Try
        Return strReturn
    End Function

    ''' <summary>
    ''' Finds duplicate rows in the VA data held in _importTable, using rules chosen by the VA
    ''' import ID.
    ''' </summary>
    Public Function P_GetVADuplicates() As DataTable
        Return GetTableDuplicates(_importTable, m_ImportLib_VAImportID)
    End Function

    ''' <summary>
    ''' Returns the de-duplicated _importTable itself, not a copy, or Nothing when de-duplication
    ''' reports failure.
    ''' </summary>
    Public Function P_VA_DeDuplicate(ByVal dtError_VAduplicates As DataTable) As DataTable
        Dim dt As DataTable = Nothing
        Dim blnSuccess As Boolean
        blnSuccess = DeDuplicateImportData(dtError_VAduplicates, m_ImportLib_VAImportID)
        If blnSuccess Then
            dt = _importTable
        End If
        Return dt
    End Function

    ''' <summary>
    ''' Finds duplicate rows in the EngMat data held in _emImportData, using rules chosen by the EM
    ''' import ID.
    ''' </summary>
    Public Function P_GetEMDuplicates() As DataTable
        Return GetEMTableDuplicates(_emImportData, m_ImportLib_EMImportID)
    End Function

    ''' <summary>
    ''' Returns _emImportData itself after de-duplication, or Nothing when de-duplication reports
    ''' failure.
    ''' </summary>
    Public Function P_EM_DeDuplicate(ByVal dtError_EMduplicates As DataTable) As DataTable
        Dim dt As DataTable = Nothing
        'Deleting EngMat Duplicate records in original EngMat datatable '_emImportData'
        Dim blnSuccess As Boolean
        blnSuccess = DeDuplicateEMImportData(dtError_EMduplicates, m_ImportLib_EMImportID)
        If blnSuccess Then
            dt = _emImportData
        End If
        Return dt
    End Function

    ''' <summary>
    ''' Returns the shared VA table itself, so changes made by the caller affect the data later
    ''' steps use.
    ''' </summary>
    Public Function P_GetVAData() As DataTable
        Return _importTable
    End Function

    ''' <summary>
    ''' Returns the shared EngMat table itself, which stays as previously set when the import was
    ''' never split.
    ''' </summary>
    Public Function P_GetEMData() As DataTable
        Return _emImportData
    End Function

    ''' <summary>
    ''' The VA data is always transferred; EM data is transferred only for combined imports. Any
    ''' exception comes back as its message and stack trace.
    ''' </summary>
    Public Function P_TransfertoStronglyTypedTable() As String
        Dim strReturn As String = ""
        Try
            TransferImportDataToStronglyTypedTable(m_ImportLib_ImportSpecVA, m_ImportLib_VAImportID)
            If m_ImportLib_EMImportID <> m_ImportLib_VAImportID Then
                'Transform EM dataset to strongly typed table
                TransferEMImportDataToStronglyTypedTable(m_ImportLib_ImportSpecEM, m_ImportLib_EMImportID)
            End If
        Catch ex As Exception
            strReturn = ex.Message & vbNewLine & ex.StackTrace
        End Try
        Return strReturn
    End Function

    ''' <summary>
    ''' Copies the verified VA data, and for combined imports the EM data, into the temporary tables
    ''' under the fixed user name "administrator".
    ''' </summary>
    Public Function P_CopyVerifiedDatatoTempTable() As String
        Dim strReturn As String = ""
        Try
            strReturn = CopyVerifiedImportDatatoTempTable(m_strImportSource, m_strImportDetails, "administrator", m_ImportLib_VAImportID)
            ' The EM call's result replaces the VA call's text, so only the last returned status
            ' is kept.
            If m_ImportLib_EMImportID <> m_ImportLib_VAImportID Then
                strReturn = CopyVerifiedImportDatatoTempTable(m_strImportSource, m_strImportDetails, "administrator", m_ImportLib_EMImportID)
            End If
        Catch ex As Exception
            ' An exception is appended after whatever status text the last completed call
            ' returned.
            strReturn = strReturn & ex.Message & vbNewLine & ex.StackTrace
        End Try
        Return strReturn
    End Function

    ''' <summary>
    ''' Turns any failure of the last-imported-year update into returned text; an empty string means
    ''' both updates succeeded or were skipped.
    ''' </summary>
    Public Function P_UpdateImportTableWithLastImportedAcYrIDs() As String
        Dim strReturn As String = ""
        Try
            ' UPDATE failures inside the call reach the Catch below and are returned as the
            ' message text.
            UpdateImportTableWithLastImportedAcYrIDs(m_ImportLib_VAImportID, m_ImportLib_EMImportID)
        Catch ex As Exception
            strReturn = ex.Message & vbNewLine & ex.StackTrace
        End Try
        Return strReturn
    End Function

End Module
