' Builds comma-separated text from the grid's visible columns, skipping the column at index 0, and
' places it on the clipboard: a header line, then one line per selected row. Any exception is
' shown through ErrMsgbox.
Imports System.Environment

Partial Public Class ExtendedDataGridView
    Inherits UserControl

#Region "Copy&Paste"

    Private Sub CopySelectedRows()
        Try

            Cursor.Current = Cursors.WaitCursor
            'Copy Header Text
            Dim strClipboard As String = ""
            Dim intCurrentRow As Integer = 0

            For Each col As DataGridViewColumn In DataGridView1.Columns
                ' Each header is wrapped in quotes with embedded quotes doubled, and every entry
                ' ends with a comma.
                If col.Index <> 0 AndAlso col.Visible Then strClipboard = strClipboard & """" & Replace(Convert.ToString(col.HeaderText), """", """""") & ""","
            Next
            ' Drops the trailing comma; the length check covers the case where no column
            ' qualifies.
            If Len(strClipboard) > 0 Then strClipboard = Mid(strClipboard, 1, Len(strClipboard) - 1)
            strClipboard = strClipboard & NewLine

            'Copy Selected Rows
            Dim intTotalRowsToCopy As Integer = DataGridView1.Rows.GetRowCount(DataGridViewElementStates.Selected)

            If intTotalRowsToCopy > 0 Then
                ' Walks SelectedRows from its highest index down to 0.
                For intRowPosition As Integer = intTotalRowsToCopy - 1 To 0 Step -1
                    For Each col As DataGridViewColumn In DataGridView1.Columns
                        If col.Index <> 0 AndAlso col.Visible Then strClipboard = strClipboard & """" & Replace(Convert.ToString(DataGridView1.SelectedRows(intRowPosition).Cells(col.Name).Value), """", """""") & ""","
                    Next
                    If Len(strClipboard) > 0 Then strClipboard = Mid(strClipboard, 1, Len(strClipboard) - 1)
                    ' Puts a newline after every row but the last, so three selected rows get two
                    ' separators.
                    If intCurrentRow < DataGridView1.SelectedRows.Count - 1 Then strClipboard = strClipboard & NewLine                                                          'Remove the last newline, otherwise an extra row is added
                    intCurrentRow += 1
                Next
            End If

            Clipboard.SetText(strClipboard)

            Cursor.Current = Cursors.Default

        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try


    End Sub


#End Region

End Class
