' The jobs of ../shared/JOBS.md, each through Form1 as the program starts it (My.MyApplication).
Public Class FormJobs
    Implements IDisposable
    Dim form As Form1
    ReadOnly app As Thread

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
End Class
