Imports System.IO

Public Class UpdateTests
    ' eo.version as made by stubs/server/make_data.py: line 0 is 1.0.2.0, line 1 is 1.0.1.0, line 2
    ' the launcher's own version.
    Private Shared ReadOnly NoChecksum As New String("0"c, 32)
    Private Const UpdateAddress As String = "https://updates.example/autoUpdate/"

    <Fact>
    Public Sub NothingInstalledGetsEveryListedVersionOldestFirst()
        Using game As New GameFolder, server As New UpdateServer, window As AutoUpdate = ShowLauncher(server.Proxy)
            Assert.Equal({UpdateAddress & "eo.version", UpdateAddress & "1.0.1.0/package.zip", UpdateAddress & "1.0.2.0/package.zip"}, server.Requests)
            ' The later package's exe and game.dat must be what ends up in the folder.
            Assert.Equal("1.0.2.0", FileVersionInfo.GetVersionInfo(Path.Combine(game.Folder, "Ember Online.exe")).ProductVersion)
            Assert.Equal("Ember Online data 1.0.2.0", File.ReadAllText(Path.Combine(game.Folder, "game.dat")))
            Assert.Equal("You are up to date!", window.Label1.Text)
            Assert.Equal("Launch Game", window.btnPlay.Text)
            Assert.True(window.btnPlay.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub UpToDateOffersLaunchGameAtOnceWithoutDownloading()
        Using game As New GameFolder, server As New UpdateServer
            game.Install("1.0.2.0")
            Using window As AutoUpdate = ShowLauncher(server.Proxy)
                Assert.Equal({UpdateAddress & "eo.version"}, server.Requests)
                Assert.Equal("Launch Game", window.btnPlay.Text)
                Assert.True(window.btnPlay.Enabled)
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub LaunchGameStartsTheGameAndTheLauncherEnds()
        Using game As New GameFolder, server As New UpdateServer
            game.Install("1.0.2.0")
            Assert.Contains("Ember Online 1.0.2.0 started", RunLauncher(server.Proxy, LaunchGame))
        End Using
    End Sub

    <Fact>
    Public Sub AutoLaunchStartsTheGameWithoutAClick()
        Using game As New GameFolder, server As New UpdateServer
            game.Install("1.0.2.0")
            ' AutoLaunch=True in the game folder's Settings.dat, and RunLauncher is given no point
            ' to click.
            File.WriteAllText(Path.Combine(game.Folder, "Settings.dat"), "[Startup]" & vbCrLf & "AutoLaunch=True" & vbCrLf)
            Assert.Contains("Ember Online 1.0.2.0 started", RunLauncher(server.Proxy))
        End Using
    End Sub

    <Fact>
    Public Sub OtherLauncherVersionShowsTheNewLauncherMessage()
        Using game As New GameFolder, server As New UpdateServer
            server.Edit(2, 0, "9.9.9.9")
            Dim messages As New List(Of String)
            Using window As AutoUpdate = ShowLauncher(server.Proxy, messages)
                Assert.Equal({"New Launcher Version Detected!"}, messages)
                ' After OK the code opens the download page, which Mono cannot do: that error ends the check.
                Assert.Equal("Gathering update data failed!", window.Label1.Text)
                Assert.Equal("Cannot Launch!", window.btnPlay.Text)
                Assert.Contains("Update failed gathering data", game.Log())
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub PackageWhoseChecksumNeverMatchesFailsAfterThreeTries()
        Using game As New GameFolder, server As New UpdateServer
            server.Edit(1, 1, NoChecksum)
            Using window As AutoUpdate = ShowLauncher(server.Proxy)
                ' The package is fetched three times before the update gives up.
                Assert.Equal(3, server.Requests.Where(Function(request) request = UpdateAddress & "1.0.1.0/package.zip").Count())
                Assert.Equal("Error: File download failed, please try again later!", window.Label1.Text)
                Assert.Equal("Cannot Launch!", window.btnPlay.Text)
                Assert.Contains("could not be download and verified", game.Log())
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub UnzippedExeWhoseChecksumDiffersIsRemoved()
        Using game As New GameFolder, server As New UpdateServer
            server.Edit(1, 2, NoChecksum)
            Using window As AutoUpdate = ShowLauncher(server.Proxy)
                Assert.Equal("Error: Update is invalid, please try again later! (2)", window.Label1.Text)
                ' Neither the unzipped Ember Online.tmp nor an Ember Online.exe may be left
                ' behind.
                Assert.False(File.Exists(Path.Combine(game.Folder, "Ember Online.tmp")))
                Assert.False(File.Exists(Path.Combine(game.Folder, "Ember Online.exe")))
                Assert.Contains("EXE file checksum is invaild", game.Log())
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub PackageFileThatCannotBeWrittenFailsTheUpdate()
        Using game As New GameFolder, server As New UpdateServer
            ' A folder stands where the package's game.dat goes.
            Directory.CreateDirectory(Path.Combine(game.Folder, "game.dat"))
            Using window As AutoUpdate = ShowLauncher(server.Proxy)
                ' The blocked game.dat makes extraction fail with code 1.
                Assert.Equal("Error: Update failed, please try again later! (1)", window.Label1.Text)
                Assert.Equal("Cannot Launch!", window.btnPlay.Text)
                Assert.Contains("We could not extract data", game.Log())
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub ListedVersionThatLeavesTheInstalledVersionFails()
        Using game As New GameFolder, server As New UpdateServer
            game.Install("1.0.2.0")
            server.VersionList = {server.VersionList(0).Replace("1.0.2.0", "1.0.3.0")}.Concat(server.VersionList).ToArray()
            ' The folder is made first because File.Copy does not create it.
            Directory.CreateDirectory(server.Folder & "1.0.3.0")
            File.Copy(server.Folder & "1.0.2.0/package.zip", server.Folder & "1.0.3.0/package.zip")
            Using window As AutoUpdate = ShowLauncher(server.Proxy)
                Assert.Equal("Error: Update failed, please try again later! (3)", window.Label1.Text)
                Assert.Equal("Cannot Launch!", window.btnPlay.Text)
                Assert.Contains("missing updates that don't exist", game.Log())
            End Using
        End Using
    End Sub
End Class
