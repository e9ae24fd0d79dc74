''' <summary>
''' Launches a setup executable silently in the background and reports its progress and outcome.
''' InstallSetup starts the process and returns at once, OnExitProcess turns the exit code into
''' restart or error state and raises OnFinished, and UpdateProgress polls a progress.txt file
''' beside the setup file. SetupFile is set only in InstallSetup, so UpdateProgress must not run
''' before it.
''' </summary>
Public Class Installer
    Private Timer As Timer = Nothing
    Public Property Progress As Single = 0
    Public Property ActionText As String = "Installing..."
    Public Property SubActionText As String = ""

    Public Event OnFinished(ByVal Sender As Object, ByVal e As EventArgs)
    Private SetupFile As System.IO.FileInfo
    Public AbortInstallation As Boolean = False
    Public Function InstallSetup(ByVal Filename As IO.FileInfo, ByVal InstallPath As String) As Boolean
        SetupFile = Filename
        SubActionText = "Install Component..."
        Dim SetupLogFile = IO.Path.Combine(Application.StartupPath, "PackageLogFile_" & Filename.Name & ".log")
        If Filename.Exists = True Then
            ' Called before the process starts, so it creates an empty progress.txt if none
            ' exists.
            UpdateProgress()
            P = New Process
            P.StartInfo.FileName = Filename.FullName
            ' The exit code 20001 requested here is the value OnExitProcess treats as "restart
            ' needed".
            P.StartInfo.Arguments = "/VERYSILENT /NORESTART /RESTARTEXITCODE=20001 /DIR=""" & InstallPath & """ /LOG=""" & SetupLogFile & """"
            P.EnableRaisingEvents = True
            AddHandler P.Exited, AddressOf OnExitProcess
            Log.Add("Install Setup: " & Filename.FullName)
            P.Start()
            ' True means only that the process was started; completion arrives later through
            ' OnFinished.
            Return True
        Else
            Return False
        End If
    End Function
    Dim P As Process

    Private Sub OnExitProcess(ByVal sender As Object, ByVal e As EventArgs)
        Dim pf = New System.IO.FileInfo(IO.Path.Combine(SetupFile.Directory.FullName, "progress.txt"))
        If pf.Exists = True Then
            pf.Delete()
            pf.Refresh()
        End If
        ' Exit code 20001 sets the restart flag, any other non-zero code aborts, and 0 changes
        ' nothing.
        If P.ExitCode = 20001 Then
            ThisInstaller.CurrentTask.NeedRestart = True
        ElseIf P.ExitCode <> 0 Then
            ThisInstaller.CurrentTask.ErrorMessage = "The Installation could not be finalized. Setup Error-Code: " & P.ExitCode
            AbortInstallation = True
        End If
        P.Dispose()

        RaiseEvent OnFinished(sender, e)
    End Sub

    Public Sub UpdateProgress()
        Dim ProgressFile = IO.Path.Combine(SetupFile.Directory.FullName, "progress.txt")
        Dim pf = New System.IO.FileInfo(ProgressFile)
        Dim fs As System.IO.FileStream
        If pf.Exists = True Then
            ' FileShare.ReadWrite lets the running setup keep writing while the file is read.
            fs = New IO.FileStream(ProgressFile, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.ReadWrite)
        Else
            fs = New IO.FileStream(ProgressFile, IO.FileMode.OpenOrCreate, IO.FileAccess.ReadWrite, IO.FileShare.ReadWrite)
        End If
        Try
            Dim StreamReader = New System.IO.StreamReader(fs)
            Dim s As String = StreamReader.ReadToEnd()
            s = s.Replace(vbNullChar, "")
            ' Expected text is "max;current;action;subaction#", and anything after the first # is
            ' ignored.
            If s.Length > 1 AndAlso s.IndexOf("#") >= 0 Then
                s = s.Substring(0, s.IndexOf("#"))
                Dim sa As String() = s.Split(";")
                If sa.Length = 4 Then
                    Dim MaxTick As Integer = 1
                    Dim CurrentTick As Integer = 0
                    ' A failed TryParse sets the value to 0, so a bad max skips the progress
                    ' update below.
                    Integer.TryParse(sa(0), MaxTick)
                    Integer.TryParse(sa(1), CurrentTick)
                    Dim CurrentAction = sa(2)
                    Dim CurrentSubAction = sa(3)
                    ' "/" divides as floating point, so "200;50;..." gives 50 / 200 * 100 = 25.
                    If MaxTick <> 0 Then Progress = (CurrentTick / MaxTick) * 100
                    ActionText = CurrentAction
                    SubActionText = CurrentSubAction
                End If
            End If
        Finally
            fs.Close()
        End Try
    End Sub
End Class
