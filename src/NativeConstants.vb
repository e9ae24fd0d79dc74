''' <summary>
''' Win32 window class style and message constants.
''' </summary>
Public Class NativeConstants
    Public Const CS_DROPSHADOW As Integer = &H20000
    Public Const WM_NCPAINT As Integer = &H85
End Class
