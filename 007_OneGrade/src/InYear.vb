' A Windows form that shows in-year grade rows from the vInYearGrade view in an
' ExtendedDataGridView, limited to one academic year. The constructor fills the year combo box
' from the AcademicYear table and preselects the current year. The Show button, or another form
' through SetCheckbox_and_show, runs ShowData. ShowData hides the four columns of every unchecked
' point, builds the year filter, configures the grid and binds it. SetAcademicYear and
' ApplyDefaultFiltertoGrid let callers preset the year and a filter. A year must be selected
' before ShowData runs, because it calls ToString on SelectedValue.
Imports System.Data.SqlClient

Public Class InYear

    ''' <summary>
    ''' The combo is filled only after InitializeComponent has created the controls, so the
    ''' current-year default is in place before the user can press Show.
    ''' </summary>
    Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

        ' Load combo boxes
        Load_cboAcademicYearID()

    End Sub


    Private Sub btnShow_Click(sender As Object, e As EventArgs) Handles btnShow.Click

        Try

            ShowData()

        Catch ex As Exception
            ' ShowData catches its own exceptions, so this handler only sees failures raised
            ' outside that inner Try; both report the message together with the stack trace.
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try

    End Sub


    ''' <summary>
    ''' Does nothing when db.ConnectionOK is False, which leaves the combo empty; ShowData then
    ''' fails on the missing selection and reports it.
    ''' </summary>
    Private Sub Load_cboAcademicYearID()

        ' Load list of academic years.

        Dim db As New DBConnectionString
        Dim connectionString As String = db.DatabaseConnectionString

        If db.ConnectionOK = True Then

            Try

                ' Load list of academic years

                Dim query As String = "SELECT AcademicYearID FROM AcademicYear " &
                                      "WHERE Visible = 1 ORDER BY [Order] "


                ' Define connection and command

                Using sqlConnection1 = New SqlConnection(connectionString)

                    sqlConnection1.Open()

                    Using sqlcmd1 As New SqlCommand(query, sqlConnection1)

                        Dim sqlReader1 As SqlDataReader = sqlcmd1.ExecuteReader

                        ' Load the results of the sql data reader in a table

                        Dim dt As New DataTable
                        ' DataTable.Load copies every row into memory, so the combo keeps its list
                        ' after the connection is closed at the end of the Using blocks.
                        dt.Load(sqlReader1)
                        ' ValueMember and DisplayMember are the same column, so SelectedValue
                        ' equals the displayed year string; the current-year default and
                        ' SetAcademicYear rely on this to select by plain text.
                        Me.cboAcademicYearID.ValueMember = "AcademicYearID"
                        Me.cboAcademicYearID.DisplayMember = "AcademicYearID"
                        ' DataSource is assigned last, after the members are set, so the binding
                        ' uses AcademicYearID for both value and display.
                        Me.cboAcademicYearID.DataSource = dt

                    End Using

                End Using


                ' default to current year in the combobox
                Dim currYear As String = SQLData.GetSingleSQLStringValue("SELECT dbo.GetAcademicYearFromDate(GetDate())")
                ' A blank result from GetAcademicYearFromDate leaves the binding's default
                ' selection, which is the first row in [Order] sequence.
                If Not String.IsNullOrWhiteSpace(currYear) Then
                    cboAcademicYearID.SelectedValue = currYear
                End If


            Catch ex As Exception
                ' This catch covers the query, the table load and the current-year lookup alike,
                ' so any of them produces the same connection message.
                ErrMsgbox.Show("There was a problem connecting to the SQL Server Database." & vbNewLine & ex.Message, ex.StackTrace)
            Finally

            End Try

        End If

    End Sub


    Private Sub ShowData()

        Try

            ' DSCS supplies the column list that is passed to the grid along with the view name.
            Dim DSCS As New DataSourceColumnSpecification

            ' Each point owns four columns with the same suffixes: Grade, GradeValid, Notes and
            ' Updated.
            Dim Point1ColsToHide() As String = {"Point1_Grade",
                                                "Point1_GradeValid",
                                                "Point1_Notes",
                                                "Point1_Updated"}
            Dim Point2ColsToHide() As String = {"Point2_Grade",
                                                "Point2_GradeValid",
                                                "Point2_Notes",
                                                "Point2_Updated"}
            Dim Point3ColsToHide() As String = {"Point3_Grade",
                                                "Point3_GradeValid",
                                                "Point3_Notes",
                                                "Point3_Updated"}
            Dim Point4ColsToHide() As String = {"Point4_Grade",
                                                "Point4_GradeValid",
                                                "Point4_Notes",
                                                "Point4_Updated"}
            Dim Point5ColsToHide() As String = {"Point5_Grade",
                                                "Point5_GradeValid",
                                                "Point5_Notes",
                                                "Point5_Updated"}
            Dim Point6ColsToHide() As String = {"Point6_Grade",
                                                "Point6_GradeValid",
                                                "Point6_Notes",
                                                "Point6_Updated"}
            Dim Point7ColsToHide() As String = {"Point7_Grade",
                                                "Point7_GradeValid",
                                                "Point7_Notes",
                                                "Point7_Updated"}
            Dim Point8ColsToHide() As String = {"Point8_Grade",
                                                "Point8_GradeValid",
                                                "Point8_Notes",
                                                "Point8_Updated"}
            Dim Point9ColsToHide() As String = {"Point9_Grade",
                                                "Point9_GradeValid",
                                                "Point9_Notes",
                                                "Point9_Updated"}
            Dim Point10ColsToHide() As String = {"Point10_Grade",
                                                "Point10_GradeValid",
                                                "Point10_Notes",
                                                "Point10_Updated"}
            Dim Point11ColsToHide() As String = {"Point11_Grade",
                                                "Point11_GradeValid",
                                                "Point11_Notes",
                                                "Point11_Updated"}
            Dim Point12ColsToHide() As String = {"Point12_Grade",
                                                "Point12_GradeValid",
                                                "Point12_Notes",
                                                "Point12_Updated"}

            ' Add columns to hide to an array list that can be passed to the extended datagridview contorl

            Dim ColsToHide() As String = {}

            ' Hide columns associated with any deselected points

            If chkPoint1.Checked = False Then
                ' Concat creates a new array for every name appended. For example, with only
                ' points 1 and 3 unchecked, ColsToHide ends as eight names in point order,
                ' Point1_Grade through Point3_Updated.
                For Each Point As String In Point1ColsToHide
                    ColsToHide = ColsToHide.Concat(New String() {Point}).ToArray
                Next
            End If

            If chkPoint2.Checked = False Then
                For Each Point As String In Point2ColsToHide
                    ColsToHide = ColsToHide.Concat(New String() {Point}).ToArray
                Next
            End If

            If chkPoint3.Checked = False Then
                For Each Point As String In Point3ColsToHide
                    ColsToHide = ColsToHide.Concat(New String() {Point}).ToArray
                Next
            End If

            If chkPoint4.Checked = False Then
                For Each Point As String In Point4ColsToHide
                    ColsToHide = ColsToHide.Concat(New String() {Point}).ToArray
                Next
            End If

            If chkPoint5.Checked = False Then
                For Each Point As String In Point5ColsToHide
                    ColsToHide = ColsToHide.Concat(New String() {Point}).ToArray
                Next
            End If

            If chkPoint6.Checked = False Then
                For Each Point As String In Point6ColsToHide
                    ColsToHide = ColsToHide.Concat(New String() {Point}).ToArray
                Next
            End If

            If chkPoint7.Checked = False Then
                For Each Point As String In Point7ColsToHide
                    ColsToHide = ColsToHide.Concat(New String() {Point}).ToArray
                Next
            End If

            If chkPoint8.Checked = False Then
                For Each Point As String In Point8ColsToHide
                    ColsToHide = ColsToHide.Concat(New String() {Point}).ToArray
                Next
            End If

            If chkPoint9.Checked = False Then
                For Each Point As String In Point9ColsToHide
                    ColsToHide = ColsToHide.Concat(New String() {Point}).ToArray
                Next
            End If

            If chkPoint10.Checked = False Then
                For Each Point As String In Point10ColsToHide
                    ColsToHide = ColsToHide.Concat(New String() {Point}).ToArray
                Next
            End If

            If chkPoint11.Checked = False Then
                For Each Point As String In Point11ColsToHide
                    ColsToHide = ColsToHide.Concat(New String() {Point}).ToArray
                Next
            End If

            If chkPoint12.Checked = False Then
                For Each Point As String In Point12ColsToHide
                    ColsToHide = ColsToHide.Concat(New String() {Point}).ToArray
                Next
            End If

            ' Assign array list of columns to hide and show to data grid view

            ExtendedDataGridView1.ColumnsToHide = ColsToHide


            ' SelectedValue is the AcademicYearID string because of the combo's ValueMember.
            Dim WhereClause As String = ""

            ' Apply criteria based on drop down selection
            WhereClause = "'" & cboAcademicYearID.SelectedValue.ToString.Replace("'", "''") & "'"

            ' Apostrophes are doubled inside a quoted literal. A value O'Y therefore becomes the
            ' filter text " AcademicYearID = 'O''Y'", and the quote cannot end the literal early.
            ExtendedDataGridView1.WhereClause = " AcademicYearID = " & WhereClause


            ' Every grid setting, including the view, column list, sort order, details form name
            ' and parent form, is assigned before BindGrid is called at the end.
            ExtendedDataGridView1.DataSource = "vInYearGrade"
            ExtendedDataGridView1.ColumnArrayList = DSCS.vInYearColumnList

            ' Bind the grid
            ExtendedDataGridView1.DefaultSortOrder = "AcademicYearID DESC, Surname, Forenames, DOB"
            ExtendedDataGridView1.DetailsForm = "InYear_Details"
            ExtendedDataGridView1.ParentGridForm = Me
            ExtendedDataGridView1.BorderStyle = BorderStyle.None

            ExtendedDataGridView1.BindGrid()

        Catch ex As Exception
            ' Any failure, including a null SelectedValue when no year is chosen, is reported
            ' here, and the grid keeps its previous state.
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try

    End Sub

    ''' <summary>
    ''' Runs four grid steps in a fixed order: refresh, clear the current filter, load filterarray
    ''' as the default, then apply it. This leaves only the new filter in force.
    ''' </summary>
    Public Sub ApplyDefaultFiltertoGrid(filterarray As ArrayList)

        ' Refresh the egv
        ExtendedDataGridView1.Refresh()

        ' Clear any existing filters
        ExtendedDataGridView1.ClearFilter()

        ' Apply filter
        ExtendedDataGridView1.DefaultFilter(filterarray)

        ' Apply filter
        ExtendedDataGridView1.ApplyFilter()

    End Sub


    ''' <summary>
    ''' Only changes the combo and does not reload the grid; ShowData must run afterwards. The
    ''' argument must match an AcademicYearID string in the list, because matching is done on
    ''' ValueMember.
    ''' </summary>
    Public Sub SetAcademicYear(AcademicYearID As String)

        cboAcademicYearID.SelectedValue = AcademicYearID

    End Sub

    ''' <summary>
    ''' Checks at most one box and never clears the others, so points that were already checked stay
    ''' visible. It then always reloads the grid, even when InYearPoint matches no case.
    ''' </summary>
    Public Sub SetCheckbox_and_show(InYearPoint As String)

        ' Set relevant point checkbox

        Select Case InYearPoint

            ' "Point3", for example, checks chkPoint3, so ShowData adds none of the Point3 columns
            ' to ColsToHide.
            Case "Point1"
                chkPoint1.Checked = True

            Case "Point2"
                chkPoint2.Checked = True

            Case "Point3"
                chkPoint3.Checked = True

            Case "Point4"
                chkPoint4.Checked = True

            Case "Point5"
                chkPoint5.Checked = True

            Case "Point6"
                chkPoint6.Checked = True

            Case "Point7"
                chkPoint7.Checked = True

            Case "Point8"
                chkPoint8.Checked = True

            Case "Point9"
                chkPoint9.Checked = True

            Case "Point10"
                chkPoint10.Checked = True

            Case "Point11"
                chkPoint11.Checked = True

            Case "Point12"
                chkPoint12.Checked = True

        End Select

        ' Show data
        ShowData()

    End Sub
End Class
