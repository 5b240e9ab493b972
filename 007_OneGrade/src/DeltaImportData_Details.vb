' A dialog that lists the tables and views of the database reached through
' DeltaImportData.SQLConnString and lets the user pick one as an import's data source. Saving
' writes the chosen name to the DataSource column of the Import row whose ID is
' DeltaImportData.ImportID, over a separate connection from DBConnectionString, then copies it to
' the parent's txtDataSource. Cancel, a successful save and the Closing handler each set
' DeltaImportData.Enabled back to True.
Imports System.ComponentModel
Imports System.Data.SqlClient

Public Class DeltaImportData_Details
    Public Sub New()
        InitializeComponent()
        Try

            ' The combo box is filled here, before the form is shown. Loadcbo reports its own
            ' errors, so a connection failure does not stop the form from opening.
            Loadcbo()

            Me.cboDataSource.Focus()
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub
    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Try
            DeltaImportData.Enabled = True
            Me.Close()
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub


    ''' <summary>
    ''' Handles closing by the window's close box, where neither button handler runs.
    ''' </summary>
    Private Sub DeltaImportData_Details_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        Try
            DeltaImportData.Enabled = True
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub
    Private Sub Loadcbo()
        Try
            Cursor.Current = Cursors.WaitCursor
            ' Only base tables and views are listed, sorted by name, so both kinds appear together
            ' as plain names.
            Dim sql = "SELECT TABLE_NAME FROM information_schema.tables WHERE TABLE_TYPE IN ('BASE TABLE', 'VIEW') ORDER BY TABLE_NAME"

            Using conn = New SqlClient.SqlConnection(DeltaImportData.SQLConnString)
                conn.Open()
                Using cmd = New SqlClient.SqlCommand(sql, conn)
                    Dim rdr = cmd.ExecuteReader
                    Dim dt = New DataTable()
                    dt.Load(rdr)
                    ' Value and display both use TABLE_NAME, so SelectedValue is the name string
                    ' that btnSave_Click stores.
                    cboDataSource.ValueMember = "TABLE_NAME"
                    cboDataSource.DisplayMember = "TABLE_NAME"
                    cboDataSource.DataSource = dt
                    ' The combo box and its label are enabled only after the list has loaded.
                    cboDataSource.Enabled = True
                    lblDataSource.Enabled = True
                End Using
            End Using
        Catch ex As Exception
            ErrMsgbox.Show("There was a problem connecting to the SQL Server Database." + Constants.vbCrLf + ex.Message, ex.StackTrace)

        Finally
            ' Runs on failure too, so the wait cursor never stays.
            Cursor.Current = Cursors.Default
        End Try
    End Sub

    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        Try
            Dim dcs = New DBConnectionString()
            Dim connStr As String = dcs.DatabaseConnectionString
            ' If this check fails, nothing is written and the dialog stays open.
            If dcs.ConnectionOK Then
                Try
                    Using conn = New SqlClient.SqlConnection(connStr)
                        Using cmd As New SqlCommand("UPDATE Import SET DataSource = @DataSource WHERE Import.ID = @ID", conn)
                            cmd.Parameters.Add("@ID", SqlDbType.Int)
                            cmd.Parameters("@ID").Value = DeltaImportData.ImportID
                            cmd.Parameters.Add("@DataSource", SqlDbType.VarChar)
                            cmd.Parameters("@DataSource").Value = cboDataSource.SelectedValue
                            cmd.CommandType = CommandType.Text
                            conn.Open()
                            cmd.ExecuteNonQuery()
                            conn.Close()
                        End Using
                    End Using
                Catch ex As Exception
                    ErrMsgbox.Show(ex.Message, ex.StackTrace)
                    ' Leaving here skips closing, so the parent stays disabled until the user
                    ' retries or cancels.
                    Exit Sub
                End Try

            Else
                MessageBox.Show("There was a problem connecting to the application database. The data source was not saved.")
                Exit Sub
            End If

            ' The parent text box is set only when the update ran.
            DeltaImportData.txtDataSource.Text = cboDataSource.SelectedValue

            DeltaImportData.Enabled = True
            Me.Close()

        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub
End Class
