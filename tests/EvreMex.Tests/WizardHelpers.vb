Imports System.Reflection

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

' Helpers for driving the wizards' forms: their message boxes (Mono's MessageBoxForm), their controls by name, and
' the default instance of Main (My.Forms.Main) that the pages refer to.
Public Module WizardHelpers
    ''' <summary>Runs the action, answers each message box it shows with the reply, and returns their texts.</summary>
    Public Function Answer(act As Action, Optional reply As DialogResult = DialogResult.OK) As List(Of String)
        Dim texts As New List(Of String), seen As New HashSet(Of Form)
        Dim field = Function(f As Form, name As String) f.GetType().GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f)
        Using timer As New Timer With {.Interval = 50}
            AddHandler timer.Tick, Sub()
                                       For Each f In Application.OpenForms.Cast(Of Form).Where(Function(x) x.GetType().Name = "MessageBoxForm" AndAlso x.Visible).ToList()
                                           If Not seen.Add(f) Then Continue For
                                           texts.Add(CStr(field(f, "msgbox_text")))
                                           Dim buttons = CType(field(f, "buttons"), Button()).Where(Function(b) b IsNot Nothing)
                                           Dim button = If(buttons.FirstOrDefault(Function(b) b.Text.Replace("&", "") = reply.ToString()), buttons.First())
                                           button.PerformClick()
                                       Next
                                   End Sub
            timer.Start()
            act()
        End Using
        Return texts
    End Function

    Public Function Find(parent As Control, name As String) As Object
        Return parent.Controls.Find(name, True)(0)
    End Function

    Public Function DefaultForm(Of T As Form)() As T
        Dim forms = GetType(T).Assembly.GetTypes().First(Function(x) x.Name = "MyProject").GetProperty("Forms", BindingFlags.NonPublic Or BindingFlags.Static).GetValue(Nothing)
        Return CType(forms.GetType().GetProperty(GetType(T).Name).GetValue(forms), T)
    End Function
End Module
