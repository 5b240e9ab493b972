' Shows one error log record in a details form, driven by the record selected in the grid of the
' OGPErrorLog form. On load, and after each Back or Next step, the grid's selection is copied into
' the fields. LoadData then queries OGP_ErrorLog by that ID and fills the text boxes. The parent
' form is re-enabled both by the Close button and by any other close. While the form is on the
' primary screen, it is kept from moving above or left of a fixed margin.
Imports OneGrade
Imports System.Data.SqlClient
Namespace Global.OneGrade
Public Class OGPErrorLog_Details

    ''' <summary>
    ''' These are copies of the grid's current selection, refreshed by PopulateData before every
    ''' query.
    ''' </summary>
    Private SelectedRecordID As Integer = 0
    Private SelectedRowIndex As Integer = 0
    ''' <summary>
    ''' These hold the column values of the last row read, and keep stale values when a query finds
    ''' nothing; intID decides whether they are shown.
    ''' </summary>
    Private strErrorWhen As String = ""
    Private strUserName As String = ""
    Private strCallingRoutine As String = ""
    Private strErrorDetails As String = ""
    Private strCallStack As String = ""
    Private intID As Integer = 0

    Private Sub Qualification_Details_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            PopulateData()
            LoadData(SelectedRecordID)
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub
    Private Sub PopulateData()
        ' PopulateData must run after the grid moves, so that the following LoadData uses the new
        ' selection.
        SelectedRecordID = OGPErrorLog.ExtendedDataGridView1.SelectedRecordID
        SelectedRowIndex = OGPErrorLog.ExtendedDataGridView1.SelectedRowIndex
    End Sub
    Private Sub LoadData(ID As Integer)

        Dim connectionstr As New DBConnectionString
        Dim _strconnection As String = connectionstr.DatabaseConnectionString
        ' With no working connection nothing is queried, and the text boxes are cleared.
        intID = 0
        If connectionstr.ConnectionOK Then
            Try
                Using sqlConnection1 As New SqlConnection(_strconnection)
                    ' The ID goes in as an Int parameter rather than being joined into the SQL
                    ' text.
                    Using cmd As New SqlCommand("SELECT * FROM OGP_ErrorLog WHERE ID = @ID", sqlConnection1)
                        cmd.Parameters.Add("@ID", SqlDbType.Int)
                        cmd.Parameters("@ID").Value = ID
                        cmd.CommandType = CommandType.Text
                        sqlConnection1.Open()
                        Dim reader As SqlDataReader

                        reader = cmd.ExecuteReader()

                        ' Data is accessible through the DataReader object here.
                        While reader.Read
                            ' Each row read overwrites these fields, so with more than one match
                            ' the last row wins.
                            strErrorWhen = reader("ErrorWhen").ToString
                            strUserName = reader("UserName").ToString
                            strCallingRoutine = reader("CallingRoutine").ToString
                            strErrorDetails = reader("ErrorDetails").ToString
                            strCallStack = reader("CallStacK").ToString
                            ' Setting intID from the row marks that a record was found; a row
                            ' whose ID is 0 or less would still be shown as empty.
                            intID = CInt(reader("ID"))
                        End While

                        sqlConnection1.Close()
                    End Using
                End Using
            Catch ex As Exception
                ' The error is shown and not rethrown, so the text box update below still runs.
                ErrMsgbox.Show("The record could not be read from the database." & vbNewLine & ex.Message, ex.StackTrace)
            Finally
            End Try
        End If
        ' The ID is reset before each query, so an ID with no row or a failed read clears the
        ' boxes; on the first load the boxes stay empty.
        If intID > 0 Then
            txtDate.Text = strErrorWhen
            txtUserName.Text = strUserName
            txtCallingRoutine.Text = strCallingRoutine
            txtErrorDetails.Text = strErrorDetails
            txtCallStack.Text = strCallStack
        Else
            txtDate.Text = ""
            txtUserName.Text = ""
            txtCallingRoutine.Text = ""
            txtErrorDetails.Text = ""
            txtCallStack.Text = ""
        End If
    End Sub


    Private Sub btnBack_Click(sender As Object, e As EventArgs) Handles btnBack.Click
        Try
            ' The grid's selection changes first, and PopulateData then reads it back for the
            ' query.
            OGPErrorLog.ExtendedDataGridView1.MoveBackRecord(True)
            PopulateData()
            LoadData(SelectedRecordID)
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    Private Sub btnNext_Click(sender As Object, e As EventArgs) Handles btnNext.Click
        Try
            OGPErrorLog.ExtendedDataGridView1.MoveNextRecord(True)
            PopulateData()
            LoadData(SelectedRecordID)
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Try
            ' Closing sets this as well, so the parent is restored however the form is closed.
            OGPErrorLog.Enabled = True
            Me.Close()
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    Private Sub Qualification_Details_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Try
            OGPErrorLog.Enabled = True
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    Private Sub OGPErrorLog_Details_Move(sender As Object, e As System.EventArgs) Handles MyBase.Move
        Try
            ' The position is clamped only when the screen showing Main.TabControl1 is the primary
            ' one. For example, a drop at (10, 100) becomes (30, 100).
            If Screen.FromControl(Main.TabControl1).Primary Then
                Dim strX As Integer = Me.Location.X
                Dim strY As Integer = Me.Location.Y
                If strX < 30 Then strX = 30
                If strY < 45 Then strY = 45
                ' The clamped point already meets both limits, so any Move this raises leaves it
                ' unchanged.
                Me.Location = New Point(strX, strY)
            End If
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub
End Class
End Namespace
