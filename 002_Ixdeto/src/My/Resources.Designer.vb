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
                    resourceMan = New Global.System.Resources.ResourceManager("Ixdeto.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property save() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("save"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _new() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("_new"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property open1() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("open1"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property reload() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("reload"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property compile1() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("compile1"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property connect() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("connect"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property exec() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("exec"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property undo1() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("undo1"), System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
