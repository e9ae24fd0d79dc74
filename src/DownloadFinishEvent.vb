''' <summary>
''' Raised by TFileDownloader when a download ends: whether it failed, and why.
''' </summary>
Public Class DownloadFinishEvent
    Inherits EventArgs

    Public ReadOnly IsError As Boolean
    Public ReadOnly Message As String

    Public Sub New(_IsError As Boolean, _Message As String)
        IsError = _IsError
        Message = _Message
    End Sub
End Class
