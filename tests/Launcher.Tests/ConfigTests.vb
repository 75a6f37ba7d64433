Imports System.IO

Public Class ConfigTests
    ''' <summary>
    ''' Opens Config over the main window, picks target in its folder dialog and clicks Change Path.
    ''' </summary>
    Private Shared Sub ChangePath(ByVal target As String, ByVal messages As List(Of String))
        ' ShowLauncher returns only once the update check has ended, here failing at once against
        ' NoServer; Config is the project's default instance, and both forms are disposed when the
        ' Using ends.
        Using window As AutoUpdate = ShowLauncher(NoServer), config As Config = Global.Launcher.My.MyProject.Forms.Config
            config.Show(window)
            ' Set before the click so that the folder dialog hands back this folder when it is
            ' accepted.
            config.FolderBrowserDialog.SelectedPath = target
            ' The main window and Config are left out, so only the dialogs the click opens are
            ' answered and recorded; the timer can still tick while the click waits in a modal
            ' dialog.
            Using AnswerDialogs(messages, window, config)
                config.btnChangePath.PerformClick()
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub ChangePathMovesTheGameFolderIntoAnEmptyFolder()
        ' On Linux every path starts with "/", so Change Path takes its move branch (MoveAllItems).
        Using game As New GameFolder
            ' A nested file checks that the move carries sub-folders, not only top-level files.
            Directory.CreateDirectory(Path.Combine(game.Folder, "sub"))
            File.WriteAllText(Path.Combine(game.Folder, "sub", "part.dat"), "part")
            Dim target As String = NewFolder()
            Dim messages As New List(Of String)
            ChangePath(target, messages)
            Assert.Equal({"Browse For Folder"}, messages)
            ' CPath and Important.dat must both take the new folder with a trailing backslash.
            Assert.Equal(target & "\", CPath)
            Assert.Equal(target & "\", DBRead(game.Important, "Path", "Dir", ""))
            Assert.True(File.Exists(Path.Combine(target, "eol.lnk")))
            Assert.Equal("part", File.ReadAllText(Path.Combine(target, "sub", "part.dat")))
            ' The old folder is gone, so the items were moved rather than copied.
            Assert.False(Directory.Exists(game.Folder))
        End Using
    End Sub

    <Fact>
    Public Sub ChangePathRefusesAFolderThatIsNotEmpty()
        ' One target holds a file, the other only a sub-folder.
        For Each entry As String In {"other.dat", "other"}
            Using game As New GameFolder
                Dim target As String = NewFolder()
                ' A file and a lone sub-folder must each count as not empty.
                If entry = "other.dat" Then File.WriteAllText(Path.Combine(target, entry), "other") Else Directory.CreateDirectory(Path.Combine(target, entry))
                Dim messages As New List(Of String)
                ChangePath(target, messages)
                ' The folder dialog, then the untitled "The selected directory MUST be empty!" box.
                Assert.Equal({"Browse For Folder", ""}, messages)
                ' Nothing changes: Important.dat keeps Dir exactly as GameFolder wrote it, without
                ' the backslash CPath adds, and the target still holds only its one entry.
                Assert.Equal(game.Folder & "\", CPath)
                Assert.Equal(game.Folder, DBRead(game.Important, "Path", "Dir", ""))
                Assert.True(File.Exists(Path.Combine(game.Folder, "eol.lnk")))
                Assert.Equal({Path.Combine(target, entry)}, Directory.GetFileSystemEntries(target))
            End Using
        Next
    End Sub

    <Fact>
    Public Sub CopyAllItemsCopiesNestedFolders()
        Dim source As String = NewFolder(), target As String = NewFolder()
        Directory.CreateDirectory(Path.Combine(source, "a", "b"))
        File.WriteAllText(Path.Combine(source, "a", "b", "deep.dat"), "deep")
        File.WriteAllText(Path.Combine(source, "top.dat"), "top")
        ' Both folders are passed with a trailing backslash, the form CPath takes.
        CopyAllItems(source & "\", target & "\")
        Assert.Equal("deep", File.ReadAllText(Path.Combine(target, "a", "b", "deep.dat")))
        Assert.Equal("top", File.ReadAllText(Path.Combine(target, "top.dat")))
    End Sub

    <Fact>
    Public Sub ExitRemovesPendingOverwriteFilesAndEndsTheLauncher()
        Using game As New GameFolder
            File.WriteAllText(Path.Combine(game.Folder, "old.PendingOverwrite"), "")
            ' The launcher runs as a process of its own and is clicked at the Exit button's point
            ' until it ends; RunLauncher fails the test if that takes over 60 seconds.
            RunLauncher(NoServer, ExitButton)
            Assert.False(File.Exists(Path.Combine(game.Folder, "old.PendingOverwrite")))
        End Using
    End Sub
End Class
