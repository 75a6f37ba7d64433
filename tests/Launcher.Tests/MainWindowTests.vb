''' <summary>
''' Checks the main window, created but never shown, for its 149 by 150 picture, button image, icon,
''' and the progress control among its controls showing Waiting...
''' </summary>
Public Class MainWindowTests
    <Fact>
    Public Sub MainWindowCarriesItsImagesIconAndProgressControl()
        Dim window As AutoUpdate = Global.Launcher.My.MyProject.Forms.AutoUpdate
        Assert.Equal(New Size(149, 150), window.pBoxMain.Image.Size)
        Assert.NotNull(window.Button1.Image)
        Assert.NotNull(window.Icon)
        Assert.Contains(window.cpbMain, window.Controls.Cast(Of Control))
        Assert.Equal("Waiting...", window.cpbMain.Info)
    End Sub
End Class
