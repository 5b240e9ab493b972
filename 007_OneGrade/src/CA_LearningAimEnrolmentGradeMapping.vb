''' <summary>
''' Lists grade mapping rows from a view in a grid and lets the user delete one row. The constructor
''' configures the grid and binds it. The delete handler reads the selected row and asks for
''' confirmation, then calls DeleteRecord. Only after a successful delete does it show a timed
''' status label, run enrolment grade remapping for the row's aim reference, and refresh the grids.
''' TimerDisplay hides the label again when it ticks.
''' </summary>
Public Class CA_LearningAimEnrolmentGradeMapping


    Private mFormMode As Integer
    Property FormMode() As Integer
        Get
            Return mFormMode
        End Get
        Set(ByVal value As Integer)
            mFormMode = value
        End Set
    End Property


    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.

        Try

            ' The view name, column list and sort are set before BindGrid so that binding uses
            ' them. Exceptions are shown rather than rethrown, so the form is still created.
            Dim dscs As New DataSourceColumnSpecification

            ExtendedDataGridView1.DataSource = "vCA_LearningAimEnrolmentGradeMapping"
            ExtendedDataGridView1.ColumnArrayList = dscs.vCA_LearningAimEnrolmentGradeMappingColumnList
            ExtendedDataGridView1.DefaultSortOrder = "CA_LearningAimRef ASC, OriginalGrade ASC"
            ExtendedDataGridView1.ParentGridForm = Me
            ExtendedDataGridView1.BorderStyle = BorderStyle.None
            ExtendedDataGridView1.BindGrid()


        Catch ex As Exception
           ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    Private Sub btnDelete_Click(sender As Object, e As EventArgs) Handles btnDelete.Click

        Try
            Dim RowIndex As Integer
            Dim CA_LearningAimID As Integer
            Dim CA_LearningAimRef As String
            Dim Newgrade As String
            Dim OriginalGrade As String

            ' The row index and the cell values are read before the delete, because the row is
            ' gone after RefreshGrid and the index is needed to reselect a row.
            RowIndex = ExtendedDataGridView1.SelectedRowIndex
            CA_LearningAimID = ExtendedDataGridView1.SelectedRecordID
            CA_LearningAimRef = ExtendedDataGridView1.SelectedCellValue(RowIndex, "CA_LearningAimRef")
            Newgrade = ExtendedDataGridView1.SelectedCellValue(RowIndex, "NewGrade")
            OriginalGrade = ExtendedDataGridView1.SelectedCellValue(RowIndex, "OriginalGrade")


            ' A record ID of zero or less is treated as no usable selection, and nothing further
            ' happens.
            If CA_LearningAimID > 0 Then

                Dim response = MsgBox("Are you sure you want to delete this record (" + CA_LearningAimRef + " - " + OriginalGrade + "  - " + Newgrade + ") ?" + vbCrLf + "All Enrolment records mapped to this CA_LearningAimref whose original grade was equal to the OldGrade and whose current grade is equal to the New grade will have their grades set to their original grade.", MsgBoxStyle.OkCancel Or MsgBoxStyle.Question Or MsgBoxStyle.DefaultButton1, "Delete?")
                If response = MsgBoxResult.Ok Then
                    ' On a False result the error has already been shown inside DeleteRecord, so
                    ' nothing more is done here.
                    If DeleteRecord(CA_LearningAimID) Then
                        TimerDisplay.Interval = 4000
                        lblSaveInfo.Text = "The record was deleted successfully"
                        lblSaveInfo.Visible = True
                        TimerDisplay.Enabled = True

                        'Update each Enrolment mapped to CA_LearningAimRef
                        Dim EnrolmentMapperror As String = ""
                        ' The aim reference captured earlier drives the remapping. A non-empty
                        ' returned string is treated as an error message.
                        EnrolmentMapperror = EnrolmentMapping.Run_sp_MapEnrolmentGrade_forCA_LearningAimRef(CA_LearningAimRef)
                        If Len(EnrolmentMapperror) > 0 Then
                            ErrMsgbox.Show(EnrolmentMapperror, EnrolmentMapperror)
                        End If


                        ExtendedDataGridView1.RefreshGrid()
                        ExtendedDataGridView1.SelectRowIndexAfterDelete(RowIndex)

                        ' The Enrolment grid is refreshed only when the Enrolment form is open and
                        ' Enrolment_Details is not open.
                        If IsFormOpen(Enrolment) And Not IsFormOpen(Enrolment_Details) Then
                            Enrolment.GridRefresh()

                        End If

                    End If
                End If
            End If


        Catch ex As Exception
           ErrMsgbox.Show(ex.Message, ex.StackTrace)

        End Try


    End Sub

    ''' <summary>
    ''' Deletes one row by ID through a parameterised command. It returns True once the command runs
    ''' without throwing, even if no row matched. It returns False if the connection check fails or
    ''' if an exception occurs.
    ''' </summary>
    Private Function DeleteRecord(ID As Integer) As Boolean
        Dim result As Boolean = False
        Dim sqlstring As String
        Dim DBCon As New DBConnectionString
        Dim ConnectionString = DBCon.DatabaseConnectionString

        If Not DBCon.ConnectionOK Then
            ' Leaves with result still False, showing no message from this method.
            Exit Function
        End If

        Try
            sqlstring = "DELETE FROM CA_LearningAimEnrolmentGradeMapping WHERE ID = @ID"

            Using sqlCon As New System.Data.SqlClient.SqlConnection(ConnectionString)
                Using comm As New System.Data.SqlClient.SqlCommand(sqlstring, sqlCon)
                    comm.Parameters.Add("@ID", SqlDbType.Int)
                    comm.Parameters("@ID").Value = ID

                    comm.CommandType = CommandType.Text
                    sqlCon.Open()
                    comm.ExecuteNonQuery()
                    sqlCon.Close()
                End Using
            End Using
            result = True

        Catch ex As Exception
            ErrMsgbox.Show("There was a problem removing the record.  " + vbCrLf + vbCrLf + ex.Message, ex.StackTrace)
        Finally

        End Try

        Return result

    End Function
    Friend WithEvents TimerDisplay As New System.Windows.Forms.Timer
    ''' <summary>
    ''' The handler disables the timer on its first tick, so the label shows once for the 4000 ms
    ''' interval (4 seconds) set after a delete.
    ''' </summary>
    Private Sub TimerDisplay_Tick(sender As Object, e As EventArgs) Handles TimerDisplay.Tick
        TimerDisplay.Enabled = False
        lblSaveInfo.Visible = False
    End Sub
End Class
