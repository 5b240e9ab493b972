' Moves verified import data out of the in-memory import tables and into live SQL Server data.
' TransferImportDataToStronglyTypedTable and TransferEMImportDataToStronglyTypedTable rebuild the
' module tables mdt_StronglyTyped and mdt_EngMat_StronglyTyped from _importTable and
' _emImportData. CopyVerifiedImportDatatoTempTable then reads one of those tables, so the matching
' transfer must run first for the same ImportID. It bulk copies the rows into a holding table and
' runs that table's make-live stored procedure. SummariseData later runs the value-added summary
' once per academic year, and the small query helpers read single values through FillDatatable.
#Region "Imports"
Imports System.IO
Imports System.Data.OleDb
Imports System.Data.SqlClient
#End Region
Partial Public Module JobExecution

#Region "Pull Holding Table data into Strongly Typed Table"

    ''' <summary>
    ''' Rebuilds mdt_StronglyTyped with one typed column per _importTable column and copies every
    ''' row into it. For ImportID 6 it appends an InYearPoint column, and for ImportID 27 it appends
    ''' a ValueDate column. CopyVerifiedImportDatatoTempTable bulk copies this table afterwards, so
    ''' its column order must match the holding table.
    ''' </summary>
    Private Sub TransferImportDataToStronglyTypedTable(ByVal ImportSpec As List(Of List(Of String)), ByVal ImportID As Integer)
        ' Transfer the import datatable to a Strongly Typed datatable
        If Not mdt_StronglyTyped Is Nothing Then
            ' DataTable.Reset removes the previous run's columns as well as its rows, so the
            ' column loop below can add the new columns without clashing with old names.
            mdt_StronglyTyped.Reset()
        Else
            mdt_StronglyTyped = New DataTable("mdt_StronglyTyped")
        End If

        Dim column As DataColumn
        ' ImportSpec is read by position, so it needs at least as many entries as _importTable has
        ' columns. Entry i describes column i, with the name in Item(0) and a .NET type name such
        ' as "System.Int32" in Item(1).
        For i = 0 To _importTable.Columns.Count - 1
            column = New DataColumn()
            ' Type.GetType resolves the name from ImportSpec, so the text must be a full type name
            ' that this runtime can find.
            column.DataType = System.Type.GetType(ImportSpec(i).Item(1).ToString)
            column.ColumnName = ImportSpec(i).Item(0).ToString
            column.Caption = ImportSpec(i).Item(0).ToString
            column.ReadOnly = False
            mdt_StronglyTyped.Columns.Add(column)
        Next

        For Each row As DataRow In _importTable.Rows
            ' Rows are copied by position through ItemArray, so each value goes into the column at
            ' the same index. Each value is converted to that column's type as the row is added,
            ' and a value that cannot be converted makes Rows.Add throw.
            mdt_StronglyTyped.Rows.Add(row.ItemArray)
        Next

        ' Get the current InYearPoint from the database
        Dim InYearPoint As Integer = GetSingleSQLIntegerValue("SELECT TOP(1) InYearPoint FROM ImportInYearPoint WHERE CAST(GetDate() as smalldatetime) BETWEEN DateFrom AND DateTo ORDER BY InYearPoint DESC")

        ' Add in a new field to the data for InYearGrade
        If ImportID = 6 Then
            If Not mdt_StronglyTyped Is Nothing Then
                Dim column6 As DataColumn
                column6 = New DataColumn()
                ' The new column is added after all the imported columns, so it becomes the last
                ' column. The holding table needs InYearPoint in that last position, because the
                ' bulk copy later matches columns by position.
                column6.DataType = System.Type.GetType("System.Int32")
                column6.ColumnName = "InYearPoint"
                column6.Caption = "InYearPoint"
                column6.ReadOnly = False
                column6.Unique = False
                mdt_StronglyTyped.Columns.Add(column6)
            End If

            ' Every row gets the same InYearPoint, taken from the latest period whose DateFrom to
            ' DateTo range covers today. If no period covers today, GetSingleSQLIntegerValue
            ' returns 0 and every row is stamped with 0.
            If mdt_StronglyTyped.Rows.Count > 0 Then
                For Each r As DataRow In mdt_StronglyTyped.Rows
                    r("InYearPoint") = InYearPoint
                Next
            End If
        End If

        ' Add in a new field to the data for ValueDate
        If ImportID = 27 Then
            If Not mdt_StronglyTyped Is Nothing Then
                Dim column27 As DataColumn
                column27 = New DataColumn()
                column27.DataType = System.Type.GetType("System.DateTime")
                column27.ColumnName = "ValueDate"
                column27.Caption = "ValueDate"
                column27.ReadOnly = False
                column27.Unique = False
                mdt_StronglyTyped.Columns.Add(column27)
            End If

            If mdt_StronglyTyped.Rows.Count > 0 Then
                For Each r As DataRow In mdt_StronglyTyped.Rows
                    ' Date.Now is read again for each row, so rows in a long table can carry
                    ' slightly different ValueDate times.
                    r("ValueDate") = Date.Now
                Next
            End If
        End If

    End Sub

