' Shows rows from a table or view in DataGridView1, with the columns described by ColumnArrayList.
' BindGrid builds a SELECT from that list, the data source, ID and WhereClause, fills a DataTable,
' configures the columns and binds a sorted DataView. When ShowFooter is set, it also places a
' text box that averages column 8 under the grid and keeps it aligned while the grid paints. Each
' ColumnArrayList entry holds, in order, the field name, fill weight, type name, header text and
' visibility. The properties must be set before BindGrid, and callers read the selection through
' SelectedRecordID, GetValue or the DetailsGridSelectionChanged event.
Imports ValnoRa
Imports System.Data
Imports System.Data.SqlClient
Public Class DetailsDataGrid

    Private mDataSource As String
    Private mcolumnarraylist As List(Of List(Of String))
    ''' <summary>
    ''' When this is above 0, BindGrid adds an "ID = value" filter; 0 or less means no ID filter.
    ''' </summary>
    Private M_ID As Integer = 0
    Private mWhereClause = ""
    Private mDefaultSortOrder As String = ""
    Private mShowFooter As Boolean = False
    ''' <summary>
    ''' The footer text box is created once and shared by ShowGridFooter and the paint handler, so
    ''' repeated BindGrid calls move and refill the same control.
    ''' </summary>
    Private tb As New TextBox

    Public Property DataSource As String
        Get
            Return mDataSource
        End Get
        Set(ByVal value As String)
            mDataSource = value
        End Set
    End Property
    Public Property ColumnArrayList As List(Of List(Of String))
        Get
            Return mcolumnarraylist
        End Get
        Set(ByVal value As List(Of List(Of String)))
            mcolumnarraylist = value
        End Set
    End Property
    Public Property ID As Integer
        Get
            Return M_ID
        End Get
        Set(ByVal value As Integer)
            M_ID = value
        End Set
    End Property

    Public Property WhereClause As String
        Get
            Return mWhereClause
        End Get
        Set(ByVal value As String)
            mWhereClause = value
        End Set
    End Property

    Public Property ShowFooter As Boolean
        Get
            Return mShowFooter
        End Get
        Set(ByVal value As Boolean)
            mShowFooter = value
        End Set
    End Property

    Public Property DefaultSortOrder As String
        Get
            Return mDefaultSortOrder
        End Get
        Set(ByVal value As String)
            mDefaultSortOrder = value
        End Set
    End Property

    Private Sub DetailsDataGrid_Load(sender As Object, e As EventArgs) Handles Me.Load
        Dim g As New GridViewDoubleBuffer
        g.MakeGridViewDoubleBuffered(Me.DataGridView1)
    End Sub
    Public Sub BindGrid()
        Try
            ' The grid is unbound first because SetGridHeaders sets ColumnCount, which a
            ' data-bound grid does not allow.
            DataGridView1.DataSource = Nothing
            Dim dbcon As New DBConnectionString
            Dim ConnectionString As String = dbcon.DatabaseConnectionString
            ' If the connection check fails, nothing else runs and the grid is left empty.
            If dbcon.ConnectionOK Then
                Using con As New SqlClient.SqlConnection(ConnectionString)
                    Using cmd As New SqlClient.SqlCommand(SQLSELECTString(mDataSource), con)
                        cmd.CommandType = CommandType.Text
                        cmd.CommandTimeout = dbcon.Timeout
                        Using da As New SqlClient.SqlDataAdapter(cmd)
                            Using dt As New DataTable
                                da.Fill(dt)
                                ' Only the columns built by SetGridHeaders are shown, and each
                                ' binds to the DataTable field named in its DataPropertyName.
                                Me.DataGridView1.AutoGenerateColumns = False
                                SetGridHeaders()
                                Dim dv As New DataView(dt)
                                ' DefaultSortOrder uses DataView sort syntax, such as "Name ASC";
                                ' an empty value keeps the query's row order.
                                dv.Sort = DefaultSortOrder
                                DataGridView1.DataSource = dv
                                If mShowFooter Then
                                    ' The footer runs after binding because it reads the column 8
                                    ' values from the bound rows.
                                    ShowGridFooter()
                                End If


                            End Using
                        End Using
                    End Using
                End Using

                DataGridView1.RowHeadersWidth = 25 'make space for the selected indicator arrow

                'set row and area colours
                DataGridView1.RowsDefaultCellStyle.BackColor = Color.White
                DataGridView1.AlternatingRowsDefaultCellStyle.BackColor = Color.Azure
                DataGridView1.GridColor = Color.LightGray
            End If

        Catch ex As Exception
            ' Any failure, including a query that will not run, is shown in the error dialog.
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Raised with the ID cell of the current row whenever the selection moves.
    ''' </summary>
    Public Event DetailsGridSelectionChanged(ByVal SelectedID As Integer)

    ''' <summary>
    ''' Builds one column per ColumnArrayList entry, in list order. Column 0 is first named Details
    ''' with a blank header and width 20, but the loop then overwrites its name and header from the
    ''' first entry. The fill weight and visibility entries are strings converted implicitly, so
    ''' they must read as a number and as True or False.
    ''' </summary>
    Private Sub SetGridHeaders()
        Dim x As Integer = 0
        DataGridView1.ColumnCount = ColumnArrayList.Count
        DataGridView1.Columns(0).Name = "Details"
        DataGridView1.Columns(0).HeaderText = ""
        DataGridView1.Columns(0).Width = 20
        DataGridView1.ColumnHeadersDefaultCellStyle.WrapMode = DataGridViewTriState.False
        For x = 0 To ColumnArrayList.Count - 1
            DataGridView1.Columns(x).Name = ColumnArrayList(x)(0)
            DataGridView1.Columns(x).DataPropertyName = ColumnArrayList(x)(0)
            DataGridView1.Columns(x).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            DataGridView1.Columns(x).FillWeight = ColumnArrayList(x)(1)
            DataGridView1.Columns(x).ValueType = Type.GetType(ColumnArrayList(x)(2))
            DataGridView1.Columns(x).HeaderText = ColumnArrayList(x)(3)
            DataGridView1.Columns(x).Visible = ColumnArrayList(x)(4)
        Next
    End Sub

    ''' <summary>
    ''' For example, entries ID (system.int32) and Name (system.string), source Grades, ID 5 and
    ''' WhereClause "Active=1" give "SELECT ID, ISNULL(RTRIM(Name),'') AS Name FROM Grades WHERE 1=1
    ''' AND ID = 5 AND Active=1". String fields have NULLs turned into empty text and trailing
    ''' spaces removed, and the alias keeps their field names.
    ''' </summary>
    Private Function SQLSELECTString(ByVal strDatasource As String) As String
        Dim x As Integer = 0
        Dim fld As String = ""
        Dim strSQLCommand As String = "SELECT "
        For x = 0 To ColumnArrayList.Count - 1
            If ColumnArrayList(x)(2) = "system.string" Then
                fld = "ISNULL(RTRIM(" & ColumnArrayList(x)(0) & "),'') AS " & ColumnArrayList(x)(0) & ", "
            Else
                fld = ColumnArrayList(x)(0) & ", "
            End If
            strSQLCommand = strSQLCommand & fld
        Next
        If Len(strSQLCommand) > 0 Then
            ' Drops the ", " left after the last field.
            strSQLCommand = Mid(strSQLCommand, 1, Len(strSQLCommand) - 2)
        End If
        strSQLCommand = strSQLCommand & " FROM " & strDatasource
        ' The 1=1 lets each optional filter below start with AND, whether or not another filter
        ' came before it.
        strSQLCommand = strSQLCommand & " WHERE 1=1 "

        If M_ID > 0 Then
            strSQLCommand = strSQLCommand & " AND ID = " & ID.ToString
        End If
        If Len(mWhereClause) > 0 Then
            strSQLCommand += " AND " & mWhereClause
        End If
        Return strSQLCommand
    End Function

    ''' <summary>
    ''' Returns "" when the row index or column name is out of range, or when the cell cannot be
    ''' converted to String, as with a DBNull.
    ''' </summary>
    Public Function GetValue(rowindex As Integer, columnname As String) As String
        Dim retval As String = ""
        Try
            retval = DataGridView1.Rows(rowindex).Cells(columnname).Value
        Catch ex As Exception
        End Try
        Return retval

    End Function

    ''' <summary>
    ''' Reads column 0 of the current row, which is the first ColumnArrayList entry; returns 0 when
    ''' there is no current row or the value fails conversion.
    ''' </summary>
    Public ReadOnly Property SelectedRecordID As Integer
        Get
            Try
                Return DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells(0).Value
            Catch ex As Exception
                Return 0
            End Try

        End Get
    End Property

    ''' <summary>
    ''' Returns 0 both for the first row and when there is no current row.
    ''' </summary>
    Public ReadOnly Property SelectedRowIndex As Integer
        Get
            Try
                Return DataGridView1.CurrentRow.Index
            Catch ex As Exception
                Return 0
            End Try

        End Get
    End Property
    Public Function RowCount() As Integer
        Try
            Return DataGridView1.RowCount
        Catch ex As Exception
            Return 0
        End Try

    End Function

    ''' <summary>
    ''' Averages the column at index 8 in a text box over the grid's bottom edge. E.g. 80, 90 and
    ''' 100 give 270 / 3 = 90; NULL values are left out. With no values it shows "n/a".
    ''' </summary>
    Private Sub ShowGridFooter()
        ' This needs at least nine grid columns. The box takes column 8's width and sits on the
        ' grid's bottom edge at that column's X position.
        tb.Width = DataGridView1.Columns(8).Width

        Dim rect As Rectangle = DataGridView1.GetCellDisplayRectangle(8, -1, True)
        Dim columnX As Integer = rect.Location.X

        tb.Location = New Point(columnX, DataGridView1.Height - tb.Height)
        Me.Controls.Add(tb)
        ' Removing the handler before adding it keeps exactly one CellPainting subscription,
        ' however often BindGrid runs with the footer on.
        RemoveHandler DataGridView1.CellPainting, AddressOf DataGridView1_CellPainting
        AddHandler DataGridView1.CellPainting, AddressOf DataGridView1_CellPainting

        Dim total As Decimal = 0
        Dim count As Integer = 0
        For i = 0 To DataGridView1.Rows.Count - 1
            If Not IsDBNull(DataGridView1(8, i).Value) Then
                total += Convert.ToDecimal(DataGridView1(8, i).Value)
                count += 1
            End If
        Next


        If count > 0 Then
            tb.Text = (total / count).ToString
        Else
            tb.Text = "n/a"
        End If
        tb.BringToFront()

    End Sub

    ''' <summary>
    ''' Runs for every painted cell, so the footer follows column 8 when columns are resized or the
    ''' grid scrolls sideways. When column 8 is not displayed, GetCellDisplayRectangle returns an
    ''' empty rectangle and the box moves to X = 0.
    ''' </summary>
    Private Sub DataGridView1_CellPainting(sender As Object, e As DataGridViewCellPaintingEventArgs)
        tb.Width = DataGridView1.Columns(8).Width


        Dim rect As Rectangle = DataGridView1.GetCellDisplayRectangle(8, -1, True)
        Dim columnX As Integer = rect.Location.X

        tb.Location = New Point(columnX, DataGridView1.Height - tb.Height)
        tb.BringToFront()

    End Sub


    Private Sub DataGridView1_SelectionChanged(sender As Object, e As EventArgs) Handles DataGridView1.SelectionChanged
        ' If there is no current row or no column named ID, the error skips the RaiseEvent, so no
        ' event fires.
        On Error Resume Next
        RaiseEvent DetailsGridSelectionChanged(DataGridView1.Rows(DataGridView1.CurrentRow.Index).Cells("ID").Value)
    End Sub
End Class
