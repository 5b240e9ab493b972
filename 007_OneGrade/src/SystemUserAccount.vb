' Lists system user accounts in a grid sorted by user name, opens a details form for new entries,
' and deletes the selected account after the user confirms. The constructor configures the grid
' and binds it once. The delete handler confirms with the user, calls DeleteRecord, refreshes the
' grid and reselects a nearby row. A timer hides the status label a few seconds after a successful
' delete.
Imports System.Windows.Forms
Imports System.Data.SqlClient

Public Class SystemUserAccount
#Region "Variables"
    ''' <summary>
    ''' Holds the mode the details form is opened in; the new-record button sets it, and FormMode
    ''' exposes it.
    ''' </summary>
    Private mFormMode As Integer
#End Region

#Region "Properties"
    Public Property FormMode() As Integer
        Get
            Return mFormMode
        End Get
        Set(ByVal value As Integer)
            mFormMode = value
        End Set
    End Property
#End Region

#Region "Constructors"
    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()

        Try

            ' set properties of the datagridview control
            Dim lists As DataSourceColumnSpecification = New DataSourceColumnSpecification()

            ' All grid settings are assigned before BindGrid, so the first bind already uses this
            ' source, column list, sort order and details form.
            ExtendedDataGridView1.DataSource = "SystemUserAccount"
            ExtendedDataGridView1.ColumnArrayList = lists.SystemUserAccountColumnList
            ExtendedDataGridView1.DefaultSortOrder = "UserName ASC"
            ExtendedDataGridView1.DetailsForm = "SystemUserAccount_Details"
            ExtendedDataGridView1.ParentGridForm = Me
            ExtendedDataGridView1.BorderStyle = BorderStyle.None
            ExtendedDataGridView1.BindGrid()

        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try

    End Sub
#End Region

#Region "Event Procedures"

    Private Sub btnNew_Click(sender As Object, e As EventArgs) Handles btnNew.Click
        Try
            ' The mode is set before OpenForm, so it is already in place when the details form
            ' opens.
            mFormMode = Enums.FormMode.NewForm

            FormHandler.OpenForm(Me, "SystemUserAccount_Details")
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    Private Sub btnDelete_Click(sender As Object, e As EventArgs) Handles btnDelete.Click
        Try
            ' The row index is captured before deleting, because it is needed to reposition the
            ' selection after RefreshGrid reloads the rows.
            Dim selectedRowIndex As Integer = ExtendedDataGridView1.SelectedRowIndex
            Dim selectedID As Integer = ExtendedDataGridView1.SelectedRecordID

            Dim strQuery As String = "SELECT UserName FROM SystemUserAccount WHERE ID = " & selectedID.ToString
            Dim userName As String = SQLData.GetSingleSQLStringValue(strQuery)

            ' An ID of zero or less means no record is selected, so nothing is prompted or
            ' deleted.
            If selectedID > 0 Then
                If MsgBox("Are you sure you want to delete this record (" & userName & ")?", MsgBoxStyle.OkCancel + MsgBoxStyle.Question, "Delete?") = MsgBoxResult.Ok Then
                    If DeleteRecord(selectedID) Then
                        ' The label stays visible for 4000 ms, about four seconds, until the first
                        ' Tick hides it.
                        TimerDisplay.Interval = 4000
                        lblSaveInfo.Text = "The record was deleted successfully"
                        lblSaveInfo.Visible = True
                        TimerDisplay.Enabled = True

                        ' the delete was successful
                        ExtendedDataGridView1.RefreshGrid()

                        ExtendedDataGridView1.SelectRowIndexAfterDelete(selectedRowIndex)
                    End If
                End If
            End If
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Returns True only when ConnectionOK passes and the DELETE runs without an exception. The
    ''' affected-row count is ignored, so an ID that matches no row still returns True. On an
    ''' exception the user sees a message and the result is False.
    ''' </summary>
    Private Function DeleteRecord(ByVal ID As Integer) As Boolean
        Dim returnVal As Boolean = False
        Dim dbCN As DBConnectionString = New DBConnectionString
        Dim cnStr As String = dbCN.DatabaseConnectionString

        If dbCN.ConnectionOK Then
            Try
                Using cn As New SqlClient.SqlConnection(cnStr)
                    Using cmd As SqlCommand = New SqlCommand("DELETE FROM SystemUserAccount WHERE ID = @ID", cn)
                        ' Add Parameters to Command Parameters collection 
                        cmd.Parameters.Add("@ID", SqlDbType.Int)

                        ' Set Parameter Values 
                        cmd.Parameters("@ID").Value = ID

                        ' Open Connection 
                        cmd.CommandType = CommandType.Text
                        cn.Open()
                        cmd.ExecuteNonQuery()
                        cn.Close()
                    End Using
                End Using

                returnVal = True

            Catch ex As Exception
                ErrMsgbox.Show("There was a problem removing the record.  " & vbCrLf & ex.Message, ex.StackTrace)

            Finally
            End Try

        End If

        Return returnVal
    End Function

    Friend WithEvents TimerDisplay As Timer = New Timer
    ''' <summary>
    ''' The timer disables itself on its first tick, so each successful delete shows the label
    ''' exactly once.
    ''' </summary>
    Private Sub TimerDisplay_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TimerDisplay.Tick
        TimerDisplay.Enabled = False
        lblSaveInfo.Visible = False
    End Sub
#End Region
End Class
