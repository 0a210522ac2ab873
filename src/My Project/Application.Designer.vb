Namespace My
    Partial Friend Class MyApplication
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.网易音乐下载器.Form1
        End Sub
    End Class
End Namespace
