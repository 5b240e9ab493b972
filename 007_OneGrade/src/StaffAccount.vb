' Lists staff records in a grid bound to the vStaffInformation view, sorted by staff code, and
' opens the StaffAccount_Details form for adding records. The constructor configures the grid and
' binds it last. The New button stores the add mode in FormMode before opening the details form.
' Delete asks the user to confirm, then removes the staff member and their grouping rows in one
' transaction. After a successful delete it refreshes the grid and shows a status message that the
' timer later hides.
Imports OneGrade
Imports System.ComponentModel

Namespace Global.OneGrade
Public Class StaffAccount
    ''' <summary>
    ''' Backing field for FormMode; within this class it is set only by the New button, to
    ''' FormModes.AddNew.
    ''' </summary>
    Private mFormMode As Integer

    Public Property FormMode() As Integer
        Get
            Return mFormMode
        End Get
        Set(ByVal Value As Integer)
            mFormMode = Value
        End Set
    End Property



    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()

        ' All grid properties are assigned before BindGrid, which runs last; any failure is shown
        ' in a message box instead of being thrown out of the constructor.
        Try
            Dim DataSourceColumnSpecification As New DataSourceColumnSpecification()
            ExtendedDataGridView1.DataSource = "vStaffInformation"
            ExtendedDataGridView1.ColumnArrayList = DataSourceColumnSpecification.StaffAccountColumnList
            ExtendedDataGridView1.DefaultSortOrder = "StaffCode ASC"
            ExtendedDataGridView1.DetailsForm = "StaffAccount_Details"
            ExtendedDataGridView1.ParentGridForm = Me
            ExtendedDataGridView1.BorderStyle = BorderStyle.None
            ExtendedDataGridView1.BindGrid()
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try

    End Sub

    Private Sub btnNew_Click(sender As Object, e As EventArgs) Handles btnNew.Click


        Try

            ' The mode is set before OpenForm, so it already reads AddNew (1) when the details
            ' form opens with this form passed in.
            Me.mFormMode = FormModes.AddNew
            FormHandler.OpenForm(Me, "StaffAccount_Details")

        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try


    End Sub

    Private Sub btnDelete_Click(sender As Object, e As EventArgs) Handles btnDelete.Click

        Try

            Dim DisplayRowIndex As Integer
            Dim StudentID As Integer
            Dim AccountName As String
            ' The display row index is kept so that, after RefreshGrid, the selection can be
            ' placed near the deleted row.
            DisplayRowIndex = ExtendedDataGridView1.SelectedRowIndex
            StudentID = ExtendedDataGridView1.SelectedRecordID

            ' The staff code is only used in the confirmation text; the lookup runs before the ID
            ' check below.
            AccountName = SQLData.GetSingleSQLStringValue("SELECT StaffCode FROM [Staff] WHERE StaffID = " & StudentID.ToString)
            ' Only a positive ID counts as a selected record; otherwise nothing happens.
            If StudentID > 0 Then
                Dim OKCancel = MsgBox("Are you sure you want to delete this record (" & AccountName & ")?", vbOKCancel + vbQuestion, "Delete?")
                If OKCancel = vbOK Then
                    If DeleteRecord(StudentID) Then
                        ' The status label stays visible for 4000 ms, after which
                        ' TimerDisplay_Tick hides it.
                        TimerDisplay.Interval = 4000
                        lblSaveInfo.Text = "The record was deleted successfully"
                        lblSaveInfo.Visible = True
                        TimerDisplay.Enabled = True
                        ExtendedDataGridView1.RefreshGrid()
                        ExtendedDataGridView1.SelectRowIndexAfterDelete(DisplayRowIndex)
                    End If

                End If

            End If

        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try






    End Sub

    ''' <summary>
    ''' Returns True only if the whole batch ran without an exception; returns False when the
    ''' connection check fails or the SQL raises an error, which is reported here.
    ''' </summary>
    Private Function DeleteRecord(ByVal StaffID As Integer) As Boolean
        Dim result As Boolean = False
        Dim ConnectionString = New DBConnectionString()
        Dim DatabaseConnString As String = ConnectionString.DatabaseConnectionString
        If ConnectionString.ConnectionOK Then
            Try

                Using conn As New SqlClient.SqlConnection(DatabaseConnString)
                    ' The rows in the four grouping tables are deleted before the Staff row, all
                    ' in one transaction. On error, CATCH rolls back and THROW re-raises, so
                    ' ExecuteNonQuery throws, result stays False and nothing is removed.
                    Using cmd As New SqlClient.SqlCommand("BEGIN TRY
                                                    BEGIN TRANSACTION 
		                                                DELETE StaffMyGrouping FROM StaffMyGrouping WHERE StaffID = @StaffID
		                                                DELETE StaffTeachingGroup FROM StaffTeachingGroup WHERE StaffID = @StaffID
                                                        DELETE EngMatStaffMyGrouping FROM EngMatStaffMyGrouping WHERE StaffID = @StaffID
                                                        DELETE EngMatStaffTeachingGroup FROM EngMatStaffTeachingGroup WHERE StaffID = @StaffID
		                                                DELETE Staff FROM Staff WHERE StaffID = @StaffID
                                                     COMMIT
                                                END TRY
                                                BEGIN CATCH

                                                    IF @@TRANCOUNT > 0
                                                        ROLLBACK;
                                                    THROW;
                                                END CATCH", conn)
                        ' A single Int parameter supplies the same ID to all five DELETE
                        ' statements.
                        cmd.Parameters.Add("@StaffID", SqlDbType.Int)
                        cmd.Parameters("@StaffID").Value = StaffID

                        cmd.CommandType = CommandType.Text
                        conn.Open()

                        cmd.ExecuteNonQuery()

                        conn.Close()
                    End Using

                End Using

                result = True

            Catch ex As Exception
                ErrMsgbox.Show("There was a problem removing the record.  " & vbNewLine & ex.Message, ex.StackTrace)
            Finally

            End Try
        End If

        Return result

    End Function

    Friend WithEvents TimerDisplay As Timer = New Timer
    ''' <summary>
    ''' The timer fires once: it disables itself on the first tick and hides the label.
    ''' </summary>
    Private Sub TimerDisplay_Tick(sender As Object, e As EventArgs) Handles TimerDisplay.Tick
        TimerDisplay.Enabled = False
        lblSaveInfo.Visible = False
    End Sub

    ''' <summary>
    ''' AddNew = 1 is the only defined mode; it is stored as an Integer in FormMode.
    ''' </summary>
    Private Enum FormModes
        AddNew = 1
    End Enum
End Class
End Namespace
