Public Class VAMapping_Details_Qualification_Details

    Private Sub Qualification_Details_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try
            ' Determine whether qualification is an L3VA Category qual or a Regulated Qual (i.e. not of a Category), based on ID of QualificationCodeID column in vVAMapping_ListofQualsAvailabletoMapto view. 
            ' QualificationCodeID will only be > 0 if the qual type is L3VA, otherwise ID will be < 0.

            Dim VAMappingID As Integer = VAMapping_Details.ExtendedDataGridView1.SelectedRecordID
            Dim QualificationCodeID As Integer = SQLData.GetSingleSQLIntegerValue("SELECT QualificationCodeID FROM vVAMapping_ListofQualsAvailabletoMapto WHERE ID = " & VAMappingID)
            ' Only a value above zero counts as L3VA, so a zero QualificationCodeID takes the
            ' non-L3VA branch, the same as a negative one.
            If QualificationCodeID > 0 Then
                'This is an L3VA-type Qualification, therefore populate the chart, details and grades grid
                PopulateandConfigureChart()  ' Populates and configures the National Lines chart
                PopulateOtherData()  ' Populate details: Whole Qual ID, Cases, Bands, etc.
                PopulateGrades()  ' Populates the grid for Qualification grades
            Else
                ' Not an L3VA-type qualification, therefore hide the L3VA details and display a message to that effect
                txtInformation.Visible = True
                txtInformation.Text = "Only L3VA information is displayed here (Applied General, Tech Level VA, A Level).  For CA Avg Grade, see column on far right of previous screen."
                Label1.Visible = False
                Label2.Visible = False
                DetailsDataGrid4.Visible = False
                Chart1.Visible = False

                Dim WholeQualID = SQLData.GetSingleSQLStringValue("SELECT QualificationDescription + ' ' + QualCode FROM vVAMapping_ListofQualsAvailabletoMapto WHERE ID = " & VAMappingID.ToString)
                Dim GradeRange_Long = SQLData.GetSingleSQLStringValue("SELECT GradeRange_Long FROM vVAMapping_ListofQualsAvailabletoMapto WHERE ID = " & VAMappingID.ToString)
                txtFullGradeRangeCA.Text = WholeQualID.ToString & ".  Grade Range: " & GradeRange_Long.ToString
                txtFullGradeRangeCA.Visible = True
            End If

            ' The main menu and tabs stay disabled while this window is open. The Closing handler
            ' turns them back on, so these two lines and those must stay paired.
            OneGrade.Main.MenuStrip1.Enabled = False
            OneGrade.Main.TabControl1.Enabled = False

        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try

    End Sub

    Private Sub PopulateandConfigureChart()
        ' Populates and configures the National Lines chart

        Dim VAMappingID As Integer = VAMapping_Details.ExtendedDataGridView1.SelectedRecordID
        ' The latest national data year decides which year's national line is charted.
        Dim LatestNationalDataAcYr As String = SQLData.GetSingleSQLStringValue("SELECT LatestNationalDataAcYr FROM vVAMapping_ListofQualsAvailabletoMapto WHERE ID = " & VAMappingID.ToString)

        Dim GradeRange_Long = SQLData.GetSingleSQLStringValue("SELECT GradeRange_Long FROM vVAMapping_ListofQualsAvailabletoMapto WHERE ID = " & VAMappingID.ToString)
        ' This box is only made visible in the non-L3VA branch of Load, so on this path the text
        ' stays hidden.
        txtFullGradeRangeCA.Text = GradeRange_Long.ToString

        ' Doubling any quote keeps an apostrophe in the year text from ending the SQL string
        ' literal.
        Dim QualificationAcYrID As Integer = SQLData.GetSingleSQLIntegerValue("SELECT ID FROM QualificationAcYr WHERE QualificationID = " & VAMappingID.ToString & " AND AcademicYearID = '" & Replace(LatestNationalDataAcYr, "'", "''") & "'")
        Dim AcademicYearNo As Integer = SQLData.GetSingleSQLIntegerValue("SELECT AcademicYearNo FROM AcademicYear INNER JOIN QualificationAcYr ON QualificationAcYr.AcademicYearID = AcademicYear.AcademicYearID AND QualificationAcYr.ID = " & QualificationAcYrID.ToString)


        For Each series As DataVisualization.Charting.Series In Chart1.Series
            ' Clearing first means only this qualification's points are drawn on the designer's
            ' series.
            series.Points.Clear()
        Next

        Dim dtReturned As DataTable = FillDatatable(QualificationAcYrID)
        Dim maxYPoint As Double = 0


        ' Data is in a table with only two columns, each row being an 'X Value' and a 'Y Value'
        For Each x In dtReturned.Rows
            ' Add points to chart series.  X values are entry points and Y values are exit points. Round these values to 1 dp
            Me.Chart1.Series(0).Points.AddXY(Decimal.Round(x(0), 1, MidpointRounding.AwayFromZero), Decimal.Round(x(1), 1, MidpointRounding.AwayFromZero))
            ' The maximum Y value is used to scale the Y Axis
            If x(1) > maxYPoint Then
                ' Values are rounded to 1 dp away from zero, so 7.25 becomes 7.3 where banker's
                ' rounding would give 7.2. The axis maximum therefore equals the highest plotted
                ' exit point. With no rows, maxYPoint stays 0.
                maxYPoint = Decimal.Round(x(1), 1, MidpointRounding.AwayFromZero)
            End If
        Next

        ' == Add chart markers and configure axes etc. ==
        ' First add major gridlines and markers for each axis, in Dot style
        Me.Chart1.ChartAreas(0).AxisX.MajorGrid.LineDashStyle = DataVisualization.Charting.ChartDashStyle.Dot
        Me.Chart1.ChartAreas(0).AxisY.MajorGrid.LineDashStyle = DataVisualization.Charting.ChartDashStyle.Dot

        ' Set line colour of Axes to DarkSlateBlue
        Me.Chart1.ChartAreas(0).AxisX.LineColor = Drawing.Color.DarkSlateBlue
        Me.Chart1.ChartAreas(0).AxisY.LineColor = Drawing.Color.DarkSlateBlue

        Me.Chart1.ChartAreas(0).AxisX.RoundAxisValues()
        ' Set X Axis maximum to be 10 if acyr>= 2017, else is 80
        If AcademicYearNo >= 2017 Then
            ' The X maximum depends only on the academic year, 10 from 2017 on and 80 before. It
            ' does not follow the data, unlike the Y maximum.
            Me.Chart1.ChartAreas(0).AxisX.Maximum = 10
        Else
            Me.Chart1.ChartAreas(0).AxisX.Maximum = 80
        End If

        Me.Chart1.ChartAreas(0).AxisX.Minimum = 0
        Me.Chart1.ChartAreas(0).AxisX.Title = "Entry Points"
        ' This is the rounded highest exit point from the loop above.
        Me.Chart1.ChartAreas(0).AxisY.Maximum = maxYPoint
        Me.Chart1.ChartAreas(0).AxisY.Minimum = 0
        Me.Chart1.ChartAreas(0).AxisY.Title = "Exit Points"

        ' Set background of ChartArea to Azure to show up the DarkSlateBlue axes more
        Me.Chart1.ChartAreas(0).BackColor = Drawing.Color.Azure

        ' Configure the Series of values: invisible in the Legend and DarkSlateBlue
        Dim NLS As System.Windows.Forms.DataVisualization.Charting.Series = Chart1.Series("Series1")
        ' "Series1" is the name the designer gives Series(0), so this is the same series that was
        ' filled above.
        NLS.IsVisibleInLegend = False
        NLS.Color = Drawing.Color.DarkSlateBlue

        ' Tool tips showing X,Y values
        Me.Chart1.Series(0).ToolTip = "#VALX, #VALY"
    End Sub

    Private Function FillDatatable(QualificationAcYrID As Integer) As DataTable
        ' Creates and fills a datatable with the National Line X,Y values, contained in NationalLinesLookup_Normalised
        Dim dt As New DataTable

        Dim dbconnstring As DBConnectionString = New DBConnectionString
        Dim strConnString As String = dbconnstring.DatabaseConnectionString
        ' If the connection check fails, an empty table is returned and the chart gets no points.
        If dbconnstring.ConnectionOK Then

            Try
                Using conn As New SqlClient.SqlConnection(strConnString)

                    ' XYPoint sets the order in which the line joins the points. X values are not
                    ' sorted separately.
                    Using comm As New SqlClient.SqlCommand("SELECT XValue, YValue FROM NationalLinesLookup_Normalised WHERE QualificationAcYrID = @QualificationAcYrID ORDER BY XYPoint", conn)
                        ' Parameters
                        comm.Parameters.Add("@QualificationAcYrID", SqlDbType.Int)
                        comm.Parameters("@QualificationAcYrID").Value = QualificationAcYrID

                        comm.CommandType = CommandType.Text

                        Using da As New SqlClient.SqlDataAdapter(comm)
                            Using (dt)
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

    Private Sub PopulateOtherData()
        ' Populates data into grouped fields in 'Other Details'
        Try
            Dim VAMappingID As Integer = VAMapping_Details.ExtendedDataGridView1.SelectedRecordID
            Dim LatestNationalDataAcYr As String = SQLData.GetSingleSQLStringValue("SELECT LatestNationalDataAcYr FROM vVAMapping_ListofQualsAvailabletoMapto WHERE ID = " & VAMappingID.ToString)
            Dim QualificationAcYrID As Integer = SQLData.GetSingleSQLIntegerValue("SELECT ID FROM QualificationAcYr WHERE QualificationID = " & VAMappingID.ToString & " AND AcademicYearID = '" & Replace(LatestNationalDataAcYr, "'", "''") & "'")
            Dim AcademicYearNo As Integer = SQLData.GetSingleSQLIntegerValue("SELECT AcademicYearNo FROM AcademicYear INNER JOIN QualificationAcYr ON QualificationAcYr.AcademicYearID = AcademicYear.AcademicYearID AND QualificationAcYr.ID = " & QualificationAcYrID.ToString)
            ' The year shown is the latest national data year, the same one used for the chart.
            txtAcademicYearID.Text = LatestNationalDataAcYr.ToString

            ' Clearing first leaves the fields blank when there is no NationalLinesLookup row.
            ' With several rows, the last row wins.
            txtWholeQualID.Text = ""
            txtDescription.Text = ""
            txtCases.Text = ""
            txtBands.Text = ""

            Dim dtDisplay As DataTable = SQLData.GetSQLDataTable("SELECT Q.WholeQualID, Q.QualificationDescription, N.NumberOfCases, N.NumberOfBands " & _
                "FROM NationalLinesLookup N INNER JOIN QualificationAcYr QAY ON N.QualificationAcYrID = QAY.ID INNER JOIN QualificationLookup Q ON Q.ID = QAY.QualificationID " & _
                "WHERE N.QualificationAcYrID = " & QualificationAcYrID)

            For Each item In dtDisplay.Rows
                txtWholeQualID.Text = item.itemarray(0).ToString
                txtDescription.Text = item.itemarray(1).ToString
                txtCases.Text = item.itemarray(2).ToString
                txtBands.Text = item.itemarray(3).ToString
            Next
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try

    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Try
            ' The Closing handler also sets this when Close is called, so the form is re-enabled
            ' twice on this path.
            VAMapping_Details.Enabled = True
            Me.Close()

        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Closing runs on every way out: the Close button, Esc through CancelButton, and the title-bar
    ''' close. Re-enabling belongs here so that no path leaves the main window locked.
    ''' </summary>
    Private Sub Qualification_Details_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        Try
            VAMapping_Details.Enabled = True
            OneGrade.Main.MenuStrip1.Enabled = True
            OneGrade.Main.TabControl1.Enabled = True
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    ' Move this form: adjust location so it cannot be moved into an unwanted position
    Private Sub Student_Details_Move(sender As Object, e As EventArgs) Handles Me.Move
        Try
            'Only move form if it is on the Primary screen; it is 'stuck' in top left corner of Secondary screen
            ' This shows form on Primary screen only: it cannot be accessed/seen if left on the Secondary screen
            If Screen.FromControl(OneGrade.Main.TabControl1).Primary Then
                Dim newX As Integer = Me.Location.X
                Dim newY As Integer = Me.Location.Y
                ' The form is kept at least 30 pixels right and 45 down. A drag to (10, 20) snaps
                ' to (30, 45). Setting Location raises Move again, but the clamped values no
                ' longer change, so it settles.
                If newX < 30 Then newX = 30
                If newY < 45 Then newY = 45
                Me.Location = New System.Drawing.Point(newX, newY)
            End If

        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    Private Sub PopulateGrades()
        Try
            ' Populates the grid for Qualification grades

            Dim VAMappingID As Integer = VAMapping_Details.ExtendedDataGridView1.SelectedRecordID
            Dim DSCS As New DataSourceColumnSpecification
            DetailsDataGrid4.DataSource = "vQualificationGradePoints"
            DetailsDataGrid4.ColumnArrayList = DSCS.vQualificationGradePointsColumnList
            ' The grade view's ID column is matched against the mapping record's ID.
            DetailsDataGrid4.WhereClause = "ID = " & VAMappingID
            DetailsDataGrid4.DefaultSortOrder = "GradeNo ASC"
            DetailsDataGrid4.BindGrid()

        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub
End Class
