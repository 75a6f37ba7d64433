Imports System.IO

Public Class WindowTests
    <Fact>
    Public Sub ShownWindowUsesImportantDatMakesItsShortcutPassesTheNetCheckAndReportsNoConnection()
        Dim messages As New List(Of String)
        ' Against NoServer the update request fails: no dialog should appear, the button reads No
        ' connection! and CPath comes from Important.dat with a trailing backslash.
        Using game As New GameFolder, window As AutoUpdate = ShowLauncher(NoServer, messages)
            Assert.Equal(game.Folder & "\", CPath)
            Assert.True(File.Exists(Path.Combine(game.Folder, "eol.lnk")))
            Assert.Empty(messages)
            Assert.Equal("No connection!", window.btnPlay.Text)
            Assert.Contains("Update failed to get URL.", game.Log())
        End Using
    End Sub
End Class
