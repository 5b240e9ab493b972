'------------------------------------------------------------------------------
' Strongly typed access to My Project/Resources.resx.
'------------------------------------------------------------------------------
Option Strict On
Option Explicit On

Namespace My.Resources

    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("OneGrade.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property refresh() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("refresh"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property OneGradeTransparent300() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("OneGradeTransparent300"), Global.System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
