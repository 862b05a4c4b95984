' Tray menu handlers for the picture form: starting the flying pictures, stopping running ones,
' toggling sound, and checking that picture entries have paths. A start validates the entries,
' picks the changed or the full picture list, loads images, shows any text gathered in the two
' message builders, then enables both timers and starts flying. The flags haschangeini and
' changeini_skin decide which list is used and whether running flights are stopped first.
' FlyGlobal.IsLoading stays True while a start is loading.
Option Strict Off
Option Explicit On
Partial Public Class Form1
    Dim strbg As String

    ''' <summary>
    ''' Both builders are cleared only after a load. A start that returns on an empty list leaves
    ''' their text to be shown on a later start.
    ''' </summary>
    Dim sb_toolarge As New Text.StringBuilder, sb_toosmall As New Text.StringBuilder
    Dim haschangeini As Boolean
    ''' <summary>
    ''' haschangeini chooses GetChangedPicList over GetAllPicList. It becomes True after any start
    ''' that gets past the ten-entry check.
    ''' </summary>
    Dim changeini_name As String, changeini_skin As Boolean, changeini_sound As Boolean, changeini_skinnum As Integer

    Private Sub 开始ToolStripMenuItem1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles 开始ToolStripMenuItem1.Click
        If Numpic > 0 Then
            isNormalRun()
        End If
        ' With ten or more entries and no pending skin change, this returns before IsLoading is
        ' set, so nothing loads.
        If Numpic >= 10 And Not changeini_skin Then
            MyMSGbox("" & 10 & "", "")
            Return
        End If
        ' Both exits below reset IsLoading to False.
        FlyGlobal.IsLoading = True
        Dim piclist As List(Of String)
        If haschangeini Then
            piclist = GetChangedPicList()
        Else
            piclist = GetAllPicList()
        End If
        FlyGlobal.IsPaused = False
        If Len(strbg) > 0 Then
            MyMSGbox(strbg & "", AppName)
        End If
        If piclist.Count = 0 Then
            If Not haschangeini Then
                Dim stime As Integer
                ' Each counted case shows its prompt at most three times. A stored count of 0, 1
                ' or 2 shows the prompt and writes 1, 2 or 3; a count of 3 shows nothing. Case 20
                ' is not counted.
                Select Case changeini_skinnum
                    Case 1 To 6
                        stime = BSAPI.ReadIntFromINI("Main", "激活启动" & CStr(changeini_skinnum), 0, iniFileName)
                        If stime < 3 Then
                            MyMSGbox("" & CStr(changeini_skinnum) & "", AppName)
                            stime = stime + 1
                            BSAPI.WriteINI("Main", "激活启动" & CStr(changeini_skinnum), CStr(stime), iniFileName)
                        End If
                    Case 10
                        '从文件读取
                        stime = BSAPI.ReadIntFromINI("Main", "LastStartUp", 0, iniFileName)
                        If stime < 3 Then
                            MyMSGbox("", AppName)
                            stime = stime + 1
                            BSAPI.WriteINI("Main", "LastStartUp", CStr(stime), iniFileName)
                        End If
                    Case 20
                        MyMSGbox("", AppName)
                End Select
            End If
            ' Reset so the next start uses the changed list with no pending skin change.
            changeini_skinnum = 0
            changeini_name = ""
            haschangeini = True
            changeini_skin = False
            FlyGlobal.IsLoading = False
            Return
        End If
        Dim imglist As List(Of Image) = LoadPicImages(piclist)
        If sb_toolarge.Length > 0 Then
            sb_toolarge.AppendLine()
            sb_toolarge.Append("" & 30 & "" & 200 & "" & 30 & "" & 200 & "")
            MyMSGbox(sb_toolarge.ToString(), AppName)
        End If
        If sb_toosmall.Length > 0 Then
            sb_toosmall.Append("")
            sb_toosmall.Append("" & 30 & "" & 200 & "" & 30 & "" & 200 & "")
            MyMSGbox(sb_toosmall.ToString(), AppName)
        End If
        sb_toolarge.Clear()
        sb_toosmall.Clear()
        FlyGlobal.IsLoading = False
        If imglist.Count > 0 Then
            ' A pending skin change first stops every flight; DoEvents and the 200 ms sleep let
            ' that stop be processed before new images start.
            If changeini_skin Then
                StopAllFly_Click(Nothing, Nothing)
                Application.DoEvents()
                Threading.Thread.Sleep(200)
            End If
            短间隔定时器.Enabled = True
            长间隔定时器.Enabled = True
            StartFlyImages(imglist)
            changeini_skin = False
            haschangeini = True
            For i As Integer = 0 To imglist.Count - 1
                ' Clones go into FlyGlobal.Images, so that list keeps its own images, separate
                ' from imglist.
                FlyGlobal.Images.Add(CType(imglist(i).Clone(), Image))
            Next
            停止自己ToolStripMenuItem.Enabled = True
        End If
    End Sub

#Region "停止自己"

    Private Sub 停止自己ToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles 停止自己ToolStripMenuItem.Click
        Dim i As Integer
        ' Assumes myentries holds at least Numpic entries; only running pictures are destroyed.
        For i = 0 To Numpic - 1
            ' Only entries whose flight has started are destroyed.
            If myentries(i).FlyStart Then
                myentries(i).Destroy()
            End If
        Next ' i
    End Sub

#End Region

    Private Sub SoundToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles SoundToolStripMenuItem.Click
        ' The flag, the menu icon and the INI value change together on each click.
        If changeini_sound Then
            SoundToolStripMenuItem.Image = My.Resources.sound_off
            changeini_sound = False
        Else
            SoundToolStripMenuItem.Image = My.Resources.sound_on
            changeini_sound = True
        End If
        BSAPI.WriteINI("Main", "", CStr(IIf(changeini_sound, "", "")), iniFileName)
    End Sub

    ''' <summary>
    ''' Counts entries among the first Numpic whose ImagePath is empty; even one such entry shows a
    ''' message and exits the application.
    ''' </summary>
    Public Sub isNormalRun()
        Dim errnum As Integer = 0
        For i As Integer = 0 To Numpic - 1
            If myentries(i).ImagePath = "" Then
                errnum = errnum + 1
            End If
        Next
        If errnum > 0 Then
            MyMSGbox("", "")
            Application.Exit()
        End If
    End Sub
End Class
