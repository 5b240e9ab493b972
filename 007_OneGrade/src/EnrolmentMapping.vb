' Runs a set of SQL Server stored procedures, one per Shared function, that by their failure texts
' map enrolments to qualifications, grades and CA learning aims, or set a VA scope field. Every
' function follows the same path: build a DBConnectionString, do nothing unless ConnectionOK is
' true, show the wait cursor, execute one EXEC batch with the configured timeout, then restore the
' cursor. Failures are caught and returned as text holding the message and stack trace, and an
' empty string means no exception occurred. The functions share no state and each opens and
' disposes its own connection, so this class imposes no order of calls. They come in three shapes:
' per academic year, per single key (qualification ID or learning aim reference), and no-argument
' runs named for all academic years.
Imports System.Data.SqlClient

Public Class EnrolmentMapping

    ''' <summary>
    ''' AcademicYearID is sent as VarChar text exactly as the caller formatted it; no check for
    ''' empty or Nothing is made here, and Nothing reaches SqlClient as an unsupplied parameter and
    ''' comes back as error text.
    ''' </summary>
    Public Shared Function Run_sp_MapEnrolmentWithQualID(ByVal AcademicYearID As String) As String
        Dim tmpError As String = ""

        Dim dbConString As New DBConnectionString
        Dim DatabaseConnectionString As String = dbConString.DatabaseConnectionString

        If dbConString.ConnectionOK Then

            Try
                ' The wait cursor is set only after ConnectionOK passes, and the Finally block
                ' resets it, so it does not stay on after a failure.
                Cursor.Current = Cursors.WaitCursor

                Using Con As New SqlConnection(DatabaseConnectionString)
                    ' CommandType.Text with an EXEC batch binds the parameter by name inside the
                    ' statement text instead of relying on CommandType.StoredProcedure.
                    Using DBUpdateCmd As New SqlCommand("EXEC sp_MapEnrolmentWithQualID @AcademicYearID", Con)
                        DBUpdateCmd.Parameters.Add("@AcademicYearID", SqlDbType.VarChar)
                        DBUpdateCmd.Parameters("@AcademicYearID").Value = AcademicYearID
                        DBUpdateCmd.CommandType = CommandType.Text
                        ' Timeout from DBConnectionString replaces the ADO.NET default of 30
                        ' seconds; ExecuteNonQuery blocks the calling thread until the procedure
                        ' ends or this limit passes, and a timeout surfaces as a SqlException
                        ' handled by the catch below.
                        DBUpdateCmd.CommandTimeout = dbConString.Timeout

                        Con.Open()

                        DBUpdateCmd.ExecuteNonQuery()

                        Con.Close()
                    End Using
                End Using

            Catch ex As Exception

                ' Unlike the audit writer, the text spans several lines and includes the stack
                ' trace, so it suits display or logging rather than parsing; callers detect
                ' failure only by a non-empty result.
                tmpError = "Problem Mapping Enrolments to Qualifications (sp_MapEnrolmentWithQualID): " & vbCrLf & ex.Message & vbCrLf & ex.StackTrace

            Finally
                Cursor.Current = Cursors.Default

                dbConString = Nothing
            End Try

        End If

        ' Empty both on success and when ConnectionOK is false, so an empty result alone does not
        ' prove the procedure ran.
        Return tmpError
    End Function

    ''' <summary>
    ''' Takes no argument; the procedure it runs is named for all academic years, so any per-year
    ''' looping happens in the database rather than here.
    ''' </summary>
    Public Shared Function Run_sp_Run_MapEnrolmentwithQualID_forallAcYrs() As String
        Dim tmpError As String = ""

        Dim dbConString As New DBConnectionString
        Dim DatabaseConnectionString As String = dbConString.DatabaseConnectionString

        If dbConString.ConnectionOK Then

            Try
                Cursor.Current = Cursors.WaitCursor

                Using Con As New SqlConnection(DatabaseConnectionString)
                    ' No parameters are added, so the command text must contain no placeholders.
                    Using DBUpdateCmd As New SqlCommand("EXEC sp_Run_MapEnrolmentwithQualID_forallAcYrs", Con)
                        DBUpdateCmd.CommandType = CommandType.Text
                        DBUpdateCmd.CommandTimeout = dbConString.Timeout

                        Con.Open()

                        DBUpdateCmd.ExecuteNonQuery()

                        Con.Close()
                    End Using
                End Using

            Catch ex As Exception

                tmpError = "Problem Mapping Enrolments to Qualifications (sp_Run_MapEnrolmentwithQualID_forallAcYrs): " & vbCrLf & ex.Message & vbCrLf & ex.StackTrace

            Finally
                Cursor.Current = Cursors.Default

                dbConString = Nothing
            End Try

        End If

        Return tmpError
    End Function

    ''' <summary>
    ''' Same shape as Run_sp_MapEnrolmentWithQualID but runs sp_MapEnrolmentGrade; only the
    ''' bracketed procedure name in the error text distinguishes the two failures.
    ''' </summary>
    Public Shared Function Run_sp_MapEnrolmentGrade(ByVal AcademicYearID As String) As String
        Dim tmpError As String = ""

        Dim dbConString As New DBConnectionString
        Dim DatabaseConnectionString As String = dbConString.DatabaseConnectionString

        If dbConString.ConnectionOK Then

            Try
                Cursor.Current = Cursors.WaitCursor

                Using Con As New SqlConnection(DatabaseConnectionString)
                    Using DBUpdateCmd As New SqlCommand("EXEC sp_MapEnrolmentGrade @AcademicYearID", Con)
                        DBUpdateCmd.Parameters.Add("@AcademicYearID", SqlDbType.VarChar)
                        DBUpdateCmd.Parameters("@AcademicYearID").Value = AcademicYearID
                        DBUpdateCmd.CommandType = CommandType.Text
                        DBUpdateCmd.CommandTimeout = dbConString.Timeout

                        Con.Open()

                        DBUpdateCmd.ExecuteNonQuery()

                        Con.Close()
                    End Using
                End Using

            Catch ex As Exception

                tmpError = "Problem Mapping Enrolments to Grades (sp_MapEnrolmentGrade): " & vbCrLf & ex.Message & vbCrLf & ex.StackTrace

            Finally
                Cursor.Current = Cursors.Default

                dbConString = Nothing
            End Try

        End If

        Return tmpError
    End Function

    ''' <summary>
    ''' The single key here is an Integer, a value type that cannot be Nothing, so the parameter is
    ''' always supplied; 0 or a negative number is passed through unchecked.
    ''' </summary>
    Public Shared Function Run_sp_MapEnrolmentGrade_forQualID(ByVal QualificationID As Integer) As String
        Dim tmpError As String = ""

        Dim dbConString As New DBConnectionString
        Dim DatabaseConnectionString As String = dbConString.DatabaseConnectionString

        If dbConString.ConnectionOK Then

            Try
                Cursor.Current = Cursors.WaitCursor

                Using Con As New SqlConnection(DatabaseConnectionString)
                    Using DBUpdateCmd As New SqlCommand("EXEC sp_MapEnrolmentGrade_forQualID @QualificationID", Con)
                        ' Bound as SqlDbType.Int, the only non-text parameter in this class, so
                        ' the procedure receives a number rather than a string.
                        DBUpdateCmd.Parameters.Add("@QualificationID", SqlDbType.Int)
                        DBUpdateCmd.Parameters("@QualificationID").Value = QualificationID
                        DBUpdateCmd.CommandType = CommandType.Text
                        DBUpdateCmd.CommandTimeout = dbConString.Timeout

                        Con.Open()

                        DBUpdateCmd.ExecuteNonQuery()

                        Con.Close()
                    End Using
                End Using

            Catch ex As Exception

                tmpError = "Problem Mapping Enrolments to Grades (sp_MapEnrolmentGrade_forQualID): " & vbCrLf & ex.Message & vbCrLf & ex.StackTrace

            Finally
                Cursor.Current = Cursors.Default

                dbConString = Nothing
            End Try

        End If

        Return tmpError
    End Function

    ''' <summary>
    ''' Runs sp_PopulateEnrolment_VAScope with no academic year or key, so the set of rows it
    ''' touches is decided entirely by the procedure.
    ''' </summary>
    Public Shared Function Run_sp_PopulateEnrolment_VAScope() As String
        Dim tmpError As String = ""

        Dim dbConString As New DBConnectionString
        Dim DatabaseConnectionString As String = dbConString.DatabaseConnectionString

        If dbConString.ConnectionOK Then

            Try
                Cursor.Current = Cursors.WaitCursor

                Using Con As New SqlConnection(DatabaseConnectionString)
                    Using DBUpdateCmd As New SqlCommand("EXEC sp_PopulateEnrolment_VAScope", Con)
                        DBUpdateCmd.CommandType = CommandType.Text
                        DBUpdateCmd.CommandTimeout = dbConString.Timeout

                        Con.Open()

                        DBUpdateCmd.ExecuteNonQuery()

                        Con.Close()
                    End Using
                End Using

            Catch ex As Exception

                tmpError = "Problem Setting the VA Scope field against Enrolment (sp_PopulateEnrolment_VAScope): " & vbCrLf & ex.Message & vbCrLf & ex.StackTrace

            Finally
                Cursor.Current = Cursors.Default

                dbConString = Nothing
            End Try

        End If

        Return tmpError
    End Function

    ''' <summary>
    ''' The procedure called, sp_MapEnrolmentWithCA_LearningAimRef, carries a Ref suffix that the
    ''' function name lacks; look it up by the command text, not the function name.
    ''' </summary>
    Public Shared Function Run_sp_MapEnrolmentWithCA_LearningAim(ByVal AcademicYearID As String) As String
        Dim tmpError As String = ""

        Dim dbConString As New DBConnectionString
        Dim DatabaseConnectionString As String = dbConString.DatabaseConnectionString

        If dbConString.ConnectionOK Then

            Try
                Cursor.Current = Cursors.WaitCursor

                Using Con As New SqlConnection(DatabaseConnectionString)
                    Using DBUpdateCmd As New SqlCommand("EXEC sp_MapEnrolmentWithCA_LearningAimRef @AcademicYearID", Con)
                        DBUpdateCmd.Parameters.Add("@AcademicYearID", SqlDbType.VarChar)
                        DBUpdateCmd.Parameters("@AcademicYearID").Value = AcademicYearID
                        DBUpdateCmd.CommandType = CommandType.Text
                        DBUpdateCmd.CommandTimeout = dbConString.Timeout

                        Con.Open()

                        DBUpdateCmd.ExecuteNonQuery()

                        Con.Close()
                    End Using
                End Using

            Catch ex As Exception

                tmpError = "Problem Mapping Enrolments to CA_LearningAim (sp_MapEnrolmentWithCA_LearningAimRef): " & vbCrLf & ex.Message & vbCrLf & ex.StackTrace

            Finally
                Cursor.Current = Cursors.Default

                dbConString = Nothing
            End Try

        End If

        Return tmpError
    End Function

    ''' <summary>
    ''' All-years counterpart of Run_sp_MapEnrolmentWithCA_LearningAim; like the other no-argument
    ''' functions it sends only the procedure name.
    ''' </summary>
    Public Shared Function Run_sp_Run_MapEnrolmentwithCA_LearningAim_forallAcYrs() As String
        Dim tmpError As String = ""

        Dim dbConString As New DBConnectionString
        Dim DatabaseConnectionString As String = dbConString.DatabaseConnectionString

        If dbConString.ConnectionOK Then

            Try
                Cursor.Current = Cursors.WaitCursor

                Using Con As New SqlConnection(DatabaseConnectionString)
                    ' A run across every academic year is still a single command, so the whole of
                    ' it must finish within dbConString.Timeout or it is reported as a failure.
                    Using DBUpdateCmd As New SqlCommand("EXEC sp_Run_MapEnrolmentwithCA_LearningAimRef_forallAcYrs", Con)
                        DBUpdateCmd.CommandType = CommandType.Text
                        DBUpdateCmd.CommandTimeout = dbConString.Timeout

                        Con.Open()

                        DBUpdateCmd.ExecuteNonQuery()

                        Con.Close()
                    End Using
                End Using

            Catch ex As Exception

                tmpError = "Problem Mapping Enrolments to CA_LearningAimRef (sp_Run_MapEnrolmentwithCA_LearningAim_forallAcYrs): " & vbCrLf & ex.Message & vbCrLf & ex.StackTrace

            Finally
                Cursor.Current = Cursors.Default

                dbConString = Nothing
            End Try

        End If

        Return tmpError
    End Function

    ''' <summary>
    ''' Per-year grade mapping for CA learning aims; its message prefix matches
    ''' sp_MapEnrolmentGrade's, so the bracketed name is what tells the two apart in a log.
    ''' </summary>
    Public Shared Function Run_sp_MapEnrolmentGradeCA(ByVal AcademicYearID As String) As String
        Dim tmpError As String = ""

        Dim dbConString As New DBConnectionString
        Dim DatabaseConnectionString As String = dbConString.DatabaseConnectionString

        If dbConString.ConnectionOK Then

            Try
                Cursor.Current = Cursors.WaitCursor

                Using Con As New SqlConnection(DatabaseConnectionString)
                    Using DBUpdateCmd As New SqlCommand("EXEC sp_MapEnrolmentGradeCA @AcademicYearID", Con)
                        DBUpdateCmd.Parameters.Add("@AcademicYearID", SqlDbType.VarChar)
                        DBUpdateCmd.Parameters("@AcademicYearID").Value = AcademicYearID
                        DBUpdateCmd.CommandType = CommandType.Text
                        DBUpdateCmd.CommandTimeout = dbConString.Timeout

                        Con.Open()

                        DBUpdateCmd.ExecuteNonQuery()

                        Con.Close()
                    End Using
                End Using

            Catch ex As Exception

                tmpError = "Problem Mapping Enrolments to Grades (sp_MapEnrolmentGradeCA): " & vbCrLf & ex.Message & vbCrLf & ex.StackTrace

            Finally
                Cursor.Current = Cursors.Default

                dbConString = Nothing
            End Try

        End If

        Return tmpError
    End Function

    ''' <summary>
    ''' LearningAimRef is bound as VarChar, so a reference containing letters or leading zeros
    ''' reaches the procedure unchanged, unlike the integer qualification key.
    ''' </summary>
    Public Shared Function Run_sp_MapEnrolmentGrade_forCA_LearningAimRef(ByVal LearningAimRef As String) As String
        Dim tmpError As String = ""

        Dim dbConString As New DBConnectionString
        Dim DatabaseConnectionString As String = dbConString.DatabaseConnectionString

        If dbConString.ConnectionOK Then

            Try
                Cursor.Current = Cursors.WaitCursor

                Using Con As New SqlConnection(DatabaseConnectionString)
                    Using DBUpdateCmd As New SqlCommand("EXEC sp_MapEnrolmentGrade_forCA_LearningAimRef @LearningAimRef", Con)
                        DBUpdateCmd.Parameters.Add("@LearningAimRef", SqlDbType.VarChar)
                        DBUpdateCmd.Parameters("@LearningAimRef").Value = LearningAimRef
                        DBUpdateCmd.CommandType = CommandType.Text
                        DBUpdateCmd.CommandTimeout = dbConString.Timeout

                        Con.Open()

                        DBUpdateCmd.ExecuteNonQuery()

                        Con.Close()
                    End Using
                End Using

            Catch ex As Exception

                tmpError = "Problem Mapping Enrolments to Grades (sp_MapEnrolmentGrade_forCA_LearningAimRef): " & vbCrLf & ex.Message & vbCrLf & ex.StackTrace

            Finally
                Cursor.Current = Cursors.Default

                dbConString = Nothing
            End Try

        End If

        Return tmpError
    End Function

    ''' <summary>
    ''' All-years grade run; its failure text begins with grades-to-enrolments wording rather than
    ''' the enrolments-to-grades wording of the per-year grade functions.
    ''' </summary>
    Public Shared Function Run_sp_Run_MapEnrolmentwithGrade_forallAcYrs() As String
        Dim tmpError As String = ""

        Dim dbConString As New DBConnectionString
        Dim DatabaseConnectionString As String = dbConString.DatabaseConnectionString

        If dbConString.ConnectionOK Then

            Try
                Cursor.Current = Cursors.WaitCursor

                Using Con As New SqlConnection(DatabaseConnectionString)
                    Using DBUpdateCmd As New SqlCommand("EXEC sp_Run_MapEnrolmentwithGrade_forallAcYrs", Con)
                        DBUpdateCmd.CommandType = CommandType.Text
                        DBUpdateCmd.CommandTimeout = dbConString.Timeout

                        Con.Open()

                        DBUpdateCmd.ExecuteNonQuery()

                        Con.Close()
                    End Using
                End Using

            Catch ex As Exception

                tmpError = "Problem Mapping Grades to Enrolments (sp_Run_MapEnrolmentwithGrade_forallAcYrs): " & vbCrLf & ex.Message & vbCrLf & ex.StackTrace

            Finally
                Cursor.Current = Cursors.Default

                dbConString = Nothing
            End Try

        End If

        Return tmpError
    End Function

    ''' <summary>
    ''' CA counterpart of the all-years grade run, with the same single-call timeout limit.
    ''' </summary>
    Public Shared Function Run_sp_Run_MapEnrolmentwithGradeCA_forallAcYrs() As String
        Dim tmpError As String = ""

        Dim dbConString As New DBConnectionString
        Dim DatabaseConnectionString As String = dbConString.DatabaseConnectionString

        If dbConString.ConnectionOK Then

            Try
                Cursor.Current = Cursors.WaitCursor

                Using Con As New SqlConnection(DatabaseConnectionString)
                    Using DBUpdateCmd As New SqlCommand("EXEC sp_Run_MapEnrolmentwithGradeCA_forallAcYrs", Con)
                        DBUpdateCmd.CommandType = CommandType.Text
                        DBUpdateCmd.CommandTimeout = dbConString.Timeout

                        Con.Open()

                        DBUpdateCmd.ExecuteNonQuery()

                        Con.Close()
                    End Using
                End Using

            Catch ex As Exception

                tmpError = "Problem Mapping Grades to Enrolments (sp_Run_MapEnrolmentwithGradeCA_forallAcYrs): " & vbCrLf & ex.Message & vbCrLf & ex.StackTrace

            Finally
                ' Resets the application-wide cursor to the default even if some other cursor was
                ' showing before the call began.
                Cursor.Current = Cursors.Default

                dbConString = Nothing
            End Try

        End If

        Return tmpError
    End Function

End Class
