' Lets the user pick a table or view for an import record and saves that choice. The constructor
' fills cboDataSource from the catalog of the database named by ImportData.SQLConnString.
' btnSave_Click writes the chosen name into Import.DataSource for ImportData.ImportID through a
' separate connection string from DBConnectionString, then copies it into
' ImportData.txtDataSource. Both button handlers set ImportData.Enabled back to True, and so does
' the Closing handler.
Imports System.ComponentModel
Imports System.Data.SqlClient

Public Class ImportData_Details

    Public Sub New()
        InitializeComponent()
        Try
            ' Loadcbo catches and reports its own errors, so the Catch below only sees failures
            ' from the constructor's other steps.
            Me.Loadcbo()
            Me.cboDataSource.Focus()
        Catch ex As Exception
            Call ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Try
            ImportData.Enabled = True
            Me.Close()
        Catch ex As Exception
            Call ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    Private Sub ImportData_Details_Closing(sender As Object, e As CancelEventArgs) Handles MyBase.Closing
        Try
            ' Closing also fires when the window is closed without either button, so the calling
            ' form is re-enabled on that path too.
            ImportData.Enabled = True
        Catch ex As Exception
            Call ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    Private Sub Loadcbo()
        Try
            Cursor.Current = Cursors.WaitCursor
            ' Base tables and views are both listed, each as a single schema-qualified string such
            ' as dbo.Students.
            Dim strTableSQL As String = "SELECT TABLE_SCHEMA + '.' + TABLE_NAME AS TABLE_NAME " & _
                "FROM information_schema.tables " & _
                "WHERE TABLE_TYPE IN ('BASE TABLE', 'VIEW') " & _
                "ORDER BY TABLE_NAME"

            Using sqlconn = New SqlConnection(ImportData.SQLConnString)
                sqlconn.Open()
                Using sqlcmd = New SqlCommand(strTableSQL, sqlconn)
                    Dim dr As SqlDataReader = sqlcmd.ExecuteReader()
                    Dim dt As New DataTable
                    ' The rows are copied into dt so the combo keeps its list after the reader and
                    ' connection are disposed.
                    dt.Load(dr)

                    ' Value and display use the same column, so SelectedValue is the displayed
                    ' schema.name string that btnSave_Click stores.
                    Me.cboDataSource.ValueMember = "TABLE_NAME"
                    Me.cboDataSource.DisplayMember = "TABLE_NAME"
                    Me.cboDataSource.DataSource = dt
                    Me.cboDataSource.Enabled = True
                    Me.lblDataSource.Enabled = True
                End Using
            End Using

        Catch ex As Exception
            ' Chr(13) & Chr(10) puts the error detail on its own line below the fixed message.
            Call ErrMsgbox.Show("There was a problem connecting to the SQL Server Database." & Chr(13) & Chr(10) & ex.Message, ex.StackTrace)
        Finally
            ' Finally restores the cursor whether the query succeeded or failed.
            Cursor.Current = Cursors.Default

        End Try
    End Sub

    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        Try
            ' This connection string targets the application database, which may differ from
            ' ImportData.SQLConnString used to list the tables.
            Dim objDBConnection As DBConnectionString = New DBConnectionString
            Dim strConnstring As String = objDBConnection.DatabaseConnectionString
            ' When the connection check fails no UPDATE runs, the error is shown and the dialog
            ' stays open.
            If objDBConnection.ConnectionOK Then
                Try
                    Using SQLconn = New SqlConnection(strConnstring)
                        Using Sqlcmd = New SqlCommand("UPDATE Import SET DataSource = @DataSource WHERE Import.ID = @ID", SQLconn)
                            Sqlcmd.Parameters.Add("@ID", SqlDbType.Int)
                            Sqlcmd.Parameters("@ID").Value = ImportData.ImportID

                            Sqlcmd.Parameters.Add("@DataSource", SqlDbType.VarChar)
                            Sqlcmd.Parameters("@DataSource").Value = cboDataSource.SelectedValue

                            Sqlcmd.CommandType = CommandType.Text
                            SQLconn.Open()
                            Sqlcmd.ExecuteNonQuery()
                            SQLconn.Close()
                        End Using
                    End Using

                Catch ex As Exception
                    Call ErrMsgbox.Show(ex.Message, ex.StackTrace)
                    ' Returning here skips the copy-back and Close, so the dialog stays open for
                    ' another try or Cancel.
                    Return
                End Try
            Else
                MessageBox.Show("There was a problem connecting to the application database. The data source was not saved.")
                Return
            End If
            ' Runs only after the UPDATE succeeded.
            ImportData.txtDataSource.Text = cboDataSource.SelectedValue
            ImportData.Enabled = True
            Me.Close()
        Catch ex As Exception
            Call ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub
End Class
