''' <summary>
''' Runs whole installs through InstallTask with the test setup program: packages placed beside the
''' program, packages taken from a package list, and each way an install can fail, with its message.
''' Each test prepares a fresh task and registry state through the fixture, and Dispose clears the
''' packages and setup logs a test left beside the test host.
''' </summary>
Public Class InstallTaskTests
    Implements IDisposable

    Public Sub Dispose() Implements IDisposable.Dispose
        RemovePackages()
    End Sub

    ''' <summary>
    ''' Reads the data folder that a setup stored in the registry, with an empty default when the
    ''' value is missing, and adds FactoryLibrary, where libraries are expected.
    ''' </summary>
    Private Shared Function LibraryFolder() As String
        Return Path.Combine(Microsoft.Win32.Registry.GetValue("HKEY_LOCAL_MACHINE\Software\Rentelin\Depence4", "AppData", ""), "FactoryLibrary")
    End Function

    <Fact>
    Public Sub InstallsThePackagesBesideTheProgram_AndLogsIt()
        Dim InstallLog = NewDir()
        Log.Init(InstallLog.FullName)
        Dim Task = NewTask(Nothing, "App_4.2.0.exe", "Sample.library")
        Run(Task)

        Assert.False(Task.FinishedWithError, Task.ErrorMessage)
        Assert.True(File.Exists(Path.Combine(Task.InstallPath.FullName, "App_4.2.0.exe")))
        Assert.Equal(Path.Combine(Task.InstallPath.FullName, "AppData", "FactoryLibrary"), LibraryFolder())
        Assert.True(File.Exists(Path.Combine(LibraryFolder(), "Sample", "Fixture.txt")))
        ' The install log, and the setup's own log through /LOG
        Assert.Contains("Install Setup: ", File.ReadAllText(Path.Combine(InstallLog.FullName, "DepenceInstall.log")))
        ' The setup's /LOG file is named after the package and lies beside the program.
        Assert.Contains("/DIR=" & Task.InstallPath.FullName, File.ReadAllText(Path.Combine(Application.StartupPath, "PackageLogFile_App_4.2.0.exe.log")))
    End Sub

    <Fact>
    Public Sub TheProgressOfASetupIsReadOnlyFromAnEndedLine()
        Dim Folder = NewDir()
        Dim Install As New Installer
        Install.InstallSetup(New FileInfo(Path.Combine(Folder.FullName, "App.exe")), Folder.FullName)
        Dim ProgressFile = Path.Combine(Folder.FullName, "progress.txt")
        File.WriteAllText(ProgressFile, "200;50;Copy") ' the setup is still writing the line
        Install.UpdateProgress()
        Assert.Equal(0, Install.Progress)

        ' With the closing #, the line is read as total;current;...: 50 of 200 steps is 25
        ' percent.
        File.WriteAllText(ProgressFile, "200;50;Copy;a.dll#")
        Install.UpdateProgress()
        Assert.Equal(25, Install.Progress)
    End Sub

    <Fact>
    Public Sub DownloadsTheNewerMainPackageAndTheLibrary()
        ' Three entries joined by |: a main package 4.2, a beta 4.1.5 and a library; the beta must
        ' be skipped.
        Dim Task = NewTask(String.Join("|", Pack(4, 2, "2026-10-01", "App_4.2.0.exe", 0, 0, 0),
                                             Pack(4, 1, "2026-06-01", "Beta_4.1.5.exe", 0, 1, 5),
                                             Pack(4, 2, "2026-10-01", "Sample.library", 1, 0, 0)))
        Run(Task)

        Assert.False(Task.FinishedWithError, Task.ErrorMessage)
        Assert.True(File.Exists(Path.Combine(Task.InstallPath.FullName, "App_4.2.0.exe")))
        Assert.False(File.Exists(Path.Combine(Task.InstallPath.FullName, "Beta_4.1.5.exe")))
        Assert.True(File.Exists(Path.Combine(LibraryFolder(), "Sample", "Truss.txt")))
    End Sub

    <Fact>
    Public Sub EachFailureEndsWithItsMessage()
        ' a setup that fails: it can't install into a folder that is a file
        Dim Task = NewTask(Nothing, "App_4.2.0.exe")
        Dim Blocked = Path.Combine(NewDir().FullName, "file")
        File.WriteAllText(Blocked, "")
        ' The setup cannot create its folder over a file, so it exits with code 1, which appears
        ' in the message.
        Task.InstallPath = New DirectoryInfo(Blocked)
        Run(Task)
        Assert.True(Task.FinishedWithError)
        Assert.Equal("The Installation could not be finalized. Setup Error-Code: 1", Task.ErrorMessage)

        ' a library with no registry entry to install it under
        Task = NewTask(Nothing, "Sample.library")
        ' The fixture deleted the registry key and no main setup ran to write it again, so the
        ' library has no target.
        Run(Task)
        Assert.True(Task.FinishedWithError)
        Assert.Contains("Target path not found", Task.ErrorMessage)

        ' no package list
        Task = NewTask("")
        Run(Task)
        Assert.True(Task.FinishedWithError)
        Assert.EndsWith("Service not available.", Task.ErrorMessage)

        ' a package that can't be downloaded
        Task = NewTask(Pack(4, 2, "2026-10-01", "Missing.exe", 0, 0, 0))
        Run(Task)
        Assert.True(Task.FinishedWithError)
        Assert.StartsWith("An error occurs while downloading Depence.", Task.ErrorMessage)
    End Sub

End Class
