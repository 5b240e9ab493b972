' Lets the user pick an academic year and then fills a grid from a stored procedure for that year.
' The constructor fills the year list from visible AcademicYear rows and preselects the year a
' database function gives for today. The grid stays empty until the button is clicked, which calls
' BindData with the current selection. Errors at each stage are shown in an error box.
Imports System.Data.SqlClient
Public Class TablesCheckingProgression
    Public Sub New()
        InitializeComponent()
        Try
            Load_cboAcademicYearID()
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        Finally
        End Try
    End Sub
    Private Sub BindData()
        Dim pAcademicYearID As String
        pAcademicYearID = ""
        ' Single quotes in the year are doubled and the whole value is wrapped in quotes, so it
        ' forms one quoted argument after the procedure name. An empty list leaves SelectedValue
        ' as Nothing, so ToString throws, and the button handler reports it.
        pAcademicYearID = "'" + cboAcademicYearID.SelectedValue.ToString.Replace("'", "''") + "'"
        Dim dcs As New DataSourceColumnSpecification
        ExtendedDataGridView1.DataSource = "sp_KS5PupTablescheckingProgression " & pAcademicYearID
        ExtendedDataGridView1.DataSourceType = "Stored Procedure"
        ExtendedDataGridView1.ColumnArrayList = dcs.sp_KS5PupTablescheckingProgressionColumnList
        ExtendedDataGridView1.DefaultSortOrder = "AcademicYearID DESC, Source ASC, StudentRef ASC"
        ExtendedDataGridView1.ParentGridForm = Me
        ExtendedDataGridView1.BorderStyle = BorderStyle.None
        ExtendedDataGridView1.ColorCells = True
        ExtendedDataGridView1.BindGrid()
    End Sub

    Private Sub Load_cboAcademicYearID()
        Dim dbcs As New DBConnectionString
        Dim ConStr As String = dbcs.DatabaseConnectionString
        ' If the connection check fails, the year list stays empty and nothing is shown to the
        ' user here.
        If dbcs.ConnectionOK = True Then
            Dim SQLcmd As String
            Try
                SQLcmd = "SELECT AcademicYearID FROM AcademicYear " & _
                    "WHERE Visible = 1 ORDER BY [Order] "
                Using conn As New SqlConnection(ConStr)
                    conn.Open()
                    Using cmd As New SqlCommand(SQLcmd, conn)

                        Dim dr As SqlDataReader = cmd.ExecuteReader()
                        Dim dt As New DataTable
                        dt.Load(dr)
                        cboAcademicYearID.ValueMember = "AcademicYearID"
                        cboAcademicYearID.DisplayMember = "AcademicYearID"
                        ' Both members are set before DataSource, so the binding uses the
                        ' AcademicYearID column for text and value from the start.
                        cboAcademicYearID.DataSource = dt
                    End Using
                End Using
                ' This runs only after the list is bound, because SelectedValue can match only
                ' items already loaded; a blank result skips preselection.
                Dim defaultAcademicYear As String = SQLData.GetSingleSQLStringValue("SELECT dbo.GetAcademicYearFromDate(GetDate())")
                If Not String.IsNullOrWhiteSpace(defaultAcademicYear) Then
                    cboAcademicYearID.SelectedValue = defaultAcademicYear
                End If
            Catch ex As Exception
                ErrMsgbox.Show("There was a problem connecting to the SQL Server Database." & vbNewLine & ex.Message, ex.StackTrace)
            Finally

            End Try
        End If
    End Sub

    Private Sub btnPopulateGrid_Click(sender As Object, e As EventArgs) Handles btnPopulateGrid.Click
        Try
            BindData()
        Catch ex As Exception
            ErrMsgbox.Show("There was a problem loading the data grid." & vbNewLine & ex.Message, ex.StackTrace)
        End Try
    End Sub
End Class
