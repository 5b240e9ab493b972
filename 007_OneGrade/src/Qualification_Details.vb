' Shows details for the qualification-academic-year record selected in the grid on the
' Qualification form: a chart of points from NationalLinesLookup_Normalised, text boxes with the
' qualification's ID, description, case count and band count, and a grid of its grade points. Each
' of the three populate routines reads SelectedRecordID on its own. The back and next buttons
' therefore move that grid's selection first, then rerun all three in the same order Load uses.
' The Qualification form is enabled again whenever this form closes.
Imports System.ComponentModel
Imports System.Windows.Forms.DataVisualization.Charting
Public Class Qualification_Details

    ''' <summary>
    ''' The populate steps run in sequence, and an exception from any of them is shown in ErrMsgbox
    ''' and skips the steps that follow it.
    ''' </summary>
    Private Sub Qualification_Details_Load(sender As Object, e As EventArgs) Handles Me.Load

        Try

            PopulateandConfigureChart()  'creates chart with datasource from database

            PopulateOtherData()  'populates boxes with associated values from database

            PopulateGrades()

        Catch ex As Exception

            ErrMsgbox.Show(ex.Message, ex.StackTrace)

        End Try

    End Sub

    Private Sub PopulateandConfigureChart()


        ' The academic year number is fetched through the join so that the x-axis range further
        ' down can depend on it.
        Dim SelectedQualificationAcYrID As Integer = Qualification.ExtendedDataGridView1.SelectedRecordID
        Dim SelectedAcademicYearNo As Integer = SQLData.GetSingleSQLIntegerValue("SELECT AcademicYearNo FROM AcademicYear " &
                                                                                 "INNER JOIN QualificationAcYr ON QualificationAcYr.AcademicYearID = AcademicYear.AcademicYearID " &
                                                                                 "AND QualificationAcYr.ID = " & SelectedQualificationAcYrID.ToString)
        ' Points are cleared first so that repeated calls from the back and next buttons do not
        ' add to the previous record's line.
        For Each x As Series In Chart1.Series

            x.Points.Clear()

        Next

        Dim ChartData As DataTable = FillDatatable(SelectedQualificationAcYrID)

        Dim MaxYValue As Double = 0

        For Each row In ChartData.Rows

            ' The first column becomes X and the second becomes Y, each rounded to one decimal
            ' place with midpoints going away from zero, so 3.45 plots as 3.5 and 2.25 as 2.3.
            ' Rows arrive in XYPoint order, which sets the order in which the points are joined.
            Chart1.Series(0).Points.AddXY(Convert.ToDouble(Decimal.Round(row(0), 1, MidpointRounding.AwayFromZero)), Convert.ToDouble(Decimal.Round(row(1), 1, MidpointRounding.AwayFromZero)))

            ' The largest rounded Y is kept so the y-axis can end there, and it stays 0 when there
            ' are no rows.
            If row(1) > MaxYValue Then MaxYValue = Convert.ToDouble(Decimal.Round(row(1), 1, MidpointRounding.AwayFromZero))

        Next

        Chart1.ChartAreas(0).AxisX.MajorGrid.LineDashStyle = DataVisualization.Charting.ChartDashStyle.Dot
        Chart1.ChartAreas(0).AxisY.MajorGrid.LineDashStyle = DataVisualization.Charting.ChartDashStyle.Dot
        Chart1.ChartAreas(0).AxisX.LineColor = Color.DarkSlateBlue
        Chart1.ChartAreas(0).AxisY.LineColor = Color.DarkSlateBlue

        Chart1.ChartAreas(0).AxisX.RoundAxisValues()

        ' Years numbered 2017 or later get an x-axis running from 0 to 10, and earlier years get
        ' one running from 0 to 80.
        If SelectedAcademicYearNo >= 2017 Then
            Chart1.ChartAreas(0).AxisX.Maximum = 10
        Else
            Chart1.ChartAreas(0).AxisX.Maximum = 80
        End If

        Chart1.ChartAreas(0).AxisX.Minimum = 0

        Chart1.ChartAreas(0).AxisX.Title = "Entry Points"

        ' The y-axis is fixed to run from zero up to the highest plotted value.
        Chart1.ChartAreas(0).AxisY.Maximum = MaxYValue
        Chart1.ChartAreas(0).AxisY.Minimum = 0
        Chart1.ChartAreas(0).AxisY.Title = "Exit Points"


        Chart1.ChartAreas(0).BackColor = Color.Azure


        With Chart1.Series("Series1")

            .IsVisibleInLegend = False
            .Color = Color.DarkSlateBlue

        End With

        ' The chart replaces the #VALX and #VALY keywords with the hovered point's X and Y values.
        Chart1.Series(0).ToolTip = "#VALX, #VALY"

    End Sub

    ''' <summary>
    ''' Reads the XValue and YValue pairs for one QualificationAcYrID with a parameterised query
    ''' sorted by XYPoint. When the connection check fails, the table comes back with no rows. When
    ''' the query throws, the error is shown and the table is returned as it stands.
    ''' </summary>
    Private Function FillDatatable(QualificationAcYrID As Integer) As DataTable

        Dim dt As New DataTable

        Dim LocalServerString As New DBConnectionString

        Dim ConString As String = LocalServerString.DatabaseConnectionString

        If LocalServerString.ConnectionOK Then

            Try

                Using con As New SqlClient.SqlConnection(ConString)

                    Using cmd As New SqlClient.SqlCommand("SELECT XValue, YValue FROM NationalLinesLookup_Normalised " &
                                                          "WHERE QualificationAcYrID = @QualificationAcYrID ORDER BY XYPoint", con)

                        cmd.Parameters.Add("@QualificationAcYrID", SqlDbType.Int)
                        cmd.Parameters("@QualificationAcYrID").Value = QualificationAcYrID
                        cmd.CommandType = CommandType.Text

                        Using da As New SqlClient.SqlDataAdapter(cmd)

                            Using dt

                                da.Fill(dt)

                            End Using

                        End Using

                    End Using

                End Using

            Catch ex As Exception

                ErrMsgbox.Show(ex.Message, ex.StackTrace)

            End Try

        End If

        Return dt

    End Function

    ''' <summary>
    ''' The four boxes are cleared first and then filled from each row the join returns. When
    ''' several rows match, the last row's values stay showing, and when none match the boxes stay
    ''' blank.
    ''' </summary>
    Private Sub PopulateOtherData()

        Try


            Dim CurrentQualID As Integer = Qualification.ExtendedDataGridView1.SelectedRecordID

            txtWholeQualID.Text = ""
            txtDescription.Text = ""
            txtCases.Text = ""
            txtBands.Text = ""


            For Each Row In SQLData.GetSQLDataTable("SELECT Q.WholeQualID, Q.QualificationDescription, N.NumberOfCases, N.NumberOfBands FROM " &
                                                        "NationalLinesLookup N " &
                                                        "INNER JOIN QualificationAcYr QAY ON N.QualificationAcYrID = QAY.ID " &
                                                        "INNER JOIN QualificationLookup Q ON Q.ID = QAY.QualificationID " &
                                                        "WHERE N.QualificationAcYrID = " & CurrentQualID).Rows

                txtWholeQualID.Text = Row.itemarray(0).ToString
                txtDescription.Text = Row.itemarray(1).ToString
                txtCases.Text = Row.itemarray(2).ToString
                txtBands.Text = Row.itemarray(3).ToString

            Next

        Catch ex As Exception

            ErrMsgbox.Show(ex.Message, ex.StackTrace)

        End Try

    End Sub

    ''' <summary>
    ''' Moves the Qualification grid's selection back one record before refreshing, because every
    ''' populate step reads SelectedRecordID.
    ''' </summary>
    Private Sub btnBack_Click(sender As Object, e As EventArgs) Handles btnBack.Click

        Try

            Qualification.ExtendedDataGridView1.MoveBackRecord(True)

            PopulateandConfigureChart()

            PopulateOtherData()

            PopulateGrades()

        Catch ex As Exception

            ErrMsgbox.Show(ex.Message, ex.StackTrace)

        End Try

    End Sub


    ''' <summary>
    ''' Works like the back button but moves the grid's selection forward one record before
    ''' refreshing.
    ''' </summary>
    Private Sub btnNext_Click(sender As Object, e As EventArgs) Handles btnNext.Click

        Try

            Qualification.ExtendedDataGridView1.MoveNextRecord(True)

            PopulateandConfigureChart()

            PopulateOtherData()

            PopulateGrades()

        Catch ex As Exception

            ErrMsgbox.Show(ex.Message, ex.StackTrace)

        End Try

    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click

        Try

            ' Enables the Qualification form again before this form closes.
            Qualification.Enabled = True

            Me.Close()

        Catch ex As Exception

            ErrMsgbox.Show(ex.Message, ex.StackTrace)

        End Try

    End Sub

    Private Sub Qualification_Details_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing

        Try

            ' Handles closes that do not go through the close button, such as the title bar, so
            ' the Qualification form is enabled again in every case.
            Qualification.Enabled = True

        Catch ex As Exception

            ErrMsgbox.Show(ex.Message, ex.StackTrace)

        End Try

    End Sub

    Private Sub Student_Details_Move(sender As Object, e As EventArgs) Handles Me.Move

        Try

            ' When Main's TabControl is on the primary screen, the form's top-left corner is held
            ' at (30, 45) or beyond, so a drag to (10, 100) snaps to (30, 100). Setting Location
            ' again finds the values already in range and changes nothing further.
            If Screen.FromControl(Main.TabControl1).Primary Then

                ' The current screen is the primary screen.
                Dim x As Integer = Me.Location.X
                Dim y As Integer = Me.Location.Y

                If x < 30 Then x = 30
                If y < 45 Then y = 45

                Me.Location = New Point(x, y)

            End If

        Catch ex As Exception

            ErrMsgbox.Show(ex.Message, ex.StackTrace)

        End Try

    End Sub

    Private Sub PopulateGrades()

        Try

            Dim SelectedQualificationAcYrID As Integer = Qualification.ExtendedDataGridView1.SelectedRecordID
            ' The grade grid is filtered by the parent QualificationID looked up from the
            ' academic-year record, not by the record ID itself.
            Dim SelectedQualificationID As Integer = SQLData.GetSingleSQLIntegerValue("SELECT QualificationID FROM QualificationAcYr WHERE ID = " & SelectedQualificationAcYrID.ToString)


            Dim DataSourceColumnSpecification As New DataSourceColumnSpecification


            DetailsDataGrid4.DataSource = "vQualificationGradePoints"
            DetailsDataGrid4.ColumnArrayList = DataSourceColumnSpecification.vQualificationGradePointsColumnList
            DetailsDataGrid4.WhereClause = "ID = " & SelectedQualificationID
            DetailsDataGrid4.DefaultSortOrder = "GradeNo ASC"
            ' BindGrid is called after the source, columns, filter and sort order have all been
            ' set, so the binding uses every one of them.
            DetailsDataGrid4.BindGrid()

        Catch ex As Exception

            ErrMsgbox.Show(ex.Message, ex.StackTrace)

        End Try

    End Sub

End Class
