Imports System.Reflection

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The tray jobs, clicked on a loaded Form1 whose pic folder each test fills.
''' </summary>
Public Class FormTests
    Implements IDisposable

    Private ReadOnly PicDir As String = IO.Path.Combine(Application.StartupPath, "pic")
    Private ReadOnly form As Form1

    Public Sub New()
        If IO.Directory.Exists(PicDir) Then IO.Directory.Delete(PicDir, True)
        form = New Form1()
        form.Show()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
            f.Dispose()
        Next
    End Sub

    Private Function MakePic(ByVal name As String, ByVal width As Integer, ByVal height As Integer) As String
        Dim path As String = IO.Path.Combine(PicDir, name)
        Using bmp As New Bitmap(width, height)
            bmp.Save(path, Imaging.ImageFormat.Png)
        End Using
        Return path
    End Function

    Private Function Field(Of T)(ByVal name As String) As T
        Return CType(GetType(Form1).GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(form), T)
    End Function

    Private ReadOnly Property Flying As List(Of Fly)
        Get
            Return Field(Of List(Of Fly))("myentries")
        End Get
    End Property

    ' Clicks the item while a timer closes each message box it opens; returns how many were closed.
    Private Function ClickClosingDialogs(ByVal item As ToolStripItem) As Integer
        Dim closed As Integer = 0
        Using t As New Timer With {.Interval = 100}
            AddHandler t.Tick, Sub()
                                   For Each d As Form In Application.OpenForms.Cast(Of Form)().Where(Function(x) x.Modal).ToList()
                                       d.Close()
                                       closed += 1
                                   Next
                               End Sub
            t.Start()
            item.PerformClick()
        End Using
        Return closed
    End Function

    <Fact>
    Public Sub Start_FliesEachPicture_AndASecondStartOnlyThoseAddedSince()
        Dim a As String = MakePic("a.png", 40, 50)
        Dim b As String = MakePic("b.png", 60, 60)
        form.开始ToolStripMenuItem1.PerformClick()
        Assert.Equal({a, b}, Flying.Select(Function(f) f.ImagePath))
        Assert.All(Flying, Sub(f) Assert.True(f.FlyStart AndAlso f.Visible))
        Assert.True(form.停止自己ToolStripMenuItem.Enabled)

        Dim c As String = MakePic("c.png", 70, 70)
        form.开始ToolStripMenuItem1.PerformClick()
        Assert.Equal({a, b, c}, Flying.Select(Function(f) f.ImagePath))
        Assert.Equal(3, form.Numpic)
    End Sub

    <Fact>
    Public Sub Stop_StopsEveryFlyingPicture()
        MakePic("a.png", 40, 50)
        MakePic("b.png", 60, 60)
        form.开始ToolStripMenuItem1.PerformClick()
        form.停止自己ToolStripMenuItem.PerformClick()
        Assert.Equal(2, Flying.Count)
        Assert.All(Flying, Sub(f) Assert.False(f.FlyStart OrElse f.Visible))
    End Sub

    <Fact>
    Public Sub StopAll_EmptiesTheListAndNumpic()
        MakePic("a.png", 40, 50)
        form.开始ToolStripMenuItem1.PerformClick()
        Dim fly As Fly = Flying(0)
        form.停止全部ToolStripMenuItem.PerformClick()
        Assert.Empty(Flying)
        Assert.Equal(0, form.Numpic)
        Assert.False(fly.Visible)
        Assert.False(form.停止自己ToolStripMenuItem.Enabled)
    End Sub

    <Fact>
    Public Sub Sound_SwapsTheItemImage_AndWritesTheIniFile()
        Dim ini As String = Field(Of String)("iniFileName")
        If IO.File.Exists(ini) Then IO.File.Delete(ini)
        Dim before As Image = form.SoundToolStripMenuItem.Image
        form.SoundToolStripMenuItem.PerformClick()
        Dim soundOn As Image = form.SoundToolStripMenuItem.Image
        Assert.NotSame(before, soundOn)
        Assert.Contains("[Main]", IO.File.ReadAllText(ini))
        form.SoundToolStripMenuItem.PerformClick()
        Assert.NotSame(soundOn, form.SoundToolStripMenuItem.Image)
    End Sub

    <Fact>
    Public Sub ATickOfTheShortTimer_MovesAFlyingPicture()
        MakePic("a.png", 40, 50)
        form.开始ToolStripMenuItem1.PerformClick()
        Dim start As Point = Flying(0).Location
        Dim deadline As Date = Now.AddSeconds(3)
        Do While Flying(0).Location = start AndAlso Now < deadline
            Application.DoEvents()
        Loop
        Assert.NotEqual(start, Flying(0).Location)
    End Sub

    <Fact>
    Public Sub GetImageFileForm_TellsHeadersApart()
        Dim headers As New Dictionary(Of ImageForm, Byte()) From {
            {ImageForm.PNG, {137, 80, 78, 71, 13, 10}},
            {ImageForm.JPEG, {255, 216, 255, 224, 0, 16}},
            {ImageForm.BMP, {66, 77, 0, 0, 0, 0}},
            {ImageForm.GIF89, System.Text.Encoding.ASCII.GetBytes("GIF89a")},
            {ImageForm.GIF87, System.Text.Encoding.ASCII.GetBytes("GIF87a")}}
        For Each h In headers
            Dim path As String = IO.Path.Combine(PicDir, h.Key.ToString())
            IO.File.WriteAllBytes(path, h.Value)
            Assert.Equal(h.Key, form.GetImageFileForm(path))
        Next
        Assert.Equal(-1, CInt(form.GetImageFileForm(IO.Path.Combine(PicDir, "missing.png"))))
    End Sub

    <Fact>
    Public Sub LoadPicImages_KeepsOnly30To200Pixels()
        Dim fits As String = MakePic("fits.png", 30, 200)
        MakePic("wide.png", 201, 50)
        MakePic("short.png", 50, 29)
        Dim images As List(Of Image) = form.LoadPicImages(IO.Directory.GetFiles(PicDir).ToList())
        Assert.Equal({fits}, images.Select(Function(i) CStr(i.Tag)))
        Assert.Equal("wide.png", Field(Of System.Text.StringBuilder)("sb_toolarge").ToString().Trim())
        Assert.Equal("short.png", Field(Of System.Text.StringBuilder)("sb_toosmall").ToString().Trim())
    End Sub

    <Fact>
    Public Sub Start_RefusesOnce10PicturesExist()
        For i As Integer = 1 To 10
            MakePic("p" & i & ".png", 40, 40)
        Next
        form.开始ToolStripMenuItem1.PerformClick()
        Assert.Equal(10, form.Numpic)
        MakePic("p11.png", 40, 40)
        Assert.Equal(1, ClickClosingDialogs(form.开始ToolStripMenuItem1))
        Assert.Equal(10, form.Numpic)
        Assert.Equal(10, Flying.Count)
    End Sub

End Class
