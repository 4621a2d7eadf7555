Option Strict On
Option Explicit On

Namespace My.Resources

    ''' <summary>
    ''' The images of MidarelIT's windows, read from Resources.resx (manifest name Midarel.IT.Resources).
    ''' </summary>
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("Midarel.IT.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property _exit() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("_exit"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property PlayHS() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("PlayHS"), System.Drawing.Bitmap)
            End Get
        End Property

    End Module

End Namespace
