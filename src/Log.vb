Imports System.IO

Public Class Log

    Private Shared LogFile As FileInfo

    ''' <summary>
    ''' Points the log at a fixed file name in LogPath, creating the folder and deleting any
    ''' previous log, so each run starts fresh. Call it before Add.
    ''' </summary>
    Public Shared Sub Init(LogPath As String)

        LogFile = New FileInfo(IO.Path.Combine(LogPath, "DepenceInstall.log"))

        If (Not LogFile.Directory.Exists) Then
            LogFile.Directory.Create()
        End If

        If (LogFile.Exists) Then
            LogFile.Delete()
            LogFile.Refresh()
        End If

        Add("Init Install Log")
    End Sub
    ''' <summary>
    ''' Each line is prefixed with a local timestamp; write errors are swallowed so logging cannot
    ''' interrupt the install.
    ''' </summary>
    Public Shared Sub Add(S As String)
        Dim LS As String = String.Format("{0} : {1}", Date.Now.ToString("yyyy-MM-dd HH:mm:ss"), S)

        Try
            IO.File.AppendAllText(LogFile.FullName, LS & Environment.NewLine)
        Catch ex As Exception

        End Try
    End Sub

End Class
