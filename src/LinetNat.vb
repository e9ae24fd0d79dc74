Imports System.Runtime.InteropServices

Public Class LinetNat

    <DllImport("linetD2_x64.dll", EntryPoint:="Init2")>
    Public Shared Function Init2(ByVal v As Integer) As Boolean
    End Function

    <DllImport("linetD2_x64.dll", EntryPoint:="GetDYFInfo")>
    Private Shared Function GetDYFInfo(ByRef P As IntPtr) As Boolean
    End Function


    ''' <summary>
    ''' The native call writes a pointer to a null-terminated UTF-16 string into p, which is copied
    ''' into the managed package list that InstallTask parses.
    ''' </summary>
    Public Shared Function GetDYFInfoList() As String
        Dim p As IntPtr = IntPtr.Zero
        GetDYFInfo(p)
        Return Marshal.PtrToStringUni(p)
    End Function

    <DllImport("linetD2_x64.dll", EntryPoint:="CheckVersion")>
    Public Shared Function CheckVersion() As Boolean
    End Function

End Class
