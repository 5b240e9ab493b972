' Opens a FilterDetails dialog centered on screen with the caller's view, columns and filter and
' sort lists, then disposes it once closed.
Option Explicit On
Option Infer Off

Public Class FilterFormOpen

    Public Shared Sub Show(ParentForm As Form, DataViewName As String, ColumnArrayList As String, FilterListArray As ArrayList, SortOrderList As ArrayList)
        Dim FilterForm As New FilterDetails(ParentForm, DataViewName, ColumnArrayList, FilterListArray, SortOrderList)
        FilterForm.StartPosition = FormStartPosition.CenterScreen
        FilterForm.ShowDialog()
        ' ShowDialog leaves the form undisposed after closing, so it is disposed here.
        FilterForm.Dispose()
    End Sub

End Class
