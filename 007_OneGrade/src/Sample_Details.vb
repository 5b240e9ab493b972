''' <summary>
''' The details form that FormHandler.OpenForm shows when the name it is given matches no
''' details form.
''' </summary>
Public Class Sample_Details
    Inherits System.Windows.Forms.Form
End Class
