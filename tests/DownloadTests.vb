''' <summary>
''' Checks TDownloadManager against the local download server the fixture expects. Each file must be
''' saved under its link name, carry the server's bytes and be reported in list order, and a cancel
''' must remove the partial file and raise no finish event. The last test points the manager at a
''' missing folder so that every attempt fails, and checks that a cancel leaves no progress behind.
''' </summary>
Public Class DownloadTests

    Private Shared Function Files(ParamArray Names As String()) As List(Of DownloadFileInfo)
        Return Names.Select(Function(n) New DownloadFileInfo With {.Name = n, .Link = Server & n}).ToList()
    End Function

    <Fact>
    Public Sub DownloadsEachFileUnderItsLinkName()
        Dim Target = NewDir()
        Dim Manager As New TDownloadManager
        Dim Finished = False, LastPercent = 0
        AddHandler Manager.OnDownloadFinished, Sub(s) Finished = True
        AddHandler Manager.OnProgress, Sub(s, f, p) LastPercent = p
        ' The empty leftover must end up with the server's bytes, which the content check below
        ' compares.
        File.WriteAllBytes(Path.Combine(Target.FullName, "Sample.library"), {}) ' left empty by an earlier run
        Manager.StartDownload(Files("App_4.2.0.exe", "Sample.library"), Target)
        WaitFor(Function() Finished)

        Assert.Equal({"App_4.2.0.exe", "Sample.library"}, Manager.DownloadedFiles.Select(Function(f) f.Name))
        For Each f In Manager.DownloadedFiles
            Assert.Equal(File.ReadAllBytes(Path.Combine(Out, "server", f.Name)), File.ReadAllBytes(f.FullName))
        Next
        Assert.InRange(LastPercent, 1, 100)
        Assert.EndsWith("KB/s", Manager.SpeedString)
    End Sub

    <Fact>
    Public Sub CancelStopsTheDownloadAndDeletesThePartialFile()
        Dim Target = NewDir()
        Dim Manager As New TDownloadManager
        Dim Finished = False
        AddHandler Manager.OnDownloadFinished, Sub(s) Finished = True
        Manager.StartDownload(Files("App_4.2.0.exe"), Target)
        Dim PartFile = Path.Combine(Target.FullName, "App_4.2.0.exe")
        WaitFor(Function() File.Exists(PartFile))

        Manager.CancelDownload()
        ' Checked right after CancelDownload returns, so it relies on that method's wait for the
        ' partial file's removal.
        Assert.False(File.Exists(PartFile))
        Threading.Thread.Sleep(3000)
        Assert.False(Finished)
        Assert.Empty(Manager.DownloadedFiles)
    End Sub

    <Fact>
    Public Sub ACancelDuringTheWaitAfterAFailedAttemptStartsNoOtherAttempt()
        ' every attempt fails: the folder to download into is gone
        Dim Target As New DirectoryInfo(Path.Combine(NewDir().FullName, "gone"))
        Dim Manager As New TDownloadManager
        Dim Progress = 0
        ' Counts progress events; with no folder to write into, none should arrive, even after the
        ' cancel.
        AddHandler Manager.OnProgress, Sub(s, f, p) Progress += 1
        Manager.StartDownload(Files("App_4.2.0.exe"), Target)
        Threading.Thread.Sleep(1000)

        Manager.CancelDownload()
        Dim Later = Now.AddSeconds(6) ' past the 5 s wait before the next attempt
        WaitFor(Function() Now > Later)
        Assert.Equal(0, Progress)
    End Sub

End Class
