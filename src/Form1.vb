<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Long constant with value 0, kept public on the form.
    ''' </summary>
    Public Const NULL As Long = 0&

    '程序数据文件夹
    Dim CurrentDir As String
    Dim ResourceDir As String

    ' 图片文件夹路径
    Dim Picdir As String

    Dim AppIcon As Icon

    ''' <summary>
    ''' Fly windows created by StartFlyImages. The short timer's Tick handler steps them,
    ''' GetChangedPicList checks them to skip images already flying, and StopAllFly_Click empties
    ''' the list.
    ''' </summary>
    Private myentries As List(Of Fly) = New List(Of Fly)()

    ' 设置文件
    Dim iniFileName As String

    ''' <summary>
    ''' One Random instance serves every call to StartFlyImages, so images started together or in
    ''' later batches take successive values from the same sequence rather than from new seeds.
    ''' </summary>
    Dim FlyRandom As Random = New Random()

    '程序计时器，控制速率
    Dim FreshMe As Double = 1

    '是时间控制变量
    Public Numpic As Integer

    Public existPicNumber As Integer
    '工具消耗大量时间，建议设置时，单独设置，每次只设置一个变量
    Private LogicNumber As Integer

    '存储显示窗口标题
    Private ShownTitle As String = ""

    Private TaskString As System.Text.StringBuilder = New System.Text.StringBuilder()

    Private InfoString As System.Text.StringBuilder = New System.Text.StringBuilder()

    '是否需要透明
    Dim ImageIsTransparency As Boolean = True

    ' 固定飞行图片数目
    Dim Old_FlyCount As String = ""

    ' 标志时间变化触发的窗体事件
    Dim TimeChangedWhenShote As Boolean = False

    ' 标志飞行方向变化
    Private changeFlyDirection As Boolean = False

    ' 标志透明度变化
    Private ChangeCanOpacity As Boolean = False

    ' 标志飞行轨迹变化
    Dim Oldcurve_direction As Boolean = False

    ' 标志矩阵变换
    Dim NewMatrixs As Boolean = False

    ' 标志飞行速度倍率变化
    Dim oldspeedRate As Boolean = False

    Dim FreshedBitmaps As List(Of Boolean) = New List(Of Boolean)()

    ' 表示已飞行次数
    Private FlyTimes As Integer

    Public SaveDir As String

    ' 目录编号
    Dim dirNumber As Integer = 1

    ' 标志时钟频率变化
    Dim haveFreshedClock As Boolean

    ' 标志窗口是可见状态
    Dim beVisiable As Boolean

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Controls created by InitializeComponent. WithEvents lets the methods below attach to their
    ''' events through Handles clauses instead of AddHandler calls.
    ''' </summary>
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents NotifyIcon1 As System.Windows.Forms.NotifyIcon
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents 打开图片ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 一键关闭ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 一键冻结ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 帮助ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 退出ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ContextMenuStrip2 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents 轨迹ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 向右ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 向左ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 左右ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 向下ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 向上ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 上下ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 混合ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 顺时针ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 逆时针ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 反弹ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 矩阵ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 透明度ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 不透明ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem_40 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem_50 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem_60 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem_70 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem_80 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents 关闭ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripMenuItem3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SuoXiaoMenu1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SuoXiaoMenu2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SuoXiaoMenu3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SuoXiaoMenu4 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SuoXiaoMenu5 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 原始大小ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SuoXiaoMenu6 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 复制ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem_90 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 加载ToolStripMenuItem5 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents Timer2 As System.Windows.Forms.Timer
    Friend WithEvents ToolStripMenuItem5 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 图片目录ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 时钟频率ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem6 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents 开机时启动ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Timer3 As System.Windows.Forms.Timer
    Friend WithEvents ToolStripComboBox1 As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents 选择目录ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SuoXiaoMenu7 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem_10 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem_20 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem_30 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem8 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PNG透明ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 等比例缩小ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FTBSMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents taskbarMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 鼠标穿透ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 自动置顶ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator9 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripComboBox2 As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents VerToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 通知区域图标自定义ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents 通知区域图标默认ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator

    Private Declare Function SetParent Lib "user32" (ByVal hWndChild As Integer, ByVal hWndNewParent As Integer) As Integer

    Private Declare Function GetDiskFreeSpaceExA Lib "kernel32" (ByVal lpDirectoryName As String, ByRef lpFreeBytesAvailableToCaller As Long, ByRef lpTotalNumberOfBytes As Long, ByRef lpTotalNumberOfFreeBytes As Long) As Long

    ''' <summary>
    ''' InitializeComponent must run before any handler touches the WithEvents controls, because
    ''' they stay Nothing until it has built them.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' 获取图片格式
    ''' </summary>
    ''' <param name="ImageFilePath">图片路径</param>
    ''' <returns></returns>
    Public Function GetImageFileForm(ByVal ImageFilePath As String) As ImageForm
        ' The type is the ImageForm enum, so the -1 assignments below are stored as a value
        ' outside the named members. Callers such as GetAllPicList compare the result against -1.
        Dim Format As ImageForm

        ' Six bytes, indices 0 to 5. The tests below read only indices 0 to 4.
        Dim Bytes(5) As Byte

        If My.Computer.FileSystem.FileExists(ImageFilePath) Then

            ' The stream is not opened unless FileExists returned True, so a missing path never
            ' reaches FileMode.Open and returns -1 instead.
            With New System.IO.FileStream(ImageFilePath, System.IO.FileMode.Open, System.IO.FileAccess.Read)

                ' The count returned by Read is not checked. A file shorter than six bytes leaves
                ' the rest of the buffer at 0, so a 3-byte file is tested with bytes 3 to 5 all
                ' equal to 0.
                .Read(Bytes, 0, Bytes.Length)

                ' The stream is closed before any test because every comparison below reads only
                ' the buffer.
                .Close()

                ' The tests are tried in order and the first match wins, so an earlier pattern
                ' takes priority over a later one. For example, a file with bytes 0 and 1 both 77
                ' is classed as TIFF before the ICO or CUR tests are reached.
                If Bytes(0) = 66 And Bytes(1) = 77 Then
                    Format = ImageForm.BMP
                ElseIf Bytes(0) = 255 And Bytes(1) = 216 Then
                    Format = ImageForm.JPEG
                ElseIf Bytes(0) = 71 And Bytes(1) = 73 And Bytes(2) = 70 And Bytes(4) = 57 Then
                    Format = ImageForm.GIF89
                ElseIf Bytes(0) = 71 And Bytes(1) = 73 And Bytes(2) = 70 And Bytes(4) = 55 Then
                    Format = ImageForm.GIF87
                ElseIf Bytes(0) = 137 And Bytes(1) = 80 Then
                    Format = ImageForm.PNG
                ElseIf Bytes(0) = 73 And Bytes(1) = 73 Then
                    Format = ImageForm.TIFF
                ElseIf Bytes(0) = 77 And Bytes(1) = 77 Then
                    Format = ImageForm.TIFF
                ElseIf Bytes(2) = 1 And Bytes(4) = 1 Then
                    Format = ImageForm.ICO
                ElseIf Bytes(2) = 2 And Bytes(4) = 1 Then
                    Format = ImageForm.CUR
                ElseIf Bytes(0) = 82 And Bytes(1) = 73 And Bytes(2) = 70 And Bytes(3) = 70 Then
                    Format = ImageForm.ANI
                ElseIf Bytes(2) = 2 And Bytes(4) = 0 Then
                    Format = ImageForm.TGA_Normal
                ElseIf Bytes(2) = 16 And Bytes(4) = 0 Then
                    Format = ImageForm.TGA_RLE
                ElseIf Bytes(0) = 10 Then
                    Format = ImageForm.PCX
                Else
                    ' A file that matches no pattern gets -1 through conversion to the enum.
                    Format = -1
                End If
            End With
        Else
            ' A missing file also gives -1, so a caller cannot tell a missing file from an
            ' unrecognised one.
            Format = -1
        End If

        ' Every branch above assigns Format, so the value returned is always a match or -1.
        Return Format

    End Function

    ''' <summary>
    ''' The assembly title from the application info. Form1_Load uses it to name the settings file.
    ''' </summary>
    Private ReadOnly Property AppName As String
        Get
            Return My.Application.Info.Title
        End Get
    End Property

    ''' <summary>
    ''' Sets up the folder paths the other methods depend on. Picdir must be set before
    ''' GetAllPicList is called, since that method lists this folder.
    ''' </summary>
    Private Sub Form1_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        CurrentDir = Application.StartupPath
        Picdir = IO.Path.Combine(CurrentDir, "pic")
        ' CreateDirectory does nothing when the folder already exists, so after load the pic
        ' folder is present and Directory.GetFiles on Picdir will not fail for a missing
        ' directory.
        IO.Directory.CreateDirectory(Picdir)
        ' The settings file sits beside the executable and is named after the title. A title of
        ' Demo would give Demo.ini in the startup folder.
        iniFileName = IO.Path.Combine(CurrentDir, AppName & ".ini")
    End Sub

    Private Sub MyMSGbox(ByVal Text As String, ByVal Caption As String)
        MessageBox.Show(Text, Caption)
    End Sub

    ''' <summary>
    ''' 图片文件夹中能识别格式的图片，按文件名排序
    ''' </summary>
    Private Function GetAllPicList() As List(Of String)
        ' Each file's header is read through GetImageFileForm, so a file is kept or dropped by its
        ' content, whatever its extension. Sorting by the full path orders files by name, because
        ' they all share the same folder.
        Return IO.Directory.GetFiles(Picdir).Where(Function(p) GetImageFileForm(p) <> -1).OrderBy(Function(p) p).ToList()
    End Function

    ''' <summary>
    ''' 尚未飞行的图片
    ''' </summary>
    Private Function GetChangedPicList() As List(Of String)
        ' A path is left out only when some Fly with FlyStart set to True has an identical
        ' ImagePath string. This works because StartFlyImages stores the same path that
        ' LoadPicImages put in the Tag. Once myentries is cleared, every recognised picture is
        ' returned again.
        Return GetAllPicList().Where(Function(p) Not myentries.Exists(Function(f) f.FlyStart AndAlso f.ImagePath = p)).ToList()
    End Function

    ''' <summary>
    ''' 加载图片，大于 200 或小于 30 像素的记入 sb_toolarge 或 sb_toosmall，不返回
    ''' </summary>
    Friend Function LoadPicImages(ByVal paths As List(Of String)) As List(Of Image)
        ' The file is read fully into memory, and ReadAllBytes closes it before the image is
        ' decoded. The Image then depends only on the MemoryStream and not on the file.
        Dim images As List(Of Image) = New List(Of Image)()
        For Each path As String In paths
            Dim img As Image = Image.FromStream(New IO.MemoryStream(IO.File.ReadAllBytes(path)))
            ' The too-large check runs first, so an image that is too wide and too short at once
            ' is listed only as too large. For example, 250×20 goes to sb_toolarge. The bounds
            ' themselves, 200 and 30 pixels, are accepted.
            If img.Width > 200 OrElse img.Height > 200 Then
                sb_toolarge.AppendLine(IO.Path.GetFileName(path))
            ElseIf img.Width < 30 OrElse img.Height < 30 Then
                sb_toosmall.AppendLine(IO.Path.GetFileName(path))
            Else
                ' The path is carried in Tag so that StartFlyImages can record it on the Fly,
                ' where GetChangedPicList later matches it.
                img.Tag = path
                images.Add(img)
            End If
        Next
        Return images
    End Function

    ''' <summary>
    ''' 每张图片在工作区的随机位置以随机速度开始飞行
    ''' </summary>
    Private Sub StartFlyImages(ByVal images As List(Of Image))
        ' Positions are taken inside the primary screen's working area.
        Dim area As Rectangle = Screen.PrimaryScreen.WorkingArea
        For Each img As Image In images
            Dim f As Fly = New Fly(img)
            f.ImagePath = CStr(img.Tag)
            ' Random.Next excludes its upper bound. With Left 0, Right 1920 and a width of 150, x
            ' falls in 0 to 1769. Math.Max keeps the upper bound from dropping below the lower
            ' one, so an image wider than the area gets exactly Left, because Next(a, a) returns
            ' a.
            f.Location = New Point(FlyRandom.Next(area.Left, Math.Max(area.Left, area.Right - img.Width)), FlyRandom.Next(area.Top, Math.Max(area.Top, area.Bottom - img.Height)))
            ' Next(1, 6) gives 1 to 5, and Next(2) * 2 - 1 gives -1 or +1. Each velocity component
            ' is therefore between -5 and 5 and never 0.
            f.Velocity = New Point(FlyRandom.Next(1, 6) * (FlyRandom.Next(2) * 2 - 1), FlyRandom.Next(1, 6) * (FlyRandom.Next(2) * 2 - 1))
            ' FlyStart is set before the entry is added, so the next timer tick steps it right
            ' away and GetChangedPicList treats its path as already flying.
            f.FlyStart = True
            f.Show()
            myentries.Add(f)
            ' Numpic counts the entries added here, and StopAllFly_Click resets it to 0 when it
            ' clears the list.
            Numpic = Numpic + 1
        Next
    End Sub

    ''' <summary>
    ''' The single-stop handler runs first, while myentries still holds every entry. Only then are
    ''' the list, the counter and the shared image store cleared, and both timers switched off so no
    ''' further Tick handler runs against the emptied state.
    ''' </summary>
    Private Sub StopAllFly_Click(ByVal sender As Object, ByVal e As EventArgs) Handles 停止全部ToolStripMenuItem.Click
        停止自己ToolStripMenuItem_Click(sender, e)
        myentries.Clear()
        Numpic = 0
        FlyGlobal.Images.Clear()
        短间隔定时器.Enabled = False
        长间隔定时器.Enabled = False
        停止自己ToolStripMenuItem.Enabled = False
    End Sub

    ''' <summary>
    ''' Each tick moves only the entries whose FlyStart is True. FlyStep must not add to or remove
    ''' from myentries, because a For Each over a List throws if the list changes during the loop.
    ''' </summary>
    Private Sub 短间隔定时器_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles 短间隔定时器.Tick
        For Each f As Fly In myentries
            If f.FlyStart Then f.FlyStep()
        Next
    End Sub

End Class
