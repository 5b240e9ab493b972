' Designer-generated part of the main application form, declaring menu item and separator fields
' and Win32 user32 imports for showing, raising, foregrounding and focusing windows by handle. The
' menu fields are WithEvents, so their events can be handled through Handles clauses elsewhere in
' the partial class.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Main
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Friend WithEvents fields are reachable anywhere in the assembly, and assigning a new object
    ''' to one moves any Handles-bound handlers to that object.
    ''' </summary>
    Friend WithEvents DeltaStudentInterventionsToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents DeltaStudentInformationFlagsToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator29 As ToolStripSeparator
    Friend WithEvents EncryptPasswordTextToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents CombinedImportSchedulingToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents CombinedImportToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents JobScheduleToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents DataManagementToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator30 As ToolStripSeparator
    Friend WithEvents MarkbookDataTransferToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator32 As ToolStripSeparator
    Friend WithEvents OneGradePlusErrorLogToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents PermissionGroupsToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator31 As ToolStripSeparator
    Friend WithEvents ToolStripSeparator33 As ToolStripSeparator
    Friend WithEvents StudentAttendanceByRegisterToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents StudentAttendanceByCourseToolStripMenuItem As ToolStripMenuItem

    ''' <summary>
    ''' nCmdShow takes a Win32 SW_ show-state constant. The result reports whether the window was
    ''' visible before the call, not whether the call succeeded.
    ''' </summary>
    <System.Runtime.InteropServices.DllImport("user32", CharSet:=System.Runtime.InteropServices.CharSet.Ansi, SetLastError:=True, ExactSpelling:=True)>
    Friend Shared Function ShowWindow(hWnd As IntPtr,
                                      nCmdShow As Integer) As Boolean
    End Function

    ''' <summary>
    ''' Friend, so callable from other classes in the assembly. SetLastError lets a caller read the
    ''' failure code with Marshal.GetLastWin32Error after a False return.
    ''' </summary>
    <System.Runtime.InteropServices.DllImport("user32", CharSet:=System.Runtime.InteropServices.CharSet.Ansi, SetLastError:=True, ExactSpelling:=True)>
    Friend Shared Function BringWindowToTop(hWnd As IntPtr) As Boolean
    End Function

    ''' <summary>
    ''' Private, so only code inside Main can call it. ExactSpelling makes the runtime bind to this
    ''' exact export name.
    ''' </summary>
    <System.Runtime.InteropServices.DllImport("user32", CharSet:=System.Runtime.InteropServices.CharSet.Ansi, SetLastError:=True, ExactSpelling:=True)>
    Private Shared Function SetForegroundWindow(hWnd As IntPtr) As Integer
    End Function

    ''' <summary>
    ''' Also private to Main. It binds to the same user32 library as the other imports, named here
    ''' with the explicit .dll extension.
    ''' </summary>
    <System.Runtime.InteropServices.DllImport("user32.dll", CharSet:=System.Runtime.InteropServices.CharSet.Ansi, SetLastError:=True, ExactSpelling:=True)>
    Private Shared Function SetFocus(hWnd As IntPtr) As Integer
    End Function

End Class
