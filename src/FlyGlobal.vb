''' <summary>
''' 飞行图片共用的状态
''' </summary>
Public Module FlyGlobal
    ' 正在加载图片
    Public IsLoading As Boolean
    ' 暂停飞行
    Public IsPaused As Boolean
    ' 已开始飞行的图片
    Public Images As List(Of Image) = New List(Of Image)()
End Module
