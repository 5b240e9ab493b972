' Checks that no teaching group code is linked to more than one course code within the same
' academic year. It runs up to three stages, each only if the ones before it found nothing. The
' first stage checks the import table alone. The second adds existing enrolments from vEnrolment,
' and runs only when system setting flag 8 is non-zero. The third adds English/Maths enrolments
' from vEngMatEnrolment. Every stage groups the rows of dt_AY, which grows as the stages import
' rows into it. Results are left in the form's return text, the stop flag and the conflicting-rows
' table.
Imports OneGrade
Imports System.Data.SqlClient

Namespace Global.OneGrade
Partial Public Class ImportData
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Reads the string columns AcademicYearID, CourseCode and TeachingGroupCode from the passed
    ''' table. It returns nothing; callers read m_str_CheckGroups_ReturnText,
    ''' m_bln_CheckGroups_StopImport and m_dt_CheckGroups_GroupsWithMorethanOneCourse afterwards.
    ''' </summary>
    Private Sub CheckTGDoesNotBelongtoMoreThanOneCourse(ByVal table As DataTable)
        'Checks that TeachingGroups do not belong to MORE THAN one CourseCode
        m_dt_CheckGroups_GroupsWithMorethanOneCourse.Clear()

        ' A run with no conflicts leaves empty text, StopImport False and an empty conflict table.
        m_str_CheckGroups_ReturnText = ""
        m_bln_CheckGroups_StopImport = False

        ' These three flags hold one result per stage. Because of the gating If blocks below, at
        ' most one of them can end up True.
        Dim ias_ExcelData_NotServer As Boolean = False
        Dim ips_ServerData_NotExcel As Boolean = False
        Dim blnImportPlusEngMatIssue As Boolean = False

        Dim dt_Excel_GroupsOK As New DataTable
        Dim dt_ExistingEnrolment_Groups_OK As New DataTable
        Dim dt_HTLEnrolment_Groups_OK As New DataTable

        Dim intCourseRow As Integer = 0

        m_str_CheckGroups_ReturnText = ""
        m_bln_CheckGroups_StopImport = False

        ' Null group codes become "" through If, so they fail the Length > 1 test along with
        ' one-character codes. Distinct works on values because every property is Key, so two
        ' identical import lines such as (2324, MAT, 10A) collapse into one row.
        Dim query = (From t1 In table Where If(t1.Field(Of String)("TeachingGroupCode"), "").Length > 1 Select New With {
                     Key .AcademicYearID = t1.Field(Of String)("AcademicYearID"),
                     Key .CourseCode = t1.Field(Of String)("CourseCode"),
                     Key .TeachingGroupCode = t1.Field(Of String)("TeachingGroupCode")
                    }).Distinct()

        ' The sort does not change the grouping result, but it keeps the reported rows in order by
        ' year, then group.
        Dim query2 = (From q In query Order By q.AcademicYearID, q.TeachingGroupCode)

        ' Takes every row, including those with no group code, so all academic years in the import
        ' reach the SQL filters.
        Dim query4 = (From t1 In table Select New With {
                             Key .AcademicYearID = t1.Field(Of String)("AcademicYearID")
            }).Distinct()

        Dim dt_AY As New DataTable
        dt_AY.Columns.Add("AcademicYearID", GetType(String))
        dt_AY.Columns.Add("CourseCode", GetType(String))
        dt_AY.Columns.Add("TeachingGroupCode", GetType(String))

        For Each q In query2
            If q.TeachingGroupCode.ToString = "" Then

            Else
                Dim rowResults As DataRow = dt_AY.NewRow
                rowResults("AcademicYearID") = q.AcademicYearID
                rowResults("CourseCode") = q.CourseCode
                rowResults("TeachingGroupCode") = q.TeachingGroupCode
                dt_AY.Rows.Add(rowResults)
            End If
        Next q
        intCourseRow = 0

        'Checks TeachingGroup does not belong to more Than One CourseCode
        Dim query3 = (From r In dt_AY
                      Group r By TeachingGroup = New With {Key .AcademicYearID = r(0), Key .TeachingGroupCode = r(2)}
                          Into rows = Group
                      Where rows.Count > 1
                      Select rows).ToList()

        ' Row 3 of each copied row records which stage found the conflict, so the user can tell
        ' the sources apart.
        dt_Excel_GroupsOK.Columns.Add(New DataColumn("AcademicYearID", GetType(String)))
        dt_Excel_GroupsOK.Columns.Add(New DataColumn("CourseCode", GetType(String)))
        dt_Excel_GroupsOK.Columns.Add(New DataColumn("TeachingGroupCode", GetType(String)))
        dt_Excel_GroupsOK.Columns.Add(New DataColumn("Source", GetType(String)))

        ' Each group in query3 holds dt_AY rows that share column 0 (year) and column 2 (group
        ' code). dt_AY is already distinct on all three columns, so a count above 1 means
        ' different course codes. For example, (2324, ENG, 10A) and (2324, MAT, 10A) form one
        ' group, and both rows are copied.
        For Each outerGroup In query3
            For Each innerGroup In outerGroup
                Dim rowinner As DataRow = dt_Excel_GroupsOK.NewRow

                rowinner(0) = innerGroup(0).ToString
                rowinner(1) = innerGroup(1).ToString
                rowinner(2) = innerGroup(2).ToString
                rowinner(3) = "from import dataset"
                dt_Excel_GroupsOK.Rows.Add(rowinner)
            Next
            intCourseRow += 1
        Next outerGroup

        ' Any conflict in the import itself sets this flag, and then neither database stage runs.
        If dt_Excel_GroupsOK.Rows.Count > 0 Then
            ias_ExcelData_NotServer = True
        End If

        Dim dt_ayearList As New DataTable

        dt_ayearList.Columns.Add("AcademicYearID", GetType(String))

        For Each q In query4
            Dim rowResults As DataRow = dt_ayearList.NewRow
            rowResults("AcademicYearID") = q.AcademicYearID
            dt_ayearList.Rows.Add(rowResults)
        Next

        ' Builds the placeholder text for the SQL IN clause. Each placeholder index is the list
        ' count before the Add, so three years give "@AY0,@AY1,@AY2,", and the values sit at the
        ' same indices in lstAcademicYearIDs.
        Dim list As String = ""
        Dim lstAcademicYearIDs As New List(Of String)
        For Each q In query4
            list = list & "@AY" & lstAcademicYearIDs.Count & ","
            lstAcademicYearIDs.Add(q.AcademicYearID)
        Next q

        list = list.Trim()
        ' Drops the trailing comma. If the table has no rows, list is empty, so Remove(-1) throws
        ' ArgumentOutOfRangeException.
        list = list.Remove(list.Length - 1)

        Dim bln_HTLImport As Boolean = False

        ' Any non-zero value of flag 8 enables the existing-enrolment stage. The same flag later
        ' picks the wording of the English/Maths message.
        bln_HTLImport = SQLData.GetSingleSQLIntegerValue("SELECT [VALUE] FROM SystemSettingFlag WHERE SystemSettingFlag.ID = 8") <> 0

        If bln_HTLImport = True And ias_ExcelData_NotServer = False Then
            Dim dt_Enrolments As New DataTable
            Dim connectionStringContainer As New DBConnectionString

            Dim connectionString As String = connectionStringContainer.DatabaseConnectionString
            Using connection = New SqlConnection(connectionString)
                ' Only the placeholder names are joined into the SQL text. The year values are
                ' bound as parameters in the loop below.
                Using command As New SqlCommand("SELECT DISTINCT AcademicYearID, StudentRef, CourseCode, TeachingGroupCode FROM vEnrolment WHERE LEN(ISNULL(TeachingGroupCode,'')) > 1 AND AcademicYearID IN (" & list & ")", connection)
                    command.CommandType = CommandType.Text
                    command.CommandTimeout = CInt(connectionStringContainer.Timeout)
                    For intParam As Integer = 0 To lstAcademicYearIDs.Count - 1
                        command.Parameters.AddWithValue("@AY" & intParam, If(lstAcademicYearIDs(intParam), ""))
                    Next intParam

                    Using da As New SqlDataAdapter(command)
                        Using dt_Enrolments
                            ' FillSchema loads the source columns first. Each column is then
                            ' forced to a writable String of length 50 before Fill, so the
                            ' Field(Of String) reads and the imports into dt_AY's string columns
                            ' all line up.
                            da.FillSchema(dt_Enrolments, SchemaType.Source)
                            Dim column As New DataColumn
                            For Each column In dt_Enrolments.Columns
                                column.DataType = Type.GetType("System.String")
                                column.MaxLength = 50
                                column.ReadOnly = False
                            Next column
                            da.Fill(dt_Enrolments)
                        End Using
                    End Using
                End Using
            End Using

            ' Projects each enrolment row with its StudentRef. The row count is unchanged at this
            ' step.
            Dim query5 = (From vEnrol In dt_Enrolments Where vEnrol.Field(Of String)("AcademicYearID").ToString = vEnrol.Field(Of String)("AcademicYearID").ToString Select New With {
                         .AcademicYearID = vEnrol.Field(Of String)("AcademicYearID"),
                         .StudentRef = vEnrol.Field(Of String)("StudentRef"),
                         .CourseCode = vEnrol.Field(Of String)("CourseCode"),
                         .TeachingGroupCode = vEnrol.Field(Of String)("TeachingGroupCode")
                        })


            Dim dt_EnrolAYs_NotExcel As New DataTable
            dt_EnrolAYs_NotExcel.Columns.Add("AcademicYearID", GetType(String))
            dt_EnrolAYs_NotExcel.Columns.Add("StudentRef", GetType(String))
            dt_EnrolAYs_NotExcel.Columns.Add("CourseCode", GetType(String))
            dt_EnrolAYs_NotExcel.Columns.Add("TeachingGroupCode", GetType(String))

            If query5.Count > 0 Then
                For Each q In query5
                    If q.TeachingGroupCode = "" Then

                    Else
                        Dim rowResults As DataRow = dt_EnrolAYs_NotExcel.NewRow
                        rowResults("AcademicYearID") = q.AcademicYearID
                        rowResults("StudentRef") = q.StudentRef
                        rowResults("CourseCode") = q.CourseCode
                        rowResults("TeachingGroupCode") = q.TeachingGroupCode
                        dt_EnrolAYs_NotExcel.Rows.Add(rowResults)
                    End If
                Next q
            End If

            ' Drops StudentRef before Distinct, so many students in one year, course and group
            ' collapse to a single triple.
            Dim query6 = (From t1 In dt_EnrolAYs_NotExcel Select New With {
                         Key .AcademicYearID = t1.Field(Of String)("AcademicYearID"),
                         Key .CourseCode = t1.Field(Of String)("CourseCode"),
                         Key .TeachingGroupCode = t1.Field(Of String)("TeachingGroupCode")
                        }).Distinct()

            Dim dt_AYEnrol_NotExcel As New DataTable
            dt_AYEnrol_NotExcel.Columns.Add("AcademicYearID", GetType(String))
            dt_AYEnrol_NotExcel.Columns.Add("CourseCode", GetType(String))
            dt_AYEnrol_NotExcel.Columns.Add("TeachingGroupCode", GetType(String))

            If query6.Count > 0 Then
                For Each q In query6
                    If q.TeachingGroupCode = "" Then

                    Else
                        Dim rowResults As DataRow = dt_AYEnrol_NotExcel.NewRow
                        rowResults("AcademicYearID") = q.AcademicYearID
                        rowResults("CourseCode") = q.CourseCode
                        rowResults("TeachingGroupCode") = q.TeachingGroupCode
                        dt_AYEnrol_NotExcel.Rows.Add(rowResults)
                    End If
                Next q
            End If

            ' ImportRow matches columns by name. This merges the server triples into the import
            ' triples, and because they are added to dt_AY itself they are still there for the
            ' English/Maths stage.
            For Each drAcademicYear As DataRow In dt_AYEnrol_NotExcel.Rows
                dt_AY.ImportRow(drAcademicYear)
            Next

            ' ToTable(True, ...) removes duplicate triples. Without it, a server row equal to an
            ' import row, such as (2324, MAT, 10A) from both sources, would form a group of two
            ' and be reported as a false conflict.
            Dim dt_AYsCourses As DataTable = dt_AY.DefaultView.ToTable(True, "AcademicYearID", "CourseCode", "TeachingGroupCode")

            intCourseRow = 0

            dt_ExistingEnrolment_Groups_OK.Columns.Add(New DataColumn("AcademicYearID", GetType(String)))
            dt_ExistingEnrolment_Groups_OK.Columns.Add(New DataColumn("CourseCode", GetType(String)))
            dt_ExistingEnrolment_Groups_OK.Columns.Add(New DataColumn("TeachingGroupCode", GetType(String)))
            dt_ExistingEnrolment_Groups_OK.Columns.Add(New DataColumn("Source", GetType(String)))

            ' Uses the same year-plus-group grouping as the import-only stage, now over the
            ' combined data.
            Dim query7 = (From r In dt_AYsCourses
                    Group r By TeachingGroup = New With {
                        Key .AcademicYearID = r(0),
                        Key .TeachingGroupCode = r(2)
                        }
                Into rows = Group
                Where rows.Count > 1
                Select rows).ToList()

            For Each outerGroup In query7
                For Each innerGroup In outerGroup
                    Dim rowinner As DataRow = dt_ExistingEnrolment_Groups_OK.NewRow

                    rowinner(0) = innerGroup(0).ToString
                    rowinner(1) = innerGroup(1).ToString
                    rowinner(2) = innerGroup(2).ToString
                    rowinner(3) = "from import dataset plus existing enrolment data"
                    dt_ExistingEnrolment_Groups_OK.Rows.Add(rowinner)
                Next
                intCourseRow += 1
            Next outerGroup

            If dt_ExistingEnrolment_Groups_OK.Rows.Count > 0 Then
                ips_ServerData_NotExcel = True
            End If

        End If

        'Check English and Maths for invalid groups
        If ias_ExcelData_NotServer = False And ips_ServerData_NotExcel = False Then
            ' This stage runs whether or not flag 8 is set. When the existing-enrolment stage also
            ' ran, dt_AY already holds those rows, so conflicts across all three sources are
            ' caught.
            Dim dt_EngMat_Enrolments As New DataTable
            Dim connectionStringContainer As New DBConnectionString

            Dim connectionString As String = connectionStringContainer.DatabaseConnectionString
            Using connection = New SqlConnection(connectionString)
                ' Uses the same year placeholders and parameter binding as the enrolment query,
                ' but selects only the three columns that dt_AY holds.
                Using command As New SqlCommand("SELECT DISTINCT AcademicYearID, CourseCode, TeachingGroupCode FROM vEngMatEnrolment WHERE LEN(ISNULL(TeachingGroupCode,'')) > 1 AND AcademicYearID IN (" & list & ")", connection)
                    command.CommandType = CommandType.Text
                    command.CommandTimeout = CInt(connectionStringContainer.Timeout)
                    For intParam As Integer = 0 To lstAcademicYearIDs.Count - 1
                        command.Parameters.AddWithValue("@AY" & intParam, If(lstAcademicYearIDs(intParam), ""))
                    Next intParam

                    Using da As New SqlDataAdapter(command)
                        Using dt_EngMat_Enrolments
                            da.FillSchema(dt_EngMat_Enrolments, SchemaType.Source)
                            Dim column As New DataColumn
                            For Each column In dt_EngMat_Enrolments.Columns
                                column.DataType = Type.GetType("System.String")
                                column.MaxLength = 50
                                column.ReadOnly = False
                            Next column
                            da.Fill(dt_EngMat_Enrolments)
                        End Using
                    End Using
                End Using
            End Using

            ' The result columns have the same names as dt_AY's, so ImportRow fills all three
            ' values directly.
            For Each drAcademicYear As DataRow In dt_EngMat_Enrolments.Rows
                dt_AY.ImportRow(drAcademicYear)
            Next

            ' Removes duplicates again before grouping, so English/Maths rows that repeat an
            ' existing triple do not count as a second course.
            Dim dt_AYsCourses As DataTable = dt_AY.DefaultView.ToTable(True, "AcademicYearID", "CourseCode", "TeachingGroupCode")

            intCourseRow = 0

            dt_HTLEnrolment_Groups_OK.Columns.Add(New DataColumn("AcademicYearID", GetType(String)))
            dt_HTLEnrolment_Groups_OK.Columns.Add(New DataColumn("CourseCode", GetType(String)))
            dt_HTLEnrolment_Groups_OK.Columns.Add(New DataColumn("TeachingGroupCode", GetType(String)))
            dt_HTLEnrolment_Groups_OK.Columns.Add(New DataColumn("Source", GetType(String)))

            Dim query7 = (From r In dt_AYsCourses
                    Group r By TeachingGroup = New With {
                        Key .AcademicYearID = r(0),
                        Key .TeachingGroupCode = r(2)
                        }
                Into rows = Group
                Where rows.Count > 1
                Select rows).ToList()

            For Each outerGroup In query7
                For Each innerGroup In outerGroup
                    Dim rowinner As DataRow = dt_HTLEnrolment_Groups_OK.NewRow

                    rowinner(0) = innerGroup(0).ToString
                    rowinner(1) = innerGroup(1).ToString
                    rowinner(2) = innerGroup(2).ToString
                    rowinner(3) = "from import dataset plus English/Maths enrolment data"
                    dt_HTLEnrolment_Groups_OK.Rows.Add(rowinner)
                Next
                intCourseRow += 1
            Next outerGroup

            ' Any row here means the English/Maths data, combined with what came before, gives a
            ' group more than one course code.
            If dt_HTLEnrolment_Groups_OK.Rows.Count > 0 Then
                blnImportPlusEngMatIssue = True
            End If

        End If

        ' The three stage flags cannot both be True, so exactly one of these blocks sets the
        ' result, or none does.
        If ias_ExcelData_NotServer = True Then
            m_str_CheckGroups_ReturnText = "There was a problem with the data being imported.  Some Groups belong to multiple course codes."
            m_bln_CheckGroups_StopImport = True
            ' Copy gives the field its own table, which replaces the one cleared at the start of
            ' the method.
            m_dt_CheckGroups_GroupsWithMorethanOneCourse = dt_Excel_GroupsOK.Copy
        End If

        If ips_ServerData_NotExcel = True Then
            ' The message points the user to the retain-existing-enrolments setting, since this
            ' conflict only appears when existing enrolments are merged in.
            m_str_CheckGroups_ReturnText = "There was a problem with the partial data being imported and the existing enrolments that will be kept.  Some Groups belong to multiple course codes." & vbCrLf & "Set the System Setting [Enrolment Import - Retain existing enrolments for students not being imported] to False. "
            m_bln_CheckGroups_StopImport = True
            m_dt_CheckGroups_GroupsWithMorethanOneCourse = dt_ExistingEnrolment_Groups_OK.Copy
        End If

        If blnImportPlusEngMatIssue = True Then
            ' When flag 8 is set, the message also recommends changing the retain setting.
            If bln_HTLImport = True Then
                m_str_CheckGroups_ReturnText = "The mixture of imported data plus existing English/Maths enrolment data results in some Groups belonging to multiple course codes." & vbCrLf & "It is recommended that the System Setting [Enrolment Import - Retain existing enrolments for students not being imported] is set to False."
            Else
                m_str_CheckGroups_ReturnText = "The mixture of imported data plus existing English/Maths enrolment data results in some Groups belonging to multiple course codes."
            End If

            m_bln_CheckGroups_StopImport = True
            ' The reported rows carry the English/Maths source label, and they may include triples
            ' from the import and from existing enrolments.
            m_dt_CheckGroups_GroupsWithMorethanOneCourse = dt_HTLEnrolment_Groups_OK.Copy
        End If

    End Sub
End Class
End Namespace
