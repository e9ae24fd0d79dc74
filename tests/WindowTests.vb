Imports System.Reflection

Public Class WindowTests
    Implements IDisposable

    Public Sub Dispose() Implements IDisposable.Dispose
        RemovePackages()
    End Sub

    ''' <summary>
    ''' Single fails if the window ever holds more or fewer than one page.
    ''' </summary>
    Private Shared Function Page(Window As Form) As baseView
        Return Window.Controls.OfType(Of baseView)().Single()
    End Function

    Private Shared Function Button(Window As Control, Text As String) As SN_Button
        Return Window.Controls.OfType(Of SN_Button)().Single(Function(b) b.ButtonText = Text)
    End Function

    ''' <summary>Clicks the window's button that shows Text, as a person does.</summary>
    Private Shared Sub Click(Window As Control, Text As String)
        Assert.True(Button(Window, Text).Enabled)
        ' SN_Button is a UserControl without PerformClick, so the protected OnClick is invoked by
        ' reflection; it raises Click just as a mouse click does, and the Enabled check above
        ' refuses a click a person could not make.
        GetType(Control).GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Button(Window, Text), {EventArgs.Empty})
    End Sub

    <Fact>
    Public Sub OpensOnTheFolderPage_AndAFailedInstallLeadsToTheErrorPage()
        ' An empty package list makes the install fail, which leads to the error page.
        Dim Task = NewTask("")
        Using Window As New MainForm
            Window.Show()
            Application.DoEvents()
            Assert.IsType(Of vInstallPath)(Page(Window))
            Assert.Contains(Task.InstallPath.FullName, Page(Window).Controls.OfType(Of TextBox)().Single().Text)

            Click(Window, "INSTALL DEMO")
            Assert.IsType(Of vProgress)(Page(Window))
            WaitFor(Function() TypeOf Page(Window) Is vErrorPage)
            Assert.Contains(Page(Window).Controls.OfType(Of Label)(), Function(l) l.Text = Task.ErrorMessage)

            ' On the error page the button reads Next and closes the window.
            Click(Window, "Next")
            Assert.False(Window.Visible)
        End Using
    End Sub

    <Fact>
    Public Sub TheFolderChosenInTheDialogBecomesTheInstallPath()
        Dim Task = NewTask("")
        Dim Before = Task.InstallPath
        Using Window As New MainForm
            Window.Show()
            Application.DoEvents()
            Dim Install = Page(Window)
            ' Clearing CanGoNext and raising UpdateViewController runs MainForm.RefreshButton,
            ' which disables the button.
            Install.CanGoNext = False
            ThisInstaller.Raise_UpdateViewController()
            Assert.False(Button(Window, "INSTALL DEMO").Enabled)

            ' the folder dialog opens on the task's folder; OK chooses it
            Dim Accept As New Timer With {.Interval = 300}
            AddHandler Accept.Tick, Sub()
                                        Accept.Stop()
                                        Dim Dialog = Application.OpenForms.OfType(Of Form)().Single(Function(f) f IsNot Window)
                                        Dialog.Controls.OfType(Of Button)().Single(Function(b) b.Text = "OK").PerformClick()
                                    End Sub
            Accept.Start()
            Click(Install, "...")

            ' OK replaces InstallPath with a new DirectoryInfo for the same folder, and the page
            ' enables its button again.
            Assert.NotSame(Before, Task.InstallPath)
            Assert.Equal(Before.FullName, Task.InstallPath.FullName)
            Assert.True(Button(Window, "INSTALL DEMO").Enabled)
            Window.Close()
        End Using
    End Sub

    <Fact>
    Public Sub AFinishedInstallLeadsToTheFinishPage()
        Dim Task = NewTask(Nothing, "App_4.2.0.exe")
        Using Window As New MainForm
            Window.Show()
            Application.DoEvents()
            Click(Window, "INSTALL DEMO")
            WaitFor(Function() TypeOf Page(Window) Is vFinish)
            ' The restart panel stays hidden when the install needs no restart.
            Assert.False(Page(Window).Controls("PanelRestart").Visible)
            Window.Close()
        End Using
    End Sub

    <Fact>
    Public Sub ClosingTheWindowCancelsTheDownload()
        ' A package list entry makes the install download, so the window can be closed during the
        ' download step.
        Dim Task = NewTask(Pack(4, 2, "2026-10-01", "App_4.2.0.exe", 0, 0, 0))
        Using Window As New MainForm
            Window.Show()
            Application.DoEvents()
            Click(Window, "INSTALL DEMO")
            WaitFor(Function() Task.Step_Text = "Download Depence")
            ' Closing runs MainForm.OnFormClosing, which sets DoCancel.
            Window.Close()
            Assert.True(Task.DoCancel)
            WaitFor(Function() Task.Finished)
            Assert.True(Task.FinishedWithError)
            ' The cancelled download leaves no file behind.
            Assert.False(File.Exists(Path.Combine(Task.InstallPath.FullName, "App_4.2.0.exe")))
            Dim Later = Now.AddSeconds(0.5) ' the progress page sees the end and stops its timer
            WaitFor(Function() Now > Later)
        End Using
    End Sub

End Class
