''' <summary>
''' Progress page that starts the current task's install on activation and polls it every 100 ms.
''' Each tick copies the task's texts and progress to the labels and gauge, until Finished or
''' FinishedWithError stops the timer and raises InstallFinished.
''' </summary>
Public Class vProgress
    Inherits baseView

    Private Timer As New System.Windows.Forms.Timer()


    Private Sub vProgress_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Both navigation buttons stay disabled while the install runs.
        Me.CanGoNext = False
        Me.CanGoPrev = False
    End Sub

    Public Overrides Sub OnActivatePage()
        MyBase.OnActivatePage()

        AddHandler Timer.Tick, AddressOf OnTimer
        Timer.Enabled = True
        Timer.Interval = 100

        ' Task starten
        ThisInstaller.CurrentTask.StartInstall()
    End Sub

    Private Sub OnTimer(Sender As Object, e As EventArgs)
        Label1.Text = ThisInstaller.CurrentTask.Step_Text
        Label2.Text = ThisInstaller.CurrentTask.Progress_Text
        Label3.Text = ThisInstaller.CurrentTask.Progress_Sub_Text
        ' CurrentProgress is capped at 100 and scaled to a 0–1 fraction, e.g. 45 → 0.45 and 130 →
        ' 1.
        RoundGauge1.Value = Math.Min(100, CInt(ThisInstaller.CurrentTask.CurrentProgress)) / 100

        If (ThisInstaller.CurrentTask.Finished Or ThisInstaller.CurrentTask.FinishedWithError) Then
            ' Stopping the timer before raising the event means no further ticks will raise it
            ' again.
            Timer.Enabled = False

            ThisInstaller.Raise_InstallFinished()
        End If
    End Sub


End Class
