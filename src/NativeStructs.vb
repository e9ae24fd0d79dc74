''' <summary>
''' Frame margin widths passed by reference to DwmExtendFrameIntoClientArea.
''' </summary>
Public Class NativeStructs
    Structure MARGINS
        Dim leftWidth, rightWidth, topHeight, bottomHeight As Integer
    End Structure
End Class