#End Region

#Region "Pull Eng/Mat Holding Table data into Strongly Typed Table"

    ''' <summary>
    ''' Works the same way as TransferImportDataToStronglyTypedTable, but reads _emImportData and
    ''' fills mdt_EngMat_StronglyTyped. It adds an extra column only for ImportID 12, where
    ''' InYearPoint is appended as the last column.
    ''' </summary>
    Private Sub TransferEMImportDataToStronglyTypedTable(ByVal ImportSpec As List(Of List(Of String)), ByVal ImportID As Integer)
        ' Transfer the Eng/Mat import datatable to a Strongly Typed datatable
        If Not mdt_EngMat_StronglyTyped Is Nothing Then
            mdt_EngMat_StronglyTyped.Reset()
        Else
            mdt_EngMat_StronglyTyped = New DataTable("mdt_EngMat_StronglyTyped")
        End If

        Dim column As DataColumn
        ' ImportSpec must have an entry for every column of _emImportData, matched by index, the
        ' same as in the main transfer.
        For i = 0 To _emImportData.Columns.Count - 1
            column = New DataColumn()
            column.DataType = System.Type.GetType(ImportSpec(i).Item(1).ToString)
            column.ColumnName = ImportSpec(i).Item(0).ToString
            column.Caption = ImportSpec(i).Item(0).ToString
            column.ReadOnly = False
            mdt_EngMat_StronglyTyped.Columns.Add(column)
        Next

        For Each row As DataRow In _emImportData.Rows
            mdt_EngMat_StronglyTyped.Rows.Add(row.ItemArray)
        Next

        ' Get the current InYearPoint from the database
        Dim InYearPoint As Integer = GetSingleSQLIntegerValue("SELECT TOP(1) InYearPoint FROM ImportInYearPoint WHERE CAST(GetDate() as smalldatetime) BETWEEN DateFrom AND DateTo ORDER BY InYearPoint DESC")

        ' Add in a new field to the data for EngMatInYearGrade
        If ImportID = 12 Then
            If Not mdt_EngMat_StronglyTyped Is Nothing Then
                Dim column12 As DataColumn
                column12 = New DataColumn()
                column12.DataType = System.Type.GetType("System.Int32")
                column12.ColumnName = "InYearPoint"
                column12.Caption = "InYearPoint"
                column12.ReadOnly = False
                column12.Unique = False
                mdt_EngMat_StronglyTyped.Columns.Add(column12)
            End If

            ' As in the main transfer, each row receives the single InYearPoint fetched above,
            ' which is 0 when no period covers the current date.
            If mdt_EngMat_StronglyTyped.Rows.Count > 0 Then
                For Each r As DataRow In mdt_EngMat_StronglyTyped.Rows
                    r("InYearPoint") = InYearPoint
                Next
            End If
        End If

    End Sub

#End Region

#Region "Copy Verified Import Data to Import Holding Tables"

    ''' <summary>
    ''' Returns an empty string on success, or text starting with "ERROR:" on failure. It picks the
    ''' holding table for the ImportID, replaces that table's contents with the typed data, and for
    ''' enrolment imports first clears the matching live years. It then hands over to the table's
    ''' make-live procedure.
    ''' </summary>
    Private Function CopyVerifiedImportDatatoTempTable(ByVal strImportSource As String, ByVal strImportDetails As String, ByVal strUserName As String, ByVal ImportID As Integer) As String
        Dim ReturnValue As String = ""

        Dim SqlTempTableName As String = ""
        Dim FriendlyImportName As String = ""
        ' Each listed ID gives a holding table name and a short import name for the make-live
        ' procedure. For an ID not listed here, both stay empty.
        Select Case ImportID
            Case 1
                ' "Student"
                SqlTempTableName = "ImportHoldingTable_Student"
                FriendlyImportName = "Student"
            Case 2
                ' "Enrolment"
                SqlTempTableName = "ImportHoldingTable_Enrolment"
                FriendlyImportName = "Enrolment"
            Case 3
                ' "Quals On Entry"
                SqlTempTableName = "ImportHoldingTable_QOE"
                FriendlyImportName = "Quals On Entry"
            Case 4
                ' "Course"
                SqlTempTableName = "ImportHoldingTable_Course"
                FriendlyImportName = "Course"
            Case 6
                ' "InYearGrade"
                SqlTempTableName = "ImportHoldingTable_InYearGrade"
                FriendlyImportName = "InYearGrade"
            Case 9
                ' "Eng/Mat Student"
                SqlTempTableName = "ImportHoldingTable_EngMatStudent"
                FriendlyImportName = "Eng/Mat Student"
            Case 10
                ' "Eng/Mat Enrolment"
                SqlTempTableName = "ImportHoldingTable_EngMatEnrolment"
                FriendlyImportName = "Eng/Mat Enrolment"
            Case 11
                ' "Eng/Mat Quals On Entry"
                SqlTempTableName = "ImportHoldingTable_EngMatQOE"
                FriendlyImportName = "Eng/Mat Quals On Entry"
            Case 12
                ' "Eng/Mat InYearGrade"
                SqlTempTableName = "ImportHoldingTable_EngMatInYearGrade"
                FriendlyImportName = "Eng/Mat InYearGrade"
            Case 14
                ' "Points On Entry"
                SqlTempTableName = "ImportHoldingTable_QOEPoints"
                FriendlyImportName = "Points On Entry"
            Case 15
                ' "Staff User"
                SqlTempTableName = "ImportHoldingTable_StaffUser"
                FriendlyImportName = "Staff User"
            Case 16
                ' "Student User"
                SqlTempTableName = "ImportHoldingTable_StudentUser"
                FriendlyImportName = "Student User"
            Case 17
                ' "Staff Teaching Group"
                SqlTempTableName = "ImportHoldingTable_StaffTeachingGroup"
                FriendlyImportName = "Staff Teaching Group"
            Case 18
                ' "Eng/Mat Staff Teaching Group"
                SqlTempTableName = "ImportHoldingTable_EngMatStaffTeachingGroup"
                FriendlyImportName = "Eng/Mat Staff Teaching Group"
            Case 19
                ' "Personal Target Grade"
                SqlTempTableName = "ImportHoldingTable_InYearGrade_PersonalTargetGrade"
                FriendlyImportName = "Personal Target Grade"
            Case 20
                ' "Eng/Mat Personal Target Grade"
                SqlTempTableName = "ImportHoldingTable_EngMatInYearGrade_PersonalTargetGrade"
                FriendlyImportName = "Eng/Mat Personal Target Grade"
            Case 27
                ' "Delta Student Value"
                SqlTempTableName = "ImportHoldingTable_DeltaStudentValue"
                FriendlyImportName = "Delta St Value"
            Case 28
                ' "Delta Enrolment Information"
                SqlTempTableName = "ImportHoldingTable_DeltaEnrolmentInformation"
                FriendlyImportName = "Delta Enrol Info"
            Case 29
                ' "Delta Student Intervention"
                SqlTempTableName = "ImportHoldingTable_DeltaStudentIntervention"
                FriendlyImportName = "Delta St Interventn"
            Case 30
                ' "Delta Student Information Flag"
                SqlTempTableName = "ImportHoldingTable_DeltaStudentInformationFlag"
                FriendlyImportName = "Delta St Info Flag"
            Case 34
                ' "ILP Attendance by Register"
                SqlTempTableName = "ImportHoldingTable_ILP_AttendancePunctualityByRegister"
                FriendlyImportName = "ILP Attend By Reg"
            Case 35
                ' "ILP Attendance by Course"
                SqlTempTableName = "ImportHoldingTable_ILP_AttendancePunctualityByCourseCode"
                FriendlyImportName = "ILP Attend By Course"
            Case 36
                ' "Student Image"
                SqlTempTableName = "ImportHoldingTable_OGP_StudentImage"
                FriendlyImportName = "Student Image"

        End Select

        Try
            Using connection As New SqlConnection(m_strDBConnectionString)
                connection.Open()

                ' Clear Holding Table 
                Using clearTable As New SqlCommand("DELETE FROM " & SqlTempTableName, connection)
                    ' The holding table is emptied first, so the make-live procedure sees only
                    ' this run's rows. If the ID gave no table name, the command text is just
                    ' "DELETE FROM " and fails, and the Catch returns that failure as error text.
                    clearTable.CommandType = CommandType.Text
                    clearTable.CommandTimeout = GetDataSourceTimeout()
                    clearTable.ExecuteNonQuery()
                End Using

                ' No column mappings are set, so SqlBulkCopy matches columns by position. The
                ' typed table's columns, including any appended InYearPoint or ValueDate, must
                ' follow the holding table's column order.
                Using bulkCopy As SqlBulkCopy = New SqlBulkCopy(connection)
                    bulkCopy.DestinationTableName = SqlTempTableName

                    ' IDs 9, 10, 11, 12, 18 and 20 take their rows from the Eng/Mat table. Every
                    ' other ID uses mdt_StronglyTyped, so the transfer routine that fills the
                    ' right table must have run.
                    If ImportID = 20 Or ImportID = 18 Or ImportID = 12 Or ImportID = 11 Or ImportID = 10 Or ImportID = 9 Then
                        bulkCopy.WriteToServer(mdt_EngMat_StronglyTyped)
                    Else
                        bulkCopy.WriteToServer(mdt_StronglyTyped)
                    End If

                    ' Delete Enrolment Data for Academic Years included in ImportData BEFORE attempting to make live
                    If ImportID = 2 Then
                        ' This delete must come after the bulk copy, because its subquery reads
                        ' the academic years from the newly filled holding table. For example, if
                        ' the import holds rows for years A and B, every live Enrolment row for A
                        ' or B is removed, and rows for other years stay. The command runs on the
                        ' outer connection.
                        Using conn2 As SqlConnection = New SqlConnection(m_strDBConnectionString)
                            conn2.Open()

                            Using commOne As SqlCommand = New SqlCommand("DELETE Enrolment FROM Enrolment WHERE Enrolment.AcademicYearID IN (SELECT DISTINCT I.AcademicYearID FROM ImportHoldingTable_Enrolment I)", connection)
                                commOne.CommandType = CommandType.Text
                                commOne.CommandTimeout = GetDataSourceTimeout()
                                commOne.ExecuteNonQuery()
                            End Using

                            conn2.Close()
                            conn2.Dispose()
                        End Using
                    End If

                    ' Delete EngMatEnrolment Data for Academic Years included in ImportData BEFORE attempting to make live
                    If ImportID = 10 Then
                        Using conn3 As SqlConnection = New SqlConnection(m_strDBConnectionString)
                            conn3.Open()

                            ' Works the same way for ID 10: live EngMatEnrolment rows are removed
                            ' for each AcademicYearID found in ImportHoldingTable_EngMatEnrolment,
                            ' just after that table is filled.
                            Using commThree As SqlCommand = New SqlCommand("DELETE EngMatEnrolment FROM EngMatEnrolment WHERE EngMatEnrolment.AcademicYearID IN (SELECT DISTINCT I.AcademicYearID FROM ImportHoldingTable_EngMatEnrolment I)", connection)
                                commThree.CommandType = CommandType.Text
                                commThree.CommandTimeout = GetDataSourceTimeout()
                                commThree.ExecuteNonQuery()
                            End Using
                        End Using
                    End If

                    ' The procedure name comes from the holding table name. For example, ID 6
                    ' gives "sp_ImportHoldingTable_InYearGrade_MakeLive". Its result, empty or
                    ' "ERROR:" text, becomes this function's result.
                    ReturnValue = MakeSQLTempDataLive("sp_" & SqlTempTableName & "_MakeLive", strImportSource, FriendlyImportName, strImportDetails, strUserName)
                End Using
            End Using

        Catch ex As Exception
            ' Any failure, from the connection, the clearing delete, the bulk copy, the enrolment
            ' delete or MakeSQLTempDataLive's connection opening, ends here. The message and stack
            ' trace are returned instead of thrown.
            ReturnValue = "ERROR: CopyVerifiedImportDatatoTempTable " & ControlChars.NewLine & ex.Message & ControlChars.NewLine & ex.StackTrace
        End Try

        Return ReturnValue
    End Function

    ''' <summary>
    ''' Runs the named make-live procedure on its own new connection and returns an empty string, or
    ''' "ERROR:" text if the command fails. If the connection fails to open, that happens outside
    ''' the Try, so the exception reaches the caller.
    ''' </summary>
    Private Function MakeSQLTempDataLive(ByVal spName As String, ByVal strImportSource As String, ByVal strImportName As String, ByVal strImportDetails As String, ByVal strUserName As String) As String
        ' Run the stored procedure that makes the holding table data live
        Dim ReturnStr As String = ""

        Using connection As New SqlConnection(m_strDBConnectionString)
            connection.Open()

            ' Execute the stored procedure with its parameters.
            Try
                ' The four parameters are passed by position in the EXEC text, so the procedure
                ' must declare them in the order source, name, details, user.
                Using command As New SqlCommand("EXEC " & spName & " @ImportSource, @ImportName, @ImportDetails, @UserName", connection)
                    command.Parameters.Add("@ImportSource", SqlDbType.VarChar)
                    command.Parameters("@ImportSource").Value = strImportSource
                    command.Parameters.Add("@ImportName", SqlDbType.VarChar)
                    command.Parameters("@ImportName").Value = strImportName
                    command.Parameters.Add("@ImportDetails", SqlDbType.VarChar)
                    command.Parameters("@ImportDetails").Value = strImportDetails
                    command.Parameters.Add("@UserName", SqlDbType.VarChar)
                    command.Parameters("@UserName").Value = strUserName
                    command.CommandType = CommandType.Text
                    command.CommandTimeout = GetDataSourceTimeout()
                    command.ExecuteNonQuery()
                End Using
            Catch ex As Exception
                ' Only errors from building or running the command are caught here and turned into
                ' returned text.
                ReturnStr = "ERROR: MakeSQLTempDataLive " & ControlChars.NewLine & ex.Message & ControlChars.NewLine & ex.StackTrace
            End Try
        End Using
        Return ReturnStr
    End Function

