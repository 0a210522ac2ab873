' The jobs of ../shared/JOBS.md, each through Form1 as the program starts it (My.MyApplication).
Public Class FormJobs
    Implements IDisposable
    Dim form As Form1
    ReadOnly app As Thread
    Const playlist = "http://music.163.com/#/playlist?id=36061339"

    ' The stand-in site of stubs/ on a free loopback port, reached as the program reaches it: through the proxy.
    Shared Sub New()
        Dim free As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        free.Start()
        Dim port = CType(free.LocalEndpoint, Net.IPEndPoint).Port
        free.Stop()
        Site.Start(port)
        Net.WebRequest.DefaultWebProxy = New Net.WebProxy("127.0.0.1", port)
    End Sub

    Sub New()
        app = New Thread(Sub() Call New My.MyApplication().Run(New String() {}))
        app.SetApartmentState(ApartmentState.STA)
        app.Start()
        WaitUntil(Function() Application.OpenForms.Count > 0)
        form = Application.OpenForms(0)
        WaitUntil(Function() form.Visible AndAlso form.TextBox2.Text <> "")
    End Sub

    Sub Dispose() Implements IDisposable.Dispose
        If app.IsAlive Then UI(Sub() form.Close())
        app.Join()
    End Sub

    Sub UI(action As Action)
        form.Invoke(action)
    End Sub

    Sub Fetch(link As String, count As Integer)
        UI(Sub() form.TextBox1.Text = link)
        UI(AddressOf form.Button1.PerformClick)
        WaitUntil(Function() form.ToolStripStatusLabel1.Text = "获取完成 共" & count & "项")
    End Sub

    Function Rows() As String()
        Return form.ListView1.Items.Cast(Of ListViewItem).Select(Function(row) String.Join("|", row.SubItems.Cast(Of ListViewItem.ListViewSubItem).Select(Function(cell) cell.Text))).ToArray()
    End Function

    ' Waits for the message box that the program opens, closes it and gives its caption and text.
    Function Message() As String
        WaitUntil(Function() Application.OpenForms.Count > 1)
        Dim box As Form = Application.OpenForms(1)
        Dim text = box.Text & ":" & box.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(box)
        box.Invoke(Sub() box.Close())
        Return text
    End Function

    Shared Sub WaitUntil(condition As Func(Of Boolean))
        Dim limit = Now.AddSeconds(30)
        Do Until condition()
            If Now > limit Then Throw New TimeoutException
            Thread.Sleep(50)
        Loop
    End Sub

    <Fact>
    Sub StartShowsTheMainWindow()
        Assert.Equal("网易音乐下载器 V1.1 by zalmelix", form.Text)
        Assert.Equal(New Drawing.Size(16, 16), form.Icon.Size)
        Assert.Equal(My.Computer.FileSystem.SpecialDirectories.Desktop, form.TextBox2.Text)
        Assert.False(form.Button2.Enabled)
        Assert.False(form.ContextMenuStrip1.Enabled)
    End Sub

    <Fact>
    Sub FetchListsEverySongOfAPlaylist()
        Fetch(playlist, 4)
        Assert.Equal({"晴天|周杰伦|http://music.163.com/3001001.mp3|获取成功",
                      "Yesterday Once More|Carpenters|http://music.163.com/3001002.mp3|获取成功",
                      "无声的歌|无名氏||获取失败",
                      "Under Pressure|Queen-David Bowie|http://music.163.com/3001004.mp3|获取成功"}, Rows())
        Assert.True(form.Button2.Enabled)
        Assert.True(form.ContextMenuStrip1.Enabled)
    End Sub

    <Fact>
    Sub FetchReadsToplistAndSongLinks()
        Fetch("http://music.163.com/#/discover/toplist?id=19723756", 3)
        Assert.Equal({"Under Pressure", "Yesterday Once More", "平凡之路"}, Rows().Select(Function(row) row.Split("|"c)(0)))
        Fetch("http://music.163.com/#/song?id=3001005", 1)
        Assert.Equal({"平凡之路|朴树|http://music.163.com/3001005.mp3|获取成功"}, Rows())
    End Sub

    <Fact>
    Sub FetchRefusesALinkNotOfTheSite()
        UI(Sub() form.TextBox1.Text = "http://example.com/playlist?id=36061339")
        UI(AddressOf form.Button1.PerformClick)
        Assert.Equal("提示:网址无效！", Message())
        Assert.Equal("就绪！", form.ToolStripStatusLabel1.Text)
    End Sub

    <Fact>
    Sub FetchWarnsOfALinkOfNoKnownKind()
        UI(Sub() form.TextBox1.Text = "http://music.163.com/#/user/home?id=1001")
        UI(AddressOf form.Button1.PerformClick)
        Assert.EndsWith(":地址可能无效哦", Message())
        Assert.Equal("就绪", form.ToolStripStatusLabel1.Text)
        Assert.True(form.Button1.Enabled)
    End Sub
End Class
