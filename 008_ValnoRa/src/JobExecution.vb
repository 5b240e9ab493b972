Imports System.Data.SqlClient
Imports System.IO

Partial Public Module JobExecution
    ''' <summary>
    ''' Zero or negative means no per-source timeout; GetDataSourceTimeout then falls back to
    ''' m_defaultTimeoutSeconds.
    ''' </summary>
    Dim m_intDataSourceTimeout As Integer
    Dim _importTable, mdt_StronglyTyped As DataTable
    Dim _emImportData, mdt_EngMat_StronglyTyped As DataTable
    Dim m_ImportLib_VAImportID As Integer
    Dim m_ImportLib_EMImportID As Integer
    Dim m_ImportLib_ColumnCount As Integer
    Dim m_strDBConnectionString As String = ""
    Dim m_strDBConnectionStringSource As String = ""
    Dim m_strImportDetails As String = ""
    Dim m_strCSVFilePathandName As String = ""
    Dim m_strImportSource As String = ""
    Dim m_strJobType As String = ""
    Dim m_strJobDetail As String = ""
    Dim m_intJobTypeRefID As Integer = 0
    Dim m_strDataSource As String = ""
    ''' <summary>
    ''' Declared without As, so this is an Object field. ImportData compares it as text with the
    ''' single academic year found in Delta (ImportID 27) data.
    ''' </summary>
    Dim m_strDeltaValueAcademicYearID = ""
    Dim m_intDeltaValueWeekNum = 0
    ' Holds the default timeout to be used
    ' Since it is not currently specified in the jobs table.
    ' Default timeout is 20 minutes. If the timeout is less than 30 seconds, 30 seconds is used
    Dim m_defaultTimeoutSeconds As Integer = 0

    ' Holds a flag if any WinAuth Jobs are allowed.
    ' If disabled, any jobs marked with WinAuth = true will not execute
    Dim m_blnWinAuth As Boolean = False

    ''' <summary>
    ''' These instances are only read by ImportLib_InitialseAllrequiredVariables. ImportData
    ''' declares local instances with the same names.
    ''' </summary>
    Dim ImpSpecClass As New ImportSpecification
    Dim m_ImportLib_ImportSpec As List(Of List(Of String)) = Nothing
    Dim ImpSpecClassVA As New ImportSpecification
    Dim m_ImportLib_ImportSpecVA As List(Of List(Of String)) = Nothing
    Dim ImpSpecClassEM As New ImportSpecification
    Dim m_ImportLib_ImportSpecEM As List(Of List(Of String)) = Nothing

    ' Holds the default SQL Query timeout to be used if not defaulted
    Private Function GetDataSourceTimeout() As Integer
        Dim result As Integer = 0
        If m_intDataSourceTimeout > 0 Then
            result = m_intDataSourceTimeout
        ElseIf m_defaultTimeoutSeconds > 0 Then
            result = m_defaultTimeoutSeconds
        End If

        ' Order of precedence: the per-source timeout, then the job default, then 20 minutes, with
        ' 30 seconds as a floor. For example, (0, 0) gives 1200, (0, 10) gives 30, and (45, 600)
        ' gives 45.
        If result <= 0 Then
            result = 20 * 60
        ElseIf result < 30 Then
            result = 30
        End If
        Return result
    End Function

    ''' -----------------------------------------------------------------------------
    ''' Project	 : ValnoRa
    ''' Class	 : JobExecution
    ''' 
    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' A Job from the Job Table is executed. At which point Add/Updates then occur when appropriate
    ''' </summary>
    ''' <param name="JobID">An Integer variable containing the ID of the job to be processed.</param>
    ''' <param name="strConnectionString">An string containing the default database connection string.</param>
    ''' <returns>A String containing the success status of the method and if it failed, the reason for failure. </returns>
    ''' -----------------------------------------------------------------------------
    Public Function DoJob(ByVal JobID As Integer, ByVal strConnectionString As String, ByVal jobTimeoutSeconds As Integer, ByVal allowWinAuthJobs As Boolean) As String
        ' DoJob does not throw. Every outcome comes back as text. Failures start with "ERROR:"
        ' (the summarise loop below checks that prefix), and an unexpected exception returns its
        ' message followed by its stack trace.
        Dim strResultMessage As String = ""
        Try

            ' Initialise module variables
            m_intDataSourceTimeout = 0
            ' The per-source timeout is cleared just above. jobTimeoutSeconds therefore becomes
            ' the fallback GetDataSourceTimeout uses whenever no per-source timeout is set
            ' afterwards.
            m_defaultTimeoutSeconds = jobTimeoutSeconds

            m_strDBConnectionString = strConnectionString

            Dim strResult As String = ""

            'Get the type of job to do (Import or Execute)
            LoadJobType(JobID)
            Dim strAllowJobsToRun As String = "YES"
            ' Initialise a variable to hold the locale check status
            Dim blnLocaleOK As Boolean = True
            ' Perform locale check if Execution of jobs is allowed
            If strAllowJobsToRun = "YES" Then
                Try
                    ' Anything thrown while reading the culture or running the date check is
                    ' caught and counts as a failed locale check. The test date uses day 20, which
                    ' is above 12, so a day-first short date (20/01/2025) and a month-first one
                    ' (1/20/2025) always differ.
                    System.Globalization.CultureInfo.CurrentCulture.ToString()
                    ' Check for a valid Date Locale
                    blnLocaleOK = JobExecution.IsValidDate((New DateTime(2025, 1, 20)).ToString("d"))
                Catch ex As Exception
                    blnLocaleOK = False
                End Try
            End If

            If Not blnLocaleOK Then
                strResult = "ERROR: date locale must be UK format (for the account running the ImportService)"
            Else

                ' Job types are matched case-insensitively. A type that matches none of the cases
                ' leaves strResult empty, so DoJob returns an empty string with no "ERROR:"
                ' prefix.
                Select Case m_strJobType.ToUpper
                    Case "EXECUTE"
                        ' Job Type is Execute
                        If String.IsNullOrEmpty(m_strJobDetail) Then
                            ' The StoredProcedure Name is not provided.
                            strResult = "ERROR: StoredProcedure Name is missing (from Job.JobDetail column)"
                        Else
                            ' Run the Stored Procedure
                            strResult = ExecuteStoredProcedure(m_strJobDetail)
                        End If

                    Case "IMPORT"
                        ' Allow slow queries up to 30 seconds; 
                        ' This is the default value, but no jobs were currently
                        ' overriding with a different value
                        Dim JobTimeout As Integer = 30
                        ' Job Type is import
                        ' so we need to load the connection string for the data source
                        LoadConnectionSourceDetails(m_strJobType, JobTimeout)
                        ' Jobs marked for WinAuth only run when WinAuth jobs are allowed
                        Dim allowJob As Boolean = False
                        ' A job is refused only when it is marked WinAuth and the caller passed
                        ' allowWinAuthJobs = False. Every other combination runs the import.
                        If m_blnWinAuth Then
                            If allowWinAuthJobs Then
                                allowJob = True
                            Else
                                allowJob = False
                            End If
                        Else
                            allowJob = True
                        End If

                        If allowJob Then
                            ' For import jobs the job's reference ID is used as the ImportID, so
                            ' it must be one of the IDs handled in ImportData.
                            strResult = ImportData(m_intJobTypeRefID, m_strDataSource)
                        Else
                            strResult = String.Format("ERROR: Job (ID={0}) has Import.WinAuth=1 which is Not Allowed", JobID)
                        End If

                    Case "SQLTASK", "SQL TASK"

                        ' An SQL task reference ID other than 1 to 4 also leaves strResult empty.
                        Select Case m_intJobTypeRefID

                            Case 1 ' Re-Index Database

                                strResult = ReIndexDatabase()

                            Case 2 ' Summarise VA Data
                                ' GetDistinctListofImportedAcademicYears returns list of Years for which there is a Student, QOE or Enrolment import to site
                                If GetDistinctListofImportedAcademicYears.Count > 0 Then
                                    ' GetDistinctListofImportedAcademicYears is called again here;
                                    ' this second list is the one iterated. Each year's result
                                    ' replaces the last one. The loop stops at the first result
                                    ' that starts with "ERROR:" (any case), otherwise only the
                                    ' final year's message is returned.
                                    For Each strAcademicYrID In GetDistinctListofImportedAcademicYears()
                                        strResult = SummariseEstActVA(strAcademicYrID)
                                        If strResult.StartsWith("ERROR:", StringComparison.OrdinalIgnoreCase) Then Exit For
                                    Next
                                Else
                                    strResult = "ERROR:Cannot Summarise Data until a Student, Enrolment or QOE Import has been successful."
                                End If

                            Case 3 ' Summarise EM Data

                                strResult = SummariseEMData()

                            Case 4 ' Delta Summarisation

                                strResult = GetValue_AcYrWeekNum()
                                ' SummariseDelta runs even if the first call returned an error.
                                ' Its text is appended after GetValue_AcYrWeekNum's.
                                strResult = strResult + SummariseDelta()

                        End Select

                End Select
            End If

            strResultMessage = strResult

        Catch ex As Exception
            ' If the function fails, return the error
            strResultMessage = "ERROR:" + ex.Message + vbCrLf + ex.StackTrace
        End Try

        Return strResultMessage

    End Function

    ''' -----------------------------------------------------------------------------
    ''' Project	 : ValnoRa
    ''' Class	 : JobExecution
    ''' 
    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Initialises the module variables needed for a specific import
    ''' </summary>
    ''' <param name="ImportID">An Integer variable containing the ID of the Import table.</param>
    ''' <param name="strConnectionString">An string containing the default database connection string.</param>
    ''' <returns>True if the variables were initialised, otherwise False.</returns>
    ''' -----------------------------------------------------------------------------
    Public Function ImportLib_InitialseAllrequiredVariables(ByVal ImportID As Integer, ByVal strConnectionString As String) As Boolean
        ' Fills the same module fields ImportData derives for itself. The ImportID cases here
        ' mirror ImportData's Select, so an import ID added to one needs adding to the other.
        Try
            m_intJobTypeRefID = ImportID
            m_strDBConnectionString = strConnectionString

            ' Allow slow queries up to 30 seconds; 
            ' This is the default value, but no jobs were currently
            ' overriding with a different value
            Dim JobTimeout As Integer = 30
            LoadConnectionSourceDetails("ALLVARIABLES", JobTimeout)

            ' The spec fields are cleared first. An ImportID not listed leaves them Nothing, so
            ' Count below throws and the function returns False.
            m_ImportLib_ImportSpec = Nothing
            m_ImportLib_ImportSpecVA = Nothing
            m_ImportLib_ImportSpecEM = Nothing
            Select Case ImportID
                Case 21 ' Combined Student Import
                    m_ImportLib_ImportSpec = ImpSpecClass.StudentCombinedImportColumnList
                    m_ImportLib_ImportSpecVA = ImpSpecClassVA.StudentImportColumnList
                    m_ImportLib_ImportSpecEM = ImpSpecClassEM.EngMatStudentImportColumnList
                    m_ImportLib_VAImportID = 1
                    m_ImportLib_EMImportID = 9
                Case 22 'Combined Enrolment Import
                    m_ImportLib_ImportSpec = ImpSpecClassVA.EnrolmentCombinedImportColumnList
                    m_ImportLib_ImportSpecVA = ImpSpecClassVA.EnrolmentImportColumnList
                    m_ImportLib_ImportSpecEM = ImpSpecClassEM.EngMatEnrolmentImportColumnList
                    m_ImportLib_VAImportID = 2
                    m_ImportLib_EMImportID = 10
                Case 23 'Combined QOE Import
                    m_ImportLib_ImportSpec = ImpSpecClass.QOECombinedImportColumnList
                    m_ImportLib_ImportSpecVA = ImpSpecClassVA.QOEImportColumnList
                    m_ImportLib_ImportSpecEM = ImpSpecClassEM.EngMatQOEImportColumnList
                    m_ImportLib_VAImportID = 3
                    m_ImportLib_EMImportID = 11
                Case 4 'VA only import. No EM import
                    m_ImportLib_ImportSpec = ImpSpecClass.CourseImportColumnList
                    m_ImportLib_ImportSpecVA = ImpSpecClassVA.CourseImportColumnList
                    m_ImportLib_VAImportID = 4
                    m_ImportLib_EMImportID = 4
                Case 14 'VA only import. No EM import
                    m_ImportLib_ImportSpec = ImpSpecClass.QOEPointsImportColumnList
                    m_ImportLib_ImportSpecVA = ImpSpecClassVA.QOEPointsImportColumnList
                    m_ImportLib_VAImportID = 14
                    m_ImportLib_EMImportID = 14
                Case 15 'VA only import. No EM import
                    m_ImportLib_ImportSpec = ImpSpecClass.StaffUserImportColumnList
                    m_ImportLib_ImportSpecVA = ImpSpecClassVA.StaffUserImportColumnList
                    m_ImportLib_VAImportID = 15
                    m_ImportLib_EMImportID = 15
                Case 16 'VA only import. No EM import
                    m_ImportLib_ImportSpec = ImpSpecClass.StudentUserImportColumnList
                    m_ImportLib_ImportSpecVA = ImpSpecClassVA.StudentUserImportColumnList
                    m_ImportLib_VAImportID = 16
                    m_ImportLib_EMImportID = 16
                Case 24 ' In Year Grade Combined
                    m_ImportLib_ImportSpec = ImpSpecClass.InYearGradeImportColumnList
                    m_ImportLib_ImportSpecVA = ImpSpecClassVA.InYearGradeImportColumnList
                    m_ImportLib_ImportSpecEM = ImpSpecClassEM.InYearGradeImportColumnList
                    m_ImportLib_VAImportID = 6
                    m_ImportLib_EMImportID = 12
                Case 25 ' Staff Teaching Group Combined
                    m_ImportLib_ImportSpec = ImpSpecClass.StaffTeachingGroupImportColumnList
                    m_ImportLib_ImportSpecVA = ImpSpecClassVA.StaffTeachingGroupImportColumnList
                    m_ImportLib_ImportSpecEM = ImpSpecClassEM.EngMatStaffTeachingGroupImportColumnList
                    m_ImportLib_VAImportID = 17
                    m_ImportLib_EMImportID = 18
                Case 26 ' Personal Target Grade Combined
                    m_ImportLib_ImportSpec = ImpSpecClass.PersonalTargetGradeImportColumnList
                    m_ImportLib_ImportSpecVA = ImpSpecClassVA.PersonalTargetGradeImportColumnList
                    m_ImportLib_ImportSpecEM = ImpSpecClassEM.EngMatPersonalTargetGradeImportColumnList
                    m_ImportLib_VAImportID = 19
                    m_ImportLib_EMImportID = 20
                Case 27 'VA only import. No EM import
                    m_ImportLib_ImportSpec = ImpSpecClass.DeltaStudentValueImportColumnList
                    m_ImportLib_ImportSpecVA = ImpSpecClass.DeltaStudentValueImportColumnList
                    m_ImportLib_ImportSpecEM = ImpSpecClass.DeltaStudentValueImportColumnList
                    m_ImportLib_VAImportID = 27
                    m_ImportLib_EMImportID = 27
                Case 28 'Delta Enrolment Information 
                    m_ImportLib_ImportSpec = ImpSpecClass.DeltaEnrolmentInformationImportColumnList
                    m_ImportLib_ImportSpecVA = ImpSpecClass.DeltaEnrolmentInformationImportColumnList
                    m_ImportLib_ImportSpecEM = ImpSpecClass.DeltaEnrolmentInformationImportColumnList
                    m_ImportLib_VAImportID = 28
                    m_ImportLib_EMImportID = 28
                Case 29 'Delta Student Intervention
                    m_ImportLib_ImportSpec = ImpSpecClass.DeltaStudentInterventionImportColumnList
                    m_ImportLib_ImportSpecVA = ImpSpecClass.DeltaStudentInterventionImportColumnList
                    m_ImportLib_ImportSpecEM = ImpSpecClass.DeltaStudentInterventionImportColumnList
                    m_ImportLib_VAImportID = 29
                    m_ImportLib_EMImportID = 29
                Case 30 'StudentInformationFlag Import.
                    m_ImportLib_ImportSpec = ImpSpecClass.DeltaStudentInformationFlagImportColumnList
                    m_ImportLib_ImportSpecVA = ImpSpecClass.DeltaStudentInformationFlagImportColumnList
                    m_ImportLib_ImportSpecEM = ImpSpecClass.DeltaStudentInformationFlagImportColumnList
                    m_ImportLib_VAImportID = 30
                    m_ImportLib_EMImportID = 30
                Case 34 'Student Attendance By Register
                    m_ImportLib_ImportSpec = ImpSpecClass.StudentAttendanceByRegisterImportColumnList
                    m_ImportLib_ImportSpecVA = ImpSpecClass.StudentAttendanceByRegisterImportColumnList
                    m_ImportLib_VAImportID = 34
                    m_ImportLib_EMImportID = 34
                Case 35 'Student Attendance By Course Code
                    m_ImportLib_ImportSpec = ImpSpecClass.StudentAttendanceByCourseCodeImportColumnList
                    m_ImportLib_ImportSpecVA = ImpSpecClass.StudentAttendanceByCourseCodeImportColumnList
                    m_ImportLib_VAImportID = 35
                    m_ImportLib_EMImportID = 35
                Case 36 'Student Image
                    m_ImportLib_ImportSpec = ImpSpecClass.StudentImageImportColumnList
                    m_ImportLib_ImportSpecVA = ImpSpecClass.StudentImageImportColumnList
                    m_ImportLib_VAImportID = 36
                    m_ImportLib_EMImportID = 36
            End Select

            ' The source must have one column fewer than the spec has entries. For example, a spec
            ' of 12 entries gives 11, and CheckNumColumnsSQL reports a mismatch unless the view
            ' has exactly 11 columns.
            m_ImportLib_ColumnCount = m_ImportLib_ImportSpec.Count - 1

        Catch ex As Exception
            ' Any exception, including from LoadConnectionSourceDetails, is reduced to False with
            ' no message.
            Return False
        End Try

        Return True

    End Function

    ''' -----------------------------------------------------------------------------
    ''' Project	 : ValnoRa
    ''' Class	 : JobExecution
    ''' 
    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Checks the number of columns in the SQL datasource of the initialised import
    ''' </summary>
    ''' <returns>A DataTable listing the expected versus actual columns (no rows when they match).</returns>
    ''' -----------------------------------------------------------------------------
    Public Function ImportLib_CheckNumColumnsSQL() As DataTable
        ' Reads only module fields, so ImportLib_InitialseAllrequiredVariables must have returned
        ' True first.
        Return CheckNumColumnsSQL(m_strDBConnectionStringSource, m_strDataSource, m_ImportLib_ColumnCount)
    End Function

    ''' -----------------------------------------------------------------------------
    ''' Project	 : ValnoRa
    ''' Class	 : JobExecution
    ''' 
    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Checks whether an In Year Point covers the current date
    ''' </summary>
    ''' <returns>True if an In Year Point is available, otherwise False.</returns>
    ''' -----------------------------------------------------------------------------
    Public Function ImportLib_CheckInYearPointExists() As Boolean
        Dim strSQLstring As String
        Dim intInYearPointStatus As Integer
        Dim blnInYearPointAvailable As Boolean
        ' GetDate() is rounded to the nearest minute by the smalldatetime cast. BETWEEN includes
        ' both DateFrom and DateTo. When several points cover the moment, the highest InYearPoint
        ' wins.
        strSQLstring = "SELECT TOP(1) InYearPoint FROM ImportInYearPoint WHERE cast(GetDate() as smalldatetime) BETWEEN DateFrom and DateTo ORDER BY InYearPoint DESC"
        intInYearPointStatus = GetSingleSQLIntegerValue(strSQLstring)

        ' Zero is taken to mean no point, so an InYearPoint stored as 0 also reads as unavailable.
        If intInYearPointStatus = 0 Then
            blnInYearPointAvailable = False
        Else
            blnInYearPointAvailable = True
        End If
        Return blnInYearPointAvailable
    End Function

    ''' -----------------------------------------------------------------------------
    ''' Project	 : ValnoRa
    ''' Class	 : ImportData
    ''' 
    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' A specific import task is executed. At which point Add/Updates then occur when appropriate
    ''' </summary>
    ''' <param name="ImportID">An Integer variable containing the ID of the Import table.</param>
    ''' <param name="strDataSource">An string containing the View/Custom table that the data comes from.</param>
    ''' <returns>A String containing the success status of the method and if it failed, the reason for failure. </returns>
    ''' -----------------------------------------------------------------------------
    Private Function ImportData(ByVal ImportID As Integer, ByVal strDataSource As String) As String
        Dim strResult As String = ""

        Try

            ' Number of Columns on Import
            Dim ImpSpecClass As New ImportSpecification
            Dim ColSpecClassList As List(Of List(Of String)) = Nothing ' timetabler extract column mapping
            Dim ImpSpecClassVA As New ImportSpecification
            Dim ColSpecClassList_VA As List(Of List(Of String)) = Nothing ' timetabler extract column mapping
            Dim ImpSpecClassEM As New ImportSpecification
            Dim ColSpecClassList_EM As List(Of List(Of String)) = Nothing ' timetabler extract column mapping
            Dim intImportID_VA As Integer
            Dim intImportID_EM As Integer
            ' Combined imports (21 to 26) get different VA and EM IDs, for example 21 gives VA 1
            ' and EM 9. Every other ID uses the same value for both, and that equality is what
            ' skips the split and all EM steps below.
            Select Case ImportID
                Case 21 ' Combined Student Import
                    ColSpecClassList = ImpSpecClass.StudentCombinedImportColumnList
                    ColSpecClassList_VA = ImpSpecClassVA.StudentImportColumnList
                    ColSpecClassList_EM = ImpSpecClassEM.EngMatStudentImportColumnList
                    intImportID_VA = 1
                    intImportID_EM = 9
                Case 22 'Combined Enrolment Import
                    ColSpecClassList = ImpSpecClassVA.EnrolmentCombinedImportColumnList
                    ColSpecClassList_VA = ImpSpecClassVA.EnrolmentImportColumnList
                    ColSpecClassList_EM = ImpSpecClassEM.EngMatEnrolmentImportColumnList
                    intImportID_VA = 2
                    intImportID_EM = 10
                Case 23 'Combined QOE Import
                    ColSpecClassList = ImpSpecClass.QOECombinedImportColumnList
                    ColSpecClassList_VA = ImpSpecClassVA.QOEImportColumnList
                    ColSpecClassList_EM = ImpSpecClassEM.EngMatQOEImportColumnList
                    intImportID_VA = 3
                    intImportID_EM = 11
                Case 4 'VA only import. No EM import
                    ColSpecClassList = ImpSpecClass.CourseImportColumnList
                    ColSpecClassList_VA = ImpSpecClassVA.CourseImportColumnList
                    intImportID_VA = 4
                    intImportID_EM = 4
                Case 14 'VA only import. No EM import
                    ColSpecClassList = ImpSpecClass.QOEPointsImportColumnList
                    ColSpecClassList_VA = ImpSpecClassVA.QOEPointsImportColumnList
                    intImportID_VA = 14
                    intImportID_EM = 14
                Case 15 'VA only import. No EM import
                    ColSpecClassList = ImpSpecClass.StaffUserImportColumnList
                    ColSpecClassList_VA = ImpSpecClassVA.StaffUserImportColumnList
                    intImportID_VA = 15
                    intImportID_EM = 15
                Case 16 'VA only import. No EM import
                    ColSpecClassList = ImpSpecClass.StudentUserImportColumnList
                    ColSpecClassList_VA = ImpSpecClassVA.StudentUserImportColumnList
                    intImportID_VA = 16
                    intImportID_EM = 16
                Case 24 ' In Year Grade Combined
                    ColSpecClassList = ImpSpecClass.InYearGradeImportColumnList
                    ColSpecClassList_VA = ImpSpecClassVA.InYearGradeImportColumnList
                    ColSpecClassList_EM = ImpSpecClassEM.InYearGradeImportColumnList
                    intImportID_VA = 6
                    intImportID_EM = 12
                Case 25 ' Staff Teaching Group Combined
                    ColSpecClassList = ImpSpecClass.StaffTeachingGroupImportColumnList
                    ColSpecClassList_VA = ImpSpecClassVA.StaffTeachingGroupImportColumnList
                    ColSpecClassList_EM = ImpSpecClassEM.EngMatStaffTeachingGroupImportColumnList
                    intImportID_VA = 17
                    intImportID_EM = 18
                Case 26 ' Personal Target Grade Combined
                    ColSpecClassList = ImpSpecClass.PersonalTargetGradeImportColumnList
                    ColSpecClassList_VA = ImpSpecClassVA.PersonalTargetGradeImportColumnList
                    ColSpecClassList_EM = ImpSpecClassEM.EngMatPersonalTargetGradeImportColumnList
                    intImportID_VA = 19
                    intImportID_EM = 20
                Case 27 'VA only import. No EM import
                    ColSpecClassList = ImpSpecClass.DeltaStudentValueImportColumnList
                    ColSpecClassList_VA = ImpSpecClass.DeltaStudentValueImportColumnList
                    ColSpecClassList_EM = ImpSpecClass.DeltaStudentValueImportColumnList
                    intImportID_VA = 27
                    intImportID_EM = 27
                Case 28 'Delta Enrolment Information 
                    ColSpecClassList = ImpSpecClass.DeltaEnrolmentInformationImportColumnList
                    ColSpecClassList_VA = ImpSpecClass.DeltaEnrolmentInformationImportColumnList
                    ColSpecClassList_EM = ImpSpecClass.DeltaEnrolmentInformationImportColumnList
                    intImportID_VA = 28
                    intImportID_EM = 28
                Case 29 'Delta Student Intervention
                    ColSpecClassList = ImpSpecClass.DeltaStudentInterventionImportColumnList
                    ColSpecClassList_VA = ImpSpecClass.DeltaStudentInterventionImportColumnList
                    ColSpecClassList_EM = ImpSpecClass.DeltaStudentInterventionImportColumnList
                    intImportID_VA = 29
                    intImportID_EM = 29
                Case 30 'StudentInformationFlag Import.
                    ColSpecClassList = ImpSpecClass.DeltaStudentInformationFlagImportColumnList
                    ColSpecClassList_VA = ImpSpecClass.DeltaStudentInformationFlagImportColumnList
                    ColSpecClassList_EM = ImpSpecClass.DeltaStudentInformationFlagImportColumnList
                    intImportID_VA = 30
                    intImportID_EM = 30
                Case 34 'Student Attendance By Register
                    ColSpecClassList = ImpSpecClass.StudentAttendanceByRegisterImportColumnList
                    ColSpecClassList_VA = ImpSpecClass.StudentAttendanceByRegisterImportColumnList
                    ColSpecClassList_EM = ImpSpecClass.StudentAttendanceByRegisterImportColumnList
                    intImportID_VA = 34
                    intImportID_EM = 34
                Case 35 'Student Attendance By Course Code
                    ColSpecClassList = ImpSpecClass.StudentAttendanceByCourseCodeImportColumnList
                    ColSpecClassList_VA = ImpSpecClass.StudentAttendanceByCourseCodeImportColumnList
                    ColSpecClassList_EM = ImpSpecClass.StudentAttendanceByCourseCodeImportColumnList
                    intImportID_VA = 35
                    intImportID_EM = 35
                Case 36 'Student Image
                    ColSpecClassList = ImpSpecClass.StudentImageImportColumnList
                    ColSpecClassList_VA = ImpSpecClass.StudentImageImportColumnList
                    ColSpecClassList_EM = ImpSpecClass.StudentImageImportColumnList
                    intImportID_VA = 36
                    intImportID_EM = 36
            End Select

            ' An ImportID not listed above leaves ColSpecClassList as Nothing, so Count throws and
            ' the outer Catch returns "ERROR:" with the exception message. As in
            ' ImportLib_InitialseAllrequiredVariables, the expected column count is the spec count
            ' less one.
            Dim intColumnCount As Integer = ColSpecClassList.Count - 1

            Dim dt As DataTable = Nothing
            ' Source names are compared case-sensitively. Only "SQL" and "CSV" are read; anything
            ' else is an error and dt stays Nothing.
            If m_strImportSource = "SQL" Then
                dt = CheckNumColumnsSQL(m_strDBConnectionStringSource, strDataSource, intColumnCount)
            ElseIf m_strImportSource = "CSV" Then
                If File.Exists(m_strCSVFilePathandName) Then
                    dt = CheckNumColumnsCSV(m_strCSVFilePathandName, intColumnCount)
                Else ' Path or FileName is Malformed (and is also an Error
                    strResult = "ERROR: Invalid Path / FileName (" + m_strImportSource + ") for ImportID=" + ImportID.ToString
                End If
            Else
                ' Import Source is unknown (and is also an Error
                strResult = "ERROR: Invalid ImportSource (" + m_strImportSource + ") for ImportID=" + ImportID.ToString
            End If

            ' A row in the DataTable lists the columns expected versus actual
            If dt IsNot Nothing Then
                ' Any row means the column count did not match. An empty table means it did.
                If dt.Rows.Count > 0 Then
                    ' Item(2) is ActualColumns, stored as text. "0" is what CheckNumColumnsSQL
                    ' reports when the view or table does not exist or has no columns. Both errors
                    ' are appended in that case.
                    If dt.Rows(0).Item(2).ToString = "0" Then ' No rows or no columns in data
                        strResult = strResult + "ERROR: The datasource either has no records or does not exist."
                    End If
                    strResult = strResult + "ERROR: Incorrect number of columns."
                Else
                    strResult = strResult + "Import Source Column Count Correct." + vbNewLine

                    Dim dtSource As DataTable = Nothing
                    ' dtSource is kept exactly as read. _importTable gets a Copy with its own rows
                    ' just after this, so changes made through _importTable do not reach dtSource.
                    ' IdentifyDataFieldErrors and IdentifyGroupsWithMultipleCourses below still
                    ' read dtSource, while the duplicate checks read _importTable.
                    If m_strImportSource = "SQL" Then
                        dtSource = ReadSQLDataSource(m_strDBConnectionStringSource, strDataSource, ColSpecClassList, ImportID)
                    ElseIf m_strImportSource = "CSV" Then
                        dtSource = ReadCSVFile(m_strCSVFilePathandName, ColSpecClassList)
                    End If

                    _importTable = dtSource.Copy
                    strResult = strResult + "Datasource data has been read into memory." + vbNewLine

                    ' Test that the datasource datatypes & datalengths are correct and
                    ' Validate for the data being a valid format and length
                    Dim dtDataFieldErrors As DataTable = IdentifyDataFieldErrors(dtSource, ColSpecClassList)

                    If dtDataFieldErrors.Rows.Count > 0 Then
                        ' Summarise the first 5 data errors
                        Dim strFieldErrorSummary As String = ""
                        Dim intErrorCount As Integer = 0
                        Try
                            If dtDataFieldErrors.Rows.Count > 0 Then
                                For Each drErrorRow As DataRow In dtDataFieldErrors.Rows

                                    ' Only the first 5 error rows are summarised, leaving out
                                    ' column 0 of each, but intErrorCount counts every row. Trim
                                    ' then TrimEnd removes the trailing ", ". For example, a row
                                    ' of (7, "DOB", "bad date") becomes "DOB, bad date".
                                    If intErrorCount < 5 Then
                                        For iColNum As Integer = 1 To drErrorRow.ItemArray.Count - 1
                                            strFieldErrorSummary += drErrorRow.ItemArray(iColNum).ToString + ", "
                                        Next iColNum
                                        If strFieldErrorSummary.Length > 1 Then
                                            strFieldErrorSummary = strFieldErrorSummary.Trim
                                            strFieldErrorSummary = strFieldErrorSummary.TrimEnd(","c)
                                        End If

                                        strFieldErrorSummary += vbCrLf
                                    End If
                                    intErrorCount = intErrorCount + 1
                                Next
                            End If
                        Catch ex As Exception
                            strFieldErrorSummary = ""
                        End Try
                        ' This replaces strResult, so earlier progress lines are dropped. If
                        ' building the summary throws, only the count is reported.
                        strResult = String.Format("ERROR: {0} Errors in data fields: ", intErrorCount) + vbCrLf + strFieldErrorSummary
                    Else
                        strResult = strResult + "Field Datatype and datalength checks passed." + vbNewLine

                        RemoveTimeFromDate(ColSpecClassList)
                        strResult = strResult + "Date fields checked OK." + vbNewLine

                        ' Replace any empty strings with Nulls
                        ReplaceEmptyStringWithNulls(ColSpecClassList)
                        strResult = strResult + "Empty Strings replaced with Null values." + vbNewLine

                        ' Trim strings
                        TrimStrings(ColSpecClassList)
                        strResult = strResult + "String fields trimmed OK." + vbNewLine

                        ' Replace any Boolean values
                        ReplaceBooleanValues(ColSpecClassList)
                        strResult = strResult + "Boolean Values checked." + vbNewLine

                        ' Replace null course codes with 'na'
                        If ImportID = 2 Or ImportID = 10 Or ImportID = 22 Or ImportID = 28 Or ImportID = 29 Then
                            ReplaceNullCourseCodeWithna(ColSpecClassList)

                            ' Replace Null CompletionID with 1
                            ReplaceNullCompletionIDWith1(ColSpecClassList)

                        End If

                        If ImportID = 27 Then 'Delta import
                            ' To load the table we need to set the Academic Year and Week Num to be used in the queries that build it
                            Dim AcademicYrList As List(Of String)
                            Dim strAcademicYr As String
                            AcademicYrList = GetEnrolmentAcademicYears()
                            strAcademicYr = GetValue_AcYrWeekNum()

                            ' Exit Try skips all remaining steps and returns strResult as set
                            ' here. An empty list makes Item(0) below throw, which the outer Catch
                            ' reports.
                            If AcademicYrList.Count > 1 Then
                                strResult = "ERROR: Data in the Student Values import must be for a single Academic Year." + vbNewLine
                                Exit Try
                            End If

                            ' GetValue_AcYrWeekNum is called before this comparison, which reads
                            ' m_strDeltaValueAcademicYearID.
                            If AcademicYrList.Item(0).ToString <> m_strDeltaValueAcademicYearID Then
                                strResult = "ERROR: The Academic Year in the Import data does not match the Academic Year selected for the Student Values Import." + vbNewLine
                                Exit Try
                            End If

                        End If

                        ' Identify any groups that belong to multiple courses. Removing them will result in the removal of Enrolments data for the Group
                        ' If this occurs, an warning is raised so allowing the Import to continue brings in the maximum possible data into OneGrade+
                        Dim dtMulipleCourseGroupErrors As DataTable = New DataTable()
                        If ImportID = 22 Then
                            dtMulipleCourseGroupErrors = IdentifyGroupsWithMultipleCourses(dtSource)
                        End If

                        If (dtMulipleCourseGroupErrors.Rows.Count > 0 And ImportID = 22) Then
                            ' A warning does not stop the import. It replaces strResult, so
                            ' earlier progress lines are dropped.
                            strResult = "WARNING: Groups belong to multiple courses.  A Group Code must only belong to a single Course." + vbNewLine
                            Dim strMulipleCourseGroupMessge As String = ""
                            Dim intErrorCount = 0

                            For Each drErrorRow As DataRow In dtMulipleCourseGroupErrors.Rows
                                If Not (drErrorRow("AcademicYearID") Is Nothing) And Not (drErrorRow("CourseCode") Is Nothing) And Not (drErrorRow("TeachingGroupCode") Is Nothing) Then
                                    strMulipleCourseGroupMessge += drErrorRow("AcademicYearID").ToString + ", Course: " + drErrorRow("CourseCode").ToString + ", Group: " + drErrorRow("TeachingGroupCode").ToString + vbNewLine
                                End If
                                intErrorCount += 1

                                ' The count is raised after each row is appended, so listing stops
                                ' after the 20th row.
                                If intErrorCount >= 20 And dtMulipleCourseGroupErrors.Rows.Count > 20 Then
                                    strMulipleCourseGroupMessge += "(Only showing the first 20 - " + dtMulipleCourseGroupErrors.Rows.Count.ToString + " in total.)" + vbNewLine
                                    Exit For
                                End If
                            Next

                            strResult = strResult + strMulipleCourseGroupMessge
                            strResult = strResult + "Import will continue, but some affected enrolments will not show in OneGradePlus." + vbNewLine
                        End If

                        If intImportID_EM <> intImportID_VA Then
                            ' split up student data where needed
                            Split_Combined_Import_into_VA_EM(ImportID)
                        End If

                        ' The split, when it runs, happens before both duplicate checks, which
                        ' read _importTable and _emImportData.
                        Dim dtDuplicateStudents As DataTable = GetTableDuplicates(_importTable, intImportID_VA)
                        Dim blnHasDeduplicationError As Boolean = False
                        If dtDuplicateStudents.Rows.Count > 0 Then
                            strResult = strResult + "(VA) Duplicate Data identified." + vbNewLine
                            ' We need to remove dupes only if the linked StudentLoginID was unique
                            ' Otherwise we have data that has already been dupe'd somewhere in a
                            ' non-standardised way which should be reported as an error.
                            blnHasDeduplicationError = True
                            ' The error flag stays set unless DeDuplicateImportData returns True.
                            ' A set flag on either VA or EM blocks every load step below.
                            If (DeDuplicateImportData(dtDuplicateStudents, intImportID_VA) = True) Then
                                blnHasDeduplicationError = False
                                strResult = strResult + "(VA) Data has been de-duplicated." + vbNewLine
                            End If
                        End If

                        'De duplicate the EM Data: Same routine but ResultID used to identify dupes. LoginID will always differ between three datasets
                        Dim dtEMDuplicateStudents As DataTable
                        Dim blnHasEMDeduplicationError As Boolean = False
                        ' Only combined imports have separate EM data to de-duplicate.
                        If Not (intImportID_EM = intImportID_VA) Then
                            dtEMDuplicateStudents = GetEMTableDuplicates(_emImportData, intImportID_EM)
                            If dtEMDuplicateStudents.Rows.Count > 0 Then
                                strResult = strResult + "EM Duplicate Data identified." + vbNewLine
                                blnHasEMDeduplicationError = True
                                If (DeDuplicateEMImportData(dtEMDuplicateStudents, intImportID_EM) = True) Then
                                    blnHasEMDeduplicationError = False
                                    strResult = strResult + "EM Data has been de-duplicated." + vbNewLine
                                End If
                            End If
                        End If

                        'If there are no dupes, transfer data into strongly typed tables
                        If blnHasDeduplicationError = False And blnHasEMDeduplicationError = False Then
                            ' Transfers and SQL copies run VA first, then EM for combined imports
                            ' only.
                            TransferImportDataToStronglyTypedTable(ColSpecClassList_VA, intImportID_VA)
                            If Not intImportID_EM = intImportID_VA Then
                                TransferEMImportDataToStronglyTypedTable(ColSpecClassList_EM, intImportID_EM)
                            End If
                            strResult = strResult + "Data transferred to Strongly Typed table in memory." + vbNewLine

                            ' On this path strResult already begins with "Import Source Column
                            ' Count Correct.". Error text returned by
                            ' CopyVerifiedImportDatatoTempTable is therefore put first and the
                            ' remaining steps are skipped.
                            Dim strCopyResult As String = CopyVerifiedImportDatatoTempTable(m_strImportSource, m_strImportDetails, "administrator", intImportID_VA)
                            If strCopyResult.StartsWith("ERROR", StringComparison.OrdinalIgnoreCase) Then
                                strResult = strCopyResult + vbNewLine + strResult
                                Exit Try
                            End If
                            strResult = strResult + strCopyResult
                            strResult = strResult + "(VA) Data transferred into SQL table(s)." + vbNewLine

                            If Not intImportID_EM = intImportID_VA Then
                                strCopyResult = CopyVerifiedImportDatatoTempTable(m_strImportSource, m_strImportDetails, "administrator", intImportID_EM)
                                If strCopyResult.StartsWith("ERROR", StringComparison.OrdinalIgnoreCase) Then
                                    strResult = strCopyResult + vbNewLine + strResult
                                    Exit Try
                                End If
                                strResult = strResult + strCopyResult
                                strResult = strResult + "EM Data transferred into SQL table(s)." + vbNewLine
                            End If

                            'Update the ImportTable with Last AcYrIDs
                            UpdateImportTableWithLastImportedAcYrIDs(intImportID_VA, intImportID_EM)
                            strResult = strResult + "Import table updated with LastUpdatedAcYrIDs" + vbNewLine

                            Dim strResultCheck As String

                            If ImportID = 21 Or ImportID = 22 Or ImportID = 25 Then
                                ' Populate OneGradePlus tables with latest incoming data
                                strResultCheck = P_PopulateOGPforLatestAcademicYears()
                                ' An empty string from the procedure means success. Any other text
                                ' is appended as returned and does not stop the steps after it.
                                If Len(strResultCheck) = 0 Then
                                    strResult = strResult + "OGP tables populated" + vbNewLine
                                Else
                                    strResult = strResult + strResultCheck + vbNewLine
                                End If
                            End If

                            If ImportID = 27 Then 'Delta import
                                strResultCheck = P_SummariseDelta()
                                If Len(strResultCheck) = 0 Then
                                    strResult = strResult + "Delta Summarised" + vbNewLine
                                Else
                                    strResult = strResult + strResultCheck + vbNewLine
                                End If

                            End If

                        Else
                            strResult = "ERROR: Data could not be de-duplicated." + vbNewLine + strResult
                        End If
                    End If
                End If

            End If

        Catch ex As Exception
            ' The error is put first so callers checking for an "ERROR:" prefix see it, followed
            ' by the progress reached before the failure.
            strResult = "ERROR:" + ex.Message + vbNewLine + strResult
        End Try

        Return strResult

    End Function

    ''' <summary>
    ''' This Function checks the number of Data Columns in a Datasource
    ''' </summary>
    ''' <param name="strConnectionString" >The Database Connection string for the datasource ATS database.</param>
    ''' <param name="strDataSource" >The datasource view/customtable name.</param>
    ''' <param name="NumCols" >The expected number of columns.</param>
    ''' <returns>A DataTable listing the expected versus actual columns (no rows when they match)</returns>
    ''' -----------------------------------------------------------------------------
    Private Function CheckNumColumnsSQL(ByVal strConnectionString As String, ByVal strDataSource As String, ByVal NumCols As Integer) As DataTable
        Dim dtReturnTable As DataTable = Nothing

        ' Create SQL Connector
        Dim result As New DataTable()
        Dim numColumns As Integer = 0 ' initialise to 0 for Excel
        Try
            ' The object name is passed as a parameter and resolved by OBJECT_ID in the source
            ' connection's database, so one-, two- or three-part names work. A name that does not
            ' resolve gives NULL, which matches no rows, so the count is 0 rather than an error.
            Using sourceConnection As New SqlClient.SqlConnection(strConnectionString)

                ' read data from source into DataTable
                Using command As New SqlClient.SqlCommand("SELECT COUNT(*) FROM sys.columns WHERE OBJECT_ID = OBJECT_ID(@DataSource) ", sourceConnection)
                    command.CommandType = CommandType.Text
                    command.CommandTimeout = GetDataSourceTimeout()
                    command.Parameters.AddWithValue("@DataSource", strDataSource)
                    Using dataAdapter As New SqlClient.SqlDataAdapter(command)
                        Using result
                            dataAdapter.Fill(result)
                        End Using
                    End Using
                End Using
            End Using

            ' COUNT(*) returns one row. Anything other than a number there is treated as 0
            ' columns.
            If result.Rows.Count > 0 Then
                'Look for null value (perhaps a missing table) and only check 
                ' that it is a computable datatype before passing results'
                If String.IsNullOrWhiteSpace(result.Rows(0).ItemArray(0).ToString) Then
                    numColumns = 0
                ElseIf IsNumeric(result.Rows(0).ItemArray(0)) Then
                    numColumns = CInt(result.Rows(0).ItemArray(0))
                Else
                    numColumns = 0
                End If
            Else
                numColumns = 0
            End If

            'Return the datatable with the headings for the column mapping
            If dtReturnTable Is Nothing Then
                dtReturnTable = New DataTable("dt_ColCount")
                Dim dc As DataColumn

                dc = New DataColumn
                dc.DataType = System.Type.GetType("System.String")
                dc.ColumnName = "RowNumber"
                dc.Caption = "RowNumber"
                ' ReadOnly only blocks changes once a row belongs to the table. That is why the
                ' values in the mismatch and error rows are set before Rows.Add.
                dc.ReadOnly = True
                dc.Unique = False ' Cannot be unique since mulitiple errors can occur of same type
                dtReturnTable.Columns.Add(dc)

                dc = New DataColumn
                dc.DataType = System.Type.GetType("System.String")
                dc.ColumnName = "ExpectedColumns"
                dc.Caption = "Expected Columns"
                dc.ReadOnly = True
                dc.Unique = False
                dtReturnTable.Columns.Add(dc)

                dc = New DataColumn()
                dc.DataType = System.Type.GetType("System.String")
                dc.ColumnName = "ActualColumns"
                dc.Caption = "Actual Columns"
                dc.ReadOnly = True
                dc.Unique = False
                dtReturnTable.Columns.Add(dc)

                ' The integers are stored as text in these String columns; ImportData relies on
                ' that when it compares ActualColumns with "0". For example, expected 11 against
                ' actual 12 gives one row ("1", "11", "12").
                If Not (NumCols = numColumns) Then
                    Dim dRow_ColCount As DataRow
                    dRow_ColCount = dtReturnTable.NewRow()
                    dRow_ColCount("RowNumber") = "1"
                    dRow_ColCount("ExpectedColumns") = NumCols
                    dRow_ColCount("ActualColumns") = numColumns
                    dtReturnTable.Rows.Add(dRow_ColCount)
                End If
            End If

        Catch ex As Exception
            Try
                ' Messages containing "SQL SERVER" or "LOGIN FAILED" in any case are rethrown and
                ' reach the caller's Catch. Any other failure is returned as a "Malformed Row"
                ' entry with the exception message as ActualColumns.
                If ex.Message.ToUpper.Contains("SQL SERVER") Then
                    ' if it is a SQL issue, throw the error back to user
                    Throw ex
                ElseIf ex.Message.ToUpper.Contains("LOGIN FAILED") Then
                    ' if the login failed, throw the error back to user
                    Throw ex
                Else
                    ' Otherwise record the error in the returned table
                    Dim dRow_Error As DataRow
                    ' dtReturnTable is only created inside the Try, after the query. An exception
                    ' thrown before that point leaves it Nothing, so that exception is rethrown
                    ' to the caller.
                    If dtReturnTable Is Nothing Then
                        Throw ex
                    End If
                    dRow_Error = dtReturnTable.NewRow()
                    dRow_Error("RowNumber") = "1"
                    dRow_Error("ExpectedColumns") = "Malformed Row"
                    dRow_Error("ActualColumns") = ex.Message
                    dtReturnTable.Rows.Add(dRow_Error)
                End If
            Catch exg As Exception
                Throw exg
            End Try
        End Try
        Return dtReturnTable

    End Function

End Module
