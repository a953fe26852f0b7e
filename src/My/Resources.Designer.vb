Option Strict On
Option Explicit On

Namespace My.Resources

    'Strongly-typed access to My/Resources.resx.
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property cyrilor_front_cyrilor() As Global.System.Drawing.Bitmap
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("ftpcyrilor.Resources", GetType(Resources).Assembly)
                End If
                Return CType(resourceMan.GetObject("cyrilor_front_cyrilor"), Global.System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
