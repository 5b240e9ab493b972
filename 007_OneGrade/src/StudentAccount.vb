' Shows student accounts in an extended grid, filtered by the academic year chosen in a combo box.
' The constructor fills the combo from the visible rows of the AcademicYear table and preselects
' the year returned by a database function. It then binds the grid. Each grid load rebuilds the
' where clause from the combo's selected value, so changing the combo's text rebinds the grid
' through the TextChanged handler. Errors from either load are shown through ErrMsgbox instead of
' being raised.
Imports System.Data.SqlClient

Public Class StudentAccount
    Private mFormMode As Integer

    Public Property FormMode() As Integer
        Get
            Return mFormMode
        End Get
        Set(value As Integer)
            mFormMode = value
        End Set
    End Property

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Load_cboAcademicYearID()
        ' Runs after the combo is loaded so that the first binding is filtered by the preselected
        ' year.
        Load_Grid()


    End Sub

    Private Sub Load_Grid()
        Try
            Dim vAcadamicYear = ""
            ' With no selection, vAcadamicYear stays empty, so WhereClause is left empty and the
            ' grid shows every academic year.
            If IsNothing(cboAcademicYearID.SelectedValue) Then
                vAcadamicYear = ""
            Else
                ' Single quotes are doubled so the value stays one SQL literal; for example O'B
                ' becomes 'O''B'.
                vAcadamicYear = "'" & cboAcademicYearID.SelectedValue.ToString.Replace("'", "''") & "'"
            End If

            Dim mColumns As New DataSourceColumnSpecification

            ExtendedDataGridView1.DataSource = "vStudentUserInformation"
            ExtendedDataGridView1.ColumnArrayList = mColumns.StudentAccountColumnList
            ExtendedDataGridView1.DefaultSortOrder = "Surname ASC, Forenames ASC, DOB ASC"
            ExtendedDataGridView1.DetailsForm = "StudentAccount_Details"
            If Len(vAcadamicYear) = 0 Then
                ExtendedDataGridView1.WhereClause = ""
            Else
                ExtendedDataGridView1.WhereClause = " AcademicYearID = " & vAcadamicYear
            End If
            ExtendedDataGridView1.ParentGridForm = Me
            ExtendedDataGridView1.BorderStyle = Windows.Forms.BorderStyle.None
            ExtendedDataGridView1.BindGrid()
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try

    End Sub
    Private Sub Load_cboAcademicYearID()

        Dim mConnectionString As String
        Dim mDBConnectionString As New DBConnectionString
        mConnectionString = mDBConnectionString.DatabaseConnectionString

        ' If the connection check fails, the combo stays empty and Load_Grid then binds with no
        ' filter.
        If mDBConnectionString.ConnectionOK Then
            Try
                Dim mSQLString As String
                Dim mResultDataTable As DataTable

                mSQLString = "SELECT AcademicYearID FROM AcademicYear " &
                    "WHERE Visible = 1 " &
                    "ORDER BY [Order] "

                mResultDataTable = New DataTable

                Using mConnection As New SqlConnection(mConnectionString)
                    mConnection.Open()
                    Using mSQLCommand As SqlCommand = New SqlCommand(mSQLString, mConnection)
                        Dim mDataReader As SqlDataReader = mSQLCommand.ExecuteReader
                        mResultDataTable.Load(mDataReader)
                        cboAcademicYearID.ValueMember = "AcademicYearID"
                        cboAcademicYearID.DisplayMember = "AcademicYearID"
                        cboAcademicYearID.DataSource = mResultDataTable
                    End Using
                End Using

                Dim mStrCurrentAcademicYear As String = SQLData.GetSingleSQLStringValue("SELECT dbo.GetAcademicYearFromDate(GetDate())")
                ' The selection changes only when the function returns non-blank text.
                If Not String.IsNullOrWhiteSpace(mStrCurrentAcademicYear) Then
                    cboAcademicYearID.SelectedValue = mStrCurrentAcademicYear
                End If

            Catch ex As System.Exception
                ErrMsgbox.Show("There was a problem connecting to the SQL Server Database." & vbCrLf & ex.Message,
                               ex.StackTrace)
            Finally
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Fires on every text change, including changes made while the combo is being loaded, and
    ''' rebinds the grid each time.
    ''' </summary>
    Private Sub cboAcademicYearID_TextChanged(sender As Object, e As EventArgs) Handles cboAcademicYearID.TextChanged
        Load_Grid()
    End Sub
End Class
