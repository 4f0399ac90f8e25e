Option Strict On
Option Explicit On

Namespace My.Resources

    ''' <summary>
    ''' The library's images, read from the embedded Resources.resx.
    ''' </summary>
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("mvc.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property info2() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("info2"), System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
