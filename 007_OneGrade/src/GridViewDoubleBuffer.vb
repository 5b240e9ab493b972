''' <summary>
''' Sets a DataGridView's protected DoubleBuffered property to True through reflection, because code
''' outside the control cannot set it directly.
''' </summary>
Public Class GridViewDoubleBuffer
    Public Sub MakeGridViewDoubleBuffered(ByVal dgv As System.Windows.Forms.DataGridView)
        dgv.GetType().GetProperty("DoubleBuffered", System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.NonPublic).SetValue(dgv, True, Nothing)
    End Sub
End Class
