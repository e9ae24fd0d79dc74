<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' What the tests share: the stand-ins that build.sh lays in out/, and a task made as the start
''' makes it, run on the download server's stand-in (started by test.sh on 127.0.0.1:8765).
''' </summary>
Public Module Fixture

    Public ReadOnly Out As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", "out"))
    Public Const Server As String = "http://127.0.0.1:8765/"
    Private ReadOnly Local As String = Path.Combine(Application.StartupPath, "install_packages")

    Public Function NewDir() As DirectoryInfo
        Return Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "installer-tests", Path.GetRandomFileName()))
    End Function

    ''' <summary>
    ''' A task as the start makes it, installing into a new folder, with the package list List
    ''' (Nothing: none), Packages from out/server in install_packages beside the program, and no
    ''' registry entry left by an earlier setup.
    ''' </summary>
    Public Function NewTask(List As String, ParamArray Packages As String()) As InstallTask
        Microsoft.Win32.Registry.LocalMachine.DeleteSubKeyTree("Software\Rentelin\Depence4", False)
        RemovePackages()
        For Each Name In Packages
            Directory.CreateDirectory(Local)
            File.Copy(Path.Combine(Out, "server", Name), Path.Combine(Local, Name))
        Next

        Dim ListFile As String = Nothing
        If List IsNot Nothing Then
            ListFile = Path.Combine(NewDir().FullName, "packages.txt")
            File.WriteAllText(ListFile, List)
        End If
        Environment.SetEnvironmentVariable("LINETD2_PACKAGE_LIST", ListFile)
        Return NewTask(New String() {})
    End Function

    ''' <summary>Takes away what a test left beside the program (the test host).</summary>
    Public Sub RemovePackages()
        If Directory.Exists(Local) Then Directory.Delete(Local, True)
        For Each SetupLog In Directory.GetFiles(Application.StartupPath, "PackageLogFile_*.log")
            File.Delete(SetupLog)
        Next
    End Sub

    Public Function NewTask(Args As String()) As InstallTask
        ThisInstaller.CurrentTask = Program.CreateTask(Args)
        If Args.Length = 0 Then ThisInstaller.CurrentTask.InstallPath = NewDir()
        Return ThisInstaller.CurrentTask
    End Function

    Public Sub Run(Task As InstallTask)
        Task.StartInstall()
        WaitFor(Function() Task.Finished)
    End Sub

    ''' <summary>Waits up to a minute for Done, keeping the windows of the test alive.</summary>
    Public Sub WaitFor(Done As Func(Of Boolean))
        Dim Watch = Stopwatch.StartNew()
        Do Until Done()
            Assert.True(Watch.Elapsed.TotalSeconds < 60, "timed out")
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        Loop
    End Sub

    ''' <summary>A package list entry: sign;major;update;build date;description;link;library;beta;beta version.</summary>
    Public Function Pack(Major As Integer, Update As Integer, BuildDate As String, File As String, IsLib As Integer, IsBeta As Integer, BetaV As Integer) As String
        Return String.Join(";", "S", Major, Update, BuildDate, File, Server & File, IsLib, IsBeta, BetaV)
    End Function

End Module
