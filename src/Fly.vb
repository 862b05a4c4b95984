''' <summary>
''' 一张飞行图片：无边框、置顶、不在任务栏显示的窗口
''' </summary>
Public Class Fly
    Inherits System.Windows.Forms.Form

    ' 图片路径
    Public ImagePath As String = ""
    ' 正在飞行
    Public FlyStart As Boolean
    ' 每步移动的距离
    Public Velocity As Point

    Public Sub New(ByVal FlyImage As Image)
        FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        ShowInTaskbar = False
        TopMost = True
        StartPosition = FormStartPosition.Manual
        BackgroundImage = FlyImage
        ClientSize = FlyImage.Size
    End Sub

    ''' <summary>
    ''' 按速度移动一步，碰到主屏幕工作区边缘时反弹
    ''' </summary>
    Public Sub FlyStep()
        If FlyGlobal.IsPaused Then Return
        Dim area As Rectangle = Screen.PrimaryScreen.WorkingArea
        Dim x As Integer = Left + Velocity.X
        Dim y As Integer = Top + Velocity.Y
        If x < area.Left OrElse x + Width > area.Right Then
            Velocity.X = -Velocity.X
            x = Math.Max(area.Left, Math.Min(x, area.Right - Width))
        End If
        If y < area.Top OrElse y + Height > area.Bottom Then
            Velocity.Y = -Velocity.Y
            y = Math.Max(area.Top, Math.Min(y, area.Bottom - Height))
        End If
        Location = New Point(x, y)
    End Sub

    ''' <summary>
    ''' 关闭窗口，停止飞行
    ''' </summary>
    Public Sub Destroy()
        FlyStart = False
        Close()
    End Sub

End Class
