' A details form that shows national reference data for the learning aim currently selected in the
' LearningAim form's grid. On load and after each Back/Next step, PopulateData reads the selected
' row from that grid, sets the heading, and picks which grids to show from the row's
' ValueAddedType and InScope values. When a row is selected in DetailsDataGrid1, its event fills
' the grade grid and, if the parent row has L3VA national data, plots the national line chart and
' fills the case and band counts. Every lookup reads the LearningAim form's grid, so that form
' must stay open, and it is re-enabled when this form closes.
Imports System.Data.SqlClient
Imports System.Windows.Forms.DataVisualization.Charting

Public Class LearningAim_Details

    ''' <summary>
    ''' Copied from the parent grid's selection each time PopulateData runs.
    ''' </summary>
    Dim SelectedRecordID As Integer = 0
    ''' <summary>
    ''' Row index into LearningAim's grid, used by every SelectedCellValue call in this form. Only
    ''' PopulateData refreshes it, so the event handlers read the row that was current at the last
    ''' populate.
    ''' </summary>
    Dim SelectedRowIndex As Integer = 0

    Private Sub Qualification_Details_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            PopulateData()
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    Private Sub PopulateData()

        ' Must run before any SelectedCellValue call below, since they all pass SelectedRowIndex.
        SelectedRecordID = LearningAim.ExtendedDataGridView1.SelectedRecordID
        SelectedRowIndex = LearningAim.ExtendedDataGridView1.SelectedRowIndex

        'Pre-set controls on form
        DetailsDataGrid1.Visible = False
        DetailsDataGrid4.Visible = False
        Panel1.Visible = False
        ' The default state assumes no national data. The L3VA or CA branch below hides this label
        ' and shows the grids, while any other ValueAddedType leaves the label showing.
        lblInfo.Text = "No National Data is related to this Learning Aim"
        lblInfo.Visible = True
        DetailsDataGrid2.Visible = False
        lblScope.Visible = False

        'Populate form headings
        Dim LearningAimRef As String = LearningAim.ExtendedDataGridView1.SelectedCellValue(SelectedRowIndex, "LearningAimRef")
        Dim LearningAimRefTitle As String = LearningAim.ExtendedDataGridView1.SelectedCellValue(SelectedRowIndex, "LearningAimRefTitle")
        txtLearningAimDescription.Text = LearningAimRef & " " & LearningAimRefTitle

        'Only populate Grades grid if Level 3 Value Added Data exists
        If LearningAim.ExtendedDataGridView1.SelectedCellValue(SelectedRowIndex, "ValueAddedType") = "L3VA" Then
            DetailsDataGrid1.Visible = True
            ' Panel1 is shown only for L3VA; the CA branch below leaves it hidden.
            Panel1.Visible = True
            DetailsDataGrid4.Visible = True
            lblInfo.Visible = False

            PopulateL3VAGrid()
        End If

        ' A row holds one ValueAddedType, so at most one of these two branches runs.
        If LearningAim.ExtendedDataGridView1.SelectedCellValue(SelectedRowIndex, "ValueAddedType") = "CA" Then
            DetailsDataGrid1.Visible = True
            DetailsDataGrid4.Visible = True
            lblInfo.Visible = False

            PopulateCAGrid()
        End If

        ' Runs whatever the value-added type is; the scope grid shows or hides itself based on
        ' InScope.
        PopulateScopeGrid()

    End Sub


    Private Sub PopulateCAGrid()

        ' Any exception is caught and ignored here, so the grid stays visible but may be left
        ' unbound.
        Try
            Dim LearningAimRef As String = LearningAim.ExtendedDataGridView1.SelectedCellValue(SelectedRowIndex, "LearningAimRef")


            ' An empty reference skips binding, and DetailsDataGrid1 keeps its previous contents.
            If Len(LearningAimRef) > 0 Then

                Dim ColSpec As New DataSourceColumnSpecification

                DetailsDataGrid1.Visible = True
                'Set the Datagrid's DataSource and DefaultSortOrder
                DetailsDataGrid1.DataSource = "vLearningAim_CA_National"
                'Set it's DataGridView's Column names and headers
                DetailsDataGrid1.ColumnArrayList = ColSpec.vLearningAim_CA_National_EstActColumnList

                ' Single quotes are doubled for the SQL literal, so a reference such as O'X
                ' becomes 'O''X'.
                DetailsDataGrid1.WhereClause = "LearningAimRef = '" & Replace(LearningAimRef, "'", "''") & "'"
                DetailsDataGrid1.DefaultSortOrder = "AcademicYearID DESC"
                DetailsDataGrid1.BindGrid()

            End If

        Catch ex As Exception
        End Try

    End Sub

    Private Sub PopulateL3VAGrid()

        Try

            Dim WholeQualID As String = LearningAim.ExtendedDataGridView1.SelectedCellValue(SelectedRowIndex, "WholeQualID")

            Dim ColSpec As New DataSourceColumnSpecification

            'Set the Datagrid's DataSource and DefaultSortOrder
            DetailsDataGrid1.DataSource = "vLearningAimReferenceData_L3VA"
            'Set it's DataGridView's Column names and headers
            DetailsDataGrid1.ColumnArrayList = ColSpec.vLearningAimReferenceData_L3VAColumnList

            ' If WholeQualID is Nothing, ToString throws here, and the Catch leaves the grid
            ' unbound.
            DetailsDataGrid1.WhereClause = "WholeQualID = '" & Replace(WholeQualID.ToString, "'", "''") & "'"
            ' Newest academic year comes first, with WholeQualID as the tiebreaker within a year.
            DetailsDataGrid1.DefaultSortOrder = "AcademicYearID DESC, WholeQualID ASC"
            DetailsDataGrid1.BindGrid()


        Catch ex As Exception
        End Try

    End Sub

    Private Sub PopulateScopeGrid()

        Try

            Dim LearningAimRef As String = LearningAim.ExtendedDataGridView1.SelectedCellValue(SelectedRowIndex, "LearningAimRef")

            'Set year scope
            'Is AimType is within scope
            If LearningAim.ExtendedDataGridView1.SelectedCellValue(SelectedRowIndex, "InScope") = "Y" Then

                ' Shown only when the parent row's InScope value is exactly "Y".
                DetailsDataGrid2.Visible = True
                lblScope.Visible = True

                Dim ColSpec As New DataSourceColumnSpecification
                'Set the Datagrid's DataSource, Column names/Headers and DefaultSortOrder
                DetailsDataGrid2.DataSource = "vLearningAimReferenceData_Scope"
                DetailsDataGrid2.ColumnArrayList = ColSpec.vLearningAim_ScopeAcYearOnlyColumnList
                ' Quotes are escaped the same way as in PopulateCAGrid.
                DetailsDataGrid2.WhereClause = "LearningAimRef = '" & Replace(LearningAimRef.ToString, "'", "''") & "'"
                DetailsDataGrid2.DefaultSortOrder = "AcademicYearID DESC"
                DetailsDataGrid2.BindGrid()


                'Otherwise hide/remove from grid
            Else
                DetailsDataGrid2.Visible = False
                lblScope.Visible = False
            End If

        Catch ex As Exception
        End Try

    End Sub


    ''' <summary>
    ''' DetailsDataGrid1 raises this event with the ID of its selected row, and every lookup below
    ''' treats that ID as a QualificationAcYr ID. Grades are always refreshed, but the chart and
    ''' counts are refreshed only when the parent row's L3VANationalData is "Y".
    ''' </summary>
    Private Sub DetailsDataGrid1SelectionChanged(SelectedID As Integer) Handles DetailsDataGrid1.DetailsGridSelectionChanged

        Try

            Dim QualificationAcYrID As Integer = SelectedID
            Dim L3VANationalData As String = LearningAim.ExtendedDataGridView1.SelectedCellValue(SelectedRowIndex, "L3VANationalData")

            'Fill Grade grid
            PopulateGrades(SelectedID)

            'Fill National Line chart
            If L3VANationalData = "Y" Then
                PopulateandConfigureChart(SelectedID)

                'Populate other Data
                PopulateOtherData(SelectedID)
            Else
                ' Without national data, the old points and counts are cleared so they are not
                ' left showing for a different qualification year.
                For Each ser In Chart1.Series
                    ser.Points.Clear()
                Next
                txtCases.Text = ""
                txtBands.Text = ""
            End If


        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try

    End Sub

    ''' <summary>
    ''' Plots the XY points from FillDatatable, rounding both coordinates to one decimal place, and
    ''' scales the Y axis to the largest rounded Y value.
    ''' </summary>
    Private Sub PopulateandConfigureChart(ByVal QualificationAcYrID As Integer)

        ' The academic year number selects the X axis range set below.
        Dim AcademicYearNo As Integer = SQLData.GetSingleSQLIntegerValue("SELECT AcademicYearNo FROM AcademicYear INNER JOIN QualificationAcYr ON QualificationAcYr.AcademicYearID = AcademicYear.AcademicYearID AND QualificationAcYr.ID = " & QualificationAcYrID.ToString)

        'Clear existing data Points
        For Each ser In Chart1.Series
            ser.Points.Clear()

        Next

        ' Columns are read by position: column 0 is XValue and column 1 is YValue.
        Dim dt As DataTable = FillDatatable(QualificationAcYrID)

        Dim MaxY As Double = 0
        For Each r In dt.Rows

            ' With away-from-zero rounding, a row of 34.25 and 12.35 plots as 34.3, 12.4.
            Chart1.Series(0).Points.AddXY(Decimal.Round(CDec(r(0)), 1, MidpointRounding.AwayFromZero), Decimal.Round(CDec(r(1)), 1, MidpointRounding.AwayFromZero))
            ' The comparison uses the raw value but stores the rounded one. For example, 12.35
            ' against a MaxY of 12.3 sets MaxY to 12.4. With no rows, MaxY stays 0.
            If r(1) > MaxY Then
                MaxY = Decimal.Round(CDec(r(1)), 1, MidpointRounding.AwayFromZero)
            End If

        Next

        Chart1.ChartAreas(0).AxisX.MajorGrid.LineDashStyle = DataVisualization.Charting.ChartDashStyle.Dot
        Chart1.ChartAreas(0).AxisY.MajorGrid.LineDashStyle = DataVisualization.Charting.ChartDashStyle.Dot

        Chart1.ChartAreas(0).AxisX.LineColor = System.Drawing.Color.DarkSlateBlue
        Chart1.ChartAreas(0).AxisY.LineColor = System.Drawing.Color.DarkSlateBlue

        Chart1.ChartAreas(0).AxisX.RoundAxisValues()

        ' From academic year 2017 onward the X axis spans 0 to 10; earlier years span 0 to 80.
        If AcademicYearNo >= 2017 Then
            Chart1.ChartAreas(0).AxisX.Maximum = 10
        Else
            Chart1.ChartAreas(0).AxisX.Maximum = 80
        End If


        Chart1.ChartAreas(0).AxisX.Minimum = 0

        Chart1.ChartAreas(0).AxisX.Title = "Entry Points"

        ' With an empty table, both the Y maximum and minimum are 0.
        Chart1.ChartAreas(0).AxisY.Maximum = MaxY
        Chart1.ChartAreas(0).AxisY.Minimum = 0
        Chart1.ChartAreas(0).AxisY.Title = "Exit Points"

        Chart1.ChartAreas(0).BackColor = System.Drawing.Color.Azure

        ' This looks up the series by name, while the points above were added to Series(0) by
        ' index.
        Dim iSer As Series = Chart1.Series("Series1")
        iSer.IsVisibleInLegend = False
        iSer.Color = System.Drawing.Color.DarkSlateBlue
        Chart1.Series(0).ToolTip = "#VALX, #VALY"

    End Sub


    ''' <summary>
    ''' Reads the national line points for one QualificationAcYr ID, ordered by XYPoint. When the
    ''' connection check fails, it returns an empty table and the chart gets no points.
    ''' </summary>
    Private Function FillDatatable(ByVal QualificationAcYrID As Integer) As DataTable

        Dim dt As New DataTable

        'Database Connection    
        Dim dbc As DBConnectionString = New DBConnectionString

        Dim DatabaseConnection As String = dbc.DatabaseConnectionString

        'Continue only if ConnectionString has been set and a connection is successful
        If dbc.ConnectionOK = True Then

            Try
                Using Conn As New SqlConnection(DatabaseConnection)
                    Using cmd As New SqlCommand("SELECT XValue, YValue FROM NationalLinesLookup_Normalised WHERE QualificationAcYrID = @QualificationAcYrID ORDER BY XYPoint", Conn)
                        'Establish the Grade Parameters 
                        cmd.Parameters.Add("@QualificationAcYrID", SqlDbType.Int)

                        ' The ID is passed as an Int parameter rather than concatenated into the
                        ' SQL.
                        cmd.Parameters("@QualificationAcYrID").Value = QualificationAcYrID

                        cmd.CommandType = CommandType.Text
                        Using da As New SqlDataAdapter(cmd)
                            'Fill the DataTable with records from Table.
                            Using dt
                                da.Fill(dt)

                            End Using
                        End Using
                    End Using
                End Using
            Catch ex As Exception
                ' After an error is shown, the table returned below may be empty or partly filled.
                ErrMsgbox.Show(ex.Message, ex.StackTrace)
            End Try

        End If

        Return dt

    End Function

    ''' <summary>
    ''' Fills the cases and bands boxes from NationalLinesLookup. If several rows match, the last
    ''' row's values remain; if none match, both boxes stay empty.
    ''' </summary>
    Private Sub PopulateOtherData(ByVal QualificationAcYrID As Integer)

        Try

            txtCases.Text = ""
            txtBands.Text = ""

            Dim dt As DataTable = GetSQLDataTable("SELECT Q.WholeQualID, Q.QualificationDescription, N.NumberOfCases, N.NumberOfBands FROM NationalLinesLookup N INNER JOIN QualificationAcYr QAY ON N.QualificationAcYrID = QAY.ID INNER JOIN QualificationLookup Q ON Q.ID = QAY.QualificationID WHERE N.QualificationAcYrID = " & QualificationAcYrID)

            For Each r In dt.Rows

                ' Indexes 2 and 3 are NumberOfCases and NumberOfBands, by their position in the
                ' SELECT.
                txtCases.Text = r.itemarray(2).ToString
                txtBands.Text = r.itemarray(3).ToString

            Next


        Catch ex As Exception
        End Try

    End Sub

    Private Sub btnBack_Click(sender As Object, e As EventArgs) Handles btnBack.Click
        Try
            ' Moves the parent grid's selection first, so that PopulateData then reads the new
            ' SelectedRowIndex.
            LearningAim.ExtendedDataGridView1.MoveBackRecord(True)
            PopulateData()

        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    Private Sub btnNext_Click(sender As Object, e As EventArgs) Handles btnNext.Click
        Try
            ' Same order as Back: move the selection, then repopulate from it.
            LearningAim.ExtendedDataGridView1.MoveNextRecord(True)
            PopulateData()
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Try
            ' The parent form is re-enabled here and again in the Closing handler, which also
            ' covers closing from the title bar.
            LearningAim.Enabled = True
            Close()
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    Private Sub Qualification_Details_Closing(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        Try
            LearningAim.Enabled = True
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    Private Sub LearningAim_Details_Move(sender As Object, e As EventArgs) Handles MyBase.Move
        Try
            ' This applies only when the main form's tab control is on the primary screen. The
            ' form is then kept at least 30 pixels from the left and 45 from the top, so a drag to
            ' (10, 20) snaps to (30, 45).
            If Screen.FromControl(Main.TabControl1).Primary Then

                Dim iX As Integer = Me.Location.X
                Dim iY As Integer = Me.Location.Y

                If iX < 30 Then iX = 30
                If iY < 45 Then iY = 45

                ' Setting Location raises Move again, but the coordinates are now in range, so the
                ' second pass changes nothing.
                Me.Location = New System.Drawing.Point(iX, iY)

            End If
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Chooses DetailsDataGrid4's source from the parent row's flags: L3VA grade points keyed by
    ''' QualificationID, or CA grade points keyed by CA_QualTypeID.
    ''' </summary>
    Private Sub PopulateGrades(ByVal QualificationAcYrID As Integer)

        Try
            Dim CS As New DataSourceColumnSpecification

            'Get QualificationAcYr Table data
            If LearningAim.ExtendedDataGridView1.SelectedCellValue(SelectedRowIndex, "L3VANationalData") = "Y" Then

                'Set DataGrid4 source 
                Dim QualificationID As Integer = SQLData.GetSingleSQLIntegerValue("SELECT QualificationID FROM QualificationAcYr WHERE ID = " & QualificationAcYrID.ToString)
                ' QualificationID comes from the QualificationAcYr row whose ID was passed in by
                ' the selection event.
                DetailsDataGrid4.DataSource = "vQualificationGradePoints"
                DetailsDataGrid4.ColumnArrayList = CS.vQualificationGradePointsColumnList
                DetailsDataGrid4.WhereClause = "ID = " & QualificationID
            End If

            'Get CA_QualType Table data
            If LearningAim.ExtendedDataGridView1.SelectedCellValue(SelectedRowIndex, "CANationalData") = "Y" Then

                'Get CA_QualTypeID from backed table, vLearningAimCA 
                Dim LearningAimRef As String = LearningAim.ExtendedDataGridView1.SelectedCellValue(SelectedRowIndex, "LearningAimRef")
                ' The reference is quote-escaped before it is placed in the lookup query.
                Dim CA_QualTypeID As Integer = SQLData.GetSingleSQLIntegerValue("SELECT CA_QualTypeID FROM vLearningAimCA WHERE LearningAimRef = '" & Replace(LearningAimRef, "'", "''") & "'")

                'Set DataGrid4 source 
                DetailsDataGrid4.DataSource = "vCA_QualType_Grade_Reference"
                DetailsDataGrid4.ColumnArrayList = CS.vCA_QualType_Grade_GradePointsOnly_ReferenceColumnList
                DetailsDataGrid4.WhereClause = "CA_QualTypeID = " & CA_QualTypeID
            End If

            If LearningAim.ExtendedDataGridView1.SelectedCellValue(SelectedRowIndex, "L3VANationalData") <> "Y" AndAlso LearningAim.ExtendedDataGridView1.SelectedCellValue(SelectedRowIndex, "CANationalData") <> "Y" Then
                DetailsDataGrid4.Visible = False
                Exit Sub
            End If

            'Bind grid
            DetailsDataGrid4.DefaultSortOrder = "GradeNo ASC"
            ' This runs when at least one flag is Y. If both flags are Y, the CA settings set last are
            ' used. If neither is Y, the grid is hidden and not rebound.
            DetailsDataGrid4.BindGrid()

        Catch ex As Exception

        End Try

    End Sub

End Class
