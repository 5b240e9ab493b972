' Defines fixed column specifications for several tabular data sources: student flags, import
' history, job schedules, orphaned in-year grades, an error log, permission groups, and attendance
' and punctuality by register and by course. Each public read-only property only calls its private
' builder. Each builder makes one empty inner list per column and then fills each one with five
' strings in a fixed order: the field name, a number held as text, a lowercase .NET type name, a
' display caption and a "True" or "False" flag. The builders allocate new lists on every call, so
' no state is shared between reads. The position of an inner list in the outer list is that
' column's order.
Imports System.Data.SqlClient
Partial Public Class DataSourceColumnSpecification
    ''' <summary>
    ''' Builds 23 rows in which every caption repeats its field name exactly. The eighteen flag
    ''' columns split by type: StudentFlagValue1 to 12 are system.boolean and 13 to 18 are
    ''' system.string, so which flag number a value lands in decides how it is typed.
    ''' </summary>
    Private Function vDelta_StudentInformationFlagColumnArrayList() As List(Of List(Of String)) ' UPDATED 28/11/2018 v4.2.18
        ' The outer list's index is the column position, and every assignment below addresses a
        ' row by that index.
        Dim ReturnList As New List(Of List(Of String))
        ' The loop bound has to equal the highest index assigned below. Here 0 To 22 creates 23
        ' empty lists, indices 0 to 22. Writing ReturnList(23) without raising the bound throws
        ' ArgumentOutOfRangeException, and a bound set too high leaves inner lists with no entries
        ' at all.
        For i As Integer = 0 To 22
            ReturnList.Add(New List(Of String))
        Next
        ' The five Add calls fix the entry order that every row follows: name, numeric text, type
        ' name, caption, flag. Every ID row in these builders uses "1", system.int32 and "False".
        ReturnList(0).Add("ID") : ReturnList(0).Add("1") : ReturnList(0).Add("system.int32") : ReturnList(0).Add("ID") : ReturnList(0).Add("False")
        ReturnList(1).Add("AcademicYearID") : ReturnList(1).Add("50") : ReturnList(1).Add("system.string") : ReturnList(1).Add("AcademicYearID") : ReturnList(1).Add("True")
        ReturnList(2).Add("StudentRef") : ReturnList(2).Add("50") : ReturnList(2).Add("system.string") : ReturnList(2).Add("StudentRef") : ReturnList(2).Add("True")
        ReturnList(3).Add("Surname") : ReturnList(3).Add("50") : ReturnList(3).Add("system.string") : ReturnList(3).Add("Surname") : ReturnList(3).Add("True")
        ReturnList(4).Add("Forenames") : ReturnList(4).Add("50") : ReturnList(4).Add("system.string") : ReturnList(4).Add("Forenames") : ReturnList(4).Add("True")
        ' The boolean flag columns still carry "50" as their second entry, so that number does not
        ' follow from the type.
        ReturnList(5).Add("StudentFlagValue1") : ReturnList(5).Add("50") : ReturnList(5).Add("system.boolean") : ReturnList(5).Add("StudentFlagValue1") : ReturnList(5).Add("True")
        ReturnList(6).Add("StudentFlagValue2") : ReturnList(6).Add("50") : ReturnList(6).Add("system.boolean") : ReturnList(6).Add("StudentFlagValue2") : ReturnList(6).Add("True")
        ReturnList(7).Add("StudentFlagValue3") : ReturnList(7).Add("50") : ReturnList(7).Add("system.boolean") : ReturnList(7).Add("StudentFlagValue3") : ReturnList(7).Add("True")
        ReturnList(8).Add("StudentFlagValue4") : ReturnList(8).Add("50") : ReturnList(8).Add("system.boolean") : ReturnList(8).Add("StudentFlagValue4") : ReturnList(8).Add("True")
        ReturnList(9).Add("StudentFlagValue5") : ReturnList(9).Add("50") : ReturnList(9).Add("system.boolean") : ReturnList(9).Add("StudentFlagValue5") : ReturnList(9).Add("True")
        ReturnList(10).Add("StudentFlagValue6") : ReturnList(10).Add("50") : ReturnList(10).Add("system.boolean") : ReturnList(10).Add("StudentFlagValue6") : ReturnList(10).Add("True")
        ReturnList(11).Add("StudentFlagValue7") : ReturnList(11).Add("50") : ReturnList(11).Add("system.boolean") : ReturnList(11).Add("StudentFlagValue7") : ReturnList(11).Add("True")
        ReturnList(12).Add("StudentFlagValue8") : ReturnList(12).Add("50") : ReturnList(12).Add("system.boolean") : ReturnList(12).Add("StudentFlagValue8") : ReturnList(12).Add("True")
        ReturnList(13).Add("StudentFlagValue9") : ReturnList(13).Add("50") : ReturnList(13).Add("system.boolean") : ReturnList(13).Add("StudentFlagValue9") : ReturnList(13).Add("True")
        ReturnList(14).Add("StudentFlagValue10") : ReturnList(14).Add("50") : ReturnList(14).Add("system.boolean") : ReturnList(14).Add("StudentFlagValue10") : ReturnList(14).Add("True")
        ReturnList(15).Add("StudentFlagValue11") : ReturnList(15).Add("50") : ReturnList(15).Add("system.boolean") : ReturnList(15).Add("StudentFlagValue11") : ReturnList(15).Add("True")
        ReturnList(16).Add("StudentFlagValue12") : ReturnList(16).Add("50") : ReturnList(16).Add("system.boolean") : ReturnList(16).Add("StudentFlagValue12") : ReturnList(16).Add("True")
        ' From here to the last row the flag columns switch to system.string, even though the
        ' names continue the same numbered series.
        ReturnList(17).Add("StudentFlagValue13") : ReturnList(17).Add("50") : ReturnList(17).Add("system.string") : ReturnList(17).Add("StudentFlagValue13") : ReturnList(17).Add("True")
        ReturnList(18).Add("StudentFlagValue14") : ReturnList(18).Add("50") : ReturnList(18).Add("system.string") : ReturnList(18).Add("StudentFlagValue14") : ReturnList(18).Add("True")
        ReturnList(19).Add("StudentFlagValue15") : ReturnList(19).Add("50") : ReturnList(19).Add("system.string") : ReturnList(19).Add("StudentFlagValue15") : ReturnList(19).Add("True")
        ReturnList(20).Add("StudentFlagValue16") : ReturnList(20).Add("50") : ReturnList(20).Add("system.string") : ReturnList(20).Add("StudentFlagValue16") : ReturnList(20).Add("True")
        ReturnList(21).Add("StudentFlagValue17") : ReturnList(21).Add("50") : ReturnList(21).Add("system.string") : ReturnList(21).Add("StudentFlagValue17") : ReturnList(21).Add("True")
        ' Index 22 is the last row and matches the loop's upper bound. Any extra column must raise
        ' both.
        ReturnList(22).Add("StudentFlagValue18") : ReturnList(22).Add("50") : ReturnList(22).Add("system.string") : ReturnList(22).Add("StudentFlagValue18") : ReturnList(22).Add("True")
        ' No caching: each call allocates a new outer list and 23 new inner lists.
        Return ReturnList
    End Function
    ''' <summary>
    ''' Every Get runs the builder again, so two reads return distinct list objects and a caller
    ''' that edits one result does not change what later reads see.
    ''' </summary>
    Public ReadOnly Property vImport_LatestInformationColumnList() As List(Of List(Of String)) ' UPDATED 03/12/2018 v4.2.21
        Get
            Return vImport_LatestInformationColumnArrayList()
        End Get
    End Property
    ''' <summary>
    ''' Builds 9 rows. Unlike the student flag rows, these captions insert spaces ("ImportName"
    ''' becomes "Import Name"), so a caption cannot stand in for a field name.
    ''' </summary>
    Private Function vImport_LatestInformationColumnArrayList() As List(Of List(Of String)) ' UPDATED 03/12/2018 v4.2.21
        Dim ReturnList As New List(Of List(Of String))
        ' 0 To 8 creates the 9 inner lists filled at indices 0 to 8.
        For i As Integer = 0 To 8
            ReturnList.Add(New List(Of String))
        Next
        ReturnList(0).Add("ID") : ReturnList(0).Add("1") : ReturnList(0).Add("system.int32") : ReturnList(0).Add("ID") : ReturnList(0).Add("False")
        ReturnList(1).Add("ImportName") : ReturnList(1).Add("50") : ReturnList(1).Add("system.string") : ReturnList(1).Add("Import Name") : ReturnList(1).Add("True")
        ' ImportDate is the only system.datetime column in this specification.
        ReturnList(2).Add("ImportDate") : ReturnList(2).Add("50") : ReturnList(2).Add("system.datetime") : ReturnList(2).Add("Import Date") : ReturnList(2).Add("True")
        ' Four rows here carry "False" as the last entry (ID, ImportBy, OrderBy and
        ' CombinedImport), and the other five carry "True".
        ReturnList(3).Add("ImportBy") : ReturnList(3).Add("50") : ReturnList(3).Add("system.string") : ReturnList(3).Add("Import By") : ReturnList(3).Add("False")
        ReturnList(4).Add("ImportSource") : ReturnList(4).Add("50") : ReturnList(4).Add("system.string") : ReturnList(4).Add("Import Source") : ReturnList(4).Add("True")
        ' OrderBy is the only int32 column besides ID, and like ID it is flagged "False".
        ReturnList(5).Add("OrderBy") : ReturnList(5).Add("50") : ReturnList(5).Add("system.int32") : ReturnList(5).Add("Order By") : ReturnList(5).Add("False")
        ReturnList(6).Add("LastImportedAcYrIDs") : ReturnList(6).Add("50") : ReturnList(6).Add("system.string") : ReturnList(6).Add("Last Imported AcYr IDs") : ReturnList(6).Add("True")
        ReturnList(7).Add("ImportType") : ReturnList(7).Add("50") : ReturnList(7).Add("system.string") : ReturnList(7).Add("Import Type") : ReturnList(7).Add("True")
        ' CombinedImport is typed system.string, not system.boolean, so its values are held as
        ' text.
        ReturnList(8).Add("CombinedImport") : ReturnList(8).Add("50") : ReturnList(8).Add("system.string") : ReturnList(8).Add("Combined Import") : ReturnList(8).Add("False")
        Return ReturnList
    End Function
    ''' <summary>
    ''' Builds the job schedule specification again on every read, the same as the other properties.
    ''' </summary>
    Public ReadOnly Property JobScheduleColumnList() As List(Of List(Of String)) ' NEW 2019-01-21
        Get
            Return JobScheduleColumnArrayList()
        End Get
    End Property
    ''' <summary>
    ''' Builds 13 rows. Unlike the uniform "50" of the two builders above, the second entries here
    ''' range from 15 to 60, so each row's number must be set on its own when editing.
    ''' </summary>
    Private Function JobScheduleColumnArrayList() As List(Of List(Of String)) ' NEW 2019-01-21
        Dim ReturnList As New List(Of List(Of String))
        ' 0 To 12 yields indices 0 to 12, one per column assigned below.
        For i As Integer = 0 To 12
            ReturnList.Add(New List(Of String))
        Next
        ReturnList(0).Add("ID") : ReturnList(0).Add("1") : ReturnList(0).Add("system.int32") : ReturnList(0).Add("ID") : ReturnList(0).Add("False")
        ReturnList(1).Add("JobName") : ReturnList(1).Add("55") : ReturnList(1).Add("system.string") : ReturnList(1).Add("Job Name") : ReturnList(1).Add("True")
        ReturnList(2).Add("JobType") : ReturnList(2).Add("15") : ReturnList(2).Add("system.string") : ReturnList(2).Add("Job Type") : ReturnList(2).Add("True")
        ReturnList(3).Add("JobDescription") : ReturnList(3).Add("55") : ReturnList(3).Add("system.string") : ReturnList(3).Add("Job Description") : ReturnList(3).Add("True")
        ' The field name JobScheduleEnabled is shown under the shorter caption "Enabled"; only the
        ' first entry carries the data field's name.
        ReturnList(4).Add("JobScheduleEnabled") : ReturnList(4).Add("15") : ReturnList(4).Add("system.boolean") : ReturnList(4).Add("Enabled") : ReturnList(4).Add("True")
        ' The start date is system.datetime, but the matching start time on the next row is
        ' system.string. Code that combines them therefore has text to interpret, not a second
        ' date value.
        ReturnList(5).Add("StartExecution") : ReturnList(5).Add("20") : ReturnList(5).Add("system.datetime") : ReturnList(5).Add("Execution Start Date") : ReturnList(5).Add("True")
        ReturnList(6).Add("StartTimeExecution") : ReturnList(6).Add("20") : ReturnList(6).Add("system.string") : ReturnList(6).Add("Execution Start Time") : ReturnList(6).Add("True")
        ' StopExecution has no matching time column, unlike the start fields above.
        ReturnList(7).Add("StopExecution") : ReturnList(7).Add("25") : ReturnList(7).Add("system.datetime") : ReturnList(7).Add("Execution Stop Date") : ReturnList(7).Add("True")
        ReturnList(8).Add("ScheduleDays") : ReturnList(8).Add("60") : ReturnList(8).Add("system.string") : ReturnList(8).Add("Schedule Days") : ReturnList(8).Add("True")
        ReturnList(9).Add("ImportDetails") : ReturnList(9).Add("60") : ReturnList(9).Add("system.string") : ReturnList(9).Add("Import Details") : ReturnList(9).Add("True")
        ReturnList(10).Add("LastExecuted") : ReturnList(10).Add("25") : ReturnList(10).Add("system.datetime") : ReturnList(10).Add("Last Executed Date") : ReturnList(10).Add("True")
        ReturnList(11).Add("LastExecutionMessage") : ReturnList(11).Add("60") : ReturnList(11).Add("system.string") : ReturnList(11).Add("Last Execution Message") : ReturnList(11).Add("True")
        ' AddedToQueue is the last row. Every row in this builder except ID is flagged "True".
        ReturnList(12).Add("AddedToQueue") : ReturnList(12).Add("20") : ReturnList(12).Add("system.boolean") : ReturnList(12).Add("Added to Queue") : ReturnList(12).Add("True")
        Return ReturnList
    End Function
    ''' <summary>
    ''' Builds a new list of the orphaned in-year grade columns on each read.
    ''' </summary>
    Public ReadOnly Property OrphanedInYearGradesColumnList() As List(Of List(Of String)) ' NEW 06/04/2020 v4.42.03
        Get
            Return OrphanedInYearGradesColumnArrayList()
        End Get
    End Property
    ''' <summary>
    ''' Builds 23 rows, the same count as the student flag builder, but with its own loop bound that
    ''' must be kept in step with this builder's own highest index.
    ''' </summary>
    Private Function OrphanedInYearGradesColumnArrayList() As List(Of List(Of String)) ' NEW 06/04/2020 v4.42.03
        Dim ReturnList As New List(Of List(Of String))
        For i As Integer = 0 To 22
            ReturnList.Add(New List(Of String))
        Next
        ReturnList(0).Add("ID") : ReturnList(0).Add("1") : ReturnList(0).Add("system.int32") : ReturnList(0).Add("ID") : ReturnList(0).Add("False")
        ' AcademicYearID here uses "15" and "False", while the student flag specification gives
        ' the same field "50" and "True". Settings belong to each specification, not to the field
        ' name.
        ReturnList(1).Add("AcademicYearID") : ReturnList(1).Add("15") : ReturnList(1).Add("system.string") : ReturnList(1).Add("Academic Year ID") : ReturnList(1).Add("False")
        ReturnList(2).Add("StudentRef") : ReturnList(2).Add("25") : ReturnList(2).Add("system.string") : ReturnList(2).Add("Student Ref") : ReturnList(2).Add("True")
        ReturnList(3).Add("CourseCode") : ReturnList(3).Add("25") : ReturnList(3).Add("system.string") : ReturnList(3).Add("Course Code") : ReturnList(3).Add("True")
        ReturnList(4).Add("LearningAimRef") : ReturnList(4).Add("25") : ReturnList(4).Add("system.string") : ReturnList(4).Add("Learning Aim Ref") : ReturnList(4).Add("True")
        ' Point1 to Point12 form twelve consecutive grade rows sharing "10" and system.string.
        ' Inserting another point means shifting every later index up by one and raising the loop
        ' bound.
        ReturnList(5).Add("Point1_Grade") : ReturnList(5).Add("10") : ReturnList(5).Add("system.string") : ReturnList(5).Add("Point1 Grade") : ReturnList(5).Add("True")
        ReturnList(6).Add("Point2_Grade") : ReturnList(6).Add("10") : ReturnList(6).Add("system.string") : ReturnList(6).Add("Point2 Grade") : ReturnList(6).Add("True")
        ReturnList(7).Add("Point3_Grade") : ReturnList(7).Add("10") : ReturnList(7).Add("system.string") : ReturnList(7).Add("Point3 Grade") : ReturnList(7).Add("True")
        ReturnList(8).Add("Point4_Grade") : ReturnList(8).Add("10") : ReturnList(8).Add("system.string") : ReturnList(8).Add("Point4 Grade") : ReturnList(8).Add("True")
        ReturnList(9).Add("Point5_Grade") : ReturnList(9).Add("10") : ReturnList(9).Add("system.string") : ReturnList(9).Add("Point5 Grade") : ReturnList(9).Add("True")
        ReturnList(10).Add("Point6_Grade") : ReturnList(10).Add("10") : ReturnList(10).Add("system.string") : ReturnList(10).Add("Point6 Grade") : ReturnList(10).Add("True")
        ReturnList(11).Add("Point7_Grade") : ReturnList(11).Add("10") : ReturnList(11).Add("system.string") : ReturnList(11).Add("Point7 Grade") : ReturnList(11).Add("True")
        ReturnList(12).Add("Point8_Grade") : ReturnList(12).Add("10") : ReturnList(12).Add("system.string") : ReturnList(12).Add("Point8 Grade") : ReturnList(12).Add("True")
        ReturnList(13).Add("Point9_Grade") : ReturnList(13).Add("10") : ReturnList(13).Add("system.string") : ReturnList(13).Add("Point9 Grade") : ReturnList(13).Add("True")
        ReturnList(14).Add("Point10_Grade") : ReturnList(14).Add("10") : ReturnList(14).Add("system.string") : ReturnList(14).Add("Point10 Grade") : ReturnList(14).Add("True")
        ReturnList(15).Add("Point11_Grade") : ReturnList(15).Add("10") : ReturnList(15).Add("system.string") : ReturnList(15).Add("Point11 Grade") : ReturnList(15).Add("True")
        ReturnList(16).Add("Point12_Grade") : ReturnList(16).Add("10") : ReturnList(16).Add("system.string") : ReturnList(16).Add("Point12 Grade") : ReturnList(16).Add("True")
        ' PersonalTargetGrade goes back to "25" after the run of "10" grade rows.
        ReturnList(17).Add("PersonalTargetGrade") : ReturnList(17).Add("25") : ReturnList(17).Add("system.string") : ReturnList(17).Add("Personal Target Grade") : ReturnList(17).Add("True")
        ReturnList(18).Add("InYearGradeType") : ReturnList(18).Add("10") : ReturnList(18).Add("system.string") : ReturnList(18).Add("InYear Grade Type") : ReturnList(18).Add("True")
        ' Surname and Forenames come after the grade columns here, though other specifications
        ' list them near the start, so column order is set per specification.
        ReturnList(19).Add("Surname") : ReturnList(19).Add("30") : ReturnList(19).Add("system.string") : ReturnList(19).Add("Surname") : ReturnList(19).Add("True")
        ReturnList(20).Add("Forenames") : ReturnList(20).Add("30") : ReturnList(20).Add("system.string") : ReturnList(20).Add("Forenames") : ReturnList(20).Add("True")
        ' The field "Title" has the caption "Course Title", which shows that the first and fourth
        ' entries vary independently.
        ReturnList(21).Add("Title") : ReturnList(21).Add("50") : ReturnList(21).Add("system.string") : ReturnList(21).Add("Course Title") : ReturnList(21).Add("True")
        ReturnList(22).Add("LearningAimRefTitle") : ReturnList(22).Add("50") : ReturnList(22).Add("system.string") : ReturnList(22).Add("Learning Aim Title") : ReturnList(22).Add("True")
        Return ReturnList
    End Function
    ''' <summary>
    ''' Builds the error log column list anew on each read.
    ''' </summary>
    Public ReadOnly Property OGPErrorLogColumnList() As List(Of List(Of String)) ' NEW 26/06/2020 v4.44.02
        Get
            Return OGPErrorLogColumnArrayList()
        End Get
    End Property
    ''' <summary>
    ''' Builds 6 rows; 0 To 5 in the loop covers indices 0 to 5.
    ''' </summary>
    Private Function OGPErrorLogColumnArrayList() As List(Of List(Of String)) ' NEW 26/06/2020 v4.44.02
        Dim ReturnList As New List(Of List(Of String))
        For i As Integer = 0 To 5
            ReturnList.Add(New List(Of String))
        Next
        ReturnList(0).Add("ID") : ReturnList(0).Add("1") : ReturnList(0).Add("system.int32") : ReturnList(0).Add("ID") : ReturnList(0).Add("False")
        ' ErrorWhen is a datetime column shown under the generic caption "Date".
        ReturnList(1).Add("ErrorWhen") : ReturnList(1).Add("15") : ReturnList(1).Add("system.datetime") : ReturnList(1).Add("Date") : ReturnList(1).Add("True")
        ReturnList(2).Add("Username") : ReturnList(2).Add("25") : ReturnList(2).Add("system.string") : ReturnList(2).Add("Username") : ReturnList(2).Add("True")
        ReturnList(3).Add("CallingRoutine") : ReturnList(3).Add("25") : ReturnList(3).Add("system.string") : ReturnList(3).Add("Calling Routine") : ReturnList(3).Add("True")
        ReturnList(4).Add("ErrorDetails") : ReturnList(4).Add("25") : ReturnList(4).Add("system.string") : ReturnList(4).Add("Error Details") : ReturnList(4).Add("True")
        ' Callstack, like the other text columns here, uses "25" and system.string with the flag
        ' set to "True".
        ReturnList(5).Add("Callstack") : ReturnList(5).Add("25") : ReturnList(5).Add("system.string") : ReturnList(5).Add("Callstack") : ReturnList(5).Add("True")
        Return ReturnList
    End Function
    ''' <summary>
    ''' Builds the permission group column list anew on each read.
    ''' </summary>
    Public ReadOnly Property PermissionGroupColumnList() As List(Of List(Of String)) ' NEW 30/06/2020 v4.44.04
        Get
            Return PermissionGroupColumnArrayList()
        End Get
    End Property
    ''' <summary>
    ''' Builds 6 rows, two of which are integer key columns.
    ''' </summary>
    Private Function PermissionGroupColumnArrayList() As List(Of List(Of String)) ' NEW 30/06/2020 v4.44.04
        Dim ReturnList As New List(Of List(Of String))
        For i As Integer = 0 To 5
            ReturnList.Add(New List(Of String))
        Next
        ReturnList(0).Add("ID") : ReturnList(0).Add("1") : ReturnList(0).Add("system.int32") : ReturnList(0).Add("ID") : ReturnList(0).Add("False")
        ' PermissionGroupID copies the ID row's pattern exactly ("1", system.int32, "False"),
        ' making it the second row here with that combination.
        ReturnList(1).Add("PermissionGroupID") : ReturnList(1).Add("1") : ReturnList(1).Add("system.int32") : ReturnList(1).Add("PermissionGroupID") : ReturnList(1).Add("False")
        ReturnList(2).Add("PermissionGroupName") : ReturnList(2).Add("25") : ReturnList(2).Add("system.string") : ReturnList(2).Add("PermissionGroupName") : ReturnList(2).Add("True")
        ' The caption drops "Name" from the field name, so looking a row up by caption would not
        ' find "PermissionGroupTypeName".
        ReturnList(3).Add("PermissionGroupTypeName") : ReturnList(3).Add("25") : ReturnList(3).Add("system.string") : ReturnList(3).Add("PermissionGroupType") : ReturnList(3).Add("True")
        ' IsActive and IsSystem are system.boolean while keeping "25" as their second entry.
        ReturnList(4).Add("IsActive") : ReturnList(4).Add("25") : ReturnList(4).Add("system.boolean") : ReturnList(4).Add("Is Active") : ReturnList(4).Add("True")
        ReturnList(5).Add("IsSystem") : ReturnList(5).Add("25") : ReturnList(5).Add("system.boolean") : ReturnList(5).Add("Is System") : ReturnList(5).Add("True")
        Return ReturnList
    End Function
    ''' <summary>
    ''' Builds the per-register attendance column list anew on each read.
    ''' </summary>
    Public ReadOnly Property ILP_AttendancePunctualityByRegisterColumnList() As List(Of List(Of String)) ' NEW 20/03/2022 v6.0.04
        Get
            Return ILP_AttendancePunctualityByRegisterColumnArrayList()
        End Get
    End Property
    ''' <summary>
    ''' Builds 19 rows; 0 To 18 in the loop creates exactly the indices assigned.
    ''' </summary>
    Private Function ILP_AttendancePunctualityByRegisterColumnArrayList() As List(Of List(Of String)) ' NEW 20/03/2022 v6.0.04
        Dim ReturnList As New List(Of List(Of String))
        For i As Integer = 0 To 18
            ReturnList.Add(New List(Of String))
        Next
        ReturnList(0).Add("ID") : ReturnList(0).Add("1") : ReturnList(0).Add("system.int32") : ReturnList(0).Add("ID") : ReturnList(0).Add("False")
        ' OGP_StudentID follows the ID pattern ("1", system.int32, "False") and sits right after
        ' ID.
        ReturnList(1).Add("OGP_StudentID") : ReturnList(1).Add("1") : ReturnList(1).Add("system.int32") : ReturnList(1).Add("OGP_StudentID") : ReturnList(1).Add("False")
        ReturnList(2).Add("AcademicYearID") : ReturnList(2).Add("25") : ReturnList(2).Add("system.string") : ReturnList(2).Add("AcademicYearID") : ReturnList(2).Add("True")
        ReturnList(3).Add("StudentRef") : ReturnList(3).Add("25") : ReturnList(3).Add("system.string") : ReturnList(3).Add("StudentRef") : ReturnList(3).Add("True")
        ReturnList(4).Add("Forenames") : ReturnList(4).Add("25") : ReturnList(4).Add("system.string") : ReturnList(4).Add("Forenames") : ReturnList(4).Add("True")
        ReturnList(5).Add("Surname") : ReturnList(5).Add("25") : ReturnList(5).Add("system.string") : ReturnList(5).Add("Surname") : ReturnList(5).Add("True")
        ' RegisterDescription has "100", the largest second entry in this specification.
        ReturnList(6).Add("RegisterDescription") : ReturnList(6).Add("100") : ReturnList(6).Add("system.string") : ReturnList(6).Add("Register Description") : ReturnList(6).Add("True")
        ' The four count columns are system.int32, while the percentage and punctuality columns
        ' that follow are system.decimal.
        ReturnList(7).Add("PossibleAttendance") : ReturnList(7).Add("25") : ReturnList(7).Add("system.int32") : ReturnList(7).Add("Possible Attendance") : ReturnList(7).Add("True")
        ReturnList(8).Add("NumAttended") : ReturnList(8).Add("25") : ReturnList(8).Add("system.int32") : ReturnList(8).Add("Num Attended") : ReturnList(8).Add("True")
        ReturnList(9).Add("NumAuthorisedAbsence") : ReturnList(9).Add("25") : ReturnList(9).Add("system.int32") : ReturnList(9).Add("Num Authorised Absence") : ReturnList(9).Add("True")
        ReturnList(10).Add("NumLate") : ReturnList(10).Add("25") : ReturnList(10).Add("system.int32") : ReturnList(10).Add("Num Late") : ReturnList(10).Add("True")
        ReturnList(11).Add("RecentAttendancePercent") : ReturnList(11).Add("25") : ReturnList(11).Add("system.decimal") : ReturnList(11).Add("Recent Attendance Percent") : ReturnList(11).Add("True")
        ReturnList(12).Add("AttendancePercent") : ReturnList(12).Add("25") : ReturnList(12).Add("system.decimal") : ReturnList(12).Add("Attendance Percent") : ReturnList(12).Add("True")
        ' The field name ends in "_WithAuth", but the caption spells out a longer label, again
        ' showing caption and field name are set separately.
        ReturnList(13).Add("AttendancePercent_WithAuth") : ReturnList(13).Add("25") : ReturnList(13).Add("system.decimal") : ReturnList(13).Add("Attendance Percent With Auth Abs") : ReturnList(13).Add("True")
        ReturnList(14).Add("Punctuality") : ReturnList(14).Add("25") : ReturnList(14).Add("system.decimal") : ReturnList(14).Add("Punctuality") : ReturnList(14).Add("True")
        ' Three date columns close the numeric block: last attended, last expected and last
        ' imported.
        ReturnList(15).Add("LastAttendedDate") : ReturnList(15).Add("25") : ReturnList(15).Add("system.datetime") : ReturnList(15).Add("Last Attended Date") : ReturnList(15).Add("True")
        ReturnList(16).Add("LastExpectedDate") : ReturnList(16).Add("25") : ReturnList(16).Add("system.datetime") : ReturnList(16).Add("Last Expected Date") : ReturnList(16).Add("True")
        ReturnList(17).Add("LastImportedDate") : ReturnList(17).Add("25") : ReturnList(17).Add("system.datetime") : ReturnList(17).Add("Last Imported Date") : ReturnList(17).Add("True")
        ' TotalsRow is a system.string column at the final index 18, matching the loop bound.
        ReturnList(18).Add("TotalsRow") : ReturnList(18).Add("25") : ReturnList(18).Add("system.string") : ReturnList(18).Add("Totals Row") : ReturnList(18).Add("True")
        Return ReturnList
    End Function
    ''' <summary>
    ''' Builds the per-course attendance column list anew on each read.
    ''' </summary>
    Public ReadOnly Property ILP_AttendancePunctualityByCourseColumnList() As List(Of List(Of String)) ' NEW 20/03/2022 v6.0.04
        Get
            Return ILP_AttendancePunctualityByCourseColumnArrayList()
        End Get
    End Property
    ''' <summary>
    ''' Builds 13 rows. The first six mirror the register specification's order, with
    ''' OGP_EnrolmentID in place of OGP_StudentID.
    ''' </summary>
    Private Function ILP_AttendancePunctualityByCourseColumnArrayList() As List(Of List(Of String)) ' NEW 20/03/2022 v6.0.04
        Dim ReturnList As New List(Of List(Of String))
        For i As Integer = 0 To 12
            ReturnList.Add(New List(Of String))
        Next
        ReturnList(0).Add("ID") : ReturnList(0).Add("1") : ReturnList(0).Add("system.int32") : ReturnList(0).Add("ID") : ReturnList(0).Add("False")
        ' OGP_EnrolmentID repeats the key pattern of "1", system.int32 and "False".
        ReturnList(1).Add("OGP_EnrolmentID") : ReturnList(1).Add("1") : ReturnList(1).Add("system.int32") : ReturnList(1).Add("OGP_EnrolmentID") : ReturnList(1).Add("False")
        ReturnList(2).Add("AcademicYearID") : ReturnList(2).Add("25") : ReturnList(2).Add("system.string") : ReturnList(2).Add("AcademicYearID") : ReturnList(2).Add("True")
        ReturnList(3).Add("StudentRef") : ReturnList(3).Add("25") : ReturnList(3).Add("system.string") : ReturnList(3).Add("StudentRef") : ReturnList(3).Add("True")
        ReturnList(4).Add("Forenames") : ReturnList(4).Add("25") : ReturnList(4).Add("system.string") : ReturnList(4).Add("Forenames") : ReturnList(4).Add("True")
        ReturnList(5).Add("Surname") : ReturnList(5).Add("25") : ReturnList(5).Add("system.string") : ReturnList(5).Add("Surname") : ReturnList(5).Add("True")
        ReturnList(6).Add("CourseCode") : ReturnList(6).Add("25") : ReturnList(6).Add("system.string") : ReturnList(6).Add("Course Code") : ReturnList(6).Add("True")
        ' "Title" again has the caption "Course Title", but with "100" here against "50" in the
        ' orphaned grades specification.
        ReturnList(7).Add("Title") : ReturnList(7).Add("100") : ReturnList(7).Add("system.string") : ReturnList(7).Add("Course Title") : ReturnList(7).Add("True")
        ' Average attendance and punctuality are system.decimal, matching the percentage columns
        ' of the register specification.
        ReturnList(8).Add("AverageAttendance") : ReturnList(8).Add("25") : ReturnList(8).Add("system.decimal") : ReturnList(8).Add("Average Attendance") : ReturnList(8).Add("True")
        ReturnList(9).Add("AveragePunctuality") : ReturnList(9).Add("25") : ReturnList(9).Add("system.decimal") : ReturnList(9).Add("Average Punctuality") : ReturnList(9).Add("True")
        ' These three date columns use the same names, types and captions as in the register
        ' specification, ending at index 12 to match the loop bound.
        ReturnList(10).Add("LastAttendedDate") : ReturnList(10).Add("25") : ReturnList(10).Add("system.datetime") : ReturnList(10).Add("Last Attended Date") : ReturnList(10).Add("True")
        ReturnList(11).Add("LastExpectedDate") : ReturnList(11).Add("25") : ReturnList(11).Add("system.datetime") : ReturnList(11).Add("Last Expected Date") : ReturnList(11).Add("True")
        ReturnList(12).Add("LastImportedDate") : ReturnList(12).Add("25") : ReturnList(12).Add("system.datetime") : ReturnList(12).Add("Last Imported Date") : ReturnList(12).Add("True")
        Return ReturnList
    End Function

End Class
