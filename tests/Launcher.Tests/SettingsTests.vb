Imports System.IO

Public Class SettingsTests
    <Fact>
    Public Sub WrittenValueComesBackASecondWriteReplacesItAndOtherSectionsSurvive()
        ' A fresh folder, so the file does not exist before the first write.
        Dim file As String = NewFolder() & "\Settings.dat"
        DBWrite(file, "Startup", "AutoLaunch", "True")
        DBWrite(file, "Path", "Dir", "/games/one")
        ' A second write to the same key must replace the first value, while the Startup section
        ' written before it stays.
        DBWrite(file, "Path", "Dir", "/games/two")
        Assert.Equal("/games/two", DBRead(file, "Path", "Dir", "none"))
        Assert.Equal("True", DBRead(file, "Startup", "AutoLaunch", "False"))
    End Sub

    <Fact>
    Public Sub MissingKeyAndEmptyValueGiveTheDefault()
        Dim file As String = NewFolder() & "\Settings.dat"
        ' An empty stored value, a missing key and a missing file all give the default.
        DBWrite(file, "Startup", "AutoLaunch", "")
        Assert.Equal("False", DBRead(file, "Startup", "AutoLaunch", "False"))
        Assert.Equal("False", DBRead(file, "Startup", "Missing", "False"))
        Assert.Equal("False", DBRead(NewFolder() & "\Absent.dat", "Startup", "AutoLaunch", "False"))
    End Sub
End Class
