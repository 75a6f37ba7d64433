Imports System.ComponentModel
Imports System.Drawing.Text
Imports System.IO
Imports System.Net
Imports System.Threading
Imports Ionic.Zip
Imports Microsoft.Win32
Public Class AutoUpdate
    Private finished As Boolean = False
    ''' <summary>
    ''' Base address: the version list is read from it, and each update package is fetched from a
    ''' subfolder named after that update's version.
    ''' </summary>
    Private domain As String = "https://updates.example/autoUpdate/"
    Private versionFile As String = domain & "eo.version"
    ''' <summary>
    ''' Set by DownloadFileCallback2 when an async download ends, whether it succeeded or not.
    ''' CheckForUpdates polls it while pumping messages.
    ''' </summary>
    Private downloaded As Boolean = False
    ''' <summary>
    ''' totalFiles is the entry count of the current zip, and totalCount is how many entries have
    ''' been started. MyExtractProgress turns their ratio into the second bar's percent.
    ''' </summary>
    Private totalFiles As Integer
    Private totalCount As Integer
    Private fonts As PrivateFontCollection
    Private timerCount As Integer = 2
    ''' <summary>
    ''' Height bounds in pixels for tmrSize's animation. The form grows toward sizeLarge while
    ''' sizeUp is true and shrinks toward sizeSmall otherwise.
    ''' </summary>
    Private sizeSmall As Integer = 218
    Private sizeLarge As Integer = 400
    Private sizeUp As Boolean = False
    ''' <summary>
    ''' Hold the cursor's distance from the form's top-left corner, taken at mouse down so that
    ''' dragging keeps the same grip point.
    ''' </summary>
    Private offsetX%, offsetY% 'X & Y coordinates.
    Private newPoint As New Point
    ''' <summary>
    ''' Win32 call used by tmrSize_Tick to change the window's height while keeping its position and
    ''' width.
    ''' </summary>
    Friend Declare Function MoveWindow Lib "user32.dll" (ByVal hWnd As IntPtr, ByVal X As Integer, ByVal Y As Integer, ByVal nWidth As Integer, ByVal nHeight As Integer, ByVal bRepaint As Boolean) As Boolean
    Private Sub Drag_MouseDown(sender As Object, e As MouseEventArgs) Handles Me.MouseDown, pBoxMain.MouseDown
        offsetX = Control.MousePosition.X - Me.Location.X 'get mouse position.
        offsetY = Control.MousePosition.Y - Me.Location.Y 'get mouse position.
    End Sub
    ''' <summary>
    ''' Example: pressing at screen (500,300) with the form at (450,280) stores offsets (50,20).
    ''' Moving the cursor to (600,400) then puts the form at (550,380).
    ''' </summary>
    Private Sub Drag_MouseMove(sender As Object, e As MouseEventArgs) Handles Me.MouseMove, pBoxMain.MouseMove
        If (e.Button = MouseButtons.Left) Then 'only move if it's left mouse button.
            newPoint = Control.MousePosition 'get mouse position.
            newPoint.X -= offsetX 'get form position which is relative to mouse.
            newPoint.Y -= offsetY 'get form position which is relative to mouse.
            Me.Location = newPoint 'assign form new position.
        End If
    End Sub
    ''' <summary>
    ''' Runs on the UI thread from the Shown handler, so it keeps the window responsive with
    ''' Application.DoEvents while it waits. It reads the version list, then repeatedly re-reads the
    ''' installed executable's version and applies the oldest update still newer than it. It loops
    ''' until nothing newer is left or an error sets finished.
    ''' </summary>
    Sub CheckForUpdates()
        Try
            ' Restoring the checkbox here also raises chkLaunch_CheckedChanged, which writes the
            ' value back to the settings file.
            chkLaunch.Checked = CBool(DBRead(CPath & "Settings.dat", "Startup", "AutoLaunch", "False"))
            Dim updates As VersionData()
            finished = False
            Dim downloader As New System.Net.WebClient
            Dim updateFileRequest As HttpWebRequest = WebRequest.Create(versionFile)
            Dim updateFileResponse As HttpWebResponse
            Try
                updateFileResponse = DirectCast(updateFileRequest.GetResponse(), HttpWebResponse)
            Catch ex As Exception
                ' Any failure reaching the version list ends here: the bars are reset, the
                ' settings button is enabled and the caption animation is stopped.
                Label1.Text = "Cannot get update details, are you connected to the internet and is https://updates.example up?"
                cpbMain.Bar1.Value = 0
                cpbMain.Bar2.Value = 0
                finished = True
                Button1.Enabled = True
                tmrCheck.Enabled = False
                btnPlay.Text = "No connection!"
                WriteLog("Update failed to get URL.", ex)
                Exit Sub
            End Try

            Dim reader As New StreamReader(updateFileResponse.GetResponseStream())
            ' The text is split on carriage returns. The line feed that follows each one stays at
            ' the start of the next piece and is stripped below.
            Dim versionLines As String() = reader.ReadToEnd.Split(vbCr)
            updateFileResponse.Close()

            Dim lastPendingCount = -1
            Dim pendingCount = 0

            Try
                ' Every piece but the last is an update entry of three pipe-separated fields. With
                ' N pieces the array holds N-1 entries (upper bound N-2). A line with fewer than
                ' three fields throws and lands in the catch below.
                updates = New VersionData(versionLines.Count - 2) {}
                For i = 0 To versionLines.Count - 2
                    versionLines(i) = versionLines(i).Replace(vbCr, "").Replace(vbLf, "")
                    Dim parts() As String = Split(versionLines(i), "|")
                    updates(i) = New VersionData(parts(0).Trim, parts(1).Trim, parts(2).Trim)
                Next
                ' The last piece is the launcher version the server expects. Any difference from
                ' this launcher's own product version, higher or lower, halts updating.
                Dim thisRelease = New Version(versionLines(versionLines.Count - 1).Trim)
                Dim currentVersion = New Version(Application.ProductVersion)
                If thisRelease <> currentVersion Then
                    If MessageBox.Show(Me, "There is a new launcher version! This file must be downloaded manually. Click OK to open a page to the file.", "New Launcher Version Detected!", MessageBoxButtons.OK, MessageBoxIcon.Hand) = DialogResult.OK Then
                        Process.Start("https://updates.example/")
                    End If
                    Label1.Text = "Please download the new launcher manually first!"
                    cpbMain.Bar1.Value = 0
                    cpbMain.Bar2.Value = 0
                    finished = True
                    Button1.Enabled = True
                    tmrCheck.Enabled = False
                    btnPlay.Text = "D/L New Launcher!"
                    WriteLog("Old launcher detected... Halting Launcher.")
                    Exit Sub
                End If
            Catch ex As Exception
                Label1.Text = "Gathering update data failed!"
                cpbMain.Bar1.Value = 0
                cpbMain.Bar2.Value = 0
                finished = True
                Button1.Enabled = True
                tmrCheck.Enabled = False
                btnPlay.Text = "Cannot Launch!"
                WriteLog("Update failed gathering data", ex)
                Exit Sub
            End Try

            totalFiles = 0
            totalCount = 0

            ' The handlers are attached once, and the same WebClient serves every download attempt
            ' in the loop below.
            AddHandler downloader.DownloadFileCompleted, AddressOf DownloadFileCallback2
            AddHandler downloader.DownloadProgressChanged, AddressOf DownloadProgressCallback

            Dim fvi As FileVersionInfo
            Dim Vers As Version
            Dim Checksum As String
            Try
                If File.Exists(CPath & "Ember Online.exe") Then
                    fvi = FileVersionInfo.GetVersionInfo(CPath & "Ember Online.exe")
                    Vers = New Version(fvi.ProductVersion)
                    Checksum = hash_generator(CPath & "Ember Online.exe")
                Else
                    Vers = New Version("0.0.0.0")
                    Checksum = String.Empty
                End If
            Catch
                Vers = New Version("0.0.0.0")
                Checksum = String.Empty
            End Try
            ' Counting stops at the first entry that is not newer than the installed one, so the
            ' list must run newest first. Example: entries 1.3, 1.2, 1.1, 1.0 with 1.1 installed
            ' give a count of 2.
            For Each update As VersionData In updates
                If New Version(update.Version) > Vers Then
                    pendingCount += 1
                Else
                    Exit For
                End If
            Next

            ' Nothing to do: both bars are filled and, if auto launch is on, the game is started
            ' and the process ends at once.
            If pendingCount = 0 Then
                cpbMain.Bar1.Value = cpbMain.Bar1.Maximum
                cpbMain.Bar2.Value = cpbMain.Bar2.Maximum
                btnPlay.Enabled = True
                Button1.Enabled = True
                btnPlay.Text = "Launch Game"
                Thread.Sleep(50)
                Application.DoEvents()
                If chkLaunch.Checked Then
                    'Launch Game
                    Process.Start(CPath & "Ember Online.exe")
                    Application.Exit() : End
                End If
                Exit Sub
            End If

            Label1.Text = "Gathering data..."
            ' Grows the window to its large height. The busy loop pumps messages until
            ' tmrSize_Tick reaches the limit and turns itself off.
            sizeUp = True
            tmrSize.Enabled = True
            While tmrSize.Enabled
                Application.DoEvents()
            End While
            CheckIfRunningAndKill()
            Dim filedoneCount = 0
            ' Each update counts as two steps for the first bar: a verified download and an
            ' extraction. Example: 2 pending updates give 4 steps, so the bar reads 25, 50, 75 and
            ' then 100.
            Dim totalFileCount = pendingCount * 2
            cpbMain.Bar1.Maximum = 100
            cpbMain.Bar2.Maximum = 100
            btnPlay.Text = "Updating."

            ' Each pass rescans the installed executable, so an update only counts as applied once
            ' the replaced file reports a higher version.
            While Not finished
                downloaded = False
                pendingCount = 0
                totalCount = 0
                totalFiles = 0

                Try
                    If File.Exists(CPath & "Ember Online.exe") Then
                        fvi = FileVersionInfo.GetVersionInfo(CPath & "Ember Online.exe")
                        Vers = New Version(fvi.ProductVersion)
                        Checksum = hash_generator(CPath & "Ember Online.exe")
                    Else
                        Vers = New Version("0.0.0.0")
                        Checksum = String.Empty
                    End If
                Catch
                    Vers = New Version("0.0.0.0")
                    Checksum = String.Empty
                End Try
                For Each update As VersionData In updates
                    If New Version(update.Version) > Vers Then
                        pendingCount += 1
                    Else
                        Exit For
                    End If
                Next

                ' Up to date: the window shrinks back and both bars are filled. With auto launch
                ' on, the game starts and the process ends; otherwise finished stops the loop.
                If pendingCount = 0 Then
                    tmrCheck.Enabled = False
                    Application.DoEvents()
                    btnPlay.Text = "Launch Game"
                    sizeUp = False
                    tmrSize.Enabled = True
                    Label1.Text = "You are up to date!"
                    cpbMain.Text = Nothing
                    finished = True
                    cpbMain.Bar1.Value = cpbMain.Bar1.Maximum
                    cpbMain.Bar2.Value = cpbMain.Bar2.Maximum
                    Button1.Enabled = True
                    btnPlay.Enabled = True
                    tmrCheck.Enabled = False
                    While tmrSize.Enabled
                        Application.DoEvents()
                    End While
                    Thread.Sleep(50)
                    Application.DoEvents()
                    If chkLaunch.Checked Then
                        'Launch Game
                        Process.Start(CPath & "Ember Online.exe")
                        Application.Exit() : End
                    End If
                End If


                ' Runs only when the scan above still found pending updates.
                If Not finished Then
                    cpbMain.Bar2.Value = 0

                    ' If the pending count did not drop since the last pass, the previous update
                    ' left the installed version unchanged. The else branch below then stops with
                    ' error (3) instead of looping forever.
                    If pendingCount <> lastPendingCount Then
                        Label1.Text = pendingCount & " update(s) remaining."
                        Application.DoEvents()
                        Try
                            ' oRetry counts attempts. The check sits before the download, so at
                            ' most three downloads are tried and the fourth pass gives up.
                            Dim oRetry As Integer = 0
                            Do
                                downloaded = False
                                oRetry += 1
                                If oRetry >= 4 Then
                                    Label1.Text = "Error: File download failed, please try again later!"
                                    cpbMain.Bar1.Value = 0
                                    cpbMain.Bar2.Value = 0
                                    finished = True
                                    Button1.Enabled = True
                                    btnPlay.Text = "Cannot Launch!"
                                    tmrCheck.Enabled = False
                                    WriteLog("The file could not be download and verified with a valid checksum. This is most likely either due to the zip file being corrupt after download (Possibly AV block), or the actual update has an incorrect CRC check causing this issue.")
                                    Exit Sub
                                End If
                                ' A leftover package from an earlier attempt is removed before the
                                ' next download.
                                If File.Exists(CPath & "package.zip") Then
                                    File.Delete(CPath & "package.zip")
                                End If
                                ' Index pendingCount - 1 is the oldest update still pending,
                                ' because the list runs newest first. Example: with 1.3 and 1.2
                                ' pending, 1.2 is fetched from its own version folder first.
                                downloader.DownloadFileAsync(New Uri(domain & Trim(updates(pendingCount - 1).Version) & "/package.zip"), CPath & "package.zip")
                                ' WebClient raises its completion event through the form's message
                                ' loop, so DoEvents must run here or downloaded would never turn
                                ' true. A failed download also sets it, then fails the hash check
                                ' and is retried.
                                Do
                                    Thread.Sleep(50)
                                    Application.DoEvents()
                                Loop While downloaded = False
                            Loop Until hash_generator(CPath & "package.zip") = updates(pendingCount - 1).CheckSumZip
                            ' First step of this update done: the package hash matched the entry's
                            ' zip checksum.
                            filedoneCount += 1
                            cpbMain.Bar1.Value = (filedoneCount / totalFileCount) * 100
                            Dim ZipFileToExtract As String = CPath & "package.zip"
                            Dim DirectoryToExtractTo As String = CPath
                            Using zip As ZipFile = ZipFile.Read(ZipFileToExtract)
                                ' Zip errors are routed to ZipErrorEvent instead of being thrown.
                                zip.ZipErrorAction = ZipErrorAction.InvokeErrorEvent
                                totalFiles = zip.Count
                                AddHandler zip.ExtractProgress, AddressOf MyExtractProgress
                                AddHandler zip.ZipError, AddressOf ZipErrorEvent
                                For Each e As ZipEntry In zip
                                    Try
                                        ' Incremented before each extraction so MyExtractProgress
                                        ' shows the running entry number. Example: entry 3 of 10
                                        ' gives 30 on the second bar.
                                        totalCount += 1
                                        e.Extract(DirectoryToExtractTo, ExtractExistingFileAction.OverwriteSilently)
                                    Catch ex As Exception
                                        WriteLog("We could not extract data. This could be due to an AV deleting the files, or simply the files could NOT be written. Try deleting your C:/ProgramData/Ember Online/ files first (C:/ProgramData is a hidden folder!). If you have an AV program that blocks the file, please submit the false positive to the forums.", ex)
                                        ' Rethrows so the outer catch reports error (1) and stops
                                        ' the update.
                                        Throw
                                    End Try
                                Next
                                ' The handlers are detached before the zip is disposed, so no
                                ' progress event reaches the form afterward.
                                RemoveHandler zip.ExtractProgress, AddressOf MyExtractProgress
                                RemoveHandler zip.ZipError, AddressOf ZipErrorEvent
                            End Using
                            ' The package is deleted once every entry is extracted, which
                            ' completes the second step of this update.
                            File.Delete(ZipFileToExtract)
                            filedoneCount += 1
                            cpbMain.Bar1.Value = (filedoneCount / totalFileCount) * 100
                            Try
                                ' The package is expected to carry the new executable under a .tmp
                                ' name. Its hash must match the entry's executable checksum before
                                ' it replaces the live file. A missing file hashes to an empty
                                ' string and fails this check.
                                If hash_generator(CPath & "Ember Online.tmp") <> updates(pendingCount - 1).CheckSumExe Then
                                    Label1.Text = "Error: Update is invalid, please try again later! (2)"
                                    cpbMain.Bar1.Value = 0
                                    cpbMain.Bar2.Value = 0
                                    Button1.Enabled = True
                                    finished = True
                                    btnPlay.Text = "Cannot Launch!"
                                    tmrCheck.Enabled = False
                                    If File.Exists(CPath & "Ember Online.tmp") Then
                                        File.Delete(CPath & "Ember Online.tmp")
                                    End If
                                    WriteLog("The actual EXE file checksum is invaild or does not exist.")
                                    Exit Sub
                                Else
                                    ' The old executable is deleted and the .tmp file renamed into
                                    ' its place. The next loop pass reads the new version from it.
                                    File.Delete(CPath & "Ember Online.exe")
                                    Rename(CPath & "Ember Online.tmp", CPath & "Ember Online.exe")
                                    Thread.Sleep(50)
                                    Application.DoEvents()
                                    If Vers = New Version("0.0.0.0") Then
                                        Try
                                            create_desktop_shortcut()
                                        Catch

                                        End Try
                                    End If
                                    ' Leftover .PendingOverwrite files in the data folder are
                                    ' cleared, and each failed deletion is ignored.
                                    For Each filePending As String In Directory.GetFiles(CPath, "*.PendingOverwrite")
                                        Try
                                            File.Delete(filePending)
                                        Catch

                                        End Try
                                    Next
                                End If
                            Catch ex As Exception
                                Label1.Text = "Error: Update failed, please try again later! (2)"
                                cpbMain.Bar1.Value = 0
                                cpbMain.Bar2.Value = 0
                                finished = True
                                Button1.Enabled = True
                                btnPlay.Text = "Cannot Launch!"
                                tmrCheck.Enabled = False
                                WriteLog("Unknown Error, but caught the exception.", ex)
                                Exit Sub
                            End Try

                        Catch ex As Exception
                            Label1.Text = "Error: Update failed, please try again later! (1)"
                            cpbMain.Bar1.Value = 0
                            cpbMain.Bar2.Value = 0
                            finished = True
                            Button1.Enabled = True
                            tmrCheck.Enabled = False
                            btnPlay.Text = "Cannot Launch!"
                            WriteLog("Unknown Error, but caught the exception.", ex)
                            Exit Sub
                        End Try
                        ' Remembered so the next pass can tell whether this update moved the
                        ' installed version forward.
                        lastPendingCount = pendingCount
                    Else
                        'Finished me off.
                        Label1.Text = "Error: Update failed, please try again later! (3)"
                        cpbMain.Bar1.Value = 0
                        cpbMain.Bar2.Value = 0
                        finished = True
                        Button1.Enabled = True
                        tmrCheck.Enabled = False
                        WriteLog("We are most likely missing updates that don't exist. No general exception.")
                        btnPlay.Text = "Cannot Launch!"
                    End If
                End If

            End While
        Catch ex As Exception
            Label1.Text = "Error: Unknown Error"
            WriteLog("Unknown Error, but caught the exception.", ex)
            Exit Sub
        End Try
    End Sub
    ''' <summary>
    ''' Raised by the zip library for entry errors because of InvokeErrorEvent. It resets the bars,
    ''' buttons and caption animation but does not set finished, and the event data is passed to
    ''' WriteLog.
    ''' </summary>
    Private Sub ZipErrorEvent(ByVal sender As Object, ByVal zee As ZipErrorEventArgs)
        Label1.Text = "Error: Update failed, please try again later! (4)"
        cpbMain.Bar1.Value = 0
        Button1.Enabled = True
        cpbMain.Bar2.Value = 0
        btnPlay.Text = "Cannot Launch!"
        tmrCheck.Enabled = False
        WriteLog("Zip error.", zee)
    End Sub
    Private Sub MyExtractProgress(ByVal sender As Object, ByVal e As ExtractProgressEventArgs)
        Try
            ' Guards against dividing by zero before any entry is counted. In that case the second
            ' bar is shown as full.
            If totalFiles > 0 And totalCount > 0 Then
                cpbMain.Text = "Extracting" & vbCrLf & totalCount & vbCrLf & totalFiles
                cpbMain.Bar2.Value = (totalCount / totalFiles) * 100
            Else
                cpbMain.Bar2.Value = 100
            End If
            ' Pumps messages so the progress text repaints during the synchronous extraction loop.
            Application.DoEvents()
        Catch ex As Exception
            Label1.Text = "Error: Unknown Error"
            WriteLog("Unknown Error, but caught the exception.", ex)
            Exit Sub
        End Try
    End Sub
    ''' <summary>
    ''' Runs while CheckForUpdates pumps messages. It shows bytes received and expected, formatted
    ''' by FormatBytes, and puts the percentage on the second bar.
    ''' </summary>
    Private Sub DownloadProgressCallback(ByVal sender As Object, ByVal e As DownloadProgressChangedEventArgs)
        Try
            cpbMain.Text = "Downloading" & vbCrLf & FormatBytes(e.BytesReceived) & vbCrLf & FormatBytes(e.TotalBytesToReceive)
            cpbMain.Bar2.Value = e.ProgressPercentage
        Catch ex As Exception
            Label1.Text = "Error: Unknown Error"
            WriteLog("Unknown Error, but caught the exception.", ex)
            Exit Sub
        End Try
    End Sub
    ''' <summary>
    ''' Only marks completion and does not inspect errors or cancellation. The hash check in
    ''' CheckForUpdates decides whether the file is usable.
    ''' </summary>
    Private Sub DownloadFileCallback2(ByVal sender As Object, ByVal e As AsyncCompletedEventArgs)
        downloaded = True
    End Sub

    ''' <summary>
    ''' Clears .PendingOverwrite files, then End terminates the process immediately without the
    ''' normal close sequence.
    ''' </summary>
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        For Each filePending As String In Directory.GetFiles(CPath, "*.PendingOverwrite")
            Try
                File.Delete(filePending)
            Catch

            End Try
        Next
        End
    End Sub

    ''' <summary>
    ''' Goes through the form's top-level controls and their direct children, handing each to the
    ''' Control overload. That overload does not descend further, so controls nested deeper keep
    ''' their font.
    ''' </summary>
    Sub ChangeFontName(ByVal aForm As Form, ByVal aFont As FontFamily)
        Try
            If aForm.HasChildren = True Then
                For Each ctlControl As Control In aForm.Controls
                    If ctlControl.HasChildren Then
                        For Each ctlinGroupBox As Control In ctlControl.Controls
                            ChangeFontName(ctlinGroupBox, aFont)
                        Next
                    End If
                    ChangeFontName(ctlControl, aFont)
                Next
            End If
        Catch ex As Exception
            Label1.Text = "Error: Unknown Error"
            WriteLog("Unknown Error, but caught the exception.", ex)
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Keeps size, style, unit and character set and swaps only the family. rtbMain and txtInput
    ''' are skipped by name, and a font that can't be built is ignored.
    ''' </summary>
    Sub ChangeFontName(ByVal aControl As Control, ByVal aFont As FontFamily)
        Try
            If aControl.Name <> "rtbMain" And aControl.Name <> "txtInput" Then
                Try
                    aControl.Font = New Font(aFont, aControl.Font.Size, aControl.Font.Style, aControl.Font.Unit, aControl.Font.GdiCharSet, aControl.Font.GdiVerticalFont)
                Catch
                End Try
            End If
        Catch ex As Exception
            Label1.Text = "Error: Unknown Error"
            WriteLog("Unknown Error, but caught the exception.", ex)
            Exit Sub
        End Try
    End Sub
    ''' <summary>
    ''' Uses the Windows Script Host shell object through late binding to put a shortcut to the
    ''' launcher's own executable on the desktop.
    ''' </summary>
    Sub create_desktop_shortcut()
        Try
            Dim objShell, MyDesktop, lnk
            objShell = CreateObject("WScript.Shell")
            MyDesktop = objShell.SpecialFolders("Desktop")
            lnk = objShell.CreateShortcut(MyDesktop & "\Ember Online - Launcher.lnk")
            lnk.TargetPath = objShell.ExpandEnvironmentStrings(Application.StartupPath & "\Launcher.exe")
            lnk.WorkingDirectory = objShell.ExpandEnvironmentStrings(Application.StartupPath)
            lnk.WindowStyle = 4
            lnk.Save()
        Catch ex As Exception
            Label1.Text = "Error: Unknown Error"
            WriteLog("Unknown Error, but caught the exception.", ex)
            Exit Sub
        End Try
    End Sub
    ''' <summary>
    ''' Recreates the shortcut in the data folder on each run, deleting any old one first, so it
    ''' points at wherever the launcher now runs from.
    ''' </summary>
    Sub create_self_shortcut()
        Try
            Dim objShell, lnk
            If File.Exists(CPath & "eol.lnk") Then
                File.Delete(CPath & "eol.lnk")
            End If
            objShell = CreateObject("WScript.Shell")
            lnk = objShell.CreateShortcut(CPath & "eol.lnk")
            lnk.TargetPath = objShell.ExpandEnvironmentStrings(Application.StartupPath & "\Launcher.exe")
            lnk.WorkingDirectory = objShell.ExpandEnvironmentStrings(Application.StartupPath)
            lnk.WindowStyle = 4
            lnk.Save()
        Catch ex As Exception
            Label1.Text = "Error: Unknown Error"
            WriteLog("Unknown Error, but caught the exception.", ex)
            Exit Sub
        End Try
    End Sub
    ''' <summary>
    ''' Runs after the form is visible, so progress shows during the check. The directories come
    ''' first because settings and downloads live under them, and the buttons stay disabled until
    ''' CheckForUpdates enables them.
    ''' </summary>
    Private Sub AutoUpdate_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Try
            CreateDirectory(CPath)
            CreateDirectory(InstallDir)
            Try
                create_self_shortcut()
            Catch
            End Try
            Get45PlusFromRegistry()
            Button1.Enabled = False
            btnPlay.Enabled = False
            Application.DoEvents()
            CheckForUpdates()
            Application.DoEvents()
        Catch ex As Exception
            Label1.Text = "Error: Unknown Error"
            WriteLog("Unknown Error, but caught the exception.", ex)
            Exit Sub
        End Try
    End Sub

    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        Me.WindowState = FormWindowState.Minimized
    End Sub
    ''' <summary>
    ''' Reads the Release value under the framework's setup key in the 32-bit registry view. A
    ''' missing key or value, a number below the threshold, or any exception shows the error box,
    ''' and pressing OK opens the download page.
    ''' </summary>
    Public Shared Sub Get45PlusFromRegistry()
        Try
            Using ndpKey As RegistryKey = RegistryKey.OpenBaseKey(RegistryHive.LocalMachine, RegistryView.Registry32).OpenSubKey("SOFTWARE\Microsoft\NET Framework Setup\NDP\v4\Full\")
                Dim releaseKey As Integer = 0
                If ndpKey IsNot Nothing AndAlso ndpKey.GetValue("Release") IsNot Nothing Then
                    releaseKey = CheckFor452PlusVersion(CInt(ndpKey.GetValue("Release")))
                End If
                If releaseKey = 0 Then
                    If MessageBox.Show(My.Forms.AutoUpdate, "You do NOT have .NET Framework 4.5.2 or greater installed. This is required! The program will now exit.", ".NET Framework 4.5.2", MessageBoxButtons.OK, MessageBoxIcon.Error) = DialogResult.OK Then
                        Process.Start("https://www.microsoft.com/en-us/download/details.aspx?id=42643")
                    End If
                End If
            End Using
        Catch
            If MessageBox.Show(My.Forms.AutoUpdate, "You do NOT have .NET Framework 4.5.2 or greater installed. This is required! The program will now exit.", ".NET Framework 4.5.2", MessageBoxButtons.OK, MessageBoxIcon.Error) = DialogResult.OK Then
                Process.Start("https://www.microsoft.com/en-us/download/details.aspx?id=42643")
            End If
        End Try
    End Sub

    ' Checking the version using >= enables forward compatibility.
    Private Shared Function CheckFor452PlusVersion(ByVal releaseKey As Integer) As Integer
        ' Returns 1 when the release number is at or above the threshold and 0 otherwise. The
        ' caller only tests for 0.
        Return If(releaseKey >= 379893, 1, 0)
    End Function

    ''' <summary>
    ''' Cycles the button caption through three dot counts for the current phase. Any other caption,
    ''' such as "Launch Game", is left unchanged.
    ''' </summary>
    Private Sub tmrCheck_Tick(sender As Object, e As EventArgs) Handles tmrCheck.Tick
        Try
            If btnPlay.Text = "Checking Updates." Then
                btnPlay.Text = " Checking Updates.."
            ElseIf btnPlay.Text = " Checking Updates.." Then
                btnPlay.Text = "  Checking Updates..."
            ElseIf btnPlay.Text = "  Checking Updates..." Then
                btnPlay.Text = "Checking Updates."
            ElseIf btnPlay.Text = "Updating." Then
                btnPlay.Text = " Updating.."
            ElseIf btnPlay.Text = " Updating.." Then
                btnPlay.Text = "  Updating..."
            ElseIf btnPlay.Text = "  Updating..." Then
                btnPlay.Text = "Updating."
            End If
        Catch ex As Exception
            Label1.Text = "Error: Unknown Error"
            WriteLog("Unknown Error, but caught the exception.", ex)
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Starts the game executable from the data folder and ends the launcher at once.
    ''' </summary>
    Private Sub btnPlay_Click(sender As Object, e As EventArgs) Handles btnPlay.Click
        Try
            Process.Start(CPath & "Ember Online.exe")
            Application.Exit() : End
        Catch ex As Exception
            Label1.Text = "Error: Unknown Error"
            WriteLog("Unknown Error, but caught the exception.", ex)
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Each tick changes the height by 4 pixels and disables the timer on reaching the bound.
    ''' Example: growing from 218 takes 46 ticks and ends at 402, the first height not below 400.
    ''' Shrinking from 402 takes 46 ticks back to 218.
    ''' </summary>
    Private Sub tmrSize_Tick(sender As Object, e As EventArgs) Handles tmrSize.Tick
        Try
            If sizeUp Then
                If Me.Height < sizeLarge Then
                    MoveWindow(Me.Handle, Me.Left, Me.Top, Me.Width, Me.Height + 4, True)
                Else
                    tmrSize.Enabled = False
                End If
            Else
                If Me.Height > sizeSmall Then
                    MoveWindow(Me.Handle, Me.Left, Me.Top, Me.Width, Me.Height - 4, True)
                Else
                    tmrSize.Enabled = False
                End If
            End If
        Catch ex As Exception
            Label1.Text = "Error: Unknown Error"
            WriteLog("Unknown Error, but caught the exception.", ex)
            Exit Sub
        End Try
    End Sub
    ''' <summary>
    ''' Creates the folder only when it is missing and grants access on it. Errors are swallowed, so
    ''' callers can't tell whether it worked.
    ''' </summary>
    Sub CreateDirectory(ByVal foldername As String)
        Try
            If Directory.Exists(foldername) = False Then
                MkDir(foldername)
                GrantAccess(foldername)
            End If
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Returns the file's MD5 as 32 lowercase hex characters, the form the version list's checksums
    ''' are compared against. On any error it logs and returns an empty string, which cannot equal a
    ''' 32-character hash.
    ''' </summary>
    Public Function hash_generator(file_name As String) As String
        Try
            Dim md5 As System.Security.Cryptography.MD5 = System.Security.Cryptography.MD5.Create()
            Dim fs As System.IO.FileStream = System.IO.File.OpenRead(file_name)
            fs.Position = 0
            Dim fileData As Byte() = md5.ComputeHash(fs)
            Dim Hash As String = PrintByteArray(fileData)
            fs.Close()
            Return Hash
        Catch ex As Exception
            Label1.Text = "Error: Unknown Error"
            WriteLog("Unknown Error, but caught the exception.", ex)
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Each byte becomes two uppercase hex digits, then the whole string is lowercased. Example:
    ''' bytes 0A FF give "0aff".
    ''' </summary>
    Public Function PrintByteArray(ByVal array() As Byte) As String
        Try
            Dim hex_value As String = ""
            Dim i As Integer
            For i = 0 To array.Length - 1
                hex_value += array(i).ToString("X2")
            Next i
            Return hex_value.ToLower
        Catch ex As Exception
            Label1.Text = "Error: Unknown Error"
            WriteLog("Unknown Error, but caught the exception.", ex)
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Saves the auto launch choice at once; CheckForUpdates reads it back on the next start.
    ''' </summary>
    Private Sub chkLaunch_CheckedChanged(sender As Object, e As EventArgs) Handles chkLaunch.CheckedChanged
        DBWrite(CPath & "Settings.dat", "Startup", "AutoLaunch", chkLaunch.Checked)
    End Sub

    ''' <summary>
    ''' Each band ends at 999 of its unit, so at most three integer digits show before switching to
    ''' the next unit. Example: 1,500,000 bytes exceeds 999 KB (1,022,976), so it is divided by
    ''' 1,048,576 to give 1.43 MB.
    ''' </summary>
    Private Function FormatBytes(ByVal num_bytes As Double) As String
        Try
            ' See how big the number is.
            If num_bytes <= 999 Then ' 0 to 999.
                Return Format$(num_bytes, "0") & " bytes"
            ElseIf num_bytes <= 999 * 1024 Then ' 1000 bytes to 999 KB.
                Return ThreeNonZeroDigits(num_bytes / 1024) & " KB"
            ElseIf num_bytes <= 999 * 1024 ^ 2 Then ' 1 MB to 999 MB.
                Return ThreeNonZeroDigits(num_bytes / 1024 ^ 2) & " MB"
            ElseIf num_bytes <= 999 * 1024 ^ 3 Then ' 1 GB to 999 GB.
                Return ThreeNonZeroDigits(num_bytes / 1024 ^ 3) & " GB"
            ElseIf num_bytes <= 999 * 1024 ^ 4 Then ' 1 TB to 999 TB.
                Return ThreeNonZeroDigits(num_bytes / 1024 ^ 4) & " TB"
            ElseIf num_bytes <= 999 * 1024 ^ 5 Then ' 1 PB to 999 PB.
                Return ThreeNonZeroDigits(num_bytes / 1024 ^ 5) & " PB"
            ElseIf num_bytes <= 999 * 1024 ^ 6 Then ' 1 EB to 999 EB.
                Return ThreeNonZeroDigits(num_bytes / 1024 ^ 6) & " EB"
            ElseIf num_bytes <= 999 * 1024 ^ 7 Then ' 1 ZB to 999 ZB.
                Return ThreeNonZeroDigits(num_bytes / 1024 ^ 7) & " ZB"
            Else ' 1 YB or more.
                Return ThreeNonZeroDigits(num_bytes / 1024 ^ 8) & " YB"
            End If
        Catch ex As Exception
            Label1.Text = "Error: Unknown Error"
            WriteLog("Unknown Error, but caught the exception.", ex)
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Keeps about three significant digits: 123.4 gives "123", 12.34 gives "12.3" and 1.234 gives
    ''' "1.23".
    ''' </summary>
    Private Function ThreeNonZeroDigits(ByVal value As Double) As String
        Try
            If value >= 100 Then
                ' No digits after the decimal.
                Return Format$(CInt(value))
            ElseIf value >= 10 Then
                ' One digit after the decimal.
                Return Format$(value, "0.0")
            Else
                ' Two digits after the decimal.
                Return Format$(value, "0.00")
            End If
        Catch ex As Exception
            Label1.Text = "Error: Unknown Error"
            WriteLog("Unknown Error, but caught the exception.", ex)
            Return ""
        End Try
    End Function
    ''' <summary>
    ''' The timers are stopped so their tick handlers don't touch the form after it has closed.
    ''' </summary>
    Private Sub MeClose(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        tmrCheck.Enabled = False
        tmrSize.Enabled = False
        Application.DoEvents()
    End Sub
    ''' <summary>
    ''' Load runs before Shown, so InstallDir and CPath are set before any update work uses them.
    ''' </summary>
    Private Sub AutoUpdate_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try
            InstallDir = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\Ember Online - InstallDir\"

            ' The data path comes from the install folder's settings file, with a folder under
            ' common application data as the default. A trailing backslash is added because every
            ' path in this class is built by concatenation.
            CPath = DBRead(InstallDir & "Important.dat", "Path", "Dir", Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\Ember Online") & "\"
            Dim args As String() = System.Environment.GetCommandLineArgs
            For Each s In args
                ' With the fixperm argument the launcher only grants access on both folders and
                ' then terminates, skipping the update check.
                If s = "fixperm" Then
                    Visible = True
                    GrantAccess(CPath)
                    GrantAccess(InstallDir)
                    End
                End If
            Next
        Catch ex As Exception
            Label1.Text = "Error: Unknown Error"
            WriteLog("Unknown Error, but caught the exception.", ex)
            Exit Sub
        End Try
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Config.ShowDialog()
    End Sub
End Class
