' Downloads a URL to a file on a background thread and resumes with HTTP byte ranges after
' failures. Start first requests a single byte to learn the total size from the Content-Range
' header. If that fails or the size is not positive, it raises OnDownloadComplete with an error
' and stops. The worker thread then requests from DownloadedSize onward, appends to the file, and
' posts progress, completion and retries to the SynchronizationContext captured in the
' constructor. DownloadedSize, file_size and DoCancel are shared between the caller's side and the
' worker, and a cancel deletes the target file.
Imports System.IO
Imports System.Threading
Imports System.Net

Public Class TFileDownloader

    Const BufferSize As Integer = 1024
    Dim TargetFile As FileInfo
    Dim downloadUri As System.Uri
    ''' <summary>
    ''' Bytes written so far. It survives retries, so the next request's range starts where the file
    ''' already ends.
    ''' </summary>
    Dim DownloadedSize As Long = 0
    Dim targetStream As FileStream

    ''' <summary>
    ''' Total taken from Content-Range. The read loop treats the download as done only when
    ''' DownloadedSize equals this exactly.
    ''' </summary>
    Dim file_size As Long = 0
    Dim support_ranges As Boolean = False

    ''' <summary>
    ''' Set by CancelDownload and read by the worker after each chunk and by Retry, so a cancel
    ''' takes effect between reads rather than immediately.
    ''' </summary>
    Dim DoCancel As Boolean = False

    Dim Sync As SynchronizationContext

    Public Delegate Sub OnDownloadCompleteEventHandler(Sender As Object, e As DownloadFinishEvent)
    Public Event OnDownloadComplete As OnDownloadCompleteEventHandler


    Public Delegate Sub OnProgressEventHandler(Sender As Object, BytesDownloaded As Long, TotalBytes As Long)
    Public Event OnProgress As OnProgressEventHandler


    Public Sub New(_url As String, _TargetFile As FileInfo)
        Me.TargetFile = _TargetFile
        Me.downloadUri = New Uri(_url)

        ' The constructor must run on the thread that should receive the posted events. Without a
        ' current context, the plain base context queues posts to the thread pool.
        Sync = SynchronizationContext.Current
        If Sync Is Nothing Then Sync = New SynchronizationContext()
    End Sub

    Public Sub Start()
        ' On failure, CheckURL raises OnDownloadComplete synchronously on the caller's thread and
        ' returns False, so no worker thread starts.
        If CheckURL() Then
            StartDownload()
        End If
    End Sub

    Public Sub CancelDownload()
        Me.DoCancel = True
    End Sub


    ' We can check point to webserverexe. see else for new webserver
    Private Function CheckURL_old() As Boolean
        Try
            Log.Add("Start Download - Check FileSize")
            ' Try to create the request
            Dim req = CType(WebRequest.Create(Me.downloadUri), HttpWebRequest)
            req.Method = "HEAD"
            req.Timeout = 5000

            req.Credentials = CredentialCache.DefaultNetworkCredentials
            req.Proxy = Nothing

            ' Get the response
            Using resp As WebResponse = req.GetResponse()
                For Each _item In resp.Headers.AllKeys
                    If _item.Equals("Accept-Ranges", StringComparison.OrdinalIgnoreCase) Then support_ranges = True
                Next


                Me.file_size = resp.ContentLength
                If Me.file_size <= 0 Then
                    RaiseEvent OnDownloadComplete(Me, New DownloadFinishEvent(True, "File size is zero"))
                    Return False
                End If
            End Using

        Catch ex As Exception
            Log.Add("Error on checkURL: " & ex.Message)
            RaiseEvent OnDownloadComplete(Me, New DownloadFinishEvent(True, ex.Message))
            Return False
        End Try

        Return True
    End Function

    Private Function CheckURL() As Boolean
        Try
            Log.Add("Start Download - Check FileSize via GET")
            ' Try to create the request
            Dim req = CType(WebRequest.Create(Me.downloadUri), HttpWebRequest)
            req.Method = "GET"
            ' Asks for byte 0 only. A server honouring ranges replies with, for example, "bytes
            ' 0-0/12345", whose text after the last slash gives file_size = 12345.
            req.AddRange(0, 0)

            req.Timeout = 5000

            req.Credentials = CredentialCache.DefaultNetworkCredentials
            req.Proxy = Nothing

            ' Get the response
            Using resp As HttpWebResponse = CType(req.GetResponse(), HttpWebResponse)
                For Each _item In resp.Headers.AllKeys
                    If _item.Equals("Accept-Ranges", StringComparison.OrdinalIgnoreCase) Then support_ranges = True
                Next


                Dim contentRange = resp.Headers("Content-Range")
                If Not String.IsNullOrEmpty(contentRange) AndAlso contentRange.Contains("/") Then
                    ' TryParse leaves file_size at 0 when the total is not a number, such as "*".
                    ' A reply without Content-Range also leaves it at 0, and both cases fail the
                    ' check below.
                    Long.TryParse(contentRange.Split("/"c).Last(), Me.file_size)
                End If

                If Me.file_size <= 0 Then
                    RaiseEvent OnDownloadComplete(Me, New DownloadFinishEvent(True, "File size is zero or unknown"))
                    Return False
                End If
            End Using

        Catch ex As Exception
            Log.Add("Error on checkURL: " & ex.Message)
            RaiseEvent OnDownloadComplete(Me, New DownloadFinishEvent(True, ex.Message))
            Return False
        End Try

        Return True
    End Function

    Private Sub StartDownload()
        Dim bgThread As New Thread(AddressOf DownloadFile) With {.IsBackground = True}
        ' The worker receives the captured context as its argument and posts every event and the
        ' retry through it.
        bgThread.Start(Sync)
    End Sub

    ''' <summary>
    ''' Runs on the context thread via Post. DownloadedSize is kept, so the new thread resumes.
    ''' A cancel during the failed attempt or the wait before this ends the download here.
    ''' </summary>
    Private Sub Retry()
        If DoCancel Then Exit Sub
        Log.Add("Retry - after 5sek...")
        Thread.Sleep(100)

        ' Reports the kept progress before the new worker starts, so listeners see the resume
        ' offset.
        RaiseEvent OnProgress(Me, DownloadedSize, file_size)
        StartDownload()
    End Sub

    Private Sub DownloadFile(syncObj As Object)
        Log.Add("Download...")
        Dim syncContext = CType(syncObj, SynchronizationContext)

        Dim response As System.Net.HttpWebResponse = Nothing
        Dim responseStream As Stream = Nothing
        Dim doRetry As Boolean = False
        Dim finished As Boolean = False
        Dim lastUpdate As Double = 0

        Dim sw As New Stopwatch
        sw.Start()
        Try
            Dim req = CType(WebRequest.Create(Me.downloadUri), HttpWebRequest)
            req.Method = "GET"
            req.Credentials = CredentialCache.DefaultNetworkCredentials
            req.Proxy = Nothing
            If Me.DownloadedSize > 0 Then
                Log.Add("Try to restart on: " & Me.DownloadedSize)
            End If
            ' Produces "bytes=N-", meaning from offset N to the end. With N = 0 this is the whole
            ' file.
            req.AddRange(DownloadedSize)
            response = CType(req.GetResponse(), Net.HttpWebResponse)

            responseStream = response.GetResponseStream()
            ' A stalled read throws after five seconds, and the catch turns that into a retry.
            responseStream.ReadTimeout = 5000

            Dim Buffer(BufferSize - 1) As Byte
            Dim Length As Integer = 0

            Me.TargetFile.Refresh()
            ' Appending needs a prior partial file. Otherwise the file starts empty, and a file
            ' left without data by an earlier attempt or run is overwritten.
            If Me.TargetFile.Exists And Me.DownloadedSize > 0 Then
                targetStream = New FileStream(TargetFile.FullName, FileMode.Open, FileAccess.Write)
                ' Appends at the current end of the file. This relies on the file length matching
                ' DownloadedSize from the earlier attempt.
                targetStream.Seek(targetStream.Length, SeekOrigin.Begin)
            Else
                targetStream = New FileStream(TargetFile.FullName, FileMode.Create, FileAccess.Write)
            End If


            Do
                Length = responseStream.Read(Buffer, 0, Buffer.Length)
                targetStream.Write(Buffer, 0, Length)
                Me.DownloadedSize += Length

                ' Limits progress posts to roughly one per second. Post is asynchronous, so the
                ' handler reads the fields when it runs and may see a later count.
                If sw.Elapsed.TotalSeconds - lastUpdate > 1 Then 'update percent every sec
                    syncContext.Post(Sub()
                                         RaiseEvent OnProgress(Me, DownloadedSize, file_size)
                                     End Sub, Nothing)
                    lastUpdate = sw.Elapsed.TotalSeconds
                End If

                ' Example: with file_size 2500, the reads return 1024, 1024 and 452, giving
                ' exactly 2500 and finishing the download.
                If Me.DownloadedSize = Me.file_size Then
                    finished = True
                    Exit Try
                End If

                ' A zero-length read means the stream ended before the expected size was reached,
                ' which is treated as a dropped connection.
                If Length = 0 Then
                    doRetry = True 'didn't finished but no more bytes left
                    Log.Add("Bytes Read = 0..")
                    Exit Try
                End If

            Loop While Not Me.DoCancel

            ' Reached only when the loop ends because DoCancel was set.
            Log.Add("Was Canceled")

        Catch ex As Exception
            ' Every exception, including a failed GetResponse, leads to a retry. Retry then stops
            ' if a cancel arrived meanwhile.
            doRetry = True ' try it again
            Log.Add("Download-Error: " & ex.Message)
        Finally
            'Close Streams
            If responseStream IsNot Nothing Then
                responseStream.Close()
            End If
            If targetStream IsNot Nothing Then
                targetStream.Close()
                targetStream.Dispose()
            End If
            If response IsNot Nothing Then
                response.Close()
                response.Dispose()
            End If
        End Try

        If doRetry Then
            ' The five-second wait happens here on the worker, so the context thread is not
            ' blocked while waiting.
            Thread.Sleep(5000)
            syncContext.Post(Sub()
                                 Retry()
                             End Sub, Nothing)

        End If

        If finished Then
            syncContext.Post(Sub()
                                 RaiseEvent OnDownloadComplete(Me, New DownloadFinishEvent(False, ""))

                             End Sub, Nothing)

        End If

        ' Runs on the worker after the streams are closed, so the partial file can be deleted.
        If DoCancel Then
            Log.Add("Delete file after cancel...")
            Me.TargetFile.Refresh()
            If Me.TargetFile.Exists Then
                Me.TargetFile.Delete()
            End If
        End If

    End Sub

End Class
