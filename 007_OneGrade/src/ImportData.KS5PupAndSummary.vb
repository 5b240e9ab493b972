Imports System.IO
Imports Microsoft.VisualBasic.FileIO
Imports System.Data.SqlClient

Partial Public Class ImportData
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' This reads a comma-delimited file whose first row is the header. It adds ID and
    ''' AcademicYearID in front of the file's columns, then keeps only the columns named in
    ''' ImportSpec.
    ''' </summary>
    Private Function ReadCSVFile_KS5Pup(ByVal strFilePathandName As String, ByVal AcYr As String, ByVal ImportSpec As List(Of List(Of String))) As DataTable

        'Used to KS5 Pupil type import only
        '-----------------------
        Dim intProgressIncrement As Integer = 20
        Dim intProgressBarValue As Integer = 0
        Dim AllRowsinFile As Integer
        Try
            ' The line count only scales the progress bar. If the file cannot be read here, 20000
            ' lines are assumed.
            AllRowsinFile = System.IO.File.ReadAllLines(strFilePathandName).Length
        Catch ex As Exception
            AllRowsinFile = 20000
        End Try
        lblProgressBar.Text = "Reading File."
        Dim FirstRowNumCellsInFile As Integer = 0
        Dim RowCount As Integer = 1
        Dim FirstRow As Boolean = True

        'Read from begining of file here
        Dim MyReader As New FileIO.TextFieldParser(strFilePathandName)
        MyReader.TextFieldType = FieldType.Delimited
        MyReader.SetDelimiters(",")
        Dim ImportTable As DataTable = Nothing
        Dim currentRow As String()
        Dim DataColumn As DataColumn
        Dim DataRow As DataRow
        Dim k As Integer


        While Not MyReader.EndOfData
            Try
                currentRow = MyReader.ReadFields()

                If Not currentRow Is Nothing Then

                    'Store the number of items in the first row of the file for checking all other rows have the same number
                    FirstRowNumCellsInFile = currentRow.Length

                    ' The table is built from the first row that is not Nothing, so that row's
                    ' fields become the column names.
                    If ImportTable Is Nothing Then
                        ImportTable = New DataTable("TextFileTable")

                        'Create ID column for the table for primary key
                        Dim IDColumn As DataColumn = New DataColumn
                        IDColumn.DataType = System.Type.[GetType]("System.String")
                        IDColumn.ColumnName = "ID"
                        IDColumn.Caption = "ID"
                        IDColumn.ReadOnly = True
                        IDColumn.Unique = False
                        ImportTable.Columns.Add(IDColumn)

                        'Create AcYEar column
                        IDColumn = New DataColumn
                        IDColumn.DataType = System.Type.[GetType]("System.String")
                        IDColumn.ColumnName = "AcademicYearID"
                        IDColumn.Caption = "AcademicYearID"
                        IDColumn.ReadOnly = True
                        IDColumn.Unique = False
                        ImportTable.Columns.Add(IDColumn)

                        'Create columns from firstrow of file - assume the first row is the column names
                        k = currentRow.GetUpperBound(0) + 2
                        For j As Integer = 0 To FirstRowNumCellsInFile - 1

                            DataColumn = New DataColumn()
                            DataColumn.DataType = System.Type.[GetType]("System.String")
                            DataColumn.ColumnName = currentRow(j)
                            DataColumn.Caption = currentRow(j)
                            DataColumn.MaxLength = 5000
                            DataColumn.ReadOnly = False
                            DataColumn.Unique = False

                            ImportTable.Columns.Add(DataColumn)
                        Next

                    End If


                    DataRow = ImportTable.NewRow()
                    DataRow("ID") = RowCount
                    DataRow("AcademicYearID") = AcYr
                    ' Each row uses its own field count, so a row shorter than the header leaves
                    ' the trailing columns empty.
                    k = currentRow.GetUpperBound(0)
                    'Load data into each column from the original datafile into the temp table
                    For j As Integer = 0 To k

                        ' Fields are shifted by two because ID and AcademicYearID take columns 0
                        ' and 1. A row with more fields than the header throws here, and the
                        ' outer Catch closes the file and passes it on to the caller.
                        DataRow(j + 2) = currentRow(j).ToString()

                    Next


                    'Add the data row
                    'we stored the header line in firstrow so just add non-header lines from the file
                    If RowCount = 1 And FirstRow = True Then
                        RowCount = 0
                        FirstRow = False
                    Else
                        ImportTable.Rows.Add(DataRow)
                    End If

                    'Incease the counter
                    RowCount = RowCount + 1

                    'Update the progress bar
                    Try
                        ' Progress runs from 20 to about 40 over the file. For example, with 1000
                        ' lines, row 500 gives 20 + (20 / 1000) * 500 = 30. A value outside the
                        ' bar's range throws, and the empty Catch ignores it.
                        intProgressBarValue = 20 + ((intProgressIncrement / AllRowsinFile) * RowCount)
                        ProgressBar1.Value = intProgressBarValue

                    Catch ex As Exception

                    End Try

                End If
            Catch ex As Exception
                'A line that can't be read or doesn't fit the table stops the import: the caller shows the error
                MyReader.Dispose()
                Throw
            End Try
        End While
        If ImportTable Is Nothing Then
            MyReader.Dispose()
            Return New DataTable("TextFileTable")
        End If

        'Change the name of the column from 'Forvus index - Current' to 'Forvus index'
        Dim colcount As Integer = ImportTable.Columns.Count - 1
        For k = 0 To colcount
            'matches column header in the original file
            If ImportTable.Columns(k).ColumnName = "Forvus index - Current" Then
                ' The renamed column must match the name used in ImportSpec, or the filter below
                ' removes it. Only the first match is renamed.
                ImportTable.Columns(k).ColumnName = "Forvus index"
                Exit For
            End If
        Next

        colcount = ImportTable.Columns.Count - 1
        For k = 0 To colcount
            'matches column header in the original file
            If ImportTable.Columns(k).ColumnName = "Forvus index - Predecessor" Then
                'remove the column from the datatable because it causes an issue with two columns named the same.
                ImportTable.Columns.Remove(ImportTable.Columns(k).ColumnName)
                Exit For
            End If
        Next

        Dim num_cols As Integer = ImportSpec.Count

        'Now remove any columns that arent in the ImportSpec
        'loop through the Columns in the ImportTable
        Dim match As Boolean = False
        colcount = ImportTable.Columns.Count
        ' Removing a column shifts the later ones left, so k steps back to recheck the same index.
        ' The loop stops once k reaches the last column.
        For k = 0 To colcount
            'loop through the columns in the export file
            For i As Integer = 0 To num_cols - 1
                'if the column name in the original file matches the column in the origninal import spec then OK     
                If ImportTable.Columns(k).ColumnName = ImportSpec(i)(0) And k <= ImportTable.Columns.Count - 1 Then
                    match = True
                End If
            Next
            If match = False Then
                'remove the column from the datatable because it does not relate to the new import spec
                ImportTable.Columns.Remove(ImportTable.Columns(k).ColumnName)
                k = k - 1
                colcount = colcount - 1

            End If
            match = False
            If k >= ImportTable.Columns.Count - 1 Then
                Exit For
            End If
        Next

        MyReader.Dispose()

        Return ImportTable

    End Function
    ''' <summary>
    ''' The table is returned with no rows when the filtered column count equals the number of
    ''' ImportSpec entries. Otherwise it holds one row with both counts.
    ''' </summary>
    Private Function CheckNumColumnsCSV_KS5Pup(ByVal dt As DataTable, ByVal ImportSpec As List(Of List(Of String))) As DataTable
        Dim DataRow As DataRow
        Dim colcount As Integer = dt.Columns.Count
        Dim num_cols As Integer = ImportSpec.Count
        Dim dt_ColCount As DataTable = Nothing

        If dt_ColCount Is Nothing Then
            'Create a new dataset for the errors for the user to see
            dt_ColCount = New DataTable("dt_ColCount")

            'Create id column
            Dim NewTableIDColumn As DataColumn = New DataColumn
            NewTableIDColumn.DataType = System.Type.[GetType]("System.String")
            NewTableIDColumn.ColumnName = "RowNumber"
            NewTableIDColumn.Caption = "RowNumber"
            NewTableIDColumn.ReadOnly = True
            NewTableIDColumn.Unique = False
            dt_ColCount.Columns.Add(NewTableIDColumn)

            'Create ExpectedColumns column
            NewTableIDColumn = New DataColumn
            NewTableIDColumn.DataType = System.Type.[GetType]("System.String")
            NewTableIDColumn.ColumnName = "ExpectedColumns"
            NewTableIDColumn.Caption = "Expected Columns"
            NewTableIDColumn.ReadOnly = True
            NewTableIDColumn.Unique = False
            dt_ColCount.Columns.Add(NewTableIDColumn)

            'Create ActualColumns column
            NewTableIDColumn = New DataColumn
            NewTableIDColumn.DataType = System.Type.[GetType]("System.String")
            NewTableIDColumn.ColumnName = "ActualColumns"
            NewTableIDColumn.Caption = "Actual Columns"
            NewTableIDColumn.ReadOnly = True
            NewTableIDColumn.Unique = False
            dt_ColCount.Columns.Add(NewTableIDColumn)

        End If
        If colcount <> num_cols Then

            'Add a row to the error table
            DataRow = dt_ColCount.NewRow()
            ' The check covers the whole table, so the row number is always 1.
            DataRow("RowNumber") = 1
            DataRow("ExpectedColumns") = num_cols.ToString
            DataRow("ActualColumns") = colcount.ToString
            dt_ColCount.Rows.Add(DataRow)

        End If
        Return dt_ColCount
    End Function

    Private Sub ImgInformation_Click(sender As Object, e As EventArgs) Handles ImgInformation.Click
        Dim msgText As String = ""
        Dim ImportSpecificmsgText As String = ""
        ' The extra note is added only for the L3VAStudent import. The column-count advice is
        ' always shown.
        If rbL3VAStudent.Checked Then
            ImportSpecificmsgText = "The L3VAStudent data is in the csv file format for the 17/18 " + _
                vbNewLine + "dataset (released Jan 2019) onwards.  " + _
                vbNewLine + "Prior to this, L3VA Student data was released in an MS Excel " + _
                vbNewLine + "Spreadsheet (.xls file format)." + _
                vbNewLine + vbNewLine

        End If
        msgText = "If the importer reports any errors with the number of " + _
        vbNewLine + "columns, open the csv file in Notepad and remove any " + _
        vbNewLine + "extra characters from the end of the file " + _
        vbNewLine + "(e.g. hard return, spaces)." + _
        vbNewLine + "Then save the file and attempt the import again."
        MsgBox(ImportSpecificmsgText & msgText, MsgBoxStyle.Information, GlobalVariables.ApplicationName)

    End Sub

    Private Sub btnSystemSettings_Click(sender As Object, e As EventArgs) Handles btnSystemSettings.Click
        Dim frm As New Form
        frm = SystemSettingFlag
        Main.OpenFormInTab(frm, "System Settings - Flags")
        frm = Nothing

    End Sub

    ''' <summary>
    ''' This returns the procedure's scalar result, or a message starting with "ERROR:" if the
    ''' command fails. conn.Open is outside the Try, so a connection failure reaches the caller
    ''' instead.
    ''' </summary>
    Private Function SummariseEstActVA(strAcYrID) As String
        Dim returnValue As String = ""
        Dim dbConnString As New DBConnectionString
        Dim ConnectionString As String = dbConnString.DatabaseConnectionString

        Using conn As New SqlConnection(ConnectionString)
            conn.Open()
            Try
                Cursor.Current = Cursors.WaitCursor

                'Run sp_populate_EstActVA
                Using cmd As New SqlCommand("EXEC sp_populate_EstActVA @AcYrID", conn)
                    cmd.Parameters.AddWithValue("@AcYrID", Convert.ToString(strAcYrID))
                    cmd.CommandTimeout = dbConnString.Timeout
                    cmd.CommandType = CommandType.Text
                    ' If the procedure returns no value, returnValue becomes Nothing.
                    returnValue = cmd.ExecuteScalar()
                End Using

            Catch ex As Exception
                returnValue = "ERROR:There was a problem Populating the Summary data table" & strAcYrID & vbNewLine & ex.Message & vbNewLine & ex.StackTrace

            Finally
                Cursor.Current = Cursors.Default
            End Try
        End Using
        Return returnValue
    End Function

    Private Sub PopulateOGPTables(strAcYrID)
        Dim dbConnString As New DBConnectionString
        Dim ConnectionString As String = dbConnString.DatabaseConnectionString

        Using conn As New SqlConnection(ConnectionString)
            ' A failure to open the connection is outside the Try, so it is not shown through
            ' ErrMsgbox.
            conn.Open()
            Try
                Cursor.Current = Cursors.WaitCursor

                'Run sp_WebPlus_Populate_OGP_Tables_After_Import
                Using cmd As New SqlCommand("EXEC sp_WebPlus_Populate_OGP_Tables_After_Import @AcYrID", conn)
                    cmd.Parameters.AddWithValue("@AcYrID", Convert.ToString(strAcYrID))
                    cmd.CommandTimeout = dbConnString.Timeout
                    cmd.CommandType = CommandType.Text
                    cmd.ExecuteNonQuery()
                End Using

            Catch ex As Exception
                ErrMsgbox.Show("There was a problem Populating the OGP Tables " & strAcYrID & vbNewLine & ex.Message, ex.StackTrace)
            Finally
                Cursor.Current = Cursors.Default
            End Try
        End Using
    End Sub

    Private Sub LoadSummaryTime()
        Dim sql As String = ""
        Dim DTEstActVA As String = ""

        sql = "SELECT CAST(EstActVA AS VARCHAR(25)) FROM SummaryTablePopulateTime"

        DTEstActVA = SQLData.GetSingleSQLStringValue(sql)
        ' Len is 0 for both an empty string and Nothing, so a missing row or a NULL time shows the
        ' placeholder.
        If Len(DTEstActVA) < 1 Then
            DTEstActVA = "(No summary created yet)"
        Else
            DTEstActVA = "Last Updated:" + DTEstActVA
        End If
        LblSummariseData.Text = DTEstActVA

    End Sub


    Private Sub btnDetails_Click(sender As Object, e As EventArgs) Handles btnDetails.Click
        Try

            Dim frm As New Form
            frm = ImportLatestInformation
            Main.OpenFormInTab(frm, "Import Latest Information")

            Dim filt As New ArrayList
            ' This restricts the grid to VA import records before the information is shown.
            filt.Add("ImportType = 'VA'")

            ImportLatestInformation.ApplyDefaultFiltertoGrid(filt)
            ImportLatestInformation.ShowInformation("VA Import")
            frm = Nothing
        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try
    End Sub
End Class
