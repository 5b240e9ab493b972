Imports System.Data.SqlClient

Partial Public Module JobExecution

#Region "Execute steps in import specification"
    ''' <summary>
    ''' Splits _importTable by ImportID into _emImportData, the English and maths rows found in
    ''' existing EngMat records, and the VA rows left in _importTable. It then clears either side
    ''' whose product has no licence key. An ImportID outside 21 to 26 runs only the licence checks.
    ''' Every exception is caught at the end and passed on to the caller, so a failure leaves both
    ''' tables as far as the steps got.
    ''' </summary>
    Private Sub Split_Combined_Import_into_VA_EM(ByVal ImportID As Integer)
        Try
            ' A. Split file data into 2 major types of data: Vocational Aim-related and English & Maths Qualification-related

            Select Case ImportID
                ' Case 21: EM rows are those whose student already exists in EngMatStudent for the
                ' same year. _importTable keeps every row and loses only the three exemption
                ' columns.
                Case 21 'IV. VA_Enrolment + EM_Enrolment
                    ' 1. Prepare EngMat list of academic years based on uncleaned data
                    Dim cvnt_dt_EngMat_AcademicYear As DataTable = _importTable.DefaultView.ToTable(True, "AcademicYearID")
                    Dim rowct As Integer = cvnt_dt_EngMat_AcademicYear.Rows.Count
                    ' @p0 is always present and is bound to "0" by AddAcademicYearParameters, so
                    ' the IN list is never empty, even when _importTable has no rows. Example: two
                    ' distinct years give rowct = 2 and "@p0,@p1,@p2,". The placeholder count
                    ' equals the parameters added because both loops run over the rows of the same
                    ' table.
                    Dim list As String = "@p0,"
                    For iRow As Integer = 0 To rowct - 1
                        list = list & "@p" & (iRow + 1).ToString & ","
                    Next
                    ' Drops the trailing comma, turning "@p0,@p1,@p2," into "@p0,@p1,@p2".
                    list = list.Trim.Substring(0, list.Length - 1)

                    ' 2a. For performance improvement, load StudentRef of the same EngMat student ID found in the current upload file - Common task for EngMat students uploads 
                    Dim dt_EngMatStudentID_CurrentUploadFile As New DataTable
                    Using cn As New SqlConnection(m_strDBConnectionString)
                        ' DISTINCT runs on untrimmed values. Two stored values differing only in
                        ' surrounding spaces become identical after the trim step, and an import
                        ' row matching them then appears once per copy in the join result.
                        Using cm As New SqlCommand("SELECT DISTINCT AcademicYearID, StudentRef FROM EngMatStudent WHERE EngMatStudent.AcademicYearID IN (" + list + ")", cn)
                            cm.CommandType = CommandType.Text
                            cm.CommandTimeout = GetDataSourceTimeout()
                            AddAcademicYearParameters(cm, cvnt_dt_EngMat_AcademicYear)

                            Using adp As New SqlDataAdapter(cm)
                                ' Disposing the DataTable at the end of this block does not clear
                                ' its rows. The trim and join steps below still read them.
                                Using dt_EngMatStudentID_CurrentUploadFile
                                    adp.FillSchema(dt_EngMatStudentID_CurrentUploadFile, SchemaType.Source)
                                    For Each dc As DataColumn In dt_EngMatStudentID_CurrentUploadFile.Columns
                                        ' Every column is made String because the joins below read
                                        ' keys with Field(Of String), which cannot cast other
                                        ' types, and the trim step stores text back. The type can
                                        ' only be changed here, before Fill adds rows.
                                        dc.DataType = Type.GetType("System.String")
                                        dc.MaxLength = 5000
                                        dc.ReadOnly = False
                                    Next
                                    adp.Fill(dt_EngMatStudentID_CurrentUploadFile)
                                End Using
                            End Using
                        End Using
                    End Using

                    ' 2b. Trim the field values to remove leading and trailing spaces - Common task for constructing all DataTables
                    For colct As Integer = 0 To dt_EngMatStudentID_CurrentUploadFile.Columns.Count - 1
                        dt_EngMatStudentID_CurrentUploadFile.Columns(colct).ReadOnly = False
                        For iRow As Integer = 0 To dt_EngMatStudentID_CurrentUploadFile.Rows.Count - 1
                            ' DBNull.ToString gives "", so database nulls become empty strings
                            ' here and can then match empty key values in the import.
                            dt_EngMatStudentID_CurrentUploadFile.Rows(iRow).Item(colct) = Trim(dt_EngMatStudentID_CurrentUploadFile.Rows(iRow).Item(colct).ToString)
                        Next
                        ' Columns go back to read-only; nothing after this writes to the lookup
                        ' table.
                        dt_EngMatStudentID_CurrentUploadFile.Columns(colct).ReadOnly = True
                    Next

                    ' 3. Prepare a DataTable (of EngMat data) used for updating (student IDs in) EngMat table
                    Try
                        ' Keeps the import rows whose AcademicYearID and StudentRef already exist
                        ' in EngMatStudent; _importTable itself keeps all rows. CopyToDataTable
                        ' builds a separate table, so this join must come before the Exempt_
                        ' columns are removed below, and _emImportData keeps those columns.
                        _emImportData = (
                            From dtrow In _importTable
                            Join dtrow_EngMatStudentID In dt_EngMatStudentID_CurrentUploadFile
                            On dtrow.Field(Of String)("AcademicYearID") Equals dtrow_EngMatStudentID.Field(Of String)("AcademicYearID") And
                               dtrow.Field(Of String)("StudentRef") Equals dtrow_EngMatStudentID.Field(Of String)("StudentRef")
                            Select dtrow).CopyToDataTable
                    Catch ex As Exception
                        ' CopyToDataTable throws when the join yields no rows, so an empty clone
                        ' of _importTable with the same columns stands in. Any other error in the
                        ' join, such as a missing key column, also lands here and gives an empty
                        ' table rather than a failure.
                        _emImportData = _importTable.Clone
                    End Try

                    ' 4. Remove from _importTable all fields used for EngMat data
                    _importTable.Columns.Remove("Exempt_DiffDisab")
                    ' These three columns stay only on the EM side. Columns.Remove throws if a
                    ' column is absent, which ends the method through the outer Catch before the
                    ' licence checks run.
                    _importTable.Columns.Remove("Exempt_Overseas")
                    _importTable.Columns.Remove("Exempt_Lessthan150hours")

                ' Case 22: EM rows are import rows whose LearningAimRef is in the list returned by
                ' sp_EngMat_ListofEMLAims. With an EM licence they are also removed from
                ' _importTable.
                Case 22 'VI. tbl List of EMLAims + LearningAimRef
                    ' 1. Prepare learning aim list from existing EngMatLearningAimBase table
                    Dim dt_EngMatLearningAimList As New DataTable
                    Using cn As New SqlConnection(m_strDBConnectionString)
                        Using cm As New SqlCommand("EXEC sp_EngMat_ListofEMLAims", cn)
                            cm.CommandType = CommandType.Text
                            cm.CommandTimeout = GetDataSourceTimeout()

                            Using adp As New SqlDataAdapter(cm)
                                Using dt_EngMatLearningAimList
                                    adp.FillSchema(dt_EngMatLearningAimList, SchemaType.Source)
                                    For Each dc As DataColumn In dt_EngMatLearningAimList.Columns
                                        dc.DataType = Type.GetType("System.String")
                                        dc.MaxLength = 5000
                                        dc.ReadOnly = False
                                    Next
                                    adp.Fill(dt_EngMatLearningAimList)
                                End Using
                            End Using
                        End Using
                    End Using

                    ' 2. Trim the field values to remove leading and trailing spaces - Common task, constructing all DataTables
                    For colct As Integer = 0 To dt_EngMatLearningAimList.Columns.Count - 1
                        dt_EngMatLearningAimList.Columns(colct).ReadOnly = False
                        For iRow As Integer = 0 To dt_EngMatLearningAimList.Rows.Count - 1
                            dt_EngMatLearningAimList.Rows(iRow).Item(colct) = Trim(dt_EngMatLearningAimList.Rows(iRow).Item(colct).ToString)
                        Next
                        dt_EngMatLearningAimList.Columns(colct).ReadOnly = True
                    Next

                    ' 3. Prepare a DataTable (of learning aim data) used for updating EngMatLearningAimBase
                    Try
                        _emImportData = (
                            From dtrow In _importTable
                            Join dtrow_LearningAim In dt_EngMatLearningAimList
                            On dtrow.Field(Of String)("LearningAimRef") Equals dtrow_LearningAim.Field(Of String)("LearningAimRef")
                            Select dtrow).CopyToDataTable
                    Catch ex As Exception
                        _emImportData = _importTable.Clone
                    End Try
                    ' Moves OutcomeID to position 6 counted from zero, the seventh column, in
                    ' _emImportData only; _importTable keeps its order. SetOrdinal throws when the
                    ' column is missing or the position is out of range, which ends the method
                    ' through the outer Catch.
                    _emImportData.Columns("OutcomeID").SetOrdinal(6)

                    ' 4. Prepare a DataTable (of learning enrolment codes/grade codes) used for updating ILR LearnEnrolment table
                    Dim dt_LearningAimEnrolOutcome As DataTable
                    Try
                        ' Selects from _importTable the rows whose ID appears in _emImportData.
                        ' Since _emImportData was filtered from _importTable, these are the same
                        ' rows, but in _importTable's own column order, unaffected by the
                        ' SetOrdinal above. Item(0) below therefore reads the same column in both
                        ' tables.
                        dt_LearningAimEnrolOutcome = (
                            From dtrow In _importTable
                            Join dtrow_LearningAim In _emImportData
                            On dtrow.Field(Of String)("ID") Equals dtrow_LearningAim.Field(Of String)("ID")
                            Select dtrow).CopyToDataTable
                    Catch ex As Exception
                        dt_LearningAimEnrolOutcome = _importTable.Clone
                    End Try

                    ' 5. Remove records of EngMat data which is not the one for VA MIS interface upload data
                    If Len(GetSingleSQLStringValue("SELECT LicenceKey FROM SystemLicenceKey WHERE ProductCode = 'EM'")) > 0 Then
                        ' Runs only when an EM licence key exists: rows matched as EngMat learning
                        ' aims are then taken out of _importTable, so they go to the EM side only.
                        ' Without the licence they stay in _importTable, and _emImportData is
                        ' cleared at the end.
                        For iEngMat As Integer = 0 To dt_LearningAimEnrolOutcome.Rows.Count - 1
                            Dim EngMatStudentID As String = dt_LearningAimEnrolOutcome.Rows(iEngMat).Item(0).ToString
                            For iVA As Integer = 0 To _importTable.Rows.Count - 1
                                If _importTable.Rows(iVA).Item(0).ToString = EngMatStudentID Then
                                    _importTable.Rows.RemoveAt(iVA)
                                    ' Leaving the loop right after RemoveAt is required. The For
                                    ' bound was fixed when the loop started, so carrying on would
                                    ' shift later rows under iVA and finally index past the end.
                                    ' Each pass therefore removes at most one row: the first whose
                                    ' column 0 matches.
                                    Exit For
                                End If
                            Next
                        Next
                    End If

                ' Case 23 leaves _importTable unchanged. EM rows must pass two filters: a student
                ' already in EngMatStudent for that year, and a LearningAimRef in
                ' EngMatLearningAimBase.
                Case 23 'VII. vEngMatAssessment
                    ' 1. Prepare EngMat list of academic years based on uncleaned data
                    Dim cvnt_dt_EngMat_AcademicYear As DataTable = _importTable.DefaultView.ToTable(True, "AcademicYearID")
                    Dim rowct As Integer = cvnt_dt_EngMat_AcademicYear.Rows.Count
                    Dim list As String = "@p0,"
                    For iRow As Integer = 0 To rowct - 1
                        list = list & "@p" & (iRow + 1).ToString & ","
                    Next
                    list = list.Trim.Substring(0, list.Length - 1)

                    ' 2a. For performance improvement, load StudentRef of the same EngMat student ID found in the current upload file - Common task for EngMat students uploads
                    Dim dt_EngMatStudentID_CurrentUploadFile As New DataTable
                    Using cn As New SqlConnection(m_strDBConnectionString)
                        Using cm As New SqlCommand("SELECT DISTINCT AcademicYearID, StudentRef FROM EngMatStudent WHERE EngMatStudent.AcademicYearID IN (" + list + ")", cn)
                            cm.CommandType = CommandType.Text
                            cm.CommandTimeout = GetDataSourceTimeout()
                            AddAcademicYearParameters(cm, cvnt_dt_EngMat_AcademicYear)

                            Using adp As New SqlDataAdapter(cm)
                                Using dt_EngMatStudentID_CurrentUploadFile
                                    adp.FillSchema(dt_EngMatStudentID_CurrentUploadFile, SchemaType.Source)
                                    For Each dc As DataColumn In dt_EngMatStudentID_CurrentUploadFile.Columns
                                        dc.DataType = Type.GetType("System.String")
                                        dc.MaxLength = 5000
                                        dc.ReadOnly = False
                                    Next
                                    adp.Fill(dt_EngMatStudentID_CurrentUploadFile)
                                End Using
                            End Using
                        End Using
                    End Using

                    ' 2b. Trim the field values to remove leading and trailing spaces - Common task for constructing all DataTables
                    For colct As Integer = 0 To dt_EngMatStudentID_CurrentUploadFile.Columns.Count - 1
                        dt_EngMatStudentID_CurrentUploadFile.Columns(colct).ReadOnly = False
                        For iRow As Integer = 0 To dt_EngMatStudentID_CurrentUploadFile.Rows.Count - 1
                            dt_EngMatStudentID_CurrentUploadFile.Rows(iRow).Item(colct) = Trim(dt_EngMatStudentID_CurrentUploadFile.Rows(iRow).Item(colct).ToString)
                        Next
                        dt_EngMatStudentID_CurrentUploadFile.Columns(colct).ReadOnly = True
                    Next

                    ' 3. Prepare a DataTable (of EngMatAssessment data) used for updating (student IDs in) EngMatAssessment table
                    Dim dt_EngMatAssessment As New DataTable
                    Try
                        dt_EngMatAssessment = (
                            From dtrow In _importTable
                            Join dtrow_EngMatStudentID In dt_EngMatStudentID_CurrentUploadFile
                            On dtrow.Field(Of String)("AcademicYearID") Equals dtrow_EngMatStudentID.Field(Of String)("AcademicYearID") And
                               dtrow.Field(Of String)("StudentRef") Equals dtrow_EngMatStudentID.Field(Of String)("StudentRef")
                            Select dtrow).CopyToDataTable
                    Catch ex As Exception
                        dt_EngMatAssessment = _importTable.Clone
                    End Try

                    ' 4. Prepare a DataTable (of assessment data) used for updating EngMatAssessmentDetail
                    Dim dt_EngMatLearningAimList As New DataTable
                    Using cn As New SqlConnection(m_strDBConnectionString)
                        ' Lists every stored LearningAimRef once, with no academic year filter.
                        Using cm As New SqlCommand("SELECT DISTINCT LearningAimRef FROM EngMatLearningAimBase", cn)
                            cm.CommandType = CommandType.Text
                            cm.CommandTimeout = GetDataSourceTimeout()

                            Using adp As New SqlDataAdapter(cm)
                                Using dt_EngMatStudentID_CurrentUploadFile
                                    adp.FillSchema(dt_EngMatLearningAimList, SchemaType.Source)
                                    For Each dc As DataColumn In dt_EngMatLearningAimList.Columns
                                        dc.DataType = Type.GetType("System.String")
                                        dc.MaxLength = 5000
                                        dc.ReadOnly = False
                                    Next
                                    adp.Fill(dt_EngMatLearningAimList)
                                End Using
                            End Using
                        End Using
                    End Using

                    ' 4b. Trim the field values to remove leading and trailing spaces - Common task for constructing all DataTables
                    For colct As Integer = 0 To dt_EngMatLearningAimList.Columns.Count - 1
                        dt_EngMatLearningAimList.Columns(colct).ReadOnly = False
                        For iRow As Integer = 0 To dt_EngMatLearningAimList.Rows.Count - 1
                            dt_EngMatLearningAimList.Rows(iRow).Item(colct) = Trim(dt_EngMatLearningAimList.Rows(iRow).Item(colct).ToString)
                        Next
                        dt_EngMatLearningAimList.Columns(colct).ReadOnly = True
                    Next

                    Try
                        ' This filter runs on dt_EngMatAssessment, not _importTable, so a row
                        ' needs both matches to reach _emImportData.
                        _emImportData = (
                            From dtrow In dt_EngMatAssessment
                            Join dtrow_Assessment In dt_EngMatLearningAimList
                            On dtrow.Field(Of String)("LearningAimRef") Equals dtrow_Assessment.Field(Of String)("LearningAimRef")
                            Select dtrow).CopyToDataTable
                    Catch ex As Exception
                        ' The fallback clones _importTable. dt_EngMatAssessment has the same
                        ' columns, so _emImportData has the same schema either way.
                        _emImportData = _importTable.Clone
                    End Try

                ' Cases 24 and 26 run the same steps. EM rows match vEngMatEnrolment and VA rows
                ' match vEnrolment on AcademicYearID, StudentRef and CourseCode. A row matching
                ' both goes to both sides; a row matching neither is dropped from both.
                Case 24 'VIII. vEngMatEnrolment+vEnrolment
                    ' 1. Prepare EngMat list of academic year based on uncleaned data
                    Dim cvnt_dt_EngMat_AcademicYear As DataTable = _importTable.DefaultView.ToTable(True, "AcademicYearID")
                    Dim rowct As Integer = cvnt_dt_EngMat_AcademicYear.Rows.Count
                    Dim list As String = "@p0,"
                    For iRow As Integer = 0 To rowct - 1
                        list = list & "@p" & (iRow + 1).ToString & ","
                    Next
                    list = list.Trim.Substring(0, list.Length - 1)

                    ' 2a. For performance improvement, load StudentIDs found in the current upload file of the same EngMat & LearnEnrolment data - Common task for EngMat enrolment & learning aim combined data CSV file uploads
                    Dim dt_EngMatEnrolKey_CurrentUploadFile As New DataTable
                    Using cn As New SqlConnection(m_strDBConnectionString)
                        ' DISTINCT over the same three columns the step 4 join uses as its key.
                        Using cm As New SqlCommand("SELECT DISTINCT AcademicYearID, CourseCode, StudentRef FROM vEngMatEnrolment WHERE vEngMatEnrolment.AcademicYearID IN (" + list + ")", cn)
                            cm.CommandType = CommandType.Text
                            cm.CommandTimeout = GetDataSourceTimeout()
                            AddAcademicYearParameters(cm, cvnt_dt_EngMat_AcademicYear)

                            Using adp As New SqlDataAdapter(cm)
                                Using dt_EngMatEnrolKey_CurrentUploadFile
                                    adp.FillSchema(dt_EngMatEnrolKey_CurrentUploadFile, SchemaType.Source)
                                    For Each dc As DataColumn In dt_EngMatEnrolKey_CurrentUploadFile.Columns
                                        dc.DataType = Type.GetType("System.String")
                                        dc.MaxLength = 5000
                                        dc.ReadOnly = False
                                    Next
                                    adp.Fill(dt_EngMatEnrolKey_CurrentUploadFile)
                                End Using
                            End Using
                        End Using
                    End Using

                    ' 2b. Trim the field values to remove leading and trailing spaces - Common task for constructing all DataTables
                    For colct As Integer = 0 To dt_EngMatEnrolKey_CurrentUploadFile.Columns.Count - 1
                        dt_EngMatEnrolKey_CurrentUploadFile.Columns(colct).ReadOnly = False
                        For iRow As Integer = 0 To dt_EngMatEnrolKey_CurrentUploadFile.Rows.Count - 1
                            dt_EngMatEnrolKey_CurrentUploadFile.Rows(iRow).Item(colct) = Trim(dt_EngMatEnrolKey_CurrentUploadFile.Rows(iRow).Item(colct).ToString)
                        Next
                        dt_EngMatEnrolKey_CurrentUploadFile.Columns(colct).ReadOnly = True
                    Next

                    ' 3a. For performance improvement, load StudentIDs found in the current upload file of the same Learner & LearnEnrolment data - Common task for Learner & LearnAimEnrol combined data CSV file uploads
                    Dim dt_LearnEnrolKey_CurrentUploadFile As New DataTable
                    Using cn As New SqlConnection(m_strDBConnectionString)
                        Using cm As New SqlCommand("SELECT DISTINCT AcademicYearID, CourseCode, StudentRef FROM vEnrolment WHERE vEnrolment.AcademicYearID IN (" + list + ")", cn)
                            cm.CommandType = CommandType.Text
                            cm.CommandTimeout = GetDataSourceTimeout()
                            AddAcademicYearParameters(cm, cvnt_dt_EngMat_AcademicYear)

                            Using adp As New SqlDataAdapter(cm)
                                Using dt_LearnEnrolKey_CurrentUploadFile
                                    adp.FillSchema(dt_LearnEnrolKey_CurrentUploadFile, SchemaType.Source)
                                    For Each dc As DataColumn In dt_LearnEnrolKey_CurrentUploadFile.Columns
                                        dc.DataType = Type.GetType("System.String")
                                        dc.MaxLength = 5000
                                        dc.ReadOnly = False
                                    Next
                                    adp.Fill(dt_LearnEnrolKey_CurrentUploadFile)
                                End Using
                            End Using
                        End Using
                    End Using

                    ' 3b. Trim the field values to remove leading and trailing spaces - Common task for constructing all DataTables
                    For colct As Integer = 0 To dt_LearnEnrolKey_CurrentUploadFile.Columns.Count - 1
                        dt_LearnEnrolKey_CurrentUploadFile.Columns(colct).ReadOnly = False
                        For iRow As Integer = 0 To dt_LearnEnrolKey_CurrentUploadFile.Rows.Count - 1
                            dt_LearnEnrolKey_CurrentUploadFile.Rows(iRow).Item(colct) = Trim(dt_LearnEnrolKey_CurrentUploadFile.Rows(iRow).Item(colct).ToString)
                        Next
                        dt_LearnEnrolKey_CurrentUploadFile.Columns(colct).ReadOnly = True
                    Next

                    ' 4. Prepare a DataTable (of LearnEnrol data) used for updating CourseDesc & CourseCodeinTitle in EngMatEnrolment table
                    Try
                        _emImportData = (
                            From dtrow In _importTable
                            Join dtrow_EngMatEnrol In dt_EngMatEnrolKey_CurrentUploadFile
                            On dtrow.Field(Of String)("AcademicYearID") Equals dtrow_EngMatEnrol.Field(Of String)("AcademicYearID") And
                               dtrow.Field(Of String)("StudentRef") Equals dtrow_EngMatEnrol.Field(Of String)("StudentRef") And
                               dtrow.Field(Of String)("CourseCode") Equals dtrow_EngMatEnrol.Field(Of String)("CourseCode")
                            Select dtrow).CopyToDataTable
                    Catch ex As Exception
                        _emImportData = _importTable.Clone
                    End Try

                    ' 5. Prepared used for updating CourseDesc & CourseCodeinTitle in EngMatEnrolment table
                    Dim dt_EngMatEnrolmentHistory As New DataTable
                    Try
                        dt_EngMatEnrolmentHistory = (
                            From dtrow In _importTable
                            Join dtrow_LearnEnrol In dt_LearnEnrolKey_CurrentUploadFile
                            On dtrow.Field(Of String)("AcademicYearID") Equals dtrow_LearnEnrol.Field(Of String)("AcademicYearID") And
                               dtrow.Field(Of String)("StudentRef") Equals dtrow_LearnEnrol.Field(Of String)("StudentRef") And
                               dtrow.Field(Of String)("CourseCode") Equals dtrow_LearnEnrol.Field(Of String)("CourseCode")
                            Select dtrow).CopyToDataTable
                    Catch ex As Exception
                        dt_EngMatEnrolmentHistory = _importTable.Clone
                    End Try

                    ' _importTable is replaced only after step 4 has read the full upload. Doing
                    ' it earlier would limit the EM rows to those also found in vEnrolment. Copy
                    ' gives a table independent of dt_EngMatEnrolmentHistory.
                    _importTable = dt_EngMatEnrolmentHistory.Copy

                ' Case 25 matches on AcademicYearID and TeachingGroupCode: EM rows against
                ' EngMatEnrolment, VA rows against Enrolment. Rows matching neither are dropped
                ' from both sides.
                Case 25
                    ' EngMat-side of the LearnerEmpStatus & LearnerEmpStatusFAM tables
                    ' 1. Prepare EngMat list of academic year based on uncleaned data
                    Dim cvnt_dt_EngMat_AcademicYear As DataTable = _importTable.DefaultView.ToTable(True, "AcademicYearID")
                    Dim rowct As Integer = cvnt_dt_EngMat_AcademicYear.Rows.Count
                    Dim list As String = "@p0,"
                    For iRow As Integer = 0 To rowct - 1
                        list = list & "@p" & (iRow + 1).ToString & ","
                    Next
                    list = list.Trim.Substring(0, list.Length - 1)

                    '2a. For performance improvement, load AcademicYearID and LearnerEmpStatusID of the same LearnerEmpStatus and LearnerEmpStatusFAM data
                    Dim dt_EngMatStatus_CurrentUploadFile As New DataTable
                    Using cn As New SqlConnection(m_strDBConnectionString)
                        Using cm As New SqlCommand("SELECT DISTINCT AcademicYearID, TeachingGroupCode FROM EngMatEnrolment WHERE EngMatEnrolment.AcademicYearID IN (" + list + ")", cn)
                            cm.CommandType = CommandType.Text
                            cm.CommandTimeout = GetDataSourceTimeout()
                            AddAcademicYearParameters(cm, cvnt_dt_EngMat_AcademicYear)

                            Using adp As New SqlDataAdapter(cm)
                                Using dt_EngMatStatus_CurrentUploadFile
                                    adp.FillSchema(dt_EngMatStatus_CurrentUploadFile, SchemaType.Source)
                                    For Each dc As DataColumn In dt_EngMatStatus_CurrentUploadFile.Columns
                                        dc.DataType = Type.GetType("System.String")
                                        dc.MaxLength = 5000
                                        dc.ReadOnly = False
                                    Next
                                    adp.Fill(dt_EngMatStatus_CurrentUploadFile)
                                End Using
                            End Using
                        End Using
                    End Using

                    ' 2b. Trim the field values to remove leading and trailing spaces - Common task for constructing all DataTables
                    For colct As Integer = 0 To dt_EngMatStatus_CurrentUploadFile.Columns.Count - 1
                        dt_EngMatStatus_CurrentUploadFile.Columns(colct).ReadOnly = False
                        For iRow As Integer = 0 To dt_EngMatStatus_CurrentUploadFile.Rows.Count - 1
                            dt_EngMatStatus_CurrentUploadFile.Rows(iRow).Item(colct) = Trim(dt_EngMatStatus_CurrentUploadFile.Rows(iRow).Item(colct).ToString)
                        Next
                        dt_EngMatStatus_CurrentUploadFile.Columns(colct).ReadOnly = True
                    Next

                    '3a. For performance improvement, load AcademicYearID and LearnerEmpStatusID of the same LearnerEmpStatus and LearnerEmpStatusFAM data
                    Dim dt_LearnerStatus_CurrentUploadFile As New DataTable
                    Using cn As New SqlConnection(m_strDBConnectionString)
                        Using cm As New SqlCommand("SELECT DISTINCT AcademicYearID, TeachingGroupCode FROM Enrolment WHERE Enrolment.AcademicYearID IN (" + list + ")", cn)
                            cm.CommandType = CommandType.Text
                            cm.CommandTimeout = GetDataSourceTimeout()
                            AddAcademicYearParameters(cm, cvnt_dt_EngMat_AcademicYear)

                            Using adp As New SqlDataAdapter(cm)
                                Using dt_LearnerStatus_CurrentUploadFile
                                    adp.FillSchema(dt_LearnerStatus_CurrentUploadFile, SchemaType.Source)
                                    For Each dc As DataColumn In dt_LearnerStatus_CurrentUploadFile.Columns
                                        dc.DataType = Type.GetType("System.String")
                                        dc.MaxLength = 5000
                                        dc.ReadOnly = False
                                    Next
                                    adp.Fill(dt_LearnerStatus_CurrentUploadFile)
                                End Using
                            End Using
                        End Using
                    End Using

                    ' 3b. Trim the field values to remove leading and trailing spaces - Common task for constructing all DataTables
                    For colct As Integer = 0 To dt_LearnerStatus_CurrentUploadFile.Columns.Count - 1
                        dt_LearnerStatus_CurrentUploadFile.Columns(colct).ReadOnly = False
                        For iRow As Integer = 0 To dt_LearnerStatus_CurrentUploadFile.Rows.Count - 1
                            dt_LearnerStatus_CurrentUploadFile.Rows(iRow).Item(colct) = Trim(dt_LearnerStatus_CurrentUploadFile.Rows(iRow).Item(colct).ToString)
                        Next
                        dt_LearnerStatus_CurrentUploadFile.Columns(colct).ReadOnly = True
                    Next

                    '4a. Prepare a DataTable (of data from _importTable and dt_EngMatStatus_CurrentUploadFile DataTables) used for updating vEngMatStatus table
                    Try
                        _emImportData = (
                            From dtrow In _importTable
                            Join dtrow_EngMatStatus In dt_EngMatStatus_CurrentUploadFile
                            On dtrow.Field(Of String)("AcademicYearID") Equals dtrow_EngMatStatus.Field(Of String)("AcademicYearID") And
                               dtrow.Field(Of String)("TeachingGroupCode") Equals dtrow_EngMatStatus.Field(Of String)("TeachingGroupCode")
                            Select dtrow).CopyToDataTable
                    Catch ex As Exception
                        _emImportData = _importTable.Clone
                    End Try

                    '5a. Prepare a DataTable (of data from _importTable and dt_LearnerStatus_CurrentUploadFile DataTables) used for the learner-side data
                    Dim dt_EngMatEnrolmentHistory As New DataTable
                    Try
                        dt_EngMatEnrolmentHistory = (
                            From dtrow In _importTable
                            Join dtrow_LearnerStatus In dt_LearnerStatus_CurrentUploadFile
                            On dtrow.Field(Of String)("AcademicYearID") Equals dtrow_LearnerStatus.Field(Of String)("AcademicYearID") And
                               dtrow.Field(Of String)("TeachingGroupCode") Equals dtrow_LearnerStatus.Field(Of String)("TeachingGroupCode")
                            Select dtrow).CopyToDataTable
                    Catch ex As Exception
                        dt_EngMatEnrolmentHistory = _importTable.Clone
                    End Try

                    ' As in case 24, the replacement follows the EM join, so that join still sees
                    ' every uploaded row.
                    _importTable = dt_EngMatEnrolmentHistory.Copy

                ' Same steps and key columns as case 24.
                Case 26 'VIII. vEngMatEnrolment+vEnrolment for the other duplicate fields
                    ' 1. Prepare EngMat list of academic year based on uncleaned data
                    Dim cvnt_dt_EngMat_AcademicYear As DataTable = _importTable.DefaultView.ToTable(True, "AcademicYearID")
                    Dim rowct As Integer = cvnt_dt_EngMat_AcademicYear.Rows.Count
                    Dim list As String = "@p0,"
                    For iRow As Integer = 0 To rowct - 1
                        list = list & "@p" & (iRow + 1).ToString & ","
                    Next
                    list = list.Trim.Substring(0, list.Length - 1)

                    ' 2a. For performance improvement, load StudentIDs found in the current upload file of the same EngMat & LearnEnrolment data - Common task for EngMat enrolment & learning aim combined data CSV file uploads
                    Dim dt_EngMatEnrolKey_CurrentUploadFile As New DataTable
                    Using cn As New SqlConnection(m_strDBConnectionString)
                        Using cm As New SqlCommand("SELECT DISTINCT AcademicYearID, CourseCode, StudentRef FROM vEngMatEnrolment WHERE vEngMatEnrolment.AcademicYearID IN (" + list + ")", cn)
                            cm.CommandType = CommandType.Text
                            cm.CommandTimeout = GetDataSourceTimeout()
                            AddAcademicYearParameters(cm, cvnt_dt_EngMat_AcademicYear)

                            Using adp As New SqlDataAdapter(cm)
                                Using dt_EngMatEnrolKey_CurrentUploadFile
                                    adp.FillSchema(dt_EngMatEnrolKey_CurrentUploadFile, SchemaType.Source)
                                    For Each dc As DataColumn In dt_EngMatEnrolKey_CurrentUploadFile.Columns
                                        dc.DataType = Type.GetType("System.String")
                                        dc.MaxLength = 5000
                                        dc.ReadOnly = False
                                    Next
                                    adp.Fill(dt_EngMatEnrolKey_CurrentUploadFile)
                                End Using
                            End Using
                        End Using
                    End Using

                    ' 2b. Trim the field values to remove leading and trailing spaces - Common task for constructing all DataTables
                    For colct As Integer = 0 To dt_EngMatEnrolKey_CurrentUploadFile.Columns.Count - 1
                        dt_EngMatEnrolKey_CurrentUploadFile.Columns(colct).ReadOnly = False
                        For iRow As Integer = 0 To dt_EngMatEnrolKey_CurrentUploadFile.Rows.Count - 1
                            dt_EngMatEnrolKey_CurrentUploadFile.Rows(iRow).Item(colct) = Trim(dt_EngMatEnrolKey_CurrentUploadFile.Rows(iRow).Item(colct).ToString)
                        Next
                        dt_EngMatEnrolKey_CurrentUploadFile.Columns(colct).ReadOnly = True
                    Next

                    ' 3a. For performance improvement, load StudentIDs found in the current upload file of the same Learner & LearnEnrolment data - Common task for Learner & LearnAimEnrol combined data CSV file uploads
                    Dim dt_LearnEnrolKey_CurrentUploadFile As New DataTable
                    Using cn As New SqlConnection(m_strDBConnectionString)
                        Using cm As New SqlCommand("SELECT DISTINCT AcademicYearID, CourseCode, StudentRef FROM vEnrolment WHERE vEnrolment.AcademicYearID IN (" + list + ")", cn)
                            cm.CommandType = CommandType.Text
                            cm.CommandTimeout = GetDataSourceTimeout()
                            AddAcademicYearParameters(cm, cvnt_dt_EngMat_AcademicYear)

                            Using adp As New SqlDataAdapter(cm)
                                Using dt_LearnEnrolKey_CurrentUploadFile
                                    adp.FillSchema(dt_LearnEnrolKey_CurrentUploadFile, SchemaType.Source)
                                    For Each dc As DataColumn In dt_LearnEnrolKey_CurrentUploadFile.Columns
                                        dc.DataType = Type.GetType("System.String")
                                        dc.MaxLength = 5000
                                        dc.ReadOnly = False
                                    Next
                                    adp.Fill(dt_LearnEnrolKey_CurrentUploadFile)
                                End Using
                            End Using
                        End Using
                    End Using

                    ' 3b. Trim the field values to remove leading and trailing spaces - Common task for constructing all DataTables
                    For colct As Integer = 0 To dt_LearnEnrolKey_CurrentUploadFile.Columns.Count - 1
                        dt_LearnEnrolKey_CurrentUploadFile.Columns(colct).ReadOnly = False
                        For iRow As Integer = 0 To dt_LearnEnrolKey_CurrentUploadFile.Rows.Count - 1
                            dt_LearnEnrolKey_CurrentUploadFile.Rows(iRow).Item(colct) = Trim(dt_LearnEnrolKey_CurrentUploadFile.Rows(iRow).Item(colct).ToString)
                        Next
                        dt_LearnEnrolKey_CurrentUploadFile.Columns(colct).ReadOnly = True
                    Next

                    ' 4. Prepare a DataTable (of LearnEnrol data) used for updating CourseDesc & CourseCodeinTitle in EngMatEnrolment table
                    Try
                        _emImportData = (
                            From dtrow In _importTable
                            Join dtrow_EngMatEnrol In dt_EngMatEnrolKey_CurrentUploadFile
                            On dtrow.Field(Of String)("AcademicYearID") Equals dtrow_EngMatEnrol.Field(Of String)("AcademicYearID") And
                               dtrow.Field(Of String)("StudentRef") Equals dtrow_EngMatEnrol.Field(Of String)("StudentRef") And
                               dtrow.Field(Of String)("CourseCode") Equals dtrow_EngMatEnrol.Field(Of String)("CourseCode")
                            Select dtrow).CopyToDataTable
                    Catch ex As Exception
                        _emImportData = _importTable.Clone
                    End Try


                    ' 5. Prepared used for updating CourseDesc & CourseCodeinTitle in EngMatEnrolment table
                    Dim dt_EngMatEnrolmentHistory As New DataTable
                    Try
                        dt_EngMatEnrolmentHistory = (
                            From dtrow In _importTable
                            Join dtrow_EngMatEnrol In dt_LearnEnrolKey_CurrentUploadFile
                            On dtrow.Field(Of String)("AcademicYearID") Equals dtrow_EngMatEnrol.Field(Of String)("AcademicYearID") And
                               dtrow.Field(Of String)("StudentRef") Equals dtrow_EngMatEnrol.Field(Of String)("StudentRef") And
                               dtrow.Field(Of String)("CourseCode") Equals dtrow_EngMatEnrol.Field(Of String)("CourseCode")
                            Select dtrow).CopyToDataTable
                    Catch ex As Exception
                        dt_EngMatEnrolmentHistory = _importTable.Clone
                    End Try

                    _importTable = dt_EngMatEnrolmentHistory.Copy
            End Select

            ' Both licences are read after every case, including case 22, which also read the EM
            ' key itself. Len returns 0 for Nothing as well as for an empty string, so either
            ' result clears that side.
            Dim VA As String = GetSingleSQLStringValue("SELECT LicenceKey FROM SystemLicenceKey WHERE ProductCode = 'VA'")
            Dim EM As String = GetSingleSQLStringValue("SELECT LicenceKey FROM SystemLicenceKey WHERE ProductCode = 'EM'")
            If Len(VA) = 0 Then
                ' Clear removes rows but keeps the columns, so later steps get an empty table of
                ' the same shape.
                _importTable.Clear()
            End If
            If Len(EM) = 0 Then
                _emImportData.Clear()
            End If

        Catch ex As Exception
            Throw
        End Try

    End Sub

    Private Sub AddAcademicYearParameters(ByVal cm As SqlCommand, ByVal dtAcademicYear As DataTable)
        cm.Parameters.AddWithValue("@p0", "0")
        For iRow As Integer = 0 To dtAcademicYear.Rows.Count - 1
            cm.Parameters.AddWithValue("@p" & (iRow + 1).ToString, dtAcademicYear.Rows(iRow).Item(0).ToString)
        Next
    End Sub

#End Region

End Module
