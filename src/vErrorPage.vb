''' <summary>
''' On activation, shows the current task's error message in Label2.
''' </summary>
Public Class vErrorPage

    Public Overrides Sub OnActivatePage()
        MyBase.OnActivatePage()

        Label2.Text = ThisInstaller.CurrentTask.ErrorMessage

    End Sub

End Class
