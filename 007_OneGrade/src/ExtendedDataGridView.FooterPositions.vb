' Lines up textboxes with the matching columns of DataGridView1, one textbox per known column
' name, and hands SetPosition the column name, the textbox and a fixed background colour. A single
' routine checks each column name in turn and acts only if the grid holds a column of that name
' when it is called. Two pieces of class state decide which blocks run. mShowOrigAdj turns the
' Orig/Adj comparison columns on or off and changes the colour of the prior-year estimate columns.
' The Name of mParentGridForm turns on extra groups of columns for particular screens. A few
' columns also get a call to SetPositionofInfo or SetPositionofEnrolmentGradeInfo, and one image
' has its visibility switched.
Imports System.Data.SqlClient

Partial Public Class ExtendedDataGridView
    Inherits UserControl

    ''' <summary>
    ''' Reads mShowOrigAdj and mParentGridForm.Name but changes neither. DataGridView1 must hold its
    ''' columns and mParentGridForm must be assigned before this runs, because mParentGridForm.Name
    ''' is read with no Nothing check. A textbox whose column is absent, or whose block is switched
    ''' off, is not touched by this method, so it keeps whatever position, colour and visibility it
    ''' already had.
    ''' </summary>
    Private Sub PositionTextboxes()
        'move the internal textboxes to line up with the appropriate columns
        If Not IsNothing(DataGridView1.Columns("CountOfEnrol")) Then
            SetPosition("CountOfEnrol", tb_CountOfEnrol, Color.LightCyan)
        End If
        ' LightCyan is passed for CountOfEnrol, CountOfStudent, CountofIYEnrol and each
        ' CountofIYEnrolPointN. The CountofEnrolsWith columns near the end of the grouping section
        ' take other colours.
        If Not IsNothing(DataGridView1.Columns("CountOfStudent")) Then
            SetPosition("CountOfStudent", tb_CountOfStudent, Color.LightCyan)
        End If
        ' In this first section, each SetPositionofInfo call sits inside the existence check for
        ' its own column, so it is only reached with a column name the grid holds.
        If Not IsNothing(DataGridView1.Columns("GroupingValueAddedScore")) Then
            SetPosition("GroupingValueAddedScore", tb_GroupingValueAddedScore, Color.PaleGreen)
            ' SetPositionofInfo receives only the column name, with no textbox or colour, and is
            ' called after SetPosition for the same column. It is reached here for
            ' GroupingValueAddedScore, PriorAttainmentGCSEOnly2dp and QOEPoints_College, and for
            ' Diff on two screens further down.
            SetPositionofInfo("GroupingValueAddedScore")
        End If
        ' The PriorAttainment, EstimatedPoints, ActualPoints and ValueAddedScore columns with the
        ' 2dp suffix all take PaleGreen. GroupingValueAddedScore above and the L3VAStu columns
        ' below share the same colour.
        If Not IsNothing(DataGridView1.Columns("PriorAttainmentGCSEOnly2dp")) Then
            SetPosition("PriorAttainmentGCSEOnly2dp", tb_PriorAttainmentGCSEOnly2dp, Color.PaleGreen)
            SetPositionofInfo("PriorAttainmentGCSEOnly2dp")
        End If
        If Not IsNothing(DataGridView1.Columns("PriorAttainmentAll2dp")) Then
            SetPosition("PriorAttainmentAll2dp", tb_PriorAttainmentAll2dp, Color.PaleGreen)
        End If
        If Not IsNothing(DataGridView1.Columns("EstimatedPoints2dp")) Then
            SetPosition("EstimatedPoints2dp", tb_EstimatedPoints2dp, Color.PaleGreen)
        End If
        If Not IsNothing(DataGridView1.Columns("ActualPoints2dp")) Then
            SetPosition("ActualPoints2dp", tb_ActualPoints2dp, Color.PaleGreen)
        End If
        If Not IsNothing(DataGridView1.Columns("ValueAddedScore2dp")) Then
            SetPosition("ValueAddedScore2dp", tb_ValueAddedScore2dp, Color.PaleGreen)
        End If
        ' The QOE points columns split by colour: the two _College columns take PowderBlue and the
        ' two _Final columns take PaleGreen. The Grouping copies of these four in the
        ' L3VAAnalysisAllGrouping section keep the same split.
        If Not IsNothing(DataGridView1.Columns("QOEPoints_College")) Then
            SetPosition("QOEPoints_College", tb_QOEPoints_College, Color.PowderBlue)
            SetPositionofInfo("QOEPoints_College")
        End If
        If Not IsNothing(DataGridView1.Columns("QOEPoints_GCSE_College")) Then
            SetPosition("QOEPoints_GCSE_College", tb_QOEPoints_GCSE_College, Color.PowderBlue)
        End If
        If Not IsNothing(DataGridView1.Columns("QOEPoints_Final")) Then
            SetPosition("QOEPoints_Final", tb_QOEPoints_Final, Color.PaleGreen)
        End If
        If Not IsNothing(DataGridView1.Columns("QOEPoints_GCSE_Final")) Then
            SetPosition("QOEPoints_GCSE_Final", tb_QOEPoints_GCSE_Final, Color.PaleGreen)
        End If
        ' mShowOrigAdj decides two things in this method: the background colour of the three
        ' EstPoints_AcYrMinN textboxes, and, in the later blocks that test it, whether any
        ' _vs_Orig or _vs_Adj textbox is positioned at all. For example, with mShowOrigAdj True
        ' and an EstPoints_AcYrMin1 column present, that textbox is placed with White; with
        ' mShowOrigAdj False, the same column gets LemonChiffon.
        If mShowOrigAdj = True Then
            If Not IsNothing(DataGridView1.Columns("EstPoints_AcYrMin3")) Then
                SetPosition("EstPoints_AcYrMin3", tb_EstPoints_AcYrMin3, Color.White)
            End If
            If Not IsNothing(DataGridView1.Columns("EstPoints_AcYrMin2")) Then
                SetPosition("EstPoints_AcYrMin2", tb_EstPoints_AcYrMin2, Color.White)
            End If
            If Not IsNothing(DataGridView1.Columns("EstPoints_AcYrMin1")) Then
                SetPosition("EstPoints_AcYrMin1", tb_EstPoints_AcYrMin1, Color.White)
            End If
        Else
            ' Both branches place the same three textboxes under the same guards and differ only
            ' in colour. A new AcYrMinN column has to be added to both branches, or it will be
            ' positioned in one mode only.
            If Not IsNothing(DataGridView1.Columns("EstPoints_AcYrMin3")) Then
                SetPosition("EstPoints_AcYrMin3", tb_EstPoints_AcYrMin3, Color.LemonChiffon)
            End If
            If Not IsNothing(DataGridView1.Columns("EstPoints_AcYrMin2")) Then
                SetPosition("EstPoints_AcYrMin2", tb_EstPoints_AcYrMin2, Color.LemonChiffon)
            End If
            If Not IsNothing(DataGridView1.Columns("EstPoints_AcYrMin1")) Then
                SetPosition("EstPoints_AcYrMin1", tb_EstPoints_AcYrMin1, Color.LemonChiffon)
            End If
        End If
        ' The L3VAStu estimate, actual and value-added columns sit outside any mShowOrigAdj test,
        ' so they are positioned in either mode whenever the grid holds them.
        If Not IsNothing(DataGridView1.Columns("EstPoints_L3VAStu")) Then
            SetPosition("EstPoints_L3VAStu", tb_EstPoints_L3VAStu, Color.PaleGreen)
        End If
        If Not IsNothing(DataGridView1.Columns("ActPoints_L3VAStu")) Then
            SetPosition("ActPoints_L3VAStu", tb_ActPoints_L3VAStu, Color.PaleGreen)
        End If
        ' When mShowOrigAdj is False, VAScore_vs_Orig and VAScore_vs_Adj are skipped even if the
        ' grid holds them. Thistle for the Orig comparison and LemonChiffon for the Adj comparison
        ' is the same pairing used again for Point1 to Point4 and for IYMostRecent.
        If mShowOrigAdj = True Then
            If Not IsNothing(DataGridView1.Columns("VAScore_vs_Orig")) Then
                SetPosition("VAScore_vs_Orig", tb_VAScore_vs_Orig, Color.Thistle)
            End If
            If Not IsNothing(DataGridView1.Columns("VAScore_vs_Adj")) Then
                SetPosition("VAScore_vs_Adj", tb_VAScore_vs_Adj, Color.LemonChiffon)
            End If
        End If
        If Not IsNothing(DataGridView1.Columns("VAScore_L3VAStu")) Then
            SetPosition("VAScore_L3VAStu", tb_VAScore_L3VAStu, Color.PaleGreen)
        End If
        ' Unlike the other Orig/Adj pairs, both EnrolmentGradeVAScore comparisons take PeachPuff
        ' instead of Thistle and LemonChiffon. This is the same colour as the EnrolmentPoints
        ' textbox placed next.
        If mShowOrigAdj = True Then
            If Not IsNothing(DataGridView1.Columns("EnrolmentGradeVAScore_vs_Orig")) Then
                SetPosition("EnrolmentGradeVAScore_vs_Orig", tb_EnrolmentGradeVAScore_vs_Orig, Color.PeachPuff)
            End If
            If Not IsNothing(DataGridView1.Columns("EnrolmentGradeVAScore_vs_Adj")) Then
                SetPosition("EnrolmentGradeVAScore_vs_Adj", tb_EnrolmentGradeVAScore_vs_Adj, Color.PeachPuff)
            End If
        End If
        ' EnrolmentPoints is the only column here whose block has an Else, so the visibility of
        ' ImgInformationEnrolmentGrade is set on every call: shown when the column exists and
        ' hidden when it does not.
        If Not IsNothing(DataGridView1.Columns("EnrolmentPoints")) Then
            SetPosition("EnrolmentPoints", tb_EnrolmentPoints, Color.PeachPuff)
            ' Visible is set to True before SetPositionofEnrolmentGradeInfo is called for the same
            ' column name. Within this routine, that method is reached only from this branch.
            ImgInformationEnrolmentGrade.Visible = True
            SetPositionofEnrolmentGradeInfo("EnrolmentPoints")
        Else
            ' Hiding the image here means it does not stay shown from an earlier call when the
            ' grid is later rebound without an EnrolmentPoints column. The textbox
            ' tb_EnrolmentPoints is not hidden in this branch.
            ImgInformationEnrolmentGrade.Visible = False
        End If
        ' Point1_Points to Point12_Points are all placed in LavenderBlush, each behind only its
        ' existence check. Only Point1 to Point4 are followed by _vs_Orig and _vs_Adj blocks.
        If Not IsNothing(DataGridView1.Columns("Point1_Points")) Then
            SetPosition("Point1_Points", tb_Point1_Points, Color.LavenderBlush)
        End If
        ' mShowOrigAdj is tested again for each point, so turning it off drops Point1_vs_Orig and
        ' Point1_vs_Adj but still places tb_Point1_Points. Each point's comparisons are placed
        ' directly after its own points textbox.
        If mShowOrigAdj = True Then
            If Not IsNothing(DataGridView1.Columns("Point1_vs_Orig")) Then
                SetPosition("Point1_vs_Orig", tb_Point1_vs_Orig, Color.Thistle)
            End If

            If Not IsNothing(DataGridView1.Columns("Point1_vs_Adj")) Then
                SetPosition("Point1_vs_Adj", tb_Point1_vs_Adj, Color.LemonChiffon)
            End If
        End If
        ' Point2 has the same shape as Point1: the points textbox in LavenderBlush, then Thistle
        ' for _vs_Orig and LemonChiffon for _vs_Adj, placed only while mShowOrigAdj is True.
        If Not IsNothing(DataGridView1.Columns("Point2_Points")) Then
            SetPosition("Point2_Points", tb_Point2_Points, Color.LavenderBlush)
        End If
        If mShowOrigAdj = True Then
            If Not IsNothing(DataGridView1.Columns("Point2_vs_Orig")) Then
                SetPosition("Point2_vs_Orig", tb_Point2_vs_Orig, Color.Thistle)
            End If

            If Not IsNothing(DataGridView1.Columns("Point2_vs_Adj")) Then
                SetPosition("Point2_vs_Adj", tb_Point2_vs_Adj, Color.LemonChiffon)
            End If
        End If
        If Not IsNothing(DataGridView1.Columns("Point3_Points")) Then
            SetPosition("Point3_Points", tb_Point3_Points, Color.LavenderBlush)
        End If
        If mShowOrigAdj = True Then
            If Not IsNothing(DataGridView1.Columns("Point3_vs_Orig")) Then
                SetPosition("Point3_vs_Orig", tb_Point3_vs_Orig, Color.Thistle)
            End If

            If Not IsNothing(DataGridView1.Columns("Point3_vs_Adj")) Then
                SetPosition("Point3_vs_Adj", tb_Point3_vs_Adj, Color.LemonChiffon)
            End If
        End If
        If Not IsNothing(DataGridView1.Columns("Point4_Points")) Then
            SetPosition("Point4_Points", tb_Point4_Points, Color.LavenderBlush)
        End If
        If mShowOrigAdj = True Then
            If Not IsNothing(DataGridView1.Columns("Point4_vs_Orig")) Then
                SetPosition("Point4_vs_Orig", tb_Point4_vs_Orig, Color.Thistle)
            End If

            If Not IsNothing(DataGridView1.Columns("Point4_vs_Adj")) Then
                SetPosition("Point4_vs_Adj", tb_Point4_vs_Adj, Color.LemonChiffon)
            End If
        End If
        ' From Point5 to Point12 only the points textbox is positioned. A grid carrying, for
        ' example, a Point7_vs_Orig column gets no textbox for it from this method.
        If Not IsNothing(DataGridView1.Columns("Point5_Points")) Then
            SetPosition("Point5_Points", tb_Point5_Points, Color.LavenderBlush)
        End If
        If Not IsNothing(DataGridView1.Columns("Point6_Points")) Then
            SetPosition("Point6_Points", tb_Point6_Points, Color.LavenderBlush)
        End If
        If Not IsNothing(DataGridView1.Columns("Point7_Points")) Then
            SetPosition("Point7_Points", tb_Point7_Points, Color.LavenderBlush)
        End If
        If Not IsNothing(DataGridView1.Columns("Point8_Points")) Then
            SetPosition("Point8_Points", tb_Point8_Points, Color.LavenderBlush)
        End If
        If Not IsNothing(DataGridView1.Columns("Point9_Points")) Then
            SetPosition("Point9_Points", tb_Point9_Points, Color.LavenderBlush)
        End If
        If Not IsNothing(DataGridView1.Columns("Point10_Points")) Then
            SetPosition("Point10_Points", tb_Point10_Points, Color.LavenderBlush)
        End If
        If Not IsNothing(DataGridView1.Columns("Point11_Points")) Then
            SetPosition("Point11_Points", tb_Point11_Points, Color.LavenderBlush)
        End If
        If Not IsNothing(DataGridView1.Columns("Point12_Points")) Then
            SetPosition("Point12_Points", tb_Point12_Points, Color.LavenderBlush)
        End If
        ' IYMostRecentPoints follows the same pattern as Point1 to Point4: LavenderBlush for the
        ' points, then an Orig/Adj pair that is switched on by mShowOrigAdj.
        If Not IsNothing(DataGridView1.Columns("IYMostRecentPoints")) Then
            SetPosition("IYMostRecentPoints", tb_IYMostRecentPoints, Color.LavenderBlush)
        End If
        If mShowOrigAdj = True Then
            If Not IsNothing(DataGridView1.Columns("IYMostRecent_vs_Orig")) Then
                SetPosition("IYMostRecent_vs_Orig", tb_IYMostRecent_vs_Orig, Color.Thistle)
            End If

            If Not IsNothing(DataGridView1.Columns("IYMostRecent_vs_Adj")) Then
                SetPosition("IYMostRecent_vs_Adj", tb_IYMostRecent_vs_Adj, Color.LemonChiffon)
            End If
        End If
        ' Aquamarine is used for the AcYr estimate and its EnrolmentGradeVAScore comparison, and
        ' again for the Grouping versions of both in the grouping section.
        If Not IsNothing(DataGridView1.Columns("EstPoints_AcYr")) Then
            SetPosition("EstPoints_AcYr", tb_EstPoints_AcYr, Color.Aquamarine)
        End If
        If Not IsNothing(DataGridView1.Columns("EnrolmentGradeVAScore_vs_AcYr")) Then
            SetPosition("EnrolmentGradeVAScore_vs_AcYr", tb_EnrolmentGradeVAScore_vs_AcYr, Color.Aquamarine)
        End If
        ' Every _vs_MostRecent and _vs_RecentTarget column in this method takes MistyRose, as does
        ' MostRecentCollegeEstPoints. None of the blocks from here to the grouping section depend
        ' on mShowOrigAdj or on the parent form.
        If Not IsNothing(DataGridView1.Columns("MostRecentCollegeEstPoints")) Then
            SetPosition("MostRecentCollegeEstPoints", tb_MostRecentCollegeEstPoints, Color.MistyRose)
        End If
        If Not IsNothing(DataGridView1.Columns("VAScore_vs_MostRecent")) Then
            SetPosition("VAScore_vs_MostRecent", tb_VAScore_vs_MostRecent, Color.MistyRose)
        End If
        ' Unlike the Orig and Adj comparisons, the _vs_MostRecent comparison is checked for all
        ' twelve points and is placed whatever mShowOrigAdj holds. For example, with mShowOrigAdj
        ' False and a grid holding Point9_Points and Point9_vs_MostRecent, both textboxes are
        ' placed.
        If Not IsNothing(DataGridView1.Columns("Point1_vs_MostRecent")) Then
            SetPosition("Point1_vs_MostRecent", tb_Point1_vs_MostRecent, Color.MistyRose)
        End If
        If Not IsNothing(DataGridView1.Columns("Point2_vs_MostRecent")) Then
            SetPosition("Point2_vs_MostRecent", tb_Point2_vs_MostRecent, Color.MistyRose)
        End If
        If Not IsNothing(DataGridView1.Columns("Point3_vs_MostRecent")) Then
            SetPosition("Point3_vs_MostRecent", tb_Point3_vs_MostRecent, Color.MistyRose)
        End If
        If Not IsNothing(DataGridView1.Columns("Point4_vs_MostRecent")) Then
            SetPosition("Point4_vs_MostRecent", tb_Point4_vs_MostRecent, Color.MistyRose)
        End If
        If Not IsNothing(DataGridView1.Columns("Point5_vs_MostRecent")) Then
            SetPosition("Point5_vs_MostRecent", tb_Point5_vs_MostRecent, Color.MistyRose)
        End If
        If Not IsNothing(DataGridView1.Columns("Point6_vs_MostRecent")) Then
            SetPosition("Point6_vs_MostRecent", tb_Point6_vs_MostRecent, Color.MistyRose)
        End If
        If Not IsNothing(DataGridView1.Columns("Point7_vs_MostRecent")) Then
            SetPosition("Point7_vs_MostRecent", tb_Point7_vs_MostRecent, Color.MistyRose)
        End If
        If Not IsNothing(DataGridView1.Columns("Point8_vs_MostRecent")) Then
            SetPosition("Point8_vs_MostRecent", tb_Point8_vs_MostRecent, Color.MistyRose)
        End If
        If Not IsNothing(DataGridView1.Columns("Point9_vs_MostRecent")) Then
            SetPosition("Point9_vs_MostRecent", tb_Point9_vs_MostRecent, Color.MistyRose)
        End If
        If Not IsNothing(DataGridView1.Columns("Point10_vs_MostRecent")) Then
            SetPosition("Point10_vs_MostRecent", tb_Point10_vs_MostRecent, Color.MistyRose)
        End If
        If Not IsNothing(DataGridView1.Columns("Point11_vs_MostRecent")) Then
            SetPosition("Point11_vs_MostRecent", tb_Point11_vs_MostRecent, Color.MistyRose)
        End If
        If Not IsNothing(DataGridView1.Columns("Point12_vs_MostRecent")) Then
            SetPosition("Point12_vs_MostRecent", tb_Point12_vs_MostRecent, Color.MistyRose)
        End If
        ' IYMostRecent_vs_RecentTarget is the only RecentTarget comparison outside the grouping
        ' section, and it is placed in either mShowOrigAdj mode.
        If Not IsNothing(DataGridView1.Columns("IYMostRecent_vs_RecentTarget")) Then
            SetPosition("IYMostRecent_vs_RecentTarget", tb_IYMostRecent_vs_RecentTarget, Color.MistyRose)
        End If
        ' This is the last block that runs on every screen. Everything after it depends on the
        ' value of mParentGridForm.Name.
        If Not IsNothing(DataGridView1.Columns("EnrolmentGradeVAScore_vs_MostRecent")) Then
            SetPosition("EnrolmentGradeVAScore_vs_MostRecent", tb_EnrolmentGradeVAScore_vs_MostRecent, Color.MistyRose)
        End If

        ' The grouping section runs only when the parent form's Name equals
        ' L3VAAnalysisAllGrouping. On other screens its textboxes are left as they were, even if a
        ' column with a matching name is present. The test uses the form's Name property, not its
        ' visible caption.
        If mParentGridForm.Name = "L3VAAnalysisAllGrouping" Then
            ' The Grouping QOE columns use the same colours as the per-row QOE columns above:
            ' PowderBlue for the College pair and PaleGreen for the Final pair.
            If Not IsNothing(DataGridView1.Columns("GroupingQOEPoints_College")) Then
                SetPosition("GroupingQOEPoints_College", tb_GroupingQOEPoints_College, Color.PowderBlue)
            End If
            If Not IsNothing(DataGridView1.Columns("GroupingQOEPoints_GCSE_College")) Then
                SetPosition("GroupingQOEPoints_GCSE_College", tb_GroupingQOEPoints_GCSE_College, Color.PowderBlue)
            End If
            If Not IsNothing(DataGridView1.Columns("GroupingQOEPoints_Final")) Then
                SetPosition("GroupingQOEPoints_Final", tb_GroupingQOEPoints_Final, Color.PaleGreen)
            End If
            If Not IsNothing(DataGridView1.Columns("GroupingQOEPoints_GCSE_Final")) Then
                SetPosition("GroupingQOEPoints_GCSE_Final", tb_GroupingQOEPoints_GCSE_Final, Color.PaleGreen)
            End If

            ' The mShowOrigAdj colour swap for the AcYrMinN columns is repeated here for the
            ' Grouping versions, White when True and LemonChiffon when False. The two copies of
            ' this swap have to be changed together to keep both sets of textboxes alike.
            If mShowOrigAdj = True Then
                If Not IsNothing(DataGridView1.Columns("GroupingEstPoints_AcYrMin3")) Then
                    SetPosition("GroupingEstPoints_AcYrMin3", tb_GroupingEstPoints_AcYrMin3, Color.White)
                End If
                If Not IsNothing(DataGridView1.Columns("GroupingEstPoints_AcYrMin2")) Then
                    SetPosition("GroupingEstPoints_AcYrMin2", tb_GroupingEstPoints_AcYrMin2, Color.White)
                End If
                If Not IsNothing(DataGridView1.Columns("GroupingEstPoints_AcYrMin1")) Then
                    SetPosition("GroupingEstPoints_AcYrMin1", tb_GroupingEstPoints_AcYrMin1, Color.White)
                End If
            Else
                If Not IsNothing(DataGridView1.Columns("GroupingEstPoints_AcYrMin3")) Then
                    SetPosition("GroupingEstPoints_AcYrMin3", tb_GroupingEstPoints_AcYrMin3, Color.LemonChiffon)
                End If
                If Not IsNothing(DataGridView1.Columns("GroupingEstPoints_AcYrMin2")) Then
                    SetPosition("GroupingEstPoints_AcYrMin2", tb_GroupingEstPoints_AcYrMin2, Color.LemonChiffon)
                End If
                If Not IsNothing(DataGridView1.Columns("GroupingEstPoints_AcYrMin1")) Then
                    SetPosition("GroupingEstPoints_AcYrMin1", tb_GroupingEstPoints_AcYrMin1, Color.LemonChiffon)
                End If
            End If

            If Not IsNothing(DataGridView1.Columns("GroupingEstPoints_L3VAStu")) Then
                SetPosition("GroupingEstPoints_L3VAStu", tb_GroupingEstPoints_L3VAStu, Color.PaleGreen)
            End If
            If Not IsNothing(DataGridView1.Columns("GroupingActPoints_L3VAStu")) Then
                SetPosition("GroupingActPoints_L3VAStu", tb_GroupingActPoints_L3VAStu, Color.PaleGreen)
            End If
            ' The GroupingVAScore and GroupingEnrolmentGradeVAScore comparisons use the same
            ' mShowOrigAdj switch and colours as the ones without Grouping: Thistle and
            ' LemonChiffon for VAScore, and PeachPuff for both EnrolmentGradeVAScore comparisons.
            If mShowOrigAdj = True Then
                If Not IsNothing(DataGridView1.Columns("GroupingVAScore_vs_Orig")) Then
                    SetPosition("GroupingVAScore_vs_Orig", tb_GroupingVAScore_vs_Orig, Color.Thistle)
                End If
                If Not IsNothing(DataGridView1.Columns("GroupingVAScore_vs_Adj")) Then
                    SetPosition("GroupingVAScore_vs_Adj", tb_GroupingVAScore_vs_Adj, Color.LemonChiffon)
                End If
            End If
            If Not IsNothing(DataGridView1.Columns("GroupingVAScore_L3VAStu")) Then
                SetPosition("GroupingVAScore_L3VAStu", tb_GroupingVAScore_L3VAStu, Color.PaleGreen)
            End If
            If mShowOrigAdj = True Then
                If Not IsNothing(DataGridView1.Columns("GroupingEnrolmentGradeVAScore_vs_Orig")) Then
                    SetPosition("GroupingEnrolmentGradeVAScore_vs_Orig", tb_GroupingEnrolmentGradeVAScore_vs_Orig, Color.PeachPuff)
                End If
                If Not IsNothing(DataGridView1.Columns("GroupingEnrolmentGradeVAScore_vs_Adj")) Then
                    SetPosition("GroupingEnrolmentGradeVAScore_vs_Adj", tb_GroupingEnrolmentGradeVAScore_vs_Adj, Color.PeachPuff)
                End If
            End If
            ' These AcYr and MostRecent Grouping comparisons and GroupingEnrolmentPoints do not
            ' depend on mShowOrigAdj. Unlike the EnrolmentPoints block above,
            ' GroupingEnrolmentPoints changes no image's visibility.
            If Not IsNothing(DataGridView1.Columns("GroupingEnrolmentGradeVAScore_vs_AcYr")) Then
                SetPosition("GroupingEnrolmentGradeVAScore_vs_AcYr", tb_GroupingEnrolmentGradeVAScore_vs_AcYr, Color.Aquamarine)
            End If
            If Not IsNothing(DataGridView1.Columns("GroupingEnrolmentGradeVAScore_vs_MostRecent")) Then
                SetPosition("GroupingEnrolmentGradeVAScore_vs_MostRecent", tb_GroupingEnrolmentGradeVAScore_vs_MostRecent, Color.MistyRose)
            End If
            If Not IsNothing(DataGridView1.Columns("GroupingEnrolmentPoints")) Then
                SetPosition("GroupingEnrolmentPoints", tb_GroupingEnrolmentPoints, Color.PeachPuff)
            End If


            If Not IsNothing(DataGridView1.Columns("GroupingMostRecentCollegeEstPoints")) Then
                SetPosition("GroupingMostRecentCollegeEstPoints", tb_GroupingMostRecentCollegeEstPoints, Color.MistyRose)
            End If
            If Not IsNothing(DataGridView1.Columns("GroupingEstPoints_AcYr")) Then
                SetPosition("GroupingEstPoints_AcYr", tb_GroupingEstPoints_AcYr, Color.Aquamarine)
            End If
            If Not IsNothing(DataGridView1.Columns("GroupingVAScore_vs_MostRecent")) Then
                SetPosition("GroupingVAScore_vs_MostRecent", tb_GroupingVAScore_vs_MostRecent, Color.MistyRose)
            End If

            ' CountofIYEnrol and GroupingIYMostRecentPoints open the in-year part of the section.
            ' Each measure there is followed by a RecentTarget comparison in MistyRose and then
            ' three White count textboxes for above, below and equal.
            If Not IsNothing(DataGridView1.Columns("CountofIYEnrol")) Then
                SetPosition("CountofIYEnrol", tb_CountofIYEnrol, Color.LightCyan)
            End If
            If Not IsNothing(DataGridView1.Columns("GroupingIYMostRecentPoints")) Then
                SetPosition("GroupingIYMostRecentPoints", tb_GroupingIYMostRecentPoints, Color.LavenderBlush)
            End If
            If mShowOrigAdj = True Then
                If Not IsNothing(DataGridView1.Columns("GroupingIYMostRecent_vs_Orig")) Then
                    SetPosition("GroupingIYMostRecent_vs_Orig", tb_GroupingIYMostRecent_vs_Orig, Color.Thistle)
                End If
                If Not IsNothing(DataGridView1.Columns("GroupingIYMostRecent_vs_Adj")) Then
                    SetPosition("GroupingIYMostRecent_vs_Adj", tb_GroupingIYMostRecent_vs_Adj, Color.LemonChiffon)
                End If
            End If

            If Not IsNothing(DataGridView1.Columns("GroupingIYMostRecent_vs_RecentTarget")) Then
                SetPosition("GroupingIYMostRecent_vs_RecentTarget", tb_GroupingIYMostRecent_vs_RecentTarget, Color.MistyRose)
            End If
            ' Above, Below and Equal are three separate columns, each with its own textbox and its
            ' own guard. A grid holding only the Below column places just that one textbox.
            If Not IsNothing(DataGridView1.Columns("GroupingIYMostRecentAboveEstGradeNo")) Then
                SetPosition("GroupingIYMostRecentAboveEstGradeNo", tb_GroupingIYMostRecentAboveEstGradeNo, Color.White)
            End If
            If Not IsNothing(DataGridView1.Columns("GroupingIYMostRecentBelowEstGradeNo")) Then
                SetPosition("GroupingIYMostRecentBelowEstGradeNo", tb_GroupingIYMostRecentBelowEstGradeNo, Color.White)
            End If
            If Not IsNothing(DataGridView1.Columns("GroupingIYMostRecentEqualEstGradeNo")) Then
                SetPosition("GroupingIYMostRecentEqualEstGradeNo", tb_GroupingIYMostRecentEqualEstGradeNo, Color.White)
            End If
            ' From here the same six blocks repeat for points 1 to 12: CountofIYEnrolPointN in
            ' LightCyan, GroupingPointNPoints in LavenderBlush, GroupingPointN_vs_RecentTarget in
            ' MistyRose, then the Above, Below and Equal counts in White. The names mix spellings:
            ' GroupingPointNPoints has no underscore and the counts use GroupingIYPointN. A new
            ' point has to copy each spelling exactly for the column lookups to match.
            If Not IsNothing(DataGridView1.Columns("CountofIYEnrolPoint1")) Then
                SetPosition("CountofIYEnrolPoint1", tb_CountofIYEnrolPoint1, Color.LightCyan)
            End If
            If Not IsNothing(DataGridView1.Columns("GroupingPoint1Points")) Then
                SetPosition("GroupingPoint1Points", tb_GroupingPoint1Points, Color.LavenderBlush)
            End If
            If Not IsNothing(DataGridView1.Columns("GroupingPoint1_vs_RecentTarget")) Then
                SetPosition("GroupingPoint1_vs_RecentTarget", tb_GroupingPoint1_vs_RecentTarget, Color.MistyRose)
            End If
            If Not IsNothing(DataGridView1.Columns("GroupingIYPoint1AboveEstGradeNo")) Then
                SetPosition("GroupingIYPoint1AboveEstGradeNo", tb_GroupingIYPoint1AboveEstGradeNo, Color.White)
            End If
            If Not IsNothing(DataGridView1.Columns("GroupingIYPoint1BelowEstGradeNo")) Then
                SetPosition("GroupingIYPoint1BelowEstGradeNo", tb_GroupingIYPoint1BelowEstGradeNo, Color.White)
            End If
            If Not IsNothing(DataGridView1.Columns("GroupingIYPoint1EqualEstGradeNo")) Then
                SetPosition("GroupingIYPoint1EqualEstGradeNo", tb_GroupingIYPoint1EqualEstGradeNo, Color.White)
            End If
            ' Point 2 repeats the point 1 group with only the number changed. If
            ' CountofIYEnrolPoint2 is missing, the other five blocks for point 2 are still checked
            ' one by one.
            If Not IsNothing(DataGridView1.Columns("CountofIYEnrolPoint2")) Then
                SetPosition("CountofIYEnrolPoint2", tb_CountofIYEnrolPoint2, Color.LightCyan)
            End If
            If Not IsNothing(DataGridView1.Columns("GroupingPoint2Points")) Then
                SetPosition("GroupingPoint2Points", tb_GroupingPoint2Points, Color.LavenderBlush)
            End If
            If Not IsNothing(DataGridView1.Columns("GroupingPoint2_vs_RecentTarget")) Then
                SetPosition("GroupingPoint2_vs_RecentTarget", tb_GroupingPoint2_vs_RecentTarget, Color.MistyRose)
            End If
            If Not IsNothing(DataGridView1.Columns("GroupingIYPoint2AboveEstGradeNo")) Then
                SetPosition("GroupingIYPoint2AboveEstGradeNo", tb_GroupingIYPoint2AboveEstGradeNo, Color.White)
            End If
            If Not IsNothing(DataGridView1.Columns("GroupingIYPoint2BelowEstGradeNo")) Then
                SetPosition("GroupingIYPoint2BelowEstGradeNo", tb_GroupingIYPoint2BelowEstGradeNo, Color.White)
            End If
            If Not IsNothing(DataGridView1.Columns("GroupingIYPoint2EqualEstGradeNo")) Then
                SetPosition("GroupingIYPoint2EqualEstGradeNo", tb_GroupingIYPoint2EqualEstGradeNo, Color.White)
            End If
            If Not IsNothing(DataGridView1.Columns("CountofIYEnrolPoint3")) Then
                SetPosition("CountofIYEnrolPoint3", tb_CountofIYEnrolPoint3, Color.LightCyan)
            End If
            If Not IsNothing(DataGridView1.Columns("GroupingPoint3Points")) Then
                SetPosition("GroupingPoint3Points", tb_GroupingPoint3Points, Color.LavenderBlush)
            End If
            If Not IsNothing(DataGridView1.Columns("GroupingPoint3_vs_RecentTarget")) Then
                SetPosition("GroupingPoint3_vs_RecentTarget", tb_GroupingPoint3_vs_RecentTarget, Color.MistyRose)
            End If
            If Not IsNothing(DataGridView1.Columns("GroupingIYPoint3AboveEstGradeNo")) Then
                SetPosition("GroupingIYPoint3AboveEstGradeNo", tb_GroupingIYPoint3AboveEstGradeNo, Color.White)
            End If
            If Not IsNothing(DataGridView1.Columns("GroupingIYPoint3BelowEstGradeNo")) Then
                SetPosition("GroupingIYPoint3BelowEstGradeNo", tb_GroupingIYPoint3BelowEstGradeNo, Color.White)
            End If
            If Not IsNothing(DataGridView1.Columns("GroupingIYPoint3EqualEstGradeNo")) Then
                SetPosition("GroupingIYPoint3EqualEstGradeNo", tb_GroupingIYPoint3EqualEstGradeNo, Color.White)
            End If
            If Not IsNothing(DataGridView1.Columns("CountofIYEnrolPoint4")) Then
                SetPosition("CountofIYEnrolPoint4", tb_CountofIYEnrolPoint4, Color.LightCyan)
            End If
            If Not IsNothing(DataGridView1.Columns("GroupingPoint4Points")) Then
                SetPosition("GroupingPoint4Points", tb_GroupingPoint4Points, Color.LavenderBlush)
            End If
            If Not IsNothing(DataGridView1.Columns("GroupingPoint4_vs_RecentTarget")) Then
                SetPosition("GroupingPoint4_vs_RecentTarget", tb_GroupingPoint4_vs_RecentTarget, Color.MistyRose)
            End If
            If Not IsNothing(DataGridView1.Columns("GroupingIYPoint4AboveEstGradeNo")) Then
                SetPosition("GroupingIYPoint4AboveEstGradeNo", tb_GroupingIYPoint4AboveEstGradeNo, Color.White)
            End If
            If Not IsNothing(DataGridView1.Columns("GroupingIYPoint4BelowEstGradeNo")) Then
                SetPosition("GroupingIYPoint4BelowEstGradeNo", tb_GroupingIYPoint4BelowEstGradeNo, Color.White)
            End If
            If Not IsNothing(DataGridView1.Columns("GroupingIYPoint4EqualEstGradeNo")) Then
                SetPosition("GroupingIYPoint4EqualEstGradeNo", tb_GroupingIYPoint4EqualEstGradeNo, Color.White)
            End If
            If Not IsNothing(DataGridView1.Columns("CountofIYEnrolPoint5")) Then
                SetPosition("CountofIYEnrolPoint5", tb_CountofIYEnrolPoint5, Color.LightCyan)
            End If
            If Not IsNothing(DataGridView1.Columns("GroupingPoint5Points")) Then
                SetPosition("GroupingPoint5Points", tb_GroupingPoint5Points, Color.LavenderBlush)
            End If
            If Not IsNothing(DataGridView1.Columns("GroupingPoint5_vs_RecentTarget")) Then
                SetPosition("GroupingPoint5_vs_RecentTarget", tb_GroupingPoint5_vs_RecentTarget, Color.MistyRose)
            End If
            If Not IsNothing(DataGridView1.Columns("GroupingIYPoint5AboveEstGradeNo")) Then
                SetPosition("GroupingIYPoint5AboveEstGradeNo", tb_GroupingIYPoint5AboveEstGradeNo, Color.White)
            End If
            If Not IsNothing(DataGridView1.Columns("GroupingIYPoint5BelowEstGradeNo")) Then
                SetPosition("GroupingIYPoint5BelowEstGradeNo", tb_GroupingIYPoint5BelowEstGradeNo, Color.White)
            End If
            If Not IsNothing(DataGridView1.Columns("GroupingIYPoint5EqualEstGradeNo")) Then
                SetPosition("GroupingIYPoint5EqualEstGradeNo", tb_GroupingIYPoint5EqualEstGradeNo, Color.White)
            End If
            If Not IsNothing(DataGridView1.Columns("CountofIYEnrolPoint6")) Then
                SetPosition("CountofIYEnrolPoint6", tb_CountofIYEnrolPoint6, Color.LightCyan)
            End If
            If Not IsNothing(DataGridView1.Columns("GroupingPoint6Points")) Then
                SetPosition("GroupingPoint6Points", tb_GroupingPoint6Points, Color.LavenderBlush)
            End If
            If Not IsNothing(DataGridView1.Columns("GroupingPoint6_vs_RecentTarget")) Then
                SetPosition("GroupingPoint6_vs_RecentTarget", tb_GroupingPoint6_vs_RecentTarget, Color.MistyRose)
            End If
            If Not IsNothing(DataGridView1.Columns("GroupingIYPoint6AboveEstGradeNo")) Then
                SetPosition("GroupingIYPoint6AboveEstGradeNo", tb_GroupingIYPoint6AboveEstGradeNo, Color.White)
            End If
            If Not IsNothing(DataGridView1.Columns("GroupingIYPoint6BelowEstGradeNo")) Then
                SetPosition("GroupingIYPoint6BelowEstGradeNo", tb_GroupingIYPoint6BelowEstGradeNo, Color.White)
            End If
            If Not IsNothing(DataGridView1.Columns("GroupingIYPoint6EqualEstGradeNo")) Then
                SetPosition("GroupingIYPoint6EqualEstGradeNo", tb_GroupingIYPoint6EqualEstGradeNo, Color.White)
            End If
            If Not IsNothing(DataGridView1.Columns("CountofIYEnrolPoint7")) Then
                SetPosition("CountofIYEnrolPoint7", tb_CountofIYEnrolPoint7, Color.LightCyan)
            End If
            If Not IsNothing(DataGridView1.Columns("GroupingPoint7Points")) Then
                SetPosition("GroupingPoint7Points", tb_GroupingPoint7Points, Color.LavenderBlush)
            End If
            If Not IsNothing(DataGridView1.Columns("GroupingPoint7_vs_RecentTarget")) Then
                SetPosition("GroupingPoint7_vs_RecentTarget", tb_GroupingPoint7_vs_RecentTarget, Color.MistyRose)
            End If
            If Not IsNothing(DataGridView1.Columns("GroupingIYPoint7AboveEstGradeNo")) Then
                SetPosition("GroupingIYPoint7AboveEstGradeNo", tb_GroupingIYPoint7AboveEstGradeNo, Color.White)
            End If
            If Not IsNothing(DataGridView1.Columns("GroupingIYPoint7BelowEstGradeNo")) Then
                SetPosition("GroupingIYPoint7BelowEstGradeNo", tb_GroupingIYPoint7BelowEstGradeNo, Color.White)
            End If
            If Not IsNothing(DataGridView1.Columns("GroupingIYPoint7EqualEstGradeNo")) Then
                SetPosition("GroupingIYPoint7EqualEstGradeNo", tb_GroupingIYPoint7EqualEstGradeNo, Color.White)
            End If
            If Not IsNothing(DataGridView1.Columns("CountofIYEnrolPoint8")) Then
                SetPosition("CountofIYEnrolPoint8", tb_CountofIYEnrolPoint8, Color.LightCyan)
            End If
            If Not IsNothing(DataGridView1.Columns("GroupingPoint8Points")) Then
                SetPosition("GroupingPoint8Points", tb_GroupingPoint8Points, Color.LavenderBlush)
            End If
            If Not IsNothing(DataGridView1.Columns("GroupingPoint8_vs_RecentTarget")) Then
                SetPosition("GroupingPoint8_vs_RecentTarget", tb_GroupingPoint8_vs_RecentTarget, Color.MistyRose)
            End If
            If Not IsNothing(DataGridView1.Columns("GroupingIYPoint8AboveEstGradeNo")) Then
                SetPosition("GroupingIYPoint8AboveEstGradeNo", tb_GroupingIYPoint8AboveEstGradeNo, Color.White)
            End If
            If Not IsNothing(DataGridView1.Columns("GroupingIYPoint8BelowEstGradeNo")) Then
                SetPosition("GroupingIYPoint8BelowEstGradeNo", tb_GroupingIYPoint8BelowEstGradeNo, Color.White)
            End If
            If Not IsNothing(DataGridView1.Columns("GroupingIYPoint8EqualEstGradeNo")) Then
                SetPosition("GroupingIYPoint8EqualEstGradeNo", tb_GroupingIYPoint8EqualEstGradeNo, Color.White)
            End If
            If Not IsNothing(DataGridView1.Columns("CountofIYEnrolPoint9")) Then
                SetPosition("CountofIYEnrolPoint9", tb_CountofIYEnrolPoint9, Color.LightCyan)
            End If
            If Not IsNothing(DataGridView1.Columns("GroupingPoint9Points")) Then
                SetPosition("GroupingPoint9Points", tb_GroupingPoint9Points, Color.LavenderBlush)
            End If
            If Not IsNothing(DataGridView1.Columns("GroupingPoint9_vs_RecentTarget")) Then
                SetPosition("GroupingPoint9_vs_RecentTarget", tb_GroupingPoint9_vs_RecentTarget, Color.MistyRose)
            End If
            If Not IsNothing(DataGridView1.Columns("GroupingIYPoint9AboveEstGradeNo")) Then
                SetPosition("GroupingIYPoint9AboveEstGradeNo", tb_GroupingIYPoint9AboveEstGradeNo, Color.White)
            End If
            If Not IsNothing(DataGridView1.Columns("GroupingIYPoint9BelowEstGradeNo")) Then
                SetPosition("GroupingIYPoint9BelowEstGradeNo", tb_GroupingIYPoint9BelowEstGradeNo, Color.White)
            End If
            If Not IsNothing(DataGridView1.Columns("GroupingIYPoint9EqualEstGradeNo")) Then
                SetPosition("GroupingIYPoint9EqualEstGradeNo", tb_GroupingIYPoint9EqualEstGradeNo, Color.White)
            End If
            If Not IsNothing(DataGridView1.Columns("CountofIYEnrolPoint10")) Then
                SetPosition("CountofIYEnrolPoint10", tb_CountofIYEnrolPoint10, Color.LightCyan)
            End If
            If Not IsNothing(DataGridView1.Columns("GroupingPoint10Points")) Then
                SetPosition("GroupingPoint10Points", tb_GroupingPoint10Points, Color.LavenderBlush)
            End If
            If Not IsNothing(DataGridView1.Columns("GroupingPoint10_vs_RecentTarget")) Then
                SetPosition("GroupingPoint10_vs_RecentTarget", tb_GroupingPoint10_vs_RecentTarget, Color.MistyRose)
            End If
            If Not IsNothing(DataGridView1.Columns("GroupingIYPoint10AboveEstGradeNo")) Then
                SetPosition("GroupingIYPoint10AboveEstGradeNo", tb_GroupingIYPoint10AboveEstGradeNo, Color.White)
            End If
            If Not IsNothing(DataGridView1.Columns("GroupingIYPoint10BelowEstGradeNo")) Then
                SetPosition("GroupingIYPoint10BelowEstGradeNo", tb_GroupingIYPoint10BelowEstGradeNo, Color.White)
            End If
            If Not IsNothing(DataGridView1.Columns("GroupingIYPoint10EqualEstGradeNo")) Then
                SetPosition("GroupingIYPoint10EqualEstGradeNo", tb_GroupingIYPoint10EqualEstGradeNo, Color.White)
            End If
            If Not IsNothing(DataGridView1.Columns("CountofIYEnrolPoint11")) Then
                SetPosition("CountofIYEnrolPoint11", tb_CountofIYEnrolPoint11, Color.LightCyan)
            End If
            If Not IsNothing(DataGridView1.Columns("GroupingPoint11Points")) Then
                SetPosition("GroupingPoint11Points", tb_GroupingPoint11Points, Color.LavenderBlush)
            End If
            If Not IsNothing(DataGridView1.Columns("GroupingPoint11_vs_RecentTarget")) Then
                SetPosition("GroupingPoint11_vs_RecentTarget", tb_GroupingPoint11_vs_RecentTarget, Color.MistyRose)
            End If
            If Not IsNothing(DataGridView1.Columns("GroupingIYPoint11AboveEstGradeNo")) Then
                SetPosition("GroupingIYPoint11AboveEstGradeNo", tb_GroupingIYPoint11AboveEstGradeNo, Color.White)
            End If
            If Not IsNothing(DataGridView1.Columns("GroupingIYPoint11BelowEstGradeNo")) Then
                SetPosition("GroupingIYPoint11BelowEstGradeNo", tb_GroupingIYPoint11BelowEstGradeNo, Color.White)
            End If
            If Not IsNothing(DataGridView1.Columns("GroupingIYPoint11EqualEstGradeNo")) Then
                SetPosition("GroupingIYPoint11EqualEstGradeNo", tb_GroupingIYPoint11EqualEstGradeNo, Color.White)
            End If
            ' Point 12 is the last in-year group. No column name beyond point 12 is checked
            ' anywhere in this method, so a thirteenth point would get no textbox here.
            If Not IsNothing(DataGridView1.Columns("CountofIYEnrolPoint12")) Then
                SetPosition("CountofIYEnrolPoint12", tb_CountofIYEnrolPoint12, Color.LightCyan)
            End If
            If Not IsNothing(DataGridView1.Columns("GroupingPoint12Points")) Then
                SetPosition("GroupingPoint12Points", tb_GroupingPoint12Points, Color.LavenderBlush)
            End If
            If Not IsNothing(DataGridView1.Columns("GroupingPoint12_vs_RecentTarget")) Then
                SetPosition("GroupingPoint12_vs_RecentTarget", tb_GroupingPoint12_vs_RecentTarget, Color.MistyRose)
            End If
            If Not IsNothing(DataGridView1.Columns("GroupingIYPoint12AboveEstGradeNo")) Then
                SetPosition("GroupingIYPoint12AboveEstGradeNo", tb_GroupingIYPoint12AboveEstGradeNo, Color.White)
            End If
            If Not IsNothing(DataGridView1.Columns("GroupingIYPoint12BelowEstGradeNo")) Then
                SetPosition("GroupingIYPoint12BelowEstGradeNo", tb_GroupingIYPoint12BelowEstGradeNo, Color.White)
            End If
            If Not IsNothing(DataGridView1.Columns("GroupingIYPoint12EqualEstGradeNo")) Then
                SetPosition("GroupingIYPoint12EqualEstGradeNo", tb_GroupingIYPoint12EqualEstGradeNo, Color.White)
            End If
            ' The four CountofEnrolsWith columns close the grouping section. Instead of the
            ' LightCyan used for the other count columns, they take PowderBlue for the two QOE
            ' counts, PeachPuff for EnrolmentPoints and PaleGreen for DfEVA.
            If Not IsNothing(DataGridView1.Columns("CountofEnrolsWithQOE_All")) Then
                SetPosition("CountofEnrolsWithQOE_All", tb_CountofEnrolsWithQOE_All, Color.PowderBlue)
            End If
            If Not IsNothing(DataGridView1.Columns("CountofEnrolsWithQOE_GCSE")) Then
                SetPosition("CountofEnrolsWithQOE_GCSE", tb_CountofEnrolsWithQOE_GCSE, Color.PowderBlue)
            End If
            If Not IsNothing(DataGridView1.Columns("CountofEnrolsWithEnrolmentPoints")) Then
                SetPosition("CountofEnrolsWithEnrolmentPoints", tb_CountofEnrolsWithEnrolmentPoints, Color.PeachPuff)
            End If
            If Not IsNothing(DataGridView1.Columns("CountofEnrolsWithDfEVA")) Then
                SetPosition("CountofEnrolsWithDfEVA", tb_CountofEnrolsWithDfEVA, Color.PaleGreen)
            End If
        End If

        ' Diff is handled on two screens, KS5AimStudent and L3VAAnalysisCA_Details. VB's Or
        ' evaluates both Name comparisons, which changes nothing here because each is a plain
        ' string test with no side effects.
        If mParentGridForm.Name = "KS5AimStudent" Or mParentGridForm.Name = "L3VAAnalysisCA_Details" Then
            If Not IsNothing(DataGridView1.Columns("Diff")) Then
                SetPosition("Diff", tb_Diff, Color.PaleGreen)
            End If
            ' This SetPositionofInfo call sits outside the Diff column check, so on these two
            ' screens it runs whether or not a Diff column is present. This differs from the three
            ' SetPositionofInfo calls near the top, which each sit inside their column's check.
            SetPositionofInfo("Diff")
        End If

        ' The progress blocks serve both EngMatInYearAnalysis screens. MistyRose marks the overall
        ' and cumulative progress columns, PaleGreen marks DfE3Yr_Progress, and the in-year
        ' progress columns use PeachPuff.
        If mParentGridForm.Name = "EngMatInYearAnalysis" Or mParentGridForm.Name = "EngMatInYearAnalysisEnrolment" Then
            If Not IsNothing(DataGridView1.Columns("Progress")) Then
                SetPosition("Progress", tb_Progress, Color.MistyRose)
            End If
            If Not IsNothing(DataGridView1.Columns("CappedProgress")) Then
                SetPosition("CappedProgress", tb_CappedProgress, Color.MistyRose)
            End If
            ' DfE3Yr_Progress is also placed in the EngMatDfE3YrAnalysis block below, with the
            ' same textbox and colour. A form has one Name, so at most one of the two blocks runs
            ' on any call.
            If Not IsNothing(DataGridView1.Columns("DfE3Yr_Progress")) Then
                SetPosition("DfE3Yr_Progress", tb_DfE3Yr_Progress, Color.PaleGreen)
            End If
            If Not IsNothing(DataGridView1.Columns("CumulativeProgress")) Then
                SetPosition("CumulativeProgress", tb_CumulativeProgress, Color.MistyRose)
            End If
            If Not IsNothing(DataGridView1.Columns("CumulativeCappedProgress")) Then
                SetPosition("CumulativeCappedProgress", tb_CumulativeCappedProgress, Color.MistyRose)
            End If
            ' IYProgress1 to IYProgress12 are checked one by one, so a screen showing only the
            ' first few in-year periods skips the rest. For example, a grid with IYProgress1 to
            ' IYProgress3 places three PeachPuff textboxes and leaves tb_IYProgress4 onward
            ' untouched.
            If Not IsNothing(DataGridView1.Columns("IYProgress1")) Then
                SetPosition("IYProgress1", tb_IYProgress1, Color.PeachPuff)
            End If
            If Not IsNothing(DataGridView1.Columns("IYProgress2")) Then
                SetPosition("IYProgress2", tb_IYProgress2, Color.PeachPuff)
            End If
            If Not IsNothing(DataGridView1.Columns("IYProgress3")) Then
                SetPosition("IYProgress3", tb_IYProgress3, Color.PeachPuff)
            End If
            If Not IsNothing(DataGridView1.Columns("IYProgress4")) Then
                SetPosition("IYProgress4", tb_IYProgress4, Color.PeachPuff)
            End If
            If Not IsNothing(DataGridView1.Columns("IYProgress5")) Then
                SetPosition("IYProgress5", tb_IYProgress5, Color.PeachPuff)
            End If
            If Not IsNothing(DataGridView1.Columns("IYProgress6")) Then
                SetPosition("IYProgress6", tb_IYProgress6, Color.PeachPuff)
            End If
            If Not IsNothing(DataGridView1.Columns("IYProgress7")) Then
                SetPosition("IYProgress7", tb_IYProgress7, Color.PeachPuff)
            End If
            If Not IsNothing(DataGridView1.Columns("IYProgress8")) Then
                SetPosition("IYProgress8", tb_IYProgress8, Color.PeachPuff)
            End If
            If Not IsNothing(DataGridView1.Columns("IYProgress9")) Then
                SetPosition("IYProgress9", tb_IYProgress9, Color.PeachPuff)
            End If
            If Not IsNothing(DataGridView1.Columns("IYProgress10")) Then
                SetPosition("IYProgress10", tb_IYProgress10, Color.PeachPuff)
            End If
            If Not IsNothing(DataGridView1.Columns("IYProgress11")) Then
                SetPosition("IYProgress11", tb_IYProgress11, Color.PeachPuff)
            End If
            If Not IsNothing(DataGridView1.Columns("IYProgress12")) Then
                SetPosition("IYProgress12", tb_IYProgress12, Color.PeachPuff)
            End If

            ' The CumulativeIYProgress series matches the IYProgress series number for number, in
            ' the same PeachPuff colour, with its own textbox for each number.
            If Not IsNothing(DataGridView1.Columns("CumulativeIYProgress1")) Then
                SetPosition("CumulativeIYProgress1", tb_CumulativeIYProgress1, Color.PeachPuff)
            End If
            If Not IsNothing(DataGridView1.Columns("CumulativeIYProgress2")) Then
                SetPosition("CumulativeIYProgress2", tb_CumulativeIYProgress2, Color.PeachPuff)
            End If
            If Not IsNothing(DataGridView1.Columns("CumulativeIYProgress3")) Then
                SetPosition("CumulativeIYProgress3", tb_CumulativeIYProgress3, Color.PeachPuff)
            End If
            If Not IsNothing(DataGridView1.Columns("CumulativeIYProgress4")) Then
                SetPosition("CumulativeIYProgress4", tb_CumulativeIYProgress4, Color.PeachPuff)
            End If
            If Not IsNothing(DataGridView1.Columns("CumulativeIYProgress5")) Then
                SetPosition("CumulativeIYProgress5", tb_CumulativeIYProgress5, Color.PeachPuff)
            End If
            If Not IsNothing(DataGridView1.Columns("CumulativeIYProgress6")) Then
                SetPosition("CumulativeIYProgress6", tb_CumulativeIYProgress6, Color.PeachPuff)
            End If
            If Not IsNothing(DataGridView1.Columns("CumulativeIYProgress7")) Then
                SetPosition("CumulativeIYProgress7", tb_CumulativeIYProgress7, Color.PeachPuff)
            End If
            If Not IsNothing(DataGridView1.Columns("CumulativeIYProgress8")) Then
                SetPosition("CumulativeIYProgress8", tb_CumulativeIYProgress8, Color.PeachPuff)
            End If
            If Not IsNothing(DataGridView1.Columns("CumulativeIYProgress9")) Then
                SetPosition("CumulativeIYProgress9", tb_CumulativeIYProgress9, Color.PeachPuff)
            End If
            If Not IsNothing(DataGridView1.Columns("CumulativeIYProgress10")) Then
                SetPosition("CumulativeIYProgress10", tb_CumulativeIYProgress10, Color.PeachPuff)
            End If
            If Not IsNothing(DataGridView1.Columns("CumulativeIYProgress11")) Then
                SetPosition("CumulativeIYProgress11", tb_CumulativeIYProgress11, Color.PeachPuff)
            End If
            If Not IsNothing(DataGridView1.Columns("CumulativeIYProgress12")) Then
                SetPosition("CumulativeIYProgress12", tb_CumulativeIYProgress12, Color.PeachPuff)
            End If
            ' The two MostRecent progress columns close this section and also take PeachPuff,
            ' unlike the MistyRose MostRecent comparisons in the value-added columns above.
            If Not IsNothing(DataGridView1.Columns("IYProgressMostRecent")) Then
                SetPosition("IYProgressMostRecent", tb_IYProgressMostRecent, Color.PeachPuff)
            End If
            If Not IsNothing(DataGridView1.Columns("CumulativeIYProgressMostRecent")) Then
                SetPosition("CumulativeIYProgressMostRecent", tb_CumulativeIYProgressMostRecent, Color.PeachPuff)
            End If
        End If
        ' Only the EngMatDfE3YrAnalysis screen reaches these three blocks. CappedOverallProgress
        ' takes LavenderBlush, and DfE3Yr_Progress and College_vs_DfE_Progress take PaleGreen.
        If mParentGridForm.Name = "EngMatDfE3YrAnalysis" Then
            If Not IsNothing(DataGridView1.Columns("CappedOverallProgress")) Then
                SetPosition("CappedOverallProgress", tb_CappedOverallProgress, Color.LavenderBlush)
            End If
            If Not IsNothing(DataGridView1.Columns("DfE3Yr_Progress")) Then
                SetPosition("DfE3Yr_Progress", tb_DfE3Yr_Progress, Color.PaleGreen)
            End If
            If Not IsNothing(DataGridView1.Columns("College_vs_DfE_Progress")) Then
                SetPosition("College_vs_DfE_Progress", tb_College_vs_DfE_Progress, Color.PaleGreen)
            End If
        End If
    End Sub
End Class
