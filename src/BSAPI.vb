''' <summary>
''' INI 文件的读写
''' </summary>
Public Module BSAPI

    ''' <summary>
    ''' 读取整数，节或键不存在时返回默认值
    ''' </summary>
    Public Function ReadIntFromINI(ByVal Section As String, ByVal Key As String, ByVal DefaultValue As Integer, ByVal FileName As String) As Integer
        If Not IO.File.Exists(FileName) Then Return DefaultValue
        Dim lines As String() = IO.File.ReadAllLines(FileName)
        Dim i As Integer = FindKey(lines, Section, Key)
        If i < 0 Then Return DefaultValue
        Return CInt(Val(lines(i).Substring(lines(i).IndexOf("=") + 1)))
    End Function

    ''' <summary>
    ''' 写入键值，节或键不存在时添加
    ''' </summary>
    Public Sub WriteINI(ByVal Section As String, ByVal Key As String, ByVal Value As String, ByVal FileName As String)
        Dim lines As List(Of String) = New List(Of String)()
        If IO.File.Exists(FileName) Then lines.AddRange(IO.File.ReadAllLines(FileName))
        Dim entry As String = Key & "=" & Value
        Dim i As Integer = FindKey(lines, Section, Key)
        If i >= 0 Then
            lines(i) = entry
        Else
            Dim start As Integer = lines.FindIndex(Function(l) IsSection(l, Section))
            If start < 0 Then
                lines.Add("[" & Section & "]")
                lines.Add(entry)
            Else
                ' 插入到该节最后
                Dim last As Integer = start + 1
                Do While last < lines.Count AndAlso Not lines(last).Trim().StartsWith("[")
                    last = last + 1
                Loop
                lines.Insert(last, entry)
            End If
        End If
        IO.File.WriteAllLines(FileName, lines)
    End Sub

    Private Function IsSection(ByVal Line As String, ByVal Section As String) As Boolean
        Return String.Equals(Line.Trim(), "[" & Section & "]", StringComparison.OrdinalIgnoreCase)
    End Function

    ' 返回键所在的行号，没有时返回 -1
    Private Function FindKey(ByVal Lines As IList(Of String), ByVal Section As String, ByVal Key As String) As Integer
        Dim inSection As Boolean = False
        For i As Integer = 0 To Lines.Count - 1
            Dim l As String = Lines(i).Trim()
            If l.StartsWith("[") Then
                inSection = IsSection(l, Section)
            ElseIf inSection AndAlso l.Contains("=") AndAlso String.Equals(l.Substring(0, l.IndexOf("=")).Trim(), Key, StringComparison.OrdinalIgnoreCase) Then
                Return i
            End If
        Next
        Return -1
    End Function

End Module
