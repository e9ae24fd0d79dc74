''' <summary>
''' The wizard window: a borderless dark frame that shows the task's pages one at a time, with a Next
''' button labelled and enabled by the current page.
''' </summary>
Public Class MainForm
    Inherits Form

    ''' <summary>
    ''' Placed 20 px from the right and 10 px from the bottom of the 1025 x 603 client area: 825 +
    ''' 180 = 1005 and 557 + 36 = 593.
    ''' </summary>
    Private WithEvents NextButton As New SN_Button With {.Size = New Size(180, 36), .Location = New Point(825, 557)}
    ''' <summary>
    ''' Its right edge, 989 + 36 = 1025, meets the client area's edge, so it sits in the top-right
    ''' corner of the borderless frame.
    ''' </summary>
    Private WithEvents CloseButton As New SN_Button With {.ButtonText = "X", .Size = New Size(36, 36), .Location = New Point(989, 0)}
    ''' <summary>
    ''' Not one of the task's pages; OnInstallFinished shows it when the install ends with an error,
    ''' and the task's page index stays where it was.
    ''' </summary>
    Private ErrorPage As New vErrorPage
    Private CurrentView As baseView

    Public Sub New()
        FormBorderStyle = FormBorderStyle.None
        StartPosition = FormStartPosition.CenterScreen
        ClientSize = New Size(1025, 603)
        BackColor = Color.FromArgb(30, 30, 30)
        Text = "Setup"
        Controls.AddRange({NextButton, CloseButton})

        AddHandler ThisInstaller.GoNextView, AddressOf OnGoNextView
        AddHandler ThisInstaller.UpdateViewController, AddressOf RefreshButton
        AddHandler ThisInstaller.InstallFinished, AddressOf OnInstallFinished
        ShowPage(ThisInstaller.CurrentTask.CurrentPage())
    End Sub

    ''' <summary>
    ''' The previous page is removed first, so the window holds one page at a time, which the tests
    ''' rely on. OnActivatePage runs before RefreshButton so the page can set its button text and
    ''' CanGoNext before they are read.
    ''' </summary>
    Private Sub ShowPage(View As baseView)
        If CurrentView IsNot Nothing Then Controls.Remove(CurrentView)
        CurrentView = View
        Controls.Add(View)
        CloseButton.BringToFront()
        View.OnActivatePage()
        RefreshButton()
    End Sub

    Private Sub RefreshButton()
        NextButton.ButtonText = CurrentView.NextButtonText
        NextButton.Enabled = CurrentView.CanGoNext
    End Sub

    Protected Overrides Sub OnShown(e As EventArgs)
        MyBase.OnShown(e)
        RefreshButton() ' vInstallPath sets its button text when it loads
    End Sub

    ''' <summary>
    ''' The error page and the finish page end the wizard; any other page advances through
    ''' ThisInstaller's GoNextView event, which reaches OnGoNextView below.
    ''' </summary>
    Private Sub NextButton_Click(sender As Object, e As EventArgs) Handles NextButton.Click
        If CurrentView Is ErrorPage Then
            Close()
        ElseIf TypeOf CurrentView Is vFinish Then
            If ThisInstaller.CurrentTask.NeedRestart AndAlso DirectCast(CurrentView, vFinish).YesDoRestart Then
                ' Restarts the machine at once, with a zero-second delay, and only when the task
                ' needs it and the finish page's option is chosen.
                Process.Start("shutdown", "/r /t 0")
            End If
            Close()
        Else
            ThisInstaller.Raise_GoNextView()
        End If
    End Sub

    Private Sub OnGoNextView()
        ThisInstaller.CurrentTask.CurrentIndex += 1
        ShowPage(ThisInstaller.CurrentTask.CurrentPage())
    End Sub

    Private Sub OnInstallFinished()
        If ThisInstaller.CurrentTask.FinishedWithError Then
            ShowPage(ErrorPage)
        Else
            OnGoNextView()
        End If
    End Sub

    Private Sub CloseButton_Click(sender As Object, e As EventArgs) Handles CloseButton.Click
        Close()
    End Sub

    Protected Overrides Sub OnFormClosing(e As FormClosingEventArgs)
        ThisInstaller.CurrentTask.DoCancel = True ' stops a running download
        ' ThisInstaller's events outlive the form; unhooking them keeps a later raise, for example
        ' while a new MainForm is open, from reaching this closed window.
        RemoveHandler ThisInstaller.GoNextView, AddressOf OnGoNextView
        RemoveHandler ThisInstaller.UpdateViewController, AddressOf RefreshButton
        RemoveHandler ThisInstaller.InstallFinished, AddressOf OnInstallFinished
        MyBase.OnFormClosing(e)
    End Sub

    Protected Overrides ReadOnly Property CreateParams As CreateParams
        Get
            Dim Params = MyBase.CreateParams
            ' CS_DROPSHADOW gives the borderless window the class drop shadow.
            Params.ClassStyle = Params.ClassStyle Or NativeConstants.CS_DROPSHADOW
            Return Params
        End Get
    End Property

    Protected Overrides Sub WndProc(ByRef m As Message)
        ' The DWM draws the shadow of the borderless frame; dwmapi exists only on Windows.
        If m.Msg = NativeConstants.WM_NCPAINT AndAlso Environment.OSVersion.Platform = PlatformID.Win32NT Then
            Dim Enabled As Integer = 0
            NativeMethods.DwmIsCompositionEnabled(Enabled)
            If Enabled <> 0 Then
                Dim Policy As Integer = 2 ' DWMWA_NCRENDERING_POLICY = DWMNCRP_ENABLED
                NativeMethods.DwmSetWindowAttribute(Handle, 2, Policy, 4)
                Dim Margins As New NativeStructs.MARGINS With {.leftWidth = 1, .rightWidth = 1, .topHeight = 1, .bottomHeight = 1}
                ' A one-pixel frame extended into the client area, with non-client rendering
                ' enabled, lets the DWM draw its shadow around the window.
                NativeMethods.DwmExtendFrameIntoClientArea(Handle, Margins)
            End If
        End If
        MyBase.WndProc(m)
    End Sub

End Class
