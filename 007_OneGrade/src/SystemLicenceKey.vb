' Lists licence key records from the vSystemLicenceKey view in an extended grid, which the
' constructor configures and binds at once. New sets the form mode to 1 and then opens the details
' form. Delete reads the selected row's ID and asks for confirmation showing its key text. It then
' removes the row from SystemLicenceKey with a parameterised command, refreshes the grid and
' reselects near the old row. A timer hides the success label four seconds later.
Imports System.Data.SqlClient
Public Class SystemLicenceKey

    ''' <summary>
    ''' Backing value for FormMode; btnNew sets it to 1.
    ''' </summary>
    Private mFormMode As Integer

    Public Property FormMode() As Integer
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
            Dim SpecDataSource As New DataSourceColumnSpecification
            ExtendedDataGridView1.DataSource = "vSystemLicenceKey"
            ExtendedDataGridView1.ColumnArrayList = SpecDataSource.vSystemLicenceKeyColumnList
            ExtendedDataGridView1.DefaultSortOrder = "LicenceKey ASC"
            ExtendedDataGridView1.DetailsForm = "SystemLicenceKey_Details"
            ExtendedDataGridView1.ParentGridForm = Me
            ExtendedDataGridView1.BorderStyle = BorderStyle.None
            ExtendedDataGridView1.BindGrid()
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

#Region "Buttons"

    Private Sub btnNew_Click(sender As Object, e As EventArgs) Handles btnNew.Click
        Try
            ' Set before OpenForm, so the mode is already 1 when the details form opens.
            mFormMode = 1
            FormHandler.OpenForm(Me, "SystemLicenceKey_Details")
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub


    Private Sub btnDelete_Click(sender As Object, e As EventArgs) Handles btnDelete.Click

        Try

            ' Captured before the refresh so the selection can be moved back near this position
            ' once the row is gone.
            Dim myRowIndex As Integer = ExtendedDataGridView1.SelectedRowIndex
            Dim ID As Integer = ExtendedDataGridView1.SelectedRecordID
            ' The key text is only used to name the record in the confirmation prompt.
            Dim strRecord As String = SQLData.GetSingleSQLStringValue("SELECT LicenceKey FROM vSystemLicenceKey WHERE ID = " & ID.ToString)

            ' Only a positive ID leads to the prompt and the delete.
            If ID > 0 Then

                If MsgBox("Are you sure you want to delete this record (" & strRecord & ")?", vbOKCancel + vbQuestion, "Delete?") = vbOK Then

                    ' The message, refresh and reselection happen only when DeleteRecord reports
                    ' True.
                    If DeleteRecord(ID) Then
                        TimerDisplay.Interval = 4000
                        lblSaveInfo.Text = "The record was deleted successfully"
                        lblSaveInfo.Visible = True
                        TimerDisplay.Enabled = True

                        ExtendedDataGridView1.RefreshGrid()
                        ExtendedDataGridView1.SelectRowIndexAfterDelete(myRowIndex)
                    End If

                End If

            End If
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try

    End Sub

    Private Function DeleteRecord(ID As Integer) As Boolean

        Dim blnAns As Boolean = False
        Dim objDBConnectionString As New DBConnectionString
        Dim strDatabaseConnectionString As String = objDBConnectionString.DatabaseConnectionString

        ' When the connection check fails, the function returns False without showing any message.
        If objDBConnectionString.ConnectionOK Then

            Try
                Using cn As New SqlConnection(strDatabaseConnectionString)

                    Using cmd As New SqlCommand("DELETE FROM SystemLicenceKey WHERE ID = @ID", cn)
                        cmd.Parameters.Add("@ID", SqlDbType.Int)
                        cmd.Parameters("@ID").Value = ID
                        cmd.CommandType = System.Data.CommandType.Text

                        cn.Open()
                        cmd.ExecuteNonQuery()
                        cn.Close()
                    End Using
                End Using
                ' Reached whenever ExecuteNonQuery does not throw, so an ID that matches no row
                ' still counts as success.
                blnAns = True
            Catch ex As Exception
                ErrMsgbox.Show("There was a problem removing the record.  " & vbNewLine & ex.Message, ex.StackTrace)
            Finally

            End Try

        End If

        Return blnAns

    End Function

    Friend WithEvents TimerDisplay As New Timer
    Private Sub TimerDisplay_Tick(sender As Object, e As EventArgs) Handles TimerDisplay.Tick
        ' Disabled on the first tick, so the label is hidden once, four seconds after the delete.
        TimerDisplay.Enabled = False
        lblSaveInfo.Visible = False

    End Sub

#End Region


End Class
