' Stand-in for the music.163.com site, not the real one: the downloader reaches it through the
' http_proxy setting. From catalogue.txt beside it, it serves the list pages (playlist, album,
' artist, discover/toplist), the song pages, the song-detail API and blank song files.
' Start: site.exe PORT
Public Module Site
    Dim catalogue As New Dictionary(Of String, String())

    Sub Main(args As String())
        Start(CInt(args(0)))
        Thread.Sleep(Timeout.Infinite)
    End Sub

    Public Sub Start(port As Integer)
        For Each line In File.ReadAllLines(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "catalogue.txt"))
            If Not line.StartsWith("#") Then catalogue(line.Split("|"c)(0)) = line.Split("|"c)
        Next
        Dim listener As New HttpListener
        listener.Prefixes.Add("http://*:" & port & "/")
        listener.Start()
        Dim t As New Thread(Sub()
                                Do
                                    Dim c = listener.GetContext()
                                    ThreadPool.QueueUserWorkItem(Sub() Answer(c))
                                Loop
                            End Sub)
        t.IsBackground = True
        t.Start()
    End Sub

    Private Sub Answer(c As HttpListenerContext)
        Dim kind = c.Request.Url.Segments.Last().Trim("/"c)
        Dim id = c.Request.QueryString("id")
        If kind.EndsWith(".mp3") Then id = Path.GetFileNameWithoutExtension(kind) : kind = "file"
        Dim body = ""
        Try
            Select Case kind
                Case "playlist", "album", "artist", "toplist"
                    For Each songId In catalogue(kind & " " & id)(1).Split(" "c)
                        Dim title = catalogue("song " & songId)(1)
                        If kind = "toplist" Then
                            body &= "<span title=""" & title & """><a href=""/song?id=" & songId & """><b>" & title & "</b></a></span>" & vbLf
                        Else
                            body &= "<li><a href=""/song?id=" & songId & """ title=""" & title & """>" & title & "</a></li>" & vbLf
                        End If
                    Next
                Case "song"
                    Dim song = catalogue("song " & id)
                    body = "<html><body>" & vbLf & "<em class=""f-ff2"">" & song(1) & "</em>" & vbLf &
                        "<p class=""des s-fc4"">歌手：<span title=""" & song(2) & """>" & song(2) & "</span></p>" & vbLf & "</body></html>"
                Case "detail"
                    Dim song = catalogue("song " & id)
                    body = "{""songs"":[{""id"":" & id & ",""name"":""" & song(1) & """,""artists"":[{""name"":""" & song(2) & """}]"
                    If song(3) <> "0" Then body &= ",""mp3Url"":""http://" & c.Request.Url.Host & "/" & id & ".mp3"""
                    body &= "}],""code"":200}"
                Case "file"
                    Dim size = CInt(catalogue("song " & id)(3))
                    If size = 0 Then Throw New KeyNotFoundException
                    c.Response.ContentLength64 = size
                    ' Each 8192-byte block of zeros is followed by a 100 ms pause, so a file
                    ' arrives at about 80 KB per second (8192 bytes every 0.1 s). This pace is
                    ' fixed by the stub itself, whereas the real site sends actual audio at
                    ' whatever speed the network allows.
                    For sent = 0 To size - 1 Step 8192
                        c.Response.OutputStream.Write(New Byte(8191) {}, 0, Math.Min(8192, size - sent))
                        Thread.Sleep(100)
                    Next
                    c.Response.Close()
                    Return
                Case Else
                    Throw New KeyNotFoundException
            End Select
        Catch ex As KeyNotFoundException
            c.Response.StatusCode = 404
            body = "404"
        Catch ex As Exception
            c.Response.Abort()
            Return
        End Try
        Dim bytes = Text.Encoding.UTF8.GetBytes(body)
        c.Response.ContentType = "text/html; charset=utf-8"
        c.Response.ContentLength64 = bytes.Length
        c.Response.OutputStream.Write(bytes, 0, bytes.Length)
        c.Response.Close()
    End Sub
End Module
