Option Strict On
Option Explicit On

Namespace My.Resources

    ''' <summary>
    ''' The program's images, read from the embedded Resources.resx.
    ''' </summary>
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("Midevik.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property ok() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("ok"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property round() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("round"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property cable() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("cable"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property processor() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("processor"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property download() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("download"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property upload() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("upload"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property folder() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("folder"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property file() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("file"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property about() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("about"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property play() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("play"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Mitania_logo() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Mitania_logo"), System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
