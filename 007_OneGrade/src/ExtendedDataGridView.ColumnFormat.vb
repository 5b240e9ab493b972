' Adds a step to the grid control that sets two-decimal number formatting on named columns of its
' inner DataGridView1. The set of columns depends on the Name of the form held in mParentGridForm.
' Only the display format changes: cell values, column order and visibility stay as they are. The
' step relies on state shared with the rest of the class, namely the grid's columns and the parent
' form reference, so it only has an effect after both are in place. Any exception goes to
' ErrMsgbox.Show and is not rethrown, so the caller carries on either way.
Partial Public Class ExtendedDataGridView
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Applies the "N2" standard numeric format, which shows a number with group separators and two
    ''' decimals in the current culture. For example, 1234.5 shows as "1,234.50" under an English
    ''' culture and 3.14159 shows as "3.14". Only the display string changes, so the cell value
    ''' keeps its full precision for sorting and reading back. Cells holding non-numeric values such
    ''' as strings are shown unchanged. Columns not named for the matching form keep whatever format
    ''' they had.
    ''' </summary>
    Private Sub SetColumnFormat()
        ' Each lookup by name needs the column to exist. The string indexer gives Nothing for an
        ' unknown name, so reading DefaultCellStyle from it raises an exception that lands in the
        ' Catch below and ends the method, and the block's later columns keep their earlier
        ' format. The grid's columns must therefore exist before this runs.
        Try
            ' Without a parent form there is no name to match, so nothing is formatted and every
            ' column keeps its existing format.
            If Not IsNothing(mParentGridForm) Then

                ' The match is on the form's Name string, so a form with any other name falls
                ' through both checks and gets no formatting here. The two checks are separate Ifs
                ' rather than ElseIf, but one name cannot equal both strings, so at most one block
                ' runs.
                If mParentGridForm.Name = "Est_Act_VAAnalysis" Then

                    ' Covers the widest column set: the QOEPoints, EstPoints, ActPoints and
                    ' VAScore columns and their comparisons against Orig, Adj, AcYr and MostRecent
                    ' figures.
                    DataGridView1.Columns("QOEPoints_College").DefaultCellStyle.Format = "N2"
                    DataGridView1.Columns("QOEPoints_GCSE_College").DefaultCellStyle.Format = "N2"
                    DataGridView1.Columns("QOEPoints_Final").DefaultCellStyle.Format = "N2"
                    DataGridView1.Columns("QOEPoints_GCSE_Final").DefaultCellStyle.Format = "N2"
                    DataGridView1.Columns("EstPoints_AcYrMin3").DefaultCellStyle.Format = "N2"
                    DataGridView1.Columns("EstPoints_AcYrMin2").DefaultCellStyle.Format = "N2"
                    DataGridView1.Columns("EstPoints_AcYrMin1").DefaultCellStyle.Format = "N2"
                    DataGridView1.Columns("EstPoints_L3VAStu").DefaultCellStyle.Format = "N2"
                    DataGridView1.Columns("ActPoints_L3VAStu").DefaultCellStyle.Format = "N2"
                    DataGridView1.Columns("VAScore_vs_Orig").DefaultCellStyle.Format = "N2"
                    DataGridView1.Columns("VAScore_vs_Adj").DefaultCellStyle.Format = "N2"
                    DataGridView1.Columns("VAScore_L3VAStu").DefaultCellStyle.Format = "N2"
                    DataGridView1.Columns("EnrolmentGradeVAScore_vs_Orig").DefaultCellStyle.Format = "N2"
                    DataGridView1.Columns("EnrolmentGradeVAScore_vs_Adj").DefaultCellStyle.Format = "N2"

                    ' Per-point columns follow. Point1 to Point4 carry _Points, _vs_Orig and
                    ' _vs_Adj, while Point5 to Point12 carry only _Points at this stage, and all
                    ' twelve get _vs_MostRecent further down.
                    DataGridView1.Columns("EnrolmentPoints").DefaultCellStyle.Format = "N2"
                    DataGridView1.Columns("Point1_Points").DefaultCellStyle.Format = "N2"
                    DataGridView1.Columns("Point1_vs_Orig").DefaultCellStyle.Format = "N2"
                    DataGridView1.Columns("Point1_vs_Adj").DefaultCellStyle.Format = "N2"
                    DataGridView1.Columns("Point2_Points").DefaultCellStyle.Format = "N2"
                    DataGridView1.Columns("Point2_vs_Orig").DefaultCellStyle.Format = "N2"
                    DataGridView1.Columns("Point2_vs_Adj").DefaultCellStyle.Format = "N2"
                    DataGridView1.Columns("Point3_Points").DefaultCellStyle.Format = "N2"
                    DataGridView1.Columns("Point3_vs_Orig").DefaultCellStyle.Format = "N2"
                    DataGridView1.Columns("Point3_vs_Adj").DefaultCellStyle.Format = "N2"
                    DataGridView1.Columns("Point4_Points").DefaultCellStyle.Format = "N2"
                    DataGridView1.Columns("Point4_vs_Orig").DefaultCellStyle.Format = "N2"
                    DataGridView1.Columns("Point4_vs_Adj").DefaultCellStyle.Format = "N2"
                    DataGridView1.Columns("Point5_Points").DefaultCellStyle.Format = "N2"
                    DataGridView1.Columns("Point6_Points").DefaultCellStyle.Format = "N2"
                    DataGridView1.Columns("Point7_Points").DefaultCellStyle.Format = "N2"
                    DataGridView1.Columns("Point8_Points").DefaultCellStyle.Format = "N2"
                    DataGridView1.Columns("Point9_Points").DefaultCellStyle.Format = "N2"
                    DataGridView1.Columns("Point10_Points").DefaultCellStyle.Format = "N2"
                    DataGridView1.Columns("Point11_Points").DefaultCellStyle.Format = "N2"
                    DataGridView1.Columns("Point12_Points").DefaultCellStyle.Format = "N2"
                    DataGridView1.Columns("EstPoints_AcYr").DefaultCellStyle.Format = "N2"
                    DataGridView1.Columns("EnrolmentGradeVAScore_vs_AcYr").DefaultCellStyle.Format = "N2"
                    DataGridView1.Columns("MostRecentCollegeEstPoints").DefaultCellStyle.Format = "N2"
                    DataGridView1.Columns("VAScore_vs_MostRecent").DefaultCellStyle.Format = "N2"
                    DataGridView1.Columns("Point1_vs_MostRecent").DefaultCellStyle.Format = "N2"
                    DataGridView1.Columns("Point2_vs_MostRecent").DefaultCellStyle.Format = "N2"
                    DataGridView1.Columns("Point3_vs_MostRecent").DefaultCellStyle.Format = "N2"
                    DataGridView1.Columns("Point4_vs_MostRecent").DefaultCellStyle.Format = "N2"
                    DataGridView1.Columns("Point5_vs_MostRecent").DefaultCellStyle.Format = "N2"
                    DataGridView1.Columns("Point6_vs_MostRecent").DefaultCellStyle.Format = "N2"
                    DataGridView1.Columns("Point7_vs_MostRecent").DefaultCellStyle.Format = "N2"
                    DataGridView1.Columns("Point8_vs_MostRecent").DefaultCellStyle.Format = "N2"
                    DataGridView1.Columns("Point9_vs_MostRecent").DefaultCellStyle.Format = "N2"
                    DataGridView1.Columns("Point10_vs_MostRecent").DefaultCellStyle.Format = "N2"
                    DataGridView1.Columns("Point11_vs_MostRecent").DefaultCellStyle.Format = "N2"
                    DataGridView1.Columns("Point12_vs_MostRecent").DefaultCellStyle.Format = "N2"
                    DataGridView1.Columns("EnrolmentGradeVAScore_vs_MostRecent").DefaultCellStyle.Format = "N2"
                    ' The IYMostRecent columns close this block. Of these, only IYMostRecentPoints
                    ' and IYMostRecent_vs_RecentTarget reappear for the other form.
                    DataGridView1.Columns("IYMostRecentPoints").DefaultCellStyle.Format = "N2"
                    DataGridView1.Columns("IYMostRecent_vs_Orig").DefaultCellStyle.Format = "N2"
                    DataGridView1.Columns("IYMostRecent_vs_Adj").DefaultCellStyle.Format = "N2"
                    DataGridView1.Columns("IYMostRecent_vs_RecentTarget").DefaultCellStyle.Format = "N2"
                End If

                ' Formats a subset of the first block's columns, since every name here also
                ' appears there. The _vs_Orig, _vs_Adj and AcYrMin columns are left out, so this
                ' form's grid does not need to contain them for the formatting to finish.
                If mParentGridForm.Name = "L3VAAnalysisAllGrouping_Details" Then
                    DataGridView1.Columns("QOEPoints_College").DefaultCellStyle.Format = "N2"
                    DataGridView1.Columns("QOEPoints_GCSE_College").DefaultCellStyle.Format = "N2"
                    DataGridView1.Columns("QOEPoints_Final").DefaultCellStyle.Format = "N2"
                    DataGridView1.Columns("QOEPoints_GCSE_Final").DefaultCellStyle.Format = "N2"
                    DataGridView1.Columns("VAScore_L3VAStu").DefaultCellStyle.Format = "N2"
                    DataGridView1.Columns("EstPoints_L3VAStu").DefaultCellStyle.Format = "N2"
                    DataGridView1.Columns("ActPoints_L3VAStu").DefaultCellStyle.Format = "N2"
                    DataGridView1.Columns("EnrolmentGradeVAScore_vs_AcYr").DefaultCellStyle.Format = "N2"
                    DataGridView1.Columns("EnrolmentGradeVAScore_vs_MostRecent").DefaultCellStyle.Format = "N2"
                    DataGridView1.Columns("EnrolmentPoints").DefaultCellStyle.Format = "N2"

                    DataGridView1.Columns("VAScore_vs_MostRecent").DefaultCellStyle.Format = "N2"
                    DataGridView1.Columns("MostRecentCollegeEstPoints").DefaultCellStyle.Format = "N2"
                    DataGridView1.Columns("EstPoints_AcYr").DefaultCellStyle.Format = "N2"
                    DataGridView1.Columns("Point1_Points").DefaultCellStyle.Format = "N2"
                    DataGridView1.Columns("Point2_Points").DefaultCellStyle.Format = "N2"
                    DataGridView1.Columns("Point3_Points").DefaultCellStyle.Format = "N2"
                    DataGridView1.Columns("Point4_Points").DefaultCellStyle.Format = "N2"
                    DataGridView1.Columns("Point5_Points").DefaultCellStyle.Format = "N2"
                    DataGridView1.Columns("Point6_Points").DefaultCellStyle.Format = "N2"
                    DataGridView1.Columns("Point7_Points").DefaultCellStyle.Format = "N2"
                    DataGridView1.Columns("Point8_Points").DefaultCellStyle.Format = "N2"
                    DataGridView1.Columns("Point9_Points").DefaultCellStyle.Format = "N2"
                    DataGridView1.Columns("Point10_Points").DefaultCellStyle.Format = "N2"
                    DataGridView1.Columns("Point11_Points").DefaultCellStyle.Format = "N2"
                    DataGridView1.Columns("Point12_Points").DefaultCellStyle.Format = "N2"

                    ' All twelve Point columns get their _vs_MostRecent counterpart here, as in
                    ' the first block, while no _vs_Orig or _vs_Adj column is touched.
                    DataGridView1.Columns("Point1_vs_MostRecent").DefaultCellStyle.Format = "N2"
                    DataGridView1.Columns("Point2_vs_MostRecent").DefaultCellStyle.Format = "N2"
                    DataGridView1.Columns("Point3_vs_MostRecent").DefaultCellStyle.Format = "N2"
                    DataGridView1.Columns("Point4_vs_MostRecent").DefaultCellStyle.Format = "N2"
                    DataGridView1.Columns("Point5_vs_MostRecent").DefaultCellStyle.Format = "N2"
                    DataGridView1.Columns("Point6_vs_MostRecent").DefaultCellStyle.Format = "N2"
                    DataGridView1.Columns("Point7_vs_MostRecent").DefaultCellStyle.Format = "N2"
                    DataGridView1.Columns("Point8_vs_MostRecent").DefaultCellStyle.Format = "N2"
                    DataGridView1.Columns("Point9_vs_MostRecent").DefaultCellStyle.Format = "N2"
                    DataGridView1.Columns("Point10_vs_MostRecent").DefaultCellStyle.Format = "N2"
                    DataGridView1.Columns("Point11_vs_MostRecent").DefaultCellStyle.Format = "N2"
                    DataGridView1.Columns("Point12_vs_MostRecent").DefaultCellStyle.Format = "N2"

                    DataGridView1.Columns("IYMostRecentPoints").DefaultCellStyle.Format = "N2"

                    DataGridView1.Columns("IYMostRecent_vs_RecentTarget").DefaultCellStyle.Format = "N2"
                End If

            End If
        Catch ex As Exception
            ' Passes the message and stack trace to ErrMsgbox.Show. The exception is not rethrown,
            ' so a failed lookup stops formatting partway, the control stays usable and the caller
            ' is not informed.
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub


End Class
