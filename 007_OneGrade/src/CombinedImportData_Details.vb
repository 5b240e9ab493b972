' Dialog where the user picks a table or view from the database and saves it as the DataSource of
' the Import row whose ID comes from CombinedImportData.ImportID. It reads and updates the
' CombinedImportData form directly and re-enables that form however the dialog closes.
Imports System.Data.SqlClient
Imports OneGrade.ErrMsgbox

Public Class CombinedImportData_Details

	Public Sub New()

		' This call is required by the designer.
		InitializeComponent()

		Try
			Loadcbo()
			cboDataSource.Focus()
		Catch ex As Exception
			ErrMsgbox.Show(ex.Message, ex.StackTrace)
		End Try

	End Sub

	Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
		Try
			CombinedImportData.Enabled = True
			Me.Close()
		Catch ex As Exception
			ErrMsgbox.Show(ex.Message, ex.StackTrace)
		End Try
	End Sub

	''' <summary>
	''' Closing also fires for the title-bar close and after Me.Close in the buttons, so the parent
	''' is re-enabled on every path out.
	''' </summary>
	Private Sub CombinedImportData_Details_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
		Try
			CombinedImportData.Enabled = True
		Catch ex As Exception
			ErrMsgbox.Show(ex.Message, ex.StackTrace)
		End Try
	End Sub

	Private Sub Loadcbo()

		Try
			Cursor.Current = Cursors.WaitCursor

			' Both tables and views are listed with their schema as "schema.name", sorted by that
			' name.
			Dim SQL As String = "SELECT TABLE_SCHEMA + '.' + TABLE_NAME AS TABLE_NAME FROM information_schema.tables WHERE TABLE_TYPE IN ('BASE TABLE', 'VIEW') ORDER BY TABLE_NAME"

			Using SQLConn As New SqlConnection(CombinedImportData.SQLConnString)
				SQLConn.Open()
				Using SQLComm As New SqlCommand(SQL, SQLConn)

					Dim SQLDR As SqlDataReader = SQLComm.ExecuteReader

					Dim LoadTbl As New DataTable
					' Load reads every row, so the combo box binds to the in-memory table rather
					' than the reader.
					LoadTbl.Load(SQLDR)

					' Value and display use the same column, so SelectedValue is the "schema.name"
					' string that gets saved.
					cboDataSource.ValueMember = "TABLE_NAME"
					cboDataSource.DisplayMember = "TABLE_NAME"
					cboDataSource.DataSource = LoadTbl

					cboDataSource.Enabled = True
					lblDataSource.Enabled = True

				End Using
			End Using

		Catch ex As Exception
			ErrMsgbox.Show("There was a problem connecting to the SQL Server Database." & vbCrLf & ex.Message, ex.StackTrace)
		Finally
			Cursor.Current = Cursors.Default
		End Try

	End Sub

	Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click

		Try
			'Create the connection string
			Dim conn As New DBConnectionString
			' Saving builds a fresh connection string from DBConnectionString and checks
			' ConnectionOK before using it.
			Dim SQLConnString As String = conn.DatabaseConnectionString
			'Check for error in settings file
			If conn.ConnectionOK Then
				Try
					Using SQLConn As New SqlConnection(SQLConnString)
						Using cmd1 As New SqlClient.SqlCommand("UPDATE Import SET DataSource = @DataSource WHERE Import.ID = @ID", SQLConn)

							cmd1.Parameters.Add("@ID", SqlDbType.Int)
							cmd1.Parameters("@ID").Value = CombinedImportData.ImportID

							cmd1.Parameters.Add("@DataSource", SqlDbType.VarChar)
							cmd1.Parameters("@DataSource").Value = cboDataSource.SelectedValue

							cmd1.CommandType = CommandType.Text
							SQLConn.Open()
							cmd1.ExecuteNonQuery()
							SQLConn.Close()
						End Using
					End Using
				Catch ex As Exception
					ErrMsgbox.Show(ex.Message, ex.StackTrace)
					' When the update fails, the dialog stays open and the parent form's text box
					' is left unchanged.
					Exit Sub
				End Try
			Else
				MessageBox.Show("There was a problem connecting to the application database. The data source was not saved.")
				Exit Sub
			End If

			' This runs only when the update ran.
			CombinedImportData.txtDataSource.Text = cboDataSource.SelectedValue
			' The parent form's text box is updated only after the database write, so the two stay
			' in step.
			CombinedImportData.Enabled = True
			Me.Close()
		Catch ex As Exception
			ErrMsgbox.Show(ex.Message, ex.StackTrace)
		End Try

	End Sub

End Class