#End Region

#Region "Get AcademicYears used in Enrolment Import"

    ''' <summary>
    ''' Returns the distinct AcademicYearID values found in _importTable. It works on a copy, so the
    ''' import table itself is not changed.
    ''' </summary>
    Private Function GetEnrolmentAcademicYears() As List(Of String)
        ' Get the AcademicYears used to update - by taking them from the Enrolment file that has been imported
        ' Create dataset and copy the import table to a new datatable
        Dim yearDs As New DataSet()
        Dim yearTable As DataTable = _importTable.Copy()

        ' Add datatable to dataset and then query it
        yearDs.Tables.Add(yearTable)

        ' Field(Of String) needs an AcademicYearID column that holds strings, or it throws. A
        ' DBNull year comes back as Nothing and can appear once in the list. Distinct compares the
        ' text exactly, so "2020" and "2020 " count as separate years.
        Dim AcademicYearsUsed As List(Of String) = (From r As DataRow In yearDs.Tables(0)
                                                     Select r.Field(Of String)("AcademicYearID")).Distinct().ToList

        yearTable = Nothing
        Return AcademicYearsUsed
    End Function

#End Region

#Region "Summarise to BandSummaries"
    ''' <summary>
    ''' Runs sp_populate_EstActVA once per academic year, in list order, on one shared connection.
    ''' It returns True when every call succeeds, and also returns True for an empty list.
    ''' </summary>
    Private Function SummariseData(ByVal strListAcYrIDs As List(Of String)) As Boolean
        Dim flgSuccess As Boolean = True
        Dim lp As String = ""

        ' Do the summary of the data here - one academic year at a time
        Using connection As New SqlConnection(m_strDBConnectionString)
            connection.Open()

            Try
                ' The first failing year stops the loop. Years already summarised stay done, the
                ' later ones are skipped, and the exception details are dropped.
                For Each lp In strListAcYrIDs
                    Using commSumm As SqlCommand = New SqlCommand("EXEC sp_populate_EstActVA @AcademicYearID", connection)
                        commSumm.Parameters.Add("@AcademicYearID", SqlDbType.VarChar)
                        ' If an entry in the list is Nothing, it is sent as an empty string
                        ' instead of a null parameter.
                        commSumm.Parameters("@AcademicYearID").Value = If(lp, "")
                        commSumm.CommandTimeout = GetDataSourceTimeout()
                        commSumm.CommandType = CommandType.Text
                        commSumm.ExecuteNonQuery()
                    End Using
                Next

            Catch ex As Exception
                flgSuccess = False
            End Try
        End Using
        Return flgSuccess
    End Function

