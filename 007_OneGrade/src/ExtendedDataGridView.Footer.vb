Partial Public Class ExtendedDataGridView
    Inherits System.Windows.Forms.UserControl

#Region "Footer"
    ''' <summary>
    ''' Builds the footer under the grid. Within the row limit, each known column that exists and is
    ''' visible gets its box named, coloured and placed under it, given the header text as Tag, and
    ''' filled with an aggregate of that column. Over the limit, a notice is shown and every "tb_"
    ''' box gets "n/a". On the in-limit path, a box whose column is missing or hidden is not
    ''' touched, so it keeps the visibility and text left by an earlier call.
    ''' </summary>
    Private Sub ShowGridFooter()
        ' Typed as Control so the tooltip loop can read GetType and Name on each child.
        Dim myControl As Control
        ' Shared by every block below. Each block assigns it from its own box straight after
        ' SetPosition and reads only X, so no block reads a value left by the block before it. The
        ' Y part of the point is not read anywhere in this method.
        Dim xLocation As Point

        'only disaply footer controls if the number of rows is less than a specified number.
        'set this in Settings
        If DataGridView1.RowCount <= mGridColour_FooterLimit Or mGridColour_FooterLimit = 0 Then
            ' Getting here means the row count is within mGridColour_FooterLimit, or the limit is
            ' 0, which turns the cap off. With a limit of 500, 500 rows pass and 501 do not. VB Or
            ' evaluates both sides, which costs nothing here.
            InformationText = ""
            ' The information image is shown only when mShowFooter is set. The
            ' L3VAAnalysisAllGrouping, EngMat and EngMatDfE3YrAnalysis blocks hide it again later,
            ' so they must stay after this line.
            If mShowFooter Then ImgInformation.Visible = True
            ' Clears the tooltip of each direct child TextBox whose name contains "tb_". Boxes
            ' inside a child container such as Panel1 are not reached by this loop.
            For Each myControl In Me.Controls
                ' Is compares exact types, so a control derived from TextBox is skipped.
                If myControl.GetType Is GetType(TextBox) Then
                    ' InStr is 1-based and returns 0 when the text is absent, so "> 0" matches
                    ' "tb_" anywhere in the name, not only as a prefix.
                    If InStr(myControl.Name.ToString, "tb_") > 0 Then
                        TT.SetToolTip(myControl, "")
                    End If
                End If
            Next
            ' This first group runs for every parent form. The groups further down run only for
            ' the form named in their test.
            If Not IsNothing(DataGridView1.Columns("PriorAttainmentGCSEOnly2dp")) Then
                ' Looking up a name the grid lacks in Columns gives Nothing, which is why the
                ' outer test runs first. Reading Visible on Nothing would throw, and this method
                ' has no Try, so such an exception would stop the footer partway and leave every
                ' later box as it was.
                If DataGridView1.Columns("PriorAttainmentGCSEOnly2dp").Visible Then
                    ' The name must contain "tb_" for the tooltip and "n/a" loops to find the box.
                    ' It is set again on every pass.
                    tb_PriorAttainmentGCSEOnly2dp.Name = "tb_PriorAttainmentGCSEOnly2dp"
                    ' Visibility below is read from Location after this call, so SetPosition has
                    ' to run before the X test.
                    SetPosition("PriorAttainmentGCSEOnly2dp", tb_PriorAttainmentGCSEOnly2dp, Color.PaleGreen)
                    ' Add makes this control the box's parent. A control has only one parent, so a
                    ' box held by another container is moved here.
                    Me.Controls.Add(tb_PriorAttainmentGCSEOnly2dp)
                    ' The Tag is refreshed from the header text on every pass, so a renamed header
                    ' reaches the box on the next call.
                    tb_PriorAttainmentGCSEOnly2dp.Tag = DataGridView1.Columns("PriorAttainmentGCSEOnly2dp").HeaderText
                    ' Location returns a Point value, so xLocation is a copy taken after
                    ' positioning. An X of 0 is treated as "no place under the column" and hides
                    ' the box.
                    xLocation = tb_PriorAttainmentGCSEOnly2dp.Location
                    ' Only an X of exactly 0 hides the box. Any other X, whether negative or
                    ' beyond the grid's visible width, counts as placed and leaves the box shown.
                    If xLocation.X = 0 Then
                        tb_PriorAttainmentGCSEOnly2dp.Visible = False
                    Else
                        tb_PriorAttainmentGCSEOnly2dp.Visible = True
                    End If
                    ' The box sits under the 2dp display column but aggregates the unrounded
                    ' PriorAttainmentGCSEOnly column, with StudentRef passed as the key column for
                    ' the distinct-record average.
                    CalculateAverageofDistinctRecords("StudentRef", "PriorAttainmentGCSEOnly", tb_PriorAttainmentGCSEOnly2dp)
                End If
            End If
            ' Second prior-attainment box. PriorAttainmentAll2dp decides placement, Tag and
            ' visibility, but PriorAttainmentAll is the column passed for averaging. That source
            ' column is never checked for existence or visibility here, so the figure depends on a
            ' column this block does not test.
            If Not IsNothing(DataGridView1.Columns("PriorAttainmentAll2dp")) Then
                If DataGridView1.Columns("PriorAttainmentAll2dp").Visible Then
                    tb_PriorAttainmentAll2dp.Name = "tb_PriorAttainmentAll2dp"
                    ' The first argument names the grid column the box is placed against. It
                    ' matches the display column tested above, not the unrounded column the
                    ' aggregate reads below.
                    SetPosition("PriorAttainmentAll2dp", tb_PriorAttainmentAll2dp, Color.PaleGreen)
                    Me.Controls.Add(tb_PriorAttainmentAll2dp)
                    tb_PriorAttainmentAll2dp.Tag = DataGridView1.Columns("PriorAttainmentAll2dp").HeaderText
                    xLocation = tb_PriorAttainmentAll2dp.Location
                    If xLocation.X = 0 Then
                        tb_PriorAttainmentAll2dp.Visible = False
                    Else
                        tb_PriorAttainmentAll2dp.Visible = True
                    End If
                    ' Like the GCSE-only box, this one is keyed on StudentRef. The points boxes
                    ' that follow use a plain row average instead.
                    CalculateAverageofDistinctRecords("StudentRef", "PriorAttainmentAll", tb_PriorAttainmentAll2dp)
                End If
            End If
            ' Runs for every parent form. Nothing here checks that the EstimatedPoints source
            ' column exists. The box is placed and shown on the strength of EstimatedPoints2dp
            ' alone, and what it then shows is left to CalculateAverage.
            If Not IsNothing(DataGridView1.Columns("EstimatedPoints2dp")) Then
                If DataGridView1.Columns("EstimatedPoints2dp").Visible Then
                    tb_EstimatedPoints2dp.Name = "tb_EstimatedPoints2dp"
                    SetPosition("EstimatedPoints2dp", tb_EstimatedPoints2dp, Color.PaleGreen)
                    Me.Controls.Add(tb_EstimatedPoints2dp)
                    tb_EstimatedPoints2dp.Tag = DataGridView1.Columns("EstimatedPoints2dp").HeaderText
                    xLocation = tb_EstimatedPoints2dp.Location
                    If xLocation.X = 0 Then
                        tb_EstimatedPoints2dp.Visible = False
                    Else
                        tb_EstimatedPoints2dp.Visible = True
                    End If
                    ' Averages the unrounded EstimatedPoints column, one value per row, rather
                    ' than the 2dp column the box sits under.
                    CalculateAverage("EstimatedPoints", tb_EstimatedPoints2dp)
                End If
            End If
            ' Same steps as the EstimatedPoints2dp block. ActualPoints2dp decides placement, Tag
            ' and visibility, and the unrounded ActualPoints column is the one handed to
            ' CalculateAverage.
            If Not IsNothing(DataGridView1.Columns("ActualPoints2dp")) Then
                If DataGridView1.Columns("ActualPoints2dp").Visible Then
                    tb_ActualPoints2dp.Name = "tb_ActualPoints2dp"
                    SetPosition("ActualPoints2dp", tb_ActualPoints2dp, Color.PaleGreen)
                    Me.Controls.Add(tb_ActualPoints2dp)
                    tb_ActualPoints2dp.Tag = DataGridView1.Columns("ActualPoints2dp").HeaderText
                    xLocation = tb_ActualPoints2dp.Location
                    If xLocation.X = 0 Then
                        tb_ActualPoints2dp.Visible = False
                    Else
                        tb_ActualPoints2dp.Visible = True
                    End If
                    CalculateAverage("ActualPoints", tb_ActualPoints2dp)
                End If
            End If
            ' Only ValueAddedScore2dp is tested. ESS and ES are passed to the ratio call with no
            ' existence or visibility check, so they can be hidden in the grid and still feed this
            ' box.
            If Not IsNothing(DataGridView1.Columns("ValueAddedScore2dp")) Then
                If DataGridView1.Columns("ValueAddedScore2dp").Visible Then
                    tb_ValueAddedScore2dp.Name = "tb_ValueAddedScore2dp"
                    SetPosition("ValueAddedScore2dp", tb_ValueAddedScore2dp, Color.PaleGreen)
                    Me.Controls.Add(tb_ValueAddedScore2dp)
                    tb_ValueAddedScore2dp.Tag = DataGridView1.Columns("ValueAddedScore2dp").HeaderText
                    xLocation = tb_ValueAddedScore2dp.Location
                    If xLocation.X = 0 Then
                        tb_ValueAddedScore2dp.Visible = False
                    Else
                        tb_ValueAddedScore2dp.Visible = True
                    End If
                    ' This box is fed from the ESS and ES columns, not from ValueAddedScore2dp
                    ' itself. A ratio of sums weights each row by its ES. For example, ESS 6 and 4
                    ' over ES 2 and 3 gives 10 / 5 = 2, while the mean of the row ratios 3 and
                    ' 1.33 would be 2.17.
                    CalculateSumColumnADividedBySumColumnB("ESS", "ES", tb_ValueAddedScore2dp)
                End If
            End If
            ' No later block in this method names tb_CountOfEnrol, so the total set here is the
            ' one this box keeps for the pass, whatever the parent form.
            If Not IsNothing(DataGridView1.Columns("CountOfEnrol")) Then
                If DataGridView1.Columns("CountOfEnrol").Visible Then
                    tb_CountOfEnrol.Name = "tb_CountOfEnrol"
                    ' Count columns take LightCyan and are summed rather than averaged.
                    SetPosition("CountOfEnrol", tb_CountOfEnrol, Color.LightCyan)
                    Me.Controls.Add(tb_CountOfEnrol)
                    tb_CountOfEnrol.Tag = DataGridView1.Columns("CountOfEnrol").HeaderText
                    xLocation = tb_CountOfEnrol.Location
                    If xLocation.X = 0 Then
                        tb_CountOfEnrol.Visible = False
                    Else
                        tb_CountOfEnrol.Visible = True
                    End If
                    ' Row counts of 3, 5 and 2 total 10.
                    CalculateSum("CountOfEnrol", tb_CountOfEnrol)
                End If
            End If

            ' Uses the same ESS / ES pair as the ValueAddedScore2dp box, so when both columns are
            ' visible the two boxes show the same figure.
            If Not IsNothing(DataGridView1.Columns("GroupingValueAddedScore")) Then
                ' Tested under its Grouping name, yet fed from the ungrouped ESS and ES pair. The
                ' Grouping boxes in the L3VAAnalysisAllGrouping block instead read their own
                ' _Dividend and _Divisor columns.
                If DataGridView1.Columns("GroupingValueAddedScore").Visible Then
                    tb_GroupingValueAddedScore.Name = "tb_GroupingValueAddedScore"
                    SetPosition("GroupingValueAddedScore", tb_GroupingValueAddedScore, Color.PaleGreen)
                    Me.Controls.Add(tb_GroupingValueAddedScore)
                    tb_GroupingValueAddedScore.Tag = DataGridView1.Columns("GroupingValueAddedScore").HeaderText
                    xLocation = tb_GroupingValueAddedScore.Location
                    If xLocation.X = 0 Then
                        tb_GroupingValueAddedScore.Visible = False
                    Else
                        tb_GroupingValueAddedScore.Visible = True
                    End If
                    CalculateSumColumnADividedBySumColumnB("ESS", "ES", tb_GroupingValueAddedScore)
                End If
            End If

            ' Last box of the group shared by every form. Like CountOfEnrol it is LightCyan and
            ' totals the same column it sits under, so here the display column and the source
            ' column are one and the same.
            If Not IsNothing(DataGridView1.Columns("CountOfStudent")) Then
                If DataGridView1.Columns("CountOfStudent").Visible Then
                    tb_CountOfStudent.Name = "tb_CountOfStudent"
                    SetPosition("CountOfStudent", tb_CountOfStudent, Color.LightCyan)
                    Me.Controls.Add(tb_CountOfStudent)
                    tb_CountOfStudent.Tag = DataGridView1.Columns("CountOfStudent").HeaderText
                    xLocation = tb_CountOfStudent.Location
                    If xLocation.X = 0 Then
                        tb_CountOfStudent.Visible = False
                    Else
                        tb_CountOfStudent.Visible = True
                    End If
                    ' Summed over rows, not averaged.
                    CalculateSum("CountOfStudent", tb_CountOfStudent)
                End If
            End If

            ' This is an exact match on the parent form's Name. mParentGridForm must be set before
            ' this runs, because reading Name on Nothing throws.
            If mParentGridForm.Name = "Est_Act_VAAnalysis" Then
                ' Positioned in PowderBlue, the colour the college QOE boxes of the grouping form
                ' also use. StudentRef goes in as the first argument and the display column as the
                ' second, so the column the box sits under is also its source.
                If Not IsNothing(DataGridView1.Columns("QOEPoints_College")) Then
                    If DataGridView1.Columns("QOEPoints_College").Visible Then
                        ' In this form's blocks the box is not added to Me.Controls, so it stays
                        ' in whatever container holds it. The over-limit branch scans Panel1 for
                        ' this form.
                        tb_QOEPoints_College.Name = "tb_QOEPoints_College"
                        SetPosition("QOEPoints_College", tb_QOEPoints_College, Color.PowderBlue)
                        tb_QOEPoints_College.Tag = DataGridView1.Columns("QOEPoints_College").HeaderText
                        xLocation = tb_QOEPoints_College.Location
                        If xLocation.X = 0 Then
                            tb_QOEPoints_College.Visible = False
                        Else
                            tb_QOEPoints_College.Visible = True
                        End If
                        ' The QOE boxes are averaged with StudentRef as the key column, like the
                        ' prior-attainment boxes.
                        CalculateAverageofDistinctRecords("StudentRef", "QOEPoints_College", tb_QOEPoints_College)
                    End If
                End If

                ' The GCSE college variant repeats the QOEPoints_College steps with the same
                ' colour and the same StudentRef key. Only the column name changes, and it is used
                ' the same way for lookup, placement, Tag and aggregate.
                If Not IsNothing(DataGridView1.Columns("QOEPoints_GCSE_College")) Then
                    If DataGridView1.Columns("QOEPoints_GCSE_College").Visible Then
                        tb_QOEPoints_GCSE_College.Name = "tb_QOEPoints_GCSE_College"
                        SetPosition("QOEPoints_GCSE_College", tb_QOEPoints_GCSE_College, Color.PowderBlue)
                        tb_QOEPoints_GCSE_College.Tag = DataGridView1.Columns("QOEPoints_GCSE_College").HeaderText
                        xLocation = tb_QOEPoints_GCSE_College.Location
                        If xLocation.X = 0 Then
                            tb_QOEPoints_GCSE_College.Visible = False
                        Else
                            tb_QOEPoints_GCSE_College.Visible = True
                        End If
                        CalculateAverageofDistinctRecords("StudentRef", "QOEPoints_GCSE_College", tb_QOEPoints_GCSE_College)
                    End If
                End If

                ' The Final QOE pair switches to PaleGreen. That sets them apart in colour from
                ' the PowderBlue college pair above, while they keep the same StudentRef-keyed
                ' aggregate call.
                If Not IsNothing(DataGridView1.Columns("QOEPoints_Final")) Then
                    If DataGridView1.Columns("QOEPoints_Final").Visible Then
                        tb_QOEPoints_Final.Name = "tb_QOEPoints_Final"
                        SetPosition("QOEPoints_Final", tb_QOEPoints_Final, Color.PaleGreen)
                        tb_QOEPoints_Final.Tag = DataGridView1.Columns("QOEPoints_Final").HeaderText
                        xLocation = tb_QOEPoints_Final.Location
                        If xLocation.X = 0 Then
                            tb_QOEPoints_Final.Visible = False
                        Else
                            tb_QOEPoints_Final.Visible = True
                        End If
                        CalculateAverageofDistinctRecords("StudentRef", "QOEPoints_Final", tb_QOEPoints_Final)
                    End If
                End If

                ' Last of the four QOE boxes. None of the four is added to Me.Controls here, so
                ' each stays in the container that already holds it. The in-limit tooltip loop
                ' over Me.Controls reaches such a box only when that container is this control
                ' itself.
                If Not IsNothing(DataGridView1.Columns("QOEPoints_GCSE_Final")) Then
                    If DataGridView1.Columns("QOEPoints_GCSE_Final").Visible Then
                        tb_QOEPoints_GCSE_Final.Name = "tb_QOEPoints_GCSE_Final"
                        SetPosition("QOEPoints_GCSE_Final", tb_QOEPoints_GCSE_Final, Color.PaleGreen)
                        tb_QOEPoints_GCSE_Final.Tag = DataGridView1.Columns("QOEPoints_GCSE_Final").HeaderText
                        xLocation = tb_QOEPoints_GCSE_Final.Location
                        If xLocation.X = 0 Then
                            tb_QOEPoints_GCSE_Final.Visible = False
                        Else
                            tb_QOEPoints_GCSE_Final.Visible = True
                        End If
                        CalculateAverageofDistinctRecords("StudentRef", "QOEPoints_GCSE_Final", tb_QOEPoints_GCSE_Final)
                    End If
                End If

                ' The two colour paths below differ only in the colour argument. Lookup, Tag, the
                ' X test and the average are the same whichever path runs.
                If Not IsNothing(DataGridView1.Columns("EstPoints_AcYrMin3")) Then
                    If DataGridView1.Columns("EstPoints_AcYrMin3").Visible Then
                        tb_EstPoints_AcYrMin3.Name = "tb_EstPoints_AcYrMin3"
                        ' With mShowOrigAdj on, the year boxes turn White, which keeps them apart
                        ' from the LemonChiffon _vs_Adj boxes shown in that mode.
                        If mShowOrigAdj Then
                            SetPosition("EstPoints_AcYrMin3", tb_EstPoints_AcYrMin3, Color.White)
                        Else
                            SetPosition("EstPoints_AcYrMin3", tb_EstPoints_AcYrMin3, Color.LemonChiffon)
                        End If
                        tb_EstPoints_AcYrMin3.Tag = DataGridView1.Columns("EstPoints_AcYrMin3").HeaderText
                        xLocation = tb_EstPoints_AcYrMin3.Location
                        If xLocation.X = 0 Then
                            tb_EstPoints_AcYrMin3.Visible = False
                        Else
                            tb_EstPoints_AcYrMin3.Visible = True
                        End If
                        ' Plain average over all rows.
                        CalculateAverage("EstPoints_AcYrMin3", tb_EstPoints_AcYrMin3)
                    End If
                End If

                ' mShowOrigAdj is read in this method but assigned nowhere in it, so every year
                ' box filled in one pass gets the same colour choice.
                If Not IsNothing(DataGridView1.Columns("EstPoints_AcYrMin2")) Then
                    If DataGridView1.Columns("EstPoints_AcYrMin2").Visible Then
                        tb_EstPoints_AcYrMin2.Name = "tb_EstPoints_AcYrMin2"
                        If mShowOrigAdj Then
                            SetPosition("EstPoints_AcYrMin2", tb_EstPoints_AcYrMin2, Color.White)
                        Else
                            SetPosition("EstPoints_AcYrMin2", tb_EstPoints_AcYrMin2, Color.LemonChiffon)
                        End If
                        tb_EstPoints_AcYrMin2.Tag = DataGridView1.Columns("EstPoints_AcYrMin2").HeaderText
                        xLocation = tb_EstPoints_AcYrMin2.Location
                        If xLocation.X = 0 Then
                            tb_EstPoints_AcYrMin2.Visible = False
                        Else
                            tb_EstPoints_AcYrMin2.Visible = True
                        End If
                        CalculateAverage("EstPoints_AcYrMin2", tb_EstPoints_AcYrMin2)
                    End If
                End If

                ' Third of the year-offset boxes, averaged from the column it sits under. When
                ' EstPoints_AcYrMin1 is hidden, this block is skipped and the box keeps the
                ' colour, text and visibility left by an earlier pass.
                If Not IsNothing(DataGridView1.Columns("EstPoints_AcYrMin1")) Then
                    If DataGridView1.Columns("EstPoints_AcYrMin1").Visible Then
                        tb_EstPoints_AcYrMin1.Name = "tb_EstPoints_AcYrMin1"
                        If mShowOrigAdj Then
                            SetPosition("EstPoints_AcYrMin1", tb_EstPoints_AcYrMin1, Color.White)
                        Else
                            SetPosition("EstPoints_AcYrMin1", tb_EstPoints_AcYrMin1, Color.LemonChiffon)
                        End If
                        tb_EstPoints_AcYrMin1.Tag = DataGridView1.Columns("EstPoints_AcYrMin1").HeaderText
                        xLocation = tb_EstPoints_AcYrMin1.Location
                        If xLocation.X = 0 Then
                            tb_EstPoints_AcYrMin1.Visible = False
                        Else
                            tb_EstPoints_AcYrMin1.Visible = True
                        End If
                        CalculateAverage("EstPoints_AcYrMin1", tb_EstPoints_AcYrMin1)
                    End If
                End If

                ' The current-year box falls outside the White / LemonChiffon rule. It is
                ' Aquamarine whatever mShowOrigAdj holds, the same colour
                ' EnrolmentGradeVAScore_vs_AcYr gets further down.
                If Not IsNothing(DataGridView1.Columns("EstPoints_AcYr")) Then
                    If DataGridView1.Columns("EstPoints_AcYr").Visible Then
                        tb_EstPoints_AcYr.Name = "tb_EstPoints_AcYr"
                        SetPosition("EstPoints_AcYr", tb_EstPoints_AcYr, Color.Aquamarine)
                        tb_EstPoints_AcYr.Tag = DataGridView1.Columns("EstPoints_AcYr").HeaderText
                        xLocation = tb_EstPoints_AcYr.Location
                        If xLocation.X = 0 Then
                            tb_EstPoints_AcYr.Visible = False
                        Else
                            tb_EstPoints_AcYr.Visible = True
                        End If
                        CalculateAverage("EstPoints_AcYr", tb_EstPoints_AcYr)
                    End If
                End If

                ' PaleGreen like the Final QOE boxes. Its grouping counterpart,
                ' GroupingEstPoints_L3VAStu, takes a _Dividend / _Divisor ratio, while this box
                ' takes a plain average of EstPoints_L3VAStu over the rows.
                If Not IsNothing(DataGridView1.Columns("EstPoints_L3VAStu")) Then
                    If DataGridView1.Columns("EstPoints_L3VAStu").Visible Then
                        tb_EstPoints_L3VAStu.Name = "tb_EstPoints_L3VAStu"
                        SetPosition("EstPoints_L3VAStu", tb_EstPoints_L3VAStu, Color.PaleGreen)
                        tb_EstPoints_L3VAStu.Tag = DataGridView1.Columns("EstPoints_L3VAStu").HeaderText
                        xLocation = tb_EstPoints_L3VAStu.Location
                        If xLocation.X = 0 Then
                            tb_EstPoints_L3VAStu.Visible = False
                        Else
                            tb_EstPoints_L3VAStu.Visible = True
                        End If
                        CalculateAverage("EstPoints_L3VAStu", tb_EstPoints_L3VAStu)
                    End If
                End If

                ' Actual-points partner of the L3VAStu estimate box, with the same colour and
                ' aggregate. Only the column name changes.
                If Not IsNothing(DataGridView1.Columns("ActPoints_L3VAStu")) Then
                    If DataGridView1.Columns("ActPoints_L3VAStu").Visible Then
                        tb_ActPoints_L3VAStu.Name = "tb_ActPoints_L3VAStu"
                        SetPosition("ActPoints_L3VAStu", tb_ActPoints_L3VAStu, Color.PaleGreen)
                        tb_ActPoints_L3VAStu.Tag = DataGridView1.Columns("ActPoints_L3VAStu").HeaderText
                        xLocation = tb_ActPoints_L3VAStu.Location
                        If xLocation.X = 0 Then
                            tb_ActPoints_L3VAStu.Visible = False
                        Else
                            tb_ActPoints_L3VAStu.Visible = True
                        End If
                        CalculateAverage("ActPoints_L3VAStu", tb_ActPoints_L3VAStu)
                    End If
                End If

                ' The _vs_Orig and _vs_Adj boxes are filled only when mShowOrigAdj is True.
                ' Otherwise this block leaves them untouched.
                If mShowOrigAdj Then
                    ' In this method, Thistle appears only on boxes inside an mShowOrigAdj test.
                    ' With the flag off, a visible VAScore_vs_Orig column gets no placement, Tag
                    ' or figure from this pass, and its box keeps whatever it showed before.
                    If Not IsNothing(DataGridView1.Columns("VAScore_vs_Orig")) Then
                        If DataGridView1.Columns("VAScore_vs_Orig").Visible Then
                            tb_VAScore_vs_Orig.Name = "tb_VAScore_vs_Orig"
                            SetPosition("VAScore_vs_Orig", tb_VAScore_vs_Orig, Color.Thistle)
                            tb_VAScore_vs_Orig.Tag = DataGridView1.Columns("VAScore_vs_Orig").HeaderText
                            xLocation = tb_VAScore_vs_Orig.Location
                            If xLocation.X = 0 Then
                                tb_VAScore_vs_Orig.Visible = False
                            Else
                                tb_VAScore_vs_Orig.Visible = True
                            End If
                            CalculateAverage("VAScore_vs_Orig", tb_VAScore_vs_Orig)
                        End If
                    End If

                    ' Inside the same flag test as the _vs_Orig box but handled on its own. Either
                    ' column can be present and visible without the other, and each box is then
                    ' filled independently.
                    If Not IsNothing(DataGridView1.Columns("VAScore_vs_Adj")) Then
                        If DataGridView1.Columns("VAScore_vs_Adj").Visible Then
                            tb_VAScore_vs_Adj.Name = "tb_VAScore_vs_Adj"
                            SetPosition("VAScore_vs_Adj", tb_VAScore_vs_Adj, Color.LemonChiffon)
                            tb_VAScore_vs_Adj.Tag = DataGridView1.Columns("VAScore_vs_Adj").HeaderText
                            xLocation = tb_VAScore_vs_Adj.Location
                            If xLocation.X = 0 Then
                                tb_VAScore_vs_Adj.Visible = False
                            Else
                                tb_VAScore_vs_Adj.Visible = True
                            End If
                            CalculateAverage("VAScore_vs_Adj", tb_VAScore_vs_Adj)
                        End If
                    End If
                End If

                ' Outside the mShowOrigAdj test, so it is filled in both modes. Like the other
                ' L3VAStu boxes of this form, it is averaged row by row.
                If Not IsNothing(DataGridView1.Columns("VAScore_L3VAStu")) Then
                    If DataGridView1.Columns("VAScore_L3VAStu").Visible Then
                        tb_VAScore_L3VAStu.Name = "tb_VAScore_L3VAStu"
                        SetPosition("VAScore_L3VAStu", tb_VAScore_L3VAStu, Color.PaleGreen)
                        tb_VAScore_L3VAStu.Tag = DataGridView1.Columns("VAScore_L3VAStu").HeaderText
                        xLocation = tb_VAScore_L3VAStu.Location
                        If xLocation.X = 0 Then
                            tb_VAScore_L3VAStu.Visible = False
                        Else
                            tb_VAScore_L3VAStu.Visible = True
                        End If
                        CalculateAverage("VAScore_L3VAStu", tb_VAScore_L3VAStu)
                    End If
                End If

                ' Unlike VAScore_vs_Orig, this _vs_Orig box is not gated by mShowOrigAdj and is
                ' PeachPuff rather than Thistle. It is filled whenever its column exists and is
                ' visible.
                If Not IsNothing(DataGridView1.Columns("EnrolmentGradeVAScore_vs_Orig")) Then
                    If DataGridView1.Columns("EnrolmentGradeVAScore_vs_Orig").Visible Then
                        tb_EnrolmentGradeVAScore_vs_Orig.Name = "tb_EnrolmentGradeVAScore_vs_Orig"
                        SetPosition("EnrolmentGradeVAScore_vs_Orig", tb_EnrolmentGradeVAScore_vs_Orig, Color.PeachPuff)
                        tb_EnrolmentGradeVAScore_vs_Orig.Tag = DataGridView1.Columns("EnrolmentGradeVAScore_vs_Orig").HeaderText
                        xLocation = tb_EnrolmentGradeVAScore_vs_Orig.Location
                        If xLocation.X = 0 Then
                            tb_EnrolmentGradeVAScore_vs_Orig.Visible = False
                        Else
                            tb_EnrolmentGradeVAScore_vs_Orig.Visible = True
                        End If
                        CalculateAverage("EnrolmentGradeVAScore_vs_Orig", tb_EnrolmentGradeVAScore_vs_Orig)
                    End If
                End If

                ' Also ungated and also PeachPuff. The enrolment-grade pair shares one colour, so
                ' the two boxes are told apart only by position and Tag. In the grouping form, by
                ' contrast, both enrolment-grade _vs_Orig and _vs_Adj boxes sit inside an
                ' mShowOrigAdj test.
                If Not IsNothing(DataGridView1.Columns("EnrolmentGradeVAScore_vs_Adj")) Then
                    If DataGridView1.Columns("EnrolmentGradeVAScore_vs_Adj").Visible Then
                        tb_EnrolmentGradeVAScore_vs_Adj.Name = "tb_EnrolmentGradeVAScore_vs_Adj"
                        SetPosition("EnrolmentGradeVAScore_vs_Adj", tb_EnrolmentGradeVAScore_vs_Adj, Color.PeachPuff)
                        tb_EnrolmentGradeVAScore_vs_Adj.Tag = DataGridView1.Columns("EnrolmentGradeVAScore_vs_Adj").HeaderText
                        xLocation = tb_EnrolmentGradeVAScore_vs_Adj.Location
                        If xLocation.X = 0 Then
                            tb_EnrolmentGradeVAScore_vs_Adj.Visible = False
                        Else
                            tb_EnrolmentGradeVAScore_vs_Adj.Visible = True
                        End If
                        CalculateAverage("EnrolmentGradeVAScore_vs_Adj", tb_EnrolmentGradeVAScore_vs_Adj)
                    End If
                End If

                ' Aquamarine, matching EstPoints_AcYr, so the current-year estimate and its
                ' enrolment-grade comparison share a colour in the footer.
                If Not IsNothing(DataGridView1.Columns("EnrolmentGradeVAScore_vs_AcYr")) Then
                    If DataGridView1.Columns("EnrolmentGradeVAScore_vs_AcYr").Visible Then
                        tb_EnrolmentGradeVAScore_vs_AcYr.Name = "tb_EnrolmentGradeVAScore_vs_AcYr"
                        SetPosition("EnrolmentGradeVAScore_vs_AcYr", tb_EnrolmentGradeVAScore_vs_AcYr, Color.Aquamarine)
                        tb_EnrolmentGradeVAScore_vs_AcYr.Tag = DataGridView1.Columns("EnrolmentGradeVAScore_vs_AcYr").HeaderText
                        xLocation = tb_EnrolmentGradeVAScore_vs_AcYr.Location
                        If xLocation.X = 0 Then
                            tb_EnrolmentGradeVAScore_vs_AcYr.Visible = False
                        Else
                            tb_EnrolmentGradeVAScore_vs_AcYr.Visible = True
                        End If
                        CalculateAverage("EnrolmentGradeVAScore_vs_AcYr", tb_EnrolmentGradeVAScore_vs_AcYr)
                    End If
                End If

                ' PeachPuff places this box with the enrolment-grade boxes above. The grouping
                ' form's GroupingEnrolmentPoints box reads a _Dividend / _Divisor pair instead of
                ' averaging rows.
                If Not IsNothing(DataGridView1.Columns("EnrolmentPoints")) Then
                    If DataGridView1.Columns("EnrolmentPoints").Visible Then
                        tb_EnrolmentPoints.Name = "tb_EnrolmentPoints"
                        SetPosition("EnrolmentPoints", tb_EnrolmentPoints, Color.PeachPuff)
                        tb_EnrolmentPoints.Tag = DataGridView1.Columns("EnrolmentPoints").HeaderText
                        xLocation = tb_EnrolmentPoints.Location
                        If xLocation.X = 0 Then
                            tb_EnrolmentPoints.Visible = False
                        Else
                            tb_EnrolmentPoints.Visible = True
                        End If
                        CalculateAverage("EnrolmentPoints", tb_EnrolmentPoints)
                    End If
                End If

                ' First of twelve point boxes, all LavenderBlush and averaged over rows. Points 1
                ' to 4 are each followed by an mShowOrigAdj test that holds their _vs_Orig and
                ' _vs_Adj boxes. Points 5 to 12 have no such test in this block.
                If Not IsNothing(DataGridView1.Columns("Point1_Points")) Then
                    If DataGridView1.Columns("Point1_Points").Visible Then
                        tb_Point1_Points.Name = "tb_Point1_Points"
                        SetPosition("Point1_Points", tb_Point1_Points, Color.LavenderBlush)
                        tb_Point1_Points.Tag = DataGridView1.Columns("Point1_Points").HeaderText
                        xLocation = tb_Point1_Points.Location
                        If xLocation.X = 0 Then
                            tb_Point1_Points.Visible = False
                        Else
                            tb_Point1_Points.Visible = True
                        End If
                        CalculateAverage("Point1_Points", tb_Point1_Points)
                    End If
                End If

                If mShowOrigAdj Then
                    ' The flag test is repeated after each of points 1 to 4 rather than made once.
                    ' That keeps each point's comparison boxes next to its points box in the order
                    ' SetPosition is called.
                    If Not IsNothing(DataGridView1.Columns("Point1_vs_Orig")) Then
                        If DataGridView1.Columns("Point1_vs_Orig").Visible Then
                            tb_Point1_vs_Orig.Name = "tb_Point1_vs_Orig"
                            SetPosition("Point1_vs_Orig", tb_Point1_vs_Orig, Color.Thistle)
                            tb_Point1_vs_Orig.Tag = DataGridView1.Columns("Point1_vs_Orig").HeaderText
                            xLocation = tb_Point1_vs_Orig.Location
                            If xLocation.X = 0 Then
                                tb_Point1_vs_Orig.Visible = False
                            Else
                                tb_Point1_vs_Orig.Visible = True
                            End If
                            CalculateAverage("Point1_vs_Orig", tb_Point1_vs_Orig)
                        End If
                    End If

                    ' A single CalculateAverage call, as for the _vs_Adj boxes of points 3 and 4.
                    ' The point 2 block below differs.
                    If Not IsNothing(DataGridView1.Columns("Point1_vs_Adj")) Then
                        If DataGridView1.Columns("Point1_vs_Adj").Visible Then
                            tb_Point1_vs_Adj.Name = "tb_Point1_vs_Adj"
                            SetPosition("Point1_vs_Adj", tb_Point1_vs_Adj, Color.LemonChiffon)
                            tb_Point1_vs_Adj.Tag = DataGridView1.Columns("Point1_vs_Adj").HeaderText
                            xLocation = tb_Point1_vs_Adj.Location
                            If xLocation.X = 0 Then
                                tb_Point1_vs_Adj.Visible = False
                            Else
                                tb_Point1_vs_Adj.Visible = True
                            End If
                            CalculateAverage("Point1_vs_Adj", tb_Point1_vs_Adj)
                        End If
                    End If
                End If

                ' Second points box. It has the same colour and aggregate as Point1_Points, with
                ' only the column name changed.
                If Not IsNothing(DataGridView1.Columns("Point2_Points")) Then
                    If DataGridView1.Columns("Point2_Points").Visible Then
                        tb_Point2_Points.Name = "tb_Point2_Points"
                        SetPosition("Point2_Points", tb_Point2_Points, Color.LavenderBlush)
                        tb_Point2_Points.Tag = DataGridView1.Columns("Point2_Points").HeaderText
                        xLocation = tb_Point2_Points.Location
                        If xLocation.X = 0 Then
                            tb_Point2_Points.Visible = False
                        Else
                            tb_Point2_Points.Visible = True
                        End If
                        CalculateAverage("Point2_Points", tb_Point2_Points)
                    End If
                End If

                If mShowOrigAdj Then
                    ' Same steps as Point1_vs_Orig, reading Point2_vs_Orig in place of the point 1
                    ' column.
                    If Not IsNothing(DataGridView1.Columns("Point2_vs_Orig")) Then
                        If DataGridView1.Columns("Point2_vs_Orig").Visible Then
                            tb_Point2_vs_Orig.Name = "tb_Point2_vs_Orig"
                            SetPosition("Point2_vs_Orig", tb_Point2_vs_Orig, Color.Thistle)
                            tb_Point2_vs_Orig.Tag = DataGridView1.Columns("Point2_vs_Orig").HeaderText
                            xLocation = tb_Point2_vs_Orig.Location
                            If xLocation.X = 0 Then
                                tb_Point2_vs_Orig.Visible = False
                            Else
                                tb_Point2_vs_Orig.Visible = True
                            End If
                            CalculateAverage("Point2_vs_Orig", tb_Point2_vs_Orig)

                        End If
                    End If

                    ' The only box in this method that gets two aggregate calls in a row: a ratio
                    ' call first, then CalculateAverage on the same column.
                    If Not IsNothing(DataGridView1.Columns("Point2_vs_Adj")) Then
                        If DataGridView1.Columns("Point2_vs_Adj").Visible Then
                            tb_Point2_vs_Adj.Name = "tb_Point2_vs_Adj"
                            SetPosition("Point2_vs_Adj", tb_Point2_vs_Adj, Color.LemonChiffon)
                            tb_Point2_vs_Adj.Tag = DataGridView1.Columns("Point2_vs_Adj").HeaderText
                            xLocation = tb_Point2_vs_Adj.Location
                            If xLocation.X = 0 Then
                                tb_Point2_vs_Adj.Visible = False
                            Else
                                tb_Point2_vs_Adj.Visible = True
                            End If
                            ' Point2_vs_Adj is passed first and Size second. Size is not looked up
                            ' or checked anywhere in this method, unlike Point2_vs_Adj itself.
                            CalculateSumColumnADividedBySumColumnB("Point2_vs_Adj", "Size", tb_Point2_vs_Adj)
                            ' Runs after the ratio call and writes to the same box, so whatever
                            ' each call leaves in tb_Point2_vs_Adj, this call has the last turn.
                            CalculateAverage("Point2_vs_Adj", tb_Point2_vs_Adj)
                        End If
                    End If
                End If

                ' Third points box, averaged over rows in LavenderBlush like points 1 and 2.
                If Not IsNothing(DataGridView1.Columns("Point3_Points")) Then
                    If DataGridView1.Columns("Point3_Points").Visible Then
                        tb_Point3_Points.Name = "tb_Point3_Points"
                        SetPosition("Point3_Points", tb_Point3_Points, Color.LavenderBlush)
                        tb_Point3_Points.Tag = DataGridView1.Columns("Point3_Points").HeaderText
                        xLocation = tb_Point3_Points.Location
                        If xLocation.X = 0 Then
                            tb_Point3_Points.Visible = False
                        Else
                            tb_Point3_Points.Visible = True
                        End If
                        CalculateAverage("Point3_Points", tb_Point3_Points)
                    End If
                End If

                If mShowOrigAdj Then
                    ' Same shape as the Point1 and Point2 _vs_Orig blocks, reading Point3_vs_Orig.
                    If Not IsNothing(DataGridView1.Columns("Point3_vs_Orig")) Then
                        If DataGridView1.Columns("Point3_vs_Orig").Visible Then
                            tb_Point3_vs_Orig.Name = "tb_Point3_vs_Orig"
                            SetPosition("Point3_vs_Orig", tb_Point3_vs_Orig, Color.Thistle)
                            tb_Point3_vs_Orig.Tag = DataGridView1.Columns("Point3_vs_Orig").HeaderText
                            xLocation = tb_Point3_vs_Orig.Location
                            If xLocation.X = 0 Then
                                tb_Point3_vs_Orig.Visible = False
                            Else
                                tb_Point3_vs_Orig.Visible = True
                            End If
                            CalculateAverage("Point3_vs_Orig", tb_Point3_vs_Orig)
                        End If
                    End If

                    ' Back to a single CalculateAverage call, as for Point1_vs_Adj.
                    If Not IsNothing(DataGridView1.Columns("Point3_vs_Adj")) Then
                        If DataGridView1.Columns("Point3_vs_Adj").Visible Then
                            tb_Point3_vs_Adj.Name = "tb_Point3_vs_Adj"
                            SetPosition("Point3_vs_Adj", tb_Point3_vs_Adj, Color.LemonChiffon)
                            tb_Point3_vs_Adj.Tag = DataGridView1.Columns("Point3_vs_Adj").HeaderText
                            xLocation = tb_Point3_vs_Adj.Location
                            If xLocation.X = 0 Then
                                tb_Point3_vs_Adj.Visible = False
                            Else
                                tb_Point3_vs_Adj.Visible = True
                            End If
                            CalculateAverage("Point3_vs_Adj", tb_Point3_vs_Adj)
                        End If
                    End If
                End If

                ' Fourth points box. It is the last point in this form that is followed by a
                ' _vs_Orig / _vs_Adj pair.
                If Not IsNothing(DataGridView1.Columns("Point4_Points")) Then
                    If DataGridView1.Columns("Point4_Points").Visible Then
                        tb_Point4_Points.Name = "tb_Point4_Points"
                        SetPosition("Point4_Points", tb_Point4_Points, Color.LavenderBlush)
                        tb_Point4_Points.Tag = DataGridView1.Columns("Point4_Points").HeaderText
                        xLocation = tb_Point4_Points.Location
                        If xLocation.X = 0 Then
                            tb_Point4_Points.Visible = False
                        Else
                            tb_Point4_Points.Visible = True
                        End If
                        CalculateAverage("Point4_Points", tb_Point4_Points)
                    End If
                End If

                If mShowOrigAdj Then
                    ' Last _vs_Orig box of the point series. It is Thistle and averaged over rows
                    ' like the three before it.
                    If Not IsNothing(DataGridView1.Columns("Point4_vs_Orig")) Then
                        If DataGridView1.Columns("Point4_vs_Orig").Visible Then
                            tb_Point4_vs_Orig.Name = "tb_Point4_vs_Orig"
                            SetPosition("Point4_vs_Orig", tb_Point4_vs_Orig, Color.Thistle)
                            tb_Point4_vs_Orig.Tag = DataGridView1.Columns("Point4_vs_Orig").HeaderText
                            xLocation = tb_Point4_vs_Orig.Location
                            If xLocation.X = 0 Then
                                tb_Point4_vs_Orig.Visible = False
                            Else
                                tb_Point4_vs_Orig.Visible = True
                            End If
                            CalculateAverage("Point4_vs_Orig", tb_Point4_vs_Orig)
                        End If
                    End If

                    ' Last _vs_Adj box of the point series. It is reached only with mShowOrigAdj
                    ' set and the Point4_vs_Adj column both present and visible.
                    If Not IsNothing(DataGridView1.Columns("Point4_vs_Adj")) Then
                        If DataGridView1.Columns("Point4_vs_Adj").Visible Then
                            tb_Point4_vs_Adj.Name = "tb_Point4_vs_Adj"
                            SetPosition("Point4_vs_Adj", tb_Point4_vs_Adj, Color.LemonChiffon)
                            tb_Point4_vs_Adj.Tag = DataGridView1.Columns("Point4_vs_Adj").HeaderText
                            xLocation = tb_Point4_vs_Adj.Location
                            If xLocation.X = 0 Then
                                tb_Point4_vs_Adj.Visible = False
                            Else
                                tb_Point4_vs_Adj.Visible = True
                            End If
                            CalculateAverage("Point4_vs_Adj", tb_Point4_vs_Adj)
                        End If
                    End If
                End If

                ' From point 5 on, no comparison boxes follow in this form, whatever mShowOrigAdj
                ' holds. Each of points 5 to 12 has only its points box here.
                If Not IsNothing(DataGridView1.Columns("Point5_Points")) Then
                    If DataGridView1.Columns("Point5_Points").Visible Then
                        tb_Point5_Points.Name = "tb_Point5_Points"
                        SetPosition("Point5_Points", tb_Point5_Points, Color.LavenderBlush)
                        tb_Point5_Points.Tag = DataGridView1.Columns("Point5_Points").HeaderText
                        xLocation = tb_Point5_Points.Location
                        If xLocation.X = 0 Then
                            tb_Point5_Points.Visible = False
                        Else
                            tb_Point5_Points.Visible = True
                        End If
                        CalculateAverage("Point5_Points", tb_Point5_Points)
                    End If
                End If

                ' Each point has its own existence test, so a grid that carries only some of
                ' Point1_Points to Point12_Points fills only those boxes and leaves the rest
                ' untouched.
                If Not IsNothing(DataGridView1.Columns("Point6_Points")) Then
                    If DataGridView1.Columns("Point6_Points").Visible Then
                        tb_Point6_Points.Name = "tb_Point6_Points"
                        SetPosition("Point6_Points", tb_Point6_Points, Color.LavenderBlush)
                        tb_Point6_Points.Tag = DataGridView1.Columns("Point6_Points").HeaderText
                        xLocation = tb_Point6_Points.Location
                        If xLocation.X = 0 Then
                            tb_Point6_Points.Visible = False
                        Else
                            tb_Point6_Points.Visible = True
                        End If
                        CalculateAverage("Point6_Points", tb_Point6_Points)
                    End If
                End If

                ' LavenderBlush is shared with IYMostRecentPoints further down, which puts every
                ' plain points box of this form in one colour.
                If Not IsNothing(DataGridView1.Columns("Point7_Points")) Then
                    If DataGridView1.Columns("Point7_Points").Visible Then
                        tb_Point7_Points.Name = "tb_Point7_Points"
                        SetPosition("Point7_Points", tb_Point7_Points, Color.LavenderBlush)
                        tb_Point7_Points.Tag = DataGridView1.Columns("Point7_Points").HeaderText
                        xLocation = tb_Point7_Points.Location
                        If xLocation.X = 0 Then
                            tb_Point7_Points.Visible = False
                        Else
                            tb_Point7_Points.Visible = True
                        End If
                        CalculateAverage("Point7_Points", tb_Point7_Points)
                    End If
                End If

                ' When Point8_Points is absent, this block does nothing, and tb_Point8_Points
                ' keeps whatever visibility and text it had before this call.
                If Not IsNothing(DataGridView1.Columns("Point8_Points")) Then
                    If DataGridView1.Columns("Point8_Points").Visible Then
                        tb_Point8_Points.Name = "tb_Point8_Points"
                        SetPosition("Point8_Points", tb_Point8_Points, Color.LavenderBlush)
                        tb_Point8_Points.Tag = DataGridView1.Columns("Point8_Points").HeaderText
                        xLocation = tb_Point8_Points.Location
                        If xLocation.X = 0 Then
                            tb_Point8_Points.Visible = False
                        Else
                            tb_Point8_Points.Visible = True
                        End If
                        CalculateAverage("Point8_Points", tb_Point8_Points)
                    End If
                End If


                ' Nothing links this box to points 8 or 10. Their order here only sets the order
                ' in which SetPosition and CalculateAverage are called.
                If Not IsNothing(DataGridView1.Columns("Point9_Points")) Then
                    If DataGridView1.Columns("Point9_Points").Visible Then
                        tb_Point9_Points.Name = "tb_Point9_Points"
                        SetPosition("Point9_Points", tb_Point9_Points, Color.LavenderBlush)
                        tb_Point9_Points.Tag = DataGridView1.Columns("Point9_Points").HeaderText
                        xLocation = tb_Point9_Points.Location
                        If xLocation.X = 0 Then
                            tb_Point9_Points.Visible = False
                        Else
                            tb_Point9_Points.Visible = True
                        End If
                        CalculateAverage("Point9_Points", tb_Point9_Points)
                    End If
                End If

                ' No mShowOrigAdj test wraps points 5 to 12, so this box is filled in both modes.
                If Not IsNothing(DataGridView1.Columns("Point10_Points")) Then
                    If DataGridView1.Columns("Point10_Points").Visible Then
                        tb_Point10_Points.Name = "tb_Point10_Points"
                        SetPosition("Point10_Points", tb_Point10_Points, Color.LavenderBlush)
                        tb_Point10_Points.Tag = DataGridView1.Columns("Point10_Points").HeaderText
                        xLocation = tb_Point10_Points.Location
                        If xLocation.X = 0 Then
                            tb_Point10_Points.Visible = False
                        Else
                            tb_Point10_Points.Visible = True
                        End If
                        CalculateAverage("Point10_Points", tb_Point10_Points)
                    End If
                End If

                ' Its MostRecent comparison, Point11_vs_MostRecent, is handled in MistyRose
                ' further down as a separate block with its own test.
                If Not IsNothing(DataGridView1.Columns("Point11_Points")) Then
                    If DataGridView1.Columns("Point11_Points").Visible Then
                        tb_Point11_Points.Name = "tb_Point11_Points"
                        SetPosition("Point11_Points", tb_Point11_Points, Color.LavenderBlush)
                        tb_Point11_Points.Tag = DataGridView1.Columns("Point11_Points").HeaderText
                        xLocation = tb_Point11_Points.Location
                        If xLocation.X = 0 Then
                            tb_Point11_Points.Visible = False
                        Else
                            tb_Point11_Points.Visible = True
                        End If
                        CalculateAverage("Point11_Points", tb_Point11_Points)
                    End If
                End If

                ' Last of the twelve points boxes. The MostRecent boxes begin after it.
                If Not IsNothing(DataGridView1.Columns("Point12_Points")) Then
                    If DataGridView1.Columns("Point12_Points").Visible Then
                        tb_Point12_Points.Name = "tb_Point12_Points"
                        SetPosition("Point12_Points", tb_Point12_Points, Color.LavenderBlush)
                        tb_Point12_Points.Tag = DataGridView1.Columns("Point12_Points").HeaderText
                        xLocation = tb_Point12_Points.Location
                        If xLocation.X = 0 Then
                            tb_Point12_Points.Visible = False
                        Else
                            tb_Point12_Points.Visible = True
                        End If
                        CalculateAverage("Point12_Points", tb_Point12_Points)
                    End If
                End If

                ' The MostRecent boxes share MistyRose and take a plain row average.
                If Not IsNothing(DataGridView1.Columns("MostRecentCollegeEstPoints")) Then
                    ' Its grouping counterpart, GroupingMostRecentCollegeEstPoints, reads a
                    ' _Dividend / _Divisor pair. This box averages its own column row by row.
                    If DataGridView1.Columns("MostRecentCollegeEstPoints").Visible Then
                        tb_MostRecentCollegeEstPoints.Name = "tb_MostRecentCollegeEstPoints"
                        SetPosition("MostRecentCollegeEstPoints", tb_MostRecentCollegeEstPoints, Color.MistyRose)
                        tb_MostRecentCollegeEstPoints.Tag = DataGridView1.Columns("MostRecentCollegeEstPoints").HeaderText
                        xLocation = tb_MostRecentCollegeEstPoints.Location
                        If xLocation.X = 0 Then
                            tb_MostRecentCollegeEstPoints.Visible = False
                        Else
                            tb_MostRecentCollegeEstPoints.Visible = True
                        End If
                        CalculateAverage("MostRecentCollegeEstPoints", tb_MostRecentCollegeEstPoints)
                    End If
                End If

                ' Outside the mShowOrigAdj test, unlike VAScore_vs_Orig and VAScore_vs_Adj, so
                ' this comparison is filled in both modes.
                If Not IsNothing(DataGridView1.Columns("VAScore_vs_MostRecent")) Then
                    If DataGridView1.Columns("VAScore_vs_MostRecent").Visible Then
                        tb_VAScore_vs_MostRecent.Name = "tb_VAScore_vs_MostRecent"
                        SetPosition("VAScore_vs_MostRecent", tb_VAScore_vs_MostRecent, Color.MistyRose)
                        tb_VAScore_vs_MostRecent.Tag = DataGridView1.Columns("VAScore_vs_MostRecent").HeaderText
                        xLocation = tb_VAScore_vs_MostRecent.Location
                        If xLocation.X = 0 Then
                            tb_VAScore_vs_MostRecent.Visible = False
                        Else
                            tb_VAScore_vs_MostRecent.Visible = True
                        End If
                        CalculateAverage("VAScore_vs_MostRecent", tb_VAScore_vs_MostRecent)
                    End If
                End If

                ' Not gated by the flag, unlike Point1_vs_Orig and Point1_vs_Adj. The MostRecent
                ' comparison runs for every point from 1 to 12, while the Orig and Adj comparisons
                ' stop at point 4.
                If Not IsNothing(DataGridView1.Columns("Point1_vs_MostRecent")) Then
                    If DataGridView1.Columns("Point1_vs_MostRecent").Visible Then
                        tb_Point1_vs_MostRecent.Name = "tb_Point1_vs_MostRecent"
                        SetPosition("Point1_vs_MostRecent", tb_Point1_vs_MostRecent, Color.MistyRose)
                        tb_Point1_vs_MostRecent.Tag = DataGridView1.Columns("Point1_vs_MostRecent").HeaderText
                        xLocation = tb_Point1_vs_MostRecent.Location
                        If xLocation.X = 0 Then
                            tb_Point1_vs_MostRecent.Visible = False
                        Else
                            tb_Point1_vs_MostRecent.Visible = True
                        End If
                        CalculateAverage("Point1_vs_MostRecent", tb_Point1_vs_MostRecent)
                    End If
                End If

                ' One CalculateAverage call, unlike the two calls the Point2_vs_Adj block makes
                ' above.
                If Not IsNothing(DataGridView1.Columns("Point2_vs_MostRecent")) Then
                    If DataGridView1.Columns("Point2_vs_MostRecent").Visible Then
                        tb_Point2_vs_MostRecent.Name = "tb_Point2_vs_MostRecent"
                        SetPosition("Point2_vs_MostRecent", tb_Point2_vs_MostRecent, Color.MistyRose)
                        tb_Point2_vs_MostRecent.Tag = DataGridView1.Columns("Point2_vs_MostRecent").HeaderText
                        xLocation = tb_Point2_vs_MostRecent.Location
                        If xLocation.X = 0 Then
                            tb_Point2_vs_MostRecent.Visible = False
                        Else
                            tb_Point2_vs_MostRecent.Visible = True
                        End If
                        CalculateAverage("Point2_vs_MostRecent", tb_Point2_vs_MostRecent)
                    End If
                End If

                ' Third MostRecent comparison, MistyRose and averaged over rows like the first
                ' two.
                If Not IsNothing(DataGridView1.Columns("Point3_vs_MostRecent")) Then
                    If DataGridView1.Columns("Point3_vs_MostRecent").Visible Then
                        tb_Point3_vs_MostRecent.Name = "tb_Point3_vs_MostRecent"
                        SetPosition("Point3_vs_MostRecent", tb_Point3_vs_MostRecent, Color.MistyRose)
                        tb_Point3_vs_MostRecent.Tag = DataGridView1.Columns("Point3_vs_MostRecent").HeaderText
                        xLocation = tb_Point3_vs_MostRecent.Location
                        If xLocation.X = 0 Then
                            tb_Point3_vs_MostRecent.Visible = False
                        Else
                            tb_Point3_vs_MostRecent.Visible = True
                        End If
                        CalculateAverage("Point3_vs_MostRecent", tb_Point3_vs_MostRecent)
                    End If
                End If

                ' Point 4 is the last point that has Orig, Adj and MostRecent comparison boxes all
                ' handled in this form.
                If Not IsNothing(DataGridView1.Columns("Point4_vs_MostRecent")) Then
                    If DataGridView1.Columns("Point4_vs_MostRecent").Visible Then
                        tb_Point4_vs_MostRecent.Name = "tb_Point4_vs_MostRecent"
                        SetPosition("Point4_vs_MostRecent", tb_Point4_vs_MostRecent, Color.MistyRose)
                        tb_Point4_vs_MostRecent.Tag = DataGridView1.Columns("Point4_vs_MostRecent").HeaderText
                        xLocation = tb_Point4_vs_MostRecent.Location
                        If xLocation.X = 0 Then
                            tb_Point4_vs_MostRecent.Visible = False
                        Else
                            tb_Point4_vs_MostRecent.Visible = True
                        End If
                        CalculateAverage("Point4_vs_MostRecent", tb_Point4_vs_MostRecent)
                    End If
                End If

                ' From point 5 on, MostRecent is the only comparison box this form fills for each
                ' point.
                If Not IsNothing(DataGridView1.Columns("Point5_vs_MostRecent")) Then
                    If DataGridView1.Columns("Point5_vs_MostRecent").Visible Then
                        tb_Point5_vs_MostRecent.Name = "tb_Point5_vs_MostRecent"
                        SetPosition("Point5_vs_MostRecent", tb_Point5_vs_MostRecent, Color.MistyRose)
                        tb_Point5_vs_MostRecent.Tag = DataGridView1.Columns("Point5_vs_MostRecent").HeaderText
                        xLocation = tb_Point5_vs_MostRecent.Location
                        If xLocation.X = 0 Then
                            tb_Point5_vs_MostRecent.Visible = False
                        Else
                            tb_Point5_vs_MostRecent.Visible = True
                        End If
                        CalculateAverage("Point5_vs_MostRecent", tb_Point5_vs_MostRecent)
                    End If
                End If

                ' Tested apart from Point6_Points. A hidden Point6_vs_MostRecent column skips this
                ' block even when the points column for point 6 is visible.
                If Not IsNothing(DataGridView1.Columns("Point6_vs_MostRecent")) Then
                    If DataGridView1.Columns("Point6_vs_MostRecent").Visible Then
                        tb_Point6_vs_MostRecent.Name = "tb_Point6_vs_MostRecent"
                        SetPosition("Point6_vs_MostRecent", tb_Point6_vs_MostRecent, Color.MistyRose)
                        tb_Point6_vs_MostRecent.Tag = DataGridView1.Columns("Point6_vs_MostRecent").HeaderText
                        xLocation = tb_Point6_vs_MostRecent.Location
                        If xLocation.X = 0 Then
                            tb_Point6_vs_MostRecent.Visible = False
                        Else
                            tb_Point6_vs_MostRecent.Visible = True
                        End If
                        CalculateAverage("Point6_vs_MostRecent", tb_Point6_vs_MostRecent)
                    End If
                End If

                ' The column is found by the string literal in each step, so a grid column renamed
                ' without changing these strings leaves this box untouched.
                If Not IsNothing(DataGridView1.Columns("Point7_vs_MostRecent")) Then
                    If DataGridView1.Columns("Point7_vs_MostRecent").Visible Then
                        tb_Point7_vs_MostRecent.Name = "tb_Point7_vs_MostRecent"
                        SetPosition("Point7_vs_MostRecent", tb_Point7_vs_MostRecent, Color.MistyRose)
                        tb_Point7_vs_MostRecent.Tag = DataGridView1.Columns("Point7_vs_MostRecent").HeaderText
                        xLocation = tb_Point7_vs_MostRecent.Location
                        If xLocation.X = 0 Then
                            tb_Point7_vs_MostRecent.Visible = False
                        Else
                            tb_Point7_vs_MostRecent.Visible = True
                        End If
                        CalculateAverage("Point7_vs_MostRecent", tb_Point7_vs_MostRecent)
                    End If
                End If

                ' Only the column is passed, with no StudentRef key, so unlike the QOE boxes the
                ' average here is not given a key column.
                If Not IsNothing(DataGridView1.Columns("Point8_vs_MostRecent")) Then
                    If DataGridView1.Columns("Point8_vs_MostRecent").Visible Then
                        tb_Point8_vs_MostRecent.Name = "tb_Point8_vs_MostRecent"
                        SetPosition("Point8_vs_MostRecent", tb_Point8_vs_MostRecent, Color.MistyRose)
                        tb_Point8_vs_MostRecent.Tag = DataGridView1.Columns("Point8_vs_MostRecent").HeaderText
                        xLocation = tb_Point8_vs_MostRecent.Location
                        If xLocation.X = 0 Then
                            tb_Point8_vs_MostRecent.Visible = False
                        Else
                            tb_Point8_vs_MostRecent.Visible = True
                        End If
                        CalculateAverage("Point8_vs_MostRecent", tb_Point8_vs_MostRecent)
                    End If
                End If

                ' Its grouping counterpart is GroupingPoint9_vs_RecentTarget, a different stem, so
                ' the two forms do not share a column name for this comparison.
                If Not IsNothing(DataGridView1.Columns("Point9_vs_MostRecent")) Then
                    If DataGridView1.Columns("Point9_vs_MostRecent").Visible Then
                        tb_Point9_vs_MostRecent.Name = "tb_Point9_vs_MostRecent"
                        SetPosition("Point9_vs_MostRecent", tb_Point9_vs_MostRecent, Color.MistyRose)
                        tb_Point9_vs_MostRecent.Tag = DataGridView1.Columns("Point9_vs_MostRecent").HeaderText
                        xLocation = tb_Point9_vs_MostRecent.Location
                        If xLocation.X = 0 Then
                            tb_Point9_vs_MostRecent.Visible = False
                        Else
                            tb_Point9_vs_MostRecent.Visible = True
                        End If
                        CalculateAverage("Point9_vs_MostRecent", tb_Point9_vs_MostRecent)
                    End If
                End If

                ' Placed by SetPosition against Point10_vs_MostRecent, so it follows that column
                ' rather than Point10_Points.
                If Not IsNothing(DataGridView1.Columns("Point10_vs_MostRecent")) Then
                    If DataGridView1.Columns("Point10_vs_MostRecent").Visible Then
                        tb_Point10_vs_MostRecent.Name = "tb_Point10_vs_MostRecent"
                        SetPosition("Point10_vs_MostRecent", tb_Point10_vs_MostRecent, Color.MistyRose)
                        tb_Point10_vs_MostRecent.Tag = DataGridView1.Columns("Point10_vs_MostRecent").HeaderText
                        xLocation = tb_Point10_vs_MostRecent.Location
                        If xLocation.X = 0 Then
                            tb_Point10_vs_MostRecent.Visible = False
                        Else
                            tb_Point10_vs_MostRecent.Visible = True
                        End If
                        CalculateAverage("Point10_vs_MostRecent", tb_Point10_vs_MostRecent)
                    End If
                End If

                ' Eleventh MostRecent comparison, MistyRose and averaged over rows like the others
                ' in this run.
                If Not IsNothing(DataGridView1.Columns("Point11_vs_MostRecent")) Then
                    If DataGridView1.Columns("Point11_vs_MostRecent").Visible Then
                        tb_Point11_vs_MostRecent.Name = "tb_Point11_vs_MostRecent"
                        SetPosition("Point11_vs_MostRecent", tb_Point11_vs_MostRecent, Color.MistyRose)
                        tb_Point11_vs_MostRecent.Tag = DataGridView1.Columns("Point11_vs_MostRecent").HeaderText
                        xLocation = tb_Point11_vs_MostRecent.Location
                        If xLocation.X = 0 Then
                            tb_Point11_vs_MostRecent.Visible = False
                        Else
                            tb_Point11_vs_MostRecent.Visible = True
                        End If
                        CalculateAverage("Point11_vs_MostRecent", tb_Point11_vs_MostRecent)
                    End If
                End If

                ' Last MostRecent point box. The enrolment-grade MostRecent box follows.
                If Not IsNothing(DataGridView1.Columns("Point12_vs_MostRecent")) Then
                    If DataGridView1.Columns("Point12_vs_MostRecent").Visible Then
                        tb_Point12_vs_MostRecent.Name = "tb_Point12_vs_MostRecent"
                        SetPosition("Point12_vs_MostRecent", tb_Point12_vs_MostRecent, Color.MistyRose)
                        tb_Point12_vs_MostRecent.Tag = DataGridView1.Columns("Point12_vs_MostRecent").HeaderText
                        xLocation = tb_Point12_vs_MostRecent.Location
                        If xLocation.X = 0 Then
                            tb_Point12_vs_MostRecent.Visible = False
                        Else
                            tb_Point12_vs_MostRecent.Visible = True
                        End If
                        CalculateAverage("Point12_vs_MostRecent", tb_Point12_vs_MostRecent)
                    End If
                End If

                ' MistyRose like the other MostRecent boxes, not PeachPuff like the other
                ' enrolment-grade boxes. Here the colour follows the MostRecent comparison rather
                ' than the enrolment grade.
                If Not IsNothing(DataGridView1.Columns("EnrolmentGradeVAScore_vs_MostRecent")) Then
                    If DataGridView1.Columns("EnrolmentGradeVAScore_vs_MostRecent").Visible Then
                        tb_EnrolmentGradeVAScore_vs_MostRecent.Name = "tb_EnrolmentGradeVAScore_vs_MostRecent"
                        SetPosition("EnrolmentGradeVAScore_vs_MostRecent", tb_EnrolmentGradeVAScore_vs_MostRecent, Color.MistyRose)
                        tb_EnrolmentGradeVAScore_vs_MostRecent.Tag = DataGridView1.Columns("EnrolmentGradeVAScore_vs_MostRecent").HeaderText
                        xLocation = tb_EnrolmentGradeVAScore_vs_MostRecent.Location
                        If xLocation.X = 0 Then
                            tb_EnrolmentGradeVAScore_vs_MostRecent.Visible = False
                        Else
                            tb_EnrolmentGradeVAScore_vs_MostRecent.Visible = True
                        End If
                        CalculateAverage("EnrolmentGradeVAScore_vs_MostRecent", tb_EnrolmentGradeVAScore_vs_MostRecent)
                    End If
                End If

                ' LavenderBlush, the colour of the plain points boxes above. Its grouping
                ' counterpart, GroupingIYMostRecentPoints, takes a _Dividend / _Divisor ratio
                ' instead of a row average.
                If Not IsNothing(DataGridView1.Columns("IYMostRecentPoints")) Then
                    If DataGridView1.Columns("IYMostRecentPoints").Visible Then
                        tb_IYMostRecentPoints.Name = "tb_IYMostRecentPoints"
                        SetPosition("IYMostRecentPoints", tb_IYMostRecentPoints, Color.LavenderBlush)
                        tb_IYMostRecentPoints.Tag = DataGridView1.Columns("IYMostRecentPoints").HeaderText
                        xLocation = tb_IYMostRecentPoints.Location
                        If xLocation.X = 0 Then
                            tb_IYMostRecentPoints.Visible = False
                        Else
                            tb_IYMostRecentPoints.Visible = True
                        End If
                        CalculateAverage("IYMostRecentPoints", tb_IYMostRecentPoints)
                    End If
                End If

                If mShowOrigAdj Then
                    ' Inside an mShowOrigAdj test like the other _vs_Orig boxes that are Thistle.
                    ' With the flag off, this box keeps whatever an earlier pass left.
                    If Not IsNothing(DataGridView1.Columns("IYMostRecent_vs_Orig")) Then
                        If DataGridView1.Columns("IYMostRecent_vs_Orig").Visible Then
                            tb_IYMostRecent_vs_Orig.Name = "tb_IYMostRecent_vs_Orig"
                            SetPosition("IYMostRecent_vs_Orig", tb_IYMostRecent_vs_Orig, Color.Thistle)
                            tb_IYMostRecent_vs_Orig.Tag = DataGridView1.Columns("IYMostRecent_vs_Orig").HeaderText
                            xLocation = tb_IYMostRecent_vs_Orig.Location
                            If xLocation.X = 0 Then
                                tb_IYMostRecent_vs_Orig.Visible = False
                            Else
                                tb_IYMostRecent_vs_Orig.Visible = True
                            End If
                            CalculateAverage("IYMostRecent_vs_Orig", tb_IYMostRecent_vs_Orig)
                        End If
                    End If

                    ' LemonChiffon partner of the box above, inside the same flag test but with
                    ' its own existence and visibility checks.
                    If Not IsNothing(DataGridView1.Columns("IYMostRecent_vs_Adj")) Then
                        If DataGridView1.Columns("IYMostRecent_vs_Adj").Visible Then
                            tb_IYMostRecent_vs_Adj.Name = "tb_IYMostRecent_vs_Adj"
                            SetPosition("IYMostRecent_vs_Adj", tb_IYMostRecent_vs_Adj, Color.LemonChiffon)
                            tb_IYMostRecent_vs_Adj.Tag = DataGridView1.Columns("IYMostRecent_vs_Adj").HeaderText
                            xLocation = tb_IYMostRecent_vs_Adj.Location
                            If xLocation.X = 0 Then
                                tb_IYMostRecent_vs_Adj.Visible = False
                            Else
                                tb_IYMostRecent_vs_Adj.Visible = True
                            End If
                            CalculateAverage("IYMostRecent_vs_Adj", tb_IYMostRecent_vs_Adj)
                        End If
                    End If
                End If

                ' Last box of this form, outside the flag test and in MistyRose. The grouping
                ' form's matching box reads GroupingIYMostRecent_vs_RecentTarget_Dividend and
                ' _Divisor.
                If Not IsNothing(DataGridView1.Columns("IYMostRecent_vs_RecentTarget")) Then
                    If DataGridView1.Columns("IYMostRecent_vs_RecentTarget").Visible Then
                        tb_IYMostRecent_vs_RecentTarget.Name = "tb_IYMostRecent_vs_RecentTarget"
                        SetPosition("IYMostRecent_vs_RecentTarget", tb_IYMostRecent_vs_RecentTarget, Color.MistyRose)
                        tb_IYMostRecent_vs_RecentTarget.Tag = DataGridView1.Columns("IYMostRecent_vs_RecentTarget").HeaderText
                        xLocation = tb_IYMostRecent_vs_RecentTarget.Location
                        If xLocation.X = 0 Then
                            tb_IYMostRecent_vs_RecentTarget.Visible = False
                        Else
                            tb_IYMostRecent_vs_RecentTarget.Visible = True
                        End If
                        CalculateAverage("IYMostRecent_vs_RecentTarget", tb_IYMostRecent_vs_RecentTarget)
                    End If
                End If

            End If


            ' A separate If rather than ElseIf. The name is matched exactly, so this block and the
            ' Est_Act_VAAnalysis block cannot both run in one pass. Every box in this block is
            ' added to Me.Controls.
            If mParentGridForm.Name = "L3VAAnalysisAllGrouping" Then
                ' For this form the information image ends hidden whatever mShowFooter holds.
                ImgInformation.Visible = False
                ' Every Grouping box in this block needs two more grid columns named with its stem
                ' plus "_Dividend" and "_Divisor".
                If Not IsNothing(DataGridView1.Columns("GroupingQOEPoints_College")) Then
                    ' For this stem the ratio call reads GroupingQOEPoints_College_Dividend and
                    ' GroupingQOEPoints_College_Divisor. Only the display column itself is tested
                    ' for existence and visibility.
                    If DataGridView1.Columns("GroupingQOEPoints_College").Visible Then
                        tb_GroupingQOEPoints_College.Name = "tb_GroupingQOEPoints_College"
                        SetPosition("GroupingQOEPoints_College", tb_GroupingQOEPoints_College, Color.PowderBlue)
                        ' Every block in this form adds its box to Me.Controls, which the
                        ' Est_Act_VAAnalysis blocks do not do. That also puts these boxes within
                        ' reach of the over-limit loop that scans Me.Controls for this form.
                        Me.Controls.Add(tb_GroupingQOEPoints_College)
                        tb_GroupingQOEPoints_College.Tag = DataGridView1.Columns("GroupingQOEPoints_College").HeaderText
                        xLocation = tb_GroupingQOEPoints_College.Location
                        If xLocation.X = 0 Then
                            tb_GroupingQOEPoints_College.Visible = False
                        Else
                            tb_GroupingQOEPoints_College.Visible = True
                        End If
                        ' The _Dividend column is passed first and the _Divisor column second.
                        ' Neither is checked here for existence or visibility; only the display
                        ' column above is.
                        CalculateSumColumnADividedBySumColumnB("GroupingQOEPoints_College_Dividend", "GroupingQOEPoints_College_Divisor", tb_GroupingQOEPoints_College)
                    End If
                End If
                ' Reads GroupingQOEPoints_GCSE_College_Dividend and _Divisor, in the same
                ' PowderBlue as the college box before it.
                If Not IsNothing(DataGridView1.Columns("GroupingQOEPoints_GCSE_College")) Then
                    If DataGridView1.Columns("GroupingQOEPoints_GCSE_College").Visible Then
                        tb_GroupingQOEPoints_GCSE_College.Name = "tb_GroupingQOEPoints_GCSE_College"
                        SetPosition("GroupingQOEPoints_GCSE_College", tb_GroupingQOEPoints_GCSE_College, Color.PowderBlue)
                        Me.Controls.Add(tb_GroupingQOEPoints_GCSE_College)
                        tb_GroupingQOEPoints_GCSE_College.Tag = DataGridView1.Columns("GroupingQOEPoints_GCSE_College").HeaderText
                        xLocation = tb_GroupingQOEPoints_GCSE_College.Location
                        If xLocation.X = 0 Then
                            tb_GroupingQOEPoints_GCSE_College.Visible = False
                        Else
                            tb_GroupingQOEPoints_GCSE_College.Visible = True
                        End If
                        CalculateSumColumnADividedBySumColumnB("GroupingQOEPoints_GCSE_College_Dividend", "GroupingQOEPoints_GCSE_College_Divisor", tb_GroupingQOEPoints_GCSE_College)
                    End If
                End If
                ' The Final grouping pair switches to PaleGreen, matching the Final QOE boxes of
                ' the Est_Act_VAAnalysis form.
                If Not IsNothing(DataGridView1.Columns("GroupingQOEPoints_Final")) Then
                    If DataGridView1.Columns("GroupingQOEPoints_Final").Visible Then
                        tb_GroupingQOEPoints_Final.Name = "tb_GroupingQOEPoints_Final"
                        SetPosition("GroupingQOEPoints_Final", tb_GroupingQOEPoints_Final, Color.PaleGreen)
                        Me.Controls.Add(tb_GroupingQOEPoints_Final)
                        tb_GroupingQOEPoints_Final.Tag = DataGridView1.Columns("GroupingQOEPoints_Final").HeaderText
                        xLocation = tb_GroupingQOEPoints_Final.Location
                        If xLocation.X = 0 Then
                            tb_GroupingQOEPoints_Final.Visible = False
                        Else
                            tb_GroupingQOEPoints_Final.Visible = True
                        End If
                        CalculateSumColumnADividedBySumColumnB("GroupingQOEPoints_Final_Dividend", "GroupingQOEPoints_Final_Divisor", tb_GroupingQOEPoints_Final)
                    End If
                End If
                ' Last of the four grouping QOE boxes. It reads
                ' GroupingQOEPoints_GCSE_Final_Dividend over GroupingQOEPoints_GCSE_Final_Divisor.
                If Not IsNothing(DataGridView1.Columns("GroupingQOEPoints_GCSE_Final")) Then
                    If DataGridView1.Columns("GroupingQOEPoints_GCSE_Final").Visible Then
                        tb_GroupingQOEPoints_GCSE_Final.Name = "tb_GroupingQOEPoints_GCSE_Final"
                        SetPosition("GroupingQOEPoints_GCSE_Final", tb_GroupingQOEPoints_GCSE_Final, Color.PaleGreen)
                        Me.Controls.Add(tb_GroupingQOEPoints_GCSE_Final)
                        tb_GroupingQOEPoints_GCSE_Final.Tag = DataGridView1.Columns("GroupingQOEPoints_GCSE_Final").HeaderText
                        xLocation = tb_GroupingQOEPoints_GCSE_Final.Location
                        If xLocation.X = 0 Then
                            tb_GroupingQOEPoints_GCSE_Final.Visible = False
                        Else
                            tb_GroupingQOEPoints_GCSE_Final.Visible = True
                        End If
                        CalculateSumColumnADividedBySumColumnB("GroupingQOEPoints_GCSE_Final_Dividend", "GroupingQOEPoints_GCSE_Final_Divisor", tb_GroupingQOEPoints_GCSE_Final)
                    End If
                End If

                ' The ratio of GroupingEstPoints_AcYrMin3_Dividend over _Divisor takes the place
                ' of the plain average that EstPoints_AcYrMin3 gets in the other form.
                If Not IsNothing(DataGridView1.Columns("GroupingEstPoints_AcYrMin3")) Then
                    If DataGridView1.Columns("GroupingEstPoints_AcYrMin3").Visible Then
                        tb_GroupingEstPoints_AcYrMin3.Name = "tb_GroupingEstPoints_AcYrMin3"
                        ' This follows the same colour rule as the non-grouping year boxes: White
                        ' when mShowOrigAdj is on, LemonChiffon otherwise.
                        If mShowOrigAdj Then
                            SetPosition("GroupingEstPoints_AcYrMin3", tb_GroupingEstPoints_AcYrMin3, Color.White)
                        Else
                            SetPosition("GroupingEstPoints_AcYrMin3", tb_GroupingEstPoints_AcYrMin3, Color.LemonChiffon)
                        End If
                        Me.Controls.Add(tb_GroupingEstPoints_AcYrMin3)
                        tb_GroupingEstPoints_AcYrMin3.Tag = DataGridView1.Columns("GroupingEstPoints_AcYrMin3").HeaderText
                        xLocation = tb_GroupingEstPoints_AcYrMin3.Location
                        If xLocation.X = 0 Then
                            tb_GroupingEstPoints_AcYrMin3.Visible = False
                        Else
                            tb_GroupingEstPoints_AcYrMin3.Visible = True
                        End If
                        CalculateSumColumnADividedBySumColumnB("GroupingEstPoints_AcYrMin3_Dividend", "GroupingEstPoints_AcYrMin3_Divisor", tb_GroupingEstPoints_AcYrMin3)
                    End If
                End If

                ' Reads GroupingEstPoints_AcYrMin2_Dividend and _Divisor. The colour choice is
                ' made before Add, so the box is coloured and placed before it joins Me.Controls.
                If Not IsNothing(DataGridView1.Columns("GroupingEstPoints_AcYrMin2")) Then
                    If DataGridView1.Columns("GroupingEstPoints_AcYrMin2").Visible Then
                        tb_GroupingEstPoints_AcYrMin2.Name = "tb_GroupingEstPoints_AcYrMin2"
                        If mShowOrigAdj Then
                            SetPosition("GroupingEstPoints_AcYrMin2", tb_GroupingEstPoints_AcYrMin2, Color.White)
                        Else
                            SetPosition("GroupingEstPoints_AcYrMin2", tb_GroupingEstPoints_AcYrMin2, Color.LemonChiffon)
                        End If
                        Me.Controls.Add(tb_GroupingEstPoints_AcYrMin2)
                        tb_GroupingEstPoints_AcYrMin2.Tag = DataGridView1.Columns("GroupingEstPoints_AcYrMin2").HeaderText
                        xLocation = tb_GroupingEstPoints_AcYrMin2.Location
                        If xLocation.X = 0 Then
                            tb_GroupingEstPoints_AcYrMin2.Visible = False
                        Else
                            tb_GroupingEstPoints_AcYrMin2.Visible = True
                        End If
                        CalculateSumColumnADividedBySumColumnB("GroupingEstPoints_AcYrMin2_Dividend", "GroupingEstPoints_AcYrMin2_Divisor", tb_GroupingEstPoints_AcYrMin2)
                    End If
                End If

                ' Third grouping year box, with the same colour rule and the same ratio call
                ' pattern as Min3 and Min2.
                If Not IsNothing(DataGridView1.Columns("GroupingEstPoints_AcYrMin1")) Then
                    If DataGridView1.Columns("GroupingEstPoints_AcYrMin1").Visible Then
                        tb_GroupingEstPoints_AcYrMin1.Name = "tb_GroupingEstPoints_AcYrMin1"
                        If mShowOrigAdj Then
                            SetPosition("GroupingEstPoints_AcYrMin1", tb_GroupingEstPoints_AcYrMin1, Color.White)
                        Else
                            SetPosition("GroupingEstPoints_AcYrMin1", tb_GroupingEstPoints_AcYrMin1, Color.LemonChiffon)
                        End If
                        Me.Controls.Add(tb_GroupingEstPoints_AcYrMin1)
                        tb_GroupingEstPoints_AcYrMin1.Tag = DataGridView1.Columns("GroupingEstPoints_AcYrMin1").HeaderText
                        xLocation = tb_GroupingEstPoints_AcYrMin1.Location
                        If xLocation.X = 0 Then
                            tb_GroupingEstPoints_AcYrMin1.Visible = False
                        Else
                            tb_GroupingEstPoints_AcYrMin1.Visible = True
                        End If
                        CalculateSumColumnADividedBySumColumnB("GroupingEstPoints_AcYrMin1_Dividend", "GroupingEstPoints_AcYrMin1_Divisor", tb_GroupingEstPoints_AcYrMin1)
                    End If
                End If

                ' PaleGreen and fed from GroupingEstPoints_L3VAStu_Dividend over _Divisor, where
                ' its ungrouped counterpart takes a row average.
                If Not IsNothing(DataGridView1.Columns("GroupingEstPoints_L3VAStu")) Then
                    If DataGridView1.Columns("GroupingEstPoints_L3VAStu").Visible Then
                        tb_GroupingEstPoints_L3VAStu.Name = "tb_GroupingEstPoints_L3VAStu"
                        SetPosition("GroupingEstPoints_L3VAStu", tb_GroupingEstPoints_L3VAStu, Color.PaleGreen)
                        Me.Controls.Add(tb_GroupingEstPoints_L3VAStu)
                        tb_GroupingEstPoints_L3VAStu.Tag = DataGridView1.Columns("GroupingEstPoints_L3VAStu").HeaderText
                        xLocation = tb_GroupingEstPoints_L3VAStu.Location
                        If xLocation.X = 0 Then
                            tb_GroupingEstPoints_L3VAStu.Visible = False
                        Else
                            tb_GroupingEstPoints_L3VAStu.Visible = True
                        End If
                        CalculateSumColumnADividedBySumColumnB("GroupingEstPoints_L3VAStu_Dividend", "GroupingEstPoints_L3VAStu_Divisor", tb_GroupingEstPoints_L3VAStu)
                    End If
                End If

                ' Actual-points partner of the grouping L3VAStu estimate box. It reads
                ' GroupingActPoints_L3VAStu_Dividend and _Divisor.
                If Not IsNothing(DataGridView1.Columns("GroupingActPoints_L3VAStu")) Then
                    If DataGridView1.Columns("GroupingActPoints_L3VAStu").Visible Then
                        tb_GroupingActPoints_L3VAStu.Name = "tb_GroupingActPoints_L3VAStu"
                        SetPosition("GroupingActPoints_L3VAStu", tb_GroupingActPoints_L3VAStu, Color.PaleGreen)
                        Me.Controls.Add(tb_GroupingActPoints_L3VAStu)
                        tb_GroupingActPoints_L3VAStu.Tag = DataGridView1.Columns("GroupingActPoints_L3VAStu").HeaderText
                        xLocation = tb_GroupingActPoints_L3VAStu.Location
                        If xLocation.X = 0 Then
                            tb_GroupingActPoints_L3VAStu.Visible = False
                        Else
                            tb_GroupingActPoints_L3VAStu.Visible = True
                        End If
                        CalculateSumColumnADividedBySumColumnB("GroupingActPoints_L3VAStu_Dividend", "GroupingActPoints_L3VAStu_Divisor", tb_GroupingActPoints_L3VAStu)
                    End If
                End If

                If mShowOrigAdj Then
                    ' Gated by mShowOrigAdj and Thistle, as VAScore_vs_Orig is in the other form.
                    ' It reads GroupingVAScore_vs_Orig_Dividend over _Divisor.
                    If Not IsNothing(DataGridView1.Columns("GroupingVAScore_vs_Orig")) Then
                        If DataGridView1.Columns("GroupingVAScore_vs_Orig").Visible Then
                            tb_GroupingVAScore_vs_Orig.Name = "tb_GroupingVAScore_vs_Orig"
                            SetPosition("GroupingVAScore_vs_Orig", tb_GroupingVAScore_vs_Orig, Color.Thistle)
                            Me.Controls.Add(tb_GroupingVAScore_vs_Orig)

                            tb_GroupingVAScore_vs_Orig.Tag = DataGridView1.Columns("GroupingVAScore_vs_Orig").HeaderText
                            xLocation = tb_GroupingVAScore_vs_Orig.Location
                            If xLocation.X = 0 Then
                                tb_GroupingVAScore_vs_Orig.Visible = False
                            Else
                                tb_GroupingVAScore_vs_Orig.Visible = True
                            End If
                            CalculateSumColumnADividedBySumColumnB("GroupingVAScore_vs_Orig_Dividend", "GroupingVAScore_vs_Orig_Divisor", tb_GroupingVAScore_vs_Orig)
                        End If
                    End If

                    ' LemonChiffon partner inside the same flag test. Each of the pair is checked
                    ' and filled on its own.
                    If Not IsNothing(DataGridView1.Columns("GroupingVAScore_vs_Adj")) Then
                        If DataGridView1.Columns("GroupingVAScore_vs_Adj").Visible Then
                            tb_GroupingVAScore_vs_Adj.Name = "tb_GroupingVAScore_vs_Adj"
                            SetPosition("GroupingVAScore_vs_Adj", tb_GroupingVAScore_vs_Adj, Color.LemonChiffon)
                            Me.Controls.Add(tb_GroupingVAScore_vs_Adj)
                            tb_GroupingVAScore_vs_Adj.Tag = DataGridView1.Columns("GroupingVAScore_vs_Adj").HeaderText
                            xLocation = tb_GroupingVAScore_vs_Adj.Location
                            If xLocation.X = 0 Then
                                tb_GroupingVAScore_vs_Adj.Visible = False
                            Else
                                tb_GroupingVAScore_vs_Adj.Visible = True
                            End If
                            CalculateSumColumnADividedBySumColumnB("GroupingVAScore_vs_Adj_Dividend", "GroupingVAScore_vs_Adj_Divisor", tb_GroupingVAScore_vs_Adj)
                        End If
                    End If
                End If

                ' Outside the flag test, so it is filled in both modes from
                ' GroupingVAScore_L3VAStu_Dividend and _Divisor.
                If Not IsNothing(DataGridView1.Columns("GroupingVAScore_L3VAStu")) Then
                    If DataGridView1.Columns("GroupingVAScore_L3VAStu").Visible Then
                        tb_GroupingVAScore_L3VAStu.Name = "tb_GroupingVAScore_L3VAStu"
                        SetPosition("GroupingVAScore_L3VAStu", tb_GroupingVAScore_L3VAStu, Color.PaleGreen)
                        Me.Controls.Add(tb_GroupingVAScore_L3VAStu)
                        tb_GroupingVAScore_L3VAStu.Tag = DataGridView1.Columns("GroupingVAScore_L3VAStu").HeaderText
                        xLocation = tb_GroupingVAScore_L3VAStu.Location
                        If xLocation.X = 0 Then
                            tb_GroupingVAScore_L3VAStu.Visible = False
                        Else
                            tb_GroupingVAScore_L3VAStu.Visible = True
                        End If
                        CalculateSumColumnADividedBySumColumnB("GroupingVAScore_L3VAStu_Dividend", "GroupingVAScore_L3VAStu_Divisor", tb_GroupingVAScore_L3VAStu)
                    End If
                End If

                If mShowOrigAdj Then
                    ' In this form the enrolment-grade _vs_Orig box is gated by mShowOrigAdj,
                    ' while in the Est_Act_VAAnalysis form the matching box is filled in both
                    ' modes. Both forms colour it PeachPuff.
                    If Not IsNothing(DataGridView1.Columns("GroupingEnrolmentGradeVAScore_vs_Orig")) Then
                        If DataGridView1.Columns("GroupingEnrolmentGradeVAScore_vs_Orig").Visible Then
                            tb_GroupingEnrolmentGradeVAScore_vs_Orig.Name = "tb_GroupingEnrolmentGradeVAScore_vs_Orig"
                            SetPosition("GroupingEnrolmentGradeVAScore_vs_Orig", tb_GroupingEnrolmentGradeVAScore_vs_Orig, Color.PeachPuff)
                            Me.Controls.Add(tb_GroupingEnrolmentGradeVAScore_vs_Orig)
                            tb_GroupingEnrolmentGradeVAScore_vs_Orig.Tag = DataGridView1.Columns("GroupingEnrolmentGradeVAScore_vs_Orig").HeaderText
                            xLocation = tb_GroupingEnrolmentGradeVAScore_vs_Orig.Location
                            If xLocation.X = 0 Then
                                tb_GroupingEnrolmentGradeVAScore_vs_Orig.Visible = False
                            Else
                                tb_GroupingEnrolmentGradeVAScore_vs_Orig.Visible = True
                            End If
                            CalculateSumColumnADividedBySumColumnB("GroupingEnrolmentGradeVAScore_vs_Orig_Dividend", "GroupingEnrolmentGradeVAScore_vs_Orig_Divisor", tb_GroupingEnrolmentGradeVAScore_vs_Orig)
                        End If
                    End If

                    ' Second gated enrolment-grade box, also PeachPuff, reading
                    ' GroupingEnrolmentGradeVAScore_vs_Adj_Dividend and _Divisor.
                    If Not IsNothing(DataGridView1.Columns("GroupingEnrolmentGradeVAScore_vs_Adj")) Then
                        If DataGridView1.Columns("GroupingEnrolmentGradeVAScore_vs_Adj").Visible Then
                            tb_GroupingEnrolmentGradeVAScore_vs_Adj.Name = "tb_GroupingEnrolmentGradeVAScore_vs_Adj"
                            SetPosition("GroupingEnrolmentGradeVAScore_vs_Adj", tb_GroupingEnrolmentGradeVAScore_vs_Adj, Color.PeachPuff)
                            Me.Controls.Add(tb_GroupingEnrolmentGradeVAScore_vs_Adj)
                            tb_GroupingEnrolmentGradeVAScore_vs_Adj.Tag = DataGridView1.Columns("GroupingEnrolmentGradeVAScore_vs_Adj").HeaderText
                            xLocation = tb_GroupingEnrolmentGradeVAScore_vs_Adj.Location
                            If xLocation.X = 0 Then
                                tb_GroupingEnrolmentGradeVAScore_vs_Adj.Visible = False
                            Else
                                tb_GroupingEnrolmentGradeVAScore_vs_Adj.Visible = True
                            End If
                            CalculateSumColumnADividedBySumColumnB("GroupingEnrolmentGradeVAScore_vs_Adj_Dividend", "GroupingEnrolmentGradeVAScore_vs_Adj_Divisor", tb_GroupingEnrolmentGradeVAScore_vs_Adj)
                        End If
                    End If
                End If

                ' Not gated. It is Aquamarine like its ungrouped counterpart and
                ' GroupingEstPoints_AcYr below.
                If Not IsNothing(DataGridView1.Columns("GroupingEnrolmentGradeVAScore_vs_AcYr")) Then
                    If DataGridView1.Columns("GroupingEnrolmentGradeVAScore_vs_AcYr").Visible Then
                        tb_GroupingEnrolmentGradeVAScore_vs_AcYr.Name = "tb_GroupingEnrolmentGradeVAScore_vs_AcYr"
                        SetPosition("GroupingEnrolmentGradeVAScore_vs_AcYr", tb_GroupingEnrolmentGradeVAScore_vs_AcYr, Color.Aquamarine)
                        Me.Controls.Add(tb_GroupingEnrolmentGradeVAScore_vs_AcYr)
                        tb_GroupingEnrolmentGradeVAScore_vs_AcYr.Tag = DataGridView1.Columns("GroupingEnrolmentGradeVAScore_vs_AcYr").HeaderText
                        xLocation = tb_GroupingEnrolmentGradeVAScore_vs_AcYr.Location
                        If xLocation.X = 0 Then
                            tb_GroupingEnrolmentGradeVAScore_vs_AcYr.Visible = False
                        Else
                            tb_GroupingEnrolmentGradeVAScore_vs_AcYr.Visible = True
                        End If
                        CalculateSumColumnADividedBySumColumnB("GroupingEnrolmentGradeVAScore_vs_AcYr_Dividend", "GroupingEnrolmentGradeVAScore_vs_AcYr_Divisor", tb_GroupingEnrolmentGradeVAScore_vs_AcYr)
                    End If
                End If

                ' MistyRose, following the MostRecent colour as in the other form, and fed from
                ' its own _Dividend / _Divisor pair.
                If Not IsNothing(DataGridView1.Columns("GroupingEnrolmentGradeVAScore_vs_MostRecent")) Then
                    If DataGridView1.Columns("GroupingEnrolmentGradeVAScore_vs_MostRecent").Visible Then
                        tb_GroupingEnrolmentGradeVAScore_vs_MostRecent.Name = "tb_GroupingEnrolmentGradeVAScore_vs_MostRecent"
                        SetPosition("GroupingEnrolmentGradeVAScore_vs_MostRecent", tb_GroupingEnrolmentGradeVAScore_vs_MostRecent, Color.MistyRose)
                        Me.Controls.Add(tb_GroupingEnrolmentGradeVAScore_vs_MostRecent)
                        tb_GroupingEnrolmentGradeVAScore_vs_MostRecent.Tag = DataGridView1.Columns("GroupingEnrolmentGradeVAScore_vs_MostRecent").HeaderText
                        xLocation = tb_GroupingEnrolmentGradeVAScore_vs_MostRecent.Location
                        If xLocation.X = 0 Then
                            tb_GroupingEnrolmentGradeVAScore_vs_MostRecent.Visible = False
                        Else
                            tb_GroupingEnrolmentGradeVAScore_vs_MostRecent.Visible = True
                        End If
                        CalculateSumColumnADividedBySumColumnB("GroupingEnrolmentGradeVAScore_vs_MostRecent_Dividend", "GroupingEnrolmentGradeVAScore_vs_MostRecent_Divisor", tb_GroupingEnrolmentGradeVAScore_vs_MostRecent)
                    End If
                End If

                ' PeachPuff with the enrolment-grade boxes. It reads
                ' GroupingEnrolmentPoints_Dividend over GroupingEnrolmentPoints_Divisor.
                If Not IsNothing(DataGridView1.Columns("GroupingEnrolmentPoints")) Then
                    If DataGridView1.Columns("GroupingEnrolmentPoints").Visible Then
                        tb_GroupingEnrolmentPoints.Name = "tb_GroupingEnrolmentPoints"
                        SetPosition("GroupingEnrolmentPoints", tb_GroupingEnrolmentPoints, Color.PeachPuff)
                        Me.Controls.Add(tb_GroupingEnrolmentPoints)
                        tb_GroupingEnrolmentPoints.Tag = DataGridView1.Columns("GroupingEnrolmentPoints").HeaderText
                        xLocation = tb_GroupingEnrolmentPoints.Location
                        If xLocation.X = 0 Then
                            tb_GroupingEnrolmentPoints.Visible = False
                        Else
                            tb_GroupingEnrolmentPoints.Visible = True
                        End If
                        CalculateSumColumnADividedBySumColumnB("GroupingEnrolmentPoints_Dividend", "GroupingEnrolmentPoints_Divisor", tb_GroupingEnrolmentPoints)
                    End If
                End If

                ' MistyRose like its ungrouped counterpart. Unlike that box it takes a ratio of
                ' its _Dividend and _Divisor columns.
                If Not IsNothing(DataGridView1.Columns("GroupingMostRecentCollegeEstPoints")) Then
                    If DataGridView1.Columns("GroupingMostRecentCollegeEstPoints").Visible Then
                        tb_GroupingMostRecentCollegeEstPoints.Name = "tb_GroupingMostRecentCollegeEstPoints"
                        SetPosition("GroupingMostRecentCollegeEstPoints", tb_GroupingMostRecentCollegeEstPoints, Color.MistyRose)
                        Me.Controls.Add(tb_GroupingMostRecentCollegeEstPoints)
                        tb_GroupingMostRecentCollegeEstPoints.Tag = DataGridView1.Columns("GroupingMostRecentCollegeEstPoints").HeaderText
                        xLocation = tb_GroupingMostRecentCollegeEstPoints.Location
                        If xLocation.X = 0 Then
                            tb_GroupingMostRecentCollegeEstPoints.Visible = False
                        Else
                            tb_GroupingMostRecentCollegeEstPoints.Visible = True
                        End If
                        CalculateSumColumnADividedBySumColumnB("GroupingMostRecentCollegeEstPoints_Dividend", "GroupingMostRecentCollegeEstPoints_Divisor", tb_GroupingMostRecentCollegeEstPoints)
                    End If
                End If

                ' Aquamarine, with no colour branch, unlike the AcYrMin3 to Min1 grouping boxes
                ' above that depend on mShowOrigAdj.
                If Not IsNothing(DataGridView1.Columns("GroupingEstPoints_AcYr")) Then
                    If DataGridView1.Columns("GroupingEstPoints_AcYr").Visible Then
                        tb_GroupingEstPoints_AcYr.Name = "tb_GroupingEstPoints_AcYr"
                        SetPosition("GroupingEstPoints_AcYr", tb_GroupingEstPoints_AcYr, Color.Aquamarine)
                        Me.Controls.Add(tb_GroupingEstPoints_AcYr)
                        tb_GroupingEstPoints_AcYr.Tag = DataGridView1.Columns("GroupingEstPoints_AcYr").HeaderText
                        xLocation = tb_GroupingEstPoints_AcYr.Location
                        If xLocation.X = 0 Then
                            tb_GroupingEstPoints_AcYr.Visible = False
                        Else
                            tb_GroupingEstPoints_AcYr.Visible = True
                        End If
                        CalculateSumColumnADividedBySumColumnB("GroupingEstPoints_AcYr_Dividend", "GroupingEstPoints_AcYr_Divisor", tb_GroupingEstPoints_AcYr)
                    End If
                End If

                ' Not gated by the flag. It reads GroupingVAScore_vs_MostRecent_Dividend and
                ' _Divisor.
                If Not IsNothing(DataGridView1.Columns("GroupingVAScore_vs_MostRecent")) Then
                    If DataGridView1.Columns("GroupingVAScore_vs_MostRecent").Visible Then
                        tb_GroupingVAScore_vs_MostRecent.Name = "tb_GroupingVAScore_vs_MostRecent"
                        SetPosition("GroupingVAScore_vs_MostRecent", tb_GroupingVAScore_vs_MostRecent, Color.MistyRose)
                        Me.Controls.Add(tb_GroupingVAScore_vs_MostRecent)
                        tb_GroupingVAScore_vs_MostRecent.Tag = DataGridView1.Columns("GroupingVAScore_vs_MostRecent").HeaderText
                        xLocation = tb_GroupingVAScore_vs_MostRecent.Location
                        If xLocation.X = 0 Then
                            tb_GroupingVAScore_vs_MostRecent.Visible = False
                        Else
                            tb_GroupingVAScore_vs_MostRecent.Visible = True
                        End If
                        CalculateSumColumnADividedBySumColumnB("GroupingVAScore_vs_MostRecent_Dividend", "GroupingVAScore_vs_MostRecent_Divisor", tb_GroupingVAScore_vs_MostRecent)
                    End If
                End If

                ' This count is summed, unlike the ratio boxes around it.
                If Not IsNothing(DataGridView1.Columns("CountofIYEnrol")) Then
                    ' LightCyan, the colour of the enrolment count boxes. Unlike CountOfEnrol in
                    ' the shared group, this box is filled only for this form.
                    If DataGridView1.Columns("CountofIYEnrol").Visible Then
                        tb_CountofIYEnrol.Name = "tb_CountofIYEnrol"
                        SetPosition("CountofIYEnrol", tb_CountofIYEnrol, Color.LightCyan)
                        Me.Controls.Add(tb_CountofIYEnrol)
                        tb_CountofIYEnrol.Tag = DataGridView1.Columns("CountofIYEnrol").HeaderText
                        xLocation = tb_CountofIYEnrol.Location
                        If xLocation.X = 0 Then
                            tb_CountofIYEnrol.Visible = False
                        Else
                            tb_CountofIYEnrol.Visible = True
                        End If
                        CalculateSum("CountofIYEnrol", tb_CountofIYEnrol)
                    End If
                End If

                ' LavenderBlush and fed from GroupingIYMostRecentPoints_Dividend over _Divisor,
                ' where IYMostRecentPoints in the other form is a row average.
                If Not IsNothing(DataGridView1.Columns("GroupingIYMostRecentPoints")) Then
                    If DataGridView1.Columns("GroupingIYMostRecentPoints").Visible Then
                        tb_GroupingIYMostRecentPoints.Name = "tb_GroupingIYMostRecentPoints"
                        SetPosition("GroupingIYMostRecentPoints", tb_GroupingIYMostRecentPoints, Color.LavenderBlush)
                        Me.Controls.Add(tb_GroupingIYMostRecentPoints)
                        tb_GroupingIYMostRecentPoints.Tag = DataGridView1.Columns("GroupingIYMostRecentPoints").HeaderText
                        xLocation = tb_GroupingIYMostRecentPoints.Location
                        If xLocation.X = 0 Then
                            tb_GroupingIYMostRecentPoints.Visible = False
                        Else
                            tb_GroupingIYMostRecentPoints.Visible = True
                        End If
                        CalculateSumColumnADividedBySumColumnB("GroupingIYMostRecentPoints_Dividend", "GroupingIYMostRecentPoints_Divisor", tb_GroupingIYMostRecentPoints)
                    End If
                End If

                If mShowOrigAdj Then
                    ' Gated by mShowOrigAdj and Thistle. It reads
                    ' GroupingIYMostRecent_vs_Orig_Dividend and _Divisor.
                    If Not IsNothing(DataGridView1.Columns("GroupingIYMostRecent_vs_Orig")) Then
                        If DataGridView1.Columns("GroupingIYMostRecent_vs_Orig").Visible Then
                            tb_GroupingIYMostRecent_vs_Orig.Name = "tb_GroupingIYMostRecent_vs_Orig"
                            SetPosition("GroupingIYMostRecent_vs_Orig", tb_GroupingIYMostRecent_vs_Orig, Color.Thistle)
                            Me.Controls.Add(tb_GroupingIYMostRecent_vs_Orig)
                            tb_GroupingIYMostRecent_vs_Orig.Tag = DataGridView1.Columns("GroupingIYMostRecent_vs_Orig").HeaderText
                            xLocation = tb_GroupingIYMostRecent_vs_Orig.Location
                            If xLocation.X = 0 Then
                                tb_GroupingIYMostRecent_vs_Orig.Visible = False
                            Else
                                tb_GroupingIYMostRecent_vs_Orig.Visible = True
                            End If
                            CalculateSumColumnADividedBySumColumnB("GroupingIYMostRecent_vs_Orig_Dividend", "GroupingIYMostRecent_vs_Orig_Divisor", tb_GroupingIYMostRecent_vs_Orig)
                        End If
                    End If

                    ' LemonChiffon partner inside the same flag test, reading
                    ' GroupingIYMostRecent_vs_Adj_Dividend and _Divisor.
                    If Not IsNothing(DataGridView1.Columns("GroupingIYMostRecent_vs_Adj")) Then
                        If DataGridView1.Columns("GroupingIYMostRecent_vs_Adj").Visible Then
                            tb_GroupingIYMostRecent_vs_Adj.Name = "tb_GroupingIYMostRecent_vs_Adj"
                            SetPosition("GroupingIYMostRecent_vs_Adj", tb_GroupingIYMostRecent_vs_Adj, Color.LemonChiffon)
                            Me.Controls.Add(tb_GroupingIYMostRecent_vs_Adj)
                            tb_GroupingIYMostRecent_vs_Adj.Tag = DataGridView1.Columns("GroupingIYMostRecent_vs_Adj").HeaderText
                            xLocation = tb_GroupingIYMostRecent_vs_Adj.Location
                            If xLocation.X = 0 Then
                                tb_GroupingIYMostRecent_vs_Adj.Visible = False
                            Else
                                tb_GroupingIYMostRecent_vs_Adj.Visible = True
                            End If
                            CalculateSumColumnADividedBySumColumnB("GroupingIYMostRecent_vs_Adj_Dividend", "GroupingIYMostRecent_vs_Adj_Divisor", tb_GroupingIYMostRecent_vs_Adj)
                        End If
                    End If
                End If

                ' Outside the flag test and MistyRose. The per-point target boxes further down
                ' share this colour.
                If Not IsNothing(DataGridView1.Columns("GroupingIYMostRecent_vs_RecentTarget")) Then
                    If DataGridView1.Columns("GroupingIYMostRecent_vs_RecentTarget").Visible Then
                        tb_GroupingIYMostRecent_vs_RecentTarget.Name = "tb_GroupingIYMostRecent_vs_RecentTarget"
                        SetPosition("GroupingIYMostRecent_vs_RecentTarget", tb_GroupingIYMostRecent_vs_RecentTarget, Color.MistyRose)
                        Me.Controls.Add(tb_GroupingIYMostRecent_vs_RecentTarget)
                        tb_GroupingIYMostRecent_vs_RecentTarget.Tag = DataGridView1.Columns("GroupingIYMostRecent_vs_RecentTarget").HeaderText
                        xLocation = tb_GroupingIYMostRecent_vs_RecentTarget.Location
                        If xLocation.X = 0 Then
                            tb_GroupingIYMostRecent_vs_RecentTarget.Visible = False
                        Else
                            tb_GroupingIYMostRecent_vs_RecentTarget.Visible = True
                        End If
                        CalculateSumColumnADividedBySumColumnB("GroupingIYMostRecent_vs_RecentTarget_Dividend", "GroupingIYMostRecent_vs_RecentTarget_Divisor", tb_GroupingIYMostRecent_vs_RecentTarget)
                    End If
                End If

                ' The Above, Below and Equal boxes hold counts, so they are summed and coloured
                ' White.
                If Not IsNothing(DataGridView1.Columns("GroupingIYMostRecentAboveEstGradeNo")) Then
                    ' Nothing here ties the Above, Below and Equal totals to CountofIYEnrol. Each
                    ' is summed on its own from its own column.
                    If DataGridView1.Columns("GroupingIYMostRecentAboveEstGradeNo").Visible Then
                        tb_GroupingIYMostRecentAboveEstGradeNo.Name = "tb_GroupingIYMostRecentAboveEstGradeNo"
                        SetPosition("GroupingIYMostRecentAboveEstGradeNo", tb_GroupingIYMostRecentAboveEstGradeNo, Color.White)
                        Me.Controls.Add(tb_GroupingIYMostRecentAboveEstGradeNo)
                        tb_GroupingIYMostRecentAboveEstGradeNo.Tag = DataGridView1.Columns("GroupingIYMostRecentAboveEstGradeNo").HeaderText
                        xLocation = tb_GroupingIYMostRecentAboveEstGradeNo.Location
                        If xLocation.X = 0 Then
                            tb_GroupingIYMostRecentAboveEstGradeNo.Visible = False
                        Else
                            tb_GroupingIYMostRecentAboveEstGradeNo.Visible = True
                        End If
                        CalculateSum("GroupingIYMostRecentAboveEstGradeNo", tb_GroupingIYMostRecentAboveEstGradeNo)
                    End If
                End If

                ' Below total, White and summed. It has its own existence test, so it can be
                ' filled without the Above or Equal box.
                If Not IsNothing(DataGridView1.Columns("GroupingIYMostRecentBelowEstGradeNo")) Then
                    If DataGridView1.Columns("GroupingIYMostRecentBelowEstGradeNo").Visible Then
                        tb_GroupingIYMostRecentBelowEstGradeNo.Name = "tb_GroupingIYMostRecentBelowEstGradeNo"
                        SetPosition("GroupingIYMostRecentBelowEstGradeNo", tb_GroupingIYMostRecentBelowEstGradeNo, Color.White)
                        Me.Controls.Add(tb_GroupingIYMostRecentBelowEstGradeNo)
                        tb_GroupingIYMostRecentBelowEstGradeNo.Tag = DataGridView1.Columns("GroupingIYMostRecentBelowEstGradeNo").HeaderText
                        xLocation = tb_GroupingIYMostRecentBelowEstGradeNo.Location
                        If xLocation.X = 0 Then
                            tb_GroupingIYMostRecentBelowEstGradeNo.Visible = False
                        Else
                            tb_GroupingIYMostRecentBelowEstGradeNo.Visible = True
                        End If
                        CalculateSum("GroupingIYMostRecentBelowEstGradeNo", tb_GroupingIYMostRecentBelowEstGradeNo)
                    End If
                End If

                ' Equal total, closing the overall Above / Below / Equal trio before the per-point
                ' run begins.
                If Not IsNothing(DataGridView1.Columns("GroupingIYMostRecentEqualEstGradeNo")) Then
                    If DataGridView1.Columns("GroupingIYMostRecentEqualEstGradeNo").Visible Then
                        tb_GroupingIYMostRecentEqualEstGradeNo.Name = "tb_GroupingIYMostRecentEqualEstGradeNo"
                        SetPosition("GroupingIYMostRecentEqualEstGradeNo", tb_GroupingIYMostRecentEqualEstGradeNo, Color.White)
                        Me.Controls.Add(tb_GroupingIYMostRecentEqualEstGradeNo)
                        tb_GroupingIYMostRecentEqualEstGradeNo.Tag = DataGridView1.Columns("GroupingIYMostRecentEqualEstGradeNo").HeaderText
                        xLocation = tb_GroupingIYMostRecentEqualEstGradeNo.Location
                        If xLocation.X = 0 Then
                            tb_GroupingIYMostRecentEqualEstGradeNo.Visible = False
                        Else
                            tb_GroupingIYMostRecentEqualEstGradeNo.Visible = True
                        End If
                        CalculateSum("GroupingIYMostRecentEqualEstGradeNo", tb_GroupingIYMostRecentEqualEstGradeNo)
                    End If
                End If

                ' From here the pattern repeats for points 1 to 12: a summed enrolment count, a
                ' points ratio, a vs-target ratio, then the summed Above, Below and Equal counts.
                If Not IsNothing(DataGridView1.Columns("CountofIYEnrolPoint1")) Then
                    ' Opens the run for point 1 with a LightCyan summed count. The same six stems
                    ' then follow for each point: CountofIYEnrolPoint, GroupingPointPoints,
                    ' GroupingPoint_vs_RecentTarget and the three GroupingIYPoint EstGradeNo
                    ' counts.
                    If DataGridView1.Columns("CountofIYEnrolPoint1").Visible Then
                        tb_CountofIYEnrolPoint1.Name = "tb_CountofIYEnrolPoint1"
                        SetPosition("CountofIYEnrolPoint1", tb_CountofIYEnrolPoint1, Color.LightCyan)
                        Me.Controls.Add(tb_CountofIYEnrolPoint1)
                        tb_CountofIYEnrolPoint1.Tag = DataGridView1.Columns("CountofIYEnrolPoint1").HeaderText
                        xLocation = tb_CountofIYEnrolPoint1.Location
                        If xLocation.X = 0 Then
                            tb_CountofIYEnrolPoint1.Visible = False
                        Else
                            tb_CountofIYEnrolPoint1.Visible = True
                        End If
                        CalculateSum("CountofIYEnrolPoint1", tb_CountofIYEnrolPoint1)
                    End If
                End If

                ' For point 1 the ratio call reads GroupingPoint1Points_Dividend and
                ' GroupingPoint1Points_Divisor. The stem has no underscore before Points, unlike
                ' the Point1_Points column of the other form.
                If Not IsNothing(DataGridView1.Columns("GroupingPoint1Points")) Then
                    If DataGridView1.Columns("GroupingPoint1Points").Visible Then
                        tb_GroupingPoint1Points.Name = "tb_GroupingPoint1Points"
                        SetPosition("GroupingPoint1Points", tb_GroupingPoint1Points, Color.LavenderBlush)
                        Me.Controls.Add(tb_GroupingPoint1Points)
                        tb_GroupingPoint1Points.Tag = DataGridView1.Columns("GroupingPoint1Points").HeaderText
                        xLocation = tb_GroupingPoint1Points.Location
                        If xLocation.X = 0 Then
                            tb_GroupingPoint1Points.Visible = False
                        Else
                            tb_GroupingPoint1Points.Visible = True
                        End If
                        CalculateSumColumnADividedBySumColumnB("GroupingPoint1Points_Dividend", "GroupingPoint1Points_Divisor", tb_GroupingPoint1Points)
                    End If
                End If

                ' MistyRose, the colour of the overall GroupingIYMostRecent_vs_RecentTarget box,
                ' so the overall and per-point target comparisons match in colour.
                If Not IsNothing(DataGridView1.Columns("GroupingPoint1_vs_RecentTarget")) Then
                    If DataGridView1.Columns("GroupingPoint1_vs_RecentTarget").Visible Then
                        tb_GroupingPoint1_vs_RecentTarget.Name = "tb_GroupingPoint1_vs_RecentTarget"
                        SetPosition("GroupingPoint1_vs_RecentTarget", tb_GroupingPoint1_vs_RecentTarget, Color.MistyRose)
                        Me.Controls.Add(tb_GroupingPoint1_vs_RecentTarget)
                        tb_GroupingPoint1_vs_RecentTarget.Tag = DataGridView1.Columns("GroupingPoint1_vs_RecentTarget").HeaderText
                        xLocation = tb_GroupingPoint1_vs_RecentTarget.Location
                        If xLocation.X = 0 Then
                            tb_GroupingPoint1_vs_RecentTarget.Visible = False
                        Else
                            tb_GroupingPoint1_vs_RecentTarget.Visible = True
                        End If
                        CalculateSumColumnADividedBySumColumnB("GroupingPoint1_vs_RecentTarget_Dividend", "GroupingPoint1_vs_RecentTarget_Divisor", tb_GroupingPoint1_vs_RecentTarget)
                    End If
                End If

                ' The count names insert IY, as in GroupingIYPoint1AboveEstGradeNo, while the
                ' points box above is GroupingPoint1Points without it. The stems of one point do
                ' not all follow a single pattern.
                If Not IsNothing(DataGridView1.Columns("GroupingIYPoint1AboveEstGradeNo")) Then
                    If DataGridView1.Columns("GroupingIYPoint1AboveEstGradeNo").Visible Then
                        tb_GroupingIYPoint1AboveEstGradeNo.Name = "tb_GroupingIYPoint1AboveEstGradeNo"
                        SetPosition("GroupingIYPoint1AboveEstGradeNo", tb_GroupingIYPoint1AboveEstGradeNo, Color.White)
                        Me.Controls.Add(tb_GroupingIYPoint1AboveEstGradeNo)
                        tb_GroupingIYPoint1AboveEstGradeNo.Tag = DataGridView1.Columns("GroupingIYPoint1AboveEstGradeNo").HeaderText
                        xLocation = tb_GroupingIYPoint1AboveEstGradeNo.Location
                        If xLocation.X = 0 Then
                            tb_GroupingIYPoint1AboveEstGradeNo.Visible = False
                        Else
                            tb_GroupingIYPoint1AboveEstGradeNo.Visible = True
                        End If
                        CalculateSum("GroupingIYPoint1AboveEstGradeNo", tb_GroupingIYPoint1AboveEstGradeNo)
                    End If
                End If

                ' Below total for point 1, White and summed like its Above and Equal neighbours.
                If Not IsNothing(DataGridView1.Columns("GroupingIYPoint1BelowEstGradeNo")) Then
                    If DataGridView1.Columns("GroupingIYPoint1BelowEstGradeNo").Visible Then
                        tb_GroupingIYPoint1BelowEstGradeNo.Name = "tb_GroupingIYPoint1BelowEstGradeNo"
                        SetPosition("GroupingIYPoint1BelowEstGradeNo", tb_GroupingIYPoint1BelowEstGradeNo, Color.White)
                        Me.Controls.Add(tb_GroupingIYPoint1BelowEstGradeNo)
                        tb_GroupingIYPoint1BelowEstGradeNo.Tag = DataGridView1.Columns("GroupingIYPoint1BelowEstGradeNo").HeaderText
                        xLocation = tb_GroupingIYPoint1BelowEstGradeNo.Location
                        If xLocation.X = 0 Then
                            tb_GroupingIYPoint1BelowEstGradeNo.Visible = False
                        Else
                            tb_GroupingIYPoint1BelowEstGradeNo.Visible = True
                        End If
                        CalculateSum("GroupingIYPoint1BelowEstGradeNo", tb_GroupingIYPoint1BelowEstGradeNo)
                    End If
                End If

                ' Equal total for point 1, the last of point 1's six blocks.
                If Not IsNothing(DataGridView1.Columns("GroupingIYPoint1EqualEstGradeNo")) Then
                    If DataGridView1.Columns("GroupingIYPoint1EqualEstGradeNo").Visible Then
                        tb_GroupingIYPoint1EqualEstGradeNo.Name = "tb_GroupingIYPoint1EqualEstGradeNo"
                        SetPosition("GroupingIYPoint1EqualEstGradeNo", tb_GroupingIYPoint1EqualEstGradeNo, Color.White)
                        Me.Controls.Add(tb_GroupingIYPoint1EqualEstGradeNo)
                        tb_GroupingIYPoint1EqualEstGradeNo.Tag = DataGridView1.Columns("GroupingIYPoint1EqualEstGradeNo").HeaderText
                        xLocation = tb_GroupingIYPoint1EqualEstGradeNo.Location
                        If xLocation.X = 0 Then
                            tb_GroupingIYPoint1EqualEstGradeNo.Visible = False
                        Else
                            tb_GroupingIYPoint1EqualEstGradeNo.Visible = True
                        End If
                        CalculateSum("GroupingIYPoint1EqualEstGradeNo", tb_GroupingIYPoint1EqualEstGradeNo)
                    End If
                End If

                ' Point 2 begins. Each block has its own existence test, so a grid with point 2
                ' columns but none for point 1 fills only the point 2 boxes.
                If Not IsNothing(DataGridView1.Columns("CountofIYEnrolPoint2")) Then
                    If DataGridView1.Columns("CountofIYEnrolPoint2").Visible Then
                        tb_CountofIYEnrolPoint2.Name = "tb_CountofIYEnrolPoint2"
                        SetPosition("CountofIYEnrolPoint2", tb_CountofIYEnrolPoint2, Color.LightCyan)
                        Me.Controls.Add(tb_CountofIYEnrolPoint2)
                        tb_CountofIYEnrolPoint2.Tag = DataGridView1.Columns("CountofIYEnrolPoint2").HeaderText
                        xLocation = tb_CountofIYEnrolPoint2.Location
                        If xLocation.X = 0 Then
                            tb_CountofIYEnrolPoint2.Visible = False
                        Else
                            tb_CountofIYEnrolPoint2.Visible = True
                        End If
                        CalculateSum("CountofIYEnrolPoint2", tb_CountofIYEnrolPoint2)
                    End If
                End If

                ' Reads GroupingPoint2Points_Dividend and _Divisor. Only the display column
                ' GroupingPoint2Points is checked before the call.
                If Not IsNothing(DataGridView1.Columns("GroupingPoint2Points")) Then
                    If DataGridView1.Columns("GroupingPoint2Points").Visible Then
                        tb_GroupingPoint2Points.Name = "tb_GroupingPoint2Points"
                        SetPosition("GroupingPoint2Points", tb_GroupingPoint2Points, Color.LavenderBlush)
                        Me.Controls.Add(tb_GroupingPoint2Points)
                        tb_GroupingPoint2Points.Tag = DataGridView1.Columns("GroupingPoint2Points").HeaderText
                        xLocation = tb_GroupingPoint2Points.Location
                        If xLocation.X = 0 Then
                            tb_GroupingPoint2Points.Visible = False
                        Else
                            tb_GroupingPoint2Points.Visible = True
                        End If
                        CalculateSumColumnADividedBySumColumnB("GroupingPoint2Points_Dividend", "GroupingPoint2Points_Divisor", tb_GroupingPoint2Points)
                    End If
                End If

                ' Target comparison for point 2. It reads GroupingPoint2_vs_RecentTarget_Dividend
                ' over _Divisor in MistyRose.
                If Not IsNothing(DataGridView1.Columns("GroupingPoint2_vs_RecentTarget")) Then
                    If DataGridView1.Columns("GroupingPoint2_vs_RecentTarget").Visible Then
                        tb_GroupingPoint2_vs_RecentTarget.Name = "tb_GroupingPoint2_vs_RecentTarget"
                        SetPosition("GroupingPoint2_vs_RecentTarget", tb_GroupingPoint2_vs_RecentTarget, Color.MistyRose)
                        Me.Controls.Add(tb_GroupingPoint2_vs_RecentTarget)
                        tb_GroupingPoint2_vs_RecentTarget.Tag = DataGridView1.Columns("GroupingPoint2_vs_RecentTarget").HeaderText
                        xLocation = tb_GroupingPoint2_vs_RecentTarget.Location
                        If xLocation.X = 0 Then
                            tb_GroupingPoint2_vs_RecentTarget.Visible = False
                        Else
                            tb_GroupingPoint2_vs_RecentTarget.Visible = True
                        End If
                        CalculateSumColumnADividedBySumColumnB("GroupingPoint2_vs_RecentTarget_Dividend", "GroupingPoint2_vs_RecentTarget_Divisor", tb_GroupingPoint2_vs_RecentTarget)
                    End If
                End If

                ' None of the per-point blocks is gated by mShowOrigAdj, so the Above total for
                ' point 2 is filled in both modes.
                If Not IsNothing(DataGridView1.Columns("GroupingIYPoint2AboveEstGradeNo")) Then
                    If DataGridView1.Columns("GroupingIYPoint2AboveEstGradeNo").Visible Then
                        tb_GroupingIYPoint2AboveEstGradeNo.Name = "tb_GroupingIYPoint2AboveEstGradeNo"
                        SetPosition("GroupingIYPoint2AboveEstGradeNo", tb_GroupingIYPoint2AboveEstGradeNo, Color.White)
                        Me.Controls.Add(tb_GroupingIYPoint2AboveEstGradeNo)
                        tb_GroupingIYPoint2AboveEstGradeNo.Tag = DataGridView1.Columns("GroupingIYPoint2AboveEstGradeNo").HeaderText
                        xLocation = tb_GroupingIYPoint2AboveEstGradeNo.Location
                        If xLocation.X = 0 Then
                            tb_GroupingIYPoint2AboveEstGradeNo.Visible = False
                        Else
                            tb_GroupingIYPoint2AboveEstGradeNo.Visible = True
                        End If
                        CalculateSum("GroupingIYPoint2AboveEstGradeNo", tb_GroupingIYPoint2AboveEstGradeNo)
                    End If
                End If

                ' Below total for point 2, placed against GroupingIYPoint2BelowEstGradeNo and
                ' summed from that same column.
                If Not IsNothing(DataGridView1.Columns("GroupingIYPoint2BelowEstGradeNo")) Then
                    If DataGridView1.Columns("GroupingIYPoint2BelowEstGradeNo").Visible Then
                        tb_GroupingIYPoint2BelowEstGradeNo.Name = "tb_GroupingIYPoint2BelowEstGradeNo"
                        SetPosition("GroupingIYPoint2BelowEstGradeNo", tb_GroupingIYPoint2BelowEstGradeNo, Color.White)
                        Me.Controls.Add(tb_GroupingIYPoint2BelowEstGradeNo)
                        tb_GroupingIYPoint2BelowEstGradeNo.Tag = DataGridView1.Columns("GroupingIYPoint2BelowEstGradeNo").HeaderText
                        xLocation = tb_GroupingIYPoint2BelowEstGradeNo.Location
                        If xLocation.X = 0 Then
                            tb_GroupingIYPoint2BelowEstGradeNo.Visible = False
                        Else
                            tb_GroupingIYPoint2BelowEstGradeNo.Visible = True
                        End If
                        CalculateSum("GroupingIYPoint2BelowEstGradeNo", tb_GroupingIYPoint2BelowEstGradeNo)
                    End If
                End If

                ' Equal total for point 2. The display column and the summed column are one and
                ' the same here, as for every count box in this run.
                If Not IsNothing(DataGridView1.Columns("GroupingIYPoint2EqualEstGradeNo")) Then
                    If DataGridView1.Columns("GroupingIYPoint2EqualEstGradeNo").Visible Then
                        tb_GroupingIYPoint2EqualEstGradeNo.Name = "tb_GroupingIYPoint2EqualEstGradeNo"
                        SetPosition("GroupingIYPoint2EqualEstGradeNo", tb_GroupingIYPoint2EqualEstGradeNo, Color.White)
                        Me.Controls.Add(tb_GroupingIYPoint2EqualEstGradeNo)
                        tb_GroupingIYPoint2EqualEstGradeNo.Tag = DataGridView1.Columns("GroupingIYPoint2EqualEstGradeNo").HeaderText
                        xLocation = tb_GroupingIYPoint2EqualEstGradeNo.Location
                        If xLocation.X = 0 Then
                            tb_GroupingIYPoint2EqualEstGradeNo.Visible = False
                        Else
                            tb_GroupingIYPoint2EqualEstGradeNo.Visible = True
                        End If
                        CalculateSum("GroupingIYPoint2EqualEstGradeNo", tb_GroupingIYPoint2EqualEstGradeNo)
                    End If
                End If

                ' Point 3 count, LightCyan and summed. Like every box in this form, it is added to
                ' Me.Controls before its Tag and visibility are set.
                If Not IsNothing(DataGridView1.Columns("CountofIYEnrolPoint3")) Then
                    If DataGridView1.Columns("CountofIYEnrolPoint3").Visible Then
                        tb_CountofIYEnrolPoint3.Name = "tb_CountofIYEnrolPoint3"
                        SetPosition("CountofIYEnrolPoint3", tb_CountofIYEnrolPoint3, Color.LightCyan)
                        Me.Controls.Add(tb_CountofIYEnrolPoint3)
                        tb_CountofIYEnrolPoint3.Tag = DataGridView1.Columns("CountofIYEnrolPoint3").HeaderText
                        xLocation = tb_CountofIYEnrolPoint3.Location
                        If xLocation.X = 0 Then
                            tb_CountofIYEnrolPoint3.Visible = False
                        Else
                            tb_CountofIYEnrolPoint3.Visible = True
                        End If
                        CalculateSum("CountofIYEnrolPoint3", tb_CountofIYEnrolPoint3)
                    End If

                End If

                ' Reads GroupingPoint3Points_Dividend and GroupingPoint3Points_Divisor in
                ' LavenderBlush, the same colour as the Point3_Points box of the other form.
                If Not IsNothing(DataGridView1.Columns("GroupingPoint3Points")) Then
                    If DataGridView1.Columns("GroupingPoint3Points").Visible Then
                        tb_GroupingPoint3Points.Name = "tb_GroupingPoint3Points"
                        SetPosition("GroupingPoint3Points", tb_GroupingPoint3Points, Color.LavenderBlush)
                        Me.Controls.Add(tb_GroupingPoint3Points)
                        tb_GroupingPoint3Points.Tag = DataGridView1.Columns("GroupingPoint3Points").HeaderText
                        xLocation = tb_GroupingPoint3Points.Location
                        If xLocation.X = 0 Then
                            tb_GroupingPoint3Points.Visible = False
                        Else
                            tb_GroupingPoint3Points.Visible = True
                        End If
                        CalculateSumColumnADividedBySumColumnB("GroupingPoint3Points_Dividend", "GroupingPoint3Points_Divisor", tb_GroupingPoint3Points)
                    End If
                End If

                ' Point 3 target comparison, fed from its own _Dividend / _Divisor pair. The
                ' Est_Act_VAAnalysis form fills Point3_vs_MostRecent instead.
                If Not IsNothing(DataGridView1.Columns("GroupingPoint3_vs_RecentTarget")) Then
                    If DataGridView1.Columns("GroupingPoint3_vs_RecentTarget").Visible Then
                        tb_GroupingPoint3_vs_RecentTarget.Name = "tb_GroupingPoint3_vs_RecentTarget"
                        SetPosition("GroupingPoint3_vs_RecentTarget", tb_GroupingPoint3_vs_RecentTarget, Color.MistyRose)
                        Me.Controls.Add(tb_GroupingPoint3_vs_RecentTarget)
                        tb_GroupingPoint3_vs_RecentTarget.Tag = DataGridView1.Columns("GroupingPoint3_vs_RecentTarget").HeaderText
                        xLocation = tb_GroupingPoint3_vs_RecentTarget.Location
                        If xLocation.X = 0 Then
                            tb_GroupingPoint3_vs_RecentTarget.Visible = False
                        Else
                            tb_GroupingPoint3_vs_RecentTarget.Visible = True
                        End If
                        CalculateSumColumnADividedBySumColumnB("GroupingPoint3_vs_RecentTarget_Dividend", "GroupingPoint3_vs_RecentTarget_Divisor", tb_GroupingPoint3_vs_RecentTarget)
                    End If
                End If

                ' Above total for point 3. White is also the year-box colour when mShowOrigAdj is
                ' on, so in that mode both kinds of box share it.
                If Not IsNothing(DataGridView1.Columns("GroupingIYPoint3AboveEstGradeNo")) Then
                    If DataGridView1.Columns("GroupingIYPoint3AboveEstGradeNo").Visible Then
                        tb_GroupingIYPoint3AboveEstGradeNo.Name = "tb_GroupingIYPoint3AboveEstGradeNo"
                        SetPosition("GroupingIYPoint3AboveEstGradeNo", tb_GroupingIYPoint3AboveEstGradeNo, Color.White)
                        Me.Controls.Add(tb_GroupingIYPoint3AboveEstGradeNo)
                        tb_GroupingIYPoint3AboveEstGradeNo.Tag = DataGridView1.Columns("GroupingIYPoint3AboveEstGradeNo").HeaderText
                        xLocation = tb_GroupingIYPoint3AboveEstGradeNo.Location
                        If xLocation.X = 0 Then
                            tb_GroupingIYPoint3AboveEstGradeNo.Visible = False
                        Else
                            tb_GroupingIYPoint3AboveEstGradeNo.Visible = True
                        End If
                        CalculateSum("GroupingIYPoint3AboveEstGradeNo", tb_GroupingIYPoint3AboveEstGradeNo)
                    End If
                End If

                ' Below total for point 3. When its column is hidden the box is skipped and keeps
                ' the text of an earlier pass.
                If Not IsNothing(DataGridView1.Columns("GroupingIYPoint3BelowEstGradeNo")) Then
                    If DataGridView1.Columns("GroupingIYPoint3BelowEstGradeNo").Visible Then
                        tb_GroupingIYPoint3BelowEstGradeNo.Name = "tb_GroupingIYPoint3BelowEstGradeNo"
                        SetPosition("GroupingIYPoint3BelowEstGradeNo", tb_GroupingIYPoint3BelowEstGradeNo, Color.White)
                        Me.Controls.Add(tb_GroupingIYPoint3BelowEstGradeNo)
                        tb_GroupingIYPoint3BelowEstGradeNo.Tag = DataGridView1.Columns("GroupingIYPoint3BelowEstGradeNo").HeaderText
                        xLocation = tb_GroupingIYPoint3BelowEstGradeNo.Location
                        If xLocation.X = 0 Then
                            tb_GroupingIYPoint3BelowEstGradeNo.Visible = False
                        Else
                            tb_GroupingIYPoint3BelowEstGradeNo.Visible = True
                        End If
                        CalculateSum("GroupingIYPoint3BelowEstGradeNo", tb_GroupingIYPoint3BelowEstGradeNo)
                    End If
                End If

                ' Equal total for point 3, closing that point's group.
                If Not IsNothing(DataGridView1.Columns("GroupingIYPoint3EqualEstGradeNo")) Then
                    If DataGridView1.Columns("GroupingIYPoint3EqualEstGradeNo").Visible Then
                        tb_GroupingIYPoint3EqualEstGradeNo.Name = "tb_GroupingIYPoint3EqualEstGradeNo"
                        SetPosition("GroupingIYPoint3EqualEstGradeNo", tb_GroupingIYPoint3EqualEstGradeNo, Color.White)
                        Me.Controls.Add(tb_GroupingIYPoint3EqualEstGradeNo)
                        tb_GroupingIYPoint3EqualEstGradeNo.Tag = DataGridView1.Columns("GroupingIYPoint3EqualEstGradeNo").HeaderText
                        xLocation = tb_GroupingIYPoint3EqualEstGradeNo.Location
                        If xLocation.X = 0 Then
                            tb_GroupingIYPoint3EqualEstGradeNo.Visible = False
                        Else
                            tb_GroupingIYPoint3EqualEstGradeNo.Visible = True
                        End If
                        CalculateSum("GroupingIYPoint3EqualEstGradeNo", tb_GroupingIYPoint3EqualEstGradeNo)
                    End If
                End If

                ' Point 4 count, summed in LightCyan from CountofIYEnrolPoint4.
                If Not IsNothing(DataGridView1.Columns("CountofIYEnrolPoint4")) Then
                    If DataGridView1.Columns("CountofIYEnrolPoint4").Visible Then
                        tb_CountofIYEnrolPoint4.Name = "tb_CountofIYEnrolPoint4"
                        SetPosition("CountofIYEnrolPoint4", tb_CountofIYEnrolPoint4, Color.LightCyan)
                        Me.Controls.Add(tb_CountofIYEnrolPoint4)
                        tb_CountofIYEnrolPoint4.Tag = DataGridView1.Columns("CountofIYEnrolPoint4").HeaderText
                        xLocation = tb_CountofIYEnrolPoint4.Location
                        If xLocation.X = 0 Then
                            tb_CountofIYEnrolPoint4.Visible = False
                        Else
                            tb_CountofIYEnrolPoint4.Visible = True
                        End If
                        CalculateSum("CountofIYEnrolPoint4", tb_CountofIYEnrolPoint4)
                    End If
                End If

                ' Reads GroupingPoint4Points_Dividend over _Divisor. Placement uses
                ' GroupingPoint4Points, so the box follows the display column, not its source
                ' columns.
                If Not IsNothing(DataGridView1.Columns("GroupingPoint4Points")) Then
                    If DataGridView1.Columns("GroupingPoint4Points").Visible Then
                        tb_GroupingPoint4Points.Name = "tb_GroupingPoint4Points"
                        SetPosition("GroupingPoint4Points", tb_GroupingPoint4Points, Color.LavenderBlush)
                        Me.Controls.Add(tb_GroupingPoint4Points)
                        tb_GroupingPoint4Points.Tag = DataGridView1.Columns("GroupingPoint4Points").HeaderText
                        xLocation = tb_GroupingPoint4Points.Location
                        If xLocation.X = 0 Then
                            tb_GroupingPoint4Points.Visible = False
                        Else
                            tb_GroupingPoint4Points.Visible = True
                        End If
                        CalculateSumColumnADividedBySumColumnB("GroupingPoint4Points_Dividend", "GroupingPoint4Points_Divisor", tb_GroupingPoint4Points)
                    End If
                End If

                ' Point 4 target comparison, from GroupingPoint4_vs_RecentTarget_Dividend and
                ' _Divisor.
                If Not IsNothing(DataGridView1.Columns("GroupingPoint4_vs_RecentTarget")) Then
                    If DataGridView1.Columns("GroupingPoint4_vs_RecentTarget").Visible Then
                        tb_GroupingPoint4_vs_RecentTarget.Name = "tb_GroupingPoint4_vs_RecentTarget"
                        SetPosition("GroupingPoint4_vs_RecentTarget", tb_GroupingPoint4_vs_RecentTarget, Color.MistyRose)
                        Me.Controls.Add(tb_GroupingPoint4_vs_RecentTarget)
                        tb_GroupingPoint4_vs_RecentTarget.Tag = DataGridView1.Columns("GroupingPoint4_vs_RecentTarget").HeaderText
                        xLocation = tb_GroupingPoint4_vs_RecentTarget.Location
                        If xLocation.X = 0 Then
                            tb_GroupingPoint4_vs_RecentTarget.Visible = False
                        Else
                            tb_GroupingPoint4_vs_RecentTarget.Visible = True
                        End If
                        CalculateSumColumnADividedBySumColumnB("GroupingPoint4_vs_RecentTarget_Dividend", "GroupingPoint4_vs_RecentTarget_Divisor", tb_GroupingPoint4_vs_RecentTarget)
                    End If
                End If

                ' Above total for point 4. It sits outside any flag test, as the overall Above box
                ' does.
                If Not IsNothing(DataGridView1.Columns("GroupingIYPoint4AboveEstGradeNo")) Then
                    If DataGridView1.Columns("GroupingIYPoint4AboveEstGradeNo").Visible Then
                        tb_GroupingIYPoint4AboveEstGradeNo.Name = "tb_GroupingIYPoint4AboveEstGradeNo"
                        SetPosition("GroupingIYPoint4AboveEstGradeNo", tb_GroupingIYPoint4AboveEstGradeNo, Color.White)
                        Me.Controls.Add(tb_GroupingIYPoint4AboveEstGradeNo)
                        tb_GroupingIYPoint4AboveEstGradeNo.Tag = DataGridView1.Columns("GroupingIYPoint4AboveEstGradeNo").HeaderText
                        xLocation = tb_GroupingIYPoint4AboveEstGradeNo.Location
                        If xLocation.X = 0 Then
                            tb_GroupingIYPoint4AboveEstGradeNo.Visible = False
                        Else
                            tb_GroupingIYPoint4AboveEstGradeNo.Visible = True
                        End If
                        CalculateSum("GroupingIYPoint4AboveEstGradeNo", tb_GroupingIYPoint4AboveEstGradeNo)
                    End If
                End If

                ' Below total for point 4, White and summed.
                If Not IsNothing(DataGridView1.Columns("GroupingIYPoint4BelowEstGradeNo")) Then
                    If DataGridView1.Columns("GroupingIYPoint4BelowEstGradeNo").Visible Then
                        tb_GroupingIYPoint4BelowEstGradeNo.Name = "tb_GroupingIYPoint4BelowEstGradeNo"
                        SetPosition("GroupingIYPoint4BelowEstGradeNo", tb_GroupingIYPoint4BelowEstGradeNo, Color.White)
                        Me.Controls.Add(tb_GroupingIYPoint4BelowEstGradeNo)
                        tb_GroupingIYPoint4BelowEstGradeNo.Tag = DataGridView1.Columns("GroupingIYPoint4BelowEstGradeNo").HeaderText
                        xLocation = tb_GroupingIYPoint4BelowEstGradeNo.Location
                        If xLocation.X = 0 Then
                            tb_GroupingIYPoint4BelowEstGradeNo.Visible = False
                        Else
                            tb_GroupingIYPoint4BelowEstGradeNo.Visible = True
                        End If
                        CalculateSum("GroupingIYPoint4BelowEstGradeNo", tb_GroupingIYPoint4BelowEstGradeNo)
                    End If
                End If

                ' Equal total for point 4. The group for point 5 starts after it.
                If Not IsNothing(DataGridView1.Columns("GroupingIYPoint4EqualEstGradeNo")) Then
                    If DataGridView1.Columns("GroupingIYPoint4EqualEstGradeNo").Visible Then
                        tb_GroupingIYPoint4EqualEstGradeNo.Name = "tb_GroupingIYPoint4EqualEstGradeNo"
                        SetPosition("GroupingIYPoint4EqualEstGradeNo", tb_GroupingIYPoint4EqualEstGradeNo, Color.White)
                        Me.Controls.Add(tb_GroupingIYPoint4EqualEstGradeNo)
                        tb_GroupingIYPoint4EqualEstGradeNo.Tag = DataGridView1.Columns("GroupingIYPoint4EqualEstGradeNo").HeaderText
                        xLocation = tb_GroupingIYPoint4EqualEstGradeNo.Location
                        If xLocation.X = 0 Then
                            tb_GroupingIYPoint4EqualEstGradeNo.Visible = False
                        Else
                            tb_GroupingIYPoint4EqualEstGradeNo.Visible = True
                        End If
                        CalculateSum("GroupingIYPoint4EqualEstGradeNo", tb_GroupingIYPoint4EqualEstGradeNo)
                    End If
                End If

                ' Point 5 count. In this form the per-point run goes on past point 4, while the
                ' other form's Orig / Adj comparisons stop there.
                If Not IsNothing(DataGridView1.Columns("CountofIYEnrolPoint5")) Then
                    If DataGridView1.Columns("CountofIYEnrolPoint5").Visible Then
                        tb_CountofIYEnrolPoint5.Name = "tb_CountofIYEnrolPoint5"
                        SetPosition("CountofIYEnrolPoint5", tb_CountofIYEnrolPoint5, Color.LightCyan)
                        Me.Controls.Add(tb_CountofIYEnrolPoint5)
                        tb_CountofIYEnrolPoint5.Tag = DataGridView1.Columns("CountofIYEnrolPoint5").HeaderText
                        xLocation = tb_CountofIYEnrolPoint5.Location
                        If xLocation.X = 0 Then
                            tb_CountofIYEnrolPoint5.Visible = False
                        Else
                            tb_CountofIYEnrolPoint5.Visible = True
                        End If
                        CalculateSum("CountofIYEnrolPoint5", tb_CountofIYEnrolPoint5)
                    End If
                End If

                ' Reads GroupingPoint5Points_Dividend and _Divisor. No row average is taken for
                ' this box.
                If Not IsNothing(DataGridView1.Columns("GroupingPoint5Points")) Then
                    If DataGridView1.Columns("GroupingPoint5Points").Visible Then
                        tb_GroupingPoint5Points.Name = "tb_GroupingPoint5Points"
                        SetPosition("GroupingPoint5Points", tb_GroupingPoint5Points, Color.LavenderBlush)
                        Me.Controls.Add(tb_GroupingPoint5Points)
                        tb_GroupingPoint5Points.Tag = DataGridView1.Columns("GroupingPoint5Points").HeaderText
                        xLocation = tb_GroupingPoint5Points.Location
                        If xLocation.X = 0 Then
                            tb_GroupingPoint5Points.Visible = False
                        Else
                            tb_GroupingPoint5Points.Visible = True
                        End If
                        CalculateSumColumnADividedBySumColumnB("GroupingPoint5Points_Dividend", "GroupingPoint5Points_Divisor", tb_GroupingPoint5Points)
                    End If
                End If

                ' Point 5 target comparison in MistyRose, one ratio call on its own pair.
                If Not IsNothing(DataGridView1.Columns("GroupingPoint5_vs_RecentTarget")) Then
                    If DataGridView1.Columns("GroupingPoint5_vs_RecentTarget").Visible Then
                        tb_GroupingPoint5_vs_RecentTarget.Name = "tb_GroupingPoint5_vs_RecentTarget"
                        SetPosition("GroupingPoint5_vs_RecentTarget", tb_GroupingPoint5_vs_RecentTarget, Color.MistyRose)
                        Me.Controls.Add(tb_GroupingPoint5_vs_RecentTarget)
                        tb_GroupingPoint5_vs_RecentTarget.Tag = DataGridView1.Columns("GroupingPoint5_vs_RecentTarget").HeaderText
                        xLocation = tb_GroupingPoint5_vs_RecentTarget.Location
                        If xLocation.X = 0 Then
                            tb_GroupingPoint5_vs_RecentTarget.Visible = False
                        Else
                            tb_GroupingPoint5_vs_RecentTarget.Visible = True
                        End If
                        CalculateSumColumnADividedBySumColumnB("GroupingPoint5_vs_RecentTarget_Dividend", "GroupingPoint5_vs_RecentTarget_Divisor", tb_GroupingPoint5_vs_RecentTarget)
                    End If
                End If

                ' Above total for point 5, summed from GroupingIYPoint5AboveEstGradeNo.
                If Not IsNothing(DataGridView1.Columns("GroupingIYPoint5AboveEstGradeNo")) Then
                    If DataGridView1.Columns("GroupingIYPoint5AboveEstGradeNo").Visible Then
                        tb_GroupingIYPoint5AboveEstGradeNo.Name = "tb_GroupingIYPoint5AboveEstGradeNo"
                        SetPosition("GroupingIYPoint5AboveEstGradeNo", tb_GroupingIYPoint5AboveEstGradeNo, Color.White)
                        Me.Controls.Add(tb_GroupingIYPoint5AboveEstGradeNo)
                        tb_GroupingIYPoint5AboveEstGradeNo.Tag = DataGridView1.Columns("GroupingIYPoint5AboveEstGradeNo").HeaderText
                        xLocation = tb_GroupingIYPoint5AboveEstGradeNo.Location
                        If xLocation.X = 0 Then
                            tb_GroupingIYPoint5AboveEstGradeNo.Visible = False
                        Else
                            tb_GroupingIYPoint5AboveEstGradeNo.Visible = True
                        End If
                        CalculateSum("GroupingIYPoint5AboveEstGradeNo", tb_GroupingIYPoint5AboveEstGradeNo)
                    End If
                End If

                ' Below total for point 5. Its existence test runs apart from the Above test, so
                ' either can be filled alone.
                If Not IsNothing(DataGridView1.Columns("GroupingIYPoint5BelowEstGradeNo")) Then
                    If DataGridView1.Columns("GroupingIYPoint5BelowEstGradeNo").Visible Then
                        tb_GroupingIYPoint5BelowEstGradeNo.Name = "tb_GroupingIYPoint5BelowEstGradeNo"
                        SetPosition("GroupingIYPoint5BelowEstGradeNo", tb_GroupingIYPoint5BelowEstGradeNo, Color.White)
                        Me.Controls.Add(tb_GroupingIYPoint5BelowEstGradeNo)
                        tb_GroupingIYPoint5BelowEstGradeNo.Tag = DataGridView1.Columns("GroupingIYPoint5BelowEstGradeNo").HeaderText
                        xLocation = tb_GroupingIYPoint5BelowEstGradeNo.Location
                        If xLocation.X = 0 Then
                            tb_GroupingIYPoint5BelowEstGradeNo.Visible = False
                        Else
                            tb_GroupingIYPoint5BelowEstGradeNo.Visible = True
                        End If
                        CalculateSum("GroupingIYPoint5BelowEstGradeNo", tb_GroupingIYPoint5BelowEstGradeNo)
                    End If
                End If

                ' Equal total for point 5, the last block of that point.
                If Not IsNothing(DataGridView1.Columns("GroupingIYPoint5EqualEstGradeNo")) Then
                    If DataGridView1.Columns("GroupingIYPoint5EqualEstGradeNo").Visible Then
                        tb_GroupingIYPoint5EqualEstGradeNo.Name = "tb_GroupingIYPoint5EqualEstGradeNo"
                        SetPosition("GroupingIYPoint5EqualEstGradeNo", tb_GroupingIYPoint5EqualEstGradeNo, Color.White)
                        Me.Controls.Add(tb_GroupingIYPoint5EqualEstGradeNo)
                        tb_GroupingIYPoint5EqualEstGradeNo.Tag = DataGridView1.Columns("GroupingIYPoint5EqualEstGradeNo").HeaderText
                        xLocation = tb_GroupingIYPoint5EqualEstGradeNo.Location
                        If xLocation.X = 0 Then
                            tb_GroupingIYPoint5EqualEstGradeNo.Visible = False
                        Else
                            tb_GroupingIYPoint5EqualEstGradeNo.Visible = True
                        End If
                        CalculateSum("GroupingIYPoint5EqualEstGradeNo", tb_GroupingIYPoint5EqualEstGradeNo)
                    End If
                End If

                ' Point 6 count. The order of points here only decides the order SetPosition is
                ' called in.
                If Not IsNothing(DataGridView1.Columns("CountofIYEnrolPoint6")) Then
                    If DataGridView1.Columns("CountofIYEnrolPoint6").Visible Then
                        tb_CountofIYEnrolPoint6.Name = "tb_CountofIYEnrolPoint6"
                        SetPosition("CountofIYEnrolPoint6", tb_CountofIYEnrolPoint6, Color.LightCyan)
                        Me.Controls.Add(tb_CountofIYEnrolPoint6)
                        tb_CountofIYEnrolPoint6.Tag = DataGridView1.Columns("CountofIYEnrolPoint6").HeaderText
                        xLocation = tb_CountofIYEnrolPoint6.Location
                        If xLocation.X = 0 Then
                            tb_CountofIYEnrolPoint6.Visible = False
                        Else
                            tb_CountofIYEnrolPoint6.Visible = True
                        End If
                        CalculateSum("CountofIYEnrolPoint6", tb_CountofIYEnrolPoint6)
                    End If
                End If

                ' Reads GroupingPoint6Points_Dividend over GroupingPoint6Points_Divisor in
                ' LavenderBlush.
                If Not IsNothing(DataGridView1.Columns("GroupingPoint6Points")) Then
                    If DataGridView1.Columns("GroupingPoint6Points").Visible Then
                        tb_GroupingPoint6Points.Name = "tb_GroupingPoint6Points"
                        SetPosition("GroupingPoint6Points", tb_GroupingPoint6Points, Color.LavenderBlush)
                        Me.Controls.Add(tb_GroupingPoint6Points)
                        tb_GroupingPoint6Points.Tag = DataGridView1.Columns("GroupingPoint6Points").HeaderText
                        xLocation = tb_GroupingPoint6Points.Location
                        If xLocation.X = 0 Then
                            tb_GroupingPoint6Points.Visible = False
                        Else
                            tb_GroupingPoint6Points.Visible = True
                        End If
                        CalculateSumColumnADividedBySumColumnB("GroupingPoint6Points_Dividend", "GroupingPoint6Points_Divisor", tb_GroupingPoint6Points)
                    End If
                End If

                ' Point 6 target comparison, from its _Dividend and _Divisor columns.
                If Not IsNothing(DataGridView1.Columns("GroupingPoint6_vs_RecentTarget")) Then
                    If DataGridView1.Columns("GroupingPoint6_vs_RecentTarget").Visible Then
                        tb_GroupingPoint6_vs_RecentTarget.Name = "tb_GroupingPoint6_vs_RecentTarget"
                        SetPosition("GroupingPoint6_vs_RecentTarget", tb_GroupingPoint6_vs_RecentTarget, Color.MistyRose)
                        Me.Controls.Add(tb_GroupingPoint6_vs_RecentTarget)
                        tb_GroupingPoint6_vs_RecentTarget.Tag = DataGridView1.Columns("GroupingPoint6_vs_RecentTarget").HeaderText
                        xLocation = tb_GroupingPoint6_vs_RecentTarget.Location
                        If xLocation.X = 0 Then
                            tb_GroupingPoint6_vs_RecentTarget.Visible = False
                        Else
                            tb_GroupingPoint6_vs_RecentTarget.Visible = True
                        End If
                        CalculateSumColumnADividedBySumColumnB("GroupingPoint6_vs_RecentTarget_Dividend", "GroupingPoint6_vs_RecentTarget_Divisor", tb_GroupingPoint6_vs_RecentTarget)
                    End If
                End If

                ' Above total for point 6. The Below block that follows is not preceded by a blank
                ' line, but it runs as a separate test.
                If Not IsNothing(DataGridView1.Columns("GroupingIYPoint6AboveEstGradeNo")) Then
                    If DataGridView1.Columns("GroupingIYPoint6AboveEstGradeNo").Visible Then
                        tb_GroupingIYPoint6AboveEstGradeNo.Name = "tb_GroupingIYPoint6AboveEstGradeNo"
                        SetPosition("GroupingIYPoint6AboveEstGradeNo", tb_GroupingIYPoint6AboveEstGradeNo, Color.White)
                        Me.Controls.Add(tb_GroupingIYPoint6AboveEstGradeNo)
                        tb_GroupingIYPoint6AboveEstGradeNo.Tag = DataGridView1.Columns("GroupingIYPoint6AboveEstGradeNo").HeaderText
                        xLocation = tb_GroupingIYPoint6AboveEstGradeNo.Location
                        If xLocation.X = 0 Then
                            tb_GroupingIYPoint6AboveEstGradeNo.Visible = False
                        Else
                            tb_GroupingIYPoint6AboveEstGradeNo.Visible = True
                        End If
                        CalculateSum("GroupingIYPoint6AboveEstGradeNo", tb_GroupingIYPoint6AboveEstGradeNo)
                    End If
                End If
                ' Below total for point 6, White and summed.
                If Not IsNothing(DataGridView1.Columns("GroupingIYPoint6BelowEstGradeNo")) Then
                    If DataGridView1.Columns("GroupingIYPoint6BelowEstGradeNo").Visible Then
                        tb_GroupingIYPoint6BelowEstGradeNo.Name = "tb_GroupingIYPoint6BelowEstGradeNo"
                        SetPosition("GroupingIYPoint6BelowEstGradeNo", tb_GroupingIYPoint6BelowEstGradeNo, Color.White)
                        Me.Controls.Add(tb_GroupingIYPoint6BelowEstGradeNo)
                        tb_GroupingIYPoint6BelowEstGradeNo.Tag = DataGridView1.Columns("GroupingIYPoint6BelowEstGradeNo").HeaderText
                        xLocation = tb_GroupingIYPoint6BelowEstGradeNo.Location
                        If xLocation.X = 0 Then
                            tb_GroupingIYPoint6BelowEstGradeNo.Visible = False
                        Else
                            tb_GroupingIYPoint6BelowEstGradeNo.Visible = True
                        End If
                        CalculateSum("GroupingIYPoint6BelowEstGradeNo", tb_GroupingIYPoint6BelowEstGradeNo)
                    End If
                End If

                ' Equal total for point 6, which completes that point.
                If Not IsNothing(DataGridView1.Columns("GroupingIYPoint6EqualEstGradeNo")) Then
                    If DataGridView1.Columns("GroupingIYPoint6EqualEstGradeNo").Visible Then
                        tb_GroupingIYPoint6EqualEstGradeNo.Name = "tb_GroupingIYPoint6EqualEstGradeNo"
                        SetPosition("GroupingIYPoint6EqualEstGradeNo", tb_GroupingIYPoint6EqualEstGradeNo, Color.White)
                        Me.Controls.Add(tb_GroupingIYPoint6EqualEstGradeNo)
                        tb_GroupingIYPoint6EqualEstGradeNo.Tag = DataGridView1.Columns("GroupingIYPoint6EqualEstGradeNo").HeaderText
                        xLocation = tb_GroupingIYPoint6EqualEstGradeNo.Location
                        If xLocation.X = 0 Then
                            tb_GroupingIYPoint6EqualEstGradeNo.Visible = False
                        Else
                            tb_GroupingIYPoint6EqualEstGradeNo.Visible = True
                        End If
                        CalculateSum("GroupingIYPoint6EqualEstGradeNo", tb_GroupingIYPoint6EqualEstGradeNo)
                    End If
                End If

                ' Point 7 count, summed from CountofIYEnrolPoint7 and coloured LightCyan.
                If Not IsNothing(DataGridView1.Columns("CountofIYEnrolPoint7")) Then
                    If DataGridView1.Columns("CountofIYEnrolPoint7").Visible Then
                        tb_CountofIYEnrolPoint7.Name = "tb_CountofIYEnrolPoint7"
                        SetPosition("CountofIYEnrolPoint7", tb_CountofIYEnrolPoint7, Color.LightCyan)
                        Me.Controls.Add(tb_CountofIYEnrolPoint7)
                        tb_CountofIYEnrolPoint7.Tag = DataGridView1.Columns("CountofIYEnrolPoint7").HeaderText
                        xLocation = tb_CountofIYEnrolPoint7.Location
                        If xLocation.X = 0 Then
                            tb_CountofIYEnrolPoint7.Visible = False
                        Else
                            tb_CountofIYEnrolPoint7.Visible = True
                        End If
                        CalculateSum("CountofIYEnrolPoint7", tb_CountofIYEnrolPoint7)
                    End If
                End If

                ' Reads GroupingPoint7Points_Dividend and _Divisor. A hidden display column skips
                ' the call even when both source columns exist.
                If Not IsNothing(DataGridView1.Columns("GroupingPoint7Points")) Then
                    If DataGridView1.Columns("GroupingPoint7Points").Visible Then
                        tb_GroupingPoint7Points.Name = "tb_GroupingPoint7Points"
                        SetPosition("GroupingPoint7Points", tb_GroupingPoint7Points, Color.LavenderBlush)
                        Me.Controls.Add(tb_GroupingPoint7Points)
                        tb_GroupingPoint7Points.Tag = DataGridView1.Columns("GroupingPoint7Points").HeaderText
                        xLocation = tb_GroupingPoint7Points.Location
                        If xLocation.X = 0 Then
                            tb_GroupingPoint7Points.Visible = False
                        Else
                            tb_GroupingPoint7Points.Visible = True
                        End If
                        CalculateSumColumnADividedBySumColumnB("GroupingPoint7Points_Dividend", "GroupingPoint7Points_Divisor", tb_GroupingPoint7Points)
                    End If
                End If

                ' Point 7 target comparison, one ratio call in MistyRose.
                If Not IsNothing(DataGridView1.Columns("GroupingPoint7_vs_RecentTarget")) Then
                    If DataGridView1.Columns("GroupingPoint7_vs_RecentTarget").Visible Then
                        tb_GroupingPoint7_vs_RecentTarget.Name = "tb_GroupingPoint7_vs_RecentTarget"
                        SetPosition("GroupingPoint7_vs_RecentTarget", tb_GroupingPoint7_vs_RecentTarget, Color.MistyRose)
                        Me.Controls.Add(tb_GroupingPoint7_vs_RecentTarget)
                        tb_GroupingPoint7_vs_RecentTarget.Tag = DataGridView1.Columns("GroupingPoint7_vs_RecentTarget").HeaderText
                        xLocation = tb_GroupingPoint7_vs_RecentTarget.Location
                        If xLocation.X = 0 Then
                            tb_GroupingPoint7_vs_RecentTarget.Visible = False
                        Else
                            tb_GroupingPoint7_vs_RecentTarget.Visible = True
                        End If
                        CalculateSumColumnADividedBySumColumnB("GroupingPoint7_vs_RecentTarget_Dividend", "GroupingPoint7_vs_RecentTarget_Divisor", tb_GroupingPoint7_vs_RecentTarget)
                    End If
                End If

                ' Above total for point 7, White, summed and added to Me.Controls.
                If Not IsNothing(DataGridView1.Columns("GroupingIYPoint7AboveEstGradeNo")) Then
                    If DataGridView1.Columns("GroupingIYPoint7AboveEstGradeNo").Visible Then
                        tb_GroupingIYPoint7AboveEstGradeNo.Name = "tb_GroupingIYPoint7AboveEstGradeNo"
                        SetPosition("GroupingIYPoint7AboveEstGradeNo", tb_GroupingIYPoint7AboveEstGradeNo, Color.White)
                        Me.Controls.Add(tb_GroupingIYPoint7AboveEstGradeNo)
                        tb_GroupingIYPoint7AboveEstGradeNo.Tag = DataGridView1.Columns("GroupingIYPoint7AboveEstGradeNo").HeaderText
                        xLocation = tb_GroupingIYPoint7AboveEstGradeNo.Location
                        If xLocation.X = 0 Then
                            tb_GroupingIYPoint7AboveEstGradeNo.Visible = False
                        Else
                            tb_GroupingIYPoint7AboveEstGradeNo.Visible = True
                        End If
                        CalculateSum("GroupingIYPoint7AboveEstGradeNo", tb_GroupingIYPoint7AboveEstGradeNo)
                    End If
                End If

                ' Below total for point 7, with its own existence and visibility checks.
                If Not IsNothing(DataGridView1.Columns("GroupingIYPoint7BelowEstGradeNo")) Then
                    If DataGridView1.Columns("GroupingIYPoint7BelowEstGradeNo").Visible Then
                        tb_GroupingIYPoint7BelowEstGradeNo.Name = "tb_GroupingIYPoint7BelowEstGradeNo"
                        SetPosition("GroupingIYPoint7BelowEstGradeNo", tb_GroupingIYPoint7BelowEstGradeNo, Color.White)
                        Me.Controls.Add(tb_GroupingIYPoint7BelowEstGradeNo)
                        tb_GroupingIYPoint7BelowEstGradeNo.Tag = DataGridView1.Columns("GroupingIYPoint7BelowEstGradeNo").HeaderText
                        xLocation = tb_GroupingIYPoint7BelowEstGradeNo.Location
                        If xLocation.X = 0 Then
                            tb_GroupingIYPoint7BelowEstGradeNo.Visible = False
                        Else
                            tb_GroupingIYPoint7BelowEstGradeNo.Visible = True
                        End If
                        CalculateSum("GroupingIYPoint7BelowEstGradeNo", tb_GroupingIYPoint7BelowEstGradeNo)
                    End If
                End If

                ' Equal total for point 7, the last of that point's blocks.
                If Not IsNothing(DataGridView1.Columns("GroupingIYPoint7EqualEstGradeNo")) Then
                    If DataGridView1.Columns("GroupingIYPoint7EqualEstGradeNo").Visible Then
                        tb_GroupingIYPoint7EqualEstGradeNo.Name = "tb_GroupingIYPoint7EqualEstGradeNo"
                        SetPosition("GroupingIYPoint7EqualEstGradeNo", tb_GroupingIYPoint7EqualEstGradeNo, Color.White)
                        Me.Controls.Add(tb_GroupingIYPoint7EqualEstGradeNo)
                        tb_GroupingIYPoint7EqualEstGradeNo.Tag = DataGridView1.Columns("GroupingIYPoint7EqualEstGradeNo").HeaderText
                        xLocation = tb_GroupingIYPoint7EqualEstGradeNo.Location
                        If xLocation.X = 0 Then
                            tb_GroupingIYPoint7EqualEstGradeNo.Visible = False
                        Else
                            tb_GroupingIYPoint7EqualEstGradeNo.Visible = True
                        End If
                        CalculateSum("GroupingIYPoint7EqualEstGradeNo", tb_GroupingIYPoint7EqualEstGradeNo)
                    End If
                End If

                ' Point 8 count. Like every count box, it is summed rather than averaged.
                If Not IsNothing(DataGridView1.Columns("CountofIYEnrolPoint8")) Then
                    If DataGridView1.Columns("CountofIYEnrolPoint8").Visible Then
                        tb_CountofIYEnrolPoint8.Name = "tb_CountofIYEnrolPoint8"
                        SetPosition("CountofIYEnrolPoint8", tb_CountofIYEnrolPoint8, Color.LightCyan)
                        Me.Controls.Add(tb_CountofIYEnrolPoint8)
                        tb_CountofIYEnrolPoint8.Tag = DataGridView1.Columns("CountofIYEnrolPoint8").HeaderText
                        xLocation = tb_CountofIYEnrolPoint8.Location
                        If xLocation.X = 0 Then
                            tb_CountofIYEnrolPoint8.Visible = False
                        Else
                            tb_CountofIYEnrolPoint8.Visible = True
                        End If
                        CalculateSum("CountofIYEnrolPoint8", tb_CountofIYEnrolPoint8)
                    End If
                End If

                ' Reads GroupingPoint8Points_Dividend over _Divisor, placed against
                ' GroupingPoint8Points.
                If Not IsNothing(DataGridView1.Columns("GroupingPoint8Points")) Then
                    If DataGridView1.Columns("GroupingPoint8Points").Visible Then
                        tb_GroupingPoint8Points.Name = "tb_GroupingPoint8Points"
                        SetPosition("GroupingPoint8Points", tb_GroupingPoint8Points, Color.LavenderBlush)
                        Me.Controls.Add(tb_GroupingPoint8Points)
                        tb_GroupingPoint8Points.Tag = DataGridView1.Columns("GroupingPoint8Points").HeaderText
                        xLocation = tb_GroupingPoint8Points.Location
                        If xLocation.X = 0 Then
                            tb_GroupingPoint8Points.Visible = False
                        Else
                            tb_GroupingPoint8Points.Visible = True
                        End If
                        CalculateSumColumnADividedBySumColumnB("GroupingPoint8Points_Dividend", "GroupingPoint8Points_Divisor", tb_GroupingPoint8Points)
                    End If
                End If

                ' Point 8 target comparison, fed from GroupingPoint8_vs_RecentTarget_Dividend and
                ' _Divisor.
                If Not IsNothing(DataGridView1.Columns("GroupingPoint8_vs_RecentTarget")) Then
                    If DataGridView1.Columns("GroupingPoint8_vs_RecentTarget").Visible Then
                        tb_GroupingPoint8_vs_RecentTarget.Name = "tb_GroupingPoint8_vs_RecentTarget"
                        SetPosition("GroupingPoint8_vs_RecentTarget", tb_GroupingPoint8_vs_RecentTarget, Color.MistyRose)
                        Me.Controls.Add(tb_GroupingPoint8_vs_RecentTarget)
                        tb_GroupingPoint8_vs_RecentTarget.Tag = DataGridView1.Columns("GroupingPoint8_vs_RecentTarget").HeaderText
                        xLocation = tb_GroupingPoint8_vs_RecentTarget.Location
                        If xLocation.X = 0 Then
                            tb_GroupingPoint8_vs_RecentTarget.Visible = False
                        Else
                            tb_GroupingPoint8_vs_RecentTarget.Visible = True
                        End If
                        CalculateSumColumnADividedBySumColumnB("GroupingPoint8_vs_RecentTarget_Dividend", "GroupingPoint8_vs_RecentTarget_Divisor", tb_GroupingPoint8_vs_RecentTarget)
                    End If
                End If

                ' Above total for point 8. White marks each Above, Below and Equal count in this
                ' form.
                If Not IsNothing(DataGridView1.Columns("GroupingIYPoint8AboveEstGradeNo")) Then
                    If DataGridView1.Columns("GroupingIYPoint8AboveEstGradeNo").Visible Then
                        tb_GroupingIYPoint8AboveEstGradeNo.Name = "tb_GroupingIYPoint8AboveEstGradeNo"
                        SetPosition("GroupingIYPoint8AboveEstGradeNo", tb_GroupingIYPoint8AboveEstGradeNo, Color.White)
                        Me.Controls.Add(tb_GroupingIYPoint8AboveEstGradeNo)
                        tb_GroupingIYPoint8AboveEstGradeNo.Tag = DataGridView1.Columns("GroupingIYPoint8AboveEstGradeNo").HeaderText
                        xLocation = tb_GroupingIYPoint8AboveEstGradeNo.Location
                        If xLocation.X = 0 Then
                            tb_GroupingIYPoint8AboveEstGradeNo.Visible = False
                        Else
                            tb_GroupingIYPoint8AboveEstGradeNo.Visible = True
                        End If
                        CalculateSum("GroupingIYPoint8AboveEstGradeNo", tb_GroupingIYPoint8AboveEstGradeNo)
                    End If
                End If

                ' Below total for point 8, summed on its own with no link to the Above or Equal
                ' totals.
                If Not IsNothing(DataGridView1.Columns("GroupingIYPoint8BelowEstGradeNo")) Then
                    If DataGridView1.Columns("GroupingIYPoint8BelowEstGradeNo").Visible Then
                        tb_GroupingIYPoint8BelowEstGradeNo.Name = "tb_GroupingIYPoint8BelowEstGradeNo"
                        SetPosition("GroupingIYPoint8BelowEstGradeNo", tb_GroupingIYPoint8BelowEstGradeNo, Color.White)
                        Me.Controls.Add(tb_GroupingIYPoint8BelowEstGradeNo)
                        tb_GroupingIYPoint8BelowEstGradeNo.Tag = DataGridView1.Columns("GroupingIYPoint8BelowEstGradeNo").HeaderText
                        xLocation = tb_GroupingIYPoint8BelowEstGradeNo.Location
                        If xLocation.X = 0 Then
                            tb_GroupingIYPoint8BelowEstGradeNo.Visible = False
                        Else
                            tb_GroupingIYPoint8BelowEstGradeNo.Visible = True
                        End If
                        CalculateSum("GroupingIYPoint8BelowEstGradeNo", tb_GroupingIYPoint8BelowEstGradeNo)
                    End If
                End If
                ' Equal total for point 8. Its test follows directly on the Below block.
                If Not IsNothing(DataGridView1.Columns("GroupingIYPoint8EqualEstGradeNo")) Then
                    If DataGridView1.Columns("GroupingIYPoint8EqualEstGradeNo").Visible Then
                        tb_GroupingIYPoint8EqualEstGradeNo.Name = "tb_GroupingIYPoint8EqualEstGradeNo"
                        SetPosition("GroupingIYPoint8EqualEstGradeNo", tb_GroupingIYPoint8EqualEstGradeNo, Color.White)
                        Me.Controls.Add(tb_GroupingIYPoint8EqualEstGradeNo)
                        tb_GroupingIYPoint8EqualEstGradeNo.Tag = DataGridView1.Columns("GroupingIYPoint8EqualEstGradeNo").HeaderText
                        xLocation = tb_GroupingIYPoint8EqualEstGradeNo.Location
                        If xLocation.X = 0 Then
                            tb_GroupingIYPoint8EqualEstGradeNo.Visible = False
                        Else
                            tb_GroupingIYPoint8EqualEstGradeNo.Visible = True
                        End If
                        CalculateSum("GroupingIYPoint8EqualEstGradeNo", tb_GroupingIYPoint8EqualEstGradeNo)
                    End If
                End If

                ' Point 9 count, LightCyan and summed.
                If Not IsNothing(DataGridView1.Columns("CountofIYEnrolPoint9")) Then
                    If DataGridView1.Columns("CountofIYEnrolPoint9").Visible Then
                        tb_CountofIYEnrolPoint9.Name = "tb_CountofIYEnrolPoint9"
                        SetPosition("CountofIYEnrolPoint9", tb_CountofIYEnrolPoint9, Color.LightCyan)
                        Me.Controls.Add(tb_CountofIYEnrolPoint9)
                        tb_CountofIYEnrolPoint9.Tag = DataGridView1.Columns("CountofIYEnrolPoint9").HeaderText
                        xLocation = tb_CountofIYEnrolPoint9.Location
                        If xLocation.X = 0 Then
                            tb_CountofIYEnrolPoint9.Visible = False
                        Else
                            tb_CountofIYEnrolPoint9.Visible = True
                        End If
                        CalculateSum("CountofIYEnrolPoint9", tb_CountofIYEnrolPoint9)
                    End If
                End If

                ' Reads GroupingPoint9Points_Dividend and _Divisor. The ungrouped Point9_Points in
                ' the other form is a plain row average.
                If Not IsNothing(DataGridView1.Columns("GroupingPoint9Points")) Then
                    If DataGridView1.Columns("GroupingPoint9Points").Visible Then
                        tb_GroupingPoint9Points.Name = "tb_GroupingPoint9Points"
                        SetPosition("GroupingPoint9Points", tb_GroupingPoint9Points, Color.LavenderBlush)
                        Me.Controls.Add(tb_GroupingPoint9Points)
                        tb_GroupingPoint9Points.Tag = DataGridView1.Columns("GroupingPoint9Points").HeaderText
                        xLocation = tb_GroupingPoint9Points.Location
                        If xLocation.X = 0 Then
                            tb_GroupingPoint9Points.Visible = False
                        Else
                            tb_GroupingPoint9Points.Visible = True
                        End If
                        CalculateSumColumnADividedBySumColumnB("GroupingPoint9Points_Dividend", "GroupingPoint9Points_Divisor", tb_GroupingPoint9Points)
                    End If
                End If

                ' Point 9 target comparison in MistyRose from its own ratio pair.
                If Not IsNothing(DataGridView1.Columns("GroupingPoint9_vs_RecentTarget")) Then
                    If DataGridView1.Columns("GroupingPoint9_vs_RecentTarget").Visible Then
                        tb_GroupingPoint9_vs_RecentTarget.Name = "tb_GroupingPoint9_vs_RecentTarget"
                        SetPosition("GroupingPoint9_vs_RecentTarget", tb_GroupingPoint9_vs_RecentTarget, Color.MistyRose)
                        Me.Controls.Add(tb_GroupingPoint9_vs_RecentTarget)
                        tb_GroupingPoint9_vs_RecentTarget.Tag = DataGridView1.Columns("GroupingPoint9_vs_RecentTarget").HeaderText
                        xLocation = tb_GroupingPoint9_vs_RecentTarget.Location
                        If xLocation.X = 0 Then
                            tb_GroupingPoint9_vs_RecentTarget.Visible = False
                        Else
                            tb_GroupingPoint9_vs_RecentTarget.Visible = True
                        End If
                        CalculateSumColumnADividedBySumColumnB("GroupingPoint9_vs_RecentTarget_Dividend", "GroupingPoint9_vs_RecentTarget_Divisor", tb_GroupingPoint9_vs_RecentTarget)
                    End If
                End If

                ' Above total for point 9, summed from the column it sits under.
                If Not IsNothing(DataGridView1.Columns("GroupingIYPoint9AboveEstGradeNo")) Then
                    If DataGridView1.Columns("GroupingIYPoint9AboveEstGradeNo").Visible Then
                        tb_GroupingIYPoint9AboveEstGradeNo.Name = "tb_GroupingIYPoint9AboveEstGradeNo"
                        SetPosition("GroupingIYPoint9AboveEstGradeNo", tb_GroupingIYPoint9AboveEstGradeNo, Color.White)
                        Me.Controls.Add(tb_GroupingIYPoint9AboveEstGradeNo)
                        tb_GroupingIYPoint9AboveEstGradeNo.Tag = DataGridView1.Columns("GroupingIYPoint9AboveEstGradeNo").HeaderText
                        xLocation = tb_GroupingIYPoint9AboveEstGradeNo.Location
                        If xLocation.X = 0 Then
                            tb_GroupingIYPoint9AboveEstGradeNo.Visible = False
                        Else
                            tb_GroupingIYPoint9AboveEstGradeNo.Visible = True
                        End If
                        CalculateSum("GroupingIYPoint9AboveEstGradeNo", tb_GroupingIYPoint9AboveEstGradeNo)
                    End If
                End If

                ' Below total for point 9, White and summed.
                If Not IsNothing(DataGridView1.Columns("GroupingIYPoint9BelowEstGradeNo")) Then
                    If DataGridView1.Columns("GroupingIYPoint9BelowEstGradeNo").Visible Then
                        tb_GroupingIYPoint9BelowEstGradeNo.Name = "tb_GroupingIYPoint9BelowEstGradeNo"
                        SetPosition("GroupingIYPoint9BelowEstGradeNo", tb_GroupingIYPoint9BelowEstGradeNo, Color.White)
                        Me.Controls.Add(tb_GroupingIYPoint9BelowEstGradeNo)
                        tb_GroupingIYPoint9BelowEstGradeNo.Tag = DataGridView1.Columns("GroupingIYPoint9BelowEstGradeNo").HeaderText
                        xLocation = tb_GroupingIYPoint9BelowEstGradeNo.Location
                        If xLocation.X = 0 Then
                            tb_GroupingIYPoint9BelowEstGradeNo.Visible = False
                        Else
                            tb_GroupingIYPoint9BelowEstGradeNo.Visible = True
                        End If
                        CalculateSum("GroupingIYPoint9BelowEstGradeNo", tb_GroupingIYPoint9BelowEstGradeNo)
                    End If
                End If
                ' Equal total for point 9, closing that point.
                If Not IsNothing(DataGridView1.Columns("GroupingIYPoint9EqualEstGradeNo")) Then
                    If DataGridView1.Columns("GroupingIYPoint9EqualEstGradeNo").Visible Then
                        tb_GroupingIYPoint9EqualEstGradeNo.Name = "tb_GroupingIYPoint9EqualEstGradeNo"
                        SetPosition("GroupingIYPoint9EqualEstGradeNo", tb_GroupingIYPoint9EqualEstGradeNo, Color.White)
                        Me.Controls.Add(tb_GroupingIYPoint9EqualEstGradeNo)
                        tb_GroupingIYPoint9EqualEstGradeNo.Tag = DataGridView1.Columns("GroupingIYPoint9EqualEstGradeNo").HeaderText
                        xLocation = tb_GroupingIYPoint9EqualEstGradeNo.Location
                        If xLocation.X = 0 Then
                            tb_GroupingIYPoint9EqualEstGradeNo.Visible = False
                        Else
                            tb_GroupingIYPoint9EqualEstGradeNo.Visible = True
                        End If
                        CalculateSum("GroupingIYPoint9EqualEstGradeNo", tb_GroupingIYPoint9EqualEstGradeNo)
                    End If
                End If

                ' Point 10 count. Each of these boxes is looked up by its literal column name, so
                ' the strings here must match the grid columns exactly.
                If Not IsNothing(DataGridView1.Columns("CountofIYEnrolPoint10")) Then
                    If DataGridView1.Columns("CountofIYEnrolPoint10").Visible Then
                        tb_CountofIYEnrolPoint10.Name = "tb_CountofIYEnrolPoint10"
                        SetPosition("CountofIYEnrolPoint10", tb_CountofIYEnrolPoint10, Color.LightCyan)
                        Me.Controls.Add(tb_CountofIYEnrolPoint10)
                        tb_CountofIYEnrolPoint10.Tag = DataGridView1.Columns("CountofIYEnrolPoint10").HeaderText
                        xLocation = tb_CountofIYEnrolPoint10.Location
                        If xLocation.X = 0 Then
                            tb_CountofIYEnrolPoint10.Visible = False
                        Else
                            tb_CountofIYEnrolPoint10.Visible = True
                        End If
                        CalculateSum("CountofIYEnrolPoint10", tb_CountofIYEnrolPoint10)
                    End If
                End If

                ' Reads GroupingPoint10Points_Dividend over GroupingPoint10Points_Divisor.
                If Not IsNothing(DataGridView1.Columns("GroupingPoint10Points")) Then
                    If DataGridView1.Columns("GroupingPoint10Points").Visible Then
                        tb_GroupingPoint10Points.Name = "tb_GroupingPoint10Points"
                        SetPosition("GroupingPoint10Points", tb_GroupingPoint10Points, Color.LavenderBlush)
                        Me.Controls.Add(tb_GroupingPoint10Points)
                        tb_GroupingPoint10Points.Tag = DataGridView1.Columns("GroupingPoint10Points").HeaderText
                        xLocation = tb_GroupingPoint10Points.Location
                        If xLocation.X = 0 Then
                            tb_GroupingPoint10Points.Visible = False
                        Else
                            tb_GroupingPoint10Points.Visible = True
                        End If
                        CalculateSumColumnADividedBySumColumnB("GroupingPoint10Points_Dividend", "GroupingPoint10Points_Divisor", tb_GroupingPoint10Points)
                    End If
                End If

                ' Point 10 target comparison, one ratio call on its own pair.
                If Not IsNothing(DataGridView1.Columns("GroupingPoint10_vs_RecentTarget")) Then
                    If DataGridView1.Columns("GroupingPoint10_vs_RecentTarget").Visible Then
                        tb_GroupingPoint10_vs_RecentTarget.Name = "tb_GroupingPoint10_vs_RecentTarget"
                        SetPosition("GroupingPoint10_vs_RecentTarget", tb_GroupingPoint10_vs_RecentTarget, Color.MistyRose)
                        Me.Controls.Add(tb_GroupingPoint10_vs_RecentTarget)
                        tb_GroupingPoint10_vs_RecentTarget.Tag = DataGridView1.Columns("GroupingPoint10_vs_RecentTarget").HeaderText
                        xLocation = tb_GroupingPoint10_vs_RecentTarget.Location
                        If xLocation.X = 0 Then
                            tb_GroupingPoint10_vs_RecentTarget.Visible = False
                        Else
                            tb_GroupingPoint10_vs_RecentTarget.Visible = True
                        End If
                        CalculateSumColumnADividedBySumColumnB("GroupingPoint10_vs_RecentTarget_Dividend", "GroupingPoint10_vs_RecentTarget_Divisor", tb_GroupingPoint10_vs_RecentTarget)
                    End If
                End If
                ' Above total for point 10, White and summed.
                If Not IsNothing(DataGridView1.Columns("GroupingIYPoint10AboveEstGradeNo")) Then
                    If DataGridView1.Columns("GroupingIYPoint10AboveEstGradeNo").Visible Then
                        tb_GroupingIYPoint10AboveEstGradeNo.Name = "tb_GroupingIYPoint10AboveEstGradeNo"
                        SetPosition("GroupingIYPoint10AboveEstGradeNo", tb_GroupingIYPoint10AboveEstGradeNo, Color.White)
                        Me.Controls.Add(tb_GroupingIYPoint10AboveEstGradeNo)
                        tb_GroupingIYPoint10AboveEstGradeNo.Tag = DataGridView1.Columns("GroupingIYPoint10AboveEstGradeNo").HeaderText
                        xLocation = tb_GroupingIYPoint10AboveEstGradeNo.Location
                        If xLocation.X = 0 Then
                            tb_GroupingIYPoint10AboveEstGradeNo.Visible = False
                        Else
                            tb_GroupingIYPoint10AboveEstGradeNo.Visible = True
                        End If
                        CalculateSum("GroupingIYPoint10AboveEstGradeNo", tb_GroupingIYPoint10AboveEstGradeNo)
                    End If
                End If
                ' Below total for point 10, filled only when GroupingIYPoint10BelowEstGradeNo
                ' exists and is visible.
                If Not IsNothing(DataGridView1.Columns("GroupingIYPoint10BelowEstGradeNo")) Then
                    If DataGridView1.Columns("GroupingIYPoint10BelowEstGradeNo").Visible Then
                        tb_GroupingIYPoint10BelowEstGradeNo.Name = "tb_GroupingIYPoint10BelowEstGradeNo"
                        SetPosition("GroupingIYPoint10BelowEstGradeNo", tb_GroupingIYPoint10BelowEstGradeNo, Color.White)
                        Me.Controls.Add(tb_GroupingIYPoint10BelowEstGradeNo)
                        tb_GroupingIYPoint10BelowEstGradeNo.Tag = DataGridView1.Columns("GroupingIYPoint10BelowEstGradeNo").HeaderText
                        xLocation = tb_GroupingIYPoint10BelowEstGradeNo.Location
                        If xLocation.X = 0 Then
                            tb_GroupingIYPoint10BelowEstGradeNo.Visible = False
                        Else
                            tb_GroupingIYPoint10BelowEstGradeNo.Visible = True
                        End If
                        CalculateSum("GroupingIYPoint10BelowEstGradeNo", tb_GroupingIYPoint10BelowEstGradeNo)
                    End If
                End If

                ' Equal total for point 10, the last of that point's six blocks.
                If Not IsNothing(DataGridView1.Columns("GroupingIYPoint10EqualEstGradeNo")) Then
                    If DataGridView1.Columns("GroupingIYPoint10EqualEstGradeNo").Visible Then
                        tb_GroupingIYPoint10EqualEstGradeNo.Name = "tb_GroupingIYPoint10EqualEstGradeNo"
                        SetPosition("GroupingIYPoint10EqualEstGradeNo", tb_GroupingIYPoint10EqualEstGradeNo, Color.White)
                        Me.Controls.Add(tb_GroupingIYPoint10EqualEstGradeNo)
                        tb_GroupingIYPoint10EqualEstGradeNo.Tag = DataGridView1.Columns("GroupingIYPoint10EqualEstGradeNo").HeaderText
                        xLocation = tb_GroupingIYPoint10EqualEstGradeNo.Location
                        If xLocation.X = 0 Then
                            tb_GroupingIYPoint10EqualEstGradeNo.Visible = False
                        Else
                            tb_GroupingIYPoint10EqualEstGradeNo.Visible = True
                        End If
                        CalculateSum("GroupingIYPoint10EqualEstGradeNo", tb_GroupingIYPoint10EqualEstGradeNo)
                    End If
                End If

                ' Point 11 count, summed in LightCyan.
                If Not IsNothing(DataGridView1.Columns("CountofIYEnrolPoint11")) Then
                    If DataGridView1.Columns("CountofIYEnrolPoint11").Visible Then
                        tb_CountofIYEnrolPoint11.Name = "tb_CountofIYEnrolPoint11"
                        SetPosition("CountofIYEnrolPoint11", tb_CountofIYEnrolPoint11, Color.LightCyan)
                        Me.Controls.Add(tb_CountofIYEnrolPoint11)
                        tb_CountofIYEnrolPoint11.Tag = DataGridView1.Columns("CountofIYEnrolPoint11").HeaderText
                        xLocation = tb_CountofIYEnrolPoint11.Location
                        If xLocation.X = 0 Then
                            tb_CountofIYEnrolPoint11.Visible = False
                        Else
                            tb_CountofIYEnrolPoint11.Visible = True
                        End If
                        CalculateSum("CountofIYEnrolPoint11", tb_CountofIYEnrolPoint11)
                    End If
                End If

                ' Reads GroupingPoint11Points_Dividend and _Divisor in LavenderBlush.
                If Not IsNothing(DataGridView1.Columns("GroupingPoint11Points")) Then
                    If DataGridView1.Columns("GroupingPoint11Points").Visible Then
                        tb_GroupingPoint11Points.Name = "tb_GroupingPoint11Points"
                        SetPosition("GroupingPoint11Points", tb_GroupingPoint11Points, Color.LavenderBlush)
                        Me.Controls.Add(tb_GroupingPoint11Points)
                        tb_GroupingPoint11Points.Tag = DataGridView1.Columns("GroupingPoint11Points").HeaderText
                        xLocation = tb_GroupingPoint11Points.Location
                        If xLocation.X = 0 Then
                            tb_GroupingPoint11Points.Visible = False
                        Else
                            tb_GroupingPoint11Points.Visible = True
                        End If
                        CalculateSumColumnADividedBySumColumnB("GroupingPoint11Points_Dividend", "GroupingPoint11Points_Divisor", tb_GroupingPoint11Points)
                    End If
                End If

                ' Point 11 target comparison in MistyRose.
                If Not IsNothing(DataGridView1.Columns("GroupingPoint11_vs_RecentTarget")) Then
                    If DataGridView1.Columns("GroupingPoint11_vs_RecentTarget").Visible Then
                        tb_GroupingPoint11_vs_RecentTarget.Name = "tb_GroupingPoint11_vs_RecentTarget"
                        SetPosition("GroupingPoint11_vs_RecentTarget", tb_GroupingPoint11_vs_RecentTarget, Color.MistyRose)
                        Me.Controls.Add(tb_GroupingPoint11_vs_RecentTarget)
                        tb_GroupingPoint11_vs_RecentTarget.Tag = DataGridView1.Columns("GroupingPoint11_vs_RecentTarget").HeaderText
                        xLocation = tb_GroupingPoint11_vs_RecentTarget.Location
                        If xLocation.X = 0 Then
                            tb_GroupingPoint11_vs_RecentTarget.Visible = False
                        Else
                            tb_GroupingPoint11_vs_RecentTarget.Visible = True
                        End If
                        CalculateSumColumnADividedBySumColumnB("GroupingPoint11_vs_RecentTarget_Dividend", "GroupingPoint11_vs_RecentTarget_Divisor", tb_GroupingPoint11_vs_RecentTarget)
                    End If
                End If
                ' Above total for point 11. Like the rest of this run it is not wrapped in an
                ' mShowOrigAdj test.
                If Not IsNothing(DataGridView1.Columns("GroupingIYPoint11AboveEstGradeNo")) Then
                    If DataGridView1.Columns("GroupingIYPoint11AboveEstGradeNo").Visible Then
                        tb_GroupingIYPoint11AboveEstGradeNo.Name = "tb_GroupingIYPoint11AboveEstGradeNo"
                        SetPosition("GroupingIYPoint11AboveEstGradeNo", tb_GroupingIYPoint11AboveEstGradeNo, Color.White)
                        Me.Controls.Add(tb_GroupingIYPoint11AboveEstGradeNo)
                        tb_GroupingIYPoint11AboveEstGradeNo.Tag = DataGridView1.Columns("GroupingIYPoint11AboveEstGradeNo").HeaderText
                        xLocation = tb_GroupingIYPoint11AboveEstGradeNo.Location
                        If xLocation.X = 0 Then
                            tb_GroupingIYPoint11AboveEstGradeNo.Visible = False
                        Else
                            tb_GroupingIYPoint11AboveEstGradeNo.Visible = True
                        End If
                        CalculateSum("GroupingIYPoint11AboveEstGradeNo", tb_GroupingIYPoint11AboveEstGradeNo)
                    End If
                End If

                ' Below total for point 11, White and summed.
                If Not IsNothing(DataGridView1.Columns("GroupingIYPoint11BelowEstGradeNo")) Then
                    If DataGridView1.Columns("GroupingIYPoint11BelowEstGradeNo").Visible Then
                        tb_GroupingIYPoint11BelowEstGradeNo.Name = "tb_GroupingIYPoint11BelowEstGradeNo"
                        SetPosition("GroupingIYPoint11BelowEstGradeNo", tb_GroupingIYPoint11BelowEstGradeNo, Color.White)
                        Me.Controls.Add(tb_GroupingIYPoint11BelowEstGradeNo)
                        tb_GroupingIYPoint11BelowEstGradeNo.Tag = DataGridView1.Columns("GroupingIYPoint11BelowEstGradeNo").HeaderText
                        xLocation = tb_GroupingIYPoint11BelowEstGradeNo.Location
                        If xLocation.X = 0 Then
                            tb_GroupingIYPoint11BelowEstGradeNo.Visible = False
                        Else
                            tb_GroupingIYPoint11BelowEstGradeNo.Visible = True
                        End If
                        CalculateSum("GroupingIYPoint11BelowEstGradeNo", tb_GroupingIYPoint11BelowEstGradeNo)
                    End If
                End If

                ' Equal total for point 11.
                If Not IsNothing(DataGridView1.Columns("GroupingIYPoint11EqualEstGradeNo")) Then
                    If DataGridView1.Columns("GroupingIYPoint11EqualEstGradeNo").Visible Then
                        tb_GroupingIYPoint11EqualEstGradeNo.Name = "tb_GroupingIYPoint11EqualEstGradeNo"
                        SetPosition("GroupingIYPoint11EqualEstGradeNo", tb_GroupingIYPoint11EqualEstGradeNo, Color.White)
                        Me.Controls.Add(tb_GroupingIYPoint11EqualEstGradeNo)
                        tb_GroupingIYPoint11EqualEstGradeNo.Tag = DataGridView1.Columns("GroupingIYPoint11EqualEstGradeNo").HeaderText
                        xLocation = tb_GroupingIYPoint11EqualEstGradeNo.Location
                        If xLocation.X = 0 Then
                            tb_GroupingIYPoint11EqualEstGradeNo.Visible = False
                        Else
                            tb_GroupingIYPoint11EqualEstGradeNo.Visible = True
                        End If
                        CalculateSum("GroupingIYPoint11EqualEstGradeNo", tb_GroupingIYPoint11EqualEstGradeNo)
                    End If
                End If

                ' Point 12 count, the start of the last per-point group.
                If Not IsNothing(DataGridView1.Columns("CountofIYEnrolPoint12")) Then
                    If DataGridView1.Columns("CountofIYEnrolPoint12").Visible Then
                        tb_CountofIYEnrolPoint12.Name = "tb_CountofIYEnrolPoint12"
                        SetPosition("CountofIYEnrolPoint12", tb_CountofIYEnrolPoint12, Color.LightCyan)
                        Me.Controls.Add(tb_CountofIYEnrolPoint12)
                        tb_CountofIYEnrolPoint12.Tag = DataGridView1.Columns("CountofIYEnrolPoint12").HeaderText
                        xLocation = tb_CountofIYEnrolPoint12.Location
                        If xLocation.X = 0 Then
                            tb_CountofIYEnrolPoint12.Visible = False
                        Else
                            tb_CountofIYEnrolPoint12.Visible = True
                        End If
                        CalculateSum("CountofIYEnrolPoint12", tb_CountofIYEnrolPoint12)
                    End If
                End If

                ' Reads GroupingPoint12Points_Dividend over _Divisor, the last per-point ratio of
                ' this form.
                If Not IsNothing(DataGridView1.Columns("GroupingPoint12Points")) Then
                    If DataGridView1.Columns("GroupingPoint12Points").Visible Then
                        tb_GroupingPoint12Points.Name = "tb_GroupingPoint12Points"
                        SetPosition("GroupingPoint12Points", tb_GroupingPoint12Points, Color.LavenderBlush)
                        Me.Controls.Add(tb_GroupingPoint12Points)
                        tb_GroupingPoint12Points.Tag = DataGridView1.Columns("GroupingPoint12Points").HeaderText
                        xLocation = tb_GroupingPoint12Points.Location
                        If xLocation.X = 0 Then
                            tb_GroupingPoint12Points.Visible = False
                        Else
                            tb_GroupingPoint12Points.Visible = True
                        End If
                        CalculateSumColumnADividedBySumColumnB("GroupingPoint12Points_Dividend", "GroupingPoint12Points_Divisor", tb_GroupingPoint12Points)
                    End If
                End If

                ' Point 12 target comparison, the last MistyRose box of the run.
                If Not IsNothing(DataGridView1.Columns("GroupingPoint12_vs_RecentTarget")) Then
                    If DataGridView1.Columns("GroupingPoint12_vs_RecentTarget").Visible Then
                        tb_GroupingPoint12_vs_RecentTarget.Name = "tb_GroupingPoint12_vs_RecentTarget"
                        SetPosition("GroupingPoint12_vs_RecentTarget", tb_GroupingPoint12_vs_RecentTarget, Color.MistyRose)
                        Me.Controls.Add(tb_GroupingPoint12_vs_RecentTarget)
                        tb_GroupingPoint12_vs_RecentTarget.Tag = DataGridView1.Columns("GroupingPoint12_vs_RecentTarget").HeaderText
                        xLocation = tb_GroupingPoint12_vs_RecentTarget.Location
                        If xLocation.X = 0 Then
                            tb_GroupingPoint12_vs_RecentTarget.Visible = False
                        Else
                            tb_GroupingPoint12_vs_RecentTarget.Visible = True
                        End If
                        CalculateSumColumnADividedBySumColumnB("GroupingPoint12_vs_RecentTarget_Dividend", "GroupingPoint12_vs_RecentTarget_Divisor", tb_GroupingPoint12_vs_RecentTarget)
                    End If
                End If
                ' Above total for point 12, White and summed.
                If Not IsNothing(DataGridView1.Columns("GroupingIYPoint12AboveEstGradeNo")) Then
                    If DataGridView1.Columns("GroupingIYPoint12AboveEstGradeNo").Visible Then
                        tb_GroupingIYPoint12AboveEstGradeNo.Name = "tb_GroupingIYPoint12AboveEstGradeNo"
                        SetPosition("GroupingIYPoint12AboveEstGradeNo", tb_GroupingIYPoint12AboveEstGradeNo, Color.White)
                        Me.Controls.Add(tb_GroupingIYPoint12AboveEstGradeNo)
                        tb_GroupingIYPoint12AboveEstGradeNo.Tag = DataGridView1.Columns("GroupingIYPoint12AboveEstGradeNo").HeaderText
                        xLocation = tb_GroupingIYPoint12AboveEstGradeNo.Location
                        If xLocation.X = 0 Then
                            tb_GroupingIYPoint12AboveEstGradeNo.Visible = False
                        Else
                            tb_GroupingIYPoint12AboveEstGradeNo.Visible = True
                        End If
                        CalculateSum("GroupingIYPoint12AboveEstGradeNo", tb_GroupingIYPoint12AboveEstGradeNo)
                    End If
                End If


                ' Below total for point 12, summed from its own column.
                If Not IsNothing(DataGridView1.Columns("GroupingIYPoint12BelowEstGradeNo")) Then
                    If DataGridView1.Columns("GroupingIYPoint12BelowEstGradeNo").Visible Then
                        tb_GroupingIYPoint12BelowEstGradeNo.Name = "tb_GroupingIYPoint12BelowEstGradeNo"
                        SetPosition("GroupingIYPoint12BelowEstGradeNo", tb_GroupingIYPoint12BelowEstGradeNo, Color.White)
                        Me.Controls.Add(tb_GroupingIYPoint12BelowEstGradeNo)
                        tb_GroupingIYPoint12BelowEstGradeNo.Tag = DataGridView1.Columns("GroupingIYPoint12BelowEstGradeNo").HeaderText
                        xLocation = tb_GroupingIYPoint12BelowEstGradeNo.Location
                        If xLocation.X = 0 Then
                            tb_GroupingIYPoint12BelowEstGradeNo.Visible = False
                        Else
                            tb_GroupingIYPoint12BelowEstGradeNo.Visible = True
                        End If
                        CalculateSum("GroupingIYPoint12BelowEstGradeNo", tb_GroupingIYPoint12BelowEstGradeNo)
                    End If
                End If
                ' Equal total for point 12. After it come the QOE and enrolment-points count
                ' boxes.
                If Not IsNothing(DataGridView1.Columns("GroupingIYPoint12EqualEstGradeNo")) Then
                    If DataGridView1.Columns("GroupingIYPoint12EqualEstGradeNo").Visible Then
                        tb_GroupingIYPoint12EqualEstGradeNo.Name = "tb_GroupingIYPoint12EqualEstGradeNo"
                        SetPosition("GroupingIYPoint12EqualEstGradeNo", tb_GroupingIYPoint12EqualEstGradeNo, Color.White)
                        Me.Controls.Add(tb_GroupingIYPoint12EqualEstGradeNo)
                        tb_GroupingIYPoint12EqualEstGradeNo.Tag = DataGridView1.Columns("GroupingIYPoint12EqualEstGradeNo").HeaderText
                        xLocation = tb_GroupingIYPoint12EqualEstGradeNo.Location
                        If xLocation.X = 0 Then
                            tb_GroupingIYPoint12EqualEstGradeNo.Visible = False
                        Else
                            tb_GroupingIYPoint12EqualEstGradeNo.Visible = True
                        End If
                        CalculateSum("GroupingIYPoint12EqualEstGradeNo", tb_GroupingIYPoint12EqualEstGradeNo)
                    End If
                End If

                ' The QOE and enrolment-points counts are summed.
                If Not IsNothing(DataGridView1.Columns("CountofEnrolsWithQOE_All")) Then
                    ' PowderBlue ties this count to the college QOE boxes in colour. It is summed
                    ' from CountofEnrolsWithQOE_All.
                    If DataGridView1.Columns("CountofEnrolsWithQOE_All").Visible Then
                        tb_CountofEnrolsWithQOE_All.Name = "tb_CountofEnrolsWithQOE_All"
                        SetPosition("CountofEnrolsWithQOE_All", tb_CountofEnrolsWithQOE_All, Color.PowderBlue)
                        Me.Controls.Add(tb_CountofEnrolsWithQOE_All)
                        tb_CountofEnrolsWithQOE_All.Tag = DataGridView1.Columns("CountofEnrolsWithQOE_All").HeaderText
                        xLocation = tb_CountofEnrolsWithQOE_All.Location
                        If xLocation.X = 0 Then
                            tb_CountofEnrolsWithQOE_All.Visible = False
                        Else
                            tb_CountofEnrolsWithQOE_All.Visible = True
                        End If
                        CalculateSum("CountofEnrolsWithQOE_All", tb_CountofEnrolsWithQOE_All)
                    End If
                End If

                ' GCSE count, also PowderBlue and summed from the column it sits under.
                If Not IsNothing(DataGridView1.Columns("CountofEnrolsWithQOE_GCSE")) Then
                    If DataGridView1.Columns("CountofEnrolsWithQOE_GCSE").Visible Then
                        tb_CountofEnrolsWithQOE_GCSE.Name = "tb_CountofEnrolsWithQOE_GCSE"
                        SetPosition("CountofEnrolsWithQOE_GCSE", tb_CountofEnrolsWithQOE_GCSE, Color.PowderBlue)
                        Me.Controls.Add(tb_CountofEnrolsWithQOE_GCSE)
                        tb_CountofEnrolsWithQOE_GCSE.Tag = DataGridView1.Columns("CountofEnrolsWithQOE_GCSE").HeaderText
                        xLocation = tb_CountofEnrolsWithQOE_GCSE.Location
                        If xLocation.X = 0 Then
                            tb_CountofEnrolsWithQOE_GCSE.Visible = False
                        Else
                            tb_CountofEnrolsWithQOE_GCSE.Visible = True
                        End If
                        CalculateSum("CountofEnrolsWithQOE_GCSE", tb_CountofEnrolsWithQOE_GCSE)
                    End If
                End If

                ' PeachPuff, the enrolment-points colour, summed from
                ' CountofEnrolsWithEnrolmentPoints.
                If Not IsNothing(DataGridView1.Columns("CountofEnrolsWithEnrolmentPoints")) Then
                    If DataGridView1.Columns("CountofEnrolsWithEnrolmentPoints").Visible Then
                        tb_CountofEnrolsWithEnrolmentPoints.Name = "tb_CountofEnrolsWithEnrolmentPoints"
                        SetPosition("CountofEnrolsWithEnrolmentPoints", tb_CountofEnrolsWithEnrolmentPoints, Color.PeachPuff)
                        Me.Controls.Add(tb_CountofEnrolsWithEnrolmentPoints)
                        tb_CountofEnrolsWithEnrolmentPoints.Tag = DataGridView1.Columns("CountofEnrolsWithEnrolmentPoints").HeaderText
                        xLocation = tb_CountofEnrolsWithEnrolmentPoints.Location
                        If xLocation.X = 0 Then
                            tb_CountofEnrolsWithEnrolmentPoints.Visible = False
                        Else
                            tb_CountofEnrolsWithEnrolmentPoints.Visible = True
                        End If
                        CalculateSum("CountofEnrolsWithEnrolmentPoints", tb_CountofEnrolsWithEnrolmentPoints)
                    End If
                End If

                ' Last box of the grouping form, PaleGreen and summed from CountofEnrolsWithDfEVA.
                If Not IsNothing(DataGridView1.Columns("CountofEnrolsWithDfEVA")) Then
                    If DataGridView1.Columns("CountofEnrolsWithDfEVA").Visible Then
                        tb_CountofEnrolsWithDfEVA.Name = "tb_CountofEnrolsWithDfEVA"
                        SetPosition("CountofEnrolsWithDfEVA", tb_CountofEnrolsWithDfEVA, Color.PaleGreen)
                        Me.Controls.Add(tb_CountofEnrolsWithDfEVA)
                        tb_CountofEnrolsWithDfEVA.Tag = DataGridView1.Columns("CountofEnrolsWithDfEVA").HeaderText
                        xLocation = tb_CountofEnrolsWithDfEVA.Location
                        If xLocation.X = 0 Then
                            tb_CountofEnrolsWithDfEVA.Visible = False
                        Else
                            tb_CountofEnrolsWithDfEVA.Visible = True
                        End If
                        CalculateSum("CountofEnrolsWithDfEVA", tb_CountofEnrolsWithDfEVA)
                    End If
                End If

            End If

            ' This block matches either form name. The Diff box takes the same ESS / ES ratio of
            ' sums as the value-added boxes.
            If mParentGridForm.Name = "KS5AimStudent" Or mParentGridForm.Name = "L3VAAnalysisCA_Details" Then
                ' Diff is tested for existence and visibility, but the figure comes from ESS and
                ' ES, which are not tested here. This is the third box fed from that pair, after
                ' ValueAddedScore2dp and GroupingValueAddedScore.
                If Not IsNothing(DataGridView1.Columns("Diff")) Then
                    If DataGridView1.Columns("Diff").Visible Then
                        tb_Diff.Name = "tb_Diff"
                        SetPosition("Diff", tb_Diff, Color.PaleGreen)
                        Me.Controls.Add(tb_Diff)
                        tb_Diff.Tag = DataGridView1.Columns("Diff").HeaderText
                        xLocation = tb_Diff.Location
                        If xLocation.X = 0 Then
                            tb_Diff.Visible = False
                        Else
                            tb_Diff.Visible = True
                        End If
                        CalculateSumColumnADividedBySumColumnB("ESS", "ES", tb_Diff)
                    End If
                End If
            End If

            ' Either of two exact form names enters this block. Like the other form tests, it is a
            ' separate If, so it runs after the blocks above whichever of them matched.
            If mParentGridForm.Name = "EngMatInYearAnalysis" Or mParentGridForm.Name = "EngMatInYearAnalysisEnrolment" Then
                ' For both EngMat in-year forms, the information image ends hidden whatever
                ' mShowFooter holds.
                ImgInformation.Visible = False

                ' MistyRose, the colour shared by the four overall progress boxes of this block.
                ' Each is averaged row by row.
                If Not IsNothing(DataGridView1.Columns("Progress")) Then
                    If DataGridView1.Columns("Progress").Visible Then
                        tb_Progress.Name = "tb_Progress"
                        SetPosition("Progress", tb_Progress, Color.MistyRose)
                        Me.Controls.Add(tb_Progress)
                        tb_Progress.Tag = DataGridView1.Columns("Progress").HeaderText
                        xLocation = tb_Progress.Location
                        If xLocation.X = 0 Then
                            tb_Progress.Visible = False
                        Else
                            tb_Progress.Visible = True
                        End If
                        ' The progress columns take a plain average over all rows.
                        CalculateAverage("Progress", tb_Progress)
                    End If
                End If

                ' Cumulative progress, averaged over rows in the same colour as Progress.
                If Not IsNothing(DataGridView1.Columns("CumulativeProgress")) Then
                    If DataGridView1.Columns("CumulativeProgress").Visible Then
                        tb_CumulativeProgress.Name = "tb_CumulativeProgress"
                        SetPosition("CumulativeProgress", tb_CumulativeProgress, Color.MistyRose)
                        Me.Controls.Add(tb_CumulativeProgress)
                        tb_CumulativeProgress.Tag = DataGridView1.Columns("CumulativeProgress").HeaderText
                        xLocation = tb_CumulativeProgress.Location
                        If xLocation.X = 0 Then
                            tb_CumulativeProgress.Visible = False
                        Else
                            tb_CumulativeProgress.Visible = True
                        End If
                        CalculateAverage("CumulativeProgress", tb_CumulativeProgress)
                    End If
                End If

                ' Capped progress, a plain row average placed against CappedProgress.
                If Not IsNothing(DataGridView1.Columns("CappedProgress")) Then
                    If DataGridView1.Columns("CappedProgress").Visible Then
                        tb_CappedProgress.Name = "tb_CappedProgress"
                        SetPosition("CappedProgress", tb_CappedProgress, Color.MistyRose)
                        Me.Controls.Add(tb_CappedProgress)
                        tb_CappedProgress.Tag = DataGridView1.Columns("CappedProgress").HeaderText
                        xLocation = tb_CappedProgress.Location
                        If xLocation.X = 0 Then
                            tb_CappedProgress.Visible = False
                        Else
                            tb_CappedProgress.Visible = True
                        End If
                        CalculateAverage("CappedProgress", tb_CappedProgress)
                    End If
                End If

                ' Cumulative capped progress, the last of the MistyRose overall progress boxes.
                If Not IsNothing(DataGridView1.Columns("CumulativeCappedProgress")) Then
                    If DataGridView1.Columns("CumulativeCappedProgress").Visible Then
                        tb_CumulativeCappedProgress.Name = "tb_CumulativeCappedProgress"
                        SetPosition("CumulativeCappedProgress", tb_CumulativeCappedProgress, Color.MistyRose)
                        Me.Controls.Add(tb_CumulativeCappedProgress)
                        tb_CumulativeCappedProgress.Tag = DataGridView1.Columns("CumulativeCappedProgress").HeaderText
                        xLocation = tb_CumulativeCappedProgress.Location
                        If xLocation.X = 0 Then
                            tb_CumulativeCappedProgress.Visible = False
                        Else
                            tb_CumulativeCappedProgress.Visible = True
                        End If
                        CalculateAverage("CumulativeCappedProgress", tb_CumulativeCappedProgress)
                    End If
                End If

                If Not IsNothing(DataGridView1.Columns("DfE3Yr_Progress")) Then
                    If DataGridView1.Columns("DfE3Yr_Progress").Visible Then
                        tb_DfE3Yr_Progress.Name = "tb_DfE3Yr_Progress"
                        SetPosition("DfE3Yr_Progress", tb_DfE3Yr_Progress, Color.PaleGreen)
                        Me.Controls.Add(tb_DfE3Yr_Progress)
                        tb_DfE3Yr_Progress.Tag = DataGridView1.Columns("DfE3Yr_Progress").HeaderText
                        xLocation = tb_DfE3Yr_Progress.Location
                        If xLocation.X = 0 Then
                            tb_DfE3Yr_Progress.Visible = False

                        Else
                            tb_DfE3Yr_Progress.Visible = True
                        End If
                        ' In these forms DfE3Yr_Progress is averaged with StudentRef as the key
                        ' column. The EngMatDfE3YrAnalysis block below fills the same box with a
                        ' plain row average instead.
                        CalculateAverageofDistinctRecords("StudentRef", "DfE3Yr_Progress", tb_DfE3Yr_Progress)
                    End If
                End If

                ' First of twelve in-year progress boxes, all PeachPuff and averaged over rows.
                ' From IYProgress3 on, the Name set drops the IY part.
                If Not IsNothing(DataGridView1.Columns("IYProgress1")) Then
                    If DataGridView1.Columns("IYProgress1").Visible Then
                        tb_IYProgress1.Name = "tb_IYProgress1"
                        SetPosition("IYProgress1", tb_IYProgress1, Color.PeachPuff)
                        Me.Controls.Add(tb_IYProgress1)
                        tb_IYProgress1.Tag = DataGridView1.Columns("IYProgress1").HeaderText
                        xLocation = tb_IYProgress1.Location
                        If xLocation.X = 0 Then
                            tb_IYProgress1.Visible = False

                        Else
                            tb_IYProgress1.Visible = True
                        End If
                        CalculateAverage("IYProgress1", tb_IYProgress1)
                    End If
                End If

                ' IYProgress2 keeps the full stem in its Name, tb_IYProgress2, like IYProgress1.
                If Not IsNothing(DataGridView1.Columns("IYProgress2")) Then
                    If DataGridView1.Columns("IYProgress2").Visible Then
                        tb_IYProgress2.Name = "tb_IYProgress2"
                        SetPosition("IYProgress2", tb_IYProgress2, Color.PeachPuff)
                        Me.Controls.Add(tb_IYProgress2)
                        tb_IYProgress2.Tag = DataGridView1.Columns("IYProgress2").HeaderText
                        xLocation = tb_IYProgress2.Location
                        If xLocation.X = 0 Then
                            tb_IYProgress2.Visible = False
                        Else
                            tb_IYProgress2.Visible = True
                        End If
                        CalculateAverage("IYProgress2", tb_IYProgress2)
                    End If
                End If

                If Not IsNothing(DataGridView1.Columns("IYProgress3")) Then
                    If DataGridView1.Columns("IYProgress3").Visible Then
                        ' Any name containing "tb_" is enough for the tooltip and "n/a" loops;
                        ' they do not compare the rest of the name.
                        tb_IYProgress3.Name = "tb_Progress3"
                        SetPosition("IYProgress3", tb_IYProgress3, Color.PeachPuff)
                        Me.Controls.Add(tb_IYProgress3)
                        tb_IYProgress3.Tag = DataGridView1.Columns("IYProgress3").HeaderText
                        xLocation = tb_IYProgress3.Location
                        If xLocation.X = 0 Then
                            tb_IYProgress3.Visible = False
                        Else
                            tb_IYProgress3.Visible = True
                        End If
                        CalculateAverage("IYProgress3", tb_IYProgress3)
                    End If
                End If

                If Not IsNothing(DataGridView1.Columns("IYProgress4")) Then
                    If DataGridView1.Columns("IYProgress4").Visible Then
                        ' Me.Controls lookups by key match on Name, so this box is found under
                        ' "tb_Progress4", not under its field name.
                        tb_IYProgress4.Name = "tb_Progress4"
                        SetPosition("IYProgress4", tb_IYProgress4, Color.PeachPuff)
                        Me.Controls.Add(tb_IYProgress4)
                        tb_IYProgress4.Tag = DataGridView1.Columns("IYProgress4").HeaderText
                        xLocation = tb_IYProgress4.Location
                        If xLocation.X = 0 Then
                            tb_IYProgress4.Visible = False
                        Else
                            tb_IYProgress4.Visible = True
                        End If
                        CalculateAverage("IYProgress4", tb_IYProgress4)
                    End If
                End If

                If Not IsNothing(DataGridView1.Columns("IYProgress5")) Then
                    If DataGridView1.Columns("IYProgress5").Visible Then
                        ' Named tb_Progress5 and averaged from IYProgress5. Only the tb_ part of
                        ' the Name matters to the scans in this method.
                        tb_IYProgress5.Name = "tb_Progress5"
                        SetPosition("IYProgress5", tb_IYProgress5, Color.PeachPuff)
                        Me.Controls.Add(tb_IYProgress5)
                        tb_IYProgress5.Tag = DataGridView1.Columns("IYProgress5").HeaderText
                        xLocation = tb_IYProgress5.Location
                        If xLocation.X = 0 Then
                            tb_IYProgress5.Visible = False
                        Else
                            tb_IYProgress5.Visible = True
                        End If
                        CalculateAverage("IYProgress5", tb_IYProgress5)
                    End If
                End If

                If Not IsNothing(DataGridView1.Columns("IYProgress6")) Then
                    If DataGridView1.Columns("IYProgress6").Visible Then
                        ' Sixth in-year progress box, PeachPuff and averaged over rows.
                        tb_IYProgress6.Name = "tb_Progress6"
                        SetPosition("IYProgress6", tb_IYProgress6, Color.PeachPuff)
                        Me.Controls.Add(tb_IYProgress6)
                        tb_IYProgress6.Tag = DataGridView1.Columns("IYProgress6").HeaderText
                        xLocation = tb_IYProgress6.Location
                        If xLocation.X = 0 Then
                            tb_IYProgress6.Visible = False
                        Else
                            tb_IYProgress6.Visible = True
                        End If
                        CalculateAverage("IYProgress6", tb_IYProgress6)
                    End If
                End If

                If Not IsNothing(DataGridView1.Columns("IYProgress7")) Then
                    If DataGridView1.Columns("IYProgress7").Visible Then
                        ' Seventh in-year progress box. It is placed against the IYProgress7
                        ' column, whatever its Name says.
                        tb_IYProgress7.Name = "tb_Progress7"
                        SetPosition("IYProgress7", tb_IYProgress7, Color.PeachPuff)
                        Me.Controls.Add(tb_IYProgress7)
                        tb_IYProgress7.Tag = DataGridView1.Columns("IYProgress7").HeaderText
                        xLocation = tb_IYProgress7.Location
                        If xLocation.X = 0 Then
                            tb_IYProgress7.Visible = False
                        Else
                            tb_IYProgress7.Visible = True
                        End If
                        CalculateAverage("IYProgress7", tb_IYProgress7)
                    End If
                End If

                If Not IsNothing(DataGridView1.Columns("IYProgress8")) Then
                    If DataGridView1.Columns("IYProgress8").Visible Then
                        ' Eighth in-year progress box, averaged from IYProgress8.
                        tb_IYProgress8.Name = "tb_Progress8"
                        SetPosition("IYProgress8", tb_IYProgress8, Color.PeachPuff)
                        Me.Controls.Add(tb_IYProgress8)
                        tb_IYProgress8.Tag = DataGridView1.Columns("IYProgress8").HeaderText
                        xLocation = tb_IYProgress8.Location
                        If xLocation.X = 0 Then
                            tb_IYProgress8.Visible = False
                        Else
                            tb_IYProgress8.Visible = True
                        End If
                        CalculateAverage("IYProgress8", tb_IYProgress8)
                    End If
                End If

                If Not IsNothing(DataGridView1.Columns("IYProgress9")) Then
                    If DataGridView1.Columns("IYProgress9").Visible Then
                        ' Ninth in-year progress box, with the same steps as the rest of the run.
                        tb_IYProgress9.Name = "tb_Progress9"
                        SetPosition("IYProgress9", tb_IYProgress9, Color.PeachPuff)
                        Me.Controls.Add(tb_IYProgress9)
                        tb_IYProgress9.Tag = DataGridView1.Columns("IYProgress9").HeaderText
                        xLocation = tb_IYProgress9.Location
                        If xLocation.X = 0 Then
                            tb_IYProgress9.Visible = False
                        Else
                            tb_IYProgress9.Visible = True
                        End If
                        CalculateAverage("IYProgress9", tb_IYProgress9)
                    End If
                End If

                If Not IsNothing(DataGridView1.Columns("IYProgress10")) Then
                    If DataGridView1.Columns("IYProgress10").Visible Then
                        ' Tenth in-year progress box, named tb_Progress10.
                        tb_IYProgress10.Name = "tb_Progress10"
                        SetPosition("IYProgress10", tb_IYProgress10, Color.PeachPuff)
                        Me.Controls.Add(tb_IYProgress10)
                        tb_IYProgress10.Tag = DataGridView1.Columns("IYProgress10").HeaderText
                        xLocation = tb_IYProgress10.Location
                        If xLocation.X = 0 Then
                            tb_IYProgress10.Visible = False
                        Else
                            tb_IYProgress10.Visible = True
                        End If
                        CalculateAverage("IYProgress10", tb_IYProgress10)
                    End If
                End If

                If Not IsNothing(DataGridView1.Columns("IYProgress11")) Then
                    If DataGridView1.Columns("IYProgress11").Visible Then
                        ' Eleventh in-year progress box, averaged over rows.
                        tb_IYProgress11.Name = "tb_Progress11"
                        SetPosition("IYProgress11", tb_IYProgress11, Color.PeachPuff)
                        Me.Controls.Add(tb_IYProgress11)
                        tb_IYProgress11.Tag = DataGridView1.Columns("IYProgress11").HeaderText
                        xLocation = tb_IYProgress11.Location
                        If xLocation.X = 0 Then
                            tb_IYProgress11.Visible = False
                        Else
                            tb_IYProgress11.Visible = True
                        End If
                        CalculateAverage("IYProgress11", tb_IYProgress11)
                    End If
                End If

                If Not IsNothing(DataGridView1.Columns("IYProgress12")) Then
                    If DataGridView1.Columns("IYProgress12").Visible Then
                        ' Last of the twelve in-year progress boxes. The cumulative run follows.
                        tb_IYProgress12.Name = "tb_Progress12"
                        SetPosition("IYProgress12", tb_IYProgress12, Color.PeachPuff)
                        Me.Controls.Add(tb_IYProgress12)
                        tb_IYProgress12.Tag = DataGridView1.Columns("IYProgress12").HeaderText
                        xLocation = tb_IYProgress12.Location
                        If xLocation.X = 0 Then
                            tb_IYProgress12.Visible = False
                        Else
                            tb_IYProgress12.Visible = True
                        End If
                        CalculateAverage("IYProgress12", tb_IYProgress12)
                    End If
                End If

                If Not IsNothing(DataGridView1.Columns("CumulativeIYProgress1")) Then
                    If DataGridView1.Columns("CumulativeIYProgress1").Visible Then
                        ' First cumulative in-year box. Like the second, its Name keeps the IY
                        ' part. From the third on, the Name becomes tb_CumulativeProgress followed
                        ' by the number.
                        tb_CumulativeIYProgress1.Name = "tb_CumulativeIYProgress1"
                        SetPosition("CumulativeIYProgress1", tb_CumulativeIYProgress1, Color.PeachPuff)
                        Me.Controls.Add(tb_CumulativeIYProgress1)
                        tb_CumulativeIYProgress1.Tag = DataGridView1.Columns("CumulativeIYProgress1").HeaderText
                        xLocation = tb_CumulativeIYProgress1.Location
                        If xLocation.X = 0 Then
                            tb_CumulativeIYProgress1.Visible = False
                        Else
                            tb_CumulativeIYProgress1.Visible = True
                        End If
                        CalculateAverage("CumulativeIYProgress1", tb_CumulativeIYProgress1)
                    End If
                End If

                If Not IsNothing(DataGridView1.Columns("CumulativeIYProgress2")) Then
                    If DataGridView1.Columns("CumulativeIYProgress2").Visible Then
                        ' Second cumulative in-year box, named tb_CumulativeIYProgress2 and
                        ' averaged over rows.
                        tb_CumulativeIYProgress2.Name = "tb_CumulativeIYProgress2"
                        SetPosition("CumulativeIYProgress2", tb_CumulativeIYProgress2, Color.PeachPuff)
                        Me.Controls.Add(tb_CumulativeIYProgress2)
                        tb_CumulativeIYProgress2.Tag = DataGridView1.Columns("CumulativeIYProgress2").HeaderText
                        xLocation = tb_CumulativeIYProgress2.Location
                        If xLocation.X = 0 Then
                            tb_CumulativeIYProgress2.Visible = False
                        Else
                            tb_CumulativeIYProgress2.Visible = True
                        End If
                        CalculateAverage("CumulativeIYProgress2", tb_CumulativeIYProgress2)
                    End If
                End If

                If Not IsNothing(DataGridView1.Columns("CumulativeIYProgress3")) Then
                    If DataGridView1.Columns("CumulativeIYProgress3").Visible Then
                        ' Named tb_CumulativeProgress3, which differs from tb_CumulativeProgress
                        ' used for the overall cumulative box above only by the trailing number.
                        tb_CumulativeIYProgress3.Name = "tb_CumulativeProgress3"
                        SetPosition("CumulativeIYProgress3", tb_CumulativeIYProgress3, Color.PeachPuff)
                        Me.Controls.Add(tb_CumulativeIYProgress3)
                        tb_CumulativeIYProgress3.Tag = DataGridView1.Columns("CumulativeIYProgress3").HeaderText
                        xLocation = tb_CumulativeIYProgress3.Location
                        If xLocation.X = 0 Then
                            tb_CumulativeIYProgress3.Visible = False
                        Else
                            tb_CumulativeIYProgress3.Visible = True
                        End If
                        CalculateAverage("CumulativeIYProgress3", tb_CumulativeIYProgress3)
                    End If
                End If


                If Not IsNothing(DataGridView1.Columns("CumulativeIYProgress4")) Then
                    If DataGridView1.Columns("CumulativeIYProgress4").Visible Then
                        ' Fourth cumulative in-year box, PeachPuff and averaged.
                        tb_CumulativeIYProgress4.Name = "tb_CumulativeProgress4"
                        SetPosition("CumulativeIYProgress4", tb_CumulativeIYProgress4, Color.PeachPuff)
                        Me.Controls.Add(tb_CumulativeIYProgress4)
                        tb_CumulativeIYProgress4.Tag = DataGridView1.Columns("CumulativeIYProgress4").HeaderText
                        xLocation = tb_CumulativeIYProgress4.Location
                        If xLocation.X = 0 Then
                            tb_CumulativeIYProgress4.Visible = False
                        Else
                            tb_CumulativeIYProgress4.Visible = True
                        End If
                        CalculateAverage("CumulativeIYProgress4", tb_CumulativeIYProgress4)
                    End If
                End If


                If Not IsNothing(DataGridView1.Columns("CumulativeIYProgress5")) Then
                    If DataGridView1.Columns("CumulativeIYProgress5").Visible Then
                        ' Fifth cumulative in-year box, placed against CumulativeIYProgress5.
                        tb_CumulativeIYProgress5.Name = "tb_CumulativeProgress5"
                        SetPosition("CumulativeIYProgress5", tb_CumulativeIYProgress5, Color.PeachPuff)
                        Me.Controls.Add(tb_CumulativeIYProgress5)
                        tb_CumulativeIYProgress5.Tag = DataGridView1.Columns("CumulativeIYProgress5").HeaderText
                        xLocation = tb_CumulativeIYProgress5.Location
                        If xLocation.X = 0 Then
                            tb_CumulativeIYProgress5.Visible = False
                        Else
                            tb_CumulativeIYProgress5.Visible = True
                        End If
                        CalculateAverage("CumulativeIYProgress5", tb_CumulativeIYProgress5)
                    End If
                End If


                If Not IsNothing(DataGridView1.Columns("CumulativeIYProgress6")) Then
                    If DataGridView1.Columns("CumulativeIYProgress6").Visible Then
                        ' Sixth cumulative in-year box.
                        tb_CumulativeIYProgress6.Name = "tb_CumulativeProgress6"
                        SetPosition("CumulativeIYProgress6", tb_CumulativeIYProgress6, Color.PeachPuff)
                        Me.Controls.Add(tb_CumulativeIYProgress6)
                        tb_CumulativeIYProgress6.Tag = DataGridView1.Columns("CumulativeIYProgress6").HeaderText
                        xLocation = tb_CumulativeIYProgress6.Location
                        If xLocation.X = 0 Then
                            tb_CumulativeIYProgress6.Visible = False
                        Else
                            tb_CumulativeIYProgress6.Visible = True
                        End If
                        CalculateAverage("CumulativeIYProgress6", tb_CumulativeIYProgress6)
                    End If
                End If

                If Not IsNothing(DataGridView1.Columns("CumulativeIYProgress7")) Then
                    If DataGridView1.Columns("CumulativeIYProgress7").Visible Then
                        ' Seventh cumulative in-year box, averaged from CumulativeIYProgress7.
                        tb_CumulativeIYProgress7.Name = "tb_CumulativeProgress7"
                        SetPosition("CumulativeIYProgress7", tb_CumulativeIYProgress7, Color.PeachPuff)
                        Me.Controls.Add(tb_CumulativeIYProgress7)
                        tb_CumulativeIYProgress7.Tag = DataGridView1.Columns("CumulativeIYProgress7").HeaderText
                        xLocation = tb_CumulativeIYProgress7.Location
                        If xLocation.X = 0 Then
                            tb_CumulativeIYProgress7.Visible = False
                        Else
                            tb_CumulativeIYProgress7.Visible = True
                        End If
                        CalculateAverage("CumulativeIYProgress7", tb_CumulativeIYProgress7)
                    End If
                End If


                If Not IsNothing(DataGridView1.Columns("CumulativeIYProgress8")) Then
                    If DataGridView1.Columns("CumulativeIYProgress8").Visible Then
                        ' Eighth cumulative in-year box.
                        tb_CumulativeIYProgress8.Name = "tb_CumulativeProgress8"
                        SetPosition("CumulativeIYProgress8", tb_CumulativeIYProgress8, Color.PeachPuff)
                        Me.Controls.Add(tb_CumulativeIYProgress8)
                        tb_CumulativeIYProgress8.Tag = DataGridView1.Columns("CumulativeIYProgress8").HeaderText
                        xLocation = tb_CumulativeIYProgress8.Location
                        If xLocation.X = 0 Then
                            tb_CumulativeIYProgress8.Visible = False
                        Else
                            tb_CumulativeIYProgress8.Visible = True
                        End If
                        CalculateAverage("CumulativeIYProgress8", tb_CumulativeIYProgress8)
                    End If
                End If


                If Not IsNothing(DataGridView1.Columns("CumulativeIYProgress9")) Then
                    If DataGridView1.Columns("CumulativeIYProgress9").Visible Then
                        ' Ninth cumulative in-year box, with the same steps as the others.
                        tb_CumulativeIYProgress9.Name = "tb_CumulativeProgress9"
                        SetPosition("CumulativeIYProgress9", tb_CumulativeIYProgress9, Color.PeachPuff)
                        Me.Controls.Add(tb_CumulativeIYProgress9)
                        tb_CumulativeIYProgress9.Tag = DataGridView1.Columns("CumulativeIYProgress9").HeaderText
                        xLocation = tb_CumulativeIYProgress9.Location
                        If xLocation.X = 0 Then
                            tb_CumulativeIYProgress9.Visible = False
                        Else
                            tb_CumulativeIYProgress9.Visible = True
                        End If
                        CalculateAverage("CumulativeIYProgress9", tb_CumulativeIYProgress9)
                    End If
                End If


                If Not IsNothing(DataGridView1.Columns("CumulativeIYProgress10")) Then
                    If DataGridView1.Columns("CumulativeIYProgress10").Visible Then
                        ' Tenth cumulative in-year box.
                        tb_CumulativeIYProgress10.Name = "tb_CumulativeProgress10"
                        SetPosition("CumulativeIYProgress10", tb_CumulativeIYProgress10, Color.PeachPuff)
                        Me.Controls.Add(tb_CumulativeIYProgress10)
                        tb_CumulativeIYProgress10.Tag = DataGridView1.Columns("CumulativeIYProgress10").HeaderText
                        xLocation = tb_CumulativeIYProgress10.Location
                        If xLocation.X = 0 Then
                            tb_CumulativeIYProgress10.Visible = False
                        Else
                            tb_CumulativeIYProgress10.Visible = True
                        End If
                        CalculateAverage("CumulativeIYProgress10", tb_CumulativeIYProgress10)
                    End If
                End If


                If Not IsNothing(DataGridView1.Columns("CumulativeIYProgress11")) Then
                    If DataGridView1.Columns("CumulativeIYProgress11").Visible Then
                        ' Eleventh cumulative in-year box.
                        tb_CumulativeIYProgress11.Name = "tb_CumulativeProgress11"
                        SetPosition("CumulativeIYProgress11", tb_CumulativeIYProgress11, Color.PeachPuff)
                        Me.Controls.Add(tb_CumulativeIYProgress11)
                        tb_CumulativeIYProgress11.Tag = DataGridView1.Columns("CumulativeIYProgress11").HeaderText
                        xLocation = tb_CumulativeIYProgress11.Location
                        If xLocation.X = 0 Then
                            tb_CumulativeIYProgress11.Visible = False
                        Else
                            tb_CumulativeIYProgress11.Visible = True
                        End If
                        CalculateAverage("CumulativeIYProgress11", tb_CumulativeIYProgress11)
                    End If
                End If


                If Not IsNothing(DataGridView1.Columns("CumulativeIYProgress12")) Then
                    If DataGridView1.Columns("CumulativeIYProgress12").Visible Then
                        ' Last numbered cumulative in-year box.
                        tb_CumulativeIYProgress12.Name = "tb_CumulativeProgress12"
                        SetPosition("CumulativeIYProgress12", tb_CumulativeIYProgress12, Color.PeachPuff)
                        Me.Controls.Add(tb_CumulativeIYProgress12)
                        tb_CumulativeIYProgress12.Tag = DataGridView1.Columns("CumulativeIYProgress12").HeaderText
                        xLocation = tb_CumulativeIYProgress12.Location
                        If xLocation.X = 0 Then
                            tb_CumulativeIYProgress12.Visible = False
                        Else
                            tb_CumulativeIYProgress12.Visible = True
                        End If
                        CalculateAverage("CumulativeIYProgress12", tb_CumulativeIYProgress12)
                    End If
                End If

                If Not IsNothing(DataGridView1.Columns("IYProgressMostRecent")) Then
                    If DataGridView1.Columns("IYProgressMostRecent").Visible Then
                        ' The most-recent in-year box is named tb_ProgressMostRecent and averaged
                        ' from IYProgressMostRecent.
                        tb_IYProgressMostRecent.Name = "tb_ProgressMostRecent"
                        SetPosition("IYProgressMostRecent", tb_IYProgressMostRecent, Color.PeachPuff)
                        Me.Controls.Add(tb_IYProgressMostRecent)
                        tb_IYProgressMostRecent.Tag = DataGridView1.Columns("IYProgressMostRecent").HeaderText
                        xLocation = tb_IYProgressMostRecent.Location
                        If xLocation.X = 0 Then
                            tb_IYProgressMostRecent.Visible = False
                        Else
                            tb_IYProgressMostRecent.Visible = True
                        End If
                        CalculateAverage("IYProgressMostRecent", tb_IYProgressMostRecent)
                    End If
                End If

                If Not IsNothing(DataGridView1.Columns("CumulativeIYProgressMostRecent")) Then
                    If DataGridView1.Columns("CumulativeIYProgressMostRecent").Visible Then
                        ' Last box of the EngMat in-year forms, named
                        ' tb_CumulativeProgressMostRecent and averaged over rows.
                        tb_CumulativeIYProgressMostRecent.Name = "tb_CumulativeProgressMostRecent"
                        SetPosition("CumulativeIYProgressMostRecent", tb_CumulativeIYProgressMostRecent, Color.PeachPuff)
                        Me.Controls.Add(tb_CumulativeIYProgressMostRecent)
                        tb_CumulativeIYProgressMostRecent.Tag = DataGridView1.Columns("CumulativeIYProgressMostRecent").HeaderText
                        xLocation = tb_CumulativeIYProgressMostRecent.Location
                        If xLocation.X = 0 Then
                            tb_CumulativeIYProgressMostRecent.Visible = False
                        Else
                            tb_CumulativeIYProgressMostRecent.Visible = True
                        End If
                        CalculateAverage("CumulativeIYProgressMostRecent", tb_CumulativeIYProgressMostRecent)
                    End If
                End If

            End If

            ' The information image is hidden for this form too.
            If mParentGridForm.Name = "EngMatDfE3YrAnalysis" Then
                ' The image is hidden for this form as for the other EngMat forms.
                ' EngMatDfE3YrAnalysis is a different name from the two above, so only one of
                ' these blocks runs in a pass.
                ImgInformation.Visible = False
                ' LavenderBlush and a plain row average of CappedOverallProgress. This box is
                ' filled only for this form.
                If Not IsNothing(DataGridView1.Columns("CappedOverallProgress")) Then
                    If DataGridView1.Columns("CappedOverallProgress").Visible Then
                        tb_CappedOverallProgress.Name = "tb_CappedOverallProgress"
                        SetPosition("CappedOverallProgress", tb_CappedOverallProgress, Color.LavenderBlush)
                        Me.Controls.Add(tb_CappedOverallProgress)
                        tb_CappedOverallProgress.Tag = DataGridView1.Columns("CappedOverallProgress").HeaderText
                        xLocation = tb_CappedOverallProgress.Location
                        If xLocation.X = 0 Then
                            tb_CappedOverallProgress.Visible = False
                        Else
                            tb_CappedOverallProgress.Visible = True
                        End If
                        CalculateAverage("CappedOverallProgress", tb_CappedOverallProgress)
                    End If
                End If
                If Not IsNothing(DataGridView1.Columns("DfE3Yr_Progress")) Then
                    If DataGridView1.Columns("DfE3Yr_Progress").Visible Then
                        tb_DfE3Yr_Progress.Name = "tb_DfE3Yr_Progress"
                        SetPosition("DfE3Yr_Progress", tb_DfE3Yr_Progress, Color.PaleGreen)
                        Me.Controls.Add(tb_DfE3Yr_Progress)
                        tb_DfE3Yr_Progress.Tag = DataGridView1.Columns("DfE3Yr_Progress").HeaderText
                        xLocation = tb_DfE3Yr_Progress.Location
                        If xLocation.X = 0 Then
                            tb_DfE3Yr_Progress.Visible = False
                        Else
                            tb_DfE3Yr_Progress.Visible = True
                        End If
                        ' This is the same box as the DfE3Yr_Progress box in the EngMat block
                        ' above, but here it takes a plain average over all rows instead of keying
                        ' on StudentRef.
                        CalculateAverage("DfE3Yr_Progress", tb_DfE3Yr_Progress)
                    End If
                End If
                ' PaleGreen like DfE3Yr_Progress and averaged over rows. It closes the last
                ' form-specific block.
                If Not IsNothing(DataGridView1.Columns("College_vs_DfE_Progress")) Then
                    If DataGridView1.Columns("College_vs_DfE_Progress").Visible Then
                        tb_College_vs_DfE_Progress.Name = "tb_College_vs_DfE_Progress"
                        SetPosition("College_vs_DfE_Progress", tb_College_vs_DfE_Progress, Color.PaleGreen)
                        Me.Controls.Add(tb_College_vs_DfE_Progress)
                        tb_College_vs_DfE_Progress.Tag = DataGridView1.Columns("College_vs_DfE_Progress").HeaderText
                        xLocation = tb_College_vs_DfE_Progress.Location
                        If xLocation.X = 0 Then
                            tb_College_vs_DfE_Progress.Visible = False
                        Else
                            tb_College_vs_DfE_Progress.Visible = True
                        End If
                        CalculateAverage("College_vs_DfE_Progress", tb_College_vs_DfE_Progress)
                    End If
                End If
            End If

            'select cell to paint footer column correctly!
            RemoveHandler DataGridView1.CellPainting, AddressOf DataGridView1_CellPainting
            ' Removing before adding means repeated calls leave one subscription rather than one
            ' per call. RemoveHandler on a handler that is not attached does nothing, so the first
            ' call is unaffected.
            AddHandler DataGridView1.CellPainting, AddressOf DataGridView1_CellPainting

        Else  'number of rows exceeds limit for displaying footer

            ' This branch runs only when the limit is not 0 and the row count is above it. The
            ' notice quotes the limit, so a limit of 500 with 620 rows reads "... exceeds limit
            ' (500)."
            lblrecordLimit.Visible = True
            ' The label is shown here, and the in-limit branch does not touch lblrecordLimit, so
            ' it is left as it is on a later in-limit call.
            lblrecordLimit.Text = "Colours and Totals not displayed because number of records exceeds limit (" & mGridColour_FooterLimit.ToString & ").  See System Values."

            ' Declared As Object, so Name and Text are bound at run time rather than checked when
            ' compiling. Every Control has both members.
            Dim footerControl As Object
            ' With mShowFooter False nothing is set to "n/a", and the boxes keep whatever they
            ' last showed.
            If mShowFooter Then
                ' For this form only the direct children of Panel1 are scanned.
                If mParentGridForm.Name = "Est_Act_VAAnalysis" Then 'Panel1 holds footer controls
                    ' Each child of Panel1 is visited, whatever its type. The late-bound Name and
                    ' Text calls need Option Strict Off to compile.
                    For Each footerControl In Panel1.Controls
                        ' Only Text changes. Colour, position and visibility stay as the last
                        ' in-limit pass left them.
                        If InStr(footerControl.Name.ToString, "tb_") > 0 Then
                            ' Any control whose Name contains tb_ is set, not only TextBoxes. The
                            ' in-limit tooltip loop, by contrast, checks for the exact TextBox
                            ' type.
                            footerControl.Text = "n/a"
                        End If
                    Next

                Else
                    'footer controls in 'main body' part of display
                    For Each bodyControl As Object In Me.Controls
                        ' Only direct children of this control are scanned. Boxes inside a
                        ' container such as Panel1 are not reached here.
                        If InStr(bodyControl.Name.ToString, "tb_") > 0 Then
                            ' Every direct child with tb_ in its Name gets "n/a", including the
                            ' grouping and EngMat boxes added to Me.Controls in earlier in-limit
                            ' passes.
                            bodyControl.Text = "n/a"
                        End If
                    Next
                End If
            End If


        End If




    End Sub
#End Region

End Class
