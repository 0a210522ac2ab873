' The program's jobs, each through Form1 as the program starts it (My.MyApplication), against
' the stand-in site of stubs/. As a user would, they take the jobs in turn in one run of the program, in the
' order written: Mono's WindowsFormsSynchronizationContext stays with the first UI thread of a process.
<TestCaseOrderer("网易音乐下载器.InOrder", "tests")>
Public Class FormJobs
    Implements IDisposable
    ''' <summary>
    ''' The program runs on its own thread, as it would from the program's start, with no
    ''' command-line arguments; the field is shared so that the last test can join it after 退出.
    ''' </summary>
    Shared ReadOnly app As New Thread(Sub() Call New My.MyApplication().Run(New String() {}))
    ''' <summary>
    ''' xUnit builds a new FormJobs for each test, but there is only one program run, so the main
    ''' window found in the shared constructor is kept here for every test.
    ''' </summary>
    Shared ReadOnly form As Form1
    ''' <summary>
    ''' Each test instance gets its own new empty folder under the temp path, created as the field
    ''' is set; Dispose deletes it with all its files.
    ''' </summary>
    ReadOnly folder As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName
    ''' <summary>
    ''' The playlist the tests expect to list four songs, the third of them with no address.
    ''' </summary>
    Const playlist = "http://music.163.com/#/playlist?id=36061339"

    ' The stand-in on a free loopback port, reached as the program reaches the site: through the proxy.
    Shared Sub New()
        Dim free As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        free.Start()
        Dim port = CType(free.LocalEndpoint, Net.IPEndPoint).Port
        free.Stop()
        Site.Start(port)
        Net.WebRequest.DefaultWebProxy = New Net.WebProxy("127.0.0.1", port)
        ' The apartment state must be set before Start; the clipboard and the folder dialog need
        ' an STA thread.
        app.SetApartmentState(ApartmentState.STA)
        app.Start()
        WaitUntil(Function() Application.OpenForms.Count > 0)
        form = Application.OpenForms(0)
        ' The program fills TextBox2 while its window loads, so the tests start only once that
        ' load has run.
        WaitUntil(Function() form.IsHandleCreated AndAlso form.Visible AndAlso form.TextBox2.Text <> "")
    End Sub

    Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(folder, True)
    End Sub

    Sub UI(action As Action)
        ' Invoke runs the action on the program's UI thread and returns only when it has finished.
        form.Invoke(action)
    End Sub

    ' Clears the status first, so that an earlier 获取's status is not taken for this one's.
    Sub Fetch(link As String, count As Integer)
        UI(Sub()
               form.TextBox1.Text = link
               form.ToolStripStatusLabel1.Text = ""
           End Sub)
        ' The click returns once its handler has run, while the fetch itself goes on in the
        ' background. Fetch(playlist, 4) therefore waits for the status 获取完成 共4项.
        UI(AddressOf form.Button1.PerformClick)
        WaitForStatus("获取完成 共" & count & "项")
    End Sub

    Function Rows() As String()
        ' Each row reads title|artist|address|state with its cells joined by "|", so a song with
        ' no address shows as "||" between artist and state.
        Return form.ListView1.Items.Cast(Of ListViewItem).Select(Function(row) String.Join("|", row.SubItems.Cast(Of ListViewItem.ListViewSubItem).Select(Function(cell) cell.Text))).ToArray()
    End Function

    Sub SelectRow(index As Integer)
        UI(Sub()
               ' Clearing first leaves exactly one row selected, whatever an earlier step
               ' selected.
               form.ListView1.SelectedItems.Clear()
               form.ListView1.Items(index).Selected = True
           End Sub)
    End Sub

    Function Clipboard() As String
        Dim text = ""
        ' The clipboard is read on the STA UI thread; the captured variable carries the text back.
        UI(Sub() text = Windows.Forms.Clipboard.GetText())
        Return text
    End Function

    ' Clicks what opens a message box, closes the box once it shows and gives its caption and text.
    Function Message(click As Action) As String
        ' BeginInvoke because the click's handler stays blocked on the modal box until it closes,
        ' so Invoke would never return to this thread.
        Dim clicked = form.BeginInvoke(click)
        WaitUntil(Function() Application.OpenForms.Count > 1)
        Dim box As Form = Application.OpenForms(1)
        ' The box's type keeps its message in the non-public field msgbox_text, read here by
        ' reflection. The result is "caption:message", as in "提示:网址无效！".
        Dim text = box.Text & ":" & box.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(box)
        box.Invoke(Sub() box.Close())
        ' EndInvoke comes only after the box is gone, and then returns once the click handler has
        ' finished.
        WaitUntil(Function() Application.OpenForms.Count = 1)
        form.EndInvoke(clicked)
        Return text
    End Function

    ' Clicks 选择 and presses a button of the folder dialog that it opens.
    Sub Choose(button As String)
        Dim clicked = form.BeginInvoke(New Action(AddressOf form.Button3.PerformClick))
        WaitUntil(Function() Application.OpenForms.Count > 1)
        Dim dialog As Form = Application.OpenForms(1)
        ' The dialog's button is found by its text, "OK" or "Cancel", and pressed on the dialog's
        ' own thread.
        dialog.Invoke(Sub() dialog.Controls.OfType(Of Button).First(Function(b) b.Text = button).PerformClick())
        form.EndInvoke(clicked)
    End Sub

    ' The program's worker threads go on a few statements after the status; they end before the next step.
    Sub WaitForStatus(status As String)
        WaitUntil(Function() form.ToolStripStatusLabel1.Text = status)
        Thread.Sleep(300)
    End Sub

    Shared Sub WaitUntil(condition As Func(Of Boolean))
        ' The condition is polled every 50 ms. If it is still false after 30 seconds, a
        ' TimeoutException fails the test.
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
        ' 全部下载 and the list's menu stay disabled until a fetch has put rows in the list.
        Assert.False(form.Button2.Enabled)
        Assert.False(form.ContextMenuStrip1.Enabled)
    End Sub

    <Fact>
    Sub FetchListsEverySongOfAPlaylist()
        Fetch(playlist, 4)
        ' 无声的歌 comes back with an empty address and 获取失败, yet it still counts among the 4 items of
        ' the status.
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
        ' A song link replaces the toplist's three rows with its single row, so each fetch starts
        ' from an empty list.
        Fetch("http://music.163.com/#/song?id=3001005", 1)
        Assert.Equal({"平凡之路|朴树|http://music.163.com/3001005.mp3|获取成功"}, Rows())
    End Sub

    <Fact>
    Sub FetchWarnsOfLinksItCannotRead()
        UI(Sub() form.TextBox1.Text = "http://example.com/playlist?id=36061339")
        Assert.Equal("提示:网址无效！", Message(AddressOf form.Button1.PerformClick))
        UI(Sub() form.TextBox1.Text = "http://music.163.com/#/user/home?id=1001")
        ' Only the message text is checked here, not its caption. Afterwards the status is 就绪
        ' again and 获取 can be pressed again.
        Assert.EndsWith(":地址可能无效哦", Message(AddressOf form.Button1.PerformClick))
        Assert.Equal("就绪", form.ToolStripStatusLabel1.Text)
        Assert.True(form.Button1.Enabled)
    End Sub

    <Fact>
    Sub CopySelectedCopiesTheRowsAddress()
        Fetch(playlist, 4)
        UI(Sub() Windows.Forms.Clipboard.SetText("before"))
        ' Row 2 has no address, so copying it leaves the clipboard and the status as they were.
        SelectRow(2)
        UI(AddressOf form.复制地址ToolStripMenuItem.PerformClick)
        Assert.Equal("before", Clipboard())
        Assert.Equal("获取完成 共4项", form.ToolStripStatusLabel1.Text)
        SelectRow(1)
        UI(AddressOf form.复制地址ToolStripMenuItem.PerformClick)
        Assert.Equal("http://music.163.com/3001002.mp3", Clipboard())
        Assert.Equal("选中下载地址已复制到剪贴板", form.ToolStripStatusLabel1.Text)
        ' With nothing selected, copying changes nothing, and the clipboard keeps the last
        ' address.
        UI(AddressOf form.ListView1.SelectedItems.Clear)
        UI(AddressOf form.复制地址ToolStripMenuItem.PerformClick)
        Assert.Equal("http://music.163.com/3001002.mp3", Clipboard())
    End Sub

    <Fact>
    Sub CopyAllCopiesEveryAddress()
        Fetch(playlist, 4)
        UI(AddressOf form.全部复制ToolStripMenuItem.PerformClick)
        ' Every address is followed by CRLF, including the empty one of 无声的歌, which gives the
        ' doubled CRLF.
        Assert.Equal("http://music.163.com/3001001.mp3" & vbCrLf & "http://music.163.com/3001002.mp3" & vbCrLf & vbCrLf &
                     "http://music.163.com/3001004.mp3" & vbCrLf, Clipboard())
        Assert.Equal("下载地址已全部复制到剪贴板", form.ToolStripStatusLabel1.Text)
    End Sub

    <Fact>
    Sub RemoveTakesTheSelectedRow()
        Fetch(playlist, 4)
        SelectRow(1)
        ' Row 1, Yesterday Once More, goes. Clearing the selection afterwards makes the second
        ' removal take nothing.
        UI(AddressOf form.移除项目ToolStripMenuItem.PerformClick)
        Assert.Equal({"晴天", "无声的歌", "Under Pressure"}, Rows().Select(Function(row) row.Split("|"c)(0)))
        UI(AddressOf form.ListView1.SelectedItems.Clear)
        UI(AddressOf form.移除项目ToolStripMenuItem.PerformClick)
        Assert.Equal(3, Rows().Length)
    End Sub

    <Fact>
    Sub RemoveAllEmptiesTheList()
        Fetch(playlist, 4)
        UI(AddressOf form.全部移除ToolStripMenuItem.PerformClick)
        Assert.Empty(Rows())
        Assert.False(form.ContextMenuStrip1.Enabled)
    End Sub

    <Fact>
    Sub DownloadSelectedSavesTheSong()
        ' This link has no "#/" and is still read.
        Fetch("http://music.163.com/song?id=3001004", 1)
        UI(Sub() form.TextBox2.Text = folder)
        SelectRow(0)
        UI(AddressOf form.下载选中ToolStripMenuItem.PerformClick)
        Dim file = folder & "\Under Pressure-Queen-David Bowie.mp3"
        WaitForStatus("下载完成--" & file)
        Assert.Equal(New Byte(249999) {}, IO.File.ReadAllBytes(Path.Combine(folder, "Under Pressure-Queen-David Bowie.mp3")))
        ' Nothing selected, then a song with no address: nothing to download
        Fetch("http://music.163.com/song?id=3001003", 1)
        UI(AddressOf form.下载选中ToolStripMenuItem.PerformClick)
        SelectRow(0)
        UI(AddressOf form.下载选中ToolStripMenuItem.PerformClick)
        ' An unchanged fetch status shows that neither click started a download: the first had no
        ' row selected, the second selected a song with no address.
        Assert.Equal("获取完成 共1项", form.ToolStripStatusLabel1.Text)
    End Sub

    <Fact>
    Sub ChooseSetsTheSaveFolder()
        Dim desktop = form.TextBox2.Text
        Choose("Cancel")
        Assert.Equal(desktop, form.TextBox2.Text)
        ' The preset path is what OK hands back; Cancel left the Desktop folder in place.
        UI(Sub() form.FolderBrowserDialog1.SelectedPath = folder)
        Choose("OK")
        Assert.Equal(folder, form.TextBox2.Text)
    End Sub

    <Fact>
    Sub DownloadAllSavesEverySongAndSkipsSavedOnes()
        Fetch("http://music.163.com/album?id=2001001", 2)
        ' The file written here has the name the download would use, so 晴天 is skipped and keeps
        ' this text.
        IO.File.WriteAllText(Path.Combine(folder, "晴天-周杰伦.mp3"), "saved before")
        UI(Sub() form.TextBox2.Text = folder)
        UI(AddressOf form.Button2.PerformClick)
        Assert.Equal("停止下载", form.Button2.Text)
        WaitForStatus("全部下载完成 共2项")
        Assert.Equal("saved before", IO.File.ReadAllText(Path.Combine(folder, "晴天-周杰伦.mp3")))
        Assert.Equal(150000, New FileInfo(Path.Combine(folder, "平凡之路-朴树.mp3")).Length)
        Assert.Equal("全部下载", form.Button2.Text)
        Fetch("http://music.163.com/song?id=3001003", 1)
        UI(AddressOf form.Button2.PerformClick)
        WaitForStatus("全部下载完成 共1项")
        ' The song with no address is counted in 共1项 but saves no file, so the folder still holds
        ' the two earlier ones.
        Assert.Equal(2, Directory.GetFiles(folder).Length)
        UI(AddressOf form.全部移除ToolStripMenuItem.PerformClick)
        ' With the list empty, 全部下载 only shows a message.
        Assert.EndsWith(":可下载的项目不存在！", Message(AddressOf form.Button2.PerformClick))
    End Sub

    <Fact>
    Sub StopDownloadCancelsAndDeletesThePartialFile()
        Fetch("http://music.163.com/album?id=2001001", 2)
        UI(Sub() form.TextBox2.Text = folder)
        UI(AddressOf form.Button2.PerformClick)
        ' Stopping is pressed only once the first song's file exists, so there is a partial file
        ' to delete.
        WaitUntil(Function() form.ToolStripStatusLabel1.Text.StartsWith("正在下载...") AndAlso IO.File.Exists(Path.Combine(folder, "晴天-周杰伦.mp3")))
        UI(AddressOf form.Button2.PerformClick)
        WaitForStatus("下载已停止")
        Assert.Empty(Directory.GetFiles(folder))
        Assert.Equal("全部下载", form.Button2.Text)
        Assert.True(form.Button1.Enabled)
        ' Stopped at the last song, 平凡之路, as 晴天 is there already
        IO.File.WriteAllText(Path.Combine(folder, "晴天-周杰伦.mp3"), "saved before")
        UI(AddressOf form.Button2.PerformClick)
        WaitUntil(Function() form.ToolStripStatusLabel1.Text.StartsWith("正在下载...") AndAlso IO.File.Exists(Path.Combine(folder, "平凡之路-朴树.mp3")))
        UI(AddressOf form.Button2.PerformClick)
        WaitForStatus("下载已停止")
        ' Only the partial 平凡之路 file is deleted; the 晴天 file written before the run stays.
        Assert.Equal({Path.Combine(folder, "晴天-周杰伦.mp3")}, Directory.GetFiles(folder))
    End Sub

    <Fact>
    Sub AboutShowsTheAboutBox()
        Assert.StartsWith("关于:网易音乐下载器V1.1", Message(AddressOf form.关于ToolStripMenuItem.PerformClick))
    End Sub

    <Fact>
    Sub ExitClosesTheProgram()
        ' Closing ends the program's message loop and with it the app thread. This test comes last
        ' in the written order, since later tests would find no window.
        UI(AddressOf form.退出ToolStripMenuItem.PerformClick)
        Assert.True(app.Join(10000))
    End Sub
End Class

' Orders the tests of a class as they are written.
Public Class InOrder
    Implements Xunit.Sdk.ITestCaseOrderer

    Function OrderTestCases(Of TTestCase As Xunit.Abstractions.ITestCase)(testCases As IEnumerable(Of TTestCase)) As IEnumerable(Of TTestCase) Implements Xunit.Sdk.ITestCaseOrderer.OrderTestCases
        ' The cast reaches the runtime MethodInfo, whose metadata token follows the order in which
        ' the methods are declared in the class. A test case whose method is not a
        ' ReflectionMethodInfo makes CType throw.
        Return testCases.OrderBy(Function(c) CType(c.TestMethod.Method, Xunit.Sdk.ReflectionMethodInfo).MethodInfo.MetadataToken)
    End Function
End Class
