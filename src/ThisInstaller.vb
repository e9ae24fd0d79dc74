''' <summary>
''' Shared holder for the active InstallTask, plus shared events that let any code tell the view
''' layer to refresh, move to the next view, or handle the end of installation.
''' </summary>
Public Class ThisInstaller

    Public Shared CurrentTask As InstallTask
    Public Shared Event UpdateViewController()
    Public Shared Event GoNextView()

    Public Shared Event InstallFinished()
    Public Shared Sub Raise_GoNextView()
        RaiseEvent GoNextView()
    End Sub
    Public Shared Sub Raise_InstallFinished()
        RaiseEvent InstallFinished()
    End Sub
    Public Shared Sub Raise_UpdateViewController()
        RaiseEvent UpdateViewController()
    End Sub
End Class
