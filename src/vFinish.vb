''' <summary>
''' On activation, shows the restart panel only when the current task needs a restart. YesDoRestart
''' mirrors RadioButton1 whenever either radio button changes.
''' </summary>
Public Class vFinish

    Public YesDoRestart As Boolean = True

    Public Overrides Sub OnActivatePage()
        MyBase.OnActivatePage()

        PanelRestart.Visible = ThisInstaller.CurrentTask.NeedRestart
        YesDoRestart = RadioButton1.Checked
    End Sub

    Private Sub RadioButton1_CheckedChanged(sender As Object, e As EventArgs) Handles RadioButton2.CheckedChanged, RadioButton1.CheckedChanged
        YesDoRestart = RadioButton1.Checked
    End Sub

End Class