#End Region

#Region "GetSingleSQLDataTable"

    ''' <summary>
    ''' Returns the first column of the first row as an Integer. It returns 0 for no rows, for a
    ''' null or blank value, or for a value that is not numeric, so a real 0 cannot be told apart
    ''' from "nothing found". Query errors from FillDatatable are thrown to the caller.
    ''' </summary>
    Private Function GetSingleSQLIntegerValue(ByVal SelectStr As String) As Integer
        Dim dt = FillDatatable(SelectStr)

        If dt.Rows().Count > 0 Then
            If String.IsNullOrWhiteSpace(dt.Rows(0).ItemArray(0).ToString()) Then
                Return 0
            Else
                If IsNumeric(dt.Rows(0).ItemArray(0)) Then
                    ' CInt rounds halves to the nearest even number, so 2.5 gives 2 and 3.5 gives
                    ' 4. A value beyond the Integer range throws an OverflowException.
                    Return CInt(dt.Rows(0).ItemArray(0))
                Else
                    Return 0
                End If
            End If
        Else
            Return 0
        End If
    End Function

    ''' <summary>
    ''' Returns the first column of the first row as text. It returns an empty string for no rows or
    ''' for a null or whitespace-only value. Query errors are thrown to the caller.
    ''' </summary>
    Private Function GetSingleSQLStringValue(ByVal SelectStr As String) As String
        Dim dt = FillDatatable(SelectStr)

        If dt.Rows().Count > 0 Then
            If String.IsNullOrWhiteSpace(dt.Rows(0).ItemArray(0).ToString()) Then
                Return ""
            Else
                Return CStr(dt.Rows(0).ItemArray(0))
            End If
        Else
            Return ""
        End If
    End Function

    ''' <summary>
    ''' SelectStr is executed as given, so it must be built only from fixed text. Errors are
    ''' passed to the caller. A query with no rows gives an empty table, which the callers above
    ''' turn into 0 or "".
    ''' </summary>
    Private Function FillDatatable(ByVal SelectStr As String) As DataTable
        Dim dt As New DataTable
        Try
            ' Fill the datatable from the select statement
            Using connection As New SqlConnection(m_strDBConnectionString)
                Using command As New SqlCommand(SelectStr, connection)
                    command.CommandType = CommandType.Text
                    command.CommandTimeout = GetDataSourceTimeout()

                    ' The connection is never opened here, because SqlDataAdapter.Fill opens a
                    ' closed connection itself and closes it again when it finishes.
                    Using SqlDa As SqlDataAdapter = New SqlDataAdapter(command)
                        Using dt
                            SqlDa.Fill(dt)
                        End Using
                    End Using
                End Using
            End Using

        Catch ex As Exception
            Throw
        End Try

        Return dt
    End Function

#End Region

End Module
