''' <summary>
''' One package to download: its display name and the link it is fetched from.
''' </summary>
Public Class DownloadFileInfo
    Public Name As String
    Public Link As String
End Class
