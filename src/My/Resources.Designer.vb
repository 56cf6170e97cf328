Namespace My.Resources

    '图片资源都在 My\Resources.resx 中，作为 Resources 文件夹里的文件引用
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("迅雷漫画下载工具II.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property Ico() As System.Drawing.Icon
            Get
                Return CType(ResourceManager.GetObject("Ico"), System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property Banner() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Banner"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Start() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Start"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property OpenFolder() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("OpenFolder"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Update() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Update"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Right() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Right"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Wrong() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Wrong"), System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
