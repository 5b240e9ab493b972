' Declares the per-instance state of the ExtendedDataGridView user control and handles its
' construction and disposal. Scalar fields hold settings and flags. Two ArrayLists and a DataTable
' give working storage, and 146 TextBox fields are each allocated once per control instance. VB
' runs these field initializers before the constructor body, so every TextBox, the DataTable and
' the lists already exist when InitializeComponent is called. Dispose releases the designer's
' components container and then always hands off to the base UserControl.
Imports System.ComponentModel
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.Data.SqlClient

Partial Public Class ExtendedDataGridView
    Inherits System.Windows.Forms.UserControl

    'Required by the Windows Form Designer

    Private mWhereClause As Object = ""
    'This property allows the Default Sort Order to be passed from the parent form - for multi-levels grids in particular. It should be formatted to not include the Order By text, and to match the column name in the source data view e.g. Program="""". If there are multiple group levels, it will macth the order of the columns in the Grid. Multiple levels are seperated by a comma.  
    Private mDefaultSortOrder As String = ""
    ''' <summary>
    ''' The string settings from here to mDataViewName all start empty. Code that reads them should
    ''' treat an empty value as "not set" rather than as a usable name or list.
    ''' </summary>
    Private mDataSourceType As String = ""
    ''' <summary>
    ''' mShowFooter and the other Boolean options in this block start False, so each feature is off
    ''' until it is switched on. Of all the Boolean fields in the class, only showwatermark,
    ''' ColumnsResized and GridResized start True.
    ''' </summary>
    Private mShowFooter As Boolean = False
    Private mFooterFields As String = ""
    ''' <summary>
    ''' mFrozenColumns is a plain count that starts at zero. Nothing here limits its range, so any
    ''' check against the grid's real column count has to happen where it is applied.
    ''' </summary>
    Private mFrozenColumns As Integer = 0
    Private mColorCells As Boolean = False
    Private mColumnArrayListName As String = ""
    Private mDataViewName As String = ""
    Private mShowOrigAdj As Boolean = False
    Private mShowNationalColourCoding As Boolean = False
    ''' <summary>
    ''' mGridColour_FooterLimit is an Integer that starts at zero. No bounds are enforced at
    ''' declaration.
    ''' </summary>
    Private mGridColour_FooterLimit As Integer = 0
    ''' <summary>
    ''' mCellsColoured is a separate flag from the mColorCells option above. Keeping them apart lets
    ''' the code record whether colouring has actually been applied, as distinct from whether it was
    ''' requested.
    ''' </summary>
    Private mCellsColoured As Boolean = False


    ''' <summary>
    ''' mFilterName is paired with mFilterNameListCount, which starts at zero. Both start unset and
    ''' carry no values until something assigns them.
    ''' </summary>
    Private mFilterName As String = ""
    Private mFilterNameListCount As Integer = 0
    ''' <summary>
    ''' dt_mem is created as an empty DataTable with no columns or rows. Code that uses it must
    ''' define or load its schema first.
    ''' </summary>
    Private dt_mem As New DataTable

    ''' <summary>
    ''' filterlistarray and sortorderarray are untyped ArrayLists. Elements come back as Object and
    ''' must be cast by whoever reads them, and a wrong cast fails only at run time.
    ''' </summary>
    Private filterlistarray As New ArrayList
    Private sortorderarray As New ArrayList
    ''' <summary>
    ''' m_viewfilter starts False, and the vertical position below starts at zero, so no offset
    ''' applies until one is set.
    ''' </summary>
    Private m_viewfilter As Boolean = False
    Private m_verticalpos_ViewFilter As Integer = 0
    ''' <summary>
    ''' showwatermark defaults to True, unlike the feature flags above.
    ''' </summary>
    Private showwatermark As Boolean = True
    ''' <summary>
    ''' Each TextBox from here down is declared with class-level Dim, which in a VB class means
    ''' Private. Each one is a distinct instance created when the control is constructed, and none
    ''' is shared between controls. The block follows repeated naming patterns, so a change to one
    ''' member of a pattern usually needs the same change to its siblings.
    ''' </summary>
    Dim tb_PriorAttainmentGCSEOnly2dp As New TextBox
    Dim tb_PriorAttainmentAll2dp As New TextBox
    Dim tb_EstimatedPoints2dp As New TextBox
    Dim tb_ActualPoints2dp As New TextBox
    Dim tb_ValueAddedScore2dp As New TextBox
    Dim tb_CountOfEnrol As New TextBox
    Dim tb_CountOfStudent As New TextBox
    Dim tb_GroupingValueAddedScore As New TextBox
    Dim tb_GroupingQOEPoints_College As New TextBox
    Dim tb_GroupingQOEPoints_GCSE_College As New TextBox
    Dim tb_GroupingQOEPoints_Final As New TextBox
    Dim tb_GroupingQOEPoints_GCSE_Final As New TextBox
    Dim tb_GroupingEstPoints_AcYrMin3 As New TextBox
    Dim tb_GroupingEstPoints_AcYrMin2 As New TextBox
    Dim tb_GroupingEstPoints_AcYrMin1 As New TextBox
    Dim tb_GroupingEstPoints_L3VAStu As New TextBox
    Dim tb_GroupingActPoints_L3VAStu As New TextBox
    Dim tb_GroupingVAScore_vs_Orig As New TextBox
    Dim tb_GroupingVAScore_vs_Adj As New TextBox
    Dim tb_GroupingVAScore_L3VAStu As New TextBox
    Dim tb_GroupingEnrolmentGradeVAScore_vs_Orig As New TextBox
    Dim tb_GroupingEnrolmentGradeVAScore_vs_Adj As New TextBox
    Dim tb_GroupingEnrolmentGradeVAScore_vs_AcYr As New TextBox
    Dim tb_GroupingEnrolmentGradeVAScore_vs_MostRecent As New TextBox
    Dim tb_GroupingEnrolmentPoints As New TextBox
    Dim tb_GroupingMostRecentCollegeEstPoints As New TextBox
    Dim tb_GroupingEstPoints_AcYr As New TextBox
    Dim tb_GroupingVAScore_vs_MostRecent As New TextBox
    Dim tb_CountofIYEnrol As New TextBox
    Dim tb_GroupingIYMostRecentPoints As New TextBox
    Dim tb_GroupingIYMostRecent_vs_Orig As New TextBox
    Dim tb_GroupingIYMostRecent_vs_Adj As New TextBox
    Dim tb_GroupingIYMostRecent_vs_RecentTarget As New TextBox
    Dim tb_GroupingIYMostRecentAboveEstGradeNo As New TextBox
    Dim tb_GroupingIYMostRecentBelowEstGradeNo As New TextBox
    Dim tb_GroupingIYMostRecentEqualEstGradeNo As New TextBox
    Dim tb_Diff As New TextBox
    ''' <summary>
    ''' Lines from here through Point12 repeat one group of six TextBoxes for each of points 1 to
    ''' 12, which gives 72 fields. Adding or removing a point means editing a whole group of six.
    ''' </summary>
    Dim tb_CountofIYEnrolPoint1 As New TextBox
    Dim tb_GroupingPoint1Points As New TextBox
    Dim tb_GroupingPoint1_vs_RecentTarget As New TextBox
    Dim tb_GroupingIYPoint1AboveEstGradeNo As New TextBox
    Dim tb_GroupingIYPoint1BelowEstGradeNo As New TextBox
    Dim tb_GroupingIYPoint1EqualEstGradeNo As New TextBox
    Dim tb_CountofIYEnrolPoint2 As New TextBox
    Dim tb_GroupingPoint2Points As New TextBox
    Dim tb_GroupingPoint2_vs_RecentTarget As New TextBox
    Dim tb_GroupingIYPoint2AboveEstGradeNo As New TextBox
    Dim tb_GroupingIYPoint2BelowEstGradeNo As New TextBox
    Dim tb_GroupingIYPoint2EqualEstGradeNo As New TextBox
    Dim tb_CountofIYEnrolPoint3 As New TextBox
    Dim tb_GroupingPoint3Points As New TextBox
    Dim tb_GroupingPoint3_vs_RecentTarget As New TextBox
    Dim tb_GroupingIYPoint3AboveEstGradeNo As New TextBox
    Dim tb_GroupingIYPoint3BelowEstGradeNo As New TextBox
    Dim tb_GroupingIYPoint3EqualEstGradeNo As New TextBox
    Dim tb_CountofIYEnrolPoint4 As New TextBox
    Dim tb_GroupingPoint4Points As New TextBox
    Dim tb_GroupingPoint4_vs_RecentTarget As New TextBox
    Dim tb_GroupingIYPoint4AboveEstGradeNo As New TextBox
    Dim tb_GroupingIYPoint4BelowEstGradeNo As New TextBox
    Dim tb_GroupingIYPoint4EqualEstGradeNo As New TextBox
    Dim tb_CountofIYEnrolPoint5 As New TextBox
    Dim tb_GroupingPoint5Points As New TextBox
    Dim tb_GroupingPoint5_vs_RecentTarget As New TextBox
    Dim tb_GroupingIYPoint5AboveEstGradeNo As New TextBox
    Dim tb_GroupingIYPoint5BelowEstGradeNo As New TextBox
    Dim tb_GroupingIYPoint5EqualEstGradeNo As New TextBox
    Dim tb_CountofIYEnrolPoint6 As New TextBox
    Dim tb_GroupingPoint6Points As New TextBox
    Dim tb_GroupingPoint6_vs_RecentTarget As New TextBox
    Dim tb_GroupingIYPoint6AboveEstGradeNo As New TextBox
    Dim tb_GroupingIYPoint6BelowEstGradeNo As New TextBox
    Dim tb_GroupingIYPoint6EqualEstGradeNo As New TextBox
    Dim tb_CountofIYEnrolPoint7 As New TextBox
    Dim tb_GroupingPoint7Points As New TextBox
    Dim tb_GroupingPoint7_vs_RecentTarget As New TextBox
    Dim tb_GroupingIYPoint7AboveEstGradeNo As New TextBox
    Dim tb_GroupingIYPoint7BelowEstGradeNo As New TextBox
    Dim tb_GroupingIYPoint7EqualEstGradeNo As New TextBox
    Dim tb_CountofIYEnrolPoint8 As New TextBox
    Dim tb_GroupingPoint8Points As New TextBox
    Dim tb_GroupingPoint8_vs_RecentTarget As New TextBox
    Dim tb_GroupingIYPoint8AboveEstGradeNo As New TextBox
    Dim tb_GroupingIYPoint8BelowEstGradeNo As New TextBox
    Dim tb_GroupingIYPoint8EqualEstGradeNo As New TextBox
    Dim tb_CountofIYEnrolPoint9 As New TextBox
    Dim tb_GroupingPoint9Points As New TextBox
    Dim tb_GroupingPoint9_vs_RecentTarget As New TextBox
    Dim tb_GroupingIYPoint9AboveEstGradeNo As New TextBox
    Dim tb_GroupingIYPoint9BelowEstGradeNo As New TextBox
    Dim tb_GroupingIYPoint9EqualEstGradeNo As New TextBox
    Dim tb_CountofIYEnrolPoint10 As New TextBox
    Dim tb_GroupingPoint10Points As New TextBox
    Dim tb_GroupingPoint10_vs_RecentTarget As New TextBox
    Dim tb_GroupingIYPoint10AboveEstGradeNo As New TextBox
    Dim tb_GroupingIYPoint10BelowEstGradeNo As New TextBox
    Dim tb_GroupingIYPoint10EqualEstGradeNo As New TextBox
    Dim tb_CountofIYEnrolPoint11 As New TextBox
    Dim tb_GroupingPoint11Points As New TextBox
    Dim tb_GroupingPoint11_vs_RecentTarget As New TextBox
    Dim tb_GroupingIYPoint11AboveEstGradeNo As New TextBox
    Dim tb_GroupingIYPoint11BelowEstGradeNo As New TextBox
    Dim tb_GroupingIYPoint11EqualEstGradeNo As New TextBox
    Dim tb_CountofIYEnrolPoint12 As New TextBox
    Dim tb_GroupingPoint12Points As New TextBox
    Dim tb_GroupingPoint12_vs_RecentTarget As New TextBox
    Dim tb_GroupingIYPoint12AboveEstGradeNo As New TextBox
    Dim tb_GroupingIYPoint12BelowEstGradeNo As New TextBox
    Dim tb_GroupingIYPoint12EqualEstGradeNo As New TextBox
    Dim tb_Progress As New TextBox
    Dim tb_CappedProgress As New TextBox
    Dim tb_DfE3Yr_Progress As New TextBox
    Dim tb_CumulativeProgress As New TextBox
    Dim tb_CumulativeCappedProgress As New TextBox
    ''' <summary>
    ''' The IYProgress and CumulativeIYProgress series each run from 1 to 12. Together with the
    ''' MostRecent pair that follows them, they make 26 TextBoxes.
    ''' </summary>
    Dim tb_IYProgress1 As New TextBox
    Dim tb_IYProgress2 As New TextBox
    Dim tb_IYProgress3 As New TextBox
    Dim tb_IYProgress4 As New TextBox
    Dim tb_IYProgress5 As New TextBox
    Dim tb_IYProgress6 As New TextBox
    Dim tb_IYProgress7 As New TextBox
    Dim tb_IYProgress8 As New TextBox
    Dim tb_IYProgress9 As New TextBox
    Dim tb_IYProgress10 As New TextBox
    Dim tb_IYProgress11 As New TextBox
    Dim tb_IYProgress12 As New TextBox
    Dim tb_CumulativeIYProgress1 As New TextBox
    Dim tb_CumulativeIYProgress2 As New TextBox
    Dim tb_CumulativeIYProgress3 As New TextBox
    Dim tb_CumulativeIYProgress4 As New TextBox
    Dim tb_CumulativeIYProgress5 As New TextBox
    Dim tb_CumulativeIYProgress6 As New TextBox
    Dim tb_CumulativeIYProgress7 As New TextBox
    Dim tb_CumulativeIYProgress8 As New TextBox
    Dim tb_CumulativeIYProgress9 As New TextBox
    Dim tb_CumulativeIYProgress10 As New TextBox
    Dim tb_CumulativeIYProgress11 As New TextBox
    Dim tb_CumulativeIYProgress12 As New TextBox
    Dim tb_IYProgressMostRecent As New TextBox
    Dim tb_CumulativeIYProgressMostRecent As New TextBox
    Dim tb_CappedOverallProgress As New TextBox
    Dim tb_College_vs_DfE_Progress As New TextBox
    ''' <summary>
    ''' These four count TextBoxes close the block. They bring the total declared from
    ''' tb_PriorAttainmentGCSEOnly2dp onward to 146.
    ''' </summary>
    Dim tb_CountofEnrolsWithQOE_All As New TextBox
    Dim tb_CountofEnrolsWithQOE_GCSE As New TextBox
    Dim tb_CountofEnrolsWithEnrolmentPoints As New TextBox
    Dim tb_CountofEnrolsWithDfEVA As New TextBox

    Dim TT As New ToolTip
    ''' <summary>
    ''' ColumnsResized and GridResized both start True. That means they read as already resized on a
    ''' new instance before any resize event occurs.
    ''' </summary>
    Dim ColumnsResized As Boolean = True
    Dim GridResized As Boolean = True
    ''' <summary>
    ''' InformationText is a Private string that starts empty.
    ''' </summary>
    Private InformationText As String = ""
    Dim ar As New ArrayList

    ''' <summary>
    ''' Field initializers have already run by the time InitializeComponent executes.
    ''' Designer-generated setup can therefore reference the TextBoxes, lists and DataTable declared
    ''' above without hitting Nothing.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Try/Finally guarantees that MyBase.Dispose runs even if disposing the components
        ' container throws an exception.
        Try
            ' AndAlso short-circuits, so components is only dereferenced when it is not Nothing.
            ' The components check is also skipped entirely when Dispose is called with disposing
            ' False.
            If disposing AndAlso components IsNot Nothing Then
                ' Disposing the container releases every component it holds.
                components.Dispose()
            End If
        Finally
            ' The disposing flag is passed through unchanged, so the base UserControl follows the
            ' same managed or finalizer path as this call.
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
