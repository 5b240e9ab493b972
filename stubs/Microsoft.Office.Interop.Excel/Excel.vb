' Stand-in for Microsoft.Office.Interop.Excel (Excel's COM interop, not to be had here): an
' in-memory workbook with the members OneGrade calls (L3VAAnalysisAllGrouping.btnMSExcel_Click).
Namespace Microsoft.Office.Interop.Excel

    Public Class Application
        Public ReadOnly Property Workbooks As New Workbooks(Me)
        Public Property Visible As Boolean
        Friend Property ActiveWorkbook As Workbook

        ''' <summary>A cell of the active sheet of the active workbook (1-based).</summary>
        Public Property Cells(row As Integer, column As Integer) As Object
            Get
                Return ActiveWorkbook.ActiveSheet.Cells(row, column)
            End Get
            Set(value As Object)
                ActiveWorkbook.ActiveSheet.Cells(row, column) = value
            End Set
        End Property
    End Class

    Public Class Workbooks
        Private ReadOnly mApp As Application
        Private ReadOnly mList As New List(Of Workbook)
        Friend Sub New(app As Application)
            mApp = app
        End Sub

        ''' <summary>Adds a workbook with one sheet, "Sheet1", and makes it the active one.</summary>
        Public Function Add() As Workbook
            Dim wb As New Workbook
            wb.SheetList.Add(New Worksheet With {.Name = "Sheet1"})
            mList.Add(wb)
            mApp.ActiveWorkbook = wb
            Return wb
        End Function
    End Class

    Public Class Workbook
        Friend ReadOnly SheetList As New List(Of Worksheet)
        Friend ReadOnly Property ActiveSheet As Worksheet
            Get
                Return SheetList(0)
            End Get
        End Property

        ''' <summary>
        ''' A name that matches no sheet gives Nothing in this stub, whereas Excel's Sheets
        ''' collection raises an error.
        ''' </summary>
        Public ReadOnly Property Sheets(name As String) As Worksheet
            Get
                Return SheetList.Find(Function(s) s.Name = name)
            End Get
        End Property
    End Class

    Public Class Worksheet
        Public Property Name As String
        Friend ReadOnly Values As New Dictionary(Of Tuple(Of Integer, Integer), Object)
        ''' <summary>Column widths, in characters, set by Columns.AutoFit.</summary>
        Friend ReadOnly ColumnWidths As New Dictionary(Of Integer, Integer)

        ''' <summary>
        ''' Reading a cell here returns the stored value itself, or Nothing if it was never set,
        ''' whereas Excel's Cells returns a Range object whose Value holds the content.
        ''' </summary>
        Public Property Cells(row As Integer, column As Integer) As Object
            Get
                Dim v As Object = Nothing
                Values.TryGetValue(Tuple.Create(row, column), v)
                Return v
            End Get
            Set(value As Object)
                Values(Tuple.Create(row, column)) = value
            End Set
        End Property

        Public ReadOnly Property Columns As Range
            Get
                Return New Range(Me)
            End Get
        End Property
    End Class

    Public Class Range
        Private ReadOnly mSheet As Worksheet
        Friend Sub New(sheet As Worksheet)
            mSheet = sheet
        End Sub

        ''' <summary>Sets each column's width to its longest text.</summary>
        Public Sub AutoFit()
            For Each kv In mSheet.Values
                Dim w As Integer = If(kv.Value Is Nothing, 0, kv.Value.ToString.Length)
                Dim cur As Integer = 0
                mSheet.ColumnWidths.TryGetValue(kv.Key.Item2, cur)
                mSheet.ColumnWidths(kv.Key.Item2) = Math.Max(cur, w)
            Next
        End Sub
    End Class

End Namespace
