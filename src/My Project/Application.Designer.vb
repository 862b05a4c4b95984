Namespace My

    ' 应用程序启动：Form1 为主窗体
    Partial Friend Class MyApplication

        <Global.System.Diagnostics.DebuggerStepThroughAttribute()>
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.minifly.Form1
        End Sub
    End Class
End Namespace
