''' <summary>
''' Checks how an installed copy is compared with the package list, where the copy's last write time
''' is set to stand for its build date. An older copy is offered the public 4.2.0 package, and a
''' copy written on the list's build date gets none.
''' </summary>
Public Class UpdateTests

    Private Shared ReadOnly List As String = String.Join("|", Pack(4, 2, "2026-10-01", "App_4.2.0.exe", 0, 0, 0),
                                                              Pack(4, 1, "2026-06-01", "Beta_4.1.5.exe", 0, 1, 5))

    ''' <summary>An installed copy of the program (version 4.2.0) last written on Written.</summary>
    Private Shared Function Installed(Written As Date) As String
        NewTask(List)
        Dim Exe = Path.Combine(NewDir().FullName, "App.exe")
        File.Copy(Path.Combine(Out, "server", "App_4.2.0.exe"), Exe)
        ' The copy's last write time is what the task compares with the list's build dates.
        File.SetLastWriteTime(Exe, Written)
        Return Exe
    End Function

    <Fact>
    Public Sub AnOlderCopyGetsTheNewerPublicPackage()
        Dim Exe = Installed(New Date(2026, 1, 1))
        Dim Task = NewTask({Exe})

        Assert.True(Task.UpdateFound)
        Assert.Equal("4.2.0", Task.AvailableUpdateVersion)
        Assert.Equal(New Date(2026, 10, 1), Task.AvailableBuildDate)
        Run(Task)
        Assert.False(Task.FinishedWithError, Task.ErrorMessage)
        Assert.True(File.Exists(Path.Combine(Path.GetDirectoryName(Exe), "App_4.2.0.exe")))
    End Sub

    <Fact>
    Public Sub ACopyAsNewAsTheListEndsOnNoUpdateFound()
        Dim Task = NewTask({Installed(New Date(2026, 10, 1))})

        Assert.False(Task.UpdateFound)
        Run(Task)
        Assert.True(Task.FinishedWithError)
        Assert.Equal("No Update Found", Task.ErrorMessage)
    End Sub

End Class
