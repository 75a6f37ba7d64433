Imports System.IO

Public Class WindowTests
    <Fact>
    Public Sub ShownWindowUsesImportantDatMakesItsShortcutPassesTheNetCheckAndReportsNoConnection()
        Dim game As String = NewFolder()
        Dim messages As New List(Of String)
        Using window As AutoUpdate = ShowLauncher(game, "http://127.0.0.1:9", messages)
            Assert.Equal(game & "\", CPath)
            Assert.True(File.Exists(Path.Combine(game, "eol.lnk")))
            Assert.Empty(messages)
            Assert.Equal("No connection!", window.btnPlay.Text)
            Assert.Contains("Update failed to get URL.", File.ReadAllText(Path.Combine(game, "Launcher.log")))
        End Using
    End Sub
End Class
