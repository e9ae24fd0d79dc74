' Stand-in for a downloaded setup program (an Inno Setup package run with /VERYSILENT /DIR= /LOG=).
' It does what the installer reads from a setup: progress.txt beside itself while it works, a copy
' of itself in /DIR, the application's data folder in the registry, its /LOG, and its exit code.
Imports System.IO

Module Setup

    Function Main(Args As String()) As Integer
        Dim TargetDir = "", LogFile = ""
        For Each Arg In Args
            If Arg.StartsWith("/DIR=") Then TargetDir = Arg.Substring(5).Trim(""""c)
            If Arg.StartsWith("/LOG=") Then LogFile = Arg.Substring(5).Trim(""""c)
        Next
        Dim Self As New FileInfo(Reflection.Assembly.GetEntryAssembly().Location)
        Dim Progress = Path.Combine(Self.DirectoryName, "progress.txt")
        Dim Lines As New List(Of String) From {"Setup " & Self.Name & " " & String.Join(" ", Args)}

        Dim Steps = {"Prepare", "Copy files", "Register", "Finish"}
        For i = 0 To Steps.Length - 1
            Using fs As New FileStream(Progress, FileMode.Create, FileAccess.Write, FileShare.ReadWrite)
                Dim Bytes = Text.Encoding.UTF8.GetBytes(Steps.Length & ";" & (i + 1) & ";" & Steps(i) & ";" & Self.Name & "#")
                fs.Write(Bytes, 0, Bytes.Length)
            End Using
            Lines.Add(Steps(i))
            Threading.Thread.Sleep(400)
        Next

        Dim Code = 0
        Try
            Directory.CreateDirectory(TargetDir)
            Self.CopyTo(Path.Combine(TargetDir, Self.Name), True)
            Dim AppData = Directory.CreateDirectory(Path.Combine(TargetDir, "AppData")).FullName
            ' The value that InstallTask.InstallLibrary reads.
            Microsoft.Win32.Registry.SetValue("HKEY_LOCAL_MACHINE\Software\Rentelin\Depence4", "AppData", AppData)
            Lines.Add("Installed into " & TargetDir)
        Catch ex As Exception
            Lines.Add("Error: " & ex.Message)
            Code = 1
        End Try
        If LogFile <> "" Then File.WriteAllLines(LogFile, Lines)
        Return Code
    End Function

End Module
