' Wizard page for choosing the install folder. On activation it shows the current task's path and
' enables Next only if that drive passes CheckDiskSpace. Browsing re-runs the check and writes the
' new folder back to the task only when it passes. On load, the Next caption is set from
' LinetNat.CheckVersion.
Imports System.IO
Imports System.Windows.Forms

Public Class vInstallPath
    Inherits baseView

    Public Overrides Sub OnActivatePage()
        MyBase.OnActivatePage()

        edPath.Text = ThisInstaller.CurrentTask.InstallPath.FullName
        CanGoNext = CheckDiskSpace(New DirectoryInfo(edPath.Text))
    End Sub

    Private Sub vInstallPath_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        If Not LinetNat.CheckVersion() Then
            NextButtonText = "INSTALL DEMO"
        Else
            NextButtonText = "INSTALL"
        End If
    End Sub

    Private Sub SN_Button1_Click(sender As Object, e As EventArgs) Handles SN_Button1.Click
        Dim oDlg As FolderBrowserDialog

        oDlg = New FolderBrowserDialog()
        ' Opens the dialog at the task's stored path rather than at the text box, so a rejected
        ' earlier choice is not offered again.
        oDlg.SelectedPath = ThisInstaller.CurrentTask.InstallPath.FullName

        If (oDlg.ShowDialog() = DialogResult.OK) Then

            edPath.Text = oDlg.SelectedPath
            If CheckDiskSpace(New DirectoryInfo(edPath.Text)) Then
                Me.CanGoNext = True

                ' The task keeps its previous path unless the new folder passes the check.
                ThisInstaller.CurrentTask.InstallPath = New DirectoryInfo(edPath.Text)
            Else
                Me.CanGoNext = False


            End If
            ' Raised after either outcome, once CanGoNext has been updated.
            ThisInstaller.Raise_UpdateViewController()
        End If
        oDlg.Dispose()

    End Sub


    Private Function CheckDiskSpace(folder As DirectoryInfo) As Boolean
        ' Needs at least 4 GiB (4 × 1024³ = 4,294,967,296 bytes) free on the folder's root drive.
        ' The free-space test runs before the drive-type test, so a full network drive reports the
        ' space message. Any exception while reading the drive shows its message and returns
        ' False.
        Dim oFolder As String = Strings.Left(folder.FullName, 1)
        Dim nMinFreeSpace As Long = (1024L * 1024 * 1024 * 4)
        Dim oDriveInfo As DriveInfo

        Try
            oDriveInfo = New System.IO.DriveInfo(folder.Root.FullName)
            If (oDriveInfo.AvailableFreeSpace < nMinFreeSpace) Then
                MessageBox.Show("Not enough disk space available! Depence requires at least 4GB free space.")
                Return False
            End If
        Catch ex As Exception
            ' A network share without a drive letter, or a drive that is not ready.
            MessageBox.Show(ex.Message)
            Return False
        End Try

        If (oDriveInfo.DriveType <> DriveType.Fixed) Then
            MessageBox.Show("Invalid path! Depence can be only installed on a local drive!")
            Return False
        End If

        Return True
    End Function
End Class
