Option Strict On
Option Explicit On

Namespace My.Resources

    '''<summary>
    '''  The images of My\Resources.resx, looked up by name.
    '''</summary>
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("AutoFillTool.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property ban() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("ban"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property c() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("c"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property cd() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("cd"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property r() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("r"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property rd() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("rd"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property rc_p() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("rc_p"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property rc_c() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("rc_c"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property rc_r() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("rc_r"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property rc_d() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("rc_d"), System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
