''' <summary>
''' Page base holding navigation flags, next-button text and an empty overridable activation hook.
''' </summary>
Public Class baseView
    Public CanGoNext As Boolean = True
    Public NextButtonText As String = "Next"
    Public CanGoPrev As Boolean = True

    Public Overridable Sub OnActivatePage()

    End Sub
End Class
