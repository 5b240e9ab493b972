Imports OneGrade.SQLData
Imports System.Data.SqlClient
Imports System.Threading

Partial Public Class EngMatImportData
    Inherits System.Windows.Forms.Form

#Region "Returns And Variables"

#End Region

    ''' <summary>
    ''' Checks the import rows, then optionally the existing vEngMatEnrolment rows, then the
    ''' vEnrolment rows, for a teaching group used by more than one course in one academic year. The
    ''' input needs string columns AcademicYearID, CourseCode and TeachingGroupCode, since Field(Of
    ''' String) throws on other types. With no conflict the text is empty, StopImport is False and
    ''' the group table is empty.
    ''' </summary>
    Private Sub CheckTGDoesNotBelongtoMoreThanOneCourse(ByVal table As DataTable)

        ' The table is cleared rather than replaced, so with no conflict callers see the same
        ' table, now empty. It must already exist, or Clear throws. On a conflict the field is
        ' later set to a new copy instead.
        m_dt_CheckGroups_GroupsWithMorethanOneCourse.Clear()
        m_str_CheckGroups_ReturnText = ""
        m_bln_CheckGroups_StopImport = False

        ' First check the data to be imported to see if there is an issue
        '-----------------------------------------------------------------------

        Dim bln_Check_DataIssue_ImportOnly As Boolean = False
        Dim bln_Check_DataIssue_ImportPlusExistingEnrol As Boolean = False
        Dim bln_Check_DataIssue_ImportPlusAllEnrol As Boolean = False

        Dim dt_Check_GroupsWithMorethanOneCourse_ImportOnly As New DataTable
        Dim dt_Check_GroupsWithMorethanOneCourse_ImportPlusExistingEnrol As New DataTable
        Dim dt_Check_GroupsWithMorethanOneCourse_ImportPlusAllEnrol As New DataTable

        Dim int_Scratch_RowsAdded As Integer = 0
        Dim aryRows As DataRow

        m_str_CheckGroups_ReturnText = ""
        m_bln_CheckGroups_StopImport = False


        Dim dt_UniqueGroupCourse_Import As New DataTable
        ' The grouping below reads these columns by position (0 is the year, 2 the group), so the
        ' column order must stay. ImportRow and ToTable match by name.
        dt_UniqueGroupCourse_Import.Columns.Add("AcademicYearID", GetType(String))
        dt_UniqueGroupCourse_Import.Columns.Add("CourseCode", GetType(String))
        dt_UniqueGroupCourse_Import.Columns.Add("TeachingGroupCode", GetType(String))


        ' Codes of one character or fewer are skipped, matching the LEN(...) > 1 filter in both
        ' queries so both sides apply the same rule. Key fields give the anonymous type value
        ' equality, so Distinct keeps one row per year, course and group, however many students
        ' share it.
        For Each uniqueCourseGroup In (From t In table
                                       Where CStr(If(t.Field(Of String)("TeachingGroupCode"), "")).Length > 1
                                       Select New With {Key .AcademicYearID = t.Field(Of String)("AcademicYearID"),
                                                        Key .CourseCode = t.Field(Of String)("CourseCode"),
                                                        Key .TeachingGroupCode = t.Field(Of String)("TeachingGroupCode")}).Distinct().OrderBy(Function(x) x.AcademicYearID).ThenBy(Function(x) x.TeachingGroupCode)

            If uniqueCourseGroup.TeachingGroupCode.ToString <> "" Then
                Dim row_UniqueGroupCourse_New As DataRow
                row_UniqueGroupCourse_New = dt_UniqueGroupCourse_Import.NewRow

                row_UniqueGroupCourse_New("AcademicYearID") = uniqueCourseGroup.AcademicYearID
                row_UniqueGroupCourse_New("CourseCode") = uniqueCourseGroup.CourseCode
                row_UniqueGroupCourse_New("TeachingGroupCode") = uniqueCourseGroup.TeachingGroupCode

                dt_UniqueGroupCourse_Import.Rows.Add(row_UniqueGroupCourse_New)

            End If


        Next

        int_Scratch_RowsAdded = 0

        dt_Check_GroupsWithMorethanOneCourse_ImportOnly.Columns.Add(New DataColumn("AcademicYearID", GetType(String)))
        dt_Check_GroupsWithMorethanOneCourse_ImportOnly.Columns.Add(New DataColumn("CourseCode", GetType(String)))
        dt_Check_GroupsWithMorethanOneCourse_ImportOnly.Columns.Add(New DataColumn("TeachingGroupCode", GetType(String)))
        dt_Check_GroupsWithMorethanOneCourse_ImportOnly.Columns.Add(New DataColumn("Source", GetType(String)))

        ' Get Groups that have multiple course codes
        Dim grp_groupsImportOnly = (From r In dt_UniqueGroupCourse_Import
                                    Group r By groupField = New With {Key .f_s_AcademicYear = r(0), Key .f_s_GroupCode = r(2)}
                                    Into rows = Group
                                  Where rows.Count > 1
                            Select rows).ToList()

        ' Each list entry holds the rows of one year and group code that appear under more than
        ' one course. The rows are already distinct, so Count > 1 can only mean different courses.
        ' For example, (Y1, C1, G1) and (Y1, C2, G1) form one entry of two rows, and both rows are
        ' reported.
        For Each group As Object In grp_groupsImportOnly


            For Each courseGroup In group

                aryRows = dt_Check_GroupsWithMorethanOneCourse_ImportOnly.NewRow

                aryRows(0) = courseGroup(0).ToString
                aryRows(1) = courseGroup(1).ToString
                aryRows(2) = courseGroup(2).ToString
                aryRows(3) = "from import dataset"

                dt_Check_GroupsWithMorethanOneCourse_ImportOnly.Rows.Add(aryRows)

            Next


            int_Scratch_RowsAdded += 1

        Next

        ' Any reported row means the import data alone has a conflict, and this then stops both
        ' database checks from running.
        If dt_Check_GroupsWithMorethanOneCourse_ImportOnly.Rows.Count > 0 Then
            bln_Check_DataIssue_ImportOnly = True
        End If

        ' Get the Academic Year that exist in the input table


        Dim dt_AcademicYears As New DataTable
        ' Get the unique Academic Years that exist in the supplied data table
        '---------------------------------------------------------------------

        Dim uniqueAcademicYearIDs = From t In table
                                    Select New With {Key .AcademicYearID = t.Field(Of String)("AcademicYearID")}
                                    Distinct

        dt_AcademicYears.Columns.Add("AcademicYearID", GetType(String))


        ' uniqueAcademicYearIDs is a deferred query that runs again for each loop over the same
        ' table, so both loops see the same years in the same order.
        For Each uniqueAcademicYearID In uniqueAcademicYearIDs

            Dim row_AcademicYear_New As DataRow
            row_AcademicYear_New = dt_AcademicYears.NewRow()

            row_AcademicYear_New("AcademicYearID") = uniqueAcademicYearID.AcademicYearID

            dt_AcademicYears.Rows.Add(row_AcademicYear_New)

        Next


        Dim str_AcademicYears As String = ""
        Dim lst_AcademicYearIDs As New List(Of String)
        ' Builds one placeholder per year and keeps the values in the same order, so list index i
        ' feeds @AcademicYearIDi. With three years the text becomes
        ' "@AcademicYearID0,@AcademicYearID1,@AcademicYearID2," before the trailing comma is
        ' removed.
        For Each uniqueAcademicYearID In uniqueAcademicYearIDs
            str_AcademicYears = str_AcademicYears & "@AcademicYearID" & lst_AcademicYearIDs.Count & ","
            lst_AcademicYearIDs.Add(uniqueAcademicYearID.AcademicYearID)
        Next

        ' Drops the trailing comma. With an empty input table the string is empty and Remove(-1)
        ' throws, so the input must hold at least one row.
        str_AcademicYears = str_AcademicYears.Trim.Remove(str_AcademicYears.Length - 1)

        ' get from database VA Enrolments for the academic years in the input table
        '---------------------------------------------------------------------------

        Dim bln_KeepExistingEnrolmentsNotinStudentList As Boolean = False
        ' The integer setting is converted to Boolean, so any non-zero value counts as True.
        bln_KeepExistingEnrolmentsNotinStudentList = GetSingleSQLIntegerValue("SELECT [VALUE] FROM SystemSettingFlag WHERE SystemSettingFlag.ID = 8")

        ' Existing vEngMatEnrolment rows only matter when they are kept. An import-only conflict
        ' already stops the import, so the query is skipped in either case.
        If bln_KeepExistingEnrolmentsNotinStudentList And Not bln_Check_DataIssue_ImportOnly Then

            ' Get Groups in Data being imported plus existing VA enrolments (for Academic Years of the imported data )
            '------------------------------------------------------------------------------------------------------------

            Dim dtgroup1 As New DataTable

            Dim obj_DBConnectionString As New DBConnectionString
            Dim str_DB_ConnectionString As String = obj_DBConnectionString.DatabaseConnectionString
            Using sqlConnection1 As New SqlConnection(str_DB_ConnectionString)

                ' Year values go in as parameters; only the generated placeholder names are joined
                ' into the SQL text. StudentRef makes DISTINCT return one row per student, and
                ' these are reduced to year, course and group further down.
                Using command As New SqlCommand("SELECT DISTINCT AcademicYearID, StudentRef, CourseCode, TeachingGroupCode " +
                                                "FROM vEngMatEnrolment WHERE LEN(ISNULL(TeachingGroupCode,'')) > 1 " +
                                                "AND AcademicYearID IN (" + str_AcademicYears + ")",
                                                sqlConnection1)
                    command.CommandType = CommandType.Text
                    command.CommandTimeout = CInt(obj_DBConnectionString.Timeout)
                    For int_Param As Integer = 0 To lst_AcademicYearIDs.Count - 1
                        ' A year of Nothing is sent as an empty string rather than as a parameter
                        ' with no value.
                        command.Parameters.AddWithValue("@AcademicYearID" & int_Param, If(lst_AcademicYearIDs(int_Param), ""))
                    Next

                    Using da As New SqlDataAdapter(command)
                        ' Fill Dataset from Dataadapter.
                        Using dtgroup1
                            ' Every column is retyped to String before Fill, so the Field(Of
                            ' String) reads below do not throw when the view returns a non-string
                            ' type such as a numeric year.
                            da.FillSchema(dtgroup1, SchemaType.Source)

                            Dim col As New DataColumn
                            For Each col In dtgroup1.Columns
                                col.DataType = System.Type.GetType("System.String")
                                col.MaxLength = 50
                                col.ReadOnly = False
                            Next

                            da.Fill(dtgroup1)

                        End Using
                    End Using
                End Using

            End Using


            Dim UniqueGroupCoursePlusExistingVAEnrol = From vEnrol In dtgroup1
                                 Where vEnrol.Field(Of String)("TeachingGroupCode") IsNot ""
                                Select New With {Key .AcademicYearID = vEnrol.Field(Of String)("AcademicYearID"),
                                                 Key .StudentRef = vEnrol.Field(Of String)("StudentRef"),
                                                 Key .CourseCode = vEnrol.Field(Of String)("CourseCode"),
                                                 Key .TeachingGroupCode = vEnrol.Field(Of String)("TeachingGroupCode")}

            ' for each enrolment get the group and course codes - for comparison to what is being imported

            Dim dt_VArows As New DataTable
            dt_VArows.Columns.Add(New DataColumn("AcademicYearID", GetType(String)))
            dt_VArows.Columns.Add(New DataColumn("StudentRef", GetType(String)))
            dt_VArows.Columns.Add(New DataColumn("CourseCode", GetType(String)))
            dt_VArows.Columns.Add(New DataColumn("TeachingGroupCode", GetType(String)))

            If UniqueGroupCoursePlusExistingVAEnrol.Count > 0 Then
                For Each uniqueCourseGroup In UniqueGroupCoursePlusExistingVAEnrol

                    If uniqueCourseGroup.TeachingGroupCode <> "" Then
                        Dim row_VAgroups_New As DataRow
                        row_VAgroups_New = dt_VArows.NewRow
                        row_VAgroups_New("AcademicYearID") = uniqueCourseGroup.AcademicYearID
                        row_VAgroups_New("StudentRef") = uniqueCourseGroup.StudentRef
                        row_VAgroups_New("CourseCode") = uniqueCourseGroup.CourseCode
                        row_VAgroups_New("TeachingGroupCode") = uniqueCourseGroup.TeachingGroupCode

                        dt_VArows.Rows.Add(row_VAgroups_New)

                    End If

                Next

            End If

            ' We have a datatable with StudentID, SubjectCode and GroupCode for each existing enrolment

            Dim UniqueGroupCoursePlusExistingVAEnrol2 = From t1 In dt_VArows
                                                        Select New With {Key .AcademicYearID = t1.Field(Of String)("AcademicYearID"),
                                                                Key .CourseCode = t1.Field(Of String)("CourseCode"),
                                                                Key .TeachingGroupCode = t1.Field(Of String)("TeachingGroupCode")}
                                                            Distinct

            Dim dt_UniqueGroupCoursePlusExistingVAEnrol As New DataTable

            dt_UniqueGroupCoursePlusExistingVAEnrol.Columns.Add(New DataColumn("AcademicYearID", GetType(String)))
            dt_UniqueGroupCoursePlusExistingVAEnrol.Columns.Add(New DataColumn("CourseCode", GetType(String)))
            dt_UniqueGroupCoursePlusExistingVAEnrol.Columns.Add(New DataColumn("TeachingGroupCode", GetType(String)))

            If UniqueGroupCoursePlusExistingVAEnrol2.Count > 0 Then
                For Each uniqueCourseGroup In UniqueGroupCoursePlusExistingVAEnrol2

                    If uniqueCourseGroup.TeachingGroupCode <> "" Then
                        Dim row_GroupCoursesAYExisting As DataRow

                        row_GroupCoursesAYExisting = dt_UniqueGroupCoursePlusExistingVAEnrol.NewRow

                        row_GroupCoursesAYExisting("AcademicYearID") = uniqueCourseGroup.AcademicYearID
                        row_GroupCoursesAYExisting("CourseCode") = uniqueCourseGroup.CourseCode
                        row_GroupCoursesAYExisting("TeachingGroupCode") = uniqueCourseGroup.TeachingGroupCode

                        dt_UniqueGroupCoursePlusExistingVAEnrol.Rows.Add(row_GroupCoursesAYExisting)

                    End If
                Next

            End If

            ' add all of the unique AY-Course-Groups in dt_UniqueGroupCoursePlusExistingVAEnrol as rows to dt_UniqueGroupCourse_Import.   They will have to be checked
            For Each exRow As DataRow In dt_UniqueGroupCoursePlusExistingVAEnrol.Rows
                ' This adds the existing year, course and group rows to the import rows, so a
                ' triple present in both now appears twice. ToTable(True, ...) below removes such
                ' repeats. Without it the grouping would count (Y1, C1, G1) twice and report a
                ' group that has only one course.
                dt_UniqueGroupCourse_Import.ImportRow(exRow)
            Next

            ' Because dt_UniqueGroupCourse_Import now contains possible duplicates (if the existing VA enrolments have a group with the same code as being imported
            ' then that can't be caught here
            ' so... create another datatable that will contain all unique row from dt_UniqueGroupCourse_Import

            Dim dt_UniqueRowsOnly = dt_UniqueGroupCourse_Import.DefaultView.ToTable(True, "AcademicYearID", "CourseCode", "TeachingGroupCode")

            ' now group the datable dt-UniqueRowsUpOnly by the AY-CourseCode-Group' and find the multiples

            int_Scratch_RowsAdded = 0

            dt_Check_GroupsWithMorethanOneCourse_ImportPlusExistingEnrol.Columns.Add(New DataColumn("AcademicYearID", GetType(String)))
            dt_Check_GroupsWithMorethanOneCourse_ImportPlusExistingEnrol.Columns.Add(New DataColumn("CourseCode", GetType(String)))
            dt_Check_GroupsWithMorethanOneCourse_ImportPlusExistingEnrol.Columns.Add(New DataColumn("TeachingGroupCode", GetType(String)))
            dt_Check_GroupsWithMorethanOneCourse_ImportPlusExistingEnrol.Columns.Add(New DataColumn("Source", GetType(String)))


            ' Get Groups in Data being imported plus existing VA enrolments (for Academic Years of the imported data ) that have multiple course codes
            Dim group_ImportPlusExistingEnrol = (From r2 In dt_UniqueRowsOnly
                                        Group r2 By groupField2 = New With {Key .f_s_AY = r2(0), Key .f_s_GroupCode = r2(2)}
                                     Into rows = Group
                                     Where rows.Count > 1
                                                 Select rows).ToList()

            For Each ImportPlusExistingEnrol_group As Object In group_ImportPlusExistingEnrol


                For Each courseGroup In ImportPlusExistingEnrol_group

                    aryRows = dt_Check_GroupsWithMorethanOneCourse_ImportPlusExistingEnrol.NewRow

                    aryRows(0) = courseGroup(0).ToString
                    aryRows(1) = courseGroup(1).ToString
                    aryRows(2) = courseGroup(2).ToString
                    ' The Source text tells the user which check produced the row.
                    aryRows(3) = "from import dataset plus existing enrolment data"

                    dt_Check_GroupsWithMorethanOneCourse_ImportPlusExistingEnrol.Rows.Add(aryRows)

                Next

                int_Scratch_RowsAdded += 1

            Next

            If dt_Check_GroupsWithMorethanOneCourse_ImportPlusExistingEnrol.Rows.Count > 0 Then
                bln_Check_DataIssue_ImportPlusExistingEnrol = True
            End If

        End If


        ' This check runs whether or not the setting is on, so with the setting off it is the only
        ' database check. If the second check ran, dt_UniqueGroupCourse_Import already holds the
        ' vEngMatEnrolment rows as well, so they are included here too.
        If Not bln_Check_DataIssue_ImportOnly And Not bln_Check_DataIssue_ImportPlusExistingEnrol Then

            ' Get Groups in Data being imported plus all Enrolments (for Academic Years of the imported data )
            '------------------------------------------------------------------------------------------------------------

            ' Get all the Enrolments for the Admissions - Academic Year - Course - Group
            '-----------------------------------------------------------------------------

            Dim dtgroup2 As New DataTable

            Dim obj_DBConnectionString2 As New DBConnectionString
            Dim str_DB_ConnectionString2 As String = obj_DBConnectionString2.DatabaseConnectionString
            Using sqlConnection2 As New SqlConnection(str_DB_ConnectionString2)

                ' Reads vEnrolment rather than vEngMatEnrolment for the same years. Without
                ' StudentRef, DISTINCT already returns one row per year, course and group.
                Using command As New SqlCommand("SELECT DISTINCT AcademicYearID, CourseCode, TeachingGroupCode " +
                                                "FROM vEnrolment WHERE LEN(ISNULL(TeachingGroupCode,'')) > 1 " +
                                                "AND AcademicYearID IN (" + str_AcademicYears + ")",
                                                sqlConnection2)
                    command.CommandType = CommandType.Text
                    command.CommandTimeout = CInt(obj_DBConnectionString2.Timeout)
                    For int_Param As Integer = 0 To lst_AcademicYearIDs.Count - 1
                        command.Parameters.AddWithValue("@AcademicYearID" & int_Param, If(lst_AcademicYearIDs(int_Param), ""))
                    Next

                    Using da As New SqlDataAdapter(command)
                        ' Fill Dataset from Dataadapter.
                        Using dtgroup2
                            da.FillSchema(dtgroup2, SchemaType.Source)

                            Dim col As New DataColumn
                            For Each col In dtgroup2.Columns
                                col.DataType = System.Type.GetType("System.String")
                                col.MaxLength = 50
                                col.ReadOnly = False
                            Next

                            da.Fill(dtgroup2)

                        End Using
                    End Using
                End Using

            End Using


            ' add all of the unique AY-Course-Groups in dtgroup2 as rows to dt_UniqueGroupCourse_Import.   They will have to be checked
            For Each exRow As DataRow In dtgroup2.Rows
                ' ImportRow copies by column name, so the three names returned by the query must
                ' match those of dt_UniqueGroupCourse_Import.
                dt_UniqueGroupCourse_Import.ImportRow(exRow)
            Next

            ' Because dt_UniqueGroupCourse_Import now contains possible duplicates (if the existing enrolments have a group with the same code as being imported
            ' then that can't be caught here
            ' so... create another datatable that will contain all unique row from dt_UniqueGroupCourse_Import

            Dim dt_UniqueRowsOnly1 = dt_UniqueGroupCourse_Import.DefaultView.ToTable(True, "AcademicYearID", "CourseCode", "TeachingGroupCode")

            ' now group the datable dt-UniqueRowsUpOnly by the AY-CourseCode-Group' and find the multiples

            int_Scratch_RowsAdded = 0

            dt_Check_GroupsWithMorethanOneCourse_ImportPlusAllEnrol.Columns.Add(New DataColumn("AcademicYearID", GetType(String)))
            dt_Check_GroupsWithMorethanOneCourse_ImportPlusAllEnrol.Columns.Add(New DataColumn("CourseCode", GetType(String)))
            dt_Check_GroupsWithMorethanOneCourse_ImportPlusAllEnrol.Columns.Add(New DataColumn("TeachingGroupCode", GetType(String)))
            dt_Check_GroupsWithMorethanOneCourse_ImportPlusAllEnrol.Columns.Add(New DataColumn("Source", GetType(String)))


            ' Get Groups in Data being imported plus existing enrolments (for Academic Years of the imported data ) that have multiple course codes
            Dim group_ImportPlusAllEnrol = (From r3 In dt_UniqueRowsOnly1
                                        Group r3 By groupField2 = New With {Key .f_s_AY = r3(0), Key .f_s_GroupCode = r3(2)}
                                 Into rows = Group
                                Where rows.Count > 1
                                Select rows).ToList()

            For Each ImportPlusAllEnrol_group As Object In group_ImportPlusAllEnrol


                For Each courseGroup In ImportPlusAllEnrol_group

                    aryRows = dt_Check_GroupsWithMorethanOneCourse_ImportPlusAllEnrol.NewRow

                    aryRows(0) = courseGroup(0).ToString
                    aryRows(1) = courseGroup(1).ToString
                    aryRows(2) = courseGroup(2).ToString
                    aryRows(3) = "from import dataset plus VA enrolment data"

                    dt_Check_GroupsWithMorethanOneCourse_ImportPlusAllEnrol.Rows.Add(aryRows)

                Next


                int_Scratch_RowsAdded += 1

            Next

            If dt_Check_GroupsWithMorethanOneCourse_ImportPlusAllEnrol.Rows.Count > 0 Then
                bln_Check_DataIssue_ImportPlusAllEnrol = True
            End If

        End If


        ' Now act upon the results of the 3 foregoing checks
        '----------------------------------------------------

        If bln_Check_DataIssue_ImportOnly Then

            m_str_CheckGroups_ReturnText = "There was a problem with the data being imported.  Some Groups belong to multiple course codes."
            m_bln_CheckGroups_StopImport = True

            ' Set the DataTable to the dataset that contains the correct data
            m_dt_CheckGroups_GroupsWithMorethanOneCourse = dt_Check_GroupsWithMorethanOneCourse_ImportOnly.Copy

        End If


        ' At most one of the three flags can be True, because each later check runs only when the
        ' earlier ones found nothing. So these blocks never overwrite each other's message or
        ' table.
        If bln_Check_DataIssue_ImportPlusExistingEnrol Then

            ' This check runs only with the setting on, so turning the setting off stops the
            ' import from being combined with the kept enrolments.
            m_str_CheckGroups_ReturnText = "There was a problem with the partial data being imported and the existing enrolments that will be kept.  Some Groups belong to multiple course codes." + vbNewLine +
                                           "Set the System Setting [Enrolment Import - Retain existing enrolments for students not being imported] to False. "
            m_bln_CheckGroups_StopImport = True

            ' Set the DataTable to the dataset that contains the correct data
            m_dt_CheckGroups_GroupsWithMorethanOneCourse = dt_Check_GroupsWithMorethanOneCourse_ImportPlusExistingEnrol.Copy

        End If

        If bln_Check_DataIssue_ImportPlusAllEnrol Then

            ' This combination results in ALL of the existing enrolment data being overwritten.
            '----------------------------------------------------------------------------------
            ' If the Setting is FALSE then ALL enrolments will be overwritten by the import data -
            ' so the checks done here must do a full VA Enrolment replacement.

            ' If the setting is True then only those students being imported will have their enrolments replaced with the imported data.

            ' So here we are checking the import data plus all existing enrolments (not just existing enrolments for the students being imported.

            ' A recommendation here is that the System Setting [Enrolment Import - Retain existing enrolments for students not being imported] should be set to False

            If bln_KeepExistingEnrolmentsNotinStudentList Then
                ' The setting advice is added only when the setting is on, since with it off there
                ' is nothing to change.
                m_str_CheckGroups_ReturnText = "The mixture of imported data plus existing VA enrolment data results in some Groups belonging to multiple course codes." + vbNewLine +
                                               "It is recommended that the System Setting [Enrolment Import - Retain existing enrolments for students not being imported] is set to False."
            Else
                m_str_CheckGroups_ReturnText = "The mixture of imported data plus existing VA enrolment data results in some Groups belonging to multiple course codes."
            End If


            m_bln_CheckGroups_StopImport = True

            ' Set the DataTable to the dataset that contains the correct data
            m_dt_CheckGroups_GroupsWithMorethanOneCourse = dt_Check_GroupsWithMorethanOneCourse_ImportPlusAllEnrol.Copy

        End If


    End Sub

End Class
