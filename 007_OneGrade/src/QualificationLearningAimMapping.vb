' Lists qualification-to-learning-aim mappings in a grid and lets the user delete mappings whose
' TableName is not QualificationLearningAim. A delete takes the row's TableName and TableID, looks
' up the qualification's ID from its WholeQualID, and removes the record through DeleteRecord. On
' success it remaps enrolments for that qualification, calls ResetEnrolmentGrades to put Grade
' back to OriginalGrade, and then remaps all academic years. Any error text from the mapping calls
' is collected and shown, the grid is refreshed, and an open Enrolment grid is refreshed too. A
' timer hides the success label after it has shown for a while.
Option Explicit On

Imports System.Data.SqlClient

Public Class QualificationLearningAimMapping

    Private mFormMode As Integer

    Public Property FormMode As Integer
        Get
            Return mFormMode
        End Get
        Set(value As Integer)
            mFormMode = value
        End Set
    End Property

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

        Try
            Dim cData As New DataSourceColumnSpecification
            ExtendedDataGridView1.DataSource = "vQualificationLearningAimMapping"
            ExtendedDataGridView1.ColumnArrayList = cData.vQualificationLearningAimMappingColumnList
            ExtendedDataGridView1.DefaultSortOrder = "MappingType ASC, WholeQualID ASC"
            ExtendedDataGridView1.ParentGridForm = Me
            ExtendedDataGridView1.BorderStyle = BorderStyle.None
            ExtendedDataGridView1.BindGrid()

        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try

    End Sub

    Private Sub btnDelete_Click(sender As Object, e As EventArgs) Handles btnDelete.Click
        Try
            ' SelectedRecordID is used only as the "row chosen" guard below. The ID that gets
            ' deleted comes from the row's TableID column, because the record may sit in whichever
            ' table TableName names.
            Dim lngRowIndex As Integer = ExtendedDataGridView1.SelectedRowIndex
            Dim lngTableID As Integer = ExtendedDataGridView1.SelectedRecordID
            Dim strTableName As String = ExtendedDataGridView1.SelectedCellValue(lngRowIndex, "TableName")
            Dim lngID As Integer = CInt(ExtendedDataGridView1.SelectedCellValue(lngRowIndex, "TableID"))
            Dim strWholeQualID As String = ExtendedDataGridView1.SelectedCellValue(lngRowIndex, "WholeQualID")
            Dim strLearningAimRef As String = ExtendedDataGridView1.SelectedCellValue(lngRowIndex, "LearningAimRef")
            Dim strCourseCode As String = ExtendedDataGridView1.SelectedCellValue(lngRowIndex, "CourseCode")
            ' Single quotes are doubled so a WholeQualID such as AB'1 becomes 'AB''1' in the SQL
            ' literal. The ID is read before the delete because the remapping calls need it
            ' afterwards.
            Dim lngQualificationID As Integer = SQLData.GetSingleSQLIntegerValue("SELECT ID FROM QualificationLookup WHERE WholeQualID = '" & strWholeQualID.Replace("'", "''") & "'")

            ' Nothing happens, and no message is shown, unless the selected record ID is positive.
            If lngTableID > 0 Then
                If strTableName = "QualificationLearningAim" Then
                    MsgBox("You cannot remove a DfE Mapping.", MsgBoxStyle.Exclamation, "OneGrade")
                Else
                    If MsgBox("Are you sure you want to delete this record (" & strWholeQualID & ", " & strLearningAimRef & " " & strCourseCode & ") - " & strTableName & "?" & vbCrLf & "This Qualification will be removed from all related enrolment records for all Academic Years to which it is mapped.", MsgBoxStyle.OkCancel Or MsgBoxStyle.Question, "Delete?") = MsgBoxResult.Ok Then
                        ' DeleteRecord returns False when the connection check fails or the delete
                        ' throws; it has already shown its own error in that case, so all
                        ' follow-up work is skipped.
                        If DeleteRecord(lngID, strTableName) = True Then
                            'Record deleted ok - confirm to the user
                            TimerDisplay.Interval = 4000
                            lblSaveInfo.Text = "The record was deleted successfully"
                            lblSaveInfo.Visible = True
                            TimerDisplay.Enabled = True

                            'Redo mappings for this Qualification (using any mapping that is still applicable based on the remaining records in the mapping table)
                            Dim strErr As String = ""
                            ' Non-empty returned text is treated as an error message; an empty
                            ' result means nothing gets reported.
                            strErr = EnrolmentMapping.Run_sp_MapEnrolmentGrade_forQualID(lngQualificationID)

                            'If a mapping was deleted then reset the original grades in the Enrolment that were forced to the system processing grade and map again.
                            If ResetEnrolmentGrades(lngQualificationID) Then
                                Dim strErr2 As String = EnrolmentMapping.Run_sp_Run_MapEnrolmentwithQualID_forallAcYrs()
                                ' Messages are joined with a line break when both calls report
                                ' errors; otherwise whichever one is non-empty is kept.
                                If Len(strErr2) > 0 Then strErr = If(Len(strErr) > 0, strErr & vbCrLf & strErr2, strErr2)
                            End If

                            If Len(strErr) > 0 Then
                                ErrMsgbox.Show(strErr, strErr)
                            End If

                            ExtendedDataGridView1.RefreshGrid()
                            ' Reselects a row near the old index, because the deleted row no
                            ' longer exists after the refresh.
                            ExtendedDataGridView1.SelectRowIndexAfterDelete(lngRowIndex)
                            ' The Enrolment grid is refreshed only when it is open and its details
                            ' form is not.
                            If FormHandler.IsFormOpen(Enrolment) And FormHandler.IsFormOpen(Enrolment_Details) = False Then Enrolment.GridRefresh()
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try

    End Sub

    ''' <summary>
    ''' Deletes the row with the given ID from the named table. The table name goes into the SQL
    ''' text, while the ID is sent as an integer parameter. When ConnectionOK is false it returns
    ''' False without trying.
    ''' </summary>
    Private Function DeleteRecord(ByVal TableID As Integer, ByVal TableName As String) As Boolean
        Dim DeleteOK As Boolean = False
        Dim cDBSvr As New DBConnectionString
        Dim strConnection As String = cDBSvr.DatabaseConnectionString

        If cDBSvr.ConnectionOK Then
            Try
                Using objConnection As New SqlConnection(strConnection)
                    Using objCommand As New SqlCommand("DELETE FROM " & TableName & " WHERE ID = @TableID", objConnection)
                        objCommand.Parameters.Add("@TableID", SqlDbType.Int)
                        objCommand.Parameters("@TableID").Value = TableID
                        objCommand.CommandType = CommandType.Text
                        objConnection.Open()
                        objCommand.ExecuteNonQuery()
                        objConnection.Close()
                    End Using
                End Using
                ' This is set once ExecuteNonQuery returns without an exception. The affected-row
                ' count is ignored, so a delete that matched zero rows still reports success.
                DeleteOK = True
            Catch ex As Exception
                ErrMsgbox.Show("There was a problem removing the record.  " & vbCrLf & vbCrLf & ex.Message, ex.StackTrace)
            Finally
            End Try

        End If

        Return DeleteOK

    End Function

    ''' <summary>
    ''' Sets Grade back to OriginalGrade on every Enrolment row with this QualificationID. It
    ''' returns True once the update has run, even if no rows matched, and shows its own error box
    ''' on failure.
    ''' </summary>
    Private Function ResetEnrolmentGrades(ByVal QualificationID As Integer) As Boolean
        Dim ResetOK As Boolean = False
        Dim cDBSvr As New DBConnectionString
        Dim strConnection As String = cDBSvr.DatabaseConnectionString

        If cDBSvr.ConnectionOK Then
            Try
                Using objConnection As New SqlConnection(strConnection)
                    Using objCommand As New SqlCommand("UPDATE Enrolment SET Grade = OriginalGrade WHERE Enrolment.QualificationID = @QualificationID", objConnection)
                        objCommand.Parameters.Add("@QualificationID", SqlDbType.Int)
                        objCommand.Parameters("@QualificationID").Value = QualificationID
                        objCommand.CommandType = CommandType.Text
                        objConnection.Open()
                        objCommand.ExecuteNonQuery()
                        objConnection.Close()
                    End Using
                End Using
                ResetOK = True
            Catch ex As Exception
                ErrMsgbox.Show("There was a problem resetting the Enrolment grades.  " & vbCrLf & vbCrLf & ex.Message, ex.StackTrace)
            Finally
            End Try

        End If

        Return ResetOK

    End Function

    ''' <summary>
    ''' Instance timer raised through WithEvents, so TimerDisplay_Tick fires after each Interval
    ''' while Enabled is true.
    ''' </summary>
    Friend WithEvents TimerDisplay As New Timer
    Private Sub TimerDisplay_Tick(sender As Object, e As EventArgs) Handles TimerDisplay.Tick
        ' Turning the timer off on the first tick makes the label hide once, instead of the
        ' handler firing again every interval.
        TimerDisplay.Enabled = False
        lblSaveInfo.Visible = False
    End Sub

End Class
