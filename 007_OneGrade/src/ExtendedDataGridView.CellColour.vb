Partial Public Class ExtendedDataGridView
    Inherits System.Windows.Forms.UserControl

#Region "Colour Cell"

    ''' <summary>
    ''' Shades cells row by row and picks the column set from the Name of mParentGridForm. Cells are
    ''' looked up by column name, so each branch expects its form's grid to carry every column it
    ''' names. A name the grid lacks throws ArgumentException. The whole pass sits in one Try whose
    ''' Catch is empty, so an exception ends the pass part-way: rows before it keep their colours,
    ''' later rows stay unshaded, and mCellsColoured is not set.
    ''' </summary>
    Private Sub SetCellColour()

        '==================================Change made on 06/03/2021=====================================================================================================
        'Values for HighlightYellow and HighlightPurple changed as language update;  columns in grid updated too. To align the changes we changed these values here.
        '=================================================================================================================================================================

        Try

            ' Colouring runs only when the row count is within mGridColour_FooterLimit, and a
            ' limit of 0 means no limit. With a limit of 5000, a grid of 5000 rows is coloured and
            ' one of 5001 gets only the notice. Or is not short-circuiting, so both sides are
            ' evaluated, and both are plain reads.
            If DataGridView1.RowCount <= mGridColour_FooterLimit Or mGridColour_FooterLimit = 0 Then
                ' Rows are visited in grid order. Each row runs through every form test below, and
                ' only the branch whose name matches writes anything. Every write goes to a cell
                ' of the current row, so one row's colours never depend on another row. When the
                ' grid lets users add rows, the new-row placeholder is part of Rows and of
                ' RowCount, so it is counted against the limit above and coloured like any other
                ' row.
                For Each dgvRow As DataGridViewRow In DataGridView1.Rows
                    ' Each form branch is a separate If, not an ElseIf. The form names compared
                    ' are all different, so only one branch matches a given form. Two branches
                    ' take a pair of form names joined by Or. The match is on the exact text of
                    ' the form's Name.
                    If mParentGridForm.Name = "Est_Act_VAAnalysis" Then
                        ' mShowOrigAdj chooses between two schemes. With it on, the columns named
                        ' per row by HighlightYellow and HighlightPurple are shaded. With it off,
                        ' the fixed AcYrMin3, AcYrMin2 and AcYrMin1 columns are shaded.
                        If mShowOrigAdj = True Then
                            ' cellValue holds one derived column name at a time. It is reused for
                            ' the grade name and the inflated-grade name, and for both the yellow
                            ' and the purple highlight. Each use assigns it before reading it, so
                            ' a name from one step never leaks into the next.
                            Dim cellValue As String

                            ' A local declared inside a loop without an initialiser keeps its
                            ' value between iterations in Visual Basic. Setting it to an empty
                            ' string here gives every row the same starting value, whether or not
                            ' the yellow or purple step runs.
                            cellValue = ""

                            ' HighlightYellow holds the name of another column in the same row,
                            ' not a display value. That named cell is shaded first. Two sibling
                            ' names are then derived from it: every "Points" becomes "Grade" or
                            ' "GradeInflated", and every "2dp" is removed. For
                            ' "EstPoints2dp_AcYrMin2" the shaded cells are EstPoints2dp_AcYrMin2,
                            ' EstGrade_AcYrMin2 and EstGradeInflated_AcYrMin2. All three names
                            ' must exist as columns, or the lookup throws and colouring ends for
                            ' the rest of the grid. Replace is case-sensitive here, so "points" in
                            ' lower case is left as it is.
                            If Not String.IsNullOrWhiteSpace(dgvRow.Cells("HighlightYellow").Value) Then

                                ' The HighlightYellow value is passed straight to Cells.Item, so
                                ' its text is used as the column name of the cell to shade. For a
                                ' value of EstPoints_AcYrMin3, the EstPoints_AcYrMin3 cell of this
                                ' row becomes LemonChiffon. Style and BackColor are written here
                                ' in lower case. Visual Basic member names are not case-sensitive,
                                ' so these are the same properties used everywhere else.
                                dgvRow.Cells.Item(dgvRow.Cells("HighlightYellow").Value).style.backcolor = Color.LemonChiffon
                                ' This is the first derived name. Every Points becomes Grade, so
                                ' EstPoints_AcYrMin3 gives EstGrade_AcYrMin3. A value that holds
                                ' no Points comes through as it was, and then the same cell is
                                ' addressed again.
                                cellValue = Replace(dgvRow.Cells("HighlightYellow").Value, "Points", "Grade")
                                ' The 2dp suffix is dropped after the swap. EstPoints2dp_AcYrMin1
                                ' becomes EstGrade2dp_AcYrMin1 and then EstGrade_AcYrMin1. A name
                                ' with neither Points nor 2dp, such as EstGrade_AcYrMin1, is
                                ' unchanged by both steps, so only that one cell ends up shaded,
                                ' three times over.
                                cellValue = Replace(cellValue, "2dp", "")
                                ' All three highlighted cells get the same LemonChiffon. In the
                                ' fixed scheme used when mShowOrigAdj is off, the grade and
                                ' inflated-grade cells get LightGoldenrodYellow and PaleGoldenrod
                                ' instead. Here the trio reads as one block.
                                dgvRow.Cells(cellValue).Style.BackColor = Color.LemonChiffon

                                ' This starts again from the HighlightYellow text rather than from
                                ' cellValue. By now cellValue already reads "Grade", so replacing
                                ' "Points" in it would find nothing and the GradeInflated column
                                ' would not be reached.
                                cellValue = Replace(dgvRow.Cells("HighlightYellow").Value, "Points", "GradeInflated")
                                ' This is the same 2dp removal as for the grade name. For
                                ' EstPoints_AcYrMin2 the result is EstGradeInflated_AcYrMin2, and
                                ' for EstPoints2dp_AcYrMin2 it is the same name.
                                cellValue = Replace(cellValue, "2dp", "")
                                ' This is the third yellow cell. With the two derived names, one
                                ' highlighted points column brings its grade and inflated-grade
                                ' columns with it. So a single HighlightYellow value shades three
                                ' cells, and all three must exist in the grid.
                                dgvRow.Cells(cellValue).Style.BackColor = Color.LemonChiffon
                            End If

                            ' Purple runs after yellow. When both cells name the same column, the
                            ' three cells end up Thistle. The derivation is the same as for
                            ' HighlightYellow: "Points" becomes "Grade" and then "GradeInflated",
                            ' and "2dp" is dropped.
                            If Not String.IsNullOrWhiteSpace(dgvRow.Cells("HighlightPurple").Value) Then

                                ' The HighlightPurple text is again used as a column name. For
                                ' EstPoints_AcYrMin1, that cell becomes Thistle. If
                                ' HighlightYellow named the same column, the LemonChiffon just set
                                ' is replaced here, because purple always runs second.
                                dgvRow.Cells.Item(dgvRow.Cells("HighlightPurple").Value).style.backcolor = Color.Thistle
                                ' This derives the grade name from the purple value exactly as for
                                ' yellow. EstPoints_AcYrMin1 becomes EstGrade_AcYrMin1.
                                cellValue = Replace(dgvRow.Cells("HighlightPurple").Value, "Points", "Grade")
                                ' The 2dp suffix is removed here too, so purple values with and
                                ' without 2dp reach the same grade column.
                                cellValue = Replace(cellValue, "2dp", "")
                                ' The derived grade cell becomes Thistle. When yellow and purple
                                ' name different years, each year's trio keeps its own colour.
                                dgvRow.Cells(cellValue).Style.BackColor = Color.Thistle

                                ' This again derives from the HighlightPurple text, not from
                                ' cellValue, for the same reason as the yellow GradeInflated step.
                                cellValue = Replace(dgvRow.Cells("HighlightPurple").Value, "Points", "GradeInflated")
                                ' The suffix is removed from the inflated-grade name, just as it
                                ' was for the grade name above.
                                cellValue = Replace(cellValue, "2dp", "")
                                ' This is the last purple cell. With yellow and purple both set,
                                ' up to six cells in this row are highlighted, or three if both
                                ' name the same column.
                                dgvRow.Cells(cellValue).Style.BackColor = Color.Thistle
                            End If
                        Else
                            'default colours to old cells in case first check does not happen.  This will then ensure colours are ok when old cells are renamed
                            dgvRow.Cells("EstPoints_AcYrMin3").Style.BackColor = Color.LemonChiffon
                            ' For each year, points, grade and inflated grade get LemonChiffon,
                            ' LightGoldenrodYellow and PaleGoldenrod in that order. The grouping
                            ' form uses the same shades for its points and grade columns.
                            dgvRow.Cells("EstGrade_AcYrMin3").Style.BackColor = Color.LightGoldenrodYellow
                            ' The inflated-grade column for the third year back closes that year's
                            ' group. The two later years repeat the same three shades in the same
                            ' order.
                            dgvRow.Cells("EstGradeInflated_AcYrMin3").Style.BackColor = Color.PaleGoldenrod

                            ' This is the group for the second year back. These fixed names are
                            ' the ones the Points-to-Grade derivation produces when a highlight
                            ' holds an EstPoints_AcYrMin value without 2dp. So both schemes shade
                            ' the same set of cells, only in different colours.
                            dgvRow.Cells("EstPoints_AcYrMin2").Style.BackColor = Color.LemonChiffon
                            dgvRow.Cells("EstGrade_AcYrMin2").Style.BackColor = Color.LightGoldenrodYellow
                            dgvRow.Cells("EstGradeInflated_AcYrMin2").Style.BackColor = Color.PaleGoldenrod

                            ' This is the group for the last year back. All nine AcYrMin cells
                            ' must exist while mShowOrigAdj is off. While it is on, none of them
                            ' is referenced by a fixed name in this branch.
                            dgvRow.Cells("EstPoints_AcYrMin1").Style.BackColor = Color.LemonChiffon
                            dgvRow.Cells("EstGrade_AcYrMin1").Style.BackColor = Color.LightGoldenrodYellow
                            dgvRow.Cells("EstGradeInflated_AcYrMin1").Style.BackColor = Color.PaleGoldenrod
                        End If


                        'Column Stypes
                        dgvRow.Cells("MostRecentCollegeEstGrade").Style.BackColor = Color.MistyRose
                        ' MistyRose is the shade used across this branch for the most recent
                        ' college estimate and for every comparison against the most recent value.
                        ' Only the banding blocks later give a MistyRose cell a different colour.
                        dgvRow.Cells("MostRecentCollegeEstGradeInflated").Style.BackColor = Color.MistyRose
                        dgvRow.Cells("MostRecentCollegeEstPoints").Style.BackColor = Color.MistyRose

                        ' PaleGreen marks the five _L3VAStu columns, which are estimated and
                        ' actual points, estimated and actual grade, and the VA score. The details
                        ' form shades these same five names PaleGreen. The grouping form shades
                        ' Grouping-prefixed versions of them.
                        dgvRow.Cells("EstPoints_L3VAStu").Style.BackColor = Color.PaleGreen
                        dgvRow.Cells("EstGrade_L3VAStu").Style.BackColor = Color.PaleGreen
                        dgvRow.Cells("ActPoints_L3VAStu").Style.BackColor = Color.PaleGreen
                        dgvRow.Cells("ActGrade_L3VAStu").Style.BackColor = Color.PaleGreen
                        dgvRow.Cells("VAScore_L3VAStu").Style.BackColor = Color.PaleGreen

                        ' Orig and Adj columns are referenced only when mShowOrigAdj is True. With
                        ' it off, this form's grid can lack them without this method throwing. The
                        ' MostRecent comparison column is shaded either way.
                        If mShowOrigAdj = True Then
                            ' Orig goes to Thistle and Adj to LemonChiffon for the VA score pair.
                            ' Point1 to Point4 and the in-year most recent repeat this pairing
                            ' further down.
                            dgvRow.Cells("VAScore_vs_Orig").Style.BackColor = Color.Thistle
                            dgvRow.Cells("VAScore_vs_Adj").Style.BackColor = Color.LemonChiffon
                        End If
                        ' This line sits outside the mShowOrigAdj test, so VAScore_vs_MostRecent
                        ' must be in this grid in both modes.
                        dgvRow.Cells("VAScore_vs_MostRecent").Style.BackColor = Color.MistyRose

                        ' Aquamarine groups the current academic year estimates: points, grade and
                        ' inflated grade.
                        dgvRow.Cells("EstPoints_AcYr").Style.BackColor = Color.Aquamarine
                        dgvRow.Cells("EstGrade_AcYr").Style.BackColor = Color.Aquamarine
                        dgvRow.Cells("EstGradeInflated_AcYr").Style.BackColor = Color.Aquamarine
                        ' EnrolmentGradeVAScore_vs_AcYr takes Aquamarine along with the AcYr
                        ' estimates. It does not take the PeachPuff used for the other
                        ' enrolment-grade comparisons further down.
                        dgvRow.Cells("EnrolmentGradeVAScore_vs_AcYr").Style.BackColor = Color.Aquamarine

                        ' For the "A level" and "Academic" cohorts, the GCSE-based QOE points
                        ' column is shaded. Every other cohort value shades the general QOE points
                        ' column. Only one of the two columns is touched per row, but both must
                        ' exist in the grid.
                        If dgvRow.Cells("Cohort").Value = "A level" Or dgvRow.Cells("Cohort").Value = "Academic" Then
                            ' This branch applies when the Cohort text is exactly A level or
                            ' Academic. Or evaluates both comparisons, so the Cohort cell is read
                            ' twice even when the first one matches.
                            dgvRow.Cells("QOEPoints_GCSE_College").Style.BackColor = Color.PowderBlue
                        Else
                            ' Every other Cohort text lands here, an empty text included. The
                            ' column not chosen for this row gets no colour in this pass and keeps
                            ' whatever back colour its style already had.
                            dgvRow.Cells("QOEPoints_College").Style.BackColor = Color.PowderBlue
                        End If

                        ' This is the same cohort split as above, applied to the final QOE points
                        ' instead of the college ones.
                        If dgvRow.Cells("Cohort").Value = "A level" Or dgvRow.Cells("Cohort").Value = "Academic" Then
                            ' Final QOE points use LightGreen where college QOE points use
                            ' PowderBlue. A row therefore gets one college cell and one final cell
                            ' from the same family, either GCSE-based or general.
                            dgvRow.Cells("QOEPoints_GCSE_Final").Style.BackColor = Color.LightGreen
                        Else
                            ' This is the general final QOE column for all cohorts other than A
                            ' level and Academic.
                            dgvRow.Cells("QOEPoints_Final").Style.BackColor = Color.LightGreen
                        End If

                        ' PeachPuff marks the enrolment-grade group. Its Orig and Adj comparisons
                        ' again depend on mShowOrigAdj.
                        If mShowOrigAdj = True Then
                            ' Both enrolment-grade Orig and Adj comparisons take PeachPuff. Unlike
                            ' the VA score pair above, they are not given two different shades.
                            dgvRow.Cells("EnrolmentGradeVAScore_vs_Orig").Style.BackColor = Color.PeachPuff
                            dgvRow.Cells("EnrolmentGradeVAScore_vs_Adj").Style.BackColor = Color.PeachPuff
                        End If
                        ' EnrolmentPoints and EnrolmentGrade are shaded whatever mShowOrigAdj is,
                        ' so both must be in this form's grid in both modes.
                        dgvRow.Cells("EnrolmentPoints").Style.BackColor = Color.PeachPuff
                        dgvRow.Cells("EnrolmentGrade").Style.BackColor = Color.PeachPuff
                        ' The enrolment grade's most recent comparison takes MistyRose, not
                        ' PeachPuff, to match the other most-recent cells. This is the score cell
                        ' the banding block below may recolour.
                        dgvRow.Cells("EnrolmentGradeVAScore_vs_MostRecent").Style.BackColor = Color.MistyRose
                        ' The banding column and its score column first get the plain MistyRose.
                        ' The banding block below overwrites both when a band matches. If the base
                        ' colour were set after that block instead, it would hide the banding.
                        dgvRow.Cells("EnrolmentGradeVAScore_vs_MostRecent_NationalBanding").Style.BackColor = Color.MistyRose

                        ' Band shading applies only to rows whose VA_Type is "L3VA" and whose
                        ' banding value is not null, and only while mShowNationalColourCoding is
                        ' on. And does not short-circuit, so the IsDBNull test does not stop the
                        ' other two operands being evaluated. Bands match on exact text, spaces
                        ' included: "Avg++", "Avg+", "Avg", "Avg -", "Avg - -". Any other value
                        ' keeps MistyRose. The banding cell and the score cell it bands always get
                        ' the same colour.
                        If dgvRow.Cells("VA_Type").Value = "L3VA" And Not IsDBNull(dgvRow.Cells("EnrolmentGradeVAScore_vs_MostRecent_NationalBanding").Value) And mShowNationalColourCoding = True Then
                            ' Each band text maps to one colour: Avg++ to LimeGreen, Avg+ to
                            ' LightGreen, Avg to LemonChiffon, Avg - to NavajoWhite and Avg - - to
                            ' LightCoral. The five tests are separate Ifs, and the texts all
                            ' differ, so at most one of them changes the cell. For a band of Avg+,
                            ' only the second test matches and the cell becomes LightGreen.
                            If dgvRow.Cells("EnrolmentGradeVAScore_vs_MostRecent_NationalBanding").Value = "Avg++" Then
                                dgvRow.Cells("EnrolmentGradeVAScore_vs_MostRecent_NationalBanding").Style.BackColor = Color.LimeGreen
                            End If
                            ' Avg+ and Avg++ are compared as whole strings, not as prefixes. A
                            ' value of Avg++ matches only the test above, never this one.
                            If dgvRow.Cells("EnrolmentGradeVAScore_vs_MostRecent_NationalBanding").Value = "Avg+" Then
                                dgvRow.Cells("EnrolmentGradeVAScore_vs_MostRecent_NationalBanding").Style.BackColor = Color.LightGreen
                            End If
                            ' A plain Avg takes LemonChiffon, between the greens used for the
                            ' bands above it and the NavajoWhite and LightCoral used for the bands
                            ' below it.
                            If dgvRow.Cells("EnrolmentGradeVAScore_vs_MostRecent_NationalBanding").Value = "Avg" Then
                                dgvRow.Cells("EnrolmentGradeVAScore_vs_MostRecent_NationalBanding").Style.BackColor = Color.LemonChiffon
                            End If
                            ' The spaces are part of the text, since Avg - has a space before the
                            ' dash. A stored value of Avg- without that space matches none of the
                            ' five tests, and the cell stays MistyRose.
                            If dgvRow.Cells("EnrolmentGradeVAScore_vs_MostRecent_NationalBanding").Value = "Avg -" Then
                                dgvRow.Cells("EnrolmentGradeVAScore_vs_MostRecent_NationalBanding").Style.BackColor = Color.NavajoWhite
                            End If
                            ' Avg - - also has a space between its two dashes, so a value written
                            ' Avg -- does not match here.
                            If dgvRow.Cells("EnrolmentGradeVAScore_vs_MostRecent_NationalBanding").Value = "Avg - -" Then
                                dgvRow.Cells("EnrolmentGradeVAScore_vs_MostRecent_NationalBanding").Style.BackColor = Color.LightCoral
                            End If

                            'MostRecent Cells
                            If dgvRow.Cells("EnrolmentGradeVAScore_vs_MostRecent_NationalBanding").Value = "Avg++" Then
                                dgvRow.Cells("EnrolmentGradeVAScore_vs_MostRecent").Style.BackColor = Color.LimeGreen
                            End If
                            If dgvRow.Cells("EnrolmentGradeVAScore_vs_MostRecent_NationalBanding").Value = "Avg+" Then
                                dgvRow.Cells("EnrolmentGradeVAScore_vs_MostRecent").Style.BackColor = Color.LightGreen
                            End If
                            If dgvRow.Cells("EnrolmentGradeVAScore_vs_MostRecent_NationalBanding").Value = "Avg" Then
                                dgvRow.Cells("EnrolmentGradeVAScore_vs_MostRecent").Style.BackColor = Color.LemonChiffon
                            End If
                            If dgvRow.Cells("EnrolmentGradeVAScore_vs_MostRecent_NationalBanding").Value = "Avg -" Then
                                dgvRow.Cells("EnrolmentGradeVAScore_vs_MostRecent").Style.BackColor = Color.NavajoWhite
                            End If
                            If dgvRow.Cells("EnrolmentGradeVAScore_vs_MostRecent_NationalBanding").Value = "Avg - -" Then
                                dgvRow.Cells("EnrolmentGradeVAScore_vs_MostRecent").Style.BackColor = Color.LightCoral
                            End If
                        End If

                        ' Each of points 1 to 4 follows the same pattern. Grade and points are
                        ' LavenderBlush, the Orig comparison is Thistle, the Adj comparison is
                        ' LemonChiffon and the MostRecent comparison is MistyRose. Thistle and
                        ' LemonChiffon match the HighlightPurple and HighlightYellow shades used
                        ' above.
                        dgvRow.Cells("Point1_Grade").Style.BackColor = Color.LavenderBlush
                        ' This sets the Point1 grade and points. LavenderBlush is used in this
                        ' branch for every in-year grade and points cell, from Point1 to Point12
                        ' and the in-year most recent pair.
                        dgvRow.Cells("Point1_Points").Style.BackColor = Color.LavenderBlush

                        ' Point1 to Point4 and the in-year most recent each have this guard.
                        ' Because of it, the ten Orig and Adj columns of those five groups are
                        ' needed only while mShowOrigAdj is on.
                        If mShowOrigAdj = True Then
                            dgvRow.Cells("Point1_vs_Orig").Style.BackColor = Color.Thistle
                            dgvRow.Cells("Point1_vs_Adj").Style.BackColor = Color.LemonChiffon
                        End If
                        ' This line is outside the guard, so Point1_vs_MostRecent is needed in
                        ' both modes.
                        dgvRow.Cells("Point1_vs_MostRecent").Style.BackColor = Color.MistyRose

                        ' Point2 uses the same layout and colours as Point1.
                        dgvRow.Cells("Point2_Grade").Style.BackColor = Color.LavenderBlush
                        dgvRow.Cells("Point2_Points").Style.BackColor = Color.LavenderBlush

                        ' Point2's Orig and Adj comparisons are read only in Orig/Adj mode.
                        If mShowOrigAdj = True Then
                            dgvRow.Cells("Point2_vs_Orig").Style.BackColor = Color.Thistle
                            dgvRow.Cells("Point2_vs_Adj").Style.BackColor = Color.LemonChiffon
                        End If
                        ' Point2's most recent comparison is shaded in both modes.
                        dgvRow.Cells("Point2_vs_MostRecent").Style.BackColor = Color.MistyRose

                        ' Point3 follows the same pattern.
                        dgvRow.Cells("Point3_Grade").Style.BackColor = Color.LavenderBlush
                        dgvRow.Cells("Point3_Points").Style.BackColor = Color.LavenderBlush

                        ' Point3's Orig and Adj comparisons are guarded like those of Point1 and
                        ' Point2.
                        If mShowOrigAdj = True Then
                            dgvRow.Cells("Point3_vs_Orig").Style.BackColor = Color.Thistle
                            dgvRow.Cells("Point3_vs_Adj").Style.BackColor = Color.LemonChiffon
                        End If
                        ' Point3's most recent comparison is in MistyRose.
                        dgvRow.Cells("Point3_vs_MostRecent").Style.BackColor = Color.MistyRose

                        ' Point4 is the last point with Orig and Adj comparisons on this form.
                        dgvRow.Cells("Point4_Grade").Style.BackColor = Color.LavenderBlush
                        dgvRow.Cells("Point4_Points").Style.BackColor = Color.LavenderBlush

                        ' This is Point4's guarded Orig and Adj pair.
                        If mShowOrigAdj = True Then
                            dgvRow.Cells("Point4_vs_Orig").Style.BackColor = Color.Thistle
                            dgvRow.Cells("Point4_vs_Adj").Style.BackColor = Color.LemonChiffon
                        End If
                        ' This is Point4's most recent comparison, shaded whatever the flag.
                        dgvRow.Cells("Point4_vs_MostRecent").Style.BackColor = Color.MistyRose

                        ' The in-year most recent grade and points take LavenderBlush, like the
                        ' numbered points. Their comparison against the recent target comes just
                        ' below.
                        dgvRow.Cells("IYMostRecentGrade").Style.BackColor = Color.LavenderBlush
                        dgvRow.Cells("IYMostREcentPoints").Style.BackColor = Color.LavenderBlush

                        If mShowOrigAdj = True Then
                            ' The in-year most recent Orig and Adj comparisons follow the Point1
                            ' to Point4 pattern, Thistle then LemonChiffon.
                            dgvRow.Cells("IYMostRecent_vs_Orig").Style.BackColor = Color.Thistle
                            dgvRow.Cells("IYMostRecent_vs_Adj").Style.BackColor = Color.LemonChiffon
                        End If
                        ' This value cell starts as MistyRose. The in-year banding block at the
                        ' end of this branch may replace that shade, and the MistyRose stays when
                        ' no band matches.
                        dgvRow.Cells("IYMostrecent_vs_RecentTarget").Style.BackColor = Color.MistyRose
                        ' The in-year banding cell also starts as MistyRose, so it too keeps that
                        ' colour when its text is not one of the five bands.
                        dgvRow.Cells("IYMostRecent_vs_RecentTarget_NationalBanding").Style.BackColor = Color.MistyRose

                        ' Points 5 to 12 have only a MostRecent comparison. Orig and Adj columns
                        ' are referenced for points 1 to 4 and the in-year most recent only.
                        dgvRow.Cells("Point5_Grade").Style.BackColor = Color.LavenderBlush
                        ' Points 5 to 12 need only their grade, points and most recent comparison
                        ' columns in this grid.
                        dgvRow.Cells("Point5_Points").Style.BackColor = Color.LavenderBlush

                        ' This is Point5's most recent comparison, shaded in both modes, as with
                        ' every point after it.
                        dgvRow.Cells("Point5_vs_MostRecent").Style.BackColor = Color.MistyRose

                        dgvRow.Cells("Point6_Grade").Style.BackColor = Color.LavenderBlush
                        dgvRow.Cells("Point6_Points").Style.BackColor = Color.LavenderBlush

                        ' This is Point6's most recent comparison.
                        dgvRow.Cells("Point6_vs_MostRecent").Style.BackColor = Color.MistyRose

                        dgvRow.Cells("Point7_Grade").Style.BackColor = Color.LavenderBlush
                        dgvRow.Cells("Point7_Points").Style.BackColor = Color.LavenderBlush

                        ' This is Point7's most recent comparison.
                        dgvRow.Cells("Point7_vs_MostRecent").Style.BackColor = Color.MistyRose

                        dgvRow.Cells("Point8_Grade").Style.BackColor = Color.LavenderBlush
                        dgvRow.Cells("Point8_Points").Style.BackColor = Color.LavenderBlush

                        ' This is Point8's most recent comparison.
                        dgvRow.Cells("Point8_vs_MostRecent").Style.BackColor = Color.MistyRose

                        dgvRow.Cells("Point9_Grade").Style.BackColor = Color.LavenderBlush
                        dgvRow.Cells("Point9_Points").Style.BackColor = Color.LavenderBlush

                        ' This is Point9's most recent comparison.
                        dgvRow.Cells("Point9_vs_MostRecent").Style.BackColor = Color.MistyRose

                        dgvRow.Cells("Point10_Grade").Style.BackColor = Color.LavenderBlush
                        dgvRow.Cells("Point10_Points").Style.BackColor = Color.LavenderBlush

                        ' This is Point10's most recent comparison.
                        dgvRow.Cells("Point10_vs_MostRecent").Style.BackColor = Color.MistyRose

                        dgvRow.Cells("Point11_Grade").Style.BackColor = Color.LavenderBlush
                        dgvRow.Cells("Point11_Points").Style.BackColor = Color.LavenderBlush

                        ' This is Point11's most recent comparison.
                        dgvRow.Cells("Point11_vs_MostRecent").Style.BackColor = Color.MistyRose

                        dgvRow.Cells("Point12_Grade").Style.BackColor = Color.LavenderBlush
                        dgvRow.Cells("Point12_Points").Style.BackColor = Color.LavenderBlush

                        ' Point12 is the last numbered point here. The grouping and details forms
                        ' below also run from 1 to 12.
                        dgvRow.Cells("Point12_vs_MostRecent").Style.BackColor = Color.MistyRose

                        ' The in-year banding follows the same rule as the enrolment banding
                        ' above. The value cell shaded here is IYMostrecent_vs_RecentTarget, spelt
                        ' as on the line that gave it MistyRose.
                        If dgvRow.Cells("VA_Type").Value = "L3VA" And Not IsDBNull(dgvRow.Cells("IYMostRecent_vs_RecentTarget_NationalBanding").Value) And mShowNationalColourCoding = True Then
                            ' This first chain tests and shades the in-year banding cell itself,
                            ' with the same five texts and colours as the enrolment banding.
                            If dgvRow.Cells("IYMostRecent_vs_RecentTarget_NationalBanding").Value = "Avg++" Then
                                dgvRow.Cells("IYMostRecent_vs_RecentTarget_NationalBanding").Style.BackColor = Color.LimeGreen
                            End If
                            If dgvRow.Cells("IYMostRecent_vs_RecentTarget_NationalBanding").Value = "Avg+" Then
                                dgvRow.Cells("IYMostRecent_vs_RecentTarget_NationalBanding").Style.BackColor = Color.LightGreen
                            End If
                            If dgvRow.Cells("IYMostRecent_vs_RecentTarget_NationalBanding").Value = "Avg" Then
                                dgvRow.Cells("IYMostRecent_vs_RecentTarget_NationalBanding").Style.BackColor = Color.LemonChiffon
                            End If
                            If dgvRow.Cells("IYMostRecent_vs_RecentTarget_NationalBanding").Value = "Avg -" Then
                                dgvRow.Cells("IYMostRecent_vs_RecentTarget_NationalBanding").Style.BackColor = Color.NavajoWhite
                            End If
                            If dgvRow.Cells("IYMostRecent_vs_RecentTarget_NationalBanding").Value = "Avg - -" Then
                                dgvRow.Cells("IYMostRecent_vs_RecentTarget_NationalBanding").Style.BackColor = Color.LightCoral
                            End If

                            ' This second chain reads the same band text and gives the value cell
                            ' the matching colour. For a band of Avg - -, both cells end up
                            ' LightCoral.
                            If dgvRow.Cells("IYMostRecent_vs_RecentTarget_NationalBanding").Value = "Avg++" Then
                                dgvRow.Cells("IYMostrecent_vs_RecentTarget").Style.BackColor = Color.LimeGreen
                            End If
                            If dgvRow.Cells("IYMostRecent_vs_RecentTarget_NationalBanding").Value = "Avg+" Then
                                dgvRow.Cells("IYMostrecent_vs_RecentTarget").Style.BackColor = Color.LightGreen
                            End If
                            If dgvRow.Cells("IYMostRecent_vs_RecentTarget_NationalBanding").Value = "Avg" Then
                                dgvRow.Cells("IYMostrecent_vs_RecentTarget").Style.BackColor = Color.LemonChiffon
                            End If
                            If dgvRow.Cells("IYMostRecent_vs_RecentTarget_NationalBanding").Value = "Avg -" Then
                                dgvRow.Cells("IYMostrecent_vs_RecentTarget").Style.BackColor = Color.NavajoWhite
                            End If
                            If dgvRow.Cells("IYMostRecent_vs_RecentTarget_NationalBanding").Value = "Avg - -" Then
                                dgvRow.Cells("IYMostrecent_vs_RecentTarget").Style.BackColor = Color.LightCoral
                            End If
                        End If

                    End If

                    ' The Enrolment grid must carry LookupGrade and EnrolmentGrade. No other
                    ' column is touched for this form.
                    If mParentGridForm.Name = "Enrolment" Then

                        ' The grade cell is set back to White explicitly when the lookup is valid.
                        ' The White overrides any LightCoral left on that cell by an earlier pass,
                        ' so a grade that is no longer "Invalid" loses the highlight.
                        If dgvRow.Cells("LookupGrade").Value = "Invalid" Then
                            ' Only the exact text Invalid gives LightCoral. A LookupGrade of
                            ' Valid, or an empty text, falls to White.
                            dgvRow.Cells("EnrolmentGrade").Style.BackColor = Color.LightCoral
                        Else
                            dgvRow.Cells("EnrolmentGrade").Style.BackColor = Color.White
                        End If

                    End If


                    ' This form has the same two columns and the same two colours as Enrolment.
                    If mParentGridForm.Name = "VAMapping_Details" Then

                        ' This uses the same rule as the Enrolment form, checking the same
                        ' LookupGrade text "Invalid".
                        If dgvRow.Cells("LookupGrade").Value = "Invalid" Then
                            ' LightCoral marks the enrolment grade when the lookup is Invalid.
                            dgvRow.Cells("EnrolmentGrade").Style.BackColor = Color.LightCoral
                        Else
                            ' Any other lookup text resets the cell to White, so a corrected grade
                            ' loses the highlight on the next pass.
                            dgvRow.Cells("EnrolmentGrade").Style.BackColor = Color.White
                        End If

                    End If


                    ' EngMatEnrolment reads ValidGrade in place of LookupGrade, so its grid needs
                    ' ValidGrade and EnrolmentGrade.
                    If mParentGridForm.Name = "EngMatEnrolment" Then

                        ' Here the flag is ValidGrade with the exact text "Red". Any other text
                        ' resets the grade cell to White.
                        If dgvRow.Cells("ValidGrade").Value = "Red" Then
                            ' Red here is a text value held in the ValidGrade column, compared in
                            ' full. The colour applied is LightCoral, not red.
                            dgvRow.Cells("EnrolmentGrade").Style.BackColor = Color.LightCoral
                        Else
                            dgvRow.Cells("EnrolmentGrade").Style.BackColor = Color.White
                        End If

                    End If

                    ' EngMatStudentQOE needs ValidGrade and Grade in its grid.
                    If mParentGridForm.Name = "EngMatStudentQOE" Then

                        ' On this form and the next one, the flagged cell is the one named Grade,
                        ' not EnrolmentGrade.
                        If dgvRow.Cells("ValidGrade").Value = "Red" Then
                            ' A Red flag shades the Grade cell LightCoral.
                            dgvRow.Cells("Grade").Style.BackColor = Color.LightCoral
                        Else
                            dgvRow.Cells("Grade").Style.BackColor = Color.White
                        End If

                    End If

                    ' This form uses the same rule and the same two columns as EngMatStudentQOE.
                    If mParentGridForm.Name = "EngMatStudentQOEByQualandGrade" Then

                        ' The flag text Red gives LightCoral, and any other text gives White.
                        If dgvRow.Cells("ValidGrade").Value = "Red" Then
                            dgvRow.Cells("Grade").Style.BackColor = Color.LightCoral
                        Else
                            dgvRow.Cells("Grade").Style.BackColor = Color.White
                        End If

                    End If

                    ' Both forms share one column set. A column added here must exist in both
                    ' forms' grids.
                    If mParentGridForm.Name = "L3VAStudent" Or mParentGridForm.Name = "L3VAAnalysis_Details" Then

                        ' PaleGreen marks all six 2dp columns on both forms: three prior
                        ' attainment columns, then estimated points, actual points and VA score.
                        ' Nothing here depends on mShowOrigAdj or on any cell value.
                        dgvRow.Cells("PriorAttainment2dp").Style.BackColor = Color.PaleGreen
                        dgvRow.Cells("PriorAttainmentGCSEOnly2dp").Style.BackColor = Color.PaleGreen
                        dgvRow.Cells("PriorAttainmentAll2dp").Style.BackColor = Color.PaleGreen

                        ' Estimated and actual points and the VA score take the same PaleGreen as
                        ' prior attainment.
                        dgvRow.Cells("EstimatedPoints2dp").Style.BackColor = Color.PaleGreen
                        dgvRow.Cells("ActualPoints2dp").Style.BackColor = Color.PaleGreen
                        dgvRow.Cells("ValueAddedScore2dp").Style.BackColor = Color.PaleGreen

                    End If

                    If mParentGridForm.Name = "L3VAAnalysis" Then

                        ' L3VAAnalysis shades only three columns. Its grouped VA score takes
                        ' PaleGreen.
                        dgvRow.Cells("GroupingValueAddedScore").Style.BackColor = Color.PaleGreen


                        ' Enrolment and student counts are LightCyan on both analysis forms.
                        dgvRow.Cells("CountOfEnrol").Style.BackColor = Color.LightCyan
                        ' The student count sits beside the enrolment count in LightCyan.
                        dgvRow.Cells("CountOfStudent").Style.BackColor = Color.LightCyan

                    End If

                    If mParentGridForm.Name = "L3VAStudentMappingInformation" Then
                        ' This form changes the text colour, not the background. Only the exact
                        ' text "Record Mapped Correctly" shows dark green, and every other message
                        ' shows dark red.
                        If dgvRow.Cells("Information").Value = "Record Mapped Correctly" Then
                            ' ForeColor is set in both outcomes, so a message that changes between
                            ' passes also changes colour. The back colour of Information is never
                            ' set here.
                            dgvRow.Cells("Information").Style.ForeColor = Color.DarkGreen
                        Else
                            ' Every other message, an empty text included, shows DarkRed.
                            dgvRow.Cells("Information").Style.ForeColor = Color.DarkRed
                        End If

                    End If


                    ' This form works on grouped rows. Unlike the per-student branch, both college
                    ' QOE columns and both final QOE columns are shaded on every row, with no
                    ' Cohort test.
                    If mParentGridForm.Name = "L3VAAnalysisAllGrouping" Then

                        dgvRow.Cells("GroupingQOEPoints_College").Style.BackColor = Color.PowderBlue
                        dgvRow.Cells("GroupingQOEPoints_GCSE_College").Style.BackColor = Color.PowderBlue
                        ' The final QOE columns keep the LightGreen used per student, and the
                        ' college ones keep PowderBlue.
                        dgvRow.Cells("GroupingQOEPoints_Final").Style.BackColor = Color.LightGreen
                        dgvRow.Cells("GroupingQOEPoints_GCSE_Final").Style.BackColor = Color.LightGreen

                        ' When mShowOrigAdj is True, the AcYrMin columns are set to White rather
                        ' than left alone. The explicit White removes any yellow left on these
                        ' cells by an earlier pass with the flag off.
                        If mShowOrigAdj = True Then
                            ' All six grouping AcYrMin cells, three for points and three for
                            ' grade, are set to White in Orig/Adj mode.
                            dgvRow.Cells("GroupingEstPoints_AcYrMin3").Style.BackColor = Color.White
                            dgvRow.Cells("GroupingEstPoints_AcYrMin2").Style.BackColor = Color.White
                            dgvRow.Cells("GroupingEstPoints_AcYrMin1").Style.BackColor = Color.White

                            ' These are the grade counterparts of the points columns just above.
                            dgvRow.Cells("GroupingEstGrade_AcYrMin3").Style.BackColor = Color.White
                            dgvRow.Cells("GroupingEstGrade_AcYrMin2").Style.BackColor = Color.White
                            dgvRow.Cells("GroupingEstGrade_AcYrMin1").Style.BackColor = Color.White
                        Else
                            ' With the flag off, the grouping shades match the per-student fixed
                            ' scheme: LemonChiffon for points and LightGoldenrodYellow for grade.
                            ' This set has no inflated-grade column.
                            dgvRow.Cells("GroupingEstPoints_AcYrMin3").Style.BackColor = Color.LemonChiffon
                            dgvRow.Cells("GroupingEstPoints_AcYrMin2").Style.BackColor = Color.LemonChiffon
                            dgvRow.Cells("GroupingEstPoints_AcYrMin1").Style.BackColor = Color.LemonChiffon

                            ' Grade cells for the three years back take LightGoldenrodYellow.
                            dgvRow.Cells("GroupingEstGrade_AcYrMin3").Style.BackColor = Color.LightGoldenrodYellow
                            dgvRow.Cells("GroupingEstGrade_AcYrMin2").Style.BackColor = Color.LightGoldenrodYellow
                            dgvRow.Cells("GroupingEstGrade_AcYrMin1").Style.BackColor = Color.LightGoldenrodYellow
                        End If


                        ' Counts are LightCyan. Besides the enrolment and student counts shared
                        ' with L3VAAnalysis, this form shades thirteen in-year counts: one overall
                        ' and one for each point from 1 to 12.
                        dgvRow.Cells("CountOfEnrol").Style.BackColor = Color.LightCyan
                        dgvRow.Cells("CountOfStudent").Style.BackColor = Color.LightCyan

                        ' This is the overall in-year enrolment count, followed by one count per
                        ' point.
                        dgvRow.Cells("CountOfIYEnrol").Style.BackColor = Color.LightCyan

                        dgvRow.Cells("CountofIYEnrolPoint1").Style.BackColor = Color.LightCyan
                        dgvRow.Cells("CountofIYEnrolPoint2").Style.BackColor = Color.LightCyan
                        dgvRow.Cells("CountofIYEnrolPoint3").Style.BackColor = Color.LightCyan
                        dgvRow.Cells("CountofIYEnrolPoint4").Style.BackColor = Color.LightCyan
                        dgvRow.Cells("CountofIYEnrolPoint5").Style.BackColor = Color.LightCyan
                        dgvRow.Cells("CountofIYEnrolPoint6").Style.BackColor = Color.LightCyan
                        dgvRow.Cells("CountofIYEnrolPoint7").Style.BackColor = Color.LightCyan
                        dgvRow.Cells("CountofIYEnrolPoint8").Style.BackColor = Color.LightCyan
                        dgvRow.Cells("CountofIYEnrolPoint9").Style.BackColor = Color.LightCyan
                        dgvRow.Cells("CountofIYEnrolPoint10").Style.BackColor = Color.LightCyan
                        dgvRow.Cells("CountofIYEnrolPoint11").Style.BackColor = Color.LightCyan
                        dgvRow.Cells("CountofIYEnrolPoint12").Style.BackColor = Color.LightCyan

                        ' These are three of the five grouping _L3VAStu columns. The two grade
                        ' ones are shaded after the banding block.
                        dgvRow.Cells("GroupingVAScore_L3VAStu").Style.BackColor = Color.PaleGreen
                        dgvRow.Cells("GroupingEstPoints_L3VAStu").Style.BackColor = Color.PaleGreen
                        dgvRow.Cells("GroupingActPoints_L3VAStu").Style.BackColor = Color.PaleGreen

                        ' Unlike the Est_Act_VAAnalysis branch, the grouping Orig and Adj columns
                        ' are shaded whatever mShowOrigAdj is. This grid must therefore always
                        ' carry them.
                        dgvRow.Cells("GroupingVAScore_vs_Orig").Style.BackColor = Color.Thistle
                        ' Here Orig and Adj for the grouping VA score take Thistle and
                        ' LemonChiffon, as they do per student.
                        dgvRow.Cells("GroupingVAScore_vs_Adj").Style.BackColor = Color.LemonChiffon

                        ' PeachPuff covers grouping enrolment points, grade and both
                        ' enrolment-grade Orig and Adj comparisons. The per-student form does the
                        ' same, but there the comparisons sit behind the mShowOrigAdj guard.
                        dgvRow.Cells("GroupingEnrolmentGradeVAScore_vs_Orig").Style.BackColor = Color.PeachPuff
                        dgvRow.Cells("GroupingEnrolmentGradeVAScore_vs_Adj").Style.BackColor = Color.PeachPuff
                        ' The AcYr comparison keeps the Aquamarine used per student.
                        dgvRow.Cells("GroupingEnrolmentGradeVAScore_vs_AcYr").Style.BackColor = Color.Aquamarine
                        ' This score cell starts as MistyRose, and the banding block below may
                        ' replace that colour.
                        dgvRow.Cells("GroupingEnrolmentGradeVAScore_vs_MostRecent").Style.BackColor = Color.MistyRose
                        dgvRow.Cells("GroupingEnrolmentGradeVAScore_vs_MostRecent_NationalBanding").Style.BackColor = Color.MistyRose

                        ' These are grouping enrolment points and grade, both in PeachPuff.
                        dgvRow.Cells("GroupingEnrolmentPoints").Style.BackColor = Color.PeachPuff
                        dgvRow.Cells("GroupingEnrolmentGrade").Style.BackColor = Color.PeachPuff

                        ' Grouping banding follows the same rule as the per-student one: an L3VA
                        ' row, a non-null band, the flag on, and an exact band text. The MistyRose
                        ' set just above stays for any unmatched value.
                        If dgvRow.Cells("VA_Type").Value = "L3VA" And Not IsDBNull(dgvRow.Cells("GroupingEnrolmentGradeVAScore_vs_MostRecent_NationalBanding").Value) And mShowNationalColourCoding = True Then
                            ' This first chain colours the grouping banding cell by its own text,
                            ' with the same five texts and colours as per student.
                            If dgvRow.Cells("GroupingEnrolmentGradeVAScore_vs_MostRecent_NationalBanding").Value = "Avg++" Then
                                dgvRow.Cells("GroupingEnrolmentGradeVAScore_vs_MostRecent_NationalBanding").Style.BackColor = Color.LimeGreen
                            End If
                            If dgvRow.Cells("GroupingEnrolmentGradeVAScore_vs_MostRecent_NationalBanding").Value = "Avg+" Then
                                dgvRow.Cells("GroupingEnrolmentGradeVAScore_vs_MostRecent_NationalBanding").Style.BackColor = Color.LightGreen
                            End If
                            If dgvRow.Cells("GroupingEnrolmentGradeVAScore_vs_MostRecent_NationalBanding").Value = "Avg" Then
                                dgvRow.Cells("GroupingEnrolmentGradeVAScore_vs_MostRecent_NationalBanding").Style.BackColor = Color.LemonChiffon
                            End If
                            If dgvRow.Cells("GroupingEnrolmentGradeVAScore_vs_MostRecent_NationalBanding").Value = "Avg -" Then
                                dgvRow.Cells("GroupingEnrolmentGradeVAScore_vs_MostRecent_NationalBanding").Style.BackColor = Color.NavajoWhite
                            End If
                            If dgvRow.Cells("GroupingEnrolmentGradeVAScore_vs_MostRecent_NationalBanding").Value = "Avg - -" Then
                                dgvRow.Cells("GroupingEnrolmentGradeVAScore_vs_MostRecent_NationalBanding").Style.BackColor = Color.LightCoral
                            End If

                            ' This second chain gives the grouping score cell the colour of its
                            ' band. For Avg the cell becomes LemonChiffon, and an unlisted text
                            ' leaves it MistyRose.
                            If dgvRow.Cells("GroupingEnrolmentGradeVAScore_vs_MostRecent_NationalBanding").Value = "Avg++" Then
                                dgvRow.Cells("GroupingEnrolmentGradeVAScore_vs_MostRecent").Style.BackColor = Color.LimeGreen
                            End If
                            If dgvRow.Cells("GroupingEnrolmentGradeVAScore_vs_MostRecent_NationalBanding").Value = "Avg+" Then
                                dgvRow.Cells("GroupingEnrolmentGradeVAScore_vs_MostRecent").Style.BackColor = Color.LightGreen
                            End If
                            If dgvRow.Cells("GroupingEnrolmentGradeVAScore_vs_MostRecent_NationalBanding").Value = "Avg" Then
                                dgvRow.Cells("GroupingEnrolmentGradeVAScore_vs_MostRecent").Style.BackColor = Color.LemonChiffon
                            End If
                            If dgvRow.Cells("GroupingEnrolmentGradeVAScore_vs_MostRecent_NationalBanding").Value = "Avg -" Then
                                dgvRow.Cells("GroupingEnrolmentGradeVAScore_vs_MostRecent").Style.BackColor = Color.NavajoWhite
                            End If
                            If dgvRow.Cells("GroupingEnrolmentGradeVAScore_vs_MostRecent_NationalBanding").Value = "Avg - -" Then
                                dgvRow.Cells("GroupingEnrolmentGradeVAScore_vs_MostRecent").Style.BackColor = Color.LightCoral
                            End If
                        End If

                        ' The remaining grouping columns mirror the per-student shades: PaleGreen
                        ' for the _L3VAStu grades, MistyRose for the most recent comparison and
                        ' college estimates, and Aquamarine for the AcYr estimates.
                        dgvRow.Cells("GroupingEstGrade_L3VAStu").Style.BackColor = Color.PaleGreen
                        dgvRow.Cells("GroupingActGrade_L3VAStu").Style.BackColor = Color.PaleGreen
                        dgvRow.Cells("GroupingVAScore_vs_MostRecent").Style.BackColor = Color.MistyRose
                        dgvRow.Cells("GroupingMostRecentCollegeEstPoints").Style.BackColor = Color.MistyRose
                        dgvRow.Cells("GroupingMostRecentCollegeEstGrade").Style.BackColor = Color.MistyRose
                        dgvRow.Cells("GroupingEstPoints_AcYr").Style.BackColor = Color.Aquamarine
                        dgvRow.Cells("GroupingEstGrade_AcYr").Style.BackColor = Color.Aquamarine

                        ' Grades for the in-year most recent and for points 1 to 12 make thirteen
                        ' LavenderBlush cells. The points list below follows the same order.
                        dgvRow.Cells("GroupingIYMostRecentGrade").Style.BackColor = Color.LavenderBlush
                        dgvRow.Cells("GroupingPoint1Grade").Style.BackColor = Color.LavenderBlush
                        dgvRow.Cells("GroupingPoint2Grade").Style.BackColor = Color.LavenderBlush
                        dgvRow.Cells("GroupingPoint3Grade").Style.BackColor = Color.LavenderBlush
                        dgvRow.Cells("GroupingPoint4Grade").Style.BackColor = Color.LavenderBlush
                        dgvRow.Cells("GroupingPoint5Grade").Style.BackColor = Color.LavenderBlush
                        dgvRow.Cells("GroupingPoint6Grade").Style.BackColor = Color.LavenderBlush
                        dgvRow.Cells("GroupingPoint7Grade").Style.BackColor = Color.LavenderBlush
                        dgvRow.Cells("GroupingPoint8Grade").Style.BackColor = Color.LavenderBlush
                        dgvRow.Cells("GroupingPoint9Grade").Style.BackColor = Color.LavenderBlush
                        dgvRow.Cells("GroupingPoint10Grade").Style.BackColor = Color.LavenderBlush
                        dgvRow.Cells("GroupingPoint11Grade").Style.BackColor = Color.LavenderBlush
                        dgvRow.Cells("GroupingPoint12Grade").Style.BackColor = Color.LavenderBlush

                        ' Points for the in-year most recent and points 1 to 12 are thirteen more
                        ' LavenderBlush cells.
                        dgvRow.Cells("GroupingIYMostRecentPoints").Style.BackColor = Color.LavenderBlush
                        dgvRow.Cells("GroupingPoint1Points").Style.BackColor = Color.LavenderBlush
                        dgvRow.Cells("GroupingPoint2Points").Style.BackColor = Color.LavenderBlush
                        dgvRow.Cells("GroupingPoint3Points").Style.BackColor = Color.LavenderBlush
                        dgvRow.Cells("GroupingPoint4Points").Style.BackColor = Color.LavenderBlush
                        dgvRow.Cells("GroupingPoint5Points").Style.BackColor = Color.LavenderBlush
                        dgvRow.Cells("GroupingPoint6Points").Style.BackColor = Color.LavenderBlush
                        dgvRow.Cells("GroupingPoint7Points").Style.BackColor = Color.LavenderBlush
                        dgvRow.Cells("GroupingPoint8Points").Style.BackColor = Color.LavenderBlush
                        dgvRow.Cells("GroupingPoint9Points").Style.BackColor = Color.LavenderBlush
                        dgvRow.Cells("GroupingPoint10Points").Style.BackColor = Color.LavenderBlush
                        dgvRow.Cells("GroupingPoint11Points").Style.BackColor = Color.LavenderBlush
                        dgvRow.Cells("GroupingPoint12Points").Style.BackColor = Color.LavenderBlush

                        ' The in-year most recent Orig and Adj comparisons are shaded without any
                        ' flag test, like the other grouping comparisons.
                        dgvRow.Cells("GroupingIYMostRecent_vs_Orig").Style.BackColor = Color.Thistle
                        dgvRow.Cells("GroupingIYMostRecent_vs_Adj").Style.BackColor = Color.LemonChiffon

                        ' The target comparison and its banding cell both start as MistyRose
                        ' before the Select Case below.
                        dgvRow.Cells("GroupingIYMostRecent_vs_RecentTarget").Style.BackColor = Color.MistyRose
                        dgvRow.Cells("GroupingIYMostRecent_vs_RecentTarget_NationalBanding").Style.BackColor = Color.MistyRose

                        ' This is the same three-part test as elsewhere, on the grouping in-year
                        ' banding cell. The Select Case is reached only when all three parts hold.
                        If dgvRow.Cells("VA_Type").Value = "L3VA" And Not IsDBNull(dgvRow.Cells("GroupingIYMostRecent_vs_RecentTarget_NationalBanding").Value) And mShowNationalColourCoding = True Then
                            ' These are the same five bands as in the If chains elsewhere, written
                            ' as a Select Case. Each band gives both cells one colour, and a value
                            ' matching no Case keeps the MistyRose set above.
                            Select Case dgvRow.Cells("GroupingIYMostRecent_vs_RecentTarget_NationalBanding").Value
                                ' Select Case checks the band text against each Case in order and
                                ' stops at the first match. The Case texts all differ, so the
                                ' colours come out the same as with the If chains. A new band
                                ' needs one new Case that sets both cells.
                                Case "Avg++"
                                    dgvRow.Cells("GroupingIYMostRecent_vs_RecentTarget_NationalBanding").Style.BackColor = Color.LimeGreen
                                    dgvRow.Cells("GroupingIYMostRecent_vs_RecentTarget").Style.BackColor = Color.LimeGreen
                                ' Avg+ gives LightGreen to both cells.
                                Case "Avg+"
                                    dgvRow.Cells("GroupingIYMostRecent_vs_RecentTarget_NationalBanding").Style.BackColor = Color.LightGreen
                                    dgvRow.Cells("GroupingIYMostRecent_vs_RecentTarget").Style.BackColor = Color.LightGreen
                                ' Avg gives LemonChiffon to both cells.
                                Case "Avg"
                                    dgvRow.Cells("GroupingIYMostRecent_vs_RecentTarget_NationalBanding").Style.BackColor = Color.LemonChiffon
                                    dgvRow.Cells("GroupingIYMostRecent_vs_RecentTarget").Style.BackColor = Color.LemonChiffon
                                ' Avg - gives NavajoWhite to both cells. The space before the dash
                                ' must be present.
                                Case "Avg -"
                                    dgvRow.Cells("GroupingIYMostRecent_vs_RecentTarget_NationalBanding").Style.BackColor = Color.NavajoWhite
                                    dgvRow.Cells("GroupingIYMostRecent_vs_RecentTarget").Style.BackColor = Color.NavajoWhite
                                ' Avg - - gives LightCoral to both cells.
                                Case "Avg - -"
                                    dgvRow.Cells("GroupingIYMostRecent_vs_RecentTarget_NationalBanding").Style.BackColor = Color.LightCoral
                                    dgvRow.Cells("GroupingIYMostRecent_vs_RecentTarget").Style.BackColor = Color.LightCoral
                            End Select

                        End If


                        ' Each numbered point's comparison against the recent target is MistyRose.
                        ' Unlike the in-year most recent, no banding block recolours these twelve.
                        dgvRow.Cells("GroupingPoint1_vs_RecentTarget").Style.BackColor = Color.MistyRose
                        dgvRow.Cells("GroupingPoint2_vs_RecentTarget").Style.BackColor = Color.MistyRose
                        dgvRow.Cells("GroupingPoint3_vs_RecentTarget").Style.BackColor = Color.MistyRose
                        dgvRow.Cells("GroupingPoint4_vs_RecentTarget").Style.BackColor = Color.MistyRose
                        dgvRow.Cells("GroupingPoint5_vs_RecentTarget").Style.BackColor = Color.MistyRose
                        dgvRow.Cells("GroupingPoint6_vs_RecentTarget").Style.BackColor = Color.MistyRose
                        dgvRow.Cells("GroupingPoint7_vs_RecentTarget").Style.BackColor = Color.MistyRose
                        dgvRow.Cells("GroupingPoint8_vs_RecentTarget").Style.BackColor = Color.MistyRose
                        dgvRow.Cells("GroupingPoint9_vs_RecentTarget").Style.BackColor = Color.MistyRose
                        dgvRow.Cells("GroupingPoint10_vs_RecentTarget").Style.BackColor = Color.MistyRose
                        dgvRow.Cells("GroupingPoint11_vs_RecentTarget").Style.BackColor = Color.MistyRose
                        dgvRow.Cells("GroupingPoint12_vs_RecentTarget").Style.BackColor = Color.MistyRose

                        ' The STDEVP spread columns are greyed. There is one for the enrolment
                        ' grade, one for the in-year most recent, and one for each in-year point
                        ' from 1 to 12.
                        dgvRow.Cells("EnrolmentGradeVA_MostRecent_STDEVP").Style.BackColor = Color.Gainsboro
                        ' Gainsboro marks fourteen STDEVP columns in all.
                        dgvRow.Cells("IYMostRecentVA_STDEVP").Style.BackColor = Color.Gainsboro
                        dgvRow.Cells("IY1VA_STDEVP").Style.BackColor = Color.Gainsboro
                        dgvRow.Cells("IY2VA_STDEVP").Style.BackColor = Color.Gainsboro
                        dgvRow.Cells("IY3VA_STDEVP").Style.BackColor = Color.Gainsboro
                        dgvRow.Cells("IY4VA_STDEVP").Style.BackColor = Color.Gainsboro
                        dgvRow.Cells("IY5VA_STDEVP").Style.BackColor = Color.Gainsboro
                        dgvRow.Cells("IY6VA_STDEVP").Style.BackColor = Color.Gainsboro
                        dgvRow.Cells("IY7VA_STDEVP").Style.BackColor = Color.Gainsboro
                        dgvRow.Cells("IY8VA_STDEVP").Style.BackColor = Color.Gainsboro
                        dgvRow.Cells("IY9VA_STDEVP").Style.BackColor = Color.Gainsboro
                        dgvRow.Cells("IY10VA_STDEVP").Style.BackColor = Color.Gainsboro
                        dgvRow.Cells("IY11VA_STDEVP").Style.BackColor = Color.Gainsboro
                        dgvRow.Cells("IY12VA_STDEVP").Style.BackColor = Color.Gainsboro

                        ' Each coverage count takes the colour of the group it counts. QOE counts
                        ' are PowderBlue, enrolment points PeachPuff, and DfE VA PaleGreen.
                        dgvRow.Cells("CountofEnrolsWithQOE_All").Style.BackColor = Color.PowderBlue
                        ' The GCSE-based QOE count shares PowderBlue with the all-QOE count.
                        dgvRow.Cells("CountofEnrolsWithQOE_GCSE").Style.BackColor = Color.PowderBlue
                        dgvRow.Cells("CountofEnrolsWithEnrolmentPoints").Style.BackColor = Color.PeachPuff
                        ' The DfE VA count takes PaleGreen, the shade of the _L3VAStu columns it
                        ' counts.
                        dgvRow.Cells("CountofEnrolsWithDfEVA").Style.BackColor = Color.PaleGreen


                    End If


                    ' This branch uses the per-student column names of Est_Act_VAAnalysis. It
                    ' never reads mShowOrigAdj, refers to no Orig or Adj column, and does no
                    ' AcYrMin or highlight shading.
                    If mParentGridForm.Name = "L3VAAnalysisAllGrouping_Details" Then


                        ' All four QOE columns are shaded on each row. There is no Cohort split
                        ' here, unlike the per-student branch.
                        dgvRow.Cells("QOEPoints_College").Style.BackColor = Color.PowderBlue
                        dgvRow.Cells("QOEPoints_GCSE_College").Style.BackColor = Color.PowderBlue
                        dgvRow.Cells("QOEPoints_Final").Style.BackColor = Color.LightGreen
                        dgvRow.Cells("QOEPoints_GCSE_Final").Style.BackColor = Color.LightGreen

                        ' These are three of the five _L3VAStu columns in PaleGreen. The two grade
                        ' columns follow after the banding block.
                        dgvRow.Cells("VAScore_L3VAStu").Style.BackColor = Color.PaleGreen
                        dgvRow.Cells("EstPoints_L3VAStu").Style.BackColor = Color.PaleGreen
                        dgvRow.Cells("ActPoints_L3VAStu").Style.BackColor = Color.PaleGreen
                        ' The AcYr comparison is Aquamarine. The most recent comparison and its
                        ' banding cell start as MistyRose.
                        dgvRow.Cells("EnrolmentGradeVAScore_vs_AcYr").Style.BackColor = Color.Aquamarine
                        dgvRow.Cells("EnrolmentGradeVAScore_vs_MostRecent").Style.BackColor = Color.MistyRose
                        dgvRow.Cells("EnrolmentGradeVAScore_vs_MostRecent_NationalBanding").Style.BackColor = Color.MistyRose

                        ' Enrolment points and grade take PeachPuff.
                        dgvRow.Cells("EnrolmentPoints").Style.BackColor = Color.PeachPuff
                        dgvRow.Cells("EnrolmentGrade").Style.BackColor = Color.PeachPuff

                        ' This is the same banding rule on the details form. The MistyRose set
                        ' just above is what remains when the band text matches none of the five
                        ' values.
                        If dgvRow.Cells("VA_Type").Value = "L3VA" And Not IsDBNull(dgvRow.Cells("EnrolmentGradeVAScore_vs_MostRecent_NationalBanding").Value) And mShowNationalColourCoding = True Then
                            ' This first chain colours the enrolment banding cell on the details
                            ' form.
                            If dgvRow.Cells("EnrolmentGradeVAScore_vs_MostRecent_NationalBanding").Value = "Avg++" Then
                                dgvRow.Cells("EnrolmentGradeVAScore_vs_MostRecent_NationalBanding").Style.BackColor = Color.LimeGreen
                            End If
                            If dgvRow.Cells("EnrolmentGradeVAScore_vs_MostRecent_NationalBanding").Value = "Avg+" Then
                                dgvRow.Cells("EnrolmentGradeVAScore_vs_MostRecent_NationalBanding").Style.BackColor = Color.LightGreen
                            End If
                            If dgvRow.Cells("EnrolmentGradeVAScore_vs_MostRecent_NationalBanding").Value = "Avg" Then
                                dgvRow.Cells("EnrolmentGradeVAScore_vs_MostRecent_NationalBanding").Style.BackColor = Color.LemonChiffon
                            End If
                            If dgvRow.Cells("EnrolmentGradeVAScore_vs_MostRecent_NationalBanding").Value = "Avg -" Then
                                dgvRow.Cells("EnrolmentGradeVAScore_vs_MostRecent_NationalBanding").Style.BackColor = Color.NavajoWhite
                            End If
                            If dgvRow.Cells("EnrolmentGradeVAScore_vs_MostRecent_NationalBanding").Value = "Avg - -" Then
                                dgvRow.Cells("EnrolmentGradeVAScore_vs_MostRecent_NationalBanding").Style.BackColor = Color.LightCoral
                            End If


                            ' This second chain gives the score cell the same colour as its band.
                            If dgvRow.Cells("EnrolmentGradeVAScore_vs_MostRecent_NationalBanding").Value = "Avg++" Then
                                dgvRow.Cells("EnrolmentGradeVAScore_vs_MostRecent").Style.BackColor = Color.LimeGreen
                            End If
                            If dgvRow.Cells("EnrolmentGradeVAScore_vs_MostRecent_NationalBanding").Value = "Avg+" Then
                                dgvRow.Cells("EnrolmentGradeVAScore_vs_MostRecent").Style.BackColor = Color.LightGreen
                            End If
                            If dgvRow.Cells("EnrolmentGradeVAScore_vs_MostRecent_NationalBanding").Value = "Avg" Then
                                dgvRow.Cells("EnrolmentGradeVAScore_vs_MostRecent").Style.BackColor = Color.LemonChiffon
                            End If
                            If dgvRow.Cells("EnrolmentGradeVAScore_vs_MostRecent_NationalBanding").Value = "Avg -" Then
                                dgvRow.Cells("EnrolmentGradeVAScore_vs_MostRecent").Style.BackColor = Color.NavajoWhite
                            End If
                            If dgvRow.Cells("EnrolmentGradeVAScore_vs_MostRecent_NationalBanding").Value = "Avg - -" Then
                                dgvRow.Cells("EnrolmentGradeVAScore_vs_MostRecent").Style.BackColor = Color.LightCoral
                            End If
                        End If

                        ' These are the two grade _L3VAStu columns and the VA score's most recent
                        ' comparison.
                        dgvRow.Cells("EstGrade_L3VAStu").Style.BackColor = Color.PaleGreen
                        dgvRow.Cells("ActGrade_L3VAStu").Style.BackColor = Color.PaleGreen
                        dgvRow.Cells("VAScore_vs_MostRecent").Style.BackColor = Color.MistyRose

                        ' College estimates are MistyRose and AcYr estimates Aquamarine, as on the
                        ' per-student form.
                        dgvRow.Cells("MostRecentCollegeEstPoints").Style.BackColor = Color.MistyRose
                        dgvRow.Cells("MostRecentCollegeEstGrade").Style.BackColor = Color.MistyRose
                        dgvRow.Cells("EstPoints_AcYr").Style.BackColor = Color.Aquamarine
                        dgvRow.Cells("EstGrade_AcYr").Style.BackColor = Color.Aquamarine


                        ' Grades for points 1 to 12 form one list, followed by the points and then
                        ' the most recent comparisons. Each list has twelve entries, so a new
                        ' point needs a line in all three.
                        dgvRow.Cells("Point1_Grade").Style.BackColor = Color.LavenderBlush
                        dgvRow.Cells("Point2_Grade").Style.BackColor = Color.LavenderBlush
                        dgvRow.Cells("Point3_Grade").Style.BackColor = Color.LavenderBlush
                        dgvRow.Cells("Point4_Grade").Style.BackColor = Color.LavenderBlush
                        dgvRow.Cells("Point5_Grade").Style.BackColor = Color.LavenderBlush
                        dgvRow.Cells("Point6_Grade").Style.BackColor = Color.LavenderBlush
                        dgvRow.Cells("Point7_Grade").Style.BackColor = Color.LavenderBlush
                        dgvRow.Cells("Point8_Grade").Style.BackColor = Color.LavenderBlush
                        dgvRow.Cells("Point9_Grade").Style.BackColor = Color.LavenderBlush
                        dgvRow.Cells("Point10_Grade").Style.BackColor = Color.LavenderBlush
                        dgvRow.Cells("Point11_Grade").Style.BackColor = Color.LavenderBlush
                        dgvRow.Cells("Point12_Grade").Style.BackColor = Color.LavenderBlush

                        ' This is the points list for points 1 to 12, in LavenderBlush.
                        dgvRow.Cells("Point1_Points").Style.BackColor = Color.LavenderBlush
                        dgvRow.Cells("Point2_Points").Style.BackColor = Color.LavenderBlush
                        dgvRow.Cells("Point3_Points").Style.BackColor = Color.LavenderBlush
                        dgvRow.Cells("Point4_Points").Style.BackColor = Color.LavenderBlush
                        dgvRow.Cells("Point5_Points").Style.BackColor = Color.LavenderBlush
                        dgvRow.Cells("Point6_Points").Style.BackColor = Color.LavenderBlush
                        dgvRow.Cells("Point7_Points").Style.BackColor = Color.LavenderBlush
                        dgvRow.Cells("Point8_Points").Style.BackColor = Color.LavenderBlush
                        dgvRow.Cells("Point9_Points").Style.BackColor = Color.LavenderBlush
                        dgvRow.Cells("Point10_Points").Style.BackColor = Color.LavenderBlush
                        dgvRow.Cells("Point11_Points").Style.BackColor = Color.LavenderBlush
                        dgvRow.Cells("Point12_Points").Style.BackColor = Color.LavenderBlush

                        ' These are the most recent comparisons for points 1 to 12, in MistyRose.
                        ' No banding block recolours them.
                        dgvRow.Cells("Point1_vs_MostRecent").Style.BackColor = Color.MistyRose
                        dgvRow.Cells("Point2_vs_MostRecent").Style.BackColor = Color.MistyRose
                        dgvRow.Cells("Point3_vs_MostRecent").Style.BackColor = Color.MistyRose
                        dgvRow.Cells("Point4_vs_MostRecent").Style.BackColor = Color.MistyRose
                        dgvRow.Cells("Point5_vs_MostRecent").Style.BackColor = Color.MistyRose
                        dgvRow.Cells("Point6_vs_MostRecent").Style.BackColor = Color.MistyRose
                        dgvRow.Cells("Point7_vs_MostRecent").Style.BackColor = Color.MistyRose
                        dgvRow.Cells("Point8_vs_MostRecent").Style.BackColor = Color.MistyRose
                        dgvRow.Cells("Point9_vs_MostRecent").Style.BackColor = Color.MistyRose
                        dgvRow.Cells("Point10_vs_MostRecent").Style.BackColor = Color.MistyRose
                        dgvRow.Cells("Point11_vs_MostRecent").Style.BackColor = Color.MistyRose
                        dgvRow.Cells("Point12_vs_MostRecent").Style.BackColor = Color.MistyRose

                        ' This is the in-year most recent pair. Its target comparison and banding
                        ' cell start as MistyRose before the banding block below.
                        dgvRow.Cells("IYMostRecentGrade").Style.BackColor = Color.LavenderBlush
                        dgvRow.Cells("IYMostRecentPoints").Style.BackColor = Color.LavenderBlush
                        dgvRow.Cells("IYMostRecent_vs_RecentTarget").Style.BackColor = Color.MistyRose
                        dgvRow.Cells("IYMostRecent_vs_RecentTarget_NationalBanding").Style.BackColor = Color.MistyRose


                        ' The in-year banding on the details form uses the same exact band texts
                        ' and the same colour per band as the enrolment banding.
                        If dgvRow.Cells("VA_Type").Value = "L3VA" And Not IsDBNull(dgvRow.Cells("IYMostRecent_vs_RecentTarget_NationalBanding").Value) And mShowNationalColourCoding = True Then
                            ' This first chain colours the in-year banding cell by its text.
                            If dgvRow.Cells("IYMostRecent_vs_RecentTarget_NationalBanding").Value = "Avg++" Then
                                dgvRow.Cells("IYMostRecent_vs_RecentTarget_NationalBanding").Style.BackColor = Color.LimeGreen
                            End If
                            If dgvRow.Cells("IYMostRecent_vs_RecentTarget_NationalBanding").Value = "Avg+" Then
                                dgvRow.Cells("IYMostRecent_vs_RecentTarget_NationalBanding").Style.BackColor = Color.LightGreen
                            End If
                            If dgvRow.Cells("IYMostRecent_vs_RecentTarget_NationalBanding").Value = "Avg" Then
                                dgvRow.Cells("IYMostRecent_vs_RecentTarget_NationalBanding").Style.BackColor = Color.LemonChiffon
                            End If
                            If dgvRow.Cells("IYMostRecent_vs_RecentTarget_NationalBanding").Value = "Avg -" Then
                                dgvRow.Cells("IYMostRecent_vs_RecentTarget_NationalBanding").Style.BackColor = Color.NavajoWhite
                            End If
                            If dgvRow.Cells("IYMostRecent_vs_RecentTarget_NationalBanding").Value = "Avg - -" Then
                                dgvRow.Cells("IYMostRecent_vs_RecentTarget_NationalBanding").Style.BackColor = Color.LightCoral
                            End If

                            ' This second chain gives the in-year value cell the band's colour.
                            If dgvRow.Cells("IYMostRecent_vs_RecentTarget_NationalBanding").Value = "Avg++" Then
                                dgvRow.Cells("IYMostRecent_vs_RecentTarget").Style.BackColor = Color.LimeGreen
                            End If
                            If dgvRow.Cells("IYMostRecent_vs_RecentTarget_NationalBanding").Value = "Avg+" Then
                                dgvRow.Cells("IYMostRecent_vs_RecentTarget").Style.BackColor = Color.LightGreen
                            End If
                            If dgvRow.Cells("IYMostRecent_vs_RecentTarget_NationalBanding").Value = "Avg" Then
                                dgvRow.Cells("IYMostRecent_vs_RecentTarget").Style.BackColor = Color.LemonChiffon
                            End If
                            If dgvRow.Cells("IYMostRecent_vs_RecentTarget_NationalBanding").Value = "Avg -" Then
                                dgvRow.Cells("IYMostRecent_vs_RecentTarget").Style.BackColor = Color.NavajoWhite
                            End If
                            If dgvRow.Cells("IYMostRecent_vs_RecentTarget_NationalBanding").Value = "Avg - -" Then
                                dgvRow.Cells("IYMostRecent_vs_RecentTarget").Style.BackColor = Color.LightCoral
                            End If
                        End If

                    End If


                    ' These two forms share Diff, Points and NationalAvg, so all three must exist
                    ' in both grids.
                    If mParentGridForm.Name = "KS5AimStudent" Or mParentGridForm.Name = "L3VAAnalysisCA_Details" Then

                        'Prior Attainment
                        dgvRow.Cells("Diff").Style.BackColor = Color.PaleGreen
                        ' Points and NationalAvg take the same PaleGreen as Diff. There is no
                        ' value test, so every row looks the same.
                        dgvRow.Cells("Points").Style.BackColor = Color.PaleGreen
                        dgvRow.Cells("NationalAvg").Style.BackColor = Color.PaleGreen

                    End If

                    ' The year 1, 2 and 3 column groups each get their own shade. Capped and
                    ' uncapped progress for a year share that year's shade.
                    If mParentGridForm.Name = "EngMatDfE3YrAnalysis" Then
                        ' Year 1 columns take PapayaWhip, year 2 Moccasin and year 3 PeachPuff.
                        dgvRow.Cells("Yr1_Age16_IsEnrolled").Style.BackColor = Color.PapayaWhip
                        dgvRow.Cells("Yr1_AcademicYearID").Style.BackColor = Color.PapayaWhip
                        dgvRow.Cells("Yr1_Start").Style.BackColor = Color.PapayaWhip
                        dgvRow.Cells("Yr1_End").Style.BackColor = Color.PapayaWhip
                        dgvRow.Cells("Yr1_Age16_Progress").Style.BackColor = Color.PapayaWhip
                        dgvRow.Cells("CappedYr1_Age16_Progress").Style.BackColor = Color.PapayaWhip

                        ' These are the year 2 columns in Moccasin, including capped progress.
                        dgvRow.Cells("Yr2_Age17_IsEnrolled").Style.BackColor = Color.Moccasin
                        dgvRow.Cells("Yr2_AcademicYearID").Style.BackColor = Color.Moccasin
                        dgvRow.Cells("Yr2_Start").Style.BackColor = Color.Moccasin
                        dgvRow.Cells("Yr2_End").Style.BackColor = Color.Moccasin
                        dgvRow.Cells("Yr2_Age17_Progress").Style.BackColor = Color.Moccasin
                        dgvRow.Cells("CappedYr2_Age17_Progress").Style.BackColor = Color.Moccasin

                        ' These are the year 3 columns in PeachPuff.
                        dgvRow.Cells("Yr3_Age18_IsEnrolled").Style.BackColor = Color.PeachPuff
                        dgvRow.Cells("Yr3_AcademicYearID").Style.BackColor = Color.PeachPuff
                        dgvRow.Cells("Yr3_Start").Style.BackColor = Color.PeachPuff
                        dgvRow.Cells("Yr3_End").Style.BackColor = Color.PeachPuff
                        dgvRow.Cells("Yr3_Age18_Progress").Style.BackColor = Color.PeachPuff
                        dgvRow.Cells("CappedYr3_Age18_Progress").Style.BackColor = Color.PeachPuff

                        ' Overall progress, capped and uncapped, is LavenderBlush, set apart from
                        ' the three year shades.
                        dgvRow.Cells("OverallProgress").Style.BackColor = Color.LavenderBlush
                        dgvRow.Cells("CappedOverallProgress").Style.BackColor = Color.LavenderBlush

                        ' These six DfE3Yr columns take PaleGreen. Both in-year analysis forms
                        ' below shade the same six names the same way, so all three grids need
                        ' them.
                        dgvRow.Cells("DfE3Yr_Progress").Style.BackColor = Color.PaleGreen
                        dgvRow.Cells("DfE3Yr_Progress_Year").Style.BackColor = Color.PaleGreen
                        dgvRow.Cells("DfE3Yr_Progress_StudentInMeasure").Style.BackColor = Color.PaleGreen
                        dgvRow.Cells("College_vs_DfE_Progress").Style.BackColor = Color.PaleGreen
                        dgvRow.Cells("DfE3Yr_BaselinePoints").Style.BackColor = Color.PaleGreen
                        dgvRow.Cells("DfE3Yr_HighestPoints").Style.BackColor = Color.PaleGreen


                    End If

                    ' In-year points alternate with progress for each check point from 1 to 12.
                    ' Points are LavenderBlush and progress PeachPuff, and cumulative progress is
                    ' PeachPuff too.
                    If mParentGridForm.Name = "EngMatInYearAnalysis" Then
                        ' Prior attainment starts the PowderBlue start group. Enr_MaxPts and the
                        ' two max potential progress columns take Thistle.
                        dgvRow.Cells("PriorAttainment_KS4").Style.BackColor = Color.PowderBlue
                        dgvRow.Cells("Enr_MaxPts").Style.BackColor = Color.Thistle
                        dgvRow.Cells("MaxPotentialProgress").Style.BackColor = Color.Thistle
                        dgvRow.Cells("CumulativeMaxPotentialProgress").Style.BackColor = Color.Thistle

                        ' Five count and withdrawal columns take LemonChiffon.
                        dgvRow.Cells("NumCont").Style.BackColor = Color.LemonChiffon
                        dgvRow.Cells("NumComp").Style.BackColor = Color.LemonChiffon
                        dgvRow.Cells("NumWD").Style.BackColor = Color.LemonChiffon
                        dgvRow.Cells("WDNumDays").Style.BackColor = Color.LemonChiffon
                        dgvRow.Cells("NumApproved").Style.BackColor = Color.LemonChiffon
                        ' The start points and start QOE details take PowderBlue.
                        dgvRow.Cells("StartPoints").Style.BackColor = Color.PowderBlue
                        dgvRow.Cells("StartInfo").Style.BackColor = Color.PowderBlue
                        dgvRow.Cells("StartQOE_HighestGrade").Style.BackColor = Color.PowderBlue
                        dgvRow.Cells("StartQOE_HighestQualType").Style.BackColor = Color.PowderBlue

                        ' The cumulative start columns keep the PowderBlue of their plain
                        ' versions. This form has InitialStart where the enrolment form below has
                        ' CumulativeStartPoints.
                        dgvRow.Cells("InitialStart").Style.BackColor = Color.PowderBlue
                        dgvRow.Cells("CumulativeStartInfo").Style.BackColor = Color.PowderBlue
                        dgvRow.Cells("CumulativeStartQOE_HighestGrade").Style.BackColor = Color.PowderBlue
                        dgvRow.Cells("CumulativeStartQOE_HighestQualType").Style.BackColor = Color.PowderBlue
                        ' EndPoints is PeachPuff. Plain and capped progress, cumulative or not,
                        ' are MistyRose.
                        dgvRow.Cells("EndPoints").Style.BackColor = Color.PeachPuff
                        dgvRow.Cells("Progress").Style.BackColor = Color.MistyRose
                        dgvRow.Cells("CappedProgress").Style.BackColor = Color.MistyRose
                        dgvRow.Cells("CumulativeProgress").Style.BackColor = Color.MistyRose
                        dgvRow.Cells("CumulativeCappedProgress").Style.BackColor = Color.MistyRose
                        ' Checkpoints 1 to 4 come as IYPoints and IYProgress pairs, followed by
                        ' their four cumulative progress cells. The same layout repeats for 5 to 8
                        ' and 9 to 12.
                        dgvRow.Cells("IYPoints1").Style.BackColor = Color.LavenderBlush
                        dgvRow.Cells("IYProgress1").Style.BackColor = Color.PeachPuff
                        dgvRow.Cells("IYPoints2").Style.BackColor = Color.LavenderBlush
                        dgvRow.Cells("IYProgress2").Style.BackColor = Color.PeachPuff
                        dgvRow.Cells("IYPoints3").Style.BackColor = Color.LavenderBlush
                        dgvRow.Cells("IYProgress3").Style.BackColor = Color.PeachPuff
                        dgvRow.Cells("IYPoints4").Style.BackColor = Color.LavenderBlush
                        dgvRow.Cells("IYProgress4").Style.BackColor = Color.PeachPuff
                        dgvRow.Cells("CumulativeIYProgress1").Style.BackColor = Color.PeachPuff
                        dgvRow.Cells("CumulativeIYProgress2").Style.BackColor = Color.PeachPuff
                        dgvRow.Cells("CumulativeIYProgress3").Style.BackColor = Color.PeachPuff
                        dgvRow.Cells("CumulativeIYProgress4").Style.BackColor = Color.PeachPuff

                        ' This is the layout for checkpoints 5 to 8.
                        dgvRow.Cells("IYPoints5").Style.BackColor = Color.LavenderBlush
                        dgvRow.Cells("IYProgress5").Style.BackColor = Color.PeachPuff
                        dgvRow.Cells("IYPoints6").Style.BackColor = Color.LavenderBlush
                        dgvRow.Cells("IYProgress6").Style.BackColor = Color.PeachPuff
                        dgvRow.Cells("IYPoints7").Style.BackColor = Color.LavenderBlush
                        dgvRow.Cells("IYProgress7").Style.BackColor = Color.PeachPuff
                        dgvRow.Cells("IYPoints8").Style.BackColor = Color.LavenderBlush
                        dgvRow.Cells("IYProgress8").Style.BackColor = Color.PeachPuff
                        dgvRow.Cells("CumulativeIYProgress5").Style.BackColor = Color.PeachPuff
                        dgvRow.Cells("CumulativeIYProgress6").Style.BackColor = Color.PeachPuff
                        dgvRow.Cells("CumulativeIYProgress7").Style.BackColor = Color.PeachPuff
                        dgvRow.Cells("CumulativeIYProgress8").Style.BackColor = Color.PeachPuff

                        ' This is the layout for checkpoints 9 to 12.
                        dgvRow.Cells("IYPoints9").Style.BackColor = Color.LavenderBlush
                        dgvRow.Cells("IYProgress9").Style.BackColor = Color.PeachPuff
                        dgvRow.Cells("IYPoints10").Style.BackColor = Color.LavenderBlush
                        dgvRow.Cells("IYProgress10").Style.BackColor = Color.PeachPuff
                        dgvRow.Cells("IYPoints11").Style.BackColor = Color.LavenderBlush
                        dgvRow.Cells("IYProgress11").Style.BackColor = Color.PeachPuff
                        dgvRow.Cells("IYPoints12").Style.BackColor = Color.LavenderBlush
                        dgvRow.Cells("IYProgress12").Style.BackColor = Color.PeachPuff
                        dgvRow.Cells("CumulativeIYProgress9").Style.BackColor = Color.PeachPuff
                        dgvRow.Cells("CumulativeIYProgress10").Style.BackColor = Color.PeachPuff
                        dgvRow.Cells("CumulativeIYProgress11").Style.BackColor = Color.PeachPuff
                        dgvRow.Cells("CumulativeIYProgress12").Style.BackColor = Color.PeachPuff

                        ' The most recent checkpoint takes the same shades as the numbered ones.
                        dgvRow.Cells("IYPointsMostRecent").Style.BackColor = Color.LavenderBlush
                        dgvRow.Cells("IYProgressMostRecent").Style.BackColor = Color.PeachPuff
                        dgvRow.Cells("CumulativeIYProgressMostRecent").Style.BackColor = Color.PeachPuff

                        ' These are the shared DfE3Yr columns in PaleGreen.
                        dgvRow.Cells("DfE3Yr_Progress").Style.BackColor = Color.PaleGreen
                        dgvRow.Cells("DfE3Yr_Progress_Year").Style.BackColor = Color.PaleGreen
                        dgvRow.Cells("DfE3Yr_Progress_StudentInMeasure").Style.BackColor = Color.PaleGreen
                        dgvRow.Cells("College_vs_DfE_Progress").Style.BackColor = Color.PaleGreen
                        dgvRow.Cells("DfE3Yr_BaselinePoints").Style.BackColor = Color.PaleGreen
                        dgvRow.Cells("DfE3Yr_HighestPoints").Style.BackColor = Color.PaleGreen
                    End If

                    ' This shares many column names with EngMatInYearAnalysis and gives them the
                    ' same colours. It adds per-point grades, mapped and capped points, and target
                    ' columns.
                    If mParentGridForm.Name = "EngMatInYearAnalysisEnrolment" Then
                        ' The enrolment form starts with the PowderBlue start group. It has
                        ' CumulativeStartPoints in place of InitialStart.
                        dgvRow.Cells("PriorAttainment_KS4").Style.BackColor = Color.PowderBlue
                        dgvRow.Cells("StartPoints").Style.BackColor = Color.PowderBlue
                        dgvRow.Cells("StartInfo").Style.BackColor = Color.PowderBlue
                        dgvRow.Cells("StartQOE_HighestGrade").Style.BackColor = Color.PowderBlue
                        dgvRow.Cells("StartQOE_HighestQualType").Style.BackColor = Color.PowderBlue

                        dgvRow.Cells("CumulativeStartPoints").Style.BackColor = Color.PowderBlue
                        dgvRow.Cells("CumulativeStartInfo").Style.BackColor = Color.PowderBlue
                        dgvRow.Cells("CumulativeStartQOE_HighestGrade").Style.BackColor = Color.PowderBlue
                        dgvRow.Cells("CumulativeStartQOE_HighestQualType").Style.BackColor = Color.PowderBlue

                        ' PeachPuff marks enrolment grade, mapped grade and capped points.
                        dgvRow.Cells("EnrolmentGrade").Style.BackColor = Color.PeachPuff
                        dgvRow.Cells("MappedGrade").Style.BackColor = Color.PeachPuff
                        dgvRow.Cells("CappedPoints").Style.BackColor = Color.PeachPuff

                        ' MaximumAvailablePoints takes the Thistle that Enr_MaxPts takes on the
                        ' in-year form.
                        dgvRow.Cells("MaximumAvailablePoints").Style.BackColor = Color.Thistle
                        dgvRow.Cells("MaxPotentialProgress").Style.BackColor = Color.Thistle
                        dgvRow.Cells("CumulativeMaxPotentialProgress").Style.BackColor = Color.Thistle

                        ' Five target columns take LemonChiffon.
                        dgvRow.Cells("PersonalTargetGrade").Style.BackColor = Color.LemonChiffon
                        dgvRow.Cells("TargetGrade").Style.BackColor = Color.LemonChiffon
                        dgvRow.Cells("TargetPoints").Style.BackColor = Color.LemonChiffon
                        dgvRow.Cells("CumulativeTargetGrade").Style.BackColor = Color.LemonChiffon
                        dgvRow.Cells("CumulativeTargetPoints").Style.BackColor = Color.LemonChiffon

                        ' The four progress columns take MistyRose, as on the in-year form.
                        dgvRow.Cells("Progress").Style.BackColor = Color.MistyRose
                        dgvRow.Cells("CappedProgress").Style.BackColor = Color.MistyRose
                        dgvRow.Cells("CumulativeProgress").Style.BackColor = Color.MistyRose
                        dgvRow.Cells("CumulativeCappedProgress").Style.BackColor = Color.MistyRose

                        ' Each checkpoint has points, grade and progress here. Points and grade
                        ' are LavenderBlush, and progress is PeachPuff.
                        dgvRow.Cells("IYPoints1").Style.BackColor = Color.LavenderBlush
                        dgvRow.Cells("IYGrade1").Style.BackColor = Color.LavenderBlush
                        dgvRow.Cells("IYProgress1").Style.BackColor = Color.PeachPuff
                        dgvRow.Cells("IYPoints2").Style.BackColor = Color.LavenderBlush
                        dgvRow.Cells("IYGrade2").Style.BackColor = Color.LavenderBlush
                        dgvRow.Cells("IYProgress2").Style.BackColor = Color.PeachPuff
                        dgvRow.Cells("IYPoints3").Style.BackColor = Color.LavenderBlush
                        dgvRow.Cells("IYGrade3").Style.BackColor = Color.LavenderBlush
                        dgvRow.Cells("IYProgress3").Style.BackColor = Color.PeachPuff
                        dgvRow.Cells("IYPoints4").Style.BackColor = Color.LavenderBlush
                        dgvRow.Cells("IYGrade4").Style.BackColor = Color.LavenderBlush
                        dgvRow.Cells("IYProgress4").Style.BackColor = Color.PeachPuff

                        ' This is checkpoints 5 to 8 in the same three-column layout.
                        dgvRow.Cells("IYPoints5").Style.BackColor = Color.LavenderBlush
                        dgvRow.Cells("IYGrade5").Style.BackColor = Color.LavenderBlush
                        dgvRow.Cells("IYProgress5").Style.BackColor = Color.PeachPuff
                        dgvRow.Cells("IYPoints6").Style.BackColor = Color.LavenderBlush
                        dgvRow.Cells("IYGrade6").Style.BackColor = Color.LavenderBlush
                        dgvRow.Cells("IYProgress6").Style.BackColor = Color.PeachPuff
                        dgvRow.Cells("IYPoints7").Style.BackColor = Color.LavenderBlush
                        dgvRow.Cells("IYGrade7").Style.BackColor = Color.LavenderBlush
                        dgvRow.Cells("IYProgress7").Style.BackColor = Color.PeachPuff
                        dgvRow.Cells("IYPoints8").Style.BackColor = Color.LavenderBlush
                        dgvRow.Cells("IYGrade8").Style.BackColor = Color.LavenderBlush
                        dgvRow.Cells("IYProgress8").Style.BackColor = Color.PeachPuff

                        ' This is checkpoints 9 to 12 in the same three-column layout.
                        dgvRow.Cells("IYPoints9").Style.BackColor = Color.LavenderBlush
                        dgvRow.Cells("IYGrade9").Style.BackColor = Color.LavenderBlush
                        dgvRow.Cells("IYProgress9").Style.BackColor = Color.PeachPuff
                        dgvRow.Cells("IYPoints10").Style.BackColor = Color.LavenderBlush
                        dgvRow.Cells("IYGrade10").Style.BackColor = Color.LavenderBlush
                        dgvRow.Cells("IYProgress10").Style.BackColor = Color.PeachPuff
                        dgvRow.Cells("IYPoints11").Style.BackColor = Color.LavenderBlush
                        dgvRow.Cells("IYGrade11").Style.BackColor = Color.LavenderBlush
                        dgvRow.Cells("IYProgress11").Style.BackColor = Color.PeachPuff
                        dgvRow.Cells("IYPoints12").Style.BackColor = Color.LavenderBlush
                        dgvRow.Cells("IYGrade12").Style.BackColor = Color.LavenderBlush
                        dgvRow.Cells("IYProgress12").Style.BackColor = Color.PeachPuff


                        ' Cumulative progress for all twelve checkpoints is listed in a single
                        ' block here.
                        dgvRow.Cells("CumulativeIYProgress1").Style.BackColor = Color.PeachPuff
                        dgvRow.Cells("CumulativeIYProgress2").Style.BackColor = Color.PeachPuff
                        dgvRow.Cells("CumulativeIYProgress3").Style.BackColor = Color.PeachPuff
                        dgvRow.Cells("CumulativeIYProgress4").Style.BackColor = Color.PeachPuff
                        dgvRow.Cells("CumulativeIYProgress5").Style.BackColor = Color.PeachPuff
                        dgvRow.Cells("CumulativeIYProgress6").Style.BackColor = Color.PeachPuff
                        dgvRow.Cells("CumulativeIYProgress7").Style.BackColor = Color.PeachPuff
                        dgvRow.Cells("CumulativeIYProgress8").Style.BackColor = Color.PeachPuff
                        dgvRow.Cells("CumulativeIYProgress9").Style.BackColor = Color.PeachPuff
                        dgvRow.Cells("CumulativeIYProgress10").Style.BackColor = Color.PeachPuff
                        dgvRow.Cells("CumulativeIYProgress11").Style.BackColor = Color.PeachPuff
                        dgvRow.Cells("CumulativeIYProgress12").Style.BackColor = Color.PeachPuff

                        ' The most recent checkpoint names here start with MostRecentIY. The
                        ' in-year form uses IYPointsMostRecent instead, and only the progress
                        ' names are shared.
                        dgvRow.Cells("MostRecentIYPoints").Style.BackColor = Color.LavenderBlush
                        dgvRow.Cells("MostRecentIYGrade").Style.BackColor = Color.LavenderBlush
                        dgvRow.Cells("IYProgressMostRecent").Style.BackColor = Color.PeachPuff
                        dgvRow.Cells("CumulativeIYProgressMostRecent").Style.BackColor = Color.PeachPuff


                        ' These are the same six DfE3Yr columns in PaleGreen.
                        dgvRow.Cells("DfE3Yr_Progress").Style.BackColor = Color.PaleGreen
                        dgvRow.Cells("DfE3Yr_Progress_Year").Style.BackColor = Color.PaleGreen
                        dgvRow.Cells("DfE3Yr_Progress_StudentInMeasure").Style.BackColor = Color.PaleGreen
                        dgvRow.Cells("College_vs_DfE_Progress").Style.BackColor = Color.PaleGreen
                        dgvRow.Cells("DfE3Yr_BaselinePoints").Style.BackColor = Color.PaleGreen
                        dgvRow.Cells("DfE3Yr_HighestPoints").Style.BackColor = Color.PaleGreen

                    End If

                    ' The column groups are student identity in PaleGreen, the enrolment year in
                    ' LemonChiffon, and the learning aim details in LightYellow.
                    If mParentGridForm.Name = "TablesCheckingProgression" Then


                        ' AcademicYearID alone takes LightGreen, a different shade from the
                        ' PaleGreen identity columns that follow.
                        dgvRow.Cells("AcademicYearID").Style.BackColor = Color.LightGreen

                        ' These are the student identity and totals columns in PaleGreen.
                        dgvRow.Cells("Source").Style.BackColor = Color.PaleGreen
                        dgvRow.Cells("StudentRef").Style.BackColor = Color.PaleGreen
                        dgvRow.Cells("ForvusIndex").Style.BackColor = Color.PaleGreen
                        dgvRow.Cells("Surname").Style.BackColor = Color.PaleGreen
                        dgvRow.Cells("Forename").Style.BackColor = Color.PaleGreen
                        dgvRow.Cells("Gender").Style.BackColor = Color.PaleGreen
                        dgvRow.Cells("DateofBirth").Style.BackColor = Color.PaleGreen
                        dgvRow.Cells("Age").Style.BackColor = Color.PaleGreen
                        dgvRow.Cells("TotalEntries").Style.BackColor = Color.PaleGreen
                        dgvRow.Cells("TotalPoints").Style.BackColor = Color.PaleGreen

                        ' The enrolment year column sits alone in LemonChiffon.
                        dgvRow.Cells("EnrolAcYr").Style.BackColor = Color.LemonChiffon

                        ' These are the learning aim details in LightYellow.
                        dgvRow.Cells("LearningAimRef").Style.BackColor = Color.LightYellow
                        dgvRow.Cells("QualificationDescription").Style.BackColor = Color.LightYellow
                        dgvRow.Cells("StartDate").Style.BackColor = Color.LightYellow
                        dgvRow.Cells("PlannedEndDate").Style.BackColor = Color.LightYellow
                        dgvRow.Cells("ActualEndDate").Style.BackColor = Color.LightYellow
                        dgvRow.Cells("CompletionID").Style.BackColor = Color.LightYellow
                        dgvRow.Cells("CompletionStatus").Style.BackColor = Color.LightYellow
                        dgvRow.Cells("WDNumDaysAfterStart").Style.BackColor = Color.LightYellow
                        dgvRow.Cells("EnrolQualification").Style.BackColor = Color.LightYellow
                        dgvRow.Cells("VAType").Style.BackColor = Color.LightYellow
                        dgvRow.Cells("AgeOn31Aug").Style.BackColor = Color.LightYellow
                        ' This is the last column of the last branch. Each row's pass ends here
                        ' before the loop moves to the next row.
                        dgvRow.Cells("EnrolLAImInScope").Style.BackColor = Color.LightYellow

                    End If

                Next
                ' This is reached only when every row was processed without an exception. So
                ' mCellsColoured being True means the whole grid was shaded. It is left unchanged
                ' when the row limit is exceeded.
                mCellsColoured = True
            Else
                ' When over the limit, no cell is shaded and only the notice is shown. The number
                ' in the text is the configured limit, so a limit of 5000 reads "exceeds limit
                ' (5000)".
                lblrecordLimit.Visible = True
                ' This label is only ever made visible here. Within the limit, this method leaves
                ' its Visible and Text as they were. The limit is converted with ToString and
                ' placed inside the brackets.
                lblrecordLimit.Text = "Colours and Totals not displayed because number of records exceeds limit (" & mGridColour_FooterLimit.ToString & ").  See System Values."
            End If
        Catch ex As Exception
        End Try


    End Sub


#End Region


End Class
