Imports System.IO

''' <summary>The start: creates the install task with its pages and opens the wizard window.</summary>
Public Module Program

    <STAThread>
    Sub Main(Args As String())
        Log.Init(Application.StartupPath)
        LinetNat.Init2(0)
        ThisInstaller.CurrentTask = CreateTask(Args)
        Application.Run(New MainForm)
    End Sub

    ''' <summary>The task and its pages; one argument, an installed program's exe, makes it an update.</summary>
    Public Function CreateTask(Args As String()) As InstallTask
        Dim Task As New InstallTask
        Dim ProgramFiles = Environment.GetFolderPath(Environment.SpecialFolder.ProgramFiles)
        If ProgramFiles = "" Then ProgramFiles = "/opt" ' Mono on Linux has no program files folder
        Task.InstallPath = New DirectoryInfo(Path.Combine(ProgramFiles, "Depence"))
        Task.Pages.AddRange({New vInstallPath, New vProgress, New vFinish})

        If Args.Length = 1 Then
            Task.IsUpdate = True
            Task.InstallPath = New FileInfo(Args(0)).Directory
            Task.GetAvailableUpdate(Args(0))
        End If
        Return Task
    End Function

End Module
