Imports System.IO
Imports Ionic.Zip

Public Class InstallTask
    ''' <summary>
    ''' Ordered views of the installer; CurrentIndex selects the one CurrentPage returns.
    ''' </summary>
    Public Pages As New List(Of baseView)

    ''' <summary>
    ''' When True, DownloadFiles skips the package list and downloads only what GetAvailableUpdate
    ''' already queued in FilesToDownload; an empty queue then fails with "No Update Found".
    ''' </summary>
    Public IsUpdate As Boolean = False

    ''' <summary>
    ''' Index into Pages; any value at or past Pages.Count makes CurrentPage return Nothing.
    ''' </summary>
    Public CurrentIndex As Integer = 0
    ''' <summary>
    ''' Target folder passed to every non-library setup; it must be set before StartInstall, because
    ''' InstallThread reads its FullName.
    ''' </summary>
    Public InstallPath As DirectoryInfo = Nothing

    ''' <summary>
    ''' Written by the worker thread. The zip and download handlers write it as a percentage from 0
    ''' to 100, and the setup loop copies Installer.Progress into it.
    ''' </summary>
    Public CurrentProgress As Single = 0.0

    ''' <summary>
    ''' Step_Text, Progress_Text and Progress_Sub_Text are status strings that the worker thread
    ''' rewrites as it goes; the UI reads them rather than getting events.
    ''' </summary>
    Public Step_Text As String = "Install"

    Public Progress_Text As String = ""

    Public Progress_Sub_Text As String = ""

    ''' <summary>
    ''' Set together with Finished when a step fails, so readers should wait for Finished and then
    ''' check this flag.
    ''' </summary>
    Public FinishedWithError As Boolean = False

    ''' <summary>
    ''' Set at each Exit Sub of InstallThread and at its end.
    ''' </summary>
    Public Finished As Boolean = False
    Public NeedRestart As Boolean = False

    Public ErrorMessage As String = ""

    ''' <summary>
    ''' A fresh random subfolder under the system temp path, created by InstallThread; downloads are
    ''' written into it.
    ''' </summary>
    Private TempDir As DirectoryInfo
    ''' <summary>
    ''' Polled every 100 ms by the download wait loop in DownloadFiles; when set, the loop cancels
    ''' the manager and treats the download as failed.
    ''' </summary>
    Public DoCancel As Boolean = False
    ''' <summary>
    ''' Handshake between InstallThread's wait loop and InnoSetupFinished; it is reset before each
    ''' component.
    ''' </summary>
    Private ComponentFinished As Boolean = False

    ''' <summary>
    ''' Filled by DownloadFiles, either from bundled packages or from downloaded files, and
    ''' processed in list order by InstallThread.
    ''' </summary>
    Private FilesToInstall As New List(Of FileInfo)

    ''' <summary>
    ''' May already hold the update package that GetAvailableUpdate queued before DownloadFiles
    ''' runs.
    ''' </summary>
    Private FilesToDownload As New List(Of DownloadFileInfo)

    Private DownloadManager As TDownloadManager


    ''' <summary>
    ''' One parsed entry of the semicolon-separated package list.
    ''' </summary>
    Private Class DownPackInfo
        Public PackDesc As String
        Public PackLink As String

        Public MajorV As Integer
        Public UpdateV As Integer
        Public BetaV As Integer

        Public IsLib As Boolean
        Public IsBeta As Boolean

        Public BuildDate As DateTime


    End Class
    Public Function CurrentPage() As baseView
        If (CurrentIndex < Pages.Count) Then
            Return Pages(CurrentIndex)
        Else
            Return Nothing
        End If

    End Function
    ''' <summary>
    ''' Runs InstallThread on a foreground thread, so the process stays alive until installation
    ''' ends; callers poll Finished and the status fields.
    ''' </summary>
    Public Sub StartInstall()
        Dim thd As New Threading.Thread(AddressOf InstallThread)
        thd.IsBackground = False
        thd.Start()

    End Sub

    ''' <summary>
    ''' Reads an application data folder from the machine registry, makes sure its FactoryLibrary
    ''' subfolder exists, and extracts the whole archive into it, overwriting existing files. It
    ''' returns False with ErrorMessage set when the folder is missing or extraction throws.
    ''' </summary>
    Public Function InstallLibrary(Filename As FileInfo) As Boolean

        Try

            Log.Add("Install Library: " & Filename.FullName)
            Dim targetDir As DirectoryInfo = Nothing
            ' GetValue returns Nothing when the key or value is absent; targetDir then stays
            ' Nothing and the else branch below fails the install.
            Dim DatPath = My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\Software\Rentelin\Depence4", "AppData", Nothing)
            If (DatPath IsNot Nothing) Then
                Dim AppDataPath As New DirectoryInfo(DatPath)
                ' Only the subfolder is created here; the registry folder itself must already
                ' exist.
                If (AppDataPath.Exists) Then
                    targetDir = New DirectoryInfo(IO.Path.Combine(AppDataPath.FullName, "FactoryLibrary"))
                    If (Not targetDir.Exists) Then
                        targetDir.Create()
                        Log.Add("Create Library Folder: " & targetDir.FullName)
                    End If
                End If
            End If


            If (targetDir IsNot Nothing) Then
                Log.Add("Extract Library to: " & targetDir.FullName)
                Using zip As ZipFile = New ZipFile(Filename.FullName)
                    ' Extraction progress feeds the shared status fields through OnZipExtract.
                    AddHandler zip.ExtractProgress, AddressOf OnZipExtract
                    zip.ExtractAll(targetDir.FullName, ExtractExistingFileAction.OverwriteSilently)
                End Using
            Else
                Log.Add("Library Target path not found! - so maybe the installer failed to create the regentries")
                ThisInstaller.CurrentTask.ErrorMessage = "The Library couln't be installed. Target path not found!"
                Return False
            End If


        Catch ex As Exception
            Log.Add("Error while installing Library: " & ex.Message)
            ThisInstaller.CurrentTask.ErrorMessage = "An error occurs while extracting the library files! " & vbCrLf & ex.Message
            Return False
        End Try


        Return True
    End Function
    ''' <summary>
    ''' Only events with a known entry total update the progress, which avoids dividing by zero; for
    ''' example, 30 of 120 entries gives 25.0.
    ''' </summary>
    Private Sub OnZipExtract(Sender As Object, e As ExtractProgressEventArgs)

        If (e.EntriesTotal > 0) Then
            Me.CurrentProgress = CSng(e.EntriesExtracted / e.EntriesTotal * 100.0)
            Me.Step_Text = "Install Depence"
            Me.Progress_Text = "Extracting Library..."
            Me.Progress_Sub_Text = e.CurrentEntry.FileName


        End If

    End Sub
    ''' <summary>
    ''' Creates the temp folder, gathers packages through DownloadFiles, then installs them in
    ''' order. Library files are extracted synchronously; other files go to Installer, and the
    ''' thread polls every 100 ms until OnFinished sets ComponentFinished. A failed library marks
    ''' the error but continues, while a user abort stops the remaining components.
    ''' </summary>
    Private Sub InstallThread()
        Me.CurrentProgress = 0.0
        Me.Step_Text = "Create Temporary folders..."

        ' The random name gives each run its own folder, so leftovers from earlier runs do not
        ' collide.
        Me.TempDir = New DirectoryInfo(IO.Path.Combine(System.IO.Path.GetTempPath(), "DepenceInstall\" & System.IO.Path.GetRandomFileName))

        Log.Add("Create Temp Folder: " & Me.TempDir.FullName)
        Me.TempDir.Create()


        Me.Step_Text = "Download Components..."

        Log.Add("Download Components...")

        If (Not DownloadFiles()) Then
            Log.Add("Download Error: " & ErrorMessage)

            Me.FinishedWithError = True
            Me.Finished = True

            Exit Sub
        End If

        ' Also catches a download that succeeded but produced no files.
        If (FilesToInstall.Count = 0) Then
            Log.Add("Download Error: No files to install!")
            Me.ErrorMessage = "Files not found! Please contact support"
            Me.FinishedWithError = True
            Me.Finished = True
            Exit Sub
        End If

        Me.Step_Text = "Install Components..."


        Dim Install As New Installer
        ' Attached once; the handler flips ComponentFinished for every setup this Installer runs.
        AddHandler Install.OnFinished, AddressOf InnoSetupFinished

        For C As Integer = 0 To FilesToInstall.Count - 1
            Me.Step_Text = "Install Component " & (C + 1)
            ' Reset before each component so the wait loop cannot pass on the previous component's
            ' flag.
            ComponentFinished = False

            Log.Add("Install File: " & FilesToInstall(C).FullName)

            ' Lowercased, so ".LIBRARY" matches as well.
            If (FilesToInstall(C).Extension.ToLower() = ".library") Then
                If (Not InstallLibrary(FilesToInstall(C))) Then
                    Me.FinishedWithError = True
                End If
                ComponentFinished = True
            Else
                Install.InstallSetup(FilesToInstall(C), InstallPath.FullName)

                ' Blocks until InnoSetupFinished fires, copying the installer's progress and texts
                ' every 100 ms.
                Do Until (ComponentFinished)
                    Install.UpdateProgress()
                    Me.CurrentProgress = Install.Progress
                    Me.Progress_Text = Install.ActionText
                    Me.Progress_Sub_Text = Install.SubActionText
                    Threading.Thread.Sleep(100)
                Loop

                If (Install.AbortInstallation) Then
                    Log.Add("Installation aborted by user!")
                    Me.FinishedWithError = True
                    Exit For
                End If
            End If


        Next

        Me.Finished = True


    End Sub
    Private Sub InnoSetupFinished(Sender As Object, e As EventArgs)
        ComponentFinished = True
    End Sub
    ''' <summary>
    ''' These properties are set by GetAvailableUpdate for display.
    ''' </summary>
    Public Property AvailableUpdateVersion As String = ""
    Public Property UpdateFound As Boolean = False
    Public Property CurrentVersion As String = ""

    Public Property CurrentBuildDate As DateTime
    Public Property AvailableBuildDate As DateTime

    ''' <summary>
    ''' Reads the version and write time of the installed executable, then fetches the package list
    ''' and keeps the last public and the last beta non-library entries. If the chosen package is
    ''' newer than the installed one, it queues that package in FilesToDownload and sets
    ''' UpdateFound. It must run before StartInstall in update mode, so that DownloadFiles finds the
    ''' queue.
    ''' </summary>
    Public Sub GetAvailableUpdate(MainAppPath As String)

        Dim AppFile As New FileInfo(MainAppPath)
        Dim fileVer As FileVersionInfo = FileVersionInfo.GetVersionInfo(AppFile.FullName)

        ' The file's minor and build parts are compared with a package's update and beta numbers.
        Dim MinorVersion = fileVer.FileMinorPart
        Dim ReleaseBuild As Integer = fileVer.FileBuildPart

        Me.CurrentBuildDate = AppFile.LastWriteTime
        Me.CurrentVersion = fileVer.FileMajorPart & "." & fileVer.FileMinorPart & "." & fileVer.FileBuildPart

        Dim packageList As String = LinetNat.GetDYFInfoList()

        If (packageList.Length > 0) Then
            Dim PublicVersion As DownPackInfo = Nothing

            Dim BetaVersion As DownPackInfo = Nothing

            ' Entries are separated by "|" and fields by ";", with nine fields: sign, major,
            ' update, date, description, link, library flag, beta flag, beta number. Entries with
            ' another field count are skipped, and later entries overwrite earlier ones of the
            ' same kind.
            Dim packets = packageList.Split("|")
            For Each pac In packets
                Dim dets = pac.Split(";")
                If (dets.Count = 9) Then

                    Dim packSign = dets(0)
                    Dim packmjv = dets(1)
                    Dim packupv = dets(2)
                    Dim packdate = dets(3)
                    Dim packdesc = dets(4)
                    Dim packlink = dets(5)
                    Dim packlib = dets(6)
                    Dim packbeta = dets(7)
                    Dim packbetav = dets(8)

                    Dim NewPack As New DownPackInfo
                    NewPack.PackDesc = packdesc
                    NewPack.PackLink = packlink
                    ' Parsed with the invariant culture; DateTime.Parse throws on a date it cannot
                    ' read.
                    NewPack.BuildDate = DateTime.Parse(packdate, System.Globalization.CultureInfo.InvariantCulture)

                    ' Entries whose version fields are not numeric are dropped.
                    If (Integer.TryParse(packmjv, NewPack.MajorV) AndAlso Integer.TryParse(packupv, NewPack.UpdateV) AndAlso Integer.TryParse(packbetav, NewPack.BetaV)) Then

                        NewPack.IsLib = (packlib = "1")
                        NewPack.IsBeta = (packbeta = "1")

                        If (Not NewPack.IsLib) Then
                            If (NewPack.IsBeta) Then
                                BetaVersion = NewPack
                            Else
                                PublicVersion = NewPack
                            End If
                        End If

                    End If

                End If
            Next

            Dim LatestUpdate As DownPackInfo = Nothing

            ' A beta is considered only when a public entry also exists, and it replaces that
            ' entry only when IsNewer says so.
            If (PublicVersion IsNot Nothing) Then
                LatestUpdate = PublicVersion
                If (BetaVersion IsNot Nothing AndAlso IsNewer(BetaVersion.UpdateV, BetaVersion.BetaV, PublicVersion.UpdateV, PublicVersion.BetaV, BetaVersion.BuildDate, PublicVersion.BuildDate)) Then
                    LatestUpdate = BetaVersion
                End If
            End If

            If (LatestUpdate IsNot Nothing AndAlso IsNewer(LatestUpdate.UpdateV, LatestUpdate.BetaV, MinorVersion, ReleaseBuild, LatestUpdate.BuildDate, CurrentBuildDate)) Then
                Dim FileToDownload As New DownloadFileInfo
                FileToDownload.Link = LatestUpdate.PackLink
                FileToDownload.Name = LatestUpdate.PackDesc

                FilesToDownload.Add(FileToDownload)

                UpdateFound = True

                Me.AvailableUpdateVersion = LatestUpdate.MajorV & "." & LatestUpdate.UpdateV & "." & LatestUpdate.BetaV
                Me.AvailableBuildDate = LatestUpdate.BuildDate

            End If

        End If
    End Sub
    ''' <summary>
    ''' Any later build date wins regardless of the numbers. Otherwise a higher minor wins, or an
    ''' equal minor with a higher beta. With equal dates, 4/2 against 4/1 gives True, and 3/9
    ''' against 4/0 gives False.
    ''' </summary>
    Private Function IsNewer(MinorNew As Integer, BetaNew As Integer, MinorCurr As Integer, BetaCurr As Integer, NewBuildDate As DateTime, CurrentBuildDate As DateTime) As Boolean

        'Check Builddate first and use it bsolut
        If (NewBuildDate > CurrentBuildDate) Then
            Return True
        ElseIf (MinorNew > MinorCurr) Then
            Return True
        ElseIf (MinorNew = MinorCurr And BetaNew > BetaCurr) Then
            Return True
        Else
            Return False
        End If


    End Function
    ''' <summary>
    ''' Packages bundled in install_packages beside the executable take priority, and no download
    ''' happens if any exist. Otherwise, for a fresh install, it queues every library entry and
    ''' picks the main package from the list. It then downloads the queue, waits, checks that each
    ''' file exists on disk, and adds the files to FilesToInstall.
    ''' </summary>
    Private Function DownloadFiles() As Boolean
        Dim LocalPath As New DirectoryInfo(Path.Combine(Application.StartupPath, "install_packages"))
        If (LocalPath.Exists) Then
            ' Setup executables are added before libraries, so they install first.
            For Each File In LocalPath.GetFiles("*.exe")
                FilesToInstall.Add(File)
            Next
            For Each File In LocalPath.GetFiles("*.library")
                FilesToInstall.Add(File)
            Next
        End If

        If (FilesToInstall.Count > 0) Then
            Return True
        End If

        Dim LibDownloads As New List(Of DownloadFileInfo)

        If (Not Me.IsUpdate) Then

            Dim packageList As String = LinetNat.GetDYFInfoList()

            Log.Add("GetDYFInfoList: " & packageList)

            If (packageList.Length > 0) Then
                Dim PublicVersion As DownPackInfo = Nothing

                Dim BetaVersion As DownPackInfo = Nothing

                Dim packets = packageList.Split("|")
                For Each pac In packets
                    Dim dets = pac.Split(";")
                    If (dets.Count = 9) Then

                        Dim packSign = dets(0)
                        Dim packmjv = dets(1)
                        Dim packupv = dets(2)
                        Dim packdate = dets(3)
                        Dim packdesc = dets(4)
                        Dim packlink = dets(5)
                        Dim packlib = dets(6)
                        Dim packbeta = dets(7)
                        Dim packbetav = dets(8)


                        Dim NewPack As New DownPackInfo
                        NewPack.PackDesc = packdesc
                        NewPack.PackLink = packlink

                        If (Integer.TryParse(packmjv, NewPack.MajorV) AndAlso Integer.TryParse(packupv, NewPack.UpdateV) AndAlso Integer.TryParse(packbetav, NewPack.BetaV)) Then

                            NewPack.IsLib = (packlib = "1")
                            NewPack.IsBeta = (packbeta = "1")

                            If (NewPack.IsLib) Then
                                Dim DownInfo As New DownloadFileInfo
                                DownInfo.Name = packdesc
                                DownInfo.Link = packlink

                                LibDownloads.Add(DownInfo)

                            ElseIf (NewPack.IsBeta) Then
                                BetaVersion = NewPack
                            Else
                                PublicVersion = NewPack
                            End If

                        End If
                    End If
                Next
                Dim LatestInstall As DownPackInfo = Nothing

                If (PublicVersion IsNot Nothing) Then
                    LatestInstall = PublicVersion
                    ' Public 4/0 with beta 4/3 picks the beta; public 4/5 with beta 5/2 keeps the
                    ' public entry, because 2 is not greater than 5.
                    If (BetaVersion IsNot Nothing AndAlso BetaVersion.UpdateV >= PublicVersion.UpdateV AndAlso BetaVersion.BetaV > PublicVersion.BetaV) Then
                        LatestInstall = BetaVersion
                    End If
                End If

                If (LatestInstall IsNot Nothing) Then

                    Dim FileToDownload As New DownloadFileInfo
                    FileToDownload.Name = LatestInstall.PackDesc
                    FileToDownload.Link = LatestInstall.PackLink

                    Me.FilesToDownload.Add(FileToDownload)
                Else
                    ' Without a public entry no main package is queued, and only libraries remain.
                    Me.FilesToDownload.Clear()
                End If

            End If
        Else
            If (Me.FilesToDownload.Count = 0) Then
                Me.ErrorMessage = "No Update Found"
                Return False
            End If
        End If


        ' Libraries are queued after the main package.
        Me.FilesToDownload.AddRange(LibDownloads)

        If (Me.FilesToDownload.Count > 0) Then

            DownloadManager = New TDownloadManager
            AddHandler DownloadManager.OnProgress, AddressOf OnDownloadProgress
            AddHandler DownloadManager.OnError, AddressOf OnDownloadError
            AddHandler DownloadManager.OnDownloadFinished, AddressOf OnDownloadFinished

            DownloadManager.StartDownload(Me.FilesToDownload, Me.TempDir)

            ' The flag is set by OnDownloadFinished, by OnDownloadError, or by the cancel branch
            ' below.
            Do Until (DownloadFinished)

                If (Me.DoCancel) Then
                    DownloadManager.CancelDownload()
                    DownloadError = True
                    DownloadFinished = True
                End If

                Threading.Thread.Sleep(100)

            Loop

            If (DownloadError) Then
                Return False
            End If

            For Each f In Me.DownloadManager.DownloadedFiles
                ' Refresh makes Exists reflect the disk now instead of cached state.
                f.Refresh()
                If (Not f.Exists) Then
                    Me.ErrorMessage = "Something went wrong on download! Files not found!"
                    Return False
                End If
            Next

            For Each fi In Me.DownloadManager.DownloadedFiles
                Me.FilesToInstall.Add(fi)
            Next

            Return True
        Else
            Me.ErrorMessage = "An error occurs while downloading Depence. Please check your internet connection and try again later. Service not available."
            Return False
        End If

    End Function

    ''' <summary>
    ''' Written by the download manager callbacks and read by the wait loop in DownloadFiles.
    ''' </summary>
    Private DownloadFinished As Boolean = False
    Private DownloadError As Boolean = False

    ''' <summary>
    ''' TotalPercent covers the whole batch; the sub text shows the manager's current speed.
    ''' </summary>
    Public Sub OnDownloadProgress(Sender As Object, CurrFile As DownloadFileInfo, TotalPercent As Integer)
        Me.CurrentProgress = TotalPercent
        Me.Step_Text = "Download Depence"
        Me.Progress_Text = "Package: " & CurrFile.Name
        Me.Progress_Sub_Text = Me.DownloadManager.SpeedString

    End Sub
    Public Sub OnDownloadFinished(Sender As Object)
        DownloadFinished = True
    End Sub
    ''' <summary>
    ''' Sets both flags so the wait loop exits and DownloadFiles returns False with this message.
    ''' </summary>
    Public Sub OnDownloadError(Sender As Object, aErrorMessage As String)
        Me.ErrorMessage = "An error occurs while downloading Depence. Please check your internet connection and try again later. " & vbCrLf & aErrorMessage
        DownloadError = True
        DownloadFinished = True
    End Sub
End Class
