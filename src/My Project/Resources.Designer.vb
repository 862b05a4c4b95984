Namespace My.Resources

    ''' <summary>
    ''' 强类型资源类，对应 Resources.resx
    ''' </summary>
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("minifly.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property sound_on() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("sound_on"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property sound_off() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("sound_off"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property 背景图片() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("背景图片"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property 停止自己图片() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("停止自己图片"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property 托盘菜单项3图片() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("托盘菜单项3图片"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property 菜单项背景图片() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("菜单项背景图片"), Global.System.Drawing.Bitmap)
            End Get
        End Property

    End Module
End Namespace
