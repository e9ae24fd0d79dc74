Imports System.IO

''' <summary>
''' Downloads a list of files one after another into a folder with TFileDownloader, and reports
''' the progress over all of them.
''' </summary>
Public Class TDownloadManager

    Public Event OnProgress(Sender As Object, CurrFile As DownloadFileInfo, TotalPercent As Integer)
    Public Event OnError(Sender As Object, aErrorMessage As String)
    Public Event OnDownloadFinished(Sender As Object)

    Public DownloadedFiles As New List(Of FileInfo)
    Public SpeedString As String = ""

    Private Files As List(Of DownloadFileInfo)
    Private TargetDir As DirectoryInfo
    Private CurrentIndex As Integer = 0
    Private CurrentFile As FileInfo
    Private Downloader As TFileDownloader
    Private SpeedWatch As New Stopwatch

    ''' <summary>
    ''' Files are fetched one at a time: each completed file starts the next from OnFileComplete,
    ''' until StartNext runs past the last one and raises OnDownloadFinished.
    ''' </summary>
    Public Sub StartDownload(aFiles As List(Of DownloadFileInfo), aTargetDir As DirectoryInfo)
        Files = aFiles
        TargetDir = aTargetDir
        CurrentIndex = 0
        DownloadedFiles.Clear()
        StartNext()
    End Sub

    Public Sub CancelDownload()
        If Downloader Is Nothing Then Return
        Downloader.CancelDownload()

        ' The downloader deletes the partial file when its thread stops; the program may end right
        ' after this, so wait a little for it.
        Dim Watch = Stopwatch.StartNew()
        CurrentFile.Refresh()
        ' Polls every 50 ms for up to 10 seconds until the partial file is gone.
        Do While CurrentFile.Exists AndAlso Watch.Elapsed.TotalSeconds < 10
            Threading.Thread.Sleep(50)
            CurrentFile.Refresh()
        Loop
    End Sub

    Private Sub StartNext()
        If CurrentIndex >= Files.Count Then
            RaiseEvent OnDownloadFinished(Me)
            Return
        End If

        Dim Link As New Uri(Files(CurrentIndex).Link)
        ' The saved name is the last segment of the link's path, so a link ending in
        ' /App_4.2.0.exe is saved as App_4.2.0.exe in TargetDir.
        CurrentFile = New FileInfo(Path.Combine(TargetDir.FullName, Path.GetFileName(Link.LocalPath)))
        Log.Add("Download " & Link.ToString() & " to " & CurrentFile.FullName)

        Downloader = New TFileDownloader(Link.ToString(), CurrentFile)
        AddHandler Downloader.OnProgress, AddressOf OnFileProgress
        AddHandler Downloader.OnDownloadComplete, AddressOf OnFileComplete
        SpeedWatch.Restart()
        Downloader.Start()
    End Sub

    Private Sub OnFileProgress(Sender As Object, BytesDownloaded As Long, TotalBytes As Long)
        Dim Seconds = SpeedWatch.Elapsed.TotalSeconds
        ' Average speed since this file began: 2,097,152 bytes after 4 s gives 2,097,152 / 4 /
        ' 1024 = 512 KB/s, shown as "512.0 KB/s"; 1024 KB/s and up is shown in MB/s.
        Dim KBPerSecond = If(Seconds > 0, BytesDownloaded / Seconds / 1024, 0)
        SpeedString = If(KBPerSecond < 1024, String.Format("{0:0.0} KB/s", KBPerSecond), String.Format("{0:0.0} MB/s", KBPerSecond / 1024))

        Dim FilePart As Double = If(TotalBytes > 0, BytesDownloaded / TotalBytes, 0)
        ' Finished files count as whole parts: with 2 files, halfway through the second gives (1 +
        ' 0.5) / 2 * 100 = 75. An unknown size (TotalBytes 0) counts the current file as 0.
        RaiseEvent OnProgress(Me, Files(CurrentIndex), CInt((CurrentIndex + FilePart) / Files.Count * 100))
    End Sub

    Private Sub OnFileComplete(Sender As Object, e As DownloadFinishEvent)
        ' A failed file ends the chain: later files are not started and OnDownloadFinished is not
        ' raised.
        If e.IsError Then
            RaiseEvent OnError(Me, e.Message)
            Return
        End If

        DownloadedFiles.Add(CurrentFile)
        CurrentIndex += 1
        StartNext()
    End Sub

End Class
