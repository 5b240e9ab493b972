' Records one field-level change as a row in the AuditTrail table, stamped with the database
' server's time and the user name held in GlobalVariables.SystemUserName. The single Shared
' function opens its own connection from DBConnectionString, runs one parameterised INSERT, and
' reports the outcome as a string: empty when the row was written or when ConnectionOK is false,
' otherwise a message built from the caught exception.
Imports System.Data.SqlClient

Public Class AuditTrail

    ''' <summary>
    ''' Each argument goes unchanged into the column of the same name, with raw values and their
    ''' readable descriptions stored side by side; callers must test the returned text, since no
    ''' exception escapes the Try block.
    ''' </summary>
    Public Shared Function WriteToAuditTrail(ByVal AuditChange As String, TableName As String, RowID As String, RowDescription As String, ByVal FieldName As String, ByVal OldValue As String, ByVal NewValue As String, ByVal OldValueDescription As String, ByVal NewValueDescription As String) As String
        Dim tmpError As String = ""

        Dim dbConString As New DBConnectionString
        Dim DatabaseConnectionString As String = dbConString.DatabaseConnectionString

        If dbConString.ConnectionOK Then

            Try

                Using conAudit As New SqlConnection(DatabaseConnectionString)
                    ' GetDate() is evaluated on SQL Server, so AuditDate follows the server clock;
                    ' the other values are bound as parameters, so quotes inside descriptions need
                    ' no escaping.
                    Using DBUpdateCmd As New SqlCommand("INSERT AuditTrail (AuditDate, AuditBy, AuditChange, TableName, RowID, RowDescription, FieldName, OldValue, NewValue, OldValueDescription, NewValueDescription) " &
                                                        " VALUES (GetDate(), @AuditBy, @AuditChange, @TableName, @RowID, @RowDescription, @FieldName, @OldValue, @NewValue, @OldValueDescription, @NewValueDescription)", conAudit)
                        ' VarChar parameters without a size take their length from each value; a
                        ' Nothing argument leaves Value null rather than DBNull.Value, which
                        ' SqlClient treats as an unsupplied parameter, so the insert fails and the
                        ' text comes back through the catch.
                        DBUpdateCmd.Parameters.Add("@AuditBy", SqlDbType.VarChar)
                        DBUpdateCmd.Parameters("@AuditBy").Value = GlobalVariables.SystemUserName
                        DBUpdateCmd.Parameters.Add("@AuditChange", SqlDbType.VarChar)
                        DBUpdateCmd.Parameters("@AuditChange").Value = AuditChange
                        DBUpdateCmd.Parameters.Add("@TableName", SqlDbType.VarChar)
                        DBUpdateCmd.Parameters("@TableName").Value = TableName
                        DBUpdateCmd.Parameters.Add("@RowID", SqlDbType.VarChar)
                        DBUpdateCmd.Parameters("@RowID").Value = RowID
                        DBUpdateCmd.Parameters.Add("@RowDescription", SqlDbType.VarChar)
                        DBUpdateCmd.Parameters("@RowDescription").Value = RowDescription
                        DBUpdateCmd.Parameters.Add("@FieldName", SqlDbType.VarChar)
                        DBUpdateCmd.Parameters("@FieldName").Value = FieldName
                        DBUpdateCmd.Parameters.Add("@OldValue", SqlDbType.VarChar)
                        DBUpdateCmd.Parameters("@OldValue").Value = OldValue
                        DBUpdateCmd.Parameters.Add("@NewValue", SqlDbType.VarChar)
                        DBUpdateCmd.Parameters("@NewValue").Value = NewValue
                        DBUpdateCmd.Parameters.Add("@OldValueDescription", SqlDbType.VarChar)
                        DBUpdateCmd.Parameters("@OldValueDescription").Value = OldValueDescription
                        DBUpdateCmd.Parameters.Add("@NewValueDescription", SqlDbType.VarChar)
                        DBUpdateCmd.Parameters("@NewValueDescription").Value = NewValueDescription

                        DBUpdateCmd.CommandType = CommandType.Text

                        conAudit.Open()

                        DBUpdateCmd.ExecuteNonQuery()

                        ' Skipped if ExecuteNonQuery throws, but the Using blocks still dispose
                        ' the command and close the connection.
                        conAudit.Close()

                    End Using
                End Using

            Catch ex As Exception

                tmpError = "Problem Writing to Audit Trail: " & ex.Message

            Finally


            End Try

        End If

        Return tmpError
    End Function

End Class
