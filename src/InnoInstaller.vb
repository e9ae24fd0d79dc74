' Launches a setup program as a separate silent process and reports its progress and outcome.
' InstallSetup must be called first because it sets SetupFile, which UpdateProgress and
' OnExitProcess use to find progress.txt in the setup's folder. UpdateProgress reads that file
' into Progress, ActionText and SubActionText. When the process exits, the handler deletes the
' file, records a restart need or an error on ThisInstaller.CurrentTask, and raises OnFinished.
Imports System.IO

Public Class InnoInstaller

    Private Timer As Windows.Forms.Timer = Nothing
    Public Property Progress As Single = 0
    Public Property ActionText As String = "Installing..."
    Public Property SubActionText As String = ""

#Region "Events"

    Public Event OnFinished(ByVal Sender As Object, ByVal e As EventArgs)
    Private SetupFile As FileInfo

    Public Function InstallSetup(ByVal Filename As FileInfo) As Boolean

        SetupFile = Filename
        SubActionText = "Install Component..."
        Dim LogFile As String = Path.Combine(Windows.Forms.Application.StartupPath, "LogFile_" & Filename.Name & ".log")
        If Filename.Exists Then
            UpdateProgress()
            P = New Process()
            P.StartInfo.FileName = Filename.FullName
            ' With /RESTARTEXITCODE=20001, the setup reports a required restart through exit code
            ' 20001, which OnExitProcess checks.
            P.StartInfo.Arguments = "/VERYSILENT /NORESTART /RESTARTEXITCODE=20001   /LOG=""" & LogFile & """"

            ' Without this, Exited is never raised, so OnFinished would never fire.
            P.EnableRaisingEvents = True
            AddHandler P.Exited, AddressOf OnExitProcess

            P.Start()
            ' True only means the process started; the outcome arrives later through OnFinished.
            Return True
        Else
            Return False
        End If

    End Function

    Public AbortInstallation As Boolean = False

    Private Sub OnExitProcess(ByVal sender As Object, ByVal e As EventArgs)

        Dim fp As New FileInfo(Path.Combine(SetupFile.Directory.FullName, "progress.txt"))
        If fp.Exists Then
            fp.Delete()
            fp.Refresh()
        End If

        ' Zero leaves the task unchanged; any other nonzero code sets the error message and
        ' AbortInstallation.
        If P.ExitCode = 20001 Then
            ThisInstaller.CurrentTask.NeedRestart = True
        ElseIf P.ExitCode <> 0 Then 'ERROR-MESSAGE
            ThisInstaller.CurrentTask.ErrorMessage = "The Installation could not be finalized. Setup Error-Code: " & P.ExitCode
            AbortInstallation = True
        End If
        P.Dispose()

        RaiseEvent OnFinished(sender, e)
    End Sub

#End Region


#Region "Progress"
    Private P As Process
    Public Sub UpdateProgress()

        Dim ProgressFilePath As String = Path.Combine(SetupFile.Directory.FullName, "progress.txt")

        Dim pFile As FileStream
        ' If the file is missing, an empty one is created, so the read returns nothing and the
        ' current values stay.
        If New FileInfo(ProgressFilePath).Exists Then
            pFile = New FileStream(ProgressFilePath, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
        Else
            pFile = New FileStream(ProgressFilePath, FileMode.OpenOrCreate, FileAccess.ReadWrite, FileShare.ReadWrite)
        End If

        Try
            Dim Content As String = New StreamReader(pFile).ReadToEnd
            Content = Content.Replace(vbNullChar, "")
            ' Expects "max;current;action;subaction#". For example, "200;50;Copying;a.dll#" sets
            ' Progress to 25.
            If Content.Length > 1 AndAlso Content.IndexOf("#") >= 0 Then
                Content = Content.Substring(0, Content.IndexOf("#"))
                Dim data As String() = Content.Split(";")
                If data.Length = 4 Then
                    Dim MaxProgress As Integer = 1
                    Dim CurrentProgress As Integer = 0
                    ' A failed parse leaves 0, so a bad max skips the Progress update below.
                    Integer.TryParse(data(0), MaxProgress)
                    Integer.TryParse(data(1), CurrentProgress)
                    Dim ActionText As String = data(2)
                    Dim SubText As String = data(3)
                    If MaxProgress <> 0 Then Me.Progress = (CurrentProgress / MaxProgress) * 100
                    Me.ActionText = ActionText
                    Me.SubActionText = SubText
                End If
            End If
        Finally
            pFile.Close()
        End Try

    End Sub

#End Region

End Class
