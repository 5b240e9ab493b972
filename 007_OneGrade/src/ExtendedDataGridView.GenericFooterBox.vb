' Builds a footer text box under a named grid column and moves the footer boxes when the grid
' repaints after a resize. tbgeneric creates and places the box, fills it through CalculateAverage
' and records the column name in ar. CellPainting calls PositionTextboxes once per resize.
Option Strict Off
Option Explicit On
Imports System.Drawing.Printing
Imports System.Math

Partial Public Class ExtendedDataGridView
    Inherits System.Windows.Forms.UserControl

#Region " data members "

#End Region

#Region " utility methods "

    Public Sub tbgeneric(ColName As String)
        Dim tb As New TextBox
        If Not IsNothing(DataGridView1.Columns.Item(ColName)) AndAlso DataGridView1.Columns.Item(ColName).Visible Then
            tb.Name = "tb_generic"
            SetPosition(ColName, tb, Color.PaleGreen)
            Controls.Add(tb)
            tb.Tag = DataGridView1.Columns(ColName).HeaderText
            ' A box that SetPosition leaves at X = 0 is hidden instead of shown.
            If tb.Location.X = 0 Then
                tb.Visible = False
            Else
                tb.Visible = True
            End If
            CalculateAverage(ColName, tb)
            ar.Add(ColName)
        End If
        ' This runs whether or not the column was visible. For an existing column it calls
        ' SetPosition a second time, passing LightCyan.
        positiongenerictb(ColName, tb)


    End Sub
    Private Sub positiongenerictb(ColName As String, tb As TextBox)
        If Not IsNothing(DataGridView1.Columns.Item(ColName)) Then
            SetPosition(ColName, tb, Color.LightCyan)
        End If
    End Sub
    Private Sub DataGridView1_CellPainting(ByVal sender As Object, ByVal e As DataGridViewCellPaintingEventArgs) Handles DataGridView1.CellPainting

        Try
            'uses a boolean to either resize the footer or not depending on whether the columns have been resized from the headers (after painting) 
            'or the gridview has been resized from the parent form
            If mShowFooter AndAlso (ColumnsResized = True Or GridResized = True) Then
                PositionTextboxes()
                ' Clearing both flags makes later paints skip repositioning until something sets a
                ' flag again.
                ColumnsResized = False
                GridResized = False
            End If


        Catch ex As Exception
            ErrMsgbox.Show(ex.Message, ex.StackTrace)
        End Try

    End Sub
#End Region

End Class
