' Scrapes song lists from music.163.com pages and downloads the tracks as MP3 files. A worker
' thread started from Button1 reads the address in TextBox1, picks a regex by the kind of page,
' and calls Getmp3 for each song id found. Getmp3 fetches the detail API and the song page through
' GetHTMLInfo and adds a row of title, singer, address and status to ListView1. Downloads share
' the WebClient wc: DownloadFile starts a transfer from furl to fname, wc's events write 进度 and
' 下载完成, and 显示 polls those fields until the transfer ends, while 下载 walks the rows on a worker
' thread and checks 停止下载 between them.
Imports System.Threading
Imports System.Net
Imports System.IO
Imports System.Text.RegularExpressions
Imports System.ComponentModel
Public Class Form1
    ''' <summary>
    ''' Set by Button2 when stopping; 下载 reads it between rows from its own thread.
    ''' </summary>
    Dim 停止下载 As Boolean = False
    ''' <summary>
    ''' Set True only by DownloadFileCompleted and reset to False before each transfer; 显示 waits on
    ''' it.
    ''' </summary>
    Dim 下载完成 As Boolean = False
    ''' <summary>
    ''' furl and fname must both be assigned before DownloadFile runs, since it reads them rather
    ''' than taking arguments.
    ''' </summary>
    Dim furl As String = ""
    Dim fname As String = ""
    Dim 进度 As String = ""
    ''' <summary>
    ''' WithEvents lets the Handles clauses below bind wc's completion and progress events.
    ''' </summary>
    Dim WithEvents wc As WebClient = New WebClient
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        ' Parsing makes several blocking web requests, so it runs off the UI thread; Form1_Load
        ' turns off cross-thread checks so 获取 can update controls directly.
        Dim t As New Thread(AddressOf 获取)
        t.Start()
    End Sub
    Sub 获取()

        Dim url, id As String

        Dim kinds() As String = New String() {"playlist", "song", "discover", "artist", "album"}

        Dim cont, pat As String

        Dim i, n As Integer

        url = TextBox1.Text

        url = url.Replace("#/", "")
        ' InStr returns a 1-based position or 0, so any nonzero result counts as True in the If.
        n = InStr(url, "http://music.163.com", CompareMethod.Binary)
        If n Then
            '开始解析页面
            Button1.Enabled = False
            Button2.Enabled = False
            ToolStripStatusLabel1.Text = "正在获取..."
            StatusStrip1.Refresh()
            ListView1.Items.Clear()
            ' The first kind found in the URL wins; if none matches, the loop runs out and leaves
            ' i at 5. For ".../album?id=1" the first four tests fail and i stops at 4.
            For i = 0 To 4
                If InStr(url, kinds(i), CompareMethod.Binary) Then
                    Exit For
                End If
            Next
            Select Case i

                ' Playlist, artist and album pages list songs as links, so group 1 captures each
                ' song id from the fetched HTML.
                Case 0, 3, 4
                    '解析HTML到MP3地址

                    cont = GetHTMLInfo(url)
                    pat = "<a href=""/song.id=(.+?\d)"" title="".+?"""

                Case 1
                    cont = url
                    ' No page is fetched here; the id is the digits after "id=" in the URL.
                    pat = "song.id=(\d+)"

                Case 2
                    cont = GetHTMLInfo(url)
                    pat = "title="".+?""><a href=""/song.id=(.+?)"">"

                Case 5
                    Button1.Enabled = True
                    ToolStripStatusLabel1.Text = "就绪"
                    MsgBox("地址可能无效哦", MsgBoxStyle.Critical)
                    Exit Sub

            End Select
            Dim reg As New Regex(pat)
            Dim matches As MatchCollection = reg.Matches(cont)
            ' i is reused to hold the match count for the status text shown at the end.
            i = matches.Count
            For Each ma As Match In matches
                id = ma.Groups(1).Value
                Getmp3(id)
                ListView1.Refresh()

            Next
            Button1.Enabled = True
            Button2.Enabled = True
            ToolStripStatusLabel1.Text = "获取完成" & " 共" & i & "项"
            ContextMenuStrip1.Enabled = True
            StatusStrip1.Refresh()
            Beep()
        Else
            MsgBox("网址无效！", MsgBoxStyle.Critical, "提示")
            Exit Sub

        End If

    End Sub

    Private Sub 关于ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 关于ToolStripMenuItem.Click
        MsgBox("网易音乐下载器V1.1 by zalmelix" & vbCrLf & "QQ:123456789", MsgBoxStyle.Information, "关于")
    End Sub

    Private Sub 退出ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 退出ToolStripMenuItem.Click
        Close()
    End Sub
    ''' <summary>
    ''' Sends a GET with a music.163.com Referer and decodes the whole body as UTF-8; both the page
    ''' parsing and the detail API go through here.
    ''' </summary>
    Public Function GetHTMLInfo(ByRef url As String) As String
        Dim requestUri As Uri = New Uri(url)

        Dim request As HttpWebRequest = DirectCast(WebRequest.Create(requestUri), HttpWebRequest)
        request.Method = "GET"
        request.Referer = "http://music.163.com/"
        Dim response As HttpWebResponse = request.GetResponse()
        request.KeepAlive = False
        Dim reader As StreamReader = New StreamReader(response.GetResponseStream(), System.Text.Encoding.GetEncoding("utf-8"))
        Dim htmltxt As String = reader.ReadToEnd()
        response.Close()

        Return htmltxt
    End Function
    Public Sub Getmp3(ByRef id As String)
        Dim pat, url As String
        ' Both placeholders take the id, giving id=N and ids=%5BN%5D, where %5B and %5D are
        ' URL-encoded square brackets.
        url = "http://music.163.com/api/song/detail/?id=xxx&ids=%5Bxxx%5D&csrf_token="
        url = url.Replace("xxx", id)
        Dim js As String = GetHTMLInfo(url)
        Dim html As String

        Dim reg As Regex
        url = "http://music.163.com/song?id=" & id

        html = GetHTMLInfo(url)

        ' Group 1 captures the song title and group 2 the singer's name from the song page.
        pat = ">(.+?)<.em>[^.]+歌手：<span title=""(.+?)"">"

        reg = New Regex(pat)
        Dim matches As MatchCollection = reg.Matches(html)


        Dim n, m As Integer


        For Each ma As Match In matches

            Dim title, singer As String
            title = ma.Groups(1).Value
            ' Slashes become dashes because title and singer later form the file name.
            title = title.Replace("/", "-")
            singer = ma.Groups(2).Value
            singer = singer.Replace("/", "-")

            ' Column order matters: text is title, subitem 1 singer, subitem 2 address, subitem 3
            ' status; the copy and download handlers read subitem 2 by index.
            Dim item As ListViewItem = ListView1.Items.Add(title)
            item.SubItems.Add(singer)

            n = InStr(js, "mp3Url"":""", CompareMethod.Binary)
            If n = 0 Then
                url = ""
                item.SubItems.Add(url)
                item.SubItems.Add("获取失败")
            Else
                m = InStr(js, ".mp3", CompareMethod.Binary)
                url = js.Substring(n + 8, m - n - 5)
                item.SubItems.Add(url)
                item.SubItems.Add("获取成功")
            End If

        Next
    End Sub

    Private Sub 复制地址ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 复制地址ToolStripMenuItem.Click
        Dim a As String
        Dim i As Integer
        i = ListView1.SelectedItems.Count
        a = ""
        If i > 0 Then
            ' Only the first selected row is copied; a row without an address leaves the clipboard
            ' unchanged.
            a = ListView1.SelectedItems(0).SubItems(2).Text

            If a = "" Then
                Exit Sub
            Else
                Clipboard.SetText(a)
                ToolStripStatusLabel1.Text = "选中下载地址已复制到剪贴板"
                StatusStrip1.Refresh()
            End If

        End If
    End Sub

    Private Sub 全部复制ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 全部复制ToolStripMenuItem.Click
        Dim i, t As Integer
        Dim a As String
        i = ListView1.Items.Count
        a = ""
        If i > 0 Then
            For t = 0 To i - 1
                ' Rows without an address still add an empty line, so the output keeps one line
                ' per row.
                a = a + ListView1.Items(t).SubItems(2).Text & vbCrLf
            Next
            Clipboard.SetText(a)
            ToolStripStatusLabel1.Text = "下载地址已全部复制到剪贴板"
            StatusStrip1.Refresh()


        End If
    End Sub

    Private Sub 移除项目ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 移除项目ToolStripMenuItem.Click
        If ListView1.SelectedItems.Count > 0 Then
            ListView1.SelectedItems(0).Remove()
        End If
    End Sub

    Private Sub 全部移除ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 全部移除ToolStripMenuItem.Click
        ListView1.Items.Clear()
        ContextMenuStrip1.Enabled = False
    End Sub

    Private Sub 下载选中ToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles 下载选中ToolStripMenuItem.Click
        Dim t As Thread
        If ListView1.SelectedItems.Count = 0 OrElse ListView1.SelectedItems(0).SubItems(2).Text = "" Then
            Exit Sub
        End If
        下载完成 = False

        furl = ListView1.SelectedItems(0).SubItems(2).Text
        ' The file name is "title-singer.mp3" in the folder shown in TextBox2.
        fname = TextBox2.Text & "\" & 文件名(ListView1.SelectedItems(0).Text & "-" & ListView1.SelectedItems(0).SubItems(1).Text & ".mp3")

        DownloadFile()
        ' The transfer is already running asynchronously; 显示 runs on its own thread so its polling
        ' loop does not block the form.
        t = New Thread(AddressOf 显示)
        t.Start()

    End Sub

    Private Sub DownloadFile()
        wc.DownloadFileAsync(New Uri(furl), fname)
    End Sub

    Private Function 文件名(ByVal name As String) As String
        For Each c As Char In Path.GetInvalidFileNameChars()
            ' Each character the file system rejects becomes '-', so "a?b:c.mp3" becomes
            ' "a-b-c.mp3".
            name = name.Replace(c, "-"c)
        Next
        Return name
    End Function

    Private Sub DownloadFileCompleted(ByVal sender As Object, ByVal e As AsyncCompletedEventArgs) Handles wc.DownloadFileCompleted
        wc.Dispose()
        下载完成 = True

    End Sub

    Private Sub DownloadProgressChanged(ByVal sender As Object, ByVal e As DownloadProgressChangedEventArgs) Handles wc.DownloadProgressChanged
        进度 = e.ProgressPercentage.ToString


    End Sub


    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        Dim folderPath As String
        FolderBrowserDialog1.ShowDialog() '显示文件夹选择窗口
        folderPath = FolderBrowserDialog1.SelectedPath '获得选中的路径
        ' An empty SelectedPath keeps the current folder in TextBox2.
        If folderPath = "" Then
        Else
            TextBox2.Text = folderPath
        End If
    End Sub
    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        CheckForIllegalCrossThreadCalls = False
        TextBox2.Text = My.Computer.FileSystem.SpecialDirectories.Desktop
        ContextMenuStrip1.Enabled = False
    End Sub

    Private Sub 下载()

        Dim i, n As Integer
        i = ListView1.Items.Count
        For n = 0 To i - 1
            ' The stop flag is checked between items and after the last one. fname still names the
            ' file of the last item started, so that partial file is deleted.
            If 停止下载 = True Then


                File.Delete(fname)

                ToolStripStatusLabel1.Text = "下载已停止"
                Exit Sub
            End If


            下载完成 = False
            furl = ListView1.Items(n).SubItems(2).Text
            fname = TextBox2.Text & "\" & 文件名(ListView1.Items(n).Text & "-" & ListView1.Items(n).SubItems(1).Text & ".mp3")
            ' An existing file is skipped rather than overwritten, so a rerun continues where it
            ' stopped. A song with no address is skipped too.
            If furl = "" Or File.Exists(fname) = True Then
            Else

                ' 显示 is called directly here, so this thread blocks until the transfer ends and
                ' rows download one at a time.
                DownloadFile()
                显示()
            End If

        Next
        If 停止下载 = True Then
            File.Delete(fname)
            ToolStripStatusLabel1.Text = "下载已停止"
            Exit Sub
        End If
        ToolStripStatusLabel1.Text = "全部下载完成" & " 共" & i & "项"
        下载完成 = False
        Button1.Enabled = True
        Button2.Text = "全部下载"



    End Sub

    Sub 显示()
        ' The loop polls every 100 ms. 进度 is written by DownloadProgressChanged on WebClient's
        ' event thread.
        Do Until 下载完成

            ' The context menu stays disabled while polling, so its copy and download actions
            ' can't start during a transfer.
            ContextMenuStrip1.Enabled = False
            Thread.Sleep(100)
            ToolStripStatusLabel1.Text = "正在下载..." & 进度 & "%" & "--" & fname
            StatusStrip1.Refresh()

        Loop

        ToolStripStatusLabel1.Text = "下载完成" & "--" & fname
        ContextMenuStrip1.Enabled = True
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Dim t As Thread

        Dim state As String
        Dim i As Integer
        i = ListView1.Items.Count
        If i <= 0 Then
            MsgBox("可下载的项目不存在！", MsgBoxStyle.Critical)
            Exit Sub

        Else
            t = New Thread(AddressOf 下载)

            state = Button2.Text

            ' The button's caption is the state: "全部下载" starts 下载, and "停止下载" stops it. 下载 puts
            ' the caption back to "全部下载" when it finishes.
            Select Case state

                Case "全部下载"
                    停止下载 = False
                    Button1.Enabled = False
                    Button2.Text = "停止下载"
                    t.Start()


                Case "停止下载"
                    t.Abort()
                    停止下载 = True
                    Button1.Enabled = True
                    Button2.Text = "全部下载"
                    ' Cancelling the transfer makes WebClient raise DownloadFileCompleted, which
                    ' sets 下载完成, so the waiting 显示 loop returns and 下载 reaches its stop check.
                    wc.CancelAsync()
                    wc.Dispose()

            End Select

        End If
    End Sub
End Class
