' Declares Desktop Window Manager functions from dwmapi.dll that extend the frame into the client
' area, set a window attribute and report whether composition is enabled, each returning an
' Integer status.
Imports System.Runtime.InteropServices

Public Class NativeMethods
    Declare Function DwmExtendFrameIntoClientArea Lib "dwmapi" (ByVal hWnd As IntPtr, ByRef pMarInset As NativeStructs.MARGINS) As Integer
    Friend Declare Function DwmSetWindowAttribute Lib "dwmapi" (ByVal hwnd As IntPtr, ByVal attr As Integer, ByRef attrValue As Integer, ByVal attrSize As Integer) As Integer
    <DllImport("dwmapi.dll")>
    Public Shared Function DwmIsCompositionEnabled(ByRef pfEnabled As Integer) As Integer
    End Function
End Class
