' Lets the user pick which table or view supplies imported data, and saves that choice against the
' current import. The constructor fills the combo box with every table and view name found in the
' database at EngMatImportData.SQLConnString. Save writes the chosen name to the Import row for
' EngMatImportData.ImportID, using the separate application connection from DBConnectionString. It
' then copies the name into the parent form's text box. Cancel, Save and closing the dialog all
' re-enable the parent EngMatImportData form.
Imports System.Data.SqlClient

Public Class EngMatImportData_Details

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Try
            ' Load errors are only reported, so the dialog still opens even when the combo box
            ' could not be filled.
            Loadcbo()
            cboDataSource.Focus()
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
            Exit Try
        End Try

    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click

        Try
            EngMatImportData.Enabled = True
            Me.Close()
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
            Exit Try
        End Try

    End Sub

    Private Sub ImportData_Details_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing

        Try
            ' Closing fires on every exit route, including the window's close box, so the parent
            ' is re-enabled even when neither button is used.
            EngMatImportData.Enabled = True
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
            Exit Try
        End Try

    End Sub

    Private Sub Loadcbo()

        Try
            Cursor.Current = Cursors.WaitCursor

            ' Names come back schema-qualified, so schema dbo and table Learners appear as
            ' "dbo.Learners", and that full string is what gets saved.
            Dim strReportGroups As String = "SELECT TABLE_SCHEMA + '.' + TABLE_NAME AS TABLE_NAME FROM information_schema.tables WHERE TABLE_TYPE IN ('BASE TABLE', 'VIEW') ORDER BY TABLE_NAME"

            Using ocnDisplay As New SqlClient.SqlConnection(EngMatImportData.SQLConnString)

                ocnDisplay.Open()

                Using ocmDisplay As New SqlCommand(strReportGroups, ocnDisplay)

                    Dim orc3 As SqlClient.SqlDataReader
                    Dim dtCboDataSource As DataTable

                    orc3 = ocmDisplay.ExecuteReader
                    dtCboDataSource = New DataTable
                    dtCboDataSource.Load(orc3)
                    ' Value and display use the same column, so SelectedValue is exactly the text
                    ' the user sees. Both members are set before DataSource is bound.
                    cboDataSource.ValueMember = "TABLE_NAME"
                    cboDataSource.DisplayMember = "TABLE_NAME"
                    cboDataSource.DataSource = dtCboDataSource
                    ' The combo box and its label are enabled only after the list has loaded
                    ' successfully.
                    cboDataSource.Enabled = True
                    lblDataSource.Enabled = True

                End Using

            End Using

        Catch ex As Exception
            ErrMsgbox.Show("There was a problem connecting to the SQL Server Database." & vbCrLf & ex.Message, ex.StackTrace)
            Exit Try
        Finally
            Cursor.Current = Cursors.Default
        End Try

    End Sub

    Private Sub btnSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSave.Click

        Try
            Dim cDBcs As New DBConnectionString
            Dim strConnectionString As String = ""

            strConnectionString = cDBcs.DatabaseConnectionString
            ' If the connection check fails or the update throws, nothing is saved, the error is
            ' shown and the dialog stays open.
            If cDBcs.ConnectionOK Then

                Try

                    Using ocnDisplay As New SqlClient.SqlConnection(strConnectionString)
                        Using ocmDisplay As New SqlClient.SqlCommand("UPDATE Import SET DataSource = @DataSource WHERE Import.ID = @ID", ocnDisplay)
                            ocmDisplay.Parameters.Add("@ID", SqlDbType.Int)
                            ' The Import row is chosen by the parent form's current ImportID, so
                            ' that value must already be set when this dialog is used.
                            ocmDisplay.Parameters("@ID").Value = EngMatImportData.ImportID
                            ocmDisplay.Parameters.Add("@DataSource", SqlDbType.VarChar)
                            ocmDisplay.Parameters("@DataSource").Value = cboDataSource.SelectedValue
                            ocmDisplay.CommandType = CommandType.Text
                            ocnDisplay.Open()
                            ocmDisplay.ExecuteNonQuery()
                            ocnDisplay.Close()
                        End Using
                    End Using

                Catch ex As Exception
                    ErrMsgbox.Show(ex.Message, ex.StackTrace)
                    Exit Sub
                End Try

            Else
                MessageBox.Show("There was a problem connecting to the application database. The data source was not saved.")
                Exit Sub
            End If

            ' Reached only after the UPDATE has run without error, so the parent's text box never
            ' shows a value that was not saved.
            EngMatImportData.txtDataSource.Text = cboDataSource.SelectedValue
            EngMatImportData.Enabled = True
            Me.Close()
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
            Exit Try
        End Try

    End Sub

End Class
