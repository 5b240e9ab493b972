' Rewrites a chosen CSV so that every field is double-quoted, and collects the lines that can't be
' parsed. After the file dialog, ReadFilecsv parses the file with TextFieldParser and builds the
' output in memory. It writes the result beside the source as name_formatted.csv. When any line
' fails, it also writes name_malformedrows.csv with the parser's error messages. The path displays
' are hidden at each new selection and shown only after their files are written.
Imports System.Text.RegularExpressions
Imports System.IO

Public Class ProcessCSV

    Private Sub btnSelectCSVFile_Click(sender As Object, e As EventArgs) Handles btnSelectCSVFile.Click
        Try
            ' Clearing first means a cancelled dialog leaves no paths from an earlier run on
            ' screen.
            txtFileLocation.Text = ""
            txtProcessedFileLocation.Visible = False
            lblProcessedFile.Visible = False
            lblMalformed.Visible = False
            Dim filePath As String = ""

            Dim dlg As New OpenFileDialog
            dlg.Filter = "CSV|*.csv"
            Dim Result As DialogResult = dlg.ShowDialog()

            If Result = Windows.Forms.DialogResult.OK Then
                filePath = dlg.FileName
                txtFileLocation.Text = filePath
                ReadFilecsv(filePath)
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Private Sub ReadFilecsv(strFilePathandName As String)
        Cursor.Current = Cursors.WaitCursor

        Try
            Dim processedFile As String = "" 'to hold the processed rows
            Dim malFormedFile As String = ""
            ' The parser is disposed before any output file is opened.
            Using parser As Microsoft.VisualBasic.FileIO.TextFieldParser =
                New Microsoft.VisualBasic.FileIO.TextFieldParser(strFilePathandName)

            Dim currentFields As String() = New String() {} 'to retrieve each row of data.

            parser.TextFieldType = Microsoft.VisualBasic.FileIO.FieldType.Delimited
            parser.Delimiters = New String() {","}
            ' Quoted fields may contain commas. ReadFields returns them without their quotes,
            ' which is why quotes are added back below.
            parser.HasFieldsEnclosedInQuotes = True

            Do While Not parser.EndOfData
                Try
                    currentFields = parser.ReadFields

                    ' Each field is wrapped in quotes and its inner quotes are doubled. For
                    ' example, the fields a and b"c become "a","b""c" followed by a newline.
                    processedFile = processedFile & Chr(34) & String.Join(Chr(34) +
                     "," + Chr(34), Array.ConvertAll(currentFields, Function(f) f.Replace(Chr(34), Chr(34) & Chr(34)))) & Chr(34) & System.Environment.NewLine
                Catch ex As Microsoft.VisualBasic.FileIO.MalformedLineException

                    ' Only the parser's message is kept, not the raw line, and parsing continues
                    ' with the next line.
                    malFormedFile = malFormedFile & ex.Message & System.Environment.NewLine

                End Try
            Loop
            End Using

            Dim writer As StreamWriter = New StreamWriter(strFilePathandName.Remove(strFilePathandName.Length - 4) + "_formatted.csv")

            Try
                ' The pattern strips every trailing newline so the file doesn't end with an empty
                ' line. A failure just leaves the text as it was.
                processedFile = Regex.Replace(processedFile, "(" & System.Environment.NewLine & ")*$", "")
            Catch ex As Exception ' because it doesn't matter if it fails.
            End Try

            writer.Write(LTrim(processedFile))
            writer.Dispose()

            txtProcessedFileLocation.Visible = True
            txtProcessedFileLocation.Text = strFilePathandName.Remove(strFilePathandName.Length - 4) + "_formatted.csv"
            lblProcessedFile.Visible = True 'don't want to show filename unless it exists

            ' The string is empty when every line parsed, so no malformed-rows file is written and
            ' lblMalformed stays hidden.
            If Len(malFormedFile) > 0 Then 'there are bad rows to write out
                Dim writer2 As StreamWriter = New StreamWriter(strFilePathandName.Remove(strFilePathandName.Length - 4) + "_malformedrows.csv")
                Try
                    malFormedFile = Regex.Replace(malFormedFile, "(" & System.Environment.NewLine & ")*$", "")
                Catch ex As Exception ' because it doesn't matter if it fails.
                End Try
                writer2.Write(LTrim(malFormedFile))
                writer2.Dispose()
                lblMalformed.Visible = True
                lblMalformed.Text = "There were rows in the source file that could not be processed." & Chr(13) & Chr(10) +
                "See " + strFilePathandName.Remove(strFilePathandName.Length - 4) + "_malformedrows.csv"
            End If
        Catch ex As Exception
            Cursor.Current = Cursors.Default
            MsgBox(ex.Message)
        End Try
        Cursor.Current = Cursors.Default
    End Sub
End Class
